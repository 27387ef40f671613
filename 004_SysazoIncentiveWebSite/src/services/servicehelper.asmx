<%@ WebService Language="C#" Class="Sysazo.Incentive.Web.Site.ServiceHelper" %>
