<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AttachmentView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlNotes As System.Windows.Forms.Panel
    Friend WithEvents pnlPicture As System.Windows.Forms.Panel
    Friend WithEvents picMain As System.Windows.Forms.PictureBox
    Friend WithEvents splHorizontal As System.Windows.Forms.Splitter
    Friend WithEvents tpeNotes As PelreNex.TemplateEditor
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents cmdMinus As System.Windows.Forms.Button
    Friend WithEvents cmdPlus As System.Windows.Forms.Button
    Friend WithEvents nudPage As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmdView As System.Windows.Forms.Button
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents objTimer As System.Windows.Forms.Timer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pnlNotes = New System.Windows.Forms.Panel()
        Me.pnlPicture = New System.Windows.Forms.Panel()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.picMain = New System.Windows.Forms.PictureBox()
        Me.splHorizontal = New System.Windows.Forms.Splitter()
        Me.tpeNotes = New PelreNex.TemplateEditor()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.cmdView = New System.Windows.Forms.Button()
        Me.nudPage = New System.Windows.Forms.NumericUpDown()
        Me.cmdPlus = New System.Windows.Forms.Button()
        Me.cmdMinus = New System.Windows.Forms.Button()
        Me.objTimer = New System.Windows.Forms.Timer(Me.components)
        Me.pnlNotes.SuspendLayout()
        Me.pnlPicture.SuspendLayout()
        CType(Me.picMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        CType(Me.nudPage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlNotes
        '
        Me.pnlNotes.Controls.Add(Me.pnlPicture)
        Me.pnlNotes.Controls.Add(Me.splHorizontal)
        Me.pnlNotes.Controls.Add(Me.tpeNotes)
        Me.pnlNotes.Location = New System.Drawing.Point(0, 33)
        Me.pnlNotes.Name = "pnlNotes"
        Me.pnlNotes.Size = New System.Drawing.Size(477, 152)
        Me.pnlNotes.TabIndex = 5
        '
        'pnlPicture
        '
        Me.pnlPicture.AutoScroll = True
        Me.pnlPicture.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlPicture.Controls.Add(Me.txtNotes)
        Me.pnlPicture.Controls.Add(Me.picMain)
        Me.pnlPicture.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPicture.Location = New System.Drawing.Point(0, 61)
        Me.pnlPicture.Name = "pnlPicture"
        Me.pnlPicture.Size = New System.Drawing.Size(477, 91)
        Me.pnlPicture.TabIndex = 5
        '
        'txtNotes
        '
        Me.txtNotes.AcceptsReturn = True
        Me.txtNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtNotes.Location = New System.Drawing.Point(0, 0)
        Me.txtNotes.MaxLength = 8000
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.ReadOnly = True
        Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotes.Size = New System.Drawing.Size(473, 87)
        Me.txtNotes.TabIndex = 3
        Me.txtNotes.Visible = False
        '
        'picMain
        '
        Me.picMain.Location = New System.Drawing.Point(0, 0)
        Me.picMain.Name = "picMain"
        Me.picMain.Size = New System.Drawing.Size(0, 0)
        Me.picMain.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picMain.TabIndex = 0
        Me.picMain.TabStop = False
        '
        'splHorizontal
        '
        Me.splHorizontal.Dock = System.Windows.Forms.DockStyle.Top
        Me.splHorizontal.Location = New System.Drawing.Point(0, 58)
        Me.splHorizontal.MinExtra = 0
        Me.splHorizontal.MinSize = 0
        Me.splHorizontal.Name = "splHorizontal"
        Me.splHorizontal.Size = New System.Drawing.Size(477, 3)
        Me.splHorizontal.TabIndex = 4
        Me.splHorizontal.TabStop = False
        '
        'tpeNotes
        '
        Me.tpeNotes.AcceptsTab = True
        Me.tpeNotes.Data = ""
        Me.tpeNotes.Dock = System.Windows.Forms.DockStyle.Top
        Me.tpeNotes.Location = New System.Drawing.Point(0, 0)
        Me.tpeNotes.MaxLength = 8000
        Me.tpeNotes.Name = "tpeNotes"
        Me.tpeNotes.Size = New System.Drawing.Size(477, 58)
        Me.tpeNotes.TabIndex = 1
        Me.tpeNotes.Text = ""
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.Add(Me.lblFileName)
        Me.pnlMain.Controls.Add(Me.cmdView)
        Me.pnlMain.Controls.Add(Me.nudPage)
        Me.pnlMain.Controls.Add(Me.cmdPlus)
        Me.pnlMain.Controls.Add(Me.cmdMinus)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(480, 30)
        Me.pnlMain.TabIndex = 0
        '
        'lblFileName
        '
        Me.lblFileName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFileName.Location = New System.Drawing.Point(147, 5)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(327, 17)
        Me.lblFileName.TabIndex = 5
        '
        'cmdView
        '
        Me.cmdView.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdView.Location = New System.Drawing.Point(96, 3)
        Me.cmdView.Name = "cmdView"
        Me.cmdView.Size = New System.Drawing.Size(46, 21)
        Me.cmdView.TabIndex = 4
        Me.cmdView.Text = "V&iew..."
        '
        'nudPage
        '
        Me.nudPage.Enabled = False
        Me.nudPage.Location = New System.Drawing.Point(55, 4)
        Me.nudPage.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudPage.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudPage.Name = "nudPage"
        Me.nudPage.Size = New System.Drawing.Size(37, 20)
        Me.nudPage.TabIndex = 3
        Me.nudPage.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'cmdPlus
        '
        Me.cmdPlus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPlus.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPlus.Location = New System.Drawing.Point(29, 3)
        Me.cmdPlus.Name = "cmdPlus"
        Me.cmdPlus.Size = New System.Drawing.Size(21, 21)
        Me.cmdPlus.TabIndex = 2
        Me.cmdPlus.Text = "+"
        '
        'cmdMinus
        '
        Me.cmdMinus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdMinus.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMinus.Location = New System.Drawing.Point(4, 3)
        Me.cmdMinus.Name = "cmdMinus"
        Me.cmdMinus.Size = New System.Drawing.Size(21, 21)
        Me.cmdMinus.TabIndex = 1
        Me.cmdMinus.Text = "-"
        '
        'objTimer
        '
        Me.objTimer.Interval = 1
        '
        'AttachmentView
        '
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlNotes)
        Me.Name = "AttachmentView"
        Me.Size = New System.Drawing.Size(480, 189)
        Me.pnlNotes.ResumeLayout(False)
        Me.pnlPicture.ResumeLayout(False)
        Me.pnlPicture.PerformLayout()
        CType(Me.picMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        CType(Me.nudPage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtNotes As System.Windows.Forms.TextBox

End Class
