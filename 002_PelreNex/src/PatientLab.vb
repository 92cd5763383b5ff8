' Shows a patient's laboratory results in three views: a grid of lab items with a notes pane, a
' fixed-width text table of chosen result groups across dates, and a line graph scaled against
' each group's reference range. Activate fetches the data set once from the parent form. The grid
' is then filled by ctlGrid_DataLoad, while InitTableAndGraph groups the items into Result objects
' that the combo box copies into the displayed set. DisplayTable builds the text and the sorted
' date columns, then invalidates the graph panel so pnlGraphics_Paint redraws from the same
' displayed set and dates. Toggling active or all items, or changing the From date, rebuilds
' through the DataSet setter and the timer. View and layout choices are kept in a per-user
' registry key.
Imports HeroClass

''' <summary>
''' Implements IData so the host can clear the form and force a reload through the DataSet setter.
''' </summary>
Public Class PatientLab
    Implements HEROClass._Interface.IData

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Variables"

    ''' <summary>
    ''' Nothing until Activate fetches; Activate, the timer tick and the DataSet setter all treat
    ''' Nothing as the not-loaded state.
    ''' </summary>
    Private mobjDataSet As CdsDataSet
    ''' <summary>
    ''' True when all items, not only active ones, are shown; AdjustDisplay and the toolbar handler
    ''' keep it equal to the inverse of btnActiveItem.Pushed.
    ''' </summary>
    Private mblnAllItem As Boolean
    ''' <summary>
    ''' Every Result group built by InitTableAndGraph, keyed by Result.Key; the combo box lists
    ''' these keys.
    ''' </summary>
    Private mobjResults As SortedList
    ''' <summary>
    ''' The subset of groups shown by the table and graph, filled by cboResult_SelectedIndexChanged;
    ''' it is Nothing until InitTableAndGraph first runs.
    ''' </summary>
    Private mobjDisplayResults As SortedList
    ''' <summary>
    ''' Distinct result days of the displayed groups, keyed by DateFormatSorted text so that text
    ''' order is date order; DisplayTable builds it and the graph painter reads it again for its
    ''' date axis.
    ''' </summary>
    Private mobjSortedDates As SortedList

#End Region

#Region "Constants"
    ''' <summary>
    ''' Appended to the form name to make the grid's layout key, so changing it makes the grid look
    ''' up its layout under a new name.
    ''' </summary>
    Private Const GridVersion As Integer = 1004
    Private Const GraphInsetTop As Integer = 20
    Private Const GraphInsetLeft As Integer = 40
    Private Const GraphInsetRight As Integer = 20
    ''' <summary>
    ''' Height of the plotting frame; GraphBuffer is taken off it twice when the vertical scale is
    ''' computed.
    ''' </summary>
    Private Const GraphHeight As Integer = 300
    Private Const GraphBuffer As Integer = 20
    Private Const GraphVerticalDivides As Integer = 10
    ''' <summary>
    ''' Integer division gives 5, the divider drawn solid as the midline between the Max. and Min.
    ''' lines.
    ''' </summary>
    Private Const GraphVerticalDivideCenter As Integer = GraphVerticalDivides \ 2
    Private Const GraphScaleInsetTop As Integer = 7
    Private Const GraphScaleInsetLeft As Integer = 5
    Private Const GraphDateInsetTop As Integer = 7
    Private Const GraphDateInsetLeft As Integer = 4
    Private Const GraphDateInsetRight As Integer = 44
    Private Const GraphCircleRadius As Integer = 2
    Private Const GraphLegendOffSetTop As Integer = 30
    Private Const GraphLegendOffSetLeft As Integer = 170
    Private Const GraphLegendLineWidth As Integer = 70
    Private Const GraphLegendTextOffSetTop As Integer = 6
    Private Const GraphLegendTextOffSetLeft As Integer = 10
    Private Const GraphlegendSpace As Integer = 15
    ''' <summary>
    ''' Value and date labels are drawn beside each point only while at most this many groups are
    ''' displayed.
    ''' </summary>
    Private Const GraphDetailMaxCnt As Integer = 3
    Private Const GraphicsInset As Integer = 20
    Private Const GraphicsHeight As Integer = 600

    Private Const DateFormat As String = "dd/MM/yy"
    ''' <summary>
    ''' Year first, so the text order of these keys matches date order; both SortedList key schemes
    ''' rely on this.
    ''' </summary>
    Private Const DateFormatSorted As String = "yyyy/MM/dd"

    Private Const ResultAll As String = "All"
    Private Const ResultClear As String = "Clear"
    ''' <summary>
    ''' Wraps a non-blank reference range in the table, the legend and Result.Key, so 3.5-5.0
    ''' becomes " (3.5-5.0)".
    ''' </summary>
    Private Const ResultReferenceRangePrefix As String = " ("
    Private Const ResultReferenceRangeSuffix As String = ")"
#End Region

#Region "Enumerations"
    ''' <summary>
    ''' Grid column positions. The order must match the columns added in ctlGrid_BuildLayout,
    ''' because ctlGrid_DataLoad writes cells by these indexes.
    ''' </summary>
    Private Enum ColumnIndex
        LabDate
        RequistionNo
        LabLocation
        Edited
        Final
        Group
        TestDate
        TestTypeCode
        TestTypeDescription
        ResultDate
        NoteIndicator
        ResultTypeCode
        ResultTypeDescription
        ResultValue
        Units
        ReferenceRange
        AbnormalFlagCode
        AbnormalFlagDescription
        StatusCode
        StatusDescription
        Role
        Notes
    End Enum

    ''' <summary>
    ''' Positions of the tlbMain buttons, compared against the IndexOf of the clicked button;
    ''' Separator0 keeps the later indexes aligned and has no case of its own.
    ''' </summary>
    Private Enum ToolBarIndex
        Notes
        Separator0
        ActiveItem
        AllItem
    End Enum
#End Region

