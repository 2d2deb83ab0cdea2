Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class Payroll_SalaryStructureComponents
    Inherits System.Web.UI.Page

    Protected Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        ' The Id query string is encoded. After decoding, it holds several named values, and
        ' Location and Year are read from it to rebuild the structures list URL.
        Dim Id As String = eBioServerLibrary.Utilities.URLEncodeDecode.Decode(Request.QueryString("Id"))
        Dim Location As String = eBioServerLibrary.Utilities.URLEncodeDecode.GetQueryString(Id, "Location")
        Dim Year As String = eBioServerLibrary.Utilities.URLEncodeDecode.GetQueryString(Id, "Year")

        Response.Redirect("SalaryStructures.aspx?Location=" & Location & "&Year=" & Year)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The structure's own Id comes from the same encoded query string, under the name "Id".
        Dim StructureId As String = eBioServerLibrary.Utilities.URLEncodeDecode.GetQueryString(eBioServerLibrary.Utilities.URLEncodeDecode.Decode(Request.QueryString("Id")), "Id")

        Dim ErrorObj As New eBioServerLibrary.Data.Common.ErrorObj
        Dim PayComponentsTable As New DataTable
        Dim SalaryComponentsTable As New DataTable
        ' Both calls share one ErrorObj, so a message from either one keeps the grid from binding.
        eBioServerLibrary.Manage.PayComponentManagement.GetPayComponents(PayComponentsTable, ErrorObj, " asc")
        eBioServerLibrary.Manage.SalaryStructureManagement.GetSalaryStructureDetailsbyId(StructureId, SalaryComponentsTable, ErrorObj)

        '   Add a "Value" column to PayComponent table.
        PayComponentsTable.Columns.Add("Value", GetType(String))

        '   Update 'empty' Value column of 'PayComponent' with actual values of Salary structure.
        For Each Row As Object In PayComponentsTable.Rows
            ' The structure details are read as one row with a column per pay component Id. A
            ' component with Id 3 takes its Value from column "3" of that row. With no rows, every
            ' Value stays empty.
            If SalaryComponentsTable.Rows.Count > 0 Then Row("Value") = SalaryComponentsTable.Rows(0)(Row("Id").ToString)
        Next

        If ErrorObj.Message <> "" Then

        Else
            Dg_List.DataSource = PayComponentsTable
            Dg_List.DataBind()
        End If
    End Sub

    Sub InsertRecord(ByVal sender As Object, ByVal e As Obout.Grid.GridRecordEventArgs)
        Dim StructureId As String = eBioServerLibrary.Utilities.URLEncodeDecode.GetQueryString(eBioServerLibrary.Utilities.URLEncodeDecode.Decode(Request.QueryString("Id")), "Id")

        Dim ErrorObj As New eBioServerLibrary.Data.Common.ErrorObj

        ' An empty value is passed through unchanged. Other text must convert with CInt, and the
        ' original text is saved, not the converted number.
        If txt_Value.Text <> "" Then
            Try
                ' Non-numeric or out-of-range text throws here. A decimal such as "12.5" is
                ' rounded by CInt, so it passes the check and is saved as typed.
                Dim chck As Integer = CInt(txt_Value.Text)
            Catch ex As Exception
                e.Record("Error") = "Invalid Value."
                Exit Sub
            End Try

        End If
        ' The component's Id comes from the hidden field, and the structure Id comes from the
        ' query string.
        eBioServerLibrary.Manage.SalaryStructureManagement.UpdateSalaryStructureComponent(StructureId, Hdn_Id.Value, txt_Value.Text, ErrorObj)

        If ErrorObj.Message <> "" Then
            e.Record("Error") = ErrorObj.Message
        Else
            e.Record("Error") = "Updated Successfully. "
        End If
    End Sub

End Class
