<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.InsertCode" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title></title>
    <link id="lnkCss" runat="server" rel="stylesheet" type="text/css" />
</head>
<body>
<form id="form1" runat="server">
    <select id="lstLanguage"><option value="csharp">C#</option><option value="vb">VB</option><option value="js">JavaScript</option><option value="xml">XML / HTML</option><option value="css">CSS</option><option value="sql">SQL</option><option value="java">Java</option><option value="cpp">C++</option><option value="php">PHP</option></select>
    <textarea id="txtCode" rows="12" cols="50"></textarea>
    <a href="#" onclick="window.parent.TextEditor_InsertCode(document.getElementById('txtCode').value, document.getElementById('lstLanguage').value);window.parent.KillContextMenu();return false;"><asp:Localize runat="server" Text="<%$ Resources:incentive, Insert %>" /></a>
</form>
</body>
</html>
