''' <summary>
''' Shows the drug utilization review warnings of a prescription; OK saves it with them.
''' </summary>
Public Class Dur

    Public WriteOnly Property Data() As String
        Set(ByVal Value As String)
            txtData.Text = Value
        End Set
    End Property

End Class
