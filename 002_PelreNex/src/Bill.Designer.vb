<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Bill
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblMain As System.Windows.Forms.Label
    Friend WithEvents tabControl As System.Windows.Forms.TabControl
    Friend WithEvents tabInvoice As System.Windows.Forms.TabPage
    Friend WithEvents Invoice As PelreNex.Invoice
    Friend WithEvents InvoiceStatus As PelreNex.InvoiceStatus
    Friend WithEvents tabInvoiceStatus As System.Windows.Forms.TabPage

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Bill))
        Me.lblMain = New System.Windows.Forms.Label
        Me.tabControl = New System.Windows.Forms.TabControl
        Me.tabInvoice = New System.Windows.Forms.TabPage
        Me.Invoice = New PelreNex.Invoice
        Me.tabInvoiceStatus = New System.Windows.Forms.TabPage
        Me.InvoiceStatus = New PelreNex.InvoiceStatus
        Me.tabControl.SuspendLayout()
        Me.tabInvoice.SuspendLayout()
        Me.tabInvoiceStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMain
        '
        Me.lblMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMain.Location = New System.Drawing.Point(0, 0)
        Me.lblMain.Name = "lblMain"
        Me.lblMain.Size = New System.Drawing.Size(561, 20)
        Me.lblMain.TabIndex = 2
        Me.lblMain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tabControl
        '
        Me.tabControl.Controls.Add(Me.tabInvoice)
        Me.tabControl.Controls.Add(Me.tabInvoiceStatus)
        Me.tabControl.Location = New System.Drawing.Point(0, 22)
        Me.tabControl.Name = "tabControl"
        Me.tabControl.SelectedIndex = 0
        Me.tabControl.Size = New System.Drawing.Size(656, 379)
        Me.tabControl.TabIndex = 3
        '
        'tabInvoice
        '
        Me.tabInvoice.Controls.Add(Me.Invoice)
        Me.tabInvoice.Location = New System.Drawing.Point(4, 22)
        Me.tabInvoice.Name = "tabInvoice"
        Me.tabInvoice.Size = New System.Drawing.Size(648, 353)
        Me.tabInvoice.TabIndex = 0
        Me.tabInvoice.Text = "Invoice"
        '
        'Invoice
        '
        Me.Invoice.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Invoice.Location = New System.Drawing.Point(0, 0)
        Me.Invoice.Name = "Invoice"
        Me.Invoice.ReReplicate = False
        Me.Invoice.Size = New System.Drawing.Size(648, 353)
        Me.Invoice.TabIndex = 0
        '
        'tabInvoiceStatus
        '
        Me.tabInvoiceStatus.Controls.Add(Me.InvoiceStatus)
        Me.tabInvoiceStatus.Location = New System.Drawing.Point(4, 22)
        Me.tabInvoiceStatus.Name = "tabInvoiceStatus"
        Me.tabInvoiceStatus.Size = New System.Drawing.Size(648, 353)
        Me.tabInvoiceStatus.TabIndex = 1
        Me.tabInvoiceStatus.Text = "Status"
        Me.tabInvoiceStatus.Visible = False
        '
        'InvoiceStatus
        '
        Me.InvoiceStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InvoiceStatus.Location = New System.Drawing.Point(0, 0)
        Me.InvoiceStatus.Name = "InvoiceStatus"
        Me.InvoiceStatus.Size = New System.Drawing.Size(648, 353)
        Me.InvoiceStatus.TabIndex = 0
        '
        'Bill
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(561, 402)
        Me.Controls.Add(Me.tabControl)
        Me.Controls.Add(Me.lblMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Bill"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Bill"
        Me.tabControl.ResumeLayout(False)
        Me.tabInvoice.ResumeLayout(False)
        Me.tabInvoiceStatus.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
