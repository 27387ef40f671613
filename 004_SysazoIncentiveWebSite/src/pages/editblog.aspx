<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.EditBlog" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="frmEdit" runat="server">
        <incentive:FormBodyItem ID="lblTitle" runat="server">
            <asp:TextBox ID="txtTitle" runat="server"></asp:TextBox>
            <asp:TextBox ID="txtDescription" runat="server"></asp:TextBox>
            <incentive:Editor ID="txtBlogspot" runat="server"></incentive:Editor>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblAvatar" runat="server">
            <p id="pImage" runat="server"></p>
            <asp:Localize ID="locAvatar" runat="server"></asp:Localize>
            <uc:Upload ID="ctlUpload" runat="server"></uc:Upload>
            <uc:Slider ID="ctlPostings" runat="server"></uc:Slider>
            <asp:RadioButtonList ID="radIngress" runat="server"></asp:RadioButtonList>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblAuthor" runat="server">
            <asp:RadioButtonList ID="radAuthor" runat="server"></asp:RadioButtonList>
            <asp:LinkButton ID="lnkEditOwner" runat="server"></asp:LinkButton>
            <div id="divSelectOwner" runat="server"></div>
            <uc:UserLinkPicker ID="ctlOwner" runat="server"></uc:UserLinkPicker>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblCoAuthor" runat="server">
            <asp:RadioButtonList ID="radWriters" runat="server"></asp:RadioButtonList>
            <incentive:Repeater ID="rptWriters" runat="server"></incentive:Repeater>
            <div id="divSelectWriters" runat="server"></div>
            <uc:UserLinkPicker ID="ctlWriters" runat="server"></uc:UserLinkPicker>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblReaders" runat="server">
            <asp:RadioButtonList ID="radReaders" runat="server"></asp:RadioButtonList>
            <incentive:Repeater ID="rptReaders" runat="server"></incentive:Repeater>
            <div id="divSelectReaders" runat="server"></div>
            <uc:UserLinkPicker ID="ctlReaders" runat="server"></uc:UserLinkPicker>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblTemplate" runat="server">
            <asp:RadioButtonList ID="rdoThemes" runat="server"></asp:RadioButtonList>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblCustomPages" runat="server">
            <asp:DropDownList ID="lstCustomPages" runat="server"></asp:DropDownList>
            <incentive:CheckBox ID="blnMinor" runat="server"></incentive:CheckBox>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnPublish" runat="server"></incentive:Button>
        <incentive:Anchor ID="anchorCancel" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Cancel %>" /></incentive:Anchor>
    </incentive:FormBody>
</asp:Content>
