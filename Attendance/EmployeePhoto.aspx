<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="EmployeePhoto.aspx.vb" Inherits="Attendance_EmployeePhoto" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Employee Photo</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Image ID="imgPhoto" runat="server" AlternateText="Employee photo" />
    </form>
</body>
</html>
