' Shows a patient's immunization records in an editable grid with a notes editor, and writes grid
' edits back into a dataset. Activate fetches the dataset from the parent form once and sizes the
' grid. The grid's DataLoad event then copies each immunization row and its type, user and domain
' child rows into cells. Other grid events allow an append only after a valid row, fill defaults
' for new rows, and keep the notes editor tied to the current row's Notes cell. LoadDataSet runs
' the other way: it flags every stored immunization as deleted, then unflags or adds one record
' per valid grid row and copies the cell values across. Whether mobjDataSet is Nothing decides
' whether Activate, the DataSet setter and LoadDataSet do any work.
Imports HeroClass
Imports HeroClass._Interface
Imports HeroControl

Public Class Immunization
    Implements IData

    ''' <summary>
    ''' Holds the fetched dataset. Nothing means no data has been loaded, so the next Activate
    ''' fetches again, while LoadDataSet and the DataSet setter do nothing.
    ''' </summary>
    Private mobjDataSet As CdsDataSet

    ''' <summary>
    ''' Appended to the control's Name to build the grid's registry key. A control named
    ''' Immunization gets the key Immunization1005, and raising this number gives a different key.
    ''' </summary>
    Private Const GridVersion As Integer = 1005

    ''' <summary>
    ''' These values are used as column indexes, so their order must match the order in which
    ''' ctlGrid_BuildLayout adds the columns. Inserting a member here without adding a column at the
    ''' same place would shift every later cell.
    ''' </summary>
    Private Enum ColumnIndex
        _Date
        Refused
        Code
        Description
        Confidential
        Notes

        EditDate
        EditTime
        User
        Domain
    End Enum

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Fetches only when no dataset is held, so repeated calls keep the current data and grid. The
    ''' wait cursor is shown only for a view operation.
    ''' </summary>
    Public Sub Activate(Optional ByVal intOperation As Integer = RecordOperation.ViewData)
        If mobjDataSet Is Nothing Then
            If (intOperation = RecordOperation.ViewData) Then HeroApplication.WaitCursor(True)
            mobjDataSet = CType(CType(ParentForm, _Interface.IRecord).FetchData(Nothing, FormPatientIndex.ImmunizationView, intOperation, #1/1/1900#, #1/1/1900#, ""), CdsDataSet)
            If (intOperation = RecordOperation.ViewData) Then HeroApplication.WaitCursor(False)

            ctlGrid.LoadData(mobjDataSet.Immunizations.Count)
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
    ''' Gives the parent form's own dataset, which the DataSet setter reloads from.
    ''' </summary>
    Private ReadOnly Property FormData() As IData
        Get
            Return CType(ParentForm, IData)
        End Get
    End Property

    ''' <summary>
    ''' A row counts as valid only if its date is not 1/1/1900 and its code is not empty. OkAppend
    ''' uses this check to block a new row while the last one is unfinished, and LoadDataSet uses it
    ''' to skip rows.
    ''' </summary>
    Private ReadOnly Property ValidRow(ByVal intRow As Integer) As Boolean
        Get
            Return CDate(ctlGrid.Item(intRow, ColumnIndex._Date)) <> #1/1/1900# And Len(CStr(ctlGrid.Item(intRow, ColumnIndex.Code))) <> 0
        End Get
    End Property

    Private Sub Immunization_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btnActiveItem.Visible = False
        btnAllItem.Visible = False
        btnSeparator5.Visible = False
    End Sub

    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        ctlGrid.Column(New GridColumn(GridDataType.Date, "Date", Nothing, 0, 0, False, False, False, False, True, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Boolean, "R", "Refused"))

        ' The Immunization and Description columns share this lookup, which searches and returns
        ' the code in the Code column and fills in the description from the IMMUNIZE code table.
        Dim infLookUp As New LookUpInfo

        infLookUp.Name = Name
        infLookUp.ColumnCode = CInt(ColumnIndex.Code)
        infLookUp.ColumnSearch = CInt(ColumnIndex.Code)
        infLookUp.ColumnDescription = CInt(ColumnIndex.Description)
        infLookUp.CodeTable = "IMMUNIZE"
        infLookUp.Wild = True

        ctlGrid.Column(New GridColumn(GridDataType.Text, "Immunization", Nothing, 80, 15, True, , , , True, infLookUp))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Description", Nothing, 120, , , , , True, , infLookUp))
        ctlGrid.Column(New GridColumn(GridDataType.Boolean, "C", "Confidential", , , , True, , , , Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Notes", , 50, , , True, True, , , Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Date, "Edit Date", , 0, , , True, True, , , Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Time, "Edit Time", , 0, , , True, True, , , Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "User", Nothing, 60, , , True, True, , , Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Domain", Nothing, 60, , , True, True, , , Nothing))
    End Sub

    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Name
    End Sub

    ''' <summary>
    ''' k starts at 0 and moves one row per immunization, so the grid must already have been sized
    ''' to Immunizations.Count by LoadData. ChildRelations 0, 1 and 2 are taken as type, user and
    ''' domain, and LoadDataSet relies on the same order.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim k As Integer
        Dim immObject As CdsDataSet.Immunization
        Dim imtObject As CdsDataSet.ImmunizationType
        Dim iduObject As CdsDataSet.ImmunizationUser
        Dim idmObject As CdsDataSet.ImmunizationDomain
        Dim rdrType As DataRelation = mobjDataSet.Immunizations.ChildRelations(0)
        Dim rdrUser As DataRelation = mobjDataSet.Immunizations.ChildRelations(1)
        Dim rdrDomain As DataRelation = mobjDataSet.Immunizations.ChildRelations(2)

        For Each immObject In mobjDataSet.Immunizations
            ctlGrid.Item(k, ColumnIndex._Date) = immObject._Date
            ' If an immunization has several type children, the last one's code and description
            ' are the ones shown.
            For Each imtObject In immObject.GetChildRows(rdrType)
                ctlGrid.Item(k, ColumnIndex.Code) = imtObject.Code
                ctlGrid.Item(k, ColumnIndex.Description) = imtObject.Description
            Next imtObject

            ctlGrid.Item(k, ColumnIndex.Refused) = immObject.Refused
            ctlGrid.Item(k, ColumnIndex.Confidential) = immObject.Confidential
            ctlGrid.Item(k, ColumnIndex.Notes) = immObject.Notes
            ' Both edit columns take the same EditDate value; the Edit Time column is typed as
            ' Time.
            ctlGrid.Item(k, ColumnIndex.EditDate) = immObject.EditDate
            ctlGrid.Item(k, ColumnIndex.EditTime) = immObject.EditDate

            For Each iduObject In immObject.GetChildRows(rdrUser)
                ctlGrid.Item(k, ColumnIndex.User) = iduObject.Code
            Next iduObject

            For Each idmObject In immObject.GetChildRows(rdrDomain)
                ctlGrid.Item(k, ColumnIndex.Domain) = idmObject.Code
            Next idmObject

            k += 1
        Next immObject

        ' Fills the notes editor for the current row once all rows are loaded.
        ctlGrid_RowChange(0)
    End Sub

    Private Sub ctlGrid_DefaultLoad() Handles ctlGrid.DefaultLoad
        ' The appended row is always the last one, so its index is RowCount - 1.
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex._Date) = Today
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.User) = Proxy.User
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Domain) = Proxy.Domain
    End Sub

    Private Sub ctlGrid_IsEditable(ByRef blnIsEditable As Boolean) Handles ctlGrid.IsEditable
        blnIsEditable = True
    End Sub

    Private Sub ctlGrid_OkAppend(ByRef blnOkAppend As Boolean) Handles ctlGrid.OkAppend
        blnOkAppend = ValidRow(ctlGrid.RowCount - 1)
    End Sub

    Private Sub ctlGrid_OkDelete(ByRef blnOkDelete As Boolean, ByVal intRow As Integer) Handles ctlGrid.OkDelete
        blnOkDelete = True
    End Sub

    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        strRegistryKey = Name & GridVersion
    End Sub

    ''' <summary>
    ''' Passing Nothing to the setter reloads the grid from the parent form's dataset, but only if a
    ''' dataset is already held.
    ''' </summary>
    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        DataSet = Nothing
    End Sub

    Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange
        ' It reads the grid's current Row, not intRow.
        tpeNotes.Data = CStr(ctlGrid.Item(ctlGrid.Row, ColumnIndex.Notes))
    End Sub

    Private Sub tpeNotes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpeNotes.TextChanged
        ' Writes back to the same Notes column so the notes editor and the grid cell stay in
        ' step.
        ctlGrid.Item(ctlGrid.Row, ColumnIndex.Notes) = tpeNotes.Data
    End Sub

    Private Property DataSet() As DataSet Implements IData.DataSet
        Get

        End Get
        Set(ByVal Value As DataSet)
            ' Any other value discards the held dataset and fetches again through Activate in edit
            ' mode.
            If Not mobjDataSet Is Nothing Then
                If Value Is Nothing Then
                    mobjDataSet = CType(FormData.DataSet, CdsDataSet)
                    ctlGrid.LoadData(mobjDataSet.Immunizations.Count)
                Else
                    mobjDataSet = Nothing
                    Activate(RecordOperation.EditData)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Clearing mobjDataSet means the next Activate fetches fresh data.
    ''' </summary>
    Private Sub Clear() Implements IData.Clear
        mobjDataSet = Nothing
        tpeNotes.Data = Nothing
        ctlGrid.LoadData(0)
    End Sub

    ''' <summary>
    ''' Does nothing until Activate has loaded data, and also does nothing when the target dataset
    ''' has no patient. New records are attached to the first patient row.
    ''' </summary>
    Private Sub LoadDataSet(ByVal objDataSet As DataSet) Implements IData.LoadDataSet
        Dim intRow As Integer

        Dim immDeleted As CdsDataSet.Immunization
        Dim immObject As CdsDataSet.Immunization
        Dim typObject As CdsDataSet.ImmunizationType

        If Not mobjDataSet Is Nothing Then
            Dim objCdsDataSet As CdsDataSet = CType(objDataSet, CdsDataSet)

            If objCdsDataSet.Patients.Count <> 0 Then
                Dim datPatient As CdsDataSet.Patient = objCdsDataSet.Patients(0)
                Dim rdrType As DataRelation = objCdsDataSet.Immunizations.ChildRelations(0)

                ' Every record starts out flagged as deleted. Each one a grid row matches is
                ' unflagged, so any record still flagged at the end has no row in the grid.
                For Each immDeleted In objCdsDataSet.Immunizations
                    immDeleted.Deleted = True
                Next immDeleted

                ' Duplicate grid rows each need their own record. For two rows both dated 3/1 with
                ' code MMR and one stored 3/1 MMR record, the first row unflags that record; the
                ' second finds no flagged match, so a new record is added for it.
                For intRow = 0 To ctlGrid.RowCount - 1
                    If ValidRow(intRow) Then
                        Dim blnExists As Boolean = False

                        ' A match needs the same date and type code, on a record no earlier row
                        ' has matched (still flagged deleted). The last type child decides
                        ' blnExists, and Exit For leaves immObject on the matched record.
                        For Each immObject In objCdsDataSet.Immunizations
                            If immObject.Deleted AndAlso immObject._Date = CDate(ctlGrid.Item(intRow, ColumnIndex._Date)) Then
                                For Each typObject In immObject.GetChildRows(rdrType)
                                    blnExists = (typObject.Code = CStr(ctlGrid.Item(intRow, ColumnIndex.Code)))
                                Next typObject

                                If blnExists Then Exit For
                            End If

                        Next immObject

                        If blnExists Then
                            immObject.Deleted = False
                        Else
                            ' A new record gets exactly one type, one user and one domain child,
                            ' so the loops below have one child of each to fill.
                            immObject = objCdsDataSet.Immunizations.NewImmunization
                            immObject.SetParentRow(datPatient)

                            objCdsDataSet.Immunizations.AddImmunization(immObject)
                            typObject = objCdsDataSet.ImmunizationTypes.NewImmunizationType
                            typObject.SetParentRow(immObject)
                            objCdsDataSet.ImmunizationTypes.AddImmunizationType(typObject)

                            Dim iduObject As CdsDataSet.ImmunizationUser = objCdsDataSet.ImmunizationUsers.NewImmunizationUser
                            iduObject.SetParentRow(immObject)
                            objCdsDataSet.ImmunizationUsers.AddImmunizationUser(iduObject)

                            Dim idmObject As CdsDataSet.ImmunizationDomain = objCdsDataSet.ImmunizationDomains.NewImmunizationDomain
                            idmObject.SetParentRow(immObject)
                            objCdsDataSet.ImmunizationDomains.AddImmunizationDomain(idmObject)
                        End If

                        immObject._Date = CDate(ctlGrid.Item(intRow, ColumnIndex._Date))

                        ' The code and the IMMUNIZE code table are written to every type child,
                        ' whether the record was matched or new.
                        For Each typObject In immObject.GetChildRows(rdrType)
                            typObject.Code = CStr(ctlGrid.Item(intRow, ColumnIndex.Code))
                            typObject.CodeTable = "IMMUNIZE"
                        Next typObject

                        immObject.Refused = CBool(ctlGrid.Item(intRow, ColumnIndex.Refused))
                        immObject.Confidential = CBool(ctlGrid.Item(intRow, ColumnIndex.Confidential))
                        immObject.Notes = CStr(ctlGrid.Item(intRow, ColumnIndex.Notes))
                    End If
                Next intRow

                Dim rdrUser As DataRelation = objCdsDataSet.Immunizations.ChildRelations(1)
                Dim rdrDomain As DataRelation = objCdsDataSet.Immunizations.ChildRelations(2)

                ' This pass covers every immunization, including those still flagged as deleted.
                ' The user and domain are stamped from Proxy only on records that
                ' DataProcess.CompareRow accepts.
                For Each immObject In objCdsDataSet.Immunizations
                    If New HeroClass.DataProcess().CompareRow(objCdsDataSet, objCdsDataSet.Immunizations, immObject) Then
                        For Each iduObject As CdsDataSet.ImmunizationUser In immObject.GetChildRows(rdrUser)
                            iduObject.Code = HeroClass.Proxy.User
                            iduObject.CodeTable = "USER"
                        Next

                        For Each objImmunizationDomain As CdsDataSet.ImmunizationDomain In immObject.GetChildRows(rdrDomain)
                            objImmunizationDomain.Code = HeroClass.Proxy.Domain
                            ' When the proxy domain code is empty, the code table is left empty
                            ' too instead of being set to DOMAIN.
                            objImmunizationDomain.CodeTable = CStr(IIf(Len(objImmunizationDomain.Code) = 0, "", "DOMAIN"))
                        Next
                    End If
                Next
            End If
        End If
    End Sub
End Class
