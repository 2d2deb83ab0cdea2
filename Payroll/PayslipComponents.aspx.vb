Imports System.Data
Imports System.Data.Common
Partial Class Payroll_PayslipComponets
    Inherits System.Web.UI.Page
#Region "Page Load"
    ''' <summary>
    ''' Runs on every request: it checks the session token against the auth cookie and applies the
    ''' Edit permission. On the first load only, it builds one grid row per pay component with its
    ''' original value, final value and remark for this payslip.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Both tokens must exist and match. A missing token or a mismatch sends the user to the
        ' logout page, and Response.Redirect with its default arguments ends the current response.
        If Not Session("AuthToken") Is Nothing AndAlso Not Request.Cookies("AuthToken") Is Nothing Then
            If Not Session("AuthToken").ToString.Equals(Request.Cookies("AuthToken").Value) Then
                Response.Redirect("~/LogOut.aspx")
            End If
        Else
            Response.Redirect("~/LogOut.aspx")
        End If

        ' This runs before the IsPostBack check, so the Edit column is hidden again on every
        ' postback for users without the permission.
        CheckPermission()

        If IsPostBack = False Then
            ' The Id query string holds an encoded set of key/value pairs. It is decoded and one
            ' key is read out; the next line repeats this for the payslip Id.
            Dim PayCycleId As String = eBioServerLibrary.Utilities.URLEncodeDecode.GetQueryString(eBioServerLibrary.Utilities.URLEncodeDecode.Decode(Request.QueryString.Item("Id")), "PayCycleId")
            Dim PayslipId As String = eBioServerLibrary.Utilities.URLEncodeDecode.GetQueryString(eBioServerLibrary.Utilities.URLEncodeDecode.Decode(Request.QueryString.Item("Id")), "Id")


            Dim ObjError As New eBioServerLibrary.Data.Common.ErrorObj
            Dim dt As New DataTable
            Dim dtEffectiveComp As New DataTable
            Dim dtOriginalComp As New DataTable

            Dim PayCycleStatus = ""

            eBioServerLibrary.Manage.PayComponentManagement.GetPayComponents(dt, ObjError, " asc")
            ' This fills the effective and original component tables and reports the pay cycle
            ' status. Below, only row 0 of each table is read, with one column per component Id.
            eBioServerLibrary.Manage.PayCycleManagement.GetPayslipDetailsbyId(PayslipId, PayCycleId, dtEffectiveComp, dtOriginalComp, PayCycleStatus, ObjError)

            ' These columns are added after loading so that each component row can carry this
            ' payslip's figures for the grid.
            dt.Columns.Add("OriginalValue", GetType(System.String))
            dt.Columns.Add("FinalValue", GetType(System.String))
            dt.Columns.Add("Remarks", GetType(System.String))
            Dim NewValues() As String


            For Each row In dt.Rows
                If dtOriginalComp.Rows.Count > 0 Then
                    ' The value comes from the original table column named after the component Id,
                    ' and DBNull becomes "0". For example, component Id 5 with a column "5"
                    ' holding 1200 gives OriginalValue 1200.
                    row("OriginalValue") = IIf(IsDBNull(dtOriginalComp.Rows(0)(row("Id").ToString)), "0", dtOriginalComp.Rows(0)(row("Id").ToString))
                Else
                    row("OriginalValue") = "0"
                End If


                row("FinalValue") = "0"
                ' Effective values are stored as "value|remark". For example, "1500|Bonus" splits
                ' into FinalValue 1500 and Remarks Bonus, while a DBNull gives "0" with no remark
                ' part.
                If dtEffectiveComp.Rows.Count > 0 Then NewValues = IIf(IsDBNull(dtEffectiveComp.Rows(0)(row("Id").ToString)), "0", dtEffectiveComp.Rows(0)(row("Id").ToString)).ToString.Split("|")
                ' When the split has no remark part, NewValues(1) throws. The exception is
                ' swallowed, so FinalValue keeps what was assigned and Remarks stays empty.
                Try
                    row("FinalValue") = NewValues(0)
                    row("Remarks") = NewValues(1)

                Catch ex As Exception

                End Try

            Next
            ' A frozen pay cycle hides the Edit column so that its values cannot be changed from
            ' the grid.
            If PayCycleStatus = "Freezed" Then
                Dim Index As Integer
                For Index = 0 To Dg_List.Columns.Count - 1

                    If Dg_List.Columns(Index).HeaderText = "Edit" Then

                        Dg_List.Columns(Index).HeaderText = ""
                        Dg_List.Columns(Index).Visible = False
                        Exit For
                    End If
                Next
            End If


            ' The grid is bound only when the loads reported no error message.
            If ObjError.Message = "" Then
                Dg_List.DataSource = dt
                Dg_List.DataBind()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the logged-in user from the session. Without EditPayslips, the first column with the
    ''' header "Edit" is blanked and hidden, and the loop stops at that match.
    ''' </summary>
    Public Sub CheckPermission()
        Dim _UserPermission As eBioServerLibrary.Data.Admin.User = CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User)
        If Not _UserPermission.PermissionList.Contains("EditPayslips") Then
            Dim Index As Integer
            For Index = 0 To Dg_List.Columns.Count - 1

                If Dg_List.Columns(Index).HeaderText = "Edit" Then

                    Dg_List.Columns(Index).HeaderText = ""
                    Dg_List.Columns(Index).Visible = False
                    Exit For
                End If
            Next
        End If
    End Sub


