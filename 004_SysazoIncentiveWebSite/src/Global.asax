<%@ Application Language="C#" Inherits="Sysazo.Incentive.Web.Site.Global_asax" %>
