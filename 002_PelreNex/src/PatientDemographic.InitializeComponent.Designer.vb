Option Strict Off
Option Explicit On
Partial Public Class PatientDemographic
    Inherits System.Windows.Forms.UserControl
    Implements HeroClass._Interface.IData, HeroClass._Interface.IDefault

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PatientDemographic))
        Me.tlbMain = New System.Windows.Forms.ToolBar()
        Me.btnNew = New System.Windows.Forms.ToolBarButton()
        Me.btnOpen = New System.Windows.Forms.ToolBarButton()
        Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton()
        Me.btnSave = New System.Windows.Forms.ToolBarButton()
        Me.btnSaveAndClose = New System.Windows.Forms.ToolBarButton()
        Me.btnSeparator1 = New System.Windows.Forms.ToolBarButton()
        Me.btnProvider = New System.Windows.Forms.ToolBarButton()
        Me.btnSeparator2 = New System.Windows.Forms.ToolBarButton()
        Me.btnReReplicate = New System.Windows.Forms.ToolBarButton()
        Me.btnListInsert = New System.Windows.Forms.ToolBarButton()
        Me.btnSeparator3 = New System.Windows.Forms.ToolBarButton()
        Me.btnMembership = New System.Windows.Forms.ToolBarButton()
        Me.btnSeparator4 = New System.Windows.Forms.ToolBarButton()
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.chkInactive = New System.Windows.Forms.CheckBox()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.chkFhn = New System.Windows.Forms.CheckBox()
        Me.dtpRosterDate = New HeroControl.DatePicker()
        Me.lblEmail = New System.Windows.Forms.Label()
        Me.lblRefering = New System.Windows.Forms.Label()
        Me.cmdRefering = New System.Windows.Forms.Button()
        Me.lblProvider = New System.Windows.Forms.Label()
        Me.cmdPrimary = New System.Windows.Forms.Button()
        Me.grpContact = New System.Windows.Forms.GroupBox()
        Me.cboPhone4 = New System.Windows.Forms.ComboBox()
        Me.cboPhone3 = New System.Windows.Forms.ComboBox()
        Me.cboPhone2 = New System.Windows.Forms.ComboBox()
        Me.cboPhone1 = New System.Windows.Forms.ComboBox()
        Me.txtMemo4 = New System.Windows.Forms.TextBox()
        Me.txtMemo3 = New System.Windows.Forms.TextBox()
        Me.txtExt4 = New System.Windows.Forms.TextBox()
        Me.txtExt3 = New System.Windows.Forms.TextBox()
        Me.lblExt4 = New System.Windows.Forms.Label()
        Me.lblExt3 = New System.Windows.Forms.Label()
        Me.txtSuffix4 = New System.Windows.Forms.TextBox()
        Me.txtSuffix3 = New System.Windows.Forms.TextBox()
        Me.txtPrefix4 = New System.Windows.Forms.TextBox()
        Me.txtPrefix3 = New System.Windows.Forms.TextBox()
        Me.txtArea4 = New System.Windows.Forms.TextBox()
        Me.txtArea3 = New System.Windows.Forms.TextBox()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdOpen = New System.Windows.Forms.Button()
        Me.txtMemo2 = New System.Windows.Forms.TextBox()
        Me.txtExt2 = New System.Windows.Forms.TextBox()
        Me.lblExt2 = New System.Windows.Forms.Label()
        Me.txtSuffix2 = New System.Windows.Forms.TextBox()
        Me.txtPrefix2 = New System.Windows.Forms.TextBox()
        Me.txtArea2 = New System.Windows.Forms.TextBox()
        Me.txtMemo1 = New System.Windows.Forms.TextBox()
        Me.lblExt1 = New System.Windows.Forms.Label()
        Me.txtExt1 = New System.Windows.Forms.TextBox()
        Me.txtSuffix1 = New System.Windows.Forms.TextBox()
        Me.txtPrefix1 = New System.Windows.Forms.TextBox()
        Me.txtArea1 = New System.Windows.Forms.TextBox()
        Me.grpMisc = New System.Windows.Forms.GroupBox()
        Me.txtSubChartNo = New System.Windows.Forms.TextBox()
        Me.txtChartNo = New System.Windows.Forms.TextBox()
        Me.lblChartNo = New System.Windows.Forms.Label()
        Me.dtpDeathDate = New HeroControl.DatePicker()
        Me.dtpBirthDate = New HeroControl.DatePicker()
        Me.dtpExpiry = New HeroControl.DatePicker()
        Me.lblDeath = New System.Windows.Forms.Label()
        Me.lblAge = New System.Windows.Forms.Label()
        Me.lblBirth = New System.Windows.Forms.Label()
        Me.cboSex = New System.Windows.Forms.ComboBox()
        Me.lblSex = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblExpiry = New System.Windows.Forms.Label()
        Me.cboProvId = New System.Windows.Forms.ComboBox()
        Me.lblProvId = New System.Windows.Forms.Label()
        Me.lblHealthNo = New System.Windows.Forms.Label()
        Me.txtVersion = New System.Windows.Forms.TextBox()
        Me.txtHealthNo = New System.Windows.Forms.TextBox()
        Me.grpAddress = New System.Windows.Forms.GroupBox()
        Me.cboCountry = New System.Windows.Forms.ComboBox()
        Me.lblCountry = New System.Windows.Forms.Label()
        Me.txtPostal = New System.Windows.Forms.TextBox()
        Me.lblPostal = New System.Windows.Forms.Label()
        Me.cboProv = New System.Windows.Forms.ComboBox()
        Me.lblProvince = New System.Windows.Forms.Label()
        Me.txtCity = New System.Windows.Forms.TextBox()
        Me.lblCity = New System.Windows.Forms.Label()
        Me.txtAddress2 = New System.Windows.Forms.TextBox()
        Me.txtAddress1 = New System.Windows.Forms.TextBox()
        Me.lblAddress2 = New System.Windows.Forms.Label()
        Me.lblAddress1 = New System.Windows.Forms.Label()
        Me.grpName = New System.Windows.Forms.GroupBox()
        Me.txtMiddleName = New System.Windows.Forms.TextBox()
        Me.lblMiddleName = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.cboTitle = New System.Windows.Forms.ComboBox()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.txtLastName = New System.Windows.Forms.TextBox()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.lblLastName = New System.Windows.Forms.Label()
        Me.tpeNotes = New PelreNex.TemplateEditor()
        Me.pnlMain.SuspendLayout()
        Me.grpContact.SuspendLayout()
        Me.grpMisc.SuspendLayout()
        Me.grpAddress.SuspendLayout()
        Me.grpName.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlbMain
        '
        Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMain.AutoSize = False
        Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnNew, Me.btnOpen, Me.btnSeparator0, Me.btnSave, Me.btnSaveAndClose, Me.btnSeparator1, Me.btnProvider, Me.btnSeparator2, Me.btnReReplicate, Me.btnListInsert, Me.btnSeparator3, Me.btnMembership, Me.btnSeparator4})
        Me.tlbMain.ButtonSize = New System.Drawing.Size(24, 24)
        Me.tlbMain.Divider = False
        Me.tlbMain.DropDownArrows = True
        Me.tlbMain.ImageList = Me.imlToolBar
        Me.tlbMain.Location = New System.Drawing.Point(0, 0)
        Me.tlbMain.Name = "tlbMain"
        Me.tlbMain.ShowToolTips = True
        Me.tlbMain.Size = New System.Drawing.Size(647, 31)
        Me.tlbMain.TabIndex = 0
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
        Me.btnOpen.ToolTipText = "Open Patient (Ctrl+O)"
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
        'btnProvider
        '
        Me.btnProvider.ImageIndex = 4
        Me.btnProvider.Name = "btnProvider"
        Me.btnProvider.ToolTipText = "Goto Referring (F8)"
        '
        'btnSeparator2
        '
        Me.btnSeparator2.Name = "btnSeparator2"
        Me.btnSeparator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnReReplicate
        '
        Me.btnReReplicate.ImageIndex = 5
        Me.btnReReplicate.Name = "btnReReplicate"
        Me.btnReReplicate.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btnReReplicate.ToolTipText = "Re-transmit/OBEC"
        '
        'btnListInsert
        '
        Me.btnListInsert.Enabled = False
        Me.btnListInsert.ImageIndex = 6
        Me.btnListInsert.Name = "btnListInsert"
        Me.btnListInsert.ToolTipText = "Insert into List"
        '
        'btnSeparator3
        '
        Me.btnSeparator3.Name = "btnSeparator3"
        Me.btnSeparator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnMembership
        '
        Me.btnMembership.ImageIndex = 7
        Me.btnMembership.Name = "btnMembership"
        Me.btnMembership.ToolTipText = "Add to HERO Patient Membership"
        '
        'btnSeparator4
        '
        Me.btnSeparator4.Name = "btnSeparator4"
        Me.btnSeparator4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'imlToolBar
        '
        Me.imlToolBar.ImageStream = CType(resources.GetObject("imlToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlToolBar.TransparentColor = System.Drawing.Color.White
        Me.imlToolBar.Images.SetKeyName(0, "New.bmp")
        Me.imlToolBar.Images.SetKeyName(1, "")
        Me.imlToolBar.Images.SetKeyName(2, "")
        Me.imlToolBar.Images.SetKeyName(3, "")
        Me.imlToolBar.Images.SetKeyName(4, "GoToProvider.bmp")
        Me.imlToolBar.Images.SetKeyName(5, "")
        Me.imlToolBar.Images.SetKeyName(6, "")
        Me.imlToolBar.Images.SetKeyName(7, "ListPatient.bmp")
        '
        'pnlMain
        '
        Me.pnlMain.AutoScroll = True
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.Add(Me.chkInactive)
        Me.pnlMain.Controls.Add(Me.txtEmail)
        Me.pnlMain.Controls.Add(Me.chkFhn)
        Me.pnlMain.Controls.Add(Me.dtpRosterDate)
        Me.pnlMain.Controls.Add(Me.lblEmail)
        Me.pnlMain.Controls.Add(Me.lblRefering)
        Me.pnlMain.Controls.Add(Me.cmdRefering)
        Me.pnlMain.Controls.Add(Me.lblProvider)
        Me.pnlMain.Controls.Add(Me.cmdPrimary)
        Me.pnlMain.Controls.Add(Me.grpContact)
        Me.pnlMain.Controls.Add(Me.grpMisc)
        Me.pnlMain.Controls.Add(Me.grpAddress)
        Me.pnlMain.Controls.Add(Me.grpName)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 31)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(647, 235)
        Me.pnlMain.TabIndex = 1
        '
        'chkInactive
        '
        Me.chkInactive.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkInactive.Location = New System.Drawing.Point(303, 211)
        Me.chkInactive.Name = "chkInactive"
        Me.chkInactive.Size = New System.Drawing.Size(60, 17)
        Me.chkInactive.TabIndex = 10
        Me.chkInactive.Text = "Inactive"
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(484, 182)
        Me.txtEmail.MaxLength = 100
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(149, 20)
        Me.txtEmail.TabIndex = 7
        '
        'chkFhn
        '
        Me.chkFhn.Enabled = False
        Me.chkFhn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkFhn.Location = New System.Drawing.Point(303, 181)
        Me.chkFhn.Name = "chkFhn"
        Me.chkFhn.Size = New System.Drawing.Size(55, 22)
        Me.chkFhn.TabIndex = 4
        Me.chkFhn.Text = "PCRG"
        '
        'dtpRosterDate
        '
        Me.dtpRosterDate.Enabled = False
        Me.dtpRosterDate.Location = New System.Drawing.Point(364, 182)
        Me.dtpRosterDate.Name = "dtpRosterDate"
        Me.dtpRosterDate.Size = New System.Drawing.Size(83, 23)
        Me.dtpRosterDate.TabIndex = 5
        Me.dtpRosterDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblEmail
        '
        Me.lblEmail.Location = New System.Drawing.Point(449, 185)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(37, 13)
        Me.lblEmail.TabIndex = 6
        Me.lblEmail.Text = "E-mail"
        '
        'lblRefering
        '
        Me.lblRefering.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRefering.Location = New System.Drawing.Point(79, 210)
        Me.lblRefering.Name = "lblRefering"
        Me.lblRefering.Size = New System.Drawing.Size(210, 17)
        Me.lblRefering.TabIndex = 9
        '
        'cmdRefering
        '
        Me.cmdRefering.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdRefering.Location = New System.Drawing.Point(4, 208)
        Me.cmdRefering.Name = "cmdRefering"
        Me.cmdRefering.Size = New System.Drawing.Size(70, 21)
        Me.cmdRefering.TabIndex = 8
        Me.cmdRefering.Text = "&Referring..."
        '
        'lblProvider
        '
        Me.lblProvider.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProvider.Location = New System.Drawing.Point(432, 210)
        Me.lblProvider.Name = "lblProvider"
        Me.lblProvider.Size = New System.Drawing.Size(201, 17)
        Me.lblProvider.TabIndex = 12
        '
        'cmdPrimary
        '
        Me.cmdPrimary.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPrimary.Location = New System.Drawing.Point(366, 209)
        Me.cmdPrimary.Name = "cmdPrimary"
        Me.cmdPrimary.Size = New System.Drawing.Size(61, 21)
        Me.cmdPrimary.TabIndex = 11
        Me.cmdPrimary.Text = "Pri&mary..."
        '
        'grpContact
        '
        Me.grpContact.Controls.Add(Me.cboPhone4)
        Me.grpContact.Controls.Add(Me.cboPhone3)
        Me.grpContact.Controls.Add(Me.cboPhone2)
        Me.grpContact.Controls.Add(Me.cboPhone1)
        Me.grpContact.Controls.Add(Me.txtMemo4)
        Me.grpContact.Controls.Add(Me.txtMemo3)
        Me.grpContact.Controls.Add(Me.txtExt4)
        Me.grpContact.Controls.Add(Me.txtExt3)
        Me.grpContact.Controls.Add(Me.lblExt4)
        Me.grpContact.Controls.Add(Me.lblExt3)
        Me.grpContact.Controls.Add(Me.txtSuffix4)
        Me.grpContact.Controls.Add(Me.txtSuffix3)
        Me.grpContact.Controls.Add(Me.txtPrefix4)
        Me.grpContact.Controls.Add(Me.txtPrefix3)
        Me.grpContact.Controls.Add(Me.txtArea4)
        Me.grpContact.Controls.Add(Me.txtArea3)
        Me.grpContact.Controls.Add(Me.cmdClose)
        Me.grpContact.Controls.Add(Me.cmdOpen)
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
        Me.grpContact.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpContact.Location = New System.Drawing.Point(300, 113)
        Me.grpContact.Name = "grpContact"
        Me.grpContact.Size = New System.Drawing.Size(340, 65)
        Me.grpContact.TabIndex = 3
        Me.grpContact.TabStop = False
        Me.grpContact.Text = "Contact"
        '
        'cboPhone4
        '
        Me.cboPhone4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPhone4.FormattingEnabled = True
        Me.cboPhone4.Items.AddRange(New Object() {"Other", "Home", "Work", "Cell", "Fax", "Alt. 1", "Alt. 2"})
        Me.cboPhone4.Location = New System.Drawing.Point(5, 86)
        Me.cboPhone4.Name = "cboPhone4"
        Me.cboPhone4.Size = New System.Drawing.Size(59, 21)
        Me.cboPhone4.TabIndex = 23
        Me.cboPhone4.Visible = False
        '
        'cboPhone3
        '
        Me.cboPhone3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPhone3.FormattingEnabled = True
        Me.cboPhone3.Items.AddRange(New Object() {"Other", "Home", "Work", "Cell", "Fax", "Alt. 1", "Alt. 2"})
        Me.cboPhone3.Location = New System.Drawing.Point(5, 62)
        Me.cboPhone3.Name = "cboPhone3"
        Me.cboPhone3.Size = New System.Drawing.Size(59, 21)
        Me.cboPhone3.TabIndex = 16
        Me.cboPhone3.Visible = False
        '
        'cboPhone2
        '
        Me.cboPhone2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPhone2.FormattingEnabled = True
        Me.cboPhone2.Items.AddRange(New Object() {"Other", "Home", "Work", "Cell", "Fax", "Alt. 1", "Alt. 2"})
        Me.cboPhone2.Location = New System.Drawing.Point(5, 38)
        Me.cboPhone2.Name = "cboPhone2"
        Me.cboPhone2.Size = New System.Drawing.Size(59, 21)
        Me.cboPhone2.TabIndex = 8
        '
        'cboPhone1
        '
        Me.cboPhone1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPhone1.Enabled = False
        Me.cboPhone1.FormattingEnabled = True
        Me.cboPhone1.Items.AddRange(New Object() {"Primary"})
        Me.cboPhone1.Location = New System.Drawing.Point(5, 14)
        Me.cboPhone1.Name = "cboPhone1"
        Me.cboPhone1.Size = New System.Drawing.Size(59, 21)
        Me.cboPhone1.TabIndex = 1
        '
        'txtMemo4
        '
        Me.txtMemo4.Location = New System.Drawing.Point(223, 86)
        Me.txtMemo4.MaxLength = 25
        Me.txtMemo4.Name = "txtMemo4"
        Me.txtMemo4.Size = New System.Drawing.Size(87, 20)
        Me.txtMemo4.TabIndex = 28
        Me.txtMemo4.Visible = False
        '
        'txtMemo3
        '
        Me.txtMemo3.Location = New System.Drawing.Point(223, 62)
        Me.txtMemo3.MaxLength = 25
        Me.txtMemo3.Name = "txtMemo3"
        Me.txtMemo3.Size = New System.Drawing.Size(110, 20)
        Me.txtMemo3.TabIndex = 22
        Me.txtMemo3.Visible = False
        '
        'txtExt4
        '
        Me.txtExt4.Location = New System.Drawing.Point(187, 86)
        Me.txtExt4.MaxLength = 4
        Me.txtExt4.Name = "txtExt4"
        Me.txtExt4.Size = New System.Drawing.Size(31, 20)
        Me.txtExt4.TabIndex = 27
        Me.txtExt4.Visible = False
        '
        'txtExt3
        '
        Me.txtExt3.Location = New System.Drawing.Point(187, 62)
        Me.txtExt3.MaxLength = 4
        Me.txtExt3.Name = "txtExt3"
        Me.txtExt3.Size = New System.Drawing.Size(31, 20)
        Me.txtExt3.TabIndex = 21
        Me.txtExt3.Visible = False
        '
        'lblExt4
        '
        Me.lblExt4.Location = New System.Drawing.Point(165, 88)
        Me.lblExt4.Name = "lblExt4"
        Me.lblExt4.Size = New System.Drawing.Size(22, 13)
        Me.lblExt4.TabIndex = 26
        Me.lblExt4.Text = "Ex."
        Me.lblExt4.Visible = False
        '
        'lblExt3
        '
        Me.lblExt3.Location = New System.Drawing.Point(165, 66)
        Me.lblExt3.Name = "lblExt3"
        Me.lblExt3.Size = New System.Drawing.Size(22, 13)
        Me.lblExt3.TabIndex = 20
        Me.lblExt3.Text = "Ex."
        Me.lblExt3.Visible = False
        '
        'txtSuffix4
        '
        Me.txtSuffix4.Location = New System.Drawing.Point(129, 86)
        Me.txtSuffix4.MaxLength = 4
        Me.txtSuffix4.Name = "txtSuffix4"
        Me.txtSuffix4.Size = New System.Drawing.Size(32, 20)
        Me.txtSuffix4.TabIndex = 25
        Me.txtSuffix4.Visible = False
        '
        'txtSuffix3
        '
        Me.txtSuffix3.Location = New System.Drawing.Point(129, 62)
        Me.txtSuffix3.MaxLength = 4
        Me.txtSuffix3.Name = "txtSuffix3"
        Me.txtSuffix3.Size = New System.Drawing.Size(32, 20)
        Me.txtSuffix3.TabIndex = 19
        Me.txtSuffix3.Visible = False
        '
        'txtPrefix4
        '
        Me.txtPrefix4.Location = New System.Drawing.Point(99, 86)
        Me.txtPrefix4.MaxLength = 3
        Me.txtPrefix4.Name = "txtPrefix4"
        Me.txtPrefix4.Size = New System.Drawing.Size(25, 20)
        Me.txtPrefix4.TabIndex = 24
        Me.txtPrefix4.Visible = False
        '
        'txtPrefix3
        '
        Me.txtPrefix3.Location = New System.Drawing.Point(99, 62)
        Me.txtPrefix3.MaxLength = 3
        Me.txtPrefix3.Name = "txtPrefix3"
        Me.txtPrefix3.Size = New System.Drawing.Size(25, 20)
        Me.txtPrefix3.TabIndex = 18
        Me.txtPrefix3.Visible = False
        '
        'txtArea4
        '
        Me.txtArea4.Location = New System.Drawing.Point(69, 86)
        Me.txtArea4.MaxLength = 3
        Me.txtArea4.Name = "txtArea4"
        Me.txtArea4.Size = New System.Drawing.Size(25, 20)
        Me.txtArea4.TabIndex = 23
        Me.txtArea4.Visible = False
        '
        'txtArea3
        '
        Me.txtArea3.Location = New System.Drawing.Point(69, 62)
        Me.txtArea3.MaxLength = 3
        Me.txtArea3.Name = "txtArea3"
        Me.txtArea3.Size = New System.Drawing.Size(25, 20)
        Me.txtArea3.TabIndex = 17
        Me.txtArea3.Visible = False
        '
        'cmdClose
        '
        Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.Location = New System.Drawing.Point(313, 86)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(20, 20)
        Me.cmdClose.TabIndex = 29
        Me.cmdClose.Text = "-"
        Me.cmdClose.UseVisualStyleBackColor = True
        Me.cmdClose.Visible = False
        '
        'cmdOpen
        '
        Me.cmdOpen.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpen.Location = New System.Drawing.Point(313, 38)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.Size = New System.Drawing.Size(20, 20)
        Me.cmdOpen.TabIndex = 15
        Me.cmdOpen.Text = "+"
        Me.cmdOpen.UseVisualStyleBackColor = True
        '
        'txtMemo2
        '
        Me.txtMemo2.Location = New System.Drawing.Point(223, 38)
        Me.txtMemo2.MaxLength = 25
        Me.txtMemo2.Name = "txtMemo2"
        Me.txtMemo2.Size = New System.Drawing.Size(87, 20)
        Me.txtMemo2.TabIndex = 14
        '
        'txtExt2
        '
        Me.txtExt2.Location = New System.Drawing.Point(187, 38)
        Me.txtExt2.MaxLength = 4
        Me.txtExt2.Name = "txtExt2"
        Me.txtExt2.Size = New System.Drawing.Size(31, 20)
        Me.txtExt2.TabIndex = 13
        '
        'lblExt2
        '
        Me.lblExt2.Location = New System.Drawing.Point(165, 42)
        Me.lblExt2.Name = "lblExt2"
        Me.lblExt2.Size = New System.Drawing.Size(22, 13)
        Me.lblExt2.TabIndex = 12
        Me.lblExt2.Text = "Ex."
        '
        'txtSuffix2
        '
        Me.txtSuffix2.Location = New System.Drawing.Point(129, 38)
        Me.txtSuffix2.MaxLength = 4
        Me.txtSuffix2.Name = "txtSuffix2"
        Me.txtSuffix2.Size = New System.Drawing.Size(32, 20)
        Me.txtSuffix2.TabIndex = 11
        '
        'txtPrefix2
        '
        Me.txtPrefix2.Location = New System.Drawing.Point(99, 38)
        Me.txtPrefix2.MaxLength = 3
        Me.txtPrefix2.Name = "txtPrefix2"
        Me.txtPrefix2.Size = New System.Drawing.Size(25, 20)
        Me.txtPrefix2.TabIndex = 10
        '
        'txtArea2
        '
        Me.txtArea2.Location = New System.Drawing.Point(69, 38)
        Me.txtArea2.MaxLength = 3
        Me.txtArea2.Name = "txtArea2"
        Me.txtArea2.Size = New System.Drawing.Size(25, 20)
        Me.txtArea2.TabIndex = 9
        '
        'txtMemo1
        '
        Me.txtMemo1.Location = New System.Drawing.Point(223, 14)
        Me.txtMemo1.MaxLength = 25
        Me.txtMemo1.Name = "txtMemo1"
        Me.txtMemo1.Size = New System.Drawing.Size(110, 20)
        Me.txtMemo1.TabIndex = 7
        '
        'lblExt1
        '
        Me.lblExt1.Location = New System.Drawing.Point(165, 18)
        Me.lblExt1.Name = "lblExt1"
        Me.lblExt1.Size = New System.Drawing.Size(22, 15)
        Me.lblExt1.TabIndex = 5
        Me.lblExt1.Text = "Ex."
        '
        'txtExt1
        '
        Me.txtExt1.Location = New System.Drawing.Point(187, 14)
        Me.txtExt1.MaxLength = 4
        Me.txtExt1.Name = "txtExt1"
        Me.txtExt1.Size = New System.Drawing.Size(31, 20)
        Me.txtExt1.TabIndex = 6
        '
        'txtSuffix1
        '
        Me.txtSuffix1.Location = New System.Drawing.Point(129, 14)
        Me.txtSuffix1.MaxLength = 4
        Me.txtSuffix1.Name = "txtSuffix1"
        Me.txtSuffix1.Size = New System.Drawing.Size(32, 20)
        Me.txtSuffix1.TabIndex = 4
        '
        'txtPrefix1
        '
        Me.txtPrefix1.Location = New System.Drawing.Point(99, 14)
        Me.txtPrefix1.MaxLength = 3
        Me.txtPrefix1.Name = "txtPrefix1"
        Me.txtPrefix1.Size = New System.Drawing.Size(25, 20)
        Me.txtPrefix1.TabIndex = 3
        '
        'txtArea1
        '
        Me.txtArea1.Location = New System.Drawing.Point(69, 14)
        Me.txtArea1.MaxLength = 3
        Me.txtArea1.Name = "txtArea1"
        Me.txtArea1.Size = New System.Drawing.Size(25, 20)
        Me.txtArea1.TabIndex = 2
        '
        'grpMisc
        '
        Me.grpMisc.Controls.Add(Me.txtSubChartNo)
        Me.grpMisc.Controls.Add(Me.txtChartNo)
        Me.grpMisc.Controls.Add(Me.lblChartNo)
        Me.grpMisc.Controls.Add(Me.dtpDeathDate)
        Me.grpMisc.Controls.Add(Me.dtpBirthDate)
        Me.grpMisc.Controls.Add(Me.dtpExpiry)
        Me.grpMisc.Controls.Add(Me.lblDeath)
        Me.grpMisc.Controls.Add(Me.lblAge)
        Me.grpMisc.Controls.Add(Me.lblBirth)
        Me.grpMisc.Controls.Add(Me.cboSex)
        Me.grpMisc.Controls.Add(Me.lblSex)
        Me.grpMisc.Controls.Add(Me.lblStatus)
        Me.grpMisc.Controls.Add(Me.lblExpiry)
        Me.grpMisc.Controls.Add(Me.cboProvId)
        Me.grpMisc.Controls.Add(Me.lblProvId)
        Me.grpMisc.Controls.Add(Me.lblHealthNo)
        Me.grpMisc.Controls.Add(Me.txtVersion)
        Me.grpMisc.Controls.Add(Me.txtHealthNo)
        Me.grpMisc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpMisc.Location = New System.Drawing.Point(300, 0)
        Me.grpMisc.Name = "grpMisc"
        Me.grpMisc.Size = New System.Drawing.Size(340, 113)
        Me.grpMisc.TabIndex = 1
        Me.grpMisc.TabStop = False
        Me.grpMisc.Text = "Misc."
        '
        'txtSubChartNo
        '
        Me.txtSubChartNo.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtSubChartNo.Location = New System.Drawing.Point(218, 86)
        Me.txtSubChartNo.MaxLength = 20
        Me.txtSubChartNo.Name = "txtSubChartNo"
        Me.txtSubChartNo.Size = New System.Drawing.Size(115, 20)
        Me.txtSubChartNo.TabIndex = 17
        '
        'txtChartNo
        '
        Me.txtChartNo.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtChartNo.Location = New System.Drawing.Point(64, 86)
        Me.txtChartNo.MaxLength = 36
        Me.txtChartNo.Name = "txtChartNo"
        Me.txtChartNo.Size = New System.Drawing.Size(149, 20)
        Me.txtChartNo.TabIndex = 16
        '
        'lblChartNo
        '
        Me.lblChartNo.Location = New System.Drawing.Point(6, 88)
        Me.lblChartNo.Name = "lblChartNo"
        Me.lblChartNo.Size = New System.Drawing.Size(42, 14)
        Me.lblChartNo.TabIndex = 15
        Me.lblChartNo.Text = "Chart #"
        '
        'dtpDeathDate
        '
        Me.dtpDeathDate.Location = New System.Drawing.Point(250, 62)
        Me.dtpDeathDate.Name = "dtpDeathDate"
        Me.dtpDeathDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpDeathDate.TabIndex = 14
        Me.dtpDeathDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'dtpBirthDate
        '
        Me.dtpBirthDate.Location = New System.Drawing.Point(64, 62)
        Me.dtpBirthDate.Name = "dtpBirthDate"
        Me.dtpBirthDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpBirthDate.TabIndex = 11
        Me.dtpBirthDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'dtpExpiry
        '
        Me.dtpExpiry.Location = New System.Drawing.Point(64, 38)
        Me.dtpExpiry.Name = "dtpExpiry"
        Me.dtpExpiry.Size = New System.Drawing.Size(83, 20)
        Me.dtpExpiry.TabIndex = 8
        Me.dtpExpiry.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblDeath
        '
        Me.lblDeath.Location = New System.Drawing.Point(216, 64)
        Me.lblDeath.Name = "lblDeath"
        Me.lblDeath.Size = New System.Drawing.Size(34, 13)
        Me.lblDeath.TabIndex = 13
        Me.lblDeath.Text = "Death"
        '
        'lblAge
        '
        Me.lblAge.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAge.Location = New System.Drawing.Point(152, 62)
        Me.lblAge.Name = "lblAge"
        Me.lblAge.Size = New System.Drawing.Size(61, 20)
        Me.lblAge.TabIndex = 12
        Me.lblAge.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBirth
        '
        Me.lblBirth.Location = New System.Drawing.Point(6, 64)
        Me.lblBirth.Name = "lblBirth"
        Me.lblBirth.Size = New System.Drawing.Size(51, 15)
        Me.lblBirth.TabIndex = 10
        Me.lblBirth.Text = "Birthdate"
        '
        'cboSex
        '
        Me.cboSex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSex.Items.AddRange(New Object() {"F", "M", "X"})
        Me.cboSex.Location = New System.Drawing.Point(296, 12)
        Me.cboSex.MaxLength = 1
        Me.cboSex.Name = "cboSex"
        Me.cboSex.Size = New System.Drawing.Size(37, 21)
        Me.cboSex.TabIndex = 6
        '
        'lblSex
        '
        Me.lblSex.Location = New System.Drawing.Point(266, 16)
        Me.lblSex.Name = "lblSex"
        Me.lblSex.Size = New System.Drawing.Size(25, 13)
        Me.lblSex.TabIndex = 5
        Me.lblSex.Text = "Sex"
        '
        'lblStatus
        '
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus.Location = New System.Drawing.Point(152, 38)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(181, 20)
        Me.lblStatus.TabIndex = 9
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblExpiry
        '
        Me.lblExpiry.Location = New System.Drawing.Point(6, 40)
        Me.lblExpiry.Name = "lblExpiry"
        Me.lblExpiry.Size = New System.Drawing.Size(43, 16)
        Me.lblExpiry.TabIndex = 7
        Me.lblExpiry.Text = "Expiry"
        '
        'cboProvId
        '
        Me.cboProvId.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProvId.Items.AddRange(New Object() {"AB", "BC", "MB", "NB", "NL", "NS", "NT", "NU", "ON", "PE", "QC", "SK", "YT", "XX"})
        Me.cboProvId.Location = New System.Drawing.Point(218, 12)
        Me.cboProvId.MaxDropDownItems = 16
        Me.cboProvId.MaxLength = 2
        Me.cboProvId.Name = "cboProvId"
        Me.cboProvId.Size = New System.Drawing.Size(42, 21)
        Me.cboProvId.TabIndex = 4
        '
        'lblProvId
        '
        Me.lblProvId.Location = New System.Drawing.Point(184, 16)
        Me.lblProvId.Name = "lblProvId"
        Me.lblProvId.Size = New System.Drawing.Size(31, 15)
        Me.lblProvId.TabIndex = 3
        Me.lblProvId.Text = "Prov."
        '
        'lblHealthNo
        '
        Me.lblHealthNo.Location = New System.Drawing.Point(6, 16)
        Me.lblHealthNo.Name = "lblHealthNo"
        Me.lblHealthNo.Size = New System.Drawing.Size(58, 13)
        Me.lblHealthNo.TabIndex = 0
        Me.lblHealthNo.Text = "He&alth #"
        '
        'txtVersion
        '
        Me.txtVersion.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtVersion.Location = New System.Drawing.Point(152, 14)
        Me.txtVersion.MaxLength = 2
        Me.txtVersion.Name = "txtVersion"
        Me.txtVersion.Size = New System.Drawing.Size(30, 20)
        Me.txtVersion.TabIndex = 2
        '
        'txtHealthNo
        '
        Me.txtHealthNo.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtHealthNo.Location = New System.Drawing.Point(64, 14)
        Me.txtHealthNo.MaxLength = 12
        Me.txtHealthNo.Name = "txtHealthNo"
        Me.txtHealthNo.Size = New System.Drawing.Size(83, 20)
        Me.txtHealthNo.TabIndex = 1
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
        Me.grpAddress.TabIndex = 2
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
        Me.grpName.TabIndex = 0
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
        Me.cboTitle.Items.AddRange(New Object() {"Mr.", "Ms.", "Mrs.", "Miss", "Dr.", "Prof.", "MR.", "MS.", "MRS.", "MISS", "DR.", "PROF."})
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
        'tpeNotes
        '
        Me.tpeNotes.AcceptsTab = True
        Me.tpeNotes.Data = ""
        Me.tpeNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpeNotes.Location = New System.Drawing.Point(0, 266)
        Me.tpeNotes.Name = "tpeNotes"
        Me.tpeNotes.Size = New System.Drawing.Size(647, 84)
        Me.tpeNotes.TabIndex = 2
        Me.tpeNotes.Text = ""
        '
        'PatientDemographic
        '
        Me.Controls.Add(Me.tpeNotes)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.tlbMain)
        Me.Name = "PatientDemographic"
        Me.Size = New System.Drawing.Size(647, 350)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.grpContact.ResumeLayout(False)
        Me.grpContact.PerformLayout()
        Me.grpMisc.ResumeLayout(False)
        Me.grpMisc.PerformLayout()
        Me.grpAddress.ResumeLayout(False)
        Me.grpAddress.PerformLayout()
        Me.grpName.ResumeLayout(False)
        Me.grpName.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
