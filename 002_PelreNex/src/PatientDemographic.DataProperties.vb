' Loads a patient's record from the parent form's dataset into this control's demographic fields,
' and lets the user pick providers, patient lists and membership details through dialogs. Setting
' the IData DataSet property copies the parent form's dataset into mobjDataSet and then runs the
' private DataSet setter. That setter resets every field to a default and refills it from Patient,
' Name, PatientID, Address, PhoneNo and Role rows. DataSetSub turns Role rows into small
' standalone ProviderDataSet objects held in mobjProviderDataSet and mobjReferingDataSet.
' DisplayProvider renders those into labels, and ProviderSub replaces them after a FindProvider
' dialog. Child rows are reached through ChildRelations by index, so the code depends on the
' relation order of each table staying the same.
Imports HeroClass


Partial Public Class PatientDemographic
    Inherits System.Windows.Forms.UserControl
    Implements _Interface.IData, _Interface.IDefault

#Region " Data Properties and Methods "
    ''' <summary>
    ''' Rebuilds the whole form from mobjDataSet and does not read the assigned value, so callers
    ''' set mobjDataSet first and then assign Nothing. Each section writes defaults and then
    ''' overwrites them from matching rows, so a field with no matching row keeps its default.
    ''' </summary>
    Private WriteOnly Property DataSet() As DataSet
        Set(ByVal Value As DataSet)
            ' Stays True only when mobjDataSet has no Patient rows. It then decides whether city,
            ' postal code and the first two area codes and prefixes come from registry defaults
            ' instead of blanks.
            Dim blnNew As Boolean = True
            Dim objAddress As CdsDataSet.Address
            Dim objName As CdsDataSet.Name
            Dim objPatient As CdsDataSet.Patient
            Dim objPatientID As CdsDataSet.PatientID
            Dim objPhoneNo As CdsDataSet.PhoneNo

            ReReplicate = False

            ' Tools are disabled up front and turned back on only when a Patient row exists.
            ToolsEnable(False)

            ' Clear All Fields
            dtpBirthDate.Value = #12/30/1899#
            dtpDeathDate.Value = #12/30/1899#
            cboSex.SelectedIndex = 2
            cboPhone1.SelectedIndex = 0
            cboPhone2.SelectedIndex = 0
            cboPhone3.SelectedIndex = 5
            cboPhone4.SelectedIndex = 6
            dtpRosterDate.Value = #12/30/1899#
            chkFhn.Checked = False
            chkInactive.Checked = False
            txtEmail.Text = ""
            tpeNotes.Data = ""
            ' If several Patient rows exist, the last one's values remain on screen.
            For Each objPatient In mobjDataSet.Patients
                blnNew = False

                ToolsEnable(True)

                dtpBirthDate.Value = objPatient.BirthDate
                dtpDeathDate.Value = objPatient.DeathDate
                cboSex.Text = objPatient.Sex
                dtpRosterDate.Value = objPatient.RosterDate
                chkFhn.Checked = objPatient.Fhn
                chkInactive.Checked = objPatient.Inactive
                txtEmail.Text = objPatient.Email
                tpeNotes.Data = objPatient.Notes
                ' Clears any text selection left over from loading the notes.
                tpeNotes.SelectionLength = 0
            Next
            ' Enter Names
            txtFirstName.Text = Nothing
            txtLastName.Text = Nothing
            txtMiddleName.Text = Nothing
            cboTitle.Text = Nothing
            With mobjDataSet.Names.ChildRelations(0)
                For Each objName In mobjDataSet.Names
                    ' Names relation 0 leads to NameType rows. Only a name typed Legal is shown,
                    ' and a later Legal name overwrites an earlier one. Without a Legal name the
                    ' four name fields stay empty.
                    For Each objNameType As CdsDataSet.NameType In objName.GetChildRows(mobjDataSet.Names.ChildRelations(0))
                        If objNameType.Code = "Legal" Then
                            txtFirstName.Text = objName.FirstName
                            txtLastName.Text = objName.LastName
                            txtMiddleName.Text = objName.MiddleName
                            cboTitle.Text = objName.Title
                        End If
                    Next
                Next
            End With

            ' Clear All PatientIDs
            txtHealthNo.Text = Nothing
            txtVersion.Text = Nothing
            dtpExpiry.Value = #12/30/1899#
            cboProvId.SelectedIndex = 8
            txtChartNo.Text = Nothing
            txtSubChartNo.Text = Nothing
            With mobjDataSet.PatientIDs.ChildRelations
                For Each objPatientID In mobjDataSet.PatientIDs
                    ' On PatientIDs, relation 1 leads to the ID type and relation 0 to the
                    ' assignor. Only the HealthNo identifier fills the health card fields, and its
                    ' assignor's namespace sets cboProvId.
                    For Each objPatientIDType As CdsDataSet.PatientIDType In objPatientID.GetChildRows(mobjDataSet.PatientIDs.ChildRelations(1))
                        If objPatientIDType.Code = "HealthNo" Then
                            txtHealthNo.Text = objPatientID.Identifier
                            txtVersion.Text = objPatientID.Version
                            dtpExpiry.Value = objPatientID.EndDate
                            For Each objPatientAssignor As CdsDataSet.PatientAssignor In objPatientID.GetChildRows(mobjDataSet.PatientIDs.ChildRelations(0))
                                cboProvId.Text = objPatientAssignor._NameSpace
                            Next
                        End If
                    Next
                Next
            End With
            ' Status and chart number are drawn by separate helpers from the same dataset, after
            ' the health card fields are set.
            DisplayStatus(mobjDataSet)
            DisplayChartNo(mobjDataSet)

            ' Clear All Addresses
            txtAddress1.Text = Nothing
            txtAddress2.Text = Nothing
            If blnNew Then
                ' A new patient gets a default city from the default registry key. The registry
                ' value is named after the control, so renaming txtCity changes which value is
                ' read.
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyDefault
                    txtCity.Text = objKey.GetValue(txtCity.Name)
                End Using
            Else
                txtCity.Text = Nothing
            End If
            If blnNew Then
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyDefault
                    txtPostal.Text = objKey.GetValue(txtPostal.Name)
                End Using
            Else
                txtPostal.Text = Nothing
            End If
            cboProv.SelectedIndex = 8
            cboCountry.SelectedIndex = 0
            With mobjDataSet.Addresses.ChildRelations
                For Each objAddress In mobjDataSet.Addresses
                    ' Addresses relation 2 is the address type, 0 the province and 1 the country.
                    ' Only the Primary address is shown. Province and country are blanked first,
                    ' so a Primary address without those child rows leaves them empty instead of
                    ' showing the combo defaults.
                    For Each objAddressType As CdsDataSet.AddressType In objAddress.GetChildRows(mobjDataSet.Addresses.ChildRelations(2))
                        If objAddressType.Code = "Primary" Then
                            txtAddress1.Text = objAddress.Address1
                            txtAddress2.Text = objAddress.Address2
                            txtCity.Text = objAddress.City
                            txtPostal.Text = objAddress.Postal
                            cboProv.Text = ""
                            cboCountry.Text = ""
                            For Each objProvince As CdsDataSet.Province In objAddress.GetChildRows(mobjDataSet.Addresses.ChildRelations(0))
                                cboProv.Text = objProvince.Code
                            Next
                            For Each objCountry As CdsDataSet.Country In objAddress.GetChildRows(mobjDataSet.Addresses.ChildRelations(1))
                                cboCountry.Text = objCountry.Code
                            Next
                        End If
                    Next
                Next
            End With

            ' Clear All PhoneNos
            If blnNew Then
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyDefault
                    txtArea1.Text = objKey.GetValue(txtArea1.Name)
                End Using
            Else
                txtArea1.Text = Nothing
            End If
            If blnNew Then
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyDefault
                    txtPrefix1.Text = objKey.GetValue(txtPrefix1.Name)
                End Using
            Else
                txtPrefix1.Text = Nothing
            End If
            txtSuffix1.Text = Nothing
            txtExt1.Text = Nothing
            txtMemo1.Text = Nothing
            If blnNew Then
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyDefault
                    txtArea2.Text = objKey.GetValue(txtArea2.Name)
                End Using
            Else
                txtArea2.Text = Nothing
            End If
            If blnNew Then
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyDefault
                    txtPrefix2.Text = objKey.GetValue(txtPrefix2.Name)
                End Using
            Else
                txtPrefix2.Text = Nothing
            End If
            txtSuffix2.Text = Nothing
            txtExt2.Text = Nothing
            txtMemo2.Text = Nothing
            txtArea3.Text = Nothing
            txtPrefix3.Text = Nothing
            txtSuffix3.Text = Nothing
            txtExt3.Text = Nothing
            txtMemo3.Text = Nothing
            txtArea4.Text = Nothing
            txtPrefix4.Text = Nothing
            txtSuffix4.Text = Nothing
            txtExt4.Text = Nothing
            txtMemo4.Text = Nothing
            With mobjDataSet.PhoneNos.ChildRelations
                For Each objPhoneNo In mobjDataSet.PhoneNos
                    ' PhoneNos relation 0 gives the phone type. SequenceNo 1 to 4 picks which row
                    ' of controls is filled, and any other sequence number is ignored.
                    For Each objPhoneNoType As CdsDataSet.PhoneNoType In objPhoneNo.GetChildRows(mobjDataSet.PhoneNos.ChildRelations(0))
                        If objPhoneNo.SequenceNo = 1 Then
                            cboPhone1.Text = objPhoneNoType.Code
                            ' An empty area code, number or extension leaves the registry default
                            ' or blank in place, while the memo is always copied.
                            If objPhoneNo.AreaCode <> Nothing Then txtArea1.Text = objPhoneNo.AreaCode
                            ' PhoneNo stores prefix and suffix as one number. For 5551234,
                            ' Int(555.1234) gives prefix 555 and Mod gives suffix 1234. For
                            ' 5550042 the suffix is 42, and the "0000" format shows it as 0042.
                            If objPhoneNo.PhoneNo <> Nothing Then txtPrefix1.Text = Int(objPhoneNo.PhoneNo / 10000) : txtSuffix1.Text = Format(objPhoneNo.PhoneNo Mod 10000, "0000")
                            If objPhoneNo.Extension <> Nothing Then txtExt1.Text = objPhoneNo.Extension
                            txtMemo1.Text = objPhoneNo.Memo
                        End If
                        If objPhoneNo.SequenceNo = 2 Then
                            cboPhone2.Text = objPhoneNoType.Code
                            If objPhoneNo.AreaCode <> Nothing Then txtArea2.Text = objPhoneNo.AreaCode
                            If objPhoneNo.PhoneNo <> Nothing Then txtPrefix2.Text = Int(objPhoneNo.PhoneNo / 10000) : txtSuffix2.Text = Format(objPhoneNo.PhoneNo Mod 10000, "0000")
                            If objPhoneNo.Extension <> Nothing Then txtExt2.Text = objPhoneNo.Extension
                            txtMemo2.Text = objPhoneNo.Memo
                        End If
                        If objPhoneNo.SequenceNo = 3 Then
                            cboPhone3.Text = objPhoneNoType.Code
                            If objPhoneNo.AreaCode <> Nothing Then txtArea3.Text = objPhoneNo.AreaCode
                            If objPhoneNo.PhoneNo <> Nothing Then txtPrefix3.Text = Int(objPhoneNo.PhoneNo / 10000) : txtSuffix3.Text = Format(objPhoneNo.PhoneNo Mod 10000, "0000")
                            If objPhoneNo.Extension <> Nothing Then txtExt3.Text = objPhoneNo.Extension
                            txtMemo3.Text = objPhoneNo.Memo
                        End If
                        If objPhoneNo.SequenceNo = 4 Then
                            cboPhone4.Text = objPhoneNoType.Code
                            If objPhoneNo.AreaCode <> Nothing Then txtArea4.Text = objPhoneNo.AreaCode
                            If objPhoneNo.PhoneNo <> Nothing Then txtPrefix4.Text = Int(objPhoneNo.PhoneNo / 10000) : txtSuffix4.Text = Format(objPhoneNo.PhoneNo Mod 10000, "0000")
                            If objPhoneNo.Extension <> Nothing Then txtExt4.Text = objPhoneNo.Extension
                            txtMemo4.Text = objPhoneNo.Memo
                        End If
                    Next
                Next
            End With

            ' Clear All Roles
            mobjProviderDataSet = HeroApplication.Provider
            mobjReferingDataSet = Nothing
            If (mobjDataSet.Roles.Count <> 0) Then DataSetSub(mobjDataSet.Roles(0))
            If (mobjDataSet.Roles.Count > 1) Then DataSetSub(mobjDataSet.Roles(1))
            DisplayProvider(mobjProviderDataSet, False)
            ' Passing Nothing clears the label, so a patient without a REF role shows an empty
            ' referring label.
            DisplayProvider(mobjReferingDataSet, True)
        End Set
    End Property
    ''' <summary>
    ''' Converts one patient Role row into a new standalone ProviderDataSet with one provider, role,
    ''' role ID, role type, role site and name. It stores the result as the referring or the main
    ''' provider, depending on the role type code.
    ''' </summary>
    Private Sub DataSetSub(ByVal objFindRole As CdsDataSet.Role)
        Dim objProviderDataSet As New ProviderDataSet
        Dim objProvider As ProviderDataSet.Provider
        Dim objRole As ProviderDataSet.Role
        Dim objRoleID As ProviderDataSet.RoleID
        Dim objRoleType As ProviderDataSet.RoleType
        Dim objRoleSite As ProviderDataSet.RoleSite
        Dim objName As ProviderDataSet.Name

        ' Constraints are off so rows can be added and linked before their required columns are
        ' filled.
        objProviderDataSet.EnforceConstraints = False
        objProvider = objProviderDataSet.Providers.NewProvider
        objProviderDataSet.Providers.AddProvider(objProvider)
        objRole = objProviderDataSet.Roles.NewRole
        objRole.SetParentRow(objProvider)
        objProviderDataSet.Roles.AddRole(objRole)
        objRoleID = objProviderDataSet.RoleIDs.NewRoleID
        objRoleID.SetParentRow(objRole)
        objProviderDataSet.RoleIDs.AddRoleID(objRoleID)
        ' Roles relation 0 gives RoleID rows; the last one's identifier and sub-identifier win,
        ' and with none the role ID stays unfilled.
        For Each objFindRoleID As CdsDataSet.RoleID In objFindRole.GetChildRows(mobjDataSet.Roles.ChildRelations(0))
            objRoleID.Identifier = objFindRoleID.Identifier
            objRoleID.SubIdentifier = objFindRoleID.SubIdentifier
        Next
        objRoleType = objProviderDataSet.RoleTypes.NewRoleType
        objRoleType.SetParentRow(objRole)
        objProviderDataSet.RoleTypes.AddRoleType(objRoleType)
        objRoleSite = objProviderDataSet.RoleSites.NewRoleSite
        objRoleSite.SetParentRow(objRole)
        objProviderDataSet.RoleSites.AddRoleSite(objRoleSite)
        ' The site namespace comes from this machine's SiteNo registry value, not from the patient
        ' data.
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
            objRoleSite._NameSpace = objKey.GetValue("SiteNo")
        End Using
        ' Roles relation 1 gives the role type. REF makes this the referring provider and any
        ' other code makes it the main one. If the role has no type row, the dataset built here is
        ' not stored anywhere.
        For Each objFindRoleType As CdsDataSet.RoleType In objFindRole.GetChildRows(mobjDataSet.Roles.ChildRelations(1))
            objRoleType.Code = objFindRoleType.Code
            If objRoleType.Code = "REF" Then
                mobjReferingDataSet = objProviderDataSet
            Else
                mobjProviderDataSet = objProviderDataSet
            End If
        Next
        objName = objProviderDataSet.Names.NewName
        objName.SetParentRow(objProvider)
        objProviderDataSet.Names.AddName(objName)
        ' The name starts as empty strings so DisplayProvider still gets text when the role has no
        ' RoleName row (relation 2); otherwise the last RoleName wins.
        objName.LastName = ""
        objName.FirstName = ""
        For Each objRoleName As CdsDataSet.RoleName In objFindRole.GetChildRows(mobjDataSet.Roles.ChildRelations(2))
            objName.LastName = objRoleName.LastName
            objName.FirstName = objRoleName.FirstName
        Next
    End Sub
    ''' <summary>
    ''' Builds the label as "Last, First - identifier" and adds " - type code" only for the main
    ''' provider. For example, Doe, Ann, ID 123 and code ABC give "Doe, Ann - 123 - ABC". Names are
    ''' assigned, so the last name row wins, while every RoleID is appended.
    ''' </summary>
    Private Sub DisplayProvider(ByRef objDataSet As ProviderDataSet, ByVal blnRefering As Boolean)
        Dim strName As String

        ' A Nothing dataset leaves strName unset, which blanks whichever label is chosen below.
        If IsNothing(objDataSet) = False Then
            For Each objName As ProviderDataSet.Name In objDataSet.Names
                strName = objName.LastName & ", " & objName.FirstName
            Next
            For Each objRoleID As ProviderDataSet.RoleID In objDataSet.RoleIDs
                strName &= " - " & objRoleID.Identifier
            Next
            If blnRefering = False Then
                For Each objRoleType As ProviderDataSet.RoleType In objDataSet.RoleTypes
                    strName &= " - " & objRoleType.Code
                Next
            End If
        End If

        If blnRefering = False Then
            lblProvider.Text = strName
        Else
            lblRefering.Text = strName
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick a patient list code through a wildcard lookup. It then passes the
    ''' patient's LocalGuid identifier from the parent form's dataset, together with the chosen
    ''' code, to Patients.WritePatientSub.
    ''' </summary>
    Private Sub ListInsert()
        Dim objLookUpInfo As New HeroControl.LookUpInfo
        Dim objLookUp As _Interface.ILookUp
        Dim objDataSet As CdsDataSet
        Dim strGUID As String

        objLookUpInfo.Name = "Patient List"
        objLookUpInfo.Wild = True
        objLookUpInfo.DataSet = 10
        objLookUpInfo.CodeTable = "PATIENTLIST"
        objLookUp = New LookUpCode
        CType(objLookUp, LookUpCode).Wild = True
        objLookUp.LookUpInfo = objLookUpInfo
        With CType(objLookUp, Form)
            ' Len returns a non-zero length when a code was chosen, and that converts to True. An
            ' OK with an empty code does nothing.
            If .ShowDialog(Me) = DialogResult.OK AndAlso Len(objLookUp.Code) Then
                objDataSet = FormData.DataSet
                ' PatientIDs relation 1 is the ID type, as in the DataSet setter; if several
                ' LocalGuid IDs exist, the last one is used.
                With objDataSet.PatientIDs.ChildRelations(1)
                    For Each objPatientID As CdsDataSet.PatientID In objDataSet.PatientIDs
                        For Each objPatientIDType As CdsDataSet.PatientIDType In objPatientID.GetChildRows(objDataSet.PatientIDs.ChildRelations(1))
                            If objPatientIDType.Code = "LocalGuid" Then strGUID = objPatientID.Identifier
                        Next
                    Next
                End With
                Patients.WritePatientSub(strGUID, objLookUp.Code, ParentForm, False)
            End If
            ' The lookup form is disposed whether or not the user confirmed.
            .Dispose()
        End With
    End Sub
    ''' <summary>
    ''' Opens the membership dialog with the health number as the user name plus the email address,
    ''' then disposes it after it closes.
    ''' </summary>
    Private Sub Membership()
        With New Membership
            .UserName = txtHealthNo.Text
            .EMail = txtEmail.Text
            .ShowDialog(Me)
            .Dispose()
        End With
    End Sub
    ''' <summary>
    ''' Opens the provider finder. In referring mode it is limited to providers and starts empty;
    ''' otherwise it allows wildcards and starts with the current dataset. On OK the caller's
    ''' variable is replaced through ByRef and the label is redrawn; on cancel it is left unchanged.
    ''' </summary>
    Private Sub ProviderSub(ByRef objDataSet As ProviderDataSet, ByVal blnRefering As Boolean)
        Dim objFindProvider As New FindProvider

        With objFindProvider
            If blnRefering Then
                .ProviderOnly = True
                .Refering = True
            Else
                .Wild = True
                .Referred = True
                CType(objFindProvider, _Interface.IData).DataSet = objDataSet
            End If
            If .ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                objDataSet = CType(objFindProvider, _Interface.IData).DataSet
                DisplayProvider(objDataSet, blnRefering)
            End If
            .Dispose()
        End With
    End Sub
#End Region

    Private Sub _Interface_Clear() Implements _Interface.IData.Clear
    End Sub

    Private Property _Interface_DataSet() As System.Data.DataSet Implements _Interface.IData.DataSet
        Get
        End Get
        Set(ByVal Value As System.Data.DataSet)
            ' The parent form must implement IData. Its dataset becomes mobjDataSet, and assigning
            ' the private DataSet property then refreshes every field; the value passed in here is
            ' not used.
            mobjDataSet = CType(ParentForm, _Interface.IData).DataSet
            DataSet = Nothing
        End Set
    End Property
End Class
