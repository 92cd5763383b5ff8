Partial Class ReportViewer
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents objViewer As DataDynamics.ActiveReports.Viewer.Viewer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.objViewer = New DataDynamics.ActiveReports.Viewer.Viewer
        Me.SuspendLayout()
        '
        'objViewer
        '
        Me.objViewer.BackColor = System.Drawing.SystemColors.Control
        Me.objViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.objViewer.Location = New System.Drawing.Point(0, 0)
        Me.objViewer.Name = "objViewer"
        Me.objViewer.ReportViewer.AllowSplitter = False
        Me.objViewer.ReportViewer.CurrentPage = 0
        Me.objViewer.ReportViewer.MultiplePageCols = 3
        Me.objViewer.ReportViewer.MultiplePageRows = 2
        Me.objViewer.ReportViewer.RulerVisible = False
        Me.objViewer.ReportViewer.ViewType = DataDynamics.ActiveReports.Viewer.ViewType.Normal
        Me.objViewer.Size = New System.Drawing.Size(628, 297)
        Me.objViewer.TabIndex = 1
        Me.objViewer.TableOfContents.Enabled = False
        Me.objViewer.TableOfContents.Text = "Contents"
        Me.objViewer.TableOfContents.Width = 200
        Me.objViewer.Toolbar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'ReportViewer
        '
        Me.Controls.Add(Me.objViewer)
        Me.Name = "ReportViewer"
        Me.Size = New System.Drawing.Size(628, 297)
        Me.ResumeLayout(False)

    End Sub

End Class
