''' <summary>
''' Asks for the date and time at which Past EMR shows the patient's chart.
''' </summary>
Public Class PastEmr

    Public ReadOnly Property DateTime() As Date
        Get
            Return dtpDateTime.Value
        End Get
    End Property

End Class
