' Runs a Windows form that shows one patient's chart as a set of tabs, each holding a control that
' displays part of a CdsDataSet. The working dataset sits in mobjDataSet and is shared with the
' tabs. mobjOrgDataSet holds the copy that IRecord_Undo restores, and mobjLoadDataSet is the copy
' that IRecord_Compare fills from the screen. IRecord_Save and IRecord_Delete then send that copy,
' so Compare must run before either of them. Tab data is read lazily through IRecord_FetchData,
' which sends a PatientsDataSet built by DataSets, merges the result into both the working and the
' original dataset, and sets a per-tab fetch flag. Change notifications from elsewhere start
' refresh timers; each tick empties one table and rebinds its tab.
Imports HeroClass
''' <summary>
''' The nine HeroClass interfaces are implemented by Private members, so callers reach this form's
''' data and record operations only through those interface types.
''' </summary>
Public Class Patient

  Implements HeroClass._Interface.IAudit
  Implements HeroClass._Interface.ICompare
  Implements HeroClass._Interface.IData
  Implements HeroClass._Interface.IDatas
  Implements HeroClass._Interface.IDefault
  Implements HeroClass._Interface.INotify
  Implements HeroClass._Interface.IPatient
  Implements HeroClass._Interface.IProfile
  Implements HeroClass._Interface.IRecord

  ''' <summary>
  ''' mobjDataSet stays Nothing until the IData.DataSet setter or IRecord_Copy assigns it;
  ''' tabControl_SelectedIndexChanged checks for that before activating any tab.
  ''' </summary>
  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

  End Sub

  ''' <summary>
  ''' mblnOnPastEmr is set by PastEmr and cleared by IRecord_Refresh. While it is True,
  ''' IRecord_Compare skips reading the tabs, FetchDataSub reads nothing, and DisplayLabel appends "
  ''' - Past EMR". mblnOnRefresh is True only during IRecord_Refresh, so that a DataSet setter call
  ''' made in that window reads ByRefresh instead of ByTag.
  ''' </summary>
  Private mblnOnPastEmr, mblnOnRefresh As Boolean
  ''' <summary>
  ''' Handed to Utility.WriteExecute by IRecord_Save.
  ''' </summary>
  Private mblnOverRide As Boolean
  ''' <summary>
  ''' There is one fetch flag per tab view that IRecord_FetchData can read. A flag turns True when
  ''' that view's rows are first read and merged, so later calls for the same view reuse them.
  ''' IData_Clear, IRecord_Refresh and the matching refresh timer set it back to False.
  ''' </summary>
  Private mblnFetchDataContact, mblnFetchDataInsurance, mblnFetchDataAppointment, mblnFetchDataEncounter As Boolean
  Private mblnFetchDataProblem, mblnFetchDataRx, mblnFetchDataRequisition, mblnFetchDataLab As Boolean
  Private mblnFetchDataImmunization, mblnFetchDataAllergy, mblnFetchDataRisk, mblnFetchDataAlert As Boolean
  Private mblnFetchDataFamily, mblnFetchDataRecall, mblnFetchDataTask, mblnFetchDataReferral As Boolean
  ''' <summary>
  ''' Bill and Profile have no flag: FetchData has no per-view case for them, and Profile is read
  ''' through view -1, which is returned without merging.
  ''' </summary>
  Private mblnFetchDataAttachment, mblnFetchDataProgress As Boolean
  ''' <summary>
  ''' mobjDataSet is the live chart bound to the tabs. mobjOrgDataSet is the baseline that
  ''' IRecord_Undo puts back. mobjLoadDataSet is a copy with screen edits applied, built by
  ''' IRecord_Compare and consumed by IRecord_Save and IRecord_Delete.
  ''' </summary>
  Private mobjDataSet, mobjOrgDataSet, mobjLoadDataSet As CdsDataSet

  Private Enum StatusIndex
    Nop = 0
    Active = 1
    InActive = 2
  End Enum

  ''' <summary>
  ''' Builds a one-row-per-table InvoicesDataSet request. An Invoice root row has a SiteNo,
  ''' PatientID, RoleID and DateRange child, each filled from the registry, the chart's LocalGuid
  ''' ID, the provider's role and the two dates. IRecord_FetchData sends this request for report
  ''' type 10001.
  ''' </summary>
  Public Shared Function Invoices(ByVal objCdsDataSet As CdsDataSet, ByVal objProviderDataSet As ProviderDataSet, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strModify As String) As DataSet
    '***********************************************************************
    ' Functions
    '    Create a patients dataset for Router
    '
    '***********************************************************************
    Dim objDataSet As New InvoicesDataSet
    Dim objInvoice As InvoicesDataSet.Invoice
    Dim objSiteNo As InvoicesDataSet.SiteNo
    Dim objNewPatientID As InvoicesDataSet.PatientID
    Dim objRoleID As InvoicesDataSet.RoleID
    Dim objDateRange As InvoicesDataSet.DateRange
    Dim objRelation As System.Data.DataRelation
    Dim objProviderRoleID As ProviderDataSet.RoleID
    Dim objPatientId As CdsDataSet.PatientID
    Dim objPatientIdType As CdsDataSet.PatientIDType
    Dim intN As Integer

    ' Constraints are off so rows can be added first and filled afterwards. The returned dataset
    ' keeps constraints off.
    objDataSet.EnforceConstraints = False

    'Invoice
    objInvoice = objDataSet.Invoices.NewInvoice
    objDataSet.Invoices.AddInvoice(objInvoice)
    ' Len of an empty or Nothing string is 0, which converts to False, so ModifyRead is left unset
    ' unless a modifier is given.
    If Len(strModify) Then
      objInvoice.ModifyRead = strModify
    End If

    'Site
    objSiteNo = objDataSet.SiteNos.NewSiteNo
    objSiteNo.SetParentRow(objInvoice)
    objDataSet.SiteNos.AddSiteNo(objSiteNo)
    ' The registry key must exist: OpenSubKey returns Nothing when it does not, and the GetValue
    ' call would then fail. Using disposes the key after the single read.
    Using objRegistryKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
      objSiteNo._NameSpace = CStr(objRegistryKey.GetValue("SiteNo"))
    End Using

    'Patient
    objNewPatientID = objDataSet.PatientIDs.NewPatientID
    objNewPatientID.SetParentRow(objInvoice)
    objDataSet.PatientIDs.AddPatientID(objNewPatientID)
    ' ChildRelations(1) of CdsDataSet.PatientIDs is the relation to PatientIDType rows; the same
    ' index is used with that cast throughout this file.
    objRelation = objCdsDataSet.PatientIDs.ChildRelations(1)
    ' Every PatientID is scanned. If several carry a LocalGuid type, the last one wins; if none
    ' does, Identifier is never assigned.
    For Each objPatientId In objCdsDataSet.PatientIDs
      For intN = 0 To objPatientId.GetChildRows(objRelation).Length - 1
        objPatientIdType = DirectCast(objPatientId.GetChildRows(objRelation)(intN), CdsDataSet.PatientIDType)
        If objPatientIdType.Code = "LocalGuid" Then
          objNewPatientID.Identifier = objPatientId.Identifier
        End If
      Next intN
    Next objPatientId

    'Provider
    objRoleID = objDataSet.RoleIDs.NewRoleID
    objRoleID.SetParentRow(objInvoice)
    objDataSet.RoleIDs.AddRoleID(objRoleID)
    ' The provider's RoleIDs overwrite one another, so the last row's Identifier is sent. An empty
    ' provider dataset leaves the field unset.
    For Each objProviderRoleID In objProviderDataSet.RoleIDs
      objRoleID.Identifier = objProviderRoleID.Identifier
    Next objProviderRoleID

    'Date Range
    objDateRange = objDataSet.DateRanges.NewDateRange
    objDateRange.SetParentRow(objInvoice)
    objDataSet.DateRanges.AddDateRange(objDateRange)
    ' .Date drops the time of day: a begin value of 14:30 on some day is sent as midnight of that
    ' day. The end date gets the same treatment.
    objDateRange.BegDate = dtmBegDate.Date
    objDateRange.EndDate = dtmEndDate.Date

    Invoices = objDataSet
  End Function

  ''' <summary>
  ''' Merges a read result into an existing chart dataset and returns the destination, cast to
  ''' CdsDataSet. Both arguments must really be CdsDataSets. The source is changed in place: its
  ''' Names and PatientIDs go through DataProcess.DeleteTable and AcceptChanges, so the merge does
  ''' not lay a second copy of those rows over the destination's.
  ''' </summary>
  Public Shared Function Merge(ByVal objSrcDataSet As DataSet, ByVal objDstDataSet As DataSet) As CdsDataSet
    '***********************************************************************
    ' Functions
    '    Merge changes for patients
    '
    ' Arguments
    '        - objSrcDataSet - Source dataset
    '        - objDstDataSet - Destination dataset
    '***********************************************************************
    Dim objCdsDataSet As CdsDataSet = DirectCast(objSrcDataSet, CdsDataSet)
    Dim objDataProcess As New DataProcess

    'Names & PatientIDs will be recreated for patients
    objDataProcess.DeleteTable(objCdsDataSet.Names)
    objDataProcess.DeleteTable(objCdsDataSet.PatientIDs)
    objCdsDataSet.AcceptChanges()
    ' Rows without a key of their own (a role's IDs, a record's numbers) that the read brings again under their parent take
    ' the place of the ones the destination has there, which Merge would keep beside them.
    For Each objTable As DataTable In objDstDataSet.Tables
      ' Only keyless tables whose first parent relation leads to a keyed table are handled. Any
      ' further parent relations of the table are ignored.
      If objTable.PrimaryKey.Length = 0 AndAlso objTable.ParentRelations.Count AndAlso objTable.ParentRelations(0).ParentTable.PrimaryKey.Length Then
        ' The parent table is looked up in the source by name, so the source must carry a table
        ' with the same name as the destination's parent.
        Dim objSrcParent As DataTable = objCdsDataSet.Tables(objTable.ParentRelations(0).ParentTable.TableName)
        ' Select() returns an array snapshot, so rows can be removed from the table while the loop
        ' walks it.
        For Each objRow As DataRow In objTable.Select()
          Dim objParent As DataRow = objRow.GetParentRow(objTable.ParentRelations(0))
          ' A keyless destination row is dropped when its parent's key value is also present in
          ' the source. Example: the destination has IDs X1 and X2 under role R1, and the source
          ' brings R1 back with ID X3. X1 and X2 are removed and the merge adds X3. IDs under a
          ' role R2 that is absent from the source stay. Only the first key column's value is used
          ' for the lookup.
          If objParent IsNot Nothing AndAlso objSrcParent.Rows.Find(objParent(objSrcParent.PrimaryKey(0).ColumnName)) IsNot Nothing Then objTable.Rows.Remove(objRow)
        Next
      End If
    Next
    ' DataSet.Merge matches rows by primary key and appends rows of keyless tables, which is why
    ' the matching keyless rows were removed just above.
    objDstDataSet.Merge(objCdsDataSet)
    Merge = CType(objDstDataSet, CdsDataSet)
  End Function

  ''' <summary>Empties a table and, first, the tables under it.</summary>
  Private Shared Sub ClearTable(ByVal objTable As DataTable)
    For Each objRelation As DataRelation In objTable.ChildRelations
      ClearTable(objRelation.ChildTable)
    Next
    objTable.Clear()
  End Sub

#Region "IPatient"

  ''' <summary>
  ''' These IPatient properties store nothing on the form; each one reads or writes the matching
  ''' member of the Demographic control.
  ''' </summary>
  ReadOnly Property Provider() As ProviderDataSet
    Get
      Provider = Demographic.Provider
    End Get
  End Property

  WriteOnly Property HealthNo() As String
    Set(ByVal Value As String)
      Demographic.HealthNo = Value
    End Set
  End Property

  WriteOnly Property Version() As String
    Set(ByVal Value As String)
      Demographic.Version = Value
    End Set
  End Property

  WriteOnly Property Sex() As String
    Set(ByVal Value As String)
      Demographic.Sex = Value
    End Set
  End Property

  WriteOnly Property BirthDate() As Date
    Set(ByVal Value As Date)
      Demographic.BirthDate = Value
    End Set
  End Property

  WriteOnly Property ExpiryDate() As Date
    Set(ByVal Value As Date)
      Demographic.ExpiryDate = Value
    End Set
  End Property

  ''' <summary>
  ''' Loads a chart read from a file as both the baseline and the live data. mobjOrgDataSet must be
  ''' set before IRecord_Undo, because Undo copies it into mobjDataSet; after that both fields refer
  ''' to the same dataset instance. The flag is raised first so that Undo's DisplayLabel already
  ''' shows " - Past EMR". TabControlDataSet runs last so the tab icons reflect the file's CdsInfos
  ''' row.
  ''' </summary>
  Public Sub PastEmr(ByVal objDataSet As CdsDataSet)
    '***********************************************************************
    ' Functions
    '    Integrate past emr into the patient file
    '
    ' Arguments
    '    objDataSet - Past emr from file
    '***********************************************************************
    mobjOrgDataSet = objDataSet
    mblnOnPastEmr = True
    IRecord_Undo()
    TabControlDataSet()
  End Sub

#End Region

#Region "Referral Form"

  ''' <summary>
  ''' Opens the application's subkey under HKEY_LOCAL_MACHINE read-only. Each access opens a new key
  ''' object that the caller must dispose, as Invoices does with Using, and the result is Nothing if
  ''' the subkey is absent.
  ''' </summary>
  Private Shared ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
    '***********************************************************************
    ' Property:  RegistryKeyLocalMachine
    '
    ' Functions: Get HERO application registry key
    '***********************************************************************
    Get
            RegistryKeyLocalMachine = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
    End Get
  End Property

