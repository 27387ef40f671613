<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.ConsumerSecure.StoreFrontSearchResultBanner" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title></title>
</head>
<body>
<form runat="server">
</form>
</body>
</html>
