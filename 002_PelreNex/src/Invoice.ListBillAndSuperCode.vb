' Adds routines to the Invoice user control for bulk bill generation from a patient list, filling
' the grid from a super code, computing a row's adjustment, choosing providers, and applying
' patient defaults that arrive from an asynchronous proxy call. ListBill treats the invoice loaded
' through IData_LoadDataSet as a template, makes a copy for each patient, replaces the patient
' identity in it, adds optional defaults and writes the copy. Registry values named after a
' control or column with a FromPatient suffix switch each default source on or off, in both
' ListBill and objProxyInvoke. Form-level data sets such as mobjDataSet, mobjProviderDataSet,
' mobjReferingDataSet and the payor sets are shared with the Display routines called here, so
' handlers replace them before calling those routines.
Option Strict Off
Option Explicit On 
Imports HeroClass
Imports HeroControl
Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Data
Imports System.Data.OleDb
Partial Public Class Invoice
    Inherits System.Windows.Forms.UserControl
    Implements _Interface.IData, _Interface.IDefault, _Interface.IPatient
    ''' <summary>
    ''' Generates one bill for each patient on a chosen list, using the invoice currently on the
    ''' form as a template. Nothing is written unless the template has an invoice row, a list code
    ''' is picked, and the user confirms. Each bill is built in a copy of the template, so
    ''' patient-specific defaults never build up in the template. The first failed write stops the
    ''' run.
    ''' </summary>
    Private Sub ListBill()
        Dim objDataSet As New InvoiceDataSet
        Dim objDataSetTemp As InvoiceDataSet
        Dim objPatientDataRelation As DataRelation
        Dim objPatientIDDataRelation As DataRelation
        Dim objPatientDataSet As PatientsDataSet
        Dim objPatient As PatientsDataSet.Patient
        Dim objPatientID As PatientsDataSet.PatientID
        Dim objPatientIDType As PatientsDataSet.PatientIDType
        Dim strPatientIdentifier As String
        Dim objPatientInvoice As InvoiceDataSet.Patient
        Dim objPatientAssignor As InvoiceDataSet.PatientAssignor
        Dim objPatientIdentification As InvoiceDataSet.PatientID
        Dim objPatientIDType2 As InvoiceDataSet.PatientIDType
        Dim objPatientSite As InvoiceDataSet.PatientSite
        Dim strVersion As String
        Dim strHealthNo As String
        Dim objInvoiceItem As InvoiceDataSet.InvoiceItem
        Dim objDataProcess As DataProcess
        Dim objPatientDataSet2 As PatientsDataSet
        Dim objPatient2 As PatientsDataSet.Patient
        Dim objPatientID2 As PatientsDataSet.PatientID
        Dim objPatientIDSite As PatientsDataSet.PatientIDSite
        Dim objDefaultPatientDataSet As DefaultPatientDataSet
        Dim objFacility As DefaultPatientDataSet.Facility
        Dim objNewFacility As InvoiceDataSet.Facility
        Dim objDefaultPatient As DefaultPatientDataSet.DefaultPatient
        Dim objNewRole As InvoiceDataSet.Role
        Dim objNewRoleID As InvoiceDataSet.RoleID
        Dim objNewRoleSite As InvoiceDataSet.RoleSite
        Dim objNewRoleType As InvoiceDataSet.RoleType
        Dim objDiagnosis As DefaultPatientDataSet.Diagnosis
        Dim objItemDiagnosisDataRelation As DataRelation
        Dim objNewItemDiagnosis As InvoiceDataSet.ItemDiagnosis

        ' Constraint checks are off, so the typed set does not check keys or relations while the
        ' patient rows below are deleted and rebuilt.
        objDataSet.EnforceConstraints = False
        IData_LoadDataSet(objDataSet)
        ' An empty Invoices table means no template has been saved yet, so the user is sent to
        ' edit one instead.
        If objDataSet.Invoices.Count = 0 Then
            MsgBox("Please edit the template bill and add information for auto-generated bills.", MsgBoxStyle.Exclamation, Me.ParentForm.Text)
        Else
            Dim objLookUpInfo As New LookUpInfo
            objLookUpInfo.Name = "Patient List"
            objLookUpInfo.Wild = True
            objLookUpInfo.DataSet = 10
            objLookUpInfo.CodeTable = "PATIENTLIST"
            Dim objLookUp As _Interface.ILookUp = New LookUpCode
            CType(objLookUp, LookUpCode).Wild = True
            objLookUp.LookUpInfo = objLookUpInfo
            ' Len returns the length of the chosen code and Option Strict Off lets it act as a
            ' condition, so an empty code counts as False and nothing happens.
            If CType(objLookUp, Form).ShowDialog(Me) = DialogResult.OK AndAlso Len(objLookUp.Code) Then
                If MsgBoxResult.Yes = MsgBox("About to auto-generate bills for patients from list [" & objLookUp.Code & "].  Proceed?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo _
                      Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, Me.ParentForm.Text) Then
                    ' DoEvents lets the confirmation box close and the form repaint before the
                    ' long loop starts and the wait cursor appears.
                    System.Windows.Forms.Application.DoEvents()
                    HeroApplication.WaitCursor(True)
                    ' Reads every patient on the chosen list, with their identifiers and
                    ' identifier types, in one call.
                    objPatientDataSet = Utility.ReadExecute(0, 1001, Patients.Datas("List", "", False, objLookUp.Code, False), 1001, HeroApplication.NotifyActions.Read, Me.ParentForm.Text, "")
                    ' Relations are taken by position in ChildRelations, so each one depends on
                    ' the order the typed data set defines them. Reordering that schema would
                    ' silently change which child rows are walked here and in the other
                    ' ChildRelations(n) calls below.
                    objPatientDataRelation = objPatientDataSet.Patients.ChildRelations(0)
                    objPatientIDDataRelation = objPatientDataSet.PatientIDs.ChildRelations(0)
                    For Each objPatient In objPatientDataSet.Patients
                        ' Version and health number are reset for each patient, so a patient
                        ' without a HealthNo identifier gets empty values rather than the previous
                        ' patient's.
                        strVersion = ""
                        strHealthNo = ""
                        For Each objPatientID In objPatient.GetChildRows(objPatientDataRelation)
                            For Each objPatientIDType In objPatientID.GetChildRows(objPatientIDDataRelation)
                                ' Only identifiers whose type code is LocalGuid or HealthNo are
                                ' used. If a patient has several of one type, the last one read
                                ' wins.
                                If objPatientIDType.Code = "LocalGuid" Then strPatientIdentifier = objPatientID.Identifier
                                If objPatientIDType.Code = "HealthNo" Then strVersion = objPatientID.Version : strHealthNo = objPatientID.Identifier
                            Next
                        Next
                        ' The template's version follows the current patient's health card version
                        ' before the set is copied, so each bill carries its own patient's value.
                        objDataSet.Invoices(0).Version = strVersion
                        ' Adjustment, reconcile and ToCds flags on every template item are
                        ' cleared, so new bills start unadjusted whatever state the template was
                        ' saved in.
                        For Each objInvoiceItem In objDataSet.InvoiceItems
                            objInvoiceItem.AdjustAmt = 0
                            objInvoiceItem.Reconcile = False
                            objInvoiceItem.ToCds = False
                        Next
                        objDataProcess = New DataProcess
                        ' Patients and Problems are emptied for every patient, so each copy holds
                        ' exactly one patient row, rebuilt below as a child of the first invoice.
                        objDataProcess.DeleteTable(objDataSet.Patients)
                        objDataProcess.DeleteTable(objDataSet.Problems)
                        objPatientInvoice = objDataSet.Patients.NewPatient
                        objPatientInvoice.SetParentRow(objDataSet.Invoices(0))
                        objDataSet.Patients.AddPatient(objPatientInvoice)
                        objPatientInvoice.BirthDate = objPatient.BirthDate
                        objPatientIdentification = objDataSet.PatientIDs.NewPatientID
                        objPatientIdentification.SetParentRow(objPatientInvoice)
                        objDataSet.PatientIDs.AddPatientID(objPatientIdentification)
                        ' The invoice patient is keyed by the LocalGuid identifier, with a GUID
                        ' assignor, a LocalGuid type row and a site row holding this machine's
                        ' SiteNo, the same identity shape that the default lookup below sends.
                        objPatientIdentification.Identifier = strPatientIdentifier
                        objPatientAssignor = objDataSet.PatientAssignors.NewPatientAssignor
                        objPatientAssignor.SetParentRow(objPatientIdentification)
                        objDataSet.PatientAssignors.AddPatientAssignor(objPatientAssignor)
                        objPatientAssignor.Universe = "GUID"
                        objPatientIDType2 = objDataSet.PatientIDTypes.NewPatientIDType
                        objPatientIDType2.SetParentRow(objPatientIdentification)
                        objDataSet.PatientIDTypes.AddPatientIDType(objPatientIDType2)
                        objPatientIDType2.Code = "LocalGuid"
                        objPatientIDType2.CodeTable = "PATIENTIDTYPE"

                        objPatientSite = objDataSet.PatientSites.NewPatientSite
                        objPatientSite.SetParentRow(objPatientIdentification)
                        objDataSet.PatientSites.AddPatientSite(objPatientSite)
                        objPatientSite._NameSpace = RegistryKeyLocalMachine.GetValue("SiteNo")
                        objPatientSite.Universe = "SITENO"
                        ' AddHealthNo is called with the HealthNo value found above, which may be
                        ' empty.
                        AddHealthNo(objDataSet, objPatientInvoice, strHealthNo)
                        ' All default filling and the write use this copy. objDataSet stays the
                        ' clean template for the next patient.
                        objDataSetTemp = objDataSet.Copy
                        With objDataSetTemp.Invoices(0)
                            ' Defaults are fetched only if at least one of six FromPatient flags
                            ' is set: admit date, facility, referring, payor, fee column or
                            ' diagnosis column. Column flag names come from the index padded to
                            ' two digits. For an index of 7, CStr(100 + 7) is "107", and Mid from
                            ' position 2 for 2 characters gives "07", so the key is
                            ' Col07FromPatient.
                            If CBool(RegistryKeyDefault.GetValue(dtpAdmitDate.Name & "FromPatient")) Or CBool(RegistryKeyDefault.GetValue(cmdFacility.Name & "FromPatient")) Or CBool(RegistryKeyDefault.GetValue(cmdRefering.Name & "FromPatient")) Or CBool(RegistryKeyDefault.GetValue(cmdPayor.Name & "FromPatient")) Or CBool(RegistryKeyDefault.GetValue("Col" & Mid(CStr(100 + ColumnIndex.Fee), 2, 2) & "FromPatient")) Or CBool(RegistryKeyDefault.GetValue("Col" & Mid(CStr(100 + ColumnIndex.Diagnosis), 2, 2) & "FromPatient")) Then
                                ' Builds a small query set holding only the patient's LocalGuid
                                ' identifier and this site's SiteNo, then reads the matching
                                ' default patient data.
                                objPatientDataSet2 = New PatientsDataSet
                                objPatientDataSet2.EnforceConstraints = False
                                objPatient2 = objPatientDataSet2.Patients.NewPatient
                                objPatientDataSet2.Patients.AddPatient(objPatient2)
                                objPatientID2 = objPatientDataSet2.PatientIDs.NewPatientID
                                objPatientID2.SetParentRow(objPatient2)
                                objPatientDataSet2.PatientIDs.AddPatientID(objPatientID2)
                                objPatientID2.Identifier = strPatientIdentifier
                                objPatientIDSite = objPatientDataSet2.PatientIDSites.NewPatientIDSite
                                objPatientIDSite.SetParentRow(objPatientID2)
                                objPatientDataSet2.PatientIDSites.AddPatientIDSite(objPatientIDSite)
                                objPatientIDSite._NameSpace = RegistryKeyLocalMachine.GetValue("SiteNo")
                                objDefaultPatientDataSet = Utility.ReadExecute(0, 1001, objPatientDataSet2, 2006, HeroApplication.NotifyActions.Read, Me.ParentForm.Text, "")
                                ' The admit date is filled only when the copy still holds the
                                ' fixed date literal that this check treats as unset. If several
                                ' default patient rows come back, the last one's date is kept.
                                If objDataSetTemp.Invoices(0).AdmitDate = #12/30/1899# And CBool(RegistryKeyDefault.GetValue(dtpAdmitDate.Name & "FromPatient")) Then
                                    For Each objDefaultPatient In objDefaultPatientDataSet.DefaultPatients
                                        objDataSetTemp.Invoices(0).AdmitDate = objDefaultPatient.AdmitDate
                                    Next
                                End If
                                ' Default facilities are added only when the template has no
                                ' facility of its own. Every returned facility becomes a child of
                                ' the invoice with the ONMOHFACILITY code table.
                                If objDataSetTemp.Facilities.Count = 0 And CBool(RegistryKeyDefault.GetValue(cmdFacility.Name & "FromPatient")) Then
                                    For Each objFacility In objDefaultPatientDataSet.Facilities
                                        objNewFacility = objDataSetTemp.Facilities.NewFacility
                                        objNewFacility.SetParentRow(objDataSetTemp.Invoices(0))
                                        objDataSetTemp.Facilities.AddFacility(objNewFacility)
                                        objNewFacility.Code = objFacility.Code
                                        objNewFacility.CodeTable = "ONMOHFACILITY"
                                    Next
                                End If
                                ' A referring role is added for each default patient row only when
                                ' the template has at most one role. Each added role gets a REF
                                ' role type, the default's role identifier and this machine's
                                ' SiteNo.
                                If objDataSetTemp.Roles.Count <= 1 And CBool(RegistryKeyDefault.GetValue(cmdRefering.Name & "FromPatient")) Then
                                    For Each objDefaultPatient In objDefaultPatientDataSet.DefaultPatients
                                        objNewRole = objDataSetTemp.Roles.NewRole
                                        objNewRole.SetParentRow(objDataSetTemp.Invoices(0))
                                        objDataSetTemp.Roles.AddRole(objNewRole)
                                        objNewRoleID = objDataSetTemp.RoleIDs.NewRoleID
                                        objNewRoleID.SetParentRow(objNewRole)
                                        objDataSetTemp.RoleIDs.AddRoleID(objNewRoleID)
                                        objNewRoleID.Identifier = objDefaultPatient.RoleIdentifier
                                        objNewRoleType = objDataSetTemp.RoleTypes.NewRoleType
                                        objNewRoleType.SetParentRow(objNewRole)
                                        objDataSetTemp.RoleTypes.AddRoleType(objNewRoleType)
                                        objNewRoleType.Code = "REF"
                                        objNewRoleType.CodeTable = "ROLETYPE"
                                        objNewRoleSite = objDataSetTemp.RoleSites.NewRoleSite
                                        objNewRoleSite.SetParentRow(objNewRole)
                                        objDataSetTemp.RoleSites.AddRoleSite(objNewRoleSite)
                                        objNewRoleSite._NameSpace = RegistryKeyLocalMachine.GetValue("SiteNo")
                                    Next
                                End If
                                ' The diagnosis flag is not wrapped in CBool here. Option Strict
                                ' Off converts the registry value to Boolean implicitly.
                                If RegistryKeyDefault.GetValue("Col" & Mid(CStr(100 + ColumnIndex.Diagnosis), 2, 2) & "FromPatient") Then
                                    For Each objDiagnosis In objDefaultPatientDataSet.Diagnosises
                                        objItemDiagnosisDataRelation = objDataSetTemp.InvoiceItems.ChildRelations(2)
                                        For Each objInvoiceItem In objDataSetTemp.InvoiceItems
                                            ' GetUpperBound(0) is -1 for an empty array, so only
                                            ' items that still have no diagnosis get one. After
                                            ' the first default diagnosis fills them, later
                                            ' diagnoses find no empty items and add nothing.
                                            If objInvoiceItem.GetChildRows(objItemDiagnosisDataRelation).GetUpperBound(0) < 0 Then
                                                objNewItemDiagnosis = objDataSetTemp.ItemDiagnosises.NewItemDiagnosis
                                                objNewItemDiagnosis.SetParentRow(objInvoiceItem)
                                                objDataSetTemp.ItemDiagnosises.AddItemDiagnosis(objNewItemDiagnosis)
                                                objNewItemDiagnosis.Code = objDiagnosis.Code
                                                objNewItemDiagnosis.CodeTable = "ONMOHICD09"
                                            End If
                                        Next
                                    Next
                                End If
                            End If
                        End With
                        ' Writes the copy. On success, Create and then Completed are announced
                        ' with the template set and the form's mobjDataSet. On failure, Exit For
                        ' skips the remaining patients.
                        If Utility.WriteExecute(15, objDataSetTemp, Me.ParentForm, Nothing, CType(objDataSetTemp, DataSet), False, Nothing, 10, False, 0, Nothing, False) Then
                            HeroApplication.Notify(HeroApplication.NotifyActions.Create, objDataSet, mobjDataSet)
                            HeroApplication.Notify(HeroApplication.NotifyActions.Completed, objDataSet, mobjDataSet)
                        Else
                            Exit For
                        End If
                    Next
                    ' Runs whether the loop finishes or stops early, so the wait cursor is always
                    ' cleared once the confirmed run ends.
                    HeroApplication.WaitCursor(False)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Recomputes the adjustment cell for the grid's current row, and only when that row's
    ''' Reconcile cell is set. Other rows and unreconciled rows are left as they are.
    ''' </summary>
    Private Sub LoadAdjustAmt()
        Dim decAmt As Decimal
        Dim objInvoiceItem As InvoiceDataSet.InvoiceItem
        Dim objInvoiceFeeDataRelation As DataRelation
        Dim objInvoiceItemResultDataRelation As DataRelation
        Dim objInvoiceFee As InvoiceDataSet.ItemFee
        Dim objInvoiceItemResult As InvoiceDataSet.InvoiceItemResult


        If ctlGrid(ctlGrid.Row, ColumnIndex.Reconcile) Then
            ' Adj is BillAmt plus PstAmt plus GstAmt, minus every PaidAmt on the matching item. For
            ' example, 30 + 5 + 0 minus a payment of 20 gives 15.
            decAmt = CDec(ctlGrid(ctlGrid.Row, ColumnIndex.BillAmt)) + CDec(ctlGrid(ctlGrid.Row, ColumnIndex.PstAmt)) _
            + CDec(ctlGrid(ctlGrid.Row, ColumnIndex.GstAmt))

            ' Fee rows and item result rows are reached through relations 0 and 4 of InvoiceItems,
            ' again by schema order.
            objInvoiceFeeDataRelation = mobjDataSet.InvoiceItems.ChildRelations(0)
            objInvoiceItemResultDataRelation = mobjDataSet.InvoiceItems.ChildRelations(4)
            For Each objInvoiceItem In mobjDataSet.InvoiceItems
                ' Items are matched by date (the ItemDate column) and fee code. Several
                ' items with the same date and code each subtract their payments.
                If objInvoiceItem.ItemDate = CDate(ctlGrid(ctlGrid.Row, ColumnIndex.ItemDate)) Then
                    For Each objInvoiceFee In objInvoiceItem.GetChildRows(objInvoiceFeeDataRelation)
                        If objInvoiceFee.Code = CStr(ctlGrid(ctlGrid.Row, ColumnIndex.Fee)) Then
                            For Each objInvoiceItemResult In objInvoiceItem.GetChildRows(objInvoiceItemResultDataRelation)
                                decAmt -= objInvoiceItemResult.PaidAmt
                            Next
                            ' Exit For stops after the first fee row with a matching code. An item
                            ' with several matching fee rows still has its payments subtracted
                            ' only once.
                            Exit For
                        End If
                    Next
                End If
            Next
            ' The total may go negative when payments exceed the billed and tax amounts.
            ctlGrid(ctlGrid.Row, ColumnIndex.AdjustAmt) = decAmt
        End If
    End Sub
    ''' <summary>
    ''' objDataSet is ByRef so a provider picked in the dialog replaces the caller's variable, for
    ''' example mobjProviderDataSet. For a referring search the dialog starts empty. Otherwise it
    ''' runs a wild, referred search seeded with the current set. Cancelling leaves the caller's set
    ''' unchanged, and the dialog is disposed either way.
    ''' </summary>
    Private Sub ProviderSub(ByRef objDataSet As ProviderDataSet, ByVal blnRefering As Boolean)
        Dim objFindProvider As New FindProvider
        If blnRefering Then
            objFindProvider.Refering = True
        Else
            objFindProvider.Wild = True
            objFindProvider.Referred = True 'proper referred
            CType(objFindProvider, _Interface.IData).DataSet = objDataSet
        End If
        If objFindProvider.ShowDialog(Me) = DialogResult.OK Then
            objDataSet = CType(CType(objFindProvider, _Interface.IData).DataSet, ProviderDataSet)
            DisplayProvider(objDataSet, blnRefering)
        End If
        objFindProvider.Dispose()
    End Sub
    ''' <summary>
    ''' Callback for the asynchronous proxy call. It may run off the UI thread, so Invoke moves the
    ''' result to objProxyInvoke on the control's thread before any control is touched.
    ''' </summary>
    Private Sub ProxyCallback(ByVal objAsyncResult As IAsyncResult)
        Dim objArguments(0) As Object

        objArguments(0) = objAsyncResult
        Me.Invoke(New ProxyInvoke(AddressOf objProxyInvoke), objArguments)
    End Sub
    ''' <summary>
    ''' Finishes the proxy call and applies the returned patient defaults to the form. AsyncState
    ''' must be the Proxy that started the call, because EndExecute is called on it. A failed read
    ''' or parse shows the message and returns, leaving mobjDefaultPatientDataSet new and empty.
    ''' </summary>
    Private Sub objProxyInvoke(ByVal objAsyncResult As IAsyncResult)
        Dim objReader As Xml.XmlNodeReader
        Dim objDefaultPatient As DefaultPatientDataSet.DefaultPatient
        Dim objDataProcess As DataProcess
        Dim objException As Exception
        Dim objFacility As DefaultPatientDataSet.Facility
        Dim objCode As CodeDataSet.Code

        Dim objNameTemp As DefaultPatientDataSet.RoleName
        Dim objName As ProviderDataSet.Name
        Dim objProvider As ProviderDataSet.Provider
        Dim objRole As ProviderDataSet.Role
        Dim objRoleID As ProviderDataSet.RoleID
        Dim objRoleSite As ProviderDataSet.RoleSite
        Dim objRoleType As ProviderDataSet.RoleType

        ' A fresh set replaces any earlier defaults before the read, so a failed call cannot leave
        ' another patient's defaults behind.
        mobjDefaultPatientDataSet = New DefaultPatientDataSet
        mobjDefaultPatientDataSet.EnforceConstraints = False
        Try
            objReader = New Xml.XmlNodeReader(CType(objAsyncResult.AsyncState, Proxy).EndExecute(objAsyncResult).Data)
            mobjDefaultPatientDataSet.ReadXml(objReader)
            objDataProcess = New DataProcess
            objDataProcess.UnClean(mobjDefaultPatientDataSet, False)
        Catch objException
            MsgBox(objException.Message, MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End Try
        ' Each section below runs only when its FromPatient registry flag is set. If several
        ' default patient rows arrive, the last admit date shown wins.
        If RegistryKeyDefault.GetValue(dtpAdmitDate.Name & "FromPatient") Then
            For Each objDefaultPatient In mobjDefaultPatientDataSet.DefaultPatients
                dtpAdmitDate.Value = objDefaultPatient.AdmitDate
            Next
        End If
        If RegistryKeyDefault.GetValue(cmdFacility.Name & "FromPatient") Then
            ' Each facility replaces mobjFacilityDataSet with a one-code set and displays it, so
            ' the last facility returned is the one left on the form.
            For Each objFacility In mobjDefaultPatientDataSet.Facilities
                mobjFacilityDataSet = New CodeDataSet
                mobjFacilityDataSet.EnforceConstraints = False
                objCode = mobjFacilityDataSet.Codes.NewCode
                mobjFacilityDataSet.Codes.AddCode(objCode)
                objCode.Code = objFacility.Code
                objCode.Description = objFacility.Description
                objCode.CodeTable = "ONMOHFACILITY"
                DisplayFacility()
            Next
        End If
        If RegistryKeyDefault.GetValue(cmdRefering.Name & "FromPatient") Then
            ' Builds a one-provider set for each returned role name: a role with this site's
            ' SiteNo, an identifier, a REF type and the name. It is displayed immediately, so the
            ' last name wins.
            For Each objNameTemp In mobjDefaultPatientDataSet.RoleNames
                mobjReferingDataSet = New ProviderDataSet
                mobjReferingDataSet.EnforceConstraints = False
                objProvider = mobjReferingDataSet.Providers.NewProvider
                mobjReferingDataSet.Providers.AddProvider(objProvider)
                objRole = mobjReferingDataSet.Roles.NewRole
                objRole.SetParentRow(objProvider)
                mobjReferingDataSet.Roles.AddRole(objRole)
                objRoleSite = mobjReferingDataSet.RoleSites.NewRoleSite
                objRoleSite.SetParentRow(objRole)
                mobjReferingDataSet.RoleSites.AddRoleSite(objRoleSite)
                objRoleSite._NameSpace = RegistryKeyLocalMachine.GetValue("SiteNo")
                objRoleID = mobjReferingDataSet.RoleIDs.NewRoleID
                objRoleID.SetParentRow(objRole)
                mobjReferingDataSet.RoleIDs.AddRoleID(objRoleID)
                ' Every role built gets the role identifier of the last default patient row, with
                ' an empty sub-identifier, whatever role name it came from.
                For Each objDefaultPatient In mobjDefaultPatientDataSet.DefaultPatients
                    objRoleID.Identifier = objDefaultPatient.RoleIdentifier
                    objRoleID.SubIdentifier = ""
                Next
                objRoleType = mobjReferingDataSet.RoleTypes.NewRoleType
                objRoleType.SetParentRow(objRole)
                mobjReferingDataSet.RoleTypes.AddRoleType(objRoleType)
                objRoleType.Code = "REF"
                objName = mobjReferingDataSet.Names.NewName
                objName.SetParentRow(objProvider)
                mobjReferingDataSet.Names.AddName(objName)
                objName.LastName = objNameTemp.LastName
                objName.FirstName = objNameTemp.FirstName
                DisplayProvider(mobjReferingDataSet, True)
            Next
        End If
        ' Payor defaults are reapplied for the current bill type: index 2 uses the patient payor,
        ' index 3 the insurer, and other indexes do nothing.
        Select Case cboType.SelectedIndex
            Case 2
                DefaultPatientPayor()
                DisplayPatientPayor()
            Case 3
                DefaultInsurer()
                DisplayInsurer()
        End Select
    End Sub
    ''' <summary>
    ''' Appends one grid row for each item of a chosen super code, dated with dtpDate. Fee, suffix
    ''' and diagnosis come from the item's child rows, and the bill amount starts at zero. A fee
    ''' that fails the uniqueness check is cleared and stops further rows from being added.
    ''' </summary>
    Private Sub SuperCode()
        Dim objLookUp As _Interface.ILookUp
        Dim objLookUpDataSet As SuperCodeDataSet
        Dim objSuperCodeDataSet As SuperCodeDataSet
        Dim objSuperCodeDataRelation As DataRelation
        Dim objItemSuffixDataRelation As DataRelation
        Dim objItemDiagnosisDataRelation As DataRelation
        Dim objSuperCodeItem As SuperCodeDataSet.SuperCodeItem
        Dim objItemFee As SuperCodeDataSet.ItemFee
        Dim objItemSuffix As SuperCodeDataSet.ItemSuffix
        Dim objItemDiagnosis As SuperCodeDataSet.ItemDiagnosis
        ' The suffix starts as A / General, is replaced by the last suffix of the selected
        ' provider if there is one, and then by each item's own suffix rows.
        Dim strSuffixCode As String = "A"
        Dim strSuffixDescription As String = "General"
        Dim objSuffix As ProviderDataSet.Suffix

        objLookUp = New LookUpCode
        CType(objLookUp, LookUpCode).Wild = True
        objLookUp.LookUpInfo = mobjSuperCodeLookUpInfo
        If CType(objLookUp, Form).ShowDialog(Me) = DialogResult.OK Then
            objLookUpDataSet = CType(CType(objLookUp, _Interface.IData).DataSet, SuperCodeDataSet)
            If Not objLookUpDataSet Is Nothing Then
                If Not mobjProviderDataSet Is Nothing Then
                    For Each objSuffix In mobjProviderDataSet.Suffices
                        strSuffixCode = objSuffix.Code
                        strSuffixDescription = objSuffix.Description
                    Next
                End If
                ' The lookup returns only the chosen code, so the full super code with items,
                ' fees, suffixes and diagnoses is read here.
                objSuperCodeDataSet = Utility.ReadExecute(0, 29, objLookUpDataSet, 29, HeroApplication.NotifyActions.Read, Me.Text, "")
                objSuperCodeDataRelation = objSuperCodeDataSet.SuperCodeItems.ChildRelations(0)
                objItemSuffixDataRelation = objSuperCodeDataSet.SuperCodeItems.ChildRelations(1)
                objItemDiagnosisDataRelation = objSuperCodeDataSet.SuperCodeItems.ChildRelations(2)

                For Each objSuperCodeItem In objSuperCodeDataSet.SuperCodeItems
                    ' Each item adds a new last row. Every cell index below uses RowCount - 1 to
                    ' address that row.
                    ctlGrid.RowCount += 1
                    ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.ItemDate) = dtpDate.Value
                    ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.Quantity) = objSuperCodeItem.Quantity
                    ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.ToCds) = objSuperCodeItem.ToCds
                    For Each objItemFee In objSuperCodeItem.GetChildRows(objSuperCodeDataRelation)
                        ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.Fee) = objItemFee.Code
                        ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.FeeDescription) = objItemFee.Description
                    Next
                    ' strSuffixCode is not reset between items, so an item with no suffix row
                    ' keeps the suffix of the item before it.
                    For Each objItemSuffix In objSuperCodeItem.GetChildRows(objItemSuffixDataRelation)
                        strSuffixCode = objItemSuffix.Code
                        strSuffixDescription = objItemSuffix.Description
                    Next
                    ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.Suffix) = strSuffixCode
                    ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.SuffixDescription) = strSuffixDescription
                    For Each objItemDiagnosis In objSuperCodeItem.GetChildRows(objItemDiagnosisDataRelation)
                        ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.Diagnosis) = objItemDiagnosis.Code
                        ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.DiagnosisDescription) = objItemDiagnosis.Description
                    Next
                    ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.BillAmt) = 0
                    ' Makes the new row current before the uniqueness check and the asynchronous
                    ' fee read, which work on the current row.
                    ctlGrid.Row = ctlGrid.RowCount - 1
                    If ctlGrid.CheckUnique(1) Then
                        ' For a unique fee, the fee code from the last fee row is looked up
                        ' asynchronously with the grid's lookup info for that column, so its
                        ' details fill in later.
                        ctlGrid.CodeAsyncRead(ctlGrid.LookUpInfo(1), objItemFee.Code)
                    Else
                        ' A duplicate fee is cleared from the new row and Exit For skips the rest
                        ' of the super code's items. The row itself stays in the grid.
                        ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.Fee) = Nothing
                        ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.FeeDescription) = Nothing
                        Exit For
                    End If
                Next
            End If
        End If
        ' The lookup form is disposed whether the dialog was confirmed or cancelled.
        CType(objLookUp, Form).Dispose()
    End Sub

    ''' <summary>
    ''' Changing the bill type drops any chosen patient payor or insurer and clears the payor label.
    ''' The payor button works only for indexes 2 and above. Index 2 defaults the payor to the
    ''' current patient and index 3 to the default insurer.
    ''' </summary>
    Private Sub cboType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboType.SelectedIndexChanged
        mobjPatientPayorDataSet = Nothing
        mobjInsurerDataSet = Nothing
        cmdPayor.Enabled = cboType.SelectedIndex >= 2
        lblPayor.Text = Nothing
        Select Case cboType.SelectedIndex
            Case 2
                mobjPatientPayorDataSet = mobjPatientDataSet
                DefaultPatientPayor()
                DisplayPatientPayor()
            Case 3
                DefaultInsurer()
                DisplayInsurer()
        End Select
    End Sub

    ''' <summary>
    ''' After a patient is picked, the patient also becomes the payor when the bill type is index 2
    ''' and no payor has been chosen yet. An existing payor choice is kept.
    ''' </summary>
    Private Sub cmdPatient_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPatient.Click
        Dim frm As New FindPatient

        If frm.ShowDialog(Me) = DialogResult.OK Then
            mobjPatientDataSet = CType(CType(frm, _Interface.IData).DataSet, PatientsDataSet)
            DisplayPatient()
            If cboType.SelectedIndex = 2 And mobjPatientPayorDataSet Is Nothing Then
                mobjPatientPayorDataSet = mobjPatientDataSet
                DisplayPatientPayor()
            End If
        End If
        frm.Dispose()
    End Sub

    Private Sub cmdProvider_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdProvider.Click
        ' Passes the form field ByRef, so a provider chosen in the dialog replaces
        ' mobjProviderDataSet directly and is displayed as the billing provider, not as a
        ' referring one.
        ProviderSub(mobjProviderDataSet, False)
    End Sub

End Class
