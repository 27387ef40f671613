<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.EditBlog" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="frmEdit" runat="server">
        <incentive:FormBodyItem ID="lblTitle" runat="server" Text="Title and description">
            <asp:TextBox ID="txtTitle" runat="server"></asp:TextBox>
            <asp:TextBox ID="txtDescription" runat="server"></asp:TextBox>
            <incentive:Editor ID="txtBlogspot" runat="server"></incentive:Editor>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblAvatar" runat="server" Text="Picture and postings">
            <p id="pImage" runat="server"></p>
            <asp:Localize ID="locAvatar" runat="server"></asp:Localize>
            <uc:Upload ID="ctlUpload" runat="server"></uc:Upload>
            <uc:Slider ID="ctlPostings" runat="server"></uc:Slider>
            <asp:RadioButtonList ID="radIngress" runat="server"><asp:ListItem Value="250">250</asp:ListItem><asp:ListItem Value="500">500</asp:ListItem><asp:ListItem Value="1000">1000</asp:ListItem></asp:RadioButtonList>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblAuthor" runat="server" Text="Author">
            <asp:RadioButtonList ID="radAuthor" runat="server" AutoPostBack="true"><asp:ListItem Text="<%$ Resources:incentive, MeString %>" Value="<%$ Resources:incentive, MeString %>" /><asp:ListItem Value=""></asp:ListItem></asp:RadioButtonList>
            <asp:LinkButton ID="lnkEditOwner" runat="server" Text="Change author"></asp:LinkButton>
            <div id="divSelectOwner" runat="server"></div>
            <uc:UserLinkPicker ID="ctlOwner" runat="server"></uc:UserLinkPicker>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblCoAuthor" runat="server" Text="Writers">
            <asp:RadioButtonList ID="radWriters" runat="server" AutoPostBack="true"><asp:ListItem Text="<%$ Resources:incentive, Everyone %>" Value="<%$ Resources:incentive, Everyone %>" /><asp:ListItem Text="<%$ Resources:incentive, MeString %>" Value="<%$ Resources:incentive, MeString %>" /><asp:ListItem Text="<%$ Resources:incentive, ChooseWriters %>" Value="<%$ Resources:incentive, ChooseWriters %>" /></asp:RadioButtonList>
            <incentive:Repeater ID="rptWriters" runat="server"><ItemTemplate><span id="spanName" runat="server"></span> <asp:LinkButton ID="lnkRemove" runat="server" OnCommand="lnkRemove_Command">x</asp:LinkButton></ItemTemplate></incentive:Repeater>
            <div id="divSelectWriters" runat="server"></div>
            <uc:UserLinkPicker ID="ctlWriters" runat="server"></uc:UserLinkPicker>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblReaders" runat="server" Text="Readers">
            <asp:RadioButtonList ID="radReaders" runat="server" AutoPostBack="true"><asp:ListItem Text="<%$ Resources:incentive, All %>" Value="<%$ Resources:incentive, All %>" /><asp:ListItem Text="<%$ Resources:incentive, MeString %>" Value="<%$ Resources:incentive, MeString %>" /><asp:ListItem Text="<%$ Resources:incentive, ChooseReaders %>" Value="<%$ Resources:incentive, ChooseReaders %>" /></asp:RadioButtonList>
            <incentive:Repeater ID="rptReaders" runat="server"><ItemTemplate><span id="spanName" runat="server"></span> <asp:LinkButton ID="lnkRemove" runat="server" OnCommand="lnkRemoveReader_Command">x</asp:LinkButton></ItemTemplate></incentive:Repeater>
            <div id="divSelectReaders" runat="server"></div>
            <uc:UserLinkPicker ID="ctlReaders" runat="server"></uc:UserLinkPicker>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblTemplate" runat="server" Text="Template">
            <asp:RadioButtonList ID="rdoThemes" runat="server"></asp:RadioButtonList>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblCustomPages" runat="server" Text="Page type">
            <asp:DropDownList ID="lstCustomPages" runat="server"></asp:DropDownList>
            <incentive:CheckBox ID="blnMinor" runat="server" Text="Minor change"></incentive:CheckBox>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnPublish" runat="server"></incentive:Button>
        <incentive:Anchor ID="anchorCancel" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Cancel %>" /></incentive:Anchor>
    </incentive:FormBody>
</asp:Content>
