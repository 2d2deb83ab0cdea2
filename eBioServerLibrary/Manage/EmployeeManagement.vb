Imports eBioServerLibrary.Data.Common
Imports eBioServerLibrary.Data.Master

Namespace Manage
    Public Class EmployeeManagement
        ' A row per leave type with the employee's allowed limit for the year (the leave type's yearly limit where none is set).
        Public Shared Sub GetEmployeeLeaveLimits(ByVal View As DataView, ByVal EmployeeId As String, ByVal Year As String, ByVal Err As ErrorObj, ByVal Sort As String)
            Try
                ' The employee and year are matched in the join, not in WHERE, so every leave type
                ' keeps its row. Id 0 marks a type with no saved limit: a type with yearly limit
                ' 12 and nothing saved shows id 0 and allowed limit 12.
                View.Table = Db.Fill(New DataTable("EmployeeLeaveLimits"), "SELECT COALESCE(l.id, 0) AS id, t.id AS leavetypeid, t.code, t.name, t.yearlylimit, COALESCE(l.allowedlimit, t.yearlylimit) AS allowedlimit " &
                                     "FROM leavetypes t LEFT JOIN employeeleavelimits l ON l.leavetypeid = t.id AND l.employeeid = @p0 AND l.year = @p1 ORDER BY t.code" & Db.Direction(Sort), CInt(EmployeeId), CInt(Year))
            Catch ex As Exception
                Err.Message = ex.Message
            End Try
        End Sub

        ' Whether the employee works at a location that the user's location filter allows ("" allows every location).
        Public Shared Function IsEmployeeInLocations(ByVal EmployeeId As String, ByVal LocationFilter As String) As Boolean
            Try
                ' Any error, such as an EmployeeId that is not a number, gives False just as a
                ' disallowed employee does.
                Return Db.Fill(New DataTable, "SELECT id FROM employees WHERE id = @p0 AND (@p1 = '' OR locationid = ANY (string_to_array(@p1, ',')::int[]))", CInt(EmployeeId), LocationFilter).Rows.Count > 0
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Shared Sub UpdateEmployeeLeaveLimit(ByVal Limit As EmployeeLeaveLimit, ByVal Err As ErrorObj)
            Try
                ' There is one row per employee, leave type and year, so saving again overwrites
                ' it. An empty AllowedLimit saves NULL, which GetEmployeeLeaveLimits then shows as
                ' the leave type's yearly limit.
                Db.Execute("INSERT INTO employeeleavelimits (employeeid, leavetypeid, year, allowedlimit) VALUES (@p0, @p1, @p2, @p3) " &
                           "ON CONFLICT (employeeid, leavetypeid, year) DO UPDATE SET allowedlimit = EXCLUDED.allowedlimit",
                           CInt(Limit.EmployeeId), CInt(Limit.LeaveTypeId), CInt(Limit.Year), Db.Nullable(Limit.AllowedLimit))
            Catch ex As Exception
                Err.Message = ex.Message
            End Try
        End Sub
    End Class
End Namespace
