' Stand-in for the DataDynamics ActiveReports 3 exports (part of the report engine stand-in): each
' writes the pages of a run document to the file asked for. PDF is handed to PDFsharp, XLS to NPOI;
' RTF and text are written here. Only the members that HeroControl.Report calls.
Imports System.Collections.Generic
Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts

Namespace DataDynamics.ActiveReports.Export.Pdf

    ''' <summary>
    ''' Each export walks the run document's pages in order. PDF draws each page's wrapped lines in
    ''' one fixed-pitch font taken from the machine's fonts. RTF escapes each line and puts a page
    ''' break between pages, text joins the pages with form feeds, and XLS writes the rows of all
    ''' pages into one sheet.
    ''' </summary>
    Public Class PdfExport
        Private Const FontSize As Double = 9
        Private Const Margin As Double = 36

        Public Sub Export(ByVal objDocument As DataDynamics.ActiveReports.Document.Document, ByVal strFilePath As String)
            If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New FixedPitchFontResolver
            Dim objFont As New XFont("FixedPitch", FontSize, XFontStyleEx.Regular, New XPdfFontOptions(PdfSharp.Pdf.PdfFontEncoding.WinAnsi))
            Using objPdf As New PdfSharp.Pdf.PdfDocument
                ' Uncompressed, so the page text stays readable in the file.
                objPdf.Options.NoCompression = True
                objPdf.Options.CompressContentStreams = False
                ' Each page comes out as plain lines of text in a single font, unlike the
                ' ActiveReports PDF export, which keeps the page's layout, fonts and graphics.
                For Each objPage As DataDynamics.ActiveReports.Document.Page In objDocument.Pages
                    Dim objPdfPage As PdfSharp.Pdf.PdfPage = objPdf.AddPage()
                    Using objGraphics As XGraphics = XGraphics.FromPdfPage(objPdfPage)
                        Dim dblY As Double = Margin
                        For Each strLine As String In objPage.Wrapped()
                            dblY += objFont.GetHeight()
                            objGraphics.DrawString(strLine, objFont, XBrushes.Black, Margin, dblY)
                        Next
                    End Using
                Next
                objPdf.Save(strFilePath)
            End Using
        End Sub

        ''' <summary>
        ''' Every font the pages ask for is the fixed-pitch font found among the machine's fonts.
        ''' </summary>
        Private Class FixedPitchFontResolver
            Implements IFontResolver

            Public Function ResolveTypeface(ByVal familyName As String, ByVal bold As Boolean, ByVal italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
                Return New FontResolverInfo("FixedPitch")
            End Function

            Public Function GetFont(ByVal faceName As String) As Byte() Implements IFontResolver.GetFont
                For Each strFolder As String In New String() {Environment.GetFolderPath(Environment.SpecialFolder.Fonts), "/usr/share/fonts", "/usr/local/share/fonts"}
                    If strFolder <> "" AndAlso Directory.Exists(strFolder) Then
                        For Each strPattern As String In New String() {"*Mono.ttf", "cour.ttf", "*.ttf"}
                            Dim strFiles As String() = Directory.GetFiles(strFolder, strPattern, SearchOption.AllDirectories)
                            If strFiles.Length <> 0 Then Return File.ReadAllBytes(strFiles(0))
                        Next
                    End If
                Next
                Throw New FileNotFoundException("No TrueType font found for the PDF export.")
            End Function
        End Class
    End Class

End Namespace

Namespace DataDynamics.ActiveReports.Export.Rtf

    Public Class RtfExport
        Public Sub Export(ByVal objDocument As DataDynamics.ActiveReports.Document.Document, ByVal strFilePath As String)
            Dim objRtf As New System.Text.StringBuilder("{\rtf1\ansi\deff0{\fonttbl{\f0\fmodern Courier New;}}\f0\fs18" & vbCrLf)
            For i As Integer = 0 To objDocument.Pages.Count - 1
                If i > 0 Then objRtf.Append("\page" & vbCrLf)
                For Each strLine As String In objDocument.Pages(i).Lines
                    For Each chrText As Char In strLine
                        Select Case chrText
                            Case "\"c, "{"c, "}"c : objRtf.Append("\" & chrText)
                            Case Is > ChrW(127) : objRtf.Append("\u" & CShort(AscW(chrText)) & "?")
                            Case Else : objRtf.Append(chrText)
                        End Select
                    Next
                    objRtf.Append("\par" & vbCrLf)
                Next
            Next
            File.WriteAllText(strFilePath, objRtf.Append("}").ToString, System.Text.Encoding.ASCII)
        End Sub
    End Class

End Namespace

Namespace DataDynamics.ActiveReports.Export.Text

    ''' <summary>
    ''' The pages' lines, with a form feed between pages.
    ''' </summary>
    Public Class TextExport
        Public Sub Export(ByVal objDocument As DataDynamics.ActiveReports.Document.Document, ByVal strFilePath As String)
            Dim objPages As New List(Of String)
            For Each objPage As DataDynamics.ActiveReports.Document.Page In objDocument.Pages
                objPages.Add(String.Join(vbCrLf, objPage.Lines.ToArray))
            Next
            File.WriteAllText(strFilePath, String.Join(vbCrLf & vbFormFeed, objPages.ToArray) & vbCrLf)
        End Sub
    End Class

End Namespace

Namespace DataDynamics.ActiveReports.Export.Xls

    ''' <summary>
    ''' One sheet, a row per line and a cell per field; numbers are written as numbers.
    ''' </summary>
    Public Class XlsExport
        Public Sub Export(ByVal objDocument As DataDynamics.ActiveReports.Document.Document, ByVal strFilePath As String)
            Dim objWorkbook As New NPOI.HSSF.UserModel.HSSFWorkbook
            Dim objSheet As NPOI.SS.UserModel.ISheet = objWorkbook.CreateSheet("Report")
            Dim intRow As Integer
            For Each objPage As DataDynamics.ActiveReports.Document.Page In objDocument.Pages
                For Each strCells As String() In objPage.Rows
                    Dim objRow As NPOI.SS.UserModel.IRow = objSheet.CreateRow(intRow)
                    For i As Integer = 0 To strCells.Length - 1
                        Dim dblValue As Double
                        If Double.TryParse(strCells(i), dblValue) Then
                            objRow.CreateCell(i).SetCellValue(dblValue)
                        Else
                            objRow.CreateCell(i).SetCellValue(strCells(i))
                        End If
                    Next
                    intRow += 1
                Next
            Next
            Using objStream As New FileStream(strFilePath, FileMode.Create)
                objWorkbook.Write(objStream)
            End Using
        End Sub
    End Class

End Namespace
