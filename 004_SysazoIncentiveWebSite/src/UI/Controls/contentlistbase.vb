Option Compare Text
Option Strict On

Imports System.Web.UI
Imports Sysazo.Incentive.Web.Site.UI
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports System.Web
Imports Sysazo.Incentive.Web.UI.Managers
Imports Sysazo.Incentive.Web.Site.Helper

Namespace UI.Controls
    Partial Public Class ContentListBase

    End Class

End Namespace
