' Shows a patient's history entries in a grid, filtered by entry type and by active state, and
' lets the user open the selected entry or start a new one. Activate fetches the list once through
' the parent form, then the grid is sized from RowCount and filled by ctlGrid_DataLoad. RowCount,
' SelectedHistory and ctlGrid_DataLoad all walk Progresses in the same order with the same Me(row)
' filter, so a grid row number always maps back to the same entry. On each row change a small
' typed data set naming the selected entry is built and handed to ProgressView, and opening an
' entry passes the same kind of data set to a new form. Type filters, the active/all toggle and
' the grid height are saved per user in the registry and restored on Load.
Imports HistoryEntriesDataSet = HeroClass.CdsDataSet
Imports AppointmentEntriesDataSet = HeroClass.AppointmentsDataSet
Imports EncounterEntriesDataSet = HeroClass.EncounterDataSet
Imports RxEntriesDataSet = HeroClass.RxDataSet
Imports RequisitionEntriesDataSet = HeroClass.RequisitionDataSet
Imports LabEntriesDataSet = HeroClass.LabsDataSet
Imports TaskEntriesDataSet = HeroClass.TasksDataSet
Imports ReferralEntriesDataSet = HeroClass.ReferralDataSet
Imports AttachmentEntriesDataSet = HeroClass.AttachmentsDataSet

Public Class Progress
  Implements HeroClass._Interface.IData

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

#Region "Member Variables"

  ''' <summary>
  ''' The fetched history list. Nothing means no list is loaded; Activate, RowCount, SelectedHistory
  ''' and the IData.DataSet setter all test for it.
  ''' </summary>
  Private mobjDataSet As HeroClass.CdsDataSet
  ''' <summary>
  ''' True when inactive entries are listed as well as active ones. It is always the same as
  ''' btnAllItem.Pushed and the opposite of btnActiveItem.Pushed.
  ''' </summary>
  Private mblnAllItem As Boolean
  ''' <summary>
  ''' Appended to Name to form the grid's registry key string, so changing this number makes the
  ''' grid look under a different key.
  ''' </summary>
  Private Const GridVersion As Integer = 1000

  ''' <summary>
  ''' Values match the button positions in tlbMain, so Separator0 has to stay to hold the
  ''' separator's index.
  ''' </summary>
  Private Enum ToolBarIndex As Integer
    NewSource
    OpenSource
    Separator0
    ActiveItem
    AllItem
  End Enum

  ''' <summary>
  ''' Values are grid column positions and must follow the order in which ctlGrid_BuildLayout adds
  ''' the columns.
  ''' </summary>
  Private Enum ColumnIndex As Integer
    ProgressDate
    Type
    Role
    EditDate
    EditTime
    User
    Domain
  End Enum

#End Region

