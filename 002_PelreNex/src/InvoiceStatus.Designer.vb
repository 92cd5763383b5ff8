<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class InvoiceStatus
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lvwStatus = New System.Windows.Forms.ListView
        Me.SuspendLayout()
        '
        'lvwStatus
        '
        Me.lvwStatus.Columns.Add("Invoice No.", 90)
        Me.lvwStatus.Columns.Add("Claim No.", 90)
        Me.lvwStatus.Columns.Add("Submitted", 80)
        Me.lvwStatus.Columns.Add("Response", 80)
        Me.lvwStatus.Columns.Add("Status", 160)
        Me.lvwStatus.Columns.Add("Paid", 80, System.Windows.Forms.HorizontalAlignment.Right)
        Me.lvwStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwStatus.FullRowSelect = True
        Me.lvwStatus.Name = "lvwStatus"
        Me.lvwStatus.TabIndex = 0
        Me.lvwStatus.View = System.Windows.Forms.View.Details
        '
        'InvoiceStatus
        '
        Me.Controls.Add(Me.lvwStatus)
        Me.Name = "InvoiceStatus"
        Me.Size = New System.Drawing.Size(648, 353)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lvwStatus As System.Windows.Forms.ListView
End Class
