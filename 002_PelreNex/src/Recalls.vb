' Shows a grid of recall records for one provider, filtered by status, recall type and a date
' range, and runs batch actions on them. Any change to a filter restarts objTimer. Its Tick
' handler builds a request with Datas, reads it synchronously into mobjDataSet, and calls
' DataLoad, which makes ctlGrid call back into ctlGrid_DataLoad to fill the cells. The batch
' buttons send the same request shape with a different ModifyRead value and then restart the timer
' so the grid reloads. Change notifications that touch the selected provider trigger an
' asynchronous read whose result is marshalled back to the UI thread through ProxyCallBack.
Imports HeroClass
Imports HeroClass._Interface
Imports HeroControl


Public Class Recalls
    Implements INotify, IRecord

	''' <summary>
	''' Result of the last read. It is set to Nothing before each reload, so the grid shows zero
	''' rows when no provider is selected or a read fails.
	''' </summary>
	Private mobjDataSet As RecallsDataSet
	''' <summary>
	''' Provider whose recalls are shown. It starts as the main-toolbar provider in IRecord_Undo and
	''' is replaced through cmdProvider. Datas, IsCovered and the command checks all read from it.
	''' </summary>
	Private mobjProviderDataSet As ProviderDataSet

	''' <summary>
	''' Settings for the recall-type lookup dialog, built once in Recalls_Load.
	''' </summary>
	Private mobjTypeLookUpInfo As LookUpInfo
	''' <summary>
	''' Recall type chosen in the lookup dialog, or Nothing when no type is chosen. DisplayType
	''' copies its last Code into txtType.
	''' </summary>
	Private mobjTypeDataSet As CodeDataSet

	''' <summary>
	''' Form caption captured at load, before any row count is appended, so DataLoad can rebuild the
	''' title without the "(n)" suffixes piling up.
	''' </summary>
	Private mstrCaption As String

	''' <summary>
	''' Grid column positions. The order must match the order of the Column calls in
	''' ctlGrid_BuildLayout, because cells are addressed by these values: DueDate is 0 and FirstName
	''' is 16, for 17 columns.
	''' </summary>
	Private Enum ColumnIndex As Integer
		DueDate
		[Code]
		Description
		Letter1Date
		Letter1Code
		Letter1Description
		Letter2Date
		Letter2Code
		Letter2Description
		PhoneDate
		PhoneCode
		PhoneDescription
		[Count]
		CompletedDate
        [Name]
		LastName
		FirstName
    End Enum

    ''' <summary>
    ''' Positions of the entries in cboStatus. EnableCommand compares SelectedIndex against them, so
    ''' reordering the combo items changes which button is enabled.
    ''' </summary>
    Private Enum StatusIndex As Integer
        Letter1ToDo = 0
        Letter1Sent = 1
        Letter2ToDo = 2
        Letter2Sent = 3
        PhoneToDo = 4
        PhoneDone = 5
        Billable = 6
        Archive = 7
    End Enum

    ''' <summary>
    ''' Right-hand margin in pixels that Recalls_Resize leaves after lblProvider.
    ''' </summary>
    Private Const InsetLabel As Integer = 6
	Private Const DefaultIndexStatus As Integer = StatusIndex.Letter1ToDo
	Private Const DefaultIndexType As Integer = 0

	''' <summary>
	''' Appended to the form name to make the grid's registry key string, for example Name &amp;
	''' "1005".
	''' </summary>
	Private Const GridVersion As Integer = 1005

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region " Recalls Data Getter Method "

	''' <summary>
	''' Builds the request dataset for a recall read or batch action. It holds one RecallList row,
	''' with SiteNo, RoleID, RoleType, DateRange, Status and Type child rows attached through
	''' SetParentRow. An empty strModify falls back to "ByRoleStatusAndType".
	''' </summary>
	Public Shared Function Datas(ByVal objProviderDataSet As ProviderDataSet, ByVal strStatus As String, ByVal strType As String, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strModify As String) As DataSet
		Dim objDataSet As RecallsDataSet = New RecallsDataSet

		' Constraints are off so that child rows can be added before their fields are filled in.
		objDataSet.EnforceConstraints = False

		Dim objRecallList As RecallsDataSet.RecallList = objDataSet.RecallLists.NewRecallList
		objDataSet.RecallLists.AddRecallList(objRecallList)
		' Len returns a non-zero length for any text, which IIf treats as True. Only an empty or
		' Nothing string picks the default.
		objRecallList.ModifyRead = CStr(IIf(Len(strModify), strModify, "ByRoleStatusAndType"))

		Dim objSiteNo As RecallsDataSet.SiteNo = objDataSet.SiteNos.NewSiteNo
		objSiteNo.SetParentRow(objRecallList)
		objDataSet.SiteNos.AddSiteNo(objSiteNo)
		' The site number comes from the local-machine registry key. Disposing the key through
		' Using closes the handle after the single read.
		Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
			objSiteNo._NameSpace = CStr(objKey.GetValue("SiteNo"))
		End Using

		' Relations are taken by position: the first child relation of Roles leads to role IDs and
		' the second to role types.
		Dim objRoleIDRelation As DataRelation = objProviderDataSet.Roles.ChildRelations(0)
		Dim objRoleTypeRelation As DataRelation = objProviderDataSet.Roles.ChildRelations(1)

		Dim strRoleID As String
		Dim strRoleType As String
		Dim objRole As ProviderDataSet.Role
		' Each pass overwrites the strings, so with several roles, or several IDs in one role,
		' only the last value seen is sent. With no roles both stay Nothing.
		For Each objRole In objProviderDataSet.Roles
			Dim objProviderRoleID As ProviderDataSet.RoleID
			For Each objProviderRoleID In objRole.GetChildRows(objRoleIDRelation)
				strRoleID = objProviderRoleID.Identifier
            Next
			Dim objProviderRoleType As ProviderDataSet.RoleType
			For Each objProviderRoleType In objRole.GetChildRows(objRoleTypeRelation)
				strRoleType = objProviderRoleType.Code
			Next
		Next

		Dim objRecallsRoleID As RecallsDataSet.RoleID = objDataSet.RoleIDs.NewRoleID
		objRecallsRoleID.SetParentRow(objRecallList)
		objDataSet.RoleIDs.AddRoleID(objRecallsRoleID)
		objRecallsRoleID.Identifier = strRoleID

		Dim objRecallsRoleType As RecallsDataSet.RoleType = objDataSet.RoleTypes.NewRoleType
		objRecallsRoleType.SetParentRow(objRecallList)
		objDataSet.RoleTypes.AddRoleType(objRecallsRoleType)
		objRecallsRoleType.Code = strRoleType

		Dim objDateRange As RecallsDataSet.DateRange = objDataSet.DateRanges.NewDateRange
		objDateRange.SetParentRow(objRecallList)
		objDataSet.DateRanges.AddDateRange(objDateRange)
		objDateRange.BegDate = dtmBegDate
		objDateRange.EndDate = dtmEndDate

		Dim objStatus As RecallsDataSet.Status = objDataSet.Statuses.NewStatus
		objStatus.SetParentRow(objRecallList)
		objDataSet.Statuses.AddStatus(objStatus)
		objStatus.Code = strStatus

		Dim objType As RecallsDataSet.Type = objDataSet.Types.NewType
		objType.SetParentRow(objRecallList)
		objDataSet.Types.AddType(objType)
		objType.Code = strType

		Return objDataSet
	End Function

