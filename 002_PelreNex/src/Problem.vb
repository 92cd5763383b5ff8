''' <summary>
''' Shows a patient's problem list in an editable grid and writes grid edits back into a typed data
''' set. In that data set, each Problems row owns type, status, user and domain child rows, reached
''' through relation indexes 0 to 3. Data is fetched from the parent form on the first Activate and
''' filtered by DisplayRow, so RowCount and ctlGrid_DataLoad agree on which rows appear; each row is
''' colored by its class and active state. LoadDataSet reverses that flow: it flags the shown
''' problems as deleted, matches each valid grid row by begin date, invoice number, code and class,
''' then revives or creates rows and copies the fields. It finally stamps the user and domain on the
''' rows DataProcess.CompareRow selects. While mobjDataSet is Nothing the view counts as not
''' activated, and most interface members do nothing.
''' </summary>
Public Class Problem
    Inherits CdsBase
    Implements HeroClass._Interface.IData
    Implements HeroClass._Interface.IProfile

    ''' <summary>
    ''' Stays Nothing until Activate fetches data, and becomes Nothing again after IData_Clear or
    ''' the IData_DataSet setter; the IData and IProfile members skip their work while it is
    ''' Nothing.
    ''' </summary>
    Private mobjDataSet As HeroClass.CdsDataSet
    ''' <summary>
    ''' Built in Problem_Load and passed on by the menu code handlers, so those handlers rely on
    ''' Load having run.
    ''' </summary>
    Private mobjProblemLookUpInfo As HeroControl.LookUpInfo
    ''' <summary>
    ''' Appended to the grid's registry key, so changing this value yields a different key.
    ''' </summary>
    Private Const GridVersion As Integer = 1012
    Private Const ProblemStatusInactive As String = "I"
    Private Const ProblemStatusResolved As String = "R"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    '/// <exclude/>
    Public Sub Activate(Optional ByVal intOperation As Integer = 19)

        ' Fetches only once; later calls do nothing until mobjDataSet is cleared by IData_Clear or
        ' the IData_DataSet setter.
        If IsNothing(mobjDataSet) Then

            ' The wait cursor appears only for the default operation 19; the IData_DataSet setter
            ' re-activates with 20 and shows no cursor.
            If intOperation = 19 Then HeroApplication.WaitCursor(True)
            mobjDataSet = CType(CType(Me.ParentForm, HeroClass._Interface.IRecord).FetchData(Nothing, FormPatientIndex.ProblemView, intOperation, #1/1/1900#, #1/1/1900#, ""), HeroClass.CdsDataSet)
            If intOperation = 19 Then HeroApplication.WaitCursor(False)

            ' The target is the parent's Profile(6) in profile mode, otherwise Profile(6) of the
            ' parent's Profile(19). IIf evaluates both arguments, so both lookups run in either
            ' mode. The fetched set goes to that profile's LoadDataSet with blnClear True.
            CType(IIf(Me.Profile, CType(Me.ParentForm, HeroClass._Interface.IProfile).Profile(6), CType(Me.ParentForm, HeroClass._Interface.IProfile).Profile(19).Profile(6)), HeroClass._Interface.IProfile).LoadDataSet(mobjDataSet, True)

            ' The row count comes from the same DisplayRow filter that ctlGrid_DataLoad uses when
            ' writing rows.
            ctlGrid.LoadData(RowCount(mobjDataSet))

        End If

    End Sub

    ''' <summary>
    ''' Maps a stored code table name to the class shown in the grid's Class column, and
    ''' ClassToCodeTable reverses it. Unlisted names pass through unchanged: "ICD09" becomes
    ''' "ICD-9", while "XYZ" stays "XYZ".
    ''' </summary>
    Public Shared ReadOnly Property CodeTableToClass(ByVal strCodeTable As String) As String
        Get
            Select Case strCodeTable
                Case "ONMOHMRI" : Return "MOHFEE"
                Case "ICD09" : Return "ICD-9"
                Case "ONMOHICD09" : Return "MOHICD"
                Case "PROBLEM" : Return "UDF"
                Case Else : Return strCodeTable
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Used when writing grid rows back, so that "ICD-9" is stored as "ICD09" and LoadDataSet can
    ''' compare it against stored CodeTable values.
    ''' </summary>
    Public Shared ReadOnly Property ClassToCodeTable(ByVal strClass As String) As String
        Get
            Select Case strClass
                Case "MOHFEE" : Return "ONMOHMRI"
                Case "ICD-9" : Return "ICD09"
                Case "MOHICD" : Return "ONMOHICD09"
                Case "UDF" : Return "PROBLEM"
                Case Else : Return strClass
            End Select
        End Get
    End Property

