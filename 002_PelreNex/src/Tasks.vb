' Shows a filterable list of tasks in a grid and lets the user mark one complete or open it in its
' own form. Every filter change, refresh or undo only starts objTimer; its Tick builds a request
' DataSet with Datas, reads the results synchronously into mobjDataSet and calls DataLoad.
' DataLoad asks the grid to reload, and the grid raises its DataLoad event back into
' ctlGrid_DataLoad, which writes the tasks into the grid in reverse order. A write notification
' runs the same read asynchronously, and the result comes back through ProxyCallBack onto the UI
' thread. The selected grid row maps to task index Count - Row - 1, which is how the open and
' set-complete handlers find their task.
Imports HeroClass
Imports HeroClass._Interface
Imports HeroControl
Imports System.Data
Imports System.Xml
Imports Microsoft.Win32

Public Class Tasks
    Inherits System.Windows.Forms.Form
    Implements INotify
    Implements IRecord

#Region " Data Section "


    ''' <summary>
    ''' Holds the last task list that was read. It is Nothing until the first read finishes, and the
    ''' grid handlers index into it by reversed row.
    ''' </summary>
    Private mobjDataSet As TasksDataSet


#End Region

#Region " Data Manipulation Methods "

    ''' <summary>
    ''' Builds the request DataSet for a task read. It has one Task row with SiteNo, DateRange,
    ''' Status and Priority child rows, and it is sent to Utility.ReadExecute or ReadAsyncExecute.
    ''' </summary>
    Shared Function Datas(ByVal blnByRole As Boolean, ByVal blnByAssignor As Boolean, ByVal strStatus As String, ByVal strPriority As String, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strModify As String) As DataSet
        Dim objDataSet As New TasksDataSet
        Dim objDateRange As TasksDataSet.DateRange
        Dim objPriority As TasksDataSet.Priority
        Dim objSiteNo As TasksDataSet.SiteNo
        Dim objStatus As TasksDataSet.Status
        Dim objTask As TasksDataSet.Task

        ' Turns off constraint checking so that child rows can be added and linked before all of
        ' their columns are filled.
        objDataSet.EnforceConstraints = False

        objTask = objDataSet.Tasks.NewTask
        objDataSet.Tasks.AddTask(objTask)
        ' When strModify is non-empty it is used as it is. Otherwise a prefix is picked with
        ' assignor ahead of role and "ByStatusAndPriority" is appended. For example, role checked
        ' and assignor unchecked gives "ByRoleByStatusAndPriority", and both unchecked gives
        ' "ByStatusAndPriority".
        objTask.ModifyRead = IIf(Len(strModify) <> 0, strModify, IIf(blnByAssignor, "ByAssignor", IIf(blnByRole, "ByRole", "")) & "ByStatusAndPriority")

        objSiteNo = objDataSet.SiteNos.NewSiteNo
        objSiteNo.SetParentRow(objTask)
        objDataSet.SiteNos.AddSiteNo(objSiteNo)
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
            ' The site number comes from the machine-wide registry key, not from the current user.
            objSiteNo._NameSpace = objKey.GetValue("SiteNo")
        End Using

        objDateRange = objDataSet.DateRanges.NewDateRange
        objDateRange.SetParentRow(objTask)
        objDataSet.DateRanges.AddDateRange(objDateRange)
        objDateRange.BegDate = dtmBegDate
        objDateRange.EndDate = dtmEndDate

        objStatus = objDataSet.Statuses.NewStatus
        objStatus.SetParentRow(objTask)
        objDataSet.Statuses.AddStatus(objStatus)
        objStatus.Code = strStatus

        objPriority = objDataSet.Priorities.NewPriority
        objPriority.SetParentRow(objTask)
        objDataSet.Priorities.AddPriority(objPriority)
        ' The "All" choice in the priority combo is sent as "*", and any other text is sent as it
        ' is.
        objPriority.Code = IIf(strPriority <> "All", strPriority, "*")

        Return objDataSet

    End Function

    ''' <summary>
    ''' Returns the per-user layout key for this form, named by user and form name. CreateSubKey
    ''' opens the key or creates it, so callers can read and write it directly. Callers dispose of
    ''' it with Using.
    ''' </summary>
    Private ReadOnly Property RegistryKey() As Microsoft.Win32.RegistryKey
        Get
            Return Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\FormLayout\" & Proxy.User & "\" & Me.Name)
        End Get
    End Property

    ''' <summary>
    ''' Opens the machine-wide settings key read-only. It is shared by Datas and
    ''' cmdSetComplete_Click to read SiteNo.
    ''' </summary>
    Private Shared ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            Return Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

#End Region

#Region " Host Entry Points "

    ''' <summary>
    ''' Pushes the current task count into the grid and updates the caption and the More button. It
    ''' runs after both the synchronous and the asynchronous read.
    ''' </summary>
    Private Sub DataLoad()
        Dim intCount As Integer

        If mobjDataSet IsNot Nothing Then intCount = mobjDataSet.Tasks.Count
        ctlGrid.LoadData(intCount)
        ' The caption is rebuilt from mstrCaption each time so that suffixes don't pile up. For
        ' example, 12 tasks gives "Caption (12)", 500 or more gives "Caption (500+)", and zero
        ' leaves the plain caption.
        Text = mstrCaption & IIf(intCount <> 0, " (" & intCount & IIf(intCount < MaxTaskCount, ")", "+)"), "")
        ' The More button is enabled only once the count reaches MaxTaskCount.
        cmdMore.Enabled = intCount >= MaxTaskCount
    End Sub

    ''' <summary>
    ''' Always returns True, so every write notification triggers a reload.
    ''' </summary>
    Private Function IsCovered(ByVal objDataSet As DataSet) As Boolean
        Return True
    End Function

    Private Delegate Sub ProxyInvoke(ByVal objAsyncResult As IAsyncResult)

    ''' <summary>
    ''' Runs on the thread that finishes the async read. Invoke marshals the work onto the form's UI
    ''' thread, because the dataset and controls must only be touched there.
    ''' </summary>
    Private Sub ProxyCallBack(ByVal objAsyncResult As IAsyncResult)
        Dim objPage As Form = Me
        Dim args As Object() = New Object() {objAsyncResult}

        objPage.Invoke(New ProxyInvoke(AddressOf objProxyInvoke), args)
    End Sub

    Private Sub objProxyInvoke(ByVal objAsyncResult As IAsyncResult)
        Dim objException As Exception
        Dim objProxy As Proxy = objAsyncResult.AsyncState
        Dim objXmlNodeReader As XmlNodeReader

        ' Clears the previous list first. A new empty dataset is created before reading, so a
        ' failed read leaves an empty or partly filled list rather than the old one.
        mobjDataSet = Nothing

        Try
            mobjDataSet = New TasksDataSet

            mobjDataSet.EnforceConstraints = False

            objXmlNodeReader = New XmlNodeReader(objProxy.EndExecute(objAsyncResult).Data)
            mobjDataSet.ReadXml(objXmlNodeReader)

            Dim objDataProcess As New HeroClass.DataProcess
            ' The dataset is passed to HeroClass.DataProcess.UnClean after reading and before the
            ' grid is loaded.
            objDataProcess.UnClean(mobjDataSet, False)

        Catch objException
            MsgBox(objException.Message, MsgBoxStyle.Critical, Text)
        End Try

        ' Runs even after an error, so the caption, grid and More button always reflect what was
        ' read.
        DataLoad()
    End Sub

    Private Sub Tasks_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        HeroApplication.CloseForm(Me)
    End Sub

    Private Sub Tasks_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Captures the designer caption before DataLoad adds a count suffix.
        mstrCaption = Text
        tpeNotes.IsReadOnly = True

        ' Undo sets the default filters and restores the grid height. Through the timer it also
        ' performs the first load.
        IRecord_Undo()
    End Sub

    Private Sub Tasks_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ctlGrid.Width = ClientSize.Width

        If MdiParent IsNot Nothing Then
            ' Layout adjustment by HeroApplication is done only when the form is an MDI child.
            HeroApplication.ResizeForm(Me)
        End If
    End Sub

    Private Sub cmdMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMore.Click
        ' Moves the end date to the due date of the first task in the dataset and reloads. Setting
        ' the value also raises dtpEndDate_ValueChanged, which starts the same timer.
        dtpEndDate.Value = mobjDataSet.Tasks(0).DueDate
        objTimer.Start()
    End Sub

    Private Sub cmdSetComplete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetComplete.Click
        Dim objRow As TasksDataSet.TaskNo
        Dim objTaskNoRelation As DataRelation
        Dim objSite As TaskDataSet.Site
        Dim objStatus As TaskDataSet.Status
        Dim objTask As TaskDataSet.Task
        Dim objTaskDataSet As TaskDataSet
        Dim objTaskNo As TaskDataSet.TaskNo
        Dim strIdentifier As String

        ' Returns when nothing is loaded or the current row lies past the last task.
        If mobjDataSet Is Nothing OrElse ctlGrid.Row >= mobjDataSet.Tasks.Count Then Return

        ' Save Identifier

        objTaskNoRelation = mobjDataSet.Tasks.ChildRelations(0)

        ' ChildRelations(0) is taken as the TaskNo relation. If several child rows exist, the last
        ' identifier wins.
        For Each objRow In (mobjDataSet.Tasks(mobjDataSet.Tasks.Count - ctlGrid.Row - 1)).GetChildRows(objTaskNoRelation) : strIdentifier = objRow.Identifier : Next

        ' Builds a write DataSet in which Task has TaskNo, which has Site, and Task has Status
        ' "Complete" in code table "TASKSTATUS". This sets the chosen task's status.
        objTaskDataSet = New TaskDataSet
        objTaskDataSet.EnforceConstraints = False

        objTask = objTaskDataSet.Tasks.NewTask
        objTaskDataSet.Tasks.AddTask(objTask)

        objTaskNo = objTaskDataSet.TaskNos.NewTaskNo
        objTaskNo.SetParentRow(objTask)
        objTaskDataSet.TaskNos.AddTaskNo(objTaskNo)
        objTaskNo.Identifier = strIdentifier

        objSite = objTaskDataSet.Sites.NewSite
        objSite.SetParentRow(objTaskNo)
        objTaskDataSet.Sites.AddSite(objSite)
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
            objSite._NameSpace = objKey.GetValue("SiteNo")
        End Using
        objSite.Universe = HeroBase.Universe

        objStatus = objTaskDataSet.Statuses.NewStatus
        objStatus.SetParentRow(objTask)
        objTaskDataSet.Statuses.AddStatus(objStatus)
        objStatus.Code = "Complete"
        objStatus.CodeTable = "TASKSTATUS"

        HeroApplication.WaitCursor(True)
        ' Lets the wait cursor paint before the blocking write.
        Application.DoEvents()
        Utility.WriteExecute(HeroBase.ProductType.Tasks, objTaskDataSet, Me, Nothing, objTaskDataSet, False, intOperation:=_FormDocument.Undefined)
        HeroApplication.WaitCursor(False)

        ' Reload

        objTimer.Start()
    End Sub

    Private Sub chkByAssignor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkByAssignor.CheckedChanged
        ' The assignor and role filters are mutually exclusive. Clearing chkByRole raises its own
        ' CheckedChanged, which also starts the timer.
        chkByRole.Enabled = Not chkByAssignor.Checked
        If chkByAssignor.Checked Then chkByRole.Checked = False

        objTimer.Start()
    End Sub

    Private Sub chkByRole_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkByRole.CheckedChanged
        ' Each filter handler only starts the timer. Several changes in a row, such as those made
        ' by Undo, end up as one read on the next Tick.
        objTimer.Start()
    End Sub

    Private Sub dtpBegDate_ValueChanged() Handles dtpBegDate.ValueChanged
        objTimer.Start()
    End Sub

    Private Sub dtpEndDate_ValueChanged() Handles dtpEndDate.ValueChanged
        objTimer.Start()
    End Sub

    Private Sub cboStatus_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStatus.SelectedIndexChanged
        objTimer.Start()
    End Sub

    Private Sub cboPriority_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPriority.SelectedIndexChanged
        objTimer.Start()
    End Sub

    Private Sub splHorizontal_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splHorizontal.SplitterMoved
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            ' Saves the grid height per user, and IRecord_Undo restores it.
            objKey.SetValue("GridHeight", ctlGrid.Height)
        End Using
    End Sub

    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Marks every key press as handled, so typing does not change the control's text.
        e.Handled = True
    End Sub

    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Shows the Notes cell of the current grid row in the read-only notes pane.
        tpeNotes.Data = ctlGrid.Item(ctlGrid.Row, ColumnIndex.Notes)
    End Sub

