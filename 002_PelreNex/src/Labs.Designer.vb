Imports HeroClass
Imports HeroControl

Partial Class Labs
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
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents ctlGrid As Grid
    Friend WithEvents cmdProvider As System.Windows.Forms.Button
    Friend WithEvents lblProvider As System.Windows.Forms.Label
    Friend WithEvents objTimer As System.Windows.Forms.Timer
    Friend WithEvents cboStatus As System.Windows.Forms.ComboBox
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents dtpBegDate As HeroControl.DatePicker
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents dtpEndDate As HeroControl.DatePicker
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents splHorizontal As System.Windows.Forms.Splitter
    Friend WithEvents cmdSetRead As System.Windows.Forms.Button
    Friend WithEvents splNotes As System.Windows.Forms.Splitter
    Friend WithEvents txtReport As System.Windows.Forms.TextBox
    Friend WithEvents tpeNotes As PelreNex.TemplateEditor
    Friend WithEvents pnlNotes As System.Windows.Forms.Panel
    Friend WithEvents objReportTimer As System.Windows.Forms.Timer
    Friend WithEvents cmdMore As System.Windows.Forms.Button
    Friend WithEvents cmdTask As System.Windows.Forms.Button
    Friend WithEvents cmdPatient As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Labs))
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.cmdPatient = New System.Windows.Forms.Button
        Me.cmdTask = New System.Windows.Forms.Button
        Me.cmdMore = New System.Windows.Forms.Button
        Me.cmdSetRead = New System.Windows.Forms.Button
        Me.dtpEndDate = New HeroControl.DatePicker
        Me.lblTo = New System.Windows.Forms.Label
        Me.dtpBegDate = New HeroControl.DatePicker
        Me.lblFrom = New System.Windows.Forms.Label
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.lblType = New System.Windows.Forms.Label
        Me.cboStatus = New System.Windows.Forms.ComboBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.lblProvider = New System.Windows.Forms.Label
        Me.cmdProvider = New System.Windows.Forms.Button
        Me.ctlGrid = New Grid
        Me.objTimer = New System.Windows.Forms.Timer(Me.components)
        Me.splHorizontal = New System.Windows.Forms.Splitter
        Me.objReportTimer = New System.Windows.Forms.Timer(Me.components)
        Me.pnlNotes = New System.Windows.Forms.Panel
        Me.splNotes = New System.Windows.Forms.Splitter
        Me.txtReport = New System.Windows.Forms.TextBox
        Me.tpeNotes = New PelreNex.TemplateEditor
        Me.pnlMain.SuspendLayout()
        Me.pnlNotes.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.Add(Me.cmdPatient)
        Me.pnlMain.Controls.Add(Me.cmdTask)
        Me.pnlMain.Controls.Add(Me.cmdMore)
        Me.pnlMain.Controls.Add(Me.cmdSetRead)
        Me.pnlMain.Controls.Add(Me.dtpEndDate)
        Me.pnlMain.Controls.Add(Me.lblTo)
        Me.pnlMain.Controls.Add(Me.dtpBegDate)
        Me.pnlMain.Controls.Add(Me.lblFrom)
        Me.pnlMain.Controls.Add(Me.cboType)
        Me.pnlMain.Controls.Add(Me.lblType)
        Me.pnlMain.Controls.Add(Me.cboStatus)
        Me.pnlMain.Controls.Add(Me.lblStatus)
        Me.pnlMain.Controls.Add(Me.lblProvider)
        Me.pnlMain.Controls.Add(Me.cmdProvider)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(470, 52)
        Me.pnlMain.TabIndex = 0
        '
        'cmdPatient
        '
        Me.cmdPatient.Enabled = False
        Me.cmdPatient.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPatient.Location = New System.Drawing.Point(144, 2)
        Me.cmdPatient.Name = "cmdPatient"
        Me.cmdPatient.Size = New System.Drawing.Size(67, 21)
        Me.cmdPatient.TabIndex = 2
        Me.cmdPatient.Text = "&Patient..."
        '
        'cmdTask
        '
        Me.cmdTask.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdTask.Location = New System.Drawing.Point(73, 2)
        Me.cmdTask.Name = "cmdTask"
        Me.cmdTask.Size = New System.Drawing.Size(67, 21)
        Me.cmdTask.TabIndex = 1
        Me.cmdTask.Text = "Tas&k..."
        '
        'cmdMore
        '
        Me.cmdMore.Enabled = False
        Me.cmdMore.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdMore.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMore.Location = New System.Drawing.Point(239, 25)
        Me.cmdMore.Name = "cmdMore"
        Me.cmdMore.Size = New System.Drawing.Size(20, 20)
        Me.cmdMore.TabIndex = 9
        Me.cmdMore.Text = "+"
        '
        'cmdSetRead
        '
        Me.cmdSetRead.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSetRead.Location = New System.Drawing.Point(2, 2)
        Me.cmdSetRead.Name = "cmdSetRead"
        Me.cmdSetRead.Size = New System.Drawing.Size(67, 21)
        Me.cmdSetRead.TabIndex = 0
        Me.cmdSetRead.Text = "&Set Read"
        '
        'dtpEndDate
        '
        Me.dtpEndDate.Location = New System.Drawing.Point(151, 25)
        Me.dtpEndDate.Name = "dtpEndDate"
        Me.dtpEndDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpEndDate.TabIndex = 8
        Me.dtpEndDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblTo
        '
        Me.lblTo.Location = New System.Drawing.Point(128, 28)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(20, 12)
        Me.lblTo.TabIndex = 7
        Me.lblTo.Text = "To"
        '
        'dtpBegDate
        '
        Me.dtpBegDate.Location = New System.Drawing.Point(41, 25)
        Me.dtpBegDate.Name = "dtpBegDate"
        Me.dtpBegDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpBegDate.TabIndex = 6
        Me.dtpBegDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblFrom
        '
        Me.lblFrom.Location = New System.Drawing.Point(10, 28)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(36, 18)
        Me.lblFrom.TabIndex = 5
        Me.lblFrom.Text = "From"
        '
        'cboType
        '
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.Items.AddRange(New Object() {"All", "Abnormal", "Normal"})
        Me.cboType.Location = New System.Drawing.Point(393, 25)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(71, 21)
        Me.cboType.TabIndex = 13
        '
        'lblType
        '
        Me.lblType.Location = New System.Drawing.Point(363, 28)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(30, 16)
        Me.lblType.TabIndex = 12
        Me.lblType.Text = "Type"
        '
        'cboStatus
        '
        Me.cboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStatus.Items.AddRange(New Object() {"Unread", "Read"})
        Me.cboStatus.Location = New System.Drawing.Point(301, 25)
        Me.cboStatus.Name = "cboStatus"
        Me.cboStatus.Size = New System.Drawing.Size(61, 21)
        Me.cboStatus.TabIndex = 11
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(263, 28)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(36, 11)
        Me.lblStatus.TabIndex = 10
        Me.lblStatus.Text = "Status"
        '
        'lblProvider
        '
        Me.lblProvider.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProvider.Location = New System.Drawing.Point(286, 4)
        Me.lblProvider.Name = "lblProvider"
        Me.lblProvider.Size = New System.Drawing.Size(175, 17)
        Me.lblProvider.TabIndex = 4
        '
        'cmdProvider
        '
        Me.cmdProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdProvider.Location = New System.Drawing.Point(215, 2)
        Me.cmdProvider.Name = "cmdProvider"
        Me.cmdProvider.Size = New System.Drawing.Size(67, 21)
        Me.cmdProvider.TabIndex = 3
        Me.cmdProvider.Text = "Pr&ovider..."
        '
        'ctlGrid
        '
        Me.ctlGrid.Col = -2
        Me.ctlGrid.Dock = System.Windows.Forms.DockStyle.Top
        Me.ctlGrid.Location = New System.Drawing.Point(0, 52)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(470, 126)
        Me.ctlGrid.TabIndex = 14
        Me.ctlGrid.TopRow = -1
        '
        'objTimer
        '
        Me.objTimer.Interval = 1
        '
        'splHorizontal
        '
        Me.splHorizontal.Dock = System.Windows.Forms.DockStyle.Top
        Me.splHorizontal.Location = New System.Drawing.Point(0, 178)
        Me.splHorizontal.Name = "splHorizontal"
        Me.splHorizontal.Size = New System.Drawing.Size(470, 3)
        Me.splHorizontal.TabIndex = 2
        Me.splHorizontal.TabStop = False
        '
        'objReportTimer
        '
        Me.objReportTimer.Interval = 1
        '
        'pnlNotes
        '
        Me.pnlNotes.Controls.Add(Me.splNotes)
        Me.pnlNotes.Controls.Add(Me.txtReport)
        Me.pnlNotes.Controls.Add(Me.tpeNotes)
        Me.pnlNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlNotes.Location = New System.Drawing.Point(0, 181)
        Me.pnlNotes.Name = "pnlNotes"
        Me.pnlNotes.Size = New System.Drawing.Size(470, 125)
        Me.pnlNotes.TabIndex = 1
        '
        'splNotes
        '
        Me.splNotes.Dock = System.Windows.Forms.DockStyle.Top
        Me.splNotes.Location = New System.Drawing.Point(0, 53)
        Me.splNotes.MinExtra = 0
        Me.splNotes.MinSize = 0
        Me.splNotes.Name = "splNotes"
        Me.splNotes.Size = New System.Drawing.Size(470, 3)
        Me.splNotes.TabIndex = 3
        Me.splNotes.TabStop = False
        '
        'txtReport
        '
        Me.txtReport.Font = New System.Drawing.Font("Lucida Console", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReport.Location = New System.Drawing.Point(0, 56)
        Me.txtReport.Multiline = True
        Me.txtReport.Name = "txtReport"
        Me.txtReport.ReadOnly = True
        Me.txtReport.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtReport.Size = New System.Drawing.Size(470, 72)
        Me.txtReport.TabIndex = 16
        Me.txtReport.WordWrap = False
        '
        'tpeNotes
        '
        Me.tpeNotes.AcceptsTab = True
        Me.tpeNotes.Data = ""
        Me.tpeNotes.Dock = System.Windows.Forms.DockStyle.Top
        Me.tpeNotes.Location = New System.Drawing.Point(0, 0)
        Me.tpeNotes.MaxLength = 8000
        Me.tpeNotes.Name = "tpeNotes"
        Me.tpeNotes.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.tpeNotes.Size = New System.Drawing.Size(470, 53)
        Me.tpeNotes.TabIndex = 15
        Me.tpeNotes.Text = ""
        '
        'Labs
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(470, 306)
        Me.Controls.Add(Me.pnlNotes)
        Me.Controls.Add(Me.splHorizontal)
        Me.Controls.Add(Me.ctlGrid)
        Me.Controls.Add(Me.pnlMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Labs"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Labs"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlNotes.ResumeLayout(False)
        Me.pnlNotes.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