#Region "Public Procedures"

  ''' <summary>
  ''' Fetches the list only when none is loaded, so calling it again does nothing until Clear or the
  ''' IData.DataSet setter drops the list. The default operation shows the wait cursor; the refetch
  ''' from the IData.DataSet setter passes 20 and does not.
  ''' </summary>
  Public Sub Activate(Optional ByVal intOperation As Integer = 19)
    If mobjDataSet Is Nothing Then
      If intOperation = 19 Then HeroApplication.WaitCursor(True)
      ' ParentForm must implement IRecord, or CType throws InvalidCastException. The result is
      ' cast to the history data set type that the rest of this control reads.
      mobjDataSet = _
        CType(CType(ParentForm, HeroClass._Interface.IRecord). _
          FetchData(Nothing, FormPatientIndex.ProgressView, intOperation, #1/1/1900#, #1/1/1900#, ""), HeroClass.CdsDataSet)
      If intOperation = 19 Then HeroApplication.WaitCursor(False)
      ' Sizes the grid to the filtered count, which makes the grid raise DataLoad to fill the
      ' rows.
      ctlGrid.LoadData(RowCount)
    End If
  End Sub

#End Region

#Region "Private Properties"

  ''' <summary>
  ''' Builds a new, detached data set of the selected entry's own type: one blank parent row and one
  ''' child "No" row whose Identifier is the entry's ProgressNo. It returns Nothing when no row is
  ''' selected or the type matches no case. A new data set is built on every read.
  ''' </summary>
  Private ReadOnly Property DataSet() As System.Data.DataSet
    Get
      Dim objProgress As HistoryEntriesDataSet.Progress = SelectedHistory
      If Not objProgress Is Nothing Then
        With objProgress
          Select Case .Type
            Case HeroApplication.Types.Appointment
              Dim dsAppointment As AppointmentEntriesDataSet = _
                New AppointmentEntriesDataSet
              ' Constraint checking is off, so the mostly blank rows can be added without the data
              ' set checking its constraints.
              dsAppointment.EnforceConstraints = False
              Dim drAppointment As AppointmentEntriesDataSet.Appointment = _
                dsAppointment.Appointments.NewAppointment
              dsAppointment.Appointments.AddAppointment(drAppointment)
              Dim drAppointmentNo As AppointmentEntriesDataSet.AppointmentNo = _
                dsAppointment.AppointmentNos.NewAppointmentNo
              ' The child is linked to its parent before it is added, so it joins the table
              ' already related to that parent row.
              drAppointmentNo.SetParentRow(drAppointment)
              dsAppointment.AppointmentNos.AddAppointmentNo(drAppointmentNo)
              ' Only the identifier is filled in. The receiving form is handed nothing else about
              ' the entry.
              drAppointmentNo.Identifier = .ProgressNo
              Return dsAppointment

            Case HeroApplication.Types.Encounter
              Dim dsEncounter As EncounterEntriesDataSet = _
                New EncounterEntriesDataSet
              dsEncounter.EnforceConstraints = False
              Dim drEncounter As EncounterEntriesDataSet.Encounter = _
                dsEncounter.Encounters.NewEncounter
              dsEncounter.Encounters.AddEncounter(drEncounter)
              Dim drEncounterNo As EncounterEntriesDataSet.EncounterNo = _
                dsEncounter.EncounterNos.NewEncounterNo
              drEncounterNo.SetParentRow(drEncounter)
              dsEncounter.EncounterNos.AddEncounterNo(drEncounterNo)
              drEncounterNo.Identifier = .ProgressNo
              Return dsEncounter

            Case HeroApplication.Types.Rx
              Dim dsRx As RxEntriesDataSet = New RxEntriesDataSet
              dsRx.EnforceConstraints = False
              Dim drRx As RxEntriesDataSet.Rx = _
                dsRx.Rxs.NewRx
              dsRx.Rxs.AddRx(drRx)
              Dim drRxNo As RxEntriesDataSet.RxNo = _
                dsRx.RxNos.NewRxNo
              drRxNo.SetParentRow(drRx)
              dsRx.RxNos.AddRxNo(drRxNo)
              drRxNo.Identifier = .ProgressNo
              Return dsRx

            Case HeroApplication.Types.Requisition
              Dim dsRequisition As RequisitionEntriesDataSet = _
                New RequisitionEntriesDataSet
              dsRequisition.EnforceConstraints = False
              Dim drRequisition As RequisitionEntriesDataSet.Requisition = _
                dsRequisition.Requisitions.NewRequisition
              dsRequisition.Requisitions.AddRequisition(drRequisition)
              Dim drRequisitionNo As RequisitionEntriesDataSet.RequisitionNo = _
                dsRequisition.RequisitionNos.NewRequisitionNo
              drRequisitionNo.SetParentRow(drRequisition)
              dsRequisition.RequisitionNos.AddRequisitionNo(drRequisitionNo)
              drRequisitionNo.Identifier = .ProgressNo
              Return dsRequisition

            Case HeroApplication.Types.Lab
              Dim dsLab As LabEntriesDataSet = New LabEntriesDataSet
              dsLab.EnforceConstraints = False
              Dim drLab As LabEntriesDataSet.Lab = _
                dsLab.Labs.NewLab
              dsLab.Labs.AddLab(drLab)
              Dim drLabNo As LabEntriesDataSet.LabNo = _
                dsLab.LabNos.NewLabNo
              drLabNo.SetParentRow(drLab)
              dsLab.LabNos.AddLabNo(drLabNo)
              drLabNo.Identifier = .ProgressNo
              Return dsLab

            Case HeroApplication.Types.Task
              Dim dsTask As TaskEntriesDataSet = New TaskEntriesDataSet
              dsTask.EnforceConstraints = False
              Dim drTask As TaskEntriesDataSet.Task = _
                dsTask.Tasks.NewTask
              dsTask.Tasks.AddTask(drTask)
              Dim drTaskNo As TaskEntriesDataSet.TaskNo = _
                dsTask.TaskNos.NewTaskNo
              drTaskNo.SetParentRow(drTask)
              dsTask.TaskNos.AddTaskNo(drTaskNo)
              drTaskNo.Identifier = .ProgressNo
              Return dsTask

            Case HeroApplication.Types.Referral
              Dim dsReferral As ReferralEntriesDataSet = _
                New ReferralEntriesDataSet
              dsReferral.EnforceConstraints = False
              Dim drReferral As ReferralEntriesDataSet.Referral = _
                dsReferral.Referrals.NewReferral
              dsReferral.Referrals.AddReferral(drReferral)
              Dim drReferralNo As ReferralEntriesDataSet.ReferralNo = _
                dsReferral.ReferralNos.NewReferralNo
              drReferralNo.SetParentRow(drReferral)
              dsReferral.ReferralNos.AddReferralNo(drReferralNo)
              drReferralNo.Identifier = .ProgressNo
              Return dsReferral

            Case HeroApplication.Types.Attachment
              Dim dsAttachment As AttachmentEntriesDataSet = _
                New AttachmentEntriesDataSet
              dsAttachment.EnforceConstraints = False
              Dim drAttachment As AttachmentEntriesDataSet.Attachment = _
                dsAttachment.Attachments.NewAttachment
              dsAttachment.Attachments.AddAttachment(drAttachment)
              Dim drAttachmentNo As AttachmentEntriesDataSet.AttachmentNo = _
                dsAttachment.AttachmentNos.NewAttachmentNo
              drAttachmentNo.SetParentRow(drAttachment)
              dsAttachment.AttachmentNos.AddAttachmentNo(drAttachmentNo)
              drAttachmentNo.Identifier = .ProgressNo
              Return dsAttachment
          End Select
        End With
      End If
    End Get
  End Property

  ''' <summary>
  ''' Default property, so Me(row) means DisplayRow(row). A row shows when its type's check box is
  ''' ticked and it is either active or the all-items mode is on. Passing False for
  ''' blnDisplayAllItem ignores the all-items mode, which leaves only the active test.
  ''' </summary>
  Default Friend ReadOnly Property DisplayRow(objDataRow As System.Data.DataRow, Optional ByVal blnDisplayAllItem As Boolean = True) As Boolean
    Get
      ' Stays False for a type not listed below, so such rows are never shown.
      Dim blnDisplayType As Boolean
      Dim objProgress As HistoryEntriesDataSet.Progress = _
          CType(objDataRow, HistoryEntriesDataSet.Progress)
      Select Case objProgress.Type
        Case HeroApplication.Types.Appointment
          blnDisplayType = chkAppointment.Checked

        Case HeroApplication.Types.Encounter
          blnDisplayType = chkEncounter.Checked

        Case HeroApplication.Types.Rx
          blnDisplayType = chkRx.Checked

        Case HeroApplication.Types.Requisition
          blnDisplayType = chkRequisition.Checked

        Case HeroApplication.Types.Lab
          blnDisplayType = chkLab.Checked

        Case HeroApplication.Types.Task
          blnDisplayType = chkTask.Checked

        Case HeroApplication.Types.Referral
          blnDisplayType = chkReferral.Checked

        Case HeroApplication.Types.Attachment
          blnDisplayType = chkAttachment.Checked

      End Select
      ' Example: all-items mode on, an inactive appointment, Appointment ticked. Me(row) gives
      ' True And (True OrElse False) = True, so the row is listed. Me(row, False) gives True And
      ' (False OrElse False) = False, which ctlGrid_DataLoad uses to colour the row as inactive.
      Return blnDisplayType And _
        ((mblnAllItem And blnDisplayAllItem) OrElse objProgress.Active)
    End Get
  End Property

  ''' <summary>
  ''' Returns the parent form's patients data set only when it has at least one patient row;
  ''' otherwise the getter ends without a value and returns Nothing.
  ''' </summary>
  Private ReadOnly Property PatientsDataSet() As System.Data.DataSet
    Get
      Dim dsPatients As HeroClass.PatientsDataSet
      dsPatients = CType(CType(ParentForm, HeroClass._Interface.IDatas).DataSet, HeroClass.PatientsDataSet)
      ' A nonzero Integer count converts to True here.
      If dsPatients.Patients.Count Then Return dsPatients
    End Get
  End Property

  ''' <summary>
  ''' Finds the entry behind the current grid row by counting only the rows that pass Me(row), in
  ''' the same order that ctlGrid_DataLoad used to fill the grid. It returns Nothing when no list is
  ''' loaded or the grid row is past the filtered count.
  ''' </summary>
  Private ReadOnly Property SelectedHistory() As HistoryEntriesDataSet.Progress
    Get
      Dim intIndex As Integer
      If Not mobjDataSet Is Nothing Then
        If ctlGrid.Row < RowCount Then
          For Each objProgress As HistoryEntriesDataSet.Progress In mobjDataSet.Progresses
            If Me(objProgress) Then
              ' intIndex advances only on shown rows. For example, grid row 1 with the second
              ' entry filtered out returns the third entry.
              If intIndex = ctlGrid.Row Then
                Return objProgress
              Else
                intIndex += 1
              End If
            End If
          Next
        End If
      End If
    End Get
  End Property

  ''' <summary>
  ''' CreateSubKey opens the key or creates it, scoped by user and by this control's Name. Each read
  ''' returns a new key object, so every caller wraps it in Using to close it.
  ''' </summary>
  Private ReadOnly Property RegistryKey() As Microsoft.Win32.RegistryKey
    Get
      Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\FormLayout\" & _
        HeroClass.Proxy.User & _
        "\" & Name)
    End Get
  End Property

  ''' <summary>
  ''' Counts the rows that pass Me(row). While no list is loaded it is 0.
  ''' </summary>
  Private ReadOnly Property RowCount() As Integer
    Get
      Dim objProgress As HistoryEntriesDataSet.Progress
      If Not mobjDataSet Is Nothing Then
        For Each objProgress In mobjDataSet.Progresses
          ' Me(objProgress) calls DisplayRow with all-items mode allowed.
          If Me(objProgress) Then RowCount += 1
        Next
      End If
    End Get
  End Property

#End Region

#Region "Private Procedures"

  ''' <summary>
  ''' The two filter buttons act as a pair of opposites. Either click saves the active-only state
  ''' and then drops and refetches the list through the IData.DataSet setter.
  ''' </summary>
  Private Sub tlbMain_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
    Select Case tlbMain.Buttons.IndexOf(e.Button)
      Case ToolBarIndex.OpenSource
        mnuOpenSource_Click(Me, Nothing)
      Case ToolBarIndex.ActiveItem
        ' Keeps the pair exclusive, so mblnAllItem matches the button that is now pushed.
        btnAllItem.Pushed = Not btnActiveItem.Pushed
        mblnAllItem = btnAllItem.Pushed
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
          objKey.SetValue("ActiveItem", btnActiveItem.Pushed)
        End Using
        ' Assigning any value discards the loaded list and calls Activate(20). If no list is
        ' loaded, this does nothing.
        CType(Me, HeroClass._Interface.IData).DataSet = Nothing
      Case ToolBarIndex.AllItem
        btnActiveItem.Pushed = Not btnAllItem.Pushed
        mblnAllItem = btnAllItem.Pushed
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
          objKey.SetValue("ActiveItem", btnActiveItem.Pushed)
        End Using
        CType(Me, HeroClass._Interface.IData).DataSet = Nothing
    End Select
  End Sub

  ''' <summary>
  ''' Builds the context menu and the New and Open drop-down menus, then restores the saved layout
  ''' and filters before AdjustDisplay sets the all-items mode.
  ''' </summary>
  Private Sub PatientLab_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim mnuMenuItem As MenuItem
    ' Hidden items with the same handlers and shortcuts go in first; the loop below hides every
    ' item added up to that point.
    ContextMenu = New ContextMenu
    ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuNewAppointment_Click, Shortcut.CtrlA))
    ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuNewEncounter_Click, Shortcut.CtrlE))
    ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuNewRx_Click, Shortcut.CtrlR))
    ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuNewRequisition_Click, Shortcut.CtrlQ))
    ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuNewTask_Click, Shortcut.CtrlK))
    ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuNewReferral_Click, Shortcut.CtrlF))
    ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuNewAttachment_Click, Shortcut.CtrlH))
    ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuOpenSource_Click, Shortcut.CtrlO))
    For Each mnuMenuItem In ContextMenu.MenuItems
      mnuMenuItem.Visible = False
    Next

    ' Each visible item goes into the context menu, and a CloneMenu copy goes into the drop-down,
    ' so each menu holds its own item object.
    btnNew.DropDownMenu = New ContextMenu
    mnuMenuItem = New MenuItem("Appointment", AddressOf mnuNewAppointment_Click, Shortcut.CtrlA)
    ContextMenu.MenuItems.Add(mnuMenuItem)
    btnNew.DropDownMenu.MenuItems.Add(mnuMenuItem.CloneMenu())
    mnuMenuItem = New MenuItem("-")
    ContextMenu.MenuItems.Add(mnuMenuItem)
    btnNew.DropDownMenu.MenuItems.Add(mnuMenuItem.CloneMenu())
    mnuMenuItem = New MenuItem("Encounter", AddressOf mnuNewEncounter_Click, Shortcut.CtrlE)
    ' CloneMenu copies the Enabled state as well, so the drop-down copy is disabled wherever the
    ' context-menu item is.
    mnuMenuItem.Enabled = HeroApplication.IsCms
    ContextMenu.MenuItems.Add(mnuMenuItem)
    btnNew.DropDownMenu.MenuItems.Add(mnuMenuItem.CloneMenu())
    mnuMenuItem = New MenuItem("-")
    ContextMenu.MenuItems.Add(mnuMenuItem)
    btnNew.DropDownMenu.MenuItems.Add(mnuMenuItem.CloneMenu())
    mnuMenuItem = New MenuItem("Rx", AddressOf mnuNewRx_Click, Shortcut.CtrlR)
    mnuMenuItem.Enabled = HeroApplication.IsCms
    ContextMenu.MenuItems.Add(mnuMenuItem)
    btnNew.DropDownMenu.MenuItems.Add(mnuMenuItem.CloneMenu())
    mnuMenuItem = New MenuItem("-")
    ContextMenu.MenuItems.Add(mnuMenuItem)
    mnuMenuItem = New MenuItem("Requisition", AddressOf mnuNewRequisition_Click, Shortcut.CtrlQ)
    mnuMenuItem.Enabled = HeroApplication.IsCms
    ContextMenu.MenuItems.Add(mnuMenuItem)
    btnNew.DropDownMenu.MenuItems.Add(mnuMenuItem.CloneMenu())
    mnuMenuItem = New MenuItem("-")
    ContextMenu.MenuItems.Add(mnuMenuItem)
    btnNew.DropDownMenu.MenuItems.Add(mnuMenuItem.CloneMenu())
    mnuMenuItem = New MenuItem("Task", AddressOf mnuNewTask_Click, Shortcut.CtrlK)
    mnuMenuItem.Enabled = HeroApplication.IsCms
    ContextMenu.MenuItems.Add(mnuMenuItem)
    btnNew.DropDownMenu.MenuItems.Add(mnuMenuItem.CloneMenu())
    mnuMenuItem = New MenuItem("Referral", AddressOf mnuNewReferral_Click, Shortcut.CtrlF)
    mnuMenuItem.Enabled = HeroApplication.IsCms
    ContextMenu.MenuItems.Add(mnuMenuItem)
    btnNew.DropDownMenu.MenuItems.Add(mnuMenuItem.CloneMenu())
    mnuMenuItem = New MenuItem("-")
    ContextMenu.MenuItems.Add(mnuMenuItem)
    btnNew.DropDownMenu.MenuItems.Add(mnuMenuItem.CloneMenu())
    mnuMenuItem = New MenuItem("Attachment", AddressOf mnuNewAttachment_Click, Shortcut.CtrlH)
    mnuMenuItem.Enabled = HeroApplication.IsCms
    ContextMenu.MenuItems.Add(mnuMenuItem)
    btnNew.DropDownMenu.MenuItems.Add(mnuMenuItem.CloneMenu())

    btnOpen.DropDownMenu = New ContextMenu
    mnuMenuItem = New MenuItem("Source", AddressOf mnuOpenSource_Click, Shortcut.CtrlO)
    ContextMenu.MenuItems.Add(mnuMenuItem)
    btnOpen.DropDownMenu.MenuItems.Add(mnuMenuItem.CloneMenu())

    ' The grid height is restored only when a value was saved by splHorizontal_SplitterMoved.
    Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
      If Not objKey.GetValue("GridHeight") Is Nothing Then
        ctlGrid.Height = CInt(objKey.GetValue("GridHeight"))
      End If
    End Using
    ' SetValue stores these Booleans as the strings "True" or "False", which CBool reads back. A
    ' missing value leaves the designer's setting in place.
    Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
      If Not objKey.GetValue("ActiveItem") Is Nothing Then
        btnActiveItem.Pushed = CBool(objKey.GetValue("ActiveItem"))
      End If
      If Not objKey.GetValue("Appointment") Is Nothing Then
        chkAppointment.Checked = CBool(objKey.GetValue("Appointment"))
      End If
      If Not objKey.GetValue("Encounter") Is Nothing Then
        chkEncounter.Checked = CBool(objKey.GetValue("Encounter"))
      End If
      If Not objKey.GetValue("Rx") Is Nothing Then
        chkRx.Checked = CBool(objKey.GetValue("Rx"))
      End If
      If Not objKey.GetValue("Requisition") Is Nothing Then
        chkRequisition.Checked = CBool(objKey.GetValue("Requisition"))
      End If
      If Not objKey.GetValue("Lab") Is Nothing Then
        chkLab.Checked = CBool(objKey.GetValue("Lab"))
      End If
      If Not objKey.GetValue("Task") Is Nothing Then
        chkTask.Checked = CBool(objKey.GetValue("Task"))
      End If
      If Not objKey.GetValue("Referral") Is Nothing Then
        chkReferral.Checked = CBool(objKey.GetValue("Referral"))
      End If
      If Not objKey.GetValue("Attachment") Is Nothing Then
        chkAttachment.Checked = CBool(objKey.GetValue("Attachment"))
      End If
    End Using
    ' Must run after ActiveItem is restored, because the all-items mode is derived from that
    ' button.
    AdjustDisplay()
  End Sub

#End Region

#Region "Control Procedures"

  ''' <summary>
  ''' Derives the all-items mode from the active-only button and pushes the opposite button to
  ''' match.
  ''' </summary>
  Private Sub AdjustDisplay()
    mblnAllItem = Not btnActiveItem.Pushed
    btnAllItem.Pushed = mblnAllItem
  End Sub

  ''' <summary>
  ''' Saves the box state and rebuilds the grid with the new filtered count. With no list loaded
  ''' the grid stays empty.
  ''' </summary>
  Private Sub chkAppointment_Click(sender As Object, e As System.EventArgs) Handles chkAppointment.Click
    Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
      objKey.SetValue("Appointment", chkAppointment.Checked)
    End Using
    ctlGrid.LoadData(RowCount)
  End Sub

  ''' <summary>
  ''' Same pattern as chkAppointment_Click: save the box state under its type name, then resize the
  ''' grid so DataLoad refills it with the new filter.
  ''' </summary>
  Private Sub chkEncounter_Click(sender As Object, e As System.EventArgs) Handles chkEncounter.Click
    Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
      objKey.SetValue("Encounter", chkEncounter.Checked)
    End Using
    ctlGrid.LoadData(RowCount)
  End Sub

  Private Sub chkRx_Click(sender As Object, e As System.EventArgs) Handles chkRx.Click
    Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
      objKey.SetValue("Rx", chkRx.Checked)
    End Using
    ctlGrid.LoadData(RowCount)
  End Sub

  Private Sub chkRequisition_Click(sender As Object, e As System.EventArgs) Handles chkRequisition.Click
    Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
      objKey.SetValue("Requisition", chkRequisition.Checked)
    End Using
    ctlGrid.LoadData(RowCount)
  End Sub

  Private Sub chkLab_Click(sender As Object, e As System.EventArgs) Handles chkLab.Click
    Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
      objKey.SetValue("Lab", chkLab.Checked)
    End Using
    ctlGrid.LoadData(RowCount)
  End Sub

  Private Sub chkTask_Click(sender As Object, e As System.EventArgs) Handles chkTask.Click
    Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
      objKey.SetValue("Task", chkTask.Checked)
    End Using
    ctlGrid.LoadData(RowCount)
  End Sub

  Private Sub chkReferral_Click(sender As Object, e As System.EventArgs) Handles chkReferral.Click
    Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
      objKey.SetValue("Referral", chkReferral.Checked)
    End Using
    ctlGrid.LoadData(RowCount)
  End Sub

  Private Sub chkAttachment_Click(sender As Object, e As System.EventArgs) Handles chkAttachment.Click
    Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
      objKey.SetValue("Attachment", chkAttachment.Checked)
    End Using
    ctlGrid.LoadData(RowCount)
  End Sub

  ''' <summary>
  ''' Saves the grid height that Load restores next time.
  ''' </summary>
  Private Sub splHorizontal_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splHorizontal.SplitterMoved
    Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
      objKey.SetValue("GridHeight", ctlGrid.Height)
    End Using
  End Sub

  ''' <summary>
  ''' Adds the seven columns in ColumnIndex order. The Role slot is shown under the heading
  ''' "Provider".
  ''' </summary>
  Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
    ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Date", Nothing, 0, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Type", Nothing, 65, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Provider", Nothing, 130, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Edit Date", Nothing, 0, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Time, "Edit Time", Nothing, 0, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "User", Nothing, 60, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Domain", Nothing, 60, 0, False, True, False, False, False, Nothing))
  End Sub

  ''' <summary>
  ''' The grid's caption is this control's Name.
  ''' </summary>
  Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
    strCaption = Name
  End Sub

  ''' <summary>
  ''' Fills one grid row for each entry that passes Me(row), counting grid rows only for shown
  ''' entries, then reports a change to row 0 so ProgressView gets the first shown entry.
  ''' </summary>
  Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
    Dim intIndex As Integer
    Dim objProgress As HistoryEntriesDataSet.Progress
    ' The child relations are taken by position: 0 gives the role-name rows, 1 the user rows and 2
    ' the domain rows. This depends on the order the data set defines them in.
    Dim drrDate As System.Data.DataRelation = mobjDataSet.Progresses.ChildRelations(0)
    Dim drrEdit As System.Data.DataRelation = mobjDataSet.Progresses.ChildRelations(1)
    Dim drrDomain As System.Data.DataRelation = mobjDataSet.Progresses.ChildRelations(2)
    Dim drRoleName As HistoryEntriesDataSet.ProgressRoleName
    Dim drUser As HistoryEntriesDataSet.ProgressUser
    Dim drDomain As HistoryEntriesDataSet.ProgressDomain
    Dim strTag As String
    Dim strType As String
    For Each objProgress In mobjDataSet.Progresses
      If Me(objProgress) Then
        ' Me(objProgress, False) is True only for active shown rows, so the tag picks the active
        ' or inactive colour.
        strTag = CStr(IIf(Me(objProgress, False), "PROGRESS-ACT", "PROGRESS-INACT"))
        ctlGrid.Color("Internal$" & strTag, HeroApplication.Color(strTag))

        ctlGrid(intIndex, ColumnIndex.ProgressDate) = objProgress.ProgressDate
        Select Case objProgress.Type
          Case HeroApplication.Types.Appointment
            strType = "Appointment"
          Case HeroApplication.Types.Encounter
            strType = "Encounter"
          Case HeroApplication.Types.Rx
            strType = "Rx"
          Case HeroApplication.Types.Requisition
            strType = "Requisition"
          Case HeroApplication.Types.Lab
            strType = "Lab"
          Case HeroApplication.Types.Task
            strType = "Task"
          Case HeroApplication.Types.Referral
            strType = "Referral"
          Case HeroApplication.Types.Attachment
            strType = "Attachment"
        End Select
        ctlGrid(intIndex, ColumnIndex.Type) = strType
        ' If an entry has several child rows, the last one written wins. With none, the cell is
        ' left unset.
        For Each drRoleName In objProgress.GetChildRows(drrDate)
          ctlGrid(intIndex, ColumnIndex.Role) = drRoleName.LastName & ", " & drRoleName.FirstName
        Next
        ctlGrid(intIndex, ColumnIndex.EditDate) = objProgress.EditDate
        ' The same EditDate value goes into both columns; the Date and Time column types decide
        ' which part each one shows.
        ctlGrid(intIndex, ColumnIndex.EditTime) = objProgress.EditDate
        For Each drUser In objProgress.GetChildRows(drrEdit)
          ctlGrid(intIndex, ColumnIndex.User) = drUser.Code
        Next
        For Each drDomain In objProgress.GetChildRows(drrDomain)
          ctlGrid(intIndex, ColumnIndex.Domain) = drDomain.Code
        Next
        ctlGrid.RePaintRow(intIndex)
        intIndex += 1
      End If
    Next
    ' Called directly with row 0; the handler ignores the row number and reads ctlGrid.Row through
    ' DataSet.
    ctlGrid_RowChange(0)
  End Sub

  Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
    mnuOpenSource_Click(Me, Nothing)
  End Sub

  ''' <summary>
  ''' For example, a Name of "Progress" gives "Progress1000".
  ''' </summary>
  Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
    strRegistryKey = Name & GridVersion
  End Sub

  ''' <summary>
  ''' A grid reload request drops and refetches the list through the IData.DataSet setter.
  ''' </summary>
  Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
    CType(Me, HeroClass._Interface.IData).DataSet = Nothing
  End Sub

  ''' <summary>
  ''' Passes ProgressView the data set for the current row, or Nothing when no entry is selected,
  ''' which SelectedHistory decides.
  ''' </summary>
  Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange
    CType(ProgressView, HeroClass._Interface.IData).DataSet = DataSet
  End Sub

#End Region

#Region "IData Implementations"

  ''' <summary>
  ''' The getter always returns Nothing. The setter ignores Value: any assignment while a list is
  ''' loaded discards it and fetches it again without the wait cursor.
  ''' </summary>
  Private Property myDataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
    Get
    End Get
    Set(ByVal Value As System.Data.DataSet)
      If Not mobjDataSet Is Nothing Then
        mobjDataSet = Nothing
        Activate(20)
      End If
    End Set
  End Property

  ''' <summary>
  ''' Drops the list, empties ProgressView and the grid. A later Activate fetches the list again.
  ''' </summary>
  Private Sub myClear() Implements HeroClass._Interface.IData.Clear
    mobjDataSet = Nothing
    CType(ProgressView, HeroClass._Interface.IData).DataSet = Nothing
    ctlGrid.LoadData(0)
  End Sub

  Private Sub myLoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
  End Sub