#Region "Functions"

    ''' <summary>
    ''' Fetches only when no data set is held, so activating again costs nothing. Only the default
    ''' operation 19 shows the wait cursor; the reload from the DataSet setter passes 20. The grid
    ''' is sized by RowCount before its DataLoad fills rows, and then the table and graph groups are
    ''' rebuilt.
    ''' </summary>
    Public Sub Activate(Optional ByVal intOperation As Integer = 19)
        If mobjDataSet Is Nothing Then
            If intOperation = 19 Then HeroApplication.WaitCursor(True)
            ' The cast throws if the parent form does not implement IRecord; the date literals and
            ' the empty string are passed as they stand.
            mobjDataSet = CType(ParentForm, HEROClass._Interface.IRecord).FetchData(Nothing, Window.PatientLab, intOperation, #12/30/1899#, #12/30/1899#, "")
            If intOperation = 19 Then HeroApplication.WaitCursor(False)
            ctlGrid.LoadData(RowCount)
            InitTableAndGraph()
        End If
    End Sub

    ''' <summary>
    ''' Opens the per-user, per-form key under CurrentUser, creating it if absent; each caller
    ''' disposes it through Using.
    ''' </summary>
    Private ReadOnly Property RegistryKey() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\FormLayout\" & HEROClass.Proxy.User & "\" & Me.Name)
        End Get
    End Property

    ''' <summary>
    ''' With blnDisplayAllItem True, a row shows whenever all-items mode is on and otherwise only if
    ''' its Active flag is set. Passing False reduces the test to the Active flag alone, which
    ''' ctlGrid_DataLoad uses to pick its colours.
    ''' </summary>
    Private ReadOnly Property DisplayRow(ByVal objDataRow As DataRow, Optional ByVal blnDisplayAllItem As Boolean = True) As Boolean
        Get
            Return (mblnAllItem And blnDisplayAllItem) OrElse CType(objDataRow, CdsDataSet.LabItem).Active
        End Get
    End Property

    ''' <summary>
    ''' Counts the items that pass DisplayRow, using the property name as the accumulator. The grid
    ''' is loaded with this count, and ctlGrid_DataLoad writes one row for each item that passes the
    ''' same test, reaching items through each lab's child rows.
    ''' </summary>
    Private ReadOnly Property RowCount() As Integer
        Get
            Dim objLabItem As CdsDataSet.LabItem

            For Each objLabItem In mobjDataSet.LabItems
                If DisplayRow(objLabItem) Then RowCount += 1
            Next

            Return RowCount
        End Get
    End Property
#End Region

#Region "Event Procedures"

    ''' <summary>
    ''' Notes only shows or hides the notes pane. Active and All act as two exclusive toggles:
    ''' pressing either sets the other to its opposite and saves the choice. It then drops and
    ''' refetches the data through the DataSet setter and starts the timer, so the table and graph
    ''' are rebuilt for the new item filter.
    ''' </summary>
    Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
        Select Case tlbMain.Buttons.IndexOf(e.Button)
            Case ToolBarIndex.Notes
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
                    objKey.SetValue("NotesVisible", CBool(btnNotes.Pushed))
                End Using
                AdjustDisplay()
            Case ToolBarIndex.ActiveItem
                btnAllItem.Pushed = Not btnActiveItem.Pushed
                mblnAllItem = btnAllItem.Pushed
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
                    objKey.SetValue("ActiveItem", CBool(btnActiveItem.Pushed))
                End Using
                ' Assigning through the interface runs the DataSet setter, which refetches only if
                ' data was already loaded.
                CType(Me, HEROClass._Interface.IData).DataSet = Nothing
                objTimer.Start()

            Case ToolBarIndex.AllItem
                btnActiveItem.Pushed = Not btnAllItem.Pushed
                mblnAllItem = btnAllItem.Pushed
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
                    objKey.SetValue("ActiveItem", CBool(btnActiveItem.Pushed))
                End Using
                CType(Me, HEROClass._Interface.IData).DataSet = Nothing
                objTimer.Start()
        End Select
    End Sub

    ''' <summary>
    ''' Restores the saved layout before the first AdjustDisplay. GetValue yields Nothing for a
    ''' missing value, so the designer defaults stay on first use; the stored height and booleans
    ''' are converted late-bound on assignment.
    ''' </summary>
    Private Sub PatientLab_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tpeNotes.IsReadOnly = True
        ' 10 - 1 gives a 9-point fixed-pitch font, so the padded table columns line up.
        txtTable.Font = New System.Drawing.Font("Lucida Console", 10 - 1)
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            If objKey.GetValue("GridHeight") IsNot Nothing Then ctlGrid.Height = objKey.GetValue("GridHeight")
            If objKey.GetValue("NotesVisible") IsNot Nothing Then btnNotes.Pushed = objKey.GetValue("NotesVisible")
            If objKey.GetValue("ActiveItem") IsNot Nothing Then btnActiveItem.Pushed = objKey.GetValue("ActiveItem")
        End Using
        AdjustDisplay()
    End Sub

    ''' <summary>
    ''' The grid docks to the top when notes are shown, so the splitter and notes pane take the
    ''' rest; otherwise it fills the form. mblnAllItem and btnAllItem are derived again from
    ''' btnActiveItem, which keeps the two buttons opposite.
    ''' </summary>
    Private Sub AdjustDisplay()
        ctlGrid.Dock = CInt(IIf(btnNotes.Pushed, System.Windows.Forms.DockStyle.Top, System.Windows.Forms.DockStyle.Fill))
        tpeNotes.Visible = btnNotes.Pushed
        splHorizontal.Visible = btnNotes.Pushed
        mblnAllItem = Not btnActiveItem.Pushed
        btnAllItem.Pushed = mblnAllItem
    End Sub

    ''' <summary>
    ''' The first pass measures column widths (label, range, and result value with a floor of 8) and
    ''' gathers the distinct result date-times of the displayed groups. The second pass writes a
    ''' header of dates, then one padded line per group with each value placed in its date's column.
    ''' For example, with intWidthResult 8 each date column is 9 characters wide, so the third
    ''' column starts at character 19.
    ''' </summary>
    Private Sub DisplayTable()
        Dim dteDate As Date
        Dim intColumn As Integer
        Dim intWidthCode As Integer
        Dim intWidthRange As Integer
        Dim intWidthResult As Integer = 8
        Dim objDates As New Hashtable
        Dim intResult As Integer
        Dim objResult As Result
        Dim objLabItem As CdsDataSet.LabItem
        Dim strText As String
        Dim strRange As String
        Dim strResult As String
        Dim intIndex As Integer

        For intResult = 0 To mobjDisplayResults.Count - 1
            objResult = CType(mobjDisplayResults.GetByIndex(intResult), Result)
            If HeroApplication.IsLabCode Then
                intWidthCode = CInt(IIf(Len(objResult.Code & " - " & objResult.Description) > intWidthCode, Len(objResult.Code & " - " & objResult.Description), intWidthCode))
            Else
                intWidthCode = CInt(IIf(Len(objResult.Description) > intWidthCode, Len(objResult.Description), intWidthCode))
            End If
            intWidthRange = CInt(IIf(Len(objResult.ReferenceRange) > intWidthRange, Len(objResult.ReferenceRange), intWidthRange))
            For Each objLabItem In objResult.LabItems.Values
                intWidthResult = CInt(IIf(Len(objLabItem.ResultValue) > intWidthResult, Len(objLabItem.ResultValue), intWidthResult))
                ' Keyed by the full date-time; several times on one day collapse into one column
                ' when formatted to the sorted key below.
                If objDates.Item(objLabItem.ResultDate) Is Nothing Then objDates.Add(objLabItem.ResultDate, objLabItem.ResultDate)
            Next
        Next
        ' Adds 3 for " (" and ")" so the widest wrapped range fits.
        intWidthRange += Len(ResultReferenceRangePrefix) + Len(ResultReferenceRangeSuffix)

        mobjSortedDates = New SortedList
        ' Only the first date-time seen for a day is kept as the value; the list is ordered by the
        ' day text.
        For Each dteDate In objDates.Keys
            If Not mobjSortedDates.ContainsKey(Format(dteDate, DateFormatSorted)) Then mobjSortedDates.Add(Format(dteDate, DateFormatSorted), dteDate)
        Next

        ' The header starts with blanks as wide as the label plus the range plus one separating
        ' space.
        strText = "".PadRight(intWidthCode + intWidthRange + 1)
        ' Iterating Keys yields the sorted day text, which is converted back to Date for the loop
        ' variable.
        For Each dteDate In mobjSortedDates.Keys
            strText &= Format(dteDate, DateFormat).PadRight(intWidthResult + 1)
        Next
        strText &= ControlChars.NewLine & ControlChars.NewLine

        For intResult = 0 To mobjDisplayResults.Count - 1
            objResult = CType(mobjDisplayResults.GetByIndex(intResult), Result)

            strRange = ""
            ' Len of the trimmed range is used as a Boolean, so any non-zero length counts as
            ' present.
            If Len(Trim(objResult.ReferenceRange)) Then strRange = ResultReferenceRangePrefix & objResult.ReferenceRange & ResultReferenceRangeSuffix

            If HeroApplication.IsLabCode Then
                ' Mid truncates and PadRight fills, so each label is exactly intWidthCode
                ' characters and each range intWidthRange + 1.
                strText &= Mid(objResult.Code & " - " & objResult.Description, 1, intWidthCode).PadRight(intWidthCode) & Mid(strRange, 1, intWidthRange).PadRight(intWidthRange + 1)
            Else
                strText &= Mid(objResult.Description, 1, intWidthCode).PadRight(intWidthCode) & Mid(strRange, 1, intWidthRange).PadRight(intWidthRange + 1)
            End If

            ' A blank strip with one slot of intWidthResult + 1 characters per date column; values
            ' are spliced into it.
            strResult = "".PadRight((intWidthResult + 1) * mobjSortedDates.Count)
            For Each objLabItem In objResult.LabItems.Values
                intIndex = 0
                For Each dteDate In mobjSortedDates.Keys
                    ' Compares the item's day with the column day; the first matching column takes
                    ' the value and the scan stops.
                    If objLabItem.ResultDate.Date = dteDate Then
                        ' Keeps the text before slot intIndex, inserts the padded value, then
                        ' resumes after the slot. With intWidthResult 8 and intIndex 2, characters
                        ' 1 to 18 stay, the value fills 19 to 27 and the rest resumes at 28. A
                        ' later item on the same day overwrites an earlier one.
                        strResult = Mid(strResult, 1, (intWidthResult + 1) * intIndex) & objLabItem.ResultValue.PadRight(intWidthResult + 1) & Mid(strResult, (intWidthResult + 1) * (intIndex + 1) + 1)
                        Exit For
                    End If
                    intIndex += 1
                Next
            Next

            strText &= strResult & ControlChars.NewLine
        Next

        txtTable.Text = strText

        ' The graph reads mobjDisplayResults and mobjSortedDates, so it is repainted only after
        ' both are current.
        pnlGraphics.Invalidate()
    End Sub

    ''' <summary>
    ''' Rebuilds the groups from scratch. Each lab item that passes DisplayRow and has a result date
    ''' on or after the From picker is attached to the Result whose Key (description plus range) it
    ''' shares, and a new group is created the first time a Key is seen. The combo box is then
    ''' refilled and reset to Clear.
    ''' </summary>
    Private Sub InitTableAndGraph()
        Dim intIndex As Integer
        Dim intKey As Integer
        Dim objLab As CdsDataSet.Lab
        ' Index 2 of the lab-item child relations is used as the link to result types;
        ' ctlGrid_DataLoad reads the same index.
        Dim objLabItemToResultType As DataRelation = mobjDataSet.LabItems.ChildRelations(2)
        Dim objDataRelation As DataRelation
        Dim objResult As Result
        Dim objLabItem As CdsDataSet.LabItem
        Dim objResultType As CdsDataSet.ResultType
        Dim objCurrResult As Result

        mobjResults = New SortedList
        mobjDisplayResults = New SortedList

        ' Index 3 of the lab child relations leads to lab items, as in ctlGrid_DataLoad.
        objDataRelation = mobjDataSet.Labs.ChildRelations(3)
        For Each objLab In mobjDataSet.Labs
            For Each objLabItem In CType(objLab, DataRow).GetChildRows(objDataRelation)


                If DisplayRow(objLabItem) And objLabItem.ResultDate >= dtpBegDate.Value Then
                    objResult = Nothing
                    ' If an item has several result-type rows, only the last one builds the
                    ' Result; an item with none is skipped.
                    For Each objResultType In CType(objLabItem, DataRow).GetChildRows(objLabItemToResultType)
                        objResult = New Result(objResultType.Code, objResultType.Description, objLabItem.ReferenceRange)
                    Next

                    If Not objResult Is Nothing Then
                        objCurrResult = Nothing
                        ' A linear search by Key. Code is not part of the Key, so two result types
                        ' with the same description and range share one group.
                        For intIndex = 0 To mobjResults.Count - 1
                            objCurrResult = CType(mobjResults.GetByIndex(intIndex), Result)
                            If objResult.Key = objCurrResult.Key Then
                                Exit For
                            Else
                                objCurrResult = Nothing
                            End If
                        Next

                        If objCurrResult Is Nothing Then
                            mobjResults.Add(objResult.Key, objResult)
                            objCurrResult = objResult
                        End If

                        ' The running counter, shared by all groups, makes every LabItems key
                        ' unique when items share a day. Within one day the suffix compares as
                        ' text, so counter 10 sorts before counter 9.
                        intKey += 1
                        objCurrResult.LabItems.Add(Format(objLabItem.ResultDate, DateFormatSorted) & intKey, objLabItem)
                    End If

                End If
            Next
        Next

        ' Clear is always index 0 and All is always last, with one entry per group key between
        ' them.
        cboResult.Items.Clear()
        cboResult.Items.Add(ResultClear)
        For intIndex = 0 To mobjResults.Count - 1
            cboResult.Items.Add(CType(mobjResults.GetByIndex(intIndex), Result).Key)
        Next
        ' C0000013 Allow a compare of all pathology values in table and graph.
        cboResult.Items.Add(ResultAll)
        ' Items.Clear leaves no selection, so choosing index 0 raises SelectedIndexChanged with
        ' Clear, which empties the displayed set and redraws.
        cboResult.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Reads a numeric lower and upper bound from free-text range. Dashes become spaces, "..." is
    ''' dropped, a range containing BELOW gets a leading 0, and every character except digits, dots
    ''' and spaces is discarded; minus signs are therefore lost. decMin is the text before the first
    ''' space, and decMax is the next run of digits after it. For example, "3.5-5.0" becomes "3.5
    ''' 5.0", giving 3.5 and 5.0. A single number such as "&lt;5" leaves both at 0, which callers
    ''' reject because decMin is not below decMax.
    ''' </summary>
    Private Sub MinAndMax(ByVal strReferenceRange As String, ByRef decMin As Decimal, ByRef decMax As Decimal)
        Dim intIndex As Integer
        Dim strDigit As String
        Dim blnFound As Boolean
        Dim strRange As String

        decMin = 0
        decMax = 0
        strReferenceRange = UCase(Trim(strReferenceRange))

        strReferenceRange = Replace(strReferenceRange, "-", " ")
        strReferenceRange = Replace(strReferenceRange, "...", "")

        If InStr(strReferenceRange, "BELOW") > 0 Then
            strReferenceRange = "0 " & strReferenceRange
        End If

        For intIndex = 1 To Len(strReferenceRange)
            strDigit = Mid(strReferenceRange, intIndex, 1)
            If strDigit = "." Or strDigit = " " Or (strDigit >= "0" And strDigit <= "9") Then strRange &= strDigit
        Next
        strRange = Trim(strRange)

        For intIndex = 1 To Len(strRange)
            strDigit = Mid(strRange, intIndex, 1)
            If strDigit <> "." And (strDigit < "0" Or strDigit > "9") Then
                blnFound = True
                ' Prefixing "0" lets an empty prefix convert to 0; this branch runs again for each
                ' later space until the next digit is reached.
                decMin = CDec("0" & Mid(strRange, 1, intIndex - 1))
            ElseIf blnFound Then
                strRange = Mid(strRange, intIndex)
                ' Cuts at the next space so only the second number is read.
                If InStr(strRange, " ") > 0 Then strRange = Mid(strRange, 1, InStr(strRange, " ") - 1)
                decMax = CDec("0" & strRange)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Steps through a fixed palette after White: Red, Blue, Green, Yellow, Purple, PowderBlue,
    ''' Olive, Goldenrod. Goldenrod or any other colour gives Black, so from the ninth plotted group
    ''' on, every line is black.
    ''' </summary>
    Private Function NextColor(ByVal colValue As System.Drawing.Color) As System.Drawing.Color
        If colValue.Equals(Color.White) Then
            Return Color.Red
        ElseIf colValue.Equals(Color.Red) Then
            Return Color.Blue
        ElseIf colValue.Equals(Color.Blue) Then
            Return Color.Green
        ElseIf colValue.Equals(Color.Green) Then
            Return Color.Yellow
        ElseIf colValue.Equals(Color.Yellow) Then
            Return Color.Purple
        ElseIf colValue.Equals(Color.Purple) Then
            Return Color.PowderBlue
        ElseIf colValue.Equals(Color.PowderBlue) Then
            Return Color.Olive
        ElseIf colValue.Equals(Color.Olive) Then
            Return Color.Goldenrod
        Else
            Return Color.Black
        End If
    End Function

    ''' <summary>
    ''' Choosing a group name adds that group to the displayed set unless it is already there, so
    ''' choices accumulate. Clear, or any text that matches no group, empties the set, and All then
    ''' replaces it with every group. The table and graph are redrawn in every case.
    ''' </summary>
    Private Sub cboResult_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboResult.SelectedIndexChanged
        Dim intIndex As Integer
        Dim objResult As Result = Nothing
        Dim objResultSelected As Result

        For intIndex = 0 To mobjResults.Count - 1
            objResult = CType(mobjResults.GetByIndex(intIndex), Result)
            If cboResult.Text = objResult.Key Then
                Exit For
            Else
                objResult = Nothing
            End If
        Next

        If Not objResult Is Nothing Then
            objResultSelected = Nothing
            For intIndex = 0 To mobjDisplayResults.Count - 1
                objResultSelected = CType(mobjDisplayResults.GetByIndex(intIndex), Result)
                If objResult.Key = objResultSelected.Key Then
                    Exit For
                Else
                    objResultSelected = Nothing
                End If
            Next

            If objResultSelected Is Nothing Then mobjDisplayResults.Add(objResult.Key, objResult)
            ' C0000013 Allow a compare of all pathology values in table and graph.
        Else
            mobjDisplayResults.Clear()
            If cboResult.Text = ResultAll Then
                ' Clone makes a new list that holds the same Result objects, so later additions to
                ' the displayed set leave mobjResults unchanged.
                mobjDisplayResults = CType(mobjResults.Clone, SortedList)
            End If
        End If

        DisplayTable()
    End Sub

    ''' <summary>
    ''' Defers the regrouping by From date to the timer tick instead of rebuilding inline here.
    ''' </summary>
    Private Sub dtpBegDate_ValueChanged() Handles dtpBegDate.ValueChanged
        objTimer.Start()
    End Sub

    ''' <summary>
    ''' Draws only groups whose range parses with min below max. A first pass finds how far any
    ''' group's values reach beyond its range, measured in range widths from each bound with a floor
    ''' of 1, and this sets the pixel scale so every range and value fits. A second pass draws the
    ''' frame, the Max. and Min. lines, the dividers, the earliest and latest dates, each group's
    ''' points joined by dotted lines, and one legend line per group.
    ''' </summary>
    Private Sub pnlGraphics_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlGraphics.Paint
        Dim blnFound As Boolean
        Dim blnFirst As Boolean
        Dim decResultMax As New Decimal(1)
        Dim decResultMin As New Decimal(1)
        Dim decResultIndex As Decimal
        Dim decMax As Decimal
        Dim decMin As Decimal
        Dim decResult As Decimal
        Dim decResultMax2 As Decimal
        Dim decResultMin2 As Decimal
        Dim dteDate As Date
        Dim dteBegDate As Date
        Dim dteEndDate As Date
        Dim lngIntervals As Integer
        Dim intGraphLegendOffSet As Integer
        Dim intWidth As Integer
        Dim sbrText As SolidBrush
        Dim fntText As Font
        Dim objGraphics As Graphics
        Dim penData As Pen
        Dim intIndex As Integer
        Dim intMinPix As Integer
        Dim intMaxPix As Integer
        Dim intPrevX As Integer
        Dim intPrevY As Integer
        Dim intX As Integer
        Dim intY As Integer
        Dim intY2 As Integer
        Dim objResult As Result
        Dim objLabItem As CdsDataSet.LabItem

        ' Width follows the container less an inset. Height is fixed at 600, leaving room below
        ' the 300-pixel frame for the dates and the legend.
        pnlGraphics.Width = pnlGraph.Width - GraphicsInset
        pnlGraphics.Height = GraphicsHeight

        For intIndex = 0 To mobjDisplayResults.Count - 1
            objResult = CType(mobjDisplayResults.GetByIndex(intIndex), Result)
            MinAndMax(objResult.ReferenceRange, decMin, decMax)
            If decMin < decMax Then
                blnFirst = True
                For Each objLabItem In objResult.LabItems.Values
                    blnFound = True
                    decResult = 0
                    Try
                        ' The "0" prefix makes a blank read as 0; text that still fails to convert
                        ' is caught and is also plotted as 0.
                        decResult = CDec("0" & Trim(objLabItem.ResultValue))
                    Catch
                    End Try
                    If blnFirst Then
                        blnFirst = False
                        decResultMin2 = decResult
                        decResultMax2 = decResult
                    End If
                    If decResult < decResultMin2 Then decResultMin2 = decResult
                    If decResult > decResultMax2 Then decResultMax2 = decResult
                Next

                ' Set the results min and max.
                decResultMax = CDec(IIf((((decResultMax2 - decMin) / (decMax - decMin)) > decResultMax), (decResultMax2 - decMin) / (decMax - decMin), decResultMax))
                ' Both ratios only ever grow across groups. For example, range 3.5-5.0 (width 1.5)
                ' with values from 3.0 to 6.5 gives a max ratio of (6.5-3.5)/1.5 = 2 and a min
                ' ratio of (5.0-3.0)/1.5 ≈ 1.33.
                decResultMin = CDec(IIf((((decMax - decResultMin2) / (decMax - decMin)) > decResultMin), (decMax - decResultMin2) / (decMax - decMin), decResultMin))
            End If
        Next

        ' Pixels per range width: the 260 usable pixels are spread over the total reach in range
        ' widths. With the example ratios, that is 260 / 2.33 ≈ 111.4.
        decResultIndex = (GraphHeight - 2 * GraphBuffer) / ((decResultMax + decResultMin) - 1)

        ' Each line sits below the top by its ratio offset. In the example, the Max. line is at
        ' CInt(1 × 111.4) + 20 = 131 and the Min. line at CInt(2 × 111.4) + 20 = 243; drawing adds
        ' GraphInsetTop again, which matches the point formula.
        intMaxPix = CInt((decResultMax - 1) * decResultIndex) + GraphInsetTop
        intMinPix = CInt(decResultMax * decResultIndex) + GraphInsetTop

        ' blnFound is set only when some group with a usable range has at least one item;
        ' otherwise nothing is drawn.
        If blnFound Then

            objGraphics = e.Graphics
            penData = New Pen(Color.LightGray, 3)

            intWidth = pnlGraphics.Width - GraphInsetLeft - GraphInsetRight
            objGraphics.DrawRectangle(penData, GraphInsetLeft, GraphInsetTop, intWidth, GraphHeight)

            penData.Width = 2
            penData.DashStyle = Drawing2D.DashStyle.Dot

            objGraphics.DrawLine(penData, GraphInsetLeft, GraphInsetTop + intMaxPix, GraphInsetLeft + intWidth, GraphInsetTop + intMaxPix)
            objGraphics.DrawLine(penData, GraphInsetLeft, GraphInsetTop + intMinPix, GraphInsetLeft + intWidth, GraphInsetTop + intMinPix)

            penData.Width = 1
            For intIndex = 1 To GraphVerticalDivides - 1
                penData.DashStyle = CInt(IIf(intIndex = GraphVerticalDivideCenter, Drawing2D.DashStyle.Solid, Drawing2D.DashStyle.Dot))
                ' Nine evenly spaced dividers lie between the Max. and Min. lines, and the fifth
                ' is solid.
                intY = CInt(((intMinPix - intMaxPix) / GraphVerticalDivides) * intIndex)
                objGraphics.DrawLine(penData, GraphInsetLeft, GraphInsetTop + intMaxPix + intY, GraphInsetLeft + intWidth, GraphInsetTop + intMaxPix + intY)
            Next

            sbrText = New SolidBrush(Color.Black)
            fntText = New Font(FontFamily.GenericSansSerif, 3.5 * 2)

            objGraphics.DrawString("Max.", fntText, sbrText, GraphScaleInsetLeft, GraphInsetTop + intMaxPix - GraphScaleInsetTop)
            objGraphics.DrawString("Min.", fntText, sbrText, GraphScaleInsetLeft, GraphInsetTop + intMinPix - GraphScaleInsetTop)

            ' The date literal marks "not set". After the loop, dteEndDate holds the earliest
            ' column date and dteBegDate the latest.
            dteEndDate = #12/30/1899#
            dteBegDate = #12/30/1899#
            For Each dteDate In mobjSortedDates.Keys
                If dteDate <> #12/30/1899# And (dteDate < dteEndDate Or dteEndDate = #12/30/1899#) Then dteEndDate = dteDate
                If dteDate > dteBegDate Then dteBegDate = dteDate
            Next
            ' Day span of the x axis. It stays 1 when there is a single date, so the division
            ' below is never by zero.
            lngIntervals = 1

            If dteEndDate <> #12/30/1899# Then objGraphics.DrawString(Format(dteEndDate, DateFormat), fntText, sbrText, GraphInsetLeft - GraphDateInsetLeft, GraphInsetTop + GraphHeight + GraphDateInsetTop)

            If dteBegDate <> #12/30/1899# And dteBegDate <> dteEndDate Then
                objGraphics.DrawString(Format(dteBegDate, DateFormat), fntText, sbrText, GraphInsetLeft - GraphDateInsetRight + intWidth, GraphInsetTop + GraphHeight + GraphDateInsetTop)
                ' Only the earliest date is printed at the left and the latest at the right; other
                ' dates appear only as point labels.
                lngIntervals = dteBegDate.Subtract(dteEndDate).Days
            End If

            ' Starting from White makes NextColor give Red to the first plotted group.
            penData.Color = Color.White
            For intIndex = 0 To mobjDisplayResults.Count - 1
                objResult = CType(mobjDisplayResults.GetByIndex(intIndex), Result)
                MinAndMax(objResult.ReferenceRange, decMin, decMax)
                If decMin < decMax Then
                    penData.Color = NextColor(penData.Color)
                    penData.Width = 2

                    ' 0 marks that no previous point exists, so the first point gets no connecting
                    ' line; points follow LabItems key order, which is by day.
                    intPrevX = 0
                    For Each objLabItem In objResult.LabItems.Values
                        decResult = 0
                        Try
                            decResult = CDec("0" & Trim(objLabItem.ResultValue))
                        Catch
                        End Try

                        ' Scales the days since the earliest date to the frame width. With a
                        ' 30-day span, 500 pixels and an item 15 days in, x = 250 + 40 = 290.
                        intX = CInt(intWidth * objLabItem.ResultDate.Subtract(dteEndDate).Days / lngIntervals) + GraphInsetLeft
                        ' Maps the value linearly, so decMin lands on the Min. line and decMax on
                        ' the Max. line. With the example scale (243 and 131), 6.5 gives 243 -
                        ' CInt(112 × 2) + 20 = 39.
                        intY2 = intMinPix - CInt((intMinPix - intMaxPix) * ((decResult - decMin) / (decMax - decMin))) + GraphInsetTop

                        penData.DashStyle = Drawing2D.DashStyle.Dot
                        If intPrevX <> 0 Then objGraphics.DrawLine(penData, intPrevX, intPrevY, intX, intY2)

                        penData.DashStyle = Drawing2D.DashStyle.Solid
                        objGraphics.DrawEllipse(penData, intX - GraphCircleRadius, intY2 - GraphCircleRadius, GraphCircleRadius * 2, GraphCircleRadius * 2)
                        If mobjDisplayResults.Count <= GraphDetailMaxCnt Then
                            objGraphics.DrawString(CStr(decResult), fntText, sbrText, intX - 4 * GraphCircleRadius, intY2 - GraphCircleRadius + GraphScaleInsetTop)
                            objGraphics.DrawString(Format(objLabItem.ResultDate, DateFormat), fntText, sbrText, intX - 19, intY2 + GraphCircleRadius + GraphScaleInsetTop + GraphDateInsetTop)
                        End If
                        intPrevX = intX
                        intPrevY = intY2
                    Next

                    intX = GraphInsetLeft + GraphLegendOffSetLeft
                    ' Each legend entry sits 15 pixels below the previous one, under the date
                    ' labels.
                    intY = GraphInsetTop + GraphHeight + GraphLegendOffSetTop + (intGraphLegendOffSet * GraphlegendSpace)

                    penData.DashStyle = Drawing2D.DashStyle.Dot
                    objGraphics.DrawLine(penData, intX, intY, intX + GraphLegendLineWidth, intY)
                    If HeroApplication.IsLabCode Then
                        objGraphics.DrawString(objResult.Code & " - " & objResult.Description & ResultReferenceRangePrefix & objResult.ReferenceRange & ResultReferenceRangeSuffix, fntText, sbrText, intX + GraphLegendLineWidth + GraphLegendTextOffSetLeft, intY - GraphLegendTextOffSetTop)
                    Else
                        objGraphics.DrawString(objResult.Description & ResultReferenceRangePrefix & objResult.ReferenceRange & ResultReferenceRangeSuffix, fntText, sbrText, intX + GraphLegendLineWidth + GraphLegendTextOffSetLeft, intY - GraphLegendTextOffSetTop)
                    End If

                    intGraphLegendOffSet += 1
                End If
            Next

            ' The pen, brush and font created here are disposed; e.Graphics is left to the paint
            ' event.
            penData.Dispose()
            sbrText.Dispose()
            fntText.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' The list view brings the grid back and lets AdjustDisplay decide whether the splitter and
    ''' notes show. The result choice and From date affect only the table and graph, so they are
    ''' disabled here.
    ''' </summary>
    Private Sub radList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radList.Click
        splHorizontal.Visible = True
        ctlGrid.Visible = True
        AdjustDisplay()
        txtTable.Visible = False
        pnlGraph.Visible = False

        cboResult.Enabled = False
        lblFrom.Enabled = False
        dtpBegDate.Enabled = False
    End Sub

    ''' <summary>
    ''' The table view hides the grid and notes and enables the result choice and From date, which
    ''' feed InitTableAndGraph.
    ''' </summary>
    Private Sub radTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radTable.Click
        splHorizontal.Visible = False
        ctlGrid.Visible = False
        tpeNotes.Visible = False
        txtTable.Visible = True
        pnlGraph.Visible = False

        cboResult.Enabled = True
        lblFrom.Enabled = True
        dtpBegDate.Enabled = True
    End Sub

    ''' <summary>
    ''' Same as the table view, but it shows the graph panel, whose Paint draws from the current
    ''' displayed set.
    ''' </summary>
    Private Sub radGraph_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radGraph.Click
        splHorizontal.Visible = False
        ctlGrid.Visible = False
        tpeNotes.Visible = False
        txtTable.Visible = False
        pnlGraph.Visible = True

        cboResult.Enabled = True
        lblFrom.Enabled = True
        dtpBegDate.Enabled = True
    End Sub

    ''' <summary>
    ''' Saves the grid height that PatientLab_Load restores.
    ''' </summary>
    Private Sub splHorizontal_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splHorizontal.SplitterMoved
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            objKey.SetValue("GridHeight", ctlGrid.Height)
        End Using
    End Sub

    ''' <summary>
    ''' Adds 22 columns in ColumnIndex order; the Provider column is filled through the Role index.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.DateTime, "Req. Date", Nothing, 0, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Req. #", Nothing, 60, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Lab/Loc.", Nothing, 60, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Boolean, "E", "Edited", 0, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Boolean, "F", "Final", 0, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Group", Nothing, 90, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.DateTime, "Test Date", Nothing, 0, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Test Code", Nothing, 60, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Test Description", Nothing, 90, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.DateTime, "Date", "Result Date", 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Boolean, "N", "Note Indicator", 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Code", "Result Code", 60, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Result", "Result Description", 150, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Value", Nothing, 50, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Units", Nothing, 70, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Ref. Range", Nothing, 90, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Ab.", "Abnormal Code", 30, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Abnormal", "Abnormal Description", 50, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "S", "Status Code", 15, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Status", "Status Description", 90, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Provider", Nothing, 50, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Notes", Nothing, 50, 0, False, True, False, False, False, Nothing))
    End Sub

    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Me.Name
    End Sub

    ''' <summary>
    ''' Writes one grid row for each lab item that passes DisplayRow, walking labs and then their
    ''' items, so rows are grouped by lab. Lab-level values repeat on each of the lab's item rows.
    ''' Where a child relation yields several rows, the last one's values stay in the cell.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intRow As Integer
        Dim objLabToLabLocation As DataRelation = mobjDataSet.Labs.ChildRelations(2)
        Dim objLabToProvider As DataRelation = mobjDataSet.Labs.ChildRelations(1)
        Dim objLabToLabItem As DataRelation = mobjDataSet.Labs.ChildRelations(3)
        Dim objLabItemToGroup As DataRelation = mobjDataSet.LabItems.ChildRelations(0)
        Dim objLabItemToTestType As DataRelation = mobjDataSet.LabItems.ChildRelations(1)
        Dim objLabItemToResultType As DataRelation = mobjDataSet.LabItems.ChildRelations(2)
        Dim objLabItemToAbnormalFlag As DataRelation = mobjDataSet.LabItems.ChildRelations(3)
        Dim objLabItemToStatus As DataRelation = mobjDataSet.LabItems.ChildRelations(4)
        Dim fntText As New Font("Lucida Console", 10 - 1)
        Dim strColor As String
        Dim blnAbnormal As Boolean
        Dim blnActive As Boolean
        Dim objAbnormalFlag As CdsDataSet.AbnormalFlag
        Dim objGroup As CdsDataSet.Group
        Dim objLab As CdsDataSet.Lab
        Dim objLabItem As CdsDataSet.LabItem
        Dim objLabLocation As CdsDataSet.LabLocation
        Dim objLabRoleName As CdsDataSet.LabRoleName
        Dim objLabStatus As CdsDataSet.LabStatus
        Dim objResultType As CdsDataSet.ResultType
        Dim rtb As RichTextBox
        Dim objTestType As CdsDataSet.TestType
        Dim strNotes As String

        For Each objLab In mobjDataSet.Labs
            For Each objLabItem In CType(objLab, DataRow).GetChildRows(objLabToLabItem)
                If DisplayRow(objLabItem) Then
                    blnAbnormal = False
                    For Each objAbnormalFlag In CType(objLabItem, DataRow).GetChildRows(objLabItemToAbnormalFlag)
                        blnAbnormal = True
                    Next
                    ' The colour key combines abnormal (any abnormal-flag child row) with the
                    ' item's own Active flag, ignoring all-items mode.
                    blnActive = DisplayRow(objLabItem, False)
                    If blnAbnormal Then
                        strColor = CStr(IIf(blnActive, "LAB-ABNOR-ACT", "LAB-ABNOR-INACT"))
                    Else
                        strColor = CStr(IIf(blnActive, "LAB-NORM-ACT", "LAB-NORM-INACT"))
                    End If
                    ' Registers the colour under an Internal$ name before the row is repainted.
                    ctlGrid.Color("Internal$" & strColor, HeroApplication.Color(strColor, True))

                    ctlGrid(intRow, ColumnIndex.LabDate) = objLab.LabDate
                    ctlGrid(intRow, ColumnIndex.RequistionNo) = objLab.RequistionNo
                    ctlGrid(intRow, ColumnIndex.Edited) = objLab.Edited
                    ctlGrid(intRow, ColumnIndex.Final) = objLab.Final

                    For Each objLabRoleName In CType(objLab, DataRow).GetChildRows(objLabToProvider)
                        ctlGrid(intRow, ColumnIndex.Role) = objLabRoleName.LastName & ", " & objLabRoleName.FirstName
                    Next

                    For Each objLabLocation In CType(objLab, DataRow).GetChildRows(objLabToLabLocation)
                        ctlGrid(intRow, ColumnIndex.LabLocation) = objLabLocation.Code
                    Next

                    ctlGrid(intRow, ColumnIndex.TestDate) = objLabItem.TestDate
                    ctlGrid(intRow, ColumnIndex.ResultDate) = objLabItem.ResultDate
                    ctlGrid(intRow, ColumnIndex.ResultValue) = objLabItem.ResultValue
                    ctlGrid(intRow, ColumnIndex.Units) = objLabItem.Units
                    ctlGrid(intRow, ColumnIndex.ReferenceRange) = objLabItem.ReferenceRange
                    ' The indicator reflects only the item's own notes, not the lab notes merged
                    ' into the Notes cell below.
                    ctlGrid(intRow, ColumnIndex.NoteIndicator) = Len(Trim(objLabItem.Notes)) <> 0

                    ' A hidden RichTextBox builds the RTF for the Notes cell: lab notes, then a
                    ' line of 15 spaces and 50 "=" characters, then the item notes. It is disposed
                    ' once its Rtf text has been taken.
                    rtb = New RichTextBox
                    rtb.Visible = False

                    strNotes = objLab.Notes
                    If Len(strNotes) Then
                        TemplateEditor.PasteData(rtb, strNotes, False, Nothing)
                        TemplateEditor.PasteData(rtb, ControlChars.NewLine & "".PadRight(GraphlegendSpace) & "".PadRight(50, "="c) & ControlChars.NewLine, False, fntText)
                    End If

                    If Len(objLabItem.Notes) Then
                        TemplateEditor.PasteData(rtb, objLabItem.Notes, False, fntText)
                    End If

                    ctlGrid(intRow, ColumnIndex.Notes) = rtb.Rtf
                    rtb.Dispose()

                    For Each objGroup In CType(objLabItem, DataRow).GetChildRows(objLabItemToGroup)
                        ctlGrid(intRow, ColumnIndex.Group) = objGroup.Description
                    Next

                    For Each objTestType In CType(objLabItem, DataRow).GetChildRows(objLabItemToTestType)
                        ctlGrid(intRow, ColumnIndex.TestTypeCode) = objTestType.Code
                        ctlGrid(intRow, ColumnIndex.TestTypeDescription) = objTestType.Description
                    Next

                    For Each objResultType In CType(objLabItem, DataRow).GetChildRows(objLabItemToResultType)
                        ctlGrid(intRow, ColumnIndex.ResultTypeCode) = objResultType.Code
                        ctlGrid(intRow, ColumnIndex.ResultTypeDescription) = objResultType.Description
                    Next

                    For Each objAbnormalFlag In CType(objLabItem, DataRow).GetChildRows(objLabItemToAbnormalFlag)
                        ctlGrid(intRow, ColumnIndex.AbnormalFlagCode) = objAbnormalFlag.Code
                        ctlGrid(intRow, ColumnIndex.AbnormalFlagDescription) = objAbnormalFlag.Description
                    Next

                    For Each objLabStatus In CType(objLabItem, DataRow).GetChildRows(objLabItemToStatus)
                        ctlGrid(intRow, ColumnIndex.StatusCode) = objLabStatus.Code
                        ctlGrid(intRow, ColumnIndex.StatusDescription) = objLabStatus.Description
                    Next
                    ctlGrid.RePaintRow(intRow)

                    intRow += 1
                End If
            Next
        Next

        ' Loads the first row's notes into the notes pane.
        ctlGrid_RowChange(0)
    End Sub

    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        ' With GridVersion 1004, the grid stores its layout under the form name followed by 1004.
        strRegistryKey = Me.Name & GridVersion
    End Sub

    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        ' A reload request from the grid goes through the DataSet setter, which refetches only if
        ' data is loaded.
        CType(Me, HEROClass._Interface.IData).DataSet = Nothing
    End Sub

    Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange
        ' Shows the selected row's RTF notes in the read-only notes pane.
        tpeNotes.Data = CStr(ctlGrid(intRow, ColumnIndex.Notes))
    End Sub

    Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData
        ' Answers the grid's SortData request with the NoteIndicator column index.
        intSortData = ColumnIndex.NoteIndicator
    End Sub

    ''' <summary>
    ''' Get returns Nothing. Any assignment, whatever its value, discards loaded data and refetches
    ''' through Activate with operation 20. When nothing is loaded it does nothing, so a form that
    ''' was never activated is not fetched.
    ''' </summary>
    Private Property DataSet() As System.Data.DataSet Implements HEROClass._Interface.IData.DataSet
        Get

        End Get
        Set(ByVal Value As System.Data.DataSet)
            If Not mobjDataSet Is Nothing Then
                mobjDataSet = Nothing
                Activate(20)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Empties the grid and notes and drops the data set, so the next Activate fetches again.
    ''' </summary>
    Private Sub Clear() Implements HEROClass._Interface.IData.Clear
        mobjDataSet = Nothing
        tpeNotes.Data = Nothing
        ctlGrid.LoadData(0)
    End Sub

    Private Sub LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HEROClass._Interface.IData.LoadDataSet
    End Sub

    ''' <summary>
    ''' Stops first, so each Start gives one rebuild; if the data was cleared in the meantime, the
    ''' tick does nothing. InitTableAndGraph resets the combo to Clear, so the table is redrawn with
    ''' an empty selection.
    ''' </summary>
    Private Sub objTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles objTimer.Tick
        objTimer.Stop()
        If mobjDataSet Is Nothing Then Exit Sub
        InitTableAndGraph()
        DisplayTable()
    End Sub

#End Region

#Region "Private Classes"
    ''' <summary>
    ''' Groups the lab items that share a result description and reference range; Code is kept for
    ''' display only.
    ''' </summary>
    Private Class Result

#Region "Variables"
        Public Code As String
        Public Description As String
        Public ReferenceRange As String
        ''' <summary>
        ''' Items keyed by DateFormatSorted text plus a counter, so iteration follows the result
        ''' day.
        ''' </summary>
        Public LabItems As System.Collections.SortedList
#End Region

#Region "Properties"
        ''' <summary>
        ''' Description alone when the range is blank, otherwise Description followed by " (range)";
        ''' the combo box shows and matches on this same text.
        ''' </summary>
        Public ReadOnly Property Key() As String
            Get
                Dim strRange As String = ""

                If Len(Trim(ReferenceRange)) Then strRange = ResultReferenceRangePrefix & ReferenceRange & ResultReferenceRangeSuffix
                Return Description & strRange
            End Get
        End Property
#End Region

#Region "Functions"
        Public Sub New(ByVal strCode As String, ByVal strDescription As String, ByVal strReferenceRange As String)
            Code = strCode
            Description = strDescription
            ReferenceRange = strReferenceRange
            LabItems = New SortedList
        End Sub
#End Region

    End Class
#End Region


End Class
