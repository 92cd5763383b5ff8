' Shows a patient's contacts as rows of an editable grid and writes the grid back into a contact
' dataset. Activate fetches the dataset once from the parent form and sizes the grid.
' ctlGrid_DataLoad then flattens each contact and its type, name, address, phone, user and domain
' rows into one grid row. Rows are edited in the grid and the notes editor; a FindPatient lookup
' can copy a patient's primary phone, primary address and legal name into a row. IData_LoadDataSet
' reverses the flattening: it matches grid rows to existing contacts and creates or flags their
' child rows. The shared mobjDataSet is Nothing until Activate runs and again after Clear, and
' most members test it before acting.
Imports HeroClass
Imports HeroControl
Imports System.ComponentModel
''' <summary>
''' Implements IData, whose DataSet, Clear and LoadDataSet members let the parent form reload this
''' control, empty it, or copy its grid into a dataset for saving.
''' </summary>
Public Class Contact
    Implements _Interface.IData

#Region " Declaration "

    ''' <summary>
    ''' Contact dataset shown in the grid. It also serves as the loaded flag: Nothing means the grid
    ''' has not been filled yet or was cleared, and Activate, the DataSet setter and LoadDataSet all
    ''' check it first.
    ''' </summary>
    Private mobjDataSet As CdsDataSet

    ''' <summary>
    ''' Grid column positions. ctlGrid_BuildLayout adds its columns in exactly this order, and every
    ''' cell access goes through these values, so a column added, removed or moved there needs the
    ''' matching change here.
    ''' </summary>
    Private Enum ColumnIndex As Integer
        _Date = 0
        Code = 1
        Description = 2
        AreaCode = 3
        PhonePrefix = 4
        PhoneSuffix = 5
        Extension = 6
        PhoneMemo = 7
        LastName = 8
        FirstName = 9
        MiddleName = 10
        Title = 11
        Address1 = 12
        Address2 = 13
        City = 14
        Postal = 15
        Province = 16
        Country = 17
        Notes = 18
        EditDate = 19
        EditTime = 20
        User = 21
        Domain = 22
    End Enum

    ' Increment this constant in any control event
    Private Const GridVersion As Integer = 1010 '1.01

