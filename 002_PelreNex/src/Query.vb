Public Class Query
#Region " Declarations "
    ''' <summary>
    ''' Members take the values 0 to 3, which trvMain_AfterSelect stores in mintSelectionType and
    ''' cmdInclude_Click tests to choose the ISNULL default, operator box and value format.
    ''' </summary>
    Enum SelectionType As Integer
        [_String]
        Number
        [_Boolean]
        [_Date]
    End Enum

    ''' <summary>
    ''' Holds the value given to DataSet, which can be 20000 and not the remapped 14. Save stores it
    ''' as DataSetType, and DataSetQuery compares loaded queries against it.
    ''' </summary>
    Private mintDataSet As Integer
    ''' <summary>
    ''' Committed JOIN clauses, each followed by a blank. New joins are added only if their text is
    ''' not already a substring, so repeated selections do not duplicate a join.
    ''' </summary>
    Private mstrJoins As String
    ''' <summary>
    ''' Committed hidden where terms, each ending in " AND " plus a blank, so the text Filter builds
    ''' always ends with a dangling conjunction that cmdNotIn trims.
    ''' </summary>
    Private mstrWheres As String
    Private mobjCodeLookUpInfo As HeroControl.LookUpInfo
    Private mobjCodeDataSet As HeroClass.CodeDataSet
    Private mobjQueryDataSet As HeroClass.QueryDataSet

    ''' <summary>
    ''' True only when DataSet was given 20000; it gates cmdAdd, so select-list fields can be added
    ''' only in that mode.
    ''' </summary>
    Private mblnFields As Boolean
    Private mintSelectionType As Integer
    Private mstrProviderNo As String
    ''' <summary>
    ''' Pending joins and where terms produced by the latest Joiner call; they reach mstrJoins and
    ''' mstrWheres only when AddJoin runs from Include or Add.
    ''' </summary>
    Private mstrJoin As String
    Private mstrWhere As String
    ''' <summary>
    ''' Schema whose tables and relations drive the tree, Joiner and type detection.
    ''' </summary>
    Private mobjDataSet As DataSet

    ''' <summary>
    ''' Assigned in FormDataSet before LoadTable runs; LoadTable and trvMain_AfterSelect compare
    ''' column types against these, so they must be set before the tree is used.
    ''' </summary>
    Private mtypeInteger As Type
    Private mtypeString As Type
    Private mtypeDate As Type
    Private mtypeBoolean As Type
    Private mtypeDecimal As Type

    Private Const Blank As String = " "
    Private Const Period As String = "."
    Private Const Quote As String = "'"
    Private Const Equal As String = " = "
    Private Const Zero As String = "0"

    'Special Strings:  _As, _And, _On, Join
    Private Const _And As String = " AND "
    Private Const _As As String = " AS "
    Private Const _On As String = " ON "
    Private Const Join As String = "LEFT OUTER JOIN "

    ''' <summary>
    ''' Criteria wrap a column as ISNULL(column, default), so that NULL compares like an empty
    ''' string, zero or the base date, according to the suffix that matches the column type.
    ''' </summary>
    Private Const IsNullPrefix As String = "ISNULL("
    Private Const IsNullSuffixString As String = ", '')"
    Private Const IsNullSuffixBoolean As String = ", 0)"
    Private Const IsNullSuffixNumber As String = ", 0)"
    ''' <summary>
    ''' This date is also the value trvMain_AfterSelect resets dtpDate to, and cmdInclude_Click
    ''' treats it as "no date picked".
    ''' </summary>
    Private Const IsNullSuffixDate As String = ", '12/30/1899')"

    Private Const ReplaceProviderNo As String = "@ProviderNo"

    Private Const ReplaceDurationAgo As String = "@DurationAgo("
    Private Const DurationAgoDelimit As String = ","
    Private Const DurationAgoSuffix As String = ")"
    Private Const DurationAgoPeriodFormat As String = "00"

    ''' <summary>
    ''' Separator inside Join_ column names that Joiner splits into table and field parts.
    ''' </summary>
    Private Const JoinDelimit As String = "_"

    ''' <summary>
    ''' Markers inside column names: a column containing Share names the source table, with Sort
    ''' stripped from it. LoadTable also hides Boolean columns that contain Share.
    ''' </summary>
    Private Const SortSuffix As String = "Sort"
    Private Const ShareTableSuffix As String = "Share"

    ''' <summary>
    ''' Suffixes Joiner appends when it builds key column names for parent-to-child joins.
    ''' </summary>
    Private Const InverseId As String = "InvId"
    Private Const ParentId As String = "Id"
    Private Const PluralNoRelationId As String = "sId"

    ''' <summary>
    ''' A cross-reference table is named Parent &amp; "X" &amp; Child, for example PatientXProvider.
    ''' </summary>
    Private Const Cross As String = "X"
