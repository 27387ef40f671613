Namespace UI.Pages
Partial Public Class Widgets

    '''<summary>
    '''ctlFrame control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlFrame As Global.Sysazo.Incentive.Web.Site.UI.Controls.WidgetFrame
End Class
End Namespace
