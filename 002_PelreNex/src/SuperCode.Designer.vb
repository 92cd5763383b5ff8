Partial Class SuperCode
    Inherits PelreNex.Code

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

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

    Friend WithEvents ctlGrid As PelreNex.Grid
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ctlGrid = New PelreNex.Grid
        Me.SuspendLayout()
        'ctlGrid
        Me.ctlGrid.Col = -2
        Me.ctlGrid.Location = New System.Drawing.Point(2, 99)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(260, 207)
        Me.ctlGrid.TabIndex = 6
        Me.ctlGrid.TopRow = -1
        'SuperCode
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(268, 300)
        Me.Controls.Add(Me.ctlGrid)
        Me.Name = "SuperCode"
        Me.Controls.SetChildIndex(Me.ctlGrid, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
