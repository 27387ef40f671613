' Lets a user pick a date from a calendar and a time from an HH:mm text box, and keeps the
' combined value in ViewState. The calendar's SelectionChanged and the text box's TextChanged both
' go through SetDate. SetDate joins the calendar day with the hour and minute parsed from the text
' and writes SelectedDate. That setter stores the value, refreshes the status text and syncs the
' calendar. OnInit rebuilds the status from the stored date on each request, and the reset button
' clears the stored date, the calendar selection and the time.
Imports Sysazo.Incentive.Web.Site.Helper
Imports Sysazo.Incentive.Web.Site.Resources

Namespace UI.Controls
    Public Class DatePicker
        Inherits UserControlBase

#Region " Private Members "
        '************************************************************
        ' Private Members
        '************************************************************
        Private m_strIcon As String
        Private m_strToolTip As String
        Private m_dtmSelectedDate As DateTime
#End Region

#Region " Public Properties "
        '************************************************************
        ' Public Properties
        '************************************************************
        Public Property Icon() As String
            Get
                Return m_strIcon
            End Get
            Set(ByVal value As String)
                m_strIcon = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as an XML date string under a key prefixed with the control ID, so several
        ''' pickers on one page keep separate values; an empty or missing entry reads back as
        ''' Nothing.
        ''' </summary>
        Public Property SelectedDate() As DateTime?
            Get
                If String.IsNullOrEmpty(ViewStateHelper.GetString(ViewState, Me.ID & "SelectedDate")) Then Return Nothing Else Return Helper.PageHelper.ConvertFromXmlDate(ViewStateHelper.GetString(ViewState, Me.ID & "SelectedDate"))
            End Get
            Set(ByVal value As DateTime?)
                If value.HasValue Then
                    ViewState(Me.ID & "SelectedDate") = Helper.PageHelper.ConvertToXmlDate(value.Value)
                    UpdateStatus(value.Value)

                    ' Keeps the calendar's own selection in step with the stored value, so a date
                    ' set by code also shows as selected.
                    ctlCalendar.SelectedDate = value.Value
                Else
                    ' The Nothing branch leaves the calendar untouched, which is why
                    ' btnReset_Click clears the calendar selection itself.
                    ViewState(Me.ID & "SelectedDate") = Nothing
                    UpdateStatus(Nothing)
                End If

            End Set
        End Property

        ''' <summary>
        ''' Falls back to DateTime.MinValue, passed through the same XML conversion, when nothing
        ''' was stored.
        ''' </summary>
        Public Property InitialDate() As DateTime
            Get
                Return Helper.PageHelper.ConvertFromXmlDate(ViewStateHelper.GetString(ViewState, Me.ID & "InitialDate", Helper.PageHelper.ConvertToXmlDate(DateTime.MinValue)))
            End Get
            Set(ByVal value As DateTime)
                ViewState(Me.ID & "InitialDate") = Helper.PageHelper.ConvertToXmlDate(value)
            End Set
        End Property

        ''' <summary>
        ''' One client script is shared by the calendar and the reset button; the getter reads it
        ''' back from the calendar only.
        ''' </summary>
        Public Property OnClientClick() As String
            Get
                Return ctlCalendar.OnClientClick
            End Get
            Set(ByVal value As String)
                ctlCalendar.OnClientClick = value
                btnReset.OnClientClick = value
            End Set
        End Property
#End Region

#Region " Life Cycle "
        '************************************************************
        ' Life Cycle
        '************************************************************
        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)

            ' Re-applies the status on each request, taking the day from the stored value but the
            ' hour and minute from the current text box, with seconds set to zero.
            If SelectedDate IsNot Nothing Then
                UpdateStatus(New DateTime(SelectedDate.Value.Year, SelectedDate.Value.Month, SelectedDate.Value.Day, GetHour, GetMinute, 0))
            Else
                UpdateStatus(Nothing)
            End If

        End Sub
#End Region

#Region " Protected Event Handlers "
        '************************************************************
        ' Protected Event Handlers
        '************************************************************

        Private Sub ctlCalendar_DayRender(sender As Object, e As System.Web.UI.WebControls.DayRenderEventArgs) Handles ctlCalendar.DayRender
            If SelectedDate IsNot Nothing Then
                ' Compares yyyyMMdd strings so only the day matters: a selection at 14:05 still
                ' highlights that whole calendar cell.
                If (SelectedDate.Value.ToString("yyyyMMdd").Equals(e.Day.Date.ToString("yyyyMMdd"))) Then
                    e.Cell.BackColor = System.Drawing.ColorTranslator.FromHtml("#becee7")
                End If
            End If
        End Sub

        ''' <summary>
        ''' Shows the date with the culture's short date and short time patterns, but writes the
        ''' text box as 24-hour HH:mm, e.g. 14:05. That is the five-character form GetHour and
        ''' GetMinute expect. With no value it shows the no-date message, hides reset and puts 00:00
        ''' back.
        ''' </summary>
        Private Sub UpdateStatus(DateInput As DateTime?)

            If Not DateInput.HasValue Then
                spanStatus.InnerHtml = Resources.incentive.NoDateSelected
                btnReset.Visible = False
                txtTime.Text = "00:00"

                Exit Sub
            End If

            spanStatus.InnerHtml = DateInput.Value.ToString("d") & " " & DateInput.Value.ToString("t")
            btnReset.Visible = True
            txtTime.Text = String.Format("{0}:{1}", DateInput.Value.ToString("HH"), DateInput.Value.ToString("mm"))

        End Sub

        Private Sub SetDate()
            ' An out-of-range hour or minute, e.g. 25:00, leaves the stored date as it was instead
            ' of reaching the DateTime constructor, which would throw.
            If GetHour() > 23 OrElse GetMinute() > 59 Then Exit Sub
            SelectedDate = New DateTime(ctlCalendar.SelectedDate.Year, ctlCalendar.SelectedDate.Month, ctlCalendar.SelectedDate.Day, GetHour, GetMinute, 0)
        End Sub

        Private Sub ctlCalendar_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlCalendar.SelectionChanged
            SetDate()
        End Sub

        Private Sub txtTime_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTime.TextChanged
            ' The calendar reports DateTime.MinValue when no day is picked, so typing a time alone
            ' stores nothing.
            If ctlCalendar.SelectedDate = DateTime.MinValue Then Exit Sub
            SetDate()
        End Sub

        Private Sub btnReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReset.Click
            SelectedDate = Nothing
            ctlCalendar.SelectedDates.Clear()

            txtTime.Text = "00:00"
            ' Re-runs ctlEditValidator so its state reflects the cleared value on this postback.
            ctlEditValidator.Validate()
        End Sub


#End Region

#Region " Private Methods "
        Private Function GetHour() As Integer
            ' Reads the first two characters only when the text is exactly five long; anything
            ' else, or a non-numeric pair, yields 0 because TryParse sets 0 on failure. "09:30"
            ' gives 9, "9:30" gives 0.
            Dim intHour = 0

            If Not String.IsNullOrEmpty(txtTime.Text) AndAlso txtTime.Text.Length = 5 Then
                Int32.TryParse(txtTime.Text.Substring(0, 2), intHour)
                Return intHour
            End If
            Return intHour
        End Function
        Private Function GetMinute() As Integer
            ' Same rule on characters 3 and 4: "09:30" gives 30; the separator at index 2 is never
            ' checked.
            Dim intMinutes = 0

            If Not String.IsNullOrEmpty(txtTime.Text) AndAlso txtTime.Text.Length = 5 Then
                Int32.TryParse(txtTime.Text.Substring(3, 2), intMinutes)
                Return intMinutes
            End If
            Return intMinutes

        End Function

#End Region


    End Class
End Namespace
