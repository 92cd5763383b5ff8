<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Schedule
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents tlbMain As System.Windows.Forms.ToolBar
    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
    Friend WithEvents btnLookUp As System.Windows.Forms.ToolBarButton
    Friend WithEvents DeleteItem As System.Windows.Forms.ToolBarButton
    Friend WithEvents ctlGrid As Grid
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents grpSelect As System.Windows.Forms.GroupBox
    Friend WithEvents grpRepeat As System.Windows.Forms.GroupBox
    Friend WithEvents cmdRefresh As System.Windows.Forms.Button
    Friend WithEvents dtpEndSelectDate As HeroControl.DatePicker
    Friend WithEvents dtpBegSelectDate As HeroControl.DatePicker
    Friend WithEvents lblEndSelect As System.Windows.Forms.Label
    Friend WithEvents lblBegSelect As System.Windows.Forms.Label
    Friend WithEvents lblBegRepeat As System.Windows.Forms.Label
    Friend WithEvents lblEndRepeat As System.Windows.Forms.Label
    Friend WithEvents dtpBegRepeatDate As HeroControl.DatePicker
    Friend WithEvents dtpEndRepeatDate As HeroControl.DatePicker
    Friend WithEvents cmdCopy As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents chkWeek As System.Windows.Forms.CheckBox
    Friend WithEvents btnSeparator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnNewType As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnOpenType As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSaveAndClose As System.Windows.Forms.ToolBarButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Schedule))
        Me.tlbMain = New System.Windows.Forms.ToolBar
        Me.btnNewType = New System.Windows.Forms.ToolBarButton
        Me.btnOpenType = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton
        Me.btnSave = New System.Windows.Forms.ToolBarButton
        Me.btnSaveAndClose = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator1 = New System.Windows.Forms.ToolBarButton
        Me.btnLookUp = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator2 = New System.Windows.Forms.ToolBarButton
        Me.DeleteItem = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator3 = New System.Windows.Forms.ToolBarButton
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.ctlGrid = New PelreNex.Grid
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.chkWeek = New System.Windows.Forms.CheckBox
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.grpRepeat = New System.Windows.Forms.GroupBox
        Me.cmdCopy = New System.Windows.Forms.Button
        Me.dtpEndRepeatDate = New HeroControl.DatePicker
        Me.dtpBegRepeatDate = New HeroControl.DatePicker
        Me.lblEndRepeat = New System.Windows.Forms.Label
        Me.lblBegRepeat = New System.Windows.Forms.Label
        Me.grpSelect = New System.Windows.Forms.GroupBox
        Me.cmdRefresh = New System.Windows.Forms.Button
        Me.dtpEndSelectDate = New HeroControl.DatePicker
        Me.dtpBegSelectDate = New HeroControl.DatePicker
        Me.lblEndSelect = New System.Windows.Forms.Label
        Me.lblBegSelect = New System.Windows.Forms.Label
        Me.pnlMain.SuspendLayout()
        Me.grpRepeat.SuspendLayout()
        Me.grpSelect.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlbMain
        '
        Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMain.AutoSize = False
        Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnNewType, Me.btnOpenType, Me.btnSeparator0, Me.btnSave, Me.btnSaveAndClose, Me.btnSeparator1, Me.btnLookUp, Me.btnSeparator2, Me.DeleteItem, Me.btnSeparator3})
        Me.tlbMain.ButtonSize = New System.Drawing.Size(24, 24)
        Me.tlbMain.Divider = False
        Me.tlbMain.DropDownArrows = True
        Me.tlbMain.ImageList = Me.imlToolBar
        Me.tlbMain.Location = New System.Drawing.Point(0, 0)
        Me.tlbMain.Name = "tlbMain"
        Me.tlbMain.ShowToolTips = True
        Me.tlbMain.Size = New System.Drawing.Size(408, 31)
        Me.tlbMain.TabIndex = 0
        '
        'btnNewType
        '
        Me.btnNewType.ImageIndex = 0
        Me.btnNewType.Name = "btnNewType"
        Me.btnNewType.ToolTipText = "New Type (Ctrl+N)"
        '
        'btnOpenType
        '
        Me.btnOpenType.ImageIndex = 1
        Me.btnOpenType.Name = "btnOpenType"
        Me.btnOpenType.ToolTipText = "Open Type (Ctrl+O)"
        '
        'btnSeparator0
        '
        Me.btnSeparator0.Name = "btnSeparator0"
        Me.btnSeparator0.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnSave
        '
        Me.btnSave.ImageIndex = 2
        Me.btnSave.Name = "btnSave"
        Me.btnSave.ToolTipText = "Save (Ctrl+S)"
        '
        'btnSaveAndClose
        '
        Me.btnSaveAndClose.ImageIndex = 3
        Me.btnSaveAndClose.Name = "btnSaveAndClose"
        Me.btnSaveAndClose.ToolTipText = "Save and Close (Ctrl+L)"
        '
        'btnSeparator1
        '
        Me.btnSeparator1.Name = "btnSeparator1"
        Me.btnSeparator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnLookUp
        '
        Me.btnLookUp.ImageIndex = 4
        Me.btnLookUp.Name = "btnLookUp"
        Me.btnLookUp.ToolTipText = "Lookup on Item (F9)"
        '
        'btnSeparator2
        '
        Me.btnSeparator2.Name = "btnSeparator2"
        Me.btnSeparator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'DeleteItem
        '
        Me.DeleteItem.ImageIndex = 5
        Me.DeleteItem.Name = "DeleteItem"
        Me.DeleteItem.ToolTipText = "Delete Item (Ctrl+Del)"
        '
        'btnSeparator3
        '
        Me.btnSeparator3.Name = "btnSeparator3"
        Me.btnSeparator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'imlToolBar
        '
        Me.imlToolBar.ImageStream = CType(resources.GetObject("imlToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlToolBar.TransparentColor = System.Drawing.Color.White
        Me.imlToolBar.Images.SetKeyName(0, "New.bmp")
        Me.imlToolBar.Images.SetKeyName(1, "Open.bmp")
        Me.imlToolBar.Images.SetKeyName(2, "Save.bmp")
        Me.imlToolBar.Images.SetKeyName(3, "SaveAndClose.bmp")
        Me.imlToolBar.Images.SetKeyName(4, "Lookup.bmp")
        Me.imlToolBar.Images.SetKeyName(5, "Delete.bmp")
        '
        'ctlGrid
        '
        Me.ctlGrid.Col = -2
        Me.ctlGrid.Location = New System.Drawing.Point(0, 126)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(397, 57)
        Me.ctlGrid.TabIndex = 4
        Me.ctlGrid.TopRow = -1
        '
        'pnlMain
        '
        Me.pnlMain.AutoScroll = True
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.Add(Me.chkWeek)
        Me.pnlMain.Controls.Add(Me.cmdDelete)
        Me.pnlMain.Controls.Add(Me.grpRepeat)
        Me.pnlMain.Controls.Add(Me.grpSelect)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 31)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(408, 94)
        Me.pnlMain.TabIndex = 1
        '
        'chkWeek
        '
        Me.chkWeek.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkWeek.Location = New System.Drawing.Point(282, 12)
        Me.chkWeek.Name = "chkWeek"
        Me.chkWeek.Size = New System.Drawing.Size(109, 24)
        Me.chkWeek.TabIndex = 2
        Me.chkWeek.Text = "Round to weeks"
        '
        'cmdDelete
        '
        Me.cmdDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDelete.Location = New System.Drawing.Point(278, 61)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(119, 20)
        Me.cmdDelete.TabIndex = 3
        Me.cmdDelete.Text = "Delete Selection"
        '
        'grpRepeat
        '
        Me.grpRepeat.Controls.Add(Me.cmdCopy)
        Me.grpRepeat.Controls.Add(Me.dtpEndRepeatDate)
        Me.grpRepeat.Controls.Add(Me.dtpBegRepeatDate)
        Me.grpRepeat.Controls.Add(Me.lblEndRepeat)
        Me.grpRepeat.Controls.Add(Me.lblBegRepeat)
        Me.grpRepeat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpRepeat.Location = New System.Drawing.Point(140, 0)
        Me.grpRepeat.Name = "grpRepeat"
        Me.grpRepeat.Size = New System.Drawing.Size(131, 86)
        Me.grpRepeat.TabIndex = 1
        Me.grpRepeat.TabStop = False
        Me.grpRepeat.Text = "Repeat"
        '
        'cmdCopy
        '
        Me.cmdCopy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCopy.Location = New System.Drawing.Point(6, 61)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(119, 20)
        Me.cmdCopy.TabIndex = 2
        Me.cmdCopy.Text = "Copy Selection"
        '
        'dtpEndRepeatDate
        '
        Me.dtpEndRepeatDate.Location = New System.Drawing.Point(42, 37)
        Me.dtpEndRepeatDate.Name = "dtpEndRepeatDate"
        Me.dtpEndRepeatDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpEndRepeatDate.TabIndex = 1
        Me.dtpEndRepeatDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'dtpBegRepeatDate
        '
        Me.dtpBegRepeatDate.Location = New System.Drawing.Point(42, 13)
        Me.dtpBegRepeatDate.Name = "dtpBegRepeatDate"
        Me.dtpBegRepeatDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpBegRepeatDate.TabIndex = 0
        Me.dtpBegRepeatDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblEndRepeat
        '
        Me.lblEndRepeat.Location = New System.Drawing.Point(6, 39)
        Me.lblEndRepeat.Name = "lblEndRepeat"
        Me.lblEndRepeat.Size = New System.Drawing.Size(29, 16)
        Me.lblEndRepeat.TabIndex = 3
        Me.lblEndRepeat.Text = "To"
        '
        'lblBegRepeat
        '
        Me.lblBegRepeat.Location = New System.Drawing.Point(6, 17)
        Me.lblBegRepeat.Name = "lblBegRepeat"
        Me.lblBegRepeat.Size = New System.Drawing.Size(39, 14)
        Me.lblBegRepeat.TabIndex = 0
        Me.lblBegRepeat.Text = "From"
        '
        'grpSelect
        '
        Me.grpSelect.Controls.Add(Me.cmdRefresh)
        Me.grpSelect.Controls.Add(Me.dtpEndSelectDate)
        Me.grpSelect.Controls.Add(Me.dtpBegSelectDate)
        Me.grpSelect.Controls.Add(Me.lblEndSelect)
        Me.grpSelect.Controls.Add(Me.lblBegSelect)
        Me.grpSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSelect.Location = New System.Drawing.Point(4, 0)
        Me.grpSelect.Name = "grpSelect"
        Me.grpSelect.Size = New System.Drawing.Size(131, 86)
        Me.grpSelect.TabIndex = 0
        Me.grpSelect.TabStop = False
        Me.grpSelect.Text = "Select"
        '
        'cmdRefresh
        '
        Me.cmdRefresh.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdRefresh.Location = New System.Drawing.Point(6, 61)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(119, 20)
        Me.cmdRefresh.TabIndex = 4
        Me.cmdRefresh.Text = "&Refresh"
        '
        'dtpEndSelectDate
        '
        Me.dtpEndSelectDate.Location = New System.Drawing.Point(42, 37)
        Me.dtpEndSelectDate.Name = "dtpEndSelectDate"
        Me.dtpEndSelectDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpEndSelectDate.TabIndex = 3
        Me.dtpEndSelectDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'dtpBegSelectDate
        '
        Me.dtpBegSelectDate.Location = New System.Drawing.Point(42, 13)
        Me.dtpBegSelectDate.Name = "dtpBegSelectDate"
        Me.dtpBegSelectDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpBegSelectDate.TabIndex = 1
        Me.dtpBegSelectDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblEndSelect
        '
        Me.lblEndSelect.Location = New System.Drawing.Point(6, 39)
        Me.lblEndSelect.Name = "lblEndSelect"
        Me.lblEndSelect.Size = New System.Drawing.Size(20, 13)
        Me.lblEndSelect.TabIndex = 2
        Me.lblEndSelect.Text = "To"
        '
        'lblBegSelect
        '
        Me.lblBegSelect.Location = New System.Drawing.Point(6, 17)
        Me.lblBegSelect.Name = "lblBegSelect"
        Me.lblBegSelect.Size = New System.Drawing.Size(49, 22)
        Me.lblBegSelect.TabIndex = 0
        Me.lblBegSelect.Text = "From"
        '
        'Schedule
        '
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.ctlGrid)
        Me.Controls.Add(Me.tlbMain)
        Me.Name = "Schedule"
        Me.Size = New System.Drawing.Size(408, 184)
        Me.pnlMain.ResumeLayout(False)
        Me.grpRepeat.ResumeLayout(False)
        Me.grpSelect.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
