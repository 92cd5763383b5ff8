Partial Class DatePicker
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents dtpMain As System.Windows.Forms.DateTimePicker
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dtpMain = New System.Windows.Forms.DateTimePicker
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'dtpMain
        '
        Me.dtpMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtpMain.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpMain.Location = New System.Drawing.Point(0, 0)
        Me.dtpMain.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtpMain.Name = "dtpMain"
        Me.dtpMain.Size = New System.Drawing.Size(83, 20)
        Me.dtpMain.TabIndex = 0
        Me.dtpMain.Value = New Date(1900, 1, 1, 0, 0, 0, 0)
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.SystemColors.Window
        Me.pnlMain.Location = New System.Drawing.Point(2, 2)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(63, 16)
        Me.pnlMain.TabIndex = 1
        '
        'DatePicker
        '
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.dtpMain)
        Me.Name = "DatePicker"
        Me.Size = New System.Drawing.Size(83, 20)
        Me.ResumeLayout(False)

    End Sub

End Class
