' Handles the events and display plumbing of a patient demographic user control: values are pushed
' into controls through write-only setters and Display methods that read a CdsDataSet, phone rows
' are validated and expanded on demand, and toolbar, menu and double-click actions are routed to
' shared handlers. The load handler builds the context menu and the New drop-down, so their
' shortcuts exist only after Load has run. Several members reach the parent form, through IData,
' IDatas, its Text or its Name, so the control must be hosted on a form that supplies these.
' Option Strict Off lets integer lengths and counts serve directly as If conditions.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32

Partial Public Class PatientDemographic
    Inherits System.Windows.Forms.UserControl
    Implements HeroClass._Interface.IData
    Implements HeroClass._Interface.IDefault
#Region " Windows Form Designer generated code "

#End Region
#Region " Interface IDefault "
#End Region
#Region " Interface IData "

    ''' <summary>
    ''' Holds no field of its own; the pushed state of the toolbar button is the stored value, so
    ''' reading and writing it always agree with what the user sees.
    ''' </summary>
    Public Property ReReplicate() As Boolean
        Get
            ReReplicate = btnReReplicate.Pushed
        End Get
        Set(ByVal Value As Boolean)
            btnReReplicate.Pushed = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the same mobjProviderDataSet that cmdPrimary passes to ProviderSub, so callers see
    ''' whatever that dialog left in it.
    ''' </summary>
    Public ReadOnly Property Provider() As HeroClass.ProviderDataSet
        Get
            Provider = mobjProviderDataSet
        End Get
    End Property

#End Region
#Region " Display Data "

    ''' <summary>
    ''' These setters write straight into their controls and have no getter, so any saved value must
    ''' be read back from the controls themselves.
    ''' </summary>
    Public WriteOnly Property HealthNo() As String
        Set(ByVal Value As String)
            txtHealthNo.Text = Value
        End Set
    End Property

    Public WriteOnly Property Version() As String
        Set(ByVal Value As String)
            txtVersion.Text = Value
        End Set
    End Property

    Public WriteOnly Property Sex() As String
        Set(ByVal Value As String)
            cboSex.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning a new date raises ValueChanged when the value changes, which refreshes lblAge
    ''' through dtpBirthDate_ValueChanged.
    ''' </summary>
    Public WriteOnly Property BirthDate() As Date
        Set(ByVal Value As Date)
            dtpBirthDate.Value = Value
        End Set
    End Property

    Public WriteOnly Property ExpiryDate() As Date
        Set(ByVal Value As Date)
            dtpExpiry.Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The last status row with a non-empty code wins; with no rows, or none with a code, the label
    ''' shows "Incomplete". For example, rows ("A","Active"), ("","x"), ("B","") give "B".
    ''' </summary>
    Public Sub DisplayStatus(ByVal objDataSet As HeroClass.CdsDataSet)
        Dim obj As HeroClass.CdsDataSet.PatientStatus
        Dim strValue As String = "Incomplete"

        For Each obj In objDataSet.PatientStatuses
            ' Len returns an integer, and any nonzero length counts as True, so empty codes are
            ' skipped.
            If Len(obj.Code) Then
                strValue = obj.Code
                If Len(obj.Description) Then
                    strValue = strValue & " - " & obj.Description
                End If
            End If
        Next

        lblStatus.Text = strValue
    End Sub

    ''' <summary>
    ''' Each PatientID row whose type code is "ChartNo" overwrites both boxes, so the last match
    ''' wins; with no match the boxes keep their previous text.
    ''' </summary>
    Public Sub DisplayChartNo(ByVal objDataSet As HeroClass.CdsDataSet)
        Dim objPatientId As HeroClass.CdsDataSet.PatientID
        Dim objRelation As DataRelation
        Dim objPatientIdType As HeroClass.CdsDataSet.PatientIDType

        ' Picks the relation by position, so the type lookup depends on the order of relations in
        ' the dataset schema; reordering them would read the wrong child table.
        objRelation = objDataSet.PatientIDs.ChildRelations(1)
        For Each objPatientId In objDataSet.PatientIDs
            For Each objPatientIdType In objPatientId.GetChildRows(objRelation)
                If (objPatientIdType.Code = "ChartNo") Then
                    txtChartNo.Text = objPatientId.Identifier
                    txtSubChartNo.Text = objPatientId.SubIdentifier
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Returns True when no two in-use rows share a phone type. A row is in use only when its
    ''' suffix or extension is nonzero or its memo has non-space text; area and prefix alone do not
    ''' count.
    ''' </summary>
    Public Function PhoneNoCheck() As Boolean
        Dim strType1 As String = ""
        Dim strType2 As String = ""
        Dim strType3 As String = ""
        Dim strType4 As String = ""

        ' Prefixing "0" makes an empty box parse as 0 instead of failing: "" becomes "0" and 0,
        ' "123" becomes "0123" and 123.
        If CInt("0" & txtSuffix1.Text) <> 0 Or CInt("0" & txtExt1.Text) <> 0 Or Len(RTrim(txtMemo1.Text)) <> 0 Then strType1 = cboPhone1.Text
        If CInt("0" & txtSuffix2.Text) <> 0 Or CInt("0" & txtExt2.Text) <> 0 Or Len(RTrim(txtMemo2.Text)) <> 0 Then strType2 = cboPhone2.Text
        If CInt("0" & txtSuffix3.Text) <> 0 Or CInt("0" & txtExt3.Text) <> 0 Or Len(RTrim(txtMemo3.Text)) <> 0 Then strType3 = cboPhone3.Text
        If CInt("0" & txtSuffix4.Text) <> 0 Or CInt("0" & txtExt4.Text) <> 0 Or Len(RTrim(txtMemo4.Text)) <> 0 Then strType4 = cboPhone4.Text

        ' The function name acts as a local that starts False. True converts to -1, so -1 And a
        ' nonzero length stays nonzero; once a duplicate is found, Not gives 0 and the later
        ' checks are skipped. Types Home, Work, Home, "" match here on strType1 = strType3.
        If Not PhoneNoCheck And Len(strType1) Then PhoneNoCheck = strType1 = strType2 Or strType1 = strType3 Or strType1 = strType4
        If Not PhoneNoCheck And Len(strType2) Then PhoneNoCheck = strType2 = strType3 Or strType2 = strType4
        If Not PhoneNoCheck And Len(strType3) Then PhoneNoCheck = strType3 = strType4
        ' The message caption comes from the parent form, so the control must be hosted when this
        ' runs.
        If PhoneNoCheck Then
            MsgBox("Please enter non-duplicate phone # types.", MsgBoxStyle.Exclamation, Me.ParentForm.Text)
        End If
        ' Inverted so the result means valid: any duplicate yields False, and no duplicates yields
        ' True.
        PhoneNoCheck = Not PhoneNoCheck 'reverse logic for validation
    End Function

#End Region
#Region " Dialog Process "


    ''' <summary>
    ''' Only the list insert button follows this flag; other toolbar buttons are not touched.
    ''' </summary>
    Public Sub ToolsEnable(ByVal blnEnable As Boolean)
        btnListInsert.Enabled = blnEnable
    End Sub

