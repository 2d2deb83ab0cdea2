<%@ Control Language="VB" AutoEventWireup="false" Inherits="ess_payslipsdetails" %>
<h2>Payslip <asp:Literal ID="ltlPayCycle" runat="server" /></h2>
<table>
    <tr><th>Component</th><th>Type</th><th>Value</th></tr>
    <asp:Literal ID="ltlRows" runat="server" />
</table>
<asp:Button ID="BtnGo" runat="server" Text="Payslips" />
