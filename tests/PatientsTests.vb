Imports System.Reflection
Imports System.Windows.Forms
Imports HeroClass
Imports PelreNex

''' <summary>
''' The patient jobs from the main window as Sub Main starts it, against the test host: the seat
''' row for this user and machine is an administrator's (README).
''' </summary>
Public Class PatientsTests
    Implements IClassFixture(Of ServerHost), IDisposable

    Private ReadOnly mobjClientSite As ClientSite
    Private ReadOnly mfrmMain As HeroApplication

    Private mintSeat As Integer

    Public Sub New(ByVal objHost As ServerHost)
        mobjClientSite = New ClientSite(objHost.Url)
        ' The CardReader value is set on the client site before the main window is created, so the
        ' window starts with it in place; the Swipe tests later type card tracks into that window.
        mobjClientSite.SetValue("CardReader", True)
        ' each test starts from the default window sizes, not a layout saved by an earlier run
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Soldevo\HEROCMS\FormLayout\" & Proxy.User & "\Patient", False)
        ' The licence row is inserted before ShowMain, so the window starts with its seat already
        ' present; the licenceid that RETURNING gives back is kept in mintSeat for Dispose.
        mintSeat = ClientStartTests.Seat("INSERT INTO licence (""user"", machine) VALUES (@user, @machine) RETURNING licenceid")
        mfrmMain = ShowMain()
    End Sub

    ''' <summary>
    ''' xUnit builds a new instance for every test, so this runs after each one: the main window
    ''' goes first, then the licence row by its saved id, then the client site, the reverse of the
    ''' constructor's order.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        mfrmMain.Dispose()
        ClientStartTests.Seat("DELETE FROM licence WHERE licenceid = @licenceid", mintSeat)
        mobjClientSite.Dispose()
    End Sub

    ''' <summary>A control or member of a form by its name (the designer's Friend WithEvents).</summary>
    ''' <summary>Runs objAction on the next modal window (a find dialog or a message box) once it shows.</summary>
    Private Shared Function OnDialog(ByVal objAction As Action(Of Form)) As Timer
        ' A Windows Forms timer ticks on the UI thread, inside the modal dialog's own message
        ' loop, so the action can work the dialog while the call that opened it is still blocked.
        ' The timer is returned so a caller can stop it when no dialog came.
        OnDialog = New Timer With {.Interval = 200}
        Dim objTimer As Timer = OnDialog
        AddHandler objTimer.Tick, Sub()
                                      For Each frmF As Form In Application.OpenForms
                                          ' A dialog is any visible top-level form that is neither
                                          ' an MDI child nor the main window; the first such form
                                          ' in OpenForms is the one taken.
                                          If frmF.Visible And frmF.MdiParent Is Nothing And Not TypeOf frmF Is HeroApplication Then
                                              ' The timer is stopped before the action runs, so a
                                              ' tick while the action pumps messages cannot act on
                                              ' the same window twice; each OnDialog call handles
                                              ' at most one window.
                                              objTimer.Stop()
                                              objAction(frmF)
                                              Exit For
                                          End If
                                      Next
                                  End Sub
        objTimer.Start()
    End Function

    Private Sub Menu(ByVal strName As String)
        ' PerformClick runs the item's Click handlers synchronously, so a modal window they show
        ' has closed before this returns; DoEvents then lets queued messages run before the test
        ' reads any state.
        Member(Of MenuItem)(mfrmMain, strName).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>File›New›Patient, the demographic tab filled as a user types it, then Save.</summary>
    Private Function NewPatient(ByVal strLastName As String, ByVal strFirstName As String, ByVal strHealthNo As String) As Patient
        ' TypeNewPatient opens the window with the two names typed, and the other demographic
        ' boxes get the health number, version AB and phone 416 555 0199. The window comes back
        ' with these edits pending; callers write them through Save or
        ' HeroApplication.SaveAndClose.
        Dim frmPatient As Patient = CType(TypeNewPatient(mfrmMain, strLastName, strFirstName), Patient)
        Dim ctlDemographic As PatientDemographic = Member(Of PatientDemographic)(frmPatient, "Demographic")
        Member(Of TextBox)(ctlDemographic, "txtHealthNo").Text = strHealthNo
        Member(Of TextBox)(ctlDemographic, "txtVersion").Text = "AB"
        Member(Of TextBox)(ctlDemographic, "txtArea1").Text = "416"
        Member(Of TextBox)(ctlDemographic, "txtPrefix1").Text = "555"
        Member(Of TextBox)(ctlDemographic, "txtSuffix1").Text = "0199"
        Return frmPatient
    End Function

    ''' <summary>The record command Save on a window: its changes, if any, written.</summary>
    Private Shared Function Save(ByVal frmF As Form) As Boolean
        With CType(frmF, HeroClass._Interface.IRecord)
            ' OrElse short-circuits: when Compare returns False the result is True without Save
            ' being called, so an unchanged window counts as saved. Otherwise the result is
            ' whatever Save returns.
            Return Not .Compare() OrElse .Save()
        End With
    End Function

    ''' <summary>File›Open›Patient: the find dialog gets the text, searches and opens what it found.</summary>
    Private Function OpenPatient(ByVal ParamArray strBoxAndText() As String) As Integer
        ' -1 is left only if the find dialog's handler never ran; 0 means it ran and found
        ' nothing, and in that case Cancel is pressed so no chart opens.
        Dim intRows As Integer = -1
        OnDialog(Sub(frmFind As Form)
                     ' The arguments are read as pairs of box name and text, so ("txtArea", "416",
                     ' "txtPrefix", "500") fills two boxes; an odd count fails when intBox + 1
                     ' runs past the end.
                     For intBox As Integer = 0 To strBoxAndText.Length - 1 Step 2
                         Member(Of TextBox)(frmFind, strBoxAndText(intBox)).Text = strBoxAndText(intBox + 1)
                     Next
                     Member(Of Button)(frmFind, "cmdFind").PerformClick()
                     ' the rows found, once the grid has them
                     Dim dtmEnd As Date = Now.AddSeconds(3)
                     ' The grid may fill only after further messages, so they are pumped for up to
                     ' 3 seconds; a search that matches nothing therefore waits the full 3 seconds
                     ' before reporting 0.
                     Do While Member(Of Grid)(frmFind, "ctlGrid").RowCount = 0 And Now < dtmEnd
                         Application.DoEvents()
                     Loop
                     intRows = Member(Of Grid)(frmFind, "ctlGrid").RowCount
                     ' When rows were found, OK opens the current row's chart as an MDI child;
                     ' with none, Cancel leaves the main window without a new child.
                     Member(Of Button)(frmFind, IIf(intRows > 0, "cmdOK", "cmdCancel")).PerformClick()
                 End Sub)
        ' The find dialog is modal and has closed by the time Menu returns, so intRows already
        ' holds the handler's count here.
        Menu("mnuFileOpenPatient")
        Return intRows
    End Function

    ''' <summary>
    ''' Creates a patient, saves it several times through different paths and books it an
    ''' appointment. It then reopens the patient by name and checks the chart and its database rows.
    ''' </summary>
    <Fact>
    Public Sub NewPatientIsSavedAndFoundByName()
        ' "Pat" plus eight hex digits of a new Guid makes the name unique to this run, so a search
        ' by it finds only this test's patients.
        Dim strLastName As String = "Pat" & Guid.NewGuid.ToString("N").Substring(0, 8)
        ' the working provider becomes the new patient's (a role row)
        SetWorkingProvider(mfrmMain, "0" & strLastName.Substring(3))
        ' Random.Next's upper bound is exclusive, so the health number runs from 1000000001 to
        ' 1099999998. Next returning 4321 gives "1000004321", always ten digits.
        Dim frmPatient As Patient = NewPatient(strLastName, "Ann", CStr(1000000000L + New Random().Next(1, 99999999)))
        Assert.True(Save(frmPatient))
        ' without the clinical module the Encounter shortcut is off as its New item is, and the Appointment shortcut on
        Dim objShortcuts As Menu.MenuItemCollection = Member(Of PatientDemographic)(frmPatient, "Demographic").ContextMenu.MenuItems
        ' Context-menu items 3 and 1 of the Demographic control are compared together, so a
        ' failure shows both states at once.
        Assert.Equal(New Boolean() {False, True}, New Boolean() {objShortcuts(3).Enabled, objShortcuts(1).Enabled})
        ' a second Save of the open window, after a tab has read the chart, updates the same record
        Tab(frmPatient, "Alert")
        Member(Of TextBox)(Member(Of PatientDemographic)(frmPatient, "Demographic"), "txtFirstName").Text = "Anna"
        Assert.True(Save(frmPatient))
        ' an appointment of the patient, from its chart
        Dim frmAppointment As Appointment = Assert.IsType(Of Appointment)(ClientMembers.Menu(mfrmMain, "mnuFileNewAppointment"))
        frmAppointment._Date = Today.AddDays(3).AddHours(10)
        frmAppointment.Duration = 15
        Assert.True(Save(frmAppointment))
        frmAppointment.Close()
        HeroApplication.SaveAndClose()
        ' SaveAndClose must leave no MDI child, so the search that follows opens a fresh chart
        ' rather than returning to this one.
        Assert.Empty(mfrmMain.MdiChildren)

        ' the chart of a patient with a record saves (a failed save's box is closed)
        Assert.Equal(1, OpenPatient("txtLastName", strLastName))
        frmPatient = Assert.IsType(Of Patient)(Assert.Single(mfrmMain.MdiChildren))
        Dim ctlAlert As Grid = Tab(frmPatient, "Alert")
        ctlAlert.Col = 0 : ctlAlert.Row = 0
        ctlAlert.Item(0, 0) = "LATEX" : ctlAlert.Item(0, 2) = Today
        Member(Of TextBox)(Member(Of PatientDemographic)(frmPatient, "Demographic"), "txtFirstName").Text = "Annie"
        ' The box handler is armed before the first Save and kept in objBox. It closes the first
        ' box that either save shows, and stopping it afterwards keeps it from closing the find
        ' dialog that OpenPatient opens next.
        Dim objBox As Timer = OnDialog(Sub(frmBox As Form) frmBox.Close())
        Assert.True(Save(frmPatient))
        ' saved again in the same window, the alert that the first save added is written once
        Member(Of TextBox)(Member(Of PatientDemographic)(frmPatient, "Demographic"), "txtMiddleName").Text = "Jo"
        Assert.True(Save(frmPatient))
        objBox.Stop()
        HeroApplication.SaveAndClose()
        Assert.Equal(1, OpenPatient("txtLastName", strLastName))
        frmPatient = Assert.IsType(Of Patient)(Assert.Single(mfrmMain.MdiChildren))
        Assert.Equal(strLastName, Member(Of TextBox)(Member(Of PatientDemographic)(frmPatient, "Demographic"), "txtLastName").Text)
        Assert.Equal("Annie", Member(Of TextBox)(Member(Of PatientDemographic)(frmPatient, "Demographic"), "txtFirstName").Text)
        Assert.Equal(1, Tab(frmPatient, "Alert").RowCount)
        ' A chart just read from the database reports no difference, so Compare is False and a
        ' Save on it would return True without writing.
        Assert.False(CType(frmPatient, HeroClass._Interface.IRecord).Compare())
        ' saved three times, the patient has its one role with its one number
        Using objConnection As New Npgsql.NpgsqlConnection("Host=localhost;Username=hero;Password=hero;Database=herocms"), _
              objCommand As New Npgsql.NpgsqlCommand("SELECT count(*) FROM roleid JOIN role USING (roleid) JOIN patient USING (patientid) " & _
                "JOIN name USING (patientid) WHERE name.lastname = @name AND patient.appointmentid IS NULL", objConnection)
            ' The query counts identifier rows for this last name, joined through role and
            ' patient, where patient.appointmentid is null. PostgreSQL's count(*) is a bigint,
            ' hence the Long comparison; exactly 1 means no Save added a second role or number.
            objConnection.Open()
            objCommand.Parameters.AddWithValue("name", strLastName)
            Assert.Equal(1L, CLng(objCommand.ExecuteScalar))
        End Using
    End Sub

    ''' <summary>
    ''' Two new patients share one health number: SaveAndClose writes the first, and the second's
    ''' Save must fail with the server's message.
    ''' </summary>
    <Fact>
    Public Sub NewPatientWithATakenHealthNumberIsRefused()
        Dim strHealthNo As String = CStr(1000000000L + New Random().Next(1, 99999999))
        NewPatient("Pat" & Guid.NewGuid.ToString("N").Substring(0, 8), "Bo", strHealthNo)
        HeroApplication.SaveAndClose()
        Dim frmPatient As Patient = NewPatient("Pat" & Guid.NewGuid.ToString("N").Substring(0, 8), "Bea", strHealthNo)
        Dim strMessage As String = Nothing
        OnDialog(Sub(frmBox As Form)
                     ' The message box keeps its text in a non-public instance field, msgbox_text,
                     ' which is read by reflection. Setting DialogResult on a form shown modally
                     ' closes it, which answers No.
                     strMessage = CStr(frmBox.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frmBox))
                     frmBox.DialogResult = DialogResult.No
                 End Sub)
        Assert.False(Save(frmPatient))
        ' Only the start of the message is checked, so any text after it does not affect the test.
        Assert.StartsWith("NEW FAILED: Record with same identifier", strMessage)
        ' The refused window still holds its edits and is disposed unsaved; the search by health
        ' number must then find only the first patient.
        frmPatient.Dispose()
        Assert.Equal(1, OpenPatient("txtHealthNo", strHealthNo))
    End Sub

    ''' <summary>
    ''' Runs Undo, Copy and Delete on an open chart, confirming each modal box that appears with OK.
    ''' </summary>
    <Fact>
    Public Sub ChartIsUndoneCopiedAndDeleted()
        Dim strLastName As String = "Pat" & Guid.NewGuid.ToString("N").Substring(0, 8)
        NewPatient(strLastName, "Flo", CStr(1000000000L + New Random().Next(1, 99999999)))
        HeroApplication.SaveAndClose()
        Assert.Equal(1, OpenPatient("txtLastName", strLastName))
        Dim ctlDemographic As PatientDemographic = Member(Of PatientDemographic)(mfrmMain.MdiChildren(0), "Demographic")
        Member(Of TextBox)(ctlDemographic, "txtFirstName").Text = "Flora"
        ' The OK answer is armed before the menu click because a modal box shown by Undo blocks
        ' until something answers it.
        OnDialog(Sub(frmBox As Form) frmBox.DialogResult = DialogResult.OK)
        Menu("mnuEditUndo")
        Assert.Equal("Flo", Member(Of TextBox)(ctlDemographic, "txtFirstName").Text)

        ' the copy keeps the last name and becomes a patient of its own
        Menu("mnuFileCopy")
        Assert.Equal(strLastName, Member(Of TextBox)(ctlDemographic, "txtLastName").Text)
        ' The copy clears the first name. A new health number is typed before saving because a
        ' number already on file is refused.
        Assert.Equal("", Member(Of TextBox)(ctlDemographic, "txtFirstName").Text)
        Member(Of TextBox)(ctlDemographic, "txtFirstName").Text = "Flora"
        Member(Of TextBox)(ctlDemographic, "txtHealthNo").Text = CStr(1000000000L + New Random().Next(1, 99999999))
        Assert.True(Save(mfrmMain.MdiChildren(0)))
        ' Two rows for the shared last name show the copy was written as a patient of its own;
        ' OpenPatient then opens the current one of the two.
        Assert.Equal(2, OpenPatient("txtLastName", strLastName))

        OnDialog(Sub(frmBox As Form) frmBox.DialogResult = DialogResult.OK)
        Menu("mnuFileDelete")
        ' After the confirmed delete, one chart window remains and a search by the shared last
        ' name finds one patient.
        Assert.Single(mfrmMain.MdiChildren)
        Assert.Equal(1, OpenPatient("txtLastName", strLastName))
    End Sub

    ''' <summary>
    ''' Saves a patient whose phone number is built from its health number. It then finds the
    ''' patient by health number, by the chart number the site assigned, and by the three phone
    ''' boxes.
    ''' </summary>
    <Fact>
    Public Sub PatientIsFoundByHealthChartAndPhoneNumber()
        Dim strHealthNo As String = CStr(1000000000L + New Random().Next(1, 99999999))
        Dim frmPatient As Patient = NewPatient("Pat" & Guid.NewGuid.ToString("N").Substring(0, 8), "Gus", strHealthNo)
        ' a local exchange never begins with 0
        Dim strPrefix As String = "5" & Mid(strHealthNo, 5, 2), strSuffix As String = Right(strHealthNo, 4)
        Member(Of TextBox)(Member(Of PatientDemographic)(frmPatient, "Demographic"), "txtArea1").Text = "416"
        Member(Of TextBox)(Member(Of PatientDemographic)(frmPatient, "Demographic"), "txtPrefix1").Text = strPrefix
        Member(Of TextBox)(Member(Of PatientDemographic)(frmPatient, "Demographic"), "txtSuffix1").Text = strSuffix
        Assert.True(Save(frmPatient))
        ' the chart number the site gave it
        Dim strChartNo As String = Member(Of TextBox)(Member(Of PatientDemographic)(frmPatient, "Demographic"), "txtChartNo").Text
        Assert.NotEmpty(strChartNo)
        HeroApplication.SaveAndClose()
        ' Each inner array is passed as OpenPatient's ParamArray of box and text pairs. Every
        ' search must find exactly one row, and the chart it opens is closed so MdiChildren(0) is
        ' the next search's chart.
        For Each strFind As String() In New String()() {New String() {"txtHealthNo", strHealthNo}, New String() {"txtChartNo", strChartNo}, _
                New String() {"txtArea", "416", "txtPrefix", strPrefix, "txtSuffix", strSuffix}}
            Assert.True(OpenPatient(strFind) = 1, "found by " & String.Join(" ", strFind) & ": not one")
            Assert.Equal(strHealthNo, Member(Of TextBox)(Member(Of PatientDemographic)(mfrmMain.MdiChildren(0), "Demographic"), "txtHealthNo").Text)
            mfrmMain.MdiChildren(0).Close()
        Next
    End Sub

    ''' <summary>
    ''' A last name of spaces finds no row, so Cancel is pressed; OpenPatient returns 0 rather than
    ''' -1, and no chart opens.
    ''' </summary>
    <Fact>
    Public Sub FindWithEmptyFieldsIsRefused()
        Assert.Equal(0, OpenPatient("txtLastName", "   "))
        Assert.Empty(mfrmMain.MdiChildren)
    End Sub

    ''' <summary>Selects a chart tab as a user clicks it; its view reads through Patient.FetchData.</summary>
    Friend Shared Function Tab(ByVal frmPatient As Form, ByVal strTab As String) As Grid
        ' Tab "Alert" selects page tabAlert and returns the ctlGrid of the form member named
        ' Alert. DoEvents lets the handlers of the selection run before the grid is returned.
        Member(Of TabControl)(frmPatient, "tabControl").SelectedTab = Member(Of TabPage)(frmPatient, "tab" & strTab)
        Application.DoEvents()
        Return Member(Of Grid)(Member(Of Object)(frmPatient, strTab), "ctlGrid")
    End Function

    ''' <summary>
    ''' Fills three chart tabs of a new patient that has no health number and writes them all
    ''' through SaveAndClose. It then reopens the chart and reads each tab back.
    ''' </summary>
    <Fact>
    Public Sub ChartTabSavesAndReadsItsRows()
        Dim strLastName As String = "Pat" & Guid.NewGuid.ToString("N").Substring(0, 8)
        ' With an empty health number the patient can only be found again by its last name.
        Dim frmPatient As Patient = NewPatient(strLastName, "Cy", "")
        Dim ctlAlert As Grid = Tab(frmPatient, "Alert")
        ctlAlert.Col = 0
        ctlAlert.Row = 0
        ctlAlert.Item(0, 0) = "LATEX"
        ctlAlert.Item(0, 2) = Today
        ctlAlert.Item(0, 5) = "Latex " & strLastName
        ' rows of the same code and date are records of their own
        ctlAlert.RowCount = 2
        ctlAlert.Item(1, 0) = "LATEX" : ctlAlert.Item(1, 2) = Today : ctlAlert.Item(1, 5) = "Again"
        Dim ctlContact As Grid = Tab(frmPatient, "Contact")
        ctlContact.Col = 0
        ctlContact.Row = 0
        ctlContact.Item(0, 0) = Today
        ctlContact.Item(0, 1) = "EMERGENCY"
        ctlContact.Item(0, 8) = "Kin" & strLastName
        Dim ctlInsurance As Grid = Tab(frmPatient, "Insurance")
        ctlInsurance.Col = 0
        ctlInsurance.Row = 0
        ' A fresh Guid in column 0 keeps the insurance entry distinct between runs.
        ctlInsurance.Item(0, 0) = Guid.NewGuid.ToString
        ctlInsurance.Item(0, 1) = "Acme Life"
        ctlInsurance.Item(0, 2) = "P" & strLastName
        HeroApplication.SaveAndClose()
        Assert.Empty(mfrmMain.MdiChildren)

        Assert.Equal(1, OpenPatient("txtLastName", strLastName))
        ctlAlert = Tab(CType(mfrmMain.MdiChildren(0), Patient), "Alert")
        ' The notes are sorted before comparing, so the order in which the reopened grid lists the
        ' two alerts does not matter; row 0's code is LATEX whichever alert it holds.
        Assert.Equal(New String() {"Again", "Latex " & strLastName}, New String() {CStr(ctlAlert.Item(0, 5)), CStr(ctlAlert.Item(1, 5))}.OrderBy(Function(strNotes) strNotes))
        Assert.Equal("LATEX", ctlAlert.Item(0, 0))
        ctlContact = Tab(CType(mfrmMain.MdiChildren(0), Patient), "Contact")
        Assert.Equal(1, ctlContact.RowCount)
        Assert.Equal("Kin" & strLastName, ctlContact.Item(0, 8))
        ctlInsurance = Tab(CType(mfrmMain.MdiChildren(0), Patient), "Insurance")
        Assert.Equal("P" & strLastName, ctlInsurance.Item(0, 2))
    End Sub

    ''' <summary>The Patients list shown in strStatus once its read has run.</summary>
    Private Shared Function Status(ByVal frmPatients As Patients, ByVal strStatus As String) As PatientsDataSet
        ' Setting the combo's Text picks the status as typing it would, which starts the form's
        ' read; Shown then waits for that read.
        Member(Of ComboBox)(frmPatients, "cboStatus").Text = strStatus
        Return Shown(frmPatients)
    End Function

    ''' <summary>The Patients list once the read that a click started has run.</summary>
    Private Shared Function Shown(ByVal frmPatients As Patients) As PatientsDataSet
        ' DoEvents runs at least once. The loop ends when the form's objTimer is disabled, taken
        ' as the read having run, or after 20 seconds; the dataset is returned as it stands either
        ' way, so a timeout shows up as missing rows.
        Dim dtmEnd As Date = Now.AddSeconds(20)
        Do
            Application.DoEvents()
        Loop Until Not Member(Of Timer)(frmPatients, "objTimer").Enabled Or Now > dtmEnd
        Return Member(Of PatientsDataSet)(frmPatients, "mobjDataSet")
    End Function

    ''' <summary>
    ''' Adds a new PATIENTLIST code and a new patient. From the Patients list window it puts the
    ''' patient on that list, takes it off again, and checks the Open and Pending statuses.
    ''' </summary>
    <Fact>
    Public Sub PatientsListShowsAStatusAndItsNamedLists()
        Dim strList As String = "L" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim objCode As New CodeDataSet
        ' One row is added, so Codes(0) is that row; it is filled as a PATIENTLIST code and sent
        ' to the proxy as an Add.
        objCode.Codes.AddCode(objCode.Codes.NewCode)
        objCode.Codes(0).Code = strList
        objCode.Codes(0).CodeTable = "PATIENTLIST"
        objCode.Codes(0).Description = "Flu clinic"
        Call New Proxy().Execute(New HeroMessage With {.InDataSet = 10, .Operation = Operation.Add, .Data = New Xml.XmlDataDocument(objCode)})
        Dim strLastName As String = "Pat" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim strHealthNo As String = CStr(1000000000L + New Random().Next(1, 99999999))
        NewPatient(strLastName, "Ed", strHealthNo)
        HeroApplication.SaveAndClose()

        Menu("mnuFileListPatient")
        Dim frmPatients As Patients = Assert.IsType(Of Patients)(mfrmMain.ActiveMdiChild)
        Dim objOpen As PatientsDataSet = Status(frmPatients, "Open")
        ' The name holds only letters and hex digits, so it needs no quote escaping in the
        ' DataTable.Select filter. Assert.Single fails if the Open page lists it zero times or
        ' more than once.
        Dim objName As DataRow = Assert.Single(objOpen.Names.Select("LastName = '" & strLastName & "'"))
        ' The grid row is set to the index of the name's parent Patients row, which is reached
        ' through the Names table's first parent relation.
        Member(Of Grid)(frmPatients, "ctlGrid").Row = objOpen.Patients.Rows.IndexOf(objName.GetParentRow(objOpen.Names.ParentRelations(0)))
        OnDialog(Sub(frmLookUp As Form)
                     Member(Of TextBox)(frmLookUp, "txtCode").Text = strList
                     Member(Of Button)(frmLookUp, "cmdFind").PerformClick()
                     Member(Of Button)(frmLookUp, "cmdOK").PerformClick()
                 End Sub)
        ' OnDoubleClick is protected on Control, so reflection raises it on txtList as a
        ' double-click would; the armed handler then finds the new code in the look-up and presses
        ' OK.
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Member(Of TextBox)(frmPatients, "txtList"), New Object() {EventArgs.Empty})
        Assert.Equal(strList & " - Flu clinic", Member(Of TextBox)(frmPatients, "txtList").Text)
        ' Insert puts the selected patient on the chosen list, so the List status shows that one
        ' name; Delete takes it off, and the List status is then empty.
        Member(Of Button)(frmPatients, "cmdInsert").PerformClick()
        Assert.Equal(strLastName, Assert.Single(Status(frmPatients, "List").Names).LastName)
        Member(Of Button)(frmPatients, "cmdDelete").PerformClick()
        Assert.Empty(Status(frmPatients, "List").Names)
        ' the list rows came and went without touching the patient's numbers
        Assert.Single(Status(frmPatients, "Open").PatientIDs.Select("Identifier = '" & strHealthNo & "'"))
        ' an Open patient is not Pending
        Assert.Empty(Status(frmPatients, "Pending").Names.Select("LastName = '" & strLastName & "'"))
    End Sub

    ''' <summary>
    ''' Writes 501 patients that have only a last name in one Add, then pages through the Incomplete
    ''' list until cmdMore is disabled. The pages together must hold each name once and in order.
    ''' </summary>
    <Fact>
    Public Sub PatientsListPagesByLastName()
        ' a page and one more of patients that have no health number (Incomplete), written at once
        Dim strTag As String = "Zz" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim objDataSet As New CdsDataSet
        objDataSet.EnforceConstraints = False
        ' The range 0 To 500 is inclusive, giving 501 patients. The "000" format pads each number,
        ' so 7 gives tag & "007" and text order matches number order.
        For intPatient As Integer = 0 To 500
            Dim objPatient As CdsDataSet.Patient = objDataSet.Patients.NewPatient
            objDataSet.Patients.AddPatient(objPatient)
            Dim objName As CdsDataSet.Name = objDataSet.Names.NewName
            objName.SetParentRow(objPatient)
            objDataSet.Names.AddName(objName)
            objName.LastName = strTag & Format(intPatient, "000")
        Next
        Call New Proxy().Execute(New HeroMessage With {.InDataSet = 14, .Operation = Operation.Add, .Data = New Xml.XmlDataDocument(objDataSet)})
        Try
            Menu("mnuFileListPatient")
            Dim frmPatients As Patients = Assert.IsType(Of Patients)(mfrmMain.ActiveMdiChild)
            Dim objPage As PatientsDataSet = Status(frmPatients, "Incomplete")
            Dim strFirst As String = objPage.Names(0).LastName
            Dim colMine As New List(Of String)
            ' At most 10 pages are read, and each must hold between 1 and 500 patients.
            For intPage As Integer = 1 To 10
                Assert.InRange(objPage.Patients.Count, 1, 500)
                For Each objName As PatientsDataSet.Name In objPage.Names
                    If objName.LastName.StartsWith(strTag) Then colMine.Add(objName.LastName)
                Next
                If Not Member(Of Button)(frmPatients, "cmdMore").Enabled Then Exit For
                Member(Of Button)(frmPatients, "cmdMore").PerformClick()
                objPage = Shown(frmPatients)
            Next
            ' Comparing with the whole range 0 to 500 in order fails when pages overlap and repeat
            ' a name, skip a name, or return names out of order.
            Assert.Equal(Enumerable.Range(0, 501).Select(Function(intPatient) strTag & Format(intPatient, "000")), colMine)
            ' Top goes back to the first page, whose first name must match the one read before
            ' paging began.
            Member(Of Button)(frmPatients, "cmdTop").PerformClick()
            Assert.Equal(strFirst, Shown(frmPatients).Names(0).LastName)
        Finally
            ' The Finally clause removes every patient whose name starts with the tag, whether or
            ' not the asserts passed. The tag holds only letters and hex digits, so LIKE @tag ||
            ' '%' matches by prefix alone.
            Using objConnection As New Npgsql.NpgsqlConnection("Host=localhost;Username=hero;Password=hero;Database=herocms"), _
                  objCommand As New Npgsql.NpgsqlCommand("DELETE FROM patient WHERE patientid IN (SELECT patientid FROM name WHERE lastname LIKE @tag || '%')", objConnection)
                objConnection.Open()
                objCommand.Parameters.AddWithValue("tag", strTag)
                objCommand.ExecuteNonQuery()
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Writes three providers through the proxy, chooses one through the find dialog, and checks
    ''' the toolbar label and HeroApplication.Provider.
    ''' </summary>
    <Fact>
    Public Sub ProviderChosenShowsOnTheToolbar()
        Dim strLastName As String = "Doc" & Guid.NewGuid.ToString("N").Substring(0, 8)
        ' Next's upper bound is exclusive, so intProviderNo + 2 is at most 999991 and all three
        ' numbers keep six digits; 123456 gives 123456, 123457 and 123458.
        Dim intProviderNo As Integer = New Random().Next(100000, 999990)
        ' three providers found by name; the name then typed ("x") hides the middle one, and the second row shown is chosen
        For intProvider As Integer = 0 To 2
            ' Each provider goes in its own ProviderDataSet: one provider row, its Legal name, and
            ' a role with number intProviderNo + intProvider, sub-identifier 00 and role type GP.
            ' Each Add must return a RetValue above 0.
            Dim objDataSet As New ProviderDataSet
            objDataSet.EnforceConstraints = False
            objDataSet.Providers.AddProvider(objDataSet.Providers.NewProvider)
            Dim objName As ProviderDataSet.Name = objDataSet.Names.NewName
            objName.SetParentRow(objDataSet.Providers(0))
            objDataSet.Names.AddName(objName)
            ' Indexes 0, 1 and 2 give the suffixes Ax, B and Cx, so only the first and third names
            ' contain an x.
            objName.LastName = strLastName & New String() {"Ax", "B", "Cx"}(intProvider)
            objName.FirstName = "Eve"
            Dim objNameType As ProviderDataSet.NameType = objDataSet.NameTypes.NewNameType
            objNameType.SetParentRow(objName)
            objDataSet.NameTypes.AddNameType(objNameType)
            objNameType.Code = "Legal"
            objNameType.CodeTable = "NAMETYPE"
            Dim objRole As ProviderDataSet.Role = objDataSet.Roles.NewRole
            objRole.SetParentRow(objDataSet.Providers(0))
            objDataSet.Roles.AddRole(objRole)
            Dim objRoleID As ProviderDataSet.RoleID = objDataSet.RoleIDs.NewRoleID
            objRoleID.SetParentRow(objRole)
            objDataSet.RoleIDs.AddRoleID(objRoleID)
            objRoleID.Identifier = CStr(intProviderNo + intProvider)
            objRoleID.SubIdentifier = "00"
            Dim objRoleType As ProviderDataSet.RoleType = objDataSet.RoleTypes.NewRoleType
            objRoleType.SetParentRow(objRole)
            objDataSet.RoleTypes.AddRoleType(objRoleType)
            objRoleType.Code = "GP"
            Dim objMessage As New HeroMessage With {.InDataSet = 13, .Operation = Operation.Add, .Data = New Xml.XmlDataDocument(objDataSet)}
            Assert.True(CInt(New Proxy().Execute(objMessage).RetValue) > 0)
        Next

        OnDialog(Sub(frmFind As Form)
                     Member(Of TextBox)(frmFind, "txtLastName").Text = strLastName
                     Member(Of Button)(frmFind, "cmdFind").PerformClick()
                     Member(Of TextBox)(frmFind, "txtLastName").Text = "x"
                     Member(Of Grid)(frmFind, "ctlGrid").Row = 1
                     Member(Of Button)(frmFind, "cmdOK").PerformClick()
                 End Sub)
        Menu("mnuFileProvider")
        ' The label joins last and first name, number with its sub-identifier, and role type; with
        ' 123456 it would end in "Cx, Eve - 123458.00 - GP".
        Assert.Equal(strLastName & "Cx, Eve - " & (intProviderNo + 2) & ".00 - GP", Member(Of Control)(mfrmMain, "lblProvider").Text)
        Assert.Equal(strLastName & "Cx", Assert.Single(HeroApplication.Provider.Names).LastName)
    End Sub

    ''' <summary>A health card's track typed into the main window, as the reader sends it.</summary>
    Private Sub Swipe(ByVal strHealthNo As String, ByVal strName As String, ByVal strVersion As String)
        ' The track is fixed text around the health number, a LAST/FIRST name and the version,
        ' ended by vbCr. Each character is raised through the main window's protected OnKeyPress
        ' by reflection, and DoEvents then lets the window act on the whole track.
        For Each chrKey As Char In "%B610054" & strHealthNo & "^" & strName & "^2812xxx119700304" & strVersion & vbCr
            GetType(Control).GetMethod("OnKeyPress", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(mfrmMain, New Object() {New KeyPressEventArgs(chrKey)})
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Saves a chart that has no health number, swipes a card over it, and checks that the same
    ''' window takes the number and version.
    ''' </summary>
    <Fact>
    Public Sub ACardSwipedOverAnOpenChartWithoutAHealthNumberFillsIt()
        Dim strHealthNo As String = CStr(1000000000L + New Random().Next(1, 99999999))
        Dim strLastName As String = "Swipe" & Guid.NewGuid.ToString("N").Substring(0, 6)
        ' TypeNewPatient with only a last name leaves the health number empty, and the chart is
        ' saved that way before the swipe.
        Dim frmPatient As Patient = CType(TypeNewPatient(mfrmMain, strLastName), Patient)
        Assert.True(Save(frmPatient))
        Dim dtmEnd As Date = Now.AddSeconds(10)
        ' The swipe is typed into the main window, so the loop first waits up to 10 seconds for
        ' this chart to become the active MDI child.
        Do Until mfrmMain.ActiveMdiChild Is frmPatient Or Now > dtmEnd
            Application.DoEvents()
        Loop
        Swipe(strHealthNo, UCase(strLastName) & "/ANN", "AB")
        ' No second chart may open: the swipe fills this window, and after Save and Close the
        ' number finds exactly one patient.
        Assert.Same(frmPatient, Assert.Single(mfrmMain.MdiChildren))
        Dim ctlDemographic As PatientDemographic = Member(Of PatientDemographic)(frmPatient, "Demographic")
        Assert.Equal(strHealthNo, Member(Of TextBox)(ctlDemographic, "txtHealthNo").Text)
        Assert.Equal("AB", Member(Of TextBox)(ctlDemographic, "txtVersion").Text)
        Assert.True(Save(frmPatient))
        frmPatient.Close()
        Assert.Equal(1, OpenPatient("txtHealthNo", strHealthNo))
    End Sub

    ''' <summary>
    ''' A swipe of an unknown number opens a new chart, and a track whose name has no slash opens
    ''' nothing. A swipe with a new version code opens the same patient again and writes the
    ''' version.
    ''' </summary>
    <Fact>
    Public Sub CardSwipeCreatesThenFindsAndUpdatesThePatient()
        Dim strHealthNo As String = CStr(1000000000L + New Random().Next(1, 99999999))
        Dim strLastName As String = "Card" & Guid.NewGuid.ToString("N").Substring(0, 6)
        ' the user's default phone prefix is set and the default area code cleared (Edit›Clear Default writes it empty)
        Dim strDefault As String = "Software\Soldevo\HEROCMS\Default\" & Proxy.User & "\Patient"
        ' The defaults are written under the per-user Default key for Patient before the swipe
        ' that opens the new chart reads them.
        Using objKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(strDefault)
            objKey.SetValue("txtPrefix1", "555")
            objKey.SetValue("txtArea1", "")
        End Using
        Try
            ' "/JOHN PAUL" gives a first name that contains a space.
            Swipe(strHealthNo, UCase(strLastName) & "/JOHN PAUL", "AB")
        Finally
            ' opened anew: the swipe's own close of this key ends any key of it held open
            Using objKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(strDefault)
                objKey.DeleteValue("txtPrefix1")
                objKey.DeleteValue("txtArea1")
            End Using
        End Try
        Dim frmPatient As Patient = Assert.IsType(Of Patient)(Assert.Single(mfrmMain.MdiChildren))
        Dim ctlDemographic As PatientDemographic = Member(Of PatientDemographic)(frmPatient, "Demographic")
        ' The track carried the last name upper-cased, yet the chart must show strLastName as
        ' first written.
        Assert.Equal(strLastName, Member(Of TextBox)(ctlDemographic, "txtLastName").Text)
        Assert.Equal(strHealthNo, Member(Of TextBox)(ctlDemographic, "txtHealthNo").Text)
        HeroApplication.SaveAndClose()
        Assert.Empty(mfrmMain.MdiChildren)

        ' a track that does not parse (a name without its slash) opens nothing
        Threading.Thread.Sleep(2600)
        ' The number is one more than the first, and the name has no slash, so nothing may open.
        Swipe(CStr(CLng(strHealthNo) + 1), UCase(strLastName), "AB")
        Assert.Empty(mfrmMain.MdiChildren)

        ' the card re-issued with a new version code: the same patient, its version written
        Threading.Thread.Sleep(2600)
        Swipe(strHealthNo, UCase(strLastName) & "/JOHN PAUL", "CD")
        frmPatient = Assert.IsType(Of Patient)(Assert.Single(mfrmMain.MdiChildren))
        ' The chart's dataset holds one patient row, so the new version matched the existing
        ' patient rather than creating another.
        Assert.Single(Member(Of CdsDataSet)(frmPatient, "mobjDataSet").Patients)
        Assert.Equal(strLastName, Member(Of TextBox)(Member(Of PatientDemographic)(frmPatient, "Demographic"), "txtLastName").Text)
        frmPatient.Close()
        ' After Close, a search by the number finds one patient, and its version box must show the
        ' new code CD.
        Assert.Equal(1, OpenPatient("txtHealthNo", strHealthNo))
        Assert.Equal("CD", Member(Of TextBox)(Member(Of PatientDemographic)(mfrmMain.MdiChildren(0), "Demographic"), "txtVersion").Text)
    End Sub

End Class
