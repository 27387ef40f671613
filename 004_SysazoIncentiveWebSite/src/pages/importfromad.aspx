<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.ImportFromAD" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <incentive:FormBodyItem ID="lblFilter" runat="server" Text="Filter">
            <asp:Panel ID="ctlP1" runat="server"></asp:Panel>
            <incentive:TextBox ID="txtFilter" runat="server"></incentive:TextBox>
            <asp:LinkButton ID="btnSearch" runat="server" Text="<%$ Resources:incentive, Search %>"></asp:LinkButton>
            <incentive:CheckBox ID="chkSync" runat="server" Text="Synchronize existing users"></incentive:CheckBox>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblSearchResult" runat="server" Text="Search result">
            <label><input type="checkbox" id="selector" /> Select all</label>
            <div id="divResult" runat="server"></div>
            <asp:Repeater ID="repUsers" runat="server"><ItemTemplate><div><input type="checkbox" name="chkUserName" value='<%# Eval("Username") %>' /> <%# Eval("Name") %> (<%# Eval("Username") %>)</div></ItemTemplate></asp:Repeater>
            <div id="divResultInfo" runat="server"></div>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnImport" runat="server" Text="<%$ Resources:incentive, ImportUsers %>"></incentive:Button>
        <incentive:Anchor ID="btnCancel" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Cancel %>" /></incentive:Anchor>
    </incentive:FormBody>
</asp:Content>
