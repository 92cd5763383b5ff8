<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindReport
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.grpFind = New System.Windows.Forms.GroupBox()
		Me.chkLetterhead = New System.Windows.Forms.CheckBox()
		Me.dtpEndTime = New System.Windows.Forms.DateTimePicker()
		Me.dtpBegTime = New System.Windows.Forms.DateTimePicker()
		Me.cmdQuery = New System.Windows.Forms.Button()
		Me.dtpEndDate = New HeroControl.DatePicker()
		Me.lblTo = New System.Windows.Forms.Label()
		Me.dtpBegDate = New HeroControl.DatePicker()
		Me.lblFrom = New System.Windows.Forms.Label()
		Me.txtContext = New System.Windows.Forms.TextBox()
		Me.txtDescription = New System.Windows.Forms.TextBox()
		Me.txtName = New System.Windows.Forms.TextBox()
		Me.lblContext = New System.Windows.Forms.Label()
		Me.lblDescription = New System.Windows.Forms.Label()
		Me.lblName = New System.Windows.Forms.Label()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdFind = New System.Windows.Forms.Button()
		Me.ctlGrid = New PelreNex.Grid()
		Me.objTimer = New System.Windows.Forms.Timer(Me.components)
		Me.cmdClear = New System.Windows.Forms.Button()
		Me.cmdNew = New System.Windows.Forms.Button()
		Me.cmdPrinter = New System.Windows.Forms.Button()
		Me.grpFind.SuspendLayout()
		Me.SuspendLayout()
		'
		'grpFind
		'
		Me.grpFind.Controls.Add(Me.cmdPrinter)
		Me.grpFind.Controls.Add(Me.chkLetterhead)
		Me.grpFind.Controls.Add(Me.dtpEndTime)
		Me.grpFind.Controls.Add(Me.dtpBegTime)
		Me.grpFind.Controls.Add(Me.cmdQuery)
		Me.grpFind.Controls.Add(Me.dtpEndDate)
		Me.grpFind.Controls.Add(Me.lblTo)
		Me.grpFind.Controls.Add(Me.dtpBegDate)
		Me.grpFind.Controls.Add(Me.lblFrom)
		Me.grpFind.Controls.Add(Me.txtContext)
		Me.grpFind.Controls.Add(Me.txtDescription)
		Me.grpFind.Controls.Add(Me.txtName)
		Me.grpFind.Controls.Add(Me.lblContext)
		Me.grpFind.Controls.Add(Me.lblDescription)
		Me.grpFind.Controls.Add(Me.lblName)
		Me.grpFind.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.grpFind.Location = New System.Drawing.Point(4, 0)
		Me.grpFind.Name = "grpFind"
		Me.grpFind.Size = New System.Drawing.Size(266, 87)
		Me.grpFind.TabIndex = 0
		Me.grpFind.TabStop = False
		Me.grpFind.Text = "Criteria"
		'
		'chkLetterhead
		'
		Me.chkLetterhead.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkLetterhead.Location = New System.Drawing.Point(98, 64)
		Me.chkLetterhead.Name = "chkLetterhead"
		Me.chkLetterhead.Size = New System.Drawing.Size(80, 16)
		Me.chkLetterhead.TabIndex = 15
		Me.chkLetterhead.Text = "Letterhead"
		Me.chkLetterhead.Visible = False
		'
		'dtpEndTime
		'
		Me.dtpEndTime.CustomFormat = "hh:mm tt"
		Me.dtpEndTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
		Me.dtpEndTime.Location = New System.Drawing.Point(176, 36)
		Me.dtpEndTime.Name = "dtpEndTime"
		Me.dtpEndTime.ShowUpDown = True
		Me.dtpEndTime.Size = New System.Drawing.Size(71, 20)
		Me.dtpEndTime.TabIndex = 14
		Me.dtpEndTime.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
		Me.dtpEndTime.Visible = False
		'
		'dtpBegTime
		'
		Me.dtpBegTime.CustomFormat = "hh:mm tt"
		Me.dtpBegTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
		Me.dtpBegTime.Location = New System.Drawing.Point(66, 36)
		Me.dtpBegTime.Name = "dtpBegTime"
		Me.dtpBegTime.ShowUpDown = True
		Me.dtpBegTime.Size = New System.Drawing.Size(71, 20)
		Me.dtpBegTime.TabIndex = 13
		Me.dtpBegTime.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
		Me.dtpBegTime.Visible = False
		'
		'cmdQuery
		'
		Me.cmdQuery.Enabled = False
		Me.cmdQuery.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdQuery.Location = New System.Drawing.Point(6, 61)
		Me.cmdQuery.Name = "cmdQuery"
		Me.cmdQuery.Size = New System.Drawing.Size(85, 20)
		Me.cmdQuery.TabIndex = 11
		Me.cmdQuery.Text = "Query..."
		Me.cmdQuery.Visible = False
		'
		'dtpEndDate
		'
		Me.dtpEndDate.Enabled = False
		Me.dtpEndDate.Location = New System.Drawing.Point(176, 12)
		Me.dtpEndDate.Name = "dtpEndDate"
		Me.dtpEndDate.Size = New System.Drawing.Size(83, 21)
		Me.dtpEndDate.TabIndex = 10
		Me.dtpEndDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
		Me.dtpEndDate.Visible = False
		'
		'lblTo
		'
		Me.lblTo.Enabled = False
		Me.lblTo.Location = New System.Drawing.Point(154, 16)
		Me.lblTo.Name = "lblTo"
		Me.lblTo.Size = New System.Drawing.Size(17, 13)
		Me.lblTo.TabIndex = 9
		Me.lblTo.Text = "To"
		Me.lblTo.Visible = False
		'
		'dtpBegDate
		'
		Me.dtpBegDate.Enabled = False
		Me.dtpBegDate.Location = New System.Drawing.Point(66, 12)
		Me.dtpBegDate.Name = "dtpBegDate"
		Me.dtpBegDate.Size = New System.Drawing.Size(83, 21)
		Me.dtpBegDate.TabIndex = 8
		Me.dtpBegDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
		Me.dtpBegDate.Visible = False
		'
		'lblFrom
		'
		Me.lblFrom.Enabled = False
		Me.lblFrom.Location = New System.Drawing.Point(6, 16)
		Me.lblFrom.Name = "lblFrom"
		Me.lblFrom.Size = New System.Drawing.Size(32, 13)
		Me.lblFrom.TabIndex = 7
		Me.lblFrom.Text = "From"
		Me.lblFrom.Visible = False
		'
		'txtContext
		'
		Me.txtContext.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
		Me.txtContext.Location = New System.Drawing.Point(66, 60)
		Me.txtContext.MaxLength = 12
		Me.txtContext.Name = "txtContext"
		Me.txtContext.Size = New System.Drawing.Size(92, 20)
		Me.txtContext.TabIndex = 5
		Me.txtContext.Text = ""
		'
		'txtDescription
		'
		Me.txtDescription.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
		Me.txtDescription.Location = New System.Drawing.Point(66, 36)
		Me.txtDescription.MaxLength = 25
		Me.txtDescription.Name = "txtDescription"
		Me.txtDescription.Size = New System.Drawing.Size(193, 20)
		Me.txtDescription.TabIndex = 3
		Me.txtDescription.Text = ""
		'
		'txtName
		'
		Me.txtName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
		Me.txtName.Location = New System.Drawing.Point(66, 12)
		Me.txtName.MaxLength = 35
		Me.txtName.Name = "txtName"
		Me.txtName.Size = New System.Drawing.Size(130, 20)
		Me.txtName.TabIndex = 1
		Me.txtName.Text = ""
		'
		'lblContext
		'
		Me.lblContext.Location = New System.Drawing.Point(6, 63)
		Me.lblContext.Name = "lblContext"
		Me.lblContext.Size = New System.Drawing.Size(58, 13)
		Me.lblContext.TabIndex = 4
		Me.lblContext.Text = "Context"
		'
		'lblDescription
		'
		Me.lblDescription.Location = New System.Drawing.Point(6, 39)
		Me.lblDescription.Name = "lblDescription"
		Me.lblDescription.Size = New System.Drawing.Size(69, 15)
		Me.lblDescription.TabIndex = 2
		Me.lblDescription.Text = "Description"
		'
		'lblName
		'
		Me.lblName.Location = New System.Drawing.Point(6, 16)
		Me.lblName.Name = "lblName"
		Me.lblName.Size = New System.Drawing.Size(37, 16)
		Me.lblName.TabIndex = 0
		Me.lblName.Text = "N&ame"
		'
		'cmdOK
		'
		Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdOK.Location = New System.Drawing.Point(275, 5)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(99, 23)
		Me.cmdOK.TabIndex = 7
		Me.cmdOK.Text = "OK"
		'
		'cmdCancel
		'
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdCancel.Location = New System.Drawing.Point(327, 34)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(47, 23)
		Me.cmdCancel.TabIndex = 9
		Me.cmdCancel.Text = "Cancel"
		'
		'cmdFind
		'
		Me.cmdFind.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdFind.Location = New System.Drawing.Point(327, 64)
		Me.cmdFind.Name = "cmdFind"
		Me.cmdFind.Size = New System.Drawing.Size(47, 23)
		Me.cmdFind.TabIndex = 11
		Me.cmdFind.Text = "&Find"
		'
		'ctlGrid
		'
		Me.ctlGrid.Col = -2
		Me.ctlGrid.Location = New System.Drawing.Point(2, 90)
		Me.ctlGrid.Name = "ctlGrid"
		Me.ctlGrid.Row = 0
		Me.ctlGrid.RowCount = 0
		Me.ctlGrid.Size = New System.Drawing.Size(374, 242)
		Me.ctlGrid.TabIndex = 6
		'
		'objTimer
		'
		Me.objTimer.Interval = 1
		'
		'cmdClear
		'
		Me.cmdClear.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdClear.Location = New System.Drawing.Point(275, 64)
		Me.cmdClear.Name = "cmdClear"
		Me.cmdClear.Size = New System.Drawing.Size(47, 23)
		Me.cmdClear.TabIndex = 10
		Me.cmdClear.Text = "&Clear"
		'
		'cmdNew
		'
		Me.cmdNew.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdNew.Location = New System.Drawing.Point(275, 34)
		Me.cmdNew.Name = "cmdNew"
		Me.cmdNew.Size = New System.Drawing.Size(47, 23)
		Me.cmdNew.TabIndex = 8
		Me.cmdNew.Text = "&New"
		'
		'cmdPrinter
		'
		Me.cmdPrinter.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdPrinter.Location = New System.Drawing.Point(174, 61)
		Me.cmdPrinter.Name = "cmdPrinter"
		Me.cmdPrinter.Size = New System.Drawing.Size(85, 20)
		Me.cmdPrinter.TabIndex = 16
		Me.cmdPrinter.Text = "Printer..."
		Me.cmdPrinter.Visible = False
		'
		'FindReport
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(378, 335)
		Me.Controls.Add(Me.cmdNew)
		Me.Controls.Add(Me.cmdClear)
		Me.Controls.Add(Me.ctlGrid)
		Me.Controls.Add(Me.cmdFind)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.grpFind)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FindReport"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Find Report"
		Me.grpFind.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

