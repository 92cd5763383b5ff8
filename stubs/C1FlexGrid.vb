' Stand-in for ComponentOne's C1.Win.C1FlexGrid grid, which no registry serves: a small unbound grid
' drawn by WinForms' DataGridView in virtual mode. Grid row 0 is the fixed header row; the cells,
' their styles and each row's UserData are held here, the in-cell editor is a TextBox or, for date
' columns, a DateTimePicker. Only the members and events that PelreNex's Grid uses.
Namespace C1.Win.C1FlexGrid

    Public Enum AllowDraggingEnum
        None
        Columns
        Both
    End Enum

    Public Enum AllowResizingEnum
        None
        Columns
    End Enum

    Public Enum AllowSortingEnum
        None
        SingleColumn
    End Enum

    Public Enum ClearFlags
        Content
    End Enum

    Public Enum FocusRectEnum
        Solid
    End Enum

    Public Enum KeyActionEnum
        None
        MoveAcross
    End Enum

    Public Enum SelectionModeEnum
        Cell
    End Enum

    Public Enum ShowButtonsEnum
        Never
    End Enum

    ''' <summary>
    ''' UseColSort sorts by the column's own Sort flag.
    ''' </summary>
    Public Enum SortFlags
        None
        Ascending
        Descending
        UseColSort
    End Enum

    Public Enum TextAlignEnum
        General
        RightCenter
    End Enum

    ''' <summary>
    ''' Raised text is drawn bold.
    ''' </summary>
    Public Enum TextEffectEnum
        Flat
        Raised
    End Enum

    Public Class CellStyle
        Public Name As String
        Public BackColor As Color = Color.Empty
        Public ForeColor As Color = Color.Empty
        Public TextEffect As TextEffectEnum
    End Class

    ''' <summary>
    ''' Built from the designer's definition text: tab-separated entries such as
    ''' "Fixed{BackColor:Control;ForeColor:ControlText;}". Item returns Nothing for an unknown name.
    ''' </summary>
    Public Class CellStyleCollection
        Private mobjStyles As New Hashtable

        Public Sub New(ByVal strDefinition As String)
            Dim strEntry As String
            For Each strEntry In Split(strDefinition, ControlChars.Tab)
                Dim intBrace As Integer = InStr(strEntry, "{")
                If intBrace > 1 Then
                    Dim objCellStyle As CellStyle = Add(Left(strEntry, intBrace - 1))
                    Dim strElement As String
                    For Each strElement In Split(Mid(strEntry, intBrace + 1).TrimEnd("}"c), ";")
                        Dim strParts() As String = Split(strElement, ":")
                        ' Only the BackColor and ForeColor elements are read, and any other
                        ' element of an entry, such as a font, alignment or border, is dropped;
                        ' C1FlexGrid keeps every element of a style definition.
                        If strParts(0) = "BackColor" Then objCellStyle.BackColor = Color.FromName(strParts(1))
                        If strParts(0) = "ForeColor" Then objCellStyle.ForeColor = Color.FromName(strParts(1))
                    Next
                End If
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal strName As String) As CellStyle
            Get
                Return CType(mobjStyles(strName), CellStyle)
            End Get
        End Property

        ''' <summary>
        ''' The new style copies objBasedOn's settings when one is given.
        ''' </summary>
        Public Function Add(ByVal strName As String, Optional ByVal objBasedOn As CellStyle = Nothing) As CellStyle
            Dim objCellStyle As New CellStyle
            objCellStyle.Name = strName
            If Not objBasedOn Is Nothing Then
                objCellStyle.BackColor = objBasedOn.BackColor
                objCellStyle.ForeColor = objBasedOn.ForeColor
                objCellStyle.TextEffect = objBasedOn.TextEffect
            End If
            mobjStyles(strName) = objCellStyle
            Return objCellStyle
        End Function
    End Class

    ''' <summary>
    ''' One grid column over a DataGridView column. Sort only marks the column (and its header
    ''' glyph); C1FlexGrid.Sort does the sorting.
    ''' </summary>
    Public Class Column
        Friend mobjColumn As New DataGridViewTextBoxColumn
        Friend mintWidth As Integer = mobjColumn.Width
        Private mintSort As SortFlags
        Private mstrFormat As String
        Private mblnAllowResizing As Boolean = True
        Public UserData As Object
        Public DataType As Type
        Public AllowEditing As Boolean = True
        Public AllowSorting As Boolean = True
        Friend mobjColumns As ArrayList

        ''' <summary>
        ''' The column's place in the grid's columns, in display order.
        ''' </summary>
        Public ReadOnly Property Index() As Integer
            Get
                Return mobjColumns.IndexOf(Me)
            End Get
        End Property

        Friend Sub New()
            mobjColumn.SortMode = DataGridViewColumnSortMode.Programmatic
        End Sub

        Public Property Name() As String
            Get
                Return mobjColumn.Name
            End Get
            Set(ByVal Value As String)
                mobjColumn.Name = Value
            End Set
        End Property

        Public Property Caption() As String
            Get
                Return mobjColumn.HeaderText
            End Get
            Set(ByVal Value As String)
                mobjColumn.HeaderText = Value
            End Set
        End Property

        ''' <summary>
        ''' A width of 0 or less keeps the default width.
        ''' </summary>
        Public Property Width() As Integer
            Get
                Return mobjColumn.Width
            End Get
            Set(ByVal Value As Integer)
                If Value > 0 Then mintWidth = Math.Max(Value, mobjColumn.MinimumWidth)
                mobjColumn.Width = mintWidth
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return mobjColumn.Visible
            End Get
            Set(ByVal Value As Boolean)
                mobjColumn.Visible = Value
            End Set
        End Property

        ''' <summary>
        ''' True until set; the grid's AllowResizing must allow it too.
        ''' </summary>
        Public Property AllowResizing() As Boolean
            Get
                Return mblnAllowResizing
            End Get
            Set(ByVal Value As Boolean)
                mblnAllowResizing = Value
                ' Setting True again does not make the column resizable once more, while in
                ' C1FlexGrid the flag can be turned back on.
                If Not Value Then mobjColumn.Resizable = DataGridViewTriState.False
            End Set
        End Property

        Public Property TextAlign() As TextAlignEnum
            Get
                Return CType(IIf(mobjColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight, TextAlignEnum.RightCenter, TextAlignEnum.General), TextAlignEnum)
            End Get
            Set(ByVal Value As TextAlignEnum)
                ' Any value other than RightCenter leaves the alignment as it was, so a column set
                ' to RightCenter cannot be set back to General; C1FlexGrid applies every
                ' TextAlignEnum value.
                If Value = TextAlignEnum.RightCenter Then mobjColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End Set
        End Property

        ''' <summary>
        ''' A .NET format string, or for Boolean columns "true text;false text".
        ''' </summary>
        Public Property Format() As String
            Get
                Return mstrFormat
            End Get
            Set(ByVal Value As String)
                mstrFormat = Value
            End Set
        End Property

        Public Property Sort() As SortFlags
            Get
                Return mintSort
            End Get
            Set(ByVal Value As SortFlags)
                mintSort = Value
                mobjColumn.HeaderCell.SortGlyphDirection = CType(IIf(Value = SortFlags.Ascending, SortOrder.Ascending, _
                                                           IIf(Value = SortFlags.Descending, SortOrder.Descending, SortOrder.None)), SortOrder)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Columns in display order; Cols(i) is the column shown at position i, Cols("name") finds one
    ''' by Name. Fixed freezes that many leading columns.
    ''' </summary>
    Public Class ColumnCollection
        Implements IEnumerable
        Private mobjGrid As C1FlexGrid
        Friend mobjColumns As New ArrayList

        Friend Sub New(ByVal objGrid As C1FlexGrid)
            mobjGrid = objGrid
        End Sub

        Default Public ReadOnly Property Item(ByVal intCol As Integer) As Column
            Get
                Return CType(mobjColumns(intCol), Column)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal strName As String) As Column
            Get
                Return CType(mobjColumns(IndexOf(strName)), Column)
            End Get
        End Property

        Friend Function IndexOf(ByVal strName As String) As Integer
            Dim intCol As Integer
            For intCol = 0 To mobjColumns.Count - 1
                If Item(intCol).Name = strName Then Return intCol
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Only 0 is taken: it drops every column and the rows' cells.
        ''' </summary>
        Public Property Count() As Integer
            Get
                Return mobjColumns.Count
            End Get
            Set(ByVal Value As Integer)
                ' Any count other than 0 adds or removes nothing, while C1FlexGrid's Cols.Count
                ' adds or removes columns to reach the value.
                If Value = 0 Then mobjGrid.RemoveColumns()
            End Set
        End Property

        ''' <summary>
        ''' Write-only here, and it only freezes columns; in C1FlexGrid, Cols.Fixed can also be
        ''' read, and fixed columns act as header columns drawn in the Fixed style.
        ''' </summary>
        Public WriteOnly Property Fixed() As Integer
            Set(ByVal Value As Integer)
                Dim intCol As Integer
                For intCol = 0 To mobjColumns.Count - 1
                    Item(intCol).mobjColumn.Frozen = intCol < Value
                Next
            End Set
        End Property

        Public Function Add() As Column
            Dim objColumn As New Column
            objColumn.mobjColumns = mobjColumns
            mobjColumns.Add(objColumn)
            mobjGrid.AddColumn(objColumn)
            Return objColumn
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mobjColumns.GetEnumerator
        End Function
    End Class

    ''' <summary>
    ''' One grid row: its cells and cell styles by DataGridView column index, and UserData.
    ''' </summary>
    Public Class Row
        Public UserData As Object
        Friend Values As New Hashtable
        Friend Styles As New Hashtable
    End Class

    Public Class RowCollection
        Private mobjGrid As C1FlexGrid
        Friend mobjRows As New ArrayList

        Friend Sub New(ByVal objGrid As C1FlexGrid)
            mobjGrid = objGrid
            mobjRows.Add(New Row)
        End Sub

        Default Public ReadOnly Property Item(ByVal intRow As Integer) As Row
            Get
                Return CType(mobjRows(intRow), Row)
            End Get
        End Property

        ''' <summary>
        ''' Counts the header row. Growing adds empty rows at the bottom, shrinking drops rows there.
        ''' </summary>
        Public Property Count() As Integer
            Get
                Return mobjRows.Count
            End Get
            Set(ByVal Value As Integer)
                Value = Math.Max(Value, 1)
                If Value < mobjRows.Count Then mobjRows.RemoveRange(Value, mobjRows.Count - Value)
                While mobjRows.Count < Value
                    mobjRows.Add(New Row)
                End While
                mobjGrid.RowsChanged()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A single cell's row, as the RowColChange events report it.
    ''' </summary>
    Public Class CellRange
        ''' <summary>
        ''' Only BottomRow is kept, while C1FlexGrid's CellRange also carries the top row and the
        ''' columns (r1, c1, r2, c2).
        ''' </summary>
        Public ReadOnly BottomRow As Integer

        Friend Sub New(ByVal intRow As Integer)
            BottomRow = intRow
        End Sub
    End Class

    Public Class RangeEventArgs
        Inherits EventArgs
        Public ReadOnly OldRange, NewRange As CellRange
        Public Cancel As Boolean

        Friend Sub New(ByVal intOldRow As Integer, ByVal intNewRow As Integer)
            OldRange = New CellRange(intOldRow)
            NewRange = New CellRange(intNewRow)
        End Sub
    End Class

    Public Class RowColEventArgs
        Inherits EventArgs
        Public ReadOnly Row, Col As Integer
        Public Cancel As Boolean

        Friend Sub New(ByVal intRow As Integer, ByVal intCol As Integer)
            Row = intRow
            Col = intCol
        End Sub
    End Class

    Public Class KeyPressEditEventArgs
        Inherits KeyPressEventArgs
        Public ReadOnly Row, Col As Integer

        Friend Sub New(ByVal intRow As Integer, ByVal intCol As Integer, ByVal chrKey As Char)
            MyBase.New(chrKey)
            Row = intRow
            Col = intCol
        End Sub
    End Class

    ''' <summary>
    ''' This class carries no members, so BeforeSort cannot be cancelled and neither sort event says
    ''' which column or order was used, unlike C1FlexGrid's SortColEventArgs with its Col, Order and
    ''' Cancel.
    ''' </summary>
    Public Class SortColEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' Empty here, so AfterDragColumn does not say which column moved, while C1FlexGrid's
    ''' DragRowColEventArgs gives it.
    ''' </summary>
    Public Class DragRowColEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' Row and Col are the cursor cell (Row 0 is the header, Col -1 none). Moves by the user or
    ''' by code raise BeforeRowColChange, which may cancel them, and AfterRowColChange. Editing
    ''' starts on a typed character, a click on the cursor cell or StartEditing, raises StartEdit
    ''' (cancellable), SetupEditor, ChangeEdit and KeyPressEdit while typing, and AfterEdit once
    ''' the value is written back by Enter, a move, leaving or FinishEditing. Escape puts back the
    ''' value the cell had.
    ''' </summary>
    Public Class C1FlexGrid
        Inherits DataGridView

        Public Event AfterDragColumn(ByVal sender As Object, ByVal e As DragRowColEventArgs)
        Public Event AfterEdit(ByVal sender As Object, ByVal e As RowColEventArgs)
        Public Event AfterResizeColumn(ByVal sender As Object, ByVal e As RowColEventArgs)
        Public Event AfterRowColChange(ByVal sender As Object, ByVal e As RangeEventArgs)
        Public Event AfterScroll(ByVal sender As Object, ByVal e As RangeEventArgs)
        Public Event AfterSort(ByVal sender As Object, ByVal e As SortColEventArgs)
        Public Event BeforeRowColChange(ByVal sender As Object, ByVal e As RangeEventArgs)
        Public Event BeforeSort(ByVal sender As Object, ByVal e As SortColEventArgs)
        Public Event ChangeEdit(ByVal sender As Object, ByVal e As EventArgs)
        Public Event KeyPressEdit(ByVal sender As Object, ByVal e As KeyPressEditEventArgs)
        Public Event SetupEditor(ByVal sender As Object, ByVal e As RowColEventArgs)
        Public Event StartEdit(ByVal sender As Object, ByVal e As RowColEventArgs)

        Public AllowEditing As Boolean = True
        Public AllowSorting As AllowSortingEnum
        ''' <summary>
        ''' AutoResize, ColumnInfo, FocusRect, KeyActionEnter, KeyActionTab and ShowButtons are kept
        ''' but never read, so setting them changes nothing. In C1FlexGrid, KeyActionEnter and
        ''' KeyActionTab move the cursor on those keys, and AutoResize sizes columns to their data.
        ''' </summary>
        Public AutoResize As Boolean
        Public ColumnInfo As String
        Public FocusRect As FocusRectEnum
        Public KeyActionEnter As KeyActionEnum
        Public KeyActionTab As KeyActionEnum
        Public ShowButtons As ShowButtonsEnum

        Private mobjCols As ColumnCollection
        Private mobjRows As RowCollection
        Private mobjStyles As CellStyleCollection
        Private mintRow As Integer = 1
        Private mintCol As Integer
        Private mblnMoving, mblnUserInput, mblnRedraw, mblnChanging, mblnEditChanging, mblnResized, mblnDragged, mblnExtending As Boolean
        Private mobjEditor As Control
        Private mintEditRow, mintEditCol As Integer
        Private mobjEditValue As Object
        Private mobjBold As Font
        Private mobjExtended As Column

        Public Sub New()
            mobjCols = New ColumnCollection(Me)
            mobjRows = New RowCollection(Me)
            VirtualMode = True
            [ReadOnly] = True
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            AllowUserToResizeRows = False
            MultiSelect = False
            RowHeadersVisible = False
            StandardTab = False
            mblnRedraw = True
        End Sub

#Region " Layout "
        Public ReadOnly Property Cols() As ColumnCollection
            Get
                Return mobjCols
            End Get
        End Property

        Public Shadows ReadOnly Property Rows() As RowCollection
            Get
                Return mobjRows
            End Get
        End Property

        ''' <summary>
        ''' Applies Normal, Fixed and Focus colours to the cells, the header and the cursor cell.
        ''' </summary>
        Public Property Styles() As CellStyleCollection
            Get
                Return mobjStyles
            End Get
            Set(ByVal Value As CellStyleCollection)
                mobjStyles = Value
                ' Only the Normal, Fixed and Focus styles change the grid's look. Other styles
                ' that C1FlexGrid draws with, such as Alternate or Highlight, stay in the
                ' collection but are never applied.
                If Not Value("Normal") Is Nothing Then ApplyStyle(DefaultCellStyle, Value("Normal"), False)
                If Not Value("Fixed") Is Nothing Then
                    EnableHeadersVisualStyles = False
                    ApplyStyle(ColumnHeadersDefaultCellStyle, Value("Fixed"), False)
                End If
                If Not Value("Focus") Is Nothing Then ApplyStyle(DefaultCellStyle, Value("Focus"), True)
            End Set
        End Property

        Private Sub ApplyStyle(ByVal objTarget As DataGridViewCellStyle, ByVal objCellStyle As CellStyle, ByVal blnSelection As Boolean)
            If blnSelection Then
                If Not objCellStyle.BackColor.IsEmpty Then objTarget.SelectionBackColor = objCellStyle.BackColor
                If Not objCellStyle.ForeColor.IsEmpty Then objTarget.SelectionForeColor = objCellStyle.ForeColor
            Else
                If Not objCellStyle.BackColor.IsEmpty Then objTarget.BackColor = objCellStyle.BackColor
                If Not objCellStyle.ForeColor.IsEmpty Then objTarget.ForeColor = objCellStyle.ForeColor
            End If
        End Sub

        Public Shadows WriteOnly Property SelectionMode() As SelectionModeEnum
            Set(ByVal Value As SelectionModeEnum)
                ' The value is ignored and the DataGridView always selects single cells; the
                ' property is also write-only here, while C1FlexGrid honours each
                ' SelectionModeEnum value.
                MyBase.SelectionMode = DataGridViewSelectionMode.CellSelect
            End Set
        End Property

        Public Property AllowDragging() As AllowDraggingEnum
            Get
                ' A grid set to Both reads back as Columns, and rows are never dragged, while
                ' C1FlexGrid returns Both and lets rows be dragged too.
                Return CType(IIf(AllowUserToOrderColumns, AllowDraggingEnum.Columns, AllowDraggingEnum.None), AllowDraggingEnum)
            End Get
            Set(ByVal Value As AllowDraggingEnum)
                AllowUserToOrderColumns = Value <> AllowDraggingEnum.None
            End Set
        End Property

        Public Property AllowResizing() As AllowResizingEnum
            Get
                Return CType(IIf(AllowUserToResizeColumns, AllowResizingEnum.Columns, AllowResizingEnum.None), AllowResizingEnum)
            End Get
            Set(ByVal Value As AllowResizingEnum)
                AllowUserToResizeColumns = Value = AllowResizingEnum.Columns
            End Set
        End Property

        ''' <summary>
        ''' The last visible column is widened to fill the width that the others leave.
        ''' </summary>
        Public Property ExtendLastCol() As Boolean

        Private Sub ExtendLast()
            If Not ExtendLastCol Or mblnExtending Then Return
            Dim objColumn, objLast As Column
            Dim intWidth As Integer
            For Each objColumn In mobjCols
                If objColumn.Visible Then objLast = objColumn
            Next
            mblnExtending = True
            If Not mobjExtended Is Nothing And Not mobjExtended Is objLast Then mobjExtended.mobjColumn.Width = mobjExtended.mintWidth
            mobjExtended = objLast
            For Each objColumn In mobjCols
                If objColumn.Visible And Not objColumn Is objLast Then intWidth += objColumn.Width
            Next
            If Not objLast Is Nothing Then objLast.mobjColumn.Width = Math.Max(objLast.mintWidth, ClientSize.Width - intWidth - 2)
            mblnExtending = False
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            ExtendLast()
        End Sub

        Protected Overrides Sub OnColumnStateChanged(ByVal e As DataGridViewColumnStateChangedEventArgs)
            MyBase.OnColumnStateChanged(e)
            ExtendLast()
        End Sub

        Public Property Redraw() As Boolean
            Get
                Return mblnRedraw
            End Get
            Set(ByVal Value As Boolean)
                ' Redraw False only stops Item, SetCellStyle and Clear from invalidating cells.
                ' The DataGridView still paints, and RowsChanged and Sort invalidate regardless,
                ' while C1FlexGrid stops painting until Redraw is set back.
                mblnRedraw = Value
                If Value Then Invalidate()
            End Set
        End Property

        Friend Sub AddColumn(ByVal objColumn As Column)
            Columns.Add(objColumn.mobjColumn)
            ExtendLast()
            RowsChanged()
        End Sub

        Friend Sub RemoveColumns()
            FinishEditing()
            mblnMoving = True
            CurrentCell = Nothing
            RowCount = 0
            Columns.Clear()
            mblnMoving = False
            mobjCols.mobjColumns.Clear()
            mobjExtended = Nothing
            Dim objRow As Row
            For Each objRow In mobjRows.mobjRows
                objRow.Values.Clear()
                objRow.Styles.Clear()
            Next
            mintCol = -1
        End Sub

        ''' <summary>
        ''' Shows the rows below the header. A cursor past the last row moves up to it, and a cursor
        ''' on the header moves down to the first row that comes, with AfterRowColChange.
        ''' </summary>
        Friend Sub RowsChanged()
            If mintRow >= mobjRows.Count Or (mintRow < 1 And mobjRows.Count > 1) Then
                Dim objRangeEventArgs As New RangeEventArgs(mintRow, Math.Min(Math.Max(mintRow, 1), mobjRows.Count - 1))
                mintRow = objRangeEventArgs.NewRange.BottomRow
                ShowCursor()
                RaiseEvent AfterRowColChange(Me, objRangeEventArgs)
            End If
            If Columns.Count = 0 Then Return
            mblnMoving = True
            If RowCount <> mobjRows.Count - 1 Then
                CurrentCell = Nothing
                RowCount = mobjRows.Count - 1
            End If
            mblnMoving = False
            ShowCursor()
            Invalidate()
        End Sub

        ''' <summary>
        ''' Keeps the display order of Cols after the user drags a column.
        ''' </summary>
        Protected Overrides Sub OnColumnDisplayIndexChanged(ByVal e As DataGridViewColumnEventArgs)
            MyBase.OnColumnDisplayIndexChanged(e)
            mobjCols.mobjColumns.Sort(New DisplayOrder)
            If Control.MouseButtons <> MouseButtons.None Then mblnDragged = True
        End Sub

        Private Class DisplayOrder
            Implements IComparer
            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
                Return CType(x, Column).mobjColumn.DisplayIndex.CompareTo(CType(y, Column).mobjColumn.DisplayIndex)
            End Function
        End Class

        Protected Overrides Sub OnColumnWidthChanged(ByVal e As DataGridViewColumnEventArgs)
            MyBase.OnColumnWidthChanged(e)
            If Control.MouseButtons <> MouseButtons.None Then mblnResized = True
            ExtendLast()
        End Sub

        ''' <summary>
        ''' A drag or resize by the mouse is reported once, when the button is let go.
        ''' </summary>
        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If mblnResized Then
                mblnResized = False
                ' The event reports the cursor column in mintCol, not the column whose width
                ' changed, while C1FlexGrid's AfterResizeColumn gives the resized column in e.Col.
                RaiseEvent AfterResizeColumn(Me, New RowColEventArgs(0, mintCol))
            End If
            If mblnDragged Then
                mblnDragged = False
                RaiseEvent AfterDragColumn(Me, New DragRowColEventArgs)
            End If
        End Sub

        Protected Overrides Sub OnScroll(ByVal e As ScrollEventArgs)
            FinishEditing()
            MyBase.OnScroll(e)
            ' The old and new ranges both hold only the cursor row, not the rows visible before
            ' and after the scroll, which C1FlexGrid's AfterScroll reports.
            RaiseEvent AfterScroll(Me, New RangeEventArgs(mintRow, mintRow))
        End Sub

        Public Property TopRow() As Integer
            Get
                Return FirstDisplayedScrollingRowIndex + 1
            End Get
            Set(ByVal Value As Integer)
                If Value >= 1 And Value < mobjRows.Count And Columns.Count > 0 Then FirstDisplayedScrollingRowIndex = Value - 1
            End Set
        End Property

        ''' <summary>
        ''' intCol is ignored and only rows are scrolled into view, while C1FlexGrid's ShowCell also
        ''' scrolls the column into view.
        ''' </summary>
        Public Sub ShowCell(ByVal intRow As Integer, ByVal intCol As Integer)
            If intRow >= 1 And intRow < mobjRows.Count And Columns.Count > 0 Then
                If Not MyBase.Rows(intRow - 1).Displayed Then FirstDisplayedScrollingRowIndex = intRow - 1
            End If
        End Sub
#End Region

#Region " Cells "
        Private Function ColumnIndex(ByVal intCol As Integer) As Integer
            Return mobjCols(intCol).mobjColumn.Index
        End Function

        ''' <summary>
        ''' Row 0 reads the column captions. A value written to a typed column is converted to
        ''' that type when it can be; empty text in a non-text column is stored as no value.
        ''' </summary>
        Public Shadows Property Item(ByVal intRow As Integer, ByVal intCol As Integer) As Object
            Get
                If intRow = 0 Then Return mobjCols(intCol).Caption
                Return mobjRows(intRow).Values(ColumnIndex(intCol))
            End Get
            Set(ByVal Value As Object)
                Dim objColumn As Column = mobjCols(intCol)
                If Not Value Is Nothing And Not objColumn.DataType Is Nothing Then
                    If Not objColumn.DataType.Equals(GetType(String)) And TypeOf Value Is String AndAlso CStr(Value).Length = 0 Then
                        Value = Nothing
                    ElseIf Not objColumn.DataType.IsInstanceOfType(Value) Then
                        Try
                            Value = Convert.ChangeType(Value, objColumn.DataType)
                        Catch
                        End Try
                    End If
                End If
                mobjRows(intRow).Values(ColumnIndex(intCol)) = Value
                If mblnRedraw And intRow > 0 And intRow - 1 < RowCount Then InvalidateCell(ColumnIndex(intCol), intRow - 1)
            End Set
        End Property

        Public Shadows Property Item(ByVal intRow As Integer, ByVal strCol As String) As Object
            Get
                Return Item(intRow, mobjCols.IndexOf(strCol))
            End Get
            Set(ByVal Value As Object)
                Item(intRow, mobjCols.IndexOf(strCol)) = Value
            End Set
        End Property

        Public Function GetCellStyle(ByVal intRow As Integer, ByVal intCol As Integer) As CellStyle
            Return CType(mobjRows(intRow).Styles(ColumnIndex(intCol)), CellStyle)
        End Function

        Public Sub SetCellStyle(ByVal intRow As Integer, ByVal intCol As Integer, ByVal objCellStyle As CellStyle)
            mobjRows(intRow).Styles(ColumnIndex(intCol)) = objCellStyle
            If mblnRedraw And intRow > 0 And intRow - 1 < RowCount Then InvalidateCell(ColumnIndex(intCol), intRow - 1)
        End Sub

        ''' <summary>
        ''' An empty name takes the style off the cell.
        ''' </summary>
        Public Sub SetCellStyle(ByVal intRow As Integer, ByVal intCol As Integer, ByVal strStyle As String)
            SetCellStyle(intRow, intCol, If(Len(strStyle) = 0, Nothing, mobjStyles(strStyle)))
        End Sub

        Public Sub Clear(ByVal intFlags As ClearFlags, ByVal intRow1 As Integer, ByVal intCol1 As Integer, _
                         ByVal intRow2 As Integer, ByVal intCol2 As Integer)
            Dim intRow, intCol As Integer
            For intRow = intRow1 To intRow2
                For intCol = intCol1 To intCol2
                    mobjRows(intRow).Values.Remove(ColumnIndex(intCol))
                Next
            Next
            If mblnRedraw Then Invalidate()
        End Sub

        Public Sub RemoveItem(ByVal intRow As Integer)
            FinishEditing()
            mobjRows.mobjRows.RemoveAt(intRow)
            RowsChanged()
        End Sub

        Protected Overrides Sub OnCellValueNeeded(ByVal e As DataGridViewCellValueEventArgs)
            If e.RowIndex + 1 < mobjRows.Count Then e.Value = mobjRows(e.RowIndex + 1).Values(e.ColumnIndex)
        End Sub

        ''' <summary>
        ''' Draws the cell's style and the column's format; "X;" on a Boolean column shows X for True
        ''' and nothing for False.
        ''' </summary>
        Protected Overrides Sub OnCellFormatting(ByVal e As DataGridViewCellFormattingEventArgs)
            If e.RowIndex + 1 >= mobjRows.Count Then Return
            Dim objCellStyle As CellStyle = CType(mobjRows(e.RowIndex + 1).Styles(e.ColumnIndex), CellStyle)
            If Not objCellStyle Is Nothing Then
                If Not objCellStyle.BackColor.IsEmpty Then e.CellStyle.BackColor = objCellStyle.BackColor
                If Not objCellStyle.ForeColor.IsEmpty Then e.CellStyle.ForeColor = objCellStyle.ForeColor
                If objCellStyle.TextEffect = TextEffectEnum.Raised Then
                    If mobjBold Is Nothing Then mobjBold = New Font(Font, FontStyle.Bold)
                    e.CellStyle.Font = mobjBold
                End If
            End If
            Dim strFormat As String
            Dim objColumn As Column
            For Each objColumn In mobjCols
                If objColumn.mobjColumn.Index = e.ColumnIndex Then strFormat = objColumn.Format
            Next
            If Len(strFormat) <> 0 And Not e.Value Is Nothing Then
                If TypeOf e.Value Is Boolean Then
                    e.Value = Split(strFormat & ";", ";")(CInt(IIf(CBool(e.Value), 0, 1)))
                    e.FormattingApplied = True
                ElseIf TypeOf e.Value Is IFormattable Then
                    e.Value = CType(e.Value, IFormattable).ToString(strFormat, Nothing)
                    e.FormattingApplied = True
                End If
            End If
            MyBase.OnCellFormatting(e)
        End Sub
