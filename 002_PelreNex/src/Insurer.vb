' Windows form for editing one insurer record: its legal name, one primary address and two phone
' numbers, all held in an InsurerDataSet. Loading goes through the IData.DataSet setter, which
' reads the record with ReadExecute into mobjDataSet and paints the fields through the private
' DataSet setter. IRecord_Compare copies mobjDataSet into mobjLoadDataSet and writes the field
' values into that copy through IData_LoadDataSet. IRecord_Save and IRecord_Delete then work on
' that copy, so Compare must run before either of them. The shared Invoices function builds the
' request for statement reports and takes its site number from the local machine registry.
Imports HeroClass
Imports Microsoft.Win32

Public Class Insurer
	Implements _Interface.IData
	Implements _Interface.IRecord

	Private mblnOverRide As Boolean

	''' <summary>
	''' The record as last read, saved or reset. The form is repainted from it and Description and
	''' Print read it.
	''' </summary>
	Private mobjDataSet As InsurerDataSet
	''' <summary>
	''' Copy of mobjDataSet with the form's edits written in. Only IRecord_Compare assigns it, and
	''' Save and Delete pass it on.
	''' </summary>
	Private mobjLoadDataSet As InsurerDataSet
	''' <summary>
	''' Combo indexes selected when the fields are cleared. A primary address row read afterwards
	''' overwrites the combo text.
	''' </summary>
	Private Const DefaultIndexProv As Integer = 8
	Private Const DefaultIndexCountry As Integer = 0
	''' <summary>
	''' Positions of the buttons on tlbMain. Separator0 has no case in tlbMain_ButtonClick, so a
	''' click there does nothing.
	''' </summary>
	Private Enum ToolBarIndex
		NewInsurer = 0
		OpenInsurer = 1
		Separator0 = 2
		Save = 3
		SaveAndClose = 4
	End Enum

	''' <summary>
	''' Builds an InvoicesDataSet request with one Invoice parent row and one SiteNo, PatientID,
	''' RoleID and DateRange child row. The insurer identifier fills PatientID and the provider
	''' identifier fills RoleID.
	''' </summary>
	Public Shared Function Invoices(ByVal objInsurerDataSet As InsurerDataSet, ByVal objProviderDataSet As ProviderDataSet, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strModify As String) As DataSet
		Dim objDataSet As New InvoicesDataSet
		Dim objDateRange As InvoicesDataSet.DateRange
		Dim objInsurerID As InsurerDataSet.InsurerID
		Dim objProviderID As ProviderDataSet.RoleID
		Dim objInvoice As InvoicesDataSet.Invoice
		Dim objPatientID As InvoicesDataSet.PatientID
		Dim objRoleID As InvoicesDataSet.RoleID
		Dim objSiteNo As InvoicesDataSet.SiteNo

		' Rows are added before their columns are filled, so constraint checks are turned off for
		' the whole request.
		objDataSet.EnforceConstraints = False

		objInvoice = objDataSet.Invoices.NewInvoice
		objDataSet.Invoices.AddInvoice(objInvoice)
		' Len used as a Boolean: an empty or Nothing strModify leaves ModifyRead unset.
		If Len(strModify) Then
			objInvoice.ModifyRead = strModify
		End If

		objSiteNo = objDataSet.SiteNos.NewSiteNo
		objSiteNo.SetParentRow(objInvoice)
		objDataSet.SiteNos.AddSiteNo(objSiteNo)
		' The Using block closes the registry key once the site number has been read.
		Using objKey As RegistryKey = RegistryKeyLocalMachine
			objSiteNo._NameSpace = CType(objKey.GetValue("SiteNo"), String)
		End Using

		objPatientID = objDataSet.PatientIDs.NewPatientID
		objPatientID.SetParentRow(objInvoice)
		objDataSet.PatientIDs.AddPatientID(objPatientID)

		'Search
		For Each objInsurerID In objInsurerDataSet.InsurerIDs
			objPatientID.Identifier = objInsurerID.Identifier
		Next

		objRoleID = objDataSet.RoleIDs.NewRoleID
		objRoleID.SetParentRow(objInvoice)
		objDataSet.RoleIDs.AddRoleID(objRoleID)

		'Search
		For Each objProviderID In objProviderDataSet.RoleIDs
			objRoleID.Identifier = objProviderID.Identifier
		Next

		objDateRange = objDataSet.DateRanges.NewDateRange
		objDateRange.SetParentRow(objInvoice)
		objDataSet.DateRanges.AddDateRange(objDateRange)

		' .Date drops the time of day, so both bounds sit at midnight of their days.
		objDateRange.BegDate = dtmBegDate.Date
		objDateRange.EndDate = dtmEndDate.Date

		Return objDataSet
	End Function

	''' <summary>
	''' Returns a new read-only handle to the program's settings key on each call. Callers wrap it
	''' in Using so it gets closed.
	''' </summary>
	Private Shared ReadOnly Property RegistryKeyLocalMachine() As RegistryKey
		Get
			Return Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
		End Get
	End Property

	Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
		' The clicked button is matched by its position in the Buttons collection, so reordering
		' the buttons means changing ToolBarIndex.
		Select Case tlbMain.Buttons.IndexOf(e.Button)
			Case ToolBarIndex.NewInsurer
				mnuNewInsurer_Click(Me, Nothing)
			Case ToolBarIndex.OpenInsurer
				mnuOpenInsurer_Click(Me, Nothing)
			Case ToolBarIndex.Save
				Save()
			Case ToolBarIndex.SaveAndClose
				SaveAndClose()
		End Select
	End Sub

	Private Sub Insurer_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
		CloseForm(Me)
	End Sub

	Private Sub Insurer_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		' ClosingForm returns True to keep the form open, for example when unsaved changes are not
		' to be abandoned.
		e.Cancel = ClosingForm(Me)
	End Sub

	Private Sub cbo_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboProv.Leave
		' Province codes are uppercased when focus leaves, so they are compared and saved in
		' capitals.
		CType(sender, ComboBox).Text = UCase(CType(sender, ComboBox).Text)
	End Sub

	Private Sub txtName_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.DoubleClick
		mnuOpenInsurer_Click(Me, Nothing)
	End Sub

	Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtExt1.KeyPress, txtArea1.KeyPress, txtSuffix1.KeyPress, txtExt2.KeyPress, txtArea2.KeyPress, txtSuffix2.KeyPress, txtPrefix2.KeyPress, txtPrefix1.KeyPress
		' Evaluates as (not backspace And below "0") Or above "9". Characters below "0" other than
		' backspace are swallowed, as is anything above "9".
		e.Handled = (e.KeyChar <> ChrW(Keys.Back)) And (e.KeyChar < "0") Or (e.KeyChar > "9")
	End Sub

	Private Sub txtArea1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArea1.TextChanged
		' Moves to the next part of the number once the area code is full. The Focused check stops
		' the jump when the text is set from code, as the DataSet setter does.
		If (Len(txtArea1.Text) = txtArea1.MaxLength) And txtArea1.Focused Then
			txtPrefix1.Focus()
		End If
	End Sub

	Private Sub txtArea2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArea2.TextChanged
		If (Len(txtArea2.Text) = txtArea2.MaxLength) And txtArea2.Focused Then
			txtPrefix2.Focus()
		End If
	End Sub

	Private Sub txtPrefix1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrefix1.TextChanged
		If (Len(txtPrefix1.Text) = txtPrefix1.MaxLength) And txtPrefix1.Focused Then
			txtSuffix1.Focus()
		End If
	End Sub

	Private Sub txtPrefix2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrefix2.TextChanged
		If (Len(txtPrefix2.Text) = txtPrefix2.MaxLength) And txtPrefix2.Focused Then
			txtSuffix2.Focus()
		End If
	End Sub

	Private Sub Insurer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' The two items carry the Ctrl+N and Ctrl+O shortcuts to the same handlers as the toolbar.
		' Each item is then hidden, so no menu entries show.
		Me.ContextMenu = New ContextMenu
		Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuNewInsurer_Click, Shortcut.CtrlN))
		Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuOpenInsurer_Click, Shortcut.CtrlO))
		Dim objMenuItem As MenuItem
		For Each objMenuItem In Me.ContextMenu.MenuItems
			objMenuItem.Visible = False
		Next
	End Sub

	Private Sub Insurer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
		' ResizeForm runs only while the form is an MDI child.
		If Not Me.MdiParent Is Nothing Then
			ResizeForm(Me)
		End If
	End Sub

	''' <summary>
	''' Repaints every field from mobjDataSet. Callers assign Nothing and the form is redrawn from
	''' the stored record.
	''' </summary>
	Private WriteOnly Property DataSet() As DataSet
		Set(ByVal Value As DataSet)
			Dim objAddress As InsurerDataSet.Address
			Dim objAddressRelationCountry As DataRelation
			Dim objAddressRelationProvince As DataRelation
			Dim objAddressRelationAddressType As DataRelation
			Dim objName As InsurerDataSet.Name
			Dim objNameRelation As DataRelation
			Dim objPhoneNo As InsurerDataSet.PhoneNo
			Dim objPhoneNoRelation As DataRelation
			Dim objNameType As InsurerDataSet.NameType
			Dim objAddressType As InsurerDataSet.AddressType
			Dim objCountry As InsurerDataSet.Country
			Dim objProvince As InsurerDataSet.Province
			Dim objPhoneNoType As InsurerDataSet.PhoneNoType
			'Clear
			txtName.Text = Nothing
			'name
			objNameRelation = mobjDataSet.Names.ChildRelations(0)
			For Each objName In mobjDataSet.Names
				For Each objNameType In objName.GetChildRows(objNameRelation)
					If objNameType.Code = "Legal" Then
						txtName.Text = objName.LastName
					End If
				Next
			Next
			'Clear
			txtAddress1.Text = Nothing
			txtAddress2.Text = Nothing
			txtCity.Text = Nothing
			txtPostal.Text = Nothing
			cboProv.SelectedIndex = DefaultIndexProv
			cboCountry.SelectedIndex = DefaultIndexCountry
			'Address
			objAddressRelationProvince = mobjDataSet.Addresses.ChildRelations(0)
			objAddressRelationCountry = mobjDataSet.Addresses.ChildRelations(1)
			objAddressRelationAddressType = mobjDataSet.Addresses.ChildRelations(2)
			For Each objAddress In mobjDataSet.Addresses
				For Each objAddressType In objAddress.GetChildRows(objAddressRelationAddressType)
					If objAddressType.Code = "Primary" Then
						txtAddress1.Text = objAddress.Address1
						txtAddress2.Text = objAddress.Address2
						txtCity.Text = objAddress.City
						txtPostal.Text = objAddress.Postal
						' The combos are blanked first, so a primary address with no province or
						' country row shows empty instead of the default index.
						cboProv.Text = ""
						cboCountry.Text = ""
						For Each objProvince In objAddress.GetChildRows(objAddressRelationProvince)
							cboProv.Text = objProvince.Code
						Next
						For Each objCountry In objAddress.GetChildRows(objAddressRelationCountry)
							cboCountry.Text = objCountry.Code
						Next
					End If
				Next
			Next
			'PhoneNo
			txtArea1.Text = Nothing
			txtPrefix1.Text = Nothing
			txtSuffix1.Text = Nothing
			txtExt1.Text = Nothing
			txtMemo1.Text = Nothing
			txtArea2.Text = Nothing
			txtPrefix2.Text = Nothing
			txtSuffix2.Text = Nothing
			txtExt2.Text = Nothing
			txtMemo2.Text = Nothing
			objPhoneNoRelation = mobjDataSet.PhoneNos.ChildRelations(0)
			For Each objPhoneNo In mobjDataSet.PhoneNos
				For Each objPhoneNoType In objPhoneNo.GetChildRows(objPhoneNoRelation)
					If objPhoneNoType.Code = "Primary" Then
						' Zero means nothing stored, and the box stays blank instead of showing 0.
						If objPhoneNo.AreaCode <> 0 Then
							txtArea1.Text = CType(objPhoneNo.AreaCode, String)
						End If
						If objPhoneNo.PhoneNo <> 0 Then
							' PhoneNo holds prefix and suffix as one number. For 5551234, the
							' prefix is Int(555.1234) = 555 and the suffix is Format(1234, "0000")
							' = "1234". A value of 42 would give prefix "0" and suffix "0042".
							txtPrefix1.Text = CType(Int(objPhoneNo.PhoneNo / 10000), String)
							txtSuffix1.Text = Format(objPhoneNo.PhoneNo Mod 10000, "0000")
						End If
						If objPhoneNo.Extension <> 0 Then
							txtExt1.Text = CType(objPhoneNo.Extension, String)
						End If
						txtMemo1.Text = objPhoneNo.Memo
					End If
					' "Other" rows fill the second phone block in the same way as "Primary" fills
					' the first.
					If objPhoneNoType.Code = "Other" Then
						If objPhoneNo.AreaCode <> 0 Then
							txtArea2.Text = CType(objPhoneNo.AreaCode, String)
						End If
						If objPhoneNo.PhoneNo <> 0 Then
							txtPrefix2.Text = CType(Int(objPhoneNo.PhoneNo / 10000), String)
							txtSuffix2.Text = Format(objPhoneNo.PhoneNo Mod 10000, "0000")
						End If
						If objPhoneNo.Extension <> 0 Then
							txtExt2.Text = CType(objPhoneNo.Extension, String)
						End If
						txtMemo2.Text = objPhoneNo.Memo
					End If
				Next
			Next
		End Set
	End Property

#Region " Interface.IData "

	Private Property IData_DataSet() As System.Data.DataSet Implements _Interface.IData.DataSet
		Get
			Return mobjDataSet
		End Get
		Set(ByVal Value As System.Data.DataSet)
			' ReadExecute turns the passed key data set into a full InsurerDataSet. The fields are
			' repainted from it and the tree is refreshed.
			mobjDataSet = CType(ReadExecute(False, DataServiceType.Insurer, Value, DataSetType.Insurer, ReportType.Insurer, String.Empty, String.Empty), InsurerDataSet)
			Me.DataSet = Nothing
			RefreshTree(Me)
		End Set
	End Property

	''' <summary>
	''' Does nothing; the DataSet setter clears every field itself.
	''' </summary>
	Private Sub IData_Clear() Implements _Interface.IData.Clear
	End Sub

	''' <summary>
	''' Writes the form fields into the given InsurerDataSet. The name, the primary address, the
	''' primary phone and the other phone each follow the same steps: find the typed row, flag it
	''' Deleted when its fields are empty, otherwise update it or add it with its type row.
	''' </summary>
	Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements _Interface.IData.LoadDataSet
		Dim blnHasChanges As Boolean
		Dim blnFound As Boolean
		Dim objAddress As InsurerDataSet.Address = Nothing
		Dim objName As InsurerDataSet.Name = Nothing
		Dim objPhoneNo As InsurerDataSet.PhoneNo = Nothing
		Dim blnHasValue As Boolean
		Dim objAddressRelationCountry As DataRelation
		Dim objAddressRelationProvince As DataRelation
		Dim objAddressType As InsurerDataSet.AddressType
		Dim objAddressRelationAddressType As DataRelation
		Dim objCountry As InsurerDataSet.Country
		Dim objInsurer As InsurerDataSet.Insurer
		Dim objInsurerAssignor As InsurerDataSet.InsurerAssignor
		Dim objInsurerAssignorInsurerID As DataRelation
		Dim objInsurerID As InsurerDataSet.InsurerID
		Dim objInsurerIDDataRelation As DataRelation
		Dim objInsurerSite As InsurerDataSet.InsurerSite
		Dim objInsurerSiteInsurerID As DataRelation
		Dim objInsurerDataSet As InsurerDataSet

		objInsurerDataSet = CType(objDataSet, InsurerDataSet)

		objInsurerAssignorInsurerID = objInsurerDataSet.InsurerIDs.ChildRelations(0)
		objInsurerIDDataRelation = objInsurerDataSet.InsurerIDs.ChildRelations(1)
		objInsurerSiteInsurerID = objInsurerDataSet.InsurerIDs.ChildRelations(2)

		Dim objNameType As InsurerDataSet.NameType
		Dim objNameRelation As DataRelation
		Dim objPhoneNoType As InsurerDataSet.PhoneNoType
		Dim objPhoneNoRelation As DataRelation
		Dim objProvince As InsurerDataSet.Province
		'Insurer
		If objInsurerDataSet.Insurers.Count Then
			objInsurer = objInsurerDataSet.Insurers(0)
		Else
			objInsurer = objInsurerDataSet.Insurers.NewInsurer
			objInsurerDataSet.Insurers.AddInsurer(objInsurer)
			'InsurerID
			objInsurerID = objInsurerDataSet.InsurerIDs.NewInsurerID
			objInsurerID.SetParentRow(objInsurer)
			objInsurerDataSet.InsurerIDs.AddInsurerID(objInsurerID)
			objInsurerID.Identifier = System.Guid.NewGuid.ToString
			'InsurerAssignor
			objInsurerAssignor = objInsurerDataSet.InsurerAssignors.NewInsurerAssignor
			objInsurerAssignor.SetParentRow(objInsurerID)
			objInsurerDataSet.InsurerAssignors.AddInsurerAssignor(objInsurerAssignor)
			objInsurerAssignor.Universe = "GUID"
			'InsurerSite
			objInsurerSite = objInsurerDataSet.InsurerSites.NewInsurerSite
			objInsurerSite.SetParentRow(objInsurerID)
			objInsurerDataSet.InsurerSites.AddInsurerSite(objInsurerSite)
			Using objKey As RegistryKey = RegistryKeyLocalMachine
				objInsurerSite._NameSpace = CType(objKey.GetValue("SiteNo"), String)
			End Using
			objInsurerSite.Universe = "SITENO"
		End If
		'Name
		objNameRelation = objInsurerDataSet.Names.ChildRelations(0)
		' blnHasChanges becomes True once any field has a value or any row exists in the table
		' being checked.
		blnHasValue = Len(RTrim(txtName.Text)) <> 0
		blnHasChanges = blnHasChanges Or blnHasValue
		For Each objName In objInsurerDataSet.Names
			blnHasChanges = True
			For Each objNameType In objName.GetChildRows(objNameRelation)
				If objNameType.Code = "Legal" Then
					blnFound = True
					'Delete
					objName.Deleted = Not blnHasValue
					Exit For
				End If
			Next
			If blnFound Then
				'Update
				Exit For
			End If
		Next
		If blnHasValue Then
			'Add
			If Not blnFound Then
				objName = objInsurerDataSet.Names.NewName
				objName.SetParentRow(objInsurer)
				objInsurerDataSet.Names.AddName(objName)
				objNameType = objInsurerDataSet.NameTypes.NewNameType
				objNameType.SetParentRow(objName)
				objInsurerDataSet.NameTypes.AddNameType(objNameType)
			End If
			objName.LastName = RTrim(txtName.Text)
			For Each objNameType In objName.GetChildRows(objNameRelation)
				objNameType.Code = "Legal"
				objNameType.CodeTable = "NAMETYPE"
			Next
		End If
		'Address
		objAddressRelationProvince = objInsurerDataSet.Addresses.ChildRelations(0)
		objAddressRelationCountry = objInsurerDataSet.Addresses.ChildRelations(1)
		objAddressRelationAddressType = objInsurerDataSet.Addresses.ChildRelations(2)
		blnHasValue = Len(RTrim(txtAddress1.Text)) <> 0 Or Len(RTrim(txtAddress2.Text)) <> 0 Or Len(RTrim(txtCity.Text)) <> 0 Or Len(RTrim(txtPostal.Text)) <> 0
		blnHasChanges = blnHasChanges Or blnHasValue
		blnFound = False
		For Each objAddress In objInsurerDataSet.Addresses
			blnHasChanges = True
			For Each objAddressType In objAddress.GetChildRows(objAddressRelationAddressType)
				If objAddressType.Code = "Primary" Then
					blnFound = True
					'Delete
					objAddress.Deleted = Not blnHasValue
					Exit For
				End If
			Next
			If blnFound Then
				'Update
				Exit For
			End If
		Next
		If blnHasValue Then
			'Add
			If Not blnFound Then
				objAddress = objInsurerDataSet.Addresses.NewAddress
				objAddress.SetParentRow(objInsurer)
				objInsurerDataSet.Addresses.AddAddress(objAddress)
				objAddressType = objInsurerDataSet.AddressTypes.NewAddressType
				objAddressType.SetParentRow(objAddress)
				objInsurerDataSet.AddressTypes.AddAddressType(objAddressType)
			End If
			objAddress.Address1 = RTrim(txtAddress1.Text)
			objAddress.Address2 = RTrim(txtAddress2.Text)
			objAddress.City = RTrim(txtCity.Text)
			objAddress.Postal = RTrim(txtPostal.Text)
			' GetUpperBound(0) < 0 means the address has no province row yet. One is created only
			' when a province is entered.
			If Len(cboProv.Text) <> 0 And (objAddress.GetChildRows(objAddressRelationProvince).GetUpperBound(0) < 0) Then
				objProvince = objInsurerDataSet.Provinces.NewProvince
				objProvince.SetParentRow(objAddress)
				objInsurerDataSet.Provinces.AddProvince(objProvince)
			End If
			For Each objProvince In objAddress.GetChildRows(objAddressRelationProvince)
				objProvince.Code = cboProv.Text
				' An existing province row whose code is cleared keeps the row but gets an empty
				' CodeTable.
				objProvince.CodeTable = CType(IIf(Len(objProvince.Code) <> 0, "PROVINCE", ""), String)
			Next
			If Len(cboCountry.Text) <> 0 And (objAddress.GetChildRows(objAddressRelationCountry).GetUpperBound(0) < 0) Then
				objCountry = objInsurerDataSet.Countries.NewCountry
				objCountry.SetParentRow(objAddress)
				objInsurerDataSet.Countries.AddCountry(objCountry)
			End If
			For Each objCountry In objAddress.GetChildRows(objAddressRelationCountry)
				objCountry.Code = cboCountry.Text
				objCountry.CodeTable = CType(IIf(Len(objCountry.Code) <> 0, "COUNTRY", ""), String)
			Next
			For Each objAddressType In objAddress.GetChildRows(objAddressRelationAddressType)
				objAddressType.Code = "Primary"
				objAddressType.CodeTable = "ADDRESSTYPE"
			Next
		End If
		'PhoneNo
		objPhoneNoRelation = objInsurerDataSet.PhoneNos.ChildRelations(0)
		' Prefixing "0" lets empty boxes convert: "" becomes "0", which is 0, and "415" becomes
		' "0415", which is 415.
		blnHasValue = CInt("0" & txtArea1.Text) <> 0 Or CInt("0" & txtPrefix1.Text) <> 0 Or CInt("0" & txtSuffix1.Text) <> 0 Or CInt("0" & txtExt1.Text) <> 0 Or Len(RTrim(txtMemo1.Text)) <> 0
		blnHasChanges = blnHasChanges Or blnHasValue
		blnFound = False
		For Each objPhoneNo In objInsurerDataSet.PhoneNos
			blnHasChanges = True
			For Each objPhoneNoType In objPhoneNo.GetChildRows(objPhoneNoRelation)
				If objPhoneNoType.Code = "Primary" Then
					blnFound = True
					'Delete
					objPhoneNo.Deleted = Not blnHasValue
					Exit For
				End If
			Next
			If blnFound Then
				'Update
				Exit For
			End If
		Next
		If blnHasValue Then
			'Add
			If Not blnFound Then
				objPhoneNo = objInsurerDataSet.PhoneNos.NewPhoneNo
				objPhoneNo.SetParentRow(objInsurer)
				objInsurerDataSet.PhoneNos.AddPhoneNo(objPhoneNo)
				objPhoneNoType = objInsurerDataSet.PhoneNoTypes.NewPhoneNoType
				objPhoneNoType.SetParentRow(objPhoneNo)
				objInsurerDataSet.PhoneNoTypes.AddPhoneNoType(objPhoneNoType)
			End If
			' SequenceNo 1 marks the primary number and 2 marks the other number.
			objPhoneNo.SequenceNo = 1
			objPhoneNo.AreaCode = CInt("0" & txtArea1.Text)
			' This reverses the split in the DataSet setter. Prefix "555" with suffix "0042" gives
			' 555 * 10000 + 42 = 5550042.
			objPhoneNo.PhoneNo = CInt("0" & txtPrefix1.Text) * 10000 + CInt("0" & txtSuffix1.Text)
			objPhoneNo.Extension = CInt("0" & txtExt1.Text)
			objPhoneNo.Memo = RTrim(txtMemo1.Text)
			For Each objPhoneNoType In objPhoneNo.GetChildRows(objPhoneNoRelation)
				objPhoneNoType.Code = "Primary"
				objPhoneNoType.CodeTable = "PHONENOTYPE"
			Next
		End If
		blnHasValue = CInt("0" & txtArea2.Text) <> 0 Or CInt("0" & txtPrefix2.Text) <> 0 Or CInt("0" & txtSuffix2.Text) <> 0 Or CInt("0" & txtExt2.Text) <> 0 Or Len(RTrim(txtMemo2.Text)) <> 0
		blnHasChanges = blnHasChanges Or blnHasValue
		blnFound = False
		' The search starts over among all PhoneNos and looks for the "Other" type row.
		For Each objPhoneNo In objInsurerDataSet.PhoneNos
			For Each objPhoneNoType In objPhoneNo.GetChildRows(objPhoneNoRelation)
				If objPhoneNoType.Code = "Other" Then
					blnFound = True
					'Delete
					objPhoneNo.Deleted = Not blnHasValue
					Exit For
				End If
			Next
			If blnFound Then
				'Update
				Exit For
			End If
		Next
		If blnHasValue Then
			'Add
			If Not blnFound Then
				objPhoneNo = objInsurerDataSet.PhoneNos.NewPhoneNo
				objPhoneNo.SetParentRow(objInsurer)
				objInsurerDataSet.PhoneNos.AddPhoneNo(objPhoneNo)
				objPhoneNoType = objInsurerDataSet.PhoneNoTypes.NewPhoneNoType
				objPhoneNoType.SetParentRow(objPhoneNo)
				objInsurerDataSet.PhoneNoTypes.AddPhoneNoType(objPhoneNoType)
			End If
			objPhoneNo.SequenceNo = 2
			objPhoneNo.AreaCode = CInt("0" & txtArea2.Text)
			objPhoneNo.PhoneNo = CInt("0" & txtPrefix2.Text) * 10000 + CInt("0" & txtSuffix2.Text)
			objPhoneNo.Extension = CInt("0" & txtExt2.Text)
			objPhoneNo.Memo = RTrim(txtMemo2.Text)
			For Each objPhoneNoType In objPhoneNo.GetChildRows(objPhoneNoRelation)
				objPhoneNoType.Code = "Other"
				objPhoneNoType.CodeTable = "PHONENOTYPE"
			Next
		End If
		' With no field values and no existing rows, every change made here is undone, including a
		' newly created Insurer row. An untouched new form then compares as unchanged.
		If Not blnHasChanges Then
			objInsurerDataSet.RejectChanges()
		End If
	End Sub

#End Region

#Region " Interface.IRecord "

	Private Function IRecord_Compare() As Boolean Implements _Interface.IRecord.Compare
		Dim objDataProcess As DataProcess
		' Works on a copy, so mobjDataSet keeps the stored state. DataProcess.Compare then judges
		' the copy's changes.
		mobjLoadDataSet = CType(mobjDataSet.Copy, InsurerDataSet)
		IData_LoadDataSet(mobjLoadDataSet)
		objDataProcess = New DataProcess
		Return objDataProcess.Compare(mobjLoadDataSet)
	End Function

	Private Function IRecord_Delete() As Boolean Implements _Interface.IRecord.Delete
		' Uses the copy built by IRecord_Compare.
		Return DeleteExecute(mobjLoadDataSet, Me)
	End Function

	Private Function IRecord_Description() As String Implements _Interface.IRecord.Description
		Dim objName As InsurerDataSet.Name
		Dim strLegalName As String = Nothing
		' Takes the LastName of the last Name row, whatever its type. An empty result becomes
		' "New".
		For Each objName In mobjDataSet.Names
			strLegalName = objName.LastName
		Next
		If Len(strLegalName) = 0 Then
			strLegalName = "New"
		End If
		Return "Insurer, " & strLegalName
	End Function

	Private Function IRecord_FetchData(ByVal objDataRow As DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As DataSet Implements _Interface.IRecord.FetchData
		Dim objDataSet As DataSet
		' Statement reports need the provider chosen on the main toolbar. Without it, an empty
		' StatementDataSet is returned after the message.
		Dim strOverride As String = CType(objDataRow, ReportsDataSet.Report).Override
		If CType(objDataRow, ReportsDataSet.Report).DataSetType = DataSetType.Statement Then
			objDataSet = New StatementDataSet
			If HeroApplication.Provider Is Nothing Then
				MsgBox("Please ensure a Provider is selected on the main toolbar.", MsgBoxStyle.Exclamation, Text)
			Else
				If Len(strOverride) = 0 Then
					' With no override on the report row, the form's Name is sent as the modify
					' value.
					strOverride = Name
				End If
				objDataSet = ReadExecute(Not objDataRow Is Nothing, DataServiceType.Invoices, Invoices(mobjDataSet, HeroApplication.Provider, dtmBegDate, dtmEndDate, strOverride), DataSetType.Statement, ReportType.StatementTrial, Text, String.Empty)
			End If
		Else
			' Any other report type is fed straight from the stored record.
			objDataSet = mobjDataSet
		End If
		Return objDataSet
	End Function

	Private Function IRecord_OkCOpy() As Boolean Implements _Interface.IRecord.OkCOpy
		Return True
	End Function

	Private Function IRecord_OkDelete() As Boolean Implements _Interface.IRecord.OkDelete
		Return OkDeleteExecute(mobjDataSet)
	End Function

	Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements _Interface.IRecord.Print
		' A zero Insurers count means the record was never read or saved, so there is nothing on
		' the server to report on.
		If mobjDataSet.Insurers.Count Then
			PrintExecute(intPrintType, Name, Me, #12/30/1899#, #12/30/1899#, String.Empty, String.Empty, Nothing)
		Else
			MsgBox("New record.  Please save it before running a report.", MsgBoxStyle.Exclamation, Text)
		End If
		Return True
	End Function

	Private Function IRecord_Save() As Boolean Implements _Interface.IRecord.Save
		' Saves mobjLoadDataSet and refreshes the tree on success. When WriteExecute fails, the
		' function ends without a Return and yields False.
		If WriteExecute(DataServiceType.Insurer, mobjLoadDataSet, Me, New FindInsurer, mobjDataSet, mblnOverRide, Nothing, 0, False, 0, Nothing, False) Then
			RefreshTree(Me)
			Return True
		End If
	End Function

	Private Sub IRecord_Copy() Implements _Interface.IRecord.Copy
		' The fields keep their text, but the stored record becomes an empty set. The next
		' IData_LoadDataSet then creates a new Insurer with a new GUID from the copied values.
		mobjDataSet = New InsurerDataSet
		mobjDataSet.EnforceConstraints = False
		RefreshTree(Me)
	End Sub

	Private Sub IRecord_Refresh() Implements _Interface.IRecord.Refresh
		' Re-reads the record through the IData.DataSet property.
		RefreshExecute(CType(Me, _Interface.IData).DataSet, Me)
	End Sub

	Private Sub IRecord_Undo() Implements _Interface.IRecord.Undo
		' Discards field edits by repainting from mobjDataSet.
		Me.DataSet = Nothing
		RefreshTree(Me)
	End Sub

#End Region

#Region " Popup menu handlers "

	' will create an entirely new insurer after checking that the existing has been
	' saved or it's OK to abandon changes.
	Private Sub mnuNewInsurer_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		' The fields are repainted from mobjDataSet only when ClosingForm allows the current edits
		' to be dropped.
		If Not ClosingForm(Me) Then
			IData_Clear()
			Me.DataSet = Nothing
		End If
	End Sub

	' opens the find dialog and will re-populate the form with the selected insurer, after 
	' checking that the existing has been saved or it's OK to abandon changes.
	Private Sub mnuOpenInsurer_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim objFindInsurer As FindInsurer
		objFindInsurer = New FindInsurer
		' The find dialog is chosen first, and the unsaved-changes check follows. DoEvents lets
		' the dialog finish closing before any prompt appears. The dialog is disposed on every
		' path.
		If objFindInsurer.ShowDialog = DialogResult.OK Then
			System.Windows.Forms.Application.DoEvents()
			If Not ClosingForm(Me) Then
				System.Windows.Forms.Application.DoEvents()
				WaitCursor(True)
				IData_Clear()
				CType(Me, _Interface.IData).DataSet = CType(objFindInsurer, _Interface.IData).DataSet
				WaitCursor(False)
			End If
		End If
		objFindInsurer.Dispose()
	End Sub

#End Region

End Class
