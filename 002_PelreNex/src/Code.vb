' Edits one code and its description, held in the "Code" table of a data set, and links that form
' to the host application through IData, ILookUp and IRecord. The host has to set LookUpInfo
' first, because reading, saving, the lookup dialog and captions all use mobjLookUpInfo. Setting
' IData.DataSet then reads the record, fills the text boxes and decides whether the code may be
' edited. IRecord.Compare writes the text boxes into a copy of the record, and Save and Delete
' later hand that copy on, so Compare must run before them. Overridable hooks let derived forms
' extend loading, display and deletion.
Option Strict Off
Option Explicit On
Imports HeroClass
Imports HeroClass._Interface
Imports HeroControl
Imports C1.Win.C1FlexGrid
Public Class Code
    Inherits System.Windows.Forms.Form
    Implements IData, ILookUp, IRecord

    ''' <summary>
    ''' Passed to WriteExecute on each save.
    ''' </summary>
    Private mblnOverRide As Boolean
    ''' <summary>
    ''' Record as last read or saved. It is replaced only by setting IData.DataSet or by a
    ''' successful save, and the text boxes are filled from it.
    ''' </summary>
    Private mobjDataSet As DataSet
    ''' <summary>
    ''' Copy of mobjDataSet that holds the form's edits. It is assigned only in IRecord_Compare,
    ''' then passed to Delete and Save.
    ''' </summary>
    Private mobjLoadDataSet As DataSet
    Protected mobjLookUpInfo As LookUpInfo

    ''' <summary>
    ''' Values must match the toolbar's button positions: Separator0 takes index 2, so Save is 3 and
    ''' SaveAndClose is 4.
    ''' </summary>
    Private Enum ToolBarIndex
        NewCode
        OpenCode
        Separator0
        Save
        SaveAndClose
    End Enum
    Private Const InsetGroup As Integer = 4
    Private Const InsetDescription As Integer = 7

    ''' <summary>
    ''' Appended to the lookup's CodeTable in the CodeTable column. Nothing concatenates as empty,
    ''' so the base form writes CodeTable unchanged.
    ''' </summary>
    Protected Overridable ReadOnly Property CodeTableSuffixPart() As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' This and the hooks below do nothing here. Derived forms override them to act after the text
    ''' boxes are filled, after display adjustment, after edits are loaded and after lookup info is
    ''' set.
    ''' </summary>
    Protected Overridable WriteOnly Property DataSetSub() As DataSet
        Set(ByVal Value As DataSet)
        End Set
    End Property
    Protected Overridable Sub DisplayAdjustSub(ByVal objDataSet As DataSet)
    End Sub
    Protected Overridable Sub LoadDataSetSub(ByVal objDataSet As DataSet)
    End Sub
    Protected Overridable Sub LookUpInfoSub()
    End Sub
    Protected Overridable Function OkDelete(ByVal mobjDataSet As DataSet) As Boolean
        Return OkDeleteExecute(mobjDataSet)
    End Function

    Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
        Dim intIndex As Integer

        ' The clicked button's position picks the command, so separator clicks match no case and
        ' do nothing.
        intIndex = tlbMain.Buttons.IndexOf(e.Button)
        Select Case intIndex
            Case ToolBarIndex.NewCode
                mnuNewCode_Click(Me, Nothing)

            Case ToolBarIndex.OpenCode
                mnuOpenCode_Click(Me, Nothing)

            Case ToolBarIndex.Save
                HeroApplication.Save()

            Case ToolBarIndex.SaveAndClose
                HeroApplication.SaveAndClose()

        End Select
    End Sub

    Private Sub Code_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        HeroApplication.CloseForm(Me)
    End Sub

    Private Sub Code_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' A True result from ClosingForm cancels the close. The new and open commands use the same
        ' test to abandon their action.
        e.Cancel = HeroApplication.ClosingForm(Me)
    End Sub

    Private Sub Code_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The group stretches to the client width less its left offset and a 4-pixel inset. For
        ' example, a width of 400 with Left 8 gives 388. The description box then fills the group
        ' less a 7-pixel inset.
        grpCode.Width = Me.ClientSize.Width - grpCode.Left - InsetGroup
        txtDescription.Width = grpCode.ClientSize.Width - txtDescription.Left - InsetDescription

        If Not MdiParent Is Nothing Then
            HeroApplication.ResizeForm(Me)
        End If
    End Sub

    Private Sub Code_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Adds Ctrl+N and Ctrl+O items bound to the new and open handlers, then hides every item
        ' so the right-click menu shows none.
        Me.ContextMenu = New ContextMenu
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf Me.mnuNewCode_Click, Shortcut.CtrlN))
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf Me.mnuOpenCode_Click, Shortcut.CtrlO))
        For Each objMenuItem As MenuItem In Me.ContextMenu.MenuItems
            objMenuItem.Visible = False
        Next

    End Sub

    Private Sub txt_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescription.DoubleClick, txtCode.DoubleClick
        mnuOpenCode_Click(Me, Nothing)
    End Sub

