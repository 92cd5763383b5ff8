Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports HeroClass
Imports PelreNex

''' <summary>
''' A patient's documents from the main window as Sub Main starts it, behind the licence gate (IsCms, set in
''' this process as the FMS's answer would), against the test host: File›New with the patient's chart the active window,
''' and a bill, payment and prescription that show, reopened, what they showed when they were made.
''' </summary>
Public Class DocumentsTests
    Implements IClassFixture(Of ServerHost), IDisposable

    Private ReadOnly mobjClientSite As ClientSite
    Private ReadOnly mstrRun As String = Guid.NewGuid.ToString("N").Substring(0, 8)
    Private ReadOnly mintSeat As Integer
    Private mfrmMain As HeroApplication
    ''' <summary>What a modal window other than a message box is given; True when it was answered.</summary>
    Private mobjAnswer As Func(Of Form, Boolean) = Function(frmF) False
    Private ReadOnly mobjAnswers As New DialogAnswers(Function(frmF) mobjAnswer(frmF))
    Private ReadOnly mcolMessages As List(Of String) = mobjAnswers.Messages

    ''' <summary>The seat an administrator grants (README); the windows at their default sizes.</summary>
    Public Sub New(ByVal objHost As ServerHost)
        mobjClientSite = New ClientSite(objHost.Url)
        For Each strForm As String In New String() {"Patient", "Bill", "Payment", "Rx"}
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Soldevo\HEROCMS\FormLayout\" & Proxy.User & "\" & strForm, False)
        Next
        mintSeat = ClientStartTests.Seat("INSERT INTO licence (""user"", machine) VALUES (@user, @machine) RETURNING licenceid")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If mfrmMain IsNot Nothing Then
            For Each frmF As Form In mfrmMain.MdiChildren
                frmF.Dispose()
            Next
            mfrmMain.Dispose()
        End If
        mobjAnswers.Dispose()
        ClientStartTests.Seat("DELETE FROM licence WHERE licenceid = @licenceid", mintSeat)
        mobjClientSite.Dispose()
    End Sub

    ''' <summary>The main window behind the gate, its working provider chosen, and a patient's chart typed (with a health
    ''' number, version AB) and saved.</summary>
    Private Function Start(ByVal strLastName As String, ByVal ParamArray strMenus() As String) As Form
        mfrmMain = ShowMainLicensed("mblnIsCms", strMenus)
        SetWorkingProvider(mfrmMain, mstrRun)
        Start = TypeNewPatient(mfrmMain, strLastName & mstrRun)
        Member(Of TextBox)(Member(Of Control)(Start, "Demographic"), "txtHealthNo").Text = CStr(1000000000L + New Random().Next(1, 99999999))
        Member(Of TextBox)(Member(Of Control)(Start, "Demographic"), "txtVersion").Text = "AB"
        Assert.True(Save(Start), String.Join(" | ", mcolMessages))
    End Function

    ''' <summary>A window made the active one, as a click on it does.</summary>
    Private Sub Activate(ByVal frmF As Form)
        frmF.Activate()
        WaitFor(Function() mfrmMain.ActiveMdiChild Is frmF)
    End Sub

    ''' <summary>File›Save on a window: its changes written, and no message shown.</summary>
    Private Function Save(ByVal frmF As Form) As Boolean
        Dim intMessages As Integer = mcolMessages.Count
        Activate(frmF)
        Return HeroApplication.Save() And mcolMessages.Count = intMessages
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
        Dim frmBill As Bill = Assert.IsType(Of Bill)(Menu(mfrmMain, "mnuFileNewBill"))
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
        Dim frmRx As Rx = Assert.IsType(Of Rx)(Menu(mfrmMain, "mnuFileNewRx"))
        Assert.StartsWith(strPatient, Member(Of Label)(Member(Of Script)(frmRx, "Script"), "lblPatient").Text)
        Assert.True(Save(frmRx), String.Join(" | ", mcolMessages))
        frmRx.Close()
        Assert.Equal(New Form() {frmPatient}, mfrmMain.MdiChildren)
        Assert.Empty(mcolMessages)
    End Sub

    ''' <summary>A setup window as File›New opens it, its boxes typed (name, text, ...), saved and closed.</summary>
    Private Sub Setup(ByVal frmSetup As Form, ByVal ParamArray strBoxAndText() As String)
        For intBox As Integer = 0 To strBoxAndText.Length - 1 Step 2
            DialogAnswers.Find(Of TextBox)(frmSetup, strBoxAndText(intBox)).Text = strBoxAndText(intBox + 1)
        Next
        Assert.True(Save(frmSetup), String.Join(" | ", mcolMessages))
        frmSetup.Close()
    End Sub

    ''' <summary>
    ''' A document made with the chart active (File›New strNew, then objFill fills it) and saved: its grid's row 0, from
    ''' column intFrom to intTo, as shown before Save, after it, and once closed (asking nothing) and opened again by
    ''' strOpen (File›Open, or File›List and the list's row opened), the window left open. A find window picks the first
    ''' that it finds.
    ''' </summary>
    Private Function Reopened(ByVal frmPatient As Form, ByVal strNew As String, ByVal objFill As Func(Of Form, Grid), _
            ByVal strOpen As String, ByVal intFrom As Integer, ByVal intTo As Integer) As String()()
        Activate(frmPatient)
        Dim frmNew As Form = Menu(mfrmMain, strNew)
        Dim ctlMade As Grid = objFill(frmNew)
        Dim strMade() As String = Shown(ctlMade, 0, intFrom, intTo)
        Assert.True(Save(frmNew), String.Join(" | ", mcolMessages))
        Dim strSaved() As String = Shown(ctlMade, 0, intFrom, intTo)
        frmNew.Close()
        Assert.Empty(mcolMessages)
        Dim frmOpen As Form = Menu(mfrmMain, strOpen)
        If TypeOf frmOpen Is Rxs Then
            WaitFor(Function() Not Member(Of Timer)(frmOpen, "objTimer").Enabled)
            Dim ctlList As Grid = Member(Of Grid)(frmOpen, "ctlGrid")
            ctlList.Row = 0 : ctlList.Col = 0
            GetType(Grid).GetMethod("OpenExecute", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ctlList, Nothing)
            WaitFor(Function() TypeOf mfrmMain.ActiveMdiChild Is Rx)
            frmOpen = mfrmMain.ActiveMdiChild
        End If
        Dim ctlOpen As Control = If(TypeOf frmOpen Is Bill, Member(Of Control)(frmOpen, "Invoice"), If(TypeOf frmOpen Is Rx, Member(Of Control)(frmOpen, "Script"), frmOpen))
        Return New String()() {strMade, strSaved, Shown(Member(Of Grid)(ctlOpen, "ctlGrid"), 0, intFrom, intTo)}
    End Function

    <Fact>
    Public Sub AReopenedBillPaymentAndRxShowWhatTheyShowedWhenMade()
        Dim frmPatient As Form = Start("Doctwo", "mnuFileNewRx", "mnuFileListRx", "mnuFileNewSetupCodeDrug")
        ' a procedure, a diagnosis and a drug typed into their setup windows
        Setup(Menu(mfrmMain, "mnuFileNewSetupCodeProcedure"), "txtCode", "P" & mstrRun, "txtDescription", "Visit " & mstrRun)
        Setup(Menu(mfrmMain, "mnuFileNewSetupCodeDiagnosis"), "txtCode", "D" & mstrRun, "txtDescription", "Cough " & mstrRun)
        Setup(Menu(mfrmMain, "mnuFileNewSetupCodeDrug"), "txtGeneric", "Amox" & mstrRun, "txtStrength", "250 mg", "txtForm", "Capsule", "txtRoute", "Oral")
        ' and a SIG with its period, in the code editor that the SIG look up's New opens
        HeroApplication.NewCode(New HeroControl.LookUpInfo With {.Name = "SIG", .CodeTable = "SIG", .DataSet = 23})
        Setup(mfrmMain.ActiveMdiChild, "txtCode", "S" & mstrRun, "txtDescription", "Three times a day", "txtData1", "8")
        ' a find window, once it has searched: the drug looked for by its generic name, and the first row picked
        mobjAnswer = Function(frmFind)
                         If Member(Of Timer)(frmFind, "objTimer").Enabled Then Return False
                         If TypeOf frmFind Is FindDrug Then
                             Member(Of TextBox)(frmFind, "txtGeneric").Text = "Amox" & mstrRun
                             Member(Of Button)(frmFind, "cmdFind").PerformClick()
                         End If
                         Member(Of Button)(frmFind, "cmdOK").PerformClick()
                         Return True
                     End Function

        ' the bill: its procedure and diagnosis typed and looked up in the grid; its patient shown with the birth date
        ' and health number
        Dim strPatient As String = Nothing
        Dim strBill()() As String = Reopened(frmPatient, "mnuFileNewBill",
            Function(frmBill)
                Dim ctlInvoice As Invoice = Member(Of Invoice)(frmBill, "Invoice")
                strPatient = Member(Of Label)(ctlInvoice, "lblPatient").Text
                Member(Of ComboBox)(ctlInvoice, "cboType").SelectedIndex = 2
                Dim ctlGrid As Grid = Member(Of Grid)(ctlInvoice, "ctlGrid")
                ctlGrid.RowCount = 1
                ctlGrid(0, 0) = Today : ctlGrid(0, 3) = "A" : ctlGrid(0, 4) = "General" : ctlGrid(0, 7) = 1
                Type(ctlGrid, 0, 1, "P" & mstrRun)
                Type(ctlGrid, 0, 5, "D" & mstrRun)
                WaitFor(Function() Len(ctlGrid(0, 2)) <> 0 And Len(ctlGrid(0, 6)) <> 0)
                ctlGrid(0, 10) = 30D
                Return ctlGrid
            End Function, "mnuFileOpenBill", 1, 6)
        Assert.Equal(New String() {"P" & mstrRun, "Visit " & mstrRun, "A", "General", "D" & mstrRun, "Cough " & mstrRun}, strBill(0))
        Assert.Equal(strBill(0), strBill(1))
        Assert.Equal(strBill(0), strBill(2))
        ' the reopened bill shows its patient as the new one did, with the version, and closes asking nothing
        Dim ctlReopened As Invoice = Member(Of Invoice)(mfrmMain.ActiveMdiChild, "Invoice")
        Assert.Matches("^Doctwo" & mstrRun & ", Ann - .*1970.* - 1\d{9}$", strPatient)
        Assert.Equal(strPatient, Member(Of Label)(ctlReopened, "lblPatient").Text)
        Assert.Equal("AB", Member(Of TextBox)(ctlReopened, "txtVersion").Text)
        mfrmMain.ActiveMdiChild.Close()
        Assert.Empty(mcolMessages)

        ' a payment applied by hand to the bill's item, picked in FindBillItem
        Dim strPayment()() As String = Reopened(frmPatient, "mnuFileNewPayment",
            Function(frmPayment)
                Dim ctlGrid As Grid = Member(Of Grid)(frmPayment, "ctlGrid")
                Member(Of CheckBox)(frmPayment, "chkManual").Checked = True
                Member(Of HeroControl.AmtEditor)(frmPayment, "amtPaid").Value = 30D
                ctlGrid.RowCount = 1
                ctlGrid.Row = 0 : ctlGrid.Col = 0
                ctlGrid.LookUpCode()
                Return ctlGrid
            End Function, "mnuFileOpenPayment", 2, 11)
        Assert.Equal(New String() {"P" & mstrRun, "Visit " & mstrRun, "30.00", "0.00", "0.00", "0.00", "30.00", "30.00", "Doctwo" & mstrRun, "Ann"}, strPayment(0))
        Assert.Equal(strPayment(0), strPayment(1))
        Assert.Equal(strPayment(0), strPayment(2))
        ' the payment window's own New starts a blank payment, and its own Open shows the payment picked
        Dim frmOpenPayment As Form = mfrmMain.ActiveMdiChild
        ClientStartTests.ButtonClick(Member(Of ToolBar)(frmOpenPayment, "tlbMain"), Member(Of ToolBarButton)(frmOpenPayment, "btnNewCode"))
        Assert.Equal(0D, Member(Of HeroControl.AmtEditor)(frmOpenPayment, "amtPaid").Value)
        ClientStartTests.ButtonClick(Member(Of ToolBar)(frmOpenPayment, "tlbMain"), Member(Of ToolBarButton)(frmOpenPayment, "btnOpenCode"))
        Assert.Equal(strPayment(0), Shown(Member(Of Grid)(frmOpenPayment, "ctlGrid"), 0, 2, 11))

        ' a prescription of the drug, picked in FindDrug
        Dim strRx()() As String = Reopened(frmPatient, "mnuFileNewRx",
            Function(frmRx)
                Dim ctlGrid As Grid = Member(Of Grid)(Member(Of Script)(frmRx, "Script"), "ctlGrid")
                ctlGrid.RowCount = 1
                ctlGrid(0, 0, False) = Today
                ctlGrid.Row = 0 : ctlGrid.Col = 1
                ctlGrid.LookUpCode()
                Type(ctlGrid, 0, 9, "S" & mstrRun)
                WaitFor(Function() Len(ctlGrid(0, 10)) <> 0)
                Return ctlGrid
            End Function, "mnuFileListRx", 2, 11)
        Assert.Equal(New String() {"Amox" & mstrRun, "Amox" & mstrRun, "", "250 mg", "Capsule", "Oral", "0", "S" & mstrRun, "Three times a day", "8"}, strRx(0))
        Assert.Equal(strRx(0), strRx(1))
        Assert.Equal(strRx(0), strRx(2))
    End Sub

End Class
