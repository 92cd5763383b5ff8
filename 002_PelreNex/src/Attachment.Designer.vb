<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Attachment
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tlbMain As System.Windows.Forms.ToolBar

    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
    Friend WithEvents btnSeparator0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnPatient As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents cmdPatient As System.Windows.Forms.Button
    Friend WithEvents cmdProvider As System.Windows.Forms.Button
    Friend WithEvents lblPatient As System.Windows.Forms.Label
    Friend WithEvents lblProvider As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSpearator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSaveAndClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents lblCreateDate As System.Windows.Forms.Label
    Friend WithEvents dtpCreateDate As HeroControl.DatePicker
    Friend WithEvents lblReceiveDate As System.Windows.Forms.Label
    Friend WithEvents dtpReceiveDate As HeroControl.DatePicker
    Friend WithEvents pnlMisc As System.Windows.Forms.Panel
    Friend WithEvents cmdRefer As System.Windows.Forms.Button
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents txtType As System.Windows.Forms.TextBox
    Friend WithEvents lblSource As System.Windows.Forms.Label
    Friend WithEvents txtSource As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents cmdScan As System.Windows.Forms.Button
    Friend WithEvents chkInterface As System.Windows.Forms.CheckBox
    Friend WithEvents cboResolution As System.Windows.Forms.ComboBox
    Friend WithEvents cmdFileName As System.Windows.Forms.Button
    Friend WithEvents pnlNotes As System.Windows.Forms.Panel
    Friend WithEvents tpeNotes As PelreNex.TemplateEditor
    Friend WithEvents splHorizontal As System.Windows.Forms.Splitter
    Friend WithEvents pnlPicture As System.Windows.Forms.Panel
    Friend WithEvents picMain As System.Windows.Forms.PictureBox
    Friend WithEvents cmdView As System.Windows.Forms.Button
    Friend WithEvents cmdSource As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cboStatus As System.Windows.Forms.ComboBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cmdPlus As System.Windows.Forms.Button
    Friend WithEvents cmdMinus As System.Windows.Forms.Button
    Friend WithEvents cboPixel As System.Windows.Forms.ComboBox
    Friend WithEvents cboPriority As System.Windows.Forms.ComboBox
    Friend WithEvents lblPriority As System.Windows.Forms.Label
    Friend WithEvents nudPage As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents cmdOcr As System.Windows.Forms.Button
    Friend WithEvents txtNotes As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Attachment))
        Me.tlbMain = New System.Windows.Forms.ToolBar
        Me.btnNew = New System.Windows.Forms.ToolBarButton
        Me.btnOpen = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton
        Me.btnSave = New System.Windows.Forms.ToolBarButton
        Me.btnSaveAndClose = New System.Windows.Forms.ToolBarButton
        Me.btnSpearator1 = New System.Windows.Forms.ToolBarButton
        Me.btnPatient = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator2 = New System.Windows.Forms.ToolBarButton
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.dtpReceiveDate = New HeroControl.DatePicker
        Me.lblReceiveDate = New System.Windows.Forms.Label
        Me.lblCreateDate = New System.Windows.Forms.Label
        Me.dtpCreateDate = New HeroControl.DatePicker
        Me.lblProvider = New System.Windows.Forms.Label
        Me.lblPatient = New System.Windows.Forms.Label
        Me.cmdProvider = New System.Windows.Forms.Button
        Me.cmdPatient = New System.Windows.Forms.Button
        Me.pnlMisc = New System.Windows.Forms.Panel
        Me.cmdOcr = New System.Windows.Forms.Button
        Me.lblFileName = New System.Windows.Forms.Label
        Me.nudPage = New System.Windows.Forms.NumericUpDown
        Me.cboPriority = New System.Windows.Forms.ComboBox
        Me.lblPriority = New System.Windows.Forms.Label
        Me.cboPixel = New System.Windows.Forms.ComboBox
        Me.cboStatus = New System.Windows.Forms.ComboBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.cmdPlus = New System.Windows.Forms.Button
        Me.cmdMinus = New System.Windows.Forms.Button
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdView = New System.Windows.Forms.Button
        Me.cmdFileName = New System.Windows.Forms.Button
        Me.cboResolution = New System.Windows.Forms.ComboBox
        Me.chkInterface = New System.Windows.Forms.CheckBox
        Me.cmdSource = New System.Windows.Forms.Button
        Me.cmdScan = New System.Windows.Forms.Button
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.txtSource = New System.Windows.Forms.TextBox
        Me.lblSource = New System.Windows.Forms.Label
        Me.txtType = New System.Windows.Forms.TextBox
        Me.lblType = New System.Windows.Forms.Label
        Me.cmdRefer = New System.Windows.Forms.Button
        Me.pnlNotes = New System.Windows.Forms.Panel
        Me.pnlPicture = New System.Windows.Forms.Panel
        Me.txtNotes = New System.Windows.Forms.TextBox
        Me.picMain = New System.Windows.Forms.PictureBox
        Me.splHorizontal = New System.Windows.Forms.Splitter
        Me.tpeNotes = New PelreNex.TemplateEditor
        Me.pnlMain.SuspendLayout()
        Me.pnlMisc.SuspendLayout()
        CType(Me.nudPage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlNotes.SuspendLayout()
        Me.pnlPicture.SuspendLayout()
        CType(Me.picMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tlbMain
        '
        Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMain.AutoSize = False
        Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnNew, Me.btnOpen, Me.btnSeparator0, Me.btnSave, Me.btnSaveAndClose, Me.btnSpearator1, Me.btnPatient, Me.btnSeparator2})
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
        Me.btnOpen.ToolTipText = "Open Type"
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
        'imlToolBar
        '
        Me.imlToolBar.ImageStream = CType(resources.GetObject("imlToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlToolBar.TransparentColor = System.Drawing.Color.White
        Me.imlToolBar.Images.SetKeyName(0, "New.bmp")
        Me.imlToolBar.Images.SetKeyName(1, "Open.bmp")
        Me.imlToolBar.Images.SetKeyName(2, "Save.bmp")
        Me.imlToolBar.Images.SetKeyName(3, "SaveAndClose.bmp")
        Me.imlToolBar.Images.SetKeyName(4, "GoToPatient.bmp")
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.Add(Me.dtpReceiveDate)
        Me.pnlMain.Controls.Add(Me.lblReceiveDate)
        Me.pnlMain.Controls.Add(Me.lblCreateDate)
        Me.pnlMain.Controls.Add(Me.dtpCreateDate)
        Me.pnlMain.Controls.Add(Me.lblProvider)
        Me.pnlMain.Controls.Add(Me.lblPatient)
        Me.pnlMain.Controls.Add(Me.cmdProvider)
        Me.pnlMain.Controls.Add(Me.cmdPatient)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 33)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(539, 52)
        Me.pnlMain.TabIndex = 0
        '
        'dtpReceiveDate
        '
        Me.dtpReceiveDate.Location = New System.Drawing.Point(54, 26)
        Me.dtpReceiveDate.Name = "dtpReceiveDate"
        Me.dtpReceiveDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpReceiveDate.TabIndex = 5
        Me.dtpReceiveDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblReceiveDate
        '
        Me.lblReceiveDate.Location = New System.Drawing.Point(2, 29)
        Me.lblReceiveDate.Name = "lblReceiveDate"
        Me.lblReceiveDate.Size = New System.Drawing.Size(51, 14)
        Me.lblReceiveDate.TabIndex = 4
        Me.lblReceiveDate.Text = "Received"
        '
        'lblCreateDate
        '
        Me.lblCreateDate.Location = New System.Drawing.Point(2, 6)
        Me.lblCreateDate.Name = "lblCreateDate"
        Me.lblCreateDate.Size = New System.Drawing.Size(49, 14)
        Me.lblCreateDate.TabIndex = 0
        Me.lblCreateDate.Text = "&Created"
        '
        'dtpCreateDate
        '
        Me.dtpCreateDate.Location = New System.Drawing.Point(54, 3)
        Me.dtpCreateDate.Name = "dtpCreateDate"
        Me.dtpCreateDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpCreateDate.TabIndex = 1
        Me.dtpCreateDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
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
        'pnlMisc
        '
        Me.pnlMisc.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMisc.Controls.Add(Me.cmdOcr)
        Me.pnlMisc.Controls.Add(Me.lblFileName)
        Me.pnlMisc.Controls.Add(Me.nudPage)
        Me.pnlMisc.Controls.Add(Me.cboPriority)
        Me.pnlMisc.Controls.Add(Me.lblPriority)
        Me.pnlMisc.Controls.Add(Me.cboPixel)
        Me.pnlMisc.Controls.Add(Me.cboStatus)
        Me.pnlMisc.Controls.Add(Me.lblStatus)
        Me.pnlMisc.Controls.Add(Me.cmdPlus)
        Me.pnlMisc.Controls.Add(Me.cmdMinus)
        Me.pnlMisc.Controls.Add(Me.cmdClear)
        Me.pnlMisc.Controls.Add(Me.cmdView)
        Me.pnlMisc.Controls.Add(Me.cmdFileName)
        Me.pnlMisc.Controls.Add(Me.cboResolution)
        Me.pnlMisc.Controls.Add(Me.chkInterface)
        Me.pnlMisc.Controls.Add(Me.cmdSource)
        Me.pnlMisc.Controls.Add(Me.cmdScan)
        Me.pnlMisc.Controls.Add(Me.txtDescription)
        Me.pnlMisc.Controls.Add(Me.lblDescription)
        Me.pnlMisc.Controls.Add(Me.txtSource)
        Me.pnlMisc.Controls.Add(Me.lblSource)
        Me.pnlMisc.Controls.Add(Me.txtType)
        Me.pnlMisc.Controls.Add(Me.lblType)
        Me.pnlMisc.Controls.Add(Me.cmdRefer)
        Me.pnlMisc.Location = New System.Drawing.Point(0, 86)
        Me.pnlMisc.Name = "pnlMisc"
        Me.pnlMisc.Size = New System.Drawing.Size(539, 77)
        Me.pnlMisc.TabIndex = 4
        '
        'cmdOcr
        '
        Me.cmdOcr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOcr.Location = New System.Drawing.Point(176, 50)
        Me.cmdOcr.Name = "cmdOcr"
        Me.cmdOcr.Size = New System.Drawing.Size(39, 21)
        Me.cmdOcr.TabIndex = 16
        Me.cmdOcr.Text = "O&CR"
        '
        'lblFileName
        '
        Me.lblFileName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFileName.Location = New System.Drawing.Point(490, 52)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(43, 17)
        Me.lblFileName.TabIndex = 23
        '
        'nudPage
        '
        Me.nudPage.Location = New System.Drawing.Point(94, 51)
        Me.nudPage.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudPage.Name = "nudPage"
        Me.nudPage.Size = New System.Drawing.Size(37, 20)
        Me.nudPage.TabIndex = 14
        '
        'cboPriority
        '
        Me.cboPriority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPriority.Items.AddRange(New Object() {"Low", "Normal", "High", "Abnormal"})
        Me.cboPriority.Location = New System.Drawing.Point(165, 26)
        Me.cboPriority.Name = "cboPriority"
        Me.cboPriority.Size = New System.Drawing.Size(71, 21)
        Me.cboPriority.TabIndex = 8
        '
        'lblPriority
        '
        Me.lblPriority.Location = New System.Drawing.Point(122, 30)
        Me.lblPriority.Name = "lblPriority"
        Me.lblPriority.Size = New System.Drawing.Size(41, 15)
        Me.lblPriority.TabIndex = 7
        Me.lblPriority.Text = "Priority"
        '
        'cboPixel
        '
        Me.cboPixel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPixel.Items.AddRange(New Object() {"B&W", "Gray", "Color"})
        Me.cboPixel.Location = New System.Drawing.Point(305, 50)
        Me.cboPixel.Name = "cboPixel"
        Me.cboPixel.Size = New System.Drawing.Size(49, 21)
        Me.cboPixel.TabIndex = 19
        '
        'cboStatus
        '
        Me.cboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStatus.Items.AddRange(New Object() {"Unread", "Read", "Archive"})
        Me.cboStatus.Location = New System.Drawing.Point(54, 26)
        Me.cboStatus.Name = "cboStatus"
        Me.cboStatus.Size = New System.Drawing.Size(64, 21)
        Me.cboStatus.TabIndex = 6
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(2, 30)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(37, 16)
        Me.lblStatus.TabIndex = 5
        Me.lblStatus.Text = "Status"
        '
        'cmdPlus
        '
        Me.cmdPlus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPlus.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPlus.Location = New System.Drawing.Point(69, 50)
        Me.cmdPlus.Name = "cmdPlus"
        Me.cmdPlus.Size = New System.Drawing.Size(21, 21)
        Me.cmdPlus.TabIndex = 13
        Me.cmdPlus.Text = "+"
        '
        'cmdMinus
        '
        Me.cmdMinus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdMinus.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMinus.Location = New System.Drawing.Point(45, 50)
        Me.cmdMinus.Name = "cmdMinus"
        Me.cmdMinus.Size = New System.Drawing.Size(21, 21)
        Me.cmdMinus.TabIndex = 12
        Me.cmdMinus.Text = "-"
        '
        'cmdClear
        '
        Me.cmdClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClear.Location = New System.Drawing.Point(3, 50)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(39, 21)
        Me.cmdClear.TabIndex = 11
        Me.cmdClear.Text = "Clear"
        '
        'cmdView
        '
        Me.cmdView.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdView.Location = New System.Drawing.Point(391, 50)
        Me.cmdView.Name = "cmdView"
        Me.cmdView.Size = New System.Drawing.Size(46, 21)
        Me.cmdView.TabIndex = 21
        Me.cmdView.Text = "V&iew..."
        '
        'cmdFileName
        '
        Me.cmdFileName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdFileName.Location = New System.Drawing.Point(440, 50)
        Me.cmdFileName.Name = "cmdFileName"
        Me.cmdFileName.Size = New System.Drawing.Size(46, 21)
        Me.cmdFileName.TabIndex = 22
        Me.cmdFileName.Text = "Fi&le..."
        '
        'cboResolution
        '
        Me.cboResolution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboResolution.Items.AddRange(New Object() {"25", "50", "75", "100", "125", "150", "175", "200", "250", "300"})
        Me.cboResolution.Location = New System.Drawing.Point(260, 50)
        Me.cboResolution.Name = "cboResolution"
        Me.cboResolution.Size = New System.Drawing.Size(43, 21)
        Me.cboResolution.TabIndex = 18
        '
        'chkInterface
        '
        Me.chkInterface.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkInterface.Location = New System.Drawing.Point(358, 53)
        Me.chkInterface.Name = "chkInterface"
        Me.chkInterface.Size = New System.Drawing.Size(34, 17)
        Me.chkInterface.TabIndex = 20
        Me.chkInterface.Text = "UI"
        '
        'cmdSource
        '
        Me.cmdSource.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSource.Location = New System.Drawing.Point(218, 50)
        Me.cmdSource.Name = "cmdSource"
        Me.cmdSource.Size = New System.Drawing.Size(39, 21)
        Me.cmdSource.TabIndex = 17
        Me.cmdSource.Text = "Src..."
        '
        'cmdScan
        '
        Me.cmdScan.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdScan.Location = New System.Drawing.Point(134, 50)
        Me.cmdScan.Name = "cmdScan"
        Me.cmdScan.Size = New System.Drawing.Size(39, 21)
        Me.cmdScan.TabIndex = 15
        Me.cmdScan.Text = "&Scan"
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(311, 26)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(222, 20)
        Me.txtDescription.TabIndex = 10
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(245, 30)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(61, 14)
        Me.lblDescription.TabIndex = 9
        Me.lblDescription.Text = "Description"
        '
        'txtSource
        '
        Me.txtSource.Location = New System.Drawing.Point(311, 3)
        Me.txtSource.Name = "txtSource"
        Me.txtSource.Size = New System.Drawing.Size(222, 20)
        Me.txtSource.TabIndex = 4
        '
        'lblSource
        '
        Me.lblSource.Location = New System.Drawing.Point(197, 6)
        Me.lblSource.Name = "lblSource"
        Me.lblSource.Size = New System.Drawing.Size(40, 15)
        Me.lblSource.TabIndex = 2
        Me.lblSource.Text = "Source"
        '
        'txtType
        '
        Me.txtType.Location = New System.Drawing.Point(54, 3)
        Me.txtType.Name = "txtType"
        Me.txtType.Size = New System.Drawing.Size(140, 20)
        Me.txtType.TabIndex = 1
        '
        'lblType
        '
        Me.lblType.Location = New System.Drawing.Point(2, 4)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(34, 18)
        Me.lblType.TabIndex = 0
        Me.lblType.Text = "&Type"
        '
        'cmdRefer
        '
        Me.cmdRefer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdRefer.Location = New System.Drawing.Point(238, 2)
        Me.cmdRefer.Name = "cmdRefer"
        Me.cmdRefer.Size = New System.Drawing.Size(70, 21)
        Me.cmdRefer.TabIndex = 3
        Me.cmdRefer.Text = "&Refer..."
        '
        'pnlNotes
        '
        Me.pnlNotes.Controls.Add(Me.pnlPicture)
        Me.pnlNotes.Controls.Add(Me.splHorizontal)
        Me.pnlNotes.Controls.Add(Me.tpeNotes)
        Me.pnlNotes.Location = New System.Drawing.Point(0, 164)
        Me.pnlNotes.Name = "pnlNotes"
        Me.pnlNotes.Size = New System.Drawing.Size(539, 150)
        Me.pnlNotes.TabIndex = 5
        '
        'pnlPicture
        '
        Me.pnlPicture.AutoScroll = True
        Me.pnlPicture.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlPicture.Controls.Add(Me.txtNotes)
        Me.pnlPicture.Controls.Add(Me.picMain)
        Me.pnlPicture.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPicture.Location = New System.Drawing.Point(0, 61)
        Me.pnlPicture.Name = "pnlPicture"
        Me.pnlPicture.Size = New System.Drawing.Size(539, 89)
        Me.pnlPicture.TabIndex = 5
        '
        'txtNotes
        '
        Me.txtNotes.AcceptsReturn = True
        Me.txtNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtNotes.Location = New System.Drawing.Point(0, 0)
        Me.txtNotes.MaxLength = 8000
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.ReadOnly = True
        Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotes.Size = New System.Drawing.Size(535, 85)
        Me.txtNotes.TabIndex = 2
        Me.txtNotes.Visible = False
        '
        'picMain
        '
        Me.picMain.Location = New System.Drawing.Point(0, 0)
        Me.picMain.Name = "picMain"
        Me.picMain.Size = New System.Drawing.Size(0, 0)
        Me.picMain.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picMain.TabIndex = 0
        Me.picMain.TabStop = False
        '
        'splHorizontal
        '
        Me.splHorizontal.Dock = System.Windows.Forms.DockStyle.Top
        Me.splHorizontal.Location = New System.Drawing.Point(0, 58)
        Me.splHorizontal.MinExtra = 0
        Me.splHorizontal.MinSize = 0
        Me.splHorizontal.Name = "splHorizontal"
        Me.splHorizontal.Size = New System.Drawing.Size(539, 3)
        Me.splHorizontal.TabIndex = 4
        Me.splHorizontal.TabStop = False
        '
        'tpeNotes
        '
        Me.tpeNotes.AcceptsTab = True
        Me.tpeNotes.Data = ""
        Me.tpeNotes.Dock = System.Windows.Forms.DockStyle.Top
        Me.tpeNotes.Location = New System.Drawing.Point(0, 0)
        Me.tpeNotes.MaxLength = 8000
        Me.tpeNotes.Name = "tpeNotes"
        Me.tpeNotes.Size = New System.Drawing.Size(539, 58)
        Me.tpeNotes.TabIndex = 3
        '
        'Attachment
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(539, 314)
        Me.Controls.Add(Me.pnlNotes)
        Me.Controls.Add(Me.pnlMisc)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.tlbMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Attachment"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Attachment"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMisc.ResumeLayout(False)
        Me.pnlMisc.PerformLayout()
        CType(Me.nudPage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlNotes.ResumeLayout(False)
        Me.pnlNotes.PerformLayout()
        Me.pnlPicture.ResumeLayout(False)
        Me.pnlPicture.PerformLayout()
        CType(Me.picMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