#End Region

#Region "Private Methods"

  ''' <summary>
  ''' Decides whether a notification concerns this chart. A Nothing dataset counts as covered, which
  ''' lets INotify_Notify react when only one of its two datasets is supplied. When the chart has no
  ''' PatientIDs the result stays False. Otherwise the result is True if any PatientID row of the
  ''' incoming typed dataset has the chart's LocalGuid identifier. The dataset must be the typed
  ''' class that matches intNotifyType, or the CType fails. Notify types not listed below give
  ''' False.
  ''' </summary>
  Private Function IsCovered(ByVal intNotifyType As Integer, ByVal objDataSet As DataSet) As Boolean
    '***********************************************************************
    ' Function:    IsCovered
    '
    ' Description: Return whether a table is covered
    '
    ' Parameters:  intNotifyType - Dataset notify type
    '              objDataSet - Dataset
    '
    ' Returns:     True - Covered
    '***********************************************************************
    Dim objPatientID As CdsDataSet.PatientID
    Dim objRelation As System.Data.DataRelation
    Dim strIdentifier As String
    Dim objPatientIDType As CdsDataSet.PatientIDType
    Dim objAppointmentPatientID As AppointmentDataSet.PatientID
    Dim objInvoicePatientID As InvoiceDataSet.PatientID
    Dim objEncounterPatientID As EncounterDataSet.PatientID
    Dim objRxPatientID As RxDataSet.PatientID
    Dim objRequisitionPatientID As RequisitionDataSet.PatientID
    Dim objLabPatientID As LabDataSet.PatientID
    Dim objTaskPatientID As TaskDataSet.PatientID
    Dim objReferralPatientID As ReferralDataSet.PatientID
    Dim objAttachmentPatientID As AttachmentDataSet.PatientID
    Dim objPaymentPatientID As PaymentDataSet.PatientID

    If objDataSet Is Nothing Then
      IsCovered = True
    ElseIf mobjDataSet.PatientIDs.Count Then
      'Get local guid
      objRelation = mobjDataSet.PatientIDs.ChildRelations(1)
      ' The last LocalGuid ID found is used for the comparison below.
      For Each objPatientID In mobjDataSet.PatientIDs
        For Each objPatientIDType In objPatientID.GetChildRows(objRelation)
          If objPatientIDType.Code = "LocalGuid" Then
            strIdentifier = objPatientID.Identifier
          End If
        Next objPatientIDType
      Next objPatientID

      'Does table support patient
      Select Case intNotifyType
        ' Or does not short-circuit and the loops do not exit early, so every row is visited; one
        ' match makes the result True. Example: incoming IDs "A" and "B" with chart ID "B" gives
        ' False Or False, then False Or True, so the result is True.
        Case NotifyIndex.Appointment
          For Each objAppointmentPatientID In CType(objDataSet, AppointmentDataSet).PatientIDs
            IsCovered = IsCovered Or (strIdentifier = objAppointmentPatientID.Identifier)
          Next objAppointmentPatientID
        Case NotifyIndex.Invoice
          For Each objInvoicePatientID In CType(objDataSet, InvoiceDataSet).PatientIDs
            IsCovered = IsCovered Or (strIdentifier = objInvoicePatientID.Identifier)
          Next objInvoicePatientID
        Case NotifyIndex.Encounter
          For Each objEncounterPatientID In CType(objDataSet, EncounterDataSet).PatientIDs
            IsCovered = IsCovered Or (strIdentifier = objEncounterPatientID.Identifier)
          Next objEncounterPatientID
        Case NotifyIndex.Rx
          For Each objRxPatientID In CType(objDataSet, RxDataSet).PatientIDs
            IsCovered = IsCovered Or (strIdentifier = objRxPatientID.Identifier)
          Next objRxPatientID
        Case NotifyIndex.Requisition
          For Each objRequisitionPatientID In CType(objDataSet, RequisitionDataSet).PatientIDs
            IsCovered = IsCovered Or (strIdentifier = objRequisitionPatientID.Identifier)
          Next objRequisitionPatientID
        Case NotifyIndex.Lab
          For Each objLabPatientID In CType(objDataSet, LabDataSet).PatientIDs
            IsCovered = IsCovered Or (strIdentifier = objLabPatientID.Identifier)
          Next objLabPatientID
        Case NotifyIndex.Task
          For Each objTaskPatientID In CType(objDataSet, TaskDataSet).PatientIDs
            IsCovered = IsCovered Or (strIdentifier = objTaskPatientID.Identifier)
          Next objTaskPatientID
        Case NotifyIndex.Referral
          For Each objReferralPatientID In CType(objDataSet, ReferralDataSet).PatientIDs
            IsCovered = IsCovered Or (strIdentifier = objReferralPatientID.Identifier)
          Next objReferralPatientID
        Case NotifyIndex.Attachment
          For Each objAttachmentPatientID In CType(objDataSet, AttachmentDataSet).PatientIDs
            IsCovered = IsCovered Or (strIdentifier = objAttachmentPatientID.Identifier)
          Next objAttachmentPatientID
        Case NotifyIndex.Payment
          For Each objPaymentPatientID In CType(objDataSet, PaymentDataSet).PatientIDs
            IsCovered = IsCovered Or (strIdentifier = objPaymentPatientID.Identifier)
          Next objPaymentPatientID
      End Select
    End If
  End Function

  ''' <summary>
  ''' Sets each tab's icon from the first CdsInfos row, passing the category value straight to the
  ''' tab as its image index. The profile and progress tabs summarise several categories. Without a
  ''' CdsInfos row every tab is reset to None. tabDemographic is not touched by either branch.
  ''' </summary>
  Private Sub TabControlDataSet()
    '***********************************************************************
    ' Sub:         TabControlDataSet
    '
    ' Description: Adjust tab control images based on dataset
    '
    ' Parameters:  None
    ' 
    ' Returns:     None
    '***********************************************************************
    Dim objCdsInfo As CdsDataSet.CdsInfo
    Dim intImageIndex As Integer

    ' A non-zero count converts to True. Only row 0 is read, even if more rows exist.
    If mobjDataSet.CdsInfos.Count Then
      objCdsInfo = mobjDataSet.CdsInfos(0)

      TabPageImageIndex(tabContact, objCdsInfo.Contact)
      TabPageImageIndex(tabInsurance, objCdsInfo.Insurance)
      TabPageImageIndex(tabAppointment, objCdsInfo.Appointment)
      TabPageImageIndex(tabBill, objCdsInfo.Invoice)
      TabPageImageIndex(tabEncounter, objCdsInfo.Encounter)
      TabPageImageIndex(tabProblem, objCdsInfo.Problem)
      TabPageImageIndex(tabRx, objCdsInfo.Rx)
      TabPageImageIndex(tabRequisition, objCdsInfo.Requisition)
      TabPageImageIndex(tabLab, objCdsInfo.Lab)
      TabPageImageIndex(tabImmunization, objCdsInfo.Immunize)
      TabPageImageIndex(tabAllergy, objCdsInfo.Allergy)
      TabPageImageIndex(tabRisk, objCdsInfo.Risk)
      TabPageImageIndex(tabAlert, objCdsInfo.Alert)
      TabPageImageIndex(tabFamily, objCdsInfo.Family)
      TabPageImageIndex(tabRecall, objCdsInfo.Recall)
      TabPageImageIndex(tabTask, objCdsInfo.Task)
      TabPageImageIndex(tabReferral, objCdsInfo.Referral)
      TabPageImageIndex(tabAttachment, objCdsInfo.Attachment)

      'Cpp
      intImageIndex = 0
      If objCdsInfo.Problem = CdsDataSet.InfoCategory.Alert Then intImageIndex = CdsDataSet.InfoCategory.Alert
      If objCdsInfo.Rx = CdsDataSet.InfoCategory.Alert Then intImageIndex = CdsDataSet.InfoCategory.Alert
      If objCdsInfo.Allergy = CdsDataSet.InfoCategory.Alert Then intImageIndex = CdsDataSet.InfoCategory.Alert
      If objCdsInfo.Alert = CdsDataSet.InfoCategory.Alert Then intImageIndex = CdsDataSet.InfoCategory.Alert
      If objCdsInfo.Risk = CdsDataSet.InfoCategory.Alert Then intImageIndex = CdsDataSet.InfoCategory.Alert
      If objCdsInfo.Family = CdsDataSet.InfoCategory.Alert Then intImageIndex = CdsDataSet.InfoCategory.Alert
      If objCdsInfo.Problem = CdsDataSet.InfoCategory.Information Then intImageIndex = CdsDataSet.InfoCategory.Information
      If objCdsInfo.Rx = CdsDataSet.InfoCategory.Information Then intImageIndex = CdsDataSet.InfoCategory.Information
      If objCdsInfo.Allergy = CdsDataSet.InfoCategory.Information Then intImageIndex = CdsDataSet.InfoCategory.Information
      If objCdsInfo.Alert = CdsDataSet.InfoCategory.Information Then intImageIndex = CdsDataSet.InfoCategory.Information
      If objCdsInfo.Risk = CdsDataSet.InfoCategory.Information Then intImageIndex = CdsDataSet.InfoCategory.Information
      If objCdsInfo.Family = CdsDataSet.InfoCategory.Information Then intImageIndex = CdsDataSet.InfoCategory.Information
      TabPageImageIndex(tabProfile, intImageIndex)

      'Progress
      intImageIndex = 0
      ' Same priority as the profile summary, over the progress-related categories: Information
      ' beats Alert, and 0 is used when neither occurs.
      If objCdsInfo.Appointment = CdsDataSet.InfoCategory.Alert Then intImageIndex = CdsDataSet.InfoCategory.Alert
      If objCdsInfo.Encounter = CdsDataSet.InfoCategory.Alert Then intImageIndex = CdsDataSet.InfoCategory.Alert
      If objCdsInfo.Rx = CdsDataSet.InfoCategory.Alert Then intImageIndex = CdsDataSet.InfoCategory.Alert
      If objCdsInfo.Requisition = CdsDataSet.InfoCategory.Alert Then intImageIndex = CdsDataSet.InfoCategory.Alert
      If objCdsInfo.Lab = CdsDataSet.InfoCategory.Alert Then intImageIndex = CdsDataSet.InfoCategory.Alert
      If objCdsInfo.Task = CdsDataSet.InfoCategory.Alert Then intImageIndex = CdsDataSet.InfoCategory.Alert
      If objCdsInfo.Referral = CdsDataSet.InfoCategory.Alert Then intImageIndex = CdsDataSet.InfoCategory.Alert
      If objCdsInfo.Attachment = CdsDataSet.InfoCategory.Alert Then intImageIndex = CdsDataSet.InfoCategory.Alert
      If objCdsInfo.Appointment = CdsDataSet.InfoCategory.Information Then intImageIndex = CdsDataSet.InfoCategory.Information
      If objCdsInfo.Encounter = CdsDataSet.InfoCategory.Information Then intImageIndex = CdsDataSet.InfoCategory.Information
      If objCdsInfo.Rx = CdsDataSet.InfoCategory.Information Then intImageIndex = CdsDataSet.InfoCategory.Information
      If objCdsInfo.Requisition = CdsDataSet.InfoCategory.Information Then intImageIndex = CdsDataSet.InfoCategory.Information
      If objCdsInfo.Lab = CdsDataSet.InfoCategory.Information Then intImageIndex = CdsDataSet.InfoCategory.Information
      If objCdsInfo.Task = CdsDataSet.InfoCategory.Information Then intImageIndex = CdsDataSet.InfoCategory.Information
      If objCdsInfo.Referral = CdsDataSet.InfoCategory.Information Then intImageIndex = CdsDataSet.InfoCategory.Information
      If objCdsInfo.Attachment = CdsDataSet.InfoCategory.Information Then intImageIndex = CdsDataSet.InfoCategory.Information
      TabPageImageIndex(tabProgress, intImageIndex)

      ' The OmdCds tab takes its category directly, with no summary.
      TabPageImageIndex(tabOmdCds, objCdsInfo.OmdCds)
    Else
      ' A chart without a CdsInfos row, such as a new patient, gets no category icon on any of
      ' these tabs.
      TabPageImageIndex(tabContact, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabInsurance, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabAppointment, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabBill, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabEncounter, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabProblem, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabRx, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabRequisition, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabLab, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabImmunization, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabAllergy, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabRisk, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabAlert, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabFamily, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabRecall, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabTask, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabReferral, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabAttachment, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabProfile, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabProgress, CdsDataSet.InfoCategory.None)
      TabPageImageIndex(tabOmdCds, CdsDataSet.InfoCategory.None)
    End If
  End Sub

  ''' <summary>
  ''' Every tab icon change in this form goes through here. Callers pass InfoCategory values, so
  ''' those values double as image list indexes.
  ''' </summary>
  Private Sub TabPageImageIndex(ByVal tabPage As TabPage, ByVal intImageIndex As Integer)
    '***********************************************************************
    ' Function:    TabPageImageIndex
    '
    ' Description: Adjust tab page image
    '
    ' Parameters:  tabPage - Tab page
    '              intImageIndex - Image Index
    '
    ' Returns:     None
    '***********************************************************************
    'Assigning the same value causes tab page to flash!
    If Not tabPage.ImageIndex = intImageIndex Then
      tabPage.ImageIndex = intImageIndex   'Must exist at 0, 1 and 2
    End If
  End Sub

#End Region

  ''' <summary>
  ''' The patient is released from HeroApplication before the form itself is.
  ''' </summary>
  Private Sub Patient_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
    HeroApplication.ClosePatient(Me)
    HeroApplication.CloseForm(Me)
  End Sub

  ''' <summary>
  ''' The close is cancelled when HeroApplication.ClosingForm returns True.
  ''' </summary>
  Private Sub Patient_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
    e.Cancel = HeroApplication.ClosingForm(Me)
  End Sub

  ''' <summary>
  ''' Tabs are enabled by application mode: the Alert tab is always on, Recall and OmdCds follow
  ''' IsFhn, and the others listed follow IsCms. Demographic, Contact, Insurance, Appointment and
  ''' Bill keep their designer setting. tabControl_SelectedIndexChanged checks the same conditions
  ''' before activating a tab.
  ''' </summary>
  Private Sub Patient_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    tabEncounter.Enabled = HeroApplication.IsCms
    tabProblem.Enabled = HeroApplication.IsCms
    tabRx.Enabled = HeroApplication.IsCms
    tabRequisition.Enabled = HeroApplication.IsCms
    tabLab.Enabled = HeroApplication.IsCms
    tabImmunization.Enabled = HeroApplication.IsCms
    tabAllergy.Enabled = HeroApplication.IsCms
    tabRisk.Enabled = HeroApplication.IsCms
    tabAlert.Enabled = True 'Cms / Symphony
    tabFamily.Enabled = HeroApplication.IsCms
    tabRecall.Enabled = HeroApplication.IsFhn
    tabTask.Enabled = HeroApplication.IsCms
    tabReferral.Enabled = HeroApplication.IsCms
    tabAttachment.Enabled = HeroApplication.IsCms
    tabProfile.Enabled = HeroApplication.IsCms
    tabProgress.Enabled = HeroApplication.IsCms
    tabOmdCds.Enabled = HeroApplication.IsFhn
  End Sub

  ''' <summary>
  ''' The tab control fills the client area below its own top edge; HeroApplication is told about
  ''' the resize only when the form is an MDI child.
  ''' </summary>
  Private Sub Patient_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
    tabControl.Width = ClientSize.Width
    tabControl.Height = ClientSize.Height - tabControl.Top

    If Not MdiParent Is Nothing Then
      HeroApplication.ResizeForm(Me)
    End If
  End Sub

  ''' <summary>
  ''' Activates the control on the newly selected tab, but only after a chart dataset exists. Each
  ''' line is a separate If, and And does not short-circuit, so IsCms or IsFhn is evaluated on every
  ''' line even though at most one tab can match. Bill gets an extra False argument, Profile and
  ''' OmdCds take none, and the Demographic tab is not activated here.
  ''' </summary>
  Private Sub tabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabControl.SelectedIndexChanged
    If Not mobjDataSet Is Nothing Then
      If tabControl.SelectedTab.Equals(tabContact) Then Contact.Activate(OperationType.ByTag)
      If tabControl.SelectedTab.Equals(tabInsurance) Then Insurance.Activate(OperationType.ByTag)
      If tabControl.SelectedTab.Equals(tabAppointment) Then Appointment.Activate(OperationType.ByTag)
      If tabControl.SelectedTab.Equals(tabBill) Then Bill.Activate(OperationType.ByTag, False)
      If tabControl.SelectedTab.Equals(tabEncounter) And HeroApplication.IsCms Then Encounter.Activate(OperationType.ByTag)
      If tabControl.SelectedTab.Equals(tabProblem) And HeroApplication.IsCms Then Problem.Activate(OperationType.ByTag)
      If tabControl.SelectedTab.Equals(tabRx) And HeroApplication.IsCms Then Rx.Activate(OperationType.ByTag)
      If tabControl.SelectedTab.Equals(tabRequisition) And HeroApplication.IsCms Then Requisition.Activate(OperationType.ByTag)
      If tabControl.SelectedTab.Equals(tabLab) And HeroApplication.IsCms Then Lab.Activate(OperationType.ByTag)
      If tabControl.SelectedTab.Equals(tabImmunization) And HeroApplication.IsCms Then Immunization.Activate(OperationType.ByTag)
      If tabControl.SelectedTab.Equals(tabAllergy) And HeroApplication.IsCms Then Allergy.Activate(OperationType.ByTag)
      If tabControl.SelectedTab.Equals(tabRisk) And HeroApplication.IsCms Then Risk.Activate(OperationType.ByTag)
      If tabControl.SelectedTab.Equals(tabAlert) Then Alert.Activate(OperationType.ByTag)
      If tabControl.SelectedTab.Equals(tabFamily) And HeroApplication.IsCms Then Family.Activate(OperationType.ByTag)
      If tabControl.SelectedTab.Equals(tabRecall) And HeroApplication.IsFhn Then Recall.Activate(OperationType.ByTag)
      If tabControl.SelectedTab.Equals(tabTask) And HeroApplication.IsCms Then Task.Activate(OperationType.ByTag)
      If tabControl.SelectedTab.Equals(tabReferral) And HeroApplication.IsCms Then Referral.Activate(OperationType.ByTag)
      If tabControl.SelectedTab.Equals(tabAttachment) And HeroApplication.IsCms Then Attachment.Activate(OperationType.ByTag)
      If tabControl.SelectedTab.Equals(tabProfile) And HeroApplication.IsCms Then Profile.Activate()
      If tabControl.SelectedTab.Equals(tabProgress) And HeroApplication.IsCms Then Progress.Activate(OperationType.ByTag)
      If tabControl.SelectedTab.Equals(tabOmdCds) And HeroApplication.IsFhn Then OmdCds.Activate()
    End If
  End Sub

#Region " IAudit "

  ''' <summary>
  ''' Supplies the audit request for the current chart and tab. For a chart without PatientIDs it
  ''' sets blnNew and returns False. Otherwise it returns the LocalGuid identifier and the name of
  ''' the selected tab's control as strTag, then chooses strModifyRead by tab. Example: on the Rx
  ''' tab with blnEdit False, strModifyRead becomes Rx.Name; with blnEdit True it becomes "ByTag".
  ''' Tabs not listed in the Select leave strModifyRead as the caller passed it.
  ''' </summary>
  Private Function IAudit_LoadInfo(ByVal blnEdit As Boolean, ByRef blnNew As Boolean, ByRef strIdentifier As String, ByRef strTag As String, ByRef strModifyRead As String) As Boolean Implements _Interface.IAudit.LoadInfo
    '***********************************************************************
    ' Function:    LoadInfo
    '
    ' Description: Pass back new, edited or deleted row
    '
    ' Parameters:  blnEdit - Ok to Edit?
    '              blnNew - New?
    '              strIdentifier - Audit identifier
    '              strTag - Audit subset
    '              strModifyRead - Read options flag
    '
    ' Returns:     Passed back blnNew, strIdentifier, strTag and strModifyRead
    '
    ' True - OK
    ' False - ID not selected
    '***********************************************************************
    Dim objPatientID As CdsDataSet.PatientID
    Dim objRelation As System.Data.DataRelation
    Dim objPatientIDType As CdsDataSet.PatientIDType

    IAudit_LoadInfo = False
    If mobjDataSet.PatientIDs.Count = 0 Then
      blnNew = True
    Else
      IAudit_LoadInfo = True
      'Get identifier
      objRelation = mobjDataSet.PatientIDs.ChildRelations(1)
      For Each objPatientID In mobjDataSet.PatientIDs
        For Each objPatientIDType In objPatientID.GetChildRows(objRelation)
          If objPatientIDType.Code = "LocalGuid" Then
            strIdentifier = objPatientID.Identifier
          End If
        Next objPatientIDType
      Next objPatientID
      ' The selected tab must host at least one control. Item(0) is taken as the tab's view, and
      ' its Name is what the Case lines below compare.
      strTag = tabControl.SelectedTab.Controls.Item(0).Name

      Select Case strTag
        'no tag
        Case Profile.Name, Progress.Name, OmdCds.Name
          ' blnNew is not changed on this path, so the result is whatever value the caller passed
          ' in for it.
          IAudit_LoadInfo = blnNew
          'retrieve from database
        Case Bill.Name, Lab.Name
          strModifyRead = strTag
          'tag + read
        Case Rx.Name, Referral.Name, Encounter.Name, _
             Requisition.Name, Attachment.Name, _
             Appointment.Name, Task.Name
          ' IIf returns Object; the value is converted to String on assignment.
          strModifyRead = IIf(blnEdit, "ByTag", strTag)
      End Select
    End If
  End Function

