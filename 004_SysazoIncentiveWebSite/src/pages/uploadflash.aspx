<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.UploadFlash" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title></title>
    <link id="lnkCss" runat="server" rel="stylesheet" type="text/css" />
</head>
<body>
<form id="form1" runat="server">
    <asp:ScriptManager ID="ctlSM" runat="server"></asp:ScriptManager>
    <asp:Localize ID="Localize1" runat="server" Text="<%$ Resources:incentive, SelectFlashFile %>"></asp:Localize>
    <uc:Upload ID="ctlUpload" runat="server"></uc:Upload>
    <asp:TextBox ID="txtDescription" runat="server"></asp:TextBox>
    <asp:LinkButton ID="lnkUpload" runat="server"></asp:LinkButton>
</form>
</body>
</html>
