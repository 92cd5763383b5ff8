''' <summary>
''' Shows and edits one fee record from a typed fee dataset. The DataSetSub setter blanks every
''' editor, then copies the fields of the Fees rows into the controls. LoadDataSetSub does the
''' reverse: it writes the controls into the first Fees row, creating that row if the table is
''' empty, and then links the first Codes row to it. A shared KeyPress handler limits the integer
''' text boxes to digits and backspace, so the conversions on save normally see only numeric text.
''' </summary>
Public Class Fee

    Inherits Code

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides WriteOnly Property DataSetSub() As DataSet
        Set(ByVal value As DataSet)
            ' Every control is cleared first, so an empty Fees table leaves blank editors instead
            ' of values from the previously shown record.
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

            ' The picker is reset to this fixed date literal, and the loop below replaces it when
            ' a fee row exists.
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

            Dim objFee As HeroClass.FeeDataSet.Fee

            ' Each row overwrites the same controls, so with several rows the last one is what the
            ' user sees.
            For Each objFee In objDs.Fees
                ' The Amt numbers do not follow the control order: General=1, Technical=2,
                ' Speciality=3, Private=4, Professional=5. LoadDataSetSub uses the same mapping,
                ' so change both together.
                Me.amtGeneral.Value = objFee.Amt1
                Me.amtSpeciality.Value = objFee.Amt3
                Me.amtTechnical.Value = objFee.Amt2
                Me.amtProfessional.Value = objFee.Amt5
                Me.amtPrivate.Value = objFee.Amt4
                Me.amtGeneralOld.Value = objFee.Amt1Old
                Me.amtSpecialityOld.Value = objFee.Amt3Old
                Me.amtTechnicalOld.Value = objFee.Amt2Old
                Me.amtProfessionalOld.Value = objFee.Amt5Old
                Me.chkDiagnosis.Checked = objFee.RequireDiagnosis
                Me.chkFacility.Checked = objFee.RequireFacility
                Me.chkAdmitted.Checked = objFee.RequireAdmitted
                Me.chkRefering.Checked = objFee.RequireRefering
                Me.txtBaseTechnical.Text = objFee.BaseAssist
                Me.txtBaseProfessional.Text = objFee.BaseAnesth
                Me.amtPremium.Value = objFee.Premium
                Me.txtBaseTechnicalOld.Text = objFee.BaseAssistOld
                Me.txtBaseProfessionalOld.Text = objFee.BaseAnesthOld
                Me.amtPremiumOld.Value = objFee.PremiumOld

                Me.dtpEffectiveDate.Value = objFee.EffectiveDate

                Me.txtCount.Text = objFee.RestrictCount
                Me.txtPeriod.Text = objFee.RestrictPeriod
                Me.txtStay.Text = objFee.RestrictStay
                Me.txtMinYears.Text = objFee.RestrictMinYears
                Me.txtMaxYears.Text = objFee.RestrictMaxYears
                Me.txtMaxDays.Text = objFee.RestrictMaxDays
                Me.txtSubstitute.Text = objFee.Substitute

            Next

        End Set
    End Property

    Protected Overrides Sub LoadDataSetSub(ByVal objDataSet As System.Data.DataSet)
        Dim objDs As HeroClass.FeeDataSet = objDataSet

        Dim objFee As HeroClass.FeeDataSet.Fee
        ' When the table is empty, a new row is created and added, so the code below always has
        ' exactly one row to write into.
        If objDs.Fees.Count = 0 Then
            objFee = objDs.Fees.NewFee()
            objDs.Fees.AddFee(objFee)
        Else
            objFee = objDs.Fees(0)
        End If

        objFee.Amt1 = Me.amtGeneral.Value
        objFee.Amt3 = Me.amtSpeciality.Value
        objFee.Amt2 = Me.amtTechnical.Value
        objFee.Amt5 = Me.amtProfessional.Value
        objFee.Amt4 = Me.amtPrivate.Value
        objFee.Amt1Old = Me.amtGeneralOld.Value
        objFee.Amt3Old = Me.amtSpecialityOld.Value
        objFee.Amt2Old = Me.amtTechnicalOld.Value
        objFee.Amt5Old = Me.amtProfessionalOld.Value

        objFee.RequireDiagnosis = Me.chkDiagnosis.Checked
        objFee.RequireFacility = Me.chkFacility.Checked
        objFee.RequireAdmitted = Me.chkAdmitted.Checked
        objFee.RequireRefering = Me.chkRefering.Checked

        ' Prefixing "0" turns empty text into zero: "" becomes "0", which is 0, and "15" becomes
        ' "015", which is 15. Text that is not digits, or too long for an Integer, makes CInt
        ' throw.
        objFee.BaseAssist = CInt("0" & Me.txtBaseTechnical.Text)
        objFee.BaseAnesth = CInt("0" & Me.txtBaseProfessional.Text)
        objFee.Premium = Me.amtPremium.Value
        objFee.BaseAssistOld = CInt("0" & Me.txtBaseTechnicalOld.Text)
        objFee.BaseAnesthOld = CInt("0" & Me.txtBaseProfessionalOld.Text)
        objFee.PremiumOld = Me.amtPremiumOld.Value

        objFee.EffectiveDate = Me.dtpEffectiveDate.Value

        objFee.RestrictCount = CInt("0" & Me.txtCount.Text)
        objFee.RestrictPeriod = CInt("0" & Me.txtPeriod.Text)
        objFee.RestrictStay = CInt("0" & Me.txtStay.Text)
        objFee.RestrictMinYears = CInt("0" & Me.txtMinYears.Text)
        objFee.RestrictMaxYears = CInt("0" & Me.txtMaxYears.Text)
        objFee.RestrictMaxDays = CInt("0" & Me.txtMaxDays.Text)
        ' Substitute is stored as plain text, and its box is not covered by the digit-only key
        ' filter.
        objFee.Substitute = Me.txtSubstitute.Text

        ' Makes the first Codes row a child of this fee row through the dataset relation. Codes
        ' must already hold a row, or the index fails.
        CType(objDs.Codes(0), DataRow).SetParentRow(objFee)
    End Sub


    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBaseTechnical.KeyPress, txtBaseProfessional.KeyPress, txtCount.KeyPress, txtPeriod.KeyPress, txtStay.KeyPress, txtMinYears.KeyPress, txtMaxYears.KeyPress, txtMaxDays.KeyPress
        ' Setting Handled to True discards the key. Only backspace (Chr(8)) and 0 to 9 pass, so
        ' for example "a" or "-" is swallowed.
        e.Handled = (Not e.KeyChar = Chr(8) And (e.KeyChar < "0" Or e.KeyChar > "9"))
    End Sub

    Private Sub GroupBox2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles grpMiscOld.Enter

    End Sub
End Class
