Partial Class Misc
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Misc))
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.grpMain1 = New System.Windows.Forms.GroupBox
        Me.chkAutoIncChartNo = New System.Windows.Forms.CheckBox
        Me.chkRasDisconnect = New System.Windows.Forms.CheckBox
        Me.txtIgnoreBillableWait = New System.Windows.Forms.TextBox
        Me.lblIgnoreBillableWait = New System.Windows.Forms.Label
        Me.txtLetter2Wait = New System.Windows.Forms.TextBox
        Me.lnlLetter2Wait = New System.Windows.Forms.Label
        Me.txtLetter1Wait = New System.Windows.Forms.TextBox
        Me.lblLetter1Wait = New System.Windows.Forms.Label
        Me.txtObecWindow = New System.Windows.Forms.TextBox
        Me.lblObecWindow = New System.Windows.Forms.Label
        Me.grpMain2 = New System.Windows.Forms.GroupBox
        Me.chkAuditAttachment = New System.Windows.Forms.CheckBox
        Me.chkAuditEncounter = New System.Windows.Forms.CheckBox
        Me.chkAuditReferral = New System.Windows.Forms.CheckBox
        Me.chkAuditLab = New System.Windows.Forms.CheckBox
        Me.chkAuditRx = New System.Windows.Forms.CheckBox
        Me.chkAuditInvoice = New System.Windows.Forms.CheckBox
        Me.chkAuditPatient = New System.Windows.Forms.CheckBox
        Me.chkAuditProvider = New System.Windows.Forms.CheckBox
        Me.chkAuditAccess = New System.Windows.Forms.CheckBox
        Me.chkAuditDomain = New System.Windows.Forms.CheckBox
        Me.chkAuditAppointment = New System.Windows.Forms.CheckBox
        Me.chkAuditTask = New System.Windows.Forms.CheckBox
        Me.grpMain1.SuspendLayout()
        Me.grpMain2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Enabled = False
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(36, 247)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(80, 23)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(121, 247)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 23)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Cancel"
        '
        'grpMain1
        '
        Me.grpMain1.Controls.Add(Me.chkAutoIncChartNo)
        Me.grpMain1.Controls.Add(Me.chkRasDisconnect)
        Me.grpMain1.Controls.Add(Me.txtIgnoreBillableWait)
        Me.grpMain1.Controls.Add(Me.lblIgnoreBillableWait)
        Me.grpMain1.Controls.Add(Me.txtLetter2Wait)
        Me.grpMain1.Controls.Add(Me.lnlLetter2Wait)
        Me.grpMain1.Controls.Add(Me.txtLetter1Wait)
        Me.grpMain1.Controls.Add(Me.lblLetter1Wait)
        Me.grpMain1.Controls.Add(Me.txtObecWindow)
        Me.grpMain1.Controls.Add(Me.lblObecWindow)
        Me.grpMain1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpMain1.Location = New System.Drawing.Point(3, -1)
        Me.grpMain1.Name = "grpMain1"
        Me.grpMain1.Size = New System.Drawing.Size(232, 111)
        Me.grpMain1.TabIndex = 0
        Me.grpMain1.TabStop = False
        '
        'chkAutoIncChartNo
        '
        Me.chkAutoIncChartNo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAutoIncChartNo.Location = New System.Drawing.Point(120, 39)
        Me.chkAutoIncChartNo.Name = "chkAutoIncChartNo"
        Me.chkAutoIncChartNo.Size = New System.Drawing.Size(108, 17)
        Me.chkAutoIncChartNo.TabIndex = 9
        Me.chkAutoIncChartNo.Text = "Auto Inc. Chart #"
        '
        'chkRasDisconnect
        '
        Me.chkRasDisconnect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkRasDisconnect.Location = New System.Drawing.Point(120, 16)
        Me.chkRasDisconnect.Name = "chkRasDisconnect"
        Me.chkRasDisconnect.Size = New System.Drawing.Size(107, 17)
        Me.chkRasDisconnect.TabIndex = 8
        Me.chkRasDisconnect.Text = "RAS Disconnect"
        '
        'txtIgnoreBillableWait
        '
        Me.txtIgnoreBillableWait.Location = New System.Drawing.Point(77, 85)
        Me.txtIgnoreBillableWait.MaxLength = 3
        Me.txtIgnoreBillableWait.Name = "txtIgnoreBillableWait"
        Me.txtIgnoreBillableWait.Size = New System.Drawing.Size(27, 20)
        Me.txtIgnoreBillableWait.TabIndex = 7
        Me.txtIgnoreBillableWait.Text = ""
        '
        'lblIgnoreBillableWait
        '
        Me.lblIgnoreBillableWait.Location = New System.Drawing.Point(7, 88)
        Me.lblIgnoreBillableWait.Name = "lblIgnoreBillableWait"
        Me.lblIgnoreBillableWait.Size = New System.Drawing.Size(49, 13)
        Me.lblIgnoreBillableWait.TabIndex = 6
        Me.lblIgnoreBillableWait.Text = "Bill Wait"
        '
        'txtLetter2Wait
        '
        Me.txtLetter2Wait.Location = New System.Drawing.Point(77, 61)
        Me.txtLetter2Wait.MaxLength = 3
        Me.txtLetter2Wait.Name = "txtLetter2Wait"
        Me.txtLetter2Wait.Size = New System.Drawing.Size(27, 20)
        Me.txtLetter2Wait.TabIndex = 5
        Me.txtLetter2Wait.Text = ""
        '
        'lnlLetter2Wait
        '
        Me.lnlLetter2Wait.Location = New System.Drawing.Point(7, 64)
        Me.lnlLetter2Wait.Name = "lnlLetter2Wait"
        Me.lnlLetter2Wait.Size = New System.Drawing.Size(69, 16)
        Me.lnlLetter2Wait.TabIndex = 4
        Me.lnlLetter2Wait.Text = "Letter 2 Wait"
        '
        'txtLetter1Wait
        '
        Me.txtLetter1Wait.AcceptsReturn = True
        Me.txtLetter1Wait.Location = New System.Drawing.Point(77, 37)
        Me.txtLetter1Wait.MaxLength = 3
        Me.txtLetter1Wait.Name = "txtLetter1Wait"
        Me.txtLetter1Wait.Size = New System.Drawing.Size(27, 20)
        Me.txtLetter1Wait.TabIndex = 3
        Me.txtLetter1Wait.Text = ""
        '
        'lblLetter1Wait
        '
        Me.lblLetter1Wait.Location = New System.Drawing.Point(6, 40)
        Me.lblLetter1Wait.Name = "lblLetter1Wait"
        Me.lblLetter1Wait.Size = New System.Drawing.Size(68, 14)
        Me.lblLetter1Wait.TabIndex = 2
        Me.lblLetter1Wait.Text = "Letter 1 Wait"
        '
        'txtObecWindow
        '
        Me.txtObecWindow.Location = New System.Drawing.Point(77, 13)
        Me.txtObecWindow.MaxLength = 2
        Me.txtObecWindow.Name = "txtObecWindow"
        Me.txtObecWindow.Size = New System.Drawing.Size(21, 20)
        Me.txtObecWindow.TabIndex = 1
        Me.txtObecWindow.Text = ""
        '
        'lblObecWindow
        '
        Me.lblObecWindow.Location = New System.Drawing.Point(6, 16)
        Me.lblObecWindow.Name = "lblObecWindow"
        Me.lblObecWindow.Size = New System.Drawing.Size(66, 15)
        Me.lblObecWindow.TabIndex = 0
        Me.lblObecWindow.Text = "OBEC Freq."
        '
        'grpMain2
        '
        Me.grpMain2.Controls.Add(Me.chkAuditTask)
        Me.grpMain2.Controls.Add(Me.chkAuditAppointment)
        Me.grpMain2.Controls.Add(Me.chkAuditAttachment)
        Me.grpMain2.Controls.Add(Me.chkAuditEncounter)
        Me.grpMain2.Controls.Add(Me.chkAuditReferral)
        Me.grpMain2.Controls.Add(Me.chkAuditLab)
        Me.grpMain2.Controls.Add(Me.chkAuditRx)
        Me.grpMain2.Controls.Add(Me.chkAuditInvoice)
        Me.grpMain2.Controls.Add(Me.chkAuditPatient)
        Me.grpMain2.Controls.Add(Me.chkAuditProvider)
        Me.grpMain2.Controls.Add(Me.chkAuditAccess)
        Me.grpMain2.Controls.Add(Me.chkAuditDomain)
        Me.grpMain2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpMain2.Location = New System.Drawing.Point(3, 110)
        Me.grpMain2.Name = "grpMain2"
        Me.grpMain2.Size = New System.Drawing.Size(232, 133)
        Me.grpMain2.TabIndex = 1
        Me.grpMain2.TabStop = False
        '
        'chkAuditAttachment
        '
        Me.chkAuditAttachment.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAuditAttachment.Location = New System.Drawing.Point(120, 71)
        Me.chkAuditAttachment.Name = "chkAuditAttachment"
        Me.chkAuditAttachment.Size = New System.Drawing.Size(104, 17)
        Me.chkAuditAttachment.TabIndex = 9
        Me.chkAuditAttachment.Text = "Audit Attachment"
        '
        'chkAuditEncounter
        '
        Me.chkAuditEncounter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAuditEncounter.Location = New System.Drawing.Point(120, 51)
        Me.chkAuditEncounter.Name = "chkAuditEncounter"
        Me.chkAuditEncounter.Size = New System.Drawing.Size(98, 17)
        Me.chkAuditEncounter.TabIndex = 8
        Me.chkAuditEncounter.Text = "Audit Encounter"
        '
        'chkAuditReferral
        '
        Me.chkAuditReferral.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAuditReferral.Location = New System.Drawing.Point(120, 31)
        Me.chkAuditReferral.Name = "chkAuditReferral"
        Me.chkAuditReferral.Size = New System.Drawing.Size(93, 17)
        Me.chkAuditReferral.TabIndex = 7
        Me.chkAuditReferral.Text = "Audit Referral"
        '
        'chkAuditLab
        '
        Me.chkAuditLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAuditLab.Location = New System.Drawing.Point(120, 11)
        Me.chkAuditLab.Name = "chkAuditLab"
        Me.chkAuditLab.Size = New System.Drawing.Size(71, 17)
        Me.chkAuditLab.TabIndex = 6
        Me.chkAuditLab.Text = "Audit Lab"
        '
        'chkAuditRx
        '
        Me.chkAuditRx.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAuditRx.Location = New System.Drawing.Point(7, 111)
        Me.chkAuditRx.Name = "chkAuditRx"
        Me.chkAuditRx.Size = New System.Drawing.Size(81, 17)
        Me.chkAuditRx.TabIndex = 5
        Me.chkAuditRx.Text = "Audit Rx"
        '
        'chkAuditInvoice
        '
        Me.chkAuditInvoice.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAuditInvoice.Location = New System.Drawing.Point(7, 91)
        Me.chkAuditInvoice.Name = "chkAuditInvoice"
        Me.chkAuditInvoice.Size = New System.Drawing.Size(68, 17)
        Me.chkAuditInvoice.TabIndex = 4
        Me.chkAuditInvoice.Text = "Audit Bill"
        '
        'chkAuditPatient
        '
        Me.chkAuditPatient.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAuditPatient.Location = New System.Drawing.Point(7, 71)
        Me.chkAuditPatient.Name = "chkAuditPatient"
        Me.chkAuditPatient.Size = New System.Drawing.Size(73, 17)
        Me.chkAuditPatient.TabIndex = 3
        Me.chkAuditPatient.Text = "Audit Cds"
        '
        'chkAuditProvider
        '
        Me.chkAuditProvider.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAuditProvider.Location = New System.Drawing.Point(7, 51)
        Me.chkAuditProvider.Name = "chkAuditProvider"
        Me.chkAuditProvider.Size = New System.Drawing.Size(95, 17)
        Me.chkAuditProvider.TabIndex = 2
        Me.chkAuditProvider.Text = "Audit Provider"
        '
        'chkAuditAccess
        '
        Me.chkAuditAccess.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAuditAccess.Location = New System.Drawing.Point(7, 31)
        Me.chkAuditAccess.Name = "chkAuditAccess"
        Me.chkAuditAccess.Size = New System.Drawing.Size(83, 17)
        Me.chkAuditAccess.TabIndex = 1
        Me.chkAuditAccess.Text = "Audit Access"
        '
        'chkAuditDomain
        '
        Me.chkAuditDomain.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAuditDomain.Location = New System.Drawing.Point(7, 11)
        Me.chkAuditDomain.Name = "chkAuditDomain"
        Me.chkAuditDomain.Size = New System.Drawing.Size(88, 17)
        Me.chkAuditDomain.TabIndex = 0
        Me.chkAuditDomain.Text = "Audit LogOn"
        '
        'chkAuditAppointment
        '
        Me.chkAuditAppointment.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAuditAppointment.Location = New System.Drawing.Point(120, 91)
        Me.chkAuditAppointment.Name = "chkAuditAppointment"
        Me.chkAuditAppointment.Size = New System.Drawing.Size(107, 17)
        Me.chkAuditAppointment.TabIndex = 10
        Me.chkAuditAppointment.Text = "Audit Appointment"
        '
        'chkAuditTask
        '
        Me.chkAuditTask.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAuditTask.Location = New System.Drawing.Point(120, 111)
        Me.chkAuditTask.Name = "chkAuditTask"
        Me.chkAuditTask.Size = New System.Drawing.Size(104, 17)
        Me.chkAuditTask.TabIndex = 11
        Me.chkAuditTask.Text = "Audit Task"
        '
        'Misc
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(238, 274)
        Me.ControlBox = False
        Me.Controls.Add(Me.grpMain2)
        Me.Controls.Add(Me.grpMain1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Misc"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Miscellaneous"
        Me.grpMain1.ResumeLayout(False)
        Me.grpMain2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents grpMain1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtLetter1Wait As System.Windows.Forms.TextBox
    Friend WithEvents lnlLetter2Wait As System.Windows.Forms.Label
    Friend WithEvents txtLetter2Wait As System.Windows.Forms.TextBox
    Friend WithEvents chkRasDisconnect As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoIncChartNo As System.Windows.Forms.CheckBox
    Friend WithEvents grpMain2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAuditDomain As System.Windows.Forms.CheckBox
    Friend WithEvents chkAuditProvider As System.Windows.Forms.CheckBox
    Friend WithEvents chkAuditPatient As System.Windows.Forms.CheckBox
    Friend WithEvents chkAuditInvoice As System.Windows.Forms.CheckBox
    Friend WithEvents chkAuditRx As System.Windows.Forms.CheckBox
    Friend WithEvents chkAuditLab As System.Windows.Forms.CheckBox
    Friend WithEvents chkAuditReferral As System.Windows.Forms.CheckBox
    Friend WithEvents txtIgnoreBillableWait As System.Windows.Forms.TextBox
    Friend WithEvents lblIgnoreBillableWait As System.Windows.Forms.Label
    Friend WithEvents lblLetter1Wait As System.Windows.Forms.Label
    Friend WithEvents txtObecWindow As System.Windows.Forms.TextBox
    Friend WithEvents lblObecWindow As System.Windows.Forms.Label
    Friend WithEvents chkAuditAccess As System.Windows.Forms.CheckBox
    Friend WithEvents chkAuditEncounter As System.Windows.Forms.CheckBox
    Friend WithEvents chkAuditAttachment As System.Windows.Forms.CheckBox
    Friend WithEvents chkAuditAppointment As System.Windows.Forms.CheckBox
    Friend WithEvents chkAuditTask As System.Windows.Forms.CheckBox
End Class
