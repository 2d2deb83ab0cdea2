<%@ Page Language="VB" %>
<%-- Stand-in for the sign-in page of the rest of the program: takes a user name, loads that user from the database and
     sets what the pages expect (Session("LoginUser"), Session("AuthToken") and the cookie AuthToken, Session("EmployeeCode")),
     then goes on to ReturnUrl. It checks no password. --%>
<%@ Import Namespace="System.Configuration" %>
<%@ Import Namespace="Npgsql" %>
<script runat="server">
    Protected Sub btnSignIn_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim User As New eBioServerLibrary.Data.Admin.User
        Using Connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("eBioServer").ConnectionString)
            Connection.Open()
            Dim Command As New NpgsqlCommand("SELECT id, location, employeecode, permissions FROM users WHERE username = @name", Connection)
            Command.Parameters.AddWithValue("name", txtUserName.Text)
            Using Reader As NpgsqlDataReader = Command.ExecuteReader()
                If Not Reader.Read() Then
                    lblError.Text = "Unknown user."
                    Return
                End If
                User.UserId = Reader.GetInt32(0)
                User.Location = Reader.GetString(1)
                User.PermissionList.AddRange(Reader.GetString(3).Split(","c))
                Session("EmployeeCode") = Reader.GetString(2)
            End Using
        End Using
        Dim Token As String = Guid.NewGuid().ToString()
        Session("LoginUser") = User
        Session("AuthToken") = Token
        Response.Cookies.Add(New HttpCookie("AuthToken", Token))
        Response.Redirect(If(Request.QueryString("ReturnUrl"), "~/Attendance/LeaveTypes.aspx"))
    End Sub
</script>
<!DOCTYPE html>
<html>
<head><title>Sign in</title></head>
<body>
    <form id="form1" runat="server">
        User name <asp:TextBox ID="txtUserName" runat="server" />
        <asp:Button ID="btnSignIn" runat="server" Text="Sign in" OnClick="btnSignIn_Click" />
        <asp:Label ID="lblError" runat="server" />
    </form>
</body>
</html>
