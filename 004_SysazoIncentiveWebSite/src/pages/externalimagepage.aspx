<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.ExternalImagePage" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title></title>
    <link id="lnkCss" runat="server" rel="stylesheet" type="text/css" />
</head>
<body>
<form id="form1" runat="server">
    <a id="anchorAdd" runat="server"></a>
</form>
</body>
</html>
