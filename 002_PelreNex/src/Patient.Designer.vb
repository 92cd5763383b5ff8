Partial Class Patient
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not components Is Nothing Then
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
    Friend WithEvents tabControl As System.Windows.Forms.TabControl
    Friend WithEvents tabDemographic As System.Windows.Forms.TabPage
    Friend WithEvents tabAppointment As System.Windows.Forms.TabPage
    Friend WithEvents tabEncounter As System.Windows.Forms.TabPage
    Friend WithEvents tabProblem As System.Windows.Forms.TabPage
    Friend WithEvents tabImmunization As System.Windows.Forms.TabPage
    Friend WithEvents tabAllergy As System.Windows.Forms.TabPage
    Friend WithEvents tabRisk As System.Windows.Forms.TabPage
    Friend WithEvents tabAlert As System.Windows.Forms.TabPage
    Friend WithEvents tabFamily As System.Windows.Forms.TabPage
    Friend WithEvents tabRecall As System.Windows.Forms.TabPage
    Friend WithEvents tabTask As System.Windows.Forms.TabPage
    Friend WithEvents Demographic As PatientDemographic
    Friend WithEvents Appointment As PatientAppointment
    Friend WithEvents Problem As Problem
    Friend WithEvents Recall As Recall
    Friend WithEvents Task As PatientTask
    Friend WithEvents lblMain As System.Windows.Forms.Label
    Friend WithEvents objRefreshProblemTimer As System.Windows.Forms.Timer
    Friend WithEvents objRefreshAppointmentTimer As System.Windows.Forms.Timer
    Friend WithEvents objRefreshEncounterTimer As System.Windows.Forms.Timer
    Friend WithEvents objRefreshRxTimer As System.Windows.Forms.Timer
    Friend WithEvents objRefreshRequisitionTimer As System.Windows.Forms.Timer
    Friend WithEvents objRefreshLabTimer As System.Windows.Forms.Timer
  Friend WithEvents objRefreshTaskTimer As System.Windows.Forms.Timer
    Friend WithEvents tabReferral As System.Windows.Forms.TabPage
    Friend WithEvents tabContact As System.Windows.Forms.TabPage
    Friend WithEvents tabInsurance As System.Windows.Forms.TabPage
    Friend WithEvents tabAttachment As System.Windows.Forms.TabPage
    Friend WithEvents tabProfile As System.Windows.Forms.TabPage
    Friend WithEvents Profile As Profile
    Friend WithEvents tabProgress As System.Windows.Forms.TabPage
    Friend WithEvents tabOmdCds As System.Windows.Forms.TabPage
    Friend WithEvents Progress As Progress
    Friend WithEvents OmdCds As PatientOmdCds
    Friend WithEvents Immunization As Immunization
    Friend WithEvents Allergy As Allergy
    Friend WithEvents Risk As Risk
    Friend WithEvents Alert As Alert
    Friend WithEvents Family As Family
    Friend WithEvents Contact As Contact
    Friend WithEvents Encounter As PatientEncounter
    Friend WithEvents tabRx As System.Windows.Forms.TabPage
    Friend WithEvents tabRequisition As System.Windows.Forms.TabPage
    Friend WithEvents tabLab As System.Windows.Forms.TabPage
    Friend WithEvents Rx As PatientRx
    Friend WithEvents Requisition As PatientRequisition
    Friend WithEvents Lab As PatientLab
    Friend WithEvents Insurance As Insurance
  Friend WithEvents objRefreshReferralTimer As System.Windows.Forms.Timer
    Friend WithEvents Referral As PatientReferral
  Friend WithEvents imlTabControl As System.Windows.Forms.ImageList
    Friend WithEvents Attachment As PatientAttachment
    Friend WithEvents objRefreshAttachmentTimer As System.Windows.Forms.Timer
  Friend WithEvents objRefreshProgressTimer As System.Windows.Forms.Timer
    Friend WithEvents tabBill As System.Windows.Forms.TabPage
    Friend WithEvents Bill As PatientBill
    Friend WithEvents objRefreshBillTimer As System.Windows.Forms.Timer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Patient))
    Me.tabControl = New System.Windows.Forms.TabControl
    Me.tabDemographic = New System.Windows.Forms.TabPage
    Me.Demographic = New PelreNex.PatientDemographic
    Me.tabContact = New System.Windows.Forms.TabPage
    Me.Contact = New PelreNex.Contact
    Me.tabInsurance = New System.Windows.Forms.TabPage
    Me.Insurance = New PelreNex.Insurance
    Me.tabAppointment = New System.Windows.Forms.TabPage
    Me.Appointment = New PelreNex.PatientAppointment
    Me.tabBill = New System.Windows.Forms.TabPage
    Me.Bill = New PelreNex.PatientBill
    Me.tabEncounter = New System.Windows.Forms.TabPage
    Me.Encounter = New PelreNex.PatientEncounter
    Me.tabProblem = New System.Windows.Forms.TabPage
    Me.Problem = New PelreNex.Problem
    Me.tabRx = New System.Windows.Forms.TabPage
    Me.Rx = New PelreNex.PatientRx
    Me.tabRequisition = New System.Windows.Forms.TabPage
    Me.Requisition = New PelreNex.PatientRequisition
    Me.tabLab = New System.Windows.Forms.TabPage
    Me.Lab = New PelreNex.PatientLab
    Me.tabImmunization = New System.Windows.Forms.TabPage
    Me.Immunization = New PelreNex.Immunization
    Me.tabAllergy = New System.Windows.Forms.TabPage
    Me.Allergy = New PelreNex.Allergy
    Me.tabRisk = New System.Windows.Forms.TabPage
    Me.Risk = New PelreNex.Risk
    Me.tabAlert = New System.Windows.Forms.TabPage
    Me.Alert = New PelreNex.Alert
    Me.tabFamily = New System.Windows.Forms.TabPage
    Me.Family = New PelreNex.Family
    Me.tabRecall = New System.Windows.Forms.TabPage
    Me.Recall = New PelreNex.Recall
    Me.tabTask = New System.Windows.Forms.TabPage
    Me.Task = New PelreNex.PatientTask
    Me.tabReferral = New System.Windows.Forms.TabPage
    Me.Referral = New PelreNex.PatientReferral
    Me.tabAttachment = New System.Windows.Forms.TabPage
    Me.Attachment = New PelreNex.PatientAttachment
    Me.tabProfile = New System.Windows.Forms.TabPage
    Me.Profile = New PelreNex.Profile
    Me.tabProgress = New System.Windows.Forms.TabPage
    Me.Progress = New PelreNex.Progress
    Me.tabOmdCds = New System.Windows.Forms.TabPage
    Me.OmdCds = New PelreNex.PatientOmdCds
    Me.imlTabControl = New System.Windows.Forms.ImageList(Me.components)
    Me.lblMain = New System.Windows.Forms.Label
    Me.objRefreshProblemTimer = New System.Windows.Forms.Timer(Me.components)
    Me.objRefreshAppointmentTimer = New System.Windows.Forms.Timer(Me.components)
    Me.objRefreshEncounterTimer = New System.Windows.Forms.Timer(Me.components)
    Me.objRefreshRxTimer = New System.Windows.Forms.Timer(Me.components)
    Me.objRefreshRequisitionTimer = New System.Windows.Forms.Timer(Me.components)
    Me.objRefreshLabTimer = New System.Windows.Forms.Timer(Me.components)
    Me.objRefreshTaskTimer = New System.Windows.Forms.Timer(Me.components)
    Me.objRefreshReferralTimer = New System.Windows.Forms.Timer(Me.components)
    Me.objRefreshAttachmentTimer = New System.Windows.Forms.Timer(Me.components)
    Me.objRefreshProgressTimer = New System.Windows.Forms.Timer(Me.components)
    Me.objRefreshBillTimer = New System.Windows.Forms.Timer(Me.components)
    Me.tabControl.SuspendLayout()
    Me.tabDemographic.SuspendLayout()
    Me.tabContact.SuspendLayout()
    Me.tabInsurance.SuspendLayout()
    Me.tabAppointment.SuspendLayout()
    Me.tabBill.SuspendLayout()
    Me.tabEncounter.SuspendLayout()
    Me.tabProblem.SuspendLayout()
    Me.tabRx.SuspendLayout()
    Me.tabRequisition.SuspendLayout()
    Me.tabLab.SuspendLayout()
    Me.tabImmunization.SuspendLayout()
    Me.tabAllergy.SuspendLayout()
    Me.tabRisk.SuspendLayout()
    Me.tabAlert.SuspendLayout()
    Me.tabFamily.SuspendLayout()
    Me.tabRecall.SuspendLayout()
    Me.tabTask.SuspendLayout()
    Me.tabReferral.SuspendLayout()
    Me.tabAttachment.SuspendLayout()
    Me.tabProfile.SuspendLayout()
    Me.tabProgress.SuspendLayout()
    Me.tabOmdCds.SuspendLayout()
    Me.SuspendLayout()
    '
    'tabControl
    '
    Me.tabControl.Controls.Add(Me.tabDemographic)
    Me.tabControl.Controls.Add(Me.tabContact)
    Me.tabControl.Controls.Add(Me.tabInsurance)
    Me.tabControl.Controls.Add(Me.tabAppointment)
    Me.tabControl.Controls.Add(Me.tabBill)
    Me.tabControl.Controls.Add(Me.tabEncounter)
    Me.tabControl.Controls.Add(Me.tabProblem)
    Me.tabControl.Controls.Add(Me.tabRx)
    Me.tabControl.Controls.Add(Me.tabRequisition)
    Me.tabControl.Controls.Add(Me.tabLab)
    Me.tabControl.Controls.Add(Me.tabImmunization)
    Me.tabControl.Controls.Add(Me.tabAllergy)
    Me.tabControl.Controls.Add(Me.tabRisk)
    Me.tabControl.Controls.Add(Me.tabAlert)
    Me.tabControl.Controls.Add(Me.tabFamily)
    Me.tabControl.Controls.Add(Me.tabRecall)
    Me.tabControl.Controls.Add(Me.tabTask)
    Me.tabControl.Controls.Add(Me.tabReferral)
    Me.tabControl.Controls.Add(Me.tabAttachment)
    Me.tabControl.Controls.Add(Me.tabProfile)
    Me.tabControl.Controls.Add(Me.tabProgress)
    Me.tabControl.Controls.Add(Me.tabOmdCds)
    Me.tabControl.ImageList = Me.imlTabControl
    Me.tabControl.Location = New System.Drawing.Point(0, 22)
    Me.tabControl.Multiline = True
    Me.tabControl.Name = "tabControl"
    Me.tabControl.SelectedIndex = 0
    Me.tabControl.Size = New System.Drawing.Size(679, 524)
    Me.tabControl.TabIndex = 0
    '
    'tabDemographic
    '
    Me.tabDemographic.BackColor = System.Drawing.SystemColors.Control
    Me.tabDemographic.Controls.Add(Me.Demographic)
    Me.tabDemographic.Location = New System.Drawing.Point(4, 40)
    Me.tabDemographic.Name = "tabDemographic"
    Me.tabDemographic.Size = New System.Drawing.Size(671, 480)
    Me.tabDemographic.TabIndex = 0
    Me.tabDemographic.Text = "Demographic"
    '
    'Demographic
    '
    Me.Demographic.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Demographic.Location = New System.Drawing.Point(0, 0)
    Me.Demographic.Name = "Demographic"
    Me.Demographic.ReReplicate = False
    Me.Demographic.Size = New System.Drawing.Size(671, 480)
    Me.Demographic.TabIndex = 0
    '
    'tabContact
    '
    Me.tabContact.Controls.Add(Me.Contact)
    Me.tabContact.ImageIndex = 0
    Me.tabContact.Location = New System.Drawing.Point(4, 40)
    Me.tabContact.Name = "tabContact"
    Me.tabContact.Size = New System.Drawing.Size(671, 480)
    Me.tabContact.TabIndex = 16
    Me.tabContact.Text = "Contact"
    '
    'Contact
    '
    Me.Contact.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Contact.Location = New System.Drawing.Point(0, 0)
    Me.Contact.Name = "Contact"
    Me.Contact.Size = New System.Drawing.Size(671, 480)
    Me.Contact.TabIndex = 0
    '
    'tabInsurance
    '
    Me.tabInsurance.Controls.Add(Me.Insurance)
    Me.tabInsurance.ImageIndex = 0
    Me.tabInsurance.Location = New System.Drawing.Point(4, 40)
    Me.tabInsurance.Name = "tabInsurance"
    Me.tabInsurance.Size = New System.Drawing.Size(671, 480)
    Me.tabInsurance.TabIndex = 17
    Me.tabInsurance.Text = "Insurance"
    '
    'Insurance
    '
    Me.Insurance.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Insurance.Location = New System.Drawing.Point(0, 0)
    Me.Insurance.Name = "Insurance"
    Me.Insurance.Size = New System.Drawing.Size(671, 480)
    Me.Insurance.TabIndex = 0
    '
    'tabAppointment
    '
    Me.tabAppointment.Controls.Add(Me.Appointment)
    Me.tabAppointment.ImageIndex = 0
    Me.tabAppointment.Location = New System.Drawing.Point(4, 40)
    Me.tabAppointment.Name = "tabAppointment"
    Me.tabAppointment.Size = New System.Drawing.Size(671, 480)
    Me.tabAppointment.TabIndex = 1
    Me.tabAppointment.Text = "Appt."
    '
    'Appointment
    '
    Me.Appointment.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Appointment.Location = New System.Drawing.Point(0, 0)
    Me.Appointment.Name = "Appointment"
    Me.Appointment.Size = New System.Drawing.Size(671, 480)
    Me.Appointment.TabIndex = 0
    '
    'tabBill
    '
    Me.tabBill.Controls.Add(Me.Bill)
    Me.tabBill.ImageIndex = 0
    Me.tabBill.Location = New System.Drawing.Point(4, 40)
    Me.tabBill.Name = "tabBill"
    Me.tabBill.Size = New System.Drawing.Size(671, 480)
    Me.tabBill.TabIndex = 21
    Me.tabBill.Text = "Bill"
    '
    'Bill
    '
    Me.Bill.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Bill.Location = New System.Drawing.Point(0, 0)
    Me.Bill.Name = "Bill"
    Me.Bill.Size = New System.Drawing.Size(671, 480)
    Me.Bill.TabIndex = 0
    '
    'tabEncounter
    '
    Me.tabEncounter.Controls.Add(Me.Encounter)
    Me.tabEncounter.ImageIndex = 0
    Me.tabEncounter.Location = New System.Drawing.Point(4, 40)
    Me.tabEncounter.Name = "tabEncounter"
    Me.tabEncounter.Size = New System.Drawing.Size(671, 480)
    Me.tabEncounter.TabIndex = 14
    Me.tabEncounter.Text = "Encounter"
    '
    'Encounter
    '
    Me.Encounter.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Encounter.Location = New System.Drawing.Point(0, 0)
    Me.Encounter.Name = "Encounter"
    Me.Encounter.Size = New System.Drawing.Size(671, 480)
    Me.Encounter.TabIndex = 0
    '
    'tabProblem
    '
    Me.tabProblem.Controls.Add(Me.Problem)
    Me.tabProblem.ImageIndex = 0
    Me.tabProblem.Location = New System.Drawing.Point(4, 40)
    Me.tabProblem.Name = "tabProblem"
    Me.tabProblem.Size = New System.Drawing.Size(671, 480)
    Me.tabProblem.TabIndex = 2
    Me.tabProblem.Text = "Problem"
    '
    'Problem
    '
    Me.Problem.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Problem.Location = New System.Drawing.Point(0, 0)
    Me.Problem.Name = "Problem"
    Me.Problem.Size = New System.Drawing.Size(671, 480)
    Me.Problem.TabIndex = 0
    '
    'tabRx
    '
    Me.tabRx.Controls.Add(Me.Rx)
    Me.tabRx.ImageIndex = 0
    Me.tabRx.Location = New System.Drawing.Point(4, 40)
    Me.tabRx.Name = "tabRx"
    Me.tabRx.Size = New System.Drawing.Size(671, 480)
    Me.tabRx.TabIndex = 5
    Me.tabRx.Text = "Rx"
    '
    'Rx
    '
    Me.Rx.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Rx.Location = New System.Drawing.Point(0, 0)
    Me.Rx.Name = "Rx"
    Me.Rx.Size = New System.Drawing.Size(671, 480)
    Me.Rx.TabIndex = 0
    '
    'tabRequisition
    '
    Me.tabRequisition.Controls.Add(Me.Requisition)
    Me.tabRequisition.ImageIndex = 0
    Me.tabRequisition.Location = New System.Drawing.Point(4, 40)
    Me.tabRequisition.Name = "tabRequisition"
    Me.tabRequisition.Size = New System.Drawing.Size(671, 480)
    Me.tabRequisition.TabIndex = 6
    Me.tabRequisition.Text = "Requisition"
    '
    'Requisition
    '
    Me.Requisition.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Requisition.Location = New System.Drawing.Point(0, 0)
    Me.Requisition.Name = "Requisition"
    Me.Requisition.Size = New System.Drawing.Size(671, 480)
    Me.Requisition.TabIndex = 0
    '
    'tabLab
    '
    Me.tabLab.Controls.Add(Me.Lab)
    Me.tabLab.ImageIndex = 0
    Me.tabLab.Location = New System.Drawing.Point(4, 40)
    Me.tabLab.Name = "tabLab"
    Me.tabLab.Size = New System.Drawing.Size(671, 480)
    Me.tabLab.TabIndex = 7
    Me.tabLab.Text = "Lab"
    '
    'Lab
    '
    Me.Lab.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Lab.Location = New System.Drawing.Point(0, 0)
    Me.Lab.Name = "Lab"
    Me.Lab.Size = New System.Drawing.Size(671, 480)
    Me.Lab.TabIndex = 0
    '
    'tabImmunization
    '
    Me.tabImmunization.Controls.Add(Me.Immunization)
    Me.tabImmunization.ImageIndex = 0
    Me.tabImmunization.Location = New System.Drawing.Point(4, 40)
    Me.tabImmunization.Name = "tabImmunization"
    Me.tabImmunization.Size = New System.Drawing.Size(671, 480)
    Me.tabImmunization.TabIndex = 4
    Me.tabImmunization.Text = "Imm."
    '
    'Immunization
    '
    Me.Immunization.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Immunization.Location = New System.Drawing.Point(0, 0)
    Me.Immunization.Name = "Immunization"
    Me.Immunization.Size = New System.Drawing.Size(671, 480)
    Me.Immunization.TabIndex = 0
    '
    'tabAllergy
    '
    Me.tabAllergy.Controls.Add(Me.Allergy)
    Me.tabAllergy.ImageIndex = 0
    Me.tabAllergy.Location = New System.Drawing.Point(4, 40)
    Me.tabAllergy.Name = "tabAllergy"
    Me.tabAllergy.Size = New System.Drawing.Size(671, 480)
    Me.tabAllergy.TabIndex = 8
    Me.tabAllergy.Text = "Allergy"
    '
    'Allergy
    '
    Me.Allergy.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Allergy.Location = New System.Drawing.Point(0, 0)
    Me.Allergy.Name = "Allergy"
    Me.Allergy.Size = New System.Drawing.Size(671, 480)
    Me.Allergy.TabIndex = 0
    '
    'tabRisk
    '
    Me.tabRisk.Controls.Add(Me.Risk)
    Me.tabRisk.ImageIndex = 0
    Me.tabRisk.Location = New System.Drawing.Point(4, 40)
    Me.tabRisk.Name = "tabRisk"
    Me.tabRisk.Size = New System.Drawing.Size(671, 480)
    Me.tabRisk.TabIndex = 9
    Me.tabRisk.Text = "Risk"
    '
    'Risk
    '
    Me.Risk.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Risk.Location = New System.Drawing.Point(0, 0)
    Me.Risk.Name = "Risk"
    Me.Risk.Size = New System.Drawing.Size(671, 480)
    Me.Risk.TabIndex = 0
    '
    'tabAlert
    '
    Me.tabAlert.Controls.Add(Me.Alert)
    Me.tabAlert.ImageIndex = 0
    Me.tabAlert.Location = New System.Drawing.Point(4, 40)
    Me.tabAlert.Name = "tabAlert"
    Me.tabAlert.Size = New System.Drawing.Size(671, 480)
    Me.tabAlert.TabIndex = 10
    Me.tabAlert.Text = "Alert"
    '
    'Alert
    '
    Me.Alert.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Alert.Location = New System.Drawing.Point(0, 0)
    Me.Alert.Name = "Alert"
    Me.Alert.Size = New System.Drawing.Size(671, 480)
    Me.Alert.TabIndex = 0
    '
    'tabFamily
    '
    Me.tabFamily.Controls.Add(Me.Family)
    Me.tabFamily.ImageIndex = 0
    Me.tabFamily.Location = New System.Drawing.Point(4, 40)
    Me.tabFamily.Name = "tabFamily"
    Me.tabFamily.Size = New System.Drawing.Size(671, 480)
    Me.tabFamily.TabIndex = 11
    Me.tabFamily.Text = "Family"
    '
    'Family
    '
    Me.Family.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Family.Location = New System.Drawing.Point(0, 0)
    Me.Family.Name = "Family"
    Me.Family.Size = New System.Drawing.Size(671, 480)
    Me.Family.TabIndex = 0
    '
    'tabRecall
    '
    Me.tabRecall.Controls.Add(Me.Recall)
    Me.tabRecall.ImageIndex = 0
    Me.tabRecall.Location = New System.Drawing.Point(4, 40)
    Me.tabRecall.Name = "tabRecall"
    Me.tabRecall.Size = New System.Drawing.Size(671, 480)
    Me.tabRecall.TabIndex = 12
    Me.tabRecall.Text = "Recall"
    '
    'Recall
    '
    Me.Recall.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Recall.Location = New System.Drawing.Point(0, 0)
    Me.Recall.Name = "Recall"
    Me.Recall.Size = New System.Drawing.Size(671, 480)
    Me.Recall.TabIndex = 0
    '
    'tabTask
    '
    Me.tabTask.Controls.Add(Me.Task)
    Me.tabTask.ImageIndex = 0
    Me.tabTask.Location = New System.Drawing.Point(4, 40)
    Me.tabTask.Name = "tabTask"
    Me.tabTask.Size = New System.Drawing.Size(671, 480)
    Me.tabTask.TabIndex = 13
    Me.tabTask.Text = "Task"
    '
    'Task
    '
    Me.Task.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Task.Location = New System.Drawing.Point(0, 0)
    Me.Task.Name = "Task"
    Me.Task.Size = New System.Drawing.Size(671, 480)
    Me.Task.TabIndex = 0
    '
    'tabReferral
    '
    Me.tabReferral.Controls.Add(Me.Referral)
    Me.tabReferral.ImageIndex = 0
    Me.tabReferral.Location = New System.Drawing.Point(4, 40)
    Me.tabReferral.Name = "tabReferral"
    Me.tabReferral.Size = New System.Drawing.Size(671, 480)
    Me.tabReferral.TabIndex = 15
    Me.tabReferral.Text = "Ref."
    '
    'Referral
    '
    Me.Referral.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Referral.Location = New System.Drawing.Point(0, 0)
    Me.Referral.Name = "Referral"
    Me.Referral.Size = New System.Drawing.Size(671, 480)
    Me.Referral.TabIndex = 0
    '
    'tabAttachment
    '
    Me.tabAttachment.Controls.Add(Me.Attachment)
    Me.tabAttachment.ImageIndex = 0
    Me.tabAttachment.Location = New System.Drawing.Point(4, 40)
    Me.tabAttachment.Name = "tabAttachment"
    Me.tabAttachment.Size = New System.Drawing.Size(671, 480)
    Me.tabAttachment.TabIndex = 18
    Me.tabAttachment.Text = "Attach."
    '
    'Attachment
    '
    Me.Attachment.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Attachment.Location = New System.Drawing.Point(0, 0)
    Me.Attachment.Name = "Attachment"
    Me.Attachment.Size = New System.Drawing.Size(671, 480)
    Me.Attachment.TabIndex = 0
    '
    'tabProfile
    '
    Me.tabProfile.Controls.Add(Me.Profile)
    Me.tabProfile.ImageIndex = 0
    Me.tabProfile.Location = New System.Drawing.Point(4, 40)
    Me.tabProfile.Name = "tabProfile"
    Me.tabProfile.Size = New System.Drawing.Size(671, 480)
    Me.tabProfile.TabIndex = 19
    Me.tabProfile.Text = "CPP"
    '
    'Profile
    '
    Me.Profile.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Profile.Location = New System.Drawing.Point(0, 0)
    Me.Profile.Name = "Profile"
    Me.Profile.Size = New System.Drawing.Size(671, 480)
    Me.Profile.TabIndex = 0
    '
    'tabProgress
    '
    Me.tabProgress.Controls.Add(Me.Progress)
    Me.tabProgress.ImageIndex = 0
    Me.tabProgress.Location = New System.Drawing.Point(4, 40)
    Me.tabProgress.Name = "tabProgress"
    Me.tabProgress.Size = New System.Drawing.Size(671, 480)
    Me.tabProgress.TabIndex = 20
    Me.tabProgress.Text = "Prog."
    '
    'Progress
    '
    Me.Progress.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Progress.Location = New System.Drawing.Point(0, 0)
    Me.Progress.Name = "Progress"
    Me.Progress.Size = New System.Drawing.Size(671, 480)
    Me.Progress.TabIndex = 0
    '
    'tabOmdCds
    '
    Me.tabOmdCds.Controls.Add(Me.OmdCds)
    Me.tabOmdCds.ImageIndex = 0
    Me.tabOmdCds.Location = New System.Drawing.Point(4, 40)
    Me.tabOmdCds.Name = "tabOmdCds"
    Me.tabOmdCds.Size = New System.Drawing.Size(671, 480)
    Me.tabOmdCds.TabIndex = 21
    Me.tabOmdCds.Text = "Import"
    '
    'OmdCds
    '
    Me.OmdCds.Dock = System.Windows.Forms.DockStyle.Fill
    Me.OmdCds.Location = New System.Drawing.Point(0, 0)
    Me.OmdCds.Name = "OmdCds"
    Me.OmdCds.Size = New System.Drawing.Size(671, 480)
    Me.OmdCds.TabIndex = 0
    '
    'imlTabControl
    '
    Me.imlTabControl.ImageStream = CType(resources.GetObject("imlTabControl.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.imlTabControl.TransparentColor = System.Drawing.Color.Transparent
    Me.imlTabControl.Images.SetKeyName(0, "")
    Me.imlTabControl.Images.SetKeyName(1, "CdsActiveInfo.bmp")
    Me.imlTabControl.Images.SetKeyName(2, "")
    '
    'lblMain
    '
    Me.lblMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblMain.Dock = System.Windows.Forms.DockStyle.Top
    Me.lblMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblMain.Location = New System.Drawing.Point(0, 0)
    Me.lblMain.Name = "lblMain"
    Me.lblMain.Size = New System.Drawing.Size(652, 20)
    Me.lblMain.TabIndex = 1
    Me.lblMain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'objRefreshProblemTimer
    '
    Me.objRefreshProblemTimer.Interval = 1
    '
    'objRefreshAppointmentTimer
    '
    Me.objRefreshAppointmentTimer.Interval = 1
    '
    'objRefreshEncounterTimer
    '
    Me.objRefreshEncounterTimer.Interval = 1
    '
    'objRefreshRxTimer
    '
    Me.objRefreshRxTimer.Interval = 1
    '
    'objRefreshRequisitionTimer
    '
    Me.objRefreshRequisitionTimer.Interval = 1
    '
    'objRefreshLabTimer
    '
    Me.objRefreshLabTimer.Interval = 1
    '
    'objRefreshTaskTimer
    '
    Me.objRefreshTaskTimer.Interval = 1
    '
    'objRefreshReferralTimer
    '
    Me.objRefreshReferralTimer.Interval = 1
    '
    'objRefreshAttachmentTimer
    '
    Me.objRefreshAttachmentTimer.Interval = 1
    '
    'objRefreshProgressTimer
    '
    Me.objRefreshProgressTimer.Interval = 1
    '
    'objRefreshBillTimer
    '
    Me.objRefreshBillTimer.Interval = 1
    '
    'Patient
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(652, 504)
    Me.Controls.Add(Me.lblMain)
    Me.Controls.Add(Me.tabControl)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "Patient"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.Text = "Patient"
    Me.tabControl.ResumeLayout(False)
    Me.tabDemographic.ResumeLayout(False)
    Me.tabContact.ResumeLayout(False)
    Me.tabInsurance.ResumeLayout(False)
    Me.tabAppointment.ResumeLayout(False)
    Me.tabBill.ResumeLayout(False)
    Me.tabEncounter.ResumeLayout(False)
    Me.tabProblem.ResumeLayout(False)
    Me.tabRx.ResumeLayout(False)
    Me.tabRequisition.ResumeLayout(False)
    Me.tabLab.ResumeLayout(False)
    Me.tabImmunization.ResumeLayout(False)
    Me.tabAllergy.ResumeLayout(False)
    Me.tabRisk.ResumeLayout(False)
    Me.tabAlert.ResumeLayout(False)
    Me.tabFamily.ResumeLayout(False)
    Me.tabRecall.ResumeLayout(False)
    Me.tabTask.ResumeLayout(False)
    Me.tabReferral.ResumeLayout(False)
    Me.tabAttachment.ResumeLayout(False)
    Me.tabProfile.ResumeLayout(False)
    Me.tabProgress.ResumeLayout(False)
    Me.tabOmdCds.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
