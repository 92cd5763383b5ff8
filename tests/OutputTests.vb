Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows.Forms
Imports HeroClass
Imports Microsoft.Win32

''' <summary>
''' Answers the modal windows a job opens (FindReport, the file, e-mail and fax dialogs, message boxes) from a
''' timer on the UI thread, as a user would: each open form is handed to the test's answer; message boxes are
''' read into Messages and closed.
''' </summary>
Public Class DialogAnswers
    Implements IDisposable

    ''' <summary>
    ''' The text of every message box seen since the timer started, in order; tests that expect no
    ''' error assert that it is empty.
    ''' </summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>
    ''' Each open modal form other than a message box is offered to it; it returns True once it has
    ''' answered one.
    ''' </summary>
    Private ReadOnly mobjAnswer As Func(Of Form, Boolean)
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread, and only while a message loop runs: during
    ''' DoEvents, a modal dialog or a message box.
    ''' </summary>
    Private WithEvents mobjTimer As New Timer With {.Interval = 300}

    Public Sub New(ByVal objAnswer As Func(Of Form, Boolean))
        mobjAnswer = objAnswer
        mobjTimer.Start()
    End Sub

    Public Shared Function Find(Of T As Control)(ByVal frmForm As Form, ByVal strName As String) As T
        ' Searches every nested level by name and takes the first match; First throws when nothing
        ' matches, which fails the test at once.
        Return CType(frmForm.Controls.Find(strName, True).First(), T)
    End Function

    Private Sub mobjTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mobjTimer.Tick
        ' A copy of the open forms is walked, since answering closes forms and OpenForms changes
        ' during the walk.
        For Each frmForm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If frmForm.GetType().Name = "MessageBoxForm" Then
                ' The text is read by reflection from the private msgbox_text field of the message
                ' box form.
                Messages.Add(CStr(frmForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(frmForm)))
                ' A Yes button is clicked when there is one, so confirmations go ahead; other
                ' boxes are simply closed.
                Dim btnYes As Button = frmForm.Controls.OfType(Of Button).FirstOrDefault(Function(c) c.Text.Replace("&", "") = "Yes")
                If btnYes Is Nothing Then frmForm.Close() Else btnYes.PerformClick()
            ElseIf frmForm.Modal AndAlso mobjAnswer(frmForm) Then
                Exit For
            End If
        Next
    End Sub

    ''' <summary>Mono's file dialog: the file name typed into its editable box, then Save.</summary>
    Public Shared Function SaveAs(ByVal frmForm As Form, ByVal strPathNFile As String) As Boolean
        ' Returns False while no Save button exists, so a later tick tries again.
        Dim lstControls As List(Of Control) = Descendants(frmForm)
        Dim btnSave As Button = lstControls.OfType(Of Button).FirstOrDefault(Function(c) c.Text.Replace("&", "") = "Save")
        If btnSave Is Nothing Then Return False
        ' The first combo box in DropDown style is the editable name box; the path replaces
        ' whatever it held.
        lstControls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = strPathNFile
        btnSave.PerformClick()
        Return True
    End Function

    ''' <summary>
    ''' Depth-first, with each parent listed before its children.
    ''' </summary>
    Public Shared Function Descendants(ByVal objParent As Control) As List(Of Control)
        Dim lstControls As New List(Of Control)
        For Each objControl As Control In objParent.Controls
            lstControls.Add(objControl)
            lstControls.AddRange(Descendants(objControl))
        Next
        Return lstControls
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposing the timer ends all answering, so dialogs opened after this stay open.
        mobjTimer.Dispose()
    End Sub
End Class

