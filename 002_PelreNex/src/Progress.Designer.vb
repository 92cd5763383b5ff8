Partial Class Progress
  Inherits System.Windows.Forms.UserControl

  'UserControl overrides dispose to clean up the component list.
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
  Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
  Protected WithEvents tlbMain As System.Windows.Forms.ToolBar
  Friend WithEvents btnActiveItem As System.Windows.Forms.ToolBarButton
  Friend WithEvents btnAllItem As System.Windows.Forms.ToolBarButton
  Friend WithEvents btnSeparator0 As System.Windows.Forms.ToolBarButton
  Friend WithEvents btnSeparator1 As System.Windows.Forms.ToolBarButton
  Protected WithEvents ctlGrid As Grid
  Friend WithEvents splHorizontal As System.Windows.Forms.Splitter
  Friend WithEvents btnNew As System.Windows.Forms.ToolBarButton
  Friend WithEvents btnOpen As System.Windows.Forms.ToolBarButton
  Friend WithEvents chkAppointment As System.Windows.Forms.CheckBox
  Friend WithEvents chkEncounter As System.Windows.Forms.CheckBox
  Friend WithEvents chkRx As System.Windows.Forms.CheckBox
  Friend WithEvents chkRequisition As System.Windows.Forms.CheckBox
  Friend WithEvents chkLab As System.Windows.Forms.CheckBox
  Friend WithEvents chkTask As System.Windows.Forms.CheckBox
  Friend WithEvents chkReferral As System.Windows.Forms.CheckBox
  Friend WithEvents chkAttachment As System.Windows.Forms.CheckBox
  Friend WithEvents ProgressView As PelreNex.ProgressView
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Progress))
    Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
    Me.tlbMain = New System.Windows.Forms.ToolBar
    Me.btnNew = New System.Windows.Forms.ToolBarButton
    Me.btnOpen = New System.Windows.Forms.ToolBarButton
    Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton
    Me.btnActiveItem = New System.Windows.Forms.ToolBarButton
    Me.btnAllItem = New System.Windows.Forms.ToolBarButton
    Me.btnSeparator1 = New System.Windows.Forms.ToolBarButton
    Me.ctlGrid = New PelreNex.Grid
    Me.splHorizontal = New System.Windows.Forms.Splitter
    Me.chkAppointment = New System.Windows.Forms.CheckBox
    Me.chkEncounter = New System.Windows.Forms.CheckBox
    Me.chkRx = New System.Windows.Forms.CheckBox
    Me.chkRequisition = New System.Windows.Forms.CheckBox
    Me.chkLab = New System.Windows.Forms.CheckBox
    Me.chkTask = New System.Windows.Forms.CheckBox
    Me.chkReferral = New System.Windows.Forms.CheckBox
    Me.chkAttachment = New System.Windows.Forms.CheckBox
    Me.ProgressView = New PelreNex.ProgressView
    Me.SuspendLayout()
    '
    'imlToolBar
    '
    Me.imlToolBar.ImageStream = CType(resources.GetObject("imlToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.imlToolBar.TransparentColor = System.Drawing.Color.White
    Me.imlToolBar.Images.SetKeyName(0, "New.bmp")
    Me.imlToolBar.Images.SetKeyName(1, "Open.bmp")
    Me.imlToolBar.Images.SetKeyName(2, "ActiveItems.bmp")
    Me.imlToolBar.Images.SetKeyName(3, "AllItems.bmp")
    '
    'tlbMain
    '
    Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
    Me.tlbMain.AutoSize = False
    Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnNew, Me.btnOpen, Me.btnSeparator0, Me.btnActiveItem, Me.btnAllItem, Me.btnSeparator1})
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
    'btnNew
    '
    Me.btnNew.ImageIndex = 0
    Me.btnNew.Name = "btnNew"
    Me.btnNew.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
    Me.btnNew.ToolTipText = "New"
    '
    'btnOpen
    '
    Me.btnOpen.ImageIndex = 1
    Me.btnOpen.Name = "btnOpen"
    Me.btnOpen.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
    Me.btnOpen.ToolTipText = "Open"
    '
    'btnSeparator0
    '
    Me.btnSeparator0.Name = "btnSeparator0"
    Me.btnSeparator0.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
    '
    'btnActiveItem
    '
    Me.btnActiveItem.ImageIndex = 2
    Me.btnActiveItem.Name = "btnActiveItem"
    Me.btnActiveItem.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
    Me.btnActiveItem.ToolTipText = "Active Items"
    '
    'btnAllItem
    '
    Me.btnAllItem.ImageIndex = 3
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
    Me.ctlGrid.TabIndex = 2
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
    'chkAppointment
    '
    Me.chkAppointment.Checked = True
    Me.chkAppointment.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkAppointment.Location = New System.Drawing.Point(168, 8)
    Me.chkAppointment.Name = "chkAppointment"
    Me.chkAppointment.Size = New System.Drawing.Size(51, 16)
    Me.chkAppointment.TabIndex = 4
    Me.chkAppointment.Text = "Appt."
    '
    'chkEncounter
    '
    Me.chkEncounter.Checked = True
    Me.chkEncounter.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkEncounter.Location = New System.Drawing.Point(217, 8)
    Me.chkEncounter.Name = "chkEncounter"
    Me.chkEncounter.Size = New System.Drawing.Size(56, 16)
    Me.chkEncounter.TabIndex = 5
    Me.chkEncounter.Text = "Encnt."
    '
    'chkRx
    '
    Me.chkRx.Checked = True
    Me.chkRx.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkRx.Location = New System.Drawing.Point(272, 8)
    Me.chkRx.Name = "chkRx"
    Me.chkRx.Size = New System.Drawing.Size(38, 16)
    Me.chkRx.TabIndex = 6
    Me.chkRx.Text = "Rx"
    '
    'chkRequisition
    '
    Me.chkRequisition.Checked = True
    Me.chkRequisition.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkRequisition.Location = New System.Drawing.Point(312, 8)
    Me.chkRequisition.Name = "chkRequisition"
    Me.chkRequisition.Size = New System.Drawing.Size(48, 16)
    Me.chkRequisition.TabIndex = 7
    Me.chkRequisition.Text = "Req."
    '
    'chkLab
    '
    Me.chkLab.Checked = True
    Me.chkLab.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkLab.Location = New System.Drawing.Point(360, 8)
    Me.chkLab.Name = "chkLab"
    Me.chkLab.Size = New System.Drawing.Size(43, 16)
    Me.chkLab.TabIndex = 8
    Me.chkLab.Text = "Lab"
    '
    'chkTask
    '
    Me.chkTask.Checked = True
    Me.chkTask.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkTask.Location = New System.Drawing.Point(403, 8)
    Me.chkTask.Name = "chkTask"
    Me.chkTask.Size = New System.Drawing.Size(49, 16)
    Me.chkTask.TabIndex = 9
    Me.chkTask.Text = "Task"
    '
    'chkReferral
    '
    Me.chkReferral.Checked = True
    Me.chkReferral.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkReferral.Location = New System.Drawing.Point(454, 8)
    Me.chkReferral.Name = "chkReferral"
    Me.chkReferral.Size = New System.Drawing.Size(45, 16)
    Me.chkReferral.TabIndex = 10
    Me.chkReferral.Text = "Ref."
    '
    'chkAttachment
    '
    Me.chkAttachment.Checked = True
    Me.chkAttachment.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkAttachment.Location = New System.Drawing.Point(499, 8)
    Me.chkAttachment.Name = "chkAttachment"
    Me.chkAttachment.Size = New System.Drawing.Size(59, 16)
    Me.chkAttachment.TabIndex = 11
    Me.chkAttachment.Text = "Attach."
    '
    'ProgressView
    '
    Me.ProgressView.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ProgressView.Location = New System.Drawing.Point(0, 200)
    Me.ProgressView.Name = "ProgressView"
    Me.ProgressView.Size = New System.Drawing.Size(647, 178)
    Me.ProgressView.TabIndex = 12
    '
    'Progress
    '
    Me.Controls.Add(Me.ProgressView)
    Me.Controls.Add(Me.chkAttachment)
    Me.Controls.Add(Me.chkReferral)
    Me.Controls.Add(Me.chkTask)
    Me.Controls.Add(Me.chkLab)
    Me.Controls.Add(Me.chkRequisition)
    Me.Controls.Add(Me.chkRx)
    Me.Controls.Add(Me.chkEncounter)
    Me.Controls.Add(Me.chkAppointment)
    Me.Controls.Add(Me.splHorizontal)
    Me.Controls.Add(Me.ctlGrid)
    Me.Controls.Add(Me.tlbMain)
    Me.Name = "Progress"
    Me.Size = New System.Drawing.Size(647, 378)
    Me.ResumeLayout(False)

  End Sub

End Class
