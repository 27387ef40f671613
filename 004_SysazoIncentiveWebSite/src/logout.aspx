<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.Logout" %>
<!DOCTYPE html>
<html>
<head>
    <title></title>
</head>
<body>
</body>
</html>
