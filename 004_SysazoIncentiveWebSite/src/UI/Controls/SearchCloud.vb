Imports System.Web.UI
Imports Sysazo.Incentive.Extensions
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper

Namespace UI.Controls

    ''' <summary>
    ''' A cloud of the most searched terms; each term links to its search.
    ''' </summary>
    Public Class SearchCloud
        Inherits UserControlBase

        Private m_colTerms As IList(Of Tag)

        ''' <summary>
        ''' Loads the Count most searched terms of the last Days days in the space, under ContentID
        ''' when it has a value.
        ''' </summary>
        Public Sub LoadSearchTerms(ByVal Space As Space, ByVal ContentID As Integer?, ByVal Days As Integer, ByVal Count As Integer)
            m_colTerms = ContentManager.GetSearchCloud(Space, ContentID, Days, Count)
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<div class=""tagcloud"">")
            If m_colTerms Is Nothing OrElse m_colTerms.Count = 0 Then
                writer.Write(Resources.incentive.NoItemsToDisplay)
            Else
                For Each objTerm As Tag In m_colTerms
                    writer.Write("<a href=""{0}search?q={1}"" class=""tag{2}"">{3}</a> ", _
                                 PathHelper.RootUrl(), HttpUtility.UrlEncode(objTerm.Name), objTerm.Weight, _
                                 HttpUtility.HtmlEncode(objTerm.Name.Ellipsis(24)))
                Next
            End If
            writer.Write("</div>")
        End Sub

    End Class
End Namespace
