<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Query
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlFooter As System.Windows.Forms.Panel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents pnlTree As System.Windows.Forms.Panel
    Friend WithEvents trvMain As System.Windows.Forms.TreeView
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents txtQuery As System.Windows.Forms.TextBox
    Friend WithEvents lblField As System.Windows.Forms.Label
    Friend WithEvents lstFields As System.Windows.Forms.ListBox
    Friend WithEvents lblSelection As System.Windows.Forms.Label
    Friend WithEvents lblFields As System.Windows.Forms.Label
    Friend WithEvents cboOperatorString As System.Windows.Forms.ComboBox
    Friend WithEvents cboOperatorNumber As System.Windows.Forms.ComboBox
    Friend WithEvents cboOperatorBoolean As System.Windows.Forms.ComboBox
    Friend WithEvents txtString As System.Windows.Forms.TextBox
    Friend WithEvents txtNumber As System.Windows.Forms.TextBox
    Friend WithEvents cboBoolean As System.Windows.Forms.ComboBox
    Friend WithEvents dtpDate As HeroControl.DatePicker
    Friend WithEvents cboJunction As System.Windows.Forms.ComboBox
    Friend WithEvents cmdInclude As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents grpMain As System.Windows.Forms.GroupBox
    Friend WithEvents cmdRemoveProvider As System.Windows.Forms.Button
    Friend WithEvents cmdAddProvider As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents lblCode As System.Windows.Forms.Label
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents imlTreeView As System.Windows.Forms.ImageList
    Friend WithEvents lblDuration As System.Windows.Forms.Label
    Friend WithEvents txtDays As System.Windows.Forms.TextBox
    Friend WithEvents txtMonths As System.Windows.Forms.TextBox
    Friend WithEvents txtYears As System.Windows.Forms.TextBox
    Friend WithEvents lblAgo As System.Windows.Forms.Label
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdCopy As System.Windows.Forms.Button
    Friend WithEvents cmdNotIn As System.Windows.Forms.Button
    Friend WithEvents cboKey As System.Windows.Forms.ComboBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Query))
        Me.pnlFooter = New System.Windows.Forms.Panel()
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.pnlTree = New System.Windows.Forms.Panel()
        Me.trvMain = New System.Windows.Forms.TreeView()
        Me.imlTreeView = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.lblAgo = New System.Windows.Forms.Label()
        Me.txtYears = New System.Windows.Forms.TextBox()
        Me.txtMonths = New System.Windows.Forms.TextBox()
        Me.txtDays = New System.Windows.Forms.TextBox()
        Me.lblDuration = New System.Windows.Forms.Label()
        Me.grpMain = New System.Windows.Forms.GroupBox()
        Me.cmdNotIn = New System.Windows.Forms.Button()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.cmdAddProvider = New System.Windows.Forms.Button()
        Me.cmdRemoveProvider = New System.Windows.Forms.Button()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.txtCode = New System.Windows.Forms.TextBox()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdRemove = New System.Windows.Forms.Button()
        Me.cmdInclude = New System.Windows.Forms.Button()
        Me.cboJunction = New System.Windows.Forms.ComboBox()
        Me.dtpDate = New HeroControl.DatePicker()
        Me.cboBoolean = New System.Windows.Forms.ComboBox()
        Me.txtNumber = New System.Windows.Forms.TextBox()
        Me.txtString = New System.Windows.Forms.TextBox()
        Me.cboOperatorBoolean = New System.Windows.Forms.ComboBox()
        Me.cboOperatorNumber = New System.Windows.Forms.ComboBox()
        Me.cboOperatorString = New System.Windows.Forms.ComboBox()
        Me.lblFields = New System.Windows.Forms.Label()
        Me.lblSelection = New System.Windows.Forms.Label()
        Me.lstFields = New System.Windows.Forms.ListBox()
        Me.lblField = New System.Windows.Forms.Label()
        Me.txtQuery = New System.Windows.Forms.TextBox()
        Me.cboKey = New System.Windows.Forms.ComboBox()
        Me.pnlFooter.SuspendLayout()
        Me.pnlTree.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.grpMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlFooter
        '
        Me.pnlFooter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlFooter.Controls.Add(Me.cmdCopy)
        Me.pnlFooter.Controls.Add(Me.cmdSave)
        Me.pnlFooter.Controls.Add(Me.cmdDelete)
        Me.pnlFooter.Controls.Add(Me.cmdCancel)
        Me.pnlFooter.Controls.Add(Me.cmdOK)
        Me.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFooter.Location = New System.Drawing.Point(0, 444)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Size = New System.Drawing.Size(694, 31)
        Me.pnlFooter.TabIndex = 10
        '
        'cmdCopy
        '
        Me.cmdCopy.Enabled = False
        Me.cmdCopy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCopy.Location = New System.Drawing.Point(293, 3)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(110, 23)
        Me.cmdCopy.TabIndex = 9
        Me.cmdCopy.Text = "Copy"
        '
        'cmdSave
        '
        Me.cmdSave.Enabled = False
        Me.cmdSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSave.Location = New System.Drawing.Point(181, 3)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(110, 23)
        Me.cmdSave.TabIndex = 8
        Me.cmdSave.Text = "Save"
        '
        'cmdDelete
        '
        Me.cmdDelete.Enabled = False
        Me.cmdDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDelete.Location = New System.Drawing.Point(405, 3)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(110, 23)
        Me.cmdDelete.TabIndex = 10
        Me.cmdDelete.Text = "Delete"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(517, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(110, 23)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(69, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(110, 23)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "OK"
        '
        'pnlTree
        '
        Me.pnlTree.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlTree.Controls.Add(Me.trvMain)
        Me.pnlTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlTree.Location = New System.Drawing.Point(0, 0)
        Me.pnlTree.Name = "pnlTree"
        Me.pnlTree.Size = New System.Drawing.Size(230, 444)
        Me.pnlTree.TabIndex = 11
        '
        'trvMain
        '
        Me.trvMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvMain.ImageIndex = 0
        Me.trvMain.ImageList = Me.imlTreeView
        Me.trvMain.Location = New System.Drawing.Point(0, 0)
        Me.trvMain.Name = "trvMain"
        Me.trvMain.SelectedImageIndex = 0
        Me.trvMain.Size = New System.Drawing.Size(226, 440)
        Me.trvMain.TabIndex = 0
        '
        'imlTreeView
        '
        Me.imlTreeView.ImageStream = CType(resources.GetObject("imlTreeView.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlTreeView.TransparentColor = System.Drawing.Color.Transparent
        Me.imlTreeView.Images.SetKeyName(0, "")
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.Add(Me.cboKey)
        Me.pnlMain.Controls.Add(Me.lblAgo)
        Me.pnlMain.Controls.Add(Me.txtYears)
        Me.pnlMain.Controls.Add(Me.txtMonths)
        Me.pnlMain.Controls.Add(Me.txtDays)
        Me.pnlMain.Controls.Add(Me.lblDuration)
        Me.pnlMain.Controls.Add(Me.grpMain)
        Me.pnlMain.Controls.Add(Me.cmdAdd)
        Me.pnlMain.Controls.Add(Me.cmdRemove)
        Me.pnlMain.Controls.Add(Me.cmdInclude)
        Me.pnlMain.Controls.Add(Me.cboJunction)
        Me.pnlMain.Controls.Add(Me.dtpDate)
        Me.pnlMain.Controls.Add(Me.cboBoolean)
        Me.pnlMain.Controls.Add(Me.txtNumber)
        Me.pnlMain.Controls.Add(Me.txtString)
        Me.pnlMain.Controls.Add(Me.cboOperatorBoolean)
        Me.pnlMain.Controls.Add(Me.cboOperatorNumber)
        Me.pnlMain.Controls.Add(Me.cboOperatorString)
        Me.pnlMain.Controls.Add(Me.lblFields)
        Me.pnlMain.Controls.Add(Me.lblSelection)
        Me.pnlMain.Controls.Add(Me.lstFields)
        Me.pnlMain.Controls.Add(Me.lblField)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(230, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(464, 204)
        Me.pnlMain.TabIndex = 12
        '
        'lblAgo
        '
        Me.lblAgo.Location = New System.Drawing.Point(205, 157)
        Me.lblAgo.Name = "lblAgo"
        Me.lblAgo.Size = New System.Drawing.Size(23, 17)
        Me.lblAgo.TabIndex = 20
        Me.lblAgo.Text = "ago"
        Me.lblAgo.Visible = False
        '
        'txtYears
        '
        Me.txtYears.Enabled = False
        Me.txtYears.Location = New System.Drawing.Point(178, 154)
        Me.txtYears.MaxLength = 2
        Me.txtYears.Name = "txtYears"
        Me.txtYears.Size = New System.Drawing.Size(23, 20)
        Me.txtYears.TabIndex = 13
        Me.txtYears.Visible = False
        '
        'txtMonths
        '
        Me.txtMonths.Enabled = False
        Me.txtMonths.Location = New System.Drawing.Point(139, 154)
        Me.txtMonths.MaxLength = 2
        Me.txtMonths.Name = "txtMonths"
        Me.txtMonths.Size = New System.Drawing.Size(23, 20)
        Me.txtMonths.TabIndex = 12
        Me.txtMonths.Visible = False
        '
        'txtDays
        '
        Me.txtDays.Enabled = False
        Me.txtDays.Location = New System.Drawing.Point(101, 154)
        Me.txtDays.MaxLength = 2
        Me.txtDays.Name = "txtDays"
        Me.txtDays.Size = New System.Drawing.Size(23, 20)
        Me.txtDays.TabIndex = 11
        Me.txtDays.Visible = False
        '
        'lblDuration
        '
        Me.lblDuration.Location = New System.Drawing.Point(99, 135)
        Me.lblDuration.Name = "lblDuration"
        Me.lblDuration.Size = New System.Drawing.Size(127, 17)
        Me.lblDuration.TabIndex = 16
        Me.lblDuration.Text = "Day(s) Month(s) Year(s)"
        Me.lblDuration.Visible = False
        '
        'grpMain
        '
        Me.grpMain.Controls.Add(Me.cmdNotIn)
        Me.grpMain.Controls.Add(Me.cmdClear)
        Me.grpMain.Controls.Add(Me.txtDescription)
        Me.grpMain.Controls.Add(Me.lblDescription)
        Me.grpMain.Controls.Add(Me.cmdAddProvider)
        Me.grpMain.Controls.Add(Me.cmdRemoveProvider)
        Me.grpMain.Controls.Add(Me.lblCode)
        Me.grpMain.Controls.Add(Me.txtCode)
        Me.grpMain.Location = New System.Drawing.Point(4, -1)
        Me.grpMain.Name = "grpMain"
        Me.grpMain.Size = New System.Drawing.Size(454, 61)
        Me.grpMain.TabIndex = 19
        Me.grpMain.TabStop = False
        '
        'cmdNotIn
        '
        Me.cmdNotIn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdNotIn.Location = New System.Drawing.Point(304, 35)
        Me.cmdNotIn.Name = "cmdNotIn"
        Me.cmdNotIn.Size = New System.Drawing.Size(98, 20)
        Me.cmdNotIn.TabIndex = 7
        Me.cmdNotIn.Text = "NOT IN"
        '
        'cmdClear
        '
        Me.cmdClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClear.Location = New System.Drawing.Point(6, 35)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(97, 20)
        Me.cmdClear.TabIndex = 4
        Me.cmdClear.Text = "Clear Criteria"
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(203, 10)
        Me.txtDescription.MaxLength = 80
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(245, 20)
        Me.txtDescription.TabIndex = 3
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(143, 13)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(62, 15)
        Me.lblDescription.TabIndex = 2
        Me.lblDescription.Text = "Description"
        '
        'cmdAddProvider
        '
        Me.cmdAddProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAddProvider.Location = New System.Drawing.Point(204, 35)
        Me.cmdAddProvider.Name = "cmdAddProvider"
        Me.cmdAddProvider.Size = New System.Drawing.Size(98, 20)
        Me.cmdAddProvider.TabIndex = 6
        Me.cmdAddProvider.Text = "Add Provider..."
        '
        'cmdRemoveProvider
        '
        Me.cmdRemoveProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdRemoveProvider.Location = New System.Drawing.Point(105, 35)
        Me.cmdRemoveProvider.Name = "cmdRemoveProvider"
        Me.cmdRemoveProvider.Size = New System.Drawing.Size(97, 20)
        Me.cmdRemoveProvider.TabIndex = 5
        Me.cmdRemoveProvider.Text = "Remove Provider"
        '
        'lblCode
        '
        Me.lblCode.Location = New System.Drawing.Point(4, 13)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.Size = New System.Drawing.Size(35, 16)
        Me.lblCode.TabIndex = 0
        Me.lblCode.Text = "Code"
        '
        'txtCode
        '
        Me.txtCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCode.Location = New System.Drawing.Point(39, 10)
        Me.txtCode.MaxLength = 15
        Me.txtCode.Name = "txtCode"
        Me.txtCode.Size = New System.Drawing.Size(100, 20)
        Me.txtCode.TabIndex = 1
        '
        'cmdAdd
        '
        Me.cmdAdd.Enabled = False
        Me.cmdAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAdd.Location = New System.Drawing.Point(347, 81)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(105, 20)
        Me.cmdAdd.TabIndex = 17
        Me.cmdAdd.Text = "Add >"
        '
        'cmdRemove
        '
        Me.cmdRemove.Enabled = False
        Me.cmdRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdRemove.Location = New System.Drawing.Point(239, 81)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(105, 20)
        Me.cmdRemove.TabIndex = 16
        Me.cmdRemove.Text = "< Remove"
        '
        'cmdInclude
        '
        Me.cmdInclude.Enabled = False
        Me.cmdInclude.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdInclude.Location = New System.Drawing.Point(56, 178)
        Me.cmdInclude.Name = "cmdInclude"
        Me.cmdInclude.Size = New System.Drawing.Size(179, 20)
        Me.cmdInclude.TabIndex = 15
        Me.cmdInclude.Text = "Include Selection"
        '
        'cboJunction
        '
        Me.cboJunction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboJunction.Enabled = False
        Me.cboJunction.Items.AddRange(New Object() {"AND", "OR"})
        Me.cboJunction.Location = New System.Drawing.Point(3, 178)
        Me.cboJunction.Name = "cboJunction"
        Me.cboJunction.Size = New System.Drawing.Size(50, 21)
        Me.cboJunction.TabIndex = 14
        '
        'dtpDate
        '
        Me.dtpDate.Enabled = False
        Me.dtpDate.Location = New System.Drawing.Point(3, 154)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpDate.TabIndex = 10
        Me.dtpDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        Me.dtpDate.Visible = False
        '
        'cboBoolean
        '
        Me.cboBoolean.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBoolean.Enabled = False
        Me.cboBoolean.Items.AddRange(New Object() {"TRUE", "FALSE"})
        Me.cboBoolean.Location = New System.Drawing.Point(3, 154)
        Me.cboBoolean.Name = "cboBoolean"
        Me.cboBoolean.Size = New System.Drawing.Size(57, 21)
        Me.cboBoolean.TabIndex = 9
        Me.cboBoolean.Visible = False
        '
        'txtNumber
        '
        Me.txtNumber.Enabled = False
        Me.txtNumber.Location = New System.Drawing.Point(3, 154)
        Me.txtNumber.MaxLength = 10
        Me.txtNumber.Name = "txtNumber"
        Me.txtNumber.Size = New System.Drawing.Size(95, 20)
        Me.txtNumber.TabIndex = 8
        Me.txtNumber.Visible = False
        '
        'txtString
        '
        Me.txtString.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtString.Enabled = False
        Me.txtString.Location = New System.Drawing.Point(3, 154)
        Me.txtString.MaxLength = 80
        Me.txtString.Name = "txtString"
        Me.txtString.Size = New System.Drawing.Size(232, 20)
        Me.txtString.TabIndex = 7
        '
        'cboOperatorBoolean
        '
        Me.cboOperatorBoolean.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOperatorBoolean.Enabled = False
        Me.cboOperatorBoolean.Items.AddRange(New Object() {"="})
        Me.cboOperatorBoolean.Location = New System.Drawing.Point(3, 130)
        Me.cboOperatorBoolean.Name = "cboOperatorBoolean"
        Me.cboOperatorBoolean.Size = New System.Drawing.Size(80, 21)
        Me.cboOperatorBoolean.TabIndex = 6
        Me.cboOperatorBoolean.Visible = False
        '
        'cboOperatorNumber
        '
        Me.cboOperatorNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOperatorNumber.Enabled = False
        Me.cboOperatorNumber.Items.AddRange(New Object() {"=", "<", "<=", ">", ">=", "<>"})
        Me.cboOperatorNumber.Location = New System.Drawing.Point(3, 130)
        Me.cboOperatorNumber.Name = "cboOperatorNumber"
        Me.cboOperatorNumber.Size = New System.Drawing.Size(80, 21)
        Me.cboOperatorNumber.TabIndex = 5
        Me.cboOperatorNumber.Visible = False
        '
        'cboOperatorString
        '
        Me.cboOperatorString.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOperatorString.Enabled = False
        Me.cboOperatorString.Items.AddRange(New Object() {"=", "<>", "<", "<=", ">", ">=", "LIKE", "CONTAINS", "NOT LIKE", "NOT CONTAINS"})
        Me.cboOperatorString.Location = New System.Drawing.Point(3, 130)
        Me.cboOperatorString.Name = "cboOperatorString"
        Me.cboOperatorString.Size = New System.Drawing.Size(106, 21)
        Me.cboOperatorString.TabIndex = 4
        '
        'lblFields
        '
        Me.lblFields.Enabled = False
        Me.lblFields.Location = New System.Drawing.Point(330, 64)
        Me.lblFields.Name = "lblFields"
        Me.lblFields.Size = New System.Drawing.Size(39, 13)
        Me.lblFields.TabIndex = 3
        Me.lblFields.Text = "Fields"
        '
        'lblSelection
        '
        Me.lblSelection.Enabled = False
        Me.lblSelection.Location = New System.Drawing.Point(82, 64)
        Me.lblSelection.Name = "lblSelection"
        Me.lblSelection.Size = New System.Drawing.Size(54, 12)
        Me.lblSelection.TabIndex = 2
        Me.lblSelection.Text = "Selection"
        '
        'lstFields
        '
        Me.lstFields.Enabled = False
        Me.lstFields.Location = New System.Drawing.Point(238, 104)
        Me.lstFields.Name = "lstFields"
        Me.lstFields.Size = New System.Drawing.Size(220, 95)
        Me.lstFields.TabIndex = 1
        '
        'lblField
        '
        Me.lblField.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblField.Location = New System.Drawing.Point(4, 83)
        Me.lblField.Name = "lblField"
        Me.lblField.Size = New System.Drawing.Size(231, 17)
        Me.lblField.TabIndex = 0
        '
        'txtQuery
        '
        Me.txtQuery.AcceptsReturn = True
        Me.txtQuery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtQuery.Location = New System.Drawing.Point(230, 204)
        Me.txtQuery.MaxLength = 8000
        Me.txtQuery.Multiline = True
        Me.txtQuery.Name = "txtQuery"
        Me.txtQuery.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtQuery.Size = New System.Drawing.Size(464, 240)
        Me.txtQuery.TabIndex = 18
        Me.txtQuery.TabStop = False
        '
        'cboKey
        '
        Me.cboKey.Enabled = False
        Me.cboKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboKey.FormattingEnabled = True
        Me.cboKey.Items.AddRange(New Object() {"Weight (kg):", "Height (m):", "Temperature (C):", "Blood Pressure - Systolic (mmHg):", "Blood Pressure - Diastolic (mmHg):", "Heart Rate (BPM):", "Respiratory Rate (RPM):", "Head Circumference (cm):", "Waist (cm):", "Length (cm):"})
        Me.cboKey.Location = New System.Drawing.Point(4, 104)
        Me.cboKey.Name = "cboKey"
        Me.cboKey.Size = New System.Drawing.Size(230, 21)
        Me.cboKey.TabIndex = 4
        '
        'Query
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(694, 475)
        Me.Controls.Add(Me.txtQuery)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlTree)
        Me.Controls.Add(Me.pnlFooter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Query"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Query"
        Me.pnlFooter.ResumeLayout(False)
        Me.pnlTree.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.grpMain.ResumeLayout(False)
        Me.grpMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
