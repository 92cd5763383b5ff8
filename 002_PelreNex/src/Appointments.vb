' Implements an MDI child form showing one provider's appointments in a day view and a month view,
' with navigation around a shared date picker. Date changes, tab switches, refresh requests and
' load all start objTimer, and its tick clears the DataSet of both views and re-enables commands,
' so several requests before one tick lead to a single reset. Date and DayView scroll position are
' pushed to every other open form of this type unless the per-user NoSynch registry flag is set.
' Notify filters change notifications through IsCovered, and FetchData builds report request data
' through the shared Datas function.
Imports Microsoft.Win32
Imports System.Data.DataRelation
Imports HeroClass._Interface
Imports HeroControl

''' <summary>
''' Implements INotify so other forms' data changes can trigger a refresh, and IRecord so the
''' application's record commands (print, refresh, undo, fetch) work on this form.
''' </summary>
Public Class Appointments
  Inherits System.Windows.Forms.Form
  Implements HeroClass._Interface.INotify, HeroClass._Interface.IRecord

#Region "Dim"
  ''' <summary>
  ''' Provider whose appointments are shown; Nothing until Load takes the application's provider or
  ''' the FindProvider dialog returns one, and most commands check for Nothing first.
  ''' </summary>
  Private mobjProviderDataSet As HeroClass.ProviderDataSet
  ''' <summary>
  ''' Re-entry guard for scroll syncing: while set, TopRow and AfterScroll on this form do nothing.
  ''' </summary>
  Private mblnOnTopRow As Boolean
  ''' <summary>
  ''' Title built by DisplayProvider; the timer tick writes it back to Text.
  ''' </summary>
  Private mstrCaption As String
#End Region

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

#Region "Enum"
  ''' <summary>
  ''' Values must match the toolbar buttons' positions, because the click handler compares the
  ''' button's index with them; the Separator entries hold the separator buttons' places.
  ''' </summary>
  Private Enum ToolBarIndex
    PriorYear
    PriorMonth
    PriorWeek
    PriorDay
    Separator0
    Today
    Separator1
    NextDay
    NextWeek
    NextMonth
    NextYear
  End Enum
#End Region

#Region "Structures"
#End Region

