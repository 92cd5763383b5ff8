Partial Class FindAppointment

#Region " Windows Form Designer generated code "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents grpFind As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdFind As System.Windows.Forms.Button
    Friend WithEvents ctlGrid As Grid
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdPatient As System.Windows.Forms.Button
    Friend WithEvents cmdProvider As System.Windows.Forms.Button
    Friend WithEvents lblPatient As System.Windows.Forms.Label
    Friend WithEvents lblProvider As System.Windows.Forms.Label
    Friend WithEvents dtpBegDate As HeroControl.DatePicker
    Friend WithEvents dtpEndDate As HeroControl.DatePicker
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents objTimer As System.Windows.Forms.Timer
    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.grpFind = New System.Windows.Forms.GroupBox
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.dtpEndDate = New HeroControl.DatePicker
        Me.dtpBegDate = New HeroControl.DatePicker
        Me.lblProvider = New System.Windows.Forms.Label
        Me.lblPatient = New System.Windows.Forms.Label
        Me.cmdProvider = New System.Windows.Forms.Button
        Me.cmdPatient = New System.Windows.Forms.Button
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
        Me.grpFind.Controls.Add(Me.lblTo)
        Me.grpFind.Controls.Add(Me.lblFrom)
        Me.grpFind.Controls.Add(Me.dtpEndDate)
        Me.grpFind.Controls.Add(Me.dtpBegDate)
        Me.grpFind.Controls.Add(Me.lblProvider)
        Me.grpFind.Controls.Add(Me.lblPatient)
        Me.grpFind.Controls.Add(Me.cmdProvider)
        Me.grpFind.Controls.Add(Me.cmdPatient)
        Me.grpFind.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpFind.Location = New System.Drawing.Point(4, 0)
        Me.grpFind.Name = "grpFind"
        Me.grpFind.Size = New System.Drawing.Size(270, 88)
        Me.grpFind.TabIndex = 0
        Me.grpFind.TabStop = False
        Me.grpFind.Text = "Criteria"
        '
        'lblTo
        '
        Me.lblTo.Location = New System.Drawing.Point(162, 64)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(17, 13)
        Me.lblTo.TabIndex = 7
        Me.lblTo.Text = "To"
        '
        'lblFrom
        '
        Me.lblFrom.Location = New System.Drawing.Point(14, 66)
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
        Me.dtpEndDate.TabIndex = 5
        Me.dtpEndDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'dtpBegDate
        '
        Me.dtpBegDate.Location = New System.Drawing.Point(76, 62)
        Me.dtpBegDate.Name = "dtpBegDate"
        Me.dtpBegDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpBegDate.TabIndex = 4
        Me.dtpBegDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblProvider
        '
        Me.lblProvider.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProvider.Location = New System.Drawing.Point(76, 39)
        Me.lblProvider.Name = "lblProvider"
        Me.lblProvider.Size = New System.Drawing.Size(187, 17)
        Me.lblProvider.TabIndex = 3
        '
        'lblPatient
        '
        Me.lblPatient.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPatient.Location = New System.Drawing.Point(76, 15)
        Me.lblPatient.Name = "lblPatient"
        Me.lblPatient.Size = New System.Drawing.Size(187, 17)
        Me.lblPatient.TabIndex = 1
        '
        'cmdProvider
        '
        Me.cmdProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdProvider.Location = New System.Drawing.Point(6, 37)
        Me.cmdProvider.Name = "cmdProvider"
        Me.cmdProvider.Size = New System.Drawing.Size(65, 21)
        Me.cmdProvider.TabIndex = 2
        Me.cmdProvider.Text = "Pr&ovider..."
        '
        'cmdPatient
        '
        Me.cmdPatient.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPatient.Location = New System.Drawing.Point(6, 14)
        Me.cmdPatient.Name = "cmdPatient"
        Me.cmdPatient.Size = New System.Drawing.Size(65, 21)
        Me.cmdPatient.TabIndex = 0
        Me.cmdPatient.Text = "&Patient..."
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(278, 5)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(96, 23)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(278, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(96, 23)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdFind
        '
        Me.cmdFind.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdFind.Location = New System.Drawing.Point(329, 64)
        Me.cmdFind.Name = "cmdFind"
        Me.cmdFind.Size = New System.Drawing.Size(45, 23)
        Me.cmdFind.TabIndex = 10
        Me.cmdFind.Text = "&Find"
        '
        'ctlGrid
        '
        Me.ctlGrid.Col = -2
        Me.ctlGrid.Location = New System.Drawing.Point(2, 90)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.Row(False) = 0
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(374, 242)
        Me.ctlGrid.TabIndex = 6
        '
        'cmdClear
        '
        Me.cmdClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClear.Location = New System.Drawing.Point(278, 64)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(45, 23)
        Me.cmdClear.TabIndex = 9
        Me.cmdClear.Text = "&Clear"
        '
        'objTimer
        '
        Me.objTimer.Interval = 1
        '
        'FindAppointment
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
        Me.Name = "FindAppointment"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Find Appointment"
        Me.grpFind.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
