' Calendar with fixed table spacing and day colours set at Init, and an optional client script
' attached to every day cell.
Imports System.Web.UI.WebControls

Namespace UI.Controls
    Public Class Calendar
        Inherits System.Web.UI.WebControls.Calendar
        Dim m_OnClientClick As String = Nothing

#Region " Properties "
        Public Property OnClientClick() As String
            Get
                Return m_OnClientClick
            End Get
            Set(ByVal Value As String)
                m_OnClientClick = Value
            End Set
        End Property
#End Region

#Region " Shadows Functions "

        ''' <summary>
        ''' The styles are assigned after the base Init, so they replace any spacing and colours set
        ''' for these styles in markup.
        ''' </summary>
        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)
            Me.CellPadding = 0
            Me.CellSpacing = 0
            Me.NextPrevStyle.ForeColor = Drawing.Color.FromArgb(0, 255, 255, 255)
            Me.BorderColor = Drawing.Color.FromArgb(0, 244, 247, 252)
            Me.OtherMonthDayStyle.BackColor = Drawing.Color.FromArgb(0, 230, 234, 241)
            Me.DayStyle.BorderWidth = New System.Web.UI.WebControls.Unit(0)
            Me.DayStyle.Font.Underline = False
            Me.WeekendDayStyle.BackColor = Drawing.Color.FromArgb(0, 245, 231, 231)
            Me.SelectedDayStyle.BackColor = Drawing.Color.FromArgb(0, 71, 108, 162)
            Me.SelectedDayStyle.ForeColor = Drawing.Color.FromArgb(0, 255, 255, 255)
        End Sub

        Protected Overrides Sub OnDayRender(ByVal cell As System.Web.UI.WebControls.TableCell, ByVal day As System.Web.UI.WebControls.CalendarDay)
            If Not String.IsNullOrEmpty(OnClientClick) Then
                ' Each day cell gets the same onclick script; when OnClientClick is Nothing or
                ' empty the cells stay as the base calendar renders them.
                cell.Attributes.Add("onclick", OnClientClick)
            End If
            MyBase.OnDayRender(cell, day)
        End Sub

#End Region
    End Class
End Namespace
