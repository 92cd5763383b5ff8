<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CdsBase
    Inherits System.Windows.Forms.UserControl

    'UserControl은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Protected WithEvents tlbMain As System.Windows.Forms.ToolBar
    Friend WithEvents splHorizontal As System.Windows.Forms.Splitter
    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
    Friend WithEvents btnNotes As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnDeleteItem As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnLookUp As System.Windows.Forms.ToolBarButton
    Protected WithEvents ctlGrid As Grid
    Friend WithEvents btnSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnActiveItem As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnAllItem As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSaveAndClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents tpeNotes As TemplateEditor

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CdsBase))
        Me.tlbMain = New System.Windows.Forms.ToolBar
        Me.btnNew = New System.Windows.Forms.ToolBarButton
        Me.btnOpen = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton
        Me.btnSave = New System.Windows.Forms.ToolBarButton
        Me.btnSaveAndClose = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator1 = New System.Windows.Forms.ToolBarButton
        Me.btnLookUp = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator2 = New System.Windows.Forms.ToolBarButton
        Me.btnDeleteItem = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator3 = New System.Windows.Forms.ToolBarButton
        Me.btnNotes = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator4 = New System.Windows.Forms.ToolBarButton
        Me.btnActiveItem = New System.Windows.Forms.ToolBarButton
        Me.btnAllItem = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator5 = New System.Windows.Forms.ToolBarButton
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.ctlGrid = New Grid
        Me.splHorizontal = New System.Windows.Forms.Splitter
        Me.tpeNotes = New TemplateEditor
        Me.SuspendLayout()
        '
        'tlbMain
        '
        Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMain.AutoSize = False
        Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnNew, Me.btnOpen, Me.btnSeparator0, Me.btnSave, Me.btnSaveAndClose, Me.btnSeparator1, Me.btnLookUp, Me.btnSeparator2, Me.btnDeleteItem, Me.btnSeparator3, Me.btnNotes, Me.btnSeparator4, Me.btnActiveItem, Me.btnAllItem, Me.btnSeparator5})
        Me.tlbMain.ButtonSize = New System.Drawing.Size(24, 24)
        Me.tlbMain.Divider = False
        Me.tlbMain.DropDownArrows = True
        Me.tlbMain.ImageList = Me.imlToolBar
        Me.tlbMain.Location = New System.Drawing.Point(0, 0)
        Me.tlbMain.Name = "tlbMain"
        Me.tlbMain.ShowToolTips = True
        Me.tlbMain.Size = New System.Drawing.Size(476, 31)
        Me.tlbMain.TabIndex = 0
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
        Me.btnLookUp.ToolTipText = "LookUp on Item (F9)"
        '
        'btnSeparator2
        '
        Me.btnSeparator2.Name = "btnSeparator2"
        Me.btnSeparator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnDeleteItem
        '
        Me.btnDeleteItem.ImageIndex = 5
        Me.btnDeleteItem.Name = "btnDeleteItem"
        Me.btnDeleteItem.ToolTipText = "Delete Item (Ctrl+Del)"
        '
        'btnSeparator3
        '
        Me.btnSeparator3.Name = "btnSeparator3"
        Me.btnSeparator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnNotes
        '
        Me.btnNotes.ImageIndex = 6
        Me.btnNotes.Name = "btnNotes"
        Me.btnNotes.Pushed = True
        Me.btnNotes.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btnNotes.ToolTipText = "Notes"
        '
        'btnSeparator4
        '
        Me.btnSeparator4.Name = "btnSeparator4"
        Me.btnSeparator4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnActiveItem
        '
        Me.btnActiveItem.ImageIndex = 7
        Me.btnActiveItem.Name = "btnActiveItem"
        Me.btnActiveItem.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btnActiveItem.ToolTipText = "Active Items"
        '
        'btnAllItem
        '
        Me.btnAllItem.ImageIndex = 8
        Me.btnAllItem.Name = "btnAllItem"
        Me.btnAllItem.Pushed = True
        Me.btnAllItem.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btnAllItem.ToolTipText = "All Items"
        '
        'btnSeparator5
        '
        Me.btnSeparator5.Name = "btnSeparator5"
        Me.btnSeparator5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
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
        Me.imlToolBar.Images.SetKeyName(6, "Notes.bmp")
        Me.imlToolBar.Images.SetKeyName(7, "ActiveItems.bmp")
        Me.imlToolBar.Images.SetKeyName(8, "AllItems.bmp")
        '
        'ctlGrid
        '
        Me.ctlGrid.Col = -2
        Me.ctlGrid.Dock = System.Windows.Forms.DockStyle.Top
        Me.ctlGrid.Location = New System.Drawing.Point(0, 31)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(476, 166)
        Me.ctlGrid.TabIndex = 0
        Me.ctlGrid.TopRow = -1
        '
        'splHorizontal
        '
        Me.splHorizontal.Dock = System.Windows.Forms.DockStyle.Top
        Me.splHorizontal.Location = New System.Drawing.Point(0, 197)
        Me.splHorizontal.Name = "splHorizontal"
        Me.splHorizontal.Size = New System.Drawing.Size(476, 3)
        Me.splHorizontal.TabIndex = 2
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
        Me.tpeNotes.Size = New System.Drawing.Size(476, 178)
        Me.tpeNotes.TabIndex = 3
        '
        'CdsBase
        '
        Me.Controls.Add(Me.tpeNotes)
        Me.Controls.Add(Me.splHorizontal)
        Me.Controls.Add(Me.ctlGrid)
        Me.Controls.Add(Me.tlbMain)
        Me.Name = "CdsBase"
        Me.Size = New System.Drawing.Size(476, 378)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
