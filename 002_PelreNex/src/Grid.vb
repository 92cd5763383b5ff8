' Wraps a C1FlexGrid in a user control that shows a host form's rows, lets the user edit them in
' place with a blank row at the bottom for appending, sorts by one column, and keeps each user's
' column layout in the registry. The host configures the grid and reacts to it through events. At
' load it answers IsEditable, RegistryKey and SortData, then defines columns with Column when
' BuildLayout is raised, then fills cells through Item when DataLoad is raised. It hears about
' changes through DEChange, PostDE, RowChange and the delete events. A changed code in a lookup
' column with a code table is sent through a Proxy, synchronously or asynchronously, and the reply
' fills the description cell. Flags such as mintEditRow, mblnOnChange, mblnOnSort and mblnSync
' pass state between the grid's event handlers so that changes made by this code do not trigger
' the reactions meant for user actions.
Imports HeroClass
Imports HeroControl

Imports C1.Win.C1FlexGrid

''' <summary>
''' Public row numbers are data-row indexes: grid row 0 is the header, so data row n sits at grid
''' row n + 1. Public column numbers are column Names parsed as integers, not grid positions, so
''' they stay stable when the user drags columns into a new order.
''' </summary>
Public Class Grid
    Inherits System.Windows.Forms.UserControl

    'Events
    Event AfterScroll()
    ''' <summary>
    ''' Raised when no saved layout can be loaded, and by the Reset menu; the handler is expected to
    ''' call Column once per column.
    ''' </summary>
    Event BuildLayout()
    ''' <summary>
    ''' The host fills strCaption by reference; it becomes the title of every message box this
    ''' control shows.
    ''' </summary>
    Event Caption(ByRef strCaption As String)
    Event DataLoad()
    Event DEChange(ByVal intRow As Integer, ByVal intCol As Integer, ByVal strText As String)
    ''' <summary>
    ''' Raised after a new row has been appended and its numeric cells set to zero, so the host can
    ''' write its own defaults into that row.
    ''' </summary>
    Event DefaultLoad() '2 set d default value new row
    ''' <summary>
    ''' Read once in Grid_Load. An unhandled event leaves False, giving a read-only grid with click
    ''' sorting.
    ''' </summary>
    Event IsEditable(ByRef blnIsEditable As Boolean)
    Event LookUp(ByVal intRow As Integer, ByVal intCol As Integer, ByVal blnStartEdit As Boolean)
    Event LookUpDataLoad(ByVal objLookUpInfo As LookUpInfo)
    ''' <summary>
    ''' Cancels the move onto the append row unless a handler sets blnOkAppend to True.
    ''' </summary>
    Event OkAppend(ByRef blnOkAppend As Boolean)
    ''' <summary>
    ''' Like OkAppend, deletion is refused unless a handler sets blnOkDelete to True.
    ''' </summary>
    Event OkDelete(ByRef blnOkDelete As Boolean, ByVal intRow As Integer)
    ''' <summary>
    ''' Raised before both in-place editing and lookups; setting blnCancel stops either one.
    ''' </summary>
    Event OkEdit(ByRef blnCancel As Boolean, ByVal intRow As Integer, ByVal intCol As Integer)
    Event Open(ByVal intRow As Integer, ByVal intCol As Integer)
    ''' <summary>
    ''' objDataSet is filled only by a successful code lookup and objLookUp only by the lookup
    ''' dialog; plain edits pass Nothing for both.
    ''' </summary>
    Event PostDE(ByVal intRow As Integer, ByVal intCol As Integer, ByVal objDataSet As DataSet, ByVal objLookUp As _Interface.ILookUp)
    Event PostDelete(ByVal intRow As Integer)
    Event PreDelete(ByVal intRow As Integer)
    ''' <summary>
    ''' Returning Nothing turns off layout persistence and also turns off column dragging and
    ''' resizing in Grid_Load.
    ''' </summary>
    Event RegistryKey(ByRef strRegistryKey As String)
    Event ReLoad()
    Event RowChange(ByVal intRow As Integer)
    ''' <summary>
    ''' Sort code: n &gt; 0 sorts ascending on the column named n - 1, n &lt; 0 sorts descending on
    ''' the column named -n - 1, and 0 lets Column pick the first sortable column.
    ''' </summary>
    Event SortData(ByRef intSortData As Integer)

    'Related to Sorting
    Private mtypeInteger As Type
    ''' <summary>
    ''' These Type objects are filled in Grid_Load and compared with Column.DataType to pick
    ''' defaults, formats and key filters, so Item and Column must not run before the control has
    ''' loaded.
    ''' </summary>
    Private mtypeString As Type
    Private mtypeDate As Type
    Private mtypeBoolean As Type
    Private mtypeDecimal As Type

    'BuildLayout
    Private mblnOnChange As Boolean
    ''' <summary>
    ''' mblnOnSort is set around the sort in objCellTimer_Tick so AfterRowColChange does not restyle
    ''' rows mid-sort; mblnOnChange above is set while rows or columns are added in code so
    ''' AfterRowColChange does not treat that as the user reaching the append row.
    ''' </summary>
    Private mblnOnSort As Boolean

    'GotFocus LostFocus for Enter/Leave issue.
    Private mblnHasFocus As Boolean
    'LookUp
    Private mblnStartEdit As Boolean
    ''' <summary>
    ''' When True, CodeAsyncRead runs the proxy call on this thread and fills the description before
    ''' returning. The Item getter sets it around FinishEditing so the value it then reads already
    ''' includes the lookup result.
    ''' </summary>
    Private mblnSync As Boolean
    ''' <summary>
    ''' mintEditRow is the grid row (header counted) of the edit in progress, and 0 means no edit.
    ''' mintEditCol is the grid position, not the Name, of the column being edited.
    ''' </summary>
    Private mintEditRow, mintEditCol As Integer
    ''' <summary>
    ''' Holds the current sort code in the same encoding as the SortData event; LoadLayout may
    ''' replace it with the saved value.
    ''' </summary>
    Private mintSortData As Integer
    ''' <summary>
    ''' Set on each click; StartEdit compares its age with the system double-click time to tell a
    ''' fresh click from a slow second click.
    ''' </summary>
    Private mdtmClicked As DateTime

    'StyleRow
    Private mobjCellStyle As CellStyle
    ''' <summary>
    ''' The styles the current row had before StyleRow raised it, one entry per grid column by
    ''' position, so BeforeSort and AfterRowColChange can put them back.
    ''' </summary>
    Private mobjCellStyles As ArrayList

    ''' <summary>
    ''' Value of the cell when editing began; AfterEdit compares it with the new value and raises
    ''' nothing when they are equal.
    ''' </summary>
    Private mobjEditData As Object

    ''' <summary>
    ''' Menu positions fixed by BuildMenu: 0 Edit, 1 separator, 2 LookUp, 3 separator, 4 Delete
    ''' Item, 5 Reset, 6 separator, then one entry per column from 7. MouseDown shows items 0 to 4
    ''' for a data row, and item 5 onward for the header.
    ''' </summary>
    Private Const MenuAlternateBeg As Integer = 5
    Private Const MenuColumnsBeg As Integer = 7
    ''' <summary>
    ''' Prefix for the cloned raised styles that mark the current row; the base style's name follows
    ''' it.
    ''' </summary>
    Private Const PrefixCurrentRowStyle As String = "$CurrentRow$"

    ''' <summary>
    ''' Registry value names inside each ColNN layout subkey are these numbers as text, for example
    ''' Width is stored under "104". Renumbering them leaves layouts saved earlier unreadable.
    ''' </summary>
    Private Enum LayoutIndex
        Name = 100
        DataType = 101
        Caption = 102
        Description = 103
        Width = 104
        MaxLength = 105
        UpperCase = 106
        Visible = 107
        OnlyRead = 108
        AutoLookUp = 109
        Unique = 110
        LookUpName = 111
        LookUpHeight = 112
        LookUpWidth = 113
        LookUpWidthCode = 114
        LookUpColumnCode = 115
        LookUpColumnDescription = 116
        LookUpColumnSearch = 117
        LookUpData = 118
        LookUpDataLoad = 119
        LookUpCodeTable = 120
        LookUpDataSet = 121
        LookUpWild = 122
    End Enum

    Public ReadOnly Property ColCount() As Integer
        Get
            Return ctlFlexGrid.Cols.Count
        End Get
    End Property

    ''' <summary>
    ''' Tracks the control's own Enter and Leave events rather than the inner grid's focus.
    ''' </summary>
    Public ReadOnly Property HasFocus() As Boolean
        Get
            Return mblnHasFocus
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the current column's Name as a number, or 0 when no column is selected.
    ''' The setter assigns a grid position directly, so after columns are reordered the two can
    ''' differ.
    ''' </summary>
    Public Property Col() As Integer
        Get
            If ctlFlexGrid.Col >= 0 Then Return CInt(ctlFlexGrid.Cols(ctlFlexGrid.Col).Name)
        End Get

        Set(ByVal intCol As Integer)
            ctlFlexGrid.Col = intCol
        End Set
    End Property

    ''' <summary>
    ''' By default returns the index stored in the row's UserData by the Item setter, i.e. the index
    ''' the row was written under, which stays with the row after sorting. Example: a row written as
    ''' index 3 and sorted to grid row 1 gives Row = 3 but Row(True) = 0. Returns 0 while the header
    ''' or nothing is selected; the setter works by position and ignores indexes outside the data
    ''' rows.
    ''' </summary>
    Public Property Row(Optional ByVal blnNoRemap As Boolean = False) As Integer
        Get
            If ctlFlexGrid.Row > 0 Then
                If blnNoRemap Then
                    Return ctlFlexGrid.Row - 1
                Else
                    Return CInt(ctlFlexGrid.Rows(ctlFlexGrid.Row).UserData)
                End If
            End If
        End Get

        Set(ByVal intRow As Integer)
            If intRow >= 0 And intRow + 1 < ctlFlexGrid.Rows.Count Then ctlFlexGrid.Row = intRow + 1
        End Set
    End Property

    ''' <summary>
    ''' Takes a position-based index and returns the stored index of that row; see Row.
    ''' </summary>
    Public ReadOnly Property RowOrg(ByVal intRow As Integer) As Integer
        Get
            Return CInt(ctlFlexGrid.Rows(intRow + 1).UserData)
        End Get
    End Property

    ''' <summary>
    ''' Subtracts the header and, in editable grids, the blank append row. Example: an editable grid
    ''' with 3 data rows has Rows.Count 5. The setter raises mblnOnChange so that resizing in code
    ''' never looks like an append to AfterRowColChange.
    ''' </summary>
    Public Property RowCount() As Integer
        Get
            Return ctlFlexGrid.Rows.Count - CInt(IIf(ctlFlexGrid.AllowEditing, 2, 1))
        End Get

        Set(ByVal intRowCount As Integer)
            mblnOnChange = True
            ctlFlexGrid.Rows.Count = intRowCount + CInt(IIf(ctlFlexGrid.AllowEditing, 2, 1))
            mblnOnChange = False
        End Set
    End Property

    ''' <summary>
    ''' Raw grid row index, header included, not a data-row index.
    ''' </summary>
    Public Property TopRow() As Integer
        Get
            Return ctlFlexGrid.TopRow
        End Get

        Set(ByVal intTopRow As Integer)
            ctlFlexGrid.TopRow = intTopRow
        End Set
    End Property

    ''' <summary>
    ''' Single, the only mode callers ask for, is the grid's one-cell-at-a-time selection.
    ''' </summary>
    Public WriteOnly Property SelectionMode() As HeroControl.Enum.GridSelectionMode
        Set(ByVal Value As HeroControl.Enum.GridSelectionMode)
            ' Value is not read; any requested mode sets cell selection.
            ctlFlexGrid.SelectionMode = SelectionModeEnum.Cell
        End Set
    End Property

    ''' <summary>
    ''' Runs the duplicate check for the current row, which may clear the cell, then reports whether
    ''' that cell still has a value. False therefore means it was empty or was just cleared as a
    ''' duplicate.
    ''' </summary>
    Public Function CheckUnique(ByVal intCol As Integer) As Boolean
        Call CheckUnique(intCol, Nothing)
        CheckUnique = Len(CStr(Item(ctlFlexGrid.Row - 1, intCol, True))) <> 0
    End Function

    ''' <summary>
    ''' Returns True unless another row repeats the current row in every Unique column. In that case
    ''' it warns the user, clears the intCol cell and, when objLookUpInfo has one, the description
    ''' cell, and returns False. Read-only grids and an empty current cell are never checked.
    ''' </summary>
    Private Function CheckUnique(ByVal intCol As Integer, ByVal objLookUpInfo As LookUpInfo) As Boolean
        CheckUnique = True
        If ctlFlexGrid.AllowEditing And Len(Item(ctlFlexGrid.Row - 1, intCol, True)) <> 0 Then
            Dim intRow As Integer
            ' The current row is skipped by comparing grid positions, since the current row is
            ' ctlFlexGrid.Row - 1.
            For intRow = 0 To RowCount - 1
                If intRow <> ctlFlexGrid.Row - 1 Then
                    CheckUnique = False
                    Dim objColumn As Column
                    Dim objGridColumn As GridColumn
                    For Each objColumn In ctlFlexGrid.Cols
                        objGridColumn = CType(objColumn.UserData, GridColumn)
                        ' CheckUnique turns True at the first Unique column whose value differs,
                        ' ending the scan for this row. Non-Unique columns leave it False, so the
                        ' row counts as a duplicate only when no Unique column differs.
                        CheckUnique = objGridColumn.Unique And _
                                      Not Item(intRow, CInt(objColumn.Name), True).Equals( _
                                          Item(ctlFlexGrid.Row - 1, CInt(objColumn.Name), True))
                        If CheckUnique Then Exit For
                    Next

                    If Not CheckUnique Then
                        Dim strColumns As String
                        For Each objColumn In ctlFlexGrid.Cols
                            If CType(objColumn.UserData, GridColumn).Unique Then
                                If Len(strColumns) <> 0 Then strColumns = strColumns & "/"
                                strColumns = strColumns & CType(objColumn.UserData, GridColumn).Caption
                            End If
                        Next
                        ' A grid with no Unique column has nothing that can repeat.
                        If Len(strColumns) = 0 Then Return True
                        Dim strCaption As String
                        RaiseEvent Caption(strCaption)
                        Call MsgBox("Columns (" & strColumns & ") are identical to those on another row.", _
                                    MsgBoxStyle.Exclamation, strCaption)
                        ' Setting Nothing goes through the Item setter, so an integer or decimal
                        ' cell becomes 0 and other cells become empty.
                        Item(ctlFlexGrid.Row - 1, intCol, True) = Nothing
                        If Not objLookUpInfo Is Nothing AndAlso _
                            objLookUpInfo.ColumnDescription >= 0 Then _
                                Item(ctlFlexGrid.Row - 1, objLookUpInfo.ColumnDescription, True) = Nothing

                        ' Stops at the first duplicate row, so the user is warned once per check.
                        Exit For
                    End If
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Builds a request DataSet of the type chosen by LookUpInfo.DataSet, with one row in its
    ''' "Code" table carrying the typed code and the code table. It wraps that DataSet in a
    ''' RetrieveColumn HeroMessage and runs it through a new Proxy. The GridState carries the code,
    ''' lookup info, message and proxy to objProxyInvoke, which matches the reply back to rows by
    ''' code.
    ''' </summary>
    Public Sub CodeAsyncRead(ByVal objLookUpInfo As LookUpInfo, _
                             ByVal strValue As String)
        Dim objDataTable As DataTable
        Dim objDataRowCode, objDataRowParent As DataRow
        Dim objGridState As GridState
        Dim objHeroMessage As HeroMessage
        Dim objProxy As Proxy
        Dim objHeroData As DataSet

        objHeroData = Factory.DataSet(objLookUpInfo.DataSet)
        ' Constraint checking is turned off so the code row can be added with its other columns
        ' left empty and before any parent row exists.
        objHeroData.EnforceConstraints = False

        objDataTable = objHeroData.Tables.Item("Code")
        objDataRowCode = objDataTable.NewRow
        objDataTable.Rows.Add(objDataRowCode)
        objDataRowCode.Item("Code") = strValue
        objDataRowCode.Item("Description") = "%"

        objDataRowCode.Item("CodeTable") = objLookUpInfo.CodeTable

        Dim objDataTableParent As DataTable = objHeroData.Tables.Item(0)
        ' When Code is not the DataSet's first table, an empty row is added to the first table and
        ' set as the code row's parent, so the request carries the parent-child pair.
        If Not objDataTable.Equals(objDataTableParent) Then
            objDataRowParent = objDataTableParent.NewRow
            objDataTableParent.Rows.Add(objDataRowParent)
            objDataRowCode.SetParentRow(objDataRowParent)
        End If

        objHeroMessage = New HeroMessage
        objHeroMessage.Data = New Xml.XmlDataDocument(objHeroData)
        objHeroMessage.InDataSet = objLookUpInfo.DataSet
        objHeroMessage.RetDataSet = objLookUpInfo.DataSet
        objHeroMessage.Operation = Operation.RetrieveColumn

        objProxy = New Proxy
        objGridState = New GridState(strValue, objLookUpInfo, objHeroMessage, objProxy)

        ' The synchronous path passes Nothing as the async result; objProxyInvoke uses that to
        ' choose Execute instead of EndExecute.
        If mblnSync Then
            objProxyInvoke(Nothing, objGridState)
        Else
            objProxy.BeginExecute(objHeroMessage, AddressOf ProxyCallback, objGridState)
        End If
    End Sub

    ''' <summary>
    ''' Reads and writes data cells by data-row index and column Name. Empty cells read as a typed
    ''' default: 0, "", the empty date 12/30/1899, False or 0D. String reads are right-trimmed. Any
    ''' exception in the getter is swallowed and the result is Nothing, for example for a Name that
    ''' no column has.
    ''' </summary>
    Default Public Property Item(ByVal intRow As Integer, ByVal intCol As Integer, _
                        Optional ByVal blnInternal As Boolean = False) As Object
        Get
            Try
                Dim objValue As Object
                Dim objColumn As Column

                ' Rows at or beyond RowCount, including the editable grid's append row, are not
                ' read, so they report the column default.
                If intRow < RowCount Then objValue = ctlFlexGrid.Item(intRow + 1, CStr(intCol))
                objColumn = ctlFlexGrid.Cols(CStr(intCol))
                If objValue Is Nothing Then
                    If mtypeInteger.Equals(objColumn.DataType) Then
                        objValue = 0
                    ElseIf mtypeString.Equals(objColumn.DataType) Then
                        objValue = ""
                    ElseIf mtypeDate.Equals(objColumn.DataType) Then
                        objValue = #12/30/1899#
                    ElseIf mtypeBoolean.Equals(objColumn.DataType) Then
                        objValue = False
                    ElseIf mtypeDecimal.Equals(objColumn.DataType) Then
                        objValue = 0D
                    End If
                ElseIf mtypeString.Equals(objColumn.DataType) Then
                    objValue = RTrim(CStr(objValue))
                    ' blnInternal marks calls from inside this control, which often run during
                    ' edit events and must not end the edit. Host reads end any open edit first,
                    ' so they see the committed text.
                    If Not blnInternal AndAlso mintEditRow <> 0 Then
                        'Take care returned value while editing.
                        mblnSync = True
                        ' Finishing the edit can run AfterEdit and start a code lookup; mblnSync
                        ' makes that lookup complete before the value is read again below.
                        FinishEditing()
                        mblnSync = False
                        objValue = RTrim(CStr(ctlFlexGrid.Item(intRow + 1, CStr(intCol))))
                    End If
                End If
                Return objValue
            Catch
            End Try
        End Get

        Set(ByVal objValue As Object)
            ' The setter turns Nothing into 0 or 0D for numeric columns, and the empty date into
            ' an empty cell. It stores decimals as text, e.g. 1234.5 becomes "1234.50". It ends a
            ' host-started edit, applies the current Color style, writes the value and records the
            ' row index in UserData.
            Dim objColumn As Column = ctlFlexGrid.Cols(CStr(intCol))
            If objValue Is Nothing Then
                If mtypeInteger.Equals(objColumn.DataType) Then
                    objValue = 0
                ElseIf mtypeDecimal.Equals(objColumn.DataType) Then
                    objValue = 0D
                End If
            End If
            ' Dates equal to 12/30/1899 are stored as Nothing so the cell shows blank; the getter
            ' maps the empty cell back to that date.
            If mtypeDate.Equals(objColumn.DataType) AndAlso CDate(objValue) = #12/30/1899# Then _
                objValue = Nothing

            If mtypeDecimal.Equals(objColumn.DataType) Then objValue = Format(objValue, "#####0.00")

            If Not blnInternal AndAlso mintEditRow <> 0 Then FinishEditing()
            ' The style chosen by the last Color call is applied on every write, so rows written
            ' after a Color call take on its back colour.
            ctlFlexGrid.SetCellStyle(intRow + 1, objColumn.Index, mobjCellStyle)

            ctlFlexGrid.Item(intRow + 1, CStr(intCol)) = objValue

            'Update layout when swapping column
            ctlFlexGrid.Rows(intRow + 1).UserData = intRow
        End Set
    End Property

    ''' <summary>
    ''' For PartialDate columns parses the stored text and returns a Date, with its precision in
    ''' intPart: 0 for day, 1 for month, 2 for year. For example, "12/2003" gives 1 Dec 2003 and
    ''' intPart 1. Other columns return the plain value with intPart 0.
    ''' </summary>
    Public Function GetItem(ByVal intRow As Integer, _
                            ByVal intCol As Integer, _
                            ByRef intPart As Integer) As Object
        intPart = 0
        If CType(ctlFlexGrid.Cols(CStr(intCol)).UserData, GridColumn).DataType = GridDataType.PartialDate Then
            Return StringToDatePartial(CStr(Item(intRow, intCol, False)), intPart)
        Else
            Return Item(intRow, intCol, False)
        End If
    End Function

    ''' <summary>
    ''' The third argument's type selects this overload: an Integer part here, while the Boolean
    ''' form above is the raw accessor. For PartialDate columns the date is turned into text at the
    ''' given precision before it is written.
    ''' </summary>
    Default Public WriteOnly Property Item(ByVal intRow As Integer, _
                                              ByVal intCol As Integer, _
                                              ByVal intPart As Integer) As Object
        Set(ByVal objValue As Object)
            If CType(ctlFlexGrid.Cols(CStr(intCol)).UserData, GridColumn).DataType = GridDataType.PartialDate Then _
                objValue = DatePartialToString(CDate(objValue), intPart)
            Item(intRow, intCol, False) = objValue
        End Set
    End Property

    ''' <summary>
    ''' With a column, returns that column's lookup info. Without one, returns the first column's
    ''' info that has a code table, or else whatever the last column holds. The returned object is
    ''' the one the column keeps, so clearing Search also clears it for the column.
    ''' </summary>
    Public ReadOnly Property LookUpInfo(Optional ByVal intCol As Integer = -1) As LookUpInfo
        Get
            Dim objLookUpInfo As LookUpInfo
            If intCol >= 0 Then
                objLookUpInfo = CType(ctlFlexGrid.Cols(CStr(intCol)).UserData, GridColumn).LookUpInfo
            Else
                Dim objColumn As Column
                For Each objColumn In ctlFlexGrid.Cols
                    objLookUpInfo = CType(objColumn.UserData, GridColumn).LookUpInfo
                    If Not objLookUpInfo Is Nothing AndAlso Len(objLookUpInfo.CodeTable) <> 0 Then Exit For
                Next
            End If
            If Not objLookUpInfo Is Nothing Then objLookUpInfo.Search = ""
            LookUpInfo = objLookUpInfo
        End Get
    End Property

    ''' <summary>
    ''' Chooses the style that later Item writes apply. An empty name, or
    ''' HeroApplication.IsColorAllItems being False, falls back to the white "Internal$" style.
    ''' Styles are found or created by name, and an existing style's back colour is overwritten.
    ''' </summary>
    Public Sub Color(ByVal strStyle As String, ByVal colValue As System.Drawing.Color)
        If Len(strStyle) = 0 Or Not HeroApplication.IsColorAllItems Then
            strStyle = "Internal$"
            colValue = System.Drawing.Color.White
        End If
        mobjCellStyle = CType(ctlFlexGrid.Styles.Item(strStyle), CellStyle)
        If mobjCellStyle Is Nothing Then mobjCellStyle = ctlFlexGrid.Styles.Add(strStyle)
        mobjCellStyle.BackColor = colValue
    End Sub

    ''' <summary>
    ''' Appends one grid column built from a GridColumn; called by the host during BuildLayout and
    ''' by LoadLayout. The GridColumn is kept in UserData, and the menus, key filters, lookups and
    ''' SaveLayout read it back from there.
    ''' </summary>
    Public Sub Column(ByVal objGridColumn As GridColumn)
        mblnOnChange = True
        Dim objColumn As Column = ctlFlexGrid.Cols.Add()
        objColumn.UserData = objGridColumn
        objColumn.Name = objGridColumn.Name
        ' Names must parse as integers because the rest of the control uses CInt(Name); a blank
        ' name takes the new column's position, e.g. "2" for the third column.
        If Len(objColumn.Name) = 0 Then objColumn.Name = CStr(ctlFlexGrid.Cols.Count - 1)
        objColumn.Caption = objGridColumn.Caption
        objColumn.Width = objGridColumn.Width
        With objGridColumn
            Select Case .DataType
                Case GridDataType.Integer
                    objColumn.DataType = mtypeInteger
                Case GridDataType.String
                    objColumn.DataType = mtypeString
                Case GridDataType.Date
                    objColumn.DataType = mtypeDate
                    ' Editable, writable date columns get width 78 and others 64.
                    objColumn.Width = CInt(IIf(ctlFlexGrid.AllowEditing And Not .OnlyRead, 78, 64))
                    objColumn.AllowResizing = False
                Case GridDataType.PartialDate
                    'Partial Date
                    objColumn.DataType = mtypeString
                    objColumn.Width = 62
                    objColumn.TextAlign = TextAlignEnum.RightCenter
                    ' MaxLength 10 fits a full day/month/year entry such as 01/12/2003;
                    ' SetupEditor applies it to the text box.
                    .MaxLength = 10
                    objColumn.AllowResizing = False
                Case GridDataType.Day
                    objColumn.DataType = mtypeDate
                    objColumn.Width = 30
                    objColumn.AllowResizing = False
                    objColumn.Format = "ddd"
                Case GridDataType.Time
                    objColumn.DataType = mtypeDate
                    objColumn.Width = CInt(IIf(ctlFlexGrid.AllowEditing And Not .OnlyRead, 66, 52))
                    objColumn.Format = "hh:mm tt"
                    objColumn.AllowResizing = False
                Case GridDataType.Boolean
                    objColumn.DataType = mtypeBoolean
                    ' Built from the caption's first letter followed by a semicolon, e.g. caption
                    ' "Paid" gives "P;".
                    objColumn.Format = Mid(objColumn.Caption, 1, 1) & ";"
                    objColumn.Width = CInt(IIf(.Width <> 0, .Width, 12))
                    objColumn.AllowResizing = False
                Case GridDataType.Decimal
                    objColumn.DataType = mtypeDecimal
                    objColumn.Format = "###,##0.00"
                    objColumn.Width = 60

                    objColumn.AllowResizing = False
                    .MaxLength = 10
                Case GridDataType.LookUpCode
                    objColumn.DataType = mtypeString
                    objColumn.AllowResizing = False
                Case GridDataType.SortData
                    objColumn.DataType = mtypeString
                    objColumn.AllowResizing = False
                    objColumn.Caption = ""
                    objColumn.Width = 18
                    .Caption = objColumn.Caption
                    .Description = "Sort"
                    ' A SortData column turns on dragging of rows as well as columns, and fixes
                    ' the first column.
                    ctlFlexGrid.AllowDragging = AllowDraggingEnum.Both
                    ctlFlexGrid.Cols.Fixed = 1 'otherwise, it also dragged.
            End Select
            ' NoSort turns sorting off for every column added afterwards.
            If mintSortData = NoSort Then ctlFlexGrid.AllowSorting = AllowSortingEnum.None
            ' The grid-level setting, which may have just been turned off, decides whether this
            ' column can sort.
            objColumn.AllowSorting = ctlFlexGrid.AllowSorting <> AllowSortingEnum.None
            ' With sorting allowed and no sort chosen, the code becomes 1, meaning ascending on
            ' the column named "0".
            If objColumn.AllowSorting And mintSortData = 0 Then mintSortData = 1
            ' Example: code 3 marks the column named "2" ascending; code -3 marks the same column
            ' descending.
            If mintSortData > 0 And CInt(objColumn.Name) = mintSortData - 1 Then _
                objColumn.Sort = SortFlags.Ascending
            If mintSortData < 0 And CInt(objColumn.Name) = -mintSortData - 1 Then _
                objColumn.Sort = SortFlags.Descending
            objColumn.Visible = Not .Hide
            objColumn.AllowEditing = Not .OnlyRead
        End With
        mblnOnChange = False
    End Sub

    Public Sub DeleteItem()
        mnuDelete_Click(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Empties the cells below the header but keeps the row count; Redraw is switched off around
    ''' it.
    ''' </summary>
    Private Sub Clear()
        If ctlFlexGrid.Rows.Count > 1 Then
            ctlFlexGrid.Redraw = False
            ctlFlexGrid.Clear(ClearFlags.Content, 1, 0, ctlFlexGrid.Rows.Count - 1, ctlFlexGrid.Cols.Count - 1)
            ctlFlexGrid.Redraw = True
        End If
    End Sub

    ''' <summary>
    ''' Clears the grid, sizes it to intRowCount data rows and blanks the last grid row, then raises
    ''' DataLoad for the host to fill cells through Item. Redraw stays off until objCellTimer_Tick
    ''' sorts, redraws and scrolls. Exceptions are swallowed.
    ''' </summary>
    Public Sub LoadData(ByVal intRowCount As Integer)
        Try
            ctlFlexGrid.Redraw = False
            Clear()
            RowCount = intRowCount
            'Initialize data
            Dim intRow, intCol As Integer
            intRow = ctlFlexGrid.Rows.Count - 1
            ' The last row is the append row in an editable grid, or the last data row in a
            ' read-only one; its style and content are reset before the host writes.
            If intRow <> 0 Then
                For intCol = 0 To ctlFlexGrid.Cols.Count - 1
                    ctlFlexGrid.SetCellStyle(intRow, intCol, "")
                    ctlFlexGrid.Item(intRow, CStr(intCol)) = Nothing
                Next
            End If

            If intRowCount <> 0 Then
                RaiseEvent DataLoad()
                ' Read-only grids mark the current row with the raised style once the data is in.
                If Not ctlFlexGrid.AllowEditing Then StyleRow() 'style sort
            ElseIf ctlFlexGrid.AllowEditing Then
                ' An empty editable grid puts the cursor on the append row with no column
                ' selected; ctlFlexGrid_Enter later picks column 0.
                ctlFlexGrid.Row = 1
                ctlFlexGrid.Col = -1
            End If
            ' The sort and the redraw wait for the timer, so they run after the current event has
            ' finished.
            objCellTimer.Start()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Builds the context menu in the fixed order the Menu constants expect, with 67 column entries
    ''' (00 to 66) after the common items. Column entry k toggles the grid column at position k. The
    ''' entry captions are filled in by MouseDown, which steps one entry per grid column, so the
    ''' grid must not have more columns than there are entries.
    ''' </summary>
    Private Sub BuildMenu()
        'Common
        Dim intColumn As Integer
        Dim objContextMenu As New ContextMenu
        Me.ContextMenu = objContextMenu
        objContextMenu.MenuItems.Add(New MenuItem("Edit", New EventHandler(AddressOf mnuEdit_Click), Shortcut.F2))
        objContextMenu.MenuItems.Add("-")
        objContextMenu.MenuItems.Add(New MenuItem("LookUp", New EventHandler(AddressOf mnuLookUp_Click), Shortcut.F9))
        objContextMenu.MenuItems.Add("-")
        objContextMenu.MenuItems.Add(New MenuItem("Delete Item", New EventHandler(AddressOf mnuDelete_Click), Shortcut.CtrlDel))
        'Reset
        objContextMenu.MenuItems.Add("Reset", New EventHandler(AddressOf mnuReset_Click))
        'Columns
        objContextMenu.MenuItems.Add("-")
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn00_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn01_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn02_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn03_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn04_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn05_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn06_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn07_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn08_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn09_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn10_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn11_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn12_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn13_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn14_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn15_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn16_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn17_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn18_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn19_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn20_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn21_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn22_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn23_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn24_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn25_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn26_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn27_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn28_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn29_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn30_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn31_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn32_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn33_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn34_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn35_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn36_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn37_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn38_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn39_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn40_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn41_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn42_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn43_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn44_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn45_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn46_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn47_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn48_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn49_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn50_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn51_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn52_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn53_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn54_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn55_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn56_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn57_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn58_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn59_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn60_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn61_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn62_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn63_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn64_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn65_Click))
        objContextMenu.MenuItems.Add(Nothing, New EventHandler(AddressOf mnuColumn66_Click))
        intColumn = MenuColumnsBeg 'Common
        Dim objMenuItem As MenuItem
        ' Every item starts hidden; MouseDown decides which ones to show for each right-click.
        For Each objMenuItem In objContextMenu.MenuItems
            objMenuItem.Visible = False
        Next
    End Sub

    Public Sub LookUpCode()
        mnuLookUp_Click(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Runs a lookup for the current cell after OkEdit allows it. With LookUpInfo it shows a LookUp
    ''' or LookUpCode dialog and writes back the code and description. Without it, date columns open
    ''' their picker, PartialDate columns show a message, and other columns hand the LookUp event to
    ''' the host. blnStartEdit is passed on to the host.
    ''' </summary>
    Private Sub LookUpExecute(Optional ByVal blnStartEdit As Boolean = False)
        If ctlFlexGrid.Row > 0 And ctlFlexGrid.Col >= 0 Then
            Dim objColumn As Column = ctlFlexGrid.Cols(ctlFlexGrid.Col)
            Dim objLookUpInfo As LookUpInfo = CType(objColumn.UserData, GridColumn).LookUpInfo
            Dim blnCancel As Boolean
            RaiseEvent OkEdit(blnCancel, ctlFlexGrid.Row - 1, CInt(objColumn.Name))
            If Not blnCancel Then
                If Not objLookUpInfo Is Nothing Then
                    ' The host may fill lookup data on demand before the dialog opens.
                    If objLookUpInfo.DataLoad Then RaiseEvent LookUpDataLoad(objLookUpInfo)

                    Dim objLookUp As _Interface.ILookUp
                    ' Inline Data takes precedence over a code table; with neither, no dialog
                    ' opens.
                    If Len(objLookUpInfo.Data) <> 0 Then
                        objLookUp = New LookUp
                    ElseIf Len(objLookUpInfo.CodeTable) <> 0 Then
                        objLookUp = New LookUpCode
                        CType(objLookUp, LookUpCode).Wild = objLookUpInfo.Wild
                    End If

                    If Not objLookUp Is Nothing Then
                        ' The search text is read from the configured column of the current row.
                        If objLookUpInfo.ColumnSearch >= 0 Then
                            objLookUpInfo.Search = CType(Item(ctlFlexGrid.Row - 1, objLookUpInfo.ColumnSearch, True), String)
                        End If
                        objLookUp.LookUpInfo = objLookUpInfo

                        Dim blnOk As Boolean
                        ' The dialog is shown even on a read-only column, but its result is used
                        ' only when the column allows editing.
                        If CType(objLookUp, Form).ShowDialog(Me) = DialogResult.OK And objColumn.AllowEditing Then
                            If objLookUpInfo.ColumnDescription >= 0 Then _
                                Item(ctlFlexGrid.Row - 1, objLookUpInfo.ColumnDescription, True) = objLookUp.Description
                            If objLookUpInfo.ColumnCode >= 0 Then
                                Item(ctlFlexGrid.Row - 1, objLookUpInfo.ColumnCode, True) = objLookUp.Code
                                ' blnOk stays False when there is no code column, so PostDE then
                                ' gets no DataSet.
                                blnOk = CheckUnique(objLookUpInfo.ColumnCode, objLookUpInfo)
                            End If
                            Dim objDataSet As DataSet 'Data
                            If Len(objLookUpInfo.CodeTable) <> 0 Then
                                ' Passes the dialog's DataSet to the host only for code-table
                                ' lookups whose code passed the duplicate check.
                                objDataSet = CType(IIf(blnOk, CType(objLookUp, _Interface.IData).DataSet, Nothing), DataSet)
                            End If
                            ' Reports the code column when there is one, otherwise the description
                            ' column.
                            RaiseEvent PostDE(ctlFlexGrid.Row - 1, _
                                             CInt(IIf(objLookUpInfo.ColumnCode >= 0, objLookUpInfo.ColumnCode, objLookUpInfo.ColumnDescription)), _
                                             objDataSet, objLookUp)
                        End If
                        CType(objLookUp, Form).Dispose()
                    End If 'If Not objLookUp Is Nothing Then
                Else
                    If mtypeDate.Equals(objColumn.DataType) Then
                        mnuEdit_Click(Me, Nothing)
                    Else
                        'Calendar Lookup
                        If CType(objColumn.UserData, GridColumn).DataType = GridDataType.PartialDate Then
                            MsgBox("Calendar lookup still ToDo.")
                        Else
                            RaiseEvent LookUp(ctlFlexGrid.Row - 1, CInt(ctlFlexGrid.Cols(ctlFlexGrid.Col).Name), blnStartEdit)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drops all columns and rebuilds them from the saved layout, or from the host when none is
    ''' stored, then asks the host to reload data. Unlike the Reset menu, this keeps the saved
    ''' layout.
    ''' </summary>
    Public Sub Reset()
        ctlFlexGrid.Cols.Count = 0
        If Not LoadLayout() Then RaiseEvent BuildLayout()
        RaiseEvent ReLoad()
    End Sub

    ''' <summary>
    ''' Used by read-only grids and the lookup menu. AutoLookUp columns run the lookup; other
    ''' columns raise Open with the data row and column Name.
    ''' </summary>
    Private Sub OpenExecute()
        If ctlFlexGrid.Row > 0 Then
            If CType(ctlFlexGrid.Cols(ctlFlexGrid.Col).UserData, GridColumn).AutoLookUp Then
                LookUpExecute()
            Else
                RaiseEvent Open(ctlFlexGrid.Row - 1, CInt(ctlFlexGrid.Cols(ctlFlexGrid.Col).Name))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the columns from the current user's saved layout, keyed by a fixed path, Proxy.User
    ''' and the host's key. It returns True if the key exists, and otherwise False so Grid_Load can
    ''' raise BuildLayout instead. Subkeys are named Col00, Col01 and so on: Mid(CStr(100 + 7), 2,
    ''' 2) gives "07". Subkeys are read in number order, so the saved column order, including any
    ''' drag reordering, is restored.
    ''' </summary>
    Private Function LoadLayout() As Boolean
        Dim strRegistryKey As String
        RaiseEvent RegistryKey(strRegistryKey)
        If Not strRegistryKey Is Nothing Then
            Dim objRegistryKey As Microsoft.Win32.RegistryKey
            objRegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Soldevo\HEROCMS\GridLayout\" & _
                                                                             Proxy.User & "\" & strRegistryKey)
            If Not objRegistryKey Is Nothing Then
                ' A missing SortData value converts to 0, letting Column choose the default sort.
                mintSortData = CInt(objRegistryKey.GetValue("SortData"))
                Dim intColumn As Integer
                For intColumn = 0 To objRegistryKey.SubKeyCount - 1
                    Dim objSubRegistryKey As Microsoft.Win32.RegistryKey, objGridColumn As GridColumn
                    objSubRegistryKey = objRegistryKey.OpenSubKey("Col" & Mid(CStr(100 + intColumn), 2, 2))
                    objGridColumn = New GridColumn
                    objGridColumn.Name = CStr(objSubRegistryKey.GetValue(CStr(LayoutIndex.Name)))
                    objGridColumn.DataType = CType(objSubRegistryKey.GetValue(CStr(LayoutIndex.DataType)), GridDataType)
                    objGridColumn.Caption = CStr(objSubRegistryKey.GetValue(CStr(LayoutIndex.Caption)))
                    objGridColumn.Description = CStr(objSubRegistryKey.GetValue(CStr(LayoutIndex.Description)))
                    objGridColumn.Width = CInt(objSubRegistryKey.GetValue(CStr(LayoutIndex.Width)))
                    objGridColumn.MaxLength = CInt(objSubRegistryKey.GetValue(CStr(LayoutIndex.MaxLength)))
                    objGridColumn.UpperCase = CBool(objSubRegistryKey.GetValue(CStr(LayoutIndex.UpperCase)))
                    ' The layout stores visibility, while GridColumn stores the opposite, Hide.
                    objGridColumn.Hide = Not CBool(objSubRegistryKey.GetValue(CStr(LayoutIndex.Visible)))
                    objGridColumn.OnlyRead = CBool(objSubRegistryKey.GetValue(CStr(LayoutIndex.OnlyRead)))
                    objGridColumn.AutoLookUp = CBool(objSubRegistryKey.GetValue(CStr(LayoutIndex.AutoLookUp)))
                    objGridColumn.Unique = CBool(objSubRegistryKey.GetValue(CStr(LayoutIndex.Unique)))
                    ' A LookUpName value exists only when SaveLayout found lookup info on the
                    ' column, so its presence decides whether to rebuild a LookUpInfo.
                    If Not objSubRegistryKey.GetValue(CStr(LayoutIndex.LookUpName)) Is Nothing Then
                        Dim objLookUpInfo As New LookUpInfo
                        objGridColumn.LookUpInfo = objLookUpInfo
                        objLookUpInfo.Name = CStr(objSubRegistryKey.GetValue(CStr(LayoutIndex.LookUpName)))
                        objLookUpInfo.Height = CInt(objSubRegistryKey.GetValue(CStr(LayoutIndex.LookUpHeight)))
                        objLookUpInfo.Width = CInt(objSubRegistryKey.GetValue(CStr(LayoutIndex.LookUpWidth)))
                        objLookUpInfo.WidthCode = CInt(objSubRegistryKey.GetValue(CStr(LayoutIndex.LookUpWidthCode)))
                        objLookUpInfo.ColumnCode = CInt(objSubRegistryKey.GetValue(CStr(LayoutIndex.LookUpColumnCode)))
                        objLookUpInfo.ColumnDescription = CInt(objSubRegistryKey.GetValue(CStr(LayoutIndex.LookUpColumnDescription)))
                        objLookUpInfo.ColumnSearch = CInt(objSubRegistryKey.GetValue(CStr(LayoutIndex.LookUpColumnSearch)))
                        objLookUpInfo.Data = CStr(objSubRegistryKey.GetValue(CStr(LayoutIndex.LookUpData)))
                        objLookUpInfo.DataLoad = CBool(objSubRegistryKey.GetValue(CStr(LayoutIndex.LookUpDataLoad)))
                        objLookUpInfo.CodeTable = CStr(objSubRegistryKey.GetValue(CStr(LayoutIndex.LookUpCodeTable)))
                        objLookUpInfo.DataSet = CInt(objSubRegistryKey.GetValue(CStr(LayoutIndex.LookUpDataSet)))
                        objLookUpInfo.Wild = CBool(objSubRegistryKey.GetValue(CStr(LayoutIndex.LookUpWild)))
                    End If
                    objSubRegistryKey.Close()
                    Column(objGridColumn)
                Next
                objRegistryKey.Close()
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the current column order, widths, visibility and settings over the user's saved
    ''' layout. The old key tree is deleted and recreated, so columns removed since the last save
    ''' leave no stale subkeys. Runs after column drag, resize, sort, visibility toggle and the
    ''' Reset menu.
    ''' </summary>
    Private Sub SaveLayout()
        Dim strRegistryKey As String
        RaiseEvent RegistryKey(strRegistryKey)
        If Not strRegistryKey Is Nothing Then
            Dim objRegistryKey As Microsoft.Win32.RegistryKey
            objRegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Soldevo\HEROCMS\GridLayout\" & _
                                                                   Proxy.User & _
                                                                   "\" & strRegistryKey)
            If Not objRegistryKey Is Nothing Then
                ' The open key is closed before its tree is deleted.
                objRegistryKey.Close()
                Microsoft.Win32.Registry.CurrentUser. _
                    DeleteSubKeyTree("Software\Soldevo\HEROCMS\GridLayout\" & _
                                     Proxy.User & _
                                     "\" & strRegistryKey)
            End If
            objRegistryKey = Microsoft.Win32.Registry.CurrentUser. _
                                CreateSubKey("Software\Soldevo\HEROCMS\GridLayout\" & _
                                             Proxy.User & _
                                             "\" & strRegistryKey)
            Dim objColumn As Column
            Dim intColumn As Integer
            For Each objColumn In ctlFlexGrid.Cols
                ' Stores the sort in the SortData encoding, e.g. the column named "4" sorted
                ' descending is saved as -5. With no sorted column the value is absent and loads
                ' as 0.
                If objColumn.Sort <> SortFlags.None Then
                    objRegistryKey.SetValue("SortData", _
                                            CObj(CInt(IIf(objColumn.Sort = SortFlags.Ascending, CInt(objColumn.Name) + 1, _
                                                                                                 -CInt(objColumn.Name) - 1))))
                End If
                With objColumn
                    Dim objSubRegistryKey As Microsoft.Win32.RegistryKey, objGridColumn As GridColumn
                    ' Subkeys are numbered by current grid position, so the next load recreates
                    ' columns in the order the user left them.
                    objSubRegistryKey = objRegistryKey.CreateSubKey("Col" & Mid(CStr(100 + intColumn), 2, 2))
                    ' The Name, which is the host's column number, is saved unchanged, so Item
                    ' keeps working after reordering.
                    objSubRegistryKey.SetValue(CStr(LayoutIndex.Name), objColumn.Name)
                    objGridColumn = CType(.UserData, GridColumn)
                    objSubRegistryKey.SetValue(CStr(LayoutIndex.DataType), CInt(objGridColumn.DataType))
                    ' Takes the caption from the header cell at this grid position rather than
                    ' from the GridColumn.
                    objSubRegistryKey.SetValue(CStr(LayoutIndex.Caption), ctlFlexGrid.Item(0, intColumn))
                    objSubRegistryKey.SetValue(CStr(LayoutIndex.Description), objGridColumn.Description)
                    objSubRegistryKey.SetValue(CStr(LayoutIndex.Width), objColumn.Width)
                    objSubRegistryKey.SetValue(CStr(LayoutIndex.MaxLength), objGridColumn.MaxLength)
                    objSubRegistryKey.SetValue(CStr(LayoutIndex.UpperCase), objGridColumn.UpperCase)
                    objSubRegistryKey.SetValue(CStr(LayoutIndex.Visible), objColumn.Visible)
                    ' OnlyRead is saved from the grid column's AllowEditing, which Column set from
                    ' GridColumn.OnlyRead.
                    objSubRegistryKey.SetValue(CStr(LayoutIndex.OnlyRead), Not objColumn.AllowEditing)
                    objSubRegistryKey.SetValue(CStr(LayoutIndex.AutoLookUp), objGridColumn.AutoLookUp)
                    objSubRegistryKey.SetValue(CStr(LayoutIndex.Unique), objGridColumn.Unique)
                    Dim objLookUpInfo As LookUpInfo
                    objLookUpInfo = objGridColumn.LookUpInfo
                    If Not objLookUpInfo Is Nothing Then
                        objSubRegistryKey.SetValue(CStr(LayoutIndex.LookUpName), objLookUpInfo.Name)
                        objSubRegistryKey.SetValue(CStr(LayoutIndex.LookUpHeight), objLookUpInfo.Height)
                        objSubRegistryKey.SetValue(CStr(LayoutIndex.LookUpWidth), objLookUpInfo.Width)
                        objSubRegistryKey.SetValue(CStr(LayoutIndex.LookUpWidthCode), objLookUpInfo.WidthCode)
                        objSubRegistryKey.SetValue(CStr(LayoutIndex.LookUpColumnCode), objLookUpInfo.ColumnCode)
                        objSubRegistryKey.SetValue(CStr(LayoutIndex.LookUpColumnDescription), objLookUpInfo.ColumnDescription)
                        objSubRegistryKey.SetValue(CStr(LayoutIndex.LookUpColumnSearch), objLookUpInfo.ColumnSearch)
                        objSubRegistryKey.SetValue(CStr(LayoutIndex.LookUpData), objLookUpInfo.Data)
                        objSubRegistryKey.SetValue(CStr(LayoutIndex.LookUpDataLoad), objLookUpInfo.DataLoad)
                        objSubRegistryKey.SetValue(CStr(LayoutIndex.LookUpCodeTable), objLookUpInfo.CodeTable)
                        objSubRegistryKey.SetValue(CStr(LayoutIndex.LookUpDataSet), objLookUpInfo.DataSet)
                        objSubRegistryKey.SetValue(CStr(LayoutIndex.LookUpWild), objLookUpInfo.Wild)
                    End If
                    objSubRegistryKey.Close()
                End With
                intColumn += 1
            Next
            objRegistryKey.Close()
        End If
    End Sub

    ''' <summary>
    ''' Marks the current row in a read-only grid. It saves each cell's style into mobjCellStyles,
    ''' then applies a raised copy whose name is the prefix followed by the base style's name. Each
    ''' copy is created once and reused. A cell with no style gets a copy named by the prefix alone.
    ''' </summary>
    Private Sub StyleRow()
        Dim intCol As Integer
        mobjCellStyles.Clear()
        For intCol = 0 To ctlFlexGrid.Cols.Count - 1
            Dim objCellStyle, objCellStyleFocus As CellStyle
            Dim strName As String
            objCellStyle = CType(ctlFlexGrid.GetCellStyle(ctlFlexGrid.Row, intCol), CellStyle)
            mobjCellStyles.Add(objCellStyle)
            If Not objCellStyle Is Nothing Then strName = objCellStyle.Name
            objCellStyleFocus = ctlFlexGrid.Styles.Item(PrefixCurrentRowStyle & strName)
            If objCellStyleFocus Is Nothing Then
                ' The new style is based on the cell's style, so it keeps colours and alignment
                ' and adds only the raised text effect.
                objCellStyleFocus = ctlFlexGrid.Styles.Add(PrefixCurrentRowStyle & strName, objCellStyle)
                objCellStyleFocus.TextEffect = TextEffectEnum.Raised
            End If
            ctlFlexGrid.SetCellStyle(ctlFlexGrid.Row, intCol, objCellStyleFocus)
        Next
    End Sub

    ''' <summary>
    ''' Runs the deferred sort and redraw at once instead of waiting for the timer.
    ''' </summary>
    Public Sub SortForce()
        objCellTimer_Tick(Me, Nothing)
    End Sub

    Private Sub Grid_Enter(ByVal sender As Object, ByVal e As EventArgs) _
                           Handles MyBase.Enter
        mblnHasFocus = True
    End Sub

    Private Sub Grid_Leave(ByVal sender As Object, ByVal e As EventArgs) _
                           Handles MyBase.Leave
        mblnHasFocus = False
        ' Leaving the control commits any open cell edit, so AfterEdit runs before focus moves
        ' elsewhere.
        FinishEditing()
    End Sub

    ''' <summary>
    ''' Sets up the control in an order the rest of it depends on. The Type objects come first
    ''' because Column and Item compare against them. The host's IsEditable answer then fixes
    ''' editing, sorting and Tab behaviour, and its RegistryKey answer fixes dragging and resizing.
    ''' Next come the sort code, the columns from the saved layout or BuildLayout, and the menu;
    ''' finally an empty row set is installed.
    ''' </summary>
    Private Sub Grid_Load(ByVal sender As Object, ByVal e As EventArgs) _
                          Handles MyBase.Load
        mtypeInteger = Type.GetType("System.Int32")
        mtypeString = Type.GetType("System.String")
        mtypeDate = Type.GetType("System.DateTime")
        mtypeBoolean = Type.GetType("System.Boolean")
        mtypeDecimal = Type.GetType("System.Decimal")

        mobjCellStyles = New ArrayList

        Dim blnEdit As Boolean
        RaiseEvent IsEditable(blnEdit)
        ctlFlexGrid.AllowEditing = blnEdit
        ' Editable grids never sort on header clicks; read-only grids sort by one column.
        ctlFlexGrid.AllowSorting = CType(IIf(Not blnEdit, AllowSortingEnum.SingleColumn, AllowSortingEnum.None), AllowSortingEnum)
        ctlFlexGrid.KeyActionTab = CType(IIf(blnEdit, KeyActionEnum.MoveAcross, KeyActionEnum.None), KeyActionEnum)

        Dim strRegistryKey As String
        RaiseEvent RegistryKey(strRegistryKey)

        ' Without a registry key there is nowhere to save a layout, so dragging and resizing stay
        ' off.
        ctlFlexGrid.AllowDragging = CType(IIf(strRegistryKey Is Nothing, AllowDraggingEnum.None, AllowDraggingEnum.Columns), AllowDraggingEnum)
        ctlFlexGrid.AllowResizing = CType(IIf(strRegistryKey Is Nothing, AllowResizingEnum.None, AllowResizingEnum.Columns), AllowResizingEnum)

        Dim intSortData As Integer
        'mintSortData is studied down the line, so thus intSortData
        RaiseEvent SortData(mintSortData)
        ' Keeps the host's sort code, because LoadLayout below overwrites mintSortData with the
        ' saved one.
        intSortData = mintSortData

        If Not LoadLayout() Then RaiseEvent BuildLayout()

        ' The host's NoSort wins over any saved sort, because LoadLayout may have replaced
        ' mintSortData with the saved value.
        If intSortData = NoSort Then
            mintSortData = intSortData
            ctlFlexGrid.AllowSorting = AllowSortingEnum.None
        End If

        ' No column is selected until the grid is entered; ctlFlexGrid_Enter then picks column 0.
        If blnEdit Then ctlFlexGrid.Col = -1
        Call BuildMenu()
        ' RowCount 0 leaves the header only, plus the append row when editable.
        RowCount = 0
    End Sub

    ''' <summary>
    ''' One-shot timer started by LoadData and called by SortForce. In a sortable grid it re-applies
    ''' the column sort and returns the cursor to a row. It then turns redraw back on and scrolls
    ''' the current cell into view.
    ''' </summary>
    Private Sub objCellTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) _
                                  Handles objCellTimer.Tick
        objCellTimer.Stop()
        If ctlFlexGrid.AllowSorting = AllowSortingEnum.SingleColumn Then
            Dim intColumn As Integer
            For intColumn = 0 To ctlFlexGrid.Cols.Count - 1
                ' MouseDown clears the sort flag on every column but the one clicked, so this
                ' usually sorts by one column.
                If ctlFlexGrid.Cols(intColumn).Sort <> SortFlags.None Then
                    ctlFlexGrid_BeforeSort(Me, Nothing)
                    mblnOnSort = True
                    ctlFlexGrid.Sort(SortFlags.UseColSort, intColumn)
                    mblnOnSort = False
                    Dim intRow As Integer
                    ' The Row getter returns the stored index (UserData), and the setter below
                    ' takes it as a position. For example, a cursor on a row stored as 4 ends up
                    ' at grid row 5 after the sort.
                    intRow = Row
                    ' Passing through the header makes the next assignment a real row change, so
                    ' AfterRowColChange runs and restyles the row even if the target equals the
                    ' old row.
                    If ctlFlexGrid.Rows.Count > 1 Then ctlFlexGrid.Row = 0
                    Row = intRow '1 is due to title bar or adding row.
                End If
            Next
        End If
        ' Turns redraw back on after LoadData switched it off.
        ctlFlexGrid.Redraw = True
        'Need scroll depending upon row changed.
        ctlFlexGrid.ShowCell(ctlFlexGrid.Row + CInt(IIf(ctlFlexGrid.AllowEditing, 1, 0)), ctlFlexGrid.Col)
    End Sub

    ''' <summary>
    ''' Runs the lookup that StartEdit cancelled the in-place edit for, once StartEdit has returned;
    ''' mblnStartEdit tells whether the click was a slow second click.
    ''' </summary>
    Private Sub objLookUpTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles objLookUpTimer.Tick
        objLookUpTimer.Stop()
        LookUpExecute(mblnStartEdit)
    End Sub

    Private Sub ctlFlexGrid_AfterDragColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles ctlFlexGrid.AfterDragColumn
        Call SaveLayout()
    End Sub

    ''' <summary>
    ''' Runs once the editor commits. It uses the row and column saved in StartEdit, fills an empty
    ''' numeric cell with 0, and compares the value with the one saved when editing began. If the
    ''' value changed, it normalizes partial dates, runs the duplicate check and either starts a
    ''' code lookup or raises PostDE. An emptied cell also clears its description. mintEditRow is
    ''' reset to 0 at the end.
    ''' </summary>
    Private Sub ctlFlexGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles ctlFlexGrid.AfterEdit
        Dim objColumn As Column = ctlFlexGrid.Cols(mintEditCol)
        Dim intCol As Integer = CInt(objColumn.Name)

        If (mtypeInteger.Equals(objColumn.DataType) Or mtypeDecimal.Equals(objColumn.DataType)) _
           And Item(e.Row - 1, CInt(ctlFlexGrid.Cols(e.Col).Name), True) Is Nothing Then
            Item(mintEditRow - 1, intCol, True) = 0
        End If

        Dim objValue As Object, strText As String
        objValue = Item(mintEditRow - 1, intCol, True)
        strText = CStr(objValue)

        ' An unchanged value raises nothing and starts no lookup.
        If Not mobjEditData.Equals(objValue) Then
            Dim objLookUpInfo As LookUpInfo
            objLookUpInfo = CType(objColumn.UserData, GridColumn).LookUpInfo

            If Len(strText) <> 0 Then
                'Partial Date.
                If CType(objColumn.UserData, GridColumn).DataType = GridDataType.PartialDate Then

                    Dim dtmDate As Date
                    Dim intPart As Integer
                    ' Rewrites typed partial dates in the standard form at the precision typed.
                    ' For example, "1122003" becomes day 1, month 12, year 2003, and is shown
                    ' using the short date format.
                    dtmDate = StringToDatePartial(strText, intPart)
                    Item(mintEditRow - 1, intCol, True) = _
                        DatePartialToString(dtmDate, intPart)
                End If 'Partial date

                ' The duplicate check runs first in every case because plain And evaluates both
                ' sides. A code lookup starts only for a unique value in a column with a code
                ' table; otherwise the host gets PostDE straight away.
                If CheckUnique(intCol, objLookUpInfo) And Not objLookUpInfo Is Nothing AndAlso Len(objLookUpInfo.CodeTable) <> 0 Then
                    ' When asynchronous, the description and PostDE arrive later from
                    ' objProxyInvoke.
                    CodeAsyncRead(objLookUpInfo, strText)
                Else
                    RaiseEvent PostDE(mintEditRow - 1, intCol, Nothing, Nothing)
                End If
            Else
                If Not objLookUpInfo Is Nothing AndAlso objLookUpInfo.ColumnDescription >= 0 Then _
                    Item(mintEditRow - 1, objLookUpInfo.ColumnDescription, True) = Nothing
                RaiseEvent PostDE(mintEditRow - 1, intCol, Nothing, Nothing)
            End If
        End If

        mintEditRow = 0
    End Sub

    Private Sub ctlFlexGrid_AfterScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles ctlFlexGrid.AfterScroll
        RaiseEvent AfterScroll()
    End Sub

    Private Sub ctlFlexGrid_AfterResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles ctlFlexGrid.AfterResizeColumn
        Call SaveLayout()
    End Sub

    ''' <summary>
    ''' Handles two things. In an editable grid, landing on the append row with a column selected
    ''' turns it into a data row, adds a new blank row below it and raises DefaultLoad. When the row
    ''' changes, RowChange gets the new data index and, in read-only grids outside a sort, the
    ''' raised style moves from the old row to the new one.
    ''' </summary>
    Private Sub ctlFlexGrid_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) _
                                              Handles ctlFlexGrid.AfterRowColChange
        If ctlFlexGrid.AllowEditing And Not mblnOnChange _
           And ctlFlexGrid.Row = RowCount + 1 And ctlFlexGrid.Col >= 0 Then
            ' Example: with 3 data rows (Rows.Count 5), moving to grid row 4 makes RowCount 4 and
            ' Rows.Count 6; grid row 4 becomes data row 3 and grid row 5 is the new blank row.
            RowCount = RowCount + 1
            Dim objColumn As Column
            Dim objValue As Object

            For Each objColumn In ctlFlexGrid.Cols
                objValue = Nothing
                If mtypeInteger.Equals(objColumn.DataType) Then
                    objValue = 0
                ElseIf mtypeDecimal.Equals(objColumn.DataType) Then
                    objValue = 0
                End If
                ' Writing through Item also stamps UserData on the new row, which the Row property
                ' relies on.
                Item(RowCount - 1, CInt(objColumn.Name), True) = objValue
            Next
            RaiseEvent DefaultLoad()
        End If

        If e.NewRange.BottomRow > 0 And e.OldRange.BottomRow <> e.NewRange.BottomRow Then
            RaiseEvent RowChange(e.NewRange.BottomRow - 1)
            If Not ctlFlexGrid.AllowEditing And Not mblnOnSort Then
                ' The old row may be gone after a reload or delete, so its styles are restored
                ' only while it still exists.
                If e.OldRange.BottomRow > 0 And e.OldRange.BottomRow < ctlFlexGrid.Rows.Count Then
                    Dim intCol As Integer
                    For intCol = 0 To ctlFlexGrid.Cols.Count - 1
                        ctlFlexGrid.SetCellStyle(e.OldRange.BottomRow, intCol, CType(mobjCellStyles.Item(intCol), CellStyle))
                    Next
                End If
                If e.NewRange.BottomRow > 0 Then StyleRow() 'style sort
            End If
        End If
    End Sub

    ''' <summary>
    ''' A new sort is saved to the layout, and the cursor moves to the first data row.
    ''' </summary>
    Private Sub ctlFlexGrid_AfterSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles ctlFlexGrid.AfterSort
        Call SaveLayout()
        If RowCount <> 0 Then Row = 0
    End Sub

    ''' <summary>
    ''' Puts back the current row's original styles before rows move, so the raised style does not
    ''' travel with the row. objCellTimer_Tick also calls it directly with no arguments.
    ''' </summary>
    Private Sub ctlFlexGrid_BeforeSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles ctlFlexGrid.BeforeSort
        If RowCount <> 0 Then
            'style sort
            Dim intCol As Integer
            For intCol = 0 To ctlFlexGrid.Cols.Count - 1
                ctlFlexGrid.SetCellStyle(ctlFlexGrid.Row, intCol, CType(mobjCellStyles.Item(intCol), CellStyle))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Asks the host before the cursor moves onto the append row; an unhandled OkAppend leaves
    ''' False and cancels the move. A grid with no data rows has its append row at grid row 1, which
    ''' this check skips, so the first row is appended without asking.
    ''' </summary>
    Private Sub ctlFlexGrid_BeforeRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) _
                                               Handles ctlFlexGrid.BeforeRowColChange
        If ctlFlexGrid.AllowEditing And e.NewRange.BottomRow > 1 And e.NewRange.BottomRow = RowCount + 1 Then
            Dim blnOkAppend As Boolean
            RaiseEvent OkAppend(blnOkAppend)
            e.Cancel = Not blnOkAppend
        End If
    End Sub

    ''' <summary>
    ''' Checks each keystroke in the editor. Decimal text whose whole part exceeds 999999 or that
    ''' has more than two decimals is replaced by the cell's stored value: "12.345" and "1234567"
    ''' are both reverted. The result goes to the editor and the cell right away and is reported
    ''' through DEChange.
    ''' </summary>
    Private Sub ctlFlexGrid_ChangeEdit(ByVal sender As Object, ByVal e As EventArgs) Handles ctlFlexGrid.ChangeEdit
        'Online Input Validation
        If Not ctlFlexGrid.Editor Is Nothing Then
            Dim strText As String = ctlFlexGrid.Editor.Text
            Dim objColumn As Column = ctlFlexGrid.Cols(mintEditCol)

            If mtypeInteger.Equals(objColumn.DataType) Then
                If Len(strText) = 0 Then strText = Nothing
            ElseIf mtypeDecimal.Equals(objColumn.DataType) Then
                Dim intPoint As Integer = InStr(1, strText, ".")
                Dim lngAmount As Long
                Try
                    ' The leading "0" lets empty text convert; text that cannot convert becomes
                    ' 1000000, which exceeds the limit and forces a revert.
                    lngAmount = CLng("0" & strText)
                Catch
                    lngAmount = 1000000
                End Try
                If lngAmount > 999999 Or intPoint <> 0 And (Len(strText) - intPoint) > 2 Then
                    strText = CStr(Item(mintEditRow - 1, CInt(objColumn.Name), True))
                ElseIf Len(strText) = 0 Then
                    strText = Nothing
                End If
            End If

            ctlFlexGrid.Editor.Text = strText
            Item(mintEditRow - 1, CInt(objColumn.Name), True) = strText
            RaiseEvent DEChange(mintEditRow - 1, CInt(objColumn.Name), strText)
        End If
    End Sub

    Private Sub ctlFlexGrid_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctlFlexGrid.Click
        mdtmClicked = Now
    End Sub

    'DoubleClicked
    Private Sub ctlFlexGrid_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ctlFlexGrid.DoubleClick
        If ctlFlexGrid.Row = ctlFlexGrid.MouseRow Then
            If ctlFlexGrid.AllowEditing Then
                If Not CType(ctlFlexGrid.Cols(ctlFlexGrid.Col).UserData, GridColumn).AutoLookUp Then
                    FinishEditing()
                    LookUpExecute()
                End If
            Else
                OpenExecute()
            End If
        End If
    End Sub

    Private Sub ctlFlexGrid_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles ctlFlexGrid.Enter
        ' An editable grid entered with no column selected starts in column 0.
        If ctlFlexGrid.AllowEditing And ctlFlexGrid.Col < 0 Then ctlFlexGrid.Col = 0
    End Sub

    ''' <summary>
    ''' Enter opens the current row in read-only grids. Tab moves to the next or previous visible
    ''' column in the same row, skipping hidden ones. Past either end it moves focus to the next or
    ''' previous control. Past the right end it also continues scanning from the first column; past
    ''' the left end it stops.
    ''' </summary>
    Private Sub ctlFlexGrid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ctlFlexGrid.KeyDown
        If e.KeyCode = Keys.Enter And Not ctlFlexGrid.AllowEditing Then OpenExecute()

        'MoveAcross vs MoveDown
        If e.KeyCode = Keys.Tab Then
            Dim intCol As Integer
            intCol = ctlFlexGrid.Col
            Do
                intCol += CInt(IIf(e.Shift, -1, 1))

                If intCol < 0 Or intCol > ctlFlexGrid.Cols.Count - 1 Then
                    Parent.SelectNextControl(Me, Not e.Shift, True, True, True)

                    If intCol < 0 Then
                        Exit Do
                    Else
                        intCol = -1
                    End If
                ElseIf ctlFlexGrid.Cols(intCol).Visible Then
                    ctlFlexGrid.Select(ctlFlexGrid.Row, intCol, ctlFlexGrid.Row, intCol, True)
                    Exit Do
                End If
            Loop

            ' Stops the grid from also handling Tab itself.
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Filters key presses while editing. PartialDate columns accept digits, "/" and backspace.
    ''' Integer columns and fixed-width string columns, such as lookup-code columns, accept digits
    ''' and backspace. Decimal columns accept digits, "." and backspace. In a date column, backspace
    ''' clears the date at once and raises PostDE.
    ''' </summary>
    Private Sub ctlFlexGrid_KeyPressEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyPressEditEventArgs) _
                                         Handles ctlFlexGrid.KeyPressEdit
        Dim objColumn As Column = ctlFlexGrid.Cols(e.Col)

        If CType(objColumn.UserData, GridColumn).DataType = GridDataType.PartialDate Then
            e.Handled = CStr(e.KeyChar) <> "/" And e.KeyChar <> Chr(8) And _
                        CStr(e.KeyChar) < "0" Or CStr(e.KeyChar) > "9"
        ElseIf mtypeInteger.Equals(objColumn.DataType) Or _
               mtypeString.Equals(objColumn.DataType) And Not objColumn.AllowResizing Then
            e.Handled = e.KeyChar <> Chr(8) And _
                        CStr(e.KeyChar) < "0" Or CStr(e.KeyChar) > "9"
        ElseIf mtypeDate.Equals(objColumn.DataType) And e.KeyChar = Chr(8) Then
            FinishEditing()
            Item(e.Row - 1, CInt(objColumn.Name), True) = Nothing
            RaiseEvent PostDE(e.Row - 1, CInt(objColumn.Name), Nothing, Nothing)
        ElseIf mtypeDecimal.Equals(objColumn.DataType) Then
            e.Handled = e.KeyChar <> Chr(8) And CStr(e.KeyChar) <> "." And _
                        (CStr(e.KeyChar) < "0" Or CStr(e.KeyChar) > "9")
        End If
    End Sub

    ''' <summary>
    ''' A left click on the header clears the sort flag of every other column, keeping the sort to
    ''' one column. Any other button chooses which menu items to show. A resizable header gets Reset
    ''' and one entry per column, captioned with the column's Description and checked when visible.
    ''' A data row in an editable grid is selected and gets the common items 0 to 4. Anywhere else
    ''' shows nothing.
    ''' </summary>
    Private Sub ctlFlexGrid_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ctlFlexGrid.MouseDown
        'Sort
        If e.Button = MouseButtons.Left Then
            If ctlFlexGrid.MouseRow = 0 Then
                Dim intColumn As Integer
                For intColumn = 0 To ctlFlexGrid.Cols.Count - 1
                    If intColumn <> ctlFlexGrid.MouseCol Then ctlFlexGrid.Cols(intColumn).Sort = SortFlags.None
                Next
            End If
        Else
            'ContextMenu
            Dim intMenu2, intMenu3, intMenu4 As Integer

            If ctlFlexGrid.AllowResizing = AllowResizingEnum.Columns And ctlFlexGrid.MouseRow = 0 Then
                'MenuColumns
                intMenu2 = MenuColumnsBeg
                Dim objColumn As Column
                For Each objColumn In ctlFlexGrid.Cols
                    Dim objMenuItem As MenuItem
                    objMenuItem = ContextMenu.MenuItems.Item(intMenu2)
                    objMenuItem.Text = CType(objColumn.UserData, GridColumn).Description
                    objMenuItem.Checked = objColumn.Visible
                    intMenu2 += 1
                Next
                intMenu3 = MenuAlternateBeg
                ' Items from Reset at index 5 up to the last used column entry are shown; entries
                ' beyond the grid's column count stay hidden.
                intMenu4 = MenuColumnsBeg + ctlFlexGrid.Cols.Count
            ElseIf ctlFlexGrid.AllowEditing And ctlFlexGrid.MouseRow > 0 And ctlFlexGrid.MouseRow <= RowCount Then
                ctlFlexGrid.Row = ctlFlexGrid.MouseRow
                intMenu3 = 0
                intMenu4 = MenuAlternateBeg 'Common
            Else
                intMenu3 = 0
                intMenu4 = 0
            End If

            intMenu2 = 0
            Dim objMenuItem2 As MenuItem
            For Each objMenuItem2 In ContextMenu.MenuItems
                ' An item whose text is "Notes" stays hidden whatever range is chosen.
                objMenuItem2.Visible = intMenu2 >= intMenu3 And intMenu2 < intMenu4 And Not objMenuItem2.Text = "Notes"
                intMenu2 += 1
            Next
        End If
    End Sub

    Private Sub ctlFlexGrid_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ctlFlexGrid.MouseMove
        HeroApplication.Action()
    End Sub

    ''' <summary>
    ''' Configures the editor the grid is about to show. Text boxes take the column's MaxLength (0
    ''' leaves the limit unset) and upper-casing. Date pickers take the empty-date value as their
    ''' minimum and system colours, and show a spinner instead of a calendar for columns formatted
    ''' "hh:mm tt", which Column gives to Time columns.
    ''' </summary>
    Private Sub ctlFlexGrid_SetupEditor(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) _
                                        Handles ctlFlexGrid.SetupEditor
        Dim objColumn As Column = ctlFlexGrid.Cols(e.Col)
        If TypeOf ctlFlexGrid.Editor Is TextBox Then
            Dim intMaxLength As Integer = CType(objColumn.UserData, GridColumn).MaxLength
            If intMaxLength <> 0 Then CType(ctlFlexGrid.Editor, TextBox).MaxLength = intMaxLength
            CType(ctlFlexGrid.Editor, TextBox).CharacterCasing = _
                CType(IIf(CType(objColumn.UserData, GridColumn).UpperCase, CharacterCasing.Upper, CharacterCasing.Normal), CharacterCasing)
        ElseIf TypeOf ctlFlexGrid.Editor Is DateTimePicker Then
            Dim objDateTimePicker As DateTimePicker
            objDateTimePicker = CType(ctlFlexGrid.Editor, DateTimePicker)
            objDateTimePicker.MinDate = #12/30/1899#
            objDateTimePicker.CalendarForeColor = SystemColors.ControlText
            objDateTimePicker.CalendarMonthBackground = SystemColors.Window
            objDateTimePicker.CalendarTitleBackColor = SystemColors.ActiveCaption
            objDateTimePicker.CalendarTitleForeColor = SystemColors.ActiveCaptionText
            objDateTimePicker.CalendarTrailingForeColor = SystemColors.GrayText

            objDateTimePicker.ShowUpDown = (objColumn.Format = "hh:mm tt")

        End If
    End Sub

    ''' <summary>
    ''' Lets the host veto the edit through OkEdit. AutoLookUp columns are never edited in place:
    ''' the edit is cancelled and the lookup timer started. Other columns record the grid row, grid
    ''' column and starting value that AfterEdit and ChangeEdit use.
    ''' </summary>
    Private Sub ctlFlexGrid_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) _
                                      Handles ctlFlexGrid.StartEdit
        Dim objColumn As Column = ctlFlexGrid.Cols(e.Col)
        Dim intCol As Integer = CInt(objColumn.Name)

        Dim blnCancel As Boolean
        RaiseEvent OkEdit(blnCancel, e.Row - 1, intCol)
        If blnCancel Then
            e.Cancel = True
        Else
            If CType(objColumn.UserData, GridColumn).AutoLookUp Then
                e.Cancel = True
                Dim objTimeSpan As TimeSpan
                objTimeSpan = Now.Subtract(mdtmClicked)
                objLookUpTimer.Start()

                ' True when the last click is older than the double-click time, e.g. 800 ms
                ' against 500 ms. Days in the TimeSpan are not counted.
                mblnStartEdit = objTimeSpan.Hours * 3600000 + _
                                objTimeSpan.Minutes * 60000 + _
                                objTimeSpan.Seconds * 1000 + _
                                objTimeSpan.Milliseconds > DoubleClickTime
            Else
                mintEditRow = e.Row
                mintEditCol = e.Col
                mobjEditData = Item(mintEditRow - 1, intCol, True)
            End If
        End If
    End Sub

#Region "   Context Menu  "

    ''' <summary>
    ''' Toggles the visibility of the column at grid position intIndex, the same position MouseDown
    ''' used to caption menu entry 7 + intIndex, then saves the layout.
    ''' </summary>
    Private Sub mnuColumn_Click(ByVal intIndex As Integer)
        With ctlFlexGrid.Cols(intIndex)
            .Visible = Not .Visible
        End With
        Call SaveLayout()
    End Sub

    ''' <summary>
    ''' After confirmation, discards the columns and the saved layout, rebuilds the columns from the
    ''' host's BuildLayout, saves that as the new layout and asks the host to reload data.
    ''' </summary>
    Private Sub mnuReset_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs)
        Dim strCaption As String
        RaiseEvent Caption(strCaption)
        If MsgBoxResult.Ok = MsgBox("Are you sure you want to discard " & _
                                    "current edit and reset the changes made to the columns?", _
                                  MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, _
                                  strCaption) Then
            ctlFlexGrid.Cols.Count = 0
            RaiseEvent BuildLayout()
            SaveLayout()
            RaiseEvent ReLoad()
        End If
    End Sub

    Private Sub mnuEdit_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs)
        ' Opens the editor only in an editable grid with an editable column selected and no edit
        ' already open; StartEdit still runs and can cancel.
        If ctlFlexGrid.AllowEditing And ctlFlexGrid.Col >= 0 AndAlso _
            ctlFlexGrid.Cols(ctlFlexGrid.Col).AllowEditing AndAlso mintEditRow = 0 Then
            ctlFlexGrid.StartEditing()
        End If
    End Sub

    Private Sub mnuLookUp_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs)
        ' Editable grids commit the open edit before the lookup so its value is not lost;
        ' read-only grids open the row instead.
        If ctlFlexGrid.AllowEditing Then
            FinishEditing()
            LookUpExecute()
        Else
            OpenExecute()
        End If
    End Sub

    ''' <summary>
    ''' Writes each cell of the row back through Item so it takes on the current Color style;
    ''' decimals are reformatted on the way. Columns are addressed by Name 0 to ColCount - 1, so
    ''' names are expected to follow that pattern.
    ''' </summary>
    Public Sub RePaintRow(ByVal intRow As Integer)
        Dim intCol As Integer
        For intCol = 0 To ctlFlexGrid.Cols.Count - 1
            Item(intRow, intCol, True) = Item(intRow, intCol, True)
        Next
    End Sub

    ''' <summary>
    ''' Deletes the current data row when the host allows it through OkDelete and the user confirms.
    ''' PreDelete gets the index before removal, and PostDelete the index of the row the cursor then
    ''' sits on.
    ''' </summary>
    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ctlFlexGrid.AllowEditing And ctlFlexGrid.Row > 0 Then
            Dim blnOkDelete As Boolean
            RaiseEvent OkDelete(blnOkDelete, ctlFlexGrid.Row - 1)
            Dim strCaption As String
            RaiseEvent Caption(strCaption)
            If blnOkDelete AndAlso MsgBoxResult.Ok = MsgBox("Are you sure you want to delete this row?", _
                                                            MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, _
                                                            strCaption) Then
                RaiseEvent PreDelete(ctlFlexGrid.Row - 1)
                ctlFlexGrid.RemoveItem(ctlFlexGrid.Row)
                ' Example: with 2 data rows, deleting grid row 2 leaves the cursor on the append
                ' row, which is past RowCount 1, so it steps back to grid row 1. Deleting the last
                ' row leaves no selection, and PostDelete then gets -2.
                If ctlFlexGrid.Row > RowCount Then
                    If RowCount <> 0 Then
                        ctlFlexGrid.Row -= 1
                    Else
                        ctlFlexGrid.Row = -1
                    End If
                End If
                RaiseEvent PostDelete(ctlFlexGrid.Row - 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each of these handlers forwards its menu entry's number to mnuColumn_Click, which treats it
    ''' as a grid position.
    ''' </summary>
    Private Sub mnuColumn00_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(0)
    End Sub

    Private Sub mnuColumn01_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(1)
    End Sub

    Private Sub mnuColumn02_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(2)
    End Sub

    Private Sub mnuColumn03_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(3)
    End Sub

    Private Sub mnuColumn04_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(4)
    End Sub

    Private Sub mnuColumn05_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(5)
    End Sub

    Private Sub mnuColumn06_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(6)
    End Sub

    Private Sub mnuColumn07_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(7)
    End Sub

    Private Sub mnuColumn08_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(8)
    End Sub

    Private Sub mnuColumn09_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(9)
    End Sub

    Private Sub mnuColumn10_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(10)
    End Sub

    Private Sub mnuColumn11_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(11)
    End Sub

    Private Sub mnuColumn12_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(12)
    End Sub

    Private Sub mnuColumn13_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(13)
    End Sub

    Private Sub mnuColumn14_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(14)
    End Sub

    Private Sub mnuColumn15_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(15)
    End Sub

    Private Sub mnuColumn16_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(16)
    End Sub

    Private Sub mnuColumn17_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(17)
    End Sub

    Private Sub mnuColumn18_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(18)
    End Sub

    Private Sub mnuColumn19_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(19)
    End Sub

    Private Sub mnuColumn20_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(20)
    End Sub

    Private Sub mnuColumn21_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(21)
    End Sub

    Private Sub mnuColumn22_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(22)
    End Sub

    Private Sub mnuColumn23_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(23)
    End Sub

    Private Sub mnuColumn24_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(24)
    End Sub

    Private Sub mnuColumn25_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(25)
    End Sub

    Private Sub mnuColumn26_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(26)
    End Sub

    Private Sub mnuColumn27_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(27)
    End Sub

    Private Sub mnuColumn28_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(28)
    End Sub

    Private Sub mnuColumn29_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(29)
    End Sub

    Private Sub mnuColumn30_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(30)
    End Sub

    Private Sub mnuColumn31_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(31)
    End Sub

    Private Sub mnuColumn32_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(32)
    End Sub

    Private Sub mnuColumn33_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(33)
    End Sub

    Private Sub mnuColumn34_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(34)
    End Sub

    Private Sub mnuColumn35_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(35)
    End Sub

    Private Sub mnuColumn36_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(36)
    End Sub

    Private Sub mnuColumn37_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(37)
    End Sub

    Private Sub mnuColumn38_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(38)
    End Sub

    Private Sub mnuColumn39_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(39)
    End Sub

    Private Sub mnuColumn40_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(40)
    End Sub

    Private Sub mnuColumn41_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(41)
    End Sub

    Private Sub mnuColumn42_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(42)
    End Sub

    Private Sub mnuColumn43_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(43)
    End Sub

    Private Sub mnuColumn44_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(44)
    End Sub

    Private Sub mnuColumn45_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(45)
    End Sub

    Private Sub mnuColumn46_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(46)
    End Sub

    Private Sub mnuColumn47_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(47)
    End Sub

    Private Sub mnuColumn48_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(48)
    End Sub

    Private Sub mnuColumn49_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(49)
    End Sub

    Private Sub mnuColumn50_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(50)
    End Sub

    Private Sub mnuColumn51_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(51)
    End Sub

    Private Sub mnuColumn52_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(52)
    End Sub

    Private Sub mnuColumn53_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(53)
    End Sub

    Private Sub mnuColumn54_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(54)
    End Sub

    Private Sub mnuColumn55_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(55)
    End Sub

    Private Sub mnuColumn56_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(56)
    End Sub

    Private Sub mnuColumn57_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(57)
    End Sub

    Private Sub mnuColumn58_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(58)
    End Sub

    Private Sub mnuColumn59_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(59)
    End Sub

    Private Sub mnuColumn60_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(60)
    End Sub

    Private Sub mnuColumn61_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(61)
    End Sub

    Private Sub mnuColumn62_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(62)
    End Sub

    Private Sub mnuColumn63_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(63)
    End Sub

    Private Sub mnuColumn64_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(64)
    End Sub

    Private Sub mnuColumn65_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(65)
    End Sub

    ''' <summary>
    ''' The last handler covers position 66, which is menu index 73.
    ''' </summary>
    Private Sub mnuColumn66_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs)
        mnuColumn_Click(66)
    End Sub

