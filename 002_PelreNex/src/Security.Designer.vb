Partial Class Security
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

	Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
	Friend WithEvents tlbMain As System.Windows.Forms.ToolBar
	Friend WithEvents btnLookUp As System.Windows.Forms.ToolBarButton
	Friend WithEvents DeleteItem As System.Windows.Forms.ToolBarButton
	Friend WithEvents ctlGrid As PelreNex.Grid
	Friend WithEvents btnSeparator0 As System.Windows.Forms.ToolBarButton
	Friend WithEvents btnSave As System.Windows.Forms.ToolBarButton
	Friend WithEvents btnSeparator2 As System.Windows.Forms.ToolBarButton
	Friend WithEvents btnSeparator1 As System.Windows.Forms.ToolBarButton
	Friend WithEvents btnSaveAndClose As System.Windows.Forms.ToolBarButton
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Security))
		Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
		Me.tlbMain = New System.Windows.Forms.ToolBar
		Me.btnSave = New System.Windows.Forms.ToolBarButton
		Me.btnSaveAndClose = New System.Windows.Forms.ToolBarButton
		Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton
		Me.btnLookUp = New System.Windows.Forms.ToolBarButton
		Me.btnSeparator1 = New System.Windows.Forms.ToolBarButton
		Me.DeleteItem = New System.Windows.Forms.ToolBarButton
		Me.btnSeparator2 = New System.Windows.Forms.ToolBarButton
		Me.ctlGrid = New PelreNex.Grid
		Me.SuspendLayout()
		'
		'imlToolBar
		'
		Me.imlToolBar.ImageStream = CType(resources.GetObject("imlToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.imlToolBar.TransparentColor = System.Drawing.Color.White
		Me.imlToolBar.Images.SetKeyName(0, "Save.bmp")
		Me.imlToolBar.Images.SetKeyName(1, "SaveAndClose.bmp")
		Me.imlToolBar.Images.SetKeyName(2, "Lookup.bmp")
		Me.imlToolBar.Images.SetKeyName(3, "Delete.bmp")
		'
		'tlbMain
		'
		Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
		Me.tlbMain.AutoSize = False
		Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnSave, Me.btnSaveAndClose, Me.btnSeparator0, Me.btnLookUp, Me.btnSeparator1, Me.DeleteItem, Me.btnSeparator2})
		Me.tlbMain.ButtonSize = New System.Drawing.Size(24, 24)
		Me.tlbMain.Divider = False
		Me.tlbMain.DropDownArrows = True
		Me.tlbMain.ImageList = Me.imlToolBar
		Me.tlbMain.Location = New System.Drawing.Point(0, 0)
		Me.tlbMain.Name = "tlbMain"
		Me.tlbMain.ShowToolTips = True
		Me.tlbMain.Size = New System.Drawing.Size(318, 31)
		Me.tlbMain.TabIndex = 1
		'
		'btnSave
		'
		Me.btnSave.ImageIndex = 0
		Me.btnSave.Name = "btnSave"
		Me.btnSave.ToolTipText = "Save (Ctrl+S)"
		'
		'btnSaveAndClose
		'
		Me.btnSaveAndClose.ImageIndex = 1
		Me.btnSaveAndClose.Name = "btnSaveAndClose"
		Me.btnSaveAndClose.ToolTipText = "Save and Close (Ctrl+L)"
		'
		'btnSeparator0
		'
		Me.btnSeparator0.Name = "btnSeparator0"
		Me.btnSeparator0.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
		'
		'btnLookUp
		'
		Me.btnLookUp.ImageIndex = 2
		Me.btnLookUp.Name = "btnLookUp"
		Me.btnLookUp.ToolTipText = "Lookup on Item (F9)"
		'
		'btnSeparator1
		'
		Me.btnSeparator1.Name = "btnSeparator1"
		Me.btnSeparator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
		'
		'DeleteItem
		'
		Me.DeleteItem.ImageIndex = 3
		Me.DeleteItem.Name = "DeleteItem"
		Me.DeleteItem.ToolTipText = "Delete Item (Ctrl+Del)"
		'
		'btnSeparator2
		'
		Me.btnSeparator2.Name = "btnSeparator2"
		Me.btnSeparator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
		'
		'ctlGrid
		'
		Me.ctlGrid.Col = -2
		Me.ctlGrid.Dock = System.Windows.Forms.DockStyle.Fill
		Me.ctlGrid.Location = New System.Drawing.Point(0, 31)
		Me.ctlGrid.Name = "ctlGrid"
		Me.ctlGrid.RowCount = 0
		Me.ctlGrid.Size = New System.Drawing.Size(318, 140)
		Me.ctlGrid.TabIndex = 4
		Me.ctlGrid.TopRow = -1
		'
		'Security
		'
		Me.Controls.Add(Me.ctlGrid)
		Me.Controls.Add(Me.tlbMain)
		Me.Name = "Security"
		Me.Size = New System.Drawing.Size(318, 171)
		Me.ResumeLayout(False)

	End Sub

End Class
