Imports System.Web.UI
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model

Namespace UI.Controls

    ''' <summary>
    ''' Links to the items that share a tag with the current content (at most MaxItems, readable
    ''' ones only); hidden when there are none.
    ''' </summary>
    Public Class Related
        Inherits UserControlBase

        ''' <summary>
        ''' Filled in OnPreRender and written out by Render. A hidden control is not rendered, so
        ''' Render only runs when this list holds items.
        ''' </summary>
        Private m_colRelated As New List(Of Content)

        Public Property MaxItems() As Integer = 10


        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)

            If CurrentContent Is Nothing OrElse CurrentContent.Tags Is Nothing Then
                Me.Visible = False
                Return
            End If

            ' The current item is marked as seen so it never lists itself. Each ID is checked once
            ' even when it carries several shared tags, and unreadable IDs stay marked as seen
            ' too.
            Dim colSeen As New List(Of Integer)
            colSeen.Add(CurrentContent.ID)
            For Each strTag As String In CurrentContent.Tags
                For Each intID As Integer In TagManager.GetByTagName(strTag)
                    ' Exit For leaves only the inner loop. Once the limit is reached, each later
                    ' tag's loop exits at its first ID.
                    If m_colRelated.Count >= MaxItems Then Exit For
                    If colSeen.Contains(intID) Then Continue For
                    colSeen.Add(intID)
                    If ContentManager.HasAccess(intID, AccessMask.Read) Then
                        Dim objContent As Content = ContentManager.Get(intID)
                        If objContent IsNot Nothing Then m_colRelated.Add(objContent)
                    End If
                Next
            Next

            Me.Visible = m_colRelated.Count > 0
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<ul class=""related"">")
            For Each objContent As Content In m_colRelated
                ' The title is HTML-encoded, and the lower-cased content type becomes the item's
                ' CSS class.
                writer.Write("<li class=""{0}""><a href=""{1}"">{2}</a></li>", objContent.Type.ToString().ToLower(), objContent.Url, HttpUtility.HtmlEncode(objContent.Title))
            Next
            writer.Write("</ul>")
        End Sub

    End Class
End Namespace
