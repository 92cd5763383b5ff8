' A Windows form for one drug record: generic name, strength, form and route sit in text boxes,
' and the record's DINs with brand and manufacturer fill a grid. Opening runs from the FindDrug
' dialog or from New through IData_DataSet, which reads the data into mobjDataSet and then
' repaints the text boxes, the grid and the tree. Text-box edits reach the data only when
' IRecord_Compare copies mobjDataSet into mobjLoadDataSet and writes the text into that copy.
' IRecord_Save and IRecord_Delete both work on mobjLoadDataSet, which only IRecord_Compare fills,
' so Compare has to run before either of them.
Option Explicit Off 
Option Strict Off

Imports HeroClass

Public Class Drug
    Inherits System.Windows.Forms.Form
    Implements _Interface.IData
    Implements _Interface.IRecord

    ''' <summary>
    ''' Passed unchanged to WriteExecute on each save.
    ''' </summary>
    Private mblnOverRide As Boolean
    ''' <summary>
    ''' The record as last read or saved; the text boxes and the grid are painted from it.
    ''' </summary>
    Private mobjDataSet As HeroClass.DrugDataSet
    ''' <summary>
    ''' Working copy of mobjDataSet with the text-box edits applied; Save writes it and Delete
    ''' removes it.
    ''' </summary>
    Private mobjLoadDataSet As HeroClass.DrugDataSet
    ''' <summary>
    ''' Added to the form name to build the grid's registry key, so a form named Drug gets Drug1001.
    ''' </summary>
    Private Const GridVersion As Integer = 1001
    ''' <summary>
    ''' Matches the toolbar button positions: Separator0 takes index 2, so Save is 3 and
    ''' SaveAndClose is 4.
    ''' </summary>
    Private Enum ToolBarIndex
        NewCode
        OpenCode
        Separator0
        Save
        SaveAndClose
    End Enum
    ''' <summary>
    ''' Must follow the column order that ctlGrid_BuildLayout adds: Din 0, Brand 1, Manufacturer 2.
    ''' </summary>
    Private Enum ColumnIndex
        Din
        Brand
        Manufacturer
    End Enum

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Private Code"
    Private ReadOnly Property Preloaded() As Boolean
        Get
            ' Guid.ToString gives 36 characters, the length of the placeholder Din that
            ' IData_LoadDataSet assigns. A record with no DINs, or whose first Din has that
            ' length, therefore counts as not preloaded.
            Return mobjDataSet.DrugDins.Count <> 0 AndAlso mobjDataSet.DrugDins.Item(0).Din.Length <> 36 'Hard Flag
        End Get
    End Property
    Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
        ' A click on the separator at index 2 matches no case and does nothing.
        Select Case tlbMain.Buttons.IndexOf(e.Button)
            Case ToolBarIndex.NewCode
                mnuNewDrug_Click(Me, Nothing)
            Case ToolBarIndex.OpenCode
                mnuOpenDrug_Click(Me, Nothing)
            Case ToolBarIndex.Save
                Save()
            Case ToolBarIndex.SaveAndClose
                SaveAndClose()
        End Select
    End Sub
    Private Sub txt_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGeneric.DoubleClick
        mnuOpenDrug_Click(Me, Nothing)
    End Sub
    Private Sub Drug_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        CloseForm(Me)
    End Sub
    Private Sub Drug_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' ClosingForm's result becomes Cancel, so a True return keeps the form open.
        e.Cancel = ClosingForm(Me)
    End Sub
    Private Sub Drug_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objMenu As System.Windows.Forms.MenuItem 'Tool Bar Menu

        ' These items have no text and are hidden. They carry only the Ctrl+N and Ctrl+O
        ' shortcuts, bound to the new and open handlers.
        ContextMenu = New System.Windows.Forms.ContextMenu
        ContextMenu.MenuItems.Add(New System.Windows.Forms.MenuItem(vbNullString, New System.EventHandler(AddressOf mnuNewDrug_Click), System.Windows.Forms.Shortcut.CtrlN))
        ContextMenu.MenuItems.Add(New System.Windows.Forms.MenuItem(vbNullString, New System.EventHandler(AddressOf mnuOpenDrug_Click), System.Windows.Forms.Shortcut.CtrlO))
        For Each objMenu In ContextMenu.MenuItems
            objMenu.Visible = False
        Next

    End Sub
    Private Sub Drug_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The form is resized to fit only when it is hosted as an MDI child.
        If MdiParent IsNot Nothing Then
            ResizeForm(Me)
        End If
    End Sub
    ''' <summary>
    ''' The setter never reads the assigned value and always repaints from mobjDataSet, so callers
    ''' pass Nothing or mobjDataSet.
    ''' </summary>
    Private WriteOnly Property [DataSet]() As System.Data.DataSet
        Set(ByVal Value As System.Data.DataSet)
            Dim objDrugGeneric As DrugDataSet.DrugGeneric
            Dim objDrugIngredientList As DrugDataSet.DrugIngredientList
            Dim objForm As DrugDataSet.Form
            Dim objRoute As DrugDataSet.Route

            ' The boxes are cleared first, so a record with no matching rows shows blanks and not
            ' the previous record.
            txtGeneric.Text = ""
            txtStrength.Text = ""
            txtForm.Text = ""
            txtRoute.Text = ""
            With mobjDataSet
                With .DrugGenerics
                    ' The relations are taken by position (1 form, 2 route, 3 ingredient list), so
                    ' reordering the relations in DrugDataSet would fill the wrong boxes.
                    Dim dtrForm As System.Data.DataRelation = .ChildRelations.Item(1)
                    Dim dtrRoute As System.Data.DataRelation = .ChildRelations.Item(2)
                    Dim dtrDrugIngredientList As System.Data.DataRelation = .ChildRelations.Item(3)
                    ' Each loop overwrites the box, so when there are several rows the last one's
                    ' value is shown.
                    For Each objDrugGeneric In mobjDataSet.DrugGenerics
                        With objDrugGeneric
                            txtStrength.Text = .Strength
                            For Each objDrugIngredientList In .GetChildRows(dtrDrugIngredientList)
                                txtGeneric.Text = objDrugIngredientList.Description
                            Next
                            For Each objForm In .GetChildRows(dtrForm)
                                txtForm.Text = objForm.Description
                            Next
                            For Each objRoute In .GetChildRows(dtrRoute)
                                txtRoute.Text = objRoute.Description
                            Next
                        End With
                    Next
                End With
            End With

            ' Placeholder-only or empty records give the grid 0 rows, so a generated Din is never
            ' shown.
            ctlGrid.LoadData(IIf(Preloaded, mobjDataSet.DrugDins.Count, 0))

        End Set
    End Property
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        ' The widths are 70, 220 and 100 pixels, in the order that ColumnIndex relies on.
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.CHAR, "Din", , 70))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.CHAR, "Brand", , 220))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.CHAR, "Manufacturer", , 100))
    End Sub
    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Name
    End Sub
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intRowIndex As Integer
        Dim objDrugDin As DrugDataSet.DrugDin
        Dim objManufacturer As DrugDataSet.Manufacturer

        With mobjDataSet
            ' Relation 0 of DrugDins leads to the manufacturer rows; if there are several, the
            ' last one fills the cell.
            Dim dtrManufacturer As System.Data.DataRelation = .DrugDins.ChildRelations.Item(0)
            For Each objDrugDin In .DrugDins
                ' intRowIndex starts at 0 and advances once per DIN, matching the row count passed
                ' to LoadData.
                ctlGrid.Item(intRowIndex, ColumnIndex.Din) = objDrugDin.Din
                ctlGrid.Item(intRowIndex, ColumnIndex.Brand) = objDrugDin.BrandName
                For Each objManufacturer In objDrugDin.GetChildRows(dtrManufacturer)
                    ctlGrid.Item(intRowIndex, ColumnIndex.Manufacturer) = objManufacturer.Description
                Next
                intRowIndex = intRowIndex + 1
            Next
            ctlGrid.Col = ColumnIndex.Din
        End With

    End Sub
    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        strRegistryKey = Name & CStr(GridVersion)
    End Sub
    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        ' Unlike the DataSet setter, this skips the Preloaded check and shows every DIN row.
        ctlGrid.LoadData(mobjDataSet.DrugDins.Count)
    End Sub
