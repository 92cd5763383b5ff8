' Shows one patient's insurance entries in an editable grid and writes the grid back into the
' typed data set. Activate fetches the data once through the parent form's IRecord.FetchData into
' mobjDataSet, and the DataLoad handler flattens each Insurance row and its name, phone, user and
' domain child rows into one grid row. LoadDataSet reverses this: it flags every insurance
' deleted, then revives or creates rows whose identifiers are still in the grid. Both directions
' take the child relations by position (0 name, 1 phone, 2 user, 3 domain). LoadDataSet and the
' DataSet setter do nothing until mobjDataSet is filled.
Imports HeroControl

Public Class Insurance
    Implements HeroClass._Interface.IData

#Region " Members "

    ''' <summary>
    ''' Each member's value is the grid column index, so the order here must match the order of the
    ''' Column calls in ctlGrid_BuildLayout: Identifier is 0 and Domain is 17. Adding or moving a
    ''' member means moving its column there as well.
    ''' </summary>
    Private Enum ColumnIndex
        Identifier
        Name
        PolicyNo
        ClaimNo
        _Date

        LastName
        FirstName
        Title

        AreaCode
        PhonePrefix
        PhoneSuffix
        Extension
        PhoneMemo

        Notes
        EditDate
        EditTime
        User
        Domain
    End Enum

    ''' <summary>
    ''' Nothing means not loaded yet. Activate fetches only while it is Nothing, Clear and the
    ''' DataSet setter reset it, and LoadDataSet skips its work while it is Nothing.
    ''' </summary>
    Private mobjDataSet As HeroClass.CdsDataSet
    ''' <summary>
    ''' Appended to the form name to build the grid's registry key, so raising it gives the grid a
    ''' new key. For example, a form named Insurance gets the key Insurance1004.
    ''' </summary>
    Private Const GridVersion As Integer = 1004

#End Region

#Region " Constructors "

    Public Sub New()

        '' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Loads lazily: a second call does nothing once mobjDataSet is set. The wait cursor is shown
    ''' only for the default code 19; the DataSet setter passes 20 and gets no cursor. The parent
    ''' form must implement IRecord and return a CdsDataSet, or the casts throw.
    ''' </summary>
    Public Sub Activate(Optional ByVal intOperation As Integer = 19)
        If (mobjDataSet Is Nothing) Then
            If (intOperation = 19) Then HeroApplication.WaitCursor(True)
            mobjDataSet = CType(CType(Me.ParentForm, HeroClass._Interface.IRecord).FetchData(Nothing, FormPatientIndex.InsuranceView, intOperation, #12/30/1899#, #12/30/1899#, ""), HeroClass.CdsDataSet)
            If (intOperation = 19) Then HeroApplication.WaitCursor(False)
            ctlGrid.LoadData(mobjDataSet.Insurances.Count)
        End If
    End Sub

    ''' <summary>
    ''' Code and Source return the same fixed text, and both HasNewSource and HasOpenSource report
    ''' False.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property Code() As String
        Get
            Return "Insurer"
        End Get
    End Property

    Public Overloads Overrides ReadOnly Property Source() As String
        Get
            Return "Insurer"
        End Get
    End Property

    Public Overloads Overrides ReadOnly Property HasNewSource() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overloads Overrides ReadOnly Property HasOpenSource() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Opens a new Insurer form with no data set to show.
    ''' </summary>
    Public Overloads Overrides Sub mnuNewCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        HeroApplication.LoadForm(New Insurer, Nothing)
    End Sub

    ''' <summary>
    ''' The Insurer form is opened only when the search dialog closes with OK, and it receives the
    ''' dialog's own data set. The dialog is disposed whether or not OK was chosen.
    ''' </summary>
    Public Overloads Overrides Sub mnuOpenCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim objFindInsurer As New FindInsurer
        If (objFindInsurer.ShowDialog() = DialogResult.OK) Then HeroApplication.LoadForm(New Insurer, CType(objFindInsurer, HeroClass._Interface.IData).DataSet)
        objFindInsurer.Dispose()
    End Sub

    ''' <summary>
    ''' Gives the parent form's IData view. The DataSet setter uses it to reload from the form's
    ''' current data set.
    ''' </summary>
    Private ReadOnly Property FormData() As HeroClass._Interface.IData
        Get
            Return CType(Me.ParentForm, HeroClass._Interface.IData)
        End Get
    End Property

    ''' <summary>
    ''' A row counts only when its Identifier cell has text. An empty cell becomes "" through CStr,
    ''' so blank rows fail. OkAppend and LoadDataSet rely on this to skip blank rows.
    ''' </summary>
    Private ReadOnly Property ValidRow(ByVal intRow As Integer) As Boolean
        Get
            Return Len(CStr(ctlGrid.Item(intRow, ColumnIndex.Identifier))) <> 0
        End Get
    End Property

#End Region

#Region " Event Handlers "

    Private Sub Insurance_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btnActiveItem.Visible = False
        btnAllItem.Visible = False
        btnSeparator5.Visible = False
    End Sub

    ''' <summary>
    ''' Columns are indexed by the order of these calls, which must follow ColumnIndex. The four
    ''' phone columns show short captions such as "(   )" and pass a longer description as the third
    ''' argument.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Identifier", Nothing, 50, 36, False, True, False, True, True, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Insurer", Nothing, 120, 0, False, False, False, True, True, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Policy #", Nothing, 70, 35, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Claim #", Nothing, 70, 35, False, True, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Date, "Date", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Last", Nothing, 80, 35, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "First", Nothing, 60, 25, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Title", Nothing, 30, 10, False, True, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Phone, "(   )", "Area Code", 25, 3, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Phone, " ---", "Phone Prefix", 25, 3, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Phone, " ----", "Phone Suffix", 32, 4, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Phone, "Ex.", "Phone Extension", 32, 4, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Memo", "Phone Memo", 40, 25, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Notes", Nothing, 50, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Date, "Edit Date", Nothing, 0, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Time, "Edit Time", Nothing, 0, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "User", Nothing, 60, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Domain", Nothing, 60, 0, False, True, True, False, False, Nothing))

    End Sub

    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Me.Name
    End Sub

    ''' <summary>
    ''' Relations are taken by position, so the Insurances table's child relation order must be
    ''' name, phone, user, domain. intRow starts at 0 by default and advances once per insurance.
    ''' When an insurance has several rows in one child relation, the last one visited fills the
    ''' cells.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intRow As Integer
        Dim objDataRow As Data.DataRow

        Dim objDomainRelation As Data.DataRelation
        Dim objNameRelation As Data.DataRelation
        Dim objPhoneNoRelation As Data.DataRelation
        Dim objUserRelation As Data.DataRelation

        Dim objInsurance As HeroClass.CdsDataSet.Insurance
        Dim objInsuranceDomain As HeroClass.CdsDataSet.InsuranceDomain
        Dim objInsuranceName As HeroClass.CdsDataSet.InsuranceName
        Dim objInsurancePhoneNo As HeroClass.CdsDataSet.InsurancePhoneNo
        Dim objInsuranceUser As HeroClass.CdsDataSet.InsuranceUser

        objNameRelation = mobjDataSet.Insurances.ChildRelations(0)
        objPhoneNoRelation = mobjDataSet.Insurances.ChildRelations(1)
        objUserRelation = mobjDataSet.Insurances.ChildRelations(2)
        objDomainRelation = mobjDataSet.Insurances.ChildRelations(3)

        For Each objInsurance In mobjDataSet.Insurances
            ctlGrid.Item(intRow, ColumnIndex.Identifier) = objInsurance.Identifier
            ctlGrid.Item(intRow, ColumnIndex.Name) = objInsurance.Name
            ctlGrid.Item(intRow, ColumnIndex.PolicyNo) = objInsurance.PolicyNo
            ctlGrid.Item(intRow, ColumnIndex.ClaimNo) = objInsurance.ClaimNo
            ctlGrid.Item(intRow, ColumnIndex._Date) = objInsurance._Date
            ctlGrid.Item(intRow, ColumnIndex.Notes) = objInsurance.Notes

            ' Name parts come from the child name rows rather than from the insurance row itself.
            For Each objDataRow In objInsurance.GetChildRows(objNameRelation)
                objInsuranceName = CType(objDataRow, HeroClass.CdsDataSet.InsuranceName)
                ctlGrid.Item(intRow, ColumnIndex.LastName) = objInsuranceName.LastName
                ctlGrid.Item(intRow, ColumnIndex.FirstName) = objInsuranceName.FirstName
                ctlGrid.Item(intRow, ColumnIndex.Title) = objInsuranceName.Title
            Next

            For Each objDataRow In objInsurance.GetChildRows(objPhoneNoRelation)
                objInsurancePhoneNo = CType(objDataRow, HeroClass.CdsDataSet.InsurancePhoneNo)
                ' A zero value leaves the cell empty instead of showing 0. The same applies to the
                ' phone number and the extension.
                If objInsurancePhoneNo.AreaCode <> 0 Then ctlGrid.Item(intRow, ColumnIndex.AreaCode) = CStr(objInsurancePhoneNo.AreaCode)
                If objInsurancePhoneNo.PhoneNo <> 0 Then
                    ' Splits the stored seven-digit number. For 5550042, the prefix is Int(5550042
                    ' / 10000) = 555 and the suffix is Format(42, "0000") = "0042", so leading
                    ' zeros survive.
                    ctlGrid.Item(intRow, ColumnIndex.PhonePrefix) = CStr(Int(objInsurancePhoneNo.PhoneNo / 10000))
                    ctlGrid.Item(intRow, ColumnIndex.PhoneSuffix) = Format(objInsurancePhoneNo.PhoneNo Mod 10000, "0000")
                End If
                If objInsurancePhoneNo.Extension <> 0 Then ctlGrid.Item(intRow, ColumnIndex.Extension) = CStr(objInsurancePhoneNo.Extension)
                ctlGrid.Item(intRow, ColumnIndex.PhoneMemo) = objInsurancePhoneNo.Memo
            Next

            ctlGrid.Item(intRow, ColumnIndex.EditDate) = objInsurance.EditDate
            ' Both cells take EditDate; the EditTime column is typed Time, so it shows the time
            ' part of the same value.
            ctlGrid.Item(intRow, ColumnIndex.EditTime) = objInsurance.EditDate
            For Each objDataRow In objInsurance.GetChildRows(objUserRelation)
                objInsuranceUser = CType(objDataRow, HeroClass.CdsDataSet.InsuranceUser)
                ctlGrid.Item(intRow, ColumnIndex.User) = objInsuranceUser.Code
            Next

            For Each objDataRow In objInsurance.GetChildRows(objDomainRelation)
                objInsuranceDomain = CType(objDataRow, HeroClass.CdsDataSet.InsuranceDomain)
                ctlGrid.Item(intRow, ColumnIndex.Domain) = objInsuranceDomain.Code
            Next

            intRow += 1
        Next

        ' Fills the notes box for the current row once every row is loaded.
        ctlGrid_RowChange(0)

    End Sub

    ''' <summary>
    ''' Moves the cursor ahead automatically. Three characters in the area code jump to the prefix,
    ''' and three in the prefix jump to the suffix. The suffix and extension never advance.
    ''' </summary>
    Private Sub ctlGrid_DEChange(ByVal intRow As Integer, ByVal intCol As Integer, ByVal strText As String) Handles ctlGrid.DEChange
        Select Case CType(intCol, ColumnIndex)
            Case ColumnIndex.AreaCode
                If Len(strText) = 3 Then ctlGrid.Col = ColumnIndex.PhonePrefix

            Case ColumnIndex.PhonePrefix
                If Len(strText) = 3 Then ctlGrid.Col = ColumnIndex.PhoneSuffix

        End Select
    End Sub

    ''' <summary>
    ''' Runs for the newly added last row, so RowCount - 1 is that row.
    ''' </summary>
    Private Sub ctlGrid_DefaultLoad() Handles ctlGrid.DefaultLoad
        'Get New Row By Default The Logged-In User & Domain
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.User) = HeroClass.Proxy.User
        ' New rows start with the logged-in user and domain from Proxy.
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Domain) = HeroClass.Proxy.Domain
    End Sub

    ''' <summary>
    ''' Every cell is reported editable.
    ''' </summary>
    Private Sub ctlGrid_IsEditable(ByRef blnIsEditable As Boolean) Handles ctlGrid.IsEditable
        blnIsEditable = True
    End Sub

    ''' <summary>
    ''' Only the Identifier and Name columns open a lookup. Other columns fall through the Select
    ''' and nothing happens.
    ''' </summary>
    Private Sub ctlGrid_LookUp(ByVal intRow As Integer, ByVal intCol As Integer, ByVal blnStartEdit As Boolean) Handles ctlGrid.LookUp
        Dim objFindInsurer As FindInsurer
        Dim objInsurerDataSet As HeroClass.InsurerDataSet

        Dim objInsurer As HeroClass.InsurerDataSet.InsurerID
        Dim objName As HeroClass.InsurerDataSet.Name

        Select Case CType(intCol, ColumnIndex)
            Case ColumnIndex.Identifier, ColumnIndex.Name
                objFindInsurer = New FindInsurer
                If (objFindInsurer.ShowDialog(Me) = DialogResult.OK) Then
                    objInsurerDataSet = CType(CType(objFindInsurer, HeroClass._Interface.IData).DataSet, HeroClass.InsurerDataSet)
                    ' The identifier is cleared before copying, so an OK that returns no
                    ' InsurerIDs leaves it empty. When several rows exist, the last identifier and
                    ' last LastName win.
                    ctlGrid.Item(intRow, ColumnIndex.Identifier) = Nothing
                    If objInsurerDataSet IsNot Nothing Then
                        For Each objInsurer In objInsurerDataSet.InsurerIDs
                            ctlGrid.Item(intRow, ColumnIndex.Identifier) = objInsurer.Identifier
                        Next
                        For Each objName In objInsurerDataSet.Names
                            ctlGrid.Item(intRow, ColumnIndex.Name) = objName.LastName
                        Next
                    End If
                End If
                ' The uniqueness check below runs even when the dialog was cancelled.
                objFindInsurer.Dispose()

                '' Identifier is always primary key
                If Not ctlGrid.CheckUnique(ColumnIndex.Identifier) Then
                    ' If the identifier now repeats another row's, only the Name cell is blanked;
                    ' the Identifier cell is left as it is.
                    ctlGrid.Item(intRow, ColumnIndex.Name) = Nothing
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Appending is allowed only once the last row has an identifier, so blank rows cannot pile up
    ''' at the end.
    ''' </summary>
    Private Sub ctlGrid_OkAppend(ByRef blnOkAppend As Boolean) Handles ctlGrid.OkAppend
        blnOkAppend = ValidRow(ctlGrid.RowCount - 1)
    End Sub

    ''' <summary>
    ''' Any row may be deleted.
    ''' </summary>
    Private Sub ctlGrid_OkDelete(ByRef blnOkDelete As Boolean, ByVal intRow As Integer) Handles ctlGrid.OkDelete
        blnOkDelete = True
    End Sub

    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        strRegistryKey = Me.Name & GridVersion
    End Sub

    ''' <summary>
    ''' Going through the DataSet setter with Nothing swaps in the parent form's data set and
    ''' reloads the grid, but only if data was already loaded.
    ''' </summary>
    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        DataSet = Nothing
    End Sub

    ''' <summary>
    ''' Reads the notes of ctlGrid.Row, not of the intRow argument, which ctlGrid_DataLoad passes as
    ''' 0.
    ''' </summary>
    Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange
        tpeNotes.Data = CStr(ctlGrid.Item(ctlGrid.Row, ColumnIndex.Notes))
    End Sub

    ''' <summary>
    ''' Writes typed notes back into the current row's Notes cell, where LoadDataSet later reads
    ''' them.
    ''' </summary>
    Private Sub tpeNotes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpeNotes.TextChanged
        ctlGrid.Item(ctlGrid.Row, ColumnIndex.Notes) = tpeNotes.Data
    End Sub