#End Region

#Region " Partial Date "
    'Partial Date Format
    'Partial 2003        -> DatePart.Year
    'Partial 12/2003     -> DatePart.Month
    'Partial 12/01/2003  -> DatePart.Day

    Private Function StringToDatePartial(ByVal strText As String, _
                                         ByRef intPart As Integer) As Date
        ' Parses partial-date text after removing "/": the last four digits are the year, the two
        ' before them the month, and anything further left the day. "2003" gives 1 Jan 2003 with
        ' part 2; "5/2003" (five digits) gives month 5 with part 1; "1/12/2003" gives 1 Dec 2003
        ' with part 0. Text without a year, or digits that form no valid date, gives the empty
        ' date with part 0.
        intPart = 2
        strText = Replace(strText, "/", "")
        Dim intYear, intMonth As Integer

        ' The "0" prefix keeps CInt working on short pieces; characters other than digits would
        ' make it throw, which KeyPressEdit prevents while typing.
        If Len(strText) >= 4 Then intYear = CInt("0" & Mid(strText, Len(strText) - 4 + 1, 4))
        intMonth = 1
        Dim intDay As Integer = 1
        If Len(strText) = 5 Then
            intPart = 1
            intMonth = CInt("0" & Mid(strText, 1, 1))
        End If
        If Len(strText) >= 6 Then
            intPart = 1
            intMonth = CInt("0" & Mid(strText, Len(strText) - 6 + 1, 2))
        End If

        If Len(strText) > 6 Then
            intPart = 0
            intDay = CInt("0" & Mid(strText, 1, Len(strText) - 6))
        End If

        StringToDatePartial = #12/30/1899#
        Try
            ' Invalid combinations such as month 13 throw in the Date constructor; the exception
            ' is swallowed and the empty date stays.
            If intYear <> 0 Then StringToDatePartial = New Date(intYear, intMonth, intDay)
        Catch
        End Try
        If StringToDatePartial = #12/30/1899# Then intPart = 0
    End Function

    ''' <summary>
    ''' Turns a date into text at the chosen precision by dropping the first three characters (part
    ''' 1) or six characters (part 2) of its short date text. With a dd/MM/yyyy format, 01/12/2003
    ''' becomes "12/2003" or "2003". The empty date returns Nothing.
    ''' </summary>
    Private Function DatePartialToString(ByVal dtmDate As Date, _
                                         ByVal intPart As Integer) As String
        If dtmDate <> #12/30/1899# Then
            Dim strText As String
            strText = CStr(dtmDate)
            If intPart = 1 Then strText = Mid(strText, 4)
            If intPart = 2 Then strText = Mid(strText, 7)
            DatePartialToString = strText
        End If
    End Function

#End Region

#Region " Finish Editing "
    Private Sub FinishEditing()
        Try
            ' Exceptions from committing the edit, including from the AfterEdit handling it
            ' triggers, are swallowed so callers can carry on.
            ctlFlexGrid.FinishEditing()
        Catch
        End Try
    End Sub
#End Region

#Region " ProxyCallback "

    ''' <summary>
    ''' Runs on the thread that completes the proxy call and passes the result to the control's
    ''' thread with Invoke, waiting until objProxyInvoke has finished. The GridState argument is
    ''' Nothing because objProxyInvoke recovers it from AsyncState.
    ''' </summary>
    Private Sub ProxyCallback(ByVal objAsyncResult As System.IAsyncResult)
        Dim args(1) As Object
        args(0) = objAsyncResult
        args(1) = Nothing
        Me.Invoke(New ProxyInvoke(AddressOf objProxyInvoke), args)
    End Sub

    Private Delegate Sub ProxyInvoke(ByVal objAsyncResult As System.IAsyncResult, _
                                     ByVal objGridState As GridState)

    ''' <summary>
    ''' Finishes a code lookup on the control's thread. It reads the reply into a new DataSet and
    ''' passes it through DataProcess.UnClean. It then updates every row whose code cell still holds
    ''' the requested code: found codes fill the description and raise PostDE with the DataSet, and
    ''' unknown codes clear the code and description cells. Matching by value rather than row number
    ''' means rows moved before the reply arrived are still found.
    ''' </summary>
    Private Sub objProxyInvoke(ByVal objAsyncResult As System.IAsyncResult, _
                               ByVal objGridState As GridState)
        If Not objAsyncResult Is Nothing Then objGridState = CType(objAsyncResult.AsyncState, GridState)

        Dim objLookUpInfo As LookUpInfo = objGridState.LookUpInfo

        Dim objDataSet As DataSet = Factory.DataSet(objLookUpInfo.DataSet)

        objDataSet.EnforceConstraints = False

        Try
            If objAsyncResult Is Nothing Then
                ' The synchronous path replaces the request on the state with the reply message.
                objGridState.HeroMessage = objGridState.Proxy.Execute(objGridState.HeroMessage)
                objDataSet.ReadXml(New System.Xml.XmlNodeReader(objGridState.HeroMessage.Data))
            Else
                objDataSet.ReadXml(New System.Xml.XmlNodeReader(objGridState.Proxy.EndExecute(objAsyncResult).Data))
            End If
            Dim objDataProcess As New DataProcess
            objDataProcess.UnClean(objDataSet, False)

        Catch objExecption As Exception
            ' A failed call shows the error and leaves the cells as typed.
            MsgBox(objExecption.Message, MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End Try

        Dim intRow As Integer
        Dim objDataTable As DataTable = objDataSet.Tables.Item("Code")
        Dim objDataRow As DataRow
        ' An empty Code table warns the user, and the loop below then clears that code wherever it
        ' appears.
        If objDataTable.Rows.Count = 0 Then
            Dim strCaption As String
            RaiseEvent Caption(strCaption)
            Call MsgBox("Code " & objGridState.Code & " does not exist.", _
                        MsgBoxStyle.Exclamation, strCaption)
        Else
            objDataRow = objDataTable.Rows(0)
        End If
        For intRow = 0 To RowCount - 1
            ' Rows are compared through the internal accessor, so an edit in progress is not
            ' ended.
            If objGridState.Code = CType(Item(intRow, objLookUpInfo.ColumnCode, True), String) Then
                If Not objDataRow Is Nothing Then
                    If objLookUpInfo.ColumnDescription >= 0 Then _
                        Item(intRow, objLookUpInfo.ColumnDescription, True) = objDataRow.Item("Description")
                    RaiseEvent PostDE(intRow, objLookUpInfo.ColumnCode, objDataSet, Nothing)
                Else
                    If objLookUpInfo.ColumnCode >= 0 Then _
                        Item(intRow, objLookUpInfo.ColumnCode, True) = Nothing
                    If objLookUpInfo.ColumnDescription >= 0 Then _
                        Item(intRow, objLookUpInfo.ColumnDescription, True) = Nothing
                End If
            End If
        Next
    End Sub
#End Region

End Class
