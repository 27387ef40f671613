' Layout wrapper for edit forms: it writes a heading with optional help link, a description, and
' then its child controls inside an edit area. Title, Description and RenderFieldset are kept in
' ViewState, so they survive postbacks. Render writes all markup itself and renders every child
' control in order, wrapped in a fieldset unless RenderFieldset is false.
Imports System.Web.UI
Imports Sysazo.Incentive.Web.Site.Helper
Imports Sysazo.Incentive.Web.UI.Managers

Namespace UI.Controls
    <ParseChildren(False)> _
    Public Class FormBody
        Inherits WebControlBase

#Region "Constructor"

        Public Sub New()
            MyBase.New()
        End Sub

#End Region

#Region " Properties "

        Public Property Title() As String
            Get
                Return ViewStateHelper.GetString(ViewState, "Title")
            End Get
            Set(ByVal value As String)
                ViewState("Title") = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return ViewStateHelper.GetString(ViewState, "Description")
            End Get
            Set(ByVal value As String)
                ViewState("Description") = value
            End Set
        End Property

        Public Property RenderFieldset() As Boolean
            Get
                ' Defaults to true, so the fieldset is written unless it is turned off explicitly.
                Return ViewStateHelper.GetBoolean(ViewState, "Fieldset", True)
            End Get
            Set(ByVal value As Boolean)
                ViewState("Fieldset") = value
            End Set
        End Property

#End Region

#Region " Protected Overrides "

        ''' <summary>
        ''' The base render is not called, so the WebControl's own tag and attributes such as
        ''' CssClass are not written; the fixed ids head, description, body and edit should appear
        ''' only once per page.
        ''' </summary>
        Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
            With writer
                .Write("<div id=""head"">")

                .Write("<h1>{0}", Title)
                ' The help icon appears only when the master page derives from MasterPageBase and
                ' has a non-empty HelpID, and the link opens in a new window.
                If Page.Master IsNot Nothing AndAlso TypeOf Page.Master Is MasterPageBase Then
                    If Not String.IsNullOrEmpty(DirectCast(Page.Master, MasterPageBase).HelpID) Then
                        writer.Write("<a href=""{0}"" target=""_blank"" class=""formhelp""><img src=""{1}"" border=""0"" align=""top"" /></a>", PageHelper.ResolveHelpUrl(DirectCast(Page.Master, MasterPageBase).HelpID), ThemeManager.GetUrl("img/help-s.png"))
                    End If
                End If
                .Write("</h1>")

                .Write("<p id=""description"">{0}</p>", Description)

                .Write("</div>")

                .Write("<div id=""body"">")

                .Write("<div id=""edit"">")

                If RenderFieldset Then
                    .Write("<fieldset>")
                End If

                ' Every child, literals included, is rendered in markup order inside the edit
                ' area.
                For Each objControl As System.Web.UI.Control In Controls
                    objControl.RenderControl(writer)
                Next objControl

                If RenderFieldset Then
                    ' The two line breaks follow the closing fieldset only; without a fieldset
                    ' nothing extra is written.
                    .Write("</fieldset><br /><br />")
                End If

                .Write("</div>")

                .Write("</div>")
            End With
        End Sub

#End Region
    End Class
End Namespace
