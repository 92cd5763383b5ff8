<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindBillItem
   Inherits System.Windows.Forms.Form

   'Form overrides dispose to clean up the component list.
   <System.Diagnostics.DebuggerNonUserCode()> _
   Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing AndAlso Not components Is Nothing Then
         components.Dispose()
      End If
      MyBase.Dispose(disposing)
   End Sub
   Friend WithEvents cmdOK As System.Windows.Forms.Button
   Friend WithEvents cmdCancel As System.Windows.Forms.Button
   Friend WithEvents cmdFind As System.Windows.Forms.Button
   Friend WithEvents ctlGrid As PelreNex.Grid
   Friend WithEvents objTimer As System.Windows.Forms.Timer
   Friend WithEvents grpFind As System.Windows.Forms.GroupBox
   Friend WithEvents lblProvider As System.Windows.Forms.Label
   Friend WithEvents lblPatient As System.Windows.Forms.Label
   Friend WithEvents cmdProvider As System.Windows.Forms.Button
   Friend WithEvents cmdInsurer As System.Windows.Forms.Button
   Friend WithEvents lblInsurer As System.Windows.Forms.Label
   Friend WithEvents cmdPayor As System.Windows.Forms.Button

   'Required by the Windows Form Designer
   Private components As System.ComponentModel.IContainer

   'NOTE: The following procedure is required by the Windows Form Designer
   'It can be modified using the Windows Form Designer.  
   'Do not modify it using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
      Me.components = New System.ComponentModel.Container
      Me.cmdOK = New System.Windows.Forms.Button
      Me.cmdCancel = New System.Windows.Forms.Button
      Me.cmdFind = New System.Windows.Forms.Button
      Me.ctlGrid = New PelreNex.Grid
      Me.objTimer = New System.Windows.Forms.Timer(Me.components)
      Me.grpFind = New System.Windows.Forms.GroupBox
      Me.lblProvider = New System.Windows.Forms.Label
      Me.lblPatient = New System.Windows.Forms.Label
      Me.cmdProvider = New System.Windows.Forms.Button
      Me.cmdPayor = New System.Windows.Forms.Button
      Me.cmdInsurer = New System.Windows.Forms.Button
      Me.lblInsurer = New System.Windows.Forms.Label
      Me.grpFind.SuspendLayout()
      Me.SuspendLayout()
      '
      'cmdOK
      '
      Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
      Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.cmdOK.Location = New System.Drawing.Point(278, 5)
      Me.cmdOK.Name = "cmdOK"
      Me.cmdOK.Size = New System.Drawing.Size(96, 23)
      Me.cmdOK.TabIndex = 7
      Me.cmdOK.Text = "OK"
      '
      'cmdCancel
      '
      Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.cmdCancel.Location = New System.Drawing.Point(278, 34)
      Me.cmdCancel.Name = "cmdCancel"
      Me.cmdCancel.Size = New System.Drawing.Size(96, 23)
      Me.cmdCancel.TabIndex = 8
      Me.cmdCancel.Text = "Cancel"
      '
      'cmdFind
      '
      Me.cmdFind.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.cmdFind.Location = New System.Drawing.Point(278, 64)
      Me.cmdFind.Name = "cmdFind"
      Me.cmdFind.Size = New System.Drawing.Size(96, 23)
      Me.cmdFind.TabIndex = 10
      Me.cmdFind.Text = "&Find"
      '
      'ctlGrid
      '
      Me.ctlGrid.Col = -2
      Me.ctlGrid.Location = New System.Drawing.Point(2, 90)
      Me.ctlGrid.Name = "ctlGrid"
      Me.ctlGrid.Row = 0
      Me.ctlGrid.RowCount = 0
      Me.ctlGrid.Size = New System.Drawing.Size(374, 242)
      Me.ctlGrid.TabIndex = 6
      '
      'objTimer
      '
      Me.objTimer.Interval = 1
      '
      'grpFind
      '
      Me.grpFind.Controls.Add(Me.lblInsurer)
      Me.grpFind.Controls.Add(Me.cmdInsurer)
      Me.grpFind.Controls.Add(Me.lblProvider)
      Me.grpFind.Controls.Add(Me.lblPatient)
      Me.grpFind.Controls.Add(Me.cmdProvider)
      Me.grpFind.Controls.Add(Me.cmdPayor)
      Me.grpFind.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.grpFind.Location = New System.Drawing.Point(4, 0)
      Me.grpFind.Name = "grpFind"
      Me.grpFind.Size = New System.Drawing.Size(270, 88)
      Me.grpFind.TabIndex = 11
      Me.grpFind.TabStop = False
      Me.grpFind.Text = "Criteria"
      '
      'lblProvider
      '
      Me.lblProvider.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.lblProvider.Location = New System.Drawing.Point(76, 63)
      Me.lblProvider.Name = "lblProvider"
      Me.lblProvider.Size = New System.Drawing.Size(187, 17)
      Me.lblProvider.TabIndex = 5
      '
      'lblPatient
      '
      Me.lblPatient.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.lblPatient.Location = New System.Drawing.Point(76, 15)
      Me.lblPatient.Name = "lblPatient"
      Me.lblPatient.Size = New System.Drawing.Size(187, 17)
      Me.lblPatient.TabIndex = 1
      '
      'cmdProvider
      '
      Me.cmdProvider.Enabled = False
      Me.cmdProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.cmdProvider.Location = New System.Drawing.Point(6, 61)
      Me.cmdProvider.Name = "cmdProvider"
      Me.cmdProvider.Size = New System.Drawing.Size(65, 21)
      Me.cmdProvider.TabIndex = 4
      Me.cmdProvider.Text = "Pr&ovider..."
      '
      'cmdPayor
      '
      Me.cmdPayor.Enabled = False
      Me.cmdPayor.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.cmdPayor.Location = New System.Drawing.Point(6, 14)
      Me.cmdPayor.Name = "cmdPayor"
      Me.cmdPayor.Size = New System.Drawing.Size(65, 21)
      Me.cmdPayor.TabIndex = 0
      Me.cmdPayor.Text = "&Payor..."
      '
      'cmdInsurer
      '
      Me.cmdInsurer.Enabled = False
      Me.cmdInsurer.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.cmdInsurer.Location = New System.Drawing.Point(6, 37)
      Me.cmdInsurer.Name = "cmdInsurer"
      Me.cmdInsurer.Size = New System.Drawing.Size(65, 21)
      Me.cmdInsurer.TabIndex = 2
      Me.cmdInsurer.Text = "&Insurer...."
      '
      'lblInsurer
      '
      Me.lblInsurer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.lblInsurer.Location = New System.Drawing.Point(76, 38)
      Me.lblInsurer.Name = "lblInsurer"
      Me.lblInsurer.Size = New System.Drawing.Size(187, 17)
      Me.lblInsurer.TabIndex = 3
      '
      'FindBillItem
      '
      Me.AcceptButton = Me.cmdOK
      Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
      Me.CancelButton = Me.cmdCancel
      Me.ClientSize = New System.Drawing.Size(379, 335)
      Me.Controls.Add(Me.grpFind)
      Me.Controls.Add(Me.ctlGrid)
      Me.Controls.Add(Me.cmdFind)
      Me.Controls.Add(Me.cmdCancel)
      Me.Controls.Add(Me.cmdOK)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "FindBillItem"
      Me.ShowInTaskbar = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.Text = "Find Bill Item"
      Me.grpFind.ResumeLayout(False)
      Me.ResumeLayout(False)

   End Sub

End Class