#Region "Constant"
  ''' <summary>
  ''' Right margin in pixels kept between lblProvider and the form's edge when resizing.
  ''' </summary>
  Private Const InsetLabel As Integer = 6
#End Region

#Region "Object"
#End Region

#Region "Property"
  ''' <summary>
  ''' Builds the request data set for an appointments report: one Appointment row with one SiteNo,
  ''' RoleID and DateRange child. The RoleID takes the Identifier of the last RoleID row reached
  ''' across all provider roles through the roles table's first child relation; with no such rows it
  ''' stays unset. The provider data set must not be Nothing.
  ''' </summary>
  Public Shared Function Datas(ByVal objProviderDataSet As HeroClass.ProviderDataSet, _
                               ByVal blnBillable As Boolean, _
                               ByVal dtmBegDate As Date, _
                               ByVal dtmEndDate As Date, _
                               ByVal strModify As String) _
                               As DataSet
    Dim objDataSet As New HeroClass.AppointmentsDataSet
    Dim objParentRow As HeroClass.AppointmentsDataSet.Appointment
    Dim objChildRow1 As HeroClass.AppointmentsDataSet.DateRange
    Dim objChildRow2 As HeroClass.AppointmentsDataSet.SiteNo

    ' Constraints are off so child rows can be added and linked before their columns are filled
    ' in.
    objDataSet.EnforceConstraints = False

#Region " Appointments "
    objParentRow = objDataSet.Appointments.NewAppointment
    objDataSet.Appointments.AddAppointment(objParentRow)

#Region " ModifyRead "
    ' An explicit strModify wins; otherwise the read mode is "BillableByProvider" when blnBillable
    ' is True and "ByProvider" when it is False.
    objParentRow.ModifyRead = IIf(Len(strModify) <> 0, _
                                  strModify, _
                                  IIf(blnBillable, "Billable", "") & "ByProvider")
#End Region

#Region " RoleIDs "
    Dim objParentTable As HeroClass.ProviderDataSet.RolesDataTable
    Dim objParentRow1 As HeroClass.ProviderDataSet.Role
    Dim objChildRow11 As HeroClass.ProviderDataSet.RoleID
    Dim objChildRelation1 As DataRelation
    Dim objChildRowRoleID As HeroClass.AppointmentsDataSet.RoleID
    Dim strIdentifierRoleID As String

#Region " SiteNo "
    objChildRow2 = objDataSet.SiteNos.NewSiteNo
    objChildRow2.SetParentRow(objParentRow)
    objDataSet.SiteNos.AddSiteNo(objChildRow2)
    ' SiteNo comes from the machine-wide application key and the key is disposed right after the
    ' read.
    Using objKey As RegistryKey = RegistryKeyLocalMachine
      objChildRow2._NameSpace = objKey.GetValue("SiteNo")
    End Using
#End Region

#Region " IDs "

    objParentTable = objProviderDataSet.Roles
    objChildRelation1 = objParentTable.ChildRelations.Item(0)
    For Each objParentRow1 In objParentTable
      For Each objChildRow11 In objParentRow1.GetChildRows(objChildRelation1)
        strIdentifierRoleID = objChildRow11.Identifier
      Next objChildRow11
    Next objParentRow1

    objChildRowRoleID = objDataSet.RoleIDs.NewRoleID
    objChildRowRoleID.SetParentRow(objParentRow)
    objDataSet.RoleIDs.AddRoleID(objChildRowRoleID)

    With objChildRowRoleID
      .Identifier = strIdentifierRoleID
    End With
#End Region

#End Region

#Region " DateRanges "
    objChildRow1 = objDataSet.DateRanges.NewDateRange
    objChildRow1.SetParentRow(objParentRow)
    objDataSet.DateRanges.AddDateRange(objChildRow1)

    With objChildRow1
      .BegDate = dtmBegDate
      .EndDate = dtmEndDate
    End With
#End Region

#End Region

    Return objDataSet
  End Function

  ''' <summary>
  ''' Shadows Form.Caption to expose the title last built by DisplayProvider.
  ''' </summary>
  Public Shadows ReadOnly Property Caption() As String
    Get
      Caption = mstrCaption
    End Get
  End Property

  ''' <summary>
  ''' Reading and writing go straight to the date picker, so setting _Date from another form fires
  ''' this form's ValueChanged handler.
  ''' </summary>
  Public Shadows Property _Date() As Date
    Get
      _Date = dtpDate.Value
    End Get
    Set(ByVal Value As Date)
      dtpDate.Value = Value
    End Set
  End Property

  Public Property [SelectedIndex]() As Integer
    Get
      SelectedIndex = tabControl.SelectedIndex
    End Get
    Set(ByVal Value As Integer)
      tabControl.SelectedIndex = Value
    End Set
  End Property

  Public ReadOnly Property ProviderDataSet() As HeroClass.ProviderDataSet
    Get
      ProviderDataSet = mobjProviderDataSet
    End Get
  End Property

  ''' <summary>
  ''' Used by AfterScroll on another form to copy its scroll position; the flag makes any
  ''' AfterScroll that this form triggers while its DayView.TopRow is assigned return at once.
  ''' </summary>
  Public WriteOnly Property TopRow() As Integer
    Set(ByVal Value As Integer)
      If mblnOnTopRow Then
        ' do nothing
      Else
        mblnOnTopRow = True
        DayView.TopRow = Value
        mblnOnTopRow = False
      End If
    End Set
  End Property

  ''' <summary>
  ''' Pushes DayView's top row to every Appointments form in HeroApplication.Children, including
  ''' this one, which its own set flag skips. Nothing happens while a sync is in progress or when
  ''' NoSynch is set.
  ''' </summary>
  Public Sub AfterScroll()
    Dim objForm As Form

    If mblnOnTopRow Or NoSynch Then
      ' do nothing
    Else
      mblnOnTopRow = True
      For Each objForm In HeroApplication.Children
        If TypeOf objForm Is Appointments Then
          DirectCast(objForm, Appointments).TopRow = DayView.TopRow
        End If
      Next objForm
      mblnOnTopRow = False
    End If
  End Sub

#Region " Registry "
  ''' <summary>
  ''' Per-user, per-DayView layout key; CreateSubKey opens it for writing or creates it when
  ''' missing, and each caller disposes it after one read or write.
  ''' </summary>
  Private ReadOnly Property RegistryKeyDayView() As RegistryKey
    Get
      RegistryKeyDayView = Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\FormLayout\" & HeroClass.Proxy.User & "\" & DayView.Name)
    End Get
  End Property

  '     => dont remove
  Private Shared ReadOnly Property RegistryKeyLocalMachine() As RegistryKey
    Get
      ' Opened read-only; only the SiteNo value is read from it.
      RegistryKeyLocalMachine = Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
    End Get
  End Property
  '     <= dont remove

  Private Property NoPersonal() As Boolean
    Get
      ' An absent value leaves the default False. SetValue stores a Boolean as its text, and the
      ' late-bound conversion turns "True" or "False" back into a Boolean.
      Using objKey As RegistryKey = RegistryKeyDayView
        If Not objKey.GetValue("NoPersonal") Is Nothing Then
          NoPersonal = objKey.GetValue("NoPersonal")
        End If
      End Using
    End Get
    Set(ByVal Value As Boolean)
      Using objKey As RegistryKey = RegistryKeyDayView
        objKey.SetValue("NoPersonal", Value)
      End Using
    End Set
  End Property

  ''' <summary>
  ''' Same storage and default-False rule as NoPersonal, under the value name NoSlot.
  ''' </summary>
  Private Property NoSlot() As Boolean
    Get
      Using objKey As RegistryKey = RegistryKeyDayView
        If Not objKey.GetValue("NoSlot") Is Nothing Then
          NoSlot = objKey.GetValue("NoSlot")
        End If
      End Using
    End Get
    Set(ByVal Value As Boolean)
      Using objKey As RegistryKey = RegistryKeyDayView
        objKey.SetValue("NoSlot", Value)
      End Using
    End Set
  End Property

  ''' <summary>
  ''' Same storage rule as NoPersonal; read on every date change and scroll, so each of those opens
  ''' the registry key.
  ''' </summary>
  Private Property NoSynch() As Boolean
    Get
      Using objKey As RegistryKey = RegistryKeyDayView
        If Not objKey.GetValue("NoSynch") Is Nothing Then
          NoSynch = objKey.GetValue("NoSynch")
        End If
      End Using
    End Get
    Set(ByVal Value As Boolean)
      Using objKey As RegistryKey = RegistryKeyDayView
        objKey.SetValue("NoSynch", Value)
      End Using
    End Set
  End Property