#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region " Activate "

    ''' <summary>
    ''' Loads the contacts only once. If mobjDataSet is already set the call does nothing, so a
    ''' refetch needs mobjDataSet set to Nothing first, as the DataSet setter does before calling
    ''' Activate(20). The wait cursor is shown only for the default operation 19.
    ''' </summary>
    Public Sub Activate(Optional ByVal intOperation As Integer = 19)
        If mobjDataSet Is Nothing Then
            If intOperation = 19 Then HeroApplication.WaitCursor(True)
            ' Fetched through the parent form, which must implement IRecord. The result is cast to
            ' CdsDataSet, so the form has to return that type for a ContactView request.
            mobjDataSet = CType(CType(ParentForm, _Interface.IRecord).FetchData(Nothing, FormPatientIndex.ContactView, intOperation, #12/30/1899#, #12/30/1899#, ""), CdsDataSet)
            If intOperation = 19 Then HeroApplication.WaitCursor(False)
            ' Sizes the grid to one row per contact; ctlGrid_DataLoad fills those rows in the same
            ' order as mobjDataSet.Contacts.
            ctlGrid.LoadData(mobjDataSet.Contacts.Count)
        End If
    End Sub

#End Region

#Region " Implements "

    ''' <summary>
    ''' Both source properties always return False.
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
    ''' Parent form viewed as IData; the DataSet setter uses it to pick up the form's current
    ''' dataset on a reload.
    ''' </summary>
    Private ReadOnly Property FormData() As _Interface.IData
        Get
            Return CType(ParentForm, _Interface.IData)
        End Get
    End Property

    ''' <summary>
    ''' A row counts as a contact when its Last cell holds any characters. Spaces count here, unlike
    ''' the RTrim test in LoadDataSet, so a last name of only blanks keeps the row as a contact but
    ''' gives it no name record. This test gates both appending and saving rows.
    ''' </summary>
    Private ReadOnly Property ValidRow(ByVal intRow As Integer) As Boolean
        Get
            Return (Len(CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.LastName), False))) <> 0)
        End Get
    End Property

#End Region

#Region " Control "

    ''' <summary>
    ''' Hides three of the inherited toolbar buttons when the control loads.
    ''' </summary>
    Private Sub Contact_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btnActiveItem.Visible = False
        btnAllItem.Visible = False
        btnSeparator5.Visible = False
    End Sub

    ''' <summary>
    ''' Defines the 23 grid columns in ColumnIndex order. The Contact and Description columns share
    ''' one LookUpInfo that takes the code from Code and the description from Description in the
    ''' CONTACT code table.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        ctlGrid.Column(New GridColumn(GridDataType.Date, "Date", Nothing, 0, 0, False, True, False, False, True, Nothing))
        ' Lookup settings use this control's Name, and Code serves both as the stored code and as
        ' the searched column.
        Dim objLookUpInfo As New LookUpInfo
        With objLookUpInfo
            .Name = Name
            .ColumnCode = CInt(ColumnIndex.Code)
            .ColumnSearch = CInt(ColumnIndex.Code)
            .ColumnDescription = CInt(ColumnIndex.Description)
            .CodeTable = "CONTACT"
            .Wild = True
        End With
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Contact", Nothing, 60, 15, True, False, False, False, True, objLookUpInfo))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Description", Nothing, 110, 0, False, True, False, True, False, objLookUpInfo))

        ' The phone is split into area code, prefix, suffix and extension columns. DataLoad and
        ' LoadDataSet convert between these cells and the single numeric PhoneNo.
        ctlGrid.Column(New GridColumn(GridDataType.Mask, "(   )", "Area Code", 25, 3, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Mask, " ---", "Phone Prefix", 25, 3, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Mask, " ----", "Phone Suffix", 32, 4, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Mask, "Ex.", "Phone Extension", 35, 5, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Memo", "Phone Memo", 70, 25, False, False, False, False, False, Nothing))

        ctlGrid.Column(New GridColumn(GridDataType.Text, "Last", Nothing, 100, 35, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "First", Nothing, 65, 25, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Middle", Nothing, 70, 25, False, True, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Title", Nothing, 30, 10, False, True, False, False, False, Nothing))

        ctlGrid.Column(New GridColumn(GridDataType.Text, "Address1", Nothing, 90, 35, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Address2", Nothing, 90, 35, False, True, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "City", Nothing, 70, 25, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Postal", Nothing, 65, 10, True, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Prov.", Nothing, 30, 7, True, True, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Country", Nothing, 65, 15, False, True, False, False, False, Nothing))

        ctlGrid.Column(New GridColumn(GridDataType.Text, "Notes", Nothing, 50, 0, False, True, True, False, False, Nothing))

        ' Audit columns come last, filled from EditDate and from the user and domain child rows.
        ' DefaultLoad seeds User and Domain on new rows.
        ctlGrid.Column(New GridColumn(GridDataType.Date, "Edit Date", Nothing, 0, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Time, "Edit Time", Nothing, 0, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "User", Nothing, 60, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Text, "Domain", Nothing, 60, 0, False, True, True, False, False, Nothing))
    End Sub

    ''' <summary>
    ''' The grid caption is the control's Name.
    ''' </summary>
    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Name
    End Sub

    ''' <summary>
    ''' Flattens each contact into grid row intRow, which starts at 0 and advances once per contact.
    ''' Child rows are reached through ChildRelations by position, so the relation order in
    ''' CdsDataSet must stay type, name, address, phone, user, domain on Contacts, and province then
    ''' country on ContactAddresses. A missing child leaves its cells untouched; with several
    ''' children, the last one read wins.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intRow As Integer
        Dim objContact As CdsDataSet.Contact
        With mobjDataSet
            Dim objContactTypeRelation As DataRelation = .Contacts.ChildRelations(0)
            Dim objContactNameRelation As DataRelation = .Contacts.ChildRelations(1)
            Dim objContactAddressRelation As DataRelation = .Contacts.ChildRelations(2)
            Dim objAddressProvinceRelation As DataRelation = .ContactAddresses.ChildRelations(0)
            Dim objAddressCountryRelation As DataRelation = .ContactAddresses.ChildRelations(1)
            Dim objContactPhoneNoRelation As DataRelation = .Contacts.ChildRelations(3)
            Dim objContactUserRelation As DataRelation = .Contacts.ChildRelations(4)
            Dim objContactDomainRelation As DataRelation = .Contacts.ChildRelations(5)

            For Each objContact In .Contacts
                ' _Date
                ctlGrid.Item(intRow, CInt(ColumnIndex._Date), False) = objContact._Date
                ' Notes
                ctlGrid.Item(intRow, CInt(ColumnIndex.Notes), False) = objContact.Notes
                ' Code, Description
                Dim objContactType As CdsDataSet.ContactType
                For Each objContactType In objContact.GetChildRows(objContactTypeRelation)
                    ctlGrid.Item(intRow, CInt(ColumnIndex.Code), False) = objContactType.Code
                    ctlGrid.Item(intRow, CInt(ColumnIndex.Description), False) = objContactType.Description
                Next
                ' Last, First, Middle, Title
                Dim objName As CdsDataSet.ContactName
                For Each objName In objContact.GetChildRows(objContactNameRelation)
                    ctlGrid.Item(intRow, CInt(ColumnIndex.LastName), False) = objName.LastName
                    ctlGrid.Item(intRow, CInt(ColumnIndex.FirstName), False) = objName.FirstName
                    ctlGrid.Item(intRow, CInt(ColumnIndex.MiddleName), False) = objName.MiddleName
                    ctlGrid.Item(intRow, CInt(ColumnIndex.Title), False) = objName.Title
                Next
                ' Address1, Address2, City, Postal
                Dim objAddress As CdsDataSet.ContactAddress
                For Each objAddress In objContact.GetChildRows(objContactAddressRelation)
                    ctlGrid.Item(intRow, CInt(ColumnIndex.Address1), False) = objAddress.Address1
                    ctlGrid.Item(intRow, CInt(ColumnIndex.Address2), False) = objAddress.Address2
                    ctlGrid.Item(intRow, CInt(ColumnIndex.City), False) = objAddress.City
                    ctlGrid.Item(intRow, CInt(ColumnIndex.Postal), False) = objAddress.Postal
                    ' Province
                    Dim objProvince As CdsDataSet.ContactProvince
                    ' Province and country hang off the address rather than the contact, so they
                    ' are read inside the address loop and stay blank for a contact without an
                    ' address.
                    For Each objProvince In objAddress.GetChildRows(objAddressProvinceRelation)
                        ctlGrid.Item(intRow, CInt(ColumnIndex.Province), False) = objProvince.Code
                    Next
                    ' Country
                    Dim objCountry As CdsDataSet.ContactCountry
                    For Each objCountry In objAddress.GetChildRows(objAddressCountryRelation)
                        ctlGrid.Item(intRow, CInt(ColumnIndex.Country), False) = objCountry.Code
                    Next
                Next
                ' AreaCode, PhonePrefix, PhoneSuffix, Extension, PhoneMemo
                Dim objPhoneNo As CdsDataSet.ContactPhoneNo
                ' Zero in AreaCode, PhoneNo or Extension means no value, so the cell stays blank
                ' instead of showing 0.
                For Each objPhoneNo In objContact.GetChildRows(objContactPhoneNoRelation)
                    If objPhoneNo.AreaCode <> 0 Then
                        ctlGrid.Item(intRow, CInt(ColumnIndex.AreaCode), False) = CStr(objPhoneNo.AreaCode)
                    End If
                    If objPhoneNo.PhoneNo <> 0 Then
                        ' PhoneNo holds prefix and suffix as one number. For example, 5550042
                        ' gives prefix Int(555.0042) = 555 and suffix 42 padded to "0042";
                        ' LoadDataSet rebuilds it as 555 * 10000 + 42.
                        ctlGrid.Item(intRow, CInt(ColumnIndex.PhonePrefix), False) = CStr(Int(objPhoneNo.PhoneNo / 10000))
                        ctlGrid.Item(intRow, CInt(ColumnIndex.PhoneSuffix), False) = Format(CInt(objPhoneNo.PhoneNo Mod 10000), "0000")
                    End If
                    If objPhoneNo.Extension <> 0 Then
                        ctlGrid.Item(intRow, CInt(ColumnIndex.Extension), False) = CStr(objPhoneNo.Extension)
                    End If
                    ctlGrid.Item(intRow, CInt(ColumnIndex.PhoneMemo), False) = objPhoneNo.Memo
                Next
                ' EditDate, EditTime
                ctlGrid.Item(intRow, CInt(ColumnIndex.EditDate), False) = objContact.EditDate
                ' Edit Date and Edit Time both receive the same EditDate value; the two columns
                ' differ only in their declared GridDataType, Date versus Time.
                ctlGrid.Item(intRow, CInt(ColumnIndex.EditTime), False) = objContact.EditDate
                ' User
                Dim objUser As CdsDataSet.ContactUser
                For Each objUser In objContact.GetChildRows(objContactUserRelation)
                    ctlGrid.Item(intRow, CInt(ColumnIndex.User), False) = objUser.Code
                Next
                ' Domain
                Dim objDomain As CdsDataSet.ContactDomain
                For Each objDomain In objContact.GetChildRows(objContactDomainRelation)
                    ctlGrid.Item(intRow, CInt(ColumnIndex.Domain), False) = objDomain.Code
                Next
                ' intRow advances only here, so grid row N always holds the Nth contact of
                ' mobjDataSet.Contacts.
                intRow += 1
            Next
        End With
        ' Refresh the note
        ctlGrid_RowChange(0)
    End Sub

    ''' <summary>
    ''' Moves data entry through the phone number: three characters in Area Code move the current
    ''' column to Phone Prefix, and three in Phone Prefix move it to Phone Suffix. Any other length
    ''' or column leaves the current column unchanged.
    ''' </summary>
    Private Sub ctlGrid_DEChange(ByVal intRow As Integer, ByVal intCol As Integer, ByVal strText As String) Handles ctlGrid.DEChange
        Select Case intCol
            Case CInt(ColumnIndex.AreaCode)
                If Len(strText) = 3 Then
                    ctlGrid.Col = CInt(ColumnIndex.PhonePrefix)
                End If
            Case CInt(ColumnIndex.PhonePrefix)
                If Len(strText) = 3 Then
                    ctlGrid.Col = CInt(ColumnIndex.PhoneSuffix)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Seeds the newly appended last row with province ON, country Canada, and the current Proxy
    ''' user and domain. These are only starting values; LoadDataSet stamps user and domain again
    ''' itself.
    ''' </summary>
    Private Sub ctlGrid_DefaultLoad() Handles ctlGrid.DefaultLoad
        ctlGrid.Item(ctlGrid.RowCount - 1, CInt(ColumnIndex.Province), False) = "ON"
        ctlGrid.Item(ctlGrid.RowCount - 1, CInt(ColumnIndex.Country), False) = "Canada"
        ctlGrid.Item(ctlGrid.RowCount - 1, CInt(ColumnIndex.User), False) = Proxy.User
        ctlGrid.Item(ctlGrid.RowCount - 1, CInt(ColumnIndex.Domain), False) = Proxy.Domain
    End Sub

    ''' <summary>
    ''' The grid is always editable.
    ''' </summary>
    Private Sub ctlGrid_IsEditable(ByRef blnIsEditable As Boolean) Handles ctlGrid.IsEditable
        blnIsEditable = True
    End Sub

    ''' <summary>
    ''' Only the Last, First and Middle columns open a lookup, a FindPatient dialog. On OK the row's
    ''' phone, name and address cells are blanked first, so any part the patient lacks stays empty
    ''' instead of keeping old values; Date, Contact, Description, Notes, User and Domain are kept.
    ''' Cancel changes nothing.
    ''' </summary>
    Private Sub ctlGrid_LookUp(ByVal intRow As Integer, ByVal intCol As Integer, ByVal blnStartEdit As Boolean) Handles ctlGrid.LookUp
        Select Case intCol
            Case CInt(ColumnIndex.LastName), CInt(ColumnIndex.FirstName), CInt(ColumnIndex.MiddleName)
                Dim objForm As New FindPatient
                If objForm.ShowDialog(Me) = DialogResult.OK Then
                    ctlGrid.Item(intRow, CInt(ColumnIndex.AreaCode), False) = Nothing
                    ctlGrid.Item(intRow, CInt(ColumnIndex.PhonePrefix), False) = Nothing
                    ctlGrid.Item(intRow, CInt(ColumnIndex.PhoneSuffix), False) = Nothing
                    ctlGrid.Item(intRow, CInt(ColumnIndex.Extension), False) = Nothing
                    ctlGrid.Item(intRow, CInt(ColumnIndex.PhoneMemo), False) = Nothing
                    ctlGrid.Item(intRow, CInt(ColumnIndex.LastName), False) = Nothing
                    ctlGrid.Item(intRow, CInt(ColumnIndex.FirstName), False) = Nothing
                    ctlGrid.Item(intRow, CInt(ColumnIndex.MiddleName), False) = Nothing
                    ctlGrid.Item(intRow, CInt(ColumnIndex.Title), False) = Nothing
                    ctlGrid.Item(intRow, CInt(ColumnIndex.Address1), False) = Nothing
                    ctlGrid.Item(intRow, CInt(ColumnIndex.Address2), False) = Nothing
                    ctlGrid.Item(intRow, CInt(ColumnIndex.City), False) = Nothing
                    ctlGrid.Item(intRow, CInt(ColumnIndex.Postal), False) = Nothing
                    ctlGrid.Item(intRow, CInt(ColumnIndex.Province), False) = Nothing
                    ctlGrid.Item(intRow, CInt(ColumnIndex.Country), False) = Nothing
                    ' Check if a patient is selected
                    Dim objPatientDataSet As PatientsDataSet = CType(CType(objForm, _Interface.IData).DataSet, PatientsDataSet)
                    ' When the dialog's DataSet is Nothing, the row keeps only the blanked cells.
                    If objPatientDataSet IsNot Nothing Then
                        ' Retrieve the patient
                        HeroApplication.WaitCursor(True)
                        ' DoEvents processes pending window messages, such as repainting after the
                        ' dialog closes, before the read starts.
                        System.Windows.Forms.Application.DoEvents()
                        ' The patient's own phone, name and address rows come back in the
                        ' PhoneNos, Names and Addresses tables. These are different tables from
                        ' the Contact* tables used everywhere else in this control.
                        Dim objDataSet As CdsDataSet = CType(Utility.ReadExecute(False, 1001, objPatientDataSet, 14, 19, "", ""), CdsDataSet)
                        ' The phone type relation is PhoneNos.ChildRelations(0). Only phones typed
                        ' Primary are copied, and if several are Primary the last one wins.
                        Dim objPhoneNoTypeRelation As DataRelation = objDataSet.PhoneNos.ChildRelations(0)
                        Dim objPhoneNo As CdsDataSet.PhoneNo
                        For Each objPhoneNo In objDataSet.PhoneNos
                            Dim objPhoneNoType As CdsDataSet.PhoneNoType
                            For Each objPhoneNoType In objPhoneNo.GetChildRows(objPhoneNoTypeRelation)
                                If objPhoneNoType.Code = "Primary" Then
                                    ' AreaCode, PhonePrefix, PhoneSuffix, Extension, PhoneMemo
                                    If objPhoneNo.AreaCode <> 0 Then
                                        ctlGrid.Item(intRow, CInt(ColumnIndex.AreaCode), False) = CStr(objPhoneNo.AreaCode)
                                    End If
                                    If objPhoneNo.PhoneNo <> 0 Then
                                        ' Same split as in ctlGrid_DataLoad: the prefix is PhoneNo
                                        ' divided by 10000 and truncated, and the suffix is the
                                        ' remainder padded to four digits.
                                        ctlGrid.Item(intRow, CInt(ColumnIndex.PhonePrefix), False) = CStr(Int(objPhoneNo.PhoneNo / 10000))
                                        ctlGrid.Item(intRow, CInt(ColumnIndex.PhoneSuffix), False) = Format(CInt(objPhoneNo.PhoneNo Mod 10000), "0000")
                                    End If
                                    If objPhoneNo.Extension <> 0 Then
                                        ctlGrid.Item(intRow, CInt(ColumnIndex.Extension), False) = CStr(objPhoneNo.Extension)
                                    End If
                                    ctlGrid.Item(intRow, CInt(ColumnIndex.PhoneMemo), False) = objPhoneNo.Memo
                                End If
                            Next
                        Next
                        ' Only names typed Legal are copied into Last, First, Middle and Title;
                        ' LoadDataSet also saves every contact name as Legal.
                        Dim objNameTypeRelation As DataRelation = objDataSet.Names.ChildRelations(0)
                        Dim objName As CdsDataSet.Name
                        For Each objName In objDataSet.Names
                            Dim objNameType As CdsDataSet.NameType
                            For Each objNameType In objName.GetChildRows(objNameTypeRelation)
                                If objNameType.Code = "Legal" Then
                                    ' Last, First, Middle, Title
                                    ctlGrid.Item(intRow, CInt(ColumnIndex.LastName), False) = objName.LastName
                                    ctlGrid.Item(intRow, CInt(ColumnIndex.FirstName), False) = objName.FirstName
                                    ctlGrid.Item(intRow, CInt(ColumnIndex.MiddleName), False) = objName.MiddleName
                                    ctlGrid.Item(intRow, CInt(ColumnIndex.Title), False) = objName.Title
                                End If
                            Next
                        Next
                        ' On Addresses, relations 0 and 1 lead to province and country and
                        ' relation 2 to the address type. Only the Primary address is copied,
                        ' together with its province and country codes.
                        Dim objProvinceRelation As DataRelation = objDataSet.Addresses.ChildRelations(0)
                        Dim objCountryRelation As DataRelation = objDataSet.Addresses.ChildRelations(1)
                        Dim objAddressTypeRelation As DataRelation = objDataSet.Addresses.ChildRelations(2)
                        Dim objAddress As CdsDataSet.Address
                        For Each objAddress In objDataSet.Addresses
                            Dim objAddressType As CdsDataSet.AddressType
                            For Each objAddressType In objAddress.GetChildRows(objAddressTypeRelation)
                                If objAddressType.Code = "Primary" Then
                                    ' Address1, Address2, City, Postal
                                    ctlGrid.Item(intRow, CInt(ColumnIndex.Address1), False) = objAddress.Address1
                                    ctlGrid.Item(intRow, CInt(ColumnIndex.Address2), False) = objAddress.Address2
                                    ctlGrid.Item(intRow, CInt(ColumnIndex.City), False) = objAddress.City
                                    ctlGrid.Item(intRow, CInt(ColumnIndex.Postal), False) = objAddress.Postal
                                    ' Province
                                    Dim objProvince As CdsDataSet.Province
                                    For Each objProvince In objAddress.GetChildRows(objProvinceRelation)
                                        ctlGrid.Item(intRow, CInt(ColumnIndex.Province), False) = objProvince.Code
                                    Next
                                    ' Country
                                    Dim objCountry As CdsDataSet.Country
                                    For Each objCountry In objAddress.GetChildRows(objCountryRelation)
                                        ctlGrid.Item(intRow, CInt(ColumnIndex.Country), False) = objCountry.Code
                                    Next
                                End If
                            Next
                        Next
                        ' The wait cursor is turned off only on this path, the same one that
                        ' turned it on.
                        HeroApplication.WaitCursor(False)
                    End If
                End If
                ' The dialog is disposed whether or not OK was pressed.
                objForm.Dispose()
        End Select
    End Sub

    ''' <summary>
    ''' A new row may be appended only when the current last row has a last name, which stops blank
    ''' rows from piling up.
    ''' </summary>
    Private Sub ctlGrid_OkAppend(ByRef blnOkAppend As Boolean) Handles ctlGrid.OkAppend
        blnOkAppend = ValidRow(ctlGrid.RowCount - 1)
    End Sub

    ''' <summary>
    ''' Deletion is always allowed. A removed row no longer appears in LoadDataSet, so its contact
    ''' stays flagged Deleted.
    ''' </summary>
    Private Sub ctlGrid_OkDelete(ByRef blnOkDelete As Boolean, ByVal intRow As Integer) Handles ctlGrid.OkDelete
        blnOkDelete = True
    End Sub

    ''' <summary>
    ''' The key is Name followed by GridVersion, so a control named Contact gives Contact1010, and
    ''' changing GridVersion produces a different key string.
    ''' </summary>
    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        strRegistryKey = Name & GridVersion
    End Sub

    ''' <summary>
    ''' Reload passes Nothing to the DataSet setter, which reuses the parent form's current dataset
    ''' instead of fetching again.
    ''' </summary>
    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        IData_DataSet = Nothing
    End Sub

    ''' <summary>
    ''' Shows the Notes cell of the grid's current row in the notes editor. intRow is ignored; the
    ''' row comes from ctlGrid.Row(False).
    ''' </summary>
    Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange
        tpeNotes.Data = CStr(ctlGrid.Item(ctlGrid.Row(False), CInt(ColumnIndex.Notes), False))
    End Sub

    ''' <summary>
    ''' Keeps the current row's Notes cell in step with the editor, so LoadDataSet saves note edits
    ''' from the grid cell.
    ''' </summary>
    Private Sub tpeNotes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpeNotes.TextChanged
        ctlGrid.Item(ctlGrid.Row(False), CInt(ColumnIndex.Notes), False) = tpeNotes.Data
    End Sub

#End Region

#Region " IData "

    ''' <summary>
    ''' The setter acts only after the contacts were loaded. Nothing means reload from the parent
    ''' form's current dataset; any other value drops the local dataset and refetches through
    ''' Activate(20), which shows no wait cursor. The value passed in is never stored itself.
    ''' </summary>
    Private Property IData_DataSet() As System.Data.DataSet Implements _Interface.IData.DataSet
        Get
        End Get
        Set(ByVal Value As System.Data.DataSet)
            If mobjDataSet IsNot Nothing Then
                If Value Is Nothing Then
                    mobjDataSet = CType(FormData.DataSet, CdsDataSet)
                    ' The grid is resized to the new contact count, and ctlGrid_DataLoad refills
                    ' the rows.
                    ctlGrid.LoadData(mobjDataSet.Contacts.Count)
                Else
                    mobjDataSet = Nothing
                    ' mobjDataSet is cleared first because Activate fetches only when it is
                    ' Nothing.
                    Activate(20)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Empties the control. Because mobjDataSet becomes Nothing, the next Activate fetches again,
    ''' and LoadDataSet and the DataSet setter do nothing until then.
    ''' </summary>
    Private Sub IData_Clear() Implements _Interface.IData.Clear
        mobjDataSet = Nothing
        tpeNotes.Data = Nothing
        ' Zero rows leaves an empty grid.
        ctlGrid.LoadData(0)
    End Sub

    ''' <summary>
    ''' Copies the grid back into objDataSet, which must be a CdsDataSet with at least one patient
    ''' row; nothing happens if this control was never loaded. Every contact is first flagged
    ''' Deleted. Each valid grid row then either unflags its matching contact or creates a new one
    ''' under Patients(0). Name, address and phone child rows are flagged Deleted when their cells
    ''' are blank, and created when the cells have data but no row exists yet.
    ''' </summary>
    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements _Interface.IData.LoadDataSet
        If mobjDataSet IsNot Nothing Then
            Dim objCdsDataSet As CdsDataSet = CType(objDataSet, CdsDataSet)
            If 0 <> objCdsDataSet.Patients.Count Then
                Dim intRow As Integer
                Dim objContactType As CdsDataSet.ContactType
                Dim objContactUser As CdsDataSet.ContactUser
                Dim objContactDomain As CdsDataSet.ContactDomain
                Dim objNameType As CdsDataSet.ContactNameType
                Dim objAddressType As CdsDataSet.ContactAddressType
                Dim objProvince As CdsDataSet.ContactProvince
                Dim objCountry As CdsDataSet.ContactCountry
                Dim objPhoneNoType As CdsDataSet.ContactPhoneNoType
                ' Delete all the rows
                Dim objContact As CdsDataSet.Contact
                ' Mark then unmark: contacts with no matching grid row end up flagged Deleted.
                For Each objContact In objCdsDataSet.Contacts
                    objContact.Deleted = True
                Next
                ' Add the rows from the grid
                For intRow = 0 To ctlGrid.RowCount - 1
                    If ValidRow(intRow) Then
                        ' Check if the row already exits to undelete
                        Dim blnFlag As Boolean = False
                        ' Reused by the name, address and phone sections; each computes whether
                        ' the row has data for its part.
                        Dim blnHasData As Boolean
                        For Each objContact In objCdsDataSet.Contacts
                            ' A grid row matches an existing contact when the dates are equal and
                            ' the contact type code equals the Contact cell. blnFlag takes its
                            ' value from the type rows, and Exit For leaves objContact on the
                            ' matched contact.
                            If objContact._Date = CDate(ctlGrid.Item(intRow, CInt(ColumnIndex._Date), False)) Then
                                ' Check the key field
                                For Each objContactType In objContact.GetChildRows(objCdsDataSet.Contacts.ChildRelations(0))
                                    blnFlag = (objContactType.Code = CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.Code), False)))
                                Next
                                If blnFlag Then Exit For
                            End If
                        Next
                        ' New contacts get a type, user and domain child right away, so the loops
                        ' below that fill those children always find a row.
                        If blnFlag Then
                            ' The matched contact is kept by clearing the Deleted flag set above.
                            objContact.Deleted = False
                        Else
                            objContact = objCdsDataSet.Contacts.NewContact
                            ' Every new contact hangs off the first patient row.
                            objContact.SetParentRow(objCdsDataSet.Patients(0))
                            objCdsDataSet.Contacts.AddContact(objContact)

                            objContactType = objCdsDataSet.ContactTypes.NewContactType
                            objContactType.SetParentRow(objContact)
                            objCdsDataSet.ContactTypes.AddContactType(objContactType)
                            objContactUser = objCdsDataSet.ContactUsers.NewContactUser
                            objContactUser.SetParentRow(objContact)
                            objCdsDataSet.ContactUsers.AddContactUser(objContactUser)
                            objContactDomain = objCdsDataSet.ContactDomains.NewContactDomain
                            objContactDomain.SetParentRow(objContact)
                            objCdsDataSet.ContactDomains.AddContactDomain(objContactDomain)
                        End If
                        ' _Date
                        objContact._Date = CDate(ctlGrid.Item(intRow, CInt(ColumnIndex._Date), False))
                        ' Notes
                        objContact.Notes = CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.Notes), False))
                        ' Code, Description
                        For Each objContactType In objContact.GetChildRows(objCdsDataSet.Contacts.ChildRelations(0))
                            ' The code table is always CONTACT, matching the lookup on that
                            ' column.
                            objContactType.Code = CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.Code), False))
                            objContactType.CodeTable = "CONTACT"
                        Next
                        ' Last, First, Middle, Title
                        blnHasData = (Len(RTrim(CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.LastName), False)))) <> 0 Or _
                                   Len(RTrim(CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.FirstName), False)))) <> 0)
                        ' Name section: data exists when Last or First has non-blank text. An
                        ' existing name row is flagged Deleted when the cells are blank and
                        ' unflagged otherwise. A new name row, with a NameType child, is made only
                        ' when data exists and none was found.
                        blnFlag = False
                        Dim objName As CdsDataSet.ContactName
                        For Each objName In objContact.GetChildRows(objCdsDataSet.Contacts.ChildRelations(1))
                            blnFlag = True
                            ' One assignment covers both cases: blank cells flag the name Deleted,
                            ' filled cells clear the flag.
                            objName.Deleted = Not blnHasData
                        Next
                        If blnHasData Then
                            If Not blnFlag Then
                                objName = objCdsDataSet.ContactNames.NewContactName
                                objName.SetParentRow(objContact)
                                objCdsDataSet.ContactNames.AddContactName(objName)
                                objNameType = objCdsDataSet.ContactNameTypes.NewContactNameType
                                objNameType.SetParentRow(objName)
                                objCdsDataSet.ContactNameTypes.AddContactNameType(objNameType)
                            End If
                            ' Last, First, Middle, Title
                            objName.FirstName = CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.FirstName), False))
                            objName.LastName = CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.LastName), False))
                            objName.MiddleName = CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.MiddleName), False))
                            objName.Title = CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.Title), False))
                            ' Saved names are always typed Legal in NAMETYPE, the same type the
                            ' patient lookup copies from.
                            For Each objNameType In objName.GetChildRows(objCdsDataSet.ContactNames.ChildRelations(0))
                                objNameType.Code = "Legal"
                                objNameType.CodeTable = "NAMETYPE"
                            Next
                        End If
                        ' Address1, Address2, City, Postal, ON, Canada
                        blnHasData = (Len(RTrim(CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.Address1), False)))) <> 0 Or _
                                   Len(RTrim(CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.Address2), False)))) <> 0 Or _
                                   Len(RTrim(CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.City), False)))) <> 0 Or _
                                   Len(RTrim(CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.Postal), False)))) <> 0)
                        ' The address section follows the same pattern. Data means any non-blank
                        ' Address1, Address2, City or Postal, so a Province or Country alone does
                        ' not create an address.
                        blnFlag = False
                        Dim objAddress As CdsDataSet.ContactAddress
                        For Each objAddress In objContact.GetChildRows(objCdsDataSet.Contacts.ChildRelations(2))
                            blnFlag = True
                            objAddress.Deleted = Not blnHasData
                        Next
                        If blnHasData Then
                            If Not blnFlag Then
                                objAddress = objCdsDataSet.ContactAddresses.NewContactAddress
                                objAddress.SetParentRow(objContact)
                                objCdsDataSet.ContactAddresses.AddContactAddress(objAddress)
                                objAddressType = objCdsDataSet.ContactAddressTypes.NewContactAddressType
                                objAddressType.SetParentRow(objAddress)
                                objCdsDataSet.ContactAddressTypes.AddContactAddressType(objAddressType)
                            End If
                            ' Address1, Address2, City, Postal
                            objAddress.Address1 = CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.Address1), False))
                            objAddress.Address2 = CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.Address2), False))
                            objAddress.City = CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.City), False))
                            objAddress.Postal = CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.Postal), False))
                            ' Province
                            If Len(RTrim(CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.Province), False)))) <> 0 And objAddress.GetChildRows(objCdsDataSet.ContactAddresses.ChildRelations(0)).GetUpperBound(0) < 0 Then
                                ' A province row is created only for a non-blank cell when none
                                ' exists. An existing row is rewritten even with an empty code,
                                ' and its CodeTable then becomes empty too.
                                objProvince = objCdsDataSet.ContactProvinces.NewContactProvince
                                objProvince.SetParentRow(objAddress)
                                objCdsDataSet.ContactProvinces.AddContactProvince(objProvince)
                            End If
                            For Each objProvince In objAddress.GetChildRows(objCdsDataSet.ContactAddresses.ChildRelations(0))
                                objProvince.Code = RTrim(CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.Province), False)))
                                objProvince.CodeTable = CStr(IIf(Len(objProvince.Code) <> 0, "PROVINCE", ""))
                            Next
                            ' Country
                            If Len(RTrim(CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.Country), False)))) <> 0 And objAddress.GetChildRows(objCdsDataSet.ContactAddresses.ChildRelations(1)).GetUpperBound(0) < 0 Then
                                ' Country follows the province rule: create only for a non-blank
                                ' cell, and leave CodeTable empty when the code is empty.
                                objCountry = objCdsDataSet.ContactCountries.NewContactCountry
                                objCountry.SetParentRow(objAddress)
                                objCdsDataSet.ContactCountries.AddContactCountry(objCountry)
                            End If
                            For Each objCountry In objAddress.GetChildRows(objCdsDataSet.ContactAddresses.ChildRelations(1))
                                objCountry.Code = RTrim(CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.Country), False)))
                                objCountry.CodeTable = CStr(IIf(Len(objCountry.Code) <> 0, "COUNTRY", ""))
                            Next
                            ' Addresses are stamped Primary in ADDRESSTYPE.
                            For Each objAddressType In objAddress.GetChildRows(objCdsDataSet.ContactAddresses.ChildRelations(2))
                                objAddressType.Code = "Primary"
                                objAddressType.CodeTable = "ADDRESSTYPE"
                            Next
                        End If
                        ' AreaCode, PhonePrefix, PhoneSuffix, Extension, PhoneMemo
                        blnHasData = (CInt("0" & CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.PhonePrefix), False))) * 10000 + CInt("0" & CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.PhoneSuffix), False))) <> 0)
                        ' Phone section: data exists only when prefix * 10000 + suffix is
                        ' non-zero, so an area code or extension alone creates no phone row. Empty
                        ' cells count as 0 because "0" is put in front before CInt: "" becomes
                        ' "0", and "555" becomes "0555", which is 555.
                        blnFlag = False
                        Dim objPhoneNo As CdsDataSet.ContactPhoneNo
                        For Each objPhoneNo In objContact.GetChildRows(objCdsDataSet.Contacts.ChildRelations(3))
                            blnFlag = True
                            objPhoneNo.Deleted = Not blnHasData
                        Next
                        If blnHasData Then
                            If Not blnFlag Then
                                objPhoneNo = objCdsDataSet.ContactPhoneNos.NewContactPhoneNo
                                objPhoneNo.SetParentRow(objContact)
                                objCdsDataSet.ContactPhoneNos.AddContactPhoneNo(objPhoneNo)
                                objPhoneNoType = objCdsDataSet.ContactPhoneNoTypes.NewContactPhoneNoType
                                objPhoneNoType.SetParentRow(objPhoneNo)
                                objCdsDataSet.ContactPhoneNoTypes.AddContactPhoneNoType(objPhoneNoType)
                            End If
                            objPhoneNo.AreaCode = CInt("0" & CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.AreaCode), False)))
                            ' Rebuilds the single number: prefix 555 and suffix "0042" give
                            ' 5550000 + 42 = 5550042, the value ctlGrid_DataLoad splits back
                            ' apart.
                            objPhoneNo.PhoneNo = CInt("0" & CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.PhonePrefix), False))) * 10000 + CInt("0" & CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.PhoneSuffix), False)))
                            objPhoneNo.Extension = CInt("0" & CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.Extension), False)))
                            objPhoneNo.Memo = CStr(ctlGrid.Item(intRow, CInt(ColumnIndex.PhoneMemo), False))
                            ' Phone rows are stamped Primary in PHONENOTYPE.
                            For Each objPhoneNoType In objPhoneNo.GetChildRows(objCdsDataSet.ContactPhoneNos.ChildRelations(0))
                                objPhoneNoType.Code = "Primary"
                                objPhoneNoType.CodeTable = "PHONENOTYPE"
                            Next
                        End If
                    End If
                Next
                ' User
                Dim objContactUserRelation As DataRelation = objCdsDataSet.Contacts.ChildRelations(4)
                ' Final pass over every contact, including those still flagged Deleted. Where
                ' DataProcess.CompareRow returns True, the user and domain children are stamped
                ' with the current Proxy user and domain. The domain's CodeTable stays empty when
                ' the domain is empty.
                Dim objContactDomainRelation As DataRelation = objCdsDataSet.Contacts.ChildRelations(5)
                For Each objContact In objCdsDataSet.Contacts
                    If (New DataProcess).CompareRow(objCdsDataSet, objCdsDataSet.Contacts, objContact) Then
                        ' User
                        Dim objUser As CdsDataSet.ContactUser
                        For Each objUser In objContact.GetChildRows(objContactUserRelation)
                            objUser.Code = Proxy.User
                            objUser.CodeTable = "USER"
                        Next

                        ' Domain
                        Dim objDomain As CdsDataSet.ContactDomain
                        For Each objDomain In objContact.GetChildRows(objContactDomainRelation)
                            objDomain.Code = Proxy.Domain
                            objDomain.CodeTable = CStr(IIf(Len(objDomain.Code) <> 0, "DOMAIN", ""))
                        Next
                    End If
                Next
            End If
        End If
    End Sub

#End Region

End Class