#End Region

#Region " Grid Entry Points "

    ''' <summary>
    ''' Grid column positions. The order must match the order in which ctlGrid_BuildLayout adds the
    ''' columns, because cells are addressed by these values.
    ''' </summary>
    Private Enum ColumnIndex
        DueDate
        Status
        Priority
        Description
        Name
        LastName
        FirstName
        AssigneeUser
        AssignorUser
        Notes
    End Enum

    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        ' Columns are added in ColumnIndex order. The Due column is given a width of 0.
        ctlGrid.Column(New GridColumn(GridDataType.[Date], "Due", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.[String], "Status", Nothing, 50, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.[String], "Priority", Nothing, 40, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.[String], "Re", Nothing, 120, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.[String], "Name", Nothing, 120, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.[String], "Last", Nothing, 120, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.[String], "First", Nothing, 90, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.[String], "Assignee", Nothing, 50, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.[String], "Assignor", Nothing, 50, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.[String], "Notes", Nothing, 50, 0, False, True, False, False, False, Nothing))
    End Sub

    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        ' Uses the form's Name as the grid caption.
        strCaption = Name
    End Sub

    ''' <summary>
    ''' Fills the grid from mobjDataSet. It is raised by ctlGrid.LoadData and so only runs after
    ''' DataLoad or ReLoad.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim objTask As TasksDataSet.Task
        Dim intBackIndex As Integer
        Dim blnIsStatusActive As Boolean
        Dim objAssigneeUser As TasksDataSet.AssigneeUser
        Dim objAssignorUser As TasksDataSet.AssignorUser
        Dim objPatientName As TasksDataSet.PatientName
        Dim strColor As String
        Dim objPriority As TasksDataSet.Priority
        Dim objStatus As TasksDataSet.Status
        Dim objTaskRelation As DataRelation
        Dim objAssigneeUserRelation As DataRelation
        Dim objAssignorUserRelation As DataRelation
        Dim objPriorityRelation As DataRelation
        Dim objStatusRelation As DataRelation
        Dim strPriorityCode As String


        ' Child relations are taken by position from the TasksDataSet schema, with 0 and 1 used
        ' elsewhere for TaskNo and SiteNo. Reordering relations in the schema would shift all of
        ' these.
        objTaskRelation = mobjDataSet.Tasks.ChildRelations(2)
        objAssigneeUserRelation = mobjDataSet.Tasks.ChildRelations(3)
        objAssignorUserRelation = mobjDataSet.Tasks.ChildRelations(4)
        objPriorityRelation = mobjDataSet.Tasks.ChildRelations(5)
        objStatusRelation = mobjDataSet.Tasks.ChildRelations(6)

        ' Rows are filled from the bottom up. With 3 tasks, task 0 goes to row 2 and task 2 to row
        ' 0, which is why other handlers use Count - Row - 1.
        intBackIndex = mobjDataSet.Tasks.Count

        For Each objTask In mobjDataSet.Tasks
            For Each objPriority In objTask.GetChildRows(objPriorityRelation) : strPriorityCode = objPriority.Code : Next

            ' Active or inactive comes from the status filter text, not from the task's own
            ' status.
            blnIsStatusActive = cboStatus.Text <> "Complete"

            ' strPriorityCode and strColor are not reset per task. A task whose priority is
            ' missing or not one of these three codes keeps the values from the task before it.
            Select Case strPriorityCode
                Case "Low" : strColor = IIf(blnIsStatusActive, "TASK-LOW-ACT", "TASK-LOW-INACT")
                Case "Normal" : strColor = IIf(blnIsStatusActive, "TASK-NORM-ACT", "TASK-NORM-INACT")
                Case "High" : strColor = IIf(blnIsStatusActive, "TASK-HIGH-ACT", "TASK-HIGH-INACT")
            End Select

            ' Registers the chosen color key with the grid under an "Internal$" prefix. It also
            ' passes whether the priority filter is "All".
            ctlGrid.Color("Internal$" & strColor, HeroApplication.Color(strColor, cboPriority.Text = "All"))

            intBackIndex -= 1
            ctlGrid.Item(intBackIndex, ColumnIndex.DueDate) = objTask.DueDate
            ctlGrid.Item(intBackIndex, ColumnIndex.Description) = objTask.Description
            ctlGrid.Item(intBackIndex, ColumnIndex.Notes) = objTask.Notes

            For Each objPatientName In objTask.GetChildRows(objTaskRelation)
                ' Name shows the last name, a comma and the first initial, while the full parts go
                ' into the Last and First columns.
                ctlGrid.Item(intBackIndex, ColumnIndex.Name) = objPatientName.LastName & ", " & Mid(objPatientName.FirstName, 1, 1)
                ctlGrid.Item(intBackIndex, ColumnIndex.LastName) = objPatientName.LastName
                ctlGrid.Item(intBackIndex, ColumnIndex.FirstName) = objPatientName.FirstName
            Next

            For Each objAssigneeUser In objTask.GetChildRows(objAssigneeUserRelation)
                ctlGrid.Item(intBackIndex, ColumnIndex.AssigneeUser) = objAssigneeUser.Code
            Next

            For Each objAssignorUser In objTask.GetChildRows(objAssignorUserRelation)
                ctlGrid.Item(intBackIndex, ColumnIndex.AssignorUser) = objAssignorUser.Code
            Next

            For Each objPriority In objTask.GetChildRows(objPriorityRelation)
                ctlGrid.Item(intBackIndex, ColumnIndex.Priority) = objPriority.Code
            Next

            For Each objStatus In objTask.GetChildRows(objStatusRelation)
                ctlGrid.Item(intBackIndex, ColumnIndex.Status) = objStatus.Code
            Next

            ctlGrid.RePaintRow(intBackIndex)
        Next

        ' Refreshes the notes pane for the current row after all rows are filled.
        ctlGrid_RowChange(0)

    End Sub

    ''' <summary>
    ''' Opens the selected task in a new Task form. The request carries the task's identifier and
    ''' site namespace, copied from the selected row's TaskNo and SiteNo child rows. It uses
    ''' ctlGrid.Row, not intRow.
    ''' </summary>
    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
        Dim objSiteNo As TasksDataSet.SiteNo
        Dim objTaskNoRelation As DataRelation
        Dim objSiteNoRelation As DataRelation
        Dim objRow As TasksDataSet.TaskNo
        Dim objTaskDataSet As New TasksDataSet
        Dim objTask As TasksDataSet.Task
        Dim objTaskNo As TasksDataSet.TaskNo
        Dim objTaskSiteNo As TasksDataSet.SiteNo

        objTaskDataSet.EnforceConstraints = False

        objTask = objTaskDataSet.Tasks.NewTask
        objTaskDataSet.Tasks.AddTask(objTask)

        objTaskNo = objTaskDataSet.TaskNos.NewTaskNo
        objTaskNo.SetParentRow(objTask)
        objTaskDataSet.TaskNos.AddTaskNo(objTaskNo)

        objTaskNoRelation = mobjDataSet.Tasks.ChildRelations(0)
        For Each objRow In (mobjDataSet.Tasks(mobjDataSet.Tasks.Count - ctlGrid.Row - 1)).GetChildRows(objTaskNoRelation) : objTaskNo.Identifier = objRow.Identifier : Next

        objTaskSiteNo = objTaskDataSet.SiteNos.NewSiteNo
        objTaskSiteNo.SetParentRow(objTask)
        objTaskDataSet.SiteNos.AddSiteNo(objTaskSiteNo)

        objSiteNoRelation = mobjDataSet.Tasks.ChildRelations(1)
        For Each objSiteNo In (mobjDataSet.Tasks(mobjDataSet.Tasks.Count - ctlGrid.Row - 1)).GetChildRows(objSiteNoRelation) : objTaskSiteNo._NameSpace = objSiteNo._NameSpace : Next

        HeroApplication.LoadForm(New Task, objTaskDataSet)

    End Sub

    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        ' Appends GridVersion to the grid's registry key name, so changing the constant gives a
        ' different key string, for example "Tasks1005".
        strRegistryKey = Name & GridVersion
    End Sub

    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        ' Redraws the grid from the data already in memory without reading again.
        If mobjDataSet IsNot Nothing Then ctlGrid.LoadData(mobjDataSet.Tasks.Count)
    End Sub

    Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange
        ' Uses the grid's current row rather than the argument, so the call from ctlGrid_DataLoad
        ' with 0 shows the selected row.
        tpeNotes.Data = ctlGrid.Item(ctlGrid.Row, ColumnIndex.Notes)
    End Sub

    Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData
        ' Keeps rows in load order. The reversed row-to-task mapping used by Open and SetComplete
        ' depends on this.
        intSortData = NoSort
    End Sub

