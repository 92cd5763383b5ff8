Option Strict Off
Option Explicit On
Partial Class FindSchedule
    Inherits System.Windows.Forms.Form

    Friend WithEvents grpFind As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdFind As System.Windows.Forms.Button
    Friend WithEvents ctlGrid As Grid
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdProvider As System.Windows.Forms.Button
    Friend WithEvents lblProvider As System.Windows.Forms.Label
    Friend WithEvents dtpBegDate As HeroControl.DatePicker
    Friend WithEvents dtpEndDate As HeroControl.DatePicker
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblDuration As System.Windows.Forms.Label
    Friend WithEvents txtDuration As System.Windows.Forms.TextBox
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents txtType As System.Windows.Forms.TextBox
    Friend WithEvents objTimer As System.Windows.Forms.Timer
    Friend WithEvents dtpBegTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEndTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents cboDay As System.Windows.Forms.ComboBox
    
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.grpFind = New System.Windows.Forms.GroupBox
        Me.dtpEndTime = New System.Windows.Forms.DateTimePicker
        Me.dtpBegTime = New System.Windows.Forms.DateTimePicker
        Me.cboDay = New System.Windows.Forms.ComboBox
        Me.txtType = New System.Windows.Forms.TextBox
        Me.lblType = New System.Windows.Forms.Label
        Me.txtDuration = New System.Windows.Forms.TextBox
        Me.lblDuration = New System.Windows.Forms.Label
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.dtpEndDate = New HeroControl.DatePicker
        Me.dtpBegDate = New HeroControl.DatePicker
        Me.lblProvider = New System.Windows.Forms.Label
        Me.cmdProvider = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdFind = New System.Windows.Forms.Button
        Me.ctlGrid = New Grid
        Me.cmdClear = New System.Windows.Forms.Button
        Me.objTimer = New System.Windows.Forms.Timer(Me.components)
        Me.grpFind.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpFind
        '
        Me.grpFind.Controls.Add(Me.dtpEndTime)
        Me.grpFind.Controls.Add(Me.dtpBegTime)
        Me.grpFind.Controls.Add(Me.cboDay)
        Me.grpFind.Controls.Add(Me.txtType)
        Me.grpFind.Controls.Add(Me.lblType)
        Me.grpFind.Controls.Add(Me.txtDuration)
        Me.grpFind.Controls.Add(Me.lblDuration)
        Me.grpFind.Controls.Add(Me.lblTo)
        Me.grpFind.Controls.Add(Me.lblFrom)
        Me.grpFind.Controls.Add(Me.dtpEndDate)
        Me.grpFind.Controls.Add(Me.dtpBegDate)
        Me.grpFind.Controls.Add(Me.lblProvider)
        Me.grpFind.Controls.Add(Me.cmdProvider)
        Me.grpFind.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpFind.Location = New System.Drawing.Point(4, 0)
        Me.grpFind.Name = "grpFind"
        Me.grpFind.Size = New System.Drawing.Size(270, 114)
        Me.grpFind.TabIndex = 0
        Me.grpFind.TabStop = False
        Me.grpFind.Text = "Criteria"
        '
        'dtpEndTime
        '
        Me.dtpEndTime.CustomFormat = "hh:mm tt"
        Me.dtpEndTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpEndTime.Location = New System.Drawing.Point(181, 86)
        Me.dtpEndTime.Name = "dtpEndTime"
        Me.dtpEndTime.ShowUpDown = True
        Me.dtpEndTime.Size = New System.Drawing.Size(71, 20)
        Me.dtpEndTime.TabIndex = 13
        Me.dtpEndTime.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'dtpBegTime
        '
        Me.dtpBegTime.CustomFormat = "hh:mm tt"
        Me.dtpBegTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpBegTime.Location = New System.Drawing.Point(76, 86)
        Me.dtpBegTime.Name = "dtpBegTime"
        Me.dtpBegTime.ShowUpDown = True
        Me.dtpBegTime.Size = New System.Drawing.Size(71, 20)
        Me.dtpBegTime.TabIndex = 12
        Me.dtpBegTime.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'cboDay
        '
        Me.cboDay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDay.Items.AddRange(New Object() {"Any", "Sun", "Mon", "Tue", "Wed", "Thu", "Fri", "Sat"})
        Me.cboDay.Location = New System.Drawing.Point(7, 86)
        Me.cboDay.Name = "cboDay"
        Me.cboDay.Size = New System.Drawing.Size(54, 21)
        Me.cboDay.TabIndex = 11
        '
        'txtType
        '
        Me.txtType.Location = New System.Drawing.Point(136, 37)
        Me.txtType.Name = "txtType"
        Me.txtType.Size = New System.Drawing.Size(128, 20)
        Me.txtType.TabIndex = 5
        Me.txtType.Text = ""
        '
        'lblType
        '
        Me.lblType.Location = New System.Drawing.Point(104, 40)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(32, 15)
        Me.lblType.TabIndex = 4
        Me.lblType.Text = "Type"
        '
        'txtDuration
        '
        Me.txtDuration.Location = New System.Drawing.Point(76, 37)
        Me.txtDuration.Name = "txtDuration"
        Me.txtDuration.Size = New System.Drawing.Size(27, 20)
        Me.txtDuration.TabIndex = 3
        Me.txtDuration.Text = ""
        '
        'lblDuration
        '
        Me.lblDuration.Location = New System.Drawing.Point(12, 42)
        Me.lblDuration.Name = "lblDuration"
        Me.lblDuration.Size = New System.Drawing.Size(52, 18)
        Me.lblDuration.TabIndex = 2
        Me.lblDuration.Text = "Duration"
        '
        'lblTo
        '
        Me.lblTo.Location = New System.Drawing.Point(160, 64)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(17, 13)
        Me.lblTo.TabIndex = 8
        Me.lblTo.Text = "To"
        '
        'lblFrom
        '
        Me.lblFrom.Location = New System.Drawing.Point(12, 66)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(32, 13)
        Me.lblFrom.TabIndex = 6
        Me.lblFrom.Text = "From"
        '
        'dtpEndDate
        '
        Me.dtpEndDate.Location = New System.Drawing.Point(181, 62)
        Me.dtpEndDate.Name = "dtpEndDate"
        Me.dtpEndDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpEndDate.TabIndex = 9
        Me.dtpEndDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'dtpBegDate
        '
        Me.dtpBegDate.Location = New System.Drawing.Point(76, 62)
        Me.dtpBegDate.Name = "dtpBegDate"
        Me.dtpBegDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpBegDate.TabIndex = 7
        Me.dtpBegDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblProvider
        '
        Me.lblProvider.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProvider.Location = New System.Drawing.Point(76, 15)
        Me.lblProvider.Name = "lblProvider"
        Me.lblProvider.Size = New System.Drawing.Size(188, 17)
        Me.lblProvider.TabIndex = 1
        '
        'cmdProvider
        '
        Me.cmdProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdProvider.Location = New System.Drawing.Point(6, 14)
        Me.cmdProvider.Name = "cmdProvider"
        Me.cmdProvider.Size = New System.Drawing.Size(65, 21)
        Me.cmdProvider.TabIndex = 0
        Me.cmdProvider.Text = "Pr&ovider..."
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(278, 5)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(96, 23)
        Me.cmdOK.TabIndex = 11
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(278, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(96, 23)
        Me.cmdCancel.TabIndex = 12
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdFind
        '
        Me.cmdFind.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdFind.Location = New System.Drawing.Point(329, 64)
        Me.cmdFind.Name = "cmdFind"
        Me.cmdFind.Size = New System.Drawing.Size(45, 23)
        Me.cmdFind.TabIndex = 14
        Me.cmdFind.Text = "&Find"
        '
        'ctlGrid
        '
        Me.ctlGrid.Col = -2
        Me.ctlGrid.Location = New System.Drawing.Point(2, 117)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.Row = 0
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(374, 215)
        Me.ctlGrid.TabIndex = 10
        '
        'cmdClear
        '
        Me.cmdClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClear.Location = New System.Drawing.Point(278, 64)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(45, 23)
        Me.cmdClear.TabIndex = 13
        Me.cmdClear.Text = "&Clear"
        '
        'objTimer
        '
        Me.objTimer.Interval = 1
        '
        'FindSchedule
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(379, 335)
        Me.Controls.Add(Me.cmdClear)
        Me.Controls.Add(Me.ctlGrid)
        Me.Controls.Add(Me.cmdFind)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.grpFind)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FindSchedule"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Find Schedule"
        Me.grpFind.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
