' Hyperlink control that can be tied to a keyboard shortcut and can ask the user to confirm before
' leaving a page with unsaved changes. Setting ShortcutKey stores the key and shows the prefixed
' key as the link title. A container such as ButtonContainer then reads GetShortCutKey and
' ShortcutScript to register the shortcut in the browser. When ValidateIsDirty is on, OnInit puts
' a confirm check in front of the link's onclick.
Imports Sysazo.Incentive.Web.Site.UI.Interfaces
Imports Sysazo.Incentive.Web.Site.Helper

Namespace UI.Controls
    Public Class Anchor
        Inherits System.Web.UI.HtmlControls.HtmlAnchor
        Implements IShortcut

        Dim m_strShortcutKey As String = ""
        Dim m_strShortcutScript As String = ""
        ''' <summary>
        ''' Client check run on click: if the page-wide Global_IsDirty flag exists and is true, a
        ''' confirm box shows the localized message, and cancelling returns false so the rest of the
        ''' handler and the navigation are stopped.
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
                    ' With Full set, the shared prefix comes first, so key "S" gives
                    ' PageHelper.ShortcutPrefix followed by "S"; with Full cleared only "S" is
                    ' returned, and an empty result means the link has no shortcut.
                    Return PageHelper.ShortcutPrefix & m_strShortcutKey
                Else
                    Return m_strShortcutKey
                End If
            End Get
        End Property

        Public WriteOnly Property ShortcutKey() _
           As String Implements IShortcut.ShortcutKey
            Set(ByVal value As String)
                ' The value must not be Nothing, because ToUpper is called on it; the key is kept
                ' in upper case.
                m_strShortcutKey = value.ToUpper
                Me.Title = Me.GetShortCutKey(True)
            End Set
        End Property

        Public Property ShortcutScript() _
           As String Implements IShortcut.ShortcutScript
            Get
                If String.IsNullOrEmpty(m_strShortcutScript) Then
                    ' Without an explicit script, the shortcut navigates the browser to the link's
                    ' HRef.
                    Return String.Format("document.location.href='{0}';", HRef)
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
            ' ValidateIsDirty is read here, so it must be set by markup or before Init; the check
            ' goes before any existing onclick so cancelling stops that handler too.
            If Me.ValidateIsDirty Then Me.Attributes.Add("onclick", m_strValidScript & Me.Attributes("onclick"))
        End Sub

#End Region

    End Class
End Namespace
