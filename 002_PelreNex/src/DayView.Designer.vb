Partial Class DayView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    Friend WithEvents ctlGrid As PelreNex.Grid
    'NOTE: The following procedure is required by the Windows Form Designer.
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ctlGrid = New PelreNex.Grid
        Me.SuspendLayout()
        '
        'ctlGrid
        '
        Me.ctlGrid.Col = -2
        Me.ctlGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.Row = 0
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(426, 202)
        Me.ctlGrid.TabIndex = 0
        '
        'DayView
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ctlGrid})
        Me.Name = "DayView"
        Me.Size = New System.Drawing.Size(426, 202)
        Me.ResumeLayout(False)

    End Sub

End Class
