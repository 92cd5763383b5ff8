''' <summary>
''' Members get implicit Integer values from zero in declaration order (DemographicView 0,
''' SecurityView 2), so inserting or reordering shifts every later value.
''' </summary>
Public Enum FormProviderIndex
    DemographicView
    ScheduleView
    SecurityView
End Enum
Public Enum FormPatientIndex
    DemographicView
    ContactView
    InsuranceView
    AppointmentView
    BillView
    EncounterView
    ProblemView
    RxView
    RequisitionView
    LabView
    ImmunizationView
    AllergyView
    RiskView
    AlertView
    FamilyView
    RecallView
    TaskView
    ReferralView
    AttachmentView
    ProfileView
    ''' <summary>
    ''' ProgressView, the twenty-first member, is 20.
    ''' </summary>
    ProgressView
End Enum
Public Enum ListAppointmentIndex
    DayView
    MonthView
End Enum
Public Enum FormBillIndex
    InvoiceView
    InvoiceStatusView
End Enum
