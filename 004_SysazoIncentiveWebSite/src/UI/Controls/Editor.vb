' Rich text editor with site-wide defaults applied at Init. The Init handler adds the editor
' stylesheet to the page header once per request, then sets skin, tools file, edit modes, language
' and filters. It also adds a statistics module and the themed content stylesheet. The shadowed
' Content property returns the markup passed through Tidy.
Imports Telerik.Web.UI
Imports Sysazo.Incentive.Extensions
Imports System.Web.UI.HtmlControls
Imports System.Web.UI

Namespace UI.Controls
    Public Class Editor
        Inherits RadEditor

#Region " Constructor "

        Public Sub New()
            MyBase.New()
        End Sub

#End Region

#Region " Members "

        ''' <summary>
        ''' Default tools file path; it is read in the Init handler, so a change must be made before
        ''' Init to affect this request.
        ''' </summary>
        Private m_strSetToolsFile As String = "~/App_Data/settings/toolsfile.xml"

#End Region

#Region " Properties "

        Public Property SetToolsFile() As String
            Get
                Return m_strSetToolsFile
            End Get
            Set(ByVal value As String)
                m_strSetToolsFile = value
            End Set
        End Property

        Public Shadows Property Content() As String
            Get
                ' Shadows hides rather than overrides, so only code holding the value as Editor
                ' gets the tidied markup, while code typed as RadEditor reads the raw content.
                Return MyBase.Content.Tidy()
            End Get
            Set(ByVal value As String)
                MyBase.Content = value
            End Set
        End Property

#End Region

#Region " Private "

        Private Sub Editor_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
            ' The flag in Context.Items lives for one request, so several editors on one page add
            ' the header stylesheet only once.
            If Context.Items("editorcss") Is Nothing Then
                AddStylesheet("RadControls/IncentiveEditor.css")
                Context.Items("editorcss") = "1"
            End If

            Me.EnableEmbeddedSkins = True
            Me.Skin = "Sitefinity"
            Me.ToolsFile = SetToolsFile
            Me.EditModes = Telerik.Web.UI.EditModes.Design Or Telerik.Web.UI.EditModes.Html
            Me.StripFormattingOptions = Telerik.Web.UI.EditorStripFormattingOptions.MSWordRemoveAll
            Me.Language = Sysazo.Incentive.Web.UI.Managers.GlobalizationManager.GetLanguageName
            Me.NewLineBr = False
            ' With these two filters disabled the editor keeps script tags and leaves span markup
            ' as entered.
            Me.DisableFilter(Telerik.Web.UI.EditorFilters.RemoveScripts)
            Me.DisableFilter(Telerik.Web.UI.EditorFilters.OptimizeSpans)

            ' Show number of Words/Characters in Editor Status Bar
            Dim objStatisticsExt As New EditorModule
            ' The module name must match the editor's statistics module for the word and character
            ' counts to appear.
            objStatisticsExt.Name = "RadEditorStatistics"
            Me.Modules.Add(objStatisticsExt)

            ' The content-area stylesheet is resolved through the theme, so the edited text is
            ' styled like the active theme.
            CssFiles.Add(New EditorCssFile(Sysazo.Incentive.Web.UI.Managers.ThemeManager.GetUrl("RadControls/EditorContentArea.css")))
        End Sub

        Private Sub DisableContextMenu(ByVal strTagName As String)
            ' Adds a disabled context-menu entry for the given tag, so right-clicking that tag in
            ' the editor shows no menu.
            Dim oContextMenu As New EditorContextMenu
            With oContextMenu
                .Enabled = False
                .TagName = strTagName
            End With
            'Add the Context Menu
            ContextMenus.Add(oContextMenu)
        End Sub

        Private Sub AddStylesheet(ByVal strFilename As String)
            Dim objLink As New HtmlControls.HtmlGenericControl("link")

            With objLink
                .Attributes("href") = Sysazo.Incentive.Web.UI.Managers.ThemeManager.GetUrl(strFilename)
                .Attributes("rel") = "stylesheet"
                .Attributes("type") = "text/css"
            End With

            ' Needs a server-side page header; the link is resolved through ThemeManager so it
            ' follows the active theme.
            Page.Header.Controls.Add(objLink)
        End Sub

#End Region

    End Class

End Namespace
