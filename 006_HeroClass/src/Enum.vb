' The ids that travel as dataset ids (Factory.vb), operations (Operation.vb), view indices and notify
' types, under the names the forms use.

''' <summary>Windows group flags of HeroMessage.RoleNos, added together.</summary>
<Flags()> _
Public Enum RoleType
  ''' <summary>
  ''' Each value is a single bit, so a RoleNos sum names a set of groups. For example, 10 is
  ''' Providers (2) plus Nurse (8), and one group is tested with RoleNos And value &lt;&gt; 0. A new
  ''' group needs the next power of two, 2048, or the sums stop being unique.
  ''' </summary>
  Administrators = 1
  Providers = 2
  Locum = 4
  Nurse = 8
  Biller = 16
  Recreation = 32
  Group1 = 64
  Group2 = 128
  Group3 = 256
  Group4 = 512
  Group5 = 1024
End Enum

''' <summary>Where a report goes (HeroControl.Report.Initialize).</summary>
Public Enum PrintType
  ''' <summary>
  ''' The values run from 0 to 10 without gaps, and PDF and RTF each come as attachment, file and
  ''' fax variants.
  ''' </summary>
  PdfAttachment = 0
  RtfAttachment = 1
  Printer = 2
  Preview = 3
  PdfFile = 4
  RtfFile = 5
  Text = 6
  Excel = 7
  Xml = 8
  PdfFax = 9
  RtfFax = 10
End Enum

''' <summary>
''' Show, Report and ByTag share Operation.AuditRead, and Refresh and ByRefresh share
''' Operation.Query. A stored value therefore cannot tell them apart, and ToString gives only one
''' name for each group.
''' </summary>
Public Enum OperationType
  Update = Operation.Update
  Insert = Operation.Insert
  Show = Operation.AuditRead
  Report = Operation.AuditRead
  ByTag = Operation.AuditRead
  Refresh = Operation.Query
  ByRefresh = Operation.Query
  ByDate = Operation.TransmizeQuery
End Enum

Public Enum GroupType
  Rx = 20
End Enum

Public Enum CodeType
  GetRecord = Operation.AuditRead
  ResetGrid = Operation.Query
End Enum

Public Enum ViewIndex
  Payment = 17
End Enum

Public Enum ExecuteIndex
  Payment = 1004
End Enum

Public Enum OperationIndex
  View = Operation.AuditRead
  Open = Operation.Query
End Enum

Public Enum DataBase
  Hero = 16
End Enum

Public Enum Service
  Scheduling = Operation.AuditRead
End Enum

Public Enum ErrorType
  ''' <summary>
  ''' 0 is the default of any enum field, so an unset ErrorType reads as NoError, and an unset
  ''' _FormDocument reads as Undefined.
  ''' </summary>
  NoError = 0
End Enum

Public Enum CdsTable
  Recall = 15
End Enum

Public Enum Table
  Encounter = 5
End Enum

Public Enum RetrieveFrom
  Screen = 3
End Enum

Public Enum RecordType
  Code = 10
End Enum

''' <summary>Notify types of a payment save (payment list, bill, patient) and a prescription save (list, patient).</summary>
Public Enum NotifyType
  ''' <summary>
  ''' RecordType and IPatient take their numbers from NotifyIndex (Payment 4, Rx 7), the types the
  ''' patient form listens for, so renumbering NotifyIndex moves them too. ReportType 16 and IData
  ''' 20 are the payments and prescriptions list types, and PrintType 1 is the bill's type.
  ''' </summary>
  PrintType = 1
  RecordType = NotifyIndex.Payment
  ReportType = 16
  IPatient = NotifyIndex.Rx
  IData = 20
End Enum

''' <summary>
''' Notify types (HeroApplication.Notify) that the patient form listens for. The list forms listen for
''' their own: 0 payment, 1 bill, 13 patients, 14 bills, 16 payments, 17 tasks, 18 recalls, 19 encounters,
''' 20 prescriptions, 21 labs, 22 attachments, 23 referrals, 24 files, 26 appointments.
''' </summary>
Public Enum NotifyIndex
  ''' <summary>
  ''' NotifyType, UserMessage, NotificationType, CloseBtn and Log.EventType alias these members, so
  ''' changing a value here changes theirs as well. Patient 13 and Recall 18 equal the patients and
  ''' recalls list types.
  ''' </summary>
  Appointment = 3
  Payment = 4
  Invoice = 5
  Encounter = 6
  Rx = 7
  Requisition = 8
  Task = 9
  Lab = 10
  Referral = 11
  Attachment = 12
  Patient = 13
  Recall = 18
