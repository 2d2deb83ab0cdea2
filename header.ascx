<%@ Control Language="VB" AutoEventWireup="false" Inherits="header" %>
<div class="header">
    <a href="<%= ResolveUrl("~/Payroll/PayComponents.aspx") %>">Pay Components</a> |
    <a href="<%= ResolveUrl("~/Attendance/LeaveTypes.aspx") %>">Leave Types</a> |
    <a href="<%= ResolveUrl("~/Attendance/AttendanceRegister.aspx") %>">Attendance Register</a> |
    <a href="<%= ResolveUrl("~/ess/Main.aspx?Page=Dashboard") %>">My Attendance</a>
</div>
