Imports Sysazo.Incentive.Web.Helper

Namespace UI.Controls

    ''' <summary>
    ''' The feed package widget (widgets.xml "feedpackage", public/widgets/feedpackage.ascx): the items
    ''' of the package whose slug the widget's configuration holds ("slug"), read a page at a time
    ''' from feedservice.asmx by loadFeedPackage (controls/scripts/feeds.js).
    ''' </summary>
    Public Class FeedPackageWidget
        Inherits WidgetControlBase

        Private Const m_intPageSize As Integer = 10

        Protected WithEvents divFeed As HtmlGenericControl

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            ScriptManager.RegisterClientScriptInclude(Page, GetType(FeedPackageWidget), "feedscript", String.Format("{0}controls/scripts/feeds.js", PathHelper.RootUrl()))
            ScriptManager.RegisterStartupScript(Me, GetType(FeedPackageWidget), ClientID, String.Format("loadFeedPackage('{0}', '{1}', {2});", divFeed.ClientID, HttpUtility.JavaScriptStringEncode(WidgetConfiguration("slug")), m_intPageSize), True)
        End Sub

    End Class
End Namespace
