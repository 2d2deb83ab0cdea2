Imports eBioServerLibrary.Data.Common
Imports eBioServerLibrary.Manage
Imports eBioServerLibrary.Utilities

Public Class ess_payslipsdetails
    Inherits System.Web.UI.UserControl

    Protected WithEvents ltlPayCycle As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents BtnGo As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ltlRows As Global.System.Web.UI.WebControls.Literal

    ''' <summary>
    ''' Shows one payslip from the encrypted Id query value, which carries the session id, the
    ''' payslip id, the pay cycle id and the pay cycle name.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Dim SessionId As String = URLEncodeDecode.GetQueryString(URLEncodeDecode.Decode(Request.QueryString("Id")), "sessionid")
            ' Only proceeds when the session id inside the link equals the current session;
            ' otherwise Response.Redirect ends the request and the rest never runs.
            If Not SessionId = Session.SessionID Then

                Response.Redirect("Default.aspx")
            End If
            Dim Id, PayCycleId, PayCycle As String
            Id = URLEncodeDecode.GetQueryString(URLEncodeDecode.Decode(Request.QueryString("Id")), "id")
            PayCycleId = URLEncodeDecode.GetQueryString(URLEncodeDecode.Decode(Request.QueryString("Id")), "PayCycleId")
            PayCycle = URLEncodeDecode.GetQueryString(URLEncodeDecode.Decode(Request.QueryString("Id")), "PayCycle")

            ltlPayCycle.Text = PayCycle.Replace(" ", "&nbsp;")
            Dim Err As New ErrorObj
            Dim dtPayComponents, dtPayCycleEmployees, dtPayCycleEmployeesPayComponents As DataTable
            dtPayComponents = New DataTable
            dtPayCycleEmployees = New DataTable
            dtPayCycleEmployeesPayComponents = New DataTable
            Dim PayCycleStatus As String = ""
            PayComponentManagement.GetPayComponents(dtPayComponents, Err, " asc")

            PayCycleManagement.GetPayslipDetailsbyId(Id, PayCycleId, dtPayCycleEmployees, dtPayCycleEmployeesPayComponents, PayCycleStatus, Err)
            ' On an error message from the load, shows it as the only row and stops before any
            ' payslip figures are read.
            If Err.Message <> "" Then
                ltlRows.Text = "<tr><td>" & Err.Message & "</td></tr>"
                Exit Sub
            End If
            Dim RowtoDisplay As String
            ' Each pay component's Id names a column in the first employee row; DBNull is treated
            ' as "0", and components with "" or "0" are skipped.
            For Each row In dtPayComponents.Rows
                Dim PayComponentvalue As String = IIf(IsDBNull(dtPayCycleEmployees.Rows(0)(row("Id").ToString)), "0", dtPayCycleEmployees.Rows(0)(row("Id").ToString))
                If PayComponentvalue <> "" And PayComponentvalue <> "0" Then
                    Dim ValueSecondPart As String = ""
                    ' A value may hold "amount|note"; e.g. "1500|Arrears" shows the name followed
                    ' by " (Arrears)" and 1500 as the amount, while a blank note adds nothing.
                    If PayComponentvalue.Contains("|") AndAlso PayComponentvalue.Split("|")(1).Trim <> "" Then
                        ValueSecondPart = " (" + PayComponentvalue.Split("|")(1) + ")"
                    End If
                    RowtoDisplay = "<tr>"
                    RowtoDisplay += "<td style='text-align:left;'>" & row("Name").Replace(" ", "&nbsp;") & ValueSecondPart & "</td>"

                    RowtoDisplay = RowtoDisplay + "<td>" & row("Type") & "</td>"
                    RowtoDisplay += "<td>" + PayComponentvalue.Split("|")(0) + "</td>"
                    ltlRows.Text &= RowtoDisplay

                End If
            Next
            ' Gross and net salary always come last, taken from the first employee row.
            ltlRows.Text = ltlRows.Text + "<tr><td style='text-align:left;'>Gross Salary</td><td></td><td>" & dtPayCycleEmployees.Rows(0)("GrossSalary") & "</td>"
            ltlRows.Text = ltlRows.Text + "<tr><td style='text-align:left;'>Net Salary</td><td></td><td>" & dtPayCycleEmployees.Rows(0)("NetSalary") & "</td>"

        End If

    End Sub

    ''' <summary>
    ''' Returns to the payslip list, passing the Year query value through so the same year stays
    ''' selected.
    ''' </summary>
    Protected Sub BtnGo_Click(sender As Object, e As EventArgs) Handles BtnGo.Click
        Response.Redirect("Main.aspx?Page=payslips&Year=" + Request.QueryString("Year"))
    End Sub
End Class
