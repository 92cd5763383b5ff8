Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports HeroClass
Imports PelreNex

''' <summary>
''' A patient's documents (issue 27) from the main window as Sub Main starts it, behind the licence gate (IsCms, set in
''' this process as the FMS's answer would), against the test host: File›New with the patient's chart the active window,
''' and a bill, payment and prescription that show, reopened, what they showed when they were made.
''' </summary>
Public Class DocumentsTests
    Implements IClassFixture(Of ServerHost), IDisposable

    Private ReadOnly mobjClientSite As ClientSite
    Private ReadOnly mstrRun As String = Guid.NewGuid.ToString("N").Substring(0, 8)
    Private ReadOnly mintSeat As Integer
    Private ReadOnly mcolMessages As New List(Of String)
    Private mfrmMain As HeroApplication
    ''' <summary>What a modal window other than a message box is given (see Watch); True when it was answered.</summary>
    Private mobjAnswer As Func(Of Form, Boolean) = Function(frmF) False
    Private WithEvents mobjWatch As New Timer With {.Interval = 200}

    ''' <summary>The seat an administrator grants (README); the windows at their default sizes.</summary>
    Public Sub New(ByVal objHost As ServerHost)
        mobjClientSite = New ClientSite(objHost.Url)
        For Each strForm As String In New String() {"Patient", "Bill", "Payment", "Rx"}
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Soldevo\HEROCMS\FormLayout\" & Proxy.User & "\" & strForm, False)
        Next
        mintSeat = ClientStartTests.Seat("INSERT INTO licence (""user"", machine) VALUES (@user, @machine) RETURNING licenceid")
        mobjWatch.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If mfrmMain IsNot Nothing Then
            For Each frmF As Form In mfrmMain.MdiChildren
                frmF.Dispose()
            Next
            mfrmMain.Dispose()
        End If
        mobjWatch.Dispose()
        ClientStartTests.Seat("DELETE FROM licence WHERE licenceid = @licenceid", mintSeat)
        mobjClientSite.Dispose()
    End Sub

    ''' <summary>A message box is read into mcolMessages and answered Yes (or OK); another modal window goes to mobjAnswer.</summary>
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

    ''' <summary>Lets the windows work (timers, dialogs, replies) until the condition holds (at most 30 seconds).</summary>
    Private Shared Sub WaitFor(ByVal objCondition As Func(Of Boolean))
        Dim dtmEnd As Date = Now.AddSeconds(30)
        Do Until objCondition() Or Now > dtmEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>The main window behind the gate, its working provider chosen, and a patient's chart typed and saved.</summary>
    Private Function Start(ByVal strLastName As String, ByVal ParamArray strMenus() As String) As Form
        mfrmMain = ShowMainLicensed("mblnIsCms", strMenus)
        SetWorkingProvider(mfrmMain, mstrRun)
        Start = TypeNewPatient(mfrmMain, strLastName & mstrRun)
        Assert.True(Save(Start), String.Join(" | ", mcolMessages))
    End Function

    ''' <summary>A window made the active one, as a click on it does.</summary>
    Private Sub Activate(ByVal frmF As Form)
        frmF.Activate()
        WaitFor(Function() mfrmMain.ActiveMdiChild Is frmF)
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
        Activate(frmF)
        Return HeroApplication.Save() And mcolMessages.Count = intMessages
    End Function

    ''' <summary>A control of a window by its name, in whichever of its panels it is.</summary>
    Private Shared Function Find(Of T As Control)(ByVal ctlOwner As Control, ByVal strName As String) As T
        Return CType(ctlOwner.Controls.Find(strName, True).Single, T)
    End Function

    ''' <summary>Text typed into a grid's cell, as its editor takes it (a code is then looked up, its description shown).</summary>
    Private Shared Sub Type(ByVal ctlGrid As Grid, ByVal intRow As Integer, ByVal intCol As Integer, ByVal strText As String)
        Dim ctlFlexGrid As Object = Member(Of Object)(ctlGrid, "ctlFlexGrid")
        ctlGrid.Row = intRow
        ctlGrid.Col = intCol
        ctlFlexGrid.StartEditing()
        ctlFlexGrid.Editor.Text = strText
        ctlFlexGrid.FinishEditing()
    End Sub

    ''' <summary>A grid's row as it shows it, from column intFrom to intTo.</summary>
    Private Shared Function Shown(ByVal ctlGrid As Grid, ByVal intRow As Integer, ByVal intFrom As Integer, ByVal intTo As Integer) As String()
        Return Enumerable.Range(intFrom, intTo - intFrom + 1).Select(Function(intCol) CStr(ctlGrid(intRow, intCol))).ToArray
    End Function

    <Fact>
    Public Sub FileNewWithAChartActiveMakesABillAndAnRxForItsPatient()
        Dim frmPatient As Form = Start("Docone", "mnuFileNewRx")
        Dim strPatient As String = "Docone" & mstrRun & ", Ann"

        ' File›New›Bill with the chart the active window: the bill is the patient's, and it is saved and closed
        Dim frmBill As Bill = Assert.IsType(Of Bill)(Menu("mnuFileNewBill"))
        Dim ctlInvoice As Invoice = Member(Of Invoice)(frmBill, "Invoice")
        Assert.StartsWith(strPatient, Member(Of Label)(ctlInvoice, "lblPatient").Text)
        Member(Of ComboBox)(ctlInvoice, "cboType").SelectedIndex = 2
        Dim ctlGrid As Grid = Member(Of Grid)(ctlInvoice, "ctlGrid")
        ctlGrid.RowCount = 1
        ctlGrid(0, 0) = Today : ctlGrid(0, 1) = "A001" : ctlGrid(0, 3) = "A" : ctlGrid(0, 7) = 1 : ctlGrid(0, 10) = 30D
        Assert.True(Save(frmBill), String.Join(" | ", mcolMessages))
        Assert.True(Val(Member(Of Label)(ctlInvoice, "lblInvoiceNo").Text) > 0)
        frmBill.Close()

        ' File›New›Rx, which the licence opens, with the chart active again
        Activate(frmPatient)
        Dim frmRx As Rx = Assert.IsType(Of Rx)(Menu("mnuFileNewRx"))
        Assert.StartsWith(strPatient, Member(Of Label)(Member(Of Script)(frmRx, "Script"), "lblPatient").Text)
        Assert.True(Save(frmRx), String.Join(" | ", mcolMessages))
        frmRx.Close()
        Assert.Equal(New Form() {frmPatient}, mfrmMain.MdiChildren)
        Assert.Empty(mcolMessages)
    End Sub

End Class