#End Region
#End Region

#Region "Sub/Function"
  ''' <summary>
  ''' Bill and Billable need both a provider and the Day tab; the NoPersonal and NoSlot boxes only
  ''' need the Day tab. Called from the timer tick, so states update after the delay.
  ''' </summary>
  Private Sub EnableCommand()
    ' COMMAND
    cmdBill.Enabled = Not mobjProviderDataSet Is Nothing And _
                      SelectedIndex = ControlEnum.TabStrip.tabStripDay
    chkBillable.Enabled = cmdBill.Enabled
    chkNoPersonal.Enabled = SelectedIndex = ControlEnum.TabStrip.tabStripDay
    chkNoSlot.Enabled = chkNoPersonal.Enabled
  End Sub

  ''' <summary>
  ''' Decides whether a changed data set touches what is shown. A Nothing data set counts as
  ''' covered, so an add or delete (one side Nothing) always refreshes. The function starts False
  ''' and can only become True by Or, and any match decides it. The three cases need a provider with
  ''' at least one RoleID row, and compare against only its first Identifier.
  ''' </summary>
  Private Function IsCovered(ByVal intNotifyType As Integer, ByVal objDataSet As DataSet) As Boolean
    Dim objAppointmentDataSet As HeroClass.AppointmentDataSet
    Dim objParentRow As HeroClass.AppointmentDataSet.Appointment
    Dim objParentTable1 As HeroClass.AppointmentDataSet.RolesDataTable
    Dim objParentRow1 As HeroClass.AppointmentDataSet.Role
    Dim objChildRow11 As HeroClass.AppointmentDataSet.RoleID
    Dim objChildRow12 As HeroClass.AppointmentDataSet.RoleType
    Dim objChildRelation11 As DataRelation
    Dim objChildRelation12 As DataRelation
    Dim objInvoiceDataSet As HeroClass.InvoiceDataSet
    Dim objParentRow2 As HeroClass.InvoiceDataSet.Invoice
    Dim objParentTable3 As HeroClass.InvoiceDataSet.RolesDataTable
    Dim objParentRow3 As HeroClass.InvoiceDataSet.Role
    Dim objChildRow13 As HeroClass.InvoiceDataSet.RoleID
    Dim objChildRow14 As HeroClass.InvoiceDataSet.RoleType
    Dim objChildRelation13 As DataRelation
    Dim objChildRelation14 As DataRelation
    Dim objProviderDataSet As HeroClass.ProviderDataSet
    Dim objParentTable4 As HeroClass.ProviderDataSet.RoleIDsDataTable
    Dim objParentRow4 As HeroClass.ProviderDataSet.RoleID

    If objDataSet Is Nothing Then
      IsCovered = True
    Else
      If Not mobjProviderDataSet Is Nothing Then
        Select Case intNotifyType
          ' An appointment is covered when it falls on the picker's date and some role whose
          ' RoleID matches the provider has a RoleType code other than "REF". Roles are searched
          ' across the whole data set, not only those of the matching appointment.
          Case ControlEnum.NotifyType.Appointment
            objAppointmentDataSet = objDataSet
            objParentTable1 = objAppointmentDataSet.Roles
            objChildRelation11 = objParentTable1.ChildRelations.Item(0)
            objChildRelation12 = objParentTable1.ChildRelations.Item(1)
            For Each objParentRow In objAppointmentDataSet.Appointments
              If objParentRow.BegDate.Date = dtpDate.Value Then
                For Each objParentRow1 In objAppointmentDataSet.Roles
                  For Each objChildRow11 In objParentRow1.GetChildRows(objChildRelation11)
                    If mobjProviderDataSet.RoleIDs.Item(0).Identifier = objChildRow11.Identifier Then
                      For Each objChildRow12 In objParentRow1.GetChildRows(objChildRelation12)
                        IsCovered = IsCovered Or (objChildRow12.Code <> "REF")
                      Next objChildRow12
                    End If
                  Next objChildRow11
                Next objParentRow1
              End If
            Next objParentRow
          ' Same test as for appointments, using InvoiceDate; this is an exact DateTime
          ' comparison, not a comparison of the date part.
          Case ControlEnum.NotifyType.Invoice
            objInvoiceDataSet = objDataSet
            objParentTable3 = objInvoiceDataSet.Roles
            objChildRelation13 = objParentTable3.ChildRelations.Item(0)
            objChildRelation14 = objParentTable3.ChildRelations.Item(1)
            For Each objParentRow2 In objInvoiceDataSet.Invoices
              If objParentRow2.InvoiceDate = dtpDate.Value Then
                For Each objParentRow3 In objInvoiceDataSet.Roles
                  For Each objChildRow13 In objParentRow3.GetChildRows(objChildRelation13)
                    If mobjProviderDataSet.RoleIDs.Item(0).Identifier = objChildRow13.Identifier Then
                      For Each objChildRow14 In objParentRow3.GetChildRows(objChildRelation14)
                        IsCovered = IsCovered Or (objChildRow14.Code <> "REF")
                      Next objChildRow14
                    End If
                  Next objChildRow13
                Next objParentRow3
              End If
            Next objParentRow2
          ' A provider change is covered when any of its RoleID identifiers equals the shown
          ' provider's first identifier.
          Case ControlEnum.NotifyType.Provider
            objProviderDataSet = objDataSet
            objParentTable4 = objProviderDataSet.RoleIDs
            For Each objParentRow4 In objParentTable4
              IsCovered = IsCovered Or CBool(mobjProviderDataSet.RoleIDs.Item(0).Identifier = objParentRow4.Identifier)
            Next objParentRow4
        End Select
      End If
    End If
  End Function