#End Region

#Region " Interface Entry Points "

#Region " INotify "

    ''' <summary>
    ''' On a write notification, rereads the list asynchronously with the current filters. The
    ''' result arrives through ProxyCallBack.
    ''' </summary>
    Private Sub INotify_Notify(ByVal intNotifyType As Integer, ByVal objNewDataSet As System.Data.DataSet, ByVal objOldDataSet As System.Data.DataSet) Implements _Interface.INotify.Notify
        Select Case intNotifyType
            Case HeroBase.NotifyType.Write
                ' Reload if the write is match and is active

                If IsCovered(objNewDataSet) Or IsCovered(objOldDataSet) Then
                    Utility.ReadAsyncExecute(New AsyncCallback(AddressOf ProxyCallBack), 1008, Datas(chkByRole.Checked, chkByAssignor.Checked, cboStatus.Text, cboPriority.Text, dtpBegDate.Value, dtpEndDate.Value, ""), 1008, 19, Text)
                End If
        End Select
    End Sub

#End Region

#Region " IRecord "

    Private Function IRecord_Compare() As Boolean Implements IRecord.Compare
        Return True
    End Function

    Private Function IRecord_Delete() As Boolean Implements IRecord.Delete
    End Function

    Private Function IRecord_Description() As String Implements IRecord.Description
        Return Me.Name
    End Function

    Private Function IRecord_FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As System.DateTime, ByVal dtmEndDate As System.DateTime, ByVal strFilter As String) As System.Data.DataSet Implements IRecord.FetchData
        ' Hands out a copy so that callers cannot change the list behind the grid.
        Return mobjDataSet.Copy
    End Function

    Private Function IRecord_OkCOpy() As Boolean Implements _Interface.IRecord.OkCOpy
    End Function

    Private Function IRecord_OkDelete() As Boolean Implements _Interface.IRecord.OkDelete
    End Function

    Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements _Interface.IRecord.Print
        ' Prints with the current date range, status and priority filters.
        Utility.PrintExecute(intPrintType, Name, Me, dtpBegDate.Value, dtpEndDate.Value, cboStatus.Text, cboPriority.Text, Nothing)
        Return True
    End Function

    Private Function IRecord_Save() As Boolean Implements IRecord.Save
        Return True
    End Function

    Private Sub IRecord_Copy() Implements _Interface.IRecord.Copy
    End Sub

    Private Sub IRecord_Refresh() Implements IRecord.Refresh
        ' Refresh only starts the timer, so the actual read happens on the next Tick.
        objTimer.Start()
    End Sub

    ''' <summary>
    ''' Resets the filters to their defaults and restores the saved grid height if one exists. Every
    ''' setting raises a change event, but all of them collapse into a single read.
    ''' </summary>
    Private Sub IRecord_Undo() Implements IRecord.Undo
        chkByRole.Checked = True
        chkByAssignor.Checked = False
        dtpBegDate.Value = #12/30/1899#
        dtpEndDate.Value = #12/30/1899#
        cboPriority.SelectedIndex = DefaultIndexPriority
        cboStatus.SelectedIndex = DefaultIndexStatus

        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            If objKey.GetValue("GridHeight") IsNot Nothing Then ctlGrid.Height = objKey.GetValue("GridHeight")
        End Using

        objTimer.Start()
    End Sub

