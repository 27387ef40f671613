Option Strict On
Option Explicit On


Namespace UI.Setup
Partial Public Class setup

    '''<summary>
    '''introduction control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents introduction As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''license control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents license As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''authentication control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents authentication As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''summary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents summary As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''contentPlh control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents contentPlh As Global.System.Web.UI.WebControls.ContentPlaceHolder

    '''<summary>
    '''navigationPlh control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents navigationPlh As Global.System.Web.UI.WebControls.ContentPlaceHolder
End Class
End Namespace
