' Shows a patient's appointments in a read-only grid, filled from a CdsDataSet that Activate
' fetches once through the parent form and caches in mobjDataSet. Activate sizes the grid with
' RowCount, and the DataLoad handler walks the same appointments with the same DisplayRow filter,
' writing one grid row per shown appointment in ColumnIndex order. OpenSource repeats that
' filtered walk to map the selected grid row back to its appointment, then opens an Appointment
' form on a small dataset holding that appointment's identifier. Assigning DataSet, which the
' grid's ReLoad does, drops the cache and refetches with Refresh; ClearData empties the cache,
' notes and grid.
Imports HeroControl
Imports HeroClass
Imports System.ComponentModel

Partial Public Class PatientAppointment
    Inherits PelreNex.CdsBase
    Implements HeroClass._Interface.IData

    ''' <summary>
    ''' Cached appointment data; Nothing means not yet fetched, and Activate fetches only in that
    ''' state.
    ''' </summary>
    Private mobjDataSet As CdsDataSet
    ''' <summary>
    ''' Appended to the form name to build the grid's registry key, so changing it yields a
    ''' different key.
    ''' </summary>
    Private Const GridVersion As Integer = 1005

#Region "Generic Grid Calls (Must copy into each sub-class of CdsBase"
    ''' <summary>
    ''' The DataSet setter ignores the value it is given; if data is loaded it discards it and
    ''' refetches with Refresh, otherwise nothing happens.
    ''' </summary>
    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        Me.DataSet = Nothing
    End Sub
    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        ' For example, a form named PatientAppointment gets the key "PatientAppointment1005".
        strRegistryKey = Me.Name & GridVersion
    End Sub
#End Region

#Region "Grid Setup"
    ''' <summary>
    ''' Values must match the order of columns added in ctlGrid_BuildLayout: _Date is 0 and Domain
    ''' is 14, giving 15 columns. Role, at 9, is the column captioned "Provider".
    ''' </summary>
    Private Enum ColumnIndex
        _Date = 0
        Day
        Begin
        Duration
        Status
        Priority
        Type
        Description
        Re
        Role
        Notes
        EditDate
        EditTime
        User
        Domain
    End Enum
