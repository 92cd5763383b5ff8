' Edits a super code's list of items in a grid, where each grid row is one item made of a
' procedure (fee) code, an optional suffix, an optional diagnosis, a quantity and a To CDS flag.
' The grid raises events that this class answers: BuildLayout defines the columns, DataLoad copies
' dataset items into rows, and the other handlers supply defaults, the caption, the settings key
' and permissions. LoadDataSetSub works the other way: it marks every item deleted, then revives
' or creates one item for each valid row. Both directions depend on ColumnIndex following the
' column order, and on the item table's first three child relations being fee, suffix and
' diagnosis.
Imports HeroClass
Imports HeroClass.SuperCodeDataSet
Public Class SuperCode
    Inherits Code
    Const InsetGridLeft As Integer = 2
    Const InsetGridBottom As Integer = 1
    ''' <summary>
    ''' Appended to the form name to build the grid's registry key, so changing it gives the grid a
    ''' fresh key.
    ''' </summary>
    Const GridVersion As Integer = 1001


    ''' <summary>
    ''' Grid column positions 0 to 7, in the same order the columns are added in
    ''' ctlGrid_BuildLayout; the lookups there also refer to these positions by number.
    ''' </summary>
    Private Enum ColumnIndex
        Fee
        FeeDescription
        Suffix
        SuffixDescription
        Diagnosis
        DiagnosisDescription
        Quantity
        ToCds
    End Enum


    Private ReadOnly Property FormDataSet() As System.Data.DataSet
        Get
            ' Reaches the dataset through the IData interface this form implements.
            Return CType(Me, HeroClass._Interface.IData).DataSet
        End Get
    End Property

    Private ReadOnly Property ValidRow(ByVal intRow As Integer) As Boolean
        Get
            ' A row counts only when its Fee column (index 0) holds text; CStr of an empty cell
            ' gives Len 0, so empty and unset cells are both rejected.
            Return Len(CStr(ctlGrid.Item(intRow, 0))) <> 0
        End Get
    End Property

    Private Sub SuperCode_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Fills the client area minus the fixed insets while keeping the grid's current top.
        ctlGrid.Width = ClientSize.Width - InsetGridLeft
        ctlGrid.Height = ClientSize.Height - ctlGrid.Top - InsetGridBottom
    End Sub

    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        Dim objLookUp As New HeroControl.LookUpInfo
        objLookUp.Name = "Procedure"
        ' Code and search use the Fee column and the description goes to column 1, so the same
        ' lookup object is attached to both columns.
        objLookUp.ColumnCode = 0
        objLookUp.ColumnSearch = 0
        objLookUp.ColumnDescription = 1
        objLookUp.CodeTable = "ONMOHMRI"
        objLookUp.DataSet = 11
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.EditText, "Proc.", "Procedure", 35, 4, True, False, False, False, True, objLookUp))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.EditText, "Procedure Description", Nothing, 120, 0, False, True, False, True, False, objLookUp))
        objLookUp = New HeroControl.LookUpInfo
        objLookUp.ColumnCode = 2
        objLookUp.ColumnDescription = 3
        objLookUp.ColumnSearch = 2
        ' The suffix lookup takes its choices from this inline list of code,description pairs
        ' separated by bars, not from a code table.
        objLookUp.Data = "A,General|B,Technical|C,Professional"
        objLookUp.Name = "LookUp Suffix"
        objLookUp.Height = 180
        objLookUp.Width = 160
        objLookUp.WidthCode = 45
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.EditText, "S.", "Suffix", 15, 0, False, False, False, True, True, objLookUp))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.EditText, "Suffix Description ", Nothing, 120, 0, False, True, False, True, False, objLookUp))
        objLookUp = New HeroControl.LookUpInfo
        objLookUp.Name = "Diagnosis"
        objLookUp.ColumnCode = 4
        objLookUp.ColumnSearch = 4
        objLookUp.ColumnDescription = 5
        objLookUp.CodeTable = "ONMOHICD09"
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.EditText, "Diag.", "Diagnosis", 35, 4, True, False, False, False, False, objLookUp))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.EditText, "Diagnosis Description", Nothing, 120, 0, False, True, False, True, False, objLookUp))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.EditNum, "#", "Quantity", 20, 2, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.YesOrNo, "C", "To CDS", 0, 0, False, False, False, False, False, Nothing))

    End Sub

    ''' <summary>
    ''' The grid caption is the form's Name.
    ''' </summary>
    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Name
    End Sub

    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intRow As Integer

        ' Writes one grid row per item in table order, starting at row 0; when an item has several
        ' child rows of one kind, the last one's values are the ones left in the row.
        With CType(FormDataSet, SuperCodeDataSet)
            Dim drFee As DataRelation = .SuperCodeItems.ChildRelations.Item(0)
            Dim drSuffix As DataRelation = .SuperCodeItems.ChildRelations.Item(1)
            Dim drDiagnosis As DataRelation = .SuperCodeItems.ChildRelations.Item(2)
            Dim itmRow As SuperCodeItem
            Dim itmDiagnosis As ItemDiagnosis
            Dim itmFee As ItemFee
            Dim itmSuffix As ItemSuffix
            For Each itmRow In .SuperCodeItems
                ctlGrid.Item(intRow, ColumnIndex.Quantity) = itmRow.Quantity
                ctlGrid.Item(intRow, ColumnIndex.ToCds) = itmRow.ToCds
                For Each itmFee In itmRow.GetChildRows(drFee)
                    ctlGrid.Item(intRow, ColumnIndex.Fee) = itmFee.Code
                    ctlGrid.Item(intRow, ColumnIndex.FeeDescription) = itmFee.Description
                Next itmFee
                For Each itmSuffix In itmRow.GetChildRows(drSuffix)
                    ctlGrid.Item(intRow, ColumnIndex.Suffix) = itmSuffix.Code
                    ctlGrid.Item(intRow, ColumnIndex.SuffixDescription) = itmSuffix.Description
                Next itmSuffix
                For Each itmDiagnosis In itmRow.GetChildRows(drDiagnosis)
                    ctlGrid.Item(intRow, ColumnIndex.Diagnosis) = itmDiagnosis.Code
                    ctlGrid.Item(intRow, ColumnIndex.DiagnosisDescription) = itmDiagnosis.Description
                Next itmDiagnosis
                intRow += 1
            Next itmRow
        End With
    End Sub

    Private Sub ctlGrid_DefaultLoad() Handles ctlGrid.DefaultLoad
        ' A newly added row starts with suffix A (General) and a quantity of 1.
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Suffix) = "A"
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.SuffixDescription) = "General"
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Quantity) = 1
    End Sub

    Private Sub ctlGrid_IsEditable(ByRef blnIsEditable As Boolean) Handles ctlGrid.IsEditable
        blnIsEditable = True
    End Sub

    Private Sub ctlGrid_OkAppend(ByRef blnOkAppend As Boolean) Handles ctlGrid.OkAppend
        ' A new row may be appended only when the current last row has a fee code.
        blnOkAppend = ValidRow(ctlGrid.RowCount - 1)
    End Sub

    Private Sub ctlGrid_OkDelete(ByRef blnOkDelete As Boolean, ByVal intRow As Integer) Handles ctlGrid.OkDelete
        blnOkDelete = True
    End Sub

    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        ' If Name is "SuperCode", the key becomes "SuperCode1001".
        strRegistryKey = Name & GridVersion
    End Sub

    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        ' Passes the item count, which matches the one row per item that DataLoad writes.
        ctlGrid.LoadData(CType(FormDataSet, SuperCodeDataSet).SuperCodeItems.Count)
    End Sub

    Protected Overrides WriteOnly Property DataSetSub() As System.Data.DataSet
        Set(ByVal Value As System.Data.DataSet)
            ' The assigned value is not read; the item count comes from FormDataSet.
            ctlGrid.LoadData(CType(FormDataSet, SuperCodeDataSet).SuperCodeItems.Count)
        End Set
    End Property

    Protected Overrides Sub LoadDataSetSub(ByVal objDataSet As System.Data.DataSet)
        Dim objSuperCode As SuperCodeDataSet = CType(objDataSet, SuperCodeDataSet)
        Dim objSuperCodeItem As SuperCodeItem
        Dim intItemNo As Integer
        Dim intSubItem As Integer
        Dim blnFound As Boolean
        Dim objCode As SuperCodeDataSet.SuperCode
        ' Reuses the first SuperCode header row or creates one, so that new items always have a
        ' parent.
        If objSuperCode.SuperCodes.Count <> 0 Then
            objCode = objSuperCode.SuperCodes.Item(0)
        Else
            objCode = objSuperCode.SuperCodes.NewSuperCode
            objSuperCode.SuperCodes.AddSuperCode(objCode)
        End If
        ' Requires Codes to hold at least one row; its first row is attached to the header.
        objSuperCode.Codes.Item(0).SetParentRow(objCode)
        Dim drFees As DataRelation = objSuperCode.SuperCodeItems.ChildRelations.Item(0)
        Dim drSuffix As DataRelation = objSuperCode.SuperCodeItems.ChildRelations.Item(1)
        Dim drDiagnosis As DataRelation = objSuperCode.SuperCodeItems.ChildRelations.Item(2)
        Dim objItemFee As ItemFee
        Dim objItemSuffix As ItemSuffix
        Dim objItemDiagnosis As ItemDiagnosis
        ' Every item is flagged deleted first, and only items matched or created for a grid row
        ' are cleared again. The loop also records the highest SequenceNo: with items 3, 7 and 5
        ' it ends at 7, so the next new item gets 8; with no items the first new one gets 1.
        For Each objSuperCodeItem In objSuperCode.SuperCodeItems
            objSuperCodeItem.Deleted = True
            If intItemNo < objSuperCodeItem.SequenceNo Then
                intItemNo = objSuperCodeItem.SequenceNo
            End If
        Next objSuperCodeItem

        For intRow As Integer = 0 To ctlGrid.RowCount - 1
            If ValidRow(intRow) Then
                blnFound = False
                ' An existing item matches when its fee code and its suffix code both equal the
                ' row's. An item with no suffix row matches a row without a suffix.
                For Each objSuperCodeItem In objSuperCode.SuperCodeItems
                    For Each objItemFee In objSuperCodeItem.GetChildRows(drFees)
                        If objItemFee.Code = CStr(ctlGrid.Item(intRow, ColumnIndex.Fee)) Then
                            ' When an item has several suffix rows, the last one compared decides
                            ' the match. Two grid rows with the same fee and suffix resolve to the
                            ' same item, so that item ends up with the later row's values.
                            blnFound = Len(CStr(ctlGrid.Item(intRow, ColumnIndex.Suffix))) = 0
                            For Each objItemSuffix In objSuperCodeItem.GetChildRows(drSuffix)
                                blnFound = objItemSuffix.Code = CStr(ctlGrid.Item(intRow, ColumnIndex.Suffix))
                            Next objItemSuffix
                        End If
                        If blnFound Then
                            Exit For
                        End If
                    Next objItemFee
                    If blnFound Then
                        Exit For
                    End If
                Next objSuperCodeItem
                If blnFound Then
                    objSuperCodeItem.Deleted = False
                Else
                    ' An unmatched row gets a new item with the next sequence number and an empty
                    ' fee child row, which the fee loop below then fills.
                    objSuperCodeItem = objSuperCode.SuperCodeItems.NewSuperCodeItem
                    objSuperCodeItem.SetParentRow(objCode)
                    objSuperCode.SuperCodeItems.AddSuperCodeItem(objSuperCodeItem)
                    objSuperCodeItem.Deleted = False
                    intItemNo += 1
                    objSuperCodeItem.SequenceNo = intItemNo
                    objItemFee = objSuperCode.ItemFees.NewItemFee
                    objItemFee.SetParentRow(objSuperCodeItem)
                    objSuperCode.ItemFees.AddItemFee(objItemFee)
                End If
                objSuperCodeItem.Quantity = ctlGrid.Item(intRow, ColumnIndex.Quantity)
                objSuperCodeItem.ToCds = ctlGrid.Item(intRow, ColumnIndex.ToCds)
                For Each objItemFee In objSuperCodeItem.GetChildRows(drFees)
                    objItemFee.Code = ctlGrid.Item(intRow, ColumnIndex.Fee)
                    ' Each fee row is tagged with the same code table that the procedure lookup
                    ' uses.
                    objItemFee.CodeTable = "ONMOHMRI"
                Next objItemFee
                ' GetUpperBound(0) is -1 for an empty array, so a suffix row is created only when
                ' the grid has a suffix and the item has none. An existing suffix row is kept and
                ' overwritten even when the grid suffix is blank.
                If Len(CStr(ctlGrid.Item(intRow, ColumnIndex.Suffix))) <> 0 And objSuperCodeItem.GetChildRows(drSuffix).GetUpperBound(0) < 0 Then
                    objItemSuffix = objSuperCode.ItemSuffixes.NewItemSuffix
                    objItemSuffix.SetParentRow(objSuperCodeItem)
                    objSuperCode.ItemSuffixes.AddItemSuffix(objItemSuffix)
                End If
                For Each objItemSuffix In objSuperCodeItem.GetChildRows(drSuffix)
                    objItemSuffix.Code = ctlGrid.Item(intRow, ColumnIndex.Suffix)
                    objItemSuffix.Description = ctlGrid.Item(intRow, ColumnIndex.SuffixDescription)
                Next objItemSuffix
                ' Same rule as for suffixes: a diagnosis row is added only when a diagnosis is
                ' entered and none exists yet.
                If Len(CStr(ctlGrid.Item(intRow, ColumnIndex.Diagnosis))) <> 0 And objSuperCodeItem.GetChildRows(drDiagnosis).GetUpperBound(0) < 0 Then
                    objItemDiagnosis = objSuperCode.ItemDiagnosises.NewItemDiagnosis
                    objItemDiagnosis.SetParentRow(objSuperCodeItem)
                    objSuperCode.ItemDiagnosises.AddItemDiagnosis(objItemDiagnosis)
                End If
                For Each objItemDiagnosis In objSuperCodeItem.GetChildRows(drDiagnosis)
                    objItemDiagnosis.Code = ctlGrid.Item(intRow, ColumnIndex.Diagnosis)
                    ' A blank diagnosis leaves the row in place with both its code and its code
                    ' table empty.
                    objItemDiagnosis.CodeTable = IIf(Len(objItemDiagnosis.Code) <> 0, "ONMOHICD09", "")
                Next objItemDiagnosis
            End If
        Next intRow
    End Sub

End Class
