<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Referral
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Referral))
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
		Me.cmdTask = New System.Windows.Forms.Button
		Me.txtTemplate = New System.Windows.Forms.TextBox
		Me.lblTemplate = New System.Windows.Forms.Label
		Me.lblReferred = New System.Windows.Forms.Label
		Me.cmdReferred = New System.Windows.Forms.Button
		Me.lblDate = New System.Windows.Forms.Label
		Me.dtpDate = New HeroControl.DatePicker
		Me.lblProvider = New System.Windows.Forms.Label
		Me.lblPatient = New System.Windows.Forms.Label
		Me.cmdProvider = New System.Windows.Forms.Button
		Me.cmdPatient = New System.Windows.Forms.Button
		Me.pnlSelect = New System.Windows.Forms.Panel
		Me.chkAllItems = New System.Windows.Forms.CheckBox
		Me.txtRe = New System.Windows.Forms.TextBox
		Me.lblRe = New System.Windows.Forms.Label
		Me.dtpEndDate = New HeroControl.DatePicker
		Me.lblTo = New System.Windows.Forms.Label
		Me.dtpBegDate = New HeroControl.DatePicker
		Me.lblFrom = New System.Windows.Forms.Label
		Me.chkFamily = New System.Windows.Forms.CheckBox
		Me.chkAlert = New System.Windows.Forms.CheckBox
		Me.chkRisk = New System.Windows.Forms.CheckBox
		Me.chkAllergy = New System.Windows.Forms.CheckBox
		Me.chkImmunize = New System.Windows.Forms.CheckBox
		Me.chkLab = New System.Windows.Forms.CheckBox
		Me.chkRx = New System.Windows.Forms.CheckBox
		Me.chkProblem = New System.Windows.Forms.CheckBox
		Me.chkEncounter = New System.Windows.Forms.CheckBox
		Me.pnlAppointment = New System.Windows.Forms.Panel
		Me.cboStatus = New System.Windows.Forms.ComboBox
		Me.lblStatus = New System.Windows.Forms.Label
		Me.txtDuration = New System.Windows.Forms.TextBox
		Me.lblDuration = New System.Windows.Forms.Label
		Me.dtpTime = New System.Windows.Forms.DateTimePicker
		Me.lblTime = New System.Windows.Forms.Label
		Me.dtpApptDate = New HeroControl.DatePicker
		Me.lblAppointment = New System.Windows.Forms.Label
		Me.tpeNotes = New PelreNex.TemplateEditor
		Me.chkPrinted = New System.Windows.Forms.CheckBox
		Me.pnlMain.SuspendLayout()
		Me.pnlSelect.SuspendLayout()
		Me.pnlAppointment.SuspendLayout()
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
		Me.btnNew.ToolTipText = "New Referral (Ctrl+N)"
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
		Me.pnlMain.Controls.Add(Me.cmdTask)
		Me.pnlMain.Controls.Add(Me.txtTemplate)
		Me.pnlMain.Controls.Add(Me.lblTemplate)
		Me.pnlMain.Controls.Add(Me.lblReferred)
		Me.pnlMain.Controls.Add(Me.cmdReferred)
		Me.pnlMain.Controls.Add(Me.lblDate)
		Me.pnlMain.Controls.Add(Me.dtpDate)
		Me.pnlMain.Controls.Add(Me.lblProvider)
		Me.pnlMain.Controls.Add(Me.lblPatient)
		Me.pnlMain.Controls.Add(Me.cmdProvider)
		Me.pnlMain.Controls.Add(Me.cmdPatient)
		Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
		Me.pnlMain.Location = New System.Drawing.Point(0, 33)
		Me.pnlMain.Name = "pnlMain"
		Me.pnlMain.Size = New System.Drawing.Size(539, 99)
		Me.pnlMain.TabIndex = 0
		'
		'cmdTask
		'
		Me.cmdTask.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdTask.Location = New System.Drawing.Point(463, 72)
		Me.cmdTask.Name = "cmdTask"
		Me.cmdTask.Size = New System.Drawing.Size(70, 21)
		Me.cmdTask.TabIndex = 12
		Me.cmdTask.Text = "&Task..."
		'
		'txtTemplate
		'
		Me.txtTemplate.Location = New System.Drawing.Point(54, 72)
		Me.txtTemplate.Name = "txtTemplate"
		Me.txtTemplate.Size = New System.Drawing.Size(405, 20)
		Me.txtTemplate.TabIndex = 11
		'
		'lblTemplate
		'
		Me.lblTemplate.Location = New System.Drawing.Point(2, 75)
		Me.lblTemplate.Name = "lblTemplate"
		Me.lblTemplate.Size = New System.Drawing.Size(51, 16)
		Me.lblTemplate.TabIndex = 10
		Me.lblTemplate.Text = "Template"
		'
		'lblReferred
		'
		Me.lblReferred.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblReferred.Location = New System.Drawing.Point(215, 49)
		Me.lblReferred.Name = "lblReferred"
		Me.lblReferred.Size = New System.Drawing.Size(318, 17)
		Me.lblReferred.TabIndex = 9
		'
		'cmdReferred
		'
		Me.cmdReferred.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdReferred.Location = New System.Drawing.Point(140, 48)
		Me.cmdReferred.Name = "cmdReferred"
		Me.cmdReferred.Size = New System.Drawing.Size(70, 21)
		Me.cmdReferred.TabIndex = 8
		Me.cmdReferred.Text = "Referred..."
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
		'pnlSelect
		'
		Me.pnlSelect.AutoScroll = True
		Me.pnlSelect.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.pnlSelect.Controls.Add(Me.chkAllItems)
		Me.pnlSelect.Controls.Add(Me.txtRe)
		Me.pnlSelect.Controls.Add(Me.lblRe)
		Me.pnlSelect.Controls.Add(Me.dtpEndDate)
		Me.pnlSelect.Controls.Add(Me.lblTo)
		Me.pnlSelect.Controls.Add(Me.dtpBegDate)
		Me.pnlSelect.Controls.Add(Me.lblFrom)
		Me.pnlSelect.Controls.Add(Me.chkFamily)
		Me.pnlSelect.Controls.Add(Me.chkAlert)
		Me.pnlSelect.Controls.Add(Me.chkRisk)
		Me.pnlSelect.Controls.Add(Me.chkAllergy)
		Me.pnlSelect.Controls.Add(Me.chkImmunize)
		Me.pnlSelect.Controls.Add(Me.chkLab)
		Me.pnlSelect.Controls.Add(Me.chkRx)
		Me.pnlSelect.Controls.Add(Me.chkProblem)
		Me.pnlSelect.Controls.Add(Me.chkEncounter)
		Me.pnlSelect.Location = New System.Drawing.Point(0, 133)
		Me.pnlSelect.Name = "pnlSelect"
		Me.pnlSelect.Size = New System.Drawing.Size(538, 71)
		Me.pnlSelect.TabIndex = 1
		'
		'chkAllItems
		'
		Me.chkAllItems.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkAllItems.Location = New System.Drawing.Point(34, 28)
		Me.chkAllItems.Name = "chkAllItems"
		Me.chkAllItems.Size = New System.Drawing.Size(67, 14)
		Me.chkAllItems.TabIndex = 2
		Me.chkAllItems.Text = "All Items"
		'
		'txtRe
		'
		Me.txtRe.Location = New System.Drawing.Point(34, 4)
		Me.txtRe.MaxLength = 80
		Me.txtRe.Name = "txtRe"
		Me.txtRe.Size = New System.Drawing.Size(207, 20)
		Me.txtRe.TabIndex = 1
		'
		'lblRe
		'
		Me.lblRe.Location = New System.Drawing.Point(4, 7)
		Me.lblRe.Name = "lblRe"
		Me.lblRe.Size = New System.Drawing.Size(22, 14)
		Me.lblRe.TabIndex = 0
		Me.lblRe.Text = "Re"
		Me.lblRe.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'dtpEndDate
		'
		Me.dtpEndDate.Location = New System.Drawing.Point(158, 45)
		Me.dtpEndDate.Name = "dtpEndDate"
		Me.dtpEndDate.Size = New System.Drawing.Size(83, 20)
		Me.dtpEndDate.TabIndex = 6
		Me.dtpEndDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
		'
		'lblTo
		'
		Me.lblTo.Location = New System.Drawing.Point(126, 47)
		Me.lblTo.Name = "lblTo"
		Me.lblTo.Size = New System.Drawing.Size(20, 12)
		Me.lblTo.TabIndex = 5
		Me.lblTo.Text = "To"
		'
		'dtpBegDate
		'
		Me.dtpBegDate.Location = New System.Drawing.Point(34, 45)
		Me.dtpBegDate.Name = "dtpBegDate"
		Me.dtpBegDate.Size = New System.Drawing.Size(83, 20)
		Me.dtpBegDate.TabIndex = 4
		Me.dtpBegDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
		'
		'lblFrom
		'
		Me.lblFrom.Location = New System.Drawing.Point(4, 47)
		Me.lblFrom.Name = "lblFrom"
		Me.lblFrom.Size = New System.Drawing.Size(36, 13)
		Me.lblFrom.TabIndex = 3
		Me.lblFrom.Text = "From"
		'
		'chkFamily
		'
		Me.chkFamily.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkFamily.Location = New System.Drawing.Point(469, 47)
		Me.chkFamily.Name = "chkFamily"
		Me.chkFamily.Size = New System.Drawing.Size(57, 17)
		Me.chkFamily.TabIndex = 16
		Me.chkFamily.Text = "Family"
		'
		'chkAlert
		'
		Me.chkAlert.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkAlert.Location = New System.Drawing.Point(469, 26)
		Me.chkAlert.Name = "chkAlert"
		Me.chkAlert.Size = New System.Drawing.Size(48, 17)
		Me.chkAlert.TabIndex = 15
		Me.chkAlert.Text = "Alert"
		'
		'chkRisk
		'
		Me.chkRisk.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkRisk.Location = New System.Drawing.Point(469, 5)
		Me.chkRisk.Name = "chkRisk"
		Me.chkRisk.Size = New System.Drawing.Size(49, 17)
		Me.chkRisk.TabIndex = 14
		Me.chkRisk.Text = "Risk"
		'
		'chkAllergy
		'
		Me.chkAllergy.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkAllergy.Location = New System.Drawing.Point(361, 47)
		Me.chkAllergy.Name = "chkAllergy"
		Me.chkAllergy.Size = New System.Drawing.Size(63, 17)
		Me.chkAllergy.TabIndex = 13
		Me.chkAllergy.Text = "Allergy"
		'
		'chkImmunize
		'
		Me.chkImmunize.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkImmunize.Location = New System.Drawing.Point(361, 26)
		Me.chkImmunize.Name = "chkImmunize"
		Me.chkImmunize.Size = New System.Drawing.Size(77, 17)
		Me.chkImmunize.TabIndex = 12
		Me.chkImmunize.Text = "Immunize"
		'
		'chkLab
		'
		Me.chkLab.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkLab.Location = New System.Drawing.Point(361, 5)
		Me.chkLab.Name = "chkLab"
		Me.chkLab.Size = New System.Drawing.Size(53, 17)
		Me.chkLab.TabIndex = 11
		Me.chkLab.Text = "Lab"
		'
		'chkRx
		'
		Me.chkRx.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkRx.Location = New System.Drawing.Point(252, 47)
		Me.chkRx.Name = "chkRx"
		Me.chkRx.Size = New System.Drawing.Size(63, 17)
		Me.chkRx.TabIndex = 10
		Me.chkRx.Text = "Rx"
		'
		'chkProblem
		'
		Me.chkProblem.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkProblem.Location = New System.Drawing.Point(252, 26)
		Me.chkProblem.Name = "chkProblem"
		Me.chkProblem.Size = New System.Drawing.Size(78, 17)
		Me.chkProblem.TabIndex = 9
		Me.chkProblem.Text = "Problem"
		'
		'chkEncounter
		'
		Me.chkEncounter.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkEncounter.Location = New System.Drawing.Point(252, 5)
		Me.chkEncounter.Name = "chkEncounter"
		Me.chkEncounter.Size = New System.Drawing.Size(89, 17)
		Me.chkEncounter.TabIndex = 8
		Me.chkEncounter.Text = "Encounter"
		'
		'pnlAppointment
		'
		Me.pnlAppointment.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.pnlAppointment.Controls.Add(Me.chkPrinted)
		Me.pnlAppointment.Controls.Add(Me.cboStatus)
		Me.pnlAppointment.Controls.Add(Me.lblStatus)
		Me.pnlAppointment.Controls.Add(Me.txtDuration)
		Me.pnlAppointment.Controls.Add(Me.lblDuration)
		Me.pnlAppointment.Controls.Add(Me.dtpTime)
		Me.pnlAppointment.Controls.Add(Me.lblTime)
		Me.pnlAppointment.Controls.Add(Me.dtpApptDate)
		Me.pnlAppointment.Controls.Add(Me.lblAppointment)
		Me.pnlAppointment.Location = New System.Drawing.Point(0, 205)
		Me.pnlAppointment.Name = "pnlAppointment"
		Me.pnlAppointment.Size = New System.Drawing.Size(535, 29)
		Me.pnlAppointment.TabIndex = 2
		'
		'cboStatus
		'
		Me.cboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboStatus.Items.AddRange(New Object() {"To Book", "Booked", "Confirmed", "Completed", "Cancelled", "No Show"})
		Me.cboStatus.Location = New System.Drawing.Point(365, 3)
		Me.cboStatus.MaxLength = 15
		Me.cboStatus.Name = "cboStatus"
		Me.cboStatus.Size = New System.Drawing.Size(83, 21)
		Me.cboStatus.TabIndex = 7
		'
		'lblStatus
		'
		Me.lblStatus.Location = New System.Drawing.Point(326, 6)
		Me.lblStatus.Name = "lblStatus"
		Me.lblStatus.Size = New System.Drawing.Size(37, 14)
		Me.lblStatus.TabIndex = 6
		Me.lblStatus.Text = "&Status"
		'
		'txtDuration
		'
		Me.txtDuration.Location = New System.Drawing.Point(284, 3)
		Me.txtDuration.MaxLength = 4
		Me.txtDuration.Name = "txtDuration"
		Me.txtDuration.Size = New System.Drawing.Size(34, 20)
		Me.txtDuration.TabIndex = 5
		'
		'lblDuration
		'
		Me.lblDuration.Location = New System.Drawing.Point(234, 6)
		Me.lblDuration.Name = "lblDuration"
		Me.lblDuration.Size = New System.Drawing.Size(48, 13)
		Me.lblDuration.TabIndex = 4
		Me.lblDuration.Text = "Duration"
		'
		'dtpTime
		'
		Me.dtpTime.CustomFormat = "hh:mm tt"
		Me.dtpTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
		Me.dtpTime.Location = New System.Drawing.Point(158, 3)
		Me.dtpTime.Name = "dtpTime"
		Me.dtpTime.ShowUpDown = True
		Me.dtpTime.Size = New System.Drawing.Size(71, 20)
		Me.dtpTime.TabIndex = 3
		Me.dtpTime.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
		'
		'lblTime
		'
		Me.lblTime.Location = New System.Drawing.Point(124, 6)
		Me.lblTime.Name = "lblTime"
		Me.lblTime.Size = New System.Drawing.Size(30, 12)
		Me.lblTime.TabIndex = 2
		Me.lblTime.Text = "Time"
		'
		'dtpApptDate
		'
		Me.dtpApptDate.Location = New System.Drawing.Point(34, 3)
		Me.dtpApptDate.Name = "dtpApptDate"
		Me.dtpApptDate.Size = New System.Drawing.Size(83, 20)
		Me.dtpApptDate.TabIndex = 1
		Me.dtpApptDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
		'
		'lblAppointment
		'
		Me.lblAppointment.Location = New System.Drawing.Point(4, 6)
		Me.lblAppointment.Name = "lblAppointment"
		Me.lblAppointment.Size = New System.Drawing.Size(34, 15)
		Me.lblAppointment.TabIndex = 0
		Me.lblAppointment.Text = "Appt."
		'
		'tpeNotes
		'
		Me.tpeNotes.AcceptsTab = True
		Me.tpeNotes.Data = ""
		Me.tpeNotes.Location = New System.Drawing.Point(0, 235)
		Me.tpeNotes.MaxLength = 8000
		Me.tpeNotes.Name = "tpeNotes"
		Me.tpeNotes.Size = New System.Drawing.Size(539, 84)
		Me.tpeNotes.TabIndex = 4
		Me.tpeNotes.Text = ""
		'
		'chkPrinted
		'
		Me.chkPrinted.AutoSize = True
		Me.chkPrinted.Location = New System.Drawing.Point(469, 6)
		Me.chkPrinted.Name = "chkPrinted"
		Me.chkPrinted.Size = New System.Drawing.Size(59, 17)
		Me.chkPrinted.TabIndex = 8
		Me.chkPrinted.Text = "Printed"
		Me.chkPrinted.UseVisualStyleBackColor = True
		'
		'Referral
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(539, 314)
		Me.Controls.Add(Me.tpeNotes)
		Me.Controls.Add(Me.pnlSelect)
		Me.Controls.Add(Me.pnlMain)
		Me.Controls.Add(Me.tlbMain)
		Me.Controls.Add(Me.pnlAppointment)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "Referral"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Referral"
		Me.pnlMain.ResumeLayout(False)
		Me.pnlMain.PerformLayout()
		Me.pnlSelect.ResumeLayout(False)
		Me.pnlSelect.PerformLayout()
		Me.pnlAppointment.ResumeLayout(False)
		Me.pnlAppointment.PerformLayout()
		Me.ResumeLayout(False)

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
    Friend WithEvents cmdReferred As System.Windows.Forms.Button
    Friend WithEvents lblReferred As System.Windows.Forms.Label
    Friend WithEvents pnlSelect As System.Windows.Forms.Panel
    Friend WithEvents chkRx As System.Windows.Forms.CheckBox
    Friend WithEvents chkLab As System.Windows.Forms.CheckBox
    Friend WithEvents chkImmunize As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllergy As System.Windows.Forms.CheckBox
    Friend WithEvents chkRisk As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlert As System.Windows.Forms.CheckBox
    Friend WithEvents chkFamily As System.Windows.Forms.CheckBox
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents dtpBegDate As HeroControl.DatePicker
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents dtpEndDate As HeroControl.DatePicker
    Friend WithEvents lblRe As System.Windows.Forms.Label
    Friend WithEvents txtRe As System.Windows.Forms.TextBox
    Friend WithEvents chkAllItems As System.Windows.Forms.CheckBox
    Friend WithEvents lblTemplate As System.Windows.Forms.Label
    Friend WithEvents txtTemplate As System.Windows.Forms.TextBox
    Friend WithEvents chkProblem As System.Windows.Forms.CheckBox
    Friend WithEvents chkEncounter As System.Windows.Forms.CheckBox
    Friend WithEvents cmdTask As System.Windows.Forms.Button
    Friend WithEvents pnlAppointment As System.Windows.Forms.Panel
    Friend WithEvents lblAppointment As System.Windows.Forms.Label
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents dtpTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDuration As System.Windows.Forms.Label
    Friend WithEvents txtDuration As System.Windows.Forms.TextBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cboStatus As System.Windows.Forms.ComboBox
    Friend WithEvents dtpApptDate As HeroControl.DatePicker
    Friend WithEvents tpeNotes As TemplateEditor
    Friend WithEvents btnRewind As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnPlay As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnRecord As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents chkPrinted As System.Windows.Forms.CheckBox
#End Region
End Class
