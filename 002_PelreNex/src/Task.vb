' Edits a single task: its due date, description, notes, priority, status, assignee and assignor,
' an optional linked patient and recorded audio clips. Data comes in through the IData.DataSet
' setter. Patient, lab, attachment and referral datasets only fill in fields, while any other
' value is read through Utility.ReadExecute into mobjDataSet and then painted onto the controls by
' the private DataSet setter, with per-user registry defaults as fallbacks. IRecord_Compare copies
' mobjDataSet into mobjLoadDataSet and writes the controls into that copy through
' IData_LoadDataSet. IRecord_Save and IRecord_Delete read mobjLoadDataSet, which only Compare
' assigns, so Compare has to run before them. Audio is held in mobjWaves as byte arrays, recorded
' with WaveIn, played with WaveOut and stored as base64 AudioItem rows.
Imports HeroClass._Interface
Imports C1.Win.C1FlexGrid
Public Class Task
    Inherits Form
    Implements HeroClass._Interface.IData
    Implements HeroClass._Interface.IDatas
    Implements HeroClass._Interface.IDefault
    Implements HeroClass._Interface.IPatient
    Implements HeroClass._Interface.IRecord

    ''' <summary>
    ''' Values match the toolbar button positions, separators included, because tlbMain_ButtonClick
    ''' maps a click through Buttons.IndexOf; buttons and this enum must stay in the same order.
    ''' </summary>
    Private Enum ToolBarIndex
        NewTask
        Separator0
        Save
        SaveAndClose
        Separator1
        Patient
        Separator2
        Rewind
        Play
        Record
        Delete
    End Enum

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Passed to Utility.WriteExecute in IRecord_Save; nothing in this class assigns it, so it
    ''' keeps its default False here.
    ''' </summary>
    Private mblnOverRide As Boolean
    ''' <summary>
    ''' The task as last read from or written to the store; the controls are repainted from it, and
    ''' Compare works on a copy so this stays the baseline.
    ''' </summary>
    Private mobjDataSet As HeroClass.TaskDataSet
    ''' <summary>
    ''' Copy of mobjDataSet with the form's edits applied by IRecord_Compare; Save and Delete
    ''' operate on it.
    ''' </summary>
    Private mobjLoadDataSet As HeroClass.TaskDataSet
    ''' <summary>
    ''' Patient linked to the task, from FindPatient, the IData setter, or rebuilt from the task's
    ''' patient rows; Nothing means no patient is linked.
    ''' </summary>
    Private mobjPatientDataSet As HeroClass.PatientsDataSet
    ''' <summary>
    ''' Filled only when the task is started from a referral, lab or attachment dataset, and read by
    ''' the matching Display routine.
    ''' </summary>
    Private mobjReferredDataSet As HeroClass.ProviderDataSet
    Private mobjLabsDataSet As HeroClass.LabsDataSet
    Private mobjAttachmentsDataSet As HeroClass.AttachmentsDataSet
    ''' <summary>
    ''' Declared WithEvents so its Done event reaches mobjWaveOut_Done; Nothing whenever no playback
    ''' is active.
    ''' </summary>
    Private WithEvents mobjWaveOut As HeroControl.WaveOut
    ''' <summary>
    ''' Identifier of the lab or attachment the task was made from; a new task's TaskNo takes it, so
    ''' DataSetUpdate can later find that task again. Cleared for new and copied tasks.
    ''' </summary>
    Private mstrGuid As String
    ''' <summary>
    ''' Block at which the next playback starts; reset to 0 when playback ends or the task is
    ''' repainted, and set to the clip count when a recording starts.
    ''' </summary>
    Private mintBlock As Integer
    ''' <summary>
    ''' One byte array per audio clip, in AudioItem order; Nothing means the task has no audio.
    ''' </summary>
    Private mobjWaves As ArrayList
    ''' <summary>
    ''' Exists only while a recording is running.
    ''' </summary>
    Private mobjWaveIn As HeroControl.WaveIn
    ''' <summary>
    ''' Right-hand margin in pixels left by Task_Resize beside the labels.
    ''' </summary>
    Private Const InsetLabel As Int32 = 6
    ''' <summary>
    ''' List indexes used for priority and status when no registry default is stored.
    ''' </summary>
    Private Const DefaultIndexPriority As Int32 = 1
    Private Const DefaultIndexStatus As Int32 = 1

    ''' <summary>
    ''' CreateSubKey opens the per-user, per-form subkey or creates it if missing; the caller owns
    ''' the returned key and must Close it, as the DataSet setter does.
    ''' </summary>
    Private ReadOnly Property RegistryKeyDefault() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\Default\" _
                & HeroClass.Proxy.User & "\" & Me.Name)
        End Get
    End Property

    ''' <summary>
    ''' Opened read-only; OpenSubKey returns Nothing if the key does not exist. IData_LoadDataSet
    ''' reads the SiteNo value from it.
    ''' </summary>
    Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey( _
                "Software\Soldevo\HEROCMS\")
        End Get
    End Property

    Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
        ' Separator indexes match no Case, so clicks on them do nothing.
        Select Case Me.tlbMain.Buttons.IndexOf(e.Button)
            Case ToolBarIndex.NewTask : mnuNewTask_Click(Me, Nothing)
            Case ToolBarIndex.Save : HeroApplication.Save()
            Case ToolBarIndex.SaveAndClose : HeroApplication.SaveAndClose()
            Case ToolBarIndex.Patient : mnuPatient_Click(Me, Nothing)
            Case ToolBarIndex.Rewind : AudioRewind()
            Case ToolBarIndex.Play : AudioPlay()
            Case ToolBarIndex.Record : AudioRecord()
            Case ToolBarIndex.Delete : AudioDelete()
        End Select
    End Sub

    ''' <summary>
    ''' On OK the chosen code goes into lblAssignee, from which IData_LoadDataSet later copies it
    ''' into the AssigneeUser row.
    ''' </summary>
    Private Sub cmdAssignee_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAssignee.Click
        Dim objInfo As New HeroControl.LookUpInfo
        With objInfo
            .Name = "LookUp User/Role"
            .Height = 370
            .Width = 300
            .WidthCode = 120
            .Data = HeroApplication.UsersAndRoles(Me.Text, False)
        End With
        Dim objForm As ILookUp = New LookUp
        With objForm
            .LookUpInfo = objInfo
            If CType(objForm, Form).ShowDialog(Me) = DialogResult.OK Then
                Me.lblAssignee.Text = .Code
            End If
        End With
    End Sub

    Private Sub cmdPatient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPatient.Click
        Dim objForm As New FindPatient
        If objForm.ShowDialog(Me) = DialogResult.OK Then
            ' The dialog exposes its selection through IData.DataSet; it replaces any patient
            ' already linked. The dialog is disposed whether or not OK was pressed.
            mobjPatientDataSet = CType(CType(objForm, HeroClass._Interface.IData).DataSet, HeroClass.PatientsDataSet)
            DisplayPatient()
        End If
        objForm.Dispose()
        objForm = Nothing
    End Sub

    ''' <summary>
    ''' Turns the open task into a reply: a new task assigned back to the assignor, with the old
    ''' notes quoted below the new ones.
    ''' </summary>
    Private Sub cmdReply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReply.Click
        Dim strBuffer As String

        ' The same test Task_Closing uses to cancel a close; True abandons the reply.
        If HeroApplication.ClosingForm(Me) Then Exit Sub
        ' Stops any playback; the reply carries no audio.
        mobjWaveOut_Done()
        mobjWaves = Nothing
        Me.ToolsEnable(False)
        cboStatus.SelectedIndex = DefaultIndexStatus
        dtpDueDate.Value = Today
        ' Len of a non-empty string is non-zero, so it reads as True; "Lab Req. # 5" becomes "Re:
        ' Lab Req. # 5".
        If Len(Me.txtDescription.Text) Then txtDescription.Text = "Re: " & txtDescription.Text
        strBuffer = tpeNotes.Data
        ' Notes are rebuilt as two blank lines, a header line and then the original text, leaving
        ' room to type above the quote.
        If Len(strBuffer) Then
            tpeNotes.Data = Nothing
            TemplateEditor.PasteData(tpeNotes, vbCrLf & vbCrLf & "<Original Message>" & vbCrLf, False, Nothing)
            TemplateEditor.PasteData(tpeNotes, strBuffer, False, Nothing)
        End If
        ' Swaps roles: the old assignor receives the reply and the current user becomes its
        ' assignor.
        lblAssignee.Text = lblAssignor.Text
        lblAssignor.Text = HeroClass.Proxy.User
        ' An empty dataset has no Task row, so IData_LoadDataSet builds a new task skeleton and
        ' the save creates a new record rather than updating the old one.
        mobjDataSet = New HeroClass.TaskDataSet
        mobjDataSet.EnforceConstraints = False
        HeroApplication.RefreshTree(Me)
    End Sub

    Private Sub lblPatient_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPatient.DoubleClick
        mnuPatient_Click(Me, Nothing)
    End Sub

    Private Sub txtDuration_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = Not (e.KeyChar = ChrW(Keys.Back)) And (e.KeyChar < "0") Or (e.KeyChar > "9")
    End Sub

    ''' <summary>
    ''' Checks whether a task already exists for the lab or attachment in mstrGuid: it builds a
    ''' one-row TasksDataSet query carrying that identifier and reads through Utility.ReadExecute.
    ''' </summary>
    Private Sub DataSetUpdate()
        Dim objDataSet As New HeroClass.TasksDataSet
        Dim objDataRow As HeroClass.TasksDataSet.Task
        Dim objTaskNoRow As HeroClass.TasksDataSet.TaskNo

        ' Constraints are off so the TaskNo child can be added before its other columns are
        ' filled.
        objDataSet.EnforceConstraints = False
        objDataRow = objDataSet.Tasks.NewTask()
        objDataSet.Tasks.AddTask(objDataRow)
        objTaskNoRow = objDataSet.TaskNos.NewTaskNo
        objTaskNoRow.SetParentRow(objDataRow)
        objDataSet.TaskNos.AddTaskNo(objTaskNoRow)
        objTaskNoRow.Identifier = mstrGuid
        Dim objLoadDataSet As HeroClass.TaskDataSet = Utility.ReadExecute(False, 1008, _
         objDataSet, HeroClass.DataProcess.OperationType.CollectTouchSelect, _
         HeroClass.DataProcess.NameType.Task, "", "")

        ' A non-zero count means a task already exists; it replaces the text that DisplayLab or
        ' DisplayAttachment just filled in.
        If objLoadDataSet.Tasks.Count Then
            mobjDataSet = objLoadDataSet
            ' The private setter ignores its value and repaints everything from mobjDataSet.
            MyClass.DataSet = Nothing
            HeroApplication.RefreshTree(Me)
        End If
    End Sub

    Private Sub DisplayAttachment()
        Dim objAttachmentRow As HeroClass.AttachmentsDataSet.Attachment
        Dim objAttachmentNoRow As HeroClass.AttachmentsDataSet.AttachmentNo

        ' Expects at least one attachment row; only the first one's create date is used.
        objAttachmentRow = mobjAttachmentsDataSet.Attachments(0)
        Me.txtDescription.Text = "Attachment - " & CStr(objAttachmentRow.CreateDate)
        tpeNotes.Data = "Book an appointment with patient to review " & _
         "attachment of " & CStr(objAttachmentRow.CreateDate) & "."
        ' With several AttachmentNo rows the last identifier wins.
        For Each objAttachmentNoRow In mobjAttachmentsDataSet.AttachmentNos
            mstrGuid = objAttachmentNoRow.Identifier
        Next
    End Sub

    Private Sub DisplayLab()
        Dim objLabRow As HeroClass.LabsDataSet.Lab
        Dim objLabNoRow As HeroClass.LabsDataSet.LabNo

        ' Expects at least one lab row; only the first is shown.
        objLabRow = mobjLabsDataSet.Labs(0)
        Me.txtDescription.Text = "Lab Req. # " & objLabRow.RequistionNo
        tpeNotes.Data = "Book an appointment with patient to review " & _
         "lab report of " & CStr(objLabRow.LabDate) & "."
        For Each objLabNoRow In mobjLabsDataSet.LabNos
            mstrGuid = objLabNoRow.Identifier
        Next
    End Sub

    ''' <summary>
    ''' Prefills a referral task from the provider's name: last name, comma, first letter of the
    ''' first name, so LastName "Abc" and FirstName "Def" give "Referral - Abc, D". The last Names
    ''' row wins.
    ''' </summary>
    Private Sub DisplayReferred()
        Dim objNameRow As HeroClass.ProviderDataSet.Name
        Dim strFullName As String

        For Each objNameRow In mobjReferredDataSet.Names
            strFullName = objNameRow.LastName & ", " & Mid(objNameRow.FirstName, 1, 1)
        Next
        txtDescription.Text = "Referral - " & strFullName
        tpeNotes.Data = "Book an appointment for patient for referral with " & strFullName & "."
    End Sub

    ''' <summary>
    ''' Builds the patient label as "Last, First - birth date - health numbers"; with no patient the
    ''' buffer stays Nothing and the label is cleared.
    ''' </summary>
    Private Sub DisplayPatient()
        Dim strBuffer As String
        Dim objNameRow As HeroClass.PatientsDataSet.Name
        Dim objPatientRow As HeroClass.PatientsDataSet.Patient
        Dim objPatientIDRow As HeroClass.PatientsDataSet.PatientID

        If Not mobjPatientDataSet Is Nothing Then
            ' The last name row wins if there are several.
            For Each objNameRow In mobjPatientDataSet.Names
                strBuffer = objNameRow.LastName & ", " & objNameRow.FirstName
            Next
            For Each objPatientRow In mobjPatientDataSet.Patients
                ' Birth dates equal to this literal are treated as unset and left off the label.
                If objPatientRow.BirthDate <> #12/30/1899# Then
                    strBuffer = strBuffer & " - " & CStr(objPatientRow.BirthDate)
                End If
            Next
            ' The first child relation of PatientIDs leads to the PatientIDType rows; each ID
            ' typed "HealthNo" appends its identifier.
            Dim objDataRelation As DataRelation = mobjPatientDataSet.PatientIDs.ChildRelations(0)
            For Each objPatientIDRow In mobjPatientDataSet.PatientIDs
                Dim objRow As HeroClass.PatientsDataSet.PatientIDType
                For Each objRow In objPatientIDRow.GetChildRows(objDataRelation)
                    If objRow.Code = "HealthNo" Then
                        strBuffer = strBuffer & " - " & objPatientIDRow.Identifier
                    End If
                Next
            Next
        End If

        Me.lblPatient.Text = strBuffer
    End Sub

    ''' <summary>
    ''' Covers only Play and Delete; Rewind and Record are enabled by the audio routines.
    ''' </summary>
    Public Sub ToolsEnable(ByVal blnEnable As Boolean)
        btnPlay.Enabled = blnEnable
        btnDelete.Enabled = blnEnable
    End Sub

    Private Sub Task_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        HeroApplication.CloseForm(Me)
    End Sub

    ''' <summary>
    ''' HeroApplication decides whether the close may go ahead; True cancels it.
    ''' </summary>
    Private Sub Task_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = HeroApplication.ClosingForm(Me)
    End Sub

    Private Sub Task_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The items have no text and are hidden; what they add is the keyboard shortcuts to the
        ' same handlers as the toolbar and the patient label.
        Me.ContextMenu = New ContextMenu
        With Me.ContextMenu
            .MenuItems.Add(New MenuItem(Nothing, AddressOf mnuNewTask_Click, Shortcut.CtrlN))
            .MenuItems.Add(New MenuItem(Nothing, AddressOf mnuPatient_Click, Shortcut.F8))
            .MenuItems.Add(New MenuItem(Nothing, AddressOf mnuAudioRewind_Click, Shortcut.F10))
            .MenuItems.Add(New MenuItem(Nothing, AddressOf mnuAudioPlay_Click, Shortcut.F11))
            .MenuItems.Add(New MenuItem(Nothing, AddressOf mnuAudioRecord_Click, Shortcut.F12))
            .MenuItems.Add(New MenuItem(Nothing, AddressOf mnuAudioDelete_Click, Shortcut.CtrlDel))
            For Each objItem As MenuItem In Me.ContextMenu.MenuItems
                objItem.Visible = False
            Next
        End With
    End Sub

    Private Sub Task_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Labels stretch to the right edge less InsetLabel: with a client width of 500 and
        ' lblPatient.Left of 100 they become 394 wide. The notes editor fills the width and the
        ' height below its top.
        lblPatient.Width = Me.ClientSize.Width - lblPatient.Left - InsetLabel
        lblAssignee.Width = lblPatient.Width
        lblAssignor.Width = lblPatient.Width
        tpeNotes.Width = Me.ClientSize.Width
        tpeNotes.Height = Me.ClientSize.Height - tpeNotes.Top
        ' HeroApplication.ResizeForm is called only when the form is an MDI child.
        If Not Me.MdiParent Is Nothing Then HeroApplication.ResizeForm(Me)
    End Sub

    ''' <summary>
    ''' Write-only and value-ignored: callers first set mobjDataSet and then assign Nothing to
    ''' repaint every control from it. Registry defaults are applied first and any matching rows in
    ''' the task override them.
    ''' </summary>
    Private WriteOnly Property DataSet() As System.Data.DataSet
        Set(ByVal Value As System.Data.DataSet)
            Dim objAssigneeUserRow As HeroClass.TaskDataSet.AssigneeUser
            Dim objAssignorUserRow As HeroClass.TaskDataSet.AssignorUser
            Dim objPriorityRow As HeroClass.TaskDataSet.Priority
            Dim objStatusRow As HeroClass.TaskDataSet.Status
            Dim objTaskRow As HeroClass.TaskDataSet.Task
            Dim objPatientRow1 As HeroClass.TaskDataSet.Patient
            Dim objPatientIDRow1 As HeroClass.TaskDataSet.PatientID
            Dim objDataRelation As DataRelation
            Dim objPatientNameRow1 As HeroClass.TaskDataSet.PatientName
            Dim objPatientRow2 As HeroClass.PatientsDataSet.Patient
            Dim objPatientIDRow2 As HeroClass.PatientsDataSet.PatientID
            Dim objNameRow As HeroClass.PatientsDataSet.Name
            Dim objPatientIDSiteRow As HeroClass.PatientsDataSet.PatientIDSite
            Dim objPatientIDTypeRow1 As HeroClass.TaskDataSet.PatientIDType
            Dim objPatientSiteRow1 As HeroClass.TaskDataSet.PatientSite
            Dim objPatientIDTypeRow2 As HeroClass.PatientsDataSet.PatientIDType
            Dim objAudioItemRow As HeroClass.TaskDataSet.AudioItem

            ' Forces any recording to stop before the audio state is reset; mobjWaves is then
            ' cleared, so the clips are reloaded from the dataset only.
            AudioRecord(True)
            mintBlock = 0
            mobjWaves = Nothing
            btnRewind.Enabled = False
            Me.ToolsEnable(False)
            Dim objKeyDefault As Microsoft.Win32.RegistryKey = RegistryKeyDefault
            ' A registry default counts only if present and non-empty; CDate parses it and .Date
            ' drops the time part.
            If objKeyDefault.GetValue(dtpDueDate.Name) IsNot Nothing _
             AndAlso Len(CStr(objKeyDefault.GetValue(dtpDueDate.Name))) Then
                dtpDueDate.Value = CDate(objKeyDefault.GetValue(dtpDueDate.Name)).Date
            Else
                dtpDueDate.Value = Today
            End If
            txtDescription.Text = ""
            tpeNotes.Data = ""
            ' A new task has no rows, so the defaults stay; with rows, the last one wins.
            For Each objTaskRow In mobjDataSet.Tasks
                dtpDueDate.Value = objTaskRow.DueDate
                txtDescription.Text = objTaskRow.Description
                tpeNotes.Data = objTaskRow.Notes
            Next
            mobjPatientDataSet = Nothing
            ' Rebuilds a PatientsDataSet from the task's own patient rows, so DisplayPatient,
            ' mnuPatient_Click and IPatient see the same shape FindPatient returns. Only the first
            ' patient row is copied.
            If mobjDataSet.Patients.Count Then

                mobjPatientDataSet = New HeroClass.PatientsDataSet
                mobjPatientDataSet.EnforceConstraints = False
                objPatientRow2 = mobjPatientDataSet.Patients.NewPatient
                mobjPatientDataSet.Patients.AddPatient(objPatientRow2)
                objPatientRow1 = mobjDataSet.Patients(0)
                objPatientRow2.BirthDate = objPatientRow1.BirthDate
                objPatientIDRow2 = mobjPatientDataSet.PatientIDs.NewPatientID
                objPatientIDRow2.SetParentRow(objPatientRow2)
                mobjPatientDataSet.PatientIDs.AddPatientID(objPatientIDRow2)
                objPatientIDTypeRow2 = mobjPatientDataSet.PatientIDTypes.NewPatientIDType
                objPatientIDTypeRow2.SetParentRow(objPatientIDRow2)
                mobjPatientDataSet.PatientIDTypes.AddPatientIDType(objPatientIDTypeRow2)
                ' Always creates the LocalGuid ID with a SITENO site row; its identifier and
                ' namespace are copied below only if the task has a LocalGuid ID.
                objPatientIDTypeRow2.Code = "LocalGuid"
                objPatientIDSiteRow = mobjPatientDataSet.PatientIDSites.NewPatientIDSite
                objPatientIDSiteRow.SetParentRow(objPatientIDRow2)
                mobjPatientDataSet.PatientIDSites.AddPatientIDSite(objPatientIDSiteRow)
                objPatientIDSiteRow.Universe = "SITENO"
                ' Relations are taken by position: Patients(0) leads to PatientIDs, PatientIDs(1)
                ' to types, PatientIDs(2) to sites and Patients(1) to names; the row casts in the
                ' loops depend on that order.
                objDataRelation = mobjDataSet.Patients.ChildRelations(0)
                Dim objDataRelation1 As DataRelation = mobjDataSet.PatientIDs.ChildRelations(1)
                Dim objDataRelation2 As DataRelation = mobjDataSet.PatientIDs.ChildRelations(2)
                For Each objPatientIDRow1 In objPatientRow1.GetChildRows(objDataRelation)
                    For Each objPatientIDTypeRow1 In objPatientIDRow1.GetChildRows(objDataRelation1)
                        If objPatientIDTypeRow1.Code = "LocalGuid" Then
                            objPatientIDRow2.Identifier = objPatientIDRow1.Identifier
                            For Each objPatientSiteRow1 In objPatientIDRow1.GetChildRows(objDataRelation2)
                                objPatientIDSiteRow._NameSpace = objPatientSiteRow1._NameSpace
                            Next
                        End If
                        ' Each HealthNo ID in the task becomes a separate PatientID row with its
                        ' own type row.
                        If objPatientIDTypeRow1.Code = "HealthNo" Then
                            Dim objPatientIDRow3 As HeroClass.PatientsDataSet.PatientID

                            objPatientIDRow3 = mobjPatientDataSet.PatientIDs.NewPatientID
                            objPatientIDRow3.SetParentRow(objPatientRow2)
                            mobjPatientDataSet.PatientIDs.AddPatientID(objPatientIDRow3)
                            Dim objPatientIDTypeRow3 As HeroClass.PatientsDataSet.PatientIDType
                            objPatientIDTypeRow3 = mobjPatientDataSet.PatientIDTypes.NewPatientIDType
                            objPatientIDTypeRow3.SetParentRow(objPatientIDRow3)
                            mobjPatientDataSet.PatientIDTypes.AddPatientIDType(objPatientIDTypeRow3)
                            objPatientIDTypeRow3.Code = "HealthNo"
                            objPatientIDRow3.Identifier = objPatientIDRow1.Identifier
                        End If
                    Next
                Next
                ' One name row is created; if the task has several name rows, the last one's names
                ' are kept.
                objNameRow = mobjPatientDataSet.Names.NewName
                objNameRow.SetParentRow(objPatientRow2)
                mobjPatientDataSet.Names.AddName(objNameRow)
                Dim objDataRelation3 As DataRelation = mobjDataSet.Patients.ChildRelations(1)
                For Each objPatientNameRow1 In objPatientRow1.GetChildRows(objDataRelation3)
                    objNameRow.FirstName = objPatientNameRow1.FirstName
                    objNameRow.LastName = objPatientNameRow1.LastName
                Next
            End If
            ' Runs even when no patient was rebuilt, which clears the label.
            DisplayPatient()
            If objKeyDefault.GetValue(lblAssignee.Name) IsNot Nothing _
             AndAlso Len(CStr(objKeyDefault.GetValue(lblAssignee.Name))) Then
                lblAssignee.Text = CStr(objKeyDefault.GetValue(lblAssignee.Name))
            Else
                lblAssignee.Text = ""
            End If

            For Each objAssigneeUserRow In mobjDataSet.AssigneeUsers
                lblAssignee.Text = objAssigneeUserRow.Code
            Next
            ' A new task's assignor is the current user unless the task has an AssignorUser row.
            lblAssignor.Text = HeroClass.Proxy.User
            For Each objAssignorUserRow In mobjDataSet.AssignorUsers
                lblAssignor.Text = objAssignorUserRow.Code
            Next

            If objKeyDefault.GetValue(cboPriority.Name) IsNot Nothing _
             AndAlso Len(CStr(objKeyDefault.GetValue(cboPriority.Name))) Then
                ' Setting Text on the combo selects the matching item, if one exists.
                cboPriority.Text = CStr(objKeyDefault.GetValue(cboPriority.Name))
            Else
                cboPriority.SelectedIndex = DefaultIndexPriority
            End If
            For Each objPriorityRow In mobjDataSet.Priorities
                cboPriority.Text = objPriorityRow.Code
            Next
            If objKeyDefault.GetValue(cboStatus.Name) IsNot Nothing _
             AndAlso Len(CStr(objKeyDefault.GetValue(cboStatus.Name))) Then
                cboStatus.Text = CStr(objKeyDefault.GetValue(cboStatus.Name))
            Else
                cboStatus.SelectedIndex = DefaultIndexStatus
            End If
            For Each objStatusRow In mobjDataSet.Statuses
                cboStatus.Text = objStatusRow.Code
            Next

            ' Each AudioItem is decoded from base64 into one byte array, in row order, and Play
            ' and Delete are enabled.
            If mobjDataSet.AudioItems.Count Then
                mobjWaves = New ArrayList
                For Each objAudioItemRow In mobjDataSet.AudioItems
                    mobjWaves.Add(Convert.FromBase64String(objAudioItemRow.Base64Data))
                Next
                ToolsEnable(True)
            End If
            ' Closes the key opened through RegistryKeyDefault.
            objKeyDefault.Close()
        End Set
    End Property

    ''' <summary>
    ''' Get hands out the current task dataset; Set dispatches on the runtime type of the value
    ''' passed in.
    ''' </summary>
    Private Property IData_DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get
            Return Me.mobjDataSet
        End Get
        Set(ByVal Value As System.Data.DataSet)
            If TypeOf Value Is HeroClass.PatientsDataSet Then
                ' A patient only becomes linked; nothing is reloaded.
                mobjPatientDataSet = Value
                DisplayPatient()
            ElseIf TypeOf Value Is HeroClass.LabsDataSet Then
                ' DisplayLab sets mstrGuid before DataSetUpdate queries with it, so the order of
                ' these calls matters.
                mobjLabsDataSet = Value
                DisplayLab()
                DataSetUpdate()
            ElseIf TypeOf Value Is HeroClass.AttachmentsDataSet Then
                mobjAttachmentsDataSet = Value
                DisplayAttachment()
                DataSetUpdate()
            ElseIf TypeOf Value Is HeroClass.ProviderDataSet Then
                ' A referral only prefills text; no existing task is looked up.
                mobjReferredDataSet = Value
                DisplayReferred()
            Else
                ' Any other value, including the Nothing passed by mnuNewTask_Click, is read
                ' through ReadExecute; the result becomes mobjDataSet and the form is repainted.
                mobjDataSet = Utility.ReadExecute(False, 1008, _
                 Value, HeroClass.DataProcess.OperationType.CollectTouchSelect, _
                 HeroClass.DataProcess.NameType.Task, "", "")
                MyClass.DataSet = Nothing
                HeroApplication.RefreshTree(Me)
            End If
        End Set
    End Property

    Private Sub IData_Clear() Implements HeroClass._Interface.IData.Clear
    End Sub

    ''' <summary>
    ''' Writes the form's state into the given TaskDataSet (the copy made by IRecord_Compare),
    ''' building a task skeleton first if it has no Task row. blnDataChanged tracks whether there is
    ''' anything to keep; if not, RejectChanges rolls the copy back so the compare sees no change.
    ''' </summary>
    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
        Dim objTaskRow As HeroClass.TaskDataSet.Task
        Dim objReadDataSet As HeroClass.TaskDataSet = CType(objDataSet, HeroClass.TaskDataSet)
        Dim objPatientRow1 As HeroClass.TaskDataSet.Patient
        Dim objPatientIDRow1 As HeroClass.TaskDataSet.PatientID
        Dim objDataRelation As DataRelation
        Dim objPatientIDTypeRow1 As HeroClass.TaskDataSet.PatientIDType
        Dim objDataRelation1 As DataRelation
        Dim objPriorityRow As HeroClass.TaskDataSet.Priority
        Dim objStatusRow As HeroClass.TaskDataSet.Status
        Dim objAssigneeUserRow As HeroClass.TaskDataSet.AssigneeUser
        Dim objAssignorUserRow As HeroClass.TaskDataSet.AssignorUser
        Dim objSiteRow As HeroClass.TaskDataSet.Site
        Dim objTaskNoRow As HeroClass.TaskDataSet.TaskNo
        Dim strGuid As String

        ' Stops any recording first so its clips are in mobjWaves before they are written out.
        AudioRecord(True)
        If objReadDataSet.Tasks.Count Then
            objTaskRow = objReadDataSet.Tasks(0)
        Else
            objTaskRow = objReadDataSet.Tasks.NewTask
            objReadDataSet.Tasks.AddTask(objTaskRow)
            objTaskNoRow = objReadDataSet.TaskNos.NewTaskNo
            objTaskNoRow.SetParentRow(objTaskRow)
            objReadDataSet.TaskNos.AddTaskNo(objTaskNoRow)
            ' The identifier is mstrGuid when set, so a task made from a lab or attachment shares
            ' its identifier; otherwise it is a new GUID.
            objTaskNoRow.Identifier = IIf(Len(mstrGuid), mstrGuid, Guid.NewGuid.ToString)
            objSiteRow = objReadDataSet.Sites.NewSite
            objSiteRow.SetParentRow(objTaskNoRow)
            objReadDataSet.Sites.AddSite(objSiteRow)
            ' Using closes the machine key after the SiteNo value is read into the task's site
            ' row.
            Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                objSiteRow._NameSpace = CStr(objKey.GetValue("SiteNo"))
            End Using
            objSiteRow.Universe = "SITENO"
            objPriorityRow = objReadDataSet.Priorities.NewPriority
            objPriorityRow.SetParentRow(objTaskRow)
            objReadDataSet.Priorities.AddPriority(objPriorityRow)
            objPriorityRow.CodeTable = "TASKPRIORITY"
            objStatusRow = objReadDataSet.Statuses.NewStatus
            objStatusRow.SetParentRow(objTaskRow)
            objReadDataSet.Statuses.AddStatus(objStatusRow)
            objStatusRow.CodeTable = "TASKSTATUS"
            objAssigneeUserRow = objReadDataSet.AssigneeUsers.NewAssigneeUser
            objAssigneeUserRow.SetParentRow(objTaskRow)
            objReadDataSet.AssigneeUsers.AddAssigneeUser(objAssigneeUserRow)
            objAssignorUserRow = objReadDataSet.AssignorUsers.NewAssignorUser
            objAssignorUserRow.SetParentRow(objTaskRow)
            objReadDataSet.AssignorUsers.AddAssignorUser(objAssignorUserRow)
            objAssignorUserRow.Code = HeroClass.Proxy.User
            objAssignorUserRow.CodeTable = "USER"
        End If

        ' Starts as True when the description or notes are non-blank after trimming trailing
        ' spaces; "   " and "" both give False.
        Dim blnDataChanged As Boolean = Len(RTrim(txtDescription.Text)) _
         Or Len(RTrim(tpeNotes.Data))
        Dim blnFound As Boolean
        Dim strLocalGuid As String
        Dim strSiteNameSpace As String

        objTaskRow.DueDate = dtpDueDate.Value
        objTaskRow.Description = RTrim(txtDescription.Text)
        objTaskRow.Notes = tpeNotes.Data
        ' Collects the LocalGuid identifier and site namespace of the linked patient; with several
        ' matches the last one wins.
        If Not mobjPatientDataSet Is Nothing Then
            blnDataChanged = True
            Dim objDataRelation2 As DataRelation = mobjPatientDataSet.Patients.ChildRelations(0)
            Dim objDataRelation3 As DataRelation = mobjPatientDataSet.PatientIDs.ChildRelations(0)
            Dim objDataRelation4 As DataRelation = mobjPatientDataSet.PatientIDs.ChildRelations(1)
            For Each objPatientRow2 As HeroClass.PatientsDataSet.Patient In mobjPatientDataSet.Patients
                For Each objPatientIDRow2 As HeroClass.PatientsDataSet.PatientID In objPatientRow2.GetChildRows(objDataRelation2)
                    For Each objPatientIDTypeRow2 As HeroClass.PatientsDataSet.PatientIDType In objPatientIDRow2.GetChildRows(objDataRelation3)
                        If objPatientIDTypeRow2.Code = "LocalGuid" Then
                            strLocalGuid = objPatientIDRow2.Identifier
                            For Each objPatientIDSiteRow As HeroClass.PatientsDataSet.PatientIDSite In objPatientIDRow2.GetChildRows(objDataRelation4)
                                strSiteNameSpace = objPatientIDSiteRow._NameSpace
                            Next
                        End If
                    Next
                Next
            Next
        End If

        ' Existing task patient rows are kept only if their LocalGuid matches the linked patient;
        ' others get Deleted set. Any existing patient row also counts as a change, so unlinking a
        ' patient is saved.
        Dim objDataRelation5 As DataRelation = objReadDataSet.Patients.ChildRelations(0)
        Dim objDataRelation6 As DataRelation = objReadDataSet.PatientIDs.ChildRelations(1)
        For Each objPatientRow1 In objReadDataSet.Patients
            blnDataChanged = True
            For Each objPatientIDRow1 In objPatientRow1.GetChildRows(objDataRelation5)
                For Each objPatientIDTypeRow1 In objPatientIDRow1.GetChildRows(objDataRelation6)
                    If objPatientIDTypeRow1.Code = "LocalGuid" And strLocalGuid = objPatientIDRow1.Identifier Then
                        blnFound = True
                        Exit For
                    End If
                Next
                If blnFound Then Exit For
            Next
            objPatientRow1.Deleted = Not blnFound
        Next

        ' A linked patient with no matching row gets a new set of rows: patient, ID with GUID
        ' assignor, LocalGuid type, SITENO site and name.
        If Not mobjPatientDataSet Is Nothing AndAlso Not blnFound Then
            objPatientRow1 = objReadDataSet.Patients.NewPatient
            objPatientRow1.SetParentRow(objTaskRow)
            objReadDataSet.Patients.AddPatient(objPatientRow1)
            objPatientIDRow1 = objReadDataSet.PatientIDs.NewPatientID
            objPatientIDRow1.SetParentRow(objPatientRow1)
            objReadDataSet.PatientIDs.AddPatientID(objPatientIDRow1)
            objPatientIDRow1.Identifier = strLocalGuid
            Dim objPatientAssignorRow As HeroClass.TaskDataSet.PatientAssignor
            objPatientAssignorRow = objReadDataSet.PatientAssignors.NewPatientAssignor
            objPatientAssignorRow.SetParentRow(objPatientIDRow1)
            objReadDataSet.PatientAssignors.AddPatientAssignor(objPatientAssignorRow)
            objPatientAssignorRow.Universe = "GUID"
            objPatientIDTypeRow1 = objReadDataSet.PatientIDTypes.NewPatientIDType
            objPatientIDTypeRow1.SetParentRow(objPatientIDRow1)
            objReadDataSet.PatientIDTypes.AddPatientIDType(objPatientIDTypeRow1)
            objPatientIDTypeRow1.Code = "LocalGuid"
            objPatientIDTypeRow1.CodeTable = "PATIENTIDTYPE"
            Dim objPatientSiteRow1 As HeroClass.TaskDataSet.PatientSite
            objPatientSiteRow1 = objReadDataSet.PatientSites.NewPatientSite
            objPatientSiteRow1.SetParentRow(objPatientIDRow1)
            objReadDataSet.PatientSites.AddPatientSite(objPatientSiteRow1)
            objPatientSiteRow1._NameSpace = strSiteNameSpace
            objPatientSiteRow1.Universe = "SITENO"
            Dim objPatientNameRow1 As HeroClass.TaskDataSet.PatientName
            objPatientNameRow1 = objReadDataSet.PatientNames.NewPatientName
            objPatientNameRow1.SetParentRow(objPatientRow1)
            objReadDataSet.PatientNames.AddPatientName(objPatientNameRow1)
            For Each objNameRow As HeroClass.PatientsDataSet.Name In mobjPatientDataSet.Names
                objPatientNameRow1.LastName = objNameRow.LastName
                objPatientNameRow1.FirstName = objNameRow.FirstName
            Next
        End If

        For Each objAssigneeUserRow In objReadDataSet.AssigneeUsers
            objAssigneeUserRow.Code = lblAssignee.Text
            ' CodeTable is "USER" only when an assignee is set; an empty code leaves it empty too.
            objAssigneeUserRow.CodeTable = IIf(Len(objAssigneeUserRow.Code), "USER", "")
        Next
        For Each objPriorityRow In objReadDataSet.Priorities
            objPriorityRow.Code = cboPriority.Text
        Next
        For Each objStatusRow In objReadDataSet.Statuses
            objStatusRow.Code = cboStatus.Text
        Next

        ' All stored clips are marked deleted first; the loop below revives rows by number for the
        ' clips still held.
        For Each objAudioItemRow As HeroClass.TaskDataSet.AudioItem In objReadDataSet.AudioItems
            blnDataChanged = True
            objAudioItemRow.Deleted = True
        Next
        If Not mobjWaves Is Nothing Then
            Dim intAudioItemNo As Integer
            ' Numbering starts at the first existing row's AudioItemNo, or 0 when there are none.
            ' With rows 1, 2, 3 and two clips, rows 1 and 2 are revived with new data and row 3
            ' stays deleted.
            If objReadDataSet.AudioItems.Count Then intAudioItemNo = objReadDataSet.AudioItems(0).AudioItemNo
            For Each objItem As Byte() In mobjWaves
                blnDataChanged = True
                blnFound = False
                Dim objAudioItemRow As HeroClass.TaskDataSet.AudioItem
                ' When no row matches, the loop leaves objAudioItemRow as Nothing, and the Else
                ' branch below creates the row.
                For Each objAudioItemRow In objReadDataSet.AudioItems
                    blnFound = (objAudioItemRow.AudioItemNo = intAudioItemNo)
                    If blnFound Then Exit For
                Next
                If blnFound Then
                    objAudioItemRow.Deleted = False
                Else
                    objAudioItemRow = objReadDataSet.AudioItems.NewAudioItem
                    objAudioItemRow.SetParentRow(objTaskRow)
                    objReadDataSet.AudioItems.AddAudioItem(objAudioItemRow)
                End If
                objAudioItemRow.AudioItemNo = intAudioItemNo
                objAudioItemRow.Base64Data = Convert.ToBase64String(objItem)
                intAudioItemNo = intAudioItemNo + 1
            Next
        End If
        ' Nothing was entered and there was no patient or audio before or now, so all additions
        ' are undone.
        If Not blnDataChanged Then objReadDataSet.RejectChanges()

    End Sub

    ''' <summary>
    ''' Returns a TasksDataSet whose single TaskNo carries the current task's identifier, the same
    ''' shape DataSetUpdate uses as a query; it is empty for an unsaved task.
    ''' </summary>
    Private ReadOnly Property IDatas_DataSet() As System.Data.DataSet Implements HeroClass._Interface.IDatas.DataSet
        Get
            IDatas_DataSet = New HeroClass.TasksDataSet
            With CType(IDatas_DataSet, HeroClass.TasksDataSet)
                .EnforceConstraints = False
                If mobjDataSet.Tasks.Count Then
                    Dim objTaskRow1 As HeroClass.TasksDataSet.Task = .Tasks.NewTask
                    .Tasks.AddTask(objTaskRow1)
                    Dim objTaskNoRow1 As HeroClass.TasksDataSet.TaskNo = .TaskNos.NewTaskNo
                    objTaskNoRow1.SetParentRow(objTaskRow1)
                    .TaskNos.AddTaskNo(objTaskNoRow1)
                    For Each objTaskNoRow As HeroClass.TaskDataSet.TaskNo In mobjDataSet.TaskNos
                        objTaskNoRow1.Identifier = objTaskNoRow.Identifier
                    Next
                End If
            End With
        End Get
    End Property

    ''' <summary>
    ''' Reports which control's value should become a default, chosen by focus; the key names are
    ''' the ones the DataSet setter reads back from the registry. If none of them has focus, it
    ''' returns a hint naming the fields that can take defaults.
    ''' </summary>
    Private Function IDefault_SetDefault(ByVal blnSet As Boolean, ByRef blnFromPatient As Boolean, ByRef strPath As String, ByRef strKey As String, ByRef objValue As Object) As String Implements HeroClass._Interface.IDefault.SetDefault
        blnFromPatient = False
        If dtpDueDate.HasFocus = True Then
            strKey = dtpDueDate.Name
            objValue = dtpDueDate.Value
        ElseIf cboPriority.Focused Then
            strKey = cboPriority.Name
            objValue = cboPriority.Text
        ElseIf cboStatus.Focused Then
            strKey = cboStatus.Name
            objValue = cboStatus.Text
        ElseIf cmdAssignee.Focused Then
            strKey = lblAssignee.Name
            objValue = lblAssignee.Text
        Else
            Return "(Due, Priority, Status, or Assignee)"
        End If
    End Function

    Private ReadOnly Property IPatient_PatientsDataSet() As HeroClass.PatientsDataSet Implements HeroClass._Interface.IPatient.PatientsDataSet
        Get
            Return Me.mobjPatientDataSet
        End Get
    End Property

    Private Function IRecord_Compare() As Boolean Implements HeroClass._Interface.IRecord.Compare
        ' Works on a copy so mobjDataSet stays the unchanged baseline that DataProcess.Compare
        ' measures against.
        mobjLoadDataSet = CType(mobjDataSet.Copy, HeroClass.TaskDataSet)
        Call IData_LoadDataSet(mobjLoadDataSet)
        Return (New HeroClass.DataProcess).Compare(mobjLoadDataSet)
    End Function

    Private Function IRecord_Delete() As Boolean Implements HeroClass._Interface.IRecord.Delete
        Return Utility.DeleteExecute(Me.mobjLoadDataSet, Me)
    End Function

    Private Function IRecord_Description() As String Implements HeroClass._Interface.IRecord.Description
        Dim objTaskRow As HeroClass.TaskDataSet.Task
        Dim strDescription As String

        ' Any task row gives "Task"; a dataset with no rows gives "Task, New".
        For Each objTaskRow In mobjDataSet.Tasks
            strDescription = "Task"
        Next
        If Len(strDescription) = 0 Then strDescription = "Task, New"
        Return strDescription
    End Function

    Private Function IRecord_FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements HeroClass._Interface.IRecord.FetchData
    End Function

    Private Function IRecord_OkCOpy() As Boolean Implements HeroClass._Interface.IRecord.OkCOpy
        Return True
    End Function

    Private Function IRecord_OkDelete() As Boolean Implements HeroClass._Interface.IRecord.OkDelete
        Return Utility.OkDeleteExecute(Me.mobjDataSet)
    End Function

    Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements HeroClass._Interface.IRecord.Print
    End Function

    Private Function IRecord_Save() As Boolean Implements HeroClass._Interface.IRecord.Save
        Dim objDataSet As System.Data.DataSet
        ' Stamps the current user, and the domain when one is set, onto the task in the load copy
        ' before writing.
        If Me.mobjLoadDataSet.Tasks.Count Then
            Dim objTaskRow As HeroClass.TaskDataSet.Task = Me.mobjLoadDataSet.Tasks(0)
            Dim objUserRow As HeroClass.TaskDataSet.User = Me.mobjLoadDataSet.Users.NewUser
            objUserRow.SetParentRow(objTaskRow)
            Me.mobjLoadDataSet.Users.AddUser(objUserRow)
            objUserRow.Code = HeroClass.Proxy.User
            objUserRow.CodeTable = "USER"
            If Len(HeroClass.Proxy.Domain) Then
                Dim objDomainRow As HeroClass.TaskDataSet.Domain = Me.mobjLoadDataSet.Domains.NewDomain
                objDomainRow.SetParentRow(objTaskRow)
                Me.mobjLoadDataSet.Domains.AddDomain(objDomainRow)
                objDomainRow.Code = HeroClass.Proxy.Domain
                objDomainRow.CodeTable = "DOMAIN"
            End If
        End If
        objDataSet = mobjDataSet
        ' After a successful write, whatever objDataSet then refers to becomes mobjDataSet; on
        ' failure the function returns False.
        If Utility.WriteExecute(18, Me.mobjLoadDataSet, Me, _
         Nothing, objDataSet, mblnOverRide, Nothing, 0, False, 0, Nothing, False) Then
            HeroApplication.Notify(9, objDataSet, mobjDataSet)
            HeroApplication.Notify(17, objDataSet, mobjDataSet)
            HeroApplication.Notify(21, objDataSet, mobjDataSet)
            HeroApplication.Notify(22, objDataSet, mobjDataSet)
            mobjDataSet = objDataSet
            HeroApplication.RefreshTree(Me)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Keeps the on-screen fields but resets status and assignee; the empty dataset makes the next
    ''' save create a new record.
    ''' </summary>
    Private Sub IRecord_Copy() Implements HeroClass._Interface.IRecord.Copy
        ' The copy is a task of its own, not the lab's or attachment's (as a new task).
        mstrGuid = ""
        cboStatus.SelectedIndex = DefaultIndexStatus
        Me.lblAssignee.Text = ""
        mobjDataSet = New HeroClass.TaskDataSet
        mobjDataSet.EnforceConstraints = False
        HeroApplication.RefreshTree(Me)
    End Sub

    Private Sub IRecord_Refresh() Implements HeroClass._Interface.IRecord.Refresh
        ' Passes the current task dataset and the form to Utility.RefreshExecute.
        Call Utility.RefreshExecute(IData_DataSet, Me)
    End Sub

    Private Sub IRecord_Undo() Implements HeroClass._Interface.IRecord.Undo
        ' Repaints from mobjDataSet, discarding unsaved edits on the controls.
        MyClass.DataSet = Nothing
        HeroApplication.RefreshTree(Me)
    End Sub

    Private Sub mnuNewTask_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Skipped when ClosingForm returns True; clearing mstrGuid gives the new task a fresh
        ' identifier.
        If Not HeroApplication.ClosingForm(Me) Then
            mstrGuid = ""
            Call IData_Clear()
            CType(Me, HeroClass._Interface.IData).DataSet = Nothing
        End If
    End Sub

    Private Sub mnuPatient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not mobjPatientDataSet Is Nothing Then
            ' The Patient form gets a copy, so edits there do not change the dataset this task
            ' holds.
            HeroApplication.LoadForm(New Patient, mobjPatientDataSet.Copy)
        End If
    End Sub

    Private Sub mnuAudioRewind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If btnRewind.Enabled Then AudioRewind()
    End Sub

    Private Sub mnuAudioPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If btnPlay.Enabled Then
            ' Toggles Pushed as a toolbar click would, because AudioPlay reads Pushed to choose
            ' between pause and resume.
            btnPlay.Pushed = Not btnPlay.Pushed
            AudioPlay()
        End If
    End Sub

    Private Sub mnuAudioRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If btnRecord.Enabled Then
            ' AudioRecord reads Pushed to decide whether to start or stop recording.
            btnRecord.Pushed = Not btnRecord.Pushed
            AudioRecord()
        End If
    End Sub

    Private Sub mnuAudioDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        AudioDelete()
    End Sub

    ''' <summary>
    ''' Raised when playback ends; releases the player and rewinds to the first block.
    ''' </summary>
    Private Sub mobjWaveOut_Done() Handles mobjWaveOut.Done
        AudioDone()
        mintBlock = 0
    End Sub

    Private Sub AudioDone()
        If Not mobjWaveOut Is Nothing Then
            mobjWaveOut.Dispose()
            mobjWaveOut = Nothing
        End If
        btnRewind.Enabled = False
        btnPlay.Pushed = False
    End Sub

    Private Sub AudioRewind()
        ' Restarts one block back: at block 3 playback resumes at 2, and at 0 it stays at 0.
        ' Rewind is enabled only after playback has started.
        Dim intBlock As Integer = mobjWaveOut.Block
        mobjWaveOut.Dispose()
        mobjWaveOut = New HeroControl.WaveOut
        mobjWaveOut.Play(mobjWaves, CInt(IIf(intBlock, intBlock - 1, 0)), 1)
        btnPlay.Pushed = True
    End Sub

    ''' <summary>
    ''' The first press creates a player and plays from mintBlock; later presses pause or resume
    ''' according to btnPlay.Pushed.
    ''' </summary>
    Private Sub AudioPlay()
        If mobjWaveOut Is Nothing Then
            mobjWaveOut = New HeroControl.WaveOut
            ' No output device, or Play returning True, is handled as failure: the player is
            ' released and Play is disabled.
            If mobjWaveOut.NumDevices() < 1 OrElse mobjWaveOut.Play(mobjWaves, _
             mintBlock, 1) Then
                mobjWaveOut_Done()
                btnPlay.Enabled = False
            Else
                btnRewind.Enabled = True
                ToolsEnable(True)
            End If
        ElseIf btnPlay.Pushed Then
            mobjWaveOut.Unpause()
        Else
            mobjWaveOut.Pause()
        End If
    End Sub

    ''' <summary>
    ''' Starts recording when Record is pushed, and stops and saves it when Record is released or
    ''' blnForceStop is True. Playback is always stopped first.
    ''' </summary>
    Private Sub AudioRecord(Optional ByVal blnForceStop As Boolean = False)
        AudioDone()
        ' Before a new recording, mintBlock is set to the number of clips already held, so the
        ' next Play starts there.
        If mobjWaves IsNot Nothing And blnForceStop = False Then
            mintBlock = mobjWaves.Count
        Else
            mintBlock = 0
        End If

        If btnRecord.Pushed And Not blnForceStop Then
            mobjWaveIn = New HeroControl.WaveIn
            ' No input device, or Preload or Start returning True, is handled as failure: the
            ' recorder is released and Record is disabled.
            If mobjWaveIn.NumDevices() < 1 OrElse mobjWaveIn.Preload() OrElse mobjWaveIn.Start Then
                mobjWaveIn.Dispose()
                mobjWaveIn = Nothing
                btnRecord.Pushed = False
                btnRecord.Enabled = False
            Else
                ToolsEnable(False)
            End If
        ElseIf Not mobjWaveIn Is Nothing And (Not btnRecord.Pushed Or blnForceStop) Then
            btnRecord.Pushed = False
            mobjWaveIn.StopRecord()
            mobjWaves = mobjWaveIn.Save(mobjWaves, 1)
            mobjWaveIn.Dispose()
            mobjWaveIn = Nothing
            ToolsEnable(Not mobjWaves Is Nothing)
        End If
    End Sub

    Private Sub AudioDelete()
        ' Only after Yes: stops playback, drops all clips and disables Play and Delete; the stored
        ' rows are marked deleted on the next compare.
        If MsgBoxResult.Yes = MsgBox( _
         "Delete recording.  Are you sure?", _
         MsgBoxStyle.YesNo Or MsgBoxStyle.Question, _
         Me.Text) Then mobjWaveOut_Done() : mobjWaves = Nothing : ToolsEnable(False)
    End Sub

End Class
