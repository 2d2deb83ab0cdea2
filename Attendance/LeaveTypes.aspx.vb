Imports eBioServerLibrary
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Data
Imports System.Web


Partial Class Attendance_LeaveTypes
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Session("AuthToken") Is Nothing AndAlso Not Request.Cookies("AuthToken") Is Nothing Then

            If Not Session("AuthToken").ToString.Equals(Request.Cookies("AuthToken").Value) Then

                Response.Redirect("~/LogOut.aspx")
            End If
        Else

            Response.Redirect("~/LogOut.aspx")
        End If
        ' Permissions and grid data are reapplied on every request, postbacks included, because
        ' there is no IsPostBack branch here.
        CheckPermission()

        ' Populate Datagrid 
        PopulateDatagrid()

    End Sub
    Public Sub CheckPermission()
        ' ViewLeaveTypes is the minimum permission; without it the user is redirected and none of
        ' the column handling below runs.
        If Not CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).PermissionList.Contains("ViewLeaveTypes") Then
            Response.Redirect("~/UserPermissions.aspx")
        Else
            ' Edit and Delete are checked separately, and each hides only the first column whose
            ' header matches.
            If Not CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).PermissionList.Contains("EditLeaveTypes") Then

                For count = 0 To Dg_List.Columns.Count - 1
                    'Edit Permission 
                    If Dg_List.Columns(count).HeaderText = "Edit" Then

                        Dg_List.Columns(count).HeaderText = ""
                        Dg_List.Columns(count).Visible = False
                        Exit For

                    End If
                Next
            End If
            If Not CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).PermissionList.Contains("DeleteLeaveTypes") Then

                For count = 0 To Dg_List.Columns.Count - 1
                    'Delete Permission 
                    If Dg_List.Columns(count).HeaderText = "Delete" Then

                        Dg_List.Columns(count).HeaderText = ""
                        Dg_List.Columns(count).Visible = False
                        Exit For

                    End If
                Next
            End If
            ' Columns left visible keep their buttons, but their headers are blanked; already
            ' hidden columns have empty headers and so are skipped.
            For count = 0 To Dg_List.Columns.Count - 1
                If Dg_List.Columns(count).HeaderText = "Delete" Or Dg_List.Columns(count).HeaderText = "Edit" Then

                    Dg_List.Columns(count).HeaderText = ""
                End If
            Next
        End If
    End Sub
    Private Sub PopulateDatagrid()
        Dim LeaveTypesView As DataView
        Dim myError As New Data.Common.ErrorObj
        LeaveTypesView = New DataView()
        Manage.LeaveTypeManagement.GetLeaveTypes(LeaveTypesView, myError, " asc")
        If Not LeaveTypesView.Table Is Nothing Then

            If myError.Message = "" Then

                Dg_List.DataSource = LeaveTypesView.ToTable
                Dg_List.DataBind()

            End If

        End If
        ' The label is set on every load, so an empty error message clears any earlier text.
        lblError.Text = myError.Message

    End Sub

    Public Sub InsertRecord(ByVal sender As Object, ByVal e As Obout.Grid.GridRecordEventArgs)
        AddOrUpdateLeaveTypeDetails(e)
    End Sub
    Public Sub AddOrUpdateLeaveTypeDetails(ByVal e As Obout.Grid.GridRecordEventArgs)
        Dim LeaveType As New Data.Master.LeaveType
        Dim myError As New Data.Common.ErrorObj
        Dim msg As String
        ' Single quotes are removed from each text field after it is trimmed.
        LeaveType.Id = Hdn_Id.Value
        LeaveType.Code = Trim(txt_Code.Text).Replace("'", "")
        LeaveType.Name = Trim(txt_Name.Text).Replace("'", "")
        LeaveType.YearlyLimit = Trim(txt_YearlyLimit.Text).Replace("'", "")

        msg = "Updated"
        ' An Id of 0 marks a new leave type, so the message reads "Added"; any other Id is
        ' reported as "Updated".
        If LeaveType.Id = 0 Then
            msg = "Added"
        End If
        ' The permission check comes after the object is built but before anything is saved, so a
        ' refused request never reaches AddUpdateLeaveType.
        If Not CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).PermissionList.Contains("EditLeaveTypes") Then
            e.Record("Error") = "No Permission."
            Exit Sub
        End If
        Manage.LeaveTypeManagement.AddUpdateLeaveType(LeaveType, myError)

        If myError.Message <> "" Then
            e.Record("Error") = myError.Message
        Else
            e.Record("Error") = "Leave Type " & msg & " Successfully."
        End If
    End Sub
    Public Sub DeleteRecord(ByVal sender As Object, ByVal e As Obout.Grid.GridRecordEventArgs)

        Dim myError As New Data.Common.ErrorObj
        Dim Id As Integer

        ' The row to delete is taken from the hidden Id field rather than from e.Record.
        Id = Hdn_Id.Value
        ' Deleting needs its own DeleteLeaveTypes permission, separate from the edit right.
        If Not CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).PermissionList.Contains("DeleteLeaveTypes") Then
            e.Record("Error") = "No Permission."
            Exit Sub
        End If
        Manage.LeaveTypeManagement.DeleteLeaveType(Id, myError)

        If myError.Message <> "" Then
            e.Record("Error") = myError.Message
        Else
            e.Record("Error") = "Leave Type Deleted Successfully. "
        End If
    End Sub
End Class
