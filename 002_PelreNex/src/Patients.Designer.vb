Partial Class Patients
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents ctlGrid As PelreNex.Grid
    Friend WithEvents objTimer As System.Windows.Forms.Timer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Patients))
        Me.ctlGrid = New PelreNex.Grid
        Me.objTimer = New System.Windows.Forms.Timer(Me.components)
        Me.cmdInsert = New System.Windows.Forms.Button
        Me.lblStatus = New System.Windows.Forms.Label
        Me.cboStatus = New System.Windows.Forms.ComboBox
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.cmdTop = New System.Windows.Forms.Button
        Me.cmdMore = New System.Windows.Forms.Button
        Me.txtList = New System.Windows.Forms.TextBox
        Me.lblList = New System.Windows.Forms.Label
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'ctlGrid
        '
        Me.ctlGrid.Col = -2
        Me.ctlGrid.Location = New System.Drawing.Point(0, 33)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(517, 301)
        Me.ctlGrid.TabIndex = 1
        Me.ctlGrid.TopRow = -1
        '
        'objTimer
        '
        Me.objTimer.Interval = 1
        '
        'cmdInsert
        '
        Me.cmdInsert.Enabled = False
        Me.cmdInsert.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdInsert.Location = New System.Drawing.Point(165, 3)
        Me.cmdInsert.Name = "cmdInsert"
        Me.cmdInsert.Size = New System.Drawing.Size(49, 21)
        Me.cmdInsert.TabIndex = 4
        Me.cmdInsert.Text = "&Insert"
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(45, 6)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(38, 11)
        Me.lblStatus.TabIndex = 2
        Me.lblStatus.Text = "Status"
        '
        'cboStatus
        '
        Me.cboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStatus.ItemHeight = 13
        Me.cboStatus.Items.AddRange(New Object() {"Incomplete", "Open", "Pending", "Error", "List"})
        Me.cboStatus.Location = New System.Drawing.Point(84, 3)
        Me.cboStatus.Name = "cboStatus"
        Me.cboStatus.Size = New System.Drawing.Size(77, 21)
        Me.cboStatus.TabIndex = 3
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.Add(Me.cmdTop)
        Me.pnlMain.Controls.Add(Me.cmdMore)
        Me.pnlMain.Controls.Add(Me.txtList)
        Me.pnlMain.Controls.Add(Me.lblList)
        Me.pnlMain.Controls.Add(Me.cmdDelete)
        Me.pnlMain.Controls.Add(Me.cmdInsert)
        Me.pnlMain.Controls.Add(Me.lblStatus)
        Me.pnlMain.Controls.Add(Me.cboStatus)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(470, 30)
        Me.pnlMain.TabIndex = 0
        '
        'cmdTop
        '
        Me.cmdTop.Enabled = False
        Me.cmdTop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTop.Location = New System.Drawing.Point(3, 3)
        Me.cmdTop.Name = "cmdTop"
        Me.cmdTop.Size = New System.Drawing.Size(20, 20)
        Me.cmdTop.TabIndex = 0
        Me.cmdTop.Text = "\"
        '
        'cmdMore
        '
        Me.cmdMore.Enabled = False
        Me.cmdMore.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdMore.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMore.Location = New System.Drawing.Point(26, 3)
        Me.cmdMore.Name = "cmdMore"
        Me.cmdMore.Size = New System.Drawing.Size(20, 20)
        Me.cmdMore.TabIndex = 1
        Me.cmdMore.Text = "+"
        '
        'txtList
        '
        Me.txtList.Location = New System.Drawing.Point(294, 4)
        Me.txtList.Name = "txtList"
        Me.txtList.Size = New System.Drawing.Size(170, 20)
        Me.txtList.TabIndex = 7
        '
        'lblList
        '
        Me.lblList.Location = New System.Drawing.Point(270, 7)
        Me.lblList.Name = "lblList"
        Me.lblList.Size = New System.Drawing.Size(23, 13)
        Me.lblList.TabIndex = 6
        Me.lblList.Text = "List"
        '
        'cmdDelete
        '
        Me.cmdDelete.Enabled = False
        Me.cmdDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDelete.Location = New System.Drawing.Point(218, 3)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(49, 21)
        Me.cmdDelete.TabIndex = 5
        Me.cmdDelete.Text = "&Delete"
        '
        'Patients
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(470, 306)
        Me.Controls.Add(Me.ctlGrid)
        Me.Controls.Add(Me.pnlMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Patients"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Patients"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblList As System.Windows.Forms.Label
    Friend WithEvents txtList As System.Windows.Forms.TextBox
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents cboStatus As System.Windows.Forms.ComboBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cmdInsert As System.Windows.Forms.Button
    Friend WithEvents cmdTop As System.Windows.Forms.Button
    Friend WithEvents cmdMore As System.Windows.Forms.Button
End Class
