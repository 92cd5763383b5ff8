' Keeps an invoice line-item grid in step with an invoice data set. DataLoad copies each invoice
' item and its fee, suffix, diagnosis, process and result child rows into fixed grid columns, and
' DefaultLoad seeds the new last row from default patient data, registry values and provider
' suffixes. After a cell edit, PostDE recomputes that row's unit amount, quantity, bill amount and
' optional PST/GST, then refreshes totals through DisplayTotal. All handlers share one column
' layout: 0 date, 1-2 fee, 3-4 suffix, 5-6 diagnosis, 7 quantity, 8 percentage, 9 unit amount, 10
' bill amount, 11 PST, 12 GST, 13 adjust, 14 paid, 15 reconcile, 16 ToCds, 17-18 process.
Partial Public Class Invoice
    Inherits System.Windows.Forms.UserControl
	Implements HeroClass._Interface.IData
	Implements HeroClass._Interface.IDefault
	Implements HeroClass._Interface.IPatient


	''' <summary>
	''' Writes one grid row per invoice item in enumeration order, with intRow starting at its
	''' default of 0.
	''' </summary>
	Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intRow As Integer
        Dim objInvoiceItem, objItem As HeroClass.InvoiceDataSet.InvoiceItem
        Dim objFee, objFeeRow As HeroClass.InvoiceDataSet.ItemFee
        Dim objSuffix, objSuffixRow As HeroClass.InvoiceDataSet.ItemSuffix
        Dim objDiagnosis, objDiagnosisRow As HeroClass.InvoiceDataSet.ItemDiagnosis
        Dim objProcess, objProcessRow As HeroClass.InvoiceDataSet.ItemProcess
        Dim objResult, objResultRow As HeroClass.InvoiceDataSet.InvoiceItemResult
        Dim objItemFee, objItemSuffix, objItemDiagnosis, objItemProcess, objItemResult As DataRelation
        Dim decPaidAmt As Decimal

		' Child relations are taken by position, so their order must stay fee, suffix, diagnosis,
		' process, result, or the wrong codes land in the wrong columns.
		objItemFee = mobjDataSet.InvoiceItems.ChildRelations(0)
		objItemSuffix = mobjDataSet.InvoiceItems.ChildRelations(1)
		objItemDiagnosis = mobjDataSet.InvoiceItems.ChildRelations(2)
		objItemProcess = mobjDataSet.InvoiceItems.ChildRelations(3)
		objItemResult = mobjDataSet.InvoiceItems.ChildRelations(4)

		For Each objInvoiceItem In mobjDataSet.InvoiceItems
			With ctlGrid
				.Item(intRow, 0) = objInvoiceItem.ItemDate
				.Item(intRow, 7) = objInvoiceItem.Quantity
                .Item(intRow, 10) = objInvoiceItem.BillAmt
                ' Unit amount is derived from the stored total, and a zero quantity divides by 1.
                ' For example, BillAmt 90 with Quantity 3 shows 30.
                .Item(intRow, 9) = objInvoiceItem.BillAmt / IIf(objInvoiceItem.Quantity <> 0, objInvoiceItem.Quantity, 1)
                .Item(intRow, 11) = objInvoiceItem.PstAmt
                .Item(intRow, 12) = objInvoiceItem.GstAmt
				.Item(intRow, 13) = objInvoiceItem.AdjustAmt
				.Item(intRow, 15) = objInvoiceItem.Reconcile
				.Item(intRow, 16) = objInvoiceItem.ToCds
				decPaidAmt = 0
				' Paid amount is the sum over all result rows; an item with no results shows 0.
				For Each objResultRow In objInvoiceItem.GetChildRows(objItemResult)
					decPaidAmt += objResultRow.PaidAmt
				Next
				.Item(intRow, 14) = decPaidAmt
				' With several fee rows the last one wins, and with none the cells are left unset.
				' The suffix, diagnosis and process loops below behave the same way.
				For Each objFeeRow In objInvoiceItem.GetChildRows(objItemFee)
					.Item(intRow, 1) = objFeeRow.Code
					.Item(intRow, 2) = objFeeRow.Description
				Next
				For Each objSuffixRow In objInvoiceItem.GetChildRows(objItemSuffix)
					.Item(intRow, 3) = objSuffixRow.Code
					.Item(intRow, 4) = objSuffixRow.Description
				Next
				For Each objDiagnosisRow In objInvoiceItem.GetChildRows(objItemDiagnosis)
					.Item(intRow, 5) = objDiagnosisRow.Code
					.Item(intRow, 6) = objDiagnosisRow.Description
				Next
				For Each objProcessRow In objInvoiceItem.GetChildRows(objItemProcess)
					.Item(intRow, 17) = objProcessRow.Code
					.Item(intRow, 18) = objProcessRow.Description
				Next
			End With
			intRow += 1
		Next

	End Sub

	''' <summary>
	''' Fills only the last grid row, which is the newly appended one, with registry and patient
	''' defaults.
	''' </summary>
	Private Sub ctlGrid_DefaultLoad() Handles ctlGrid.DefaultLoad
        Dim strCode, strKey, strSuffixCode, strSuffixDescription As String
        Dim intValue As Integer
        Dim strValue As String
        Dim objFeeRow As HeroClass.DefaultPatientDataSet.Fee
        Dim objDiagnosisRow As HeroClass.DefaultPatientDataSet.Diagnosis
        Dim objProviderRow As HeroClass.ProviderDataSet.Suffix
        Dim objKey As Microsoft.Win32.RegistryKey = RegistryKeyDefault

        With ctlGrid
            .Item(.RowCount - 1, 0) = dtpDate.Value

            ' The registry name is built from the two-digit column index: 100 + 1 gives "101", Mid
            ' takes "01", so the flag is "Col01FromPatient". When it is set, the default patient's
            ' last fee is used.
            If Not mobjDefaultPatientDataSet Is Nothing And CBool(objKey.GetValue("Col" & Mid(CStr(100 + ColumnIndex.Fee), 2, 2) & "FromPatient")) Then
                For Each objFeeRow In mobjDefaultPatientDataSet.Fees
                    strCode = objFeeRow.Code
                    .Item(.RowCount - 1, 1) = strCode
                    .Item(.RowCount - 1, 2) = objFeeRow.Description
                Next
            Else
                strKey = "Col" & Mid(CStr(100 + ColumnIndex.Fee), 2, 2)
                ' Otherwise the stored value is read as "code|description" and split at the first
                ' pipe. For example, "123|Visit" gives code 123 and description Visit.
                If Not objKey.GetValue(strKey) Is Nothing AndAlso Len(CStr(objKey.GetValue(strKey))) <> 0 Then
                    strValue = CStr(objKey.GetValue(strKey))
                    intValue = InStr(strValue, "|")
                    strCode = Mid(strValue, 1, intValue - 1)
                    .Item(.RowCount - 1, 1) = strCode
                    .Item(.RowCount - 1, 2) = Mid(strValue, intValue + 1)
                End If
            End If

            If Not mobjDefaultPatientDataSet Is Nothing And CBool(objKey.GetValue("Col" & Mid(CStr(100 + ColumnIndex.Diagnosis), 2, 2) & "FromPatient")) Then
                For Each objDiagnosisRow In mobjDefaultPatientDataSet.Diagnosises
                    .Item(.RowCount - 1, 5) = objDiagnosisRow.Code
                    .Item(.RowCount - 1, 6) = objDiagnosisRow.Description
                Next
            Else
                strKey = "Col" & Mid(CStr(100 + ColumnIndex.Diagnosis), 2, 2)

                If Not objKey.GetValue(strKey) Is Nothing AndAlso Len(CStr(objKey.GetValue(strKey))) <> 0 Then
                    strValue = CStr(objKey.GetValue(strKey))
                    intValue = InStr(strValue, "|")
                    .Item(.RowCount - 1, 5) = Mid(strValue, 1, intValue - 1)
                    .Item(.RowCount - 1, 6) = Mid(strValue, intValue + 1)
                End If
            End If

            ' Suffix falls back to A/General unless the provider data set has suffix rows, in
            ' which case the last one is used.
            strSuffixCode = "A"
            strSuffixDescription = "General"

            If Not mobjProviderDataSet Is Nothing Then
                For Each objProviderRow In mobjProviderDataSet.Suffices
                    strSuffixCode = objProviderRow.Code
                    strSuffixDescription = objProviderRow.Description
                Next
            End If

            .Item(.RowCount - 1, 3) = strSuffixCode
            .Item(.RowCount - 1, 4) = strSuffixDescription
            .Item(.RowCount - 1, 7) = 1

            ' ToCds comes from the registry value under the same column naming scheme and defaults
            ' to False when the value is absent or empty.
            strKey = "Col" & Mid(CStr(100 + ColumnIndex.ToCds), 2, 2)
            If Not objKey.GetValue(strKey) Is Nothing AndAlso Len(CStr(objKey.GetValue(strKey))) <> 0 Then
                .Item(.RowCount - 1, 16) = CBool(objKey.GetValue(strKey))
            Else
                .Item(.RowCount - 1, 16) = False
            End If
            ' Closed only after every GetValue above, so nothing may read objKey below this point.
            objKey.Close()

            ' strCode is set only by the fee paths. If no default fee was found it stays empty and
            ' no lookup runs. Otherwise the code is looked up asynchronously when the grid's
            ' CheckUnique test on column 1 passes, and the fee cells are cleared when it fails.
            If Len(strCode) <> 0 Then
                If .CheckUnique(1) Then
                    .CodeAsyncRead(.LookUpInfo(1), strCode)
                Else
                    .Item(.RowCount - 1, 1) = Nothing
                    .Item(.RowCount - 1, 2) = Nothing
                End If
            End If
            DisplayTotal()
        End With
	End Sub

	Private Sub ctlGrid_IsEditable(ByRef blnIsEditable As Boolean) Handles ctlGrid.IsEditable
		blnIsEditable = True
	End Sub

	Private Sub ctlGrid_OkAppend(ByRef blnOkAppend As Boolean) Handles ctlGrid.OkAppend
		' A new row may be appended only when the current last row passes ValidRow.
		blnOkAppend = Me.ValidRow(ctlGrid.RowCount - 1)
	End Sub

	Private Sub ctlGrid_OkDelete(ByRef blnOkDelete As Boolean, ByVal intRow As Integer) Handles ctlGrid.OkDelete
		blnOkDelete = True
	End Sub

	''' <summary>
	''' Runs after a cell in intRow/intCol is edited. It recomputes amounts for that row, applies
	''' taxes when an amount-affecting column changed, and always refreshes totals.
	''' </summary>
	Private Sub ctlGrid_PostDE(ByVal intRow As Integer, ByVal intCol As Integer, ByVal objDataSet As System.Data.DataSet, ByVal objLookUp As HeroClass._Interface.ILookUp) Handles ctlGrid.PostDE
		Dim objDataRow As HeroClass.FeeDataSet.Fee
		Dim decBillAmt, decSplitAmt, decAmt1, decAmt2, decAmt3, decAmt5, decPremium As Decimal
		Dim dtmToday As Date
		Dim intQty, intRow2, intAnesth, intAssist As Integer
		Dim blnCalc As Boolean

		Select Case intCol
			Case 1 'Fee Code
				blnCalc = True
				' A missing or zero quantity is treated as 1 before pricing.
				intQty = ctlGrid.Item(intRow, 7, False)
				intQty = IIf(intQty <> 0, intQty, 1)
				dtmToday = ctlGrid.Item(intRow, 0, False)

				If Not objDataSet Is Nothing Then
					For Each objDataRow In CType(objDataSet, HeroClass.FeeDataSet).Fees
						'Check effective date
						decAmt1 = IIf(dtmToday < objDataRow.EffectiveDate, objDataRow.Amt1Old, objDataRow.Amt1)
						decAmt2 = IIf(dtmToday < objDataRow.EffectiveDate, objDataRow.Amt2Old, objDataRow.Amt2)
						decAmt3 = IIf(dtmToday < objDataRow.EffectiveDate, objDataRow.Amt3Old, objDataRow.Amt3)
						decAmt5 = IIf(dtmToday < objDataRow.EffectiveDate, objDataRow.Amt5Old, objDataRow.Amt5)
						decPremium = IIf(dtmToday < objDataRow.EffectiveDate, objDataRow.PremiumOld, objDataRow.Premium)
						intAssist = IIf(dtmToday < objDataRow.EffectiveDate, objDataRow.BaseAssistOld, objDataRow.BaseAssist)
						intAnesth = IIf(dtmToday < objDataRow.EffectiveDate, objDataRow.BaseAnesthOld, objDataRow.BaseAnesth)
						' Invoice type index 2 uses Amt4. Index 3 uses Amt4 but falls back to
						' Amt1, or Amt3 when Amt1 is zero. Other types price by the row's suffix.
						If cboType.SelectedIndex = 2 Then
							decSplitAmt = objDataRow.Amt4
						ElseIf cboType.SelectedIndex = 3 Then
							decSplitAmt = objDataRow.Amt4
							If decSplitAmt = 0 Then
                                decSplitAmt = IIf(decAmt1 <> 0, decAmt1, decAmt3)
							End If
						Else
							Select Case CStr(ctlGrid.Item(intRow, 3, False))
                                'For Case A, If Amt1 <> 0, Amt = Amt 1 Else Amt = Amt 3
								Case "A"
                                    decSplitAmt = IIf(decAmt1 <> 0, decAmt1, decAmt3)
								Case "B"
                                    ' For suffix B the quantity becomes the assist base and the
                                    ' unit amount is Amt2 split over it. For example, Amt2 120
                                    ' with base 4 gives 30 × 4, so the bill stays 120. Suffix C
                                    ' does the same with Amt5 and the anesthesia base.
                                    intQty = IIf(intAssist <> 0, intAssist, 1)
                                    decSplitAmt = decAmt2 / intQty
								Case "C"
                                    intQty = IIf(intAnesth <> 0, intAnesth, 1)
                                    decSplitAmt = decAmt5 / intQty
							End Select
							' A premium fee is priced from the bill amounts of all rows above it,
							' scaled by (premium − 100)/100 and floored at Amt1. For example, rows
							' totalling 200 at premium 120 give 40, raised to 50 if Amt1 is 50.
							If decPremium <> 0 Then
								intQty = 1
								decSplitAmt = 0

								For intRow2 = 0 To intRow - 1
									decSplitAmt = decSplitAmt + ctlGrid.Item(intRow2, 10, False)
								Next
								decSplitAmt = decSplitAmt * ((decPremium - 100) / 100)
                                decSplitAmt = IIf(decSplitAmt > decAmt1, decSplitAmt, decAmt1)
							End If
						End If
					Next
				End If

                ' When there is no fee data set or it has no rows, decSplitAmt stays 0, so the
                ' unit and bill amounts are zeroed.
                ctlGrid.Item(intRow, 9) = decSplitAmt
				ctlGrid.Item(intRow, 7) = intQty
                ctlGrid.Item(intRow, 10) = decSplitAmt * intQty
			' Fee pricing depends on the suffix, so changing the suffix clears the fee and resets
			' the amounts.
			Case 3 'Suffix
				blnCalc = True
				ctlGrid.Item(intRow, 1) = Nothing
				ctlGrid.Item(intRow, 2) = Nothing
				ctlGrid.Item(intRow, 9) = 0
				ctlGrid.Item(intRow, 7) = 1
				ctlGrid.Item(intRow, 10) = 0
			Case 7 'Qty
				blnCalc = True
				intQty = ctlGrid.Item(intRow, 7, False)
				intQty = IIf(intQty <> 0, intQty, 1)
				ctlGrid.Item(intRow, 7) = intQty
                ctlGrid.Item(intRow, 10) = ctlGrid.Item(intRow, 9, False) * intQty
			' The percentage is applied once to unit × quantity and then cleared, so a later
			' recalculation does not apply it again. For example, 30 × 2 × 50 / 100 gives 30.
			Case 8 'Percentage
				blnCalc = True
                ctlGrid.Item(intRow, 10) = ctlGrid.Item(intRow, 9, False) * ctlGrid.Item(intRow, 7, False) * ctlGrid.Item(intRow, 8, False) / 100
				ctlGrid.Item(intRow, 8) = Nothing
			' A bill amount typed directly is kept as entered; only the taxes below are
			' recalculated.
			Case 10 'Bill Amt
				blnCalc = True
			' Changing reconcile zeroes the row's adjust amount before LoadAdjustAmt runs.
			Case 15 'Reconcile
				ctlGrid.Item(intRow, 13) = 0 'AdjustAmt
                LoadAdjustAmt()
		End Select
        ' Taxes are recalculated only for amount-affecting edits while the checkbox is on. Type
        ' index 2 or higher gets 8% and 5% of the bill amount, so 100 gives 8 and 5. Lower types
        ' get zero.
        If blnCalc And chkPstGst.Checked Then
            If cboType.SelectedIndex >= 2 Then
                ctlGrid.Item(intRow, 11) = ctlGrid.Item(intRow, 10, False) * 0.08
                ctlGrid.Item(intRow, 12) = ctlGrid.Item(intRow, 10, False) * 0.05
            Else
                ctlGrid.Item(intRow, 11) = 0 'PstAmt
                ctlGrid.Item(intRow, 12) = 0 'GstAmt
            End If
        End If

        DisplayTotal()
	End Sub

	Private Sub ctlGrid_PostDelete(ByVal intRow As Integer) Handles ctlGrid.PostDelete
		DisplayTotal()
	End Sub

	''' <summary>
	''' Grid settings are stored under the control name plus GridVersion.
	''' </summary>
	Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
		strRegistryKey = Me.Name & GridVersion
	End Sub

	''' <summary>
	''' Re-reads the invoice data set from the parent form and tells the grid how many rows to load,
	''' which triggers DataLoad.
	''' </summary>
	Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
		mobjDataSet = CType(CType(Me.ParentForm, HeroClass._Interface.IData).DataSet, HeroClass.InvoiceDataSet)
		ctlGrid.LoadData(mobjDataSet.InvoiceItems.Count)
    End Sub

	''' <summary>
	''' The empty getter returns Nothing. The setter treats a patient data set separately from every
	''' other value.
	''' </summary>
	Private Property IData_DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
		Get
		End Get
		Set(ByVal Value As System.Data.DataSet)
            Dim objRow As HeroClass.InvoiceDataSet.SiteStatus
            If TypeOf Value Is HeroClass.PatientsDataSet Then
                ' Only the first patient data set is accepted and displayed; later ones are
                ' ignored.
                If mobjPatientDataSet Is Nothing Then
                    mobjPatientDataSet = CType(Value, HeroClass.PatientsDataSet)
                    DisplayPatient()
                End If
            Else
                ' For any other value, the invoice data set is read from the parent form rather
                ' than from Value.
                mobjDataSet = CType(CType(Me.ParentForm, HeroClass._Interface.IData).DataSet, HeroClass.InvoiceDataSet)
                mobjProviderDataSet = HeroApplication.Provider
                Me.SetCloseAppointment()
                LoadDataSetCds(mobjDataSet)

                ' Pending-conversion site statuses are reset to Open. AcceptChanges then commits
                ' this so the reset does not appear as an unsaved edit.
                For Each objRow In mobjDataSet.SiteStatuses
                    If objRow.Code = "ConvertPending" Then
                        objRow.Code = "Open"
                    End If
                Next

                mobjDataSet.AcceptChanges()
                Me.DataSet = Nothing
            End If
		End Set
    End Property

    ''' <summary>
    ''' Has no body, so calls through IData.Clear leave the grid and data sets unchanged.
    ''' </summary>
    Private Sub [Clear]() Implements HeroClass._Interface.IData.Clear
    End Sub

End Class
