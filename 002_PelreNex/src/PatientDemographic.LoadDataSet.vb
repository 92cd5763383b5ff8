' Copies the patient demographic editor's control values into a typed CdsDataSet passed through
' IData.LoadDataSet, adding, reusing or flagging rows in the patient, name, identifier, address,
' phone and role tables. The one method works section by section. It tests whether the section's
' inputs hold anything and searches the existing rows for the one carrying the section's type
' code. It flags that row through its Deleted property when the inputs are empty; otherwise it
' creates the row and its type child if none was found, then writes the values. A running
' blnPatientModified flag gathers whether any input or existing row was seen, and when it stays
' False the dataset's pending changes are rejected.
Imports HeroClass._Interface
Imports HeroClass.CdsDataSet

Partial Public Class PatientDemographic
    Inherits Windows.Forms.UserControl
    Implements IData
    Implements IDefault

    ''' <summary>
    ''' Changes the caller's dataset in place. Sections run in a fixed order: identity rows, patient
    ''' columns, legal name, health number, chart number, primary address, phone slots 1 to 4,
    ''' roles, then the provider and referring data sets. The loop variables are shared by all
    ''' sections.
    ''' </summary>
    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements IData.LoadDataSet
        ' Stays False only when no input was entered, no existing name, address, phone,
        ' health-number or role row was seen, and the referring data set is Nothing; it decides
        ' the RejectChanges at the end.
        Dim blnPatientModified As Boolean
        ' Reassigned per section: True when that section's inputs contain anything.
        Dim blnModified As Boolean
        ' Per section: whether an existing row with the section's type code was found. A VB local
        ' Boolean starts False, and the name section relies on that because it does not reset the
        ' flag.
        Dim blnFound As Boolean
        Dim objDataSet_Demographic As CdsDataSet
        Dim drcName As Name
        Dim drcAddress As Address
        Dim drcPatientID As PatientID
        Dim drcPhoneNo As PhoneNo
        Dim drcrPatientAssignors As DataRelation
        Dim drcPatient As CdsDataSet.Patient
        Dim drcPatientAssignor As PatientAssignor
        Dim drcPatientIDType As PatientIDType
        Dim drcPatientSite As PatientSite
        Dim drcrPatientIDTypes As DataRelation
        Dim drcrPatientSites As DataRelation
        Dim drcNameType As NameType
        Dim drcrNameTypes As DataRelation
        Dim drcrAddressTypes As DataRelation
        Dim drcrProvinces As DataRelation
        Dim drcrCountries As DataRelation
        Dim drcAddressType As AddressType
        Dim drcProvince As Province
        Dim drcCountry As Country
        Dim drcrPhoneNoTypes As DataRelation
        Dim drcPhoneNoType As PhoneNoType
        Dim drcRole As Role
        Dim drcPatientStatus As PatientStatus

        ' Narrowing conversion; any DataSet that is not a CdsDataSet fails here with a cast error.
        objDataSet_Demographic = objDataSet

        ' These ChildRelations indexes follow the order the relations are declared in the
        ' CdsDataSet schema; reordering them there would point these variables at the wrong child
        ' tables.
        drcrPatientAssignors = objDataSet_Demographic.PatientIDs.ChildRelations(0)   'Child Relation Between PatientID and PatientAssignors
        drcrPatientIDTypes = objDataSet_Demographic.PatientIDs.ChildRelations(1)     'Child Relation Between PatientID and PatientIDType
        drcrPatientSites = objDataSet_Demographic.PatientIDs.ChildRelations(2)       'Child Relation Between PatientID and PatientSite
        ' When identifiers already exist, the first Patients row is used, so Patients must then
        ' hold at least one row. With no identifiers the dataset is treated as a new patient: a
        ' Patients row is added if absent and a locally generated identifier row is built under
        ' it.
        If objDataSet_Demographic.PatientIDs.Count <> 0 Then
            drcPatient = objDataSet_Demographic.Patients(0)
        Else
            If objDataSet_Demographic.Patients.Count = 0 Then
                drcPatient = objDataSet_Demographic.Patients.NewPatient
                objDataSet_Demographic.Patients.AddPatient(drcPatient)
            Else
                drcPatient = objDataSet_Demographic.Patients(0)
            End If
            drcPatientID = objDataSet_Demographic.PatientIDs.NewPatientID
            ' The parent link is set before the row is added, so the row enters the table already
            ' attached to the patient.
            drcPatientID.SetParentRow(drcPatient)
            objDataSet_Demographic.PatientIDs.AddPatientID(drcPatientID)

            ' A fresh GUID is generated on every call that finds no identifiers; if the final
            ' RejectChanges runs, this row and its children are discarded again.
            drcPatientID.Identifier = System.Guid.NewGuid.ToString()        'Global GUID

            drcPatientAssignor = objDataSet_Demographic.PatientAssignors.NewPatientAssignor()   'Waypoint for GUID
            drcPatientAssignor.SetParentRow(drcPatientID)
            objDataSet_Demographic.PatientAssignors.AddPatientAssignor(drcPatientAssignor)
            drcPatientAssignor.Universe = "GUID"

            drcPatientIDType = objDataSet_Demographic.PatientIDTypes.NewPatientIDType()         'Waypoint for LocalGuid
            drcPatientIDType.SetParentRow(drcPatientID)
            objDataSet_Demographic.PatientIDTypes.AddPatientIDType(drcPatientIDType)
            drcPatientIDType.Code = "LocalGuid"
            drcPatientIDType.CodeTable = "PATIENTIDTYPE"

            drcPatientSite = objDataSet_Demographic.PatientSites.NewPatientSite()               'Site Number
            drcPatientSite.SetParentRow(drcPatientID)
            objDataSet_Demographic.PatientSites.AddPatientSite(drcPatientSite)
            ' The key comes from the RegistryKeyLocalMachine member and is disposed at End Using;
            ' GetValue returns Nothing when no SiteNo value exists.
            Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                drcPatientSite._NameSpace = CType(objKey.GetValue("SiteNo"), String)
            End Using
            drcPatientSite.Universe = "SITENO"
        End If

        ' A picker still holding the sentinel literal date counts as empty. Any other birth or
        ' death date, or non-empty notes, marks the patient as modified.
        blnPatientModified = dtpBirthDate.Value <> #12/30/1899# Or dtpDeathDate.Value <> #12/30/1899# Or Len(tpeNotes.Data) <> 0
        ' Patient columns are written unconditionally, even when nothing was entered; only the
        ' RejectChanges at the end undoes them in that case.
        drcPatient.ReReplicate = Me.ReReplicate
        drcPatient.BirthDate = dtpBirthDate.Value
        drcPatient.DeathDate = dtpDeathDate.Value
        drcPatient.Sex = cboSex.Text
        drcPatient.RosterDate = dtpRosterDate.Value
        drcPatient.Fhn = chkFhn.Checked
        drcPatient.Inactive = chkInactive.Checked
        drcPatient.Email = txtEmail.Text
        drcPatient.Notes = tpeNotes.Data
        drcrNameTypes = objDataSet_Demographic.Names.ChildRelations(0)
        ' RTrim makes names made only of spaces count as empty; the title is tested untrimmed.
        blnModified = Len(RTrim(txtFirstName.Text)) <> 0 Or Len(RTrim(txtLastName.Text)) <> 0 Or Len(RTrim(txtMiddleName.Text)) <> 0 Or Len(cboTitle.Text) <> 0
        blnPatientModified = blnPatientModified Or blnModified
        ' Any existing name row, Legal or not, marks the patient as modified. Only the first name
        ' whose type child is Legal is reused. It is flagged deleted when every name box is empty
        ' and un-flagged when something was entered.
        For Each drcName In objDataSet_Demographic.Names
            blnPatientModified = True
            For Each drcNameType In drcName.GetChildRows(drcrNameTypes)
                If drcNameType.Code = "Legal" Then
                    blnFound = True
                    drcName.Deleted = Not blnModified
                    Exit For
                End If
            Next
            If blnFound Then
                Exit For
            End If
        Next
        ' Without a Legal row, a new Name with one NameType child is built; the loop below stamps
        ' the Legal code on that child so the next load finds it.
        If blnModified Then
            If Not blnFound Then
                drcName = objDataSet_Demographic.Names.NewName
                drcName.SetParentRow(drcPatient)
                objDataSet_Demographic.Names.AddName(drcName)
                drcNameType = objDataSet_Demographic.NameTypes.NewNameType
                drcNameType.SetParentRow(drcName)
                objDataSet_Demographic.NameTypes.AddNameType(drcNameType)
            End If
            drcName.FirstName = RTrim(txtFirstName.Text)
            drcName.LastName = RTrim(txtLastName.Text)
            drcName.MiddleName = RTrim(txtMiddleName.Text)
            drcName.Title = cboTitle.Text
            For Each drcNameType In drcName.GetChildRows(drcrNameTypes)
                drcNameType.Code = "Legal"
                drcNameType.CodeTable = "NAMETYPE"
            Next
        End If
        ' The version box alone also counts as health-number input; the expiry date and the
        ' province combo do not.
        blnModified = Len(RTrim(txtHealthNo.Text)) <> 0 Or Len(RTrim(txtVersion.Text)) <> 0
        blnPatientModified = blnPatientModified Or blnModified
        blnFound = False
        ' A HealthNo row counts as found only when its assignor namespace equals the current
        ' cboProvId text, and with several assignors the last one decides. A HealthNo row under
        ' another namespace is flagged deleted and the search continues. So changing the combo
        ' from namespace A to B flags the old row, and a new one is built below.
        For Each drcPatientID In objDataSet_Demographic.PatientIDs
            For Each drcPatientIDType In drcPatientID.GetChildRows(drcrPatientIDTypes)
                If drcPatientIDType.Code = "HealthNo" Then
                    blnPatientModified = True
                    For Each drcPatientAssignor In drcPatientID.GetChildRows(drcrPatientAssignors)
                        blnFound = drcPatientAssignor._NameSpace = cboProvId.Text
                    Next
                    drcPatientID.Deleted = Not blnModified Or Not blnFound
                    Exit For
                End If
            Next
            If blnFound Then
                Exit For
            End If
        Next
        If blnModified Then
            If Not blnFound Then
                ' A new health-number row gets assignor, type, site and status children. The Open
                ' status child is created only here, so reused rows keep whatever status they had.
                drcPatientID = objDataSet_Demographic.PatientIDs.NewPatientID
                drcPatientID.SetParentRow(drcPatient)
                objDataSet_Demographic.PatientIDs.AddPatientID(drcPatientID)

                drcPatientAssignor = objDataSet_Demographic.PatientAssignors.NewPatientAssignor
                drcPatientAssignor.SetParentRow(drcPatientID)
                objDataSet_Demographic.PatientAssignors.AddPatientAssignor(drcPatientAssignor)
                drcPatientIDType = objDataSet_Demographic.PatientIDTypes.NewPatientIDType
                drcPatientIDType.SetParentRow(drcPatientID)
                objDataSet_Demographic.PatientIDTypes.AddPatientIDType(drcPatientIDType)
                drcPatientSite = objDataSet_Demographic.PatientSites.NewPatientSite
                drcPatientSite.SetParentRow(drcPatientID)
                objDataSet_Demographic.PatientSites.AddPatientSite(drcPatientSite)
                drcPatientStatus = objDataSet_Demographic.PatientStatuses.NewPatientStatus
                drcPatientStatus.SetParentRow(drcPatientID)
                objDataSet_Demographic.PatientStatuses.AddPatientStatus(drcPatientStatus)
                drcPatientStatus.Code = "Open"
                drcPatientStatus.CodeTable = "ONMOHHCV"
            End If
            ' Identifier, version and expiry overwrite the found row's values, so editing the
            ' number under the same namespace keeps the same row.
            drcPatientID.Identifier = RTrim(txtHealthNo.Text)
            drcPatientID.Version = RTrim(txtVersion.Text)
            drcPatientID.EndDate = dtpExpiry.Value
            For Each drcPatientAssignor In drcPatientID.GetChildRows(drcrPatientAssignors)
                drcPatientAssignor._NameSpace = cboProvId.Text
                drcPatientAssignor.Universe = "PHN"
            Next

            For Each drcPatientIDType In drcPatientID.GetChildRows(drcrPatientIDTypes)
                drcPatientIDType.Code = "HealthNo"
                drcPatientIDType.CodeTable = "PATIENTIDTYPE"
            Next

            ' Only site children that already exist are refreshed from the registry; a reused row
            ' without one gets none.
            For Each drcPatientSite In drcPatientID.GetChildRows(drcrPatientSites)
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                    drcPatientSite._NameSpace = CType(objKey.GetValue("SiteNo"), String)
                End Using
                drcPatientSite.Universe = "SITENO"
            Next
        End If

        ' The chart number matches on the ChartNo code alone, with no namespace check. Unlike the
        ' health section, a found chart row does not itself set blnPatientModified.
        blnModified = Len(RTrim(txtChartNo.Text)) <> 0 Or Len(RTrim(txtSubChartNo.Text)) <> 0
        blnPatientModified = blnPatientModified Or blnModified
        blnFound = False
        For Each drcPatientID In objDataSet_Demographic.PatientIDs
            For Each drcPatientIDType In drcPatientID.GetChildRows(drcrPatientIDTypes)
                If drcPatientIDType.Code = "ChartNo" Then
                    blnFound = True
                    drcPatientID.Deleted = Not blnModified
                    Exit For
                End If
            Next
            If blnFound Then
                Exit For
            End If
        Next
        If blnModified Then
            ' A new chart row gets only a type child; no assignor, site or status rows are created
            ' for it.
            If Not blnFound Then
                drcPatientID = objDataSet_Demographic.PatientIDs.NewPatientID
                drcPatientID.SetParentRow(drcPatient)
                objDataSet_Demographic.PatientIDs.AddPatientID(drcPatientID)
                drcPatientIDType = objDataSet_Demographic.PatientIDTypes.NewPatientIDType
                drcPatientIDType.SetParentRow(drcPatientID)
                objDataSet_Demographic.PatientIDTypes.AddPatientIDType(drcPatientIDType)
            End If
            drcPatientID.Identifier = RTrim(txtChartNo.Text)
            drcPatientID.SubIdentifier = RTrim(txtSubChartNo.Text)
            For Each drcPatientIDType In drcPatientID.GetChildRows(drcrPatientIDTypes)
                drcPatientIDType.Code = "ChartNo"
                drcPatientIDType.CodeTable = "PATIENTIDTYPE"
            Next
        End If

        drcrProvinces = objDataSet_Demographic.Addresses.ChildRelations(0)          'Child Relation Between Address and Province
        drcrCountries = objDataSet_Demographic.Addresses.ChildRelations(1)          'Child Relation Between Address and Country
        drcrAddressTypes = objDataSet_Demographic.Addresses.ChildRelations(2)       'Child Relation Between Address and AddressType
        ' Only the two street lines decide whether the address is kept. A city, postal code,
        ' province or country entered alone is not saved, and clearing both street lines flags the
        ' Primary address deleted.
        blnModified = Len(RTrim(txtAddress1.Text)) <> 0 Or Len(RTrim(txtAddress2.Text)) <> 0
        blnPatientModified = blnPatientModified Or blnModified
        blnFound = False
        ' Mirrors the name search: any address row marks the patient modified, and the first
        ' address typed Primary is reused.
        For Each drcAddress In objDataSet_Demographic.Addresses
            blnPatientModified = True
            For Each drcAddressType In drcAddress.GetChildRows(drcrAddressTypes)
                If drcAddressType.Code = "Primary" Then
                    blnFound = True
                    drcAddress.Deleted = Not blnModified
                    Exit For
                End If
            Next
            If blnFound Then
                Exit For
            End If
        Next
        If blnModified Then
            If Not blnFound Then
                drcAddress = objDataSet_Demographic.Addresses.NewAddress
                drcAddress.SetParentRow(drcPatient)
                objDataSet_Demographic.Addresses.AddAddress(drcAddress)
                drcAddressType = objDataSet_Demographic.AddressTypes.NewAddressType
                drcAddressType.SetParentRow(drcAddress)
                objDataSet_Demographic.AddressTypes.AddAddressType(drcAddressType)
            End If
            drcAddress.Address1 = RTrim(txtAddress1.Text)
            drcAddress.Address2 = RTrim(txtAddress2.Text)
            drcAddress.City = RTrim(txtCity.Text)
            drcAddress.Postal = RTrim(txtPostal.Text)
            ' GetUpperBound(0) is -1 for an empty child array, so a Province child is added only
            ' when the combo has text and the address has none yet.
            If Len(cboProv.Text) <> 0 And drcAddress.GetChildRows(drcrProvinces).GetUpperBound(0) < 0 Then
                drcProvince = objDataSet_Demographic.Provinces.NewProvince
                drcProvince.SetParentRow(drcAddress)
                objDataSet_Demographic.Provinces.AddProvince(drcProvince)
            End If
            ' If the combo is cleared later, the Province row stays but both its Code and
            ' CodeTable become empty.
            For Each drcProvince In drcAddress.GetChildRows(drcrProvinces)
                drcProvince.Code = cboProv.Text
                drcProvince.CodeTable = CStr(IIf(Len(drcProvince.Code) <> 0, "PROVINCE", ""))
            Next
            ' Country follows the same add-once, blank-when-cleared rule as province.
            If Len(cboCountry.Text) <> 0 And drcAddress.GetChildRows(drcrCountries).GetUpperBound(0) < 0 Then
                drcCountry = objDataSet_Demographic.Countries.NewCountry
                drcCountry.SetParentRow(drcAddress)
                objDataSet_Demographic.Countries.AddCountry(drcCountry)
            End If
            For Each drcCountry In drcAddress.GetChildRows(drcrCountries)
                drcCountry.Code = cboCountry.Text
                drcCountry.CodeTable = CStr(IIf(Len(drcCountry.Code) <> 0, "COUNTRY", ""))
            Next
            For Each drcAddressType In drcAddress.GetChildRows(drcrAddressTypes)
                drcAddressType.Code = "Primary"
                drcAddressType.CodeTable = "ADDRESSTYPE"
            Next
        End If
        drcrPhoneNoTypes = objDataSet_Demographic.PhoneNos.ChildRelations(0)        'Child Relation Between PhoneNo and PhoneNoTypes

        ' Every phone row is flagged deleted first, and each of the four slots below clears the
        ' flag on the row it reuses, so rows no slot claims stay flagged. Changing a slot's type
        ' combo therefore leaves the old row flagged and creates a new one.
        For Each drcPhoneNo In objDataSet_Demographic.PhoneNos
            drcPhoneNo.Deleted = True
        Next
        ' Prefixing "0" turns an empty box into 0 before CInt, and text that is not a number makes
        ' CInt throw. The area code is not part of the test, so an area code entered alone is
        ' dropped.
        blnModified = CInt("0" & txtPrefix1.Text) <> 0 Or CInt("0" & txtSuffix1.Text) <> 0 Or CInt("0" & txtExt1.Text) <> 0 Or Len(RTrim(txtMemo1.Text)) <> 0
        blnPatientModified = blnPatientModified Or blnModified
        blnFound = False
        ' A row is reused only when its SequenceNo is 1 and its type code equals the cboPhone1
        ' text; every phone row visited marks the patient modified.
        For Each drcPhoneNo In objDataSet_Demographic.PhoneNos
            blnPatientModified = True
            For Each drcPhoneNoType In drcPhoneNo.GetChildRows(drcrPhoneNoTypes)
                If drcPhoneNo.SequenceNo = 1 And drcPhoneNoType.Code = cboPhone1.Text Then
                    blnFound = True
                    drcPhoneNo.Deleted = Not blnModified
                    Exit For
                End If
            Next
            If blnFound Then
                Exit For
            End If
        Next
        If blnModified Then
            If Not blnFound Then
                drcPhoneNo = objDataSet_Demographic.PhoneNos.NewPhoneNo
                drcPhoneNo.SetParentRow(drcPatient)
                objDataSet_Demographic.PhoneNos.AddPhoneNo(drcPhoneNo)
                drcPhoneNoType = objDataSet_Demographic.PhoneNoTypes.NewPhoneNoType
                drcPhoneNoType.SetParentRow(drcPhoneNo)
                objDataSet_Demographic.PhoneNoTypes.AddPhoneNoType(drcPhoneNoType)
            End If
            ' SequenceNo is set on new and reused rows, so the later slots, which search by their
            ' own number, do not claim this row.
            drcPhoneNo.SequenceNo = 1
            drcPhoneNo.AreaCode = CInt("0" & txtArea1.Text)
            ' Prefix and suffix are packed into one integer: prefix 123 and suffix 4567 give
            ' 123*10000+4567 = 1234567. The two parts stay apart only while the suffix is below
            ' 10000.
            drcPhoneNo.PhoneNo = CInt("0" & txtPrefix1.Text) * 10000 + CInt("0" & txtSuffix1.Text)
            drcPhoneNo.Extension = CInt("0" & txtExt1.Text)
            drcPhoneNo.Memo = RTrim(txtMemo1.Text)
            For Each drcPhoneNoType In drcPhoneNo.GetChildRows(drcrPhoneNoTypes)
                drcPhoneNoType.Code = cboPhone1.Text
                drcPhoneNoType.CodeTable = "PHONENOTYPE"
            Next
        End If
        ' Slot 2 repeats slot 1 with its own text boxes, type combo and sequence number 2.
        blnModified = CInt("0" & txtPrefix2.Text) <> 0 Or CInt("0" & txtSuffix2.Text) <> 0 Or CInt("0" & txtExt2.Text) <> 0 Or Len(RTrim(txtMemo2.Text)) <> 0
        blnPatientModified = blnPatientModified Or blnModified
        blnFound = False
        For Each drcPhoneNo In objDataSet_Demographic.PhoneNos
            blnPatientModified = True
            For Each drcPhoneNoType In drcPhoneNo.GetChildRows(drcrPhoneNoTypes)
                If drcPhoneNo.SequenceNo = 2 And drcPhoneNoType.Code = cboPhone2.Text Then
                    blnFound = True
                    drcPhoneNo.Deleted = Not blnModified
                    Exit For
                End If
            Next
            If blnFound Then
                Exit For
            End If
        Next
        If blnModified Then
            If Not blnFound Then
                drcPhoneNo = objDataSet_Demographic.PhoneNos.NewPhoneNo
                drcPhoneNo.SetParentRow(drcPatient)
                objDataSet_Demographic.PhoneNos.AddPhoneNo(drcPhoneNo)
                drcPhoneNoType = objDataSet_Demographic.PhoneNoTypes.NewPhoneNoType
                drcPhoneNoType.SetParentRow(drcPhoneNo)
                objDataSet_Demographic.PhoneNoTypes.AddPhoneNoType(drcPhoneNoType)
            End If
            drcPhoneNo.SequenceNo = 2
            drcPhoneNo.AreaCode = CInt("0" & txtArea2.Text)
            drcPhoneNo.PhoneNo = CInt("0" & txtPrefix2.Text) * 10000 + CInt("0" & txtSuffix2.Text)
            drcPhoneNo.Extension = CInt("0" & txtExt2.Text)
            drcPhoneNo.Memo = RTrim(txtMemo2.Text)
            For Each drcPhoneNoType In drcPhoneNo.GetChildRows(drcrPhoneNoTypes)
                drcPhoneNoType.Code = cboPhone2.Text
                drcPhoneNoType.CodeTable = "PHONENOTYPE"
            Next
        End If
        ' Slot 3: the same steps, matched on SequenceNo 3 and the cboPhone3 text.
        blnModified = CInt("0" & txtPrefix3.Text) <> 0 Or CInt("0" & txtSuffix3.Text) <> 0 Or CInt("0" & txtExt3.Text) <> 0 Or Len(RTrim(txtMemo3.Text)) <> 0
        blnPatientModified = blnPatientModified Or blnModified
        blnFound = False
        For Each drcPhoneNo In objDataSet_Demographic.PhoneNos
            blnPatientModified = True
            For Each drcPhoneNoType In drcPhoneNo.GetChildRows(drcrPhoneNoTypes)
                If drcPhoneNo.SequenceNo = 3 And drcPhoneNoType.Code = cboPhone3.Text Then
                    blnFound = True
                    drcPhoneNo.Deleted = Not blnModified
                    Exit For
                End If
            Next
            If blnFound Then
                Exit For
            End If
        Next
        If blnModified Then
            If Not blnFound Then
                drcPhoneNo = objDataSet_Demographic.PhoneNos.NewPhoneNo
                drcPhoneNo.SetParentRow(drcPatient)
                objDataSet_Demographic.PhoneNos.AddPhoneNo(drcPhoneNo)
                drcPhoneNoType = objDataSet_Demographic.PhoneNoTypes.NewPhoneNoType
                drcPhoneNoType.SetParentRow(drcPhoneNo)
                objDataSet_Demographic.PhoneNoTypes.AddPhoneNoType(drcPhoneNoType)
            End If
            drcPhoneNo.SequenceNo = 3
            drcPhoneNo.AreaCode = CInt("0" & txtArea3.Text)
            drcPhoneNo.PhoneNo = CInt("0" & txtPrefix3.Text) * 10000 + CInt("0" & txtSuffix3.Text)
            drcPhoneNo.Extension = CInt("0" & txtExt3.Text)
            drcPhoneNo.Memo = RTrim(txtMemo3.Text)
            For Each drcPhoneNoType In drcPhoneNo.GetChildRows(drcrPhoneNoTypes)
                drcPhoneNoType.Code = cboPhone3.Text
                drcPhoneNoType.CodeTable = "PHONENOTYPE"
            Next
        End If
        ' Slot 4: the same steps, matched on SequenceNo 4 and the cboPhone4 text.
        blnModified = CInt("0" & txtPrefix4.Text) <> 0 Or CInt("0" & txtSuffix4.Text) <> 0 Or CInt("0" & txtExt4.Text) <> 0 Or Len(RTrim(txtMemo4.Text)) <> 0
        blnPatientModified = blnPatientModified Or blnModified
        blnFound = False
        For Each drcPhoneNo In objDataSet_Demographic.PhoneNos
            blnPatientModified = True
            For Each drcPhoneNoType In drcPhoneNo.GetChildRows(drcrPhoneNoTypes)
                If drcPhoneNo.SequenceNo = 4 And drcPhoneNoType.Code = cboPhone4.Text Then
                    blnFound = True
                    drcPhoneNo.Deleted = Not blnModified
                    Exit For
                End If
            Next
            If blnFound Then
                Exit For
            End If
        Next
        If blnModified Then
            If Not blnFound Then
                drcPhoneNo = objDataSet_Demographic.PhoneNos.NewPhoneNo
                drcPhoneNo.SetParentRow(drcPatient)
                objDataSet_Demographic.PhoneNos.AddPhoneNo(drcPhoneNo)
                drcPhoneNoType = objDataSet_Demographic.PhoneNoTypes.NewPhoneNoType
                drcPhoneNoType.SetParentRow(drcPhoneNo)
                objDataSet_Demographic.PhoneNoTypes.AddPhoneNoType(drcPhoneNoType)
            End If
            drcPhoneNo.SequenceNo = 4
            drcPhoneNo.AreaCode = CInt("0" & txtArea4.Text)
            drcPhoneNo.PhoneNo = CInt("0" & txtPrefix4.Text) * 10000 + CInt("0" & txtSuffix4.Text)
            drcPhoneNo.Extension = CInt("0" & txtExt4.Text)
            drcPhoneNo.Memo = RTrim(txtMemo4.Text)
            For Each drcPhoneNoType In drcPhoneNo.GetChildRows(drcrPhoneNoTypes)
                drcPhoneNoType.Code = cboPhone4.Text
                drcPhoneNoType.CodeTable = "PHONENOTYPE"
            Next
        End If
        ' Every role row is flagged deleted, and any role row present marks the patient modified;
        ' this runs before the two LoadDataSetSub calls below.
        For Each drcRole In objDataSet_Demographic.Roles
            blnPatientModified = True
            drcRole.Deleted = True
        Next

        ' The provider data set is passed first, then the referring one. Only the referring data
        ' set being non-Nothing forces blnPatientModified here; the provider one has no such
        ' effect.
        LoadDataSetSub(mobjProviderDataSet, objDataSet_Demographic)
        If mobjReferingDataSet IsNot Nothing Then
            blnPatientModified = True
        End If
        LoadDataSetSub(mobjReferingDataSet, objDataSet_Demographic)

        ' RejectChanges on the whole dataset removes rows added since the last AcceptChanges and
        ' restores modified values, so the GUID identity rows, the patient columns and any changes
        ' pending before this call are all discarded.
        If Not blnPatientModified Then
            objDataSet.RejectChanges()
        End If
    End Sub

End Class
