<%@ Page Language="VB" %>
<%-- Hosts the self-service control that Page names (Main.aspx?Page=Dashboard) for the signed-in employee. --%>
<script runat="server">
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs)
        If CStr(Session("EmployeeCode")) = "" Then Response.Redirect("Default.aspx")
        Dim Content As Control = LoadControl(Request.QueryString("Page") & ".ascx")
        Content.ID = Request.QueryString("Page")
        phContent.Controls.Add(Content)
    End Sub
</script>
<!DOCTYPE html>
<html>
<head>
    <title>Self Service</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:PlaceHolder ID="phContent" runat="server" />
    </form>
</body>
</html>
