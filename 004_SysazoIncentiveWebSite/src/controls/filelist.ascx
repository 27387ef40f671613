<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.FileList" %>
<%@ Register TagPrefix="uc" TagName="Likes" Src="likes.ascx" %>
<%@ Register TagPrefix="uc" TagName="Upload" Src="upload.ascx" %>
<div class="files">
    <incentive:Menu ID="menu" runat="server" Type="horizontal" />
    <div id="divNewFile" runat="server" class="newfile" style="display:none">
        <uc:Upload ID="ctlUpload" runat="server" />
        <asp:TextBox ID="txtDescription" runat="server" />
        <asp:CheckBox ID="chkUncompress" runat="server" Text="Unpack zip files" />
        <asp:LinkButton ID="lnkUploadFile" runat="server" Text="<%$ Resources:incentive, Upload %>" />
        <a id="anchorCancel" runat="server" href="#"><asp:Localize ID="locCancel" runat="server" Text="<%$ Resources:incentive, Cancel %>" /></a>
    </div>
    <asp:UpdatePanel ID="ctlUpd1" runat="server">
        <ContentTemplate>
            <div id="divFileInfo" runat="server" class="info"><asp:Localize ID="Localize2" runat="server" Text="<%$ Resources:incentive, NoItemsToDisplay %>" /></div>
            <incentive:Repeater ID="repFiles" runat="server">
                <HeaderTemplate><ul></HeaderTemplate>
                <ItemTemplate><li><a id="anchorFile" runat="server"></a> <asp:Literal ID="litDesc" runat="server" /> <span id="spanByline" runat="server" class="byline"></span> <a id="anchorEdit" runat="server"><asp:Localize runat="server" Text="<%$ Resources:incentive, Edit %>" /></a> <asp:LinkButton ID="lnkDelete" runat="server" OnClick="lnkDelete_Click" /> <uc:Likes ID="ctlLikes" runat="server" /></li></ItemTemplate>
                <FooterTemplate></ul></FooterTemplate>
            </incentive:Repeater>
        </ContentTemplate>
    </asp:UpdatePanel>
</div>
