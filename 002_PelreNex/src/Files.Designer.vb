Partial Class Files
	Inherits System.Windows.Forms.Form
	
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub
	
	Private components As System.ComponentModel.IContainer
	Friend WithEvents pnlMain As System.Windows.Forms.Panel
	Friend WithEvents ctlGrid As PelreNex.Grid
	Friend WithEvents cmdProvider As System.Windows.Forms.Button
	Friend WithEvents lblProvider As System.Windows.Forms.Label
	Friend WithEvents lblFrom As System.Windows.Forms.Label
	Friend WithEvents lblTo As System.Windows.Forms.Label
	Friend WithEvents dtpBegDate As HeroControl.DatePicker
	Friend WithEvents dtpEndDate As HeroControl.DatePicker
	Friend WithEvents cmdAdd As System.Windows.Forms.Button
	Friend WithEvents cmdCopy As System.Windows.Forms.Button
	Friend WithEvents cboType As System.Windows.Forms.ComboBox
	Friend WithEvents lblType As System.Windows.Forms.Label
	Friend WithEvents objTimer As System.Windows.Forms.Timer
	Friend WithEvents cmdMore As System.Windows.Forms.Button
	
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Files))
		Me.pnlMain = New System.Windows.Forms.Panel
		Me.cmdMore = New System.Windows.Forms.Button
		Me.cmdAdd = New System.Windows.Forms.Button
		Me.cmdCopy = New System.Windows.Forms.Button
		Me.cboType = New System.Windows.Forms.ComboBox
		Me.lblType = New System.Windows.Forms.Label
		Me.lblTo = New System.Windows.Forms.Label
		Me.dtpEndDate = New HeroControl.DatePicker
		Me.dtpBegDate = New HeroControl.DatePicker
		Me.lblFrom = New System.Windows.Forms.Label
		Me.lblProvider = New System.Windows.Forms.Label
		Me.cmdProvider = New System.Windows.Forms.Button
		Me.ctlGrid = New PelreNex.Grid
		Me.objTimer = New System.Windows.Forms.Timer(Me.components)
		Me.pnlMain.SuspendLayout()
		Me.SuspendLayout()
		'
		'pnlMain
		'
		Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.pnlMain.Controls.Add(Me.cmdMore)
		Me.pnlMain.Controls.Add(Me.cmdAdd)
		Me.pnlMain.Controls.Add(Me.cmdCopy)
		Me.pnlMain.Controls.Add(Me.cboType)
		Me.pnlMain.Controls.Add(Me.lblType)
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
		'cmdMore
		'
		Me.cmdMore.Enabled = False
		Me.cmdMore.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdMore.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdMore.Location = New System.Drawing.Point(239, 25)
		Me.cmdMore.Name = "cmdMore"
		Me.cmdMore.Size = New System.Drawing.Size(20, 20)
		Me.cmdMore.TabIndex = 10
		Me.cmdMore.Text = "+"
		'
		'cmdAdd
		'
		Me.cmdAdd.Enabled = False
		Me.cmdAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdAdd.Location = New System.Drawing.Point(407, 25)
		Me.cmdAdd.Name = "cmdAdd"
		Me.cmdAdd.Size = New System.Drawing.Size(57, 21)
		Me.cmdAdd.TabIndex = 9
		Me.cmdAdd.Text = "Add..."
		'
		'cmdCopy
		'
		Me.cmdCopy.Enabled = False
		Me.cmdCopy.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdCopy.Location = New System.Drawing.Point(346, 25)
		Me.cmdCopy.Name = "cmdCopy"
		Me.cmdCopy.Size = New System.Drawing.Size(57, 21)
		Me.cmdCopy.TabIndex = 8
		Me.cmdCopy.Text = "Copy..."
		'
		'cboType
		'
		Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboType.Items.AddRange(New Object() {"MRI", "MRO"})
		Me.cboType.Location = New System.Drawing.Point(293, 25)
		Me.cboType.Name = "cboType"
		Me.cboType.Size = New System.Drawing.Size(49, 21)
		Me.cboType.TabIndex = 7
		'
		'lblType
		'
		Me.lblType.Location = New System.Drawing.Point(261, 28)
		Me.lblType.Name = "lblType"
		Me.lblType.Size = New System.Drawing.Size(29, 14)
		Me.lblType.TabIndex = 6
		Me.lblType.Text = "Type"
		'
		'lblTo
		'
		Me.lblTo.Location = New System.Drawing.Point(128, 28)
		Me.lblTo.Name = "lblTo"
		Me.lblTo.Size = New System.Drawing.Size(20, 12)
		Me.lblTo.TabIndex = 4
		Me.lblTo.Text = "To"
		'
		'dtpEndDate
		'
		Me.dtpEndDate.Location = New System.Drawing.Point(151, 25)
		Me.dtpEndDate.Name = "dtpEndDate"
		Me.dtpEndDate.Size = New System.Drawing.Size(83, 20)
		Me.dtpEndDate.TabIndex = 5
		Me.dtpEndDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
		'
		'dtpBegDate
		'
		Me.dtpBegDate.Location = New System.Drawing.Point(41, 25)
		Me.dtpBegDate.Name = "dtpBegDate"
		Me.dtpBegDate.Size = New System.Drawing.Size(83, 20)
		Me.dtpBegDate.TabIndex = 3
		Me.dtpBegDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
		'
		'lblFrom
		'
		Me.lblFrom.Location = New System.Drawing.Point(8, 28)
		Me.lblFrom.Name = "lblFrom"
		Me.lblFrom.Size = New System.Drawing.Size(36, 18)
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
		'Files
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(470, 306)
		Me.Controls.Add(Me.ctlGrid)
		Me.Controls.Add(Me.pnlMain)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "Files"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Files"
		Me.pnlMain.ResumeLayout(False)
		Me.ResumeLayout(False)
		
	End Sub
	
End Class
