' A user control that edits, in a grid, the access rights stored in the Securities table of the
' parent form's provider dataset. Each row holds a role, a user or role code, and thirteen access
' areas, each shown as a code and description pair. Activate reads the security rows into the
' parent form's dataset once. Then either Activate or the Load event, whichever comes second,
' sizes the grid to one row per Security row, and the grid's event handlers below fill and check
' it. IData_LoadDataSet writes the grid back into the dataset it receives: it matches rows by user
' and role, creates rows for new entries, and flags entries missing from the grid as deleted.
' mobjDataSet is the shared state; it stays Nothing until Activate runs, and Clear resets it so
' the next Activate reads again.
Option Strict On
Option Explicit On 

Imports HeroClass._Interface

Partial Public Class Security
	Implements HeroClass._Interface.IData

	'********************************************************************************
	'-------------------------- TYPE DECLARATION ----------------------------
	'********************************************************************************

	Private Enum ToolBarIndex
		''' <summary>
		''' Positions of the toolbar buttons as returned by Buttons.IndexOf. The separator entries
		''' keep their slots so that later values line up, so this enum must list the buttons of
		''' tlbMain in the same order.
		''' </summary>
		Save
		SaveAndClose
		Separator0
		LookUp
		Separator1
		DeleteItem
	End Enum

	''' <summary>
	''' Grid column positions, in the order ctlGrid_BuildLayout adds the columns: Role at 0, its
	''' description at 1, User/Role at 2. After that, each access area has a code column at an odd
	''' index followed by its description, from AccessProvider at 3 to AccessRecallDescription at
	''' 28. Moving a column means changing both this enum and the layout.
	''' </summary>
	Private Enum ColumnIndex
		RoleType
		RoleTypeDescription
		User
		AccessProvider
		AccessProviderDescription
		AccessSecurity
		AccessSecurityDescription
		AccessDemographic
		AccessDemographicDescription
		AccessRoster
		AccessRosterDescription
		AccessCds
		AccessCdsDescription
		AccessBilling
		AccessBillingDescription
		AccessAppointment
		AccessAppointmentDescription
		AccessRx
		AccessRxDescription
		AccessLab
		AccessLabDescription
		AccessTask
		AccessTaskDescription
		AccessEncounter
		AccessEncounterDescription
		AccessReferral
		AccessReferralDescription
		AccessRecall
		AccessRecallDescription
	End Enum

	'********************************************************************************
	'-------------------------- MEMEBER DECLARATION -------------------------
	'********************************************************************************

	Private mobjDataSet As HeroClass.ProviderDataSet
	''' <summary>
	''' Set when the Load event fires. Activate checks it so that it builds the grid only after
	''' Load, and Security_Load builds it if Activate ran first.
	''' </summary>
	Private mblnLoaded As Boolean
	''' <summary>
	''' Appended to the control name to form the grid's registry key in ctlGrid_RegistryKey;
	''' changing the number gives the grid a different key.
	''' </summary>
	Private Const GridVersion As Integer = 1009

	'********************************************************************************
	'-------------------------- PUBLIC PROPERTY -----------------------------
	'********************************************************************************

	Private Property DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
		Get
		End Get
		Set(ByVal Value As System.Data.DataSet)
			' The setter does nothing until Activate has filled mobjDataSet. Assigning Nothing, as
			' ctlGrid_ReLoad does, takes the parent form's dataset again (the same object, not a
			' copy) and rebuilds the grid with one row per Security row.
			If Not (mobjDataSet Is Nothing) Then
				If (Value Is Nothing) Then
					mobjDataSet = CType(FormData.DataSet, HeroClass.ProviderDataSet)
					ctlGrid.LoadData(mobjDataSet.Securities.Count)
				Else
					' Clear must run first because Activate reads only while mobjDataSet is
					' Nothing; the order makes any non-Nothing assignment fetch fresh rows.
					Me.IData_Clear()
					Activate()
				End If
			End If
		End Set
	End Property

	''' <summary>
	''' The constructor only builds the designer controls; the data is fetched later by Activate,
	''' not here.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	'********************************************************************************
	'-------------------------- PRIVATE SUB & FUNCTION ----------------------------
	'********************************************************************************

	Public Sub Activate()

		' Reads only on the first call or after Clear; while mobjDataSet is set, further calls do
		' nothing.
		If (mobjDataSet Is Nothing) Then

			' Lets pending window messages, such as repaints, be handled before the blocking read
			' starts.
			Application.DoEvents()

			Dim objDataSet As HeroClass.ProviderDataSet
			' The request is built from a copy, so marking the provider below does not change the
			' parent form's dataset itself.
			objDataSet = CType(FormData.DataSet.Copy(), HeroClass.ProviderDataSet)

			' Guards against a dataset with no provider row, where Providers(0) would fail.
			If (objDataSet.Providers.Count <> 0) Then
				' ModifyRead is set to this control's Name, on the copy's first provider only.
				objDataSet.Providers(0).ModifyRead = Name
			End If

			HeroApplication.WaitCursor(True)
			' The read result is merged into the parent form's dataset rather than kept
			' separately, so the security rows live in the dataset reached through FormData.
			FormData.DataSet.Merge(Utility.ReadExecute(False, 13, objDataSet, 13, 19, "", ""))
			HeroApplication.WaitCursor(False)

			' From here on mobjDataSet is the parent's dataset object itself, which also marks
			' this control as activated.
			mobjDataSet = CType(FormData.DataSet, HeroClass.ProviderDataSet)

			' If Load has not fired yet, Security_Load calls LoadData instead, so the grid is
			' filled after whichever of the two comes last.
			If (mblnLoaded) Then
				ctlGrid.LoadData(mobjDataSet.Securities.Count)
			End If

		End If

	End Sub

	''' <summary>
	''' The hosting form must implement IData or the cast fails. Every read and reload in this
	''' control goes through this dataset.
	''' </summary>
	Private ReadOnly Property FormData() As HeroClass._Interface.IData
		Get
			Return CType(ParentForm, HeroClass._Interface.IData)
		End Get
	End Property

	''' <summary>
	''' A row counts as filled in only when its User/Role cell is non-empty; an unset cell converts
	''' to a Nothing string, whose Len is 0. This test decides whether a row may be appended after
	''' it and whether it is saved.
	''' </summary>
	Private ReadOnly Property ValidRow(ByVal intRow As Integer) As Boolean
		Get
			Return Len(CStr(ctlGrid.Item(intRow, ColumnIndex.User, False))) <> 0
		End Get
	End Property

	''' <summary>
	''' Adds one access area as two adjacent grid columns, code and description, that share one
	''' lookup. Callers pass the code column's index and the index after it.
	''' </summary>
	Private Sub BuildLayoutSub(ByVal intColumnCode As Integer, ByVal intColumnDescription As Integer, ByVal strCaption As String, ByVal strDescription As String)
		Dim objLookUpInfo As HeroControl.LookUpInfo

		objLookUpInfo = New HeroControl.LookUpInfo
		objLookUpInfo.ColumnCode = intColumnCode
		objLookUpInfo.ColumnDescription = intColumnDescription
		' Searches in the lookup go by the code column.
		objLookUpInfo.ColumnSearch = intColumnCode
		' Lookup entries are code,description pairs separated by "|". ctlGrid_DefaultLoad writes
		' None and "No access" literally, so those values must stay in step with this list.
		objLookUpInfo.Data = "None,No access|Full,Full access|FullNr,Full (No report) access|Read,Read access|ReadNr,Read (No report) access|Chg,Change access|ChgNr,Change (No report) access"
		objLookUpInfo.Name = "LookUp Access"
		objLookUpInfo.Height = 206
		objLookUpInfo.Width = 210
		objLookUpInfo.WidthCode = 60

		' The narrow code column, 45 wide, bound to the shared lookup.
		ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.eString, strCaption, strDescription, 45, 0, False, False, False, True, False, objLookUpInfo))
		' The caption appends " Description" to the short caption, while the second text uses the
		' long name when one is given. For ("Demo.", "Demographic") that gives "Demo. Description"
		' and "Demographic Description"; for ("Rx", Nothing) both texts are "Rx Description".
		ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.eString, strCaption & " Description", CStr(IIf(Len(strDescription) <> 0, strDescription, strCaption)) & " Description", 120, 0, False, True, False, True, False, objLookUpInfo))
	End Sub

	''' <summary>
	''' Dispatches on the clicked button's position; separators and any unlisted positions match no
	''' Case and do nothing.
	''' </summary>
	Private Sub tlbMain_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
		Select Case tlbMain.Buttons.IndexOf(e.Button)
			Case ToolBarIndex.Save
				HeroApplication.Save()
			Case ToolBarIndex.SaveAndClose
				HeroApplication.SaveAndClose()
			Case ToolBarIndex.LookUp
				ctlGrid.LookUpCode()
			Case ToolBarIndex.DeleteItem
				ctlGrid.DeleteItem()
		End Select
	End Sub
	''' <summary>
	''' Marks the control as loaded and builds the grid if Activate already fetched the data;
	''' otherwise Activate builds it later.
	''' </summary>
	Private Sub Security_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		mblnLoaded = True
		If Not (mobjDataSet Is Nothing) Then
			ctlGrid.LoadData(mobjDataSet.Securities.Count)
		End If
	End Sub

	'********************************************************************************
	'-------------------------- PRIVATE HANDLES EVENT SUB -------------------------
	'********************************************************************************

	Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
		' Columns must be added in ColumnIndex order, because every other handler addresses cells
		' by those numbers. Role and its description come first, then User/Role, then thirteen
		' access pairs.
		Dim objLookUpInfo As HeroControl.LookUpInfo
		'-------------------------------------------------------------------------------------------
		ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.eString, "Role", Nothing, 30, 0, False, True, False, True, True, Nothing))
		ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.eString, "Role Description", Nothing, 120, 0, False, True, False, True, False, Nothing))
		objLookUpInfo = New HeroControl.LookUpInfo
		' Column code 2 is ColumnIndex.User. ctlGrid_LookUpDataLoad tests the same literal to
		' supply this lookup's entries, so the two must change together.
		objLookUpInfo.ColumnCode = 2
		objLookUpInfo.DataLoad = True
		objLookUpInfo.Name = "LookUp User/Role"
		objLookUpInfo.Height = 370
		objLookUpInfo.Width = 300
		objLookUpInfo.WidthCode = 120
		' The User/Role column has no fixed list, unlike the access columns; its entries come from
		' ctlGrid_LookUpDataLoad.
		ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.eString, "User/Role", Nothing, 100, 15, False, False, False, True, True, objLookUpInfo))
		' 2 * n - 3 and 2 * n - 2 give each pair's code and description positions. For n = 3 that
		' is 3 and 4, AccessProvider and its description; for n = 15 it is 27 and 28, AccessRecall
		' and its description.
		BuildLayoutSub(2 * 3 - 3, 2 * 3 - 2, "Provider", Nothing)
		BuildLayoutSub(2 * 4 - 3, 2 * 4 - 2, "Security", Nothing)
		BuildLayoutSub(2 * 5 - 3, 2 * 5 - 2, "Demo.", "Demographic")
		BuildLayoutSub(2 * 6 - 3, 2 * 6 - 2, "Roster", Nothing)
		BuildLayoutSub(2 * 7 - 3, 2 * 7 - 2, "Cds", Nothing)
		BuildLayoutSub(2 * 8 - 3, 2 * 8 - 2, "Billing", Nothing)
		BuildLayoutSub(2 * 9 - 3, 2 * 9 - 2, "Appt.", "Appointment")
		BuildLayoutSub(2 * 10 - 3, 2 * 10 - 2, "Rx", Nothing)
		BuildLayoutSub(2 * 11 - 3, 2 * 11 - 2, "Lab", Nothing)
		BuildLayoutSub(2 * 12 - 3, 2 * 12 - 2, "Task", Nothing)
		BuildLayoutSub(2 * 13 - 3, 2 * 13 - 2, "Encnt.", "Encounter")
		BuildLayoutSub(2 * 14 - 3, 2 * 14 - 2, "Referral", Nothing)
		BuildLayoutSub(2 * 15 - 3, 2 * 15 - 2, "Recall", Nothing)
		'-------------------------------------------------------------------------------------------
	End Sub

	''' <summary>
	''' The grid caption is the control's Name.
	''' </summary>
	Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
		'----------------------------------------------------------------
		strCaption = Me.Name
		'----------------------------------------------------------------
	End Sub

	''' <summary>
	''' Fills the grid from mobjDataSet, one grid row per Security row in table order, which matches
	''' the row count passed to LoadData.
	''' </summary>
	Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
		Dim intCount As Integer
		Dim objDataRelationRoleType As System.Data.DataRelation
		Dim objDataRelationUser As System.Data.DataRelation
		Dim objDataRelationAccessProvider As System.Data.DataRelation
		Dim objDataRelationAccessSecurity As System.Data.DataRelation
		Dim objDataRelationAccessDemographic As System.Data.DataRelation
		Dim objDataRelationAccessRoster As System.Data.DataRelation
		Dim objDataRelationAccessCds As System.Data.DataRelation
		Dim objDataRelationAccessBilling As System.Data.DataRelation
		Dim objDataRelationAccessAppointment As System.Data.DataRelation
		Dim objDataRelationAccessRx As System.Data.DataRelation
		Dim objDataRelationAccessLab As System.Data.DataRelation
		Dim objDataRelationAccessTask As System.Data.DataRelation
		Dim objDataRelationAccessEncounter As System.Data.DataRelation
		Dim objDataRelationAccessReferral As System.Data.DataRelation
		Dim objDataRelationAccessRecall As System.Data.DataRelation

		With mobjDataSet.Securities
			' Child relations are taken by position. The Securities table must therefore list role
			' type, user, then the thirteen access tables in this order; IData_LoadDataSet relies
			' on the same order.
			objDataRelationRoleType = .ChildRelations(0)
			objDataRelationUser = .ChildRelations(1)
			objDataRelationAccessProvider = .ChildRelations(2)
			objDataRelationAccessSecurity = .ChildRelations(3)
			objDataRelationAccessDemographic = .ChildRelations(4)
			objDataRelationAccessRoster = .ChildRelations(5)
			objDataRelationAccessCds = .ChildRelations(6)
			objDataRelationAccessBilling = .ChildRelations(7)
			objDataRelationAccessAppointment = .ChildRelations(8)
			objDataRelationAccessRx = .ChildRelations(9)
			objDataRelationAccessLab = .ChildRelations(10)
			objDataRelationAccessTask = .ChildRelations(11)
			objDataRelationAccessEncounter = .ChildRelations(12)
			objDataRelationAccessReferral = .ChildRelations(13)
			objDataRelationAccessRecall = .ChildRelations(14)
		End With

		Dim objSecurity As HeroClass.ProviderDataSet.Security
		Dim objRoleType As HeroClass.ProviderDataSet.SecurityRoleType
		Dim objUser As HeroClass.ProviderDataSet.SecurityUser
		Dim objAccessProvider As HeroClass.ProviderDataSet.AccessProvider
		Dim objAccessSecurity As HeroClass.ProviderDataSet.AccessSecurity
		Dim objAccessDemographic As HeroClass.ProviderDataSet.AccessDemographic
		Dim objAccessRoster As HeroClass.ProviderDataSet.AccessRoster
		Dim objAccessCds As HeroClass.ProviderDataSet.AccessCds
		Dim objAccessBilling As HeroClass.ProviderDataSet.AccessBilling
		Dim objAccessAppointment As HeroClass.ProviderDataSet.AccessAppointment
		Dim objAccessRx As HeroClass.ProviderDataSet.AccessRx
		Dim objAccessLab As HeroClass.ProviderDataSet.AccessLab
		Dim objAccessTask As HeroClass.ProviderDataSet.AccessTask
		Dim objAccessEncounter As HeroClass.ProviderDataSet.AccessEncounter
		Dim objAccessReferral As HeroClass.ProviderDataSet.AccessReferral
		Dim objAccessRecall As HeroClass.ProviderDataSet.AccessRecall

		intCount = 0

		' For each Security row, a child table with several rows leaves the last row's values in
		' the cell, and a child table with no rows leaves the cell untouched.
		For Each objSecurity In mobjDataSet.Securities

			For Each objRoleType In objSecurity.GetChildRows(objDataRelationRoleType)
				ctlGrid.Item(intCount, ColumnIndex.RoleType, False) = objRoleType.Code
				ctlGrid.Item(intCount, ColumnIndex.RoleTypeDescription, False) = objRoleType.Description
			Next

			For Each objUser In objSecurity.GetChildRows(objDataRelationUser)
				' Only the user code is shown; the User/Role column has no description column.
				ctlGrid.Item(intCount, ColumnIndex.User, False) = objUser.Code
			Next

			For Each objAccessProvider In objSecurity.GetChildRows(objDataRelationAccessProvider)
				ctlGrid.Item(intCount, ColumnIndex.AccessProvider, False) = objAccessProvider.Code
				ctlGrid.Item(intCount, ColumnIndex.AccessProviderDescription, False) = objAccessProvider.Description
			Next

			For Each objAccessSecurity In objSecurity.GetChildRows(objDataRelationAccessSecurity)
				ctlGrid.Item(intCount, ColumnIndex.AccessSecurity, False) = objAccessSecurity.Code
				ctlGrid.Item(intCount, ColumnIndex.AccessSecurityDescription, False) = objAccessSecurity.Description
			Next

			For Each objAccessDemographic In objSecurity.GetChildRows(objDataRelationAccessDemographic)
				ctlGrid.Item(intCount, ColumnIndex.AccessDemographic, False) = objAccessDemographic.Code
				ctlGrid.Item(intCount, ColumnIndex.AccessDemographicDescription, False) = objAccessDemographic.Description
			Next

			For Each objAccessRoster In objSecurity.GetChildRows(objDataRelationAccessRoster)
				ctlGrid.Item(intCount, ColumnIndex.AccessRoster, False) = objAccessRoster.Code
				ctlGrid.Item(intCount, ColumnIndex.AccessRosterDescription, False) = objAccessRoster.Description
			Next

			For Each objAccessCds In objSecurity.GetChildRows(objDataRelationAccessCds)
				ctlGrid.Item(intCount, ColumnIndex.AccessCds, False) = objAccessCds.Code
				ctlGrid.Item(intCount, ColumnIndex.AccessCdsDescription, False) = objAccessCds.Description
			Next

			For Each objAccessBilling In objSecurity.GetChildRows(objDataRelationAccessBilling)
				ctlGrid.Item(intCount, ColumnIndex.AccessBilling, False) = objAccessBilling.Code
				ctlGrid.Item(intCount, ColumnIndex.AccessBillingDescription, False) = objAccessBilling.Description
			Next

			For Each objAccessAppointment In objSecurity.GetChildRows(objDataRelationAccessAppointment)
				ctlGrid.Item(intCount, ColumnIndex.AccessAppointment, False) = objAccessAppointment.Code
				ctlGrid.Item(intCount, ColumnIndex.AccessAppointmentDescription, False) = objAccessAppointment.Description
			Next

			For Each objAccessRx In objSecurity.GetChildRows(objDataRelationAccessRx)
				ctlGrid.Item(intCount, ColumnIndex.AccessRx, False) = objAccessRx.Code
				ctlGrid.Item(intCount, ColumnIndex.AccessRxDescription, False) = objAccessRx.Description
			Next

			For Each objAccessLab In objSecurity.GetChildRows(objDataRelationAccessLab)
				ctlGrid.Item(intCount, ColumnIndex.AccessLab, False) = objAccessLab.Code
				ctlGrid.Item(intCount, ColumnIndex.AccessLabDescription, False) = objAccessLab.Description
			Next

			For Each objAccessTask In objSecurity.GetChildRows(objDataRelationAccessTask)
				ctlGrid.Item(intCount, ColumnIndex.AccessTask, False) = objAccessTask.Code
				ctlGrid.Item(intCount, ColumnIndex.AccessTaskDescription, False) = objAccessTask.Description
			Next

			For Each objAccessEncounter In objSecurity.GetChildRows(objDataRelationAccessEncounter)
				ctlGrid.Item(intCount, ColumnIndex.AccessEncounter, False) = objAccessEncounter.Code
				ctlGrid.Item(intCount, ColumnIndex.AccessEncounterDescription, False) = objAccessEncounter.Description
			Next

			For Each objAccessReferral In objSecurity.GetChildRows(objDataRelationAccessReferral)
				ctlGrid.Item(intCount, ColumnIndex.AccessReferral, False) = objAccessReferral.Code
				ctlGrid.Item(intCount, ColumnIndex.AccessReferralDescription, False) = objAccessReferral.Description
			Next

			For Each objAccessRecall In objSecurity.GetChildRows(objDataRelationAccessRecall)
				ctlGrid.Item(intCount, ColumnIndex.AccessRecall, False) = objAccessRecall.Code
				ctlGrid.Item(intCount, ColumnIndex.AccessRecallDescription, False) = objAccessRecall.Description
			Next

			' Resets the current column after each row is written.
			ctlGrid.Col = 0
			' intCount counts Security rows, so grid row i holds the i-th Security row.
			intCount += 1

		Next

	End Sub

	''' <summary>
	''' Fills the newest, last row with "None"/"No access" for all thirteen areas, so a new entry
	''' starts with no access until edited. Role and User/Role stay empty.
	''' </summary>
	Private Sub ctlGrid_DefaultLoad() Handles ctlGrid.DefaultLoad
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessProvider, False) = "None"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessProviderDescription, False) = "No access"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessSecurity, False) = "None"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessSecurityDescription, False) = "No access"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessDemographic, False) = "None"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessDemographicDescription, False) = "No access"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessRoster, False) = "None"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessRosterDescription, False) = "No access"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessCds, False) = "None"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessCdsDescription, False) = "No access"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessBilling, False) = "None"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessBillingDescription, False) = "No access"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessAppointment, False) = "None"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessAppointmentDescription, False) = "No access"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessRx, False) = "None"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessRxDescription, False) = "No access"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessLab, False) = "None"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessLabDescription, False) = "No access"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessTask, False) = "None"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessTaskDescription, False) = "No access"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessEncounter, False) = "None"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessEncounterDescription, False) = "No access"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessReferral, False) = "None"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessReferralDescription, False) = "No access"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessRecall, False) = "None"
		ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.AccessRecallDescription, False) = "No access"

	End Sub

	''' <summary>
	''' The grid is always editable here.
	''' </summary>
	Private Sub ctlGrid_IsEditable(ByRef blnIsEditable As Boolean) Handles ctlGrid.IsEditable
		'----------------------------------------------------------------
		blnIsEditable = True
		'----------------------------------------------------------------
	End Sub
	''' <summary>
	''' The User/Role lookup gets its entries at lookup time from HeroApplication.UsersAndRoles. The
	''' access lookups already carry fixed Data from BuildLayoutSub, so nothing is done for them.
	''' </summary>
	Private Sub ctlGrid_LookUpDataLoad(ByVal objLookUpInfo As HeroControl.LookUpInfo) Handles ctlGrid.LookUpDataLoad
		'----------------------------------------------------------------
		If objLookUpInfo.ColumnCode = 2 Then
			objLookUpInfo.Data = HeroApplication.UsersAndRoles(Name, True)
		End If
		'----------------------------------------------------------------
	End Sub

	''' <summary>
	''' Only the two Role columns open a dialog; other column indexes match no Case and are left to
	''' their own lookup settings.
	''' </summary>
	Private Sub ctlGrid_LookUp(ByVal intRow As Integer, ByVal intCol As Integer, ByVal blnStartEdit As Boolean) Handles ctlGrid.LookUp
		Dim objFindProvider As FindProvider
		Dim objProviderDataSet As HeroClass.ProviderDataSet
		Dim objRoleType As HeroClass.ProviderDataSet.RoleType

		Select Case intCol
			Case ColumnIndex.RoleType, ColumnIndex.RoleTypeDescription
				objFindProvider = New FindProvider
				' The dialog flags are set before it is shown.
				objFindProvider.Referred = True
				objFindProvider.Wild = True
				If objFindProvider.ShowDialog(Me) = DialogResult.OK Then
					' The chosen result is read through the dialog's IData.DataSet, as a
					' ProviderDataSet.
					objProviderDataSet = CType(CType(objFindProvider, HeroClass._Interface.IData).DataSet, HeroClass.ProviderDataSet)
					If Not (objProviderDataSet Is Nothing) Then
						' Each returned RoleType row overwrites the two cells, so when several are
						' returned the last one remains.
						For Each objRoleType In objProviderDataSet.RoleTypes
							ctlGrid.Item(intRow, ColumnIndex.RoleType, False) = objRoleType.Code
							ctlGrid.Item(intRow, ColumnIndex.RoleTypeDescription, False) = objRoleType.Description
						Next
					Else
						' A confirmed dialog that returns no dataset clears the role code and
						' description.
						ctlGrid.Item(intRow, ColumnIndex.RoleType, False) = Nothing
						ctlGrid.Item(intRow, ColumnIndex.RoleTypeDescription, False) = Nothing
					End If
				End If
				' The dialog is disposed whether or not it was confirmed.
				objFindProvider.Dispose()

				' The uniqueness check runs after every lookup, confirmed or cancelled. When the
				' role code repeats in another row, only this row's description is blanked and the
				' code stays.
				If Not (ctlGrid.CheckUnique(ColumnIndex.RoleType)) Then
					ctlGrid.Item(intRow, ColumnIndex.RoleTypeDescription, False) = Nothing
				End If

		End Select
	End Sub

	''' <summary>
	''' A new row may be appended only when the current last row has a User/Role value, so the grid
	''' never holds two blank rows at its bottom.
	''' </summary>
	Private Sub ctlGrid_OkAppend(ByRef blnOkAppend As Boolean) Handles ctlGrid.OkAppend
		'----------------------------------------------------------------
		blnOkAppend = ValidRow(ctlGrid.RowCount - 1)
		'----------------------------------------------------------------
	End Sub

	''' <summary>
	''' Deleting is always allowed. A deleted row disappears from storage because IData_LoadDataSet
	''' flags every unmatched Security row as deleted.
	''' </summary>
	Private Sub ctlGrid_OkDelete(ByRef blnOkDelete As Boolean, ByVal intRow As Integer) Handles ctlGrid.OkDelete
		'----------------------------------------------------------------
		blnOkDelete = True
		'----------------------------------------------------------------
	End Sub

	''' <summary>
	''' For a control named Security, the key is "Security1009".
	''' </summary>
	Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
		'----------------------------------------------------------------
		strRegistryKey = Name & CStr(GridVersion)
		'----------------------------------------------------------------
	End Sub

	''' <summary>
	''' Goes through the DataSet setter's Nothing branch, which re-reads the parent's dataset and
	''' rebuilds the grid; before Activate it does nothing.
	''' </summary>
	Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad

		DataSet = Nothing

	End Sub

	''' <summary>
	''' Empties the grid and drops the dataset reference. The next Activate then fetches again, and
	''' IData_LoadDataSet does nothing until it has.
	''' </summary>
	Private Sub IData_Clear() Implements HeroClass._Interface.IData.Clear
		'----------------------------------------------------------------
		ctlGrid.LoadData(0)
		mobjDataSet = Nothing
		'----------------------------------------------------------------
	End Sub

	''' <summary>
	''' Writes the grid into the given dataset. It acts only after Activate, and only when the
	''' dataset has a provider, which becomes the parent of new Security rows.
	''' </summary>
	Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
		'----------------------------------------------------------------
		If Not (mobjDataSet Is Nothing) Then

			Dim objProviderDataSet As HeroClass.ProviderDataSet
			Dim objProvider As HeroClass.ProviderDataSet.Provider
			Dim objSecurity As HeroClass.ProviderDataSet.Security
			Dim blnRoleTypeMatch As Boolean
			Dim intCount As Integer

			' The given dataset must be a ProviderDataSet; one without provider rows is left
			' untouched.
			objProviderDataSet = CType(objDataSet, HeroClass.ProviderDataSet)
			If objProviderDataSet.Providers.Count = 0 Then
				Exit Sub
			End If
			objProvider = objProviderDataSet.Providers(0)

			' First flags every existing Security row with its Deleted field; only rows matched by
			' a grid row are unflagged below. The rows stay in the table, so entries removed from
			' the grid remain present but flagged.
			For Each objSecurity In objProviderDataSet.Securities
				objSecurity.Deleted = True
			Next

			Dim objDataRelationRoleType As System.Data.DataRelation
			Dim objDataRelationUser As System.Data.DataRelation
			Dim objDataRelationAccessProvider As System.Data.DataRelation
			Dim objDataRelationAccessSecurity As System.Data.DataRelation
			Dim objDataRelationAccessDemographic As System.Data.DataRelation
			Dim objDataRelationAccessRoster As System.Data.DataRelation
			Dim objDataRelationAccessCds As System.Data.DataRelation
			Dim objDataRelationAccessBilling As System.Data.DataRelation
			Dim objDataRelationAccessAppointment As System.Data.DataRelation
			Dim objDataRelationAccessRx As System.Data.DataRelation
			Dim objDataRelationAccessLab As System.Data.DataRelation
			Dim objDataRelationAccessTask As System.Data.DataRelation
			Dim objDataRelationAccessEncounter As System.Data.DataRelation
			Dim objDataRelationAccessReferral As System.Data.DataRelation
			Dim objDataRelationAccessRecall As System.Data.DataRelation
			Dim objSecurityRoleType As HeroClass.ProviderDataSet.SecurityRoleType
			Dim objSecurityUser As HeroClass.ProviderDataSet.SecurityUser
			Dim strProviderRoleType As String

			' Relations are taken by position, as in ctlGrid_DataLoad.
			With objProviderDataSet.Securities
				objDataRelationRoleType = .ChildRelations(0)
				objDataRelationUser = .ChildRelations(1)
				objDataRelationAccessProvider = .ChildRelations(2)
				objDataRelationAccessSecurity = .ChildRelations(3)
				objDataRelationAccessDemographic = .ChildRelations(4)
				objDataRelationAccessRoster = .ChildRelations(5)
				objDataRelationAccessCds = .ChildRelations(6)
				objDataRelationAccessBilling = .ChildRelations(7)
				objDataRelationAccessAppointment = .ChildRelations(8)
				objDataRelationAccessRx = .ChildRelations(9)
				objDataRelationAccessLab = .ChildRelations(10)
				objDataRelationAccessTask = .ChildRelations(11)
				objDataRelationAccessEncounter = .ChildRelations(12)
				objDataRelationAccessReferral = .ChildRelations(13)
				objDataRelationAccessRecall = .ChildRelations(14)
			End With

			Dim objAccessProvider As HeroClass.ProviderDataSet.AccessProvider
			Dim objAccessSecurity As HeroClass.ProviderDataSet.AccessSecurity
			Dim objAccessDemographic As HeroClass.ProviderDataSet.AccessDemographic
			Dim objAccessRoster As HeroClass.ProviderDataSet.AccessRoster
			Dim objAccessCds As HeroClass.ProviderDataSet.AccessCds
			Dim objAccessBilling As HeroClass.ProviderDataSet.AccessBilling
			Dim objAccessAppointment As HeroClass.ProviderDataSet.AccessAppointment
			Dim objAccessRx As HeroClass.ProviderDataSet.AccessRx
			Dim objAccessLab As HeroClass.ProviderDataSet.AccessLab
			Dim objAccessTask As HeroClass.ProviderDataSet.AccessTask
			Dim objAccessEncounter As HeroClass.ProviderDataSet.AccessEncounter
			Dim objAccessReferral As HeroClass.ProviderDataSet.AccessReferral
			Dim objAccessRecall As HeroClass.ProviderDataSet.AccessRecall
			'----------------------------------------------------------------
			For intCount = 0 To ctlGrid.RowCount - 1
				' Blank rows, with no User/Role, are skipped; they neither match nor create
				' anything.
				If ValidRow(intCount) Then
					blnRoleTypeMatch = False
					' A Security row matches when one of its user rows has the grid's user code
					' and its role equals the grid's role. Its role is the last role type row's
					' code, or "" when it has none. An empty grid role cell converts to Nothing,
					' which VB compares equal to "". So grid row (role empty, user U1) matches a
					' Security with user U1 and no role type, but not one with role R1.
					For Each objSecurity In objProviderDataSet.Securities
						For Each objSecurityUser In objSecurity.GetChildRows(objDataRelationUser)
							If (CStr(ctlGrid.Item(intCount, ColumnIndex.User, False)) = objSecurityUser.Code) Then
								strProviderRoleType = ""
								For Each objSecurityRoleType In objSecurity.GetChildRows(objDataRelationRoleType)
									strProviderRoleType = objSecurityRoleType.Code
								Next
								blnRoleTypeMatch = (CStr(ctlGrid.Item(intCount, ColumnIndex.RoleType, False)) = strProviderRoleType)
								If (blnRoleTypeMatch) Then
									' Exit For keeps objSecurity on the matched row, which the
									' Deleted = False step below relies on.
									Exit For
								End If
							End If
						Next
						If (blnRoleTypeMatch) Then
							Exit For
						End If
					Next
					' Two grid rows with the same user and role both resolve to the same Security
					' row, and the later row's values overwrite the earlier ones.
					If (blnRoleTypeMatch) Then
						objSecurity.Deleted = False
					Else
						' A new entry is a Security row under the first provider, stamped with the
						' current time. It gets one user row and one row in each of the thirteen
						' access tables, so the copy loops below have rows to fill.
						objSecurity = objProviderDataSet.Securities.NewSecurity()
						objSecurity.SetParentRow(objProvider)
						objProviderDataSet.Securities.AddSecurity(objSecurity)

						objSecurity.AddDate = Now

						objSecurityUser = objProviderDataSet.SecurityUsers.NewSecurityUser()
						objSecurityUser.SetParentRow(objSecurity)
						objProviderDataSet.SecurityUsers.AddSecurityUser(objSecurityUser)

						objAccessProvider = objProviderDataSet.AccessProviders.NewAccessProvider()
						objAccessProvider.SetParentRow(objSecurity)
						objProviderDataSet.AccessProviders.AddAccessProvider(objAccessProvider)

						objAccessSecurity = objProviderDataSet.AccessSecurities.NewAccessSecurity()
						objAccessSecurity.SetParentRow(objSecurity)
						objProviderDataSet.AccessSecurities.AddAccessSecurity(objAccessSecurity)

						objAccessDemographic = objProviderDataSet.AccessDemographics.NewAccessDemographic()
						objAccessDemographic.SetParentRow(objSecurity)
						objProviderDataSet.AccessDemographics.AddAccessDemographic(objAccessDemographic)

						objAccessRoster = objProviderDataSet.AccessRosters.NewAccessRoster()
						objAccessRoster.SetParentRow(objSecurity)
						objProviderDataSet.AccessRosters.AddAccessRoster(objAccessRoster)

						objAccessCds = objProviderDataSet.AccessCdses.NewAccessCds()
						objAccessCds.SetParentRow(objSecurity)
						objProviderDataSet.AccessCdses.AddAccessCds(objAccessCds)

						objAccessBilling = objProviderDataSet.AccessBillings.NewAccessBilling()
						objAccessBilling.SetParentRow(objSecurity)
						objProviderDataSet.AccessBillings.AddAccessBilling(objAccessBilling)

						objAccessAppointment = objProviderDataSet.AccessAppointments.NewAccessAppointment()
						objAccessAppointment.SetParentRow(objSecurity)
						objProviderDataSet.AccessAppointments.AddAccessAppointment(objAccessAppointment)

						objAccessRx = objProviderDataSet.AccessRxs.NewAccessRx()
						objAccessRx.SetParentRow(objSecurity)
						objProviderDataSet.AccessRxs.AddAccessRx(objAccessRx)

						objAccessLab = objProviderDataSet.AccessLabs.NewAccessLab()
						objAccessLab.SetParentRow(objSecurity)
						objProviderDataSet.AccessLabs.AddAccessLab(objAccessLab)

						objAccessTask = objProviderDataSet.AccessTasks.NewAccessTask()
						objAccessTask.SetParentRow(objSecurity)
						objProviderDataSet.AccessTasks.AddAccessTask(objAccessTask)

						objAccessEncounter = objProviderDataSet.AccessEncounters.NewAccessEncounter()
						objAccessEncounter.SetParentRow(objSecurity)
						objProviderDataSet.AccessEncounters.AddAccessEncounter(objAccessEncounter)

						objAccessReferral = objProviderDataSet.AccessReferrals.NewAccessReferral()
						objAccessReferral.SetParentRow(objSecurity)
						objProviderDataSet.AccessReferrals.AddAccessReferral(objAccessReferral)

						objAccessRecall = objProviderDataSet.AccessRecalls.NewAccessRecall()
						objAccessRecall.SetParentRow(objSecurity)
						objProviderDataSet.AccessRecalls.AddAccessRecall(objAccessRecall)

					End If
					' Adds a role type row only when the grid has a role and the Security row has
					' none; GetUpperBound(0) is -1 for an empty array. Because And evaluates both
					' sides, GetChildRows runs even when the role cell is empty.
					If Len(CStr(ctlGrid.Item(intCount, ColumnIndex.RoleType, False))) <> 0 And objSecurity.GetChildRows(objDataRelationRoleType).GetUpperBound(0) < 0 Then
						objSecurityRoleType = objProviderDataSet.SecurityRoleTypes.NewSecurityRoleType()
						objSecurityRoleType.SetParentRow(objSecurity)
						objProviderDataSet.SecurityRoleTypes.AddSecurityRoleType(objSecurityRoleType)
					End If

					' Copies the role into every role type row. CodeTable is ROLETYPE for a
					' non-empty code and empty otherwise, so a role cleared in the grid keeps its
					' row with empty values.
					For Each objSecurityRoleType In objSecurity.GetChildRows(objDataRelationRoleType)

						objSecurityRoleType.Code = CStr(ctlGrid.Item(intCount, ColumnIndex.RoleType, False))

						objSecurityRoleType.CodeTable = CStr(IIf(Len(objSecurityRoleType.Code) <> 0, "ROLETYPE", ""))

					Next

					' User rows get the grid's code and the fixed USER code table.
					For Each objSecurityUser In objSecurity.GetChildRows(objDataRelationUser)
						objSecurityUser.Code = CStr(ctlGrid.Item(intCount, ColumnIndex.User, False))
						objSecurityUser.CodeTable = "USER"
					Next

					' Each access area copies its code and description from its two grid columns
					' into its rows and sets the ACCESS code table; the twelve blocks below repeat
					' this per area.
					For Each objAccessProvider In objSecurity.GetChildRows(objDataRelationAccessProvider)
						objAccessProvider.Code = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessProvider, False))
						objAccessProvider.Description = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessProviderDescription, False))
						objAccessProvider.CodeTable = "ACCESS"
					Next

					For Each objAccessSecurity In objSecurity.GetChildRows(objDataRelationAccessSecurity)
						objAccessSecurity.Code = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessSecurity, False))
						objAccessSecurity.Description = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessSecurityDescription, False))
						objAccessSecurity.CodeTable = "ACCESS"
					Next

					For Each objAccessDemographic In objSecurity.GetChildRows(objDataRelationAccessDemographic)
						objAccessDemographic.Code = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessDemographic, False))
						objAccessDemographic.Description = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessDemographicDescription, False))
						objAccessDemographic.CodeTable = "ACCESS"
					Next

					For Each objAccessRoster In objSecurity.GetChildRows(objDataRelationAccessRoster)
						objAccessRoster.Code = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessRoster, False))
						objAccessRoster.Description = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessRosterDescription, False))
						objAccessRoster.CodeTable = "ACCESS"
					Next

					For Each objAccessCds In objSecurity.GetChildRows(objDataRelationAccessCds)
						objAccessCds.Code = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessCds, False))
						objAccessCds.Description = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessCdsDescription, False))
						objAccessCds.CodeTable = "ACCESS"
					Next

					For Each objAccessBilling In objSecurity.GetChildRows(objDataRelationAccessBilling)
						objAccessBilling.Code = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessBilling, False))
						objAccessBilling.Description = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessBillingDescription, False))
						objAccessBilling.CodeTable = "ACCESS"
					Next

					For Each objAccessAppointment In objSecurity.GetChildRows(objDataRelationAccessAppointment)
						objAccessAppointment.Code = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessAppointment, False))
						objAccessAppointment.Description = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessAppointmentDescription, False))
						objAccessAppointment.CodeTable = "ACCESS"
					Next

					For Each objAccessRx In objSecurity.GetChildRows(objDataRelationAccessRx)
						objAccessRx.Code = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessRx, False))
						objAccessRx.Description = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessRxDescription, False))
						objAccessRx.CodeTable = "ACCESS"
					Next

					For Each objAccessLab In objSecurity.GetChildRows(objDataRelationAccessLab)
						objAccessLab.Code = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessLab, False))
						objAccessLab.Description = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessLabDescription, False))
						objAccessLab.CodeTable = "ACCESS"
					Next

					For Each objAccessTask In objSecurity.GetChildRows(objDataRelationAccessTask)
						objAccessTask.Code = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessTask, False))
						objAccessTask.Description = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessTaskDescription, False))
						objAccessTask.CodeTable = "ACCESS"
					Next

					For Each objAccessEncounter In objSecurity.GetChildRows(objDataRelationAccessEncounter)
						objAccessEncounter.Code = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessEncounter, False))
						objAccessEncounter.Description = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessEncounterDescription, False))
						objAccessEncounter.CodeTable = "ACCESS"
					Next

					For Each objAccessReferral In objSecurity.GetChildRows(objDataRelationAccessReferral)
						objAccessReferral.Code = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessReferral, False))
						objAccessReferral.Description = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessReferralDescription, False))
						objAccessReferral.CodeTable = "ACCESS"
					Next

					For Each objAccessRecall In objSecurity.GetChildRows(objDataRelationAccessRecall)
						objAccessRecall.Code = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessRecall, False))
						objAccessRecall.Description = CStr(ctlGrid.Item(intCount, ColumnIndex.AccessRecallDescription, False))
						objAccessRecall.CodeTable = "ACCESS"
					Next

				End If
			Next

		End If
		'----------------------------------------------------------------
	End Sub

End Class