End Enum

Public Enum UserMessage
  SaveScheduling = 26
  SaveDesk = NotifyIndex.Appointment
End Enum

Public Enum NotificationType
  Save = 22
  OpenAttachment = NotifyIndex.Attachment
End Enum

Public Class Notification
  Public Enum enuAction
    Add = 14
  End Enum
End Class

Public Enum CloseBtn
  Reload = NotifyIndex.Requisition
End Enum

Public Enum HEROModule
  Template = Operation.AuditRead
End Enum

''' <summary>Dataset ids of the lists the forms open.</summary>
Public Class DataSets
  ''' <summary>
  ''' Each constant is a Factory id: 10 gives CodeDataSet, 1006 EncountersDataSet, 1012
  ''' AttachmentsDataSet and 1001 PatientsDataSet. App.provider 13 gives ProviderDataSet, and
  ''' App.schedules 1005 gives SchedulesDataSet.
  ''' </summary>
  Public Const Code As Integer = 10
  Public Const Encounters As Integer = 1006
  Public Const Attachments As Integer = 1012
  Public Const MasterPatient As Integer = 1001
  Public Enum App
    provider = 13
    schedules = 1005
  End Enum
End Class

Public Class Enumerations
  Public Enum UI
    ''' <summary>
    ''' 1004 is the Factory id of PaymentsDataSet, the same number as ExecuteIndex.Payment.
    ''' </summary>
    Payments = 1004
  End Enum
  Public Enum UIAction
    Query = Operation.AuditRead
  End Enum
End Class


Public Class Log
  Public Enum EventType
    Save = 23
    Communication = NotifyIndex.Referral
  End Enum
End Class

Public Class Utility
  Public Enum NotifyTypes
    Read = Operation.AuditRead
    Write = 21
  End Enum
  Public Enum FileNotifyTypes
    Patients = 1001
    Labs = 1011
  End Enum
  Public Class ProviderDB
    Public Enum SelectAction
      ''' <summary>
      ''' Both actions hold 13, so a value alone cannot tell GetPrimary from GetFaxTo. The same
      ''' holds for InsurerDB's 24, while PatientDB keeps 1001 and 14 apart.
      ''' </summary>
      GetPrimary = 13
      GetFaxTo = 13
    End Enum
  End Class
  Public Class PatientDB
    Public Enum SelectAction
      GetPrimary = 1001
      GetFaxTo = 14
    End Enum
  End Class
  Public Class InsurerDB
    Public Enum SelectAction
      GetPrimary = 24
      GetFaxTo = 24
    End Enum
  End Class
End Class

' The client's other names for dataset ids, operations and view indices.

Public Enum OperationEnum
  All = Operation.AuditRead
  New_of = Operation.Add
  Insert = Operation.Insert
  Update = Operation.Update
  RetData = Operation.AuditAdd
  DeleteOk = Operation.Delete
End Enum

Public Enum DataSetEnum
  RoutePatient = 13
  Cds = 14
  TempContact9002 = 1001
End Enum

''' <summary>Report data types (ReportsDataSet.Report.DataSetType), each a Factory id.</summary>
Public Enum DataSetType
  ''' <summary>
  ''' Ids from 10001 up are report-only and reuse other typed sets in Factory. Summary 10002 gives
  ''' CdsDataSet, RecallsCompliance 10003 gives RecallsDataSet, RxItem 10004 gives RxsDataSet, and
  ''' Mro 101 gives FilesDataSet.
  ''' </summary>
  Code = 10
  Report = 12
  Provider = 13
  Patient = 14
  Invoice = 15
  Appointment = 16
  Payment = 17
  Encounter = 19
  Rx = 20
  Lab = 21
  Insurer = 24
  Referral = 25
  Attachment = 27
  Requisition = 31
  ScheduleDay = 33
  FileItem = 35
  Mro = 101
  Patients = 1001
  Recalls = 1007
  Tasks = 1008
  Statement = 10001
  Summary = 10002
  RecallsCompliance = 10003
  RxItem = 10004
  LabItem = 10005
  InvoiceItem = 10006
  CodeUsage = 10008
  Generic = 20000
End Enum

Public Class ModuleEnum
  Public Enum ModuleIndex
    Report = 1003
  End Enum
  Public Enum DataSetTypeIndex
    AppointmentsByDate = 16
    ScheduleDay = 33
  End Enum
  Public Enum ReportIndex
    XMLReports = Operation.TransmizeQuery
  End Enum
End Class

Public Enum _DataSet
  Test = 10
  Requisition = 31
End Enum

Public Enum ScreenType
  ''' <summary>
  ''' Template and Form are both 26, the Factory id of TemplateDataSet.
  ''' </summary>
  General = 14
  Template = 26
  Form = 26
  CdsDataSet = 1001
