' Edits one payment: its date, amount, reference, notes and payment type, the payor or patient, an
' optional insurer, a provider and, in manual mode, a grid of invoice lines that each take part of
' the amount. The IData_DataSet setter reads a PaymentDataSet through ReadExecute and keeps an
' untouched copy in mobjOrgDataSet. The private DataSet setter then copies its rows into the
' controls and into separate patient, insurer and provider datasets that the picker dialogs use.
' IRecord_Compare copies mobjDataSet into mobjLoadDataSet and has IData_LoadDataSet write the
' controls back into it, so Compare must run before Save or Delete use mobjLoadDataSet. Grid edits
' are capped so the total applied never exceeds the amount paid.
Imports HeroClass._Interface

Public Class Payment
    Inherits System.Windows.Forms.Form
    Implements IData, IDatas, INotify, IPatient, IRecord

    ''' <summary>
    ''' Positions of the grid columns. They must follow the order of the Column calls in
    ''' ctlGrid_BuildLayout, because every grid access addresses a cell by this position.
    ''' </summary>
    Private Enum ColumnIndex As Integer
        InvoiceNo = 0
        ItemDate = 1
        Fee = 2
        FeeDescription = 3
        BillAmt = 4
        PstAmt = 5
        GstAmt = 6
        AdjustAmt = 7
        TotalAmt = 8
        PaidAmt = 9
        LastName = 10
        FirstName = 11
    End Enum

    ''' <summary>
    ''' Positions of the tlbMain buttons as returned by Buttons.IndexOf, which counts the separators
    ''' too. Adding or moving a button means renumbering these values.
    ''' </summary>
    Private Enum ToolBarIndex As Integer
        NewCode = 0
        OpenCode = 1
        Separator0 = 2
        Save = 3
        SaveAndClose = 4
        Separator1 = 5
        LookUp = 6
        Separator2 = 7
        DeleteItem = 8
        Separator3 = 9
        Notes = 10
    End Enum

    ''' <summary>
    ''' Per-user layout key, split by proxy user and form Name. CreateSubKey opens the key or
    ''' creates it if absent, and each read of the property returns a newly opened key, so every
    ''' caller wraps it in Using.
    ''' </summary>
    Private ReadOnly Property RegistryKey() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\FormLayout\" & HeroClass.Proxy.User & "\" & Name)
        End Get
    End Property

    ''' <summary>
    ''' Machine-wide key, opened read-only. OpenSubKey returns Nothing when the key is absent, and
    ''' every caller reads the SiteNo value from it.
    ''' </summary>
    Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

    ''' <summary>
    ''' Item index that cboType is reset to whenever a payment is displayed.
    ''' </summary>
    Private Const DefaultIndexType As Integer = 0
    ''' <summary>
    ''' When cboType selects this index, the insurer picker is enabled and an insurer becomes
    ''' required before invoice lines can be looked up.
    ''' </summary>
    Private Const InsurerIndexType As Integer = 1

    ''' <summary>
    ''' Right margin in pixels that Payment_Resize leaves after the payor, insurer and provider
    ''' labels.
    ''' </summary>
    Private Const InsetLabel As Integer = 6

    ''' <summary>
    ''' Appended to the form Name to build the registry key string handed to the grid.
    ''' </summary>
    Private Const GridVersion As Integer = 1003

    ''' <summary>
    ''' Payment type text put into cboType when an insurer dataset arrives through IData_DataSet.
    ''' </summary>
    Private Const TypeInsurer As String = "Insurer"
    Private mblnOverRide As Boolean
    ''' <summary>
    ''' Current payment as read from the store. In non-manual mode its invoice item rows have been
    ''' removed.
    ''' </summary>
    Private mobjDataSet As HeroClass.PaymentDataSet
    ''' <summary>
    ''' Copy taken before the invoice item rows are removed. ctlGrid_ReLoad and IRecord_Undo display
    ''' from it.
    ''' </summary>
    Private mobjOrgDataSet As HeroClass.PaymentDataSet
    ''' <summary>
    ''' Built by IRecord_Compare from mobjDataSet plus the form's values, and consumed by
    ''' IRecord_Save and IRecord_Delete.
    ''' </summary>
    Private mobjLoadDataSet As HeroClass.PaymentDataSet
    ''' <summary>
    ''' Chosen payor or patient. Nothing means none is chosen, which blocks invoice lookup and adds
    ''' no patient row on save.
    ''' </summary>
    Private mobjPatientDataSet As HeroClass.PatientsDataSet
    ''' <summary>
    ''' Chosen insurer. Cleared whenever the payment type changes.
    ''' </summary>
    Private mobjInsurerDataSet As HeroClass.InsurerDataSet
    ''' <summary>
    ''' Chosen provider. Taken from the payment's role when one exists, otherwise from
    ''' HeroApplication.Provider.
    ''' </summary>
    Private mobjProviderDataSet As HeroClass.ProviderDataSet

    ''' <summary>
    ''' A grid row counts only when its invoice number cell has text. An empty or Nothing cell
    ''' converts to a zero-length string and gives False.
    ''' </summary>
    Private ReadOnly Property [ValidRow](ByVal intRow As Integer) As Boolean
        Get
            Return (Len(CStr(ctlGrid(intRow, ColumnIndex.InvoiceNo, False))) <> 0)
        End Get
    End Property

    ''' <summary>
    ''' Separators never match a case. For Notes, the pushed state is stored first so that
    ''' Payment_Load restores it the next time the form opens, and then the layout is adjusted.
    ''' </summary>
    Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
        Select Case tlbMain.Buttons.IndexOf(e.Button)
            Case ToolBarIndex.NewCode : mnuNewPayment_Click(Me, Nothing)
            Case ToolBarIndex.OpenCode : mnuOpenPayment_Click(Me, Nothing)
            Case ToolBarIndex.Save : HeroApplication.Save()
            Case ToolBarIndex.SaveAndClose : HeroApplication.SaveAndClose()
            Case ToolBarIndex.LookUp : ctlGrid.LookUpCode()
            Case ToolBarIndex.DeleteItem : ctlGrid.DeleteItem()
            Case ToolBarIndex.Notes
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
                    objKey.SetValue("NotesVisible", btnNotes.Pushed)
                End Using
                AdjustDisplay()
        End Select
    End Sub

    ''' <summary>
    ''' In manual mode this raises the amount paid to at least the sum of the grid's Paid cells. For
    ''' example, lines of 40 and 25 with an amount of 50 raise it to 65. Setting the value inside
    ''' its own handler fires it again, but the second pass finds nothing to raise and stops.
    ''' IData_LoadDataSet calls this first so the stored PaidAmt is never below the applied total.
    ''' </summary>
    Private Sub amtPaid_ValueChanged() Handles amtPaid.ValueChanged
        Dim intRow As Integer
        Dim decApplied As Decimal

        If chkManual.Checked Then
            For intRow = 0 To ctlGrid.RowCount - 1
                decApplied += CDec(ctlGrid(intRow, ColumnIndex.PaidAmt, False))
            Next

            If decApplied > amtPaid.Value Then amtPaid.Value = decApplied
        End If
    End Sub

    ''' <summary>
    ''' Any change of type drops the chosen insurer, so it has to be picked again. The payor button
    ''' reads Patient when an insurer applies and Payor otherwise.
    ''' </summary>
    Private Sub cboType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboType.SelectedIndexChanged
        cmdInsurer.Enabled = (cboType.SelectedIndex = InsurerIndexType)
        cmdPayor.Text = IIf(cmdInsurer.Enabled, "&Patient...", "&Payor...")
        mobjInsurerDataSet = Nothing
        DisplayInsurer()
    End Sub

    Private Sub chkManual_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkManual.Click
        amtPaid_ValueChanged()
    End Sub

    ''' <summary>
    ''' Only an OK result replaces the patient selection. The dialog is disposed either way.
    ''' </summary>
    Private Sub cmdPayor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPayor.Click
        Dim objFindPatient As New FindPatient
        If objFindPatient.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            mobjPatientDataSet = CType(CType(objFindPatient, IData).DataSet, HeroClass.PatientsDataSet)
            DisplayPatient()
        End If
        objFindPatient.Dispose()
    End Sub

    ''' <summary>
    ''' As with the payor, only an OK result replaces the insurer, and the dialog is disposed
    ''' afterwards.
    ''' </summary>
    Private Sub cmdInsurer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInsurer.Click
        Dim objFindInsurer As New FindInsurer
        If objFindInsurer.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            mobjInsurerDataSet = CType(CType(objFindInsurer, IData).DataSet, HeroClass.InsurerDataSet)
            DisplayInsurer()
        End If
        objFindInsurer.Dispose()
    End Sub

    ''' <summary>
    ''' The current provider dataset is handed to the dialog before it opens, and the three filter
    ''' flags are set before ShowDialog.
    ''' </summary>
    Private Sub cmdProvider_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProvider.Click
        Dim objFindProvider As New FindProvider

        objFindProvider.ProviderOnly = True
        objFindProvider.Referred = True
        objFindProvider.Wild = True
        CType(objFindProvider, IData).DataSet = mobjProviderDataSet
        If objFindProvider.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            mobjProviderDataSet = CType(CType(objFindProvider, IData).DataSet, HeroClass.ProviderDataSet)
            DisplayProvider()
        End If
        objFindProvider.Dispose()
    End Sub

    ''' <summary>
    ''' With notes shown, the grid docks to the top and leaves room for the splitter and the notes
    ''' pane. Otherwise it fills the client area and both are hidden.
    ''' </summary>
    Private Sub AdjustDisplay()
        ctlGrid.Dock = IIf(btnNotes.Pushed, System.Windows.Forms.DockStyle.Top, System.Windows.Forms.DockStyle.Fill)
        tpeNotes.Visible = btnNotes.Pushed
        splHorizontal.Visible = btnNotes.Pushed
    End Sub

    ''' <summary>
    ''' Shows the last name from the last Names row. With no insurer dataset, or no Names rows, the
    ''' label receives Nothing and shows nothing.
    ''' </summary>
    Private Sub DisplayInsurer()
        Dim objName As HeroClass.InsurerDataSet.Name
        Dim strInsurer As String

        If Not mobjInsurerDataSet Is Nothing Then
            For Each objName In mobjInsurerDataSet.Names
                strInsurer = objName.LastName
            Next
        End If
        lblInsurer.Text = strInsurer
    End Sub

    ''' <summary>
    ''' Builds text of the form "Last, First - birth date - health number". The name comes from the
    ''' last Names row, and each health number found is appended in turn.
    ''' </summary>
    Private Sub DisplayPatient()
        Dim objName As HeroClass.PatientsDataSet.Name
        Dim objPatient As HeroClass.PatientsDataSet.Patient
        Dim objPatientID As HeroClass.PatientsDataSet.PatientID
        Dim objDataRelation As DataRelation
        Dim objPatientIDType As HeroClass.PatientsDataSet.PatientIDType
        Dim strPatient As String

        If Not mobjPatientDataSet Is Nothing Then
            For Each objName In mobjPatientDataSet.Names
                strPatient = objName.LastName & ", " & objName.FirstName
            Next
            For Each objPatient In mobjPatientDataSet.Patients
                ' A birth date equal to the literal 12/30/1899 is skipped, so nothing is appended
                ' for it.
                If objPatient.BirthDate <> #12/30/1899# Then strPatient &= " - " & objPatient.BirthDate
            Next
            ' Relation 0 of PatientIDs is used as the link from an identifier to its type rows.
            ' Only identifiers whose type code is HealthNo are shown.
            objDataRelation = mobjPatientDataSet.PatientIDs.ChildRelations(0)
            For Each objPatientID In mobjPatientDataSet.PatientIDs
                For Each objPatientIDType In objPatientID.GetChildRows(objDataRelation)
                    If objPatientIDType.Code = "HealthNo" Then
                        strPatient &= " - " & objPatientID.Identifier
                    End If
                Next
            Next
        End If
        lblPatient.Text = strPatient
    End Sub

    ''' <summary>
    ''' Shows "Last, First" from the last Names row, then appends every RoleIDs identifier. For
    ''' example, a role identifier R1 gives "Last, First - R1".
    ''' </summary>
    Private Sub DisplayProvider()
        Dim objName As HeroClass.ProviderDataSet.Name
        Dim objRoleID As HeroClass.ProviderDataSet.RoleID
        Dim strProvider As String

        If Not mobjProviderDataSet Is Nothing Then
            For Each objName In mobjProviderDataSet.Names
                strProvider = objName.LastName & ", " & objName.FirstName
            Next
            For Each objRoleID In mobjProviderDataSet.RoleIDs
                strProvider &= " - " & objRoleID.Identifier
            Next
        End If
        lblProvider.Text = strProvider
    End Sub

    ''' <summary>
    ''' Deregisters the form with the application after it has closed.
    ''' </summary>
    Private Sub Payment_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        HeroApplication.CloseForm(Me)
    End Sub

    ''' <summary>
    ''' The close is cancelled whenever HeroApplication.ClosingForm returns True.
    ''' </summary>
    Private Sub Payment_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = HeroApplication.ClosingForm(Me)
    End Sub

    ''' <summary>
    ''' Both context menu items are hidden. They are bound to Ctrl+N and Ctrl+O and route to the
    ''' same handlers as the New and Open toolbar buttons.
    ''' </summary>
    Private Sub Payment_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objMenuItem As MenuItem

        ContextMenu = New ContextMenu
        ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuNewPayment_Click, Shortcut.CtrlN))
        ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuOpenPayment_Click, Shortcut.CtrlO))
        For Each objMenuItem In ContextMenu.MenuItems
            objMenuItem.Visible = False
        Next

        ' Restores the grid height saved by the splitter and the notes state saved by the toolbar.
        ' A value that is absent leaves the designer default. AdjustDisplay runs afterwards so the
        ' grid's docking matches the restored state.
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            If Not objKey.GetValue("GridHeight") Is Nothing Then ctlGrid.Height = objKey.GetValue("GridHeight")
            If Not objKey.GetValue("NotesVisible") Is Nothing Then btnNotes.Pushed = objKey.GetValue("NotesVisible")
        End Using
        AdjustDisplay()
    End Sub

    ''' <summary>
    ''' The patient label stretches to the right edge less InsetLabel, and the other two labels take
    ''' its width. For example, a client width of 600 and a label left of 100 give 494.
    ''' </summary>
    Private Sub Payment_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        lblPatient.Width = ClientSize.Width - lblPatient.Left - InsetLabel
        lblInsurer.Width = lblPatient.Width
        lblProvider.Width = lblPatient.Width
        If Not MdiParent Is Nothing Then HeroApplication.ResizeForm(Me)
    End Sub

    ''' <summary>
    ''' Stores the grid height so that Payment_Load can restore it.
    ''' </summary>
    Private Sub splHorizontal_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splHorizontal.SplitterMoved
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            objKey.SetValue("GridHeight", ctlGrid.Height)
        End Using
    End Sub

    ''' <summary>
    ''' The incoming value is ignored, and the setter always redisplays from mobjDataSet. It mirrors
    ''' the payment's patient, insurer and role rows into the separate patient, insurer and provider
    ''' datasets that the pickers and the display routines use. The grid is reloaded last.
    ''' </summary>
    Private WriteOnly Property [DataSet]() As System.Data.DataSet
        Set(ByVal Value As System.Data.DataSet)
            Dim objPayment As HeroClass.PaymentDataSet.Payment
            Dim objType As HeroClass.PaymentDataSet.Type
            Dim objPatient As HeroClass.PaymentDataSet.Patient
            Dim objPatientID As HeroClass.PaymentDataSet.PatientID
            Dim objPatientRelation As DataRelation
            Dim objPatientIDRelation As DataRelation
            Dim objPatientSiteRelation As DataRelation
            Dim objName As HeroClass.PaymentDataSet.PatientName
            Dim objNameRelation As DataRelation
            Dim objOrgName As HeroClass.PatientsDataSet.Name
            Dim objOrgPatient As HeroClass.PatientsDataSet.Patient
            Dim objOrgPatientID As HeroClass.PatientsDataSet.PatientID
            Dim objOrgPatientIDSite As HeroClass.PatientsDataSet.PatientIDSite
            Dim objOrgPatientIDType As HeroClass.PatientsDataSet.PatientIDType
            Dim objPaymentPatientIDType As HeroClass.PaymentDataSet.PatientIDType
            Dim objPaymentPatientSite As HeroClass.PaymentDataSet.PatientSite
            Dim objOrgPatientID1 As HeroClass.PatientsDataSet.PatientID
            Dim objOrgPatientIDType1 As HeroClass.PatientsDataSet.PatientIDType
            Dim objInsurer As HeroClass.PaymentDataSet.Insurer
            Dim objInsurerID As HeroClass.PaymentDataSet.InsurerID
            Dim objInsurerIDRelation As DataRelation
            Dim objOrgName1 As HeroClass.PaymentDataSet.InsurerName
            Dim objNameRelation1 As DataRelation
            Dim objOrgInsurer As HeroClass.InsurerDataSet.Insurer
            Dim objOrgInsurerID As HeroClass.InsurerDataSet.InsurerID
            Dim objOrgName2 As HeroClass.InsurerDataSet.Name

            ' Defaults are set first, so a dataset with no Payment rows shows a blank new payment.
            ' When rows exist, the last one wins.
            dtpDate.Value = Today
            amtPaid.Value = System.Decimal.Zero
            lblApply.Text = Format(0, "###,##0.00")
            chkManual.Checked = False
            txtReference.Text = ""
            tpeNotes.Data = ""

            For Each objPayment In mobjDataSet.Payments
                dtpDate.Value = objPayment.PaymentDate
                amtPaid.Value = objPayment.PaidAmt
                ' Applied equals paid less open. For example, paid 100 and open 30 show "70.00".
                lblApply.Text = Format(objPayment.PaidAmt - objPayment.OpenAmt, "###,##0.00")
                chkManual.Checked = objPayment.Manual
                txtReference.Text = objPayment.Reference
                tpeNotes.Data = objPayment.Notes
            Next

            ' Only the first payment patient is mirrored. The new dataset holds one Patient, one
            ' LocalGuid identifier with a SITENO site row, one Name row and one identifier row for
            ' each HealthNo found.
            mobjPatientDataSet = Nothing
            If mobjDataSet.Patients.Count <> 0 Then
                mobjPatientDataSet = New HeroClass.PatientsDataSet
                ' Constraints are switched off so that rows can be added before their columns are
                ' filled in.
                mobjPatientDataSet.EnforceConstraints = False
                objOrgPatient = mobjPatientDataSet.Patients.NewPatient
                mobjPatientDataSet.Patients.AddPatient(objOrgPatient)
                objPatient = mobjDataSet.Patients(0)
                objOrgPatient.BirthDate = objPatient.BirthDate
                objOrgPatientID = mobjPatientDataSet.PatientIDs.NewPatientID
                objOrgPatientID.SetParentRow(objOrgPatient)
                mobjPatientDataSet.PatientIDs.AddPatientID(objOrgPatientID)
                objOrgPatientIDType = mobjPatientDataSet.PatientIDTypes.NewPatientIDType
                objOrgPatientIDType.SetParentRow(objOrgPatientID)
                mobjPatientDataSet.PatientIDTypes.AddPatientIDType(objOrgPatientIDType)
                objOrgPatientIDType.Code = "LocalGuid"
                objOrgPatientIDSite = mobjPatientDataSet.PatientIDSites.NewPatientIDSite
                objOrgPatientIDSite.SetParentRow(objOrgPatientID)
                mobjPatientDataSet.PatientIDSites.AddPatientIDSite(objOrgPatientIDSite)
                objOrgPatientIDSite.Universe = "SITENO"
                ' Relation positions in the payment dataset: patient to identifiers is 0,
                ' identifier to type is 1, and identifier to site is 2.
                objPatientRelation = mobjDataSet.Patients.ChildRelations(0)
                objPatientIDRelation = mobjDataSet.PatientIDs.ChildRelations(1)
                objPatientSiteRelation = mobjDataSet.PatientIDs.ChildRelations(2)
                For Each objPatientID In objPatient.GetChildRows(objPatientRelation)
                    For Each objPaymentPatientIDType In objPatientID.GetChildRows(objPatientIDRelation)
                        ' The LocalGuid identifier and its site namespace fill the rows created
                        ' above. Each HealthNo identifier instead gets its own new identifier row,
                        ' which DisplayPatient then lists.
                        If objPaymentPatientIDType.Code = "LocalGuid" Then
                            objOrgPatientID.Identifier = objPatientID.Identifier
                            For Each objPaymentPatientSite In objPatientID.GetChildRows(objPatientSiteRelation)
                                objOrgPatientIDSite._Namespace = objPaymentPatientSite._Namespace
                            Next
                        End If
                        If objPaymentPatientIDType.Code = "HealthNo" Then
                            objOrgPatientID1 = mobjPatientDataSet.PatientIDs.NewPatientID
                            objOrgPatientID1.SetParentRow(objOrgPatient)
                            mobjPatientDataSet.PatientIDs.AddPatientID(objOrgPatientID1)
                            objOrgPatientIDType1 = mobjPatientDataSet.PatientIDTypes.NewPatientIDType
                            objOrgPatientIDType1.SetParentRow(objOrgPatientID1)
                            mobjPatientDataSet.PatientIDTypes.AddPatientIDType(objOrgPatientIDType1)
                            objOrgPatientIDType1.Code = "HealthNo"
                            objOrgPatientID1.Identifier = objPatientID.Identifier
                        End If
                    Next
                Next

                objOrgName = mobjPatientDataSet.Names.NewName
                objOrgName.SetParentRow(objOrgPatient)
                mobjPatientDataSet.Names.AddName(objOrgName)
                objNameRelation = mobjDataSet.Patients.ChildRelations(1)
                For Each objName In objPatient.GetChildRows(objNameRelation)
                    objOrgName.FirstName = objName.FirstName
                    objOrgName.LastName = objName.LastName
                Next
            End If
            DisplayPatient()

            ' The type is reset to the default index, and then the code of the last Types row, if
            ' any, is put into the combo's text.
            cboType.SelectedIndex = DefaultIndexType
            For Each objType In mobjDataSet.Types
                cboType.Text = objType.Code
            Next

            ' Mirrors the first insurer into one Insurer row with one identifier and one Name row.
            ' Only the last name is copied, and the last child row wins.
            mobjInsurerDataSet = Nothing
            If mobjDataSet.Insurers.Count <> 0 Then
                mobjInsurerDataSet = New HeroClass.InsurerDataSet
                mobjInsurerDataSet.EnforceConstraints = False
                objOrgInsurer = mobjInsurerDataSet.Insurers.NewInsurer
                mobjInsurerDataSet.Insurers.AddInsurer(objOrgInsurer)
                objOrgInsurerID = mobjInsurerDataSet.InsurerIDs.NewInsurerID
                objOrgInsurerID.SetParentRow(objOrgInsurer)
                mobjInsurerDataSet.InsurerIDs.AddInsurerID(objOrgInsurerID)
                objInsurerIDRelation = mobjDataSet.Insurers.ChildRelations(0)
                objInsurer = mobjDataSet.Insurers(0)
                For Each objInsurerID In objInsurer.GetChildRows(objInsurerIDRelation)
                    objOrgInsurerID.Identifier = objInsurerID.Identifier
                Next
                objOrgName2 = mobjInsurerDataSet.Names.NewName
                objOrgName2.SetParentRow(objOrgInsurer)
                mobjInsurerDataSet.Names.AddName(objOrgName2)
                objNameRelation1 = mobjDataSet.Insurers.ChildRelations(1)
                For Each objOrgName1 In objInsurer.GetChildRows(objNameRelation1)
                    objOrgName2.LastName = objOrgName1.LastName
                Next
            End If
            DisplayInsurer()

            ' The application-wide provider is the fallback. A payment that has Roles replaces it
            ' with a dataset built from its first role.
            mobjProviderDataSet = HeroApplication.Provider
            If mobjDataSet.Roles.Count <> 0 Then DataSetSub(mobjDataSet.Roles(0))
            DisplayProvider()

            ' The row count passed here is the number of InvoiceItemResults rows, the same rows
            ' that ctlGrid_DataLoad walks.
            ctlGrid.LoadData(mobjDataSet.InvoiceItemResults.Count)
        End Set
    End Property

    ''' <summary>
    ''' Builds a one-provider dataset from a payment role: Provider to Role to RoleID and RoleType,
    ''' plus Provider to Name. The role's relation positions are 0 for identifiers, 1 for types and
    ''' 2 for names. Names start as empty strings, so a role with no name rows displays as ", ".
    ''' </summary>
    Private Sub DataSetSub(ByVal objFindRole As HeroClass.PaymentDataSet.Role)
        Dim objProvider As HeroClass.ProviderDataSet.Provider
        Dim objRoleID As HeroClass.ProviderDataSet.RoleID
        Dim objProviderRoleIDRelation As DataRelation
        Dim objRoleName As HeroClass.PaymentDataSet.RoleName
        Dim objPaymentProviderNameRelation As DataRelation
        Dim objRoleType As HeroClass.PaymentDataSet.RoleType
        Dim objPaymentProviderRoleTypeRelation As DataRelation
        Dim objProviderName As HeroClass.ProviderDataSet.Name
        Dim objProviderRoleType As HeroClass.ProviderDataSet.RoleType
        Dim objProviderRole As HeroClass.ProviderDataSet.Role

        mobjProviderDataSet = New HeroClass.ProviderDataSet
        mobjProviderDataSet.EnforceConstraints = False
        objProvider = mobjProviderDataSet.Providers.NewProvider
        mobjProviderDataSet.Providers.AddProvider(objProvider)
        objProviderRole = mobjProviderDataSet.Roles.NewRole
        objProviderRole.SetParentRow(objProvider)
        mobjProviderDataSet.Roles.AddRole(objProviderRole)
        objRoleID = mobjProviderDataSet.RoleIDs.NewRoleID
        objRoleID.SetParentRow(objProviderRole)
        mobjProviderDataSet.RoleIDs.AddRoleID(objRoleID)
        objProviderRoleIDRelation = mobjDataSet.Roles.ChildRelations(0)
        For Each objRoleID1 As HeroClass.PaymentDataSet.RoleID In objFindRole.GetChildRows(objProviderRoleIDRelation)
            objRoleID.Identifier = objRoleID1.Identifier
            objRoleID.SubIdentifier = objRoleID1.SubIdentifier
        Next
        objProviderRoleType = mobjProviderDataSet.RoleTypes.NewRoleType
        objProviderRoleType.SetParentRow(objProviderRole)
        mobjProviderDataSet.RoleTypes.AddRoleType(objProviderRoleType)
        objPaymentProviderRoleTypeRelation = mobjDataSet.Roles.ChildRelations(1)
        For Each objRoleType In objFindRole.GetChildRows(objPaymentProviderRoleTypeRelation)
            objProviderRoleType.Code = objRoleType.Code
        Next
        objProviderName = mobjProviderDataSet.Names.NewName
        objProviderName.SetParentRow(objProvider)
        mobjProviderDataSet.Names.AddName(objProviderName)
        objPaymentProviderNameRelation = mobjDataSet.Roles.ChildRelations(2)
        objProviderName.LastName = ""
        objProviderName.FirstName = ""
        For Each objRoleName In objFindRole.GetChildRows(objPaymentProviderNameRelation)
            objProviderName.LastName = objRoleName.LastName
            objProviderName.FirstName = objRoleName.FirstName
        Next
    End Sub

    ''' <summary>
    ''' Twelve columns, in the same order as ColumnIndex values 0 to 11. Any column added or moved
    ''' here must be mirrored in ColumnIndex.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        With ctlGrid
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.AlphaNumeric, "Invoice #", Nothing, 60, 0, False, False, False, True, True, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.DateTime, "Date", Nothing, 0, 0, False, False, False, True, True, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.AlphaNumeric, "Proc.", Nothing, 35, 0, False, False, False, True, True, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.AlphaNumeric, "Procedure Description.", Nothing, 70, 0, False, True, False, True, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Decimal, "Bill", Nothing, 0, 0, False, True, False, True, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Decimal, "Pst", Nothing, 0, 0, False, True, False, True, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Decimal, "Gst", Nothing, 0, 0, False, True, False, True, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Decimal, "Adjust", Nothing, 0, 0, False, True, False, True, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Decimal, "Total", Nothing, 0, 0, False, False, False, True, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Decimal, "Paid", Nothing, 0, 0, False, False, False, False, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.AlphaNumeric, "Last", Nothing, 90, 0, False, False, False, True, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.AlphaNumeric, "First", Nothing, 50, 0, False, False, False, True, False, Nothing))
        End With
    End Sub

    ''' <summary>
    ''' The grid caption is the form Name.
    ''' </summary>
    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Name
    End Sub

    ''' <summary>
    ''' Fills one grid row for each InvoiceItemResults row, in table order. Relation positions are 0
    ''' for the invoice number, 2 for the invoice item, 3 for the fee and 4 for the patient name.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intRow As Integer
        Dim objInvoiceItemResultRelation As DataRelation
        Dim objInvoiceDateRelation As DataRelation
        Dim objItemPatientNameRelation As DataRelation
        Dim objItemFeeRelation As DataRelation
        Dim objInvoiceItemResult As HeroClass.PaymentDataSet.InvoiceItemResult
        Dim objInvoiceItem As HeroClass.PaymentDataSet.InvoiceItem
        Dim objInvoiceNo As HeroClass.PaymentDataSet.InvoiceNo
        Dim objItemFee As HeroClass.PaymentDataSet.ItemFee
        Dim objPatientName As HeroClass.PaymentDataSet.Name

        objInvoiceItemResultRelation = mobjDataSet.InvoiceItemResults.ChildRelations(0)
        objInvoiceDateRelation = mobjDataSet.InvoiceItemResults.ChildRelations(2)
        objItemFeeRelation = mobjDataSet.InvoiceItemResults.ChildRelations(3)
        objItemPatientNameRelation = mobjDataSet.InvoiceItemResults.ChildRelations(4)

        For Each objInvoiceItemResult In mobjDataSet.InvoiceItemResults
            ctlGrid(intRow, ColumnIndex.PaidAmt, False) = objInvoiceItemResult.PaidAmt
            For Each objInvoiceNo In objInvoiceItemResult.GetChildRows(objInvoiceItemResultRelation)
                ctlGrid(intRow, ColumnIndex.InvoiceNo, False) = objInvoiceNo.SiteInvoiceNo
            Next
            For Each objInvoiceItem In objInvoiceItemResult.GetChildRows(objInvoiceDateRelation)
                ctlGrid(intRow, ColumnIndex.ItemDate, False) = objInvoiceItem.ItemDate
                ctlGrid(intRow, ColumnIndex.BillAmt, False) = objInvoiceItem.ItemBillAmt
                ctlGrid(intRow, ColumnIndex.PstAmt, False) = objInvoiceItem.ItemPstAmt
                ctlGrid(intRow, ColumnIndex.GstAmt, False) = objInvoiceItem.ItemGstAmt
                ctlGrid(intRow, ColumnIndex.AdjustAmt, False) = objInvoiceItem.ItemAdjustAmt
                ' Total equals bill plus PST plus GST less adjustment. For example, 100 + 8 + 5 -
                ' 3 gives 110.
                ctlGrid(intRow, ColumnIndex.TotalAmt, False) = objInvoiceItem.ItemBillAmt + objInvoiceItem.ItemPstAmt + objInvoiceItem.ItemGstAmt - objInvoiceItem.ItemAdjustAmt
            Next
            For Each objItemFee In objInvoiceItemResult.GetChildRows(objItemFeeRelation)
                ctlGrid(intRow, ColumnIndex.Fee, False) = objItemFee.Code
                ctlGrid(intRow, ColumnIndex.FeeDescription, False) = objItemFee.Description
            Next

            For Each objPatientName In objInvoiceItemResult.GetChildRows(objItemPatientNameRelation)
                ctlGrid(intRow, ColumnIndex.LastName, False) = objPatientName.LastName
                ctlGrid(intRow, ColumnIndex.FirstName, False) = objPatientName.FirstName
            Next

            intRow += 1
        Next
        ' Moves to the first column and focuses the grid once the rows are filled.
        ctlGrid.Col = 0
        ctlGrid.Focus()

    End Sub

    ''' <summary>
    ''' The grid is editable as a whole. Editing of each cell is then governed by manual mode in
    ''' ctlGrid_OkEdit.
    ''' </summary>
    Private Sub ctlGrid_IsEditable(ByRef blnIsEditable As Boolean) Handles ctlGrid.IsEditable
        blnIsEditable = True
    End Sub

    ''' <summary>
    ''' A lookup on any column except Paid opens the bill item finder for that row.
    ''' </summary>
    Private Sub ctlGrid_LookUp(ByVal intRow As Integer, ByVal intCol As Integer, ByVal blnStartEdit As Boolean) Handles ctlGrid.LookUp
        Select Case intCol
            Case ColumnIndex.InvoiceNo, ColumnIndex.ItemDate, ColumnIndex.Fee, ColumnIndex.FeeDescription, ColumnIndex.BillAmt, ColumnIndex.PstAmt, ColumnIndex.GstAmt, ColumnIndex.AdjustAmt, ColumnIndex.TotalAmt, ColumnIndex.LastName, ColumnIndex.FirstName
                ' A payor or patient and a provider are always needed, and an insurer is needed
                ' only while the insurer picker is enabled.
                If mobjPatientDataSet Is Nothing Or mobjProviderDataSet Is Nothing Or (cmdInsurer.Enabled And mobjInsurerDataSet Is Nothing) Then
                    MsgBox("Please specify Payor/Patient, Provider, and if applicable, an Insurer.", MsgBoxStyle.Exclamation, Text)
                Else
                    cmdPayor.Text = IIf(cmdInsurer.Enabled, "&Patient...", "&Payor...")
                    Dim objFindBillItem As FindBillItem
                    objFindBillItem = New FindBillItem
                    ' The same IData property is set three times, once with each of the patient,
                    ' insurer and provider datasets, before the dialog opens.
                    CType(objFindBillItem, IData).DataSet = mobjPatientDataSet
                    CType(objFindBillItem, IData).DataSet = mobjInsurerDataSet
                    CType(objFindBillItem, IData).DataSet = mobjProviderDataSet
                    If objFindBillItem.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        Dim objInvoiceItems As HeroClass.InvoiceItemsDataSet
                        Dim objInvoiceItem As HeroClass.InvoiceItemsDataSet.InvoiceItem
                        Dim objInvoiceNo As HeroClass.InvoiceItemsDataSet.InvoiceNo
                        Dim objInvoiceNoRelation As DataRelation
                        Dim objFee As HeroClass.InvoiceItemsDataSet.ItemFee
                        Dim objFeeRelation As DataRelation
                        Dim objPayorName As HeroClass.InvoiceItemsDataSet.PatientName
                        Dim objPayorNameRelation As DataRelation

                        ' Only the first returned invoice item is used. An empty result leaves the
                        ' row unchanged.
                        objInvoiceItems = CType(CType(objFindBillItem, IData).DataSet, HeroClass.InvoiceItemsDataSet)
                        If Not objInvoiceItems Is Nothing Then
                            objInvoiceItem = objInvoiceItems.InvoiceItems(0)
                            ctlGrid(intRow, ColumnIndex.ItemDate, False) = objInvoiceItem.ItemDate
                            ' Relation positions in the invoice items dataset: 4 for the invoice
                            ' number, 5 for the fee and 6 for the patient name.
                            objInvoiceNoRelation = objInvoiceItems.InvoiceItems.ChildRelations(4)
                            For Each objInvoiceNo In objInvoiceItem.GetChildRows(objInvoiceNoRelation)
                                ctlGrid(intRow, ColumnIndex.InvoiceNo, False) = objInvoiceNo.SiteInvoiceNo
                            Next
                            objFeeRelation = objInvoiceItems.InvoiceItems.ChildRelations(5)
                            For Each objFee In objInvoiceItem.GetChildRows(objFeeRelation)
                                ctlGrid(intRow, ColumnIndex.Fee, False) = objFee.Code
                                ctlGrid(intRow, ColumnIndex.FeeDescription, False) = objFee.Description
                            Next
                            ' When CheckUnique on the invoice column returns False, the row keeps
                            ' its invoice number, loses its date, fee and description, and
                            ' receives no amounts.
                            If Not ctlGrid.CheckUnique(ColumnIndex.InvoiceNo) Then
                                ctlGrid(intRow, ColumnIndex.ItemDate, False) = Nothing
                                ctlGrid(intRow, ColumnIndex.Fee, False) = Nothing
                                ctlGrid(intRow, ColumnIndex.FeeDescription, False) = Nothing
                            Else
                                ctlGrid(intRow, ColumnIndex.BillAmt, False) = objInvoiceItem.BillAmt
                                ctlGrid(intRow, ColumnIndex.PstAmt, False) = objInvoiceItem.PstAmt
                                ctlGrid(intRow, ColumnIndex.GstAmt, False) = objInvoiceItem.GstAmt
                                ctlGrid(intRow, ColumnIndex.AdjustAmt, False) = objInvoiceItem.AdjustAmt
                                ctlGrid(intRow, ColumnIndex.TotalAmt, False) = objInvoiceItem.BillAmt + objInvoiceItem.PstAmt + objInvoiceItem.GstAmt - objInvoiceItem.AdjustAmt
                                ' Paid is proposed as the total less what the item has already had
                                ' paid. For example, a total of 110 with 40 paid gives 70.
                                ' ctlGrid_PostDE then caps it to what remains of the amount paid.
                                ctlGrid(intRow, ColumnIndex.PaidAmt, False) = CDec(ctlGrid(intRow, ColumnIndex.TotalAmt, False)) - objInvoiceItem.PaidAmt
                                ctlGrid_PostDE(intRow, ColumnIndex.PaidAmt, Nothing, Nothing)
                                objPayorNameRelation = objInvoiceItems.InvoiceItems.ChildRelations(6)
                                For Each objPayorName In objInvoiceItem.GetChildRows(objPayorNameRelation)
                                    ctlGrid(intRow, ColumnIndex.LastName, False) = objPayorName.LastName
                                    ctlGrid(intRow, ColumnIndex.FirstName, False) = objPayorName.FirstName
                                Next
                            End If
                        End If
                    End If
                    objFindBillItem.Dispose()
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Appending is allowed only in manual mode and only when the last row already has an invoice
    ''' number, so there is never more than one blank trailing row.
    ''' </summary>
    Private Sub ctlGrid_OkAppend(ByRef blnOkAppend As Boolean) Handles ctlGrid.OkAppend
        blnOkAppend = (chkManual.Checked) And Me.ValidRow(ctlGrid.RowCount - 1)
    End Sub

    ''' <summary>
    ''' Rows can be deleted only in manual mode.
    ''' </summary>
    Private Sub ctlGrid_OkDelete(ByRef blnOkDelete As Boolean, ByVal intRow As Integer) Handles ctlGrid.OkDelete
        blnOkDelete = chkManual.Checked
    End Sub

    ''' <summary>
    ''' Cell edits are cancelled unless manual mode is on.
    ''' </summary>
    Private Sub ctlGrid_OkEdit(ByRef blnCancel As Boolean, ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.OkEdit
        blnCancel = Not chkManual.Checked
    End Sub

    ''' <summary>
    ''' After a Paid cell changes, the applied sum is recomputed. If it exceeds the amount paid, the
    ''' edited cell is reduced by the excess. For example, with an amount of 100, other rows
    ''' totalling 60 and a new cell of 70, the sum is 130, the cell becomes 40 and the label shows
    ''' "100.00".
    ''' </summary>
    Private Sub ctlGrid_PostDE(ByVal intRow As Integer, ByVal intCol As Integer, ByVal objDataSet As System.Data.DataSet, ByVal objLookUp As HeroClass._Interface.ILookUp) Handles ctlGrid.PostDE
        Dim intTempRow As Integer
        Dim decApplied As Decimal

        Select Case intCol
            Case ColumnIndex.PaidAmt
                For intTempRow = 0 To ctlGrid.RowCount - 1
                    decApplied += CDec(ctlGrid(intTempRow, ColumnIndex.PaidAmt, False))
                Next

                If decApplied > amtPaid.Value Then
                    ctlGrid(intRow, intCol, False) = CDec(ctlGrid(intRow, intCol, False)) - (decApplied - amtPaid.Value)
                    decApplied = amtPaid.Value
                End If
                lblApply.Text = Format(decApplied, "###,##0.00")
        End Select
    End Sub

    ''' <summary>
    ''' The row's Paid value is zeroed before it is deleted, so the applied label already excludes
    ''' it.
    ''' </summary>
    Private Sub ctlGrid_PreDelete(ByVal intRow As Integer) Handles ctlGrid.PreDelete
        ctlGrid(intRow, ColumnIndex.PaidAmt, False) = 0
        ctlGrid_PostDE(intRow, ColumnIndex.PaidAmt, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' For example, a form whose Name is X passes the key X1003.
    ''' </summary>
    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        strRegistryKey = Name & GridVersion
    End Sub

    ''' <summary>
    ''' Swaps in the original copy just long enough for the grid to load from it, then restores the
    ''' current dataset so that saves still use it.
    ''' </summary>
    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        Dim objTempDataSet As HeroClass.PaymentDataSet

        objTempDataSet = mobjDataSet
        mobjDataSet = mobjOrgDataSet
        ctlGrid.LoadData(mobjDataSet.InvoiceItemResults.Count)
        mobjDataSet = objTempDataSet
    End Sub

