Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Collections
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model

Namespace UI.Controls

    ''' <summary>
    ''' A search box for users and user groups whose hits are shown as links; a click on a link
    ''' raises UserClicked with the hit's ID, name and type.
    ''' </summary>
    Public Class UserLinkPicker
        Inherits UserControlBase

        ''' <summary>
        ''' Raised by lnkHit_Command with the ID, name and type parsed back from the clicked hit.
        ''' </summary>
        Public Event UserClicked(ByVal ID As Integer, ByVal Name As String, ByVal Type As AccessType)

        Private m_txtQuery As System.Web.UI.WebControls.TextBox
        Private m_plhResult As PlaceHolder

        ''' <summary>
        ''' The hits of the last search, each "ID,AccessType,Name"; kept in view state so the links
        ''' exist again on the postback of a click.
        ''' </summary>
        Private Property Hits() As List(Of String)
            Get
                ' With nothing stored, a new empty list is returned and not saved. lnkSearch_Click
                ' stores its list through the setter.
                Dim o As Object = ViewState("hits")
                If o Is Nothing Then Return New List(Of String)
                Return CType(o, List(Of String))
            End Get
            Set(ByVal value As List(Of String))
                ViewState("hits") = value
            End Set
        End Property


        Protected Overrides Sub CreateChildControls()
            m_txtQuery = New System.Web.UI.WebControls.TextBox()
            m_txtQuery.ID = "txtQuery"
            Controls.Add(m_txtQuery)

            Dim lnkSearch As New LinkButton()
            With lnkSearch
                .ID = "lnkSearch"
                .Text = Resources.incentive.Search
                AddHandler .Click, AddressOf lnkSearch_Click
            End With
            Controls.Add(lnkSearch)

            m_plhResult = New PlaceHolder()
            m_plhResult.ID = "plhResult"
            Controls.Add(m_plhResult)

            ' The links of the stored hits are recreated with the tree, so the LinkButton clicked
            ' before the postback exists and raises its Command.
            AddHitLinks()
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<div class=""userlinkpicker"">")
            RenderChildren(writer)
            writer.Write("</div>")
        End Sub

        Private Sub AddHitLinks()
            ' Cleared first because a search rebuilds the links in the same request, after
            ' CreateChildControls has already added the old ones.
            m_plhResult.Controls.Clear()
            Dim intIndex As Integer = 0
            For Each strHit As String In Hits
                ' A limit of three parts keeps commas in a name: "4,UserGroup,Sales, North" gives
                ' "4", "UserGroup" and "Sales, North".
                Dim arrHit() As String = strHit.Split(New Char() {","c}, 3)
                Dim lnkHit As New LinkButton()
                With lnkHit
                    ' IDs follow the hit's position, matching the links recreated on the postback.
                    .ID = "lnkHit" & intIndex.ToString()
                    ' The name is HTML-encoded because a LinkButton writes its Text as markup.
                    .Text = HttpUtility.HtmlEncode(arrHit(2))
                    ' The whole hit string travels as the command argument and is parsed again
                    ' when the link is clicked.
                    .CommandArgument = strHit
                    .CssClass = arrHit(1).ToLower()
                    AddHandler .Command, AddressOf lnkHit_Command
                End With
                m_plhResult.Controls.Add(lnkHit)
                m_plhResult.Controls.Add(New LiteralControl(" "))
                intIndex += 1
            Next
        End Sub

        Private Sub lnkSearch_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim intCount As Integer
            Dim colHits As New List(Of String)

            ' A blank query shows a message and keeps the previous hits and links.
            If String.IsNullOrEmpty(m_txtQuery.Text.Trim()) Then
                DisplayMessage(Resources.incentive.EnterPartOfName, True)
                Return
            End If

            For Each objHit As IUserOrGroup In UserManager.SearchUsersAndGroups(m_txtQuery.Text.Trim(), 0, 0, intCount)
                colHits.Add(String.Format("{0},{1},{2}", objHit.ID, objHit.AccessType.ToString(), objHit.Name))
            Next
            ' Store the new hits before rebuilding, so the same links are recreated on the next
            ' postback.
            Hits = colHits
            AddHitLinks()
        End Sub

        Private Sub lnkHit_Command(ByVal sender As Object, ByVal e As CommandEventArgs)
            ' The type part is the AccessType name written by lnkSearch_Click, so Enum.Parse turns
            ' it back into the value.
            Dim arrHit() As String = e.CommandArgument.ToString().Split(New Char() {","c}, 3)
            RaiseEvent UserClicked(Integer.Parse(arrHit(0)), arrHit(2), CType([Enum].Parse(GetType(AccessType), arrHit(1)), AccessType))
        End Sub

    End Class
End Namespace
