Imports System
Imports System.Collections.Generic
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Imports Sysazo.Incentive
Imports Sysazo.Incentive.Extensions
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper

Namespace UI.Controls
Public Class TagCloud
    Inherits UserControlBase

    Private m_strOnClientClick As String
    Private m_blnUseAnchor As Boolean
    Private m_strSlug As String
    ''' <summary>
    ''' Evaluated when the control is constructed, so the default is the site root followed by
    ''' "tag/".
    ''' </summary>
    Private m_strLinkRootUrl As String = String.Format("{0}tag/", PathHelper.RootUrl())

    ''' <summary>
    ''' Raised from lnkTagCloud_Click with the full tag name. This happens only in the link-button
    ''' mode.
    ''' </summary>
    Public Event TagClick(ByVal TagName As String)

    ''' <summary>
    ''' Script text for each link button. Any "{0}" is replaced with the JavaScript-escaped tag
    ''' name, and ";return false;" is appended. So "filter('{0}')" with tag a'b becomes
    ''' "filter('a\'b');return false;". Returning false cancels the postback, so TagClick is not
    ''' raised while this is set.
    ''' </summary>
    Public Property OnClientClick As String
        Get
            Return Me.m_strOnClientClick
        End Get
        Set(value As String)
            Me.m_strOnClientClick = value
        End Set
    End Property

    ''' <summary>
    ''' True renders plain links to tag pages through repTagsAnchor. False renders postback link
    ''' buttons through repTags.
    ''' </summary>
    Public Property UseAnchor As Boolean
        Get
            Return Me.m_blnUseAnchor
        End Get
        Set(value As Boolean)
            Me.m_blnUseAnchor = value
        End Set
    End Property

    Public Property LinkRootUrl() As String
        Get
            Return Me.m_strLinkRootUrl
        End Get
        Set(value As String)
            Me.m_strLinkRootUrl = value
        End Set
    End Property

    Public Property Slug() As String
        Get
            Return m_strSlug
        End Get
        Set(ByVal value As String)
            m_strSlug = value
        End Set
    End Property


    Public Sub LoadTags(ByVal Tags As IList(Of Tag))
        ' Tags must not be Nothing. Only the repeater chosen by UseAnchor is bound.
        If Tags.Count > 0 Then
            If Me.UseAnchor Then
                repTagsAnchor.DataSource = Tags
                repTagsAnchor.DataBind()
            Else
                repTags.DataSource = Tags
                repTags.DataBind()
            End If
            divTagInfo.Visible = False
        Else
            ' With no tags, both repeaters are bound without a source so that neither shows stale
            ' rows, and the "no items" message is shown instead.
            repTags.DataBind()
            repTagsAnchor.DataBind()
            divTagInfo.Visible = True
            divTagInfo.InnerHtml = Resources.incentive.NoItemsToDisplay
        End If
    End Sub

    Private Sub repTagsAnchor_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repTagsAnchor.ItemDataBound
        If e.Item.ItemType = ListItemType.AlternatingItem OrElse _
             e.Item.ItemType = ListItemType.Item Then
            Dim Tag As Tag = CType(e.Item.DataItem, Tag)
            With CType(e.Item.FindControl("anchorTag"), HtmlAnchor)
                ' InnerText is HTML-encoded by HtmlAnchor, so no explicit encoding is needed here.
                .InnerText = Tag.Name.Ellipsis(24)
                .Title = String.Format(Resources.incentive.NumberOfPosts, Tag.Count.ToString())
                ' The weight selects a CSS class, for example Weight 3 gives "tag3".
                .Attributes.Add("class", String.Format("tag{0}", Tag.Weight))
                ' With LinkRootUrl "/tag/" and Slug "news", tag x links to "/tag/news/x". Without
                ' a slug, it links to "/tag/x".
                If Not String.IsNullOrEmpty(Me.Slug) Then
                    .HRef = String.Format("{0}{1}/{2}", Me.LinkRootUrl, Me.Slug, Tag.Name)
                Else
                    .HRef = Me.LinkRootUrl & Tag.Name
                End If

            End With
        End If
    End Sub

    Private Sub repTags_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repTags.ItemDataBound
        If e.Item.ItemType = ListItemType.AlternatingItem OrElse _
            e.Item.ItemType = ListItemType.Item Then
            Dim Tag As Tag = CType(e.Item.DataItem, Tag)
            With CType(e.Item.FindControl("lnkTag"), LinkButton)
                ' LinkButton.Text is rendered as is, so the shortened name is encoded explicitly
                ' here, unlike in the anchor case.
                .Text = System.Web.HttpUtility.HtmlEncode(Tag.Name.Ellipsis(24))
                .ToolTip = String.Format(Resources.incentive.NumberOfPosts, Tag.Count.ToString())
                .CssClass = String.Format("tag{0}", Tag.Weight)
                ' Holds the full, unshortened name, which lnkTagCloud_Click passes on through
                ' TagClick.
                .CommandArgument = Tag.Name
                If Not String.IsNullOrEmpty(Me.OnClientClick) Then
                    If Me.OnClientClick.IndexOf("{0}") = -1 Then
                        .OnClientClick = Me.OnClientClick & ";return false;"
                    Else
                        .OnClientClick = String.Format(Me.OnClientClick, System.Web.HttpUtility.JavaScriptStringEncode(Tag.Name)) & ";return false;"
                    End If

                End If

            End With
        End If
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it must be wired to lnkTag's click in the markup.
    ''' </summary>
    Protected Sub lnkTagCloud_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent TagClick(DirectCast(sender, LinkButton).CommandArgument)
    End Sub
End Class
End Namespace
