Imports System.Reflection
Imports System.Windows.Forms
Imports HeroClass
Imports PelreNex

''' <summary>
''' The clinical records from the main window as Sub Main starts it, behind the licence gate: IsCms set in
''' this process as the FMS's answer would set it. Patients are typed in through File›New›Patient, the working provider
''' chosen; each clinical window is opened from its menu with no chart active and given its patient with its Patient
''' button, as a user can.
''' </summary>
Public Class ClinicalTests
    Implements IClassFixture(Of ServerHost), IDisposable

    Private ReadOnly mobjHost As ServerHost
    Private ReadOnly mobjClientSite As ClientSite
    Private ReadOnly mstrRun As String = Guid.NewGuid.ToString("N").Substring(0, 8)
    Private ReadOnly mstrProviderNo As String = CStr(New Random().Next(100000, 999999))
    Private ReadOnly mintSeat As Integer
    Private mfrmMain As HeroApplication
    ''' <summary>What a modal window (a find dialog) is given; message boxes are answered Yes and kept.</summary>
    Private mobjAnswer As Func(Of Form, Boolean) = Function(frmF) False
    Private ReadOnly mobjAnswers As DialogAnswers

    Public Sub New(ByVal objHost As ServerHost)
        mobjHost = objHost
        mobjClientSite = New ClientSite(objHost.Url)
        mintSeat = ClientStartTests.Seat("INSERT INTO licence (""user"", machine) VALUES (@user, @machine) RETURNING licenceid")
        mobjAnswers = New DialogAnswers(Function(frmF) mobjAnswer(frmF))
        Start()
    End Sub

    ''' <summary>The main window behind the licence gate, IsCms as the FMS's answer sets it, and a working provider.</summary>
    Private Sub Start()
        mfrmMain = ShowMainLicensed("mblnIsCms", "mnuFileNewEncounter", "mnuFileListEncounter", "mnuFileNewRx", "mnuFileListRx", _
            "mnuFileNewRequisition", "mnuFileListLab", "mnuFileNewSetupCodeDrug")
        SetWorkingProvider(mfrmMain, mstrProviderNo)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjAnswers.Dispose()
        mfrmMain.Dispose()
        ClientStartTests.Seat("DELETE FROM licence WHERE licenceid = @licenceid", mintSeat)
        mobjClientSite.Dispose()
    End Sub

    Private Function Menu(ByVal strName As String) As Form
        Return ClientMembers.Menu(mfrmMain, strName)
    End Function

    ''' <summary>File›Save on a window: its changes written, and no message shown.</summary>
    Private Function Save(ByVal frmF As Form) As Boolean
        Dim intMessages As Integer = mobjAnswers.Messages.Count
        frmF.Activate()
        Return HeroApplication.Save() And mobjAnswers.Messages.Count = intMessages
    End Function

    ''' <summary>A patient typed in through File›New›Patient and saved; its last name.</summary>
    Private Function NewPatient(ByVal strName As String) As String
        NewPatient = strName & mstrRun
        Assert.True(Save(TypeNewPatient(mfrmMain, NewPatient)))
        HeroApplication.SaveAndClose()
    End Function

    ''' <summary>The next look-up dialog of type T answered with strText in its box strBox, Find and OK.</summary>
    Private Sub LookUp(Of T As Form)(ByVal strBox As String, ByVal strText As String)
        mobjAnswer = Function(frmF)
                         If Not AnswerFind(Of T)(frmF, strBox, strText) Then Return False
                         mobjAnswer = Function(frmG) False
                         Return True
                     End Function
    End Sub

    ''' <summary>File›Open›Patient, the patient found by last name.</summary>
    Private Function OpenPatient(ByVal strLastName As String) As Patient
        LookUp(Of FindPatient)("txtLastName", strLastName)
        Return Assert.IsType(Of Patient)(Menu("mnuFileOpenPatient"))
    End Function

    ''' <summary>A clinical window from File›New with no chart active, its patient picked with its Patient button.</summary>
    Private Function NewDocument(ByVal strMenu As String, ByVal strLastName As String, Optional ByVal strPatientOf As String = Nothing) As Form
        NewDocument = Menu(strMenu)
        LookUp(Of FindPatient)("txtLastName", strLastName)
        Member(Of Button)(If(strPatientOf Is Nothing, NewDocument, Member(Of Control)(NewDocument, strPatientOf)), "cmdPatient").PerformClick()
    End Function

    ''' <summary>A File›List window once its read is in; its list.</summary>
    Private Function List(Of T As DataSet)(ByVal strMenu As String) As T
        Dim frmList As Form = Menu(strMenu)
        WaitFor(Function() Member(Of T)(frmList, "mobjDataSet") IsNot Nothing)
        Return Member(Of T)(frmList, "mobjDataSet")
    End Function

    ''' <summary>Enter on a list's row as a user presses it (reversed: the list's first record is its last row).</summary>
    Private Shared Sub Open(ByVal ctlGrid As Grid, ByVal objList As DataTable, ByVal objRecord As DataRow)
        ctlGrid.Col = 0
        ctlGrid.Row = objList.Rows.Count - objList.Rows.IndexOf(objRecord) - 1
        GetType(Grid).GetMethod("OpenExecute", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ctlGrid, Nothing)
    End Sub

    <Fact>
    Public Sub ChartsReopenWithTheirThreePhones()
        Dim strLastNames As New List(Of String)
        For intPatient As Integer = 1 To 2
            strLastNames.Add("Phone" & intPatient & mstrRun)
            Dim frmPatient As Form = TypeNewPatient(mfrmMain, strLastNames(intPatient - 1))
            Dim ctlDemographic As Object = Member(Of Object)(frmPatient, "Demographic")
            For intPhone As Integer = 1 To 3
                Member(Of TextBox)(ctlDemographic, "txtArea" & intPhone).Text = "41" & intPhone
                Member(Of TextBox)(ctlDemographic, "txtPrefix" & intPhone).Text = "55" & intPatient
                Member(Of TextBox)(ctlDemographic, "txtSuffix" & intPhone).Text = "010" & intPhone
            Next
            Assert.True(Save(frmPatient))
            HeroApplication.SaveAndClose()
        Next
        For intPatient As Integer = 1 To 2
            Dim ctlDemographic As Object = Member(Of Object)(OpenPatient(strLastNames(intPatient - 1)), "Demographic")
            For intPhone As Integer = 1 To 3
                Assert.Equal("41" & intPhone & " 55" & intPatient & " 010" & intPhone, Member(Of TextBox)(ctlDemographic, "txtArea" & intPhone).Text & _
                    " " & Member(Of TextBox)(ctlDemographic, "txtPrefix" & intPhone).Text & " " & Member(Of TextBox)(ctlDemographic, "txtSuffix" & intPhone).Text)
            Next
            HeroApplication.SaveAndClose()
        Next
    End Sub

    <Fact>
    Public Sub ProfileShowsTheChartsProblemsRisksAndAllergies()
        Dim strLastName As String = "Cpp" & mstrRun
        Dim frmPatient As Patient = CType(TypeNewPatient(mfrmMain, strLastName), Patient)
        ' the Problem look-up finds an ICD-9 code of the site (as the FMS's update leaves it), and a code its New adds
        Dim strIcd9 As String = "250" & mstrRun, strProblem As String = "DM" & mstrRun, intFound As Integer
        RecallsAdminTests.Sql("herocms", "INSERT INTO code (code, codetable, description) VALUES (@p0, 'ICD09', 'Diabetes mellitus')", strIcd9)
        Dim ctlGrid As Grid = PatientsTests.Tab(frmPatient, "Problem")
        ctlGrid.Col = 4 : ctlGrid.Row = 0
        ctlGrid.Item(0, 0) = Today.AddYears(-1)
        mobjAnswer = Function(frmF)
                         If Not TypeOf frmF Is FindProblem Then Return False
                         Member(Of TextBox)(frmF, "txtCode").Text = strIcd9
                         Member(Of Button)(frmF, "cmdFind").PerformClick()
                         intFound = Member(Of Grid)(frmF, "ctlGrid").RowCount
                         Member(Of Button)(frmF, "cmdNew").PerformClick()
                         Return True
                     End Function
        ctlGrid.LookUpCode()
        Assert.Equal(1, intFound)
        Dim frmCode As Form = mfrmMain.ActiveMdiChild
        Member(Of TextBox)(frmCode, "txtCode").Text = strProblem
        Member(Of TextBox)(frmCode, "txtDescription").Text = "Diabetes"
        Assert.True(Save(frmCode), String.Join(" | ", mobjAnswers.Messages))
        frmCode.Close()
        LookUp(Of FindProblem)("txtCode", strProblem)
        ctlGrid.LookUpCode()
        Assert.Equal("Diabetes UDF", ctlGrid.Item(0, 5) & " " & ctlGrid.Item(0, 6))
        ctlGrid = PatientsTests.Tab(frmPatient, "Risk")
        ctlGrid.Col = 0 : ctlGrid.Row = 0
        ctlGrid.Item(0, 0) = "SMOKER"
        ctlGrid.Item(0, 1) = "Smokes"
        ctlGrid.Item(0, 3) = Today.AddYears(-2)
        ' an allergen the look-up lacks, added with its New (a code of the table ALLERGY), then picked
        Dim strAllergen As String = "PEANUT" & mstrRun
        ctlGrid = PatientsTests.Tab(frmPatient, "Allergy")
        ctlGrid.Col = 1 : ctlGrid.Row = 0
        mobjAnswer = Function(frmF)
                         If Not TypeOf frmF Is FindAllergy Then Return False
                         Member(Of Button)(frmF, "cmdNew").PerformClick()
                         Return True
                     End Function
        ctlGrid.LookUpCode()
        frmCode = mfrmMain.ActiveMdiChild
        Member(Of TextBox)(frmCode, "txtCode").Text = strAllergen
        Member(Of TextBox)(frmCode, "txtDescription").Text = "Peanuts"
        Assert.True(Save(frmCode), String.Join(" | ", mobjAnswers.Messages))
        frmCode.Close()
        LookUp(Of FindAllergy)("txtAllergy", strAllergen)
        ctlGrid.LookUpCode()
        Assert.Equal("UDF", ctlGrid.Item(0, 2))
        ' two immunizations of the same code and date
        ctlGrid = PatientsTests.Tab(frmPatient, "Immunization")
        ctlGrid.RowCount = 2
        For intRow As Integer = 0 To 1
            ctlGrid.Item(intRow, 0) = Today : ctlGrid.Item(intRow, 2) = "FLU"
        Next
        Assert.True(Save(frmPatient), String.Join(" | ", mobjAnswers.Messages))
        HeroApplication.SaveAndClose()

        ' reopened, the CPP tab shows the active problem, risk and allergy; the Risk tab its risk
        frmPatient = OpenPatient(strLastName)
        Member(Of TabControl)(frmPatient, "tabControl").SelectedTab = Member(Of TabPage)(frmPatient, "tabProfile")
        Application.DoEvents()
        For Each strView As String In New String() {"Problem", "Risk", "Allergy"}
            Assert.True(Member(Of Grid)(Member(Of Object)(Member(Of Object)(frmPatient, "Profile"), strView), "ctlGrid").RowCount = 1, strView)
        Next
        Assert.Equal("SMOKER", PatientsTests.Tab(frmPatient, "Risk").Item(0, 0))
        ctlGrid = PatientsTests.Tab(frmPatient, "Immunization")
        Assert.True(WaitFor(Function() Enumerable.Range(0, ctlGrid.RowCount).Count(Function(intRow) CStr(ctlGrid.Item(intRow, 2)) = "FLU") = 2), "not two immunizations")
    End Sub

    ''' <summary>File›New›Rx for the patient, the drug picked with FindDrug by its generic, then Save; the DUR dialog's
    ''' warning (Nothing for none) answered with its button strButton.</summary>
    Private Function Prescribe(ByVal strLastName As String, ByVal strGeneric As String, ByVal strButton As String, ByRef blnSaved As Boolean) As String
        Dim frmRx As Rx = Assert.IsType(Of Rx)(NewDocument("mnuFileNewRx", strLastName, "Script"))
        Dim ctlGrid As Grid = Member(Of Grid)(Member(Of Script)(frmRx, "Script"), "ctlGrid")
        ctlGrid.Col = 2 : ctlGrid.Row = 0
        LookUp(Of FindDrug)("txtGeneric", strGeneric)
        ctlGrid.LookUpCode()
        Dim strWarning As String = Nothing
        mobjAnswer = Function(frmF)
                         If Not TypeOf frmF Is Dur Then Return False
                         strWarning = Member(Of TextBox)(frmF, "txtData").Text
                         Member(Of Button)(frmF, strButton).PerformClick()
                         Return True
                     End Function
        blnSaved = Save(frmRx)
        mobjAnswer = Function(frmF) False
        frmRx.Dispose()
        Return strWarning
    End Function

    <Fact>
    Public Sub RxWarnsOfAnAllergyAndADrugThePatientHasAndIsListed()
        ' a drug of the site's drug master, File›New›Setup›Code›Drug
        Dim strGeneric As String = "Amox" & mstrRun
        Dim frmDrug As Form = Menu("mnuFileNewSetupCodeDrug")
        Member(Of TextBox)(frmDrug, "txtGeneric").Text = strGeneric
        Member(Of TextBox)(frmDrug, "txtStrength").Text = "500 MG"
        Assert.True(Save(frmDrug))
        frmDrug.Close()
        ' the patient's allergy to it, its allergen found with FindAllergy
        Dim strLastName As String = NewPatient("Rx")
        Dim frmPatient As Patient = OpenPatient(strLastName)
        Dim ctlAllergy As Grid = PatientsTests.Tab(frmPatient, "Allergy")
        ctlAllergy.Col = 1 : ctlAllergy.Row = 0
        LookUp(Of FindAllergy)("txtAllergy", strGeneric)
        ctlAllergy.LookUpCode()
        Assert.Equal("Generic", ctlAllergy.Item(0, 2))
        Assert.True(Save(frmPatient))
        frmPatient.Close()

        Dim blnSaved As Boolean
        Dim strWarning As String = Prescribe(strLastName, strGeneric, "cmdOK", blnSaved)
        Assert.True(blnSaved)
        Assert.Equal("ALLERGY: " & strGeneric & " - the patient is allergic to " & strGeneric, strWarning)
        ' the second prescription of the drug warns of the first too; cancelled, it is not saved
        strWarning = Prescribe(strLastName, strGeneric, "cmdCancel", blnSaved)
        Assert.False(blnSaved)
        Assert.Contains("DUPLICATE: " & strGeneric & " - the patient has it on the Rx of " & Format(Today, "yyyy-MM-dd"), strWarning)

        ' File›List›Rx lists the working provider's prescription; opened from there, its DUR tab shows what was accepted
        Dim objList As RxsDataSet = List(Of RxsDataSet)("mnuFileListRx")
        Dim objName As DataRow = Assert.Single(objList.PatientNames.Select("LastName = '" & strLastName & "'"))
        Open(Member(Of Grid)(mfrmMain.ActiveMdiChild, "ctlGrid"), objList.Rxs, objName.GetParentRow(objList.PatientNames.ParentRelations(0)))
        Dim frmRx As Rx = Assert.IsType(Of Rx)(mfrmMain.ActiveMdiChild)
        Member(Of TabControl)(frmRx, "tabControl").SelectedTab = Member(Of TabPage)(frmRx, "tabScriptDur")
        Assert.Equal("ALLERGY: " & strGeneric & " - the patient is allergic to " & strGeneric, Member(Of TextBox)(Member(Of Object)(frmRx, "ScriptDur"), "txtDur").Text)
        frmRx.Close()

        ' the chart's Rx tab and its CPP tab, among the active medications, show the prescription
        frmPatient = OpenPatient(strLastName)
        Assert.Equal(1, PatientsTests.Tab(frmPatient, "Rx").RowCount)
        Member(Of TabControl)(frmPatient, "tabControl").SelectedTab = Member(Of TabPage)(frmPatient, "tabProfile")
        Application.DoEvents()
        Assert.Equal(1, Member(Of Grid)(Member(Of Object)(Member(Of Object)(frmPatient, "Profile"), "Rx"), "ctlGrid").RowCount)
        Member(Of TextBox)(Member(Of PatientDemographic)(frmPatient, "Demographic"), "txtFirstName").Text = "Rxa"
        Assert.True(Save(frmPatient), String.Join(" | ", mobjAnswers.Messages))
    End Sub

    ''' <summary>File›New›Requisition for the patient to a lab: its first box ticked with a test found by the box's look-up
    ''' (a code its New›Test adds), an other test typed in its grid, then Save; the window.</summary>
    Private Function NewRequisition(ByVal strLastName As String) As Requisition
        NewRequisition = Assert.IsType(Of Requisition)(NewDocument("mnuFileNewRequisition", strLastName))
        Member(Of ComboBox)(NewRequisition, "cboLab").SelectedIndex = 2
        Member(Of TemplateEditor)(NewRequisition, "tpeNotes").Text = "Fasting glucose"
        Member(Of ToolBarButton)(NewRequisition, "btnNew").DropDownMenu.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Test").PerformClick()
        Dim frmCode As Form = mfrmMain.ActiveMdiChild
        Member(Of TextBox)(frmCode, "txtCode").Text = "GLU" & mstrRun
        Member(Of TextBox)(frmCode, "txtDescription").Text = "Glucose"
        Assert.True(Save(frmCode), String.Join(" | ", mobjAnswers.Messages))
        frmCode.Close()
        NewRequisition.Activate()
        Dim chkTest As CheckBox = Member(Of CheckBox)(NewRequisition, "chkTest01")
        chkTest.Focus()
        LookUp(Of LookUpCode)("txtCode", "GLU" & mstrRun)
        GetType(CheckBox).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(chkTest, New Object() {EventArgs.Empty})
        Assert.True(chkTest.Checked)
        Dim ctlGrid As Grid = Member(Of Grid)(NewRequisition, "ctlGrid")
        ctlGrid.Col = 0 : ctlGrid.Row = 0
        ctlGrid.Item(0, 0) = "OTH" & mstrRun
        ctlGrid.Item(0, 1) = "Ferritin"
        Assert.True(Save(NewRequisition), String.Join(" | ", mobjAnswers.Messages))
    End Function

    <Fact>
    Public Sub EncountersAreListedAndTheChartShowsItsPatientsRecords()
        Dim strLastName As String = NewPatient("Enc"), strOther As String = NewPatient("Other")
        For Each strPatient As String In New String() {strLastName, strOther}
            Dim frmEncounter As Form = NewDocument("mnuFileNewEncounter", strPatient)
            Member(Of TemplateEditor)(frmEncounter, "tpeNotes").Text = "Cough for three days"
            Assert.True(Save(frmEncounter), String.Join(" | ", mobjAnswers.Messages))
            frmEncounter.Close()
        Next
        NewRequisition(strLastName).Close()

        ' File›List›Encounter: the working provider's encounters
        Dim objList As EncountersDataSet = List(Of EncountersDataSet)("mnuFileListEncounter")
        Assert.Single(objList.PatientNames.Select("LastName = '" & strLastName & "'"))
        Assert.Single(objList.PatientNames.Select("LastName = '" & strOther & "'"))
        mfrmMain.ActiveMdiChild.Close()

        ' the chart's Encounter and Requisition tabs and its Progress list its patient's records only
        Dim frmPatient As Patient = OpenPatient(strLastName)
        Assert.Equal(1, PatientsTests.Tab(frmPatient, "Encounter").RowCount)
        Dim ctlRequisition As Grid = PatientsTests.Tab(frmPatient, "Requisition")
        Assert.Equal(1, ctlRequisition.RowCount)
        Dim ctlProgress As Grid = PatientsTests.Tab(frmPatient, "Progress")
        Assert.Equal(2, ctlProgress.RowCount)
        Assert.Equal("Encounter Requisition", String.Join(" ", Enumerable.Range(0, 2).Select(Function(intRow) CStr(ctlProgress.Item(intRow, 1))).OrderBy(Function(strType) strType)))

        ' the requisition opened from the chart's tab shows what was saved, and closes unedited without a question
        ctlRequisition = PatientsTests.Tab(frmPatient, "Requisition")
        ctlRequisition.Col = 0 : ctlRequisition.Row = 0
        GetType(Grid).GetMethod("OpenExecute", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ctlRequisition, Nothing)
        Dim frmRequisition As Requisition = Assert.IsType(Of Requisition)(mfrmMain.ActiveMdiChild)
        Assert.True(Member(Of CheckBox)(frmRequisition, "chkTest01").Checked)
        Assert.StartsWith("GLU" & mstrRun & ": ", Member(Of CheckBox)(frmRequisition, "chkTest01").Text)
        Dim ctlGrid As Grid = Member(Of Grid)(frmRequisition, "ctlGrid")
        Assert.Equal("OTH" & mstrRun & " Ferritin", ctlGrid.Item(0, 0) & " " & ctlGrid.Item(0, 1))
        Assert.Equal(strLastName & ", Ann - " & #3/4/1970#, Member(Of Label)(frmRequisition, "lblPatient").Text)
        Dim intMessages As Integer = mobjAnswers.Messages.Count
        frmRequisition.Close()
        Assert.Equal(intMessages, mobjAnswers.Messages.Count)

        ' its patient changed to the other patient and back, each saved: it is the first patient's alone
        ctlRequisition = PatientsTests.Tab(frmPatient, "Requisition")
        ctlRequisition.Col = 0 : ctlRequisition.Row = 0
        GetType(Grid).GetMethod("OpenExecute", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ctlRequisition, Nothing)
        frmRequisition = Assert.IsType(Of Requisition)(mfrmMain.ActiveMdiChild)
        For Each strPatient As String In New String() {strOther, strLastName}
            LookUp(Of FindPatient)("txtLastName", strPatient)
            Member(Of Button)(frmRequisition, "cmdPatient").PerformClick()
            Assert.True(Save(frmRequisition), String.Join(" | ", mobjAnswers.Messages))
        Next
        frmRequisition.Close()
        Dim frmOther As Form = OpenPatient(strOther)
        Assert.Equal(0, PatientsTests.Tab(frmOther, "Requisition").RowCount)

        ' the chart's New drops its Progress list: a type box clicked then leaves the list empty, and clicked again as it was
        Dim ctlProgressOther As Control = Member(Of Control)(frmOther, "Progress")
        PatientsTests.Tab(frmOther, "Progress")
        Member(Of ToolBarButton)(Member(Of Control)(frmOther, "Demographic"), "btnNew").DropDownMenu.MenuItems(0).PerformClick()
        For intClick As Integer = 1 To 2
            GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Member(Of CheckBox)(ctlProgressOther, "chkAppointment"), New Object() {EventArgs.Empty})
            Assert.Equal(0, Member(Of Grid)(ctlProgressOther, "ctlGrid").RowCount)
        Next
    End Sub

    <Fact>
    Public Sub LabResultComesFromTheFmsToTheInboxIsSetReadAndShowsOnTheChart()
        ' the patient's requisition, whose number the lab's result quotes
        Dim strLastName As String = NewPatient("Lab")
        Dim frmRequisition As Requisition = NewRequisition(strLastName)
        Dim strRequisitionNo As String = CType(CType(frmRequisition, _Interface.IData).DataSet, RequisitionDataSet).RequisitionNos(0).Identifier
        frmRequisition.Close()
        ' the result as the lab's feed leaves it at the FMS: the requisition's number, the working provider as the one who
        ' referred, a health number the site does not know
        Dim objLab As New LabDataSet With {.EnforceConstraints = False}
        Dim objLabRow As LabDataSet.Lab = objLab.Labs.NewLab
        objLab.Labs.AddLab(objLabRow)
        objLabRow.LabDate = Today : objLabRow.RequistionNo = strRequisitionNo : objLabRow.Referring = mstrProviderNo
        Dim objLabNo As LabDataSet.LabNo = objLab.LabNos.NewLabNo
        objLabNo.SetParentRow(objLabRow) : objLab.LabNos.AddLabNo(objLabNo)
        objLabNo.Identifier = Guid.NewGuid.ToString
        Dim objPatient As LabDataSet.Patient = objLab.Patients.NewPatient
        objPatient.SetParentRow(objLabRow) : objLab.Patients.AddPatient(objPatient)
        Dim objPatientID As LabDataSet.PatientID = objLab.PatientIDs.NewPatientID
        objPatientID.SetParentRow(objPatient) : objLab.PatientIDs.AddPatientID(objPatientID)
        objPatientID.Identifier = "9" & mstrRun
        Dim objItem As LabDataSet.LabItem = objLab.LabItems.NewLabItem
        objItem.SetParentRow(objLabRow) : objLab.LabItems.AddLabItem(objItem)
        objItem.ResultDate = Today : objItem.ResultValue = "7.4" : objItem.Units = "mmol/L" : objItem.ReferenceRange = "3.6-6.1"
        Dim objFlag As LabDataSet.AbnormalFlag = objLab.AbnormalFlags.NewAbnormalFlag
        objFlag.SetParentRow(objItem) : objLab.AbnormalFlags.AddAbnormalFlag(objFlag)
        objFlag.Code = "H"
        ' its status final, and a second result that has no status
        Dim objStatus As LabDataSet.Status = objLab.Statuses.NewStatus
        objStatus.SetParentRow(objItem) : objLab.Statuses.AddStatus(objStatus)
        objStatus.Description = "Final"
        Dim objSecond As LabDataSet.LabItem = objLab.LabItems.NewLabItem
        objSecond.SetParentRow(objLabRow) : objLab.LabItems.AddLabItem(objSecond)
        objSecond.ResultDate = Today : objSecond.ResultValue = "5.0"
        For Each objResultItem As LabDataSet.LabItem In New LabDataSet.LabItem() {objItem, objSecond}
            Dim objResultType As LabDataSet.ResultType = objLab.ResultTypes.NewResultType
            objResultType.SetParentRow(objResultItem) : objLab.ResultTypes.AddResultType(objResultType)
            objResultType.Description = "Result " & objResultItem.ResultValue
        Next
        Dim objMessage As New HeroMessage With {.User = Proxy.User, .InDataSet = 21, .Operation = Operation.Add, .DataBaseName = "herofms", _
            .Data = New Xml.XmlDataDocument(New DataProcess().Compact(objLab))}
        Call New Proxy().Execute(objMessage)

        ' the site's FMS as Setup sets it, read by the main window at its start; File›Transmit, Yes to its questions
        Dim intSite As Integer = CInt(RecallsAdminTests.Sql("herocms", "SELECT min(synchronizeid) FROM synchronize"))
        Dim objRestoreSite As Action = RecallsAdminTests.Restore("herocms", intSite), objRestoreFms As Action = RecallsAdminTests.Restore("herofms", intSite)
        Try
            RecallsAdminTests.Sql("herocms", "UPDATE synchronize SET fmsurl = @p0, fmswebservice = 'HERO_WebService.asmx', fmsdatabasename = 'herofms' " & _
                "WHERE synchronizeid = @p1", New Uri(mobjHost.Url).Authority, intSite)
            RecallsAdminTests.Sql("herofms", "UPDATE synchronize SET fmsurl = '-1', fmswebservice = '-1', fmsdatabasename = '-1', fmsisssl = -1, " & _
                "maxoperator = -1, maxmachine = -1 WHERE synchronizeid = @p0", intSite)
            mfrmMain.Dispose()
            Start()
            Dim mnuTransmit As MenuItem = Member(Of MenuItem)(mfrmMain, "mnuFileTransmit")
            mnuTransmit.PerformClick()
            WaitFor(Function() Not mnuTransmit.Checked)
            Assert.Matches("^Transmit: \d+ sent, [1-9]\d* received$", Member(Of StatusBarPanel)(mfrmMain, "pnlMessage").Text)
        Finally
            objRestoreSite()
            objRestoreFms()
        End Try

        ' File›List›Lab: the result, unread and abnormal, for the working provider, under its patient's name; not among the
        ' normal ones, among all; Set Read moves it to the read ones
        Dim objList As LabsDataSet = List(Of LabsDataSet)("mnuFileListLab")
        Dim frmLabs As Labs = Assert.IsType(Of Labs)(mfrmMain.ActiveMdiChild)
        Dim objRow As DataRow = Assert.Single(objList.Labs.Select("RequistionNo = '" & strRequisitionNo & "'"))
        Dim ctlGrid As Grid = Member(Of Grid)(frmLabs, "ctlGrid")
        Dim intRow As Integer = objList.Labs.Count - objList.Labs.Rows.IndexOf(objRow) - 1
        Assert.Equal("True " & strLastName & " Ann", ctlGrid.Item(intRow, 3) & " " & ctlGrid.Item(intRow, 6) & " " & ctlGrid.Item(intRow, 7))
        For Each strType As String In {"Normal", "All"}
            Member(Of ComboBox)(frmLabs, "cboType").Text = strType
            WaitFor(Function() Member(Of LabsDataSet)(frmLabs, "mobjDataSet") IsNot objList)
            objList = Member(Of LabsDataSet)(frmLabs, "mobjDataSet")
            Assert.Equal(If(strType = "All", 1, 0), objList.Labs.Select("RequistionNo = '" & strRequisitionNo & "'").Length)
        Next
        objRow = objList.Labs.Select("RequistionNo = '" & strRequisitionNo & "'")(0)
        ctlGrid.Row = objList.Labs.Count - objList.Labs.Rows.IndexOf(objRow) - 1
        ' its report: the final status on the first result's line only
        Dim txtReport As TextBox = Member(Of TextBox)(frmLabs, "txtReport")
        WaitFor(Function() txtReport.Text.Contains("Result 5.0"))
        Dim strLines() As String = txtReport.Text.Split(New String() {vbCrLf}, StringSplitOptions.None)
        Assert.Equal(New Boolean() {True, False}, {"Result 7.4", "Result 5.0"}.Select(Function(strResult) strLines.Single(Function(strLine) strLine.Contains(strResult)).Contains("Final")))
        Member(Of Button)(frmLabs, "cmdSetRead").PerformClick()
        WaitFor(Function() Member(Of LabsDataSet)(frmLabs, "mobjDataSet") IsNot objList)
        Assert.Empty(Member(Of LabsDataSet)(frmLabs, "mobjDataSet").Labs.Select("RequistionNo = '" & strRequisitionNo & "'"))
        objList = Member(Of LabsDataSet)(frmLabs, "mobjDataSet")
        Member(Of ComboBox)(frmLabs, "cboStatus").Text = "Read"
        WaitFor(Function() Member(Of LabsDataSet)(frmLabs, "mobjDataSet") IsNot objList)
        Assert.Single(Member(Of LabsDataSet)(frmLabs, "mobjDataSet").Labs.Select("RequistionNo = '" & strRequisitionNo & "'"))

        ' the chart of the requisition's patient shows the result on its Lab tab
        Dim ctlLab As Grid = PatientsTests.Tab(OpenPatient(strLastName), "Lab")
        WaitFor(Function() ctlLab.RowCount > 0)
        Assert.Equal("7.4 mmol/L", ctlLab.Item(0, 13) & " " & ctlLab.Item(0, 14))
    End Sub

End Class
