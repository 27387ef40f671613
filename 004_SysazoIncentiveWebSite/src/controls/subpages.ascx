<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.SubPages" %>
<div class="subpages">
    <incentive:Menu ID="menu" runat="server" Type="horizontal" />
    <a id="anchorBack" runat="server" class="back">&laquo;</a>
    <p id="pInfo" runat="server" visible="false" class="info"><asp:Localize runat="server" Text="<%$ Resources:incentive, NoItemsToDisplay %>" /></p>
    <asp:UpdatePanel ID="ctlUpd1" runat="server">
        <ContentTemplate>
            <incentive:Repeater ID="repItems" runat="server">
                <HeaderTemplate><ul></HeaderTemplate>
                <ItemTemplate><li><a id="anchorLink" runat="server"></a><div id="divByline" runat="server" class="byline"></div></li></ItemTemplate>
                <FooterTemplate></ul></FooterTemplate>
            </incentive:Repeater>
            <asp:HiddenField ID="hdnPageIndex" runat="server" />
            <div id="divNav" runat="server" visible="false" class="navigation">
                <asp:Literal ID="lblResultCount" runat="server" />
                <asp:LinkButton ID="lnkPrevious" runat="server" OnCommand="Navigate_OnCommand" Text="&laquo;" />
                <asp:LinkButton ID="lnkNext" runat="server" OnCommand="Navigate_OnCommand" Text="&raquo;" />
            </div>
        </ContentTemplate>
    </asp:UpdatePanel>
</div>
