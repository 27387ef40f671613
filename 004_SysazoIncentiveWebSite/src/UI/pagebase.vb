' Base page for the site. On each request it creates the policy manager, runs one-time startup
' cleanup, and redirects to setup or registration when required. It also sets the culture,
' registers shared client scripts and hidden fields, and fills meta information for the current
' content. The current content is loaded lazily from the id query string through ContentManager
' and cached for the page instance. Validation, access and policy checks, message output and
' top-article lookup all build on that content. Unhandled errors are saved in session and
' transferred to the exception page.
Imports System.Web.UI
Imports System.Web
Imports Sysazo.Incentive.Web.UI.Managers
Imports Sysazo.Incentive.Configuration
Imports Sysazo.Incentive.Model
Imports File = System.IO.File
Imports Sysazo.Incentive.Security
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Data
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.UI.Managers
Imports Sysazo.Incentive.Web.Site.Helper
Imports System.IO

Namespace UI
    Public Class PageBase
        Inherits Page

        ''' <summary>
        ''' Created anew in OnPreInit for each request. Master pages and user controls read it
        ''' through their own PolicyManager properties.
        ''' </summary>
        Friend PolicyManager As Managers.PolicyManager
        ''' <summary>
        ''' A derived page sets this before PreInit to skip the startup, setup and license checks in
        ''' OnPreInit.
        ''' </summary>
        Friend ExcludeAccessCheck As Boolean

#Region " Variables "

        Private m_objCurrentContent As Content
        Private m_strCurrentContentName As String

        Private m_strAction As String
        Private m_strType As String
        Private m_objPageHelper As PageHelper
