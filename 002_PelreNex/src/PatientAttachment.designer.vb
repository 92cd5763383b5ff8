<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PatientAttachment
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected WithEvents tlbMain As System.Windows.Forms.ToolBar
    Friend WithEvents btnActiveItem As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnAllItem As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator1 As System.Windows.Forms.ToolBarButton
    Protected WithEvents ctlGrid As PelreNex.Grid
    Friend WithEvents splHorizontal As System.Windows.Forms.Splitter
    Friend WithEvents AttachmentView As PelreNex.AttachmentView
    Friend WithEvents btnNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnOpen As System.Windows.Forms.ToolBarButton
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PatientAttachment))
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
        Me.AttachmentView = New PelreNex.AttachmentView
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
        'AttachmentView
        '
        Me.AttachmentView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AttachmentView.Location = New System.Drawing.Point(0, 200)
        Me.AttachmentView.Name = "AttachmentView"
        Me.AttachmentView.Notes = ""
        Me.AttachmentView.Size = New System.Drawing.Size(647, 178)
        Me.AttachmentView.TabIndex = 15
        '
        'PatientAttachment
        '
        Me.Controls.Add(Me.AttachmentView)
        Me.Controls.Add(Me.splHorizontal)
        Me.Controls.Add(Me.ctlGrid)
        Me.Controls.Add(Me.tlbMain)
        Me.Name = "PatientAttachment"
        Me.Size = New System.Drawing.Size(647, 378)
        Me.ResumeLayout(False)

    End Sub

End Class
