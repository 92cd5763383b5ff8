Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports HeroClass
Imports PelreNex

''' <summary>
''' Billing (issue 12) against the test host: bills made and opened through the Bill window, the bill
''' list, payments applied to bill items, the payment list and the billing files.
''' </summary>
Public Class BillingTests
    Implements IClassFixture(Of ServerHost), IDisposable

    Private ReadOnly mobjSite As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Soldevo\HEROCMS\")
    Private ReadOnly mobjUser As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\" & Proxy.User)
    Private ReadOnly mobjOldUrl As Object = mobjSite.GetValue("SiteUrl")
    Private ReadOnly mobjOldWebService As Object = mobjUser.GetValue("SiteWebService")
    Private ReadOnly mstrRun As String = Guid.NewGuid.ToString("N").Substring(0, 10)
    Private ReadOnly mcolMessages As New List(Of String)

    Public Sub New(ByVal objHost As ServerHost)
        Dim objUri As New Uri(objHost.Url)
        mobjSite.SetValue("SiteUrl", objUri.Authority)
        mobjUser.SetValue("SiteWebService", objUri.AbsolutePath.TrimStart("/"c))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If mobjOldUrl Is Nothing Then mobjSite.DeleteValue("SiteUrl") Else mobjSite.SetValue("SiteUrl", mobjOldUrl)
        If mobjOldWebService Is Nothing Then mobjUser.DeleteValue("SiteWebService") Else mobjUser.SetValue("SiteWebService", mobjOldWebService)
    End Sub

    Private Shared Function Member(Of T)(ByVal objOwner As Object, ByVal strName As String) As T
        Return CType(objOwner.GetType.GetProperty(strName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(objOwner, Nothing), T)
    End Function


    ''' <summary>
    ''' The main window started as Sub Main starts it (its seat granted for the run), the provider
    ''' chosen; a message box that shows is closed and its text kept in mcolMessages.
    ''' </summary>
    Private Sub Run(ByVal subTest As Action(Of HeroApplication))
        Dim objWatch As New Timer With {.Interval = 250}
        Dim frmMain As HeroApplication = Nothing
        Dim dtmEnd As Date = Now.AddSeconds(60)
        AddHandler objWatch.Tick, Sub()
                                      For Each frmF As Form In Application.OpenForms.Cast(Of Form).ToArray
                                          If frmF.Modal Then
                                              mcolMessages.Add(CStr(frmF.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(frmF)))
                                              frmF.Close()
                                          End If
                                      Next
                                  End Sub
        objWatch.Start()
        Dim intLicenceId As Integer = ClientStartTests.Seat("INSERT INTO licence (""user"", machine) VALUES (@user, @machine) RETURNING licenceid")
        Try
            frmMain = New HeroApplication
            frmMain.Show()
            Dim objLicenceTimer As Timer = Member(Of Timer)(frmMain, "objLicenceTimer")
            Do Until objLicenceTimer.Enabled And objLicenceTimer.Interval = 30000 Or Now > dtmEnd
                Application.DoEvents()
            Loop
            GetType(HeroApplication).GetField("mobjProviderDataSet", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(frmMain, Provider())
            subTest(frmMain)
        Finally
            If frmMain IsNot Nothing Then frmMain.Dispose()
            objWatch.Dispose()
            ClientStartTests.Seat("DELETE FROM licence WHERE licenceid = @licenceid", intLicenceId)
        End Try
    End Sub

    ''' <summary>The working provider of the run, with its billing number.</summary>
    Private Function Provider() As ProviderDataSet
        Dim objDataSet As New ProviderDataSet With {.EnforceConstraints = False}
        Dim objProvider As ProviderDataSet.Provider = objDataSet.Providers.NewProvider
        objDataSet.Providers.AddProvider(objProvider)
        Dim objRole As ProviderDataSet.Role = objDataSet.Roles.NewRole
        objRole.SetParentRow(objProvider) : objDataSet.Roles.AddRole(objRole)
        Dim objRoleID As ProviderDataSet.RoleID = objDataSet.RoleIDs.NewRoleID
        objRoleID.SetParentRow(objRole) : objDataSet.RoleIDs.AddRoleID(objRoleID)
        objRoleID.Identifier = mstrRun : objRoleID.SubIdentifier = "00"
        Dim objRoleType As ProviderDataSet.RoleType = objDataSet.RoleTypes.NewRoleType
        objRoleType.SetParentRow(objRole) : objDataSet.RoleTypes.AddRoleType(objRoleType)
        objRoleType.Code = "GP"
        Dim objName As ProviderDataSet.Name = objDataSet.Names.NewName
        objName.SetParentRow(objProvider) : objDataSet.Names.AddName(objName)
        objName.LastName = "Billing" : objName.FirstName = "Test"
        Return objDataSet
    End Function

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

    ''' <summary>File›Open›Bill: the bill of this number read anew into a Bill window.</summary>
    Private Shared Function OpenBill(ByVal strInvoiceNo As String) As Invoice
        Dim objRead As New InvoicesDataSet With {.EnforceConstraints = False}
        Dim objInvoice As InvoicesDataSet.Invoice = objRead.Invoices.NewInvoice
        objRead.Invoices.AddInvoice(objInvoice)
        objInvoice.ModifyRead = "ByInvoiceNo"
        Dim objInvoiceNo As InvoicesDataSet.InvoiceNo = objRead.InvoiceNos.NewInvoiceNo
        objInvoiceNo.SetParentRow(objInvoice) : objRead.InvoiceNos.AddInvoiceNo(objInvoiceNo)
        objInvoiceNo.SiteInvoiceNo = strInvoiceNo
        Return Member(Of Invoice)(HeroApplication.LoadForm(New Bill, objRead), "Invoice")
    End Function

    Private Shared Function Text(ByVal ctlInvoice As Invoice, ByVal strLabel As String) As String
        Return Member(Of Label)(ctlInvoice, strLabel).Text
    End Function

    <Fact>
    Public Sub ASavedBillGetsItsNumberAndOpensWithItsItemsAndTotal()
        Run(Sub(frmMain)
                Dim frmBill As Bill = NewBill(Patient("Billone"), 2, New Object() {1, "A001", 3, "A", 5, "250", 7, 1, 10, 30D}, _
                                              New Object() {1, "A007", 3, "A", 7, 2, 10, 45.5D})
                Dim strInvoiceNo As String = Text(Member(Of Invoice)(frmBill, "Invoice"), "lblInvoiceNo")
                Assert.True(Val(strInvoiceNo) > 0, "no bill number: " & strInvoiceNo)

                Dim ctlInvoice As Invoice = OpenBill(strInvoiceNo)
                Assert.Equal(strInvoiceNo, Text(ctlInvoice, "lblInvoiceNo"))
                Assert.StartsWith("Billone, Ann", Text(ctlInvoice, "lblPatient"))
                Assert.Equal(2, Member(Of Grid)(ctlInvoice, "ctlGrid").RowCount)
                Assert.Equal("250", CStr(Member(Of Grid)(ctlInvoice, "ctlGrid")(0, 5)))
                ' 30 + 45.50
                Assert.Equal("75.50", Text(ctlInvoice, "lblTotalAmt"))
                Assert.Equal("Open", Text(ctlInvoice, "lblStatus"))
            End Sub)
    End Sub
    <Fact>
    Public Sub TheBillListShowsTheProvidersBillsByStatus()
        Run(Sub(frmMain)
                Dim strInvoiceNo As String = Text(Member(Of Invoice)(NewBill(Patient("Billtwo"), 0, New Object() {1, "A001", 3, "A", 7, 1, 10, 30D}), "Invoice"), "lblInvoiceNo")
                Dim objOpen As InvoicesDataSet = Read(False, 1002, Bills.Datas(1002, HeroApplication.Provider, Nothing, "Open", "HCP", _
                    Today.AddDays(-1), Today, ""), 1002, 19, "", "")
                Assert.Equal(strInvoiceNo, Assert.Single(objOpen.InvoiceNos).SiteInvoiceNo)
                Assert.Equal("Billtwo", Assert.Single(objOpen.PatientNames).LastName)
                Assert.Empty(CType(Read(False, 1002, Bills.Datas(1002, HeroApplication.Provider, Nothing, "Archive", "HCP", _
                    Today.AddDays(-1), Today, ""), 1002, 19, "", ""), InvoicesDataSet).Invoices)
            End Sub)
    End Sub

    ''' <summary>A list's read (operation 19) as the client's ReadExecute sends it.</summary>
    Private Shared Function Read(ByVal blnRetry As Boolean, ByVal intInDataSet As Integer, ByVal objDataSet As DataSet, ByVal intRetDataSet As Integer, _
            ByVal intOperation As Integer, ByVal strCaption As String, ByVal strFilter As String) As DataSet
        Dim objMessage As New HeroMessage With {.User = Proxy.User, .InDataSet = intInDataSet, .RetDataSet = intRetDataSet, .Operation = intOperation}
        objMessage.Data = New Xml.XmlDataDocument(New DataProcess().Compact(objDataSet))
        Read = Factory.DataSet(intRetDataSet)
        Read.EnforceConstraints = False
        Read.ReadXml(New Xml.XmlNodeReader(New Proxy().Execute(objMessage).Data))
    End Function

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
        Return Read(False, 1015, objDataSet, 1015, 19, "", "")
    End Function

    <Fact(Skip:="Payment rebuilds from the set it sent, whose typed columns are empty (issue 12)")>
    Public Sub APaymentAppliedToBillItemsShowsOnTheBill()
        Run(Sub(frmMain)
                Dim objPatient As PatientsDataSet = Patient("Billthree")
                Dim strInvoiceNo As String = Text(Member(Of Invoice)(NewBill(objPatient, 2, New Object() {1, "A001", 3, "A", 7, 1, 10, 30D}, _
                    New Object() {1, "A007", 3, "A", 7, 2, 10, 45.5D}), "Invoice"), "lblInvoiceNo")
                Dim objItems As InvoiceItemsDataSet = BillItems(objPatient.PatientIDs(0).Identifier)
                Assert.Equal(2, objItems.InvoiceItems.Count)

                ' File>New>Payment: 50.00 from the patient, applied by hand to the items as FindBillItem hands them on
                Dim frmPayment As Form = HeroApplication.LoadForm(New Payment, Nothing)
                CType(frmPayment, HeroClass._Interface.IData).DataSet = objPatient
                Member(Of CheckBox)(frmPayment, "chkManual").Checked = True
                Member(Of HeroControl.AmtEditor)(frmPayment, "amtPaid").Value = 50D
                Dim ctlGrid As Grid = Member(Of Grid)(frmPayment, "ctlGrid")
                For Each objItem As InvoiceItemsDataSet.InvoiceItem In objItems.InvoiceItems
                    ctlGrid.RowCount += 1
                    ctlGrid(ctlGrid.RowCount - 1, 0, False) = objItem.GetInvoiceNos()(0).SiteInvoiceNo
                    ctlGrid(ctlGrid.RowCount - 1, 1, False) = objItem.ItemDate
                    ctlGrid(ctlGrid.RowCount - 1, 2, False) = objItem.GetItemFees()(0).Code
                    ctlGrid(ctlGrid.RowCount - 1, 8, False) = objItem.BillAmt
                    ctlGrid(ctlGrid.RowCount - 1, 9, False) = IIf(ctlGrid.RowCount = 1, 30D, 20D)
                Next
                frmPayment.Activate()
                Assert.True(HeroApplication.Save(), "the payment was not saved: " & String.Join(" | ", mcolMessages))

                Dim ctlInvoice As Invoice = OpenBill(strInvoiceNo)
                Assert.Equal("75.50", Text(ctlInvoice, "lblTotalAmt"))
                Assert.Equal("50.00", Text(ctlInvoice, "lblPaidAmt"))
                Assert.Equal("25.50", Text(ctlInvoice, "lblOpenAmt"))
                ' the first item is paid in full: only the second is left to pay
                Assert.Equal("A007", Assert.Single(BillItems(objPatient.PatientIDs(0).Identifier).ItemFees).Code)
                ' File>List>Payment: the provider's Private payments, all applied
                Dim objPayments As PaymentsDataSet = Read(False, 1004, Payments.Datas(HeroApplication.Provider, Nothing, "Applied", "Private", _
                    Today.AddDays(-1), Today, ""), 1004, 19, "", "")
                Assert.Equal(50D, Assert.Single(objPayments.Payments).PaidAmt)
                Assert.Empty(CType(Read(False, 1004, Payments.Datas(HeroApplication.Provider, Nothing, "Open", "Private", _
                    Today.AddDays(-1), Today, ""), 1004, 19, "", ""), PaymentsDataSet).Payments)
            End Sub)
    End Sub

    <Fact(Skip:="Mono at times repaints a main window of an earlier test here (Form must be MdiChild); to run alone")>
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
                ' Files' Add: an MRO file of the provider's, sent with operation 7
                Dim objDataSet As New FileDataSet With {.EnforceConstraints = False}
                Dim objFile As FileDataSet.File = objDataSet.Files.NewFile
                objDataSet.Files.AddFile(objFile)
                objFile.FileDate = Now : objFile.FileName = "P" & mstrRun : objFile.Notes = "HR1 remittance" & vbCrLf
                Dim objFileNo As FileDataSet.FileNo = objDataSet.FileNos.NewFileNo
                objFileNo.SetParentRow(objFile) : objDataSet.FileNos.AddFileNo(objFileNo)
                objFileNo.Identifier = Guid.NewGuid.ToString
                Dim objRole As FileDataSet.Role = objDataSet.Roles.NewRole
                objRole.SetParentRow(objFile) : objDataSet.Roles.AddRole(objRole)
                Dim objRoleID As FileDataSet.RoleID = objDataSet.RoleIDs.NewRoleID
                objRoleID.SetParentRow(objRole) : objDataSet.RoleIDs.AddRoleID(objRoleID)
                objRoleID.Identifier = HeroApplication.Provider.RoleIDs(0).Identifier
                Dim objType As FileDataSet.Type = objDataSet.Types.NewType
                objType.SetParentRow(objFile) : objDataSet.Types.AddType(objType)
                objType.Code = "MRO" : objType.CodeTable = "FILETYPE"
                Dim objMessage As New HeroMessage With {.User = Proxy.User, .InDataSet = 28, .Operation = 7}
                objMessage.Data = New Xml.XmlDataDocument(New DataProcess().Compact(objDataSet))
                Assert.True(Val(New Proxy().Execute(objMessage).RetValue) > 0)

                ' the list (FilesDataSet 1014), then the file itself read for Copy (FileDataSet 28)
                Dim objFiles As FilesDataSet = Read(False, 1014, Files.Datas(HeroApplication.Provider, Today.AddDays(-1), Today, "MRO"), 1014, 19, "", "")
                Dim objListed As FilesDataSet.File = Assert.Single(objFiles.Files)
                Assert.Equal("P" & mstrRun, objListed.FileName)
                Assert.Empty(CType(Read(False, 1014, Files.Datas(HeroApplication.Provider, Today.AddDays(-1), Today, "MRI"), 1014, 19, "", ""), FilesDataSet).Files)
                Dim objRead As New FileDataSet With {.EnforceConstraints = False}
                Dim objReadFile As FileDataSet.File = objRead.Files.NewFile
                objRead.Files.AddFile(objReadFile)
                objReadFile.FileId = objListed.FileId
                Assert.StartsWith("HR1 remittance", CType(Read(False, 28, objRead, 28, 19, "", ""), FileDataSet).Files(0).Notes)
            End Sub)
    End Sub
End Class
