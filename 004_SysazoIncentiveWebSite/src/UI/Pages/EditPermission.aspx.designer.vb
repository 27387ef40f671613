Namespace UI.Pages
Partial Public Class EditPermissionPage

    '''<summary>
    '''ctlForm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlForm As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBody

    '''<summary>
    '''ctlUpd1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlUpd1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''ctlPermissions control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlPermissions As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem

    '''<summary>
    '''ctlPermissionEditor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlPermissionEditor As Global.Sysazo.Incentive.Web.Site.UI.Controls.PermissionEditor

    '''<summary>
    '''ctlApplyOn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlApplyOn As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem

    '''<summary>
    '''radThisPage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents radThisPage As Global.Sysazo.Incentive.Web.Site.UI.Controls.RadioButton

    '''<summary>
    '''radThisPageAndSubPages control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents radThisPageAndSubPages As Global.Sysazo.Incentive.Web.Site.UI.Controls.RadioButton

    '''<summary>
    '''btnSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSave As Global.Sysazo.Incentive.Web.Site.UI.Controls.Button

    '''<summary>
    '''lnkCancel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkCancel As Global.Sysazo.Incentive.Web.Site.UI.Controls.Anchor
End Class
End Namespace
