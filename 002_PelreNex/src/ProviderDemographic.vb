' Provides a user control that edits one provider's demographic record held in a typed
' ProviderDataSet: operator and office codes, dates, legal name, primary address, two phone
' numbers and a grid of roles. The parent form hands the dataset over through the IData.DataSet
' setter. That setter pulls the dataset from the parent and calls the private DataSet setter,
' which copies rows into controls and asks ctlGrid to load. ctlGrid calls back through its events
' for layout, caption, row data and defaults. IData_LoadDataSet runs the other way: it writes
' control and grid values into a dataset, creates missing child rows and flags vanished ones
' through their Deleted column. Both directions find rows by code values such as Legal, Primary,
' Other and LocalGuid, and pick child relations by position, so they depend on the same relation
' order in the dataset schema.
Option Explicit On 

Imports System.ComponentModel
Imports HeroClass
Imports HeroClass._Interface

Public Class ProviderDemographic
    Inherits System.Windows.Forms.UserControl
    Implements _Interface.IData

	''' <summary>
	''' Index selected in cboTitle before the names are scanned; it stays selected when no Legal
	''' name row supplies a title.
	''' </summary>
	Private Const DefaultIndexTitle As Integer = 4
	''' <summary>
	''' Index selected in cboProv before the primary address is scanned; a matching address then
	''' overwrites the combo text, blank if the address has no province row.
	''' </summary>
	Private Const DefaultIndexProv As Integer = 8
	''' <summary>
	''' Index selected in cboCountry before the primary address is scanned; a matching address with
	''' no country row leaves the combo blank.
	''' </summary>
	Private Const DefaultIndexCountry As Integer = 0
	''' <summary>
	''' Appended to the control's Name to build the string returned by ctlGrid's RegistryKey event;
	''' for example a Name of X gives X1003.
	''' </summary>
	Private Const GridVersion As Integer = 1003

	''' <summary>
	''' Grid column positions. The order must match the order in which ctlGrid_BuildLayout adds
	''' columns, and the lookup ColumnCode/ColumnDescription literals there (1 and 2, 4 and 5, 6 and
	''' 7) are these same values.
	''' </summary>
	Private Enum ColumnIndex As Integer
		GroupNo = 0
		Role
		RoleDescription
		LocationCode
		Speciality
		SpecialityDescription
		Suffix
		SuffixDescription
	End Enum

	''' <summary>
	''' Positions of tlbMain buttons, separators included, because tlbMain_ButtonClick maps a click
	''' through Buttons.IndexOf; inserting or removing a toolbar button shifts every later case.
	''' </summary>
	Private Enum ToolBarIndex As Integer
		NewProvider
		OpenProvider
		Separator0
		Save
		SaveAndClose
		Separator1
		LookUp
		Separator2
		DeleteItem
		Separator3
		PrepareMri
	End Enum

#Region " DAL Variables "

	''' <summary>
	''' Dataset the controls display. Only the IData.DataSet setter assigns it, taking it from the
	''' parent form's dataset; the DataSet setter, RowCount and ctlGrid_DataLoad read it.
	''' IData_LoadDataSet declares a local of the same name and writes to its argument instead.
	''' </summary>
	Private mobjDataSet As ProviderDataSet

#End Region

#Region " Windows Form Designer generated code "

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

