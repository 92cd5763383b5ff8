' Pick list form that shows code and description pairs from one delimited string in a two column
' grid and reports the chosen row. The caller passes a HeroControl.LookUpInfo through the
' LookUpInfo setter, which also sets the caption and size. Load counts the rows and asks the grid
' to load that many. The grid then raises BuildLayout for the columns and DataLoad, which splits
' the string, fills the cells and selects the row matching the search text. A double click on a
' row acts like pressing OK, after which Code and Description read the current row.
Imports HeroControl

Public Class LookUp
    Implements HeroClass._Interface.ILookUp

#Region " Directive & Declare "
    ''' <summary>
    ''' Set only through the LookUpInfo setter, which must run before Load because every grid
    ''' handler reads it.
    ''' </summary>
    Private mobjLookUpInfo As HeroControl.LookUpInfo
    Private Const ButtonSpace As Integer = 2 'Space between OK & Cancel
    Private Const FieldSeperator As String = ","
    Private Const RowSeperator As String = "|"
    Private Enum ColumnIndex As Integer
        Code
        Description
    End Enum
#End Region

#Region " LookUp Routine "
    ''' <summary>
    ''' The count is one more than the number of "|" separators: for "A,x|B,y" the first pass finds
    ''' "|" at 4, the second searches from 5 and finds none, leaving i at 2. With no data, i stays
    ''' 0.
    ''' </summary>
    Private Sub LookUp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i, j As Integer
        If Not mobjLookUpInfo.Data Is Nothing Then
            Do
                i = i + 1
                j = j + 1
                j = InStr(j, mobjLookUpInfo.Data, RowSeperator)
            Loop Until j = 0
        End If
        ctlGrid.LoadData(i)
    End Sub

    Private Sub LookUp_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' A client width of 200 gives each button (200 - 2) / 2 = 99 pixels, with Cancel starting
        ' 101 pixels after OK's left edge.
        cmdOK.Width = (ClientSize.Width - ButtonSpace) / 2
        cmdCancel.Left = cmdOK.Left + cmdOK.Width + ButtonSpace
        cmdCancel.Width = cmdOK.Width
    End Sub

    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        ctlGrid.Column(New GridColumn(GridDataType.Varchar, "Code", Nothing, mobjLookUpInfo.WidthCode, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Varchar, "Description", Nothing, 100, 0, False, False, False, False, False, Nothing))
    End Sub

    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim i, j, k As Integer
        Dim intLen, intPos As Integer
        Dim strRow, strCode, strDescription As String
        If Not mobjLookUpInfo.Data Is Nothing Then
            Dim intSelected As Integer = 0
            Do
                ' Each pass starts one past the previous separator; k is 0 on the first pass, so
                ' parsing starts at position 1.
                i = k + 1
                k = InStr(i, mobjLookUpInfo.Data, RowSeperator)
                ' On the last row no separator is found, and the full data length is passed, which
                ' Mid cuts at the end of the string.
                intLen = IIf(k <> 0, k - i, Len(mobjLookUpInfo.Data))
                strRow = Mid(mobjLookUpInfo.Data, i, intLen)
                intPos = InStr(1, strRow, FieldSeperator)
                ' A row is split at its first comma only: "B,y,z" gives code "B" and description
                ' "y,z"; a row with no comma has a Nothing description.
                If intPos <> 0 Then
                    strCode = Mid(strRow, 1, intPos - 1)
                    strDescription = Mid(strRow, intPos + 1)
                Else
                    strCode = strRow
                    strDescription = Nothing
                End If
                ctlGrid.Item(j, ColumnIndex.Code, False) = strCode
                ctlGrid.Item(j, ColumnIndex.Description, False) = strDescription
                ' The search text is matched against whichever column ColumnSearch names; with
                ' several matches the last one wins, and with none row 0 is selected.
                If (mobjLookUpInfo.ColumnSearch = mobjLookUpInfo.ColumnCode) AndAlso (mobjLookUpInfo.Search = strCode) Then
                    intSelected = j
                End If
                If (mobjLookUpInfo.ColumnSearch = mobjLookUpInfo.ColumnDescription) AndAlso (mobjLookUpInfo.Search = strDescription) Then
                    intSelected = j
                End If
                j = j + 1
            Loop Until k = 0
            ctlGrid.Row(False) = intSelected
            ctlGrid.RePaintRow(intSelected)
            ' The selected cell's column follows the searched column.
            ctlGrid.Col = IIf(mobjLookUpInfo.ColumnSearch = mobjLookUpInfo.ColumnCode, ColumnIndex.Code, ColumnIndex.Description)
        End If
    End Sub

    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
        ' A double click on a row completes the choice as the OK button does.
        cmdOK.PerformClick()
    End Sub
#End Region

#Region " Interface ILookUp Routine "
    Private WriteOnly Property FirstKeyStroke() As Boolean Implements HeroClass._Interface.ILookUp.FirstKeyStroke
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Private WriteOnly Property LookUpInfo() As Object Implements HeroClass._Interface.ILookUp.LookUpInfo
        Set(ByVal Value As Object)
            mobjLookUpInfo = CType(Value, HeroControl.LookUpInfo)
            Text = mobjLookUpInfo.Name
            Height = mobjLookUpInfo.Height
            Width = mobjLookUpInfo.Width
        End Set
    End Property

    Private ReadOnly Property Code() As String Implements HeroClass._Interface.ILookUp.Code
        Get
            ' Both readers take the grid's current row, so they reflect whatever row is selected
            ' when the form closes.
            Code = CStr(ctlGrid.Item(ctlGrid.Row(True), ColumnIndex.Code, False))
        End Get
    End Property

    Private ReadOnly Property Description() As String Implements HeroClass._Interface.ILookUp.Description
        Get
            Description = CStr(ctlGrid.Item(ctlGrid.Row(True), ColumnIndex.Description, False))
        End Get
    End Property

    Private ReadOnly Property Type() As String Implements HeroClass._Interface.ILookUp.Type
        Get
        End Get
    End Property
#End Region

End Class
