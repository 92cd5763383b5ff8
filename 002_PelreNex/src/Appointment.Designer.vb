Option Strict On
Option Explicit On 

Partial Public Class Appointment
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents tlbMain As System.Windows.Forms.ToolBar
    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
    Friend WithEvents btnSeparator0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnPatient As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnLookUp As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents tpeNotes As TemplateEditor
    Friend WithEvents cmdPatient As System.Windows.Forms.Button
    Friend WithEvents cmdProvider As System.Windows.Forms.Button
    Friend WithEvents cmdRefering As System.Windows.Forms.Button
    Friend WithEvents lblRefering As System.Windows.Forms.Label
    Friend WithEvents lblPatient As System.Windows.Forms.Label
    Friend WithEvents lblProvider As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents dtpDate As HeroControl.DatePicker
    Friend WithEvents dtpTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtType As System.Windows.Forms.TextBox
    Friend WithEvents txtDuration As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents pnlOther As System.Windows.Forms.Panel
    Friend WithEvents lblDuration As System.Windows.Forms.Label
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents cboStatus As System.Windows.Forms.ComboBox
    Friend WithEvents btnSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnFileSaveAndClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSpearator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents cboPriority As System.Windows.Forms.ComboBox
    Friend WithEvents lblPriority As System.Windows.Forms.Label
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents txtLocation As System.Windows.Forms.TextBox
    Friend WithEvents btnRecurrent As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator3 As System.Windows.Forms.ToolBarButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Appointment))
        Me.tlbMain = New System.Windows.Forms.ToolBar
        Me.btnNew = New System.Windows.Forms.ToolBarButton
        Me.btnOpen = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton
        Me.btnSave = New System.Windows.Forms.ToolBarButton
        Me.btnFileSaveAndClose = New System.Windows.Forms.ToolBarButton
        Me.btnSpearator1 = New System.Windows.Forms.ToolBarButton
        Me.btnPatient = New System.Windows.Forms.ToolBarButton
        Me.btnLookUp = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator2 = New System.Windows.Forms.ToolBarButton
        Me.btnRecurrent = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator3 = New System.Windows.Forms.ToolBarButton
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.dtpTime = New System.Windows.Forms.DateTimePicker
        Me.txtDuration = New System.Windows.Forms.TextBox
        Me.lblDuration = New System.Windows.Forms.Label
        Me.lblTime = New System.Windows.Forms.Label
        Me.lblRefering = New System.Windows.Forms.Label
        Me.cmdRefering = New System.Windows.Forms.Button
        Me.lblDate = New System.Windows.Forms.Label
        Me.dtpDate = New HeroControl.DatePicker
        Me.lblProvider = New System.Windows.Forms.Label
        Me.lblPatient = New System.Windows.Forms.Label
        Me.cmdProvider = New System.Windows.Forms.Button
        Me.cmdPatient = New System.Windows.Forms.Button
        Me.pnlOther = New System.Windows.Forms.Panel
        Me.txtLocation = New System.Windows.Forms.TextBox
        Me.lblLocation = New System.Windows.Forms.Label
        Me.cboPriority = New System.Windows.Forms.ComboBox
        Me.lblPriority = New System.Windows.Forms.Label
        Me.cboStatus = New System.Windows.Forms.ComboBox
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.txtType = New System.Windows.Forms.TextBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblType = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.tpeNotes = New TemplateEditor
        Me.pnlMain.SuspendLayout()
        Me.pnlOther.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlbMain
        '
        Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMain.AutoSize = False
        Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnNew, Me.btnOpen, Me.btnSeparator0, Me.btnSave, Me.btnFileSaveAndClose, Me.btnSpearator1, Me.btnPatient, Me.btnLookUp, Me.btnSeparator2, Me.btnRecurrent, Me.btnSeparator3})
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
        'btnOpen
        '
        Me.btnOpen.ImageIndex = 1
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.btnOpen.ToolTipText = "Open"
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
        'btnFileSaveAndClose
        '
        Me.btnFileSaveAndClose.ImageIndex = 3
        Me.btnFileSaveAndClose.Name = "btnFileSaveAndClose"
        Me.btnFileSaveAndClose.ToolTipText = "Save and Close (Ctrl+L)"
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
        'btnLookUp
        '
        Me.btnLookUp.ImageIndex = 5
        Me.btnLookUp.Name = "btnLookUp"
        Me.btnLookUp.ToolTipText = "LookUp Schedule, Re, or Location (F9)"
        '
        'btnSeparator2
        '
        Me.btnSeparator2.Name = "btnSeparator2"
        Me.btnSeparator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnRecurrent
        '
        Me.btnRecurrent.Enabled = False
        Me.btnRecurrent.ImageIndex = 6
        Me.btnRecurrent.Name = "btnRecurrent"
        Me.btnRecurrent.ToolTipText = "Recurrent "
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
        Me.imlToolBar.Images.SetKeyName(2, "Save.bmp")
        Me.imlToolBar.Images.SetKeyName(3, "SaveAndClose.bmp")
        Me.imlToolBar.Images.SetKeyName(4, "GoToPatient.bmp")
        Me.imlToolBar.Images.SetKeyName(5, "Lookup.bmp")
        Me.imlToolBar.Images.SetKeyName(6, "Recurrent.bmp")
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.Add(Me.dtpTime)
        Me.pnlMain.Controls.Add(Me.txtDuration)
        Me.pnlMain.Controls.Add(Me.lblDuration)
        Me.pnlMain.Controls.Add(Me.lblTime)
        Me.pnlMain.Controls.Add(Me.lblRefering)
        Me.pnlMain.Controls.Add(Me.cmdRefering)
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
        'dtpTime
        '
        Me.dtpTime.CustomFormat = "hh:mm tt"
        Me.dtpTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpTime.Location = New System.Drawing.Point(54, 26)
        Me.dtpTime.Name = "dtpTime"
        Me.dtpTime.ShowUpDown = True
        Me.dtpTime.Size = New System.Drawing.Size(71, 20)
        Me.dtpTime.TabIndex = 5
        Me.dtpTime.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'txtDuration
        '
        Me.txtDuration.Location = New System.Drawing.Point(54, 49)
        Me.txtDuration.MaxLength = 4
        Me.txtDuration.Name = "txtDuration"
        Me.txtDuration.Size = New System.Drawing.Size(34, 20)
        Me.txtDuration.TabIndex = 9
        '
        'lblDuration
        '
        Me.lblDuration.Location = New System.Drawing.Point(2, 50)
        Me.lblDuration.Name = "lblDuration"
        Me.lblDuration.Size = New System.Drawing.Size(48, 13)
        Me.lblDuration.TabIndex = 8
        Me.lblDuration.Text = "Duration"
        '
        'lblTime
        '
        Me.lblTime.Location = New System.Drawing.Point(2, 28)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(29, 13)
        Me.lblTime.TabIndex = 4
        Me.lblTime.Text = "Time"
        '
        'lblRefering
        '
        Me.lblRefering.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRefering.Location = New System.Drawing.Point(215, 50)
        Me.lblRefering.Name = "lblRefering"
        Me.lblRefering.Size = New System.Drawing.Size(318, 17)
        Me.lblRefering.TabIndex = 11
        '
        'cmdRefering
        '
        Me.cmdRefering.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdRefering.Location = New System.Drawing.Point(140, 48)
        Me.cmdRefering.Name = "cmdRefering"
        Me.cmdRefering.Size = New System.Drawing.Size(70, 21)
        Me.cmdRefering.TabIndex = 10
        Me.cmdRefering.Text = "&Referring..."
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
        'pnlOther
        '
        Me.pnlOther.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlOther.Controls.Add(Me.txtLocation)
        Me.pnlOther.Controls.Add(Me.lblLocation)
        Me.pnlOther.Controls.Add(Me.cboPriority)
        Me.pnlOther.Controls.Add(Me.lblPriority)
        Me.pnlOther.Controls.Add(Me.cboStatus)
        Me.pnlOther.Controls.Add(Me.txtDescription)
        Me.pnlOther.Controls.Add(Me.txtType)
        Me.pnlOther.Controls.Add(Me.lblDescription)
        Me.pnlOther.Controls.Add(Me.lblType)
        Me.pnlOther.Controls.Add(Me.lblStatus)
        Me.pnlOther.Location = New System.Drawing.Point(0, 109)
        Me.pnlOther.Name = "pnlOther"
        Me.pnlOther.Size = New System.Drawing.Size(539, 54)
        Me.pnlOther.TabIndex = 1
        '
        'txtLocation
        '
        Me.txtLocation.Location = New System.Drawing.Point(328, 28)
        Me.txtLocation.MaxLength = 80
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.Size = New System.Drawing.Size(205, 20)
        Me.txtLocation.TabIndex = 9
        '
        'lblLocation
        '
        Me.lblLocation.Location = New System.Drawing.Point(279, 30)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(48, 16)
        Me.lblLocation.TabIndex = 8
        Me.lblLocation.Text = "Location"
        '
        'cboPriority
        '
        Me.cboPriority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPriority.Items.AddRange(New Object() {"Low", "Normal", "High"})
        Me.cboPriority.Location = New System.Drawing.Point(181, 3)
        Me.cboPriority.Name = "cboPriority"
        Me.cboPriority.Size = New System.Drawing.Size(58, 21)
        Me.cboPriority.TabIndex = 3
        '
        'lblPriority
        '
        Me.lblPriority.Location = New System.Drawing.Point(141, 6)
        Me.lblPriority.Name = "lblPriority"
        Me.lblPriority.Size = New System.Drawing.Size(40, 14)
        Me.lblPriority.TabIndex = 2
        Me.lblPriority.Text = "Priority"
        '
        'cboStatus
        '
        Me.cboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStatus.Items.AddRange(New Object() {"Arrived", "Cancelled", "Closed", "Closed/N.S.", "Completed", "Confirmed", "Examining", "No Show", "Reschedule", "To Confirm"})
        Me.cboStatus.Location = New System.Drawing.Point(54, 4)
        Me.cboStatus.MaxLength = 15
        Me.cboStatus.Name = "cboStatus"
        Me.cboStatus.Size = New System.Drawing.Size(83, 21)
        Me.cboStatus.TabIndex = 1
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(54, 28)
        Me.txtDescription.MaxLength = 80
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(222, 20)
        Me.txtDescription.TabIndex = 7
        '
        'txtType
        '
        Me.txtType.Location = New System.Drawing.Point(274, 4)
        Me.txtType.Name = "txtType"
        Me.txtType.Size = New System.Drawing.Size(259, 20)
        Me.txtType.TabIndex = 5
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(2, 30)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(39, 15)
        Me.lblDescription.TabIndex = 6
        Me.lblDescription.Text = "Re"
        '
        'lblType
        '
        Me.lblType.Location = New System.Drawing.Point(242, 6)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(35, 18)
        Me.lblType.TabIndex = 4
        Me.lblType.Text = "Type"
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(2, 6)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(37, 18)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = "&Status"
        '
        'tpeNotes
        '
        Me.tpeNotes.AcceptsTab = True
        Me.tpeNotes.Data = ""
        Me.tpeNotes.Location = New System.Drawing.Point(0, 165)
        Me.tpeNotes.MaxLength = 8000
        Me.tpeNotes.Name = "tpeNotes"
        Me.tpeNotes.Size = New System.Drawing.Size(539, 156)
        Me.tpeNotes.TabIndex = 2
        '
        'Appointment
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(539, 314)
        Me.Controls.Add(Me.pnlOther)
        Me.Controls.Add(Me.tpeNotes)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.tlbMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Appointment"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Appointment"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.pnlOther.ResumeLayout(False)
        Me.pnlOther.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
