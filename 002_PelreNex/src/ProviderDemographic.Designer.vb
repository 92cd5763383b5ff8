Partial Class ProviderDemographic
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ctlGrid As Grid
    Friend WithEvents tlbMain As System.Windows.Forms.ToolBar
    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
    Friend WithEvents btnOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnLookUp As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnDeleteItem As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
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
    Friend WithEvents grpMisc As System.Windows.Forms.GroupBox
    Friend WithEvents dtpExpiryDate As HeroControl.DatePicker
    Friend WithEvents lblExpiryDate As System.Windows.Forms.Label
    Friend WithEvents dtpBeginDate As HeroControl.DatePicker
    Friend WithEvents lblBeginDate As System.Windows.Forms.Label
    Friend WithEvents txtOperatorCode As System.Windows.Forms.TextBox
    Friend WithEvents lblProviderNo As System.Windows.Forms.Label
    Friend WithEvents lblOperatorCode As System.Windows.Forms.Label
    Friend WithEvents txtOfficeCode As System.Windows.Forms.TextBox
    Friend WithEvents lblOfficeCode As System.Windows.Forms.Label
    Friend WithEvents txtProviderNo As System.Windows.Forms.TextBox
    Friend WithEvents grpName As System.Windows.Forms.GroupBox
    Friend WithEvents txtMiddleName As System.Windows.Forms.TextBox
    Friend WithEvents lblMiddleName As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents cboTitle As System.Windows.Forms.ComboBox
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSaveAndClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents btnSeparator4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnPrepareMri As System.Windows.Forms.ToolBarButton
    Friend WithEvents dtpSubmitDate As HeroControl.DatePicker
    Friend WithEvents lblSubmitDate As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProviderDemographic))
        Me.ctlGrid = New PelreNex.Grid
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.tlbMain = New System.Windows.Forms.ToolBar
        Me.btnNew = New System.Windows.Forms.ToolBarButton
        Me.btnOpen = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton
        Me.btnSave = New System.Windows.Forms.ToolBarButton
        Me.btnSaveAndClose = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator1 = New System.Windows.Forms.ToolBarButton
        Me.btnLookUp = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator2 = New System.Windows.Forms.ToolBarButton
        Me.btnDeleteItem = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator3 = New System.Windows.Forms.ToolBarButton
        Me.btnPrepareMri = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator4 = New System.Windows.Forms.ToolBarButton
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.dtpSubmitDate = New HeroControl.DatePicker
        Me.lblSubmitDate = New System.Windows.Forms.Label
        Me.grpContact = New System.Windows.Forms.GroupBox
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.lblEmail = New System.Windows.Forms.Label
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
        Me.grpMisc = New System.Windows.Forms.GroupBox
        Me.dtpExpiryDate = New HeroControl.DatePicker
        Me.lblExpiryDate = New System.Windows.Forms.Label
        Me.dtpBeginDate = New HeroControl.DatePicker
        Me.lblBeginDate = New System.Windows.Forms.Label
        Me.txtOperatorCode = New System.Windows.Forms.TextBox
        Me.lblOperatorCode = New System.Windows.Forms.Label
        Me.txtOfficeCode = New System.Windows.Forms.TextBox
        Me.lblOfficeCode = New System.Windows.Forms.Label
        Me.txtProviderNo = New System.Windows.Forms.TextBox
        Me.lblProviderNo = New System.Windows.Forms.Label
        Me.grpName = New System.Windows.Forms.GroupBox
        Me.txtMiddleName = New System.Windows.Forms.TextBox
        Me.lblMiddleName = New System.Windows.Forms.Label
        Me.lblTitle = New System.Windows.Forms.Label
        Me.cboTitle = New System.Windows.Forms.ComboBox
        Me.txtFirstName = New System.Windows.Forms.TextBox
        Me.txtLastName = New System.Windows.Forms.TextBox
        Me.lblFirstName = New System.Windows.Forms.Label
        Me.lblLastName = New System.Windows.Forms.Label
        Me.pnlMain.SuspendLayout()
        Me.grpContact.SuspendLayout()
        Me.grpAddress.SuspendLayout()
        Me.grpMisc.SuspendLayout()
        Me.grpName.SuspendLayout()
        Me.SuspendLayout()
        '
        'ctlGrid
        '
        Me.ctlGrid.Col = -2
        Me.ctlGrid.Location = New System.Drawing.Point(0, 242)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(642, 63)
        Me.ctlGrid.TabIndex = 2
        Me.ctlGrid.TopRow = -1
        '
        'imlToolBar
        '
        Me.imlToolBar.ImageStream = CType(resources.GetObject("imlToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlToolBar.TransparentColor = System.Drawing.Color.White
        Me.imlToolBar.Images.SetKeyName(0, "New.bmp")
        Me.imlToolBar.Images.SetKeyName(1, "Open.bmp")
        Me.imlToolBar.Images.SetKeyName(2, "Save.bmp")
        Me.imlToolBar.Images.SetKeyName(3, "SaveAndClose.bmp")
        Me.imlToolBar.Images.SetKeyName(4, "Lookup.bmp")
        Me.imlToolBar.Images.SetKeyName(5, "Delete.bmp")
        Me.imlToolBar.Images.SetKeyName(6, "Mri.bmp")
        '
        'tlbMain
        '
        Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMain.AutoSize = False
        Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnNew, Me.btnOpen, Me.btnSeparator0, Me.btnSave, Me.btnSaveAndClose, Me.btnSeparator1, Me.btnLookUp, Me.btnSeparator2, Me.btnDeleteItem, Me.btnSeparator3, Me.btnPrepareMri, Me.btnSeparator4})
        Me.tlbMain.ButtonSize = New System.Drawing.Size(24, 24)
        Me.tlbMain.Divider = False
        Me.tlbMain.DropDownArrows = True
        Me.tlbMain.ImageList = Me.imlToolBar
        Me.tlbMain.Location = New System.Drawing.Point(0, 0)
        Me.tlbMain.Name = "tlbMain"
        Me.tlbMain.ShowToolTips = True
        Me.tlbMain.Size = New System.Drawing.Size(646, 31)
        Me.tlbMain.TabIndex = 0
        '
        'btnNew
        '
        Me.btnNew.ImageIndex = 0
        Me.btnNew.Name = "btnNew"
        Me.btnNew.ToolTipText = "New Provider (Ctrl+N)"
        '
        'btnOpen
        '
        Me.btnOpen.ImageIndex = 1
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.ToolTipText = "Open Provider (Ctrl+O)"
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
        'btnSeparator1
        '
        Me.btnSeparator1.Name = "btnSeparator1"
        Me.btnSeparator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnLookUp
        '
        Me.btnLookUp.ImageIndex = 4
        Me.btnLookUp.Name = "btnLookUp"
        Me.btnLookUp.ToolTipText = "Lookup on Item (F9)"
        '
        'btnSeparator2
        '
        Me.btnSeparator2.Name = "btnSeparator2"
        Me.btnSeparator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnDeleteItem
        '
        Me.btnDeleteItem.ImageIndex = 5
        Me.btnDeleteItem.Name = "btnDeleteItem"
        Me.btnDeleteItem.ToolTipText = "Delete Item (Ctrl+Del)"
        '
        'btnSeparator3
        '
        Me.btnSeparator3.Name = "btnSeparator3"
        Me.btnSeparator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnPrepareMri
        '
        Me.btnPrepareMri.Enabled = False
        Me.btnPrepareMri.ImageIndex = 6
        Me.btnPrepareMri.Name = "btnPrepareMri"
        Me.btnPrepareMri.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btnPrepareMri.ToolTipText = "Prepare MRI Disk"
        '
        'btnSeparator4
        '
        Me.btnSeparator4.Name = "btnSeparator4"
        Me.btnSeparator4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'pnlMain
        '
        Me.pnlMain.AutoScroll = True
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.Add(Me.dtpSubmitDate)
        Me.pnlMain.Controls.Add(Me.lblSubmitDate)
        Me.pnlMain.Controls.Add(Me.grpContact)
        Me.pnlMain.Controls.Add(Me.grpAddress)
        Me.pnlMain.Controls.Add(Me.grpMisc)
        Me.pnlMain.Controls.Add(Me.grpName)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 31)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(646, 210)
        Me.pnlMain.TabIndex = 1
        Me.pnlMain.TabStop = True
        '
        'dtpSubmitDate
        '
        Me.dtpSubmitDate.Location = New System.Drawing.Point(364, 183)
        Me.dtpSubmitDate.Name = "dtpSubmitDate"
        Me.dtpSubmitDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpSubmitDate.TabIndex = 8
        Me.dtpSubmitDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblSubmitDate
        '
        Me.lblSubmitDate.Location = New System.Drawing.Point(307, 186)
        Me.lblSubmitDate.Name = "lblSubmitDate"
        Me.lblSubmitDate.Size = New System.Drawing.Size(60, 13)
        Me.lblSubmitDate.TabIndex = 5
        Me.lblSubmitDate.Text = "Submit To"
        '
        'grpContact
        '
        Me.grpContact.Controls.Add(Me.txtEmail)
        Me.grpContact.Controls.Add(Me.lblEmail)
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
        Me.grpContact.Location = New System.Drawing.Point(300, 90)
        Me.grpContact.Name = "grpContact"
        Me.grpContact.Size = New System.Drawing.Size(340, 88)
        Me.grpContact.TabIndex = 4
        Me.grpContact.TabStop = False
        Me.grpContact.Text = "Contact"
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(64, 62)
        Me.txtEmail.MaxLength = 100
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(151, 20)
        Me.txtEmail.TabIndex = 15
        '
        'lblEmail
        '
        Me.lblEmail.Location = New System.Drawing.Point(7, 63)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(37, 13)
        Me.lblEmail.TabIndex = 14
        Me.lblEmail.Text = "E-mail"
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
        Me.lblPhone2.Location = New System.Drawing.Point(6, 41)
        Me.lblPhone2.Name = "lblPhone2"
        Me.lblPhone2.Size = New System.Drawing.Size(32, 11)
        Me.lblPhone2.TabIndex = 7
        Me.lblPhone2.Text = "Other"
        '
        'lblPhone1
        '
        Me.lblPhone1.Location = New System.Drawing.Point(6, 19)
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
        Me.grpAddress.Location = New System.Drawing.Point(4, 90)
        Me.grpAddress.Name = "grpAddress"
        Me.grpAddress.Size = New System.Drawing.Size(291, 114)
        Me.grpAddress.TabIndex = 3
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
        'grpMisc
        '
        Me.grpMisc.Controls.Add(Me.dtpExpiryDate)
        Me.grpMisc.Controls.Add(Me.lblExpiryDate)
        Me.grpMisc.Controls.Add(Me.dtpBeginDate)
        Me.grpMisc.Controls.Add(Me.lblBeginDate)
        Me.grpMisc.Controls.Add(Me.txtOperatorCode)
        Me.grpMisc.Controls.Add(Me.lblOperatorCode)
        Me.grpMisc.Controls.Add(Me.txtOfficeCode)
        Me.grpMisc.Controls.Add(Me.lblOfficeCode)
        Me.grpMisc.Controls.Add(Me.txtProviderNo)
        Me.grpMisc.Controls.Add(Me.lblProviderNo)
        Me.grpMisc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpMisc.Location = New System.Drawing.Point(300, 0)
        Me.grpMisc.Name = "grpMisc"
        Me.grpMisc.Size = New System.Drawing.Size(340, 90)
        Me.grpMisc.TabIndex = 2
        Me.grpMisc.TabStop = False
        Me.grpMisc.Text = "Misc."
        '
        'dtpExpiryDate
        '
        Me.dtpExpiryDate.Enabled = False
        Me.dtpExpiryDate.Location = New System.Drawing.Point(250, 64)
        Me.dtpExpiryDate.Name = "dtpExpiryDate"
        Me.dtpExpiryDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpExpiryDate.TabIndex = 9
        Me.dtpExpiryDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblExpiryDate
        '
        Me.lblExpiryDate.Enabled = False
        Me.lblExpiryDate.Location = New System.Drawing.Point(188, 66)
        Me.lblExpiryDate.Name = "lblExpiryDate"
        Me.lblExpiryDate.Size = New System.Drawing.Size(64, 12)
        Me.lblExpiryDate.TabIndex = 8
        Me.lblExpiryDate.Text = "Expiry Date"
        '
        'dtpBeginDate
        '
        Me.dtpBeginDate.Enabled = False
        Me.dtpBeginDate.Location = New System.Drawing.Point(64, 62)
        Me.dtpBeginDate.Name = "dtpBeginDate"
        Me.dtpBeginDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpBeginDate.TabIndex = 7
        Me.dtpBeginDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblBeginDate
        '
        Me.lblBeginDate.Enabled = False
        Me.lblBeginDate.Location = New System.Drawing.Point(6, 64)
        Me.lblBeginDate.Name = "lblBeginDate"
        Me.lblBeginDate.Size = New System.Drawing.Size(54, 14)
        Me.lblBeginDate.TabIndex = 6
        Me.lblBeginDate.Text = "Beg. Date"
        '
        'txtOperatorCode
        '
        Me.txtOperatorCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtOperatorCode.Location = New System.Drawing.Point(64, 38)
        Me.txtOperatorCode.MaxLength = 6
        Me.txtOperatorCode.Name = "txtOperatorCode"
        Me.txtOperatorCode.Size = New System.Drawing.Size(46, 20)
        Me.txtOperatorCode.TabIndex = 3
        '
        'lblOperatorCode
        '
        Me.lblOperatorCode.Location = New System.Drawing.Point(6, 42)
        Me.lblOperatorCode.Name = "lblOperatorCode"
        Me.lblOperatorCode.Size = New System.Drawing.Size(53, 15)
        Me.lblOperatorCode.TabIndex = 2
        Me.lblOperatorCode.Text = "Op. Code"
        '
        'txtOfficeCode
        '
        Me.txtOfficeCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtOfficeCode.Location = New System.Drawing.Point(180, 38)
        Me.txtOfficeCode.MaxLength = 1
        Me.txtOfficeCode.Name = "txtOfficeCode"
        Me.txtOfficeCode.Size = New System.Drawing.Size(18, 20)
        Me.txtOfficeCode.TabIndex = 5
        '
        'lblOfficeCode
        '
        Me.lblOfficeCode.Location = New System.Drawing.Point(116, 42)
        Me.lblOfficeCode.Name = "lblOfficeCode"
        Me.lblOfficeCode.Size = New System.Drawing.Size(65, 17)
        Me.lblOfficeCode.TabIndex = 4
        Me.lblOfficeCode.Text = "Office Code"
        '
        'txtProviderNo
        '
        Me.txtProviderNo.Location = New System.Drawing.Point(64, 14)
        Me.txtProviderNo.MaxLength = 6
        Me.txtProviderNo.Name = "txtProviderNo"
        Me.txtProviderNo.Size = New System.Drawing.Size(46, 20)
        Me.txtProviderNo.TabIndex = 1
        '
        'lblProviderNo
        '
        Me.lblProviderNo.Location = New System.Drawing.Point(6, 16)
        Me.lblProviderNo.Name = "lblProviderNo"
        Me.lblProviderNo.Size = New System.Drawing.Size(58, 13)
        Me.lblProviderNo.TabIndex = 0
        Me.lblProviderNo.Text = "Pr&ovider #"
        '
        'grpName
        '
        Me.grpName.Controls.Add(Me.txtMiddleName)
        Me.grpName.Controls.Add(Me.lblMiddleName)
        Me.grpName.Controls.Add(Me.lblTitle)
        Me.grpName.Controls.Add(Me.cboTitle)
        Me.grpName.Controls.Add(Me.txtFirstName)
        Me.grpName.Controls.Add(Me.txtLastName)
        Me.grpName.Controls.Add(Me.lblFirstName)
        Me.grpName.Controls.Add(Me.lblLastName)
        Me.grpName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpName.Location = New System.Drawing.Point(4, 0)
        Me.grpName.Name = "grpName"
        Me.grpName.Size = New System.Drawing.Size(291, 90)
        Me.grpName.TabIndex = 1
        Me.grpName.TabStop = False
        Me.grpName.Text = "Name"
        '
        'txtMiddleName
        '
        Me.txtMiddleName.Location = New System.Drawing.Point(144, 62)
        Me.txtMiddleName.MaxLength = 25
        Me.txtMiddleName.Name = "txtMiddleName"
        Me.txtMiddleName.Size = New System.Drawing.Size(140, 20)
        Me.txtMiddleName.TabIndex = 7
        '
        'lblMiddleName
        '
        Me.lblMiddleName.Location = New System.Drawing.Point(102, 66)
        Me.lblMiddleName.Name = "lblMiddleName"
        Me.lblMiddleName.Size = New System.Drawing.Size(38, 13)
        Me.lblMiddleName.TabIndex = 6
        Me.lblMiddleName.Text = "Middle"
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(6, 64)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(28, 18)
        Me.lblTitle.TabIndex = 4
        Me.lblTitle.Text = "Title"
        '
        'cboTitle
        '
        Me.cboTitle.Items.AddRange(New Object() {"Mr.", "Ms.", "Mrs.", "Miss", "Dr.", "Prof."})
        Me.cboTitle.Location = New System.Drawing.Point(42, 62)
        Me.cboTitle.MaxLength = 10
        Me.cboTitle.Name = "cboTitle"
        Me.cboTitle.Size = New System.Drawing.Size(57, 21)
        Me.cboTitle.TabIndex = 5
        '
        'txtFirstName
        '
        Me.txtFirstName.Location = New System.Drawing.Point(42, 38)
        Me.txtFirstName.MaxLength = 25
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(242, 20)
        Me.txtFirstName.TabIndex = 3
        '
        'txtLastName
        '
        Me.txtLastName.Location = New System.Drawing.Point(42, 14)
        Me.txtLastName.MaxLength = 35
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(242, 20)
        Me.txtLastName.TabIndex = 1
        '
        'lblFirstName
        '
        Me.lblFirstName.Location = New System.Drawing.Point(6, 40)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(26, 20)
        Me.lblFirstName.TabIndex = 2
        Me.lblFirstName.Text = "First"
        '
        'lblLastName
        '
        Me.lblLastName.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblLastName.Location = New System.Drawing.Point(6, 16)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.Size = New System.Drawing.Size(27, 13)
        Me.lblLastName.TabIndex = 0
        Me.lblLastName.Text = "&Last"
        '
        'ProviderDemographic
        '
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.tlbMain)
        Me.Controls.Add(Me.ctlGrid)
        Me.Name = "ProviderDemographic"
        Me.Size = New System.Drawing.Size(646, 305)
        Me.pnlMain.ResumeLayout(False)
        Me.grpContact.ResumeLayout(False)
        Me.grpContact.PerformLayout()
        Me.grpAddress.ResumeLayout(False)
        Me.grpAddress.PerformLayout()
        Me.grpMisc.ResumeLayout(False)
        Me.grpMisc.PerformLayout()
        Me.grpName.ResumeLayout(False)
        Me.grpName.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
