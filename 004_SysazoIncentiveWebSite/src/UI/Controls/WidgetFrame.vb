Imports System.Web.UI
Imports Telerik.Web.UI
Imports Sysazo.Incentive.Collections
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.UI.Managers

Namespace UI.Controls

    ''' <summary>
    ''' Shows the widgets of the current user's first tab of a page ("widgets", or "search" on the
    ''' search page) in the tab's columns; a signed-in user without a tab gets a start tab. The
    ''' docks' places are loaded from and saved to the widgets' states.
    ''' </summary>
    Public Class WidgetFrame
        Inherits UserControlBase

        Private m_strPageName As String
        Private m_objManager As WidgetUIManager
        Private m_colWidgets As IList(Of Model.Widget)
        Private m_objLayout As RadDockLayout
        Private m_colDocks As New List(Of String)

        ''' <summary>
        ''' The page the tabs belong to; by default "search" on the search page, else "widgets".
        ''' </summary>
        Public Property PageName() As String
            Get
                If String.IsNullOrEmpty(m_strPageName) Then
                    Return If(TypeOf Page Is UI.Pages.Search, "search", "widgets")
                End If
                Return m_strPageName
            End Get
            Set(ByVal value As String)
                m_strPageName = value
            End Set
        End Property

        ''' <summary>
        ''' Anonymous users only look.
        ''' </summary>
        Protected Overridable ReadOnly Property IsReadOnly() As Boolean
            Get
                Return UserManager.CurrentUser Is Nothing OrElse UserManager.CurrentUser.ID = -1
            End Get
        End Property

        Protected Overridable Function GetTab() As WidgetTab
            Dim colTabs As IList(Of WidgetTab) = WidgetManager.GetTabsByUser(PageName, UserManager.CurrentUser.ID)
            If colTabs.Count > 0 Then Return colTabs(0)
            If IsReadOnly Then Return Nothing
            Return m_objManager.CreateTab(Resources.incentive.StartTab, 1, 3, PageName, UserManager.CurrentUser.ID, Nothing)
        End Function

        Protected Overridable Function GetColumns(ByVal Tab As WidgetTab) As Integer
            Return Math.Max(1, Tab.Columns)
        End Function


        ''' <summary>
        ''' The docks are made in Init, so the layout can place them when Init is complete.
        ''' </summary>
        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            MyBase.OnInit(e)

            m_objManager = New WidgetUIManager(PageName, IsReadOnly)
            Dim objTab As WidgetTab = GetTab()
            If objTab Is Nothing Then
                Me.Visible = False
                Return
            End If
            m_colWidgets = WidgetManager.GetWidgetsByTab(objTab.ID)

            m_objLayout = New RadDockLayout()
            m_objLayout.ID = "layout"
            AddHandler m_objLayout.LoadDockLayout, AddressOf Layout_LoadDockLayout
            AddHandler m_objLayout.SaveDockLayout, AddressOf Layout_SaveDockLayout
            Controls.Add(m_objLayout)

            Dim objPanel As New UpdatePanel()
            objPanel.ID = "upd"
            m_objLayout.Controls.Add(objPanel)

            Dim colZones As New List(Of RadDockZone)
            For i As Integer = 1 To GetColumns(objTab)
                Dim objZone As New RadDockZone()
                objZone.ID = "zone" & i.ToString()
                objZone.CssClass = "widgetzone"
                objPanel.ContentTemplateContainer.Controls.Add(objZone)
                colZones.Add(objZone)
            Next

            For Each objWidget As Model.Widget In m_colWidgets
                Dim objDock As RadDock = m_objManager.CreateRadDock(objWidget, Page, Nothing)
                If objDock Is Nothing Then Continue For
                colZones(0).Controls.Add(objDock)
                m_colDocks.Add(objDock.UniqueName)
                If Not IsReadOnly Then m_objManager.CreateSaveStateTrigger(objDock, objPanel)
            Next
            If IsReadOnly Then Return
            ' controls/scripts/widgets.js defines SetHandleDock, the docks' OnClientInitialize.
            ScriptManager.RegisterClientScriptInclude(Page, GetType(WidgetFrame), "widgetscript", PathHelper.RootUrl & "controls/scripts/widgets.js")
            AddPendingWidgets(objTab, objPanel, colZones(0))
        End Sub

        ''' <summary>
        ''' Adds the current user's pending widgets for this page and tab (AddWidget keeps them in the
        ''' profile attribute "addfeed" as ":page,tab id,widget id,type") through the manager, and
        ''' clears them. "addwidget" names a widget of widgets.xml; another type names the widget after
        ''' "add" ("addfeedpackage": "feedpackage") and the ID is the content's slug. An entry whose
        ''' widget is not defined is dropped. The client script of AddDock docks each new widget and
        ''' posts its place back, which saves it.
        ''' </summary>
        Private Sub AddPendingWidgets(ByVal Tab As WidgetTab, ByVal Panel As UpdatePanel, ByVal Zone As RadDockZone)
            Dim objProfile As Model.Content = UserManager.CurrentUser.Profile
            If objProfile Is Nothing OrElse String.IsNullOrEmpty(objProfile.Attributes("addfeed")) Then Return
            Dim strPrefix As String = String.Format("{0},{1},", PageName, Tab.ID)
            Dim strLeft As String = String.Empty
            For Each strEntry As String In objProfile.Attributes("addfeed").Split(New Char() {":"c}, StringSplitOptions.RemoveEmptyEntries)
                If Not strEntry.StartsWith(strPrefix) Then
                    strLeft &= ":" & strEntry
                    Continue For
                End If
                Dim arrEntry As String() = strEntry.Split(","c)
                Dim strWidget As String = arrEntry(2)
                Dim objAttributes As New AttributeDictionary()
                If arrEntry(3) <> "addwidget" Then
                    strWidget = arrEntry(3).Substring(3)
                    objAttributes("slug") = arrEntry(2)
                End If
                m_objManager.AddDock(Panel, Zone, strWidget, Tab.ID, Page, objAttributes)
            Next
            If strLeft = objProfile.Attributes("addfeed") Then Return
            objProfile.Attributes("addfeed") = strLeft
            ContentManager.SetAttributes(objProfile)
            UserManager.ClearCache(UserManager.CurrentUser.Username)
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<div class=""widgetframe"">")
            RenderChildren(writer)
            writer.Write("</div>")
        End Sub

        Private Sub Layout_LoadDockLayout(ByVal sender As Object, ByVal e As DockLayoutEventArgs)
            ' Only widgets with a saved state have a place to go back to.
            Dim colSaved As New List(Of Model.Widget)
            For Each objWidget As Model.Widget In m_colWidgets
                If Not String.IsNullOrEmpty(objWidget.State) Then colSaved.Add(objWidget)
            Next
            m_objManager.LoadDockLayout(e, colSaved)
        End Sub

        Private Sub Layout_SaveDockLayout(ByVal sender As Object, ByVal e As DockLayoutEventArgs)
            If IsReadOnly Then Return
            ' Only this frame's docks: the manager deletes the widget of any state it cannot match.
            Dim colStates As New List(Of DockState)
            For Each objState As DockState In m_objLayout.GetRegisteredDocksState()
                If m_colDocks.Contains(objState.UniqueName) Then colStates.Add(objState)
            Next
            m_objManager.SaveDockLayout(colStates, m_colWidgets)
        End Sub

    End Class
End Namespace
