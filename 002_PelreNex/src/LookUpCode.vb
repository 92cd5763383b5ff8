' Presents a searchable list of codes in a grid and hands the chosen code back through the IData
' and ILookUp members. A caller supplies a LookUpInfo, and optionally a data set or a lab index
' and position; these fill the criteria boxes and start objTimer. The tick runs cmdFind_Click,
' which sends a one-row criteria data set to Utility.ReadExecute and keeps the result in
' mobjDataSet. txt_TextChanged then counts the result rows that pass Filter and gives that count
' to the grid, and ctlGrid_DataLoad writes the same rows. _Code, _Description and the
' IData.DataSet getter map the grid's selected row back to a table row by repeating that filter
' walk, so Filter must behave the same for all of them.
Option Strict On
Option Explicit On 

Imports HeroControl
Imports HeroClass
Imports HeroClass._Interface
Public Class LookUpCode
    Inherits System.Windows.Forms.Form
    Implements IData, ILookUp

    ''' <summary>
    ''' Result of the last Find; Nothing means no search has run since the last Clear or Find, and
    ''' every reader checks for that first.
    ''' </summary>
    Dim mobjDataSet As DataSet
    ''' <summary>
    ''' Lookup settings (name, code table, data set number, search text); several members read it
    ''' without a null check, so it must be set before Find, New or a data set read.
    ''' </summary>
    Dim mobjLookUpInfo As LookUpInfo
    Dim mblnColor As Boolean
    Dim mblnWild As Boolean
    ''' <summary>
    ''' Lab combo index to apply in LookUpCode_Load; it stays 0 when LabIndex is never set.
    ''' </summary>
    Dim mintLabIndex As Integer
    ''' <summary>
    ''' Code to reselect after a wildcard load; it is matched only in the color branch of
    ''' ctlGrid_DataLoad.
    ''' </summary>
    Dim mstrCodeCode As String
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "LookUpCode"

    ''' <summary>
    ''' Positions match the column order built in ctlGrid_BuildLayout.
    ''' </summary>
    Private Enum ColumnIndex As Integer
        Code = 0
        Description = 1
    End Enum

#End Region '#Region "LookUpCode"

#Region " Fields "


#End Region '#Region " Fields "

