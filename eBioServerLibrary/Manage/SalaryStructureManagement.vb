Imports eBioServerLibrary.Data.Common

Namespace Manage
    Public Class SalaryStructureManagement
        ' One row, a column per pay component id, holding that component's value in the structure (DBNull where none).
        Public Shared Sub GetSalaryStructureDetailsbyId(ByVal Id As String, ByVal Table As DataTable, ByVal Err As ErrorObj)
            Try
                ' The left join gives a row for every pay component, with value NULL where the
                ' structure has none.
                Dim Values As DataTable = Db.Fill(New DataTable, "SELECT p.id, s.value FROM paycomponents p LEFT JOIN salarystructurecomponents s ON s.paycomponentid = p.id AND s.salarystructureid = @p0", CInt(Id))
                Dim Items As New List(Of Object)
                For Each Value As DataRow In Values.Rows
                    ' Columns are named by component id, so a Table that already has one makes Add
                    ' throw.
                    Table.Columns.Add(CStr(Value("id")), GetType(String))
                    Items.Add(Value("value"))
                Next
                ' Values were collected in column order, so the single row lines up by position.
                Table.Rows.Add(Items.ToArray())
            Catch ex As Exception
                Err.Message = ex.Message
            End Try
        End Sub

        Public Shared Sub UpdateSalaryStructureComponent(ByVal StructureId As String, ByVal ComponentId As String, ByVal Value As String, ByVal Err As ErrorObj)
            Try
                ' There is one row per structure and component, so saving again overwrites it. An
                ' empty Value saves NULL, which the read above returns as DBNull, just as for a
                ' component never set.
                Db.Execute("INSERT INTO salarystructurecomponents (salarystructureid, paycomponentid, value) VALUES (@p0, @p1, @p2) " &
                           "ON CONFLICT (salarystructureid, paycomponentid) DO UPDATE SET value = EXCLUDED.value", CInt(StructureId), CInt(ComponentId), Db.Nullable(Value))
            Catch ex As Exception
                Err.Message = ex.Message
            End Try
        End Sub
    End Class
End Namespace
