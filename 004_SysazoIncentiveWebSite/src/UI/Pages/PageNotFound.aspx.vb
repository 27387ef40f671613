' Returns a 404 page for a missing blog, post or wiki page whose name comes from the id query
' string. The typeofpage value chooses the menu tab, the texts and the links. OnPreInit reads that
' value and stores it for OnInit, and it hides the create option for blogs and posts. OnInit sets
' the not-found status and fills the search and create links for each known type.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.Resources
Imports Sysazo.Incentive.Web.Site.UI.MasterPages
Imports Sysazo.Incentive.Web.Site.UI.Controls

Namespace UI.Pages

    Public Class PageNotFound
        Inherits PageBase

#Region " Web Form Designer Generated Code "

        Protected WithEvents ctlBody As FormBody
        Protected WithEvents lblCreatePage As FormBodyItem
        Protected WithEvents anchorCreatePage As HtmlControls.HtmlAnchor
        Protected WithEvents locCreate As Localize
        Protected WithEvents lblSearchPage As FormBodyItem
        Protected WithEvents anchorSearchPage As HtmlControls.HtmlAnchor
        Protected WithEvents locSearch As Localize

#End Region

        'Member variables
        Private m_strType As String

        'Description:   Raised before the page is initialized. Any postback changes to the page will occur here.
        'Arguments:     EventArgs
        'Returns:       A void value.
        Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)

            ' Read into a field so that OnInit can use the same value later.
            m_strType = Request.QueryString("typeofpage")
            MyBase.OnPreInit(e)

            'Select correct tab in main menu and set css
            Dim objMaster As MasterPageBase = Me.Master
            If m_strType = "blog" OrElse m_strType = "post" Then
                objMaster.SelectedMenu = "blog"
                ' Only wiki pages can be created from here, so blogs and posts hide the create
                ' link.
                lblCreatePage.Visible = False
            Else
                ' Any other value, including a missing one, selects the wiki tab.
                objMaster.SelectedMenu = "wiki"
            End If
            objMaster.BodyCssClass = "settings"
            objMaster.HelpID = "pagenotfound"
        End Sub

        'Description:   Raised when the page is initialized. Sets the not found status and the search and create links.
        'Arguments:     EventArgs instance containing the event data
        'Returns:       Void
        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            ' The name is encoded two ways. The HTML form goes into the resource texts, and the
            ' URL form goes into the query strings of the links.
            Dim strName As String = Request.QueryString("id")
            Dim strHtmlName As String = Server.HtmlEncode(strName)
            Dim strUrlName As String = Server.UrlEncode(strName)

            MyBase.OnInit(e)
            'Clearing headers
            Response.ClearHeaders()
            'Setting headers
            Response.StatusCode = 404
            Response.StatusDescription = "Not Found"

            If Not Page.IsPostBack Then
                ' Only these three values fill the texts. Any other typeofpage keeps the markup
                ' defaults, while the create link stays visible.
                Select Case m_strType
                    Case "blog"
                        ctlBody.Title = Resources.incentive.BlogNotFoundTitle
                        ctlBody.Description = Resources.incentive.BlogNotFoundDescription
                        lblSearchPage.Text = String.Format(Resources.incentive.SearchForBlogWithName, strHtmlName)
                        anchorSearchPage.HRef = String.Format("{0}search/blog?q={1}", PathHelper.RootUrl(), strUrlName)
                    Case "post"
                        ctlBody.Title = Resources.incentive.PostNotFoundTitle
                        ctlBody.Description = Resources.incentive.PostNotFoundDescription
                        lblSearchPage.Text = String.Format(Resources.incentive.SearchForPostWithName, strHtmlName)
                        ' Posts are searched in the blog search, the same as blogs.
                        anchorSearchPage.HRef = String.Format("{0}search/blog?q={1}", PathHelper.RootUrl(), strUrlName)
                    Case "wiki"
                        ' The wiki case sets no title. Its description format receives the root
                        ' URL and the name.
                        ctlBody.Description = String.Format(Resources.incentive.ArticleNotFoundDescription, PathHelper.RootUrl(), strHtmlName)
                        lblCreatePage.Text = String.Format(Resources.incentive.CreateArticleWithName, strHtmlName)
                        lblSearchPage.Text = String.Format(Resources.incentive.SearchForArticleWithName, strHtmlName)
                        ' typeofpage is URL-encoded again and forwarded. In this branch its value
                        ' is always "wiki".
                        anchorCreatePage.HRef = String.Format("{0}pages/createnewpage.aspx?name={1}&typeofpage={2}", PathHelper.RootUrl(), strUrlName, Server.UrlEncode(Request.QueryString("typeofpage")))
                        anchorSearchPage.HRef = String.Format("{0}search/wiki?q={1}", PathHelper.RootUrl(), strUrlName)
                End Select
            End If

        End Sub

    End Class
End Namespace
