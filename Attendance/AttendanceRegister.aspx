<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="AttendanceRegister.aspx.vb" Inherits="Attendance_AttendanceRegister" %>
<%@ Register Src="~/header.ascx" TagName="header" TagPrefix="uc1" %>
<%@ Register TagPrefix="obout" Namespace="Obout.Grid" Assembly="Obout" %>
<%@ Register TagPrefix="owd" Namespace="OboutInc.Flyout2" Assembly="Obout" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Attendance Register</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc1:header ID="MyHeader" runat="server" />
        <h2>Attendance Register</h2>
        Location <asp:DropDownList ID="drpLocation" runat="server" />
        Day <asp:DropDownList ID="ddlDays" runat="server"><asp:ListItem>01</asp:ListItem><asp:ListItem>02</asp:ListItem><asp:ListItem>03</asp:ListItem><asp:ListItem>04</asp:ListItem><asp:ListItem>05</asp:ListItem><asp:ListItem>06</asp:ListItem><asp:ListItem>07</asp:ListItem><asp:ListItem>08</asp:ListItem><asp:ListItem>09</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList>
        Month <asp:DropDownList ID="ddlMonths" runat="server">
            <asp:ListItem Value="01">Jan</asp:ListItem><asp:ListItem Value="02">Feb</asp:ListItem><asp:ListItem Value="03">Mar</asp:ListItem>
            <asp:ListItem Value="04">Apr</asp:ListItem><asp:ListItem Value="05">May</asp:ListItem><asp:ListItem Value="06">Jun</asp:ListItem>
            <asp:ListItem Value="07">Jul</asp:ListItem><asp:ListItem Value="08">Aug</asp:ListItem><asp:ListItem Value="09">Sep</asp:ListItem>
            <asp:ListItem Value="10">Oct</asp:ListItem><asp:ListItem Value="11">Nov</asp:ListItem><asp:ListItem Value="12">Dec</asp:ListItem>
        </asp:DropDownList>
        Year <asp:DropDownList ID="ddlYears" runat="server" />
        <asp:Button ID="btlReset" runat="server" Text="Go" OnClientClick="document.getElementById('hidSourceID').value = 'btlReset';" />
        <asp:HiddenField ID="hidSourceID" runat="server" />
        <asp:Label ID="lblError" runat="server" />
        <obout:Grid ID="Dg_Employee" runat="server" OnUpdateCommand="InsertRecord">
            <Columns>
                <obout:Column ID="Id" DataField="EmployeeId" HeaderText="Id" Visible="false" />
                <obout:Column ID="AttendanceDate" DataField="AttendanceDate" HeaderText="Date" />
                <obout:Column ID="Column1" DataField="EmployeeCode" HeaderText="Code" />
                <obout:Column ID="EmployeeName" DataField="EmployeeName" HeaderText="Name" />
                <obout:Column DataField="Shift" HeaderText="Shift" />
                <obout:Column ID="Column4" DataField="Punches" HeaderText="Punches" />
                <obout:Column ID="Column2" DataField="InTime" HeaderText="In" />
                <obout:Column ID="Column3" DataField="OutTime" HeaderText="Out" />
                <obout:Column DataField="Duration" HeaderText="Duration" />
                <obout:Column DataField="Overtime" HeaderText="Overtime" />
                <obout:Column DataField="ApprovedDuration" HeaderText="Approved Duration" />
                <obout:Column DataField="ApprovedOverTime" HeaderText="Approved Overtime" />
                <obout:Column DataField="LateBy" HeaderText="Late By" />
                <obout:Column DataField="EarlyBy" HeaderText="Early By" />
                <obout:Column DataField="Present" HeaderText="Present" />
                <obout:Column DataField="Absent" HeaderText="Absent" />
                <obout:Column DataField="Leave" HeaderText="Leave" />
                <obout:Column DataField="CompOff" HeaderText="Comp Off" />
                <obout:Column DataField="WeeklyOff" HeaderText="Weekly Off" />
                <obout:Column DataField="Holiday" HeaderText="Holiday" />
                <obout:Column HeaderText="Edit" TemplateId="tplEditBtn" />
                <obout:Column HeaderText="Leave Limits" TemplateId="tplViewEmployeeLeaveLimitsBtn" />
            </Columns>
            <Templates>
                <obout:GridTemplate runat="server" ID="tplEditBtn"><Template>
                    <a href="#" onclick="return gridEdit('Flyout1', {Hdn_EmployeeId: '<%# Container.DataItem("EmployeeId") %>', txt_Employeecode: '<%# Container.DataItem("EmployeeCode") %>', txt_employeeName: '<%# Container.DataItem("EmployeeName") %>', txt_Punches: '<%# Container.DataItem("Punches") %>', txt_ApprovedDuration: '<%# Container.DataItem("ApprovedDuration") %>', txt_ApprovedOverTime: '<%# Container.DataItem("ApprovedOverTime") %>'})">Edit</a>
                </Template></obout:GridTemplate>
                <obout:GridTemplate runat="server" ID="tplAddBtn"><Template></Template></obout:GridTemplate>
                <obout:GridTemplate runat="server" ID="tplViewEmployeeLeaveLimitsBtn"><Template>
                    <a href="EmployeeLeaveLimits.aspx?Id=<%# eBioServerLibrary.Utilities.URLEncodeDecode.Encode("EmployeeId=" & Container.DataItem("EmployeeId") & "&EmployeeName=" & Container.DataItem("EmployeeName")) %>&Year=<%# Container.DataItem("AttendanceDate").Substring(0, 4) %>">Leave Limits</a>
                </Template></obout:GridTemplate>
            </Templates>
        </obout:Grid>
        <owd:Flyout ID="Flyout1" runat="server" style="display: none">
            <asp:HiddenField ID="Hdn_EmployeeId" runat="server" />
            Code <asp:TextBox ID="txt_Employeecode" runat="server" ReadOnly="true" />
            Name <asp:TextBox ID="txt_employeeName" runat="server" ReadOnly="true" />
            Punches <asp:TextBox ID="txt_Punches" runat="server" ReadOnly="true" />
            Approved Duration <asp:TextBox ID="txt_ApprovedDuration" runat="server" />
            Approved Overtime <asp:TextBox ID="txt_ApprovedOverTime" runat="server" />
            <asp:Label ID="Lbl_InvalidError" runat="server" />
            <input type="button" value="Save" onclick="__doPostBack('Dg_Employee', 'Update')" />
            <input type="button" value="Cancel" onclick="document.getElementById('Flyout1').style.display = 'none'" />
        </owd:Flyout>
    </form>
</body>
</html>