#End Region

    ' Initialize the dataSet that will represent the tree view. 
    WriteOnly Property DataSet() As Integer
        Set(ByVal Value As Integer)
            ' The raw value is stored before remapping, so a 20000 query is saved and matched as
            ' 20000 even though it loads schema 14.
            mintDataSet = Value
            ' 20000 turns on the field-list controls and then loads the same schema as 14.
            If Value = 20000 Then
                Value = 14
                mblnFields = True
                cmdRemove.Enabled = True
                lblFields.Enabled = True
                lstFields.Enabled = True
            Else
                mblnFields = False
            End If
            ' Compares the stored value, so the NOT IN button is enabled only when exactly 14 was
            ' passed, not 20000.
            cmdNotIn.Enabled = (mintDataSet = 14)
            mobjDataSet = HeroClass.Factory.DataSet(Value)
        End Set
    End Property

    ''' <summary>
    ''' The root TreeNode is filled from the first table of mobjDataSet. If the form's data is a
    ''' provider dataset, the provider number is taken from it and the role joins are seeded.
    ''' </summary>
    WriteOnly Property FormDataSet() As DataSet
        Set(ByVal Value As DataSet)
            Dim objNode As TreeNode
            Dim objProviderDS As HeroClass.ProviderDataSet
            Dim objRelation As DataRelation
            Dim objRoleID As HeroClass.ProviderDataSet.RoleID
            Dim strProviderNo As String
            Dim objRoleType As HeroClass.ProviderDataSet.RoleIDType
            ' The five column types that the tree and the criteria editor support; columns of
            ' other types never appear as leaves.
            mtypeInteger = System.Type.GetType("System.Int32")
            mtypeString = System.Type.GetType("System.String")
            mtypeDate = System.Type.GetType("System.DateTime")
            mtypeBoolean = System.Type.GetType("System.Boolean")
            mtypeDecimal = System.Type.GetType("System.Decimal")

            ' Create a root for the treeview control.
            objNode = New TreeNode()
            trvMain.Nodes.Add(objNode)
            ' LoadTable names the root after the first table and recurses through child relations.
            LoadTable(objNode, mobjDataSet.Tables(0))

            'Setup Join and Where strings to support role concepts.
            If TypeOf Value Is HeroClass.ProviderDataSet Then
                objProviderDS = CType(Value, HeroClass.ProviderDataSet)
                ' The role types are reached through the second child relation of RoleIDs.
                objRelation = objProviderDS.RoleIDs.ChildRelations(1)
                ' The provider number ends up as the identifier of the last RoleID that has any
                ' role type other than LocalGuid. strProviderNo tracks the last RoleID of any kind
                ' and serves as the fallback.
                For Each objRoleID In objProviderDS.RoleIDs
                    For Each objRoleType In objRoleID.GetChildRows(objRelation)
                        If objRoleType.Code <> "LocalGuid" Then
                            mstrProviderNo = objRoleID.Identifier
                        End If
                    Next
                    strProviderNo = objRoleID.Identifier
                Next
                ' Len of an unset string is 0, so the fallback applies when no RoleID had a
                ' non-LocalGuid type.
                If Len(mstrProviderNo) = 0 Then mstrProviderNo = strProviderNo
                ' This replaces any criteria text with the default role filter.
                InitRoleJoinAndWhere()
            End If
        End Set
    End Property

    ' This property returns the select list statement, the where clause and Join Tables
    ' in a string that can be passed to a stored procedure for filtering a query to pattern
    ReadOnly Property Filter(Optional ByVal blnNoReplace As Boolean = False) As String
        Get
            ' Builds the select list, then "WHERE criteria AND hidden terms" after the joins, then
            ' flattens line breaks. Unless blnNoReplace is set, it also rewrites wildcards,
            ' reserved words and placeholders.
            Dim intReplace As Integer
            Dim strSelects As String
            Dim strAlias As String
            Dim strReplace As String
            Dim datReplace As Date
            For Each strSelects In lstFields.Items
                If Len(strAlias) Then strAlias = strAlias & ", "
                ' Each field is aliased with a two-digit index taken from Mid(CStr(100 + i), 2): i
                ' = 0 gives Field00 and i = 12 gives Field12. At i = 100 the text "200" yields
                ' "00" again.
                strAlias = strAlias & strSelects & _As & "[Generic!1!Field" & Mid(CStr(100 + intReplace), 2) & "!Element]"
                intReplace += 1
            Next
            ' The trailing blank separates the select list from the join text that follows.
            If Len(strAlias) Then strAlias = strAlias & Blank

            ' A WHERE part is emitted only when there are criteria or joins. Empty criteria become
            ' 1=1, so " AND " plus the hidden terms still forms valid syntax.
            If Len(Trim(txtQuery.Text)) <> 0 Or Len(Trim(mstrJoins)) <> 0 Then
                strAlias = strAlias & mstrJoins & "WHERE " & IIf(Len(Trim(txtQuery.Text)) <> 0, txtQuery.Text, "1=1") & _
                    _And & mstrWheres
            End If

            strAlias = Replace(strAlias, vbCrLf, Blank)
            ' cmdNotIn asks for the raw text, so the placeholders survive into the new criteria
            ' and are substituted when Filter runs later.
            If Not blnNoReplace Then
                ' User wildcards * and ? become SQL LIKE wildcards. The replacement covers the
                ' whole string, not only quoted values.
                strAlias = Replace(strAlias, "*", "%")
                strAlias = Replace(strAlias, "?", "_")

                'Account for no singular format when finding properties
                strAlias = Replace(strAlias, "sss", "sses")

                'Enclose reserved words in brackets to avoid syntax errors in queries.
                strAlias = Replace(strAlias, "Group.", "[Group].")
                strAlias = Replace(strAlias, "Group ", "[Group] ")
                strAlias = Replace(strAlias, "Procedure.", "[Procedure].")
                strAlias = Replace(strAlias, "Procedure ", "[Procedure] ")

                ' Every @ProviderNo in the text, including the one inserted by
                ' InitRoleJoinAndWhere, gets the provider number chosen in FormDataSet.
                strAlias = Replace(strAlias, ReplaceProviderNo, mstrProviderNo)

                ' Each placeholder is replaced in turn; the loop ends when InStr finds no further
                ' @DurationAgo(.
                intReplace = InStr(strAlias, ReplaceDurationAgo)
                While intReplace > 0
                    ' Reads the eight characters dd,mm,yy after the opening text. For
                    ' "@DurationAgo(07,00,01)" the parts are 7 days, 0 months and 1 year,
                    ' subtracted from today in that order.
                    strReplace = Mid(strAlias, intReplace + Len(ReplaceDurationAgo), 8)
                    datReplace = Today()
                    datReplace = datReplace.AddDays(-CInt(Mid(strReplace, 1, 2)))
                    datReplace = datReplace.AddMonths(-CInt(Mid(strReplace, 4, 2)))
                    datReplace = datReplace.AddYears(-CInt(Mid(strReplace, 7, 2)))

                    ' Cuts out the opening text, 8 characters of parts and the closing
                    ' parenthesis, 22 characters in all, and splices in the date as 'MM/dd/yyyy'.
                    strAlias = Mid(strAlias, 1, intReplace - 1) & Quote & Format(datReplace, "MM/dd/yyyy") & Quote & _
                       Mid(strAlias, intReplace + Len(ReplaceDurationAgo) + 8 + Len(DurationAgoSuffix))
                    ' The search restarts at the same position because the inserted date never
                    ' contains the placeholder.
                    intReplace = InStr(intReplace, strAlias, ReplaceDurationAgo)
                End While
            End If

            Filter = strAlias
        End Get
    End Property

    ''' <summary>
    ''' The assigned value is ignored; the setter applies mobjQueryDataSet, as read by
    ''' txtCode_DoubleClick, to the form.
    ''' </summary>
    Private WriteOnly Property DataSetQuery() As DataSet
        Set(ByVal Value As DataSet)
            Dim objQuery As HeroClass.QueryDataSet.Query
            Dim intFieldStartPosition As Integer
            Dim strFieldString As String
            For Each objQuery In mobjQueryDataSet.Queries
                ' A stored query whose DataSetType differs from the current one is rejected, and
                ' the code fields are blanked through DisplayCode.
                If objQuery.DataSetType <> mintDataSet Then
                    MsgBox("Please select a query of the proper data type.", MsgBoxStyle.Exclamation, Me.Text)
                    mobjCodeDataSet = Nothing
                    DisplayCode()
                Else
                    ' Re-applying the stored type restores the field-list mode when the type is
                    ' 20000.
                    Me.DataSet = objQuery.DataSetType

                    lstFields.Items.Clear()
                    ' Saved text stores line breaks as the literal "/r/n"; they are turned back
                    ' into CrLf before splitting.
                    strFieldString = Replace(objQuery.Fields, "/r/n", vbCrLf)
                    intFieldStartPosition = InStr(strFieldString, vbCrLf)
                    ' Each field ends with CrLf, as written by Save, so every field is recovered;
                    ' text after the last break would be dropped.
                    While intFieldStartPosition > 0
                        lstFields.Items.Add(Mid(strFieldString, 1, intFieldStartPosition - 1))
                        strFieldString = Mid(strFieldString, intFieldStartPosition + 2)
                        intFieldStartPosition = InStr(strFieldString, vbCrLf)
                    End While

                    mstrJoins = Replace(objQuery.Joins, "/r/n", vbCrLf)
                    mstrWheres = Replace(objQuery.Wheres, "/r/n", vbCrLf)
                    txtQuery.Text = Replace(objQuery.Criterias, "/r/n", vbCrLf)
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Commits the pending join and where text from the latest Joiner call. The substring test
    ''' skips text that is already present, so selecting the same field twice adds nothing.
    ''' </summary>
    Private Sub AddJoin()
        'Stores the join statements during table expansion, only insert at end of successful click to include.
        If Len(mstrJoin) Then
            If InStr(mstrJoins, mstrJoin) <= 0 Then mstrJoins = mstrJoins & mstrJoin & Blank
        End If
        If Len(mstrWhere) Then
            If InStr(mstrWheres, mstrWhere) <= 0 Then mstrWheres = mstrWheres & mstrWhere & Blank
        End If
    End Sub

    ''' <summary>
    ''' Shows the code and description of the last row in mobjCodeDataSet, or blanks when none is
    ''' loaded.
    ''' </summary>
    Private Sub DisplayCode()
        Dim strCode As String, strDescription As String
        Dim objCode As HeroClass.CodeDataSet.Code
        If Not mobjCodeDataSet Is Nothing Then
            For Each objCode In mobjCodeDataSet.Codes
                strCode = objCode.Code
                strDescription = objCode.Description
            Next
        End If

        txtCode.Text = strCode
        txtDescription.Text = strDescription
        ' The code can be typed only when it is empty, meaning no stored query is loaded.
        lblCode.Enabled = (Len(strCode) = 0)
        txtCode.Enabled = lblCode.Enabled
    End Sub

    Private Sub InitRoleJoinAndWhere()
        Joiner(mobjDataSet.Tables("RoleID"), "Identifier")
        AddJoin()
        ' Pending text is cleared between the two Joiner calls, so the second AddJoin commits only
        ' the RoleType chain.
        mstrJoin = ""
        mstrWhere = ""
        Joiner(mobjDataSet.Tables("RoleType"), "Code")
        AddJoin()
        txtQuery.Text = "(((ISNULL(RoleID.Identifier, '') LIKE '" & ReplaceProviderNo & "') AND" & vbCrLf & "(ISNULL(RoleType.Code, '') <> 'REF')))"
    End Sub

    ''' <summary>
    ''' Names objParentNode after the table, adds a leaf for each queryable column and recurses into
    ''' each child table that is allowed. Table nodes therefore have children, and column nodes are
    ''' leaves.
    ''' </summary>
    Private Sub LoadTable(ByVal objParentNode As TreeNode, ByVal objParentDT As DataTable)
        Dim objDataColumn As DataColumn
        Dim objChildNode As TreeNode
        Dim objRelation As DataRelation
        Dim blnAddNode As Boolean

        ' Set the text to the name of this table.
        objParentNode.Text = objParentDT.TableName

        ' Loop through and add child nodes for each column in the table. 
        For Each objDataColumn In objParentDT.Columns
            blnAddNode = False
            ' Integer columns whose first "Id" is at the very end are hidden as keys. PatientId
            ' has "Id" at position 8 = 9 - 2 + 1, so it is hidden, while IdNumber is shown.
            If mtypeInteger.Equals(objDataColumn.DataType) AndAlso Not (InStr(objDataColumn.ColumnName, ParentId) = Len(objDataColumn.ColumnName) - Len(ParentId) + 1) Then blnAddNode = True
            ' String columns are listed except ModifyRead and CodeTable.
            If mtypeString.Equals(objDataColumn.DataType) And objDataColumn.ColumnName <> "ModifyRead" And objDataColumn.ColumnName <> "CodeTable" Then blnAddNode = True
            If mtypeDate.Equals(objDataColumn.DataType) Then blnAddNode = True
            If mtypeDecimal.Equals(objDataColumn.DataType) Then blnAddNode = True
            If mtypeBoolean.Equals(objDataColumn.DataType) Then
                Select Case objDataColumn.ColumnName
                    ' These Boolean flag columns are never listed. Other Boolean columns are
                    ' listed unless their name contains Share or Join_.
                    Case "Replicated", "Check", "Deleted", "Search", "Searchable", "NotReadOnly", "ReadOnly", "ReadOnlyChildren", "AllDataOnly", "NoCleanDelete"
                    Case Else
                        If InStr(objDataColumn.ColumnName, ShareTableSuffix) <= 0 And InStr(objDataColumn.ColumnName, "Join" & JoinDelimit) <= 0 Then blnAddNode = True
                End Select
            End If
            If blnAddNode Then
                objChildNode = New TreeNode()
                objParentNode.Nodes.Add(objChildNode)
                objChildNode.Text = objDataColumn.ColumnName
            End If
        Next
        ' Recursively call self for each child table. 
        For Each objRelation In objParentDT.ChildRelations
            ' Child tables whose name contains Audit, or which ExcludeTable rejects, get no node,
            ' so their subtrees stay hidden too.
            If InStr(objRelation.ChildTable.TableName, "Audit") <= 0 And Not ExcludeTable(objRelation.ChildTable) Then
                objChildNode = New TreeNode()
                objParentNode.Nodes.Add(objChildNode)
                LoadTable(objChildNode, objRelation.ChildTable)
            End If
        Next

        ' This runs on every recursive call and resets the operator and junction boxes to their
        ' first entries.
        cboOperatorString.SelectedIndex = 0
        cboJunction.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' A table is excluded if it has a WriteOnly or NoQuery column, or if any ancestor reached
    ''' through the first parent relation has a WriteOnly column. NoQuery applies only to the table
    ''' itself.
    ''' </summary>
    Private Function ExcludeTable(ByVal objDT As DataTable) As Boolean
        ExcludeTable = (objDT.Columns.Contains("WriteOnly") Or objDT.Columns.Contains("NoQuery"))
        While Not ExcludeTable AndAlso objDT.ParentRelations.Count > 0
            objDT = objDT.ParentRelations(0).ParentTable
            ExcludeTable = (objDT.Columns.Contains("WriteOnly"))
        End While
    End Function

    ''' <summary>
    ''' Walks from objDT up the first parent relation to the table with no parent, building the
    ''' joins and Deleted tests each level needs. Ancestor joins are prepended, so mstrJoin lists
    ''' the outermost join first. Returns the prefix for the selected column: the table name, or the
    ''' alias given by a column named strColumnName &amp; "Join_".
    ''' </summary>
    Private Function Joiner(ByVal objDT As DataTable, ByVal strColumnName As String) As String
        Joiner = objDT.TableName
        Dim blnJoin As Boolean = False
        While True
            Dim objColumn As DataColumn
            Dim strJoin As String, strGeneric As String, strWhere As String
            Dim strField As String, strSource As String, blnProperty As Boolean
            Dim intPosition1 As Integer, intPosition2 As Integer
            Dim strJoinBreak As String
            Dim strSourceTable As String, strParentTable As String
            Dim strSourceField As String
            Dim intBreakCount As Integer
            Dim strBreakPart As String
            Dim strLeft As String, strSuffix As String, strRight As String
            Dim strSourceCandidate As String

            strGeneric = ""
            strWhere = ""
            ' The source table defaults to the table itself and can be changed by a column whose
            ' name contains Share.
            strSource = objDT.TableName
            blnJoin = False
            For Each objColumn In objDT.Columns
                ' For example, a column named ProviderSortShareFlag sets the source to Provider,
                ' because Sort is removed from the text before Share.
                If InStr(objColumn.ColumnName, ShareTableSuffix) > 0 Then
                    strSource = Replace(Mid(objColumn.ColumnName, 1, InStr(objColumn.ColumnName, ShareTableSuffix) - 1), SortSuffix, "")
                End If

                ' Skip foreign properties.
                If InStr(objColumn.ColumnName, "Join" & JoinDelimit) = 1 Or _
                        InStr(objColumn.ColumnName, strColumnName & "Join" & JoinDelimit) = 1 Then
                    ' blnJoin records whether the table has general Join_ columns; if so, the
                    ' parent-link join is not built for this level.
                    blnJoin = blnJoin Or (InStr(objColumn.ColumnName, "Join" & JoinDelimit) = 1)

                    strField = ""
                    ' Parts after each underscore are taken in order: left table, left column,
                    ' joined table, joined column and an optional alias.
                    ' Join_Patient_DoctorNo_Provider_ProviderNo gives LEFT OUTER JOIN Provider ON
                    ' Patient.DoctorNo = Provider.ProviderNo, and a fifth part Doc gives LEFT
                    ' OUTER JOIN Provider AS Doc ON Patient.DoctorNo = Doc.ProviderNo.
                    intPosition1 = InStr(objColumn.ColumnName, JoinDelimit)
                    blnProperty = True
                    intBreakCount = 0
                    Do
                        intPosition2 = InStr(intPosition1 + 1, objColumn.ColumnName, JoinDelimit)
                        If intPosition2 > 0 Then
                            strBreakPart = Mid(objColumn.ColumnName, intPosition1 + 1, intPosition2 - intPosition1 - 1)
                        Else
                            blnProperty = False
                            strBreakPart = Mid(objColumn.ColumnName, intPosition1 + 1)
                        End If

                        Select Case intBreakCount
                            Case 0
                                strSourceCandidate = strBreakPart
                            Case 1
                                strJoinBreak = strBreakPart
                            Case 2
                                strSourceTable = strBreakPart
                            Case 3
                                strSourceField = strBreakPart
                            Case 4
                                strField = strBreakPart
                                If InStr(objColumn.ColumnName, strColumnName & "Join" & JoinDelimit) = 1 Then
                                    ' When the selected column has its own Join_ column, the full
                                    ' fifth part, including any text after a period, becomes the
                                    ' return value, and trvMain_AfterSelect uses it as the field
                                    ' as it stands.
                                    Joiner = strField
                                End If

                                ' Only the text before a period is used as the alias in the join.
                                If InStr(strField, Period) > 0 Then _
                                strField = Mid(strField, 1, InStr(strField, Period) - 1)
                        End Select
                        intPosition1 = intPosition2
                        intBreakCount = intBreakCount + 1
                    Loop While blnProperty

                    strSuffix = IIf(Len(strField) = 0, "", _As & strField)
                    strRight = IIf(Len(strField) = 0, strSourceTable, strField) & Period & strSourceField

                    strLeft = Join & strSourceTable & strSuffix & _On & strSourceCandidate & Period & strJoinBreak

                    strJoin = strLeft & Equal & strRight
                    If InStr(mstrJoins, strJoin) <= 0 Then
                        If Len(strGeneric) Then strGeneric = strGeneric & Blank
                        strGeneric = strGeneric & strJoin
                    End If
                End If
                ' A table with a Deleted column gets a hidden test that leaves out rows flagged as
                ' deleted.
                If objColumn.ColumnName = "Deleted" Then
                    strWhere = IsNullPrefix & objDT.TableName & ".Deleted, 0) = 0"
                End If
            Next

            ' The table with no parent relation adds nothing to the pending text; the walk stops
            ' there.
            If objDT.ParentRelations.Count = 0 Then
                Exit Function
            End If

            Dim objSourceDT As DataTable
            Dim strNormal As String
            Dim strCross As String
            ' The first parent relation decides the link, matching the path used by ExcludeTable.
            objSourceDT = objDT.ParentRelations(0).ParentTable
            strNormal = ""
            ' Without Join_ columns, the collected joins are kept in strNormal and placed after
            ' the parent link, because they refer to this table, which the link must introduce
            ' first.
            If blnJoin = False Then
                strNormal = strGeneric
                strCross = objSourceDT.TableName & Cross & objDT.TableName
                ' When a Share column names the cross table Parent X Child, two joins go through
                ' it, for example Patient to PatientXProvider on PatientId and then
                ' PatientXProvider to Provider on ProviderId. The Deleted test is dropped at this
                ' level.
                If strCross = strSource Then
                    strWhere = ""
                    strGeneric = Join & strCross & _On & objSourceDT.TableName & Period & objSourceDT.TableName & "Id = " & strCross & Period & objSourceDT.TableName & "Id "
                    strGeneric = strGeneric & Join & objDT.TableName & _On & _
                        strCross & Period & objDT.TableName & "Id = " & objDT.TableName & Period & objDT.TableName & ParentId
                Else
                    ' Otherwise the source table is joined under this table's name as alias.
                    strGeneric = Join & strSource & _As & objDT.TableName & _On
                    strRight = objDT.TableName
                    ' Strips the name of the nearest ancestor that the table name contains, so
                    ' PatientAddress under Patient yields Address. If no ancestor matches, the
                    ' full name stays.
                    Do
                        If InStr(strRight, objSourceDT.TableName) > 0 Then
                            strRight = Mid(strRight, Len(objSourceDT.TableName) + 1)
                            Exit Do
                        End If
                        If objSourceDT.ParentRelations.Count = 0 Then Exit Do
                        objSourceDT = objSourceDT.ParentRelations(0).ParentTable
                    Loop
                    objSourceDT = objDT.ParentRelations(0).ParentTable
                    strParentTable = objSourceDT.TableName
                    ' If the parent has a <table>InvId column, the link is Parent.<part>Id =
                    ' Table.<source>Id. Otherwise it uses the plural form, for example
                    ' Patient.AddresssId, which Filter later turns into AddressesId.
                    If objSourceDT.Columns.Contains(objDT.TableName & InverseId) Then
                        strGeneric = strGeneric & strParentTable & Period & strRight & "Id = " & objDT.TableName & Period & strSource & ParentId
                    Else
                        strGeneric = strGeneric & objSourceDT.TableName & Period & strRight & "sId = " & objDT.TableName & Period & strRight & PluralNoRelationId
                    End If
                End If
            End If
            ' Prepending puts the parent levels, added by later loop passes, in front of the child
            ' levels.
            If InStr(mstrJoins, strGeneric) <= 0 Then mstrJoin = strGeneric & Blank & mstrJoin
            If Len(strNormal) And InStr(mstrJoins, strNormal) <= 0 Then mstrJoin = mstrJoin & Blank & strNormal
            ' Each where term carries its own " AND ", which is why committed where text always
            ' ends in a conjunction.
            If Len(strWhere) And InStr(mstrWheres, strWhere) <= 0 Then mstrWhere = mstrWhere & strWhere & _And
            ' The next pass handles the parent with fresh strGeneric and strWhere.
            objDT = objSourceDT
        End While
    End Function

    ''' <summary>
    ''' Saves only when a code is present and otherwise returns False. The field list, joins, wheres
    ''' and criteria are encoded with literal "/r/n" and written as one query row with a child code
    ''' row in table QUERY.
    ''' </summary>
    Private Function Save(ByVal blnDelete As Boolean) As Boolean
        Dim strFielded As String, strField As String
        Dim objCode As HeroClass.QueryDataSet.Code
        Dim objQueryDS As HeroClass.QueryDataSet
        Dim objQuery As HeroClass.QueryDataSet.Query

        If Len(txtCode.Text) Then
            objQueryDS = New HeroClass.QueryDataSet()
            ' Constraints are switched off because the new rows carry only the values set here.
            objQueryDS.EnforceConstraints = False
            objQuery = objQueryDS.Queries.NewQuery()
            objQuery.Deleted = blnDelete
            objQuery.DataSetType = mintDataSet

            For Each strField In lstFields.Items
                ' Every field is followed by CrLf, including the last, which DataSetQuery's split
                ' relies on.
                strFielded = strFielded & strField & vbCrLf
            Next

            objQuery.Fields = Replace(strFielded, vbCrLf, "/r/n")
            objQuery.Joins = Replace(mstrJoins, vbCrLf, "/r/n")
            objQuery.Wheres = Replace(mstrWheres, vbCrLf, "/r/n")
            objQuery.Criterias = Replace(txtQuery.Text, vbCrLf, "/r/n")
            objQueryDS.Queries.AddQuery(objQuery)

            objCode = objQueryDS.Codes.NewCode()
            objCode.SetParentRow(objQuery)
            objQueryDS.Codes.AddCode(objCode)

            objCode.Code = txtCode.Text
            objCode.Description = txtDescription.Text
            objCode.CodeTable = "QUERY"

            ' An enabled code box means the code has not been loaded or saved yet, so the write is
            ' an insert; otherwise it is an update.
            Return Utility.WriteExecute(colSave.Query, objQueryDS, Me, Nothing, objQueryDS, False, Nothing, IIf(txtCode.Enabled, HeroClass.OperationType.Insert, HeroClass.OperationType.Update), False, 0, Nothing, False)
        End If
    End Function

    ''' <summary>
    ''' The lookup lists codes of table QUERY and allows wildcard searches.
    ''' </summary>
    Private Sub Query_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mobjCodeLookUpInfo = New HeroControl.LookUpInfo()
        mobjCodeLookUpInfo.Name = "Query"
        mobjCodeLookUpInfo.Wild = True
        mobjCodeLookUpInfo.DataSet = HeroClass.RecordType.Code
        mobjCodeLookUpInfo.CodeTable = "QUERY"
    End Sub

    ''' <summary>
    ''' Builds one criterion, "(ISNULL(field, default) operator value)", from the field last
    ''' selected in the tree, appends it with the chosen junction, and then commits the pending
    ''' joins.
    ''' </summary>
    Private Sub cmdInclude_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInclude.Click
        Dim strIncludeLine As String, strEnd As String, strOperator As String, strValue As String

        Select Case mintSelectionType
            Case SelectionType._String
                strEnd = IsNullSuffixString
                strOperator = cboOperatorString.Text
                If strOperator = "LIKE" Then
                    ' Single quotes are doubled. LIKE adds a trailing *, and CONTAINS becomes LIKE
                    ' with * on both sides, so O'Neil becomes LIKE '*O''Neil*', and Filter later
                    ' turns * into %.
                    strValue = Quote & Replace(txtString.Text, Quote, Quote & Quote) & "*" & Quote
                ElseIf strOperator = "CONTAINS" Then
                    strOperator = "LIKE"
                    strValue = Quote & "*" & Replace(txtString.Text, Quote, Quote & Quote) & "*" & Quote
                ElseIf strOperator = "NOT CONTAINS" Then
                    strOperator = "NOT LIKE"
                    strValue = Quote & "*" & Replace(txtString.Text, Quote, Quote & Quote) & "*" & Quote
                Else
                    strValue = Quote & Replace(txtString.Text, Quote, Quote & Quote) & Quote
                End If

            Case SelectionType.Number
                strEnd = IsNullSuffixNumber
                strOperator = cboOperatorNumber.Text
                ' An empty number box is compared as 0.
                strValue = IIf(Len(txtNumber.Text), txtNumber.Text, Zero)

            Case SelectionType._Boolean
                strEnd = IsNullSuffixBoolean
                strOperator = cboOperatorBoolean.Text
                ' Any choice other than TRUE is compared as 0.
                strValue = IIf(cboBoolean.Text = "TRUE", "1", "0")

            Case SelectionType._Date
                strEnd = IsNullSuffixDate
                strOperator = cboOperatorNumber.Text

                ' A picker still at the reset date means "no date", so a relative @DurationAgo
                ' value is built instead.
                If dtpDate.Value <> #12/30/1899# Then
                    strValue = Quote & Format(dtpDate.Value, "MM/dd/yyyy") & Quote
                Else
                    ' Blank boxes become "0" through the Zero prefix and are padded to two digits:
                    ' days 7, months blank and years 1 give @DurationAgo(07,00,01). A value over
                    ' 99 would break the fixed width that Filter parses.
                    strValue = ReplaceDurationAgo & Format(CInt(Zero & txtDays.Text), DurationAgoPeriodFormat) & DurationAgoDelimit & _
                       Format(CInt(Zero & txtMonths.Text), DurationAgoPeriodFormat) & DurationAgoDelimit & _
                       Format(CInt(Zero & txtYears.Text), DurationAgoPeriodFormat) & DurationAgoSuffix

                End If

        End Select

        strIncludeLine = "("

        ' With no key chosen, the column is wrapped in ISNULL. With a key, the line is rebuilt
        ' around dbo.KeyValueExtract, with its own opening parenthesis, so the closing one added
        ' below still balances.
        If Len(cboKey.Text) = 0 Then
            strIncludeLine = strIncludeLine & IsNullPrefix & lblField.Text & strEnd
        Else
            strIncludeLine = "(dbo.KeyValueExtract(" & lblField.Text & ", '" & Replace(cboKey.Text, Quote, Quote & Quote) & "')"
        End If

        strIncludeLine = strIncludeLine & Blank & strOperator & Blank & strValue & ")"
        ' The junction goes in front of each criterion after the first, on a new line.
        If Len(txtQuery.Text) Then strIncludeLine = " " & cboJunction.Text & vbCrLf & strIncludeLine
        txtQuery.Text = txtQuery.Text & strIncludeLine

        AddJoin()
    End Sub

    ''' <summary>
    ''' Adds the selected field to the select list, wrapping Notes columns in CAST to varchar(max),
    ''' and commits the joins it needs.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim strField As String
        strField = lblField.Text
        If InStr(strField, ".Notes") > 0 Then strField = "CAST(" & strField & " AS varchar(max))"
        lstFields.Items.Add(strField)
        AddJoin()
    End Sub

    Private Sub cmdAddProvider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddProvider.Click
        Dim objProviderDS As HeroClass.ProviderDataSet
        Dim objFindProvider As FindProvider

        objFindProvider = New FindProvider()
        objFindProvider.ProviderOnly = True
        objFindProvider.Referred = True
        objFindProvider.Wild = True

        If objFindProvider.ShowDialog(Me) = DialogResult.OK Then
            objProviderDS = CType(CType(objFindProvider, HeroClass._Interface.IData).DataSet, HeroClass.ProviderDataSet)
            If Not objProviderDS Is Nothing Then
                MsgBox("Not implemented yet.", MsgBoxStyle.OkOnly)
            End If
        End If

        objFindProvider.Dispose()
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        txtQuery.Text = Nothing
    End Sub

    ''' <summary>
    ''' Saves the query marked as Deleted and closes the form whatever Save returns.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Save(True)
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' After a successful save the code is fixed, so later saves update this record.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        If Save(False) Then
            txtCode.Enabled = False
            cmdSave.Enabled = True
            cmdCopy.Enabled = True
            cmdDelete.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Clears the code so the next save inserts a new record. Save stays disabled until
    ''' txtCode_TextChanged sees text.
    ''' </summary>
    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        txtCode.Text = Nothing
        txtCode.Enabled = True
        cmdSave.Enabled = False
        cmdCopy.Enabled = False
        cmdDelete.Enabled = False
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        lstFields.Items.Remove(lstFields.SelectedItem)
    End Sub

    Private Sub cmdRemoveProvider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveProvider.Click
        MsgBox("Not implemented yet.")
    End Sub

    ''' <summary>
    ''' Uses the current filter as a subquery. The role joins and default criteria are rebuilt, and
    ''' patients matching the earlier filter are excluded. The button is disabled after one use.
    ''' </summary>
    Private Sub cmdNotIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNotIn.Click
        Dim strLeft As String

        cmdNotIn.Enabled = False
        ' The raw text keeps its placeholders and is substituted when the final Filter runs.
        strLeft = Filter(True)

        ' All pending and committed joins are cleared, so the outer query keeps only the role
        ' chain seeded next.
        mstrJoin = ""
        mstrWhere = ""
        mstrJoins = ""
        mstrWheres = ""
        InitRoleJoinAndWhere()

        ' The earlier text is cut at its last " AND ", which removes the dangling conjunction left
        ' by the hidden where terms.
        txtQuery.Text = txtQuery.Text & " AND" & vbCrLf & "Patient.PatientId NOT IN (SELECT Patient.PatientId FROM Patient" & vbCrLf & _
           Mid(strLeft, 1, InStrRev(strLeft, _And) - 1) & ")"
    End Sub

    ''' <summary>
    ''' Len is nonzero for any text, so Save is enabled whenever a code is typed.
    ''' </summary>
    Private Sub txtCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCode.TextChanged
        cmdSave.Enabled = Len(txtCode.Text)
    End Sub

    ''' <summary>
    ''' Opens the code lookup. After a pick, it reads the stored query for that code and loads it
    ''' into the form, then shows the code and description.
    ''' </summary>
    Private Sub txtCode_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCode.DoubleClick
        Dim objLookUpCode As HeroClass._Interface.ILookUp
        Dim objCode As HeroClass.CodeDataSet.Code
        Dim objQueryCode As HeroClass.QueryDataSet.Code
        Dim objCodeDS As HeroClass.QueryDataSet
        Dim objQuery As HeroClass.QueryDataSet.Query

        objLookUpCode = New LookUpCode()
        CType(objLookUpCode, LookUpCode).Wild = True
        CType(objLookUpCode, HeroClass._Interface.IData).DataSet = mobjCodeDataSet
        objLookUpCode.LookUpInfo = mobjCodeLookUpInfo
        If CType(objLookUpCode, Form).ShowDialog(Me) = DialogResult.OK Then
            mobjCodeDataSet = CType(CType(objLookUpCode, HeroClass._Interface.IData).DataSet, HeroClass.CodeDataSet)

            If Not mobjCodeDataSet Is Nothing Then
                For Each objCode In mobjCodeDataSet.Codes
                    ' The description chosen in the lookup is copied onto every returned code row.
                    objCode.Description = objLookUpCode.Description
                Next

                ' A query row and a code row keyed by the chosen code form the request for the
                ' stored query.
                objCodeDS = New HeroClass.QueryDataSet()
                objCodeDS.EnforceConstraints = False
                objQuery = objCodeDS.Queries.NewQuery()
                objCodeDS.Queries.AddQuery(objQuery)

                objQueryCode = objCodeDS.Codes.NewCode()
                objQueryCode.SetParentRow(objQuery)
                objCodeDS.Codes.AddCode(objQueryCode)

                ' objCode still holds the last row from the loop above, so the last returned code
                ' is the one read.
                objQueryCode.Code = objCode.Code
                objQueryCode.CodeTable = "QUERY"

                HeroApplication.WaitCursor(True)
                mobjQueryDataSet = CType(Utility.ReadExecute(False, 34, objCodeDS, 34, 19, Me.Text, ""), HeroClass.QueryDataSet)
                ' Assigning any value runs the DataSetQuery setter, which loads mobjQueryDataSet
                ' into the form.
                DataSetQuery = Nothing
                HeroApplication.WaitCursor(False)

                ' A loaded query is edited under a fixed code; Copy is the way to save it under a
                ' new one.
                txtCode.Enabled = False
                cmdSave.Enabled = True
                cmdCopy.Enabled = True
                cmdDelete.Enabled = True
            End If

            DisplayCode()
        End If

        CType(objLookUpCode, Form).Dispose()
    End Sub

    Private Sub txtCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCode.KeyDown
        ' F9 opens the same lookup as a double click.
        If e.KeyCode = Keys.F9 Then Call txtCode_DoubleClick(sender, Nothing)
    End Sub

    Private Sub txtNumber_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumber.KeyPress
        ' Not applies only to the backspace test, so backspace, period and digits are accepted and
        ' every other key is rejected. More than one period can still be typed.
        e.Handled = Not (e.KeyChar = Chr(8)) And (e.KeyChar <> Period) And ((e.KeyChar < Zero) Or (e.KeyChar > "9"))
    End Sub

    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDays.KeyPress, txtMonths.KeyPress, txtYears.KeyPress
        ' The duration boxes accept only digits and backspace.
        e.Handled = Not (e.KeyChar = Chr(8)) And ((e.KeyChar < Zero) Or (e.KeyChar > "9"))
    End Sub

    ''' <summary>
    ''' Resets every criterion control and then, for a leaf, enables the inputs for the column's
    ''' type and runs Joiner to set the pending joins and the field text in lblField.
    ''' </summary>
    Private Sub trvMain_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvMain.AfterSelect
        Dim objNode As TreeNode
        Dim strName As String, objDT As DataTable, objDC As DataColumn, strField As String

        'Setup
        lblSelection.Enabled = False
        cboJunction.SelectedIndex = 0
        cboJunction.Enabled = False
        cmdInclude.Enabled = False
        cmdAdd.Enabled = False

        cboKey.Text = ""
        cboKey.Enabled = False

        cboOperatorString.SelectedIndex = 0
        cboOperatorString.Visible = False
        cboOperatorString.Enabled = False

        cboOperatorNumber.SelectedIndex = 0
        cboOperatorNumber.Visible = False
        cboOperatorNumber.Enabled = False

        cboOperatorBoolean.SelectedIndex = 0
        cboOperatorBoolean.Visible = False
        cboOperatorBoolean.Enabled = False

        'txt controls
        txtString.Text = ""
        txtString.Visible = False
        txtString.Enabled = False

        txtNumber.Text = ""
        txtNumber.Visible = False
        txtNumber.Enabled = False

        cboBoolean.SelectedIndex = 0
        cboBoolean.Visible = False
        cboBoolean.Enabled = False

        dtpDate.Value = #12/30/1899#
        dtpDate.Visible = False
        dtpDate.Enabled = False

        'Ago
        lblDuration.Visible = False
        txtDays.Text = ""
        txtDays.Visible = False
        txtDays.Enabled = False

        txtMonths.Text = ""
        txtMonths.Visible = False
        txtMonths.Enabled = False

        txtYears.Text = ""
        txtYears.Visible = False
        txtYears.Enabled = False

        lblAgo.Visible = False

        ' Leaf nodes are columns; a table node has column or child-table nodes under it.
        objNode = e.Node
        If objNode.Nodes.Count = 0 Then
            ' Enable inclusion of field.
            lblSelection.Enabled = True
            cboJunction.Enabled = True
            cmdInclude.Enabled = True
            cmdAdd.Enabled = mblnFields

            ' Default selection type is a string.
            strName = objNode.Text
            ' A column leaf's parent node is named after its table, which is how the DataTable is
            ' found.
            objDT = mobjDataSet.Tables(objNode.Parent.Text)
            For Each objDC In objDT.Columns
                If objDC.ColumnName = objNode.Text Then
                    If mtypeString.Equals(objDC.DataType) Then
                        mintSelectionType = 0
                        ' The key box is offered only for a column named Notes, for use with
                        ' dbo.KeyValueExtract.
                        cboKey.Enabled = (strName = "Notes")
                        cboOperatorString.Visible = True
                        cboOperatorString.Enabled = True
                        txtString.Visible = True
                        txtString.Enabled = True
                        Exit For

                    End If
                    If mtypeInteger.Equals(objDC.DataType) Or mtypeDecimal.Equals(objDC.DataType) Then
                        mintSelectionType = 1
                        cboOperatorNumber.Visible = True
                        cboOperatorNumber.Enabled = True
                        txtNumber.Visible = True
                        txtNumber.Enabled = True
                        Exit For

                    End If
                    If mtypeBoolean.Equals(objDC.DataType) Then
                        mintSelectionType = 2
                        cboOperatorBoolean.Visible = True
                        cboOperatorBoolean.Enabled = True
                        cboBoolean.Visible = True
                        cboBoolean.Enabled = True
                        Exit For

                    End If
                    If mtypeDate.Equals(objDC.DataType) Then
                        mintSelectionType = 3
                        cboOperatorNumber.Visible = True
                        cboOperatorNumber.Enabled = True

                        dtpDate.Visible = True
                        dtpDate.Enabled = True

                        lblDuration.Visible = True
                        txtDays.Visible = True
                        txtDays.Enabled = True

                        txtMonths.Visible = True
                        txtMonths.Enabled = True

                        txtYears.Visible = True
                        txtYears.Enabled = True

                        lblAgo.Visible = True
                    End If
                    Exit For
                End If
            Next

            ' Pending text is cleared so that it holds only the joins for this field when Include
            ' or Add commits it.
            mstrJoin = ""
            mstrWhere = ""
            strField = Joiner(objDT, objDC.ColumnName)
        Else
            ' For a table node the string controls are shown but stay disabled.
            cboOperatorString.Visible = True
            txtString.Visible = True
        End If

        ' A field that already contains a period, because Joiner returned an alias with a column,
        ' is used as it stands. Otherwise the prefix is joined to the column name, so LastName
        ' under Patient gives Patient.LastName. For a table node only the node text is shown.
        lblField.Text = strField & IIf(InStr(strField, Period) > 0, "", _
                IIf(Len(strField) = 0, "", Period) & strName)
    End Sub

End Class
