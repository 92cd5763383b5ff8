' Edits a patient's family history as grid rows. Each row combines a date, a relationship code, an
' age, a problem code with its class, an optional treatment, a confidential flag, notes, and the
' editing user and domain. Activate fetches the record from the parent form and copies it into
' mobjDataSet. The grid then fills itself through the DataLoad handler, which flattens each
' non-deleted Family row and its five child relations into one grid row. LoadDataSet goes the
' other way, matching grid rows back to Family rows or creating new ones, and is reached through
' the IData and IProfile LoadDataSet members. Those members do nothing until Activate has set
' mobjDataSet, and IData_Clear drops it again.
Imports HeroControl
Imports HeroClass

Public Class Family
    Inherits CdsBase
    Implements HeroClass._Interface.IData, HeroClass._Interface.IProfile

    ''' <summary>
    ''' Working copy of the record's dataset. While it is Nothing, IData_LoadDataSet,
    ''' IProfile_LoadDataSet and the IData_DataSet setter all do nothing, and the next Activate
    ''' fetches it again.
    ''' </summary>
    Private mobjDataSet As CdsDataSet
    ''' <summary>
    ''' Lookup settings for the problem code table, built once in Family_Load and used by the New
    ''' Code and Open Code menu handlers.
    ''' </summary>
    Private mobjProblemLookUpInfo As LookUpInfo

    ''' <summary>
    ''' Appended to the grid's registry key, so changing this number changes the key the grid works
    ''' with.
    ''' </summary>
    Private Const GridVersion As Integer = 1008

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#Region " Form Events "

    Private Sub Family_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each handler gets one MenuItem in the form's context menu and a CloneMenu copy in a
        ' button drop-down, because a MenuItem instance belongs to a single parent menu.
        Dim mniItem As New MenuItem("Relation", New EventHandler(AddressOf mnuNewRelation_Click))

        With ContextMenu.MenuItems
            .Add(mniItem)
        End With

        With btnNew.DropDownMenu.MenuItems
            .Add(mniItem.CloneMenu())
        End With

        mniItem = New MenuItem("Treatment", New EventHandler(AddressOf mnuNewTreatment_Click))

        With ContextMenu.MenuItems
            .Add(mniItem)
        End With

        With btnNew.DropDownMenu.MenuItems
            .Add(mniItem.CloneMenu())
        End With

        ' The Open items reuse the Relation and Treatment captions but go to btnOpen instead of
        ' btnNew, with their own handlers.
        mniItem = New MenuItem("Relation", New EventHandler(AddressOf mnuOpenRelation_Click))

        With ContextMenu.MenuItems
            .Add(mniItem)
        End With

        With btnOpen.DropDownMenu.MenuItems
            .Add(mniItem.CloneMenu())
        End With

        mniItem = New MenuItem("Treatment", New EventHandler(AddressOf mnuOpenTreatment_Click))

        With ContextMenu.MenuItems
            .Add(mniItem)
        End With

        With btnOpen.DropDownMenu.MenuItems
            .Add(mniItem.CloneMenu())
        End With

        ' The save buttons and their separator show only when Profile is False; the active/all
        ' item buttons and their separator are hidden in both modes.
        btnSave.Visible = Not Profile
        btnSaveAndClose.Visible = Not Profile
        btnSeparator1.Visible = Not Profile
        btnActiveItem.Visible = False
        btnAllItem.Visible = False
        btnSeparator5.Visible = False

        mobjProblemLookUpInfo = New LookUpInfo

        With mobjProblemLookUpInfo
            .Name = "Problem"
            .CodeTable = "PROBLEM"
            .Wild = True
        End With
    End Sub

    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        Dim objLookUpInfo As LookUpInfo

        ' Columns are appended in the order of the ColumnIndex enum. Adding, removing or moving a
        ' column here needs the same change to the enum, or every Item call will address the wrong
        ' cell.
        With ctlGrid
            .Column(New GridColumn(GridDataType.DateType, "Date", Nothing, 0, 0, False, True, False, False, True, Nothing))

            ' One LookUpInfo goes to both Relation and Relation Description; its ColumnCode and
            ' ColumnDescription name the two cells a relationship lookup fills.
            objLookUpInfo = New LookUpInfo

            With objLookUpInfo
                .Name = "Relation"
                .ColumnCode = ColumnIndex.Relation
                .ColumnSearch = ColumnIndex.Relation
                .ColumnDescription = ColumnIndex.RelationDescription
                .CodeTable = "RELATIONSHIP"
                .Wild = True
            End With

            .Column(New GridColumn(GridDataType.TextType, "Relation", Nothing, 80, 15, True, False, False, False, True, objLookUpInfo))
            .Column(New GridColumn(GridDataType.TextType, "Relation Description", Nothing, 120, 0, False, True, False, True, False, objLookUpInfo))
            .Column(New GridColumn(GridDataType.LongType, "Age", Nothing, 25, 3, False, False, False, False, False, Nothing))
            ' The Problem column carries no LookUpInfo; its lookup is done by ctlGrid_LookUp
            ' through the FindProblem dialog, which also fills Description and Class.
            .Column(New GridColumn(GridDataType.TextType, "Problem", Nothing, 80, 0, False, False, False, True, True, Nothing))
            ' Description gets 120 in Profile mode and 300 otherwise, and Class passes Profile as
            ' one of its flags, so the layout differs between modes; the registry key keeps the
            ' two apart.
            .Column(New GridColumn(GridDataType.TextType, "Description", Nothing, IIf(Profile, 120, 300), 0, False, False, False, True, False, Nothing))
            .Column(New GridColumn(GridDataType.TextType, "Class", Nothing, 50, 0, False, Profile, True, False, False, Nothing))

            objLookUpInfo = New LookUpInfo

            With objLookUpInfo
                .Name = "Treatment"
                .ColumnCode = ColumnIndex.Treatment
                .ColumnSearch = ColumnIndex.Treatment
                .ColumnDescription = ColumnIndex.TreatmentDescription
                .CodeTable = "TREATMENT"
                .Wild = True
            End With

            .Column(New GridColumn(GridDataType.TextType, "Treatment", Nothing, 60, 15, True, True, False, False, False, objLookUpInfo))
            .Column(New GridColumn(GridDataType.TextType, "Treatment Description", Nothing, 120, 0, False, True, False, True, False, objLookUpInfo))
            ' Header text is "C", with "Confidential" as the column's second text.
            .Column(New GridColumn(GridDataType.CheckBoxType, "C", "Confidential", 0, 0, False, True, False, False, False, Nothing))
            .Column(New GridColumn(GridDataType.TextType, "Notes", Nothing, 50, 0, False, True, True, False, False, Nothing))
            ' Edit Date and Edit Time are both filled from Family.EditDate in DataLoad; only their
            ' column types differ.
            .Column(New GridColumn(GridDataType.DateType, "Edit Date", Nothing, 0, 0, False, True, True, False, False, Nothing))
            .Column(New GridColumn(GridDataType.TimeType, "Edit Time", Nothing, 0, 0, False, True, True, False, False, Nothing))
            .Column(New GridColumn(GridDataType.TextType, "User", Nothing, 60, 0, False, True, True, False, False, Nothing))
            .Column(New GridColumn(GridDataType.TextType, "Domain", Nothing, 60, 0, False, True, True, False, False, Nothing))
        End With
    End Sub

    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Name
    End Sub

    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intRow As Integer
        Dim objFamily As CdsDataSet.Family
        Dim objRelationShipRelation As DataRelation
        Dim objFamilyTypeRelation As DataRelation
        Dim objFamilyUserRelation As DataRelation
        Dim objFamilyDomainRelation As DataRelation
        Dim objTreatmentRelation As DataRelation
        Dim objFamilyDomain As CdsDataSet.FamilyDomain
        Dim objFamilyType As CdsDataSet.FamilyType
        Dim objFamilyUser As CdsDataSet.FamilyUser
        Dim objRelationship As CdsDataSet.RelationShip
        Dim objTreatment As CdsDataSet.Treatment

        ' Child relations are taken by position: 0 relationship, 1 treatment, 2 family type, 3
        ' user, 4 domain. LoadDataSet uses the same positions, so the dataset's relation order
        ' must not change.
        objRelationShipRelation = mobjDataSet.Families.ChildRelations(0)
        objTreatmentRelation = mobjDataSet.Families.ChildRelations(1)
        objFamilyTypeRelation = mobjDataSet.Families.ChildRelations(2)
        objFamilyUserRelation = mobjDataSet.Families.ChildRelations(3)
        objFamilyDomainRelation = mobjDataSet.Families.ChildRelations(4)

        ' Deleted rows are skipped and intRow advances only for kept rows, so the total equals
        ' RowCount, which Activate passes to LoadData. For example, with rows kept, deleted, kept,
        ' the third dataset row lands in grid row 1.
        For Each objFamily In mobjDataSet.Families
            If Not objFamily.Deleted Then
                With ctlGrid
                    .Item(intRow, ColumnIndex._Date, False) = objFamily._Date

                    ' Each child loop writes the same cells, so if a Family has several children
                    ' of one kind the last one read is shown; with none, those cells are not
                    ' written.
                    For Each objRelationship In objFamily.GetChildRows(objRelationShipRelation)
                        .Item(intRow, ColumnIndex.Relation, False) = objRelationship.Code
                        .Item(intRow, ColumnIndex.RelationDescription, False) = objRelationship.Description
                    Next

                    For Each objTreatment In objFamily.GetChildRows(objTreatmentRelation)
                        .Item(intRow, ColumnIndex.Treatment, False) = objTreatment.Code
                        .Item(intRow, ColumnIndex.TreatmentDescription, False) = objTreatment.Description
                    Next

                    For Each objFamilyType In objFamily.GetChildRows(objFamilyTypeRelation)
                        .Item(intRow, ColumnIndex.Code, False) = objFamilyType.Code
                        .Item(intRow, ColumnIndex.Description, False) = objFamilyType.Description
                        ' The family type's code table is turned into the Class text by
                        ' Problem.CodeTableToClass; LoadDataSet reverses this with
                        ' Problem.ClassToCodeTable.
                        .Item(intRow, ColumnIndex._Class, False) = Problem.CodeTableToClass(objFamilyType.CodeTable)
                    Next

                    .Item(intRow, ColumnIndex.Age, False) = objFamily.Age
                    .Item(intRow, ColumnIndex.Confidential, False) = objFamily.Confidential
                    .Item(intRow, ColumnIndex.Notes, False) = objFamily.Notes
                    .Item(intRow, ColumnIndex.EditDate, False) = objFamily.EditDate
                    .Item(intRow, ColumnIndex.EditTime, False) = objFamily.EditDate

                    For Each objFamilyUser In objFamily.GetChildRows(objFamilyUserRelation)
                        .Item(intRow, ColumnIndex.User, False) = objFamilyUser.Code
                    Next

                    For Each objFamilyDomain In objFamily.GetChildRows(objFamilyDomainRelation)
                        .Item(intRow, ColumnIndex.Domain, False) = objFamilyDomain.Code
                    Next

                    intRow += 1
                End With
            End If
        Next

        ' Syncs the notes editor once loading is done; RowChange ignores its argument and reads
        ' the grid's current row.
        ctlGrid_RowChange(0)
    End Sub

    ''' <summary>
    ''' Called for a newly appended row: the last row gets the current Proxy user and domain, the
    ''' same values LoadDataSet stamps on rows.
    ''' </summary>
    Private Sub ctlGrid_DefaultLoad() Handles ctlGrid.DefaultLoad
        With ctlGrid
            .Item(.RowCount - 1, ColumnIndex.User, False) = Proxy.User
            .Item(.RowCount - 1, ColumnIndex.Domain, False) = Proxy.Domain
        End With
    End Sub

    ''' <summary>
    ''' Rows are editable in both normal and Profile mode.
    ''' </summary>
    Private Sub ctlGrid_IsEditable(ByRef blnIsEditable As Boolean) Handles ctlGrid.IsEditable
        blnIsEditable = True
    End Sub

    Private Sub ctlGrid_LookUp(ByVal intRow As Integer, ByVal intCol As Integer, ByVal blnStartEdit As Boolean) Handles ctlGrid.LookUp
        Dim frmFindProblem As FindProblem

        ' Only the Code and Description columns are handled here; Relation and Treatment carry
        ' LookUpInfo from BuildLayout instead.
        Select Case intCol
            Case ColumnIndex.Code, ColumnIndex.Description
                frmFindProblem = New FindProblem

                With CType(frmFindProblem, HeroClass._Interface.ILookUp)
                    .FirstKeyStroke = blnStartEdit

                    ' Code, Description and Type are read through the dialog's ILookUp side, with
                    ' Type filling the Class cell; on any other result the row is left unchanged.
                    If frmFindProblem.ShowDialog(Me) = DialogResult.OK Then
                        ctlGrid.Item(intRow, ColumnIndex.Code, False) = .Code
                        ctlGrid.Item(intRow, ColumnIndex.Description, False) = .Description
                        ctlGrid.Item(intRow, ColumnIndex._Class, False) = .Type
                    End If
                End With

                ' Disposed after both OK and Cancel, since a form shown with ShowDialog is not
                ' disposed when it closes.
                frmFindProblem.Dispose()

                ' If the chosen problem code already appears in another row, CheckUnique clears
                ' it, and the description and class are cleared here.
                If Not ctlGrid.CheckUnique(ColumnIndex.Code) Then
                    ctlGrid.Item(intRow, ColumnIndex.Description, False) = Nothing
                    ctlGrid.Item(intRow, ColumnIndex._Class, False) = Nothing
                End If
        End Select
    End Sub

    Private Sub ctlGrid_OkAppend(ByRef blnOkAppend As Boolean) Handles ctlGrid.OkAppend
        ' A new row may only be appended once the current last row has both a problem code and a
        ' relation. For example, a last row with Relation filled but Problem empty blocks the
        ' append.
        blnOkAppend = Me.ValidRow(ctlGrid.RowCount - 1)
    End Sub

    Private Sub ctlGrid_OkDelete(ByRef blnOkDelete As Boolean, ByVal intRow As Integer) Handles ctlGrid.OkDelete
        ' Deletes are always allowed; the Family row is marked Deleted later, when LoadDataSet
        ' finds no valid grid row for it.
        blnOkDelete = True
    End Sub

    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        ' With Name "Family" and Profile True the key is "FamilyProfile1008", otherwise
        ' "Family1008", so the two layouts get separate keys.
        strRegistryKey = Name & IIf(Profile, "Profile", "") & GridVersion
    End Sub

    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        ' Setting IData_DataSet to Nothing makes the setter reload the grid from the parent form's
        ' dataset.
        IData_DataSet = Nothing
    End Sub

    Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange
        ' Uses ctlGrid.Row rather than intRow, so the call from DataLoad with 0 still shows the
        ' notes of whatever row is current.
        tpeNotes.Data = ctlGrid.Item(ctlGrid.Row(False), ColumnIndex.Notes, False)
    End Sub

    Private Sub tpeNotes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpeNotes.TextChanged
        ' Each edit in the notes editor goes straight back to the current row's Notes cell, which
        ' LoadDataSet later copies into Family.Notes.
        ctlGrid.Item(ctlGrid.Row(False), ColumnIndex.Notes, False) = tpeNotes.Data
    End Sub

