Partial Class Recalls
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents ctlGrid As Grid
	Friend WithEvents cmdProvider As System.Windows.Forms.Button
	Friend WithEvents lblProvider As System.Windows.Forms.Label
	Friend WithEvents objTimer As System.Windows.Forms.Timer
	Friend WithEvents cboStatus As System.Windows.Forms.ComboBox
	Friend WithEvents lblType As System.Windows.Forms.Label
	Friend WithEvents lblStatus As System.Windows.Forms.Label
	Friend WithEvents dtpBegDate As HeroControl.DatePicker
	Friend WithEvents lblTo As System.Windows.Forms.Label
	Friend WithEvents dtpEndDate As HeroControl.DatePicker
	Friend WithEvents lblFrom As System.Windows.Forms.Label
	Friend WithEvents cmdAutoGenerate As System.Windows.Forms.Button
	Friend WithEvents cmdAutoBill As System.Windows.Forms.Button
	Friend WithEvents cmdLetter2Sent As System.Windows.Forms.Button
	Friend WithEvents cmdLetter1Sent As System.Windows.Forms.Button
	Friend WithEvents txtType As System.Windows.Forms.TextBox
	'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Recalls))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.txtType = New System.Windows.Forms.TextBox()
        Me.cmdAutoBill = New System.Windows.Forms.Button()
        Me.cmdLetter2Sent = New System.Windows.Forms.Button()
        Me.cmdLetter1Sent = New System.Windows.Forms.Button()
        Me.cmdAutoGenerate = New System.Windows.Forms.Button()
        Me.dtpEndDate = New HeroControl.DatePicker()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.dtpBegDate = New HeroControl.DatePicker()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.lblType = New System.Windows.Forms.Label()
        Me.cboStatus = New System.Windows.Forms.ComboBox()
        Me.lblStatus = New System.Windows.Forms.Label()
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
        Me.pnlMain.Controls.Add(Me.txtType)
        Me.pnlMain.Controls.Add(Me.cmdAutoBill)
        Me.pnlMain.Controls.Add(Me.cmdLetter2Sent)
        Me.pnlMain.Controls.Add(Me.cmdLetter1Sent)
        Me.pnlMain.Controls.Add(Me.cmdAutoGenerate)
        Me.pnlMain.Controls.Add(Me.dtpEndDate)
        Me.pnlMain.Controls.Add(Me.lblTo)
        Me.pnlMain.Controls.Add(Me.dtpBegDate)
        Me.pnlMain.Controls.Add(Me.lblFrom)
        Me.pnlMain.Controls.Add(Me.lblType)
        Me.pnlMain.Controls.Add(Me.cboStatus)
        Me.pnlMain.Controls.Add(Me.lblStatus)
        Me.pnlMain.Controls.Add(Me.lblProvider)
        Me.pnlMain.Controls.Add(Me.cmdProvider)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(470, 75)
        Me.pnlMain.TabIndex = 0
        '
        'txtType
        '
        Me.txtType.Location = New System.Drawing.Point(415, 25)
        Me.txtType.Name = "txtType"
        Me.txtType.Size = New System.Drawing.Size(48, 20)
        Me.txtType.TabIndex = 9
        '
        'cmdAutoBill
        '
        Me.cmdAutoBill.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAutoBill.Location = New System.Drawing.Point(351, 48)
        Me.cmdAutoBill.Name = "cmdAutoBill"
        Me.cmdAutoBill.Size = New System.Drawing.Size(113, 21)
        Me.cmdAutoBill.TabIndex = 13
        Me.cmdAutoBill.Text = "Auto-bill..."
        '
        'cmdLetter2Sent
        '
        Me.cmdLetter2Sent.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdLetter2Sent.Location = New System.Drawing.Point(235, 48)
        Me.cmdLetter2Sent.Name = "cmdLetter2Sent"
        Me.cmdLetter2Sent.Size = New System.Drawing.Size(113, 21)
        Me.cmdLetter2Sent.TabIndex = 12
        Me.cmdLetter2Sent.Text = "Letter 2 Sent..."
        '
        'cmdLetter1Sent
        '
        Me.cmdLetter1Sent.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdLetter1Sent.Location = New System.Drawing.Point(118, 48)
        Me.cmdLetter1Sent.Name = "cmdLetter1Sent"
        Me.cmdLetter1Sent.Size = New System.Drawing.Size(113, 21)
        Me.cmdLetter1Sent.TabIndex = 11
        Me.cmdLetter1Sent.Text = "Letter 1 Sent..."
        '
        'cmdAutoGenerate
        '
        Me.cmdAutoGenerate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAutoGenerate.Location = New System.Drawing.Point(2, 48)
        Me.cmdAutoGenerate.Name = "cmdAutoGenerate"
        Me.cmdAutoGenerate.Size = New System.Drawing.Size(113, 21)
        Me.cmdAutoGenerate.TabIndex = 10
        Me.cmdAutoGenerate.Text = "Auto-generate..."
        '
        'dtpEndDate
        '
        Me.dtpEndDate.Location = New System.Drawing.Point(178, 25)
        Me.dtpEndDate.Name = "dtpEndDate"
        Me.dtpEndDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpEndDate.TabIndex = 5
        Me.dtpEndDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblTo
        '
        Me.lblTo.Location = New System.Drawing.Point(158, 28)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(20, 12)
        Me.lblTo.TabIndex = 4
        Me.lblTo.Text = "To"
        '
        'dtpBegDate
        '
        Me.dtpBegDate.Location = New System.Drawing.Point(73, 25)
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
        'lblType
        '
        Me.lblType.Location = New System.Drawing.Point(386, 28)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(30, 16)
        Me.lblType.TabIndex = 8
        Me.lblType.Text = "Type"
        '
        'cboStatus
        '
        Me.cboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStatus.Items.AddRange(New Object() {"Letter1 ToDo", "Letter1 Sent", "Letter2 ToDo", "Letter2 Sent", "Phone ToDo", "Phone Done", "Billable", "Archive"})
        Me.cboStatus.Location = New System.Drawing.Point(297, 25)
        Me.cboStatus.Name = "cboStatus"
        Me.cboStatus.Size = New System.Drawing.Size(89, 21)
        Me.cboStatus.TabIndex = 7
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(261, 28)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(36, 11)
        Me.lblStatus.TabIndex = 6
        Me.lblStatus.Text = "Status"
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
        Me.ctlGrid.Location = New System.Drawing.Point(0, 78)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(509, 293)
        Me.ctlGrid.TabIndex = 1
        Me.ctlGrid.TopRow = -1
        '
        'objTimer
        '
        Me.objTimer.Interval = 1
        '
        'Recalls
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(470, 306)
        Me.Controls.Add(Me.ctlGrid)
        Me.Controls.Add(Me.pnlMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Recalls"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Recalls"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