#End Region

    Private Shared ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

#Region " Generate "

	''' <summary>
	''' Handles auto-generation for recall types that are not in the fixed list in
	''' cmdAutoGenerate_Click. The user picks patients with a query dialog. Then a copy of the
	''' provider dataset, carrying the end date and the type code, is sent with the query filter.
	''' </summary>
	Private Sub AutoGenerateQuery()
		Dim objQuery As New PelreNex.Query
		objQuery.DataSet = 14
		objQuery.FormDataSet = mobjProviderDataSet
		If objQuery.ShowDialog() = DialogResult.OK Then
			Dim strMessage As String = _
				"About to auto-generate recalls dated " & dtpEndDate.Value & " of type [" & _
				txtType.Text & "] for patients selected by the query." & vbCrLf & vbCrLf & _
				"WARNING:  This operation is not reversible.  Are you absolutely certain?"
			' Cancelling here leaves without any server call.
			If MsgBoxResult.Yes <> MsgBox(strMessage, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, Me.Text) Then Exit Sub
			' Lets the message box finish repainting before the wait cursor and the blocking call.
			Application.DoEvents()
			WaitCursor(True)
			' Works on a copy, so the added DateRange rows, the ModifyRead value and the
			' SubIdentifier values never reach mobjProviderDataSet.
			Dim objProviderDataSet As ProviderDataSet = CType(mobjProviderDataSet.Copy, ProviderDataSet)
			objProviderDataSet.Providers(0).ModifyRead = "ProcessAutoGenerate"
            Dim objDateRange As ProviderDataSet.DateRange
            ' Each role gets its own DateRange child carrying only the end date. No begin date is
            ' set on this path.
            For Each objRole As ProviderDataSet.Role In objProviderDataSet.Roles
                objDateRange = objProviderDataSet.DateRanges.NewDateRange
                objDateRange.SetParentRow(objRole)
                objProviderDataSet.DateRanges.AddDateRange(objDateRange)
                objDateRange.EndDate = dtpEndDate.Value
            Next
			' Every role ID carries the recall type code as its SubIdentifier.
			For Each objRoleID As ProviderDataSet.RoleID In objProviderDataSet.RoleIDs
				objRoleID.SubIdentifier = txtType.Text
			Next
			ReadExecute(True, 13, objProviderDataSet, 14, 19, Me.Text, objQuery.Filter(False))
			WaitCursor(False)
			' Restarts the timer so the grid reloads and shows the newly generated recalls.
			objTimer.Start()
		End If
		objQuery.Dispose()
	End Sub

#End Region

#Region " DataLoad, DisplayProvider, DisplayType "

    ''' <summary>
    ''' Passes the row count to the grid, which then raises DataLoad so the cells get filled, and
    ''' puts the count in the title. For 12 recalls the title becomes mstrCaption &amp; " (12)". For
    ''' zero, IIf treats 0 as False and the bare caption is shown.
    ''' </summary>
    Private Sub DataLoad()

        Dim intRecordCount As Integer
        If Not mobjDataSet Is Nothing Then intRecordCount = mobjDataSet.Recalls.Count
        ctlGrid.LoadData(intRecordCount)
        Me.Text = mstrCaption & CStr(IIf(intRecordCount, " (" & intRecordCount & ")", ""))

    End Sub

    ''' <summary>
    ''' Shows the provider as "Last, First" from the last Name row, then appends " - " and the
    ''' identifier for each role ID. With no provider the label is set to Nothing and shows blank.
    ''' </summary>
    Private Sub DisplayProvider()

        Dim strProvider As String
        If Not mobjProviderDataSet Is Nothing Then
            For Each objProviderName As ProviderDataSet.Name In mobjProviderDataSet.Names
                strProvider = objProviderName.LastName & ", " & objProviderName.FirstName
            Next
            For Each objProviderRoleID As ProviderDataSet.RoleID In mobjProviderDataSet.RoleIDs
                strProvider = strProvider & " - " & objProviderRoleID.Identifier
            Next
        End If
        lblProvider.Text = strProvider

    End Sub

    ''' <summary>
    ''' Shows the Code of the last row in mobjTypeDataSet, or an empty string when no type is
    ''' chosen. EnableCommand relies on that empty text.
    ''' </summary>
    Private Sub DisplayType()

        Dim strType As String = ""
        If Not mobjTypeDataSet Is Nothing Then
            For Each objCode As CodeDataSet.Code In mobjTypeDataSet.Codes
                strType = objCode.Code
            Next
        End If
        txtType.Text = strType

    End Sub