#End Region

#Region "ICompare"

  ''' <summary>
  ''' Returns True when the incoming dataset identifies the same patient as this chart. Its
  ''' identifier is taken from its first PatientID row and replaced by a LocalGuid row's identifier
  ''' when there is one. Example: rows HealthNo "123" then LocalGuid "G1" give "123", then "G1", and
  ''' the result is True if the chart's LocalGuid is "G1". Datasets of other types leave the
  ''' identifier unset. A chart without PatientIDs always gives False, because DataSets then builds
  ''' an empty request.
  ''' </summary>
  Private Function ICompare_Compare(ByVal objInDataSet As System.Data.DataSet) As Boolean Implements _Interface.ICompare.Compare
    '***********************************************************************
    ' Function:    Compare
    '
    ' Description: Compare a dataset with main dataset for changes.
    '              Generate Notify if insert row into main dataset.
    '
    ' Parameters:  objInDataSet - Dataset
    '
    ' Returns:     True - Data changed or in source that is not in destination
    '              False - Not changed
    '***********************************************************************
    Dim objPatientsDataSet As PatientsDataSet
    Dim objSrcDataSet As PatientsDataSet
    Dim objSrcPatientID As PatientsDataSet.PatientID
    Dim objSrcRelation As System.Data.DataRelation
    Dim strIdentifier As String
    Dim objSrcPatientIDType As PatientsDataSet.PatientIDType
    Dim objStdDataSet As CdsDataSet
    Dim objStdDataSetPatientID As CdsDataSet.PatientID
    Dim objStdRelation As System.Data.DataRelation
    Dim objStdPatientIDType As CdsDataSet.PatientIDType
    Dim objPatientID As PatientsDataSet.PatientID
    Dim objRelation As System.Data.DataRelation
    Dim objPatientIDType As PatientsDataSet.PatientIDType

    'Get local guid for dataset
    If TypeOf objInDataSet Is PatientsDataSet Then
      objSrcDataSet = CType(objInDataSet, PatientsDataSet)
      ' In a PatientsDataSet the PatientIDType relation is ChildRelations(0), while in a
      ' CdsDataSet it is ChildRelations(1), as the next block uses.
      objSrcRelation = objSrcDataSet.PatientIDs.ChildRelations(0)
      For Each objSrcPatientID In objSrcDataSet.PatientIDs
        ' The length check is True only until a non-empty identifier has been taken, so the first
        ' such row supplies the fallback.
        If Len(strIdentifier) = 0 Then strIdentifier = objSrcPatientID.Identifier
        For Each objSrcPatientIDType In objSrcPatientID.GetChildRows(objSrcRelation)
          If objSrcPatientIDType.Code = "LocalGuid" Then
            strIdentifier = objSrcPatientID.Identifier
          End If
        Next objSrcPatientIDType
      Next objSrcPatientID
    End If

    'Get local guid for standardized dataset
    If TypeOf objInDataSet Is CdsDataSet Then
      objStdDataSet = CType(objInDataSet, CdsDataSet)
      objStdRelation = objStdDataSet.PatientIDs.ChildRelations(1)
      For Each objStdDataSetPatientID In objStdDataSet.PatientIDs
        If Len(strIdentifier) = 0 Then strIdentifier = objStdDataSetPatientID.Identifier
        For Each objStdPatientIDType In objStdDataSetPatientID.GetChildRows(objStdRelation)
          If objStdPatientIDType.Code = "LocalGuid" Then
            strIdentifier = objStdDataSetPatientID.Identifier
          End If
        Next objStdPatientIDType
      Next objStdDataSetPatientID
    End If

    ' DataSets builds a new PatientsDataSet from mobjDataSet on every call; only its LocalGuid row
    ' takes part in the comparison.
    objPatientsDataSet = DirectCast(DataSets, PatientsDataSet)
    objRelation = objPatientsDataSet.PatientIDs.ChildRelations(0)
    For Each objPatientID In objPatientsDataSet.PatientIDs
      For Each objPatientIDType In objPatientID.GetChildRows(objRelation)
        If objPatientIDType.Code = "LocalGuid" Then
          ICompare_Compare = ICompare_Compare Or (objPatientID.Identifier = strIdentifier)
        End If
      Next objPatientIDType
    Next objPatientID
  End Function

