<%@ Control Language="VB" AutoEventWireup="false" Inherits="ess_Dashboard" %>
<h2>My Attendance</h2>
Month <asp:DropDownList ID="ddlMonths" runat="server">
    <asp:ListItem Value="01">Jan</asp:ListItem><asp:ListItem Value="02">Feb</asp:ListItem><asp:ListItem Value="03">Mar</asp:ListItem>
    <asp:ListItem Value="04">Apr</asp:ListItem><asp:ListItem Value="05">May</asp:ListItem><asp:ListItem Value="06">Jun</asp:ListItem>
    <asp:ListItem Value="07">Jul</asp:ListItem><asp:ListItem Value="08">Aug</asp:ListItem><asp:ListItem Value="09">Sep</asp:ListItem>
    <asp:ListItem Value="10">Oct</asp:ListItem><asp:ListItem Value="11">Nov</asp:ListItem><asp:ListItem Value="12">Dec</asp:ListItem>
</asp:DropDownList>
Year <asp:DropDownList ID="ddlYears" runat="server" />
<asp:Button ID="BtnGo" runat="server" Text="Go" />
<p>
    Present: <b><asp:Literal ID="ltlPresent" runat="server" /></b>
    Absent: <b><asp:Literal ID="ltlAbsent" runat="server" /></b>
    Leave or Comp Off: <b><asp:Literal ID="ltlLeaveOrCompOff" runat="server" /></b>
    Late or Early: <b><asp:Literal ID="ltlLateOrEarly" runat="server" /></b>
</p>
<table>
    <tr><th>Date</th><th>Shift</th><th>In &minus; Out</th><th>Minutes</th><th></th></tr>
    <asp:Literal ID="ltlAttendanceSummarry" runat="server" />
</table>
