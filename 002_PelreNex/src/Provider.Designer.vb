Partial Class Provider
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblMain As System.Windows.Forms.Label
    Friend WithEvents tabControl As System.Windows.Forms.TabControl
    Friend WithEvents tabDemographic As System.Windows.Forms.TabPage
    Friend WithEvents tabSchedule As System.Windows.Forms.TabPage
    Friend WithEvents Demographic As PelreNex.ProviderDemographic
    Friend WithEvents Schedule As PelreNex.Schedule

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Provider))
		Me.lblMain = New System.Windows.Forms.Label
		Me.tabControl = New System.Windows.Forms.TabControl
		Me.tabDemographic = New System.Windows.Forms.TabPage
		Me.Demographic = New PelreNex.ProviderDemographic
		Me.tabSchedule = New System.Windows.Forms.TabPage
		Me.Schedule = New PelreNex.Schedule
		Me.tabSecurity = New System.Windows.Forms.TabPage
		Me.Security = New PelreNex.Security
		Me.tabControl.SuspendLayout()
		Me.tabDemographic.SuspendLayout()
		Me.tabSchedule.SuspendLayout()
		Me.tabSecurity.SuspendLayout()
		Me.SuspendLayout()
		'
		'lblMain
		'
		Me.lblMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblMain.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMain.Location = New System.Drawing.Point(0, 0)
		Me.lblMain.Name = "lblMain"
		Me.lblMain.Size = New System.Drawing.Size(658, 20)
		Me.lblMain.TabIndex = 1
		Me.lblMain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'tabControl
		'
		Me.tabControl.Controls.Add(Me.tabDemographic)
		Me.tabControl.Controls.Add(Me.tabSchedule)
		Me.tabControl.Controls.Add(Me.tabSecurity)
		Me.tabControl.Location = New System.Drawing.Point(0, 22)
		Me.tabControl.Name = "tabControl"
		Me.tabControl.SelectedIndex = 0
		Me.tabControl.Size = New System.Drawing.Size(656, 379)
		Me.tabControl.TabIndex = 0
		'
		'tabDemographic
		'
		Me.tabDemographic.Controls.Add(Me.Demographic)
		Me.tabDemographic.Location = New System.Drawing.Point(4, 22)
		Me.tabDemographic.Name = "tabDemographic"
		Me.tabDemographic.Size = New System.Drawing.Size(648, 353)
		Me.tabDemographic.TabIndex = 0
		Me.tabDemographic.Text = "Demographic"
		'
		'Demographic
		'
		Me.Demographic.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Demographic.Location = New System.Drawing.Point(0, 0)
		Me.Demographic.Name = "Demographic"
		Me.Demographic.Size = New System.Drawing.Size(648, 353)
		Me.Demographic.TabIndex = 0
		'
		'tabSchedule
		'
		Me.tabSchedule.Controls.Add(Me.Schedule)
		Me.tabSchedule.Location = New System.Drawing.Point(4, 22)
		Me.tabSchedule.Name = "tabSchedule"
		Me.tabSchedule.Size = New System.Drawing.Size(648, 353)
		Me.tabSchedule.TabIndex = 1
		Me.tabSchedule.Text = "Schedule"
		'
		'Schedule
		'
		Me.Schedule.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Schedule.Location = New System.Drawing.Point(0, 0)
		Me.Schedule.Name = "Schedule"
		Me.Schedule.Size = New System.Drawing.Size(648, 353)
		Me.Schedule.TabIndex = 0
		'
		'tabSecurity
		'
		Me.tabSecurity.Controls.Add(Me.Security)
		Me.tabSecurity.Location = New System.Drawing.Point(4, 22)
		Me.tabSecurity.Name = "tabSecurity"
		Me.tabSecurity.Size = New System.Drawing.Size(648, 353)
		Me.tabSecurity.TabIndex = 2
		Me.tabSecurity.Text = "Security"
		'
		'Security
		'
		Me.Security.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Security.Location = New System.Drawing.Point(0, 0)
		Me.Security.Name = "Security"
		Me.Security.Size = New System.Drawing.Size(648, 353)
		Me.Security.TabIndex = 0
		'
		'Provider
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(658, 401)
		Me.Controls.Add(Me.tabControl)
		Me.Controls.Add(Me.lblMain)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "Provider"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Provider"
		Me.tabControl.ResumeLayout(False)
		Me.tabDemographic.ResumeLayout(False)
		Me.tabSchedule.ResumeLayout(False)
		Me.tabSecurity.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents tabSecurity As System.Windows.Forms.TabPage
	Friend WithEvents Security As PelreNex.Security
End Class
