Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Imports Sysazo.Incentive
Imports Sysazo.Incentive.Model
Imports System.Collections.Generic

Namespace UI.Controls
Public Class Sources
    Inherits UserControlBase

    ''' <summary>
    ''' This is an ordinary field, so it starts as Nothing on every request, postbacks included.
    ''' </summary>
    Private colFeeds As List(Of Feed)

    Public Property Feeds As List(Of Feed)
        Get
            Return colFeeds
        End Get
        Set(ByVal value As List(Of Feed))
            colFeeds = value
        End Set
    End Property

    Protected Overrides Sub OnInit(e As EventArgs)
        MyBase.OnInit(e)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ' Feeds must be assigned before this control's load runs. If Feeds is Nothing or empty,
        ' the repeater is hidden rather than bound to an empty list.
        If colFeeds IsNot Nothing AndAlso colFeeds.Count > 0 Then
            With Me.rptSources
                .DataSource = colFeeds
                .DataBind()
            End With
        Else
            rptSources.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Adds aggregated feeds to page.
    ''' </summary>
    Private Sub rptSources_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles rptSources.ItemDataBound
        ' Header, footer and separator rows carry no Feed, so only data rows are filled.
        If e.Item.ItemType = ListItemType.AlternatingItem OrElse _
            e.Item.ItemType = ListItemType.Item Then
            Dim FeedItem As Feed = CType(e.Item.DataItem, Feed)
            ' The item template must hold an HtmlAnchor with id lnkSource, or the cast and
            ' property sets fail. The title is used as the tooltip, the alt attribute and the
            ' visible text.
            With CType(e.Item.FindControl("lnkSource"), HtmlAnchor)
                .HRef = FeedItem.FeedUrl
                .Title = FeedItem.Title
                .Attributes.Add("alt", FeedItem.Title)
                .InnerText = FeedItem.Title
            End With
        End If
    End Sub
End Class
End Namespace
