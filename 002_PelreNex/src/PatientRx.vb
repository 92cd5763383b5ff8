' Shows a patient's prescription items in a read-only grid and opens the chosen item's
' prescription in a separate Rx form. Activate fills mobjDataSet from the parent form's FetchData,
' and the other members read that field; when it is Nothing, nothing is loaded, and Activate or
' the DataSet setter fetches again. Row order comes from one walk that is repeated in
' ctlGrid_DataLoad, OpenSource and LoadDataSet: first items with a positive SequenceNoCds in
' ascending order, then zero-numbered items in table order. OpenSource and LoadDataSet map grid
' row positions back to items by repeating that walk, so the three copies must stay identical.
' When the grid's rows have been rearranged, LoadDataSet rewrites SequenceNoCds so that the next
' walk reproduces the grid's order.
Imports HeroClass
Imports HeroControl

Public Class PatientRx
	Inherits CdsBase

	Implements _Interface.IData
	Implements _Interface.IProfile

	''' <summary>
	''' Each value is a grid column position, so the order here must match the order in which
	''' ctlGrid_BuildLayout adds its columns.
	''' </summary>
	Private Enum ColumnIndex
		RxDate
		BegDate
		EndDate

		BrandElseGeneric
		Generic
		Brand
		Strength
		Form
		Route

		Quantity
		Sig
		Dose
		Repeat

		LongTerm
		ComplianceOk

		Duration

		Role				'object-member RxRoleName
		Notes

		EditDate
		EditTime
		User					'object-member RxUser
		Domain				'object-member RxDomain
	End Enum

	''' <summary>
	''' Nothing means no data is loaded; Activate fetches only in that state, and OpenSource,
	''' IData_LoadDataSet, IProfile_LoadDataSet and the DataSet setter do nothing without it.
	''' </summary>
	Private mobjDataSet As CdsDataSet
	''' <summary>
	''' Appended to the grid's registry key, so a different value makes the grid use a separate
	''' stored key.
	''' </summary>
	Private Const GridVersion As Integer = 1010

	''' <summary>
	''' Does nothing once data is loaded; IData_Clear or the DataSet setter must set mobjDataSet to
	''' Nothing before a new fetch can happen.
	''' </summary>
	Public Sub Activate(Optional ByVal intOperation As Integer = Operation.Street)
		If (mobjDataSet Is Nothing) Then

			If (intOperation = Operation.Street) Then
				HEROApplication.WaitCursor(True)
			End If

			' The wait cursor brackets only this fetch, and only for Operation.Street; the reload
			' from the DataSet setter passes Operation.Patient and shows no wait cursor.
			mobjDataSet = CType(CType(ParentForm, _Interface.IRecord).FetchData(Nothing, DomainIndex.Rx, intOperation, #12/30/1899#, #12/30/1899#, ""), CDSDataSet)

			If (intOperation = Operation.Street) Then
				HEROApplication.WaitCursor(False)
			End If

			' IIf is an ordinary function, so both Profile lookups are evaluated before one result
			' is chosen; the chosen profile then renumbers against the fetched set and, with
			' blnClear True, runs its own clear.
			CType(IIf(Profile, CType(ParentForm, _Interface.IProfile).Profile(DomainIndex.Rx), CType(ParentForm, _Interface.IProfile).Profile(DomainIndex.Patients).Profile(DomainIndex.Rx)), _Interface.IProfile).LoadDataSet(mobjDataSet, True)

			' RowCount is read here, after the profile call, so the row count follows the current
			' DisplayAllItem setting.
			ctlGrid.LoadData(RowCount)
		End If
	End Sub

	''' <summary>
	''' Both properties return a constant False.
	''' </summary>
	Public Overrides ReadOnly Property HasNewCode() As Boolean
		Get
			HasNewCode = False
		End Get
	End Property

	Public Overrides ReadOnly Property HasOpenCode() As Boolean
		Get
			HasOpenCode = False
		End Get
	End Property

	''' <summary>
	''' The new Rx form gets the shared patients data set after LoadForm, through its IData.DataSet
	''' setter.
	''' </summary>
	Public Overrides Sub NewSource()
		Dim objForm As Rx

		objForm = New Rx

		HEROApplication.LoadForm(objForm, Nothing)

		CType(objForm, _Interface.IData).DataSet = PatientsDataSet
	End Sub

	''' <summary>
	''' Repeats the display walk of ctlGrid_DataLoad and counts each visited item in lngRowOpen
	''' until the count equals the selected grid row. For example, with items numbered 3, 1, 0 (A)
	''' and 0 (B), the walk order is 1, 3, A, B, so row 2 opens A's prescription.
	''' </summary>
	Public Overrides Sub OpenSource()
		Dim lngRxItemSequenceNo As Integer

		Dim objRxRecord As CdsDataSet.Rx
		Dim objRxRelation As DataRelation
		Dim objNextRxItemRecord As CdsDataSet.RxItem
		Dim objItemRecord As CdsDataSet.RxItem
		Dim objLastRxItemRecord As CdsDataSet.RxItem
		Dim objNextRxRecord As CdsDataSet.Rx
		Dim objRxNoRelation As DataRelation
		Dim objRxNoRecord As CdsDataSet.RxNo
		Dim objDataSet As RxDataSet
		Dim objRx As RxDataSet.Rx
		Dim objRxNo As RxDataSet.RxNo
		Dim lngRowOpen As Integer

		' Row indexes are zero-based, so a selected row equal to RowCount lies past the last item
		' and leads to the message instead.
		If (Not mobjDataSet Is Nothing AndAlso ctlGrid.Row(False) < RowCount) Then

			objDataSet = New RxDataSet

			' Constraints are off while the single Rx row and its one RxNo child are built by
			' hand.
			objDataSet.EnforceConstraints = False

			objRx = objDataSet.Rxs.NewRx

			objDataSet.Rxs.AddRx(objRx)

			objRxNo = objDataSet.RxNos.NewRxNo

			objRxNo.SetParentRow(objRx)

			objDataSet.RxNos.AddRxNo(objRxNo)

			' The same relation that ctlGrid_DataLoad walks; any change to the walk must be made
			' in all three copies.
			objRxRelation = mobjDataSet.Rxs.ChildRelations(CdsDataSet.RelationshipIndex.RxItem)

			Do
				objNextRxItemRecord = Nothing

				'first pick the earliest activated record (if no more activate records then pick earliest inactivate record)
				For Each objRxRecord In mobjDataSet.Rxs
					For Each objItemRecord In objRxRecord.GetChildRows(objRxRelation)
						If (Me.DisplayRow(objItemRecord)) Then
							' Picks the smallest SequenceNoCds greater than the last one taken, so
							' positive numbers come out in ascending order.
							If (objItemRecord.SequenceNoCds > lngRxItemSequenceNo) Then
								If (objNextRxItemRecord Is Nothing OrElse objItemRecord.SequenceNoCds < objNextRxItemRecord.SequenceNoCds) Then
									objNextRxRecord = objRxRecord
									objNextRxItemRecord = objItemRecord
								End If
							End If
						End If
					Next
				Next objRxRecord

				' Reached only when no positive number is left. The zero-numbered items are then
				' taken in table order: the first one, then the one after objLastRxItemRecord.
				If (objNextRxItemRecord Is Nothing) Then
					Dim blnRecordFound As Boolean = False

					For Each objRxRecord In mobjDataSet.Rxs
						For Each objItemRecord In objRxRecord.GetChildRows(objRxRelation)
							If (Me.DisplayRow(objItemRecord)) Then
								If (objItemRecord.SequenceNoCds = 0) Then
									' blnRecordFound becomes True on meeting the item taken last
									' time, so the next zero-numbered item met is the one chosen.
									If (blnRecordFound Or objLastRxItemRecord Is Nothing) Then
										objNextRxRecord = objRxRecord
										objNextRxItemRecord = objItemRecord
										objLastRxItemRecord = objItemRecord
										Exit For
									Else
										blnRecordFound = objItemRecord.Equals(objLastRxItemRecord)
									End If
								End If
							End If
						Next

						If Not (objNextRxItemRecord Is Nothing) Then
							Exit For
						End If
					Next objRxRecord
				End If

				If (objNextRxItemRecord Is Nothing) Then
					Exit Do
				End If

				' The last positive number is kept while zero-numbered items are visited, so the
				' first pass keeps finding nothing and the zero pass keeps advancing.
				If (objNextRxItemRecord.SequenceNoCds <> 0) Then
					lngRxItemSequenceNo = objNextRxItemRecord.SequenceNoCds
				End If

				If (lngRowOpen = ctlGrid.Row(False)) Then
					objRxNoRelation = mobjDataSet.Rxs.ChildRelations(CdsDataSet.RelationshipIndex.Rxno)

					' If the prescription has several RxNo children, the last identifier read is
					' the one kept.
					For Each objRxNoRecord In objNextRxRecord.GetChildRows(objRxNoRelation)
						objRxNo.Identifier = objRxNoRecord.Identifier
					Next

					' The new form receives only the one-row data set carrying the identifier, not
					' mobjDataSet.
					HEROApplication.LoadForm(New Rx, objDataSet)

					Exit Do

				Else
					lngRowOpen = lngRowOpen + 1
				End If
			Loop
		Else
			MsgBox("No items exist to open.", MsgBoxStyle.Exclamation, Me.Name)
		End If
	End Sub

	''' <summary>
	''' Fetches again with Operation.Patient and renumbers under the current filter. Only then does
	''' it flip DisplayAllItem and reload, so the renumbering matches the rows that were on screen
	''' before the switch.
	''' </summary>
	Public Overrides Sub ViewChange()

		mobjDataSet = CType(CType(ParentForm, _Interface.IRecord).FetchData(Nothing, DomainIndex.Rx, Operation.Patient, #12/30/1899#, #12/30/1899#, ""), CDSDataSet)

		CType(Me, _Interface.IProfile).LoadDataSet(mobjDataSet, False)

		'toggles display format of grid...
		DisplayAllItem = Not DisplayAllItem

		ctlGrid.LoadData(RowCount)
	End Sub

	''' <summary>
	''' With blnDisplayAllItem left True, every item passes while DisplayAllItem is set, and
	''' otherwise only active items pass. Passing False reduces the test to Active alone, which
	''' ctlGrid_DataLoad uses to choose the row colour.
	''' </summary>
	Private ReadOnly Property DisplayRow(ByVal objDataRow As DataRow, Optional ByVal blnDisplayAllItem As Boolean = True) As Boolean
		Get
			Return ((DisplayAllItem And blnDisplayAllItem) OrElse CType(objDataRow, CDSDataSet.RxItem).Active)
		End Get
	End Property

	''' <summary>
	''' Counts the items that pass the filter across the whole RxItems table, and requires
	''' mobjDataSet to be loaded.
	''' </summary>
	Private ReadOnly Property RowCount() As Integer
		Get
			Dim intRowCount As Integer
			Dim objItemRecord As CDSDataSet.RxItem

			For Each objItemRecord In mobjDataSet.RxItems
				If (DisplayRow(objItemRecord)) Then
					intRowCount = intRowCount + 1
				End If
			Next

			Return intRowCount
		End Get
	End Property

	''' <summary>
	''' Leaves SequenceNoCds untouched unless at least one grid row sits away from its original
	''' position; ctlGrid.RowOrg(i) gives the walk position of the item now shown at grid row i.
	''' </summary>
	Private Sub LoadDataSet(ByVal objLoadDataSet As CDSDataSet, ByVal blnProfile As Boolean)
		Dim intRowOrg As Integer
		Dim blnReorg As Boolean
		Dim objLoadRxDomainRelation As DataRelation
		Dim objLoadRxRoleNameRelation As DataRelation
		Dim objLoadRxUserRelation As DataRelation
		Dim objLoadRxRelation As DataRelation
		Dim objLoadDrugGenericRelation As DataRelation
		Dim objLoadDrugDinRelation As DataRelation
		Dim objLoadSigRelation As DataRelation
		Dim objLoadRxRecord As CDSDataSet.Rx
		Dim objLoadItemRecord As CDSDataSet.RxItem
		Dim objNextLoadItemRecord As CDSDataSet.RxItem
		Dim objLastLoadItemRecord As CDSDataSet.RxItem
		Dim intLoadItemRowOpen As Integer
		Dim intLoadItemSequenceNo As Integer
		Dim lngRowOpen As Integer
		Dim objRenumber As New Hashtable

		For intRowOrg = 0 To ctlGrid.RowCount - 1
			blnReorg = blnReorg Or (intRowOrg <> ctlGrid.RowOrg(intRowOrg))
		Next

		If (blnReorg) Then

			objLoadRxRoleNameRelation = objLoadDataSet.Rxs.ChildRelations(CDSDataSet.RelationshipIndex.RxRole)
			objLoadRxRelation = objLoadDataSet.Rxs.ChildRelations(CDSDataSet.RelationshipIndex.RxItem)
			objLoadRxUserRelation = objLoadDataSet.Rxs.ChildRelations(CDSDataSet.RelationshipIndex.RxUser)
			objLoadRxDomainRelation = objLoadDataSet.Rxs.ChildRelations(CDSDataSet.RelationshipIndex.RxDomain)

			objLoadDrugGenericRelation = objLoadDataSet.RxItems.ChildRelations(CDSDataSet.RelationshipIndex.DrugGeneric)
			objLoadDrugDinRelation = objLoadDataSet.RxItems.ChildRelations(CDSDataSet.RelationshipIndex.DrugDin)
			objLoadSigRelation = objLoadDataSet.RxItems.ChildRelations(CDSDataSet.RelationshipIndex.Sig)

			' New numbers keep parity: active items get even numbers and inactive items get odd
			' ones, and the numbers always rise in grid order.
			lngRowOpen = 1
			For intRowOrg = 0 To ctlGrid.RowCount - 1
				' The walk restarts from the beginning for every grid row, so it finds the item at
				' walk position RowOrg(intRowOrg) in the data as it was before renumbering.
				intLoadItemRowOpen = 0
				intLoadItemSequenceNo = 0
				objLastLoadItemRecord = Nothing

				Do
					objNextLoadItemRecord = Nothing

					'first pick the earliest activated record (if no more activate records then pick earliest inactivate record)
					For Each objLoadRxRecord In objLoadDataSet.Rxs
						For Each objLoadItemRecord In objLoadRxRecord.GetChildRows(objLoadRxRelation)
							If (Me.DisplayRow(objLoadItemRecord)) Then
								If (objLoadItemRecord.SequenceNoCds > intLoadItemSequenceNo) Then
									If (objNextLoadItemRecord Is Nothing OrElse objLoadItemRecord.SequenceNoCds < objNextLoadItemRecord.SequenceNoCds) Then
										objNextLoadItemRecord = objLoadItemRecord
									End If
								End If
							End If
						Next
					Next objLoadRxRecord

					If (objNextLoadItemRecord Is Nothing) Then
						Dim blnRecordFound As Boolean = False

						For Each objLoadRxRecord In objLoadDataSet.Rxs
							For Each objLoadItemRecord In objLoadRxRecord.GetChildRows(objLoadRxRelation)
								If (Me.DisplayRow(objLoadItemRecord)) Then
									If (objLoadItemRecord.SequenceNoCds = 0) Then
										If (blnRecordFound Or objLastLoadItemRecord Is Nothing) Then
											objNextLoadItemRecord = objLoadItemRecord
											objLastLoadItemRecord = objLoadItemRecord
											Exit For
										Else
											blnRecordFound = objLoadItemRecord.Equals(objLastLoadItemRecord)
										End If
									End If
								End If
							Next

							If Not (objNextLoadItemRecord Is Nothing) Then
								Exit For
							End If
						Next objLoadRxRecord
					End If

					' If the walk runs out before reaching that position, no number is assigned
					' for this grid row.
					If (objNextLoadItemRecord Is Nothing) Then
						Exit Do
					End If

					If (objNextLoadItemRecord.SequenceNoCds > 0) Then
						intLoadItemSequenceNo = objNextLoadItemRecord.SequenceNoCds
					End If

					If (intLoadItemRowOpen = ctlGrid.RowOrg(intRowOrg)) Then
						' Skips one number when the current number has the wrong parity. Example:
						' active, inactive, active in grid order starts at 1; it becomes 2 for the
						' first item, then 3, then 4. Two active items in a row get 2 and then 4.
						If (objNextLoadItemRecord.Active Xor ((lngRowOpen Mod 2) = 0)) Then
							lngRowOpen = lngRowOpen + 1
						End If

						' The new number is held aside for now because the walk reads
						' SequenceNoCds. Writing SequenceNoCds here would change which item
						' later rows find.
						objRenumber(objNextLoadItemRecord) = lngRowOpen

						lngRowOpen = lngRowOpen + 1

						Exit Do
					Else
						intLoadItemRowOpen = intLoadItemRowOpen + 1
					End If
				Loop
			Next intRowOrg

			' Runs for every numbered item, and only after all rows have been
			' numbered.
			For Each objLoadItemRecord In objRenumber.Keys
				objLoadItemRecord.SequenceNoCds = objRenumber(objLoadItemRecord)
			Next objLoadItemRecord
		End If
	End Sub

	''' <summary>
	''' Hides the buttons for save, look-up and item delete, so the grid is display-only.
	''' </summary>
	Private Sub PatientRx_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		btnSave.Visible = False
		btnSaveAndClose.Visible = False
		btnSeparator1.Visible = False
		btnLookUp.Visible = False
		btnSeparator2.Visible = False
		btnDeleteItem.Visible = False
		btnSeparator3.Visible = False

		IsReadOnly = True
	End Sub

	''' <summary>
	''' Columns must be added in ColumnIndex order. The GridColumn arguments are positional, and
	''' several columns pass Profile in one slot, so their setting depends on whether this control
	''' runs in profile mode.
	''' </summary>
	Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
		ctlGrid.Column(New GridColumn(GridDataType.Date, "Rx Date", Nothing, 0, 0, False, True, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.Date, "Date", "Begin Date", 0, 0, False, False, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.Date, "End Date", Nothing, 0, 0, False, True, False, False, False, Nothing))

		ctlGrid.Column(New GridColumn(GridDataType.String, "Drug", Nothing, 230, 0, False, False, False, False, False, Nothing))

		ctlGrid.Column(New GridColumn(GridDataType.String, "Generic", Nothing, 230, 0, False, True, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.String, "Brand", Nothing, 230, 0, False, True, False, False, False, Nothing))

		ctlGrid.Column(New GridColumn(GridDataType.String, "Strength", Nothing, 70, 0, False, Profile, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.String, "Form", Nothing, 50, 0, False, True, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.String, "Route", Nothing, 50, 0, False, True, False, False, False, Nothing))

		ctlGrid.Column(New GridColumn(GridDataType.Integer, "#", "Quantity", 30, 0, False, Profile, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.String, "SIG", Nothing, 60, 0, False, Profile, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.Integer, "Dose", Nothing, 30, 0, False, Profile, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.Integer, "Rep.", "Repeat", 30, 0, False, Profile, False, False, False, Nothing))

		ctlGrid.Column(New GridColumn(GridDataType.Boolean, "L", "Long Term", 0, 0, False, False, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.Boolean, "O", "Compliance OK", 0, 0, False, True, False, False, False, Nothing))

		ctlGrid.Column(New GridColumn(GridDataType.Integer, "Dur.", "Duration", 30, 0, False, Profile, False, False, False, Nothing))

		ctlGrid.Column(New GridColumn(GridDataType.String, "Provider", Nothing, 80, 0, False, Profile, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.String, "Notes", Nothing, 50, 0, False, True, False, False, False, Nothing))

		ctlGrid.Column(New GridColumn(GridDataType.Date, "Edit Date", Nothing, 0, 0, False, True, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.Time, "Edit Time", Nothing, 0, 0, False, True, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.String, "User", Nothing, 60, 0, False, True, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.String, "Domain", Nothing, 60, 0, False, True, False, False, False, Nothing))
	End Sub

	Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
		strCaption = Me.Name
	End Sub

	''' <summary>
	''' Fills one grid row for each item in walk order; the row index is simply the walk count, and
	''' OpenSource and LoadDataSet rely on that.
	''' </summary>
	Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
		Dim intRow As Integer
		Dim lngItemSequenceNo As Integer
		Dim objRxUserRelation As DataRelation
		Dim objRxRoleNameRelation As DataRelation
		Dim objRxRelation As DataRelation
		Dim objNextItemRecord As CdsDataSet.RxItem
		Dim objItemRecord As CdsDataSet.RxItem
		Dim objLastItemRecord As CdsDataSet.RxItem
		Dim objRxRecord As CdsDataSet.Rx
		Dim objNextRxRecord As CdsDataSet.Rx
		Dim objRxUserRecord As CdsDataSet.RxUser
		Dim objRxRoleNameRecord As CdsDataSet.RxRoleName
		Dim objDrugGenericRecord As CdsDataSet.DrugGeneric
		Dim objDrugDinRecord As CdsDataSet.DrugDin
		Dim objRxDomainRecord As CdsDataSet.RxDomain
		Dim objRxDomainRelation As DataRelation
		Dim objDrugGenericRelation As DataRelation
		Dim objDrugDinRelation As DataRelation
		Dim objSigRelation As DataRelation
		Dim objSigRecord As CdsDataSet.Sig

		objRxRoleNameRelation = mobjDataSet.Rxs.ChildRelations(CdsDataSet.RelationshipIndex.RxRole)
		objRxRelation = mobjDataSet.Rxs.ChildRelations(CdsDataSet.RelationshipIndex.RxItem)

		objRxUserRelation = mobjDataSet.Rxs.ChildRelations(CdsDataSet.RelationshipIndex.RxUser)
		objRxDomainRelation = mobjDataSet.Rxs.ChildRelations(CdsDataSet.RelationshipIndex.RxDomain)

		objDrugGenericRelation = mobjDataSet.RxItems.ChildRelations(CdsDataSet.RelationshipIndex.DrugGeneric)
		objDrugDinRelation = mobjDataSet.RxItems.ChildRelations(CdsDataSet.RelationshipIndex.DrugDin)
		objSigRelation = mobjDataSet.RxItems.ChildRelations(CdsDataSet.RelationshipIndex.Sig)

		Do
			objNextItemRecord = Nothing

			'first pick the earliest activated record (if no more activate records then pick earliest inactivate record)
			For Each objRxRecord In mobjDataSet.Rxs
				For Each objItemRecord In objRxRecord.GetChildRows(objRxRelation)
					If (Me.DisplayRow(objItemRecord)) Then
						If (objItemRecord.SequenceNoCds > lngItemSequenceNo) Then
							If (objNextItemRecord Is Nothing OrElse objItemRecord.SequenceNoCds < objNextItemRecord.SequenceNoCds) Then
								objNextRxRecord = objRxRecord
								objNextItemRecord = objItemRecord
							End If
						End If
					End If
				Next
			Next objRxRecord

			If (objNextItemRecord Is Nothing) Then
				Dim blnRecordFound As Boolean = False

				For Each objRxRecord In mobjDataSet.Rxs
					For Each objItemRecord In objRxRecord.GetChildRows(objRxRelation)
						If (Me.DisplayRow(objItemRecord)) Then
							If (objItemRecord.SequenceNoCds = 0) Then
								If (blnRecordFound Or objLastItemRecord Is Nothing) Then
									objNextRxRecord = objRxRecord
									objNextItemRecord = objItemRecord
									objLastItemRecord = objItemRecord
									Exit For
								Else
									blnRecordFound = objItemRecord.Equals(objLastItemRecord)
								End If
							End If
						End If
					Next

					If Not (objNextItemRecord Is Nothing) Then
						Exit For
					End If
				Next objRxRecord
			End If

			If (objNextItemRecord Is Nothing) Then
				Exit Do
			End If

			If (objNextItemRecord.SequenceNoCds <> 0) Then
				lngItemSequenceNo = objNextItemRecord.SequenceNoCds
			End If

			' The colour is set before the row's cells are written: the active colour for active
			' items, otherwise the inactive one, each looked up with the current DisplayAllItem
			' value.
			If (Me.DisplayRow(objNextItemRecord, False)) Then
				ctlGrid.Color("Internal$RX-ACT", HEROApplication.Color("RX-ACT", DisplayAllItem))
			Else
				ctlGrid.Color("Internal$RX-INACT", HEROApplication.Color("RX-INACT", DisplayAllItem))
			End If

			ctlGrid.Item(intRow, ColumnIndex.RxDate, False) = objNextRxRecord.RxDate
			ctlGrid.Item(intRow, ColumnIndex.Notes, False) = objNextRxRecord.Notes

			' For each child relation below, the last child row written wins when there are
			' several.
			For Each objRxRoleNameRecord In objNextRxRecord.GetChildRows(objRxRoleNameRelation)
				ctlGrid.Item(intRow, ColumnIndex.Role, False) = objRxRoleNameRecord.LastName & ", " & objRxRoleNameRecord.FirstName
			Next

			ctlGrid.Item(intRow, ColumnIndex.BegDate, False) = objNextItemRecord.BegDate
			ctlGrid.Item(intRow, ColumnIndex.EndDate, False) = objNextItemRecord.EndDate

			ctlGrid.Item(intRow, ColumnIndex.Quantity, False) = objNextItemRecord.Quantity
			ctlGrid.Item(intRow, ColumnIndex.Dose, False) = objNextItemRecord.Dose
			ctlGrid.Item(intRow, ColumnIndex.Repeat, False) = objNextItemRecord.Repeat
			ctlGrid.Item(intRow, ColumnIndex.Duration, False) = objNextItemRecord.Duration
			ctlGrid.Item(intRow, ColumnIndex.LongTerm, False) = objNextItemRecord.LongTerm
			ctlGrid.Item(intRow, ColumnIndex.ComplianceOk, False) = objNextItemRecord.ComplianceOk

			For Each objDrugGenericRecord In objNextItemRecord.GetChildRows(objDrugGenericRelation)
				ctlGrid.Item(intRow, ColumnIndex.Generic, False) = objDrugGenericRecord.Description
				ctlGrid.Item(intRow, ColumnIndex.Strength, False) = objDrugGenericRecord.Strength
				ctlGrid.Item(intRow, ColumnIndex.Form, False) = objDrugGenericRecord.Form
				ctlGrid.Item(intRow, ColumnIndex.Route, False) = objDrugGenericRecord.Route
			Next

			For Each objDrugDinRecord In objNextItemRecord.GetChildRows(objDrugDinRelation)
				ctlGrid.Item(intRow, ColumnIndex.Brand, False) = objDrugDinRecord.BrandName
			Next
			' Uses the Brand cell when it holds text other than trailing spaces, and the Generic
			' cell otherwise. Both cells must already be filled, so this line has to stay after
			' the generic and brand loops.
			ctlGrid.Item(intRow, ColumnIndex.BrandElseGeneric, False) = IIf(Len(RTrim(ctlGrid.Item(intRow, ColumnIndex.Brand, False))) <> 0, ctlGrid.Item(intRow, ColumnIndex.Brand, False), ctlGrid.Item(intRow, ColumnIndex.Generic, False))

			For Each objSigRecord In objNextItemRecord.GetChildRows(objSigRelation)
				ctlGrid.Item(intRow, ColumnIndex.Sig, False) = objSigRecord.Code
			Next

			ctlGrid.Item(intRow, ColumnIndex.EditDate, False) = objNextRxRecord.EditDate
			' EditDate feeds both edit columns; BuildLayout types the first as Date and the second
			' as Time.
			ctlGrid.Item(intRow, ColumnIndex.EditTime, False) = objNextRxRecord.EditDate

			For Each objRxUserRecord In objNextRxRecord.GetChildRows(objRxUserRelation)
				ctlGrid.Item(intRow, ColumnIndex.User, False) = objRxUserRecord.Code
			Next

			For Each objRxDomainRecord In objNextRxRecord.GetChildRows(objRxDomainRelation)
				ctlGrid.Item(intRow, ColumnIndex.Domain, False) = objRxDomainRecord.Code
			Next

			ctlGrid.RePaintRow(intRow)

			intRow = intRow + 1
		Loop

		' Shows row 0's notes once the grid has been filled.
		ctlGrid_RowChange(0)
	End Sub

	Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
		OpenSource()
	End Sub

	''' <summary>
	''' For example, a control named X in profile mode gets the key "XProfile1010".
	''' </summary>
	Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
		strRegistryKey = Me.Name + CStr(IIf(Profile, "Profile", "")) + CStr(GridVersion)
	End Sub

	Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad

		DataSet = Nothing
	End Sub

	Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange
		tpeNotes.Data = ctlGrid.Item(intRow, ColumnIndex.Notes, False)
	End Sub

	''' <summary>
	''' Keeps the grid from sorting, so row positions stay equal to walk positions.
	''' </summary>
	Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData
		intSortData = NoSort
	End Sub

	''' <summary>
	''' The getter is empty and so returns Nothing. The setter ignores its value: if data is loaded,
	''' it drops the data and reactivates with Operation.Patient, which fetches and shows the data
	''' again.
	''' </summary>
	Private Property DataSet() As DataSet Implements _Interface.IData.DataSet
		Get
		End Get
		Set(ByVal Value As DataSet)
			If (Not mobjDataSet Is Nothing) Then
				mobjDataSet = Nothing
				Me.Activate(Operation.Patient)
			End If
		End Set
	End Property

	''' <summary>
	''' After this, the next Activate fetches again, because mobjDataSet is Nothing.
	''' </summary>
	Private Sub IData_Clear() Implements _Interface.IData.Clear
		mobjDataSet = Nothing

		tpeNotes.Data = Nothing
		ctlGrid.LoadData(0)
	End Sub

	''' <summary>
	''' Renumbers only when data is loaded and the incoming set has at least one patient row.
	''' </summary>
	Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements _Interface.IData.LoadDataSet
		Dim objCDSDataSet As CDSDataSet

		If (Not mobjDataSet Is Nothing) Then
			objCDSDataSet = CType(objDataSet, CDSDataSet)

			If (objCDSDataSet.Patients.Count <> 0) Then
				LoadDataSet(objCDSDataSet, False)
			End If
		End If
	End Sub

	''' <summary>
	''' The getter is empty, so this always returns Nothing.
	''' </summary>
	Private ReadOnly Property IProfile_profile(ByVal intViewIndex As Integer) As _Interface.IProfile Implements _Interface.IProfile.Profile
		Get
		End Get
	End Property

	Private Sub IProfile_LoadDataSet(ByVal objDataSet As System.Data.DataSet, ByVal blnClear As Boolean) Implements _Interface.IProfile.LoadDataSet
		Dim objCDSDataSet As CDSDataSet
		Dim objPatientRecord As CDSDataSet.Patient

		If (Not mobjDataSet Is Nothing) Then
			objCDSDataSet = CType(objDataSet, CDSDataSet)

			' Adds a blank patient row when there is none, so Patients is never empty before
			' renumbering.
			If (objCDSDataSet.Patients.Count = 0) Then
				objPatientRecord = objCDSDataSet.Patients.NewPatient

				objCDSDataSet.Patients.AddPatient(objPatientRecord)
			End If

			LoadDataSet(objCDSDataSet, True)

			' Activate passes True here, which clears the data just loaded by this receiver and
			' empties its grid.
			If (blnClear) Then
				IData_Clear()
			End If
		End If
	End Sub
End Class
