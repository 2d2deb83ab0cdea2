<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="PayslipComponents.aspx.vb" Inherits="Payroll_PayslipComponets" %>
<%@ Register Src="~/header.ascx" TagName="header" TagPrefix="uc1" %>
<%@ Register TagPrefix="obout" Namespace="Obout.Grid" Assembly="Obout" %>
<%@ Register TagPrefix="owd" Namespace="OboutInc.Flyout2" Assembly="Obout" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Payslip Components</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc1:header ID="MyHeader" runat="server" />
        <h2>Payslip Components</h2>
        <asp:Button ID="btnBack" runat="server" Text="Back" />
        <obout:Grid ID="Dg_List" runat="server" OnUpdateCommand="InsertRecord">
            <Columns>
                <obout:Column ID="Id" DataField="Id" HeaderText="Id" Visible="false" />
                <obout:Column ID="Name" DataField="Name" HeaderText="Name" />
                <obout:Column ID="Type" DataField="Type" HeaderText="Type" />
                <obout:Column ID="Value" DataField="OriginalValue" HeaderText="Original Value" />
                <obout:Column ID="Column1" DataField="FinalValue" HeaderText="Final Value" />
                <obout:Column ID="Column2" DataField="Remarks" HeaderText="Remarks" />
                <obout:Column HeaderText="Edit" TemplateId="tplEditBtn" />
            </Columns>
            <Templates>
                <obout:GridTemplate runat="server" ID="tplEditBtn"><Template>
                    <a href="#" onclick="return gridEdit('Flyout1', {Hdn_Id: '<%# Container.DataItem("Id") %>', txt_Name: '<%# Container.DataItem("Name") %>', txt_OriginalValue: '<%# Container.DataItem("OriginalValue") %>', txt_FinalValue: '<%# Container.DataItem("FinalValue") %>', txt_remarks: '<%# Container.DataItem("Remarks") %>'})">Edit</a>
                </Template></obout:GridTemplate>
            </Templates>
        </obout:Grid>
        <owd:Flyout ID="Flyout1" runat="server" style="display: none">
            <asp:HiddenField ID="Hdn_Id" runat="server" Value="0" />
            Name <asp:TextBox ID="txt_Name" runat="server" ReadOnly="true" />
            Original Value <asp:TextBox ID="txt_OriginalValue" runat="server" ReadOnly="true" />
            Final Value <asp:TextBox ID="txt_FinalValue" runat="server" />
            Remarks <asp:TextBox ID="txt_remarks" runat="server" />
            <asp:Label ID="Lbl_InvalidError" runat="server" />
            <input type="button" value="Save" onclick="__doPostBack('Dg_List', 'Update')" />
            <input type="button" value="Cancel" onclick="document.getElementById('Flyout1').style.display = 'none'" />
        </owd:Flyout>
    </form>
</body>
</html>
