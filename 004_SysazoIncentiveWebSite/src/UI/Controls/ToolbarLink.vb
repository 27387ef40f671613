' Anchor for toolbar menus with Text, Description, OnClientClick and CssClass kept in view state,
' plus Shortcut and ValidateIsDirty. OnLoad adds a set Shortcut to the same three client arrays
' used by ToolbarButton and sets a Ctrl-Shift title. It writes Text into the link body and
' defaults href to "#". It then builds onclick from an optional unsaved-changes confirmation
' followed by OnClientClick.
Imports Sysazo.Incentive.Web.Site.Helper

Namespace UI.Controls
  Public Class ToolbarLink
    Inherits System.Web.UI.HtmlControls.HtmlAnchor

    Private m_strShortCut As String
    Private m_blnValidateIsDirty As Boolean

    Public Property Text() As String
      Get
        Return ViewStateHelper.GetString(ViewState, "Text")
      End Get
      Set(ByVal value As String)
        ViewState("Text") = value
      End Set
    End Property

    Public Property Description() As String
      Get
        Return ViewStateHelper.GetString(ViewState, "Description")
      End Get
      Set(ByVal value As String)
        ViewState("Description") = value
      End Set
    End Property

    Public Property OnClientClick() As String
      Get
        Return ViewStateHelper.GetString(ViewState, "OnClientClick")
      End Get
      Set(ByVal value As String)
        ViewState("OnClientClick") = value
      End Set
    End Property

    Public Property CssClass() As String
      Get
        Return ViewStateHelper.GetString(ViewState, "CssClass")
      End Get
      Set(ByVal value As String)
        ViewState("CssClass") = value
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

    Public Property ValidateIsDirty() As Boolean
      Get
        Return m_blnValidateIsDirty
      End Get
      Set(ByVal Value As Boolean)
        m_blnValidateIsDirty = Value
      End Set
    End Property

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
      Dim strValidateScript As String = ""
      MyBase.OnLoad(e)
      If Not String.IsNullOrEmpty(Shortcut) Then
        Page.ClientScript.RegisterArrayDeclaration("arrShortcut", "'" & Shortcut & "'")
        Page.ClientScript.RegisterArrayDeclaration("arrShortcutClientID", "'" & ClientID & "'")
        Page.ClientScript.RegisterArrayDeclaration("arrShortcutType", "'titlebutton'")
        Title = "Ctrl-Shift-" & Shortcut.ToUpper
      End If
      ' When the page-wide Global_IsDirty flag is true, the user must confirm the localized
      ' PageIsChanged text, and cancelling returns false before OnClientClick runs. The typeof
      ' test lets the script run on pages that never define the flag.
      If ValidateIsDirty Then strValidateScript = "if (typeof(Global_IsDirty) != 'undefined') { if (Global_IsDirty == true) { if (!window.confirm('" & Resources.incentive.PageIsChanged & "')) { return false; } } }"
      ' An empty Text leaves the anchor's existing content in place.
      If Not String.IsNullOrEmpty(Text) Then InnerHtml = Text
      If String.IsNullOrEmpty(HRef) Then HRef = "#"
      ' onclick is set only when there is something to run; with ValidateIsDirty on and
      ' OnClientClick "doSave();", it becomes the confirmation script followed by doSave();.
      If Not String.IsNullOrEmpty(OnClientClick) Then
        Me.Attributes("onclick") = strValidateScript & OnClientClick
      ElseIf Not String.IsNullOrEmpty(strValidateScript) Then
        Me.Attributes("onclick") = strValidateScript
      End If
    End Sub

  End Class
End Namespace
