<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.TagEdit" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <asp:UpdatePanel ID="ctlUpd1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
        <incentive:FormBodyItem ID="lblTags" runat="server" Text="Tags">
            <incentive:TitleTextBox ID="txtTags" runat="server"></incentive:TitleTextBox>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblTagCloud" runat="server" Text="Tag cloud">
            <div id="divTagInfo" runat="server"></div>
            <asp:Repeater ID="repTags" runat="server"><ItemTemplate><asp:LinkButton ID="lnkTag" runat="server" OnClick="lnkTagCloud_Click" /> </ItemTemplate></asp:Repeater>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnSave" runat="server" Text="<%$ Resources:incentive, Save %>"></incentive:Button>
        <incentive:Anchor ID="lnkCancel" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Cancel %>" /></incentive:Anchor>
    </incentive:FormBody>
</asp:Content>
