Option Explicit On 

Imports HeroClass

Partial Public Class Invoice
    Inherits System.Windows.Forms.UserControl
    Implements _Interface.IData
    Implements _Interface.IDefault
    Implements _Interface.IPatient

#Region " Windows Form Designer generated code "
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Invoice))
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.tlbMain = New System.Windows.Forms.ToolBar
        Me.btnNew = New System.Windows.Forms.ToolBarButton
        Me.btnOpen = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton
        Me.btnSave = New System.Windows.Forms.ToolBarButton
        Me.btnSaveAndClose = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator1 = New System.Windows.Forms.ToolBarButton
        Me.btnPatient = New System.Windows.Forms.ToolBarButton
        Me.btnLookUp = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator2 = New System.Windows.Forms.ToolBarButton
        Me.btnDeleteItem = New System.Windows.Forms.ToolBarButton
        Me.btnCopy = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator3 = New System.Windows.Forms.ToolBarButton
        Me.btnNotes = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator4 = New System.Windows.Forms.ToolBarButton
        Me.btnManualReview = New System.Windows.Forms.ToolBarButton
        Me.btnHold = New System.Windows.Forms.ToolBarButton
        Me.btnReReplicate = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator5 = New System.Windows.Forms.ToolBarButton
        Me.btnListBill = New System.Windows.Forms.ToolBarButton
        Me.btnSuperCode = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator6 = New System.Windows.Forms.ToolBarButton
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.chkCloseAppointment = New System.Windows.Forms.CheckBox
        Me.lblOpenAmt = New System.Windows.Forms.Label
        Me.lblOpen = New System.Windows.Forms.Label
        Me.lblPaidAmt = New System.Windows.Forms.Label
        Me.lblPaid = New System.Windows.Forms.Label
        Me.lblTotalAmt = New System.Windows.Forms.Label
        Me.lblTotal = New System.Windows.Forms.Label
        Me.txtVersion = New System.Windows.Forms.TextBox
        Me.lblPayor = New System.Windows.Forms.Label
        Me.cmdPayor = New System.Windows.Forms.Button
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.lblType = New System.Windows.Forms.Label
        Me.lblInvoiceNo = New System.Windows.Forms.Label
        Me.lblInvoiceNoText = New System.Windows.Forms.Label
        Me.dtpAdmitDate = New HeroControl.DatePicker
        Me.lblAdmitDate = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.lblRefering = New System.Windows.Forms.Label
        Me.cmdRefering = New System.Windows.Forms.Button
        Me.lblStatusText = New System.Windows.Forms.Label
        Me.lblDate = New System.Windows.Forms.Label
        Me.dtpDate = New HeroControl.DatePicker
        Me.lblFacility = New System.Windows.Forms.Label
        Me.lblProvider = New System.Windows.Forms.Label
        Me.lblPatient = New System.Windows.Forms.Label
        Me.cmdFacility = New System.Windows.Forms.Button
        Me.cmdProvider = New System.Windows.Forms.Button
        Me.cmdPatient = New System.Windows.Forms.Button
        Me.ctlGrid = New PelreNex.Grid
        Me.splHorizontal = New System.Windows.Forms.Splitter
        Me.tpeNotes = New PelreNex.TemplateEditor
        Me.chkPstGst = New System.Windows.Forms.CheckBox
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
        Me.imlToolBar.Images.SetKeyName(4, "GoToPatient.bmp")
        Me.imlToolBar.Images.SetKeyName(5, "Lookup.bmp")
        Me.imlToolBar.Images.SetKeyName(6, "Delete.bmp")
        Me.imlToolBar.Images.SetKeyName(7, "Notes.bmp")
        Me.imlToolBar.Images.SetKeyName(8, "ManualReview.bmp")
        Me.imlToolBar.Images.SetKeyName(9, "Hold.bmp")
        Me.imlToolBar.Images.SetKeyName(10, "ReTransmit.bmp")
        Me.imlToolBar.Images.SetKeyName(11, "BillFromList.bmp")
        Me.imlToolBar.Images.SetKeyName(12, "SuperCode.bmp")
        Me.imlToolBar.Images.SetKeyName(13, "Copy.bmp")
        '
        'tlbMain
        '
        Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMain.AutoSize = False
        Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnNew, Me.btnOpen, Me.btnSeparator0, Me.btnSave, Me.btnSaveAndClose, Me.btnSeparator1, Me.btnPatient, Me.btnLookUp, Me.btnSeparator2, Me.btnDeleteItem, Me.btnCopy, Me.btnSeparator3, Me.btnNotes, Me.btnSeparator4, Me.btnManualReview, Me.btnHold, Me.btnReReplicate, Me.btnSeparator5, Me.btnListBill, Me.btnSuperCode, Me.btnSeparator6})
        Me.tlbMain.ButtonSize = New System.Drawing.Size(24, 24)
        Me.tlbMain.Divider = False
        Me.tlbMain.DropDownArrows = True
        Me.tlbMain.ImageList = Me.imlToolBar
        Me.tlbMain.Location = New System.Drawing.Point(0, 0)
        Me.tlbMain.Name = "tlbMain"
        Me.tlbMain.ShowToolTips = True
        Me.tlbMain.Size = New System.Drawing.Size(545, 31)
        Me.tlbMain.TabIndex = 4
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
        'btnSeparator1
        '
        Me.btnSeparator1.Name = "btnSeparator1"
        Me.btnSeparator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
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
        'btnCopy
        '
        Me.btnCopy.ImageIndex = 13
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.ToolTipText = "Copy Item (Ctrl+V)"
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
        'btnSeparator4
        '
        Me.btnSeparator4.Name = "btnSeparator4"
        Me.btnSeparator4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnManualReview
        '
        Me.btnManualReview.ImageIndex = 8
        Me.btnManualReview.Name = "btnManualReview"
        Me.btnManualReview.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btnManualReview.ToolTipText = "Manual Review"
        '
        'btnHold
        '
        Me.btnHold.ImageIndex = 9
        Me.btnHold.Name = "btnHold"
        Me.btnHold.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btnHold.ToolTipText = "Hold"
        '
        'btnReReplicate
        '
        Me.btnReReplicate.ImageIndex = 10
        Me.btnReReplicate.Name = "btnReReplicate"
        Me.btnReReplicate.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btnReReplicate.ToolTipText = "Re-transmit/submit"
        '
        'btnSeparator5
        '
        Me.btnSeparator5.Name = "btnSeparator5"
        Me.btnSeparator5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnListBill
        '
        Me.btnListBill.ImageIndex = 11
        Me.btnListBill.Name = "btnListBill"
        Me.btnListBill.ToolTipText = "Bill from List"
        '
        'btnSuperCode
        '
        Me.btnSuperCode.ImageIndex = 12
        Me.btnSuperCode.Name = "btnSuperCode"
        Me.btnSuperCode.ToolTipText = "SuperCode"
        '
        'btnSeparator6
        '
        Me.btnSeparator6.Name = "btnSeparator6"
        Me.btnSeparator6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.Add(Me.chkPstGst)
        Me.pnlMain.Controls.Add(Me.chkCloseAppointment)
        Me.pnlMain.Controls.Add(Me.lblOpenAmt)
        Me.pnlMain.Controls.Add(Me.lblOpen)
        Me.pnlMain.Controls.Add(Me.lblPaidAmt)
        Me.pnlMain.Controls.Add(Me.lblPaid)
        Me.pnlMain.Controls.Add(Me.lblTotalAmt)
        Me.pnlMain.Controls.Add(Me.lblTotal)
        Me.pnlMain.Controls.Add(Me.txtVersion)
        Me.pnlMain.Controls.Add(Me.lblPayor)
        Me.pnlMain.Controls.Add(Me.cmdPayor)
        Me.pnlMain.Controls.Add(Me.cboType)
        Me.pnlMain.Controls.Add(Me.lblType)
        Me.pnlMain.Controls.Add(Me.lblInvoiceNo)
        Me.pnlMain.Controls.Add(Me.lblInvoiceNoText)
        Me.pnlMain.Controls.Add(Me.dtpAdmitDate)
        Me.pnlMain.Controls.Add(Me.lblAdmitDate)
        Me.pnlMain.Controls.Add(Me.lblStatus)
        Me.pnlMain.Controls.Add(Me.lblRefering)
        Me.pnlMain.Controls.Add(Me.cmdRefering)
        Me.pnlMain.Controls.Add(Me.lblStatusText)
        Me.pnlMain.Controls.Add(Me.lblDate)
        Me.pnlMain.Controls.Add(Me.dtpDate)
        Me.pnlMain.Controls.Add(Me.lblFacility)
        Me.pnlMain.Controls.Add(Me.lblProvider)
        Me.pnlMain.Controls.Add(Me.lblPatient)
        Me.pnlMain.Controls.Add(Me.cmdFacility)
        Me.pnlMain.Controls.Add(Me.cmdProvider)
        Me.pnlMain.Controls.Add(Me.cmdPatient)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 31)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(545, 143)
        Me.pnlMain.TabIndex = 5
        '
        'chkCloseAppointment
        '
        Me.chkCloseAppointment.AutoSize = True
        Me.chkCloseAppointment.Location = New System.Drawing.Point(329, 121)
        Me.chkCloseAppointment.Name = "chkCloseAppointment"
        Me.chkCloseAppointment.Size = New System.Drawing.Size(114, 17)
        Me.chkCloseAppointment.TabIndex = 27
        Me.chkCloseAppointment.Text = "Close Appointment"
        Me.chkCloseAppointment.UseVisualStyleBackColor = True
        '
        'lblOpenAmt
        '
        Me.lblOpenAmt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOpenAmt.Location = New System.Drawing.Point(256, 120)
        Me.lblOpenAmt.Name = "lblOpenAmt"
        Me.lblOpenAmt.Size = New System.Drawing.Size(63, 17)
        Me.lblOpenAmt.TabIndex = 26
        Me.lblOpenAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblOpen
        '
        Me.lblOpen.Location = New System.Drawing.Point(220, 121)
        Me.lblOpen.Name = "lblOpen"
        Me.lblOpen.Size = New System.Drawing.Size(40, 13)
        Me.lblOpen.TabIndex = 25
        Me.lblOpen.Text = "Open"
        '
        'lblPaidAmt
        '
        Me.lblPaidAmt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPaidAmt.Location = New System.Drawing.Point(153, 120)
        Me.lblPaidAmt.Name = "lblPaidAmt"
        Me.lblPaidAmt.Size = New System.Drawing.Size(63, 17)
        Me.lblPaidAmt.TabIndex = 24
        Me.lblPaidAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblPaid
        '
        Me.lblPaid.Location = New System.Drawing.Point(122, 121)
        Me.lblPaid.Name = "lblPaid"
        Me.lblPaid.Size = New System.Drawing.Size(28, 13)
        Me.lblPaid.TabIndex = 23
        Me.lblPaid.Text = "Paid"
        '
        'lblTotalAmt
        '
        Me.lblTotalAmt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTotalAmt.Location = New System.Drawing.Point(54, 120)
        Me.lblTotalAmt.Name = "lblTotalAmt"
        Me.lblTotalAmt.Size = New System.Drawing.Size(63, 17)
        Me.lblTotalAmt.TabIndex = 22
        Me.lblTotalAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTotal
        '
        Me.lblTotal.Location = New System.Drawing.Point(2, 121)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(31, 13)
        Me.lblTotal.TabIndex = 21
        Me.lblTotal.Text = "Total"
        '
        'txtVersion
        '
        Me.txtVersion.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtVersion.Location = New System.Drawing.Point(216, 2)
        Me.txtVersion.MaxLength = 2
        Me.txtVersion.Name = "txtVersion"
        Me.txtVersion.Size = New System.Drawing.Size(30, 20)
        Me.txtVersion.TabIndex = 3
        '
        'lblPayor
        '
        Me.lblPayor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPayor.Location = New System.Drawing.Point(216, 96)
        Me.lblPayor.Name = "lblPayor"
        Me.lblPayor.Size = New System.Drawing.Size(321, 17)
        Me.lblPayor.TabIndex = 20
        '
        'cmdPayor
        '
        Me.cmdPayor.Enabled = False
        Me.cmdPayor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPayor.Location = New System.Drawing.Point(141, 94)
        Me.cmdPayor.Name = "cmdPayor"
        Me.cmdPayor.Size = New System.Drawing.Size(70, 21)
        Me.cmdPayor.TabIndex = 19
        Me.cmdPayor.Text = "Pa&yor..."
        '
        'cboType
        '
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.Items.AddRange(New Object() {"HCP", "WSIB", "Private", "Insurer"})
        Me.cboType.Location = New System.Drawing.Point(54, 95)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(83, 21)
        Me.cboType.TabIndex = 18
        '
        'lblType
        '
        Me.lblType.Location = New System.Drawing.Point(2, 98)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(38, 14)
        Me.lblType.TabIndex = 17
        Me.lblType.Text = "Type"
        '
        'lblInvoiceNo
        '
        Me.lblInvoiceNo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblInvoiceNo.Location = New System.Drawing.Point(54, 27)
        Me.lblInvoiceNo.Name = "lblInvoiceNo"
        Me.lblInvoiceNo.Size = New System.Drawing.Size(83, 18)
        Me.lblInvoiceNo.TabIndex = 6
        Me.lblInvoiceNo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblInvoiceNoText
        '
        Me.lblInvoiceNoText.Location = New System.Drawing.Point(2, 29)
        Me.lblInvoiceNoText.Name = "lblInvoiceNoText"
        Me.lblInvoiceNoText.Size = New System.Drawing.Size(49, 14)
        Me.lblInvoiceNoText.TabIndex = 5
        Me.lblInvoiceNoText.Text = "Invoice #"
        '
        'dtpAdmitDate
        '
        Me.dtpAdmitDate.Location = New System.Drawing.Point(54, 49)
        Me.dtpAdmitDate.Name = "dtpAdmitDate"
        Me.dtpAdmitDate.Size = New System.Drawing.Size(83, 19)
        Me.dtpAdmitDate.TabIndex = 10
        Me.dtpAdmitDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblAdmitDate
        '
        Me.lblAdmitDate.Location = New System.Drawing.Point(2, 52)
        Me.lblAdmitDate.Name = "lblAdmitDate"
        Me.lblAdmitDate.Size = New System.Drawing.Size(49, 14)
        Me.lblAdmitDate.TabIndex = 9
        Me.lblAdmitDate.Text = "&Admitted"
        '
        'lblStatus
        '
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus.Location = New System.Drawing.Point(54, 72)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(83, 19)
        Me.lblStatus.TabIndex = 14
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRefering
        '
        Me.lblRefering.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRefering.Location = New System.Drawing.Point(216, 73)
        Me.lblRefering.Name = "lblRefering"
        Me.lblRefering.Size = New System.Drawing.Size(321, 17)
        Me.lblRefering.TabIndex = 16
        '
        'cmdRefering
        '
        Me.cmdRefering.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdRefering.Location = New System.Drawing.Point(141, 71)
        Me.cmdRefering.Name = "cmdRefering"
        Me.cmdRefering.Size = New System.Drawing.Size(70, 21)
        Me.cmdRefering.TabIndex = 15
        Me.cmdRefering.Text = "&Referring..."
        '
        'lblStatusText
        '
        Me.lblStatusText.Location = New System.Drawing.Point(2, 75)
        Me.lblStatusText.Name = "lblStatusText"
        Me.lblStatusText.Size = New System.Drawing.Size(52, 18)
        Me.lblStatusText.TabIndex = 13
        Me.lblStatusText.Text = "Status"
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
        'lblFacility
        '
        Me.lblFacility.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFacility.Location = New System.Drawing.Point(216, 50)
        Me.lblFacility.Name = "lblFacility"
        Me.lblFacility.Size = New System.Drawing.Size(321, 17)
        Me.lblFacility.TabIndex = 12
        '
        'lblProvider
        '
        Me.lblProvider.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProvider.Location = New System.Drawing.Point(216, 27)
        Me.lblProvider.Name = "lblProvider"
        Me.lblProvider.Size = New System.Drawing.Size(321, 17)
        Me.lblProvider.TabIndex = 8
        '
        'lblPatient
        '
        Me.lblPatient.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPatient.Location = New System.Drawing.Point(251, 4)
        Me.lblPatient.Name = "lblPatient"
        Me.lblPatient.Size = New System.Drawing.Size(286, 17)
        Me.lblPatient.TabIndex = 4
        '
        'cmdFacility
        '
        Me.cmdFacility.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdFacility.Location = New System.Drawing.Point(141, 48)
        Me.cmdFacility.Name = "cmdFacility"
        Me.cmdFacility.Size = New System.Drawing.Size(70, 21)
        Me.cmdFacility.TabIndex = 11
        Me.cmdFacility.Text = "Fa&cility..."
        '
        'cmdProvider
        '
        Me.cmdProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdProvider.Location = New System.Drawing.Point(141, 25)
        Me.cmdProvider.Name = "cmdProvider"
        Me.cmdProvider.Size = New System.Drawing.Size(70, 21)
        Me.cmdProvider.TabIndex = 7
        Me.cmdProvider.Text = "Pr&ovider..."
        '
        'cmdPatient
        '
        Me.cmdPatient.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPatient.Location = New System.Drawing.Point(141, 2)
        Me.cmdPatient.Name = "cmdPatient"
        Me.cmdPatient.Size = New System.Drawing.Size(70, 21)
        Me.cmdPatient.TabIndex = 2
        Me.cmdPatient.Text = "&Patient..."
        '
        'ctlGrid
        '
        Me.ctlGrid.Col = -2
        Me.ctlGrid.Dock = System.Windows.Forms.DockStyle.Top
        Me.ctlGrid.Location = New System.Drawing.Point(0, 174)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(545, 106)
        Me.ctlGrid.TabIndex = 21
        Me.ctlGrid.TopRow = -1
        '
        'splHorizontal
        '
        Me.splHorizontal.Dock = System.Windows.Forms.DockStyle.Top
        Me.splHorizontal.Location = New System.Drawing.Point(0, 280)
        Me.splHorizontal.Name = "splHorizontal"
        Me.splHorizontal.Size = New System.Drawing.Size(545, 3)
        Me.splHorizontal.TabIndex = 20
        Me.splHorizontal.TabStop = False
        '
        'tpeNotes
        '
        Me.tpeNotes.AcceptsTab = True
        Me.tpeNotes.Data = ""
        Me.tpeNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpeNotes.Location = New System.Drawing.Point(0, 283)
        Me.tpeNotes.MaxLength = 8000
        Me.tpeNotes.Name = "tpeNotes"
        Me.tpeNotes.Size = New System.Drawing.Size(545, 75)
        Me.tpeNotes.TabIndex = 22
        Me.tpeNotes.Text = ""
        '
        'chkPstGst
        '
        Me.chkPstGst.AutoSize = True
        Me.chkPstGst.Location = New System.Drawing.Point(448, 121)
        Me.chkPstGst.Name = "chkPstGst"
        Me.chkPstGst.Size = New System.Drawing.Size(62, 17)
        Me.chkPstGst.TabIndex = 28
        Me.chkPstGst.Text = "Pst/Gst"
        Me.chkPstGst.UseVisualStyleBackColor = True
        '
        'Invoice
        '
        Me.Controls.Add(Me.tpeNotes)
        Me.Controls.Add(Me.splHorizontal)
        Me.Controls.Add(Me.ctlGrid)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.tlbMain)
        Me.Name = "Invoice"
        Me.Size = New System.Drawing.Size(545, 358)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region