#End Region
#Region " Form Procedures "

    ''' <summary>
    ''' The cast fails with an InvalidCastException if the parent form does not implement IData.
    ''' </summary>
    Private ReadOnly Property FormData() As HeroClass._Interface.IData
        Get
            FormData = CType(Me.ParentForm, HeroClass._Interface.IData)
        End Get
    End Property

    ''' <summary>
    ''' Assumes the parent form implements IDatas and that its DataSet is a PatientsDataSet; it
    ''' returns Nothing when that set has no PatientIDs rows.
    ''' </summary>
    Private ReadOnly Property PatientsDataSet() As DataSet
        Get
            Dim objDataSet As HeroClass.PatientsDataSet = CType(CType(Me.ParentForm, HeroClass._Interface.IDatas).DataSet, HeroClass.PatientsDataSet)
            ' Without a row count the property is never assigned, so it keeps its default of
            ' Nothing.
            If objDataSet.PatientIDs.Count Then PatientsDataSet = objDataSet
        End Get
    End Property

    ''' <summary>
    ''' True shows phone rows 3 and 4 and the Close button and hides Open, FHN, roster date, email,
    ''' inactive, primary and provider controls; False reverses every one, so exactly one of cmdOpen
    ''' and cmdClose is visible.
    ''' </summary>
    Private Sub PhoneNoVisible(ByVal blnVisible As Boolean)
        cboPhone3.Visible = blnVisible
        txtArea3.Visible = blnVisible
        txtPrefix3.Visible = blnVisible
        txtSuffix3.Visible = blnVisible
        lblExt3.Visible = blnVisible
        txtExt3.Visible = blnVisible
        txtMemo3.Visible = blnVisible
        cboPhone4.Visible = blnVisible
        txtArea4.Visible = blnVisible
        txtPrefix4.Visible = blnVisible
        txtSuffix4.Visible = blnVisible
        lblExt4.Visible = blnVisible
        txtExt4.Visible = blnVisible
        txtMemo4.Visible = blnVisible
        cmdClose.Visible = blnVisible
        cmdOpen.Visible = Not blnVisible
        chkFhn.Visible = Not blnVisible
        dtpRosterDate.Visible = Not blnVisible
        lblEmail.Visible = Not blnVisible
        txtEmail.Visible = Not blnVisible
        chkInactive.Visible = Not blnVisible
        cmdPrimary.Visible = Not blnVisible
        lblProvider.Visible = Not blnVisible
    End Sub

