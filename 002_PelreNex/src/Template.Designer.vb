<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Template
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Friend WithEvents btnSeparator0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents btnSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSpearator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSaveAndClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblContext As System.Windows.Forms.Label
    Friend WithEvents cboContext As System.Windows.Forms.ComboBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents tpeNotes As PelreNex.TemplateEditor
    Friend WithEvents lblKeyWord As System.Windows.Forms.Label
    Friend WithEvents cmdBoolean As System.Windows.Forms.Button
    Friend WithEvents cmdDigit As System.Windows.Forms.Button
    Friend WithEvents cmdChar As System.Windows.Forms.Button
    Friend WithEvents cboKeyWord As System.Windows.Forms.ComboBox
    Friend WithEvents cmdDefault As System.Windows.Forms.Button
    Friend WithEvents cmdLookUp As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Template))
        Me.tlbMain = New System.Windows.Forms.ToolBar
        Me.btnNew = New System.Windows.Forms.ToolBarButton
        Me.btnOpen = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton
        Me.btnSave = New System.Windows.Forms.ToolBarButton
        Me.btnSaveAndClose = New System.Windows.Forms.ToolBarButton
        Me.btnSpearator1 = New System.Windows.Forms.ToolBarButton
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.cmdLookUp = New System.Windows.Forms.Button
        Me.cmdDefault = New System.Windows.Forms.Button
        Me.cmdBoolean = New System.Windows.Forms.Button
        Me.cmdDigit = New System.Windows.Forms.Button
        Me.cmdChar = New System.Windows.Forms.Button
        Me.cboKeyWord = New System.Windows.Forms.ComboBox
        Me.lblKeyWord = New System.Windows.Forms.Label
        Me.cboContext = New System.Windows.Forms.ComboBox
        Me.lblContext = New System.Windows.Forms.Label
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.tpeNotes = New PelreNex.TemplateEditor
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlbMain
        '
        Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMain.AutoSize = False
        Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnNew, Me.btnOpen, Me.btnSeparator0, Me.btnSave, Me.btnSaveAndClose, Me.btnSpearator1})
        Me.tlbMain.ButtonSize = New System.Drawing.Size(24, 24)
        Me.tlbMain.DropDownArrows = True
        Me.tlbMain.ImageList = Me.imlToolBar
        Me.tlbMain.Location = New System.Drawing.Point(0, 0)
        Me.tlbMain.Name = "tlbMain"
        Me.tlbMain.ShowToolTips = True
        Me.tlbMain.Size = New System.Drawing.Size(442, 33)
        Me.tlbMain.TabIndex = 3
        '
        'btnNew
        '
        Me.btnNew.ImageIndex = 0
        Me.btnNew.Name = "btnNew"
        Me.btnNew.ToolTipText = "New Template (Ctrl+N)"
        '
        'btnOpen
        '
        Me.btnOpen.ImageIndex = 1
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.ToolTipText = "Open Template (Ctrl+O)"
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
        'btnSpearator1
        '
        Me.btnSpearator1.Name = "btnSpearator1"
        Me.btnSpearator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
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
        'pnlMain
        '
        Me.pnlMain.AutoScroll = True
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.Add(Me.cmdLookUp)
        Me.pnlMain.Controls.Add(Me.cmdDefault)
        Me.pnlMain.Controls.Add(Me.cmdBoolean)
        Me.pnlMain.Controls.Add(Me.cmdDigit)
        Me.pnlMain.Controls.Add(Me.cmdChar)
        Me.pnlMain.Controls.Add(Me.cboKeyWord)
        Me.pnlMain.Controls.Add(Me.lblKeyWord)
        Me.pnlMain.Controls.Add(Me.cboContext)
        Me.pnlMain.Controls.Add(Me.lblContext)
        Me.pnlMain.Controls.Add(Me.txtDescription)
        Me.pnlMain.Controls.Add(Me.lblDescription)
        Me.pnlMain.Controls.Add(Me.txtName)
        Me.pnlMain.Controls.Add(Me.lblName)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 33)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(442, 80)
        Me.pnlMain.TabIndex = 0
        '
        'cmdLookUp
        '
        Me.cmdLookUp.Location = New System.Drawing.Point(382, 52)
        Me.cmdLookUp.Name = "cmdLookUp"
        Me.cmdLookUp.Size = New System.Drawing.Size(53, 21)
        Me.cmdLookUp.TabIndex = 10
        Me.cmdLookUp.Text = "LookUp"
        Me.cmdLookUp.UseVisualStyleBackColor = True
        '
        'cmdDefault
        '
        Me.cmdDefault.Location = New System.Drawing.Point(222, 52)
        Me.cmdDefault.Name = "cmdDefault"
        Me.cmdDefault.Size = New System.Drawing.Size(38, 21)
        Me.cmdDefault.TabIndex = 6
        Me.cmdDefault.Text = "Def."
        Me.cmdDefault.UseVisualStyleBackColor = True
        '
        'cmdBoolean
        '
        Me.cmdBoolean.Location = New System.Drawing.Point(342, 52)
        Me.cmdBoolean.Name = "cmdBoolean"
        Me.cmdBoolean.Size = New System.Drawing.Size(38, 21)
        Me.cmdBoolean.TabIndex = 9
        Me.cmdBoolean.Text = "Y/N"
        Me.cmdBoolean.UseVisualStyleBackColor = True
        '
        'cmdDigit
        '
        Me.cmdDigit.Location = New System.Drawing.Point(302, 52)
        Me.cmdDigit.Name = "cmdDigit"
        Me.cmdDigit.Size = New System.Drawing.Size(38, 21)
        Me.cmdDigit.TabIndex = 8
        Me.cmdDigit.Text = "999"
        Me.cmdDigit.UseVisualStyleBackColor = True
        '
        'cmdChar
        '
        Me.cmdChar.Location = New System.Drawing.Point(262, 52)
        Me.cmdChar.Name = "cmdChar"
        Me.cmdChar.Size = New System.Drawing.Size(38, 21)
        Me.cmdChar.TabIndex = 7
        Me.cmdChar.Text = "AAA"
        Me.cmdChar.UseVisualStyleBackColor = True
        '
        'cboKeyWord
        '
        Me.cboKeyWord.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKeyWord.FormattingEnabled = True
        Me.cboKeyWord.Items.AddRange(New Object() {"@LASTNAME", "@FIRSTNAME", "@MIDDLENAME", "@TITLE", "@SEX", "@BIRTHDATE", "@AGE", "@HESHE", "@HESHEUCASE", "@HIMHER", "@DATE", "@TIME", "@USER", "@DOMAIN", ": + space", ": + CRLF", "*", "[", "]", "|", "_", "Date: + space", "Field -> Alpha", "Field -> Numeric", "Field -> Y/N", "LookUp -> Alert", "LookUp -> Allergy", "LookUp -> Contact", "LookUp -> Diagnosis", "LookUp -> Drug", "LookUp -> Facility", "LookUp -> Immunization", "LookUp -> Location", "LookUp -> Problem", "LookUp -> Procedure", "LookUp -> Re (Appt.)", "LookUp -> Re (Encnt.)", "LookUp -> Reaction", "LookUp -> Recall", "LookUp -> Relation", "LookUp -> Risk", "LookUp -> SIG", "LookUp -> Test", "LookUp -> Treatment", "LookUp -> Type (Appt.)", "LookUp -> Type (Attach.)", "LookUp -> Type (Encnt.)", "Weight (kg): ______", "Height (m): ______", "Temperature (C): _____", "Blood Pressure - Systolic (mmHg): ___", "Blood Pressure - Diastolic (mmHg): ___", "Heart Rate (BPM): ___", "Respiratory Rate (RPM): ___", "Head Circumference (cm): _____", "Waist (cm): ______", "Length (cm): ______"})
        Me.cboKeyWord.Location = New System.Drawing.Point(69, 53)
        Me.cboKeyWord.Name = "cboKeyWord"
        Me.cboKeyWord.Size = New System.Drawing.Size(149, 21)
        Me.cboKeyWord.TabIndex = 5
        '
        'lblKeyWord
        '
        Me.lblKeyWord.AutoSize = True
        Me.lblKeyWord.Location = New System.Drawing.Point(6, 54)
        Me.lblKeyWord.Name = "lblKeyWord"
        Me.lblKeyWord.Size = New System.Drawing.Size(48, 13)
        Me.lblKeyWord.TabIndex = 4
        Me.lblKeyWord.Text = "Keyword"
        '
        'cboContext
        '
        Me.cboContext.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboContext.Items.AddRange(New Object() {"Notes", "Recall", "Referral"})
        Me.cboContext.Location = New System.Drawing.Point(347, 4)
        Me.cboContext.Name = "cboContext"
        Me.cboContext.Size = New System.Drawing.Size(88, 21)
        Me.cboContext.TabIndex = 5
        '
        'lblContext
        '
        Me.lblContext.Location = New System.Drawing.Point(302, 7)
        Me.lblContext.Name = "lblContext"
        Me.lblContext.Size = New System.Drawing.Size(43, 15)
        Me.lblContext.TabIndex = 4
        Me.lblContext.Text = "Context"
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(69, 28)
        Me.txtDescription.MaxLength = 80
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(366, 20)
        Me.txtDescription.TabIndex = 3
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(6, 31)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(61, 17)
        Me.lblDescription.TabIndex = 2
        Me.lblDescription.Text = "Description"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(69, 4)
        Me.txtName.MaxLength = 50
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(228, 20)
        Me.txtName.TabIndex = 1
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(6, 8)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(46, 18)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "&Name"
        '
        'tpeNotes
        '
        Me.tpeNotes.AcceptsTab = True
        Me.tpeNotes.Data = ""
        Me.tpeNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpeNotes.Location = New System.Drawing.Point(0, 113)
        Me.tpeNotes.Name = "tpeNotes"
        Me.tpeNotes.Size = New System.Drawing.Size(442, 266)
        Me.tpeNotes.TabIndex = 11
        Me.tpeNotes.Text = ""
        '
        'Template
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(442, 379)
        Me.Controls.Add(Me.tpeNotes)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.tlbMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Template"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Template"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
