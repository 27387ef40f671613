' Code-behind for the user theme's navigation control; it adds only an empty constructor to what
' UserControlBase provides.
Imports System.Xml.XPath

Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.UI.Managers
Imports Sysazo.Incentive.Web.Site.Helper

Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace UI.Controls.Theme.User
    Public Partial Class Navigation
        Inherits UserControlBase

        Public Sub New()
        End Sub

#Region " Event Handling "

#End Region

    End Class
End Namespace