#End Region

	Friend WithEvents grpFind As System.Windows.Forms.GroupBox
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents cmdFind As System.Windows.Forms.Button
	Friend WithEvents ctlGrid As PelreNex.Grid
	Friend WithEvents objTimer As System.Windows.Forms.Timer
	Friend WithEvents cmdClear As System.Windows.Forms.Button
	Friend WithEvents cmdNew As System.Windows.Forms.Button
	Friend WithEvents txtContext As System.Windows.Forms.TextBox
	Friend WithEvents txtDescription As System.Windows.Forms.TextBox
	Friend WithEvents txtName As System.Windows.Forms.TextBox
	Friend WithEvents lblContext As System.Windows.Forms.Label
	Friend WithEvents lblDescription As System.Windows.Forms.Label
	Friend WithEvents lblName As System.Windows.Forms.Label
	Friend WithEvents lblFrom As System.Windows.Forms.Label
	Friend WithEvents dtpBegDate As HeroControl.DatePicker
	Friend WithEvents lblTo As System.Windows.Forms.Label
	Friend WithEvents dtpEndDate As HeroControl.DatePicker
	Friend WithEvents dtpBegTime As System.Windows.Forms.DateTimePicker
	Friend WithEvents dtpEndTime As System.Windows.Forms.DateTimePicker
	Friend WithEvents cmdQuery As System.Windows.Forms.Button
	Friend WithEvents chkLetterhead As System.Windows.Forms.CheckBox
	Friend WithEvents cmdPrinter As System.Windows.Forms.Button

End Class
