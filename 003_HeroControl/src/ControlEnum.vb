''' <summary>
''' Values the appointment views compare against: the tab pages and the notifications' data set
''' types (the DataSetType ids HeroApplication.Notify passes on).
''' </summary>
Public Class ControlEnum

    Public Enum TabStrip
        tabStripDay
        tabStripMonth
    End Enum

    Public Enum NotifyType
        Provider = 2
        Invoice = 14
        Appointment = 26
    End Enum

End Class
