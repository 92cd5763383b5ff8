Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports HeroClass
Imports HeroClass._Interface
Imports PelreNex

''' <summary>
''' Setup against the test host, from the client's start: the provider, insurer, code and configuration
''' windows through the main window's File menus, Save and Print, and the find dialogs those menus show.
''' </summary>
Public Class SetupTests
    Implements IClassFixture(Of AdminHost), IDisposable

    ''' <summary>A user of this machine with its password (.ci/run makes it, README), who logs on as an administrator.</summary>
    Friend Const LogOnUser As String = "herotest"

    Private ReadOnly mobjClientSite As ClientSite
    Private ReadOnly mstrRun As String = Guid.NewGuid.ToString("N").Substring(0, 8)
    Private ReadOnly mlstMessages As New List(Of String)
    Private ReadOnly mqueDialogs As New Queue(Of Action(Of Form))
    Private mfrmMain As HeroApplication

    ''' <summary>The client's settings point at the test host, the site's number set (README).</summary>
    Public Sub New(ByVal objHost As AdminHost)
        mobjClientSite = New ClientSite(objHost.Url)
        mobjClientSite.SetValue("SiteNo", "1")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjClientSite.Dispose()
    End Sub

    ''' <summary>
    ''' As Sub Main: the main window is shown (its seat granted for the run) and the test runs once the licence check
    ''' passed, behind the licence gate when strLicence names the flag and its menu items (ShowMainLicensed). A dialog that
    ''' shows is handed to the next action queued for it; a message box is closed and its text kept.
    ''' </summary>
    Private Sub Run(ByVal subTest As Action, ByVal ParamArray strLicence() As String)
        Dim objWatch As New Timer With {.Interval = 100}
        Dim blnBusy As Boolean
        Dim subAgain As Action(Of Form) = Nothing
        AddHandler objWatch.Tick, Sub()
                                      For Each frmF As Form In Application.OpenForms.Cast(Of Form).ToArray
                                          If Not frmF.Modal Then Continue For
                                          Dim objText As FieldInfo = frmF.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                                          If objText IsNot Nothing Or mqueDialogs.Count = 0 And subAgain Is Nothing And Not blnBusy Then
                                              mlstMessages.Add(frmF.Text & ": " & CStr(objText?.GetValue(frmF)))
                                              frmF.Close()
                                          ElseIf Not blnBusy Then
                                              ' run from the message loop, not in this tick, so that the message boxes it shows are closed
                                              Dim subDialog As Action(Of Form) = If(subAgain, mqueDialogs.Dequeue())
                                              subAgain = Nothing
                                              blnBusy = True
                                              frmF.BeginInvoke(New MethodInvoker(Sub()
                                                                                     ' not beneath a find dialog's search, which pumps
                                                                                     ' messages (its timer's first one): at the next tick
                                                                                     If New Diagnostics.StackTrace().GetFrames().Any(Function(f) f.GetMethod.Name = "cmdFind_Click") Then
                                                                                         subAgain = subDialog
                                                                                     Else
                                                                                         subDialog(frmF)
                                                                                     End If
                                                                                     blnBusy = False
                                                                                 End Sub))
                                          End If
                                      Next
                                  End Sub
        objWatch.Start()
        ' the window sizes kept from earlier runs, reset as View›Reset Form Size does: Mono's font widens the windows each time
        For Each strForm As String In New String() {"Provider", "Insurer", "Code", "Fee", "CodeComplex", "SuperCode", "Configuration"}
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Soldevo\HEROCMS\FormLayout\" & Proxy.User & "\" & strForm, False)
        Next
        Dim intLicenceId As Integer = ClientStartTests.Seat("INSERT INTO licence (""user"", machine) VALUES (@user, @machine) RETURNING licenceid")
        Try
            mfrmMain = If(strLicence.Length, ShowMainLicensed(strLicence(0), strLicence.Skip(1).ToArray), ShowMain())
            subTest()
        Finally
            mfrmMain.Dispose()
            objWatch.Dispose()
            ClientStartTests.Seat("DELETE FROM licence WHERE licenceid = @licenceid", intLicenceId)
        End Try
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal ctlParent As Control, ByVal strName As String) As T
        Return CType(ctlParent.Controls.Find(strName, True)(0), T)
    End Function

    Private Shared Sub SetText(ByVal ctlParent As Control, ByVal strName As String, ByVal strText As String)
        Find(Of Control)(ctlParent, strName).Text = strText
    End Sub

    ''' <summary>A menu item of the main window clicked; the window it opened.</summary>
    Private Function Menu(ByVal strItem As String) As Form
        Dim lstOld As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        Member(Of MenuItem)(mfrmMain, strItem).PerformClick()
        Dim dtmEnd As Date = Now.AddSeconds(5)
        Do
            Pump()
            Menu = Application.OpenForms.Cast(Of Form).Except(lstOld).SingleOrDefault(Function(frmF) frmF.MdiParent Is mfrmMain)
        Loop Until Menu IsNot Nothing Or Now > dtmEnd
    End Function

    ''' <summary>
    ''' Handles the waiting messages. Mono hands the paint of a window that is gone (one of an earlier test's main windows)
    ''' on and fails to paint it; that is let go (as in ClientStartTests).
    ''' </summary>
    Private Shared Sub Pump()
        Try
            Application.DoEvents()
        Catch objException As ArgumentException When objException.Message = "Form must be MdiChild"
        End Try
    End Sub

    ''' <summary>File›Save of the window, as HeroApplication.Save saves the active one (Mono makes a child window active
    ''' only now and then under the test's display).</summary>
    Private Shared Function Save(ByVal frmForm As Form) As Boolean
        Save = True
        With CType(frmForm, IRecord)
            If .Compare() Then Save = .Save()
        End With
    End Function

    ''' <summary>File›Print of the window, as the main window's PrintSub prints the active one.</summary>
    Private Shared Sub Print(ByVal frmForm As Form)
        Assert.True(CType(frmForm, IRecord).Print(2))
    End Sub

    ''' <summary>The next find dialog shown: the text typed into strBox, Find, the count found kept, then OK.</summary>
    Private Sub Pick(ByVal strBox As String, ByVal strText As String, ByVal lstFound As List(Of Integer))
        mqueDialogs.Enqueue(Sub(frmFind)
                                SetText(frmFind, strBox, strText)
                                Find(Of Button)(frmFind, "cmdFind").PerformClick()
                                lstFound.Add(Find(Of Grid)(frmFind, "ctlGrid").RowCount)
                                Find(Of Button)(frmFind, "cmdOK").PerformClick()
                            End Sub)
    End Sub

    <Fact>
    Public Sub ProvidersAreSavedWithTheirRoleAndSecurityFoundAndOpened()
        Run(Sub()
                Dim strProviderNo As String = CStr(New Random().Next(100000, 999990))
                For Each strName As String In New String() {"A", "B"}
                    Dim frmProvider As Form = Menu("mnuFileNewSetupProvider")
                    If strName = "A" Then
                        ' a new provider can't be printed yet
                        Print(frmProvider)
                        Assert.Contains("Please save it", Assert.Single(mlstMessages))
                        mlstMessages.Clear()
                    End If
                    SetText(frmProvider, "txtLastName", "Setup" & mstrRun & strName)
                    SetText(frmProvider, "txtFirstName", "Ann")
                    SetText(frmProvider, "txtProviderNo", strProviderNo & Asc(strName))
                    Dim ctlRoles As Grid = Find(Of Grid)(Find(Of Control)(frmProvider, "Demographic"), "ctlGrid")
                    ctlRoles.RowCount = 1
                    ctlRoles(0, 0) = "0000" ' group number
                    ctlRoles(0, 1) = "Provider" ' role type
                    Dim tabControl As TabControl = Find(Of TabControl)(frmProvider, "tabControl")
                    tabControl.SelectedIndex = 1 ' Schedule
                    tabControl.SelectedIndex = 2 ' Security
                    Pump()
                    Dim ctlSecurity As Grid = Find(Of Grid)(Find(Of Control)(frmProvider, "Security"), "ctlGrid")
                    ctlSecurity.RowCount = 1
                    ctlSecurity(0, 0) = "Reception" ' role type
                    ctlSecurity(0, 2) = "user" & strName & mstrRun
                    Assert.True(Save(frmProvider), String.Join(vbLf, mlstMessages))
                    ' saved again from the same window: the same record; closed, it asks nothing
                    SetText(frmProvider, "txtFirstName", "Anne")
                    Assert.True(Save(frmProvider), String.Join(vbLf, mlstMessages))
                    frmProvider.Close()
                    Assert.Empty(mlstMessages)
                Next

                ' File›Provider: the first search ("*") lists the site's providers; one found by name becomes the working one
                Dim intAll As Integer
                mqueDialogs.Enqueue(Sub(frmFind)
                                        Dim dtmEnd As Date = Now.AddSeconds(10)
                                        Do While Member(Of Timer)(frmFind, "objTimer").Enabled And Now < dtmEnd
                                            Pump()
                                        Loop
                                        intAll = Find(Of Grid)(frmFind, "ctlGrid").RowCount
                                        SetText(frmFind, "txtLastName", "Setup" & mstrRun & "B")
                                        Find(Of Button)(frmFind, "cmdFind").PerformClick()
                                        Find(Of Button)(frmFind, "cmdOK").PerformClick()
                                    End Sub)
                Member(Of MenuItem)(mfrmMain, "mnuFileProvider").PerformClick()
                Assert.True(intAll >= 2, intAll & " providers")
                Assert.Equal(strProviderNo & Asc("B"), HeroApplication.Provider.RoleIDs.Cast(Of ProviderDataSet.RoleID).Single.Identifier)

                ' Open›Setup›Provider: found by name, opened with its tabs
                Dim lstFound As New List(Of Integer)
                Pick("txtLastName", "Setup" & mstrRun, lstFound)
                Dim frmOpen As Form = Menu("mnuFileOpenSetupProvider")
                Assert.Equal(2, lstFound.Single)
                Assert.Equal("Anne", Find(Of Control)(frmOpen, "txtFirstName").Text)
                Find(Of TabControl)(frmOpen, "tabControl").SelectedIndex = 2 ' Security
                Pump()
                Assert.Single(CType(CType(frmOpen, IData).DataSet, ProviderDataSet).SecurityUsers.Cast(Of ProviderDataSet.SecurityUser).Where(Function(objUser) objUser.Code.EndsWith(mstrRun)))
                Assert.Empty(mlstMessages)
            End Sub)
    End Sub

    <Fact>
    Public Sub InsurersAreSavedFoundAndOpened()
        Run(Sub()
                For Each strName As String In New String() {"A", "B"}
                    Dim frmInsurer As Form = Menu("mnuFileNewSetupInsurer")
                    SetText(frmInsurer, "txtName", "Setup" & mstrRun & strName)
                    SetText(frmInsurer, "txtCity", "Toronto")
                    If strName = "A" Then
                        ' the insurer's statement: not before it is saved
                        Print(frmInsurer)
                        Assert.Contains("Please save it", Assert.Single(mlstMessages))
                        mlstMessages.Clear()
                    End If
                    Assert.True(Save(frmInsurer), String.Join(vbLf, mlstMessages))
                Next

                ' Open›Setup›Insurer
                Dim lstFound As New List(Of Integer)
                Pick("txtName", "Setup" & mstrRun, lstFound)
                Dim frmOpen As Form = Menu("mnuFileOpenSetupInsurer")
                Assert.Equal(2, lstFound.Single)
                Assert.Equal("Setup" & mstrRun & "A", Find(Of Control)(frmOpen, "txtName").Text)
                Assert.Equal("Toronto", Find(Of Control)(frmOpen, "txtCity").Text)
                ' the window's own Open opens the insurer picked in it
                Pick("txtName", "Setup" & mstrRun & "B", lstFound)
                ClientStartTests.ButtonClick(Member(Of ToolBar)(frmOpen, "tlbMain"), Member(Of ToolBarButton)(frmOpen, "btnOpen"))
                Assert.Equal("Setup" & mstrRun & "B", Find(Of Control)(frmOpen, "txtName").Text)
                Assert.Empty(mlstMessages)
            End Sub)
    End Sub

    ''' <summary>
    ''' Drug favourites (licensed by IsCms): a drug of the master found in an Rx's drug look-up is inserted as a favourite of
    ''' the Rx's provider, picked by name with its Provider button; the favourites list it.
    ''' </summary>
    <Fact>
    Public Sub ADrugIsInsertedAsAFavouriteOfTheProviderPickedByName()
        Run(Sub()
                Dim frmProvider As Form = Menu("mnuFileNewSetupProvider")
                SetText(frmProvider, "txtLastName", "Drug" & mstrRun)
                SetText(frmProvider, "txtProviderNo", CStr(New Random().Next(100000, 999990)))
                Dim ctlRoles As Grid = Find(Of Grid)(Find(Of Control)(frmProvider, "Demographic"), "ctlGrid")
                ctlRoles.RowCount = 1
                ctlRoles(0, 0) = "0000" ' group number
                ctlRoles(0, 1) = "Provider" ' role type
                Assert.True(Save(frmProvider), String.Join(vbLf, mlstMessages))
                Dim frmDrug As Form = Menu("mnuFileNewSetupCodeDrug")
                SetText(frmDrug, "txtGeneric", "Generic" & mstrRun)
                SetText(frmDrug, "txtStrength", "5 mg")
                Assert.True(Save(frmDrug), String.Join(vbLf, mlstMessages))

                Dim frmRx As Form = Menu("mnuFileNewRx")
                Dim lstFound As New List(Of Integer)
                Pick("txtLastName", "Drug" & mstrRun, lstFound)
                Find(Of Button)(frmRx, "cmdProvider").PerformClick()
                Assert.Equal(1, lstFound.Single)
                ' the drug look-up of the Rx's first item, its search run by its timer after each step: favourites off; the drug
                ' found and inserted, favourites on; the favourites listed
                Dim intFavourites As Integer = -1
                mqueDialogs.Enqueue(Sub(frmFind)
                                        If Find(Of CheckBox)(frmFind, "chkFavourite").Checked Then InvokeClick(Find(Of CheckBox)(frmFind, "chkFavourite"))
                                    End Sub)
                mqueDialogs.Enqueue(Sub(frmFind)
                                        SetText(frmFind, "txtGeneric", "Generic" & mstrRun)
                                        Find(Of Button)(frmFind, "cmdFind").PerformClick()
                                        Find(Of Grid)(frmFind, "ctlGrid").Row = 0
                                        Assert.True(Find(Of Button)(frmFind, "cmdInsert").Enabled)
                                        Find(Of Button)(frmFind, "cmdInsert").PerformClick()
                                        InvokeClick(Find(Of CheckBox)(frmFind, "chkFavourite"))
                                    End Sub)
                mqueDialogs.Enqueue(Sub(frmFind)
                                        intFavourites = Find(Of Grid)(frmFind, "ctlGrid").RowCount
                                        ' off again: the look-up keeps the choice for the user's next search
                                        InvokeClick(Find(Of CheckBox)(frmFind, "chkFavourite"))
                                        Find(Of Button)(frmFind, "cmdCancel").PerformClick()
                                    End Sub)
                Dim ctlScript As Script = Member(Of Script)(frmRx, "Script")
                GetType(Script).GetMethod("ctlGrid_LookUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ctlScript, New Object() {0, 1, False})
                Assert.Equal(1, intFavourites)
                Assert.Empty(mlstMessages)
                ' the drug window's own New starts a blank drug, and its own Open shows the drug picked in it
                ClientStartTests.ButtonClick(Member(Of ToolBar)(frmDrug, "tlbMain"), Member(Of ToolBarButton)(frmDrug, "btnNewCode"))
                Assert.Equal("", Find(Of Control)(frmDrug, "txtStrength").Text)
                Pick("txtGeneric", "Generic" & mstrRun, lstFound)
                ClientStartTests.ButtonClick(Member(Of ToolBar)(frmDrug, "tlbMain"), Member(Of ToolBarButton)(frmDrug, "btnOpenCode"))
                Assert.Equal("5 mg", Find(Of Control)(frmDrug, "txtStrength").Text)
            End Sub, "mblnIsCms", "mnuFileNewSetupCodeDrug", "mnuFileNewRx")
    End Sub

    ''' <summary>A click on a control as the user gives it (a check box's Checked toggled, then its Click).</summary>
    Private Shared Sub InvokeClick(ByVal ctlControl As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ctlControl, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>A code typed into the code editor that the menu item opened.</summary>
    Private Function NewCode(ByVal strItem As String, ByVal strCode As String) As Form
        NewCode = Menu(strItem)
        SetText(NewCode, "txtCode", strCode)
        SetText(NewCode, "txtDescription", "Setup " & strCode)
    End Function

    <Fact>
    Public Sub CodesAreSavedAndADuplicateShowsItsMessage()
        Run(Sub()
                Assert.True(Save(NewCode("mnuFileNewSetupCodeDiagnosis", "A" & mstrRun)), String.Join(vbLf, mlstMessages))
                Assert.True(Save(NewCode("mnuFileNewSetupCodeDiagnosis", "B" & mstrRun)), String.Join(vbLf, mlstMessages))
                Assert.False(Save(NewCode("mnuFileNewSetupCodeDiagnosis", "a" & mstrRun)))
                Assert.Contains("already exists", Assert.Single(mlstMessages))
                mlstMessages.Clear()

                ' Open›Setup›Code›Diagnosis: the code picked in the look up opens in its editor
                Dim lstFound As New List(Of Integer)
                Pick("txtCode", "A" & mstrRun, lstFound)
                Dim frmCode As Form = Menu("mnuFileOpenSetupCodeDiagnosis")
                Assert.Equal("Setup A" & mstrRun, Find(Of Control)(frmCode, "txtDescription").Text)
                Assert.Equal(1, lstFound.Single)
                ' the window's own Open opens the code picked in it, and its New starts a blank code
                Pick("txtCode", "B" & mstrRun, lstFound)
                ClientStartTests.ButtonClick(Member(Of ToolBar)(frmCode, "tlbMain"), Member(Of ToolBarButton)(frmCode, "btnOpen"))
                Assert.Equal("Setup B" & mstrRun, Find(Of Control)(frmCode, "txtDescription").Text)
                ClientStartTests.ButtonClick(Member(Of ToolBar)(frmCode, "tlbMain"), Member(Of ToolBarButton)(frmCode, "btnNew"))
                Assert.Equal("", Find(Of Control)(frmCode, "txtDescription").Text)
                Assert.True(Find(Of Control)(frmCode, "txtCode").Enabled)

                ' a procedure with its fee (the colour look up offers no New: colours are set on codes that exist)
                Dim frmFee As Form = NewCode("mnuFileNewSetupCodeProcedure", "P" & mstrRun)
                Assert.IsType(Of Fee)(frmFee)
                Assert.True(Save(frmFee), String.Join(vbLf, mlstMessages))
                ' the super code editor, as the bill's SuperCode menu opens it
                Dim frmSuperCode As Form
                HeroApplication.NewCode(New HeroControl.LookUpInfo With {.Name = "SuperCode", .CodeTable = "SUPERCODE", .DataSet = 29})
                frmSuperCode = Application.OpenForms.OfType(Of SuperCode).Last
                SetText(frmSuperCode, "txtCode", "S" & mstrRun)
                SetText(frmSuperCode, "txtDescription", "Setup super code")
                ' an item without a suffix: saved, the window asks nothing at its close
                Dim ctlItems As Grid = Find(Of Grid)(frmSuperCode, "ctlGrid")
                ctlItems.RowCount = 1
                ctlItems(0, 0) = "P" & mstrRun
                ctlItems(0, 6) = 1
                Assert.True(Save(frmSuperCode), String.Join(vbLf, mlstMessages))
                frmSuperCode.Close()
                Assert.Empty(mlstMessages)
            End Sub)
    End Sub

    <Fact>
    Public Sub ConfigurationSaveWritesTheRegistryAndExits()
        Dim objOld As New Dictionary(Of String, Object)
        For Each strName As String In mobjClientSite.Site.GetValueNames()
            objOld(strName) = mobjClientSite.Site.GetValue(strName)
        Next
        Try
            Run(Sub()
                    Dim frmConfiguration As Form = Menu("mnuFileOpenSetupConfiguration")
                    Assert.Equal(mobjClientSite.Site.GetValue("SiteUrl"), Find(Of Control)(frmConfiguration, "txtSiteUrl").Text)
                    SetText(frmConfiguration, "txtSmtp", "smtp" & mstrRun)

                    Assert.True(Save(frmConfiguration))
                    Pump() ' the quit that Application.Exit posts is taken here
                    Assert.Equal("smtp" & mstrRun, mobjClientSite.Site.GetValue("Smtp"))
                    Assert.Contains("exited", Assert.Single(mlstMessages))
                End Sub)
        Finally
            For Each strName As String In mobjClientSite.Site.GetValueNames()
                If Not objOld.ContainsKey(strName) Then mobjClientSite.Site.DeleteValue(strName)
            Next
            For Each objValue As KeyValuePair(Of String, Object) In objOld
                mobjClientSite.SetValue(objValue.Key, objValue.Value)
            Next
        End Try
    End Sub

    ''' <summary>
    ''' Configuration's Server, Misc and Domain, whose buttons show to an administrator who logged on (the LogOn setting):
    ''' a wrong password is refused, then the right one is taken; and File›Change Password, which the log on enables.
    ''' </summary>
    <Fact>
    Public Sub AnAdministratorWhoLoggedOnRunsServerMiscAndDomainAndIsToldAWrongOldPassword()
        Dim strUser As String = Proxy.User
        mobjClientSite.SetValue("LogOn", True)
        Proxy.User = LogOnUser
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\" & LogOnUser).SetValue("SiteWebService", _
            Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Soldevo\HEROCMS\" & strUser).GetValue("SiteWebService"))
        For Each strPassword As String In New String() {"wrong", LogOnUser}
            mqueDialogs.Enqueue(Sub(frmLogOn)
                                    SetText(frmLogOn, "txtUserName", LogOnUser)
                                    SetText(frmLogOn, "txtPassword", strPassword)
                                    Find(Of Button)(frmLogOn, "cmdOk").PerformClick()
                                End Sub)
        Next
        Try
            Run(Sub()
                    Assert.Contains("incorrect", Assert.Single(mlstMessages))
                    mlstMessages.Clear()
                    Dim frmConfiguration As Form = Menu("mnuFileOpenSetupConfiguration")
                    Dim strWait As String = CStr(New Random().Next(1, 1000))
                    Dim strShown As String = Nothing
                    mqueDialogs.Enqueue(Sub(frmMisc)
                                            SetText(frmMisc, "txtLetter1Wait", strWait)
                                            Find(Of Button)(frmMisc, "cmdOK").PerformClick()
                                        End Sub)
                    mqueDialogs.Enqueue(Sub(frmMisc)
                                            strShown = Find(Of Control)(frmMisc, "txtLetter1Wait").Text
                                            frmMisc.Close()
                                        End Sub)
                    For intTime As Integer = 1 To 2
                        Find(Of Button)(frmConfiguration, "cmdMisc").PerformClick()
                    Next
                    Assert.Equal(strWait, strShown)

                    ' two domains added are listed when the dialog shows again; a domain added twice is refused
                    Dim lstDomains As New List(Of String)
                    For Each strCode As String In New String() {"D", "E", "D"}
                        mqueDialogs.Enqueue(Sub(frmDomain)
                                                SetText(frmDomain, "txtCode", strCode & mstrRun)
                                                Find(Of Button)(frmDomain, "cmdAdd").PerformClick()
                                                frmDomain.Close()
                                            End Sub)
                    Next
                    mqueDialogs.Enqueue(Sub(frmDomain)
                                            lstDomains.AddRange(Find(Of ListBox)(frmDomain, "lstDomain").Items.Cast(Of String))
                                            frmDomain.Close()
                                        End Sub)
                    For intTime As Integer = 1 To 4
                        Find(Of Button)(frmConfiguration, "cmdDomain").PerformClick()
                    Next
                    Assert.Contains("already exists", Assert.Single(mlstMessages))
                    Assert.Equal(2, lstDomains.Where(Function(strDomain) strDomain.Contains(mstrRun)).Count)

                    ' Server: the database file picked in the file dialog is attached; each of its two SQL Server scripts shows
                    ' the error it meets
                    Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "site" & mstrRun & ".mdf")
                    IO.File.WriteAllText(strFile, "")
                    mlstMessages.Clear()
                    mqueDialogs.Enqueue(Sub(frmServer) frmServer.BeginInvoke(New MethodInvoker(Sub() Find(Of Button)(frmServer, "cmdFile").PerformClick())))
                    mqueDialogs.Enqueue(Sub(frmServer)
                                            Dim frmPick As Form = Application.OpenForms.Cast(Of Form).Last
                                            Dim colControls As New List(Of Control)(frmPick.Controls.Cast(Of Control))
                                            For intControl As Integer = 0 To Integer.MaxValue
                                                If intControl = colControls.Count Then Exit For
                                                colControls.AddRange(colControls(intControl).Controls.Cast(Of Control))
                                            Next
                                            colControls.OfType(Of ComboBox).First(Function(cboBox) cboBox.DropDownStyle = ComboBoxStyle.DropDown).Text = strFile
                                            colControls.OfType(Of Button).First(Function(cmdButton) cmdButton.Text.Contains("Open")).PerformClick()
                                        End Sub)
                    mqueDialogs.Enqueue(Sub(frmServer)
                                            Find(Of Button)(frmServer, "cmdOK").PerformClick()
                                            frmServer.Close()
                                        End Sub)
                    Find(Of Button)(frmConfiguration, "cmdServer").PerformClick()
                    IO.File.Delete(strFile)
                    Assert.Equal(2, mlstMessages.Count)

                    ' File›Change Password, which the log on enables: a wrong old password shows the server's message
                    mlstMessages.Clear()
                    mqueDialogs.Enqueue(Sub(frmChange)
                                            SetText(frmChange, "txtOldPassword", "wrong")
                                            SetText(frmChange, "txtNewPassword", "new")
                                            SetText(frmChange, "txtConfirmPassword", "new")
                                            Find(Of Button)(frmChange, "cmdOK").PerformClick()
                                            frmChange.Close()
                                        End Sub)
                    Member(Of MenuItem)(mfrmMain, "mnuFileChangePassword").PerformClick()
                    Assert.Contains("Could not change password.", Assert.Single(mlstMessages))
                End Sub)
        Finally
            Proxy.User = strUser
            Proxy.NetworkCredential = Nothing
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Soldevo\HEROCMS\" & LogOnUser, False)
        End Try
    End Sub

End Class
