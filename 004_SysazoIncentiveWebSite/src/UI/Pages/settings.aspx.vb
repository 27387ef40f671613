Imports Sysazo.Incentive
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.Resources
Imports Sysazo.Incentive.Web.UI
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.UI.Helper
Imports Telerik.Web.UI
Imports System
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports Sysazo.Incentive.Extensions
Imports Sysazo.Incentive.Web.Site.UI.MasterPages
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.Web.Caching
Imports System.Security.Principal

Namespace UI.Pages
    Public Class Settings
        Inherits PageBase

        ''' <summary>
        ''' Default view of m_objTable, sorted by name; the repeater's data source is this view, not
        ''' the table.
        ''' </summary>
        Private m_objView As DataView
        Private m_objTable As DataTable

        Private Structure SettingItem
            Public Url As String
            Public Name As String
            Public Description As String
        End Structure

        Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
            MyBase.OnPreInit(e)

            Dim m As MasterPageBase = MyBase.Master
            m.SelectedMenu = "settings"
            m.BodyCssClass = "settingsstart"
            m.HelpID = "settingsstart"
        End Sub

        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)

            ' Columns are keyed name, url, description and id; LoadSettings and
            ' repSettings_ItemDataBound read and write those keys, not the variable names.
            Dim objColUrl As New DataColumn("name", Type.GetType("System.String"))
            Dim objColTitle As New DataColumn("url", Type.GetType("System.String"))
            Dim objColDescription As New DataColumn("description", Type.GetType("System.String"))
            Dim objColId As New DataColumn("id", Type.GetType("System.String"))

            m_objTable = New DataTable("table")
            m_objView = m_objTable.DefaultView
            m_objTable.Columns.Add(objColUrl)
            m_objTable.Columns.Add(objColTitle)
            m_objTable.Columns.Add(objColDescription)
            m_objTable.Columns.Add(objColId)
            ' Sorting the view makes the repeater list sections alphabetically by label, whatever
            ' their order in settings.xml.
            m_objView.Sort = "name asc"

            LoadSettings()
            LoadShortcuts()

            ContentHelper.SetMetaInformation(Me, Nothing, Resources.incentive.Settings, Nothing)
        End Sub

        Private Sub repSettings_ItemDataBound(sender As Object, e As RepeaterItemEventArgs) Handles repSettings.ItemDataBound
            ' Header, footer and separator items carry no data row, so only data items are filled.
            If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then
                Dim dw As DataRowView = e.Item.DataItem

                DirectCast(e.Item.FindControl("dt"), HtmlGenericControl).Attributes("class") = dw("id")

                With DirectCast(e.Item.FindControl("repAnchor"), HtmlAnchor)
                    .InnerHtml = dw("name")
                    .HRef = dw("url")
                End With

                ' The description is stripped of markup and cut to 250 characters by the Ellipsis
                ' extension.
                DirectCast(e.Item.FindControl("repDD"), HtmlGenericControl).InnerHtml = CStr(dw("description")).StripTags().Ellipsis(250)
            End If
        End Sub

        Private Sub repShortcuts_ItemDataBound(sender As Object, e As RepeaterItemEventArgs) Handles repShortcuts.ItemDataBound
            If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then
                Dim objElement As XmlElement = e.Item.DataItem

                With DirectCast(e.Item.FindControl("name"), HtmlAnchor)
                    ' Link text is localized through GetAttributeValue, but url and id are read
                    ' straight from the shortcut element itself.
                    .InnerHtml = GetAttributeValue(objElement, "text")
                    .HRef = objElement.GetAttribute("url")
                    .Attributes("class") = objElement.GetAttribute("id")
                End With
            End If
        End Sub

        Private Sub LoadSettings()
            Dim blnAuthenticated As Boolean

            Dim objSettings As XmlDocument
            ' The parsed settings.xml is cached with a file dependency, so editing the file evicts
            ' it and the next request reloads it; NotRemovable keeps it from being dropped under
            ' memory pressure.
            If HttpContext.Current.Cache("incentivesettings") IsNot Nothing Then
                objSettings = CType(HttpContext.Current.Cache("incentivesettings"), XmlDocument)
            Else
                objSettings = New XmlDocument
                objSettings.Load(HttpRuntime.AppDomainAppPath & "App_Data\settings\settings.xml")
                HttpContext.Current.Cache.Insert("incentivesettings", objSettings, New CacheDependency(HttpRuntime.AppDomainAppPath & "App_Data\settings\settings.xml"), Cache.NoAbsoluteExpiration, Cache.NoSlidingExpiration, CacheItemPriority.NotRemovable, Nothing)
            End If

            ' Only a Windows identity counts as authenticated here; forms-authenticated users are
            ' treated like anonymous ones for the auth check below.
            If HttpContext.Current.User.Identity.IsAuthenticated AndAlso TypeOf HttpContext.Current.User.Identity Is WindowsIdentity Then
                blnAuthenticated = True
            End If

            For Each objSectionNode As XmlElement In objSettings.SelectNodes("//section")
                If Not PolicyManager.HasPolicy(objSectionNode.GetAttribute("id")) Then Continue For

                ' A section with no auth attribute is always listed; auth="0" is listed only for
                ' Windows-authenticated users; any other value, such as "1", is never listed.
                If String.IsNullOrEmpty(objSectionNode.GetAttribute("auth")) OrElse (blnAuthenticated AndAlso objSectionNode.GetAttribute("auth") = "0") Then
                    Dim objRow As DataRow = m_objTable.NewRow
                    objRow.Item("name") = GetAttributeValue(objSectionNode, "text")
                    objRow.Item("url") = GetSettingUrl(objSectionNode)
                    objRow.Item("description") = GetAttributeValue(objSectionNode, "description")
                    objRow.Item("id") = objSectionNode.GetAttribute("id")

                    m_objTable.Rows.Add(objRow)
                End If
            Next

            With repSettings
                .DataSource = m_objView
                .DataBind()
            End With
        End Sub

        Private Sub LoadShortcuts()
            Dim objShortcuts As New XmlDocument
            objShortcuts.Load(HttpRuntime.AppDomainAppPath & "App_Data\settings\shortcuts.xml")

            Dim objSettingsNode As XmlNode = objShortcuts.SelectSingleNode("//settings")
            Dim objShortcutsList As XmlNodeList = objShortcuts.SelectNodes("//settings/shortcut")

            ' Shortcuts whose id has no policy are removed from the document, and the list is
            ' selected again for binding so only the remaining shortcuts appear.
            For i = 0 To objShortcutsList.Count - 1
                If Not PolicyManager.HasPolicy(CType(objShortcutsList.Item(i), XmlElement).GetAttribute("id")) Then
                    objSettingsNode.RemoveChild(objShortcutsList.Item(i))
                End If
            Next

            repShortcuts.DataSource = objShortcuts.SelectNodes("//settings/shortcut")
            repShortcuts.DataBind()
        End Sub

        Private Function GetAttributeValue(ByVal objNode As XmlElement, ByVal strAttributeName As String) As String
            ' Picks the name child whose lang matches the current two-letter language, e.g. "de",
            ' or else the first name child; the requested attribute is read from that element.
            Dim objResult As XmlNode = objNode.SelectSingleNode(String.Format("./name[@lang='{0}']", Web.UI.Managers.GlobalizationManager.GetTwoLetterLanguageName()))
            If objResult Is Nothing Then objResult = objNode.SelectSingleNode("./name")

            Return CType(objResult, XmlElement).GetAttribute(strAttributeName)
        End Function

        Private Function GetSettingUrl(ByVal objNode As XmlElement) As String
            ' An empty url sends the section to the generic editor: id "mail" with RootUrl "/"
            ' gives "/pages/editsetting.aspx?sectionid=mail". Otherwise the url attribute is
            ' appended to RootUrl.
            If String.IsNullOrEmpty(objNode.GetAttribute("url")) Then
                Return String.Concat(Web.Helper.PathHelper.RootUrl, "pages/editsetting.aspx?sectionid=", objNode.GetAttribute("id"))
            Else
                Return String.Concat(Web.Helper.PathHelper.RootUrl, objNode.GetAttribute("url"))
            End If
        End Function

    End Class
End Namespace