#End Region

#Region "IData"

  ''' <summary>
  ''' Binds a chart to the form. Get returns the live dataset. Set takes a CdsDataSet as it is,
  ''' keeping the caller's instance, and stores a Copy as the baseline. Any other dataset is treated
  ''' as a read request and replaced by the CdsDataSet that Utility.ReadExecute returns. A
  ''' CdsDataSet without PatientIDs only refreshes the label and returns before any tab is bound.
  ''' </summary>
  Private Property DataSet() As System.Data.DataSet Implements _Interface.IData.DataSet
    '****************************************************************************
    '
    ' Public Property: DataSet
    '
    ' Description: Get/Set the data over the control.
    '
    '****************************************************************************
    Get
      DataSet = mobjDataSet
    End Get
    Set(ByVal Value As System.Data.DataSet)
      If TypeOf Value Is CdsDataSet Then
        mobjDataSet = DirectCast(Value, CdsDataSet)
        ' DataSet.Copy copies schema and rows, so later edits to mobjDataSet do not reach the
        ' baseline.
        mobjOrgDataSet = DirectCast(CType(mobjDataSet, System.Data.DataSet).Copy, CdsDataSet)

        If mobjDataSet.PatientIDs.Count = 0 Then
          DisplayLabel()
          Return
        End If
      Else
        'ByTag!
        mobjDataSet = DirectCast(Utility.ReadExecute(False, 1001, Value, 14, IIf(mblnOnRefresh, OperationType.ByRefresh, OperationType.ByTag), "", ""), CdsDataSet)
        mobjOrgDataSet = DirectCast(CType(mobjDataSet, System.Data.DataSet).Copy, CdsDataSet)
      End If

      'Default loading for new patient & past emr
      TabControlDataSet()
      DirectCast(Demographic, _Interface.IData).DataSet = Nothing
      DirectCast(Contact, _Interface.IData).DataSet = Value
      DirectCast(Insurance, _Interface.IData).DataSet = Value
      DirectCast(Appointment, _Interface.IData).DataSet = Value
      DirectCast(Bill, _Interface.IData).DataSet = Value
      DirectCast(Encounter, _Interface.IData).DataSet = Value
      DirectCast(Problem, _Interface.IData).DataSet = Value
      DirectCast(Rx, _Interface.IData).DataSet = Value
      DirectCast(Requisition, _Interface.IData).DataSet = Value
      DirectCast(Lab, _Interface.IData).DataSet = Value
      DirectCast(Immunization, _Interface.IData).DataSet = Value
      DirectCast(Allergy, _Interface.IData).DataSet = Value
      DirectCast(Risk, _Interface.IData).DataSet = Value
      DirectCast(Alert, _Interface.IData).DataSet = Value
      DirectCast(Family, _Interface.IData).DataSet = Value
      DirectCast(Recall, _Interface.IData).DataSet = Value
      DirectCast(Task, _Interface.IData).DataSet = Value
      DirectCast(Referral, _Interface.IData).DataSet = Value
      DirectCast(Attachment, _Interface.IData).DataSet = Value
      DirectCast(Profile, _Interface.IData).DataSet = Value
      DirectCast(Progress, _Interface.IData).DataSet = Value
      DirectCast(OmdCds, _Interface.IData).DataSet = Value
      DisplayLabel()
    End Set
  End Property

  ''' <summary>
  ''' Clears every tab view except Demographic, and resets the fetch flags so the next
  ''' IRecord_FetchData call per view reads from the source again.
  ''' </summary>
  Private Sub IData_Clear() Implements _Interface.IData.Clear
    '****************************************************************************
    '
    ' Sub: Clear
    '
    ' Description: Clear screen
    '
    ' Parameters: None
    '
    '****************************************************************************
    DirectCast(Contact, _Interface.IData).Clear()
    DirectCast(Insurance, _Interface.IData).Clear()
    DirectCast(Appointment, _Interface.IData).Clear()
    DirectCast(Bill, _Interface.IData).Clear()
    DirectCast(Encounter, _Interface.IData).Clear()
    DirectCast(Problem, _Interface.IData).Clear()
    DirectCast(Rx, _Interface.IData).Clear()
    DirectCast(Requisition, _Interface.IData).Clear()
    DirectCast(Lab, _Interface.IData).Clear()
    DirectCast(Immunization, _Interface.IData).Clear()
    DirectCast(Allergy, _Interface.IData).Clear()
    DirectCast(Risk, _Interface.IData).Clear()
    DirectCast(Alert, _Interface.IData).Clear()
    DirectCast(Family, _Interface.IData).Clear()
    DirectCast(Recall, _Interface.IData).Clear()
    DirectCast(Task, _Interface.IData).Clear()
    DirectCast(Referral, _Interface.IData).Clear()
    DirectCast(Attachment, _Interface.IData).Clear()
    DirectCast(Profile, _Interface.IData).Clear()
    DirectCast(Progress, _Interface.IData).Clear()
    DirectCast(OmdCds, _Interface.IData).Clear()

    'Clear fetch flag
    mblnFetchDataContact = False
    mblnFetchDataInsurance = False
    mblnFetchDataAppointment = False
    mblnFetchDataEncounter = False
    mblnFetchDataProblem = False
    mblnFetchDataRx = False
    mblnFetchDataRequisition = False
    mblnFetchDataLab = False
    mblnFetchDataImmunization = False
    mblnFetchDataAllergy = False
    mblnFetchDataRisk = False
    mblnFetchDataAlert = False
    mblnFetchDataFamily = False
    mblnFetchDataRecall = False
    mblnFetchDataTask = False
    mblnFetchDataReferral = False
    mblnFetchDataAttachment = False
    mblnFetchDataProgress = False
  End Sub

  ''' <summary>
  ''' Has no body, so loading through this form's IData leaves objDataSet unchanged. IRecord_Compare
  ''' collects screen edits from the tab controls themselves.
  ''' </summary>
  Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements _Interface.IData.LoadDataSet
    '****************************************************************************
    '
    ' Sub: LoadDataSet
    '
    ' Description: Load dataset from screen(Update dataset for standardized table)
    '
    ' Parameters: objDataSet - Dataset
    '
    ' Returns: Dataset updated
    '
    '****************************************************************************
  End Sub

#End Region

#Region "IDatas"

  ''' <summary>
  ''' Builds the compact PatientsDataSet that identifies this chart in read requests, comparisons
  ''' and IPatient. It holds one Patient row with the birth date, one LocalGuid PatientID with a
  ''' "SITENO" site, one PatientID per HealthNo with its version, and one Name. For a chart without
  ''' PatientIDs it returns an empty PatientsDataSet.
  ''' </summary>
  Private ReadOnly Property DataSets() As System.Data.DataSet Implements _Interface.IDatas.DataSet
    '***********************************************************************
    ' Property:  DataSets
    '
    ' Functions: Retrieve Dataset of Patient Name(s).
    '
    ' Returns:   DataSet of Patient Name(s).
    '***********************************************************************
    Get
      Dim objDataSet As New PatientsDataSet
      Dim objName As CdsDataSet.Name
      Dim objPatientID As CdsDataSet.PatientID
      Dim objNewName As PatientsDataSet.Name
      Dim objPatient As PatientsDataSet.Patient
      Dim objNewPatientID As PatientsDataSet.PatientID
      Dim objNewPatientIDSite As PatientsDataSet.PatientIDSite
      Dim objNewPatientIDType As PatientsDataSet.PatientIDType
      Dim objPatientIDRelation As System.Data.DataRelation
      Dim objHealthNoRelation As System.Data.DataRelation
      Dim objPatientIDType As CdsDataSet.PatientIDType
      Dim objPatientSite As CdsDataSet.PatientSite
      Dim objNewHealthNo As PatientsDataSet.PatientID
      Dim objNewHealthNoType As PatientsDataSet.PatientIDType
      Dim intN, intM As Integer

      ' Constraints stay off on the returned dataset, and FetchData adds DateRange rows to it
      ' afterwards.
      objDataSet.EnforceConstraints = False

      If CType(mobjDataSet.PatientIDs.Count, Boolean) Then
        'Patient
        objPatient = objDataSet.Patients.NewPatient
        objDataSet.Patients.AddPatient(objPatient)
        ' Patients must hold a row whenever PatientIDs does, because row 0 is read without a
        ' check.
        objPatient.BirthDate = mobjDataSet.Patients(0).BirthDate

        'Child GUID
        objNewPatientID = objDataSet.PatientIDs.NewPatientID
        objNewPatientID.SetParentRow(objPatient)
        objDataSet.PatientIDs.AddPatientID(objNewPatientID)
        objNewPatientIDType = objDataSet.PatientIDTypes.NewPatientIDType
        objNewPatientIDType.SetParentRow(objNewPatientID)
        objDataSet.PatientIDTypes.AddPatientIDType(objNewPatientIDType)
        objNewPatientIDType.Code = "LocalGuid"
        objNewPatientIDSite = objDataSet.PatientIDSites.NewPatientIDSite
        objNewPatientIDSite.SetParentRow(objNewPatientID)
        objDataSet.PatientIDSites.AddPatientIDSite(objNewPatientIDSite)
        objNewPatientIDSite.Universe = "SITENO"
        ' ChildRelations(1) leads to PatientIDType rows and ChildRelations(2) to PatientSite rows,
        ' which the casts below rely on.
        objPatientIDRelation = mobjDataSet.PatientIDs.ChildRelations(1)
        objHealthNoRelation = mobjDataSet.PatientIDs.ChildRelations(2)
        ' Example: source rows ("G1", type LocalGuid, site namespace N) and ("123", type HealthNo,
        ' version "AB") produce the LocalGuid ID "G1" with site namespace N, plus a separate
        ' HealthNo ID "123" with version "AB". If several LocalGuid rows exist, the last one
        ' overwrites the identifier, and the last PatientSite row supplies the namespace.
        For Each objPatientID In mobjDataSet.PatientIDs
          For intN = 0 To objPatientID.GetChildRows(objPatientIDRelation).Length - 1
            objPatientIDType = DirectCast(objPatientID.GetChildRows(objPatientIDRelation)(intN), CdsDataSet.PatientIDType)
            If objPatientIDType.Code = "LocalGuid" Then
              objNewPatientID.Identifier = objPatientID.Identifier
              For intM = 0 To objPatientID.GetChildRows(objHealthNoRelation).Length - 1
                objPatientSite = DirectCast(objPatientID.GetChildRows(objHealthNoRelation)(intM), CdsDataSet.PatientSite)
                objNewPatientIDSite._NameSpace = objPatientSite._NameSpace
              Next intM
            End If

            ' A separate If, so every HealthNo type row adds its own PatientID row to the output.
            If objPatientIDType.Code = "HealthNo" Then
              'HealthNo
              objNewHealthNo = objDataSet.PatientIDs.NewPatientID
              objNewHealthNo.SetParentRow(objPatient)
              objDataSet.PatientIDs.AddPatientID(objNewHealthNo)
              objNewHealthNoType = objDataSet.PatientIDTypes.NewPatientIDType
              objNewHealthNoType.SetParentRow(objNewHealthNo)
              objDataSet.PatientIDTypes.AddPatientIDType(objNewHealthNoType)
              objNewHealthNoType.Code = "HealthNo"
              objNewHealthNo.Identifier = objPatientID.Identifier
              objNewHealthNo.Version = objPatientID.Version
            End If
          Next intN
        Next objPatientID

        'Child Name
        objNewName = objDataSet.Names.NewName
        objNewName.SetParentRow(objPatient)
        objDataSet.Names.AddName(objNewName)
        ' Only one Name row is written; when the chart has several names, the last row's first and
        ' last name win. The middle name is not copied.
        For Each objName In mobjDataSet.Names
          objNewName.FirstName = objName.FirstName
          objNewName.LastName = objName.LastName
        Next objName
      End If

      DataSets = objDataSet
    End Get
  End Property

#End Region

#Region "IDefault"

  ''' <summary>
  ''' Defaults are handled entirely by the Demographic control; this form only passes the arguments
  ''' through and returns its result.
  ''' </summary>
  Private Function IDefault_SetDefault(ByVal blnSet As Boolean, ByRef blnFromPatient As Boolean, ByRef strPath As String, ByRef strKey As String, ByRef objValue As Object) As String Implements _Interface.IDefault.SetDefault
    '***********************************************************************
    ' Function:    SetDefault
    '
    ' Description: Get/Set default
    '
    ' Parameters:  blnSet - True - Set default, False - Get Default
    '              blnFromPatient - True - Apply Patient Default, False - Apply Org. Default
    '              strPath - Control full path
    '              strKey - Default key
    '              objValue - True/False, String, Number or Date
    '
    ' Returns:     blnFromPatient and objValue are passed ByRef for GetDefault.
    '              Return Err.Description if method fail
    '***********************************************************************
    Return DirectCast(Demographic, _Interface.IDefault).SetDefault(blnSet, blnFromPatient, strPath, strKey, objValue)
  End Function

