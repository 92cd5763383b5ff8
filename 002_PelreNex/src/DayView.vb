' Shows one provider's day as a grid in which each row is a schedule slot holding up to eight
' appointments, and lets the user open, re-status or bill those appointments. The DataSet setter
' reads schedules and appointments for the date chosen on the parent Appointments form.
' ReadScheduleAndAppointments and SlotsLoad turn them into a SortedList of Slot objects ordered by
' date and time, and the grid's DataLoad event paints each Slot into the row with the same index.
' Because of this, mobjSlots, mobjAppointmentsDataSet and the grid rows must stay in step, and
' sorting is turned off. Cell edits go back to the server through WriteExecute, or open a Bill
' form when the new status is a closing one. The shared ScheduleDayDataSet and Bill members reuse
' the same slot logic to build report and invoice datasets.
Imports HeroClass
Imports HeroClass._Interface
Imports PelreNex.Utility

Partial Public Class DayView
    Implements IData

    ''' <summary>
    ''' Builds the designer's controls only; mobjSlots and mobjAppointments are set later, in
    ''' DayView_Load.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization code after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Number of non-cancelled appointments that DataLoad counted across all rows, shown in the
    ''' caption in brackets; it is zeroed on every reload and whenever the date changes.
    ''' </summary>
    Private mintCntTotal As Integer
    ''' <summary>
    ''' Date whose data is loaded now. The DataSet setter compares it with the parent's date to skip
    ''' needless reloads, and the getter resets it so that the next set always reloads.
    ''' </summary>
    Private mdtmDate As Date
    ''' <summary>
    ''' Appointments read for mdtmDate, or Nothing before the first read or when no provider or date
    ''' is chosen. Its Appointments.ChildRelations indexes are used throughout the file: 0
    ''' appointment numbers, 2 patient ids, 3 patient names, 7 statuses, 8 priorities, 9 types.
    ''' </summary>
    Private mobjAppointmentsDataSet As AppointmentsDataSet
    ''' <summary>
    ''' Slots keyed by Slot.Key, so the list index of a slot is its grid row; Open, PostDE and
    ''' DataLoad all look slots up with GetByIndex(row).
    ''' </summary>
    Private mobjSlots As Collections.SortedList
    ''' <summary>
    ''' Parent form, cast in DayView_Load; supplies the date, provider dataset, billable flag,
    ''' caption and Refresh.
    ''' </summary>
    Private mobjAppointments As Appointments

    ''' <summary>
    ''' One grid row: either a span of schedule time, or a gap row with Duration 0 made for an
    ''' appointment that starts outside every slot.
    ''' </summary>
    Private Class Slot
        Public Blocked As Boolean
        Public DefaultDuration As Integer
        Public Duration As Integer
        ''' <summary>
        ''' Minutes of Duration covered by non-cancelled appointments, added once per overlapping
        ''' appointment, so overlapping appointments can push it above Duration and make Open
        ''' negative.
        ''' </summary>
        Public DurationUsed As Integer
        ''' <summary>
        ''' Percentage applied to Duration when Open is worked out, so with 120 the slot offers 20
        ''' percent more minutes before Open reaches zero.
        ''' </summary>
        Public OverBook As Integer
        Public _Date As Date
        Public TypeCode As String
        Public TypeDescription As String
        Public Description As String
        Public Color As Color
        ''' <summary>
        ''' Appointment rows placed in this slot; after SlotsLoad the non-cancelled ones come first,
        ''' which fixes the column group each appointment is shown in.
        ''' </summary>
        Public Appointments As ArrayList

        ''' <summary>
        ''' Schedule slots use the default offset 0, so two schedules starting on the same minute
        ''' share a key and the later one replaces the earlier; gap rows pass a running offset so
        ''' several gaps on one minute stay distinct.
        ''' </summary>
        Public ReadOnly Property Key(Optional ByVal intOffSet As Integer = 0) As String
            Get
                ' The key is the date as yyyyMMdd, then the start minute plus 10000, then the offset
                ' plus 10000. This keeps the time and offset parts at five digits each, so dates and
                ' times within a date sort as text in calendar order. For 9:30 with offset 3 the
                ' tail is "10570" followed by "10003". 23:59 gives "11439", which is still five digits.
                Key = _Date.ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture) & CStr(_Date.Hour * 60 + _Date.Minute + 10000) & CStr(10000 + intOffSet)
            End Get
        End Property

        ''' <summary>
        ''' Every Slot starts with an empty Appointments list, so callers can add to it or loop over
        ''' it without a null check; Duration stays 0 until a schedule sets it.
        ''' </summary>
        Public Sub New(ByVal dtmDate As Date)

            _Date = dtmDate
            Appointments = New ArrayList

        End Sub
    End Class

    ''' <summary>
    ''' Builds a ScheduleDayDataSet for a span of dates and times, independent of any open grid: one
    ''' ScheduleDay per date, one ScheduleSlot per slot with its type, and under each slot its
    ''' appointments with patient names, statuses and priorities. It reads whole days from the begin
    ''' date to the day after the end date, with blnOnScheduleDay True so schedules are read even
    ''' when NoSlot is set. Only then does it keep slots whose start lies in [dtmBegDate,
    ''' dtmEndDate).
    ''' </summary>
    Public Shared ReadOnly Property ScheduleDayDataSet( _
    ByVal objInProviderDataSet As ProviderDataSet _
    , ByVal blnBillable As Boolean _
    , ByVal dtmBegDate As Date _
    , ByVal dtmEndDate As Date _
    ) As DataSet
        Get
            Dim dtmNext As Date
            Dim intCnt As Integer
            Dim objRetDataSet As ScheduleDayDataSet
            ' Set when the first slot in range opens a day; slots are only written after that, so
            ' it is never used while still Nothing.
            Dim objRetScheduleDay As ScheduleDayDataSet.ScheduleDay = Nothing
            Dim objRetScheduleSlot As ScheduleDayDataSet.ScheduleSlot
            Dim objRetScheduleType As ScheduleDayDataSet.ScheduleType
            Dim objRetRoleName As ScheduleDayDataSet.RoleName
            Dim objRetAppointment As ScheduleDayDataSet.Appointment
            Dim objRetAppointmentPatientName As ScheduleDayDataSet.PatientName
            Dim objRetAppointmentStatus As ScheduleDayDataSet.Status
            Dim objRetAppointmentPriority As ScheduleDayDataSet.Priority
            Dim objSlot As Slot
            ' A private slot list for this call only, so building a report does not touch any
            ' grid's mobjSlots.
            Dim objSlots As New Collections.SortedList
            Dim objAppointmentsDataSet As AppointmentsDataSet = Nothing
            Dim objAppointmentChildRelationPatientName As DataRelation
            Dim objAppointmentChildRelationStatus As DataRelation
            Dim objAppointmentChildRelationPriority As DataRelation

            'Returns dataset not objRetDataSet.copy.
            ReadScheduleAndAppointments(CType(objInProviderDataSet.Copy, ProviderDataSet) _
            , blnBillable, dtmBegDate.Date, dtmEndDate.Date.AddDays(1), objSlots, objAppointmentsDataSet, True)

            'A 0 time in EndDate takes in the whole of that day.
            If dtmEndDate.TimeOfDay.Hours * 60 + dtmEndDate.TimeOfDay.Minutes = 0 Then
                ' An end at midnight of a given day is moved to midnight of the next day, so slots
                ' on that day pass the strict less-than test below.
                dtmEndDate = dtmEndDate.Date.AddDays(1)
            End If

            ' Constraints are off so that child rows can be added, and rows added before all their
            ' columns are set; ScheduleDay, for example, is added before its _Date is filled.
            objRetDataSet = New ScheduleDayDataSet
            objRetDataSet.EnforceConstraints = False
            ' The same relation indexes DataLoad uses on the Appointments table: 3 patient names,
            ' 7 statuses, 8 priorities.
            objAppointmentChildRelationPatientName = objAppointmentsDataSet.Appointments.ChildRelations(3)
            objAppointmentChildRelationStatus = objAppointmentsDataSet.Appointments.ChildRelations(7)
            objAppointmentChildRelationPriority = objAppointmentsDataSet.Appointments.ChildRelations(8)
            For intCnt = 0 To objSlots.Count - 1
                objSlot = CType(objSlots.GetByIndex(intCnt), Slot)
                ' Filters by exact start time, so a begin time of 9:00 drops the earlier slots of
                ' the first day that were read.
                If (objSlot._Date >= dtmBegDate) And (objSlot._Date < dtmEndDate) Then
                    ' dtmNext starts at the default Date, so the first slot always opens a day.
                    ' Slots of one date are contiguous because the key begins with the date as yyyyMMdd.
                    If objSlot._Date.Date <> dtmNext Then
                        dtmNext = objSlot._Date.Date
                        objRetScheduleDay = objRetDataSet.ScheduleDays.NewScheduleDay
                        objRetDataSet.ScheduleDays.AddScheduleDay(objRetScheduleDay)
                        objRetScheduleDay._Date = objSlot._Date.Date

                        'Role
                        objRetRoleName = objRetDataSet.RoleNames.NewRoleName
                        ' Exactly one RoleName row is added per day, under the day row.
                        objRetRoleName.SetParentRow(objRetScheduleDay)
                        objRetDataSet.RoleNames.AddRoleName(objRetRoleName)
                        ' Each Name row overwrites the last, so the day row carries only the last
                        ' provider name.
                        For Each objName As ProviderDataSet.Name In objInProviderDataSet.Names
                            objRetRoleName.FirstName = objName.FirstName
                            objRetRoleName.LastName = objName.LastName
                        Next
                    End If

                    'ScheduleSlot
                    objRetScheduleSlot = objRetDataSet.ScheduleSlots.NewScheduleSlot
                    ' Attaches to the latest day row; slots arrive in date order, so that row is
                    ' the slot's own date.
                    objRetScheduleSlot.SetParentRow(objRetScheduleDay)
                    objRetDataSet.ScheduleSlots.AddScheduleSlot(objRetScheduleSlot)
                    With objSlot
                        Dim intCntAppointment As Integer = 0
                        Dim intCntPatientName As Integer = 0
                        ' Copies the slot's appointments in list order, with non-cancelled ones
                        ' first, as SlotsLoad left them.
                        For Each objAppointment As AppointmentsDataSet.Appointment In objSlot.Appointments
                            'Appointment
                            objRetAppointment = objRetDataSet.Appointments.NewAppointment
                            objRetAppointment.SetParentRow(objRetScheduleSlot)
                            objRetDataSet.Appointments.AddAppointment(objRetAppointment)
                            objRetAppointment.BegDate = objAppointment.BegDate
                            objRetAppointment.EndDate = objAppointment.EndDate
                            objRetAppointment.Description = objAppointment.Description

                            'PatientName
                            For Each objPatientName As AppointmentsDataSet.PatientName In objAppointment.GetChildRows(objAppointmentChildRelationPatientName)
                                ' Status and priority rows are copied inside this patient-name
                                ' loop, so they are written once per patient name row and not at
                                ' all for an appointment without a name.
                                objRetAppointmentPatientName = objRetDataSet.PatientNames.NewPatientName
                                objRetAppointmentPatientName.SetParentRow(objRetAppointment)
                                objRetDataSet.PatientNames.AddPatientName(objRetAppointmentPatientName)
                                objRetAppointmentPatientName.FirstName = objPatientName.FirstName
                                objRetAppointmentPatientName.LastName = objPatientName.LastName

                                'AppointmentStatus
                                For Each objStatus As AppointmentsDataSet.Status In objAppointment.GetChildRows(objAppointmentChildRelationStatus)
                                    objRetAppointmentStatus = objRetDataSet.Statuses.NewStatus
                                    objRetAppointmentStatus.SetParentRow(objRetAppointment)
                                    objRetDataSet.Statuses.AddStatus(objRetAppointmentStatus)
                                    objRetAppointmentStatus.Code = objStatus.Code
                                    objRetAppointmentStatus.Description = objStatus.Description
                                Next

                                'AppointmentPriority
                                For Each objPriority As AppointmentsDataSet.Priority In objAppointment.GetChildRows(objAppointmentChildRelationPriority)
                                    objRetAppointmentPriority = objRetDataSet.Priorities.NewPriority
                                    objRetAppointmentPriority.SetParentRow(objRetAppointment)
                                    objRetDataSet.Priorities.AddPriority(objRetAppointmentPriority)
                                    objRetAppointmentPriority.Code = objPriority.Code
                                    objRetAppointmentPriority.Description = objPriority.Description
                                Next

                                ' Counts patient name rows, so that it can be compared with
                                ' intCntAppointment when the slot's Blocked flag is set.
                                intCntPatientName += 1
                            Next
                            ' Counts every appointment in the slot, cancelled ones included.
                            intCntAppointment += 1
                        Next
                        ' The slot values are written after its appointments, so the counts
                        ' reflect the whole list.
                        objRetScheduleSlot.BegDate = ._Date
                        objRetScheduleSlot.Duration = .Duration
                        objRetScheduleSlot.Count = .Appointments.Count
                        objRetScheduleSlot.Used = .DurationUsed
                        ' Open is Duration scaled by OverBook percent, minus minutes used; a
                        ' blocked slot offers 0 minutes. For example, Duration 15, OverBook 100
                        ' and DurationUsed 10 give 5, and blocked gives -10. CInt rounds halves to
                        ' even, so 15 at 150 percent is 22.5, which becomes 22.
                        objRetScheduleSlot.Open = CInt(CInt(IIf(.Blocked, 0, .Duration)) * .OverBook / 100) - .DurationUsed
                        objRetScheduleSlot.OverBook = .OverBook
                        objRetScheduleSlot.DefaultDuration = .DefaultDuration
                        ' Also reported as blocked when the number of appointments differs from
                        ' the number of patient name rows, for example one appointment with no
                        ' name row; DataLoad applies the same rule to the grid.
                        objRetScheduleSlot.Blocked = .Blocked Or Not (intCntAppointment = intCntPatientName)
                        objRetScheduleSlot.Description = .Description
                    End With
                    ' Each slot gets one ScheduleType row even when the slot has no type code, as
                    ' gap rows do.
                    objRetScheduleType = objRetDataSet.ScheduleTypes.NewScheduleType
                    objRetScheduleType.SetParentRow(objRetScheduleSlot)
                    objRetDataSet.ScheduleTypes.AddScheduleType(objRetScheduleType)
                    objRetScheduleType.Code = objSlot.TypeCode
                    objRetScheduleType.Description = objSlot.TypeDescription
                End If
            Next
            ' The dataset is returned as built, not copied.
            ScheduleDayDataSet = objRetDataSet

        End Get
    End Property

    ''' <summary>
    ''' Passes the grid's first visible row through, so a caller can save and restore the scroll
    ''' position across reloads.
    ''' </summary>
    Public Property TopRow() As Integer
        Get
            TopRow = ctlGrid.TopRow
        End Get
        Set(ByVal vntData As Integer)
            ctlGrid.TopRow = vntData
        End Set
    End Property

    ''' <summary>
    ''' Turns every appointment of the loaded day that has a Completed status and a patient id into
    ''' an incomplete HCP invoice for the main toolbar's provider. All invoices are saved in one
    ''' WriteExecute call. Returns True only when at least one invoice was written; it returns False
    ''' when a check fails, the user declines or nothing qualifies.
    ''' </summary>
    Public Function Bill() As Boolean
        Dim intCount As Integer
        Dim objAppointment As AppointmentsDataSet.Appointment
        Dim objAppointmentChildRelationBill As DataRelation
        Dim objAppointmentChildRelationPatientId As DataRelation
        Dim objAppointmentChildRelationCompletedStatus As DataRelation
        Dim objAppointmentChildRelationApp As DataRelation
        Dim objBilledStatus As AppointmentsDataSet.Status
        Dim objInvoiceDataSet As InvoiceDataSet
        Dim objPatientID As AppointmentsDataSet.PatientID
        Dim objProviderDataSetRoleId As ProviderDataSet.RoleID
        Dim objProviderDataSetRoleType As ProviderDataSet.RoleType
        Dim objRetInvoice As InvoiceDataSet.Invoice
        Dim objRetInvoiceNo As InvoiceDataSet.InvoiceNo
        Dim objRetNameSpace As InvoiceDataSet.Site
        Dim objRetPatient As InvoiceDataSet.Patient
        Dim objRetPatientID As InvoiceDataSet.PatientID
        Dim objRetPatientIDNameSpace As InvoiceDataSet.PatientSite
        Dim objRetRole As InvoiceDataSet.Role
        Dim objRetRoleID As InvoiceDataSet.RoleID
        Dim objRetRoleIDNameSpace As InvoiceDataSet.RoleSite
        Dim objRetRoleType As InvoiceDataSet.RoleType
        Dim objRetSiteStatus As InvoiceDataSet.SiteStatus
        Dim objRetType As InvoiceDataSet.Type
        Dim objRetPatientIDType As AppointmentsDataSet.PatientIDType
        Dim objRetPatientIDCode As InvoiceDataSet.PatientIDType
        Dim objRetPatientName As InvoiceDataSet.PatientName
        Dim objRetRoleName As InvoiceDataSet.RoleName
        Dim objAppointmentName As AppointmentsDataSet.PatientName
        Dim objProviderName As ProviderDataSet.Name
        Dim strHealthNo As String

        ' This literal is the same one the DataSet getter assigns to mean that no date is chosen.
        If mobjAppointments._Date = #12/30/1899# Then
            ' A MsgBox with only an OK button returns Ok, so each of these warnings ends the
            ' function.
            If MsgBoxResult.Ok = MsgBox("Please specify a date on the Appts. toolbar.", MsgBoxStyle.Exclamation, ParentForm.Text) Then
                Exit Function
            End If
        End If
        If HeroApplication.Provider Is Nothing Then
            If MsgBoxResult.Ok = MsgBox("Please ensure a Provider is selected on the main toolbar.", MsgBoxStyle.Exclamation, ParentForm.Text) Then
                Exit Function
            End If
        End If
        ' Only the first RoleID of each provider is compared.
        If HeroApplication.Provider.RoleIDs(0).Identifier <> mobjAppointments.ProviderDataSet.RoleIDs(0).Identifier Then
            If MsgBoxResult.Ok = MsgBox("Please ensure same provider is selected on the main and Appts. toolbars.", MsgBoxStyle.Exclamation, ParentForm.Text) Then
                Exit Function
            End If
        End If
        ' The only exit the user chooses; answering Yes carries on to build invoices.
        If MsgBoxResult.No = MsgBox("About to create incomplete bills from completed appointments on " & CStr(mobjAppointments._Date) & ControlChars.NewLine & "for the Provider/Role selected on the main toolbar.  Proceed?", MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, ParentForm.Text) Then
            Exit Function
        End If

        ' Lets the form repaint after the dialog closes, before the long loop starts.
        System.Windows.Forms.Application.DoEvents()
        ' Relation 2 leads from appointments to their PatientID rows, 7 to their Status rows, and
        ' PatientIDs relation 0 to each id's type row.
        objAppointmentChildRelationApp = mobjAppointmentsDataSet.Appointments.ChildRelations(2)
        objAppointmentChildRelationPatientId = mobjAppointmentsDataSet.PatientIDs.ChildRelations(0)
        objAppointmentChildRelationCompletedStatus = mobjAppointmentsDataSet.Appointments.ChildRelations(7)
        objAppointmentChildRelationBill = mobjAppointmentsDataSet.Appointments.ChildRelations(0)
        objInvoiceDataSet = New InvoiceDataSet
        objInvoiceDataSet.EnforceConstraints = False
        ' Covers every appointment in the day's dataset, not just the visible rows, so
        ' appointments beyond the eighth in a slot are billed too.
        For Each objAppointment In mobjAppointmentsDataSet.Appointments
            For Each objBilledStatus In objAppointment.GetChildRows(objAppointmentChildRelationCompletedStatus)
                ' GetUpperBound(0) is -1 for an empty array, so this requires at least one
                ' PatientID row; each matching status row makes its own invoice.
                If objBilledStatus.Code = "Completed" And objAppointment.GetChildRows(objAppointmentChildRelationApp).GetUpperBound(0) >= 0 Then
                    objRetInvoice = objInvoiceDataSet.Invoices.NewInvoice
                    objInvoiceDataSet.Invoices.AddInvoice(objRetInvoice)
                    ' Every invoice is dated on the Appts. toolbar's date.
                    objRetInvoice.InvoiceDate = mobjAppointments._Date
                    objRetInvoice.DoCloseAppointment = True
                    objRetInvoiceNo = objInvoiceDataSet.InvoiceNos.NewInvoiceNo
                    objRetInvoiceNo.SetParentRow(objRetInvoice)
                    objInvoiceDataSet.InvoiceNos.AddInvoiceNo(objRetInvoiceNo)
                    ' intCount numbers the invoices and also decides whether anything is saved.
                    intCount += 1
                    ' Invoice numbers run "_1", "_2" and so on, in the order of creation within
                    ' this call.
                    objRetInvoiceNo.SiteInvoiceNo = "_" & CStr(intCount)

                    objRetNameSpace = objInvoiceDataSet.Sites.NewSite()
                    objRetNameSpace.SetParentRow(objRetInvoiceNo)
                    objInvoiceDataSet.Sites.AddSite(objRetNameSpace)
                    ' The machine key is reopened for each value and released at End Using.
                    Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                        objRetNameSpace._NameSpace = CStr(objKey.GetValue("SiteNo"))
                    End Using
                    ' The same Universe value is written wherever this file sets a site namespace.
                    objRetNameSpace.Universe = "SITENO"

                    objRetPatient = objInvoiceDataSet.Patients.NewPatient
                    objRetPatient.SetParentRow(objRetInvoice)
                    objInvoiceDataSet.Patients.AddPatient(objRetPatient)
                    objRetPatientID = objInvoiceDataSet.PatientIDs.NewPatientID
                    objRetPatientID.SetParentRow(objRetPatient)
                    objInvoiceDataSet.PatientIDs.AddPatientID(objRetPatientID)
                    ' Reset for each invoice, so one patient's health number cannot carry over to
                    ' the next invoice.
                    strHealthNo = ""
                    ' For each id row, the last LocalGuid type sets the patient identifier, and a
                    ' HealthNo type sets both the health number and the invoice's Version.
                    For Each objPatientID In objAppointment.GetChildRows(objAppointmentChildRelationApp)
                        For Each objRetPatientIDType In objPatientID.GetChildRows(objAppointmentChildRelationPatientId)
                            If objRetPatientIDType.Code = "LocalGuid" Then
                                objRetPatientID.Identifier = objPatientID.Identifier
                            End If
                            If objRetPatientIDType.Code = "HealthNo" Then
                                objRetInvoice.Version = objPatientID.Version
                                strHealthNo = objPatientID.Identifier
                            End If
                        Next
                    Next
                    ' The id type row is LocalGuid even when no LocalGuid id was found and the
                    ' identifier is still unset.
                    objRetPatientIDCode = objInvoiceDataSet.PatientIDTypes.NewPatientIDType
                    objRetPatientIDCode.SetParentRow(objRetPatientID)
                    objInvoiceDataSet.PatientIDTypes.AddPatientIDType(objRetPatientIDCode)
                    objRetPatientIDCode.Code = "LocalGuid"
                    objRetPatientIDCode.CodeTable = "PATIENTIDTYPE"

                    ' The appointment's HealthNo id and name go on the bill as the Bill window writes them; the bill's
                    ' patient, written without a birth date, gets the patient's at the server.
                    Invoice.AddHealthNo(objInvoiceDataSet, objRetPatient, strHealthNo)
                    ' One name row per invoice; when there are several appointment name rows, the
                    ' last one wins.
                    objRetPatientName = objInvoiceDataSet.PatientNames.NewPatientName
                    objRetPatientName.SetParentRow(objRetPatient)
                    objInvoiceDataSet.PatientNames.AddPatientName(objRetPatientName)
                    For Each objAppointmentName In objAppointment.GetChildRows(mobjAppointmentsDataSet.Appointments.ChildRelations(3))
                        objRetPatientName.LastName = objAppointmentName.LastName
                        objRetPatientName.FirstName = objAppointmentName.FirstName
                    Next

                    ' Patient ids and role ids get the same site namespace as the invoice number.
                    objRetPatientIDNameSpace = objInvoiceDataSet.PatientSites.NewPatientSite
                    objRetPatientIDNameSpace.SetParentRow(objRetPatientID)
                    objInvoiceDataSet.PatientSites.AddPatientSite(objRetPatientIDNameSpace)
                    Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                        objRetPatientIDNameSpace._NameSpace = CStr(objKey.GetValue("SiteNo"))
                    End Using

                    ' The role comes from the main toolbar's provider, which the earlier check
                    ' matched by first RoleID with the Appts. toolbar's provider.
                    objRetRole = objInvoiceDataSet.Roles.NewRole
                    objRetRole.SetParentRow(objRetInvoice)
                    objInvoiceDataSet.Roles.AddRole(objRetRole)
                    objRetRoleID = objInvoiceDataSet.RoleIDs.NewRoleID
                    objRetRoleID.SetParentRow(objRetRole)
                    objInvoiceDataSet.RoleIDs.AddRoleID(objRetRoleID)
                    ' The loops overwrite one row each, so the last RoleID and the last RoleType
                    ' are the ones kept.
                    For Each objProviderDataSetRoleId In HeroApplication.Provider.RoleIDs
                        objRetRoleID.Identifier = objProviderDataSetRoleId.Identifier
                        objRetRoleID.SubIdentifier = objProviderDataSetRoleId.SubIdentifier
                    Next
                    objRetRoleType = objInvoiceDataSet.RoleTypes.NewRoleType()
                    objRetRoleType.SetParentRow(objRetRole)
                    objInvoiceDataSet.RoleTypes.AddRoleType(objRetRoleType)
                    For Each objProviderDataSetRoleType In HeroApplication.Provider.RoleTypes
                        objRetRoleType.Code = objProviderDataSetRoleType.Code
                        objRetRoleType.CodeTable = "ROLETYPE"
                    Next
                    ' The bill shows its provider by the name of the main toolbar's provider.
                    objRetRoleName = objInvoiceDataSet.RoleNames.NewRoleName
                    objRetRoleName.SetParentRow(objRetRole)
                    objInvoiceDataSet.RoleNames.AddRoleName(objRetRoleName)
                    For Each objProviderName In HeroApplication.Provider.Names
                        objRetRoleName.LastName = objProviderName.LastName
                        objRetRoleName.FirstName = objProviderName.FirstName
                    Next

                    objRetRoleIDNameSpace = objInvoiceDataSet.RoleSites.NewRoleSite
                    objRetRoleIDNameSpace.SetParentRow(objRetRole)
                    objInvoiceDataSet.RoleSites.AddRoleSite(objRetRoleIDNameSpace)
                    Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                        objRetRoleIDNameSpace._NameSpace = CStr(objKey.GetValue("SiteNo"))
                    End Using

                    ' Every invoice made here is of type HCP.
                    objRetType = objInvoiceDataSet.Types.NewType
                    objRetType.SetParentRow(objRetInvoice)
                    objInvoiceDataSet.Types.AddType(objRetType)
                    objRetType.Code = "HCP"
                    objRetType.CodeTable = "INVOICETYPE"

                    ' Incomplete is the site status the confirmation message promises.
                    objRetSiteStatus = objInvoiceDataSet.SiteStatuses.NewSiteStatus
                    objRetSiteStatus.SetParentRow(objRetInvoice)
                    objInvoiceDataSet.SiteStatuses.AddSiteStatus(objRetSiteStatus)
                    objRetSiteStatus.Code = "Incomplete"
                    objRetSiteStatus.CodeTable = "SITESTATUS"
                End If
            Next
        Next
        ' When no appointment qualified, nothing is sent and the function returns False.
        If intCount <> 0 Then
            WaitCursor(True)
            WriteExecute(HeroClass.Proxy.ExecuteInfo.enuAction.Save, objInvoiceDataSet, ParentForm, Nothing, objInvoiceDataSet, False, Nothing, 10, False, 0, Nothing, False)
            WaitCursor(False)
            ' The Add notification is raised only after a save.
            Notify(Notification.enuAction.Add, Nothing, Nothing)
            Bill = True
        End If

    End Function

    ''' <summary>
    ''' Per-user flag read from the form-layout key; when the value is absent the property keeps its
    ''' default, False. When True, the grid reads no schedules and shows only appointment rows; the
    ''' report path ignores it.
    ''' </summary>
    Private Shared ReadOnly Property NoSlot() As Boolean
        Get
            'Record existance without default
            Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
                If Not objKey.GetValue("NoSlot") Is Nothing Then
                    NoSlot = CBool(objKey.GetValue("NoSlot"))
                End If
            End Using
        End Get
    End Property

    ''' <summary>
    ''' CreateSubKey opens the per-user key, or creates it if missing, under a path that includes
    ''' HeroClass.Proxy.User. The caller must dispose the key, as every Using block here does.
    ''' </summary>
    Private Shared ReadOnly Property RegistryKey() As Microsoft.Win32.RegistryKey
        Get
            RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\FormLayout\" & HeroClass.Proxy.User & "\DayView")

        End Get
    End Property

    ''' <summary>
    ''' Opens the machine-wide key read-only; callers read only SiteNo from it and dispose the key
    ''' afterwards.
    ''' </summary>
    Private Shared ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            RegistryKeyLocalMachine = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")

        End Get
    End Property

    ''' <summary>
    ''' Closes an appointment once a bill has been made for it. It takes the provider's last RoleID
    ''' identifier and the identifier of the invoice's last role whose type is not REF. Only when
    ''' the two differ does it write a Closed status, or Closed/N.S. when the appointment's last
    ''' status is No Show, and then refresh the Appointments form.
    ''' </summary>
    Public Shared Sub CloseAppointment( _
    ByVal objFindProviderDataSet As ProviderDataSet _
    , ByVal objFindAppointmentsDataSet As AppointmentsDataSet _
    , ByVal objFindAppointment As AppointmentsDataSet.Appointment _
    , ByVal objAppointments As Appointments _
    , ByVal objFindInvoiceDataSet As InvoiceDataSet _
    )

        Dim objProviderDataSetRoleId As ProviderDataSet.RoleID
        Dim strProviderRoleIdentifier As String = Nothing
        Dim objInvoiceDataSetRole As InvoiceDataSet.Role
        Dim objChildRelationRoleID As DataRelation
        Dim objChildRelationRoleType As DataRelation
        Dim strRoleIdentifier As String = Nothing
        Dim objInvoiceDataSetRoleType As InvoiceDataSet.RoleType
        Dim objInvoiceDataSetRoleId As InvoiceDataSet.RoleID

        'Get Selected Provider RoleId.Identifier
        For Each objProviderDataSetRoleId In objFindProviderDataSet.RoleIDs
            strProviderRoleIdentifier = objProviderDataSetRoleId.Identifier
        Next
        ' On the invoice's Roles table, relation 0 leads to RoleIDs and relation 1 to RoleTypes.
        objChildRelationRoleID = objFindInvoiceDataSet.Roles.ChildRelations(0)
        objChildRelationRoleType = objFindInvoiceDataSet.Roles.ChildRelations(1)
        For Each objInvoiceDataSetRole In objFindInvoiceDataSet.Roles
            For Each objInvoiceDataSetRoleType In objInvoiceDataSetRole.GetChildRows(objChildRelationRoleType)
                ' Roles typed REF are skipped; among the others, the last id of the last
                ' qualifying type row wins.
                If objInvoiceDataSetRoleType.Code <> "REF" Then
                    For Each objInvoiceDataSetRoleId In objInvoiceDataSetRole.GetChildRows(objChildRelationRoleID)
                        strRoleIdentifier = objInvoiceDataSetRoleId.Identifier
                    Next
                End If
            Next
        Next

        ' VB string comparison treats Nothing as an empty string, so when neither side has an
        ' identifier they count as equal and nothing is written.
        If strProviderRoleIdentifier <> strRoleIdentifier Then
            Dim objAppointmentsDataSet As AppointmentDataSet
            Dim objAppointmentsDataSetAppointment As AppointmentDataSet.Appointment
            Dim objAppointmentsDataSetAppointmentNo As AppointmentDataSet.AppointmentNo
            Dim objAppointmentsDataSetFindAppointmentsDataSetAppointmentNo As AppointmentsDataSet.AppointmentNo
            Dim objChildRelationAppointmentNo As DataRelation
            Dim objChildRelationStatusNo As DataRelation
            Dim objAppointmentsDataSetStatusNo As AppointmentDataSet.Status
            Dim objAppointmentsDataSetFindAppointmentsDataSetStatus As AppointmentsDataSet.Status

            ' The request holds only the appointment's location, its number with site, and the new
            ' status.
            objAppointmentsDataSet = New AppointmentDataSet
            objAppointmentsDataSet.EnforceConstraints = False
            objAppointmentsDataSetAppointment = objAppointmentsDataSet.Appointments.NewAppointment
            objAppointmentsDataSet.Appointments.AddAppointment(objAppointmentsDataSetAppointment)
            objAppointmentsDataSetAppointment.Location = objFindAppointment.Location
            objAppointmentsDataSetAppointmentNo = objAppointmentsDataSet.AppointmentNos.NewAppointmentNo
            objAppointmentsDataSetAppointmentNo.SetParentRow(objAppointmentsDataSetAppointment)
            objAppointmentsDataSet.AppointmentNos.AddAppointmentNo(objAppointmentsDataSetAppointmentNo)
            objChildRelationAppointmentNo = objFindAppointmentsDataSet.Appointments.ChildRelations(0)
            ' Copies the last AppointmentNo identifier of the found appointment.
            For Each objAppointmentsDataSetFindAppointmentsDataSetAppointmentNo In objFindAppointment.GetChildRows(objChildRelationAppointmentNo)
                objAppointmentsDataSetAppointmentNo.Identifier = objAppointmentsDataSetFindAppointmentsDataSetAppointmentNo.Identifier
            Next
            With objAppointmentsDataSet
                Dim objAppointmentsDataSetSite As AppointmentDataSet.Site

                objAppointmentsDataSetSite = .Sites.NewSite
                objAppointmentsDataSetSite.SetParentRow(objAppointmentsDataSetAppointmentNo)
                .Sites.AddSite(objAppointmentsDataSetSite)
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                    objAppointmentsDataSetSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
                End Using
                objAppointmentsDataSetSite.Universe = "SITENO"
            End With
            Dim blnNoShowCancelled As Boolean
            objChildRelationStatusNo = objFindAppointmentsDataSet.Appointments.ChildRelations(7)
            ' Only the last status row decides, so a No Show followed by another status closes as
            ' plain Closed.
            For Each objAppointmentsDataSetFindAppointmentsDataSetStatus In objFindAppointment.GetChildRows(objChildRelationStatusNo)
                blnNoShowCancelled = (objAppointmentsDataSetFindAppointmentsDataSetStatus.Code = "No Show")
            Next
            With objAppointmentsDataSet
                objAppointmentsDataSetStatusNo = .Statuses.NewStatus
                objAppointmentsDataSetStatusNo.SetParentRow(objAppointmentsDataSetAppointment)
                .Statuses.AddStatus(objAppointmentsDataSetStatusNo)
                objAppointmentsDataSetStatusNo.Code = CStr(IIf(blnNoShowCancelled, "Closed/N.S.", "Closed"))
                objAppointmentsDataSetStatusNo.CodeTable = "APPTSTATUS"
            End With
            ' No owner form is passed, because this shared method has none.
            WriteExecute(HeroClass.Proxy.ExecuteInfo.enuAction.SaveCloseAppointment, objAppointmentsDataSet, Nothing, Nothing, objAppointmentsDataSet, False, Nothing, OperationEnum.Update, False, 0, Nothing, False)
            ' A failed refresh is ignored, so that a close already written is not reported as an
            ' error; this also covers objAppointments being Nothing.
            Try
                CType(objAppointments, IRecord).Refresh()
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills objSlots and replaces objRetAppointmentsDataSet for the dates from dtmBegDate up to
    ''' dtmEndDate, which callers pass as the day after the last date. It changes
    ''' objProviderDataSet, which is why callers hand in a Copy. Schedules are read unless NoSlot is
    ''' set and blnOnScheduleDay is False.
    ''' </summary>
    Private Shared Sub ReadScheduleAndAppointments( _
      ByVal objProviderDataSet As ProviderDataSet _
    , ByVal blnBillable As Boolean _
    , ByVal dtmBegDate As Date _
    , ByVal dtmEndDate As Date _
    , ByVal objSlots As Collections.SortedList _
    , ByRef objRetAppointmentsDataSet As AppointmentsDataSet _
    , Optional ByVal blnOnScheduleDay As Boolean = False _
    )
        Dim objFindProviderDataSet As ProviderDataSet
        Dim objProviderDataSetDateRange As ProviderDataSet.DateRange

        ' Constraints are turned off on the caller's copy so that DateRange rows can be attached
        ' to each role.
        objProviderDataSet.EnforceConstraints = False
        ' Assumes at least one Providers row; the copy must come from a provider dataset that has
        ' one.
        objProviderDataSet.Providers(0).ModifyRead = "Schedule"

        'DateRanges in all roles for Appointment Read proc...
        For Each objProviderDataSetRole As ProviderDataSet.Role In objProviderDataSet.Roles
            ' Each role gets the same date range, which the appointment read uses.
            objProviderDataSetDateRange = objProviderDataSet.DateRanges.NewDateRange
            objProviderDataSetDateRange.SetParentRow(objProviderDataSetRole)
            objProviderDataSet.DateRanges.AddDateRange(objProviderDataSetDateRange)
            objProviderDataSetDateRange.BegDate = dtmBegDate
            objProviderDataSetDateRange.EndDate = dtmEndDate
        Next

        'Read appointments
        objRetAppointmentsDataSet = CType(ReadExecute( _
          False _
        , 1003 _
        , Appointments.Datas(objProviderDataSet, blnBillable, dtmBegDate, dtmEndDate, "") _
        , 1003 _
        , HeroClass.Proxy.ExecuteInfo.enuFormat.Data _
        , "" _
        , "" _
        ), AppointmentsDataSet)

        'Read schedules
        objFindProviderDataSet = New ProviderDataSet
        ' When schedules are skipped, objFindProviderDataSet stays empty. SlotsLoad then finds no
        ' Schedules, and every appointment becomes its own gap row.
        If blnOnScheduleDay = True Or NoSlot = False Then
            objFindProviderDataSet = CType(ReadExecute( _
              False _
            , 13 _
            , objProviderDataSet _
            , 13 _
            , HeroClass.Proxy.ExecuteInfo.enuFormat.Data _
            , "" _
            , "" _
            ), ProviderDataSet)
        End If
        ' Runs after both reads, since slots need schedules and appointments together.
        SlotsLoad(objFindProviderDataSet, objRetAppointmentsDataSet, objSlots)

    End Sub

    ''' <summary>
    ''' Builds slots in four passes: cut each schedule into Duration-minute slots; trim each slot so
    ''' it ends where the next one starts; place each appointment in every slot it overlaps, adding
    ''' minutes used, or in a new gap row if it starts in no slot; and finally move cancelled
    ''' appointments to the end of each slot's list.
    ''' </summary>
    Private Shared Sub SlotsLoad( _
      ByVal objProviderDataSet As ProviderDataSet _
    , ByVal objAppointmentsDataSet As AppointmentsDataSet _
    , ByVal objSlots As Collections.SortedList _
    )

        Dim intCnt As Integer
        Dim objAppointment As AppointmentsDataSet.Appointment
        ' Schedules relation 0 leads to each schedule's type rows.
        Dim objChildRelationSchedType As DataRelation = objProviderDataSet.Schedules.ChildRelations(0)
        Dim objSlot, objSlotLast As Slot
        Dim objAppointmentsDataSetStatus As AppointmentsDataSet.Status
        ' Appointments relation 7 leads to status rows; an appointment counts as cancelled only if
        ' its last status row is Cancelled.
        Dim objChildRelationScheduleAppointment As DataRelation = objAppointmentsDataSet.Appointments.ChildRelations(7)
        Dim dtmDateRun As Date
        Dim objProviderDataSetType As ProviderDataSet.ScheduleType
        Dim intOffMinuteNext, intOffMinute As Integer
        Dim blnCanceled, blnAddedToList As Boolean
        Dim intOffSetKey As Integer
        Dim objSlotAdj As Slot
        Dim arySlotAppointments As ArrayList

        'Layout empty slots in dayview
        For Each objProviderDataSetSchedule As ProviderDataSet.Schedule In objProviderDataSet.Schedules
            ' Cuts the schedule from BegDate to EndDate in steps of Duration; a schedule from 9:00
            ' to 10:00 with Duration 15 gives slots at 9:00, 9:15, 9:30 and 9:45.
            dtmDateRun = objProviderDataSetSchedule.BegDate
            Do While dtmDateRun < objProviderDataSetSchedule.EndDate
                ' objSlot._Date, e.g., 5/20/2004 - .Duration, e.g., 2, is done at end of loop below.
                objSlot = New Slot(dtmDateRun)
                objSlot.Blocked = objProviderDataSetSchedule.Blocked
                objSlot.DefaultDuration = objProviderDataSetSchedule.DefaultDuration
                objSlot.Duration = objProviderDataSetSchedule.Duration
                objSlot.OverBook = objProviderDataSetSchedule.OverBook
                objSlot.Description = objProviderDataSetSchedule.Description
                ' The last type row sets the code, description and colour; Data2 is read as an
                ' ARGB integer.
                For Each objProviderDataSetType In objProviderDataSetSchedule.GetChildRows(objChildRelationSchedType)
                    objSlot.TypeCode = objProviderDataSetType.Code
                    objSlot.TypeDescription = objProviderDataSetType.Description
                    objSlot.Color = System.Drawing.Color.FromArgb(objProviderDataSetType.Data2)
                Next
                'Multiple Schedule records can exist with the same _Date & Duration but
                'with different starting times. This may occur before, during, and or after
                'pre-existing Schedule record(s). Doing this provides greater flexibility
                'in modification and implementation of offices & vacations, etc.
                objSlots(objSlot.Key) = objSlot
                dtmDateRun = dtmDateRun.AddMinutes(objProviderDataSetSchedule.Duration)
            Loop
        Next
        ' Shortens each slot to the gap before the next slot in key order. For example, a
        ' 30-minute slot at 9:00 followed by a slot at 9:15 becomes 15 minutes, so overlapping
        ' schedules do not hand out the same minutes twice.
        For intCnt = 0 To objSlots.Count - 1
            objSlot = CType(objSlots.GetByIndex(intCnt), Slot)
            If Not objSlotLast Is Nothing Then
                ' Days times 1440 plus hours times 60 plus minutes is the whole-minute length of
                ' the gap; seconds are dropped.
                intOffMinuteNext = objSlot._Date.Subtract(objSlotLast._Date).Days * 1440 _
                 + objSlot._Date.Subtract(objSlotLast._Date).Hours * 60 _
                 + objSlot._Date.Subtract(objSlotLast._Date).Minutes
                objSlotLast.Duration = CInt(IIf(intOffMinuteNext < objSlotLast.Duration, intOffMinuteNext, objSlotLast.Duration))
            End If
            objSlotLast = objSlot
        Next

        'Layout first appointments record in slot
        For Each objAppointment In objAppointmentsDataSet.Appointments
            ' Only the last status row counts as the cancelled flag.
            blnCanceled = False
            For Each objAppointmentsDataSetStatus In objAppointment.GetChildRows(objChildRelationScheduleAppointment)
                blnCanceled = (objAppointmentsDataSetStatus.Code = "Cancelled")
            Next

            blnAddedToList = False
            For intCnt = 0 To objSlots.Count - 1
                ' intOffMinute here is BegDate minus EndDate in minutes: negative for a normal
                ' appointment and 0 for a zero-length one, which the overlap test below uses.
                intOffMinute = objAppointment.BegDate.Subtract(objAppointment.EndDate).Days * 1440 _
                    + objAppointment.BegDate.Subtract(objAppointment.EndDate).Hours * 60 _
                    + objAppointment.BegDate.Subtract(objAppointment.EndDate).Minutes
                objSlot = CType(objSlots.GetByIndex(intCnt), Slot)
                ' Marks an appointment that starts inside some slot's half-open span. Gap rows
                ' have Duration 0 and never match, so they keep exactly one appointment.
                If blnAddedToList = False AndAlso _
                objAppointment.BegDate >= objSlot._Date And _
                objAppointment.BegDate < objSlot._Date.AddMinutes(objSlot.Duration) Then
                    blnAddedToList = True
                End If
                ' Adds the appointment to every slot it overlaps: the slot has length, the
                ' appointment ends after the slot starts (or, if zero-length, ends exactly at its
                ' start), and it begins before the slot ends. For example, 9:10 to 9:40 lands in
                ' the 15-minute slots at 9:00, 9:15 and 9:30.
                If objSlot.Duration <> 0 _
                  AndAlso (objAppointment.EndDate > objSlot._Date _
                  Or intOffMinute = 0 AndAlso objAppointment.EndDate >= objSlot._Date) _
                  AndAlso objAppointment.BegDate < objSlot._Date.AddMinutes(objSlot.Duration) Then
                    objSlot.Appointments.Add(objAppointment)
                    If Not blnCanceled Then
                        ' Minutes used are the slot length minus the uncovered minutes at the
                        ' front and back. For 9:10 to 9:40, the 9:00 slot gets 15 - 10 = 5, the
                        ' 9:15 slot 15, and the 9:30 slot 15 - 5 = 10, which totals 30.
                        objSlot.DurationUsed += objSlot.Duration
                        If objAppointment.BegDate > objSlot._Date Then
                            objSlot.DurationUsed -= (objAppointment.BegDate.Subtract(objSlot._Date).Days * 1440 _
                              + objAppointment.BegDate.Subtract(objSlot._Date).Hours * 60 _
                              + objAppointment.BegDate.Subtract(objSlot._Date).Minutes)
                        End If
                        If objAppointment.EndDate < objSlot._Date.AddMinutes(objSlot.Duration) Then
                            objSlot.DurationUsed -= (objSlot._Date.AddMinutes(objSlot.Duration).Subtract(objAppointment.EndDate).Days * 1440 _
                              + objSlot._Date.AddMinutes(objSlot.Duration).Subtract(objAppointment.EndDate).Hours * 60 _
                              + objSlot._Date.AddMinutes(objSlot.Duration).Subtract(objAppointment.EndDate).Minutes)
                        End If
                    End If
                End If
            Next
            'Add time gap open space as appointment with zero time to
            'list for display in dayview.
            If Not blnAddedToList Then
                ' The gap row starts at the appointment's BegDate and has Duration 0, so it takes
                ' no further appointments and shows no Open minutes.
                objSlotAdj = New Slot(objAppointment.BegDate)
                ' Add, unlike the indexer, throws on a duplicate key; intOffSetKey grows by one
                ' for each appointment, so gap keys within one call differ.
                objSlots.Add(objSlotAdj.Key(intOffSetKey), objSlotAdj)
                objSlotAdj.Appointments.Add(objAppointment)
            End If
            intOffSetKey += 1
        Next

        'Move all cancelled appointments to end of appointment list for each slot
        For intCnt = 0 To objSlots.Count - 1
            objSlot = CType(objSlots.GetByIndex(intCnt), Slot)
            arySlotAppointments = objSlot.Appointments
            objSlot.Appointments = New ArrayList
            'Load not-cancelled (as above, only the last status row counts and none is not cancelled)
            For Each objAppointment In arySlotAppointments
                blnCanceled = False
                For Each objAppointmentsDataSetStatus In objAppointment.GetChildRows(objChildRelationScheduleAppointment)
                    blnCanceled = (objAppointmentsDataSetStatus.Code = "Cancelled")
                Next
                If Not blnCanceled Then
                    objSlot.Appointments.Add(objAppointment)
                End If
            Next
            'Load cancelled
            For Each objAppointment In arySlotAppointments
                blnCanceled = False
                For Each objAppointmentsDataSetStatus In objAppointment.GetChildRows(objChildRelationScheduleAppointment)
                    blnCanceled = (objAppointmentsDataSetStatus.Code = "Cancelled")
                Next
                If blnCanceled Then
                    objSlot.Appointments.Add(objAppointment)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Passes straight through to the grid control.
    ''' </summary>
    Public Sub Reset()
        ctlGrid.Reset()
    End Sub

    ''' <summary>
    ''' Column positions in the full layout, with seven columns per appointment group from Patient1
    ''' at 9. With NoPersonal each group has only three columns, so only the first nine members and
    ''' Patient1 apply in both layouts; other positions are worked out as 9 plus PatientOffset times
    ''' the group.
    ''' </summary>
    Private Enum ColumnIndex
        Time = 0
        TypeCode = 1
        TypeDescription = 2
        Blocked = 3
        Open = 4
        Count = 5
        DefaultDuration = 6
        OverBook = 7
        Description = 8
        Patient1 = 9
        PatientStatus1 = 10
        Duration1 = 11
        Status1 = 12
        Priority1 = 13
        Location1 = 14
        Re1 = 15
        Patient2 = 16
        PatientStatus2 = 17
        Duration2 = 18
        Status2 = 19
        Priority2 = 20
        Location2 = 21
        Re2 = 22
        Patient3 = 23
        PatientStatus3 = 24
        Duration3 = 25
        Status3 = 26
        Priority3 = 27
        Location3 = 28
        Re3 = 29
        Patient4 = 30
        PatientStatus4 = 31
        Duration4 = 32
        Status4 = 33
        Priority4 = 34
        Location4 = 35
        Re4 = 36
        Patient5 = 37
        PatientStatus5 = 38
        Duration5 = 39
        Status5 = 40
        Priority5 = 41
        Location5 = 42
        Re5 = 43
        Patient6 = 44
        PatientStatus6 = 45
        Duration6 = 46
        Status6 = 47
        Priority6 = 48
        Location6 = 49
        Re6 = 50
        Patient7 = 51
        PatientStatus7 = 52
        Duration7 = 53
        Status7 = 54
        Priority7 = 55
        Location7 = 56
        Re7 = 57
        Patient8 = 58
        PatientStatus8 = 59
        Duration8 = 60
        Status8 = 61
        Priority8 = 62
        Location8 = 63
        Re8 = 64
    End Enum

    ''' <summary>
    ''' Per-user flag; missing means False. When True, the Status, Priority, Location and Re columns
    ''' are left out of every group, and DataLoad writes none of them.
    ''' </summary>
    Private ReadOnly Property NoPersonal() As Boolean
        Get
            Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
                If objKey.GetValue("NoPersonal") Is Nothing Then
                    NoPersonal = False
                Else
                    NoPersonal = CBool(objKey.GetValue("NoPersonal"))
                End If
            End Using
        End Get
    End Property

    Private ReadOnly Property PatientOffset() As Integer
        Get
            ' Number of columns per appointment group: 3 with NoPersonal, otherwise 7. With 7, the
            ' third appointment starts at 9 + 2 * 7 = 23, which is Patient3.
            PatientOffset = CInt(IIf(NoPersonal, 3, 7))
        End Get
    End Property

    ''' <summary>
    ''' Adds a Location column whose lookup uses the APPTLOCATION code table; intColumnCode is the
    ''' column's own index and goes into ColumnDescription.
    ''' </summary>
    Private Sub BuildLayoutLocation(ByVal intColumnCode As Integer, ByVal strText As String)
        Dim objLookUpInfo As New HeroControl.LookUpInfo

        objLookUpInfo.ColumnDescription = intColumnCode
        objLookUpInfo.Name = "Location"
        objLookUpInfo.Wild = True
        objLookUpInfo.CodeTable = "APPTLOCATION"
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Location", strText, 70, 0, False, True, False, True, False, objLookUpInfo))

    End Sub

    ''' <summary>
    ''' Adds a Status column whose lookup list is fixed: pairs of code and description, with a comma
    ''' between the two and a vertical bar between pairs. The codes include Cancelled, Completed,
    ''' Closed and No Show, which this file tests for elsewhere.
    ''' </summary>
    Private Sub BuildLayoutStatus( _
      ByVal intColumnCode As Integer _
    , ByVal strText As String _
    , ByVal blnHide As Boolean _
    )
        Dim objLookUpInfo As New HeroControl.LookUpInfo

        ' intColumnCode is the status column's own index, 12 + 7 times the group, used for both
        ' code and search.
        objLookUpInfo.ColumnCode = intColumnCode
        objLookUpInfo.ColumnSearch = intColumnCode
        objLookUpInfo.Data = _
            "Arrived,Patient arrived|" _
             & "Cancelled,Appointment cancelled|" _
             & "Closed,Create bill & close|" _
             & "Completed,Completed (Can auto-bill)|" _
             & "Confirmed,Appointment confirmed|" _
             & "Examining,Patient in exam-room|" _
             & "No Show,Patient did not attend|" _
             & "Reschedule,Reschedule appointment|" _
             & "To Confirm,Still to confirm"

        objLookUpInfo.Name = "LookUp Status"
        objLookUpInfo.Height = 234
        objLookUpInfo.Width = 225
        objLookUpInfo.WidthCode = 70
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Status", strText, 62, 0, False, blnHide, False, True, False, objLookUpInfo))

    End Sub

    ''' <summary>
    ''' The control must sit on an Appointments form, or the cast throws. The DataSet setter exits
    ''' while mobjAppointments is Nothing, so a set before Load is harmless.
    ''' </summary>
    Private Sub DayView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mobjAppointments = CType(ParentForm, Appointments)

        mobjSlots = New Collections.SortedList
    End Sub

    ''' <summary>
    ''' Adds the appointment count in brackets to the parent's caption when it is not zero; 12
    ''' appointments give the caption followed by " (12)".
    ''' </summary>
    Private Sub DisplayCaption()
        ParentForm.Text = mobjAppointments.Caption & CStr(IIf(mintCntTotal <> 0, " (" & CStr(mintCntTotal) & ")", ""))

    End Sub

    ''' <summary>
    ''' Forwards scrolling to the parent form.
    ''' </summary>
    Private Sub ctlGrid_AfterScroll() Handles ctlGrid.AfterScroll
        mobjAppointments.AfterScroll()
    End Sub

    ''' <summary>
    ''' Columns are added in ColumnIndex order, and each group adds 3 or 7 columns to match
    ''' PatientOffset. Adding, removing or reordering a column shifts every hard-coded index in
    ''' DataLoad and PostDE. For groups three to eight, the positional argument that
    ''' BuildLayoutStatus fills from blnHide is True.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout

        'BuildLayoutMain
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Time, "Time", Nothing, 0, 0))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Type", Nothing, 40, 0))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Type Description", Nothing, 80, 0, , True))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Boolean, "B", "Blocked"))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Numeric, "O.", "Open (Minutes)", 20, 0))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Numeric, "#", "# of Appointments", 12, 0))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Numeric, "Def.", "Default Duration", 30, 3, , True))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Numeric, "O.B. %", "OverBook % Warning", 30, 3, , True))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Description", Nothing, 80, 0, , True))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Patient # 1", Nothing, 115, 0))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "EC", "Patient Status # 1", 19, 0, False, True))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Numeric, "Dur.", "Duration # 1", 30, 0))
        ' These four extra columns per group exist only when NoPersonal is False, the same test
        ' PatientOffset uses.
        If NoPersonal = False Then
            ' The indexes passed, 12 and 14, equal Status1 and Location1; later groups pass 12 and
            ' 14 plus 7 times the group.
            BuildLayoutStatus(12, "Status # 1", False)
            ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Priority", "Priority # 1", 40, 0, False, True))
            BuildLayoutLocation(14, "Location # 1")
            ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Re", "Re # 1", 70, 0, False, True))
        End If

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Patient # 2", Nothing, 115, 0))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "EC", "Patient Status # 2", 19, 0, False, True))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Numeric, "Dur.", "Duration # 2", 30, 0))
        If NoPersonal = False Then
            BuildLayoutStatus(19, "Status # 2", False)
            ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Priority", "Priority # 2", 40, 0, False, True))
            BuildLayoutLocation(21, "Location # 2")
            ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Re", "Re # 2", 70, 0, False, True))
        End If

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Patient # 3", Nothing, 115, 0, False, True))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "EC", "Patient Status # 3", 19, 0, False, True))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Numeric, "Dur.", "Duration # 3", 30, 0, False, True))
        If NoPersonal = False Then
            BuildLayoutStatus(26, "Status # 3", True)
            ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Priority", "Priority # 3", 40, 0, False, True))
            BuildLayoutLocation(28, "Location # 3")
            ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Re", "Re # 3", 70, 0, False, True))
        End If

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Patient # 4", Nothing, 115, 0, False, True))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "EC", "Patient Status # 4", 19, 0, False, True))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Numeric, "Dur.", "Duration # 4", 30, 0, False, True))
        If NoPersonal = False Then
            BuildLayoutStatus(33, "Status # 4", True)
            ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Priority", "Priority # 4", 40, 0, False, True))
            BuildLayoutLocation(35, "Location # 4")
            ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Re", "Re # 4", 70, 0, False, True))
        End If

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Patient # 5", Nothing, 115, 0, False, True))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "EC", "Patient Status # 5", 19, 0, False, True))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Numeric, "Dur.", "Duration # 5", 30, 0, False, True))
        If NoPersonal = False Then
            BuildLayoutStatus(40, "Status # 5", True)
            ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Priority", "Priority # 5", 40, 0, False, True))
            BuildLayoutLocation(42, "Location # 5")
            ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Re", "Re # 5", 70, 0, False, True))
        End If

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Patient # 6", Nothing, 115, 0, False, True))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "EC", "Patient Status # 6", 19, 0, False, True))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Numeric, "Dur.", "Duration # 6", 30, 0, False, True))
        If NoPersonal = False Then
            BuildLayoutStatus(47, "Status # 6", True)
            ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Priority", "Priority # 6", 40, 0, False, True))
            BuildLayoutLocation(49, "Location # 6")
            ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Re", "Re # 6", 70, 0, False, True))
        End If

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Patient # 7", Nothing, 115, 0, False, True))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "EC", "Patient Status # 7", 19, 0, False, True))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Numeric, "Dur.", "Duration # 7", 30, 0, False, True))
        If NoPersonal = False Then
            BuildLayoutStatus(54, "Status # 7", True)
            ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Priority", "Priority # 7", 40, 0, False, True))
            BuildLayoutLocation(56, "Location # 7")
            ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Re", "Re # 7", 70, 0, False, True))
        End If

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Patient # 8", Nothing, 115, 0, False, True))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "EC", "Patient Status # 8", 19, 0, False, True))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Numeric, "Dur.", "Duration # 8", 30, 0, False, True))
        If NoPersonal = False Then
            BuildLayoutStatus(61, "Status # 8", True)
            ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Priority", "Priority # 8", 40, 0, False, True))
            BuildLayoutLocation(63, "Location # 8")
            ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alphanumeric, "Re", "Re # 8", 70, 0, False, True))
        End If

    End Sub

    ''' <summary>
    ''' The grid's caption is the control's Name.
    ''' </summary>
    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Name
    End Sub

    ''' <summary>
    ''' Writes every slot into its row. The first columns carry the slot's time, type, blocked flag,
    ''' open minutes, count, default duration, overbook and description. Up to eight groups of
    ''' appointment columns follow, with their patient, patient status, duration and, unless
    ''' NoPersonal, status, priority, location and Re. ctlGrid.Color is set before the Item writes
    ''' it should colour and cleared after each row. The caption is updated at the end.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intOffMinute As Integer
        Dim objAppointment As AppointmentsDataSet.Appointment
        Dim objChildRelationPatientID As DataRelation
        Dim objChildRelationPatientName As DataRelation
        Dim objChildRelationStatus, objChildRelationPriority As DataRelation
        Dim objChildRelationPatientStatus, objChildRelationType As DataRelation
        Dim objSlot As Slot
        Dim objAppointmentsDataSetStatus As AppointmentsDataSet.Status
        Dim blnStatus As Boolean
        Dim strStatus As String
        Dim strPriority, strPatientId As String
        Dim objPriority As AppointmentsDataSet.Priority
        Dim objAppointmentsDataSetType As AppointmentsDataSet.Type
        Dim objPatientID As AppointmentsDataSet.PatientID
        Dim strType As String
        Dim objColor As Color
        Dim objColorNone As Color
        Dim objAppointmentPatientStatus As AppointmentsDataSet.PatientStatus
        Dim objPatientName As AppointmentsDataSet.PatientName
        Dim intCnt As Integer
        Dim intPatientCount As Integer
        Dim intSlotCount As Integer
        Dim intCount As Integer
        Dim intOpen As Integer

        mintCntTotal = 0
        ' The same relation indexes used elsewhere; PatientIDs relation 1 leads to patient status
        ' rows, Appointments 9 to types.
        objChildRelationPatientID = mobjAppointmentsDataSet.Appointments.ChildRelations(2)
        objChildRelationPatientName = mobjAppointmentsDataSet.Appointments.ChildRelations(3)
        objChildRelationStatus = mobjAppointmentsDataSet.Appointments.ChildRelations(7)
        objChildRelationPriority = mobjAppointmentsDataSet.Appointments.ChildRelations(8)
        objChildRelationPatientStatus = mobjAppointmentsDataSet.PatientIDs.ChildRelations(1)
        objChildRelationType = mobjAppointmentsDataSet.Appointments.ChildRelations(9)
        For intSlotCount = 0 To mobjSlots.Count - 1
            ' The colour is cleared and the row repainted before it is refilled.
            ctlGrid.Color("", objColorNone)
            ctlGrid.RePaintRow(intSlotCount)
            objSlot = CType(mobjSlots.GetByIndex(intSlotCount), Slot)
            ' Per row, intCnt is the group being filled, intCount the non-cancelled appointments,
            ' and intPatientCount the patient name rows.
            intPatientCount = 0
            intCount = 0
            intCnt = 0
            For Each objAppointment In objSlot.Appointments

                blnStatus = False
                For Each objAppointmentsDataSetStatus In objAppointment.GetChildRows(objChildRelationStatus)
                    blnStatus = (objAppointmentsDataSetStatus.Code = "Cancelled")
                Next
                If Not blnStatus Then
                    intCount += 1
                End If

                ' intOffMinute here holds the column offset of the appointment's group,
                ' PatientOffset times its position, for example 7 * 2 = 14 for the third group.
                intOffMinute = PatientOffset * intCnt
                ' Stops when the group's status position would fall past the last column. In the
                ' full layout of 65 columns, the ninth appointment gives 12 + 56 = 68, so at most
                ' eight groups are filled.
                If (12 + intOffMinute) < ctlGrid.ColCount Then
                    ctlGrid.Color("", objColorNone)
                    strPriority = ""
                    For Each objPriority In objAppointment.GetChildRows(objChildRelationPriority)
                        strPriority = objPriority.Code
                    Next
                    strType = ""
                    ' FromArgb(-1) marks that no type colour was found; it is tested again after
                    ' the status cells are painted.
                    objColor = System.Drawing.Color.FromArgb(-1)
                    ' High priority takes the APPT-HIGH colour instead of the appointment type's
                    ' colour.
                    If NoPersonal = False And strPriority = "High" Then
                        strType = "Internal$APPT-HIGH"
                        objColor = HeroApplication.Color("APPT-HIGH", True)
                    Else
                        ' Otherwise the last type row gives the colour key and the ARGB colour
                        ' from Data2.
                        For Each objAppointmentsDataSetType In objAppointment.GetChildRows(objChildRelationType)
                            strType = objAppointmentsDataSetType.Code
                            objColor = System.Drawing.Color.FromArgb(objAppointmentsDataSetType.Data2)
                        Next
                    End If
                    ctlGrid.Color(strType, objColor)
                    If NoPersonal = False Then
                        ctlGrid.Item(intSlotCount, 14 + intOffMinute) = objAppointment.Location
                        ctlGrid.Item(intSlotCount, 15 + intOffMinute) = objAppointment.Description
                        For Each objAppointmentsDataSetStatus In objAppointment.GetChildRows(objChildRelationStatus)
                            ' The colour key is "APPTS-" plus the status in upper case, cut to 15
                            ' characters, so "No Show" gives "APPTS-NO SHOW" and "Reschedule"
                            ' gives "APPTS-RESCHEDUL".
                            strStatus = "APPTS-" & UCase(objAppointmentsDataSetStatus.Code)
                            If Len(strStatus) > 15 Then
                                strStatus = Mid(strStatus, 1, 15)
                            End If
                            ctlGrid.Color("Internal$" & strStatus _
                                  , HeroApplication.Color(strStatus, True))
                            ctlGrid.Item(intSlotCount, 12 + intOffMinute) = objAppointmentsDataSetStatus.Code
                        Next
                        ' Restores the type colour for the priority cell after the status colour
                        ' has been applied.
                        If (objColor.ToArgb <> -1) Then
                            ctlGrid.Color(strType, objColor)
                        End If
                        ctlGrid.Item(intSlotCount, 13 + intOffMinute) = strPriority
                    End If
                    For Each objPatientName In objAppointment.GetChildRows(objChildRelationPatientName)
                        ' Shown as last name, comma, first initial; an empty first name leaves
                        ' just the comma.
                        ctlGrid.Item(intSlotCount, 9 + intOffMinute) = objPatientName.LastName & ", " & Mid(objPatientName.FirstName, 1, 1)
                        strPatientId = ""
                        ' The patient status code is the last one found across all of the
                        ' appointment's patient ids, and is empty when there is none.
                        For Each objPatientID In objAppointment.GetChildRows(objChildRelationPatientID)
                            For Each objAppointmentPatientStatus In objPatientID.GetChildRows(objChildRelationPatientStatus)
                                strPatientId = objAppointmentPatientStatus.Code
                            Next
                        Next
                        ctlGrid.Item(intSlotCount, 10 + intOffMinute) = strPatientId
                        intPatientCount += 1
                    Next
                    ' Duration in whole minutes from BegDate to EndDate; a gap row's appointment
                    ' still shows its own length.
                    ctlGrid.Item(intSlotCount, 11 + intOffMinute) = CStr(objAppointment.EndDate.Subtract(objAppointment.BegDate).Days * 1440 _
                    + objAppointment.EndDate.Subtract(objAppointment.BegDate).Hours * 60 _
                    + objAppointment.EndDate.Subtract(objAppointment.BegDate).Minutes)
                    intCnt += 1
                Else
                    Exit For
                End If
            Next
            ' Slot columns take the slot's type colour.
            ctlGrid.Color(objSlot.TypeCode, objSlot.Color)
            ctlGrid.Item(intSlotCount, CInt(ColumnIndex.Time)) = objSlot._Date
            ctlGrid.Item(intSlotCount, CInt(ColumnIndex.TypeCode)) = objSlot.TypeCode
            ctlGrid.Item(intSlotCount, CInt(ColumnIndex.TypeDescription)) = objSlot.TypeDescription
            ' Same rule as the report: blocked, or the groups shown differ in number from the
            ' patient name rows.
            ctlGrid.Item(intSlotCount, CInt(ColumnIndex.Blocked)) = CBool(objSlot.Blocked Or Not (intCnt = intPatientCount))
            ctlGrid.Item(intSlotCount, CInt(ColumnIndex.Open)) = ""
            ' Open is left blank for gap rows and when the result is zero; otherwise it is
            ' Duration scaled by OverBook percent less minutes used, with 0 offered when blocked.
            If objSlot.Duration <> 0 Then
                intOpen = CInt(CInt(IIf(objSlot.Blocked, 0, objSlot.Duration)) * objSlot.OverBook / 100) - objSlot.DurationUsed
                If intOpen <> 0 Then
                    ctlGrid.Item(intSlotCount, CInt(ColumnIndex.Open)) = CStr(intOpen)
                End If
            End If
            If intCount <> 0 Then
                ctlGrid.Item(intSlotCount, CInt(ColumnIndex.Count)) = CStr(intCount)
            Else
                ctlGrid.Item(intSlotCount, CInt(ColumnIndex.Count)) = ""
            End If
            ctlGrid.Item(intSlotCount, CInt(ColumnIndex.DefaultDuration)) = objSlot.DefaultDuration
            ctlGrid.Item(intSlotCount, CInt(ColumnIndex.OverBook)) = objSlot.OverBook
            ctlGrid.Item(intSlotCount, CInt(ColumnIndex.Description)) = objSlot.Description
            ctlGrid.Color("", objColorNone)
            ' Only non-cancelled appointments add to the caption total.
            mintCntTotal += intCount
        Next

        DisplayCaption()

    End Sub

    ''' <summary>
    ''' Opening a Patient column opens the patient form for the appointment in that group, if it has
    ''' a LocalGuid id. Opening any other group column, or a patient without one, opens that
    ''' appointment by its number. With no appointment there, the user is asked whether to create
    ''' one, prefilled from the slot.
    ''' </summary>
    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
        Dim intCnt As Integer
        Dim objAppointment As AppointmentsDataSet.Appointment
        Dim objFindPatientsDataSet As PatientsDataSet = Nothing
        ' The row must be a valid slot index; rows and slots match because sorting is off.
        Dim objSlot As Slot = CType(mobjSlots.GetByIndex(intRow), Slot)
        Dim objPatientID As AppointmentsDataSet.PatientID
        Dim objChildRelationPatient, objChildRelationPatientType As DataRelation
        Dim objPatientIDType As AppointmentsDataSet.PatientIDType
        Dim objRetPatientsDataSet As PatientsDataSet.Patient
        Dim objRetPatientsDataSetPatientID As PatientsDataSet.PatientID
        Dim objRetPatientsDataSetPatientIDSite As PatientsDataSet.PatientIDSite
        Dim objFindAppointmentsDataSet As AppointmentsDataSet = Nothing
        Dim objRetAppointmentsDataSet As AppointmentsDataSet.Appointment
        Dim objRetAppointmentNa, objRetFindAppointmentsDataSetAppointmentNo As AppointmentsDataSet.AppointmentNo
        Dim objChildRelationAppointmentCodeNa As DataRelation
        Dim objAppointments As Appointment
        Dim objRetCodeCodeComplexDataSet As CodeComplexDataSet
        Dim objRetCom As CodeComplexDataSet.Code

        ' The column is a Patient column when its distance from Patient1 is a multiple of
        ' PatientOffset; with 7, column 16 gives 7 Mod 7 = 0, which is the second group. Columns
        ' left of Patient1 give a negative group that matches no appointment.
        If (intCol - CInt(ColumnIndex.Patient1)) Mod PatientOffset = 0 Then
            For Each objAppointment In objSlot.Appointments
                ' Int of the distance divided by PatientOffset is the group index, counted against
                ' the slot's list order.
                If intCnt = Int((intCol - CInt(ColumnIndex.Patient1)) / PatientOffset) Then
                    objChildRelationPatient = mobjAppointmentsDataSet.Appointments.ChildRelations(2)
                    objChildRelationPatientType = mobjAppointmentsDataSet.PatientIDs.ChildRelations(0)
                    For Each objPatientID In objAppointment.GetChildRows(objChildRelationPatient)
                        For Each objPatientIDType In objPatientID.GetChildRows(objChildRelationPatientType)
                            If objPatientIDType.Code = "LocalGuid" Then
                                ' Builds a find request holding only the LocalGuid id with its
                                ' site; if several LocalGuid ids exist, the last one wins.
                                objFindPatientsDataSet = New PatientsDataSet
                                objFindPatientsDataSet.EnforceConstraints = False
                                objRetPatientsDataSet = objFindPatientsDataSet.Patients.NewPatient
                                objFindPatientsDataSet.Patients.AddPatient(objRetPatientsDataSet)
                                objRetPatientsDataSetPatientID = objFindPatientsDataSet.PatientIDs.NewPatientID
                                objRetPatientsDataSetPatientID.SetParentRow(objRetPatientsDataSet)
                                objFindPatientsDataSet.PatientIDs.AddPatientID(objRetPatientsDataSetPatientID)
                                With objFindPatientsDataSet
                                    objRetPatientsDataSetPatientIDSite = .PatientIDSites.NewPatientIDSite
                                    objRetPatientsDataSetPatientIDSite.SetParentRow(objRetPatientsDataSetPatientID)
                                    .PatientIDSites.AddPatientIDSite(objRetPatientsDataSetPatientIDSite)
                                    Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                                        objRetPatientsDataSetPatientIDSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
                                    End Using
                                    objRetPatientsDataSetPatientIDSite.Universe = "SITENO"
                                End With
                                objRetPatientsDataSetPatientID.Identifier = objPatientID.Identifier
                            End If
                        Next
                    Next
                End If
                intCnt += 1
            Next
        End If
        If Not objFindPatientsDataSet Is Nothing Then
            LoadForm(New Patient, objFindPatientsDataSet)
        Else
            ' The appointment is looked up by group index; a group beyond the slot's list leaves
            ' the find dataset Nothing.
            If intCol >= CInt(ColumnIndex.Patient1) Then
                intCnt = 0
                For Each objAppointment In objSlot.Appointments
                    If intCnt = Int((intCol - CInt(ColumnIndex.Patient1)) / PatientOffset) Then
                        objFindAppointmentsDataSet = New AppointmentsDataSet
                        objFindAppointmentsDataSet.EnforceConstraints = False
                        objRetAppointmentsDataSet = objFindAppointmentsDataSet.Appointments.NewAppointment
                        objFindAppointmentsDataSet.Appointments.AddAppointment(objRetAppointmentsDataSet)
                        objRetAppointmentNa = objFindAppointmentsDataSet.AppointmentNos.NewAppointmentNo
                        objRetAppointmentNa.SetParentRow(objRetAppointmentsDataSet)
                        objFindAppointmentsDataSet.AppointmentNos.AddAppointmentNo(objRetAppointmentNa)
                        objChildRelationAppointmentCodeNa = mobjAppointmentsDataSet.Appointments.ChildRelations(0)
                        For Each objRetFindAppointmentsDataSetAppointmentNo In objAppointment.GetChildRows(objChildRelationAppointmentCodeNa)
                            objRetAppointmentNa.Identifier = objRetFindAppointmentsDataSetAppointmentNo.Identifier
                        Next
                    End If
                    intCnt += 1
                Next
            End If
            ' OrElse means the question is asked only when no appointment was found in that group.
            If Not objFindAppointmentsDataSet Is Nothing _
              OrElse MsgBoxResult.Yes = MsgBox("Add an appointment at this date and time?", MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, ParentForm.Text) Then
                objAppointments = New Appointment
                LoadForm(objAppointments, objFindAppointmentsDataSet)
                ' A new appointment gets the Appts. toolbar's provider, the slot's start and
                ' default duration, and, when the slot has a type, that type as an APPTTYPE code;
                ' gap rows have no type code.
                If objFindAppointmentsDataSet Is Nothing Then
                    objAppointments.ProviderDataSet = mobjAppointments.ProviderDataSet
                    objAppointments._Date = objSlot._Date
                    objAppointments.Duration = objSlot.DefaultDuration
                    If Len(objSlot.TypeCode) <> 0 Then
                        objRetCodeCodeComplexDataSet = New CodeComplexDataSet
                        objRetCodeCodeComplexDataSet.EnforceConstraints = False
                        objRetCom = objRetCodeCodeComplexDataSet.Codes.NewCode
                        objRetCodeCodeComplexDataSet.Codes.AddCode(objRetCom)
                        objRetCom.Code = objSlot.TypeCode
                        objRetCom.Description = objSlot.TypeDescription
                        objRetCom.CodeTable = "APPTTYPE"
                        objAppointments.Type = objRetCodeCodeComplexDataSet
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs after a cell edit. A change to Closed or Closed/N.S. puts the old status back and opens
    ''' a Bill form for the appointment's patient. Any other change to status or location is saved
    ''' at once with SaveCloseAppointment, and the parent is refreshed.
    ''' </summary>
    Private Sub ctlGrid_PostDE(ByVal intRow As Integer, ByVal intCol As Integer, ByVal objDataSet As DataSet, ByVal objLookUp As HeroClass._Interface.ILookUp) Handles ctlGrid.PostDE
        Dim objAppointmentsDataSetAppointment As AppointmentsDataSet.Appointment
        Dim objChildRelationStatus As DataRelation
        Dim objBill As Bill
        Dim objAppointmentsDataSetStatus As AppointmentsDataSet.Status
        Dim strStatus As String = Nothing
        Dim strLocation As String
        Dim strSlotStatus, strSlotLocation As String

        Try
            ' The group index is worked out as in Open; column 19 gives Int(10 / 7) = 1, the
            ' second appointment. Any failure, such as a group with no appointment, clears the
            ' edited cell and ends the handler.
            objAppointmentsDataSetAppointment = CType(CType(mobjSlots.GetByIndex(intRow), Slot).Appointments(CInt(Int((intCol - CInt(ColumnIndex.Patient1)) / PatientOffset))), AppointmentsDataSet.Appointment)
        Catch
            ctlGrid.Item(intRow, intCol) = Nothing
            Exit Sub
        End Try

        'Status
        strLocation = objAppointmentsDataSetAppointment.Location
        objChildRelationStatus = mobjAppointmentsDataSet.Appointments.ChildRelations(7)
        ' Only the last status row is taken as the current status; it stays Nothing when there is
        ' none.
        For Each objAppointmentsDataSetStatus In objAppointmentsDataSetAppointment.GetChildRows(objChildRelationStatus)
            strStatus = objAppointmentsDataSetStatus.Code
        Next

        ' Both values start as the stored ones, and the edited column replaces one of them. Status
        ' columns are 12 + 7k and location columns 14 + 7k.
        strSlotLocation = strLocation
        strSlotStatus = strStatus
        Select Case intCol
            Case 12, 19, 26, 33, 40, 47, 54, 61 : strSlotStatus = CStr(ctlGrid.Item(intRow, intCol))
            Case 14, 21, 28, 35, 42, 49, 56, 63 : strSlotLocation = CStr(ctlGrid.Item(intRow, intCol))
        End Select
        ' An edit that leaves both values as stored does nothing.
        If strLocation = strSlotLocation And strStatus = strSlotStatus Then
            Exit Sub
        End If
        If strStatus <> strSlotStatus And (strSlotStatus = "Closed" Or strSlotStatus = "Closed/N.S.") Then
            ' The cell goes back to the stored status, because closing is left to the Bill form.
            ctlGrid.Item(intRow, intCol) = strStatus
            If HeroApplication.Provider Is Nothing Then
                If MsgBoxResult.Ok = MsgBox("Please ensure a Provider is selected on the main toolbar.", MsgBoxStyle.Exclamation, ParentForm.Text) Then
                    Exit Sub
                End If
            End If
            Dim objPatientID As AppointmentsDataSet.PatientID
            Dim objChildRelationPatient, objChildRelationPatientType As DataRelation
            Dim objAppointmentsDataSetPatientType As AppointmentsDataSet.PatientIDType
            Dim objRetPatientDataSet As PatientsDataSet = Nothing
            Dim objRetPatientsDataSetPatient As PatientsDataSet.Patient = Nothing
            Dim objRetPatientsDataSetPatientID As PatientsDataSet.PatientID = Nothing
            Dim objRetPatientsDataSetPatientType As PatientsDataSet.PatientIDType
            Dim objRetPatientsDataSetPatientIDSite As PatientsDataSet.PatientIDSite
            Dim objAppointmentsDataSetName As AppointmentsDataSet.PatientName
            Dim objRetPatientsDataSetName As PatientsDataSet.Name
            Dim objRetPatientsDataSetHealthNo As PatientsDataSet.PatientID
            Dim objRetPatientsDataSetPatientIDType As PatientsDataSet.PatientIDType

            objChildRelationPatient = mobjAppointmentsDataSet.Appointments.ChildRelations(2)
            objChildRelationPatientType = mobjAppointmentsDataSet.PatientIDs.ChildRelations(0)
            For Each objPatientID In objAppointmentsDataSetAppointment.GetChildRows(objChildRelationPatient)
                ' The patient dataset is made once, on the first PatientID row; with no id rows it
                ' stays Nothing. Its birth date is set to the date literal used in this file for
                ' an empty date.
                If objRetPatientDataSet Is Nothing Then
                    objRetPatientDataSet = New PatientsDataSet
                    objRetPatientDataSet.EnforceConstraints = False
                    objRetPatientsDataSetPatient = objRetPatientDataSet.Patients.NewPatient
                    objRetPatientDataSet.Patients.AddPatient(objRetPatientsDataSetPatient)
                    objRetPatientsDataSetPatient.BirthDate = #12/30/1899#
                    objRetPatientsDataSetPatientID = objRetPatientDataSet.PatientIDs.NewPatientID
                    objRetPatientsDataSetPatientID.SetParentRow(objRetPatientsDataSetPatient)
                    objRetPatientDataSet.PatientIDs.AddPatientID(objRetPatientsDataSetPatientID)
                    objRetPatientsDataSetPatientType = objRetPatientDataSet.PatientIDTypes.NewPatientIDType
                    objRetPatientsDataSetPatientType.SetParentRow(objRetPatientsDataSetPatientID)
                    objRetPatientDataSet.PatientIDTypes.AddPatientIDType(objRetPatientsDataSetPatientType)
                    objRetPatientsDataSetPatientType.Code = "LocalGuid"
                    objRetPatientsDataSetPatientIDSite = objRetPatientDataSet.PatientIDSites.NewPatientIDSite
                    objRetPatientsDataSetPatientIDSite.SetParentRow(objRetPatientsDataSetPatientID)
                    objRetPatientDataSet.PatientIDSites.AddPatientIDSite(objRetPatientsDataSetPatientIDSite)
                    Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                        objRetPatientsDataSetPatientIDSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
                    End Using
                    objRetPatientsDataSetPatientIDSite.Universe = "SITENO"
                End If
                ' A LocalGuid type sets the main id, and each HealthNo type adds its own PatientID
                ' row with the HealthNo type and Version.
                For Each objAppointmentsDataSetPatientType In objPatientID.GetChildRows(objChildRelationPatientType)
                    If objAppointmentsDataSetPatientType.Code = "LocalGuid" Then
                        objRetPatientsDataSetPatientID.Identifier = objPatientID.Identifier
                    End If
                    If objAppointmentsDataSetPatientType.Code = "HealthNo" Then
                        objRetPatientsDataSetHealthNo = objRetPatientDataSet.PatientIDs.NewPatientID
                        objRetPatientsDataSetHealthNo.SetParentRow(objRetPatientsDataSetPatient)
                        objRetPatientDataSet.PatientIDs.AddPatientID(objRetPatientsDataSetHealthNo)
                        objRetPatientsDataSetPatientIDType = objRetPatientDataSet.PatientIDTypes.NewPatientIDType
                        objRetPatientsDataSetPatientIDType.SetParentRow(objRetPatientsDataSetHealthNo)
                        objRetPatientDataSet.PatientIDTypes.AddPatientIDType(objRetPatientsDataSetPatientIDType)
                        objRetPatientsDataSetPatientIDType.Code = "HealthNo"
                        objRetPatientsDataSetHealthNo.Identifier = objPatientID.Identifier
                        objRetPatientsDataSetHealthNo.Version = objPatientID.Version
                    End If
                Next
            Next
            objChildRelationPatient = mobjAppointmentsDataSet.Appointments.ChildRelations(3)
            ' With no patient id there is no patient to name, and the bill opens with none.
            If Not objRetPatientDataSet Is Nothing Then
                For Each objAppointmentsDataSetName In objAppointmentsDataSetAppointment.GetChildRows(objChildRelationPatient)
                    objRetPatientsDataSetName = objRetPatientDataSet.Names.NewName
                    objRetPatientsDataSetName.SetParentRow(objRetPatientsDataSetPatient)
                    objRetPatientDataSet.Names.AddName(objRetPatientsDataSetName)
                    objRetPatientsDataSetName.FirstName = objAppointmentsDataSetName.FirstName
                    objRetPatientsDataSetName.LastName = objAppointmentsDataSetName.LastName
                Next
            End If
            ' The Bill form gets its data after LoadForm, through IData, together with the loaded
            ' day's date.
            objBill = New Bill
            LoadForm(objBill, Nothing)
            CType(objBill, IData).DataSet = objRetPatientDataSet
            objBill._Date = mdtmDate
            If Not objRetPatientDataSet Is Nothing Then
                ' Bill.Appointment is called only when a patient was found.
                objBill.Appointment( _
                  mobjAppointments.ProviderDataSet _
                , mobjAppointmentsDataSet _
                , objAppointmentsDataSetAppointment _
                , mobjAppointments _
                )
            End If
        Else
            ' The update carries both the location and the status, each as edited or as stored, so
            ' changing one resends the other unchanged.
            Dim objAppointmentsDataSet As AppointmentDataSet
            Dim objAppointmentDataSetAppointment As AppointmentDataSet.Appointment
            Dim objAppointmentDataSetAppointmentNo As AppointmentDataSet.AppointmentNo
            Dim objFindAppointmentNo As AppointmentsDataSet.AppointmentNo
            Dim objChildRelationAppointmentNo As DataRelation
            Dim objAppointmentDataSetStatus As AppointmentDataSet.Status

            objAppointmentsDataSet = New AppointmentDataSet
            objAppointmentsDataSet.EnforceConstraints = False
            objAppointmentDataSetAppointment = objAppointmentsDataSet.Appointments.NewAppointment
            objAppointmentsDataSet.Appointments.AddAppointment(objAppointmentDataSetAppointment)
            ' The location comes from the edited cell when the location was changed, otherwise
            ' from the stored appointment.
            objAppointmentDataSetAppointment.Location = strSlotLocation
            objAppointmentDataSetAppointmentNo = objAppointmentsDataSet.AppointmentNos.NewAppointmentNo
            objAppointmentDataSetAppointmentNo.SetParentRow(objAppointmentDataSetAppointment)
            objAppointmentsDataSet.AppointmentNos.AddAppointmentNo(objAppointmentDataSetAppointmentNo)
            objChildRelationAppointmentNo = mobjAppointmentsDataSet.Appointments.ChildRelations(0)
            For Each objFindAppointmentNo In objAppointmentsDataSetAppointment.GetChildRows(objChildRelationAppointmentNo)
                objAppointmentDataSetAppointmentNo.Identifier = objFindAppointmentNo.Identifier
            Next
            With objAppointmentsDataSet
                Dim objAppointmentDataSetSite As AppointmentDataSet.Site

                objAppointmentDataSetSite = .Sites.NewSite
                objAppointmentDataSetSite.SetParentRow(objAppointmentDataSetAppointmentNo)
                .Sites.AddSite(objAppointmentDataSetSite)
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                    objAppointmentDataSetSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
                End Using
                objAppointmentDataSetSite.Universe = "SITENO"
            End With

            With objAppointmentsDataSet.Statuses
                objAppointmentDataSetStatus = .NewStatus
                objAppointmentDataSetStatus.SetParentRow(objAppointmentDataSetAppointment)
                .AddStatus(objAppointmentDataSetStatus)
                ' The status comes from the edited cell when the status was changed, otherwise it
                ' is the stored one.
                objAppointmentDataSetStatus.Code = strSlotStatus
                objAppointmentDataSetStatus.CodeTable = "APPTSTATUS"
            End With

            WaitCursor(True)
            ' Lets the wait cursor show before the blocking save.
            System.Windows.Forms.Application.DoEvents()
            WriteExecute(HeroClass.Proxy.ExecuteInfo.enuAction.SaveCloseAppointment, objAppointmentsDataSet, ParentForm, Nothing, objAppointmentsDataSet, False, Nothing, OperationEnum.Update, False, 0, Nothing, False)
            WaitCursor(False)

            ' The parent form is refreshed so that the grid shows the saved values.
            CType(mobjAppointments, IRecord).Refresh()
        End If

    End Sub

    ''' <summary>
    ''' The layout key joins Name, GridVersion and the two flags as "True" or "False". Each
    ''' combination of flags therefore saves its own column layout, and changing GridVersion leaves
    ''' layouts saved under the old number unused.
    ''' </summary>
    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        strRegistryKey = Name & GridVersion & NoPersonal & NoSlot
    End Sub

    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        ' One row per slot, which keeps row and slot indexes matched.
        ctlGrid.LoadData(mobjSlots.Count)
    End Sub

    Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData
        ' Sorting is turned off because Open, PostDE and DataLoad all take the row number as the
        ' slot index.
        intSortData = NoSort
    End Sub

#Region "_Interface.IData"

    ''' <summary>
    ''' Part of the layout registry key; see ctlGrid_RegistryKey.
    ''' </summary>
    Private Const GridVersion As Integer = 1020

    ''' <summary>
    ''' The getter returns Nothing and resets mdtmDate, so the next set reloads even for the same
    ''' date. The setter does something only when the parent exists and its SelectedIndex is 0; it
    ''' reloads when the parent's date differs from mdtmDate, and it always refreshes the caption.
    ''' </summary>
    Private Property DataSet() As DataSet Implements IData.DataSet
        Get
            mdtmDate = #12/30/1899#

        End Get
        Set(ByVal Value As DataSet)

            If mobjAppointments Is Nothing OrElse _
              mobjAppointments.SelectedIndex <> 0 Then
                Exit Property
            End If

            If mobjAppointments._Date <> mdtmDate Then
                mintCntTotal = 0
                mdtmDate = mobjAppointments._Date
                ' Old data is dropped first, so a skipped read leaves an empty grid rather than
                ' the previous day.
                mobjAppointmentsDataSet = Nothing
                mobjSlots.Clear()
                ' The read needs a provider and a date that is not the empty-date literal;
                ' otherwise the grid loads with zero rows.
                If Not mobjAppointments.ProviderDataSet Is Nothing _
                  And mobjAppointments._Date <> #12/30/1899# Then
                    WaitCursor(True)
                    ' Reads one day, from the date to the next midnight, on a Copy of the provider
                    ' dataset so that the DateRange rows are not added to the parent's copy.
                    ' blnOnScheduleDay is left False, so NoSlot is honoured.
                    ReadScheduleAndAppointments( _
                    CType(mobjAppointments.ProviderDataSet.Copy, ProviderDataSet) _
                    , mobjAppointments.chkBillable.Checked _
                    , mobjAppointments._Date _
                    , mobjAppointments._Date.AddDays(1) _
                    , mobjSlots _
                    , mobjAppointmentsDataSet _
                    )
                    WaitCursor(False)
                End If
                ' Loads as many rows as there are slots, which is zero when nothing was read.
                ctlGrid.LoadData(mobjSlots.Count)
            End If

            DisplayCaption()

        End Set
    End Property

    Private Sub Clear() Implements IData.Clear
    End Sub

    Private Sub LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements IData.LoadDataSet
    End Sub

#End Region

End Class
