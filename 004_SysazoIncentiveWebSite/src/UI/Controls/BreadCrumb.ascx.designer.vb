Option Strict On
Option Explicit On


Namespace UI.Controls
Partial Public Class BreadCrumb

    '''<summary>
    '''lblYouAreHere control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblYouAreHere As Global.System.Web.UI.WebControls.Localize

    '''<summary>
    '''repBredcrumb control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents repBredcrumb As Global.System.Web.UI.WebControls.Repeater
End Class
End Namespace
