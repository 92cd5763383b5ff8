''' <summary>
''' Builds the typed DataSet that a dataset id (HeroMessage.InDataSet/RetDataSet, LookUpInfo.DataSet, a
''' report's DataSetType) stands for. An id with no typed set gives a plain DataSet that ReadXml fills by
''' inference.
''' </summary>
Public Class Factory

  ''' <summary>
  ''' Each call returns a new, empty instance, so callers never share tables. Several ids share a
  ''' type: -1, 14 and 10002 give CdsDataSet; 101, 1014 and 2008 give FilesDataSet; 2000, 2001 and
  ''' 2003 give SynchronizeDataSet. Report ids such as 10003 and 10007 reuse the list sets of 1007
  ''' and 1002.
  ''' </summary>
  Public Shared Function DataSet(ByVal intDataSet As Integer) As System.Data.DataSet
    Select Case intDataSet
      Case -1 : Return New CdsDataSet ' OmdCds report
      ' 10 matches DataSetType.Code, DataSets.Code and _DataSet.Test, so all three build a
      ' CodeDataSet.
      Case 10 : Return New CodeDataSet
      Case 11 : Return New FeeDataSet ' procedure fees
      Case 12 : Return New ReportDataSet
      Case 13 : Return New ProviderDataSet
      Case 14 : Return New CdsDataSet
      Case 15 : Return New InvoiceDataSet
      Case 16 : Return New AppointmentDataSet
      Case 17 : Return New PaymentDataSet
      Case 18 : Return New TaskDataSet
      Case 19 : Return New EncounterDataSet
      Case 20 : Return New RxDataSet
      Case 21 : Return New LabDataSet
      Case 22 : Return New DrugDataSet
      Case 23 : Return New CodeComplexDataSet ' colour codes
      Case 24 : Return New InsurerDataSet
      Case 25 : Return New ReferralDataSet
      Case 26 : Return New TemplateDataSet
      Case 27 : Return New AttachmentDataSet
      Case 28 : Return New FileDataSet
      Case 29 : Return New SuperCodeDataSet
      Case 31 : Return New RequisitionDataSet
      Case 32 : Return New ConfigDataSet
      Case 33 : Return New ScheduleDayDataSet
      Case 34 : Return New QueryDataSet
      Case 35 : Return New FileItemDataSet
      Case 36 : Return New AllergyDataSet
      Case 101 : Return New FilesDataSet ' MRO report
      Case 1000 : Return New ReportsDataSet
      Case 1001 : Return New PatientsDataSet
      Case 1002 : Return New InvoicesDataSet
      Case 1003 : Return New AppointmentsDataSet
      Case 1004 : Return New PaymentsDataSet
      Case 1005 : Return New SchedulesDataSet
      Case 1006 : Return New EncountersDataSet
      Case 1007 : Return New RecallsDataSet
      Case 1008 : Return New TasksDataSet
      Case 1010 : Return New RxsDataSet
      Case 1011 : Return New LabsDataSet
      Case 1012 : Return New AttachmentsDataSet
      Case 1013 : Return New ReferralsDataSet
      Case 1014 : Return New FilesDataSet
      Case 1015 : Return New InvoiceItemsDataSet
      Case 2000 : Return New SynchronizeDataSet ' Site
      Case 2001 : Return New SynchronizeDataSet
      Case 2002 : Return New ProblemDataSet
      Case 2003 : Return New SynchronizeDataSet ' FmsTransaction
      Case 2005 : Return New UpdateDataSet
      Case 2006 : Return New DefaultPatientDataSet
      Case 2007 : Return New AuditDataSet
      Case 2008 : Return New FilesDataSet ' ObecIn
      Case 2009 : Return New LicenceDataSet
      Case 10001 : Return New StatementDataSet ' Statement report
      Case 10002 : Return New CdsDataSet ' Summary report
      Case 10003 : Return New RecallsDataSet ' RecallsCompliance report
      Case 10004 : Return New RxsDataSet ' RxItem report
      Case 10005 : Return New LabsDataSet ' LabItem report
      Case 10006 : Return New InvoiceItemsDataSet ' InvoiceItem report
      Case 10007 : Return New InvoicesDataSet ' Cutoff report
      Case 10008 : Return New CodeDataSet ' CodeUsage report
      ' 10009 and 10010 sit in the report range, but DataSetType has no member for them.
      Case 10009 : Return New ChangePasswordDataSet
      Case 10010 : Return New MembershipDataSet
      Case 20000 : Return New GenericDataSet ' Generic report
      ' Any other id, including gaps such as 0, 30 and 1009, falls through to here without an
      ' error. The untyped DataSet has no tables until ReadXml infers them from the data, so
      ' callers get no typed rows or column types.
      Case Else : Return New System.Data.DataSet
    End Select
  End Function

End Class
