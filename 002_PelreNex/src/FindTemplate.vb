''' <summary>
''' Lets a user search templates by name, description and context, then hands the selected one back
''' through the IData DataSet property. A find sends a one-row criteria dataset to
''' Utility.ReadExecute and keeps the result in mobjDataSet. That criteria row has "%" appended to
''' the name and description, and "%" takes the place of a blank context. Later text edits refilter
''' the cached result locally through Filter without another call, and the grid is loaded with the
''' number of matching rows. Setting Wild or DataSet starts objTimer, whose single tick runs the
''' find.
''' </summary>
Public Class FindTemplate
    Inherits System.Windows.Forms.Form
    Implements HeroClass._Interface.IData

    ''' <summary>
    ''' Holds the last search result. It is Nothing until a find runs and again after Clear, and in
    ''' that state the grid loads zero rows.
    ''' </summary>
    Private mobjDataSet As HeroClass.TemplateDataSet
    Private mblnOnContext As Boolean
    Private mblnWild As Boolean

#Region " ColumnIndex "

	Private Enum ColumnIndex
		Context
		Name
		Description
	End Enum	'ColumnIndex

#End Region 'ColumnIndex

#Region " Filter "

    ''' <summary>
    ''' A row passes only when its code matches the name box and its description matches the
    ''' description box. The non-short-circuit And evaluates both calls.
    ''' </summary>
    Private ReadOnly Property Filter(ByVal objRow As DataRow) As Boolean
        Get

            With CType(objRow, HeroClass.TemplateDataSet.Template)
                Return _
                    (HeroApplication.Match(.Code, txtName.Text) And _
                     HeroApplication.Match(.Description, txtDescription.Text))
            End With 'objRow

        End Get
    End Property 'Filter

#End Region 'Filter

    ''' <summary>
    ''' When true, the context box is hidden and is kept on Clear, and the buttons are enabled.
    ''' </summary>
    Public WriteOnly Property OnContext() As Boolean
        Set(ByVal Value As Boolean)

            mblnOnContext = Value

            If mblnOnContext Then
                lblContext.Visible = False
                txtContext.Visible = False

                Call Enable(True)
            End If

        End Set
    End Property 'OnContext

    ''' <summary>
    ''' Seeds the name box with "*" and starts the timer, so a search runs on the next tick.
    ''' </summary>
    Public WriteOnly Property Wild() As Boolean
        Set(ByVal Value As Boolean)

            mblnWild = Value
            If mblnWild Then
                txtName.Text = "*"
                objTimer.Start()
            End If

        End Set
    End Property 'Wild

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click

        txtName.Text = Nothing
        txtDescription.Text = Nothing

        If Not mblnOnContext Then
            txtContext.Text = Nothing
        End If

        ' Dropping the cached result makes LoadData(0) show an empty grid and makes OK run a fresh
        ' find.
        mobjDataSet = Nothing

        ctlGrid.LoadData(0)

        txtName.Focus()

    End Sub 'cmdClear_Click

	Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click

		Dim objDataSet As HeroClass.TemplateDataSet
		Dim objRow As HeroClass.TemplateDataSet.Template

		' The old result is discarded and the grid emptied first. DoEvents lets that repaint
		' happen before the blocking call.
		mobjDataSet = Nothing
		ctlGrid.LoadData(0)
		Application.DoEvents()

		' When both name and description are blank, no call is made, so mobjDataSet stays Nothing
		' and the grid ends up empty.
		If Len(RTrim(txtName.Text)) <> 0 Or _
		   Len(RTrim(txtDescription.Text)) <> 0 Then

            Call HeroApplication.WaitCursor(True)
			Call Enable(False)

			objDataSet = New HeroClass.TemplateDataSet
			' Constraints are off because the criteria row fills only Code, Description and
			' Context.
			objDataSet.EnforceConstraints = False

			objRow = objDataSet.Templates.NewTemplate
			objDataSet.Templates.AddTemplate(objRow)

			objRow.Code = RTrim(txtName.Text) & "%"
			objRow.Description = RTrim(txtDescription.Text) & "%"
			objRow.Context = CStr(IIf(Len(RTrim(txtContext.Text)) <> 0, RTrim(txtContext.Text), "%"))

			' Make DB Call
			'----------------------------------------------------------------------------------------------------------------------------------------------------

			mobjDataSet = Utility.ReadExecute(False, AdminService.AdminFunction.TemplateFind, _
				objDataSet, AdminService.AdminFunction.TemplateFind, HeroClass.HEROModule.Template, Text, "")

            Call HeroApplication.WaitCursor(False)
			Call Enable(True)

		End If

		' Called directly so the new result is filtered and counted the same way as after a text
		' edit.
		Call txt_TextChanged(Me, Nothing)

	End Sub 'cmdFind_Click

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click

        Call HeroApplication.LoadForm(New Template, Nothing)
        Call cmdCancel.PerformClick()

    End Sub 'cmdNew_Click

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' If there is no result yet, OK first runs a find. If there is one, nothing happens here.
        If mobjDataSet Is Nothing Then
            Call cmdFind_Click(Me, Nothing)
        End If

    End Sub 'cmdOK_Click

	Private Sub txt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged, txtDescription.TextChanged

		Dim intRow As Integer
		Dim objRow As HeroClass.TemplateDataSet.Template

		' Counts the rows that pass Filter, and that count sizes the grid. It stays 0 when no
		' result is cached.
		If Not mobjDataSet Is Nothing Then

			For Each objRow In mobjDataSet.Templates

				If Filter(objRow) Then
					intRow += 1
				End If	'If
			Next 'objRow
		End If	'If

		Call ctlGrid.LoadData(intRow)

    End Sub 'txt_TextChanged

    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout

        Call ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Integer, "Context", Nothing, 68, 0, False, mblnOnContext, False, False, False, Nothing))
        Call ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Integer, "Name", Nothing, 180, 0, False, False, False, False, False, Nothing))
        Call ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Integer, "Description", Nothing, 50, 0, False, False, False, False, False, Nothing))

    End Sub 'ctlGrid_BuildLayout

	Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad

		Dim intRow As Integer
		Dim objRow As HeroClass.TemplateDataSet.Template

		' Matching rows are packed into consecutive grid rows, so grid row n is the nth matching
		' row. The DataSet getter depends on this ordering.
		For Each objRow In mobjDataSet.Templates

			If Filter(objRow) Then
				ctlGrid.Item(intRow, ColumnIndex.Context, False) = objRow.Context
				ctlGrid.Item(intRow, ColumnIndex.Name, False) = objRow.Code
				ctlGrid.Item(intRow, ColumnIndex.Description, False) = objRow.Description

				intRow += 1
			End If	'If
		Next 'objRow

		ctlGrid.Col = ColumnIndex.Name

	End Sub 'ctlGrid_DataLoad

    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open

        Call cmdOK.PerformClick()

    End Sub 'ctlGrid_Open

    Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData

        ' Returns a one-based column: 2 (Name) when the context is fixed, otherwise 1 (Context).
        intSortData = CInt(IIf(mblnOnContext, ColumnIndex.Name, ColumnIndex.Context)) + 1

    End Sub 'ctlGrid_SortData

    Private Sub objTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objTimer.Tick

        ' Stopping first makes each Start produce exactly one find.
        objTimer.Stop()

        Call cmdFind_Click(Me, Nothing)

    End Sub 'objTimer_Tick

    Private Sub Enable(ByVal blnEnable As Boolean)

        cmdOK.Enabled = blnEnable
		' New stays disabled unless HeroApplication.IsCms is true.
		cmdNew.Enabled = blnEnable And HeroApplication.IsCms
        cmdCancel.Enabled = blnEnable
        cmdClear.Enabled = blnEnable
        cmdFind.Enabled = blnEnable

    End Sub 'Enable

    '======================================================================================================================
    '   Interface implementation
    '======================================================================================================================
	Friend Property [DataSet]() As DataSet Implements HeroClass._Interface.IData.DataSet
		Get

			Dim objDataSet As HeroClass.TemplateDataSet
			Dim objNewRow As HeroClass.TemplateDataSet.Template
			Dim objRow As HeroClass.TemplateDataSet.Template
			Dim intIndex As Integer
			Dim intRowCount As Integer

			' Stays Nothing, meaning no selection, when there is no result or the selected grid
			' row lies past the matches.
			objDataSet = Nothing

			If Not mobjDataSet Is Nothing Then

				' intRowCount counts the matching rows seen, while intIndex counts every row.
				' Example with rows A (match), B (no match), C (match) and grid row 1: A raises
				' the count to 1, B only advances intIndex, and C finds the count at 1 and exits
				' with intIndex 2, so C is returned.
				For Each objRow In mobjDataSet.Templates

					If Filter(objRow) Then
						If intRowCount = ctlGrid.Row(False) Then
							Exit For
						Else
							intRowCount += 1
						End If	'If
					End If	'If

					intIndex += 1
				Next 'objRow

				' If the loop ran out before reaching the selected row, intIndex equals Count and
				' nothing is returned.
				If intRowCount = ctlGrid.Row(False) And intIndex < mobjDataSet.Templates.Count Then
					' The selection is copied into a new one-row dataset rather than handed out
					' from the cache.
					objDataSet = New HeroClass.TemplateDataSet
					objDataSet.EnforceConstraints = False
					objNewRow = objDataSet.Templates.NewTemplate
					objDataSet.Templates.AddTemplate(objNewRow)
					objRow = mobjDataSet.Templates.Item(intIndex)

					objNewRow.Code = objRow.Code
					objNewRow.Description = objRow.Description
					objNewRow.Context = objRow.Context
				End If	'If
			End If	'If

			Return objDataSet

		End Get
		Set(ByVal Value As DataSet)

			Dim objRow As HeroClass.TemplateDataSet.Template

			If Value Is Nothing Then Exit Property
			' Anything other than a TemplateDataSet is ignored.
			If Not TypeOf (Value) Is HeroClass.TemplateDataSet Then Exit Property

			' When there are several rows, the last row's context is the one kept.
			For Each objRow In CType(Value, HeroClass.TemplateDataSet).Templates
				txtContext.Text = objRow.Context
			Next 'objRow

			' Runs the search on the next timer tick, using the context just set.
			objTimer.Start()

		End Set
	End Property 'DataSet

    Private Sub _Interface_Clear() Implements HeroClass._Interface.IData.Clear
    End Sub '_Interface_Clear

    Private Sub _Interface_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
    End Sub '_Interface_LoadDataSet

End Class 'FindTemplate