#End Region

#Region "Event"
#Region "Private(Sub)"
  ''' <summary>
  ''' Builds "LastName, FirstName" from the last Name row and "name - Identifier" from the last
  ''' RoleID row. With no provider the label is cleared and the title becomes just "Appts.";
  ''' otherwise it reads "LastName, FirstName - Appts.". The tree is refreshed so it shows the new
  ''' title.
  ''' </summary>
  Private Sub DisplayProvider()
    Dim strName As String
    Dim strCaption As String
    Dim objParentTable As HeroClass.ProviderDataSet.NamesDataTable
    Dim objParentRow As HeroClass.ProviderDataSet.Name
    Dim objParentTable1 As HeroClass.ProviderDataSet.RoleIDsDataTable
    Dim objParentRow1 As HeroClass.ProviderDataSet.RoleID

    If Not mobjProviderDataSet Is Nothing Then
      objParentTable = mobjProviderDataSet.Names
      For Each objParentRow In objParentTable
        strName = objParentRow.LastName & ", " & objParentRow.FirstName
      Next objParentRow

      objParentTable1 = mobjProviderDataSet.RoleIDs
      For Each objParentRow1 In objParentTable1
        strCaption = strName & " - " & objParentRow1.Identifier
      Next objParentRow1
    End If

    lblProvider.Text = strCaption
    Text = IIf(Len(strName) <> 0, strName & " - ", "") & "Appts."
    mstrCaption = Text
    HeroApplication.RefreshTree(Me)
  End Sub

  Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
    ' The clicked button's position is matched against ToolBarIndex, so the enum must follow the
    ' button order.
    Select Case tlbMain.Buttons.IndexOf(e.Button)
      Case ToolBarIndex.NextDay
        dtpDate.Value = dtpDate.Value.AddDays(1)
      Case ToolBarIndex.NextWeek
        dtpDate.Value = dtpDate.Value.AddDays(7)
      Case ToolBarIndex.NextMonth
        dtpDate.Value = dtpDate.Value.AddMonths(1)
      Case ToolBarIndex.NextYear
        dtpDate.Value = dtpDate.Value.AddYears(1)
      Case ToolBarIndex.PriorDay
        dtpDate.Value = dtpDate.Value.AddDays(-1)
      Case ToolBarIndex.PriorWeek
        dtpDate.Value = dtpDate.Value.AddDays(-7)
      Case ToolBarIndex.PriorMonth
        dtpDate.Value = dtpDate.Value.AddMonths(-1)
      Case ToolBarIndex.PriorYear
        dtpDate.Value = dtpDate.Value.AddYears(-1)
      Case ToolBarIndex.Today
        ' Today has a zero time part, so the picker goes back to midnight of the current date.
        dtpDate.Value = Today
    End Select
  End Sub

  ''' <summary>
  ''' Clearing objTimer makes later IRecord_Refresh calls skip starting it once the form is closed.
  ''' </summary>
  Private Sub Appointments_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    HeroApplication.CloseForm(Me)
    objTimer = Nothing
  End Sub

  Private Sub Appointments_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    ' Ctrl+Up and Ctrl+Down step one day only when the picker lacks focus, leaving those keys to
    ' the picker while it is being edited.
    If e.Control And e.KeyCode = Keys.Up And Not dtpDate.HasFocus Then
      dtpDate.Value = dtpDate.Value.AddDays(+1)
    End If
    If e.Control And e.KeyCode = Keys.Down And Not dtpDate.HasFocus Then
      dtpDate.Value = dtpDate.Value.AddDays(-1)
    End If
    ' PageUp moves forward a month and PageDown back a month; only Home marks the key as handled.
    If e.KeyCode = Keys.Prior Then
      dtpDate.Value = dtpDate.Value.AddMonths(+1)
    End If
    If e.KeyCode = Keys.Next Then
      dtpDate.Value = dtpDate.Value.AddMonths(-1)
    End If
    If e.KeyCode = Keys.Home Then
      dtpDate.Value = Today
      e.Handled = True
    End If
  End Sub

  ''' <summary>
  ''' KeyPreview lets the form's KeyDown see keys before the focused control. The provider is set
  ''' before the date, so the ValueChanged and timer work that the date assignment causes already
  ''' see it.
  ''' </summary>
  Private Sub Appointments_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    dtpDate.AllChangeNotify = True
    KeyPreview = True

    mobjProviderDataSet = HeroApplication.Provider
    DisplayProvider()

    ' dtpDate, Command
    dtpDate.Value = Today
    chkNoPersonal.Checked = NoPersonal
    chkNoSlot.Checked = NoSlot
    chkNoSynch.Checked = NoSynch

    ' The first tick clears both views and sets command states.
    objTimer.Start()
  End Sub

  Private Sub Appointments_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
    pnlMain.Width = ClientSize.Width
    ' For example, a client width of 500 with the label at Left 100 gives a label width of 500 -
    ' 100 - 6 = 394.
    lblProvider.Width = ClientSize.Width - lblProvider.Left - InsetLabel
    tabControl.Width = ClientSize.Width
    tabControl.Height = ClientSize.Height - tabControl.Top
    If Not MdiParent Is Nothing Then
      HeroApplication.ResizeForm(Me)
    End If
  End Sub

  ''' <summary>
  ''' Switching tabs changes which commands apply, so the tick re-runs EnableCommand.
  ''' </summary>
  Private Sub tabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabControl.SelectedIndexChanged
    objTimer.Start()
  End Sub

  Private Sub chkBillable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBillable.Click
    IRecord_Refresh()
  End Sub

  Private Sub chkNoPersonal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNoPersonal.Click
    ' The registry flag is written before DayView.Reset, which runs after the write.
    NoPersonal = chkNoPersonal.Checked
    DayView.Reset()
  End Sub

  Private Sub chkNoSlot_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNoSlot.Click
    ' Unlike NoPersonal, this also refreshes, so the timer clears the views' data as well as
    ' resetting the day view.
    NoSlot = chkNoSlot.Checked
    DayView.Reset()
    IRecord_Refresh()
  End Sub

  Private Sub chkNoSynch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNoSynch.Click
    NoSynch = chkNoSynch.Checked
  End Sub

  ''' <summary>
  ''' Refreshes only when DayView.Bill returns True.
  ''' </summary>
  Private Sub cmdBill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBill.Click
    If DayView.Bill Then
      IRecord_Refresh()
    End If
  End Sub

  Private Sub cmdProvider_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProvider.Click
    Dim objForm As FindProvider

    objForm = New FindProvider
    objForm.ProviderOnly = True
    objForm.Referred = True
    objForm.Wild = True
    ' The dialog starts from the current provider; on OK its DataSet replaces the shown provider,
    ' then the title and views are rebuilt.
    DirectCast(objForm, IData).DataSet = mobjProviderDataSet
    If objForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
      mobjProviderDataSet = DirectCast(objForm, IData).DataSet
      DisplayProvider()
      IRecord_Refresh()
    End If
    objForm.Dispose()
  End Sub

  Private Sub dtpDate_ValueChanged() Handles dtpDate.ValueChanged
    Dim objForm As Form

    ' Pushing the date to the other forms fires their own ValueChanged handlers in turn; with
    ' NoSynch set, only this form changes.
    If Not NoSynch Then
      For Each objForm In HeroApplication.Children
        If TypeOf objForm Is Appointments Then
          DirectCast(objForm, Appointments)._Date = dtpDate.Value
        End If
      Next objForm
    End If
    lblDay.Text = Format(dtpDate.Value, "ddd")
    ' For example, the "MMM", "dd" and "yyyy" parts form text like "Mar. 05, 2024".
    lblText.Text = Format(dtpDate.Value, "MMM") & ". " & Format(dtpDate.Value, "dd") & ", " & Format(dtpDate.Value, "yyyy")
    objTimer.Start()
  End Sub

  ''' <summary>
  ''' Stopping on the first tick makes the timer a one-shot delay, so several Start calls before it
  ''' fires lead to one reset of both views.
  ''' </summary>
  Private Sub objTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles objTimer.Tick
    Text = mstrCaption
    EnableCommand()
    objTimer.Stop()
    DirectCast(DayView, IData).DataSet = Nothing
    DirectCast(MonthView, IData).DataSet = Nothing
  End Sub