#End Region

#Region "Context Menu Procedures"

  ''' <summary>
  ''' Each New handler loads an empty entry form, then gives it the patients data set, which is
  ''' Nothing when the parent form has no patient rows.
  ''' </summary>
  Private Sub mnuNewAppointment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim frmEvent As Appointment = New Appointment
    HeroApplication.LoadForm(frmEvent, Nothing)
    CType(frmEvent, HeroClass._Interface.IData).DataSet = PatientsDataSet
  End Sub

  Private Sub mnuNewEncounter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim frmEvent As Encounter = New Encounter
    HeroApplication.LoadForm(frmEvent, Nothing)
    CType(frmEvent, HeroClass._Interface.IData).DataSet = PatientsDataSet
  End Sub

  Private Sub mnuNewRx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim frmEvent As Rx = New Rx
    HeroApplication.LoadForm(frmEvent, Nothing)
    CType(frmEvent, HeroClass._Interface.IData).DataSet = PatientsDataSet
  End Sub

  Private Sub mnuNewRequisition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim frmEvent As Requisition = New Requisition
    HeroApplication.LoadForm(frmEvent, Nothing)
    CType(frmEvent, HeroClass._Interface.IData).DataSet = PatientsDataSet
  End Sub

  Private Sub mnuNewTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim frmEvent As Task = New Task
    HeroApplication.LoadForm(frmEvent, Nothing)
    CType(frmEvent, HeroClass._Interface.IData).DataSet = PatientsDataSet
  End Sub

  Private Sub mnuNewReferral_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim frmEvent As Referral = New Referral
    HeroApplication.LoadForm(frmEvent, Nothing)
    CType(frmEvent, HeroClass._Interface.IData).DataSet = PatientsDataSet
  End Sub

  Private Sub mnuNewAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim frmEvent As Attachment = New Attachment
    HeroApplication.LoadForm(frmEvent, Nothing)
    CType(frmEvent, HeroClass._Interface.IData).DataSet = PatientsDataSet
  End Sub

  ''' <summary>
  ''' Builds the selected entry's data set and opens a form of the matching type with it. When
  ''' DataSet returns Nothing, because no row is selected or the type is unknown, a message is shown
  ''' instead.
  ''' </summary>
  Private Sub mnuOpenSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim dsEntry As System.Data.DataSet = DataSet
    If Not dsEntry Is Nothing Then
      ' SelectedHistory is read again here. It resolves to the same entry as the DataSet call
      ' above because the grid row has not changed in between.
      With SelectedHistory
        Select Case .Type
          Case HeroApplication.Types.Appointment
            HeroApplication.LoadForm(New Appointment, dsEntry)
          Case HeroApplication.Types.Encounter
            HeroApplication.LoadForm(New Encounter, dsEntry)
          Case HeroApplication.Types.Rx
            HeroApplication.LoadForm(New Rx, dsEntry)
          Case HeroApplication.Types.Requisition
            HeroApplication.LoadForm(New Requisition, dsEntry)
          Case HeroApplication.Types.Task
            HeroApplication.LoadForm(New Task, dsEntry)
          Case HeroApplication.Types.Referral
            HeroApplication.LoadForm(New Referral, dsEntry)
          Case HeroApplication.Types.Attachment
            HeroApplication.LoadForm(New Attachment, dsEntry)
        End Select
      End With
    Else
      MsgBox("No items exist to open.", MsgBoxStyle.Exclamation, Name)
    End If
  End Sub

#End Region

End Class