#Region " Source "

    ''' <summary>
    ''' The source kind reported to the base class; NewSource and OpenSource act on bills rather
    ''' than on problems.
    ''' </summary>
    Public Overrides ReadOnly Property Source() As String
        Get
            Return "Bill"
        End Get
    End Property

    Public Overrides Sub NewSource()
        NewBill()
    End Sub

    Public Overrides Sub OpenSource()
        ' The current grid row must be below the count of displayable problems in the parent
        ' form's data set. With 3 problems shown, row 3 gets the message instead of opening.
        If Not IsNothing(mobjDataSet) AndAlso ctlGrid.Row(False) < RowCount(Me.FormData.DataSet) Then
            OpenBill(7)
        Else
            MsgBox("No items exist to open.", MsgBoxStyle.Exclamation, Me.Name)
        End If
    End Sub

#End Region

#Region " View Change "

    Public Overrides Sub ViewChange()
        ' Refetches with operation 20, which never shows the wait cursor.
        mobjDataSet = CType(CType(Me.ParentForm, HeroClass._Interface.IRecord).FetchData(Nothing, FormPatientIndex.ProblemView, 20, #1/1/1900#, #1/1/1900#, ""), HeroClass.CdsDataSet)
        ' Grid edits are merged into the fresh set before the filter flips, because LoadDataSet
        ' picks the rows to flag as deleted using the current DisplayAllItem.
        IProfile_LoadDataSet(mobjDataSet, False)
        ' Toggling afterwards changes which rows RowCount and ctlGrid_DataLoad show on the reload.
        DisplayAllItem = Not DisplayAllItem
        ctlGrid.LoadData(RowCount(mobjDataSet))
    End Sub

#End Region

#Region "Display Row"

    Private ReadOnly Property DisplayRow(ByVal objDataSet As DataSet, ByVal objDataRow As DataRow, Optional ByVal blnDisplayAllItem As Boolean = True) As Boolean
        Get
            Dim objProblem As HeroClass.CdsDataSet.Problem = CType(objDataRow, HeroClass.CdsDataSet.Problem)
            Dim dprProblemStatus As DataRelation = CType(CType(objDataSet, HeroClass.CdsDataSet).Problems, DataTable).ChildRelations(1)
            Dim strStatus As String
            Dim objProblemStatus As HeroClass.CdsDataSet.ProblemStatus
            For Each objProblemStatus In objDataRow.GetChildRows(dprProblemStatus)
                strStatus = objProblemStatus.Code
            Next
            Return Not objProblem.Deleted And ((Me.DisplayAllItem And blnDisplayAllItem) OrElse DisplayRowSub(strStatus, objProblem.EndDate))
        End Get
    End Property

#End Region

#Region " Color "

    Private Function DisplayRowSub(ByVal strStatus As String, ByVal dtmDate As Date) As Boolean
        Return strStatus <> ProblemStatusInactive And strStatus <> ProblemStatusResolved And (dtmDate = #12/30/1899# Or dtmDate >= Today)
    End Function

#End Region

    '   /// <exclude/>
    Public Overrides Sub mnuNewCode_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Opens new-code entry for the PROBLEM code table configured in Problem_Load.
        HeroApplication.NewCode(mobjProblemLookUpInfo, Nothing)
    End Sub

    '   /// <exclude/>
    Public Overrides Sub mnuOpenCode_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        HeroApplication.OpenCode(mobjProblemLookUpInfo)
    End Sub

    Private ReadOnly Property FormData() As HeroClass._Interface.IData
        Get
            ' CType throws if the parent form does not implement IData.
            Return CType(Me.ParentForm, HeroClass._Interface.IData)
        End Get
    End Property

    ''' <summary>
    ''' Counts the problems passing DisplayRow. This must equal the number of rows ctlGrid_DataLoad
    ''' writes, since both apply the same test with blnDisplayAllItem True.
    ''' </summary>
    Private ReadOnly Property RowCount(ByVal objDataSet As DataSet) As Integer
        Get
            Dim objProblem As HeroClass.CdsDataSet.Problem
            Dim intRowCount As Integer
            For Each objProblem In CType(objDataSet, HeroClass.CdsDataSet).Problems
                If DisplayRow(objDataSet, objProblem, True) Then intRowCount += 1
            Next
            Return intRowCount
        End Get
    End Property

    ''' <summary>
    ''' A grid row counts as filled when its begin date differs from #1/1/1900# and its Code cell is
    ''' non-empty. Only such rows are written back by LoadDataSet, and only then may a new row be
    ''' appended.
    ''' </summary>
    Private ReadOnly Property ValidRow(ByVal intRow As Integer) As Boolean
        Get
            Return CDate(ctlGrid(intRow, ColumnIndex.BegDate, False)) <> #1/1/1900# And Len(CStr(ctlGrid(intRow, ColumnIndex.Code, False))) <> 0
        End Get
    End Property

    '/// <exclude/>
    Private Sub Color(ByVal strClass As String, ByVal strStatus As String, ByVal dtmDate As Date)
        ' Picks a color key from the class and the active state. Class "ICD-9" with status "I"
        ' gives "PROB-ICD9-INACT"; "MOHICD" and any unlisted class fall to PROB-ACT or PROB-INACT.
        ' Callers invoke this just before writing or repainting a row.
        Dim blnDisplayRowSub As Boolean = DisplayRowSub(strStatus, dtmDate)
        Dim strColor As String
        Select Case strClass
            Case "MOHFEE" : strColor = CStr(IIf(blnDisplayRowSub, "PROB-MOH-ACT", "PROB-MOH-INACT"))
            Case "ICD-9" : strColor = CStr(IIf(blnDisplayRowSub, "PROB-ICD9-ACT", "PROB-ICD9-INACT"))
            Case "UDF" : strColor = CStr(IIf(blnDisplayRowSub, "PROB-UDF-ACT", "PROB-UDF-INACT"))
            Case Else : strColor = CStr(IIf(blnDisplayRowSub, "PROB-ACT", "PROB-INACT"))
        End Select
        ctlGrid.Color("Internal$" & strColor, HeroApplication.Color(strColor, True))
    End Sub

    '/// <exclude/>
    Private Sub LoadDataSet(ByVal objLoadDataSet As HeroClass.CdsDataSet, ByVal blnProfile As Boolean)
        ' Patients(0) must exist: IProfile_LoadDataSet adds a patient when none exists, and
        ' IData_LoadDataSet skips sets with none. New problems are parented to this patient.
        Dim objPatient As HeroClass.CdsDataSet.Patient = objLoadDataSet.Patients(0)
        Dim objProblem As HeroClass.CdsDataSet.Problem
        Dim objProblemDomain As HeroClass.CdsDataSet.ProblemDomain
        ' Problems relations are used by position: 0 type, 1 status, 2 user, 3 domain. Reordering
        ' them in the data set breaks every loop here and in ctlGrid_DataLoad.
        Dim dprProblemProblemType As DataRelation = CType(objLoadDataSet.Problems, DataTable).ChildRelations(0)
        Dim dprProblemProblemStatus As DataRelation = CType(objLoadDataSet.Problems, DataTable).ChildRelations(1)
        Dim objProblemType As HeroClass.CdsDataSet.ProblemType
        Dim objProblemStatus As HeroClass.CdsDataSet.ProblemStatus
        Dim dprProblemProblemUser As DataRelation
        Dim dprProblemProblemDomain As DataRelation

        ' Every problem currently shown is flagged Deleted up front, and the matching loop below
        ' clears the flag for rows still in the grid. A problem whose grid row was removed
        ' therefore stays Deleted. Hidden problems keep their existing flag, and already deleted
        ' ones stay deleted because DisplayRow returns False for them.
        For Each objProblem In objLoadDataSet.Problems
            objProblem.Deleted = objProblem.Deleted Or DisplayRow(objLoadDataSet, objProblem, True)
        Next

        Dim intRow As Integer
        Dim objProblemUser As HeroClass.CdsDataSet.ProblemUser
        For intRow = 0 To ctlGrid.RowCount - 1
            If ValidRow(intRow) Then
                Dim blnFound As Boolean = False
                For Each objProblem In objLoadDataSet.Problems
                    ' The match key is begin date plus invoice number, then the type child's code
                    ' and code table. With several type children, only the last one decides
                    ' blnFound.
                    If objProblem.BegDate = CDate(ctlGrid(intRow, ColumnIndex.BegDate, False)) And objProblem.InvoiceNo = CStr(ctlGrid(intRow, ColumnIndex.InvoiceNo, False)) Then
                        For Each objProblemType In objProblem.GetChildRows(dprProblemProblemType)
                            blnFound = objProblemType.Code = CStr(ctlGrid(intRow, ColumnIndex.Code, False)) And objProblemType.CodeTable = ClassToCodeTable(CStr(ctlGrid(intRow, ColumnIndex._Class, False)))
                        Next
                        ' Exit For leaves objProblem on the match; when nothing matches, the Else
                        ' branch replaces it with a new row.
                        If blnFound Then Exit For
                    End If
                Next
                If blnFound Then
                    objProblem.Deleted = False
                Else
                    ' A new problem gets one child row in each of the four related tables, so the
                    ' copy loops below and the user and domain stamping have rows to fill.
                    objProblem = objLoadDataSet.Problems.NewProblem()
                    objProblem.SetParentRow(objPatient)
                    objLoadDataSet.Problems.AddProblem(objProblem)
                    objProblem.Deleted = False
                    objProblem.EditDate = Now
                    objProblemType = objLoadDataSet.ProblemTypes.NewProblemType()
                    objProblemType.SetParentRow(objProblem)
                    objLoadDataSet.ProblemTypes.AddProblemType(objProblemType)
                    objProblemStatus = objLoadDataSet.ProblemStatuses.NewProblemStatus()
                    objProblemStatus.SetParentRow(objProblem)
                    objLoadDataSet.ProblemStatuses.AddProblemStatus(objProblemStatus)
                    objProblemUser = objLoadDataSet.ProblemUsers.NewProblemUser()
                    objProblemUser.SetParentRow(objProblem)
                    objLoadDataSet.ProblemUsers.AddProblemUser(objProblemUser)
                    objProblemDomain = objLoadDataSet.ProblemDomains.NewProblemDomain()
                    objProblemDomain.SetParentRow(objProblem)
                    objLoadDataSet.ProblemDomains.AddProblemDomain(objProblemDomain)
                End If
                ' Fields are copied for matched and new rows alike, so grid edits to end date,
                ' status or notes reach existing problems.
                objProblem.BegDate = CDate(ctlGrid(intRow, ColumnIndex.BegDate, False))
                objProblem.EndDate = CDate(ctlGrid(intRow, ColumnIndex.EndDate, False))
                For Each objProblemType In objProblem.GetChildRows(dprProblemProblemType)
                    objProblemType.Code = CStr(ctlGrid(intRow, ColumnIndex.Code, False))
                    ' The description is written only for profile loads; IData_LoadDataSet passes
                    ' False.
                    If blnProfile Then
                        objProblemType.Description = CStr(ctlGrid(intRow, ColumnIndex.Description, False))
                    End If
                    objProblemType.CodeTable = ClassToCodeTable(CStr(ctlGrid(intRow, ColumnIndex._Class, False)))
                Next
                For Each objProblemStatus In objProblem.GetChildRows(dprProblemProblemStatus)
                    objProblemStatus.Code = CStr(ctlGrid(intRow, ColumnIndex.Status, False))
                    objProblemStatus.Description = CStr(ctlGrid(intRow, ColumnIndex.StatusDescription, False))
                    objProblemStatus.CodeTable = "PROBLEMSTATUS"
                Next
                objProblem.InvoiceNo = CStr(ctlGrid(intRow, ColumnIndex.InvoiceNo, False))
                objProblem.Confidential = CBool(ctlGrid(intRow, ColumnIndex.Confidential, False))
                objProblem.Notes = CStr(ctlGrid(intRow, ColumnIndex.Notes, False))
            End If
        Next
        dprProblemProblemUser = CType(objLoadDataSet.Problems, DataTable).ChildRelations(2)
        dprProblemProblemDomain = CType(objLoadDataSet.Problems, DataTable).ChildRelations(3)
        For Each objProblem In objLoadDataSet.Problems
            ' Only problems for which DataProcess.CompareRow returns True get the current proxy
            ' user and domain; the others keep their stored values.
            If New HeroClass.DataProcess().CompareRow(objLoadDataSet, objLoadDataSet.Problems, objProblem) Then
                For Each objProblemUser In objProblem.GetChildRows(dprProblemProblemUser)
                    objProblemUser.Code = HeroClass.Proxy.User
                    objProblemUser.CodeTable = "USER"
                Next
                For Each objProblemDomain In objProblem.GetChildRows(dprProblemProblemDomain)
                    objProblemDomain.Code = HeroClass.Proxy.Domain
                    ' The domain CodeTable is "DOMAIN" only when the domain code is non-empty. An
                    ' empty proxy domain leaves both the code and the code table blank.
                    objProblemDomain.CodeTable = CStr(IIf(Len(objProblemDomain.Code) <> 0, "DOMAIN", ""))
                Next
            End If
        Next
    End Sub

    Private Sub Problem_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The profile view hides the lookup button and its separator.
        btnLookUp.Visible = Not Me.Profile
        btnSeparator2.Visible = Not Me.Profile
        mobjProblemLookUpInfo = New HeroControl.LookUpInfo()
        mobjProblemLookUpInfo.Name = Me.Name
        mobjProblemLookUpInfo.CodeTable = "PROBLEM"
        mobjProblemLookUpInfo.Wild = True
    End Sub

    '   /// <exclude/>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        ' Columns must be added in ColumnIndex order, because every cell access indexes columns
        ' through that enum: 14 columns here, 14 enum members.
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.DateTime, "Begin Date", Nothing, 0, 0, False, False, False, False, True, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.DateTime, "End Date", Nothing, 0, 0, False, Me.Profile, False, False, False, Nothing))
        Dim objStatusInfo As New HeroControl.LookUpInfo()
        ' ColumnCode 2 and ColumnDescription 3 are the grid's Status and StatusDescription
        ' columns, so picking an entry fills both. Data lists code,description pairs separated by
        ' "|", such as "R,Resolved".
        objStatusInfo.ColumnCode = 2
        objStatusInfo.ColumnDescription = 3
        objStatusInfo.ColumnSearch = 2
        objStatusInfo.Data = "A,Active|C,Chronic|O,Controlled|I,Inactive|R,Resolved"
        objStatusInfo.Name = "LookUp Status"
        objStatusInfo.Height = 170
        objStatusInfo.Width = 140
        objStatusInfo.WidthCode = 30
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.AlphaNumeric, "S", "Status", 20, 0, False, True, False, True, False, objStatusInfo))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.AlphaNumeric, "Status", "Status Description", 52, 0, False, False, False, True, False, objStatusInfo))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.AlphaNumeric, "Problem", Nothing, 50, 0, False, False, False, True, True, Nothing))
        ' The Description column is 120 wide in profile mode and 300 otherwise.
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.AlphaNumeric, "Description", Nothing, CInt(IIf(Me.Profile, 120, 300)), 0, False, False, False, True, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.AlphaNumeric, "Class", Nothing, 50, 0, False, Me.Profile, True, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.AlphaNumeric, "InvoiceNo", Nothing, 60, 0, False, True, True, False, True, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Boolean, "C", "Confidential", 0, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.AlphaNumeric, "Notes", Nothing, 50, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.DateTime, "Edit Date", Nothing, 0, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Time, "Edit Time", Nothing, 0, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.AlphaNumeric, "User", Nothing, 60, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.AlphaNumeric, "Domain", Nothing, 60, 0, False, True, True, False, False, Nothing))
    End Sub

    '   /// <exclude/>
    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Me.Name
    End Sub

    '   /// <exclude/>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad

        Dim objProblem As HeroClass.CdsDataSet.Problem
        ' Uses the same relation positions as LoadDataSet.
        Dim dprProblemProblemType As DataRelation = CType(mobjDataSet.Problems, DataTable).ChildRelations(0)
        Dim dprProblemProblemStatus As DataRelation = CType(mobjDataSet.Problems, DataTable).ChildRelations(1)
        Dim dprProblemProblemUser As DataRelation = CType(mobjDataSet.Problems, DataTable).ChildRelations(2)
        Dim dprProblemProblemDomain As DataRelation = CType(mobjDataSet.Problems, DataTable).ChildRelations(3)
        Dim intRow As Integer
        ' intRow advances only for shown problems, so grid rows stay contiguous and their number
        ' equals RowCount(mobjDataSet).
        For Each objProblem In mobjDataSet.Problems
            If DisplayRow(mobjDataSet, objProblem, True) Then
                Dim objProblemDomain As HeroClass.CdsDataSet.ProblemDomain
                Dim objProblemStatus As HeroClass.CdsDataSet.ProblemStatus
                Dim objProblemType As HeroClass.CdsDataSet.ProblemType
                Dim objProblemUser As HeroClass.CdsDataSet.ProblemUser
                Dim strClass As String = Nothing
                Dim strStatus As String = Nothing
                ' Class and status come from the last type and status child, as in DisplayRow.
                ' They choose the row color before the row's cells are written.
                For Each objProblemType In objProblem.GetChildRows(dprProblemProblemType)
                    strClass = CodeTableToClass(objProblemType.CodeTable)
                Next
                For Each objProblemStatus In objProblem.GetChildRows(dprProblemProblemStatus)
                    strStatus = objProblemStatus.Code
                Next
                Color(strClass, strStatus, objProblem.EndDate)
                ctlGrid(intRow, ColumnIndex.BegDate, False) = objProblem.BegDate
                ctlGrid(intRow, ColumnIndex.EndDate, False) = objProblem.EndDate
                For Each objProblemStatus In objProblem.GetChildRows(dprProblemProblemStatus)
                    ctlGrid(intRow, ColumnIndex.Status, False) = objProblemStatus.Code
                    ctlGrid(intRow, ColumnIndex.StatusDescription, False) = objProblemStatus.Description
                Next
                For Each objProblemType In objProblem.GetChildRows(dprProblemProblemType)
                    ctlGrid(intRow, ColumnIndex.Code, False) = objProblemType.Code
                    ctlGrid(intRow, ColumnIndex.Description, False) = objProblemType.Description
                    ctlGrid(intRow, ColumnIndex._Class, False) = CodeTableToClass(objProblemType.CodeTable)
                Next
                ctlGrid(intRow, ColumnIndex.InvoiceNo, False) = objProblem.InvoiceNo
                ctlGrid(intRow, ColumnIndex.Confidential, False) = objProblem.Confidential
                ctlGrid(intRow, ColumnIndex.Notes, False) = objProblem.Notes
                ' Both edit columns receive the full EditDate value; one column is typed DateTime
                ' and the other Time.
                ctlGrid(intRow, ColumnIndex.EditDate, False) = objProblem.EditDate
                ctlGrid(intRow, ColumnIndex.EditTime, False) = objProblem.EditDate
                For Each objProblemUser In objProblem.GetChildRows(dprProblemProblemUser)
                    ctlGrid(intRow, ColumnIndex.User, False) = objProblemUser.Code
                Next
                For Each objProblemDomain In objProblem.GetChildRows(dprProblemProblemDomain)
                    ctlGrid(intRow, ColumnIndex.Domain, False) = objProblemDomain.Code
                Next
                intRow += 1
            End If
        Next
        ' Syncs the notes editor with the current row after loading. The argument is ignored,
        ' because ctlGrid_RowChange reads ctlGrid.Row itself.
        ctlGrid_RowChange(0)

    End Sub

    '   /// <exclude/>
    Private Sub ctlGrid_DefaultLoad() Handles ctlGrid.DefaultLoad
        ' The appended row is the last grid row. It defaults to the active color, today's begin
        ' date, status A, and the current proxy user and domain.
        ctlGrid.Color("Internal$PROB-ACT", HeroApplication.Color("PROB-ACT", True))
        ctlGrid.RePaintRow(ctlGrid.RowCount - 1)
        ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.BegDate, False) = Today
        ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.Status, False) = "A"
        ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.StatusDescription, False) = "Active"
        ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.User, False) = HeroClass.Proxy.User
        ctlGrid(ctlGrid.RowCount - 1, ColumnIndex.Domain, False) = HeroClass.Proxy.Domain
    End Sub

    '   /// <exclude/>
    Private Sub ctlGrid_IsEditable(ByRef blnIsEditable As Boolean) Handles ctlGrid.IsEditable
        blnIsEditable = True
    End Sub

    '   /// <exclude/>
    Private Sub ctlGrid_LookUp(ByVal intRow As Integer, ByVal intCol As Integer, ByVal blnStartEdit As Boolean) Handles ctlGrid.LookUp
        ' Only the Code and Description cells open the problem finder. Its Code, Description and
        ' Type fill the Code, Description and Class cells.
        If intCol = ColumnIndex.Code OrElse intCol = ColumnIndex.Description Then
            Dim objFindProblem As New FindProblem
            CType(objFindProblem, HeroClass._Interface.ILookUp).FirstKeyStroke = blnStartEdit
            If objFindProblem.ShowDialog(Me) = DialogResult.OK Then
                ctlGrid(intRow, ColumnIndex.Code, False) = CType(objFindProblem, HeroClass._Interface.ILookUp).Code
                ctlGrid(intRow, ColumnIndex.Description, False) = CType(objFindProblem, HeroClass._Interface.ILookUp).Description
                ctlGrid(intRow, ColumnIndex._Class, False) = CType(objFindProblem, HeroClass._Interface.ILookUp).Type
            End If
            ' Dispose runs whether or not OK was chosen.
            objFindProblem.Dispose()
            ' This check also runs after a cancelled dialog. When CheckUnique on the Code column
            ' returns False, Description and Class are blanked while Code stays; otherwise PostDE
            ' recolors the row for its new class.
            If Not ctlGrid.CheckUnique(ColumnIndex.Code) Then
                ctlGrid(intRow, ColumnIndex.Description, False) = Nothing
                ctlGrid(intRow, ColumnIndex._Class, False) = Nothing
            Else
                ctlGrid_PostDE(intRow, ColumnIndex.Code, Nothing, Nothing)
            End If
        End If
    End Sub

    '   /// <exclude/>
    Private Sub ctlGrid_OkAppend(ByRef blnOkAppend As Boolean) Handles ctlGrid.OkAppend
        ' Appending requires the last row to pass ValidRow, so a row without a begin date or code
        ' blocks another one.
        blnOkAppend = ValidRow(ctlGrid.RowCount - 1)
    End Sub

    '   /// <exclude/>
    Private Sub ctlGrid_OkDelete(ByRef blnOkDelete As Boolean, ByVal intRow As Integer) Handles ctlGrid.OkDelete
        blnOkDelete = True
    End Sub

    '   /// <exclude/>
    Private Sub ctlGrid_OkEdit(ByRef blnCancel As Boolean, ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.OkEdit
        Dim blnHasError As Boolean = False
        ' Uses the grid's current row rather than intRow. Rows carrying an invoice number refuse
        ' edits to BegDate, Code and Description, because BegDate and Code, together with
        ' InvoiceNo, are what LoadDataSet matches existing problems by. Other columns remain
        ' editable.
        If Len(CStr(ctlGrid(ctlGrid.Row(False), ColumnIndex.InvoiceNo, False))) <> 0 Then
            Select Case intCol
                Case ColumnIndex.BegDate, ColumnIndex.Code, ColumnIndex.Description
                    MsgBox("No editing the Beg Date or Code of a Problem item generated from Invoice # " & CStr(ctlGrid(ctlGrid.Row(False), ColumnIndex.InvoiceNo, False)) & ".", MsgBoxStyle.Exclamation, Me.Name)
                    blnHasError = True
            End Select
        End If
        blnCancel = blnHasError
    End Sub

    '   /// <exclude/>
    Private Sub ctlGrid_PostDE(ByVal intRow As Integer, ByVal intCol As Integer, ByVal objDataSet As DataSet, ByVal objLookUp As HeroClass._Interface.ILookUp) Handles ctlGrid.PostDE
        Select Case intCol
            ' The range EndDate To Code covers EndDate, Status, StatusDescription and Code (1
            ' through 4), the inputs to the color. Class is outside the range, but ctlGrid_LookUp
            ' calls this with Code after setting Class.
            Case ColumnIndex.EndDate To ColumnIndex.Code
                Color(CStr(ctlGrid(intRow, ColumnIndex._Class, False)), CStr(ctlGrid(intRow, ColumnIndex.Status, False)), CDate(ctlGrid(intRow, ColumnIndex.EndDate, False)))
                ctlGrid.RePaintRow(intRow)
        End Select
    End Sub

    '   /// <exclude/>
    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        ' A control named "Problem" in profile mode gets "ProblemProfile1012", so profile and
        ' normal grids use separate keys.
        strRegistryKey = Me.Name & CStr(IIf(Me.Profile, "Profile", "")) & CStr(GridVersion)
    End Sub

    '   /// <exclude/>
    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        ' Setting Nothing makes the setter reload the grid from the parent form's data set.
        IData_DataSet = Nothing
    End Sub

    '   /// <exclude/>
    Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange
        ' Ignores intRow and reads the grid's current row instead.
        tpeNotes.Data = CStr(ctlGrid(ctlGrid.Row(False), ColumnIndex.Notes, False))
    End Sub

    '   /// <exclude/>
    Private Sub tpeNotes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpeNotes.TextChanged
        ' Writes to the current row, so notes typed in the editor land in the Notes cell that
        ' LoadDataSet copies into the problem.
        ctlGrid(ctlGrid.Row(False), ColumnIndex.Notes, False) = tpeNotes.Data
    End Sub

#Region " Grid Column "

    ''' <summary>
    ''' Positions of the grid columns added in ctlGrid_BuildLayout. The range test in ctlGrid_PostDE
    ''' depends on EndDate through Code staying consecutive.
    ''' </summary>
    Private Enum ColumnIndex
        BegDate
        EndDate
        Status
        StatusDescription
        Code
        Description
        _Class
        InvoiceNo
        Confidential
        Notes
        EditDate
        EditTime
        User
        Domain
    End Enum

#End Region

#Region " HERO.IData Interface "

    Private Property IData_DataSet() As DataSet Implements HeroClass._Interface.IData.DataSet
        Get
            ' The getter always returns Nothing; only the setter acts.
            Return Nothing
        End Get
        Set(ByVal Value As DataSet)
            ' Does nothing until Activate has loaded data. Nothing adopts the parent form's data
            ' set and reloads the grid. Any other value is not stored; it discards the current set
            ' and refetches with operation 20.
            If Not IsNothing(mobjDataSet) Then
                If Value Is Nothing Then
                    mobjDataSet = CType(FormData.DataSet, HeroClass.CdsDataSet)
                    ctlGrid.LoadData(RowCount(mobjDataSet))
                Else
                    mobjDataSet = Nothing
                    Activate(20)
                End If
            End If
        End Set
    End Property

    '/// <exclude/>
    Private Sub IData_Clear() Implements HeroClass._Interface.IData.Clear
        ' Clearing mobjDataSet lets the next Activate fetch again.
        mobjDataSet = Nothing
        tpeNotes.Data = Nothing
        ctlGrid.LoadData(0)
    End Sub

    '/// <exclude/>
    Private Sub IData_LoadDataSet(ByVal objDataSet As DataSet) Implements HeroClass._Interface.IData.LoadDataSet
        ' The parent asks this view to write its grid into objDataSet. This is skipped when the
        ' view was never activated or the set has no patient. False means descriptions are not
        ' copied.
        If Not IsNothing(mobjDataSet) Then
            Dim objCdsDataSet As HeroClass.CdsDataSet = CType(objDataSet, HeroClass.CdsDataSet)
            If objCdsDataSet.Patients.Count <> 0 Then
                LoadDataSet(objCdsDataSet, False)
            End If
        End If
    End Sub

#End Region

#Region " HERO.IProfile Interface "

    '/// <exclude/>
    Private ReadOnly Property IProfile_Profile(ByVal intViewIndex As Integer) As HeroClass._Interface.IProfile Implements HeroClass._Interface.IProfile.Profile
        Get
            ' Returns Nothing for every view index.
            Return Nothing
        End Get
    End Property

    '   /// <exclude/>
    Private Sub IProfile_LoadDataSet(ByVal objDataSet As DataSet, ByVal blnClear As Boolean) Implements HeroClass._Interface.IProfile.LoadDataSet
        ' Adds an empty patient when none exists, because LoadDataSet reads Patients(0). After
        ' merging with descriptions included, blnClear True empties this view through IData_Clear.
        If Not IsNothing(mobjDataSet) Then
            Dim objCdsDataSet As HeroClass.CdsDataSet = CType(objDataSet, HeroClass.CdsDataSet)
            If objCdsDataSet.Patients.Count = 0 Then
                Dim objPatient As HeroClass.CdsDataSet.Patient = objCdsDataSet.Patients.NewPatient()
                objCdsDataSet.Patients.AddPatient(objPatient)
            End If
            LoadDataSet(objCdsDataSet, True)
            If blnClear Then IData_Clear()
        End If
    End Sub

#End Region

End Class
