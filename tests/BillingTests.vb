Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports HeroClass
Imports PelreNex

''' <summary>
''' Billing against the test host: bills made and opened through the Bill window, the bill
''' list and its named lists, payments applied to bill items, the payment list and the billing files.
''' </summary>
Public Class BillingTests
    Implements IClassFixture(Of ServerHost), IDisposable

    Private ReadOnly mobjClientSite As ClientSite
    Private ReadOnly mstrRun As String = Guid.NewGuid.ToString("N").Substring(0, 10)
    Private ReadOnly mcolMessages As New List(Of String)
    Private mstrFile As String
    Private mblnYes As Boolean
    Private msubDialog As Action(Of Form)

    Public Sub New(ByVal objHost As ServerHost)
        mobjClientSite = New ClientSite(objHost.Url)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjClientSite.Dispose()
    End Sub

    ''' <summary>A list window's read, started by its timer, done; its grid.</summary>
    Private Shared Function Listed(ByVal frmList As Form) As Grid
        Dim dtmEnd As Date = Now.AddSeconds(10)
        Do
            Application.DoEvents()
        Loop While Member(Of Timer)(frmList, "objTimer").Enabled And Now < dtmEnd
        Return Member(Of Grid)(frmList, "ctlGrid")
    End Function

    ''' <summary>The values of a grid's column, top row first.</summary>
    Private Shared Function Column(ByVal ctlGrid As Grid, ByVal intCol As Integer) As String()
        Return Enumerable.Range(0, ctlGrid.RowCount).Select(Function(intRow) CStr(ctlGrid(intRow, intCol))).ToArray
    End Function

    ''' <summary>
    ''' The main window started as Sub Main starts it (its seat granted for the run), the provider
    ''' chosen; a message box that shows is closed (answered Yes with mblnYes) and its text kept in
    ''' mcolMessages, a file dialog is given mstrFile and its OK pressed, a find window is worked by
    ''' msubDialog.
    ''' </summary>
    Private Sub Run(ByVal subTest As Action(Of HeroApplication))
        Dim objWatch As New Timer With {.Interval = 250}
        Dim frmMain As HeroApplication = Nothing
        AddHandler objWatch.Tick, Sub()
                                      For Each frmF As Form In Application.OpenForms.Cast(Of Form).ToArray
                                          Dim objDialog As Object = frmF.GetType.GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(frmF)
                                          If TypeOf objDialog Is FileDialog Then
                                              CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(objDialog), ComboBox).Text = mstrFile
                                              CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(objDialog), Button).PerformClick()
                                          ElseIf frmF.Modal And msubDialog IsNot Nothing And TypeOf frmF Is HeroClass._Interface.IData Then
                                              Dim subDialog As Action(Of Form) = msubDialog
                                              msubDialog = Nothing
                                              frmF.BeginInvoke(New MethodInvoker(Sub() subDialog(frmF)))
                                          ElseIf frmF.Modal Then
                                              mcolMessages.Add(CStr(frmF.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(frmF)))
                                              If mblnYes Then frmF.DialogResult = DialogResult.Yes Else frmF.Close()
                                          End If
                                      Next
                                  End Sub
        objWatch.Start()
        ' the window sizes kept from earlier runs, reset as View›Reset Form Size does: Mono's font widens the windows each time
        For Each strForm As String In New String() {"Bill", "Bills", "Payment", "Payments", "Files"}
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Soldevo\HEROCMS\FormLayout\" & Proxy.User & "\" & strForm, False)
        Next
        Dim intLicenceId As Integer = ClientStartTests.Seat("INSERT INTO licence (""user"", machine) VALUES (@user, @machine) RETURNING licenceid")
        Try
            frmMain = ShowMain()
            SetWorkingProvider(frmMain, mstrRun)
            subTest(frmMain)
        Finally
            If frmMain IsNot Nothing Then frmMain.Dispose()
            objWatch.Dispose()
            ClientStartTests.Seat("DELETE FROM licence WHERE licenceid = @licenceid", intLicenceId)
        End Try
    End Sub

    ''' <summary>A patient as FindPatient hands it on: its name and its LocalGuid id.</summary>
    Private Function Patient(ByVal strLastName As String) As PatientsDataSet
        Dim objDataSet As New PatientsDataSet With {.EnforceConstraints = False}
        Dim objPatient As PatientsDataSet.Patient = objDataSet.Patients.NewPatient
        objDataSet.Patients.AddPatient(objPatient)
        objPatient.BirthDate = #3/4/1970#
        Dim objPatientID As PatientsDataSet.PatientID = objDataSet.PatientIDs.NewPatientID
        objPatientID.SetParentRow(objPatient) : objDataSet.PatientIDs.AddPatientID(objPatientID)
        objPatientID.Identifier = strLastName & mstrRun
        Dim objType As PatientsDataSet.PatientIDType = objDataSet.PatientIDTypes.NewPatientIDType
        objType.SetParentRow(objPatientID) : objDataSet.PatientIDTypes.AddPatientIDType(objType)
        objType.Code = "LocalGuid"
        Dim objSite As PatientsDataSet.PatientIDSite = objDataSet.PatientIDSites.NewPatientIDSite
        objSite.SetParentRow(objPatientID) : objDataSet.PatientIDSites.AddPatientIDSite(objSite)
        objSite._NameSpace = "1" : objSite.Universe = "SITENO"
        Dim objName As PatientsDataSet.Name = objDataSet.Names.NewName
        objName.SetParentRow(objPatient) : objDataSet.Names.AddName(objName)
        objName.LastName = strLastName : objName.FirstName = "Ann"
        Return objDataSet
    End Function

    ''' <summary>File›New›Bill: the patient, the type and the items typed into the Bill window, then Save.</summary>
    Private Function NewBill(ByVal objPatient As PatientsDataSet, ByVal intType As Integer, ByVal ParamArray objItems()() As Object) As Bill
        Dim frmBill As Bill = CType(HeroApplication.LoadForm(New Bill, Nothing), Bill)
        CType(frmBill, HeroClass._Interface.IData).DataSet = objPatient
        Dim ctlInvoice As Invoice = Member(Of Invoice)(frmBill, "Invoice")
        Member(Of ComboBox)(ctlInvoice, "cboType").SelectedIndex = intType
        Dim ctlGrid As Grid = Member(Of Grid)(ctlInvoice, "ctlGrid")
        For Each objItem() As Object In objItems
            ctlGrid.RowCount += 1
            ctlGrid(ctlGrid.RowCount - 1, 0) = Today
            For intCol As Integer = 1 To objItem.Length - 1 Step 2
                ctlGrid(ctlGrid.RowCount - 1, CInt(objItem(intCol - 1))) = objItem(intCol)
            Next
        Next
        frmBill.Activate()
        Assert.True(HeroApplication.Save(), "the bill was not saved: " & String.Join(" | ", mcolMessages))
        Return frmBill
    End Function

    ''' <summary>A File›Open command: its find window worked by subFind; the window opened.</summary>
    Private Function Open(ByVal strMenu As String, ByVal subFind As Action(Of Form)) As Form
        Dim frmMain As Form = Application.OpenForms.OfType(Of HeroApplication).Single
        Dim frmOpen() As Form = frmMain.MdiChildren
        msubDialog = subFind
        Member(Of MenuItem)(frmMain, strMenu).PerformClick()
        Return frmMain.MdiChildren.Except(frmOpen).Single
    End Function

    ''' <summary>File›Open›Bill: the bill of this number found in FindBill and read anew into a Bill window.</summary>
    Private Function OpenBill(ByVal strInvoiceNo As String) As Invoice
        Return Member(Of Invoice)(Open("mnuFileOpenBill", Sub(frmFind)
                                                              Member(Of TextBox)(frmFind, "txtInvoiceNo").Text = strInvoiceNo
                                                              Member(Of Button)(frmFind, "cmdFind").PerformClick()
                                                              Member(Of Button)(frmFind, "cmdOK").PerformClick()
                                                          End Sub), "Invoice")
    End Function

    Private Shared Function Text(ByVal ctlInvoice As Invoice, ByVal strLabel As String) As String
        Return Member(Of Label)(ctlInvoice, strLabel).Text
    End Function

    <Fact>
    Public Sub ASavedBillGetsItsNumberAndOpensWithItsItemsAndTotal()
        Run(Sub(frmMain)
                Dim objPatient As PatientsDataSet = Patient("Billone")
                ' a Private bill, its second item without a suffix
                Dim frmBill As Bill = NewBill(objPatient, 2, New Object() {1, "A001", 3, "A", 5, "250", 7, 1, 10, 30D}, _
                                              New Object() {1, "A007", 3, "", 7, 2, 10, 40D})
                Dim strInvoiceNo As String = Text(Member(Of Invoice)(frmBill, "Invoice"), "lblInvoiceNo")
                Assert.True(Val(strInvoiceNo) > 0, "no bill number: " & strInvoiceNo)
                ' the open bill changed and saved again is the same bill
                Member(Of Grid)(Member(Of Invoice)(frmBill, "Invoice"), "ctlGrid")(1, 10) = 45.5D
                frmBill.Activate()
                Assert.True(HeroApplication.Save(), "the bill was not saved again: " & String.Join(" | ", mcolMessages))
                Assert.Equal(2, BillItems(objPatient.PatientIDs(0).Identifier).InvoiceItems.Count)
                ' neither save nor the close asks to save the changes
                frmBill.Close()
                Assert.Empty(mcolMessages)

                Dim ctlInvoice As Invoice = OpenBill(strInvoiceNo)
                Assert.Equal(strInvoiceNo, Text(ctlInvoice, "lblInvoiceNo"))
                Assert.StartsWith("Billone, Ann", Text(ctlInvoice, "lblPatient"))
                Assert.Equal(2, Member(Of Grid)(ctlInvoice, "ctlGrid").RowCount)
                Assert.Equal("250", CStr(Member(Of Grid)(ctlInvoice, "ctlGrid")(0, 5)))
                ' 30 + 45.50
                Assert.Equal("75.50", Text(ctlInvoice, "lblTotalAmt"))
                Assert.Equal("Open", Text(ctlInvoice, "lblStatus"))
                ' the Status tab: the bill's number and status
                Dim frmOpen As Form = ctlInvoice.ParentForm
                Member(Of TabControl)(frmOpen, "tabControl").SelectedTab = Member(Of TabPage)(frmOpen, "tabInvoiceStatus")
                Dim lvwStatus As ListView = Member(Of ListView)(Member(Of InvoiceStatus)(frmOpen, "InvoiceStatus"), "lvwStatus")
                Assert.Equal(New String() {strInvoiceNo, "Open"}, New String() {lvwStatus.Items(0).Text, lvwStatus.Items(0).SubItems(4).Text})

                ' a percentage typed on an item of the Private bill, taxes on: the item's amount and its taxes are taken anew
                Dim ctlGrid As Grid = Member(Of Grid)(ctlInvoice, "ctlGrid")
                Member(Of CheckBox)(ctlInvoice, "chkPstGst").Checked = True
                ctlGrid(0, 9) = 30D
                ctlGrid(0, 8) = 50
                GetType(Invoice).GetMethod("ctlGrid_PostDE", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ctlInvoice, New Object() {0, 8, Nothing, Nothing})
                Assert.Equal(New Decimal() {15D, 1.2D, 0.75D}, New Decimal() {CDec(ctlGrid(0, 10)), CDec(ctlGrid(0, 11)), CDec(ctlGrid(0, 12))})
            End Sub)
    End Sub

    <Fact>
    Public Sub TheBillListShowsTheProvidersBillsByStatus()
        Run(Sub(frmMain)
                Dim strFirst As String = Text(Member(Of Invoice)(NewBill(Patient("Billtwo"), 0, New Object() {1, "A001", 3, "A", 7, 1, 10, 30D}), "Invoice"), "lblInvoiceNo")
                Dim strSecond As String = Text(Member(Of Invoice)(NewBill(Patient("Billfour"), 0, New Object() {1, "A007", 3, "A", 7, 1, 10, 25D}), "Invoice"), "lblInvoiceNo")
                ' File>List>Bill: the provider's Open HCP bills, the first bill in the last row
                Dim frmBills As Form = HeroApplication.LoadForm(New Bills, Nothing)
                Member(Of ComboBox)(frmBills, "cboStatus").Text = "Open"
                Dim ctlGrid As Grid = Listed(frmBills)
                Assert.Equal(New String() {strSecond, strFirst}, Column(ctlGrid, 1))
                Assert.Equal(New String() {"Billfour", "Billtwo"}, Column(ctlGrid, 2))
                Member(Of ComboBox)(frmBills, "cboStatus").Text = "Archive"
                Assert.Equal(0, Listed(frmBills).RowCount)
            End Sub)
    End Sub

    ''' <summary>File›List›Bill: the (only) Open bill of the provider put on a new bill list; the list shown.</summary>
    Private Function ListBill() As Form
        Dim frmBills As Form = HeroApplication.LoadForm(New Bills, Nothing)
        ' the bill list as its look-up hands it on
        Dim objList As New CodeDataSet With {.EnforceConstraints = False}
        Dim objCode As CodeDataSet.Code = objList.Codes.NewCode
        objList.Codes.AddCode(objCode)
        objCode.Code = "L" & mstrRun : objCode.Description = "Monthly"
        GetType(Bills).GetField("mobjListDataSet", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(frmBills, objList)
        Member(Of TextBox)(frmBills, "txtList").Text = "?"
        Member(Of ComboBox)(frmBills, "cboStatus").Text = "Open"
        Listed(frmBills).Row = 0
        Member(Of Button)(frmBills, "cmdInsert").PerformClick()
        Member(Of ComboBox)(frmBills, "cboStatus").Text = "List"
        Return frmBills
    End Function

    <Fact>
    Public Sub ABillPutOnANamedListIsShownInIt()
        Run(Sub(frmMain)
                Dim strInvoiceNo As String = Text(Member(Of Invoice)(NewBill(Patient("Billsix"), 0, New Object() {1, "A001", 3, "A", 7, 1, 10, 30D}), "Invoice"), "lblInvoiceNo")
                Dim frmBills As Form = ListBill()
                Assert.Equal(New String() {strInvoiceNo}, Column(Listed(frmBills), 1))
            End Sub)
    End Sub

    <Fact>
    Public Sub AutoBillFromANamedListMakesEachBillAnew()
        Run(Sub(frmMain)
                ' the template's patient has a health number of version AB
                Dim objPatient As PatientsDataSet = Patient("Billseven")
                Dim objHealthNo As PatientsDataSet.PatientID = objPatient.PatientIDs.NewPatientID
                objHealthNo.SetParentRow(objPatient.Patients(0)) : objPatient.PatientIDs.AddPatientID(objHealthNo)
                objHealthNo.Identifier = "1234567890" : objHealthNo.Version = "AB"
                Dim objType As PatientsDataSet.PatientIDType = objPatient.PatientIDTypes.NewPatientIDType
                objType.SetParentRow(objHealthNo) : objPatient.PatientIDTypes.AddPatientIDType(objType)
                objType.Code = "HealthNo"
                Dim strInvoiceNo As String = Text(Member(Of Invoice)(NewBill(objPatient, 0, New Object() {1, "A001", 3, "A", 7, 1, 10, 30D}), "Invoice"), "lblInvoiceNo")
                Dim frmBills As Form = ListBill()
                ' Auto-bill, answered Yes: each bill of the list made anew
                mblnYes = True
                Member(Of Button)(frmBills, "cmdBill").PerformClick()
                Member(Of ComboBox)(frmBills, "cboStatus").Text = "Open"
                Dim strBills() As String = Column(Listed(frmBills), 1)
                Assert.Equal(2, strBills.Distinct.Count)
                Assert.Contains(strInvoiceNo, strBills)
                Assert.Equal(New String() {"Billseven", "Billseven"}, Column(Listed(frmBills), 2))
                ' the bills made are not put on the list, so the next auto-bill bills its bill once again
                Member(Of ComboBox)(frmBills, "cboStatus").Text = "List"
                Assert.Equal(New String() {strInvoiceNo}, Column(Listed(frmBills), 1))
                ' the bill made has the version of its template
                Assert.Equal("AB", Member(Of TextBox)(OpenBill(strBills.Single(Function(strBill) strBill <> strInvoiceNo)), "txtVersion").Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub APatientsBillShowsOnItsChartBillTab()
        Run(Sub(frmMain)
                ' File›New›Patient, saved; the chart stays open
                Dim frmPatient As Patient = CType(TypeNewPatient(frmMain, "Billeight" & mstrRun), Patient)
                Assert.True(HeroApplication.Save(), "the patient was not saved: " & String.Join(" | ", mcolMessages))
                Dim strInvoiceNo As String = Text(Member(Of Invoice)(NewBill(CType(CType(frmPatient, HeroClass._Interface.IDatas).DataSet, PatientsDataSet), 0, _
                    New Object() {1, "A001", 3, "A", 7, 1, 10, 30D}), "Invoice"), "lblInvoiceNo")
                NewBill(Patient("Billnine"), 0, New Object() {1, "A007", 3, "A", 7, 1, 10, 25D})
                ' the chart's Bill tab lists this patient's bill only
                frmPatient.Activate()
                Member(Of TabControl)(frmPatient, "tabControl").SelectedTab = Member(Of TabPage)(frmPatient, "tabBill")
                Dim ctlBill As PatientBill = Member(Of PatientBill)(frmPatient, "Bill")
                Dim dtmEnd As Date = Now.AddSeconds(10)
                Do
                    Application.DoEvents()
                Loop While Member(Of Timer)(ctlBill, "objTimer").Enabled And Now < dtmEnd
                Assert.Equal(New String() {strInvoiceNo}, Column(Member(Of Grid)(ctlBill, "ctlGridBills"), 1))
                Assert.Equal("30.00", Member(Of Label)(ctlBill, "lblTotalAmt").Text)
            End Sub)
    End Sub

    ''' <summary>FindBillItem's read: the open items of the patient's Private bills with the provider.</summary>
    Private Shared Function BillItems(ByVal strPatient As String) As InvoiceItemsDataSet
        Dim objDataSet As New InvoiceItemsDataSet With {.EnforceConstraints = False}
        Dim objItem As InvoiceItemsDataSet.InvoiceItem = objDataSet.InvoiceItems.NewInvoiceItem
        objDataSet.InvoiceItems.AddInvoiceItem(objItem)
        objItem.ModifyRead = "Private"
        Dim objPatientID As InvoiceItemsDataSet.PatientID = objDataSet.PatientIDs.NewPatientID
        objPatientID.SetParentRow(objItem) : objDataSet.PatientIDs.AddPatientID(objPatientID)
        objPatientID.Identifier = strPatient
        Dim objRoleID As InvoiceItemsDataSet.RoleID = objDataSet.RoleIDs.NewRoleID
        objRoleID.SetParentRow(objItem) : objDataSet.RoleIDs.AddRoleID(objRoleID)
        objRoleID.Identifier = HeroApplication.Provider.RoleIDs(0).Identifier
        ' sent as the client's ReadExecute sends it
        Dim objMessage As New HeroMessage With {.User = Proxy.User, .InDataSet = 1015, .RetDataSet = 1015, .Operation = Operation.AuditRead}
        objMessage.Data = New Xml.XmlDataDocument(New DataProcess().Compact(objDataSet))
        BillItems = New InvoiceItemsDataSet With {.EnforceConstraints = False}
        BillItems.ReadXml(New Xml.XmlNodeReader(New Proxy().Execute(objMessage).Data))
    End Function

    ''' <summary>
    ''' File›New›Payment: the amount from the patient, applied by hand to the items as FindBillItem
    ''' hands them on (what is paid on each in decPaid), then Save.
    ''' </summary>
    Private Sub Pay(ByVal objPatient As PatientsDataSet, ByVal decAmt As Decimal, ByVal ParamArray decPaid() As Decimal)
        Dim objItems As InvoiceItemsDataSet = BillItems(objPatient.PatientIDs(0).Identifier)
        Dim frmPayment As Form = HeroApplication.LoadForm(New Payment, Nothing)
        Dim ctlGrid As Grid = Member(Of Grid)(frmPayment, "ctlGrid")
        ' shown as a user sees it before typing: the grid's first look up, which Manual off declines, has run
        Dim dtmEnd As Date = Now.AddSeconds(5)
        Do While Member(Of Timer)(ctlGrid, "objLookUpTimer").Enabled And Now < dtmEnd
            Application.DoEvents()
        Loop
        CType(frmPayment, HeroClass._Interface.IData).DataSet = objPatient
        Member(Of CheckBox)(frmPayment, "chkManual").Checked = True
        Member(Of HeroControl.AmtEditor)(frmPayment, "amtPaid").Value = decAmt
        For Each objItem As InvoiceItemsDataSet.InvoiceItem In objItems.InvoiceItems
            ctlGrid.RowCount += 1
            ctlGrid(ctlGrid.RowCount - 1, 0, False) = objItem.GetInvoiceNos()(0).SiteInvoiceNo
            ctlGrid(ctlGrid.RowCount - 1, 1, False) = objItem.ItemDate
            ctlGrid(ctlGrid.RowCount - 1, 2, False) = objItem.GetItemFees()(0).Code
            ctlGrid(ctlGrid.RowCount - 1, 8, False) = objItem.BillAmt
            ctlGrid(ctlGrid.RowCount - 1, 9, False) = decPaid(ctlGrid.RowCount - 1)
        Next
        frmPayment.Activate()
        Assert.True(HeroApplication.Save(), "the payment was not saved: " & String.Join(" | ", mcolMessages))
        ' closed once saved, as a user does: its grid's item lookup (the active cell's, when its timer fires) would show
        ' over the find window of the next File›Open
        frmPayment.Close()
    End Sub

    <Fact>
    Public Sub PaymentsAppliedToBillItemsShowOnTheBillAndInThePaymentList()
        Run(Sub(frmMain)
                Dim objPatient As PatientsDataSet = Patient("Billthree")
                Dim strInvoiceNo As String = Text(Member(Of Invoice)(NewBill(objPatient, 2, New Object() {1, "A001", 3, "A", 7, 1, 10, 30D}, _
                    New Object() {1, "A007", 3, "A", 7, 2, 10, 45.5D}), "Invoice"), "lblInvoiceNo")
                Assert.Equal(2, BillItems(objPatient.PatientIDs(0).Identifier).InvoiceItems.Count)

                ' 50.00 paying the first item in full and 20.00 of the second
                Pay(objPatient, 50D, 30D, 20D)
                Dim ctlInvoice As Invoice = OpenBill(strInvoiceNo)
                Assert.Equal("75.50", Text(ctlInvoice, "lblTotalAmt"))
                Assert.Equal("50.00", Text(ctlInvoice, "lblPaidAmt"))
                Assert.Equal("25.50", Text(ctlInvoice, "lblOpenAmt"))
                ' closed, so File›Open›Bill reads it anew rather than bringing this window forward
                ctlInvoice.ParentForm.Close()
                ' only the second item is left to pay, and then nothing
                Assert.Equal("A007", Assert.Single(BillItems(objPatient.PatientIDs(0).Identifier).ItemFees).Code)
                Pay(objPatient, 25.5D, 25.5D)
                Assert.Empty(BillItems(objPatient.PatientIDs(0).Identifier).InvoiceItems)
                Dim frmBill As Form = CType(OpenBill(strInvoiceNo).ParentForm, Form)
                Assert.Equal("0.00", Text(Member(Of Invoice)(frmBill, "Invoice"), "lblOpenAmt"))
                ' the Status tab shows what was paid, once
                Member(Of TabControl)(frmBill, "tabControl").SelectedTab = Member(Of TabPage)(frmBill, "tabInvoiceStatus")
                Assert.Equal("75.50", Member(Of ListView)(Member(Of InvoiceStatus)(frmBill, "InvoiceStatus"), "lvwStatus").Items(0).SubItems(5).Text)

                ' File>List>Payment: the provider's Private payments, all applied
                Dim frmPayments As Form = HeroApplication.LoadForm(New Payments, Nothing)
                Member(Of ComboBox)(frmPayments, "cboStatus").Text = "Applied"
                Dim ctlGrid As Grid = Listed(frmPayments)
                Assert.Equal(New Decimal() {25.5D, 50D}, Column(ctlGrid, 1).Select(Function(strAmt) CDec(strAmt)).ToArray)
                Assert.Equal(New String() {"Billthree", "Billthree"}, Column(ctlGrid, 3))
                Member(Of ComboBox)(frmPayments, "cboStatus").Text = "Open"
                Assert.Equal(0, Listed(frmPayments).RowCount)
                ' File>Open>Payment: the provider's first payment, with what it paid on each item
                Dim frmPayment As Form = Open("mnuFileOpenPayment", Sub(frmFind) Member(Of Button)(frmFind, "cmdOK").PerformClick())
                Assert.Equal(50D, Member(Of HeroControl.AmtEditor)(frmPayment, "amtPaid").Value)
                Assert.Equal(New Decimal() {30D, 20D}, Column(Member(Of Grid)(frmPayment, "ctlGrid"), 9).Select(Function(strAmt) CDec(strAmt)).ToArray)
            End Sub)
    End Sub

    <Fact>
    Public Sub APaymentNotAppliedByHandPaysTheOldestOpenItemsFirst()
        Run(Sub(frmMain)
                Dim objPatient As PatientsDataSet = Patient("Billfive")
                Dim strInvoiceNo As String = Text(Member(Of Invoice)(NewBill(objPatient, 2, New Object() {1, "A001", 3, "A", 7, 1, 10, 30D}, _
                    New Object() {1, "A007", 3, "A", 7, 2, 10, 45.5D}), "Invoice"), "lblInvoiceNo")
                Dim frmPayment As Form = HeroApplication.LoadForm(New Payment, Nothing)
                CType(frmPayment, HeroClass._Interface.IData).DataSet = objPatient
                Member(Of HeroControl.AmtEditor)(frmPayment, "amtPaid").Value = 40D
                frmPayment.Activate()
                Assert.True(HeroApplication.Save(), "the payment was not saved: " & String.Join(" | ", mcolMessages))

                ' 30.00 pays the first item, 10.00 goes to the second, as the saved payment shows
                Assert.Equal(New Decimal() {30D, 10D}, Column(Member(Of Grid)(frmPayment, "ctlGrid"), 9).Select(Function(strAmt) CDec(strAmt)).ToArray)
                Assert.Equal("40.00", Text(OpenBill(strInvoiceNo), "lblPaidAmt"))
                Dim objItems As InvoiceItemsDataSet = BillItems(objPatient.PatientIDs(0).Identifier)
                Assert.Equal("10.00", Format(Assert.Single(objItems.InvoiceItems).PaidAmt, "0.00"))
                ' saved again with more, it is applied anew, with 14.50 left open
                Member(Of HeroControl.AmtEditor)(frmPayment, "amtPaid").Value = 90D
                frmPayment.Activate()
                Assert.True(HeroApplication.Save(), "the payment was not saved again: " & String.Join(" | ", mcolMessages))
                Assert.Equal("75.50", Text(OpenBill(strInvoiceNo), "lblPaidAmt"))
                Dim frmPayments As Form = HeroApplication.LoadForm(New Payments, Nothing)
                Member(Of ComboBox)(frmPayments, "cboStatus").Text = "Open"
                Assert.Equal(New Decimal() {90D}, Column(Listed(frmPayments), 1).Select(Function(strAmt) CDec(strAmt)).ToArray)
            End Sub)
    End Sub

    <Fact>
    Public Sub CopyItemOnAnItemWithoutAFeeCodeIsRefused()
        Run(Sub(frmMain)
                Dim frmBill As Bill = CType(HeroApplication.LoadForm(New Bill, Nothing), Bill)
                Dim ctlInvoice As Invoice = Member(Of Invoice)(frmBill, "Invoice")
                Dim ctlGrid As Grid = Member(Of Grid)(ctlInvoice, "ctlGrid")
                ctlGrid.RowCount += 1
                ctlGrid(0, 0) = Today
                Dim tlbMain As ToolBar = Member(Of ToolBar)(ctlInvoice, "tlbMain")
                GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tlbMain, _
                    New Object() {New ToolBarButtonClickEventArgs(Member(Of ToolBarButton)(ctlInvoice, "btnCopy"))})
                Assert.Equal("Please add (or position on) a valid item before using Copy Item.", Assert.Single(mcolMessages))
                Assert.Equal(1, ctlGrid.RowCount)
            End Sub)
    End Sub

    <Fact>
    Public Sub AnAddedBillingFileIsListedForItsProviderAndCopiedOut()
        Run(Sub(frmMain)
                Dim strFolder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath, "Billing" & mstrRun)).FullName
                Try
                    ' File>List>File, MRO: a ministry's error report added through the file dialog
                    Dim strFile As String = IO.Path.Combine(strFolder, "E" & mstrRun & ".001")
                    IO.File.WriteAllLines(strFile, New String() {"HX1 error report " & mstrRun, "HXH claim 00001234"})
                    Dim frmFiles As Form = HeroApplication.LoadForm(New Files, Nothing)
                    Member(Of ComboBox)(frmFiles, "cboType").SelectedIndex = 1
                    Listed(frmFiles)
                    mstrFile = strFile
                    Member(Of Button)(frmFiles, "cmdAdd").PerformClick()
                    Assert.Equal(New String() {"E" & mstrRun & ".001"}, Column(Listed(frmFiles), 1))

                    ' a file with a line longer than a record is refused
                    mstrFile = IO.Path.Combine(strFolder, "F" & mstrRun & ".001")
                    IO.File.WriteAllText(mstrFile, New String("9"c, 133))
                    Member(Of Button)(frmFiles, "cmdAdd").PerformClick()
                    Assert.Equal("File appears not to be a proper EDT file.", Assert.Single(mcolMessages))
                    Assert.Equal(1, Listed(frmFiles).RowCount)

                    ' Copy writes the listed file out again
                    mstrFile = IO.Path.Combine(strFolder, "copy")
                    Member(Of Button)(frmFiles, "cmdCopy").PerformClick()
                    Assert.Equal(IO.File.ReadAllLines(strFile), IO.File.ReadAllLines(mstrFile))
                    ' none of the provider's MRI files
                    Member(Of ComboBox)(frmFiles, "cboType").SelectedIndex = 0
                    Assert.Equal(0, Listed(frmFiles).RowCount)
                Finally
                    IO.Directory.Delete(strFolder, True)
                End Try
            End Sub)
    End Sub
End Class
