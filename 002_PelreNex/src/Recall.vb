' Shows a patient's recall entries in an editable grid, with a notes editor tied to the current
' row, and writes grid edits back into a typed dataset. Activate fetches the Recall table once
' through the parent form and loads the grid. ctlGrid_DataLoad then copies each displayed recall
' and its six child rows (type, letter 1, letter 2 and phone responses, user, domain) into grid
' cells. LoadDataSet copies the grid back, matching rows by due date and type code and creating a
' recall with all six children when none matches. DisplayRow and DisplayRowSub decide which
' recalls count as active, and ViewChange saves the grid before toggling between all recalls and
' active ones only. mobjDataSet serves as the loaded flag: Nothing means not yet activated, or
' cleared.
Imports HeroClass.Tools.Exception
Imports HeroClass.Tools.String
Imports HeroControl.GridColumn

Partial Public Class Recall
    Implements HeroClass._Interface.IData

    ''' <summary>
    ''' Dataset of the loaded recalls. It is Nothing until Activate runs and again after Clear or a
    ''' DataSet reset, and Activate, the DataSet setter and the IData LoadDataSet all test it to
    ''' tell whether data is loaded.
    ''' </summary>
    Private mobjDataSet As HeroClass.CdsDataSet

    ''' <summary>
    ''' Appended to the control name in ctlGrid_RegistryKey, so changing it gives the grid a
    ''' different key; with Name "Recall" the key is "Recall1010".
    ''' </summary>
    Private Const GridVersion As Integer = 1010

    ''' <summary>
    ''' Zero-based grid column positions. ctlGrid_BuildLayout adds columns in exactly this order, so
    ''' inserting or moving a member without moving its column makes every Item call after it read
    ''' the wrong cell.
    ''' </summary>
    Private Enum ColumnIndex As Integer
        DueDate
        Ineligible
        Target

        Code
        Description

        ''' <summary>
        ''' Each response has a date column followed by the code and description pair that
        ''' BuildLayoutSub adds.
        ''' </summary>
        Letter1Date
        Letter1Code
        Letter1Description

        Letter2Date
        Letter2Code
        Letter2Description

        PhoneDate
        PhoneCode
        PhoneDescription

        Count
        CompletedDate
        LastDate
        Notes

        ''' <summary>
        ''' Both edit columns are filled from the recall's EditDate; User and Domain come from child
        ''' rows.
        ''' </summary>
        EditDate
        EditTime
        User
        Domain
    End Enum

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Fetches the Recall table through the parent form, which must implement IRecord, then sizes
    ''' and fills the grid. Repeated calls do nothing until Clear or the DataSet setter sets the
    ''' dataset back to Nothing.
    ''' </summary>
    Public Sub Activate(Optional ByVal intOperation As Integer = HeroClass.Proxy.Operation.Display)
        If mobjDataSet IsNot Nothing Then Exit Sub

        ' The wait cursor is shown only for Display fetches; the Clear path from the DataSet
        ' setter runs without it.
        If intOperation = HeroClass.Proxy.Operation.Display Then HeroApplication.WaitCursor(True)
        mobjDataSet = CType(ParentForm, HeroClass._Interface.IRecord).FetchData(Nothing, HeroClass.CdsTable.Recall, intOperation, #12/30/1899#, #12/30/1899#, "")
        If intOperation = HeroClass.Proxy.Operation.Display Then HeroApplication.WaitCursor(False)

        ' RowCount counts only the recalls that DisplayRow passes, so the grid is sized to the
        ' filtered set that ctlGrid_DataLoad writes.
        ctlGrid.LoadData(RowCount)
    End Sub

    Public Overrides ReadOnly Property HasNewSource() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property HasOpenSource() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Toggles between showing all recalls and only active ones. It first saves the grid's edits
    ''' into the dataset returned by a Clear fetch.
    ''' </summary>
    Public Overrides Sub ViewChange()
        mobjDataSet = CType(ParentForm, HeroClass._Interface.IRecord).FetchData(Nothing, HeroClass.CdsTable.Recall, HeroClass.Proxy.Operation.Clear, #12/30/1899#, #12/30/1899#, "")

        If mobjDataSet IsNot Nothing Then
            ' LoadDataSet reads Patients(0) as the parent for new recalls, so a blank patient row
            ' is added when none came back.
            If mobjDataSet.Patients.Count = 0 Then
                Dim objPatient As HeroClass.CdsDataSet.Patient

                objPatient = mobjDataSet.Patients.NewPatient
                mobjDataSet.Patients.AddPatient(objPatient)
            End If

            ' The grid still reflects the old mode here, so the save must run before the toggle.
            ' LoadDataSet marks the rows displayed under that mode as deleted and revives those
            ' still in the grid. True also copies the type description.
            LoadDataSet(mobjDataSet, True)
        End If

        ' The reload below then recounts and refills the grid under the new mode.
        DisplayAllItem = Not DisplayAllItem
        ctlGrid.LoadData(RowCount)
    End Sub

    ''' <summary>
    ''' True when the recall is not deleted and, unless all items are shown, also passes
    ''' DisplayRowSub. Passing False for blnDisplayAllItem forces the active check even in show-all
    ''' mode; ctlGrid_DataLoad uses that to choose row colors.
    ''' </summary>
    Private Overloads ReadOnly Property DisplayRow(ByVal objDataSet As DataSet, ByVal objDataRow As DataRow, Optional ByVal blnDisplayAllItem As Boolean = True) As Boolean
        Get
            Dim blnDisplayRow As Boolean = True

            If Not DisplayAllItem Or Not blnDisplayAllItem Then
                Dim strLetter1Code As String
                Dim strLetter2Code As String
                Dim strPhoneCode As String

                With DirectCast(objDataSet, HeroClass.CdsDataSet)
                    ' ChildRelations positions 1, 2 and 3 are the letter 1, letter 2 and phone
                    ' response tables, the same order LoadDataSet and ctlGrid_DataLoad use. When a
                    ' recall has several children in one relation, the last one's code is kept.
                    ' With none, the variable stays Nothing, which VB compares as an empty string
                    ' and so never equals "R".
                    Dim objLetter1CodeRelation As DataRelation = .Recalls.ChildRelations(1)
                    For Each objRecallLetter1Code As HeroClass.CdsDataSet.RecallLetter1Code In objDataRow.GetChildRows(objLetter1CodeRelation)
                        strLetter1Code = objRecallLetter1Code.Code
                    Next

                    Dim objLetter2CodeRelation As DataRelation = .Recalls.ChildRelations(2)
                    For Each objRecallLetter2Code As HeroClass.CdsDataSet.RecallLetter2Code In objDataRow.GetChildRows(objLetter2CodeRelation)
                        strLetter2Code = objRecallLetter2Code.Code
                    Next

                    Dim objPhoneCodeRelation As DataRelation = .Recalls.ChildRelations(3)
                    For Each objRecallPhoneCode As HeroClass.CdsDataSet.RecallPhoneCode In objDataRow.GetChildRows(objPhoneCodeRelation)
                        strPhoneCode = objRecallPhoneCode.Code
                    Next
                End With
                With DirectCast(objDataRow, HeroClass.CdsDataSet.Recall)
                    blnDisplayRow = DisplayRowSub(strLetter1Code, strLetter2Code, strPhoneCode, .CompletedDate, .Letter1Date)
                End With
            End If

            DisplayRow = Not DirectCast(objDataRow, HeroClass.CdsDataSet.Recall).Deleted And blnDisplayRow
        End Get
    End Property

    ''' <summary>
    ''' Decides whether a recall is active from its three response codes and two dates. Any code "R"
    ''' (Refused in the response lookup) makes it inactive. Otherwise it is active when both dates
    ''' equal FromOADate(0), when the completed date is before letter 1, or when the completed date
    ''' is today or later. Example: completed a month ago and letter 1 sent last week gives active.
    ''' Completed a month ago with letter 1 at the zero date gives inactive, because the zero date
    ''' is earlier than any real one.
    ''' </summary>
    Private Function DisplayRowSub(ByVal strLetter1Code As String, ByVal strLetter2Code As String, ByVal strPhoneCode As String, ByVal dtmCompletedDate As Date, ByVal dtmLetter1Date As Date) As Boolean
        Dim blnDisplayRow As Boolean

        blnDisplayRow = (strLetter1Code = "R")
        blnDisplayRow = blnDisplayRow Or (strLetter2Code = "R")
        blnDisplayRow = blnDisplayRow Or (strPhoneCode = "R")

        If blnDisplayRow Then
            DisplayRowSub = False
        Else
            DisplayRowSub = (dtmCompletedDate = System.DateTime.FromOADate(0)) And (dtmLetter1Date = System.DateTime.FromOADate(0))
            DisplayRowSub = DisplayRowSub Or (dtmCompletedDate < dtmLetter1Date) Or (dtmCompletedDate >= System.DateTime.Today)
        End If
    End Function

    ''' <summary>
    ''' The parent form viewed as IData; the DataSet setter takes its dataset from here.
    ''' </summary>
    Private ReadOnly Property FormData() As HeroClass._Interface.IData
        Get
            Return CType(ParentForm, HeroClass._Interface.IData)
        End Get
    End Property

    ''' <summary>
    ''' Counts the recalls DisplayRow accepts in the current mode, giving the size passed to every
    ''' ctlGrid.LoadData call except the one in Clear. mobjDataSet must be set when this is read.
    ''' </summary>
    Private ReadOnly Property RowCount() As Integer
        Get
            Dim objRecall As HeroClass.CdsDataSet.Recall

            For Each objRecall In mobjDataSet.Recalls
                If Me.DisplayRow(mobjDataSet, objRecall) Then RowCount += 1
            Next
        End Get
    End Property

    ''' <summary>
    ''' A grid row counts only when its recall-type Code cell is non-empty; an empty or Nothing cell
    ''' has length 0. LoadDataSet skips rows that fail this, and OkAppend uses it to block a second
    ''' blank row.
    ''' </summary>
    Private ReadOnly Property ValidRow(ByVal intRow As Integer) As Boolean
        Get
            ValidRow = Len(CStr(ctlGrid.Item(intRow, ColumnIndex.Code, False))) <> 0
        End Get
    End Property

    ''' <summary>
    ''' Appends the code and description columns for one response (letter 1, letter 2 or phone).
    ''' Both share a lookup over the inline A/N/R response list, and intColumnCode and
    ''' intColumnDescription tell the lookup which cells to fill. The call must come right after
    ''' that response's date column to keep the ColumnIndex positions.
    ''' </summary>
    Private Sub BuildLayoutSub(ByVal intColumnCode As Integer, ByVal intColumnDescription As Integer, ByVal strText As String)
        Dim objLookUpInfo As New HeroControl.LookUpInfo

        objLookUpInfo.ColumnCode = intColumnCode
        objLookUpInfo.ColumnDescription = intColumnDescription
        objLookUpInfo.ColumnSearch = intColumnCode
        objLookUpInfo.Data = "A,Accepted|N,No response|R,Refused"
        objLookUpInfo.Name = "LookUp Response"
        objLookUpInfo.Height = 180
        objLookUpInfo.Width = 180
        objLookUpInfo.WidthCode = 60

        With ctlGrid
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alpha, "", strText & " Code", 14, 0, False, False, False, True, False, objLookUpInfo))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alpha, strText, strText & " Description ", 70, 0, False, True, False, True, False, objLookUpInfo))
        End With
    End Sub

    ''' <summary>
    ''' Copies the grid back into objLoadDataSet. Every recall displayed under the current mode is
    ''' first marked deleted. Each valid grid row then revives its matching recall or creates one,
    ''' and its cells overwrite the recall and its child rows. Recalls hidden by the filter keep
    ''' their Deleted flag, and displayed ones removed from the grid stay deleted. blnViewChange
    ''' True also writes the type description.
    ''' </summary>
    Private Sub LoadDataSet(ByVal objLoadDataSet As HeroClass.CdsDataSet, ByVal blnViewChange As Boolean)
        Dim objPatient As HeroClass.CdsDataSet.Patient
        Dim objRecall As HeroClass.CdsDataSet.Recall
        Dim objRecallType As HeroClass.CdsDataSet.RecallType
        Dim objLetter1CodeRelation As DataRelation
        Dim objLetter2CodeRelation As DataRelation
        Dim objPhoneCodeRelation As DataRelation
        Dim objTypeRelation As DataRelation
        Dim objUserRelation As DataRelation
        Dim objDomainRelation As DataRelation

        Dim intRow As Integer
        Dim blnFound As Boolean

        Dim objRecallLetter1Code As HeroClass.CdsDataSet.RecallLetter1Code
        Dim objRecallLetter2Code As HeroClass.CdsDataSet.RecallLetter2Code
        Dim objRecallPhoneCode As HeroClass.CdsDataSet.RecallPhoneCode

        Dim objRecallUser As HeroClass.CdsDataSet.RecallUser
        Dim objRecallDomain As HeroClass.CdsDataSet.RecallDomain

        ' At least one patient must exist; ViewChange adds one, and the IData overload exits when
        ' there is none.
        objPatient = objLoadDataSet.Patients(0)

        objTypeRelation = objLoadDataSet.Recalls.ChildRelations(0)
        objLetter1CodeRelation = objLoadDataSet.Recalls.ChildRelations(1)
        objLetter2CodeRelation = objLoadDataSet.Recalls.ChildRelations(2)
        objPhoneCodeRelation = objLoadDataSet.Recalls.ChildRelations(3)

        For Each objRecall In objLoadDataSet.Recalls
            ' Or keeps already-deleted recalls deleted; only the visible ones are newly marked.
            objRecall.Deleted = objRecall.Deleted Or Me.DisplayRow(objLoadDataSet, objRecall)
        Next

        For intRow = 0 To ctlGrid.RowCount - 1
            If ValidRow(intRow) Then
                blnFound = False

                ' A recall matches when its due date equals the row's and its type child's code
                ' equals the row's Code. Two grid rows with the same due date and code resolve to
                ' the same recall, so the later row's values overwrite the earlier row's.
                For Each objRecall In objLoadDataSet.Recalls
                    If objRecall.DueDate = CDate(ctlGrid.Item(intRow, ColumnIndex.DueDate, False)) Then
                        Dim objChildRow As DataRow() = objRecall.GetChildRows(objTypeRelation)

                        For Each objRecallType In objChildRow
                            blnFound = objRecallType.Code = CStr(ctlGrid.Item(intRow, ColumnIndex.Code, False))
                        Next

                        ' Exit For leaves objRecall on the match, and the assignments below write
                        ' to it.
                        If blnFound Then Exit For
                    End If
                Next

                If blnFound Then
                    objRecall.Deleted = False
                Else
                    ' A new recall gets one row in each of the six child tables, so the child
                    ' loops below have a row to write into.
                    objRecall = objLoadDataSet.Recalls.NewRecall
                    objRecall.SetParentRow(objPatient)
                    objLoadDataSet.Recalls.AddRecall(objRecall)
                    objRecall.Deleted = False

                    objRecallType = objLoadDataSet.RecallTypes.NewRecallType
                    objRecallType.SetParentRow(objRecall)
                    objLoadDataSet.RecallTypes.AddRecallType(objRecallType)

                    objRecallLetter1Code = objLoadDataSet.RecallLetter1Codes.NewRecallLetter1Code
                    objRecallLetter1Code.SetParentRow(objRecall)
                    objLoadDataSet.RecallLetter1Codes.AddRecallLetter1Code(objRecallLetter1Code)

                    objRecallLetter2Code = objLoadDataSet.RecallLetter2Codes.NewRecallLetter2Code
                    objRecallLetter2Code.SetParentRow(objRecall)
                    objLoadDataSet.RecallLetter2Codes.AddRecallLetter2Code(objRecallLetter2Code)

                    objRecallPhoneCode = objLoadDataSet.RecallPhoneCodes.NewRecallPhoneCode
                    objRecallPhoneCode.SetParentRow(objRecall)
                    objLoadDataSet.RecallPhoneCodes.AddRecallPhoneCode(objRecallPhoneCode)

                    objRecallUser = objLoadDataSet.RecallUsers.NewRecallUser
                    objRecallUser.SetParentRow(objRecall)
                    objLoadDataSet.RecallUsers.AddRecallUser(objRecallUser)

                    objRecallDomain = objLoadDataSet.RecallDomains.NewRecallDomain
                    objRecallDomain.SetParentRow(objRecall)
                    objLoadDataSet.RecallDomains.AddRecallDomain(objRecallDomain)
                End If

                objRecall.DueDate = ctlGrid.Item(intRow, ColumnIndex.DueDate, False)
                objRecall.CompletedDate = ctlGrid.Item(intRow, ColumnIndex.CompletedDate, False)
                objRecall.LastDate = ctlGrid.Item(intRow, ColumnIndex.LastDate, False)
                objRecall.Ineligible = ctlGrid.Item(intRow, ColumnIndex.Ineligible, False)
                objRecall.Target = ctlGrid.Item(intRow, ColumnIndex.Target, False)

                objRecall.Letter1Date = ctlGrid.Item(intRow, ColumnIndex.Letter1Date, False)
                objRecall.Letter2Date = ctlGrid.Item(intRow, ColumnIndex.Letter2Date, False)
                objRecall.PhoneDate = ctlGrid.Item(intRow, ColumnIndex.PhoneDate, False)

                objRecall.Count = CInt(ctlGrid.Item(intRow, ColumnIndex.Count, False))
                objRecall.Notes = ctlGrid.Item(intRow, ColumnIndex.Notes, False)

                For Each objRecallType In objRecall.GetChildRows(objTypeRelation)
                    objRecallType.Code = ctlGrid.Item(intRow, ColumnIndex.Code, False)
                    ' The type description is written only on a view change; the IData load path
                    ' leaves the stored description as it was.
                    If blnViewChange Then objRecallType.Description = ctlGrid.Item(intRow, ColumnIndex.Description, False)
                    objRecallType.CodeTable = "RECALL"
                Next

                For Each objRecallLetter1Code In objRecall.GetChildRows(objLetter1CodeRelation)
                    objRecallLetter1Code.Code = ctlGrid.Item(intRow, ColumnIndex.Letter1Code, False)
                    objRecallLetter1Code.Description = ctlGrid.Item(intRow, ColumnIndex.Letter1Description, False)
                    objRecallLetter1Code.CodeTable = "RECALLRESPONSE"
                Next

                For Each objRecallLetter2Code In objRecall.GetChildRows(objLetter2CodeRelation)
                    objRecallLetter2Code.Code = ctlGrid.Item(intRow, ColumnIndex.Letter2Code, False)
                    objRecallLetter2Code.Description = ctlGrid.Item(intRow, ColumnIndex.Letter2Description, False)
                    objRecallLetter2Code.CodeTable = "RECALLRESPONSE"
                Next

                For Each objRecallPhoneCode In objRecall.GetChildRows(objPhoneCodeRelation)
                    objRecallPhoneCode.Code = ctlGrid.Item(intRow, ColumnIndex.PhoneCode, False)
                    objRecallPhoneCode.Description = ctlGrid.Item(intRow, ColumnIndex.PhoneDescription, False)
                    objRecallPhoneCode.CodeTable = "RECALLRESPONSE"
                Next
            End If
        Next

        ' Positions 4 and 5 are the user and domain relations.
        objUserRelation = objLoadDataSet.Recalls.ChildRelations(4)
        objDomainRelation = objLoadDataSet.Recalls.ChildRelations(5)

        For Each objRecall In objLoadDataSet.Recalls
            ' Only recalls for which DataProcess.CompareRow returns True get the current user and
            ' domain stamped on their child rows.
            If (New HeroClass.DataProcess).CompareRow(objLoadDataSet, objLoadDataSet.Recalls, objRecall) Then
                For Each objRecallUser In objRecall.GetChildRows(objUserRelation)
                    objRecallUser.Code = HeroClass.Proxy.User
                    objRecallUser.CodeTable = "USER"
                Next

                For Each objRecallDomain In objRecall.GetChildRows(objDomainRelation)
                    objRecallDomain.Code = HeroClass.Proxy.Domain
                    ' CodeTable becomes DOMAIN only when a domain code is present; otherwise it is
                    ' left empty.
                    objRecallDomain.CodeTable = IIf(Len(objRecallDomain.Code) <> 0, "DOMAIN", "")
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds columns in ColumnIndex order. The recall-type Code and Description columns share a
    ''' wildcard lookup on the RECALL code table, and each response date column is followed by its
    ''' BuildLayoutSub pair.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        With ctlGrid
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.DateType, "Due Date", Nothing, 0, 0, False, False, False, False, True, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Boolean, "I", "Ineligible", 0, 0, False, False, False, False, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Boolean, "T", "Target", 0, 0, False, True, True, False, False, Nothing))

            Dim objLookUpInfo As New HeroControl.LookUpInfo

            objLookUpInfo.Name = Me.Name
            objLookUpInfo.ColumnCode = ColumnIndex.Code
            objLookUpInfo.ColumnSearch = ColumnIndex.Code
            objLookUpInfo.ColumnDescription = ColumnIndex.Description
            objLookUpInfo.CodeTable = "RECALL"
            objLookUpInfo.Wild = True

            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alpha, "Code", Nothing, 40, 0, False, False, False, True, True, objLookUpInfo))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alpha, "Description", Nothing, 60, 0, False, True, False, True, False, objLookUpInfo))

            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.DateType, "Letter 1", Nothing, 0, 0, False, False, False, False, False, Nothing))
            BuildLayoutSub(ColumnIndex.Letter1Code, ColumnIndex.Letter1Description, "Letter 1")

            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.DateType, "Letter 2", Nothing, 0, 0, False, False, False, False, False, Nothing))
            BuildLayoutSub(ColumnIndex.Letter2Code, ColumnIndex.Letter2Description, "Letter 2")

            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.DateType, "Phone", Nothing, 0, 0, False, False, False, False, False, Nothing))
            BuildLayoutSub(ColumnIndex.PhoneCode, ColumnIndex.PhoneDescription, "Phone")

            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Integer, "#", "# of Immunizations", 14, 1, False, True, False, False, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.DateType, "Completed", Nothing, 0, 0, False, False, False, False, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.DateType, "Last Date", Nothing, 0, 0, False, True, True, False, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alpha, "Notes", Nothing, 50, 0, False, True, True, False, False, Nothing))

            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.DateType, "Edit Date", Nothing, 0, 0, False, True, True, False, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Time, "Edit Time", Nothing, 0, 0, False, True, True, False, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alpha, "User", Nothing, 60, 0, False, True, True, False, False, Nothing))
            .Column(New HeroControl.GridColumn(HeroControl.GridDataType.Alpha, "Domain", Nothing, 60, 0, False, True, True, False, False, Nothing))
        End With
    End Sub

    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Me.Name
    End Sub

    ''' <summary>
    ''' Fills grid rows from the recalls DisplayRow accepts, in dataset order. intGridRow advances
    ''' only for shown recalls, so grid row numbers need not match dataset positions. Each row's
    ''' color is set before its cells are written: RECALL-OVER for active recalls due before today,
    ''' RECALL-ACT for other active ones, and RECALL-INACT for inactive ones.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intGridRow As Integer
        Dim objRecall As HeroClass.CdsDataSet.Recall
        Dim objChildRow As DataRow()

        Dim objTypeRelation As DataRelation = mobjDataSet.Recalls.ChildRelations(0)
        Dim objLetter1CodeRelation As DataRelation = mobjDataSet.Recalls.ChildRelations(1)
        Dim objLetter2CodeRelation As DataRelation = mobjDataSet.Recalls.ChildRelations(2)
        Dim objPhoneCodeRelation As DataRelation = mobjDataSet.Recalls.ChildRelations(3)

        Dim objUserRelation As DataRelation = mobjDataSet.Recalls.ChildRelations(4)
        Dim objDomainRelation As DataRelation = mobjDataSet.Recalls.ChildRelations(5)

        Dim objRecallType As HeroClass.CdsDataSet.RecallType
        Dim objRecallLetter1Code As HeroClass.CdsDataSet.RecallLetter1Code
        Dim objRecallLetter2Code As HeroClass.CdsDataSet.RecallLetter2Code
        Dim objRecallPhoneCode As HeroClass.CdsDataSet.RecallPhoneCode

        Dim objRecallUser As HeroClass.CdsDataSet.RecallUser
        Dim objRecallDomain As HeroClass.CdsDataSet.RecallDomain

        For Each objRecall In mobjDataSet.Recalls
            If Me.DisplayRow(mobjDataSet, objRecall) Then
                ' False forces the refusal and date check, so in show-all mode inactive rows still
                ' get the inactive color.
                If Me.DisplayRow(mobjDataSet, objRecall, False) Then
                    If objRecall.DueDate < System.DateTime.Today Then
                        ctlGrid.Color("Internal$RECALL-OVER", HeroApplication.Color("RECALL-OVER", True))
                    Else
                        ctlGrid.Color("Internal$RECALL-ACT", HeroApplication.Color("RECALL-ACT", DisplayAllItem))
                    End If
                Else
                    ctlGrid.Color("Internal$RECALL-INACT", HeroApplication.Color("RECALL-INACT", DisplayAllItem))
                End If

                ctlGrid.Item(intGridRow, ColumnIndex.DueDate, False) = objRecall.DueDate
                ctlGrid.Item(intGridRow, ColumnIndex.CompletedDate, False) = objRecall.CompletedDate
                ctlGrid.Item(intGridRow, ColumnIndex.LastDate, False) = objRecall.LastDate
                ctlGrid.Item(intGridRow, ColumnIndex.Ineligible, False) = objRecall.Ineligible
                ctlGrid.Item(intGridRow, ColumnIndex.Target, False) = objRecall.Target
                ctlGrid.Item(intGridRow, ColumnIndex.Count, False) = objRecall.Count
                ctlGrid.Item(intGridRow, ColumnIndex.Letter1Date, False) = objRecall.Letter1Date
                ctlGrid.Item(intGridRow, ColumnIndex.Letter2Date, False) = objRecall.Letter2Date
                ctlGrid.Item(intGridRow, ColumnIndex.PhoneDate, False) = objRecall.PhoneDate
                ctlGrid.Item(intGridRow, ColumnIndex.Notes, False) = objRecall.Notes

                objChildRow = objRecall.GetChildRows(objTypeRelation)
                For Each objRecallType In objChildRow
                    ctlGrid.Item(intGridRow, ColumnIndex.Code, False) = objRecallType.Code
                    ctlGrid.Item(intGridRow, ColumnIndex.Description, False) = objRecallType.Description
                Next

                objChildRow = objRecall.GetChildRows(objLetter1CodeRelation)
                For Each objRecallLetter1Code In objChildRow
                    ctlGrid.Item(intGridRow, ColumnIndex.Letter1Code, False) = objRecallLetter1Code.Code
                    ctlGrid.Item(intGridRow, ColumnIndex.Letter1Description, False) = objRecallLetter1Code.Description
                Next

                objChildRow = objRecall.GetChildRows(objLetter2CodeRelation)
                For Each objRecallLetter2Code In objChildRow
                    ctlGrid.Item(intGridRow, ColumnIndex.Letter2Code, False) = objRecallLetter2Code.Code
                    ctlGrid.Item(intGridRow, ColumnIndex.Letter2Description, False) = objRecallLetter2Code.Description
                Next

                objChildRow = objRecall.GetChildRows(objPhoneCodeRelation)
                For Each objRecallPhoneCode In objChildRow
                    ctlGrid.Item(intGridRow, ColumnIndex.PhoneCode, False) = objRecallPhoneCode.Code
                    ctlGrid.Item(intGridRow, ColumnIndex.PhoneDescription, False) = objRecallPhoneCode.Description
                Next

                ' User and Domain are blanked first, so a recall without those child rows shows
                ' empty cells.
                ctlGrid.Item(intGridRow, ColumnIndex.EditDate, False) = objRecall.EditDate
                ctlGrid.Item(intGridRow, ColumnIndex.EditTime, False) = objRecall.EditDate
                ctlGrid.Item(intGridRow, ColumnIndex.User, False) = ""
                ctlGrid.Item(intGridRow, ColumnIndex.Domain, False) = ""

                objChildRow = objRecall.GetChildRows(objUserRelation)
                For Each objRecallUser In objChildRow
                    ctlGrid.Item(intGridRow, ColumnIndex.User, False) = objRecallUser.Code
                Next

                objChildRow = objRecall.GetChildRows(objDomainRelation)
                For Each objRecallDomain In objChildRow
                    ctlGrid.Item(intGridRow, ColumnIndex.Domain, False) = objRecallDomain.Code
                Next

                intGridRow += 1
            End If
        Next

        ' Syncs the notes editor with the grid's current row once all rows are filled.
        ctlGrid_RowChange(0)
    End Sub

    ''' <summary>
    ''' Sets up a newly appended last row: the active color, every response defaulted to N / No
    ''' response, and the current user and domain.
    ''' </summary>
    Private Sub ctlGrid_DefaultLoad() Handles ctlGrid.DefaultLoad
        ctlGrid.Color("Internal$RECALL-ACT", HeroApplication.Color("RECALL-ACT", DisplayAllItem))

        ctlGrid.RePaintRow(ctlGrid.RowCount - 1)

        'Set default to no response.
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Letter1Code, False) = "N"
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Letter1Description, False) = "No response"

        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Letter2Code, False) = "N"
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Letter2Description, False) = "No response"

        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.PhoneCode, False) = "N"
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.PhoneDescription, False) = "No response"

        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.User, False) = HeroClass.Proxy.User
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Domain, False) = HeroClass.Proxy.Domain
    End Sub

    Private Sub ctlGrid_IsEditable(ByRef blnIsEditable As Boolean) Handles ctlGrid.IsEditable
        blnIsEditable = True
    End Sub

    Private Sub ctlGrid_OkAppend(ByRef blnOkAppend As Boolean) Handles ctlGrid.OkAppend
        ' Appending is allowed only when the last row has a Code, so at most one blank row sits at
        ' the end.
        blnOkAppend = ValidRow(ctlGrid.RowCount - 1)
    End Sub

    Private Sub ctlGrid_OkDelete(ByRef blnOkDelete As Boolean, ByVal intRow As Integer) Handles ctlGrid.OkDelete
        blnOkDelete = True
    End Sub

    ''' <summary>
    ''' After a cell edit, recomputes the row's color from the grid cells, using the same
    ''' DisplayRowSub rule and overdue test as ctlGrid_DataLoad. This happens only for the columns
    ''' that feed that rule, and the deleted flag is not consulted here.
    ''' </summary>
    Private Sub ctlGrid_PostDE(ByVal intRow As Integer, ByVal intCol As Integer, ByVal objDataSet As DataSet, ByVal objLookUp As HeroClass._Interface.ILookUp) Handles ctlGrid.PostDE
        Select Case intCol
            Case ColumnIndex.DueDate, ColumnIndex.Letter1Date, ColumnIndex.Letter1Code, ColumnIndex.Letter1Description, ColumnIndex.Letter2Code, ColumnIndex.Letter2Description, ColumnIndex.PhoneCode, ColumnIndex.PhoneDescription, ColumnIndex.CompletedDate
                If Me.DisplayRowSub(ctlGrid.Item(intRow, ColumnIndex.Letter1Code, False), ctlGrid.Item(intRow, ColumnIndex.Letter2Code, False), ctlGrid.Item(intRow, ColumnIndex.PhoneCode, False), CDate(ctlGrid.Item(intRow, ColumnIndex.CompletedDate, False)), CDate(ctlGrid.Item(intRow, ColumnIndex.Letter1Date, False))) Then
                    If CDate(ctlGrid.Item(intRow, ColumnIndex.DueDate, False)) < System.DateTime.Today Then
                        ctlGrid.Color("Internal$RECALL-OVER", HeroApplication.Color("RECALL-OVER", True))
                    Else
                        ctlGrid.Color("Internal$RECALL-ACT", HeroApplication.Color("RECALL-ACT", DisplayAllItem))
                    End If
                Else
                    ctlGrid.Color("Internal$RECALL-INACT", HeroApplication.Color("RECALL-INACT", DisplayAllItem))
                End If

                ctlGrid.RePaintRow(intRow)
        End Select
    End Sub

    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        strRegistryKey = Me.Name & GridVersion
    End Sub

    ''' <summary>
    ''' Rebuilds the grid using the current filtered count.
    ''' </summary>
    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        ctlGrid.LoadData(RowCount)
    End Sub

    ''' <summary>
    ''' Reads the grid's current row rather than intRow; ctlGrid_DataLoad calls this with 0 after
    ''' filling.
    ''' </summary>
    Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange
        tpeNotes.Data = ctlGrid.Item(ctlGrid.Row(False), ColumnIndex.Notes, False)
    End Sub

    ''' <summary>
    ''' Writes notes-editor edits into the current row's Notes cell, which LoadDataSet later copies
    ''' to the recall.
    ''' </summary>
    Private Sub tpeNotes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpeNotes.TextChanged
        ctlGrid.Item(ctlGrid.Row(False), ColumnIndex.Notes, False) = tpeNotes.Data
    End Sub

    ''' <summary>
    ''' The getter returns Nothing. The setter does nothing before Activate has loaded data. Setting
    ''' Nothing adopts the parent form's dataset and reloads the grid. Any other value discards the
    ''' current dataset and refetches through Activate with the Clear operation, without using the
    ''' value passed.
    ''' </summary>
    Private Property DataSet() As DataSet Implements HeroClass._Interface.IData.DataSet
        Get

        End Get
        Set(ByVal objDataSet As DataSet)
            If mobjDataSet Is Nothing Then Exit Property

            If objDataSet Is Nothing Then
                mobjDataSet = FormData.DataSet
                ctlGrid.LoadData(RowCount)
            Else
                mobjDataSet = Nothing
                Activate(HeroClass.Proxy.Operation.Clear)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Drops the dataset so the next Activate fetches again, then empties the notes editor and the
    ''' grid.
    ''' </summary>
    Private Sub Clear() Implements HeroClass._Interface.IData.Clear
        mobjDataSet = Nothing
        tpeNotes.Data = Nothing
        ctlGrid.LoadData(0)
    End Sub

    ''' <summary>
    ''' IData entry point. It is skipped until Activate has loaded data, or when the incoming
    ''' dataset has no patient, since the worker reads Patients(0). Passing False leaves type
    ''' descriptions unchanged.
    ''' </summary>
    Private Sub LoadDataSet(ByVal objDataSet As DataSet) Implements HeroClass._Interface.IData.LoadDataSet
        Dim objLoadDataSet As HeroClass.CdsDataSet

        If mobjDataSet Is Nothing Then Exit Sub

        objLoadDataSet = objDataSet
        If objLoadDataSet.Patients.Count = 0 Then Exit Sub

        LoadDataSet(objLoadDataSet, False)
    End Sub

End Class
