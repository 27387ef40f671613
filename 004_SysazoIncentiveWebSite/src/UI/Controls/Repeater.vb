Namespace UI.Controls
  Public Class Repeater
    Inherits System.Web.UI.WebControls.Repeater

    ''' <summary>
    ''' Must be set before PageDataSource, because the setter copies it at that moment.
    ''' </summary>
    Private m_intPageSize As Integer
    Private m_colPageDataSource As System.Collections.IEnumerable

    Public Property PageSize() As Integer
      Get
        Return m_intPageSize
      End Get
      Set(ByVal value As Integer)
        m_intPageSize = value
      End Set
    End Property

    ' This property wraps the given data in a
    ' paged data source
    Public Property PageDataSource() As System.Collections.IEnumerable
      Get
        Return m_colPageDataSource
      End Get

      Set(ByVal value As System.Collections.IEnumerable)

        ' first create a paged data source
        ' object
        Dim objPagedDataSource As New System.Web.UI.WebControls.PagedDataSource()

        With objPagedDataSource
          .AllowPaging = True
          ' Always starts at the first page. Setting the property does not bind, so DataBind must
          ' still be called.
          .CurrentPageIndex = 0
          .PageSize = Me.PageSize
          ' drag in the datasource
          ' into the page data
          ' source
          .DataSource = value
        End With

        Me.DataSource = objPagedDataSource
        m_colPageDataSource = objPagedDataSource
      End Set
    End Property

  End Class
End Namespace