#End Region

#End Region

#Region " Tasks Events "

    Private Sub objTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objTimer.Tick
        objTimer.Stop()
        tpeNotes.Data = ""

        ' The set-complete button is enabled only for status index 1, which is also
        ' DefaultIndexStatus.
        cmdSetComplete.Enabled = cboStatus.SelectedIndex = 1

        HeroApplication.WaitCursor(True)
        ' Blocking read with the current filters. It replaces mobjDataSet before DataLoad
        ' refreshes the grid.
        mobjDataSet = Utility.ReadExecute(False, 1008, Datas(chkByRole.Checked, chkByAssignor.Checked, cboStatus.Text, cboPriority.Text, dtpBegDate.Value, dtpEndDate.Value, ""), 1008, 19, Text, "")
        HeroApplication.WaitCursor(False)
        DataLoad()
    End Sub

#End Region

    ''' <summary>
    ''' The count at which the caption shows "+" and the More button is enabled.
    ''' </summary>
    Private Const MaxTaskCount As Integer = 500
    Private Const InsetLabel As Integer = 6
    Private Const DefaultIndexPriority As Integer = 0
    Private Const DefaultIndexStatus As Integer = 1
    ''' <summary>
    ''' Appended to the grid's registry key name in ctlGrid_RegistryKey.
    ''' </summary>
    Private Const GridVersion As Integer = 1005

    ''' <summary>
    ''' The caption without the count suffix, captured once at load.
    ''' </summary>
    Private mstrCaption As String

End Class