#End Region

#Region " INotify "
  ''' <summary>
  ''' Reacts to changes saved elsewhere by starting refresh timers instead of reloading at once.
  ''' Each tick handler stops its own timer first, so one tick deals with whatever notifications
  ''' arrived before it. Only ten notify types are handled, and only when IsCovered matches this
  ''' chart in the new or the old dataset; Or evaluates both. Invoice also refreshes Problem,
  ''' Payment refreshes only Bill, and the other types also refresh Progress.
  ''' </summary>
  Private Sub INotify_Notify(ByVal intNotifyType As Integer, ByVal objNewDataSet As System.Data.DataSet, ByVal objOldDataSet As System.Data.DataSet) Implements _Interface.INotify.Notify
    '***********************************************************************
    ' Subroutine:  Notify
    '
    ' Description: Get Notification
    '
    ' Parameters:  NotifyType - Type of dataset 
    '              objNewDataSet - New dataset (Deleted/Inserted record)
    '              objOldDataSet - Old dataset (Updated record)
    '***********************************************************************
    If (intNotifyType = NotifyIndex.Appointment Or _
        intNotifyType = NotifyIndex.Invoice Or _
        intNotifyType = NotifyIndex.Encounter Or _
        intNotifyType = NotifyIndex.Rx Or _
        intNotifyType = NotifyIndex.Requisition Or _
        intNotifyType = NotifyIndex.Lab Or _
        intNotifyType = NotifyIndex.Task Or _
        intNotifyType = NotifyIndex.Referral Or _
        intNotifyType = NotifyIndex.Attachment Or _
        intNotifyType = NotifyIndex.Payment) AndAlso _
       (IsCovered(intNotifyType, objNewDataSet) Or IsCovered(intNotifyType, objOldDataSet)) Then
      Select Case intNotifyType
        Case NotifyIndex.Appointment
          objRefreshAppointmentTimer.Start()
          objRefreshProgressTimer.Start()
        Case NotifyIndex.Invoice
          objRefreshBillTimer.Start()
          objRefreshProblemTimer.Start()
        Case NotifyIndex.Encounter
          objRefreshEncounterTimer.Start()
          objRefreshProgressTimer.Start()
        Case NotifyIndex.Rx
          objRefreshRxTimer.Start()
          objRefreshProgressTimer.Start()
        Case NotifyIndex.Requisition
          objRefreshRequisitionTimer.Start()
          objRefreshProgressTimer.Start()
        Case NotifyIndex.Lab
          objRefreshLabTimer.Start()
          objRefreshProgressTimer.Start()
        Case NotifyIndex.Task
          objRefreshTaskTimer.Start()
          objRefreshProgressTimer.Start()
        Case NotifyIndex.Referral
          objRefreshReferralTimer.Start()
          objRefreshProgressTimer.Start()
        Case NotifyIndex.Attachment
          objRefreshAttachmentTimer.Start()
          objRefreshProgressTimer.Start()
        Case NotifyIndex.Payment
          objRefreshBillTimer.Start()
      End Select
    End If
  End Sub
#End Region

#Region "IPatient"

  ''' <summary>
  ''' Returns a PatientsDataSet built from the chart, or Nothing for a chart without a patient row.
  ''' DataSets is built twice, and the instance returned is the second, not the one that was
  ''' counted.
  ''' </summary>
  Private ReadOnly Property IPatient_PatientsDataSet() As PatientsDataSet Implements _Interface.IPatient.PatientsDataSet
    Get
      Dim objPatientsDataSet As PatientsDataSet = DirectCast(DataSets, PatientsDataSet)

      If CType(objPatientsDataSet.Patients.Count, Boolean) Then
        IPatient_PatientsDataSet = DirectCast(DataSets, PatientsDataSet)
      End If
    End Get
  End Property

#End Region

#Region "IProfile"

  ''' <summary>
  ''' Maps a view index to the tab control that serves it as an IProfile. The numbers match
  ''' IRecord_FetchData's per-view cases for the same tabs (6 Problem, 7 Rx, 11 Allergy, 12 Risk, 13
  ''' Alert, 14 Family), with 19 for the Profile tab. Any other index returns Nothing.
  ''' </summary>
  Private ReadOnly Property Item(ByVal intViewIndex As Integer) As _Interface.IProfile Implements _Interface.IProfile.Profile
    Get
      Select Case intViewIndex
        Case 6
          Return Problem
        Case 11
          Return Allergy
        Case 13
          Return Alert
        Case 12
          Return Risk
        Case 14
          Return Family
        Case 7
          Return Rx
        Case 19
          Return Profile
      End Select
    End Get
  End Property

  ''' <summary>
  ''' Has no body: objDataSet is left unchanged and blnClear has no effect.
  ''' </summary>
  Private Sub IProfile_LoadDataSet(ByVal objDataSet As System.Data.DataSet, ByVal blnClear As Boolean) Implements _Interface.IProfile.LoadDataSet
    '****************************************************************************
    '
    ' Sub: LoadDataSet
    '
    ' Description: Load dataset from screen
    '
    ' Parameters: objDataSet - Dataset
    '             blnClear - True to clear sub dataset
    '
    '****************************************************************************


  End Sub

#End Region

