Option Strict On
Option Explicit On


Namespace UI.Pages
Partial Public Class EditBlog

    '''<summary>
    '''frmEdit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmEdit As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBody

    '''<summary>
    '''lblTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitle As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem

    '''<summary>
    '''txtTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTitle As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtDescription control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtDescription As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBlogspot control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBlogspot As Global.Sysazo.Incentive.Web.Site.UI.Controls.Editor

    '''<summary>
    '''lblAvatar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblAvatar As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem

    '''<summary>
    '''pImage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pImage As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''locAvatar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents locAvatar As Global.System.Web.UI.WebControls.Localize

    '''<summary>
    '''ctlUpload control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlUpload As Global.Sysazo.Incentive.Web.Site.UI.Controls.Upload

    '''<summary>
    '''ctlPostings control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlPostings As Global.Sysazo.Incentive.Web.Site.UI.Controls.Slider

    '''<summary>
    '''radIngress control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents radIngress As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''lblAuthor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblAuthor As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem

    '''<summary>
    '''radAuthor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents radAuthor As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''lnkEditOwner control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkEditOwner As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''divSelectOwner control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divSelectOwner As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''ctlOwner control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlOwner As Global.Sysazo.Incentive.Web.Site.UI.Controls.UserLinkPicker

    '''<summary>
    '''lblCoAuthor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCoAuthor As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem

    '''<summary>
    '''radWriters control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents radWriters As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''rptWriters control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rptWriters As Global.Sysazo.Incentive.Web.Site.UI.Controls.Repeater

    '''<summary>
    '''divSelectWriters control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divSelectWriters As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''ctlWriters control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlWriters As Global.Sysazo.Incentive.Web.Site.UI.Controls.UserLinkPicker

    '''<summary>
    '''lblReaders control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblReaders As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem

    '''<summary>
    '''radReaders control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents radReaders As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''rptReaders control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rptReaders As Global.Sysazo.Incentive.Web.Site.UI.Controls.Repeater

    '''<summary>
    '''divSelectReaders control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divSelectReaders As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''ctlReaders control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlReaders As Global.Sysazo.Incentive.Web.Site.UI.Controls.UserLinkPicker

    '''<summary>
    '''lblTemplate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTemplate As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem

    '''<summary>
    '''rdoThemes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rdoThemes As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''lblCustomPages control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCustomPages As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem

    '''<summary>
    '''lstCustomPages control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lstCustomPages As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''blnMinor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents blnMinor As Global.Sysazo.Incentive.Web.Site.UI.Controls.CheckBox

    '''<summary>
    '''btnPublish control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnPublish As Global.Sysazo.Incentive.Web.Site.UI.Controls.Button

    '''<summary>
    '''anchorCancel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents anchorCancel As Global.Sysazo.Incentive.Web.Site.UI.Controls.Anchor
End Class
End Namespace
