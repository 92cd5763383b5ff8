''' <summary>
''' Reports the first day of the calendar's selection as a read-only date, and treats picking a date
''' as pressing cmdOK, so one click confirms.
''' </summary>
Public Class Calendar

    Public ReadOnly Property _Date() As Date
        Get
            _Date = ctlCalendar.SelectionStart
        End Get
    End Property

    Private Sub ctlCalendar_DateSelected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles ctlCalendar.DateSelected
        cmdOK.PerformClick()
    End Sub
End Class