#End Region

#Region " IData "

    Private Property DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get

        End Get
        Set(ByVal Value As System.Data.DataSet)
            ' Has no effect before Activate has filled mobjDataSet.
            If (mobjDataSet IsNot Nothing) Then
                If Value Is Nothing Then
                    ' Nothing takes the parent form's data set and reloads the grid with its
                    ' insurance count.
                    mobjDataSet = CType(FormData.DataSet, HeroClass.CdsDataSet)
                    ctlGrid.LoadData(mobjDataSet.Insurances.Count)

                Else
                    ' Any non-Nothing value drops the current data and refetches through
                    ' Activate(20), without a wait cursor. The passed value itself is not kept.
                    mobjDataSet = Nothing
                    Activate(20)

                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Dropping mobjDataSet makes the next Activate fetch again, and LoadData(0) empties the grid.
    ''' </summary>
    Private Sub Clear() Implements HeroClass._Interface.IData.Clear
        mobjDataSet = Nothing
        tpeNotes.Data = Nothing

        ctlGrid.LoadData(0)
    End Sub

    ''' <summary>
    ''' Copies the grid into objDataSet, which must be a CdsDataSet holding at least one patient;
    ''' new insurances are parented to the first patient. Integer Count is used as a condition, so
    ''' any nonzero count passes.
    ''' </summary>
    Private Sub LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
        Dim objInsurance As HeroClass.CdsDataSet.Insurance
        Dim objPatient As HeroClass.CdsDataSet.Patient
        Dim objInsuranceUser As HeroClass.CdsDataSet.InsuranceUser
        Dim objNameType As HeroClass.CdsDataSet.InsuranceNameType
        Dim objPhoneNoType As HeroClass.CdsDataSet.InsurancePhoneNoType
        Dim objUserRelation As Data.DataRelation
        Dim objNameRelation As Data.DataRelation
        Dim objNameTypeRelation As Data.DataRelation
        Dim objPhoneNoRelation As Data.DataRelation
        Dim objPhoneNoTypeRelation As Data.DataRelation
        Dim objInsuranceName As HeroClass.CdsDataSet.InsuranceName
        Dim objInsurancePhoneNo As HeroClass.CdsDataSet.InsurancePhoneNo
        Dim objDomainRelation As Data.DataRelation
        Dim objInsuranceDomain As HeroClass.CdsDataSet.InsuranceDomain
        Dim blnExists As Boolean
        Dim blnHasData As Boolean
        Dim intRow As Integer

        If (mobjDataSet IsNot Nothing) Then
            With CType(objDataSet, HeroClass.CdsDataSet)
                If .Patients.Count Then
                    objPatient = .Patients(0)
                    objNameRelation = .Insurances.ChildRelations(0)
                    objNameTypeRelation = .InsuranceNames.ChildRelations(0)
                    objPhoneNoRelation = .Insurances.ChildRelations(1)
                    objPhoneNoTypeRelation = .InsurancePhoneNos.ChildRelations(0)

                    'Find The Insurance
                    '------------------
                    For Each objInsurance In .Insurances
                        ' Every insurance starts flagged deleted. Only rows whose identifier is
                        ' still in the grid are revived below, so rows removed from the grid stay
                        ' deleted.
                        objInsurance.Deleted = True
                    Next

                    ' Rows with an empty Identifier cell are skipped entirely.
                    For intRow = 0 To ctlGrid.RowCount - 1
                        If Me.ValidRow(intRow) Then
                            'Find The Existing Insurance Row
                            '-------------------------------
                            blnExists = False
                            ' Matches on exact identifier text, and the first match wins.
                            For Each objInsurance In .Insurances
                                blnExists = objInsurance.Identifier = CStr(ctlGrid.Item(intRow, ColumnIndex.Identifier))
                                If blnExists Then Exit For
                            Next

                            'Copy The Existing Insurance Or Create A New Insurance
                            '-----------------------------------------------------
                            If blnExists Then
                                ' A matched insurance is kept rather than recreated, so its child
                                ' rows remain.
                                objInsurance.Deleted = False
                            Else
                                ' A new insurance gets empty user and domain child rows, so the
                                ' user and domain loop at the end has rows to fill.
                                objInsurance = .Insurances.NewInsurance
                                objInsurance.SetParentRow(objPatient)
                                .Insurances.AddInsurance(objInsurance)

                                objInsuranceUser = .InsuranceUsers.NewInsuranceUser
                                objInsuranceUser.SetParentRow(objInsurance)
                                .InsuranceUsers.AddInsuranceUser(objInsuranceUser)

                                objInsuranceDomain = .InsuranceDomains.NewInsuranceDomain
                                objInsuranceDomain.SetParentRow(objInsurance)
                                .InsuranceDomains.AddInsuranceDomain(objInsuranceDomain)

                            End If

                            'Save The Insurance Properties
                            '-----------------------------
                            With objInsurance
                                ' Overwrites the insurance fields from the grid, including rows
                                ' that already existed.
                                .Identifier = CStr(ctlGrid.Item(intRow, ColumnIndex.Identifier))
                                .Name = CStr(ctlGrid.Item(intRow, ColumnIndex.Name))
                                .PolicyNo = CStr(ctlGrid.Item(intRow, ColumnIndex.PolicyNo))
                                .ClaimNo = CStr(ctlGrid.Item(intRow, ColumnIndex.ClaimNo))
                                ._Date = CDate(ctlGrid.Item(intRow, ColumnIndex._Date))
                                .Notes = CStr(ctlGrid.Item(intRow, ColumnIndex.Notes))
                            End With

                            'Process the Name
                            '----------------
                            blnHasData = Len(RTrim(CStr(ctlGrid.Item(intRow, ColumnIndex.LastName)))) <> 0 Or Len(RTrim(CStr(ctlGrid.Item(intRow, ColumnIndex.FirstName)))) <> 0 Or Len(RTrim(CStr(ctlGrid.Item(intRow, ColumnIndex.Title)))) <> 0

                            ' Name data counts when last name, first name or title is non-blank
                            ' after RTrim. Existing name rows are flagged deleted when all three
                            ' are blank and revived otherwise.
                            blnExists = False
                            For Each objInsuranceName In objInsurance.GetChildRows(objNameRelation)
                                blnExists = True
                                objInsuranceName.Deleted = Not blnHasData
                            Next

                            If blnHasData Then
                                'Create The New Name For The Given Insurance
                                '-------------------------------------------
                                If Not blnExists Then
                                    ' A name row is created only when none existed, together with
                                    ' one name type row under it.
                                    objInsuranceName = .InsuranceNames.NewInsuranceName
                                    objInsuranceName.SetParentRow(objInsurance)
                                    .InsuranceNames.AddInsuranceName(objInsuranceName)

                                    objNameType = .InsuranceNameTypes.NewInsuranceNameType
                                    objNameType.SetParentRow(objInsuranceName)
                                    .InsuranceNameTypes.AddInsuranceNameType(objNameType)
                                End If

                                'Process The Given Related Name For The Given Insurance
                                '------------------------------------------------------
                                For Each objInsuranceName In objInsurance.GetChildRows(objNameRelation)
                                    ' Writes the grid values into every name row of this
                                    ' insurance, and tags each of their type rows as Legal in
                                    ' NAMETYPE.
                                    objInsuranceName.FirstName = CStr(ctlGrid.Item(intRow, ColumnIndex.FirstName))
                                    objInsuranceName.LastName = CStr(ctlGrid.Item(intRow, ColumnIndex.LastName))
                                    objInsuranceName.Title = CStr(ctlGrid.Item(intRow, ColumnIndex.Title))

                                    For Each objNameType In objInsuranceName.GetChildRows(objNameTypeRelation)
                                        objNameType.Code = "Legal"
                                        objNameType.CodeTable = "NAMETYPE"
                                    Next
                                Next
                            End If

                            'Process the Phone No
                            '--------------------
                            blnHasData = CInt("0" & CStr(ctlGrid.Item(intRow, ColumnIndex.PhonePrefix))) * 10000 + CInt("0" & CStr(ctlGrid.Item(intRow, ColumnIndex.PhoneSuffix))) <> 0

                            ' A phone counts only when prefix * 10000 + suffix is nonzero; the
                            ' area code or extension alone does not. Prefixing "0" turns an empty
                            ' cell into 0. For example, "555" and "0042" give 5550000 + 42 =
                            ' 5550042.
                            blnExists = False
                            For Each objInsurancePhoneNo In objInsurance.GetChildRows(objPhoneNoRelation)
                                blnExists = True
                                objInsurancePhoneNo.Deleted = Not blnHasData
                            Next

                            If blnHasData Then
                                'Create The New Phone No For The Given Insurance
                                '-----------------------------------------------
                                If Not blnExists Then
                                    ' A phone row is created only when none existed, with one
                                    ' phone type row under it.
                                    objInsurancePhoneNo = .InsurancePhoneNos.NewInsurancePhoneNo
                                    objInsurancePhoneNo.SetParentRow(objInsurance)
                                    .InsurancePhoneNos.AddInsurancePhoneNo(objInsurancePhoneNo)

                                    objPhoneNoType = .InsurancePhoneNoTypes.NewInsurancePhoneNoType
                                    objPhoneNoType.SetParentRow(objInsurancePhoneNo)
                                    .InsurancePhoneNoTypes.AddInsurancePhoneNoType(objPhoneNoType)
                                End If

                                'Process The Related Phone No To Given Insurance
                                '----------------------------------------------
                                With objInsurancePhoneNo
                                    ' After a new row is created, objInsurancePhoneNo is that row.
                                    ' For an existing insurance it is the last row the loop above
                                    ' visited.
                                    .AreaCode = CInt("0" & CStr(ctlGrid.Item(intRow, ColumnIndex.AreaCode)))
                                    .PhoneNo = CInt("0" & CStr(ctlGrid.Item(intRow, ColumnIndex.PhonePrefix))) * 10000 + CInt("0" & CStr(ctlGrid.Item(intRow, ColumnIndex.PhoneSuffix)))
                                    .Extension = CInt("0" & CStr(ctlGrid.Item(intRow, ColumnIndex.Extension)))
                                    .Memo = CStr(ctlGrid.Item(intRow, ColumnIndex.PhoneMemo))

                                    ' Each type row under this phone is tagged Primary in
                                    ' PHONENOTYPE.
                                    For Each objPhoneNoType In .GetChildRows(objPhoneNoTypeRelation)
                                        objPhoneNoType.Code = "Primary"
                                        objPhoneNoType.CodeTable = "PHONENOTYPE"
                                    Next
                                End With
                            End If
                        End If
                    Next

                    'Ensure User & Domain
                    '--------------------
                    objUserRelation = .Insurances.ChildRelations(2)
                    ' The user and domain relations are again taken by position: 2 and 3.
                    objDomainRelation = .Insurances.ChildRelations(3)
                    For Each objInsurance In .Insurances
                        ' Runs over every insurance, including ones left flagged deleted, and
                        ' stamps user and domain only where DataProcess.CompareRow returns True.
                        If (New HeroClass.DataProcess).CompareRow(objDataSet, .Insurances, objInsurance) Then
                            For Each objInsuranceUser In objInsurance.GetChildRows(objUserRelation)
                                objInsuranceUser.Code = HeroClass.Proxy.User
                                objInsuranceUser.CodeTable = "USER"
                            Next

                            For Each objInsuranceDomain In objInsurance.GetChildRows(objDomainRelation)
                                objInsuranceDomain.Code = HeroClass.Proxy.Domain
                                ' The code table is set to DOMAIN only when the domain code is
                                ' non-empty, and left as "" otherwise.
                                objInsuranceDomain.CodeTable = IIf(Len(objInsuranceDomain.Code) <> 0, "DOMAIN", "")
                            Next
                        End If
                    Next

                End If
            End With
        End If

    End Sub

#End Region

End Class
