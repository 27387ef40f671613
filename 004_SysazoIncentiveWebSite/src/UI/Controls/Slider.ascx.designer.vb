Option Strict On
Option Explicit On

Namespace UI.Controls
Partial Public Class Slider

    '''<summary>
    '''UpdatePanel1 Kontroll.
    '''</summary>
    '''<remarks>
    '''Autogenereret felt. 
    '''Ændringer foretaget i dette felt flyttes til skjulte kodefil, 
    '''hvis det flyttes eller omdøbes.
    '''</remarks>
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''txtSlider Kontroll.
    '''</summary>
    '''<remarks>
    '''Autogenereret felt. 
    '''Ændringer foretaget i dette felt flyttes til skjulte kodefil, 
    '''hvis det flyttes eller omdøbes.
    '''</remarks>
    Protected WithEvents txtSlider As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ctlSlider Kontroll.
    '''</summary>
    '''<remarks>
    '''Autogenereret felt. 
    '''Ændringer foretaget i dette felt flyttes til skjulte kodefil, 
    '''hvis det flyttes eller omdøbes.
    '''</remarks>
    Protected WithEvents ctlSlider As Global.AjaxControlToolkit.SliderExtender

    '''<summary>
    '''txtBound Kontroll.
    '''</summary>
    '''<remarks>
    '''Autogenereret felt. 
    '''Ændringer foretaget i dette felt flyttes til skjulte kodefil, 
    '''hvis det flyttes eller omdøbes.
    '''</remarks>
    Protected WithEvents txtBound As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtMinMax Kontroll.
    '''</summary>
    '''<remarks>
    '''Autogenereret felt. 
    '''Ændringer foretaget i dette felt flyttes til skjulte kodefil, 
    '''hvis det flyttes eller omdøbes.
    '''</remarks>
    Protected WithEvents txtMinMax As Global.System.Web.UI.WebControls.TextBox
End Class
End Namespace
