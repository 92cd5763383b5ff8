Partial Class AmtEditor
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
    Friend WithEvents txtMain As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtMain = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'txtMain
        '
        Me.txtMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMain.Name = "txtMain"
        Me.txtMain.Size = New System.Drawing.Size(123, 20)
        Me.txtMain.TabIndex = 0
        Me.txtMain.Text = ""
        Me.txtMain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'AmtEditor
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtMain})
        Me.Name = "AmtEditor"
        Me.Size = New System.Drawing.Size(123, 24)
        Me.ResumeLayout(False)

    End Sub

End Class
