' Prepares and outputs ActiveReports reports, and supplies shared helpers that turn raw field
' values into display text. Initialize drives one run. It gets a layout from LoadReportContext,
' which takes its definition XML from LoadReportContextSub. It then binds the caller's DataSet as
' XML, fills named header text boxes, runs the report and previews, prints or exports it, and
' always finishes by configuring the supplied ReportViewer. Definitions are cached in a shared
' StringDictionary keyed by report name plus context. The constructor creates the cache and
' Initialize empties it, so definitions fetched during one run, including through LoadReport, are
' reused until the next Initialize.
Imports System.Collections.Specialized
Imports System.Data
Imports System.IO
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Imports Microsoft.VisualBasic
Public Class Report
#Region "Member Variables"
    ''' <summary>
    ''' Shared by every instance and by the shared methods. It maps report name plus context to
    ''' definition XML, and StringDictionary keys ignore case.
    ''' </summary>
    Private Shared mobjStringDictionary As StringDictionary
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Creates the shared cache only the first time, so later instances keep the cached
    ''' definitions. LoadReport reaches the cache, so it relies on at least one instance having been
    ''' constructed.
    ''' </summary>
    Public Sub New()
        If mobjStringDictionary Is Nothing Then
            mobjStringDictionary = New StringDictionary
        End If
    End Sub
#End Region

#Region "Shared Methods"
    '----------------------------------------------------------------------------------------------
    '   Function:   DatePortion
    '       Return the Date portion a date value.
    '       Returns Nothing if the call parameter equals "December 30, 1899"
    '----------------------------------------------------------------------------------------------
    Public Shared Function DatePortion(ByVal objDate As Object) As Object
        ' CType accepts a Date or a date string; other values such as DBNull make the conversion
        ' throw.
        Dim dtmDate As Date = CType(objDate, Date)
        ' When the value equals Constant.EmptyDate no Return is reached, so the function yields
        ' Nothing.
        If dtmDate <> Constant.EmptyDate Then
            Return dtmDate.Date
        End If
    End Function
    '----------------------------------------------------------------------------------------------
    '   Function:   FromBase64String
    '       Return a Bitmap that is rebuilt from the call parameter.
    '----------------------------------------------------------------------------------------------
    Public Shared Function FromBase64String(ByVal objData As Object) As Object
        Dim bytData As Byte()
        Dim streamData As MemoryStream
        ' A 1x1 bitmap is the result when the argument is Nothing or the marker text, so callers
        ' always receive an image.
        Dim bmpData As Bitmap = New Bitmap(1, 1)
        Dim strData As String
        If Not objData Is Nothing Then
            strData = CType(objData, String)
            ' The marker text means no image was stored; any other text must be valid Base64, or
            ' Convert.FromBase64String throws.
            If Not strData = "NoBase64Data" Then
                bytData = Convert.FromBase64String(strData)
                streamData = New MemoryStream()
                streamData.Write(bytData, 0, bytData.Length)
                ' The write leaves the position at the end, so it is rewound for the Bitmap
                ' constructor to read the image from the first byte.
                streamData.Position = 0
                bmpData = New Bitmap(streamData)
            End If
        End If
        Return bmpData
    End Function
    '----------------------------------------------------------------------------------------------
    '   Function:   FormatDuration
    '       Returns the duration between the two call parameters in minutes
    '----------------------------------------------------------------------------------------------
    Public Shared Function FormatDuration(ByVal objBegDate As Object, ByVal objEndDate As Object) As String
        Dim spnDuration As TimeSpan
        Dim dtmBegDate As Date
        Dim dtmEndDate As Date
        dtmBegDate = CType(objBegDate, Date)
        dtmEndDate = CType(objEndDate, Date)
        spnDuration = dtmEndDate.Subtract(dtmBegDate)
        ' Only the span's hours and minutes are combined, and seconds are dropped: from 10:15:30
        ' to 11:40:00 gives 1 * 60 + 24 = 84. The Integer becomes the String result.
        Return spnDuration.Hours * 60 + spnDuration.Minutes
    End Function
    '----------------------------------------------------------------------------------------------
    '   Function:   FormatAge
    '       Builds a string of years, months or days information based on age of the call parameter.
    '       Returns an empty string if the call parameter equals "December 30, 1899".
    '----------------------------------------------------------------------------------------------
    Public Shared Function FormatAge(ByVal objDate As Object) As String
        Dim dtmDate As Date = CType(objDate, Date)
        If dtmDate <> Constant.EmptyDate Then
            Dim intYears As Int32
            ' Counts whole years by stepping forward from the date until one more year would pass
            ' today. A value 13 months and 5 days old stops at 1.
            Do While dtmDate.AddYears(intYears + 1) <= DateAndTime.Today
                intYears += 1
            Loop
            ' Two or more whole years are shown as years; younger values fall through to months.
            If intYears >= 2 Then
                Return CStr(intYears) & " yrs."
            Else
                Dim intMonths As Int32
                ' Counting the same way in months, the value 13 months and 5 days old gives 13.
                ' That is at least 3, so the result is "13 mths.".
                Do While dtmDate.AddMonths(intMonths + 1) <= DateAndTime.Today
                    intMonths += 1
                Loop
                If intMonths >= 3 Then
                    Return CStr(intMonths) & " mths."
                Else
                    ' Reached only below 3 months: a value 40 days old gives "40 days". A date
                    ' after today gives "0 days".
                    Dim intDays As Int32
                    Do While dtmDate.AddDays(intDays + 1) <= DateAndTime.Today
                        intDays += 1
                    Loop
                    Return CStr(intDays) & " days"
                End If
            End If
        End If
    End Function
    '----------------------------------------------------------------------------------------------
    '   Function:   FormatDate
    '       Returns a String based on the argument, using the "d" format specifier.
    '       Returns an empty string if the call parameter equals "December 30, 1899".
    '----------------------------------------------------------------------------------------------
    Public Shared Function FormatDate(ByVal objDate As Object) As String
        Dim dtmDate As Date = CType(objDate, Date)
        If dtmDate <> Constant.EmptyDate Then
            ' Format applies the current culture's short date pattern. Constant.EmptyDate yields
            ' Nothing because no Return is reached.
            Return Format(dtmDate, "d")
        End If
    End Function
    '----------------------------------------------------------------------------------------------
    '   Function:   FormatDayOfWeek
    '       Returns a String based on the argument, using the "dddd" format specifier.
    '       Returns an empty string if the call parameter equals "December 30, 1899".
    '----------------------------------------------------------------------------------------------
    Public Shared Function FormatDayOfWeek(ByVal objDate As Object) As String
        Dim dtmDate As Date = CType(objDate, Date)
        If dtmDate <> Constant.EmptyDate Then
            ' "dddd" gives the culture's full weekday name.
            Return Format(dtmDate, "dddd")
        End If
    End Function
    '----------------------------------------------------------------------------------------------
    '   Function:   FormatLongDate
    '       Returns a String based on the argument, using the "D" format specifier.
    '       Returns an empty string if the call parameter equals "December 30, 1899".
    '----------------------------------------------------------------------------------------------
    Public Shared Function FormatLongDate(ByVal objDate As Object) As String
        Dim dtmDate As Date = CType(objDate, Date)
        If dtmDate <> Constant.EmptyDate Then
            ' "D" gives the culture's long date pattern.
            Return Format(dtmDate, "D")
        End If
    End Function
    '----------------------------------------------------------------------------------------------
    '   Function:   FormatTime
    '       Returns a String based on the argument, using the "hh:mm tt" format specifier.
    '       Returns an empty string if the call parameter equals "December 30, 1899".
    '----------------------------------------------------------------------------------------------
    Public Shared Function FormatTime(ByVal objDate As Object) As String
        Dim dtmDate As Date = CType(objDate, Date)
        If dtmDate <> Constant.EmptyDate Then
            ' A 12-hour clock with an AM/PM designator, for example "02:05 PM".
            Return Format(dtmDate, "hh:mm tt")
        End If
    End Function
    '----------------------------------------------------------------------------------------------
    '   Function:   FormatPhoneNo
    '       Builds a string based on the area code and phone number passed by arguments.
    '----------------------------------------------------------------------------------------------
    Public Shared Function FormatPhoneNo(ByVal objAreaCode As Object, _
                                         ByVal objPhoneNo As Object, _
                                         ByVal objExtension As Object) As String
        Dim intWork As Int32
        Dim strWork As String
        ' Each part must convert to Int32, and a zero part is left out. If all three are zero,
        ' strWork is never assigned and Nothing is returned.
        If CType(objAreaCode, Int32) <> 0 Then
            strWork = "(" & CStr(objAreaCode) & ") "
        End If
        intWork = CType(objPhoneNo, Int32)
        If intWork <> 0 Then
            ' The seven-digit number is split arithmetically: 4560123 / 10000 floors to 456, and
            ' 4560123 Mod 10000 is 123, padded to "0123". The result is "456-0123", or "(212)
            ' 456-0123 Ext: 42" with an area code and extension.
            strWork = strWork & CStr(Int(intWork / 10000)) & "-" _
                              & Format(intWork Mod 10000, "0000")
        End If
        If CType(objExtension, Int32) <> 0 Then
            strWork = strWork & " Ext: " & CStr(objExtension)
        End If
        Return strWork
    End Function
    '----------------------------------------------------------------------------------------------
    '   Function:   FormatRtf
    '       Extracts plain text from an RTF string and Replaces Carriage Return with
    '       Carriage Return/Linefeed pairs.
    '       Returns Nothing if the call parameter is Nothing or empty.
    '----------------------------------------------------------------------------------------------
    Public Shared Function FormatRtf(ByVal objText As Object) As String
        If Not objText Is Nothing Then
            ' Comparing the length with Nothing compares it with 0, so an empty string skips the
            ' conversion and Nothing is returned.
            If Len(CType(objText, String)) <> Nothing Then
                ' A hidden ActiveReports RichTextBox is used only to convert between RTF and plain
                ' text.
                Dim objRichTextBox As New DataDynamics.ActiveReports.RichTextBox
                objRichTextBox.Visible = False
                ' Only text that begins with the RTF header is parsed as RTF; anything else is
                ' assigned as plain text and read back unchanged.
                If InStr(CType(objText, String), "{\rtf") = 1 Then
                    objRichTextBox.RTF = CType(objText, String)
                Else
                    objRichTextBox.Text = CType(objText, String)
                End If
                ' Text read back from the control separates lines with a lone CR, so each CR
                ' becomes CRLF; "a" CR "b" becomes "a" CRLF "b".
                Return Replace(objRichTextBox.Text, Chr(13), Chr(13) & Chr(10))
            End If
        End If
    End Function
    '----------------------------------------------------------------------------------------------
    '   Function:   IsNull
    '       Returns a Boolean based on the argument or string length.
    '----------------------------------------------------------------------------------------------
    Public Shared Function IsNull(ByVal objData As Object) As Boolean
        ' Nothing counts as null. A String counts as null only when empty. Any other object,
        ' DBNull included, is not null.
        Dim blnStatus As Boolean = True
        If objData IsNot Nothing Then
            If TypeOf objData Is String Then
                blnStatus = Len(objData) = 0
            End If
        End If
        Return blnStatus
    End Function
    '----------------------------------------------------------------------------------------------
    '   Function:   LoadReport
    '       Retrieve the report definition from the reports table on cache
    '----------------------------------------------------------------------------------------------
    Public Shared Function LoadReport(ByVal strReportName As String) As ActiveReport3
        ' Loads a layout under the fixed "Subreport" context, through the same cache as
        ' Initialize.
        Return LoadReportContext(strReportName, "Subreport")
    End Function
    '----------------------------------------------------------------------------------------------
    '   Function:   SumNodes
    '       Return the total of values of the Text property of each node in an XmlNodeList
    '----------------------------------------------------------------------------------------------
    Public Shared Function SumNodes(ByVal objXmlNodeListObject As Object) As Object
        Dim decSum As Decimal
        Dim objXmlNode As Xml.XmlNode
        ' Anything other than an XmlNodeList gives 0.
        If TypeOf objXmlNodeListObject Is Xml.XmlNodeList Then
            For Each objXmlNode In CType(objXmlNodeListObject, Xml.XmlNodeList)
                ' Each node's text must convert to Decimal, or the loop throws. Nodes "1.5" and
                ' "2" give 3.5.
                decSum += CType(objXmlNode.InnerText, Decimal)
            Next
        End If
        Return decSum
    End Function
    '----------------------------------------------------------------------------------------------
    '  Function : Trace
    '     Append the call parameter to a trace file.
    '----------------------------------------------------------------------------------------------
    Public Shared Sub [Trace](ByVal objData As Object)
        Dim intFileNo As Int32
        Dim strData As String
        Dim objXmlNodeList As Xml.XmlNodeList
        Dim objXmlNode As Xml.XmlNode

        If objData Is Nothing Then
            strData = "Nothing"
        ElseIf TypeOf objData Is Xml.XmlNodeList Then
            objXmlNodeList = CType(objData, Xml.XmlNodeList)
            ' An empty list returns Nothing for Item(0), which is how emptiness is detected.
            If objXmlNodeList.Item(0) Is Nothing Then
                strData = "Empty XmlNodeList"
            Else
                For Each objXmlNode In objXmlNodeList
                    ' Nodes are written back to back with no separator between them.
                    strData = strData & objXmlNode.OuterXml
                Next
            End If
        Else
            strData = objData.ToString
        End If

        ' FreeFile supplies an unused VB file number. The file is opened in append mode, written
        ' and closed on each call, so every call adds one line.
        intFileNo = FreeFile()
        FileOpen(intFileNo, "C:\Trace.txt", OpenMode.Append)
        PrintLine(intFileNo, strData)
        FileClose(intFileNo)
    End Sub
#End Region

#Region "Instance Methods"
    '----------------------------------------------------------------------------------------------
    '  Function : Initialize
    '     Set the starting point for assembleing and viewing a report in the instance of a ReportViewer.
    '----------------------------------------------------------------------------------------------
    Public Sub Initialize(ByVal strReportName As String, _
                          ByVal strContext As String, _
                          ByVal objDataSet As DataSet, _
                          ByVal intPrintType As Int32, _
                          ByVal strPrinterName As String, _
                          ByVal intPrintCopies As Int32, _
                          ByVal objReportViewer As ReportViewer, _
                          Optional ByVal blnToolBar As Boolean = False, _
                          Optional ByVal blnFitToWindow As Boolean = False, _
                          Optional ByVal strPathNFile As String = "", _
                          Optional ByVal dtmBegDate As Date = Constant.EmptyDate, _
                          Optional ByVal dtmEndDate As Date = Constant.EmptyDate, _
                          Optional ByVal strCriteria0 As String = "", _
                          Optional ByVal strCriteria1 As String = "", _
                          Optional ByVal blnLetterhead As Boolean = False)
        Dim strMessage As String
        Try
            Dim objActiveReport As ActiveReport3
            Dim objReportHeaderSection As Section
            Dim objReportHeaderControl As ARControl
            Dim objReportHeaderTextBoxControl As TextBox
            Dim objPdfExport As DataDynamics.ActiveReports.Export.Pdf.PdfExport
            Dim objRtfExport As DataDynamics.ActiveReports.Export.Rtf.RtfExport
            Dim objTextExport As DataDynamics.ActiveReports.Export.Text.TextExport
            Dim objXlsExport As DataDynamics.ActiveReports.Export.Xls.XlsExport

            ' Clearing the shared cache forces each run to fetch current definitions, including
            ' for subreports loaded during the run.
            mobjStringDictionary.Clear()
            objActiveReport = LoadReportContext(strReportName, strContext)

            ' An XmlDataDocument binds to its DataSet, and a DataSet can belong to only one such
            ' document, so a copy keeps the caller's set unbound. The XML is wrapped in one Root
            ' element for the report's XML data source, which this cast requires the layout to
            ' use.
            CType(objActiveReport.DataSource, DataDynamics.ActiveReports.DataSources.XMLDataSource).LoadXML(("<Root>" & New Xml.XmlDataDocument(objDataSet.Copy).InnerXml & "</Root>"))

            ' Header text boxes are matched by name. Controls with other names and layouts without
            ' a ReportHeader section are left unchanged.
            objReportHeaderSection = objActiveReport.Sections.Item("ReportHeader")
            If Not objReportHeaderSection Is Nothing Then
                For Each objReportHeaderControl In objReportHeaderSection.Controls()
                    If TypeOf objReportHeaderControl Is TextBox Then
                        objReportHeaderTextBoxControl = CType(objReportHeaderControl, TextBox)
                        Select Case objReportHeaderControl.Name
                            Case "txtBegDate"
                                ' FormatDate gives Nothing for the default Constant.EmptyDate, so
                                ' an omitted date leaves the box empty.
                                objReportHeaderTextBoxControl.Value = FormatDate(dtmBegDate)
                            Case "txtEndDate"
                                objReportHeaderTextBoxControl.Value = FormatDate(dtmEndDate)
                            Case "txtCriteria0"
                                objReportHeaderTextBoxControl.Value = strCriteria0
                            Case "txtCriteria1"
                                objReportHeaderTextBoxControl.Value = strCriteria1
                            Case "txtLetterhead"
                                ' The letterhead flag reaches the layout as the text "1" or "0".
                                objReportHeaderTextBoxControl.Value = CStr(IIf(blnLetterhead, 1, 0))
                        End Select
                    End If
                Next
            End If

            ' For previews the viewer gets the document before Run.
            If intPrintType = HeroClass.PrintType.Preview And Not objReportViewer Is Nothing Then objReportViewer.Document = objActiveReport.Document

            objActiveReport.Run(True)
            Select Case intPrintType
                Case HeroClass.PrintType.Printer
                    ' No printer chosen yet (File›Printer Setup) leaves the default printer and its one copy.
                    If Len(strPrinterName) Then CType(objActiveReport.Document.Printer, System.Drawing.Printing.PrintDocument).PrinterSettings.PrinterName = strPrinterName
                    ' Only a positive copy count is applied. PrinterSettings.Copies is an Int16,
                    ' so the count is narrowed and must fit that range.
                    If intPrintCopies > 0 Then CType(objActiveReport.Document.Printer, System.Drawing.Printing.PrintDocument).PrinterSettings.Copies = CType(intPrintCopies, System.Int16)
                    ' The document is printed without showing a print dialog.
                    objActiveReport.Document.Print(False, False, True)
                ' Every export type writes to strPathNFile. Attachment, file and fax variants of
                ' one format differ only in what the caller does with the file.
                Case HeroClass.PrintType.PdfAttachment, HeroClass.PrintType.PdfFile, HeroClass.PrintType.PdfFax
                    objPdfExport = New DataDynamics.ActiveReports.Export.Pdf.PdfExport
                    objPdfExport.Export(objActiveReport.Document, strPathNFile)
                Case HeroClass.PrintType.RtfAttachment, HeroClass.PrintType.RtfFile, HeroClass.PrintType.RtfFax
                    objRtfExport = New DataDynamics.ActiveReports.Export.Rtf.RtfExport
                    objRtfExport.Export(objActiveReport.Document, strPathNFile)
                Case HeroClass.PrintType.Text
                    objTextExport = New DataDynamics.ActiveReports.Export.Text.TextExport
                    objTextExport.Export(objActiveReport.Document, strPathNFile)
                Case HeroClass.PrintType.Excel
                    objXlsExport = New DataDynamics.ActiveReports.Export.Xls.XlsExport
                    objXlsExport.Export(objActiveReport.Document, strPathNFile)
            End Select
        Catch objException As Exception
            ' After a failure the preview is detached from any partly built document.
            If intPrintType = HeroClass.PrintType.Preview And Not objReportViewer Is Nothing Then objReportViewer.Document = Nothing
            strMessage = objException.Message
            If Not objException.InnerException Is Nothing Then
                ' The inner exception's message is added on a new line, since it often holds the
                ' underlying cause.
                strMessage = strMessage & vbCrLf & objException.InnerException.Message
            End If
            MsgBox(strMessage, MsgBoxStyle.Critical, "Report")
        Finally
            ' Runs after success and after failure, so toolbar and zoom settings are applied
            ' either way.
            If Not objReportViewer Is Nothing Then
                objReportViewer.Initialize(blnToolBar, blnFitToWindow)
            End If
        End Try
    End Sub
#End Region

#Region "Private Methods"
    '----------------------------------------------------------------------------------------------
    '   Function :  LoadReportContext
    '       Prepare ActiveReports to build report object and context
    '----------------------------------------------------------------------------------------------
    Private Shared Function LoadReportContext(ByVal strReportName As String, _
                                              ByVal strContext As String) As ActiveReport3
        Dim objActiveReport As ActiveReport3
        Dim objXmlDocument As New Xml.XmlDocument
        Dim objStream As MemoryStream
        ' With no resolver, loading the definition does not fetch external DTDs or entities.
        objXmlDocument.XmlResolver = Nothing
        objXmlDocument.LoadXml(LoadReportContextSub(strReportName, strContext))
        objStream = New MemoryStream()
        ' The definition is saved to a memory stream because LoadLayout reads a stream.
        objXmlDocument.Save(objStream)
        objStream.Position = 0
        objActiveReport = New ActiveReport3
        ' The script reference must come before LoadLayout so the layout's script can use types
        ' from HeroControl.dll in the application folder.
        objActiveReport.AddScriptReference(Application.StartupPath & "\HeroControl.dll")
        objActiveReport.LoadLayout(objStream)
        objStream.Close()
        ' Stored scripts hold line breaks as the literal text "/r/n", which is turned into real
        ' CRLF pairs.
        objActiveReport.Script = Replace(objActiveReport.Script, "/r/n", vbCrLf)
        Return objActiveReport
    End Function
    '----------------------------------------------------------------------------------------------
    '   Function :  LoadReportContextSub
    '       Reads the report definition xml into a string using this as guide:
    '       <Report Code="Customer" Context="List">
    '----------------------------------------------------------------------------------------------
    Private Shared Function LoadReportContextSub(ByVal strReportName As String, _
                                                 ByVal strContext As String) As String
        Dim strKey As String = strReportName & strContext
        ' A cache hit returns without calling the service; on a miss the definition is fetched and
        ' cached.
        If Not mobjStringDictionary(strKey) Is Nothing Then
            Return mobjStringDictionary.Item(strKey)
        End If

        Dim strReportDefinition As String
        Dim objReportsDataSet As New HeroClass.ReportsDataSet
        Dim objReportRow As HeroClass.ReportsDataSet.Report
        ' Constraints are off so a request row holding only Code and Context can be added without
        ' its other required columns.
        objReportsDataSet.EnforceConstraints = False
        objReportRow = objReportsDataSet.Reports.NewReport
        objReportsDataSet.Reports.AddReport(objReportRow)
        objReportRow.Code = strReportName
        ' These two fields form the lookup, matching the report Code and Context attributes of the
        ' stored definition.
        objReportRow.Context = strContext

        Dim objDataProcess As New HeroClass.DataProcess
        ' Retrieve records from the database.
        Dim objHeroMessage As New HeroClass.HeroMessage
        objHeroMessage.Data = New Xml.XmlDataDocument(objReportsDataSet)
        objHeroMessage.InDataSet = 1000
        objHeroMessage.RetDataSet = HeroClass.DataSetType.Report
        objHeroMessage.Operation = HeroClass.Operation.AuditRead
        ' Proxy.Execute returns a new message whose Data holds the reply, so the variable is
        ' replaced.
        objHeroMessage = New HeroClass.Proxy().Execute(objHeroMessage)
        Dim objReportDataSet As New HeroClass.ReportDataSet
        objReportDataSet.EnforceConstraints = False
        ' Constraints are off again so partial reply rows load without errors.
        objReportDataSet.ReadXml(New Xml.XmlNodeReader(objHeroMessage.Data))
        objDataProcess.UnClean(objReportDataSet, False)
        ' The count is compared with 0, so any matching row counts and the first row's XmlText is
        ' used.
        If objReportDataSet.Reports.Count <> Nothing Then
            ' Only "&gt;" is turned back into ">". Other entities stay as stored.
            strReportDefinition = Replace(objReportDataSet.Reports(0).XmlText, "&gt;", ">")
            ' Only successful lookups are cached; after a failure the next call queries again.
            mobjStringDictionary.Add(strKey, strReportDefinition)
        Else
            ' An unknown report raises an error, which Initialize shows in its message box.
            Throw New HeroClass.HeroException(HeroClass.HeroException.ErrorEnum.General, "ERROR:  Report [" & strReportName & "] does not exist.", Nothing)
        End If
        Return strReportDefinition
    End Function
#End Region

End Class
