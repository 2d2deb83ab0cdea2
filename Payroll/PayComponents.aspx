<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="PayComponents.aspx.vb" Inherits="Payroll_PayComponents" %>
<%@ Register Src="~/header.ascx" TagName="header" TagPrefix="uc1" %>
<%@ Register TagPrefix="obout" Namespace="Obout.Grid" Assembly="Obout" %>
<%@ Register TagPrefix="owd" Namespace="OboutInc.Flyout2" Assembly="Obout" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Pay Components</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc1:header ID="MyHeader" runat="server" />
        <h2>Pay Components</h2>
        <asp:Label ID="lblError" runat="server" />
        <obout:Grid ID="Dg_List" runat="server" OnUpdateCommand="InsertRecord" OnDeleteCommand="DeleteRecord">
            <Columns>
                <obout:Column ID="Id" DataField="Id" HeaderText="Id" Visible="false" />
                <obout:Column ID="Name" DataField="Name" HeaderText="Name" />
                <obout:Column ID="Type" DataField="Type" HeaderText="Type" />
                <obout:Column ID="SortOrder" DataField="SortOrder" HeaderText="Sort Order" />
                <obout:Column HeaderText="Edit" TemplateId="tplEditBtn" HeaderTemplateId="tplAddBtn" />
                <obout:Column HeaderText="Delete" TemplateId="tplDeleteBtn" />
            </Columns>
            <Templates>
                <obout:GridTemplate runat="server" ID="tplEditBtn"><Template>
                    <a href="#" onclick="return gridEdit('Flyout1', {Hdn_Id: '<%# Container.DataItem("Id") %>', txt_Name: '<%# Container.DataItem("Name") %>', drp_Type: '<%# Container.DataItem("Type") %>', txt_SortOrder: '<%# Container.DataItem("SortOrder") %>'})">Edit</a>
                </Template></obout:GridTemplate>
                <obout:GridTemplate runat="server" ID="tplAddBtn"><Template>
                    <a href="#" onclick="return gridEdit('Flyout1', {Hdn_Id: '0', txt_Name: '', drp_Type: 'Earning', txt_SortOrder: ''})">Add</a>
                </Template></obout:GridTemplate>
                <obout:GridTemplate runat="server" ID="tplDeleteBtn"><Template>
                    <a href="#" onclick="return gridDelete('Dg_List', {Hdn_Id: '<%# Container.DataItem("Id") %>'})">Delete</a>
                </Template></obout:GridTemplate>
            </Templates>
        </obout:Grid>
        <owd:Flyout ID="Flyout1" runat="server" style="display: none">
            <asp:HiddenField ID="Hdn_Id" runat="server" Value="0" />
            Name <asp:TextBox ID="txt_Name" runat="server" />
            Type <asp:DropDownList ID="drp_Type" runat="server">
                <asp:ListItem>Earning</asp:ListItem>
                <asp:ListItem>Deduction</asp:ListItem>
            </asp:DropDownList>
            Sort Order <asp:TextBox ID="txt_SortOrder" runat="server" />
            <asp:Label ID="Lbl_InvalidError" runat="server" />
            <input type="button" value="Save" onclick="__doPostBack('Dg_List', 'Update')" />
            <input type="button" value="Cancel" onclick="document.getElementById('Flyout1').style.display = 'none'" />
        </owd:Flyout>
    </form>
</body>
</html>
