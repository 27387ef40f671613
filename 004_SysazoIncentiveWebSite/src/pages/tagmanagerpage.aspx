<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.TagManagerPage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <incentive:FormBodyItem ID="lblFilter" runat="server" Text="Filter">
            <asp:Panel ID="ctlP1" runat="server"></asp:Panel>
            <incentive:TextBox ID="txtFilter" runat="server"></incentive:TextBox>
            <asp:LinkButton ID="btnSearch" runat="server" Text="<%$ Resources:incentive, Search %>"></asp:LinkButton>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblTags" runat="server" Text="Tags">
            <asp:UpdatePanel ID="ctlUpd1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
            <div id="divListStatus" runat="server"></div>
            <div id="divResult" runat="server"></div>
            <incentive:Repeater ID="repTags" runat="server"><ItemTemplate><div><asp:LinkButton ID="lnkTag" runat="server" OnClick="lnkTag_Click" CommandArgument='<%# Eval("Name") %>' Text='<%# Eval("Name") %>' /> (<%# Eval("Count") %>) <asp:LinkButton ID="btnDelete" runat="server" OnClick="btnDelete_Click" CommandArgument='<%# Eval("Name") %>' Text="<%$ Resources:incentive, Delete %>" /></div></ItemTemplate></incentive:Repeater>
            <uc:NavigationPanel ID="ctlNavPanel" runat="server"></uc:NavigationPanel>
            <incentive:ListBox ID="lstTags" runat="server"></incentive:ListBox>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblNewTagName" runat="server" Text="New tag name">
            <incentive:TextBox ID="txtNewTagName" runat="server"></incentive:TextBox>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnSave" runat="server" Text="<%$ Resources:incentive, Save %>"></incentive:Button>
        <incentive:Anchor ID="btnCancel" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Cancel %>" /></incentive:Anchor>
    </incentive:FormBody>
</asp:Content>
