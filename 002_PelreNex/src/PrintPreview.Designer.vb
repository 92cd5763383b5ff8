Imports HEROControl

Partial Class PrintPreview

#Region " Windows Form Designer generated code "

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

    Friend WithEvents objReportViewer As HEROControl.ReportViewer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PrintPreview))
        Me.objReportViewer = New HEROControl.ReportViewer
        Me.SuspendLayout()
        '
        'objReportViewer
        '
        Me.objReportViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.objReportViewer.Name = "objReportViewer"
        Me.objReportViewer.Size = New System.Drawing.Size(466, 565)
        Me.objReportViewer.TabIndex = 0
        '
        'PrintPreview
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(466, 565)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.objReportViewer})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "PrintPreview"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Print Preview"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