''' <summary>
''' File›Print, Print Preview, E-mail, Fax, Export and Printer Setup from the main window for a patient record and a
''' bill list, each made through its window: the menu's PrintSub runs the window's IRecord.Print, Utility.PrintExecute,
''' FindReport (the layout of the window's kind, db/reports.sql) and HeroControl.Report over the window's data.
''' </summary>
Public Class OutputTests
    Implements IClassFixture(Of ServerHost), IDisposable

    ''' <summary>
    ''' Points the client at the test server host; it is disposed last, in Dispose.
    ''' </summary>
    Private ReadOnly mobjClientSite As ClientSite
    ''' <summary>
    ''' Ten hex characters unique to this test instance, used in names, subjects and identifiers so
    ''' that each test finds its own output.
    ''' </summary>
    Private ReadOnly mstrRun As String = Guid.NewGuid.ToString("N").Substring(0, 10)
    Private ReadOnly mstrLastName As String = "Out" & mstrRun
    Private ReadOnly mfrmMain As PelreNex.HeroApplication
    ''' <summary>
    ''' The id of the licence row inserted for this test, which Dispose deletes again.
    ''' </summary>
    Private ReadOnly mintSeat As Integer
    Private ReadOnly mobjAnswers As DialogAnswers
    ''' <summary>
    ''' The current test's answer for modal dialogs other than FindReport; each test sets it before
    ''' running the command that opens them.
    ''' </summary>
    Private mobjAnswer As Func(Of Form, Boolean)

    Public Sub New(ByVal objHost As ServerHost)
        mobjClientSite = New ClientSite(objHost.Url)
        ' Mail goes to the loopback address, where the e-mail test's listener takes it.
        mobjClientSite.SetValue("Smtp", "127.0.0.1")
        mobjClientSite.SetValue("Return", "office@example.com")
        mintSeat = ClientStartTests.Seat("INSERT INTO licence (""user"", machine) VALUES (@user, @machine) RETURNING licenceid")
        ' The answering timer runs before the main window is shown, so a modal window opened while
        ' it shows can be answered.
        mobjAnswers = New DialogAnswers(AddressOf Answer)
        mfrmMain = ShowMain()
        SetWorkingProvider(mfrmMain, mstrRun)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The main window goes first, then the timer, then the licence row, and last the client
        ' site.
        mfrmMain.Dispose()
        mobjAnswers.Dispose()
        ClientStartTests.Seat("DELETE FROM licence WHERE licenceid = @licenceid", mintSeat)
        mobjClientSite.Dispose()
    End Sub

    Private Sub Menu(ByVal strName As String)
        ' The click runs the command, and DoEvents then handles the messages that it posted.
        Member(Of MenuItem)(mfrmMain, strName).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>FindReport gets the layout of the window's kind (named as its context); other dialogs go to the test's answer.</summary>
    Private Function Answer(ByVal frmForm As Form) As Boolean
        If TypeOf frmForm Is PelreNex.FindReport Then
            ' Looking up the layout named after the window's context picks the report for that
            ' kind of window; Find and then OK close FindReport with it.
            DialogAnswers.Find(Of TextBox)(frmForm, "txtName").Text = DialogAnswers.Find(Of TextBox)(frmForm, "txtContext").Text
            DialogAnswers.Find(Of Button)(frmForm, "cmdFind").PerformClick()
            DialogAnswers.Find(Of Button)(frmForm, "cmdOK").PerformClick()
            ' True stops this tick from offering other forms.
            Return True
        End If
        ' With no answer set, other dialogs are left open.
        Return mobjAnswer IsNot Nothing AndAlso mobjAnswer(frmForm)
    End Function

    ''' <summary>File›New›Patient typed and saved; the values its output must hold.</summary>
    Private Function PatientRecord() As Tuple(Of Form, String())
        Dim frmPatient As Form = TypeNewPatient(mfrmMain, mstrLastName)
        With CType(frmPatient, _Interface.IRecord)
            ' Nothing to save (Compare gives False) passes; otherwise Save must succeed.
            Assert.True(Not .Compare() OrElse .Save(), "the patient was not saved")
        End With
        Return Tuple.Create(frmPatient, New String() {mstrLastName, "Ann"})
    End Function

    ''' <summary>A bill typed into a new Bill window for a patient as FindPatient hands it on, then File›List›Bill of the open
    ''' bills; the values its output must hold.</summary>
    Private Function BillList() As Tuple(Of Form, String())
        ' Constraints are off so rows can be linked with SetParentRow before their keys and
        ' required values are set.
        Dim objPatient As New PatientsDataSet With {.EnforceConstraints = False}
        objPatient.Patients.AddPatient(objPatient.Patients.NewPatient)
        objPatient.Patients(0).BirthDate = #3/4/1970#
        Dim objPatientID As PatientsDataSet.PatientID = objPatient.PatientIDs.NewPatientID
        objPatientID.SetParentRow(objPatient.Patients(0)) : objPatient.PatientIDs.AddPatientID(objPatientID)
        ' The identifier carries the run id, so the patient differs on every run.
        objPatientID.Identifier = "B" & mstrRun
        Dim objType As PatientsDataSet.PatientIDType = objPatient.PatientIDTypes.NewPatientIDType
        objType.SetParentRow(objPatientID) : objPatient.PatientIDTypes.AddPatientIDType(objType)
        objType.Code = "LocalGuid"
        Dim objName As PatientsDataSet.Name = objPatient.Names.NewName
        objName.SetParentRow(objPatient.Patients(0)) : objPatient.Names.AddName(objName)
        objName.LastName = "Bill" & mstrRun : objName.FirstName = "Bo"
        ' The typed set is given to the window through IData.
        Dim frmBill As Form = PelreNex.HeroApplication.LoadForm(New PelreNex.Bill, Nothing)
        CType(frmBill, _Interface.IData).DataSet = objPatient
        Dim ctlInvoice As Object = Member(Of Object)(frmBill, "Invoice")
        Member(Of ComboBox)(ctlInvoice, "cboType").SelectedIndex = 0
        Dim ctlGrid As PelreNex.Grid = Member(Of PelreNex.Grid)(ctlInvoice, "ctlGrid")
        ctlGrid.RowCount += 1
        ' One grid row is filled by column index: today's date, "A001", "A", 1 and 30.
        ctlGrid(0, 0) = Today : ctlGrid(0, 1) = "A001" : ctlGrid(0, 3) = "A" : ctlGrid(0, 7) = 1 : ctlGrid(0, 10) = 30D
        ' The window is activated so that the application's Save acts on it; on failure the
        ' assertion lists any message boxes seen.
        frmBill.Activate()
        Assert.True(PelreNex.HeroApplication.Save(), "the bill was not saved: " & String.Join(" | ", mobjAnswers.Messages))
        ' The invoice number is read after saving, as one of the values the list's output must
        ' show.
        Dim strInvoiceNo As String = Member(Of Label)(ctlInvoice, "lblInvoiceNo").Text
        frmBill.Close()
        Menu("mnuFileListBill")
        ' The list window just opened is the last MDI child.
        Dim frmBills As Form = mfrmMain.MdiChildren(mfrmMain.MdiChildren.Length - 1)
        Member(Of ComboBox)(frmBills, "cboStatus").Text = "Open"
        Dim dtmEnd As Date = Now.AddSeconds(30)
        ' The grid may fill only later, so the loop pumps messages for up to 30 seconds until it
        ' has rows.
        Do Until Member(Of PelreNex.Grid)(frmBills, "ctlGrid").RowCount > 0 Or Now > dtmEnd
            Application.DoEvents()
        Loop
        Return Tuple.Create(frmBills, New String() {"Bill" & mstrRun, strInvoiceNo})
    End Function

    ''' <summary>The record's window made the active one, then the File menu command.</summary>
    Private Sub Output(ByVal frmRecord As Form, ByVal strMenu As String)
        ' File menu commands act on the active child, so the loop pumps messages for up to five
        ' seconds until this window is active.
        frmRecord.Activate()
        Dim dtmEnd As Date = Now.AddSeconds(5)
        Do Until mfrmMain.ActiveMdiChild Is frmRecord Or Now > dtmEnd
            Application.DoEvents()
        Loop
        Menu(strMenu)
    End Sub

    ''' <summary>The file once its writer is done with it (the job writes it on its own thread).</summary>
    Private Shared Function WaitForFile(ByVal strPathNFile As String) As String
        ' -1 never equals a real length, so it takes at least two polls before a file counts as
        ' finished.
        Dim lngLength As Long = -1
        Dim dtmEnd As Date = Now.AddSeconds(60)
        Do Until Now > dtmEnd
            Application.DoEvents()
            Threading.Thread.Sleep(500)
            If IO.File.Exists(strPathNFile) Then
                Dim lngNow As Long = New IO.FileInfo(strPathNFile).Length
                ' Finished when a non-empty file keeps the same length across two polls half a
                ' second apart: lengths 0, 4096, 4096 end at the third poll. After 60 seconds the
                ' path is returned anyway, and the caller's read or assertion then fails.
                If lngNow > 0 And lngNow = lngLength Then Exit Do
                lngLength = lngNow
            End If
        Loop
        Return strPathNFile
    End Function

    ''' <summary>File›Export of each kind to the file the save dialog is given; the file's text holds the record's values.</summary>
    Private Sub Export(ByVal strMenu As String, ByVal strExtension As String, Optional ByVal objRead As Func(Of String, String) = Nothing)
        For Each objRecord As Tuple(Of Form, String()) In {PatientRecord(), BillList()}
            ' One file for each record window in the temp folder, named from the run's last name,
            ' the window's Name and the extension.
            Dim strPathNFile As String = IO.Path.Combine(IO.Path.GetTempPath(), mstrLastName & objRecord.Item1.Name & strExtension)
            ' The answer captures this pass's path, so each record gives the save dialog its own
            ' file name.
            mobjAnswer = Function(frmForm) DialogAnswers.SaveAs(frmForm, strPathNFile)
            Output(objRecord.Item1, strMenu)
            ' The reader passed in, or plain ReadAllText when none is given, turns the finished
            ' file into text.
            Dim strText As String = If(objRead, AddressOf IO.File.ReadAllText)(WaitForFile(strPathNFile))
            ' The file is deleted before the checks, so a failing assertion leaves nothing behind.
            IO.File.Delete(strPathNFile)
            For Each strValue As String In objRecord.Item2
                Assert.Contains(strValue, strText)
            Next
        Next
        ' No message box may have opened during either export.
        Assert.Empty(mobjAnswers.Messages)
    End Sub

    <Fact>
    Public Sub ExportPdfHoldsTheRecords()
        ' the page text stands uncompressed in the file
        Export("mnuFileExportPdf", ".pdf", Function(strPathNFile) IO.File.ReadAllText(strPathNFile, Text.Encoding.GetEncoding(28591)))
    End Sub

    <Fact>
    Public Sub ExportRtfHoldsTheRecords()
        Export("mnuFileExportRtf", ".rtf")
    End Sub

    <Fact>
    Public Sub ExportTextHoldsTheRecords()
        Export("mnuFileExportText", ".txt")
    End Sub

    <Fact>
    Public Sub ExportXlsHoldsTheRecords()
        Export("mnuFileExportXls", ".xls", Function(strPathNFile)
                                               Using objStream As New IO.FileStream(strPathNFile, IO.FileMode.Open)
                                                   Dim objSheet As NPOI.SS.UserModel.ISheet = New NPOI.HSSF.UserModel.HSSFWorkbook(objStream).GetSheetAt(0)
                                                   ' Rows 0 to LastRowNum, skipping rows that do not
                                                   ' exist, with the text of every cell joined by
                                                   ' spaces.
                                                   Return String.Join(" ", Enumerable.Range(0, objSheet.LastRowNum + 1).Where(Function(i) objSheet.GetRow(i) IsNot Nothing) _
                                                       .SelectMany(Function(i) objSheet.GetRow(i).Cells).Select(Function(c) c.ToString()))
                                               End Using
                                           End Function)
    End Sub

    <Fact>
    Public Sub ExportXmlHoldsTheRecordsData()
        Export("mnuFileExportXml", ".xml")
        ' a file that can't be written: the job's error is shown, and the client goes on
        mobjAnswer = Function(frmForm) DialogAnswers.SaveAs(frmForm, "/proc/" & mstrLastName & ".xml")
        Output(PatientRecord().Item1, "mnuFileExportXml")
        ' The test waits for the job's error to appear as a message box.
        WaitFor(Function() mobjAnswers.Messages.Count > 0)
        Assert.Single(mobjAnswers.Messages)
    End Sub

    <Fact>
    Public Sub PreviewShowsTheRecordsPagesInAWindowOfTheMainWindow()
        Dim intPreviews As Integer
        For Each objRecord As Tuple(Of Form, String()) In {PatientRecord(), BillList()}
            Output(objRecord.Item1, "mnuFilePrintPreview")
            intPreviews += 1
            ' Each preview opens as a new MDI child of the main window, so the count grows by one
            ' per record and the last preview is the new one.
            Dim frmPreviews As PelreNex.PrintPreview() = mfrmMain.MdiChildren.OfType(Of PelreNex.PrintPreview).ToArray
            Assert.Equal(intPreviews, frmPreviews.Length)
            ' the pages the viewer shows, as text
            Dim strPathNFile As String = IO.Path.Combine(IO.Path.GetTempPath(), mstrLastName & ".preview")
            ' The report library's text exporter writes the viewer's document to a file, so the
            ' test can check what the pages show.
            Call New DataDynamics.ActiveReports.Export.Text.TextExport().Export( _
                DialogAnswers.Find(Of DataDynamics.ActiveReports.Viewer.Viewer)(frmPreviews.Last, "objViewer").Document, strPathNFile)
            Dim strText As String = IO.File.ReadAllText(strPathNFile)
            IO.File.Delete(strPathNFile)
            For Each strValue As String In objRecord.Item2
                Assert.Contains(strValue, strText)
            Next
        Next
        Assert.Empty(mobjAnswers.Messages)
    End Sub

    ''' <summary>A mail server for one message: the SMTP dialogue of a client that sends it, and the message's text.</summary>
    Private Shared Function ReceiveMail(ByVal objListener As Net.Sockets.TcpListener) As String
        Dim objText As New Text.StringBuilder
        ' Exactly one connection is served, and the function then returns.
        Using objClient As Net.Sockets.TcpClient = objListener.AcceptTcpClient()
            Dim objReader As New IO.StreamReader(objClient.GetStream())
            Dim objWriter As New IO.StreamWriter(objClient.GetStream()) With {.AutoFlush = True, .NewLine = vbCrLf}
            ' The greeting is 220, DATA gets 354, QUIT gets 221, and every other line gets 250,
            ' including the lone "." that ends the message.
            objWriter.WriteLine("220 localhost")
            Dim blnData As Boolean
            Do
                Dim strLine As String = objReader.ReadLine()
                ' A closed connection also ends the dialogue, without QUIT.
                If strLine Is Nothing Then Exit Do
                If blnData Then
                    ' While in DATA, every line up to a lone "." belongs to the message, headers
                    ' included.
                    If strLine = "." Then blnData = False : objWriter.WriteLine("250 OK") Else objText.AppendLine(strLine)
                ElseIf strLine.ToUpper.StartsWith("DATA") Then
                    blnData = True : objWriter.WriteLine("354 End with .")
                ElseIf strLine.ToUpper.StartsWith("QUIT") Then
                    objWriter.WriteLine("221 Bye") : Exit Do
                Else
                    objWriter.WriteLine("250 OK")
                End If
            Loop
        End Using
        ' Headers and body, one line each, as received.
        Return objText.ToString
    End Function

    ''' <summary>The text of the mail's uuencoded attachment (the lines between begin and end).</summary>
    Private Shared Function UUDecode(ByVal strMail As String) As String
        Dim lstBytes As New List(Of Byte)
        ' Splitting on both CRLF and LF handles either line ending.
        Dim strLines() As String = strMail.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None)
        ' FindIndex gives -1 when there is no begin line, which makes intLine 0, so the loop never
        ' runs and the result is empty.
        Dim intLine As Integer = Array.FindIndex(strLines, Function(strLine) strLine.StartsWith("begin ")) + 1
        Do While intLine > 0 AndAlso intLine < strLines.Length AndAlso strLines(intLine) <> "end"
            Dim strLine As String = strLines(intLine)
            If strLine.Length > 0 Then
                ' The first character holds the byte count: "M" is 77, and 77 minus 32 gives 45
                ' bytes.
                Dim intCount As Integer = (AscW(strLine(0)) - 32) And 63
                ' Each group of four characters after the count carries 6 bits apiece, 24 bits for
                ' three bytes.
                For intChar As Integer = 1 To strLine.Length - 4 Step 4
                    Dim intBits As Integer = 0
                    For intI As Integer = 0 To 3
                        intBits = (intBits << 6) Or ((AscW(strLine(intChar + intI)) - 32) And 63)
                    Next
                    For intI As Integer = 2 To 0 Step -1
                        ' Bytes are taken high first and stop when the count runs out, which drops
                        ' the padding of the last group.
                        If intCount > 0 Then lstBytes.Add(CByte((intBits >> (8 * intI)) And 255)) : intCount -= 1
                    Next
                Next
            End If
            intLine += 1
        Loop
        Return Text.Encoding.ASCII.GetString(lstBytes.ToArray)
    End Function

    <Fact>
    Public Sub EmailSendsTheRecordAsAnAttachmentToTheMailServer()
        ' Port 25 on loopback, matching the Smtp setting made in the constructor; the one listener
        ' serves both records.
        Dim objListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 25)
        objListener.Start()
        Try
            For Each objRecord As Tuple(Of Form, String()) In {PatientRecord(), BillList()}
                ' A new receiver for each record, started before the command so that the client's
                ' connection is accepted.
                Dim objMail As Threading.Tasks.Task(Of String) = Threading.Tasks.Task.Run(Function() ReceiveMail(objListener))
                mobjAnswer = Function(frmForm)
                                 If Not TypeOf frmForm Is PelreNex.Email Then Return False
                                 DialogAnswers.Find(Of TextBox)(frmForm, "txtTo").Text = "doctor@example.com"
                                 ' The attachment name, built from the last name and the window's
                                 ' Name, must come back as the .rtf file name in the mail.
                                 DialogAnswers.Find(Of TextBox)(frmForm, "txtAttach").Text = mstrLastName & objRecord.Item1.Name
                                 DialogAnswers.Find(Of TextBox)(frmForm, "txtSubject").Text = "Report " & mstrRun
                                 DialogAnswers.Find(Of RadioButton)(frmForm, "radRtf").Checked = True
                                 DialogAnswers.Find(Of Button)(frmForm, "cmdOK").PerformClick()
                                 Return True
                             End Function
                Output(objRecord.Item1, "mnuFileEMail")
                Dim dtmEnd As Date = Now.AddSeconds(60)
                ' Pumps messages for up to 60 seconds so the dialog timer can answer the Email
                ' form and the mail can go out.
                Do Until objMail.IsCompleted Or Now > dtmEnd
                    Application.DoEvents()
                Loop
                ' Once the task has completed, Result is read without blocking.
                Assert.True(objMail.IsCompleted, "no mail came")
                Assert.Contains("Report " & mstrRun, objMail.Result)
                Assert.Contains("doctor@example.com", objMail.Result)
                Assert.Contains("filename=""" & mstrLastName & objRecord.Item1.Name & ".rtf""", objMail.Result)
                ' The attachment arrives uuencoded, so the record's values are searched in the
                ' decoded text.
                Dim strText As String = UUDecode(objMail.Result)
                For Each strValue As String In objRecord.Item2
                    Assert.Contains(strValue, strText)
                Next
            Next
        Finally
            ' The port is freed even when an assertion fails.
            objListener.Stop()
        End Try
        Assert.Empty(mobjAnswers.Messages)
    End Sub

    ''' <summary>The fax stand-in's outbox entry (Fax.txt and the document) whose subject is strSubject.</summary>
    Private Shared Function Outbox(ByVal strSubject As String) As String
        ' Each entry is a folder below FaxOutbox in the local application data folder, holding a
        ' Fax.txt of tab-separated fields.
        Dim strOutbox As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "FaxOutbox")
        Dim dtmEnd As Date = Now.AddSeconds(60)
        Do Until Now > dtmEnd
            Application.DoEvents()
            Threading.Thread.Sleep(500)
            If IO.Directory.Exists(strOutbox) Then
                For Each strFile As String In IO.Directory.GetFiles(strOutbox, "Fax.txt", IO.SearchOption.AllDirectories)
                    ' Matched on the Subject line, so only this record's entry counts.
                    If IO.File.ReadAllText(strFile).Contains("Subject" & vbTab & strSubject) Then Return IO.Path.GetDirectoryName(strFile)
                Next
            End If
        Loop
        ' When none is found within 60 seconds, the outbox root is returned instead.
        Return strOutbox
    End Function

    <Fact>
    Public Sub FaxPutsTheRecordInTheOutboxForItsRecipient()
        For Each objRecord As Tuple(Of Form, String()) In {PatientRecord(), BillList()}
            ' The run id plus the window's Name, unique for each record.
            Dim strSubject As String = mstrRun & objRecord.Item1.Name
            mobjAnswer = Function(frmForm)
                             If Not TypeOf frmForm Is PelreNex.Fax Then Return False
                             ' The To text is a number, a comma, then a name; the entry records
                             ' them as separate tab-separated fields.
                             DialogAnswers.Find(Of TextBox)(frmForm, "txtTo").Text = "4165550100,Front desk"
                             DialogAnswers.Find(Of TextBox)(frmForm, "txtSubject").Text = strSubject
                             DialogAnswers.Find(Of RadioButton)(frmForm, "radRtf").Checked = True
                             DialogAnswers.Find(Of Button)(frmForm, "cmdOK").PerformClick()
                             Return True
                         End Function
            Output(objRecord.Item1, "mnuFileFax")
            Dim strFax As String = Outbox(strSubject)
            Assert.Contains("Recipient" & vbTab & "4165550100" & vbTab & "Front desk", IO.File.ReadAllText(IO.Path.Combine(strFax, "Fax.txt")))
            ' The entry must hold exactly one RTF document, and it must contain the record's
            ' values.
            Dim strText As String = IO.File.ReadAllText(Assert.Single(IO.Directory.GetFiles(strFax, "*.rtf")))
            For Each strValue As String In objRecord.Item2
                Assert.Contains(strValue, strText)
            Next
        Next
        Assert.Empty(mobjAnswers.Messages)
    End Sub

    <Fact>
    Public Sub FaxWithoutANumberAsksForOne()
        Dim frmRecord As Form = PatientRecord().Item1
        Dim intTries As Integer
        mobjAnswer = Function(frmForm)
                         If Not TypeOf frmForm Is PelreNex.Fax Then Return False
                         intTries += 1
                         ' OK on the first showing, with no number given, brings up the prompt;
                         ' the dialog then shows again and is cancelled, so it is answered twice.
                         DialogAnswers.Find(Of Button)(frmForm, If(intTries = 1, "cmdOK", "cmdCancel")).PerformClick()
                         Return True
                     End Function
        Output(frmRecord, "mnuFileFax")
        Assert.Equal(2, intTries)
        Assert.Equal("Please specify a To fax #.", Assert.Single(mobjAnswers.Messages))
    End Sub

    <Fact>
    Public Sub ABillListWithoutAProviderAsksForOne()
        ' Setting the main window's private provider set to Nothing by reflection leaves no
        ' provider chosen.
        GetType(PelreNex.HeroApplication).GetField("mobjProviderDataSet", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(mfrmMain, Nothing)
        Menu("mnuFileListBill")
        ' The bill list just opened is the last MDI child.
        Output(mfrmMain.MdiChildren.Last, "mnuFilePrint")
        Assert.Equal("Please select a Provider before running a report.", Assert.Single(mobjAnswers.Messages))
    End Sub

    ''' <summary>The machine's printer whose device is a file (lpstat -v), and that file.</summary>
    Private Shared Function FilePrinter() As String()
        Dim objInfo As New Diagnostics.ProcessStartInfo("lpstat", "-v") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using objProcess As Diagnostics.Process = Diagnostics.Process.Start(objInfo)
            For Each strLine As String In objProcess.StandardOutput.ReadToEnd.Split(ControlChars.Lf)
                Dim objMatch As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(strLine, "^device for (.+): (file:)?//(/.+)$")
                If objMatch.Success Then Return New String() {objMatch.Groups(1).Value, objMatch.Groups(3).Value}
            Next
        End Using
        ' Without such a printer the test fails with this reason instead of waiting for a file.
        Throw New Xunit.Sdk.XunitException("no printer prints to a file on this machine (lpstat -v)")
    End Function

    ''' <summary>The text of a PostScript file (ps2ascii).</summary>
    Private Shared Function PostScriptText(ByVal strPathNFile As String) As String
        ' The path is quoted so that a name with spaces reaches ps2ascii as one argument.
        Dim objInfo As New Diagnostics.ProcessStartInfo("ps2ascii", """" & strPathNFile & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using objProcess As Diagnostics.Process = Diagnostics.Process.Start(objInfo)
            ' with the letters of the ligatures that ps2ascii gives for "ff", "fi" ... (a name such as "Out3ff2a")
            Return objProcess.StandardOutput.ReadToEnd.Replace(ChrW(&HFB00), "ff").Replace(ChrW(&HFB01), "fi").Replace(ChrW(&HFB02), "fl") _
                .Replace(ChrW(&HFB03), "ffi").Replace(ChrW(&HFB04), "ffl")
        End Using
    End Function

    <Fact>
    Public Sub PrintBeforeAPrinterIsChosenGoesToTheDefaultPrinter()
        Dim strPrinter() As String = FilePrinter()
        Dim objKey As RegistryKey = PelreNex.HeroApplication.RegistryKey(mfrmMain)
        ' The stored printer and copies, to be restored in Finally; a missing value reads as
        ' Nothing.
        Dim objOld() As Object = {objKey.GetValue("PrinterName"), objKey.GetValue("PrintCopies")}
        ' With neither value stored, the client falls back to the default printer.
        objKey.DeleteValue("PrinterName", False) : objKey.DeleteValue("PrintCopies", False)
        Try
            Dim objRecord As Tuple(Of Form, String()) = PatientRecord()
            ' The old file is removed so that WaitForFile sees only this job's output.
            IO.File.Delete(strPrinter(1))
            Output(objRecord.Item1, "mnuFilePrint")
            ' The PostScript from the file printer must show the patient's last name.
            Assert.Contains(mstrLastName, PostScriptText(WaitForFile(strPrinter(1))))
        Finally
            ' opened anew: the key that the client closed after printing ends this one under Mono
            objKey = PelreNex.HeroApplication.RegistryKey(mfrmMain)
            If objOld(0) IsNot Nothing Then objKey.SetValue("PrinterName", objOld(0))
            If objOld(1) IsNot Nothing Then objKey.SetValue("PrintCopies", objOld(1))
        End Try
        Assert.Empty(mobjAnswers.Messages)
    End Sub

    <Fact>
    Public Sub PrintSendsTheRecordsToThePrinterAndCopiesChosenInPrinterSetup()
        Dim strPrinter() As String = FilePrinter()
        Dim objKey As RegistryKey = PelreNex.HeroApplication.RegistryKey(mfrmMain)
        Dim objOld() As Object = {objKey.GetValue("PrinterName"), objKey.GetValue("PrintCopies")}
        Try
            mobjAnswer = Function(frmForm)
                             ' Mono's print dialog: the printer, the number of copies, OK
                             Dim lstControls As List(Of Control) = DialogAnswers.Descendants(frmForm)
                             ' A NumericUpDown for the copies marks the print dialog; any other
                             ' modal form is declined.
                             Dim objCopies As NumericUpDown = lstControls.OfType(Of NumericUpDown).FirstOrDefault
                             If objCopies Is Nothing Then Return False
                             ' The first combo box lists the printers, and the file printer is
                             ' chosen by name.
                             lstControls.OfType(Of ComboBox).First.SelectedItem = strPrinter(0)
                             objCopies.Value = 2
                             lstControls.OfType(Of Button).First(Function(c) c.Text = "OK").PerformClick()
                             Return True
                         End Function
            Menu("mnuFilePrinterSetup")
            ' Printer Setup stores both choices under the client's registry key.
            Assert.Equal(strPrinter(0), CStr(objKey.GetValue("PrinterName")))
            Assert.Equal(2, CInt(objKey.GetValue("PrintCopies")))
            For Each objRecord As Tuple(Of Form, String()) In {PatientRecord(), BillList()}
                IO.File.Delete(strPrinter(1))
                Output(objRecord.Item1, "mnuFilePrint")
                ' Each record prints anew into the emptied file.
                Dim strText As String = PostScriptText(WaitForFile(strPrinter(1)))
                For Each strValue As String In objRecord.Item2
                    Assert.Contains(strValue, strText)
                Next
                ' the two copies
                Assert.Equal(2, Text.RegularExpressions.Regex.Matches(strText, objRecord.Item2(0)).Count)
            Next
        Finally
            objKey = PelreNex.HeroApplication.RegistryKey(mfrmMain)
            ' A value that was absent before is deleted again, leaving the key as it was found.
            If objOld(0) Is Nothing Then objKey.DeleteValue("PrinterName", False) Else objKey.SetValue("PrinterName", objOld(0))
            If objOld(1) Is Nothing Then objKey.DeleteValue("PrintCopies", False) Else objKey.SetValue("PrintCopies", objOld(1))
        End Try
        Assert.Empty(mobjAnswers.Messages)
    End Sub

End Class
