''' <summary>
''' Shows the text read from a scanned page; OK keeps it as the page's text.
''' </summary>
Public Class Ocr

    Public WriteOnly Property Data() As String
        Set(ByVal Value As String)
            txtData.Text = Value
        End Set
    End Property

End Class
