Option Strict On
Option Explicit On


Namespace UI.Controls
Partial Public Class TagCloud

    '''<summary>
    '''divTagInfo Kontroll.
    '''</summary>
    '''<remarks>
    '''Autogenereret felt. 
    '''Ændringer foretaget i dette felt flyttes til skjulte kodefil, 
    '''hvis det flyttes eller omdøbes.
    '''</remarks>
    Protected WithEvents divTagInfo As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''repTags Kontroll.
    '''</summary>
    '''<remarks>
    '''Autogenereret felt. 
    '''Ændringer foretaget i dette felt flyttes til skjulte kodefil, 
    '''hvis det flyttes eller omdøbes.
    '''</remarks>
    Protected WithEvents repTags As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''repTagsAnchor Kontroll.
    '''</summary>
    '''<remarks>
    '''Autogenereret felt. 
    '''Ændringer foretaget i dette felt flyttes til skjulte kodefil, 
    '''hvis det flyttes eller omdøbes.
    '''</remarks>
    Protected WithEvents repTagsAnchor As Global.System.Web.UI.WebControls.Repeater
End Class
End Namespace