#End Region

	''' <summary>
	''' Group number of the grid's current row; when no row is current (Row below 0) the getter
	''' falls through and returns Nothing.
	''' </summary>
	Public ReadOnly Property GroupNo() As String
		Get
			If ctlGrid.Row >= 0 Then
				Return CType(ctlGrid.Item(ctlGrid.Row, ColumnIndex.GroupNo), String)
			End If
		End Get
	End Property

	''' <summary>
	''' Opens the application's settings key under HKEY_LOCAL_MACHINE read-only; the caller owns the
	''' returned key and disposes it with Using, as IData_LoadDataSet does when reading SiteNo.
	''' </summary>
	Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
		Get
			Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
		End Get
	End Property

	''' <summary>
	''' A grid row counts as filled in only when both its group number and role cells are non-empty;
	''' And evaluates both cells. Used to allow appending a new row and to choose which rows are
	''' saved.
	''' </summary>
	Private ReadOnly Property ValidRow(ByVal intRow As Integer) As Boolean
		Get
			Return Len(CStr(ctlGrid.Item(intRow, ColumnIndex.GroupNo))) <> 0 And Len(CStr(ctlGrid.Item(intRow, ColumnIndex.Role))) <> 0
		End Get
	End Property

	''' <summary>
	''' Maps a toolbar click to the matching menu handler, application save call or grid action.
	''' Separator positions never match a case, and PrepareMri has no case here; its Pushed state is
	''' only read when saving.
	''' </summary>
	Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
		Select Case tlbMain.Buttons.IndexOf(e.Button)
			Case ToolBarIndex.NewProvider
				Call mnuNewProvider_Click(Me, Nothing)

			Case ToolBarIndex.OpenProvider
				Call mnuOpenProvider_Click(Me, Nothing)

			Case ToolBarIndex.Save
				Call HeroApplication.Save()

			Case ToolBarIndex.SaveAndClose
				Call HeroApplication.SaveAndClose()

			Case ToolBarIndex.LookUp
				Call ctlGrid.LookUpCode()

			Case ToolBarIndex.DeleteItem
				Call ctlGrid.DeleteItem()
		End Select
	End Sub

	''' <summary>
	''' Builds a context menu whose two items carry the Ctrl+N and Ctrl+O shortcuts for new and open
	''' provider; the items have no text and are all hidden, so the popup shows none of them.
	''' </summary>
	Private Sub ProviderDemographic_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		ContextMenu = New ContextMenu
		ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuNewProvider_Click, Shortcut.CtrlN))
		ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuOpenProvider_Click, Shortcut.CtrlO))

		Dim objMenuItem As MenuItem
		For Each objMenuItem In ContextMenu.MenuItems
			objMenuItem.Visible = False
		Next
	End Sub

	''' <summary>
	''' Stretches the grid to the full client width and from its top edge down to the bottom of the
	''' control.
	''' </summary>
	Private Sub ProviderDemographic_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
		ctlGrid.Width = ClientSize.Width
		ctlGrid.Height = ClientSize.Height - ctlGrid.Top
	End Sub

	''' <summary>
	''' Number of rows the grid should show: all role rows, less one when any RoleIDType has the
	''' code LocalGuid, the role IData_LoadDataSet creates for a new provider. For example 3 roles
	''' with one LocalGuid ID give 2. Several LocalGuid types still subtract only 1, because the
	''' value is set to 1, not incremented.
	''' </summary>
	Private ReadOnly Property RowCount() As Integer
		Get
			Dim intRowCount As Integer

			Dim objRoleID As ProviderDataSet.RoleIDType
			For Each objRoleID In mobjDataSet.RoleIDTypes
				If objRoleID.Code = "LocalGuid" Then
					intRowCount = 1
				End If
			Next

			RowCount = mobjDataSet.Roles.Count - intRowCount
		End Get
	End Property

	Private Sub cbo_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
		CType(sender, ComboBox).Text = UCase(CType(sender, ComboBox).Text)
	End Sub

	''' <summary>
	''' Lets only digits and Backspace through to the phone fields; setting Handled discards any
	''' other keystroke.
	''' </summary>
	Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtExt1.KeyPress, txtArea1.KeyPress, txtPrefix1.KeyPress, txtSuffix1.KeyPress, txtArea2.KeyPress, txtPrefix2.KeyPress, txtSuffix2.KeyPress, txtExt2.KeyPress
		e.Handled = (e.KeyChar <> ControlChars.Back) And (e.KeyChar < "0" Or e.KeyChar > "9")
	End Sub

	''' <summary>
	''' Moves focus to the prefix field once the area code reaches MaxLength. The Focused test keeps
	''' this from firing when the DataSet setter fills the field in code.
	''' </summary>
	Private Sub txtArea1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArea1.TextChanged
		If Len(txtArea1.Text) = txtArea1.MaxLength And txtArea1.Focused Then
			txtPrefix1.Focus()
		End If
	End Sub

	''' <summary>
	''' Same auto-advance for the second phone number's area code.
	''' </summary>
	Private Sub txtArea2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArea2.TextChanged
		If Len(txtArea2.Text) = txtArea2.MaxLength And txtArea2.Focused Then
			txtPrefix2.Focus()
		End If
	End Sub

	''' <summary>
	''' Moves on to the suffix once the prefix is full, again only while the user is typing in it.
	''' </summary>
	Private Sub txtPrefix1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrefix1.TextChanged
		If Len(txtPrefix1.Text) = txtPrefix1.MaxLength And txtPrefix1.Focused Then
			txtSuffix1.Focus()
		End If
	End Sub

	''' <summary>
	''' Same auto-advance for the second phone number's prefix.
	''' </summary>
	Private Sub txtPrefix2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrefix2.TextChanged
		If Len(txtPrefix2.Text) = txtPrefix2.MaxLength And txtPrefix2.Focused Then
			txtSuffix2.Focus()
		End If
	End Sub

	''' <summary>
	''' Double-clicking a name or provider number field opens the provider search, as Ctrl+O does.
	''' </summary>
	Private Sub txt_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLastName.DoubleClick, txtFirstName.DoubleClick, txtProviderNo.DoubleClick
		Call mnuOpenProvider_Click(Me, Nothing)
	End Sub

	''' <summary>
	''' Refreshes every control from mobjDataSet. The value passed in is ignored; the only caller
	''' assigns Nothing after setting mobjDataSet, so the field must be set first. Each section
	''' first resets its controls to defaults and then copies from matching rows; when several rows
	''' match, the last one read wins. The grid is reloaded last.
	''' </summary>
	Private WriteOnly Property DataSet() As DataSet
		Set(ByVal objDataSet As DataSet)
			' Provider fields: with no provider row the defaults stay, including 1/1/1900 for the
			' three date pickers and a disabled, unpushed PrepareMri button.
			btnPrepareMri.Enabled = False
			btnPrepareMri.Pushed = False
			txtOperatorCode.Text = Nothing
			txtOfficeCode.Text = Nothing
			txtEmail.Text = Nothing
			dtpBeginDate.Value = #1/1/1900#
			dtpExpiryDate.Value = #1/1/1900#
			txtProviderNo.Text = Nothing
			dtpSubmitDate.Value = #1/1/1900#
			Dim objProvider As ProviderDataSet.Provider
			For Each objProvider In mobjDataSet.Providers
				txtOperatorCode.Text = objProvider.OperatorCode
				txtOfficeCode.Text = objProvider.OfficeCode
				txtEmail.Text = objProvider.Email
				dtpBeginDate.Value = objProvider.BegDate
				dtpExpiryDate.Value = objProvider.EndDate
				' The PrepareMri button is enabled only for a provider flagged ApprovedDisk.
				btnPrepareMri.Enabled = objProvider.ApprovedDisk
				btnPrepareMri.Pushed = objProvider.PrepareMri
				dtpSubmitDate.Value = objProvider.SubmitDate
			Next

			txtFirstName.Text = Nothing
			txtLastName.Text = Nothing
			txtMiddleName.Text = Nothing
			cboTitle.SelectedIndex = DefaultIndexTitle
			' First child relation of the Names table serves as the Name-to-NameType link; only a
			' name whose type row has code Legal fills the name fields.
			Dim objRelations As DataRelation = CType(mobjDataSet.Names, DataTable).ChildRelations.Item(0)

			Dim objName As ProviderDataSet.Name
			For Each objName In mobjDataSet.Names
				For Each objNameType As ProviderDataSet.NameType In objName.GetChildRows(objRelations)
					If objNameType.Code = "Legal" Then
						txtFirstName.Text = objName.FirstName
						txtLastName.Text = objName.LastName
						txtMiddleName.Text = objName.MiddleName
						cboTitle.Text = objName.Title
					End If
				Next
			Next

			txtAddress1.Text = Nothing
			txtAddress2.Text = Nothing
			txtCity.Text = Nothing
			txtPostal.Text = Nothing
			cboProv.SelectedIndex = DefaultIndexProv
			cboCountry.SelectedIndex = DefaultIndexCountry
			' Address child relations are taken by position: 0 province, 1 country, 2 address
			' type. IData_LoadDataSet uses the same positions.
			Dim objRelationProvince As DataRelation = CType(mobjDataSet.Addresses, DataTable).ChildRelations.Item(0)
			Dim objRelationCountry As DataRelation = CType(mobjDataSet.Addresses, DataTable).ChildRelations.Item(1)
			Dim objRelationAddressType As DataRelation = CType(mobjDataSet.Addresses, DataTable).ChildRelations.Item(2)

			Dim objAddress As ProviderDataSet.Address
			For Each objAddress In mobjDataSet.Addresses
				For Each objAddressType As ProviderDataSet.AddressType In objAddress.GetChildRows(objRelationAddressType)
					If objAddressType.Code = "Primary" Then
						txtAddress1.Text = objAddress.Address1
						txtAddress2.Text = objAddress.Address2
						txtCity.Text = objAddress.City
						txtPostal.Text = objAddress.Postal
						' Combos are blanked before the province and country child rows are read,
						' so a primary address without them shows empty combos rather than the
						' defaults.
						cboProv.Text = ""
						cboCountry.Text = ""

						Dim objProvince As ProviderDataSet.Province
						For Each objProvince In objAddress.GetChildRows(objRelationProvince)
							cboProv.Text = objProvince.Code
						Next

						Dim objCountry As ProviderDataSet.Country
						For Each objCountry In objAddress.GetChildRows(objRelationCountry)
							cboCountry.Text = objCountry.Code
						Next
					End If
				Next
			Next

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

			' Phone section: the row typed Primary fills the first set of fields and the row typed
			' Other fills the second.
			Dim objRelationPhoneNoType As DataRelation = CType(mobjDataSet.PhoneNos, DataTable).ChildRelations.Item(0)

			Dim objPhoneNo As ProviderDataSet.PhoneNo
			Dim objPhoneNoType As ProviderDataSet.PhoneNoType
			For Each objPhoneNo In mobjDataSet.PhoneNos
				For Each objPhoneNoType In objPhoneNo.GetChildRows(objRelationPhoneNoType)
					If objPhoneNoType.Code = "Primary" Then
						' A zero area code, number or extension leaves its field empty rather than
						' showing 0.
						If objPhoneNo.AreaCode <> CInt(0) Then
							txtArea1.Text = objPhoneNo.AreaCode
						End If

						If objPhoneNo.PhoneNo <> CInt(0) Then
							' PhoneNo holds the prefix and suffix as one number, prefix times
							' 10000 plus suffix. For example 5551234 gives prefix 555 (Int drops
							' the fraction of 555.1234) and suffix 1234; 5550012 gives 555 and,
							' through the 0000 format, 0012.
							txtPrefix1.Text = Int(objPhoneNo.PhoneNo / 10000)
							txtSuffix1.Text = Format(objPhoneNo.PhoneNo Mod 10000, "0000")
						End If

						If objPhoneNo.Extension <> CInt(0) Then
							txtExt1.Text = objPhoneNo.Extension
						End If

						txtMemo1.Text = objPhoneNo.Memo
					End If

					If objPhoneNoType.Code = "Other" Then
						If objPhoneNo.AreaCode <> CInt(0) Then
							txtArea2.Text = objPhoneNo.AreaCode
						End If

						If objPhoneNo.PhoneNo <> CInt(0) Then
							' Same split for the Other number.
							txtPrefix2.Text = Int(objPhoneNo.PhoneNo / 10000)
							txtSuffix2.Text = Format(objPhoneNo.PhoneNo Mod 10000, "0000")
						End If

						If objPhoneNo.Extension <> CInt(0) Then
							txtExt2.Text = objPhoneNo.Extension
						End If

						txtMemo2.Text = objPhoneNo.Memo
					End If
				Next
			Next

			' Asks the grid to reload with RowCount rows; ctlGrid then raises DataLoad to fill
			' them.
			Call ctlGrid.LoadData(RowCount)
		End Set
	End Property

	''' <summary>
	''' Defines grid columns in ColumnIndex order. Each code column and its description column share
	''' one LookUpInfo; its ColumnCode and ColumnDescription give those two column positions, and
	''' its Data lists code,description pairs separated by |.
	''' </summary>
	Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
		'Group No.
		ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.gdtString, "Grp.", "Group #", 30, 4, True, False, False, False, False, Nothing))

		'Role
		Dim objLookup As New HeroControl.LookUpInfo
		With objLookup
			.ColumnCode = 1
			.ColumnDescription = 2
			.ColumnSearch = 1
			.Data = "AD1,Admitting 1|" & _
					"AD2,Admitting 2|" & _
					"AD3,Admitting 3|" & _
					"AD4,Admitting 4|" & _
					"AD5,Admitting 5|" & _
					"PH1,Physician 1|" & _
					"PH2,Physician 2|" & _
					"PH3,Physician 3|" & _
					"PH4,Physician 4|" & _
					"PH5,Physician 5|" & _
					"PP1,Primary Care Provider 1|" & _
					"PP2,Primary Care Provider 2|" & _
					"PP3,Primary Care Provider 3|" & _
					"PP4,Primary Care Provider 4|" & _
					"PP5,Primary Care Provider 5|" & _
					"SP1,Specialist 1|" & _
					"SP2,Specialist 2|" & _
					"SP3,Specialist 3|" & _
					"SP4,Specialist 4|" & _
					"SP5,Specialist 5|" & _
					"REF,Referring"
			.Name = "LookUp Role"
			.Height = 436
			.Width = 180
			.WidthCode = 45
		End With
		' Role and Role Description take the same lookup object built above.
		ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.gdtString, "Role", Nothing, 30, 0, False, True, False, True, True, objLookup))
		ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.gdtString, "Role Description", Nothing, 120, 0, False, False, False, True, False, objLookup))

		'Location Code
		ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.gdtString, "Loc.", "Location Code", 30, 4, True, False, False, False, False, Nothing))

		'Speciality
		objLookup = New HeroControl.LookUpInfo
		With objLookup
			' 4 and 5 are ColumnIndex.Speciality and SpecialityDescription.
			.ColumnCode = 4
			.ColumnDescription = 5
			.ColumnSearch = 4
			' Entry 00 Family Practice matches the speciality default written by
			' ctlGrid_DefaultLoad, so the two must stay in step.
			.Data = "00,Family Practice|01,Anaesthesia|02,Dermatology|03,General Surgery|04,Neurosurgery|" & _
					"06,Orthopaedic Surgery|07,Geriatrics|08,Plastic Surgery|09,Cardiovascular Surgery|" & _
					"12,Emergency Medicine|13,Internal Medicine|18,Neurology|19,Psychiatry|20,Obstetrics " & _
					"& Gynaecology|22,Genetics|23,Ophthalmology|24,Otolaryngology|26,Paediatrics|27,Non-" & _
					"medical Lab. Director|28,Pathology|29,Microbiology|30,Clinical Biochemistry|31,Physical" & _
					" Medicine|33,Diagnostic Radiology|34,Therapeutic Radiology|35,Urology|41,Gaestroenterology|" & _
					"47,Respiratory Diseases|48,Rheumatology|49,Dental Surgery|50,Oral Surgery|51,Orthodontics|" & _
					"52,Paedodontics|53,Periodontics|54,Oral Pathology|55,Endodontics|56,Optometry|57,Osteopathy" & _
					"|58,Chiropody (Podiatry)|59,Chiropractics|60,Cardiology|61,Haematology|62,Clinical Immunology" & _
					"|63,Nuclear Medicine|64,Thoracic Surgery|70,Oral Radiology|71,Prosthodontics|72,Midwifery|" & _
					"75,Midwife (Referral Only)|80,Private Home Physiotherapy|81,Private Office Physiotherapy|" & _
					"90,IHF Non-Medical Practitioner"
			.Name = "LookUp Speciality"
			.Height = 360	'18 * 13 + 126
			.Width = 220
			.WidthCode = 45
		End With
		ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.gdtString, "Sp.", "Speciality", 30, 0, False, True, False, True, False, objLookup))
		ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.gdtString, "Speciality Description", Nothing, 120, 0, False, False, False, True, False, objLookup))

		'Suffix
		objLookup = New HeroControl.LookUpInfo
		With objLookup
			' 6 and 7 are ColumnIndex.Suffix and SuffixDescription; the A/General default in
			' ctlGrid_DefaultLoad is the first entry here.
			.ColumnCode = 6
			.ColumnDescription = 7
			.ColumnSearch = 6
			.Data = "A,General|B,Technical|C,Professional"
			.Name = "LookUp Suffix"
			.Height = 130	'3 * 13 + 91
			.Width = 160
			.WidthCode = 45
		End With
		ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.gdtString, "S.", "Suffix", 30, 0, False, True, False, True, False, objLookup))
		ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.gdtString, "Suffix Description ", Nothing, 120, 0, False, False, False, True, False, objLookup))
	End Sub

	''' <summary>
	''' The grid caption is the control's Name.
	''' </summary>
	Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
		strCaption = Name
	End Sub

	''' <summary>
	''' Fills grid rows from the role rows. Relation 1 of RoleIDs is the RoleIDType link (0 is the
	''' assignor link, as in IData_LoadDataSet), and relations 0 to 3 of Roles lead to RoleID,
	''' RoleType, Speciality and Suffix. A row is written for each RoleID whose type is not
	''' LocalGuid, so the count matches RowCount when each role has one ID and one type.
	''' </summary>
	Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
		Dim intRow As Integer

		Dim objRelationIDType As DataRelation = CType(mobjDataSet.Roles, DataTable).ChildRelations.Item(0)
		Dim objRelationRoleID As DataRelation = CType(mobjDataSet.RoleIDs, DataTable).ChildRelations.Item(1)

		Dim objRelationRoleType As DataRelation = CType(mobjDataSet.Roles, DataTable).ChildRelations.Item(1)
		Dim objRelationSpeciality As DataRelation = CType(mobjDataSet.Roles, DataTable).ChildRelations.Item(2)
		Dim objRelationSuffix As DataRelation = CType(mobjDataSet.Roles, DataTable).ChildRelations.Item(3)

		Dim objRoleID As ProviderDataSet.RoleID
        Dim objRole As ProviderDataSet.Role
		For Each objRole In mobjDataSet.Roles
			For Each objRoleID In objRole.GetChildRows(objRelationIDType)
				For Each objRoleIDType As ProviderDataSet.RoleIDType In objRoleID.GetChildRows(objRelationRoleID)
					If objRoleIDType.Code <> "LocalGuid" Then
                        ' Role
						For Each objRoleType As ProviderDataSet.RoleType In objRole.GetChildRows(objRelationRoleType)
							ctlGrid.Item(intRow, ColumnIndex.Role) = objRoleType.Code
							ctlGrid.Item(intRow, ColumnIndex.RoleDescription) = objRoleType.Description
						Next

                        ' Location Code
						ctlGrid.Item(intRow, ColumnIndex.LocationCode) = objRole.LocationCode

						For Each objSpeciality As ProviderDataSet.Speciality In objRole.GetChildRows(objRelationSpeciality)
							ctlGrid.Item(intRow, ColumnIndex.Speciality) = objSpeciality.Code
							ctlGrid.Item(intRow, ColumnIndex.SpecialityDescription) = objSpeciality.Description
						Next

						For Each objSuffix As ProviderDataSet.Suffix In objRole.GetChildRows(objRelationSuffix)
							ctlGrid.Item(intRow, ColumnIndex.Suffix) = objSuffix.Code
							ctlGrid.Item(intRow, ColumnIndex.SuffixDescription) = objSuffix.Description
						Next

                        ' Group No & Provider No
						txtProviderNo.Text = objRoleID.Identifier
						' The provider number field takes each ID's Identifier, so it shows the
						' last one read; the group number cell takes the ID's SubIdentifier.
						ctlGrid.Item(intRow, ColumnIndex.GroupNo) = objRoleID.SubIdentifier

						' intRow advances only for rows actually written, so a LocalGuid ID leaves
						' no gap in the grid.
						intRow = intRow + 1
					End If
				Next
			Next
		Next
	End Sub

	''' <summary>
	''' Seeds a newly appended last row with group 0000, speciality 00 Family Practice and suffix A
	''' General. The Role cell stays empty, so ValidRow stays false until a role is chosen.
	''' </summary>
	Private Sub ctlGrid_DefaultLoad() Handles ctlGrid.DefaultLoad
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.GroupNo) = "0000"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Speciality) = "00"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.SpecialityDescription) = "Family Practice"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Suffix) = "A"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.SuffixDescription) = "General"
	End Sub

	''' <summary>
	''' Every row can be edited.
	''' </summary>
	Private Sub ctlGrid_IsEditable(ByRef blnIsEditable As Boolean) Handles ctlGrid.IsEditable
		blnIsEditable = True
	End Sub

	''' <summary>
	''' A new row may be appended only once the current last row has both a group number and a role.
	''' </summary>
	Private Sub ctlGrid_OkAppend(ByRef blnOkAppend As Boolean) Handles ctlGrid.OkAppend
		blnOkAppend = ValidRow(ctlGrid.RowCount - 1)
	End Sub

	''' <summary>
	''' Deletion is always allowed; at save time a removed row's role stays flagged Deleted because
	''' no grid row matches it.
	''' </summary>
	Private Sub ctlGrid_OkDelete(ByRef blnOkDelete As Boolean, ByVal intRow As Integer) Handles ctlGrid.OkDelete
		blnOkDelete = True
	End Sub

	Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
		strRegistryKey = Name & GridVersion
	End Sub

	''' <summary>
	''' Reloads the grid with the current RowCount; the grid raises DataLoad to refill its cells.
	''' </summary>
	Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
		ctlGrid.LoadData(RowCount)
	End Sub

	''' <summary>
	''' The getter returns Nothing. The setter ignores Value and fetches the dataset from the parent
	''' form's own IData.DataSet, so the parent must hold its new dataset before setting this. It
	''' then assigns Nothing to the private DataSet property, which repaints all controls.
	''' </summary>
	Private Property IData_DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
		Get
		End Get
		Set(ByVal Value As System.Data.DataSet)
			mobjDataSet = CType(CType(ParentForm, IData).DataSet, ProviderDataSet)

			DataSet = Nothing
		End Set
	End Property

	''' <summary>
	''' Clear does nothing here; the DataSet setter resets every control itself.
	''' </summary>
	Private Sub IData_Clear() Implements HeroClass._Interface.IData.Clear
	End Sub

	''' <summary>
	''' Copies controls and grid into objDataSet. Each section finds its row by type code. It flags
	''' that row Deleted when its fields are now blank, or creates the row and its type row when the
	''' fields have content and none exists. blnOk2 becomes true once any such row exists or any
	''' section has content; if it stays false, RejectChanges undoes everything done here, including
	''' a newly created provider.
	''' </summary>
	Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements _Interface.IData.LoadDataSet
		' This local hides the field of the same name, so all writes go to the argument.
		Dim mobjDataSet As ProviderDataSet = CType(objDataSet, ProviderDataSet)

		Dim blnPermanentChange As Boolean
		Dim intRow As Integer

		With mobjDataSet
			Dim objProvider As ProviderDataSet.Provider
			Dim objRole As ProviderDataSet.Role
			Dim objRoleID As ProviderDataSet.RoleID
			Dim objRoleAssignor As ProviderDataSet.RoleAssignor
			Dim objRoleIDType As ProviderDataSet.RoleIDType
			Dim objRoleType As ProviderDataSet.RoleType
			' The count is used as a Boolean: non-zero means the first provider is reused.
			' Otherwise a provider is created with a role whose ID is a fresh GUID with an empty
			' group number, assignor universe GUID and ID type LocalGuid; RowCount and
			' ctlGrid_DataLoad leave that role out of the grid.
			If .Providers.Count Then
				objProvider = .Providers.Item(0)
			Else
				objProvider = .Providers.NewProvider
				mobjDataSet.Providers.AddProvider(objProvider)

				objRole = .Roles.NewRole
				objRole.SetParentRow(objProvider)
				mobjDataSet.Roles.AddRole(objRole)

				objRoleID = .RoleIDs.NewRoleID
				objRoleID.SetParentRow(objRole)
				mobjDataSet.RoleIDs.AddRoleID(objRoleID)
				objRoleID.Identifier = System.Guid.NewGuid.ToString
				objRoleID.SubIdentifier = ""

				objRoleAssignor = .RoleAssignors.NewRoleAssignor
				objRoleAssignor.SetParentRow(objRoleID)
				mobjDataSet.RoleAssignors.AddRoleAssignor(objRoleAssignor)
				objRoleAssignor.Universe = "GUID"

				objRoleIDType = .RoleIDTypes.NewRoleIDType
				objRoleIDType.SetParentRow(objRoleID)
				mobjDataSet.RoleIDTypes.AddRoleIDType(objRoleIDType)
				objRoleIDType.Code = "LocalGuid"
				objRoleIDType.CodeTable = "ROLEIDTYPE"
			End If

            ' Provider
            objProvider.OperatorCode = txtOperatorCode.Text
            objProvider.OfficeCode = txtOfficeCode.Text
            objProvider.Email = txtEmail.Text
            objProvider.BegDate = dtpBeginDate.Value
            objProvider.EndDate = dtpExpiryDate.Value
            objProvider.PrepareMri = btnPrepareMri.Pushed
            objProvider.SubmitDate = dtpSubmitDate.Value

            ' Name
            Dim objRelationNameType As DataRelation = CType(.Names, DataTable).ChildRelations.Item(0)

            ' True when any name part has non-blank text; a field holding only trailing spaces
            ' counts as blank.
            blnPermanentChange = Not (Len(RTrim(txtFirstName.Text)) = 0) Or Not (Len(RTrim(txtLastName.Text)) = 0) Or Not (Len(RTrim(txtMiddleName.Text)) = 0)

            Dim blnOk1 As Boolean
            ' Starts from the name content; finding any existing name row sets it true below.
            Dim blnOk2 As Boolean = blnPermanentChange

            Dim objName As ProviderDataSet.Name
            For Each objName In .Names
                blnOk2 = True

                For Each objNameType As ProviderDataSet.NameType In objName.GetChildRows(objRelationNameType)
                    If objNameType.Code = "Legal" Then
                        blnOk1 = True
                        ' Deleted is a column on the row, not DataRow.Delete. A Legal name is
                        ' flagged when all name fields are blank and unflagged otherwise; blnOk1
                        ' records that a Legal row was found, and the outer loop stops on it.
                        objName.Deleted = Not blnPermanentChange

                        Exit For
                    End If
                Next

                If blnOk1 Then Exit For
            Next

            If blnPermanentChange Then
                If Not blnOk1 Then
                    ' No Legal row yet, so a name and an empty NameType are added under the
                    ' provider; the loop below sets the type's code.
                    objName = .Names.NewName
                    objName.SetParentRow(objProvider)
                    mobjDataSet.Names.AddName(objName)

                    Dim objNameType As ProviderDataSet.NameType = .NameTypes.NewNameType
                    objNameType.SetParentRow(objName)
                    mobjDataSet.NameTypes.AddNameType(objNameType)
                End If

                objName.FirstName = RTrim(txtFirstName.Text)
                objName.LastName = RTrim(txtLastName.Text)
                objName.MiddleName = RTrim(txtMiddleName.Text)
                objName.Title = cboTitle.Text

                ' Sets every NameType child, new or existing, to Legal in NAMETYPE.
                For Each objNameType As ProviderDataSet.NameType In objName.GetChildRows(objRelationNameType)
                    objNameType.Code = "Legal"
                    objNameType.CodeTable = "NAMETYPE"
                Next
            End If

            ' Address
            Dim objRelationAddressProvince As DataRelation = CType(.Addresses, DataTable).ChildRelations.Item(0)
            Dim objRelationAddressCountry As DataRelation = CType(.Addresses, DataTable).ChildRelations.Item(1)
            Dim objRelationAddressType As DataRelation = CType(.Addresses, DataTable).ChildRelations.Item(2)

            ' Same pattern for the primary address: any non-blank address line, city or postal
            ' code counts as content.
            blnPermanentChange = Not (Len(RTrim(txtAddress1.Text)) = 0) Or Not (Len(RTrim(txtAddress2.Text)) = 0) Or Not (Len(RTrim(txtCity.Text)) = 0) Or Not (Len(RTrim(txtPostal.Text)) = 0)

            blnOk2 = blnOk2 Or blnPermanentChange
            ' Reset so the address search does not inherit the name search's result.
            blnOk1 = False

            Dim objAddress As ProviderDataSet.Address
            For Each objAddress In .Addresses
                blnOk2 = True

                For Each objAddressType As ProviderDataSet.AddressType In objAddress.GetChildRows(objRelationAddressType)
                    If objAddressType.Code = "Primary" Then
                        blnOk1 = True
                        objAddress.Deleted = Not blnPermanentChange

                        Exit For
                    End If
                Next

                If blnOk1 Then Exit For
            Next

            If blnPermanentChange Then
                If Not blnOk1 Then
                    objAddress = .Addresses.NewAddress
                    objAddress.SetParentRow(objProvider)
                    mobjDataSet.Addresses.AddAddress(objAddress)

                    Dim objAddressType As ProviderDataSet.AddressType = .AddressTypes.NewAddressType
                    objAddressType.SetParentRow(objAddress)
                    mobjDataSet.AddressTypes.AddAddressType(objAddressType)
                End If

                objAddress.Address1 = RTrim(txtAddress1.Text)
                objAddress.Address2 = RTrim(txtAddress2.Text)
                objAddress.City = RTrim(txtCity.Text)
                objAddress.Postal = RTrim(txtPostal.Text)

                Dim objProvince As ProviderDataSet.Province
                ' A province row is added only when cboProv has text and the address has none;
                ' GetUpperBound(0) is -1 for an empty array. When the combo is now blank, an
                ' existing province row is kept with empty Code and CodeTable.
                If Len(cboProv.Text) <> 0 And objAddress.GetChildRows(objRelationAddressProvince).GetUpperBound(0) < 0 Then
                    objProvince = .Provinces.NewProvince
                    objProvince.SetParentRow(objAddress)
                    mobjDataSet.Provinces.AddProvince(objProvince)
                End If

                For Each objProvince In objAddress.GetChildRows(objRelationAddressProvince)
                    objProvince.Code = cboProv.Text
                    objProvince.CodeTable = IIf(Len(objProvince.Code) <> 0, "PROVINCE", "")
                Next

                Dim objCountry As ProviderDataSet.Country
                ' Same rule for the country row.
                If Len(cboCountry.Text) <> 0 And objAddress.GetChildRows(objRelationAddressCountry).GetUpperBound(0) < 0 Then
                    objCountry = .Countries.NewCountry
                    objCountry.SetParentRow(objAddress)
                    mobjDataSet.Countries.AddCountry(objCountry)
                End If

                For Each objCountry In objAddress.GetChildRows(objRelationAddressCountry)
                    objCountry.Code = cboCountry.Text
                    objCountry.CodeTable = IIf(Len(objCountry.Code) <> 0, "COUNTRY", "")
                Next

                For Each objAddressType As ProviderDataSet.AddressType In objAddress.GetChildRows(objRelationAddressType)
                    objAddressType.Code = "Primary"
                    objAddressType.CodeTable = "ADDRESSTYPE"
                Next
            End If

            ' PhoneNo
            Dim objRelationPhoneNoType As DataRelation = CType(.PhoneNos, DataTable).ChildRelations.Item(0)

            ' Content test for the Primary phone. CInt on "0" & text turns an empty field into 0
            ' and "0416" into 416, so a field holding only zeros counts as empty.
            blnPermanentChange = Not (CInt("0" & txtArea1.Text) = 0) Or Not (CInt("0" & txtPrefix1.Text) = 0) Or Not (CInt("0" & txtSuffix1.Text) = 0) Or Not (CInt("0" & txtExt1.Text) = 0) Or Not (Len(RTrim(txtMemo1.Text)) = 0)

            blnOk2 = blnOk2 Or blnPermanentChange
            blnOk1 = False

            Dim objPhoneNo As ProviderDataSet.PhoneNo
            For Each objPhoneNo In .PhoneNos
                blnOk2 = True

                For Each objPhoneNoType As ProviderDataSet.PhoneNoType In objPhoneNo.GetChildRows(objRelationPhoneNoType)
                    If objPhoneNoType.Code = "Primary" Then
                        blnOk1 = True
                        objPhoneNo.Deleted = Not blnPermanentChange

                        Exit For
                    End If
                Next

                If blnOk1 Then Exit For
            Next

            If blnPermanentChange Then
                If Not blnOk1 Then
                    objPhoneNo = .PhoneNos.NewPhoneNo
                    objPhoneNo.SetParentRow(objProvider)
                    mobjDataSet.PhoneNos.AddPhoneNo(objPhoneNo)

                    Dim objPhoneNoType As ProviderDataSet.PhoneNoType = .PhoneNoTypes.NewPhoneNoType
                    objPhoneNoType.SetParentRow(objPhoneNo)
                    mobjDataSet.PhoneNoTypes.AddPhoneNoType(objPhoneNoType)
                End If

                ' Primary phone is stored as sequence 1. PhoneNo joins the parts: prefix 555 and
                ' suffix 1234 give 5551234; suffix 12 gives 5550012, which the DataSet setter
                ' shows back as 0012.
                objPhoneNo.SequenceNo = CInt(1)
                objPhoneNo.AreaCode = CInt("0" & txtArea1.Text)
                objPhoneNo.PhoneNo = CInt("0" & txtPrefix1.Text) * 10000 + CInt("0" & txtSuffix1.Text)
                objPhoneNo.Extension = CInt("0" & txtExt1.Text)
                objPhoneNo.Memo = RTrim(txtMemo1.Text)

                For Each objPhoneNoType As ProviderDataSet.PhoneNoType In objPhoneNo.GetChildRows(objRelationPhoneNoType)
                    objPhoneNoType.Code = "Primary"
                    objPhoneNoType.CodeTable = "PHONENOTYPE"
                Next
            End If

            ' The second phone, typed Other and stored as sequence 2, follows the same rules.
            ' Unlike the earlier searches, this loop does not set blnOk2; if any phone row exists,
            ' the Primary search has already set it.
            blnPermanentChange = Not (CInt("0" & txtArea2.Text) = 0) Or Not (CInt("0" & txtPrefix2.Text) = 0) Or Not (CInt("0" & txtSuffix2.Text) = 0) Or Not (CInt("0" & txtExt2.Text) = 0) Or Not (Len(RTrim(txtMemo2.Text)) = 0)

            blnOk2 = blnOk2 Or blnPermanentChange
            blnOk1 = False

            For Each objPhoneNo In .PhoneNos
                For Each objPhoneNoType As ProviderDataSet.PhoneNoType In objPhoneNo.GetChildRows(objRelationPhoneNoType)
                    If objPhoneNoType.Code = "Other" Then
                        blnOk1 = True
                        objPhoneNo.Deleted = Not blnPermanentChange

                        Exit For
                    End If
                Next

                If blnOk1 Then Exit For
            Next

            If blnPermanentChange Then
                If Not blnOk1 Then
                    objPhoneNo = .PhoneNos.NewPhoneNo
                    objPhoneNo.SetParentRow(objProvider)
                    mobjDataSet.PhoneNos.AddPhoneNo(objPhoneNo)

                    Dim objPhoneNoType As ProviderDataSet.PhoneNoType = .PhoneNoTypes.NewPhoneNoType
                    objPhoneNoType.SetParentRow(objPhoneNo)
                    mobjDataSet.PhoneNoTypes.AddPhoneNoType(objPhoneNoType)
                End If

                objPhoneNo.SequenceNo = CInt(2)
                objPhoneNo.AreaCode = CInt("0" & txtArea2.Text)
                objPhoneNo.PhoneNo = CInt("0" & txtPrefix2.Text) * 10000 + CInt("0" & txtSuffix2.Text)
                objPhoneNo.Extension = CInt("0" & txtExt2.Text)
                objPhoneNo.Memo = RTrim(txtMemo2.Text)

                For Each objPhoneNoType As ProviderDataSet.PhoneNoType In objPhoneNo.GetChildRows(objRelationPhoneNoType)
                    objPhoneNoType.Code = "Other"
                    objPhoneNoType.CodeTable = "PHONENOTYPE"
                Next
            End If

            ' Role

            Dim objRelationRoleID As DataRelation = CType(.Roles, DataTable).ChildRelations.Item(0)
            ' Relation 0 of RoleIDs leads to assignors and relation 1 to ID types; relations 0 to
            ' 3 of Roles lead to ID, type, speciality and suffix, the same positions
            ' ctlGrid_DataLoad uses.
            Dim objRelationRoleAssignors As DataRelation = CType(.RoleIDs, DataTable).ChildRelations.Item(0)
            Dim objRelationRoleIDType As DataRelation = CType(.RoleIDs, DataTable).ChildRelations.Item(1)
            Dim objRelationRoleType As DataRelation = CType(.Roles, DataTable).ChildRelations.Item(1)
            Dim objRelationSpeciality As DataRelation = CType(.Roles, DataTable).ChildRelations.Item(2)
            Dim objRelationSuffix As DataRelation = CType(.Roles, DataTable).ChildRelations.Item(3)

            ' Deleting
            For Each objRole In .Roles

                For Each objRoleID In objRole.GetChildRows(objRelationRoleID)

                    For Each objRoleIDType In objRoleID.GetChildRows(objRelationRoleIDType)
                        If objRoleIDType.Code <> "LocalGuid" Then
                            blnOk2 = True

                            objRole.Deleted = True
                            objRoleID.Deleted = True
                        End If
                    Next
                Next
            Next

            ' Update & Insertion
            For intRow = 0 To ctlGrid.RowCount - 1
                If ValidRow(intRow) Then
                    blnOk2 = True
                    blnOk1 = False

                    For Each objRole In .Roles

                        For Each objRoleID In objRole.GetChildRows(objRelationRoleID)

                            If objRoleID.SubIdentifier = CStr(ctlGrid.Item(intRow, ColumnIndex.GroupNo)) Then

                                For Each objRoleType In objRole.GetChildRows(objRelationRoleType)
                                    blnOk1 = (objRoleType.Code = CStr(ctlGrid.Item(intRow, ColumnIndex.Role)))

                                    If blnOk1 Then Exit For
                                Next

                                If blnOk1 Then Exit For
                            End If
                        Next

                        If blnOk1 Then Exit For
                    Next

                    ' On a match, objRole still points at the matched row after the chain of Exit
                    ' For statements, so it is just unflagged. Otherwise a full role is built: ID,
                    ' assignor, ID type, role type and a role site. The site's namespace is the
                    ' SiteNo value from the local machine settings key, and its universe is
                    ' SITENO.
                    If blnOk1 Then
                        objRole.Deleted = False
                    Else
                        objRole = .Roles.NewRole
                        objRole.SetParentRow(objProvider)
                        mobjDataSet.Roles.AddRole(objRole)

                        objRoleID = .RoleIDs.NewRoleID
                        objRoleID.SetParentRow(objRole)
                        mobjDataSet.RoleIDs.AddRoleID(objRoleID)

                        objRoleAssignor = .RoleAssignors.NewRoleAssignor
                        objRoleAssignor.SetParentRow(objRoleID)
                        mobjDataSet.RoleAssignors.AddRoleAssignor(objRoleAssignor)

                        objRoleIDType = .RoleIDTypes.NewRoleIDType
                        objRoleIDType.SetParentRow(objRoleID)
                        mobjDataSet.RoleIDTypes.AddRoleIDType(objRoleIDType)

                        objRoleType = .RoleTypes.NewRoleType
                        objRoleType.SetParentRow(objRole)
                        mobjDataSet.RoleTypes.AddRoleType(objRoleType)

                        Dim objRoleSite As ProviderDataSet.RoleSite = .RoleSites.NewRoleSite
                        objRoleSite.SetParentRow(objRole)
                        mobjDataSet.RoleSites.AddRoleSite(objRoleSite)

                        Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                            objRoleSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
                        End Using
                        objRoleSite.Universe = "SITENO"
                    End If

                    ' From here new and matched roles get the same writes: location code, then the
                    ' ID's provider and group numbers, assignor ON/PROVIDERNO and ID type
                    ' ProviderNo.
                    objRole.LocationCode = CStr(ctlGrid.Item(intRow, ColumnIndex.LocationCode))

                    For Each objRoleID In objRole.GetChildRows(objRelationRoleID)
                        objRoleID.Deleted = False
                        objRoleID.Identifier = RTrim(txtProviderNo.Text)
                        objRoleID.SubIdentifier = CStr(ctlGrid.Item(intRow, ColumnIndex.GroupNo))

                        For Each objRoleAssignor In objRoleID.GetChildRows(objRelationRoleAssignors)
                            objRoleAssignor._NameSpace = "ON"
                            objRoleAssignor.Universe = "PROVIDERNO"
                        Next

                        For Each objRoleIDType In objRoleID.GetChildRows(objRelationRoleIDType)
                            objRoleIDType.Code = "ProviderNo"
                            objRoleIDType.CodeTable = "ROLEIDTYPE"
                        Next
                    Next

                    For Each objRoleType In objRole.GetChildRows(objRelationRoleType)
                        objRoleType.Code = CStr(ctlGrid.Item(intRow, ColumnIndex.Role))
                        objRoleType.Description = CStr(ctlGrid.Item(intRow, ColumnIndex.RoleDescription))
                        objRoleType.CodeTable = "ROLETYPE"
                    Next

                    Dim objSpeciality As ProviderDataSet.Speciality
                    ' Speciality and suffix rows are created only when the cell has a code and
                    ' none exists; a cleared cell keeps the row with blank Code and CodeTable, as
                    ' with province.
                    If Len(CStr(ctlGrid.Item(intRow, ColumnIndex.Speciality))) <> 0 And objRole.GetChildRows(objRelationSpeciality).GetUpperBound(0) < 0 Then
                        objSpeciality = .Specialities.NewSpeciality
                        objSpeciality.SetParentRow(objRole)
                        mobjDataSet.Specialities.AddSpeciality(objSpeciality)
                    End If

                    For Each objSpeciality In objRole.GetChildRows(objRelationSpeciality)
                        objSpeciality.Code = CStr(ctlGrid.Item(intRow, ColumnIndex.Speciality))
                        objSpeciality.Description = CStr(ctlGrid.Item(intRow, ColumnIndex.SpecialityDescription))
                        objSpeciality.CodeTable = IIf(Len(objSpeciality.Code) <> 0, "SPECIALITY", "")
                    Next

                    Dim objSuffix As ProviderDataSet.Suffix
                    If Len(CStr(ctlGrid.Item(intRow, ColumnIndex.Suffix))) <> 0 And objRole.GetChildRows(objRelationSuffix).GetUpperBound(0) < 0 Then
                        objSuffix = .Suffices.NewSuffix
                        objSuffix.SetParentRow(objRole)
                        mobjDataSet.Suffices.AddSuffix(objSuffix)
                    End If

                    For Each objSuffix In objRole.GetChildRows(objRelationSuffix)
                        objSuffix.Code = CStr(ctlGrid.Item(intRow, ColumnIndex.Suffix))
                        objSuffix.Description = CStr(ctlGrid.Item(intRow, ColumnIndex.SuffixDescription))
                        objSuffix.CodeTable = IIf(Len(objSuffix.Code) <> 0, "SUFFIX", "")
                    Next
                End If
            Next

            ' Nothing existed and nothing was entered, so RejectChanges rolls every table in the
            ' dataset back to its last accepted state, discarding all writes made above.
            If Not blnOk2 Then .RejectChanges()
        End With
    End Sub

    ''' <summary>
    ''' Starts a blank provider unless HeroApplication.ClosingForm returns True for the parent form:
    ''' clears the parent and sets its dataset to Nothing.
    ''' </summary>
    Private Sub mnuNewProvider_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If Not HeroApplication.ClosingForm(ParentForm) Then
            CType(ParentForm, IData).Clear()
            CType(ParentForm, IData).DataSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Shows the FindProvider dialog limited to providers. On OK it loads the picked dataset into
    ''' the parent form through the same IData calls used for a new provider. The dialog is disposed
    ''' whether or not OK was chosen.
    ''' </summary>
    Private Sub mnuOpenProvider_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objProviderNoLookUp As New FindProvider

        objProviderNoLookUp.ProviderOnly = True

        'if open provider is called from a blank provider form
        If CType(CType(ParentForm, IData).DataSet, ProviderDataSet).Providers.Count = CInt(0) Then
            Dim objDataSet As New ProviderDataSet
            Dim objName As ProviderDataSet.Name
            Dim objProvider As ProviderDataSet.Provider

            objDataSet.EnforceConstraints = False
            objProvider = objDataSet.Providers.NewProvider

            objName = objDataSet.Names.NewName
            objName.SetParentRow(objProvider)
            objDataSet.Names.AddName(objName)
            objName.FirstName = RTrim(txtFirstName.Text)
            objName.LastName = RTrim(txtLastName.Text)

            Dim objRole As ProviderDataSet.Role = objDataSet.Roles.NewRole
            objRole.SetParentRow(objProvider)
            objDataSet.Roles.AddRole(objRole)

            Dim objRoleID As ProviderDataSet.RoleID = objDataSet.RoleIDs.NewRoleID
            objRoleID.SetParentRow(objRole)
            objDataSet.RoleIDs.AddRoleID(objRoleID)
            objRoleID.Identifier = RTrim(txtProviderNo.Text)

            CType(objProviderNoLookUp, IData).DataSet = objDataSet
        End If

        If objProviderNoLookUp.ShowDialog = DialogResult.OK Then

            'jump to next page of messages
            Application.DoEvents()

            ' ClosingForm is checked again after the dialog closes, and the wait cursor covers the
            ' clear and reload.
            If Not HeroApplication.ClosingForm(ParentForm) Then
                'jump to next page of messages
                Application.DoEvents()

                HeroApplication.WaitCursor(True)

                CType(ParentForm, IData).Clear()
                CType(ParentForm, IData).DataSet = CType(objProviderNoLookUp, IData).DataSet

                HeroApplication.WaitCursor(False)
            End If
        End If

        objProviderNoLookUp.Dispose()

    End Sub

End Class
