' Lists a provider's encounters in a grid, filtered by status, type and date range. Every filter
' change, the provider picker, the More button, Refresh and Undo only start objTimer. Its Tick
' handler builds a request with Datas, reads it synchronously into mobjDataSet and calls DataLoad,
' which sizes the grid and sets the caption. The grid then pulls its rows through its DataLoad
' event, filling them bottom-up. Encounter notifications that match the provider's role start an
' asynchronous read instead, whose callback is marshalled onto the UI thread before mobjDataSet is
' replaced.
Imports System.Xml
Imports HeroClass
Imports HeroControl

Partial Public Class Encounters
	Implements _Interface.INotify
	Implements _Interface.IRecord

	''' <summary>
	''' Current result list. It is Nothing before the first read and after a tick with no provider,
	''' and DataLoad treats Nothing as zero rows.
	''' </summary>
	Private mobjDataSet As EncountersDataSet
	''' <summary>
	''' Provider whose encounters are listed; while it is Nothing the timer sends no request and
	''' IsCovered returns False.
	''' </summary>
	Private mobjProviderDataSet As ProviderDataSet
	''' <summary>
	''' Caption without the count suffix, taken at Load so DataLoad can rebuild Text each time
	''' without stacking suffixes.
	''' </summary>
	Private mstrCaption As String

	''' <summary>
	''' A result with at least this many rows counts as possibly cut short: the caption shows "+"
	''' and More is enabled.
	''' </summary>
	Private Const MaxEncounterCount As Integer = 500
	Private Const InsetLabel As Integer = 6
	Private Const DefaultIndexStatus As Integer = 0
	Private Const DefaultIndexType As Integer = 3
	''' <summary>
	''' Appended to the form name to form the grid's registry key, e.g. a form named Encounters gets
	''' "Encounters1003", so changing it gives the grid a fresh stored layout.
	''' </summary>
	Private Const GridVersion As Integer = 1003

	''' <summary>
	''' Same signature as ProxyCallBack, so objProxyInvoke can be passed to Control.Invoke.
	''' </summary>
	Private Delegate Sub ProxyInvoke(ByVal objAsyncResult As IAsyncResult)

	Public Shared Function Datas(ByVal objProviderDataSet As ProviderDataSet, ByVal strStatus As String, ByVal strType As String, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date) As DataSet
		Dim objDataSet As New EncountersDataSet
		' Constraints are off so child rows can be added before their required columns are filled.
		objDataSet.EnforceConstraints = False
		'
		Dim objEncounterDataRow As EncountersDataSet.Encounter = objDataSet.Encounters.NewEncounter
		objDataSet.Encounters.AddEncounter(objEncounterDataRow)
		' The request is a single Encounter row with one RoleID, SiteNo, Status, Type and
		' DateRange child row, each parented to it.
		objEncounterDataRow.ModifyRead = "ByRole"
		'
		Dim objRoleIDDataRow As EncountersDataSet.RoleID = objDataSet.RoleIDs.NewRoleID
		' The parent is set before the row is added so the relation links it to the one Encounter
		' row.
		objRoleIDDataRow.SetParentRow(objEncounterDataRow)
		objDataSet.RoleIDs.AddRoleID(objRoleIDDataRow)
		Dim objProviderRoleIDDataRow As ProviderDataSet.RoleID
		' Each pass overwrites Identifier, so only the provider's last RoleID is sent; with no
		' RoleIDs the Identifier stays unset.
		For Each objProviderRoleIDDataRow In objProviderDataSet.RoleIDs
			objRoleIDDataRow.Identifier = objProviderRoleIDDataRow.Identifier
		Next
		'
		Dim objSiteNoDataRow As EncountersDataSet.SiteNo = objDataSet.SiteNos.NewSiteNo
		objSiteNoDataRow.SetParentRow(objEncounterDataRow)
		objDataSet.SiteNos.AddSiteNo(objSiteNoDataRow)
		' The Using block closes the key opened by RegistryKeyLocalMachine once SiteNo is read.
		Using objRegistryKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
			objSiteNoDataRow._NameSpace = CType(objRegistryKey.GetValue("SiteNo"), String)
		End Using
		'
		Dim objStatusDataRow As EncountersDataSet.Status = objDataSet.Statuses.NewStatus
		objStatusDataRow.SetParentRow(objEncounterDataRow)
		objDataSet.Statuses.AddStatus(objStatusDataRow)
		' Callers pass the combo boxes' display text, so status and type go out as that text.
		objStatusDataRow.Code = strStatus
		'
		Dim objTypeDataRow As EncountersDataSet.[Type] = objDataSet.Types.NewType
		objTypeDataRow.SetParentRow(objEncounterDataRow)
		objDataSet.Types.AddType(objTypeDataRow)
		objTypeDataRow.Code = strType
		'
		Dim objDateRangeDataRow As EncountersDataSet.DateRange = objDataSet.DateRanges.NewDateRange
		objDateRangeDataRow.SetParentRow(objEncounterDataRow)
		objDataSet.DateRanges.AddDateRange(objDateRangeDataRow)
		objDateRangeDataRow.BegDate = dtmBegDate
		objDateRangeDataRow.EndDate = dtmEndDate
		'
		Return objDataSet
	End Function

	''' <summary>
	''' Opens a new key on every call; the caller owns it and must dispose it.
	''' </summary>
	Private Shared ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
		Get
			Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
		End Get
	End Property

	''' <summary>
	''' intCount stays 0 without data. With 500 rows the caption becomes "Caption (500+)" and More
	''' is enabled; with 42, "Caption (42)" and More disabled; with 0, the bare caption.
	''' </summary>
	Private Sub DataLoad()
		Dim intCount As Integer
		If mobjDataSet IsNot Nothing Then intCount = mobjDataSet.Encounters.Count
		Me.ctlGrid.LoadData(intCount)
		Me.Text = Me.mstrCaption & CType(IIf(intCount <> 0, " (" & CType(intCount, String) & CType(IIf(intCount < MaxEncounterCount, ")", "+)"), String), ""), String)
		cmdMore.Enabled = (intCount >= MaxEncounterCount)
	End Sub

	Private Sub DisplayProvider()
		' Stays Nothing when no provider is set, which clears the label.
		Dim strString As String
		If mobjProviderDataSet IsNot Nothing Then
			Dim objNameDataRow As ProviderDataSet.Name
			' With several Name rows the last one wins; every RoleID is then appended, giving
			' "Last, First - R1 - R2".
			For Each objNameDataRow In mobjProviderDataSet.Names
				strString = objNameDataRow.LastName & ", " & objNameDataRow.FirstName
			Next
			Dim objRoleIDDataRow As ProviderDataSet.RoleID
			For Each objRoleIDDataRow In mobjProviderDataSet.RoleIDs
				strString &= " - " & objRoleIDDataRow.Identifier
			Next
		End If
		Me.lblProvider.Text = strString
	End Sub

	''' <summary>
	''' Returns False when no provider is chosen and True for a missing data set. With several
	''' RoleIDs only the last comparison counts, and it is made against the provider's last
	''' RoleID, as the request sends it.
	''' </summary>
	Private Function IsCovered(ByVal objDataSet As DataSet) As Boolean
		If mobjProviderDataSet IsNot Nothing Then
			If objDataSet Is Nothing Then
				Return True
			Else
				Dim objRoleIDDataRow As EncounterDataSet.RoleID
				' Notification sets are cast to the single-encounter EncounterDataSet type. If
				' there are no RoleID rows, the result stays False.
				For Each objRoleIDDataRow In CType(objDataSet, EncounterDataSet).RoleIDs
					'
					'             Same Enrolled RoleID
					'
					IsCovered = mobjProviderDataSet.RoleIDs.Count > 0 AndAlso mobjProviderDataSet.RoleIDs(mobjProviderDataSet.RoleIDs.Count - 1).Identifier = objRoleIDDataRow.Identifier
				Next
			End If
		End If
	End Function

	Private Sub ProxyCallBack(ByVal objAsyncResult As IAsyncResult)
		Dim objDelegate As New ProxyInvoke(AddressOf Me.objProxyInvoke)
		' Runs on the thread that completes the read. Invoke blocks until objProxyInvoke has run
		' on the UI thread, which is needed because it touches mobjDataSet and controls.
		Me.Invoke(objDelegate, New Object() {objAsyncResult})
	End Sub

	Private Sub objProxyInvoke(ByVal objAsyncResult As IAsyncResult)
		mobjDataSet = Nothing
		Try
			mobjDataSet = New EncountersDataSet
			mobjDataSet.EnforceConstraints = False
			' AsyncState carries the Proxy that started the call, and EndExecute finishes that
			' call.
			Dim objProxy As Proxy = CType(objAsyncResult.AsyncState, Proxy)
			Dim objXmlReader As New XmlNodeReader(objProxy.EndExecute(objAsyncResult).Data)
			mobjDataSet.ReadXml(objXmlReader)
			Dim objDataProcess As New DataProcess
			objDataProcess.UnClean(mobjDataSet, False)
		Catch Exception As Exception
			MsgBox(Exception.Message, MsgBoxStyle.Critical, Text)
		End Try
		Me.DataLoad()
	End Sub

	Private Sub Encounters_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
		HeroApplication.CloseForm(Me)
	End Sub

	Private Sub Encounters_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Captured before Undo starts any load, because DataLoad later appends counts to Text.
		mstrCaption = Text
		' Undo sets the default filters and starts the timer, so the first read happens on the
		' first tick.
		IRecord_Undo()
	End Sub

	Private Sub Encounters_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
		' The label stretches to the right edge, less a 6-pixel margin; the grid fills the full
		' width and the height below its top.
		lblProvider.Width = ClientSize.Width - lblProvider.Left - 6
		ctlGrid.Width = ClientSize.Width
		ctlGrid.Height = ClientSize.Height - ctlGrid.Top
		If MdiParent IsNot Nothing Then HeroApplication.ResizeForm(Me)
	End Sub

	Private Sub cbo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStatus.SelectedIndexChanged, cboType.SelectedIndexChanged
		' The read happens in objTimer_Tick, so changes made before the tick are folded into one
		' request.
		objTimer.Start()
	End Sub

	Private Sub cmdMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMore.Click
		' Only enabled with at least MaxEncounterCount rows, so row 0 exists. Moving the end date
		' to that encounter's date pages toward older encounters. The explicit Start also covers
		' the case where the date does not change.
		dtpEndDate.Value = mobjDataSet.Encounters(0).EncounterDate
		objTimer.Start()
	End Sub

	Private Sub cmdProvider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProvider.Click
		Dim objFindProvider As New FindProvider
		objFindProvider.ProviderOnly = True
		objFindProvider.Referred = True
		objFindProvider.Wild = True
		' The current provider is passed as the preset. On OK the picker's data set becomes the
		' provider.
		CType(objFindProvider, _Interface.IData).DataSet = mobjProviderDataSet
		If objFindProvider.ShowDialog(Me) = DialogResult.OK Then
			mobjProviderDataSet = CType(CType(objFindProvider, _Interface.IData).DataSet, ProviderDataSet)
			DisplayProvider()
			objTimer.Start()
		End If
		objFindProvider.Dispose()
	End Sub

	Private Sub dtpBegDate_ValueChanged() Handles dtpBegDate.ValueChanged
		objTimer.Start()
	End Sub

	Private Sub dtpEndDate_ValueChanged() Handles dtpEndDate.ValueChanged
		objTimer.Start()
	End Sub

	''' <summary>
	''' Values are grid column indexes and must follow the order of the columns in
	''' ctlGrid_BuildLayout.
	''' </summary>
	Private Enum ColumnIndex
		EncounterDate
		LastName
		FirstName
		Template
		[Type]
		Description
	End Enum

	Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
		ctlGrid.Column(New GridColumn(GridDataType.Date, "Date"))
		ctlGrid.Column(New GridColumn(GridDataType.Character, "Last", Nothing, 90))
		ctlGrid.Column(New GridColumn(GridDataType.Character, "First", Nothing, 80))
		ctlGrid.Column(New GridColumn(GridDataType.Character, "Template", Nothing, 70))
		ctlGrid.Column(New GridColumn(GridDataType.Character, "Type", Nothing, 70))
		' The "Re" column shows Description.
		ctlGrid.Column(New GridColumn(GridDataType.Character, "Re", Nothing, 70))
	End Sub

	Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
		strCaption = Name
	End Sub

	Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
		' Takes the patient-name relation by position, so reordering the schema's relations breaks
		' this lookup.
		Dim objPatientNameRelation As DataRelation = CType(mobjDataSet.Encounters, DataTable).ChildRelations(2)
		' intRow counts down, so data row k lands in grid row Count-1-k; with 3 rows, data rows 0,
		' 1, 2 fill grid rows 2, 1, 0.
		Dim intRow As Integer = mobjDataSet.Encounters.Count
		Dim objEncounterDataRow As EncountersDataSet.Encounter
		For Each objEncounterDataRow In mobjDataSet.Encounters
			'
			intRow -= 1
			ctlGrid.Item(intRow, ColumnIndex.EncounterDate) = objEncounterDataRow.EncounterDate
			ctlGrid.Item(intRow, ColumnIndex.Template) = objEncounterDataRow.Template
			ctlGrid.Item(intRow, ColumnIndex.Type) = objEncounterDataRow._Type
			ctlGrid.Item(intRow, ColumnIndex.Description) = objEncounterDataRow.Description
			'
			Dim objChildRow As Data.DataRow
			' If there are several names the last one wins; with none, the name cells are left
			' unset.
			For Each objChildRow In objEncounterDataRow.GetChildRows(objPatientNameRelation)
				Dim objPatientNameDataRow As EncountersDataSet.PatientName = CType(objChildRow, EncountersDataSet.PatientName)
				ctlGrid.Item(intRow, ColumnIndex.LastName) = objPatientNameDataRow.LastName
				ctlGrid.Item(intRow, ColumnIndex.FirstName) = objPatientNameDataRow.FirstName
			Next
		Next
	End Sub

	Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
		' Builds a one-encounter request carrying only the selected row's EncounterNo Identifier,
		' then opens it in an Encounter form.
		Dim objDataSet As New EncountersDataSet
		objDataSet.EnforceConstraints = False
		'
		Dim objEncounterDataRow As EncountersDataSet.Encounter = objDataSet.Encounters.NewEncounter
		objDataSet.Encounters.AddEncounter(objEncounterDataRow)
		'
		Dim objEncounterNoDataRow As EncountersDataSet.EncounterNo = objDataSet.EncounterNos.NewEncounterNo
		objEncounterNoDataRow.SetParentRow(objEncounterDataRow)
		objDataSet.EncounterNos.AddEncounterNo(objEncounterNoDataRow)
		'
		Dim objEncounterNoRelation As DataRelation = CType(mobjDataSet.Encounters, DataTable).ChildRelations(0)
		' Reverses the bottom-up fill. With Count 3, grid row 0 maps to data row 2. It uses
		' ctlGrid.Row rather than the intRow argument.
		Dim objSelectDataRow As EncountersDataSet.Encounter = CType(mobjDataSet.Encounters.Item(mobjDataSet.Encounters.Count - ctlGrid.Row - 1), EncountersDataSet.Encounter)
		Dim objChildRow As Data.DataRow
		For Each objChildRow In objSelectDataRow.GetChildRows(objEncounterNoRelation)
			Dim objEncounterNoCurrentDataRow As EncountersDataSet.EncounterNo = CType(objChildRow, EncountersDataSet.EncounterNo)
			objEncounterNoDataRow.Identifier = objEncounterNoCurrentDataRow.Identifier
		Next
		'
		HeroApplication.LoadForm(New Encounter, objDataSet)
	End Sub

	Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
		strRegistryKey = Name & GridVersion
	End Sub

	Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
		' Refills the grid from the data already held, without reading again.
		If mobjDataSet IsNot Nothing Then ctlGrid.LoadData(mobjDataSet.Encounters.Count)
	End Sub

	Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData
		' No sorting is requested; the row order comes from the bottom-up fill.
		intSortData = NoSort
	End Sub

	Private Sub INotify_Notify(ByVal intNotifyType As Integer, ByVal objNewDataSet As System.Data.DataSet, ByVal objOldDataSet As System.Data.DataSet) Implements _Interface.INotify.Notify
		Select Case intNotifyType
			Case CType(_Interface.INotifyType.Encounter, Integer)
				' Or evaluates both sides, so a refresh happens when either the new or the old
				' version matched the provider, e.g. an encounter moved away from this provider.
				' The query uses the current filter values, and the result arrives through
				' ProxyCallBack.
				If IsCovered(objNewDataSet) Or IsCovered(objOldDataSet) Then
					Utility.ReadAsyncExecute(New AsyncCallback(AddressOf Me.ProxyCallBack), DataSets.Encounters, Datas(mobjProviderDataSet, cboStatus.Text, cboType.Text, dtpBegDate.Value, dtpEndDate.Value), DataSets.Encounters, CType(_Interface.INotifyType.Encounter, Integer), Text)
				End If
		End Select
	End Sub

	''' <summary>
	''' The list holds nothing to edit: Compare and Save report success, while OkCOpy and OkDelete
	''' refuse.
	''' </summary>
	Private Function IRecord_Compare() As Boolean Implements _Interface.IRecord.Compare
		Return True
	End Function

	Private Function IRecord_Delete() As Boolean Implements _Interface.IRecord.Delete
	End Function

	Private Function IRecord_Description() As String Implements _Interface.IRecord.Description
		Return Name
	End Function

	Private Function IRecord_FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements _Interface.IRecord.FetchData
	End Function

	Private Function IRecord_OkCOpy() As Boolean Implements _Interface.IRecord.OkCOpy
		Return False
	End Function

	Private Function IRecord_OkDelete() As Boolean Implements _Interface.IRecord.OkDelete
		Return False
	End Function

	Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements _Interface.IRecord.Print
	End Function

	Private Function IRecord_Save() As Boolean Implements _Interface.IRecord.Save
		Return True
	End Function

	Private Sub IRecord_Copy() Implements _Interface.IRecord.Copy
	End Sub

	Private Sub IRecord_Refresh() Implements _Interface.IRecord.Refresh
		' Rereads on the next tick with the current filters.
		objTimer.Start()
	End Sub

	Private Sub IRecord_Undo() Implements _Interface.IRecord.Undo
		' Resets the provider to the application's current one. The begin date goes to an early
		' fixed date and the end date to today, so the range covers past encounters. Indexes 0 and
		' 3 pick the default status and type entries.
		mobjProviderDataSet = HeroApplication.Provider
		DisplayProvider()
		dtpBegDate.Value = #12/30/1899#
		dtpEndDate.Value = Today
		cboStatus.SelectedIndex = CType(0, Integer)
		cboType.SelectedIndex = CType(3, Integer)
		objTimer.Start()
	End Sub

	Private Sub objTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles objTimer.Tick
		' Stopped first so each tick triggers a single read.
		objTimer.Stop()
		' Without a provider the set stays Nothing and DataLoad empties the grid.
		mobjDataSet = Nothing
		If mobjProviderDataSet IsNot Nothing Then
			HeroApplication.WaitCursor(True)
			' A synchronous read, shown with the wait cursor, replaces the whole list.
			mobjDataSet = CType(Utility.ReadExecute(False, DataSets.Encounters, Datas(mobjProviderDataSet, cboStatus.Text, cboType.Text, dtpBegDate.Value, dtpEndDate.Value), DataSets.Encounters, CType(_Interface.INotifyType.Encounter, Integer), Text, ""), EncountersDataSet)
			HeroApplication.WaitCursor(False)
		End If
		DataLoad()
	End Sub

End Class
