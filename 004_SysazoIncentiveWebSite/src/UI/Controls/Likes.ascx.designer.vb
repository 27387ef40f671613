Namespace UI.Controls
Partial Public Class Likes

    '''<summary>
    '''btnlike control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnlike As Global.System.Web.UI.WebControls.LinkButton
End Class
End Namespace