#End Region

#Region " Sort "
        ''' <summary>
        ''' Sorts the rows below the header by the column at intCol, keeping rows with equal values
        ''' in their order. Empty cells come first when ascending.
        ''' </summary>
        Public Shadows Sub Sort(ByVal intFlags As SortFlags, ByVal intCol As Integer)
            If intFlags = SortFlags.UseColSort Then intFlags = mobjCols(intCol).Sort
            If intFlags = SortFlags.None Then Return
            FinishEditing()
            Dim intIndex As Integer = ColumnIndex(intCol)
            Dim objKeys(mobjRows.Count - 2) As Object, objData(mobjRows.Count - 2) As Row
            Dim intRow As Integer
            For intRow = 1 To mobjRows.Count - 1
                objData(intRow - 1) = mobjRows(intRow)
                objKeys(intRow - 1) = New SortKey(mobjRows(intRow).Values(intIndex), intRow, intFlags = SortFlags.Descending)
            Next
            Array.Sort(objKeys, objData)
            mobjRows.mobjRows.RemoveRange(1, mobjRows.Count - 1)
            mobjRows.mobjRows.AddRange(objData)
            Invalidate()
        End Sub

        Private Class SortKey
            Implements IComparable
            Private mobjValue As Object
            Private mintOrder As Integer
            Private mblnDescending As Boolean

            Public Sub New(ByVal objValue As Object, ByVal intOrder As Integer, ByVal blnDescending As Boolean)
                mobjValue = objValue
                mintOrder = intOrder
                mblnDescending = blnDescending
            End Sub

            Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
                Dim objOther As SortKey = CType(obj, SortKey)
                Dim intResult As Integer
                If mobjValue Is Nothing Or objOther.mobjValue Is Nothing Then
                    intResult = CInt(IIf(mobjValue Is Nothing, 0, 1)) - CInt(IIf(objOther.mobjValue Is Nothing, 0, 1))
                ElseIf mobjValue.GetType.Equals(objOther.mobjValue.GetType) And TypeOf mobjValue Is IComparable Then
                    intResult = CType(mobjValue, IComparable).CompareTo(objOther.mobjValue)
                Else
                    intResult = String.Compare(CStr(mobjValue), CStr(objOther.mobjValue))
                End If
                If mblnDescending Then intResult = -intResult
                If intResult = 0 Then intResult = mintOrder.CompareTo(objOther.mintOrder)
                Return intResult
            End Function
        End Class

        ''' <summary>
        ''' A header click sorts that column, ascending first and then the other way.
        ''' </summary>
        Protected Overrides Sub OnColumnHeaderMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
            MyBase.OnColumnHeaderMouseClick(e)
            Dim intCol As Integer = PositionOf(e.ColumnIndex)
            If e.Button = MouseButtons.Left And AllowSorting <> AllowSortingEnum.None AndAlso mobjCols(intCol).AllowSorting Then
                mobjCols(intCol).Sort = CType(IIf(mobjCols(intCol).Sort = SortFlags.Ascending, SortFlags.Descending, SortFlags.Ascending), SortFlags)
                RaiseEvent BeforeSort(Me, New SortColEventArgs)
                Sort(SortFlags.UseColSort, intCol)
                RaiseEvent AfterSort(Me, New SortColEventArgs)
            End If
        End Sub
#End Region

#Region " Cursor "
        Private Function PositionOf(ByVal intIndex As Integer) As Integer
            Dim intCol As Integer
            For intCol = 0 To mobjCols.Count - 1
                If ColumnIndex(intCol) = intIndex Then Return intCol
            Next
            Return -1
        End Function

        Public Property Row() As Integer
            Get
                Return mintRow
            End Get
            Set(ByVal Value As Integer)
                MoveTo(Value, mintCol)
            End Set
        End Property

        Public Property Col() As Integer
            Get
                Return mintCol
            End Get
            Set(ByVal Value As Integer)
                MoveTo(mintRow, Value)
            End Set
        End Property

        Public Overloads Sub [Select](ByVal intRow1 As Integer, ByVal intCol1 As Integer, _
                                      ByVal intRow2 As Integer, ByVal intCol2 As Integer, ByVal blnShow As Boolean)
            ' intRow2 and intCol2 are ignored: only the cursor moves to intRow1, intCol1 and no
            ' range is selected, while C1FlexGrid's Select selects the whole range.
            MoveTo(intRow1, intCol1)
            If blnShow Then ShowCell(intRow1, intCol1)
        End Sub

        ''' <summary>
        ''' The row and column under the mouse; row 0 is the header and -1 is outside the cells.
        ''' </summary>
        Public ReadOnly Property MouseRow() As Integer
            Get
                Dim objHit As HitTestInfo = HitTest(PointToClient(Control.MousePosition).X, PointToClient(Control.MousePosition).Y)
                If objHit.Type = DataGridViewHitTestType.ColumnHeader Then Return 0
                If objHit.Type = DataGridViewHitTestType.Cell Then Return objHit.RowIndex + 1
                Return -1
            End Get
        End Property

        Public ReadOnly Property MouseCol() As Integer
            Get
                Dim objHit As HitTestInfo = HitTest(PointToClient(Control.MousePosition).X, PointToClient(Control.MousePosition).Y)
                If objHit.ColumnIndex < 0 Then Return -1
                Return PositionOf(objHit.ColumnIndex)
            End Get
        End Property

        ''' <summary>
        ''' Moves the cursor, committing an open editor. Returns False when BeforeRowColChange
        ''' cancels.
        ''' </summary>
        Private Function MoveTo(ByVal intRow As Integer, ByVal intCol As Integer) As Boolean
            If intRow = mintRow And intCol = mintCol Then Return True
            Dim objRangeEventArgs As New RangeEventArgs(mintRow, intRow)
            RaiseEvent BeforeRowColChange(Me, objRangeEventArgs)
            If objRangeEventArgs.Cancel Then Return False
            FinishEditing()
            objRangeEventArgs = New RangeEventArgs(mintRow, intRow)
            mintRow = intRow
            mintCol = intCol
            ShowCursor()
            RaiseEvent AfterRowColChange(Me, objRangeEventArgs)
            Return True
        End Function

        Private Sub ShowCursor()
            If Columns.Count = 0 Then Return
            mblnMoving = True
            Try
                If mintRow >= 1 And mintRow < mobjRows.Count And mintCol >= 0 And mintCol < mobjCols.Count AndAlso mobjCols(mintCol).Visible Then
                    CurrentCell = MyBase.Item(ColumnIndex(mintCol), mintRow - 1)
                Else
                    CurrentCell = Nothing
                End If
            Catch
            End Try
            mblnMoving = False
        End Sub

        ''' <summary>
        ''' Moves made by the mouse or the keys go through MoveTo; those the DataGridView makes on
        ''' its own leave Row and Col as they are.
        ''' </summary>
        Protected Overrides Function SetCurrentCellAddressCore(ByVal columnIndex As Integer, ByVal rowIndex As Integer, _
                                                               ByVal setAnchorCellAddress As Boolean, ByVal validateCurrentCell As Boolean, _
                                                               ByVal throughMouseClick As Boolean) As Boolean
            If mblnMoving Or Not mblnUserInput Or columnIndex < 0 Or rowIndex < 0 Then
                Return MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
            End If
            If Not mblnChanging Then
                mblnChanging = True
                Try
                    If Not MoveTo(rowIndex + 1, PositionOf(columnIndex)) Then Return False
                Finally
                    mblnChanging = False
                End Try
            End If
            Return MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
        End Function
        ''' <summary>
        ''' A left click on the cell that already has the cursor opens the editor.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Dim objHit As HitTestInfo = HitTest(e.X, e.Y)
            Dim blnOnCursor As Boolean = objHit.Type = DataGridViewHitTestType.Cell AndAlso _
                                         objHit.RowIndex + 1 = mintRow And PositionOf(objHit.ColumnIndex) = mintCol
            mblnUserInput = True
            Try
                MyBase.OnMouseDown(e)
            Finally
                mblnUserInput = False
            End Try
            If blnOnCursor And e.Button = MouseButtons.Left And mobjEditor Is Nothing Then StartEditing()
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            mblnUserInput = True
            Try
                MyBase.OnKeyDown(e)
            Finally
                mblnUserInput = False
            End Try
        End Sub
