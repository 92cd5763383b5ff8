<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Tasks
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Tasks))
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.cmdMore = New System.Windows.Forms.Button
        Me.cmdSetComplete = New System.Windows.Forms.Button
        Me.chkByRole = New System.Windows.Forms.CheckBox
        Me.chkByAssignor = New System.Windows.Forms.CheckBox
        Me.dtpEndDate = New HeroControl.DatePicker
        Me.lblTo = New System.Windows.Forms.Label
        Me.dtpBegDate = New HeroControl.DatePicker
        Me.lblFrom = New System.Windows.Forms.Label
        Me.cboPriority = New System.Windows.Forms.ComboBox
        Me.lblPriority = New System.Windows.Forms.Label
        Me.cboStatus = New System.Windows.Forms.ComboBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.ctlGrid = New Grid
        Me.objTimer = New System.Windows.Forms.Timer(Me.components)
        Me.splHorizontal = New System.Windows.Forms.Splitter
        Me.tpeNotes = New TemplateEditor
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.Add(Me.cmdMore)
        Me.pnlMain.Controls.Add(Me.cmdSetComplete)
        Me.pnlMain.Controls.Add(Me.chkByRole)
        Me.pnlMain.Controls.Add(Me.chkByAssignor)
        Me.pnlMain.Controls.Add(Me.dtpEndDate)
        Me.pnlMain.Controls.Add(Me.lblTo)
        Me.pnlMain.Controls.Add(Me.dtpBegDate)
        Me.pnlMain.Controls.Add(Me.lblFrom)
        Me.pnlMain.Controls.Add(Me.cboPriority)
        Me.pnlMain.Controls.Add(Me.lblPriority)
        Me.pnlMain.Controls.Add(Me.cboStatus)
        Me.pnlMain.Controls.Add(Me.lblStatus)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(470, 51)
        Me.pnlMain.TabIndex = 0
        '
        'cmdMore
        '
        Me.cmdMore.Enabled = False
        Me.cmdMore.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdMore.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMore.Location = New System.Drawing.Point(223, 25)
        Me.cmdMore.Name = "cmdMore"
        Me.cmdMore.Size = New System.Drawing.Size(20, 20)
        Me.cmdMore.TabIndex = 7
        Me.cmdMore.Text = "+"
        '
        'cmdSetComplete
        '
        Me.cmdSetComplete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSetComplete.Location = New System.Drawing.Point(2, 2)
        Me.cmdSetComplete.Name = "cmdSetComplete"
        Me.cmdSetComplete.Size = New System.Drawing.Size(82, 21)
        Me.cmdSetComplete.TabIndex = 0
        Me.cmdSetComplete.Text = "&Set Complete"
        '
        'chkByRole
        '
        Me.chkByRole.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkByRole.Location = New System.Drawing.Point(91, 3)
        Me.chkByRole.Name = "chkByRole"
        Me.chkByRole.Size = New System.Drawing.Size(63, 18)
        Me.chkByRole.TabIndex = 1
        Me.chkByRole.Text = "By Role"
        '
        'chkByAssignor
        '
        Me.chkByAssignor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkByAssignor.Location = New System.Drawing.Point(155, 3)
        Me.chkByAssignor.Name = "chkByAssignor"
        Me.chkByAssignor.Size = New System.Drawing.Size(88, 18)
        Me.chkByAssignor.TabIndex = 2
        Me.chkByAssignor.Text = "By Assignor"
        '
        'dtpEndDate
        '
        Me.dtpEndDate.Location = New System.Drawing.Point(137, 25)
        Me.dtpEndDate.Name = "dtpEndDate"
        Me.dtpEndDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpEndDate.TabIndex = 6
        Me.dtpEndDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblTo
        '
        Me.lblTo.Location = New System.Drawing.Point(116, 27)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(20, 12)
        Me.lblTo.TabIndex = 5
        Me.lblTo.Text = "To"
        '
        'dtpBegDate
        '
        Me.dtpBegDate.Location = New System.Drawing.Point(33, 25)
        Me.dtpBegDate.Name = "dtpBegDate"
        Me.dtpBegDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpBegDate.TabIndex = 4
        Me.dtpBegDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblFrom
        '
        Me.lblFrom.Location = New System.Drawing.Point(3, 27)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(31, 15)
        Me.lblFrom.TabIndex = 3
        Me.lblFrom.Text = "From"
        '
        'cboPriority
        '
        Me.cboPriority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPriority.Items.AddRange(New Object() {"All", "Low", "Normal", "High"})
        Me.cboPriority.Location = New System.Drawing.Point(397, 25)
        Me.cboPriority.Name = "cboPriority"
        Me.cboPriority.Size = New System.Drawing.Size(67, 21)
        Me.cboPriority.TabIndex = 11
        '
        'lblPriority
        '
        Me.lblPriority.Location = New System.Drawing.Point(360, 27)
        Me.lblPriority.Name = "lblPriority"
        Me.lblPriority.Size = New System.Drawing.Size(41, 16)
        Me.lblPriority.TabIndex = 10
        Me.lblPriority.Text = "Priority"
        '
        'cboStatus
        '
        Me.cboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStatus.Items.AddRange(New Object() {"Draft", "Open", "Complete"})
        Me.cboStatus.Location = New System.Drawing.Point(282, 25)
        Me.cboStatus.Name = "cboStatus"
        Me.cboStatus.Size = New System.Drawing.Size(78, 21)
        Me.cboStatus.TabIndex = 9
        Me.cboStatus.TabStop = False
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(244, 27)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(36, 11)
        Me.lblStatus.TabIndex = 8
        Me.lblStatus.Text = "Status"
        '
        'ctlGrid
        '
        Me.ctlGrid.Col = -2
        Me.ctlGrid.Dock = System.Windows.Forms.DockStyle.Top
        Me.ctlGrid.Location = New System.Drawing.Point(0, 51)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(470, 126)
        Me.ctlGrid.TabIndex = 11
        Me.ctlGrid.TopRow = -1
        '
        'objTimer
        '
        Me.objTimer.Interval = 1
        '
        'splHorizontal
        '
        Me.splHorizontal.Dock = System.Windows.Forms.DockStyle.Top
        Me.splHorizontal.Location = New System.Drawing.Point(0, 177)
        Me.splHorizontal.Name = "splHorizontal"
        Me.splHorizontal.Size = New System.Drawing.Size(470, 3)
        Me.splHorizontal.TabIndex = 12
        Me.splHorizontal.TabStop = False
        '
        'tpeNotes
        '
        Me.tpeNotes.Data = ""
        Me.tpeNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpeNotes.Location = New System.Drawing.Point(0, 180)
        Me.tpeNotes.MaxLength = 8000
        Me.tpeNotes.Name = "tpeNotes"
        Me.tpeNotes.Size = New System.Drawing.Size(470, 126)
        Me.tpeNotes.TabIndex = 13
        Me.tpeNotes.Text = ""
        '
        'Tasks
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(470, 306)
        Me.Controls.Add(Me.tpeNotes)
        Me.Controls.Add(Me.splHorizontal)
        Me.Controls.Add(Me.ctlGrid)
        Me.Controls.Add(Me.pnlMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Tasks"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Tasks"
        Me.pnlMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents ctlGrid As Grid
    Friend WithEvents objTimer As System.Windows.Forms.Timer
    Friend WithEvents cboStatus As System.Windows.Forms.ComboBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents dtpBegDate As HeroControl.DatePicker
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents dtpEndDate As HeroControl.DatePicker
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents lblPriority As System.Windows.Forms.Label
    Friend WithEvents cboPriority As System.Windows.Forms.ComboBox
    Friend WithEvents chkByRole As System.Windows.Forms.CheckBox
    Friend WithEvents chkByAssignor As System.Windows.Forms.CheckBox
    Friend WithEvents splHorizontal As System.Windows.Forms.Splitter
    Friend WithEvents cmdSetComplete As System.Windows.Forms.Button
    Friend WithEvents cmdMore As System.Windows.Forms.Button
    Friend WithEvents tpeNotes As TemplateEditor
End Class