#End Region

        Private m_strShowHelpText As String

        Private m_objCustomPageManager As CustomPageManager

        ''' <summary>
        ''' Performs Incentive startup tasks, like clearing the temp directory.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub PerformStartupTasks()
            Dim strDir, strFile As String

            Try
                ' Remove any old / expired temp directories.
                For Each strDir In Directory.GetDirectories(PathHelper.GetTempDir(False))
                    ' A subdirectory named work, in any letter case, is kept; every other
                    ' subdirectory is deleted with its contents.
                    If Not Path.GetFileNameWithoutExtension(strDir).ToLower = "work" Then
                        Directory.Delete(strDir, True)
                    End If
                Next

                ' Clear leftover files in the temp directory.
                For Each strFile In Directory.GetFiles(PathHelper.GetTempDir(False), "*.*")
                    File.Delete(strFile)
                Next
            Catch ex As Exception
                ' A failure stops the cleanup at that point but is only logged, so the
                ' initialization check below still runs.
                LoggingManager.Log("Error clearing temp directory.", ex)
                ' An error may be thrown if there is no access to the directory.
                ' Ignore this for now.
            End Try

            ' Make sure the initialization flag is set, if the setting is not yet 
            ' created. this is a backup in case the setup failed or if any other
            ' reason that this hasn't been set.
            If Logic.SettingsManager.Get("initialized") Is Nothing Then
                ' With no initialized setting, the incentiveinit cache flag is inserted as
                ' non-removable with no expiry. That flag makes OnPreInit redirect every checked
                ' request to setup.
                HttpContext.Current.Cache.Insert("incentiveinit", "true", Nothing, System.Web.Caching.Cache.NoAbsoluteExpiration, System.Web.Caching.Cache.NoSlidingExpiration, System.Web.Caching.CacheItemPriority.NotRemovable, Nothing)
            End If
        End Sub

        Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)

            MyBase.OnPreInit(e)

            ' Created before the access checks, so it exists even on pages that skip them.
            PolicyManager = New Managers.PolicyManager

            If Not ExcludeAccessCheck Then

                ' When the incentivefirstround cache entry is present, the startup tasks run and
                ' the entry is removed, so later requests skip them.
                If Cache("incentivefirstround") IsNot Nothing Then
                    PerformStartupTasks()
                    Cache.Remove("incentivefirstround")
                End If

                If Cache("incentiveinit") IsNot Nothing Then
                    ' The one-argument Redirect ends the response by default, so nothing after it
                    ' normally runs.
                    Response.Redirect("~/setup/default.aspx")
                    Return
                End If
                ' Registration.aspx and login.aspx are exempt by file name in any letter case, so
                ' an unlicensed site can still be registered and logged into without redirecting
                ' to itself.
                If Not LicenseManager.Info.Valid AndAlso Not Path.GetFileName(Request.CurrentExecutionFilePath).ToLower.Equals("registration.aspx") AndAlso Not Path.GetFileName(Request.CurrentExecutionFilePath).ToLower.Equals("login.aspx") Then
                    Response.Redirect(IncentiveConfiguration.Current.RootUrl & "pages/registration.aspx?reason=" & LicenseManager.Info.Reason, True)
                End If
            End If

        End Sub

        Protected Overrides Sub InitializeCulture()

            ' InitializeCulture runs before the page's controls are created, which is where
            ' ASP.NET expects the request culture to be set.
            GlobalizationManager.SetCulture()

            MyBase.InitializeCulture()
        End Sub
        Public ReadOnly Property PageHelper As PageHelper
            Get
                If m_objPageHelper Is Nothing Then
                    ' Created once per page instance and shared with controls and master pages
                    ' through their PageHelper properties.
                    m_objPageHelper = New PageHelper(Me)
                End If
                Return m_objPageHelper
            End Get
        End Property

        Private Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
            ' The exception is saved in session before the transfer so the exception page can read
            ' it; passing True to Transfer keeps the form and query string.
            Session("incentivelasterror") = Server.GetLastError
            LoggingManager.Log("An unhandled error has occurred.", Server.GetLastError)
            Server.Transfer(PathHelper.RootUrl & "pages/exception.aspx", True)
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            MyBase.OnLoad(e)

            If Not Page.ClientScript.IsClientScriptIncludeRegistered("incentivegeneralscripts") Then
                Page.ClientScript.RegisterClientScriptInclude("incentivegeneralscripts", PathHelper.RootUrl & "controls/scripts/general.js")
            End If
            If Not Page.ClientScript.IsClientScriptIncludeRegistered("flashscript") Then
                Page.ClientScript.RegisterClientScriptInclude("flashscript", PathHelper.RootUrl & "controls/scripts/AC_RunActiveContent.js")
            End If
            ' Root URL, theme URL and current content name are exposed as hidden fields for client
            ' scripts. The root URL is written under two names.
            Page.ClientScript.RegisterHiddenField("hdnRootUrl", PathHelper.RootUrl)
            Page.ClientScript.RegisterHiddenField("incentive.rooturl", PathHelper.RootUrl)
            Page.ClientScript.RegisterHiddenField("hdnThemeUrl", ThemeManager.CurrentThemeUrl)
            Page.ClientScript.RegisterHiddenField("hdnCurrentContentName", CurrentContentName)

            ' Get Meta Information (Site-Description, Site-Keywords)
            If Me.CurrentContent IsNot Nothing Then
                ' Articles and posts or blogs pass their section's resource string to
                ' SetMetaInformation; other content types pass Nothing.
                Select Case Me.CurrentContent.Type
                    Case Model.ContentType.Article
                        ContentHelper.SetMetaInformation(Me, Me.CurrentContent, Global.Sysazo.Incentive.Web.Site.Resources.incentive.WikiCentral, Nothing)
                    Case Model.ContentType.Post, Model.ContentType.Blog
                        ContentHelper.SetMetaInformation(Me, Me.CurrentContent, Global.Sysazo.Incentive.Web.Site.Resources.incentive.BlogSpace, Nothing)
                    Case Else
                        ContentHelper.SetMetaInformation(Me, Me.CurrentContent, Nothing, Nothing)
                End Select
            End If

        End Sub

        Public ReadOnly Property CustomPage As CustomPageManager
            Get
                If m_objCustomPageManager Is Nothing Then m_objCustomPageManager = New CustomPageManager
                Return m_objCustomPageManager
            End Get
        End Property
        ''' <summary>
        ''' Example: "12,34" gives PageID 12 and ContentID 34. A value without a comma fills only
        ''' PageID, and an empty or Nothing value clears both. Text after a second comma is dropped.
        ''' </summary>
        Protected Sub GetCallbackArguments(ByVal Args As String, ByRef PageID As String, ByRef ContentID As String)
            If Not String.IsNullOrEmpty(Args) Then
                If Args.IndexOf(",") > -1 Then
                    PageID = Split(Args, ",")(0)
                    ContentID = Split(Args, ",")(1)
                Else
                    PageID = Args
                    ContentID = ""
                End If
            Else
                PageID = ""
                ContentID = ""
            End If
        End Sub

        Public Sub DisplayMessage(ByVal Message As String, ByVal IsAjaxRequest As Boolean)

            If Not String.IsNullOrEmpty(Message) Then
                ' Single quotes are escaped for the JavaScript string. ScriptManager registration
                ' reaches the browser on both full and partial postbacks, and IsAjaxRequest is not
                ' read here.
                ScriptManager.RegisterClientScriptBlock(Me, Me.GetType, "incentive_displaymessage", "alert('" & Message.Replace("'", "\'") & "');", True)
            End If

        End Sub

        Public Sub DisplayMessage(ByVal Message As String)

            If Not String.IsNullOrEmpty(Message) Then
                ' Only the first message per request is shown, because later calls use the same
                ' key.
                If Not Page.ClientScript.IsClientScriptBlockRegistered("incentive_displaymessage") Then
                    Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "incentive_displaymessage", "alert('" & Message.Replace("'", "\'") & "');", True)
                End If
            End If

        End Sub

        Public Sub ExecuteScript(ByVal Script As String, ByVal IsAjaxRequest As Boolean)

            ' Partial postbacks need ScriptManager registration for the script to run. Full
            ' postbacks use ClientScript, where the first script registered under the key is the
            ' one kept.
            If IsAjaxRequest Then
                If Not String.IsNullOrEmpty(Script) Then
                    ScriptManager.RegisterStartupScript(Me, Me.GetType, "incentive_executescript", Script, True)
                End If
            Else
                If Not String.IsNullOrEmpty(Script) Then
                    If Not Page.ClientScript.IsStartupScriptRegistered("incentive_executescript") Then
                        Page.ClientScript.RegisterStartupScript(Me.GetType, "incentive_executescript", Script, True)
                    End If
                End If
            End If

        End Sub

        Public Property CurrentContent As Content

            Get
                ' Loaded at most once per page instance. When found, the name is replaced by the
                ' content's slug, so later CurrentContentName reads return the slug instead of the
                ' query-string value.
                If m_objCurrentContent Is Nothing Then
                    If Not String.IsNullOrEmpty(Me.CurrentContentName) Then
                        m_objCurrentContent = ContentManager.Get(Me.CurrentContentName)
                        If m_objCurrentContent IsNot Nothing Then
                            m_strCurrentContentName = m_objCurrentContent.Slug
                        End If
                    End If
                End If
                Return m_objCurrentContent
            End Get

            Set(ByVal value As Content)
                m_objCurrentContent = value
                If m_objCurrentContent IsNot Nothing Then
                    m_strCurrentContentName = m_objCurrentContent.Slug
                Else
                    ' Assigning Nothing clears the name, so the next CurrentContentName read falls
                    ' back to the id query string.
                    m_strCurrentContentName = ""
                End If
            End Set

        End Property

        Public ReadOnly Property CurrentContentName() As String
            Get
                If String.IsNullOrEmpty(m_strCurrentContentName) Then
                    ' Whenever the stored name is empty, it is read again from the id query
                    ' string.
                    m_strCurrentContentName = Request.QueryString("id")
                End If
                Return m_strCurrentContentName
            End Get
        End Property

        ''' <summary>
        ''' Get Action 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public ReadOnly Property Action() As String
            Get
                ' Read from the action query string while the stored value is empty.
                If String.IsNullOrEmpty(m_strAction) Then
                    m_strAction = Request.QueryString("action")
                End If
                Return m_strAction
            End Get
        End Property
        Public Sub ValidatePageRequest()

            ' Sends a 404 status and transfers to the not-found page. Server.Transfer ends the
            ' current request, so the caller does not continue.
            If CurrentContent Is Nothing Then
                With Response
                    .ClearHeaders()
                    .StatusCode = 404
                    .StatusDescription = "Not Found"
                End With
                Server.Transfer(PathHelper.RootUrl & "pages/pagenotfound.aspx")
            End If

        End Sub

        Public Sub ValidatePageRequest(ByVal Type As ContentType)

            ' Content of a different type than the one asked for is also treated as not found.
            If CurrentContent Is Nothing OrElse CurrentContent.Type <> Type Then
                With Response
                    .ClearHeaders()
                    .StatusCode = 404
                    .StatusDescription = "Not Found"
                End With
                Server.Transfer(PathHelper.RootUrl & "pages/pagenotfound.aspx")
            End If

        End Sub

        ''' <summary>
        ''' Stops at the first Controls.TextBox that has RequiredFieldText but empty Text, and shows
        ''' that RequiredFieldText as the message. Other control types are skipped.
        ''' </summary>
        Public Function ValidatePage(ByVal IsAjaxRequest As Boolean, ByVal ParamArray ControlToValidate() As Control) As Boolean
            For Each objControl As Control In ControlToValidate
                If TypeOf objControl Is Controls.TextBox Then
                    If Not String.IsNullOrEmpty(DirectCast(objControl, Controls.TextBox).RequiredFieldText) Then
                        If String.IsNullOrEmpty(DirectCast(objControl, Controls.TextBox).Text) Then
                            Me.DisplayMessage(DirectCast(objControl, Controls.TextBox).RequiredFieldText, IsAjaxRequest)
                            Return False
                        End If
                    End If
                End If
            Next
            Return True
        End Function
        Protected Sub CheckPageAccess()
            ' Only the add and edit actions can pass, checked against Create and Write rights on
            ' the current content. Any other action, or none, is denied, and the current content
            ' must already be resolved.
            Select Case Action
                Case "add"
                    If Not ContentManager.HasAccess(CurrentContent.ID, AccessMask.Create) Then Throw New Exception("You do not have access to this page.")
                Case "edit"
                    If Not ContentManager.HasAccess(CurrentContent.ID, AccessMask.Write) Then Throw New Exception("You do not have access to this page.")
                Case Else
                    Throw New Exception("You do not have access to this page.")
            End Select
        End Sub
        Protected Sub CheckPageAccess(ByVal Access As AccessMask)

            If Not ContentManager.HasAccess(CurrentContent.ID, Access) Then Throw New Exception("You do not have access to this page.")

        End Sub
        Protected Sub CheckPageAccess(ByVal IsAdmin As Boolean)

            ' The IsAdmin argument only selects this overload; the current user must always be an
            ' administrator.
            If Not UserManager.CurrentUser.IsAdmin Then Throw New Exception("You do not have access to this page.")

        End Sub
        Protected Sub CheckPolicy(ByVal PolicyID As String)

            ' The denial is an exception, which Page_Error logs and shows on the exception page.
            If Not PolicyManager.HasPolicy(PolicyID) Then
                Throw New Exception("A policy disallows you to access this page.")
            End If

        End Sub

#Region " Navigation "

        Public Function GetTopArticle() As Content
            ' Returns the first entry of CurrentContent.Parents and caches it in Context.Items
            ' under the content ID for the rest of the request.
            If String.IsNullOrEmpty(CurrentContentName) OrElse CurrentContent Is Nothing Then Return Nothing

            If Context.Items(String.Format("rootpage{0}", CurrentContent.ID)) Is Nothing Then
                Dim colRootPages As IList(Of Content)
                colRootPages = CurrentContent.Parents
                ' Content without parents is its own top article and is not cached, so Parents is
                ' read again on every call.
                If colRootPages.Count = 0 Then Return CurrentContent
                Context.Items.Add(String.Format("rootpage{0}", CurrentContent.ID), colRootPages(0))
                Return colRootPages(0)
            End If
            Return DirectCast(Context.Items(String.Format("rootpage{0}", Me.CurrentContent.ID)), Content)
        End Function

#End Region

    End Class

End Namespace
