Imports eBioServerLibrary.Data.Common
Imports eBioServerLibrary.Data.Master

Namespace Manage
    Public Class PayComponentManagement
        Public Shared Sub GetPayComponents(ByVal Table As DataTable, ByVal Err As ErrorObj, ByVal Sort As String)
            Try
                ' Id breaks ties, so components with the same sort order keep a fixed order. Rows
                ' are added to the table passed in.
                Db.Fill(Table, "SELECT id, name, type, sortorder FROM paycomponents ORDER BY sortorder" & Db.Direction(Sort) & ", id")
            Catch ex As Exception
                Err.Message = ex.Message
            End Try
        End Sub

        Public Shared Sub AddUpdatePayComponents(ByVal PayComponent As PayComponent, ByVal Err As ErrorObj)
            Try
                ' Id 0 inserts and any other Id updates. SortOrder must be a whole number: empty
                ' or other text makes CInt throw, and only Err.Message is set.
                If PayComponent.Id = 0 Then
                    Db.Execute("INSERT INTO paycomponents (name, type, sortorder) VALUES (@p0, @p1, @p2)", PayComponent.Name, PayComponent.Type, CInt(PayComponent.SortOrder))
                Else
                    Db.Execute("UPDATE paycomponents SET name = @p0, type = @p1, sortorder = @p2 WHERE id = @p3", PayComponent.Name, PayComponent.Type, CInt(PayComponent.SortOrder), PayComponent.Id)
                End If
            Catch ex As Exception
                Err.Message = ex.Message
            End Try
        End Sub

        Public Shared Sub DeletePayComponent(ByVal Id As String, ByVal Err As ErrorObj)
            Try
                ' An Id that is not a number throws in CInt and is reported through Err.
                Db.Execute("DELETE FROM paycomponents WHERE id = @p0", CInt(Id))
            Catch ex As Exception
                Err.Message = ex.Message
            End Try
        End Sub
    End Class
End Namespace
