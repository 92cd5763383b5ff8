Imports HeroControl

Partial Class FindBill
  Inherits System.Windows.Forms.Form

  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  Friend WithEvents grpFind As System.Windows.Forms.GroupBox
  Friend WithEvents cmdOK As System.Windows.Forms.Button
  Friend WithEvents cmdCancel As System.Windows.Forms.Button
  Friend WithEvents cmdFind As System.Windows.Forms.Button
  Friend WithEvents ctlGrid As Grid
  Friend WithEvents cmdClear As System.Windows.Forms.Button
  Friend WithEvents txtInvoiceNo As System.Windows.Forms.TextBox
  Friend WithEvents lblInvoiceNo As System.Windows.Forms.Label
  Friend WithEvents cmdPatient As System.Windows.Forms.Button
  Friend WithEvents cmdProvider As System.Windows.Forms.Button
  Friend WithEvents lblPatient As System.Windows.Forms.Label
  Friend WithEvents lblProvider As System.Windows.Forms.Label
  Friend WithEvents objTimer As System.Windows.Forms.Timer
  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Me.grpFind = New System.Windows.Forms.GroupBox
    Me.lblProvider = New System.Windows.Forms.Label
    Me.lblPatient = New System.Windows.Forms.Label
    Me.cmdProvider = New System.Windows.Forms.Button
    Me.cmdPatient = New System.Windows.Forms.Button
    Me.txtInvoiceNo = New System.Windows.Forms.TextBox
    Me.lblInvoiceNo = New System.Windows.Forms.Label
    Me.cmdOK = New System.Windows.Forms.Button
    Me.cmdCancel = New System.Windows.Forms.Button
    Me.cmdFind = New System.Windows.Forms.Button
    Me.ctlGrid = New PelreNex.Grid
    Me.cmdClear = New System.Windows.Forms.Button
    Me.objTimer = New System.Windows.Forms.Timer(Me.components)
    Me.grpFind.SuspendLayout()
    Me.SuspendLayout()
    '
    'grpFind
    '
    Me.grpFind.Controls.Add(Me.lblProvider)
    Me.grpFind.Controls.Add(Me.lblPatient)
    Me.grpFind.Controls.Add(Me.cmdProvider)
    Me.grpFind.Controls.Add(Me.cmdPatient)
    Me.grpFind.Controls.Add(Me.txtInvoiceNo)
    Me.grpFind.Controls.Add(Me.lblInvoiceNo)
    Me.grpFind.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.grpFind.Location = New System.Drawing.Point(4, 0)
    Me.grpFind.Name = "grpFind"
    Me.grpFind.Size = New System.Drawing.Size(270, 87)
    Me.grpFind.TabIndex = 0
    Me.grpFind.TabStop = False
    Me.grpFind.Text = "Criteria"
    '
    'lblProvider
    '
    Me.lblProvider.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblProvider.Location = New System.Drawing.Point(76, 39)
    Me.lblProvider.Name = "lblProvider"
    Me.lblProvider.Size = New System.Drawing.Size(187, 17)
    Me.lblProvider.TabIndex = 3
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
    Me.cmdProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdProvider.Location = New System.Drawing.Point(6, 37)
    Me.cmdProvider.Name = "cmdProvider"
    Me.cmdProvider.Size = New System.Drawing.Size(65, 21)
    Me.cmdProvider.TabIndex = 2
    Me.cmdProvider.Text = "Pr&ovider..."
    '
    'cmdPatient
    '
    Me.cmdPatient.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdPatient.Location = New System.Drawing.Point(6, 14)
    Me.cmdPatient.Name = "cmdPatient"
    Me.cmdPatient.Size = New System.Drawing.Size(65, 21)
    Me.cmdPatient.TabIndex = 0
    Me.cmdPatient.Text = "&Patient..."
    '
    'txtInvoiceNo
    '
    Me.txtInvoiceNo.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
    Me.txtInvoiceNo.Location = New System.Drawing.Point(75, 61)
    Me.txtInvoiceNo.MaxLength = 8
    Me.txtInvoiceNo.Name = "txtInvoiceNo"
    Me.txtInvoiceNo.Size = New System.Drawing.Size(57, 20)
    Me.txtInvoiceNo.TabIndex = 5
    '
    'lblInvoiceNo
    '
    Me.lblInvoiceNo.Location = New System.Drawing.Point(8, 64)
    Me.lblInvoiceNo.Name = "lblInvoiceNo"
    Me.lblInvoiceNo.Size = New System.Drawing.Size(58, 13)
    Me.lblInvoiceNo.TabIndex = 4
    Me.lblInvoiceNo.Text = "&Invoice #"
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
    Me.cmdFind.Location = New System.Drawing.Point(329, 64)
    Me.cmdFind.Name = "cmdFind"
    Me.cmdFind.Size = New System.Drawing.Size(45, 23)
    Me.cmdFind.TabIndex = 10
    Me.cmdFind.Text = "&Find"
    '
    'ctlGrid
    '
    Me.ctlGrid.Col = -2
    Me.ctlGrid.Location = New System.Drawing.Point(2, 90)
    Me.ctlGrid.Name = "ctlGrid"
    Me.ctlGrid.RowCount = 0
    Me.ctlGrid.Size = New System.Drawing.Size(374, 242)
    Me.ctlGrid.TabIndex = 6
    Me.ctlGrid.TopRow = -1
    '
    'cmdClear
    '
    Me.cmdClear.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdClear.Location = New System.Drawing.Point(278, 64)
    Me.cmdClear.Name = "cmdClear"
    Me.cmdClear.Size = New System.Drawing.Size(45, 23)
    Me.cmdClear.TabIndex = 9
    Me.cmdClear.Text = "&Clear"
    '
    'objTimer
    '
    Me.objTimer.Interval = 1
    '
    'FindBill
    '
    Me.AcceptButton = Me.cmdOK
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.CancelButton = Me.cmdCancel
    Me.ClientSize = New System.Drawing.Size(379, 335)
    Me.Controls.Add(Me.cmdClear)
    Me.Controls.Add(Me.ctlGrid)
    Me.Controls.Add(Me.cmdFind)
    Me.Controls.Add(Me.cmdCancel)
    Me.Controls.Add(Me.cmdOK)
    Me.Controls.Add(Me.grpFind)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "FindBill"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Find Bill"
    Me.grpFind.ResumeLayout(False)
    Me.grpFind.PerformLayout()
    Me.ResumeLayout(False)

  End Sub

End Class
