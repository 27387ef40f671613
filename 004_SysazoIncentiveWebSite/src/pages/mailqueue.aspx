<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.MailQueuePage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <asp:UpdatePanel ID="ctlUpd1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
        <div id="divResult" runat="server"></div>
        <incentive:Repeater ID="repList" runat="server"><ItemTemplate><div><%# Server.HtmlEncode(Convert.ToString(Eval("Recipient"))) %> - <%# Server.HtmlEncode(Convert.ToString(Eval("Subject"))) %> - <%# Server.HtmlEncode(GetStatusMessage((Sysazo.Incentive.Model.MailQueue)Container.DataItem)) %> <asp:LinkButton ID="btnReset" runat="server" OnClick="btnReset_Click" Text="<%$ Resources:incentive, ResetMailStatus %>" /> <asp:LinkButton ID="btnDelete" runat="server" OnClick="btnDelete_Click" Text="<%$ Resources:incentive, Delete %>" /></div></ItemTemplate></incentive:Repeater>
        <uc:NavigationPanel ID="ctlNavPanel" runat="server"></uc:NavigationPanel>
        <div id="divResultInfo" runat="server"></div>
        <incentive:Button ID="btnCancel" runat="server" Text="<%$ Resources:incentive, Cancel %>"></incentive:Button>
        <incentive:AnchorButton ID="btnResetStatus" runat="server" Text="Reset all"></incentive:AnchorButton>
        <incentive:AnchorButton ID="btnDeleteMail" runat="server" Text="Delete all"></incentive:AnchorButton>
    </incentive:FormBody>
</asp:Content>
