Imports Sysazo.Incentive
Imports Sysazo.Incentive.Web.Site.Helper

Namespace UI.Controls
Public Class Slider
    Inherits UserControlBase

    ''' <summary>
    ''' The view-state key is prefixed with the control's ID. Two sliders on the same page therefore
    ''' keep separate texts. When the text is unset or empty, the getter returns an empty string,
    ''' and SetValue then shows no special text for the minimum.
    ''' </summary>
    Public Property MinimumValueText As String
        Get
            Return ViewStateHelper.GetString(Me.ViewState, Me.ID & "_MinimumValueText", "")
        End Get
        Set(value As String)
            Me.ViewState(Me.ID & "_MinimumValueText") = value
        End Set
    End Property

    Public Property MaximumValueText As String
        Get
            Return ViewStateHelper.GetString(Me.ViewState, Me.ID & "_MaximumValueText", "")
        End Get
        Set(value As String)
            Me.ViewState(Me.ID & "_MaximumValueText") = value
        End Set
    End Property

    ''' <summary>
    ''' Minimum, Maximum, Steps and Length are stored on ctlSlider, not on this class. SetValue
    ''' compares the integer value against these Double bounds.
    ''' </summary>
    Public Property Minimum As Double
        Get
            Return Me.ctlSlider.Minimum
        End Get
        Set(ByVal value As Double)
            Me.ctlSlider.Minimum = value
        End Set
    End Property

    Public Property Maximum As Double
        Get
            Return Me.ctlSlider.Maximum
        End Get
        Set(ByVal value As Double)
            Me.ctlSlider.Maximum = value
        End Set
    End Property

    ''' <summary>
    ''' This is a plain field, so it is not kept across postbacks. It is only read on the first,
    ''' non-postback load.
    ''' </summary>
    Private m_InitialValue As Integer
    Public Property InitalValue As Integer
        Get
            Return m_InitialValue
        End Get
        Set(ByVal value As Integer)
            m_InitialValue = value
        End Set
    End Property

    Public Property Steps As Integer
        Get
            Return Me.ctlSlider.Steps
        End Get
        Set(ByVal value As Integer)
            Me.ctlSlider.Steps = value
        End Set
    End Property

    Public Property Length As Integer
        Get
            Return Me.ctlSlider.Length
        End Get
        Set(ByVal value As Integer)
            Me.ctlSlider.Length = value
        End Set
    End Property

    ''' <summary>
    ''' Reads back whatever SetValue last wrote into txtSlider.
    ''' </summary>
    Public ReadOnly Property Value As Integer
        Get
            Return Integer.Parse(txtSlider.Text)
        End Get
    End Property

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        ' The initial value is applied only on the first request. After that, the value comes from
        ' txtBound_TextChanged and from posted state.
        If Me.Page.IsPostBack = False Then
            SetValue(Me.InitalValue)
        End If
    End Sub

    ''' <summary>
    ''' Chooses between showing a bound caption in txtMinMax or the editable number in txtBound,
    ''' hiding the other with an inline style. Maximum is checked first. If Minimum = Maximum = 5
    ''' and both texts are set, SetValue(5) shows MaximumValueText.
    ''' </summary>
    Private Sub SetValue(ByVal Value As Integer)
        If Value = Me.Maximum AndAlso Not String.IsNullOrEmpty(Me.MaximumValueText) Then
            'maks
            txtMinMax.Text = Me.MaximumValueText
            txtMinMax.Attributes.Remove("style")
            txtBound.Attributes.Add("style", "display:none;")
        ElseIf Value = Me.Minimum AndAlso Not String.IsNullOrEmpty(Me.MinimumValueText) Then
            'mindst
            txtMinMax.Text = Me.MinimumValueText
            txtMinMax.Attributes.Remove("style")
            txtBound.Attributes.Add("style", "display:none;")
        Else
            'vis
            txtBound.Attributes.Remove("style")
            txtMinMax.Attributes.Add("style", "display:none;")
        End If
        ' txtSlider always receives the number, even when a caption is shown instead of it.
        txtSlider.Text = Value.ToString()
    End Sub

    Protected Sub txtBound_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intValue As Integer
        ' Text that does not parse as an integer, such as "abc", is ignored. The previous value
        ' then stays in txtSlider.
        If Page.IsPostBack AndAlso Integer.TryParse(txtBound.Text, intValue) Then
            SetValue(intValue)
        End If
    End Sub

End Class
End Namespace
