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

    Private ReadOnly mobjClientSite As ClientSite
    Private ReadOnly mstrRun As String = Guid.NewGuid.ToString("N").Substring(0, 10)
    Private ReadOnly mstrLastName As String = "Port" & mstrRun
    Private ReadOnly mintSeat As Integer
    Private ReadOnly mobjAnswers As DialogAnswers
    Private mobjAnswer As Func(Of Form, Boolean)
    Private mfrmMain As PelreNex.HeroApplication

    Public Sub New(ByVal objHost As AdminHost)
        mobjClientSite = New ClientSite(objHost.Url)
        Proxy.NetworkCredential = New Net.NetworkCredential(Proxy.User, "")
        mintSeat = ClientStartTests.Seat("INSERT INTO licence (""user"", machine) VALUES (@user, @machine) RETURNING licenceid")
        mobjAnswers = New DialogAnswers(Function(frmForm) mobjAnswer IsNot Nothing AndAlso mobjAnswer(frmForm))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If mfrmMain IsNot Nothing Then mfrmMain.Dispose()
        mobjAnswers.Dispose()
        Proxy.NetworkCredential = Nothing
        ClientStartTests.Seat("DELETE FROM licence WHERE licenceid = @licenceid", mintSeat)
        mobjClientSite.Dispose()
    End Sub

    ''' <summary>A File menu command, which the licence (or the administrator's role) has enabled.</summary>
    Private Sub Menu(ByVal strName As String)
        Dim mnuItem As MenuItem = Member(Of MenuItem)(mfrmMain, strName)
        Assert.True(mnuItem.Enabled, strName & " is not enabled")
        mnuItem.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>The grid of a chart tab (Alert, Risk ...), the tab chosen.</summary>
    Private Shared Function Tab(ByVal frmPatient As Form, ByVal strTab As String) As PelreNex.Grid
        Member(Of TabControl)(frmPatient, "tabControl").SelectedTab = Member(Of TabPage)(frmPatient, "tab" & strTab)
        Application.DoEvents()
        Return Member(Of PelreNex.Grid)(Member(Of Object)(frmPatient, strTab), "ctlGrid")
    End Function

    Private Shared Sub Save(ByVal frmRecord As Form)
        With CType(frmRecord, _Interface.IRecord)
            Assert.True(.Compare() AndAlso .Save(), "the record was not saved")
        End With
    End Sub

    <Fact>
    Public Sub PastEmrShowsTheAlertsAsTheyWereSavedAtTheTimeChosen()
        mfrmMain = ShowMainLicensed("mblnIsCms", "mnuFileAuditPastEmr")
        Dim frmPatient As Form = TypeNewPatient(mfrmMain, mstrLastName)
        Dim ctlAlert As PelreNex.Grid = Tab(frmPatient, "Alert")
        ctlAlert.Col = 0 : ctlAlert.Row = 0
        ctlAlert.Item(0, 0) = "LATEX" : ctlAlert.Item(0, 2) = Today : ctlAlert.Item(0, 5) = "Before"
        Save(frmPatient)
        Threading.Thread.Sleep(1100)
        Dim dtmThen As Date = Now
        Threading.Thread.Sleep(1100)
        ctlAlert.Item(0, 5) = "After"
        Save(frmPatient)

        ' File›Audit›Past EMR at the time between the two saves
        mobjAnswer = Function(frmForm)
                         If Not TypeOf frmForm Is PelreNex.PastEmr Then Return False
                         Member(Of DateTimePicker)(frmForm, "dtpDateTime").Value = dtmThen
                         Member(Of Button)(frmForm, "cmdOK").PerformClick()
                         Return True
                     End Function
        Menu("mnuFileAuditPastEmr")
        Assert.Empty(mobjAnswers.Messages)
        Assert.Equal("Before", Tab(frmPatient, "Alert").Item(0, 5))
    End Sub

    <Fact>
    Public Sub ReportLayoutSavedUnderACodeThatExistsUpdatesIt()
        mfrmMain = ShowMainLicensed("mblnIsReport", "mnuFileNewSetupReport")
        ' File›New›Setup›Report twice, the same name and context
        For Each strDescription As String In {"First", "Second"}
            Menu("mnuFileNewSetupReport")
            Dim frmDesigner As Form = mfrmMain.ActiveMdiChild
            Member(Of TextBox)(frmDesigner, "txtName").Text = mstrLastName
            Member(Of TextBox)(frmDesigner, "txtDescription").Text = strDescription
            Menu("mnuFileSaveAndClose")
        Next
        Assert.Empty(mobjAnswers.Messages)
        Assert.Equal("Second", RecallsAdminTests.Sql("herocms", "SELECT string_agg(description, ',') FROM report WHERE code = @p0", mstrLastName))
    End Sub

End Class