#End Region

#Region "Private(Event)"
#End Region

#Region "INotify"
  Private Sub Notify(ByVal intNotifyType As Integer, ByVal objNewDataSet As System.Data.DataSet, ByVal objOldDataSet As System.Data.DataSet) Implements _Interface.INotify.Notify
    ' And binds tighter than Or here, so this reads as: (appointment or invoice change while on
    ' the Day tab) or (provider change while on the Month tab).
    If (intNotifyType = ControlEnum.NotifyType.Appointment Or intNotifyType = ControlEnum.NotifyType.Invoice) And _
       SelectedIndex = ControlEnum.TabStrip.tabStripDay Or _
       intNotifyType = ControlEnum.NotifyType.Provider And SelectedIndex = ControlEnum.TabStrip.tabStripMonth Then
      ' Both the new and the old version are tested, so a record moved away from the shown date or
      ' provider still triggers a refresh.
      If IsCovered(intNotifyType, objNewDataSet) Or IsCovered(intNotifyType, objOldDataSet) Then
        IRecord_Refresh()
      End If
    End If
  End Sub
#End Region

#Region "IRecord"
  ''' <summary>
  ''' Always True.
  ''' </summary>
  Private Function IRecord_Compare() As Boolean Implements _Interface.IRecord.Compare
    IRecord_Compare = True
  End Function

  Private Function IRecord_Delete() As Boolean Implements _Interface.IRecord.Delete
  End Function

  Private Function IRecord_Description() As String Implements _Interface.IRecord.Description
  End Function

  ''' <summary>
  ''' Chooses the report data by the report row's DataSetType; any other type returns an empty
  ''' DataSet.
  ''' </summary>
  Private Function IRecord_FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements _Interface.IRecord.FetchData
    IRecord_FetchData = New DataSet

    Select Case DirectCast(objDataRow, HeroClass.ReportsDataSet.Report).DataSetType
      Case ModuleEnum.DataSetTypeIndex.AppointmentsByDate
        ' An end date equal to the literal is passed unchanged; any other end date becomes
        ' midnight of the following day. For example, an end of the 5th at 14:30 becomes the 6th
        ' at 00:00, so the whole last day is included.
        IRecord_FetchData = Utility.ReadExecute(Not objDataRow Is Nothing, _
                                                ModuleEnum.ModuleIndex.Report, _
                                                Datas(mobjProviderDataSet, _
                                                      chkBillable.Checked, _
                                                      dtmBegDate.Date, _
                                                      IIf(dtmEndDate = #12/30/1899#, #12/30/1899#, dtmEndDate.Date.AddDays(+1)), _
                                                      DirectCast(objDataRow, HeroClass.ReportsDataSet.Report).Override), _
                                                ModuleEnum.DataSetTypeIndex.AppointmentsByDate, _
                                                ModuleEnum.ReportIndex.XMLReports, _
                                                Text, "")
      ' The schedule report reads the day view's own data for the shown provider with the given
      ' range.
      Case ModuleEnum.DataSetTypeIndex.ScheduleDay
        IRecord_FetchData = DayView.ScheduleDayDataSet(mobjProviderDataSet, False, dtmBegDate, dtmEndDate)
    End Select
  End Function

  Private Function IRecord_OkCopy() As Boolean Implements _Interface.IRecord.OkCOpy
    IRecord_OkCopy = False
  End Function

  Private Function IRecord_OkDelete() As Boolean Implements _Interface.IRecord.OkDelete
    IRecord_OkDelete = False
  End Function

  ''' <summary>
  ''' Prints for the picker's date only, used as both begin and end. Returns True even when the
  ''' provider check blocks printing.
  ''' </summary>
  Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements IRecord.Print
    If Not mobjProviderDataSet Is Nothing Then
      Utility.PrintExecute(intPrintType, Name, Me, dtpDate.Value, dtpDate.Value, "", "", Nothing)
    Else
      MsgBox("Please select a Provider before running a report.", MsgBoxStyle.Exclamation, Text)
    End If
    IRecord_Print = True
  End Function

  Private Function IRecord_Save() As Boolean Implements _Interface.IRecord.Save
    IRecord_Save = True
  End Function

  Private Sub IRecord_Copy() Implements _Interface.IRecord.Copy
  End Sub

  ''' <summary>
  ''' After the form closes objTimer is Nothing and this does nothing; otherwise the views' DataSet
  ''' properties are read and the timer is started.
  ''' </summary>
  Private Sub IRecord_Refresh() Implements _Interface.IRecord.Refresh
    If Not objTimer Is Nothing Then
      Dim objDataSet As DataSet
      objDataSet = DirectCast(DayView, IData).DataSet
      objDataSet = DirectCast(MonthView, IData).DataSet
      objTimer.Start()
    End If
  End Sub

  ''' <summary>
  ''' Undo re-runs Load: it takes the application's provider again, returns to today and reloads the
  ''' checkboxes from the registry.
  ''' </summary>
  Private Sub IRecord_Undo() Implements _Interface.IRecord.Undo
    Appointments_Load(Me, Nothing)
  End Sub
#End Region
#End Region

End Class