#Region " IData "
    ''' <summary>
    ''' Ignores the assigned value and refills both text boxes from mobjDataSet. With several rows
    ''' the last row wins; with none, both boxes stay empty. Callers pass Nothing only to trigger
    ''' the refill.
    ''' </summary>
    Private WriteOnly Property DataSet() As DataSet
        Set(ByVal Rhs As DataSet)
            Dim objDataRow As DataRow

            txtCode.Text = Nothing
            txtDescription.Text = Nothing
            For Each objDataRow In mobjDataSet.Tables("Code").Rows
                txtCode.Text = objDataRow("Code")
                txtDescription.Text = objDataRow("Description")
            Next
            DataSetSub = mobjDataSet
        End Set
    End Property
    Private Property IData_DataSet() As DataSet Implements IData.DataSet
        Get
            Return mobjDataSet
        End Get
        Set(ByVal Value As DataSet)
            ' ReadExecute builds the record to show from the lookup's data set and the given
            ' value. New-record commands pass Nothing here.
            mobjDataSet = ReadExecute(False, mobjLookUpInfo.DataSet, Value, mobjLookUpInfo.DataSet, 19, "", "")
            DataSet = Nothing
            DisplayAdjust()
        End Set
    End Property
    Private Sub IData_Clear() Implements IData.Clear
    End Sub
    ''' <summary>
    ''' Writes the trimmed text boxes into the table's first row, adding a row when the table is
    ''' empty, and stamps CodeTable.
    ''' </summary>
    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements IData.LoadDataSet
        Dim objDataRow As DataRow
        Dim blnChanges As Boolean

        With objDataSet.Tables("Code")
            If .Rows.Count Then
                objDataRow = .Rows(0)
            Else
                objDataRow = .NewRow
                .Rows.Add(objDataRow)
            End If
        End With
        ' If both boxes are blank after trimming, for example "  " and "", blnChanges is False and
        ' every change in the data set is rejected. An untouched new record therefore shows no
        ' changes.
        blnChanges = (Len(RTrim(txtCode.Text)) <> 0) Or (Len(RTrim(txtDescription.Text)) <> 0)
        objDataRow("Code") = RTrim(txtCode.Text)
        objDataRow("Description") = RTrim(txtDescription.Text)
        objDataRow("CodeTable") = mobjLookUpInfo.CodeTable & CodeTableSuffixPart
        If blnChanges = False Then
            objDataSet.RejectChanges()
        Else
            LoadDataSetSub(objDataSet)
        End If
    End Sub

#End Region

#Region " ILookUp "
    ''' <summary>
    ''' The value is ignored.
    ''' </summary>
    Private WriteOnly Property FirstKeyStroke() As Boolean Implements ILookUp.FirstKeyStroke
        Set(ByVal Value As Boolean)
        End Set
    End Property
    Private WriteOnly Property LookUpInfo() As Object Implements ILookUp.LookUpInfo
        Set(ByVal Value As Object)
            ' Under Option Strict Off the object is converted to LookUpInfo at run time; the form
            ' caption becomes the lookup's name.
            mobjLookUpInfo = Value
            Text = mobjLookUpInfo.Name
            LookUpInfoSub()
        End Set
    End Property
    Private ReadOnly Property ILookUp_Code() As String Implements ILookUp.Code
        Get
            Return Nothing
        End Get
    End Property
    Private ReadOnly Property ILookUp_Description() As String Implements ILookUp.Description
        Get
            Return Nothing
        End Get
    End Property
    Private ReadOnly Property ILookUp_Type() As String Implements ILookUp.Type
        Get
            Return Nothing
        End Get
    End Property

#End Region

