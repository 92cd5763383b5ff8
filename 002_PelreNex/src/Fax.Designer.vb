Partial Class Fax
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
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

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  Friend WithEvents cmdOK As System.Windows.Forms.Button
  Friend WithEvents cmdCancel As System.Windows.Forms.Button
  Friend WithEvents radPdf As System.Windows.Forms.RadioButton
  Friend WithEvents radRtf As System.Windows.Forms.RadioButton
  Friend WithEvents grpMain As System.Windows.Forms.GroupBox
  Friend WithEvents lblTo As System.Windows.Forms.Label
  Friend WithEvents cmdToProvider As System.Windows.Forms.Button
  Friend WithEvents cmdToPatient As System.Windows.Forms.Button
  Friend WithEvents txtTo As System.Windows.Forms.TextBox
  Friend WithEvents lblAttach As System.Windows.Forms.Label
  Friend WithEvents lblSubject As System.Windows.Forms.Label
  Friend WithEvents txtSubject As System.Windows.Forms.TextBox
  Friend WithEvents cmdToInsurer As System.Windows.Forms.Button
  Friend WithEvents txtNotes As System.Windows.Forms.TextBox
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Fax))
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.grpMain = New System.Windows.Forms.GroupBox()
        Me.txtSubject = New System.Windows.Forms.TextBox()
        Me.lblSubject = New System.Windows.Forms.Label()
        Me.radRtf = New System.Windows.Forms.RadioButton()
        Me.radPdf = New System.Windows.Forms.RadioButton()
        Me.lblAttach = New System.Windows.Forms.Label()
        Me.txtTo = New System.Windows.Forms.TextBox()
        Me.cmdToPatient = New System.Windows.Forms.Button()
        Me.cmdToProvider = New System.Windows.Forms.Button()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.cmdToInsurer = New System.Windows.Forms.Button()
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
        Me.grpMain.Controls.Add(Me.cmdToInsurer)
        Me.grpMain.Controls.Add(Me.txtSubject)
        Me.grpMain.Controls.Add(Me.lblSubject)
        Me.grpMain.Controls.Add(Me.radRtf)
        Me.grpMain.Controls.Add(Me.radPdf)
        Me.grpMain.Controls.Add(Me.lblAttach)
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
        Me.txtSubject.Location = New System.Drawing.Point(52, 60)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(484, 20)
        Me.txtSubject.TabIndex = 16
        '
        'lblSubject
        '
        Me.lblSubject.Location = New System.Drawing.Point(6, 63)
        Me.lblSubject.Name = "lblSubject"
        Me.lblSubject.Size = New System.Drawing.Size(44, 16)
        Me.lblSubject.TabIndex = 15
        Me.lblSubject.Text = "Subject"
        '
        'radRtf
        '
        Me.radRtf.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radRtf.Location = New System.Drawing.Point(130, 39)
        Me.radRtf.Name = "radRtf"
        Me.radRtf.Size = New System.Drawing.Size(45, 13)
        Me.radRtf.TabIndex = 13
        Me.radRtf.Text = "RTF"
        '
        'radPdf
        '
        Me.radPdf.Checked = True
        Me.radPdf.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radPdf.Location = New System.Drawing.Point(59, 39)
        Me.radPdf.Name = "radPdf"
        Me.radPdf.Size = New System.Drawing.Size(45, 13)
        Me.radPdf.TabIndex = 12
        Me.radPdf.TabStop = True
        Me.radPdf.Text = "PDF"
        '
        'lblAttach
        '
        Me.lblAttach.Location = New System.Drawing.Point(7, 38)
        Me.lblAttach.Name = "lblAttach"
        Me.lblAttach.Size = New System.Drawing.Size(40, 16)
        Me.lblAttach.TabIndex = 11
        Me.lblAttach.Text = "Attach"
        '
        'txtTo
        '
        Me.txtTo.Location = New System.Drawing.Point(254, 12)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(281, 20)
        Me.txtTo.TabIndex = 6
        '
        'cmdToPatient
        '
        Me.cmdToPatient.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdToPatient.Location = New System.Drawing.Point(186, 11)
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
        Me.txtNotes.Location = New System.Drawing.Point(2, 83)
        Me.txtNotes.MaxLength = 8000
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotes.Size = New System.Drawing.Size(543, 249)
        Me.txtNotes.TabIndex = 17
        '
        'cmdToInsurer
        '
        Me.cmdToInsurer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdToInsurer.Location = New System.Drawing.Point(119, 11)
        Me.cmdToInsurer.Name = "cmdToInsurer"
        Me.cmdToInsurer.Size = New System.Drawing.Size(65, 21)
        Me.cmdToInsurer.TabIndex = 17
        Me.cmdToInsurer.Text = "Insurer..."
        '
        'Fax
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
        Me.Name = "Fax"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Fax"
        Me.grpMain.ResumeLayout(False)
        Me.grpMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

  End Sub

End Class
