<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PatientOmdCds
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Protected WithEvents tlbMain As System.Windows.Forms.ToolBar
    Friend WithEvents radTemplateEditor As System.Windows.Forms.RadioButton
    Friend WithEvents radImport As System.Windows.Forms.RadioButton
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents objTimer As System.Windows.Forms.Timer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tlbMain = New System.Windows.Forms.ToolBar
        Me.radTemplateEditor = New System.Windows.Forms.RadioButton
        Me.radImport = New System.Windows.Forms.RadioButton
        Me.objTimer = New System.Windows.Forms.Timer(Me.components)
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'tlbMain
        '
        Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMain.AutoSize = False
        Me.tlbMain.ButtonSize = New System.Drawing.Size(24, 24)
        Me.tlbMain.Divider = False
        Me.tlbMain.DropDownArrows = True
        Me.tlbMain.Location = New System.Drawing.Point(0, 0)
        Me.tlbMain.Name = "tlbMain"
        Me.tlbMain.ShowToolTips = True
        Me.tlbMain.Size = New System.Drawing.Size(647, 31)
        Me.tlbMain.TabIndex = 2
        '
        'radTemplateEditor
        '
        Me.radTemplateEditor.AutoSize = True
        Me.radTemplateEditor.Checked = True
        Me.radTemplateEditor.Location = New System.Drawing.Point(12, 7)
        Me.radTemplateEditor.Name = "radTemplateEditor"
        Me.radTemplateEditor.Size = New System.Drawing.Size(57, 17)
        Me.radTemplateEditor.TabIndex = 3
        Me.radTemplateEditor.TabStop = True
        Me.radTemplateEditor.Text = "Report"
        Me.radTemplateEditor.UseVisualStyleBackColor = True
        '
        'radImport
        '
        Me.radImport.AutoSize = True
        Me.radImport.Location = New System.Drawing.Point(80, 7)
        Me.radImport.Name = "radImport"
        Me.radImport.Size = New System.Drawing.Size(54, 17)
        Me.radImport.TabIndex = 4
        Me.radImport.Text = "Import"
        Me.radImport.UseVisualStyleBackColor = True
        '
        'objTimer
        '
        Me.objTimer.Interval = 1
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 31)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(647, 284)
        Me.pnlMain.TabIndex = 5
        '
        'PatientOmdCds
        '
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.radImport)
        Me.Controls.Add(Me.radTemplateEditor)
        Me.Controls.Add(Me.tlbMain)
        Me.Name = "PatientOmdCds"
        Me.Size = New System.Drawing.Size(647, 315)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