#End Region

    Private Sub EnableCommand()

        ' Auto-generate needs both a provider and a type. The other three buttons also need that,
        ' plus the matching status: Letter 1 when "Letter1ToDo" is selected, Letter 2 when
        ' "Letter2ToDo" is selected, and auto-bill when "Billable" is selected.
        cmdAutoGenerate.Enabled = (Not mobjProviderDataSet Is Nothing) And (Len(txtType.Text) <> 0)
		cmdLetter1Sent.Enabled = cmdAutoGenerate.Enabled And cboStatus.SelectedIndex = StatusIndex.Letter1ToDo
		cmdLetter2Sent.Enabled = cmdAutoGenerate.Enabled And cboStatus.SelectedIndex = StatusIndex.Letter2ToDo
		cmdAutoBill.Enabled = cmdAutoGenerate.Enabled And cboStatus.SelectedIndex = StatusIndex.Billable

    End Sub

#Region " IsCovered Data Integrity Check "

    ''' <summary>
    ''' Returns True when any role ID in objDataSet equals the last role ID of the selected
    ''' provider. It is False when no provider is selected. objDataSet must be a CdsDataSet, or the
    ''' cast throws.
    ''' </summary>
    Private Function IsCovered(ByVal intNotifyType As Integer, ByVal objDataSet As DataSet) As Boolean

        If Not mobjProviderDataSet Is Nothing Then
            For Each objCdsRoleID As CdsDataSet.RoleID In CType(objDataSet, CdsDataSet).RoleIDs
                IsCovered = IsCovered Or (mobjProviderDataSet.RoleIDs(mobjProviderDataSet.RoleIDs.Count - 1).Identifier = objCdsRoleID.Identifier)
            Next
        End If

    End Function

#End Region

#Region " Async Proxy Read "

    ''' <summary>
    ''' Runs on the thread that finished the asynchronous read. Invoke moves the work onto the
    ''' form's UI thread before any control or the dataset is touched.
    ''' </summary>
    Private Sub ProxyCallBack(ByVal objAsyncResult As IAsyncResult)
        Dim objArgs(0) As Object
        objArgs(0) = objAsyncResult
        Me.Invoke(New ProxyInvoke(AddressOf objProxyInvoke), objArgs)
    End Sub

    Private Delegate Sub ProxyInvoke(ByVal objAsyncResult As IAsyncResult)

    ''' <summary>
    ''' Replaces mobjDataSet with the XML returned by the proxy. The proxy object is recovered from
    ''' AsyncState so that EndExecute can be called on it.
    ''' </summary>
    Private Sub objProxyInvoke(ByVal objAsyncResult As IAsyncResult)

		mobjDataSet = Nothing
        Try
            mobjDataSet = New RecallsDataSet
            mobjDataSet.EnforceConstraints = False
			mobjDataSet.ReadXml(New System.Xml.XmlNodeReader(CType(objAsyncResult.AsyncState, Proxy).EndExecute(objAsyncResult).Data))
            Dim objDataProcess As DataProcess = New DataProcess
			' The returned data goes through DataProcess.UnClean before display.
			objDataProcess.UnClean(mobjDataSet, False)
        Catch objException As Exception
             ' On failure the message is shown, but DataLoad still runs, with whatever was loaded
             ' before the exception.
             MsgBox(objException.Message, MsgBoxStyle.Critical, Me.Text)
        End Try
		DataLoad()

    End Sub

#End Region

#Region " Form Events "

    Private Sub Recalls_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        CloseForm(Me)
    End Sub

	''' <summary>
	''' Sets up the type lookup to use the "RECALL" code table with wildcards allowed. It saves the
	''' caption before IRecord_Undo applies the defaults and starts the first load.
	''' </summary>
	Private Sub Recalls_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mobjTypeLookUpInfo = New LookUpInfo
        mobjTypeLookUpInfo.Name = "Recall"
        mobjTypeLookUpInfo.Wild = True
		mobjTypeLookUpInfo.DataSet = 10
        mobjTypeLookUpInfo.CodeTable = "RECALL"
		mstrCaption = Me.Text
		IRecord_Undo()
	End Sub

    Private Sub Recalls_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

		' The provider label stretches to InsetLabel pixels short of the right edge. The grid
		' fills the full width and everything below its top.
		lblProvider.Width = Me.ClientSize.Width - lblProvider.Left - InsetLabel
        ctlGrid.Width = (Me.ClientSize.Width)
        ctlGrid.Height = (Me.ClientSize.Height - ctlGrid.Top)
        ' Only an MDI child form is passed to ResizeForm.
        If Me.MdiParent Is Nothing Then Exit Sub
        ResizeForm(Me)

    End Sub


#End Region

#Region " Control Events and Methods "

	''' <summary>
	''' Bills the displayed recalls. The main-toolbar provider must be set, and its first role ID
	''' must equal the first role ID of this form's provider, before the request is sent with
	''' "ProcessAutoBill".
	''' </summary>
	Private Sub cmdAutoBill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAutoBill.Click

		If HeroApplication.Provider Is Nothing Then
			' MsgBox with only an OK button returns Ok, so this exits.
			If MsgBoxResult.Ok = MsgBox("Please ensure a Provider is selected on the main toolbar.", MsgBoxStyle.Exclamation, Me.Text) Then Exit Sub
		End If

		If HeroApplication.Provider.RoleIDs(0).Identifier <> mobjProviderDataSet.RoleIDs(0).Identifier Then
			If MsgBoxResult.Ok = MsgBox("Please ensure same provider is selected on the main and Recalls toolbars.", MsgBoxStyle.Exclamation, Me.Text) Then Exit Sub
		End If

		Dim strMessage As String = _
			"About to auto-generate bills for displayed recalls for the Provider/Role selected on the main toolbar." & vbCrLf & vbCrLf & _
			"WARNING:  This operation is not reversible.  Are you absolutely certain?"
		If MsgBoxResult.Yes <> MsgBox(strMessage, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, Me.Text) Then Exit Sub
		Application.DoEvents()
		WaitCursor(True)
		ReadExecute(False, 1007, Datas(mobjProviderDataSet, cboStatus.Text, txtType.Text, dtpBegDate.Value, dtpEndDate.Value, "ProcessAutoBill"), 1007, 19, Me.Text, "")
		WaitCursor(False)
        objTimer.Start()

	End Sub

	''' <summary>
	''' Types COL, PAP, MAM, FLU and IMM are generated directly for the provider's eligible
	''' patients. Any other type goes through the patient query in AutoGenerateQuery.
	''' </summary>
	Private Sub cmdAutoGenerate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAutoGenerate.Click

		If txtType.Text <> "COL" And txtType.Text <> "PAP" And txtType.Text <> "MAM" And txtType.Text <> "FLU" And txtType.Text <> "IMM" Then
			AutoGenerateQuery()
		Else
			Dim strMessage As String = _
				"About to auto-generate recalls of type [" & txtType.Text & "] for eligible patients of the selected provider." & vbCrLf & vbCrLf

			' #12/30/1899# is the "no begin date" value that IRecord_Undo sets. Any other begin
			' date limits processing to birthdays between the two dates' months and days.
			If dtpBegDate.Value <> #12/30/1899# Then
				' Only the day of the year is compared, because the range means a span of
				' birthdays. For example, a begin date of Mar 5 (day 64) and an end date of Feb 1
				' (day 32) is rejected.
				If dtpBegDate.Value.DayOfYear > dtpEndDate.Value.DayOfYear Then
					If MsgBoxResult.Ok = MsgBox("WARNING: Please specify a ""From"" date with month and day less than or equal ""To"" date.", MsgBoxStyle.Exclamation, Me.Text) Then Exit Sub
				End If
				strMessage += "NOTE:  Only eligible patients without prior recorded recalls with birthdates from " & vbCrLf & _
					Format(dtpBegDate.Value, "MMM") & " " & dtpBegDate.Value.Day & " to " & _
					Format(dtpEndDate.Value, "MMM") & " " & dtpEndDate.Value.Day & " or that are overdue will be processed."
			Else
				strMessage += "NOTE:  All eligible patients without prior recorded recalls or that are overdue will be processed."
			End If

			strMessage += vbCrLf & vbCrLf & "WARNING:  This operation is not reversible.  Are you absolutely certain?"
			If MsgBoxResult.Yes <> MsgBox(strMessage, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, Me.Text) Then Exit Sub
			Application.DoEvents()
			WaitCursor(True)
            ReadExecute(False, 1007, Datas(mobjProviderDataSet, cboStatus.Text, txtType.Text, dtpBegDate.Value, dtpEndDate.Value, "ProcessAutoGenerate"), 1007, 19, Me.Text, "")
			WaitCursor(False)
            objTimer.Start()
        End If

	End Sub

	''' <summary>
	''' Marks the displayed Letter 1 recalls as sent today, by sending the current filters with
	''' "ProcessLetter1Sent". The button is enabled only while the status is "Letter1ToDo".
	''' </summary>
	Private Sub cmdLetter1Sent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLetter1Sent.Click

		Dim strMessage As String = _
			"About to set ""Letter 1"" dates to " & Today & " for displayed recalls." & vbCrLf & vbCrLf & _
			"WARNING:  This operation is not reversible.  Are you absolutely certain?"
		If MsgBoxResult.Yes <> MsgBox(strMessage, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, Me.Text) Then Exit Sub
		Application.DoEvents()
		WaitCursor(True)
        ReadExecute(False, 1007, Datas(mobjProviderDataSet, cboStatus.Text, txtType.Text, dtpBegDate.Value, dtpEndDate.Value, "ProcessLetter1Sent"), 1007, 19, Me.Text, "")
		WaitCursor(False)
        objTimer.Start()

	End Sub

	''' <summary>
	''' Same as cmdLetter1Sent_Click, but for Letter 2, with "ProcessLetter2Sent".
	''' </summary>
	Private Sub cmdLetter2Sent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLetter2Sent.Click

		Dim strMessage As String = _
			"About to set ""Letter 2"" dates to " & Today & " for displayed recalls." & vbCrLf & vbCrLf & _
			"WARNING:  This operation is not reversible.  Are you absolutely certain?"
		If MsgBoxResult.Yes <> MsgBox(strMessage, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, Me.Text) Then Exit Sub
		Application.DoEvents()
		WaitCursor(True)
        ReadExecute(False, 1007, Datas(mobjProviderDataSet, cboStatus.Text, txtType.Text, dtpBegDate.Value, dtpEndDate.Value, "ProcessLetter2Sent"), 1007, 19, Me.Text, "")
		WaitCursor(False)
        objTimer.Start()

	End Sub

	''' <summary>
	''' Opens the provider search seeded with the current provider. Only an OK result replaces it,
	''' refreshes the label and schedules a reload.
	''' </summary>
	Private Sub cmdProvider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProvider.Click
        Dim objFindProvider As New FindProvider
		objFindProvider.ProviderOnly = True
		objFindProvider.Referred = True
		objFindProvider.Wild = True
		CType(objFindProvider, IData).DataSet = mobjProviderDataSet
		If objFindProvider.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
			mobjProviderDataSet = CType(CType(objFindProvider, IData).DataSet, ProviderDataSet)
			DisplayProvider()
			objTimer.Start()
        End If
        objFindProvider.Dispose()
	End Sub

	''' <summary>
	''' The date pickers and the status combo only restart the timer. The reload happens on its
	''' Tick.
	''' </summary>
	Private Sub dtpBegDate_ValueChanged() Handles dtpBegDate.ValueChanged
		objTimer.Start()
	End Sub

	Private Sub dtpEndDate_ValueChanged() Handles dtpEndDate.ValueChanged
		objTimer.Start()
	End Sub

	Private Sub cboStatus_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStatus.SelectedIndexChanged
		objTimer.Start()
	End Sub

	''' <summary>
	''' txtType is only written from code, because its key handlers below swallow typing.
	''' </summary>
	Private Sub txtType_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtType.TextChanged
		DisplayType()
	End Sub

	''' <summary>
	''' Opens the recall-type lookup seeded with the current selection. On OK it takes the returned
	''' dataset, copies the dialog's Description onto each code row, updates the text and schedules
	''' a reload.
	''' </summary>
	Private Sub txtType_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtType.DoubleClick
		Dim objLookUpCode As ILookUp = New LookUpCode
		CType(objLookUpCode, LookUpCode).Wild = True
		CType(objLookUpCode, IData).DataSet = mobjTypeDataSet
		objLookUpCode.LookUpInfo = mobjTypeLookUpInfo
		If CType(objLookUpCode, Form).ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
			mobjTypeDataSet = CType(CType(objLookUpCode, IData).DataSet, CodeDataSet)
			If Not mobjTypeDataSet Is Nothing Then
				For Each objCode As CodeDataSet.Code In mobjTypeDataSet.Codes
					objCode.Description = objLookUpCode.Description
				Next
			End If
			DisplayType()
			objTimer.Start()
		End If
		CType(objLookUpCode, Form).Dispose()
	End Sub

	Private Sub txtType_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtType.KeyDown
		' Delete opens the lookup instead of clearing the text directly.
		If e.KeyCode = Keys.Delete Then
			txtType_DoubleClick(sender, Nothing)
		End If
	End Sub

	''' <summary>
	''' Any typed character opens the lookup and is marked handled, so the box never takes free
	''' text.
	''' </summary>
	Private Sub txtType_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtType.KeyPress
		txtType_DoubleClick(sender, Nothing)
		e.Handled = True
	End Sub

#End Region

#Region " ctlGrid "

	''' <summary>
	''' Columns are added in ColumnIndex order. Inserting or moving a column here means updating
	''' that enum too.
	''' </summary>
	Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
		ctlGrid.Column(New GridColumn(GridDataType.dtmDate, "Date", Nothing, 0, 0, False, False, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.strString, "Code", Nothing, 40, 0, False, False, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.strString, "Description", Nothing, 60, 0, False, True, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.dtmDate, "Letter 1", Nothing, 0, 0, False, False, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.strString, "", "Letter1 Code", 14, 0, False, False, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.strString, "Letter1", "Letter1 Description", 70, 0, False, True, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.dtmDate, "Letter 2", Nothing, 0, 0, False, False, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.strString, "", "Letter2 Code", 14, 0, False, False, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.strString, "Letter2", "Letter2 Description", 70, 0, False, True, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.dtmDate, "Phone", Nothing, 0, 0, False, False, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.strString, "", "Phone Code", 14, 0, False, False, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.strString, "Phone", "Phone Description", 70, 0, False, True, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.intCount, "#", "# of Immunizations", 14, 1, False, True, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.dtmDate, "Completed", Nothing, 0, 0, False, False, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.strString, "Name", Nothing, 40, 0, False, False, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.strString, "Last", Nothing, 120, 0, False, True, False, False, False, Nothing))
		ctlGrid.Column(New GridColumn(GridDataType.strString, "First", Nothing, 90, 0, False, True, False, False, False, Nothing))
	End Sub

	Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
		strCaption = Me.Name
	End Sub

	''' <summary>
	''' Fills the grid in reverse. intRow starts at Recalls.Count and is decremented before each
	''' use, so with 3 recalls the first one lands in grid row 2 and the last in row 0.
	''' </summary>
	Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad

        ' Relations are fetched by position in the typed schema: the recall's type, letter 1 code,
        ' letter 2 code, phone code and patient.
        Dim objChildRelationRecallType As DataRelation = mobjDataSet.Recalls.ChildRelations(0)
        Dim objChildRelationRecallLetter1Code As DataRelation = mobjDataSet.Recalls.ChildRelations(1)
        Dim objChildRelationRecallLetter2Code As DataRelation = mobjDataSet.Recalls.ChildRelations(2)
        Dim objChildRelationRecallPhoneCode As DataRelation = mobjDataSet.Recalls.ChildRelations(3)
        Dim objChildRelationPatient As DataRelation = mobjDataSet.Recalls.ChildRelations(4)

        Dim objChildRelationName As DataRelation = mobjDataSet.Patients.ChildRelations(1)

        Dim intRow As Integer = mobjDataSet.Recalls.Count

		For Each objRecall As RecallsDataSet.Recall In mobjDataSet.Recalls
            intRow -= 1
            ctlGrid(intRow, ColumnIndex.DueDate) = objRecall.DueDate
            ctlGrid(intRow, ColumnIndex.CompletedDate) = objRecall.CompletedDate
            ctlGrid(intRow, ColumnIndex.Count) = objRecall.Count
            ctlGrid(intRow, ColumnIndex.Letter1Date) = objRecall.Letter1Date
            ctlGrid(intRow, ColumnIndex.Letter2Date) = objRecall.Letter2Date
            ctlGrid(intRow, ColumnIndex.PhoneDate) = objRecall.PhoneDate
            Dim objRecallType As RecallsDataSet.RecallType
            For Each objRecallType In objRecall.GetChildRows(objChildRelationRecallType)
                ctlGrid(intRow, ColumnIndex.Code) = objRecallType.Code
                ctlGrid(intRow, ColumnIndex.Description) = objRecallType.Description
            Next
            Dim objRecallLetter1Code As RecallsDataSet.RecallLetter1Code
            For Each objRecallLetter1Code In objRecall.GetChildRows(objChildRelationRecallLetter1Code)
                ctlGrid(intRow, ColumnIndex.Letter1Code) = objRecallLetter1Code.Code
                ctlGrid(intRow, ColumnIndex.Letter1Description) = objRecallLetter1Code.Description
            Next
            Dim objRecallLetter2Code As RecallsDataSet.RecallLetter2Code
            For Each objRecallLetter2Code In objRecall.GetChildRows(objChildRelationRecallLetter2Code)
                ctlGrid(intRow, ColumnIndex.Letter2Code) = objRecallLetter2Code.Code
                ctlGrid(intRow, ColumnIndex.Letter2Description) = objRecallLetter2Code.Description
            Next
            Dim objRecallPhoneCode As RecallsDataSet.RecallPhoneCode
            For Each objRecallPhoneCode In objRecall.GetChildRows(objChildRelationRecallPhoneCode)
                ctlGrid(intRow, ColumnIndex.PhoneCode) = objRecallPhoneCode.Code
                ctlGrid(intRow, ColumnIndex.PhoneDescription) = objRecallPhoneCode.Description
            Next
            Dim objPatient As RecallsDataSet.Patient
            For Each objPatient In objRecall.GetChildRows(objChildRelationPatient)
                Dim objName As RecallsDataSet.PatientName
                For Each objName In objPatient.GetChildRows(objChildRelationName)
                    ' Name shows the last name, a comma and the first initial, so "Smith" and
                    ' "Anne" become "Smith, A".
                    ctlGrid(intRow, ColumnIndex.Name) = objName.LastName & ", " & Mid(objName.FirstName, 1, 1)
                    ctlGrid(intRow, ColumnIndex.LastName) = objName.LastName
                    ctlGrid(intRow, ColumnIndex.FirstName) = objName.FirstName
                Next
            Next
		Next

	End Sub

	''' <summary>
	''' Opens a Patient form for the patient of the selected row. It builds a one-patient request
	''' whose ID row carries the site number from the registry under the "SITENO" universe.
	''' </summary>
	Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open

        Dim objPatientsDataSet As New PatientsDataSet
        objPatientsDataSet.EnforceConstraints = False
        Dim objPatient As PatientsDataSet.Patient = objPatientsDataSet.Patients.NewPatient
        objPatientsDataSet.Patients.AddPatient(objPatient)
        Dim objPatientID As PatientsDataSet.PatientID = objPatientsDataSet.PatientIDs.NewPatientID
        objPatientID.SetParentRow(objPatient)
        objPatientsDataSet.PatientIDs.AddPatientID(objPatientID)
        Dim objPatientIDSite As PatientsDataSet.PatientIDSite = objPatientsDataSet.PatientIDSites.NewPatientIDSite
        objPatientIDSite.SetParentRow(objPatientID)
        objPatientsDataSet.PatientIDSites.AddPatientIDSite(objPatientIDSite)
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
            objPatientIDSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
        End Using
        objPatientIDSite.Universe = "SITENO"

        Dim objRecallPatientRelation As DataRelation = mobjDataSet.Recalls.ChildRelations(4)
        Dim objPatientNameRelation As DataRelation = mobjDataSet.Patients.ChildRelations(0)
        Dim objPatientPatientIDRelation As DataRelation = mobjDataSet.PatientIDs.ChildRelations(1)

        Dim objRecallPatient As RecallsDataSet.Patient
		Dim objRecallPatientID As RecallsDataSet.PatientID
		Dim objRecallPatientIDType As RecallsDataSet.PatientIDType
		' Reverses the grid's row order: with 3 recalls, grid row 0 maps to Recalls(2).
		For Each objRecallPatient In mobjDataSet.Recalls(mobjDataSet.Recalls.Count - ctlGrid.Row - 1).GetChildRows(objRecallPatientRelation)
			For Each objRecallPatientID In objRecallPatient.GetChildRows(objPatientNameRelation)
				For Each objRecallPatientIDType In objRecallPatientID.GetChildRows(objPatientPatientIDRelation)
                    ' Only an ID whose type code is "LocalGuid" is copied. If none matches, the
                    ' request goes out with no identifier.
                    If objRecallPatientIDType.Code = "LocalGuid" Then
                        objPatientID.Identifier = objRecallPatientID.Identifier
                    End If
                Next
			Next
		Next

        LoadForm(New Patient, objPatientsDataSet)

	End Sub

	Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
		strRegistryKey = Me.Name & GridVersion
	End Sub

    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        If Not mobjDataSet Is Nothing Then
            ctlGrid.LoadData(mobjDataSet.Recalls.Count)
        End If
    End Sub

	''' <summary>
	''' Sorting is turned off, which keeps grid rows in the reversed dataset order that ctlGrid_Open
	''' relies on.
	''' </summary>
	Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData
		intSortData = NoSort
	End Sub

#End Region

#Region " INotify Implementation "

    ''' <summary>
    ''' Reacts only to notify type 18. It reloads asynchronously when either the new or the old
    ''' dataset holds a role ID matching the selected provider.
    ''' </summary>
    Private Sub INotify_Notify(ByVal intNotifyType As Integer, ByVal objNewDataSet As DataSet, ByVal objOldDataSet As DataSet) Implements INotify.Notify
        If intNotifyType <> 18 Then Exit Sub
        If Not ((IsCovered(intNotifyType, objNewDataSet)) Or (IsCovered(intNotifyType, objOldDataSet))) Then Exit Sub
        ReadAsyncExecute(AddressOf ProxyCallBack, 1007, Datas(mobjProviderDataSet, cboStatus.Text, txtType.Text, dtpBegDate.Value, dtpEndDate.Value, ""), 1007, 19, Me.Text)
    End Sub

#End Region

#Region " IRecord Implementation "

    Private Function IRecord_Compare() As Boolean Implements IRecord.Compare
        Return True
    End Function

    Private Function IRecord_Delete() As Boolean Implements IRecord.Delete
    End Function

    Private Function IRecord_Description() As String Implements IRecord.Description
        IRecord_Description = Me.Name
    End Function

	''' <summary>
	''' Report data comes from the recall read: the report row's Override is used as ModifyRead, or
	''' the form name if Override is empty. Only the date part of each bound is sent. Any other
	''' DataSetType returns an empty DataSet.
	''' </summary>
	Private Function IRecord_FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements HeroClass._Interface.IRecord.FetchData
		Dim intDataSetType As Integer = CType(objDataRow, ReportsDataSet.Report).DataSetType
		IRecord_FetchData = New DataSet
		Select Case intDataSetType
			Case 1007, 10003
				Dim strQuery As String = CType(objDataRow, ReportsDataSet.Report).Override
				If Len(strQuery) = 0 Then strQuery = Me.Name
                IRecord_FetchData = ReadExecute(objDataRow IsNot Nothing, 1007, Datas(mobjProviderDataSet, cboStatus.Text, txtType.Text, dtmBegDate.Date, dtmEndDate.Date, strQuery), intDataSetType, 19, Me.Text, "")
		End Select
	End Function

    Private Function IRecord_OkCOpy() As Boolean Implements IRecord.OkCOpy
        Return False
    End Function

    Private Function IRecord_OkDelete() As Boolean Implements IRecord.OkDelete
        Return False
    End Function

	''' <summary>
	''' Printing needs a provider, which sends the current filters to PrintExecute. Otherwise the
	''' user is prompted. Both paths return True.
	''' </summary>
	Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements IRecord.Print
		If Not mobjProviderDataSet Is Nothing Then
            PrintExecute(intPrintType, Me.Name, Me, dtpBegDate.Value, dtpEndDate.Value, cboStatus.Text, txtType.Text, Nothing)
        Else
            MsgBox("Please select a Provider before running a report.", MsgBoxStyle.Exclamation, Me.Text)
		End If
        Return True
	End Function

    Private Function IRecord_Save() As Boolean Implements IRecord.Save
        Return True
    End Function

    Private Sub IRecord_Copy() Implements IRecord.Copy
    End Sub

	Private Sub IRecord_Refresh() Implements IRecord.Refresh
        objTimer.Start()
	End Sub

	''' <summary>
	''' Resets everything to the defaults: the main-toolbar provider, no begin date (the 12/30/1899
	''' value), today as the end date, the first status and no type. Then it schedules a reload.
	''' </summary>
	Private Sub IRecord_Undo() Implements IRecord.Undo
		mobjProviderDataSet = HeroApplication.Provider
		DisplayProvider()
		dtpBegDate.Value = #12/30/1899#
		dtpEndDate.Value = Today
		cboStatus.SelectedIndex = DefaultIndexStatus
		mobjTypeDataSet = Nothing
		DisplayType()
		objTimer.Start()
	End Sub

#End Region

#Region " Data Loading "

	''' <summary>
	''' The timer acts as a debounce. Several filter changes in a row lead to one synchronous read
	''' on the next tick, and stopping it here keeps it from repeating.
	''' </summary>
	Private Sub objTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles objTimer.Tick
		' Buttons are re-evaluated on every reload, because provider, type and status changes all
		' pass through here.
		EnableCommand()
		objTimer.Stop()
		mobjDataSet = Nothing
		If Not mobjProviderDataSet Is Nothing Then
			WaitCursor(True)
            mobjDataSet = CType(ReadExecute(False, 1007, Datas(mobjProviderDataSet, cboStatus.Text, txtType.Text, dtpBegDate.Value, dtpEndDate.Value, ""), 1007, 19, Me.Text, ""), RecallsDataSet)
			WaitCursor(False)
		End If
		DataLoad()
	End Sub

#End Region

End Class
