<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.Settings" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <asp:Localize ID="locTitle" runat="server"></asp:Localize>
    <asp:Localize ID="Localize1" runat="server"></asp:Localize>
    <asp:UpdatePanel ID="ctlUpd1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
    <incentive:Repeater ID="repSettings" runat="server"><HeaderTemplate><dl></HeaderTemplate><ItemTemplate><dt id="dt" runat="server"><a id="repAnchor" runat="server"></a></dt><dd id="repDD" runat="server"></dd></ItemTemplate><FooterTemplate></dl></FooterTemplate></incentive:Repeater>
    <asp:HiddenField ID="hdnHitCount" runat="server"></asp:HiddenField>
    <div id="divNoResult" runat="server"></div>
    <asp:Localize ID="locRecently" runat="server"></asp:Localize>
    <asp:Repeater ID="repShortcuts" runat="server"><ItemTemplate><a id="name" runat="server"></a> </ItemTemplate></asp:Repeater>
</asp:Content>
