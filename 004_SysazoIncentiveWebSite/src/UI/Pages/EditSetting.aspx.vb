' Builds a settings form at run time from one section of settings.xml and saves the entered values
' through SettingsManager. The XML document is cached with a file dependency. OnInit picks the
' section from the sectionid query value, defaulting to general, and LoadSection creates one input
' control per setting, recording each in m_objSettings. LoadConfigValues fills those controls from
' stored values on the first request, and btnSave_Click reads them back, writes them and redirects
' to the settings overview. Because LoadSection runs in Init, the dynamic controls exist again on
' postback before posted data is applied to them.
Imports System.Xml
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web
Imports Sysazo.Incentive.Web.UI
Imports Sysazo.Incentive.Web.UI.Managers
Imports Sysazo.Incentive.Web.Helper

Namespace UI.Pages
Public Class EditSettingPage
    Inherits PageBase

#Region "Declarations"

    ''' <summary>
    ''' Maps each input control's ID to the setting it edits; LoadSection fills it, and
    ''' LoadConfigValues and the save handler read it. Dictionary.Add throws if two settings reduce
    ''' to the same control ID.
    ''' </summary>
    Private m_objSettings As New Dictionary(Of String, SettingsItem)()
    Private m_strSectionID As String
    Private m_objXmlSettings As XmlDocument
    ''' <summary>
    ''' Holds "1" when the user has no Windows identity and "0" when they do; each setting's
    ''' isformauthentication attribute is compared with it to decide whether the setting is shown.
    ''' </summary>
    Private m_strAuthMode As String

#End Region

#Region "Pre init"

    Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
        MyBase.OnPreInit(e)

        ' The master page's CSS class, help ID and CheckPolicy all get the raw query value; the
        ' general default is only applied later, in OnInit.
        m_strSectionID = Request.QueryString("sectionid")

        Dim m As MasterPageBase = Master
        m.SelectedMenu = "settings"
        m.BodyCssClass = "settings " & m_strSectionID
        m.HelpID = m_strSectionID

        ' Check if user has administration / configuration rights
        CheckPolicy(m_strSectionID)

    End Sub

#End Region

#Region "Init"

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)

        ' Try to read settings from cache
        If (Cache("incentivesettings") IsNot Nothing) Then
            ' A single cached document is shared by all requests, and this page only reads from
            ' it.
            m_objXmlSettings = CType(Cache("incentivesettings"), XmlDocument)
        Else

            m_objXmlSettings = New XmlDocument()
            ' With a null resolver, the loader does not fetch external resources referenced by the
            ' file.
            m_objXmlSettings.XmlResolver = Nothing
            ' The cache entry inserted below depends on this same file, so editing settings.xml
            ' evicts it and the next request reloads it; NotRemovable keeps it from being dropped
            ' under memory pressure.
            m_objXmlSettings.Load(System.Web.HttpRuntime.AppDomainAppPath & "App_Data\settings\settings.xml")

            ' Add to cache
            Cache.Insert( _
            "incentivesettings", m_objXmlSettings, _
            New System.Web.Caching.CacheDependency(System.Web.HttpRuntime.AppDomainAppPath & "App_Data\settings\settings.xml"), _
            System.Web.Caching.Cache.NoAbsoluteExpiration, _
            System.Web.Caching.Cache.NoSlidingExpiration, _
            System.Web.Caching.CacheItemPriority.NotRemovable, Nothing)

        End If

        ' Set default to general level page
        If (String.IsNullOrEmpty(m_strSectionID)) Then m_strSectionID = "general"

        ' Check authentication
        If (Not TypeOf System.Web.HttpContext.Current.User.Identity Is System.Security.Principal.WindowsIdentity) Then
            m_strAuthMode = "1"
        Else
            m_strAuthMode = "0"
        End If

        ' Load sections 
        LoadSection(m_strSectionID)

    End Sub

#End Region

#Region "Load"

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        If (Not Page.IsPostBack) Then
            btnCancel.HRef = String.Format("{0}settings", PathHelper.RootUrl())


            ' This runs only on the first request, so on postback the controls keep the posted
            ' values instead of being reset from storage.
            LoadConfigValues()

        End If
    End Sub

#End Region

    Private Sub LoadSection(ByVal strSectionID As String)

        Dim objSectionNode As XmlElement = CType(m_objXmlSettings.SelectSingleNode("//section[@id='" & strSectionID & "']"), XmlElement)

        ' If no section matches the ID, the form gets no title, description or inputs.
        If (objSectionNode Is Nothing) Then Exit Sub

        ' Get title and description
        Dim objChildNode As XmlNode = GetChildName(objSectionNode)

        ' Set meta information
        ContentHelper.SetMetaInformation(Me, Nothing, _
                                         String.Format("{0} | {1} | {2}", GetAttribute(objChildNode, "text"), _
                                                                            Resources.incentive.Settings, _
                                                                            Master.Page.Title), Nothing)

        ctlForm.Title = GetAttribute(objChildNode, "text")
        ctlForm.Description = GetAttribute(objChildNode, "description")

        For Each objSettingNode As XmlElement In objSectionNode.SelectNodes("./setting")

            ' A setting without the isformauthentication attribute is always shown; one with it is
            ' shown only when its value equals m_strAuthMode, e.g. isformauthentication="1"
            ' appears only for users without a Windows identity.
            If (String.IsNullOrEmpty(objSettingNode.GetAttribute("isformauthentication")) OrElse _
                objSettingNode.GetAttribute("isformauthentication") = m_strAuthMode) Then

                ' Get title and description
                objChildNode = GetChildName(objSettingNode)

                ' Create new formbody item
                Dim ctlSetting As New UI.Controls.FormBodyItem()
                ctlSetting.ID = "lbl_" & objSettingNode.GetAttribute("id")
                ctlSetting.Text = GetAttribute(objChildNode, "text")
                ' Each backslash in the description is doubled before it is handed to the form
                ' item.
                ctlSetting.Description = GetAttribute(objChildNode, "description").Replace("\", "\\")

                Dim ctlInput As System.Web.UI.Control

                Select Case objSettingNode.GetAttribute("type")
                    Case "textbox"
                        ctlInput = New Controls.TextBox()
                        ' Control IDs drop the dots of the config key, e.g. id mail.server becomes
                        ' ctlmailserver; this ID is also the dictionary key.
                        ctlInput.ID = "ctl" & objSettingNode.GetAttribute("id").Replace(".", "")
                        CType(ctlInput, UI.Controls.TextBox).Width = New Unit(objSettingNode.GetAttribute("width"))
                        ' If maxlength is missing or not an integer, TryParse sets MaxLength to 0.
                        Integer.TryParse(objSettingNode.GetAttribute("maxlength"), CType(ctlInput, UI.Controls.TextBox).MaxLength)
                    Case "textarea"
                        ctlInput = New Controls.TextBox()
                        ctlInput.ID = "ctl" & objSettingNode.GetAttribute("id").Replace(".", "")
                        With CType(ctlInput, UI.Controls.TextBox)
                            .Width = New Unit(objSettingNode.GetAttribute("width"))
                            .Height = New Unit(objSettingNode.GetAttribute("height"))
                            .TextMode = TextBoxMode.MultiLine
                            Integer.TryParse(objSettingNode.GetAttribute("maxlength"), .MaxLength)
                        End With
                    Case "checkbox"
                        ctlInput = New Controls.TFSelector()
                        ctlInput.ID = "ctl" & objSettingNode.GetAttribute("id").Replace(".", "")
                    Case "listbox"
                        ctlInput = New Controls.ListBox()
                        ctlInput.ID = "ctl" & objSettingNode.GetAttribute("id").Replace(".", "")
                        CType(ctlInput, UI.Controls.ListBox).Width = New Unit(objSettingNode.GetAttribute("width"))
                        ' CInt needs the rows attribute to be numeric; a missing or non-numeric
                        ' value throws while the page is initialising.
                        CType(ctlInput, UI.Controls.ListBox).Rows = CInt(objSettingNode.GetAttribute("rows"))
                        ' Add all listitems
                        objChildNode = GetChildName(objSettingNode)

                        Dim objTmpXmlNode As XmlElement
                        ' List entries come from the child elements of the localized name node:
                        ' each child's inner text becomes the shown text and its value attribute
                        ' the stored value.
                        For Each objTmpXmlNode In objChildNode.ChildNodes
                            CType(ctlInput, UI.Controls.ListBox).Items.Add( _
                                New ListItem(objTmpXmlNode.InnerText, _
                                            objTmpXmlNode.GetAttribute("value")))
                        Next

                    Case "editor"
                        ctlInput = New Controls.Editor()
                        ctlInput.ID = "ctl" & objSettingNode.GetAttribute("id").Replace(".", "")
                        With CType(ctlInput, UI.Controls.Editor)
                            .Width = New Unit(objSettingNode.GetAttribute("width"))
                            .Height = New Unit(objSettingNode.GetAttribute("height"))
                        End With
                    Case "usergroup"
                        ' This input is loaded from the user control file rather than created with
                        ' New, so LoadConfigValues and the save handler match it by the type name
                        ' the loaded control reports.
                        ctlInput = LoadControl("~\controls\permissions\UserSearch.ascx")
                        ctlInput.ID = "ctl" & objSettingNode.GetAttribute("id").Replace(".", "")
                    Case Else
                        ' An unknown type gets a literal showing that type; a literal has no ID,
                        ' so the check below leaves it out of m_objSettings and it is never loaded
                        ' or saved.
                        ctlInput = New System.Web.UI.LiteralControl("[Unknown type: " & objSettingNode.GetAttribute("type") & "]")
                End Select

                If (Not String.IsNullOrEmpty(ctlInput.ID)) Then

                    Dim objSetting = New SettingsItem()
                    objSetting.Key = ctlInput.ID
                    objSetting.ConfigKey = objSettingNode.GetAttribute("id")
                    objSetting.Reference = ctlInput
                    ' The default text comes from a child default element and is empty when there
                    ' is none.
                    objSetting.DefaultValue = GetDefaultValue(objSettingNode)
                    Dim encrypted As Integer
                    Integer.TryParse(objSettingNode.GetAttribute("encrypted"), encrypted)
                    ' Any nonzero integer marks the setting as encrypted; a missing or non-numeric
                    ' attribute leaves 0, so it is not encrypted.
                    objSetting.Encrypted = encrypted <> 0

                    m_objSettings.Add(objSetting.Key, objSetting)

                End If

                ' Each input sits inside its labelled form item, and the items are added to
                ' ctlControls in XML order.
                ctlSetting.Controls.Add(ctlInput)
                ctlControls.Controls.Add(ctlSetting)


            End If

        Next

    End Sub

    Private Function GetDefaultValue(ByVal objXmlSetting As XmlElement) As String
        Dim objDefaultNode As XmlNode = objXmlSetting.SelectSingleNode("default")
        If (Not objDefaultNode Is Nothing) Then
            Return objDefaultNode.InnerText
        End If
        Return ""
    End Function

    Private Sub LoadConfigValues()
        Dim blnFocus As Boolean
        For Each objSetting As SettingsItem In m_objSettings.Values
            ' TypeName gives the control's runtime class name, so each case must match it exactly;
            ' a control whose type is not listed gets no value but can still take focus.
            Select Case TypeName(objSetting.Reference)
                Case "TextBox"
                    ' Encrypted text boxes are never prefilled, so their stored value is not sent
                    ' to the browser.
                    If Not objSetting.Encrypted Then
                        CType(objSetting.Reference, UI.Controls.TextBox).Text = SettingsManager.[Get](objSetting.ConfigKey, objSetting.DefaultValue)
                    End If

                Case "TFSelector"
                    ' Checkboxes default to "0" so that CBool gets a numeric string when the
                    ' setting has no stored value and no default.
                    If String.IsNullOrEmpty(objSetting.DefaultValue) Then objSetting.DefaultValue = "0"
                    CType(objSetting.Reference, UI.Controls.TFSelector).Selected = CBool( _
                        SettingsManager.[Get](objSetting.ConfigKey, objSetting.DefaultValue))
                Case "ListBox"
                    CType(objSetting.Reference, UI.Controls.ListBox).SelectedValue = SettingsManager.[Get](objSetting.ConfigKey, _
                        objSetting.DefaultValue)
                Case "Editor"
                    CType(objSetting.Reference, UI.Controls.Editor).Content = SettingsManager.[Get](objSetting.ConfigKey, _
                        objSetting.DefaultValue)
                Case "controls_permissions_usersearch_ascx"
                    Dim ct As UI.Controls.UserSearch = CType(objSetting.Reference, UI.Controls.UserSearch)
                    ct.LoadUserGroups(SettingsManager.[Get](objSetting.ConfigKey, objSetting.DefaultValue))
                    ct.DisableUserSearch = True
            End Select

            ' Only the first control the loop visits gets focus, since blnFocus starts False.
            If Not blnFocus Then
                objSetting.Reference.Focus()
                blnFocus = True
            End If
        Next
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

        ' This runs after the posted values have been applied to the controls recreated in OnInit.
        For Each objSetting As SettingsItem In m_objSettings.Values
            Select Case TypeName(objSetting.Reference)
                Case "TextBox"
                    ' Plain text boxes are written only when the text differs from the stored
                    ' value, which is fetched without a default.
                    If Not objSetting.Encrypted Then
                        If Not CType(objSetting.Reference, UI.Controls.TextBox).Text.Equals( _
                            SettingsManager.[Get](objSetting.ConfigKey)) Then
                            SettingsManager.Insert(objSetting.ConfigKey, CType(objSetting.Reference, UI.Controls.TextBox).Text)
                        End If
                    Else
                        If (objSetting.Encrypted AndAlso Not String.IsNullOrEmpty(CType(objSetting.Reference, UI.Controls.TextBox).Text)) Then
                            ' Potential security risk... only update if there is a value
                            SettingsManager.Insert(objSetting.ConfigKey, CType(objSetting.Reference, UI.Controls.TextBox).Text)
                        End If
                        ' The box is cleared in both branches, so an encrypted field holds no text
                        ' after the handler.
                        CType(objSetting.Reference, UI.Controls.TextBox).Text = ""
                    End If
                Case "TFSelector"
                    ' Boolean.GetHashCode gives 1 for True and 0 for False, so the stored value is
                    ' "1" or "0", which CBool reads back in LoadConfigValues. Unlike the text
                    ' cases, this is written even when unchanged.
                    SettingsManager.Insert(objSetting.ConfigKey, CType(objSetting.Reference, UI.Controls.TFSelector).Selected.GetHashCode().ToString())
                Case "ListBox"
                    If Not CType(objSetting.Reference, UI.Controls.ListBox).SelectedValue.Equals( _
                            SettingsManager.[Get](objSetting.ConfigKey)) Then
                        SettingsManager.Insert(objSetting.ConfigKey, CType(objSetting.Reference, UI.Controls.ListBox).SelectedValue)
                    End If
                Case "Editor"
                    If Not CType(objSetting.Reference, UI.Controls.Editor).Content.Equals( _
                            SettingsManager.[Get](objSetting.ConfigKey)) Then
                        SettingsManager.Insert(objSetting.ConfigKey, CType(objSetting.Reference, UI.Controls.Editor).Content)
                    End If
                Case "controls_permissions_usersearch_ascx"
                    ' The control turns its user and group selection into a string, which is
                    ' always written.
                    SettingsManager.Insert(objSetting.ConfigKey, CType(objSetting.Reference, UI.Controls.UserSearch).GetUserGroupsString())

            End Select
        Next

        ' Response.Redirect ends the request, so nothing after it runs.
        Response.Redirect(PathHelper.RootUrl() & "pages/settings.aspx")

    End Sub

    ''' <summary>
    ''' Returns "" for a Nothing node, so callers can pass the result of GetChildName without
    ''' checking it.
    ''' </summary>
    Private Function GetAttribute(ByVal objNode As XmlNode, ByVal strAttName As String) As String

        If (Not objNode Is Nothing) Then
            Dim objElm As XmlElement = CType(objNode, XmlElement)
            Return objElm.GetAttribute(strAttName)
        End If
        Return ""

    End Function

    Private Function GetChildName(ByVal objNode As XmlElement) As XmlNode

        ' Get current language
        Dim strTmpLanguageId = GlobalizationManager.GetTwoLetterLanguageName().ToLower()
        ' Get title and description
        Dim objChildNode As XmlNode = objNode.SelectSingleNode(String.Format("./name[@lang='{0}']", strTmpLanguageId))

        If (objChildNode Is Nothing) Then
            objChildNode = objNode.SelectSingleNode("./name")
        End If

        Return objChildNode
    End Function

    ''' <summary>
    ''' As a structure, each item read from the dictionary is a copy, so setting DefaultValue in
    ''' LoadConfigValues changes only the loop's copy.
    ''' </summary>
    Private Structure SettingsItem
        Public Key As String
        Public ConfigKey As String
        Public Reference As System.Web.UI.Control
        Public DefaultValue As String
        Public Encrypted As Boolean
    End Structure

End Class
End Namespace
