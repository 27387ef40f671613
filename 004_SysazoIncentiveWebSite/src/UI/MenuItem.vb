' Plain data object for one Menu entry: text, description, hotkey, target URL, optional image,
' optional client script and an optional list of child items. Items starts as Nothing rather than
' an empty list, and Menu checks for that before walking children. The Hotkey setter upper-cases
' any non-empty value, so "s" is stored as "S" whichever constructor or setter supplies it.
Namespace UI
  Public Class MenuItem

    Private m_strCssClass As String
    Private m_strText As String
    Private m_strDescription As String
    Private m_strHotkey As String
    Private m_strUrl As String
    Private m_strImgUrl As String
    Private m_strClientClick As String
    Private m_lstItems As List(Of MenuItem)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Sets only Text; every other member stays Nothing.
    ''' </summary>
    Public Sub New(ByVal Text As String)
      Me.Text = Text
    End Sub

    ''' <summary>
    ''' ClientClick and Items are left as Nothing by this constructor.
    ''' </summary>
    Public Sub New(ByVal CssClass As String, ByVal Text As String, ByVal Description As String, ByVal HotKey As String, ByVal Url As String, ByVal ImgUrl As String)
      Me.CssClass = CssClass
      Me.Text = Text
      Me.Description = Description
      If Not String.IsNullOrEmpty(HotKey) Then Me.Hotkey = HotKey.ToUpper
      Me.Url = Url
      Me.ImgUrl = ImgUrl
    End Sub

    Public Property CssClass() As String
      Get
        Return m_strCssClass
      End Get
      Set(ByVal value As String)
        m_strCssClass = value
      End Set
    End Property

    Public Property Text() As String
      Get
        Return m_strText
      End Get
      Set(ByVal value As String)
        m_strText = value
      End Set
    End Property

    Public Property Description() As String
      Get
        Return m_strDescription
      End Get
      Set(ByVal value As String)
        m_strDescription = value
      End Set
    End Property

    Public Property Hotkey() As String
      Get
        Return m_strHotkey
      End Get
      Set(ByVal value As String)
        If Not String.IsNullOrEmpty(value) Then value = value.ToUpper
        m_strHotkey = value
      End Set
    End Property

    Public Property Url() As String
      Get
        Return m_strUrl
      End Get
      Set(ByVal value As String)
        m_strUrl = value
      End Set
    End Property

    Public Property ImgUrl() As String
      Get
        Return m_strImgUrl
      End Get
      Set(ByVal value As String)
        m_strImgUrl = value
      End Set
    End Property

    ''' <summary>
    ''' Menu writes this script into onclick attributes and shortcut functions as it stands; when
    ''' present, it replaces URL navigation for a hotkey.
    ''' </summary>
    Public Property ClientClick() As String
      Get
        Return m_strClientClick
      End Get
      Set(ByVal value As String)
        m_strClientClick = value
      End Set
    End Property

    Public Property Items() As List(Of MenuItem)
      Get
        Return m_lstItems
      End Get
      Set(ByVal value As List(Of MenuItem))
        m_lstItems = value
      End Set
    End Property

  End Class
End Namespace
