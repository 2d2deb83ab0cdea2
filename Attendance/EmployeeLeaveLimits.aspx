<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="EmployeeLeaveLimits.aspx.vb" Inherits="Attendance_EmployeeLeaveLimits" %>
<%@ Register Src="~/header.ascx" TagName="header" TagPrefix="uc1" %>
<%@ Register TagPrefix="obout" Namespace="Obout.Grid" Assembly="Obout" %>
<%@ Register TagPrefix="owd" Namespace="OboutInc.Flyout2" Assembly="Obout" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Employee Leave Limits</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc1:header ID="MyHeader" runat="server" />
        <h2>Employee Leave Limits</h2>
        Year <asp:DropDownList ID="ddlYears" runat="server" />
        <asp:Button ID="btlReset" runat="server" Text="Go" />
        <obout:Grid ID="Dg_Employee" runat="server" OnUpdateCommand="InsertRecord">
            <Columns>
                <obout:Column ID="Id" DataField="Id" HeaderText="Id" Visible="false" />
                <obout:Column ID="Column1" DataField="LeaveTypeId" HeaderText="Leave Type Id" Visible="false" />
                <obout:Column ID="Code" DataField="Code" HeaderText="Code" />
                <obout:Column ID="Name" DataField="Name" HeaderText="Name" />
                <obout:Column ID="Column2" DataField="YearlyLimit" HeaderText="Yearly Limit" />
                <obout:Column ID="Column3" DataField="AllowedLimit" HeaderText="Allowed Limit" />
                <obout:Column HeaderText="Edit" TemplateId="tplEditBtn" />
            </Columns>
            <Templates>
                <obout:GridTemplate runat="server" ID="tplEditBtn"><Template>
                    <a href="#" onclick="return gridEdit('Flyout1', {Hdn_Id: '<%# Container.DataItem("Id") %>', Hdn_LeaveTypeId: '<%# Container.DataItem("LeaveTypeId") %>', txt_code: '<%# Container.DataItem("Code") %>', txt_Name: '<%# Container.DataItem("Name") %>', txt_YearlyLimit: '<%# Container.DataItem("YearlyLimit") %>', txt_AllowedLimit: '<%# Container.DataItem("AllowedLimit") %>'})">Edit</a>
                </Template></obout:GridTemplate>
            </Templates>
        </obout:Grid>
        <owd:Flyout ID="Flyout1" runat="server" style="display: none">
            <asp:HiddenField ID="Hdn_Id" runat="server" Value="0" />
            <asp:HiddenField ID="Hdn_LeaveTypeId" runat="server" />
            Code <asp:TextBox ID="txt_code" runat="server" ReadOnly="true" />
            Name <asp:TextBox ID="txt_Name" runat="server" ReadOnly="true" />
            Yearly Limit <asp:TextBox ID="txt_YearlyLimit" runat="server" ReadOnly="true" />
            Allowed Limit <asp:TextBox ID="txt_AllowedLimit" runat="server" />
            <asp:Label ID="Lbl_InvalidError" runat="server" />
            <input type="button" value="Save" onclick="__doPostBack('Dg_Employee', 'Update')" />
            <input type="button" value="Cancel" onclick="document.getElementById('Flyout1').style.display = 'none'" />
        </owd:Flyout>
    </form>
</body>
</html>
