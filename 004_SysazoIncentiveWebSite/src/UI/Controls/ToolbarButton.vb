' Link button for toolbar menus that carries a Description and a one-key Shortcut. When Shortcut
' is set, OnLoad adds the key, this control's ClientID and the type 'titlebutton' to three client
' arrays. It also sets the tooltip to Ctrl+Shift+ plus the key in upper case. If
' DisableMultipleClicks is on, it appends a script that disables the link after its first click.
Namespace UI.Controls
  Public Class ToolbarButton
    Inherits System.Web.UI.WebControls.LinkButton

    ''' <summary>
    ''' Description is not rendered by the button itself; ToolbarContainer writes it below the
    ''' button.
    ''' </summary>
    Private m_strDescription As String
    Private m_strShortCut As String
    Private m_blnDisableMultipleClicks As Boolean = False
    Private Const m_strDisableClickScript As String = "this.disabled=true;this.onclick = function(){return false;}"

    Public Property Description() As String
      Get
        Return m_strDescription
      End Get
      Set(ByVal Value As String)
        m_strDescription = Value
      End Set
    End Property

    Public Property Shortcut() As String
      Get
        Return m_strShortCut
      End Get
      Set(ByVal Value As String)
        m_strShortCut = Value
      End Set
    End Property

    Public Property DisableMultipleClicks() As Boolean
      Get
        Return m_blnDisableMultipleClicks
      End Get
      Set(ByVal Value As Boolean)
        m_blnDisableMultipleClicks = Value
      End Set
    End Property

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
      MyBase.OnLoad(e)
      If Not String.IsNullOrEmpty(Shortcut) Then
        Page.ClientScript.RegisterArrayDeclaration("arrShortcut", "'" & Shortcut & "'")
        Page.ClientScript.RegisterArrayDeclaration("arrShortcutClientID", "'" & ClientID & "'")
        Page.ClientScript.RegisterArrayDeclaration("arrShortcutType", "'titlebutton'")
        ToolTip = "Ctrl+Shift+" & Shortcut.ToUpper
        ' Applied only when a Shortcut is set. The comparison prevents appending the disable
        ' script more than once.
        If DisableMultipleClicks AndAlso Not OnClientClick.EndsWith(m_strDisableClickScript, StringComparison.Ordinal) Then OnClientClick &= m_strDisableClickScript
      End If
    End Sub

  End Class
End Namespace