#Region " IRecord "
    Private Function IRecord_Compare() As Boolean Implements IRecord.Compare
        Dim objDataProcess As DataProcess

        ' Works on a copy so that mobjDataSet keeps the values as read, letting DataProcess
        ' compare them with the form's current values.
        mobjLoadDataSet = mobjDataSet.Copy
        IData_LoadDataSet(mobjLoadDataSet)
        objDataProcess = New DataProcess
        Return objDataProcess.Compare(mobjLoadDataSet)
    End Function
    Private Function IRecord_Delete() As Boolean Implements IRecord.Delete
        Return DeleteExecute(mobjLoadDataSet, Me)
    End Function
    Private Function IRecord_Description() As String Implements IRecord.Description
        Dim objDataRow As DataRow
        Dim strCode As String

        ' Takes the last row's code. An empty table or empty code becomes "New", so a lookup named
        ' "Colors" yields "Colors, New".
        For Each objDataRow In mobjDataSet.Tables("Code").Rows
            strCode = objDataRow("Code")
        Next
        If Len(strCode) = 0 Then
            strCode = "New"
        End If
        strCode = mobjLookUpInfo.Name & ", " & strCode
        Return strCode
    End Function
    Private Function IRecord_FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements IRecord.FetchData
    End Function
    ''' <summary>
    ''' Copying is never offered.
    ''' </summary>
    Private Function IRecord_OkCOpy() As Boolean Implements IRecord.OkCOpy
        Return False
    End Function
    Private Function IRecord_OkDelete() As Boolean Implements IRecord.OkDelete
        Return OkDelete(mobjDataSet)
    End Function
    Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements IRecord.Print
    End Function
    Private Function IRecord_Save() As Boolean Implements IRecord.Save
        Dim objLookUp As LookUpCode
        Dim objDataSet As DataSet
        Dim blnWild As Boolean
        Dim strSearch As String

        objDataSet = mobjDataSet
        objLookUp = New LookUpCode
        ' Wild and Search are cleared so the lookup given to WriteExecute works on exact values.
        ' Their saved values are restored afterwards whether or not the write succeeds.
        blnWild = mobjLookUpInfo.Wild
        strSearch = mobjLookUpInfo.Search
        mobjLookUpInfo.Wild = False
        mobjLookUpInfo.Search = ""
        CType(objLookUp, ILookUp).LookUpInfo = mobjLookUpInfo
        ' Only on success is objDataSet taken as the record and the display adjusted; otherwise
        ' the result stays False.
        If WriteExecute(mobjLookUpInfo.DataSet, mobjLoadDataSet, Me, objLookUp, objDataSet, mblnOverRide, Nothing, 0, False, 0, Nothing, False) Then
            mobjDataSet = objDataSet
            DisplayAdjust()
            IRecord_Save = True
        End If
        mobjLookUpInfo.Wild = blnWild
        mobjLookUpInfo.Search = strSearch
    End Function
    Private Sub IRecord_Copy() Implements IRecord.Copy
    End Sub
    Private Sub IRecord_Refresh() Implements IRecord.Refresh
        RefreshExecute(mobjDataSet, Me)
    End Sub
    Private Sub IRecord_Undo() Implements IRecord.Undo
        ' Refilling from mobjDataSet discards anything typed since the last read or save.
        DataSet = Nothing
        DisplayAdjust()
    End Sub

#End Region

    Private Sub mnuNewCode_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Does nothing while the New button is hidden. Otherwise it stops if ClosingForm vetoes,
        ' and else reads a fresh record by passing Nothing.
        If btnNew.Visible = True Then
            If HeroApplication.ClosingForm(Me) = True Then
                Exit Sub
            End If
            IData_Clear()
            CType(Me, IData).DataSet = Nothing
        End If
    End Sub

    Private Sub mnuOpenCode_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objLookUp As ILookUp

        objLookUp = New LookUpCode
        ' For a new record, the lookup is seeded with what has been typed so far. Constraints are
        ' off so the row can be added before its fields are set.
        If mobjDataSet.Tables("Code").Rows.Count = 0 Then
            Dim objCodeDataSet As New CodeDataSet
            Dim objCodeDataRow As CodeDataSet.Code

            objCodeDataSet.EnforceConstraints = False
            objCodeDataRow = objCodeDataSet.Codes.NewCode
            objCodeDataSet.Codes.AddCode(objCodeDataRow)
            objCodeDataRow.Code = txtCode.Text
            objCodeDataRow.Description = txtDescription.Text
            CType(objLookUp, IData).DataSet = objCodeDataSet
        End If
        objLookUp.LookUpInfo = mobjLookUpInfo
        ' On OK the form may still veto through ClosingForm; if it does not, the data set chosen
        ' in the lookup is loaded under a wait cursor. The dialog is disposed on every path.
        If CType(objLookUp, Form).ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Application.DoEvents()
            If HeroApplication.ClosingForm(Me) = True Then
                CType(objLookUp, Form).Dispose()
                Exit Sub
            End If
            Application.DoEvents()
            HeroApplication.WaitCursor(True)
            IData_Clear()
            CType(Me, IData).DataSet = CType(objLookUp, IData).DataSet
            HeroApplication.WaitCursor(False)
        End If
        CType(objLookUp, Form).Dispose()
    End Sub

    Private Sub DisplayAdjust()

        HeroApplication.RefreshTree(Me)
        With mobjDataSet
            ' The code label and box are enabled only when the table has no rows. A new record can
            ' therefore take a code, while an existing record's code stays fixed.
            lblCode.Enabled = .Tables("Code").Rows.Count = 0
            txtCode.Enabled = lblCode.Enabled
            DisplayAdjustSub(mobjDataSet)
        End With
    End Sub
End Class
