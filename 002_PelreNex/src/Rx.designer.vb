Partial Class Rx
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents tabControl As System.Windows.Forms.TabControl
    Friend WithEvents lblMain As System.Windows.Forms.Label
    Friend WithEvents tabScript As System.Windows.Forms.TabPage
    Friend WithEvents Script As PelreNex.Script
    Friend WithEvents ScriptDur As PelreNex.ScriptDur
    Friend WithEvents tabScriptDur As System.Windows.Forms.TabPage

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Rx))
        Me.tabControl = New System.Windows.Forms.TabControl()
        Me.tabScript = New System.Windows.Forms.TabPage()
        Me.Script = New PelreNex.Script()
        Me.tabScriptDur = New System.Windows.Forms.TabPage()
        Me.ScriptDur = New PelreNex.ScriptDur()
        Me.lblMain = New System.Windows.Forms.Label()
        Me.tabControl.SuspendLayout()
        Me.tabScript.SuspendLayout()
        Me.tabScriptDur.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabControl
        '
        Me.tabControl.Controls.Add(Me.tabScript)
        Me.tabControl.Controls.Add(Me.tabScriptDur)
        Me.tabControl.Location = New System.Drawing.Point(0, 22)
        Me.tabControl.Name = "tabControl"
        Me.tabControl.SelectedIndex = 0
        Me.tabControl.Size = New System.Drawing.Size(539, 291)
        Me.tabControl.TabIndex = 0
        '
        'tabScript
        '
        Me.tabScript.Controls.Add(Me.Script)
        Me.tabScript.Location = New System.Drawing.Point(4, 22)
        Me.tabScript.Name = "tabScript"
        Me.tabScript.Size = New System.Drawing.Size(531, 265)
        Me.tabScript.TabIndex = 0
        Me.tabScript.Text = "Script"
        '
        'Script
        '
        Me.Script.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Script.Location = New System.Drawing.Point(0, 0)
        Me.Script.Name = "Script"
        Me.Script.Size = New System.Drawing.Size(531, 265)
        Me.Script.TabIndex = 0
        '
        'tabScriptDur
        '
        Me.tabScriptDur.Controls.Add(Me.ScriptDur)
        Me.tabScriptDur.Location = New System.Drawing.Point(4, 22)
        Me.tabScriptDur.Name = "tabScriptDur"
        Me.tabScriptDur.Size = New System.Drawing.Size(531, 265)
        Me.tabScriptDur.TabIndex = 1
        Me.tabScriptDur.Text = "DUR"
        '
        'ScriptDur
        '
        Me.ScriptDur.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ScriptDur.Location = New System.Drawing.Point(0, 0)
        Me.ScriptDur.Name = "ScriptDur"
        Me.ScriptDur.Size = New System.Drawing.Size(531, 265)
        Me.ScriptDur.TabIndex = 0
        '
        'lblMain
        '
        Me.lblMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMain.Location = New System.Drawing.Point(0, 0)
        Me.lblMain.Name = "lblMain"
        Me.lblMain.Size = New System.Drawing.Size(539, 20)
        Me.lblMain.TabIndex = 3
        Me.lblMain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Rx
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(539, 314)
        Me.Controls.Add(Me.lblMain)
        Me.Controls.Add(Me.tabControl)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Rx"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Rx"
        Me.tabControl.ResumeLayout(False)
        Me.tabScript.ResumeLayout(False)
        Me.tabScriptDur.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
