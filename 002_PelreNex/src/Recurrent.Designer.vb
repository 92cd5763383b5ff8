<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Recurrent
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblEvery = New System.Windows.Forms.Label
        Me.nudEvery = New System.Windows.Forms.NumericUpDown
        Me.cboUnit = New System.Windows.Forms.ComboBox
        Me.lblTimes = New System.Windows.Forms.Label
        Me.nudTimes = New System.Windows.Forms.NumericUpDown
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        CType(Me.nudEvery, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTimes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblEvery
        '
        Me.lblEvery.Location = New System.Drawing.Point(8, 12)
        Me.lblEvery.Name = "lblEvery"
        Me.lblEvery.Size = New System.Drawing.Size(72, 20)
        Me.lblEvery.TabIndex = 0
        Me.lblEvery.Text = "Every:"
        '
        'nudEvery
        '
        Me.nudEvery.Location = New System.Drawing.Point(84, 8)
        Me.nudEvery.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.nudEvery.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudEvery.Name = "nudEvery"
        Me.nudEvery.Size = New System.Drawing.Size(48, 20)
        Me.nudEvery.TabIndex = 1
        Me.nudEvery.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'cboUnit
        '
        Me.cboUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUnit.Items.AddRange(New Object() {"Days", "Weeks", "Months"})
        Me.cboUnit.Location = New System.Drawing.Point(136, 8)
        Me.cboUnit.Name = "cboUnit"
        Me.cboUnit.Size = New System.Drawing.Size(96, 21)
        Me.cboUnit.TabIndex = 2
        '
        'lblTimes
        '
        Me.lblTimes.Location = New System.Drawing.Point(8, 40)
        Me.lblTimes.Name = "lblTimes"
        Me.lblTimes.Size = New System.Drawing.Size(72, 20)
        Me.lblTimes.TabIndex = 3
        Me.lblTimes.Text = "Times:"
        '
        'nudTimes
        '
        Me.nudTimes.Location = New System.Drawing.Point(84, 36)
        Me.nudTimes.Maximum = New Decimal(New Integer() {52, 0, 0, 0})
        Me.nudTimes.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudTimes.Name = "nudTimes"
        Me.nudTimes.Size = New System.Drawing.Size(48, 20)
        Me.nudTimes.TabIndex = 4
        Me.nudTimes.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(28, 68)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 23)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(132, 68)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 23)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        '
        'Recurrent
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(244, 100)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.nudTimes)
        Me.Controls.Add(Me.lblTimes)
        Me.Controls.Add(Me.cboUnit)
        Me.Controls.Add(Me.nudEvery)
        Me.Controls.Add(Me.lblEvery)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Recurrent"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Recurrent Appointment"
        CType(Me.nudEvery, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTimes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblEvery As System.Windows.Forms.Label
    Friend WithEvents nudEvery As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboUnit As System.Windows.Forms.ComboBox
    Friend WithEvents lblTimes As System.Windows.Forms.Label
    Friend WithEvents nudTimes As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
