''' <summary>
''' Shows the text read from a scanned page; OK keeps it as the page's text. It is the Dur dialog
''' (a text to look at, OK or Cancel) with its own words.
''' </summary>
Public Class Ocr
    Inherits Dur

    Public Sub New()
        MyBase.New()
        lblData.Text = "Text read from the page:"
        cmdOK.Text = "Use Text"
        Name = "Ocr"
        Text = "OCR"
    End Sub

End Class
