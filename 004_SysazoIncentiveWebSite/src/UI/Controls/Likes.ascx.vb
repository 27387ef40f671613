' Shows a like button with a count for one item. The item is content by default, or a feed item or
' user status when ItemType says so. LoadLike runs on each load, settles the item ID and
' visibility, and calls SetState. SetState reads the item and the current user's like state, then
' sets the button's text, tooltip and CSS class. Like_Click uses the state SetState stored to
' choose like or unlike, then calls SetState again.
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Site.Resources

Namespace UI.Controls
    Public Class Likes
        Inherits UserControlBase

#Region " Private Members "

        ''' <summary>
        ''' Filled by SetState from the manager matching ItemType; _liked and _likes follow from it.
        ''' </summary>
        Private _item As ILikeable
        Private _liked As Boolean
        Private _likes As Integer

#End Region

#Region " Public Properties "

        Public Property ItemID As Integer?
        ''' <summary>
        ''' Matched against "FeedItem" and "UserStatus"; any other value, including this default, is
        ''' handled as content.
        ''' </summary>
        Public Property ItemType As String = "Content"

#End Region

#Region " Life Cycle "

        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            MyBase.OnLoad(e)
            LoadLike()
        End Sub

        Public Sub LoadLike()

            If ItemType = "Content" Then
                ' Only content items fall back to the current page's content; other types need
                ' ItemID set by the host.
                If Not ItemID.HasValue AndAlso CurrentContent IsNot Nothing Then ItemID = CurrentContent.ID
            End If

            ' Anonymous users, or an item with no ID, get no button at all.
            Me.Visible = Page.User.Identity.IsAuthenticated AndAlso ItemID.HasValue

            If Me.Visible Then SetState()

        End Sub

#End Region

#Region " Protected Event Handlers "
        '************************************************************
        ' Protected Event Handlers
        '************************************************************

        Protected Sub Like_Click(sender As Object, e As System.EventArgs)
            ' _liked was set by SetState during load, so the click reverses whatever state the
            ' user last saw.
            If _liked Then
                Select Case ItemType
                    Case "FeedItem"
                        FeedManager.Unlike(ItemID.Value)
                    Case "UserStatus"
                        UserManager.Unlike(ItemID.Value)
                    Case Else
                        ContentManager.Unlike(ItemID.Value)
                End Select
            Else
                Select Case ItemType
                    Case "FeedItem"
                        FeedManager.Like(ItemID.Value)
                    Case "UserStatus"
                        UserManager.Like(ItemID.Value)
                    Case Else
                        ContentManager.Like(ItemID.Value)
                End Select
            End If
            SetState()
        End Sub

#End Region

#Region " Private Methods "

        Private Sub SetState()

            Select Case ItemType
                Case "FeedItem"
                    _item = FeedManager.GetFeedItem(ItemID.Value)
                    _liked = FeedManager.IsLiked(ItemID.Value)
                Case "UserStatus"
                    _item = UserManager.GetUserStatus(ItemID.Value)
                    _liked = UserManager.IsLiked(ItemID.Value)
                Case Else
                    _item = ContentManager.Get(ItemID.Value)
                    _liked = ContentManager.IsLiked(ItemID.Value)
            End Select

            ' When no item is found, the button keeps the text its markup gives it.
            If _item IsNot Nothing Then
                _likes = _item.Likes
                Dim strLike As String = Resources.incentive.Like_
                Dim strTooltip As String = If(_liked, Resources.incentive.ClickToUnlike, Resources.incentive.ClickToLike)
                Dim strCssClass As String = If(_liked, "like liked", "like")

                ' Example: liked with 3 likes shows the label with "(3)" and a tooltip saying you
                ' and 2 others like this. With 0 likes only the plain label and the click prompt
                ' show.
                If _likes > 0 Then
                    strLike &= " (" & _likes & ")"

                    If _liked AndAlso _likes > 1 Then
                        strTooltip = String.Format(Resources.incentive.YouAndXOthersLikeThis, _likes - 1) & " " & strTooltip
                    ElseIf _liked Then
                        strTooltip = Resources.incentive.YouLikeThis & " " & strTooltip
                    Else
                        strTooltip = String.Format(Resources.incentive.XPeopleLikesThis, _likes) & " " & strTooltip
                    End If
                End If

                btnlike.ToolTip = strTooltip
                btnlike.Text = strLike
                btnlike.CssClass = strCssClass

            End If
        End Sub

#End Region

    End Class
End Namespace
