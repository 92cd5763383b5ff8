' Shows a patient's risks in an editable grid, each with a risk-type code, dates, quantity,
' confidentiality flag and notes, and writes grid edits back into a CdsDataSet. Activate fetches
' the data set once through the parent form and fills the grid. The DataLoad handler reads risk
' rows into the grid, and LoadDataSet reverses that by matching each grid row to a risk row by
' begin date and type code. Both directions use the same DisplayRow filter, so the n-th shown risk
' is grid row n. Each changed field stamps the current user and domain onto the risk.
Imports Heroclass.HeroGlobal
Imports HeroControl.HeroControlGlobal

Public Class Risk
    Implements HeroClass._Interface.IData, HeroClass._Interface.IProfile

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Grid column positions: ctlGrid_BuildLayout must add its columns in exactly this order for
    ''' these indexes to address the right cells.
    ''' </summary>
    Private Enum ColumnIndex
        Code = 0
        Description = 1
        Quantity = 2
        BegDate = 3
        EndDate = 4
        Confidential = 5
        Notes = 6
        EditDate = 7
        EditTime = 8
        User = 9
        Domain = 10
    End Enum

    ''' <summary>
    ''' Data set behind the grid; Nothing means not yet fetched or cleared, and most handlers do
    ''' nothing until Activate fills it.
    ''' </summary>
    Private mobjDataSet As HeroClass.CdsDataSet
    ''' <summary>
    ''' Part of the grid's registry key, so changing it separates stored grid settings from those
    ''' saved under the old value.
    ''' </summary>
    Private Const GridVersion As Integer = 1009

    ''' <summary>
    ''' The data set is fetched only while mobjDataSet is Nothing, so repeat activations reuse it;
    ''' the wait cursor is shown only for the default operation value.
    ''' </summary>
    Public Sub Activate(Optional ByVal intOperation As Integer = 19)
        If mobjDataSet Is Nothing Then
            If intOperation = 19 Then HeroApplication.WaitCursor(True)
            mobjDataSet = CType(CType(Me.ParentForm, HeroClass._Interface.IRecord).FetchData(Nothing, FormPatientIndex.RiskView, intOperation, #12/30/1899#, #12/30/1899#, ""), HeroClass.CdsDataSet)
            If intOperation = 19 Then HeroApplication.WaitCursor(False)

            ' Hands the fresh set, with clearing requested, to the IProfile object at index 12 of
            ' the parent, or at 12 within 19 when not in profile mode; this class's own
            ' IProfile_LoadDataSet would write its grid into the set and then clear itself.
            CType(IIf(Me.Profile, CType(Me.ParentForm, HeroClass._Interface.IProfile).Profile(12), CType(Me.ParentForm, HeroClass._Interface.IProfile).Profile(19).Profile(12)), HeroClass._Interface.IProfile).LoadDataSet(mobjDataSet, True)

            ctlGrid.LoadData(RowCount)
        End If
    End Sub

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
    ''' Fetches anew, copies the current grid into that set, and only then toggles DisplayAllItem.
    ''' The write-back must run first, because LoadDataSet marks rows to rematch with DisplayRow,
    ''' which has to use the filter the grid was filled with.
    ''' </summary>
    Public Overrides Sub ViewChange()
        mobjDataSet = CType(CType(Me.ParentForm, HeroClass._Interface.IRecord).FetchData(Nothing, FormPatientIndex.RiskView, 20, #12/30/1899#, #12/30/1899#, ""), HeroClass.CdsDataSet)

        Call IProfile_LoadDataSet(mobjDataSet, False)

        DisplayAllItem = Not DisplayAllItem

        ctlGrid.LoadData(RowCount)
    End Sub

    ''' <summary>
    ''' A row is shown when it is not deleted and either the show-all mode is on (and not suppressed
    ''' by blnDisplayAllItem) or its end date makes it active.
    ''' </summary>
    Private ReadOnly Property DisplayRow(ByVal objDataRow As DataRow, Optional ByVal blnDisplayAllItem As Boolean = True) As Boolean
        Get
            Return Not CType(objDataRow, HeroClass.CdsDataSet.Risk).Deleted And (DisplayAllItem And blnDisplayAllItem OrElse DisplayRowSub(CType(objDataRow, HeroClass.CdsDataSet.Risk).EndDate))
        End Get
    End Property

    ''' <summary>
    ''' Active means the end date is the empty value 12/30/1899 or falls today or later; for example
    ''' an end date of yesterday makes the risk inactive.
    ''' </summary>
    Private Function DisplayRowSub(ByVal dtmDate As Date) As Boolean
        Return dtmDate = #12/30/1899# Or dtmDate >= Today
    End Function

    Private ReadOnly Property FormData() As HeroClass._Interface.IData
        Get
            Return CType(Me.ParentForm, HeroClass._Interface.IData)
        End Get
    End Property

    ''' <summary>
    ''' Counts with the same DisplayRow test that the DataLoad handler uses, so the grid gets one
    ''' row for each risk it will fill.
    ''' </summary>
    Private ReadOnly Property RowCount() As Integer
        Get
            Dim objRisk As HeroClass.CdsDataSet.Risk
            Dim intRowCount As Integer

            For Each objRisk In mobjDataSet.Risks
                If DisplayRow(objRisk) Then
                    intRowCount = intRowCount + 1
                End If
            Next

            Return intRowCount
        End Get
    End Property

    ''' <summary>
    ''' A grid row counts only when its risk code cell is non-empty; blank rows are skipped on
    ''' write-back and block appending.
    ''' </summary>
    Private ReadOnly Property ValidRow(ByVal intRow As Integer) As Boolean
        Get
            Return Len(CStr(ctlGrid(intRow, ColumnIndex.Code, False))) <> 0
        End Get
    End Property

    ''' <summary>
    ''' Merges grid rows into objLoadDataSet. Every shown risk is first flagged deleted, and each
    ''' valid grid row then reclaims one flagged risk or creates a new one. Risks still flagged at
    ''' the end were removed from the grid. Risks hidden by the filter are untouched. If rows were
    ''' reordered, a second pass renumbers SequenceNo.
    ''' </summary>
    Private Sub LoadDataSet(ByVal objLoadDataSet As HeroClass.CdsDataSet, ByVal blnProfile As Boolean)
        Dim objRisk As HeroClass.CdsDataSet.Risk
        Dim objRiskType As HeroClass.CdsDataSet.RiskType
        Dim objRiskUser As HeroClass.CdsDataSet.RiskUser
        Dim objRiskDomain As HeroClass.CdsDataSet.RiskDomain
        Dim dtmDate As Date
        Dim intSequence As Integer
        Dim intDatePart As Integer
        Dim intRow As Integer
        Dim blnFound As Boolean
        Dim blnChanged As Boolean
        Dim blnSequence As Boolean
        Dim objRiskTypeRelation As DataRelation

        Do
            With objLoadDataSet
                Dim objPatientInsure As HeroClass.CdsDataSet.Patient = .Patients(0)

                intSequence = 1

                ' Child relation 0 of Risks links to risk types; LoadDataSetSub assumes 1 is users
                ' and 2 is domains.
                objRiskTypeRelation = .Risks.ChildRelations(0)

                ' Marks exactly the risks the grid was filled with as candidates for matching;
                ' already deleted risks stay deleted.
                For Each objRisk In .Risks
                    objRisk.Deleted = objRisk.Deleted Or DisplayRow(objRisk)
                Next

                For intRow = 0 To ctlGrid.RowCount - 1
                    If ValidRow(intRow) Then
                        blnFound = False
                        For Each objRisk In .Risks
                            ' A risk matches on begin date and risk type code, on a risk no earlier
                            ' row has matched (still flagged deleted); the date part is not compared.
                            If objRisk.Deleted AndAlso objRisk.BegDate = CDate(ctlGrid.GetItem(intRow, ColumnIndex.BegDate, intDatePart)) Then
                                For Each objRiskType In objRisk.GetChildRows(objRiskTypeRelation)
                                    blnFound = (objRiskType.Code = CStr(ctlGrid(intRow, ColumnIndex.Code, False)))
                                Next

                                If blnFound Then
                                    Exit For
                                End If
                            End If
                        Next

                        ' RowOrg gives a row's original position, so any move (for example rows
                        ' swapped by sorting) sets blnChanged and triggers the renumbering pass.
                        blnChanged = blnChanged Or (intRow <> ctlGrid.RowOrg(intRow))

                        If blnFound Then
                            objRisk.Deleted = False
                        Else
                            ' No match: a new risk is built with empty dates and fields, plus one
                            ' type, user and domain child row, so the field comparisons below all
                            ' differ and fill it.
                            objRisk = .Risks.NewRisk
                            objRisk.SetParentRow(objPatientInsure)
                            .Risks.AddRisk(objRisk)
                            objRisk.Deleted = False
                            objRisk.EditDate = Now
                            objRisk.BegDate = #12/30/1899#
                            objRisk.BegDatePart = 0
                            objRisk.EndDate = #12/30/1899#
                            objRisk.EndDatePart = 0
                            objRisk.Quantity = ""
                            objRisk.Confidential = False
                            objRisk.Notes = ""

                            objRiskType = .RiskTypes.NewRiskType()
                            objRiskType.SetParentRow(objRisk)
                            .RiskTypes.AddRiskType(objRiskType)
                            objRiskType.Code = ""

                            objRiskUser = .RiskUsers.NewRiskUser()
                            objRiskUser.SetParentRow(objRisk)
                            .RiskUsers.AddRiskUser(objRiskUser)

                            objRiskDomain = .RiskDomains.NewRiskDomain()
                            objRiskDomain.SetParentRow(objRisk)
                            .RiskDomains.AddRiskDomain(objRiskDomain)
                        End If

                        ' Each field is copied only when it differs, and each copy restamps user
                        ' and domain through LoadDataSetSub, so unchanged rows keep their previous
                        ' stamp.
                        dtmDate = ctlGrid.GetItem(intRow, ColumnIndex.BegDate, intDatePart)
                        If (objRisk.BegDate <> dtmDate) Or (objRisk.BegDatePart <> intDatePart) Then
                            objRisk.BegDate = dtmDate
                            objRisk.BegDatePart = intDatePart
                            Call LoadDataSetSub(objLoadDataSet, objRisk)
                        End If
                        dtmDate = ctlGrid.GetItem(intRow, ColumnIndex.EndDate, intDatePart)
                        If (objRisk.EndDate <> dtmDate) Or (objRisk.EndDatePart <> intDatePart) Then
                            objRisk.EndDate = dtmDate
                            objRisk.EndDatePart = intDatePart
                            Call LoadDataSetSub(objLoadDataSet, objRisk)
                        End If
                        If objRisk.Quantity <> CStr(ctlGrid(intRow, ColumnIndex.Quantity, False)) Then
                            objRisk.Quantity = ctlGrid(intRow, ColumnIndex.Quantity, False)
                            Call LoadDataSetSub(objLoadDataSet, objRisk)
                        End If

                        ' Gives shown active risks even numbers and inactive ones odd, increasing
                        ' in grid order. Starting at 1, rows active, inactive, active get 2, 3, 4,
                        ' while two active rows get 2 and 4.
                        If DisplayRowSub(objRisk.EndDate) Xor intSequence Mod 2 = 0 Then
                            intSequence = intSequence + 1
                        End If
                        ' Sequence numbers are written only on the second pass, after the first
                        ' pass has created any new risks, which the second pass then rematches
                        ' instead of duplicating.
                        If blnSequence Then
                            objRisk.SequenceNo = intSequence
                        End If
                        intSequence = intSequence + 1

                        For Each objRiskType In objRisk.GetChildRows(objRiskTypeRelation)
                            If objRiskType.Code <> CStr(ctlGrid(intRow, ColumnIndex.Code, False)) Then
                                objRiskType.Code = ctlGrid(intRow, ColumnIndex.Code, False)
                                objRiskType.Description = ctlGrid(intRow, ColumnIndex.Description, False)
                                objRiskType.CodeTable = "RISK"
                                Call LoadDataSetSub(objLoadDataSet, objRisk)
                            End If
                        Next
                        If objRisk.Confidential <> CBool(ctlGrid(intRow, ColumnIndex.Confidential, False)) Then
                            objRisk.Confidential = ctlGrid(intRow, ColumnIndex.Confidential, False)
                            Call LoadDataSetSub(objLoadDataSet, objRisk)
                        End If
                        If objRisk.Notes <> CStr(ctlGrid(intRow, ColumnIndex.Notes, False)) Then
                            objRisk.Notes = ctlGrid(intRow, ColumnIndex.Notes, False)
                            Call LoadDataSetSub(objLoadDataSet, objRisk)
                        End If
                    End If
                Next
            End With
            ' Runs a second pass only when the first saw a moved row; after the second pass
            ' blnSequence returns to False and the loop ends.
            If Not blnSequence Then
                blnSequence = blnChanged
            Else
                blnSequence = False
            End If
        Loop Until Not blnSequence
    End Sub

    ''' <summary>
    ''' Stamps a changed risk with the current proxy user and domain through child relations 1 and
    ''' 2; the domain code table stays empty when there is no domain.
    ''' </summary>
    Private Sub LoadDataSetSub(ByVal objLoadDataSet As HeroClass.CdsDataSet, ByVal objRisk As HeroClass.CdsDataSet.Risk)
        Dim objRiskDomain As HeroClass.CdsDataSet.RiskDomain
        Dim objRiskUser As HeroClass.CdsDataSet.RiskUser
        Dim tblParentRelation As DataRelation

        tblParentRelation = objLoadDataSet.Risks.ChildRelations(1)

        For Each objRiskUser In objRisk.GetChildRows(tblParentRelation)
            With objRiskUser
                .Code = HeroClass.Proxy.User
                .CodeTable = "USER"
            End With
        Next

        tblParentRelation = objLoadDataSet.Risks.ChildRelations(2)

        For Each objRiskDomain In objRisk.GetChildRows(tblParentRelation)
            With objRiskDomain
                .Code = HeroClass.Proxy.Domain
                .CodeTable = CType(IIf(Len(.Code) <> 0, "DOMAIN", ""), String)
            End With
        Next

    End Sub

    ''' <summary>
    ''' In profile mode the save buttons and their separator are hidden.
    ''' </summary>
    Private Sub Risk_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btnSave.Visible = Not Me.Profile
        btnSaveAndClose.Visible = Not Me.Profile
        btnSeparator1.Visible = Not Me.Profile
    End Sub

    ''' <summary>
    ''' Risk and Description columns share one lookup on the RISK code table, filling the
    ''' description when a code is chosen; the description column is narrower in profile mode.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        Dim objLookUp As New HeroControl.LookUpInfo

        objLookUp.Name = Me.Name
        objLookUp.ColumnCode = ColumnIndex.Code
        objLookUp.ColumnSearch = ColumnIndex.Code
        objLookUp.ColumnDescription = ColumnIndex.Description
        objLookUp.CodeTable = "RISK"
        objLookUp.Wild = True

        With ctlGrid
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Risk", Nothing, 80, 15, True, False, False, False, True, objLookUp))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Description", Nothing, CInt(IIf(Profile, 104, 180)), 0, False, False, False, True, False, objLookUp))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Quantity", Nothing, 50, 100, False, False, False, False, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Begin Date", Nothing, 0, 0, False, False, False, False, True, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "End Date", Nothing, 0, 0, False, Profile, False, False, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Boolean, "C", "Confidential", 0, 0, False, True, False, False, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Notes", Nothing, 50, 0, False, True, True, False, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Edit Date", Nothing, 0, 0, False, True, True, False, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Time, "Edit Time", Nothing, 0, 0, False, True, True, False, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "User", Nothing, 60, 0, False, True, True, False, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Domain", Nothing, 60, 0, False, True, True, False, False, Nothing))
        End With
    End Sub

    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Me.Name
    End Sub

    ''' <summary>
    ''' One grid row per shown risk, as LoadDataSet writes it back: its type, dates with their parts, user and domain
    ''' (the Risks child relations 0, 1 and 2), in the colour of an active or inactive risk.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        ' Walks risks with the same filter as RowCount, so intRow advances only for shown risks;
        ' the colour is set before the row's cells are written.
        Dim intRow As Integer

        For Each objRisk As HeroClass.CdsDataSet.Risk In mobjDataSet.Risks
            If DisplayRow(objRisk) Then
                If DisplayRowSub(objRisk.EndDate) Then
                    ctlGrid.Color("Internal$RISK-ACT", HeroApplication.Color("RISK-ACT", DisplayAllItem))
                Else
                    ctlGrid.Color("Internal$RISK-INACT", HeroApplication.Color("RISK-INACT", DisplayAllItem))
                End If
                For Each objRiskType As HeroClass.CdsDataSet.RiskType In objRisk.GetChildRows(mobjDataSet.Risks.ChildRelations(0))
                    ctlGrid.Item(intRow, ColumnIndex.Code) = objRiskType.Code
                    ctlGrid.Item(intRow, ColumnIndex.Description) = objRiskType.Description
                Next
                ctlGrid.Item(intRow, ColumnIndex.Quantity) = objRisk.Quantity
                ctlGrid.Item(intRow, ColumnIndex.BegDate, objRisk.BegDatePart) = objRisk.BegDate
                ' Dates go in with their stored date part so the grid can show partial dates; edit
                ' date and edit time both come from EditDate.
                ctlGrid.Item(intRow, ColumnIndex.EndDate, objRisk.EndDatePart) = objRisk.EndDate
                ctlGrid.Item(intRow, ColumnIndex.Confidential) = objRisk.Confidential
                ctlGrid.Item(intRow, ColumnIndex.Notes) = objRisk.Notes
                ctlGrid.Item(intRow, ColumnIndex.EditDate) = objRisk.EditDate
                ctlGrid.Item(intRow, ColumnIndex.EditTime) = objRisk.EditDate
                For Each objRiskUser As HeroClass.CdsDataSet.RiskUser In objRisk.GetChildRows(mobjDataSet.Risks.ChildRelations(1))
                    ctlGrid.Item(intRow, ColumnIndex.User) = objRiskUser.Code
                Next
                For Each objRiskDomain As HeroClass.CdsDataSet.RiskDomain In objRisk.GetChildRows(mobjDataSet.Risks.ChildRelations(2))
                    ctlGrid.Item(intRow, ColumnIndex.Domain) = objRiskDomain.Code
                Next
                intRow = intRow + 1
            End If
        Next
        ' Syncs the notes editor with the current row after the grid is refilled.
        ctlGrid_RowChange(0)
    End Sub

    ''' <summary>
    ''' A newly appended row has no end date yet, so it takes the active colour and is prefilled
    ''' with the current user and domain.
    ''' </summary>
    Private Sub ctlGrid_DefaultLoad() Handles ctlGrid.DefaultLoad

        With ctlGrid
            .Color("Internal$RISK-ACT", HeroApplication.Color("RISK-ACT", DisplayAllItem))
            .RePaintRow(.RowCount - 1)
            .Item(.RowCount - 1, ColumnIndex.User, False) = HeroClass.Proxy.User
            .Item(.RowCount - 1, ColumnIndex.Domain, False) = HeroClass.Proxy.Domain
        End With
    End Sub

    Private Sub ctlGrid_IsEditable(ByRef blnIsEditable As Boolean) Handles ctlGrid.IsEditable
        blnIsEditable = True
    End Sub

    ''' <summary>
    ''' Appending is allowed only once the last row has a risk code, so at most one blank row exists
    ''' at the end.
    ''' </summary>
    Private Sub ctlGrid_OkAppend(ByRef blnOkAppend As Boolean) Handles ctlGrid.OkAppend
        blnOkAppend = ValidRow(ctlGrid.RowCount - 1)
    End Sub

    Private Sub ctlGrid_OkDelete(ByRef blnOkDelete As Boolean, ByVal intRow As Integer) Handles ctlGrid.OkDelete
        blnOkDelete = True
    End Sub

    ''' <summary>
    ''' After an end date is edited, the row is recoloured active or inactive with the same test as
    ''' DisplayRowSub.
    ''' </summary>
    Private Sub ctlGrid_PostDE(ByVal intRow As Integer, ByVal intCol As Integer, ByVal objDataSet As System.Data.DataSet, ByVal objLookUp As HeroClass._Interface.ILookUp) Handles ctlGrid.PostDE
        Select Case intCol
            Case ColumnIndex.EndDate
                If DisplayRowSub(ctlGrid.Item(intRow, ColumnIndex.EndDate, False)) Then
                    ctlGrid.Color("Internal$RISK-ACT", HeroApplication.Color("RISK-ACT", DisplayAllItem))
                Else
                    ctlGrid.Color("Internal$RISK-INACT", HeroApplication.Color("RISK-INACT", DisplayAllItem))
                End If
                ctlGrid.RePaintRow(intRow)
        End Select
    End Sub

    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        ' For example, a form named Risk in profile mode gives RiskProfile1009, keeping profile
        ' and normal layouts apart.
        strRegistryKey = Me.Name & CStr(IIf(Profile, "Profile", "")) & CStr(GridVersion)
    End Sub

    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        ' Assigning Nothing takes the setter's path that reloads the grid from the parent form's
        ' data set.
        Me.DataSet = Nothing
    End Sub

    Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange
        ' Reads the grid's current row rather than intRow, so this also works when called directly
        ' with 0 after a load.
        tpeNotes.Data = ctlGrid.Item(ctlGrid.Row(False), ColumnIndex.Notes, False)
    End Sub

    Private Sub tpeNotes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpeNotes.TextChanged
        ' Keeps the notes cell in step with the editor; this and ctlGrid_RowChange form a two-way
        ' link.
        ctlGrid.Item(ctlGrid.Row(False), ColumnIndex.Notes, False) = tpeNotes.Data
    End Sub

#Region " Property IDatas "

    Private Property DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get
        End Get
        Set(ByVal Value As System.Data.DataSet)
            ' Ignored until data has been loaded. Nothing reuses the parent form's data set, while
            ' any other value discards the set and fetches again with operation 20, without a wait
            ' cursor.
            If Not (mobjDataSet Is Nothing) Then
                If Value Is Nothing Then
                    mobjDataSet = CType(Me.FormData.DataSet, HeroClass.CdsDataSet)
                    ctlGrid.LoadData(RowCount)
                Else
                    mobjDataSet = Nothing
                    Activate(20)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' After clearing, the next Activate fetches again because mobjDataSet is Nothing.
    ''' </summary>
    Private Sub IData_Clear() Implements HeroClass._Interface.IData.Clear
        mobjDataSet = Nothing
        tpeNotes.Data = Nothing
        ctlGrid.LoadData(0)
    End Sub

    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
        If Not (mobjDataSet Is Nothing) Then
            With CType(objDataSet, HeroClass.CdsDataSet)
                ' LoadDataSet parents new risks to Patients(0), so a set without a patient is left
                ' untouched.
                If .Patients.Count <> 0 Then Call LoadDataSet(CType(objDataSet, HeroClass.CdsDataSet), False)
            End With
        End If
    End Sub

#End Region

#Region " ReadOnly IProfile "

    Private ReadOnly Property IProfile_Profile(ByVal intViewIndex As Integer) As HeroClass._Interface.IProfile Implements HeroClass._Interface.IProfile.Profile
        Get
        End Get
    End Property

    Private Sub IProfile_LoadDataSet(ByVal objDataSet As System.Data.DataSet, ByVal blnClear As Boolean) Implements HeroClass._Interface.IProfile.LoadDataSet
        If Not (mobjDataSet Is Nothing) Then
            With CType(objDataSet, HeroClass.CdsDataSet)
                ' Unlike IData_LoadDataSet, a missing patient row is created here so new risks
                ' have a parent.
                If .Patients.Count = 0 Then
                    Dim objPatientInsure As HeroClass.CdsDataSet.Patient = .Patients.NewPatient()
                    .Patients.AddPatient(objPatientInsure)
                End If
                Call LoadDataSet(CType(objDataSet, HeroClass.CdsDataSet), True)
            End With
            ' Clearing after the write-back drops this control's data and empties its grid,
            ' forcing a fresh fetch on its next Activate.
            If blnClear Then IData_Clear()
        End If
    End Sub

#End Region

End Class
