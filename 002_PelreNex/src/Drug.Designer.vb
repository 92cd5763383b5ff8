Partial Class Drug
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnNewCode As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnOpenCode As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSaveAndClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator1 As System.Windows.Forms.ToolBarButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected WithEvents tlbMain As System.Windows.Forms.ToolBar
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Drug))
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.tlbMain = New System.Windows.Forms.ToolBar()
        Me.btnNewCode = New System.Windows.Forms.ToolBarButton()
        Me.btnOpenCode = New System.Windows.Forms.ToolBarButton()
        Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton()
        Me.btnSave = New System.Windows.Forms.ToolBarButton()
        Me.btnSaveAndClose = New System.Windows.Forms.ToolBarButton()
        Me.btnSeparator1 = New System.Windows.Forms.ToolBarButton()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.txtRoute = New System.Windows.Forms.TextBox()
        Me.lblRoute = New System.Windows.Forms.Label()
        Me.txtForm = New System.Windows.Forms.TextBox()
        Me.lblForm = New System.Windows.Forms.Label()
        Me.txtStrength = New System.Windows.Forms.TextBox()
        Me.lblStrength = New System.Windows.Forms.Label()
        Me.txtGeneric = New System.Windows.Forms.TextBox()
        Me.lblGeneric = New System.Windows.Forms.Label()
        Me.ctlGrid = New PelreNex.Grid
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'imlToolBar
        '
        Me.imlToolBar.ImageStream = CType(resources.GetObject("imlToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlToolBar.TransparentColor = System.Drawing.Color.White
        Me.imlToolBar.Images.SetKeyName(0, "New.bmp")
        Me.imlToolBar.Images.SetKeyName(1, "Open.bmp")
        Me.imlToolBar.Images.SetKeyName(2, "Save.bmp")
        Me.imlToolBar.Images.SetKeyName(3, "SaveAndClose.bmp")
        '
        'tlbMain
        '
        Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMain.AutoSize = False
        Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnNewCode, Me.btnOpenCode, Me.btnSeparator0, Me.btnSave, Me.btnSaveAndClose, Me.btnSeparator1})
        Me.tlbMain.ButtonSize = New System.Drawing.Size(24, 24)
        Me.tlbMain.DropDownArrows = True
        Me.tlbMain.ImageList = Me.imlToolBar
        Me.tlbMain.Location = New System.Drawing.Point(0, 0)
        Me.tlbMain.Name = "tlbMain"
        Me.tlbMain.ShowToolTips = True
        Me.tlbMain.Size = New System.Drawing.Size(448, 33)
        Me.tlbMain.TabIndex = 1
        '
        'btnNewCode
        '
        Me.btnNewCode.ImageIndex = 0
        Me.btnNewCode.Name = "btnNewCode"
        Me.btnNewCode.ToolTipText = "New Drug (Ctrl+N)"
        '
        'btnOpenCode
        '
        Me.btnOpenCode.ImageIndex = 1
        Me.btnOpenCode.Name = "btnOpenCode"
        Me.btnOpenCode.ToolTipText = "Open Drug (Ctrl+O)"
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
        'pnlMain
        '
        Me.pnlMain.AutoScroll = True
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.Add(Me.txtRoute)
        Me.pnlMain.Controls.Add(Me.lblRoute)
        Me.pnlMain.Controls.Add(Me.txtForm)
        Me.pnlMain.Controls.Add(Me.lblForm)
        Me.pnlMain.Controls.Add(Me.txtStrength)
        Me.pnlMain.Controls.Add(Me.lblStrength)
        Me.pnlMain.Controls.Add(Me.txtGeneric)
        Me.pnlMain.Controls.Add(Me.lblGeneric)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 33)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(448, 98)
        Me.pnlMain.TabIndex = 2
        '
        'txtRoute
        '
        Me.txtRoute.Location = New System.Drawing.Point(54, 72)
        Me.txtRoute.MaxLength = 80
        Me.txtRoute.Name = "txtRoute"
        Me.txtRoute.Size = New System.Drawing.Size(305, 20)
        Me.txtRoute.TabIndex = 12
        '
        'lblRoute
        '
        Me.lblRoute.Location = New System.Drawing.Point(2, 75)
        Me.lblRoute.Name = "lblRoute"
        Me.lblRoute.Size = New System.Drawing.Size(35, 12)
        Me.lblRoute.TabIndex = 11
        Me.lblRoute.Text = "Route"
        '
        'txtForm
        '
        Me.txtForm.Location = New System.Drawing.Point(54, 49)
        Me.txtForm.MaxLength = 80
        Me.txtForm.Name = "txtForm"
        Me.txtForm.Size = New System.Drawing.Size(305, 20)
        Me.txtForm.TabIndex = 10
        '
        'lblForm
        '
        Me.lblForm.Location = New System.Drawing.Point(2, 52)
        Me.lblForm.Name = "lblForm"
        Me.lblForm.Size = New System.Drawing.Size(42, 14)
        Me.lblForm.TabIndex = 9
        Me.lblForm.Text = "Form"
        '
        'txtStrength
        '
        Me.txtStrength.Location = New System.Drawing.Point(54, 26)
        Me.txtStrength.MaxLength = 30
        Me.txtStrength.Name = "txtStrength"
        Me.txtStrength.Size = New System.Drawing.Size(178, 20)
        Me.txtStrength.TabIndex = 8
        '
        'lblStrength
        '
        Me.lblStrength.Location = New System.Drawing.Point(2, 29)
        Me.lblStrength.Name = "lblStrength"
        Me.lblStrength.Size = New System.Drawing.Size(47, 13)
        Me.lblStrength.TabIndex = 7
        Me.lblStrength.Text = "Strength"
        '
        'txtGeneric
        '
        Me.txtGeneric.Location = New System.Drawing.Point(54, 3)
        Me.txtGeneric.MaxLength = 60
        Me.txtGeneric.Name = "txtGeneric"
        Me.txtGeneric.Size = New System.Drawing.Size(388, 20)
        Me.txtGeneric.TabIndex = 6
        '
        'lblGeneric
        '
        Me.lblGeneric.Location = New System.Drawing.Point(2, 6)
        Me.lblGeneric.Name = "lblGeneric"
        Me.lblGeneric.Size = New System.Drawing.Size(48, 15)
        Me.lblGeneric.TabIndex = 5
        Me.lblGeneric.Text = "Generic"
        '
        'ctlGrid
        '
        Me.ctlGrid.Col = -2
        Me.ctlGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlGrid.Location = New System.Drawing.Point(0, 131)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(448, 186)
        Me.ctlGrid.TabIndex = 3
        Me.ctlGrid.TopRow = -1
        '
        'Drug
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(448, 317)
        Me.Controls.Add(Me.ctlGrid)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.tlbMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Drug"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Drug"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents txtRoute As System.Windows.Forms.TextBox
    Friend WithEvents lblRoute As System.Windows.Forms.Label
    Friend WithEvents txtForm As System.Windows.Forms.TextBox
    Friend WithEvents lblForm As System.Windows.Forms.Label
    Friend WithEvents txtStrength As System.Windows.Forms.TextBox
    Friend WithEvents lblStrength As System.Windows.Forms.Label
    Friend WithEvents txtGeneric As System.Windows.Forms.TextBox
    Friend WithEvents lblGeneric As System.Windows.Forms.Label
    Protected WithEvents ctlGrid As PelreNex.Grid
End Class
