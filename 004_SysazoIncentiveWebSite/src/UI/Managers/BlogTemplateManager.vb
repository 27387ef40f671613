' Loads the enabled blog templates from App_Data\settings\blogtemplates.xml into a dictionary
' keyed by template ID, caches it under "incentivetemplates" with a dependency on that file, and
' resolves which template a content item uses. GetTemplate prefers the content's "blog.template"
' attribute and otherwise a template flagged as default. LoadTemplate then adds the template's
' stylesheet to the page header and loads its user control from public/blogtemplates, falling back
' to the default template's control. BlogTemplateItem holds one template's ID, flags and
' per-language names and descriptions.
Imports System.IO
Imports System.Web
Imports System.Web.UI

Namespace UI.Managers

    Public Class BlogTemplateManager

        ''' <summary>
        ''' Never Nothing after construction, because the constructor substitutes an empty
        ''' dictionary when nothing was cached.
        ''' </summary>
        Private m_colBlogTemplateItems As Dictionary(Of String, BlogTemplateItem)

        ''' <summary>
        ''' Returns a populated collection of BlogTemplates
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property BlogTemplates() As Dictionary(Of String, BlogTemplateItem)
            Get
                Return Me.m_colBlogTemplateItems
            End Get
        End Property

        Public Sub New()
            ' When the XML file is missing nothing is cached, so each new instance repeats the
            ' file check.
            If HttpContext.Current.Cache.Item("incentivetemplates") Is Nothing Then
                PopulateList()
            End If

            Me.m_colBlogTemplateItems = HttpContext.Current.Cache.Item("incentivetemplates")
            If Me.m_colBlogTemplateItems Is Nothing Then Me.m_colBlogTemplateItems = New Dictionary(Of String, BlogTemplateItem)
        End Sub

        ''' <summary>
        ''' Populate the blog template list
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub PopulateList()

            Dim xmlDoc As New Xml.XmlDocument

            If File.Exists(HttpRuntime.AppDomainAppPath & "App_Data\settings\blogtemplates.xml") Then

                ' Load and parse errors are not caught here and escape the constructor.
                xmlDoc.Load(HttpRuntime.AppDomainAppPath & "App_Data\settings\blogtemplates.xml")

                Dim colBlogTemplateItems As New Dictionary(Of String, BlogTemplateItem)
                For Each element As Xml.XmlElement In xmlDoc.SelectNodes("//item")

                    ' Only add enabled
                    If element.GetAttribute("enabled") = "1" Then

                        Dim objBlogTemplateItem As New BlogTemplateItem
                        With objBlogTemplateItem
                            .ID = element.GetAttribute("id")
                            .IsEnabled = (Val(element.GetAttribute("enabled")) <> 0)
                            ' Val reads leading digits, so default="1" marks a default, while a
                            ' missing or non-numeric attribute gives 0, meaning not default.
                            .IsDefault = (Val(element.GetAttribute("default")) <> 0)
                            .Name = New Dictionary(Of String, String)()
                            .Description = New Dictionary(Of String, String)()

                            ' Process localized names
                            For Each nameElement As Xml.XmlElement In element.ChildNodes
                                ' One child element per language. A repeated lang here, or a
                                ' repeated template id at the Add below, throws ArgumentException
                                ' and nothing is cached.
                                .Name.Add(nameElement.GetAttribute("lang"), nameElement.InnerText)
                                .Description.Add(nameElement.GetAttribute("lang"), nameElement.GetAttribute("description"))
                            Next

                            colBlogTemplateItems.Add(objBlogTemplateItem.ID, objBlogTemplateItem)
                        End With
                    End If

                Next
                ' NotRemovable prevents eviction under memory pressure; the entry is removed only
                ' when blogtemplates.xml changes.
                HttpContext.Current.Cache.Insert("incentivetemplates", colBlogTemplateItems, New System.Web.Caching.CacheDependency(HttpRuntime.AppDomainAppPath & "App_Data\settings\blogtemplates.xml"), System.Web.Caching.Cache.NoAbsoluteExpiration, System.Web.Caching.Cache.NoSlidingExpiration, System.Web.Caching.CacheItemPriority.NotRemovable, Nothing)

            End If

        End Sub

        Public Function GetDesciption(ByVal ID As String) As String

            If Me.m_colBlogTemplateItems.ContainsKey(ID) Then
                ' The language is the lowercased two-letter UI culture code (fr-CA becomes "fr"),
                ' tested against Name; Name and Description share keys because both are filled
                ' from the same elements. A missing language falls back to "en", which throws
                ' KeyNotFoundException if that is absent too.
                If Me.m_colBlogTemplateItems(ID).Name.ContainsKey(Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.ToLower) Then
                    Return Me.m_colBlogTemplateItems(ID).Description(Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.ToLower)
                Else
                    Return Me.m_colBlogTemplateItems(ID).Description("en")
                End If
            Else
                Return "Unknown"
            End If

        End Function

        Public Function GetName(ByVal ID As String) As String

            If Me.m_colBlogTemplateItems.ContainsKey(ID) Then
                If Me.m_colBlogTemplateItems(ID).Name.ContainsKey(Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.ToLower) Then
                    Return Me.m_colBlogTemplateItems(ID).Name(Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.ToLower)
                Else
                    Return Me.m_colBlogTemplateItems(ID).Name("en")
                End If
            Else
                Return "Unknown"
            End If

        End Function

        ''' <summary>
        ''' Returns the template item based on the content item provided
        ''' </summary>
        ''' <param name="Content"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetTemplate(ByVal Content As Model.Content) As BlogTemplateItem

            Dim objBlogTemplateItem As BlogTemplateItem = Nothing
            Dim strBlogTemplate As String = Content.Attributes("blog.template")

            ' The loop does not stop at the first match, so with several defaults the last one
            ' enumerated wins, whereas GetDefaultTemplate returns the first.
            For Each templateItem As BlogTemplateItem In Me.m_colBlogTemplateItems.Values
                If templateItem.IsDefault = True Then objBlogTemplateItem = templateItem
            Next

            ' The content's own choice overrides the default only when it names a loaded template.
            ' For example, with "a" as default and "b" present, "b" gives b, while an unknown "x"
            ' or an empty value gives a; with no default and no match, the result is Nothing.
            If Not String.IsNullOrEmpty(strBlogTemplate) AndAlso Me.m_colBlogTemplateItems.ContainsKey(strBlogTemplate) = True Then
                objBlogTemplateItem = Me.m_colBlogTemplateItems(strBlogTemplate)
            End If

            Return objBlogTemplateItem

        End Function

        ''' <summary>
        ''' Returns the first template flagged as default in enumeration order, or Nothing when none
        ''' is.
        ''' </summary>
        Public Function GetDefaultTemplate() As BlogTemplateItem
            For Each templateItem As BlogTemplateItem In Me.m_colBlogTemplateItems.Values
                If templateItem.IsDefault = True Then Return templateItem
            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' Loads a blogtemplate
        ''' </summary>
        ''' <param name="PageRef"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function LoadTemplate(ByVal PageRef As Page, ByVal ContentRef As Model.Content) As Control

            Dim ctlTemplate As Control = Nothing
            Dim objBlogTemplateItem As BlogTemplateItem = MyClass.GetTemplate(ContentRef)

            If objBlogTemplateItem IsNot Nothing Then

                Try
                    ' The stylesheet is linked whenever {ID}.css exists, whether or not the
                    ' control later loads. Page.Header is Nothing without a server-side head, and
                    ' the resulting exception ends in the error literal below.
                    If File.Exists(String.Format("{0}public\blogtemplates\{1}.css", Web.Helper.PathHelper.RootDir(), objBlogTemplateItem.ID)) Then
                        Dim objLink As New HtmlControls.HtmlLink
                        With objLink
                            .Href = String.Format("~/public/blogtemplates/{0}.css", objBlogTemplateItem.ID)
                            .Attributes("rel") = "stylesheet"
                            .Attributes("type") = "text/css"
                        End With

                        PageRef.Header.Controls.Add(objLink)
                    End If

                    If File.Exists(String.Format("{0}public\blogtemplates\{1}.ascx", Web.Helper.PathHelper.RootDir(), objBlogTemplateItem.ID)) Then
                        ctlTemplate = PageRef.LoadControl(String.Format("~/public/blogtemplates/{0}.ascx", objBlogTemplateItem.ID))
                    Else
                        ' Load first in list
                        objBlogTemplateItem = Me.GetDefaultTemplate()

                        ' The default template's control is loaded without checking for its file,
                        ' so a missing file makes LoadControl throw and the error literal is
                        ' returned. The same happens when the content's template is itself the
                        ' default and lacks its .ascx.
                        If objBlogTemplateItem IsNot Nothing Then
                            ctlTemplate = PageRef.LoadControl(String.Format("~/public/blogtemplates/{0}.ascx", objBlogTemplateItem.ID))
                        End If
                    End If

                    If ctlTemplate IsNot Nothing Then
                        Return ctlTemplate
                    End If
                Catch ex As Exception
                    ' Errors become a visible red message naming the template being loaded and the
                    ' exception text, rather than propagating to the page.
                    Return New LiteralControl(String.Format("<div style=""color:red;"">Could not load template control {0}<br /><br />{1}.</div>", objBlogTemplateItem.ID, ex.Message))
                End Try

            End If

            ' Nothing is returned when no template resolves or no control was loaded, so callers
            ' must handle Nothing.
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Plain holder for one template. The constructor stores the dictionaries it receives by
    ''' reference, so later changes to them show through.
    ''' </summary>
    Public Class BlogTemplateItem

        Public Sub New()

        End Sub

        Public Sub New(ByVal ID As String, ByVal Name As Dictionary(Of String, String), ByVal Description As Dictionary(Of String, String), ByVal IsEnabled As Boolean, ByVal IsDefault As Boolean)
            m_ID = ID
            m_Name = Name
            m_Description = Description
            m_isEnabled = IsEnabled
            m_isDefault = IsDefault
        End Sub

        Private m_ID As String

        Public Property ID() As String
            Get
                Return m_ID
            End Get
            Set(ByVal value As String)
                m_ID = value
            End Set
        End Property


        Private m_Name As Dictionary(Of String, String)

        Public Property Name() As Dictionary(Of String, String)
            Get
                Return m_Name
            End Get
            Set(ByVal value As Dictionary(Of String, String))
                m_Name = value
            End Set
        End Property


        Private m_Description As Dictionary(Of String, String)

        Public Property Description() As Dictionary(Of String, String)
            Get
                Return m_Description
            End Get
            Set(ByVal value As Dictionary(Of String, String))
                m_Description = value
            End Set
        End Property


        Private m_isEnabled As Boolean

        Public Property IsEnabled() As Boolean
            Get
                Return m_isEnabled
            End Get
            Set(ByVal value As Boolean)
                m_isEnabled = value
            End Set
        End Property

        Private m_isDefault As Boolean

        Public Property IsDefault() As Boolean
            Get
                Return m_isDefault
            End Get
            Set(ByVal value As Boolean)
                m_isDefault = value
            End Set
        End Property

    End Class
End Namespace
