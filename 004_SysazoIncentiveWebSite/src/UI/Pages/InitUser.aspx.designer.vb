Namespace UI.Pages
Partial Public Class InitUser

    '''<summary>
    '''lstLanguage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lstLanguage As Global.Sysazo.Incentive.Web.Site.UI.Controls.DropDownList

    '''<summary>
    '''ctlCustomPageContainer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlCustomPageContainer As Global.Sysazo.Incentive.Web.Site.UI.Controls.CustomPageContainer

    '''<summary>
    '''btnContinue control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnContinue As Global.Sysazo.Incentive.Web.Site.UI.Controls.Button
End Class
End Namespace
