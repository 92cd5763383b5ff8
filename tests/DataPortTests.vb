Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports HeroClass

''' <summary>
''' The licensed jobs of File›Data Port (IsCms, the OntarioMD form also IsFhn), File›Audit›Past EMR (IsCms) and
''' File›New›Setup›Report (IsReport) from the main window of an administrator, each begun behind the licence gate.
''' </summary>
Public Class DataPortTests
    Implements IClassFixture(Of AdminHost), IDisposable

    ''' <summary>
    ''' Holds the client site made from the fixture's URL; it is disposed last, in Dispose.
    ''' </summary>
    Private ReadOnly mobjClientSite As ClientSite
    ''' <summary>
    ''' The first 10 hex characters of a new GUID, so that each test object gets its own run tag for
    ''' the provider, the patients and the export folder.
    ''' </summary>
    Private ReadOnly mstrRun As String = Guid.NewGuid.ToString("N").Substring(0, 10)
    ''' <summary>
    ''' The last name is unique to the run, so the query, the find window and the SQL counts below
    ''' only match patients made by this test.
    ''' </summary>
    Private ReadOnly mstrLastName As String = "Port" & mstrRun
    ''' <summary>
    ''' The licenceid that the INSERT returns; Dispose deletes that licence row by this id.
    ''' </summary>
    Private ReadOnly mintSeat As Integer
    Private ReadOnly mobjAnswers As DialogAnswers
    ''' <summary>
    ''' The handler for the current step, replaced before each menu click that opens a dialog; while
    ''' it is Nothing, no form is answered.
    ''' </summary>
    Private mobjAnswer As Func(Of Form, Boolean)
    Private mfrmMain As PelreNex.HeroApplication

    Public Sub New(ByVal objHost As AdminHost)
        mobjClientSite = New ClientSite(objHost.Url)
        ' A credential for Proxy.User, set for the whole test; Dispose sets it back to Nothing.
        Proxy.NetworkCredential = New Net.NetworkCredential(Proxy.User, "")
        mintSeat = ClientStartTests.Seat("INSERT INTO licence (""user"", machine) VALUES (@user, @machine) RETURNING licenceid")
        ' The lambda reads mobjAnswer at each call, so a later assignment in a test takes effect
        ' without a new DialogAnswers.
        mobjAnswers = New DialogAnswers(Function(frmForm) mobjAnswer IsNot Nothing AndAlso mobjAnswer(frmForm))
    End Sub

    ''' <summary>
    ''' Undoes the constructor: the main window, the dialog answers, the credential, the licence
    ''' row, then the client site.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If mfrmMain IsNot Nothing Then mfrmMain.Dispose()
        mobjAnswers.Dispose()
        Proxy.NetworkCredential = Nothing
        ClientStartTests.Seat("DELETE FROM licence WHERE licenceid = @licenceid", mintSeat)
        mobjClientSite.Dispose()
    End Sub

    Private Shared Sub Save(ByVal frmRecord As Form)
        With CType(frmRecord, _Interface.IRecord)
            ' AndAlso means Save is called only when Compare returns True; a False from either
            ' fails with the message.
            Assert.True(.Compare() AndAlso .Save(), "the record was not saved")
        End With
    End Sub

    ''' <summary>Mono's folder dialog given the folder, then OK.</summary>
    Private Shared Function Folder(ByVal frmForm As Form, ByVal strFolder As String) As Boolean
        ' Finds Mono's tree view among the form's descendants; if none is found, the form is not a
        ' folder dialog and False lets the caller try other handling.
        Dim objTree As Control = DialogAnswers.Descendants(frmForm).FirstOrDefault(Function(c) c.GetType.Name = "FolderBrowserTreeView")
        If objTree Is Nothing Then Return False
        ' Reads the tree view's private parentDialog field to reach the FolderBrowserDialog that
        ' owns this form.
        Dim objDialog As Object = objTree.GetType.GetField("parentDialog", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(objTree)
        ' Sets the dialog's private selectedPath, so its SelectedPath returns strFolder when the
        ' modal form closes.
        GetType(FolderBrowserDialog).GetField("selectedPath", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(objDialog, strFolder)
        ' Setting DialogResult to OK closes the modal form as an OK click would.
        frmForm.DialogResult = DialogResult.OK
        Return True
    End Function

    ''' <summary>File›Audit›Past EMR's dialog given the time dtmThen, then OK.</summary>
    Private Shared Function PastEmrAt(ByVal dtmThen As Date) As Func(Of Form, Boolean)
        Return Function(frmForm)
                   ' Returns False for any other form, so the same closure can stay in place while
                   ' other dialogs come up.
                   If Not TypeOf frmForm Is PelreNex.PastEmr Then Return False
                   Member(Of DateTimePicker)(frmForm, "dtpDateTime").Value = dtmThen
                   Member(Of Button)(frmForm, "cmdOK").PerformClick()
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub ExportedPatientImportsAgainFromTheOntarioMdForm()
        mfrmMain = ShowMainLicensed("mblnIsCms", "mnuFileDataPort", "mnuFileAuditPastEmr")
        ' the FMS's answer for a site with the FHN licence too, which offers the OntarioMD form
        GetType(PelreNex.HeroApplication).GetField("mblnIsFhn", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(mfrmMain, True)
        ' The provider is named by the run tag, which keeps this run's data apart from others on
        ' the shared server.
        SetWorkingProvider(mfrmMain, mstrRun)
        Dim frmPatient As Form = TypeNewPatient(mfrmMain, mstrLastName)
        Dim ctlDemographic As Object = Member(Of Object)(frmPatient, "Demographic")
        Member(Of TextBox)(ctlDemographic, "txtAddress1").Text = "1 Main St"
        Member(Of TextBox)(ctlDemographic, "txtCity").Text = "Toronto"
        Member(Of TextBox)(ctlDemographic, "txtArea1").Text = "416"
        Member(Of TextBox)(ctlDemographic, "txtPrefix1").Text = "555"
        Member(Of TextBox)(ctlDemographic, "txtSuffix1").Text = "0199"
        Dim ctlRisk As PelreNex.Grid = PatientsTests.Tab(frmPatient, "Risk")
        ctlRisk.Col = 0 : ctlRisk.Row = 0
        ' VB date literals are month/day/year, so this is 2 January 2000; column 0 takes the code,
        ' 1 the description exported as the RiskFactor text, and 6 the notes that the SQL checks.
        ctlRisk.Item(0, 0) = "SMOKER" : ctlRisk.Item(0, 1) = "Smoker" : ctlRisk.Item(0, 3) = #1/2/2000# : ctlRisk.Item(0, 6) = "A pack a day"
        Dim ctlAlert As PelreNex.Grid = PatientsTests.Tab(frmPatient, "Alert")
        ctlAlert.Col = 0 : ctlAlert.Row = 0
        ' #3/4/2001# is 4 March 2001, which the export writes as DateActive 2001-03-04 and the
        ' database keeps as the alert's begdate.
        ctlAlert.Item(0, 0) = "LATEX" : ctlAlert.Item(0, 2) = #3/4/2001# : ctlAlert.Item(0, 5) = "Latex gloves"
        Save(frmPatient)

        ' File›Data Port›Export: Yes to the OntarioMD form, the query of the patient's last name, a folder made for it
        Dim strFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), mstrLastName)
        ' Named after the unique last name, so the export writes into a folder of its own; the
        ' Finally block deletes it with its contents.
        IO.Directory.CreateDirectory(strFolder)
        mobjAnswer = Function(frmForm)
                         If TypeOf frmForm Is PelreNex.Query Then
                             Member(Of Button)(frmForm, "cmdClear").PerformClick()
                             Dim trvMain As TreeView = Member(Of TreeView)(frmForm, "trvMain")
                             ' Walks the root's first node to its Name child, then to LastName, so
                             ' that the typed text filters on the patient's last name.
                             trvMain.SelectedNode = trvMain.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Name").Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "LastName")
                             Member(Of TextBox)(frmForm, "txtString").Text = mstrLastName
                             Member(Of Button)(frmForm, "cmdInclude").PerformClick()
                             Member(Of Button)(frmForm, "cmdOK").PerformClick()
                             Return True
                         End If
                         ' Any form other than the query goes to Folder, which answers only the
                         ' folder dialog.
                         Return Folder(frmForm, strFolder)
                     End Function
        ' the stylesheets beside the program that runs, as beside PelreNex.exe (here the test runner's folder)
        Dim strCopies As String() = (From strName In {"HEROToOmdCds.xslt", "OmdCdsToHEROCds.xslt"}
                                     Let strCopy = IO.Path.Combine(Application.StartupPath, strName)
                                     Where Not IO.File.Exists(strCopy) Select strCopy).ToArray()
        ' Only missing stylesheets are in strCopies; they are copied from the test assembly's
        ' folder, so the Finally block deletes just these copies and leaves files that were
        ' already there.
        For Each strCopy As String In strCopies
            IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, IO.Path.GetFileName(strCopy)), strCopy)
        Next
        Try
            ClickMenu(mfrmMain, "mnuFileDataPortExport")
            ' Assert.Single requires exactly one XML file, as only this run's patient matches the
            ' query; ReadMe.txt sits beside it.
            Dim strFile As String = Assert.Single(IO.Directory.GetFiles(strFolder, "*.xml"))
            Dim objExport As New Xml.XmlDocument
            objExport.Load(strFile)
            Dim objNames As New Xml.XmlNamespaceManager(objExport.NameTable)
            ' The prefixes map to the namespace URIs "cds" and "cds_dt", which the XPath below
            ' uses.
            objNames.AddNamespace("cds", "cds") : objNames.AddNamespace("cdsd", "cds_dt")
            Assert.Equal(mstrLastName, objExport.SelectSingleNode("//cds:Demographics/cds:Names/cdsd:LegalName/cdsd:LastName/cdsd:Part", objNames).InnerText)
            ' The birth date is not typed in this test; it comes from the patient that
            ' TypeNewPatient made.
            Assert.Equal("1970-03-04", objExport.SelectSingleNode("//cds:DateOfBirth", objNames).InnerText)
            Assert.Equal("4165550199", objExport.SelectSingleNode("//cds:PhoneNumber/cdsd:phoneNumber", objNames).InnerText)
            Assert.Equal("Smoker", objExport.SelectSingleNode("//cds:RiskFactors/cds:RiskFactor", objNames).InnerText)
            Assert.Equal("LATEX 2001-03-04", objExport.SelectSingleNode("//cds:AlertsAndSpecialNeeds/cds:AlertDescription", objNames).InnerText & " " & _
                objExport.SelectSingleNode("//cds:AlertsAndSpecialNeeds/cds:DateActive", objNames).InnerText)
            Assert.Contains("Total patients files extracted: 1", IO.File.ReadAllText(IO.Path.Combine(strFolder, "ReadMe.txt")))

            ' File›Data Port›Import of that folder: a second patient of the name, address, phone, risk factor and alert, with the file
            ClickMenu(mfrmMain, "mnuFileDataPortImport")
            ' Messages that end in "?" are questions the import asks; any other message fails the
            ' test.
            Assert.Empty(mobjAnswers.Messages.Where(Function(strMessage) Not strMessage.EndsWith("?")))
            ' Each patient has one address, phone, risk and alert, so each adds one joined row; 2
            ' means the original and the imported patient both match every field.
            Assert.Equal(2L, RecallsAdminTests.Sql("herocms", "SELECT count(*) FROM name n JOIN patient p ON p.patientid = n.patientid " & _
                "JOIN address a ON a.patientid = p.patientid JOIN phoneno t ON t.patientid = p.patientid JOIN risk r ON r.patientid = p.patientid " & _
                "JOIN risktype y ON y.riskid = r.riskid JOIN alert l ON l.patientid = p.patientid JOIN alerttype z ON z.alertid = l.alertid " & _
                "WHERE n.lastname = @p0 AND a.city = 'Toronto' AND t.areacode = 416 AND t.phoneno = 5550199 AND p.birthdate = '1970-03-04' " & _
                "AND y.code = 'SMOKER' AND r.notes = 'A pack a day' AND z.code = 'LATEX' AND z.codetable = 'ALERT' AND l.begdate = '2001-03-04' " & _
                "AND l.notes = 'Latex gloves'", mstrLastName))
            ' Exactly one stored omdcds row holds XML that contains the name, tied to a patient of
            ' that name.
            Assert.Equal(1L, RecallsAdminTests.Sql("herocms", "SELECT count(*) FROM omdcds o JOIN name n ON n.patientid = o.patientid " & _
                "WHERE n.lastname = @p0 AND o.xmltext LIKE '%' || @p0 || '%'", mstrLastName))

            ' File›Audit›Past EMR, now, of each patient of the name (the imported one's risk and alert have no user or domain)
            For intRow As Integer = 0 To 1
                ' Copies the loop index into a local that this iteration's closure captures.
                Dim intPatient As Integer = intRow
                mobjAnswer = Function(frmForm)
                                 If Not TypeOf frmForm Is PelreNex.FindPatient Then Return False
                                 Member(Of TextBox)(frmForm, "txtLastName").Text = mstrLastName
                                 Member(Of Button)(frmForm, "cmdFind").PerformClick()
                                 ' Rows 0 and 1 of the find grid pick each of the two patients in
                                 ' turn.
                                 Member(Of PelreNex.Grid)(frmForm, "ctlGrid").Row = intPatient
                                 Member(Of Button)(frmForm, "cmdOK").PerformClick()
                                 Return True
                             End Function
                ClickMenu(mfrmMain, "mnuFileOpenPatient")
                Dim frmChart As Form = mfrmMain.ActiveMdiChild
                ' Asks for the past EMR as of now, so the chart should still show both codes.
                mobjAnswer = PastEmrAt(Now)
                ClickMenu(mfrmMain, "mnuFileAuditPastEmr")
                Assert.Empty(mobjAnswers.Messages.Where(Function(strMessage) Not strMessage.EndsWith("?")))
                ' Column 0 of each grid holds the code, so both charts must read "SMOKER LATEX".
                Assert.Equal("SMOKER LATEX", PatientsTests.Tab(frmChart, "Risk").Item(0, 0) & " " & PatientsTests.Tab(frmChart, "Alert").Item(0, 0))
                frmChart.Close()
            Next
        Finally
            ' Runs even when an assertion fails, so no export folder or stylesheet copy is left
            ' behind.
            IO.Directory.Delete(strFolder, True)
            Array.ForEach(strCopies, AddressOf IO.File.Delete)
        End Try
    End Sub

    <Fact>
    Public Sub PastEmrShowsTheAlertsAsTheyWereSavedAtTheTimeChosen()
        mfrmMain = ShowMainLicensed("mblnIsCms", "mnuFileAuditPastEmr")
        Dim frmPatient As Form = TypeNewPatient(mfrmMain, mstrLastName)
        Dim ctlAlert As PelreNex.Grid = PatientsTests.Tab(frmPatient, "Alert")
        ctlAlert.Col = 0 : ctlAlert.Row = 0
        ctlAlert.Item(0, 0) = "LATEX" : ctlAlert.Item(0, 2) = Today : ctlAlert.Item(0, 5) = "First"
        Save(frmPatient)
        ' the chart's second save, after its tabs have read it again, is audited as one patient too
        PatientsTests.Tab(frmPatient, "Risk")
        ctlAlert = PatientsTests.Tab(frmPatient, "Alert")
        ctlAlert.Item(0, 5) = "Before"
        Save(frmPatient)
        ' The waits put dtmThen more than a second after the "Before" save and more than a second
        ' before the "After" save.
        Threading.Thread.Sleep(1100)
        Dim dtmThen As Date = Now
        Threading.Thread.Sleep(1100)
        ctlAlert.Item(0, 5) = "After"
        Save(frmPatient)

        ' File›Audit›Past EMR at the time between the last two saves
        mobjAnswer = PastEmrAt(dtmThen)
        ClickMenu(mfrmMain, "mnuFileAuditPastEmr")
        Assert.Empty(mobjAnswers.Messages)
        ' At dtmThen the audit must give back the notes of the middle save: "Before", not "First"
        ' or "After".
        Assert.Equal("Before", PatientsTests.Tab(frmPatient, "Alert").Item(0, 5))
    End Sub

    <Fact>
    Public Sub ReportLayoutSavedUnderACodeThatExistsUpdatesIt()
        mfrmMain = ShowMainLicensed("mblnIsReport", "mnuFileNewSetupReport")
        ' File›New›Setup›Report twice, the same name and context
        For Each strDescription As String In {"First", "Second"}
            ClickMenu(mfrmMain, "mnuFileNewSetupReport")
            Dim frmDesigner As Form = mfrmMain.ActiveMdiChild
            Member(Of TextBox)(frmDesigner, "txtName").Text = mstrLastName
            Member(Of TextBox)(frmDesigner, "txtDescription").Text = strDescription
            ClickMenu(mfrmMain, "mnuFileSaveAndClose")
        Next
        Assert.Empty(mobjAnswers.Messages)
        ' string_agg joins every matching description, so "Second" alone proves that one row
        ' exists and that the second save updated it.
        Assert.Equal("Second", RecallsAdminTests.Sql("herocms", "SELECT string_agg(description, ',') FROM report WHERE code = @p0", mstrLastName))
    End Sub

End Class
