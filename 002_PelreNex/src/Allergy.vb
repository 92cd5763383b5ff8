' Shows a patient's allergies in an editable grid and writes the edited rows back into an allergy
' DataSet. Activate fetches a copy of the data from the parent form, and ctlGrid_DataLoad spreads
' each non-deleted allergy and its child rows across one grid row. LoadDataSet does the reverse:
' it matches grid rows to existing allergies, adds new ones, rewrites their child rows and stamps
' the user and domain on rows that CompareRow reports. mobjDataSet is the shared state: while it
' is Nothing, Activate fetches again, and the IData and IProfile members do nothing. The grid
' columns are read and written by ColumnIndex position, so ctlGrid_BuildLayout must add them in
' the same order as the enum.
Partial Public Class Allergy : Inherits CdsBase : Implements HeroClass._Interface.IData, HeroClass._Interface.IProfile

    ''' <summary>
    ''' Working copy of the form's data that backs the grid. Nothing means not loaded yet: Activate
    ''' fetches only then, and IData_Clear resets it to that state.
    ''' </summary>
    Private mobjDataSet As HeroClass.CdsDataSet
    ''' <summary>
    ''' Lookup settings for the ALLERGY code table, built in Allergy_Load and used by the New/Open
    ''' code menu handlers.
    ''' </summary>
    Private mobjAllergyLookUpInfo As HeroControl.LookUpInfo

    ''' <summary>
    ''' Each value is a grid column position, 0 for Seq up to 13 for Domain. ctlGrid_BuildLayout
    ''' adds the columns in exactly this order; inserting a member without adding a matching column
    ''' would shift every later index.
    ''' </summary>
    Private Enum ColumnIndex
        Seq
        Allergy
        Type
        Severity
        SeverityDescription
        Reaction
        ReactionDescription
        _Date
        Confidential
        Notes
        EditDate
        EditTime
        User
        Domain
    End Enum

    ''' <summary>
    ''' Part of the grid's registry key (see ctlGrid_RegistryKey). A new value gives a new key, so a
    ''' grid saved under the old layout is not reused.
    ''' </summary>
    Private Const GridVersion As Integer = 1008

    ''' <summary>
    ''' Severity codes stored in the Severity cell and child rows. Color maps them to colour keys,
    ''' and the severity lookup lists them as choices.
    ''' </summary>
    Private Const SeverityMild As String = "MILD"
    Private Const SeverityModerate As String = "MODERATE"
    Private Const SeveritySevere As String = "SEVERE"

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Operation 19 is the default and the only one that shows the wait cursor; IData_DataSet calls
    ''' with 20 to refetch quietly. The call does nothing while a dataset is already held.
    ''' </summary>
    Public Sub Activate(Optional ByVal intOperation As Integer = 19)

        If IsNothing(mobjDataSet) Then
            If (intOperation = 19) Then
                HeroApplication.WaitCursor(True)
            End If

            ' The fetched set is copied with DataSet.Copy, so grid edits change only this view's
            ' copy until LoadDataSet writes them back into a dataset passed in by the form.
            mobjDataSet = CType(CType(Me.ParentForm, HeroClass._Interface.IRecord).FetchData(Nothing, FormPatientIndex.AllergyView, intOperation, #1/1/1900#, #1/1/1900#, "").Copy, HeroClass.CdsDataSet)

            If (intOperation = 19) Then
                HeroApplication.WaitCursor(False)
            End If

            ' In profile mode the parent's own profile view 11 is used; otherwise it is reached
            ' through view 19. The fetched data is written to that view with the profile flag set.
            CType(IIf(Me.Profile, CType(Me.ParentForm, HeroClass._Interface.IProfile).Profile(11), CType(Me.ParentForm, HeroClass._Interface.IProfile).Profile(19).Profile(11)), HeroClass._Interface.IProfile).LoadDataSet(mobjDataSet, True)

            ' The grid gets one row per allergy not flagged Deleted, the same count that
            ' ctlGrid_DataLoad fills.
            ctlGrid.LoadData(RowCount)
        End If

    End Sub

    ''' <summary>
    ''' Allergies offer no New or Open source action, so both source properties return False.
    ''' </summary>
    Public Overrides ReadOnly Property HasNewSource() As Boolean
        Get

            Return False

        End Get
    End Property

    Public Overrides ReadOnly Property HasOpenSource() As Boolean
        Get

            Return False

        End Get
    End Property

    ''' <summary>
    ''' Opens new-code entry for the ALLERGY code table, using the lookup set up in Allergy_Load.
    ''' </summary>
    Public Overrides Sub mnuNewCode_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        HeroApplication.NewCode(mobjAllergyLookUpInfo, Nothing)

    End Sub

    Public Overrides Sub mnuOpenCode_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        HeroApplication.OpenCode(mobjAllergyLookUpInfo)

    End Sub

    ''' <summary>
    ''' The parent form seen through IData; the DataSet setter reloads from its DataSet.
    ''' </summary>
    Private ReadOnly Property FormData() As HeroClass._Interface.IData

        Get

            Return CType(Me.ParentForm, HeroClass._Interface.IData)

        End Get

    End Property

    ''' <summary>
    ''' Counts the allergies not flagged Deleted. For example, 5 allergies with 2 flagged Deleted
    ''' give 3 grid rows.
    ''' </summary>
    Private ReadOnly Property RowCount() As Integer
        Get
            Dim intCount As Integer
            Dim objAllergy As HeroClass.CdsDataSet.Allergy
            For Each objAllergy In Me.mobjDataSet.Allergies
                If Not objAllergy.Deleted Then
                    intCount = intCount + 1
                End If
            Next
            Return intCount
        End Get
    End Property

    ''' <summary>
    ''' A row counts only when its Seq cell holds text. CStr of an empty cell gives a zero-length
    ''' result, so blank rows are skipped when saving and stop a new row being appended.
    ''' </summary>
    Private ReadOnly Property ValidRow(ByVal intRow As Integer) As Boolean
        Get

            Return (Len(CStr(ctlGrid(intRow, ColumnIndex.Seq, False))) <> 0)

        End Get
    End Property

    ''' <summary>
    ''' Registers the colour for the given severity with the grid under an "Internal$" key. MILD,
    ''' MODERATE and SEVERE map to the ALLERGY-MILD, ALLERGY-MOD and ALLERGY-SEVERE colour keys.
    ''' </summary>
    Private Sub Color(ByVal strSeverity As String)

        Dim strDoctorColorKey As String

        Select Case strSeverity
            Case SeverityMild
                strDoctorColorKey = "ALLERGY-MILD"
            Case SeverityModerate
                strDoctorColorKey = "ALLERGY-MOD"
            Case SeveritySevere
                strDoctorColorKey = "ALLERGY-SEVERE"
        End Select

        ctlGrid.Color("Internal$" & strDoctorColorKey, HeroApplication.Color(strDoctorColorKey, True))

    End Sub

    ''' <summary>
    ''' Writes the grid back into objLoadDataSet. Every allergy is first flagged Deleted; each valid
    ''' grid row then clears the flag on the allergy it matches or adds a new one. Allergies whose
    ''' grid row was removed stay flagged. For example, with 3 allergies and 2 grid rows, where row
    ''' 0 matches allergy B and row 1 matches none: B is unflagged, a new allergy is added for row
    ''' 1, and the other two stay Deleted.
    ''' </summary>
    Private Sub LoadDataSet(ByVal objLoadDataSet As HeroClass.CdsDataSet, ByVal blnProfile As Boolean)

        With objLoadDataSet
            Dim objAllergy As HeroClass.CdsDataSet.Allergy
            ' Reads the first patient row as the parent for new allergies, so the set must hold a
            ' patient. IProfile_LoadDataSet adds one first, and IData_LoadDataSet checks the
            ' count.
            Dim objPatient As HeroClass.CdsDataSet.Patient = .Patients(0)
            ' Child relations are taken by position: 0 severity, 1 reaction, 2 brand, 3 generic, 4
            ' ingredient, 5 base, 6 specific, 7 UDF, 8 user, 9 domain. ctlGrid_DataLoad relies on
            ' the same order.
            Dim objSeverityChildRelation As System.Data.DataRelation = .Allergies.ChildRelations(0)
            Dim objSeverity As HeroClass.CdsDataSet.Severity
            Dim objReactionChildRelation As System.Data.DataRelation = .Allergies.ChildRelations(1)
            Dim objReaction As HeroClass.CdsDataSet.Reaction
            Dim objDomainChildRelation As System.Data.DataRelation = .Allergies.ChildRelations(9)
            Dim objDomain As HeroClass.CdsDataSet.AllergyDomain
            Dim objBrandRelation As System.Data.DataRelation = .Allergies.ChildRelations(2)
            Dim objDrugDin As HeroClass.CdsDataSet.AllergyDrugDin
            Dim objGenericRelation As System.Data.DataRelation = .Allergies.ChildRelations(3)
            Dim objDrugIngredientList As HeroClass.CdsDataSet.DrugIngredientList
            Dim objIngredientRelation As System.Data.DataRelation = .Allergies.ChildRelations(4)
            Dim objDrugIngredient As HeroClass.CdsDataSet.DrugIngredient
            Dim objBaseRelation As System.Data.DataRelation = .Allergies.ChildRelations(5)
            Dim objIngredientBase As HeroClass.CdsDataSet.IngredientBase
            Dim objSpecificRelation As System.Data.DataRelation = .Allergies.ChildRelations(6)
            Dim objSpecificAllergy As HeroClass.CdsDataSet.SpecificAllergy
            Dim objUDFRelation As System.Data.DataRelation = .Allergies.ChildRelations(7)
            Dim objAllergyCode As HeroClass.CdsDataSet.AllergyCode
            Dim objUserChildRelation As System.Data.DataRelation = .Allergies.ChildRelations(8)
            Dim objUser As HeroClass.CdsDataSet.AllergyUser

            For Each objAllergy In .Allergies

                ' Marks every allergy as unmatched, so the match loop below only looks at
                ' allergies that no earlier grid row has claimed.
                objAllergy.Deleted = True

            Next objAllergy

            Dim intAllergyRowCount As Integer
            Dim blnDeleteRowMatch As Boolean
            Dim strType As String

            ' Loop through the grid and update the allergy records accordingly.
            For intAllergyRowCount = 0 To ctlGrid.RowCount - 1 Step 1

                If (ValidRow(intAllergyRowCount)) Then

                    blnDeleteRowMatch = False

                    For Each objAllergy In .Allergies
                        ' A grid row matches an existing allergy only when both the date and the
                        ' type-specific code agree, on an allergy no earlier row has matched (still
                        ' flagged Deleted); otherwise a new allergy is added. Changing the
                        ' date of a row therefore leaves the old allergy Deleted and creates a new
                        ' one. CDate throws if the Date cell is empty or not a date.
                        If objAllergy.Deleted AndAlso (objAllergy._Date = CDate(ctlGrid(intAllergyRowCount, ColumnIndex._Date, False))) Then

                            ' Flags are used only during the load process to prevent duplicate allergy 
                            ' records from being added to the DataSet.
                            strType = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Type, False))

                            If (strType = "Brand") Then
                                ' -- Brand Allergy --
                                For Each objDrugDin In objAllergy.GetChildRows(objBrandRelation)
                                    ' For each type, the last child row examined decides the
                                    ' match. The Type text chooses which relation is searched, so
                                    ' an allergy whose code sits under a different type never
                                    ' matches.
                                    blnDeleteRowMatch = (objDrugDin.Din = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Seq, False)))

                                Next objDrugDin

                            ElseIf (strType = "Generic") Then
                                ' -- Generic Allergy --
                                For Each objDrugIngredientList In objAllergy.GetChildRows(objGenericRelation)
                                    blnDeleteRowMatch = (objDrugIngredientList.Seq = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Seq, False)))

                                Next objDrugIngredientList
                            ElseIf (strType = "Ingredient") Then
                                ' -- Ingredient Allergy --
                                For Each objDrugIngredient In objAllergy.GetChildRows(objIngredientRelation)
                                    ' Ingredient codes are numeric, so the Seq cell goes through
                                    ' CInt; a non-numeric cell throws here.
                                    blnDeleteRowMatch = (objDrugIngredient.Seq = CInt(ctlGrid(intAllergyRowCount, ColumnIndex.Seq, False)))

                                Next objDrugIngredient
                            ElseIf (strType = "Base") Then
                                ' -- Base Allergy --
                                For Each objIngredientBase In objAllergy.GetChildRows(objBaseRelation)
                                    blnDeleteRowMatch = (objIngredientBase.Code = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Seq, False)))

                                Next objIngredientBase
                            ElseIf (strType = "Group") Then
                                ' -- Group Allergy --
                                For Each objSpecificAllergy In objAllergy.GetChildRows(objSpecificRelation)
                                    blnDeleteRowMatch = (objSpecificAllergy.Code = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Seq, False)))

                                Next objSpecificAllergy
                            ElseIf (strType = "UDF") Then
                                ' -- UDF Allergy --
                                For Each objAllergyCode In objAllergy.GetChildRows(objUDFRelation)
                                    blnDeleteRowMatch = (objAllergyCode.Code = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Seq, False)))

                                Next objAllergyCode
                            End If

                            If blnDeleteRowMatch Then

                                ' Leaving the loop early keeps objAllergy pointing at the matched
                                ' row, which the check below relies on.
                                Exit For

                            End If

                        End If

                    Next objAllergy

                    If (blnDeleteRowMatch) Then
                        objAllergy.Deleted = False

                    Else
                        ' -- New Allergy --
                        objAllergy = .Allergies.NewAllergy()
                        objAllergy.SetParentRow(objPatient)
                        .Allergies.AddAllergy(objAllergy)

                        objAllergy.Deleted = False
                        ' EditDate is set only when the allergy is created; matched allergies keep
                        ' their stored edit date here.
                        objAllergy.EditDate = Now

                        ' If not loading the Profile view, add a record into the Severity table for the 
                        ' user entry, since, for the profile, the Severity data has already been set.
                        objSeverity = .Severities.NewSeverity()
                        objSeverity.SetParentRow(objAllergy)
                        .Severities.AddSeverity(objSeverity)

                        ' Add a record to the user table since only one user can modify the record.
                        objUser = .AllergyUsers.NewAllergyUser()
                        objUser.SetParentRow(objAllergy)
                        .AllergyUsers.AddAllergyUser(objUser)

                        objDomain = .AllergyDomains.NewAllergyDomain()
                        objDomain.SetParentRow(objAllergy)
                        .AllergyDomains.AddAllergyDomain(objDomain)


                    End If

                    ' Date, confidential flag and notes are copied for both matched and new
                    ' allergies.
                    objAllergy._Date = CDate(ctlGrid(intAllergyRowCount, ColumnIndex._Date, False))
                    objAllergy.Confidential = CBool(ctlGrid(intAllergyRowCount, ColumnIndex.Confidential, False))
                    objAllergy.Notes = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Notes, False))

                    'NULL OUT ALL CHILD ROWS THAT ARE VALID. In this way, the data process will delete
                    'the record.  If we were to delete the record here, we wouldn't be able to determine
                    'if we want to write it to the database and untracked datasets.
                    For Each objDrugDin In objAllergy.GetChildRows(objBrandRelation)
                        objDrugDin.Din = ""
                        objDrugDin.BrandName = ""
                    Next
                    For Each objDrugIngredientList In objAllergy.GetChildRows(objGenericRelation)
                        objDrugIngredientList.Seq = ""
                        objDrugIngredientList.Description = ""
                    Next
                    For Each objDrugIngredient In objAllergy.GetChildRows(objIngredientRelation)
                        objDrugIngredient.Seq = Nothing
                        objDrugIngredient.Description = ""
                    Next
                    For Each objIngredientBase In objAllergy.GetChildRows(objBaseRelation)
                        objIngredientBase.Code = ""
                        objIngredientBase.Description = ""
                        objIngredientBase.CodeTable = ""
                    Next
                    For Each objSpecificAllergy In objAllergy.GetChildRows(objSpecificRelation)
                        objSpecificAllergy.Code = ""
                        objSpecificAllergy.Description = ""
                        objSpecificAllergy.CodeTable = ""
                    Next
                    For Each objAllergyCode In objAllergy.GetChildRows(objUDFRelation)
                        objAllergyCode.Code = ""
                        objAllergyCode.CodeTable = ""
                    Next


                    ' Type is read again because strType is assigned only when an allergy's date
                    ' matched during the search.
                    strType = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Type, False))


                    If (strType = "Brand") Then
                        ' -- Brand Allergy --
                        If (objAllergy.GetChildRows(objBrandRelation).GetUpperBound(0) < 0) Then
                            objDrugDin = .AllergyDrugDins.NewAllergyDrugDin()
                            objDrugDin.SetParentRow(objAllergy)
                            .AllergyDrugDins.AddAllergyDrugDin(objDrugDin)

                        End If

                        For Each objDrugDin In objAllergy.GetChildRows(objBrandRelation)
                            objDrugDin.Din = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Seq, False))
                            objDrugDin.BrandName = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Allergy, False))

                        Next objDrugDin

                    ElseIf (strType = "Generic") Then
                        ' -- Generic Allergy --
                        If (objAllergy.GetChildRows(objGenericRelation).GetUpperBound(0) < 0) Then
                            objDrugIngredientList = .DrugIngredientLists.NewDrugIngredientList()
                            objDrugIngredientList.SetParentRow(objAllergy)
                            .DrugIngredientLists.AddDrugIngredientList(objDrugIngredientList)

                        End If

                        For Each objDrugIngredientList In objAllergy.GetChildRows(objGenericRelation)
                            objDrugIngredientList.Seq = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Seq, False))
                            objDrugIngredientList.Description = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Allergy, False))

                        Next objDrugIngredientList
                    ElseIf (strType = "Ingredient") Then
                        ' -- Ingredient Allergy --
                        If (objAllergy.GetChildRows(objIngredientRelation).GetUpperBound(0) < 0) Then
                            objDrugIngredient = .DrugIngredients.NewDrugIngredient()
                            objDrugIngredient.SetParentRow(objAllergy)
                            .DrugIngredients.AddDrugIngredient(objDrugIngredient)

                        End If

                        For Each objDrugIngredient In objAllergy.GetChildRows(objIngredientRelation)
                            objDrugIngredient.Seq = CInt(ctlGrid(intAllergyRowCount, ColumnIndex.Seq, False))
                            objDrugIngredient.Description = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Allergy, False))

                        Next objDrugIngredient
                    ElseIf (strType = "Base") Then
                        ' -- Base Allergy --
                        If (objAllergy.GetChildRows(objBaseRelation).GetUpperBound(0) < 0) Then
                            objIngredientBase = .IngredientBases.NewIngredientBase()
                            objIngredientBase.SetParentRow(objAllergy)
                            .IngredientBases.AddIngredientBase(objIngredientBase)

                        End If

                        For Each objIngredientBase In objAllergy.GetChildRows(objBaseRelation)
                            objIngredientBase.Code = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Seq, False))
                            objIngredientBase.Description = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Allergy, False))
                            ' Each code type writes a fixed CodeTable name next to its code:
                            ' INGREDIENTBASE, SPECIFIC or ALLERGY.
                            objIngredientBase.CodeTable = "INGREDIENTBASE"

                        Next objIngredientBase
                    ElseIf (strType = "Group") Then
                        ' -- Group Allergy --
                        If (objAllergy.GetChildRows(objSpecificRelation).GetUpperBound(0) < 0) Then
                            objSpecificAllergy = .SpecificAllergies.NewSpecificAllergy()
                            objSpecificAllergy.SetParentRow(objAllergy)
                            .SpecificAllergies.AddSpecificAllergy(objSpecificAllergy)

                        End If

                        For Each objSpecificAllergy In objAllergy.GetChildRows(objSpecificRelation)
                            objSpecificAllergy.Code = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Seq, False))
                            objSpecificAllergy.Description = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Allergy, False))
                            objSpecificAllergy.CodeTable = "SPECIFIC"

                        Next objSpecificAllergy
                    ElseIf (strType = "UDF") Then
                        ' -- UDF Allergy --
                        If (objAllergy.GetChildRows(objUDFRelation).GetUpperBound(0) < 0) Then
                            objAllergyCode = .AllergyCodes.NewAllergyCode()
                            objAllergyCode.SetParentRow(objAllergy)
                            .AllergyCodes.AddAllergyCode(objAllergyCode)

                        End If

                        For Each objAllergyCode In objAllergy.GetChildRows(objUDFRelation)
                            objAllergyCode.Code = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Seq, False))
                            ' UDF children store only the code. The grid's Allergy text is not
                            ' saved for this type, and ctlGrid_DataLoad shows the code in both
                            ' columns.
                            objAllergyCode.CodeTable = "ALLERGY"


                        Next objAllergyCode

                    End If

                    ' Fills every severity child, including the one made for a new allergy, from
                    ' the Severity and Severity Description cells.
                    For Each objSeverity In objAllergy.GetChildRows(objSeverityChildRelation)
                        objSeverity.Code = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Severity, False))
                        objSeverity.Description = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.SeverityDescription, False))
                        objSeverity.CodeTable = SeveritySevere

                    Next objSeverity

                    ' A reaction child is created only when the Reaction cell has text. An
                    ' existing reaction whose cell is now empty is kept with an empty Code and
                    ' CodeTable by the loop below.
                    If (Len(CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Reaction, False))) <> 0) Then
                        ' A Reaction has been entered for the current allergy.
                        If (objAllergy.GetChildRows(objReactionChildRelation).GetUpperBound(0) < 0) Then
                            ' No Reaction flag has been set.
                            objReaction = .Reactions.NewReaction()
                            objReaction.SetParentRow(objAllergy)
                            .Reactions.AddReaction(objReaction)

                        End If

                    End If

                    For Each objReaction In objAllergy.GetChildRows(objReactionChildRelation)
                        objReaction.Code = CStr(ctlGrid(intAllergyRowCount, ColumnIndex.Reaction, False))
                        objReaction.CodeTable = CStr(IIf(Len(objReaction.Code) <> 0, "REACTION", ""))

                    Next objReaction

                End If

            Next intAllergyRowCount

            ' Loop through the allergy DataRows and update the user and domain information.
            For Each objAllergy In .Allergies
                ' Only allergies for which CompareRow returns True get the current proxy user and
                ' domain written into their child rows. The domain CodeTable is left empty when
                ' the domain code is empty.
                If New HeroClass.DataProcess().CompareRow(objLoadDataSet, objLoadDataSet.Allergies, objAllergy) Then
                    For Each objUser In objAllergy.GetChildRows(objUserChildRelation)
                        objUser.Code = HeroClass.Proxy.User
                        objUser.CodeTable = "USER"

                    Next objUser

                    For Each objDomain In objAllergy.GetChildRows(objDomainChildRelation)
                        objDomain.Code = HeroClass.Proxy.Domain
                        objDomain.CodeTable = CStr(IIf(Len(objDomain.Code) <> 0, "DOMAIN", ""))

                    Next objDomain
                End If
            Next objAllergy


        End With

    End Sub


    ''' <summary>
    ''' Adds a "Reaction" item for new-code and open-code to the context menu, with cloned copies in
    ''' the New and Open drop-downs. Save buttons are hidden in profile mode, the active/all item
    ''' buttons are always hidden, and the ALLERGY lookup is set up.
    ''' </summary>
    Private Sub Allergy_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim mnuItemContext As New MenuItem("Reaction")
        AddHandler mnuItemContext.Click, AddressOf mnuNewReaction_Click
        Me.ContextMenu.MenuItems.Add(mnuItemContext)

        ' A clone is added because one MenuItem instance is already placed in the context menu.
        Me.btnNew.DropDownMenu.MenuItems.Add(mnuItemContext.CloneMenu())

        mnuItemContext = New MenuItem("Reaction")
        AddHandler mnuItemContext.Click, AddressOf mnuOpenReaction_Click
        Me.ContextMenu.MenuItems.Add(mnuItemContext)

        Me.btnOpen.DropDownMenu.MenuItems.Add(mnuItemContext.CloneMenu())

        btnSave.Visible = Not Me.Profile
        btnSaveAndClose.Visible = Not Me.Profile
        btnSeparator1.Visible = Not Me.Profile

        btnActiveItem.Visible = False
        btnAllItem.Visible = False
        btnSeparator5.Visible = False

        mobjAllergyLookUpInfo = New HeroControl.LookUpInfo
        mobjAllergyLookUpInfo.Name = Me.Name
        mobjAllergyLookUpInfo.CodeTable = "ALLERGY"
        mobjAllergyLookUpInfo.Wild = True

    End Sub

    ''' <summary>
    ''' The columns must be added in ColumnIndex order, because every grid read and write addresses
    ''' them by enum value.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Seq.", Nothing, 40, 0, False, True, False, True, True, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Allergy", Nothing, 220, 0, False, False, False, True, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Type", Nothing, 60, 0, False, Me.Profile, False, True, True, Nothing))

        Dim lkiSeverity As New HeroControl.LookUpInfo
        lkiSeverity.ColumnCode = ColumnIndex.Severity
        lkiSeverity.ColumnDescription = ColumnIndex.SeverityDescription
        lkiSeverity.ColumnSearch = ColumnIndex.Severity
        ' Lookup choices are code,description pairs separated by "|", giving MILD/Mild,
        ' MODERATE/Moderate and SEVERE/Severe.
        lkiSeverity.Data = SeverityMild & "," & "Mild" & "|" & SeverityModerate & "," & "Moderate" & "|" & SeveritySevere & "," & "Severe"
        lkiSeverity.Name = "LookUp Severity"
        lkiSeverity.Height = 134
        lkiSeverity.Width = 180
        lkiSeverity.WidthCode = 70
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Severity", Nothing, 70, 0, False, False, False, True, False, lkiSeverity))

        ' Both severity columns share one lookup, which fills the Severity and Severity
        ' Description cells through its ColumnCode and ColumnDescription indexes.
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Severity Description", Nothing, 80, 0, False, True, False, True, False, lkiSeverity))

        ' The variable is reused for the reaction lookup. mnuNewReaction_Click and
        ' mnuOpenReaction_Click later read this lookup back from the Reaction column.
        lkiSeverity = New HeroControl.LookUpInfo
        lkiSeverity.Name = "Reaction"
        lkiSeverity.ColumnCode = ColumnIndex.Reaction
        lkiSeverity.ColumnSearch = ColumnIndex.Reaction
        lkiSeverity.ColumnDescription = ColumnIndex.ReactionDescription
        lkiSeverity.CodeTable = "REACTION"
        lkiSeverity.Wild = True

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Reaction", Nothing, 80, 15, True, Me.Profile, False, False, False, lkiSeverity))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Reaction Description", Nothing, 120, 0, False, True, False, True, False, lkiSeverity))

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Date", Nothing, 0, 0, False, Me.Profile, False, False, True, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.CheckBox, "C", "Confidential", 0, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Notes", Nothing, 50, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Edit Date", Nothing, 0, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Time, "Edit Time", Nothing, 0, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "User", Nothing, 60, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Domain", Nothing, 60, 0, False, True, True, False, False, Nothing))

    End Sub

    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption

        strCaption = Me.Name

    End Sub

    ''' <summary>
    ''' Fills the grid from mobjDataSet, one row per allergy not flagged Deleted. intRow advances
    ''' only for those rows, so rows line up with the RowCount passed to LoadData. When an allergy
    ''' has several children of the same kind, the last one written stays in the cells.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad

        Dim intRow As Integer
        Dim objAllergy As HeroClass.CdsDataSet.Allergy
        Dim objSeverityChildRelation As System.Data.DataRelation = mobjDataSet.Allergies.ChildRelations(0)
        Dim objSeverity As HeroClass.CdsDataSet.Severity
        Dim objBrandChildRelation As System.Data.DataRelation = mobjDataSet.Allergies.ChildRelations(2)
        Dim objDrugDin As HeroClass.CdsDataSet.AllergyDrugDin
        Dim objGenericChildRelation As System.Data.DataRelation = mobjDataSet.Allergies.ChildRelations(3)
        Dim objDrugIngredientList As HeroClass.CdsDataSet.DrugIngredientList
        Dim objIngredientChildRelation As System.Data.DataRelation = mobjDataSet.Allergies.ChildRelations(4)
        Dim objDrugIngredient As HeroClass.CdsDataSet.DrugIngredient
        Dim objBaseChildRelation As System.Data.DataRelation = mobjDataSet.Allergies.ChildRelations(5)
        Dim objIngredientBase As HeroClass.CdsDataSet.IngredientBase
        Dim objSpecificChildRelation As System.Data.DataRelation = mobjDataSet.Allergies.ChildRelations(6)
        Dim objSpecificAllergy As HeroClass.CdsDataSet.SpecificAllergy
        Dim objUDFChildRelation As System.Data.DataRelation = mobjDataSet.Allergies.ChildRelations(7)
        Dim objAllergyCode As HeroClass.CdsDataSet.AllergyCode
        Dim objReactionChildRelation As System.Data.DataRelation = mobjDataSet.Allergies.ChildRelations(1)
        Dim objReaction As HeroClass.CdsDataSet.Reaction
        Dim objUserChildRelation As System.Data.DataRelation = mobjDataSet.Allergies.ChildRelations(8)
        Dim objUser As HeroClass.CdsDataSet.AllergyUser
        Dim objDomainChildRelation As System.Data.DataRelation = mobjDataSet.Allergies.ChildRelations(9)
        Dim objDomain As HeroClass.CdsDataSet.AllergyDomain

        ' Loop through the allergy data and set grid accordingly.
        For Each objAllergy In mobjDataSet.Allergies
            If Not objAllergy.Deleted Then
                For Each objSeverity In objAllergy.GetChildRows(objSeverityChildRelation)
                    ' Registers the colour for this severity before the row's cells are set; the
                    ' row is repainted after all its cells are filled.
                    Color(objSeverity.Code)

                    ctlGrid(intRow, ColumnIndex.Severity, False) = objSeverity.Code
                    ctlGrid(intRow, ColumnIndex.SeverityDescription, False) = objSeverity.Description

                Next objSeverity

                ctlGrid(intRow, ColumnIndex._Date, False) = objAllergy._Date

                For Each objDrugDin In objAllergy.GetChildRows(objBrandChildRelation)
                    ctlGrid(intRow, ColumnIndex.Seq, False) = objDrugDin.Din
                    ctlGrid(intRow, ColumnIndex.Allergy, False) = objDrugDin.BrandName
                    ctlGrid(intRow, ColumnIndex.Type, False) = "Brand"

                Next objDrugDin

                For Each objDrugIngredientList In objAllergy.GetChildRows(objGenericChildRelation)
                    ctlGrid(intRow, ColumnIndex.Seq, False) = objDrugIngredientList.Seq
                    ctlGrid(intRow, ColumnIndex.Allergy, False) = objDrugIngredientList.Description
                    ctlGrid(intRow, ColumnIndex.Type, False) = "Generic"

                Next objDrugIngredientList

                For Each objDrugIngredient In objAllergy.GetChildRows(objIngredientChildRelation)
                    ctlGrid(intRow, ColumnIndex.Seq, False) = objDrugIngredient.Seq
                    ctlGrid(intRow, ColumnIndex.Allergy, False) = objDrugIngredient.Description
                    ctlGrid(intRow, ColumnIndex.Type, False) = "Ingredient"

                Next objDrugIngredient

                For Each objIngredientBase In objAllergy.GetChildRows(objBaseChildRelation)
                    ctlGrid(intRow, ColumnIndex.Seq, False) = objIngredientBase.Code
                    ctlGrid(intRow, ColumnIndex.Allergy, False) = objIngredientBase.Description
                    ctlGrid(intRow, ColumnIndex.Type, False) = "Base"

                Next objIngredientBase

                For Each objSpecificAllergy In objAllergy.GetChildRows(objSpecificChildRelation)
                    ctlGrid(intRow, ColumnIndex.Seq, False) = objSpecificAllergy.Code
                    ctlGrid(intRow, ColumnIndex.Allergy, False) = objSpecificAllergy.Description
                    ctlGrid(intRow, ColumnIndex.Type, False) = "Group"

                Next objSpecificAllergy

                ' UDF codes have no description, so the code fills both the Seq and Allergy cells.
                For Each objAllergyCode In objAllergy.GetChildRows(objUDFChildRelation)
                    ctlGrid(intRow, ColumnIndex.Seq, False) = objAllergyCode.Code
                    ctlGrid(intRow, ColumnIndex.Allergy, False) = objAllergyCode.Code
                    ctlGrid(intRow, ColumnIndex.Type, False) = "UDF"

                Next objAllergyCode

                For Each objReaction In objAllergy.GetChildRows(objReactionChildRelation)
                    ctlGrid(intRow, ColumnIndex.Reaction, False) = objReaction.Code
                    ctlGrid(intRow, ColumnIndex.ReactionDescription, False) = objReaction.Description

                Next objReaction

                ctlGrid(intRow, ColumnIndex.Confidential, False) = objAllergy.Confidential
                ctlGrid(intRow, ColumnIndex.Notes, False) = objAllergy.Notes
                ' The one EditDate value feeds both the Edit Date and Edit Time columns, which
                ' show its date and time parts.
                ctlGrid(intRow, ColumnIndex.EditDate, False) = objAllergy.EditDate
                ctlGrid(intRow, ColumnIndex.EditTime, False) = objAllergy.EditDate

                For Each objUser In objAllergy.GetChildRows(objUserChildRelation)
                    ctlGrid(intRow, ColumnIndex.User, False) = objUser.Code

                Next objUser

                For Each objDomain In objAllergy.GetChildRows(objDomainChildRelation)
                    ctlGrid(intRow, ColumnIndex.Domain, False) = objDomain.Code

                Next objDomain

                ctlGrid.RePaintRow(intRow)

                intRow = intRow + 1

            End If

        Next objAllergy

        ' Fills the notes editor from the current grid row once loading ends.
        ctlGrid_RowChange(0)

    End Sub

    ''' <summary>
    ''' A newly appended row defaults to Moderate severity with the current proxy user and domain.
    ''' The Moderate colour is registered and the last row repainted before the cells are filled.
    ''' </summary>
    Private Sub ctlGrid_DefaultLoad() Handles ctlGrid.DefaultLoad

        Color(SeverityModerate)

        ctlGrid.RePaintRow(ctlGrid.RowCount - 1)

        ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.Severity, False) = SeverityModerate
        ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.SeverityDescription, False) = "Moderate"

        ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.User, False) = HeroClass.Proxy.User
        ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.Domain, False) = HeroClass.Proxy.Domain

    End Sub

    Private Sub ctlGrid_IsEditable(ByRef blnIsEditable As Boolean) Handles ctlGrid.IsEditable

        blnIsEditable = True

    End Sub

    ''' <summary>
    ''' Typing in or looking up the Seq, Allergy or Type column opens the FindAllergy dialog.
    ''' blnStartEdit tells it whether a first keystroke started the lookup.
    ''' </summary>
    Private Sub ctlGrid_LookUp(ByVal intRow As Integer, ByVal intCol As Integer, ByVal blnStartEdit As Boolean) Handles ctlGrid.LookUp

        Select Case intCol
            Case ColumnIndex.Seq, ColumnIndex.Allergy, ColumnIndex.Type
                Dim frmFindAllergy As New FindAllergy

                CType(frmFindAllergy, HeroClass._Interface.ILookUp).FirstKeyStroke = blnStartEdit

                ' On OK the chosen code, type and description fill the row; cancelling leaves the
                ' row unchanged.
                If (frmFindAllergy.ShowDialog(Me) = DialogResult.OK) Then
                    Dim objLookUp As HeroClass._Interface.ILookUp = frmFindAllergy

                    ctlGrid(intRow, ColumnIndex.Seq, False) = objLookUp.Code
                    ctlGrid(intRow, ColumnIndex.Type, False) = objLookUp.Type
                    ctlGrid(intRow, ColumnIndex.Allergy, False) = objLookUp.Description

                End If

                ' The dialog is shown modally and disposed once its values have been read.
                frmFindAllergy.Dispose()


                ' The uniqueness check runs even after a cancel. A duplicate Seq clears the row's
                ' Type and Allergy but keeps the Seq text.
                If Not ctlGrid.CheckUnique(ColumnIndex.Seq) Then
                    ctlGrid(intRow, ColumnIndex.Type, False) = Nothing
                    ctlGrid(intRow, ColumnIndex.Allergy, False) = Nothing

                End If

        End Select

    End Sub

    ''' <summary>
    ''' Appending is allowed only when the last row has a Seq.
    ''' </summary>
    Private Sub ctlGrid_OkAppend(ByRef blnOkAppend As Boolean) Handles ctlGrid.OkAppend

        ' Check if the current row has data.
        blnOkAppend = Me.ValidRow(ctlGrid.RowCount - 1)

    End Sub

    Private Sub ctlGrid_OkDelete(ByRef blnOkDelete As Boolean, ByVal intRow As Integer) Handles ctlGrid.OkDelete

        blnOkDelete = True

    End Sub

    ''' <summary>
    ''' After a severity code or description is entered, the row's colour is registered again and
    ''' the row repainted.
    ''' </summary>
    Private Sub ctlGrid_PostDE(ByVal intRow As Integer, ByVal intCol As Integer, ByVal objDataSet As DataSet, ByVal objLookUp As HeroClass._Interface.ILookUp) Handles ctlGrid.PostDE

        Select Case intCol
            Case ColumnIndex.Severity, ColumnIndex.SeverityDescription
                Color(CStr(ctlGrid(intRow, ColumnIndex.Severity, False)))
                ctlGrid.RePaintRow(intRow)

        End Select

    End Sub

    ''' <summary>
    ''' For example, a control named "Allergy" in profile mode gets the key "AllergyProfile1008", so
    ''' profile and non-profile layouts are stored separately.
    ''' </summary>
    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey

        strRegistryKey = Me.Name & CStr(IIf(Me.Profile, "Profile", "")) & GridVersion

    End Sub

    ''' <summary>
    ''' Assigning Nothing through the DataSet setter reloads the grid from the parent form's
    ''' DataSet.
    ''' </summary>
    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad

        IData_DataSet = Nothing

    End Sub

    ''' <summary>
    ''' The intRow argument is not used; the notes editor always follows the grid's current row.
    ''' </summary>
    Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange

        tpeNotes.Data = CStr(ctlGrid(ctlGrid.Row(False), ColumnIndex.Notes, False))

    End Sub

    ''' <summary>
    ''' Copies edits in the notes editor back into the current row's Notes cell, the other half of
    ''' the sync done in ctlGrid_RowChange.
    ''' </summary>
    Private Sub tpeNotes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpeNotes.TextChanged

        ctlGrid(ctlGrid.Row(False), ColumnIndex.Notes, False) = tpeNotes.Data

    End Sub


    ''' <summary>
    ''' The getter has no body, so reading it returns Nothing. The setter does nothing until a
    ''' dataset is loaded. Nothing re-reads the parent form's DataSet into the grid; any other value
    ''' drops the copy and refetches through Activate(20).
    ''' </summary>
    Private Property IData_DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get

        End Get
        Set(ByVal Value As System.Data.DataSet)

            If (Not (mobjDataSet Is Nothing)) Then
                If (Value Is Nothing) Then
                    mobjDataSet = CType(FormData.DataSet, HeroClass.CdsDataSet)

                    ctlGrid.LoadData(RowCount)

                Else
                    mobjDataSet = Nothing

                    Activate(20)

                End If

            End If

        End Set
    End Property


    ''' <summary>
    ''' Drops the dataset so the next Activate fetches again, and empties the notes editor and the
    ''' grid.
    ''' </summary>
    Private Sub IData_Clear() Implements HeroClass._Interface.IData.Clear

        mobjDataSet = Nothing

        tpeNotes.Data = Nothing

        ctlGrid.LoadData(0)

    End Sub

    ''' <summary>
    ''' Writes the grid into the given set only when this view has data and the set already has a
    ''' patient row, which LoadDataSet needs.
    ''' </summary>
    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet

        If Not (mobjDataSet Is Nothing) Then

            With CType(objDataSet, HeroClass.CdsDataSet)
                If (.Patients.Count <> 0) Then

                    LoadDataSet(CType(objDataSet, HeroClass.CdsDataSet), False)

                End If

            End With

        End If

    End Sub

    ''' <summary>
    ''' The getter has no body and returns Nothing.
    ''' </summary>
    Private ReadOnly Property IProfile_Profile(ByVal intViewIndex As Integer) As HeroClass._Interface.IProfile Implements HeroClass._Interface.IProfile.Profile
        Get

        End Get
    End Property

    ''' <summary>
    ''' Adds an empty patient row when there is none, because LoadDataSet reads the first patient.
    ''' It then writes the grid into the set and, when blnClear is set, empties this view
    ''' afterwards.
    ''' </summary>
    Private Sub IProfile_LoadDataSet(ByVal objDataSet As System.Data.DataSet, ByVal blnClear As Boolean) Implements HeroClass._Interface.IProfile.LoadDataSet

        If Not mobjDataSet Is Nothing Then
            With CType(objDataSet, HeroClass.CdsDataSet)
                If .Patients.Count = 0 Then
                    Dim objPatient As HeroClass.CdsDataSet.Patient = .Patients.NewPatient
                    .Patients.AddPatient(objPatient)
                End If
            End With

            LoadDataSet(CType(objDataSet, HeroClass.CdsDataSet), True)

            If blnClear Then
                IData_Clear()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Opens new-code entry using the lookup attached to the Reaction column in
    ''' ctlGrid_BuildLayout.
    ''' </summary>
    Private Sub mnuNewReaction_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        HeroApplication.NewCode(ctlGrid.LookUpInfo(ColumnIndex.Reaction), Nothing)

    End Sub

    Private Sub mnuOpenReaction_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        HeroApplication.OpenCode(ctlGrid.LookUpInfo(ColumnIndex.Reaction))

    End Sub


End Class
