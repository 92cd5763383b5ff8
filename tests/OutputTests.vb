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

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly mobjAnswer As Func(Of Form, Boolean)
    Private WithEvents mobjTimer As New Timer With {.Interval = 300}

    Public Sub New(ByVal objAnswer As Func(Of Form, Boolean))
        mobjAnswer = objAnswer
        mobjTimer.Start()
    End Sub

    Public Shared Function Find(Of T As Control)(ByVal frmForm As Form, ByVal strName As String) As T
        Return CType(frmForm.Controls.Find(strName, True).First(), T)
    End Function

    Private Sub mobjTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mobjTimer.Tick
        For Each frmForm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If frmForm.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(frmForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(frmForm)))
                Dim btnYes As Button = frmForm.Controls.OfType(Of Button).FirstOrDefault(Function(c) c.Text.Replace("&", "") = "Yes")
                If btnYes Is Nothing Then frmForm.Close() Else btnYes.PerformClick()
            ElseIf frmForm.Modal AndAlso mobjAnswer(frmForm) Then
                Exit For
            End If
        Next
    End Sub

    ''' <summary>Mono's file dialog: the file name typed into its editable box, then Save.</summary>
    Public Shared Function SaveAs(ByVal frmForm As Form, ByVal strPathNFile As String) As Boolean
        Dim lstControls As List(Of Control) = Descendants(frmForm)
        Dim btnSave As Button = lstControls.OfType(Of Button).FirstOrDefault(Function(c) c.Text.Replace("&", "") = "Save")
        If btnSave Is Nothing Then Return False
        lstControls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = strPathNFile
        btnSave.PerformClick()
        Return True
    End Function

    Private Shared Function Descendants(ByVal objParent As Control) As List(Of Control)
        Dim lstControls As New List(Of Control)
        For Each objControl As Control In objParent.Controls
            lstControls.Add(objControl)
            lstControls.AddRange(Descendants(objControl))
        Next
        Return lstControls
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjTimer.Dispose()
    End Sub
End Class

''' <summary>
''' File›Export, Fax and E-mail for the active list as the menu calls them (IRecord.Print, Utility.PrintExecute):
''' FindReport picks a layout from the Reports table, HeroControl.Report runs it over the list's rows.
''' </summary>
Public Class OutputTests
    Implements IClassFixture(Of ServerHost), IDisposable

    Private ReadOnly mobjHost As ServerHost
    Private ReadOnly mobjSite As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Soldevo\HEROCMS\")
    Private ReadOnly mobjUser As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\" & Proxy.User)
    Private ReadOnly mstrCode As String = "Out" & Guid.NewGuid.ToString("N").Substring(0, 12)
    Private ReadOnly mstrLastName As String = "Out" & Guid.NewGuid.ToString("N").Substring(0, 12)

    Public Sub New(ByVal objHost As ServerHost)
        mobjHost = objHost
        Dim objUri As New Uri(objHost.Url)
        mobjSite.SetValue("SiteUrl", objUri.Authority)
        mobjUser.SetValue("SiteWebService", objUri.AbsolutePath.TrimStart("/"c))
        mobjSite.SetValue("Smtp", "127.0.0.1")
        mobjSite.SetValue("Return", "office@example.com")
        mobjSite.Flush()
        mobjUser.Flush()
        ' a layout for the patient list, made as the Designer saves it
        Dim objReports As New ReportDataSet
        objReports.EnforceConstraints = False
        Dim objReport As ReportDataSet.Report = objReports.Reports.NewReport
        objReports.Reports.AddReport(objReport)
        objReport.Code = mstrCode
        objReport.Context = "Patients"
        objReport.DataSetType = 1001
        objReport.Query = False
        objReport.DateRange = False
        objReport.AllData = False
        objReport.Override = ""
        objReport.Description = "Patient list"
        objReport.XmlText = "<Report><DataSource RecordsetPattern=""/Root/PatientsDataSet/Patient"" /><Sections>" & _
            "<Section Type=""Detail"" Name=""Detail""><Control Type=""TextBox"" Name=""txtLastName"" DataField=""Name/LastName"" />" & _
            "<Control Type=""TextBox"" Name=""txtFirstName"" DataField=""Name/FirstName"" /></Section></Sections></Report>"
        Execute(12, objReports)
        ' two patients on the Error list, the list's first status
        For Each strFirstName As String In New String() {"Ann", "Bob"}
            Dim objCds As New CdsDataSet
            objCds.EnforceConstraints = False
            Dim objPatient As CdsDataSet.Patient = objCds.Patients.NewPatient
            objCds.Patients.AddPatient(objPatient)
            objPatient.Sex = "F"
            objPatient.BirthDate = #3/4/1970#
            Dim objName As CdsDataSet.Name = objCds.Names.NewName
            objName.SetParentRow(objPatient)
            objCds.Names.AddName(objName)
            objName.LastName = mstrLastName
            objName.FirstName = strFirstName
            Dim objID As CdsDataSet.PatientID = objCds.PatientIDs.NewPatientID
            objID.SetParentRow(objPatient)
            objCds.PatientIDs.AddPatientID(objID)
            objID.Identifier = "9" & strFirstName
            Dim objStatus As CdsDataSet.PatientStatus = objCds.PatientStatuses.NewPatientStatus
            objStatus.SetParentRow(objID)
            objCds.PatientStatuses.AddPatientStatus(objStatus)
            objStatus.Code = "Error"
            Try
                Execute(14, objCds)
            Catch objException As Exception
                Throw New Exception("patient " & strFirstName, objException)
            End Try
        Next
    End Sub

    Private Sub Execute(ByVal intInDataSet As Integer, ByVal objDataSet As DataSet)
        Dim objMessage As New HeroMessage
        objMessage.InDataSet = intInDataSet
        objMessage.Operation = Operation.Add
        objMessage.Data = New Xml.XmlDataDocument(New DataProcess().Compact(objDataSet))
        Dim objProxy As New Proxy
        objProxy.Url = mobjHost.Url
        objProxy.Execute(objMessage)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjSite.DeleteValue("Smtp", False)
        mobjSite.DeleteValue("Return", False)
    End Sub

    ''' <summary>The patient list, loaded, its Print run for a print type, the dialogs answered by objAnswer.</summary>
    Private Function Print(ByVal intPrintType As Integer, ByVal objAnswer As Func(Of Form, Boolean), _
            Optional ByVal objCheck As Action(Of Form) = Nothing) As List(Of String)
        Using frmMain As New PelreNex.HeroApplication, frmList As New PelreNex.Patients
            frmList.Show()
            Dim dtmEnd As Date = Now.AddSeconds(30)
            Do Until frmList.Text.Contains("(") Or Now > dtmEnd
                Application.DoEvents()
            Loop
            Using objAnswers As New DialogAnswers(Function(frmForm)
                                                       If TypeOf frmForm Is PelreNex.FindReport Then
                                                           DialogAnswers.Find(Of TextBox)(frmForm, "txtName").Text = mstrCode
                                                           DialogAnswers.Find(Of Button)(frmForm, "cmdFind").PerformClick()
                                                           DialogAnswers.Find(Of Button)(frmForm, "cmdOK").PerformClick()
                                                           Return True
                                                       End If
                                                       Return objAnswer(frmForm)
                                                   End Function)
                CType(frmList, _Interface.IRecord).Print(intPrintType)
                If objCheck IsNot Nothing Then objCheck(frmMain)
                Return objAnswers.Messages
            End Using
        End Using
    End Function

    Private Shared Function WaitForFile(ByVal strPathNFile As String) As String
        Dim dtmEnd As Date = Now.AddSeconds(60)
        Do Until Now > dtmEnd
            Try
                If IO.File.Exists(strPathNFile) AndAlso New IO.FileInfo(strPathNFile).Length > 0 Then Return IO.File.ReadAllText(strPathNFile)
            Catch objException As IO.IOException
            End Try
            Threading.Thread.Sleep(500)
        Loop
        Return ""
    End Function

    <Fact>
    Public Sub ExportTextOfTheListHoldsItsPatients()
        Dim strPathNFile As String = IO.Path.Combine(IO.Path.GetTempPath(), mstrCode & ".txt")
        Print(PrintType.Text, Function(frmForm) DialogAnswers.SaveAs(frmForm, strPathNFile))

        Dim strText As String = WaitForFile(strPathNFile)
        Threading.Thread.Sleep(1000)
        strText = IO.File.ReadAllText(strPathNFile)
        Assert.Contains(mstrLastName, strText)
        Assert.Contains("Ann", strText)
        Assert.Contains("Bob", strText)
        IO.File.Delete(strPathNFile)
    End Sub

    <Fact>
    Public Sub FaxWithoutANumberAsksForOneThenGoesToTheOutboxWithTheList()
        Dim intTries As Integer
        Dim lstMessages As List(Of String) = Print(PrintType.PdfFax, _
            Function(frmForm)
                If Not TypeOf frmForm Is PelreNex.Fax Then Return False
                intTries += 1
                If intTries > 1 Then DialogAnswers.Find(Of TextBox)(frmForm, "txtTo").Text = "4165550100,Front desk"
                DialogAnswers.Find(Of TextBox)(frmForm, "txtSubject").Text = mstrCode
                DialogAnswers.Find(Of RadioButton)(frmForm, "radRtf").Checked = True
                DialogAnswers.Find(Of Button)(frmForm, "cmdOK").PerformClick()
                Return True
            End Function)

        Assert.Equal("Please specify a To fax #.", Assert.Single(lstMessages))
        Dim strOutbox As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "FaxOutbox")
        Dim strFax As String = ""
        Dim dtmEnd As Date = Now.AddSeconds(60)
        Do Until Len(strFax) Or Now > dtmEnd
            Threading.Thread.Sleep(500)
            If IO.Directory.Exists(strOutbox) Then
                For Each strFile As String In IO.Directory.GetFiles(strOutbox, "Fax.txt", IO.SearchOption.AllDirectories)
                    If IO.File.ReadAllText(strFile).Contains(mstrCode) Then strFax = strFile
                Next
            End If
        Loop
        Assert.Contains("Recipient" & vbTab & "4165550100" & vbTab & "Front desk", IO.File.ReadAllText(strFax))
        Dim strDocument As String = Assert.Single(IO.Directory.GetFiles(IO.Path.GetDirectoryName(strFax), "*.rtf"))
        Assert.Contains(mstrLastName, IO.File.ReadAllText(strDocument))
    End Sub

    ''' <summary>A mail server for one message: the SMTP dialogue of a client that sends it, and the message's text.</summary>
    Private Shared Function ReceiveMail(ByVal objListener As Net.Sockets.TcpListener) As String
        Dim objText As New Text.StringBuilder
        Using objClient As Net.Sockets.TcpClient = objListener.AcceptTcpClient()
            Dim objReader As New IO.StreamReader(objClient.GetStream())
            Dim objWriter As New IO.StreamWriter(objClient.GetStream()) With {.AutoFlush = True, .NewLine = vbCrLf}
            objWriter.WriteLine("220 localhost")
            Dim blnData As Boolean
            Do
                Dim strLine As String = objReader.ReadLine()
                If strLine Is Nothing Then Exit Do
                If blnData Then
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
        Return objText.ToString
    End Function

    <Fact>
    Public Sub EmailSendsTheListAsAnAttachmentToTheMailServer()
        Dim objListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 25)
        objListener.Start()
        Try
            Dim objMail As Threading.Tasks.Task(Of String) = Threading.Tasks.Task.Run(Function() ReceiveMail(objListener))
            Print(PrintType.PdfAttachment, _
                Function(frmForm)
                    If Not TypeOf frmForm Is PelreNex.Email Then Return False
                    DialogAnswers.Find(Of TextBox)(frmForm, "txtTo").Text = "doctor@example.com"
                    DialogAnswers.Find(Of TextBox)(frmForm, "txtAttach").Text = mstrCode
                    DialogAnswers.Find(Of TextBox)(frmForm, "txtSubject").Text = "Patients " & mstrCode
                    DialogAnswers.Find(Of RadioButton)(frmForm, "radRtf").Checked = True
                    DialogAnswers.Find(Of Button)(frmForm, "cmdOK").PerformClick()
                    Return True
                End Function)

            Assert.True(objMail.Wait(60000), "no mail came")
            Assert.Contains("Patients " & mstrCode, objMail.Result)
            Assert.Contains("doctor@example.com", objMail.Result)
            Assert.Contains(mstrCode & ".rtf", objMail.Result)
        Finally
            objListener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub PreviewOpensTheListsPagesInAWindowOfTheMainWindow()
        Print(PrintType.Preview, Function(frmForm) False, _
            Sub(frmMain)
                Dim frmPreview As Form = Assert.Single(frmMain.MdiChildren)
                Assert.IsType(Of PelreNex.PrintPreview)(frmPreview)
                Assert.NotEmpty(DialogAnswers.Find(Of DataDynamics.ActiveReports.Viewer.Viewer)(frmPreview, "objViewer").Document.Pages)
            End Sub)
    End Sub

End Class
