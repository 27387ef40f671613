<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.PageNotFound" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlBody" runat="server">
        <incentive:FormBodyItem ID="lblCreatePage" runat="server">
            <a id="anchorCreatePage" runat="server">Create the page</a>
            <asp:Localize ID="locCreate" runat="server"></asp:Localize>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblSearchPage" runat="server">
            <a id="anchorSearchPage" runat="server">Search</a>
            <asp:Localize ID="locSearch" runat="server"></asp:Localize>
        </incentive:FormBodyItem>
    </incentive:FormBody>
</asp:Content>