#End Region
#Region " Registry "

    ''' <summary>
    ''' CreateSubKey opens the key for writing and creates it if absent; the path is separated per
    ''' user and per parent form name.
    ''' </summary>
    Private ReadOnly Property RegistryKeyDefault() As RegistryKey
        Get
            RegistryKeyDefault = Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\Default\" & HeroClass.Proxy.User & "\" & Me.ParentForm.Name)
        End Get
    End Property

    Private ReadOnly Property RegistryKeyLocalMachine() As RegistryKey
        Get
            ' OpenSubKey opens read-only and returns Nothing when the key does not exist.
            RegistryKeyLocalMachine = Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

#End Region
#Region " Control Events "

    ''' <summary>
    ''' FHN controls are enabled only when the application reports FHN mode; the menus built here
    ''' must exist before any shortcut or drop-down works.
    ''' </summary>
    Private Sub PatientDemographic_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dtpBirthDate.AllChangeNotify = True
        chkFhn.Enabled = HeroApplication.IsFhn
        dtpRosterDate.Enabled = HeroApplication.IsFhn
        'New patient popup menu
        Me.ContextMenu = New ContextMenu
        ' These eleven untitled items are hidden, one per shortcut; Ctrl+O and F8 get no titled
        ' item below, so they appear only here.
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, New System.EventHandler(AddressOf mnuNewPatient_Click), Shortcut.CtrlN))
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, New System.EventHandler(AddressOf mnuNewAppointment_Click), Shortcut.CtrlA))
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, New System.EventHandler(AddressOf mnuNewBill_Click), Shortcut.CtrlB))
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, New System.EventHandler(AddressOf mnuNewEncounter_Click), Shortcut.CtrlE))
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, New System.EventHandler(AddressOf mnuNewRx_Click), Shortcut.CtrlR))
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, New System.EventHandler(AddressOf mnuNewRequisition_Click), Shortcut.CtrlQ))
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, New System.EventHandler(AddressOf mnuNewTask_Click), Shortcut.CtrlK))
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, New System.EventHandler(AddressOf mnuNewReferral_Click), Shortcut.CtrlF))
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, New System.EventHandler(AddressOf mnuNewAttachment_Click), Shortcut.CtrlH))
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, New System.EventHandler(AddressOf mnuOpenPatient_Click), Shortcut.CtrlO))
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, New System.EventHandler(AddressOf mnuProvider_Click), Shortcut.F8))
        Dim objMenuItem As MenuItem
        For Each objMenuItem In Me.ContextMenu.MenuItems
            objMenuItem.Visible = False
        Next
        'New patient pushbutton
        btnNew.DropDownMenu = New ContextMenu
        ' Each titled item is built once, and the same instance is passed to both the context menu
        ' and the New drop-down.
        objMenuItem = New MenuItem("Patient", New System.EventHandler(AddressOf mnuNewPatient_Click), Shortcut.CtrlN)
        Me.ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("-")
        Me.ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("Appointment", New System.EventHandler(AddressOf mnuNewAppointment_Click), Shortcut.CtrlA)
        Me.ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("Bill", New System.EventHandler(AddressOf mnuNewBill_Click), Shortcut.CtrlB)
        Me.ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("-")
        Me.ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("Encounter", New System.EventHandler(AddressOf mnuNewEncounter_Click), Shortcut.CtrlE)
        ' From Encounter onward each item is enabled only in CMS mode; Patient, Appointment and
        ' Bill stay enabled.
        objMenuItem.Enabled = HeroApplication.IsCms
        Me.ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("-")
        Me.ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("Rx", New System.EventHandler(AddressOf mnuNewRx_Click), Shortcut.CtrlR)
        objMenuItem.Enabled = HeroApplication.IsCms
        Me.ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("-")
        Me.ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("Requisition", New System.EventHandler(AddressOf mnuNewRequisition_Click), Shortcut.CtrlQ)
        objMenuItem.Enabled = HeroApplication.IsCms
        Me.ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("-")
        Me.ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("Task", New System.EventHandler(AddressOf mnuNewTask_Click), Shortcut.CtrlK)
        objMenuItem.Enabled = HeroApplication.IsCms
        Me.ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("Referral", New System.EventHandler(AddressOf mnuNewReferral_Click), Shortcut.CtrlF)
        objMenuItem.Enabled = HeroApplication.IsCms
        Me.ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("-")
        Me.ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("Attachment", New System.EventHandler(AddressOf mnuNewAttachment_Click), Shortcut.CtrlH)
        objMenuItem.Enabled = HeroApplication.IsCms
        Me.ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        ' Each hidden item takes the Enabled state of the titled item with its shortcut, so a
        ' shortcut runs only what the drop-down offers.
        Dim objDropDownItem As MenuItem
        For Each objMenuItem In Me.ContextMenu.MenuItems
            For Each objDropDownItem In btnNew.DropDownMenu.MenuItems
                ' For example, when CMS mode is off the hidden Ctrl+E item takes the disabled
                ' state of Encounter; Ctrl+O and F8 find no titled match and keep their default
                ' state.
                If objDropDownItem.Shortcut = objMenuItem.Shortcut Then objMenuItem.Enabled = objDropDownItem.Enabled
            Next
        Next
        ' Decides whether the birth date picker accepts early dates, taken from the application
        ' setting.
        dtpBirthDate.Date1800 = HeroApplication.IsEarlyDate

    End Sub

    ''' <summary>
    ''' Keeps the notes tab page filling the full width and the height left below its top edge.
    ''' </summary>
    Private Sub PatientDemographic_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        tpeNotes.Width = Me.ClientSize.Width
        tpeNotes.Height = Me.ClientSize.Height - tpeNotes.Top
    End Sub

#End Region

#Region " Form Layout "

    ''' <summary>
    ''' Unlike RegistryKeyDefault, this path uses the control's own Name, not the parent form's, and
    ''' is created if missing.
    ''' </summary>
    Private ReadOnly Property RegistryKey() As RegistryKey
        Get
            RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\FormLayout\" & HeroClass.Proxy.User & "\" & Me.Name)
        End Get
    End Property

#End Region

#Region " Toolbar Event "

    Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
        ' Dispatch is by button position, so inserting or reordering toolbar buttons shifts every
        ' case; positions not listed do nothing here.
        Select Case tlbMain.Buttons.IndexOf(e.Button)
            Case 0 ' new patient
                mnuNewPatient_Click(Me, Nothing)
            Case 1 'open patient
                mnuOpenPatient_Click(Me, Nothing)
            Case 3 ' save
                HeroApplication.Save()
            Case 4 ' save and close
                HeroApplication.SaveAndClose()
            Case 6 'Provider file
                mnuProvider_Click(Me, Nothing)
            Case 9 ' list
                ListInsert()
            Case 11 ' membership
                Membership()
        End Select
    End Sub

#End Region

#Region " Class Data Check "

    Private Sub cbo_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboProvId.Leave, cboProv.Leave
        ' Upper-cases whatever was typed or selected when either provider combo loses focus.
        CType(sender, ComboBox).Text = UCase(CType(sender, ComboBox).Text)
    End Sub

#End Region

#Region " Form Property Event "


    Private Sub chkFhn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFhn.Click
        ' Checking keeps an existing roster date, or uses today when the picker holds
        ' #12/30/1899#; unchecking writes #12/30/1899# back. For example, checking with 12/30/1899
        ' shown sets today's date.
        dtpRosterDate.Value = CDate(IIf(chkFhn.Checked, CDate(IIf(dtpRosterDate.Value <> #12/30/1899#, dtpRosterDate.Value, Today)), #12/30/1899#))
    End Sub

    Private Sub cmdPrimary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrimary.Click
        ' The primary and referring buttons share ProviderSub and differ only in the dataset
        ' passed and the flag.
        ProviderSub(mobjProviderDataSet, False)
    End Sub

    Private Sub cmdRefering_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefering.Click
        ProviderSub(mobjReferingDataSet, True)
    End Sub

#End Region

#Region " Open/Close Button Events "

    Private Sub cmdOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpen.Click
        ' PhoneNoVisible must run before Focus, since a hidden control cannot take focus; the
        ' first newly shown field then gets it.
        grpContact.Height = 114 '83 + 30 + 1
        txtMemo2.Width = 110
        PhoneNoVisible(True)
        txtArea3.Focus()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' Hiding rows 3 and 4 keeps their text, and PhoneNoCheck still counts them while hidden.
        grpContact.Height = 65 '49 + 15 + 1
        txtMemo2.Width = 87
        PhoneNoVisible(False)
        txtMemo2.Focus()
    End Sub

#End Region

#Region " DateTimePicker Custom Format "

    Private Sub dtpBirthDate_ValueChanged() Handles dtpBirthDate.ValueChanged
        ' Recomputes the age label on every change of the birth date, including changes made by
        ' the BirthDate setter.
        lblAge.Text = HeroControl.Report.FormatAge(dtpBirthDate.Value)
    End Sub

#End Region

#Region " DoubleClick Open "

    Private Sub lblRefering_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblRefering.DoubleClick
        ' Double-clicking the referring label opens the provider file, like toolbar button 6.
        mnuProvider_Click(Me, Nothing)
    End Sub

#End Region

#Region " Textbox input validation"

    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArea1.KeyPress, txtPrefix1.KeyPress, txtSuffix1.KeyPress, txtExt1.KeyPress, txtArea2.KeyPress, txtPrefix2.KeyPress, txtSuffix2.KeyPress, txtExt2.KeyPress, txtArea3.KeyPress, txtSuffix3.KeyPress, txtPrefix4.KeyPress, txtPrefix3.KeyPress, txtArea4.KeyPress, txtSuffix4.KeyPress, txtExt3.KeyPress, txtExt4.KeyPress
        ' Not binds to the comparison only, so a key is rejected unless it is backspace or a
        ' digit; for example "a" is not backspace and is outside "0" to "9", so it is discarded.
        e.Handled = Not e.KeyChar = Chr(8) And (e.KeyChar < "0" Or e.KeyChar > "9")
    End Sub

#End Region

#Region " PhoneNo Events "

    Private Sub txtArea1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArea1.TextChanged
        ' Moves to the prefix once the area box is full, for example at a MaxLength of 3. The
        ' Focused check stops text set from code, such as a loaded record, from moving focus.
        If Len(txtArea1.Text) = txtArea1.MaxLength And txtArea1.Focused Then txtPrefix1.Focus()
    End Sub

    Private Sub txtArea2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArea2.TextChanged
        If Len(txtArea2.Text) = txtArea2.MaxLength And txtArea2.Focused Then txtPrefix2.Focus()
    End Sub

    Private Sub txtArea3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArea3.TextChanged
        If Len(txtArea3.Text) = txtArea3.MaxLength And txtArea3.Focused Then txtPrefix3.Focus()
    End Sub

    Private Sub txtArea4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArea4.TextChanged
        If Len(txtArea4.Text) = txtArea4.MaxLength And txtArea4.Focused Then txtPrefix4.Focus()
    End Sub

    Private Sub txtPrefix1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrefix1.TextChanged
        ' Prefix advances to suffix; suffix and extension have no auto-advance.
        If Len(txtPrefix1.Text) = txtPrefix1.MaxLength And txtPrefix1.Focused Then txtSuffix1.Focus()
    End Sub

    Private Sub txtPrefix2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrefix2.TextChanged
        If Len(txtPrefix2.Text) = txtPrefix2.MaxLength And txtPrefix2.Focused Then txtSuffix2.Focus()
    End Sub

    Private Sub txtPrefix3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrefix3.TextChanged
        If Len(txtPrefix3.Text) = txtPrefix3.MaxLength And txtPrefix3.Focused Then txtSuffix3.Focus()
    End Sub

    Private Sub txtPrefix4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrefix4.TextChanged
        If Len(txtPrefix4.Text) = txtPrefix4.MaxLength And txtPrefix4.Focused Then txtSuffix4.Focus()
    End Sub


#End Region

#Region " DoubleClick Open "


    ''' <summary>
    ''' Double-clicking either name box opens a patient, like toolbar button 1.
    ''' </summary>
    Private Sub txt_DoubleClickName(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLastName.DoubleClick, txtFirstName.DoubleClick
        mnuOpenPatient_Click(Me, Nothing)
    End Sub

    Private Sub txt_DoubleClickHealthNo(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHealthNo.DoubleClick
        ' Each double-click handler passes exactly one True flag; only the first phone row's boxes
        ' open by phone number.
        OpenPatientSub(True, False, False)
    End Sub

    Private Sub txt_DoubleClickChartNo(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtChartNo.DoubleClick
        OpenPatientSub(False, True, False)
    End Sub

    Private Sub txt_DoubleClickPhoneNo(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArea1.DoubleClick, txtPrefix1.DoubleClick, txtSuffix1.DoubleClick
        OpenPatientSub(False, False, True)
    End Sub

#End Region

End Class
