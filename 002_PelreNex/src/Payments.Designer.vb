Option Explicit On

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Util
Imports HeroClass._Interface
Imports HeroControl

Partial Class Payments
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents ctlGrid As PelreNex.Grid
    Friend WithEvents cmdProvider As System.Windows.Forms.Button
    Friend WithEvents lblProvider As System.Windows.Forms.Label
    Friend WithEvents objTimer As System.Windows.Forms.Timer
    Friend WithEvents cboStatus As System.Windows.Forms.ComboBox
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents cmdInsurer As System.Windows.Forms.Button
    Friend WithEvents lblInsurer As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents dtpBegDate As HeroControl.DatePicker
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents dtpEndDate As HeroControl.DatePicker
    Friend WithEvents cmdMore As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Payments))
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.cmdMore = New System.Windows.Forms.Button
        Me.dtpEndDate = New HeroControl.DatePicker
        Me.lblTo = New System.Windows.Forms.Label
        Me.dtpBegDate = New HeroControl.DatePicker
        Me.lblFrom = New System.Windows.Forms.Label
        Me.lblInsurer = New System.Windows.Forms.Label
        Me.cmdInsurer = New System.Windows.Forms.Button
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.lblType = New System.Windows.Forms.Label
        Me.cboStatus = New System.Windows.Forms.ComboBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.lblProvider = New System.Windows.Forms.Label
        Me.cmdProvider = New System.Windows.Forms.Button
        Me.ctlGrid = New PelreNex.Grid
        Me.objTimer = New System.Windows.Forms.Timer(Me.components)
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.Add(Me.cmdMore)
        Me.pnlMain.Controls.Add(Me.dtpEndDate)
        Me.pnlMain.Controls.Add(Me.lblTo)
        Me.pnlMain.Controls.Add(Me.dtpBegDate)
        Me.pnlMain.Controls.Add(Me.lblFrom)
        Me.pnlMain.Controls.Add(Me.lblInsurer)
        Me.pnlMain.Controls.Add(Me.cmdInsurer)
        Me.pnlMain.Controls.Add(Me.cboType)
        Me.pnlMain.Controls.Add(Me.lblType)
        Me.pnlMain.Controls.Add(Me.cboStatus)
        Me.pnlMain.Controls.Add(Me.lblStatus)
        Me.pnlMain.Controls.Add(Me.lblProvider)
        Me.pnlMain.Controls.Add(Me.cmdProvider)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(470, 75)
        Me.pnlMain.TabIndex = 0
        '
        'cmdMore
        '
        Me.cmdMore.Enabled = False
        Me.cmdMore.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdMore.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMore.Location = New System.Drawing.Point(236, 48)
        Me.cmdMore.Name = "cmdMore"
        Me.cmdMore.Size = New System.Drawing.Size(20, 20)
        Me.cmdMore.TabIndex = 8
        Me.cmdMore.Text = "+"
        '
        'dtpEndDate
        '
        Me.dtpEndDate.Location = New System.Drawing.Point(148, 48)
        Me.dtpEndDate.Name = "dtpEndDate"
        Me.dtpEndDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpEndDate.TabIndex = 7
        Me.dtpEndDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblTo
        '
        Me.lblTo.Location = New System.Drawing.Point(126, 51)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(20, 12)
        Me.lblTo.TabIndex = 6
        Me.lblTo.Text = "To"
        '
        'dtpBegDate
        '
        Me.dtpBegDate.Location = New System.Drawing.Point(41, 48)
        Me.dtpBegDate.Name = "dtpBegDate"
        Me.dtpBegDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpBegDate.TabIndex = 5
        Me.dtpBegDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblFrom
        '
        Me.lblFrom.Location = New System.Drawing.Point(9, 51)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(36, 18)
        Me.lblFrom.TabIndex = 4
        Me.lblFrom.Text = "From"
        '
        'lblInsurer
        '
        Me.lblInsurer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblInsurer.Location = New System.Drawing.Point(74, 27)
        Me.lblInsurer.Name = "lblInsurer"
        Me.lblInsurer.Size = New System.Drawing.Size(389, 17)
        Me.lblInsurer.TabIndex = 3
        '
        'cmdInsurer
        '
        Me.cmdInsurer.Enabled = False
        Me.cmdInsurer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdInsurer.Location = New System.Drawing.Point(2, 25)
        Me.cmdInsurer.Name = "cmdInsurer"
        Me.cmdInsurer.Size = New System.Drawing.Size(67, 21)
        Me.cmdInsurer.TabIndex = 2
        Me.cmdInsurer.Text = "&Insurer..."
        '
        'cboType
        '
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.Items.AddRange(New Object() {"Private", "Insurer", "All"})
        Me.cboType.Location = New System.Drawing.Point(406, 48)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(58, 21)
        Me.cboType.TabIndex = 12
        '
        'lblType
        '
        Me.lblType.Location = New System.Drawing.Point(376, 51)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(30, 16)
        Me.lblType.TabIndex = 11
        Me.lblType.Text = "Type"
        '
        'cboStatus
        '
        Me.cboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStatus.Items.AddRange(New Object() {"Open", "Applied"})
        Me.cboStatus.Location = New System.Drawing.Point(297, 48)
        Me.cboStatus.Name = "cboStatus"
        Me.cboStatus.Size = New System.Drawing.Size(60, 21)
        Me.cboStatus.TabIndex = 10
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(260, 51)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(36, 11)
        Me.lblStatus.TabIndex = 9
        Me.lblStatus.Text = "Status"
        '
        'lblProvider
        '
        Me.lblProvider.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProvider.Location = New System.Drawing.Point(74, 4)
        Me.lblProvider.Name = "lblProvider"
        Me.lblProvider.Size = New System.Drawing.Size(390, 17)
        Me.lblProvider.TabIndex = 1
        '
        'cmdProvider
        '
        Me.cmdProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdProvider.Location = New System.Drawing.Point(2, 2)
        Me.cmdProvider.Name = "cmdProvider"
        Me.cmdProvider.Size = New System.Drawing.Size(67, 21)
        Me.cmdProvider.TabIndex = 0
        Me.cmdProvider.Text = "Pr&ovider..."
        '
        'ctlGrid
        '
        Me.ctlGrid.Col = -2
        Me.ctlGrid.Location = New System.Drawing.Point(0, 78)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(509, 227)
        Me.ctlGrid.TabIndex = 1
        Me.ctlGrid.TopRow = -1
        '
        'objTimer
        '
        Me.objTimer.Interval = 1
        '
        'Payments
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(470, 306)
        Me.Controls.Add(Me.ctlGrid)
        Me.Controls.Add(Me.pnlMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Payments"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Payments"
        Me.pnlMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
