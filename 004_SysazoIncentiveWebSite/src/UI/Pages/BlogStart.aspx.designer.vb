Namespace UI.Pages
Partial Public Class BlogStart
    
    '''<summary>
    '''locHead control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents locHead As Global.System.Web.UI.WebControls.Localize
    
    '''<summary>
    '''locCreate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents locCreate As Global.System.Web.UI.WebControls.Localize
    
    '''<summary>
    '''wm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents wm As Global.AjaxControlToolkit.TextBoxWatermarkExtender
    
    '''<summary>
    '''txtFilter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFilter As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''locOr control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents locOr As Global.System.Web.UI.WebControls.Localize
    
    '''<summary>
    '''anchorCreate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents anchorCreate As Global.System.Web.UI.HtmlControls.HtmlAnchor
    
    '''<summary>
    '''lnkPrevMost control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkPrevMost As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''lnkNextMost control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkNextMost As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''repMostViewed control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents repMostViewed As Global.Sysazo.Incentive.Web.Site.UI.Controls.Repeater
    
    '''<summary>
    '''hdnMostViewedCount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnMostViewedCount As Global.System.Web.UI.WebControls.HiddenField
    
    '''<summary>
    '''anchorRSS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents anchorRSS As Global.System.Web.UI.HtmlControls.HtmlAnchor
    
    '''<summary>
    '''lnkPrevRecent control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkPrevRecent As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''lnkNextRecent control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkNextRecent As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''repRecent control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents repRecent As Global.Sysazo.Incentive.Web.Site.UI.Controls.Repeater
    
    '''<summary>
    '''hdnRecentCount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnRecentCount As Global.System.Web.UI.WebControls.HiddenField
    
    '''<summary>
    '''divMyBlogs control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divMyBlogs As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    
    '''<summary>
    '''repMyBlogs control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents repMyBlogs As Global.System.Web.UI.WebControls.Repeater
    
    '''<summary>
    '''ctrlTagCloud control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctrlTagCloud As Global.Sysazo.Incentive.Web.Site.UI.Controls.TagCloud
    
    '''<summary>
    '''locLatestComments control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents locLatestComments As Global.System.Web.UI.WebControls.Localize
    
    '''<summary>
    '''anchorCommentsRSS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents anchorCommentsRSS As Global.System.Web.UI.HtmlControls.HtmlAnchor
    
    '''<summary>
    '''repComments control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents repComments As Global.Sysazo.Incentive.Web.Site.UI.Controls.Repeater
    
    '''<summary>
    '''hdnCommentsCount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnCommentsCount As Global.System.Web.UI.WebControls.HiddenField
    
    '''<summary>
    '''lnkPrevComments control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkPrevComments As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''lnkNextComments control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkNextComments As Global.System.Web.UI.WebControls.LinkButton
End Class
End Namespace
