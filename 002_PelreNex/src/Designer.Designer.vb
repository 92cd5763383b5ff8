Partial Class Designer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents PanelToolBar1 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents objDesigner As DataDynamics.ActiveReports.Design.Designer
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents ReportExplorer1 As DataDynamics.ActiveReports.Design.ReportExplorer
    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Imgtoolbox As System.Windows.Forms.ImageList
    Friend WithEvents ImgLayout As System.Windows.Forms.ImageList
    Friend WithEvents ImgReport As System.Windows.Forms.ImageList
    Friend WithEvents cmbFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFonts As System.Windows.Forms.ComboBox
    Friend WithEvents cmbClassName As System.Windows.Forms.ComboBox
    Friend WithEvents tlbReport As System.Windows.Forms.ToolBar
    Friend WithEvents tlbARToolbox As System.Windows.Forms.ToolBar
    Private WithEvents tbbLine8 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbViewGrid As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbReorderGroups As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbEditScript As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbLine9 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbBold As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbItalic As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbUnderline As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbLine10 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbAlignLeft As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbCenter As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbAlignRight As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbJustify As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbLine11 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbBullets As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbDecreaseIndent As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbIncreaseIndent As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbPointer As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbLabel As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbTextBox As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbCheckBox As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbPicture As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbShape As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbLine As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSubreport As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbPageBreak As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbChartControl As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbRichTextBox As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbMain As System.Windows.Forms.ToolBar
    Friend WithEvents tlbLayout As System.Windows.Forms.ToolBar
    Friend WithEvents tbbAligntoGrid As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbLine1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbAlignLefts As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbAlignCenters As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbAlignRights As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbLine2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbAlignTops As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbAlignMiddles As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbAlignBottoms As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbLine3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbMakeSameWidth As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSizeToGrid As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbMakeSameHeight As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbMakeSameSize As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbLine4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbMakeHorizSpaceEqual As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbIncreaseHorizSpace As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbDecreaseHorizSpace As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbRemoveHorizSpace As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbLine5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbMakeVertSpaceEqual As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbIncreaseVertSpace As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbDecreaseVertSpace As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbRemoveVertSpace As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbLine6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbCenterHoriz As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbCenterVert As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbLine7 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbBringToFront As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSendToBack As System.Windows.Forms.ToolBarButton
    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
    Friend WithEvents btnNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents bntSeparator0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents grpMain As System.Windows.Forms.GroupBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblContext As System.Windows.Forms.Label
    Friend WithEvents btnOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents lblData As System.Windows.Forms.Label
    Friend WithEvents cboData As System.Windows.Forms.ComboBox
    Friend WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents cboContext As System.Windows.Forms.ComboBox
    Friend WithEvents lblOverride As System.Windows.Forms.Label
    Friend WithEvents chkAllData As System.Windows.Forms.CheckBox
    Friend WithEvents chkQuery As System.Windows.Forms.CheckBox
    Friend WithEvents chkDateRange As System.Windows.Forms.CheckBox
    Friend WithEvents txtOverRide As System.Windows.Forms.TextBox
    Friend WithEvents btnSaveAndClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnReportSettings As System.Windows.Forms.ToolBarButton
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Designer))
        Me.ImgLayout = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.tlbARToolbox = New System.Windows.Forms.ToolBar
        Me.tbbPointer = New System.Windows.Forms.ToolBarButton
        Me.tbbLabel = New System.Windows.Forms.ToolBarButton
        Me.tbbTextBox = New System.Windows.Forms.ToolBarButton
        Me.tbbCheckBox = New System.Windows.Forms.ToolBarButton
        Me.tbbPicture = New System.Windows.Forms.ToolBarButton
        Me.tbbShape = New System.Windows.Forms.ToolBarButton
        Me.tbbLine = New System.Windows.Forms.ToolBarButton
        Me.tbbRichTextBox = New System.Windows.Forms.ToolBarButton
        Me.tbbSubreport = New System.Windows.Forms.ToolBarButton
        Me.tbbPageBreak = New System.Windows.Forms.ToolBarButton
        Me.tbbChartControl = New System.Windows.Forms.ToolBarButton
        Me.Imgtoolbox = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.PanelMain = New System.Windows.Forms.Panel
        Me.grpMain = New System.Windows.Forms.GroupBox
        Me.chkAllData = New System.Windows.Forms.CheckBox
        Me.chkQuery = New System.Windows.Forms.CheckBox
        Me.chkDateRange = New System.Windows.Forms.CheckBox
        Me.txtOverRide = New System.Windows.Forms.TextBox
        Me.lblOverride = New System.Windows.Forms.Label
        Me.cboContext = New System.Windows.Forms.ComboBox
        Me.txtPath = New System.Windows.Forms.TextBox
        Me.lblPath = New System.Windows.Forms.Label
        Me.cboData = New System.Windows.Forms.ComboBox
        Me.lblData = New System.Windows.Forms.Label
        Me.lblContext = New System.Windows.Forms.Label
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.PanelToolBar1 = New System.Windows.Forms.Panel
        Me.tlbLayout = New System.Windows.Forms.ToolBar
        Me.tbbAligntoGrid = New System.Windows.Forms.ToolBarButton
        Me.tbbLine1 = New System.Windows.Forms.ToolBarButton
        Me.tbbAlignLefts = New System.Windows.Forms.ToolBarButton
        Me.tbbAlignCenters = New System.Windows.Forms.ToolBarButton
        Me.tbbAlignRights = New System.Windows.Forms.ToolBarButton
        Me.tbbLine2 = New System.Windows.Forms.ToolBarButton
        Me.tbbAlignTops = New System.Windows.Forms.ToolBarButton
        Me.tbbAlignMiddles = New System.Windows.Forms.ToolBarButton
        Me.tbbAlignBottoms = New System.Windows.Forms.ToolBarButton
        Me.tbbLine3 = New System.Windows.Forms.ToolBarButton
        Me.tbbMakeSameWidth = New System.Windows.Forms.ToolBarButton
        Me.tbbSizeToGrid = New System.Windows.Forms.ToolBarButton
        Me.tbbMakeSameHeight = New System.Windows.Forms.ToolBarButton
        Me.tbbMakeSameSize = New System.Windows.Forms.ToolBarButton
        Me.tbbLine4 = New System.Windows.Forms.ToolBarButton
        Me.tbbMakeHorizSpaceEqual = New System.Windows.Forms.ToolBarButton
        Me.tbbIncreaseHorizSpace = New System.Windows.Forms.ToolBarButton
        Me.tbbDecreaseHorizSpace = New System.Windows.Forms.ToolBarButton
        Me.tbbRemoveHorizSpace = New System.Windows.Forms.ToolBarButton
        Me.tbbLine5 = New System.Windows.Forms.ToolBarButton
        Me.tbbMakeVertSpaceEqual = New System.Windows.Forms.ToolBarButton
        Me.tbbIncreaseVertSpace = New System.Windows.Forms.ToolBarButton
        Me.tbbDecreaseVertSpace = New System.Windows.Forms.ToolBarButton
        Me.tbbRemoveVertSpace = New System.Windows.Forms.ToolBarButton
        Me.tbbLine6 = New System.Windows.Forms.ToolBarButton
        Me.tbbCenterHoriz = New System.Windows.Forms.ToolBarButton
        Me.tbbCenterVert = New System.Windows.Forms.ToolBarButton
        Me.tbbLine7 = New System.Windows.Forms.ToolBarButton
        Me.tbbBringToFront = New System.Windows.Forms.ToolBarButton
        Me.tbbSendToBack = New System.Windows.Forms.ToolBarButton
        Me.tlbMain = New System.Windows.Forms.ToolBar
        Me.btnNew = New System.Windows.Forms.ToolBarButton
        Me.btnOpen = New System.Windows.Forms.ToolBarButton
        Me.bntSeparator0 = New System.Windows.Forms.ToolBarButton
        Me.btnSave = New System.Windows.Forms.ToolBarButton
        Me.btnSaveAndClose = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator1 = New System.Windows.Forms.ToolBarButton
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.ReportExplorer1 = New DataDynamics.ActiveReports.Design.ReportExplorer
        Me.objDesigner = New DataDynamics.ActiveReports.Design.Designer
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.tlbReport = New System.Windows.Forms.ToolBar
        Me.tbbViewGrid = New System.Windows.Forms.ToolBarButton
        Me.tbbReorderGroups = New System.Windows.Forms.ToolBarButton
        Me.tbbLine8 = New System.Windows.Forms.ToolBarButton
        Me.tbbEditScript = New System.Windows.Forms.ToolBarButton
        Me.tbbLine9 = New System.Windows.Forms.ToolBarButton
        Me.tbbBold = New System.Windows.Forms.ToolBarButton
        Me.tbbItalic = New System.Windows.Forms.ToolBarButton
        Me.tbbUnderline = New System.Windows.Forms.ToolBarButton
        Me.tbbLine10 = New System.Windows.Forms.ToolBarButton
        Me.tbbAlignLeft = New System.Windows.Forms.ToolBarButton
        Me.tbbCenter = New System.Windows.Forms.ToolBarButton
        Me.tbbAlignRight = New System.Windows.Forms.ToolBarButton
        Me.tbbJustify = New System.Windows.Forms.ToolBarButton
        Me.tbbLine11 = New System.Windows.Forms.ToolBarButton
        Me.tbbBullets = New System.Windows.Forms.ToolBarButton
        Me.tbbDecreaseIndent = New System.Windows.Forms.ToolBarButton
        Me.tbbIncreaseIndent = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton
        Me.btnReportSettings = New System.Windows.Forms.ToolBarButton
        Me.ImgReport = New System.Windows.Forms.ImageList(Me.components)
        Me.cmbFontSize = New System.Windows.Forms.ComboBox
        Me.cmbFonts = New System.Windows.Forms.ComboBox
        Me.cmbClassName = New System.Windows.Forms.ComboBox
        Me.Panel1.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.grpMain.SuspendLayout()
        Me.PanelToolBar1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImgLayout
        '
        Me.ImgLayout.ImageStream = CType(resources.GetObject("ImgLayout.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgLayout.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgLayout.Images.SetKeyName(0, "")
        Me.ImgLayout.Images.SetKeyName(1, "")
        Me.ImgLayout.Images.SetKeyName(2, "")
        Me.ImgLayout.Images.SetKeyName(3, "")
        Me.ImgLayout.Images.SetKeyName(4, "")
        Me.ImgLayout.Images.SetKeyName(5, "")
        Me.ImgLayout.Images.SetKeyName(6, "")
        Me.ImgLayout.Images.SetKeyName(7, "")
        Me.ImgLayout.Images.SetKeyName(8, "")
        Me.ImgLayout.Images.SetKeyName(9, "")
        Me.ImgLayout.Images.SetKeyName(10, "")
        Me.ImgLayout.Images.SetKeyName(11, "")
        Me.ImgLayout.Images.SetKeyName(12, "")
        Me.ImgLayout.Images.SetKeyName(13, "")
        Me.ImgLayout.Images.SetKeyName(14, "")
        Me.ImgLayout.Images.SetKeyName(15, "")
        Me.ImgLayout.Images.SetKeyName(16, "")
        Me.ImgLayout.Images.SetKeyName(17, "")
        Me.ImgLayout.Images.SetKeyName(18, "")
        Me.ImgLayout.Images.SetKeyName(19, "")
        Me.ImgLayout.Images.SetKeyName(20, "")
        Me.ImgLayout.Images.SetKeyName(21, "")
        Me.ImgLayout.Images.SetKeyName(22, "")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.tlbARToolbox)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 138)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(96, 447)
        Me.Panel1.TabIndex = 2
        '
        'tlbARToolbox
        '
        Me.tlbARToolbox.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbARToolbox.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbPointer, Me.tbbLabel, Me.tbbTextBox, Me.tbbCheckBox, Me.tbbPicture, Me.tbbShape, Me.tbbLine, Me.tbbRichTextBox, Me.tbbSubreport, Me.tbbPageBreak, Me.tbbChartControl})
        Me.tlbARToolbox.Divider = False
        Me.tlbARToolbox.Dock = System.Windows.Forms.DockStyle.Top
        Me.tlbARToolbox.DropDownArrows = True
        Me.tlbARToolbox.ImageList = Me.Imgtoolbox
        Me.tlbARToolbox.Location = New System.Drawing.Point(0, 16)
        Me.tlbARToolbox.Name = "tlbARToolbox"
        Me.tlbARToolbox.ShowToolTips = True
        Me.tlbARToolbox.Size = New System.Drawing.Size(96, 246)
        Me.tlbARToolbox.TabIndex = 1
        Me.tlbARToolbox.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'tbbPointer
        '
        Me.tbbPointer.ImageIndex = 0
        Me.tbbPointer.Name = "tbbPointer"
        Me.tbbPointer.Tag = "Pointer"
        Me.tbbPointer.Text = "Pointer"
        Me.tbbPointer.ToolTipText = "Pointer"
        '
        'tbbLabel
        '
        Me.tbbLabel.ImageIndex = 1
        Me.tbbLabel.Name = "tbbLabel"
        Me.tbbLabel.Tag = "Label"
        Me.tbbLabel.Text = "Label"
        Me.tbbLabel.ToolTipText = "Label"
        '
        'tbbTextBox
        '
        Me.tbbTextBox.ImageIndex = 2
        Me.tbbTextBox.Name = "tbbTextBox"
        Me.tbbTextBox.Tag = "TextBox"
        Me.tbbTextBox.Text = "TextBox"
        Me.tbbTextBox.ToolTipText = "TextBox"
        '
        'tbbCheckBox
        '
        Me.tbbCheckBox.ImageIndex = 3
        Me.tbbCheckBox.Name = "tbbCheckBox"
        Me.tbbCheckBox.Tag = "CheckBox"
        Me.tbbCheckBox.Text = "CheckBox"
        Me.tbbCheckBox.ToolTipText = "CheckBox"
        '
        'tbbPicture
        '
        Me.tbbPicture.ImageIndex = 4
        Me.tbbPicture.Name = "tbbPicture"
        Me.tbbPicture.Tag = "Picture"
        Me.tbbPicture.Text = "Picture"
        Me.tbbPicture.ToolTipText = "Picture"
        '
        'tbbShape
        '
        Me.tbbShape.ImageIndex = 5
        Me.tbbShape.Name = "tbbShape"
        Me.tbbShape.Tag = "Shape"
        Me.tbbShape.Text = "Shape"
        Me.tbbShape.ToolTipText = "Shape"
        '
        'tbbLine
        '
        Me.tbbLine.ImageIndex = 6
        Me.tbbLine.Name = "tbbLine"
        Me.tbbLine.Tag = "Line"
        Me.tbbLine.Text = "Line"
        Me.tbbLine.ToolTipText = "Line"
        '
        'tbbRichTextBox
        '
        Me.tbbRichTextBox.ImageIndex = 7
        Me.tbbRichTextBox.Name = "tbbRichTextBox"
        Me.tbbRichTextBox.Tag = "RichTextBox"
        Me.tbbRichTextBox.Text = "RichTextBox"
        Me.tbbRichTextBox.ToolTipText = "RichTextBox"
        '
        'tbbSubreport
        '
        Me.tbbSubreport.ImageIndex = 8
        Me.tbbSubreport.Name = "tbbSubreport"
        Me.tbbSubreport.Tag = "Subreport"
        Me.tbbSubreport.Text = "Subreport"
        Me.tbbSubreport.ToolTipText = "Subreport"
        '
        'tbbPageBreak
        '
        Me.tbbPageBreak.ImageIndex = 9
        Me.tbbPageBreak.Name = "tbbPageBreak"
        Me.tbbPageBreak.Tag = "PageBreak"
        Me.tbbPageBreak.Text = "PageBreak"
        Me.tbbPageBreak.ToolTipText = "PageBreak"
        '
        'tbbChartControl
        '
        Me.tbbChartControl.ImageIndex = 10
        Me.tbbChartControl.Name = "tbbChartControl"
        Me.tbbChartControl.Tag = "ChartControl"
        Me.tbbChartControl.Text = "ChartControl"
        Me.tbbChartControl.ToolTipText = "ChartControl"
        '
        'Imgtoolbox
        '
        Me.Imgtoolbox.ImageStream = CType(resources.GetObject("Imgtoolbox.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Imgtoolbox.TransparentColor = System.Drawing.Color.Transparent
        Me.Imgtoolbox.Images.SetKeyName(0, "")
        Me.Imgtoolbox.Images.SetKeyName(1, "")
        Me.Imgtoolbox.Images.SetKeyName(2, "")
        Me.Imgtoolbox.Images.SetKeyName(3, "")
        Me.Imgtoolbox.Images.SetKeyName(4, "")
        Me.Imgtoolbox.Images.SetKeyName(5, "")
        Me.Imgtoolbox.Images.SetKeyName(6, "")
        Me.Imgtoolbox.Images.SetKeyName(7, "")
        Me.Imgtoolbox.Images.SetKeyName(8, "")
        Me.Imgtoolbox.Images.SetKeyName(9, "")
        Me.Imgtoolbox.Images.SetKeyName(10, "")
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "ActiveReports"
        '
        'PanelMain
        '
        Me.PanelMain.Controls.Add(Me.grpMain)
        Me.PanelMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelMain.Location = New System.Drawing.Point(0, 0)
        Me.PanelMain.Name = "PanelMain"
        Me.PanelMain.Size = New System.Drawing.Size(723, 92)
        Me.PanelMain.TabIndex = 0
        '
        'grpMain
        '
        Me.grpMain.Controls.Add(Me.chkAllData)
        Me.grpMain.Controls.Add(Me.chkQuery)
        Me.grpMain.Controls.Add(Me.chkDateRange)
        Me.grpMain.Controls.Add(Me.txtOverRide)
        Me.grpMain.Controls.Add(Me.lblOverride)
        Me.grpMain.Controls.Add(Me.cboContext)
        Me.grpMain.Controls.Add(Me.txtPath)
        Me.grpMain.Controls.Add(Me.lblPath)
        Me.grpMain.Controls.Add(Me.cboData)
        Me.grpMain.Controls.Add(Me.lblData)
        Me.grpMain.Controls.Add(Me.lblContext)
        Me.grpMain.Controls.Add(Me.txtDescription)
        Me.grpMain.Controls.Add(Me.txtName)
        Me.grpMain.Controls.Add(Me.lblDescription)
        Me.grpMain.Controls.Add(Me.lblName)
        Me.grpMain.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpMain.Location = New System.Drawing.Point(2, 0)
        Me.grpMain.Name = "grpMain"
        Me.grpMain.Size = New System.Drawing.Size(716, 89)
        Me.grpMain.TabIndex = 0
        Me.grpMain.TabStop = False
        '
        'chkAllData
        '
        Me.chkAllData.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAllData.Location = New System.Drawing.Point(305, 64)
        Me.chkAllData.Name = "chkAllData"
        Me.chkAllData.Size = New System.Drawing.Size(57, 17)
        Me.chkAllData.TabIndex = 12
        Me.chkAllData.Text = "All Data"
        '
        'chkQuery
        '
        Me.chkQuery.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkQuery.Location = New System.Drawing.Point(454, 64)
        Me.chkQuery.Name = "chkQuery"
        Me.chkQuery.Size = New System.Drawing.Size(56, 17)
        Me.chkQuery.TabIndex = 14
        Me.chkQuery.Text = "Query"
        '
        'chkDateRange
        '
        Me.chkDateRange.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkDateRange.Location = New System.Drawing.Point(368, 64)
        Me.chkDateRange.Name = "chkDateRange"
        Me.chkDateRange.Size = New System.Drawing.Size(83, 17)
        Me.chkDateRange.TabIndex = 13
        Me.chkDateRange.Text = "Date Range"
        '
        'txtOverRide
        '
        Me.txtOverRide.Location = New System.Drawing.Point(69, 60)
        Me.txtOverRide.MaxLength = 50
        Me.txtOverRide.Name = "txtOverRide"
        Me.txtOverRide.Size = New System.Drawing.Size(228, 20)
        Me.txtOverRide.TabIndex = 11
        '
        'lblOverride
        '
        Me.lblOverride.Location = New System.Drawing.Point(6, 64)
        Me.lblOverride.Name = "lblOverride"
        Me.lblOverride.Size = New System.Drawing.Size(52, 14)
        Me.lblOverride.TabIndex = 10
        Me.lblOverride.Text = "Override"
        '
        'cboContext
        '
        Me.cboContext.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboContext.Items.AddRange(New Object() {"Internal", "General", "Subreport", "Appointment", "Attachment", "Bill", "Encounter", "Insurer", "Patient", "Payment", "Provider", "Referral", "Requisition", "Rx", "Appointments", "Bills", "Files", "Labs", "Patients", "Recalls", "Tasks"})
        Me.cboContext.Location = New System.Drawing.Point(347, 12)
        Me.cboContext.Name = "cboContext"
        Me.cboContext.Size = New System.Drawing.Size(88, 21)
        Me.cboContext.TabIndex = 3
        '
        'txtPath
        '
        Me.txtPath.Location = New System.Drawing.Point(472, 36)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(238, 20)
        Me.txtPath.TabIndex = 9
        '
        'lblPath
        '
        Me.lblPath.Location = New System.Drawing.Point(438, 38)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.Size = New System.Drawing.Size(28, 15)
        Me.lblPath.TabIndex = 8
        Me.lblPath.Text = "Path"
        '
        'cboData
        '
        Me.cboData.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboData.Items.AddRange(New Object() {"None", "Appointment", "Attachment", "Bill", "BillItem", "CodeUsage", "Encounter", "FileItem", "Insurer", "Lab", "LabItem", "MRO", "OmdCds", "Patient", "Patients", "Payment", "Provider", "Recalls", "RecallsCompliance", "Referral", "Requisition", "Rx", "RxItem", "ScheduleDay", "Statement", "Summary", "Tasks", "Generic"})
        Me.cboData.Location = New System.Drawing.Point(472, 12)
        Me.cboData.Name = "cboData"
        Me.cboData.Size = New System.Drawing.Size(115, 21)
        Me.cboData.TabIndex = 5
        '
        'lblData
        '
        Me.lblData.Location = New System.Drawing.Point(438, 16)
        Me.lblData.Name = "lblData"
        Me.lblData.Size = New System.Drawing.Size(32, 19)
        Me.lblData.TabIndex = 4
        Me.lblData.Text = "Data"
        '
        'lblContext
        '
        Me.lblContext.Location = New System.Drawing.Point(302, 16)
        Me.lblContext.Name = "lblContext"
        Me.lblContext.Size = New System.Drawing.Size(43, 15)
        Me.lblContext.TabIndex = 2
        Me.lblContext.Text = "Context"
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(69, 36)
        Me.txtDescription.MaxLength = 80
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(366, 20)
        Me.txtDescription.TabIndex = 7
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(69, 12)
        Me.txtName.MaxLength = 50
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(228, 20)
        Me.txtName.TabIndex = 1
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(6, 39)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(61, 17)
        Me.lblDescription.TabIndex = 6
        Me.lblDescription.Text = "Description"
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(6, 16)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(46, 18)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "&Name"
        '
        'PanelToolBar1
        '
        Me.PanelToolBar1.Controls.Add(Me.tlbLayout)
        Me.PanelToolBar1.Controls.Add(Me.tlbMain)
        Me.PanelToolBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelToolBar1.Location = New System.Drawing.Point(0, 92)
        Me.PanelToolBar1.Name = "PanelToolBar1"
        Me.PanelToolBar1.Size = New System.Drawing.Size(723, 23)
        Me.PanelToolBar1.TabIndex = 1
        '
        'tlbLayout
        '
        Me.tlbLayout.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbLayout.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbAligntoGrid, Me.tbbLine1, Me.tbbAlignLefts, Me.tbbAlignCenters, Me.tbbAlignRights, Me.tbbLine2, Me.tbbAlignTops, Me.tbbAlignMiddles, Me.tbbAlignBottoms, Me.tbbLine3, Me.tbbMakeSameWidth, Me.tbbSizeToGrid, Me.tbbMakeSameHeight, Me.tbbMakeSameSize, Me.tbbLine4, Me.tbbMakeHorizSpaceEqual, Me.tbbIncreaseHorizSpace, Me.tbbDecreaseHorizSpace, Me.tbbRemoveHorizSpace, Me.tbbLine5, Me.tbbMakeVertSpaceEqual, Me.tbbIncreaseVertSpace, Me.tbbDecreaseVertSpace, Me.tbbRemoveVertSpace, Me.tbbLine6, Me.tbbCenterHoriz, Me.tbbCenterVert, Me.tbbLine7, Me.tbbBringToFront, Me.tbbSendToBack})
        Me.tlbLayout.Dock = System.Windows.Forms.DockStyle.None
        Me.tlbLayout.DropDownArrows = True
        Me.tlbLayout.ImageList = Me.ImgLayout
        Me.tlbLayout.Location = New System.Drawing.Point(132, 0)
        Me.tlbLayout.Name = "tlbLayout"
        Me.tlbLayout.ShowToolTips = True
        Me.tlbLayout.Size = New System.Drawing.Size(609, 28)
        Me.tlbLayout.TabIndex = 1
        '
        'tbbAligntoGrid
        '
        Me.tbbAligntoGrid.ImageIndex = 0
        Me.tbbAligntoGrid.Name = "tbbAligntoGrid"
        Me.tbbAligntoGrid.Tag = "AligntoGrid"
        Me.tbbAligntoGrid.ToolTipText = "AligntoGrid"
        '
        'tbbLine1
        '
        Me.tbbLine1.Name = "tbbLine1"
        Me.tbbLine1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbAlignLefts
        '
        Me.tbbAlignLefts.ImageIndex = 1
        Me.tbbAlignLefts.Name = "tbbAlignLefts"
        Me.tbbAlignLefts.Tag = "AlignLefts"
        Me.tbbAlignLefts.ToolTipText = "AlignLefts"
        '
        'tbbAlignCenters
        '
        Me.tbbAlignCenters.ImageIndex = 2
        Me.tbbAlignCenters.Name = "tbbAlignCenters"
        Me.tbbAlignCenters.Tag = "AlignCenters"
        Me.tbbAlignCenters.ToolTipText = "AlignCenters"
        '
        'tbbAlignRights
        '
        Me.tbbAlignRights.ImageIndex = 3
        Me.tbbAlignRights.Name = "tbbAlignRights"
        Me.tbbAlignRights.Tag = "AlignRights"
        Me.tbbAlignRights.ToolTipText = "AlignRights"
        '
        'tbbLine2
        '
        Me.tbbLine2.Name = "tbbLine2"
        Me.tbbLine2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbAlignTops
        '
        Me.tbbAlignTops.ImageIndex = 4
        Me.tbbAlignTops.Name = "tbbAlignTops"
        Me.tbbAlignTops.Tag = "AlignTops"
        Me.tbbAlignTops.ToolTipText = "AlignTops"
        '
        'tbbAlignMiddles
        '
        Me.tbbAlignMiddles.ImageIndex = 5
        Me.tbbAlignMiddles.Name = "tbbAlignMiddles"
        Me.tbbAlignMiddles.Tag = "AlignMiddles"
        Me.tbbAlignMiddles.ToolTipText = "AlignMiddles"
        '
        'tbbAlignBottoms
        '
        Me.tbbAlignBottoms.ImageIndex = 6
        Me.tbbAlignBottoms.Name = "tbbAlignBottoms"
        Me.tbbAlignBottoms.Tag = "AlignBottoms"
        Me.tbbAlignBottoms.ToolTipText = "AlignBottoms"
        '
        'tbbLine3
        '
        Me.tbbLine3.Name = "tbbLine3"
        Me.tbbLine3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbMakeSameWidth
        '
        Me.tbbMakeSameWidth.ImageIndex = 7
        Me.tbbMakeSameWidth.Name = "tbbMakeSameWidth"
        Me.tbbMakeSameWidth.Tag = "MakeSameWidth"
        Me.tbbMakeSameWidth.ToolTipText = "MakeSameWidth"
        '
        'tbbSizeToGrid
        '
        Me.tbbSizeToGrid.ImageIndex = 8
        Me.tbbSizeToGrid.Name = "tbbSizeToGrid"
        Me.tbbSizeToGrid.Tag = "SizeToGrid"
        Me.tbbSizeToGrid.ToolTipText = "SizeToGrid"
        '
        'tbbMakeSameHeight
        '
        Me.tbbMakeSameHeight.ImageIndex = 9
        Me.tbbMakeSameHeight.Name = "tbbMakeSameHeight"
        Me.tbbMakeSameHeight.Tag = "MakeSameHeight"
        Me.tbbMakeSameHeight.ToolTipText = "MakeSameHeight"
        '
        'tbbMakeSameSize
        '
        Me.tbbMakeSameSize.ImageIndex = 10
        Me.tbbMakeSameSize.Name = "tbbMakeSameSize"
        Me.tbbMakeSameSize.Tag = "MakeSameSize"
        Me.tbbMakeSameSize.ToolTipText = "MakeSameSize"
        '
        'tbbLine4
        '
        Me.tbbLine4.Name = "tbbLine4"
        Me.tbbLine4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbMakeHorizSpaceEqual
        '
        Me.tbbMakeHorizSpaceEqual.ImageIndex = 11
        Me.tbbMakeHorizSpaceEqual.Name = "tbbMakeHorizSpaceEqual"
        Me.tbbMakeHorizSpaceEqual.Tag = "MakeHorizSpaceEqual"
        Me.tbbMakeHorizSpaceEqual.ToolTipText = "MakeHorizSpaceEqual"
        '
        'tbbIncreaseHorizSpace
        '
        Me.tbbIncreaseHorizSpace.ImageIndex = 12
        Me.tbbIncreaseHorizSpace.Name = "tbbIncreaseHorizSpace"
        Me.tbbIncreaseHorizSpace.Tag = "IncreaseHorizSpace"
        Me.tbbIncreaseHorizSpace.ToolTipText = "IncreaseHorizSpace"
        '
        'tbbDecreaseHorizSpace
        '
        Me.tbbDecreaseHorizSpace.ImageIndex = 13
        Me.tbbDecreaseHorizSpace.Name = "tbbDecreaseHorizSpace"
        Me.tbbDecreaseHorizSpace.Tag = "DecreaseHorizSpace"
        Me.tbbDecreaseHorizSpace.ToolTipText = "DecreaseHorizSpace"
        '
        'tbbRemoveHorizSpace
        '
        Me.tbbRemoveHorizSpace.ImageIndex = 14
        Me.tbbRemoveHorizSpace.Name = "tbbRemoveHorizSpace"
        Me.tbbRemoveHorizSpace.Tag = "RemoveHorizSpace"
        Me.tbbRemoveHorizSpace.ToolTipText = "RemoveHorizSpace"
        '
        'tbbLine5
        '
        Me.tbbLine5.Name = "tbbLine5"
        Me.tbbLine5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbMakeVertSpaceEqual
        '
        Me.tbbMakeVertSpaceEqual.ImageIndex = 15
        Me.tbbMakeVertSpaceEqual.Name = "tbbMakeVertSpaceEqual"
        Me.tbbMakeVertSpaceEqual.Tag = "MakeVertSpaceEqual"
        Me.tbbMakeVertSpaceEqual.ToolTipText = "MakeVertSpaceEqual"
        '
        'tbbIncreaseVertSpace
        '
        Me.tbbIncreaseVertSpace.ImageIndex = 16
        Me.tbbIncreaseVertSpace.Name = "tbbIncreaseVertSpace"
        Me.tbbIncreaseVertSpace.Tag = "IncreaseVertSpace"
        Me.tbbIncreaseVertSpace.ToolTipText = "IncreaseVertSpace"
        '
        'tbbDecreaseVertSpace
        '
        Me.tbbDecreaseVertSpace.ImageIndex = 17
        Me.tbbDecreaseVertSpace.Name = "tbbDecreaseVertSpace"
        Me.tbbDecreaseVertSpace.Tag = "DecreaseVertSpace"
        Me.tbbDecreaseVertSpace.ToolTipText = "DecreaseVertSpace"
        '
        'tbbRemoveVertSpace
        '
        Me.tbbRemoveVertSpace.ImageIndex = 18
        Me.tbbRemoveVertSpace.Name = "tbbRemoveVertSpace"
        Me.tbbRemoveVertSpace.Tag = "RemoveVertSpace"
        Me.tbbRemoveVertSpace.ToolTipText = "RemoveVertSpace"
        '
        'tbbLine6
        '
        Me.tbbLine6.Name = "tbbLine6"
        Me.tbbLine6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbCenterHoriz
        '
        Me.tbbCenterHoriz.ImageIndex = 19
        Me.tbbCenterHoriz.Name = "tbbCenterHoriz"
        Me.tbbCenterHoriz.Tag = "CenterHoriz"
        Me.tbbCenterHoriz.ToolTipText = "CenterHoriz"
        '
        'tbbCenterVert
        '
        Me.tbbCenterVert.ImageIndex = 20
        Me.tbbCenterVert.Name = "tbbCenterVert"
        Me.tbbCenterVert.Tag = "CenterVert"
        Me.tbbCenterVert.ToolTipText = "CenterVert"
        '
        'tbbLine7
        '
        Me.tbbLine7.Name = "tbbLine7"
        Me.tbbLine7.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbBringToFront
        '
        Me.tbbBringToFront.ImageIndex = 21
        Me.tbbBringToFront.Name = "tbbBringToFront"
        Me.tbbBringToFront.Tag = "BringToFront"
        Me.tbbBringToFront.ToolTipText = "BringToFront"
        '
        'tbbSendToBack
        '
        Me.tbbSendToBack.ImageIndex = 22
        Me.tbbSendToBack.Name = "tbbSendToBack"
        Me.tbbSendToBack.Tag = "SendToBack"
        Me.tbbSendToBack.ToolTipText = "SendToBack"
        '
        'tlbMain
        '
        Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnNew, Me.btnOpen, Me.bntSeparator0, Me.btnSave, Me.btnSaveAndClose, Me.btnSeparator1})
        Me.tlbMain.Dock = System.Windows.Forms.DockStyle.None
        Me.tlbMain.DropDownArrows = True
        Me.tlbMain.ImageList = Me.imlToolBar
        Me.tlbMain.Location = New System.Drawing.Point(0, 0)
        Me.tlbMain.Name = "tlbMain"
        Me.tlbMain.ShowToolTips = True
        Me.tlbMain.Size = New System.Drawing.Size(140, 28)
        Me.tlbMain.TabIndex = 0
        '
        'btnNew
        '
        Me.btnNew.ImageIndex = 0
        Me.btnNew.Name = "btnNew"
        Me.btnNew.ToolTipText = "New Report (Ctrl+N)"
        '
        'btnOpen
        '
        Me.btnOpen.ImageIndex = 1
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.btnOpen.ToolTipText = "Open"
        '
        'bntSeparator0
        '
        Me.bntSeparator0.Name = "bntSeparator0"
        Me.bntSeparator0.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnSave
        '
        Me.btnSave.ImageIndex = 2
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.btnSave.ToolTipText = "Save"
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
        'imlToolBar
        '
        Me.imlToolBar.ImageStream = CType(resources.GetObject("imlToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlToolBar.TransparentColor = System.Drawing.Color.White
        Me.imlToolBar.Images.SetKeyName(0, "SmallNew.bmp")
        Me.imlToolBar.Images.SetKeyName(1, "SmallOpen.bmp")
        Me.imlToolBar.Images.SetKeyName(2, "SmallSave.bmp")
        Me.imlToolBar.Images.SetKeyName(3, "SmallSaveAndClose.bmp")
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel5)
        Me.Panel2.Controls.Add(Me.Splitter2)
        Me.Panel2.Controls.Add(Me.Panel4)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(579, 138)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(144, 447)
        Me.Panel2.TabIndex = 3
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.ReportExplorer1)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(144, 294)
        Me.Panel5.TabIndex = 2
        '
        'ReportExplorer1
        '
        Me.ReportExplorer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReportExplorer1.Location = New System.Drawing.Point(0, 0)
        Me.ReportExplorer1.Name = "ReportExplorer1"
        Me.ReportExplorer1.ReportDesigner = Me.objDesigner
        Me.ReportExplorer1.Size = New System.Drawing.Size(144, 308)
        Me.ReportExplorer1.TabIndex = 4
        '
        'objDesigner
        '
        Me.objDesigner.Dock = System.Windows.Forms.DockStyle.Fill
        Me.objDesigner.EnablePreview = False
        Me.objDesigner.IsDirty = False
        Me.objDesigner.Location = New System.Drawing.Point(96, 138)
        Me.objDesigner.LockControls = False
        Me.objDesigner.Name = "objDesigner"
        Me.objDesigner.PropertyGrid = Nothing
        Me.objDesigner.ReportTabsVisible = True
        Me.objDesigner.ShowDataSourceIcon = False
        Me.objDesigner.Size = New System.Drawing.Size(480, 447)
        Me.objDesigner.TabIndex = 5
        Me.objDesigner.Toolbox = Nothing
        Me.objDesigner.ToolBoxItem = Nothing
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter2.Location = New System.Drawing.Point(0, 294)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(144, 3)
        Me.Splitter2.TabIndex = 1
        Me.Splitter2.TabStop = False
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.PropertyGrid1)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(0, 297)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(144, 150)
        Me.Panel4.TabIndex = 0
        '
        'PropertyGrid1
        '
        Me.PropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGrid1.HelpVisible = False
        Me.PropertyGrid1.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.PropertyGrid1.Location = New System.Drawing.Point(0, 0)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.PropertySort = System.Windows.Forms.PropertySort.Alphabetical
        Me.PropertyGrid1.Size = New System.Drawing.Size(144, 150)
        Me.PropertyGrid1.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(576, 138)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 447)
        Me.Splitter1.TabIndex = 4
        Me.Splitter1.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.tlbReport)
        Me.Panel3.Controls.Add(Me.cmbFontSize)
        Me.Panel3.Controls.Add(Me.cmbFonts)
        Me.Panel3.Controls.Add(Me.cmbClassName)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 115)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(723, 23)
        Me.Panel3.TabIndex = 6
        '
        'tlbReport
        '
        Me.tlbReport.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbReport.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbViewGrid, Me.tbbReorderGroups, Me.tbbLine8, Me.tbbEditScript, Me.tbbLine9, Me.tbbBold, Me.tbbItalic, Me.tbbUnderline, Me.tbbLine10, Me.tbbAlignLeft, Me.tbbCenter, Me.tbbAlignRight, Me.tbbJustify, Me.tbbLine11, Me.tbbBullets, Me.tbbDecreaseIndent, Me.tbbIncreaseIndent, Me.btnSeparator0, Me.btnReportSettings})
        Me.tlbReport.Dock = System.Windows.Forms.DockStyle.Top
        Me.tlbReport.DropDownArrows = True
        Me.tlbReport.ImageList = Me.ImgReport
        Me.tlbReport.Location = New System.Drawing.Point(363, 0)
        Me.tlbReport.Name = "tlbReport"
        Me.tlbReport.ShowToolTips = True
        Me.tlbReport.Size = New System.Drawing.Size(360, 28)
        Me.tlbReport.TabIndex = 3
        '
        'tbbViewGrid
        '
        Me.tbbViewGrid.ImageIndex = 12
        Me.tbbViewGrid.Name = "tbbViewGrid"
        Me.tbbViewGrid.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbViewGrid.Tag = "ViewGrid"
        Me.tbbViewGrid.ToolTipText = "ViewGrid"
        '
        'tbbReorderGroups
        '
        Me.tbbReorderGroups.Enabled = False
        Me.tbbReorderGroups.ImageIndex = 11
        Me.tbbReorderGroups.Name = "tbbReorderGroups"
        Me.tbbReorderGroups.Tag = "ReorderGroups"
        Me.tbbReorderGroups.ToolTipText = "ReorderGroups"
        '
        'tbbLine8
        '
        Me.tbbLine8.Name = "tbbLine8"
        Me.tbbLine8.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbEditScript
        '
        Me.tbbEditScript.ImageIndex = 10
        Me.tbbEditScript.Name = "tbbEditScript"
        Me.tbbEditScript.Tag = "EditScript"
        Me.tbbEditScript.ToolTipText = "EditScript"
        Me.tbbEditScript.Visible = False
        '
        'tbbLine9
        '
        Me.tbbLine9.Name = "tbbLine9"
        Me.tbbLine9.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.tbbLine9.Visible = False
        '
        'tbbBold
        '
        Me.tbbBold.Enabled = False
        Me.tbbBold.ImageIndex = 0
        Me.tbbBold.Name = "tbbBold"
        Me.tbbBold.Tag = "Bold"
        Me.tbbBold.ToolTipText = "Bold"
        '
        'tbbItalic
        '
        Me.tbbItalic.Enabled = False
        Me.tbbItalic.ImageIndex = 1
        Me.tbbItalic.Name = "tbbItalic"
        Me.tbbItalic.Tag = "Italic"
        Me.tbbItalic.ToolTipText = "Italic"
        '
        'tbbUnderline
        '
        Me.tbbUnderline.Enabled = False
        Me.tbbUnderline.ImageIndex = 2
        Me.tbbUnderline.Name = "tbbUnderline"
        Me.tbbUnderline.Tag = "Underline"
        Me.tbbUnderline.ToolTipText = "Underline"
        '
        'tbbLine10
        '
        Me.tbbLine10.Name = "tbbLine10"
        Me.tbbLine10.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbAlignLeft
        '
        Me.tbbAlignLeft.Enabled = False
        Me.tbbAlignLeft.ImageIndex = 6
        Me.tbbAlignLeft.Name = "tbbAlignLeft"
        Me.tbbAlignLeft.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbAlignLeft.Tag = "AlignLeft"
        Me.tbbAlignLeft.ToolTipText = "AlignLeft"
        '
        'tbbCenter
        '
        Me.tbbCenter.Enabled = False
        Me.tbbCenter.ImageIndex = 7
        Me.tbbCenter.Name = "tbbCenter"
        Me.tbbCenter.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbCenter.Tag = "Center"
        Me.tbbCenter.ToolTipText = "Center"
        '
        'tbbAlignRight
        '
        Me.tbbAlignRight.Enabled = False
        Me.tbbAlignRight.ImageIndex = 8
        Me.tbbAlignRight.Name = "tbbAlignRight"
        Me.tbbAlignRight.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbAlignRight.Tag = "AlignRight"
        Me.tbbAlignRight.ToolTipText = "AlignRight"
        '
        'tbbJustify
        '
        Me.tbbJustify.Enabled = False
        Me.tbbJustify.ImageIndex = 9
        Me.tbbJustify.Name = "tbbJustify"
        Me.tbbJustify.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbJustify.Tag = "Justify"
        Me.tbbJustify.ToolTipText = "Justify"
        '
        'tbbLine11
        '
        Me.tbbLine11.Name = "tbbLine11"
        Me.tbbLine11.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbBullets
        '
        Me.tbbBullets.Enabled = False
        Me.tbbBullets.ImageIndex = 5
        Me.tbbBullets.Name = "tbbBullets"
        Me.tbbBullets.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbBullets.Tag = "Bullets"
        Me.tbbBullets.ToolTipText = "Bullets"
        '
        'tbbDecreaseIndent
        '
        Me.tbbDecreaseIndent.Enabled = False
        Me.tbbDecreaseIndent.ImageIndex = 4
        Me.tbbDecreaseIndent.Name = "tbbDecreaseIndent"
        Me.tbbDecreaseIndent.Tag = "DecreaseIndent"
        Me.tbbDecreaseIndent.ToolTipText = "DecreaseIndent"
        '
        'tbbIncreaseIndent
        '
        Me.tbbIncreaseIndent.Enabled = False
        Me.tbbIncreaseIndent.ImageIndex = 3
        Me.tbbIncreaseIndent.Name = "tbbIncreaseIndent"
        Me.tbbIncreaseIndent.Tag = "IncreaseIndent"
        Me.tbbIncreaseIndent.ToolTipText = "IncreaseIndent"
        '
        'btnSeparator0
        '
        Me.btnSeparator0.Name = "btnSeparator0"
        Me.btnSeparator0.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnReportSettings
        '
        Me.btnReportSettings.ImageIndex = 13
        Me.btnReportSettings.Name = "btnReportSettings"
        Me.btnReportSettings.Tag = "ReportSettings"
        Me.btnReportSettings.ToolTipText = "Report Settings"
        '
        'ImgReport
        '
        Me.ImgReport.ImageStream = CType(resources.GetObject("ImgReport.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgReport.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgReport.Images.SetKeyName(0, "")
        Me.ImgReport.Images.SetKeyName(1, "")
        Me.ImgReport.Images.SetKeyName(2, "")
        Me.ImgReport.Images.SetKeyName(3, "")
        Me.ImgReport.Images.SetKeyName(4, "")
        Me.ImgReport.Images.SetKeyName(5, "")
        Me.ImgReport.Images.SetKeyName(6, "")
        Me.ImgReport.Images.SetKeyName(7, "")
        Me.ImgReport.Images.SetKeyName(8, "")
        Me.ImgReport.Images.SetKeyName(9, "")
        Me.ImgReport.Images.SetKeyName(10, "")
        Me.ImgReport.Images.SetKeyName(11, "")
        Me.ImgReport.Images.SetKeyName(12, "")
        Me.ImgReport.Images.SetKeyName(13, "")
        '
        'cmbFontSize
        '
        Me.cmbFontSize.Dock = System.Windows.Forms.DockStyle.Left
        Me.cmbFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFontSize.Enabled = False
        Me.cmbFontSize.Location = New System.Drawing.Point(242, 0)
        Me.cmbFontSize.Name = "cmbFontSize"
        Me.cmbFontSize.Size = New System.Drawing.Size(121, 21)
        Me.cmbFontSize.TabIndex = 2
        '
        'cmbFonts
        '
        Me.cmbFonts.Dock = System.Windows.Forms.DockStyle.Left
        Me.cmbFonts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFonts.Enabled = False
        Me.cmbFonts.Location = New System.Drawing.Point(121, 0)
        Me.cmbFonts.Name = "cmbFonts"
        Me.cmbFonts.Size = New System.Drawing.Size(121, 21)
        Me.cmbFonts.TabIndex = 1
        '
        'cmbClassName
        '
        Me.cmbClassName.Dock = System.Windows.Forms.DockStyle.Left
        Me.cmbClassName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbClassName.Enabled = False
        Me.cmbClassName.Location = New System.Drawing.Point(0, 0)
        Me.cmbClassName.Name = "cmbClassName"
        Me.cmbClassName.Size = New System.Drawing.Size(121, 21)
        Me.cmbClassName.TabIndex = 0
        '
        'Designer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(723, 585)
        Me.Controls.Add(Me.objDesigner)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.PanelToolBar1)
        Me.Controls.Add(Me.PanelMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Designer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Report Designer"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.PanelMain.ResumeLayout(False)
        Me.grpMain.ResumeLayout(False)
        Me.grpMain.PerformLayout()
        Me.PanelToolBar1.ResumeLayout(False)
        Me.PanelToolBar1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
