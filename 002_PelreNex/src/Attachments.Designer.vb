Partial Class Attachments
		Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Attachments))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.cmdTask = New System.Windows.Forms.Button()
        Me.cmdSetRead = New System.Windows.Forms.Button()
        Me.lblType = New System.Windows.Forms.Label()
        Me.cmdType = New System.Windows.Forms.Button()
        Me.cmdMore = New System.Windows.Forms.Button()
        Me.cboPriority = New System.Windows.Forms.ComboBox()
        Me.lblPriority = New System.Windows.Forms.Label()
        Me.cboStatus = New System.Windows.Forms.ComboBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.dtpEndDate = New HeroControl.DatePicker()
        Me.dtpBegDate = New HeroControl.DatePicker()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.lblProvider = New System.Windows.Forms.Label()
        Me.cmdProvider = New System.Windows.Forms.Button()
        Me.ctlGrid = New PelreNex.Grid()
        Me.objTimer = New System.Windows.Forms.Timer(Me.components)
        Me.splHorizontal = New System.Windows.Forms.Splitter()
        Me.AttachmentView = New PelreNex.AttachmentView()
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.Add(Me.cmdTask)
        Me.pnlMain.Controls.Add(Me.cmdSetRead)
        Me.pnlMain.Controls.Add(Me.lblType)
        Me.pnlMain.Controls.Add(Me.cmdType)
        Me.pnlMain.Controls.Add(Me.cmdMore)
        Me.pnlMain.Controls.Add(Me.cboPriority)
        Me.pnlMain.Controls.Add(Me.lblPriority)
        Me.pnlMain.Controls.Add(Me.cboStatus)
        Me.pnlMain.Controls.Add(Me.lblStatus)
        Me.pnlMain.Controls.Add(Me.lblTo)
        Me.pnlMain.Controls.Add(Me.dtpEndDate)
        Me.pnlMain.Controls.Add(Me.dtpBegDate)
        Me.pnlMain.Controls.Add(Me.lblFrom)
        Me.pnlMain.Controls.Add(Me.lblProvider)
        Me.pnlMain.Controls.Add(Me.cmdProvider)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(470, 75)
        Me.pnlMain.TabIndex = 0
        '
        'cmdTask
        '
        Me.cmdTask.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdTask.Location = New System.Drawing.Point(74, 2)
        Me.cmdTask.Name = "cmdTask"
        Me.cmdTask.Size = New System.Drawing.Size(67, 21)
        Me.cmdTask.TabIndex = 1
        Me.cmdTask.Text = "Tas&k..."
        '
        'cmdSetRead
        '
        Me.cmdSetRead.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSetRead.Location = New System.Drawing.Point(2, 2)
        Me.cmdSetRead.Name = "cmdSetRead"
        Me.cmdSetRead.Size = New System.Drawing.Size(67, 21)
        Me.cmdSetRead.TabIndex = 0
        Me.cmdSetRead.Text = "&Set Read"
        '
        'lblType
        '
        Me.lblType.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblType.Location = New System.Drawing.Point(74, 27)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(390, 17)
        Me.lblType.TabIndex = 5
        '
        'cmdType
        '
        Me.cmdType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdType.Location = New System.Drawing.Point(2, 25)
        Me.cmdType.Name = "cmdType"
        Me.cmdType.Size = New System.Drawing.Size(67, 21)
        Me.cmdType.TabIndex = 4
        Me.cmdType.Text = "&Type..."
        '
        'cmdMore
        '
        Me.cmdMore.Enabled = False
        Me.cmdMore.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdMore.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMore.Location = New System.Drawing.Point(234, 48)
        Me.cmdMore.Name = "cmdMore"
        Me.cmdMore.Size = New System.Drawing.Size(20, 20)
        Me.cmdMore.TabIndex = 10
        Me.cmdMore.Text = "+"
        '
        'cboPriority
        '
        Me.cboPriority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPriority.Items.AddRange(New Object() {"All", "Low", "Normal", "High", "Abnormal"})
        Me.cboPriority.Location = New System.Drawing.Point(394, 48)
        Me.cboPriority.Name = "cboPriority"
        Me.cboPriority.Size = New System.Drawing.Size(70, 21)
        Me.cboPriority.TabIndex = 14
        '
        'lblPriority
        '
        Me.lblPriority.Location = New System.Drawing.Point(356, 51)
        Me.lblPriority.Name = "lblPriority"
        Me.lblPriority.Size = New System.Drawing.Size(40, 16)
        Me.lblPriority.TabIndex = 13
        Me.lblPriority.Text = "Priority"
        '
        'cboStatus
        '
        Me.cboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStatus.Items.AddRange(New Object() {"Unread", "Read", "Archive"})
        Me.cboStatus.Location = New System.Drawing.Point(294, 48)
        Me.cboStatus.Name = "cboStatus"
        Me.cboStatus.Size = New System.Drawing.Size(60, 21)
        Me.cboStatus.TabIndex = 12
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(258, 51)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(38, 11)
        Me.lblStatus.TabIndex = 11
        Me.lblStatus.Text = "Status"
        '
        'lblTo
        '
        Me.lblTo.Location = New System.Drawing.Point(123, 51)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(20, 12)
        Me.lblTo.TabIndex = 8
        Me.lblTo.Text = "To"
        '
        'dtpEndDate
        '
        Me.dtpEndDate.Location = New System.Drawing.Point(146, 48)
        Me.dtpEndDate.Name = "dtpEndDate"
        Me.dtpEndDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpEndDate.TabIndex = 9
        Me.dtpEndDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'dtpBegDate
        '
        Me.dtpBegDate.Location = New System.Drawing.Point(39, 48)
        Me.dtpBegDate.Name = "dtpBegDate"
        Me.dtpBegDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpBegDate.TabIndex = 7
        Me.dtpBegDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblFrom
        '
        Me.lblFrom.Location = New System.Drawing.Point(8, 51)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(36, 18)
        Me.lblFrom.TabIndex = 6
        Me.lblFrom.Text = "From"
        '
        'lblProvider
        '
        Me.lblProvider.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProvider.Location = New System.Drawing.Point(217, 4)
        Me.lblProvider.Name = "lblProvider"
        Me.lblProvider.Size = New System.Drawing.Size(246, 17)
        Me.lblProvider.TabIndex = 3
        '
        'cmdProvider
        '
        Me.cmdProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdProvider.Location = New System.Drawing.Point(146, 2)
        Me.cmdProvider.Name = "cmdProvider"
        Me.cmdProvider.Size = New System.Drawing.Size(67, 21)
        Me.cmdProvider.TabIndex = 2
        Me.cmdProvider.Text = "Pr&ovider..."
        '
        'ctlGrid
        '
        Me.ctlGrid.Col = -2
        Me.ctlGrid.Dock = System.Windows.Forms.DockStyle.Top
        Me.ctlGrid.Location = New System.Drawing.Point(0, 75)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(470, 69)
        Me.ctlGrid.TabIndex = 1
        Me.ctlGrid.TopRow = -1
        '
        'objTimer
        '
        Me.objTimer.Interval = 1
        '
        'splHorizontal
        '
        Me.splHorizontal.Dock = System.Windows.Forms.DockStyle.Top
        Me.splHorizontal.Location = New System.Drawing.Point(0, 144)
        Me.splHorizontal.Name = "splHorizontal"
        Me.splHorizontal.Size = New System.Drawing.Size(470, 3)
        Me.splHorizontal.TabIndex = 13
        Me.splHorizontal.TabStop = False
        '
        'AttachmentView
        '
        Me.AttachmentView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AttachmentView.Location = New System.Drawing.Point(0, 147)
        Me.AttachmentView.Name = "AttachmentView"
        Me.AttachmentView.Notes = ""
        Me.AttachmentView.Size = New System.Drawing.Size(470, 159)
        Me.AttachmentView.TabIndex = 14
        '
        'Attachments
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(470, 306)
        Me.Controls.Add(Me.AttachmentView)
        Me.Controls.Add(Me.splHorizontal)
        Me.Controls.Add(Me.ctlGrid)
        Me.Controls.Add(Me.pnlMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Attachments"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Attachments"
        Me.pnlMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
	Dim components As System.ComponentModel.IContainer
	Friend WithEvents pnlMain As System.Windows.Forms.Panel
	Friend WithEvents ctlGrid As Grid
	Friend WithEvents cmdProvider As System.Windows.Forms.Button
	Friend WithEvents lblProvider As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents dtpBegDate As HeroControl.DatePicker
    Friend WithEvents dtpEndDate As HeroControl.DatePicker
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cboStatus As System.Windows.Forms.ComboBox
	Friend WithEvents objTimer As System.Windows.Forms.Timer
    Friend WithEvents lblPriority As System.Windows.Forms.Label
    Friend WithEvents cboPriority As System.Windows.Forms.ComboBox
    Friend WithEvents cmdMore As System.Windows.Forms.Button
    Friend WithEvents cmdType As System.Windows.Forms.Button
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents cmdSetRead As System.Windows.Forms.Button
    Friend WithEvents cmdTask As System.Windows.Forms.Button
    Friend WithEvents splHorizontal As System.Windows.Forms.Splitter
    Friend WithEvents AttachmentView As PelreNex.AttachmentView
#End Region
End Class
