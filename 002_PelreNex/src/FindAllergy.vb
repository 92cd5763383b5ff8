' Implements an allergy lookup dialog for the ILookUp interface. Find sends the typed text,
' trimmed and suffixed with "*", as a one-row query through Utility.ReadExecute and caches the
' returned AllergyDataSet in mobjDataSet. Filter then narrows that cache against the live text box
' contents, and RowCount and ctlGrid_DataLoad both rely on it. Typing re-filters the cached rows
' without querying again. The Code, Description and Type members read the selected grid row, and
' they return Nothing until a search has loaded data.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports Microsoft.Win32
Imports HeroClass
Imports HeroControl

Partial Public Class FindAllergy
	Implements HeroClass._Interface.ILookUp
	
    ''' <summary>
    ''' Holds the last query result. Nothing means no search has run since Clear or since Find
    ''' started, and RowCount and the ILookUp getters test for that.
    ''' </summary>
    Private mobjDataSet As AllergyDataSet
    ''' <summary>
    ''' Values 0, 1 and 2 must match the order in which ctlGrid_BuildLayout adds the columns,
    ''' because they are used as grid column indexes.
    ''' </summary>
    Private Enum ColumnIndex
        Seq
        Allergy
        Type
    End Enum

	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
	End Sub

    ''' <summary>
    ''' Picks one description per allergy row by walking the six child relations in a fixed order,
    ''' so the last non-empty kind overwrites the earlier ones. For example, a row with a DrugDin
    ''' child "A" and an IngredientBase child "B" is matched on "B". If the row has no children,
    ''' strDescription stays Nothing when it is passed to Match.
    ''' </summary>
    Private ReadOnly Property Filter(ByVal objRow As DataRow) As Boolean
        Get
            Dim objAllergyDrugDin As AllergyDataSet.DrugDin
            Dim objRelationDrugDin As DataRelation
            Dim objAllergyDrugIngredientList As AllergyDataSet.DrugIngredientList
            Dim objRelationDrugIngredientList As DataRelation
            Dim objAllergyDrugIngredient As AllergyDataSet.DrugIngredient
            Dim objRelationDrugIngredient As DataRelation
            Dim objAllergyIngredientBase As AllergyDataSet.IngredientBase
            Dim objRelationAllergyIngredientBase As DataRelation
            Dim objAllergySpecificAllergy As AllergyDataSet.SpecificAllergy
            Dim objRelationAllergySpecificAllergy As DataRelation
            Dim objAllergyCode As AllergyDataSet.AllergyCode
            Dim objRelationAllergyCode As DataRelation
            Dim strDescription As String

            ' The relation indexes 0 to 5 are tied to the dataset schema's relation order and must
            ' stay identical to those used in ctlGrid_DataLoad.
            objRelationDrugDin = mobjDataSet.Allergies.ChildRelations(0)
            objRelationDrugIngredientList = mobjDataSet.Allergies.ChildRelations(1)
            objRelationDrugIngredient = mobjDataSet.Allergies.ChildRelations(2)
            objRelationAllergyIngredientBase = mobjDataSet.Allergies.ChildRelations(3)
            objRelationAllergySpecificAllergy = mobjDataSet.Allergies.ChildRelations(4)
            objRelationAllergyCode = mobjDataSet.Allergies.ChildRelations(5)

            For Each objAllergyDrugDin In objRow.GetChildRows(objRelationDrugDin)
                strDescription = objAllergyDrugDin.BrandName
            Next
            For Each objAllergyDrugIngredientList In objRow.GetChildRows(objRelationDrugIngredientList)
                strDescription = objAllergyDrugIngredientList.Description
            Next
            For Each objAllergyDrugIngredient In objRow.GetChildRows(objRelationDrugIngredient)
                strDescription = objAllergyDrugIngredient.Description
            Next
            For Each objAllergyIngredientBase In objRow.GetChildRows(objRelationAllergyIngredientBase)
                strDescription = objAllergyIngredientBase.Description
            Next
            For Each objAllergySpecificAllergy In objRow.GetChildRows(objRelationAllergySpecificAllergy)
                strDescription = objAllergySpecificAllergy.Description
            Next
            For Each objAllergyCode In objRow.GetChildRows(objRelationAllergyCode)
                strDescription = objAllergyCode.Code
            Next

            ' Compares against the current text box contents rather than the text that was
            ' searched, so editing narrows the cached results.
            Return HeroApplication.Match(strDescription, txtAllergy.Text)

        End Get
    End Property

    ''' <summary>
    ''' Recomputes on every call by running Filter over all cached allergies, and gives 0 when
    ''' nothing is loaded. For example, 5 rows of which 2 match give 2.
    ''' </summary>
    Private ReadOnly Property RowCount() As Integer
        Get
            Dim intCount As Integer
            Dim objAllergy As AllergyDataSet.Allergy

            If Not mobjDataSet Is Nothing Then
                For Each objAllergy In mobjDataSet.Allergies
                    If Filter(objAllergy) Then intCount += 1
                Next
            End If

            Return intCount

        End Get
    End Property

    ''' <summary>
    '''     Open registry
    ''' </summary>
    Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            ' OpenSubKey with only a name opens the key read-only and returns Nothing if it does
            ' not exist. Each access opens a new key handle.
            Return Registry.LocalMachine.OpenSubKey("Software\Soldevo\GALRILIO\")
        End Get
    End Property

    Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click

        txtAllergy.Text = vbNullString
        ' Dropping the cache makes RowCount 0, so the following LoadData(0) and any later typing
        ' show an empty grid.
        mobjDataSet = Nothing
        ctlGrid.LoadData(0)
        txtAllergy.Focus()

    End Sub

    Private Sub cmdFind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFind.Click

        mobjDataSet = Nothing
        ctlGrid.LoadData(0)
        ' Lets the emptied grid repaint before the query blocks the UI thread.
        Application.DoEvents()

        ' Input that is empty or only trailing spaces runs no query and leaves the grid empty.
        If Len(RTrim(txtAllergy.Text)) <> 0 Then

            HeroApplication.WaitCursor(True)
            ' Disables all five buttons while the query runs so Find cannot be started again.
            Enable(False)

            Dim objAllergy As AllergyDataSet.Allergy
            Dim objAllergyDrugDin As AllergyDataSet.DrugDin
            Dim objDataSet As AllergyDataSet
            objDataSet = New AllergyDataSet
            ' Turned off so that the sparse query rows, an Allergy row with unset columns and its
            ' DrugDin child, can be added without constraint checks.
            objDataSet.EnforceConstraints = False
            objAllergy = objDataSet.Allergies.NewAllergy
            objDataSet.Allergies.AddAllergy(objAllergy)
            objAllergyDrugDin = objDataSet.DrugDins.NewDrugDin
            ' Links the DrugDin row to its Allergy parent through the relation before the row is
            ' added.
            objAllergyDrugDin.SetParentRow(objAllergy)
            objDataSet.DrugDins.AddDrugDin(objAllergyDrugDin)
            ' Example: text "pen  " is sent as BrandName "pen*".
            objAllergyDrugDin.BrandName = RTrim(txtAllergy.Text) & "*"

            ' The query dataset goes in and a new dataset comes back, which replaces the cache.
            mobjDataSet = Utility.ReadExecute(False, 36, objDataSet, 36, 19, Me.Text, "")
            ' The grid is sized to the filtered count, which matches the one grid row per matching
            ' allergy that ctlGrid_DataLoad writes.
            ctlGrid.LoadData(RowCount)

            HeroApplication.WaitCursor(False)
            Enable(True)
        End If
    End Sub

    Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click

        Dim objLookUp As New LookUpInfo

        objLookUp.Name = "Allergy"
        objLookUp.CodeTable = "ALLERGY"
        ' Opens new-code entry for the ALLERGY code table, then closes this dialog through Cancel.
        HeroApplication.NewCode(objLookUp, Nothing)

        cmdCancel.PerformClick()

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        ' With no cached results, OK first runs the search and forces a sort. When results exist,
        ' this handler does nothing.
        If mobjDataSet Is Nothing Then
            cmdFind_Click(Me, Nothing)
            ctlGrid.SortForce()
        End If

    End Sub

    Private Sub txt_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAllergy.TextChanged

        ' Re-filters the cached dataset only, with no new query, and shows 0 rows if no search has
        ' run.
        ctlGrid.LoadData(RowCount)

    End Sub

    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        'This subroutine defines the property settings for
        'each column.

        ctlGrid.Column(New GridColumn(GridDataType.IsCharacter, "Seq", , 0, , , True))
        ' Columns must be added in ColumnIndex order: Seq, Allergy, Type.
        ctlGrid.Column(New GridColumn(GridDataType.IsCharacter, "Allergy", , 290))
        ctlGrid.Column(New GridColumn(GridDataType.IsCharacter, "Type", , 60))

    End Sub

    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim lngRow As Integer
        Dim objAllergy As AllergyDataSet.Allergy
        Dim objRelationDrugDin As DataRelation
        Dim objRelationDrugIngredientList As DataRelation
        Dim objRelationDrugIngredient As DataRelation
        Dim objRelationAllergyIngredientBase As DataRelation
        Dim objRelationAllergySpecificAllergy As DataRelation
        Dim objRelationAllergyCode As DataRelation
        Dim objAllergyDrugDin As AllergyDataSet.DrugDin
        Dim objAllergyDrugIngredientList As AllergyDataSet.DrugIngredientList
        Dim objAllergyDrugIngredient As AllergyDataSet.DrugIngredient
        Dim objAllergyIngredientBase As AllergyDataSet.IngredientBase
        Dim objAllergySpecificAllergy As AllergyDataSet.SpecificAllergy
        Dim objAllergyCode As AllergyDataSet.AllergyCode

        ' Same relation indexes as Filter. If they differ, the rows that are counted and the rows
        ' that are shown drift apart.
        objRelationDrugDin = mobjDataSet.Allergies.ChildRelations(0)
        objRelationDrugIngredientList = mobjDataSet.Allergies.ChildRelations(1)
        objRelationDrugIngredient = mobjDataSet.Allergies.ChildRelations(2)
        objRelationAllergyIngredientBase = mobjDataSet.Allergies.ChildRelations(3)
        objRelationAllergySpecificAllergy = mobjDataSet.Allergies.ChildRelations(4)
        objRelationAllergyCode = mobjDataSet.Allergies.ChildRelations(5)

        ' Filter is applied again here so that lngRow stays within the RowCount rows the grid was
        ' sized for.
        For Each objAllergy In mobjDataSet.Allergies
            If Filter(objAllergy) Then
                ' All six loops write into the same grid row, so the last child kind present wins,
                ' in the same order Filter uses. For example, a DrugDin child followed by a
                ' SpecificAllergy child shows the SpecificAllergy code, its description and
                ' "Group".
                For Each objAllergyDrugDin In objAllergy.GetChildRows(objRelationDrugDin)
                    ctlGrid.Item(lngRow, ColumnIndex.Seq) = objAllergyDrugDin.Din
                    ctlGrid.Item(lngRow, ColumnIndex.Allergy) = objAllergyDrugDin.BrandName
                    ctlGrid.Item(lngRow, ColumnIndex.Type) = "Brand"
                Next
                For Each objAllergyDrugIngredientList In objAllergy.GetChildRows(objRelationDrugIngredientList)
                    ctlGrid.Item(lngRow, ColumnIndex.Seq) = objAllergyDrugIngredientList.Seq
                    ctlGrid.Item(lngRow, ColumnIndex.Allergy) = objAllergyDrugIngredientList.Description
                    ctlGrid.Item(lngRow, ColumnIndex.Type) = "Generic"
                Next
                For Each objAllergyDrugIngredient In objAllergy.GetChildRows(objRelationDrugIngredient)
                    ctlGrid.Item(lngRow, ColumnIndex.Seq) = objAllergyDrugIngredient.Seq
                    ctlGrid.Item(lngRow, ColumnIndex.Allergy) = objAllergyDrugIngredient.Description
                    ctlGrid.Item(lngRow, ColumnIndex.Type) = "Ingredient"
                Next
                For Each objAllergyIngredientBase In objAllergy.GetChildRows(objRelationAllergyIngredientBase)
                    ctlGrid.Item(lngRow, ColumnIndex.Seq) = objAllergyIngredientBase.Code
                    ctlGrid.Item(lngRow, ColumnIndex.Allergy) = objAllergyIngredientBase.Description
                    ctlGrid.Item(lngRow, ColumnIndex.Type) = "Base"
                Next
                For Each objAllergySpecificAllergy In objAllergy.GetChildRows(objRelationAllergySpecificAllergy)
                    ctlGrid.Item(lngRow, ColumnIndex.Seq) = objAllergySpecificAllergy.Code
                    ctlGrid.Item(lngRow, ColumnIndex.Allergy) = objAllergySpecificAllergy.Description
                    ctlGrid.Item(lngRow, ColumnIndex.Type) = "Group"
                Next
                For Each objAllergyCode In objAllergy.GetChildRows(objRelationAllergyCode)
                    ctlGrid.Item(lngRow, ColumnIndex.Seq) = objAllergyCode.Code
                    ' User-defined codes have no description, so the code also fills the Allergy
                    ' column.
                    ctlGrid.Item(lngRow, ColumnIndex.Allergy) = objAllergyCode.Code
                    ctlGrid.Item(lngRow, ColumnIndex.Type) = "UDF"
                Next
                ' Advances once per matching allergy, not once per child row.
                lngRow += 1
            End If
        Next

        ' Leaves the current column on the Allergy column after loading.
        ctlGrid.Col = ColumnIndex.Allergy

    End Sub

    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open

        ' Opening a grid row behaves the same as pressing OK.
        cmdOK.PerformClick()

    End Sub

    Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData
        ' Sorts the grid by the Type column.
        intSortData = ColumnIndex.Type
    End Sub

    Private Sub Enable(ByVal blnEnable As Boolean)

        cmdOK.Enabled = blnEnable
        cmdNew.Enabled = blnEnable
        cmdCancel.Enabled = blnEnable
        cmdClear.Enabled = blnEnable
        cmdFind.Enabled = blnEnable

    End Sub

    Private WriteOnly Property IFindDrug_FirstKeyStroke() As Boolean Implements HeroClass._Interface.ILookUp.FirstKeyStroke
        Set(ByVal Value As Boolean)
            If Value Then
                ' Seeds the box with the character that opened the lookup and puts the caret after
                ' it, so further typing appends. Setting Text also raises TextChanged.
                txtAllergy.Text = RTrim(HeroApplication.Character)
                txtAllergy.SelectionStart = Len(txtAllergy.Text)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The value passed in is ignored.
    ''' </summary>
    Private WriteOnly Property IFindDrug_LookUpInfo() As Object Implements HeroClass._Interface.ILookUp.LookUpInfo
        Set(ByVal RHS As Object)

        End Set
    End Property

    Private ReadOnly Property IFindDrug_Code() As String Implements HeroClass._Interface.ILookUp.Code
        Get

            If Not mobjDataSet Is Nothing Then
                ' Guards against a selection beyond the filtered rows. RowCount reruns Filter on
                ' every call. When the guard fails, the getter returns Nothing.
                If ctlGrid.Row(False) < RowCount Then
                    Return ctlGrid.Item(ctlGrid.Row(True), ColumnIndex.Seq)
                End If
            End If
        End Get
    End Property

    Private ReadOnly Property IFindDrug_Description() As String Implements HeroClass._Interface.ILookUp.Description
        Get
            ' Same guard as Code, but reads the Allergy column.
            If Not mobjDataSet Is Nothing Then
                If ctlGrid.Row(False) < RowCount Then
                    Return ctlGrid.Item(ctlGrid.Row(True), ColumnIndex.Allergy)
                End If
            End If

        End Get
    End Property

    Private ReadOnly Property IFindDrug_Type() As String Implements HeroClass._Interface.ILookUp.Type
        Get
            ' Same guard as Code, but reads the Type label, such as "Brand" or "UDF".
            If Not mobjDataSet Is Nothing Then
                If ctlGrid.Row(False) < RowCount Then
                    Return ctlGrid.Item(ctlGrid.Row(True), ColumnIndex.Type)
                End If
            End If

        End Get
    End Property

End Class
