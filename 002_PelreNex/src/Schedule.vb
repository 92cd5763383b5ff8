' Edits one provider's schedule entries in a grid for a chosen date range, and can copy the
' entries from that range forward across a later range. Activate sets the range pickers on first
' use and calls SelectRefresh, which clears the parent form's schedule rows, reads the range into
' the parent's provider data set and reloads the grid. The grid raises events (BuildLayout,
' DataLoad, DefaultLoad, PostDE and others) that this control answers. LoadDataSet writes the grid
' back into a provider data set by matching rows on date, begin time and type code. mobjDataSet
' being set marks that a refresh has happened, and most paths check it first.
Imports C1.Win.C1FlexGrid

Public Class Schedule

    Inherits System.Windows.Forms.UserControl
    Implements HeroClass._Interface.IData

    ''' <summary>
    ''' Write-only. It only takes effect on the next Activate while no data set is loaded, and
    ''' DefaultLoad uses it as the date for new rows.
    ''' </summary>
    Public WriteOnly Property EditScheduleDate() As DateTime
        Set(ByVal Value As DateTime)
            mblnEditScheduleDate = True
            mdtmEditScheduleDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs its setup only while mobjDataSet is Nothing, so later activations keep the current
    ''' range and grid.
    ''' </summary>
    Public Sub Activate()

        If mobjDataSet Is Nothing Then

            'Set date pickers

            Application.DoEvents()

            ' Week mode is turned off before the dates are set, because the pickers' ValueChanged
            ' handler rounds to Sunday and Saturday while chkWeek is checked and would move the
            ' edit date.
            If mblnEditScheduleDate Then
                chkWeek.Checked = False
                dtpBegSelectDate.Value = mdtmEditScheduleDate
                dtpEndSelectDate.Value = mdtmEditScheduleDate
            Else
                chkWeek.Checked = True
                ' Sunday has DayOfWeek 0, so subtracting DayOfWeek goes back to the current
                ' Sunday. On a Wednesday (3) that is three days back, and the end is six days
                ' later, a Saturday.
                dtpBegSelectDate.Value = Today.AddDays(0 - Today.DayOfWeek)
                dtpEndSelectDate.Value = dtpBegSelectDate.Value.AddDays(6)
            End If

            'Select refresh

            SelectRefresh(True)

        End If

    End Sub

    ''' <summary>
    ''' The parent form must implement IData. Its DataSet is the provider data set shared with the
    ''' form, which SelectRefresh fills and cancels.
    ''' </summary>
    Private ReadOnly Property FormData() As HeroClass._Interface.IData
        Get

            'Return form data

            FormData = DirectCast(Me.ParentForm, HeroClass._Interface.IData)

        End Get
    End Property

    ''' <summary>
    ''' #12/30/1899# is the date these controls treat as empty, so a row counts only once its Date
    ''' cell holds a real date.
    ''' </summary>
    Private ReadOnly Property ValidRow(ByVal intRow As Integer) As Boolean

        Get

            'Is valid if date is not empty

            ValidRow = (CDate(ctlGrid.Item(intRow, ColumnIndex._Date, False)) <> #12/30/1899#)

        End Get

    End Property

    ''' <summary>
    ''' The button index in the toolbar is compared with ToolBarIndex, so separators take up index
    ''' slots and the enum order must follow the button order.
    ''' </summary>
    Private Sub tlbMain_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick

        'Press button

        Select Case tlbMain.Buttons.IndexOf(e.Button)

            Case ToolBarIndex.NewType

                Call mnuNewType_Click(Me, Nothing)

            Case ToolBarIndex.OpenType

                Call mnuOpenType_Click(Me, Nothing)

            Case ToolBarIndex.Save

                Call HeroApplication.Save()

            Case ToolBarIndex.SaveAndClose

                Call HeroApplication.SaveAndClose()

            Case ToolBarIndex.LookUp

                Call ctlGrid.LookUpCode()

            Case ToolBarIndex.DeleteItem

                Call ctlGrid.DeleteItem()

        End Select

    End Sub

    Private Sub Schedule_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objMenuItem As MenuItem

        'Build context menu

        Me.ContextMenu = New ContextMenu
        ' These items carry the Ctrl+N and Ctrl+O shortcuts bound to the type handlers. They are
        ' hidden just after, so the menu shows no entries.
        Me.ContextMenu.MenuItems.Add(New MenuItem(vbNullString, AddressOf mnuNewType_Click, Shortcut.CtrlN))
        Me.ContextMenu.MenuItems.Add(New MenuItem(vbNullString, AddressOf mnuOpenType_Click, Shortcut.CtrlO))
        For Each objMenuItem In Me.ContextMenu.MenuItems
            objMenuItem.Visible = False
        Next

        'Form has loaded
        mblnLoaded = True

        'Load grid

        If Not mobjDataSet Is Nothing Then
            ' Covers the case where SelectRefresh ran before Load. SelectRefresh skips the grid
            ' load until mblnLoaded is set, so whichever of the two runs last fills the grid.
            Call ctlGrid.LoadData(mobjDataSet.Schedules.Count)
        End If

    End Sub

    Private Sub Schedule_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        'Resize grid

        ctlGrid.Width = Me.ClientSize.Width
        ' The grid fills the full width and the height below its own top, leaving the date
        ' controls above it visible.
        ctlGrid.Height = Me.ClientSize.Height - ctlGrid.Top

    End Sub

    Private Sub chkWeek_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWeek.Click

        ' Ticking week mode rounds the current picker values at once, without waiting for a date
        ' change.
        Call dtpDate_ValueChanged()

    End Sub

    ''' <summary>
    ''' With week mode on, begin dates move back to Sunday and end dates move forward to Saturday,
    ''' e.g. a Thursday end (4) gains two days. Setting Value here raises ValueChanged again, but
    ''' the second pass finds the dates already aligned, so it stops there. Empty pickers are left
    ''' alone.
    ''' </summary>
    Private Sub dtpDate_ValueChanged() Handles dtpBegSelectDate.ValueChanged, dtpBegRepeatDate.ValueChanged, dtpEndSelectDate.ValueChanged, dtpEndRepeatDate.ValueChanged

        'Round dates

        If chkWeek.Checked Then
            If dtpBegSelectDate.Value <> #12/30/1899# Then
                dtpBegSelectDate.Value = dtpBegSelectDate.Value.AddDays(0 - dtpBegSelectDate.Value.DayOfWeek)
            End If
            If dtpEndSelectDate.Value <> #12/30/1899# Then
                dtpEndSelectDate.Value = dtpEndSelectDate.Value.AddDays(6 - dtpEndSelectDate.Value.DayOfWeek)
            End If
            If dtpBegRepeatDate.Value <> #12/30/1899# Then
                dtpBegRepeatDate.Value = dtpBegRepeatDate.Value.AddDays(0 - dtpBegRepeatDate.Value.DayOfWeek)
            End If
            If dtpEndRepeatDate.Value <> #12/30/1899# Then
                dtpEndRepeatDate.Value = dtpEndRepeatDate.Value.AddDays(6 - dtpEndRepeatDate.Value.DayOfWeek)
            End If
        End If

    End Sub

    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        Dim intCount As Integer
        Dim intOffset As Integer
        Dim intDays As Integer
        Dim intRow As Integer

        'Check provider data

        If DirectCast(FormData.DataSet, HeroClass.ProviderDataSet).Providers.Count = 0 Then
            ' Without at least one provider row, SelectRefresh builds no date ranges to read.
            Call MsgBox("WARNING: Please specify and save provider demographics first of all.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.ParentForm.Text)
            Exit Sub
        End If

        'Select refresh

        If Not SelectRefresh(True) Then
            Exit Sub
        End If

        'Check for schedule in select dates

        If mobjDataSet.Schedules.Count = 0 Then
            ' An OK-only box can only return Ok, so each of these checks ends the handler.
            If MsgBoxResult.Ok = MsgBox("WARNING: Please specify a select date range with schedule items.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.ParentForm.Text) Then
                Exit Sub
            End If
        End If

        'Validate dates

        If dtpEndSelectDate.Value >= dtpBegRepeatDate.Value Then
            If MsgBoxResult.Ok = MsgBox("WARNING: Please specify a repeat date range past select date range.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.ParentForm.Text) Then
                Exit Sub
            End If
        End If

        If dtpEndRepeatDate.Value < dtpBegRepeatDate.Value Then
            If MsgBoxResult.Ok = MsgBox("WARNING: Please specify a proper repeat date range.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.ParentForm.Text) Then
                Exit Sub
            End If
        End If

        ' Inclusive length of the select range: Sunday to the next Saturday is 6 days apart plus
        ' 1, giving 7.
        intDays = dtpEndSelectDate.Value.Subtract(dtpBegSelectDate.Value).Days + 1

        If intDays <= 0 Then
            If MsgBoxResult.Ok = MsgBox("WARNING: Please specify a proper select date range.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.ParentForm.Text) Then
                Exit Sub
            End If
        End If

        ' Only a 7-day range gets past without a prompt. 10 days gets the uneven-weeks prompt,
        ' while 14 or 5 days get the single-week prompt.
        If intDays > 7 And (intDays Mod 7) <> 0 Then
            If MsgBoxResult.Cancel = MsgBox("WARNING: Select date range is not an even number of weeks.  Continue?", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel, Me.ParentForm.Text) Then
                Exit Sub
            End If
        ElseIf intDays <> 7 Then
            If MsgBoxResult.Cancel = MsgBox("WARNING: Select date range is not a single week.  Continue?", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel, Me.ParentForm.Text) Then
                Exit Sub
            End If
        End If

        'Ask first

        If MsgBoxResult.Cancel = MsgBox("WARNING: About to copy schedule from selected date range.  Continue?", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel, Me.ParentForm.Text) Then
            Exit Sub
        End If

        'Let's be nice

        Application.DoEvents()

        'Copy schedule

        intCount = ctlGrid.RowCount
        ' Shift from the select range to the first repeat period, e.g. a repeat starting two weeks
        ' after the select begin gives 14.
        intOffset = dtpBegRepeatDate.Value.Subtract(dtpBegSelectDate.Value).Days

        ' intRow starts at 0. Each pass copies one source row, moved by intOffset, to the end of
        ' the grid, and stops once that moved date would pass the repeat end.
        Do While CType(ctlGrid.Item(intRow, ColumnIndex._Date, False), Date).AddDays(intOffset) <= dtpEndRepeatDate.Value

            'Add row

            ctlGrid.RowCount += 1

            'Copy row

            ctlGrid.Item(intCount, ColumnIndex._Date, False) = CType(ctlGrid.Item(intRow, ColumnIndex._Date, False), Date).AddDays(intOffset)
            ' Day holds the same date value as the Date column, as in DataLoad, and the grid shows
            ' it as a weekday.
            ctlGrid.Item(intCount, ColumnIndex.Day, False) = CType(ctlGrid.Item(intRow, ColumnIndex._Date, False), Date).AddDays(intOffset)
            ' Begin and End are moved by the same days, but DataLoad and LoadDataSet only use
            ' their time of day.
            ctlGrid.Item(intCount, ColumnIndex.Begin, False) = CType(ctlGrid.Item(intRow, ColumnIndex.Begin, False), Date).AddDays(intOffset)
            ctlGrid.Item(intCount, ColumnIndex._End, False) = CType(ctlGrid.Item(intRow, ColumnIndex._End, False), Date).AddDays(intOffset)
            ctlGrid.Item(intCount, ColumnIndex.TypeCode, False) = ctlGrid.Item(intRow, ColumnIndex.TypeCode, False)
            ctlGrid.Item(intCount, ColumnIndex.TypeDescription, False) = ctlGrid.Item(intRow, ColumnIndex.TypeDescription, False)
            ctlGrid.Item(intCount, ColumnIndex.Blocked, False) = ctlGrid.Item(intRow, ColumnIndex.Blocked, False)
            ctlGrid.Item(intCount, ColumnIndex.Duration, False) = ctlGrid.Item(intRow, ColumnIndex.Duration, False)
            ctlGrid.Item(intCount, ColumnIndex.DefaultDuration, False) = ctlGrid.Item(intRow, ColumnIndex.DefaultDuration, False)
            ctlGrid.Item(intCount, ColumnIndex.OverBook, False) = ctlGrid.Item(intRow, ColumnIndex.OverBook, False)
            ctlGrid.Item(intCount, ColumnIndex.Description, False) = ctlGrid.Item(intRow, ColumnIndex.Description, False)
            ctlGrid.Item(intCount, ColumnIndex.CancelPeriod, False) = ctlGrid.Item(intRow, ColumnIndex.CancelPeriod, False)
            ctlGrid.Item(intCount, ColumnIndex.Access, False) = ctlGrid.Item(intRow, ColumnIndex.Access, False)

            'Date/time of next row

            intRow += 1

            ' Past the last source row, intRow reaches the first appended copy, whose date lies
            ' beyond the select end. The source restarts at row 0 and the offset grows by one
            ' period, e.g. 14 then 21 for a 7-day range.
            If CType(ctlGrid.Item(intRow, ColumnIndex._Date, False), Date) > dtpEndSelectDate.Value Then
                intRow = 0
                intOffset += intDays
            End If

            'Increment count

            intCount += 1

        Loop

        'Select refresh

        dtpEndSelectDate.Value = dtpEndRepeatDate.Value

    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click

        'Delete grid

        If MsgBoxResult.Ok = MsgBox("WARNING: Are you sure you want to delete all the selected schedule items?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation, Me.ParentForm.Text) Then
            ' Loading zero rows empties the grid. Schedules are removed from the provider data set
            ' only when LoadDataSet later finds no matching row.
            Call ctlGrid.LoadData(0)
        End If

    End Sub

    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click

        ' Refresh to selected screen date range

        Call SelectRefresh(True)

    End Sub

    ''' <summary>
    ''' Returns True after reading, and False (the default) when the ClosingForm check stops it.
    ''' blnCheck False skips that check and the clearing of schedules, which is how the DataSet
    ''' setter re-reads.
    ''' </summary>
    Private Function SelectRefresh(ByVal blnCheck As Boolean) As Boolean
        Dim objProviderDataSet As HeroClass.ProviderDataSet
        Dim intCount As Integer
        Dim objDataTable As DataTable
        Dim objRole As HeroClass.ProviderDataSet.Role
        Dim objDateRange As HeroClass.ProviderDataSet.DateRange

        'Check for form change

        If blnCheck And Not mobjDataSet Is Nothing Then
            ' Only when data is already loaded does the parent form's ClosingForm decide whether
            ' to go on. A True result leaves the grid and data set untouched.
            If HeroApplication.ClosingForm(Me.ParentForm) Then
                Exit Function
            End If
            ' Deleting the parent's schedule rows and then calling AcceptChanges removes them
            ' outright, rather than leaving pending deletions, so the merge below brings in only
            ' the new range.
            objDataTable = DirectCast(FormData.DataSet, HeroClass.ProviderDataSet).Schedules
            For intCount = 0 To objDataTable.Rows.Count - 1
                objDataTable.Rows(intCount).Delete()
            Next
            FormData.DataSet.AcceptChanges()
        End If

        'Build local provider data set

        objProviderDataSet = DirectCast(FormData.DataSet.Copy, HeroClass.ProviderDataSet)

        'Check for providers

        If objProviderDataSet.Providers.Count <> 0 Then

            'Set modified code

            objProviderDataSet.Providers(0).ModifyRead = Me.Name

            'Loop thru roles

            For Each objRole In objProviderDataSet.Roles

                ' Each role gets its own date range row covering the picker range.
                objDateRange = objProviderDataSet.DateRanges.NewDateRange

                'Add new date range

                objDateRange.SetParentRow(objRole)
                objProviderDataSet.DateRanges.AddDateRange(objDateRange)

                'Set begin / end dates

                objDateRange.BegDate = dtpBegSelectDate.Value
                objDateRange.EndDate = dtpEndSelectDate.Value
                ' The end is moved one day past the selected end date, so a range ending Saturday
                ' is sent with the following Sunday at midnight. An empty end date is sent
                ' unchanged.
                If objDateRange.EndDate <> #12/30/1899# Then
                    objDateRange.EndDate = objDateRange.EndDate.AddDays(1)
                End If

            Next

        End If

        'Read data for given date range

        cmdRefresh.Enabled = False

        HeroApplication.WaitCursor(True)

        ' The result of the read is merged into the parent form's data set, which is where the
        ' grid reads from through mobjDataSet.
        FormData.DataSet.Merge(Utility.ReadExecute(False, 13, objProviderDataSet, 13, 19, "", ""))

        HeroApplication.WaitCursor(False)

        cmdRefresh.Enabled = True

        'Set select refresh

        mobjDataSet = DirectCast(FormData.DataSet, HeroClass.ProviderDataSet)

        'Load grid

        If mblnLoaded Then
            Call ctlGrid.LoadData(mobjDataSet.Schedules.Count)
        End If

        'Select refresh has occured

        Return True

    End Function

    ''' <summary>
    ''' Columns are added in ColumnIndex order, since every cell access addresses columns by that
    ''' enum. Request has no column here.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        Dim objLookUpInfo As HeroControl.LookUpInfo

        'Build columns

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType._Date, "Date", , , , , , , , True))     'Date
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Day, "Day", , , , , , True))             'Day
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Time, "Beg.", "Begin Time", , , , , , , True))          'Begin Time
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Time, "End", "End Time"))                'End Time

        objLookUpInfo = New HeroControl.LookUpInfo
        objLookUpInfo.Name = "Type"
        ' 4 and 5 are ColumnIndex.TypeCode and TypeDescription, so a lookup fills both the code
        ' and its description.
        objLookUpInfo.ColumnCode = 4
        objLookUpInfo.ColumnSearch = 4
        objLookUpInfo.ColumnDescription = 5
        objLookUpInfo.CodeTable = "APPTTYPE"
        objLookUpInfo.DataSet = 23
        objLookUpInfo.IsColor = True
        objLookUpInfo.Wild = True

        ' The Type and Type Description columns share one LookUpInfo, and mnuNewType_Click and
        ' mnuOpenType_Click read it back through the TypeCode column.
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Code, "Type", , 50, 4, True, , , True, True, objLookUpInfo))                 'Type
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Code, "Type Description", , 120, , , True, , True, , objLookUpInfo))          'Type Description

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Status, "B", "Blocked"))         'Blocked
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.NumericInteger, "Dur.", "Duration", 30, 3))                                'Duration
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.NumericInteger, "Def.", "Default Duration", 30, 3))                        'Default Duration
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.NumericInteger, "O.B. %", "OverBook % Warning", 30, 3))                    'OverBook
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Code, "Description", , 150, 80))                                  'Description
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.NumericInteger, "Cancel", "Cancel Period", 45, 3, , True))               'Cancel Period
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Status, "A", "Access", , , , True))                               'Access

    End Sub

    ''' <summary>
    ''' The grid caption is the control's Name.
    ''' </summary>
    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption

        'Set caption

        strCaption = Me.Name

    End Sub

    ''' <summary>
    ''' Fills one grid row per schedule in data set order, relying on the grid already having
    ''' Schedules.Count rows from LoadData.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intRow As Integer
        Dim objSchedule As HeroClass.ProviderDataSet.Schedule
        Dim objDataRelation As DataRelation
        Dim objScheduleType As HeroClass.ProviderDataSet.ScheduleType

        'Get data relation

        objDataRelation = mobjDataSet.Schedules.ChildRelations(0)

        'Load grid

        For Each objSchedule In mobjDataSet.Schedules

            ctlGrid.Item(intRow, ColumnIndex._Date, False) = objSchedule.BegDate.Date
            ctlGrid.Item(intRow, ColumnIndex.Day, False) = objSchedule.BegDate.Date
            ' Times are shown on today's date because only their time of day matters. LoadDataSet
            ' joins them back onto the Date column.
            ctlGrid.Item(intRow, ColumnIndex.Begin, False) = Today.Add(objSchedule.BegDate.TimeOfDay)
            ctlGrid.Item(intRow, ColumnIndex._End, False) = Today.Add(objSchedule.EndDate.TimeOfDay)

            'Set child data

            For Each objScheduleType In objSchedule.GetChildRows(objDataRelation)
                ctlGrid.Item(intRow, ColumnIndex.TypeCode, False) = objScheduleType.Code
                ctlGrid.Item(intRow, ColumnIndex.TypeDescription, False) = objScheduleType.Description
            Next

            'Set data

            ctlGrid.Item(intRow, ColumnIndex.Blocked, False) = objSchedule.Blocked
            ctlGrid.Item(intRow, ColumnIndex.Duration, False) = objSchedule.Duration
            ctlGrid.Item(intRow, ColumnIndex.DefaultDuration, False) = objSchedule.DefaultDuration
            ctlGrid.Item(intRow, ColumnIndex.OverBook, False) = objSchedule.OverBook
            ctlGrid.Item(intRow, ColumnIndex.Description, False) = objSchedule.Description
            ctlGrid.Item(intRow, ColumnIndex.CancelPeriod, False) = objSchedule.CancelPeriod
            ctlGrid.Item(intRow, ColumnIndex.Access, False) = objSchedule.Access

            'Set cursor on date field in column one

            ctlGrid.Col = ColumnIndex._Date

            'Increment row

            intRow += 1

        Next

    End Sub

    ''' <summary>
    ''' Fills the new last row the grid has just added: date, day, begin and end all take the
    ''' default date at midnight, overbook 100 and cancel period 0.
    ''' </summary>
    Private Sub ctlGrid_DefaultLoad() Handles ctlGrid.DefaultLoad
        Dim dtmDefault As Date

        dtmDefault = Today

        'Check for schedule date

        If mblnEditScheduleDate Then
            dtmDefault = mdtmEditScheduleDate
        End If

        'Set default values

        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex._Date, False) = dtmDefault
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Day, False) = dtmDefault
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Begin, False) = dtmDefault
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex._End, False) = dtmDefault
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.OverBook, False) = 100
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.CancelPeriod, False) = 0

    End Sub

    Private Sub ctlGrid_IsEditable(ByRef blnIsEditable As Boolean) Handles ctlGrid.IsEditable

        'Grid is editable

        blnIsEditable = True

    End Sub

    ''' <summary>
    ''' A new row may be appended only when the last row has a date, so an unfinished empty row
    ''' cannot be followed by another.
    ''' </summary>
    Private Sub ctlGrid_OkAppend(ByRef blnOkAppend As Boolean) Handles ctlGrid.OkAppend

        'Is OK to append after valid row

        blnOkAppend = ValidRow(ctlGrid.RowCount - 1)

    End Sub

    Private Sub ctlGrid_OkDelete(ByRef blnOkDelete As Boolean, ByVal intRow As Integer) Handles ctlGrid.OkDelete

        'OK to delete any row

        blnOkDelete = True

    End Sub

    ''' <summary>
    ''' Runs after a cell edit and keeps the derived cells in step with the one that changed.
    ''' </summary>
    Private Sub ctlGrid_PostDE(ByVal intRow As Integer, ByVal intCol As Integer, ByVal objDataSet As System.Data.DataSet, ByVal objLookUp As HeroClass._Interface.ILookUp) Handles ctlGrid.PostDE
        Dim objCodeComplex As HeroClass.CodeComplexDataSet.CodeComplex
        Dim intMinutes As Integer

        Select Case intCol

            Case ColumnIndex._Date

                'Set day from date

                ctlGrid.Item(intRow, ColumnIndex.Day, False) = ctlGrid.Item(intRow, ColumnIndex._Date, False)

            Case ColumnIndex.TypeCode

                'Check for code complex dataset

                If Not objDataSet Is Nothing Then

                    'Loop thru schedule type code complex

                    For Each objCodeComplex In DirectCast(objDataSet, HeroClass.CodeComplexDataSet).CodeComplexes
                        ' Each code complex row with a nonzero Data1 overwrites both durations, so
                        ' the last nonzero one wins. A zero keeps the durations already in the
                        ' row.
                        intMinutes = objCodeComplex.Data1
                        If intMinutes <> 0 Then
                            ctlGrid.Item(intRow, ColumnIndex.Duration, False) = intMinutes
                            ctlGrid.Item(intRow, ColumnIndex.DefaultDuration, False) = intMinutes
                        End If
                    Next

                End If

        End Select

    End Sub

    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey

        'Set registry key

        strRegistryKey = Me.Name & GridVersion

    End Sub

    ''' <summary>
    ''' Setting the DataSet to Nothing reloads the grid from the parent's current data without
    ''' reading again.
    ''' </summary>
    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad

        ' Set data set to nothing

        DataSet = Nothing

    End Sub

    Private Property DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get

            ' The getter always returns Nothing. Only the setter holds logic.
            Return Nothing

        End Get
        Set(ByVal Value As System.Data.DataSet)

            'Should be reading select date range

            If Not mobjDataSet Is Nothing Then

                'New data set

                If Value Is Nothing Then

                    'Refresh with parent data set

                    mobjDataSet = DirectCast(FormData.DataSet, HeroClass.ProviderDataSet)
                    ' Re-binds to the parent's data set, which may have been replaced, before
                    ' reloading the grid.
                    ctlGrid.LoadData(mobjDataSet.Schedules.Count)

                Else

                    'Read date range data
                    Call SelectRefresh(False)

                End If

            End If

        End Set
    End Property

    ''' <summary>
    ''' Empties the grid and clears mobjDataSet, so the next Activate sets the dates again and
    ''' refreshes.
    ''' </summary>
    Private Sub HeroClass_Interface_IData_Clear() Implements HeroClass._Interface.IData.Clear

        'Set all references to nothing

        ctlGrid.LoadData(0)
        mobjDataSet = Nothing

    End Sub

    ''' <summary>
    ''' Writes the grid into the given provider data set for the first provider. Grid rows without a
    ''' date are skipped, and the whole call does nothing before a refresh or when no provider
    ''' exists.
    ''' </summary>
    Private Sub HeroClass_Interface_IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
        Dim intRow As Integer
        Dim blnFind As Boolean
        Dim objProviderDataSet As HeroClass.ProviderDataSet
        Dim objProvider As HeroClass.ProviderDataSet.Provider
        Dim objSchedule As HeroClass.ProviderDataSet.Schedule
        Dim objDataRelation As DataRelation
        Dim objScheduleType As HeroClass.ProviderDataSet.ScheduleType
        Dim strType As String

        'Check for an odd case

        If mobjDataSet Is Nothing Then
            Exit Sub
        End If

        'Let's call the provider object provider, and the other object schedule

        objProviderDataSet = DirectCast(objDataSet, HeroClass.ProviderDataSet)
        If objProviderDataSet.Providers.Count = 0 Then
            Exit Sub
        End If

        HeroApplication.WaitCursor(True)

        objProvider = objProviderDataSet.Providers(0)

        'Get a data relation

        objDataRelation = objProviderDataSet.Schedules.ChildRelations(0)

        'Set all records to deleted (the default)

        For Each objSchedule In objProviderDataSet.Schedules
            objSchedule.Deleted = True
        Next

        'Find the record or realize that we should add a new record for the given id and relative

        For intRow = 0 To ctlGrid.RowCount - 1

            If ValidRow(intRow) Then
                blnFind = False
                For Each objSchedule In objProviderDataSet.Schedules
                    ' A schedule matches a row when the dates agree and the begin time of day
                    ' agrees. Adding both times to Today compares only their time of day.
                    If objSchedule.BegDate.Date = CType(ctlGrid.Item(intRow, ColumnIndex._Date, False), Date).Date And Today.Add(objSchedule.BegDate.TimeOfDay) = Today.Add(CType(ctlGrid.Item(intRow, ColumnIndex.Begin, False), Date).TimeOfDay) Then
                        'compare the two schedule type codes
                        strType = ""
                        For Each objScheduleType In objSchedule.GetChildRows(objDataRelation)
                            strType = objScheduleType.Code
                        Next
                        ' The type code is compared last. A schedule with no type rows compares as
                        ' an empty code, so it matches a row whose type cell is empty.
                        blnFind = (strType = CStr(ctlGrid.Item(intRow, ColumnIndex.TypeCode, False)))
                        If blnFind Then
                            Exit For
                        End If
                    End If
                Next

                ' When two grid rows share date, begin time and type, both match the same
                ' schedule, and the later row's values overwrite the earlier.
                If blnFind Then

                    'Record already exists -- no deletion flag

                    objSchedule.Deleted = False

                Else

                    'Add a new record

                    objSchedule = objProviderDataSet.Schedules.NewSchedule
                    objSchedule.SetParentRow(objProvider)
                    objProviderDataSet.Schedules.AddSchedule(objSchedule)
                    objScheduleType = objProviderDataSet.ScheduleTypes.NewScheduleType
                    objScheduleType.SetParentRow(objSchedule)
                    objProviderDataSet.ScheduleTypes.AddScheduleType(objScheduleType)

                End If

                'Set data

                objSchedule.BegDate = CType(ctlGrid.Item(intRow, ColumnIndex._Date, False), Date).Add(CType(ctlGrid.Item(intRow, ColumnIndex.Begin, False), Date).TimeOfDay)
                objSchedule.EndDate = CType(ctlGrid.Item(intRow, ColumnIndex._Date, False), Date).Add(CType(ctlGrid.Item(intRow, ColumnIndex._End, False), Date).TimeOfDay)

                'Set child data

                For Each objScheduleType In objSchedule.GetChildRows(objDataRelation)
                    objScheduleType.Code = ctlGrid.Item(intRow, ColumnIndex.TypeCode, False)
                    ' A code table is named only when a type code is present. An empty code stores
                    ' an empty table.
                    objScheduleType.CodeTable = IIf(Len(objScheduleType.Code) <> 0, "APPTTYPE", "")
                Next

                'Set data

                objSchedule.Duration = ctlGrid.Item(intRow, ColumnIndex.Duration, False)
                objSchedule.DefaultDuration = ctlGrid.Item(intRow, ColumnIndex.DefaultDuration, False)
                objSchedule.OverBook = ctlGrid.Item(intRow, ColumnIndex.OverBook, False)
                objSchedule.Blocked = ctlGrid.Item(intRow, ColumnIndex.Blocked, False)
                objSchedule.Description = ctlGrid.Item(intRow, ColumnIndex.Description, False)
                objSchedule.CancelPeriod = ctlGrid.Item(intRow, ColumnIndex.CancelPeriod, False)
                objSchedule.Access = ctlGrid.Item(intRow, ColumnIndex.Access, False)

            End If

        Next

        HeroApplication.WaitCursor(False)

    End Sub

    ''' <summary>
    ''' Both menu handlers pass the type column's LookUpInfo, so the code is added or opened in the
    ''' schedule type table.
    ''' </summary>
    Private Sub mnuNewType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'Add code for type

        Call HeroApplication.NewCode(ctlGrid.LookUpInfo(ColumnIndex.TypeCode), Nothing)

    End Sub

    Private Sub mnuOpenType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'Open code

        Call HeroApplication.OpenCode(ctlGrid.LookUpInfo(ColumnIndex.TypeCode))

    End Sub

