' Writes the invoice control's current state into a typed InvoiceDataSet. It builds or reuses the
' invoice header, then reconciles its child rows for the patient, payor, insurer, roles, facility,
' type and billed items. Most child groups follow one pattern: flag existing rows deleted, un-flag
' the one that matches the loaded source data, and add a new row tree when nothing matched. No row
' is removed here; the Deleted column carries the outcome. AddHealthNo reads the Version through
' the patient's parent invoice, so the header must be filled before it runs. A local flag records
' whether anything was touched, and when nothing was, the dataset's pending changes are rolled
' back.
Imports HeroClass.InvoiceDataSetTableAdapters
Imports PegasusImaging.WinForms.OcrPro4
Imports Leadtools.Codecs
Imports System.Data.SqlClient
Imports System.EventArgs
Imports System.Globalization.CultureInfo
Imports DataDynamics.ActiveReports.Export.Pdf
Imports HeroClass.PatientsDataSetTableAdapters
Imports HeroClass.ProviderDataSetTableAdapters
Imports HeroClass.PatientPayorDataSetTableAdapters
Imports HeroClass.InsurerDataSetTableAdapters
Imports HeroClass.CodeDataSetTableAdapters
Imports System.Web.HttpUtility

Partial Public Class Invoice
    Inherits System.Windows.Forms.UserControl
    Implements HeroClass._Interface.IData
    Implements HeroClass._Interface.IDefault
    Implements HeroClass._Interface.IPatient

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' The patient's health number on a bill's patient, with the bill's Version, which the reopened bill shows. None with
    ''' an empty number.
    ''' </summary>
    Friend Shared Sub AddHealthNo(ByVal objInvoiceDataSet As HeroClass.InvoiceDataSet, ByVal objPatient As HeroClass.InvoiceDataSet.Patient, ByVal strHealthNo As String)
        ' Len returns 0 for both an empty string and Nothing, so neither adds rows. Otherwise one
        ' PatientID and one PatientIDType row are created, each parented before it is added so it
        ' enters its table already linked.
        If Len(strHealthNo) = 0 Then Exit Sub
        Dim objPatientID As HeroClass.InvoiceDataSet.PatientID = objInvoiceDataSet.PatientIDs.NewPatientID
        objPatientID.SetParentRow(objPatient)
        objInvoiceDataSet.PatientIDs.AddPatientID(objPatientID)
        objPatientID.Identifier = strHealthNo
        ' Version is read through the patient's parent Invoice row, so the patient must already be
        ' linked to an invoice; the load pass writes the header Version before any patient is
        ' built.
        objPatientID.Version = objPatient.Invoice.Version
        Dim objPatientIDType As HeroClass.InvoiceDataSet.PatientIDType = objInvoiceDataSet.PatientIDTypes.NewPatientIDType
        objPatientIDType.SetParentRow(objPatientID)
        objInvoiceDataSet.PatientIDTypes.AddPatientIDType(objPatientIDType)
        objPatientIDType.Code = "HealthNo"
        objPatientIDType.CodeTable = "PATIENTIDTYPE"
    End Sub

    ''' <summary>
    ''' Fills the dataset section by section, sharing scratch variables across sections: blnFind,
    ''' strLastGUID and strLastSiteNo are reset or overwritten before each reuse, so reordering
    ''' sections changes what later ones see. Child tables are reached by relation index, so those
    ''' indexes must match the typed datasets' relation order.
    ''' </summary>
    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet

        Dim blnFind As Boolean
        Dim intItemResultSequenceNo As Integer
        Dim intRow As Integer
        Dim objFacilityItemDataRow As HeroClass.InvoiceDataSet.Facility
        Dim objInvoiceDataSet As HeroClass.InvoiceDataSet
        Dim objInvoiceDataRow As HeroClass.InvoiceDataSet.Invoice
        Dim objInvoiceNoDataRow As HeroClass.InvoiceDataSet.InvoiceNo
        Dim objSiteDataRow As HeroClass.InvoiceDataSet.Site
        Dim objTypeDataRow As HeroClass.InvoiceDataSet.Type
        Dim objItemDataRow As HeroClass.InvoiceDataSet.InvoiceItem
        Dim strLastGUID As String
        Dim strLastSiteNo As String
        Dim strHealthNo As String
        ' This date serves as the no-date value: it stays as the birth date when no patient data
        ' is loaded, and it is the admit-date value treated as unchanged.
        Dim dtmBirthDate As Date = #12/30/1899#
        Dim strSiteStatus As String
        Dim mblnChanged As Boolean

        ' Implicit narrowing conversion: the caller must pass an InvoiceDataSet, or this line
        ' throws InvalidCastException.
        objInvoiceDataSet = objDataSet
        ' Count is used as a Boolean, so any nonzero count reuses the first invoice row. An empty
        ' dataset gets a new invoice with an InvoiceNo child holding a placeholder number and a
        ' Site child under that.
        If objInvoiceDataSet.Invoices.Count Then
            objInvoiceDataRow = objInvoiceDataSet.Invoices(0)
        Else
            objInvoiceDataRow = objInvoiceDataSet.Invoices.NewInvoice
            objInvoiceDataSet.Invoices.AddInvoice(objInvoiceDataRow)
            objInvoiceNoDataRow = objInvoiceDataSet.InvoiceNos.NewInvoiceNo
            objInvoiceNoDataRow.SetParentRow(objInvoiceDataRow)
            objInvoiceDataSet.InvoiceNos.AddInvoiceNo(objInvoiceNoDataRow)
            objInvoiceNoDataRow.SiteInvoiceNo = "_______________"
            objSiteDataRow = objInvoiceDataSet.Sites.NewSite
            objSiteDataRow.SetParentRow(objInvoiceNoDataRow)
            objInvoiceDataSet.Sites.AddSite(objSiteDataRow)
            ' The site namespace comes from the SiteNo registry value; the Using block disposes
            ' the key afterwards.
            Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                objSiteDataRow._NameSpace = objKey.GetValue("SiteNo")
            End Using
            objSiteDataRow.Universe = "SITENO"
        End If
        ' Starts true only when the admit date differs from the no-date value or the notes hold
        ' text; later sections set it when they find or are given data. Example: a new invoice
        ' with default admit date, empty notes, no patient, payor, insurer, role, facility or item
        ' rows and no accepted grid rows keeps no changes.
        mblnChanged = (Me.dtpAdmitDate.Value <> #12/30/1899#) Or (Len(Me.tpeNotes.Data) <> 0)
        ' Header fields are written unconditionally; they survive only if mblnChanged ends true.
        objInvoiceDataRow.ReReplicate = ReReplicate
        objInvoiceDataRow.InvoiceDate = Me.dtpDate.Value
        objInvoiceDataRow.AdmitDate = Me.dtpAdmitDate.Value
        objInvoiceDataRow.Version = Me.txtVersion.Text
        objInvoiceDataRow.ManualReview = Me.btnManualReview.Pushed
        objInvoiceDataRow.Hold = Me.btnHold.Pushed
        objInvoiceDataRow.Notes = Me.tpeNotes.Data
        objInvoiceDataRow.DoCloseAppointment = Me.chkCloseAppointment.Checked

        'Add the patient's LastName, FirstName and PatientID
        If Not mobjPatientDataSet Is Nothing Then
            Dim objPatientLocalGuidChildRelation As System.Data.DataRelation
            Dim objPatientIDChildRelation As System.Data.DataRelation
            Dim objPatientIDLocalGuidChildRelation As System.Data.DataRelation
            Dim objPatientDataRow As HeroClass.PatientsDataSet.Patient
            Dim objPatientIDDataRow As HeroClass.PatientsDataSet.PatientID
            Dim objPatientIDLocalGuidDataRow As HeroClass.PatientsDataSet.PatientIDType
            Dim objPatientIDSiteDataRow As HeroClass.PatientsDataSet.PatientIDSite
            mblnChanged = True

            'Find patient LocalGuid
            objPatientLocalGuidChildRelation = mobjPatientDataSet.Patients.ChildRelations(0)
            objPatientIDChildRelation = mobjPatientDataSet.PatientIDs.ChildRelations(0)
            objPatientIDLocalGuidChildRelation = mobjPatientDataSet.PatientIDs.ChildRelations(1)
            ' Every row is visited without stopping, so the last one wins: birth date from the
            ' last patient, HealthNo and LocalGuid from the last ID typed that way, and the site
            ' number from the last site row under that ID.
            For Each objPatientDataRow In mobjPatientDataSet.Patients
                dtmBirthDate = objPatientDataRow.BirthDate
                For Each objPatientIDDataRow In objPatientDataRow.GetChildRows(objPatientLocalGuidChildRelation)
                    For Each objPatientIDLocalGuidDataRow In objPatientIDDataRow.GetChildRows(objPatientIDChildRelation)
                        If objPatientIDLocalGuidDataRow.Code = "HealthNo" Then strHealthNo = objPatientIDDataRow.Identifier
                        If objPatientIDLocalGuidDataRow.Code = "LocalGuid" Then
                            strLastGUID = objPatientIDDataRow.Identifier
                            For Each objPatientIDSiteDataRow In objPatientIDDataRow.GetChildRows(objPatientIDLocalGuidChildRelation)
                                strLastSiteNo = objPatientIDSiteDataRow._NameSpace
                            Next
                        End If
                    Next
                Next
            Next
        End If

        'Delete all patients except the one with the LocalGuid
        Dim objInvoicePatientChildRelation As System.Data.DataRelation
        Dim objInvoicePatientIDChildRelation As System.Data.DataRelation
        Dim objInvoicePatientDataRow As HeroClass.InvoiceDataSet.Patient
        Dim objInvoicePatientIDDataRow As HeroClass.InvoiceDataSet.PatientID
        Dim objInvoicePatientIDTypeDataRow As HeroClass.InvoiceDataSet.PatientIDType

        ' In this dataset, type rows hang off PatientIDs' second relation, not its first as in
        ' PatientsDataSet.
        objInvoicePatientChildRelation = objInvoiceDataSet.Patients.ChildRelations(0)
        objInvoicePatientIDChildRelation = objInvoiceDataSet.PatientIDs.ChildRelations(1)
        ' Rows are flagged, not removed. Example: of three patient rows, only the second has a
        ' LocalGuid ID equal to strLastGUID, so the first is flagged deleted and the second kept.
        ' Without patient data strLastGUID is still Nothing, which VB string comparison treats as
        ' an empty string.
        For Each objInvoicePatientDataRow In objInvoiceDataSet.Patients
            mblnChanged = True
            ' Once the patient is found, every later patient row is deleted.
            If blnFind Then
                objInvoicePatientDataRow.Deleted = True
                Continue For
            End If
            For Each objInvoicePatientIDDataRow In objInvoicePatientDataRow.GetChildRows(objInvoicePatientChildRelation)
                For Each objInvoicePatientIDTypeDataRow In objInvoicePatientIDDataRow.GetChildRows(objInvoicePatientIDChildRelation)
                    ' And evaluates both sides. The inner Exit For leaves only the type loop, so
                    ' the check below is needed to break the ID loop as well.
                    If (objInvoicePatientIDTypeDataRow.Code = "LocalGuid") And (strLastGUID = objInvoicePatientIDDataRow.Identifier) Then
                        blnFind = True
                        Exit For
                    End If
                Next
                If blnFind Then
                    Exit For
                End If
            Next
            ' A patient with no matching ID is flagged deleted; the first matching one is kept and
            ' sets blnFind for the rows after it.
            objInvoicePatientDataRow.Deleted = Not blnFind
        Next

        'Add new patient, ID, LocalGuid, and site
        If (Not mobjPatientDataSet Is Nothing) And blnFind = False Then
            Dim objPatientAssignorDataRow As HeroClass.InvoiceDataSet.PatientAssignor
            Dim objPatientSiteDataRow As HeroClass.InvoiceDataSet.PatientSite
            Dim objPatientNameDataRow As HeroClass.InvoiceDataSet.PatientName
            Dim objNameDataRow As HeroClass.PatientsDataSet.Name

            objInvoicePatientDataRow = objInvoiceDataSet.Patients.NewPatient()
            objInvoicePatientDataRow.SetParentRow(objInvoiceDataRow)
            objInvoiceDataSet.Patients.AddPatient(objInvoicePatientDataRow)
            objInvoicePatientDataRow.Deleted = False
            ' The last patient row's birth date, or the no-date value if the patient dataset held
            ' no rows.
            objInvoicePatientDataRow.BirthDate = dtmBirthDate
            objInvoicePatientIDDataRow = objInvoiceDataSet.PatientIDs.NewPatientID
            objInvoicePatientIDDataRow.SetParentRow(objInvoicePatientDataRow)
            objInvoiceDataSet.PatientIDs.AddPatientID(objInvoicePatientIDDataRow)
            objInvoicePatientIDDataRow.Identifier = strLastGUID
            objPatientAssignorDataRow = objInvoiceDataSet.PatientAssignors.NewPatientAssignor()
            objPatientAssignorDataRow.SetParentRow(objInvoicePatientIDDataRow)
            objInvoiceDataSet.PatientAssignors.AddPatientAssignor(objPatientAssignorDataRow)
            objPatientAssignorDataRow.Universe = "GUID"
            objInvoicePatientIDTypeDataRow = objInvoiceDataSet.PatientIDTypes.NewPatientIDType
            objInvoicePatientIDTypeDataRow.SetParentRow(objInvoicePatientIDDataRow)
            objInvoiceDataSet.PatientIDTypes.AddPatientIDType(objInvoicePatientIDTypeDataRow)
            objInvoicePatientIDTypeDataRow.Code = "LocalGuid"
            objInvoicePatientIDTypeDataRow.CodeTable = "PATIENTIDTYPE"
            objPatientSiteDataRow = objInvoiceDataSet.PatientSites.NewPatientSite()
            objPatientSiteDataRow.SetParentRow(objInvoicePatientIDDataRow)
            objInvoiceDataSet.PatientSites.AddPatientSite(objPatientSiteDataRow)
            objPatientSiteDataRow._NameSpace = strLastSiteNo
            objPatientSiteDataRow.Universe = "SITENO"
            ' Called after the patient is parented to the invoice, because AddHealthNo reads the
            ' Version through that parent; an empty health number adds nothing.
            AddHealthNo(objInvoiceDataSet, objInvoicePatientDataRow, strHealthNo)
            objPatientNameDataRow = objInvoiceDataSet.PatientNames.NewPatientName
            objPatientNameDataRow.SetParentRow(objInvoicePatientDataRow)
            objInvoiceDataSet.PatientNames.AddPatientName(objPatientNameDataRow)
            ' A single name row is filled: with several Name rows the last one's names remain, and
            ' with none the row keeps its defaults.
            For Each objNameDataRow In mobjPatientDataSet.Names
                objPatientNameDataRow.LastName = objNameDataRow.LastName
                objPatientNameDataRow.FirstName = objNameDataRow.FirstName
            Next
        End If

        Dim objRoleDataRow As HeroClass.InvoiceDataSet.Role
        ' Every existing role is flagged deleted before the provider and referring datasets are
        ' handed to LoadDataSetSub along with this same invoice dataset.
        For Each objRoleDataRow In objInvoiceDataSet.Roles
            mblnChanged = True
            objRoleDataRow.Deleted = True
        Next

        'Add providers and referring physician
        Me.LoadDataSetSub(mobjProviderDataSet, objInvoiceDataSet)
        Me.LoadDataSetSub(mobjReferingDataSet, objInvoiceDataSet)

        ' The first existing facility is reused; a new one is created only when facility data is
        ' loaded. With neither, objFacilityItemDataRow stays Nothing and both branches below are
        ' skipped.
        If objInvoiceDataSet.Facilities.Count Then
            mblnChanged = True
            objFacilityItemDataRow = objInvoiceDataSet.Facilities(0)
        ElseIf Not mobjFacilityDataSet Is Nothing Then
            objFacilityItemDataRow = objInvoiceDataSet.Facilities.NewFacility
            objFacilityItemDataRow.SetParentRow(objInvoiceDataRow)
            objInvoiceDataSet.Facilities.AddFacility(objFacilityItemDataRow)
        End If

        ' Loaded facility data sets code and code table from the last Codes row and leaves
        ' Description as it was. Without facility data, an existing facility is blanked rather
        ' than flagged deleted.
        If Not mobjFacilityDataSet Is Nothing Then
            Dim objNewFacilityDataRow As HeroClass.CodeDataSet.Code

            For Each objNewFacilityDataRow In mobjFacilityDataSet.Codes
                objFacilityItemDataRow.Code = objNewFacilityDataRow.Code
                objFacilityItemDataRow.CodeTable = objNewFacilityDataRow.CodeTable
            Next
        ElseIf Not objFacilityItemDataRow Is Nothing Then
            objFacilityItemDataRow.Code = ""
            objFacilityItemDataRow.Description = ""
            objFacilityItemDataRow.CodeTable = ""
        End If

        ' The invoice always ends up with a type row, either the first existing one or a new child
        ' of the invoice.
        If objInvoiceDataSet.Types.Count Then
            objTypeDataRow = objInvoiceDataSet.Types(0)
        Else
            objTypeDataRow = objInvoiceDataSet.Types.NewType
            objTypeDataRow.SetParentRow(objInvoiceDataRow)
            objInvoiceDataSet.Types.AddType(objTypeDataRow)
        End If

        'Update the type for editing
        objTypeDataRow.Code = Me.cboType.Text
        objTypeDataRow.CodeTable = "INVOICETYPE"

        'Add the patient payor's LastName, FirstName and PatientID
        strLastGUID = ""
        strLastSiteNo = ""
        If Not mobjPatientPayorDataSet Is Nothing Then
            Dim objPatientPayorLocalGuidChildRelation As System.Data.DataRelation
            Dim objPatientPayorIDChildRelation As System.Data.DataRelation
            Dim objPatientPayorIDLocalGuidChildRelation As System.Data.DataRelation
            Dim objPatientDataRow As HeroClass.PatientsDataSet.Patient
            Dim objPatientIDDataRow As HeroClass.PatientsDataSet.PatientID
            Dim objPatientIDLocalGuidDataRow As HeroClass.PatientsDataSet.PatientIDType
            Dim objPatientIDSiteDataRow As HeroClass.PatientsDataSet.PatientIDSite
            mblnChanged = True

            'Find patient LocalGuid
            objPatientPayorLocalGuidChildRelation = mobjPatientPayorDataSet.Patients.ChildRelations(0)
            objPatientPayorIDChildRelation = mobjPatientPayorDataSet.PatientIDs.ChildRelations(0)
            objPatientPayorIDLocalGuidChildRelation = mobjPatientPayorDataSet.PatientIDs.ChildRelations(1)
            ' Same walk as for the patient, through the payor dataset's relations by index, but
            ' only the last LocalGuid identifier and its last site are taken.
            For Each objPatientDataRow In mobjPatientPayorDataSet.Patients
                For Each objPatientIDDataRow In objPatientDataRow.GetChildRows(objPatientPayorLocalGuidChildRelation)
                    For Each objPatientIDLocalGuidDataRow In objPatientIDDataRow.GetChildRows(objPatientPayorIDChildRelation)
                        If objPatientIDLocalGuidDataRow.Code = "LocalGuid" Then
                            strLastGUID = objPatientIDDataRow.Identifier
                            For Each objPatientIDSiteDataRow In objPatientIDDataRow.GetChildRows(objPatientPayorIDLocalGuidChildRelation)
                                strLastSiteNo = objPatientIDSiteDataRow._NameSpace
                            Next
                        End If
                    Next
                Next
            Next

        End If

        'Delete all patient payors except the one with the LocalGuid
        Dim objPatientPayorLocalGuidChildRelation1 As System.Data.DataRelation
        Dim objPatientPayorIDChildRelation1 As System.Data.DataRelation
        Dim objPatientPayorDataRow As HeroClass.InvoiceDataSet.PatientPayor
        Dim objPatientPayorIDDataRow As HeroClass.InvoiceDataSet.PatientPayorID
        Dim objPatientIDLocalGuidDataRow1 As HeroClass.InvoiceDataSet.PatientPayorIDType

        objPatientPayorLocalGuidChildRelation1 = objInvoiceDataSet.PatientPayors.ChildRelations(0)
        objPatientPayorIDChildRelation1 = objInvoiceDataSet.PatientPayorIDs.ChildRelations(1)
        ' Reset because it still holds the patient result.
        blnFind = False
        For Each objPatientPayorDataRow In objInvoiceDataSet.PatientPayors
            mblnChanged = True
            ' Once the payor is found, every later payor row is deleted.
            If blnFind Then
                objPatientPayorDataRow.Deleted = True
                Continue For
            End If
            For Each objPatientPayorIDDataRow In objPatientPayorDataRow.GetChildRows(objPatientPayorLocalGuidChildRelation1)
                For Each objPatientIDLocalGuidDataRow1 In objPatientPayorIDDataRow.GetChildRows(objPatientPayorIDChildRelation1)
                    If (objPatientIDLocalGuidDataRow1.Code = "LocalGuid") And (strLastGUID = objPatientPayorIDDataRow.Identifier) Then
                        blnFind = True
                        Exit For
                    End If
                Next
                If blnFind Then
                    Exit For
                End If
            Next
            objPatientPayorDataRow.Deleted = Not blnFind
        Next

        'Add  new patient, ID, LocalGuid, and site
        If (Not mobjPatientPayorDataSet Is Nothing) And blnFind = False Then
            Dim objPaitentPayorNameDataRow As HeroClass.InvoiceDataSet.PatientPayorName
            Dim objPaitentPayorSiteDataRow As HeroClass.InvoiceDataSet.PatientPayorSite
            Dim objPaitentPayorAssignorDataRow As HeroClass.InvoiceDataSet.PatientPayorAssignor
            Dim objNameDataRow As HeroClass.PatientsDataSet.Name

            objPatientPayorDataRow = objInvoiceDataSet.PatientPayors.NewPatientPayor()
            objPatientPayorDataRow.SetParentRow(objInvoiceDataRow)
            objInvoiceDataSet.PatientPayors.AddPatientPayor(objPatientPayorDataRow)
            objPatientPayorDataRow.Deleted = False
            objPatientPayorIDDataRow = objInvoiceDataSet.PatientPayorIDs.NewPatientPayorID
            objPatientPayorIDDataRow.SetParentRow(objPatientPayorDataRow)
            objInvoiceDataSet.PatientPayorIDs.AddPatientPayorID(objPatientPayorIDDataRow)
            objPatientPayorIDDataRow.Identifier = strLastGUID
            objPaitentPayorAssignorDataRow = objInvoiceDataSet.PatientPayorAssignors.NewPatientPayorAssignor()
            objPaitentPayorAssignorDataRow.SetParentRow(objPatientPayorIDDataRow)
            objInvoiceDataSet.PatientPayorAssignors.AddPatientPayorAssignor(objPaitentPayorAssignorDataRow)
            objPaitentPayorAssignorDataRow.Universe = "GUID"
            objPatientIDLocalGuidDataRow1 = objInvoiceDataSet.PatientPayorIDTypes.NewPatientPayorIDType
            objPatientIDLocalGuidDataRow1.SetParentRow(objPatientPayorIDDataRow)
            objInvoiceDataSet.PatientPayorIDTypes.AddPatientPayorIDType(objPatientIDLocalGuidDataRow1)
            objPatientIDLocalGuidDataRow1.Code = "LocalGuid"
            objPatientIDLocalGuidDataRow1.CodeTable = "PATIENTIDTYPE"
            objPaitentPayorSiteDataRow = objInvoiceDataSet.PatientPayorSites.NewPatientPayorSite()
            objPaitentPayorSiteDataRow.SetParentRow(objPatientPayorIDDataRow)
            objInvoiceDataSet.PatientPayorSites.AddPatientPayorSite(objPaitentPayorSiteDataRow)
            objPaitentPayorSiteDataRow._NameSpace = strLastSiteNo
            objPaitentPayorSiteDataRow.Universe = "SITENO"
            objPaitentPayorNameDataRow = objInvoiceDataSet.PatientPayorNames.NewPatientPayorName
            objPaitentPayorNameDataRow.SetParentRow(objPatientPayorDataRow)
            objInvoiceDataSet.PatientPayorNames.AddPatientPayorName(objPaitentPayorNameDataRow)
            ' As with the patient name, the last Name row wins.
            For Each objNameDataRow In mobjPatientPayorDataSet.Names
                objPaitentPayorNameDataRow.LastName = objNameDataRow.LastName
                objPaitentPayorNameDataRow.FirstName = objNameDataRow.FirstName
            Next
        End If

        'Find the insurer ID
        If Not mobjInsurerDataSet Is Nothing Then
            Dim objInsurerIDDataRow As HeroClass.InsurerDataSet.InsurerID
            mblnChanged = True

            ' strLastGUID becomes the Identifier of the last InsurerID row.
            For Each objInsurerIDDataRow In mobjInsurerDataSet.InsurerIDs
                strLastGUID = objInsurerIDDataRow.Identifier
            Next
        End If

        'Delete all insurers except the one with the insurer ID
        Dim objInsurerChildRelation As System.Data.DataRelation
        Dim objInsurersRow As HeroClass.InvoiceDataSet.Insurer
        Dim objInsurerIDRow As HeroClass.InvoiceDataSet.InsurerID

        ' Insurers match on any child InsurerID whose Identifier equals strLastGUID, with no type
        ' check; Exit For leaves the ID loop, and the flag keeps the first match.
        objInsurerChildRelation = objInvoiceDataSet.Insurers.ChildRelations(0)
        blnFind = False
        For Each objInsurersRow In objInvoiceDataSet.Insurers
            mblnChanged = True
            ' Once the insurer is found, every later insurer row is deleted.
            If blnFind Then
                objInsurersRow.Deleted = True
                Continue For
            End If
            For Each objInsurerIDRow In objInsurersRow.GetChildRows(objInsurerChildRelation)
                If (strLastGUID = objInsurerIDRow.Identifier) Then
                    blnFind = True
                    Exit For
                End If
            Next
            objInsurersRow.Deleted = Not blnFind
        Next

        'Add new insurer and insurerID
        If (Not mobjInsurerDataSet Is Nothing) And blnFind = False Then
            objInsurersRow = objInvoiceDataSet.Insurers.NewInsurer()
            objInsurersRow.SetParentRow(objInvoiceDataRow)
            objInvoiceDataSet.Insurers.AddInsurer(objInsurersRow)
            objInsurersRow.Deleted = False
            objInsurerIDRow = objInvoiceDataSet.InsurerIDs.NewInsurerID
            objInsurerIDRow.SetParentRow(objInsurersRow)
            objInvoiceDataSet.InsurerIDs.AddInsurerID(objInsurerIDRow)
            objInsurerIDRow.Identifier = strLastGUID
        End If

        Dim objItemFeeRelation As System.Data.DataRelation
        Dim objItemSuffixRelation As System.Data.DataRelation
        Dim objItemDiagnosisRelation As System.Data.DataRelation
        Dim objItemFeeDataRow As HeroClass.InvoiceDataSet.ItemFee
        Dim objItemSuffixDataRow As HeroClass.InvoiceDataSet.ItemSuffix
        Dim objItemDiagnosisDataRow As HeroClass.InvoiceDataSet.ItemDiagnosis

        ' InvoiceItems relations 0, 1 and 2 lead to fee, suffix and diagnosis rows; index 4 is
        ' used later for results.
        objItemFeeRelation = objInvoiceDataSet.InvoiceItems.ChildRelations(0)
        objItemSuffixRelation = objInvoiceDataSet.InvoiceItems.ChildRelations(1)
        objItemDiagnosisRelation = objInvoiceDataSet.InvoiceItems.ChildRelations(2)

        'Mark all invoice items as deleted
        For Each objItemDataRow In objInvoiceDataSet.InvoiceItems
            mblnChanged = True
            objItemDataRow.Deleted = True
        Next

        For intRow = 0 To Me.ctlGrid.RowCount - 1
            If Me(intRow) Then
                mblnChanged = True
                blnFind = False
                ' An item matches when its date equals grid column 0, one of its fee rows has the
                ' column 1 code, and its suffix agrees with column 3. Example: a row dated D with
                ' fee C and no suffix matches an item dated D with fee C and no suffix rows; an
                ' item with suffixes matches only if its last suffix code equals column 3.
                For Each objItemDataRow In objInvoiceDataSet.InvoiceItems
                    If objItemDataRow.ItemDate = CDate(Me.ctlGrid(intRow, 0)) Then
                        For Each objItemFeeDataRow In objItemDataRow.GetChildRows(objItemFeeRelation)
                            If objItemFeeDataRow.Code = CStr(Me.ctlGrid(intRow, 1)) Then
                                ' An item with no suffix rows matches a row without a suffix.
                                blnFind = Len(CStr(Me.ctlGrid(intRow, 3))) = 0
                                For Each objItemSuffixDataRow In objItemDataRow.GetChildRows(objItemSuffixRelation)
                                    ' blnFind takes the result for the last suffix row.
                                    blnFind = objItemSuffixDataRow.Code = CStr(Me.ctlGrid(intRow, 3))
                                Next
                            End If
                            If blnFind Then
                                Exit For
                            End If
                        Next
                    End If
                    If blnFind Then
                        Exit For
                    End If
                Next
                ' A matched item is un-flagged. Otherwise a new item is created with sequence 0
                ' and one empty fee row, so the fee loop below has a row to fill.
                If blnFind Then
                    objItemDataRow.Deleted = False
                Else
                    'Add new invoice item
                    objItemDataRow = objInvoiceDataSet.InvoiceItems.NewInvoiceItem
                    objItemDataRow.SetParentRow(objInvoiceDataRow)
                    objInvoiceDataSet.InvoiceItems.AddInvoiceItem(objItemDataRow)
                    objItemDataRow.Deleted = False
                    objItemDataRow.SequenceNo = 0
                    'add one new line of item fee data
                    objItemFeeDataRow = objInvoiceDataSet.ItemFees.NewItemFee()
                    objItemFeeDataRow.SetParentRow(objItemDataRow)
                    objInvoiceDataSet.ItemFees.AddItemFee(objItemFeeDataRow)
                End If
                ' Keeps sequence numbers strictly increasing in grid order, from a running maximum
                ' that starts at 0. Example: rows reaching items numbered 5, 0 (new) and 3 end up
                ' as 5 (kept, maximum 5), 6 and 7.
                If objItemDataRow.SequenceNo > intItemResultSequenceNo Then
                    intItemResultSequenceNo = objItemDataRow.SequenceNo
                Else
                    intItemResultSequenceNo += 1
                    objItemDataRow.SequenceNo = intItemResultSequenceNo
                End If
                ' Grid cells are converted implicitly to the column types; a cell that does not
                ' convert throws here.
                objItemDataRow.ItemDate = Me.ctlGrid(intRow, 0)
                objItemDataRow.Quantity = Me.ctlGrid(intRow, 7)
                objItemDataRow.BillAmt = Me.ctlGrid(intRow, 10)
                objItemDataRow.PstAmt = Me.ctlGrid(intRow, 11)
                objItemDataRow.GstAmt = Me.ctlGrid(intRow, 12)
                objItemDataRow.AdjustAmt = Me.ctlGrid(intRow, 13)
                objItemDataRow.Reconcile = Me.ctlGrid(intRow, 15)
                objItemDataRow.ToCds = Me.ctlGrid(intRow, 16)

                ' Every fee row of the item, including one just created, takes the column 1 code
                ' and the ONMOHMRI table.
                For Each objItemFeeDataRow In objItemDataRow.GetChildRows(objItemFeeRelation)
                    objItemFeeDataRow.Code = Me.ctlGrid(intRow, 1)
                    objItemFeeDataRow.CodeTable = "ONMOHMRI"
                Next


                ' GetUpperBound(0) < 0 means the item has no suffix rows yet; one is added only
                ' when column 3 holds a suffix. When the column is empty, existing suffix rows are
                ' not removed; the loop below blanks their code and code table.
                If (Len(CStr(Me.ctlGrid(intRow, 3))) <> 0) And (objItemDataRow.GetChildRows(objItemSuffixRelation).GetUpperBound(0) < 0) Then
                    objItemSuffixDataRow = objInvoiceDataSet.ItemSuffixes.NewItemSuffix
                    objItemSuffixDataRow.SetParentRow(objItemDataRow)
                    objInvoiceDataSet.ItemSuffixes.AddItemSuffix(objItemSuffixDataRow)
                End If

                For Each objItemSuffixDataRow In objItemDataRow.GetChildRows(objItemSuffixRelation)
                    objItemSuffixDataRow.Code = Me.ctlGrid(intRow, 3)
                    objItemSuffixDataRow.Description = Me.ctlGrid(intRow, 4)
                    objItemSuffixDataRow.CodeTable = IIf(Len(objItemSuffixDataRow.Code) <> 0, "SUFFIX", "")
                Next

                ' Diagnosis follows the suffix rule using column 5. A blanked code also clears the
                ' description, while a non-empty code keeps whatever description the row already
                ' had.
                If (Len(CStr(Me.ctlGrid(intRow, 5))) <> 0) And (objItemDataRow.GetChildRows(objItemDiagnosisRelation).GetUpperBound(0) < 0) Then
                    objItemDiagnosisDataRow = objInvoiceDataSet.ItemDiagnosises.NewItemDiagnosis
                    objItemDiagnosisDataRow.SetParentRow(objItemDataRow)
                    objInvoiceDataSet.ItemDiagnosises.AddItemDiagnosis(objItemDiagnosisDataRow)
                End If

                For Each objItemDiagnosisDataRow In objItemDataRow.GetChildRows(objItemDiagnosisRelation)
                    objItemDiagnosisDataRow.Code = Me.ctlGrid(intRow, 5)
                    If Len(objItemDiagnosisDataRow.Code) = 0 Then
                        objItemDiagnosisDataRow.Description = ""
                    End If
                    objItemDiagnosisDataRow.CodeTable = IIf(Len(objItemDiagnosisDataRow.Code) <> 0, "ONMOHICD09", "")
                Next
            End If
        Next
        ' LoadDataSetCds runs after the items are settled and before the status is worked out.
        Me.LoadDataSetCds(objInvoiceDataSet)
        ' Only the last Status row's code counts. With no Status rows, strSiteStatus stays
        ' Nothing, which compares unequal to Archive, so the site status is recomputed.
        For Each objStatus As HeroClass.InvoiceDataSet.Status In objInvoiceDataSet.Statuses
            strSiteStatus = objStatus.Code
        Next

        'Update the site status
        If strSiteStatus <> "Archive" Then
            Dim mblnFound As Boolean
            Dim blnFindUnbilled As Boolean

            ' Both flags become true if any item survived. mblnFound is then narrowed by the
            ' settled test below; blnFindUnbilled is not.
            For Each objItemDataRow In objInvoiceDataSet.InvoiceItems
                If Not objItemDataRow.Deleted Then
                    mblnFound = True
                    blnFindUnbilled = True
                End If
            Next

            Dim objItemResultRelation As System.Data.DataRelation
            Dim objItemResultDataRow As HeroClass.InvoiceDataSet.InvoiceItemResult
            Dim decPaidAmt As Decimal

            objItemResultRelation = objInvoiceDataSet.InvoiceItems.ChildRelations(4)
            For Each objItemDataRow In objInvoiceDataSet.InvoiceItems
                If Not objItemDataRow.Deleted Then
                    decPaidAmt = 0
                    For Each objItemResultDataRow In objItemDataRow.GetChildRows(objItemResultRelation)
                        decPaidAmt += objItemResultDataRow.PaidAmt
                    Next

                    ' An item is settled when it is reconciled, or when its bill amount is nonzero
                    ' and its summed result payments reach bill plus PST plus GST minus
                    ' adjustment. Example: bill 100, PST 8, GST 5 and adjust 10 need 103, so
                    ' payments of 60 and 43 settle it, while 60 and 40 do not.
                    mblnFound = mblnFound And (objItemDataRow.Reconcile Or ((objItemDataRow.BillAmt <> 0) And (decPaidAmt >= (objItemDataRow.BillAmt + objItemDataRow.PstAmt + objItemDataRow.GstAmt - objItemDataRow.AdjustAmt))))
                End If
            Next


            Dim objSiteStatusDataRow As HeroClass.InvoiceDataSet.SiteStatus
            ' At most one SiteStatus row is created; the loop below writes the same code to every
            ' existing row.
            If objInvoiceDataSet.SiteStatuses.Count = 0 Then
                objSiteStatusDataRow = objInvoiceDataSet.SiteStatuses.NewSiteStatus
                objSiteStatusDataRow.SetParentRow(objInvoiceDataRow)
                objInvoiceDataSet.SiteStatuses.AddSiteStatus(objSiteStatusDataRow)
            End If

            For Each objSiteStatusDataRow In objInvoiceDataSet.SiteStatuses
                ' Archive when every surviving item is settled; Hold or Open by the Hold button
                ' when items survive but some are unsettled; Incomplete when none survive. IIf
                ' evaluates all its branches, which here are only constants and a property read.
                objSiteStatusDataRow.Code = IIf(mblnFound, "Archive", IIf(blnFindUnbilled, IIf(btnHold.Pushed, "Hold", "Open"), "Incomplete"))
                objSiteStatusDataRow.CodeTable = "SITESTATUS"
            Next
        End If

        ' RejectChanges reverts every change in the dataset since its last AcceptChanges,
        ' including the header fields and any rows added here, not only this call's edits.
        If Not mblnChanged Then
            objInvoiceDataSet.RejectChanges()
        End If
    End Sub

End Class
