Option Strict On
Option Explicit On


Namespace UI.Controls
Partial Public Class Sources

    '''<summary>
    '''rptSources Kontroll.
    '''</summary>
    '''<remarks>
    '''Autogenereret felt. 
    '''Ændringer foretaget i dette felt flyttes til skjulte kodefil, 
    '''hvis det flyttes eller omdøbes.
    '''</remarks>
    Protected WithEvents rptSources As Global.System.Web.UI.WebControls.Repeater
End Class
End Namespace
