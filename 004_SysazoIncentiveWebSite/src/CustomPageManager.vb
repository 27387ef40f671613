' Loads the enabled page definitions from App_Data\settings\custompage.xml into a dictionary keyed
' by page ID, shares it across requests through the ASP.NET cache under "incentivecustompage", and
' answers template, name and description lookups from it. Each instance reads the cached
' dictionary when it is built, and PopulateList fills the cache only when the entry is absent. The
' file dependency on the insert drops the entry when the XML changes, so the next instance
' rebuilds it. Names and descriptions are per-language dictionaries resolved against the current
' UI culture, with a fallback to "en".
Imports System.Web

Public Class CustomPageManager

    ''' <summary>
    ''' One enabled page element from the XML. Name and Description are keyed by the lang attribute
    ''' of the page's child elements, and the other fields copy the page's id, control,
    ''' publiccontrol and type attributes.
    ''' </summary>
    Public Structure CustomPageDefinitionItem

        Public ID As String

        Public Name As Dictionary(Of String, String)
        Public Description As Dictionary(Of String, String)

        Public Control As String
        Public PublicControl As String
        Public Type As String

    End Structure

#Region "Private Declarations"

    ''' <summary>
    ''' Refers to the cached dictionary itself, so every instance sees the same entries, and the
    ''' field stays Nothing when no file was found.
    ''' </summary>
    Private m_objDefinitions As Dictionary(Of String, CustomPageDefinitionItem)
    Private m_strType As String = ""

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Empty constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        InitCustomPageManager()
    End Sub

    Public Sub New(ByVal Type As String)
        m_strType = Type
        InitCustomPageManager()
    End Sub

    ''' <summary>
    ''' Initializes the custom page manager
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitCustomPageManager()
        ' If custompage.xml is missing, nothing is cached, so the field stays Nothing and every
        ' new instance tries the load again; one that fails to load is cached without pages.
        If HttpContext.Current.Cache.Item("incentivecustompage") Is Nothing Then
            PopulateList()
        End If

        m_objDefinitions = HttpContext.Current.Cache.Item("incentivecustompage")
    End Sub

#End Region

#Region "Public Methods"

    Public ReadOnly Property Definitions() As Dictionary(Of String, CustomPageDefinitionItem)
        Get
            Return m_objDefinitions
        End Get
    End Property

    ''' <summary>
    ''' Returns the custom page templates allowed for the specified content item
    ''' </summary>
    ''' <param name="ContentItem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTemplates(ByVal ContentItem As Sysazo.Incentive.Model.Content) As IList(Of CustomPageDefinitionItem)

        Dim lstDefinitionItem As New List(Of CustomPageDefinitionItem)

        ' Only keys present in ContentItem.AllowedTemplates are returned, in the dictionary's
        ' enumeration order; a content item allowing none gives an empty list, not Nothing.
        If Me.Definitions.Count > 0 Then
            For Each key As String In Me.Definitions.Keys
                If ContentItem.AllowedTemplates.Contains(key) Then
                    lstDefinitionItem.Add(Me.Definitions(key))
                End If
            Next
        End If

        Return lstDefinitionItem

    End Function

    Public Function GetName(ByVal ID As String) As String

        If m_objDefinitions.ContainsKey(ID) Then
            ' The culture is reduced to its lowercased two-letter code, so a UI culture of de-DE
            ' looks up "de". A definition without that language falls back to "en", and one with
            ' neither raises KeyNotFoundException.
            If m_objDefinitions(ID).Name.ContainsKey(Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.ToLower) Then
                Return m_objDefinitions(ID).Name(Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.ToLower)
            Else
                Return m_objDefinitions(ID).Name("en")
            End If
        Else
            Return "Unknown"
        End If

    End Function

    Public Function GetDescription(ByVal ID As String) As String

        If m_objDefinitions.ContainsKey(ID) Then
            ' The language is tested on Name but read from Description; PopulateList adds both
            ' entries from the same child element, so their key sets match.
            If m_objDefinitions(ID).Name.ContainsKey(Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.ToLower) Then
                Return m_objDefinitions(ID).Description(Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.ToLower)
            Else
                Return m_objDefinitions(ID).Description("en")
            End If

        Else
            Return "Unknown"
        End If

    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Populates the list with configured custom pages
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PopulateList()

        Dim objCustomPageDefinitions As New Dictionary(Of String, CustomPageDefinitionItem)

        ' When the file is absent nothing is inserted, and the final assignment below leaves the
        ' field Nothing.
        If HttpContext.Current.Cache.Item("incentivecustompage") Is Nothing AndAlso System.IO.File.Exists(System.Web.HttpRuntime.AppDomainAppPath & "App_Data\settings\custompage.xml") Then

            Dim xmlDoc As New Xml.XmlDocument()
            Try
                ' A load failure is logged and the file counts as one without pages until it changes.
                xmlDoc.Load(System.Web.HttpRuntime.AppDomainAppPath & "App_Data\settings\custompage.xml")
            Catch ex As Exception
                Sysazo.Incentive.Web.UI.Managers.LoggingManager.Log("Unable to open custompage.xml", ex)
                xmlDoc.LoadXml("<pages />")
            End Try

            For Each element As Xml.XmlElement In xmlDoc.SelectNodes("//page")

                ' Only add enabled
                If element.GetAttribute("enable") = "1" Then

                    Dim objCustomPageDefinitionItem As New CustomPageDefinitionItem

                    objCustomPageDefinitionItem.ID = element.GetAttribute("id")
                    objCustomPageDefinitionItem.Control = element.GetAttribute("control")
                    objCustomPageDefinitionItem.PublicControl = element.GetAttribute("publiccontrol")
                    objCustomPageDefinitionItem.Name = New Dictionary(Of String, String)()
                    objCustomPageDefinitionItem.Description = New Dictionary(Of String, String)()
                    objCustomPageDefinitionItem.Type = element.GetAttribute("type")

                    ' Process localized names
                    For Each nameElement As Xml.XmlElement In element.ChildNodes
                        ' Each child element contributes one language: its text becomes the name
                        ' and its description attribute the description. A repeated lang raises
                        ' ArgumentException from Dictionary.Add, which escapes PopulateList and
                        ' leaves nothing cached.
                        objCustomPageDefinitionItem.Name.Add(nameElement.GetAttribute("lang"), nameElement.InnerText)
                        objCustomPageDefinitionItem.Description.Add(nameElement.GetAttribute("lang"), nameElement.GetAttribute("description"))
                    Next

                    ' A repeated page id throws here in the same way.
                    objCustomPageDefinitions.Add(objCustomPageDefinitionItem.ID, objCustomPageDefinitionItem)

                End If

            Next

            ' NotRemovable keeps the entry from being evicted under memory pressure, so it lives
            ' until the file dependency fires on a change to custompage.xml.
            HttpContext.Current.Cache.Insert("incentivecustompage", objCustomPageDefinitions, New System.Web.Caching.CacheDependency(System.Web.HttpRuntime.AppDomainAppPath & "App_Data\settings\custompage.xml"), System.Web.Caching.Cache.NoAbsoluteExpiration, System.Web.Caching.Cache.NoSlidingExpiration, System.Web.Caching.CacheItemPriority.NotRemovable, Nothing)

        End If

        m_objDefinitions = HttpContext.Current.Cache.Item("incentivecustompage")
    End Sub

#End Region

End Class