#End Region

#Region " Editing "
        Public ReadOnly Property Editor() As Control
            Get
                Return mobjEditor
            End Get
        End Property

        ''' <summary>
        ''' Opens the editor on the cursor cell when the grid and the column allow editing and
        ''' StartEdit is not cancelled.
        ''' </summary>
        Public Function StartEditing() As Boolean
            FinishEditing()
            If Not AllowEditing Or mintRow < 1 Or mintCol < 0 Or mintRow >= mobjRows.Count Then Return False
            Dim objColumn As Column = mobjCols(mintCol)
            If Not objColumn.AllowEditing Then Return False
            Dim objRowColEventArgs As New RowColEventArgs(mintRow, mintCol)
            RaiseEvent StartEdit(Me, objRowColEventArgs)
            If objRowColEventArgs.Cancel Then Return False

            mintEditRow = mintRow
            mintEditCol = mintCol
            mobjEditValue = Item(mintRow, mintCol)
            If GetType(DateTime).Equals(objColumn.DataType) Then
                Dim objDateTimePicker As New DateTimePicker
                objDateTimePicker.Format = DateTimePickerFormat.Custom
                objDateTimePicker.CustomFormat = If(Len(objColumn.Format) <> 0, objColumn.Format, _
                                                    Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern)
                If TypeOf mobjEditValue Is DateTime Then objDateTimePicker.Value = CDate(mobjEditValue)
                AddHandler objDateTimePicker.ValueChanged, AddressOf Editor_TextChanged
                mobjEditor = objDateTimePicker
            Else
                Dim objTextBox As New TextBox
                objTextBox.BorderStyle = BorderStyle.None
                objTextBox.Text = CStr(mobjEditValue)
                AddHandler objTextBox.TextChanged, AddressOf Editor_TextChanged
                mobjEditor = objTextBox
            End If
            mobjEditor.Bounds = GetCellDisplayRectangle(ColumnIndex(mintCol), mintRow - 1, False)
            AddHandler mobjEditor.KeyPress, AddressOf Editor_KeyPress
            AddHandler mobjEditor.Leave, AddressOf Editor_Leave
            RaiseEvent SetupEditor(Me, New RowColEventArgs(mintRow, mintCol))
            Controls.Add(mobjEditor)
            mobjEditor.Focus()
            Return True
        End Function

        ''' <summary>
        ''' Writes the editor's value to its cell, closes it and raises AfterEdit.
        ''' </summary>
        Public Sub FinishEditing()
            FinishEditing(False)
        End Sub

        Private Sub FinishEditing(ByVal blnCancel As Boolean)
            If mobjEditor Is Nothing Then Return
            Dim objEditor As Control = mobjEditor
            mobjEditor = Nothing
            If blnCancel Then
                Item(mintEditRow, mintEditCol) = mobjEditValue
            ElseIf TypeOf objEditor Is DateTimePicker Then
                Item(mintEditRow, mintEditCol) = CType(objEditor, DateTimePicker).Value
            Else
                Item(mintEditRow, mintEditCol) = objEditor.Text
            End If
            Controls.Remove(objEditor)
            objEditor.Dispose()
            RaiseEvent AfterEdit(Me, New RowColEventArgs(mintEditRow, mintEditCol))
        End Sub

        Private Sub Editor_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Not mobjEditor Is Nothing And Not mblnEditChanging Then
                mblnEditChanging = True
                Try
                    RaiseEvent ChangeEdit(Me, EventArgs.Empty)
                Finally
                    mblnEditChanging = False
                End Try
            End If
        End Sub

        Private Sub Editor_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            Dim objKeyPressEditEventArgs As New KeyPressEditEventArgs(mintEditRow, mintEditCol, e.KeyChar)
            RaiseEvent KeyPressEdit(Me, objKeyPressEditEventArgs)
            e.Handled = objKeyPressEditEventArgs.Handled
        End Sub

        Private Sub Editor_Leave(ByVal sender As Object, ByVal e As EventArgs)
            FinishEditing()
        End Sub

        ''' <summary>
        ''' A typed character opens the editor on the cursor cell and goes into it.
        ''' </summary>
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If Not e.Handled And Not Char.IsControl(e.KeyChar) AndAlso StartEditing() Then
                If TypeOf mobjEditor Is TextBox Then
                    Dim objKeyPressEditEventArgs As New KeyPressEditEventArgs(mintEditRow, mintEditCol, e.KeyChar)
                    RaiseEvent KeyPressEdit(Me, objKeyPressEditEventArgs)
                    If Not objKeyPressEditEventArgs.Handled Then
                        mobjEditor.Text = e.KeyChar
                        CType(mobjEditor, TextBox).SelectionStart = 1
                    End If
                End If
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' Tab and Enter reach KeyDown and do not move the cursor; in the editor Enter writes the
        ''' value and Escape puts the old one back.
        ''' </summary>
        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            If (keyData And Keys.KeyCode) = Keys.Tab Or (keyData And Keys.KeyCode) = Keys.Enter Then Return True
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Function ProcessDataGridViewKey(ByVal e As KeyEventArgs) As Boolean
            If e.KeyCode = Keys.Tab Or e.KeyCode = Keys.Enter Then Return False
            Return MyBase.ProcessDataGridViewKey(e)
        End Function

        Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
            If Not mobjEditor Is Nothing And (keyData = Keys.Enter Or keyData = Keys.Escape) Then
                FinishEditing(keyData = Keys.Escape)
                Focus()
                Return True
            End If
            Return MyBase.ProcessDialogKey(keyData)
        End Function
#End Region

    End Class
End Namespace
