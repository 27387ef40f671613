Option Strict On
Option Explicit On

Namespace UI.Pages
Partial Public Class GeneralInformationPage

    '''<summary>
    '''ctlForm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlForm As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBody

    '''<summary>
    '''lblVersions control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblVersions As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem

    '''<summary>
    '''txtWebSiteVersion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtWebSiteVersion As Global.Sysazo.Incentive.Web.Site.UI.Controls.Label

    '''<summary>
    '''txtWebVersion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtWebVersion As Global.Sysazo.Incentive.Web.Site.UI.Controls.Label

    '''<summary>
    '''txtCoreVersion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCoreVersion As Global.Sysazo.Incentive.Web.Site.UI.Controls.Label

    '''<summary>
    '''txtDBVersion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtDBVersion As Global.Sysazo.Incentive.Web.Site.UI.Controls.Label

    '''<summary>
    '''lblLicenseKey control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLicenseKey As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem

    '''<summary>
    '''txtLicenseKey control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtLicenseKey As Global.Sysazo.Incentive.Web.Site.UI.Controls.TextBox

    '''<summary>
    '''chkEditLicense control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkEditLicense As Global.Sysazo.Incentive.Web.Site.UI.Controls.CheckBox

    '''<summary>
    '''anchorUpdateLicense control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents anchorUpdateLicense As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lblRegisteredTo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblRegisteredTo As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem

    '''<summary>
    '''txtRegisteredTo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRegisteredTo As Global.Sysazo.Incentive.Web.Site.UI.Controls.Label

    '''<summary>
    '''txtNumberOfUsers control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNumberOfUsers As Global.Sysazo.Incentive.Web.Site.UI.Controls.Label

    '''<summary>
    '''FormBodyItem1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents FormBodyItem1 As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem

    '''<summary>
    '''txtNumberOfArticles control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNumberOfArticles As Global.Sysazo.Incentive.Web.Site.UI.Controls.Label

    '''<summary>
    '''txtNumberOfBlogs control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNumberOfBlogs As Global.Sysazo.Incentive.Web.Site.UI.Controls.Label

    '''<summary>
    '''txtNumberOfPostings control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNumberOfPostings As Global.Sysazo.Incentive.Web.Site.UI.Controls.Label

    '''<summary>
    '''txtNumberOfFiles control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNumberOfFiles As Global.Sysazo.Incentive.Web.Site.UI.Controls.Label

    '''<summary>
    '''txtNumberOfComments control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNumberOfComments As Global.Sysazo.Incentive.Web.Site.UI.Controls.Label

    '''<summary>
    '''txtNumberOfUserCount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNumberOfUserCount As Global.Sysazo.Incentive.Web.Site.UI.Controls.Label

    '''<summary>
    '''btnCancel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCancel As Global.Sysazo.Incentive.Web.Site.UI.Controls.Button

    '''<summary>
    '''btnRebuild control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnRebuild As Global.Sysazo.Incentive.Web.Site.UI.Controls.AnchorButton

    '''<summary>
    '''btnClear control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnClear As Global.Sysazo.Incentive.Web.Site.UI.Controls.AnchorButton
End Class
End Namespace
