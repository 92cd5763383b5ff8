Partial Class Insurer
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private components As System.ComponentModel.IContainer
	Friend WithEvents tlbMain As System.Windows.Forms.ToolBar
	Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
	Friend WithEvents btnSeparator0 As System.Windows.Forms.ToolBarButton
	Friend WithEvents pnlMain As System.Windows.Forms.Panel
	Friend WithEvents btnSave As System.Windows.Forms.ToolBarButton
	Friend WithEvents btnOpen As System.Windows.Forms.ToolBarButton
	Friend WithEvents btnNew As System.Windows.Forms.ToolBarButton
	Friend WithEvents btnSpearator1 As System.Windows.Forms.ToolBarButton
	Friend WithEvents btnSaveAndClose As System.Windows.Forms.ToolBarButton
	Friend WithEvents grpName As System.Windows.Forms.GroupBox
	Friend WithEvents txtName As System.Windows.Forms.TextBox
	Friend WithEvents lblName As System.Windows.Forms.Label
	Friend WithEvents grpAddress As System.Windows.Forms.GroupBox
	Friend WithEvents cboCountry As System.Windows.Forms.ComboBox
	Friend WithEvents lblCountry As System.Windows.Forms.Label
	Friend WithEvents txtPostal As System.Windows.Forms.TextBox
	Friend WithEvents lblPostal As System.Windows.Forms.Label
	Friend WithEvents cboProv As System.Windows.Forms.ComboBox
	Friend WithEvents lblProvince As System.Windows.Forms.Label
	Friend WithEvents txtCity As System.Windows.Forms.TextBox
	Friend WithEvents lblCity As System.Windows.Forms.Label
	Friend WithEvents txtAddress2 As System.Windows.Forms.TextBox
	Friend WithEvents txtAddress1 As System.Windows.Forms.TextBox
	Friend WithEvents lblAddress2 As System.Windows.Forms.Label
	Friend WithEvents lblAddress1 As System.Windows.Forms.Label
	Friend WithEvents grpContact As System.Windows.Forms.GroupBox
	Friend WithEvents txtMemo2 As System.Windows.Forms.TextBox
	Friend WithEvents txtExt2 As System.Windows.Forms.TextBox
	Friend WithEvents lblExt2 As System.Windows.Forms.Label
	Friend WithEvents txtSuffix2 As System.Windows.Forms.TextBox
	Friend WithEvents txtPrefix2 As System.Windows.Forms.TextBox
	Friend WithEvents txtArea2 As System.Windows.Forms.TextBox
	Friend WithEvents txtMemo1 As System.Windows.Forms.TextBox
	Friend WithEvents lblExt1 As System.Windows.Forms.Label
	Friend WithEvents txtExt1 As System.Windows.Forms.TextBox
	Friend WithEvents txtSuffix1 As System.Windows.Forms.TextBox
	Friend WithEvents txtPrefix1 As System.Windows.Forms.TextBox
	Friend WithEvents txtArea1 As System.Windows.Forms.TextBox
	Friend WithEvents lblPhone2 As System.Windows.Forms.Label
	Friend WithEvents lblPhone1 As System.Windows.Forms.Label

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Insurer))
		Me.tlbMain = New System.Windows.Forms.ToolBar
		Me.btnNew = New System.Windows.Forms.ToolBarButton
		Me.btnOpen = New System.Windows.Forms.ToolBarButton
		Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton
		Me.btnSave = New System.Windows.Forms.ToolBarButton
		Me.btnSaveAndClose = New System.Windows.Forms.ToolBarButton
		Me.btnSpearator1 = New System.Windows.Forms.ToolBarButton
		Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
		Me.pnlMain = New System.Windows.Forms.Panel
		Me.grpContact = New System.Windows.Forms.GroupBox
		Me.txtMemo2 = New System.Windows.Forms.TextBox
		Me.txtExt2 = New System.Windows.Forms.TextBox
		Me.lblExt2 = New System.Windows.Forms.Label
		Me.txtSuffix2 = New System.Windows.Forms.TextBox
		Me.txtPrefix2 = New System.Windows.Forms.TextBox
		Me.txtArea2 = New System.Windows.Forms.TextBox
		Me.txtMemo1 = New System.Windows.Forms.TextBox
		Me.lblExt1 = New System.Windows.Forms.Label
		Me.txtExt1 = New System.Windows.Forms.TextBox
		Me.txtSuffix1 = New System.Windows.Forms.TextBox
		Me.txtPrefix1 = New System.Windows.Forms.TextBox
		Me.txtArea1 = New System.Windows.Forms.TextBox
		Me.lblPhone2 = New System.Windows.Forms.Label
		Me.lblPhone1 = New System.Windows.Forms.Label
		Me.grpAddress = New System.Windows.Forms.GroupBox
		Me.cboCountry = New System.Windows.Forms.ComboBox
		Me.lblCountry = New System.Windows.Forms.Label
		Me.txtPostal = New System.Windows.Forms.TextBox
		Me.lblPostal = New System.Windows.Forms.Label
		Me.cboProv = New System.Windows.Forms.ComboBox
		Me.lblProvince = New System.Windows.Forms.Label
		Me.txtCity = New System.Windows.Forms.TextBox
		Me.lblCity = New System.Windows.Forms.Label
		Me.txtAddress2 = New System.Windows.Forms.TextBox
		Me.txtAddress1 = New System.Windows.Forms.TextBox
		Me.lblAddress2 = New System.Windows.Forms.Label
		Me.lblAddress1 = New System.Windows.Forms.Label
		Me.grpName = New System.Windows.Forms.GroupBox
		Me.txtName = New System.Windows.Forms.TextBox
		Me.lblName = New System.Windows.Forms.Label
		Me.pnlMain.SuspendLayout()
		Me.grpContact.SuspendLayout()
		Me.grpAddress.SuspendLayout()
		Me.grpName.SuspendLayout()
		Me.SuspendLayout()
		'
		'tlbMain
		'
		Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
		Me.tlbMain.AutoSize = False
		Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnNew, Me.btnOpen, Me.btnSeparator0, Me.btnSave, Me.btnSaveAndClose, Me.btnSpearator1})
		Me.tlbMain.ButtonSize = New System.Drawing.Size(24, 24)
		Me.tlbMain.DropDownArrows = True
		Me.tlbMain.ImageList = Me.imlToolBar
		Me.tlbMain.Location = New System.Drawing.Point(0, 0)
		Me.tlbMain.Name = "tlbMain"
		Me.tlbMain.ShowToolTips = True
		Me.tlbMain.Size = New System.Drawing.Size(645, 33)
		Me.tlbMain.TabIndex = 3
		'
		'btnNew
		'
		Me.btnNew.ImageIndex = 0
		Me.btnNew.Name = "btnNew"
		Me.btnNew.ToolTipText = "New Insurer (Ctrl+N)"
		'
		'btnOpen
		'
		Me.btnOpen.ImageIndex = 1
		Me.btnOpen.Name = "btnOpen"
		Me.btnOpen.ToolTipText = "Open Insurer (Ctrl+O)"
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
		'imlToolBar
		'
		Me.imlToolBar.ImageStream = CType(resources.GetObject("imlToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.imlToolBar.TransparentColor = System.Drawing.Color.White
		Me.imlToolBar.Images.SetKeyName(0, "New.bmp")
		Me.imlToolBar.Images.SetKeyName(1, "Open.bmp")
		Me.imlToolBar.Images.SetKeyName(2, "Save.bmp")
		Me.imlToolBar.Images.SetKeyName(3, "SaveAndClose.bmp")
		'
		'pnlMain
		'
		Me.pnlMain.AutoScroll = True
		Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.pnlMain.Controls.Add(Me.grpContact)
		Me.pnlMain.Controls.Add(Me.grpAddress)
		Me.pnlMain.Controls.Add(Me.grpName)
		Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
		Me.pnlMain.Location = New System.Drawing.Point(0, 33)
		Me.pnlMain.Name = "pnlMain"
		Me.pnlMain.Size = New System.Drawing.Size(645, 162)
		Me.pnlMain.TabIndex = 0
		'
		'grpContact
		'
		Me.grpContact.Controls.Add(Me.txtMemo2)
		Me.grpContact.Controls.Add(Me.txtExt2)
		Me.grpContact.Controls.Add(Me.lblExt2)
		Me.grpContact.Controls.Add(Me.txtSuffix2)
		Me.grpContact.Controls.Add(Me.txtPrefix2)
		Me.grpContact.Controls.Add(Me.txtArea2)
		Me.grpContact.Controls.Add(Me.txtMemo1)
		Me.grpContact.Controls.Add(Me.lblExt1)
		Me.grpContact.Controls.Add(Me.txtExt1)
		Me.grpContact.Controls.Add(Me.txtSuffix1)
		Me.grpContact.Controls.Add(Me.txtPrefix1)
		Me.grpContact.Controls.Add(Me.txtArea1)
		Me.grpContact.Controls.Add(Me.lblPhone2)
		Me.grpContact.Controls.Add(Me.lblPhone1)
		Me.grpContact.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.grpContact.Location = New System.Drawing.Point(299, 0)
		Me.grpContact.Name = "grpContact"
		Me.grpContact.Size = New System.Drawing.Size(340, 65)
		Me.grpContact.TabIndex = 5
		Me.grpContact.TabStop = False
		Me.grpContact.Text = "Contact"
		'
		'txtMemo2
		'
		Me.txtMemo2.Location = New System.Drawing.Point(220, 38)
		Me.txtMemo2.MaxLength = 25
		Me.txtMemo2.Name = "txtMemo2"
		Me.txtMemo2.Size = New System.Drawing.Size(113, 20)
		Me.txtMemo2.TabIndex = 13
		'
		'txtExt2
		'
		Me.txtExt2.Location = New System.Drawing.Point(184, 38)
		Me.txtExt2.MaxLength = 4
		Me.txtExt2.Name = "txtExt2"
		Me.txtExt2.Size = New System.Drawing.Size(31, 20)
		Me.txtExt2.TabIndex = 12
		'
		'lblExt2
		'
		Me.lblExt2.Location = New System.Drawing.Point(162, 42)
		Me.lblExt2.Name = "lblExt2"
		Me.lblExt2.Size = New System.Drawing.Size(22, 13)
		Me.lblExt2.TabIndex = 11
		Me.lblExt2.Text = "Ex."
		'
		'txtSuffix2
		'
		Me.txtSuffix2.Location = New System.Drawing.Point(124, 38)
		Me.txtSuffix2.MaxLength = 4
		Me.txtSuffix2.Name = "txtSuffix2"
		Me.txtSuffix2.Size = New System.Drawing.Size(31, 20)
		Me.txtSuffix2.TabIndex = 10
		'
		'txtPrefix2
		'
		Me.txtPrefix2.Location = New System.Drawing.Point(94, 38)
		Me.txtPrefix2.MaxLength = 3
		Me.txtPrefix2.Name = "txtPrefix2"
		Me.txtPrefix2.Size = New System.Drawing.Size(25, 20)
		Me.txtPrefix2.TabIndex = 9
		'
		'txtArea2
		'
		Me.txtArea2.Location = New System.Drawing.Point(64, 38)
		Me.txtArea2.MaxLength = 3
		Me.txtArea2.Name = "txtArea2"
		Me.txtArea2.Size = New System.Drawing.Size(25, 20)
		Me.txtArea2.TabIndex = 8
		'
		'txtMemo1
		'
		Me.txtMemo1.Location = New System.Drawing.Point(220, 14)
		Me.txtMemo1.MaxLength = 25
		Me.txtMemo1.Name = "txtMemo1"
		Me.txtMemo1.Size = New System.Drawing.Size(113, 20)
		Me.txtMemo1.TabIndex = 6
		'
		'lblExt1
		'
		Me.lblExt1.Location = New System.Drawing.Point(162, 18)
		Me.lblExt1.Name = "lblExt1"
		Me.lblExt1.Size = New System.Drawing.Size(22, 15)
		Me.lblExt1.TabIndex = 4
		Me.lblExt1.Text = "Ex."
		'
		'txtExt1
		'
		Me.txtExt1.Location = New System.Drawing.Point(184, 14)
		Me.txtExt1.MaxLength = 4
		Me.txtExt1.Name = "txtExt1"
		Me.txtExt1.Size = New System.Drawing.Size(31, 20)
		Me.txtExt1.TabIndex = 5
		'
		'txtSuffix1
		'
		Me.txtSuffix1.Location = New System.Drawing.Point(124, 14)
		Me.txtSuffix1.MaxLength = 4
		Me.txtSuffix1.Name = "txtSuffix1"
		Me.txtSuffix1.Size = New System.Drawing.Size(32, 20)
		Me.txtSuffix1.TabIndex = 3
		'
		'txtPrefix1
		'
		Me.txtPrefix1.Location = New System.Drawing.Point(94, 14)
		Me.txtPrefix1.MaxLength = 3
		Me.txtPrefix1.Name = "txtPrefix1"
		Me.txtPrefix1.Size = New System.Drawing.Size(25, 20)
		Me.txtPrefix1.TabIndex = 2
		'
		'txtArea1
		'
		Me.txtArea1.Location = New System.Drawing.Point(64, 14)
		Me.txtArea1.MaxLength = 3
		Me.txtArea1.Name = "txtArea1"
		Me.txtArea1.Size = New System.Drawing.Size(25, 20)
		Me.txtArea1.TabIndex = 1
		'
		'lblPhone2
		'
		Me.lblPhone2.Location = New System.Drawing.Point(8, 40)
		Me.lblPhone2.Name = "lblPhone2"
		Me.lblPhone2.Size = New System.Drawing.Size(32, 11)
		Me.lblPhone2.TabIndex = 7
		Me.lblPhone2.Text = "Other"
		'
		'lblPhone1
		'
		Me.lblPhone1.Location = New System.Drawing.Point(9, 19)
		Me.lblPhone1.Name = "lblPhone1"
		Me.lblPhone1.Size = New System.Drawing.Size(57, 15)
		Me.lblPhone1.TabIndex = 0
		Me.lblPhone1.Text = "&Primary"
		'
		'grpAddress
		'
		Me.grpAddress.Controls.Add(Me.cboCountry)
		Me.grpAddress.Controls.Add(Me.lblCountry)
		Me.grpAddress.Controls.Add(Me.txtPostal)
		Me.grpAddress.Controls.Add(Me.lblPostal)
		Me.grpAddress.Controls.Add(Me.cboProv)
		Me.grpAddress.Controls.Add(Me.lblProvince)
		Me.grpAddress.Controls.Add(Me.txtCity)
		Me.grpAddress.Controls.Add(Me.lblCity)
		Me.grpAddress.Controls.Add(Me.txtAddress2)
		Me.grpAddress.Controls.Add(Me.txtAddress1)
		Me.grpAddress.Controls.Add(Me.lblAddress2)
		Me.grpAddress.Controls.Add(Me.lblAddress1)
		Me.grpAddress.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.grpAddress.Location = New System.Drawing.Point(4, 42)
		Me.grpAddress.Name = "grpAddress"
		Me.grpAddress.Size = New System.Drawing.Size(291, 114)
		Me.grpAddress.TabIndex = 4
		Me.grpAddress.TabStop = False
		Me.grpAddress.Text = "Address"
		'
		'cboCountry
		'
		Me.cboCountry.Items.AddRange(New Object() {"Canada", "U.S.A.", "Other"})
		Me.cboCountry.Location = New System.Drawing.Point(198, 86)
		Me.cboCountry.MaxLength = 15
		Me.cboCountry.Name = "cboCountry"
		Me.cboCountry.Size = New System.Drawing.Size(86, 21)
		Me.cboCountry.TabIndex = 11
		'
		'lblCountry
		'
		Me.lblCountry.Location = New System.Drawing.Point(152, 91)
		Me.lblCountry.Name = "lblCountry"
		Me.lblCountry.Size = New System.Drawing.Size(54, 16)
		Me.lblCountry.TabIndex = 10
		Me.lblCountry.Text = "Country"
		'
		'txtPostal
		'
		Me.txtPostal.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
		Me.txtPostal.Location = New System.Drawing.Point(42, 86)
		Me.txtPostal.MaxLength = 7
		Me.txtPostal.Name = "txtPostal"
		Me.txtPostal.Size = New System.Drawing.Size(65, 20)
		Me.txtPostal.TabIndex = 9
		'
		'lblPostal
		'
		Me.lblPostal.Location = New System.Drawing.Point(6, 88)
		Me.lblPostal.Name = "lblPostal"
		Me.lblPostal.Size = New System.Drawing.Size(37, 18)
		Me.lblPostal.TabIndex = 8
		Me.lblPostal.Text = "Postal"
		'
		'cboProv
		'
		Me.cboProv.Items.AddRange(New Object() {"AB", "BC", "MB", "NB", "NL", "NS", "NT", "NU", "ON", "PE", "QC", "SK", "YT", "XX"})
		Me.cboProv.Location = New System.Drawing.Point(238, 62)
		Me.cboProv.MaxDropDownItems = 16
		Me.cboProv.MaxLength = 2
		Me.cboProv.Name = "cboProv"
		Me.cboProv.Size = New System.Drawing.Size(46, 21)
		Me.cboProv.TabIndex = 7
		'
		'lblProvince
		'
		Me.lblProvince.Location = New System.Drawing.Point(204, 66)
		Me.lblProvince.Name = "lblProvince"
		Me.lblProvince.Size = New System.Drawing.Size(34, 19)
		Me.lblProvince.TabIndex = 6
		Me.lblProvince.Text = "Prov."
		'
		'txtCity
		'
		Me.txtCity.Location = New System.Drawing.Point(42, 62)
		Me.txtCity.MaxLength = 25
		Me.txtCity.Name = "txtCity"
		Me.txtCity.Size = New System.Drawing.Size(156, 20)
		Me.txtCity.TabIndex = 5
		'
		'lblCity
		'
		Me.lblCity.Location = New System.Drawing.Point(6, 64)
		Me.lblCity.Name = "lblCity"
		Me.lblCity.Size = New System.Drawing.Size(25, 15)
		Me.lblCity.TabIndex = 4
		Me.lblCity.Text = "City"
		'
		'txtAddress2
		'
		Me.txtAddress2.Location = New System.Drawing.Point(42, 38)
		Me.txtAddress2.MaxLength = 35
		Me.txtAddress2.Name = "txtAddress2"
		Me.txtAddress2.Size = New System.Drawing.Size(242, 20)
		Me.txtAddress2.TabIndex = 3
		'
		'txtAddress1
		'
		Me.txtAddress1.Location = New System.Drawing.Point(42, 14)
		Me.txtAddress1.MaxLength = 35
		Me.txtAddress1.Name = "txtAddress1"
		Me.txtAddress1.Size = New System.Drawing.Size(242, 20)
		Me.txtAddress1.TabIndex = 1
		'
		'lblAddress2
		'
		Me.lblAddress2.Location = New System.Drawing.Point(6, 40)
		Me.lblAddress2.Name = "lblAddress2"
		Me.lblAddress2.Size = New System.Drawing.Size(35, 22)
		Me.lblAddress2.TabIndex = 2
		Me.lblAddress2.Text = "Line 2"
		'
		'lblAddress1
		'
		Me.lblAddress1.Location = New System.Drawing.Point(6, 18)
		Me.lblAddress1.Name = "lblAddress1"
		Me.lblAddress1.Size = New System.Drawing.Size(35, 23)
		Me.lblAddress1.TabIndex = 0
		Me.lblAddress1.Text = "L&ine 1"
		'
		'grpName
		'
		Me.grpName.Controls.Add(Me.txtName)
		Me.grpName.Controls.Add(Me.lblName)
		Me.grpName.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.grpName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.grpName.Location = New System.Drawing.Point(4, 0)
		Me.grpName.Name = "grpName"
		Me.grpName.Size = New System.Drawing.Size(291, 42)
		Me.grpName.TabIndex = 2
		Me.grpName.TabStop = False
		Me.grpName.Text = "Name"
		'
		'txtName
		'
		Me.txtName.Location = New System.Drawing.Point(42, 14)
		Me.txtName.MaxLength = 35
		Me.txtName.Name = "txtName"
		Me.txtName.Size = New System.Drawing.Size(242, 20)
		Me.txtName.TabIndex = 1
		'
		'lblName
		'
		Me.lblName.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.lblName.Location = New System.Drawing.Point(6, 16)
		Me.lblName.Name = "lblName"
		Me.lblName.Size = New System.Drawing.Size(34, 13)
		Me.lblName.TabIndex = 0
		Me.lblName.Text = "&Name"
		'
		'Insurer
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(645, 195)
		Me.Controls.Add(Me.pnlMain)
		Me.Controls.Add(Me.tlbMain)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "Insurer"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Insurer"
		Me.pnlMain.ResumeLayout(False)
		Me.grpContact.ResumeLayout(False)
		Me.grpContact.PerformLayout()
		Me.grpAddress.ResumeLayout(False)
		Me.grpAddress.PerformLayout()
		Me.grpName.ResumeLayout(False)
		Me.grpName.PerformLayout()
		Me.ResumeLayout(False)

	End Sub

End Class