#Region " Declarations "

    ''' <summary>
    ''' The order gives the grid column numbers and must match the order of the Column calls in
    ''' ctlGrid_BuildLayout.
    ''' </summary>
    Private Enum ColumnIndex
        _Date
        Day
        Begin
        _End
        TypeCode
        TypeDescription
        Blocked
        Duration
        DefaultDuration
        OverBook
        Description
        CancelPeriod
        Access
        Request
    End Enum

    ''' <summary>
    ''' Separator entries only hold the index slots of toolbar separators and are never handled.
    ''' </summary>
    Private Enum ToolBarIndex
        NewType
        OpenType
        Separator0
        Save
        SaveAndClose
        Separator1
        LookUp
        Separator2
        DeleteItem
    End Enum

    ''' <summary>
    ''' Part of the grid's registry key.
    ''' </summary>
    Const GridVersion As Integer = 1007

    ''' <summary>
    ''' Set only by SelectRefresh and the DataSet setter, and cleared by Clear. It points at the
    ''' parent form's data set.
    ''' </summary>
    Private mobjDataSet As HeroClass.ProviderDataSet
    ''' <summary>
    ''' Set in Load. Until then SelectRefresh reads data without loading the grid.
    ''' </summary>
    Private mblnLoaded As Boolean
    Private mblnEditScheduleDate As Boolean
    Private mdtmEditScheduleDate As DateTime

#End Region

End Class