#Region " IRecord "
  ''' <summary>
  ''' Builds mobjLoadDataSet as a copy of the live chart with the screen edits of twelve tabs
  ''' written into it. Outside past EMR mode these are Demographic, Contact, Insurance, the clinical
  ''' profile tabs, Recall, Rx and Profile. Record tabs such as Appointment are not loaded. The
  ''' result is True when Demographic requests re-replication and the first table has rows, or when
  ''' DataProcess.Compare finds changes; Or makes Compare run in both cases. Save and Delete depend
  ''' on the copy made here.
  ''' </summary>
  Private Function IRecord_Compare() As Boolean Implements _Interface.IRecord.Compare
    '***********************************************************************
    ' Function:    Compare
    '
    ' Description: Compare patient possible.
    '              Determine whether continue to prompt "Save" the record?
    '
    ' Parameters:  Nothing.
    '
    ' Returns:     True - Can be saved
    '***********************************************************************

    'Load data from controls
    mobjLoadDataSet = DirectCast(CType(mobjDataSet, DataSet).Copy, CdsDataSet)
    If Not mblnOnPastEmr Then
      DirectCast(Demographic, _Interface.IData).LoadDataSet(mobjLoadDataSet)
      DirectCast(Contact, _Interface.IData).LoadDataSet(mobjLoadDataSet)
      DirectCast(Insurance, _Interface.IData).LoadDataSet(mobjLoadDataSet)
      DirectCast(Problem, _Interface.IData).LoadDataSet(mobjLoadDataSet)
      DirectCast(Immunization, _Interface.IData).LoadDataSet(mobjLoadDataSet)
      DirectCast(Allergy, _Interface.IData).LoadDataSet(mobjLoadDataSet)
      DirectCast(Risk, _Interface.IData).LoadDataSet(mobjLoadDataSet)
      DirectCast(Alert, _Interface.IData).LoadDataSet(mobjLoadDataSet)
      DirectCast(Family, _Interface.IData).LoadDataSet(mobjLoadDataSet)
      DirectCast(Recall, _Interface.IData).LoadDataSet(mobjLoadDataSet)
      DirectCast(Rx, _Interface.IData).LoadDataSet(mobjLoadDataSet)
      DirectCast(Profile, _Interface.IData).LoadDataSet(mobjLoadDataSet)
    End If

    IRecord_Compare = (Demographic.ReReplicate And CBool(mobjLoadDataSet.Tables(0).Rows.Count)) Or _
      (New DataProcess).Compare(mobjLoadDataSet)
  End Function

  ''' <summary>
  ''' Deletes using mobjLoadDataSet, so IRecord_Compare must have run first. IRecord_OkDelete, by
  ''' contrast, checks the live dataset.
  ''' </summary>
  Private Function IRecord_Delete() As Boolean Implements _Interface.IRecord.Delete
    '***************************************************************************
    ' Sub:         Delete
    '
    ' Description: Delete patient or sub-dataset info
    '
    ' Parameters:  None
    '
    ' Returns:     True - Dataset Deleted
    '***************************************************************************
    IRecord_Delete = Utility.DeleteExecute(mobjLoadDataSet, Me)
  End Function

  ''' <summary>
  ''' Returns "Last, First" from the last Names row. Example: rows (A, B) then (C, D) give "C, D".
  ''' Only a chart with no Names rows gets "Patient, New"; a row with both parts empty still yields
  ''' ", ", whose length is 2.
  ''' </summary>
  Private Function IRecord_Description() As String Implements _Interface.IRecord.Description
    '***********************************************************************
    ' Function:    Description
    '
    ' Description: Description of the record
    '
    ' Parameters:  None
    '
    ' Returns:     String for Description
    '***********************************************************************
    Dim objName As CdsDataSet.Name

    IRecord_Description = ""
    For Each objName In mobjDataSet.Names
      IRecord_Description = objName.LastName & ", " & objName.FirstName
    Next objName

    If Len(CType(IRecord_Description, String)) = 0 Then
      IRecord_Description = "Patient, New"
    End If
  End Function

  ''' <summary>
  ''' Reads data for a view, a report or a statement. Without a report row the type is 14, and the
  ''' chart is fetched view by view into the live dataset. Type 10001 builds an invoice request
  ''' through Invoices. Other report types, or a report with an Override, send a dated
  ''' PatientsDataSet and return the raw result. Type -1 additionally strips XML namespaces from
  ''' OmdCds text. A report row without AllData returns a ByRefresh read.
  ''' </summary>
  Private Function IRecord_FetchData(ByVal objDataRow As DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As DataSet Implements HeroClass._Interface.IRecord.FetchData
    '************************************************************************
    ' Sub:         FetchData
    '
    ' Description: Add Date Range and Fetch data
    '
    ' Parameters:  objDataRow - Report row
    '              intViewIndex - View index
    '              intOperation - 
    '              dtmBegDate - Begin date
    '              dtmEndDate - End date 
    '              strFilter - Filter
    '
    ' Returns:     DataSet filled
    '************************************************************************
    Dim intDataSetType As Integer = 14
    Dim strOverride As String
    Dim objDataSet As DataSet = mobjDataSet
    Dim objPatientsDataSet As PatientsDataSet
    Dim objPatientID As PatientsDataSet.PatientID
    Dim objDateRange As PatientsDataSet.DateRange
    Dim objDataProcess As DataProcess
    Dim intI As Integer
    Dim blnRemoveNameSpace As Boolean
    Dim strXmlText As String
    Dim strXmlTextTmp As String
    Dim strNameSpace As String
    Dim intNameSpace As Integer
    Dim intNameSpaceEnd As Integer
    Dim objOmdCds As CdsDataSet.OmdCds

    ' The row must be a ReportsDataSet.Report; it supplies the type and the ModifyRead override.
    If objDataRow IsNot Nothing Then
      intDataSetType = CType(objDataRow, ReportsDataSet.Report).DataSetType
      strOverride = CType(objDataRow, ReportsDataSet.Report).Override
    End If

    Select Case intDataSetType
      Case 10001
        objDataSet = New StatementDataSet

        ' Without a selected provider the method shows a message and returns the empty
        ' StatementDataSet.
        If HeroApplication.Provider Is Nothing Then
          MsgBox("Please ensure a Provider is selected on the main toolbar.", MsgBoxStyle.Exclamation, Text)
        Else
          ' Without a report row strOverride is Nothing, so Invoices leaves ModifyRead unset.
          objDataSet = Utility.ReadExecute(objDataRow IsNot Nothing, 1002, Patient.Invoices(mobjDataSet, HeroApplication.Provider, dtmBegDate, dtmEndDate, strOverride), 10001, OperationType.ByDate, Text, "")
        End If
      Case Else
        objPatientsDataSet = DirectCast(DataSets, PatientsDataSet)

        'Date Ranges
        For Each objPatientID In objPatientsDataSet.PatientIDs
          objDateRange = objPatientsDataSet.DateRanges.NewDateRange
          objDateRange.SetParentRow(objPatientID)
          objPatientsDataSet.DateRanges.AddDateRange(objDateRange)

          objDateRange.BegDate = dtmBegDate.Date
          objDateRange.EndDate = dtmEndDate.Date
          ' Unless the end date is the same literal that IRecord_Copy writes as the blank birth
          ' date, it is moved one day later: an end of day D at 17:00 becomes D at midnight, then
          ' D+1 at midnight.
          If objDateRange.EndDate <> #12/30/1899# Then
            objDateRange.EndDate = objDateRange.EndDate.AddDays(1)
          End If
        Next

        ' AndAlso keeps the Report cast and Override read from running when there is no row.
        ' Either a type other than 14 or a non-empty Override sends the request as is and returns
        ' the result.
        If intDataSetType <> 14 Or (objDataRow IsNot Nothing AndAlso Len(CType(CType(objDataRow, ReportsDataSet.Report).Override, String))) Then
          'ByTag!
          'reports, recent or query
          objDataSet = New DataSet
          ' Only type 15 gets a default modifier when the report gives none.
          If Len(strOverride) = 0 Then
            Select Case intDataSetType
              Case 15
                strOverride = "Invoice"
            End Select
          End If
          ' A chart without a patient row sends the request without a ModifyRead value.
          If objPatientsDataSet.Patients.Count Then
            objPatientsDataSet.Patients(0).ModifyRead = strOverride
          End If

          Select Case intDataSetType
            Case 14
              objDataSet = Utility.ReadExecute(objDataRow IsNot Nothing, 1001, objPatientsDataSet, intDataSetType, OperationType.ByTag, Text, "")
            Case 15
              objDataSet = Utility.ReadExecute(objDataRow IsNot Nothing, 1001, objPatientsDataSet, intDataSetType, OperationType.ByDate, Text, "")
            ' The modifier is forced to "OmdCds" here, whatever the report's Override was. The
            ' result is cleaned and must be a CdsDataSet for the loop below.
            Case -1
              If objPatientsDataSet.PatientIDs.Count Then
                objPatientsDataSet.Patients(0).ModifyRead = "OmdCds"
              End If
              objDataSet = Utility.ReadExecute(objDataRow IsNot Nothing, 1001, objPatientsDataSet, 14, intOperation, "", "")
              objDataProcess = New DataProcess
              objDataProcess.Clean(objDataSet)
              For Each objOmdCds In DirectCast(objDataSet, CdsDataSet).OmdCdses
                ' The &lt; and &gt; entities are turned back into angle brackets first, so the tag
                ' searches below see real tags. The unescaped text is written back even when no
                ' OmdCds tag is found.
                strXmlText = Replace(Replace(objOmdCds.XmlText, "&lt;", "<"), "&gt;", ">")
                strXmlTextTmp = strXmlText
                ' Only text containing an OmdCds start tag is rewritten; other text is written
                ' back after the entity replacement alone.
                intNameSpace = InStr(strXmlText, "<OmdCds")
                If intNameSpace > 0 Then
                  'Remove namespace prefixes
                  intNameSpace = 0
                  ' Each "xmlns:p=" declaration gives a prefix p, and every "p:" in the whole text
                  ' is removed. Example: '<cds:OmdCds
                  ' xmlns:cds="urn:x"><cds:Demo>1</cds:Demo></cds:OmdCds>' becomes '<OmdCds
                  ' xmlns:cds="urn:x"><Demo>1</Demo></OmdCds>'. The search then resumes after the
                  ' "=" just found and finds no further declaration.
                  Do
                    blnRemoveNameSpace = False
                    intNameSpace = InStr(intNameSpace + 1, strXmlText, "xmlns:")
                    If intNameSpace > 0 Then
                      intNameSpaceEnd = InStr(intNameSpace, strXmlText, "=")
                      If intNameSpaceEnd > 0 Then
                        blnRemoveNameSpace = True
                        ' The prefix is the text between "xmlns:" (six characters) and "=", with
                        ' surrounding spaces trimmed.
                        strNameSpace = Trim(Mid(strXmlText, intNameSpace + 6, intNameSpaceEnd - intNameSpace - 6))
                        intNameSpace = intNameSpaceEnd
                        strXmlText = Replace(strXmlText, strNameSpace & ":", "")
                      End If
                    End If
                  Loop While blnRemoveNameSpace

                  'Remove root element
                  intNameSpace = InStr(strXmlText, "<OmdCds")
                  intNameSpace = InStr(intNameSpace + 1, strXmlText, ">")
                  strXmlText = Mid(strXmlText, intNameSpace + 1)
                  strXmlText = Replace(strXmlText, "</OmdCds>", "")

                  'Remove namespace declarations
                  intNameSpace = 0
                  Do
                    blnRemoveNameSpace = False
                    ' Each remaining declaration is cut from "xmlns" through the closing quote of
                    ' its value. Example: '<a xmlns="u">' becomes '<a >'. The loop stops when no
                    ' "xmlns" is left or no quote follows it.
                    intNameSpace = InStr(intNameSpace + 1, strXmlText, "xmlns")
                    If intNameSpace > 0 Then
                      intI = InStr(intNameSpace, strXmlText, """")
                      If intI > 0 Then
                        intI = InStr(intI + 1, strXmlText, """")
                        blnRemoveNameSpace = True
                        strXmlText = Mid(strXmlText, 1, intNameSpace - 1) & Mid(strXmlText, intI + 1)
                      End If
                    End If
                  Loop While blnRemoveNameSpace
                End If
                ' Written back even when no OmdCds tag was found.
                objOmdCds.XmlText = strXmlText
              Next objOmdCds
          End Select
          Return objDataSet
        Else
          ' Either no report row or a report asking for all data. DoEvents first processes pending
          ' window messages, which can run other handlers, such as the refresh timers, before the
          ' read.
          If objDataRow Is Nothing OrElse CType(objDataRow, ReportsDataSet.Report).AllData Then
            Application.DoEvents()
            ' Each view is read at most once until its flag is reset, and the flag is raised
            ' before the read. If FetchDataSub throws, the view stays marked. In past EMR mode the
            ' flag is set even though FetchDataSub reads nothing.
            Select Case intViewIndex
              Case 1
                If mblnFetchDataContact Then Exit Select
                mblnFetchDataContact = True
                FetchDataSub(Not objDataRow Is Nothing, Contact.Name, objPatientsDataSet, intOperation)
              Case 2
                If mblnFetchDataInsurance Then Exit Select
                mblnFetchDataInsurance = True
                FetchDataSub(Not objDataRow Is Nothing, Insurance.Name, objPatientsDataSet, intOperation)
              Case 3
                If mblnFetchDataAppointment Then Exit Select
                mblnFetchDataAppointment = True
                FetchDataSub(Not objDataRow Is Nothing, Appointment.Name, objPatientsDataSet, intOperation)
              Case 5
                If mblnFetchDataEncounter Then Exit Select
                mblnFetchDataEncounter = True
                FetchDataSub(Not objDataRow Is Nothing, Encounter.Name, objPatientsDataSet, intOperation)
              Case 6
                If mblnFetchDataProblem Then Exit Select
                mblnFetchDataProblem = True
                FetchDataSub(Not objDataRow Is Nothing, Problem.Name, objPatientsDataSet, intOperation)
              Case 7
                If mblnFetchDataRx Then Exit Select
                mblnFetchDataRx = True
                FetchDataSub(Not objDataRow Is Nothing, Rx.Name, objPatientsDataSet, intOperation)
              Case 8
                If mblnFetchDataRequisition Then Exit Select
                mblnFetchDataRequisition = True
                FetchDataSub(Not objDataRow Is Nothing, Requisition.Name, objPatientsDataSet, intOperation)
              Case 9
                If mblnFetchDataLab Then Exit Select
                mblnFetchDataLab = True
                FetchDataSub(Not objDataRow Is Nothing, Lab.Name, objPatientsDataSet, intOperation)
              Case 10
                If mblnFetchDataImmunization Then Exit Select
                mblnFetchDataImmunization = True
                FetchDataSub(Not objDataRow Is Nothing, Immunization.Name, objPatientsDataSet, intOperation)
              Case 11
                If mblnFetchDataAllergy Then Exit Select
                mblnFetchDataAllergy = True
                FetchDataSub(Not objDataRow Is Nothing, Allergy.Name, objPatientsDataSet, intOperation)
              Case 12
                If mblnFetchDataRisk Then Exit Select
                mblnFetchDataRisk = True
                FetchDataSub(Not objDataRow Is Nothing, Risk.Name, objPatientsDataSet, intOperation)
              Case 13
                If mblnFetchDataAlert Then Exit Select
                mblnFetchDataAlert = True
                FetchDataSub(Not objDataRow Is Nothing, Alert.Name, objPatientsDataSet, intOperation)
              Case 14
                If mblnFetchDataFamily Then Exit Select
                mblnFetchDataFamily = True
                FetchDataSub(Not objDataRow Is Nothing, Family.Name, objPatientsDataSet, intOperation)
              Case 15
                If mblnFetchDataRecall Then Exit Select
                mblnFetchDataRecall = True
                FetchDataSub(Not objDataRow Is Nothing, Recall.Name, objPatientsDataSet, intOperation)
              Case 16
                If mblnFetchDataTask Then Exit Select
                mblnFetchDataTask = True
                FetchDataSub(Not objDataRow Is Nothing, Task.Name, objPatientsDataSet, intOperation)
              Case 17
                If mblnFetchDataReferral Then Exit Select
                mblnFetchDataReferral = True
                FetchDataSub(Not objDataRow Is Nothing, Referral.Name, objPatientsDataSet, intOperation)
              Case 18
                If mblnFetchDataAttachment Then Exit Select
                mblnFetchDataAttachment = True
                FetchDataSub(Not objDataRow Is Nothing, Attachment.Name, objPatientsDataSet, intOperation)
              Case 20
                If mblnFetchDataProgress Then Exit Select
                mblnFetchDataProgress = True
                FetchDataSub(Not objDataRow Is Nothing, Progress.Name, objPatientsDataSet, intOperation)
              ' The profile read goes straight back to the caller; it is neither merged into the
              ' chart nor flagged.
              Case -1
                'Cpp
                If objPatientsDataSet.PatientIDs.Count Then
                  objPatientsDataSet.Patients(0).ModifyRead = "Profile"
                End If
                objDataSet = Utility.ReadExecute(Not objDataRow Is Nothing, 1001, objPatientsDataSet, 14, intOperation, "", "")
                Return objDataSet
              ' Views with no case, such as 4 and 19, read nothing and fall through to return the
              ' live dataset.
              Case Else
            End Select
          Else
            ' A report without AllData gets a fresh ByRefresh read that is not merged into the
            ' chart.
            objDataSet = Utility.ReadExecute(Not objDataRow Is Nothing, 1001, objPatientsDataSet, 14, OperationType.ByRefresh, "", "")
            Return objDataSet
          End If
        End If
        ' After a per-view read the caller receives the live chart, which now holds the merged
        ' rows.
        objDataSet = mobjDataSet
    End Select
    Return objDataSet
  End Function

  ''' <summary>
  ''' Reads one tab's rows and merges them into both the live and the original dataset. Because the
  ''' rows enter the baseline too, IRecord_Undo keeps them. The shared request's ModifyRead is
  ''' overwritten with the tab control's name on each call. Nothing happens in past EMR mode, so a
  ''' file-loaded chart is not mixed with database rows.
  ''' </summary>
  Private Sub FetchDataSub(ByVal blnRetry As Boolean, ByVal strModifyRead As String, ByVal objDatasSet As PatientsDataSet, ByVal intOperation As Integer)
    '***********************************************************************
    ' Sub:         FetchDataSub
    '
    ' Description: Subroutine for IRecord FetchData
    '
    ' Parameters:  blnRetry - using modifier for RefreshForm
    '              strModifyRead - ReadOptions for Business class
    '              objDatasSet - Dataset
    '              intOperation - Read Options
    '
    ' Returns:     Dataset fetched
    '***********************************************************************
    Dim objDataSet As DataSet

    If Not mblnOnPastEmr Then
      If CType(objDatasSet.PatientIDs.Count, Boolean) Then
        objDatasSet.Patients(0).ModifyRead = strModifyRead
      End If
      objDataSet = Utility.ReadExecute(blnRetry, 1001, objDatasSet, 14, intOperation, "", "")
      ' Merge alters objDataSet in place (Names and PatientIDs go through DeleteTable), so the
      ' second Merge receives the already-altered read result. Merge returns its destination, so
      ' these assignments keep the same instances.
      mobjDataSet = Patient.Merge(objDataSet, mobjDataSet)
      mobjOrgDataSet = Patient.Merge(objDataSet, mobjOrgDataSet)
    End If
  End Sub

  ''' <summary>
  ''' Copy is allowed only while the Demographic tab is selected; any other tab means clear instead.
  ''' </summary>
  Private Function IRecord_OkCOpy() As Boolean Implements _Interface.IRecord.OkCOpy
    '***********************************************************************
    ' Subroutine:  OkCopy
    '
    ' Description: Ok to copy or clear
    '
    ' Parameters:  None.
    '
    ' Returns:     True - Ok to Copy
    '              False - To Clear patient info
    '***********************************************************************
    Return tabControl.SelectedTab.Equals(tabDemographic)
  End Function

  ''' <summary>
  ''' Judged on the live dataset, not on the mobjLoadDataSet that IRecord_Delete sends.
  ''' </summary>
  Private Function IRecord_OkDelete() As Boolean Implements _Interface.IRecord.OkDelete
    '***************************************************************************
    ' Sub:         OkDelete
    '
    ' Description: Delete patient or sub-dataset info
    '
    ' Parameters:  blnSubInfo - Sub info
    '
    ' Returns:     True - Dataset Deleted
    '***************************************************************************
    IRecord_OkDelete = Utility.OkDeleteExecute(mobjDataSet)
  End Function

  ''' <summary>
  ''' A chart without PatientIDs is not printed and gets a message instead. The result is True
  ''' either way.
  ''' </summary>
  Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements _Interface.IRecord.Print
    '***********************************************************************
    ' Function:    Print
    '
    ' Description: Print patient
    '
    ' Parameters:  intPrintType - Enum PrintType
    '
    ' Returns:     True - Can be printed
    '***********************************************************************
    If CType(mobjDataSet.PatientIDs.Count, Boolean) Then
      Utility.PrintExecute(intPrintType, "Patient", Me, #12/30/1899#, #12/30/1899#, "", "", Nothing)
    Else
      MsgBox("New record.  Please save it before running a report.", MsgBoxStyle.Exclamation, Text)
    End If
    Return True
  End Function

  ''' <summary>
  ''' Saves the chart edits that IRecord_Compare gathered. Nothing happens unless
  ''' Demographic.PhoneNoCheck passes, in which case the result stays False and the label is not
  ''' refreshed. Changed IDs reopen the patient status. Record-tab tables are cleared from a copy
  ''' before writing. After a successful write the saved copy becomes the live chart, a returned
  ''' chart number is stored, and the chart is re-read through the DataSet setter.
  ''' </summary>
  Private Function IRecord_Save() As Boolean Implements _Interface.IRecord.Save
    '***********************************************************************
    ' Sub:         Save
    '
    ' Description: Flush data from screen for demographic and save database
    '
    ' Parameters:  None
    '
    ' Returns:     True - Dataset Saved
    '***********************************************************************
    Dim blnChanged As Boolean
    Dim objPatientID As CdsDataSet.PatientID
    Dim objPatientStatus As CdsDataSet.PatientStatus
    Dim objDataSet As DataSet
    Dim objSaveDataSet As CdsDataSet
    Dim objRelation As System.Data.DataRelation
    Dim objPatientIDType As CdsDataSet.PatientIDType
    Dim blnIsFound As Boolean
    Dim strMessage As String

    IRecord_Save = False
    If Demographic.PhoneNoCheck Then
      For Each objPatientID In mobjLoadDataSet.PatientIDs
        ' Patients must hold a row. Or evaluates CompareRow even when re-replication is already
        ' requested.
        If mobjLoadDataSet.Patients(0).ReReplicate Or (New DataProcess).CompareRow(mobjLoadDataSet, mobjLoadDataSet.PatientIDs, objPatientID) Then
          For Each objPatientStatus In mobjLoadDataSet.PatientStatuses
            objPatientStatus.Code = "Open"
            objPatientStatus.Description = ""
          Next objPatientStatus
          ' Sent once per changed PatientID. Example: two changed IDs reset the statuses twice,
          ' which gives the same values, and send two notifications.
          HeroApplication.Notify(14, Nothing, Nothing)
        End If
      Next objPatientID
      ' Measured before the write, on the edited copy; it decides whether a Recall notification
      ' follows a successful save.
      blnChanged = (New DataProcess).CompareTable(mobjLoadDataSet, mobjLoadDataSet.Recalls)

      ' A new patient is written against an empty CdsDataSet as its previous state; an existing
      ' one is written against the live dataset.
      objDataSet = New CdsDataSet
      If CType(mobjDataSet.PatientIDs.Count, Boolean) Then
        'Flush old info
        objDataSet = mobjDataSet
      End If

      ' The record tabs list the records that their own windows save (the server reads them as views): the chart hands
      ' the server its own rows only, and keeps the records it shows; of the Rx tab's, the prescriptions and their items
      ' go, in the order the tab gives them (PatientRx.LoadDataSet), without the names, users and domains read with them.
      objSaveDataSet = DirectCast(CType(mobjLoadDataSet, DataSet).Copy, CdsDataSet)
      ' Every name must be a table of CdsDataSet's schema, or Tables(strTable) returns Nothing and
      ' ClearTable fails. Only the save copy is emptied; mobjLoadDataSet keeps these rows and
      ' becomes the live chart below.
      For Each strTable As String In New String() {"Appointment", "Attachment", "Encounter", "Lab", "Progress", "Referral", "Requisition", "RxDomain", "RxRoleName", "RxUser", "StatementItem", "Task"}
        ClearTable(objSaveDataSet.Tables(strTable))
      Next
      ' WriteExecute fills strMessage, which is stored below as the chart number when it is not
      ' empty.
      If Utility.WriteExecute(DataSetType.Patient, objSaveDataSet, Me, New FindPatient, objDataSet, mblnOverRide, strMessage, 0, False, 0, Nothing, False) Then
        ' The live dataset has not been replaced yet, so both arguments describe the pre-save
        ' chart for an existing patient; for a new one the first is the empty CdsDataSet.
        HeroApplication.Notify(NotifyIndex.Patient, objDataSet, mobjDataSet)
        If blnChanged Then
          HeroApplication.Notify(NotifyIndex.Recall, objDataSet, mobjDataSet)
        End If

        ' The copy carrying the screen edits becomes the live chart.
        mobjDataSet = mobjLoadDataSet
        Call New DataProcess().UnClean(mobjDataSet)
        If Len(strMessage) Then
          blnIsFound = False
          objRelation = mobjDataSet.PatientIDs.ChildRelations(1)
          For Each objPatientID In mobjDataSet.PatientIDs
            For Each objPatientIDType In objPatientID.GetChildRows(objRelation)
              ' The search stops at the first ChartNo ID. Exit For leaves objPatientID on that
              ' row, and the assignment below relies on that.
              If objPatientIDType.Code = "ChartNo" Then
                blnIsFound = True
                Exit For
              End If
            Next objPatientIDType
            If blnIsFound Then Exit For
          Next objPatientID

          ' When there is no ChartNo yet, a new PatientID with that type is created under the
          ' first patient row.
          If Not blnIsFound Then
            objPatientID = mobjDataSet.PatientIDs.NewPatientID
            objPatientID.SetParentRow(mobjDataSet.Patients(0))
            mobjDataSet.PatientIDs.AddPatientID(objPatientID)
            objPatientID.Deleted = False
            objPatientID.SubIdentifier = ""
            objPatientIDType = mobjDataSet.PatientIDTypes.NewPatientIDType
            objPatientIDType.SetParentRow(objPatientID)
            mobjDataSet.PatientIDTypes.AddPatientIDType(objPatientIDType)
            objPatientIDType.Code = "ChartNo"
            objPatientIDType.CodeTable = "PATIENTIDTYPE"
          End If

          'Assign back to existing or new row
          objPatientID.Identifier = strMessage
          ' Accepted so that the stored chart number does not look like a pending change to the
          ' next compare.
          mobjDataSet.AcceptChanges()
          Demographic.DisplayChartNo(mobjDataSet)
        End If

        ' The re-replication request is cleared on both the control and the row once it has been
        ' saved.
        If mobjDataSet.Patients(0).ReReplicate Then
          Demographic.ReReplicate = False
          mobjDataSet.Patients(0).ReReplicate = False
          mobjDataSet.AcceptChanges()
        End If

        ' The chart's rows are read back as the site keys them, as its chart opens, so that the tabs' reads and the
        ' next save find them, not the rows that this save added beside them under their window's own keys.
        Me.DataSet = DataSets
        'Patient save to all site
        mobjOrgDataSet = DirectCast(CType(mobjDataSet, DataSet).Copy, CdsDataSet)
        ' By this point the DataSet setter has re-read the chart ByTag from the request built by
        ' DataSets and rebound the tabs, and the baseline copies that result.
        Demographic.ToolsEnable(True)
        IRecord_Save = True
      End If

      ' The label and status are refreshed whether or not the write succeeded, provided the phone
      ' check passed.
      DisplayLabel()
      Demographic.DisplayStatus(mobjDataSet)
    End If
  End Function

  ''' <summary>
  ''' Prepares a new chart that starts from this one. In the current dataset it blanks the birth and
  ''' death dates, sex and notes, keeps only the last name of Legal names, and deletes IDs and
  ''' clinical child tables. It then gives the form a new empty CdsDataSet with constraints off,
  ''' clears the tabs and fetch flags, and relabels. mobjOrgDataSet is not touched here.
  ''' </summary>
  Private Sub IRecord_Copy() Implements _Interface.IRecord.Copy
    '***********************************************************************
    ' Sub:         Copy
    '
    ' Description: MoveData by copy to another patient
    '
    ' Parameters:  Nothing
    '
    ' Returns:     Nothing
    '***********************************************************************
    Dim objDataProcess As DataProcess
    Dim objName As CdsDataSet.Name
    Dim objRelation As System.Data.DataRelation
    Dim objPatient As CdsDataSet.Patient
    Dim objNameType As CdsDataSet.NameType
    Dim intN As Integer

    For Each objPatient In mobjDataSet.Patients
      'setting initial value
      objPatient.BirthDate = #12/30/1899#
      objPatient.DeathDate = #12/30/1899#
      objPatient.Sex = "X"
      objPatient.Notes = ""
    Next objPatient

    'Copy non-legal name only
    objRelation = mobjDataSet.Names.ChildRelations(0)
    For Each objName In mobjDataSet.Names
      For intN = 0 To objName.GetChildRows(objRelation).Length - 1
        objNameType = DirectCast(objName.GetChildRows(objRelation)(intN), CdsDataSet.NameType)
        ' Example: a Legal name keeps only its last name, losing first, middle and title; names of
        ' other types are left whole.
        If objNameType.Code = "Legal" Then
          objName.FirstName = ""
          objName.MiddleName = ""
          objName.Title = ""
        End If
      Next intN
    Next objName

    'PatientIDs & Names will be recreated for patients
    objDataProcess = New DataProcess
    objDataProcess.DeleteTable(mobjDataSet.PatientIDs)

    'Child
    objDataProcess.DeleteTable(mobjDataSet.Contacts)
    objDataProcess.DeleteTable(mobjDataSet.Insurances)
    objDataProcess.DeleteTable(mobjDataSet.Problems)
    objDataProcess.DeleteTable(mobjDataSet.Immunizations)
    objDataProcess.DeleteTable(mobjDataSet.Allergies)
    objDataProcess.DeleteTable(mobjDataSet.Risks)
    objDataProcess.DeleteTable(mobjDataSet.Alerts)
    objDataProcess.DeleteTable(mobjDataSet.Families)
    objDataProcess.DeleteTable(mobjDataSet.Recalls)
    mobjDataSet.AcceptChanges()

    DirectCast(Demographic, _Interface.IData).DataSet = Nothing
    mobjDataSet = New CdsDataSet
    mobjDataSet.EnforceConstraints = False
    ' IData_Clear leaves Demographic alone; it was handed Nothing just above. With no PatientIDs
    ' the label shows "Patient, New".
    IData_Clear()
    DisplayLabel()
  End Sub

  ''' <summary>
  ''' Leaves past EMR mode, resets every fetch flag, and lets Utility.RefreshExecute reload the
  ''' chart. mblnOnRefresh makes any DataSet setter call during that work read ByRefresh. It is
  ''' reset only when RefreshExecute returns normally.
  ''' </summary>
  Private Sub IRecord_Refresh() Implements _Interface.IRecord.Refresh
    '***********************************************************************
    ' Sub:         Refresh
    '
    ' Description: Refresh Screen Sub-type
    '
    ' Parameters:  objDataSet - Parent dataset (pass back as reference)
    '
    ' Returns:     Passed back Dataset
    '***********************************************************************
    mblnOnPastEmr = False

    'Refetch data next time
    mblnFetchDataContact = False
    mblnFetchDataInsurance = False
    mblnFetchDataAppointment = False
    mblnFetchDataEncounter = False
    mblnFetchDataProblem = False
    mblnFetchDataRx = False
    mblnFetchDataRequisition = False
    mblnFetchDataLab = False
    mblnFetchDataImmunization = False
    mblnFetchDataAllergy = False
    mblnFetchDataRisk = False
    mblnFetchDataAlert = False
    mblnFetchDataFamily = False
    mblnFetchDataRecall = False
    mblnFetchDataTask = False
    mblnFetchDataReferral = False
    mblnFetchDataAttachment = False
    mblnFetchDataProgress = False

    'Fetch data for all loaded views & cached views
    mblnOnRefresh = True
    Utility.RefreshExecute(DirectCast(Me.DataSet, CdsDataSet), Me)
    mblnOnRefresh = False
  End Sub

  ''' <summary>
  ''' Reassigns the reference rather than copying, so afterwards mobjDataSet and mobjOrgDataSet are
  ''' the same instance. Demographic and the eleven tabs whose edits IRecord_Compare collects are
  ''' reset with Nothing; Appointment, Bill and the other record tabs keep what they show.
  ''' </summary>
  Private Sub IRecord_Undo() Implements _Interface.IRecord.Undo
    '***********************************************************************
    ' Sub:         Undo
    '
    ' Description: Undo
    '
    ' Parameters:  objDataSet - Original dataset
    '
    ' Returns:     Original Dataset
    '***********************************************************************
    mobjDataSet = mobjOrgDataSet

    'Load original data
    DirectCast(Demographic, _Interface.IData).DataSet = Nothing
    DirectCast(Contact, _Interface.IData).DataSet = Nothing
    DirectCast(Insurance, _Interface.IData).DataSet = Nothing
    DirectCast(Problem, _Interface.IData).DataSet = Nothing
    DirectCast(Immunization, _Interface.IData).DataSet = Nothing
    DirectCast(Allergy, _Interface.IData).DataSet = Nothing
    DirectCast(Risk, _Interface.IData).DataSet = Nothing
    DirectCast(Alert, _Interface.IData).DataSet = Nothing
    DirectCast(Family, _Interface.IData).DataSet = Nothing
    DirectCast(Recall, _Interface.IData).DataSet = Nothing
    DirectCast(Rx, _Interface.IData).DataSet = Nothing
    DirectCast(Profile, _Interface.IData).DataSet = Nothing
    DisplayLabel()
  End Sub

  ''' <summary>
  ''' Builds the header text: the record description, then for a chart with PatientIDs each
  ''' patient's non-blank birth date and sex, the first HealthNo, and a past EMR marker. Example:
  ''' "Last, First - birth date - F - 1234567890 - Past EMR". The date is converted with the current
  ''' culture's format. The navigation tree is refreshed after every label change.
  ''' </summary>
  Private Sub DisplayLabel()
    '***********************************************************************
    ' Sub:         DisplayLabel
    '
    ' Description: Display Huge Label
    '
    ' Parameters:  None
    '
    ' Returns:     None
    '***********************************************************************
    Dim objPatient As CdsDataSet.Patient
    Dim objPatientID As CdsDataSet.PatientID
    Dim objRelation As System.Data.DataRelation
    Dim objPatientIDType As CdsDataSet.PatientIDType
    Dim blnHealthNo As Boolean
    Dim strTempText As String

    strTempText = IRecord_Description()
    If CType(mobjDataSet.PatientIDs.Count, Boolean) Then
      'Age
      For Each objPatient In mobjDataSet.Patients
        ' Birth dates equal to the blank literal that IRecord_Copy writes add nothing, so a new or
        ' copied chart shows neither birth date nor sex.
        If objPatient.BirthDate <> #12/30/1899# Then
          strTempText &= " - " & CType(objPatient.BirthDate, String) & " - " & objPatient.Sex
        End If
      Next objPatient

      'HealthNo
      objRelation = mobjDataSet.PatientIDs.ChildRelations(1)
      ' The two Exit For statements stop at the first HealthNo found, so at most one number is
      ' appended.
      For Each objPatientID In mobjDataSet.PatientIDs
        For Each objPatientIDType In objPatientID.GetChildRows(objRelation)
          If objPatientIDType.Code = "HealthNo" Then
            strTempText &= " - " & CType(objPatientID.Identifier, String)
            blnHealthNo = True
            Exit For
          End If
        Next objPatientIDType
        If blnHealthNo Then Exit For
      Next objPatientID

      If mblnOnPastEmr Then
        strTempText &= " - Past EMR"
      End If
    End If

    lblMain.Text = strTempText
    HeroApplication.RefreshTree(Me)
  End Sub

#End Region

#Region " Refresh Timer "

  ''' <summary>
  ''' Stopping first makes each batch of notifications produce one refresh. The old appointment rows
  ''' are removed and accepted, the flag is reset so view 3 is read again on its next FetchData, and
  ''' the tab is rebound to the live dataset.
  ''' </summary>
  Private Sub objRefreshAppointmentTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objRefreshAppointmentTimer.Tick
    '***********************************************************************
    ' Event:       objRefreshAppointmentTimer_Tick
    '
    ' Description: Refresh Appointment under Tick Event
    '
    ' Parameters:  sender 
    '              e
    ' 
    ' Returns:     None
    '***********************************************************************
    Dim objDataProcess As DataProcess

    objRefreshAppointmentTimer.Stop()
    objDataProcess = New DataProcess

    'Remove Old Records
    objDataProcess.DeleteTable(mobjDataSet.Appointments)
    mobjDataSet.AcceptChanges()

    'Allow for refresh and compare
    mblnFetchDataAppointment = False
    DirectCast(Appointment, _Interface.IData).DataSet = DataSet
  End Sub

  ''' <summary>
  ''' Bill has no fetch flag, so rebinding the tab to the emptied table is the whole refresh.
  ''' </summary>
  Private Sub objRefreshBillTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objRefreshBillTimer.Tick
    '***********************************************************************
    ' Event:       objRefreshBillTimer_Tick
    '
    ' Description: Refresh Bill under Tick Event
    '
    ' Parameters:  sender 
    '              e
    ' 
    ' Returns:     None
    '***********************************************************************
    Dim objDataProcess As DataProcess

    objRefreshBillTimer.Stop()
    objDataProcess = New DataProcess

    'Remove Old Records
    objDataProcess.DeleteTable(mobjDataSet.Invoices)
    mobjDataSet.AcceptChanges()

    'Allow for refresh and compare
    DirectCast(Bill, _Interface.IData).DataSet = DataSet
  End Sub

  ''' <summary>
  ''' Refreshes the Problem tab only when it holds no unsaved edits. The tab writes its screen state
  ''' into a copy, and if CompareTable reports a difference the tab keeps what it shows. Otherwise
  ''' the problems are dropped, the flag is reset, and both Problem and Profile are rebound, since
  ''' Profile also shows problems.
  ''' </summary>
  Private Sub objRefreshProblemTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objRefreshProblemTimer.Tick
    '****************************************************************************
    '
    'Sub :  objRefreshProblemTimer_Tick
    '
    'Description 
    '    Refresh Problem under Tick event
    '
    'Parameters
    '    sender
    '    e
    '
    'Returns - None
    '
    '****************************************************************************
    Dim objCdsDataSet As CdsDataSet
    Dim objDataProcess As DataProcess

    objRefreshProblemTimer.Stop()
    objCdsDataSet = DirectCast(CType(mobjDataSet, DataSet).Copy, CdsDataSet)
    objDataProcess = New DataProcess
    'Compare whether there are any changes in objCdsDataSet to mobjDataSet using IData LoadDataSet
    DirectCast(Problem, _Interface.IData).LoadDataSet(objCdsDataSet)
    If Not objDataProcess.CompareTable(objCdsDataSet, objCdsDataSet.Problems) Then
      'Remove Old Records
      objDataProcess.DeleteTable(mobjDataSet.Problems)
      mobjDataSet.AcceptChanges()

      'Allow for refresh and compare
      mblnFetchDataProblem = False
      DirectCast(Problem, _Interface.IData).DataSet = DataSet
      DirectCast(Profile, _Interface.IData).DataSet = DataSet
    End If
  End Sub

  ''' <summary>
  ''' The same steps as the appointment refresh, for encounters and view 5.
  ''' </summary>
  Private Sub objRefreshEncounterTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objRefreshEncounterTimer.Tick
    '***********************************************************************
    ' Event:       objRefreshEncounterTimer_Tick
    '
    ' Description: Refresh Encounter under Tick Event
    '
    ' Parameters:  sender 
    '              e
    ' 
    ' Returns:     None
    '***********************************************************************
    Dim objDataProcess As DataProcess

    objRefreshEncounterTimer.Stop()
    objDataProcess = New DataProcess

    'Remove Old Records
    objDataProcess.DeleteTable(mobjDataSet.Encounters)
    mobjDataSet.AcceptChanges()

    'Allow for refresh and compare
    mblnFetchDataEncounter = False
    DirectCast(Encounter, _Interface.IData).DataSet = DataSet
  End Sub

  ''' <summary>
  ''' As the encounter refresh, for prescriptions and view 7. Profile is rebound as well, since it
  ''' also shows prescriptions.
  ''' </summary>
  Private Sub objRefreshRxTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objRefreshRxTimer.Tick
    '***********************************************************************
    ' Event:       objRefreshRxTimer_Tick
    '
    ' Description: Refresh Rx under Tick Event
    '
    ' Parameters:  sender 
    '              e
    ' 
    ' Returns:     None
    '***********************************************************************
    Dim objDataProcess As DataProcess

    objRefreshRxTimer.Stop()
    objDataProcess = New DataProcess

    'Remove Old Records
    objDataProcess.DeleteTable(mobjDataSet.Rxs)
    mobjDataSet.AcceptChanges()

    'Allow for refresh and compare
    mblnFetchDataRx = False
    DirectCast(Rx, _Interface.IData).DataSet = DataSet
    DirectCast(Profile, _Interface.IData).DataSet = DataSet
  End Sub

  ''' <summary>
  ''' The same steps as the appointment refresh, for requisitions and view 8.
  ''' </summary>
  Private Sub objRefreshRequisitionTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objRefreshRequisitionTimer.Tick
    '***********************************************************************
    ' Event:       objRefreshRequisitionTimer_Tick
    '
    ' Description: Refresh Requisition under Tick Event
    '
    ' Parameters:  sender 
    '              e
    ' 
    ' Returns:     None
    '***********************************************************************
    Dim objDataProcess As DataProcess

    objRefreshRequisitionTimer.Stop()
    objDataProcess = New DataProcess

    'Remove Old Records
    objDataProcess.DeleteTable(mobjDataSet.Requisitions)
    mobjDataSet.AcceptChanges()

    'Allow for refresh and compare
    mblnFetchDataRequisition = False
    DirectCast(Requisition, _Interface.IData).DataSet = DataSet
  End Sub

  ''' <summary>
  ''' The same steps as the appointment refresh, for labs and view 9.
  ''' </summary>
  Private Sub objRefreshLabTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objRefreshLabTimer.Tick
    '***********************************************************************
    ' Event:       objRefreshLabTimer_Tick
    '
    ' Description: Refresh Lab under Tick Event
    '
    ' Parameters:  sender 
    '              e
    ' 
    ' Returns:     None
    '***********************************************************************
    Dim objDataProcess As DataProcess

    objRefreshLabTimer.Stop()
    objDataProcess = New DataProcess

    'Remove Old Records
    objDataProcess.DeleteTable(mobjDataSet.Labs)
    mobjDataSet.AcceptChanges()

    'Allow for refresh and compare
    mblnFetchDataLab = False
    DirectCast(Lab, _Interface.IData).DataSet = DataSet
  End Sub

  ''' <summary>
  ''' The same steps as the appointment refresh, for tasks and view 16.
  ''' </summary>
  Private Sub objRefreshTaskTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objRefreshTaskTimer.Tick
    '***********************************************************************
    ' Event:       objRefreshTaskTimer_Tick
    '
    ' Description: Refresh Task under Tick Event
    '
    ' Parameters:  sender 
    '              e
    ' 
    ' Returns:     None
    '***********************************************************************
    Dim objDataProcess As DataProcess

    objRefreshTaskTimer.Stop()
    objDataProcess = New DataProcess

    'Remove Old Records
    objDataProcess.DeleteTable(mobjDataSet.Tasks)
    mobjDataSet.AcceptChanges()

    'Allow for refresh and compare
    mblnFetchDataTask = False
    DirectCast(Task, _Interface.IData).DataSet = DataSet
  End Sub

  ''' <summary>
  ''' The same steps as the appointment refresh, for referrals and view 17.
  ''' </summary>
  Private Sub objRefreshReferralTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objRefreshReferralTimer.Tick
    '***********************************************************************
    ' Event:       objRefreshReferralTimer_Tick
    '
    ' Description: Refresh Referral under Tick Event
    '
    ' Parameters:  sender 
    '              e
    ' 
    ' Returns:     None
    '***********************************************************************
    Dim objDataProcess As DataProcess

    objRefreshReferralTimer.Stop()
    objDataProcess = New DataProcess

    'Remove Old Records
    objDataProcess.DeleteTable(mobjDataSet.Referrals)
    mobjDataSet.AcceptChanges()

    'Allow for refresh and compare
    mblnFetchDataReferral = False
    DirectCast(Referral, _Interface.IData).DataSet = DataSet
  End Sub

  ''' <summary>
  ''' The same steps as the appointment refresh, for attachments and view 18.
  ''' </summary>
  Private Sub objRefreshAttachmentTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objRefreshAttachmentTimer.Tick
    '***********************************************************************
    ' Event:       objRefreshAttachmentTimer_Tick
    '
    ' Description: Refresh Attachment under Tick Event
    '
    ' Parameters:  sender 
    '              e
    ' 
    ' Returns:     None
    '***********************************************************************
    Dim objDataProcess As DataProcess

    objRefreshAttachmentTimer.Stop()
    objDataProcess = New DataProcess

    'Remove Old Records
    objDataProcess.DeleteTable(mobjDataSet.Attachments)
    mobjDataSet.AcceptChanges()

    'Allow for refresh and compare
    mblnFetchDataAttachment = False
    DirectCast(Attachment, _Interface.IData).DataSet = DataSet
  End Sub

  ''' <summary>
  ''' Progress is refreshed after most record notifications. Its rows are dropped, view 20 is marked
  ''' for a new read, and the tab is rebound.
  ''' </summary>
  Private Sub objRefreshProgressTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objRefreshProgressTimer.Tick
    '***********************************************************************
    ' Event:       objRefreshProgressTimer_Tick
    '
    ' Description: Refresh Progress under Tick Event
    '
    ' Parameters:  sender 
    '              e
    ' 
    ' Returns:     None
    '***********************************************************************
    Dim objDataProcess As DataProcess

    objRefreshProgressTimer.Stop()
    objDataProcess = New DataProcess

    'Remove Old Records
    objDataProcess.DeleteTable(mobjDataSet.Progresses)
    mobjDataSet.AcceptChanges()

    'Allow for refresh and compare
    mblnFetchDataProgress = False
    DirectCast(Progress, _Interface.IData).DataSet = DataSet
  End Sub

#End Region

End Class
