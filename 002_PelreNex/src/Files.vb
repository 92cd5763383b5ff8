' A form that lists stored files for the selected provider, filtered by a date range and a type,
' and lets the user add a text file from disk or save a listed file back to disk. Changes to the
' provider, the dates or the type only start objTimer. Its Tick builds a request with Datas, reads
' mobjDataSet through ReadExecute and reloads ctlGrid. Grid rows are in reverse order, so grid row
' r maps to Files item Count - r - 1 in FileDataSet, cmdCopy_Click and ctlGrid_DataLoad.
' FileDataSet turns the selected row into a single-file request that cmdCopy_Click and
' IRecord_FetchData send to ReadExecute.
Imports HeroControl
Imports HeroClass._Interface
Imports HeroClass


Public Class Files
	Implements INotify, IRecord
	
	''' <summary>
	''' Result of the last query made by objTimer_Tick, or Nothing when no provider is selected.
	''' </summary>
	Private mobjDataSet As FilesDataSet
	''' <summary>
	''' Provider currently selected; Copy, Add, Print and every reload need it.
	''' </summary>
	Private mobjProviderDataSet As ProviderDataSet
	''' <summary>
	''' Caption saved at Load; objTimer_Tick appends the row count to it.
	''' </summary>
	Private mstrCaption As String
	
	''' <summary>
	''' Grid column positions, which must match the order in which ctlGrid_BuildLayout adds the
	''' columns.
	''' </summary>
	Private Enum ColumnIndex
		FileDate
		FileName
		Description
	End Enum
	''' <summary>
	''' Result size at which the caption shows "+" and cmdMore is enabled.
	''' </summary>
	Private Const MaxFileCount As Integer = 500
	Private Const InsetLabel As Integer = 6
	Private Const DefaultIndexType As Integer = 0
	Private Const GridVersion As Integer = 1002
	
	''' <summary>
	''' Each call opens a new read-only handle, which every caller disposes with Using.
	''' </summary>
	Private Shared ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
		Get
			Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
		End Get
	End Property
	
	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		Call InitializeComponent()
		
	End Sub
	
	''' <summary>
	''' Builds the query that objTimer_Tick sends with operation 1014: one File row marked
	''' "ByRoleAndType", with child RoleID, SiteNo, Type and DateRange rows. Constraints are turned
	''' off so the rows can be filled only in part.
	''' </summary>
	Public Shared Function Datas(ByVal objProviderDataSet As ProviderDataSet, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strType As String) As DataSet
		Dim objDataSet As FilesDataSet
		Dim objDateRange As FilesDataSet.DateRange
		Dim objFile As FilesDataSet.File
		Dim objProviderRoleID As ProviderDataSet.RoleID
		Dim objRoleID As FilesDataSet.RoleID
		Dim objSiteNo As FilesDataSet.SiteNo
		Dim objType As FilesDataSet.Type
		
		objDataSet = New FilesDataSet
		objDataSet.EnforceConstraints = False
		
		objFile = objDataSet.Files.NewFile
		objDataSet.Files.AddFile(objFile)
		objFile.ModifyRead = "ByRoleAndType"
		
		objRoleID = objDataSet.RoleIDs.NewRoleID()
		objRoleID.SetParentRow(objFile)
		objDataSet.RoleIDs.AddRoleID(objRoleID)
		' The loop overwrites the same row, so only the provider's last RoleID is sent.
		For Each objProviderRoleID In objProviderDataSet.RoleIDs
			objRoleID.Identifier = objProviderRoleID.Identifier
		Next objProviderRoleID
		
		objSiteNo = objDataSet.SiteNos.NewSiteNo
		objSiteNo.SetParentRow(objFile)
		objDataSet.SiteNos.AddSiteNo(objSiteNo)
		Using objKey As Microsoft.Win32.RegistryKey = Files.RegistryKeyLocalMachine
			objSiteNo._NameSpace = CStr(objKey.GetValue("SiteNo"))
		End Using
		
		objType = objDataSet.Types.NewType
		objType.SetParentRow(objFile)
		objDataSet.Types.AddType(objType)
		objType.Code = strType
		
		objDateRange = objDataSet.DateRanges.NewDateRange
		objDateRange.SetParentRow(objFile)
		objDataSet.DateRanges.AddDateRange(objDateRange)
		objDateRange.BegDate = dtmBegDate
		objDateRange.EndDate = dtmEndDate
		' The end date is moved one day later unless it holds #12/30/1899#; for example, an end
		' date of 5 March is sent as 6 March.
		If objDateRange.EndDate <> #12/30/1899# Then objDateRange.EndDate = objDateRange.EndDate.AddDays(1)
		
		Return objDataSet
	End Function
	
	''' <summary>
	''' The label shows "Last, First" from the last Names row, then " - id" for each RoleID. With no
	''' provider, strProvider stays Nothing and that is what the label is given.
	''' </summary>
	Private Sub DisplayProvider()
		Dim strProvider As String
		Dim objName As ProviderDataSet.Name
		Dim objProviderRoleID As ProviderDataSet.RoleID
		
		If Not mobjProviderDataSet Is Nothing Then
			With mobjProviderDataSet
				For Each objName In .Names
					strProvider = objName.LastName & ", " & objName.FirstName
				Next objName
				For Each objProviderRoleID In .RoleIDs
					strProvider = strProvider & " - " & objProviderRoleID.Identifier
				Next objProviderRoleID
			End With
		End If
		lblProvider.Text = strProvider
	End Sub
	
	''' <summary>
	''' Copy needs a provider; Add also needs a type other than index 0, which is DefaultIndexType.
	''' </summary>
	Private Sub EnableCommand()
		cmdCopy.Enabled = Not mobjProviderDataSet Is Nothing
		cmdAdd.Enabled = cmdCopy.Enabled And cboType.SelectedIndex <> 0
	End Sub
	
	''' <summary>
	''' Builds a request for the selected grid row only: a FileDataSet holding one File and one
	''' FileNo that carries the row's identifier. It returns Nothing when there is no data or the
	''' selected row is past the data.
	''' </summary>
	Private ReadOnly Property FileDataSet() As DataSet
		Get
			Dim objDataSet As FileDataSet
			Dim objFile As FileDataSet.File
			Dim objFileNo As FileDataSet.FileNo
			Dim objFileNo1 As FilesDataSet.FileNo
			Dim objDataRelation As DataRelation
			Dim objDataRows As DataRow()
			Dim strFileNo As String
			Dim intIndex As Integer
			
			If Not mobjDataSet Is Nothing AndAlso ctlGrid.Row() < mobjDataSet.Files.Count Then
				' Reads the file number through the first child relation of Files; the cast below
				' expects that relation to lead to FileNo rows.
				objDataRelation = mobjDataSet.Files.ChildRelations.Item(0)
				' The grid is reversed: with 3 files, grid row 0 maps to item 2 and row 2 maps to
				' item 0.
				objDataRows = mobjDataSet.Files.Item(mobjDataSet.Files.Count - ctlGrid.Row - 1).GetChildRows(objDataRelation)
				For intIndex = 0 To objDataRows.Length - 1
					objFileNo1 = objDataRows(intIndex)
					strFileNo = objFileNo1.Identifier
				Next intIndex
				
				objDataSet = New FileDataSet
				objDataSet.EnforceConstraints = False
				objFile = objDataSet.Files.NewFile
				objDataSet.Files.AddFile(objFile)
				
				objFileNo = objDataSet.FileNos.NewFileNo
				objFileNo.SetParentRow(objFile)
				objDataSet.FileNos.AddFileNo(objFileNo)
				objFileNo.Identifier = strFileNo
			End If
			Return objDataSet
		End Get
	End Property
	
	Private Sub Files_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
		Call HeroApplication.CloseForm(Me)
	End Sub
	
	''' <summary>
	''' The caption is saved before Undo so the count suffix never piles up; Undo then resets the
	''' filters and starts the first load.
	''' </summary>
	Private Sub Files_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		mstrCaption = Text
		Call IRecord_Undo()
	End Sub
	
	''' <summary>
	''' The label is stretched to the right edge, less InsetLabel, and the grid takes the full width
	''' and the height left below its top.
	''' </summary>
	Private Sub Files_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
		lblProvider.Width = ClientSize.Width - lblProvider.Left - InsetLabel
		ctlGrid.Width = ClientSize.Width
		ctlGrid.Height = ClientSize.Height - ctlGrid.Top
		If Not MdiParent Is Nothing Then HeroApplication.ResizeForm(Me)
	End Sub
	
	Private Sub cboType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboType.SelectedIndexChanged
		Call EnableCommand()
		objTimer.Start()
	End Sub
	
	Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
		Dim blnLineTooLong As Boolean
		Dim objDataSet As FileDataSet
		Dim objFile As FileDataSet.File
		Dim objFileNo As FileDataSet.FileNo
		Dim objProviderRoleID As ProviderDataSet.RoleID
		Dim objProviderRoleType As ProviderDataSet.RoleType
		Dim objRole As FileDataSet.Role
		Dim objRoleID As FileDataSet.RoleID
		Dim objRoleSite As FileDataSet.RoleSite
		Dim objRoleType As FileDataSet.RoleType
		Dim objSite As FileDataSet.Site
		Dim objType As FileDataSet.Type
		Dim objFileOpen As System.Windows.Forms.OpenFileDialog
		Dim strFileName As String
		Dim intFile As Integer
		Dim strInput As String
		Dim strProviderName As String
		Dim stbNotes As System.Text.StringBuilder
		Dim strPayorName As String
		
		objFileOpen = New System.Windows.Forms.OpenFileDialog
		objFileOpen.Filter = "All files (*.*)|*.*"
		If objFileOpen.ShowDialog() = DialogResult.OK Then
			System.Windows.Forms.Application.DoEvents()
			strFileName = IO.Path.GetFileName(objFileOpen.FileName)
			
			stbNotes = New System.Text.StringBuilder
			intFile = FreeFile()
			FileOpen(intFile, objFileOpen.FileName, OpenMode.Input)
			' Lines are read until end of file or until one line is longer than
			' MaxEdtFileLineLength. That line is still appended, and the loop stops after it.
			Do While Not EOF(intFile) And Not blnLineTooLong
				strInput = LineInput(intFile)
				stbNotes.Append(strInput & vbCrLf)
				blnLineTooLong = Len(strInput) > MaxEdtFileLineLength
			Loop
			FileClose(intFile)
			
			If blnLineTooLong Then
				MsgBox("File appears not to be a proper EDT file.", MsgBoxStyle.Exclamation, Me.Name)
			Else
				objDataSet = New FileDataSet
				objDataSet.EnforceConstraints = False
				objFile = objDataSet.Files.NewFile
				objDataSet.Files.AddFile(objFile)
				objFile.FileDate = Now
				' For names starting with P or S, the last three characters are replaced by the
				' two characters at positions 24 and 25 of the contents, then the name's second
				' character. For example, "PA123.TXT" with "XY" there becomes "PA123.XYA".
				If Mid(strFileName, 1, 1) = "P" Or Mid(strFileName, 1, 1) = "S" Then
					strProviderName = Mid(strFileName, 2, 1)
					strPayorName = Mid(stbNotes.ToString, 24, 2)
					strFileName = Mid(strFileName, 1, Len(strFileName) - 3) & strPayorName & strProviderName
				End If
				objFile.FileName = strFileName
				objFile.Notes = stbNotes.ToString
				
				objFileNo = objDataSet.FileNos.NewFileNo
				objFileNo.SetParentRow(objFile)
				objDataSet.FileNos.AddFileNo(objFileNo)
				' Each added file gets a new GUID as its file number.
				objFileNo.Identifier = System.Guid.NewGuid().ToString()
				
				objSite = objDataSet.Sites.NewSite()
				objSite.SetParentRow(objFileNo)
				objDataSet.Sites.AddSite(objSite)
				Using objKey As Microsoft.Win32.RegistryKey = Files.RegistryKeyLocalMachine
					objSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
				End Using
				objSite.Universe = "SITENO"
				
				objRole = objDataSet.Roles.NewRole
				objRole.SetParentRow(objFile)
				objDataSet.Roles.AddRole(objRole)
				
				objRoleID = objDataSet.RoleIDs.NewRoleID()
				objRoleID.SetParentRow(objRole)
				objDataSet.RoleIDs.AddRoleID(objRoleID)
				' As in Datas, the last provider RoleID wins, while the RoleType loop below keeps
				' the first code and exits.
				For Each objProviderRoleID In mobjProviderDataSet.RoleIDs
					objRoleID.Identifier = objProviderRoleID.Identifier
				Next objProviderRoleID
				
				objRoleType = objDataSet.RoleTypes.NewRoleType()
				objRoleType.SetParentRow(objRole)
				objDataSet.RoleTypes.AddRoleType(objRoleType)
				For Each objProviderRoleType In mobjProviderDataSet.RoleTypes
					objRoleType.Code = objProviderRoleType.Code
					Exit For
				Next objProviderRoleType
				
				objRoleSite = objDataSet.RoleSites.NewRoleSite()
				objRoleSite.SetParentRow(objRole)
				objDataSet.RoleSites.AddRoleSite(objRoleSite)
				Using objKey As Microsoft.Win32.RegistryKey = Files.RegistryKeyLocalMachine
					objRoleSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
				End Using
				
				objType = objDataSet.Types.NewType
				objType.SetParentRow(objFile)
				objDataSet.Types.AddType(objType)
				objType.Code = "MRO"
				objType.CodeTable = "FILETYPE"
				Call WriteExecute(28, objDataSet, Me, Nothing, objDataSet, False, Nothing, 7, False, 0, Nothing, False)
				
				' The timer is started so the list reloads and shows the new file.
				objTimer.Start()
			End If
		End If
		Call objFileOpen.Dispose()
	End Sub
	
	''' <summary>
	''' Saves the selected file's stored notes to a path the user picks. The notes are fetched with
	''' the single-row request from FileDataSet.
	''' </summary>
	Private Sub cmdCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
		Dim objDataSet As FileDataSet
		Dim objFile As FileDataSet.File
		Dim objFileSave As SaveFileDialog
		Dim strFileName As String
		Dim strInput As String
		Dim intFile As Integer
		
		If ctlGrid.Row() < mobjDataSet.Files.Count Then
			strFileName = mobjDataSet.Files.Item(mobjDataSet.Files.Count - ctlGrid.Row - 1).FileName
			objFileSave = New SaveFileDialog
			objFileSave.FileName = strFileName
			If objFileSave.ShowDialog() = DialogResult.OK Then
				System.Windows.Forms.Application.DoEvents()
				HeroApplication.WaitCursor(True)
				objDataSet = ReadExecute(False, 28, FileDataSet, 28, 19, Text, "")
				' If more than one File comes back, the notes of the last one are written.
				For Each objFile In objDataSet.Files
					strInput = objFile.Notes
				Next objFile
				intFile = FreeFile()
				FileOpen(intFile, objFileSave.FileName, OpenMode.Output)
				' Print writes no extra line ending, so the CRLF kept after each line by
				' cmdAdd_Click restores the original lines.
				Print(intFile, strInput)
				FileClose(intFile)
				HeroApplication.WaitCursor(False)
			End If
			Call objFileSave.Dispose()
		Else
			MsgBox("No items exist to copy.", MsgBoxStyle.Exclamation, Text)
		End If
	End Sub
	
	''' <summary>
	''' Files(0) is the row that ctlGrid_DataLoad puts in the last grid row. Its date becomes the
	''' new end date. The explicit Start also reloads when that date equals the current value and
	''' ValueChanged does not fire.
	''' </summary>
	Private Sub cmdMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMore.Click
		' Get more data
		dtpEndDate.Value = mobjDataSet.Files(0).FileDate
		objTimer.Start()
	End Sub
	
	Private Sub cmdProvider_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProvider.Click
		Dim objFindProvider As FindProvider
		
		objFindProvider = New FindProvider
		objFindProvider.ProviderOnly = True
		objFindProvider.Referred = True
		objFindProvider.Wild = True
		CType(objFindProvider, IData).DataSet = mobjProviderDataSet
		If objFindProvider.ShowDialog(Me) = DialogResult.OK Then
			' The provider is replaced only on OK. Command states are updated on both paths.
			mobjProviderDataSet = CType(CType(objFindProvider, IData).DataSet, ProviderDataSet)
			Call DisplayProvider()
			objTimer.Start()
		End If
		Call objFindProvider.Dispose()
		
		Call EnableCommand()
	End Sub
	
	Private Sub dtpBegDate_ValueChanged() Handles dtpBegDate.ValueChanged
		objTimer.Start()
	End Sub
	
	Private Sub dtpEndDate_ValueChanged() Handles dtpEndDate.ValueChanged
		objTimer.Start()
	End Sub
	
	''' <summary>
	''' Columns are added in ColumnIndex order: Date, Name, Description.
	''' </summary>
	Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
		With ctlGrid
			.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Date", Nothing, 0, 0, False, False, False, False, False, Nothing))
			.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Name", Nothing, 80, 0, False, False, False, False, False, Nothing))
			.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Description", Nothing, 120, 0, False, False, False, False, False, Nothing))
		End With
	End Sub
	
	Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
		strCaption = Me.Name
	End Sub
	
	Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
		Dim intRow As Integer
		Dim objFile As FilesDataSet.File
		
		intRow = mobjDataSet.Files.Count
		With ctlGrid
			For Each objFile In mobjDataSet.Files
				intRow = intRow - 1
				.Item(intRow, ColumnIndex.FileDate) = objFile.FileDate
				.Item(intRow, ColumnIndex.FileName) = objFile.FileName
				.Item(intRow, ColumnIndex.Description) = objFile.Description
			Next objFile
		End With
	End Sub
	
	Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
		Call cmdCopy_Click(Me, Nothing)
	End Sub
	
	''' <summary>
	''' Changing GridVersion changes the registry key name the grid is given.
	''' </summary>
	Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
		strRegistryKey = Me.Name & CStr(GridVersion)
	End Sub
	
	Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
		If Not mobjDataSet Is Nothing Then
			ctlGrid.LoadData(mobjDataSet.Files.Count)
		End If
	End Sub
	
	''' <summary>
	''' Rows stay in load order, which the reversed row-to-item mapping depends on.
	''' </summary>
	Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData
		intSortData = NoSort
	End Sub
	
	''' <summary>
	''' Only notification type 24 leads to a reload; other types are ignored.
	''' </summary>
	Private Sub INotify_Notify(ByVal intNotifyType As Integer, ByVal objNewDataSet As System.Data.DataSet, ByVal objOldDataSet As System.Data.DataSet) Implements HeroClass._Interface.INotify.Notify
		Select Case intNotifyType
			Case 24
				Call IRecord_Refresh()
		End Select
	End Sub
	
	Private Function IRecord_Compare() As Boolean Implements HeroClass._Interface.IRecord.Compare
		Return True
	End Function
	
	Private Function IRecord_Delete() As Boolean Implements HeroClass._Interface.IRecord.Delete
		
	End Function
	
	Private Function IRecord_Description() As String Implements HeroClass._Interface.IRecord.Description
		Return Me.Name
	End Function
	
	''' <summary>
	''' Returns the selected file's notes as a FileItemDataSet with one Note and Data row per line.
	''' With no valid selection, an empty FileDataSet is converted, so the result has no notes.
	''' </summary>
	Private Function IRecord_FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements HeroClass._Interface.IRecord.FetchData
		Dim objFileDataSet As New FileDataSet
		
		If Not mobjDataSet Is Nothing AndAlso ctlGrid.Row() < mobjDataSet.Files.Count Then
			objFileDataSet = CType(ReadExecute(False, 28, FileDataSet, 28, 19, Text, ""), FileDataSet)
		End If
		
		Dim objDataProcess As New DataProcess
		objDataProcess.Clean(objFileDataSet)
		
		Dim objProviderStream As New IO.MemoryStream
		Dim objProviderXmlTextWriter As New Xml.XmlTextWriter(objProviderStream, Nothing)
		' XmlTextWriter writes without indentation by default, so the only line breaks in the text
		' come from note content. Otherwise indentation breaks would also split notes.
		objFileDataSet.WriteXml(objProviderXmlTextWriter, System.Data.XmlWriteMode.IgnoreSchema)
		
		objProviderStream.Position = 0
		Dim objProviderStreamReader As New IO.StreamReader(objProviderStream)
		
		Dim objFileStream As New IO.MemoryStream
		Dim objFileStreamWriter As New IO.StreamWriter(objFileStream)
		
		Dim objFileItemDataSet As New FileItemDataSet
		objFileItemDataSet.EnforceConstraints = False
		Dim objFileDocument As New Xml.XmlDataDocument(objFileItemDataSet)
		Dim strFile As String
		
		' The order of the replacements matters. Notes is renamed to Note before Data is
		' wrapped in, so every piece gets its own Data element. "<Notes>a", a line break, "b</Notes>"
		' becomes "<Note><Data>a</Data></Note><Note><Data>b</Data></Note>".
		strFile = Replace(objProviderStreamReader.ReadToEnd(), vbCrLf, "</Note><Note>")
		strFile = Replace(strFile, vbLf, "</Note><Note>")
		strFile = Replace(strFile, "<Notes>", "<Note>")
		strFile = Replace(strFile, "</Notes>", "</Note>")
		strFile = Replace(strFile, "<Note>", "<Note><Data>")
		strFile = Replace(strFile, "</Note>", "</Data></Note>")
		
		' Loading through the XmlDataDocument fills objFileItemDataSet, whose constraints were
		' turned off above.
		objFileDocument.LoadXml(strFile)
		
		Return objFileItemDataSet
	End Function
	
	Private Function IRecord_OkCOpy() As Boolean Implements HeroClass._Interface.IRecord.OkCOpy
		
	End Function
	
	Private Function IRecord_OkDelete() As Boolean Implements HeroClass._Interface.IRecord.OkDelete
		
	End Function
	
	''' <summary>
	''' Reports only when a provider and a valid grid row exist, otherwise it warns. It returns True
	''' in every case.
	''' </summary>
	Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements HeroClass._Interface.IRecord.Print
		If Not mobjProviderDataSet Is Nothing Then
			If ctlGrid.Row() < mobjDataSet.Files.Count Then
				Call PrintExecute(intPrintType, Me.Name, Me, #12/30/1899#, #12/30/1899#, "", "", Nothing)
			Else
				MsgBox("No items exist to report on.", MsgBoxStyle.Exclamation, Text)
			End If
		Else
			MsgBox("Please select a Provider before running a report.", MsgBoxStyle.Exclamation, Text)
		End If
		
		Return True
	End Function
	
	Private Function IRecord_Save() As Boolean Implements HeroClass._Interface.IRecord.Save
		Return True
	End Function
	
	Private Sub IRecord_Copy() Implements HeroClass._Interface.IRecord.Copy
		
	End Sub
	
	Private Sub IRecord_Refresh() Implements HeroClass._Interface.IRecord.Refresh
		objTimer.Start()
	End Sub
	
	''' <summary>
	''' Resets the form to the application's current provider, the widest begin date, today as end
	''' date and type index 0. Setting these can fire change handlers that also start the timer; the
	''' final Start makes sure a reload happens even if nothing changed.
	''' </summary>
	Private Sub IRecord_Undo() Implements HeroClass._Interface.IRecord.Undo
		mobjProviderDataSet = HeroApplication.Provider
		Call DisplayProvider()
		dtpBegDate.Value = #12/30/1899#
		dtpEndDate.Value = Today()
		cboType.SelectedIndex = DefaultIndexType
		Call EnableCommand()
		objTimer.Start()
	End Sub
	
	''' <summary>
	''' Starting an already running timer does not queue a second tick, so several filter changes
	''' before a tick lead to one reload.
	''' </summary>
	Private Sub objTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles objTimer.Tick
		Dim intLastRow As Integer
		
		' Stopping first makes each burst of Start calls produce a single reload.
		objTimer.Stop()
		mobjDataSet = Nothing
		If Not mobjProviderDataSet Is Nothing Then
			Call HeroApplication.WaitCursor(True)
			' Datas turns the current filters into the request, and the result replaces
			' mobjDataSet. With no provider, mobjDataSet stays Nothing and the grid is loaded with
			' 0 rows.
			mobjDataSet = ReadExecute(False, 1014, Datas(mobjProviderDataSet, dtpBegDate.Value, dtpEndDate.Value, cboType.Text), 1014, 19, Text, "")
			intLastRow = mobjDataSet.Files.Count
			Call HeroApplication.WaitCursor(False)
		End If
		Call ctlGrid.LoadData(intLastRow)
		' With 3 rows the caption becomes "Caption (3)". With MaxFileCount or more it ends
		' "(500+)". With 0 rows no suffix is added.
		Text = mstrCaption & CStr(IIf(intLastRow <> 0, " (" & CStr(intLastRow) & CStr(IIf(intLastRow < MaxFileCount, ")", "+)")), ""))
		' More is offered only when the result reached MaxFileCount.
		cmdMore.Enabled = intLastRow >= MaxFileCount
	End Sub
	
End Class
