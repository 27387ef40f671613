' Builds a breadcrumb trail for the current content and binds it to a repeater. OnLoad walks the
' parent list from the last index to the first, shortens long titles and keeps a running text
' whose length is checked against a 90-character budget. When the budget is passed, it adds one
' empty-title item and stops. The list is then reversed and the current item is appended last,
' shortened by TrimName if the trail overflows. The ItemDataBound handler turns each item into an
' anchor and shows "[...]" for the empty-title item.
Imports System.Collections.Generic
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Sysazo.Incentive.Model
Imports Content = Sysazo.Incentive.Model.Content
Imports Sysazo.Incentive.Web.UI


Namespace UI.Controls


    Partial Public Class BreadCrumb
        Inherits UserControlBase

        ''' <summary>
        ''' This is the budget in characters for the joined breadcrumb text, " / " separators
        ''' included.
        ''' </summary>
        Private m_intBreadCrumbLength As Int32 = 90
        ''' <summary>
        ''' When true, the links render but clicking them does nothing.
        ''' </summary>
        Private m_blnViewMode As Boolean
        Private m_blnBlogPost As Boolean

        Public Property ViewMode() As Boolean
            Get
                Return m_blnViewMode
            End Get
            Set(ByVal value As Boolean)
                m_blnViewMode = value
            End Set
        End Property

        ''' <summary>
        ''' This reads and writes the label text, so it can be set before or after load.
        ''' </summary>
        Public Property Title() As String
            Get
                Return Me.lblYouAreHere.Text
            End Get
            Set(ByVal value As String)
                Me.lblYouAreHere.Text = value
            End Set
        End Property

        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

            Dim lstReturn As New List(Of BreadCrumbItem)
            Dim _strBreadCrumb As String = ""

            MyBase.OnLoad(e)

            If Not Me.CurrentContent Is Nothing Then

                ' Loop through parents and present breadcrumb items 
                Dim lstItems As IList(Of Content) = Me.CurrentContent.Parents
                ' Walking from the last index means that, on overflow, the higher-index parents
                ' are kept. After the reversal, the overflow item comes first.
                For x As Int32 = lstItems.Count - 1 To 0 Step -1

                    Dim item As Content = lstItems(x)

                    ' Trim down title of the parent itself, just incase the article name is really long,
                    ' else it is going to look unbalanced
                    Dim strTitle As String = item.Title
                    ' A 26-character title becomes its first 17 characters plus " ...", which is
                    ' 21 characters.
                    If strTitle.Length > 20 Then
                        strTitle = strTitle.Substring(0, 17) + " ..."
                    End If

                    _strBreadCrumb &= strTitle & " / "

                    ' Suppose each parent adds 24 characters (21 of title plus " / "). After four
                    ' parents the text is 96, which is over 90. So the fourth parent becomes a
                    ' "[...]" link that keeps its full title as the tooltip.
                    If _strBreadCrumb.Length > m_intBreadCrumbLength Then
                        lstReturn.Add(New BreadCrumbItem("", item.Url, item.Title, False))
                        Exit For
                    Else
                        lstReturn.Add(New BreadCrumbItem(strTitle, item.Url, item.Title, False))
                    End If

                Next

                ' Reverse list and add current item 
                lstReturn.Reverse()

                ' Trim current level
                Dim strName As String = Me.TrimName(_strBreadCrumb, Me.CurrentContent.Title)
                ' The current item is added after the reversal so it always ends the trail.
                lstReturn.Add(New BreadCrumbItem(strName, Me.CurrentContent.Url, Me.CurrentContent.Title, False))

                ' Bind data to repeater 
                Me.repBredcrumb.DataSource = lstReturn
                Me.repBredcrumb.DataBind()

            End If
        End Sub

        ''' <summary>
        ''' A name is shortened only when there is breadcrumb text and the combined length passes
        ''' the budget. For example, 80 + 20 − 90 = 10 &gt; 0, so a 20-character name becomes its
        ''' first 15 characters plus "...". With no parents, the string is empty and the name is
        ''' left whole.
        ''' </summary>
        Private Function TrimName(ByVal strBreadCrumbString As String, ByVal strName As String) As String
            If Not String.IsNullOrEmpty(strBreadCrumbString) AndAlso Not String.IsNullOrEmpty(strName) AndAlso (strBreadCrumbString.Length + strName.Length - Me.m_intBreadCrumbLength) > 0 Then
                If strName.Length > 15 Then
                    strName = strName.Substring(0, 15) & "..."
                End If
            End If
            Return strName
        End Function

        Private Sub repBredcrumb_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repBredcrumb.ItemDataBound

            Dim objItem As BreadCrumbItem = CType(e.Item.DataItem, BreadCrumbItem)
            ' Header, footer and separator items have no data item, so only item rows are handled.
            If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then
                If objItem.NoLink Then
                    ' Render text without a link
                    CType(e.Item.FindControl("anchorItem"), HtmlAnchor).Visible = False
                    With CType(e.Item.FindControl("litText"), Literal)
                        ' The title is HTML-encoded because it is put straight into a Literal.
                        .Text = HttpUtility.HtmlEncode(objItem.Title)
                        .Visible = True
                    End With
                Else
                    ' Render regular links
                    With CType(e.Item.FindControl("anchorItem"), HtmlAnchor)
                        If Me.ViewMode Then
                            ' Without an href, returning false blocks the click, so view mode
                            ' keeps the look of the links but disables navigation.
                            .Attributes.Add("onclick", "return false")
                        Else
                            .HRef = objItem.Href
                        End If

                        If String.IsNullOrEmpty(objItem.Title) Then
                            ' An empty title only comes from the overflow item built in OnLoad.
                            .InnerHtml = "[...]"
                        Else
                            ' InnerText encodes the title, unlike the fixed "[...]" markup above.
                            .InnerText = objItem.Title
                        End If
                        ' The tooltip always shows the full, untrimmed title.
                        .Title = objItem.OriginalName
                    End With
                End If
            End If
        End Sub

        Private Class BreadCrumbItem
            Public Title As String
            Public Href As String
            Public OriginalName As String
            Public NoLink As Boolean

            Public Sub New(ByVal Title As String, ByVal Href As String, ByVal OriginalName As String, ByVal NoLink As Boolean)
                Me.Title = Title
                Me.Href = Href
                Me.OriginalName = OriginalName
                Me.NoLink = NoLink
            End Sub
        End Class

    End Class

End Namespace
