Partial Public Class Encounters
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Friend WithEvents pnlMain As System.Windows.Forms.Panel
	Friend WithEvents ctlGrid As Grid
	Friend WithEvents cmdProvider As System.Windows.Forms.Button
	Friend WithEvents lblProvider As System.Windows.Forms.Label
	Friend WithEvents lblFrom As System.Windows.Forms.Label
	Friend WithEvents lblTo As System.Windows.Forms.Label
	Friend WithEvents dtpBegDate As HeroControl.DatePicker
	Friend WithEvents dtpEndDate As HeroControl.DatePicker
	Friend WithEvents objTimer As System.Windows.Forms.Timer
	Friend WithEvents cmdMore As System.Windows.Forms.Button
	Friend WithEvents cboType As System.Windows.Forms.ComboBox
	Friend WithEvents lblType As System.Windows.Forms.Label
	Friend WithEvents lblStatus As System.Windows.Forms.Label
	Friend WithEvents cboStatus As System.Windows.Forms.ComboBox
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Encounters))
		Me.pnlMain = New System.Windows.Forms.Panel()
		Me.cboStatus = New System.Windows.Forms.ComboBox()
		Me.lblStatus = New System.Windows.Forms.Label()
		Me.cboType = New System.Windows.Forms.ComboBox()
		Me.lblType = New System.Windows.Forms.Label()
		Me.cmdMore = New System.Windows.Forms.Button()
		Me.lblTo = New System.Windows.Forms.Label()
		Me.dtpEndDate = New HeroControl.DatePicker()
		Me.dtpBegDate = New HeroControl.DatePicker()
		Me.lblFrom = New System.Windows.Forms.Label()
		Me.lblProvider = New System.Windows.Forms.Label()
		Me.cmdProvider = New System.Windows.Forms.Button()
		Me.ctlGrid = New PelreNex.Grid()
		Me.objTimer = New System.Windows.Forms.Timer(Me.components)
		Me.pnlMain.SuspendLayout()
		Me.SuspendLayout()
		'
		'pnlMain
		'
		Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.pnlMain.Controls.Add(Me.cboStatus)
		Me.pnlMain.Controls.Add(Me.lblStatus)
		Me.pnlMain.Controls.Add(Me.cboType)
		Me.pnlMain.Controls.Add(Me.lblType)
		Me.pnlMain.Controls.Add(Me.cmdMore)
		Me.pnlMain.Controls.Add(Me.lblTo)
		Me.pnlMain.Controls.Add(Me.dtpEndDate)
		Me.pnlMain.Controls.Add(Me.dtpBegDate)
		Me.pnlMain.Controls.Add(Me.lblFrom)
		Me.pnlMain.Controls.Add(Me.lblProvider)
		Me.pnlMain.Controls.Add(Me.cmdProvider)
		Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
		Me.pnlMain.Location = New System.Drawing.Point(0, 0)
		Me.pnlMain.Name = "pnlMain"
		Me.pnlMain.Size = New System.Drawing.Size(470, 52)
		Me.pnlMain.TabIndex = 0
		'
		'cboStatus
		'
		Me.cboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboStatus.Items.AddRange(New Object() {"Draft", "Reviewed", "Archive"})
		Me.cboStatus.Location = New System.Drawing.Point(272, 25)
		Me.cboStatus.Name = "cboStatus"
		Me.cboStatus.Size = New System.Drawing.Size(73, 21)
		Me.cboStatus.TabIndex = 8
		Me.cboStatus.TabStop = False
		'
		'lblStatus
		'
		Me.lblStatus.Location = New System.Drawing.Point(237, 28)
		Me.lblStatus.Name = "lblStatus"
		Me.lblStatus.Size = New System.Drawing.Size(36, 11)
		Me.lblStatus.TabIndex = 7
		Me.lblStatus.Text = "Status"
		'
		'cboType
		'
		Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboType.Items.AddRange(New Object() {"Audio Only", "Notes Only", "Audio & Notes", "All"})
		Me.cboType.Location = New System.Drawing.Point(373, 25)
		Me.cboType.Name = "cboType"
		Me.cboType.Size = New System.Drawing.Size(92, 21)
		Me.cboType.TabIndex = 10
		'
		'lblType
		'
		Me.lblType.Location = New System.Drawing.Point(344, 28)
		Me.lblType.Name = "lblType"
		Me.lblType.Size = New System.Drawing.Size(30, 13)
		Me.lblType.TabIndex = 9
		Me.lblType.Text = "Type"
		'
		'cmdMore
		'
		Me.cmdMore.Enabled = False
		Me.cmdMore.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdMore.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdMore.Location = New System.Drawing.Point(217, 25)
		Me.cmdMore.Name = "cmdMore"
		Me.cmdMore.Size = New System.Drawing.Size(20, 20)
		Me.cmdMore.TabIndex = 6
		Me.cmdMore.Text = "+"
		'
		'lblTo
		'
		Me.lblTo.Location = New System.Drawing.Point(114, 28)
		Me.lblTo.Name = "lblTo"
		Me.lblTo.Size = New System.Drawing.Size(17, 12)
		Me.lblTo.TabIndex = 4
		Me.lblTo.Text = "To"
		'
		'dtpEndDate
		'
		Me.dtpEndDate.Location = New System.Drawing.Point(132, 25)
		Me.dtpEndDate.Name = "dtpEndDate"
		Me.dtpEndDate.Size = New System.Drawing.Size(83, 20)
		Me.dtpEndDate.TabIndex = 5
		Me.dtpEndDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
		'
		'dtpBegDate
		'
		Me.dtpBegDate.Location = New System.Drawing.Point(32, 25)
		Me.dtpBegDate.Name = "dtpBegDate"
		Me.dtpBegDate.Size = New System.Drawing.Size(83, 20)
		Me.dtpBegDate.TabIndex = 3
		Me.dtpBegDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
		'
		'lblFrom
		'
		Me.lblFrom.Location = New System.Drawing.Point(3, 28)
		Me.lblFrom.Name = "lblFrom"
		Me.lblFrom.Size = New System.Drawing.Size(32, 18)
		Me.lblFrom.TabIndex = 2
		Me.lblFrom.Text = "From"
		'
		'lblProvider
		'
		Me.lblProvider.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblProvider.Location = New System.Drawing.Point(74, 4)
		Me.lblProvider.Name = "lblProvider"
		Me.lblProvider.Size = New System.Drawing.Size(390, 17)
		Me.lblProvider.TabIndex = 1
		'
		'cmdProvider
		'
		Me.cmdProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdProvider.Location = New System.Drawing.Point(2, 2)
		Me.cmdProvider.Name = "cmdProvider"
		Me.cmdProvider.Size = New System.Drawing.Size(67, 21)
		Me.cmdProvider.TabIndex = 0
		Me.cmdProvider.Text = "Pr&ovider..."
		'
		'ctlGrid
		'
		Me.ctlGrid.Col = -2
		Me.ctlGrid.Location = New System.Drawing.Point(0, 55)
		Me.ctlGrid.Name = "ctlGrid"
		Me.ctlGrid.RowCount = 0
		Me.ctlGrid.Size = New System.Drawing.Size(509, 251)
		Me.ctlGrid.TabIndex = 1
		Me.ctlGrid.TopRow = -1
		'
		'objTimer
		'
		Me.objTimer.Interval = 1
		'
		'Encounters
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(470, 306)
		Me.Controls.Add(Me.ctlGrid)
		Me.Controls.Add(Me.pnlMain)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "Encounters"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Encounters"
		Me.pnlMain.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

#End Region

End Class
