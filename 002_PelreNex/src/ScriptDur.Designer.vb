<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ScriptDur
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtDur = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'txtDur
        '
        Me.txtDur.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDur.Multiline = True
        Me.txtDur.Name = "txtDur"
        Me.txtDur.ReadOnly = True
        Me.txtDur.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDur.TabIndex = 0
        '
        'ScriptDur
        '
        Me.Controls.Add(Me.txtDur)
        Me.Name = "ScriptDur"
        Me.Size = New System.Drawing.Size(531, 265)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtDur As System.Windows.Forms.TextBox
End Class
