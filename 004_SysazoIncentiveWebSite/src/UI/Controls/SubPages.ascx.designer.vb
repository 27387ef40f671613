Option Strict On
Option Explicit On


Namespace UI.Controls
Partial Public Class SubPages

    '''<summary>
    '''menu Kontroll.
    '''</summary>
    '''<remarks>
    '''Autogenereret felt. 
    '''Ændringer foretaget i dette felt flyttes til skjulte kodefil, 
    '''hvis det flyttes eller omdøbes.
    '''</remarks>
    Protected WithEvents menu As Global.Sysazo.Incentive.Web.Site.UI.Controls.Menu

    '''<summary>
    '''anchorBack Kontroll.
    '''</summary>
    '''<remarks>
    '''Autogenereret felt. 
    '''Ændringer foretaget i dette felt flyttes til skjulte kodefil, 
    '''hvis det flyttes eller omdøbes.
    '''</remarks>
    Protected WithEvents anchorBack As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''pInfo Kontroll.
    '''</summary>
    '''<remarks>
    '''Autogenereret felt. 
    '''Ændringer foretaget i dette felt flyttes til skjulte kodefil, 
    '''hvis det flyttes eller omdøbes.
    '''</remarks>
    Protected WithEvents pInfo As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''ctlUpd1 Kontroll.
    '''</summary>
    '''<remarks>
    '''Autogenereret felt. 
    '''Ændringer foretaget i dette felt flyttes til skjulte kodefil, 
    '''hvis det flyttes eller omdøbes.
    '''</remarks>
    Protected WithEvents ctlUpd1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''repItems Kontroll.
    '''</summary>
    '''<remarks>
    '''Autogenereret felt. 
    '''Ændringer foretaget i dette felt flyttes til skjulte kodefil, 
    '''hvis det flyttes eller omdøbes.
    '''</remarks>
    Protected WithEvents repItems As Global.Sysazo.Incentive.Web.Site.UI.Controls.Repeater

    '''<summary>
    '''hdnPageIndex Kontroll.
    '''</summary>
    '''<remarks>
    '''Autogenereret felt. 
    '''Ændringer foretaget i dette felt flyttes til skjulte kodefil, 
    '''hvis det flyttes eller omdøbes.
    '''</remarks>
    Protected WithEvents hdnPageIndex As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''divNav Kontroll.
    '''</summary>
    '''<remarks>
    '''Autogenereret felt. 
    '''Ændringer foretaget i dette felt flyttes til skjulte kodefil, 
    '''hvis det flyttes eller omdøbes.
    '''</remarks>
    Protected WithEvents divNav As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblResultCount Kontroll.
    '''</summary>
    '''<remarks>
    '''Autogenereret felt. 
    '''Ændringer foretaget i dette felt flyttes til skjulte kodefil, 
    '''hvis det flyttes eller omdøbes.
    '''</remarks>
    Protected WithEvents lblResultCount As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''lnkPrevious Kontroll.
    '''</summary>
    '''<remarks>
    '''Autogenereret felt. 
    '''Ændringer foretaget i dette felt flyttes til skjulte kodefil, 
    '''hvis det flyttes eller omdøbes.
    '''</remarks>
    Protected WithEvents lnkPrevious As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lnkNext Kontroll.
    '''</summary>
    '''<remarks>
    '''Autogenereret felt. 
    '''Ændringer foretaget i dette felt flyttes til skjulte kodefil, 
    '''hvis det flyttes eller omdøbes.
    '''</remarks>
    Protected WithEvents lnkNext As Global.System.Web.UI.WebControls.LinkButton
End Class
End Namespace
