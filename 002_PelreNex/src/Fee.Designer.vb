Partial Class Fee
    Inherits PelreNex.Code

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
        Me.grpAmt = New System.Windows.Forms.GroupBox
        Me.lblCurrent = New System.Windows.Forms.Label
        Me.amtPrivate = New HeroControl.AmtEditor
        Me.amtProfessional = New HeroControl.AmtEditor
        Me.amtTechnical = New HeroControl.AmtEditor
        Me.amtSpeciality = New HeroControl.AmtEditor
        Me.lblPrivate = New System.Windows.Forms.Label
        Me.lblProfessional = New System.Windows.Forms.Label
        Me.lblTechnical = New System.Windows.Forms.Label
        Me.lblSpeciality = New System.Windows.Forms.Label
        Me.amtGeneral = New HeroControl.AmtEditor
        Me.lblGeneral = New System.Windows.Forms.Label
        Me.grpRequired = New System.Windows.Forms.GroupBox
        Me.chkRefering = New System.Windows.Forms.CheckBox
        Me.chkAdmitted = New System.Windows.Forms.CheckBox
        Me.chkFacility = New System.Windows.Forms.CheckBox
        Me.chkDiagnosis = New System.Windows.Forms.CheckBox
        Me.lblRequired = New System.Windows.Forms.Label
        Me.grpMisc = New System.Windows.Forms.GroupBox
        Me.amtPremium = New HeroControl.AmtEditor
        Me.lblPremium = New System.Windows.Forms.Label
        Me.txtBaseProfessional = New System.Windows.Forms.TextBox
        Me.txtBaseTechnical = New System.Windows.Forms.TextBox
        Me.lblBaseProfessional = New System.Windows.Forms.Label
        Me.lblBaseTechnical = New System.Windows.Forms.Label
        Me.grpRestrict = New System.Windows.Forms.GroupBox
        Me.txtStay = New System.Windows.Forms.TextBox
        Me.txtPeriod = New System.Windows.Forms.TextBox
        Me.txtCount = New System.Windows.Forms.TextBox
        Me.lblStay = New System.Windows.Forms.Label
        Me.lblPeriod = New System.Windows.Forms.Label
        Me.lblCount = New System.Windows.Forms.Label
        Me.lblRestrict = New System.Windows.Forms.Label
        Me.grpAge = New System.Windows.Forms.GroupBox
        Me.txtMaxDays = New System.Windows.Forms.TextBox
        Me.txtMaxYears = New System.Windows.Forms.TextBox
        Me.txtMinYears = New System.Windows.Forms.TextBox
        Me.lblMaxDays = New System.Windows.Forms.Label
        Me.lblMaxYears = New System.Windows.Forms.Label
        Me.lblMinYears = New System.Windows.Forms.Label
        Me.lblAge = New System.Windows.Forms.Label
        Me.grpSubstitute = New System.Windows.Forms.GroupBox
        Me.txtSubstitute = New System.Windows.Forms.TextBox
        Me.lblSubstitute = New System.Windows.Forms.Label
        Me.lblHistoric = New System.Windows.Forms.Label
        Me.amtProfessionalOld = New HeroControl.AmtEditor
        Me.amtTechnicalOld = New HeroControl.AmtEditor
        Me.amtSpecialityOld = New HeroControl.AmtEditor
        Me.lblProfessionalOld = New System.Windows.Forms.Label
        Me.lblTechnicalOld = New System.Windows.Forms.Label
        Me.lblSpecialityOld = New System.Windows.Forms.Label
        Me.amtGeneralOld = New HeroControl.AmtEditor
        Me.lblGeneralOld = New System.Windows.Forms.Label
        Me.grpAmtOld = New System.Windows.Forms.GroupBox
        Me.dtpEffectiveDate = New HeroControl.DatePicker
        Me.lblEffectiveDate = New System.Windows.Forms.Label
        Me.grpMiscOld = New System.Windows.Forms.GroupBox
        Me.amtPremiumOld = New HeroControl.AmtEditor
        Me.lblPremiumOld = New System.Windows.Forms.Label
        Me.txtBaseProfessionalOld = New System.Windows.Forms.TextBox
        Me.txtBaseTechnicalOld = New System.Windows.Forms.TextBox
        Me.lblBaseProfessionalOld = New System.Windows.Forms.Label
        Me.lblBaseTechnicalOld = New System.Windows.Forms.Label
        Me.grpAmt.SuspendLayout()
        Me.grpRequired.SuspendLayout()
        Me.grpMisc.SuspendLayout()
        Me.grpRestrict.SuspendLayout()
        Me.grpAge.SuspendLayout()
        Me.grpSubstitute.SuspendLayout()
        Me.grpAmtOld.SuspendLayout()
        Me.grpMiscOld.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpAmt
        '
        Me.grpAmt.Controls.Add(Me.lblCurrent)
        Me.grpAmt.Controls.Add(Me.amtPrivate)
        Me.grpAmt.Controls.Add(Me.amtProfessional)
        Me.grpAmt.Controls.Add(Me.amtTechnical)
        Me.grpAmt.Controls.Add(Me.amtSpeciality)
        Me.grpAmt.Controls.Add(Me.lblPrivate)
        Me.grpAmt.Controls.Add(Me.lblProfessional)
        Me.grpAmt.Controls.Add(Me.lblTechnical)
        Me.grpAmt.Controls.Add(Me.lblSpeciality)
        Me.grpAmt.Controls.Add(Me.amtGeneral)
        Me.grpAmt.Controls.Add(Me.lblGeneral)
        Me.grpAmt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpAmt.Location = New System.Drawing.Point(4, 95)
        Me.grpAmt.Name = "grpAmt"
        Me.grpAmt.Size = New System.Drawing.Size(141, 159)
        Me.grpAmt.TabIndex = 3
        Me.grpAmt.TabStop = False
        '
        'lblCurrent
        '
        Me.lblCurrent.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCurrent.Location = New System.Drawing.Point(13, 12)
        Me.lblCurrent.Name = "lblCurrent"
        Me.lblCurrent.Size = New System.Drawing.Size(115, 18)
        Me.lblCurrent.TabIndex = 10
        Me.lblCurrent.Text = "Current"
        Me.lblCurrent.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'amtPrivate
        '
        Me.amtPrivate.Location = New System.Drawing.Point(70, 132)
        Me.amtPrivate.Name = "amtPrivate"
        Me.amtPrivate.Size = New System.Drawing.Size(64, 20)
        Me.amtPrivate.TabIndex = 9
        Me.amtPrivate.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'amtProfessional
        '
        Me.amtProfessional.Location = New System.Drawing.Point(70, 107)
        Me.amtProfessional.Name = "amtProfessional"
        Me.amtProfessional.Size = New System.Drawing.Size(64, 20)
        Me.amtProfessional.TabIndex = 7
        Me.amtProfessional.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'amtTechnical
        '
        Me.amtTechnical.Location = New System.Drawing.Point(70, 83)
        Me.amtTechnical.Name = "amtTechnical"
        Me.amtTechnical.Size = New System.Drawing.Size(64, 20)
        Me.amtTechnical.TabIndex = 5
        Me.amtTechnical.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'amtSpeciality
        '
        Me.amtSpeciality.Location = New System.Drawing.Point(70, 59)
        Me.amtSpeciality.Name = "amtSpeciality"
        Me.amtSpeciality.Size = New System.Drawing.Size(64, 20)
        Me.amtSpeciality.TabIndex = 3
        Me.amtSpeciality.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'lblPrivate
        '
        Me.lblPrivate.Location = New System.Drawing.Point(6, 134)
        Me.lblPrivate.Name = "lblPrivate"
        Me.lblPrivate.Size = New System.Drawing.Size(49, 18)
        Me.lblPrivate.TabIndex = 8
        Me.lblPrivate.Text = "Private"
        '
        'lblProfessional
        '
        Me.lblProfessional.Location = New System.Drawing.Point(6, 110)
        Me.lblProfessional.Name = "lblProfessional"
        Me.lblProfessional.Size = New System.Drawing.Size(67, 16)
        Me.lblProfessional.TabIndex = 6
        Me.lblProfessional.Text = "Professional"
        '
        'lblTechnical
        '
        Me.lblTechnical.Location = New System.Drawing.Point(6, 85)
        Me.lblTechnical.Name = "lblTechnical"
        Me.lblTechnical.Size = New System.Drawing.Size(54, 15)
        Me.lblTechnical.TabIndex = 4
        Me.lblTechnical.Text = "Technical"
        '
        'lblSpeciality
        '
        Me.lblSpeciality.Location = New System.Drawing.Point(6, 61)
        Me.lblSpeciality.Name = "lblSpeciality"
        Me.lblSpeciality.Size = New System.Drawing.Size(53, 17)
        Me.lblSpeciality.TabIndex = 2
        Me.lblSpeciality.Text = "Speciality"
        '
        'amtGeneral
        '
        Me.amtGeneral.Location = New System.Drawing.Point(70, 35)
        Me.amtGeneral.Name = "amtGeneral"
        Me.amtGeneral.Size = New System.Drawing.Size(64, 20)
        Me.amtGeneral.TabIndex = 1
        Me.amtGeneral.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'lblGeneral
        '
        Me.lblGeneral.Location = New System.Drawing.Point(6, 37)
        Me.lblGeneral.Name = "lblGeneral"
        Me.lblGeneral.Size = New System.Drawing.Size(54, 18)
        Me.lblGeneral.TabIndex = 0
        Me.lblGeneral.Text = "General"
        '
        'grpRequired
        '
        Me.grpRequired.Controls.Add(Me.chkRefering)
        Me.grpRequired.Controls.Add(Me.chkAdmitted)
        Me.grpRequired.Controls.Add(Me.chkFacility)
        Me.grpRequired.Controls.Add(Me.chkDiagnosis)
        Me.grpRequired.Controls.Add(Me.lblRequired)
        Me.grpRequired.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpRequired.Location = New System.Drawing.Point(4, 448)
        Me.grpRequired.Name = "grpRequired"
        Me.grpRequired.Size = New System.Drawing.Size(141, 134)
        Me.grpRequired.TabIndex = 9
        Me.grpRequired.TabStop = False
        '
        'chkRefering
        '
        Me.chkRefering.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkRefering.Location = New System.Drawing.Point(10, 110)
        Me.chkRefering.Name = "chkRefering"
        Me.chkRefering.Size = New System.Drawing.Size(66, 17)
        Me.chkRefering.TabIndex = 4
        Me.chkRefering.Text = "Referring"
        '
        'chkAdmitted
        '
        Me.chkAdmitted.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAdmitted.Location = New System.Drawing.Point(10, 83)
        Me.chkAdmitted.Name = "chkAdmitted"
        Me.chkAdmitted.Size = New System.Drawing.Size(68, 21)
        Me.chkAdmitted.TabIndex = 3
        Me.chkAdmitted.Text = "Admitted"
        '
        'chkFacility
        '
        Me.chkFacility.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkFacility.Location = New System.Drawing.Point(10, 62)
        Me.chkFacility.Name = "chkFacility"
        Me.chkFacility.Size = New System.Drawing.Size(63, 16)
        Me.chkFacility.TabIndex = 2
        Me.chkFacility.Text = "Facility"
        '
        'chkDiagnosis
        '
        Me.chkDiagnosis.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkDiagnosis.Location = New System.Drawing.Point(10, 38)
        Me.chkDiagnosis.Name = "chkDiagnosis"
        Me.chkDiagnosis.Size = New System.Drawing.Size(74, 15)
        Me.chkDiagnosis.TabIndex = 1
        Me.chkDiagnosis.Text = "Diagnosis"
        '
        'lblRequired
        '
        Me.lblRequired.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRequired.Location = New System.Drawing.Point(13, 12)
        Me.lblRequired.Name = "lblRequired"
        Me.lblRequired.Size = New System.Drawing.Size(115, 18)
        Me.lblRequired.TabIndex = 0
        Me.lblRequired.Text = "Required"
        Me.lblRequired.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpMisc
        '
        Me.grpMisc.Controls.Add(Me.amtPremium)
        Me.grpMisc.Controls.Add(Me.lblPremium)
        Me.grpMisc.Controls.Add(Me.txtBaseProfessional)
        Me.grpMisc.Controls.Add(Me.txtBaseTechnical)
        Me.grpMisc.Controls.Add(Me.lblBaseProfessional)
        Me.grpMisc.Controls.Add(Me.lblBaseTechnical)
        Me.grpMisc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpMisc.Location = New System.Drawing.Point(4, 254)
        Me.grpMisc.Name = "grpMisc"
        Me.grpMisc.Size = New System.Drawing.Size(141, 86)
        Me.grpMisc.TabIndex = 5
        Me.grpMisc.TabStop = False
        '
        'amtPremium
        '
        Me.amtPremium.Location = New System.Drawing.Point(70, 59)
        Me.amtPremium.Name = "amtPremium"
        Me.amtPremium.Size = New System.Drawing.Size(64, 20)
        Me.amtPremium.TabIndex = 5
        Me.amtPremium.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'lblPremium
        '
        Me.lblPremium.Location = New System.Drawing.Point(6, 62)
        Me.lblPremium.Name = "lblPremium"
        Me.lblPremium.Size = New System.Drawing.Size(63, 13)
        Me.lblPremium.TabIndex = 4
        Me.lblPremium.Text = "Premium %"
        '
        'txtBaseProfessional
        '
        Me.txtBaseProfessional.Location = New System.Drawing.Point(113, 35)
        Me.txtBaseProfessional.MaxLength = 2
        Me.txtBaseProfessional.Name = "txtBaseProfessional"
        Me.txtBaseProfessional.Size = New System.Drawing.Size(21, 20)
        Me.txtBaseProfessional.TabIndex = 3
        Me.txtBaseProfessional.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtBaseTechnical
        '
        Me.txtBaseTechnical.Location = New System.Drawing.Point(113, 11)
        Me.txtBaseTechnical.MaxLength = 2
        Me.txtBaseTechnical.Name = "txtBaseTechnical"
        Me.txtBaseTechnical.Size = New System.Drawing.Size(21, 20)
        Me.txtBaseTechnical.TabIndex = 1
        Me.txtBaseTechnical.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblBaseProfessional
        '
        Me.lblBaseProfessional.Location = New System.Drawing.Point(6, 37)
        Me.lblBaseProfessional.Name = "lblBaseProfessional"
        Me.lblBaseProfessional.Size = New System.Drawing.Size(96, 13)
        Me.lblBaseProfessional.TabIndex = 3
        Me.lblBaseProfessional.Text = "Base Professional"
        '
        'lblBaseTechnical
        '
        Me.lblBaseTechnical.Location = New System.Drawing.Point(6, 14)
        Me.lblBaseTechnical.Name = "lblBaseTechnical"
        Me.lblBaseTechnical.Size = New System.Drawing.Size(85, 17)
        Me.lblBaseTechnical.TabIndex = 0
        Me.lblBaseTechnical.Text = "Base Technical"
        '
        'grpRestrict
        '
        Me.grpRestrict.Controls.Add(Me.txtStay)
        Me.grpRestrict.Controls.Add(Me.txtPeriod)
        Me.grpRestrict.Controls.Add(Me.txtCount)
        Me.grpRestrict.Controls.Add(Me.lblStay)
        Me.grpRestrict.Controls.Add(Me.lblPeriod)
        Me.grpRestrict.Controls.Add(Me.lblCount)
        Me.grpRestrict.Controls.Add(Me.lblRestrict)
        Me.grpRestrict.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpRestrict.Location = New System.Drawing.Point(4, 340)
        Me.grpRestrict.Name = "grpRestrict"
        Me.grpRestrict.Size = New System.Drawing.Size(141, 108)
        Me.grpRestrict.TabIndex = 7
        Me.grpRestrict.TabStop = False
        '
        'txtStay
        '
        Me.txtStay.Location = New System.Drawing.Point(107, 82)
        Me.txtStay.MaxLength = 3
        Me.txtStay.Name = "txtStay"
        Me.txtStay.Size = New System.Drawing.Size(27, 20)
        Me.txtStay.TabIndex = 6
        Me.txtStay.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPeriod
        '
        Me.txtPeriod.Location = New System.Drawing.Point(107, 58)
        Me.txtPeriod.MaxLength = 3
        Me.txtPeriod.Name = "txtPeriod"
        Me.txtPeriod.Size = New System.Drawing.Size(27, 20)
        Me.txtPeriod.TabIndex = 4
        Me.txtPeriod.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCount
        '
        Me.txtCount.Location = New System.Drawing.Point(107, 34)
        Me.txtCount.MaxLength = 3
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(27, 20)
        Me.txtCount.TabIndex = 2
        Me.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblStay
        '
        Me.lblStay.Location = New System.Drawing.Point(6, 84)
        Me.lblStay.Name = "lblStay"
        Me.lblStay.Size = New System.Drawing.Size(34, 12)
        Me.lblStay.TabIndex = 5
        Me.lblStay.Text = "Stay"
        '
        'lblPeriod
        '
        Me.lblPeriod.Location = New System.Drawing.Point(6, 62)
        Me.lblPeriod.Name = "lblPeriod"
        Me.lblPeriod.Size = New System.Drawing.Size(43, 16)
        Me.lblPeriod.TabIndex = 3
        Me.lblPeriod.Text = "Period"
        '
        'lblCount
        '
        Me.lblCount.Location = New System.Drawing.Point(6, 40)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(56, 19)
        Me.lblCount.TabIndex = 1
        Me.lblCount.Text = "Count"
        '
        'lblRestrict
        '
        Me.lblRestrict.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRestrict.Location = New System.Drawing.Point(14, 12)
        Me.lblRestrict.Name = "lblRestrict"
        Me.lblRestrict.Size = New System.Drawing.Size(114, 17)
        Me.lblRestrict.TabIndex = 0
        Me.lblRestrict.Text = "Restrict"
        Me.lblRestrict.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpAge
        '
        Me.grpAge.Controls.Add(Me.txtMaxDays)
        Me.grpAge.Controls.Add(Me.txtMaxYears)
        Me.grpAge.Controls.Add(Me.txtMinYears)
        Me.grpAge.Controls.Add(Me.lblMaxDays)
        Me.grpAge.Controls.Add(Me.lblMaxYears)
        Me.grpAge.Controls.Add(Me.lblMinYears)
        Me.grpAge.Controls.Add(Me.lblAge)
        Me.grpAge.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpAge.Location = New System.Drawing.Point(150, 340)
        Me.grpAge.Name = "grpAge"
        Me.grpAge.Size = New System.Drawing.Size(141, 108)
        Me.grpAge.TabIndex = 8
        Me.grpAge.TabStop = False
        '
        'txtMaxDays
        '
        Me.txtMaxDays.Location = New System.Drawing.Point(107, 82)
        Me.txtMaxDays.MaxLength = 3
        Me.txtMaxDays.Name = "txtMaxDays"
        Me.txtMaxDays.Size = New System.Drawing.Size(27, 20)
        Me.txtMaxDays.TabIndex = 6
        Me.txtMaxDays.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMaxYears
        '
        Me.txtMaxYears.Location = New System.Drawing.Point(107, 58)
        Me.txtMaxYears.MaxLength = 3
        Me.txtMaxYears.Name = "txtMaxYears"
        Me.txtMaxYears.Size = New System.Drawing.Size(27, 20)
        Me.txtMaxYears.TabIndex = 4
        Me.txtMaxYears.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMinYears
        '
        Me.txtMinYears.Location = New System.Drawing.Point(107, 34)
        Me.txtMinYears.MaxLength = 3
        Me.txtMinYears.Name = "txtMinYears"
        Me.txtMinYears.Size = New System.Drawing.Size(27, 20)
        Me.txtMinYears.TabIndex = 2
        Me.txtMinYears.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblMaxDays
        '
        Me.lblMaxDays.Location = New System.Drawing.Point(6, 84)
        Me.lblMaxDays.Name = "lblMaxDays"
        Me.lblMaxDays.Size = New System.Drawing.Size(67, 13)
        Me.lblMaxDays.TabIndex = 3
        Me.lblMaxDays.Text = "Max. Days"
        '
        'lblMaxYears
        '
        Me.lblMaxYears.Location = New System.Drawing.Point(6, 62)
        Me.lblMaxYears.Name = "lblMaxYears"
        Me.lblMaxYears.Size = New System.Drawing.Size(74, 16)
        Me.lblMaxYears.TabIndex = 3
        Me.lblMaxYears.Text = "Max. Years"
        '
        'lblMinYears
        '
        Me.lblMinYears.Location = New System.Drawing.Point(6, 40)
        Me.lblMinYears.Name = "lblMinYears"
        Me.lblMinYears.Size = New System.Drawing.Size(59, 23)
        Me.lblMinYears.TabIndex = 1
        Me.lblMinYears.Text = "Min. Years"
        '
        'lblAge
        '
        Me.lblAge.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAge.Location = New System.Drawing.Point(14, 12)
        Me.lblAge.Name = "lblAge"
        Me.lblAge.Size = New System.Drawing.Size(111, 17)
        Me.lblAge.TabIndex = 0
        Me.lblAge.Text = "Age"
        Me.lblAge.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpSubstitute
        '
        Me.grpSubstitute.Controls.Add(Me.txtSubstitute)
        Me.grpSubstitute.Controls.Add(Me.lblSubstitute)
        Me.grpSubstitute.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSubstitute.Location = New System.Drawing.Point(150, 448)
        Me.grpSubstitute.Name = "grpSubstitute"
        Me.grpSubstitute.Size = New System.Drawing.Size(141, 39)
        Me.grpSubstitute.TabIndex = 10
        Me.grpSubstitute.TabStop = False
        '
        'txtSubstitute
        '
        Me.txtSubstitute.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtSubstitute.Location = New System.Drawing.Point(95, 12)
        Me.txtSubstitute.MaxLength = 4
        Me.txtSubstitute.Name = "txtSubstitute"
        Me.txtSubstitute.Size = New System.Drawing.Size(39, 20)
        Me.txtSubstitute.TabIndex = 1
        '
        'lblSubstitute
        '
        Me.lblSubstitute.Location = New System.Drawing.Point(6, 14)
        Me.lblSubstitute.Name = "lblSubstitute"
        Me.lblSubstitute.Size = New System.Drawing.Size(65, 12)
        Me.lblSubstitute.TabIndex = 0
        Me.lblSubstitute.Text = "Substitute"
        '
        'lblHistoric
        '
        Me.lblHistoric.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblHistoric.Location = New System.Drawing.Point(13, 12)
        Me.lblHistoric.Name = "lblHistoric"
        Me.lblHistoric.Size = New System.Drawing.Size(115, 18)
        Me.lblHistoric.TabIndex = 10
        Me.lblHistoric.Text = "Historic"
        Me.lblHistoric.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'amtProfessionalOld
        '
        Me.amtProfessionalOld.Location = New System.Drawing.Point(70, 107)
        Me.amtProfessionalOld.Name = "amtProfessionalOld"
        Me.amtProfessionalOld.Size = New System.Drawing.Size(64, 20)
        Me.amtProfessionalOld.TabIndex = 7
        Me.amtProfessionalOld.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'amtTechnicalOld
        '
        Me.amtTechnicalOld.Location = New System.Drawing.Point(70, 83)
        Me.amtTechnicalOld.Name = "amtTechnicalOld"
        Me.amtTechnicalOld.Size = New System.Drawing.Size(64, 20)
        Me.amtTechnicalOld.TabIndex = 5
        Me.amtTechnicalOld.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'amtSpecialityOld
        '
        Me.amtSpecialityOld.Location = New System.Drawing.Point(70, 59)
        Me.amtSpecialityOld.Name = "amtSpecialityOld"
        Me.amtSpecialityOld.Size = New System.Drawing.Size(64, 20)
        Me.amtSpecialityOld.TabIndex = 3
        Me.amtSpecialityOld.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'lblProfessionalOld
        '
        Me.lblProfessionalOld.Location = New System.Drawing.Point(6, 110)
        Me.lblProfessionalOld.Name = "lblProfessionalOld"
        Me.lblProfessionalOld.Size = New System.Drawing.Size(67, 16)
        Me.lblProfessionalOld.TabIndex = 6
        Me.lblProfessionalOld.Text = "Professional"
        '
        'lblTechnicalOld
        '
        Me.lblTechnicalOld.Location = New System.Drawing.Point(6, 85)
        Me.lblTechnicalOld.Name = "lblTechnicalOld"
        Me.lblTechnicalOld.Size = New System.Drawing.Size(54, 15)
        Me.lblTechnicalOld.TabIndex = 4
        Me.lblTechnicalOld.Text = "Technical"
        '
        'lblSpecialityOld
        '
        Me.lblSpecialityOld.Location = New System.Drawing.Point(6, 61)
        Me.lblSpecialityOld.Name = "lblSpecialityOld"
        Me.lblSpecialityOld.Size = New System.Drawing.Size(53, 17)
        Me.lblSpecialityOld.TabIndex = 2
        Me.lblSpecialityOld.Text = "Speciality"
        '
        'amtGeneralOld
        '
        Me.amtGeneralOld.Location = New System.Drawing.Point(70, 35)
        Me.amtGeneralOld.Name = "amtGeneralOld"
        Me.amtGeneralOld.Size = New System.Drawing.Size(64, 20)
        Me.amtGeneralOld.TabIndex = 1
        Me.amtGeneralOld.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'lblGeneralOld
        '
        Me.lblGeneralOld.Location = New System.Drawing.Point(6, 37)
        Me.lblGeneralOld.Name = "lblGeneralOld"
        Me.lblGeneralOld.Size = New System.Drawing.Size(54, 18)
        Me.lblGeneralOld.TabIndex = 0
        Me.lblGeneralOld.Text = "General"
        '
        'grpAmtOld
        '
        Me.grpAmtOld.Controls.Add(Me.dtpEffectiveDate)
        Me.grpAmtOld.Controls.Add(Me.lblEffectiveDate)
        Me.grpAmtOld.Controls.Add(Me.lblHistoric)
        Me.grpAmtOld.Controls.Add(Me.amtProfessionalOld)
        Me.grpAmtOld.Controls.Add(Me.amtTechnicalOld)
        Me.grpAmtOld.Controls.Add(Me.amtSpecialityOld)
        Me.grpAmtOld.Controls.Add(Me.lblProfessionalOld)
        Me.grpAmtOld.Controls.Add(Me.lblTechnicalOld)
        Me.grpAmtOld.Controls.Add(Me.lblSpecialityOld)
        Me.grpAmtOld.Controls.Add(Me.amtGeneralOld)
        Me.grpAmtOld.Controls.Add(Me.lblGeneralOld)
        Me.grpAmtOld.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpAmtOld.Location = New System.Drawing.Point(150, 95)
        Me.grpAmtOld.Name = "grpAmtOld"
        Me.grpAmtOld.Size = New System.Drawing.Size(141, 159)
        Me.grpAmtOld.TabIndex = 4
        Me.grpAmtOld.TabStop = False
        '
        'dtpEffectiveDate
        '
        Me.dtpEffectiveDate.Location = New System.Drawing.Point(52, 132)
        Me.dtpEffectiveDate.Name = "dtpEffectiveDate"
        Me.dtpEffectiveDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpEffectiveDate.TabIndex = 12
        Me.dtpEffectiveDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        '
        'lblEffectiveDate
        '
        Me.lblEffectiveDate.Location = New System.Drawing.Point(7, 135)
        Me.lblEffectiveDate.Name = "lblEffectiveDate"
        Me.lblEffectiveDate.Size = New System.Drawing.Size(31, 18)
        Me.lblEffectiveDate.TabIndex = 11
        Me.lblEffectiveDate.Text = "Date"
        '
        'grpMiscOld
        '
        Me.grpMiscOld.Controls.Add(Me.amtPremiumOld)
        Me.grpMiscOld.Controls.Add(Me.lblPremiumOld)
        Me.grpMiscOld.Controls.Add(Me.txtBaseProfessionalOld)
        Me.grpMiscOld.Controls.Add(Me.txtBaseTechnicalOld)
        Me.grpMiscOld.Controls.Add(Me.lblBaseProfessionalOld)
        Me.grpMiscOld.Controls.Add(Me.lblBaseTechnicalOld)
        Me.grpMiscOld.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpMiscOld.Location = New System.Drawing.Point(150, 254)
        Me.grpMiscOld.Name = "grpMiscOld"
        Me.grpMiscOld.Size = New System.Drawing.Size(141, 86)
        Me.grpMiscOld.TabIndex = 6
        Me.grpMiscOld.TabStop = False
        '
        'amtPremiumOld
        '
        Me.amtPremiumOld.Location = New System.Drawing.Point(70, 59)
        Me.amtPremiumOld.Name = "amtPremiumOld"
        Me.amtPremiumOld.Size = New System.Drawing.Size(64, 20)
        Me.amtPremiumOld.TabIndex = 5
        Me.amtPremiumOld.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'lblPremiumOld
        '
        Me.lblPremiumOld.Location = New System.Drawing.Point(6, 62)
        Me.lblPremiumOld.Name = "lblPremiumOld"
        Me.lblPremiumOld.Size = New System.Drawing.Size(63, 13)
        Me.lblPremiumOld.TabIndex = 4
        Me.lblPremiumOld.Text = "Premium %"
        '
        'txtBaseProfessionalOld
        '
        Me.txtBaseProfessionalOld.Location = New System.Drawing.Point(113, 35)
        Me.txtBaseProfessionalOld.MaxLength = 2
        Me.txtBaseProfessionalOld.Name = "txtBaseProfessionalOld"
        Me.txtBaseProfessionalOld.Size = New System.Drawing.Size(21, 20)
        Me.txtBaseProfessionalOld.TabIndex = 3
        Me.txtBaseProfessionalOld.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtBaseTechnicalOld
        '
        Me.txtBaseTechnicalOld.Location = New System.Drawing.Point(113, 11)
        Me.txtBaseTechnicalOld.MaxLength = 2
        Me.txtBaseTechnicalOld.Name = "txtBaseTechnicalOld"
        Me.txtBaseTechnicalOld.Size = New System.Drawing.Size(21, 20)
        Me.txtBaseTechnicalOld.TabIndex = 1
        Me.txtBaseTechnicalOld.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblBaseProfessionalOld
        '
        Me.lblBaseProfessionalOld.Location = New System.Drawing.Point(6, 37)
        Me.lblBaseProfessionalOld.Name = "lblBaseProfessionalOld"
        Me.lblBaseProfessionalOld.Size = New System.Drawing.Size(96, 13)
        Me.lblBaseProfessionalOld.TabIndex = 3
        Me.lblBaseProfessionalOld.Text = "Base Professional"
        '
        'lblBaseTechnicalOld
        '
        Me.lblBaseTechnicalOld.Location = New System.Drawing.Point(6, 14)
        Me.lblBaseTechnicalOld.Name = "lblBaseTechnicalOld"
        Me.lblBaseTechnicalOld.Size = New System.Drawing.Size(85, 17)
        Me.lblBaseTechnicalOld.TabIndex = 0
        Me.lblBaseTechnicalOld.Text = "Base Technical"
        '
        'Fee
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(295, 587)
        Me.Controls.Add(Me.grpMiscOld)
        Me.Controls.Add(Me.grpAmtOld)
        Me.Controls.Add(Me.grpSubstitute)
        Me.Controls.Add(Me.grpAge)
        Me.Controls.Add(Me.grpRestrict)
        Me.Controls.Add(Me.grpMisc)
        Me.Controls.Add(Me.grpRequired)
        Me.Controls.Add(Me.grpAmt)
        Me.Name = "Fee"
        Me.Controls.SetChildIndex(Me.grpAmt, 0)
        Me.Controls.SetChildIndex(Me.grpRequired, 0)
        Me.Controls.SetChildIndex(Me.grpMisc, 0)
        Me.Controls.SetChildIndex(Me.grpRestrict, 0)
        Me.Controls.SetChildIndex(Me.grpAge, 0)
        Me.Controls.SetChildIndex(Me.grpSubstitute, 0)
        Me.Controls.SetChildIndex(Me.grpAmtOld, 0)
        Me.Controls.SetChildIndex(Me.grpMiscOld, 0)
        Me.grpAmt.ResumeLayout(False)
        Me.grpRequired.ResumeLayout(False)
        Me.grpMisc.ResumeLayout(False)
        Me.grpMisc.PerformLayout()
        Me.grpRestrict.ResumeLayout(False)
        Me.grpRestrict.PerformLayout()
        Me.grpAge.ResumeLayout(False)
        Me.grpAge.PerformLayout()
        Me.grpSubstitute.ResumeLayout(False)
        Me.grpSubstitute.PerformLayout()
        Me.grpAmtOld.ResumeLayout(False)
        Me.grpMiscOld.ResumeLayout(False)
        Me.grpMiscOld.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpAmt As System.Windows.Forms.GroupBox
    Friend WithEvents lblGeneral As System.Windows.Forms.Label
    Friend WithEvents amtGeneral As HeroControl.AmtEditor
    Friend WithEvents lblSpeciality As System.Windows.Forms.Label
    Friend WithEvents lblTechnical As System.Windows.Forms.Label
    Friend WithEvents lblProfessional As System.Windows.Forms.Label
    Friend WithEvents lblPrivate As System.Windows.Forms.Label
    Friend WithEvents amtSpeciality As HeroControl.AmtEditor
    Friend WithEvents amtTechnical As HeroControl.AmtEditor
    Friend WithEvents amtProfessional As HeroControl.AmtEditor
    Friend WithEvents amtPrivate As HeroControl.AmtEditor
    Friend WithEvents grpRequired As System.Windows.Forms.GroupBox
    Friend WithEvents lblRequired As System.Windows.Forms.Label
    Friend WithEvents chkDiagnosis As System.Windows.Forms.CheckBox
    Friend WithEvents chkFacility As System.Windows.Forms.CheckBox
    Friend WithEvents chkAdmitted As System.Windows.Forms.CheckBox
    Friend WithEvents chkRefering As System.Windows.Forms.CheckBox
    Friend WithEvents grpMisc As System.Windows.Forms.GroupBox
    Friend WithEvents lblBaseTechnical As System.Windows.Forms.Label
    Friend WithEvents lblBaseProfessional As System.Windows.Forms.Label
    Friend WithEvents txtBaseTechnical As System.Windows.Forms.TextBox
    Friend WithEvents txtBaseProfessional As System.Windows.Forms.TextBox
    Friend WithEvents lblPremium As System.Windows.Forms.Label
    Friend WithEvents amtPremium As HeroControl.AmtEditor
    Friend WithEvents grpRestrict As System.Windows.Forms.GroupBox
    Friend WithEvents lblRestrict As System.Windows.Forms.Label
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents lblPeriod As System.Windows.Forms.Label
    Friend WithEvents lblStay As System.Windows.Forms.Label
    Friend WithEvents txtCount As System.Windows.Forms.TextBox
    Friend WithEvents txtPeriod As System.Windows.Forms.TextBox
    Friend WithEvents txtStay As System.Windows.Forms.TextBox
    Friend WithEvents grpAge As System.Windows.Forms.GroupBox
    Friend WithEvents lblAge As System.Windows.Forms.Label
    Friend WithEvents lblMinYears As System.Windows.Forms.Label
    Friend WithEvents lblMaxYears As System.Windows.Forms.Label
    Friend WithEvents lblMaxDays As System.Windows.Forms.Label
    Friend WithEvents txtMinYears As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxYears As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxDays As System.Windows.Forms.TextBox
    Friend WithEvents grpSubstitute As System.Windows.Forms.GroupBox
    Friend WithEvents lblSubstitute As System.Windows.Forms.Label
    Friend WithEvents txtSubstitute As System.Windows.Forms.TextBox
    Friend WithEvents lblCurrent As System.Windows.Forms.Label
    Friend WithEvents lblHistoric As System.Windows.Forms.Label
    Friend WithEvents amtProfessionalOld As HeroControl.AmtEditor
    Friend WithEvents amtTechnicalOld As HeroControl.AmtEditor
    Friend WithEvents amtSpecialityOld As HeroControl.AmtEditor
    Friend WithEvents lblProfessionalOld As System.Windows.Forms.Label
    Friend WithEvents lblTechnicalOld As System.Windows.Forms.Label
    Friend WithEvents lblSpecialityOld As System.Windows.Forms.Label
    Friend WithEvents amtGeneralOld As HeroControl.AmtEditor
    Friend WithEvents lblGeneralOld As System.Windows.Forms.Label
    Friend WithEvents lblPremiumOld As System.Windows.Forms.Label
    Friend WithEvents txtBaseProfessionalOld As System.Windows.Forms.TextBox
    Friend WithEvents txtBaseTechnicalOld As System.Windows.Forms.TextBox
    Friend WithEvents lblBaseProfessionalOld As System.Windows.Forms.Label
    Friend WithEvents lblBaseTechnicalOld As System.Windows.Forms.Label
    Friend WithEvents grpAmtOld As System.Windows.Forms.GroupBox
    Friend WithEvents grpMiscOld As System.Windows.Forms.GroupBox
    Friend WithEvents amtPremiumOld As HeroControl.AmtEditor
    Friend WithEvents lblEffectiveDate As System.Windows.Forms.Label
    Friend WithEvents dtpEffectiveDate As HeroControl.DatePicker
End Class
