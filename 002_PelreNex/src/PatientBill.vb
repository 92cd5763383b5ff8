' Shows a patient's account statement in two grids: a bills grid listing invoices and payments
' with running totals, and an items grid listing individual invoice lines. Activate builds an
' invoice request from the parent form's patient GUID, the chosen provider role and the bill type,
' and sends it through Utility.ReadExecute. It caches the result in mobjDataSet, and the grids'
' DataLoad handlers then fill their rows from that cache. Filter changes only start objTimer; the
' tick clears the view and calls Activate again. Grid row numbers match dataset row positions, and
' mnuOpenSource_Click relies on this to build a small request dataset and open the matching Bill
' or Payment form. Grid height and notes visibility are kept in a per-user registry key.
Option Explicit On

Imports System.ComponentModel.ComponentResourceManager
Imports C1.Win.C1FlexGrid
Imports HeroClass

Public Class PatientBill
    Inherits System.Windows.Forms.UserControl
    Implements HeroClass._Interface.IData

    ''' <summary>
    ''' Cached statement returned by Utility.ReadExecute. Nothing means no statement is loaded,
    ''' which is the state Activate requires before it will query again; IData_Clear and the
    ''' IData_DataSet setter reset it to that state.
    ''' </summary>
    Private mobjDataSet As HeroClass.CdsDataSet
    ''' <summary>
    ''' Provider filter, chosen with FindProvider or taken from the application or the parent form.
    ''' Nothing means all providers, which Activate turns into the role wildcard "*".
    ''' </summary>
    Private mobjProviderDataSet As HeroClass.ProviderDataSet

    ''' <summary>
    ''' Pixel gap kept between lblProvider and the control's right edge on resize.
    ''' </summary>
    Const InsetLabel As Integer = 2
    ''' <summary>
    ''' cboType index selected when the control loads.
    ''' </summary>
    Const DefaultIndexType As Integer = 4
    Const GridNameBills As String = "Bills"
    Const GridNameItems As String = "Items"
    ''' <summary>
    ''' Appended to both grids' registry key names, e.g. a control named PatientBill gives
    ''' "PatientBillBills1003" for the bills grid, so changing this number changes the key the grids
    ''' are given.
    ''' </summary>
    Const GridVersion As Integer = 1003

    ''' <summary>
    ''' Positions of tlbMain buttons as returned by Buttons.IndexOf; the order must match the
    ''' toolbar's buttons, and Separator0 only keeps the count in step.
    ''' </summary>
    Private Enum ToolBarIndex
        NewSource
        OpenSource
        Separator0
        Notes
    End Enum
    ''' <summary>
    ''' Column positions in ctlGridBills, following the order of the Column calls in
    ''' ctlGridBills_BuildLayout; e.g. Notes is 12 and matches the thirteenth column added, "Notes".
    ''' </summary>
    Private Enum ColumnIndexBills
        ItemDate
        InvoiceNoReference
        TotalAmt
        PaidAmt
        OpenAmt
        PaymentAmt
        UnAppliedAmt
        Name
        LastName
        FirstName
        Provider
        Type
        Notes
        EditDate
        EditTime
        User
        Domain
    End Enum
    ''' <summary>
    ''' Column positions in ctlGridItems, matching the fifteen Column calls in
    ''' ctlGridItems_BuildLayout in the same order.
    ''' </summary>
    Private Enum ColumnIndexItems
        ItemDate
        Fee
        FeeDescription
        Suffix
        SuffixDescription
        Diagnosis
        DiagnosisDescription
        Quantity
        BillAmt
        PstAmt
        GstAmt
        AdjustAmt
        PaidAmt
        Reconcile
        ToCds
    End Enum

    ''' <summary>
    ''' Queries the statement for the current patient and loads both grids. It does this only when
    ''' no statement is cached and the parent form's CdsDataSet holds at least one patient ID;
    ''' otherwise, if blnClear is set, the totals and grids are emptied. intOperation is passed on
    ''' to Utility.ReadExecute, and only the default 19 shows the wait cursor; the timer and reload
    ''' paths pass 20.
    ''' </summary>
    Public Sub Activate(Optional ByVal intOperation As Integer = 19, Optional ByVal blnClear As Boolean = False)
        Dim objPatientID As HeroClass.CdsDataSet.PatientID
        Dim objPatientIDDataRelation As DataRelation
        Dim objPatientIDType As HeroClass.CdsDataSet.PatientIDType
        Dim strPatientIDGuid As String
        Dim strRoleID As String

        If mobjDataSet Is Nothing And (Not CType(FormData.DataSet, HeroClass.CdsDataSet) Is Nothing AndAlso Not CType(FormData.DataSet, HeroClass.CdsDataSet).PatientIDs Is Nothing AndAlso CType(FormData.DataSet, HeroClass.CdsDataSet).PatientIDs.Count <> 0) Then
            'get patient guid. for the StatementItems statement
            objTimer.Stop()
            ' The pending timer reload is stopped just above because this call already performs
            ' that load; DoEvents then lets queued window messages run before the query.
            System.Windows.Forms.Application.DoEvents()
            ' With "All" unchecked and no provider picked yet, the provider falls back to
            ' HeroApplication.Provider, then to the parent Patient form's Provider.
            If chkAll.Checked = False And mobjProviderDataSet Is Nothing Then
                mobjProviderDataSet = HeroApplication.Provider
                If mobjProviderDataSet Is Nothing Then mobjProviderDataSet = CType(ParentForm, Patient).Provider
                DisplayProvider()
            End If

            If intOperation = 19 Then
                HeroApplication.WaitCursor(True)
            End If

            Dim objInvoicesDataSet As New HeroClass.InvoicesDataSet
            Dim objInvoice As HeroClass.InvoicesDataSet.Invoice
            Dim objSiteNo As HeroClass.InvoicesDataSet.SiteNo
            Dim objType As HeroClass.InvoicesDataSet.Type
            Dim objInvoicesPatientID As HeroClass.InvoicesDataSet.PatientID
            Dim objInvoicesRoleID As HeroClass.InvoicesDataSet.RoleID
            Dim objDataSet As HeroClass.CdsDataSet = CType(FormData.DataSet, HeroClass.CdsDataSet)
            Dim objPatientIDTypeArray() As DataRow

            ' The request rows below carry only filter values, so constraint checking is turned
            ' off to let partly filled rows be added.
            objInvoicesDataSet.EnforceConstraints = False

            ' The request is a single Invoice row with SiteNo, PatientID, RoleID and Type child
            ' rows attached to it; ModifyRead carries "Statement".
            objInvoice = objInvoicesDataSet.Invoices.NewInvoice
            objInvoicesDataSet.Invoices.AddInvoice(objInvoice)
            objInvoice.ModifyRead = "Statement"

            objSiteNo = objInvoicesDataSet.SiteNos.NewSiteNo
            objSiteNo.SetParentRow(objInvoice)
            objInvoicesDataSet.SiteNos.AddSiteNo(objSiteNo)
            ' The site number comes from the machine-wide registry key, which is read and then
            ' closed.
            Dim objSiteKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
            objSiteNo._NameSpace = CStr(objSiteKey.GetValue("SiteNo"))
            objSiteKey.Close()

            ' ChildRelations(1) is taken by position as the PatientID-to-PatientIDType relation,
            ' so reordering the dataset's relations changes what is read here.
            objPatientIDDataRelation = objDataSet.PatientIDs.ChildRelations(1)
            ' Scans every patient ID for a type code of "LocalGuid". If several match, the last
            ' one found wins; if none match, the Identifier set below stays Nothing.
            For Each objPatientID In objDataSet.PatientIDs
                objPatientIDTypeArray = objPatientID.GetChildRows(objPatientIDDataRelation)
                For intI As Integer = 0 To objPatientIDTypeArray.Length - 1
                    objPatientIDType = CType(objPatientIDTypeArray(intI), HeroClass.CdsDataSet.PatientIDType)
                    If objPatientIDType.Code = "LocalGuid" Then
                        strPatientIDGuid = objPatientID.Identifier
                    End If
                Next
            Next

            objInvoicesPatientID = objInvoicesDataSet.PatientIDs.NewPatientID
            objInvoicesPatientID.SetParentRow(objInvoice)
            objInvoicesDataSet.PatientIDs.AddPatientID(objInvoicesPatientID)
            objInvoicesPatientID.Identifier = strPatientIDGuid

            ' "*" asks for all roles; with a provider selected, that provider's last RoleID
            ' identifier is used instead.
            strRoleID = "*"
            If Not mobjProviderDataSet Is Nothing Then
                For Each objProviderRoleID As HeroClass.ProviderDataSet.RoleID In mobjProviderDataSet.RoleIDs
                    strRoleID = objProviderRoleID.Identifier
                Next
            End If
            objInvoicesRoleID = objInvoicesDataSet.RoleIDs.NewRoleID
            objInvoicesRoleID.SetParentRow(objInvoice)
            objInvoicesDataSet.RoleIDs.AddRoleID(objInvoicesRoleID)
            objInvoicesRoleID.Identifier = strRoleID

            objType = objInvoicesDataSet.Types.NewType
            objType.SetParentRow(objInvoice)
            objInvoicesDataSet.Types.AddType(objType)
            ' "All" in the type combo is sent as the wildcard "*"; any other text is sent as the
            ' type code.
            objType.Code = CStr(IIf(cboType.Text <> "All", cboType.Text, "*"))

            ' Assigned before the grids load because ctlGridBills_DataLoad and
            ' ctlGridItems_DataLoad read mobjDataSet.
            mobjDataSet = CType(Utility.ReadExecute(False, 1002, objInvoicesDataSet, 14, intOperation, "", ""), HeroClass.CdsDataSet)

            If intOperation = 19 Then
                HeroApplication.WaitCursor(False)
            End If

            ClearTotals()

            ' Row counts equal the StatementItems and InvoiceItems counts, one grid row per
            ' dataset row.
            ctlGridBills.LoadData(mobjDataSet.StatementItems.Count)
            ctlGridItems.LoadData(mobjDataSet.InvoiceItems.Count)
        ElseIf blnClear Then
            ClearTotals()
            ctlGridBills.LoadData(0)
            ctlGridItems.LoadData(0)
        End If
    End Sub
    ''' <summary>
    ''' Machine-wide settings key, opened with OpenSubKey and so read-only; callers close it after
    ''' reading SiteNo.
    ''' </summary>
    Private Shared ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property
    ''' <summary>
    ''' Patients dataset of the parent form, returned only when it has at least one patient; with
    ''' none, the getter ends without a Return and yields Nothing.
    ''' </summary>
    Private ReadOnly Property PatientsDataSet() As DataSet
        Get
            Dim objPatientsDataSet As HeroClass.PatientsDataSet = CType(CType(ParentForm, HeroClass._Interface.IDatas).DataSet, HeroClass.PatientsDataSet)
            If objPatientsDataSet.Patients.Count Then Return objPatientsDataSet
        End Get
    End Property
    ''' <summary>
    ''' Per-user layout key named after the user and this control. CreateSubKey opens it writable
    ''' and creates it when absent, and each caller closes it after use.
    ''' </summary>
    Private ReadOnly Property RegistryKey() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\FormLayout\" & HeroClass.Proxy.User & "\" & Me.Name)
        End Get
    End Property
    ''' <summary>
    ''' The parent form viewed through IData; Activate reads its DataSet for patient IDs.
    ''' </summary>
    Private ReadOnly Property FormData() As HeroClass._Interface.IData
        Get
            Return CType(Me.ParentForm, HeroClass._Interface.IData)
        End Get
    End Property

    ''' <summary>
    ''' Blanks the five total labels that ctlGridBills_DataLoad fills.
    ''' </summary>
    Private Sub ClearTotals()
        lblTotalAmt.Text = ""
        lblPaidAmt.Text = ""
        lblOpenAmt.Text = ""
        lblPaymentAmt.Text = ""
        lblUnAppliedAmt.Text = ""
    End Sub
    ''' <summary>
    ''' Shows "Last, First - RoleID" for the selected provider. With several Name rows the last one
    ''' is kept, and each RoleID is appended; with no provider the label is set empty.
    ''' </summary>
    Private Sub DisplayProvider()
        Dim strText As String
        If Not mobjProviderDataSet Is Nothing Then
            For Each objName As HeroClass.ProviderDataSet.Name In mobjProviderDataSet.Names
                strText = objName.LastName & ", " & objName.FirstName
            Next
            For Each objRoleID As HeroClass.ProviderDataSet.RoleID In mobjProviderDataSet.RoleIDs
                strText &= " - " & objRoleID.Identifier
            Next
        End If
        lblProvider.Text = strText
    End Sub
    ''' <summary>
    ''' Toolbar clicks are matched by button position against ToolBarIndex; the Notes button saves
    ''' its pushed state before AdjustDisplay applies it.
    ''' </summary>
    Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick

        Select Case tlbMain.Buttons.IndexOf(e.Button)
            Case ToolBarIndex.NewSource
                mnuNewBill_Click(Me, Nothing)

            Case ToolBarIndex.OpenSource
                mnuOpenSource_Click(Me, Nothing)

            Case ToolBarIndex.Notes
                Dim objLayoutKey As Microsoft.Win32.RegistryKey = RegistryKey
                objLayoutKey.SetValue("NotesVisible", btnNotes.Pushed)
                objLayoutKey.Close()
                AdjustDisplay()

        End Select

    End Sub
    ''' <summary>
    ''' Builds the menus, restores the saved layout and sets the initial filters.
    ''' </summary>
    Private Sub PatientBill_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objMenuItem As MenuItem

        tpeNotes.IsReadOnly = True

        ' These three items have no text and are hidden; they hold the Ctrl+N, Ctrl+Y and Ctrl+O
        ' shortcuts on the control.
        Me.ContextMenu = New ContextMenu
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuNewBill_Click, Shortcut.CtrlN))
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuNewPayment_Click, Shortcut.CtrlY))
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuOpenSource_Click, Shortcut.CtrlO))
        For Each objMenuItem In Me.ContextMenu.MenuItems
            objMenuItem.Visible = False
        Next

        ' The same MenuItem instance is added both to the control's context menu and to the
        ' button's drop-down menu.
        btnNew.DropDownMenu = New ContextMenu
        objMenuItem = New MenuItem("Bill", AddressOf mnuNewBill_Click, Shortcut.CtrlN)
        Me.ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("Payment", AddressOf mnuNewPayment_Click, Shortcut.CtrlY)
        Me.ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)

        btnOpen.DropDownMenu = New ContextMenu
        objMenuItem = New MenuItem("Source", AddressOf mnuOpenSource_Click, Shortcut.CtrlO)
        Me.ContextMenu.MenuItems.Add(objMenuItem)
        btnOpen.DropDownMenu.MenuItems.Add(objMenuItem)

        ' GridHeight and NotesVisible are applied only when present, so the first run keeps the
        ' designer values.
        Dim objLayoutKey As Microsoft.Win32.RegistryKey = RegistryKey
        If Not objLayoutKey.GetValue("GridHeight") Is Nothing Then
            ctlGridBills.Height = CInt(objLayoutKey.GetValue("GridHeight"))
        End If
        If Not objLayoutKey.GetValue("NotesVisible") Is Nothing Then
            btnNotes.Pushed = CBool(objLayoutKey.GetValue("NotesVisible"))
        End If
        objLayoutKey.Close()

        ' Setting SelectedIndex raises cboType_SelectedIndexChanged when the selection changes,
        ' which starts the timer whose tick performs the first load; setting chkAll in code does
        ' not raise its Click handler.
        cboType.SelectedIndex = PatientBill.DefaultIndexType
        chkAll.Checked = True
        tpeNotes.IsReadOnly = True
        AdjustDisplay()

    End Sub
    ''' <summary>
    ''' Stretches the provider label to the right edge less InsetLabel, and sizes both panels to
    ''' fill the width and the height below their tops.
    ''' </summary>
    Private Sub PatientBill_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        lblProvider.Width = Me.ClientSize.Width - lblProvider.Left - InsetLabel
        pnlBills.Width = Me.ClientSize.Width
        pnlBills.Height = Me.ClientSize.Height - pnlBills.Top
        pnlItems.Width = Me.ClientSize.Width
        pnlItems.Height = Me.ClientSize.Height - pnlItems.Top
    End Sub
    ''' <summary>
    ''' With Notes pushed, the bills grid docks to the top at its restored height, with the splitter
    ''' and notes pane below it; otherwise the grid fills the panel and both are hidden.
    ''' </summary>
    Private Sub AdjustDisplay()
        ctlGridBills.Dock = CType(IIf(btnNotes.Pushed, DockStyle.Top, DockStyle.Fill), DockStyle)
        tpeNotes.Visible = btnNotes.Pushed
        splHorizontal.Visible = btnNotes.Pushed
    End Sub
    ''' <summary>
    ''' Filter changes only start the timer and the reload happens in objTimer_Tick, so several
    ''' changes before the tick lead to one query.
    ''' </summary>
    Private Sub cboType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboType.SelectedIndexChanged
        objTimer.Start()
    End Sub
    ''' <summary>
    ''' Checking "All" drops the provider filter so that Activate sends "*". Unchecking it enables
    ''' cmdProvider, and Activate then falls back to a default provider if none is chosen.
    ''' </summary>
    Private Sub chkAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAll.Click
        cmdProvider.Enabled = Not chkAll.Checked
        If chkAll.Checked Then
            mobjProviderDataSet = Nothing
            DisplayProvider()
        End If
        objTimer.Start()
    End Sub
    ''' <summary>
    ''' Opens FindProvider seeded with the current provider. Only an OK result replaces the filter
    ''' and schedules a reload, and the dialog is disposed either way.
    ''' </summary>
    Private Sub cmdProvider_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProvider.Click
        Dim f As New FindProvider

        f.ProviderOnly = True
        f.Referred = True
        f.Wild = True
        CType(f, HeroClass._Interface.IData).DataSet = mobjProviderDataSet
        If f.ShowDialog(Me) = DialogResult.OK Then
            mobjProviderDataSet = CType(CType(f, HeroClass._Interface.IData).DataSet, HeroClass.ProviderDataSet)
            DisplayProvider()
            objTimer.Start()
        End If
        f.Dispose()
    End Sub
    ''' <summary>
    ''' Shows the bills panel together with the payment and unapplied totals, which only the bills
    ''' grid produces.
    ''' </summary>
    Private Sub radBills_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radBills.Click
        pnlBills.Visible = True
        btnNotes.Enabled = True
        lblPayment.Visible = True
        lblPaymentAmt.Visible = True
        lblUnApplied.Visible = True
        lblUnAppliedAmt.Visible = True
    End Sub
    ''' <summary>
    ''' Hides the bills panel so that the items view shows, disables Notes, and hides the payment
    ''' totals, which do not apply to invoice lines.
    ''' </summary>
    Private Sub radItems_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radItems.Click
        pnlBills.Visible = False
        btnNotes.Enabled = False
        lblPayment.Visible = False
        lblPaymentAmt.Visible = False
        lblUnApplied.Visible = False
        lblUnAppliedAmt.Visible = False
    End Sub
    ''' <summary>
    ''' Saves the bills grid height so that PatientBill_Load can restore it.
    ''' </summary>
    Private Sub splHorizontal_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splHorizontal.SplitterMoved
        Dim objLayoutKey As Microsoft.Win32.RegistryKey = RegistryKey
        objLayoutKey.SetValue("GridHeight", ctlGridBills.Height)
        objLayoutKey.Close()
    End Sub

    ''' <summary>
    ''' Column order here defines ColumnIndexBills; adding, removing or moving a call means updating
    ''' that enum to match.
    ''' </summary>
    Private Sub ctlGridBills_BuildLayout() Handles ctlGridBills.BuildLayout

        ctlGridBills.Column(New HeroControl.GridColumn(HeroControl.GridDataType.ItemDate, "Date", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGridBills.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Invoice #/Ref.", Nothing, 85, 0, False, False, False, False, False, Nothing))
        ctlGridBills.Column(New HeroControl.GridColumn(HeroControl.GridDataType.AmountLarge, "Total", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGridBills.Column(New HeroControl.GridColumn(HeroControl.GridDataType.AmountLarge, "Paid", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGridBills.Column(New HeroControl.GridColumn(HeroControl.GridDataType.AmountLarge, "Open", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGridBills.Column(New HeroControl.GridColumn(HeroControl.GridDataType.AmountLarge, "Payment", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGridBills.Column(New HeroControl.GridColumn(HeroControl.GridDataType.AmountLarge, "UnApplied", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGridBills.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Name", Nothing, 80, 0, False, False, False, False, False, Nothing))
        ctlGridBills.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Last", Nothing, 120, 0, False, True, False, False, False, Nothing))
        ctlGridBills.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "First", Nothing, 90, 0, False, True, False, False, False, Nothing))
        ctlGridBills.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Provider", Nothing, 80, 0, False, True, False, False, False, Nothing))
        ctlGridBills.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Type", Nothing, 40, 0, False, True, False, False, False, Nothing))
        ctlGridBills.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Notes", Nothing, 50, 0, False, True, False, False, False, Nothing))
        ctlGridBills.Column(New HeroControl.GridColumn(HeroControl.GridDataType.ItemDate, "Edit Date", Nothing, 0, 0, False, True, False, False, False, Nothing))
        ctlGridBills.Column(New HeroControl.GridColumn(HeroControl.GridDataType.ItemTime, "Edit Time", Nothing, 0, 0, False, True, False, False, False, Nothing))
        ctlGridBills.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "User", Nothing, 60, 0, False, True, False, False, False, Nothing))
        ctlGridBills.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Domain", Nothing, 60, 0, False, True, False, False, False, Nothing))

    End Sub
    ''' <summary>
    ''' Column order here defines ColumnIndexItems, and the two must be kept in step.
    ''' </summary>
    Private Sub ctlGridItems_BuildLayout() Handles ctlGridItems.BuildLayout

        ctlGridItems.Column(New HeroControl.GridColumn(HeroControl.GridDataType.ItemDate, "Date", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGridItems.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Proc.", "Procedure", 35, 0, True, False, False, False, False, Nothing))
        ctlGridItems.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Procedure Description", Nothing, 120, 0, False, True, False, False, False, Nothing))
        ctlGridItems.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "S.", "Suffix", 15, 0, False, False, False, False, False, Nothing))
        ctlGridItems.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Suffix Description ", Nothing, 120, 0, False, True, False, False, False, Nothing))
        ctlGridItems.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Diag.", "Diagnosis", 35, 4, True, False, False, False, False, Nothing))
        ctlGridItems.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Diagnosis Description", Nothing, 120, 0, False, True, False, False, False, Nothing))
        ctlGridItems.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Quantity, "#", "Quantity", 20, 2, False, False, False, False, False, Nothing))
        ctlGridItems.Column(New HeroControl.GridColumn(HeroControl.GridDataType.AmountLarge, "Bill", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGridItems.Column(New HeroControl.GridColumn(HeroControl.GridDataType.AmountLarge, "Pst", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGridItems.Column(New HeroControl.GridColumn(HeroControl.GridDataType.AmountLarge, "Gst", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGridItems.Column(New HeroControl.GridColumn(HeroControl.GridDataType.AmountLarge, "Adjust", Nothing, 0, 0, False, True, False, False, False, Nothing))
        ctlGridItems.Column(New HeroControl.GridColumn(HeroControl.GridDataType.AmountLarge, "Paid", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGridItems.Column(New HeroControl.GridColumn(HeroControl.GridDataType.[Boolean], "R", "Reconcile", 0, 0, False, False, False, False, False, Nothing))
        ctlGridItems.Column(New HeroControl.GridColumn(HeroControl.GridDataType.[Boolean], "C", "To CDS", 0, 0, False, True, False, False, False, Nothing))

    End Sub
    ''' <summary>
    ''' Returns the caption through the ByRef argument, e.g. "PatientBillBills" for a control named
    ''' PatientBill.
    ''' </summary>
    Private Sub ctlGridBills_Caption(ByRef strCaption As String) Handles ctlGridBills.Caption
        strCaption = Me.Name & GridNameBills
    End Sub
    Private Sub ctlGridItems_Caption(ByRef strCaption As String) Handles ctlGridItems.Caption
        strCaption = Me.Name & GridNameItems
    End Sub
    ''' <summary>
    ''' Fills one row per StatementItem, so row n maps to StatementItems(n), which
    ''' mnuOpenSource_Click depends on. Payment rows show payment and unapplied amounts; invoice
    ''' rows show total, paid and open amounts. Both kinds add to the total labels.
    ''' </summary>
    Private Sub ctlGridBills_DataLoad() Handles ctlGridBills.DataLoad

        Dim intRow As Integer
        Dim decUnApplied As Decimal
        Dim decPayment As Decimal
        Dim decPaid As Decimal
        Dim decTotal As Decimal

        ' Relations are taken by position in each table's ChildRelations, so these indexes must
        ' follow the dataset's relation order.
        Dim objStatementItemDataRowRelation As DataRelation = mobjDataSet.StatementItems.ChildRelations(0)
        Dim objPaymentDataRowRelation As DataRelation = mobjDataSet.StatementItems.ChildRelations(1)
        Dim objPaymentUsersDataRowRelation As DataRelation = mobjDataSet.Payments.ChildRelations(1)
        Dim objPaymentDomainsDataRowRelation As DataRelation = mobjDataSet.Payments.ChildRelations(2)

        Dim objInvoiceNoDataRowRelation As DataRelation = mobjDataSet.Invoices.ChildRelations(0)
        Dim objPatientNamesDataRowRelation As DataRelation = mobjDataSet.Invoices.ChildRelations(1)
        Dim objInvoiceRolesDataRowRelation As DataRelation = mobjDataSet.Invoices.ChildRelations(2)
        Dim objInvoiceRoleTypeDataRowRelation As DataRelation = mobjDataSet.InvoiceRoles.ChildRelations(0)
        Dim objInvoiceRoleNameDataRowRelation As DataRelation = mobjDataSet.InvoiceRoles.ChildRelations(1)
        Dim objInvoiceTypeDataRowRelation As DataRelation = mobjDataSet.Invoices.ChildRelations(3)
        Dim objItemFeesDataRowRelation As DataRelation = mobjDataSet.Invoices.ChildRelations(4)
        Dim objInvoiceUsersDataRowRelation As DataRelation = mobjDataSet.Invoices.ChildRelations(5)
        Dim objDomainsDataRowRelation As DataRelation = mobjDataSet.Invoices.ChildRelations(6)

        Dim objItemResultDataRowRelation As DataRelation = mobjDataSet.InvoiceItems.ChildRelations(3)

        For Each objStatementItem As HeroClass.CdsDataSet.StatementItem In mobjDataSet.StatementItems
            ' Resets the row colour before each row; invoice rows then set a colour keyed by their
            ' type.
            ctlGridBills.Color("", Drawing.Color.Empty)
            If objStatementItem.IsPayment Then
                ctlGridBills.Item(intRow, ColumnIndexBills.ItemDate, False) = objStatementItem.ItemDate
                ' If a payment item has several Payment rows, each writes to the same grid row and
                ' the last one's fields are shown, while every one adds to the running totals.
                For Each objPayment As HeroClass.CdsDataSet.Payment In objStatementItem.GetChildRows(objPaymentDataRowRelation)
                    ctlGridBills.Item(intRow, ColumnIndexBills.InvoiceNoReference, False) = objPayment.Reference
                    ctlGridBills.Item(intRow, ColumnIndexBills.PaymentAmt, False) = objPayment.PaidAmt
                    ctlGridBills.Item(intRow, ColumnIndexBills.UnAppliedAmt, False) = objPayment.OpenAmt
                    decPayment += objPayment.PaidAmt
                    decUnApplied += objPayment.OpenAmt
                    ctlGridBills.Item(intRow, ColumnIndexBills.Notes, False) = objPayment.Notes
                    ctlGridBills.Item(intRow, ColumnIndexBills.EditDate, False) = objPayment.EditDate
                    ' EditTime receives the same EditDate value; the column's ItemTime type
                    ' decides how it is shown.
                    ctlGridBills.Item(intRow, ColumnIndexBills.EditTime, False) = objPayment.EditDate
                    For Each objPaymentUser As HeroClass.CdsDataSet.PaymentUser In objPayment.GetChildRows(objPaymentUsersDataRowRelation)
                        ctlGridBills.Item(intRow, ColumnIndexBills.User, False) = objPaymentUser.Code
                    Next
                    For Each objPaymentDomain As HeroClass.CdsDataSet.PaymentDomain In objPayment.GetChildRows(objPaymentDomainsDataRowRelation)
                        ctlGridBills.Item(intRow, ColumnIndexBills.Domain, False) = objPaymentDomain.Code
                    Next
                Next
            Else
                Dim strColorKey As String

                For Each objInvoice As HeroClass.CdsDataSet.Invoice In objStatementItem.GetChildRows(objStatementItemDataRowRelation)
                    For Each objInvoiceType As HeroClass.CdsDataSet.InvoiceType In objInvoice.GetChildRows(objInvoiceTypeDataRowRelation)
                        ' The colour key is "BILL-" plus the upper-cased type code, e.g. code
                        ' "abc" gives "BILL-ABC"; with several type rows, the last one wins.
                        strColorKey = "BILL-" & UCase(objInvoiceType.Code)
                    Next
                    ' HeroApplication.Color is also told whether the type filter is "All".
                    ctlGridBills.Color("Internal$" & strColorKey, HeroApplication.Color(strColorKey, cboType.Text = "All"))
                    ctlGridBills.Item(intRow, ColumnIndexBills.ItemDate, False) = objStatementItem.ItemDate
                    For Each objInvoiceNo As HeroClass.CdsDataSet.InvoiceNo In objInvoice.GetChildRows(objInvoiceNoDataRowRelation)
                        ctlGridBills.Item(intRow, ColumnIndexBills.InvoiceNoReference, False) = objInvoiceNo.SiteInvoiceNo
                    Next
                    For Each objPatientName As HeroClass.CdsDataSet.InvoicePatientName In objInvoice.GetChildRows(objPatientNamesDataRowRelation)
                        ' Name shows the last name plus the first initial, e.g. "Doe" and "Jane"
                        ' give "Doe, J"; Mid returns an empty string when FirstName is empty.
                        ctlGridBills.Item(intRow, ColumnIndexBills.Name, False) = objPatientName.LastName & ", " & Mid(objPatientName.FirstName, 1, 1)
                        ctlGridBills.Item(intRow, ColumnIndexBills.LastName, False) = objPatientName.LastName
                        ctlGridBills.Item(intRow, ColumnIndexBills.FirstName, False) = objPatientName.FirstName
                    Next
                    ' Role types coded "REF" are skipped, so the Provider column shows the name of
                    ' the last non-REF role.
                    For Each objInvoiceRole As HeroClass.CdsDataSet.InvoiceRole In objInvoice.GetChildRows(objInvoiceRolesDataRowRelation)
                        For Each objProviderRoleType As HeroClass.CdsDataSet.InvoiceRoleType In objInvoiceRole.GetChildRows(objInvoiceRoleTypeDataRowRelation)
                            Select Case objProviderRoleType.Code
                                Case "REF"
                                Case Else
                                    For Each objInvoiceRoleName As HeroClass.CdsDataSet.InvoiceRoleName In objInvoiceRole.GetChildRows(objInvoiceRoleNameDataRowRelation)
                                        ctlGridBills.Item(intRow, ColumnIndexBills.Provider, False) = objInvoiceRoleName.LastName & ", " & objInvoiceRoleName.FirstName
                                    Next
                            End Select
                        Next
                    Next
                    For Each objInvoiceType As HeroClass.CdsDataSet.InvoiceType In objInvoice.GetChildRows(objInvoiceTypeDataRowRelation)
                        ctlGridBills.Item(intRow, ColumnIndexBills.Type, False) = objInvoiceType.Code
                    Next
                    ctlGridBills.Item(intRow, ColumnIndexBills.Notes, False) = objInvoice.Notes
                    ' Each invoice item adds BillAmt + PstAmt + GstAmt - AdjustAmt, and each item
                    ' result adds its PaidAmt. For example, one item of 100 + 8 + 5 - 10 = 103
                    ' with results paying 60 gives Total 103, Paid 60 and Open 43.
                    Dim decBillAmt As Decimal = 0
                    Dim decPaidAmt As Decimal = 0
                    For Each objItemFee As HeroClass.CdsDataSet.InvoiceItem In objInvoice.GetChildRows(objItemFeesDataRowRelation)
                        decBillAmt += objItemFee.BillAmt + objItemFee.PstAmt + objItemFee.GstAmt - objItemFee.AdjustAmt
                        For Each objItemResult As HeroClass.CdsDataSet.InvoiceItemResult In objItemFee.GetChildRows(objItemResultDataRowRelation)
                            decPaidAmt += objItemResult.PaidAmt
                        Next
                    Next
                    ctlGridBills.Item(intRow, ColumnIndexBills.TotalAmt, False) = decBillAmt
                    ctlGridBills.Item(intRow, ColumnIndexBills.PaidAmt, False) = decPaidAmt
                    ctlGridBills.Item(intRow, ColumnIndexBills.OpenAmt, False) = decBillAmt - decPaidAmt
                    decTotal += decBillAmt
                    decPaid += decPaidAmt
                    ctlGridBills.Item(intRow, ColumnIndexBills.EditDate, False) = objInvoice.EditDate
                    ctlGridBills.Item(intRow, ColumnIndexBills.EditTime, False) = objInvoice.EditDate
                    ' User and Domain are cleared first so that an invoice without user or domain
                    ' rows shows blanks.
                    ctlGridBills.Item(intRow, ColumnIndexBills.User, False) = ""
                    ctlGridBills.Item(intRow, ColumnIndexBills.Domain, False) = ""
                    For Each objInvoiceUser As HeroClass.CdsDataSet.InvoiceUser In objInvoice.GetChildRows(objInvoiceUsersDataRowRelation)
                        ctlGridBills.Item(intRow, ColumnIndexBills.User, False) = objInvoiceUser.Code
                    Next
                    For Each objInvoiceDomain As HeroClass.CdsDataSet.InvoiceDomain In objInvoice.GetChildRows(objDomainsDataRowRelation)
                        ctlGridBills.Item(intRow, ColumnIndexBills.Domain, False) = objInvoiceDomain.Code
                    Next
                Next
                ctlGridBills.RePaintRow(intRow)
            End If
            ' Incremented for every statement item, payment or invoice, which keeps the grid row
            ' equal to the dataset index.
            intRow += 1
        Next

        ' Format "###,##0.00" shows 1234.5 as "1,234.50". The open total is total billed less
        ' total paid across the invoice rows.
        lblTotalAmt.Text = Format(decTotal, "###,##0.00")
        lblPaidAmt.Text = Format(decPaid, "###,##0.00")
        lblOpenAmt.Text = Format(decTotal - decPaid, "###,##0.00")
        lblPaymentAmt.Text = Format(decPayment, "###,##0.00")
        lblUnAppliedAmt.Text = Format(decUnApplied, "###,##0.00")
        ' Shows the first row's notes once loading finishes.
        ctlGridBills_RowChange(0)
    End Sub
    ''' <summary>
    ''' Fills one row per InvoiceItem in dataset order, so the selected row indexes InvoiceItems
    ''' directly when the source is opened.
    ''' </summary>
    Private Sub ctlGridItems_DataLoad() Handles ctlGridItems.DataLoad
        Dim intRow As Integer
        Dim objProblemsDataRowRelation As DataRelation
        Dim objSuffixesDataRowRelation As DataRelation
        Dim objFeesDataRowRelation As DataRelation
        Dim objItemResultsDataRowRelation As DataRelation

        ' Positions 0 to 3 are read as fees, suffixes, problems and item results; index 3 is the
        ' same result relation that ctlGridBills_DataLoad uses.
        objFeesDataRowRelation = mobjDataSet.InvoiceItems.ChildRelations(0)
        objSuffixesDataRowRelation = mobjDataSet.InvoiceItems.ChildRelations(1)
        objProblemsDataRowRelation = mobjDataSet.InvoiceItems.ChildRelations(2)
        objItemResultsDataRowRelation = mobjDataSet.InvoiceItems.ChildRelations(3)

        For Each objInvoiceItem As HeroClass.CdsDataSet.InvoiceItem In mobjDataSet.InvoiceItems
            For Each objItemFee As HeroClass.CdsDataSet.ItemFee In objInvoiceItem.GetChildRows(objFeesDataRowRelation)
                ctlGridItems.Item(intRow, ColumnIndexItems.Fee, False) = objItemFee.Code
                ctlGridItems.Item(intRow, ColumnIndexItems.FeeDescription, False) = objItemFee.Description
            Next
            For Each objItemSuffix As HeroClass.CdsDataSet.ItemSuffix In objInvoiceItem.GetChildRows(objSuffixesDataRowRelation)
                ctlGridItems.Item(intRow, ColumnIndexItems.Suffix, False) = objItemSuffix.Code
                ctlGridItems.Item(intRow, ColumnIndexItems.SuffixDescription, False) = objItemSuffix.Description
            Next
            For Each objItemProblem As HeroClass.CdsDataSet.ItemProblem In objInvoiceItem.GetChildRows(objProblemsDataRowRelation)
                ctlGridItems.Item(intRow, ColumnIndexItems.Diagnosis, False) = objItemProblem.Code
                ctlGridItems.Item(intRow, ColumnIndexItems.DiagnosisDescription, False) = objItemProblem.Description
            Next
            ctlGridItems.Item(intRow, ColumnIndexItems.ItemDate, False) = objInvoiceItem.ItemDate
            ctlGridItems.Item(intRow, ColumnIndexItems.Quantity, False) = objInvoiceItem.Quantity
            ctlGridItems.Item(intRow, ColumnIndexItems.BillAmt, False) = objInvoiceItem.BillAmt
            ctlGridItems.Item(intRow, ColumnIndexItems.PstAmt, False) = objInvoiceItem.PstAmt
            ctlGridItems.Item(intRow, ColumnIndexItems.GstAmt, False) = objInvoiceItem.GstAmt
            ctlGridItems.Item(intRow, ColumnIndexItems.AdjustAmt, False) = objInvoiceItem.AdjustAmt
            ctlGridItems.Item(intRow, ColumnIndexItems.Reconcile, False) = objInvoiceItem.Reconcile
            ctlGridItems.Item(intRow, ColumnIndexItems.ToCds, False) = objInvoiceItem.ToCds

            ' Paid is the sum of the item's result PaidAmt values, e.g. results of 20 and 15 show
            ' 35; an item with no results shows 0.
            Dim decPaidAmt As Decimal = 0
            For Each objItemResult As HeroClass.CdsDataSet.InvoiceItemResult In objInvoiceItem.GetChildRows(objItemResultsDataRowRelation)
                decPaidAmt += objItemResult.PaidAmt
            Next
            ctlGridItems.Item(intRow, ColumnIndexItems.PaidAmt, False) = decPaidAmt

            intRow += 1
        Next

    End Sub
    ''' <summary>
    ''' Opening from either grid goes through mnuOpenSource_Click, which picks the grid by radBills
    ''' rather than by which grid raised the event.
    ''' </summary>
    Private Sub ctlGridBills_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGridBills.Open
        mnuOpenSource_Click(Me, Nothing)
    End Sub
    Private Sub ctlGridItems_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGridItems.Open
        mnuOpenSource_Click(Me, Nothing)
    End Sub
    ''' <summary>
    ''' Layout key name plus GridVersion, returned through the ByRef argument.
    ''' </summary>
    Private Sub ctlGridBills_RegistryKey(ByRef strRegistryKey As String) Handles ctlGridBills.RegistryKey
        strRegistryKey = Me.Name & GridNameBills & GridVersion
    End Sub
    Private Sub ctlGridItems_RegistryKey(ByRef strRegistryKey As String) Handles ctlGridItems.RegistryKey
        strRegistryKey = Me.Name & GridNameItems & GridVersion
    End Sub
    ''' <summary>
    ''' A reload request discards the cached statement through the IData_DataSet setter, which then
    ''' calls Activate.
    ''' </summary>
    Private Sub ctlGridBills_ReLoad() Handles ctlGridBills.ReLoad
        IData_DataSet = Nothing
    End Sub
    Private Sub ctlGridItems_ReLoad() Handles ctlGridItems.ReLoad
        IData_DataSet = Nothing
    End Sub
    ''' <summary>
    ''' Shows the Notes cell of the given row in the notes pane; CStr turns an empty cell into an
    ''' empty string.
    ''' </summary>
    Private Sub ctlGridBills_RowChange(ByVal intRow As Integer) Handles ctlGridBills.RowChange
        tpeNotes.Data = CStr(ctlGridBills.Item(intRow, ColumnIndexBills.Notes, False))
    End Sub

    ''' <summary>
    ''' Only the setter acts: any assignment, whatever its value, drops the cached statement and
    ''' calls Activate(20, True) to query again. When nothing is cached it does nothing, and the
    ''' getter yields Nothing.
    ''' </summary>
    Private Property IData_DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get
        End Get
        Set(ByVal Value As System.Data.DataSet)
            If Not mobjDataSet Is Nothing Then
                mobjDataSet = Nothing
                Activate(20, True)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Drops the cached statement and empties the grids, notes and totals; objTimer_Tick relies on
    ''' this to reopen Activate's guard before calling it.
    ''' </summary>
    Private Sub IData_Clear() Implements HeroClass._Interface.IData.Clear
        mobjDataSet = Nothing
        tpeNotes.Data = Nothing
        ctlGridBills.LoadData(0)
        ctlGridItems.LoadData(0)
        ClearTotals()
    End Sub
    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
    End Sub

    ''' <summary>
    ''' Opens a new Bill form and then passes it the parent's patients dataset, which is Nothing
    ''' when the parent has no patients.
    ''' </summary>
    Private Sub mnuNewBill_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objPatient As New Bill
        HeroApplication.LoadForm(objPatient, Nothing)
        CType(objPatient, HeroClass._Interface.IData).DataSet = PatientsDataSet
    End Sub
    Private Sub mnuNewPayment_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objPatient As New Payment
        HeroApplication.LoadForm(objPatient, Nothing)
        CType(objPatient, HeroClass._Interface.IData).DataSet = PatientsDataSet
    End Sub
    ''' <summary>
    ''' Opens the record behind the selected row by building a small request dataset that holds only
    ''' its number, then loading a Payment or Bill form with it. The row is checked against the
    ''' dataset count first, so an empty grid or a row past the loaded data shows a message instead.
    ''' </summary>
    Private Sub mnuOpenSource_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If radBills.Checked Then
            If Not mobjDataSet Is Nothing AndAlso ctlGridBills.Row(False) < mobjDataSet.StatementItems.Count Then
                Dim objStatementItem As CdsDataSet.StatementItem = mobjDataSet.StatementItems(ctlGridBills.Row(False))
                If objStatementItem.IsPayment Then
                    ' The request holds one Payment with one PaymentNo; its Identifier is copied
                    ' from the statement item's payment rows, with the last one winning.
                    Dim objPaymentsDataSet As New HeroClass.PaymentsDataSet
                    Dim objPaymentPayment As HeroClass.PaymentsDataSet.Payment
                    Dim objPaymentPaymentNo As HeroClass.PaymentsDataSet.PaymentNo
                    Dim objPaymentNo As HeroClass.CdsDataSet.PaymentNo

                    objPaymentsDataSet.EnforceConstraints = False

                    objPaymentPayment = objPaymentsDataSet.Payments.NewPayment
                    objPaymentsDataSet.Payments.AddPayment(objPaymentPayment)
                    objPaymentPaymentNo = objPaymentsDataSet.PaymentNos.NewPaymentNo
                    objPaymentPaymentNo.SetParentRow(objPaymentPayment)
                    objPaymentsDataSet.PaymentNos.AddPaymentNo(objPaymentPaymentNo)

                    Dim objStatementItemPaymentDataRowRelation As DataRelation = mobjDataSet.StatementItems.ChildRelations(1)
                    Dim objPaymentPaymentNoDataRowRelation As DataRelation = mobjDataSet.Payments.ChildRelations(0)
                    For Each objPayment As HeroClass.CdsDataSet.Payment In objStatementItem.GetChildRows(objStatementItemPaymentDataRowRelation)
                        For Each objPaymentNo In objPayment.GetChildRows(objPaymentPaymentNoDataRowRelation)
                            objPaymentPaymentNo.Identifier = objPaymentNo.Identifier
                        Next
                    Next
                    HeroApplication.LoadForm(New Payment, objPaymentsDataSet)
                Else
                    ' The request holds one Invoice with an InvoiceNo and a SiteNo; the site
                    ' number is read from the machine key, as in Activate.
                    Dim objInvoicesDataSet As New HeroClass.InvoicesDataSet
                    Dim objInvoiceInvoice As HeroClass.InvoicesDataSet.Invoice
                    Dim objInvoiceInvoiceNo As HeroClass.InvoicesDataSet.InvoiceNo
                    Dim objSiteNo As HeroClass.InvoicesDataSet.SiteNo

                    objInvoicesDataSet.EnforceConstraints = False

                    objInvoiceInvoice = objInvoicesDataSet.Invoices.NewInvoice
                    objInvoicesDataSet.Invoices.AddInvoice(objInvoiceInvoice)
                    objInvoiceInvoiceNo = objInvoicesDataSet.InvoiceNos.NewInvoiceNo
                    objInvoiceInvoiceNo.SetParentRow(objInvoiceInvoice)
                    objInvoicesDataSet.InvoiceNos.AddInvoiceNo(objInvoiceInvoiceNo)

                    objSiteNo = objInvoicesDataSet.SiteNos.NewSiteNo
                    objSiteNo.SetParentRow(objInvoiceInvoice)
                    objInvoicesDataSet.SiteNos.AddSiteNo(objSiteNo)
                    Dim objSiteKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                    objSiteNo._NameSpace = CStr(objSiteKey.GetValue("SiteNo"))
                    objSiteKey.Close()

                    Dim objStatementItemInvoiceDataRowRelation As DataRelation = mobjDataSet.StatementItems.ChildRelations(0)
                    Dim objInvoiceNoDataRowRelation As DataRelation = mobjDataSet.Invoices.ChildRelations(0)
                    For Each objInvoice As HeroClass.CdsDataSet.Invoice In objStatementItem.GetChildRows(objStatementItemInvoiceDataRowRelation)
                        For Each objInvoiceNo As HeroClass.CdsDataSet.InvoiceNo In objInvoice.GetChildRows(objInvoiceNoDataRowRelation)
                            objInvoiceInvoiceNo.SiteInvoiceNo = objInvoiceNo.SiteInvoiceNo
                        Next
                    Next
                    HeroApplication.LoadForm(New Bill, objInvoicesDataSet)
                End If
            Else
                MsgBox("No items exist to open.", MsgBoxStyle.Exclamation, Me.Name)
            End If
        Else
            If Not mobjDataSet Is Nothing AndAlso ctlGridItems.Row(False) < mobjDataSet.InvoiceItems.Count Then
                Dim objInvoiceItem As CdsDataSet.InvoiceItem = mobjDataSet.InvoiceItems(ctlGridItems.Row(False))

                Dim objInvoicesDataSet As New HeroClass.InvoicesDataSet
                Dim objInvoiceInvoice As HeroClass.InvoicesDataSet.Invoice
                Dim objInvoiceInvoiceNo As HeroClass.InvoicesDataSet.InvoiceNo
                Dim objSiteNo As HeroClass.InvoicesDataSet.SiteNo

                objInvoicesDataSet.EnforceConstraints = False

                objInvoiceInvoice = objInvoicesDataSet.Invoices.NewInvoice
                objInvoicesDataSet.Invoices.AddInvoice(objInvoiceInvoice)
                objInvoiceInvoiceNo = objInvoicesDataSet.InvoiceNos.NewInvoiceNo
                objInvoiceInvoiceNo.SetParentRow(objInvoiceInvoice)
                objInvoicesDataSet.InvoiceNos.AddInvoiceNo(objInvoiceInvoiceNo)

                objSiteNo = objInvoicesDataSet.SiteNos.NewSiteNo
                objSiteNo.SetParentRow(objInvoiceInvoice)
                objInvoicesDataSet.SiteNos.AddSiteNo(objSiteNo)
                Dim objSiteKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                objSiteNo._NameSpace = CStr(objSiteKey.GetValue("SiteNo"))
                objSiteKey.Close()

                ' The item's parent invoice is reached through ParentRelations(0), and that
                ' invoice's InvoiceNo rows supply the number to open.
                Dim objInvoiceItemInvoiceDataRowRelation As DataRelation = mobjDataSet.InvoiceItems.ParentRelations(0)
                Dim objInvoiceNoDataRowRelation As DataRelation = mobjDataSet.Invoices.ChildRelations(0)
                For Each objInvoiceNo As HeroClass.CdsDataSet.InvoiceNo In objInvoiceItem.GetParentRow(objInvoiceItemInvoiceDataRowRelation).GetChildRows(objInvoiceNoDataRowRelation)
                    objInvoiceInvoiceNo.SiteInvoiceNo = objInvoiceNo.SiteInvoiceNo
                Next
                HeroApplication.LoadForm(New Bill, objInvoicesDataSet)
            Else
                MsgBox("No items exist to open.", MsgBoxStyle.Exclamation, Me.Name)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Stops the timer first so each Start produces one tick, then clears and queries. IData_Clear
    ''' empties mobjDataSet, which lets Activate's guard pass.
    ''' </summary>
    Private Sub objTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles objTimer.Tick
        objTimer.Stop()
        IData_Clear()
        Activate(20, True)
    End Sub

End Class
