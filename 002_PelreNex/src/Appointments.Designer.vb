Partial Class Appointments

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
  Friend WithEvents lblProvider As System.Windows.Forms.Label
  Friend WithEvents cmdProvider As System.Windows.Forms.Button
  Friend WithEvents objTimer As System.Windows.Forms.Timer
  Friend WithEvents lblDate As System.Windows.Forms.Label
  Friend WithEvents dtpDate As HeroControl.DatePicker
  Friend WithEvents tabControl As System.Windows.Forms.TabControl
  Friend WithEvents tabDay As System.Windows.Forms.TabPage
  Friend WithEvents tabMonth As System.Windows.Forms.TabPage
  Friend WithEvents lblDay As System.Windows.Forms.Label
  Friend WithEvents lblText As System.Windows.Forms.Label
  Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
  Friend WithEvents DayView As DayView
  Friend WithEvents MonthView As MonthView
  Friend WithEvents cmdBill As System.Windows.Forms.Button
  Friend WithEvents chkBillable As System.Windows.Forms.CheckBox
  Friend WithEvents chkNoPersonal As System.Windows.Forms.CheckBox
  Friend WithEvents chkNoSlot As System.Windows.Forms.CheckBox
  Friend WithEvents chkNoSynch As System.Windows.Forms.CheckBox
  Friend WithEvents tlbMain As System.Windows.Forms.ToolBar
  Friend WithEvents btnPriorYear As System.Windows.Forms.ToolBarButton
  Friend WithEvents btnPriorMonth As System.Windows.Forms.ToolBarButton
  Friend WithEvents btnPriorWeek As System.Windows.Forms.ToolBarButton
  Friend WithEvents btnPriorDay As System.Windows.Forms.ToolBarButton
  Friend WithEvents btnSepartor0 As System.Windows.Forms.ToolBarButton
  Friend WithEvents btnToday As System.Windows.Forms.ToolBarButton
  Friend WithEvents btnSeparator1 As System.Windows.Forms.ToolBarButton
  Friend WithEvents btnNextDay As System.Windows.Forms.ToolBarButton
  Friend WithEvents btnNextWeek As System.Windows.Forms.ToolBarButton
  Friend WithEvents btnNextMonth As System.Windows.Forms.ToolBarButton
  Friend WithEvents btnNextYear As System.Windows.Forms.ToolBarButton
  Friend WithEvents btnSeparator2 As System.Windows.Forms.ToolBarButton
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Appointments))
    Me.pnlMain = New System.Windows.Forms.Panel()
    Me.chkNoSynch = New System.Windows.Forms.CheckBox()
    Me.chkNoSlot = New System.Windows.Forms.CheckBox()
    Me.chkNoPersonal = New System.Windows.Forms.CheckBox()
    Me.chkBillable = New System.Windows.Forms.CheckBox()
    Me.cmdBill = New System.Windows.Forms.Button()
    Me.lblText = New System.Windows.Forms.Label()
    Me.lblDay = New System.Windows.Forms.Label()
    Me.lblDate = New System.Windows.Forms.Label()
    Me.dtpDate = New HeroControl.DatePicker()
    Me.lblProvider = New System.Windows.Forms.Label()
    Me.cmdProvider = New System.Windows.Forms.Button()
    Me.objTimer = New System.Windows.Forms.Timer(Me.components)
    Me.tabControl = New System.Windows.Forms.TabControl()
    Me.tabDay = New System.Windows.Forms.TabPage()
    Me.tabMonth = New System.Windows.Forms.TabPage()
    Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
    Me.tlbMain = New System.Windows.Forms.ToolBar()
    Me.btnPriorYear = New System.Windows.Forms.ToolBarButton()
    Me.btnPriorMonth = New System.Windows.Forms.ToolBarButton()
    Me.btnPriorWeek = New System.Windows.Forms.ToolBarButton()
    Me.btnPriorDay = New System.Windows.Forms.ToolBarButton()
    Me.btnSepartor0 = New System.Windows.Forms.ToolBarButton()
    Me.btnToday = New System.Windows.Forms.ToolBarButton()
    Me.btnSeparator1 = New System.Windows.Forms.ToolBarButton()
    Me.btnNextDay = New System.Windows.Forms.ToolBarButton()
    Me.btnNextWeek = New System.Windows.Forms.ToolBarButton()
    Me.btnNextMonth = New System.Windows.Forms.ToolBarButton()
    Me.btnNextYear = New System.Windows.Forms.ToolBarButton()
    Me.btnSeparator2 = New System.Windows.Forms.ToolBarButton()
    Me.DayView = New DayView()
    Me.MonthView = New MonthView()
    Me.pnlMain.SuspendLayout()
    Me.tabControl.SuspendLayout()
    Me.tabDay.SuspendLayout()
    Me.tabMonth.SuspendLayout()
    Me.SuspendLayout()
    '
    'pnlMain
    '
    Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.pnlMain.Controls.Add(Me.chkNoSynch)
    Me.pnlMain.Controls.Add(Me.chkNoSlot)
    Me.pnlMain.Controls.Add(Me.chkNoPersonal)
    Me.pnlMain.Controls.Add(Me.chkBillable)
    Me.pnlMain.Controls.Add(Me.cmdBill)
    Me.pnlMain.Controls.Add(Me.lblText)
    Me.pnlMain.Controls.Add(Me.lblDay)
    Me.pnlMain.Controls.Add(Me.lblDate)
    Me.pnlMain.Controls.Add(Me.dtpDate)
    Me.pnlMain.Controls.Add(Me.lblProvider)
    Me.pnlMain.Controls.Add(Me.cmdProvider)
    Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlMain.Location = New System.Drawing.Point(0, 0)
    Me.pnlMain.Name = "pnlMain"
    Me.pnlMain.Size = New System.Drawing.Size(581, 53)
    Me.pnlMain.TabIndex = 2
    '
    'chkNoSynch
    '
    Me.chkNoSynch.AutoSize = True
    Me.chkNoSynch.Location = New System.Drawing.Point(508, 5)
    Me.chkNoSynch.Name = "chkNoSynch"
    Me.chkNoSynch.Size = New System.Drawing.Size(76, 17)
    Me.chkNoSynch.TabIndex = 8
    Me.chkNoSynch.Text = "No Synch."
    Me.chkNoSynch.UseVisualStyleBackColor = True
    '
    'chkNoSlot
    '
    Me.chkNoSlot.AutoSize = True
    Me.chkNoSlot.Location = New System.Drawing.Point(443, 5)
    Me.chkNoSlot.Name = "chkNoSlot"
    Me.chkNoSlot.Size = New System.Drawing.Size(66, 17)
    Me.chkNoSlot.TabIndex = 7
    Me.chkNoSlot.Text = "No Slots"
    Me.chkNoSlot.UseVisualStyleBackColor = True
    '
    'chkNoPersonal
    '
    Me.chkNoPersonal.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.chkNoPersonal.Location = New System.Drawing.Point(364, 5)
    Me.chkNoPersonal.Name = "chkNoPersonal"
    Me.chkNoPersonal.Size = New System.Drawing.Size(78, 17)
    Me.chkNoPersonal.TabIndex = 6
    Me.chkNoPersonal.Text = "No Personal"
    '
    'chkBillable
    '
    Me.chkBillable.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.chkBillable.Location = New System.Drawing.Point(310, 5)
    Me.chkBillable.Name = "chkBillable"
    Me.chkBillable.Size = New System.Drawing.Size(54, 17)
    Me.chkBillable.TabIndex = 5
    Me.chkBillable.Text = "Billable"
    '
    'cmdBill
    '
    Me.cmdBill.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdBill.Location = New System.Drawing.Point(247, 3)
    Me.cmdBill.Name = "cmdBill"
    Me.cmdBill.Size = New System.Drawing.Size(58, 21)
    Me.cmdBill.TabIndex = 4
    Me.cmdBill.Text = "Auto-bill..."
    '
    'lblText
    '
    Me.lblText.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblText.Location = New System.Drawing.Point(43, 5)
    Me.lblText.Name = "lblText"
    Me.lblText.Size = New System.Drawing.Size(83, 17)
    Me.lblText.TabIndex = 1
    '
    'lblDay
    '
    Me.lblDay.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblDay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblDay.Location = New System.Drawing.Point(5, 5)
    Me.lblDay.Name = "lblDay"
    Me.lblDay.Size = New System.Drawing.Size(33, 17)
    Me.lblDay.TabIndex = 0
    '
    'lblDate
    '
    Me.lblDate.Location = New System.Drawing.Point(129, 7)
    Me.lblDate.Name = "lblDate"
    Me.lblDate.Size = New System.Drawing.Size(31, 13)
    Me.lblDate.TabIndex = 2
    Me.lblDate.Text = "Date"
    '
    'dtpDate
    '
    Me.dtpDate.Location = New System.Drawing.Point(160, 4)
    Me.dtpDate.Name = "dtpDate"
    Me.dtpDate.Size = New System.Drawing.Size(83, 20)
    Me.dtpDate.TabIndex = 3
    Me.dtpDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
    '
    'lblProvider
    '
    Me.lblProvider.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblProvider.Location = New System.Drawing.Point(73, 28)
    Me.lblProvider.Name = "lblProvider"
    Me.lblProvider.Size = New System.Drawing.Size(502, 17)
    Me.lblProvider.TabIndex = 10
    '
    'cmdProvider
    '
    Me.cmdProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdProvider.Location = New System.Drawing.Point(3, 26)
    Me.cmdProvider.Name = "cmdProvider"
    Me.cmdProvider.Size = New System.Drawing.Size(66, 21)
    Me.cmdProvider.TabIndex = 9
    Me.cmdProvider.Text = "Pr&ovider..."
    '
    'objTimer
    '
    Me.objTimer.Interval = 1
    '
    'tabControl
    '
    Me.tabControl.Controls.Add(Me.tabDay)
    Me.tabControl.Controls.Add(Me.tabMonth)
    Me.tabControl.Location = New System.Drawing.Point(0, 86)
    Me.tabControl.Name = "tabControl"
    Me.tabControl.SelectedIndex = 0
    Me.tabControl.Size = New System.Drawing.Size(470, 252)
    Me.tabControl.TabIndex = 3
    '
    'tabDay
    '
    Me.tabDay.Controls.Add(Me.DayView)
    Me.tabDay.Location = New System.Drawing.Point(4, 22)
    Me.tabDay.Name = "tabDay"
    Me.tabDay.Size = New System.Drawing.Size(462, 226)
    Me.tabDay.TabIndex = 0
    Me.tabDay.Text = "Day"
    '
    'tabMonth
    '
    Me.tabMonth.Controls.Add(Me.MonthView)
    Me.tabMonth.Location = New System.Drawing.Point(4, 22)
    Me.tabMonth.Name = "tabMonth"
    Me.tabMonth.Size = New System.Drawing.Size(462, 226)
    Me.tabMonth.TabIndex = 1
    Me.tabMonth.Text = "Month"
    '
    'imlToolBar
    '
    Me.imlToolBar.ImageStream = CType(resources.GetObject("imlToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.imlToolBar.TransparentColor = System.Drawing.Color.White
    Me.imlToolBar.Images.SetKeyName(0, "PriorYear.bmp")
    Me.imlToolBar.Images.SetKeyName(1, "PriorMonth.bmp")
    Me.imlToolBar.Images.SetKeyName(2, "PriorWeek.bmp")
    Me.imlToolBar.Images.SetKeyName(3, "PriorDay.bmp")
    Me.imlToolBar.Images.SetKeyName(4, "Today.bmp")
    Me.imlToolBar.Images.SetKeyName(5, "NextDay.bmp")
    Me.imlToolBar.Images.SetKeyName(6, "NextWeek.bmp")
    Me.imlToolBar.Images.SetKeyName(7, "NextMonth.bmp")
    Me.imlToolBar.Images.SetKeyName(8, "NextYear.bmp")
    '
    'tlbMain
    '
    Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
    Me.tlbMain.AutoSize = False
    Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnPriorYear, Me.btnPriorMonth, Me.btnPriorWeek, Me.btnPriorDay, Me.btnSepartor0, Me.btnToday, Me.btnSeparator1, Me.btnNextDay, Me.btnNextWeek, Me.btnNextMonth, Me.btnNextYear, Me.btnSeparator2})
    Me.tlbMain.ButtonSize = New System.Drawing.Size(24, 24)
    Me.tlbMain.DropDownArrows = True
    Me.tlbMain.ImageList = Me.imlToolBar
    Me.tlbMain.Location = New System.Drawing.Point(0, 53)
    Me.tlbMain.Name = "tlbMain"
    Me.tlbMain.ShowToolTips = True
    Me.tlbMain.Size = New System.Drawing.Size(581, 31)
    Me.tlbMain.TabIndex = 4
    '
    'btnPriorYear
    '
    Me.btnPriorYear.ImageIndex = 0
    Me.btnPriorYear.Name = "btnPriorYear"
    Me.btnPriorYear.ToolTipText = "Prior Year"
    '
    'btnPriorMonth
    '
    Me.btnPriorMonth.ImageIndex = 1
    Me.btnPriorMonth.Name = "btnPriorMonth"
    Me.btnPriorMonth.ToolTipText = "Prior Month (PgDn)"
    '
    'btnPriorWeek
    '
    Me.btnPriorWeek.ImageIndex = 2
    Me.btnPriorWeek.Name = "btnPriorWeek"
    Me.btnPriorWeek.ToolTipText = "Prior Week"
    '
    'btnPriorDay
    '
    Me.btnPriorDay.ImageIndex = 3
    Me.btnPriorDay.Name = "btnPriorDay"
    Me.btnPriorDay.ToolTipText = "Prior Day (Ctrl+Down Arrow)"
    '
    'btnSepartor0
    '
    Me.btnSepartor0.Name = "btnSepartor0"
    Me.btnSepartor0.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
    '
    'btnToday
    '
    Me.btnToday.ImageIndex = 4
    Me.btnToday.Name = "btnToday"
    Me.btnToday.ToolTipText = "Today (Home)"
    '
    'btnSeparator1
    '
    Me.btnSeparator1.Name = "btnSeparator1"
    Me.btnSeparator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
    '
    'btnNextDay
    '
    Me.btnNextDay.ImageIndex = 5
    Me.btnNextDay.Name = "btnNextDay"
    Me.btnNextDay.ToolTipText = "Next Day (Ctrl+Up Arrow)"
    '
    'btnNextWeek
    '
    Me.btnNextWeek.ImageIndex = 6
    Me.btnNextWeek.Name = "btnNextWeek"
    Me.btnNextWeek.ToolTipText = "Next Week"
    '
    'btnNextMonth
    '
    Me.btnNextMonth.ImageIndex = 7
    Me.btnNextMonth.Name = "btnNextMonth"
    Me.btnNextMonth.ToolTipText = "Next Month (PgUp)"
    '
    'btnNextYear
    '
    Me.btnNextYear.ImageIndex = 8
    Me.btnNextYear.Name = "btnNextYear"
    Me.btnNextYear.ToolTipText = "Next Year"
    '
    'btnSeparator2
    '
    Me.btnSeparator2.Name = "btnSeparator2"
    Me.btnSeparator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
    '
    'DayView
    '
    Me.DayView.Dock = System.Windows.Forms.DockStyle.Fill
    Me.DayView.Location = New System.Drawing.Point(0, 0)
    Me.DayView.Name = "DayView"
    Me.DayView.Size = New System.Drawing.Size(462, 226)
    Me.DayView.TabIndex = 0
    Me.DayView.TopRow = -1
    '
    'MonthView
    '
    Me.MonthView.Dock = System.Windows.Forms.DockStyle.Fill
    Me.MonthView.Location = New System.Drawing.Point(0, 0)
    Me.MonthView.Name = "MonthView"
    Me.MonthView.Size = New System.Drawing.Size(462, 226)
    Me.MonthView.TabIndex = 1
    '
    'Appointments
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(581, 399)
    Me.Controls.Add(Me.tlbMain)
    Me.Controls.Add(Me.tabControl)
    Me.Controls.Add(Me.pnlMain)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "Appointments"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.Text = "Appointments"
    Me.pnlMain.ResumeLayout(False)
    Me.pnlMain.PerformLayout()
    Me.tabControl.ResumeLayout(False)
    Me.tabDay.ResumeLayout(False)
    Me.tabMonth.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
