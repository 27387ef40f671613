<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.InfoPage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <asp:Literal ID="txtID" runat="server"></asp:Literal>
        <asp:Literal ID="txtAuthor" runat="server"></asp:Literal>
        <uc:DatePicker ID="created" runat="server"></uc:DatePicker>
        <asp:Literal ID="txtLastChanged" runat="server"></asp:Literal>
        <asp:Literal ID="txtNumberOfViews" runat="server"></asp:Literal>
        <incentive:FormBodyItem ID="lblUniqueName" runat="server" Text="Unique name">
            <asp:TextBox ID="txtUniqueName" runat="server"></asp:TextBox>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblFunctions" runat="server" Text="Functions">
            <incentive:CheckBox ID="chkAllowComments" runat="server" Text="Allow comments"></incentive:CheckBox>
            <incentive:CheckBox ID="chkAllowFiles" runat="server" Text="Allow files"></incentive:CheckBox>
            <incentive:CheckBox ID="chkVisible" runat="server" Text="Visible"></incentive:CheckBox>
            <incentive:CheckBox ID="chkShowSubPages" runat="server" Text="Show sub pages"></incentive:CheckBox>
            <incentive:CheckBox ID="chkShowRelations" runat="server" Text="Show related pages"></incentive:CheckBox>
            <incentive:CheckBox ID="chkShowWidgets" runat="server" Text="Show widgets"></incentive:CheckBox>
            <incentive:CheckBox ID="chkShowFunctions" runat="server" Text="Show page functions"></incentive:CheckBox>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblPublishDate" runat="server" Text="Publish date">
            <a id="ancSetPublish" runat="server" href="#">Set publish dates</a>
            <div id="divPublish" runat="server"></div>
            <uc:DatePicker ID="ctlPublishDate" runat="server"></uc:DatePicker>
            <uc:DatePicker ID="ctlExpireDate" runat="server"></uc:DatePicker>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblRevisions" runat="server" Text="Revisions">
            <p id="pNoRevisions" runat="server"></p>
            <asp:LinkButton ID="lnkCompare" runat="server" Text="Compare selected revisions"></asp:LinkButton>
            <asp:Repeater ID="repRevisions" runat="server"><ItemTemplate><div><incentive:RadioButton ID="radLeft" runat="server" OnCheckedChanged="radLeft_CheckedChanged" /><incentive:RadioButton ID="radRight" runat="server" OnCheckedChanged="radRight_CheckedChanged" /> <asp:Literal ID="litRevision" runat="server" /></div></ItemTemplate></asp:Repeater>
            <asp:HiddenField ID="hdnLeft" runat="server"></asp:HiddenField>
            <asp:HiddenField ID="hdnRight" runat="server"></asp:HiddenField>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnSave" runat="server" Text="<%$ Resources:incentive, Save %>"></incentive:Button>
        <incentive:Anchor ID="btnCancel" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Cancel %>" /></incentive:Anchor>
    </incentive:FormBody>
</asp:Content>