#End Region

    Protected Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Dim PayCycleId As String = eBioServerLibrary.Utilities.URLEncodeDecode.GetQueryString(eBioServerLibrary.Utilities.URLEncodeDecode.Decode(Request.QueryString.Item("Id")), "PayCycleId")
        Dim Year = eBioServerLibrary.Utilities.URLEncodeDecode.GetQueryString(eBioServerLibrary.Utilities.URLEncodeDecode.Decode(Request.QueryString.Item("Id")), "Year")
        Dim location = eBioServerLibrary.Utilities.URLEncodeDecode.GetQueryString(eBioServerLibrary.Utilities.URLEncodeDecode.Decode(Request.QueryString.Item("Id")), "Location")
        Dim PayCycleName As String = eBioServerLibrary.Utilities.URLEncodeDecode.GetQueryString(eBioServerLibrary.Utilities.URLEncodeDecode.Decode(Request.QueryString.Item("Id")), "PayCycleName")
        ' Rebuilds the encoded query that Payslips.aspx expects from the decoded pay cycle values.
        ' Location is passed separately and is not encoded.
        Dim returnURL = eBioServerLibrary.Utilities.URLEncodeDecode.Encode("Name=" & PayCycleName & "&Id=" & PayCycleId & "&Year=" & Year)

        Response.Redirect("Payslips.aspx?Id=" & returnURL & "&Location=" & location)
    End Sub

    ''' <summary>
    ''' Grid record handler that saves the final value and remark for the component whose Id is held
    ''' in Hdn_Id.
    ''' </summary>
    Sub InsertRecord(ByVal sender As Object, ByVal e As Obout.Grid.GridRecordEventArgs)

        Dim ErrorMessage As String
        'validating text box values
        Dim Id As String = Hdn_Id.Value
        ' This stays 0 when the text box is empty.
        Dim FinalValue As Integer
        Dim remarks As String = txt_remarks.Text

        Try
            If txt_FinalValue.Text <> "" Then
                FinalValue = CInt(txt_FinalValue.Text)
            End If


        Catch ex As Exception
            ' Non-numeric input such as "abc" makes CInt throw, and the message goes back to the
            ' grid through the record's Error field.
            e.Record("Error") = "Invalid Final Value."
            Return

        End Try
        Dim PayslipId As String = eBioServerLibrary.Utilities.URLEncodeDecode.GetQueryString(eBioServerLibrary.Utilities.URLEncodeDecode.Decode(Request.QueryString.Item("Id")), "Id")
        Dim PayCycleId As String = eBioServerLibrary.Utilities.URLEncodeDecode.GetQueryString(eBioServerLibrary.Utilities.URLEncodeDecode.Decode(Request.QueryString.Item("Id")), "PayCycleId")
        Dim PayCycleStatus = ""
        ' The status is fetched again on the server, discarding the tables and any error, so a
        ' frozen cycle or a missing permission is refused here whether or not the Edit column was
        ' shown.
        eBioServerLibrary.Manage.PayCycleManagement.GetPayslipDetailsbyId(PayslipId, PayCycleId, New DataTable, New DataTable, PayCycleStatus, New eBioServerLibrary.Data.Common.ErrorObj)
        If PayCycleStatus = "Freezed" OrElse Not CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).PermissionList.Contains("EditPayslips") Then
            e.Record("Error") = "No Permission."
            Return
        End If

        ' An empty string means success, and any other text is shown as the error.
        ErrorMessage = eBioServerLibrary.Manage.PayCycleManagement.UpdatePayslipComponent(PayslipId, Id, FinalValue, remarks)

        If ErrorMessage <> "" Then
            e.Record("Error") = ErrorMessage
        Else
            ' The success text also travels through the Error field, which is the only field the
            ' handler uses to report back.
            e.Record("Error") = "Updated Successfully. "
        End If

    End Sub
End Class