#Region "Properties"
    Public Property ReReplicate() As Boolean
        Get
            Return Me.btnReReplicate.Pushed
        End Get
        Set(ByVal Data As Boolean)
            Me.btnReReplicate.Pushed = Data
        End Set
    End Property
    Public ReadOnly Property DoRefresh() As Boolean
        Get
            ' True only for "Private" or "Insurer" (items 2 and 3); no selection (-1) gives False.
            Return Me.cboType.SelectedIndex >= 2
        End Get
    End Property
    Public ReadOnly Property PatientDataSet() As HeroClass.PatientsDataSet
        Get
            Return mobjPatientDataSet
        End Get
    End Property
    Public WriteOnly Property _Date() As Date
        Set(ByVal Value As Date)
            Me.dtpDate.Value = Value
        End Set
    End Property
#End Region


    ''' <summary>
    ''' Site statuses are applied first, and an "Archive" site status ends the method, so no invoice
    ''' status can replace it.
    ''' </summary>
    Public Sub DisplayStatus(ByVal objDataSet As HeroClass.InvoiceDataSet)
        Dim objSiteStatus As HeroClass.InvoiceDataSet.SiteStatus
        Dim objStatus As HeroClass.InvoiceDataSet.Status

        Me.lblStatus.Text = ""
        For Each objSiteStatus In objDataSet.SiteStatuses
            Me.lblStatus.Text = objSiteStatus.Code
            If objSiteStatus.Code = "Archive" Then Exit Sub
        Next objSiteStatus
        ' Each status overwrites the label until one is "Correct"; that one is never shown, and
        ' later ones are skipped, leaving the previous code.
        For Each objStatus In objDataSet.Statuses
            If objStatus.Code = "Correct" Then Exit Sub
            Me.lblStatus.Text = objStatus.Code
        Next objStatus
    End Sub
End Class
