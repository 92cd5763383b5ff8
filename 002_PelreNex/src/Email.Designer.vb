<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Email
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents radPdf As System.Windows.Forms.RadioButton
    Friend WithEvents radRtf As System.Windows.Forms.RadioButton
    Friend WithEvents grpMain As System.Windows.Forms.GroupBox
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents cmdToProvider As System.Windows.Forms.Button
    Friend WithEvents cmdToPatient As System.Windows.Forms.Button
    Friend WithEvents txtTo As System.Windows.Forms.TextBox
    Friend WithEvents lblCc As System.Windows.Forms.Label
    Friend WithEvents cmdCcProvider As System.Windows.Forms.Button
    Friend WithEvents cmdCcPatient As System.Windows.Forms.Button
    Friend WithEvents txtCc As System.Windows.Forms.TextBox
    Friend WithEvents lblAttach As System.Windows.Forms.Label
    Friend WithEvents txtAttach As System.Windows.Forms.TextBox
    Friend WithEvents lblSubject As System.Windows.Forms.Label
    Friend WithEvents txtSubject As System.Windows.Forms.TextBox
    Friend WithEvents txtNotes As System.Windows.Forms.TextBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Email))
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.grpMain = New System.Windows.Forms.GroupBox
        Me.txtSubject = New System.Windows.Forms.TextBox
        Me.lblSubject = New System.Windows.Forms.Label
        Me.txtAttach = New System.Windows.Forms.TextBox
        Me.radRtf = New System.Windows.Forms.RadioButton
        Me.radPdf = New System.Windows.Forms.RadioButton
        Me.lblAttach = New System.Windows.Forms.Label
        Me.txtCc = New System.Windows.Forms.TextBox
        Me.cmdCcPatient = New System.Windows.Forms.Button
        Me.cmdCcProvider = New System.Windows.Forms.Button
        Me.lblCc = New System.Windows.Forms.Label
        Me.txtTo = New System.Windows.Forms.TextBox
        Me.cmdToPatient = New System.Windows.Forms.Button
        Me.cmdToProvider = New System.Windows.Forms.Button
        Me.lblTo = New System.Windows.Forms.Label
        Me.txtNotes = New System.Windows.Forms.TextBox
        Me.grpMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(171, 337)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(275, 337)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        '
        'grpMain
        '
        Me.grpMain.Controls.Add(Me.txtSubject)
        Me.grpMain.Controls.Add(Me.lblSubject)
        Me.grpMain.Controls.Add(Me.txtAttach)
        Me.grpMain.Controls.Add(Me.radRtf)
        Me.grpMain.Controls.Add(Me.radPdf)
        Me.grpMain.Controls.Add(Me.lblAttach)
        Me.grpMain.Controls.Add(Me.txtCc)
        Me.grpMain.Controls.Add(Me.cmdCcPatient)
        Me.grpMain.Controls.Add(Me.cmdCcProvider)
        Me.grpMain.Controls.Add(Me.lblCc)
        Me.grpMain.Controls.Add(Me.txtTo)
        Me.grpMain.Controls.Add(Me.cmdToPatient)
        Me.grpMain.Controls.Add(Me.cmdToProvider)
        Me.grpMain.Controls.Add(Me.lblTo)
        Me.grpMain.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpMain.Location = New System.Drawing.Point(3, -1)
        Me.grpMain.Name = "grpMain"
        Me.grpMain.Size = New System.Drawing.Size(542, 112)
        Me.grpMain.TabIndex = 16
        Me.grpMain.TabStop = False
        '
        'txtSubject
        '
        Me.txtSubject.Location = New System.Drawing.Point(52, 85)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(484, 20)
        Me.txtSubject.TabIndex = 16
        Me.txtSubject.Text = ""
        '
        'lblSubject
        '
        Me.lblSubject.Location = New System.Drawing.Point(6, 88)
        Me.lblSubject.Name = "lblSubject"
        Me.lblSubject.Size = New System.Drawing.Size(44, 16)
        Me.lblSubject.TabIndex = 15
        Me.lblSubject.Text = "Subject"
        '
        'txtAttach
        '
        Me.txtAttach.Location = New System.Drawing.Point(190, 61)
        Me.txtAttach.Name = "txtAttach"
        Me.txtAttach.Size = New System.Drawing.Size(346, 20)
        Me.txtAttach.TabIndex = 14
        Me.txtAttach.Text = "Attachment01"
        '
        'radRtf
        '
        Me.radRtf.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radRtf.Location = New System.Drawing.Point(130, 64)
        Me.radRtf.Name = "radRtf"
        Me.radRtf.Size = New System.Drawing.Size(45, 13)
        Me.radRtf.TabIndex = 13
        Me.radRtf.Text = "RTF"
        '
        'radPdf
        '
        Me.radPdf.Checked = True
        Me.radPdf.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radPdf.Location = New System.Drawing.Point(59, 64)
        Me.radPdf.Name = "radPdf"
        Me.radPdf.Size = New System.Drawing.Size(45, 13)
        Me.radPdf.TabIndex = 12
        Me.radPdf.TabStop = True
        Me.radPdf.Text = "PDF"
        '
        'lblAttach
        '
        Me.lblAttach.Location = New System.Drawing.Point(7, 63)
        Me.lblAttach.Name = "lblAttach"
        Me.lblAttach.Size = New System.Drawing.Size(40, 16)
        Me.lblAttach.TabIndex = 11
        Me.lblAttach.Text = "Attach"
        '
        'txtCc
        '
        Me.txtCc.Location = New System.Drawing.Point(190, 37)
        Me.txtCc.Name = "txtCc"
        Me.txtCc.Size = New System.Drawing.Size(346, 20)
        Me.txtCc.TabIndex = 10
        Me.txtCc.Text = ""
        '
        'cmdCcPatient
        '
        Me.cmdCcPatient.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCcPatient.Location = New System.Drawing.Point(121, 36)
        Me.cmdCcPatient.Name = "cmdCcPatient"
        Me.cmdCcPatient.Size = New System.Drawing.Size(65, 21)
        Me.cmdCcPatient.TabIndex = 9
        Me.cmdCcPatient.Text = "Patient..."
        '
        'cmdCcProvider
        '
        Me.cmdCcProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCcProvider.Location = New System.Drawing.Point(52, 36)
        Me.cmdCcProvider.Name = "cmdCcProvider"
        Me.cmdCcProvider.Size = New System.Drawing.Size(65, 21)
        Me.cmdCcProvider.TabIndex = 8
        Me.cmdCcProvider.Text = "Provider..."
        '
        'lblCc
        '
        Me.lblCc.Location = New System.Drawing.Point(7, 39)
        Me.lblCc.Name = "lblCc"
        Me.lblCc.Size = New System.Drawing.Size(20, 14)
        Me.lblCc.TabIndex = 7
        Me.lblCc.Text = "Cc"
        '
        'txtTo
        '
        Me.txtTo.Location = New System.Drawing.Point(190, 12)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(346, 20)
        Me.txtTo.TabIndex = 6
        Me.txtTo.Text = ""
        '
        'cmdToPatient
        '
        Me.cmdToPatient.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdToPatient.Location = New System.Drawing.Point(121, 11)
        Me.cmdToPatient.Name = "cmdToPatient"
        Me.cmdToPatient.Size = New System.Drawing.Size(65, 21)
        Me.cmdToPatient.TabIndex = 5
        Me.cmdToPatient.Text = "Patient..."
        '
        'cmdToProvider
        '
        Me.cmdToProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdToProvider.Location = New System.Drawing.Point(52, 11)
        Me.cmdToProvider.Name = "cmdToProvider"
        Me.cmdToProvider.Size = New System.Drawing.Size(65, 21)
        Me.cmdToProvider.TabIndex = 4
        Me.cmdToProvider.Text = "Provider..."
        '
        'lblTo
        '
        Me.lblTo.Location = New System.Drawing.Point(7, 16)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(25, 14)
        Me.lblTo.TabIndex = 3
        Me.lblTo.Text = "To"
        '
        'txtNotes
        '
        Me.txtNotes.AcceptsReturn = True
        Me.txtNotes.Location = New System.Drawing.Point(2, 115)
        Me.txtNotes.MaxLength = 8000
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotes.Size = New System.Drawing.Size(543, 219)
        Me.txtNotes.TabIndex = 17
        Me.txtNotes.Text = ""
        '
        'Email
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(547, 362)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtNotes)
        Me.Controls.Add(Me.grpMain)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Email"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "E-mail"
        Me.grpMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
