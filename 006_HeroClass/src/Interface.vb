Namespace _Interface

  ''' <summary>The encounter id, as dataset id, read operation and notify type.</summary>
  Public Enum INotifyType
    ''' <summary>
    ''' The same 19 as HeroMessage.OperationTypes.Read, Operation.AuditRead and
    ''' Proxy.Operation.Display.
    ''' </summary>
    Encounter = 19
  End Enum

  ''' <summary>A form or control that shows a DataSet.</summary>
  Public Interface IData
    Property DataSet() As System.Data.DataSet
    Sub LoadDataSet(ByVal objDataSet As System.Data.DataSet)
    Sub Clear()
  End Interface

  ''' <summary>A form that holds one record the main menu acts on.</summary>
  Public Interface IRecord
    Function Compare() As Boolean
    Sub Copy()
    Function Delete() As Boolean
    Function Description() As String
    Function FetchData(ByVal objDataRow As DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, _
      ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet
    Function OkCOpy() As Boolean
    Function OkDelete() As Boolean
    Function Print(ByVal intPrintType As Integer) As Boolean
    Sub Refresh()
    Function Save() As Boolean
    Sub Undo()
  End Interface

  ''' <summary>A code lookup; LookUpInfo receives a HeroControl.LookUpInfo.</summary>
  Public Interface ILookUp
    ReadOnly Property Code() As String
    ReadOnly Property Description() As String
    ReadOnly Property Type() As String
    WriteOnly Property FirstKeyStroke() As Boolean
    ''' <summary>
    ''' An implementation receives the value as Object and must cast it itself; because the property
    ''' is write-only, the value cannot be read back through the interface.
    ''' </summary>
    WriteOnly Property LookUpInfo() As Object
  End Interface

  Public Interface IProfile
    ReadOnly Property Profile(ByVal intViewIndex As Integer) As IProfile
    Sub LoadDataSet(ByVal objDataSet As System.Data.DataSet, ByVal blnClear As Boolean)
  End Interface

  Public Interface IDefault
    ''' <summary>
    ''' Every argument after blnSet is ByRef, so an implementation can hand values back through
    ''' blnFromPatient, strPath, strKey and objValue as well as through the returned string.
    ''' </summary>
    Function SetDefault(ByVal blnSet As Boolean, ByRef blnFromPatient As Boolean, ByRef strPath As String, _
      ByRef strKey As String, ByRef objValue As Object) As String
  End Interface

  Public Interface IPatient
    ReadOnly Property PatientsDataSet() As PatientsDataSet
  End Interface

  Public Interface INotify
    ''' <summary>
    ''' intNotifyType is a plain Integer, so INotifyType.Encounter arrives as its number, 19. The
    ''' new DataSet and the previous one are both handed over.
    ''' </summary>
    Sub Notify(ByVal intNotifyType As Integer, ByVal objNewDataSet As System.Data.DataSet, ByVal objOldDataSet As System.Data.DataSet)
  End Interface

  Public Interface IDatas
    ReadOnly Property DataSet() As System.Data.DataSet
  End Interface

  ''' <summary>A server plug-in that works on the data of a transmission.</summary>
  Public Interface IProcess
    Sub Execute(ByVal strDataBaseName As String, ByVal intOperation As Integer, ByVal objDS As System.Data.DataSet, ByVal strSiteNo As String)
  End Interface

  Public Interface IAudit
    ''' <summary>
    ''' The Boolean result comes with blnNew, strIdentifier, strTag and strModifyRead, which are
    ''' ByRef, so the implementation can set them for the caller.
    ''' </summary>
    Function LoadInfo(ByVal blnEdit As Boolean, ByRef blnNew As Boolean, ByRef strIdentifier As String, _
      ByRef strTag As String, ByRef strModifyRead As String) As Boolean
  End Interface

  Public Interface IPrinted
    WriteOnly Property Printed() As Boolean
  End Interface

  Public Interface ITwain
    Sub Notify()
  End Interface

  Public Interface ICompare
    Function Compare(ByVal objInDataSet As System.Data.DataSet) As Boolean
  End Interface

End Namespace
