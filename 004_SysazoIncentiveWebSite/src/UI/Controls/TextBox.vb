' Text box that, unless DisableDirtyValidation is set, sets the client-side Global_IsDirty flag on
' change. When RequiredFieldText is non-empty, it adds that text, with single quotes escaped, to
' the client array arrFieldValidatorText.
Namespace UI.Controls
  Public Class TextBox
    Inherits System.Web.UI.WebControls.TextBox

    Private m_blnDisableDirtyValidation As Boolean

    Public Property RequiredFieldText() As String
      Get
        ' The view-state key is prefixed with ID, so ID must be set before this property is
        ' written or read; an unset value returns an empty string.
        Dim objValue As Object = ViewState(ID & "_RequiredFieldText")
        If objValue Is Nothing Then Return String.Empty
        Return CStr(objValue)
      End Get
      Set(ByVal Value As String)
        ViewState(ID & "_RequiredFieldText") = Value
      End Set
    End Property

    Public Property DisableDirtyValidation() As Boolean
      Get
        Return m_blnDisableDirtyValidation
      End Get
      Set(ByVal value As Boolean)
        m_blnDisableDirtyValidation = value
      End Set
    End Property

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
      MyBase.OnLoad(e)
      If Not DisableDirtyValidation Then Attributes.Add("onchange", "Global_IsDirty = true;")
      If Not String.IsNullOrEmpty(RequiredFieldText) Then Page.ClientScript.RegisterArrayDeclaration("arrFieldValidatorText", "'" & RequiredFieldText.Replace("'", "\'") & "'")
    End Sub

  End Class
End Namespace
