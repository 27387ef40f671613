Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.DataBase
Imports Sysazo.Incentive.Model
Imports Content = Sysazo.Incentive.Model.Content
Imports Sysazo.Incentive.Web.Site.Helper
Imports Sysazo.Incentive.Web.Site.Resources
Imports Sysazo.Incentive.Web.UI.Managers
Imports Sysazo.Incentive.Web.Helper

Namespace UI.Controls
Partial Class TagView
    Inherits UserControlBase

#Region " Private Members "

    ''' <summary>
    ''' Filled only by LoadTags(Content) and not kept in ViewState, so it lasts one request;
    ''' LoadTags(IList) reads it to decide whether the empty-tags panel shows.
    ''' </summary>
    Private m_objAccessMask As AccessMask

#End Region

#Region " Properties "

    Public Property Tags() As IList(Of String)
        Get
            ' Keys carry the ClientID so several instances on one page keep separate state; a
            ' missing list is created and stored, so callers never get Nothing and edits to it
            ' stay in ViewState.
            Dim listTags As List(Of String) = DirectCast(ViewState(ClientID & "_Tags"), List(Of String))

            If (listTags Is Nothing) Then
                listTags = New List(Of String)
                Me.ViewState(ClientID & "_Tags") = listTags
            End If

            Return listTags

        End Get
        Set(ByVal value As IList(Of String))
            Me.ViewState(ClientID & "_Tags") = value
        End Set
    End Property

    Public Property ContentID() As Integer
        Get
            ' Returns 0 until LoadTags(Content) has stored an ID.
            Return ViewStateHelper.GetInteger(ViewState, ClientID & "_ContentID", 0)
        End Get
        Set(ByVal value As Integer)
            Me.ViewState(ClientID & "_ContentID") = value
        End Set
    End Property

    Private Property Slug As String
        Get
            Return ViewStateHelper.GetString(ViewState, ClientID & "_Slug", "")
        End Get
        Set(ByVal value As String)
            ViewState(ClientID & "_Slug") = value
        End Set
    End Property

    Private Property Type As Byte
        Get
            ' Holds the ContentType value as a Byte; the Select Case in repTags_ItemDataBound
            ' compares it against ContentType members.
            Return ViewStateHelper.GetByte(ViewState, ClientID & "_Type", 0)
        End Get
        Set(value As Byte)
            ViewState(ClientID & "_Type") = value
        End Set
    End Property

#End Region

#Region " Overrides "

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)

        MyBase.OnLoad(e)

        If (Me.ContentID <> 0) Then

            Exit Sub

        End If

    End Sub

#End Region

#Region " Events "

    Private Sub repTags_ItemDataBound(sender As Object, e As RepeaterItemEventArgs) Handles repTags.ItemDataBound

        ' Only data rows carry a tag string, so header, footer and separator rows are skipped.
        If (e.Item.ItemType <> ListItemType.Item AndAlso e.Item.ItemType <> ListItemType.AlternatingItem) Then Return

        Dim anchorTag As HtmlControls.HtmlAnchor = DirectCast(e.Item.FindControl("anchorTag"), HtmlControls.HtmlAnchor)

        ' Link target depends on the stored content type: an Article with slug news and tag vb
        ' gives RootUrl plus tag/news/vb, a Profile gives user/tag/vb.
        Select Case Me.Type
            Case ContentType.Article
                anchorTag.HRef = String.Format("{0}tag/{1}/{2}", PathHelper.RootUrl(), Me.Slug, e.Item.DataItem.ToString())
            Case ContentType.Post
                ' Posts link under their parent's slug, reloaded through ContentManager.Get for
                ' each bound tag.
                anchorTag.HRef = String.Format("{0}tag/{1}/{2}", PathHelper.RootUrl(), ContentManager.Get(ContentID).Parent.Slug, e.Item.DataItem.ToString())
            Case ContentType.FeedPackage
                anchorTag.HRef = String.Format("{0}feed/tag/{1}", PathHelper.RootUrl(), e.Item.DataItem.ToString())
            Case ContentType.Profile
                anchorTag.HRef = String.Format("{0}user/tag/{1}", PathHelper.RootUrl(), e.Item.DataItem.ToString())
            ' Other types fall back to the page's top article slug, which requires the hosting
            ' page to derive from PageBase.
            Case Else
                'Пока тэги есть только у троих. В остальных случаях - тэг ведёт на статьи.
                anchorTag.HRef = String.Format("{0}tag/{1}/{2}", PathHelper.RootUrl(), DirectCast(Me.Page, PageBase).GetTopArticle().Slug, e.Item.DataItem.ToString())
        End Select

        ' InnerText is HTML-encoded by the anchor, so the tag shows as literal text.
        anchorTag.InnerText = e.Item.DataItem.ToString

    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        ' Works from the ContentID kept in ViewState: reloads the content, replaces its tags with
        ' those parsed from the text box, saves it, then rebinds through LoadTags so access mask
        ' and list refresh.
        Dim objContent As Content = ContentManager.Get(Me.ContentID)
        objContent.Tags = PageHelper.GetTags(txtTags.Text)
        ContentManager.Update(objContent, False)
        pnl1.Visible = False
        LoadTags(objContent)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' Only hides the editor panel; stored tags and the list stay as they were.
        pnl1.Visible = False
    End Sub

#End Region

#Region " Public Methods "

    Public Sub LoadTags(ByVal Content As Content)
        ' Copies the fields later postbacks need into ViewState, so btnSave and item binding work
        ' without the Content object.
        Me.ContentID = Content.ID
        Me.Tags = Content.Tags
        Me.Slug = Content.Slug
        Me.Type = CByte(Content.Type)

        m_objAccessMask = ContentManager.GetAccessMask(Me.ContentID)

        If (Not ContentManager.HasAccess(AccessMask.Write, m_objAccessMask)) Then

            anchorEdit.Visible = False

        Else

            anchorEdit.HRef = String.Format("{0}pages/tagedit.aspx?id={1}", PathHelper.RootUrl(), Me.Slug)

        End If

        anchorEdit.HRef = String.Format("{0}pages/tagedit.aspx?id={1}", PathHelper.RootUrl(), Content.Slug)

        LoadTags(Content.Tags)
    End Sub

    Public Sub LoadTags(ByVal Tags As IList(Of String))

        ' A non-empty list binds the repeater, firing repTags_ItemDataBound per tag; an empty list
        ' shows pnl1 only to users with write access. Tags must not be Nothing.
        If (Tags.Count > 0) Then

            Me.repTags.DataSource = Tags
            Me.repTags.DataBind()

        Else

            Me.pnl1.Visible = ContentManager.HasAccess(AccessMask.Write, m_objAccessMask)

        End If

    End Sub

#End Region

End Class
End Namespace
