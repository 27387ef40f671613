Option Strict On
Option Explicit On


Namespace UI.Pages
Partial Public Class EditPage

    '''<summary>
    '''ctlUpdStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlUpdStatus As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''divStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divStatus As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''ctlBreadCrumb control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlBreadCrumb As Global.Sysazo.Incentive.Web.Site.UI.Controls.BreadCrumb

    '''<summary>
    '''wm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents wm As Global.AjaxControlToolkit.TextBoxWatermarkExtender

    '''<summary>
    '''txtName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ctlCustomPageContainer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlCustomPageContainer As Global.Sysazo.Incentive.Web.Site.UI.Controls.CustomPageContainer

    '''<summary>
    '''wmTags control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents wmTags As Global.AjaxControlToolkit.TextBoxWatermarkExtender

    '''<summary>
    '''txtTags control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTags As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lnkSuggestTags control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkSuggestTags As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnSaveAndPublish control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSaveAndPublish As Global.Sysazo.Incentive.Web.Site.UI.Controls.Button

    '''<summary>
    '''btnSaveArticle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSaveArticle As Global.Sysazo.Incentive.Web.Site.UI.Controls.Button

    '''<summary>
    '''lnkSaveNewWorkingCopy control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkSaveNewWorkingCopy As Global.Sysazo.Incentive.Web.Site.UI.Controls.AnchorButton

    '''<summary>
    '''lnkSaveWorkingCopy control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkSaveWorkingCopy As Global.Sysazo.Incentive.Web.Site.UI.Controls.AnchorButton

    '''<summary>
    '''lnkSummary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkSummary As Global.Sysazo.Incentive.Web.Site.UI.Controls.AnchorButton

    '''<summary>
    '''lnkPublishDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkPublishDate As Global.Sysazo.Incentive.Web.Site.UI.Controls.AnchorButton

    '''<summary>
    '''lnkPreview control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkPreview As Global.Sysazo.Incentive.Web.Site.UI.Controls.AnchorButton

    '''<summary>
    '''lnkCancel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkCancel As Global.Sysazo.Incentive.Web.Site.UI.Controls.Anchor

    '''<summary>
    '''ctlWorkingCopy control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlWorkingCopy As Global.Sysazo.Incentive.Web.Site.UI.Controls.ToolbarContainer

    '''<summary>
    '''btnContinue control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnContinue As Global.Sysazo.Incentive.Web.Site.UI.Controls.ToolbarLink

    '''<summary>
    '''btnRestoreLatest control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnRestoreLatest As Global.Sysazo.Incentive.Web.Site.UI.Controls.ToolbarButton

    '''<summary>
    '''btnCompare control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCompare As Global.Sysazo.Incentive.Web.Site.UI.Controls.ToolbarLink

    '''<summary>
    '''ctlWorkingCopySave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlWorkingCopySave As Global.Sysazo.Incentive.Web.Site.UI.Controls.ToolbarContainer

    '''<summary>
    '''btnOverwriteOriginal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnOverwriteOriginal As Global.Sysazo.Incentive.Web.Site.UI.Controls.ToolbarButton

    '''<summary>
    '''btnCancelSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCancelSave As Global.Sysazo.Incentive.Web.Site.UI.Controls.ToolbarLink

    '''<summary>
    '''btnCompare2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCompare2 As Global.Sysazo.Incentive.Web.Site.UI.Controls.ToolbarLink

    '''<summary>
    '''locChangeDesc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents locChangeDesc As Global.System.Web.UI.WebControls.Localize

    '''<summary>
    '''txtChangeDescription control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtChangeDescription As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chkMinorChange control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkMinorChange As Global.Sysazo.Incentive.Web.Site.UI.Controls.CheckBox

    '''<summary>
    '''anchorSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents anchorSave As Global.Sysazo.Incentive.Web.Site.UI.Controls.Button

    '''<summary>
    '''anchorCancelCD control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents anchorCancelCD As Global.Sysazo.Incentive.Web.Site.UI.Controls.Anchor

    '''<summary>
    '''ctlUpdPreview control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlUpdPreview As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''lnkClosePreview control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkClosePreview As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''divTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divTitle As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''divDescription control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divDescription As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''divBody control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divBody As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''ctrlTagCloud control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctrlTagCloud As Global.Sysazo.Incentive.Web.Site.UI.Controls.TagCloud

    '''<summary>
    '''ctlPublishDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlPublishDate As Global.Sysazo.Incentive.Web.Site.UI.Controls.DatePicker

    '''<summary>
    '''ctlExpireDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlExpireDate As Global.Sysazo.Incentive.Web.Site.UI.Controls.DatePicker

    '''<summary>
    '''txtSummary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSummary As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ctlTimer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlTimer As Global.System.Web.UI.Timer
End Class
End Namespace
