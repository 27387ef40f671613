Option Strict On
Option Explicit On

Namespace UI.Pages
Partial Public Class EditUserProfile

    '''<summary>
    '''frmBody control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmBody As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBody

    '''<summary>
    '''imgProfile control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents imgProfile As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lstLanguage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lstLanguage As Global.Sysazo.Incentive.Web.Site.UI.Controls.DropDownList

    '''<summary>
    '''lblUpload control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblUpload As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem

    '''<summary>
    '''ctlUpload control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlUpload As Global.Sysazo.Incentive.Web.Site.UI.Controls.Upload

    '''<summary>
    '''mobile control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mobile As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem

    '''<summary>
    '''pincodeContainer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pincodeContainer As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''pinCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pinCode As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''statusContainer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents statusContainer As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''activatedStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents activatedStatus As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''proxyContainer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents proxyContainer As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''proxyAddress control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents proxyAddress As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''activateProxy control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents activateProxy As Global.Sysazo.Incentive.Web.Site.UI.Controls.Button

    '''<summary>
    '''ctlCustomPageContainer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlCustomPageContainer As Global.Sysazo.Incentive.Web.Site.UI.Controls.CustomPageContainer

    '''<summary>
    '''btnSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSave As Global.Sysazo.Incentive.Web.Site.UI.Controls.Button

    '''<summary>
    '''lnkBack control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkBack As Global.Sysazo.Incentive.Web.Site.UI.Controls.Anchor
End Class
End Namespace