#Region "Interface"
    Private Sub IData_Clear() Implements IData.Clear
    End Sub

    ''' <summary>
    ''' The getter returns the current payment. The setter dispatches on the runtime type: patient
    ''' and insurer datasets update the selections, and anything else, Nothing included, is treated
    ''' as a payment key that is read afresh.
    ''' </summary>
    Private Property IData_DataSet() As System.Data.DataSet Implements IData.DataSet
        Get
            Return mobjDataSet
        End Get
        Set(ByVal Value As System.Data.DataSet)
            If TypeOf Value Is HeroClass.PatientsDataSet Then
                mobjPatientDataSet = CType(Value, HeroClass.PatientsDataSet)
                DisplayPatient()
            ElseIf TypeOf Value Is HeroClass.InsurerDataSet Then
                cboType.Text = TypeInsurer
                mobjInsurerDataSet = CType(Value, HeroClass.InsurerDataSet)
                DisplayInsurer()
            Else
                ' Assigning the private DataSet property redisplays everything from the dataset
                ' just read. That also sets chkManual, which the test below depends on, so the
                ' order matters.
                mobjDataSet = CType(ReadExecute(False, HeroClass.ExecuteIndex.Payment, Value, HeroClass.ViewIndex.Payment, HeroClass.OperationIndex.View, "", ""), HeroClass.PaymentDataSet)
                DataSet = Nothing
                'Eliminate Invoice Items if Manual is Unchecked
                mobjOrgDataSet = CType(mobjDataSet.Copy, HeroClass.PaymentDataSet)
                If Not chkManual.Checked Then
                    Dim objDataProcess As New HeroClass.DataProcess

                    objDataProcess.DeleteTable(mobjDataSet.InvoiceItemResults)
                    mobjDataSet.AcceptChanges()
                End If
                ' Refreshes the application's tree for this form.
                HeroApplication.RefreshTree(Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Writes the form's values into objDataSet, normally the copy made by IRecord_Compare. Child
    ''' rows that no longer match the selection are flagged Deleted, matching ones are kept and
    ''' missing ones are added. When nothing differs from a blank new payment, every change is
    ''' rejected at the end.
    ''' </summary>
    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements IData.LoadDataSet
        Dim objNewDataSet As HeroClass.PaymentDataSet

        amtPaid_ValueChanged()
        objNewDataSet = CType(objDataSet, HeroClass.PaymentDataSet)

        Dim blnDataChanged As Boolean
        Dim objPayment As HeroClass.PaymentDataSet.Payment

        ' A dataset without a payment becomes a new one: a Payment row, a PaymentNo holding a
        ' fresh GUID, and a Site row whose namespace is the machine's SiteNo.
        If objNewDataSet.Payments.Count <> 0 Then
            objPayment = objNewDataSet.Payments(0)
        Else
            objPayment = objNewDataSet.Payments.NewPayment
            objNewDataSet.Payments.AddPayment(objPayment)
            Dim objPaymentNo As HeroClass.PaymentDataSet.PaymentNo
            objPaymentNo = objNewDataSet.PaymentNos.NewPaymentNo
            objPaymentNo.SetParentRow(objPayment)
            objNewDataSet.PaymentNos.AddPaymentNo(objPaymentNo)
            objPaymentNo.Identifier = Guid.NewGuid.ToString
            Dim objSite As HeroClass.PaymentDataSet.Site
            objSite = objNewDataSet.Sites.NewSite
            objSite.SetParentRow(objPaymentNo)
            objNewDataSet.Sites.AddSite(objSite)
            Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                objSite._Namespace = CType(objKey.GetValue("SiteNo"), String)
            End Using
            objSite.Universe = "SITENO"
        End If

        ' The header counts as changed when it differs from the new-payment defaults of today's
        ' date, zero amount, blank reference and blank notes. Any patient, insurer, role or
        ' invoice row found below also sets this flag.
        blnDataChanged = (Date.Compare(dtpDate.Value, Today) <> 0) Or (amtPaid.Value <> System.Decimal.Zero) Or (Len(RTrim(txtReference.Text)) <> 0) Or (Len(RTrim(tpeNotes.Data)) <> 0)

        objPayment.PaymentDate = dtpDate.Value
        objPayment.PaidAmt = amtPaid.Value
        ' In manual mode the open amount starts at the full amount and each valid grid line
        ' subtracts its Paid value later on. For example, 100 with lines of 60 and 25 leaves 15
        ' open.
        If chkManual.Checked Then objPayment.OpenAmt = amtPaid.Value
        objPayment.Manual = chkManual.Checked
        objPayment.Reference = RTrim(txtReference.Text)
        objPayment.Notes = tpeNotes.Data

        Dim strPayorGuid As String
        Dim strPayorSite As String
        Dim strProviderGuid As String
        Dim strRoleTypeCode As String
        Dim blnPayorGuidFound As Boolean
        Dim blnInsurerGuidFound As Boolean
        Dim blnRowFound As Boolean

        ' Takes the payor's LocalGuid identifier and its site namespace from the patient
        ' selection. Here relation 0 of PatientIDs leads to types and relation 1 to sites, and the
        ' last match wins.
        If Not mobjPatientDataSet Is Nothing Then
            blnDataChanged = True
            Dim objPayorRelation As DataRelation
            Dim objPayorIDRelation As DataRelation
            Dim objPayorIDTypeRelation As DataRelation
            Dim objPatient As HeroClass.PatientsDataSet.Patient
            Dim objPatientID As HeroClass.PatientsDataSet.PatientID
            Dim objPatientIDType As HeroClass.PatientsDataSet.PatientIDType
            Dim objPayorSite As HeroClass.PatientsDataSet.PatientIDSite

            objPayorRelation = mobjPatientDataSet.Patients.ChildRelations(0)
            objPayorIDTypeRelation = mobjPatientDataSet.PatientIDs.ChildRelations(0)
            objPayorIDRelation = mobjPatientDataSet.PatientIDs.ChildRelations(1)
            For Each objPatient In mobjPatientDataSet.Patients
                For Each objPatientID In objPatient.GetChildRows(objPayorRelation)
                    For Each objPatientIDType In objPatientID.GetChildRows(objPayorIDTypeRelation)
                        If objPatientIDType.Code = "LocalGuid" Then
                            strPayorGuid = objPatientID.Identifier
                            For Each objPayorSite In objPatientID.GetChildRows(objPayorIDRelation)
                                strPayorSite = objPayorSite._Namespace
                            Next
                        End If
                    Next
                Next
            Next
        End If

        Dim objPaymentPatientRelation As DataRelation
        Dim objPaymentPatientIDRelation As DataRelation
        Dim objPaymentPatient As HeroClass.PaymentDataSet.Patient
        Dim objPaymentPatientID As HeroClass.PaymentDataSet.PatientID
        Dim objPaymentPatientIDType As HeroClass.PaymentDataSet.PatientIDType

        ' Every existing payment patient is flagged Deleted unless one of its identifiers is a
        ' LocalGuid equal to the chosen payor's.
        objPaymentPatientRelation = objNewDataSet.Patients.ChildRelations(0)
        objPaymentPatientIDRelation = objNewDataSet.PatientIDs.ChildRelations(1)

        For Each objPaymentPatient In objNewDataSet.Patients
            blnDataChanged = True
            blnRowFound = False
            For Each objPaymentPatientID In objPaymentPatient.GetChildRows(objPaymentPatientRelation)
                For Each objPaymentPatientIDType In objPaymentPatientID.GetChildRows(objPaymentPatientIDRelation)
                    If objPaymentPatientIDType.Code = "LocalGuid" And strPayorGuid = objPaymentPatientID.Identifier Then
                        blnRowFound = True
                        blnPayorGuidFound = True
                        Exit For
                    End If
                Next
                If blnRowFound Then Exit For
            Next
            objPaymentPatient.Deleted = Not blnRowFound
        Next

        ' When no existing row matched, adds a full patient structure: identifier, GUID assignor,
        ' LocalGuid type, SITENO site and the name from the selection.
        If Not mobjPatientDataSet Is Nothing Then
            If Not blnPayorGuidFound Then
                Dim objPatientAssignor As HeroClass.PaymentDataSet.PatientAssignor
                Dim objPatientSite As HeroClass.PaymentDataSet.PatientSite
                Dim objName As HeroClass.PaymentDataSet.PatientName

                objPaymentPatient = objNewDataSet.Patients.NewPatient
                objPaymentPatient.SetParentRow(objPayment)
                objNewDataSet.Patients.AddPatient(objPaymentPatient)
                objPaymentPatientID = objNewDataSet.PatientIDs.NewPatientID
                objPaymentPatientID.SetParentRow(objPaymentPatient)
                objNewDataSet.PatientIDs.AddPatientID(objPaymentPatientID)
                objPaymentPatientID.Identifier = strPayorGuid
                objPatientAssignor = objNewDataSet.PatientAssignors.NewPatientAssignor
                objPatientAssignor.SetParentRow(objPaymentPatientID)
                objNewDataSet.PatientAssignors.AddPatientAssignor(objPatientAssignor)
                objPatientAssignor.Universe = "GUID"
                objPaymentPatientIDType = objNewDataSet.PatientIDTypes.NewPatientIDType
                objPaymentPatientIDType.SetParentRow(objPaymentPatientID)
                objNewDataSet.PatientIDTypes.AddPatientIDType(objPaymentPatientIDType)
                objPaymentPatientIDType.Code = "LocalGuid"
                objPaymentPatientIDType.CodeTable = "PATIENTIDTYPE"
                objPatientSite = objNewDataSet.PatientSites.NewPatientSite
                objPatientSite.SetParentRow(objPaymentPatientID)
                objNewDataSet.PatientSites.AddPatientSite(objPatientSite)
                objPatientSite._Namespace = strPayorSite
                objPatientSite.Universe = "SITENO"
                objName = objNewDataSet.PatientNames.NewPatientName
                objName.SetParentRow(objPaymentPatient)
                objNewDataSet.PatientNames.AddPatientName(objName)
                For Each objOrgName As HeroClass.PatientsDataSet.Name In mobjPatientDataSet.Names
                    objName.LastName = objOrgName.LastName
                    objName.FirstName = objOrgName.FirstName
                Next
            End If
        End If

        ' strPayorGuid is reused. Patient matching is already complete, so it now holds the
        ' insurer identifier, taken from the last InsurerIDs row.
        If Not mobjInsurerDataSet Is Nothing Then
            blnDataChanged = True
            For Each objOrgInsurerID As HeroClass.InsurerDataSet.InsurerID In mobjInsurerDataSet.InsurerIDs
                strPayorGuid = objOrgInsurerID.Identifier
            Next
        End If

        Dim objInsurerRelation As DataRelation
        Dim objInsurer As HeroClass.PaymentDataSet.Insurer
        Dim objInsurerID As HeroClass.PaymentDataSet.InsurerID

        objInsurerRelation = objNewDataSet.Insurers.ChildRelations(0)
        blnInsurerGuidFound = False

        ' Same rule as for patients: an existing insurer survives only if one of its identifiers
        ' equals strPayorGuid.
        For Each objInsurer In objNewDataSet.Insurers
            blnDataChanged = True
            blnRowFound = False
            For Each objInsurerID In objInsurer.GetChildRows(objInsurerRelation)
                If strPayorGuid = objInsurerID.Identifier Then
                    blnRowFound = True
                    blnInsurerGuidFound = True
                    Exit For
                End If
            Next
            objInsurer.Deleted = Not blnRowFound
        Next

        If Not mobjInsurerDataSet Is Nothing Then
            If Not blnInsurerGuidFound Then
                objInsurer = objNewDataSet.Insurers.NewInsurer
                objInsurer.SetParentRow(objPayment)
                objNewDataSet.Insurers.AddInsurer(objInsurer)
                objInsurer.Deleted = False
                objInsurerID = objNewDataSet.InsurerIDs.NewInsurerID
                objInsurerID.SetParentRow(objInsurer)
                objNewDataSet.InsurerIDs.AddInsurerID(objInsurerID)
                objInsurerID.Identifier = strPayorGuid
            End If
        End If

        Dim objProviderRoleIDRelation As DataRelation
        Dim objProviderRoleTypeRelation As DataRelation
        Dim objRoleID As HeroClass.PaymentDataSet.RoleID
        Dim objRoleType As HeroClass.PaymentDataSet.RoleType
        Dim objRole As HeroClass.PaymentDataSet.Role

        ' All roles are flagged Deleted first, and the loop below revives at most one.
        For Each objRole In objNewDataSet.Roles
            blnDataChanged = True
            objRole.Deleted = True
        Next

        ' Provider identity is taken from the last RoleIDs row and the last RoleTypes row of the
        ' selection.
        If Not mobjProviderDataSet Is Nothing Then
            For Each objProviderRoleID As HeroClass.ProviderDataSet.RoleID In mobjProviderDataSet.RoleIDs
                strProviderGuid = objProviderRoleID.Identifier
            Next
            For Each objProviderRoleType As HeroClass.ProviderDataSet.RoleType In mobjProviderDataSet.RoleTypes
                strRoleTypeCode = objProviderRoleType.Code        'May not be unique
            Next
        End If

        objProviderRoleIDRelation = objNewDataSet.Roles.ChildRelations(0)
        objProviderRoleTypeRelation = objNewDataSet.Roles.ChildRelations(1)
        ' blnInsurerGuidFound is reused as the role-found flag. A role matches only when both its
        ' identifier and its type code agree.
        blnInsurerGuidFound = False
        For Each objRole In objNewDataSet.Roles
            For Each objRoleID In objRole.GetChildRows(objProviderRoleIDRelation)
                If strProviderGuid = objRoleID.Identifier Then
                    For Each objRoleType In objRole.GetChildRows(objProviderRoleTypeRelation)
                        If strRoleTypeCode = objRoleType.Code Then
                            blnInsurerGuidFound = True
                            objRole.Deleted = False
                            Exit For
                        End If
                    Next
                    If blnInsurerGuidFound Then Exit For
                End If
            Next
        Next

        ' With no match, a new role is added under the payment. It carries the provider's
        ' identifier, role type code, name and a site row from the machine's SiteNo. Payments(0)
        ' is objPayment, whether that row was found or was just added as the only row.
        If Not mobjProviderDataSet Is Nothing Then
            If Not blnInsurerGuidFound Then
                objRole = objNewDataSet.Roles.NewRole
                objRole.SetParentRow(objNewDataSet.Payments(0))
                objNewDataSet.Roles.AddRole(objRole)
                objRoleID = objNewDataSet.RoleIDs.NewRoleID
                objRoleID.SetParentRow(objRole)
                objNewDataSet.RoleIDs.AddRoleID(objRoleID)
                objRoleID.Identifier = strProviderGuid
                objRoleType = objNewDataSet.RoleTypes.NewRoleType
                objRoleType.SetParentRow(objRole)
                objNewDataSet.RoleTypes.AddRoleType(objRoleType)
                objRoleType.Code = strRoleTypeCode
                objRoleType.CodeTable = "ROLETYPE"
                Dim objName3 As HeroClass.PaymentDataSet.RoleName
                objName3 = objNewDataSet.RoleNames.NewRoleName
                objName3.SetParentRow(objRole)
                objNewDataSet.RoleNames.AddRoleName(objName3)
                For Each objOrgName4 As HeroClass.ProviderDataSet.Name In mobjProviderDataSet.Names
                    objName3.LastName = objOrgName4.LastName
                    objName3.FirstName = objOrgName4.FirstName
                Next
                Dim objSite4 As HeroClass.PaymentDataSet.RoleSite

                objSite4 = objNewDataSet.RoleSites.NewRoleSite
                objSite4.SetParentRow(objRole)
                objNewDataSet.RoleSites.AddRoleSite(objSite4)
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                    objSite4._Namespace = CType(objKey.GetValue("SiteNo"), String)
                End Using
            End If
        End If

        ' The first Types row is reused, or one is created, and its code is the combo text under
        ' the PAYTYPE table.
        Dim objType As HeroClass.PaymentDataSet.Type

        If objNewDataSet.Types.Count <> 0 Then
            objType = objNewDataSet.Types(0)
        Else
            objType = objNewDataSet.Types.NewType
            objType.SetParentRow(objPayment)
            objNewDataSet.Types.AddType(objType)
        End If
        objType.Code = cboType.Text
        objType.CodeTable = "PAYTYPE"

        'Invoice Items Sections
        Dim objInvoiceItemResult As HeroClass.PaymentDataSet.InvoiceItemResult

        ' Every existing invoice result starts out Deleted, and only the grid rows matched below
        ' revive them.
        For Each objInvoiceItemResult In objNewDataSet.InvoiceItemResults
            blnDataChanged = True
            objInvoiceItemResult.Deleted = True
        Next

        ' Invoice lines are written only in manual mode. In non-manual mode this copy carries no
        ' invoice results, because they were removed on load.
        If chkManual.Checked Then
            Dim objInvoiceNoRelation As DataRelation
            Dim objSiteRelation As DataRelation
            Dim objItemDateRelation As DataRelation
            Dim objFeeRelation As DataRelation
            Dim objInvoiceItemMasterAssoc As DataRelation
            Dim objInvoiceNo As HeroClass.PaymentDataSet.InvoiceNo
            Dim objInvoiceItem As HeroClass.PaymentDataSet.InvoiceItem
            Dim objItemFee As HeroClass.PaymentDataSet.ItemFee
            Dim objSiteNo As HeroClass.PaymentDataSet.SiteNo
            Dim intRow As Integer
            Dim blnFound As Boolean

            ' Relation positions for invoice results: 0 for the invoice number, 1 for the site, 2
            ' for the item date and 3 for the fee.
            objInvoiceNoRelation = objNewDataSet.InvoiceItemResults.ChildRelations(0)
            objSiteRelation = objNewDataSet.InvoiceItemResults.ChildRelations(1)
            objItemDateRelation = objNewDataSet.InvoiceItemResults.ChildRelations(2)
            objFeeRelation = objNewDataSet.InvoiceItemResults.ChildRelations(3)
            objInvoiceItemMasterAssoc = objNewDataSet.InvoiceItemResults.ChildRelations(4)

            ' Each grid row that has an invoice number is matched to an existing result by invoice
            ' number, then item date, then fee code. The chain of Exit For statements leaves
            ' objInvoiceItemResult pointing at the matched row, so the code below updates that
            ' row.
            For intRow = 0 To ctlGrid.RowCount - 1
                If ValidRow(intRow) Then
                    objPayment.OpenAmt -= CDec(ctlGrid(intRow, ColumnIndex.PaidAmt, False))
                    blnDataChanged = True
                    blnFound = False
                    For Each objInvoiceItemResult In objNewDataSet.InvoiceItemResults
                        For Each objInvoiceNo In objInvoiceItemResult.GetChildRows(objInvoiceNoRelation)
                            If objInvoiceNo.SiteInvoiceNo = CStr(ctlGrid(intRow, ColumnIndex.InvoiceNo, False)) Then
                                For Each objInvoiceItem In objInvoiceItemResult.GetChildRows(objItemDateRelation)
                                    If objInvoiceItem.ItemDate = CDate(ctlGrid(intRow, ColumnIndex.ItemDate, False)) Then
                                        For Each objItemFee In objInvoiceItemResult.GetChildRows(objFeeRelation)
                                            ' The flag is set for each fee and the loop exits on
                                            ' the first fee code that matches the grid's fee cell.
                                            blnFound = (objItemFee.Code = CStr(ctlGrid(intRow, ColumnIndex.Fee, False)))
                                            If blnFound Then Exit For
                                        Next
                                    End If
                                    If blnFound Then Exit For
                                Next
                            End If
                            If blnFound Then Exit For
                        Next
                        If blnFound Then Exit For
                    Next
                    If blnFound Then
                        objInvoiceItemResult.Deleted = False
                    Else
                        ' A row with no match gets a new result, along with its invoice number,
                        ' site, item and fee child rows, which are filled in below.
                        objInvoiceItemResult = objNewDataSet.InvoiceItemResults.NewInvoiceItemResult
                        objInvoiceItemResult.SetParentRow(objPayment)
                        objNewDataSet.InvoiceItemResults.AddInvoiceItemResult(objInvoiceItemResult)
                        objInvoiceNo = objNewDataSet.InvoiceNos.NewInvoiceNo
                        objInvoiceNo.SetParentRow(objInvoiceItemResult)
                        objNewDataSet.InvoiceNos.AddInvoiceNo(objInvoiceNo)
                        objSiteNo = objNewDataSet.SiteNos.NewSiteNo
                        objSiteNo.SetParentRow(objInvoiceItemResult)
                        objNewDataSet.SiteNos.AddSiteNo(objSiteNo)
                        objInvoiceItem = objNewDataSet.InvoiceItems.NewInvoiceItem
                        objInvoiceItem.SetParentRow(objInvoiceItemResult)
                        objNewDataSet.InvoiceItems.AddInvoiceItem(objInvoiceItem)
                        objItemFee = objNewDataSet.ItemFees.NewItemFee
                        objItemFee.SetParentRow(objInvoiceItemResult)
                        objNewDataSet.ItemFees.AddItemFee(objItemFee)
                    End If
                    ' Both matched and new results take the payment date, the reference text as
                    ' entered without trimming, and the row's Paid value.
                    objInvoiceItemResult.ResultDate = dtpDate.Value
                    objInvoiceItemResult.PayorNo = txtReference.Text
                    objInvoiceItemResult.PaidAmt = CDec(ctlGrid(intRow, ColumnIndex.PaidAmt, False))
                    For Each objInvoiceNo In objInvoiceItemResult.GetChildRows(objInvoiceNoRelation)
                        objInvoiceNo.SiteInvoiceNo = CStr(ctlGrid(intRow, ColumnIndex.InvoiceNo, False))
                    Next
                    ' Each site row of the result takes the machine's SiteNo as its namespace.
                    For Each objSiteNo In objInvoiceItemResult.GetChildRows(objSiteRelation)
                        Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                            objSiteNo._Namespace = CType(objKey.GetValue("SiteNo"), String)
                        End Using
                    Next
                    For Each objInvoiceItem In objInvoiceItemResult.GetChildRows(objItemDateRelation)
                        objInvoiceItem.ItemDate = CDate(ctlGrid(intRow, ColumnIndex.ItemDate, False))
                    Next
                    For Each objItemFee In objInvoiceItemResult.GetChildRows(objFeeRelation)
                        objItemFee.Code = CStr(ctlGrid(intRow, ColumnIndex.Fee, False))
                    Next
                End If
            Next
        End If

        ' RejectChanges also discards a payment row that was just created, so a blank new form
        ' leaves the copy unchanged.
        If Not blnDataChanged Then objNewDataSet.RejectChanges()

    End Sub

    ''' <summary>
    ''' Builds a key-only dataset: one Payment with one PaymentNo carrying the identifier of the
    ''' last PaymentNos row. It is empty when the form holds no payment. Rereads, fetches and
    ''' refreshes all use it.
    ''' </summary>
    Private ReadOnly Property IDatas_DataSet() As System.Data.DataSet Implements IDatas.DataSet
        Get
            Dim objPaymentsDataSet As HeroClass.PaymentsDataSet
            Dim objPayment As HeroClass.PaymentsDataSet.Payment
            Dim objPaymentNo As HeroClass.PaymentsDataSet.PaymentNo
            Dim objPaymentNo1 As HeroClass.PaymentDataSet.PaymentNo

            objPaymentsDataSet = New HeroClass.PaymentsDataSet
            objPaymentsDataSet.EnforceConstraints = False
            If mobjDataSet.Payments.Count <> 0 Then
                objPayment = objPaymentsDataSet.Payments.NewPayment
                objPaymentsDataSet.Payments.AddPayment(objPayment)
                objPaymentNo = objPaymentsDataSet.PaymentNos.NewPaymentNo
                objPaymentNo.SetParentRow(objPayment)
                objPaymentsDataSet.PaymentNos.AddPaymentNo(objPaymentNo)
                For Each objPaymentNo1 In mobjDataSet.PaymentNos
                    objPaymentNo.Identifier = objPaymentNo1.Identifier
                Next
            End If

            Return objPaymentsDataSet
        End Get
    End Property

    ''' <summary>
    ''' Only notifications of type 0 act, and they refresh the record when IRecord_Compare returns
    ''' False. That comparison also rebuilds mobjLoadDataSet.
    ''' </summary>
    Private Sub INotify_Notify(ByVal intNotifyType As Integer, ByVal objNewDataSet As System.Data.DataSet, ByVal objOldDataSet As System.Data.DataSet) Implements INotify.Notify
        If intNotifyType = 0 Then
            If Not IRecord_Compare() Then IRecord_Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Exposes the current payor or patient selection.
    ''' </summary>
    Private ReadOnly Property IPatient_PatientsDataSet() As HeroClass.PatientsDataSet Implements IPatient.PatientsDataSet
        Get
            Return mobjPatientDataSet
        End Get
    End Property

    ''' <summary>
    ''' mobjLoadDataSet is rebuilt on every call. The result is whatever DataProcess.Compare returns
    ''' for the rebuilt copy.
    ''' </summary>
    Private Function IRecord_Compare() As Boolean Implements IRecord.Compare
        mobjLoadDataSet = CType(mobjDataSet.Copy, HeroClass.PaymentDataSet)
        IData_LoadDataSet(mobjLoadDataSet)

        Return New HeroClass.DataProcess().Compare(mobjLoadDataSet)
    End Function

    ''' <summary>
    ''' Deletes whatever the last IRecord_Compare built.
    ''' </summary>
    Private Function IRecord_Delete() As Boolean Implements IRecord.Delete
        Return DeleteExecute(mobjLoadDataSet, Me)
    End Function

    ''' <summary>
    ''' Gives "Last, F" from the last patient name for a payment that has a number and a patient,
    ''' for example "Last, F" for first name "First". Anything else gives "Payment, New".
    ''' </summary>
    Private Function IRecord_Description() As String Implements IRecord.Description
        Dim objName As HeroClass.PatientsDataSet.Name
        Dim strDescription As String

        If mobjDataSet.PaymentNos.Count <> 0 And Not mobjPatientDataSet Is Nothing Then
            For Each objName In mobjPatientDataSet.Names
                strDescription = objName.LastName & ", " & Mid(objName.FirstName, 1, 1)
            Next
        End If
        If Len(strDescription) = 0 Then strDescription = "Payment, New"
        Return strDescription
    End Function

    ''' <summary>
    ''' objDataRow is read as a report row. Non-empty Override text goes into the key payment's
    ''' ModifyRead and is read with the View operation and the form text. Otherwise the Open
    ''' operation is used. The Override branch reads Payments(0), so the form must hold a saved
    ''' payment.
    ''' </summary>
    Private Function IRecord_FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements IRecord.FetchData
        Dim objPaymentDataSet As HeroClass.PaymentsDataSet

        objPaymentDataSet = CType(Me.IDatas_DataSet, HeroClass.PaymentsDataSet)

        If Len(CType(objDataRow, HeroClass.ReportsDataSet.Report).Override) <> 0 Then
            IRecord_FetchData = New System.Data.DataSet
            objPaymentDataSet.Payments(0).ModifyRead = CType(objDataRow, HeroClass.ReportsDataSet.Report).Override
            IRecord_FetchData = ReadExecute(Not objDataRow Is Nothing, HeroClass.ExecuteIndex.Payment, objPaymentDataSet, HeroClass.ViewIndex.Payment, HeroClass.OperationIndex.View, Text, "")
        Else
            IRecord_FetchData = ReadExecute(Not objDataRow Is Nothing, HeroClass.ExecuteIndex.Payment, objPaymentDataSet, HeroClass.ViewIndex.Payment, HeroClass.OperationIndex.Open, "", "")
        End If
    End Function

    ''' <summary>
    ''' Copying is always allowed.
    ''' </summary>
    Private Function IRecord_OkCopy() As Boolean Implements IRecord.OkCOpy
        Return True
    End Function

    Private Function IRecord_OkDelete() As Boolean Implements IRecord.OkDelete
        Return OkDeleteExecute(mobjDataSet)
    End Function

    ''' <summary>
    ''' Printing runs only for a payment that has been saved. True is returned either way.
    ''' </summary>
    Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements IRecord.Print
        If mobjDataSet.Payments.Count <> 0 Then
            PrintExecute(intPrintType, Name, Me, #12/30/1899#, #12/30/1899#, "", "", Nothing)
        Else
            MsgBox("New record.  Please save it before running a report.", MsgBoxStyle.Exclamation, Me.Text)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Stamps the proxy user, and the domain when one is set, onto the payment in mobjLoadDataSet,
    ''' and then writes it. mobjLoadDataSet must already have been built by IRecord_Compare.
    ''' </summary>
    Private Function IRecord_Save() As Boolean Implements IRecord.Save
        Dim objPayment As HeroClass.PaymentDataSet.Payment
        Dim objUser As HeroClass.PaymentDataSet.User
        Dim objDomain As HeroClass.PaymentDataSet.Domain
        Dim objNewDataSet As System.Data.DataSet

        If mobjLoadDataSet.Payments.Count <> 0 Then
            objPayment = mobjLoadDataSet.Payments(0)
            objUser = mobjLoadDataSet.Users.NewUser
            objUser.SetParentRow(objPayment)
            mobjLoadDataSet.Users.AddUser(objUser)
            objUser.Code = HeroClass.Proxy.User
            objUser.CodeTable = "USER"
            If Len(HeroClass.Proxy.Domain) <> 0 Then
                objDomain = mobjLoadDataSet.Domains.NewDomain
                objDomain.SetParentRow(objPayment)
                mobjLoadDataSet.Domains.AddDomain(objDomain)
                objDomain.Code = HeroClass.Proxy.Domain
                objDomain.CodeTable = "DOMAIN"
            End If
        End If

        objNewDataSet = mobjDataSet
        ' On success the payment is read anew, with the lines and amounts the write applied, and the
        ' form rebuilt from it as when it is reopened. When the write fails, the function falls
        ' through and returns False.
        If WriteExecute(HeroClass.ViewIndex.Payment, mobjLoadDataSet, Me, Nothing, objNewDataSet, mblnOverRide, Nothing, 0, False, 0, Nothing, False) Then
            ' Listeners receive both the newly written dataset and the previous one, which is why
            ' mobjDataSet is replaced only after these calls.
            HeroApplication.Notify(HeroClass.NotifyType.ReportType, objNewDataSet, mobjDataSet)
            HeroApplication.Notify(HeroClass.NotifyType.PrintType, objNewDataSet, mobjDataSet)
            HeroApplication.Notify(HeroClass.NotifyType.RecordType, objNewDataSet, mobjDataSet)
            mobjDataSet = CType(objNewDataSet, HeroClass.PaymentDataSet)
            IData_DataSet = IDatas_DataSet
            Return True
        End If
    End Function

    ''' <summary>
    ''' Keeps the entered values but zeroes the amount and starts from an empty dataset. The next
    ''' IData_LoadDataSet then creates a new payment with a fresh GUID.
    ''' </summary>
    Private Sub IRecord_Copy() Implements IRecord.Copy
        amtPaid.Value = System.Decimal.Zero
        mobjDataSet = New HeroClass.PaymentDataSet
        mobjDataSet.EnforceConstraints = False
        HeroApplication.RefreshTree(Me)
    End Sub

    ''' <summary>
    ''' Rereads the record through its key-only dataset.
    ''' </summary>
    Private Sub IRecord_Refresh() Implements IRecord.Refresh
        RefreshExecute(Me.IDatas_DataSet, Me)
    End Sub

    ''' <summary>
    ''' Redisplays the original copy, then restores mobjDataSet so that later saves and rereads
    ''' still address the same record.
    ''' </summary>
    Private Sub IRecord_Undo() Implements IRecord.Undo
        Dim objTempDataSet As HeroClass.PaymentDataSet

        objTempDataSet = mobjDataSet
        mobjDataSet = mobjOrgDataSet
        DataSet = Nothing
        mobjDataSet = objTempDataSet
        HeroApplication.RefreshTree(Me)
    End Sub
#End Region

    ''' <summary>
    ''' When ClosingForm allows it, passing Nothing takes the payment-key branch of IData_DataSet
    ''' and loads a new, empty payment.
    ''' </summary>
    Private Sub mnuNewPayment_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not HeroApplication.ClosingForm(Me) Then
            IData_Clear()
            IData_DataSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The finder gets the current patient selection. After OK, ClosingForm can veto replacing the
    ''' record. DoEvents runs pending window messages before the wait cursor goes up and the chosen
    ''' payment loads.
    ''' </summary>
    Private Sub mnuOpenPayment_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objFindPayment As FindPayment

        objFindPayment = New FindPayment
        CType(objFindPayment, IData).DataSet = mobjPatientDataSet
        If objFindPayment.ShowDialog() = Windows.Forms.DialogResult.OK Then
            System.Windows.Forms.Application.DoEvents()
            If Not HeroApplication.ClosingForm(Me) Then
                System.Windows.Forms.Application.DoEvents()
                HeroApplication.WaitCursor(True)
                IData_Clear()
                IData_DataSet = CType(objFindPayment, IData).DataSet
                HeroApplication.WaitCursor(False)
            End If
        End If
        objFindPayment.Dispose()
    End Sub
End Class