#End Region

    ''' <summary>
    ''' The view is display-only, so save, look-up and delete buttons and their separators are
    ''' hidden.
    ''' </summary>
    Private Sub PatientAppointment_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btnSave.Visible = False
        btnSaveAndClose.Visible = False
        btnSeparator1.Visible = False
        btnLookUp.Visible = False
        btnSeparator2.Visible = False
        btnDeleteItem.Visible = False
        btnSeparator3.Visible = False
        Me.IsReadOnly = True
    End Sub

    ''' <summary>
    ''' Does nothing if data is already cached. The wait cursor is shown only for Open; the Refresh
    ''' call from the DataSet setter runs without it.
    ''' </summary>
    Public Sub Activate(Optional ByVal intOperation As Integer = HeroClass.Operation.Open)
        If mobjDataSet Is Nothing Then
            If intOperation = HeroClass.Operation.Open Then
                HeroApplication.WaitCursor(True)
            End If
            ' The parent form must implement IRecord or this cast fails.
            mobjDataSet = CType(CType(Me.ParentForm, HeroClass._Interface.IRecord).FetchData(Nothing, HeroClass.RetrieveFrom.Screen, intOperation, #12/30/1899#, #12/30/1899#, ""), CdsDataSet)
            If intOperation = HeroClass.Operation.Open Then
                HeroApplication.WaitCursor(False)
            End If

            ' RowCount applies the same DisplayRow filter as ctlGrid_DataLoad, so the grid gets
            ' exactly as many rows as DataLoad writes.
            ctlGrid.LoadData(RowCount)
        End If
    End Sub

    Public Overrides ReadOnly Property HasNewCode() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property HasOpenCode() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The new form is loaded without data, and PatientsDataSet is assigned afterward through its
    ''' IData interface.
    ''' </summary>
    Public Overrides Sub NewSource()
        Dim frmNew As PelreNex.Appointment

        frmNew = New PelreNex.Appointment
        HeroApplication.LoadForm(DirectCast(frmNew, System.Windows.Forms.Form), Nothing)

        DirectCast(frmNew, HeroClass._Interface.IData).DataSet = PatientsDataSet
    End Sub
    Public Overrides Sub OpenSource()
        Dim intRow As Integer
        Dim objParentRelation As System.Data.DataRelation
        Dim objParentLoop As CdsDataSet.Appointment
        Dim objChildRow As CdsDataSet.AppointmentNo
        Dim intChildRow As Integer
        Dim objAppointmentDataSet As HeroClass.AppointmentsDataSet
        Dim objAppointment As HeroClass.AppointmentsDataSet.Appointment
        Dim objAppointmentNo As HeroClass.AppointmentsDataSet.AppointmentNo

        ' Guards against no cached data and against a selected row at or past the last displayed
        ' row, such as an empty grid.
        If mobjDataSet Is Nothing OrElse ctlGrid.Row(False) >= Me.RowCount Then
            MsgBox("No items exist to open.", MsgBoxStyle.Exclamation, Me.Name)
        Else
            ' Builds a one-parent, one-child skeleton. Constraints are turned off so rows whose
            ' other fields stay unset can still be added.
            objAppointmentDataSet = New HeroClass.AppointmentsDataSet
            objAppointmentDataSet.EnforceConstraints = False
            objAppointment = objAppointmentDataSet.Appointments.NewAppointment
            objAppointmentDataSet.Appointments.AddAppointment(objAppointment)
            objAppointmentNo = objAppointmentDataSet.AppointmentNos.NewAppointmentNo
            objAppointmentNo.SetParentRow(objAppointment)
            objAppointmentDataSet.AppointmentNos.AddAppointmentNo(objAppointmentNo)

            ' Index 0 of the Appointments relations is the link to AppointmentNo rows;
            ' ctlGrid_DataLoad uses indexes 1 to 6.
            objParentRelation = mobjDataSet.Appointments.ChildRelations(0)
            For Each objParentLoop In mobjDataSet.Appointments
                ' intRow counts only displayed appointments, mirroring ctlGrid_DataLoad. For
                ' example, with DisplayAllItem off and appointments A (inactive) and B (active),
                ' grid row 0 maps to B.
                If Me.DisplayRow(objParentLoop) = True Then
                    If intRow = ctlGrid.Row(False) Then
                        ' Each child overwrites Identifier, so the last AppointmentNo row wins.
                        ' With no children, Identifier is left unset.
                        For intChildRow = 0 To objParentLoop.GetChildRows(objParentRelation).Length - 1
                            objChildRow = objParentLoop.GetChildRows(objParentRelation)(intChildRow)
                            objAppointmentNo.Identifier = objChildRow.Identifier
                        Next
                        ' Opens the form on the skeleton dataset, then stops at the first matching
                        ' row.
                        HeroApplication.LoadForm(New PelreNex.Appointment, objAppointmentDataSet)
                        Exit Sub
                    End If
                    intRow = intRow + 1
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' True when both DisplayAllItem and the flag are set, or when the row is Active. Passing False
    ''' therefore tests only Active, which ctlGrid_DataLoad uses to choose row colors.
    ''' </summary>
    Private ReadOnly Property DisplayRow(ByVal objDataRow As System.Data.DataRow, Optional ByVal blnDisplayAllItem As Boolean = True) As Boolean
        Get
            Return (Me.DisplayAllItem And blnDisplayAllItem) OrElse CType(objDataRow, CdsDataSet.Appointment).Active
        End Get
    End Property

    ''' <summary>
    ''' Needs mobjDataSet loaded. It counts what ctlGrid_DataLoad will write, so both must use the
    ''' same filter.
    ''' </summary>
    Private ReadOnly Property RowCount() As Integer
        Get
            Dim intRowCount As Integer
            Dim objCdsRow As CdsDataSet.Appointment

            For Each objCdsRow In mobjDataSet.Appointments
                If Me.DisplayRow(objCdsRow) = True Then
                    intRowCount = intRowCount + 1
                End If
            Next
            Return intRowCount
        End Get
    End Property

    ''' <summary>
    ''' Columns must be added in ColumnIndex order, because ctlGrid_DataLoad addresses cells by
    ''' those enum values. The fourth argument is 0 for the date and time columns and a positive
    ''' number for the string columns.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.DateTime, "Date", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Day, "Day", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Time, "Begin", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Dur.", Nothing, 30, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Status", Nothing, 62, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Priority", Nothing, 62, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Type", Nothing, 50, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Description", Nothing, 80, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Re", Nothing, 100, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Provider", Nothing, 80, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Notes", Nothing, 50, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.DateTime, "Edit Date", Nothing, 0, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Time, "Edit Time", Nothing, 0, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "User", Nothing, 60, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Domain", Nothing, 60, 0, False, True, False, False, False, Nothing))
    End Sub
    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Me.Name
    End Sub
    ''' <summary>
    ''' Runs one filtered pass over the appointments. It sets the row color, writes the
    ''' appointment's own fields, then fills the lookup columns from the child relations and
    ''' repaints the row. intRow advances only for displayed rows.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intRow As Integer
        Dim objAppointment As CdsDataSet.Appointment
        Dim objRole As CdsDataSet.AppointmentRole
        Dim objType As CdsDataSet.AppointmentType
        Dim objStatus As CdsDataSet.AppointmentStatus
        Dim objPriority As CdsDataSet.AppointmentPriority
        Dim objUser As CdsDataSet.AppointmentUser
        Dim objDomain As CdsDataSet.AppointmentDomain
        ' Relies on the Appointments table defining its relations in this index order: 1 Role, 2
        ' Type, 3 Status, 4 Priority, 5 User, 6 Domain.
        Dim objParentRelation3 As System.Data.DataRelation = mobjDataSet.Appointments.ChildRelations(1) 'Role
        Dim objParentRelation4 As System.Data.DataRelation = mobjDataSet.Appointments.ChildRelations(2) 'Type
        Dim objParentRelation5 As System.Data.DataRelation = mobjDataSet.Appointments.ChildRelations(3) 'Status
        Dim objParentRelation7 As System.Data.DataRelation = mobjDataSet.Appointments.ChildRelations(4) 'Priority
        Dim objParentRelation8 As System.Data.DataRelation = mobjDataSet.Appointments.ChildRelations(5) 'User
        Dim objParentRelation9 As System.Data.DataRelation = mobjDataSet.Appointments.ChildRelations(6) 'Domain
        Dim objChildRelation10 As System.Data.DataRelation
        Dim objChildRelation11 As System.Data.DataRelation  'Name
        Dim objChild As CdsDataSet.AppointmentRoleName
        Dim objChildRole As CdsDataSet.AppointmentRoleType
        Dim intIndex As Integer
        Dim intChildIndex As Integer
        Dim intRoleIndex As Integer

        ' AppointmentRoles relation 0 leads to role-type rows and relation 1 to name rows.
        objChildRelation10 = mobjDataSet.AppointmentRoles.ChildRelations(0)
        objChildRelation11 = mobjDataSet.AppointmentRoles.ChildRelations(1)

        For Each objAppointment In mobjDataSet.Appointments
            If Me.DisplayRow(objAppointment) = True Then
                '   If Active
                If Me.DisplayRow(objAppointment, False) Then
                    ctlGrid.Color("Internal$APPT-ACT", HeroApplication.Color("APPT-ACT", MyBase.DisplayAllItem))
                    Dim i As Integer
                    For i = 0 To objAppointment.GetChildRows(objParentRelation7).Length - 1
                        objPriority = objAppointment.GetChildRows(objParentRelation7)(i)
                        If objPriority.Code = "High" Then
                            ctlGrid.Color("Internal$APPT-HIGH", HeroApplication.Color("APPT-HIGH", True))
                        End If
                    Next
                Else
                    ctlGrid.Color("Internal$APPT-INACT", HeroApplication.Color("APPT-INACT", MyBase.DisplayAllItem))
                End If
                ctlGrid.Item(intRow, DirectCast(ColumnIndex._Date, Integer), False) = objAppointment.BegDate.Date
                ctlGrid.Item(intRow, DirectCast(ColumnIndex.Day, Integer), False) = objAppointment.BegDate.Date
                ' Only the time of day matters for the Time column, so it is attached to today's
                ' date.
                ctlGrid.Item(intRow, DirectCast(ColumnIndex.Begin, Integer), False) = Today.Add(objAppointment.BegDate.TimeOfDay)
                ' Duration in whole minutes from the TimeSpan parts, dropping seconds. For
                ' example, 09:30 to 11:15 the next day gives Days 1, Hours 1, Minutes 45, so 1440
                ' + 60 + 45 = 1545.
                ctlGrid.Item(intRow, DirectCast(ColumnIndex.Duration, Integer), False) = CStr((objAppointment.EndDate.Subtract(objAppointment.BegDate).Days * 1440) + (objAppointment.EndDate.Subtract(objAppointment.BegDate).Hours * 60) + objAppointment.EndDate.Subtract(objAppointment.BegDate).Minutes)
                ctlGrid.Item(intRow, DirectCast(ColumnIndex.Re, Integer), False) = objAppointment.Description
                ctlGrid.Item(intRow, DirectCast(ColumnIndex.Notes, Integer), False) = objAppointment.Notes
                ' For each role with a type code other than "REF", writes "LastName, FirstName" to
                ' the Provider column. Later matches overwrite earlier ones, so the last
                ' qualifying name is shown.
                For intIndex = 0 To objAppointment.GetChildRows(objParentRelation3).Length - 1
                    objRole = objAppointment.GetChildRows(objParentRelation3)(intIndex)
                    For intChildIndex = 0 To objRole.GetChildRows(objChildRelation10).Length - 1
                        objChildRole = objRole.GetChildRows(objChildRelation10)(intChildIndex)
                        If objChildRole.Code <> "REF" Then
                            For intRoleIndex = 0 To objRole.GetChildRows(objChildRelation11).Length - 1
                                objChild = objRole.GetChildRows(objChildRelation11)(intRoleIndex)
                                ctlGrid.Item(intRow, DirectCast(ColumnIndex.Role, Integer), False) = objChild.LastName & ", " & objChild.FirstName
                            Next
                        End If
                    Next
                Next
                ' If several type, status, priority, user or domain rows exist, each loop keeps
                ' the last one. If none exist, the cell is left unwritten.
                For intIndex = 0 To objAppointment.GetChildRows(objParentRelation4).Length - 1
                    objType = objAppointment.GetChildRows(objParentRelation4)(intIndex)
                    ctlGrid.Item(intRow, DirectCast(ColumnIndex.Type, Integer), False) = objType.Code
                    ctlGrid.Item(intRow, DirectCast(ColumnIndex.Description, Integer), False) = objType.Description
                Next
                For intIndex = 0 To objAppointment.GetChildRows(objParentRelation5).Length - 1
                    objStatus = objAppointment.GetChildRows(objParentRelation5)(intIndex)
                    ctlGrid.Item(intRow, DirectCast(ColumnIndex.Status, Integer), False) = objStatus.Code
                Next
                For intIndex = 0 To objAppointment.GetChildRows(objParentRelation7).Length - 1
                    objPriority = objAppointment.GetChildRows(objParentRelation7)(intIndex)
                    ctlGrid.Item(intRow, DirectCast(ColumnIndex.Priority, Integer), False) = objPriority.Code
                Next

                ' The same EditDate value fills both the date column and the time column, and each
                ' column's type decides which part is displayed.
                ctlGrid.Item(intRow, DirectCast(ColumnIndex.EditDate, Integer), False) = objAppointment.EditDate
                ctlGrid.Item(intRow, DirectCast(ColumnIndex.EditTime, Integer), False) = objAppointment.EditDate
                For intIndex = 0 To objAppointment.GetChildRows(objParentRelation8).Length - 1
                    objUser = objAppointment.GetChildRows(objParentRelation8)(intIndex)
                    ctlGrid.Item(intRow, DirectCast(ColumnIndex.User, Integer), False) = objUser.Code
                Next
                For intIndex = 0 To objAppointment.GetChildRows(objParentRelation9).Length - 1
                    objDomain = objAppointment.GetChildRows(objParentRelation9)(intIndex)
                    ctlGrid.Item(intRow, DirectCast(ColumnIndex.Domain, Integer), False) = objDomain.Code
                Next
                ctlGrid.RePaintRow(intRow)
                intRow += 1
            End If
        Next
        ' Shows the notes of the first grid row after loading.
        ctlGrid_RowChange(0)
    End Sub
    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
        OpenSource()
    End Sub
    Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange
        ' Reads the notes from the grid cell written by ctlGrid_DataLoad, not from the dataset.
        tpeNotes.Data = ctlGrid.Item(intRow, DirectCast(ColumnIndex.Notes, Integer), False)
    End Sub
#Region "IData"
    ''' <summary>
    ''' The getter has no Return, so it yields Nothing. The setter ignores Value and uses any
    ''' assignment only as a refresh signal while data is cached.
    ''' </summary>
    Private Property DataSet() As System.Data.DataSet Implements _Interface.IData.DataSet
        Get

        End Get
        Set(ByVal Value As System.Data.DataSet)
            If mobjDataSet Is Nothing Then
            Else
                mobjDataSet = Nothing
                Activate(HeroClass.Operation.Refresh)
            End If
        End Set
    End Property
    ''' <summary>
    ''' After clearing, the cache is Nothing, so the next Activate fetches again.
    ''' </summary>
    Private Sub ClearData() Implements _Interface.IData.Clear
        mobjDataSet = Nothing
        tpeNotes.Data = Nothing
        ctlGrid.LoadData(0)
    End Sub
    Private Sub LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements _Interface.IData.LoadDataSet

    End Sub
#End Region

End Class
