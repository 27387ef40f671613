<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site._default" %>
<!DOCTYPE html>
<html>
<head>
    <title></title>
    <meta http-equiv="refresh" content="0;url=pages/search.aspx" />
</head>
<body>
</body>
</html>
