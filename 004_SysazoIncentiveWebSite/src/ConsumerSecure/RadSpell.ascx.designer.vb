Option Strict On
Option Explicit On


Namespace ConsumerSecure
Partial Public Class RadSpell

    '''<summary>
    '''RadSpellChecker1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RadSpellChecker1 As Global.Telerik.Web.UI.RadSpell
End Class
End Namespace
