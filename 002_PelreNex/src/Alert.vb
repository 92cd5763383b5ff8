''' <summary>
''' Shows a patient's alerts in an editable grid and writes the grid back into the typed CdsDataSet
''' it was loaded from. Activate fetches the data once through the parent form. ctlGrid_DataLoad
''' then fills one grid row for each alert that passes DisplayRow. LoadDataSet works the other way:
''' it soft-deletes the displayed alerts and then revives or creates one alert per non-blank grid
''' row, with AlertType, AlertUser and AlertDomain child rows. mobjDataSet and the inherited
''' DisplayAllItem flag are the shared state, and DisplayAllItem decides which rows are shown and
''' which are replaced.
''' </summary>
Public Class Alert : Inherits CdsBase : Implements HeroClass._Interface.IData, HeroClass._Interface.IProfile
#Region "Constants"
    ''' <summary>
    ''' Appended to the grid's registry key, so a different value gives a different key.
    ''' </summary>
    Private Const GridVersion As Integer = 1006

    ''' <summary>
    ''' Grid column positions; they match the order in which ctlGrid_BuildLayout adds columns, so
    ''' changing one means changing both.
    ''' </summary>
    Private Enum ColumnIndex
        Code = 0
        Description = 1
        BegDate = 2
        EndDate = 3
        Confidential = 4
        Notes = 5
        EditDate = 6
        EditTime = 7
        User = 8
        Domain = 9
    End Enum
#End Region
#Region "Stuff"
    ''' <summary>
    ''' Nothing until Activate fetches it and again after IData_Clear; most members do nothing while
    ''' it is Nothing.
    ''' </summary>
    Private mobjDataSet As HeroClass.CdsDataSet
