' Runs a search dialog for open schedule slots that fit a given appointment. On load it copies the
' appointment's provider, type, duration and date into the filter controls, and a timer runs the
' first search once the form is shown. Each search builds a one-row criteria SchedulesDataSet,
' sends it through Utility.ReadExecute and fills the grid from the result. The selected grid row
' is read back through the _Date property and the IData.DataSet getter, and OK writes the searched
' duration into the appointment.
Option Strict On
Option Explicit On

Imports System.Data

Public Class FindSchedule
    Inherits System.Windows.Forms.Form
    Implements HeroClass._Interface.IData

#Region "Enum"

    ''' <summary>
    ''' Positions of the grid columns; the order must match the columns added in
    ''' ctlGrid_BuildLayout, because DataLoad writes cells by these values.
    ''' </summary>
    Private Enum ColumnIndex
        _Date
        Day
        Begin
        Type
        Provider
    End Enum
#End Region
    ''' <summary>
    ''' The cboDay entry at this index means no day-of-week filter; Find sends the empty date for
    ''' it.
    ''' </summary>
    Private Const DefaultIndexDay As Integer = 0

    ''' <summary>
    ''' Result of the last search, or Nothing before a search and after Clear; the grid rows follow
    ''' the order of its Schedules rows.
    ''' </summary>
    Private mobjDataSet As HeroClass.SchedulesDataSet
    Private mobjAppointment As Appointment
    ''' <summary>
    ''' Current provider and type criteria; Nothing means no filter, and Find then sends "*" in
    ''' their place.
    ''' </summary>
    Private mobjProviderDataSet As HeroClass.ProviderDataSet
    Private mobjTypeDataSet As HeroClass.CodeComplexDataSet

    ''' <summary>
    ''' The appointment must not be Nothing, because FindSchedule_Load reads it straight away.
    ''' </summary>
    Public Sub New(ByVal objAppointment As Appointment)
        Me.New()

        mobjAppointment = objAppointment
    End Sub

    ''' <summary>
    ''' Gives the begin date of the selected grid row, or the 12/30/1899 "no value" date when
    ''' nothing has been searched or the row is past the end of the results.
    ''' </summary>
    Public ReadOnly Property _Date() As Date
        Get
            If Not mobjDataSet Is Nothing Then
                If ctlGrid.Row < mobjDataSet.Schedules.Count Then
                    Return mobjDataSet.Schedules.Item(ctlGrid.Row).BegDate
                End If
            End If
            Return #12/30/1899#
        End Get
    End Property

    ''' <summary>
    ''' Shows the last Name row as "Last, First" followed by " - ID" for each RoleID row; with no
    ''' dataset the string stays Nothing and the label shows empty.
    ''' </summary>
    Private Sub DisplayProvider()
        Dim strProvider As String
        If Not mobjProviderDataSet Is Nothing Then
            For Each objSource As HeroClass.ProviderDataSet.Name In mobjProviderDataSet.Names
                strProvider = objSource.LastName & ", " & objSource.FirstName
            Next
            For Each objRoleID As HeroClass.ProviderDataSet.RoleID In mobjProviderDataSet.RoleIDs
                strProvider = strProvider & " - " & objRoleID.Identifier
            Next
        End If
        lblProvider.Text = strProvider
    End Sub

    ''' <summary>
    ''' The last Code row wins, with its description appended only when it is not empty.
    ''' </summary>
    Private Sub DisplayType()
        Dim strType As String
        If Not mobjTypeDataSet Is Nothing Then
            For Each objSource As HeroClass.CodeComplexDataSet.Code In mobjTypeDataSet.Codes
                strType = objSource.Code
                If Len(objSource.Description) <> 0 Then
                    strType = strType & " - " & objSource.Description
                End If
            Next
        End If
        txtType.Text = strType
    End Sub

    Private Sub FindSchedule_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mobjProviderDataSet = mobjAppointment.ProviderDataSet
        DisplayProvider()
        ' A zero duration on the appointment falls back to 5 minutes.
        txtDuration.Text = CStr(CInt(IIf(mobjAppointment.Duration <> 0, mobjAppointment.Duration, 5)))

        mobjTypeDataSet = mobjAppointment.Type
        DisplayType()

        dtpBegDate.Value = mobjAppointment._Date.Date
        ' The default search window covers a week starting on the appointment's date.
        dtpEndDate.Value = dtpBegDate.Value.AddDays(7)
        cboDay.SelectedIndex = DefaultIndexDay
        dtpBegTime.Value = #12/30/1899#
        dtpEndTime.Value = #12/30/1899#
        ' The first search runs from the timer's Tick, after the form has been shown, and not
        ' inside Load.
        objTimer.Start()
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        mobjProviderDataSet = Nothing
        DisplayProvider()
        ' Clear resets the duration to 10, not to the 5-minute default used on Load.
        txtDuration.Text = CStr(10)
        mobjTypeDataSet = Nothing
        DisplayType()
        dtpBegDate.Value = Today
        dtpEndDate.Value = Today.AddDays(7)
        cboDay.SelectedIndex = DefaultIndexDay
        dtpBegTime.Value = #12/30/1899#
        dtpEndTime.Value = #12/30/1899#
        mobjDataSet = Nothing
        ' Empties the grid as well, so _Date and the IData getter find no row to return.
        ctlGrid.LoadData(0)
        txtDuration.Focus()
    End Sub

    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click
        ' Old results are dropped and the grid emptied first, and DoEvents lets the empty grid
        ' repaint before the blocking search.
        mobjDataSet = Nothing
        ctlGrid.LoadData(0)

        System.Windows.Forms.Application.DoEvents()

        ' Prefixing "0" turns an empty box into 0 instead of a conversion error; "15" becomes
        ' "015", which is 15.
        If CInt("0" & txtDuration.Text) = 0 Then
            MsgBox("Please specify a non-zero duration.", MsgBoxStyle.Exclamation, Me.Text)
            txtDuration.Focus()
        Else
            HeroApplication.WaitCursor(True)
            ' The buttons stay disabled until the search returns, so Find, OK or Clear cannot
            ' start another search during it.
            Enable(False)

            Dim objDS As New HeroClass.SchedulesDataSet
            ' Constraints are off so that child rows can be added before their fields are set.
            objDS.EnforceConstraints = False
            Dim objSchedule As HeroClass.SchedulesDataSet.Schedule = objDS.Schedules.NewSchedule
            ' One Schedule row is the parent of every criterion row added below.
            objDS.Schedules.AddSchedule(objSchedule)

            Dim objScheduleType As HeroClass.SchedulesDataSet.ScheduleType = objDS.ScheduleTypes.NewScheduleType
            objScheduleType.SetParentRow(objSchedule)
            objDS.ScheduleTypes.AddScheduleType(objScheduleType)
            ' "*" is sent when no type is chosen; otherwise the last Code row replaces it.
            objScheduleType.Code = "*"
            If Not mobjTypeDataSet Is Nothing Then
                For Each objSource As HeroClass.CodeComplexDataSet.Code In mobjTypeDataSet.Codes
                    objScheduleType.Code = objSource.Code
                Next
            End If

            Dim objID As HeroClass.SchedulesDataSet.ID = objDS.IDs.NewID
            objID.SetParentRow(objSchedule)
            objDS.IDs.AddID(objID)
            ' Same rule for the provider: "*" unless a RoleID exists, and the last one wins.
            objID.Identifier = "*"
            If Not mobjProviderDataSet Is Nothing Then
                For Each objRoleID As HeroClass.ProviderDataSet.RoleID In mobjProviderDataSet.RoleIDs
                    objID.Identifier = objRoleID.Identifier
                Next
            End If

            Dim objDateRange As HeroClass.SchedulesDataSet.DateRange = objDS.DateRanges.NewDateRange
            objDateRange.SetParentRow(objSchedule)
            objDS.DateRanges.AddDateRange(objDateRange)
            objDateRange.BegDate = dtpBegDate.Value
            objDateRange.EndDate = dtpEndDate.Value
            ' A set end date is moved forward one day so that the whole end day is searched; an
            ' end of the 10th searches up to the start of the 11th.
            If objDateRange.EndDate <> #12/30/1899# Then
                objDateRange.EndDate = objDateRange.EndDate.AddDays(1)
            End If

            Dim objDurationRange As HeroClass.SchedulesDataSet.DurationRange = objDS.DurationRanges.NewDurationRange
            objDurationRange.SetParentRow(objSchedule)
            objDS.DurationRanges.AddDurationRange(objDurationRange)
            objDurationRange.BegDate = #12/30/1899#
            ' The duration is sent as an offset from the empty date; 15 in the box gives that date
            ' plus 15 minutes.
            objDurationRange.EndDate = #12/30/1899#.AddMinutes(CInt("0" & txtDuration.Text))

            Dim objDayRange As HeroClass.SchedulesDataSet.DayRange = objDS.DayRanges.NewDayRange
            objDayRange.SetParentRow(objSchedule)
            objDS.DayRanges.AddDayRange(objDayRange)
            ' Any day other than the default is sent as a January 2000 date whose day of month is
            ' the index plus one; index 3 gives 4 January 2000.
            objDayRange.BegDate = CDate(IIf(cboDay.SelectedIndex = DefaultIndexDay, #12/30/1899#, New Date(2000, 1, cboDay.SelectedIndex + 1)))
            objDayRange.EndDate = #12/30/1899#

            Dim objTimeRange As HeroClass.SchedulesDataSet.TimeRange = objDS.TimeRanges.NewTimeRange
            objTimeRange.SetParentRow(objSchedule)
            objDS.TimeRanges.AddTimeRange(objTimeRange)
            ' A time filter is sent when either time differs from the empty date. The times are
            ' moved onto today, so only the time of day counts.
            If dtpBegTime.Value <> #12/30/1899# Or dtpEndTime.Value <> #12/30/1899# Then
                objTimeRange.BegDate = Today.Add(dtpBegTime.Value.TimeOfDay)
                objTimeRange.EndDate = CDate(IIf(dtpEndTime.Value <> #12/30/1899#, Today.Add(dtpEndTime.Value.TimeOfDay), Today.AddMinutes(-1)))
            Else
                objTimeRange.BegDate = #12/30/1899#
                objTimeRange.EndDate = #12/30/1899#
            End If

            ' The result replaces mobjDataSet, and the grid is reloaded with one row per returned
            ' Schedule.
            mobjDataSet = DirectCast(Utility.ReadExecute(False, 1005, objDS, 1005, 19, Me.Text, ""), HeroClass.SchedulesDataSet)
            ctlGrid.LoadData(mobjDataSet.Schedules.Count)

            HeroApplication.WaitCursor(False)
            Enable(True)
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' With no results yet, OK searches first. The button's DialogResult still closes the form
        ' with OK; the appointment takes the duration searched for.
        If mobjDataSet Is Nothing Then cmdFind_Click(Me, Nothing)
        mobjAppointment.Duration = CInt("0" & txtDuration.Text)
    End Sub

    Private Sub cmdProvider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProvider.Click
        Dim frmFindProvider As New FindProvider
        frmFindProvider.ProviderOnly = True
        frmFindProvider.Referred = True
        frmFindProvider.Wild = True
        DirectCast(frmFindProvider, HeroClass._Interface.IData).DataSet = mobjProviderDataSet
        If frmFindProvider.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            mobjProviderDataSet = CType(DirectCast(frmFindProvider, HeroClass._Interface.IData).DataSet, HeroClass.ProviderDataSet)
            DisplayProvider()
        End If
        frmFindProvider.Dispose()
    End Sub

    Private Sub txtDuration_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDuration.KeyPress
        ' Rejects every character except the digits and Backspace. Backspace sorts below "0", so
        ' it needs its own test, and "a" is rejected by the "> 9" test.
        e.Handled = (e.KeyChar <> Chr(Keys.Back) And e.KeyChar < "0") Or e.KeyChar > "9"
    End Sub

    ''' <summary>
    ''' Opens a lookup on the APPTTYPE code table and seeds it with the current type. On OK it
    ''' copies the lookup's description into each code row and sets the duration from any non-zero
    ''' Data1, where the last non-zero value wins.
    ''' </summary>
    Private Sub txtType_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtType.DoubleClick
        Dim objLookUp As HeroClass._Interface.ILookUp
        Dim objLookUpInfo As New HeroControl.LookUpInfo

        objLookUpInfo.Name = "Type"
        objLookUpInfo.CodeTable = "APPTTYPE"
        objLookUpInfo.DataSet = HeroControl.LookUpInfo.LookUpDataSet.ScheduleType
        objLookUpInfo.Wild = True

        objLookUp = New LookUpCode
        DirectCast(objLookUp, LookUpCode).Wild = True
        DirectCast(objLookUp, HeroClass._Interface.IData).DataSet = mobjTypeDataSet
        objLookUp.LookUpInfo = objLookUpInfo
        If DirectCast(objLookUp, Windows.Forms.Form).ShowDialog(Me) = DialogResult.OK Then
            mobjTypeDataSet = DirectCast(DirectCast(objLookUp, HeroClass._Interface.IData).DataSet, HeroClass.CodeComplexDataSet)

            If Not mobjTypeDataSet Is Nothing Then
                For Each objSource As HeroClass.CodeComplexDataSet.Code In mobjTypeDataSet.Codes
                    objSource.Description = objLookUp.Description
                Next

                For Each objSource As HeroClass.CodeComplexDataSet.CodeComplex In mobjTypeDataSet.CodeComplexes
                    Dim intDuration As Integer = objSource.Data1
                    If intDuration <> 0 Then txtDuration.Text = CStr(intDuration)
                Next

            End If
            DisplayType()
        End If

        ' The lookup form is disposed whether or not the user pressed OK.
        DirectCast(objLookUp, Windows.Forms.Form).Dispose()
    End Sub

    Private Sub txtType_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtType.KeyDown
        If e.KeyCode = Keys.Delete Then
            ' Delete also opens the lookup; the type can only be changed through it.
            txtType_DoubleClick(sender, Nothing)
        End If
    End Sub

    Private Sub txtType_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtType.KeyPress
        txtType_DoubleClick(sender, Nothing)
        ' Marking the key handled keeps typed text out of the box; any key only opens the lookup.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The columns are added in ColumnIndex order; a new column needs a matching enum entry in the
    ''' same position.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Date"))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Long, "Day"))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Time, "Beg."))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Type", , 50))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Provider", , 90))
    End Sub

    ''' <summary>
    ''' Relies on relation positions: Schedules relation 0 leads to ScheduleTypes and 1 to
    ''' ProviderSchedules, and ProviderSchedules relation 1 leads to Names.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intRow As Integer
        Dim objRelationScheduleSchedules As DataRelation = mobjDataSet.Schedules.ChildRelations(0)
        Dim objRelationScheduleProviderSchedules As DataRelation = mobjDataSet.Schedules.ChildRelations(1)
        Dim objRelationProviderSchedulesNames As DataRelation = mobjDataSet.ProviderSchedules.ChildRelations(1)
        For Each objSource As HeroClass.SchedulesDataSet.Schedule In mobjDataSet.Schedules
            ctlGrid.Item(intRow, ColumnIndex._Date) = objSource.BegDate.Date
            ctlGrid.Item(intRow, ColumnIndex.Day) = objSource.BegDate.Date
            ' The begin time is moved onto today so that the time column shows only the time of
            ' day.
            ctlGrid.Item(intRow, ColumnIndex.Begin) = Today.Add(objSource.BegDate.TimeOfDay)

            For Each objScheduleType As HeroClass.SchedulesDataSet.ScheduleType In objSource.GetChildRows(objRelationScheduleSchedules)
                ctlGrid.Item(intRow, ColumnIndex.Type) = objScheduleType.Code
            Next

            For Each objSourceProviderSchedule As HeroClass.SchedulesDataSet.ProviderSchedule In objSource.GetChildRows(objRelationScheduleProviderSchedules)
                For Each objSourceName As HeroClass.SchedulesDataSet.Name In objSourceProviderSchedule.GetChildRows(objRelationProviderSchedulesNames)
                ' The provider is shown as last name plus first initial; when there are several
                ' names, the last one written stays.
                ctlGrid.Item(intRow, ColumnIndex.Provider) = objSourceName.LastName & ", " & Mid(objSourceName.FirstName, 1, 1)
                Next
            Next
            ' Grid row n always holds Schedules row n, which _Date and the IData getter depend on
            ' when they index by ctlGrid.Row.
            intRow += 1
        Next
        ctlGrid.Col = ColumnIndex._Date
        ctlGrid.Focus()
    End Sub

    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
        ' Opening a row acts like OK, so the caller gets the same result as with the button.
        cmdOK.PerformClick()
    End Sub

    Private Sub objTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles objTimer.Tick
        ' The timer is stopped first so that the search runs only once.
        objTimer.Stop()
        cmdFind_Click(Me, Nothing)
    End Sub

    Private Sub Enable(ByVal blnEnable As Boolean)
        cmdOK.Enabled = blnEnable
        cmdCancel.Enabled = blnEnable
        cmdClear.Enabled = blnEnable
        cmdFind.Enabled = blnEnable
    End Sub

#Region "IData"

    ''' <summary>
    ''' Builds a new ProviderDataSet with one Provider, Role, RoleID, RoleType and Name from the
    ''' selected row's provider, for the caller to read after OK. Role types coded "REF" are
    ''' skipped, and the last match wins. With no results or no valid row the getter ends without a
    ''' Return and gives Nothing. The setter ignores its value.
    ''' </summary>
    Private Property [_DataSet]() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get
            If Not mobjDataSet Is Nothing Then
                If ctlGrid.Row < mobjDataSet.Schedules.Count Then
                    Dim objDS As New HeroClass.ProviderDataSet
                    ' Constraints are off so that the skeleton rows can be linked before any
                    ' fields are filled.
                    objDS.EnforceConstraints = False
                    Dim objProvider As HeroClass.ProviderDataSet.Provider = objDS.Providers.NewProvider
                    objDS.Providers.AddProvider(objProvider)
                    Dim objRole As HeroClass.ProviderDataSet.Role = objDS.Roles.NewRole
                    objRole.SetParentRow(objProvider)
                    objDS.Roles.AddRole(objRole)
                    Dim objRoleID As HeroClass.ProviderDataSet.RoleID = objDS.RoleIDs.NewRoleID
                    objRoleID.SetParentRow(objRole)
                    objDS.RoleIDs.AddRoleID(objRoleID)
                    Dim objRoleType As HeroClass.ProviderDataSet.RoleType = objDS.RoleTypes.NewRoleType
                    objRoleType.SetParentRow(objRole)
                    objDS.RoleTypes.AddRoleType(objRoleType)
                    Dim objName As HeroClass.ProviderDataSet.Name = objDS.Names.NewName
                    objName.SetParentRow(objProvider)
                    objDS.Names.AddName(objName)

                    Dim objSchedule As HeroClass.SchedulesDataSet.Schedule = mobjDataSet.Schedules.Item(ctlGrid.Row)

                    Dim objRelationScheduleProviderSchedules As DataRelation = mobjDataSet.Schedules.ChildRelations(1)
                    ' Relation positions: ProviderSchedules relations 0 and 1 lead to Roles and
                    ' Names, and Roles relations 0 and 1 lead to RoleTypes and RoleIDs.
                    Dim objRelationProviderScheduleRoles As DataRelation = mobjDataSet.ProviderSchedules.ChildRelations(0)
                    Dim objRelationProviderSchedulesNames As DataRelation = mobjDataSet.ProviderSchedules.ChildRelations(1)
                    Dim objRelationRolesRoleTypes As DataRelation = mobjDataSet.Roles.ChildRelations(0)
                    Dim objRelationRolesRoleIDs As DataRelation = mobjDataSet.Roles.ChildRelations(1)
                    For Each objProviderSchedule As HeroClass.SchedulesDataSet.ProviderSchedule In objSchedule.GetChildRows(objRelationScheduleProviderSchedules)
                        For Each objSourceRole As HeroClass.SchedulesDataSet.Role In objProviderSchedule.GetChildRows(objRelationProviderScheduleRoles)
                            For Each objSourceRoleType As HeroClass.SchedulesDataSet.RoleType In objSourceRole.GetChildRows(objRelationRolesRoleTypes)
                                If objSourceRoleType.Code <> "REF" Then
                                    objRoleType.Code = objSourceRoleType.Code

                                    For Each objSourceRoleID As HeroClass.SchedulesDataSet.RoleID In objSourceRole.GetChildRows(objRelationRolesRoleIDs)
                                        objRoleID.Identifier = objSourceRoleID.Identifier
                                    Next

                                End If
                            Next

                        Next

                        For Each objProviderScheduleName As HeroClass.SchedulesDataSet.Name In objProviderSchedule.GetChildRows(objRelationProviderSchedulesNames)
                            objName.LastName = objProviderScheduleName.LastName
                            objName.FirstName = objProviderScheduleName.FirstName
                        Next

                    Next
                    Return objDS
                End If
            End If
        End Get
        Set(ByVal Value As System.Data.DataSet)
            'do nothing
        End Set
    End Property

    Private Sub [Clear]() Implements HeroClass._Interface.IData.Clear
        'do nothing
    End Sub

    Private Sub LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
        'do nothing
    End Sub

#End Region

End Class
