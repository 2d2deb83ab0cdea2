<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="EmployeeOtherDetails.aspx.vb" Inherits="Attendance_EmployeeOtherDetails" %>
<!DOCTYPE html>
<html>
<head>
    <title>Employee Other Details</title>
</head>
<body>
    <form id="form1" runat="server">
    </form>
</body>
</html>
