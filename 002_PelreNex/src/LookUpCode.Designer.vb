Partial Class LookUpCode
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents grpFind As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdFind As System.Windows.Forms.Button
    Friend WithEvents ctlGrid As PelreNex.Grid
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblCode As System.Windows.Forms.Label
    Friend WithEvents objTimer As System.Windows.Forms.Timer
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdNew As System.Windows.Forms.Button
    Friend WithEvents cboLab As System.Windows.Forms.ComboBox
    Friend WithEvents lblLab As System.Windows.Forms.Label
    Friend WithEvents lblPosition As System.Windows.Forms.Label
    Friend WithEvents txtPosition As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.grpFind = New System.Windows.Forms.GroupBox
        Me.txtPosition = New System.Windows.Forms.TextBox
        Me.lblPosition = New System.Windows.Forms.Label
        Me.cboLab = New System.Windows.Forms.ComboBox
        Me.lblLab = New System.Windows.Forms.Label
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.txtCode = New System.Windows.Forms.TextBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblCode = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdFind = New System.Windows.Forms.Button
        Me.ctlGrid = New PelreNex.Grid
        Me.objTimer = New System.Windows.Forms.Timer(Me.components)
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdNew = New System.Windows.Forms.Button
        Me.grpFind.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpFind
        '
        Me.grpFind.Controls.Add(Me.txtPosition)
        Me.grpFind.Controls.Add(Me.lblPosition)
        Me.grpFind.Controls.Add(Me.cboLab)
        Me.grpFind.Controls.Add(Me.lblLab)
        Me.grpFind.Controls.Add(Me.txtDescription)
        Me.grpFind.Controls.Add(Me.txtCode)
        Me.grpFind.Controls.Add(Me.lblDescription)
        Me.grpFind.Controls.Add(Me.lblCode)
        Me.grpFind.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpFind.Location = New System.Drawing.Point(4, 0)
        Me.grpFind.Name = "grpFind"
        Me.grpFind.Size = New System.Drawing.Size(266, 87)
        Me.grpFind.TabIndex = 0
        Me.grpFind.TabStop = False
        Me.grpFind.Text = "Criteria"
        '
        'txtPosition
        '
        Me.txtPosition.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtPosition.Location = New System.Drawing.Point(68, 61)
        Me.txtPosition.MaxLength = 2
        Me.txtPosition.Name = "txtPosition"
        Me.txtPosition.Size = New System.Drawing.Size(22, 20)
        Me.txtPosition.TabIndex = 5
        Me.txtPosition.Text = ""
        Me.txtPosition.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPosition.Visible = False
        '
        'lblPosition
        '
        Me.lblPosition.Location = New System.Drawing.Point(6, 64)
        Me.lblPosition.Name = "lblPosition"
        Me.lblPosition.Size = New System.Drawing.Size(45, 13)
        Me.lblPosition.TabIndex = 4
        Me.lblPosition.Text = "Position"
        Me.lblPosition.Visible = False
        '
        'cboLab
        '
        Me.cboLab.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLab.Items.AddRange(New Object() {"Other", "CML", "GDML", "LifeLabs"})
        Me.cboLab.Location = New System.Drawing.Point(122, 60)
        Me.cboLab.Name = "cboLab"
        Me.cboLab.Size = New System.Drawing.Size(58, 21)
        Me.cboLab.TabIndex = 7
        Me.cboLab.Visible = False
        '
        'lblLab
        '
        Me.lblLab.Location = New System.Drawing.Point(95, 64)
        Me.lblLab.Name = "lblLab"
        Me.lblLab.Size = New System.Drawing.Size(26, 16)
        Me.lblLab.TabIndex = 6
        Me.lblLab.Text = "Lab"
        Me.lblLab.Visible = False
        '
        'txtDescription
        '
        Me.txtDescription.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtDescription.Location = New System.Drawing.Point(68, 36)
        Me.txtDescription.MaxLength = 80
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(191, 20)
        Me.txtDescription.TabIndex = 3
        Me.txtDescription.Text = ""
        '
        'txtCode
        '
        Me.txtCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCode.Location = New System.Drawing.Point(68, 12)
        Me.txtCode.MaxLength = 15
        Me.txtCode.Name = "txtCode"
        Me.txtCode.TabIndex = 1
        Me.txtCode.Text = ""
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(6, 40)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(62, 15)
        Me.lblDescription.TabIndex = 2
        Me.lblDescription.Text = "Description"
        '
        'lblCode
        '
        Me.lblCode.Location = New System.Drawing.Point(6, 16)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.Size = New System.Drawing.Size(32, 16)
        Me.lblCode.TabIndex = 0
        Me.lblCode.Text = "C&ode"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(275, 5)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(99, 23)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(327, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(47, 23)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdFind
        '
        Me.cmdFind.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdFind.Location = New System.Drawing.Point(327, 64)
        Me.cmdFind.Name = "cmdFind"
        Me.cmdFind.Size = New System.Drawing.Size(47, 23)
        Me.cmdFind.TabIndex = 12
        Me.cmdFind.Text = "&Find"
        '
        'ctlGrid
        '
        Me.ctlGrid.Col = -2
        Me.ctlGrid.Location = New System.Drawing.Point(2, 90)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.Row(False) = 0
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(374, 242)
        Me.ctlGrid.TabIndex = 13
        '
        'objTimer
        '
        Me.objTimer.Interval = 1
        '
        'cmdClear
        '
        Me.cmdClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClear.Location = New System.Drawing.Point(275, 64)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(47, 23)
        Me.cmdClear.TabIndex = 11
        Me.cmdClear.Text = "&Clear"
        '
        'cmdNew
        '
        Me.cmdNew.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdNew.Location = New System.Drawing.Point(275, 34)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Size = New System.Drawing.Size(47, 23)
        Me.cmdNew.TabIndex = 9
        Me.cmdNew.Text = "&New"
        '
        'LookUpCode
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(379, 335)
        Me.Controls.Add(Me.cmdNew)
        Me.Controls.Add(Me.cmdClear)
        Me.Controls.Add(Me.ctlGrid)
        Me.Controls.Add(Me.cmdFind)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.grpFind)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LookUpCode"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Find "
        Me.grpFind.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
