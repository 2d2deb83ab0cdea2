Imports eBioServerLibrary.Data.Common

Namespace Manage
    Public Class LocationManagement
        ' The locations (Id, Code) that the user's location filter allows; "" allows every location.
        Public Shared Sub GetLocationsByUserId(ByVal Table As DataTable, ByVal LocationFilter As String, ByVal UserId As String, ByVal Err As ErrorObj, ByVal Sort As String)
            Try
                Db.Fill(Table, "SELECT id, code FROM locations WHERE @p0 = '' OR id = ANY (string_to_array(@p0, ',')::int[]) ORDER BY code" & Db.Direction(Sort), LocationFilter)
            Catch ex As Exception
                Err.Message = ex.Message
            End Try
        End Sub
    End Class
End Namespace
