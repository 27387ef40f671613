' Renders a widget's header bar: an optional icon, the title with an optional RSS link, and,
' unless the parent widget is read-only, a toolbar with edit and close links. Widget name and
' read-only state come from the parent when it is a WidgetControlBase. The client ID of the
' ancestor six levels up identifies the client-side dock object that the close link closes and
' posts back. During OnLoad the widget's own stylesheet, if one exists under public\widgets, is
' queued as a startup script.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Web.UI
Imports System.IO
Imports Sysazo.Incentive.Web

Namespace UI.Controls

    Public Class WidgetHeadZone
        Inherits UserControlBase

#Region "Declarations"

        ''' <summary>
        ''' The title
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strTitle As String

        ''' <summary>
        ''' The optional RSS Url
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strRssUrl As String

#End Region

#Region "Properties"

        ''' <summary>
        ''' The title of the widget
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Title() As String
            Get
                Return m_strTitle
            End Get
            Set(ByVal value As String)
                m_strTitle = value
            End Set
        End Property

        ''' <summary>
        ''' The Rss Url
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property RssUrl() As String
            Get
                Return m_strRssUrl
            End Get
            Set(ByVal value As String)
                m_strRssUrl = value
            End Set
        End Property

#End Region

#Region "Events"

        ''' <summary>
        ''' OnLoad event
        ''' </summary>
        ''' <param name="e">Event parameters</param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)

            ' Add stylesheet(s)
            AddStylesheet()

        End Sub

        ''' <summary>
        ''' Render control
        ''' </summary>
        ''' <param name="writer">The ASPNET HtmlTextWriter</param>
        ''' <remarks></remarks>
        Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
            Dim [readOnly] As Boolean

            ' Assumes a fixed depth of six ancestors. Its ClientID names both the "Handle_" div
            ' and the client object found with $find in the close link.
            Dim ctl As Control = Me.Parent.Parent.Parent.Parent.Parent.Parent
            Dim clientId As String = ctl.ClientID
            Dim widgetValue As String = String.Empty
            Dim widgetIcon As String = String.Empty

            ' With any other parent, readOnly stays False and the name stays empty, so the toolbar
            ' is drawn and no icon is looked up.
            If TypeOf (Me.Parent) Is Base.WidgetControlBase Then
                [readOnly] = (CType(Me.Parent, Base.WidgetControlBase)).ReadOnly
                widgetValue = CType(Me.Parent, Base.WidgetControlBase).WidgetName
            End If

            ' Verify icon
            If Not String.IsNullOrEmpty(widgetValue) AndAlso File.Exists(Me.Server.MapPath("~/public/widgets/") & widgetValue & "-icon.png") Then
                widgetIcon = String.Format("{0}public/widgets/" & widgetValue & "-icon.png", Web.Helper.PathHelper.RootUrl())
            End If

            With writer
                .Write("<div class=""wh"" id=""Handle_{0}"">", clientId)

                If Not String.IsNullOrEmpty(widgetIcon) Then
                    .Write("<img src=""{0}"" alt="""" class=""icon"" />", widgetIcon)
                End If

                ' The h4 is left open so the RSS link lands inside it before it is closed.
                .Write("<h4>{0}", Me.Title)

                If Not String.IsNullOrEmpty(Me.RssUrl) Then
                    .Write("<a href=""{0}"" class=""edit rsswidget"" title=""{1}"" target=""_blank""><img src=""{2}"" alt=""{1}"" /></a>", Me.RssUrl, Resources.incentive.RSSFeed, Sysazo.Incentive.Web.UI.Managers.ThemeManager.GetUrl("img/feed-s.png"))
                End If

                .Write("</h4>")

                ' Only write the toolbar for editing widgets
                If Not [readOnly] Then

                    .Write("<ul>")

                    If HasEditZone() Then
                        ' The edit link appears only when a WidgetEditZone is a sibling of this
                        ' header.
                        .Write("<li><a href=""#"" class=""edit editwidget"" title=""{0}"">{1}</a></li>", Resources.incentive.EditWidgetProperties, Resources.incentive.Edit)
                    End If

                    ' Doubled braces are String.Format escapes for the JavaScript block. After
                    ' confirmation, the dock is marked closed and posted back with the "Close"
                    ' argument.
                    .Write("<li><a href=""#"" class=""edit closewidget"" wid=""{0}"" title=""{3}"" onclick=""if (window.confirm('{1}')) {{ var dock = $find('{0}');dock.set_closed(true);dock.doPostBack('Close'); }}return false;""><img src=""{2}"" alt=""{3}"" /></a></li>", clientId, Resources.incentive.RemoveWidgetQuestion, Sysazo.Incentive.Web.UI.Managers.ThemeManager.GetUrl("img/delete.png"), Resources.incentive.RemoveThisWidget)
                    .Write("</ul>")
                End If

                .Write("</div>")

            End With
        End Sub

        Private Function HasEditZone() As Boolean

            ' Looks only at the parent's direct children, not deeper descendants.
            For Each ctl As Control In Me.Parent.Controls
                If TypeOf (ctl) Is WidgetEditZone Then
                    Return True
                End If
            Next

            Return False

        End Function

        ''' <summary>
        ''' Collapses the Widget Client Area
        ''' </summary>
        ''' <param name="blnIsCollapsed">Boolean to set the collapse state of the widget client area</param>
        ''' <remarks>This procedure collapses or expands the Widget Client Area</remarks>
        Private Sub Collapse(ByVal blnIsCollapsed As Boolean)

            For Each ctl As Control In Me.Parent.Controls
                ' Contains matches substrings, so any class value containing "wc" qualifies.
                ' Setting display to "" drops the inline style and leaves visibility to the
                ' stylesheet.
                If TypeOf (ctl) Is HtmlControls.HtmlGenericControl AndAlso CType(ctl, HtmlControls.HtmlGenericControl).Attributes("class").Contains("wc") Then
                    If blnIsCollapsed Then
                        CType(ctl, HtmlControls.HtmlGenericControl).Style("display") = "none"
                    Else
                        CType(ctl, HtmlControls.HtmlGenericControl).Style("display") = ""
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' Adds a stylesheet
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub AddStylesheet()
            ' Verify css file
            Dim strWidgetName As String = ""
            If TypeOf (Me.Parent) Is Base.WidgetControlBase Then
                strWidgetName = (CType(Me.Parent, Base.WidgetControlBase)).WidgetName
            End If

            ' The key includes the widget name, so several instances of one widget on a page emit
            ' the script once; a second registration with the same type and key is ignored.
            If System.IO.File.Exists(String.Format("{0}public\widgets\{1}.css", Web.Helper.PathHelper.RootDir(), strWidgetName)) AndAlso Not Page.ClientScript.IsStartupScriptRegistered(String.Format("widgetcss_{0}", strWidgetName)) Then

                ' The link is appended to head on document ready from a startup script rather than
                ' added as a header control. Going through the ScriptManager also lets it run
                ' after partial-page updates.
                ScriptManager.RegisterStartupScript(Page, Me.GetType(), String.Format("widgetcss_{0}", strWidgetName), String.Format(vbCrLf & "$(document).ready(function() {{ $('head').append('<link rel=""stylesheet"" href=""{0}public/widgets/{1}.css"" type=""text/css"" />'); }} );" & vbCrLf, Web.Helper.PathHelper.RootUrl(), strWidgetName), True)
            End If
        End Sub

#End Region

    End Class
End Namespace
