<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindDrug
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdFind As System.Windows.Forms.Button
    Friend WithEvents ctlGrid As Grid
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdNew As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdFind = New System.Windows.Forms.Button
        Me.ctlGrid = New PelreNex.Grid
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdNew = New System.Windows.Forms.Button
        Me.chkFavourite = New System.Windows.Forms.CheckBox
        Me.lblProvider = New System.Windows.Forms.Label
        Me.cmdProvider = New System.Windows.Forms.Button
        Me.chkShowBrand = New System.Windows.Forms.CheckBox
        Me.txtBrand = New System.Windows.Forms.TextBox
        Me.txtGeneric = New System.Windows.Forms.TextBox
        Me.lblBrand = New System.Windows.Forms.Label
        Me.lblGeneric = New System.Windows.Forms.Label
        Me.grpFind = New System.Windows.Forms.GroupBox
        Me.cmdInsert = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.objTimer = New System.Windows.Forms.Timer(Me.components)
        Me.grpFind.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(544, 5)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(99, 23)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(596, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(47, 23)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdFind
        '
        Me.cmdFind.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdFind.Location = New System.Drawing.Point(596, 64)
        Me.cmdFind.Name = "cmdFind"
        Me.cmdFind.Size = New System.Drawing.Size(47, 23)
        Me.cmdFind.TabIndex = 11
        Me.cmdFind.Text = "&Find"
        '
        'ctlGrid
        '
        Me.ctlGrid.Col = -2
        Me.ctlGrid.Location = New System.Drawing.Point(2, 89)
        Me.ctlGrid.Name = "ctlGrid"
        Me.ctlGrid.Row = 0
        Me.ctlGrid.RowCount = 0
        Me.ctlGrid.Size = New System.Drawing.Size(643, 324)
        Me.ctlGrid.TabIndex = 6
        '
        'cmdClear
        '
        Me.cmdClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClear.Location = New System.Drawing.Point(546, 64)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(47, 23)
        Me.cmdClear.TabIndex = 10
        Me.cmdClear.Text = "&Clear"
        '
        'cmdNew
        '
        Me.cmdNew.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdNew.Location = New System.Drawing.Point(545, 34)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Size = New System.Drawing.Size(47, 23)
        Me.cmdNew.TabIndex = 8
        Me.cmdNew.Text = "&New"
        '
        'chkFavourite
        '
        Me.chkFavourite.Enabled = False
        Me.chkFavourite.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkFavourite.Location = New System.Drawing.Point(328, 63)
        Me.chkFavourite.Name = "chkFavourite"
        Me.chkFavourite.Size = New System.Drawing.Size(103, 16)
        Me.chkFavourite.TabIndex = 7
        Me.chkFavourite.Text = "Favourites Only"
        '
        'lblProvider
        '
        Me.lblProvider.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProvider.Enabled = False
        Me.lblProvider.Location = New System.Drawing.Point(76, 38)
        Me.lblProvider.Name = "lblProvider"
        Me.lblProvider.Size = New System.Drawing.Size(454, 17)
        Me.lblProvider.TabIndex = 5
        '
        'cmdProvider
        '
        Me.cmdProvider.Enabled = False
        Me.cmdProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdProvider.Location = New System.Drawing.Point(6, 36)
        Me.cmdProvider.Name = "cmdProvider"
        Me.cmdProvider.Size = New System.Drawing.Size(65, 21)
        Me.cmdProvider.TabIndex = 4
        Me.cmdProvider.Text = "Pr&ovider..."
        '
        'chkShowBrand
        '
        Me.chkShowBrand.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkShowBrand.Location = New System.Drawing.Point(8, 63)
        Me.chkShowBrand.Name = "chkShowBrand"
        Me.chkShowBrand.Size = New System.Drawing.Size(150, 16)
        Me.chkShowBrand.TabIndex = 6
        Me.chkShowBrand.Text = "Show Brands for Generic"
        '
        'txtBrand
        '
        Me.txtBrand.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtBrand.Location = New System.Drawing.Point(44, 12)
        Me.txtBrand.MaxLength = 30
        Me.txtBrand.Name = "txtBrand"
        Me.txtBrand.Size = New System.Drawing.Size(220, 20)
        Me.txtBrand.TabIndex = 1
        Me.txtBrand.Text = ""
        '
        'txtGeneric
        '
        Me.txtGeneric.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtGeneric.Location = New System.Drawing.Point(310, 12)
        Me.txtGeneric.MaxLength = 60
        Me.txtGeneric.Name = "txtGeneric"
        Me.txtGeneric.Size = New System.Drawing.Size(220, 20)
        Me.txtGeneric.TabIndex = 3
        Me.txtGeneric.Text = ""
        '
        'lblBrand
        '
        Me.lblBrand.Location = New System.Drawing.Point(6, 15)
        Me.lblBrand.Name = "lblBrand"
        Me.lblBrand.Size = New System.Drawing.Size(34, 15)
        Me.lblBrand.TabIndex = 0
        Me.lblBrand.Text = "&Brand"
        '
        'lblGeneric
        '
        Me.lblGeneric.Location = New System.Drawing.Point(267, 15)
        Me.lblGeneric.Name = "lblGeneric"
        Me.lblGeneric.Size = New System.Drawing.Size(47, 16)
        Me.lblGeneric.TabIndex = 2
        Me.lblGeneric.Text = "&Generic"
        '
        'grpFind
        '
        Me.grpFind.Controls.Add(Me.cmdInsert)
        Me.grpFind.Controls.Add(Me.cmdDelete)
        Me.grpFind.Controls.Add(Me.chkFavourite)
        Me.grpFind.Controls.Add(Me.lblProvider)
        Me.grpFind.Controls.Add(Me.cmdProvider)
        Me.grpFind.Controls.Add(Me.chkShowBrand)
        Me.grpFind.Controls.Add(Me.txtBrand)
        Me.grpFind.Controls.Add(Me.txtGeneric)
        Me.grpFind.Controls.Add(Me.lblBrand)
        Me.grpFind.Controls.Add(Me.lblGeneric)
        Me.grpFind.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpFind.Location = New System.Drawing.Point(4, 0)
        Me.grpFind.Name = "grpFind"
        Me.grpFind.Size = New System.Drawing.Size(536, 86)
        Me.grpFind.TabIndex = 0
        Me.grpFind.TabStop = False
        Me.grpFind.Text = "Criteria"
        '
        'cmdInsert
        '
        Me.cmdInsert.Enabled = False
        Me.cmdInsert.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdInsert.Location = New System.Drawing.Point(427, 60)
        Me.cmdInsert.Name = "cmdInsert"
        Me.cmdInsert.Size = New System.Drawing.Size(49, 21)
        Me.cmdInsert.TabIndex = 8
        Me.cmdInsert.Text = "&Insert"
        '
        'cmdDelete
        '
        Me.cmdDelete.Enabled = False
        Me.cmdDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDelete.Location = New System.Drawing.Point(481, 60)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(49, 21)
        Me.cmdDelete.TabIndex = 9
        Me.cmdDelete.Text = "&Delete"
        '
        'objTimer
        '
        Me.objTimer.Interval = 1
        '
        'FindDrug
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(647, 414)
        Me.Controls.Add(Me.cmdNew)
        Me.Controls.Add(Me.cmdClear)
        Me.Controls.Add(Me.ctlGrid)
        Me.Controls.Add(Me.cmdFind)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.grpFind)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FindDrug"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Find Drug"
        Me.grpFind.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkFavourite As System.Windows.Forms.CheckBox
    Friend WithEvents cmdProvider As System.Windows.Forms.Button
    Friend WithEvents chkShowBrand As System.Windows.Forms.CheckBox
    Friend WithEvents txtBrand As System.Windows.Forms.TextBox
    Friend WithEvents txtGeneric As System.Windows.Forms.TextBox
    Friend WithEvents lblBrand As System.Windows.Forms.Label
    Friend WithEvents lblGeneric As System.Windows.Forms.Label
    Friend WithEvents grpFind As System.Windows.Forms.GroupBox
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents lblProvider As System.Windows.Forms.Label
    Friend WithEvents cmdInsert As System.Windows.Forms.Button
    Friend WithEvents objTimer As System.Windows.Forms.Timer
End Class
