' Lets the user search reports by name, description and context, lists the matches in a grid, and
' hands the selected report back through IData.DataSet. cmdFind builds a one-row criteria set,
' runs it through Utility.ReadExecute, and keeps the result in mobjDataSet; the grid then pulls
' its rows from that set in ctlGrid_DataLoad. Printer name, copies and letterhead are stored per
' user, context and report under HKEY_CURRENT_USER. Setting OnContext swaps the search fields for
' date, query and printer controls. Setting Wild or IData.DataSet starts objTimer so that the
' search runs after the current event finishes.
#Region " Find Report Object "
Partial Public Class FindReport

	Implements HeroClass._Interface.IData

	''' <summary>
	''' Values 0 to 3 match the order in which ctlGrid_BuildLayout adds the columns.
	''' </summary>
	Private Enum ColumnIndex
		Context
		Name
		Copies
		Description
	End Enum

	''' <summary>
	''' Stays Nothing until a search runs, and cmdFind and cmdClear reset it; handlers read its row
	''' at ctlGrid.Row.
	''' </summary>
	Dim mobjDataSet As HeroClass.ReportsDataSet		'Report Set
	Dim mobjFormDataSet As DataSet							'Data From Form

	Dim mblnOnContext As Boolean							'Context
	Dim mblnWild As Boolean									'Start wild search

	Dim mdtmBegDate As Date = #12/30/1899#					'Date range
	Dim mdtmEndDate As Date = Today							'Date range
	Dim mintPrintType As Integer							'Report print type
	Dim mstrFilter As String									'Report filter

	Public Property BegDate() As Date
		Get

			' Reads the pickers rather than mdtmBegDate: the date part of dtpBegDate plus the time
			' of day from dtpBegTime. The setter only stores the field, which ctlGrid_RowChange
			' later copies into the picker.
			Return dtpBegDate.Value.Date.Add(dtpBegTime.Value.TimeOfDay)

		End Get
		Set(ByVal Value As Date)

			mdtmBegDate = Value

		End Set
	End Property

	Public Property EndDate() As Date
		Get

			Return dtpEndDate.Value.Date.Add(dtpEndTime.Value.TimeOfDay)

		End Get
		Set(ByVal Value As Date)

			mdtmEndDate = Value

		End Set
	End Property

	Public ReadOnly Property Filter() As String
		Get

			Return mstrFilter

		End Get
	End Property

	Public ReadOnly Property Letterhead() As Boolean
		Get

			Return chkLetterhead.Checked

		End Get
	End Property

	Public WriteOnly Property FormDataSet() As DataSet
		Set(ByVal Value As DataSet)

			mobjFormDataSet = Value

		End Set
	End Property

	Public WriteOnly Property OnContext() As Boolean
		Set(ByVal Value As Boolean)

			mblnOnContext = Value

			If mblnOnContext Then

				lblFrom.Visible = True
				dtpBegDate.Visible = True
				lblTo.Visible = True
				dtpEndDate.Visible = True
				dtpBegTime.Visible = True
				dtpEndTime.Visible = True
				cmdQuery.Visible = True
				chkLetterhead.Visible = True
				cmdPrinter.Visible = True

				lblName.Visible = False
				txtName.Visible = False
				lblDescription.Visible = False
				txtDescription.Visible = False
				lblContext.Visible = False
				txtContext.Visible = False
				cmdNew.Visible = False

				' cmdNew is hidden in this mode, so Cancel takes its slot and OK's width.
				cmdCancel.Width = cmdOK.Width
				cmdCancel.Left = cmdNew.Left

				Enable(True)

			End If

		End Set
	End Property

	Public WriteOnly Property PrintType() As Integer
		Set(ByVal Value As Integer)

			mintPrintType = Value

			' Letterhead can be chosen for print types 2 and 3, but a printer only for type 2.
			chkLetterhead.Enabled = (Value = 2) Or (Value = 3)
			cmdPrinter.Enabled = (Value = 2)

		End Set
	End Property

	Public WriteOnly Property Wild() As Boolean
		Set(ByVal Value As Boolean)

			mblnWild = Value

			If mblnWild Then

				' With the timer this searches Code "*%" and Description "%" once the current
				' event ends.
				txtName.Text = "*"
				objTimer.Start()

			End If

		End Set
	End Property

	Private ReadOnly Property RegistryKey(ByVal strContext As String, ByVal strReportName As String) As Microsoft.Win32.RegistryKey
		Get

			' CreateSubKey opens or creates the key, so a report never configured yields missing
			' values. CStr, CInt and CBool turn those into "", 0 and False in the callers.
			Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\ReportPrinter\" & HeroClass.Proxy.User & "\" & strContext & "\" & strReportName)

		End Get
	End Property

	Private Sub chkLetterhead_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLetterhead.Click

		' The grid row can lie past the last report, for example when the grid is empty.
		If ctlGrid.Row < mobjDataSet.Reports.Count Then

			With mobjDataSet.Reports(ctlGrid.Row)

				Using objKey As Microsoft.Win32.RegistryKey = RegistryKey(.Context, .Code)
					objKey.SetValue("PrintLetterhead", chkLetterhead.Checked)
				End Using

			End With

		End If

	End Sub

	Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click

		txtName.Text = Nothing
		txtDescription.Text = Nothing
		txtContext.Text = Nothing

		' With no result set, the next OK click runs a fresh search.
		mobjDataSet = Nothing
		ctlGrid.LoadData(0)

		txtName.Focus()

	End Sub

	Private Sub cmdQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdQuery.Click

		With New Query

			mstrFilter = ""

			' The query dialog is built for the selected report's data set type; on cancel
			' mstrFilter stays "".
			.DataSet = mobjDataSet.Reports(ctlGrid.Row).DataSetType
			.FormDataSet = mobjFormDataSet

			If .ShowDialog() = DialogResult.OK Then

				mstrFilter = .Filter

			End If

			.Dispose()

		End With

	End Sub

	Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click

		mobjDataSet = Nothing
		ctlGrid.LoadData(0)

		' Lets the emptied grid repaint before the query blocks the UI thread.
		Application.DoEvents()

		' At least one field must hold non-blank text, otherwise the grid is simply left empty.
		If (Len(RTrim(txtName.Text)) <> 0) Or (Len(RTrim(txtDescription.Text)) <> 0) Or (Len(RTrim(txtContext.Text)) <> 0) Then

			HeroApplication.WaitCursor(True)

			Enable(False)

			Dim objDataSet As New HeroClass.ReportsDataSet

			' The single row only carries search criteria, so its other columns may stay unset
			' without raising constraint errors.
			objDataSet.EnforceConstraints = False

			Dim objReport As HeroClass.ReportsDataSet.Report = objDataSet.Reports.NewReport

			objDataSet.Reports.AddReport(objReport)

			With objReport

				' Trailing spaces are trimmed before "%" is appended, so "abc " becomes "abc%" and
				' a blank box becomes "%". Context gets no "%" unless it is blank.
				.Code = RTrim(txtName.Text) + "%"
				.Description = RTrim(txtDescription.Text) + "%"
				.Context = CStr(IIf(Len(RTrim(txtContext.Text)) <> 0, RTrim(txtContext.Text), "%"))

				' The result replaces mobjDataSet and sets how many rows the grid shows.
				mobjDataSet = Utility.ReadExecute(False, 1000, objDataSet, 1000, 19, Text, "")
				ctlGrid.LoadData(mobjDataSet.Reports.Count)

			End With

			HeroApplication.WaitCursor(False)

			Enable(True)

		End If

	End Sub

	Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click

		HeroApplication.WaitCursor(True)

		HeroApplication.LoadForm(New Designer(), Nothing)

		HeroApplication.WaitCursor(False)

		' Once the designer is open, this window closes through Cancel.
		cmdCancel.PerformClick()

	End Sub

	Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

		' When results already exist nothing happens here; the caller reads the selection through
		' IData.DataSet.
		If mobjDataSet Is Nothing Then cmdFind_Click(Me, Nothing)

	End Sub

	Private Sub cmdPrinter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrinter.Click

		If ctlGrid.Row < mobjDataSet.Reports.Count Then

			Dim blnReset As Boolean

			' If the dialog throws and a printer name was stored, that name is cleared and the
			' dialog is retried with defaults. Once the name is empty, no retry happens, so the
			' loop ends.
			Do

				blnReset = False

				With mobjDataSet.Reports(ctlGrid.Row)

					Using objKey As Microsoft.Win32.RegistryKey = RegistryKey(.Context, .Code), objPrintDialog As New PrintDialog

						Try

							objPrintDialog.PrinterSettings = New Printing.PrinterSettings

							objPrintDialog.PrinterSettings.PrinterName = CStr(objKey.GetValue("PrinterName"))
							objPrintDialog.PrinterSettings.Copies = CShort(objKey.GetValue("PrintCopies"))

							If objPrintDialog.ShowDialog() = DialogResult.OK Then

								objKey.SetValue("PrinterName", objPrintDialog.PrinterSettings.PrinterName)
								objKey.SetValue("PrintCopies", objPrintDialog.PrinterSettings.Copies)

								' Reloads the grid so the "#" column shows the new copy count.
								ctlGrid_DataLoad()

							End If

						Catch ex As Exception

							MsgBox(ex.Message, MsgBoxStyle.Critical, Text)

							If Len(CStr(objKey.GetValue("PrinterName"))) <> 0 Then

								objKey.SetValue("PrinterName", "")

								blnReset = True

							End If

						End Try

					End Using

				End With

			Loop While blnReset

		End If

	End Sub

	Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout

		ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Code, "Context", Nothing, 68, 0, False, mblnOnContext, False, False, False, Nothing))
		ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Code, "Name", Nothing, 180, 0, False, False, False, False, False, Nothing))
		' This argument is False only in context mode with print type 2, the same case in which
		' cmdPrinter is enabled.
		ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Unknown, "#", Nothing, 20, 0, False, Not mblnOnContext Or (mintPrintType <> 2), False, False, False, Nothing))
		ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Code, "Description", Nothing, 50, 0, False, False, False, False, False, Nothing))

	End Sub

	Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad

		' intRow starts at 0 and advances once per report, in data set order.
		Dim intRow As Integer
		Dim intCopies As Integer
		Dim objReport As HeroClass.ReportsDataSet.Report

		For Each objReport In mobjDataSet.Reports

			ctlGrid.Item(intRow, ColumnIndex.Context) = objReport.Context
			ctlGrid.Item(intRow, ColumnIndex.Name) = objReport.Code

			Using objKey As Microsoft.Win32.RegistryKey = RegistryKey(objReport.Context, objReport.Code)
				intCopies = CInt(objKey.GetValue("PrintCopies"))
			End Using

			' A missing PrintCopies value reads as 0 and is shown as 1 copy.
			ctlGrid.Item(intRow, ColumnIndex.Copies) = CInt(IIf(intCopies = 0, 1, intCopies))

			ctlGrid.Item(intRow, ColumnIndex.Description) = objReport.Description

			intRow += 1

		Next

		ctlGrid.Col = ColumnIndex.Name
		ctlGrid.Focus()

	End Sub

	Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open

		cmdOK.PerformClick()

	End Sub

	Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange

		' Only context mode has date controls, and the row must point at an existing report.
		If mblnOnContext AndAlso (intRow >= 0) AndAlso (intRow < mobjDataSet.Reports.Count) Then

			With mobjDataSet.Reports(ctlGrid.Row)

				' The time pickers are enabled only when the two set dates are equal and the
				' report has no date range. For example, equal dates and DateRange False enable
				' them; DateRange True disables them.
				dtpBegTime.Enabled = (mdtmBegDate = mdtmEndDate) And Not .DateRange
				dtpEndTime.Enabled = dtpBegTime.Enabled

				lblTo.Enabled = .DateRange
				dtpBegDate.Enabled = .DateRange
				' When the report uses neither dates nor times, the pickers show the same
				' placeholder date that mdtmBegDate starts with.
				dtpBegDate.Value = CDate(IIf(.DateRange Or dtpBegTime.Enabled, mdtmBegDate, #12/30/1899#))
				lblFrom.Enabled = .DateRange
				dtpEndDate.Enabled = .DateRange
				dtpEndDate.Value = CDate(IIf(.DateRange Or dtpBegTime.Enabled, mdtmEndDate, #12/30/1899#))

				cmdQuery.Enabled = HeroApplication.IsQuery And .Query

				' Moving to another row drops any filter built for the previous report.
				mstrFilter = ""

				If (mintPrintType = 2) Or (mintPrintType = 3) Then

					Using objKey As Microsoft.Win32.RegistryKey = RegistryKey(.Context, .Code)
						chkLetterhead.Checked = CBool(objKey.GetValue("PrintLetterhead"))
					End Using

				End If

			End With

		End If

	End Sub

	Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData

		' Returns a 1-based column: 2 (Name) in context mode, otherwise 1 (Context).
		intSortData = CInt(IIf(mblnOnContext, ColumnIndex.Name, ColumnIndex.Context)) + 1

	End Sub

	Private Sub objTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objTimer.Tick

		' Stopping first makes each Start trigger exactly one search.
		objTimer.Stop()

		cmdFind_Click(Me, Nothing)

	End Sub


	Private Sub Enable(ByVal blnEnable As Boolean)

		cmdOK.Enabled = blnEnable
		' New and Clear stay disabled in context mode even when everything else is enabled.
		cmdNew.Enabled = blnEnable And Not mblnOnContext
		cmdCancel.Enabled = blnEnable
		cmdClear.Enabled = blnEnable And Not mblnOnContext
		cmdFind.Enabled = blnEnable

	End Sub

#Region " IData Interface "

	Private Property IData_DataSet() As DataSet Implements HeroClass._Interface.IData.DataSet
		Get

			' Returns a new one-row set copying key fields of the selected report, or Nothing when
			' no valid row is selected.
			If (Not mobjDataSet Is Nothing) AndAlso (ctlGrid.Row < mobjDataSet.Reports.Count) Then

				Dim objReportsDataSet As New HeroClass.ReportsDataSet

				With objReportsDataSet

					Dim objReport As HeroClass.ReportsDataSet.Report

					.EnforceConstraints = False

					Dim objNewReport As HeroClass.ReportsDataSet.Report = .Reports.NewReport

					.Reports.AddReport(objNewReport)

					With objNewReport

						objReport = mobjDataSet.Reports(ctlGrid.Row)

						' A query report with no filter gets a one-space filter, so Filter is
						' never empty for it.
						If objReport.Query And (Len(mstrFilter) = 0) Then

							mstrFilter = "".PadRight(1)

						End If

						.Code = objReport.Code
						.Context = objReport.Context
						.Override = objReport.Override
						.AllData = objReport.AllData
						.DataSetType = objReport.DataSetType

					End With

				End With

				Return objReportsDataSet

			End If

			Return Nothing

		End Get
		Set(ByVal Value As DataSet)

			If (Not Value Is Nothing) AndAlso (TypeOf Value Is HeroClass.ReportsDataSet) Then

				With CType(Value, HeroClass.ReportsDataSet)

					Dim objReport As HeroClass.ReportsDataSet.Report

					' With several rows, the fields end up holding the last row's values.
					For Each objReport In .Reports

						txtName.Text = objReport.Code
						txtDescription.Text = objReport.Description
						txtContext.Text = objReport.Context

					Next

				End With

				' The search is deferred to objTimer_Tick instead of running inside the setter.
				objTimer.Start()

			End If

		End Set
	End Property

	Private Sub IData_Clear() Implements HeroClass._Interface.IData.Clear

	End Sub

	Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet

	End Sub

#End Region

End Class
#End Region