#End Region '#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' A row passes only when both its Code and its Description match their text boxes, so an empty
    ''' box leaves the result to HeroApplication.Match.
    ''' </summary>
    Private ReadOnly Property Filter(ByVal objCodeRow As DataRow) As Boolean

        ' * Purpose:
        ' 
        ' * Parameter List
        ' INPUT   : Data Row
        ' OUTPUT  : Boolean
        ' IN/OUT  : None
        ' RETURN  : Success - Filter is True / Fail - False
        '-----------------------------------------------------------------------
        ' * Change History
        ' DATE        CHANGE
        ' 12/22/2002 A Allow for wildcard on code lookup.
        ' 02/19/2003 B CodeComplex.Data3 property added to support extra lab values needed.

        ' Get row specific data

        Get

            Return (HeroApplication.Match(CStr(objCodeRow("Code")), txtCode.Text) And HeroApplication.Match(CStr(objCodeRow("Description")), txtDescription.Text))

        End Get

    End Property

    ''' <summary>
    ''' Fixes the position criterion and locks it; in a Test lookup it is appended to the lab index
    ''' to form the CodeTable criterion.
    ''' </summary>
    Public WriteOnly Property Position() As Integer

        Set(ByVal Value As Integer)

            ' Disable position control

            lblPosition.Enabled = False
            txtPosition.Enabled = False

            ' Set position value

            txtPosition.Text = CStr(Value)

        End Set

    End Property
    ''' <summary>
    ''' Takes effect only in LookUpCode_Load, so it must be set before the form loads to choose the
    ''' initial lab.
    ''' </summary>
    Public WriteOnly Property LabIndex() As Integer

        Set(ByVal Value As Integer)

            mintLabIndex = Value

            ' Disable lab control

            lblLab.Enabled = False
            cboLab.Enabled = False

        End Set

    End Property
    ''' <summary>
    ''' Setting the code box to "*" raises TextChanged. With no result yet, that handler clears
    ''' mstrCodeCode, so any code to reselect must be stored after this property is set.
    ''' </summary>
    Public WriteOnly Property Wild() As Boolean

        Set(ByVal Value As Boolean)

            mblnWild = Value
            If mblnWild Then
                txtCode.Text = "*"
                objTimer.Start()
            End If

        End Set

    End Property
    ''' <summary>
    ''' Changing the lab defers a new search to the timer rather than searching inside the event.
    ''' </summary>
    Private Sub cboLab_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLab.SelectedIndexChanged

        ' OnFind for Lab ComboBox

        objTimer.Start()

    End Sub
    ''' <summary>
    ''' Drops the result as well as the criteria, so later Code and Description reads return Nothing
    ''' until the next Find.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click

        ' Clear fields

        mstrCodeCode = vbNullString
        txtCode.Text = vbNullString
        txtDescription.Text = vbNullString
        mobjDataSet = Nothing
        ctlGrid.LoadData(0)
        txtCode.Focus()

    End Sub
    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click

        Dim objDataSet As DataSet
        Dim objDataTable As DataTable
        Dim objDataRow As DataRow

        ' * Purpose: cmdFindClick procedure
        ' 
        ' * Parameter List
        ' INPUT   : sender, e (standard sender)
        ' OUTPUT  : None
        ' IN/OUT  : None
        ' RETURN  : Nothing
        '-----------------------------------------------------------------------
        ' * Change History
        ' DATE          CHANGE
        ' 05/14/2001    Comment
        ' 06/13/2001    Include Message in ReadExecute call
        ' 07/18/2002    Modify to support multiple relations on select
        ' 09/09/2002    Disable Close button for class

        mobjDataSet = Nothing
        ' The grid is emptied and DoEvents lets it repaint before the read starts, so stale rows
        ' don't show during the wait.
        ctlGrid.LoadData(0)
        System.Windows.Forms.Application.DoEvents()

        ' Validate

        If Len(RTrim(txtCode.Text)) = 0 And Len(RTrim(txtDescription.Text)) = 0 Then

            ' They didn't specify criteria - bail

        Else

            ' Set row filter

            HeroApplication.WaitCursor(True)
            ' The buttons stay disabled for the whole read, so Find can't be run again while it is
            ' in progress.
            Enable(False)

            ' Set row filter

            objDataSet = Factory.DataSet(mobjLookUpInfo.DataSet)
            ' Constraints are off because the criteria rows carry only the few columns filled
            ' here.
            objDataSet.EnforceConstraints = False
            objDataTable = objDataSet.Tables("Code")
            objDataRow = objDataTable.NewRow()
            objDataTable.Rows.Add(objDataRow)
            ' Each criterion is trimmed and gets "%" appended; for example, code "AB " is sent as
            ' "AB%".
            objDataRow.Item("Code") = RTrim(txtCode.Text) & "%"
            objDataRow.Item("Description") = RTrim(txtDescription.Text) & "%"
            objDataRow.Item("CodeTable") = mobjLookUpInfo.CodeTable

            ' When the Code table isn't the first table, the criteria row needs a parent row in
            ' table 0 to satisfy the relation.
            If Not objDataTable.Equals(objDataSet.Tables(0)) Then

                ' Set row relationship

                Dim objDataRowCode As DataRow
                objDataRowCode = objDataSet.Tables(0).NewRow
                objDataSet.Tables(0).Rows.Add(objDataRowCode)
                objDataRow.SetParentRow(objDataRowCode)

                ' Set special criteria

                If mobjLookUpInfo.Name = "Test" Then
                    objDataRowCode("ModifyRead") = "Test"
                    ' For a Test lookup, CodeTable becomes the lab index followed by the position
                    ' text; for example, lab 2 and position "15" give "215".
                    objDataRow("CodeTable") = CStr(cboLab.SelectedIndex) & txtPosition.Text
                End If

            End If

            ' Find

            mobjDataSet = Utility.ReadExecute(False, mobjLookUpInfo.DataSet, objDataSet, mobjLookUpInfo.DataSet, 19, Me.Text, "")
            ' mobjDataSet is replaced by whatever ReadExecute returns; the Code tables of that
            ' result are what Filter and the grid walk afterwards.
            HeroApplication.WaitCursor(False)
            Enable(True)

        End If

        ' Runs even when no criteria were given, so an empty search still leaves an empty grid and
        ' a cleared mstrCodeCode.
        txt_TextChanged(Me, Nothing)    '   fires on change

    End Sub
    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click

        ' Add new code

        HeroApplication.NewCode(mobjLookUpInfo, Nothing)
        ' After a new code is added, the form leaves through the Cancel button's handling instead
        ' of returning a selection.
        cmdCancel.PerformClick()

    End Sub


    ''' <summary>
    ''' With a result already held, this handler does nothing more; the selection is read through
    ''' the ILookUp and IData members.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' * Purpose: cmdOKClick procedure
        ' 
        ' * Parameter List
        ' INPUT   : sender, e (standard sender)
        ' OUTPUT  : None
        ' IN/OUT  : None
        ' RETURN  : Nothing
        '-----------------------------------------------------------------------
        ' * Change History
        ' DATE            CHANGE
        ' 05/14/2001      Comment

        ' Force search

        If mobjDataSet Is Nothing Then cmdFind_Click(Me, Nothing)

    End Sub

    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout

        ' Build columns

        ctlGrid.Column(New GridColumn(GridDataType.Character, "Code", Nothing, 80, 0, False, False, False, False, False, Nothing))
        ' Both columns are character typed and are filled by position (0 and 1) in
        ' ctlGrid_DataLoad.
        ctlGrid.Column(New GridColumn(GridDataType.Character, "Description", Nothing, 1, 0, False, False, False, False, False, Nothing))

    End Sub
    ''' <summary>
    ''' Fills grid rows 0 upward with only the rows that pass Filter, so a grid row number counts
    ''' filtered rows, not table rows.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad

        ' * Purpose:
        ' 
        ' * Parameter List
        ' INPUT   : None
        ' OUTPUT  : None
        ' IN/OUT  : None
        ' RETURN  : Nothing
        '-----------------------------------------------------------------------
        ' * Change History
        ' DATE        CHANGE
        ' 12/22/2002 A Allow for wildcard on code lookup.

        Dim intDataRow As Integer
        Dim objCodeComplex As CodeComplexDataSet.CodeComplex
        Dim objDataRelation As DataRelation
        Dim objCode As CodeComplexDataSet.Code
        Dim objDataRow As DataRow
        Dim intItem As Integer
        Dim objDataRows() As DataRow

        ' Reset selected code unless wildcard search

        If txtCode.Text <> "*" Or Len(RTrim(txtDescription.Text)) <> 0 Then mstrCodeCode = Nothing

        ' Get available items

        If mblnColor Then

            ' Select CodeCompliex Parents

            objDataRelation = DirectCast(mobjDataSet, CodeComplexDataSet).CodeComplexes.ChildRelations(0)
            ' In color mode, rows are taken through each CodeComplex parent's first child
            ' relation, and each is colored with that parent's Data2 value read as an ARGB color.
            For Each objCodeComplex In DirectCast(mobjDataSet, CodeComplexDataSet).CodeComplexes

                ' Get children

                objDataRows = objCodeComplex.GetChildRows(objDataRelation)

                ' Parse

                For intItem = 0 To objDataRows.Length - 1

                    objCode = DirectCast(objDataRows(intItem), CodeComplexDataSet.Code)

                    ' Get child row info

                    If Me.Filter(objCode) Then

                        ' Set criteria colors

                        ctlGrid.Color(objCode.Code, Color.FromArgb(objCodeComplex.Data2))

                        ' Set grid text

                        ctlGrid.Item(intDataRow, 0, False) = objCode.Code
                        ctlGrid.Item(intDataRow, 1, False) = objCode.Description

                        ' Set row

                        If Not mstrCodeCode Is Nothing Then
                            If mstrCodeCode = objCode.Code Then
                                ctlGrid.Row(False) = intDataRow
                            End If
                        End If

                        ' Increment

                        intDataRow = intDataRow + 1

                    End If

                Next intItem

            Next objCodeComplex

        Else

            ' Select Code

            For Each objDataRow In mobjDataSet.Tables("Code").Rows

                ' Is row filtered based

                If Me.Filter(objDataRow) Then

                    ' Set grid text

                    ctlGrid.Item(intDataRow, 0, False) = objDataRow("Code")
                    ctlGrid.Item(intDataRow, 1, False) = objDataRow("Description")

                    ' Increment

                    intDataRow = intDataRow + 1

                End If

            Next objDataRow

        End If

        ' Set column

        ctlGrid.Col = 0

    End Sub


    ''' <summary>
    ''' Opening a grid row acts like pressing OK.
    ''' </summary>
    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open

        ' Simulate ok

        cmdOK.PerformClick()

    End Sub

    ''' <summary>
    ''' The timer is stopped first, so each Start leads to one search; several Starts before a tick
    ''' collapse into a single Find.
    ''' </summary>
    Private Sub objTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objTimer.Tick

        ' Prevent repeating

        objTimer.Stop()

        ' Find

        cmdFind_Click(Me, Nothing)

    End Sub
    ''' <summary>
    ''' Only txtPosition is wired here: backspace and the digits 0 to 9 are accepted, and every
    ''' other key is swallowed.
    ''' </summary>
    Private Sub txt_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPosition.KeyPress

        ' Allow only numeric entry

        e.Handled = ((e.KeyChar <> Microsoft.VisualBasic.vbBack) And (CStr(e.KeyChar) < "0" Or CStr(e.KeyChar) > "9"))

    End Sub

    ''' <summary>
    ''' Filters only the rows already fetched, so typing narrows or widens the grid without a new
    ''' read; it passes the count of passing rows to the grid.
    ''' </summary>
    Private Sub txt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDescription.TextChanged, txtCode.TextChanged

        ' * Purpose:
        ' txt_TextChanged procedure
        ' * Parameter List
        ' INPUT   : sender-standard sender
        ' OUTPUT  : None
        ' IN/OUT  : None
        ' RETURN  : Nothing
        '-----------------------------------------------------------------------
        ' * Change History
        ' DATE        CHANGE
        ' 06/08/2006 A Grid Load was being done before ReadExecute
        Dim intRows As Integer
        Dim objDataRow As DataRow
        ' Check for data

        If mobjDataSet Is Nothing Then

        Else

            ' Select data rows

            For Each objDataRow In mobjDataSet.Tables("Code").Rows

                ' Is row filtered based

                If Me.Filter(objDataRow) Then

                    ' Increment

                    intRows = intRows + 1

                End If

            Next objDataRow

        End If

        ' With no visible rows, nothing is left to reselect.
        If intRows = 0 Then mstrCodeCode = Nothing
        ctlGrid.LoadData(intRows)
    End Sub

    Private Sub LabVisible()

        ' * Purpose: Set Visible state
        ' 
        ' * Parameter List
        ' INPUT   : None
        ' OUTPUT  : None
        ' IN/OUT  : None
        ' RETURN  : Nothing
        '-----------------------------------------------------------------------

        Dim blnVisible As Boolean

        ' Lab and position controls are shown only when the lookup is named "Test", the same name
        ' that triggers the extra criteria in cmdFind_Click.
        blnVisible = (mobjLookUpInfo.Name = "Test")
        lblLab.Visible = blnVisible
        cboLab.Visible = blnVisible
        lblPosition.Visible = blnVisible
        txtPosition.Visible = blnVisible

    End Sub



    Private Sub LookUpCode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' * Purpose: 
        ' LookUpCode_Load procedure
        ' * Parameter List
        ' INPUT   : sender, e (standard sender)
        ' OUTPUT  : None
        ' IN/OUT  : None
        ' RETURN  : Nothing
        '-----------------------------------------------------------------------


        ' Set Lab

        cboLab.SelectedIndex = mintLabIndex

    End Sub

    Private Sub Enable(ByVal blnEnable As Boolean)

        ' Disable user interface

        cmdOK.Enabled = blnEnable
        ' New stays disabled for Color and Query lookups even when the other buttons are enabled.
        cmdNew.Enabled = (blnEnable And (mobjLookUpInfo.Name <> "Color") And (mobjLookUpInfo.Name <> "Query"))
        cmdCancel.Enabled = blnEnable
        cmdClear.Enabled = blnEnable
        cmdFind.Enabled = blnEnable

    End Sub

    ''' <summary>
    ''' The getter returns Nothing unless a grid row maps to a table row; otherwise it returns a
    ''' fresh criteria-shaped data set describing that row.
    ''' </summary>
    Private Property _DataSet() As DataSet Implements IData.DataSet

        Get

            Dim intRow As Integer
            Dim intGridRow As Integer
            Dim objDataRow As DataRow
            Dim objDataSet As DataSet
            Dim objDataTable As DataTable

            ' Check for data

            If Not mobjDataSet Is Nothing Then

                ' Locate selected grid row

                For Each objDataRow In mobjDataSet.Tables("Code").Rows

                    If Me.Filter(objDataRow) Then

                        ' The walk stops at the filtered row whose position equals the grid row,
                        ' leaving intRow at its table index. For rows A (passes), B (fails), C
                        ' (passes) and grid row 1, it stops at C with intRow 2.
                        If intGridRow = ctlGrid.Row(False) Then Exit For
                        intGridRow = intGridRow + 1

                    End If

                    intRow = intRow + 1

                Next objDataRow

                ' intRow reaching the row count means the walk found no match, so nothing is
                ' returned.
                If intGridRow = ctlGrid.Row(False) And intRow < mobjDataSet.Tables("Code").Rows.Count Then

                    ' Build selected row data set

                    objDataSet = Factory.DataSet(mobjLookUpInfo.DataSet)
                    objDataSet.EnforceConstraints = False
                    objDataTable = objDataSet.Tables("Code")
                    objDataRow = objDataTable.NewRow()
                    objDataTable.Rows.Add(objDataRow)
                    objDataRow.Item("Code") = mobjDataSet.Tables("Code").Rows(intRow).Item("Code")
                    objDataRow.Item("Description") = CStr(mobjDataSet.Tables("Code").Rows(intRow).Item("Description")) & "%"
                    ' The lab index is appended only when CodeTable is exactly "TEST"; for
                    ' example, lab 3 gives "TEST3".
                    objDataRow.Item("CodeTable") = mobjLookUpInfo.CodeTable & CStr(IIf(mobjLookUpInfo.CodeTable = "TEST", CStr(cboLab.SelectedIndex), ""))

                    If Not objDataTable.Equals(objDataSet.Tables(0)) Then

                        ' Set row relationship

                        Dim objDataRowCode As DataRow
                        objDataRowCode = objDataSet.Tables(0).NewRow
                        objDataSet.Tables(0).Rows.Add(objDataRowCode)
                        objDataRow.SetParentRow(objDataRowCode)
                        ' Copies the table-0 parent row of the selected Code row.
                        objDataRowCode.ItemArray = mobjDataSet.Tables("Code").Rows(intRow).GetParentRow(mobjDataSet.Tables("Code").ParentRelations(0)).ItemArray

                    End If

                    _DataSet = objDataSet

                End If

            End If

        End Get

        Set(ByVal Value As DataSet)

            Dim intDataSet As Integer
            Dim objDataRow As DataRow
            Dim strCodeTable As String

            ' Check for data

            If Not Value Is Nothing Then

                ' Set criteria

                For Each objDataRow In Value.Tables("Code").Rows

                    ' In wildcard mode the incoming code is kept only for reselection; otherwise
                    ' it fills the text boxes, and the last row wins when there are several.
                    If mblnWild Then
                        mstrCodeCode = CStr(objDataRow("Code"))
                    Else
                        txtCode.Text = CStr(objDataRow("Code"))
                        txtDescription.Text = CStr(objDataRow("Description"))
                    End If

                Next objDataRow

                ' Keep lookup info

                If Not mobjLookUpInfo Is Nothing Then
                    intDataSet = mobjLookUpInfo.DataSet
                    strCodeTable = mobjLookUpInfo.CodeTable
                End If

                ' The lookup info is replaced by a new instance, and only the data set number and
                ' code table are carried over, and only for the three data set types listed. Name
                ' and the other settings come from a fresh LookUpInfo.
                mobjLookUpInfo = New LookUpInfo
                If TypeOf Value Is FeeDataSet Or TypeOf Value Is SuperCodeDataSet Or TypeOf Value Is CodeComplexDataSet Then
                    mobjLookUpInfo.DataSet = intDataSet
                    mobjLookUpInfo.CodeTable = strCodeTable
                End If

                ' Find

                objTimer.Start()

            End If

        End Set

    End Property

    ''' <summary>
    ''' Has no effect on the form's state.
    ''' </summary>
    Private Sub _Clear() Implements IData.Clear

    End Sub

    Private Sub _LoadDataSet(ByVal objDataSet As DataSet) Implements IData.LoadDataSet

    End Sub

    ''' <summary>
    ''' The value is accepted and ignored.
    ''' </summary>
    Private WriteOnly Property _FirstKeyStroke() As Boolean Implements ILookUp.FirstKeyStroke

        Set(ByVal Value As Boolean)

        End Set

    End Property

    Private WriteOnly Property _LookUpInfo() As Object Implements ILookUp.LookUpInfo

        Set(ByVal Value As Object)

            ' Wild is assigned before any search text is handled, because its TextChanged side
            ' effect would clear mstrCodeCode set earlier.
            mobjLookUpInfo = CType(Value, LookUpInfo)
            Wild = mobjLookUpInfo.Wild
            mblnColor = mobjLookUpInfo.IsColor
            ' The lookup name is appended to the existing caption, so setting this more than once
            ' appends the name again.
            Me.Text = Me.Text & mobjLookUpInfo.Name

            ' Set search criteria

            If Len(mobjLookUpInfo.Search) <> 0 Then

                ' In wildcard mode the search text only marks the code to reselect; the "*" search
                ' has already been queued by Wild.
                If mblnWild Then
                    mstrCodeCode = mobjLookUpInfo.Search
                Else
                    ' The search text goes to the box whose column matches ColumnSearch; if it
                    ' matches neither, no criteria are set, yet the timer still runs a Find, and
                    ' that Find stops on empty criteria.
                    If mobjLookUpInfo.ColumnSearch = mobjLookUpInfo.ColumnCode Then
                        txtCode.Text = mobjLookUpInfo.Search
                    End If
                    If mobjLookUpInfo.ColumnSearch = mobjLookUpInfo.ColumnDescription Then
                        txtDescription.Text = mobjLookUpInfo.Search
                    End If
                    objTimer.Start()
                End If

            End If

            LabVisible()

        End Set

    End Property

    ''' <summary>
    ''' Returns Nothing when there is no result or the grid row maps to no table row; it uses the
    ''' same walk as the DataSet getter.
    ''' </summary>
    Private ReadOnly Property _Code() As String Implements ILookUp.Code

        Get

            Dim intRow As Integer
            Dim intGridRow As Integer
            Dim objDataRow As DataRow

            ' Check for data

            If Not mobjDataSet Is Nothing Then

                ' Locate selected grid row

                For Each objDataRow In mobjDataSet.Tables("Code").Rows

                    If Me.Filter(objDataRow) Then

                        If intGridRow = ctlGrid.Row(False) Then Exit For
                        intGridRow = intGridRow + 1

                    End If

                    intRow = intRow + 1

                Next objDataRow

                If intGridRow = ctlGrid.Row(False) And intRow < mobjDataSet.Tables("Code").Rows.Count Then
                    _Code = CStr(mobjDataSet.Tables("Code").Rows(intRow).Item("Code"))
                End If

            End If

        End Get

    End Property

    ''' <summary>
    ''' Mirrors _Code but reads the Description column of the mapped table row.
    ''' </summary>
    Private ReadOnly Property _Description() As String Implements ILookUp.Description

        Get

            Dim intRow As Integer
            Dim intGridRow As Integer
            Dim objDataRow As DataRow

            ' Check for data

            If Not mobjDataSet Is Nothing Then

                ' Locate selected grid row

                For Each objDataRow In mobjDataSet.Tables("Code").Rows

                    If Me.Filter(objDataRow) Then

                        If intGridRow = ctlGrid.Row(False) Then Exit For
                        intGridRow = intGridRow + 1

                    End If

                    intRow = intRow + 1

                Next objDataRow

                If intGridRow = ctlGrid.Row(False) And intRow < mobjDataSet.Tables("Code").Rows.Count Then
                    _Description = CStr(mobjDataSet.Tables("Code").Rows(intRow).Item("Description"))
                End If

            End If

        End Get

    End Property

    ''' <summary>
    ''' Always returns Nothing.
    ''' </summary>
    Private ReadOnly Property _Type() As String Implements ILookUp.Type

        Get

            Return Nothing

        End Get

    End Property

End Class
