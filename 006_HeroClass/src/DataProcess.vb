''' <summary>
''' The data layer. This part holds the settings of a call and the helpers both ends use on a DataSet:
''' the utility flag columns (Deleted, Check, ReadOnly ...) are left out of what is sent or exported and
''' are filled in again after a read, and changes are measured by value. The database side (Read, Write,
''' TransmitRead, ExecuteSql, FetchDataString) is in DataProcessServer.vb.
''' </summary>
Partial Public Class DataProcess

  Public Enum OperationType
    CollectTouchSelect = 18
  End Enum

  Public Enum NameType
    Task = 19
  End Enum

  Private Const RegistryKeyPath As String = "Software\Soldevo\HEROCMS\"

  ''' <summary>Boolean columns that steer the program rather than hold data (PelreNex Constant.vb).</summary>
  Private Shared ReadOnly mstrFlagColumns() As String = {"Replicated", "Check", "Deleted", "Search", "Searchable", _
    "NotReadOnly", "ReadOnly", "ReadOnlyChildren", "AllDataOnly", "WriteOnly", "NoCleanDelete", "NoQuery"}

  Private mstrDataBaseName, mstrUser, mstrDomain, mstrFilter, mstrSiteNo As String
  Private mintRoleNos, mintMessageType, mintOperation As Integer
  Private mdtmSynchronizeDate As Date
  Private mobjStringDictionary As Specialized.StringDictionary
  Private mstrRetValue, mstrRetWarning As String
  Private mintRetWarningNo As Integer

  Public Property DataBaseName() As String
    Get
      Return mstrDataBaseName
    End Get
    Set(ByVal Value As String)
      mstrDataBaseName = Value
    End Set
  End Property

  Public Property User() As String
    Get
      Return mstrUser
    End Get
    Set(ByVal Value As String)
      mstrUser = Value
    End Set
  End Property

  Public Property Domain() As String
    Get
      Return mstrDomain
    End Get
    Set(ByVal Value As String)
      mstrDomain = Value
    End Set
  End Property

  Public Property Filter() As String
    Get
      Return mstrFilter
    End Get
    Set(ByVal Value As String)
      mstrFilter = Value
    End Set
  End Property

  Public Property RoleNos() As Integer
    Get
      Return mintRoleNos
    End Get
    Set(ByVal Value As Integer)
      mintRoleNos = Value
    End Set
  End Property

  ''' <summary>Dataset id of the message.</summary>
  Public Property MessageType() As Integer
    Get
      Return mintMessageType
    End Get
    Set(ByVal Value As Integer)
      mintMessageType = Value
    End Set
  End Property

  Public Property Operation() As Integer
    Get
      Return mintOperation
    End Get
    Set(ByVal Value As Integer)
      mintOperation = Value
    End Set
  End Property

  Public Property SiteNo() As String
    Get
      Return mstrSiteNo
    End Get
    Set(ByVal Value As String)
      mstrSiteNo = Value
    End Set
  End Property

  ''' <summary>#12/30/1899# means none.</summary>
  Public Property SynchronizeDate() As Date
    Get
      Return mdtmSynchronizeDate
    End Get
    Set(ByVal Value As Date)
      mdtmSynchronizeDate = Value
    End Set
  End Property

  Public Property StringDictionary() As Specialized.StringDictionary
    Get
      Return mobjStringDictionary
    End Get
    Set(ByVal Value As Specialized.StringDictionary)
      mobjStringDictionary = Value
    End Set
  End Property

  Public ReadOnly Property RetValue() As String
    Get
      Return mstrRetValue
    End Get
  End Property

  Public ReadOnly Property RetWarning() As String
    Get
      Return mstrRetWarning
    End Get
  End Property

  Public Property RetWarningNo() As Integer
    Get
      Return mintRetWarningNo
    End Get
    Set(ByVal Value As Integer)
      mintRetWarningNo = Value
    End Set
  End Property

  ''' <summary>
  ''' The application's database login: the site user name of this machine's configuration, with the
  ''' machine name in front when blnQualified.
  ''' </summary>
  Public Shared Function UserName(ByVal blnQualified As Boolean) As String
    Return IIf(blnQualified, Environment.MachineName & "\", "") & RegistryValue("SiteUserName")
  End Function

  ''' <summary>The password of that login, as the configuration keeps it (encrypted) when blnEncrypted.</summary>
  Public Shared Function FetchData(ByVal blnEncrypted As Boolean) As String
    If blnEncrypted Then Return RegistryValue("SitePassword")
    Return Proxy.Decrypt(RegistryValue("SitePassword"), True)
  End Function

  Private Shared Function RegistryValue(ByVal strName As String) As String
    Dim objKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(RegistryKeyPath)
    If objKey Is Nothing Then Return ""
    Return CStr(objKey.GetValue(strName))
  End Function

  ''' <summary>
  ''' A copy of the set to send: flags that are False are left out (null), so the message carries only the
  ''' flags that say something. UnClean puts them back.
  ''' </summary>
  Public Function Compact(ByVal objDataSet As System.Data.DataSet) As System.Data.DataSet
    Compact = objDataSet.Copy()
    For Each objDataTable As DataTable In Compact.Tables
      For Each objDataColumn As DataColumn In FlagColumns(objDataTable)
        For Each objDataRow As DataRow In objDataTable.Rows
          If objDataRow.RowState <> DataRowState.Deleted AndAlso Not objDataRow.IsNull(objDataColumn) AndAlso _
              CBool(objDataRow(objDataColumn)) = False Then objDataRow(objDataColumn) = DBNull.Value
        Next
      Next
    Next
  End Function

  ''' <summary>
  ''' Readies a set for export or WriteXml: rows flagged Deleted go (unless flagged NoCleanDelete), and the
  ''' flag columns and ModifyRead are emptied, so the file holds data only.
  ''' </summary>
  Public Sub Clean(ByVal objDataSet As System.Data.DataSet)
    Dim blnEnforceConstraints As Boolean = objDataSet.EnforceConstraints
    objDataSet.EnforceConstraints = False
    For Each objDataTable As DataTable In objDataSet.Tables
      If objDataTable.Columns.Contains("Deleted") Then
        For Each objDataRow As DataRow In objDataTable.Select("Deleted = True")
          If Not (objDataTable.Columns.Contains("NoCleanDelete") AndAlso IsTrue(objDataRow, "NoCleanDelete")) Then DeleteRow(objDataRow)
        Next
      End If
    Next
    objDataSet.AcceptChanges()
    For Each objDataTable As DataTable In objDataSet.Tables
      Dim objColumns As ArrayList = FlagColumns(objDataTable)
      If objDataTable.Columns.Contains("ModifyRead") Then objColumns.Add(objDataTable.Columns("ModifyRead"))
      For Each objDataColumn As DataColumn In objColumns
        For Each objDataRow As DataRow In objDataTable.Rows
          objDataRow(objDataColumn) = DBNull.Value
        Next
      Next
    Next
    objDataSet.AcceptChanges()
    objDataSet.EnforceConstraints = blnEnforceConstraints
  End Sub

  ''' <summary>
  ''' After a set is read or sent: flag columns left out (null) become False, so the typed properties can
  ''' be read. With blnAcceptChanges (the default) the set then counts as unchanged.
  ''' </summary>
  Public Sub UnClean(ByVal objDataSet As System.Data.DataSet, Optional ByVal blnAcceptChanges As Boolean = True)
    For Each objDataTable As DataTable In objDataSet.Tables
      For Each objDataColumn As DataColumn In FlagColumns(objDataTable)
        For Each objDataRow As DataRow In objDataTable.Rows
          If objDataRow.RowState <> DataRowState.Deleted AndAlso objDataRow.IsNull(objDataColumn) Then objDataRow(objDataColumn) = False
        Next
      Next
    Next
    If blnAcceptChanges Then objDataSet.AcceptChanges()
  End Sub

  ''' <summary>True when the set holds a change that is not saved.</summary>
  Public Function Compare(ByVal objDataSet As System.Data.DataSet) As Boolean
    For Each objDataTable As DataTable In objDataSet.Tables
      If CompareTable(objDataSet, objDataTable) Then Return True
    Next
    Return False
  End Function

  Public Function CompareTable(ByVal objDataSet As System.Data.DataSet, ByVal objDataTable As DataTable) As Boolean
    For Each objDataRow As DataRow In objDataTable.Rows
      If CompareRow(objDataSet, objDataTable, objDataRow) Then Return True
    Next
    Return False
  End Function

  ''' <summary>
  ''' True when the row is new, deleted, or holds a value other than the one it was read with. Program
  ''' flags other than Deleted do not count, and an empty text equals a null one.
  ''' </summary>
  Public Function CompareRow(ByVal objDataSet As System.Data.DataSet, ByVal objDataTable As DataTable, ByVal objDataRow As DataRow) As Boolean
    Select Case objDataRow.RowState
      Case DataRowState.Added, DataRowState.Deleted
        Return True
      Case DataRowState.Modified
        For Each objDataColumn As DataColumn In objDataTable.Columns
          If objDataColumn.ColumnName = "Deleted" OrElse Not IsFlagColumn(objDataColumn) Then
            Dim objOriginal As Object = objDataRow(objDataColumn, DataRowVersion.Original)
            Dim objCurrent As Object = objDataRow(objDataColumn, DataRowVersion.Current)
            If objDataColumn.DataType Is GetType(String) Then
              If CStr(IIf(IsDBNull(objOriginal), "", objOriginal)) <> CStr(IIf(IsDBNull(objCurrent), "", objCurrent)) Then Return True
            ElseIf Not objOriginal.Equals(objCurrent) Then
              Return True
            End If
          End If
        Next
    End Select
    Return False
  End Function

  ''' <summary>Deletes every row of the table, with the rows that hang under them.</summary>
  Public Sub DeleteTable(ByVal objDataTable As DataTable)
    For intRow As Integer = objDataTable.Rows.Count - 1 To 0 Step -1
      If intRow < objDataTable.Rows.Count Then DeleteRow(objDataTable.Rows(intRow))
    Next
  End Sub

  ''' <summary>
  ''' Moves the date and time values of the set by intHours (a difference of time zones). Pure dates
  ''' (midnight) and the empty date stay as they are.
  ''' </summary>
  Public Sub AdjustUtc(ByVal objDataSet As System.Data.DataSet, ByVal intHours As Integer)
    If objDataSet Is Nothing OrElse intHours = 0 Then Exit Sub
    For Each objDataTable As DataTable In objDataSet.Tables
      For Each objDataColumn As DataColumn In objDataTable.Columns
        If objDataColumn.DataType Is GetType(Date) AndAlso Not objDataColumn.ReadOnly Then
          For Each objDataRow As DataRow In objDataTable.Rows
            If objDataRow.RowState <> DataRowState.Deleted AndAlso Not objDataRow.IsNull(objDataColumn) AndAlso _
                CDate(objDataRow(objDataColumn)).TimeOfDay <> TimeSpan.Zero Then
              objDataRow(objDataColumn) = CDate(objDataRow(objDataColumn)).AddHours(intHours)
            End If
          Next
        End If
      Next
    Next
  End Sub

  Private Sub DeleteRow(ByVal objDataRow As DataRow)
    If objDataRow.RowState = DataRowState.Deleted OrElse objDataRow.RowState = DataRowState.Detached Then Exit Sub
    For Each objDataRelation As DataRelation In objDataRow.Table.ChildRelations
      For Each objChildRow As DataRow In objDataRow.GetChildRows(objDataRelation)
        DeleteRow(objChildRow)
      Next
    Next
    If objDataRow.RowState <> DataRowState.Deleted AndAlso objDataRow.RowState <> DataRowState.Detached Then objDataRow.Delete()
  End Sub

  Private Shared Function IsTrue(ByVal objDataRow As DataRow, ByVal strColumn As String) As Boolean
    Return Not objDataRow.IsNull(strColumn) AndAlso CBool(objDataRow(strColumn))
  End Function

  ''' <summary>A flag column: one of the names above, or a Boolean column of a "Share" or "Join_" link.</summary>
  Private Shared Function IsFlagColumn(ByVal objDataColumn As DataColumn) As Boolean
    Return objDataColumn.DataType Is GetType(Boolean) AndAlso _
      (Array.IndexOf(mstrFlagColumns, objDataColumn.ColumnName) >= 0 OrElse _
      InStr(objDataColumn.ColumnName, "Share") > 0 OrElse InStr(objDataColumn.ColumnName, "Join_") > 0)
  End Function

  Private Shared Function FlagColumns(ByVal objDataTable As DataTable) As ArrayList
    FlagColumns = New ArrayList
    For Each objDataColumn As DataColumn In objDataTable.Columns
      If IsFlagColumn(objDataColumn) AndAlso Not objDataColumn.ReadOnly Then FlagColumns.Add(objDataColumn)
    Next
  End Function

End Class
