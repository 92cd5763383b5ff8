Imports System.Collections.Generic
Imports Npgsql

''' <summary>
''' The server side of DataProcess: the typed DataSets in PostgreSQL (db/schema.sql of 001_HeroWebService). Each
''' DataSet table is the SQL table of the same name (unquoted, so lower case) with a key &lt;table&gt;id and, for each
''' parent it has in some DataSet, a column &lt;parent&gt;id. Columns are matched by name, so one SQL table serves every
''' DataSet that holds a table of that name, and a table or column the database lacks is passed over.
''' </summary>
Partial Public Class DataProcess

  ' database -> table -> column -> SQL type, read once from the catalog (again after ExecuteSql)
  Private Shared mobjCatalog As New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))
  Private mobjTables As Dictionary(Of String, Dictionary(Of String, String))
  ' the keys of the rows this object read whose table has no key column, for writing them back (Process.UpDate)
  Private mobjReadKeys As New Dictionary(Of DataRow, Integer)

  ''' <summary>The connection string of this DataBaseName: the server from the "Site SQL" setting.</summary>
  Public ReadOnly Property FetchDataString() As String
    Get
      Return System.Configuration.ConfigurationManager.AppSettings("Site SQL") & ";Database=" & _
        LCase(IIf(Len(mstrDataBaseName) = 0, "HEROCMS", mstrDataBaseName))
    End Get
  End Property

  ''' <summary>
  ''' Fills objRetDS with the rows that match objInDS (query by example: each value in the input's rows, "*" (or SQL's "%") and
  ''' "?" as wild cards, a child row as "has such a child"; or the SQL function of its ModifyRead) and their child
  ''' rows, and returns them as XML, at least &lt;Root&gt;&lt;/Root&gt;. The dates move by intUtcOffSet hours.
  ''' </summary>
  ''' <param name="blnAll">The callers' flag (ProcessBillingFile.vb passes False); this server reads the same either way.</param>
  Public Function Read(ByVal objInDS As DataSet, ByVal objRetDS As DataSet, Optional ByVal blnAll As Boolean = True, _
      Optional ByVal intUtcOffSet As Integer = 0) As XmlDocument
    Using objConnection As NpgsqlConnection = SqlConnection()
      SqlFill(objConnection, objRetDS, SqlRootIds(objConnection, objInDS, objRetDS.Tables(0)), objInDS)
    End Using
    AdjustUtc(objRetDS, intUtcOffSet)
    Return SqlXml(objRetDS)
  End Function

  ''' <summary>
  ''' Reads for a transmission: the rows that the SQL function strProc (SiteNo, SynchronizeDate) names, or else the
  ''' root rows not yet Replicated; the FMS answering a site (TransmizeUpDateSiteDate) hands the site each row once, as
  ''' the table transmitted keeps. Nothing when there are none, which ends the callers' loops.
  ''' </summary>
  ''' <param name="blnAll">False for the site's synchronize row, which the FMS hands each time.</param>
  Public Function TransmitRead(ByVal objDS As DataSet, Optional ByVal strProc As String = Nothing, _
      Optional ByVal intUtcOffSet As Integer = 0, Optional ByVal blnAll As Boolean = True) As XmlDocument
    Using objConnection As NpgsqlConnection = SqlConnection()
      Dim objCommand As New NpgsqlCommand("", objConnection)
      Dim strRoot As String = LCase(objDS.Tables(0).TableName)
      If Len(strProc) Then
        objCommand.CommandText = "SELECT * FROM " & LCase(strProc) & "(@siteno, @date)"
        objCommand.Parameters.AddWithValue("siteno", NpgsqlTypes.NpgsqlDbType.Text, IIf(mstrSiteNo Is Nothing, DBNull.Value, mstrSiteNo))
        objCommand.Parameters.AddWithValue("date", mdtmSynchronizeDate)
      ElseIf SqlColumns(objConnection, strRoot) IsNot Nothing Then
        objCommand.CommandText = "SELECT " & strRoot & "id FROM " & SqlName(strRoot) & _
          IIf(SqlColumns(objConnection, strRoot).ContainsKey("replicated"), " WHERE NOT COALESCE(replicated, FALSE)", "")
        If blnAll And (mintOperation = HeroClass.Operation.TransmizeUpDateSiteDate Or mintOperation = HeroClass.Operation.TransmizeUpDateSite) _
            And SqlColumns(objConnection, "transmitted") IsNot Nothing Then
          objCommand.CommandText = "INSERT INTO transmitted (siteno, tablename, id) SELECT COALESCE(@siteno, ''), '" & strRoot & "', id FROM (" & _
            objCommand.CommandText & ") t (id) ORDER BY id ON CONFLICT DO NOTHING RETURNING id"
          objCommand.Parameters.AddWithValue("siteno", NpgsqlTypes.NpgsqlDbType.Text, IIf(mstrSiteNo Is Nothing, DBNull.Value, mstrSiteNo))
        End If
      End If
      SqlFill(objConnection, objDS, SqlIds(objCommand))
    End Using
    AdjustUtc(objDS, intUtcOffSet)
    If objDS.Tables(0).Rows.Count = 0 Then Return Nothing
    Return SqlXml(objDS)
  End Function

  ''' <summary>
  ''' Writes the new and changed rows (every row with blnAll), parents first: a row with its key is updated, one without
  ''' is inserted and gets its key, and a row whose Deleted column is set (or that was deleted from the set) is deleted
  ''' with its children. The first root row's key comes back in RetValue.
  ''' </summary>
  ''' <param name="blnAll">Also the unchanged rows (Process.UpDate writes back the updates it read and ran).</param>
  Public Sub Write(ByVal objDS As DataSet, Optional ByVal blnAll As Boolean = False)
    ' the check of a window's save that the database has as a function &lt;DataSet&gt;Warning (the Rx's drug utilization
    ' review): its warning comes back (RetWarningNo -1) and nothing is written, until the rows come again with that number
    If mintRetWarningNo = 0 And objDS.Tables.Count > 0 And New Integer() {HeroClass.Operation.Write, HeroClass.Operation.Add, _
        HeroClass.Operation.Update, HeroClass.Operation.Insert}.Contains(mintOperation) Then
      Using objConnection As NpgsqlConnection = SqlConnection()
        Dim strFunction As String = LCase(Replace(objDS.DataSetName, "DataSet", "")) & "warning"
        If SqlColumns(objConnection, strFunction & "()") IsNot Nothing Then
          mstrRetWarning = If(SqlFunction(objConnection, objDS, "SELECT " & strFunction & "(CAST(@in AS xml), @filter, @siteno)").ExecuteScalar(), "").ToString
          If Len(mstrRetWarning) Then mintRetWarningNo = -1 : mstrRetValue = Nothing : Exit Sub
        End If
      End Using
    End If
    Try
      SqlWrite(objDS, blnAll)
    Catch objException As PostgresException When objException.SqlState = PostgresErrorCodes.UniqueViolation
      ' a key that is taken: the client (Utility.WriteExecute) offers to find the record that exists
      Throw New HeroException(HeroException.ErrorEnum.RecordExist, objException.MessageText, objException)
    End Try
    ' what a site receives from the FMS (TransmizeRead) is Replicated, not sent back as the site's own; what the FMS
    ' receives from a site (TransmizeWrite) is transmitted to that site, not handed back to it
    Dim strRoot As String = LCase(objDS.Tables(0).TableName)
    If (mintOperation = HeroClass.Operation.TransmizeRead Or mintOperation = HeroClass.Operation.TransmizeWrite) And objDS.Tables(0).Columns.Contains(strRoot & "id") Then
      Using objConnection As NpgsqlConnection = SqlConnection()
        Dim objCommand As New NpgsqlCommand(IIf(mintOperation = HeroClass.Operation.TransmizeRead, _
          "UPDATE " & SqlName(strRoot) & " SET replicated = TRUE WHERE " & strRoot & "id = ANY(@ids)", _
          "INSERT INTO transmitted (siteno, tablename, id) SELECT COALESCE(@siteno, ''), '" & strRoot & "', unnest(@ids) ON CONFLICT DO NOTHING"), objConnection)
        objCommand.Parameters.AddWithValue("ids", (From objRow As DataRow In objDS.Tables(0).Select() Where Not objRow.IsNull(strRoot & "id") Select CInt(objRow(strRoot & "id"))).ToArray())
        objCommand.Parameters.AddWithValue("siteno", NpgsqlTypes.NpgsqlDbType.Text, IIf(mstrSiteNo Is Nothing, DBNull.Value, mstrSiteNo))
        Dim objColumns As Dictionary(Of String, String) = SqlColumns(objConnection, strRoot)
        If objColumns IsNot Nothing AndAlso objColumns.ContainsKey("replicated") AndAlso _
            (mintOperation = HeroClass.Operation.TransmizeRead OrElse SqlColumns(objConnection, "transmitted") IsNot Nothing) Then objCommand.ExecuteNonQuery()
      End Using
    End If
  End Sub

  Private Sub SqlWrite(ByVal objDS As DataSet, ByVal blnAll As Boolean)
    Dim objKeys As New Dictionary(Of DataRow, Integer)
    Dim objUpdated As New List(Of DataRow)
    Dim objMatched As New List(Of DataRow)
    Dim objReplaced As New List(Of String)
    Dim objParents As New List(Of Tuple(Of DataRow, DataRelation, DataRow))
    mstrRetValue = Nothing
    mstrRetWarning = Nothing
    Using objConnection As NpgsqlConnection = SqlConnection()
      Using objTransaction As NpgsqlTransaction = objConnection.BeginTransaction()
        For Each objTable As DataTable In SqlOrdered(objDS)
          Dim strTable As String = LCase(objTable.TableName)
          Dim objColumns As Dictionary(Of String, String) = SqlColumns(objConnection, strTable)
          For Each objRow As DataRow In objTable.Select("", "", DataViewRowState.CurrentRows Or DataViewRowState.Deleted)
            Dim objCommand As New NpgsqlCommand("", objConnection, objTransaction)
            Dim intKey As Integer = SqlKey(objRow)
            ' an Add makes a new record, also of rows copied from one that exists (auto-bill, bill from a list); the keys of rows
            ' that a site and its FMS hand each other (TransmizeWrite, TransmizeRead) are the other database's
            If (mintOperation = HeroClass.Operation.Add Or mintOperation = HeroClass.Operation.TransmizeWrite Or mintOperation = HeroClass.Operation.TransmizeRead) _
                And objRow.RowState <> DataRowState.Deleted Then intKey = 0
            ' a record sent again without its key (a second Save of an open window) is the one its identifiers name
            If intKey = 0 And objTable Is objDS.Tables(0) And objColumns IsNot Nothing AndAlso objRow.RowState <> DataRowState.Deleted Then
              intKey = SqlIdentity(objCommand, objRow)
              If intKey > 0 And mintOperation = HeroClass.Operation.Add Then
                Throw New HeroException(HeroException.ErrorEnum.RecordExist, "Record with same identifier already exists", Nothing)
              End If
              If intKey > 0 Then objMatched.Add(objRow)
            End If
            If objRow.RowState = DataRowState.Deleted Or objColumns Is Nothing Then
              If intKey > 0 And objColumns IsNot Nothing Then SqlDelete(objCommand, strTable, intKey)
              Continue For
            End If
            ' a row accepted since it was read or made (an audit's copy, a read's input) is written only with blnAll
            If objRow.RowState = DataRowState.Unchanged And Not blnAll Then
              If intKey > 0 Then objKeys(objRow) = intKey
              Continue For
            End If
            ' a row goes with its parents: not written when one of them was not
            Dim blnOrphan As Boolean = False
            Dim strNames As String = "", strValues As String = ""
            For Each objRelation As DataRelation In objTable.ParentRelations
              Dim objParent As DataRow = objRow.GetParentRow(objRelation)
              Dim strParentKey As String = LCase(objRelation.ParentTable.TableName) & "id"
              If objParent IsNot Nothing AndAlso objColumns.ContainsKey(strParentKey) Then
                If Not objKeys.ContainsKey(objParent) Then blnOrphan = True : Exit For
                objParents.Add(Tuple.Create(objRow, objRelation, objParent))
                SqlAdd(objCommand, strNames, strValues, strParentKey, "integer", objKeys(objParent))
                ' an Insert adds to a record found by its identifiers, but an identifier it has already is the same row
                Dim strIdentifier As String = SqlIdentifier(objTable)
                If objMatched.Contains(objParent) And mintOperation = HeroClass.Operation.Insert And intKey = 0 And _
                    strIdentifier IsNot Nothing AndAlso Not objRow.IsNull(strIdentifier) Then
                  Dim objSame As New NpgsqlCommand("SELECT " & strTable & "id FROM " & SqlName(strTable) & " WHERE " & strParentKey & " = " & _
                    objKeys(objParent) & " AND " & SqlName(strIdentifier) & " = @identifier LIMIT 1", objConnection, objTransaction)
                  objSame.Parameters.AddWithValue("identifier", CStr(objRow(strIdentifier)))
                  intKey = CInt(If(objSame.ExecuteScalar(), 0))
                End If
                ' rows without a key of their own are written anew under a parent that is updated, as are the new rows
                ' under a record found by its identifiers (save by an Insert, which adds them)
                If objUpdated.Contains(objParent) And (Not objTable.Columns.Contains(objTable.TableName & "Id") Or _
                    (objMatched.Contains(objParent) And intKey = 0 And mintOperation <> HeroClass.Operation.Insert)) And _
                    Not objReplaced.Contains(strTable & "." & strParentKey & "=" & objKeys(objParent)) Then
                  objReplaced.Add(strTable & "." & strParentKey & "=" & objKeys(objParent))
                  Call New NpgsqlCommand("DELETE FROM " & SqlName(strTable) & " WHERE " & strParentKey & " = " & objKeys(objParent), _
                    objConnection, objTransaction).ExecuteNonQuery()
                End If
              End If
            Next
            If blnOrphan Then Continue For
            If objTable.Columns.Contains("Deleted") AndAlso Not objRow.IsNull("Deleted") AndAlso CBool(objRow("Deleted")) Then
              If intKey > 0 Then SqlDelete(objCommand, strTable, intKey)
              ' a deleted row without its key under a record found by its identifiers: the rows there that it matches
              Dim objRecord As DataRow = If(objTable.ParentRelations.Count, objRow.GetParentRow(objTable.ParentRelations(0)), Nothing)
              If intKey = 0 And objRecord IsNot Nothing AndAlso objMatched.Contains(objRecord) Then
                Dim strCriteria As String = SqlCriteria(objCommand, objRow, "t0", 0)
                objCommand.CommandText = "DELETE FROM " & SqlName(strTable) & " t0 WHERE t0." & LCase(objRecord.Table.TableName) & "id = " & objKeys(objRecord) & _
                  IIf(Len(strCriteria), " AND " & strCriteria, "")
                objCommand.ExecuteNonQuery()
              End If
              Continue For
            End If
            For Each objColumn As DataColumn In objTable.Columns
              Dim strColumn As String = LCase(objColumn.ColumnName)
              If objColumns.ContainsKey(strColumn) And strColumn <> strTable & "id" And InStr(strNames, SqlName(strColumn)) = 0 And _
                  Not (objMatched.Contains(objRow) AndAlso objRow.IsNull(objColumn)) Then
                SqlAdd(objCommand, strNames, strValues, strColumn, objColumns(strColumn), objRow(objColumn))
              End If
            Next
            If intKey > 0 Then
              objCommand.CommandText = "UPDATE " & SqlName(strTable) & " SET (" & strNames & ") = ROW(" & strValues & ") WHERE " & strTable & "id = " & intKey
              ' a record found by its identifiers stays itself when the row carries nothing to change
              If Len(strNames) = 0 And objMatched.Contains(objRow) Then
                objUpdated.Add(objRow)
              ElseIf Len(strNames) = 0 OrElse objCommand.ExecuteNonQuery() = 0 Then
                intKey = 0
              Else
                objUpdated.Add(objRow)
              End If
            End If
            If intKey = 0 Then
              objCommand.CommandText = "INSERT INTO " & SqlName(strTable) & IIf(Len(strNames), " (" & strNames & ") VALUES (" & strValues & ")", " DEFAULT VALUES") & _
                " RETURNING " & strTable & "id"
              intKey = CInt(objCommand.ExecuteScalar())
            End If
            objKeys(objRow) = intKey
            If objTable Is objDS.Tables(0) And mstrRetValue Is Nothing Then mstrRetValue = CStr(intKey)
          Next
        Next
        objTransaction.Commit()
      End Using
    End Using
    ' the keys go back into the rows: the key column of each row and the parent key of each child
    For Each objPair As KeyValuePair(Of DataRow, Integer) In objKeys
      SqlSetValue(objPair.Key, objPair.Key.Table.TableName & "Id", objPair.Value)
    Next
    For Each objParent As Tuple(Of DataRow, DataRelation, DataRow) In objParents
      If objParent.Item2.ParentColumns.Length = 1 AndAlso objKeys.ContainsKey(objParent.Item3) AndAlso _
          objParent.Item2.ParentColumns(0).ColumnName = objParent.Item3.Table.TableName & "Id" Then
        SqlSetValue(objParent.Item1, objParent.Item2.ChildColumns(0).ColumnName, objKeys(objParent.Item3))
      End If
    Next
  End Sub

  ''' <summary>
  ''' The key of the record that a root row without its key stands for: the one (not a copy under another record) whose
  ''' &lt;Root&gt;ID or &lt;Root&gt;No rows (a provider's Role/RoleID rows, a master drug's DINs) hold one of the row's
  ''' identifiers; 0 for none.
  ''' </summary>
  Private Function SqlIdentity(ByVal objCommand As NpgsqlCommand, ByVal objRow As DataRow) As Integer
    Dim strRoot As String = LCase(objRow.Table.TableName)
    Dim strCopy As String = SqlNoCopy(objCommand.Connection, strRoot, "t")
    For Each objRelation As DataRelation In objRow.Table.ChildRelations
      Dim strTable As String = LCase(objRelation.ChildTable.TableName)
      Dim strJoin As String = SqlName(strTable) & " c ON c." & strRoot & "id = t." & strRoot & "id"
      Dim objIdentifiers As New List(Of DataRow)
      If strRoot = "provider" And strTable = "role" Then
        strJoin = "role r ON r.providerid = t.providerid JOIN roleid c ON c.roleid = r.roleid"
        For Each objRole As DataRow In objRow.GetChildRows(objRelation)
          For Each objRoleRelation As DataRelation In objRelation.ChildTable.ChildRelations
            If objRoleRelation.ChildTable.TableName = "RoleID" Then objIdentifiers.AddRange(objRole.GetChildRows(objRoleRelation))
          Next
        Next
      ElseIf strTable = strRoot & "id" Or strTable = strRoot & "no" Or strRoot = "druggeneric" And strTable = "drugdin" Then
        objIdentifiers.AddRange(objRow.GetChildRows(objRelation))
      End If
      For Each objIdentifier As DataRow In objIdentifiers
        Dim strColumn As String = If(SqlIdentifier(objIdentifier.Table), "Site" & objRow.Table.TableName & "No")
        If Not objIdentifier.Table.Columns.Contains(strColumn) OrElse objIdentifier.IsNull(strColumn) OrElse _
            Not CStr(objIdentifier(strColumn)) Like "*[A-Za-z0-9]*" Then Continue For
        ' what a site sends (TransmizeWrite) is that site's record of this number, not the FMS's own or another site's
        Dim strSite As String = ""
        If mintOperation = HeroClass.Operation.TransmizeWrite AndAlso SqlColumns(objCommand.Connection, "site").ContainsKey(strTable & "id") Then
          strSite = " AND EXISTS (SELECT 1 FROM site s WHERE s." & strTable & "id = c." & strTable & "id AND s.namespace = @siteno)"
        End If
        Dim objFind As New NpgsqlCommand("SELECT t." & strRoot & "id FROM " & SqlName(strRoot) & " t JOIN " & strJoin & _
          " WHERE c." & SqlName(strColumn) & " = @identifier" & strCopy & strSite & " LIMIT 1", objCommand.Connection, objCommand.Transaction)
        objFind.Parameters.AddWithValue("identifier", CStr(objIdentifier(strColumn)))
        objFind.Parameters.AddWithValue("siteno", NpgsqlTypes.NpgsqlDbType.Text, IIf(mstrSiteNo Is Nothing, DBNull.Value, mstrSiteNo))
        Dim objKey As Object = objFind.ExecuteScalar()
        If objKey IsNot Nothing Then Return CInt(objKey)
      Next
    Next
    Return 0
  End Function

  ''' <summary>The column of an identifier row that holds the identifier (a drug's DIN its Din); Nothing for none.</summary>
  Private Shared Function SqlIdentifier(ByVal objTable As DataTable) As String
    If objTable.Columns.Contains("Identifier") Then Return "Identifier"
    If objTable.Columns.Contains("Din") Then Return "Din"
    Return Nothing
  End Function

  ''' <summary>The condition that a row of a table is a record of its own, not a copy that hangs under another record.</summary>
  Private Function SqlNoCopy(ByVal objConnection As NpgsqlConnection, ByVal strTable As String, ByVal strAlias As String) As String
    SqlNoCopy = ""
    For Each objColumn As KeyValuePair(Of String, String) In SqlColumns(objConnection, strTable)
      ' the parents that are records known by their number (appointment, invoice, rx ...)
      If objColumn.Key Like "*id" AndAlso objColumn.Key <> strTable & "id" AndAlso _
          SqlColumns(objConnection, Left(objColumn.Key, Len(objColumn.Key) - 2) & "no") IsNot Nothing Then
        SqlNoCopy &= " AND " & strAlias & "." & SqlName(objColumn.Key) & " IS NULL"
      End If
    Next
  End Function

  ''' <summary>Runs SQL a batch at a time, batches being split on GO lines (a line break may be written as the text /r/n, as
  ''' the update scripts carry it); blnOnMaster runs it on the server's own database.</summary>
  Public Sub ExecuteSql(ByVal strSql As String, Optional ByVal blnOnMaster As Boolean = False)
    Using objConnection As NpgsqlConnection = SqlConnection(blnOnMaster)
      For Each strBatch As String In Text.RegularExpressions.Regex.Split(Replace(strSql, "/r/n", vbCrLf), "^\s*GO\s*$", _
          Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.IgnoreCase)
        If Len(Trim(Replace(Replace(strBatch, vbCr, ""), vbLf, ""))) Then
          Call New NpgsqlCommand(strBatch, objConnection).ExecuteNonQuery()
        End If
      Next
    End Using
    SyncLock mobjCatalog
      mobjCatalog.Clear()
    End SyncLock
  End Sub

  Private Function SqlConnection(Optional ByVal blnOnMaster As Boolean = False) As NpgsqlConnection
    Dim objBuilder As New NpgsqlConnectionStringBuilder(FetchDataString)
    If blnOnMaster Then objBuilder.Database = "postgres"
    Dim objConnection As New NpgsqlConnection(objBuilder.ConnectionString)
    objConnection.Open()
    Return objConnection
  End Function

  ''' <summary>The columns of a SQL table (name -> type), Nothing when the database has no such table (or, as "name()", function).</summary>
  Private Function SqlColumns(ByVal objConnection As NpgsqlConnection, ByVal strTable As String) As Dictionary(Of String, String)
    If mobjTables Is Nothing Then
      SyncLock mobjCatalog
        If Not mobjCatalog.TryGetValue(objConnection.Database, mobjTables) Then
          mobjTables = New Dictionary(Of String, Dictionary(Of String, String))
          Using objReader As NpgsqlDataReader = New NpgsqlCommand("SELECT table_name, column_name, data_type " & _
              "FROM information_schema.columns WHERE table_schema = 'public' UNION SELECT proname || '()', '', CASE WHEN prosrc ~* 'order\s+by' THEN 'ordered' ELSE '' END FROM pg_proc " & _
              "WHERE pronamespace = 'public'::regnamespace AND proargtypes = '142 25 25'::oidvector", objConnection).ExecuteReader() ' read functions (xml, text, text)
            While objReader.Read()
              If Not mobjTables.ContainsKey(objReader.GetString(0)) Then
                mobjTables(objReader.GetString(0)) = New Dictionary(Of String, String)
              End If
              mobjTables(objReader.GetString(0))(objReader.GetString(1)) = objReader.GetString(2)
            End While
          End Using
          mobjCatalog(objConnection.Database) = mobjTables
        End If
      End SyncLock
    End If
    Dim objColumns As Dictionary(Of String, String) = Nothing
    mobjTables.TryGetValue(LCase(strTable), objColumns)
    Return objColumns
  End Function

  ''' <summary>The keys of the retDS root rows that the input asks for (none when the two tables don't meet); Nothing means every row.</summary>
  Private Function SqlRootIds(ByVal objConnection As NpgsqlConnection, ByVal objInDS As DataSet, ByVal objRetRoot As DataTable) As List(Of Integer)
    Dim strRet As String = LCase(objRetRoot.TableName)
    If objInDS Is Nothing OrElse objInDS.Tables.Count = 0 Then Return Nothing
    ' a read option (ModifyRead) for which the database has a function <DataSet><ModifyRead>Read picks the rows itself,
    ' in the order it gives them when it orders them (ORDER BY), else by key
    Dim strFunction As String = SqlReadFunction(objInDS)
    Dim objStatus As DataTable = objInDS.Tables("Status")
    ' without a read option, the status asked for is one when the database has its function (the Patients list's Pending
    ' sends only Status.Code)
    If strFunction = LCase(Replace(objInDS.DataSetName, "DataSet", "")) AndAlso objStatus IsNot Nothing AndAlso objStatus.Rows.Count AndAlso _
        objStatus.Columns.Contains("Code") AndAlso SqlColumns(objConnection, strFunction & objStatus.Rows(0)("Code").ToString & "read()") IsNot Nothing Then
      strFunction &= LCase(objStatus.Rows(0)("Code").ToString)
    End If
    ' the rows of another DataSet, without such a function, by one named for that DataSet: <DataSet><ModifyRead><RetDataSet>Read
    ' (a provider's favourite drugs)
    Dim strRetFunction As String = strFunction & LCase(Replace(objRetRoot.DataSet.DataSetName, "DataSet", ""))
    If objInDS.DataSetName <> objRetRoot.DataSet.DataSetName AndAlso SqlColumns(objConnection, strFunction & "read()") Is Nothing AndAlso _
        SqlColumns(objConnection, strRetFunction & "read()") IsNot Nothing Then strFunction = strRetFunction
    Dim objFunction As Dictionary(Of String, String) = SqlColumns(objConnection, strFunction & "read()")
    If objInDS.Tables(0).Rows.Count AndAlso objFunction IsNot Nothing Then
      Return SqlIds(SqlFunction(objConnection, objInDS, "SELECT * FROM " & strFunction & "read(CAST(@in AS xml), @filter, @siteno)" & _
        IIf(objFunction("") = "ordered", "", " ORDER BY 1")))
    End If
    Dim strIn As String = LCase(objInDS.Tables(0).TableName)
    Dim objInColumns As Dictionary(Of String, String) = SqlColumns(objConnection, strIn)
    Dim objRetColumns As Dictionary(Of String, String) = SqlColumns(objConnection, strRet)
    If objInColumns Is Nothing Or objRetColumns Is Nothing Then Return New List(Of Integer)
    Dim objCommand As New NpgsqlCommand("", objConnection)
    Dim strWhere As String = ""
    Dim intAlias As Integer
    For Each objRow As DataRow In objInDS.Tables(0).Rows
      Dim strCriteria As String = SqlCriteria(objCommand, objRow, "t0", intAlias)
      strWhere = strWhere & IIf(Len(strWhere), " OR ", "") & "(" & IIf(Len(strCriteria), strCriteria, "TRUE") & ")"
    Next
    If Len(strWhere) = 0 Then Return Nothing
    Dim strSelect As String = " FROM " & SqlName(strIn) & " t0 WHERE (" & strWhere & ")"
    ' a record known by identifiers (patient, insurer) is searched among the records, not their copies in others
    If strIn = strRet And SqlColumns(objConnection, strIn & "id") IsNot Nothing Then strSelect &= SqlNoCopy(objConnection, strIn, "t0")
    If strIn = strRet Or objInColumns.ContainsKey(strRet & "id") Then
      objCommand.CommandText = "SELECT t0." & strRet & "id" & strSelect
    ElseIf objRetColumns.ContainsKey(strIn & "id") Then
      objCommand.CommandText = "SELECT " & strRet & "id FROM " & SqlName(strRet) & " WHERE " & strIn & "id IN (SELECT t0." & strIn & "id" & strSelect & ")"
    End If
    If Len(objCommand.CommandText) Then objCommand.CommandText &= " ORDER BY 1"
    Return SqlIds(objCommand)
  End Function

  ''' <summary>The name of the read's SQL functions, less "read": &lt;DataSet&gt;&lt;ModifyRead&gt; in lower case.</summary>
  Private Shared Function SqlReadFunction(ByVal objInDS As DataSet) As String
    Dim objInRoot As DataTable = objInDS.Tables(0)
    SqlReadFunction = LCase(Replace(objInDS.DataSetName, "DataSet", ""))
    If objInRoot.Columns.Contains("ModifyRead") AndAlso objInRoot.Rows.Count AndAlso Not objInRoot.Rows(0).IsNull("ModifyRead") Then
      SqlReadFunction &= LCase(objInRoot.Rows(0)("ModifyRead"))
    End If
  End Function

  ''' <summary>A query of a read's SQL function, with its arguments: the input as XML, the filter and the site.</summary>
  Private Function SqlFunction(ByVal objConnection As NpgsqlConnection, ByVal objInDS As DataSet, ByVal strSql As String) As NpgsqlCommand
    SqlFunction = New NpgsqlCommand(strSql, objConnection)
    SqlFunction.Parameters.AddWithValue("in", objInDS.GetXml())
    SqlFunction.Parameters.AddWithValue("filter", NpgsqlTypes.NpgsqlDbType.Text, IIf(mstrFilter Is Nothing, DBNull.Value, mstrFilter))
    SqlFunction.Parameters.AddWithValue("siteno", NpgsqlTypes.NpgsqlDbType.Text, IIf(mstrSiteNo Is Nothing, DBNull.Value, mstrSiteNo))
  End Function

  ''' <summary>The SQL condition that one input row (and its child rows) sets on the table aliased strAlias.</summary>
  Private Function SqlCriteria(ByVal objCommand As NpgsqlCommand, ByVal objRow As DataRow, ByVal strAlias As String, ByRef intAlias As Integer) As String
    Dim strTable As String = LCase(objRow.Table.TableName)
    Dim objColumns As Dictionary(Of String, String) = SqlColumns(objCommand.Connection, strTable)
    Dim strCriteria As String = ""
    If objColumns Is Nothing Then Return ""
    For Each objColumn As DataColumn In objRow.Table.Columns
      Dim strColumn As String = LCase(objColumn.ColumnName)
      If objRow.IsNull(objColumn) OrElse Not objColumns.ContainsKey(strColumn) OrElse SqlIsParentKey(objColumn) Then Continue For
      Dim objValue As Object = objRow(objColumn)
      Dim strCondition As String = Nothing
      If objColumn.DataType Is GetType(String) Then
        Dim strValue As String = Replace(Trim(CStr(objValue)), "%", "*")
        If Len(Replace(strValue, "*", "")) = 0 Then Continue For
        If InStr(strValue, "*") Or InStr(strValue, "?") Then
          strCondition = "CAST(" & strAlias & "." & SqlName(strColumn) & " AS text) ILIKE @p{0}"
          objValue = Replace(Replace(strValue, "*", "%"), "?", "_")
        Else
          strCondition = "lower(CAST(" & strAlias & "." & SqlName(strColumn) & " AS text)) = lower(@p{0})"
          objValue = strValue
        End If
      ElseIf IsNumeric(objValue) AndAlso Not TypeOf objValue Is Boolean AndAlso CDec(objValue) > 0 Then
        strCondition = strAlias & "." & SqlName(strColumn) & " = CAST(@p{0} AS " & objColumns(strColumn) & ")"
      End If
      If strCondition IsNot Nothing Then
        Dim intParameter As Integer = objCommand.Parameters.Count
        objCommand.Parameters.AddWithValue("p" & intParameter, objValue)
        strCriteria = strCriteria & IIf(Len(strCriteria), " AND ", "") & String.Format(strCondition, intParameter)
      End If
    Next
    For Each objRelation As DataRelation In objRow.Table.ChildRelations
      Dim strChild As String = LCase(objRelation.ChildTable.TableName)
      Dim objChildColumns As Dictionary(Of String, String) = SqlColumns(objCommand.Connection, strChild)
      If objChildColumns Is Nothing OrElse Not objChildColumns.ContainsKey(strTable & "id") Then Continue For
      For Each objChild As DataRow In objRow.GetChildRows(objRelation)
        intAlias += 1
        Dim strChildAlias As String = "t" & intAlias
        Dim strChildCriteria As String = SqlCriteria(objCommand, objChild, strChildAlias, intAlias)
        If Len(strChildCriteria) Then
          strCriteria = strCriteria & IIf(Len(strCriteria), " AND ", "") & "EXISTS (SELECT 1 FROM " & SqlName(strChild) & " " & strChildAlias & _
            " WHERE " & strChildAlias & "." & strTable & "id = " & strAlias & "." & strTable & "id AND " & strChildCriteria & ")"
        End If
      Next
    Next
    Return strCriteria
  End Function

  ''' <summary>True for a column that holds a parent's key in a relation (the local link, not data).</summary>
  Private Shared Function SqlIsParentKey(ByVal objColumn As DataColumn) As Boolean
    For Each objRelation As DataRelation In objColumn.Table.ParentRelations
      If Array.IndexOf(objRelation.ChildColumns, objColumn) >= 0 Then Return True
    Next
    Return False
  End Function

  ''' <summary>
  ''' Loads the root rows with these keys (Nothing: all), then each child table by its parents' keys: of a table for which
  ''' the read option has a function &lt;DataSet&gt;&lt;ModifyRead&gt;&lt;Table&gt;Read, the rows whose keys it returns (a read
  ''' without a ModifyRead has none: &lt;DataSet&gt;&lt;Table&gt;Read is the read option Table's, as patientsphonenoread).
  ''' </summary>
  Private Sub SqlFill(ByVal objConnection As NpgsqlConnection, ByVal objDS As DataSet, ByVal objRootIds As List(Of Integer), _
      Optional ByVal objInDS As DataSet = Nothing)
    Dim objLoaded As New Dictionary(Of String, Dictionary(Of Integer, DataRow))
    Dim objQueue As New Queue(Of DataTable)
    Dim objRoot As DataTable = objDS.Tables(0)
    If SqlColumns(objConnection, objRoot.TableName) Is Nothing Then Exit Sub
    Dim objCommand As New NpgsqlCommand("SELECT * FROM " & SqlName(objRoot.TableName) & _
      IIf(objRootIds Is Nothing, "", " WHERE " & LCase(objRoot.TableName) & "id = ANY(@ids)") & " ORDER BY " & _
      IIf(objRootIds Is Nothing Or objInDS Is Nothing, "", "array_position(@ids, " & LCase(objRoot.TableName) & "id), ") & LCase(objRoot.TableName) & "id", objConnection)
    If objRootIds IsNot Nothing Then objCommand.Parameters.AddWithValue("ids", objRootIds.ToArray())
    SqlLoad(objCommand, objRoot, objLoaded)
    objQueue.Enqueue(objRoot)
    While objQueue.Count
      Dim objTable As DataTable = objQueue.Dequeue()
      Dim strKey As String = LCase(objTable.TableName) & "id"
      For Each objRelation As DataRelation In objTable.ChildRelations
        Dim objChild As DataTable = objRelation.ChildTable
        Dim objColumns As Dictionary(Of String, String) = SqlColumns(objConnection, objChild.TableName)
        If objLoaded.ContainsKey(objChild.TableName) OrElse objColumns Is Nothing Then Continue For
        Dim strFrom As String = SqlName(objChild.TableName)
        If Not objColumns.ContainsKey(strKey) Then
          ' a child whose key its parent holds (a recall's patient), under each parent row that holds it
          If Not SqlColumns(objConnection, objTable.TableName).ContainsKey(LCase(objChild.TableName) & "id") Then Continue For
          strFrom = "(SELECT c.*, p." & strKey & " FROM " & strFrom & " c JOIN " & SqlName(objTable.TableName) & " p USING (" & _
            LCase(objChild.TableName) & "id)) c"
        End If
        Dim strSql As String = "SELECT * FROM " & strFrom & " WHERE " & strKey & " = ANY(@ids)"
        Dim strFunction As String = If(objInDS Is Nothing OrElse objInDS.Tables.Count = 0 OrElse _
          SqlReadFunction(objInDS) = LCase(Replace(objInDS.DataSetName, "DataSet", "")), "", SqlReadFunction(objInDS) & LCase(objChild.TableName) & "read")
        If Len(strFunction) AndAlso objInDS.Tables(0).Rows.Count AndAlso SqlColumns(objConnection, strFunction & "()") IsNot Nothing Then
          objCommand = SqlFunction(objConnection, objInDS, strSql & " AND " & LCase(objChild.TableName) & "id IN (SELECT * FROM " & _
            strFunction & "(CAST(@in AS xml), @filter, @siteno))")
        Else
          objCommand = New NpgsqlCommand(strSql, objConnection)
        End If
        objCommand.CommandText &= " ORDER BY " & LCase(objChild.TableName) & "id"
        objCommand.Parameters.AddWithValue("ids", New List(Of Integer)(objLoaded(objTable.TableName).Keys).ToArray())
        SqlLoad(objCommand, objChild, objLoaded)
        objQueue.Enqueue(objChild)
      Next
    End While
  End Sub

  ''' <summary>Adds the rows a query returns to a table, joined to whichever of their parents are loaded.</summary>
  Private Sub SqlLoad(ByVal objCommand As NpgsqlCommand, ByVal objTable As DataTable, _
      ByVal objLoaded As Dictionary(Of String, Dictionary(Of Integer, DataRow)))
    Dim objRows As New Dictionary(Of Integer, DataRow)
    objLoaded(objTable.TableName) = objRows
    Using objReader As NpgsqlDataReader = objCommand.ExecuteReader()
      While objReader.Read()
        Dim objRow As DataRow = objTable.NewRow()
        Dim objParents As New List(Of KeyValuePair(Of DataRow, DataRelation))
        For intField As Integer = 0 To objReader.FieldCount - 1
          If objReader.IsDBNull(intField) Then Continue For
          Dim strField As String = objReader.GetName(intField)
          If strField = LCase(objTable.TableName) & "id" Then
            objRows(objReader.GetInt32(intField)) = objRow
            mobjReadKeys(objRow) = objReader.GetInt32(intField)
          End If
          For Each objRelation As DataRelation In objTable.ParentRelations
            Dim objParentRows As Dictionary(Of Integer, DataRow) = Nothing
            If strField = LCase(objRelation.ParentTable.TableName) & "id" AndAlso _
                objLoaded.TryGetValue(objRelation.ParentTable.TableName, objParentRows) AndAlso _
                objParentRows.ContainsKey(objReader.GetInt32(intField)) Then
              objParents.Add(New KeyValuePair(Of DataRow, DataRelation)(objParentRows(objReader.GetInt32(intField)), objRelation))
            End If
          Next
          Dim intColumn As Integer = objTable.Columns.IndexOf(strField)
          If intColumn >= 0 Then
            Dim objColumn As DataColumn = objTable.Columns(intColumn)
            objRow(objColumn) = Convert.ChangeType(objReader.GetValue(intField), objColumn.DataType)
          End If
        Next
        ' the program takes "", #12/30/1899#, 0 and False for "none" and never a null: a value the database lacks reads as that
        For Each objColumn As DataColumn In objTable.Columns
          If objRow.IsNull(objColumn) And Not objColumn.AutoIncrement And Not objColumn.ReadOnly And Len(objColumn.Expression) = 0 AndAlso _
              objColumn.ColumnName <> objTable.TableName & "Id" AndAlso Not SqlIsParentKey(objColumn) Then
            If objColumn.DataType Is GetType(String) Then
              objRow(objColumn) = ""
            ElseIf objColumn.DataType Is GetType(Date) Then
              objRow(objColumn) = #12/30/1899#
            ElseIf objColumn.DataType.IsPrimitive Or objColumn.DataType Is GetType(Decimal) Then
              objRow(objColumn) = Convert.ChangeType(0, objColumn.DataType)
            End If
          End If
        Next
        For Each objParent As KeyValuePair(Of DataRow, DataRelation) In objParents
          objRow.SetParentRow(objParent.Key, objParent.Value)
        Next
        objTable.Rows.Add(objRow)
      End While
    End Using
  End Sub

  ''' <summary>The keys a one-column query returns; Nothing for no query.</summary>
  Private Shared Function SqlIds(ByVal objCommand As NpgsqlCommand) As List(Of Integer)
    If Len(objCommand.CommandText) = 0 Then Return New List(Of Integer)
    Dim objIds As New List(Of Integer)
    Using objReader As NpgsqlDataReader = objCommand.ExecuteReader()
      While objReader.Read()
        If Not objReader.IsDBNull(0) Then objIds.Add(Convert.ToInt32(objReader.GetValue(0)))
      End While
    End Using
    Return objIds
  End Function

  ''' <summary>The tables of a DataSet, each after its parents.</summary>
  Private Shared Function SqlOrdered(ByVal objDS As DataSet) As List(Of DataTable)
    Dim objOrdered As New List(Of DataTable)
    Dim blnAdded As Boolean = True
    While blnAdded
      blnAdded = False
      For Each objTable As DataTable In objDS.Tables
        If objOrdered.Contains(objTable) Then Continue For
        Dim blnReady As Boolean = True
        For Each objRelation As DataRelation In objTable.ParentRelations
          If objRelation.ParentTable IsNot objTable And Not objOrdered.Contains(objRelation.ParentTable) Then blnReady = False
        Next
        If blnReady Then objOrdered.Add(objTable) : blnAdded = True
      Next
    End While
    Return objOrdered
  End Function

  ''' <summary>A row's database key (its &lt;Table&gt;Id column, or the key this object read it with), 0 when it has none yet.</summary>
  Private Function SqlKey(ByVal objRow As DataRow) As Integer
    Dim strColumn As String = objRow.Table.TableName & "Id"
    If Not objRow.Table.Columns.Contains(strColumn) And mobjReadKeys.ContainsKey(objRow) Then Return mobjReadKeys(objRow)
    Dim objVersion As DataRowVersion = IIf(objRow.RowState = DataRowState.Deleted, DataRowVersion.Original, DataRowVersion.Default)
    If objRow.Table.Columns.Contains(strColumn) AndAlso Not IsDBNull(objRow(strColumn, objVersion)) AndAlso _
        IsNumeric(objRow(strColumn, objVersion)) AndAlso CInt(objRow(strColumn, objVersion)) > 0 Then
      Return CInt(objRow(strColumn, objVersion))
    End If
    Return 0
  End Function

  Private Shared Sub SqlSetValue(ByVal objRow As DataRow, ByVal strColumn As String, ByVal objValue As Object)
    If objRow.RowState <> DataRowState.Deleted AndAlso objRow.Table.Columns.Contains(strColumn) Then
      Dim objColumn As DataColumn = objRow.Table.Columns(strColumn)
      Dim blnReadOnly As Boolean = objColumn.ReadOnly
      objColumn.ReadOnly = False
      objRow(objColumn) = Convert.ChangeType(objValue, objColumn.DataType)
      objColumn.ReadOnly = blnReadOnly
    End If
  End Sub

  Private Shared Sub SqlDelete(ByVal objCommand As NpgsqlCommand, ByVal strTable As String, ByVal intKey As Integer)
    objCommand.CommandText = "DELETE FROM " & SqlName(strTable) & " WHERE " & strTable & "id = " & intKey
    objCommand.ExecuteNonQuery()
  End Sub

  ''' <summary>Adds a column and its value (a parameter, cast to the column's SQL type) to an insert or update.</summary>
  Private Shared Sub SqlAdd(ByVal objCommand As NpgsqlCommand, ByRef strNames As String, ByRef strValues As String, _
      ByVal strColumn As String, ByVal strType As String, ByVal objValue As Object)
    Dim strParameter As String = "p" & objCommand.Parameters.Count
    objCommand.Parameters.AddWithValue(strParameter, IIf(objValue Is Nothing, DBNull.Value, objValue))
    strNames = strNames & IIf(Len(strNames), ", ", "") & SqlName(strColumn)
    strValues = strValues & IIf(Len(strValues), ", ", "") & "CAST(@" & strParameter & " AS " & strType & ")"
  End Sub

  ''' <summary>A table or column name as the schema's unquoted names are stored: lower case (quoted for words such as "user").</summary>
  Private Shared Function SqlName(ByVal strName As String) As String
    Return """" & LCase(strName) & """"
  End Function

  Private Shared Function SqlXml(ByVal objDS As DataSet) As XmlDocument
    Dim objXml As New XmlDocument
    objXml.LoadXml(IIf(objDS.Tables(0).Rows.Count, objDS.GetXml(), "<Root></Root>"))
    Return objXml
  End Function

End Class
