<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Encounter
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents tlbMain As System.Windows.Forms.ToolBar
    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
    Friend WithEvents btnSeparator0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnPatient As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents cmdPatient As System.Windows.Forms.Button
    Friend WithEvents cmdProvider As System.Windows.Forms.Button
    Friend WithEvents lblPatient As System.Windows.Forms.Label
    Friend WithEvents lblProvider As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents dtpDate As HeroControl.DatePicker
    Friend WithEvents btnSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSpearator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSaveAndClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnPlay As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnRecord As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnRewind As System.Windows.Forms.ToolBarButton
    Friend WithEvents tpeNotes As PelreNex.TemplateEditor
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cboStatus As System.Windows.Forms.ComboBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtTemplate As System.Windows.Forms.TextBox
    Friend WithEvents lblTemplate As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents txtType As System.Windows.Forms.TextBox
    Friend WithEvents btnOpen As System.Windows.Forms.ToolBarButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Encounter))
        Me.tlbMain = New System.Windows.Forms.ToolBar()
        Me.btnNew = New System.Windows.Forms.ToolBarButton()
        Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton()
        Me.btnSave = New System.Windows.Forms.ToolBarButton()
        Me.btnSaveAndClose = New System.Windows.Forms.ToolBarButton()
        Me.btnSpearator1 = New System.Windows.Forms.ToolBarButton()
        Me.btnPatient = New System.Windows.Forms.ToolBarButton()
        Me.btnSeparator2 = New System.Windows.Forms.ToolBarButton()
        Me.btnRewind = New System.Windows.Forms.ToolBarButton()
        Me.btnPlay = New System.Windows.Forms.ToolBarButton()
        Me.btnRecord = New System.Windows.Forms.ToolBarButton()
        Me.btnDelete = New System.Windows.Forms.ToolBarButton()
        Me.btnSeparator3 = New System.Windows.Forms.ToolBarButton()
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.txtType = New System.Windows.Forms.TextBox()
        Me.lblType = New System.Windows.Forms.Label()
        Me.txtTemplate = New System.Windows.Forms.TextBox()
        Me.lblTemplate = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.cboStatus = New System.Windows.Forms.ComboBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.dtpDate = New HeroControl.DatePicker()
        Me.lblProvider = New System.Windows.Forms.Label()
        Me.lblPatient = New System.Windows.Forms.Label()
        Me.cmdProvider = New System.Windows.Forms.Button()
        Me.cmdPatient = New System.Windows.Forms.Button()
        Me.tpeNotes = New PelreNex.TemplateEditor()
        Me.btnOpen = New System.Windows.Forms.ToolBarButton()
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlbMain
        '
        Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMain.AutoSize = False
        Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnNew, Me.btnOpen, Me.btnSeparator0, Me.btnSave, Me.btnSaveAndClose, Me.btnSpearator1, Me.btnPatient, Me.btnSeparator2, Me.btnRewind, Me.btnPlay, Me.btnRecord, Me.btnDelete, Me.btnSeparator3})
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
        Me.btnNew.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.btnNew.ToolTipText = "New"
        '
        'btnSeparator0
        '
        Me.btnSeparator0.Name = "btnSeparator0"
        Me.btnSeparator0.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnSave
        '
        Me.btnSave.ImageIndex = 2
        Me.btnSave.Name = "btnSave"
        Me.btnSave.ToolTipText = "Save (Ctrl+S)"
        '
        'btnSaveAndClose
        '
        Me.btnSaveAndClose.ImageIndex = 3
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
        Me.btnPatient.ImageIndex = 4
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
        Me.btnRewind.ImageIndex = 5
        Me.btnRewind.Name = "btnRewind"
        Me.btnRewind.ToolTipText = "Rewind (F10)"
        '
        'btnPlay
        '
        Me.btnPlay.Enabled = False
        Me.btnPlay.ImageIndex = 6
        Me.btnPlay.Name = "btnPlay"
        Me.btnPlay.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btnPlay.ToolTipText = "Play/Pause (F11)"
        '
        'btnRecord
        '
        Me.btnRecord.ImageIndex = 7
        Me.btnRecord.Name = "btnRecord"
        Me.btnRecord.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btnRecord.ToolTipText = "Record/Stop (F12)"
        '
        'btnDelete
        '
        Me.btnDelete.Enabled = False
        Me.btnDelete.ImageIndex = 8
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
        Me.imlToolBar.Images.SetKeyName(1, "Open.bmp")
        Me.imlToolBar.Images.SetKeyName(2, "")
        Me.imlToolBar.Images.SetKeyName(3, "")
        Me.imlToolBar.Images.SetKeyName(4, "")
        Me.imlToolBar.Images.SetKeyName(5, "")
        Me.imlToolBar.Images.SetKeyName(6, "")
        Me.imlToolBar.Images.SetKeyName(7, "Record.bmp")
        Me.imlToolBar.Images.SetKeyName(8, "")
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.Add(Me.txtType)
        Me.pnlMain.Controls.Add(Me.lblType)
        Me.pnlMain.Controls.Add(Me.txtTemplate)
        Me.pnlMain.Controls.Add(Me.lblTemplate)
        Me.pnlMain.Controls.Add(Me.txtDescription)
        Me.pnlMain.Controls.Add(Me.lblDescription)
        Me.pnlMain.Controls.Add(Me.cboStatus)
        Me.pnlMain.Controls.Add(Me.lblStatus)
        Me.pnlMain.Controls.Add(Me.lblDate)
        Me.pnlMain.Controls.Add(Me.dtpDate)
        Me.pnlMain.Controls.Add(Me.lblProvider)
        Me.pnlMain.Controls.Add(Me.lblPatient)
        Me.pnlMain.Controls.Add(Me.cmdProvider)
        Me.pnlMain.Controls.Add(Me.cmdPatient)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 33)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(539, 75)
        Me.pnlMain.TabIndex = 0
        '
        'txtType
        '
        Me.txtType.Location = New System.Drawing.Point(215, 50)
        Me.txtType.MaxLength = 80
        Me.txtType.Name = "txtType"
        Me.txtType.Size = New System.Drawing.Size(145, 20)
        Me.txtType.TabIndex = 11
        '
        'lblType
        '
        Me.lblType.Location = New System.Drawing.Point(183, 52)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(35, 18)
        Me.lblType.TabIndex = 10
        Me.lblType.Text = "Type"
        '
        'txtTemplate
        '
        Me.txtTemplate.Enabled = False
        Me.txtTemplate.Location = New System.Drawing.Point(54, 50)
        Me.txtTemplate.MaxLength = 80
        Me.txtTemplate.Name = "txtTemplate"
        Me.txtTemplate.Size = New System.Drawing.Size(128, 20)
        Me.txtTemplate.TabIndex = 9
        '
        'lblTemplate
        '
        Me.lblTemplate.AutoSize = True
        Me.lblTemplate.Enabled = False
        Me.lblTemplate.Location = New System.Drawing.Point(2, 52)
        Me.lblTemplate.Name = "lblTemplate"
        Me.lblTemplate.Size = New System.Drawing.Size(51, 13)
        Me.lblTemplate.TabIndex = 8
        Me.lblTemplate.Text = "Template"
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(386, 50)
        Me.txtDescription.MaxLength = 80
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(147, 20)
        Me.txtDescription.TabIndex = 13
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(363, 52)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(21, 13)
        Me.lblDescription.TabIndex = 12
        Me.lblDescription.Text = "Re"
        '
        'cboStatus
        '
        Me.cboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStatus.Items.AddRange(New Object() {"Draft", "Reviewed", "Archive"})
        Me.cboStatus.Location = New System.Drawing.Point(54, 26)
        Me.cboStatus.MaxLength = 15
        Me.cboStatus.Name = "cboStatus"
        Me.cboStatus.Size = New System.Drawing.Size(73, 21)
        Me.cboStatus.TabIndex = 5
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(2, 30)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(37, 18)
        Me.lblStatus.TabIndex = 4
        Me.lblStatus.Text = "&Status"
        '
        'lblDate
        '
        Me.lblDate.Location = New System.Drawing.Point(2, 6)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(29, 14)
        Me.lblDate.TabIndex = 0
        Me.lblDate.Text = "&Date"
        '
        'dtpDate
        '
        Me.dtpDate.Location = New System.Drawing.Point(54, 3)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpDate.TabIndex = 1
        Me.dtpDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblProvider
        '
        Me.lblProvider.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProvider.Location = New System.Drawing.Point(215, 27)
        Me.lblProvider.Name = "lblProvider"
        Me.lblProvider.Size = New System.Drawing.Size(318, 17)
        Me.lblProvider.TabIndex = 7
        '
        'lblPatient
        '
        Me.lblPatient.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPatient.Location = New System.Drawing.Point(215, 4)
        Me.lblPatient.Name = "lblPatient"
        Me.lblPatient.Size = New System.Drawing.Size(318, 17)
        Me.lblPatient.TabIndex = 3
        '
        'cmdProvider
        '
        Me.cmdProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdProvider.Location = New System.Drawing.Point(140, 25)
        Me.cmdProvider.Name = "cmdProvider"
        Me.cmdProvider.Size = New System.Drawing.Size(70, 21)
        Me.cmdProvider.TabIndex = 6
        Me.cmdProvider.Text = "Pr&ovider..."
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
        Me.tpeNotes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tpeNotes.Data = ""
        Me.tpeNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpeNotes.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tpeNotes.Location = New System.Drawing.Point(0, 108)
        Me.tpeNotes.Name = "tpeNotes"
        Me.tpeNotes.Size = New System.Drawing.Size(539, 206)
        Me.tpeNotes.TabIndex = 4
        Me.tpeNotes.Text = ""
        '
        'btnOpen
        '
        Me.btnOpen.ImageIndex = 1
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.btnOpen.ToolTipText = "Open"
        '
        'Encounter
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(539, 314)
        Me.Controls.Add(Me.tpeNotes)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.tlbMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Encounter"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Encounter"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