End Enum

Public Enum ReadType
  Form = Operation.AuditRead
  General = Operation.TransmizeQuery
End Enum

Public Enum ProcessTypes
  ModifyAttachment = 27
  RetrieveMasterPatient = 1001
  RetrieveAttachment = 1012
End Enum

Public Enum ModuleTypes
  Attachments = Operation.AuditRead
End Enum

Public Enum eOptimistic
  BySite = Operation.Update
End Enum

''' <summary>View indices of the patient form (IRecord.FetchData, IProfile.Profile).</summary>
Public Enum DomainIndex
  Rx = 7
  Patients = 19
End Enum

Public Enum OmhTbl
  Family = 14
  TreatmentFamily = 19
End Enum

Public Enum Window
  PatientLab = 9
End Enum

Public Enum RecordOperation
  ViewData = Operation.AuditRead
  EditData = Operation.Query
End Enum

Public Enum OmhOptr
  OmhOptrOpenRecord = Operation.AuditRead
  OmhOptrCancelRecord = Operation.Query
End Enum

Public Enum EIRAction
  Attachment = 27
End Enum

Public Enum EIREvent
  ReadInsert = Operation.AuditRead
End Enum

Public Enum DataServiceType
  Insurer = 24
  Invoices = 1002
End Enum

Public Enum ReportType
  Insurer = Operation.AuditRead
  StatementTrial = Operation.TransmizeQuery
End Enum

Public Enum TableDef
  ''' <summary>
  ''' Drug 22, here and in EntityDef, is the Factory id of DrugDataSet.
  ''' </summary>
  Drug = 22
End Enum

Public Enum EntityDef
  Drug = 22
End Enum

Public Enum HelpDef
  Drug = Operation.AuditRead
End Enum

Public Enum WorkerMsgType
  ReadPatient = 1001
  Read = 2007
End Enum

Public Enum ModuleType
  Patient = 14
End Enum

Public Enum WorkerModuleType
  Audit = 2007
End Enum

Public Enum WorkerType
  GetPatientInfo = Operation.AuditRead
  Selects = Operation.AuditRead
End Enum

Public Class AdminService
  Public Enum AdminFunction
    TemplateFind = 26
  End Enum
End Class

Public Enum Modules
  Report = 1000
End Enum

''' <summary>Dataset ids of code lookups (LookUpInfo.DataSet).</summary>
Public Enum DataSetCode
  ''' <summary>
  ''' In Factory, 11 gives FeeDataSet (procedure fees) and 23 gives CodeComplexDataSet (colour
  ''' codes).
  ''' </summary>
  Procedure = 11
  Color = 23
End Enum

''' <summary>Colour keys, used by name.</summary>
Public Enum CodeTable
  ''' <summary>
  ''' No values are given, so the members are 0, 1 and 2 in declaration order. Because the keys are
  ''' used by name, renaming a member changes its key, while reordering does not.
  ''' </summary>
  Internal_
  Encounter_ACT_
  Encounter_INACT_
End Enum

Public Enum colSave
  Query = 34
End Enum

Public Enum _FormDocument
  Undefined = 0
End Enum

Public Class HeroBase
  ''' <summary>The Universe of a site number row.</summary>
  Public Const Universe As String = "SITENO"
  Public Enum NotifyType
    ''' <summary>
    ''' This NotifyType is nested and distinct from the top-level NotifyType, so code outside
    ''' HeroBase must qualify it.
    ''' </summary>
    Write = 17
  End Enum
  Public Enum ProductType
    Tasks = 18
  End Enum
End Class
