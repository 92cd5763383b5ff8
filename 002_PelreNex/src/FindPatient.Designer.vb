Partial Class FindPatient
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents grpFind As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdFind As System.Windows.Forms.Button
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents lblHealthNo As System.Windows.Forms.Label
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents txtHealthNo As System.Windows.Forms.TextBox
    Friend WithEvents ctlGrid As Grid
    Friend WithEvents objTimer As System.Windows.Forms.Timer
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdNew As System.Windows.Forms.Button
    Friend WithEvents lblChartNo As System.Windows.Forms.Label
    Friend WithEvents txtArea As System.Windows.Forms.TextBox
    Friend WithEvents txtChartNo As System.Windows.Forms.TextBox
    Friend WithEvents lblPhoneNo As System.Windows.Forms.Label
    Friend WithEvents txtPrefix As System.Windows.Forms.TextBox
    Friend WithEvents txtSuffix As System.Windows.Forms.TextBox
    Friend WithEvents objTimerHealthNo As System.Windows.Forms.Timer
    Friend WithEvents objTimerChartNo As System.Windows.Forms.Timer
    Friend WithEvents objTimerPhoneNo As System.Windows.Forms.Timer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.grpFind = New System.Windows.Forms.GroupBox
        Me.txtSuffix = New System.Windows.Forms.TextBox
        Me.txtPrefix = New System.Windows.Forms.TextBox
        Me.txtArea = New System.Windows.Forms.TextBox
        Me.lblPhoneNo = New System.Windows.Forms.Label
        Me.txtChartNo = New System.Windows.Forms.TextBox
        Me.lblChartNo = New System.Windows.Forms.Label
        Me.txtHealthNo = New System.Windows.Forms.TextBox
        Me.txtFirstName = New System.Windows.Forms.TextBox
        Me.txtLastName = New System.Windows.Forms.TextBox
        Me.lblHealthNo = New System.Windows.Forms.Label
        Me.lblFirstName = New System.Windows.Forms.Label
        Me.lblLastName = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdFind = New System.Windows.Forms.Button
        Me.ctlGrid = New PelreNex.Grid
        Me.objTimer = New System.Windows.Forms.Timer(Me.components)
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdNew = New System.Windows.Forms.Button
        Me.objTimerHealthNo = New System.Windows.Forms.Timer(Me.components)
        Me.objTimerChartNo = New System.Windows.Forms.Timer(Me.components)
        Me.objTimerPhoneNo = New System.Windows.Forms.Timer(Me.components)
        Me.grpFind.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpFind
        '
        Me.grpFind.Controls.Add(Me.txtSuffix)
        Me.grpFind.Controls.Add(Me.txtPrefix)
        Me.grpFind.Controls.Add(Me.txtArea)
        Me.grpFind.Controls.Add(Me.lblPhoneNo)
        Me.grpFind.Controls.Add(Me.txtChartNo)
        Me.grpFind.Controls.Add(Me.lblChartNo)
        Me.grpFind.Controls.Add(Me.txtHealthNo)
        Me.grpFind.Controls.Add(Me.txtFirstName)
        Me.grpFind.Controls.Add(Me.txtLastName)
        Me.grpFind.Controls.Add(Me.lblHealthNo)
        Me.grpFind.Controls.Add(Me.lblFirstName)
        Me.grpFind.Controls.Add(Me.lblLastName)
        Me.grpFind.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpFind.Location = New System.Drawing.Point(4, 0)
        Me.grpFind.Name = "grpFind"
        Me.grpFind.Size = New System.Drawing.Size(266, 110)
        Me.grpFind.TabIndex = 0
        Me.grpFind.TabStop = False
        Me.grpFind.Text = "Criteria"
        '
        'txtSuffix
        '
        Me.txtSuffix.Location = New System.Drawing.Point(124, 84)
        Me.txtSuffix.MaxLength = 4
        Me.txtSuffix.Name = "txtSuffix"
        Me.txtSuffix.Size = New System.Drawing.Size(32, 20)
        Me.txtSuffix.TabIndex = 11
        '
        'txtPrefix
        '
        Me.txtPrefix.Location = New System.Drawing.Point(95, 84)
        Me.txtPrefix.MaxLength = 3
        Me.txtPrefix.Name = "txtPrefix"
        Me.txtPrefix.Size = New System.Drawing.Size(25, 20)
        Me.txtPrefix.TabIndex = 10
        '
        'txtArea
        '
        Me.txtArea.Location = New System.Drawing.Point(66, 84)
        Me.txtArea.MaxLength = 3
        Me.txtArea.Name = "txtArea"
        Me.txtArea.Size = New System.Drawing.Size(25, 20)
        Me.txtArea.TabIndex = 9
        '
        'lblPhoneNo
        '
        Me.lblPhoneNo.Location = New System.Drawing.Point(6, 88)
        Me.lblPhoneNo.Name = "lblPhoneNo"
        Me.lblPhoneNo.Size = New System.Drawing.Size(46, 14)
        Me.lblPhoneNo.TabIndex = 8
        Me.lblPhoneNo.Text = "Phone #"
        '
        'txtChartNo
        '
        Me.txtChartNo.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtChartNo.Location = New System.Drawing.Point(187, 60)
        Me.txtChartNo.MaxLength = 36
        Me.txtChartNo.Name = "txtChartNo"
        Me.txtChartNo.Size = New System.Drawing.Size(72, 20)
        Me.txtChartNo.TabIndex = 7
        '
        'lblChartNo
        '
        Me.lblChartNo.Location = New System.Drawing.Point(146, 62)
        Me.lblChartNo.Name = "lblChartNo"
        Me.lblChartNo.Size = New System.Drawing.Size(46, 16)
        Me.lblChartNo.TabIndex = 6
        Me.lblChartNo.Text = "Chart #"
        '
        'txtHealthNo
        '
        Me.txtHealthNo.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtHealthNo.Location = New System.Drawing.Point(66, 60)
        Me.txtHealthNo.MaxLength = 12
        Me.txtHealthNo.Name = "txtHealthNo"
        Me.txtHealthNo.Size = New System.Drawing.Size(79, 20)
        Me.txtHealthNo.TabIndex = 5
        '
        'txtFirstName
        '
        Me.txtFirstName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtFirstName.Location = New System.Drawing.Point(66, 36)
        Me.txtFirstName.MaxLength = 25
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(193, 20)
        Me.txtFirstName.TabIndex = 3
        '
        'txtLastName
        '
        Me.txtLastName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtLastName.Location = New System.Drawing.Point(66, 12)
        Me.txtLastName.MaxLength = 35
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(193, 20)
        Me.txtLastName.TabIndex = 1
        '
        'lblHealthNo
        '
        Me.lblHealthNo.Location = New System.Drawing.Point(6, 62)
        Me.lblHealthNo.Name = "lblHealthNo"
        Me.lblHealthNo.Size = New System.Drawing.Size(58, 13)
        Me.lblHealthNo.TabIndex = 4
        Me.lblHealthNo.Text = "Health #"
        '
        'lblFirstName
        '
        Me.lblFirstName.Location = New System.Drawing.Point(6, 40)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(27, 15)
        Me.lblFirstName.TabIndex = 2
        Me.lblFirstName.Text = "First"
        '
        'lblLastName
        '
        Me.lblLastName.Location = New System.Drawing.Point(6, 16)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.Size = New System.Drawing.Size(27, 16)
        Me.lblLastName.TabIndex = 0
        Me.lblLastName.Text = "&Last"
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
        Me.ctlGrid.Location = New System.Drawing.Point(2, 113)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(374, 219)
        Me.ctlGrid.TabIndex = 6
        Me.ctlGrid.TopRow = -1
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
        'objTimerHealthNo
        '
        Me.objTimerHealthNo.Interval = 1
        '
        'objTimerChartNo
        '
        Me.objTimerChartNo.Interval = 1
        '
        'objTimerPhoneNo
        '
        Me.objTimerPhoneNo.Interval = 1
        '
        'FindPatient
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(379, 335)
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
        Me.Name = "FindPatient"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Find Patient"
        Me.grpFind.ResumeLayout(False)
        Me.grpFind.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
