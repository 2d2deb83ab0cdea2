' Stand-in for the commercial Obout Grid and Flyout (not served by any registry): only the members that the pages use.
' It renders the bound rows as an HTML table (hidden columns left out, template columns instantiated per row
' with the row as data item), raises the command that a postback names (__doPostBack(gridId, "Update") or
' "Delete"), then answers with a reload of the page that shows e.Record("Error") above the rows as they now stand.
Namespace Obout.Grid
    Public Class Column
        Public Property ID As String
        Public Property DataField As String = ""
        Public Property HeaderText As String = ""
        Public Property Visible As Boolean = True
        Public Property TemplateId As String = ""
        Public Property HeaderTemplateId As String = ""
    End Class

    <ParseChildren(True, "Template")>
    Public Class GridTemplate
        Inherits Control

        <PersistenceMode(PersistenceMode.InnerProperty), TemplateContainer(GetType(GridTemplateContainer))>
        Public Property Template As ITemplate
    End Class

    ' What a template's bindings see as Container: DataItem is the row (a DataRow).
    Public Class GridTemplateContainer
        Inherits Control
        Implements INamingContainer, IDataItemContainer

        Private ReadOnly Row As Object, Index As Integer

        Public Sub New(ByVal Row As Object, ByVal Index As Integer)
            Me.Row = Row
            Me.Index = Index
        End Sub

        Public ReadOnly Property DataItem As Object Implements IDataItemContainer.DataItem
            Get
                Return Row
            End Get
        End Property

        Public ReadOnly Property DataItemIndex As Integer Implements IDataItemContainer.DataItemIndex
            Get
                Return Index
            End Get
        End Property

        Public ReadOnly Property DisplayIndex As Integer Implements IDataItemContainer.DisplayIndex
            Get
                Return Index
            End Get
        End Property
    End Class

    Public Class GridRecordEventArgs
        Inherits EventArgs

        Public ReadOnly Property Record As New Hashtable
    End Class

    Public Delegate Sub GridRecordEventHandler(ByVal sender As Object, ByVal e As GridRecordEventArgs)

    <ParseChildren(True), PersistChildren(False)>
    Public Class Grid
        Inherits Control
        Implements IPostBackEventHandler

        Private Const MessageKey As String = "Obout.Grid.Message"
        ' The client side: a row's link fills the page's form fields and shows its Flyout, or posts a Delete.
        Private Const Script As String = "function gridEdit(flyout, values) { for (var id in values) document.getElementById(id).value = values[id]; " &
            "document.getElementById(flyout).style.display = 'block'; return false; }" & vbLf &
            "function gridDelete(grid, values) { if (confirm('Delete this record?')) { for (var id in values) document.getElementById(id).value = values[id]; " &
            "__doPostBack(grid, 'Delete'); } return false; }"
        Private Cells As New Dictionary(Of String, Control)

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Columns As New List(Of Column)

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Templates As New List(Of GridTemplate)

        Public Property DataSource As Object

        Public Event UpdateCommand As GridRecordEventHandler
        Public Event DeleteCommand As GridRecordEventHandler

        Public Overrides Sub DataBind()
            Controls.Clear()
            Cells.Clear()
            Dim RowIndex As Integer = 0
            ' This stub accepts only a DataTable, unlike the Obout Grid, which also binds other
            ' sources such as a DataSet or DataView.
            For Each Row As DataRow In CType(DataSource, DataTable).Rows
                For ColumnIndex As Integer = 0 To Columns.Count - 1
                    Cells(RowIndex & "," & ColumnIndex) = Instantiate(Columns(ColumnIndex).TemplateId, Row, RowIndex)
                Next
                RowIndex += 1
            Next
            For ColumnIndex As Integer = 0 To Columns.Count - 1
                Cells("h," & ColumnIndex) = Instantiate(Columns(ColumnIndex).HeaderTemplateId, Nothing, -1)
            Next
        End Sub

        Private Function Instantiate(ByVal TemplateId As String, ByVal Row As Object, ByVal Index As Integer) As Control
            Dim Found As GridTemplate = Templates.Find(Function(Template) Template.ID = TemplateId)
            If TemplateId = "" OrElse Found Is Nothing Then Return Nothing
            Dim Container As New GridTemplateContainer(Row, Index)
            Found.Template.InstantiateIn(Container)
            Controls.Add(Container)
            Container.DataBind()
            Return Container
        End Function

        Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            Dim e As New GridRecordEventArgs
            If eventArgument = "Delete" Then
                RaiseEvent DeleteCommand(Me, e)
            ElseIf eventArgument = "Update" Then
                RaiseEvent UpdateCommand(Me, e)
            End If
            Page.Session(MessageKey) = e.Record("Error")
            Page.Response.Redirect(Page.Request.RawUrl)
        End Sub

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            Page.ClientScript.RegisterClientScriptBlock(GetType(Grid), "grid", Script, True)
            Page.ClientScript.GetPostBackEventReference(Me, "")
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            For Each Command As String In New String() {"Update", "Delete"}
                Page.ClientScript.RegisterForEventValidation(UniqueID, Command)
            Next
            If Page.Session(MessageKey) IsNot Nothing Then
                writer.Write("<div class=""grid-message"">" & HttpUtility.HtmlEncode(Page.Session(MessageKey)) & "</div>")
                Page.Session.Remove(MessageKey)
            End If
            writer.Write("<table id=""" & ClientID & """ class=""grid""><tr>")
            For ColumnIndex As Integer = 0 To Columns.Count - 1
                If Columns(ColumnIndex).Visible Then
                    writer.Write("<th>")
                    RenderCell(writer, "h," & ColumnIndex, Columns(ColumnIndex).HeaderText)
                    writer.Write("</th>")
                End If
            Next
            writer.Write("</tr>")
            If DataSource IsNot Nothing Then
                Dim RowIndex As Integer = 0
                ' All rows render at once with no paging, which the Obout Grid offers.
                For Each Row As DataRow In CType(DataSource, DataTable).Rows
                    writer.Write("<tr>")
                    For ColumnIndex As Integer = 0 To Columns.Count - 1
                        If Columns(ColumnIndex).Visible Then
                            writer.Write("<td>")
                            RenderCell(writer, RowIndex & "," & ColumnIndex, If(Columns(ColumnIndex).DataField = "", "", Row(Columns(ColumnIndex).DataField).ToString()))
                            writer.Write("</td>")
                        End If
                    Next
                    writer.Write("</tr>")
                    RowIndex += 1
                Next
            End If
            writer.Write("</table>")
        End Sub

        Private Sub RenderCell(ByVal writer As HtmlTextWriter, ByVal Key As String, ByVal Text As String)
            If Cells.ContainsKey(Key) AndAlso Cells(Key) IsNot Nothing Then
                Cells(Key).RenderControl(writer)
            Else
                writer.Write(HttpUtility.HtmlEncode(Text))
            End If
        End Sub
    End Class
End Namespace

Namespace OboutInc.Flyout2
    ' Stand-in for the Obout Flyout: a panel whose contents the page shows and hides in the browser.
    Public Class Flyout
        Inherits System.Web.UI.WebControls.Panel
    End Class
End Namespace
