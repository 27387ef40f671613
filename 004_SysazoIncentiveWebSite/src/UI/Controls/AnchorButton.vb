' Link-styled postback button that can be tied to a keyboard shortcut and can ask for confirmation
' when the page holds unsaved changes. Setting ShortcutKey stores the key in upper case and shows
' the prefixed key as the tooltip. ShortcutScript gives the script the shortcut runs, which
' ButtonContainer reads when it registers shortcuts. OnInit puts the dirty-page check in front of
' OnClientClick when ValidateIsDirty is on.
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Web.Site.UI.Interfaces
Imports Sysazo.Incentive.Web.Site.Helper

Namespace UI.Controls
    Public Class AnchorButton
        Inherits LinkButton
        Implements IShortcut

        Dim m_strShortcutKey As String = ""
        Dim m_strShortcutScript As String = ""
        ''' <summary>
        ''' The confirm check returns false when the user cancels, and that stops the postback the
        ''' LinkButton would start.
        ''' </summary>
        Dim m_strValidScript As String = "if (typeof(Global_IsDirty) != 'undefined') { if (Global_IsDirty == true) { if (!window.confirm('" & Resources.incentive.PageIsChanged & "')) { return false; } } }"
        Dim m_blnValidateIsDirty As Boolean = False

#Region "Constructor"

        Public Sub New()
            MyBase.New()
        End Sub

        Public ReadOnly Property GetShortCutKey( _
           ByVal Full As Boolean) As String Implements IShortcut.GetShortCutKey
            Get
                If Full Then
                    ' Full adds the shared shortcut prefix; callers use the bare key only to test
                    ' whether a shortcut is set.
                    Return PageHelper.ShortcutPrefix & m_strShortcutKey
                Else
                    Return m_strShortcutKey
                End If
            End Get
        End Property

        Public WriteOnly Property ShortcutKey() _
           As String Implements IShortcut.ShortcutKey
            Set(ByVal value As String)
                ' The value must not be Nothing, since ToUpper is called on it.
                m_strShortcutKey = value.ToUpper
                Me.ToolTip = Me.GetShortCutKey(True)
            End Set
        End Property

        Public Property ShortcutScript() _
           As String Implements IShortcut.ShortcutScript
            Get
                ' Fallback order: an explicit script wins, then navigation to PostBackUrl, then
                ' the same postback a click would fire. The last case needs the control to be on a
                ' Page.
                If String.IsNullOrEmpty(m_strShortcutScript) Then
                    If Not String.IsNullOrEmpty(PostBackUrl) Then
                        Return String.Format("document.location.href='{0}';", PostBackUrl)
                    Else
                        Return Page.ClientScript.GetPostBackEventReference(Me, Nothing)
                    End If
                Else
                    Return m_strShortcutScript
                End If
            End Get
            Set(ByVal value As String)
                m_strShortcutScript = value
            End Set
        End Property

        Public Property ValidateIsDirty() As Boolean
            Get
                Return m_blnValidateIsDirty
            End Get
            Set(ByVal value As Boolean)
                m_blnValidateIsDirty = value
            End Set
        End Property

#End Region

#Region " Protected Overides "

        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)
            ' The check is read during Init, so ValidateIsDirty must be set before then;
            ' prepending it lets a cancelled confirm stop the existing client handler and the
            ' postback.
            If Me.ValidateIsDirty Then Me.OnClientClick = m_strValidScript & Me.OnClientClick
        End Sub

#End Region

    End Class
End Namespace