#End Region
#Region "Object"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Fetches only when no dataset is held, so repeated activation does not refetch; the wait
    ''' cursor is shown only for the default operation 19.
    ''' </summary>
    Public Sub Activate(Optional ByVal intOperation As Integer = 19)
        If mobjDataSet Is Nothing Then
            If intOperation = 19 Then
                HeroApplication.WaitCursor(True)
            End If

            ' #12/30/1899# is used throughout as the empty date; DisplayRowSub treats an end date
            ' of that value as having no end.
            mobjDataSet = CType(CType(Me.ParentForm, HeroClass._Interface.IRecord).FetchData(Nothing, FormPatientIndex.AlertView, intOperation, #12/30/1899#, #12/30/1899#, ""), HeroClass.CdsDataSet)

            If intOperation = 19 Then
                HeroApplication.WaitCursor(False)
            End If

            ' IIf picks which parent profile receives the data: Profile(13) directly in profile
            ' mode, otherwise Profile(13) of Profile(19). True asks that profile to clear after
            ' loading.
            CType(IIf(Me.Profile, CType(Me.ParentForm, HeroClass._Interface.IProfile).Profile(13), CType(Me.ParentForm, HeroClass._Interface.IProfile).Profile(19).Profile(13)), HeroClass._Interface.IProfile).LoadDataSet(mobjDataSet, True)
            ' The grid is sized from RowCount, which counts only the rows DisplayRow accepts, the
            ' same rows ctlGrid_DataLoad writes.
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
    ''' Toggles between showing all alerts and showing only active ones, while keeping unsaved grid
    ''' edits.
    ''' </summary>
    Public Overrides Sub ViewChange()
        mobjDataSet = CType(CType(Me.ParentForm, HeroClass._Interface.IRecord).FetchData(Nothing, FormPatientIndex.AlertView, 20, #12/30/1899#, #12/30/1899#, ""), HeroClass.CdsDataSet)

        ' Grid edits are merged into the fresh dataset before the flag flips, because
        ' LoadDataSet's delete pass uses DisplayRow under the current mode; flipping first would
        ' soft-delete the wrong set of rows.
        Me.IProfile_LoadDataSet(mobjDataSet, False)
        Me.DisplayAllItem = Not Me.DisplayAllItem
        ctlGrid.LoadData(RowCount)
    End Sub
#Region "Display"
    ''' <summary>
    ''' A row is shown when it is not deleted and either all items are displayed (and
    ''' blnDisplayAllItem is True) or it is active; passing False reduces the test to "not deleted
    ''' and active".
    ''' </summary>
    Private ReadOnly Property DisplayRow(ByVal objDataRow As System.Data.DataRow, Optional ByVal blnDisplayAllItem As Boolean = True) As Boolean
        Get
            Return Not CType(objDataRow, HeroClass.CdsDataSet.Alert).Deleted And (Me.DisplayAllItem And blnDisplayAllItem OrElse DisplayRowSub(CType(objDataRow, HeroClass.CdsDataSet.Alert).EndDate))
        End Get
    End Property
    ''' <summary>
    ''' Active means no end date or an end date of today or later; for example, an end date of
    ''' yesterday is inactive and is shown only when all items are displayed.
    ''' </summary>
    Private Function DisplayRowSub(ByVal dtmDate As Date) As Boolean
        Return dtmDate = #12/30/1899# Or dtmDate >= Today
    End Function
#End Region
    Private ReadOnly Property FormData() As HeroClass._Interface.IData
        Get
            Return CType(Me.ParentForm, HeroClass._Interface.IData)
        End Get
    End Property
    ''' <summary>
    ''' Number of alerts DisplayRow accepts, which is the row count both ctlGrid_DataLoad and
    ''' LoadDataSet's delete pass work over.
    ''' </summary>
    Private ReadOnly Property RowCount() As Integer
        Get
            Dim objDataRow As HeroClass.CdsDataSet.Alert, intCount As Integer

            For Each objDataRow In mobjDataSet.Alerts
                If Me.DisplayRow(objDataRow) Then
                    intCount = intCount + 1
                End If
            Next

            Return intCount
        End Get
    End Property
    ''' <summary>
    ''' A grid row counts only when its alert code cell is non-empty; blank rows are skipped on save
    ''' and block appending.
    ''' </summary>
    Private ReadOnly Property ValidRow(ByVal intRow As Integer) As Boolean
        Get
            Return Len(ctlGrid.Item(intRow, ColumnIndex.Code)) <> 0
        End Get
    End Property
#End Region
#Region "Methods"
#Region "Load"
    ''' <summary>
    ''' Merges the grid into objLoadDataSet. Patients must hold at least one row, and Alerts' child
    ''' relations are taken as 0 types, 1 users, 2 domains. Alerts are never removed from the table;
    ''' unmatched ones just keep Deleted set.
    ''' </summary>
    Private Overloads Sub LoadDataSet(ByVal objLoadDataSet As HeroClass.CdsDataSet, ByVal blnProfile As Boolean)
        Dim objDataRow As HeroClass.CdsDataSet.Alert
        Dim objPatientDataRow As HeroClass.CdsDataSet.Patient = objLoadDataSet.Patients(0)
        Dim objDataRelation As System.Data.DataRelation = CType(objLoadDataSet.Alerts, System.Data.DataTable).ChildRelations(0)
        Dim objDataRecord As HeroClass.CdsDataSet.AlertType
        Dim intIndex As Integer
        Dim intIndex1 As Integer
        Dim objTypeDataRow As HeroClass.CdsDataSet.AlertType
        Dim objUserDataRow As HeroClass.CdsDataSet.AlertUser
        Dim objUserDataRelation As System.Data.DataRelation
        Dim objDomainDataRow As HeroClass.CdsDataSet.AlertDomain
        Dim objDomainDataRelation As System.Data.DataRelation

        'First Delete
        For Each objDataRow In objLoadDataSet.Alerts
            ' Only rows currently displayed get flagged; rows hidden by the current view, such as
            ' expired alerts in active-only mode, keep their flag and so survive the save
            ' untouched.
            objDataRow.Deleted = objDataRow.Deleted Or DisplayRow(objDataRow)
        Next

        'Second do all existing rows
        For intIndex = 0 To ctlGrid.RowCount - 1
            If ValidRow(intIndex) Then
                Dim blnFound As Boolean = False

                For Each objDataRow In objLoadDataSet.Alerts
                    ' A grid row matches a stored alert only when the begin date and the type code
                    ' are both equal, on an alert no earlier row has matched (still flagged deleted).
                    ' blnFound is overwritten for each child row, so the last child type decides.
                    If objDataRow.Deleted AndAlso objDataRow.BegDate = ctlGrid.Item(intIndex, ColumnIndex.BegDate) Then
                        Dim adrAlerts() As System.Data.DataRow = objDataRow.GetChildRows(objDataRelation)

                        For intIndex1 = 0 To adrAlerts.Length - 1
                            objDataRecord = CType(adrAlerts(intIndex1), HeroClass.CdsDataSet.AlertType)
                            blnFound = (objDataRecord.Code = ctlGrid.Item(intIndex, ColumnIndex.Code))
                        Next intIndex1

                        If blnFound Then
                            Exit For
                        End If
                    End If
                Next objDataRow

                ' Found means a flagged alert was matched and is now kept; otherwise the loop has
                ' run out and a new alert is built.
                If blnFound Then
                    objDataRow.Deleted = False
                Else
                    ' A new alert hangs off the first patient row and gets exactly one type, one
                    ' user and one domain child, so the copy steps below have a child to write
                    ' into.
                    objDataRow = objLoadDataSet.Alerts.NewAlert
                    CType(objDataRow, System.Data.DataRow).SetParentRow(objPatientDataRow)
                    objLoadDataSet.Alerts.AddAlert(objDataRow)
                    objDataRow.Deleted = False
                    objDataRow.EditDate = Now

                    objTypeDataRow = objLoadDataSet.AlertTypes.NewAlertType
                    CType(objTypeDataRow, System.Data.DataRow).SetParentRow(objDataRow)
                    objLoadDataSet.AlertTypes.AddAlertType(objTypeDataRow)

                    objUserDataRow = objLoadDataSet.AlertUsers.NewAlertUser
                    CType(objUserDataRow, System.Data.DataRow).SetParentRow(objDataRow)
                    objLoadDataSet.AlertUsers.AddAlertUser(objUserDataRow)

                    objDomainDataRow = objLoadDataSet.AlertDomains.NewAlertDomain
                    CType(objDomainDataRow, System.Data.DataRow).SetParentRow(objDataRow)
                    objLoadDataSet.AlertDomains.AddAlertDomain(objDomainDataRow)
                End If

                objDataRow.BegDate = ctlGrid.Item(intIndex, ColumnIndex.BegDate)
                objDataRow.EndDate = ctlGrid.Item(intIndex, ColumnIndex.EndDate)

                ' Each type child of the alert gets the grid row's code and description; with the
                ' single child created above, that is one row.
                Dim adrTypes() As System.Data.DataRow = objDataRow.GetChildRows(objDataRelation)

                For intIndex1 = 0 To adrTypes.Length - 1
                    objDataRecord = CType(adrTypes(intIndex1), HeroClass.CdsDataSet.AlertType)
                    objDataRecord.Code = ctlGrid.Item(intIndex, ColumnIndex.Code)
                    objDataRecord.Description = ctlGrid.Item(intIndex, ColumnIndex.Description)
                    objDataRecord.CodeTable = "ALERT"
                Next intIndex1

                objDataRow.Confidential = ctlGrid.Item(intIndex, ColumnIndex.Confidential)
                objDataRow.Notes = ctlGrid.Item(intIndex, ColumnIndex.Notes)
            End If
        Next intIndex

        ' Users and domains are stamped in a separate pass after all grid rows have been merged.
        objUserDataRelation = CType(objLoadDataSet.Alerts, System.Data.DataTable).ChildRelations(1)
        objDomainDataRelation = CType(objLoadDataSet.Alerts, System.Data.DataTable).ChildRelations(2)

        'Finally Add any missing user or domain
        For Each objDataRow In objLoadDataSet.Alerts
            ' Only alerts that DataProcess.CompareRow accepts get the current proxy user and
            ' domain written into their children.
            If (New HeroClass.DataProcess).CompareRow(objLoadDataSet, objLoadDataSet.Alerts, objDataRow) Then
                Dim adrUsers() As System.Data.DataRow = objDataRow.GetChildRows(objUserDataRelation)

                For Each objUserDataRow In adrUsers
                    objUserDataRow.Code = HeroClass.Proxy.User
                    objUserDataRow.CodeTable = "USER"
                Next

                Dim adrDomains() As System.Data.DataRow = objDataRow.GetChildRows(objDomainDataRelation)

                For Each objDomainDataRow In adrDomains
                    objDomainDataRow.Code = HeroClass.Proxy.Domain
                    ' CodeTable is "DOMAIN" only when a domain code exists and is left empty
                    ' otherwise.
                    objDomainDataRow.CodeTable = CType(IIf(Len(objDomainDataRow.Code) <> 0, "DOMAIN", ""), String)
                Next
            End If
        Next
    End Sub
#End Region
#Region "Form"
#Region "Form"
    ''' <summary>
    ''' In profile mode the save buttons and their separator are hidden.
    ''' </summary>
    Private Sub Alert_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.btnSave.Visible = Not Me.Profile
        Me.btnSaveAndClose.Visible = Not Me.Profile
        Me.btnSeparator1.Visible = Not Me.Profile
    End Sub
#End Region
#Region "Grid"
    ''' <summary>
    ''' Columns are added in ColumnIndex order. The code column and the description column share one
    ''' lookup against the ALERT code table with wildcard search.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        Dim objLookUpInfo As New HeroControl.LookUpInfo

        objLookUpInfo.Name = Me.Name
        objLookUpInfo.ColumnCode = ColumnIndex.Code
        objLookUpInfo.ColumnSearch = ColumnIndex.Code
        objLookUpInfo.ColumnDescription = ColumnIndex.Description
        objLookUpInfo.CodeTable = "ALERT"
        objLookUpInfo.Wild = True

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Alert", CType(Nothing, String), 80, 15, True, False, False, False, True, objLookUpInfo))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Description", CType(Nothing, String), 180, 0, False, False, False, True, False, objLookUpInfo))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Begin Date", CType(Nothing, String), 0, 0, False, Me.Profile, False, False, True, CType(Nothing, HeroControl.LookUpInfo)))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "End Date", CType(Nothing, String), 0, 0, False, Me.Profile, False, False, False, CType(Nothing, HeroControl.LookUpInfo)))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Boolean, "C", "Confidential", 0, 0, False, True, False, False, False, CType(Nothing, HeroControl.LookUpInfo)))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Notes", CType(Nothing, String), 50, 0, False, True, True, False, False, CType(Nothing, HeroControl.LookUpInfo)))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Edit Date", CType(Nothing, String), 0, 0, False, True, True, False, False, CType(Nothing, HeroControl.LookUpInfo)))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Time, "Edit Time", CType(Nothing, String), 0, 0, False, True, True, False, False, CType(Nothing, HeroControl.LookUpInfo)))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "User", CType(Nothing, String), 60, 0, False, True, True, False, False, CType(Nothing, HeroControl.LookUpInfo)))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Domain", CType(Nothing, String), 60, 0, False, True, True, False, False, CType(Nothing, HeroControl.LookUpInfo)))
    End Sub
    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Me.Name
    End Sub
#Region "Data"
    ''' <summary>
    ''' Writes displayed alerts into consecutive grid rows from 0; intIndex advances only for shown
    ''' alerts, so grid rows line up with RowCount.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intIndex As Integer
        Dim objAlertDataRow As HeroClass.CdsDataSet.Alert
        Dim objTypDataRelation As System.Data.DataRelation = CType(mobjDataSet.Alerts, System.Data.DataTable).ChildRelations(0)
        Dim objUseDataRelation As System.Data.DataRelation = CType(mobjDataSet.Alerts, System.Data.DataTable).ChildRelations(1)
        Dim objDomDataRelation As System.Data.DataRelation = CType(mobjDataSet.Alerts, System.Data.DataTable).ChildRelations(2)
        Dim objDomDataRow As HeroClass.CdsDataSet.AlertDomain
        Dim objTypDataRow As HeroClass.CdsDataSet.AlertType
        Dim objUseDataRow As HeroClass.CdsDataSet.AlertUser

        For Each objAlertDataRow In mobjDataSet.Alerts
            If Me.DisplayRow(objAlertDataRow) Then
                ' The colour is picked before the row's cells are written: active alerts get
                ' ALERT-ACT and expired ones ALERT-INACT, whatever the display mode.
                If Me.DisplayRow(objAlertDataRow, False) Then
                    ctlGrid.Color("Internal$ALERT-ACT", HeroApplication.Color("ALERT-ACT", Me.DisplayAllItem))
                Else
                    ctlGrid.Color("Internal$ALERT-INACT", HeroApplication.Color("ALERT-INACT", Me.DisplayAllItem))
                End If
                ctlGrid.Item(intIndex, ColumnIndex.BegDate) = objAlertDataRow.BegDate
                ctlGrid.Item(intIndex, ColumnIndex.EndDate) = objAlertDataRow.EndDate

                Dim adrTyps() As System.Data.DataRow = objAlertDataRow.GetChildRows(objTypDataRelation)

                ' When an alert has several type, user or domain children, the last one written
                ' wins the cell.
                For Each objTypDataRow In adrTyps
                    ctlGrid.Item(intIndex, ColumnIndex.Code) = objTypDataRow.Code
                    ctlGrid.Item(intIndex, ColumnIndex.Description) = objTypDataRow.Description
                Next

                ctlGrid.Item(intIndex, ColumnIndex.Confidential) = objAlertDataRow.Confidential
                ctlGrid.Item(intIndex, ColumnIndex.Notes) = objAlertDataRow.Notes
                ctlGrid.Item(intIndex, ColumnIndex.EditDate) = objAlertDataRow.EditDate
                ' EditDate feeds both the date and the time column; each column shows its part of
                ' the same value.
                ctlGrid.Item(intIndex, ColumnIndex.EditTime) = objAlertDataRow.EditDate

                Dim adrUses() As System.Data.DataRow = objAlertDataRow.GetChildRows(objUseDataRelation)

                For Each objUseDataRow In adrUses
                    ctlGrid.Item(intIndex, ColumnIndex.User) = objUseDataRow.Code
                Next

                Dim adrDoms() As System.Data.DataRow = objAlertDataRow.GetChildRows(objDomDataRelation)

                For Each objDomDataRow In adrDoms
                    ctlGrid.Item(intIndex, ColumnIndex.Domain) = objDomDataRow.Code
                Next

                intIndex = intIndex + 1
            End If
        Next
        ' Syncs the notes editor with the current grid row after a load.
        ctlGrid_RowChange(0)
    End Sub
    ''' <summary>
    ''' A freshly appended row is coloured active and pre-filled with the current proxy user and
    ''' domain.
    ''' </summary>
    Private Sub ctlGrid_DefaultLoad() Handles ctlGrid.DefaultLoad
        ctlGrid.Color("Internal$ALERT-ACT", HeroApplication.Color("ALERT-ACT", Me.DisplayAllItem))
        ctlGrid.RePaintRow(ctlGrid.RowCount - 1)
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.User) = HeroClass.Proxy.User
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Domain) = HeroClass.Proxy.Domain
    End Sub
    ''' <summary>
    ''' Assigning Nothing makes the setter reload from the parent form's dataset.
    ''' </summary>
    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        IData_DataSet = Nothing
    End Sub
#End Region
    Private Sub ctlGrid_IsEditable(ByRef blnIsEditable As Boolean) Handles ctlGrid.IsEditable
        blnIsEditable = True
    End Sub
    Private Sub ctlGrid_OkAppend(ByRef blnOkAppend As Boolean) Handles ctlGrid.OkAppend
        ' A new row can be appended only once the last row has an alert code.
        blnOkAppend = Me.ValidRow(ctlGrid.RowCount - 1)
    End Sub
    Private Sub ctlGrid_OkDelete(ByRef blnOkDelete As Boolean, ByVal intRow As Integer) Handles ctlGrid.OkDelete
        blnOkDelete = True
    End Sub
    ''' <summary>
    ''' After an end date is entered, the row is recoloured and repainted; for example, setting it
    ''' to yesterday switches the row to ALERT-INACT.
    ''' </summary>
    Private Sub ctlGrid_PostDE(ByVal intRow As Integer, ByVal intCol As Integer, ByVal objDataSet As System.Data.DataSet, ByVal objLookUp As HeroClass._Interface.ILookUp) Handles ctlGrid.PostDE
        Select Case intCol
            Case ColumnIndex.EndDate
                If Me.DisplayRowSub(ctlGrid.Item(intRow, ColumnIndex.EndDate)) Then
                    ctlGrid.Color("Internal$ALERT-ACT", HeroApplication.Color("ALERT-ACT", Me.DisplayAllItem))
                Else
                    ctlGrid.Color("Internal$ALERT-INACT", HeroApplication.Color("ALERT-INACT", Me.DisplayAllItem))
                End If
                ctlGrid.RePaintRow(intRow)
        End Select
    End Sub
    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        ' For example, Name "Alert" in profile mode gives "AlertProfile1006"; outside profile mode
        ' it gives "Alert1006".
        strRegistryKey = Me.Name & CType(IIf(Me.Profile, "Profile", ""), String) & CType(GridVersion, String)
    End Sub
    Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange
        ' Reads the grid's current row, not intRow, so the explicit call with 0 after a load also
        ' follows the selection.
        tpeNotes.Data = ctlGrid.Item(ctlGrid.Row, ColumnIndex.Notes)
    End Sub
#End Region
#Region "TemplateEditor"
    Private Sub tpeNotes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpeNotes.TextChanged
        ' Keeps the Notes cell in step with the editor, so LoadDataSet saves what was typed.
        ctlGrid.Item(ctlGrid.Row, ColumnIndex.Notes) = tpeNotes.Data
    End Sub
#End Region
#End Region
#Region "Interface"
#Region "Data"
#Region "Data"
    ''' <summary>
    ''' Setter only; does nothing until Activate has loaded data.
    ''' </summary>
    Private Property IData_DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get

        End Get
        Set(ByVal Value As System.Data.DataSet)
            ' Nothing adopts the parent form's dataset and redraws the grid; any other value drops
            ' the held data and refetches through Activate(20).
            If Not (mobjDataSet Is Nothing) Then
                If Value Is Nothing Then
                    mobjDataSet = CType(Me.FormData.DataSet, HeroClass.CdsDataSet)
                    ctlGrid.LoadData(RowCount)
                Else
                    mobjDataSet = Nothing
                    Me.Activate(20)
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Clearing mobjDataSet also makes the next Activate fetch again.
    ''' </summary>
    Private Sub IData_Clear() Implements HeroClass._Interface.IData.Clear
        mobjDataSet = Nothing

        tpeNotes.Data = Nothing
        ctlGrid.LoadData(0)
    End Sub
    ''' <summary>
    ''' Skips when nothing is loaded or when the dataset has no patient row, since LoadDataSet reads
    ''' Patients(0).
    ''' </summary>
    Private Overloads Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
        If Not (mobjDataSet Is Nothing) Then
            With CType(objDataSet, HeroClass.CdsDataSet)
                If .Patients.Count = 0 Then
                Else
                    LoadDataSet(CType(objDataSet, HeroClass.CdsDataSet), False)
                End If
            End With
        End If
    End Sub
#End Region
#Region "Profile"
    Private ReadOnly Property IProfile_Item(ByVal intViewIndex As Integer) As HeroClass._Interface.IProfile Implements HeroClass._Interface.IProfile.Profile
        Get

        End Get
    End Property
    ''' <summary>
    ''' Unlike IData_LoadDataSet, this adds a blank patient row when none exists so that LoadDataSet
    ''' has a parent for new alerts.
    ''' </summary>
    Private Shadows Sub IProfile_LoadDataSet(ByVal objDataSet As System.Data.DataSet, ByVal blnClear As Boolean) Implements HeroClass._Interface.IProfile.LoadDataSet
        If Not (mobjDataSet Is Nothing) Then
            With CType(objDataSet, HeroClass.CdsDataSet)
                If .Patients.Count = 0 Then
                    Dim objDataRow As HeroClass.CdsDataSet.Patient = .Patients.NewPatient
                    .Patients.AddPatient(objDataRow)
                End If
                LoadDataSet(CType(objDataSet, HeroClass.CdsDataSet), True)
                ' With blnClear the control drops its own data after the merge; ViewChange passes
                ' False because it redraws from the same dataset.
                If blnClear Then
                    IData_Clear()
                End If
            End With
        End If
    End Sub
#End Region
#End Region
#End Region
#End Region
End Class
