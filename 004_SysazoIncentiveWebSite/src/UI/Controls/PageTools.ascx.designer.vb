Option Strict On
Option Explicit On

Namespace UI.Controls
Partial Public Class PageTools

    '''<summary>
    '''lnkMail control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkMail As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''rss control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rss As Global.System.Web.UI.HtmlControls.HtmlAnchor
End Class
End Namespace
