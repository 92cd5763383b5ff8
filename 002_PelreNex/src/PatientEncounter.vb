' Shows a patient's encounters in a read-only grid and opens a chosen one in its own Encounter
' form. Activate fetches a CdsDataSet through the parent form's IRecord only when none is held. It
' then sizes the grid to the rows that pass the DisplayRow filter, which the DataLoad event fills
' in the same enumeration order. OpenSource walks the encounters again with that filter to map the
' selected grid row back to an encounter, copying its number into a new EncounterDataSet. Clearing
' or assigning DataSet drops the held data, so the next activation fetches again.
Imports HeroClass

Public Class PatientEncounter
    Inherits CdsBase
    Implements HeroClass._Interface.IData

    ''' <summary>
    ''' Stays Nothing until Activate fetches. RowCount, DataLoad and OpenSource read it, and Clear
    ''' and the DataSet setter reset it to Nothing.
    ''' </summary>
    Private mobjDataSet As HeroClass.CdsDataSet

    ''' <summary>
    ''' Values are grid column indexes and must follow the order of the Column calls in
    ''' ctlGrid_BuildLayout: Role is column 2, headed Provider, and Description is column 6, headed
    ''' Re.
    ''' </summary>
    Private Enum ColumnIndex
        EncounterDate
        Status
        Role
        Notes
        Template
        Type
        Description
        EditDate
        EditTime
        User
        Domain
    End Enum
    ''' <summary>
    ''' Appended to the control's Name to form the grid's registry key, so changing it yields a
    ''' different key.
    ''' </summary>
    Private Const GridVersion As Integer = 1005

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' A held dataset makes this a no-op, so repeated activation does not refetch. The wait cursor
    ''' shows only for the default GetRecord operation, not for the ResetGrid call from the DataSet
    ''' setter.
    ''' </summary>
    Public Overloads Sub Activate(Optional ByVal intOperation As Integer = HeroClass.CodeType.GetRecord)
        If mobjDataSet Is Nothing Then
            If intOperation = HeroClass.CodeType.GetRecord Then HeroApplication.WaitCursor(True)
            mobjDataSet = CType(CType(ParentForm, _Interface.IRecord).FetchData(Nothing, HeroClass.Table.Encounter, intOperation, #12/30/1899#, #12/30/1899#, ""), HeroClass.CdsDataSet)
            If intOperation = HeroClass.CodeType.GetRecord Then HeroApplication.WaitCursor(False)
            ' RowCount counts only rows passing the DisplayRow filter, so the grid is sized to
            ' exactly what DataLoad fills.
            ctlGrid.LoadData(RowCount)
        End If
    End Sub

    ''' <summary>
    ''' Always False. HasOpenCode below works the same way.
    ''' </summary>
    Public Overrides ReadOnly Property HasNewCode() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property HasOpenCode() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Opens a blank Encounter form and then gives it PatientsDataSet, in the same order as
    ''' mnuNewEncounter_Click.
    ''' </summary>
    Public Overrides Sub NewSource()
        Dim frmNew As Encounter

        frmNew = New Encounter
        HeroApplication.LoadForm(frmNew, Nothing)
        CType(frmNew, _Interface.IData).DataSet = PatientsDataSet
    End Sub

    Public Overrides Sub OpenSource()
        Dim intRow As Integer
        Dim objEncounterDataSet As HeroClass.EncounterDataSet
        Dim objEncounter As HeroClass.EncounterDataSet.Encounter
        Dim objEncounterNo As HeroClass.EncounterDataSet.EncounterNo
        Dim objCdsEncounter As HeroClass.CdsDataSet.Encounter
        Dim objCdsEncounterNo As HeroClass.CdsDataSet.EncounterNo
        Dim _IDRelation As DataRelation

        If mobjDataSet Is Nothing = False Then
            ' Grid rows at or beyond RowCount hold no encounter, so selecting one opens nothing;
            ' with no displayed encounters RowCount is 0 and every selection is ignored.
            If ctlGrid.Row < RowCount Then
                objEncounterDataSet = New HeroClass.EncounterDataSet
                objEncounterDataSet.EnforceConstraints = False
                objEncounter = objEncounterDataSet.Encounters.NewEncounter
                ' The new dataset carries only an Encounter row and one EncounterNo child, with
                ' constraint checks off and only the number filled in.
                objEncounterDataSet.Encounters.AddEncounter(objEncounter)

                objEncounterNo = objEncounterDataSet.EncounterNos.NewEncounterNo
                objEncounterNo.SetParentRow(objEncounter)
                objEncounterDataSet.EncounterNos.AddEncounterNo(objEncounterNo)

                Dim enmEncounters As IEnumerator
                enmEncounters = mobjDataSet.Encounters.GetEnumerator
                Do While enmEncounters.MoveNext
                    objCdsEncounter = CType(enmEncounters.Current, HeroClass.CdsDataSet.Encounter)

                    ' intRow counts only encounters passing the same filter as RowCount and
                    ' DataLoad, so it equals the current encounter's grid row. Example: E1 and E3
                    ' active, E2 inactive, DisplayAllItem False; E2 is skipped, so grid row 1 maps
                    ' to E3.
                    If Me(objCdsEncounter, True) = True Then
                        If intRow = ctlGrid.Row Then
                            ' Relation 0 of Encounters must lead to EncounterNo rows; if an
                            ' encounter has several, the last identifier is the one kept.
                            _IDRelation = mobjDataSet.Encounters.ChildRelations(0)
                            Dim value As DataRow
                            Dim i As Integer
                            i = 0
                            While i < (objCdsEncounter.GetChildRows(_IDRelation)).Length()
                                value = (objCdsEncounter.GetChildRows(_IDRelation))(i)
                                objCdsEncounterNo = CType(value, HeroClass.CdsDataSet.EncounterNo)
                                objEncounterNo.Identifier = objCdsEncounterNo.Identifier
                                i = i + 1
                            End While

                            ' The form receives the new EncounterDataSet, not the grid's
                            ' CdsDataSet, and the search stops at the first hit.
                            HeroApplication.LoadForm(New Encounter, objEncounterDataSet)
                            Exit Sub
                        Else
                            intRow = intRow + 1
                        End If
                    End If
                Loop
            End If
        Else
            ' Reached only when nothing has been fetched; an empty fetched list is handled by the
            ' RowCount check instead.
            MsgBox("No items exist to open.", vbExclamation, Me.Name)
        End If
    End Sub


    ''' <summary>
    ''' Default property, so Me(row, flag) calls it. A row shows when DisplayAllItem and
    ''' blnDisplayAllItem are both True, or when the encounter is Active. Passing False therefore
    ''' tests only Active, which DataLoad uses to pick the status colour.
    ''' </summary>
    Default Friend ReadOnly Property DisplayRow(ByVal objDataRow As DataRow, Optional ByVal blnDisplayAllItem As Boolean = True) As Boolean
        Get
            Return (DisplayAllItem = True And blnDisplayAllItem = True) OrElse (CType(objDataRow, HeroClass.CdsDataSet.Encounter).Active = True)
        End Get
    End Property

    ''' <summary>
    ''' Needs mobjDataSet to be set. It counts the encounters the DisplayRow filter passes with its
    ''' second argument True.
    ''' </summary>
    Private ReadOnly Property RowCount() As Integer
        Get
            Dim intRowCount As Integer
            Dim objEncounter As HeroClass.CdsDataSet.Encounter

            Dim enmEncounters As IEnumerator
            enmEncounters = mobjDataSet.Encounters.GetEnumerator
            Do While enmEncounters.MoveNext
                objEncounter = CType(enmEncounters.Current, HeroClass.CdsDataSet.Encounter)
                If Me(objEncounter, True) = True Then intRowCount = intRowCount + 1
            Loop
            Return intRowCount
        End Get
    End Property

    Private Sub PatientEncounter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The list is view-only: the save, lookup and delete buttons and their separators are
        ' hidden and IsReadOnly is set.
        btnSave.Visible = False
        btnSaveAndClose.Visible = False
        btnSeparator1.Visible = False
        btnLookUp.Visible = False
        btnSeparator2.Visible = False
        btnDeleteItem.Visible = False
        btnSeparator3.Visible = False
        IsReadOnly = True

    End Sub

    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        ' Columns are added in ColumnIndex order; moving one here without changing the enum writes
        ' every later value into the wrong column.
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.[Date], "Date", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.[String], "Status", Nothing, 55, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.[String], "Provider", Nothing, 80, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.[String], "Notes", Nothing, 50, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.[String], "Template", Nothing, 120, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.[String], "Type", Nothing, 120, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.[String], "Re", Nothing, 120, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.[Date], "Edit Date", Nothing, 0, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.[Time], "Edit Time", Nothing, 0, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.[String], "User", Nothing, 60, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.[String], "Domain", Nothing, 60, 0, False, True, False, False, False, Nothing))

    End Sub

    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Me.Name
    End Sub

    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intRow As Integer
        Dim objEncounter As HeroClass.CdsDataSet.Encounter
        Dim _RoleRelation As DataRelation
        Dim _StatusRelation As DataRelation
        Dim _UserRelation As DataRelation
        Dim _DomainRelation As DataRelation
        Dim objEncounterDomain As HeroClass.CdsDataSet.EncounterDomain
        Dim objEncounterRoleName As HeroClass.CdsDataSet.EncounterRoleName
        Dim objEncounterStatus As HeroClass.CdsDataSet.EncounterStatus
        Dim objEncounterUser As HeroClass.CdsDataSet.EncounterUser
        Dim strTmp As String

        ' Child relations are chosen by position: 2 leads to role names, 3 to statuses, 4 to users
        ' and 5 to domains, matching the casts below.
        _RoleRelation = mobjDataSet.Encounters.ChildRelations(2)
        _StatusRelation = mobjDataSet.Encounters.ChildRelations(3)
        _UserRelation = mobjDataSet.Encounters.ChildRelations(4)
        _DomainRelation = mobjDataSet.Encounters.ChildRelations(5)
        Dim enmEncounters As IEnumerator
        enmEncounters = mobjDataSet.Encounters.GetEnumerator
        Do While enmEncounters.MoveNext
            objEncounter = CType(enmEncounters.Current, HeroClass.CdsDataSet.Encounter)

            If Me(objEncounter, True) = True Then
                ' With False, the filter checks only Active, giving the ACT or INACT code whose
                ' colour is registered with the grid.
                strTmp = IIf(Me(objEncounter, False), CodeTable.Encounter_ACT_.ToString, CodeTable.Encounter_INACT_.ToString)
                ctlGrid.Color(CodeTable.Internal_.ToString + ControlChars.Lf + strTmp, HeroApplication.Color(strTmp))

                ctlGrid.Item(intRow, ColumnIndex.EncounterDate) = objEncounter.EncounterDate

                ctlGrid.Item(intRow, ColumnIndex.Notes) = objEncounter.Notes
                ctlGrid.Item(intRow, ColumnIndex.Template) = objEncounter.Template
                ctlGrid.Item(intRow, ColumnIndex.Type) = objEncounter.Type
                ctlGrid.Item(intRow, ColumnIndex.Description) = objEncounter.Description


                Dim value As DataRow
                Dim j As Integer
                j = 0
                ' When an encounter has several status, role, user or domain rows, each loop
                ' overwrites the cell, so the last child row shows; with none the cell is left
                ' unset.
                While j < objEncounter.GetChildRows(_StatusRelation).Length()
                    value = objEncounter.GetChildRows(_StatusRelation)(j)
                    objEncounterStatus = CType(value, HeroClass.CdsDataSet.EncounterStatus)
                    ctlGrid.Item(intRow, ColumnIndex.Status) = objEncounterStatus.Code
                    j = j + 1
                End While
                Dim k As Integer
                k = 0
                While k < objEncounter.GetChildRows(_RoleRelation).Length()
                    value = objEncounter.GetChildRows(_RoleRelation)(k)
                    objEncounterRoleName = CType(value, HeroClass.CdsDataSet.EncounterRoleName)
                    ' Provider names are shown as last name, comma and space, first name.
                    ctlGrid.Item(intRow, ColumnIndex.Role) = objEncounterRoleName.LastName & ", " & objEncounterRoleName.FirstName
                    k = k + 1
                End While
                ctlGrid.Item(intRow, ColumnIndex.EditDate) = objEncounter.EditDate
                ' Both edit columns get the same EditDate value; they differ only in the Date and
                ' Time data types set in BuildLayout.
                ctlGrid.Item(intRow, ColumnIndex.EditTime) = objEncounter.EditDate

                Dim l As Integer
                l = 0
                While l < objEncounter.GetChildRows(_UserRelation).Length()
                    value = objEncounter.GetChildRows(_UserRelation)(l)
                    objEncounterUser = CType(value, HeroClass.CdsDataSet.EncounterUser)
                    ctlGrid.Item(intRow, ColumnIndex.User) = objEncounterUser.Code
                    l = l + 1
                End While
                Dim m As Integer
                m = 0
                While m < objEncounter.GetChildRows(_DomainRelation).Length()
                    value = objEncounter.GetChildRows(_DomainRelation)(m)
                    objEncounterDomain = CType(value, HeroClass.CdsDataSet.EncounterDomain)
                    ctlGrid.Item(intRow, ColumnIndex.Domain) = objEncounterDomain.Code
                    m = m + 1
                End While
                ' intRow advances only for displayed encounters, keeping the filled grid rows
                ' contiguous.
                intRow = intRow + 1
            End If

        Loop
        ' Shows the first row's notes in tpeNotes once loading ends.
        ctlGrid_RowChange(0)

    End Sub

    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
        ' The passed row and column are not used; OpenSource works from the grid's current Row.
        OpenSource()
    End Sub

    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        ' With GridVersion 1005, a control named PatientEncounter would use PatientEncounter1005.
        strRegistryKey = Me.Name & GridVersion
    End Sub

    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        ' Assigning through the setter discards the held data and refetches.
        DataSet = Nothing
    End Sub

    Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange
        ' Notes are read back from the grid cell, not from the dataset.
        tpeNotes.Data = CStr(ctlGrid.Item(intRow, ColumnIndex.Notes))

    End Sub

#Region "  _Interface.IData Implementations"

    Private Property DataSet() As DataSet Implements _Interface.IData.DataSet
        Get
        End Get
        Set(ByVal Value As DataSet)
            ' The assigned value is not stored. If data is held, it is dropped and Activate
            ' refetches with ResetGrid, which skips the wait cursor. With nothing held the
            ' assignment does nothing, and the getter returns Nothing.
            If mobjDataSet Is Nothing = False Then
                mobjDataSet = Nothing
                Activate(CodeType.ResetGrid)
            End If
        End Set
    End Property

    Private Sub Clear() Implements _Interface.IData.Clear
        ' Dropping the dataset lets the next Activate fetch again; the grid is reloaded with zero
        ' rows and the notes pane is emptied.
        mobjDataSet = Nothing
        tpeNotes.Data = Nothing
        ctlGrid.LoadData(0)
    End Sub

    Private Sub LoadDataSet(ByVal objDataSet As DataSet) Implements _Interface.IData.LoadDataSet
    End Sub
#End Region

End Class
