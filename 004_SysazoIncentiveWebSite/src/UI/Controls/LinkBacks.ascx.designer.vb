Namespace UI.Controls
Partial Public Class LinkBacks

    '''<summary>
    '''menu control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents menu As Global.Sysazo.Incentive.Web.Site.UI.Controls.Menu

    '''<summary>
    '''repItems control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents repItems As Global.Sysazo.Incentive.Web.Site.UI.Controls.Repeater
End Class
End Namespace
