' Shows the link-backs recorded for the current content and hides itself when there are none.
' OnInit loads the list once into a field, adds a menu heading and binds it. ItemDataBound then
' renders each entry as a link with its title, an excerpt tooltip and a date line.
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Site.Resources

Namespace UI.Controls
    Public Class LinkBacks
        Inherits UserControlBase

#Region "Private Member"

        Private Const m_intPageSize = 20

        ''' <summary>
        ''' Loaded once in OnInit and bound from there.
        ''' </summary>
        Private m_colLinkbacks As IList(Of LinkBack)

#End Region

#Region "Life Cycle"

        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)

            ' load linkbacks
            m_colLinkbacks = LinkBackManager.GetByContent(CurrentContent.ID)

            ' hide module if there are no linkbacks
            If m_colLinkbacks.Count = 0 Then
                ' Exit skips the menu heading and binding, leaving nothing to render.
                Me.Visible = False
                Exit Sub
            End If

            menu.Items.Add(New MenuItem(Nothing, Resources.incentive.LinkBacks, Nothing, Nothing, Nothing, Nothing))

            LoadLinkBacks(0)

        End Sub

#End Region

#Region "Private Methods"

        Private Sub LoadLinkBacks(ByVal intPageIndex As Integer)

            With repItems
                .PageDataSource = m_colLinkbacks
                .DataBind()
            End With

        End Sub

#End Region

#Region "Protected Event Handlers"

        Private Sub repItems_ItemDataBound(sender As Object, e As RepeaterItemEventArgs) Handles repItems.ItemDataBound

            If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then

                Dim objLink As LinkBack = CType(e.Item.DataItem, LinkBack)
                Dim uriSource As Uri = Nothing

                With CType(e.Item.FindControl("anchorLink"), HtmlAnchor)
                    If String.IsNullOrEmpty(objLink.Title) Then

                        ' Falls back to the raw source URL as link text when no title was given.
                        .InnerText = objLink.SourceUrl

                    Else

                        .InnerText = objLink.Title

                    End If
                    ' Only absolute http or https addresses become an href; a relative value or
                    ' another scheme such as ftp or mailto leaves the text unlinked.
                    If Uri.TryCreate(objLink.SourceUrl, UriKind.Absolute, uriSource) AndAlso (uriSource.Scheme = Uri.UriSchemeHttp OrElse uriSource.Scheme = Uri.UriSchemeHttps) Then
                        .HRef = objLink.SourceUrl
                    End If
                    ' The excerpt shows as the hover tooltip.
                    .Title = objLink.Excerpt
                End With

                CType(e.Item.FindControl("divByline"), HtmlGenericControl).InnerHtml = PageHelper.GetDateLine(objLink.Created)

            End If

        End Sub

#End Region

    End Class
End Namespace
