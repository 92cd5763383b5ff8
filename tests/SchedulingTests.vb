Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports HeroClass
Imports PelreNex

''' <summary>
''' Scheduling from the main window as Sub Main starts it, against the test host: appointments booked, saved
''' again and found for patients and providers made for the run, with a referring provider, recurring, or in a free slot
''' (F9); the Appointments day view with the slots of the provider's schedule, its options and print; the month view;
''' the Schedule tab; the patient chart's Appointment tab.
''' </summary>
Public Class SchedulingTests
    Implements IClassFixture(Of ServerHost), IDisposable

    Private ReadOnly mobjClientSite As ClientSite
    Private ReadOnly mstrRun As String = Guid.NewGuid.ToString("N").Substring(0, 8)
    Private ReadOnly mfrmMain As HeroApplication
    Private ReadOnly mintSeat As Integer
    ''' <summary>What a modal window (a find dialog) is given; see Watch.</summary>
    Private mobjAnswer As Func(Of Form, Boolean) = Function(frmF) False
    Private ReadOnly mcolMessages As New List(Of String)
    Private WithEvents mobjWatch As New Timer With {.Interval = 200}

    ''' <summary>The main window as Sub Main starts it, on the seat an administrator grants (README).</summary>
    Public Sub New(ByVal objHost As ServerHost)
        mobjClientSite = New ClientSite(objHost.Url)
        mintSeat = ClientStartTests.Seat("INSERT INTO licence (""user"", machine) VALUES (@user, @machine) RETURNING licenceid")
        mobjWatch.Start()
        mfrmMain = ShowMain()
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

    ''' <summary>
    ''' Answers the modal windows as a user would: a message box is read into mcolMessages and answered Yes (or OK),
    ''' any other modal window is handed to mobjAnswer.
    ''' </summary>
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

    ''' <summary>A control or member of a window by its name (the designer's Friend WithEvents, a private field).</summary>
    ''' <summary>A main window command, and the window it opens once Mono has made it active.</summary>
    Private Function Menu(ByVal strName As String) As Form
        Return ClientMembers.Menu(mfrmMain, strName)
    End Function

    ''' <summary>The record command Save on a window: its changes written, and no message shown.</summary>
    Private Function Save(ByVal frmF As Form) As Boolean
        Dim intMessages As Integer = mcolMessages.Count
        With CType(frmF, _Interface.IRecord)
            Return .Compare() AndAlso .Save() And mcolMessages.Count = intMessages
        End With
    End Function

    ''' <summary>A message as the client's Utility sends it.</summary>
    Private Shared Function Execute(ByVal intInDataSet As Integer, ByVal objDataSet As DataSet, ByVal intRetDataSet As Integer, ByVal intOperation As Integer) As HeroMessage
        Dim objMessage As New HeroMessage
        objMessage.User = Proxy.User
        objMessage.InDataSet = intInDataSet
        objMessage.RetDataSet = intRetDataSet
        objMessage.Operation = intOperation
        objMessage.Data = New Xml.XmlDataDocument(New DataProcess().Compact(objDataSet))
        Return New Proxy().Execute(objMessage)
    End Function

    Private Shared Function Read(Of T As {DataSet, New})(ByVal intDataSet As Integer, ByVal objDataSet As DataSet) As T
        Dim objRead As New T
        objRead.EnforceConstraints = False
        objRead.ReadXml(New Xml.XmlNodeReader(Execute(intDataSet, objDataSet, intDataSet, 19).Data))
        Return objRead
    End Function

    ''' <summary>A patient as the patient chart saves it (WriteExecute 14), found again as FindPatient finds it.</summary>
    Private Function NewPatient(ByVal strLastName As String) As PatientsDataSet
        Dim objDataSet As New CdsDataSet
        objDataSet.EnforceConstraints = False
        Dim objPatient As CdsDataSet.Patient = objDataSet.Patients.NewPatient
        objDataSet.Patients.AddPatient(objPatient)
        objPatient.BirthDate = #3/4/1970#
        Dim objPatientID As CdsDataSet.PatientID = objDataSet.PatientIDs.NewPatientID
        objPatientID.SetParentRow(objPatient)
        objDataSet.PatientIDs.AddPatientID(objPatientID)
        objPatientID.Identifier = Guid.NewGuid.ToString
        Dim objPatientIDType As CdsDataSet.PatientIDType = objDataSet.PatientIDTypes.NewPatientIDType
        objPatientIDType.SetParentRow(objPatientID)
        objDataSet.PatientIDTypes.AddPatientIDType(objPatientIDType)
        objPatientIDType.Code = "LocalGuid"
        Dim objHealthNo As CdsDataSet.PatientID = objDataSet.PatientIDs.NewPatientID
        objHealthNo.SetParentRow(objPatient) : objDataSet.PatientIDs.AddPatientID(objHealthNo)
        objHealthNo.Identifier = CStr(1000000000L + New Random().Next(1, 99999999)) : objHealthNo.Version = "AB"
        Dim objHealthNoType As CdsDataSet.PatientIDType = objDataSet.PatientIDTypes.NewPatientIDType
        objHealthNoType.SetParentRow(objHealthNo) : objDataSet.PatientIDTypes.AddPatientIDType(objHealthNoType)
        objHealthNoType.Code = "HealthNo"
        Dim objName As CdsDataSet.Name = objDataSet.Names.NewName
        objName.SetParentRow(objPatient)
        objDataSet.Names.AddName(objName)
        objName.LastName = strLastName & mstrRun
        objName.FirstName = "Ann"
        Execute(14, objDataSet, 14, 0)

        Dim objFind As New PatientsDataSet
        objFind.EnforceConstraints = False
        Dim objFindPatient As PatientsDataSet.Patient = objFind.Patients.NewPatient
        objFind.Patients.AddPatient(objFindPatient)
        Dim objFindID As PatientsDataSet.PatientID = objFind.PatientIDs.NewPatientID
        objFindID.SetParentRow(objFindPatient)
        objFind.PatientIDs.AddPatientID(objFindID)
        objFindID.Identifier = objPatientID.Identifier
        Return Read(Of PatientsDataSet)(1001, objFind)
    End Function

    ''' <summary>
    ''' A provider as the provider form saves it (WriteExecute 13), with a schedule of 15 minute slots from each of
    ''' dtmSchedules to an hour later, read back as FindProvider reads it.
    ''' </summary>
    Private Function NewProvider(ByVal strLastName As String, ByVal ParamArray dtmSchedules() As Date) As ProviderDataSet
        Dim objDataSet As New ProviderDataSet
        objDataSet.EnforceConstraints = False
        Dim objProvider As ProviderDataSet.Provider = objDataSet.Providers.NewProvider
        objDataSet.Providers.AddProvider(objProvider)
        Dim objName As ProviderDataSet.Name = objDataSet.Names.NewName
        objName.SetParentRow(objProvider)
        objDataSet.Names.AddName(objName)
        objName.LastName = strLastName & mstrRun
        objName.FirstName = "Dr"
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
        objRoleType.Code = IIf(strLastName = "Referring", "REF", "GP")
        For Each dtmSchedule As Date In dtmSchedules
            Dim objSchedule As ProviderDataSet.Schedule = objDataSet.Schedules.NewSchedule
            objSchedule.SetParentRow(objProvider)
            objDataSet.Schedules.AddSchedule(objSchedule)
            objSchedule.BegDate = dtmSchedule
            objSchedule.EndDate = dtmSchedule.AddHours(1)
            objSchedule.Duration = 15
            objSchedule.DefaultDuration = 15
            objSchedule.OverBook = 100
            Dim objScheduleType As ProviderDataSet.ScheduleType = objDataSet.ScheduleTypes.NewScheduleType
            objScheduleType.SetParentRow(objSchedule)
            objDataSet.ScheduleTypes.AddScheduleType(objScheduleType)
            objScheduleType.Code = ""
        Next
        Execute(13, objDataSet, 13, 0)

        Dim objFind As New ProviderDataSet
        objFind.EnforceConstraints = False
        Dim objFindProvider As ProviderDataSet.Provider = objFind.Providers.NewProvider
        objFind.Providers.AddProvider(objFindProvider)
        Dim objFindRole As ProviderDataSet.Role = objFind.Roles.NewRole
        objFindRole.SetParentRow(objFindProvider)
        objFind.Roles.AddRole(objFindRole)
        Dim objFindRoleID As ProviderDataSet.RoleID = objFind.RoleIDs.NewRoleID
        objFindRoleID.SetParentRow(objFindRole)
        objFind.RoleIDs.AddRoleID(objFindRoleID)
        objFindRoleID.Identifier = objRoleID.Identifier
        Return Read(Of ProviderDataSet)(13, objFind)
    End Function

    ''' <summary>
    ''' File›New›Appointment from a window that is not a patient's: the patient handed in, the provider, time and duration
    ''' set as their pickers do, and Save.
    ''' </summary>
    Private Function Book(ByVal objPatient As PatientsDataSet, ByVal objProvider As ProviderDataSet, ByVal dtmDate As Date, _
            ByVal intDuration As Integer) As Appointment
        Dim frmAppointment As Appointment = CType(Menu("mnuFileNewAppointment"), Appointment)
        CType(frmAppointment, _Interface.IData).DataSet = objPatient
        frmAppointment.ProviderDataSet = objProvider
        frmAppointment._Date = dtmDate
        frmAppointment.Duration = intDuration
        Assert.True(Save(frmAppointment), String.Join(" | ", mcolMessages))
        Return frmAppointment
    End Function

    ''' <summary>File›Open›Appointment from the active window: FindAppointment searches its patient's appointments and opens the one found
    ''' in row intRow.</summary>
    Private Function OpenAppointment(ByRef intFound As Integer, Optional ByVal intRow As Integer = 0) As Appointment
        Dim intRows As Integer = -1
        mobjAnswer = Function(frmF)
                         If Not TypeOf frmF Is FindAppointment OrElse Member(Of AppointmentsDataSet)(frmF, "mobjDataSet") Is Nothing Then Return False
                         intRows = Member(Of Grid)(frmF, "ctlGrid").RowCount
                         Member(Of Grid)(frmF, "ctlGrid").Row = intRow
                         Member(Of Button)(frmF, "cmdOK").PerformClick()
                         Return True
                     End Function
        Dim frmOpen As Form = Menu("mnuFileOpenAppointment")
        intFound = intRows
        Return TryCast(frmOpen, Appointment)
    End Function

    ''' <summary>The next FindProvider shown finds the provider by its number, and OK takes it.</summary>
    Private Sub PickProvider(ByVal objProvider As ProviderDataSet)
        mobjAnswer = Function(frmF)
                         If Not TypeOf frmF Is FindProvider Then Return False
                         Member(Of TextBox)(frmF, "txtLastName").Text = ""
                         Member(Of TextBox)(frmF, "txtProviderNo").Text = objProvider.RoleIDs(0).Identifier
                         Member(Of Button)(frmF, "cmdFind").PerformClick()
                         Member(Of Button)(frmF, "cmdOK").PerformClick()
                         Return True
                     End Function
    End Sub

    ''' <summary>File›Provider: the provider picked becomes the main window's provider.</summary>
    Private Sub ChooseProvider(ByVal objProvider As ProviderDataSet)
        PickProvider(objProvider)
        Member(Of MenuItem)(mfrmMain, "mnuFileProvider").PerformClick()
        Assert.Equal(objProvider.RoleIDs(0).Identifier, HeroApplication.Provider.RoleIDs(0).Identifier)
    End Sub

    ''' <summary>Enter on a grid's cell as a user presses it: a slot opened, or a lookup cell's list shown and strCode chosen in it.</summary>
    Private Sub Open(ByVal ctlGrid As Grid, ByVal intRow As Integer, ByVal intCol As Integer, Optional ByVal strCode As String = Nothing)
        Dim ctlFlexGrid As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(ctlGrid, "ctlFlexGrid")
        mobjAnswer = Function(frmF)
                         If Not TypeOf frmF Is LookUp Then Return False
                         Dim ctlLookUp As Grid = Member(Of Grid)(frmF, "ctlGrid")
                         For intIndex As Integer = 0 To ctlLookUp.RowCount - 1
                             If CStr(ctlLookUp.Item(intIndex, 0, False)) = strCode Then ctlLookUp.Row = intIndex
                         Next
                         Member(Of Button)(frmF, "cmdOK").PerformClick()
                         Return True
                     End Function
        ctlGrid.Row = intRow
        For intIndex As Integer = 0 To ctlFlexGrid.Cols.Count - 1
            If ctlFlexGrid.Cols(intIndex).Name = CStr(intCol) Then ctlGrid.Col = intIndex
        Next
        GetType(Grid).GetMethod("OpenExecute", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ctlGrid, Nothing)
    End Sub

    ''' <summary>The bills in the site's database whose patient has this LocalGuid.</summary>
    Private Const Bills As String = "SELECT count(*) FROM invoice JOIN patient USING (invoiceid) JOIN patientid USING (patientid) " & _
        "WHERE patientid.identifier = @value"
    ''' <summary>The rows of the provider with this role id or last name: "names roles roletypes roleidtypes schedules".</summary>
    Private Const ProviderRows As String = "SELECT concat_ws(' ', (SELECT count(*) FROM name WHERE providerid = p.providerid), " & _
        "(SELECT count(*) FROM role WHERE providerid = p.providerid), (SELECT count(*) FROM role JOIN roletype USING (roleid) " & _
        "WHERE providerid = p.providerid), (SELECT count(*) FROM role JOIN roleid USING (roleid) JOIN roleidtype USING (roleidid) " & _
        "WHERE providerid = p.providerid), (SELECT count(*) FROM schedule WHERE providerid = p.providerid)) FROM provider p " & _
        "WHERE providerid IN (SELECT providerid FROM role JOIN roleid USING (roleid) WHERE identifier = @value " & _
        "UNION SELECT providerid FROM name WHERE lastname = @value)"

    ''' <summary>What the site's database answers to strSql (Bills, ProviderRows) for the text @value.</summary>
    Private Shared Function Database(ByVal strSql As String, ByVal strValue As String) As String
        Using objConnection As New Npgsql.NpgsqlConnection("Host=localhost;Username=hero;Password=hero;Database=herocms"), _
              objCommand As New Npgsql.NpgsqlCommand(strSql, objConnection)
            objConnection.Open()
            objCommand.Parameters.AddWithValue("value", strValue)
            Return CStr(objCommand.ExecuteScalar)
        End Using
    End Function

    <Fact>
    Public Sub AppointmentsAreBookedSavedAgainAndFound()
        Dim dtmDate As Date = Today.AddDays(1).AddHours(9.5)
        Dim objProvider As ProviderDataSet = NewProvider("Booking")
        Dim frmOther As Appointment = Book(NewPatient("Other"), NewProvider("Other"), dtmDate, 30)
        frmOther.Close()

        Dim frmAppointment As Appointment = Book(NewPatient("Booked"), objProvider, dtmDate, 15)
        frmAppointment.Duration = 20
        ' a type made in the code editor that the type look up's New opens, then picked in the look up
        HeroApplication.NewCode(New HeroControl.LookUpInfo With {.Name = "Type", .CodeTable = "APPTTYPE", .DataSet = 23})
        Dim frmType As Form = mfrmMain.ActiveMdiChild
        Member(Of TextBox)(frmType, "txtCode").Text = "T" & mstrRun
        Member(Of TextBox)(frmType, "txtDescription").Text = "Visit " & mstrRun
        Assert.True(Save(frmType), String.Join(" | ", mcolMessages))
        frmType.Close()
        mobjAnswer = Function(frmF)
                         If Not TypeOf frmF Is LookUpCode Then Return False
                         Member(Of TextBox)(frmF, "txtCode").Text = "T" & mstrRun
                         Member(Of Button)(frmF, "cmdFind").PerformClick()
                         WaitFor(Function() Member(Of Grid)(frmF, "ctlGrid").RowCount > 0)
                         Member(Of Button)(frmF, "cmdOK").PerformClick()
                         Return True
                     End Function
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Member(Of TextBox)(frmAppointment, "txtType"), New Object() {EventArgs.Empty})
        Assert.True(Save(frmAppointment), String.Join(" | ", mcolMessages))

        Dim intFound As Integer
        Dim frmOpen As Appointment = OpenAppointment(intFound)
        Assert.Equal(1, intFound)
        Assert.NotSame(frmAppointment, frmOpen)
        Dim objRead As AppointmentDataSet = CType(CType(frmOpen, _Interface.IData).DataSet, AppointmentDataSet)
        Assert.Equal(dtmDate, objRead.Appointments(0).BegDate)
        Assert.Equal(20, frmOpen.Duration)
        Assert.Equal("Booked" & mstrRun, objRead.PatientNames(0).LastName)
        Assert.Equal("Visit " & mstrRun, objRead.Types(0).Description)
        Assert.StartsWith("Booking" & mstrRun & ", Dr", Member(Of Label)(frmOpen, "lblProvider").Text)
        ' its patient as at booking: the birth date and health number of the patient its LocalGuid names
        Assert.Matches("^Booked" & mstrRun & ", Ann - .*1970.* - 1\d{9}$", Member(Of Label)(frmOpen, "lblPatient").Text)
        Assert.Equal(Member(Of Label)(frmAppointment, "lblPatient").Text, Member(Of Label)(frmOpen, "lblPatient").Text)
        Assert.False(CType(frmOpen, _Interface.IRecord).Compare())
    End Sub

    <Fact>
    Public Sub AnAppointmentWithAReferringProviderRecursWeekly()
        Dim objReferring As ProviderDataSet = NewProvider("Referring")
        Dim dtmDate As Date = Today.AddDays(1).AddHours(11)
        Dim frmAppointment As Appointment = Book(NewPatient("Recur"), NewProvider("Recur"), dtmDate, 15)

        ' Referring: FindProvider finds the referring provider by number
        PickProvider(objReferring)
        Member(Of Button)(frmAppointment, "cmdRefering").PerformClick()
        Assert.True(Save(frmAppointment), String.Join(" | ", mcolMessages))

        ' the Recurrent button: twice more, a week apart
        mobjAnswer = Function(frmF)
                         If Not TypeOf frmF Is Recurrent Then Return False
                         Member(Of NumericUpDown)(frmF, "nudTimes").Value = 2
                         Member(Of Button)(frmF, "cmdOK").PerformClick()
                         Return True
                     End Function
        GetType(Appointment).GetMethod("tlbMain_ButtonClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frmAppointment, _
            {Nothing, New ToolBarButtonClickEventArgs(Member(Of ToolBarButton)(frmAppointment, "btnRecurrent"))})

        ' File›Open›Appointment: the copy a week on opens as an appointment of its own, with the referring provider
        Dim intFound As Integer
        Dim frmOpen As Appointment = OpenAppointment(intFound, 1)
        Assert.Equal(3, intFound)
        Assert.Single(CType(CType(frmOpen, _Interface.IData).DataSet, AppointmentDataSet).Appointments)
        Assert.Equal(dtmDate.AddDays(7), frmOpen._Date)
        Assert.StartsWith("Referring" & mstrRun & ", Dr", Member(Of Label)(frmOpen, "lblRefering").Text)
        Assert.Empty(mcolMessages)
    End Sub

    <Fact>
    Public Sub DayViewShowsTheScheduleSlotsBooksIntoOneBillsTheCompletedAndPrints()
        Dim dtmDay As Date = Today.AddDays(2)
        Dim objProvider As ProviderDataSet = NewProvider("Day", dtmDay.AddHours(9))
        Dim objPatient As PatientsDataSet = NewPatient("Day")
        ChooseProvider(objProvider)

        Dim frmList As Appointments = CType(Menu("mnuFileListAppointment"), Appointments)
        frmList._Date = dtmDay
        Dim ctlDay As DayView = Member(Of DayView)(frmList, "DayView")
        Dim ctlGrid As Grid = Member(Of Grid)(ctlDay, "ctlGrid")
        WaitFor(Function() ctlGrid.RowCount = 4)
        Assert.Equal(4, ctlGrid.RowCount)

        ' Enter on the 9:15 slot asks to book there; the new appointment takes the slot's time and the provider
        Open(ctlGrid, 1, 0)
        Assert.Equal("Add an appointment at this date and time?", Assert.Single(mcolMessages))
        Dim frmAppointment As Appointment = Assert.IsType(Of Appointment)(mfrmMain.ActiveMdiChild)
        Assert.Equal(dtmDay.AddHours(9.25), frmAppointment._Date)
        Assert.Equal(15, frmAppointment.Duration)
        CType(frmAppointment, _Interface.IData).DataSet = objPatient
        Assert.True(Save(frmAppointment), String.Join(" | ", mcolMessages))
        WaitFor(Function() CStr(ctlGrid.Item(1, 9)) = "Day" & mstrRun & ", A")
        Assert.Equal("Day" & mstrRun & ", A", CStr(ctlGrid.Item(1, 9)))
        ' read again with no status row, then with two: the appointment is listed once in its slot
        Dim objLocalGuid As DataRow = objPatient.PatientIDTypes.Select("Code = 'LocalGuid'")(0).GetParentRow(objPatient.PatientIDs.ChildRelations(0))
        For Each strSql As String In New String() {"DELETE FROM status WHERE appointmentid IN (SELECT appointmentid FROM patientid WHERE identifier = @value)", _
                "INSERT INTO status (appointmentid, code, codetable) SELECT appointmentid, code, 'APPTSTATUS' FROM patientid, " & _
                "(VALUES ('Confirmed'), ('Arrived')) AS v (code) WHERE identifier = @value"}
            Database(strSql, CType(objLocalGuid, PatientsDataSet.PatientID).Identifier)
            frmList._Date = dtmDay.AddDays(1)
            WaitFor(Function() ctlGrid.RowCount = 0)
            frmList._Date = dtmDay
            WaitFor(Function() ctlGrid.RowCount <> 0 And Not Member(Of Timer)(frmList, "objTimer").Enabled)
            Assert.Equal(New String() {"", "Day" & mstrRun & ", A", "", ""}, Enumerable.Range(0, ctlGrid.RowCount).Select(Function(intRow) CStr(ctlGrid.Item(intRow, 9))))
        Next

        ' the status chosen in the slot is written (op 11); auto-bill makes the completed appointment's bill (op 10)
        Open(ctlGrid, 1, 12, "Completed")
        WaitFor(Function() CStr(ctlGrid.Item(1, 12)) = "Completed" And Not Member(Of Timer)(frmList, "objTimer").Enabled)
        Assert.Equal("Completed", CStr(ctlGrid.Item(1, 12)))
        Member(Of Button)(frmList, "cmdBill").PerformClick()
        Assert.Equal("1", Database(Bills, CType(objLocalGuid, PatientsDataSet.PatientID).Identifier))
        ' the bill opened (File›Open›Bill) shows its patient with the birth date, health number and version, and its
        ' provider by name; it closes asking nothing
        Dim strInvoiceNo As String = Database("SELECT siteinvoiceno FROM invoiceno JOIN patient USING (invoiceid) " & _
            "JOIN patientid USING (patientid) WHERE patientid.identifier = @value", CType(objLocalGuid, PatientsDataSet.PatientID).Identifier)
        mobjAnswer = Function(frmF) AnswerFind(Of FindBill)(frmF, "txtInvoiceNo", strInvoiceNo)
        Dim frmBill As Form = Menu("mnuFileOpenBill")
        Dim ctlInvoice As Invoice = Member(Of Invoice)(frmBill, "Invoice")
        Assert.Matches("^Day" & mstrRun & ", Ann - .*1970.* - 1\d{9}$", Member(Of Label)(ctlInvoice, "lblPatient").Text)
        Assert.Equal("AB", Member(Of TextBox)(ctlInvoice, "txtVersion").Text)
        Assert.StartsWith("Day" & mstrRun & ", Dr", Member(Of Label)(ctlInvoice, "lblProvider").Text)
        mcolMessages.Clear()
        frmBill.Close()
        Assert.Empty(mcolMessages)
        ' the bill closed its appointment: the day view reads it Closed, and Auto-bill again makes no second bill
        Assert.True(WaitFor(Function() CStr(ctlGrid.Item(1, 12)) = "Closed"), "the billed appointment is not closed")
        Member(Of Button)(frmList, "cmdBill").PerformClick()
        Assert.Equal("1", Database(Bills, CType(objLocalGuid, PatientsDataSet.PatientID).Identifier))

        ' File›Print Preview of the day view: the day sheet (db/scheduling.sql) with the day's appointment
        mobjAnswer = Function(frmF)
                         If Not TypeOf frmF Is FindReport Then Return False
                         Member(Of TextBox)(frmF, "txtName").Text = "Appointments"
                         Member(Of Button)(frmF, "cmdFind").PerformClick()
                         Member(Of Button)(frmF, "cmdOK").PerformClick()
                         Return True
                     End Function
        frmList.Activate()
        Dim frmPreview As PrintPreview = Assert.IsType(Of PrintPreview)(Menu("mnuFilePrintPreview"))
        Dim strPathNFile As String = IO.Path.GetTempFileName()
        Call New DataDynamics.ActiveReports.Export.Text.TextExport().Export(DialogAnswers.Find(Of DataDynamics.ActiveReports.Viewer.Viewer)(frmPreview, "objViewer").Document, strPathNFile)
        Assert.Contains("Day" & mstrRun, IO.File.ReadAllText(strPathNFile))
        IO.File.Delete(strPathNFile)
    End Sub

    <Fact>
    Public Sub ScheduleDaysOverTheYearsEndComeInCalendarOrder()
        ' the schedule-day report's read (Appointments' FetchData) over the last day of a year and the first of the next
        Dim dtmDay As Date = New Date(Today.Year + 1, 12, 31)
        Dim objProvider As ProviderDataSet = NewProvider("Range", dtmDay.AddHours(9), dtmDay.AddDays(1).AddHours(9))
        Dim objDays As ScheduleDayDataSet = CType(DayView.ScheduleDayDataSet(objProvider, False, dtmDay, dtmDay.AddDays(1)), ScheduleDayDataSet)
        Assert.Equal(New Date() {dtmDay, dtmDay.AddDays(1)}, objDays.ScheduleDays.Cast(Of ScheduleDayDataSet.ScheduleDay).Select(Function(objDay) objDay._Date))
    End Sub

    <Fact>
    Public Sub AClosedStatusOpensTheBillWhoseSaveClosesTheAppointmentWhenTicked()
        Dim dtmDay As Date = Today.AddDays(4)
        Dim objProvider As ProviderDataSet = NewProvider("Close", dtmDay.AddHours(9))
        ChooseProvider(objProvider)
        Dim objTicked As PatientsDataSet = NewPatient("Ticked")
        Book(objTicked, objProvider, dtmDay.AddHours(9), 15).Close()
        Book(NewPatient("Unticked"), objProvider, dtmDay.AddHours(9.25), 15).Close()
        Dim frmList As Appointments = CType(Menu("mnuFileListAppointment"), Appointments)
        frmList._Date = dtmDay
        Dim ctlGrid As Grid = Member(Of Grid)(Member(Of DayView)(frmList, "DayView"), "ctlGrid")
        Assert.True(WaitFor(Function() CStr(ctlGrid.Item(1, 9)) = "Unticked" & mstrRun & ", A"), "the appointments are not shown")
        Dim strStatus As String = CStr(ctlGrid.Item(1, 12))

        ' Closed in a slot's status cell opens the Bill window of its patient with Close Appointment ticked; the bill is
        ' saved with an item, first for the second appointment with the box unticked
        For Each intRow As Integer In {1, 0}
            Open(ctlGrid, intRow, 12, "Closed")
            Dim frmBill As Bill = Assert.IsType(Of Bill)(mfrmMain.ActiveMdiChild)
            Dim ctlInvoice As Invoice = Member(Of Invoice)(frmBill, "Invoice")
            Assert.True(Member(Of CheckBox)(ctlInvoice, "chkCloseAppointment").Checked)
            Assert.Matches(" - 1\d{9}$", Member(Of Label)(ctlInvoice, "lblPatient").Text)
            Assert.Equal("AB", Member(Of TextBox)(ctlInvoice, "txtVersion").Text)
            Member(Of CheckBox)(ctlInvoice, "chkCloseAppointment").Checked = (intRow = 0)
            Dim ctlItems As Grid = Member(Of Grid)(ctlInvoice, "ctlGrid")
            ctlItems.RowCount = 1
            ctlItems(0, 0) = dtmDay : ctlItems(0, 1) = "A001" : ctlItems(0, 3) = "A" : ctlItems(0, 7) = 1 : ctlItems(0, 10) = 30D
            Assert.True(Save(frmBill), String.Join(" | ", mcolMessages))
            frmBill.Close()
            ' the save's notice clears the day view's date until its reload (Appointments.IRecord_Refresh), as a user finds it
            WaitFor(Function() Not Member(Of Timer)(frmList, "objTimer").Enabled)
        Next
        Assert.True(WaitFor(Function() CStr(ctlGrid.Item(0, 12)) = "Closed"), "the ticked bill's appointment is not closed")
        Assert.Equal(strStatus, CStr(ctlGrid.Item(1, 12)))
        ' the bill's patient has the patient's birth date, health number (HealthNo id) and version
        Dim objHealthNo As DataRow = objTicked.PatientIDTypes.Select("Code = 'HealthNo'")(0).GetParentRow(objTicked.PatientIDs.ChildRelations(0))
        Dim objLocalGuid As DataRow = objTicked.PatientIDTypes.Select("Code = 'LocalGuid'")(0).GetParentRow(objTicked.PatientIDs.ChildRelations(0))
        Assert.Equal("1970-03-04 AB " & CType(objHealthNo, PatientsDataSet.PatientID).Identifier, Database("SELECT concat_ws(' ', " & _
            "p.birthdate::date, v.version, h.identifier) FROM invoice v JOIN patient p USING (invoiceid) JOIN patientid l USING (patientid) " & _
            "JOIN patientid h USING (patientid) JOIN patientidtype t ON t.patientidid = h.patientidid AND t.code = 'HealthNo' " & _
            "WHERE l.identifier = @value", CType(objLocalGuid, PatientsDataSet.PatientID).Identifier))

        ' read again with the first appointment High and the second with no priority and no patient id: the second's
        ' priority is blank, and Closed on it opens a bill with no patient
        Database("UPDATE priority SET code = 'High' WHERE appointmentid IN (SELECT appointmentid FROM patientname WHERE lastname = @value)", "Ticked" & mstrRun)
        Database("DELETE FROM priority WHERE appointmentid IN (SELECT appointmentid FROM patientname WHERE lastname = @value); " & _
            "DELETE FROM patientid WHERE appointmentid IN (SELECT appointmentid FROM patientname WHERE lastname = @value)", "Unticked" & mstrRun)
        frmList._Date = dtmDay.AddDays(1)
        WaitFor(Function() ctlGrid.RowCount = 0)
        frmList._Date = dtmDay
        WaitFor(Function() ctlGrid.RowCount <> 0 And Not Member(Of Timer)(frmList, "objTimer").Enabled)
        Assert.Equal(New String() {"High", ""}, {CStr(ctlGrid.Item(0, 13)), CStr(ctlGrid.Item(1, 13))})
        Open(ctlGrid, 1, 12, "Closed")
        Assert.Equal("", Member(Of Label)(Member(Of Invoice)(Assert.IsType(Of Bill)(mfrmMain.ActiveMdiChild), "Invoice"), "lblPatient").Text)
    End Sub

    <Fact>
    Public Sub FreeSlotSearchRefusesNoDurationAndPicksASlotWithItsProvider()
        Dim dtmDay As Date = Today.AddDays(3)
        Dim frmAppointment As Appointment = CType(Menu("mnuFileNewAppointment"), Appointment)
        frmAppointment.ProviderDataSet = NewProvider("Slot", dtmDay.AddHours(9))
        frmAppointment._Date = dtmDay.AddHours(12)
        CType(frmAppointment, _Interface.IData).DataSet = NewPatient("Slot")
        Dim intStep As Integer
        mobjAnswer = Function(frmF)
                         If Not TypeOf frmF Is FindSchedule OrElse Member(Of Timer)(frmF, "objTimer").Enabled Then Return False
                         If intStep = 0 Then
                             ' the duration emptied and Find pressed, once this answer has returned
                             Member(Of TextBox)(frmF, "txtDuration").Text = ""
                             frmF.BeginInvoke(New Action(AddressOf Member(Of Button)(frmF, "cmdFind").PerformClick))
                         ElseIf intStep = 1 And mcolMessages.Count <> 0 Then
                             ' 15 minutes found in the provider's 9:00 schedule, and picked
                             Member(Of TextBox)(frmF, "txtDuration").Text = "15"
                             Member(Of Button)(frmF, "cmdFind").PerformClick()
                             Member(Of Button)(frmF, "cmdOK").PerformClick()
                         Else
                             Return False
                         End If
                         intStep += 1
                         Return True
                     End Function
        ' F9 away from the Re and Location boxes: the free-slot search
        frmAppointment.ContextMenu.MenuItems(3).PerformClick()

        Assert.Equal(2, intStep)
        Assert.Equal("Please specify a non-zero duration.", Assert.Single(mcolMessages))
        Assert.Equal(dtmDay.AddHours(9), frmAppointment._Date)
        Assert.Equal(15, frmAppointment.Duration)
        Assert.StartsWith("Slot" & mstrRun & ", Dr", Member(Of Label)(frmAppointment, "lblProvider").Text)
        mcolMessages.Clear()
        Assert.True(Save(frmAppointment), String.Join(" | ", mcolMessages))
    End Sub

    ''' <summary>File›List›Appointment on the provider chosen on the main window, at a date on the Day (0) or Month (1) tab, once read.</summary>
    Private Function List(ByVal dtmDate As Date, ByVal intTab As Integer) As Appointments
        Dim frmList As Appointments = CType(Menu("mnuFileListAppointment"), Appointments)
        frmList.SelectedIndex = intTab
        frmList._Date = dtmDate
        WaitFor(Function() Not Member(Of Timer)(frmList, "objTimer").Enabled)
        Return frmList
    End Function

    ''' <summary>The day view's slots on a date, read anew (View›Refresh): their times, blocked ones marked "B".</summary>
    Private Shared Function Slots(ByVal frmList As Appointments, ByVal dtmDate As Date) As String
        Dim ctlDay As DayView = Member(Of DayView)(frmList, "DayView")
        frmList.SelectedIndex = 0
        frmList._Date = dtmDate
        CType(frmList, _Interface.IRecord).Refresh()
        WaitFor(Function() Member(Of Date)(ctlDay, "mdtmDate") = dtmDate And Not Member(Of Timer)(frmList, "objTimer").Enabled)
        Dim ctlGrid As Grid = Member(Of Grid)(ctlDay, "ctlGrid")
        Slots = ""
        For intRow As Integer = 0 To ctlGrid.RowCount - 1
            Slots &= Format(CDate(ctlGrid.Item(intRow, 0)), "HH:mm") & IIf(CBool(ctlGrid.Item(intRow, 3)), "B", "") & " "
        Next
    End Function

    ''' <summary>A click on one of the Appointments window's option boxes, as a user's click checks or clears it.</summary>
    Private Shared Sub Click(ByVal frmList As Appointments, ByVal strName As String)
        Dim chkOption As CheckBox = Member(Of CheckBox)(frmList, strName)
        chkOption.Checked = Not chkOption.Checked
        GetType(Appointments).GetMethod(strName & "_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frmList, {chkOption, EventArgs.Empty})
        WaitFor(Function() Not Member(Of Timer)(frmList, "objTimer").Enabled)
    End Sub

    <Fact>
    Public Sub DayViewOptionsShowTheBillableWithoutSlotsOrPersonalColumnsAndKeepTheirOwnDate()
        Dim dtmDay As Date = Today.AddDays(4)
        Dim objProvider As ProviderDataSet = NewProvider("Options", dtmDay.AddHours(9))
        Dim frmCompleted As Appointment = Book(NewPatient("Completed"), objProvider, dtmDay.AddHours(9), 15)
        Member(Of ComboBox)(frmCompleted, "cboStatus").Text = "Completed"
        Assert.True(Save(frmCompleted), String.Join(" | ", mcolMessages))
        Book(NewPatient("Booked"), objProvider, dtmDay.AddHours(9.5), 15)
        ChooseProvider(objProvider)
        Dim frmList As Appointments = List(dtmDay, 0)
        Dim ctlGrid As Grid = Member(Of Grid)(Member(Of DayView)(frmList, "DayView"), "ctlGrid")
        Dim ctlFlexGrid As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(ctlGrid, "ctlFlexGrid")
        For Each strOption As String In {"chkNoSlot", "chkNoPersonal", "chkNoSynch"}
            If Member(Of CheckBox)(frmList, strOption).Checked Then Click(frmList, strOption)
        Next
        Assert.Equal(4, ctlGrid.RowCount)

        ' No Slots: a row an appointment; Billable: the completed one alone
        Click(frmList, "chkNoSlot")
        Assert.Equal(2, ctlGrid.RowCount)
        Click(frmList, "chkBillable")
        Assert.Equal(1, ctlGrid.RowCount)
        Assert.Equal("Completed" & mstrRun & ", A", CStr(ctlGrid.Item(0, 9)))
        Click(frmList, "chkBillable")
        Click(frmList, "chkNoSlot")
        Assert.Equal(4, ctlGrid.RowCount)

        ' No Personal: three columns for each of a slot's eight appointments instead of seven
        Assert.Equal(9 + 8 * 7, ctlFlexGrid.Cols.Count)
        Click(frmList, "chkNoPersonal")
        Assert.Equal(9 + 8 * 3, ctlFlexGrid.Cols.Count)
        Click(frmList, "chkNoPersonal")

        ' No Synch: another day view keeps its date when this one moves
        Dim frmOther As Appointments = List(dtmDay, 0)
        Click(frmList, "chkNoSynch")
        frmOther._Date = dtmDay.AddDays(1)
        Assert.Equal(dtmDay, frmList._Date)
        Click(frmList, "chkNoSynch")
        frmOther._Date = dtmDay
        frmOther._Date = dtmDay.AddDays(1)
        Assert.Equal(dtmDay.AddDays(1), frmList._Date)
        Assert.Empty(mcolMessages)
    End Sub

    <Fact>
    Public Sub MonthViewCopiesPastesClearsBlocksAndUnblocks()
        Dim dtmDay As Date = Today.AddDays(14 - Today.DayOfWeek + 2)
        Dim objProvider As ProviderDataSet = NewProvider("Month", dtmDay.AddHours(9), dtmDay.AddDays(1).AddHours(9))
        ChooseProvider(objProvider)
        Dim frmList As Appointments = List(dtmDay, 1)
        Dim ctlMonth As MonthView = Member(Of MonthView)(frmList, "MonthView")
        Dim mnuMonth As ContextMenu = Member(Of ContextMenu)(ctlMonth, "mobjContextMenu")
        WaitFor(Function() Member(Of ProviderDataSet)(ctlMonth, "mobjProviderDataSet") IsNot Nothing)

        ' Copy day, then Paste day on the Thursday
        mnuMonth.MenuItems(0).PerformClick()
        frmList._Date = dtmDay.AddDays(2)
        WaitFor(Function() Not Member(Of Timer)(frmList, "objTimer").Enabled)
        mnuMonth.MenuItems(3).PerformClick()

        ' Block on the Tuesday, with the reason the Block dialog takes
        frmList._Date = dtmDay
        WaitFor(Function() Not Member(Of Timer)(frmList, "objTimer").Enabled)
        mobjAnswer = Function(frmF)
                         If Not TypeOf frmF Is Block Then Return False
                         Member(Of TextBox)(frmF, "txtDescription").Text = "Away"
                         Member(Of Button)(frmF, "cmdOK").PerformClick()
                         Return True
                     End Function
        mnuMonth.MenuItems(13).PerformClick()

        Assert.Equal("09:00B 09:15B 09:30B 09:45B ", Slots(frmList, dtmDay))
        Assert.Equal("09:00 09:15 09:30 09:45 ", Slots(frmList, dtmDay.AddDays(1)))
        Assert.Equal("09:00 09:15 09:30 09:45 ", Slots(frmList, dtmDay.AddDays(2)))

        ' Unblock the Tuesday, Clear the Thursday, Copy week, then Paste from the next Sunday to that week's Wednesday
        frmList.SelectedIndex = 1
        For Each intClick() As Integer In New Integer()() {({0, 14}), ({2, 11}), ({1, 1}), ({5, 6}), ({8, 7})}
            frmList._Date = dtmDay.AddDays(intClick(0))
            WaitFor(Function() Not Member(Of Timer)(frmList, "objTimer").Enabled)
            mnuMonth.MenuItems(intClick(1)).PerformClick()
        Next
        Assert.Equal("09:00 09:15 09:30 09:45 ", Slots(frmList, dtmDay))
        Assert.Equal("", Slots(frmList, dtmDay.AddDays(2)))
        Assert.Equal("09:00 09:15 09:30 09:45 ", Slots(frmList, dtmDay.AddDays(7)))
        Assert.Equal("09:00 09:15 09:30 09:45 ", Slots(frmList, dtmDay.AddDays(8)))
        ' Paste from the copied week's own Sunday to the next week's Wednesday: the copied week keeps its schedules
        frmList.SelectedIndex = 1
        For Each intClick() As Integer In New Integer()() {({-2, 6}), ({8, 7})}
            frmList._Date = dtmDay.AddDays(intClick(0))
            WaitFor(Function() Not Member(Of Timer)(frmList, "objTimer").Enabled)
            mnuMonth.MenuItems(intClick(1)).PerformClick()
        Next
        Assert.Equal("09:00 09:15 09:30 09:45 ", Slots(frmList, dtmDay.AddDays(1)))
        Assert.Equal("09:00 09:15 09:30 09:45 ", Slots(frmList, dtmDay.AddDays(8)))
        ' each write wrote the provider's rows once: its name, its role with its type, the four schedules
        Assert.Equal("1 1 1 0 4", Database(ProviderRows, objProvider.RoleIDs(0).Identifier))
        Assert.Empty(mcolMessages)
    End Sub

    <Fact>
    Public Sub ScheduleTabCopiesTheDayToTheNextWeekAndSaves()
        Dim dtmDay As Date = Today.AddDays(21 - Today.DayOfWeek + 3)
        ChooseProvider(NewProvider("Week", dtmDay.AddHours(14)))
        Dim frmList As Appointments = List(dtmDay, 1)
        Dim ctlMonth As MonthView = Member(Of MonthView)(frmList, "MonthView")
        WaitFor(Function() Member(Of ProviderDataSet)(ctlMonth, "mobjProviderDataSet") IsNot Nothing)

        ' the month view's Edit opens the provider on its Schedule tab at the day
        Member(Of ContextMenu)(ctlMonth, "mobjContextMenu").MenuItems(9).PerformClick()
        Dim frmProvider As Provider = Assert.IsType(Of Provider)(mfrmMain.ActiveMdiChild)
        Dim ctlSchedule As Schedule = Member(Of Schedule)(frmProvider, "Schedule")
        Assert.Equal(1, Member(Of Grid)(ctlSchedule, "ctlGrid").RowCount)

        ' a repeat range before the selected day is refused; one a week on takes a copy of its row
        Member(Of HeroControl.DatePicker)(ctlSchedule, "dtpBegRepeatDate").Value = dtmDay.AddDays(-7)
        Member(Of HeroControl.DatePicker)(ctlSchedule, "dtpEndRepeatDate").Value = dtmDay.AddDays(-7)
        Member(Of Button)(ctlSchedule, "cmdCopy").PerformClick()
        Assert.Equal("WARNING: Please specify a repeat date range past select date range.", Assert.Single(mcolMessages))
        Member(Of HeroControl.DatePicker)(ctlSchedule, "dtpBegRepeatDate").Value = dtmDay.AddDays(7)
        Member(Of HeroControl.DatePicker)(ctlSchedule, "dtpEndRepeatDate").Value = dtmDay.AddDays(7)
        Member(Of Button)(ctlSchedule, "cmdCopy").PerformClick()
        Assert.Equal(2, Member(Of Grid)(ctlSchedule, "ctlGrid").RowCount)
        mcolMessages.Clear()
        Assert.True(Save(frmProvider), String.Join(" | ", mcolMessages))

        Assert.Equal("14:00 14:15 14:30 14:45 ", Slots(frmList, dtmDay.AddDays(7)))
    End Sub

    <Fact>
    Public Sub ANewProviderSavedReadsAsSavedOnItsTabsAndIsSavedAgainOnce()
        ' File›New›Setup›Provider: a name, and this week's schedule row typed on the Schedule tab
        Dim frmProvider As Provider = Assert.IsType(Of Provider)(Menu("mnuFileNewSetupProvider"))
        Dim ctlDemographic As ProviderDemographic = Member(Of ProviderDemographic)(frmProvider, "Demographic")
        Member(Of TextBox)(ctlDemographic, "txtLastName").Text = "New" & mstrRun
        Member(Of TextBox)(ctlDemographic, "txtFirstName").Text = "Dr"
        Dim tabControl As TabControl = Member(Of TabControl)(frmProvider, "tabControl")
        tabControl.SelectedIndex = 1
        Dim ctlGrid As Grid = Member(Of Grid)(Member(Of Schedule)(frmProvider, "Schedule"), "ctlGrid")
        ctlGrid.RowCount = 1
        Dim objCells() As Object = {Today, Today, Today.AddHours(9), Today.AddHours(10), "", "", False, 15, 15, 100, ""}
        For intCol As Integer = 0 To objCells.Length - 1
            ctlGrid(0, intCol) = objCells(intCol)
        Next
        Assert.True(Save(frmProvider), String.Join(" | ", mcolMessages))

        ' its tabs looked at, the window holds the record as saved, once; saved again, each row is there once
        For Each intTab As Integer In {0, 1, 2}
            tabControl.SelectedIndex = intTab
            Assert.False(CType(frmProvider, _Interface.IRecord).Compare(), "tab " & intTab)
        Next
        Assert.Single(CType(CType(frmProvider, _Interface.IData).DataSet, ProviderDataSet).Providers)
        Assert.Equal(1, ctlGrid.RowCount)
        Member(Of TextBox)(ctlDemographic, "txtFirstName").Text = "Ann"
        Assert.True(Save(frmProvider), String.Join(" | ", mcolMessages))
        Assert.Equal("1 1 0 1 1", Database(ProviderRows, "New" & mstrRun))
    End Sub

    <Fact>
    Public Sub ChartAppointmentTabShowsThePatientsAppointmentsOnly()
        Dim dtmDate As Date = Today.AddDays(5).AddHours(10)
        Dim objProvider As ProviderDataSet = NewProvider("Tab")
        Book(NewPatient("Tab"), objProvider, dtmDate, 15).Close()
        Book(NewPatient("Other"), objProvider, dtmDate.AddHours(1), 15).Close()

        ' File›Open›Patient finds the patient by name; the chart's Appointment tab reads through Patient.FetchData
        mobjAnswer = Function(frmF)
                         If Not TypeOf frmF Is FindPatient Then Return False
                         Member(Of TextBox)(frmF, "txtLastName").Text = "Tab" & mstrRun
                         Member(Of Button)(frmF, "cmdFind").PerformClick()
                         Member(Of Button)(frmF, "cmdOK").PerformClick()
                         Return True
                     End Function
        Dim frmPatient As Patient = Assert.IsType(Of Patient)(Menu("mnuFileOpenPatient"))
        Member(Of TabControl)(frmPatient, "tabControl").SelectedTab = Member(Of TabPage)(frmPatient, "tabAppointment")
        Dim ctlGrid As Grid = Member(Of Grid)(Member(Of PatientAppointment)(frmPatient, "Appointment"), "ctlGrid")
        WaitFor(Function() ctlGrid.RowCount > 0)
        Assert.Equal(1, ctlGrid.RowCount)
        Assert.Equal(dtmDate.Date, CDate(ctlGrid.Item(0, 0)))
        Assert.Equal("Tab" & mstrRun & ", Dr", CStr(ctlGrid.Item(0, 9)))

        ' Enter on the row opens that appointment in the Appointment window
        Open(ctlGrid, 0, 0)
        WaitFor(Function() TypeOf mfrmMain.ActiveMdiChild Is Appointment)
        Assert.Equal(dtmDate, Assert.IsType(Of Appointment)(mfrmMain.ActiveMdiChild)._Date)
        Assert.Empty(mcolMessages)
    End Sub

End Class
