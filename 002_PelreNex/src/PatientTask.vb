' Shows a patient's tasks in a read-only grid. The tasks are fetched once through the parent
' form's IRecord.FetchData into a typed CdsDataSet, which is cached until it is cleared or
' reloaded. Activate fetches the data and sizes the grid from RowCount. The grid's DataLoad event
' then fills each row from the task and its related lookup rows, and colours the row by priority
' and active state. DataLoad, RowCount and OpenSource all filter with the same default DisplayRow
' property and walk Tasks in the same order, so a grid row index maps to the nth task that passes
' the filter.
Option Explicit On
Option Strict On

Imports HEROClass
Imports HEROControl

Imports System.ComponentModel

Public Class PatientTask
    Inherits PelreNex.CdsBase
    Implements HEROClass._Interface.IData

    ''' <summary>
    ''' Cached fetch result; Nothing means not loaded yet. RowCount and ctlGrid_DataLoad dereference
    ''' it without a check, so they rely on Activate having filled it first.
    ''' </summary>
    Private mobjDataSet As CdsDataSet

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Appended to the form name to build the grid's registry key. For example, a form named
    ''' PatientTask gets PatientTask1005, and changing the number gives the grid a different key.
    ''' </summary>
    Private Const GridVersion As Integer = 1005

    ''' <summary>
    ''' Grid column positions used to address cells. The order must match the order in which
    ''' ctlGrid_BuildLayout adds the columns.
    ''' </summary>
    Private Enum ColumnIndex
        DueDate
        Status
        Priority
        Description
        AssigneeUser
        AssignorUser
        Notes
        EditDate
        EditTime
        User
        Domain
    End Enum

    ''' <summary>
    ''' Hides the save, lookup and delete buttons with their separators and sets IsReadOnly, so the
    ''' grid is only for viewing and opening tasks.
    ''' </summary>
    Private Sub PatientTask_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        btnSave.Visible = False
        btnSaveAndClose.Visible = False
        btnSeparator1.Visible = False

        btnLookUp.Visible = False
        btnSeparator2.Visible = False

        btnDeleteItem.Visible = False
        btnSeparator3.Visible = False ' Line between Delete button and Tools

        IsReadOnly = True


    End Sub

    ''' <summary>
    ''' Fetches only when nothing is cached, so repeated calls do not query again. The default
    ''' operation 19 wraps the fetch in a wait cursor, while the reload path passes 20 and gets no
    ''' cursor. The parent form must implement IRecord or the cast throws.
    ''' </summary>
    Public Sub Activate(Optional ByVal intOperation As Integer = 19)

        If mobjDataSet Is Nothing Then

            If intOperation = 19 Then HeroApplication.WaitCursor(True)
            mobjDataSet = DirectCast(DirectCast(ParentForm, _Interface.IRecord).FetchData(Nothing, _
            16, intOperation, #12/30/1899#, #12/30/1899#, ""), CdsDataSet)
            If intOperation = 19 Then HeroApplication.WaitCursor(False)

            ' RowCount applies the DisplayRow filter, so the grid is sized to the visible tasks
            ' before DataLoad fills them.
            ctlGrid.LoadData(RowCount)

        End If

    End Sub

    Public Overrides ReadOnly Property HasNewCode() As Boolean
        Get
            HasNewCode = False
        End Get
    End Property

    Public Overrides ReadOnly Property HasOpenCode() As Boolean
        Get
            HasOpenCode = False
        End Get
    End Property

    ''' <summary>
    ''' Opens an empty Task form and, after LoadForm has run, hands it PatientsDataSet through its
    ''' IData interface.
    ''' </summary>
    Public Overrides Sub NewSource()

        Dim frmTasks As New Task

        HeroApplication.LoadForm(frmTasks, Nothing)

        DirectCast(frmTasks, _Interface.IData).DataSet = PatientsDataSet


    End Sub

    ''' <summary>
    ''' Columns are added in ColumnIndex order; inserting or moving one here needs the same change
    ''' in the enum.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout

        ctlGrid.Column(New GridColumn(GridDataType.hroDateType, "Due", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.hroTextType, "Status", Nothing, 50, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.hroTextType, "Priority", Nothing, 40, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.hroTextType, "Re", Nothing, 200, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.hroTextType, "Assignee", Nothing, 100, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.hroTextType, "Assignor", Nothing, 100, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.hroTextType, "Notes", Nothing, 50, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.hroDateType, "Edit Date", Nothing, 0, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.hroTimeType, "Edit Time", Nothing, 0, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.hroTextType, "User", Nothing, 60, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.hroTextType, "Domain", Nothing, 60, 0, False, True, False, False, False, Nothing))

    End Sub

    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Name
    End Sub


    ''' <summary>
    ''' Walks every task, skips those that DisplayRow rejects, and writes the rest into consecutive
    ''' grid rows counted by intRowIndex. Lookup values come from child relations 1 to 6 of Tasks,
    ''' while relation 0 is used by OpenSource. These indices depend on the relation order defined
    ''' in CdsDataSet.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad

        Dim intRowIndex As Integer

        Dim dtrAssigneeUser As DataRelation = mobjDataSet.Tasks.ChildRelations(1)
        Dim dtrAssignorUser As DataRelation = mobjDataSet.Tasks.ChildRelations(2)
        Dim dtrTaskPriority As DataRelation = mobjDataSet.Tasks.ChildRelations(3)
        Dim dtrTaskStatus As DataRelation = mobjDataSet.Tasks.ChildRelations(4)
        Dim dtrTaskUser As DataRelation = mobjDataSet.Tasks.ChildRelations(5)
        Dim dtrTaskDomain As DataRelation = mobjDataSet.Tasks.ChildRelations(6)

        Dim objTask As CdsDataSet.Task
        Dim objAssigneeUser As CdsDataSet.AssigneeUser
        Dim objAssignorUser As CdsDataSet.AssignorUser

        Dim objTaskDomain As CdsDataSet.TaskDomain
        Dim objTaskPriority As CdsDataSet.TaskPriority
        Dim objTaskStatus As CdsDataSet.TaskStatus
        Dim objTaskUser As CdsDataSet.TaskUser

        Dim blnDisplayRow As Boolean

        Dim strColor As String
        Dim strPriority As String



        For Each dtaRow As DataRow In mobjDataSet.Tasks

            objTask = DirectCast(dtaRow, CdsDataSet.Task)

            If Me(objTask) Then

                strPriority = Nothing
                strColor = Nothing

                ' If a task has several priority rows, the last one's code wins.
                For Each dtaRow1 As DataRow In objTask.GetChildRows(dtrTaskPriority)

                    objTaskPriority = DirectCast(dtaRow1, CdsDataSet.TaskPriority)

                    strPriority = objTaskPriority.Code

                Next

                ' Passing False removes the show-all override, so this is just the task's Active
                ' flag; it picks the ACT or INACT colour.
                blnDisplayRow = Me(objTask, False)

                ' Example: an inactive High task gives TASK-HIGH-INACT. Any other priority code
                ' leaves strColor as Nothing.
                Select Case strPriority

                    Case "Low"

                        strColor = CStr(IIf(blnDisplayRow, "TASK-LOW-ACT", "TASK-LOW-INACT"))

                    Case "Normal"

                        strColor = CStr(IIf(blnDisplayRow, "TASK-NORM-ACT", "TASK-NORM-INACT"))

                    Case "High"

                        strColor = CStr(IIf(blnDisplayRow, "TASK-HIGH-ACT", "TASK-HIGH-INACT"))

                End Select

                ' Registers the colour from HeroApplication under the grid key "Internal$"
                ' followed by the colour name.
                ctlGrid.Color("Internal$" & strColor, HeroApplication.Color(strColor, True))


                ctlGrid.Item(intRowIndex, CInt(ColumnIndex.DueDate), False) = objTask.DueDate
                ctlGrid.Item(intRowIndex, CInt(ColumnIndex.Description), False) = objTask.Description
                ctlGrid.Item(intRowIndex, CInt(ColumnIndex.Notes), False) = objTask.Notes

                ' Each of these loops writes a child's Code into its column. With several children
                ' the last value remains; with none, nothing is written to that cell.
                For Each dtaRow1 As DataRow In objTask.GetChildRows(dtrAssigneeUser)

                    objAssigneeUser = DirectCast(dtaRow1, CdsDataSet.AssigneeUser)

                    ctlGrid.Item(intRowIndex, CInt(ColumnIndex.AssigneeUser), False) = objAssigneeUser.Code

                Next

                For Each dtaRow1 As DataRow In objTask.GetChildRows(dtrAssignorUser)

                    objAssignorUser = DirectCast(dtaRow1, CdsDataSet.AssignorUser)

                    ctlGrid.Item(intRowIndex, CInt(ColumnIndex.AssignorUser), False) = objAssignorUser.Code

                Next

                For Each dtaRow1 As DataRow In objTask.GetChildRows(dtrTaskPriority)

                    objTaskPriority = DirectCast(dtaRow1, CdsDataSet.TaskPriority)

                    ctlGrid.Item(intRowIndex, CInt(ColumnIndex.Priority), False) = objTaskPriority.Code

                Next

                For Each dtaRow1 As DataRow In objTask.GetChildRows(dtrTaskStatus)

                    objTaskStatus = DirectCast(dtaRow1, CdsDataSet.TaskStatus)

                    ctlGrid.Item(intRowIndex, CInt(ColumnIndex.Status), False) = objTaskStatus.Code

                Next

                ctlGrid.Item(intRowIndex, CInt(ColumnIndex.EditDate), False) = objTask.EditDate
                ' The edit time column is given the same EditDate value as the edit date column.
                ctlGrid.Item(intRowIndex, CInt(ColumnIndex.EditTime), False) = objTask.EditDate

                For Each dtaRow1 As DataRow In objTask.GetChildRows(dtrTaskUser)

                    objTaskUser = DirectCast(dtaRow1, CdsDataSet.TaskUser)

                    ctlGrid.Item(intRowIndex, CInt(ColumnIndex.User), False) = objTaskUser.Code

                Next

                For Each dtaRow1 As DataRow In objTask.GetChildRows(dtrTaskDomain)

                    objTaskDomain = DirectCast(dtaRow1, CdsDataSet.TaskDomain)

                    ctlGrid.Item(intRowIndex, CInt(ColumnIndex.Domain), False) = objTaskDomain.Code

                Next

                ' Incremented only for displayed tasks, which keeps the grid rows contiguous.
                intRowIndex += 1

            End If

        Next

        ' Shows the first row's notes once the grid is filled.
        ctlGrid_RowChange(0)

    End Sub

    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open

        OpenSource()

    End Sub

    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey

        strRegistryKey = Name & GridVersion

    End Sub

    ''' <summary>
    ''' Assigning Nothing runs the IData.DataSet setter, which re-fetches only if data was already
    ''' loaded.
    ''' </summary>
    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad

        _Interface_IData_DataSet = Nothing

    End Sub

    ''' <summary>
    ''' Copies the Notes cell of the selected row into the notes panel.
    ''' </summary>
    Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange

        tpeNotes.Data = CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.Notes), False))

    End Sub

    ''' <summary>
    ''' Builds a new TasksDataSet with one Task and one TaskNo child, copies the selected task's
    ''' identifier into it, and opens a Task form on it. The selected grid row is mapped back to a
    ''' task by recounting displayed tasks in the same order DataLoad used.
    ''' </summary>
    Public Overrides Sub OpenSource()

        Dim intRowIndex As Integer

        Dim objTask As CdsDataSet.Task

        Dim objDataSet As TasksDataSet
        Dim objTaskNew As TasksDataSet.Task
        Dim objTaskNoNew As TasksDataSet.TaskNo

        Dim dtrRelation As DataRelation

        Dim objTaskNo As CdsDataSet.TaskNo


        ' Example: with three displayed tasks, rows 0 to 2 open a task. Row 3, or a dataset that
        ' is not loaded, shows the message instead.
        If mobjDataSet IsNot Nothing AndAlso ctlGrid.Row(False) < RowCount Then

            objDataSet = New TasksDataSet

            ' Turned off so the stub rows, which have most columns unset, can be added without
            ' constraint checks.
            objDataSet.EnforceConstraints = False

            objTaskNew = objDataSet.Tasks.NewTask
            objDataSet.Tasks.AddTask(objTaskNew)

            objTaskNoNew = objDataSet.TaskNos.NewTaskNo
            objTaskNoNew.SetParentRow(objTaskNew)
            objDataSet.TaskNos.AddTaskNo(objTaskNoNew)

            intRowIndex = 0

            For Each objTask In mobjDataSet.Tasks

                If Me(objTask) Then

                    If intRowIndex = ctlGrid.Row(False) Then

                        dtrRelation = mobjDataSet.Tasks.ChildRelations(0)

                        ' Relation 0 links a task to its task numbers; if there are several, the
                        ' last identifier is kept.
                        For Each objTaskNo In objTask.GetChildRows(dtrRelation)

                            objTaskNoNew.Identifier = objTaskNo.Identifier

                        Next

                        HeroApplication.LoadForm(New Task, objDataSet)

                        Exit Sub

                    Else

                        intRowIndex += 1

                    End If

                End If

            Next

        Else

            MsgBox("No items exist to open.", MsgBoxStyle.Exclamation, Me.Name)

        End If

    End Sub

    ''' <summary>
    ''' Default property, so Me(row) calls it. And binds tighter than OrElse, so a row shows when
    ''' DisplayAllItem is on and the caller allows it, or otherwise when the task is active. The
    ''' cast assumes a CdsDataSet.Task row.
    ''' </summary>
    Default Friend ReadOnly Property DisplayRow(ByVal objDataRow As DataRow, Optional ByVal blnDisplayAllItem As Boolean = True) As Boolean

        Get

            DisplayRow = DisplayAllItem And blnDisplayAllItem OrElse DirectCast(objDataRow, CdsDataSet.Task).Active

        End Get

    End Property

    Private ReadOnly Property RowCount() As Integer

        Get

            Dim intRowCount As Integer

            Dim objTask As CdsDataSet.Task


            For Each objTask In mobjDataSet.Tasks

                If Me(objTask) Then intRowCount += 1

            Next

            RowCount = intRowCount

        End Get

    End Property

    ''' <summary>
    ''' Drops the cache so the next Activate fetches again, then empties the notes panel and the
    ''' grid.
    ''' </summary>
    Private Sub _Interface_IData_Clear() Implements _Interface.IData.Clear

        mobjDataSet = Nothing

        tpeNotes.Data = Nothing
        ctlGrid.LoadData(0)

    End Sub

    Private Property _Interface_IData_DataSet() As System.Data.DataSet Implements _Interface.IData.DataSet
        Get

        End Get
        Set(ByVal Value As System.Data.DataSet)

            ' The incoming value is not used. Setting the property only forces a re-fetch of
            ' cached data, and does nothing if nothing is loaded yet.
            If mobjDataSet IsNot Nothing Then

                mobjDataSet = Nothing

                Activate(20)

            End If

        End Set
    End Property

    Private Sub _Interface_IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements _Interface.IData.LoadDataSet

    End Sub

End Class
