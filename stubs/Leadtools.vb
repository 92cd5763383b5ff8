' Stand-in for the LEADTOOLS OCR engine (Leadtools.RasterImage, Leadtools.Ocr.RasterOcr), which no
' registry serves: the pages are handed to Debian's tesseract-ocr command line ("tesseract page
' out -l eng") and its text is returned with CR LF line ends. Only the members Attachment.vb uses.
Namespace Leadtools

    ''' <summary>
    ''' A page image for the OCR engine.
    ''' </summary>
    Public Class RasterImage
        Friend ReadOnly Image As Image

        Public Sub New(ByVal objImage As Image)
            Image = objImage
        End Sub
    End Class

End Namespace

Namespace Leadtools.Ocr

    Public Enum RasterOcrLanguage
        English
    End Enum

    ''' <summary>
    ''' Pages are added, recognized by index and count, and the text of the last recognition is
    ''' read back. RecognitionDataFileName, when set, also receives that text.
    ''' </summary>
    Public Class RasterOcr
        Public SpellLanguageID As RasterOcrLanguage
        Public EnableSubSystem As Boolean
        Public EnableCorrection As Boolean
        Public RecognitionDataFileName As String
        Private mobjPages As ArrayList
        Private mstrResults As String

        Public Sub StartUp()
            mobjPages = New ArrayList
            mstrResults = ""
        End Sub

        Public Sub ShutDown()
            mobjPages = Nothing
        End Sub

        ''' <summary>
        ''' An index of -1 appends the page.
        ''' </summary>
        Public Sub AddPage(ByVal objRasterImage As RasterImage, ByVal intIndex As Integer)
            If intIndex < 0 Then intIndex = mobjPages.Count
            mobjPages.Insert(intIndex, objRasterImage)
        End Sub

        Public Sub RemovePage(ByVal intIndex As Integer)
            mobjPages.RemoveAt(intIndex)
        End Sub

        ''' <summary>
        ''' Runs tesseract on each page in turn; a failure raises its error text.
        ''' </summary>
        Public Sub Recognize(ByVal intFirstPage As Integer, ByVal intPageCount As Integer)
            Dim strBase As String = IO.Path.Combine(IO.Path.GetTempPath, "ocr" & Guid.NewGuid.ToString("N"))
            Dim objText As New Text.StringBuilder
            Dim intPage As Integer
            Try
                For intPage = intFirstPage To intFirstPage + intPageCount - 1
                    CType(mobjPages(intPage), RasterImage).Image.Save(strBase & ".png", Imaging.ImageFormat.Png)
                    Dim objProcess As New Diagnostics.Process
                    objProcess.StartInfo.FileName = "tesseract"
                    objProcess.StartInfo.Arguments = """" & strBase & ".png"" """ & strBase & """ -l " & _
                                                     CStr(IIf(SpellLanguageID = RasterOcrLanguage.English, "eng", ""))
                    objProcess.StartInfo.UseShellExecute = False
                    objProcess.StartInfo.RedirectStandardError = True
                    objProcess.Start()
                    Dim strError As String = objProcess.StandardError.ReadToEnd
                    objProcess.WaitForExit()
                    If objProcess.ExitCode <> 0 Then Throw New ApplicationException(strError)
                    objText.Append(IO.File.ReadAllText(strBase & ".txt"))
                Next
            Finally
                If IO.File.Exists(strBase & ".png") Then IO.File.Delete(strBase & ".png")
                If IO.File.Exists(strBase & ".txt") Then IO.File.Delete(strBase & ".txt")
            End Try
            mstrResults = Replace(Replace(objText.ToString, ControlChars.FormFeed, ""), ControlChars.Lf, ControlChars.CrLf)
            If Len(RecognitionDataFileName) <> 0 Then IO.File.WriteAllText(RecognitionDataFileName, mstrResults)
        End Sub

        Public Function SaveResultsToMemory() As String
            Return mstrResults
        End Function
    End Class

End Namespace
