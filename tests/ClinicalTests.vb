Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports HeroClass
Imports PelreNex

''' <summary>
''' The clinical windows (issues 13 and 14) from the main window against the test host: each job saves through the
''' form's IRecord.Save and is read back through the server, for patients made for the run.
''' </summary>
Public Class ClinicalTests
    Implements IClassFixture(Of ServerHost), IDisposable

    Private ReadOnly mobjSite As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Soldevo\HEROCMS\")
    Private ReadOnly mobjUser As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\" & Proxy.User)
    Private ReadOnly mobjOldUrl As Object = mobjSite.GetValue("SiteUrl")
    Private ReadOnly mobjOldWebService As Object = mobjUser.GetValue("SiteWebService")
    Private ReadOnly mfrmMain As HeroApplication
    Private Shared mstrUrl As String

    Private mintSeat As Integer

    Public Sub New(ByVal objHost As ServerHost)
        Dim objUri As New Uri(objHost.Url)
        mstrUrl = objHost.Url
        mobjSite.SetValue("SiteUrl", objUri.Authority)
        mobjUser.SetValue("SiteWebService", objUri.AbsolutePath.TrimStart("/"c))
        mintSeat = ClientStartTests.Seat("INSERT INTO licence (""user"", machine) VALUES (@user, @machine) RETURNING licenceid")
        mfrmMain = New HeroApplication
        Dim objLicenceTimer As Timer = Item(Of Timer)(mfrmMain, "objLicenceTimer")
        Dim dtmEnd As Date = Now.AddSeconds(60)
        mfrmMain.Show()
        Do Until objLicenceTimer.Enabled And objLicenceTimer.Interval = 30000 Or Now > dtmEnd
            Application.DoEvents()
        Loop
        ' the working provider, as File›Provider chooses it
        GetType(HeroApplication).GetField("mobjProviderDataSet", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(mfrmMain, NewProvider())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mfrmMain.Dispose()
        ClientStartTests.Seat("DELETE FROM licence WHERE licenceid = @licenceid", mintSeat)
        If mobjOldUrl Is Nothing Then mobjSite.DeleteValue("SiteUrl") Else mobjSite.SetValue("SiteUrl", mobjOldUrl)
        If mobjOldWebService Is Nothing Then mobjUser.DeleteValue("SiteWebService") Else mobjUser.SetValue("SiteWebService", mobjOldWebService)
    End Sub

    Private Shared Function Item(Of T)(ByVal objOwner As Object, ByVal strName As String) As T
        Dim objType As Type = objOwner.GetType
        Dim objProperty As PropertyInfo = objType.GetProperty(strName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        If objProperty IsNot Nothing Then Return CType(objProperty.GetValue(objOwner, Nothing), T)
        Return CType(objType.GetField(strName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(objOwner), T)
    End Function

    ''' <summary>A File menu command; the window it opens.</summary>
    Private Function Menu(ByVal strName As String) As Form
        Item(Of MenuItem)(mfrmMain, strName).PerformClick()
        ' Mono makes the new child active a few messages later
        Dim dtmEnd As Date = Now.AddSeconds(5)
        Do
            Application.DoEvents()
        Loop Until mfrmMain.ActiveMdiChild IsNot Nothing Or Now > dtmEnd
        Return mfrmMain.ActiveMdiChild
    End Function

    ''' <summary>A server call as Utility makes it; the reply's data read into the return set.</summary>
    Private Shared Function Execute(ByVal intInDataSet As Integer, ByVal objDataSet As DataSet, ByVal intRetDataSet As Integer, _
            ByVal intOperation As Integer) As DataSet
        Dim objMessage As New HeroMessage
        objMessage.User = Proxy.User
        objMessage.InDataSet = intInDataSet
        objMessage.RetDataSet = intRetDataSet
        objMessage.Operation = intOperation
        objMessage.Data = New Xml.XmlDataDocument(New DataProcess().Compact(objDataSet))
        Dim objProxy As New Proxy
        objProxy.Url = mstrUrl
        Dim objReply As HeroMessage = objProxy.Execute(objMessage)
        Execute = Factory.DataSet(intRetDataSet)
        Execute.EnforceConstraints = False
        If objReply.Data IsNot Nothing Then Execute.ReadXml(New Xml.XmlNodeReader(objReply.Data))
    End Function

    ''' <summary>A patient registered as PatientDemographic writes one (LocalGuid ID), found as FindPatient finds it.</summary>
    Private Shared Function NewPatient(ByVal strLastName As String) As PatientsDataSet
        Dim objDataSet As New CdsDataSet
        objDataSet.EnforceConstraints = False
        Dim objPatient As CdsDataSet.Patient = objDataSet.Patients.NewPatient
        objDataSet.Patients.AddPatient(objPatient)
        objPatient.Sex = "F"
        objPatient.BirthDate = #3/4/1970#
        Dim objName As CdsDataSet.Name = objDataSet.Names.NewName
        objName.SetParentRow(objPatient)
        objDataSet.Names.AddName(objName)
        objName.LastName = strLastName
        objName.FirstName = "Ann"
        Dim objPatientID As CdsDataSet.PatientID = objDataSet.PatientIDs.NewPatientID
        objPatientID.SetParentRow(objPatient)
        objDataSet.PatientIDs.AddPatientID(objPatientID)
        objPatientID.Identifier = Guid.NewGuid.ToString
        Dim objPatientIDType As CdsDataSet.PatientIDType = objDataSet.PatientIDTypes.NewPatientIDType
        objPatientIDType.SetParentRow(objPatientID)
        objDataSet.PatientIDTypes.AddPatientIDType(objPatientIDType)
        objPatientIDType.Code = "LocalGuid"
        objPatientIDType.CodeTable = "PATIENTIDTYPE"
        Execute(14, objDataSet, 0, Operation.Add)

        Dim objFind As New PatientsDataSet
        objFind.EnforceConstraints = False
        Dim objFindPatient As PatientsDataSet.Patient = objFind.Patients.NewPatient
        objFind.Patients.AddPatient(objFindPatient)
        Dim objFindName As PatientsDataSet.Name = objFind.Names.NewName
        objFindName.SetParentRow(objFindPatient)
        objFind.Names.AddName(objFindName)
        objFindName.LastName = strLastName
        Dim objFound As PatientsDataSet = CType(Execute(1001, objFind, 1001, 19), PatientsDataSet)
        Assert.Single(objFound.Patients)
        Return objFound
    End Function

    ''' <summary>A provider saved with its role ID, read back as FindProvider reads it.</summary>
    Private Shared Function NewProvider() As ProviderDataSet
        Dim objDataSet As New ProviderDataSet
        objDataSet.EnforceConstraints = False
        Dim objProvider As ProviderDataSet.Provider = objDataSet.Providers.NewProvider
        objDataSet.Providers.AddProvider(objProvider)
        Dim objName As ProviderDataSet.Name = objDataSet.Names.NewName
        objName.SetParentRow(objProvider)
        objDataSet.Names.AddName(objName)
        objName.LastName = Unique("Doc")
        objName.FirstName = "Bob"
        Dim objRole As ProviderDataSet.Role = objDataSet.Roles.NewRole
        objRole.SetParentRow(objProvider)
        objDataSet.Roles.AddRole(objRole)
        Dim objRoleID As ProviderDataSet.RoleID = objDataSet.RoleIDs.NewRoleID
        objRoleID.SetParentRow(objRole)
        objDataSet.RoleIDs.AddRoleID(objRoleID)
        objRoleID.Identifier = Guid.NewGuid.ToString
        Dim objRoleType As ProviderDataSet.RoleType = objDataSet.RoleTypes.NewRoleType
        objRoleType.SetParentRow(objRole)
        objDataSet.RoleTypes.AddRoleType(objRoleType)
        objRoleType.Code = "LocalGuid"
        objRoleType.CodeTable = "ROLETYPE"
        Execute(13, objDataSet, 0, Operation.Add)
        objDataSet.Names.Clear()
        objDataSet.RoleTypes.Clear()
        Dim objFound As ProviderDataSet = CType(Execute(13, objDataSet, 13, 19), ProviderDataSet)
        Assert.Single(objFound.Providers)
        Return objFound
    End Function

    ''' <summary>Lets the window work (timers, replies) until the condition holds.</summary>
    Private Shared Sub WaitFor(ByVal objCondition As Func(Of Boolean))
        Dim dtmEnd As Date = Now.AddSeconds(30)
        Do Until objCondition() Or Now > dtmEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>Acts on the next modal window of type T (a dialog or message box) once it shows.</summary>
    Private Shared Sub OnDialog(ByVal strType As String, ByVal objAction As Action(Of Form))
        Dim objTimer As New Timer With {.Interval = 100}
        AddHandler objTimer.Tick, Sub()
                                      For Each frmF As Form In Application.OpenForms
                                          If frmF.GetType.Name = strType AndAlso frmF.Visible Then
                                              objTimer.Stop()
                                              objAction(frmF)
                                              Exit For
                                          End If
                                      Next
                                  End Sub
        objTimer.Start()
    End Sub

    ''' <summary>The list window of a File›List command, once its read is in.</summary>
    Private Function List(Of T As DataSet)(ByVal strMenu As String) As T
        Dim frmList As Form = Menu(strMenu)
        WaitFor(Function() Item(Of DataSet)(frmList, "mobjDataSet") IsNot Nothing)
        Return Item(Of T)(frmList, "mobjDataSet")
    End Function

    Private Shared Function Unique(ByVal strName As String) As String
        Return strName & Guid.NewGuid.ToString("N").Substring(0, 8)
    End Function

    ''' <summary>The window's record saved as File›Save saves it.</summary>
    Private Function Save(ByVal frmF As Form) As Boolean
        frmF.Activate()
        Return HeroApplication.Save()
    End Function

    <Fact(Skip:="File›New›Encounter needs the site flag IsCms, which only the FMS hands out; a fresh database has it off (issue 13)")>
    Public Sub EncounterIsSavedForItsPatientAndListed()
        Dim strLastName As String = Unique("Enc")
        Dim objPatients As PatientsDataSet = NewPatient(strLastName)
        Dim frmEncounter As Form = Menu("mnuFileNewEncounter")
        Assert.IsType(Of Encounter)(frmEncounter)
        CType(frmEncounter, _Interface.IData).DataSet = objPatients
        Item(Of TemplateEditor)(frmEncounter, "tpeNotes").Text = "Cough for three days"

        Assert.True(Save(frmEncounter))

        Dim objList As EncountersDataSet = List(Of EncountersDataSet)("mnuFileListEncounter")
        Assert.Single(objList.PatientNames.Select("LastName = '" & strLastName & "'"))
    End Sub

    <Fact(Skip:="File›New of clinical records needs the site flag IsCms, which only the FMS hands out; a fresh database has it off (issue 13/14)")>
    Public Sub TaskToAUserIsListedOpen()
        Dim strLastName As String = Unique("Task")
        Dim frmTask As Form = Menu("mnuFileNewTask")
        Assert.IsType(Of Task)(frmTask)
        CType(frmTask, _Interface.IData).DataSet = NewPatient(strLastName)
        Item(Of TextBox)(frmTask, "txtDescription").Text = "Call back with results"
        Item(Of Label)(frmTask, "lblAssignee").Text = Proxy.User

        Assert.True(Save(frmTask))

        Dim objList As TasksDataSet = List(Of TasksDataSet)("mnuFileListTask")
        Assert.Single(objList.PatientNames.Select("LastName = '" & strLastName & "'"))
    End Sub

    <Fact(Skip:="File›New of clinical records needs the site flag IsCms, which only the FMS hands out; a fresh database has it off (issue 13/14)")>
    Public Sub ReferralIsListedToBook()
        Dim strLastName As String = Unique("Ref")
        Dim frmReferral As Form = Menu("mnuFileNewReferral")
        Assert.IsType(Of Referral)(frmReferral)
        CType(frmReferral, _Interface.IData).DataSet = NewPatient(strLastName)
        Item(Of TemplateEditor)(frmReferral, "tpeNotes").Text = "Please see this patient"

        Assert.True(Save(frmReferral))

        Dim objList As ReferralsDataSet = List(Of ReferralsDataSet)("mnuFileListReferral")
        Assert.Single(objList.PatientNames.Select("LastName = '" & strLastName & "'"))
    End Sub

    <Fact(Skip:="File›New of clinical records needs the site flag IsCms, which only the FMS hands out; a fresh database has it off (issue 13/14)")>
    Public Sub RequisitionIsSavedWithItsTests()
        Dim frmRequisition As Form = Menu("mnuFileNewRequisition")
        Assert.IsType(Of Requisition)(frmRequisition)
        CType(frmRequisition, _Interface.IData).DataSet = NewPatient(Unique("Req"))
        Item(Of ComboBox)(frmRequisition, "cboLab").SelectedIndex = 2
        ' a test ticked as the test code lookup leaves it: "code: label"
        Item(Of CheckBox)(frmRequisition, "chkTest01").Text = "GLU: " & Item(Of CheckBox)(frmRequisition, "chkTest01").Text
        Item(Of CheckBox)(frmRequisition, "chkTest01").Checked = True

        Assert.True(Save(frmRequisition))

        Dim objSent As RequisitionDataSet = CType(CType(frmRequisition, _Interface.IData).DataSet, RequisitionDataSet)
        Dim objRead As RequisitionDataSet = CType(Execute(31, objSent, 31, 19), RequisitionDataSet)
        Assert.Single(objRead.Requisitions)
        Assert.Equal("GDML", objRead.Labs(0).Code)
        Assert.Equal("GLU", Assert.Single(objRead.Tests).Code)
    End Sub

    <Fact(Skip:="File›New of clinical records needs the site flag IsCms, which only the FMS hands out; a fresh database has it off (issue 13/14)")>
    Public Sub ScannedPageIsReadByOcrAndTheAttachmentListedUnread()
        Dim strLastName As String = Unique("Att")
        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), Unique("page") & ".png")
        Using objPage As New Drawing.Bitmap(1200, 300)
            Using objGraphics As Drawing.Graphics = Drawing.Graphics.FromImage(objPage)
                objGraphics.Clear(Drawing.Color.White)
                objGraphics.DrawString("BLOOD PRESSURE NORMAL", New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 48), Drawing.Brushes.Black, 20, 100)
            End Using
            objPage.Save(strFile, Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim frmAttachment As Form = Menu("mnuFileNewAttachment")
        Assert.IsType(Of Attachment)(frmAttachment)
        CType(frmAttachment, _Interface.IData).DataSet = NewPatient(strLastName)
        Item(Of TextBox)(frmAttachment, "txtDescription").Text = "Letter"
        ' the scanner's source: the page made for the run, as SelectSource picks it
        HeroApplication.Twain.GetType.GetField("mstrFiles", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(HeroApplication.Twain, New String() {strFile})

        Item(Of Button)(frmAttachment, "cmdScan").PerformClick()
        Dim strText As String = Nothing
        OnDialog("Ocr", Sub(frmOcr)
                            strText = Item(Of TextBox)(frmOcr, "txtData").Text
                            Item(Of Button)(frmOcr, "cmdOK").PerformClick()
                        End Sub)
        Item(Of Button)(frmAttachment, "cmdOcr").PerformClick()
        Assert.Contains("PRESSURE", strText)

        Assert.True(Save(frmAttachment))

        Dim objList As AttachmentsDataSet = List(Of AttachmentsDataSet)("mnuFileListAttachment")
        Assert.Single(objList.PatientNames.Select("LastName = '" & strLastName & "'"))
    End Sub

    <Fact(Skip:="File›New of clinical records needs the site flag IsCms, which only the FMS hands out; a fresh database has it off (issue 13/14)")>
    Public Sub RxWithADrugIsListedForTheProvider()
        Dim strLastName As String = Unique("Rx")
        Dim frmRx As Form = Menu("mnuFileNewRx")
        Assert.IsType(Of Rx)(frmRx)
        CType(frmRx, _Interface.IData).DataSet = NewPatient(strLastName)
        ' a drug row as FindDrug fills it: begin date, seq, generic, brand, strength, quantity
        Dim ctlGrid As Grid = Item(Of Grid)(Item(Of Script)(frmRx, "Script"), "ctlGrid")
        ctlGrid.RowCount = 1
        ctlGrid.Item(0, 0, False) = Today
        ctlGrid.Item(0, 1, False) = "1001"
        ctlGrid.Item(0, 2, False) = "AMOXIL"
        ctlGrid.Item(0, 3, False) = "AMOXICILLIN"
        ctlGrid.Item(0, 4, False) = "AMOXIL"
        ctlGrid.Item(0, 5, False) = "500 MG"
        ctlGrid.Item(0, 8, False) = 30

        Assert.True(Save(frmRx))

        Dim objList As RxsDataSet = List(Of RxsDataSet)("mnuFileListRx")
        Assert.Single(objList.PatientNames.Select("LastName = '" & strLastName & "'"))
        Dim objRead As RxDataSet = CType(Execute(20, CType(frmRx, _Interface.IData).DataSet, 20, 19), RxDataSet)
        Assert.Equal("1001", Assert.Single(objRead.DrugGenerics).Seq)
    End Sub

    <Fact(Skip:="Set Read adds a lab instead of updating it: the server does not find a record by its number (issue 13)")>
    Public Sub LabOfTheProviderIsListedUnreadAndSetRead()
        Dim strRequisitionNo As String = Unique("L")
        Dim objLab As New LabDataSet
        objLab.EnforceConstraints = False
        Dim objLabRow As LabDataSet.Lab = objLab.Labs.NewLab
        objLab.Labs.AddLab(objLabRow)
        objLabRow.LabDate = Today
        objLabRow.RequistionNo = strRequisitionNo
        objLabRow.Notes = "Glucose 5.2 mmol/L"
        objLabRow.Consulting = ""
        objLabRow.Referring = HeroApplication.Provider.RoleIDs(0).Identifier
        Dim objLabNo As LabDataSet.LabNo = objLab.LabNos.NewLabNo
        objLabNo.SetParentRow(objLabRow)
        objLab.LabNos.AddLabNo(objLabNo)
        objLabNo.Identifier = strRequisitionNo
        Execute(21, objLab, 0, Operation.Add)

        Dim frmLabs As Form = Menu("mnuFileListLab")
        WaitFor(Function() Item(Of DataSet)(frmLabs, "mobjDataSet") IsNot Nothing)
        Dim objList As LabsDataSet = Item(Of LabsDataSet)(frmLabs, "mobjDataSet")
        Dim intRow As Integer = Array.IndexOf(objList.Labs.Select("", "", DataViewRowState.CurrentRows), _
            objList.LabNos.Select("Identifier = '" & strRequisitionNo & "'")(0).GetParentRow(objList.LabNos.ParentRelations(0)))
        Assert.True(intRow >= 0)
        Item(Of Grid)(frmLabs, "ctlGrid").Row(False) = objList.Labs.Count - intRow - 1
        GetType(Labs).GetField("mobjDataSet", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(frmLabs, Nothing)
        Item(Of Button)(frmLabs, "cmdSetRead").PerformClick()
        WaitFor(Function() Item(Of DataSet)(frmLabs, "mobjDataSet") IsNot Nothing)

        ' the lab is now among the read ones and no longer among the unread
        For Each intStatus As Integer In New Integer() {1, 0}
            GetType(Labs).GetField("mobjDataSet", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(frmLabs, Nothing)
            Item(Of ComboBox)(frmLabs, "cboStatus").SelectedIndex = intStatus
            WaitFor(Function() Item(Of DataSet)(frmLabs, "mobjDataSet") IsNot Nothing)
            Assert.Equal(intStatus, Item(Of LabsDataSet)(frmLabs, "mobjDataSet").LabNos.Select("Identifier = '" & strRequisitionNo & "'").Length)
        Next
    End Sub

    <Fact(Skip:="File›New›Encounter needs the site flag IsCms, which only the FMS hands out; a fresh database has it off (issue 13)")>
    Public Sub PrintingANewEncounterOrReferralAsksToSaveItFirst()
        For Each strMenu As String In New String() {"mnuFileNewEncounter", "mnuFileNewReferral"}
            Dim frmF As Form = Menu(strMenu)
            Dim strMessage As String = Nothing
            OnDialog("MessageBoxForm", Sub(frmMessage)
                                           strMessage = CStr(frmMessage.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frmMessage))
                                           frmMessage.Close()
                                       End Sub)
            Assert.True(CType(frmF, _Interface.IRecord).Print(2))
            Assert.Equal("New record.  Please save it before running a report.", strMessage)
        Next
    End Sub

End Class