#End Region
#Region "Interface Specific"
    ''' <summary>
    ''' Empty; New and Open still call it before loading.
    ''' </summary>
    Private Sub IData_Clear() Implements _Interface.IData.Clear
    End Sub
    Private Property IData_DataSet() As System.Data.DataSet Implements _Interface.IData.DataSet
        Get
            Return mobjDataSet
        End Get
        Set(ByVal Value As System.Data.DataSet)
            ' New passes Nothing and Open passes the dialog's data. Both are read through
            ' ReadExecute, and then the boxes, grid and tree are refreshed.
            mobjDataSet = ReadExecute(False, TableDef.Drug, Value, EntityDef.Drug, HelpDef.Drug, "", "")
            DataSet = Nothing
            RefreshTree(Me)
        End Set
    End Property
    ''' <summary>
    ''' Copies the text boxes into the given data set. When it has no generic row, it first builds
    ''' one with a DIN and an ingredient-list row, each keyed by a fresh GUID.
    ''' </summary>
    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements _Interface.IData.LoadDataSet
        Dim objDrugGeneric As HeroClass.DrugDataSet.DrugGeneric
        Dim objDrugIngredientList As HeroClass.DrugDataSet.DrugIngredientList
        Dim objForm As HeroClass.DrugDataSet.Form
        Dim objRoute As HeroClass.DrugDataSet.Route
        Dim objDrugDin As HeroClass.DrugDataSet.DrugDin
        Dim blnUpdate As Boolean

        With CType(objDataSet, DrugDataSet)
            If .DrugGenerics.Count <> 0 Then
                ' Only the first generic row receives the strength.
                objDrugGeneric = .DrugGenerics.Item(0)
            Else
                objDrugGeneric = .DrugGenerics.NewDrugGeneric
                .DrugGenerics.AddDrugGeneric(objDrugGeneric)
                'Hard Code
                objDrugGeneric.Seq = System.Guid.NewGuid.ToString
                objDrugDin = .DrugDins.NewDrugDin
                objDrugDin.SetParentRow(objDrugGeneric)
                .DrugDins.AddDrugDin(objDrugDin)
                'Hard Code
                objDrugDin.Din = System.Guid.NewGuid.ToString
                objDrugIngredientList = .DrugIngredientLists.NewDrugIngredientList
                objDrugIngredientList.SetParentRow(objDrugGeneric)
                .DrugIngredientLists.AddDrugIngredientList(objDrugIngredientList)
                'Hard Code
                objDrugIngredientList.Seq = System.Guid.NewGuid.ToString
            End If
            ' Taken before any write. If generic and strength are both blank after trimming
            ' trailing spaces, the RejectChanges below undoes every change, including the rows
            ' just created.
            blnUpdate = Len(RTrim(txtGeneric.Text)) <> 0 Or Len(RTrim(txtStrength.Text)) <> 0
            objDrugGeneric.Strength = txtStrength.Text
            ' Every ingredient-list row gets the same generic text.
            For Each objDrugIngredientList In .DrugIngredientLists
                objDrugIngredientList.Description = txtGeneric.Text
            Next
            ' A form row is created only for non-blank text when none exists. Clearing the text
            ' blanks an existing row instead of removing it.
            If Len(RTrim(txtForm.Text)) <> 0 And .Forms.Count = 0 Then
                objForm = .Forms.NewForm
                objForm.SetParentRow(objDrugGeneric)
                .Forms.AddForm(objForm)
            End If
            For Each objForm In .Forms
                objForm.Description = txtForm.Text
                'Hard Code
                objForm.CodeTable = IIf(Len(objForm.Description) <> 0, "FORM", "")
            Next
            ' Same rules as the form rows, with CodeTable ROUTE.
            If Len(RTrim(txtRoute.Text)) <> 0 And .Routes.Count = 0 Then
                objRoute = .Routes.NewRoute
                objRoute.SetParentRow(objDrugGeneric)
                .Routes.AddRoute(objRoute)
            End If
            For Each objRoute In .Routes
                objRoute.Description = txtRoute.Text
                'Hard Code
                objRoute.CodeTable = IIf(Len(objRoute.Description) <> 0, "ROUTE", "")
            Next
            If Not blnUpdate Then
                .RejectChanges()
            End If
        End With
    End Sub
#End Region
#Region "IRecord Specific"
    Private Function IRecord_Compare() As Boolean Implements _Interface.IRecord.Compare
        ' Edits are applied to a copy, so mobjDataSet stays as read and Undo can still repaint
        ' from it.
        mobjLoadDataSet = mobjDataSet.Copy
        IData_LoadDataSet(mobjLoadDataSet)
        ' Returns whatever DataProcess.Compare reports for the edited copy.
        Return (New DataProcess).Compare(mobjLoadDataSet)
    End Function
    Private Function IRecord_Delete() As Boolean Implements _Interface.IRecord.Delete
        Return DeleteExecute(mobjLoadDataSet, Me)
    End Function
    Private Function IRecord_Description() As String Implements _Interface.IRecord.Description
        Dim strDescription As String

        With mobjDataSet
            For Each objDrugIngredientList As HeroClass.DrugDataSet.DrugIngredientList In .DrugIngredientLists
                strDescription = objDrugIngredientList.Description
            Next
            If Len(strDescription) = 0 Then
                strDescription = "New"
            End If
        End With
        Return "Drug, " & strDescription
    End Function
    Private Function IRecord_FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements _Interface.IRecord.FetchData
    End Function
    Private Function IRecord_OkCOpy() As Boolean Implements _Interface.IRecord.OkCOpy
        Return True
    End Function
    Private Function IRecord_OkDelete() As Boolean Implements _Interface.IRecord.OkDelete
        ' A preloaded drug (a real Din) can't be deleted; one added here (a placeholder Din) can, once
        ' saved.
        Return Not Preloaded And OkDeleteExecute(mobjDataSet)
    End Function
    Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements _Interface.IRecord.Print
    End Function
    Private Function IRecord_Save() As Boolean Implements _Interface.IRecord.Save
        'Hard Code Table's here
        If WriteExecute(TableDef.Drug, mobjLoadDataSet, Me, Nothing, mobjDataSet, mblnOverRide, Nothing, 0, False, 0, Nothing, False) Then
            RefreshTree(Me)
            DataSet = mobjDataSet
            Return True
        End If
    End Function
    ''' <summary>
    ''' The text boxes keep their values. The next Compare finds no generic row and builds a new one
    ''' from them, with fresh GUID keys.
    ''' </summary>
    Private Sub IRecord_Copy() Implements _Interface.IRecord.Copy
        mobjDataSet = New DrugDataSet
        mobjDataSet.EnforceConstraints = False
        RefreshTree(Me)
        ctlGrid.LoadData(0)
    End Sub
    Private Sub IRecord_Refresh() Implements _Interface.IRecord.Refresh
        ' The getter hands the current mobjDataSet to RefreshExecute.
        RefreshExecute(IData_DataSet, Me)
    End Sub
    Private Sub IRecord_Undo() Implements _Interface.IRecord.Undo
        ' Text-box edits live only in the boxes until Compare, so repainting from mobjDataSet
        ' discards them.
        DataSet = Nothing
        RefreshTree(Me)
    End Sub
#End Region
#Region "Overrides Code"
    Private Sub mnuNewDrug_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Loading a blank record happens only when ClosingForm returns False.
        If Not ClosingForm(Me) Then
            IData_Clear()
            IData_DataSet = Nothing
        End If
    End Sub
    Private Sub mnuOpenDrug_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dlgOpenRecord As New FindDrug 'Find Dialog

        If dlgOpenRecord.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' The dialog has closed by this point; DoEvents lets pending window messages run
            ' before ClosingForm.
            System.Windows.Forms.Application.DoEvents()
            If Not ClosingForm(Me) Then
                System.Windows.Forms.Application.DoEvents()
                WaitCursor(True)
                IData_Clear()
                IData_DataSet = CType(dlgOpenRecord, _Interface.IData).DataSet
                WaitCursor(False)
            End If
        End If
        ' The dialog is disposed whether or not OK was chosen.
        dlgOpenRecord.Dispose()
    End Sub
#End Region
End Class
