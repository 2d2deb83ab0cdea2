Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports eBioServerLibrary.Utilities

Partial Class Payroll_PayComponents
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, postbacks included. Response.Redirect with its default arguments ends
    ''' the response, so a failed token check stops the page before permissions or data are touched.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Chk autherized user
        If Not Session("AuthToken") Is Nothing AndAlso Not Request.Cookies("AuthToken") Is Nothing Then
            ' The session token must match the cookie of the same name. A mismatch, or either one
            ' missing, sends the user to the logout page.
            If Not Session("AuthToken").ToString.Equals(Request.Cookies("AuthToken").Value) Then
                Response.Redirect("~/LogOut.aspx")
            End If
        Else
            Response.Redirect("~/LogOut.aspx")
        End If

        ' Permissions are applied before binding so the Edit/Delete columns are already hidden
        ' when the grid renders. A user without view permission is redirected before any data is
        ' loaded.
        CheckPermission()
        PopulateDatagrid()

    End Sub

    ''' <summary>
    ''' Grid columns are found by their header text, so each loop below depends on the headers still
    ''' reading "Edit" or "Delete" when it runs.
    ''' </summary>
    Sub CheckPermission()
        ' Check view permission
        If Not CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).PermissionList.Contains("ViewPayComponents") Then
            Response.Redirect("~/UserPermissions.aspx")
        Else
            ' Check Edit Permission
            If Not CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).PermissionList.Contains("EditPayComponents") Then
                Dim Index As Int32 = 0
                ' Only the first column whose header is "Edit" is hidden. The loop exits as soon
                ' as that column is found.
                While Index < Dg_List.Columns.Count
                    If Dg_List.Columns(Index).HeaderText = "Edit" Then
                        Dg_List.Columns(Index).HeaderText = ""
                        Dg_List.Columns(Index).Visible = False
                        Exit While
                    End If
                    Index = Index + 1
                End While
            End If

            ' Check Delete Permission
            If Not CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).PermissionList.Contains("DeletePayComponents") Then
                Dim Index As Int32 = 0
                While Index < Dg_List.Columns.Count
                    If Dg_List.Columns(Index).HeaderText = "Delete" Then
                        Dg_List.Columns(Index).HeaderText = ""
                        Dg_List.Columns(Index).Visible = False
                        Exit While
                    End If
                    Index = Index + 1
                End While
            End If

            ' set header text to empty string
            Dim intCount As Int32 = 0
            ' This pass must come after the two hiding loops, because blanking the headers first
            ' would stop those loops from finding their columns. It clears the headers of
            ' Edit/Delete columns that stay visible.
            While intCount < Dg_List.Columns.Count
                If (Dg_List.Columns(intCount).HeaderText = "Delete") Or Dg_List.Columns(intCount).HeaderText = "Edit" Then
                    Dg_List.Columns(intCount).HeaderText = ""
                End If

                intCount = intCount + 1
            End While
        End If
    End Sub

    ''' <summary>
    ''' The library fills the table. Any failure comes back through ErrorObj.Message rather than as
    ''' an exception.
    ''' </summary>
    Private Sub PopulateDatagrid()
        Dim ErrorObj As New eBioServerLibrary.Data.Common.ErrorObj
        Dim PayComponentsTable As New DataTable

        eBioServerLibrary.Manage.PayComponentManagement.GetPayComponents(PayComponentsTable, ErrorObj, " asc")

        ' A non-empty message is shown in the label, and the grid is left unbound for this
        ' request.
        If ErrorObj.Message <> "" Then
            lblError.Text = ErrorObj.Message
        Else
            Dg_List.DataSource = PayComponentsTable
            Dg_List.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Inserts and updates share one routine, and the hidden Id decides which one happens.
    ''' </summary>
    Sub InsertRecord(ByVal sender As Object, ByVal e As Obout.Grid.GridRecordEventArgs)
        AddOrUpdatePayComponentDetails(e)
    End Sub

    Sub AddOrUpdatePayComponentDetails(ByVal e As Obout.Grid.GridRecordEventArgs)

        Dim PayComponent As New eBioServerLibrary.Data.Master.PayComponent
        Dim ErrorObj As New eBioServerLibrary.Data.Common.ErrorObj

        '   set values to the instance
        PayComponent.Id = Hdn_Id.Value
        ' Each value is trimmed and then has its apostrophes removed, so " O'Time " is stored as
        ' "OTime". Sort order gets the same treatment before it is assigned.
        PayComponent.Name = Trim(txt_Name.Text).Replace("'", "")
        PayComponent.Type = drp_Type.SelectedValue
        PayComponent.SortOrder = Trim(txt_SortOrder.Text).Replace("'", "")

        Dim Msg As String = "Updated"
        ' An Id of 0 marks a new component, so the success text reads "Added" instead of
        ' "Updated".
        If PayComponent.Id = 0 Then
            Msg = "Added"
        End If
        ' Adding also requires EditPayComponents. The check runs after the object is built but
        ' before the library is called.
        If Not CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).PermissionList.Contains("EditPayComponents") Then
            ' The record's "Error" field carries every outcome, including the success messages
            ' below.
            e.Record("Error") = "No Permission."
            Exit Sub
        End If

        eBioServerLibrary.Manage.PayComponentManagement.AddUpdatePayComponents(PayComponent, ErrorObj)

        If ErrorObj.Message <> "" Then
            e.Record("Error") = ErrorObj.Message
        Else
            e.Record("Error") = "Pay Component " & Msg & " Successfully."
        End If

    End Sub

    Sub DeleteRecord(ByVal sender As Object, ByVal e As Obout.Grid.GridRecordEventArgs)
        Dim ErrorObj As New eBioServerLibrary.Data.Common.ErrorObj
        ' CInt throws if the hidden field does not hold a number.
        Dim PayComponentId As Integer = CInt(Hdn_Id.Value)

        ' A delete is refused when the user has any non-empty Location, even if the user holds
        ' DeletePayComponents.
        If CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).Location <> "" OrElse Not CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).PermissionList.Contains("DeletePayComponents") Then
            e.Record("Error") = "No Permission."
        Else
            '   Delete Pay Component
            eBioServerLibrary.Manage.PayComponentManagement.DeletePayComponent(CStr(PayComponentId), ErrorObj)

            If ErrorObj.Message <> "" Then
                e.Record("Error") = ErrorObj.Message
            Else
                e.Record("Error") = "Pay Component Deleted Successfully. "
            End If
        End If

    End Sub
End Class
