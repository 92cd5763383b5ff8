Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports HeroClass
Imports PelreNex

''' <summary>
''' The clinical records (issues 28, 29) from the main window as Sub Main starts it, behind the licence gate: IsCms set in
''' this process as the FMS's answer would set it. Patients are typed in through File›New›Patient, the working provider
''' chosen; each clinical window is opened from its menu with no chart active and given its patient with its Patient
''' button, as a user can.
''' </summary>
Public Class ClinicalTests
    Implements IClassFixture(Of ServerHost), IDisposable

    Private ReadOnly mobjClientSite As ClientSite
    Private ReadOnly mstrRun As String = Guid.NewGuid.ToString("N").Substring(0, 8)
    Private ReadOnly mfrmMain As HeroApplication
    Private ReadOnly mintSeat As Integer
    ''' <summary>What a modal window (a find dialog) is given; see mobjWatch_Tick.</summary>
    Private mobjAnswer As Func(Of Form, Boolean) = Function(frmF) False
    Private ReadOnly mcolMessages As New List(Of String)
    Private WithEvents mobjWatch As New Timer With {.Interval = 200}

    Public Sub New(ByVal objHost As ServerHost)
        mobjClientSite = New ClientSite(objHost.Url)
        mintSeat = ClientStartTests.Seat("INSERT INTO licence (""user"", machine) VALUES (@user, @machine) RETURNING licenceid")
        mobjWatch.Start()
        mfrmMain = ShowMainLicensed("mblnIsCms", "mnuFileNewEncounter", "mnuFileListEncounter", "mnuFileNewRx", "mnuFileListRx", _
            "mnuFileNewRequisition", "mnuFileListLab", "mnuFileNewSetupCodeDrug")
        SetWorkingProvider(mfrmMain, CStr(New Random().Next(100000, 999999)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each frmF As Form In mfrmMain.MdiChildren
            frmF.Dispose()
        Next
        mfrmMain.Dispose()
        mobjWatch.Dispose()
        ClientStartTests.Seat("DELETE FROM licence WHERE licenceid = @licenceid", mintSeat)
        mobjClientSite.Dispose()
    End Sub

    ''' <summary>A message box is read into mcolMessages and answered Yes (or OK); any other modal window goes to mobjAnswer.</summary>
    Private Sub mobjWatch_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mobjWatch.Tick
        For Each frmF As Form In Application.OpenForms.Cast(Of Form).ToArray
            If frmF.GetType.Name = "MessageBoxForm" Then
                mcolMessages.Add(CStr(frmF.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frmF)))
                Dim btnYes As Button = frmF.Controls.OfType(Of Button).FirstOrDefault(Function(btnB) btnB.Text.Replace("&", "") = "Yes")
                If btnYes Is Nothing Then btnYes = frmF.Controls.OfType(Of Button).FirstOrDefault(Function(btnB) btnB.Text.Replace("&", "") = "OK")
                btnYes.PerformClick()
            ElseIf frmF.Modal AndAlso mobjAnswer(frmF) Then
                Exit For
            End If
        Next
    End Sub

    Private Shared Sub WaitFor(ByVal objCondition As Func(Of Boolean))
        Dim dtmEnd As Date = Now.AddSeconds(30)
        Do Until objCondition() Or Now > dtmEnd
            Try
                Application.DoEvents()
            Catch objException As ArgumentException When objException.Message = "Form must be MdiChild"
            End Try
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>A main window command, and the window it opens once Mono has made it active.</summary>
    Private Function Menu(ByVal strName As String) As Form
        Dim frmActive As Form = mfrmMain.ActiveMdiChild
        Member(Of MenuItem)(mfrmMain, strName).PerformClick()
        WaitFor(Function() mfrmMain.ActiveMdiChild IsNot Nothing AndAlso mfrmMain.ActiveMdiChild IsNot frmActive)
        Return mfrmMain.ActiveMdiChild
    End Function

    ''' <summary>File›Save on a window: its changes written, and no message shown.</summary>
    Private Function Save(ByVal frmF As Form) As Boolean
        Dim intMessages As Integer = mcolMessages.Count
        frmF.Activate()
        Return HeroApplication.Save() And mcolMessages.Count = intMessages
    End Function

    ''' <summary>A patient typed in through File›New›Patient and saved; its last name.</summary>
    Private Function NewPatient(ByVal strName As String) As String
        NewPatient = strName & mstrRun
        Assert.True(Save(TypeNewPatient(mfrmMain, NewPatient)))
        HeroApplication.SaveAndClose()
    End Function

    ''' <summary>FindPatient answered with the patient of this last name.</summary>
    Private Sub FindPatient(ByVal strLastName As String)
        mobjAnswer = Function(frmF)
                         If Not TypeOf frmF Is FindPatient Then Return False
                         Member(Of TextBox)(frmF, "txtLastName").Text = strLastName
                         Member(Of Button)(frmF, "cmdFind").PerformClick()
                         Member(Of Button)(frmF, "cmdOK").PerformClick()
                         mobjAnswer = Function(frmG) False
                         Return True
                     End Function
    End Sub

    ''' <summary>A clinical window from File›New with no chart active, its patient picked with its Patient button.</summary>
    Private Function NewDocument(ByVal strMenu As String, ByVal strLastName As String) As Form
        NewDocument = Menu(strMenu)
        FindPatient(strLastName)
        Member(Of Button)(NewDocument, "cmdPatient").PerformClick()
    End Function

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
            FindPatient(strLastNames(intPatient - 1))
            Dim ctlDemographic As Object = Member(Of Object)(Menu("mnuFileOpenPatient"), "Demographic")
            For intPhone As Integer = 1 To 3
                Assert.Equal("41" & intPhone & " 55" & intPatient & " 010" & intPhone, Member(Of TextBox)(ctlDemographic, "txtArea" & intPhone).Text & _
                    " " & Member(Of TextBox)(ctlDemographic, "txtPrefix" & intPhone).Text & " " & Member(Of TextBox)(ctlDemographic, "txtSuffix" & intPhone).Text)
            Next
            HeroApplication.SaveAndClose()
        Next
    End Sub

    ''' <summary>A chart tab's grid, its tab selected as a user clicks it.</summary>
    Private Shared Function Tab(ByVal frmPatient As Form, ByVal strTab As String) As Grid
        Member(Of TabControl)(frmPatient, "tabControl").SelectedTab = Member(Of TabPage)(frmPatient, "tab" & strTab)
        Application.DoEvents()
        Return Member(Of Grid)(Member(Of Object)(frmPatient, strTab), "ctlGrid")
    End Function

    <Fact>
    Public Sub ProfileShowsTheChartsProblemsRisksAndAllergies()
        Dim strLastName As String = "Cpp" & mstrRun
        Dim frmPatient As Form = TypeNewPatient(mfrmMain, strLastName)
        Dim ctlGrid As Grid = Tab(frmPatient, "Problem")
        ctlGrid.Col = 0 : ctlGrid.Row = 0
        ctlGrid.Item(0, 0) = Today.AddYears(-1)
        ctlGrid.Item(0, 4) = "250"
        ctlGrid.Item(0, 5) = "Diabetes"
        ctlGrid = Tab(frmPatient, "Risk")
        ctlGrid.Col = 0 : ctlGrid.Row = 0
        ctlGrid.Item(0, 0) = "SMOKER"
        ctlGrid.Item(0, 1) = "Smokes"
        ctlGrid.Item(0, 3) = Today.AddYears(-2)
        ' an allergen the look-up lacks, added with its New (a code of the table ALLERGY), then picked
        Dim strAllergen As String = "PEANUT" & mstrRun
        ctlGrid = Tab(frmPatient, "Allergy")
        ctlGrid.Col = 1 : ctlGrid.Row = 0
        mobjAnswer = Function(frmF)
                         If Not TypeOf frmF Is FindAllergy Then Return False
                         Member(Of Button)(frmF, "cmdNew").PerformClick()
                         Return True
                     End Function
        ctlGrid.LookUpCode()
        Dim frmCode As Form = mfrmMain.ActiveMdiChild
        Member(Of TextBox)(frmCode, "txtCode").Text = strAllergen
        Member(Of TextBox)(frmCode, "txtDescription").Text = "Peanuts"
        Assert.True(Save(frmCode), String.Join(" | ", mcolMessages))
        frmCode.Close()
        LookUp(Of FindAllergy)("txtAllergy", strAllergen)
        ctlGrid.LookUpCode()
        Assert.Equal("UDF", ctlGrid.Item(0, 2))
        Assert.True(Save(frmPatient), String.Join(" | ", mcolMessages))
        HeroApplication.SaveAndClose()

        FindPatient(strLastName)
        frmPatient = Menu("mnuFileOpenPatient")
        Member(Of TabControl)(frmPatient, "tabControl").SelectedTab = Member(Of TabPage)(frmPatient, "tabProfile")
        Application.DoEvents()
        Dim ctlProfile As Object = Member(Of Object)(frmPatient, "Profile")
        For Each strView As String In New String() {"Problem", "Risk", "Allergy"}
            Dim ctlView As Grid = Member(Of Grid)(Member(Of Object)(ctlProfile, strView), "ctlGrid")
            Assert.True(ctlView.RowCount = 1, strView & " " & ctlView.RowCount)
        Next
        Assert.Equal("SMOKER", Tab(frmPatient, "Risk").Item(0, 0))
    End Sub

    ''' <summary>A look-up dialog of type T answered with strText in its box strBox, Find and OK.</summary>
    Private Sub LookUp(Of T As Form)(ByVal strBox As String, ByVal strText As String)
        mobjAnswer = Function(frmF)
                         If Not TypeOf frmF Is T Then Return False
                         Member(Of TextBox)(frmF, strBox).Text = strText
                         Member(Of Button)(frmF, "cmdFind").PerformClick()
                         Member(Of Button)(frmF, "cmdOK").PerformClick()
                         mobjAnswer = Function(frmG) False
                         Return True
                     End Function
    End Sub

    ''' <summary>File›New›Rx for the patient, the drug picked with FindDrug by its generic, then Save; the DUR dialog's
    ''' warning (Nothing for none) answered with its button strButton.</summary>
    Private Function Prescribe(ByVal strLastName As String, ByVal strGeneric As String, ByVal strButton As String, ByRef blnSaved As Boolean) As String
        Dim frmRx As Rx = Assert.IsType(Of Rx)(Menu("mnuFileNewRx"))
        Dim ctlScript As Script = Member(Of Script)(frmRx, "Script")
        FindPatient(strLastName)
        Member(Of Button)(ctlScript, "cmdPatient").PerformClick()
        Dim ctlGrid As Grid = Member(Of Grid)(ctlScript, "ctlGrid")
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
        FindPatient(strLastName)
        Dim frmPatient As Form = Menu("mnuFileOpenPatient")
        Dim ctlAllergy As Grid = Tab(frmPatient, "Allergy")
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
        Dim frmList As Form = Menu("mnuFileListRx")
        WaitFor(Function() Member(Of RxsDataSet)(frmList, "mobjDataSet") IsNot Nothing)
        Dim objList As RxsDataSet = Member(Of RxsDataSet)(frmList, "mobjDataSet")
        Dim objName As DataRow = Assert.Single(objList.PatientNames.Select("LastName = '" & strLastName & "'"))
        Dim ctlList As Grid = Member(Of Grid)(frmList, "ctlGrid")
        ctlList.Col = 0 : ctlList.Row = objList.Rxs.Count - objList.Rxs.Rows.IndexOf(objName.GetParentRow(objList.PatientNames.ParentRelations(0))) - 1
        GetType(Grid).GetMethod("OpenExecute", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ctlList, Nothing)
        Dim frmRx As Rx = Assert.IsType(Of Rx)(mfrmMain.ActiveMdiChild)
        Member(Of TabControl)(frmRx, "tabControl").SelectedTab = Member(Of TabPage)(frmRx, "tabScriptDur")
        Assert.Equal("ALLERGY: " & strGeneric & " - the patient is allergic to " & strGeneric, Member(Of TextBox)(Member(Of Object)(frmRx, "ScriptDur"), "txtDur").Text)
    End Sub

    ''' <summary>File›New›Encounter for the patient, its notes typed, then Save.</summary>
    Private Sub NewEncounter(ByVal strLastName As String, ByVal strNotes As String)
        Dim frmEncounter As Encounter = Assert.IsType(Of Encounter)(NewDocument("mnuFileNewEncounter", strLastName))
        Member(Of TemplateEditor)(frmEncounter, "tpeNotes").Text = strNotes
        Assert.True(Save(frmEncounter), String.Join(" | ", mcolMessages))
        frmEncounter.Close()
    End Sub

    <Fact>
    Public Sub EncountersAreListedAndTheChartShowsItsPatientsRecords()
        Dim strLastName As String = NewPatient("Enc"), strOther As String = NewPatient("Other")
        NewEncounter(strLastName, "Cough for three days")
        NewEncounter(strOther, "Sore throat")
        Dim frmRequisition As Requisition = Assert.IsType(Of Requisition)(NewDocument("mnuFileNewRequisition", strLastName))
        Member(Of ComboBox)(frmRequisition, "cboLab").SelectedIndex = 2
        Member(Of TemplateEditor)(frmRequisition, "tpeNotes").Text = "Fasting glucose"
        Assert.True(Save(frmRequisition), String.Join(" | ", mcolMessages))
        frmRequisition.Close()

        ' File›List›Encounter: the working provider's encounters
        Dim frmList As Form = Menu("mnuFileListEncounter")
        WaitFor(Function() Member(Of EncountersDataSet)(frmList, "mobjDataSet") IsNot Nothing)
        Dim objList As EncountersDataSet = Member(Of EncountersDataSet)(frmList, "mobjDataSet")
        Assert.Single(objList.PatientNames.Select("LastName = '" & strLastName & "'"))
        Assert.Single(objList.PatientNames.Select("LastName = '" & strOther & "'"))
        frmList.Close()

        ' the chart's Encounter and Requisition tabs and its Progress list its patient's records only
        FindPatient(strLastName)
        Dim frmPatient As Form = Menu("mnuFileOpenPatient")
        Assert.Equal(1, Tab(frmPatient, "Encounter").RowCount)
        Assert.Equal(1, Tab(frmPatient, "Requisition").RowCount)
        Dim ctlProgress As Grid = Tab(frmPatient, "Progress")
        Assert.Equal(2, ctlProgress.RowCount)
        Assert.Equal("Encounter Requisition", String.Join(" ", Enumerable.Range(0, 2).Select(Function(intRow) CStr(ctlProgress.Item(intRow, 1))).OrderBy(Function(strType) strType)))
    End Sub

End Class
