<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Requisition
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
    Friend WithEvents btnOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSpearator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSaveAndClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnLookUp As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnDeleteItem As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnNotes As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlRequisition As System.Windows.Forms.Panel
    Friend WithEvents ctlGrid As Grid
    Friend WithEvents splHorizontal As System.Windows.Forms.Splitter
    Friend WithEvents cboLab As System.Windows.Forms.ComboBox
    Friend WithEvents lblLab As System.Windows.Forms.Label
    Friend WithEvents chkTest02 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest01 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest03 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest04 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest05 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest06 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest07 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest08 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest09 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest10 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest11 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest12 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest13 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest14 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest15 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest16 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest17 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest18 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest19 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest20 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest21 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest22 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest23 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest24 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest25 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest26 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest27 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest28 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest29 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTest30 As System.Windows.Forms.CheckBox
    Friend WithEvents tpeNotes As TemplateEditor
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cboStatus As System.Windows.Forms.ComboBox

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Requisition))
        Me.tlbMain = New System.Windows.Forms.ToolBar()
        Me.btnNew = New System.Windows.Forms.ToolBarButton()
        Me.btnOpen = New System.Windows.Forms.ToolBarButton()
        Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton()
        Me.btnSave = New System.Windows.Forms.ToolBarButton()
        Me.btnSaveAndClose = New System.Windows.Forms.ToolBarButton()
        Me.btnSpearator1 = New System.Windows.Forms.ToolBarButton()
        Me.btnPatient = New System.Windows.Forms.ToolBarButton()
        Me.btnLookUp = New System.Windows.Forms.ToolBarButton()
        Me.btnSeparator2 = New System.Windows.Forms.ToolBarButton()
        Me.btnDeleteItem = New System.Windows.Forms.ToolBarButton()
        Me.btnSeparator3 = New System.Windows.Forms.ToolBarButton()
        Me.btnNotes = New System.Windows.Forms.ToolBarButton()
        Me.btnSeparator = New System.Windows.Forms.ToolBarButton()
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.cboLab = New System.Windows.Forms.ComboBox()
        Me.lblLab = New System.Windows.Forms.Label()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.dtpDate = New HeroControl.DatePicker()
        Me.lblProvider = New System.Windows.Forms.Label()
        Me.lblPatient = New System.Windows.Forms.Label()
        Me.cmdProvider = New System.Windows.Forms.Button()
        Me.cmdPatient = New System.Windows.Forms.Button()
        Me.pnlRequisition = New System.Windows.Forms.Panel()
        Me.cboStatus = New System.Windows.Forms.ComboBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.chkTest30 = New System.Windows.Forms.CheckBox()
        Me.chkTest29 = New System.Windows.Forms.CheckBox()
        Me.chkTest28 = New System.Windows.Forms.CheckBox()
        Me.chkTest27 = New System.Windows.Forms.CheckBox()
        Me.chkTest26 = New System.Windows.Forms.CheckBox()
        Me.chkTest25 = New System.Windows.Forms.CheckBox()
        Me.chkTest24 = New System.Windows.Forms.CheckBox()
        Me.chkTest23 = New System.Windows.Forms.CheckBox()
        Me.chkTest22 = New System.Windows.Forms.CheckBox()
        Me.chkTest21 = New System.Windows.Forms.CheckBox()
        Me.chkTest20 = New System.Windows.Forms.CheckBox()
        Me.chkTest19 = New System.Windows.Forms.CheckBox()
        Me.chkTest18 = New System.Windows.Forms.CheckBox()
        Me.chkTest17 = New System.Windows.Forms.CheckBox()
        Me.chkTest16 = New System.Windows.Forms.CheckBox()
        Me.chkTest15 = New System.Windows.Forms.CheckBox()
        Me.chkTest14 = New System.Windows.Forms.CheckBox()
        Me.chkTest13 = New System.Windows.Forms.CheckBox()
        Me.chkTest12 = New System.Windows.Forms.CheckBox()
        Me.chkTest11 = New System.Windows.Forms.CheckBox()
        Me.chkTest10 = New System.Windows.Forms.CheckBox()
        Me.chkTest09 = New System.Windows.Forms.CheckBox()
        Me.chkTest08 = New System.Windows.Forms.CheckBox()
        Me.chkTest07 = New System.Windows.Forms.CheckBox()
        Me.chkTest06 = New System.Windows.Forms.CheckBox()
        Me.chkTest05 = New System.Windows.Forms.CheckBox()
        Me.chkTest04 = New System.Windows.Forms.CheckBox()
        Me.chkTest03 = New System.Windows.Forms.CheckBox()
        Me.chkTest02 = New System.Windows.Forms.CheckBox()
        Me.chkTest01 = New System.Windows.Forms.CheckBox()
        Me.ctlGrid = New Grid()
        Me.splHorizontal = New System.Windows.Forms.Splitter()
        Me.tpeNotes = New TemplateEditor()
        Me.pnlMain.SuspendLayout()
        Me.pnlRequisition.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlbMain
        '
        Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMain.AutoSize = False
        Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnNew, Me.btnOpen, Me.btnSeparator0, Me.btnSave, Me.btnSaveAndClose, Me.btnSpearator1, Me.btnPatient, Me.btnLookUp, Me.btnSeparator2, Me.btnDeleteItem, Me.btnSeparator3, Me.btnNotes, Me.btnSeparator})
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
        'btnLookUp
        '
        Me.btnLookUp.ImageIndex = 5
        Me.btnLookUp.Name = "btnLookUp"
        Me.btnLookUp.ToolTipText = "LookUp on Item (F9)"
        '
        'btnSeparator2
        '
        Me.btnSeparator2.Name = "btnSeparator2"
        Me.btnSeparator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnDeleteItem
        '
        Me.btnDeleteItem.ImageIndex = 6
        Me.btnDeleteItem.Name = "btnDeleteItem"
        Me.btnDeleteItem.ToolTipText = "Delete Item (Ctrl+Del)"
        '
        'btnSeparator3
        '
        Me.btnSeparator3.Name = "btnSeparator3"
        Me.btnSeparator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnNotes
        '
        Me.btnNotes.ImageIndex = 7
        Me.btnNotes.Name = "btnNotes"
        Me.btnNotes.Pushed = True
        Me.btnNotes.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btnNotes.ToolTipText = "Notes"
        '
        'btnSeparator
        '
        Me.btnSeparator.Name = "btnSeparator"
        Me.btnSeparator.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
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
        Me.imlToolBar.Images.SetKeyName(6, "Delete.bmp")
        Me.imlToolBar.Images.SetKeyName(7, "Notes.bmp")
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.Add(Me.cboLab)
        Me.pnlMain.Controls.Add(Me.lblLab)
        Me.pnlMain.Controls.Add(Me.lblDate)
        Me.pnlMain.Controls.Add(Me.dtpDate)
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
        'cboLab
        '
        Me.cboLab.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLab.Items.AddRange(New Object() {"Other", "CML", "GDML", "LifeLabs"})
        Me.cboLab.Location = New System.Drawing.Point(54, 26)
        Me.cboLab.Name = "cboLab"
        Me.cboLab.Size = New System.Drawing.Size(64, 21)
        Me.cboLab.TabIndex = 3
        '
        'lblLab
        '
        Me.lblLab.Location = New System.Drawing.Point(3, 28)
        Me.lblLab.Name = "lblLab"
        Me.lblLab.Size = New System.Drawing.Size(31, 16)
        Me.lblLab.TabIndex = 2
        Me.lblLab.Text = "Lab"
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
        Me.lblPatient.TabIndex = 5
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
        Me.cmdPatient.TabIndex = 4
        Me.cmdPatient.Text = "&Patient..."
        '
        'pnlRequisition
        '
        Me.pnlRequisition.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlRequisition.Controls.Add(Me.cboStatus)
        Me.pnlRequisition.Controls.Add(Me.lblStatus)
        Me.pnlRequisition.Controls.Add(Me.chkTest30)
        Me.pnlRequisition.Controls.Add(Me.chkTest29)
        Me.pnlRequisition.Controls.Add(Me.chkTest28)
        Me.pnlRequisition.Controls.Add(Me.chkTest27)
        Me.pnlRequisition.Controls.Add(Me.chkTest26)
        Me.pnlRequisition.Controls.Add(Me.chkTest25)
        Me.pnlRequisition.Controls.Add(Me.chkTest24)
        Me.pnlRequisition.Controls.Add(Me.chkTest23)
        Me.pnlRequisition.Controls.Add(Me.chkTest22)
        Me.pnlRequisition.Controls.Add(Me.chkTest21)
        Me.pnlRequisition.Controls.Add(Me.chkTest20)
        Me.pnlRequisition.Controls.Add(Me.chkTest19)
        Me.pnlRequisition.Controls.Add(Me.chkTest18)
        Me.pnlRequisition.Controls.Add(Me.chkTest17)
        Me.pnlRequisition.Controls.Add(Me.chkTest16)
        Me.pnlRequisition.Controls.Add(Me.chkTest15)
        Me.pnlRequisition.Controls.Add(Me.chkTest14)
        Me.pnlRequisition.Controls.Add(Me.chkTest13)
        Me.pnlRequisition.Controls.Add(Me.chkTest12)
        Me.pnlRequisition.Controls.Add(Me.chkTest11)
        Me.pnlRequisition.Controls.Add(Me.chkTest10)
        Me.pnlRequisition.Controls.Add(Me.chkTest09)
        Me.pnlRequisition.Controls.Add(Me.chkTest08)
        Me.pnlRequisition.Controls.Add(Me.chkTest07)
        Me.pnlRequisition.Controls.Add(Me.chkTest06)
        Me.pnlRequisition.Controls.Add(Me.chkTest05)
        Me.pnlRequisition.Controls.Add(Me.chkTest04)
        Me.pnlRequisition.Controls.Add(Me.chkTest03)
        Me.pnlRequisition.Controls.Add(Me.chkTest02)
        Me.pnlRequisition.Controls.Add(Me.chkTest01)
        Me.pnlRequisition.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRequisition.Location = New System.Drawing.Point(0, 85)
        Me.pnlRequisition.Name = "pnlRequisition"
        Me.pnlRequisition.Size = New System.Drawing.Size(539, 166)
        Me.pnlRequisition.TabIndex = 1
        '
        'cboStatus
        '
        Me.cboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStatus.Items.AddRange(New Object() {"Pending", "Completed", "Cancelled", "No Show"})
        Me.cboStatus.Location = New System.Drawing.Point(459, 139)
        Me.cboStatus.MaxLength = 15
        Me.cboStatus.Name = "cboStatus"
        Me.cboStatus.Size = New System.Drawing.Size(74, 21)
        Me.cboStatus.TabIndex = 31
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(412, 142)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(37, 18)
        Me.lblStatus.TabIndex = 30
        Me.lblStatus.Text = "&Status"
        '
        'chkTest30
        '
        Me.chkTest30.AutoSize = True
        Me.chkTest30.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest30.Location = New System.Drawing.Point(395, 104)
        Me.chkTest30.Name = "chkTest30"
        Me.chkTest30.Size = New System.Drawing.Size(91, 18)
        Me.chkTest30.TabIndex = 29
        Me.chkTest30.Text = "Other swabs"
        '
        'chkTest29
        '
        Me.chkTest29.AutoSize = True
        Me.chkTest29.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest29.Location = New System.Drawing.Point(395, 84)
        Me.chkTest29.Name = "chkTest29"
        Me.chkTest29.Size = New System.Drawing.Size(92, 18)
        Me.chkTest29.TabIndex = 28
        Me.chkTest29.Text = "Stool Culture"
        '
        'chkTest28
        '
        Me.chkTest28.AutoSize = True
        Me.chkTest28.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest28.Location = New System.Drawing.Point(395, 64)
        Me.chkTest28.Name = "chkTest28"
        Me.chkTest28.Size = New System.Drawing.Size(57, 18)
        Me.chkTest28.TabIndex = 27
        Me.chkTest28.Text = "Urine"
        '
        'chkTest27
        '
        Me.chkTest27.AutoSize = True
        Me.chkTest27.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest27.Location = New System.Drawing.Point(395, 44)
        Me.chkTest27.Name = "chkTest27"
        Me.chkTest27.Size = New System.Drawing.Size(63, 18)
        Me.chkTest27.TabIndex = 26
        Me.chkTest27.Text = "Throat"
        '
        'chkTest26
        '
        Me.chkTest26.AutoSize = True
        Me.chkTest26.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest26.Location = New System.Drawing.Point(395, 24)
        Me.chkTest26.Name = "chkTest26"
        Me.chkTest26.Size = New System.Drawing.Size(68, 18)
        Me.chkTest26.TabIndex = 25
        Me.chkTest26.Text = "Sputum"
        '
        'chkTest25
        '
        Me.chkTest25.AutoSize = True
        Me.chkTest25.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest25.Location = New System.Drawing.Point(395, 4)
        Me.chkTest25.Name = "chkTest25"
        Me.chkTest25.Size = New System.Drawing.Size(110, 18)
        Me.chkTest25.TabIndex = 24
        Me.chkTest25.Text = "Cervical, vaginal"
        '
        'chkTest24
        '
        Me.chkTest24.AutoSize = True
        Me.chkTest24.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest24.Location = New System.Drawing.Point(265, 144)
        Me.chkTest24.Name = "chkTest24"
        Me.chkTest24.Size = New System.Drawing.Size(61, 18)
        Me.chkTest24.TabIndex = 23
        Me.chkTest24.Text = "VDRL"
        '
        'chkTest23
        '
        Me.chkTest23.AutoSize = True
        Me.chkTest23.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest23.Location = New System.Drawing.Point(265, 124)
        Me.chkTest23.Name = "chkTest23"
        Me.chkTest23.Size = New System.Drawing.Size(113, 18)
        Me.chkTest23.TabIndex = 22
        Me.chkTest23.Text = "Prenatal (Hep. B)"
        '
        'chkTest22
        '
        Me.chkTest22.AutoSize = True
        Me.chkTest22.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest22.Location = New System.Drawing.Point(265, 104)
        Me.chkTest22.Name = "chkTest22"
        Me.chkTest22.Size = New System.Drawing.Size(109, 18)
        Me.chkTest22.TabIndex = 21
        Me.chkTest22.Text = "Repeat Prenatal"
        '
        'chkTest21
        '
        Me.chkTest21.AutoSize = True
        Me.chkTest21.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest21.Location = New System.Drawing.Point(265, 84)
        Me.chkTest21.Name = "chkTest21"
        Me.chkTest21.Size = New System.Drawing.Size(130, 18)
        Me.chkTest21.TabIndex = 20
        Me.chkTest21.Text = "Prenatal (ABO, RhD)"
        '
        'chkTest20
        '
        Me.chkTest20.AutoSize = True
        Me.chkTest20.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest20.Location = New System.Drawing.Point(265, 64)
        Me.chkTest20.Name = "chkTest20"
        Me.chkTest20.Size = New System.Drawing.Size(68, 18)
        Me.chkTest20.TabIndex = 19
        Me.chkTest20.Text = "Rubella"
        '
        'chkTest19
        '
        Me.chkTest19.AutoSize = True
        Me.chkTest19.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest19.Location = New System.Drawing.Point(265, 44)
        Me.chkTest19.Name = "chkTest19"
        Me.chkTest19.Size = New System.Drawing.Size(86, 18)
        Me.chkTest19.TabIndex = 18
        Me.chkTest19.Text = "Heterophile"
        '
        'chkTest18
        '
        Me.chkTest18.AutoSize = True
        Me.chkTest18.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest18.Location = New System.Drawing.Point(265, 24)
        Me.chkTest18.Name = "chkTest18"
        Me.chkTest18.Size = New System.Drawing.Size(115, 18)
        Me.chkTest18.TabIndex = 17
        Me.chkTest18.Text = "Pregnancy (urine)"
        '
        'chkTest17
        '
        Me.chkTest17.AutoSize = True
        Me.chkTest17.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest17.Location = New System.Drawing.Point(265, 4)
        Me.chkTest17.Name = "chkTest17"
        Me.chkTest17.Size = New System.Drawing.Size(105, 18)
        Me.chkTest17.TabIndex = 16
        Me.chkTest17.Text = "Prothromb. time"
        '
        'chkTest16
        '
        Me.chkTest16.AutoSize = True
        Me.chkTest16.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest16.Location = New System.Drawing.Point(135, 144)
        Me.chkTest16.Name = "chkTest16"
        Me.chkTest16.Size = New System.Drawing.Size(83, 18)
        Me.chkTest16.TabIndex = 15
        Me.chkTest16.Text = "Hematocrit"
        '
        'chkTest15
        '
        Me.chkTest15.AutoSize = True
        Me.chkTest15.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest15.Location = New System.Drawing.Point(135, 124)
        Me.chkTest15.Name = "chkTest15"
        Me.chkTest15.Size = New System.Drawing.Size(96, 18)
        Me.chkTest15.TabIndex = 14
        Me.chkTest15.Text = "W.B.C. count"
        '
        'chkTest14
        '
        Me.chkTest14.AutoSize = True
        Me.chkTest14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest14.Location = New System.Drawing.Point(135, 104)
        Me.chkTest14.Name = "chkTest14"
        Me.chkTest14.Size = New System.Drawing.Size(88, 18)
        Me.chkTest14.TabIndex = 13
        Me.chkTest14.Text = "Hemoglobin"
        '
        'chkTest13
        '
        Me.chkTest13.AutoSize = True
        Me.chkTest13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest13.Location = New System.Drawing.Point(135, 84)
        Me.chkTest13.Name = "chkTest13"
        Me.chkTest13.Size = New System.Drawing.Size(109, 18)
        Me.chkTest13.TabIndex = 12
        Me.chkTest13.Text = "Blood Film Exam"
        '
        'chkTest12
        '
        Me.chkTest12.AutoSize = True
        Me.chkTest12.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest12.Location = New System.Drawing.Point(135, 64)
        Me.chkTest12.Name = "chkTest12"
        Me.chkTest12.Size = New System.Drawing.Size(114, 18)
        Me.chkTest12.TabIndex = 11
        Me.chkTest12.Text = "Urinalysis (chem.)"
        '
        'chkTest11
        '
        Me.chkTest11.AutoSize = True
        Me.chkTest11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest11.Location = New System.Drawing.Point(135, 44)
        Me.chkTest11.Name = "chkTest11"
        Me.chkTest11.Size = New System.Drawing.Size(84, 18)
        Me.chkTest11.TabIndex = 10
        Me.chkTest11.Text = "Trigyceride"
        '
        'chkTest10
        '
        Me.chkTest10.AutoSize = True
        Me.chkTest10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest10.Location = New System.Drawing.Point(135, 24)
        Me.chkTest10.Name = "chkTest10"
        Me.chkTest10.Size = New System.Drawing.Size(84, 18)
        Me.chkTest10.TabIndex = 9
        Me.chkTest10.Text = "Cholesterol"
        '
        'chkTest09
        '
        Me.chkTest09.AutoSize = True
        Me.chkTest09.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest09.Location = New System.Drawing.Point(135, 4)
        Me.chkTest09.Name = "chkTest09"
        Me.chkTest09.Size = New System.Drawing.Size(68, 18)
        Me.chkTest09.TabIndex = 8
        Me.chkTest09.Text = "Bilirubin"
        '
        'chkTest08
        '
        Me.chkTest08.AutoSize = True
        Me.chkTest08.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest08.Location = New System.Drawing.Point(5, 144)
        Me.chkTest08.Name = "chkTest08"
        Me.chkTest08.Size = New System.Drawing.Size(115, 18)
        Me.chkTest08.TabIndex = 7
        Me.chkTest08.Text = "Alk. Phosphatase"
        '
        'chkTest07
        '
        Me.chkTest07.AutoSize = True
        Me.chkTest07.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest07.Location = New System.Drawing.Point(5, 124)
        Me.chkTest07.Name = "chkTest07"
        Me.chkTest07.Size = New System.Drawing.Size(92, 18)
        Me.chkTest07.TabIndex = 6
        Me.chkTest07.Text = "AST (SGOT)"
        '
        'chkTest06
        '
        Me.chkTest06.AutoSize = True
        Me.chkTest06.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest06.Location = New System.Drawing.Point(5, 104)
        Me.chkTest06.Name = "chkTest06"
        Me.chkTest06.Size = New System.Drawing.Size(70, 18)
        Me.chkTest06.TabIndex = 5
        Me.chkTest06.Text = "Chloride"
        '
        'chkTest05
        '
        Me.chkTest05.AutoSize = True
        Me.chkTest05.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest05.Location = New System.Drawing.Point(5, 84)
        Me.chkTest05.Name = "chkTest05"
        Me.chkTest05.Size = New System.Drawing.Size(80, 18)
        Me.chkTest05.TabIndex = 4
        Me.chkTest05.Text = "Potassium"
        '
        'chkTest04
        '
        Me.chkTest04.AutoSize = True
        Me.chkTest04.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest04.Location = New System.Drawing.Point(5, 64)
        Me.chkTest04.Name = "chkTest04"
        Me.chkTest04.Size = New System.Drawing.Size(67, 18)
        Me.chkTest04.TabIndex = 3
        Me.chkTest04.Text = "Sodium"
        '
        'chkTest03
        '
        Me.chkTest03.AutoSize = True
        Me.chkTest03.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest03.Location = New System.Drawing.Point(5, 44)
        Me.chkTest03.Name = "chkTest03"
        Me.chkTest03.Size = New System.Drawing.Size(75, 18)
        Me.chkTest03.TabIndex = 2
        Me.chkTest03.Text = "Uric Acid"
        '
        'chkTest02
        '
        Me.chkTest02.AutoSize = True
        Me.chkTest02.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest02.Location = New System.Drawing.Point(5, 25)
        Me.chkTest02.Name = "chkTest02"
        Me.chkTest02.Size = New System.Drawing.Size(79, 18)
        Me.chkTest02.TabIndex = 1
        Me.chkTest02.Text = "Creatinine"
        '
        'chkTest01
        '
        Me.chkTest01.AutoSize = True
        Me.chkTest01.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTest01.Location = New System.Drawing.Point(5, 4)
        Me.chkTest01.Name = "chkTest01"
        Me.chkTest01.Size = New System.Drawing.Size(71, 18)
        Me.chkTest01.TabIndex = 0
        Me.chkTest01.Text = "Glucose"
        '
        'ctlGrid
        '
        Me.ctlGrid.Col = -2
        Me.ctlGrid.Dock = System.Windows.Forms.DockStyle.Top
        Me.ctlGrid.Location = New System.Drawing.Point(0, 251)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(539, 106)
        Me.ctlGrid.TabIndex = 2
        Me.ctlGrid.TopRow = -1
        '
        'splHorizontal
        '
        Me.splHorizontal.Dock = System.Windows.Forms.DockStyle.Top
        Me.splHorizontal.Location = New System.Drawing.Point(0, 357)
        Me.splHorizontal.Name = "splHorizontal"
        Me.splHorizontal.Size = New System.Drawing.Size(539, 3)
        Me.splHorizontal.TabIndex = 23
        Me.splHorizontal.TabStop = False
        '
        'tpeNotes
        '
        Me.tpeNotes.AcceptsTab = True
        Me.tpeNotes.Data = ""
        Me.tpeNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpeNotes.Location = New System.Drawing.Point(0, 360)
        Me.tpeNotes.MaxLength = 8000
        Me.tpeNotes.Name = "tpeNotes"
        Me.tpeNotes.Size = New System.Drawing.Size(539, 38)
        Me.tpeNotes.TabIndex = 24
        Me.tpeNotes.Text = ""
        '
        'Requisition
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(539, 398)
        Me.Controls.Add(Me.tpeNotes)
        Me.Controls.Add(Me.splHorizontal)
        Me.Controls.Add(Me.ctlGrid)
        Me.Controls.Add(Me.pnlRequisition)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.tlbMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Requisition"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Requisition"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlRequisition.ResumeLayout(False)
        Me.pnlRequisition.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
