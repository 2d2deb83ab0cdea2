Imports eBioServerLibrary.Data.Common
Imports eBioServerLibrary.Data.Master

Namespace Manage
    Public Class LeaveTypeManagement
        Public Shared Sub GetLeaveTypes(ByVal View As DataView, ByVal Err As ErrorObj, ByVal Sort As String)
            Try
                ' The new table replaces whatever the view showed, ordered by code in the Sort
                ' direction.
                View.Table = Db.Fill(New DataTable("LeaveTypes"), "SELECT id, code, name, yearlylimit FROM leavetypes ORDER BY code" & Db.Direction(Sort))
            Catch ex As Exception
                Err.Message = ex.Message
            End Try
        End Sub

        Public Shared Sub AddUpdateLeaveType(ByVal LeaveType As LeaveType, ByVal Err As ErrorObj)
            Try
                ' Id 0 inserts and any other Id updates that row. An Id with no row changes
                ' nothing and sets no error.
                If LeaveType.Id = 0 Then
                    Db.Execute("INSERT INTO leavetypes (code, name, yearlylimit) VALUES (@p0, @p1, @p2)", LeaveType.Code, LeaveType.Name, Db.Nullable(LeaveType.YearlyLimit))
                Else
                    Db.Execute("UPDATE leavetypes SET code = @p0, name = @p1, yearlylimit = @p2 WHERE id = @p3", LeaveType.Code, LeaveType.Name, Db.Nullable(LeaveType.YearlyLimit), LeaveType.Id)
                End If
            Catch ex As Exception
                Err.Message = ex.Message
            End Try
        End Sub

        Public Shared Sub DeleteLeaveType(ByVal Id As Integer, ByVal Err As ErrorObj)
            Try
                ' An Id with no row deletes nothing and reports no error. A database error only
                ' sets Err.Message.
                Db.Execute("DELETE FROM leavetypes WHERE id = @p0", Id)
            Catch ex As Exception
                Err.Message = ex.Message
            End Try
        End Sub
    End Class
End Namespace
