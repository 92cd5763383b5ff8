Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports PelreNex

''' <summary>
''' The client's main window as Sub Main starts it, and the commands of its menus, toolbars and
''' tree of open windows, against the test host.
''' </summary>
Public Class ClientStartTests
    Implements IClassFixture(Of ServerHost), IDisposable

    Private ReadOnly mobjClientSite As ClientSite

    ''' <summary>
    ''' The client's settings point at the test host while a test runs, as Configuration would.
    ''' </summary>
    Public Sub New(ByVal objHost As ServerHost)
        mobjClientSite = New ClientSite(objHost.Url)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjClientSite.Dispose()
    End Sub

    Private Shared Function Tree(ByVal frmMain As HeroApplication) As TreeView
        Return Member(Of TreeView)(frmMain, "trvMain")
    End Function

    Friend Shared Sub ButtonClick(ByVal tlbBar As ToolBar, ByVal btnButton As ToolBarButton)
        GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tlbBar, New Object() {New ToolBarButtonClickEventArgs(btnButton)})
    End Sub

    ''' <summary>
    ''' The seat that an administrator grants this user on this machine in the site's database (README),
    ''' granted for a test's run and taken back after it.
    ''' </summary>
    Friend Shared Function Seat(ByVal strSql As String, Optional ByVal intLicenceId As Integer = 0) As Integer
        Using objConnection As New Npgsql.NpgsqlConnection("Host=localhost;Username=hero;Password=hero;Database=herocms"), _
              objCommand As New Npgsql.NpgsqlCommand(strSql, objConnection)
            objConnection.Open()
            objCommand.Parameters.AddWithValue("user", HeroClass.Proxy.User)
            objCommand.Parameters.AddWithValue("machine", Environment.MachineName)
            objCommand.Parameters.AddWithValue("licenceid", intLicenceId)
            Return CInt(objCommand.ExecuteScalar)
        End Using
    End Function

    ''' <summary>
    ''' As Sub Main: the main window is made and shown (Load reads the site from the server), and
    ''' messages are handled until the licence check has had the server's answer and timed the next;
    ''' then the test runs and the main window is closed. A message box or dialog that shows meanwhile
    ''' is closed and fails the test with its text, so a failing server fails the test, never hangs it.
    ''' </summary>
    Private Shared Sub Run(ByVal subTest As Action(Of HeroApplication))
        Dim colMessages As New List(Of String)
        Dim objWatch As Timer = Watch(colMessages)
        Dim frmMain As HeroApplication = Nothing
        Dim dtmEnd As Date = Now.AddSeconds(60)
        Dim intLicenceId As Integer = Seat("INSERT INTO licence (""user"", machine) VALUES (@user, @machine) RETURNING licenceid")
        Try
            frmMain = New HeroApplication
            frmMain.Show()
            Dim objLicenceTimer As Timer = Member(Of Timer)(frmMain, "objLicenceTimer")
            Do Until objLicenceTimer.Enabled And objLicenceTimer.Interval = 30000 Or Now > dtmEnd Or colMessages.Count <> 0
                Pump()
            Loop
            Assert.True(objLicenceTimer.Enabled And colMessages.Count = 0, "the start or the seat check did not pass: " & String.Join(" | ", colMessages))
            subTest(frmMain)
            Pump()
        Finally
            If frmMain IsNot Nothing Then frmMain.Close() : frmMain.Dispose()
            objWatch.Dispose()
            Seat("DELETE FROM licence WHERE licenceid = @licenceid", intLicenceId)
        End Try
        Assert.True(colMessages.Count = 0, "a message showed: " & String.Join(" | ", colMessages))
    End Sub

    ''' <summary>
    ''' Handles the waiting messages. Mono hands the paint of a window that is gone (one of an earlier
    ''' test's main windows) on, fails to paint it and fails again marking it; that is let go.
    ''' </summary>
    Private Shared Sub Pump()
        Try
            Application.DoEvents()
        Catch objException As ArgumentException When objException.Message = "Form must be MdiChild"
        End Try
    End Sub

    ''' <summary>
    ''' Closes each message box or dialog that shows, keeping its caption and text.
    ''' </summary>
    Private Shared Function Watch(ByVal colMessages As List(Of String)) As Timer
        Dim objWatch As New Timer With {.Interval = 250}

        AddHandler objWatch.Tick, Sub()
                                      For Each frmF As Form In Application.OpenForms.Cast(Of Form).ToArray
                                          If frmF.Modal Then
                                              colMessages.Add(frmF.Text & ": " & CStr(frmF.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(frmF)))
                                              frmF.Close()
                                          End If
                                      Next
                                  End Sub
        objWatch.Start()
        Return objWatch
    End Function

    <Fact>
    Public Sub LoadFormPutsTheWindowInTheTreeAndClosingTakesItOut()
        Run(Sub(frmMain)
            Dim frmChild As Form = HeroApplication.LoadForm(New Configuration, Nothing)

            Assert.Same(frmMain, frmChild.MdiParent)
            Assert.Single(Tree(frmMain).Nodes)
            Assert.Same(frmChild, Tree(frmMain).Nodes(0).Tag)
            Assert.Equal("Configuration", Tree(frmMain).Nodes(0).Text)

            frmChild.Text = "Configuration 2"
            HeroApplication.RefreshTree(frmChild)
            Assert.Single(Tree(frmMain).Nodes)
            Assert.Equal("Configuration 2", Tree(frmMain).Nodes(0).Text)

            frmChild.Close()
            Assert.Empty(Tree(frmMain).Nodes)
            Assert.Empty(frmMain.MdiChildren)
            End Sub)
    End Sub

    <Fact>
    Public Sub AWindowOpensInTheSizeItWasLastGiven()
        Run(Sub(frmMain)
            Dim frmFirst As Form = HeroApplication.LoadForm(New Configuration, Nothing)
            frmFirst.Size = New Drawing.Size(720, 540)
            frmFirst.Close()

            Dim frmSecond As Form = HeroApplication.LoadForm(New Configuration, Nothing)
            Assert.Equal(New Drawing.Size(720, 540), frmSecond.Size)
            HeroApplication.RegistryKey(frmSecond).DeleteValue("FormWidth")
            HeroApplication.RegistryKey(frmSecond).DeleteValue("FormHeight")
            End Sub)
    End Sub

    <Fact>
    Public Sub NewCodeOpensTheCodeEditorOfTheLookUp()
        Run(Sub(frmMain)
            Member(Of MenuItem)(frmMain, "mnuFileNewSetupCodeDiagnosis").PerformClick()

            Dim frmChild As Form = Assert.Single(frmMain.MdiChildren)
            Assert.IsType(Of Code)(frmChild)
            Assert.Equal("Diagnosis", frmChild.Text)
            Assert.Same(frmChild, Tree(frmMain).Nodes(0).Tag)
            End Sub)
    End Sub

    <Fact>
    Public Sub OpenConfigurationOpensItsWindow()
        Run(Sub(frmMain)
            Member(Of MenuItem)(frmMain, "mnuFileOpenSetupConfiguration").PerformClick()

            Assert.IsType(Of Configuration)(Assert.Single(frmMain.MdiChildren))
            End Sub)
    End Sub

    <Fact>
    Public Sub ListPatientOpensThePatientList()
        Run(Sub(frmMain)
            Member(Of MenuItem)(frmMain, "mnuFileListPatient").PerformClick()

            Assert.IsType(Of Patients)(Assert.Single(frmMain.MdiChildren))
            ' A list shows with the tree's Lists image (TreeViewImageIndex.Lists).
            Assert.Equal(7, Tree(frmMain).Nodes(0).ImageIndex)
            End Sub)
    End Sub

    <Fact>
    Public Sub CloseClosesTheActiveWindow()
        Run(Sub(frmMain)
            Dim frmFirst As Form = HeroApplication.LoadForm(New Configuration, Nothing)
            Dim frmSecond As Form = HeroApplication.LoadForm(New Configuration, Nothing)

            Member(Of MenuItem)(frmMain, "mnuFileClose").PerformClick()

            Assert.Same(frmFirst, Assert.Single(frmMain.MdiChildren))
            Assert.Same(frmFirst, Assert.Single(Tree(frmMain).Nodes.Cast(Of TreeNode)).Tag)
            End Sub)
    End Sub

    <Fact>
    Public Sub ToolBarsDispatchByButton()
        Run(Sub(frmMain)
            ButtonClick(Member(Of ToolBar)(frmMain, "tlbAction"), Member(Of ToolBarButton)(frmMain, "btnListPatient"))
            Assert.IsType(Of Patients)(Assert.Single(frmMain.MdiChildren))

            Dim blnPushed As Boolean = Member(Of ToolBarButton)(frmMain, "btnViewStatus").Pushed
            ButtonClick(Member(Of ToolBar)(frmMain, "tlbMain"), Member(Of ToolBarButton)(frmMain, "btnViewStatus"))
            Assert.NotEqual(blnPushed, Member(Of ToolBarButton)(frmMain, "btnViewStatus").Pushed)
            Assert.Equal(Not blnPushed, Member(Of MenuItem)(frmMain, "mnuViewStatus").Checked)
            End Sub)
    End Sub

    ''' <summary>
    ''' A fresh site has no features licensed by the FMS: the clinical commands (IsCms), the recalls (IsFhn) and the
    ''' report designer (IsReport) stay off, the menu items and their buttons alike.
    ''' </summary>
    <Fact>
    Public Sub FeaturesTheFmsHasNotLicensedStayOff()
        Run(Sub(frmMain)
            For Each strName As String In New String() {"mnuFileNewEncounter", "mnuFileListRx", "mnuFileListLab", "mnuFileNewTask", _
                "mnuFileNewAttachment", "mnuFileNewSetupTemplate", "mnuFileDataPort", "mnuFileListRecall", "mnuFileNewSetupReport"}
                Assert.False(Member(Of MenuItem)(frmMain, strName).Enabled, strName)
            Next
            Assert.False(Member(Of ToolBarButton)(frmMain, "btnNewEncounter").Enabled)
            Assert.False(Member(Of ToolBarButton)(frmMain, "btnListRecall").Enabled)
            Assert.True(Member(Of MenuItem)(frmMain, "mnuFileNewPatient").Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub SelectingANodeActivatesItsWindow()
        Run(Sub(frmMain)
            Dim frmFirst As Form = HeroApplication.LoadForm(New Configuration, Nothing)
            Dim frmSecond As Form = HeroApplication.LoadForm(New Configuration, Nothing)
            Dim trvMain As TreeView = Tree(frmMain)

            Assert.Same(frmSecond, frmMain.ActiveMdiChild)
            trvMain.SelectedNode = trvMain.Nodes(0)

            Assert.Same(frmFirst, frmMain.ActiveMdiChild)
            End Sub)
    End Sub

End Class
