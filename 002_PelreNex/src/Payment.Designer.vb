Partial Class Payment
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
    Protected WithEvents tlbMain As System.Windows.Forms.ToolBar
    Friend WithEvents btnNewCode As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnOpenCode As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSaveAndClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnLookUp As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnDeleteItem As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnNotes As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Protected WithEvents ctlGrid As PelreNex.Grid
    Friend WithEvents splHorizontal As System.Windows.Forms.Splitter
    Friend WithEvents dtpDate As HeroControl.DatePicker
    Friend WithEvents lblPatient As System.Windows.Forms.Label
    Friend WithEvents lblPaid As System.Windows.Forms.Label
    Friend WithEvents amtPaid As HeroControl.AmtEditor
    Friend WithEvents cmdInsurer As System.Windows.Forms.Button
    Friend WithEvents lblInsurer As System.Windows.Forms.Label
    Friend WithEvents cmdPayor As System.Windows.Forms.Button
    Friend WithEvents cmdProvider As System.Windows.Forms.Button
    Friend WithEvents lblProvider As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents chkManual As System.Windows.Forms.CheckBox
    Friend WithEvents lblReference As System.Windows.Forms.Label
    Friend WithEvents txtReference As System.Windows.Forms.TextBox
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents lblApplyText As System.Windows.Forms.Label
    Friend WithEvents lblApply As System.Windows.Forms.Label
    Friend WithEvents tpeNotes As PelreNex.TemplateEditor
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Payment))
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.tlbMain = New System.Windows.Forms.ToolBar
        Me.btnNewCode = New System.Windows.Forms.ToolBarButton
        Me.btnOpenCode = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton
        Me.btnSave = New System.Windows.Forms.ToolBarButton
        Me.btnSaveAndClose = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator1 = New System.Windows.Forms.ToolBarButton
        Me.btnLookUp = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator2 = New System.Windows.Forms.ToolBarButton
        Me.btnDeleteItem = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator3 = New System.Windows.Forms.ToolBarButton
        Me.btnNotes = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator4 = New System.Windows.Forms.ToolBarButton
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.txtReference = New System.Windows.Forms.TextBox
        Me.lblReference = New System.Windows.Forms.Label
        Me.chkManual = New System.Windows.Forms.CheckBox
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.lblType = New System.Windows.Forms.Label
        Me.lblProvider = New System.Windows.Forms.Label
        Me.cmdProvider = New System.Windows.Forms.Button
        Me.lblApply = New System.Windows.Forms.Label
        Me.lblApplyText = New System.Windows.Forms.Label
        Me.lblInsurer = New System.Windows.Forms.Label
        Me.cmdInsurer = New System.Windows.Forms.Button
        Me.amtPaid = New HeroControl.AmtEditor
        Me.lblPaid = New System.Windows.Forms.Label
        Me.lblPatient = New System.Windows.Forms.Label
        Me.cmdPayor = New System.Windows.Forms.Button
        Me.dtpDate = New HeroControl.DatePicker
        Me.lblDate = New System.Windows.Forms.Label
        Me.ctlGrid = New PelreNex.Grid
        Me.splHorizontal = New System.Windows.Forms.Splitter
        Me.tpeNotes = New PelreNex.TemplateEditor
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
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
        Me.imlToolBar.Images.SetKeyName(6, "Notes.bmp")
        '
        'tlbMain
        '
        Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMain.AutoSize = False
        Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnNewCode, Me.btnOpenCode, Me.btnSeparator0, Me.btnSave, Me.btnSaveAndClose, Me.btnSeparator1, Me.btnLookUp, Me.btnSeparator2, Me.btnDeleteItem, Me.btnSeparator3, Me.btnNotes, Me.btnSeparator4})
        Me.tlbMain.ButtonSize = New System.Drawing.Size(24, 24)
        Me.tlbMain.DropDownArrows = True
        Me.tlbMain.ImageList = Me.imlToolBar
        Me.tlbMain.Location = New System.Drawing.Point(0, 0)
        Me.tlbMain.Name = "tlbMain"
        Me.tlbMain.ShowToolTips = True
        Me.tlbMain.Size = New System.Drawing.Size(448, 33)
        Me.tlbMain.TabIndex = 1
        '
        'btnNewCode
        '
        Me.btnNewCode.ImageIndex = 0
        Me.btnNewCode.Name = "btnNewCode"
        Me.btnNewCode.ToolTipText = "New Payment (Ctrl+N)"
        '
        'btnOpenCode
        '
        Me.btnOpenCode.ImageIndex = 1
        Me.btnOpenCode.Name = "btnOpenCode"
        Me.btnOpenCode.ToolTipText = "Open Payment (Ctrl+O)"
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
        Me.btnLookUp.ToolTipText = "LookUp Item (F9)"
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
        'btnNotes
        '
        Me.btnNotes.ImageIndex = 6
        Me.btnNotes.Name = "btnNotes"
        Me.btnNotes.Pushed = True
        Me.btnNotes.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btnNotes.ToolTipText = "Notes"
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
        Me.pnlMain.Controls.Add(Me.txtReference)
        Me.pnlMain.Controls.Add(Me.lblReference)
        Me.pnlMain.Controls.Add(Me.chkManual)
        Me.pnlMain.Controls.Add(Me.cboType)
        Me.pnlMain.Controls.Add(Me.lblType)
        Me.pnlMain.Controls.Add(Me.lblProvider)
        Me.pnlMain.Controls.Add(Me.cmdProvider)
        Me.pnlMain.Controls.Add(Me.lblApply)
        Me.pnlMain.Controls.Add(Me.lblApplyText)
        Me.pnlMain.Controls.Add(Me.lblInsurer)
        Me.pnlMain.Controls.Add(Me.cmdInsurer)
        Me.pnlMain.Controls.Add(Me.amtPaid)
        Me.pnlMain.Controls.Add(Me.lblPaid)
        Me.pnlMain.Controls.Add(Me.lblPatient)
        Me.pnlMain.Controls.Add(Me.cmdPayor)
        Me.pnlMain.Controls.Add(Me.dtpDate)
        Me.pnlMain.Controls.Add(Me.lblDate)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 33)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(448, 100)
        Me.pnlMain.TabIndex = 2
        '
        'txtReference
        '
        Me.txtReference.Location = New System.Drawing.Point(272, 74)
        Me.txtReference.Name = "txtReference"
        Me.txtReference.Size = New System.Drawing.Size(170, 20)
        Me.txtReference.TabIndex = 17
        '
        'lblReference
        '
        Me.lblReference.Location = New System.Drawing.Point(210, 78)
        Me.lblReference.Name = "lblReference"
        Me.lblReference.Size = New System.Drawing.Size(60, 14)
        Me.lblReference.TabIndex = 16
        Me.lblReference.Text = "Reference"
        '
        'chkManual
        '
        Me.chkManual.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkManual.Location = New System.Drawing.Point(146, 76)
        Me.chkManual.Name = "chkManual"
        Me.chkManual.Size = New System.Drawing.Size(61, 17)
        Me.chkManual.TabIndex = 15
        Me.chkManual.Text = "Manual"
        '
        'cboType
        '
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.Items.AddRange(New Object() {"Private", "Insurer"})
        Me.cboType.Location = New System.Drawing.Point(54, 73)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(83, 21)
        Me.cboType.TabIndex = 14
        '
        'lblType
        '
        Me.lblType.Location = New System.Drawing.Point(2, 75)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(38, 14)
        Me.lblType.TabIndex = 13
        Me.lblType.Text = "Type"
        '
        'lblProvider
        '
        Me.lblProvider.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProvider.Location = New System.Drawing.Point(212, 50)
        Me.lblProvider.Name = "lblProvider"
        Me.lblProvider.Size = New System.Drawing.Size(229, 17)
        Me.lblProvider.TabIndex = 12
        '
        'cmdProvider
        '
        Me.cmdProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdProvider.Location = New System.Drawing.Point(141, 48)
        Me.cmdProvider.Name = "cmdProvider"
        Me.cmdProvider.Size = New System.Drawing.Size(67, 21)
        Me.cmdProvider.TabIndex = 11
        Me.cmdProvider.Text = "Pr&ovider..."
        '
        'lblApply
        '
        Me.lblApply.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblApply.Location = New System.Drawing.Point(54, 50)
        Me.lblApply.Name = "lblApply"
        Me.lblApply.Size = New System.Drawing.Size(83, 19)
        Me.lblApply.TabIndex = 10
        Me.lblApply.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblApplyText
        '
        Me.lblApplyText.Location = New System.Drawing.Point(2, 52)
        Me.lblApplyText.Name = "lblApplyText"
        Me.lblApplyText.Size = New System.Drawing.Size(49, 14)
        Me.lblApplyText.TabIndex = 9
        Me.lblApplyText.Text = "Applied"
        '
        'lblInsurer
        '
        Me.lblInsurer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblInsurer.Location = New System.Drawing.Point(212, 27)
        Me.lblInsurer.Name = "lblInsurer"
        Me.lblInsurer.Size = New System.Drawing.Size(229, 17)
        Me.lblInsurer.TabIndex = 8
        '
        'cmdInsurer
        '
        Me.cmdInsurer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdInsurer.Location = New System.Drawing.Point(141, 25)
        Me.cmdInsurer.Name = "cmdInsurer"
        Me.cmdInsurer.Size = New System.Drawing.Size(67, 21)
        Me.cmdInsurer.TabIndex = 7
        Me.cmdInsurer.Text = "&Insurer..."
        '
        'amtPaid
        '
        Me.amtPaid.Location = New System.Drawing.Point(54, 26)
        Me.amtPaid.Name = "amtPaid"
        Me.amtPaid.Size = New System.Drawing.Size(83, 20)
        Me.amtPaid.TabIndex = 6
        Me.amtPaid.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'lblPaid
        '
        Me.lblPaid.Location = New System.Drawing.Point(2, 29)
        Me.lblPaid.Name = "lblPaid"
        Me.lblPaid.Size = New System.Drawing.Size(49, 14)
        Me.lblPaid.TabIndex = 5
        Me.lblPaid.Text = "P&aid"
        '
        'lblPatient
        '
        Me.lblPatient.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPatient.Location = New System.Drawing.Point(212, 4)
        Me.lblPatient.Name = "lblPatient"
        Me.lblPatient.Size = New System.Drawing.Size(229, 17)
        Me.lblPatient.TabIndex = 4
        '
        'cmdPayor
        '
        Me.cmdPayor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPayor.Location = New System.Drawing.Point(141, 2)
        Me.cmdPayor.Name = "cmdPayor"
        Me.cmdPayor.Size = New System.Drawing.Size(67, 21)
        Me.cmdPayor.TabIndex = 3
        Me.cmdPayor.Text = "&Payor..."
        '
        'dtpDate
        '
        Me.dtpDate.Location = New System.Drawing.Point(54, 3)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpDate.TabIndex = 2
        Me.dtpDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblDate
        '
        Me.lblDate.Location = New System.Drawing.Point(2, 6)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(29, 14)
        Me.lblDate.TabIndex = 1
        Me.lblDate.Text = "&Date"
        '
        'ctlGrid
        '
        Me.ctlGrid.Col = -2
        Me.ctlGrid.Dock = System.Windows.Forms.DockStyle.Top
        Me.ctlGrid.Location = New System.Drawing.Point(0, 133)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(448, 91)
        Me.ctlGrid.TabIndex = 3
        Me.ctlGrid.TopRow = -1
        '
        'splHorizontal
        '
        Me.splHorizontal.Dock = System.Windows.Forms.DockStyle.Top
        Me.splHorizontal.Location = New System.Drawing.Point(0, 224)
        Me.splHorizontal.Name = "splHorizontal"
        Me.splHorizontal.Size = New System.Drawing.Size(448, 3)
        Me.splHorizontal.TabIndex = 4
        Me.splHorizontal.TabStop = False
        '
        'tpeNotes
        '
        Me.tpeNotes.AcceptsTab = True
        Me.tpeNotes.Data = ""
        Me.tpeNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpeNotes.Location = New System.Drawing.Point(0, 227)
        Me.tpeNotes.MaxLength = 8000
        Me.tpeNotes.Name = "tpeNotes"
        Me.tpeNotes.Size = New System.Drawing.Size(448, 90)
        Me.tpeNotes.TabIndex = 5
        '
        'Payment
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(448, 317)
        Me.Controls.Add(Me.tpeNotes)
        Me.Controls.Add(Me.splHorizontal)
        Me.Controls.Add(Me.ctlGrid)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.tlbMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Payment"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Payment"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