#End Region

#Region " Public Function "

    ''' <summary>
    ''' Fetches and shows the record only when mobjDataSet is Nothing (first use or after
    ''' IData_Clear); otherwise it returns at once. The wait cursor appears only for
    ''' OmhOptrOpenRecord, so the cancel path from the IData_DataSet setter reloads without it.
    ''' </summary>
    Public Sub Activate(Optional ByVal intOperation As Integer = OmhOptr.OmhOptrOpenRecord)
        If mobjDataSet Is Nothing Then
            If intOperation = OmhOptr.OmhOptrOpenRecord Then
                HeroApplication.WaitCursor(True)
            End If

            ' Copy gives this form its own dataset, so grid edits go into the copy rather than
            ' into the dataset the parent returned.
            mobjDataSet = CType(CType(ParentForm, HeroClass._Interface.IRecord).FetchData(Nothing, OmhTbl.Family, intOperation, #12/30/1899#, #12/30/1899#, "").Copy(), CdsDataSet)

            If intOperation = OmhOptr.OmhOptrOpenRecord Then
                HeroApplication.WaitCursor(False)
            End If

            ' Takes the Family view from the parent's profile directly when Profile is True, or
            ' through its TreatmentFamily view otherwise; IIf evaluates both calls before
            ' choosing. The copy is passed to that view's LoadDataSet with blnClear True before
            ' the grid is filled from the copy.
            CType(IIf(Profile, CType(ParentForm, HeroClass._Interface.IProfile).Profile(OmhTbl.Family), CType(ParentForm, HeroClass._Interface.IProfile).Profile(OmhTbl.TreatmentFamily).Profile(OmhTbl.Family)), HeroClass._Interface.IProfile).LoadDataSet(mobjDataSet, True)
            ctlGrid.LoadData(RowCount)
        End If
    End Sub

#End Region

#Region " Form Properties "

    ''' <summary>
    ''' Fixed overrides for the base class: code "Problem", and False for both HasNewSource and
    ''' HasOpenSource.
    ''' </summary>
    Public Overrides ReadOnly Property Code() As String
        Get
            Code = "Problem"
        End Get
    End Property

    Public Overrides ReadOnly Property HasNewSource() As Boolean
        Get
            HasNewSource = False
        End Get
    End Property

    Public Overrides ReadOnly Property HasOpenSource() As Boolean
        Get
            HasOpenSource = False
        End Get
    End Property

#End Region

#Region " Menu Events "

    Public Overrides Sub mnuNewCode_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' New Code and Open Code act on the problem code table set up in Family_Load.
        HeroApplication.NewCode(mobjProblemLookUpInfo, Nothing)
    End Sub


    Public Overrides Sub mnuOpenCode_Click(ByVal sender As Object, ByVal e As EventArgs)
        HeroApplication.OpenCode(mobjProblemLookUpInfo)
    End Sub

#End Region

#Region " Form Interface & Properties "

    Private ReadOnly Property FormData() As HeroClass._Interface.IData
        Get
            ' Assigns the parent form to an IData through an implicit conversion, so ParentForm
            ' must implement IData.
            FormData = ParentForm
        End Get
    End Property

    ''' <summary>
    ''' Counts Family rows not flagged Deleted, matching the rows DataLoad writes; it is 0 when
    ''' there are no families.
    ''' </summary>
    Private ReadOnly Property RowCount() As Integer
        Get
            Dim objFamily As CdsDataSet.Family

            For Each objFamily In mobjDataSet.Families
                If Not objFamily.Deleted Then
                    RowCount += 1
                End If
            Next

            Return RowCount
        End Get
    End Property

    Private ReadOnly Property ValidRow(ByVal intRow As Integer) As Boolean
        Get
            ' A grid row counts only when both its problem code and relation are non-empty; Len of
            ' Nothing is 0, so blank cells fail. LoadDataSet skips failing rows, and OkAppend
            ' tests the last row.
            Return Len(CType(ctlGrid.Item(intRow, ColumnIndex.Code, False), String)) <> 0 And _
                Len(CType(ctlGrid.Item(intRow, ColumnIndex.Relation, False), String)) <> 0
        End Get
    End Property

#End Region

#Region " Form Functions "

    ''' <summary>
    ''' Writes the grid back into objLoadDataSet, with blnProfile deciding whether descriptions are
    ''' copied too. Needs at least one Patient row, since every new Family is parented to
    ''' Patients(0).
    ''' </summary>
    Private Sub LoadDataSet(ByVal objLoadDataSet As CdsDataSet, ByVal blnProfile As Boolean)
        Dim intRow As Integer
        Dim objFamily As CdsDataSet.Family
        Dim objFamilyDomain As CdsDataSet.FamilyDomain
        Dim objFamilyType As CdsDataSet.FamilyType
        Dim objFamilyUser As CdsDataSet.FamilyUser
        Dim objPatient As CdsDataSet.Patient = objLoadDataSet.Patients(0)
        Dim objRelationship As CdsDataSet.RelationShip
        Dim objRelationShipRelation As DataRelation = objLoadDataSet.Families.ChildRelations(0)
        Dim objTreatment As CdsDataSet.Treatment
        Dim objTreatmentRelation As DataRelation = objLoadDataSet.Families.ChildRelations(1)
        Dim objFamilyTypeRelation As DataRelation = objLoadDataSet.Families.ChildRelations(2)
        Dim objFamilyUserRelation As DataRelation
        Dim objFamilyDomainRelation As DataRelation
        Dim blnFound As Boolean

        ' Every Family starts as Deleted and is cleared only when matched or created for a valid
        ' grid row, so a row removed from the grid, or left without code or relation, stays
        ' Deleted.
        For Each objFamily In objLoadDataSet.Families
            objFamily.Deleted = True
        Next

        For intRow = 0 To ctlGrid.RowCount - 1
            If ValidRow(intRow) Then
                blnFound = False

                ' A Family matches when its date equals the grid date, one of its family types has
                ' the grid's problem code and the code table for its class, and its relationship
                ' code equals the grid relation; Exit For keeps objFamily on the match.
                For Each objFamily In objLoadDataSet.Families
                    If objFamily._Date = CDate(ctlGrid.Item(intRow, ColumnIndex._Date, False)) Then
                        For Each objFamilyType In objFamily.GetChildRows(objFamilyTypeRelation)
                            If objFamilyType.Code = CType(ctlGrid.Item(intRow, ColumnIndex.Code, False), String) And objFamilyType.CodeTable = Problem.ClassToCodeTable(CType(ctlGrid.Item(intRow, ColumnIndex._Class, False), String)) Then
                                For Each objRelationShip In objFamily.GetChildRows(objRelationShipRelation)
                                    ' blnFound is reassigned for each relationship, so with
                                    ' several relationships the last one compared decides.
                                    blnFound = objRelationShip.Code = CType(ctlGrid.Item(intRow, ColumnIndex.Relation, False), String)
                                Next
                            End If
                        Next

                        If blnFound Then
                            Exit For
                        End If
                    End If
                Next

                If blnFound Then
                    objFamily.Deleted = False
                Else
                    ' With no match, a new Family is added under the patient with one empty
                    ' relationship, family type, user and domain child, so the copy loops below
                    ' each have one row to fill.
                    objFamily = objLoadDataSet.Families.NewFamily

                    objFamily.SetParentRow(objPatient)
                    objLoadDataSet.Families.AddFamily(objFamily)
                    objFamily.Deleted = False
                    objFamily.EditDate = Now

                    objRelationship = objLoadDataSet.RelationShips.NewRelationShip
                    objRelationship.SetParentRow(objFamily)
                    objLoadDataSet.RelationShips.AddRelationShip(objRelationship)

                    objFamilyType = objLoadDataSet.FamilyTypes.NewFamilyType
                    objFamilyType.SetParentRow(objFamily)
                    objLoadDataSet.FamilyTypes.AddFamilyType(objFamilyType)

                    objFamilyUser = objLoadDataSet.FamilyUsers.NewFamilyUser
                    objFamilyUser.SetParentRow(objFamily)
                    objLoadDataSet.FamilyUsers.AddFamilyUser(objFamilyUser)

                    objFamilyDomain = objLoadDataSet.FamilyDomains.NewFamilyDomain
                    objFamilyDomain.SetParentRow(objFamily)
                    objLoadDataSet.FamilyDomains.AddFamilyDomain(objFamilyDomain)
                End If

                With ctlGrid
                    ' Values are copied for matched and new rows alike, so a matched Family also
                    ' takes the grid's date, age, confidential flag, notes and treatment.
                    objFamily._Date = .Item(intRow, ColumnIndex._Date, False)

                    For Each objRelationship In objFamily.GetChildRows(objRelationShipRelation)
                        objRelationship.Code = .Item(intRow, ColumnIndex.Relation, False)

                        ' Descriptions are stored only for profile loads; IData_LoadDataSet passes
                        ' False and leaves existing descriptions untouched.
                        If blnProfile Then
                            objRelationship.Description = .Item(intRow, ColumnIndex.RelationDescription, False)
                        End If

                        objRelationship.CodeTable = "RELATIONSHIP"
                    Next

                    For Each objFamilyType In objFamily.GetChildRows(objFamilyTypeRelation)
                        objFamilyType.Code = .Item(intRow, ColumnIndex.Code, False)

                        If blnProfile Then
                            objFamilyType.Description = .Item(intRow, ColumnIndex.Description, False)
                        End If

                        objFamilyType.CodeTable = Problem.ClassToCodeTable(CType(.Item(intRow, ColumnIndex._Class, False), String))
                    Next

                    objFamily.Age = .Item(intRow, ColumnIndex.Age, False)
                    objFamily.Confidential = .Item(intRow, ColumnIndex.Confidential, False)
                    objFamily.Notes = .Item(intRow, ColumnIndex.Notes, False)

                    ' A Treatment child is created only when the grid has treatment text and the
                    ' Family has none yet, since an empty child array has upper bound -1. An
                    ' emptied treatment cell keeps the existing child, with an empty code.
                    If Len(CType(.Item(intRow, ColumnIndex.Treatment, False), String)) <> 0 And objFamily.GetChildRows(objTreatmentRelation).GetUpperBound(0) < 0 Then
                        objTreatment = objLoadDataSet.Treatments.NewTreatment

                        objTreatment.SetParentRow(objFamily)
                        objLoadDataSet.Treatments.AddTreatment(objTreatment)
                    End If

                    For Each objTreatment In objFamily.GetChildRows(objTreatmentRelation)
                        objTreatment.Code = .Item(intRow, ColumnIndex.Treatment, False)

                        If blnProfile Then
                            objTreatment.Description = .Item(intRow, ColumnIndex.TreatmentDescription, False)
                        End If

                        ' The code table is "TREATMENT" when the code has any length and empty
                        ' otherwise, because IIf treats a nonzero Len as True; for example, code
                        ' "" gives "".
                        objTreatment.CodeTable = IIf(Len(objTreatment.Code), "TREATMENT", "")
                    Next
                End With
            End If
        Next

        ' The user and domain relations are needed only for this final pass, which covers all
        ' families, deleted ones included.
        objFamilyUserRelation = objLoadDataSet.Families.ChildRelations(3)
        objFamilyDomainRelation = objLoadDataSet.Families.ChildRelations(4)

        For Each objFamily In objLoadDataSet.Families
            ' For each Family where DataProcess.CompareRow returns True, the user and domain
            ' children get the current Proxy user and domain.
            If (New DataProcess).CompareRow(objLoadDataSet, objLoadDataSet.Families, objFamily) Then
                For Each objFamilyUser In objFamily.GetChildRows(objFamilyUserRelation)
                    objFamilyUser.Code = Proxy.User
                    objFamilyUser.CodeTable = "USER"
                Next

                For Each objFamilyDomain In objFamily.GetChildRows(objFamilyDomainRelation)
                    objFamilyDomain.Code = Proxy.Domain
                    ' The domain code table is left empty when Proxy.Domain is empty.
                    objFamilyDomain.CodeTable = IIf(Len(objFamilyDomain.Code), "DOMAIN", "")
                Next
            End If
        Next
    End Sub

#End Region

#Region " Implemented Interface "

    ''' <summary>
    ''' Get always returns Nothing, and Set acts only while mobjDataSet is set. Setting Nothing
    ''' switches to the parent form's own dataset and reloads the grid; any other value drops the
    ''' copy and re-runs Activate with OmhOptrCancelRecord.
    ''' </summary>
    Property IData_DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get
            Return Nothing
        End Get
        Set(ByVal Value As System.Data.DataSet)
            If Not mobjDataSet Is Nothing Then
                If Value Is Nothing Then
                    mobjDataSet = FormData.DataSet
                    ctlGrid.LoadData(RowCount)
                Else
                    mobjDataSet = Nothing
                    Activate(OmhOptr.OmhOptrCancelRecord)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Dropping the copy means the next Activate fetches again and the LoadDataSet members do
    ''' nothing until then; the grid is reloaded with zero rows.
    ''' </summary>
    Sub IData_Clear() Implements HeroClass._Interface.IData.Clear
        mobjDataSet = Nothing
        tpeNotes.Data = Nothing
        ctlGrid.LoadData(0)
    End Sub

    ''' <summary>
    ''' Saves the grid into the caller's dataset without descriptions. It is skipped when that
    ''' dataset has no Patient row, because LoadDataSet needs Patients(0).
    ''' </summary>
    Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
        If Not mobjDataSet Is Nothing Then
            With CType(objDataSet, CdsDataSet)
                If .Patients.Count Then
                    LoadDataSet(CType(objDataSet, CdsDataSet), False)
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' This form exposes no nested profile views, so every index returns Nothing.
    ''' </summary>
    ReadOnly Property IProfile_Profile(ByVal intViewIndex As Integer) As HeroClass._Interface.IProfile Implements HeroClass._Interface.IProfile.Profile
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' For a profile load, an empty Patient is added when none exists so LoadDataSet has a parent
    ''' row, and descriptions are stored as well. With blnClear, IData_Clear empties this form
    ''' afterwards.
    ''' </summary>
    Sub IProfile_LoadDataSet(ByVal objDataSet As System.Data.DataSet, ByVal blnClear As Boolean) Implements HeroClass._Interface.IProfile.LoadDataSet
        If Not mobjDataSet Is Nothing Then
            With CType(objDataSet, CdsDataSet)
                If .Patients.Count = 0 Then
                    .Patients.AddPatient(.Patients.NewPatient)
                End If

                LoadDataSet(CType(objDataSet, CdsDataSet), True)

                If blnClear Then
                    IData_Clear()
                End If
            End With
        End If
    End Sub

#End Region

#Region " Menu Events "

    Private Sub mnuNewRelation_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' These handlers reuse the LookUpInfo that BuildLayout attached to the Relation and
        ' Treatment columns.
        HeroApplication.NewCode(ctlGrid.LookUpInfo(ColumnIndex.Relation), Nothing)
    End Sub

    Private Sub mnuNewTreatment_Click(ByVal sender As Object, ByVal e As EventArgs)
        HeroApplication.NewCode(ctlGrid.LookUpInfo(ColumnIndex.Treatment), Nothing)
    End Sub

    Private Sub mnuOpenRelation_Click(ByVal sender As Object, ByVal e As EventArgs)
        HeroApplication.OpenCode(ctlGrid.LookUpInfo(ColumnIndex.Relation))
    End Sub

    Private Sub mnuOpenTreatment_Click(ByVal sender As Object, ByVal e As EventArgs)
        HeroApplication.OpenCode(ctlGrid.LookUpInfo(ColumnIndex.Treatment))
    End Sub

#End Region

#Region " Enumeration Declarations "

    ''' <summary>
    ''' Values are grid column positions and must follow the order of the Column calls in
    ''' ctlGrid_BuildLayout; Code is the column headed "Problem".
    ''' </summary>
    Private Enum ColumnIndex
        _Date
        Relation
        RelationDescription
        Age
        Code
        Description
        _Class
        Treatment
        TreatmentDescription
        Confidential
        Notes
        EditDate
        EditTime
        User
        Domain
    End Enum

#End Region

End Class
