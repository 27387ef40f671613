Namespace UI.Pages
Partial Public Class SearchResult

    '''<summary>
    '''pnlSearch2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlSearch2 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''wm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents wm As Global.AjaxControlToolkit.TextBoxWatermarkExtender

    '''<summary>
    '''txtQueryResult control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtQueryResult As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnSearchResult control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSearchResult As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''radAll control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents radAll As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''radWiki control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents radWiki As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''radBlog control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents radBlog As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''radFiles control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents radFiles As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''radParent control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents radParent As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''lblTagTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTagTitle As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''ctrlTag control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctrlTag As Global.Sysazo.Incentive.Web.Site.UI.Controls.TagCloud

    '''<summary>
    '''divFilter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divFilter As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''liAll control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents liAll As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''liArticles control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents liArticles As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''liBlogs control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents liBlogs As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''liPosts control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents liPosts As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''liComments control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents liComments As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''liFiles control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents liFiles As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''liUsers control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents liUsers As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''top10 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents top10 As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''top25 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents top25 As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''top50 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents top50 As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lblResultCount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblResultCount As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''lnkPrevTop control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkPrevTop As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkNextTop control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkNextTop As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lblTime control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTime As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''anchorRSS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents anchorRSS As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''indexfiles control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents indexfiles As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''externalindexfiles control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents externalindexfiles As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''repResult control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents repResult As Global.Sysazo.Incentive.Web.Site.UI.Controls.Repeater

    '''<summary>
    '''repExternalIndex control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents repExternalIndex As Global.Sysazo.Incentive.Web.Site.UI.Controls.Repeater

    '''<summary>
    '''pNotFound control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pNotFound As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''pCreateNew control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pCreateNew As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btm10 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btm10 As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''btm25 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btm25 As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''btm50 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btm50 As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lblSpaceInfo2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblSpaceInfo2 As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''lnkPrevBtm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkPrevBtm As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkNextBtm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkNextBtm As Global.System.Web.UI.HtmlControls.HtmlAnchor

End Class
End Namespace
