' Loads an invoice held in mobjDataSet into the form's controls and into several small working
' data sets, and defines the invoice line grid. The write-only DataSet property first applies
' defaults, many read from the per-user registry key, and then overwrites them with whatever rows
' the invoice data set contains. Patient, payor, insurer, provider, referring provider and
' facility are each copied into a freshly built data set of their own type. These data sets are
' held in module fields and passed to the matching Display routine. DataSetSub does that copy for
' a provider role and routes the result to the provider or referring field by its role type code.
' ctlGrid_BuildLayout fixes the column positions that the grid's lookups refer to.
Partial Public Class Invoice
    Inherits System.Windows.Forms.UserControl
    Implements HeroClass._Interface.IData
    Implements HeroClass._Interface.IDefault
    Implements HeroClass._Interface.IPatient


#Region "Data Members"


#End Region

    ''' <summary>
    ''' Rebuilds the whole form from mobjDataSet, which must already hold the invoice rows when this
    ''' runs. Each section follows the same order: clear or set a default, let rows from the invoice
    ''' overwrite it, then call the section's Display routine. Where a table has several rows, the
    ''' loop keeps the values of the last one.
    ''' </summary>
    Private WriteOnly Property DataSet() As System.Data.DataSet
        Set(ByVal Value As System.Data.DataSet)
            Dim bolNewInvoice As Boolean = True
            Dim objInvoice As HeroClass.InvoiceDataSet.Invoice
            Dim objInvoiceNo As HeroClass.InvoiceDataSet.InvoiceNo
            Dim strVersion As String

            Me.ReReplicate = False

            ' Starts from the application-wide provider. A non-REF role on the invoice later
            ' replaces it in DataSetSub.
            mobjProviderDataSet = HeroApplication.Provider
            ' Registry defaults are looked up by control Name, so renaming a control orphans its
            ' saved value. A value counts only when it is present and non-empty; otherwise the
            ' hard-coded default is used.
            Dim objKey As Microsoft.Win32.RegistryKey = Me.RegistryKeyDefault

            If objKey.GetValue(dtpDate.Name) IsNot Nothing AndAlso Len(CType(objKey.GetValue(dtpDate.Name), String)) <> 0 Then
                ' .Date drops any time part of the stored value.
                dtpDate.Value = CDate(objKey.GetValue(dtpDate.Name)).Date
            Else
                dtpDate.Value = Today()
            End If

            ' These are reset before the loop so values from an earlier load do not remain when
            ' mobjDataSet has no Invoices row.
            dtpAdmitDate.Value = #12/30/1899#
            btnManualReview.Pushed = False

            btnHold.Pushed = False

            tpeNotes.Data = ""

            ' With an Invoices row, its values replace the defaults above; with none, the registry
            ' or today date and the resets stay. strVersion takes the row's Version, which is
            ' later stamped onto copied HealthNo IDs.
            For Each objInvoice In mobjDataSet.Invoices
                bolNewInvoice = False
                dtpDate.Value = objInvoice.InvoiceDate
                dtpAdmitDate.Value = objInvoice.AdmitDate
                btnManualReview.Pushed = objInvoice.ManualReview
                btnHold.Pushed = objInvoice.Hold
                tpeNotes.Data = objInvoice.Notes
                strVersion = objInvoice.Version
            Next objInvoice

            ' Cleared first so an invoice without InvoiceNos rows shows a blank number; with
            ' several rows, the last SiteInvoiceNo is shown.
            lblInvoiceNo.Text = vbNullString
            For Each objInvoiceNo In mobjDataSet.InvoiceNos
                lblInvoiceNo.Text = objInvoiceNo.SiteInvoiceNo
            Next objInvoiceNo

            ' CType converts the stored string to Boolean, so the registry holds text such as True
            ' or False. A missing or empty value means checked.
            If objKey.GetValue(chkCloseAppointment.Name) IsNot Nothing AndAlso Len(CType(objKey.GetValue(chkCloseAppointment.Name), String)) <> 0 Then
                chkCloseAppointment.Checked = CType(objKey.GetValue(chkCloseAppointment.Name), Boolean)
            Else
                chkCloseAppointment.Checked = True
            End If

            If objKey.GetValue(chkPstGst.Name) IsNot Nothing AndAlso Len(CType(objKey.GetValue(chkPstGst.Name), String)) <> 0 Then
                chkPstGst.Checked = CType(objKey.GetValue(chkPstGst.Name), Boolean)
            Else
                chkPstGst.Checked = True
            End If

            ' Reset so a patient from an earlier load is not carried over when the invoice has no
            ' Patients row.
            mobjPatientDataSet = Nothing
            If mobjDataSet.Patients.Count <> 0 Then
                Dim x, x1, x2 As Integer
                Dim objDataRow(), objDataRow1(), objDataRow2() As System.Data.DataRow
                Dim objDataRelation, objDataRelation1, objDataRelation2 As System.Data.DataRelation
                Dim objPatient As HeroClass.InvoiceDataSet.Patient
                Dim objPatientID As HeroClass.InvoiceDataSet.PatientID
                Dim objPatientIDType As HeroClass.InvoiceDataSet.PatientIDType
                Dim objName As HeroClass.InvoiceDataSet.PatientName
                Dim objBirthDate As HeroClass.InvoiceDataSet.PatientSite

                Dim objPatientDBName As HeroClass.PatientsDataSet.Name
                Dim objPatientDBPatient As HeroClass.PatientsDataSet.Patient
                Dim objPatientDBPatientID As HeroClass.PatientsDataSet.PatientID
                Dim objPatientDBPatientIDSite As HeroClass.PatientsDataSet.PatientIDSite
                Dim objPatientDBPatientIDType As HeroClass.PatientsDataSet.PatientIDType
                Dim objPatientDBHealthNoID As HeroClass.PatientsDataSet.PatientID
                Dim objPatientDBHealthNoIDType As HeroClass.PatientsDataSet.PatientIDType

                ' Constraint checking is off on the copy so rows can be added and linked before
                ' their columns, such as Code and Universe below, are filled in.
                mobjPatientDataSet = New HeroClass.PatientsDataSet
                mobjPatientDataSet.EnforceConstraints = False


                ' The copy holds one Patient, one ID row typed LocalGuid with a site whose
                ' Universe is SITENO, optional HealthNo IDs and one Name. Only the first invoice
                ' patient, Item(0), is read.
                objPatientDBPatient = mobjPatientDataSet.Patients.NewPatient
                mobjPatientDataSet.Patients.AddPatient(objPatientDBPatient)

                objPatient = mobjDataSet.Patients.Item(0)

                objPatientDBPatient.BirthDate = objPatient.BirthDate

                objPatientDBPatientID = mobjPatientDataSet.PatientIDs.NewPatientID
                objPatientDBPatientID.SetParentRow(objPatientDBPatient)
                mobjPatientDataSet.PatientIDs.AddPatientID(objPatientDBPatientID)

                objPatientDBPatientIDType = mobjPatientDataSet.PatientIDTypes.NewPatientIDType
                objPatientDBPatientIDType.SetParentRow(objPatientDBPatientID)
                mobjPatientDataSet.PatientIDTypes.AddPatientIDType(objPatientDBPatientIDType)
                objPatientDBPatientIDType.Code = "LocalGuid"

                objPatientDBPatientIDSite = mobjPatientDataSet.PatientIDSites.NewPatientIDSite
                objPatientDBPatientIDSite.SetParentRow(objPatientDBPatientID)
                mobjPatientDataSet.PatientIDSites.AddPatientIDSite(objPatientDBPatientIDSite)
                objPatientDBPatientIDSite.Universe = "SITENO"

                ' Relations are chosen by position. The casts below show that Patients index 0
                ' leads to PatientID rows, and PatientIDs index 1 leads to PatientIDType rows and
                ' index 2 to PatientSite rows. Reordering relations in InvoiceDataSet would break
                ' these casts.
                objDataRelation = mobjDataSet.Patients.ChildRelations(0)
                objDataRelation1 = mobjDataSet.PatientIDs.ChildRelations(1)
                objDataRelation2 = mobjDataSet.PatientIDs.ChildRelations(2)
                objDataRow = objPatient.GetChildRows(objDataRelation)
                For x = 0 To objDataRow.Length - 1
                    objPatientID = objDataRow(x)
                    objDataRow1 = objPatientID.GetChildRows(objDataRelation1)
                    For x1 = 0 To objDataRow1.Length - 1
                        objPatientIDType = objDataRow1(x1)
                        ' A LocalGuid ID fills the pre-built ID row rather than adding a new one.
                        ' With several LocalGuid IDs, only the last identifier and the last site's
                        ' _NameSpace remain.
                        If objPatientIDType.Code = "LocalGuid" Then
                            objPatientDBPatientID.Identifier = objPatientID.Identifier
                            objDataRow2 = objPatientID.GetChildRows(objDataRelation2)
                            For x2 = 0 To objDataRow2.Length - 1
                                objBirthDate = objDataRow2(x2)
                                objPatientDBPatientIDSite._NameSpace = objBirthDate._NameSpace
                            Next x2
                        End If
                        ' Each HealthNo ID gets its own new ID row under the patient, so two
                        ' HealthNo rows in the invoice give two copies. Their Version comes from
                        ' the invoice row read earlier.
                        If objPatientIDType.Code = "HealthNo" Then
                            objPatientDBHealthNoID = mobjPatientDataSet.PatientIDs.NewPatientID
                            objPatientDBHealthNoID.SetParentRow(objPatientDBPatient)
                            mobjPatientDataSet.PatientIDs.AddPatientID(objPatientDBHealthNoID)

                            objPatientDBHealthNoIDType = mobjPatientDataSet.PatientIDTypes.NewPatientIDType
                            objPatientDBHealthNoIDType.SetParentRow(objPatientDBHealthNoID)
                            mobjPatientDataSet.PatientIDTypes.AddPatientIDType(objPatientDBHealthNoIDType)
                            objPatientDBHealthNoIDType.Code = "HealthNo"

                            objPatientDBHealthNoID.Identifier = objPatientID.Identifier
                            objPatientDBHealthNoID.Version = strVersion
                        End If
                    Next x1
                Next x

                ' One Name row is made up front. If the invoice patient has no name rows,
                ' FirstName and LastName stay unset; with several rows, the last wins.
                objPatientDBName = mobjPatientDataSet.Names.NewName
                objPatientDBName.SetParentRow(objPatientDBPatient)
                mobjPatientDataSet.Names.AddName(objPatientDBName)

                objDataRelation = mobjDataSet.Patients.ChildRelations(1)
                objDataRow = objPatient.GetChildRows(objDataRelation)
                For x = 0 To objDataRow.Length - 1
                    objName = objDataRow(x)
                    objPatientDBName.FirstName = objName.FirstName
                    objPatientDBName.LastName = objName.LastName
                Next x

            End If

            ' Displays the patient copy just built, which is Nothing when the invoice has no
            ' patient.
            Me.DisplayPatient()
            objKey.Close()
            objKey = Me.RegistryKeyDefault

            ' The referring provider defaults to the one stored in the registry as three
            ' pipe-separated parts: identifier, last name, first name. For example, id1|Last|First
            ' gives strGuid id1, then strData Last|First, then strLastName Last and strFirstName
            ' First. Text after the second pipe is kept whole as the first name.
            mobjReferingDataSet = Nothing
            If objKey.GetValue(cmdRefering.Name) IsNot Nothing AndAlso Len(CType(objKey.GetValue(cmdRefering.Name), String)) <> 0 Then
                Dim iSepPos As Integer
                Dim strData As String
                Dim strGuid As String
                Dim strFirstName As String
                Dim strLastName As String

                strData = CType(objKey.GetValue(cmdRefering.Name), String)
                iSepPos = InStr(strData, "|")
                strGuid = Mid(strData, 1, iSepPos - 1)
                strData = Mid(strData, iSepPos + 1)
                iSepPos = InStr(strData, "|")
                strLastName = Mid(strData, 1, iSepPos - 1)
                strFirstName = Mid(strData, iSepPos + 1)

                ' Builds a minimal ProviderDataSet shaped like DataSetSub's output. It holds a
                ' Provider, one Role with a RoleSite, a RoleID and RoleType REF, and a Name under
                ' the Provider. No Suffix rows are added here.
                mobjReferingDataSet = New HeroClass.ProviderDataSet
                mobjReferingDataSet.EnforceConstraints = False


                Dim objProvider As HeroClass.ProviderDataSet.Provider
                Dim objName As HeroClass.ProviderDataSet.Name
                Dim objRole As HeroClass.ProviderDataSet.Role
                Dim objRoleID As HeroClass.ProviderDataSet.RoleID
                Dim objRoleSite As HeroClass.ProviderDataSet.RoleSite
                Dim objRoleType As HeroClass.ProviderDataSet.RoleType

                objProvider = mobjReferingDataSet.Providers.NewProvider
                mobjReferingDataSet.Providers.AddProvider(objProvider)

                objRole = mobjReferingDataSet.Roles.NewRole
                objRole.SetParentRow(objProvider)
                mobjReferingDataSet.Roles.AddRole(objRole)

                'Site
                objRoleSite = mobjReferingDataSet.RoleSites.NewRoleSite
                objRoleSite.SetParentRow(objRole)
                mobjReferingDataSet.RoleSites.AddRoleSite(objRoleSite)
                ' The site namespace is read from the SiteNo value under the local-machine key,
                ' and the Using block closes that key after the read.
                Using objSiteKey As Microsoft.Win32.RegistryKey = Me.RegistryKeyLocalMachine
                    objRoleSite._NameSpace = objSiteKey.GetValue("SiteNo")
                End Using

                'This
                objRoleID = mobjReferingDataSet.RoleIDs.NewRoleID
                objRoleID.SetParentRow(objRole)
                mobjReferingDataSet.RoleIDs.AddRoleID(objRoleID)
                objRoleID.Identifier = strGuid
                objRoleID.SubIdentifier = ""

                'RoleType
                objRoleType = mobjReferingDataSet.RoleTypes.NewRoleType
                objRoleType.SetParentRow(objRole)
                mobjReferingDataSet.RoleTypes.AddRoleType(objRoleType)
                objRoleType.Code = "REF"

                'Names
                objName = mobjReferingDataSet.Names.NewName
                objName.SetParentRow(objProvider)
                mobjReferingDataSet.Names.AddName(objName)
                objName.LastName = strLastName
                objName.FirstName = strFirstName

            End If

            ' Only the first two invoice roles are read. DataSetSub stores each one into
            ' mobjProviderDataSet or mobjReferingDataSet by its type code, so invoice roles
            ' replace the application provider and the registry referring provider set above.
            If mobjDataSet.Roles.Count <> 0 Then
                DataSetSub(mobjDataSet.Roles.Item(0))
            End If
            If mobjDataSet.Roles.Count > 1 Then
                DataSetSub(mobjDataSet.Roles.Item(1))
            End If
            ' Both are displayed after the roles are applied, and the referring one is passed with
            ' True. mobjReferingDataSet is still Nothing here when neither the registry nor an
            ' invoice REF role supplied one.
            DisplayProvider(mobjProviderDataSet, False)
            DisplayProvider(mobjReferingDataSet, True)
            objKey.Close()
            objKey = Me.RegistryKeyDefault

            ' The registry facility is stored as code|description. For example, F1|Main gives Code
            ' F1 and Description Main, and the code table is fixed to ONMOHFACILITY.
            If objKey.GetValue(cmdFacility.Name) IsNot Nothing AndAlso Len(CType(objKey.GetValue(cmdFacility.Name), String)) <> 0 Then
                Dim iSepPos As Integer
                Dim strData As String

                Dim objCode As HeroClass.CodeDataSet.Code

                mobjFacilityDataSet = New HeroClass.CodeDataSet
                mobjFacilityDataSet.EnforceConstraints = False

                objCode = mobjFacilityDataSet.Codes.NewCode
                mobjFacilityDataSet.Codes.AddCode(objCode)
                strData = CType(objKey.GetValue(cmdFacility.Name), String)
                iSepPos = InStr(strData, "|")
                objCode.Code = Mid(strData, 1, iSepPos - 1)
                objCode.Description = Mid(strData, iSepPos + 1)
                objCode.CodeTable = "ONMOHFACILITY"

            Else
                mobjFacilityDataSet = Nothing
            End If

            Dim objFacility As HeroClass.InvoiceDataSet.Facility
            ' Each invoice Facilities row replaces mobjFacilityDataSet with a new one-code data
            ' set. The invoice facility therefore overrides the registry one and the last row
            ' wins. With no rows, the registry choice or Nothing stays.
            For Each objFacility In mobjDataSet.Facilities
                Dim objCode As HeroClass.CodeDataSet.Code

                mobjFacilityDataSet = New HeroClass.CodeDataSet
                mobjFacilityDataSet.EnforceConstraints = False

                objCode = mobjFacilityDataSet.Codes.NewCode
                mobjFacilityDataSet.Codes.AddCode(objCode)
                objCode.Code = objFacility.Code
                objCode.Description = objFacility.Description
                objCode.CodeTable = objFacility.CodeTable

            Next objFacility
            Me.DisplayFacility()

            Dim objType As HeroClass.InvoiceDataSet.Type
            ' Registry text selects the type by its text; without it the first item is chosen,
            ' which needs cboType to hold at least one item. An invoice Types row then overrides
            ' either choice.
            If objKey.GetValue(cboType.Name) IsNot Nothing AndAlso Len(CType(objKey.GetValue(cboType.Name), String)) <> 0 Then
                cboType.Text = objKey.GetValue(cboType.Name)
            Else
                cboType.SelectedIndex = 0
            End If
            ' The key is closed here because nothing after this point reads it.
            objKey.Close()
            For Each objType In mobjDataSet.Types
                cboType.Text = objType.Code
            Next objType

            Me.DisplayStatus(mobjDataSet)

            ' Cleared first; DisplayPatientPayor runs only when the invoice has a PatientPayors
            ' row.
            lblPayor.Text = vbNullString

            mobjPatientPayorDataSet = Nothing
            If mobjDataSet.PatientPayors.Count <> 0 Then
                Dim x, x1, x2 As Integer
                Dim objDataRow(), objDataRow1(), objDataRow2() As System.Data.DataRow
                Dim objDataRelation, objDataRelation1, objDataRelation2 As System.Data.DataRelation

                Dim objPatientPayor As HeroClass.InvoiceDataSet.PatientPayor
                Dim objPatientPayorID As HeroClass.InvoiceDataSet.PatientPayorID
                Dim objPatientPayorIDType As HeroClass.InvoiceDataSet.PatientPayorIDType
                Dim objPatientPayorName As HeroClass.InvoiceDataSet.PatientPayorName
                Dim objPatientPayorSite As HeroClass.InvoiceDataSet.PatientPayorSite

                Dim objPatientDBName As HeroClass.PatientsDataSet.Name
                Dim objPatientDBPatient As HeroClass.PatientsDataSet.Patient
                Dim objPatientDBPatientID As HeroClass.PatientsDataSet.PatientID
                Dim objPatientDBPatientIDSite As HeroClass.PatientsDataSet.PatientIDSite
                Dim objPatientDBPatientIDType As HeroClass.PatientsDataSet.PatientIDType

                ' Mirrors the patient copy above using the PatientPayor tables. It takes only the
                ' first payor row and copies no HealthNo IDs.
                mobjPatientPayorDataSet = New HeroClass.PatientsDataSet
                mobjPatientPayorDataSet.EnforceConstraints = False


                objPatientDBPatient = mobjPatientPayorDataSet.Patients.NewPatient
                mobjPatientPayorDataSet.Patients.AddPatient(objPatientDBPatient)

                objPatientPayor = mobjDataSet.PatientPayors.Item(0)

                objPatientDBPatient.BirthDate = objPatientPayor.BirthDate

                objPatientDBPatientID = mobjPatientPayorDataSet.PatientIDs.NewPatientID
                objPatientDBPatientID.SetParentRow(objPatientDBPatient)
                mobjPatientPayorDataSet.PatientIDs.AddPatientID(objPatientDBPatientID)

                objPatientDBPatientIDType = mobjPatientPayorDataSet.PatientIDTypes.NewPatientIDType
                objPatientDBPatientIDType.SetParentRow(objPatientDBPatientID)
                mobjPatientPayorDataSet.PatientIDTypes.AddPatientIDType(objPatientDBPatientIDType)
                objPatientDBPatientIDType.Code = "LocalGuid"

                objPatientDBPatientIDSite = mobjPatientPayorDataSet.PatientIDSites.NewPatientIDSite
                objPatientDBPatientIDSite.SetParentRow(objPatientDBPatientID)
                mobjPatientPayorDataSet.PatientIDSites.AddPatientIDSite(objPatientDBPatientIDSite)
                objPatientDBPatientIDSite.Universe = "SITENO"

                ' Uses the same positional relation scheme as for patients. PatientPayors index 0
                ' leads to ID rows and index 1 to names; PatientPayorIDs index 1 leads to types
                ' and index 2 to sites.
                objDataRelation = mobjDataSet.PatientPayors.ChildRelations(0)
                objDataRelation1 = mobjDataSet.PatientPayorIDs.ChildRelations(1)
                objDataRelation2 = mobjDataSet.PatientPayorIDs.ChildRelations(2)
                objDataRow = objPatientPayor.GetChildRows(objDataRelation)
                For x = 0 To objDataRow.Length - 1
                    objPatientPayorID = objDataRow(x)
                    objDataRow1 = objPatientPayorID.GetChildRows(objDataRelation1)
                    For x1 = 0 To objDataRow1.Length - 1
                        objPatientPayorIDType = objDataRow1(x1)
                        If objPatientPayorIDType.Code = "LocalGuid" Then
                            objPatientDBPatientID.Identifier = objPatientPayorID.Identifier
                            objDataRow2 = objPatientPayorID.GetChildRows(objDataRelation2)
                            For x2 = 0 To objDataRow2.Length - 1
                                objPatientPayorSite = objDataRow2(x2)
                                objPatientDBPatientIDSite._NameSpace = objPatientPayorSite._NameSpace
                            Next x2
                        End If
                    Next x1
                Next x

                objPatientDBName = mobjPatientPayorDataSet.Names.NewName
                objPatientDBName.SetParentRow(objPatientDBPatient)
                mobjPatientPayorDataSet.Names.AddName(objPatientDBName)

                objDataRelation = mobjDataSet.PatientPayors.ChildRelations(1)
                objDataRow = objPatientPayor.GetChildRows(objDataRelation)
                For x = 0 To objDataRow.Length - 1
                    objPatientPayorName = objDataRow(x)
                    objPatientDBName.FirstName = objPatientPayorName.FirstName
                    objPatientDBName.LastName = objPatientPayorName.LastName
                Next x

                ' Runs only inside this branch. With no payor, neither the copy nor the display
                ' happens and mobjPatientPayorDataSet stays Nothing.
                Me.DisplayPatientPayor()

            End If

            mobjInsurerDataSet = Nothing
            If mobjDataSet.Insurers.Count <> 0 Then
                Dim x, x1 As Integer
                Dim objDataRow() As System.Data.DataRow
                Dim objDataRelation As System.Data.DataRelation

                Dim objInsurer As HeroClass.InvoiceDataSet.Insurer
                Dim objInsurerID As HeroClass.InvoiceDataSet.InsurerID
                Dim objInsurerName As HeroClass.InvoiceDataSet.InsurerName

                Dim objInsurerDBName As HeroClass.InsurerDataSet.Name
                Dim objInsurerDBInsurer As HeroClass.InsurerDataSet.Insurer
                Dim objInsurerDBInsurerID As HeroClass.InsurerDataSet.InsurerID

                ' The insurer copy holds one Insurer, one InsurerID and one Name. Only the first
                ' invoice insurer is read, the last child ID and last name row win, and only
                ' LastName is copied.
                mobjInsurerDataSet = New HeroClass.InsurerDataSet
                mobjInsurerDataSet.EnforceConstraints = False

                objInsurerDBInsurer = mobjInsurerDataSet.Insurers.NewInsurer
                mobjInsurerDataSet.Insurers.AddInsurer(objInsurerDBInsurer)

                objInsurerDBInsurerID = mobjInsurerDataSet.InsurerIDs.NewInsurerID
                objInsurerDBInsurerID.SetParentRow(objInsurerDBInsurer)
                mobjInsurerDataSet.InsurerIDs.AddInsurerID(objInsurerDBInsurerID)

                ' As the casts show, Insurers index 0 leads to InsurerID rows and index 1 to
                ' InsurerName rows.
                objDataRelation = mobjDataSet.Insurers.ChildRelations(0)
                objInsurer = mobjDataSet.Insurers.Item(0)
                objDataRow = objInsurer.GetChildRows(objDataRelation)
                For x = 0 To objDataRow.Length - 1
                    objInsurerID = objDataRow(x)
                    objInsurerDBInsurerID.Identifier = objInsurerID.Identifier
                Next x

                objInsurerDBName = mobjInsurerDataSet.Names.NewName
                objInsurerDBName.SetParentRow(objInsurerDBInsurer)
                mobjInsurerDataSet.Names.AddName(objInsurerDBName)

                objDataRelation = mobjDataSet.Insurers.ChildRelations(1)
                objDataRow = objInsurer.GetChildRows(objDataRelation)
                For x1 = 0 To objDataRow.Length - 1
                    objInsurerName = objDataRow(x1)
                    objInsurerDBName.LastName = objInsurerName.LastName
                Next x1

                Me.DisplayInsurer()

            End If

            ' The grid receives the count of invoice item rows. DisplayTotal runs last, after
            ' every section and the grid have been loaded.
            ctlGrid.LoadData(mobjDataSet.InvoiceItems.Count)
            DisplayTotal()

        End Set
    End Property

    ''' <summary>
    ''' Copies one invoice Role and its child rows into a new standalone ProviderDataSet, shaped
    ''' like the referring-provider copy in the DataSet setter. The site namespace comes from the
    ''' local-machine SiteNo value, not from the invoice. The role's type code decides which module
    ''' field receives the copy.
    ''' </summary>
    Private Sub DataSetSub(ByVal objFindRole As HeroClass.InvoiceDataSet.Role)
        Dim objDataRelation1 As System.Data.DataRelation
        Dim objDataRelation2 As System.Data.DataRelation
        Dim objDataRelation3 As System.Data.DataRelation
        Dim objDataRelation4 As System.Data.DataRelation
        Dim objDataRowRoleID As HeroClass.InvoiceDataSet.RoleID
        Dim objDataRowRoleName As HeroClass.InvoiceDataSet.RoleName
        Dim objDataRowRoleSuffix As HeroClass.InvoiceDataSet.RoleSuffix
        Dim objDataRowRoleType As HeroClass.InvoiceDataSet.RoleType


        Dim objName As HeroClass.ProviderDataSet.Name
        Dim objProvider As HeroClass.ProviderDataSet.Provider
        Dim objProviderDataSet As HeroClass.ProviderDataSet

        objProviderDataSet = New HeroClass.ProviderDataSet
        objProviderDataSet.EnforceConstraints = False

        Dim objRole As HeroClass.ProviderDataSet.Role
        Dim objRoleID As HeroClass.ProviderDataSet.RoleID
        Dim objRoleSite As HeroClass.ProviderDataSet.RoleSite
        Dim objRoleSuffix As HeroClass.ProviderDataSet.Suffix
        Dim objRoleType As HeroClass.ProviderDataSet.RoleType

        objProvider = objProviderDataSet.Providers.NewProvider
        objProviderDataSet.Providers.AddProvider(objProvider)
        objRole = objProviderDataSet.Roles.NewRole
        objRole.SetParentRow(objProvider)
        objProviderDataSet.Roles.AddRole(objRole)

        objRoleSite = objProviderDataSet.RoleSites.NewRoleSite
        objRoleSite.SetParentRow(objRole)
        objProviderDataSet.RoleSites.AddRoleSite(objRoleSite)
        Using objSiteKey As Microsoft.Win32.RegistryKey = Me.RegistryKeyLocalMachine
            objRoleSite._NameSpace = objSiteKey.GetValue("SiteNo")
        End Using

        objRoleID = objProviderDataSet.RoleIDs.NewRoleID
        objRoleID.SetParentRow(objRole)
        objProviderDataSet.RoleIDs.AddRoleID(objRoleID)

        ' Roles relations are used by position: index 0 RoleID, 1 RoleType, 2 RoleSuffix, 3
        ' RoleName, as the loop variable types show. A single RoleID row is filled from the
        ' children, so with several the last identifier pair wins.
        objDataRelation1 = mobjDataSet.Roles.ChildRelations(0)
        For Each objDataRowRoleID In objFindRole.GetChildRows(objDataRelation1)
            objRoleID.Identifier = objDataRowRoleID.Identifier
            objRoleID.SubIdentifier = objDataRowRoleID.SubIdentifier
        Next objDataRowRoleID

        objRoleType = objProviderDataSet.RoleTypes.NewRoleType
        objRoleType.SetParentRow(objRole)
        objProviderDataSet.RoleTypes.AddRoleType(objRoleType)
        objDataRelation2 = mobjDataSet.Roles.ChildRelations(1)
        ' The assignment happens per type row. A REF code routes the copy to mobjReferingDataSet,
        ' and any other code routes it to mobjProviderDataSet. With no type rows, the copy goes to
        ' neither field and is dropped; with both a REF and another code, both fields receive the
        ' same copy.
        For Each objDataRowRoleType In objFindRole.GetChildRows(objDataRelation2)
            objRoleType.Code = objDataRowRoleType.Code
            If objRoleType.Code = "REF" Then
                mobjReferingDataSet = objProviderDataSet
            Else
                mobjProviderDataSet = objProviderDataSet
            End If
        Next objDataRowRoleType

        objDataRelation3 = mobjDataSet.Roles.ChildRelations(2)
        ' Unlike IDs and names, each suffix row produces its own Suffix row, so all suffixes are
        ' kept.
        For Each objDataRowRoleSuffix In objFindRole.GetChildRows(objDataRelation3)
            objRoleSuffix = objProviderDataSet.Suffices.NewSuffix
            objRoleSuffix.SetParentRow(objRole)
            objProviderDataSet.Suffices.AddSuffix(objRoleSuffix)
            objRoleSuffix.Code = objDataRowRoleSuffix.Code
            objRoleSuffix.Description = objDataRowRoleSuffix.Description
        Next objDataRowRoleSuffix

        objName = objProviderDataSet.Names.NewName
        objName.SetParentRow(objProvider)
        objProviderDataSet.Names.AddName(objName)
        objDataRelation4 = mobjDataSet.Roles.ChildRelations(3)
        ' Names start as empty strings so a role without name rows still has non-null names. With
        ' several name rows, the last wins.
        objName.LastName = ""
        objName.FirstName = ""
        For Each objDataRowRoleName In objFindRole.GetChildRows(objDataRelation4)
            objName.LastName = objDataRowRoleName.LastName
            objName.FirstName = objDataRowRoleName.FirstName
        Next objDataRowRoleName

    End Sub

    ''' <summary>
    ''' Column order fixes each column's index, and the lookups refer to those indexes. The order is
    ''' Date 0, Proc. 1, Procedure Description 2, S. 3, Suffix Description 4, Diag. 5, Diagnosis
    ''' Description 6, then # 7 and % 8. Inserting a column before Diagnosis Description would make
    ''' the lookups' ColumnCode and ColumnDescription point at the wrong columns.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout

        ' Each lookup is passed to both its code column and its description column, and a new
        ' LookUpInfo is created for the next pair.
        Dim objLookUp As New HeroControl.LookUpInfo

        objLookUp.Name = "Procedure"
        objLookUp.ColumnCode = 1
        objLookUp.ColumnSearch = 1
        objLookUp.ColumnDescription = 2
        objLookUp.CodeTable = "ONMOHMRI"
        objLookUp.DataSet = 11

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Date", Nothing, 0, HeroControl.GridAlignment.General, False, False, False, False, True, Nothing))

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Proc.", "Procedure", 35, 4, True, False, False, False, True, objLookUp))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Procedure Description", Nothing, 120, HeroControl.GridAlignment.General, False, True, False, True, False, objLookUp))

        objLookUp = New HeroControl.LookUpInfo
        objLookUp.ColumnCode = 3
        objLookUp.ColumnDescription = 4
        objLookUp.ColumnSearch = 3
        ' A fixed list instead of a code table: code,description pairs separated by pipes, giving
        ' A General, B Technical and C Professional.
        objLookUp.Data = "A,General|B,Technical|C,Professional"
        objLookUp.Name = "LookUp Suffix"
        objLookUp.Height = 130
        objLookUp.Width = 160
        objLookUp.WidthCode = 45

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "S.", "Suffix", 15, HeroControl.GridAlignment.General, False, False, False, True, True, objLookUp))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Suffix Description ", Nothing, 120, HeroControl.GridAlignment.General, False, True, False, True, False, objLookUp))

        objLookUp = New HeroControl.LookUpInfo
        objLookUp.Name = "Diagnosis"
        objLookUp.ColumnCode = 5
        objLookUp.ColumnSearch = 5
        objLookUp.ColumnDescription = 6
        objLookUp.CodeTable = "ONMOHICD09"

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Diag.", "Diagnosis", 35, 4, True, False, False, False, False, objLookUp))

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Diagnosis Description", Nothing, 120, HeroControl.GridAlignment.General, False, True, False, True, False, objLookUp))

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Integer, "#", "Quantity", 20, 2, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Percentage, "%", "Percentage", 25, HeroControl.GridAlignment.Center, False, True, False, False, False, Nothing))

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Money, "Unit", "Unit Price", 0, HeroControl.GridAlignment.General, False, True, True, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Money, "Bill", Nothing, 0, HeroControl.GridAlignment.General, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Money, "Pst", Nothing, 0, HeroControl.GridAlignment.General, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Money, "Gst", Nothing, 0, HeroControl.GridAlignment.General, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Money, "Adjust", Nothing, 0, HeroControl.GridAlignment.General, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Money, "Paid", Nothing, 0, HeroControl.GridAlignment.General, False, False, True, False, False, Nothing))

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Boolean, "R", "Reconcile", 0, HeroControl.GridAlignment.General, False, False, False, False, False, Nothing))

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Boolean, "C", "To CDS", 0, HeroControl.GridAlignment.General, False, True, False, False, False, Nothing))

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Pr.", "Process", 25, HeroControl.GridAlignment.General, False, True, True, False, False, Nothing))

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Process Description", Nothing, 120, HeroControl.GridAlignment.General, False, True, True, False, False, Nothing))

    End Sub

    ''' <summary>
    ''' The grid asks for its caption through a ByRef parameter, and the control's own Name is
    ''' returned.
    ''' </summary>
    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Me.Name
    End Sub

End Class
