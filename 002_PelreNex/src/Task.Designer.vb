Partial Class Task

#Region " Windows Form Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents tlbMain As System.Windows.Forms.ToolBar

    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
    Friend WithEvents btnSeparator0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnPatient As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents cmdPatient As System.Windows.Forms.Button
    Friend WithEvents lblPatient As System.Windows.Forms.Label
    Friend WithEvents dtpDueDate As HeroControl.DatePicker
    Friend WithEvents btnSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSaveAndClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSpearator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents lblAssignor As System.Windows.Forms.Label
    Friend WithEvents lblAssignorText As System.Windows.Forms.Label
    Friend WithEvents lblAssignee As System.Windows.Forms.Label
    Friend WithEvents cmdAssignee As System.Windows.Forms.Button
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents cboStatus As System.Windows.Forms.ComboBox
    Friend WithEvents cboPriority As System.Windows.Forms.ComboBox
    Friend WithEvents Status As System.Windows.Forms.Label
    Friend WithEvents lblPriority As System.Windows.Forms.Label
    Friend WithEvents lblDueDate As System.Windows.Forms.Label
    Friend WithEvents btnRewind As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnPlay As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnRecord As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tpeNotes As TemplateEditor
    Friend WithEvents cmdReply As System.Windows.Forms.Button
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Task))
        Me.tlbMain = New System.Windows.Forms.ToolBar
        Me.btnNew = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton
        Me.btnSave = New System.Windows.Forms.ToolBarButton
        Me.btnSaveAndClose = New System.Windows.Forms.ToolBarButton
        Me.btnSpearator1 = New System.Windows.Forms.ToolBarButton
        Me.btnPatient = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator2 = New System.Windows.Forms.ToolBarButton
        Me.btnRewind = New System.Windows.Forms.ToolBarButton
        Me.btnPlay = New System.Windows.Forms.ToolBarButton
        Me.btnRecord = New System.Windows.Forms.ToolBarButton
        Me.btnDelete = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator3 = New System.Windows.Forms.ToolBarButton
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.cmdReply = New System.Windows.Forms.Button
        Me.lblAssignor = New System.Windows.Forms.Label
        Me.lblAssignorText = New System.Windows.Forms.Label
        Me.lblAssignee = New System.Windows.Forms.Label
        Me.cmdAssignee = New System.Windows.Forms.Button
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.cboStatus = New System.Windows.Forms.ComboBox
        Me.cboPriority = New System.Windows.Forms.ComboBox
        Me.Status = New System.Windows.Forms.Label
        Me.lblPriority = New System.Windows.Forms.Label
        Me.lblDueDate = New System.Windows.Forms.Label
        Me.dtpDueDate = New HeroControl.DatePicker
        Me.lblPatient = New System.Windows.Forms.Label
        Me.cmdPatient = New System.Windows.Forms.Button
        Me.tpeNotes = New PelreNex.TemplateEditor
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlbMain
        '
        Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMain.AutoSize = False
        Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnNew, Me.btnSeparator0, Me.btnSave, Me.btnSaveAndClose, Me.btnSpearator1, Me.btnPatient, Me.btnSeparator2, Me.btnRewind, Me.btnPlay, Me.btnRecord, Me.btnDelete, Me.btnSeparator3})
        Me.tlbMain.ButtonSize = New System.Drawing.Size(24, 24)
        Me.tlbMain.DropDownArrows = True
        Me.tlbMain.ImageList = Me.imlToolBar
        Me.tlbMain.Location = New System.Drawing.Point(0, 0)
        Me.tlbMain.Name = "tlbMain"
        Me.tlbMain.ShowToolTips = True
        Me.tlbMain.Size = New System.Drawing.Size(539, 33)
        Me.tlbMain.TabIndex = 3
        '
        'btnNew
        '
        Me.btnNew.ImageIndex = 0
        Me.btnNew.Name = "btnNew"
        Me.btnNew.ToolTipText = "New Task (Ctrl+N)"
        '
        'btnSeparator0
        '
        Me.btnSeparator0.Name = "btnSeparator0"
        Me.btnSeparator0.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnSave
        '
        Me.btnSave.ImageIndex = 1
        Me.btnSave.Name = "btnSave"
        Me.btnSave.ToolTipText = "Save (Ctrl+S)"
        '
        'btnSaveAndClose
        '
        Me.btnSaveAndClose.ImageIndex = 2
        Me.btnSaveAndClose.Name = "btnSaveAndClose"
        Me.btnSaveAndClose.ToolTipText = "Save and Close (Ctrl+L)"
        '
        'btnSpearator1
        '
        Me.btnSpearator1.Name = "btnSpearator1"
        Me.btnSpearator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnPatient
        '
        Me.btnPatient.ImageIndex = 3
        Me.btnPatient.Name = "btnPatient"
        Me.btnPatient.ToolTipText = "Goto Patient (F8)"
        '
        'btnSeparator2
        '
        Me.btnSeparator2.Name = "btnSeparator2"
        Me.btnSeparator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnRewind
        '
        Me.btnRewind.Enabled = False
        Me.btnRewind.ImageIndex = 4
        Me.btnRewind.Name = "btnRewind"
        Me.btnRewind.ToolTipText = "Rewind (F10)"
        '
        'btnPlay
        '
        Me.btnPlay.Enabled = False
        Me.btnPlay.ImageIndex = 5
        Me.btnPlay.Name = "btnPlay"
        Me.btnPlay.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btnPlay.ToolTipText = "Play/Pause (F11)"
        '
        'btnRecord
        '
        Me.btnRecord.ImageIndex = 6
        Me.btnRecord.Name = "btnRecord"
        Me.btnRecord.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btnRecord.ToolTipText = "Record/Stop (F12)"
        '
        'btnDelete
        '
        Me.btnDelete.Enabled = False
        Me.btnDelete.ImageIndex = 7
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.ToolTipText = "Delete Audio (Ctrl+Del)"
        '
        'btnSeparator3
        '
        Me.btnSeparator3.Name = "btnSeparator3"
        Me.btnSeparator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'imlToolBar
        '
        Me.imlToolBar.ImageStream = CType(resources.GetObject("imlToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlToolBar.TransparentColor = System.Drawing.Color.White
        Me.imlToolBar.Images.SetKeyName(0, "New.bmp")
        Me.imlToolBar.Images.SetKeyName(1, "Save.bmp")
        Me.imlToolBar.Images.SetKeyName(2, "SaveAndClose.bmp")
        Me.imlToolBar.Images.SetKeyName(3, "GoToPatient.bmp")
        Me.imlToolBar.Images.SetKeyName(4, "Rewind.bmp")
        Me.imlToolBar.Images.SetKeyName(5, "Play.bmp")
        Me.imlToolBar.Images.SetKeyName(6, "Record.bmp")
        Me.imlToolBar.Images.SetKeyName(7, "Delete.bmp")
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.Add(Me.cmdReply)
        Me.pnlMain.Controls.Add(Me.lblAssignor)
        Me.pnlMain.Controls.Add(Me.lblAssignorText)
        Me.pnlMain.Controls.Add(Me.lblAssignee)
        Me.pnlMain.Controls.Add(Me.cmdAssignee)
        Me.pnlMain.Controls.Add(Me.txtDescription)
        Me.pnlMain.Controls.Add(Me.lblDescription)
        Me.pnlMain.Controls.Add(Me.cboStatus)
        Me.pnlMain.Controls.Add(Me.cboPriority)
        Me.pnlMain.Controls.Add(Me.Status)
        Me.pnlMain.Controls.Add(Me.lblPriority)
        Me.pnlMain.Controls.Add(Me.lblDueDate)
        Me.pnlMain.Controls.Add(Me.dtpDueDate)
        Me.pnlMain.Controls.Add(Me.lblPatient)
        Me.pnlMain.Controls.Add(Me.cmdPatient)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 33)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(539, 104)
        Me.pnlMain.TabIndex = 7
        '
        'cmdReply
        '
        Me.cmdReply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdReply.Location = New System.Drawing.Point(215, 77)
        Me.cmdReply.Name = "cmdReply"
        Me.cmdReply.Size = New System.Drawing.Size(70, 21)
        Me.cmdReply.TabIndex = 14
        Me.cmdReply.Text = "&Reply"
        '
        'lblAssignor
        '
        Me.lblAssignor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAssignor.Location = New System.Drawing.Point(215, 51)
        Me.lblAssignor.Name = "lblAssignor"
        Me.lblAssignor.Size = New System.Drawing.Size(318, 17)
        Me.lblAssignor.TabIndex = 11
        '
        'lblAssignorText
        '
        Me.lblAssignorText.Location = New System.Drawing.Point(147, 53)
        Me.lblAssignorText.Name = "lblAssignorText"
        Me.lblAssignorText.Size = New System.Drawing.Size(53, 17)
        Me.lblAssignorText.TabIndex = 10
        Me.lblAssignorText.Text = "Assignor"
        '
        'lblAssignee
        '
        Me.lblAssignee.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAssignee.Location = New System.Drawing.Point(215, 28)
        Me.lblAssignee.Name = "lblAssignee"
        Me.lblAssignee.Size = New System.Drawing.Size(318, 17)
        Me.lblAssignee.TabIndex = 11
        '
        'cmdAssignee
        '
        Me.cmdAssignee.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAssignee.Location = New System.Drawing.Point(140, 26)
        Me.cmdAssignee.Name = "cmdAssignee"
        Me.cmdAssignee.Size = New System.Drawing.Size(70, 21)
        Me.cmdAssignee.TabIndex = 6
        Me.cmdAssignee.Text = "&Assignee..."
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(54, 77)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(157, 20)
        Me.txtDescription.TabIndex = 13
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(2, 79)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(22, 12)
        Me.lblDescription.TabIndex = 12
        Me.lblDescription.Text = "Re"
        '
        'cboStatus
        '
        Me.cboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStatus.Items.AddRange(New Object() {"Draft", "Open", "Complete"})
        Me.cboStatus.Location = New System.Drawing.Point(54, 52)
        Me.cboStatus.Name = "cboStatus"
        Me.cboStatus.Size = New System.Drawing.Size(83, 21)
        Me.cboStatus.TabIndex = 9
        '
        'cboPriority
        '
        Me.cboPriority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPriority.Items.AddRange(New Object() {"Low", "Normal", "High"})
        Me.cboPriority.Location = New System.Drawing.Point(54, 27)
        Me.cboPriority.Name = "cboPriority"
        Me.cboPriority.Size = New System.Drawing.Size(83, 21)
        Me.cboPriority.TabIndex = 5
        '
        'Status
        '
        Me.Status.Location = New System.Drawing.Point(2, 54)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(37, 14)
        Me.Status.TabIndex = 8
        Me.Status.Text = "Status"
        '
        'lblPriority
        '
        Me.lblPriority.Location = New System.Drawing.Point(2, 30)
        Me.lblPriority.Name = "lblPriority"
        Me.lblPriority.Size = New System.Drawing.Size(45, 19)
        Me.lblPriority.TabIndex = 4
        Me.lblPriority.Text = "Priority"
        '
        'lblDueDate
        '
        Me.lblDueDate.Location = New System.Drawing.Point(2, 6)
        Me.lblDueDate.Name = "lblDueDate"
        Me.lblDueDate.Size = New System.Drawing.Size(30, 14)
        Me.lblDueDate.TabIndex = 0
        Me.lblDueDate.Text = "&Due"
        '
        'dtpDueDate
        '
        Me.dtpDueDate.Location = New System.Drawing.Point(54, 3)
        Me.dtpDueDate.Name = "dtpDueDate"
        Me.dtpDueDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpDueDate.TabIndex = 1
        Me.dtpDueDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblPatient
        '
        Me.lblPatient.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPatient.Location = New System.Drawing.Point(215, 4)
        Me.lblPatient.Name = "lblPatient"
        Me.lblPatient.Size = New System.Drawing.Size(318, 17)
        Me.lblPatient.TabIndex = 3
        '
        'cmdPatient
        '
        Me.cmdPatient.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPatient.Location = New System.Drawing.Point(140, 2)
        Me.cmdPatient.Name = "cmdPatient"
        Me.cmdPatient.Size = New System.Drawing.Size(70, 21)
        Me.cmdPatient.TabIndex = 2
        Me.cmdPatient.Text = "&Patient..."
        '
        'tpeNotes
        '
        Me.tpeNotes.AcceptsTab = True
        Me.tpeNotes.Data = ""
        Me.tpeNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpeNotes.Location = New System.Drawing.Point(0, 137)
        Me.tpeNotes.MaxLength = 8000
        Me.tpeNotes.Name = "tpeNotes"
        Me.tpeNotes.Size = New System.Drawing.Size(539, 177)
        Me.tpeNotes.TabIndex = 8
        '
        'Task
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(539, 314)
        Me.Controls.Add(Me.tpeNotes)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.tlbMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Task"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Task"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
