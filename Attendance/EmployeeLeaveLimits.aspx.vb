Imports eBioServerLibrary
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Data
Imports System.Web


Partial Class Attendance_EmployeeLeaveLimits
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The session token must match the AuthToken cookie, and both must exist, or the user is
        ' sent to LogOut; Response.Redirect ends the response, so nothing below runs in that case.
        If Not Session("AuthToken") Is Nothing AndAlso Not Request.Cookies("AuthToken") Is Nothing Then

            If Not Session("AuthToken").ToString.Equals(Request.Cookies("AuthToken").Value) Then

                Response.Redirect("~/LogOut.aspx")
            End If
        Else

            Response.Redirect("~/LogOut.aspx")
        End If
        ' On postback the year list is already held in the page's state, so only the column
        ' permissions and the grid are refreshed for the year now selected.
        If IsPostBack Then
            CheckPermission()
            PopulateDatagrid()
        Else
            ' A first visit without LeaveLimits goes straight to the permissions page, before the
            ' year list is built.
            If Not CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).PermissionList.Contains("LeaveLimits") Then
                Response.Redirect("~/UserPermissions.aspx")
            Else
                ' The list offers six years, from three before the current year Y to two after it
                ' (Y-3 through Y+2), with Y selected by default.
                Dim selectedYear As Integer = Now.Year
                ddlYears.Items.Add(New ListItem((selectedYear - 3).ToString, (selectedYear - 3).ToString))
                ddlYears.Items.Add(New ListItem((selectedYear - 2).ToString, (selectedYear - 2).ToString))
                ddlYears.Items.Add(New ListItem((selectedYear - 1).ToString, (selectedYear - 1).ToString))

                ddlYears.Items.Add(New ListItem((selectedYear).ToString, (selectedYear).ToString))

                ddlYears.Items.Add(New ListItem((selectedYear + 1).ToString, (selectedYear + 1).ToString))
                ddlYears.Items.Add(New ListItem((selectedYear + 2).ToString, (selectedYear + 2).ToString))
                ' A Year value in the query string is used only when it matches one of the six
                ' entries; any other value leaves the current year selected.
                If Not ddlYears.Items.FindByValue(Request.QueryString("Year")) Is Nothing Then
                    selectedYear = Request.QueryString("Year")
                End If
                ddlYears.SelectedValue = selectedYear
                CheckPermission()
                ' Populate Datagrid 
                PopulateDatagrid()
            End If

        End If
    End Sub
    Public Sub CheckPermission()
        If Not CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).PermissionList.Contains("LeaveLimits") Then
            Response.Redirect("~/UserPermissions.aspx")
        Else
            ' Without EditLeaveLimits, the first column headed "Edit" is hidden. Exit For stops at
            ' that first match, so a second Edit column would stay visible.
            If Not CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).PermissionList.Contains("EditLeaveLimits") Then

                For count = 0 To Dg_Employee.Columns.Count - 1
                    'Edit Permission 
                    If Dg_Employee.Columns(count).HeaderText = "Edit" Then

                        Dg_Employee.Columns(count).HeaderText = ""
                        Dg_Employee.Columns(count).Visible = False
                        Exit For

                    End If
                Next
            End If

            ' Any Edit or Delete column still showing keeps its links but loses its header text.
            ' Hidden columns were already blanked above, so they are not matched again.
            For count = 0 To Dg_Employee.Columns.Count - 1
                If Dg_Employee.Columns(count).HeaderText = "Delete" Or Dg_Employee.Columns(count).HeaderText = "Edit" Then

                    Dg_Employee.Columns(count).HeaderText = ""
                End If
            Next
        End If
    End Sub
    Private Sub PopulateDatagrid()
        ' The Id query string is decoded first, and EmployeeId is then read out of the decoded
        ' key/value text.
        Dim EmployeeId As String = eBioServerLibrary.Utilities.URLEncodeDecode.GetQueryString(eBioServerLibrary.Utilities.URLEncodeDecode.Decode(Request.QueryString("Id")), "EmployeeId")

        Dim LeaveLimitsView As DataView
        Dim myError As New Data.Common.ErrorObj
        LeaveLimitsView = New DataView()
        Manage.EmployeeManagement.GetEmployeeLeaveLimits(LeaveLimitsView, EmployeeId, ddlYears.SelectedValue, myError, " asc")
        ' The grid is bound only when a table came back and no error message was set; otherwise it
        ' is left unbound.
        If Not LeaveLimitsView.Table Is Nothing Then

            If myError.Message = "" Then

                Dg_Employee.DataSource = LeaveLimitsView.ToTable
                Dg_Employee.DataBind()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Grid insert events go through the same update path, so the success text always says
    ''' "Updated".
    ''' </summary>
    Public Sub InsertRecord(ByVal sender As Object, ByVal e As Obout.Grid.GridRecordEventArgs)
        UpdateEmployeeLeaveLimit(e)
    End Sub
    Public Sub UpdateEmployeeLeaveLimit(ByVal e As Obout.Grid.GridRecordEventArgs)
        Dim msg As String
        Dim EmployeeId As String = eBioServerLibrary.Utilities.URLEncodeDecode.GetQueryString(eBioServerLibrary.Utilities.URLEncodeDecode.Decode(Request.QueryString("Id")), "EmployeeId")
        Dim LeaveLimit As New Data.Master.EmployeeLeaveLimit
        Dim myError As New Data.Common.ErrorObj

        LeaveLimit.EmployeeId = EmployeeId
        ' The record is built from the hidden fields and the textbox, not from e.Record; single
        ' quotes are stripped from the limit text.
        LeaveLimit.Id = Hdn_Id.Value
        LeaveLimit.LeaveTypeId = Hdn_LeaveTypeId.Value
        LeaveLimit.AllowedLimit = txt_AllowedLimit.Text.Replace("'", "")
        LeaveLimit.Year = ddlYears.SelectedValue
        msg = "Updated"
        ' Saving needs both EditLeaveLimits and the employee being in the login user's location.
        If Not CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).PermissionList.Contains("EditLeaveLimits") OrElse Not Manage.EmployeeManagement.IsEmployeeInLocations(EmployeeId, CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).Location) Then
            ' Success and failure are both reported back through the record's Error field.
            e.Record("Error") = "No Permission."
        ElseIf LeaveLimit.AllowedLimit.Contains(".") AndAlso LeaveLimit.AllowedLimit.Split(".")(1) <> "5" Then
            e.Record("Error") = "Invalid Leave Limit Value"
        Else

            Manage.EmployeeManagement.UpdateEmployeeLeaveLimit(LeaveLimit, myError)

            If myError.Message <> "" Then
                e.Record("Error") = myError.Message
            Else
                e.Record("Error") = "Employee Leave Limit " & msg & " Successfully."
            End If
        End If
    End Sub
    Protected Sub btlReset_Click(sender As Object, e As EventArgs) Handles btlReset.Click
        Dim EmployeeId As String = eBioServerLibrary.Utilities.URLEncodeDecode.GetQueryString(eBioServerLibrary.Utilities.URLEncodeDecode.Decode(Request.QueryString("Id")), "EmployeeId")
        Dim EmployeeName As String = eBioServerLibrary.Utilities.URLEncodeDecode.GetQueryString(eBioServerLibrary.Utilities.URLEncodeDecode.Decode(Request.QueryString("Id")), "EmployeeName")

        ' The page reloads with a freshly encoded Id and the selected Year, which the Year check
        ' on first load then accepts and restores.
        Response.Redirect("EmployeeLeaveLimits.aspx?Id=" & URLEncode("EmployeeId=" & EmployeeId & "&EmployeeName=" & EmployeeName) & "&Year=" & ddlYears.SelectedValue)
    End Sub

    ''' <summary>
    ''' A sessionid pair is appended before encoding, so the encoded Id also carries the current
    ''' session.
    ''' </summary>
    Public Function URLEncode(ByVal url) As String
        ' Add Session Id
        url = url + "&sessionid=" + Session.SessionID
        ' Encode URL
        Return eBioServerLibrary.Utilities.URLEncodeDecode.Encode(url)

    End Function
End Class
