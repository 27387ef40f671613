Option Strict On
Option Explicit On

Namespace UI.Controls
Partial Public Class NavigationPanel
    
    '''<summary>
    '''divContainer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divContainer As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    
    '''<summary>
    '''anchorPrevious control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents anchorPrevious As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''anchorNext control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents anchorNext As Global.System.Web.UI.WebControls.LinkButton
End Class
End Namespace
