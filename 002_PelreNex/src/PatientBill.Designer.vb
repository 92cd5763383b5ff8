<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PatientBill
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PatientBill))
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.tlbMain = New System.Windows.Forms.ToolBar
        Me.btnNew = New System.Windows.Forms.ToolBarButton
        Me.btnOpen = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton
        Me.btnNotes = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator1 = New System.Windows.Forms.ToolBarButton
        Me.pnlBills = New System.Windows.Forms.Panel
        Me.pnlItems = New System.Windows.Forms.Panel
        Me.tpeNotes = New PelreNex.TemplateEditor
        Me.splHorizontal = New System.Windows.Forms.Splitter
        Me.ctlGridBills = New PelreNex.Grid
        Me.ctlGridItems = New PelreNex.Grid
        Me.lblType = New System.Windows.Forms.Label
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.chkAll = New System.Windows.Forms.CheckBox
        Me.cmdProvider = New System.Windows.Forms.Button
        Me.lblProvider = New System.Windows.Forms.Label
        Me.lblTotal = New System.Windows.Forms.Label
        Me.lblTotalAmt = New System.Windows.Forms.Label
        Me.lblPaid = New System.Windows.Forms.Label
        Me.lblPaidAmt = New System.Windows.Forms.Label
        Me.lblOpen = New System.Windows.Forms.Label
        Me.lblOpenAmt = New System.Windows.Forms.Label
        Me.lblUnAppliedAmt = New System.Windows.Forms.Label
        Me.objTimer = New System.Windows.Forms.Timer(Me.components)
        Me.lblUnApplied = New System.Windows.Forms.Label
        Me.lblPayment = New System.Windows.Forms.Label
        Me.lblPaymentAmt = New System.Windows.Forms.Label
        Me.radBills = New System.Windows.Forms.RadioButton
        Me.radItems = New System.Windows.Forms.RadioButton
        Me.pnlBills.SuspendLayout()
        Me.pnlItems.SuspendLayout()
        Me.SuspendLayout()
        '
        'imlToolBar
        '
        Me.imlToolBar.ImageStream = CType(resources.GetObject("imlToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlToolBar.TransparentColor = System.Drawing.Color.White
        Me.imlToolBar.Images.SetKeyName(0, "New.bmp")
        Me.imlToolBar.Images.SetKeyName(1, "Open.bmp")
        Me.imlToolBar.Images.SetKeyName(2, "Notes.bmp")
        '
        'tlbMain
        '
        Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnNew, Me.btnOpen, Me.btnSeparator0, Me.btnNotes, Me.btnSeparator1})
        Me.tlbMain.ButtonSize = New System.Drawing.Size(24, 24)
        Me.tlbMain.Divider = False
        Me.tlbMain.DropDownArrows = True
        Me.tlbMain.ImageList = Me.imlToolBar
        Me.tlbMain.Location = New System.Drawing.Point(0, 0)
        Me.tlbMain.Name = "tlbMain"
        Me.tlbMain.ShowToolTips = True
        Me.tlbMain.Size = New System.Drawing.Size(647, 34)
        Me.tlbMain.TabIndex = 1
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
        'btnNotes
        '
        Me.btnNotes.ImageIndex = 2
        Me.btnNotes.Name = "btnNotes"
        Me.btnNotes.Pushed = True
        Me.btnNotes.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btnNotes.ToolTipText = "Notes"
        '
        'btnSeparator1
        '
        Me.btnSeparator1.Name = "btnSeparator1"
        Me.btnSeparator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'pnlBills
        '
        Me.pnlBills.Controls.Add(Me.tpeNotes)
        Me.pnlBills.Controls.Add(Me.splHorizontal)
        Me.pnlBills.Controls.Add(Me.ctlGridBills)
        Me.pnlBills.Location = New System.Drawing.Point(0, 53)
        Me.pnlBills.Name = "pnlBills"
        Me.pnlBills.Size = New System.Drawing.Size(646, 330)
        Me.pnlBills.TabIndex = 2
        '
        'pnlItems
        '
        Me.pnlItems.Controls.Add(Me.ctlGridItems)
        Me.pnlItems.Location = New System.Drawing.Point(0, 53)
        Me.pnlItems.Name = "pnlItems"
        Me.pnlItems.Size = New System.Drawing.Size(646, 330)
        Me.pnlItems.TabIndex = 2
        '
        'tpeNotes
        '
        Me.tpeNotes.AcceptsTab = True
        Me.tpeNotes.Data = ""
        Me.tpeNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpeNotes.Location = New System.Drawing.Point(0, 165)
        Me.tpeNotes.MaxLength = 8000
        Me.tpeNotes.Name = "tpeNotes"
        Me.tpeNotes.Size = New System.Drawing.Size(646, 165)
        Me.tpeNotes.TabIndex = 2
        Me.tpeNotes.Text = ""
        '
        'splHorizontal
        '
        Me.splHorizontal.Dock = System.Windows.Forms.DockStyle.Top
        Me.splHorizontal.Location = New System.Drawing.Point(0, 162)
        Me.splHorizontal.Name = "splHorizontal"
        Me.splHorizontal.Size = New System.Drawing.Size(646, 3)
        Me.splHorizontal.TabIndex = 1
        Me.splHorizontal.TabStop = False
        '
        'ctlGridBills
        '
        Me.ctlGridBills.Col = -2
        Me.ctlGridBills.Dock = System.Windows.Forms.DockStyle.Top
        Me.ctlGridBills.Location = New System.Drawing.Point(0, 0)
        Me.ctlGridBills.Name = "ctlGridBills"
        Me.ctlGridBills.RowCount = 0
        Me.ctlGridBills.Size = New System.Drawing.Size(646, 162)
        Me.ctlGridBills.TabIndex = 0
        Me.ctlGridBills.TopRow = -1
        '
        'ctlGridItems
        '
        Me.ctlGridItems.Col = -2
        Me.ctlGridItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlGridItems.Location = New System.Drawing.Point(0, 0)
        Me.ctlGridItems.Name = "ctlGridItems"
        Me.ctlGridItems.RowCount = 0
        Me.ctlGridItems.Size = New System.Drawing.Size(646, 162)
        Me.ctlGridItems.TabIndex = 0
        Me.ctlGridItems.TopRow = -1
        '
        'lblType
        '
        Me.lblType.Location = New System.Drawing.Point(134, 9)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(31, 14)
        Me.lblType.TabIndex = 9
        Me.lblType.Text = "Type"
        '
        'cboType
        '
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.Items.AddRange(New Object() {"HCP", "WSIB", "Private", "Insurer", "All"})
        Me.cboType.Location = New System.Drawing.Point(167, 6)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(58, 21)
        Me.cboType.TabIndex = 10
        '
        'chkAll
        '
        Me.chkAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAll.Location = New System.Drawing.Point(234, 10)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Size = New System.Drawing.Size(37, 15)
        Me.chkAll.TabIndex = 11
        Me.chkAll.Text = "All"
        '
        'cmdProvider
        '
        Me.cmdProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdProvider.Location = New System.Drawing.Point(266, 6)
        Me.cmdProvider.Name = "cmdProvider"
        Me.cmdProvider.Size = New System.Drawing.Size(67, 21)
        Me.cmdProvider.TabIndex = 12
        Me.cmdProvider.Text = "Pr&ovider..."
        '
        'lblProvider
        '
        Me.lblProvider.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProvider.Location = New System.Drawing.Point(337, 8)
        Me.lblProvider.Name = "lblProvider"
        Me.lblProvider.Size = New System.Drawing.Size(303, 17)
        Me.lblProvider.TabIndex = 13
        '
        'lblTotal
        '
        Me.lblTotal.Location = New System.Drawing.Point(3, 35)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(29, 13)
        Me.lblTotal.TabIndex = 14
        Me.lblTotal.Text = "Total"
        '
        'lblTotalAmt
        '
        Me.lblTotalAmt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTotalAmt.Location = New System.Drawing.Point(37, 33)
        Me.lblTotalAmt.Name = "lblTotalAmt"
        Me.lblTotalAmt.Size = New System.Drawing.Size(60, 17)
        Me.lblTotalAmt.TabIndex = 15
        Me.lblTotalAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblPaid
        '
        Me.lblPaid.Location = New System.Drawing.Point(102, 34)
        Me.lblPaid.Name = "lblPaid"
        Me.lblPaid.Size = New System.Drawing.Size(27, 13)
        Me.lblPaid.TabIndex = 16
        Me.lblPaid.Text = "Paid"
        '
        'lblPaidAmt
        '
        Me.lblPaidAmt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPaidAmt.Location = New System.Drawing.Point(133, 33)
        Me.lblPaidAmt.Name = "lblPaidAmt"
        Me.lblPaidAmt.Size = New System.Drawing.Size(60, 17)
        Me.lblPaidAmt.TabIndex = 17
        Me.lblPaidAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblOpen
        '
        Me.lblOpen.Location = New System.Drawing.Point(198, 34)
        Me.lblOpen.Name = "lblOpen"
        Me.lblOpen.Size = New System.Drawing.Size(40, 13)
        Me.lblOpen.TabIndex = 18
        Me.lblOpen.Text = "Open"
        '
        'lblOpenAmt
        '
        Me.lblOpenAmt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOpenAmt.Location = New System.Drawing.Point(234, 33)
        Me.lblOpenAmt.Name = "lblOpenAmt"
        Me.lblOpenAmt.Size = New System.Drawing.Size(60, 17)
        Me.lblOpenAmt.TabIndex = 19
        Me.lblOpenAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblUnAppliedAmt
        '
        Me.lblUnAppliedAmt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblUnAppliedAmt.Location = New System.Drawing.Point(474, 33)
        Me.lblUnAppliedAmt.Name = "lblUnAppliedAmt"
        Me.lblUnAppliedAmt.Size = New System.Drawing.Size(60, 17)
        Me.lblUnAppliedAmt.TabIndex = 23
        Me.lblUnAppliedAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'objTimer
        '
        Me.objTimer.Interval = 1
        '
        'lblUnApplied
        '
        Me.lblUnApplied.Location = New System.Drawing.Point(415, 34)
        Me.lblUnApplied.Name = "lblUnApplied"
        Me.lblUnApplied.Size = New System.Drawing.Size(57, 13)
        Me.lblUnApplied.TabIndex = 22
        Me.lblUnApplied.Text = "UnApplied"
        '
        'lblPayment
        '
        Me.lblPayment.Location = New System.Drawing.Point(300, 34)
        Me.lblPayment.Name = "lblPayment"
        Me.lblPayment.Size = New System.Drawing.Size(49, 13)
        Me.lblPayment.TabIndex = 20
        Me.lblPayment.Text = "Payment"
        '
        'lblPaymentAmt
        '
        Me.lblPaymentAmt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPaymentAmt.Location = New System.Drawing.Point(350, 33)
        Me.lblPaymentAmt.Name = "lblPaymentAmt"
        Me.lblPaymentAmt.Size = New System.Drawing.Size(60, 17)
        Me.lblPaymentAmt.TabIndex = 21
        Me.lblPaymentAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'radBills
        '
        Me.radBills.AutoSize = True
        Me.radBills.Checked = True
        Me.radBills.Location = New System.Drawing.Point(542, 32)
        Me.radBills.Name = "radBills"
        Me.radBills.Size = New System.Drawing.Size(43, 17)
        Me.radBills.TabIndex = 24
        Me.radBills.TabStop = True
        Me.radBills.Text = "Bills"
        Me.radBills.UseVisualStyleBackColor = True
        '
        'radItems
        '
        Me.radItems.AutoSize = True
        Me.radItems.Location = New System.Drawing.Point(589, 32)
        Me.radItems.Name = "radItems"
        Me.radItems.Size = New System.Drawing.Size(50, 17)
        Me.radItems.TabIndex = 25
        Me.radItems.Text = "Items"
        Me.radItems.UseVisualStyleBackColor = True
        '
        'PatientBill
        '
        Me.Controls.Add(Me.radItems)
        Me.Controls.Add(Me.radBills)
        Me.Controls.Add(Me.lblPaymentAmt)
        Me.Controls.Add(Me.lblPayment)
        Me.Controls.Add(Me.lblUnAppliedAmt)
        Me.Controls.Add(Me.lblUnApplied)
        Me.Controls.Add(Me.lblOpenAmt)
        Me.Controls.Add(Me.lblOpen)
        Me.Controls.Add(Me.lblPaidAmt)
        Me.Controls.Add(Me.lblPaid)
        Me.Controls.Add(Me.lblTotalAmt)
        Me.Controls.Add(Me.lblTotal)
        Me.Controls.Add(Me.lblProvider)
        Me.Controls.Add(Me.cmdProvider)
        Me.Controls.Add(Me.chkAll)
        Me.Controls.Add(Me.cboType)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.pnlBills)
        Me.Controls.Add(Me.pnlItems)
        Me.Controls.Add(Me.tlbMain)
        Me.Name = "PatientBill"
        Me.Size = New System.Drawing.Size(647, 378)
        Me.pnlBills.ResumeLayout(False)
        Me.pnlItems.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
    Protected WithEvents tlbMain As System.Windows.Forms.ToolBar
    Friend WithEvents btnNotes As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlBills As System.Windows.Forms.Panel
    Friend WithEvents pnlItems As System.Windows.Forms.Panel
    Friend WithEvents splHorizontal As System.Windows.Forms.Splitter
    Friend WithEvents ctlGridBills As Grid
    Friend WithEvents ctlGridItems As Grid
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents chkAll As System.Windows.Forms.CheckBox
    Friend WithEvents cmdProvider As System.Windows.Forms.Button
    Friend WithEvents lblProvider As System.Windows.Forms.Label
    Friend WithEvents objTimer As System.Windows.Forms.Timer
    Friend WithEvents lblOpen As System.Windows.Forms.Label
    Friend WithEvents lblOpenAmt As System.Windows.Forms.Label
    Friend WithEvents lblUnAppliedAmt As System.Windows.Forms.Label
    Friend WithEvents lblUnApplied As System.Windows.Forms.Label
    Friend WithEvents lblPaidAmt As System.Windows.Forms.Label
    Friend WithEvents lblPaid As System.Windows.Forms.Label
    Friend WithEvents lblTotalAmt As System.Windows.Forms.Label
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents lblPaymentAmt As System.Windows.Forms.Label
    Friend WithEvents lblPayment As System.Windows.Forms.Label
    Friend WithEvents tpeNotes As PelreNex.TemplateEditor
    Friend WithEvents radBills As System.Windows.Forms.RadioButton
    Friend WithEvents radItems As System.Windows.Forms.RadioButton
End Class
