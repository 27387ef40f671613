Imports System.Web.UI
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper

Namespace UI.Controls

    ''' <summary>
    ''' The search box of the site master: a query box and a button that goes to
    ''' {root}search[/{parent slug}]?q={query}.
    ''' </summary>
    Public Class SearchForm
        Inherits UserControlBase

        Private m_txtQuery As System.Web.UI.WebControls.TextBox
        Private m_btnSearch As System.Web.UI.WebControls.Button

        ''' <summary>
        ''' The query shown in the box.
        ''' </summary>
        Public Property What() As String
            Get
                ' EnsureChildControls lets the query be read or set before the control tree has
                ' been built.
                EnsureChildControls()
                Return m_txtQuery.Text
            End Get
            Set(ByVal value As String)
                EnsureChildControls()
                m_txtQuery.Text = value
            End Set
        End Property

        ''' <summary>
        ''' The item to search within; Nothing searches everything.
        ''' </summary>
        Public WriteOnly Property Parentitem() As Content
            Set(ByVal value As Content)
                If value Is Nothing Then
                    ViewState("parent") = Nothing
                Else
                    ' Only the slug is kept, in view state, so it survives to the postback in
                    ' which the button is clicked.
                    ViewState("parent") = value.Slug
                End If
            End Set
        End Property


        ''' <summary>
        ''' The fixed IDs let the posted text and the button's click be matched to these controls on
        ''' postback.
        ''' </summary>
        Protected Overrides Sub CreateChildControls()
            m_txtQuery = New System.Web.UI.WebControls.TextBox()
            m_txtQuery.ID = "txtQuery"

            m_btnSearch = New System.Web.UI.WebControls.Button()
            With m_btnSearch
                .ID = "btnSearch"
                .Text = Resources.incentive.Search
                ' CausesValidation is off, so a search still goes through when other validators on
                ' the page fail.
                .CausesValidation = False
                AddHandler .Click, AddressOf btnSearch_Click
            End With

            Controls.Add(m_txtQuery)
            Controls.Add(m_btnSearch)
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<div class=""search"">")
            RenderChildren(writer)
            writer.Write("</div>")
        End Sub

        Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim strQuery As String = m_txtQuery.Text.Trim()
            ' A blank or whitespace-only query does nothing, and the postback continues normally.
            If String.IsNullOrEmpty(strQuery) Then Return

            Dim strParent As String = CStr(ViewState("parent"))
            If Not String.IsNullOrEmpty(strParent) Then strParent = "/" & strParent

            ' With parent slug "news" and query "a b", the target is {root}search/news?q=a+b,
            ' because Server.UrlEncode writes a space as "+". Without a parent it is
            ' {root}search?q=a+b.
            Page.Response.Redirect(String.Format("{0}search{1}?q={2}", PathHelper.RootUrl(), strParent, Page.Server.UrlEncode(strQuery)))
        End Sub

    End Class
End Namespace
