Partial Class PatientLab
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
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

    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
    Protected WithEvents tlbMain As System.Windows.Forms.ToolBar
    Friend WithEvents btnNotes As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnActiveItem As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnAllItem As System.Windows.Forms.ToolBarButton
    Protected WithEvents ctlGrid As Grid
    Friend WithEvents splHorizontal As System.Windows.Forms.Splitter
    Protected WithEvents tpeNotes As TemplateEditor
    Friend WithEvents btnSeparator0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents radList As System.Windows.Forms.RadioButton
    Friend WithEvents radTable As System.Windows.Forms.RadioButton
    Friend WithEvents radGraph As System.Windows.Forms.RadioButton
    Friend WithEvents cboResult As System.Windows.Forms.ComboBox
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents dtpBegDate As HeroControl.DatePicker
    Protected WithEvents txtTable As System.Windows.Forms.TextBox
    Friend WithEvents pnlGraph As System.Windows.Forms.Panel
    Friend WithEvents pnlGraphics As System.Windows.Forms.Panel
    Friend WithEvents objTimer As System.Windows.Forms.Timer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PatientLab))
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.tlbMain = New System.Windows.Forms.ToolBar
        Me.btnNotes = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton
        Me.btnActiveItem = New System.Windows.Forms.ToolBarButton
        Me.btnAllItem = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator1 = New System.Windows.Forms.ToolBarButton
        Me.ctlGrid = New Grid
        Me.splHorizontal = New System.Windows.Forms.Splitter
        Me.tpeNotes = New TemplateEditor
        Me.radList = New System.Windows.Forms.RadioButton
        Me.radTable = New System.Windows.Forms.RadioButton
        Me.radGraph = New System.Windows.Forms.RadioButton
        Me.cboResult = New System.Windows.Forms.ComboBox
        Me.lblFrom = New System.Windows.Forms.Label
        Me.dtpBegDate = New HeroControl.DatePicker
        Me.txtTable = New System.Windows.Forms.TextBox
        Me.pnlGraph = New System.Windows.Forms.Panel
        Me.pnlGraphics = New System.Windows.Forms.Panel
        Me.objTimer = New System.Windows.Forms.Timer(Me.components)
        Me.pnlGraph.SuspendLayout()
        Me.SuspendLayout()
        '
        'imlToolBar
        '
        Me.imlToolBar.ImageStream = CType(resources.GetObject("imlToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlToolBar.TransparentColor = System.Drawing.Color.White
        Me.imlToolBar.Images.SetKeyName(0, "Notes.bmp")
        Me.imlToolBar.Images.SetKeyName(1, "ActiveItems.bmp")
        Me.imlToolBar.Images.SetKeyName(2, "AllItems.bmp")
        '
        'tlbMain
        '
        Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMain.AutoSize = False
        Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnNotes, Me.btnSeparator0, Me.btnActiveItem, Me.btnAllItem, Me.btnSeparator1})
        Me.tlbMain.ButtonSize = New System.Drawing.Size(24, 24)
        Me.tlbMain.Divider = False
        Me.tlbMain.DropDownArrows = True
        Me.tlbMain.ImageList = Me.imlToolBar
        Me.tlbMain.Location = New System.Drawing.Point(0, 0)
        Me.tlbMain.Name = "tlbMain"
        Me.tlbMain.ShowToolTips = True
        Me.tlbMain.Size = New System.Drawing.Size(647, 31)
        Me.tlbMain.TabIndex = 1
        '
        'btnNotes
        '
        Me.btnNotes.ImageIndex = 0
        Me.btnNotes.Name = "btnNotes"
        Me.btnNotes.Pushed = True
        Me.btnNotes.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btnNotes.ToolTipText = "Notes"
        '
        'btnSeparator0
        '
        Me.btnSeparator0.Name = "btnSeparator0"
        Me.btnSeparator0.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnActiveItem
        '
        Me.btnActiveItem.ImageIndex = 1
        Me.btnActiveItem.Name = "btnActiveItem"
        Me.btnActiveItem.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btnActiveItem.ToolTipText = "Active Items"
        '
        'btnAllItem
        '
        Me.btnAllItem.ImageIndex = 2
        Me.btnAllItem.Name = "btnAllItem"
        Me.btnAllItem.Pushed = True
        Me.btnAllItem.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btnAllItem.ToolTipText = "All Items"
        '
        'btnSeparator1
        '
        Me.btnSeparator1.Name = "btnSeparator1"
        Me.btnSeparator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ctlGrid
        '
        Me.ctlGrid.Col = -2
        Me.ctlGrid.Dock = System.Windows.Forms.DockStyle.Top
        Me.ctlGrid.Location = New System.Drawing.Point(0, 31)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(647, 166)
        Me.ctlGrid.TabIndex = 4
        Me.ctlGrid.TopRow = -1
        '
        'splHorizontal
        '
        Me.splHorizontal.Dock = System.Windows.Forms.DockStyle.Top
        Me.splHorizontal.Location = New System.Drawing.Point(0, 197)
        Me.splHorizontal.Name = "splHorizontal"
        Me.splHorizontal.Size = New System.Drawing.Size(647, 3)
        Me.splHorizontal.TabIndex = 3
        Me.splHorizontal.TabStop = False
        '
        'tpeNotes
        '
        Me.tpeNotes.AcceptsTab = True
        Me.tpeNotes.Data = ""
        Me.tpeNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpeNotes.Location = New System.Drawing.Point(0, 200)
        Me.tpeNotes.MaxLength = 8000
        Me.tpeNotes.Name = "tpeNotes"
        Me.tpeNotes.Size = New System.Drawing.Size(647, 178)
        Me.tpeNotes.TabIndex = 5
        Me.tpeNotes.Text = ""
        '
        'radList
        '
        Me.radList.Checked = True
        Me.radList.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radList.Location = New System.Drawing.Point(111, 8)
        Me.radList.Name = "radList"
        Me.radList.Size = New System.Drawing.Size(40, 16)
        Me.radList.TabIndex = 0
        Me.radList.TabStop = True
        Me.radList.Text = "List"
        '
        'radTable
        '
        Me.radTable.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radTable.Location = New System.Drawing.Point(149, 8)
        Me.radTable.Name = "radTable"
        Me.radTable.Size = New System.Drawing.Size(51, 16)
        Me.radTable.TabIndex = 1
        Me.radTable.Text = "Table"
        '
        'radGraph
        '
        Me.radGraph.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radGraph.Location = New System.Drawing.Point(197, 8)
        Me.radGraph.Name = "radGraph"
        Me.radGraph.Size = New System.Drawing.Size(54, 16)
        Me.radGraph.TabIndex = 2
        Me.radGraph.Text = "Graph"
        '
        'cboResult
        '
        Me.cboResult.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboResult.Enabled = False
        Me.cboResult.Location = New System.Drawing.Point(248, 6)
        Me.cboResult.Name = "cboResult"
        Me.cboResult.Size = New System.Drawing.Size(279, 21)
        Me.cboResult.TabIndex = 3
        '
        'lblFrom
        '
        Me.lblFrom.Enabled = False
        Me.lblFrom.Location = New System.Drawing.Point(530, 9)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(32, 13)
        Me.lblFrom.TabIndex = 6
        Me.lblFrom.Text = "From"
        '
        'dtpBegDate
        '
        Me.dtpBegDate.Enabled = False
        Me.dtpBegDate.Location = New System.Drawing.Point(561, 6)
        Me.dtpBegDate.Name = "dtpBegDate"
        Me.dtpBegDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpBegDate.TabIndex = 7
        Me.dtpBegDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'txtTable
        '
        Me.txtTable.AcceptsReturn = True
        Me.txtTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtTable.Location = New System.Drawing.Point(0, 200)
        Me.txtTable.MaxLength = 8000
        Me.txtTable.Multiline = True
        Me.txtTable.Name = "txtTable"
        Me.txtTable.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtTable.Size = New System.Drawing.Size(647, 178)
        Me.txtTable.TabIndex = 8
        Me.txtTable.Visible = False
        Me.txtTable.WordWrap = False
        '
        'pnlGraph
        '
        Me.pnlGraph.AutoScroll = True
        Me.pnlGraph.BackColor = System.Drawing.SystemColors.Window
        Me.pnlGraph.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlGraph.Controls.Add(Me.pnlGraphics)
        Me.pnlGraph.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGraph.Location = New System.Drawing.Point(0, 200)
        Me.pnlGraph.Name = "pnlGraph"
        Me.pnlGraph.Size = New System.Drawing.Size(647, 178)
        Me.pnlGraph.TabIndex = 10
        Me.pnlGraph.Visible = False
        '
        'pnlGraphics
        '
        Me.pnlGraphics.BackColor = System.Drawing.SystemColors.Window
        Me.pnlGraphics.Location = New System.Drawing.Point(0, 0)
        Me.pnlGraphics.Name = "pnlGraphics"
        Me.pnlGraphics.Size = New System.Drawing.Size(645, 182)
        Me.pnlGraphics.TabIndex = 0
        '
        'objTimer
        '
        Me.objTimer.Interval = 1
        '
        'PatientLab
        '
        Me.Controls.Add(Me.pnlGraph)
        Me.Controls.Add(Me.txtTable)
        Me.Controls.Add(Me.dtpBegDate)
        Me.Controls.Add(Me.lblFrom)
        Me.Controls.Add(Me.cboResult)
        Me.Controls.Add(Me.radGraph)
        Me.Controls.Add(Me.radTable)
        Me.Controls.Add(Me.radList)
        Me.Controls.Add(Me.tpeNotes)
        Me.Controls.Add(Me.splHorizontal)
        Me.Controls.Add(Me.ctlGrid)
        Me.Controls.Add(Me.tlbMain)
        Me.Name = "PatientLab"
        Me.Size = New System.Drawing.Size(647, 378)
        Me.pnlGraph.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
