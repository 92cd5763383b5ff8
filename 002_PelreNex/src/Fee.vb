''' <summary>
''' Edit form for one fee row of a billing code; DataSetSub fills the controls and LoadDataSetSub
''' writes them back.
''' </summary>
Public Class Fee

    Inherits Code

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides WriteOnly Property DataSetSub() As DataSet
        Set(ByVal value As DataSet)
            ' Clear every field first so a data set without fee rows shows blanks, not the
            ' previous code's values.
            amtGeneral.Value = 0
            amtSpeciality.Value = 0
            amtTechnical.Value = 0
            amtProfessional.Value = 0
            amtPrivate.Value = 0
            amtGeneralOld.Value = 0
            amtSpecialityOld.Value = 0
            amtTechnicalOld.Value = 0
            amtProfessionalOld.Value = 0
            chkDiagnosis.Checked = False
            chkFacility.Checked = False
            chkAdmitted.Checked = False
            chkRefering.Checked = False
            txtBaseTechnical.Text = ""
            txtBaseProfessional.Text = ""
            amtPremium.Value = 0
            txtBaseTechnicalOld.Text = ""
            txtBaseProfessionalOld.Text = ""
            amtPremiumOld.Value = 0

            ' The cleared date matches the designer's default.
            dtpEffectiveDate.Value = #12/30/1899#


            txtCount.Text = ""
            txtPeriod.Text = ""
            txtStay.Text = ""
            txtMinYears.Text = ""
            txtMaxYears.Text = ""
            txtMaxDays.Text = ""
            txtSubstitute.Text = ""

            ' Quelldaten laden
            Dim objDs As HeroClass.FeeDataSet = value

            Dim namFee As HeroClass.FeeDataSet.Fee

            ' If several fee rows exist, the last row's values are the ones shown.
            For Each namFee In objDs.Fees
                ' Amount columns are not in screen order (General 1, Technical 2, Speciality 3,
                ' Private 4, Professional 5); keep this mapping identical to the save below.
                Me.amtGeneral.Value = namFee.Amt1
                Me.amtSpeciality.Value = namFee.Amt3
                Me.amtTechnical.Value = namFee.Amt2
                Me.amtProfessional.Value = namFee.Amt5
                Me.amtPrivate.Value = namFee.Amt4
                Me.amtGeneralOld.Value = namFee.Amt1Old
                Me.amtSpecialityOld.Value = namFee.Amt3Old
                Me.amtTechnicalOld.Value = namFee.Amt2Old
                Me.amtProfessionalOld.Value = namFee.Amt5Old
                Me.chkDiagnosis.Checked = namFee.RequireDiagnosis
                Me.chkFacility.Checked = namFee.RequireFacility
                Me.chkAdmitted.Checked = namFee.RequireAdmitted
                Me.chkRefering.Checked = namFee.RequireRefering
                ' BaseAssist appears as Base Technical and BaseAnesth as Base Professional, here
                ' and on save.
                Me.txtBaseTechnical.Text = namFee.BaseAssist
                Me.txtBaseProfessional.Text = namFee.BaseAnesth
                Me.amtPremium.Value = namFee.Premium
                Me.txtBaseTechnicalOld.Text = namFee.BaseAssistOld
                Me.txtBaseProfessionalOld.Text = namFee.BaseAnesthOld
                Me.amtPremiumOld.Value = namFee.PremiumOld

                Me.dtpEffectiveDate.Value = namFee.EffectiveDate

                Me.txtCount.Text = namFee.RestrictCount
                Me.txtPeriod.Text = namFee.RestrictPeriod
                Me.txtStay.Text = namFee.RestrictStay
                Me.txtMinYears.Text = namFee.RestrictMinYears
                Me.txtMaxYears.Text = namFee.RestrictMaxYears
                Me.txtMaxDays.Text = namFee.RestrictMaxDays
                Me.txtSubstitute.Text = namFee.Substitute

            Next

        End Set
    End Property

    Protected Overrides Sub LoadDataSetSub(ByVal objDataSet As System.Data.DataSet)
        Dim objDs As HeroClass.FeeDataSet = objDataSet

        Dim namFee As HeroClass.FeeDataSet.Fee
        ' Reuse the first fee row, or add one when the code has none yet, so saving always has a
        ' row to fill.
        If objDs.Fees.Count = 0 Then
            namFee = objDs.Fees.NewFee()
            objDs.Fees.AddFee(namFee)
        Else
            namFee = objDs.Fees(0)
        End If

        namFee.Amt1 = Me.amtGeneral.Value
        namFee.Amt3 = Me.amtSpeciality.Value
        namFee.Amt2 = Me.amtTechnical.Value
        namFee.Amt5 = Me.amtProfessional.Value
        namFee.Amt4 = Me.amtPrivate.Value
        namFee.Amt1Old = Me.amtGeneralOld.Value
        namFee.Amt3Old = Me.amtSpecialityOld.Value
        namFee.Amt2Old = Me.amtTechnicalOld.Value
        namFee.Amt5Old = Me.amtProfessionalOld.Value

        namFee.RequireDiagnosis = Me.chkDiagnosis.Checked
        namFee.RequireFacility = Me.chkFacility.Checked
        namFee.RequireAdmitted = Me.chkAdmitted.Checked
        namFee.RequireRefering = Me.chkRefering.Checked

        ' Prefixing "0" turns an empty box into 0; for example "12" becomes "012", which is 12.
        namFee.BaseAssist = CInt("0" & Me.txtBaseTechnical.Text)
        namFee.BaseAnesth = CInt("0" & Me.txtBaseProfessional.Text)
        namFee.Premium = Me.amtPremium.Value
        namFee.BaseAssistOld = CInt("0" & Me.txtBaseTechnicalOld.Text)
        namFee.BaseAnesthOld = CInt("0" & Me.txtBaseProfessionalOld.Text)
        namFee.PremiumOld = Me.amtPremiumOld.Value

        namFee.EffectiveDate = Me.dtpEffectiveDate.Value

        namFee.RestrictCount = CInt("0" & Me.txtCount.Text)
        namFee.RestrictPeriod = CInt("0" & Me.txtPeriod.Text)
        namFee.RestrictStay = CInt("0" & Me.txtStay.Text)
        namFee.RestrictMinYears = CInt("0" & Me.txtMinYears.Text)
        namFee.RestrictMaxYears = CInt("0" & Me.txtMaxYears.Text)
        namFee.RestrictMaxDays = CInt("0" & Me.txtMaxDays.Text)
        namFee.Substitute = Me.txtSubstitute.Text

        ' Links the fee to the first code row, so Codes must hold at least one row.
        CType(objDs.Codes(0), DataRow).SetParentRow(namFee)
    End Sub


    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBaseTechnical.KeyPress, txtBaseProfessional.KeyPress, txtCount.KeyPress, txtPeriod.KeyPress, txtStay.KeyPress, txtMinYears.KeyPress, txtMaxYears.KeyPress, txtMaxDays.KeyPress
        ' Chr(8) is backspace; every other key except the digits 0 to 9 is discarded.
        e.Handled = (Not e.KeyChar = Chr(8) And (e.KeyChar < "0" Or e.KeyChar > "9"))
    End Sub

    Private Sub GroupBox2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles grpMiscOld.Enter

    End Sub
End Class
