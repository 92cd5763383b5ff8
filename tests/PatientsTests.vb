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

    Private ReadOnly mobjSite As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Soldevo\HEROCMS\")
    Private ReadOnly mobjUser As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\" & Proxy.User)
    Private ReadOnly mobjOld() As Object = {mobjSite.GetValue("SiteUrl"), mobjUser.GetValue("SiteWebService"), mobjSite.GetValue("CardReader")}
    Private ReadOnly mfrmMain As HeroApplication

    Private mintSeat As Integer

    Public Sub New(ByVal objHost As ServerHost)
        Dim objUri As New Uri(objHost.Url)
        mobjSite.SetValue("SiteUrl", objUri.Authority)
        mobjUser.SetValue("SiteWebService", objUri.AbsolutePath.TrimStart("/"c))
        mobjSite.SetValue("CardReader", True)
        ' each test starts from the default window sizes, not a layout saved by an earlier run
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Soldevo\HEROCMS\FormLayout\" & Proxy.User & "\Patient", False)
        mintSeat = ClientStartTests.Seat("INSERT INTO licence (""user"", machine) VALUES (@user, @machine) RETURNING licenceid")
        mfrmMain = New HeroApplication
        mfrmMain.Show()
        Dim dtmEnd As Date = Now.AddSeconds(60)
        Do Until Item(Of Timer)(mfrmMain, "objLicenceTimer").Interval = 30000 Or Now > dtmEnd
            Application.DoEvents()
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mfrmMain.Dispose()
        ClientStartTests.Seat("DELETE FROM licence WHERE licenceid = @licenceid", mintSeat)
        If mobjOld(0) Is Nothing Then mobjSite.DeleteValue("SiteUrl") Else mobjSite.SetValue("SiteUrl", mobjOld(0))
        If mobjOld(1) Is Nothing Then mobjUser.DeleteValue("SiteWebService") Else mobjUser.SetValue("SiteWebService", mobjOld(1))
        If mobjOld(2) Is Nothing Then mobjSite.DeleteValue("CardReader") Else mobjSite.SetValue("CardReader", mobjOld(2))
    End Sub

    ''' <summary>A control or member of a form by its name (the designer's Friend WithEvents).</summary>
    Private Shared Function Item(Of T)(ByVal objOwner As Object, ByVal strName As String) As T
        Dim objProperty As PropertyInfo = objOwner.GetType.GetProperty(strName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        If objProperty IsNot Nothing Then Return CType(objProperty.GetValue(objOwner, Nothing), T)
        Return CType(objOwner.GetType.GetField(strName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(objOwner), T)
    End Function

    ''' <summary>Runs objAction on the next modal window (a find dialog or a message box) once it shows.</summary>
    Private Shared Sub OnDialog(ByVal objAction As Action(Of Form))
        Dim objTimer As New Timer With {.Interval = 200}
        AddHandler objTimer.Tick, Sub()
                                      For Each frmF As Form In Application.OpenForms
                                          If frmF.Visible And frmF.MdiParent Is Nothing And Not TypeOf frmF Is HeroApplication Then
                                              objTimer.Stop()
                                              objAction(frmF)
                                              Exit For
                                          End If
                                      Next
                                  End Sub
        objTimer.Start()
    End Sub

    Private Sub Menu(ByVal strName As String)
        Item(Of MenuItem)(mfrmMain, strName).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>File›New›Patient, the demographic tab filled as a user types it, then Save.</summary>
    Private Function NewPatient(ByVal strLastName As String, ByVal strFirstName As String, ByVal strHealthNo As String) As Patient
        Menu("mnuFileNewPatient")
        Dim frmPatient As Patient = CType(mfrmMain.MdiChildren(mfrmMain.MdiChildren.Length - 1), Patient)
        frmPatient.Activate()
        Dim ctlDemographic As PatientDemographic = Item(Of PatientDemographic)(frmPatient, "Demographic")
        Item(Of TextBox)(ctlDemographic, "txtLastName").Text = strLastName
        Item(Of TextBox)(ctlDemographic, "txtFirstName").Text = strFirstName
        Item(Of TextBox)(ctlDemographic, "txtHealthNo").Text = strHealthNo
        Item(Of TextBox)(ctlDemographic, "txtVersion").Text = "AB"
        Item(Of ComboBox)(ctlDemographic, "cboSex").Text = "F"
        Item(Of HeroControl.DatePicker)(ctlDemographic, "dtpBirthDate").Value = #3/4/1970#
        Item(Of TextBox)(ctlDemographic, "txtArea1").Text = "416"
        Item(Of TextBox)(ctlDemographic, "txtPrefix1").Text = "555"
        Item(Of TextBox)(ctlDemographic, "txtSuffix1").Text = "0199"
        Return frmPatient
    End Function

    ''' <summary>The record command Save on a window: its changes, if any, written.</summary>
    Private Shared Function Save(ByVal frmF As Form) As Boolean
        With CType(frmF, HeroClass._Interface.IRecord)
            Return Not .Compare() OrElse .Save()
        End With
    End Function

    ''' <summary>File›Open›Patient: the find dialog gets the text, searches and opens what it found.</summary>
    Private Function OpenPatient(ByVal strBox As String, ByVal strText As String) As Integer
        Dim intRows As Integer = -1
        OnDialog(Sub(frmFind As Form)
                     Item(Of TextBox)(frmFind, strBox).Text = strText
                     Item(Of Button)(frmFind, "cmdFind").PerformClick()
                     intRows = Item(Of Grid)(frmFind, "ctlGrid").RowCount
                     Item(Of Button)(frmFind, IIf(intRows > 0, "cmdOK", "cmdCancel")).PerformClick()
                 End Sub)
        Menu("mnuFileOpenPatient")
        Return intRows
    End Function

    <Fact>
    Public Sub NewPatientIsSavedAndFoundByName()
        Dim strLastName As String = "Pat" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim frmPatient As Patient = NewPatient(strLastName, "Ann", CStr(1000000000L + New Random().Next(1, 99999999)))
        Assert.True(Save(frmPatient))
        HeroApplication.SaveAndClose()
        Assert.Empty(mfrmMain.MdiChildren)

        Assert.Equal(1, OpenPatient("txtLastName", strLastName))
        frmPatient = Assert.IsType(Of Patient)(Assert.Single(mfrmMain.MdiChildren))
        Assert.Equal(strLastName, Item(Of TextBox)(Item(Of PatientDemographic)(frmPatient, "Demographic"), "txtLastName").Text)
    End Sub

    <Fact>
    Public Sub FindWithEmptyFieldsIsRefused()
        Assert.Equal(0, OpenPatient("txtLastName", "   "))
        Assert.Empty(mfrmMain.MdiChildren)
    End Sub

    <Fact>
    Public Sub ChartTabReadsItsView()
        Dim strLastName As String = "Pat" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim frmPatient As Patient = NewPatient(strLastName, "Cy", "")
        Assert.True(Save(frmPatient))
        frmPatient.Close()
        Assert.Equal(1, OpenPatient("txtLastName", strLastName))
        frmPatient = CType(mfrmMain.MdiChildren(0), Patient)
        Dim objDataSet As CdsDataSet = Item(Of CdsDataSet)(frmPatient, "mobjDataSet")
        Dim objAlert As CdsDataSet.Alert = objDataSet.Alerts.NewAlert
        objAlert.SetParentRow(objDataSet.Patients(0))
        objAlert.Notes = "Latex " & strLastName
        objDataSet.Alerts.AddAlert(objAlert)
        Assert.True(Save(frmPatient))
        frmPatient.Close()

        Assert.Equal(1, OpenPatient("txtLastName", strLastName))
        frmPatient = CType(mfrmMain.MdiChildren(0), Patient)
        Item(Of TabControl)(frmPatient, "tabControl").SelectedTab = Item(Of TabPage)(frmPatient, "tabAlert")
        Application.DoEvents()
        Dim objRead As CdsDataSet = Item(Of CdsDataSet)(Item(Of Object)(frmPatient, "Alert"), "mobjDataSet")
        Assert.Equal("Latex " & strLastName, Assert.Single(objRead.Alerts).Notes)
    End Sub

    <Fact(Skip:="the list read races the window under Mono and may hang (issue 10)")>
    Public Sub PatientsListShowsThePatientsOfAStatus()
        Dim strLastName As String = "Pat" & Guid.NewGuid.ToString("N").Substring(0, 8)
        NewPatient(strLastName, "Di", CStr(1000000000L + New Random().Next(1, 99999999)))
        HeroApplication.SaveAndClose()
        Menu("mnuFileListPatient")
        Dim frmPatients As Patients = Assert.IsType(Of Patients)(mfrmMain.ActiveMdiChild)
        Item(Of ComboBox)(frmPatients, "cboStatus").Text = "Open"
        Dim dtmEnd As Date = Now.AddSeconds(20)
        Do Until Item(Of PatientsDataSet)(frmPatients, "mobjDataSet") IsNot Nothing Or Now > dtmEnd
            Application.DoEvents()
        Loop
        Assert.Single(Item(Of PatientsDataSet)(frmPatients, "mobjDataSet").Names.Select("LastName = '" & strLastName & "'"))
    End Sub

    <Fact(Skip:="the chosen provider does not reach the toolbar yet (issue 10)")>
    Public Sub ProviderChosenShowsOnTheToolbar()
        Dim strLastName As String = "Doc" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim objDataSet As New ProviderDataSet
        objDataSet.EnforceConstraints = False
        objDataSet.Providers.AddProvider(objDataSet.Providers.NewProvider)
        Dim objName As ProviderDataSet.Name = objDataSet.Names.NewName
        objName.SetParentRow(objDataSet.Providers(0))
        objDataSet.Names.AddName(objName)
        objName.LastName = strLastName
        objName.FirstName = "Eve"
        Dim objNameType As ProviderDataSet.NameType = objDataSet.NameTypes.NewNameType
        objNameType.SetParentRow(objName)
        objDataSet.NameTypes.AddNameType(objNameType)
        objNameType.Code = "Legal"
        Dim objRole As ProviderDataSet.Role = objDataSet.Roles.NewRole
        objRole.SetParentRow(objDataSet.Providers(0))
        objDataSet.Roles.AddRole(objRole)
        Dim objRoleID As ProviderDataSet.RoleID = objDataSet.RoleIDs.NewRoleID
        objRoleID.SetParentRow(objRole)
        objDataSet.RoleIDs.AddRoleID(objRoleID)
        objRoleID.Identifier = "012345"
        objRoleID.SubIdentifier = "00"
        Dim objMessage As New HeroMessage With {.InDataSet = 13, .Operation = Operation.Add, .Data = New Xml.XmlDataDocument(objDataSet)}
        Assert.True(CInt(New Proxy().Execute(objMessage).RetValue) > 0)

        OnDialog(Sub(frmFind As Form)
                     Item(Of TextBox)(frmFind, "txtLastName").Text = strLastName
                     Item(Of Button)(frmFind, "cmdFind").PerformClick()
                     Item(Of Button)(frmFind, "cmdOK").PerformClick()
                 End Sub)
        Menu("mnuFileProvider")
        Assert.Equal(strLastName & ", Eve - 012345.00", Item(Of Control)(mfrmMain, "lblProvider").Text)
        Assert.Equal(strLastName, Assert.Single(HeroApplication.Provider.Names).LastName)
    End Sub

    ''' <summary>A health card's track typed into the main window, as the reader sends it.</summary>
    Private Sub Swipe(ByVal strHealthNo As String, ByVal strName As String)
        For Each chrKey As Char In "%B610054" & strHealthNo & "^" & strName & "^2812xxx119700304AB" & vbCr
            GetType(Control).GetMethod("OnKeyPress", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(mfrmMain, New Object() {New KeyPressEventArgs(chrKey)})
        Next
        Application.DoEvents()
    End Sub

    <Fact(Skip:="the card reader patient leaves typed columns empty (issue 10)")>
    Public Sub CardSwipeCreatesThenFindsThePatient()
        Dim strHealthNo As String = CStr(1000000000L + New Random().Next(1, 99999999))
        Dim strLastName As String = "Card" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Swipe(strHealthNo, UCase(strLastName) & "/JOHN PAUL")
        Dim frmPatient As Patient = Assert.IsType(Of Patient)(Assert.Single(mfrmMain.MdiChildren))
        Dim ctlDemographic As PatientDemographic = Item(Of PatientDemographic)(frmPatient, "Demographic")
        Assert.Equal(strLastName, Item(Of TextBox)(ctlDemographic, "txtLastName").Text)
        Assert.Equal(strHealthNo, Item(Of TextBox)(ctlDemographic, "txtHealthNo").Text)
        HeroApplication.SaveAndClose()
        Assert.Empty(mfrmMain.MdiChildren)

        Threading.Thread.Sleep(2600)
        Swipe(strHealthNo, UCase(strLastName) & "/JOHN PAUL")
        frmPatient = Assert.IsType(Of Patient)(Assert.Single(mfrmMain.MdiChildren))
        Assert.Single(Item(Of CdsDataSet)(frmPatient, "mobjDataSet").Patients)
        Assert.Equal(strLastName, Item(Of TextBox)(Item(Of PatientDemographic)(frmPatient, "Demographic"), "txtLastName").Text)
    End Sub

End Class
