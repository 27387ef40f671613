' Builds the page's tools menu for the current content item: a subscription submenu with feed
' links and an optional email-subscription toggle, then print and help entries. OnLoad adds these
' items to the Menu supplied through MenuReference and also registers feed links with the page
' through ContentHelper. The email toggle is a menu item whose URL posts back through the lnkMail
' button, so clicking it runs lnkMail_Command, which stores or removes the notification and
' retitles the same item. MenuReference must be set before Load, or no items are added.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Imports Sysazo.Incentive.Configuration
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.Site.Helper
Imports Sysazo.Incentive.Web.ExtensionMethods
Imports Sysazo.Incentive.Web.UI.Managers
Imports Sysazo.Incentive.Web.Helper

Imports Telerik.Web.UI
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.UI

Namespace UI.Controls
''' <summary>
''' This user control contains the subscription and print button
''' </summary>
Partial Class PageTools
    Inherits UserControlBase

#Region " Private Properties "

    Private m_strHelpID As String

    Private m_objMenuRef As Menu
    ''' <summary>
    ''' Kept as a field so lnkMail_Command, which runs after OnLoad in the same request, can retitle
    ''' the item OnLoad already put into the menu.
    ''' </summary>
    Private m_objEmailSubscription As New MenuItem()

#End Region


#Region " Public Properties "

    ''' <summary>
    ''' Gets or sets a value that represents the help ID of the page.
    ''' </summary>
    ''' <value>A <see cref="T:System.String"/></value>
    Public Property HelpID() As String
        Get
            Return Me.m_strHelpID
        End Get
        Set(ByVal value As String)
            Me.m_strHelpID = value
        End Set
    End Property

    Public Property MenuReference() As Menu
        Get
            Return Me.m_objMenuRef
        End Get
        Set(ByVal Value As Menu)
            Me.m_objMenuRef = Value
        End Set
    End Property

#End Region


#Region " Protected Methods "

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' Nothing is built without both current content and a target menu; the help entry is
        ' skipped too in that case.
        If CurrentContent IsNot Nothing AndAlso Me.MenuReference IsNot Nothing Then


            Dim rootNotifications As New MenuItem

            rootNotifications.Items = New List(Of MenuItem)
            rootNotifications.Text = Resources.incentive.SubscribeString

            If CurrentContent.Type <> ContentType.FeedPackage Then

                If UserManager.CurrentUser IsNot Nothing Then
                    ' A user whose ID is -1 gets no subscription entry, as if no user were signed
                    ' in.
                    If Not UserManager.CurrentUser.ID.Equals(-1) Then

                        With Me.lnkMail

                            ' No stored notification for this user and content means not
                            ' subscribed, so the link offers to subscribe; otherwise it offers to
                            ' unsubscribe.
                            If NotificationManager.Get(UserManager.CurrentUser.ID, CurrentContent.ID) Is Nothing Then

                                .CommandArgument = "subscribe"

                                Me.m_objEmailSubscription.Text = Resources.incentive.Subscribe

                            Else

                                .CommandArgument = "unsubscribe"

                                Me.m_objEmailSubscription.Text = Resources.incentive.Unsubscribe

                            End If

                            ' The menu item triggers a postback of lnkMail, so its click raises
                            ' lnkMail's Command event.
                            Me.m_objEmailSubscription.Url = "javascript:" & Page.ClientScript.GetPostBackEventReference(Me.lnkMail, vbNullString)

                        End With

                        rootNotifications.Items.Add(Me.m_objEmailSubscription)

                    End If
                End If
            End If


            If CurrentContent.Type = ContentType.Article Then

                ' RootUrl is joined to the path with no separator, so it needs a trailing slash;
                ' with slug abc the first link becomes RootUrl followed by wiki/abc/info/rss.
                rootNotifications.Items.Add(New MenuItem(Nothing, Resources.incentive.RssRevisions, Nothing, Nothing, String.Format("{0}wiki/{1}/info/rss", IncentiveConfiguration.Current.RootUrl, CurrentContent.Slug), Nothing))
                rootNotifications.Items.Add(New MenuItem(Nothing, Resources.incentive.RssSubArticles, Nothing, Nothing, String.Format("{0}wiki/{1}/rss?deep=1", IncentiveConfiguration.Current.RootUrl, CurrentContent.Slug), Nothing))
                rootNotifications.Items.Add(New MenuItem(Nothing, Resources.incentive.RssComments, Nothing, Nothing, String.Format("{0}wiki/{1}/comments/rss", IncentiveConfiguration.Current.RootUrl, CurrentContent.Slug), Nothing))


                ' The same three feed URLs are also registered with the page, using the resource
                ' strings as format patterns around the content title.
                ContentHelper.AddRssLink(Page, String.Format("{0}wiki/{1}/info/rss", IncentiveConfiguration.Current.RootUrl, CurrentContent.Slug), String.Format(Resources.incentive.RssRevisions, CurrentContent.Title))
                ContentHelper.AddRssLink(Page, String.Format("{0}wiki/{1}/rss?deep=1", IncentiveConfiguration.Current.RootUrl, CurrentContent.Slug), String.Format(Resources.incentive.RssSubArticles, CurrentContent.Title))
                ContentHelper.AddRssLink(Page, String.Format("{0}wiki/{1}/comments/rss", IncentiveConfiguration.Current.RootUrl, CurrentContent.Slug), String.Format(Resources.incentive.RssComments, CurrentContent.Title))

            ElseIf CurrentContent.Type = ContentType.Post Then

                rootNotifications.Items.Add(New MenuItem(Nothing, Resources.incentive.RssComments, Nothing, Nothing, String.Format("{0}post/{1}/comments/rss", IncentiveConfiguration.Current.RootUrl, CurrentContent.Slug), Nothing))

                ContentHelper.AddRssLink(Page, String.Format("{0}post/{1}/comments/rss", IncentiveConfiguration.Current.RootUrl, CurrentContent.Slug), String.Format(Resources.incentive.RssComments, CurrentContent.Title))

                Dim rootDisplay As New MenuItem

                With rootDisplay
                    .Text = Resources.incentive.AddBlogToMyPage
                    ' Uses the parent's slug, so adding from a post adds the blog it belongs to;
                    ' Parent must be set for posts.
                    .ClientClick = String.Format("Global_OpenWidgetWindow('{0}', this, event, 'addblog');return false;", CurrentContent.Parent.Slug)
                    .Url = "javascript:void('0');"
                End With

                rootNotifications.Items.Add(rootDisplay)

            ElseIf CurrentContent.Type = ContentType.FeedPackage Then
                ' A feed package gets a single entry titled with the content title; it has no
                ' email toggle and, below, no print entry.
                rootNotifications.Items.Add(New MenuItem(Nothing, CurrentContent.Title, Nothing, Nothing, String.Format("{0}feed/{1}/rss", IncentiveConfiguration.Current.RootUrl, CurrentContent.Slug), Nothing))
                ContentHelper.AddRssLink(Page, String.Format("{0}feed/{1}/rss", IncentiveConfiguration.Current.RootUrl, CurrentContent.Slug), CurrentContent.Title)
            Else
                ' Any other content type is treated as a blog: a postings feed, a visible feed
                ' icon link and an add-to-page entry using its own slug.
                rootNotifications.Items.Add(New MenuItem(Nothing, Resources.incentive.RssPostings, Nothing, Nothing, String.Format("{0}blog/{1}/rss", IncentiveConfiguration.Current.RootUrl, CurrentContent.Slug), Nothing))

                ContentHelper.AddRssLink(Page, String.Format("{0}blog/{1}/rss", IncentiveConfiguration.Current.RootUrl, CurrentContent.Slug), String.Format(Resources.incentive.RssPostings, CurrentContent.Title))


                Me.rss.InnerHtml = String.Format("<img src=""{0}"" alt="""" />", ThemeManager.GetUrl("img/feed-s.png"))
                Me.rss.HRef = String.Format("{0}blog/{1}/rss", IncentiveConfiguration.Current.RootUrl, CurrentContent.Slug)
                Me.rss.Title = String.Format(Resources.incentive.RssPostings, CurrentContent.Title)
                Me.rss.Visible = True

                Dim newRoot As New MenuItem()
                With newRoot
                    .Text = Resources.incentive.AddBlogToMyPage
                    .ClientClick = String.Format("Global_OpenWidgetWindow('{0}', this, event, 'addblog');return false;", CurrentContent.Slug)
                    .Url = "javascript:void('0');"
                End With

                rootNotifications.Items.Add(newRoot)
            End If

            ' Every branch above adds at least one child, so the subscription submenu is never
            ' empty.
            Me.MenuReference.Items.Add(rootNotifications)

            If CurrentContent.Type <> ContentType.FeedPackage Then

                'Add print button
                Dim rootPrint As New MenuItem()

                With rootPrint
                    .Text = Resources.incentive.Print
                    ' The script URL is a placeholder; ClientClick does the work and returns false
                    ' so the browser does not follow it.
                    .Url = "javascript:void('0');"
                    .ClientClick = "window.print(); return false;"
                End With

                Me.MenuReference.Items.Add(rootPrint)


            End If

            If Not String.IsNullOrEmpty(Me.HelpID) Then
                Dim rootHelp As New MenuItem()

                With rootHelp
                    .Text = Resources.incentive.Help
                    .Url = "javascript:void('0');"
                    ' The help address comes from PageHelper.ResolveHelpUrl and opens in a new
                    ' window.
                    .ClientClick = String.Format("window.open('{0}')", PageHelper.ResolveHelpUrl(Me.HelpID))
                End With

                Me.MenuReference.Items.Add(rootHelp)
            End If
        End If
            
           
    End Sub

#End Region

    Protected Sub lnkMail_Command(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs) Handles lnkMail.Command

        ' Postback events run after Load, so this argument is the one OnLoad set from the stored
        ' subscription in this request; the handler flips it and the item text to the opposite
        ' action before saving.
        If e.CommandArgument.ToString() = "subscribe" Then
            Me.lnkMail.CommandArgument = "unsubscribe"
            Me.m_objEmailSubscription.Text = Resources.incentive.Unsubscribe

            ' OnLoad offers the toggle only to a signed-in user whose ID is not -1, and only for
            ' non-feed content.
            NotificationManager.Insert(UserManager.CurrentUser.ID, CurrentContent.ID, True)


        Else

            Me.lnkMail.CommandArgument = "subscribe"
            Me.m_objEmailSubscription.Text = Resources.incentive.Subscribe

            NotificationManager.Remove(UserManager.CurrentUser.ID, CurrentContent.ID)

        End If

        ' Reassigned after the text change so the retitled item still posts back through lnkMail.
        Me.m_objEmailSubscription.Url = "javascript:" & Page.ClientScript.GetPostBackEventReference(Me.lnkMail, vbNullString)
    End Sub
End Class
End Namespace
