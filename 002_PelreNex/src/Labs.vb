' A window that lists lab results for one provider in a grid and shows the selected result as a
' fixed-width text report with editable notes. Changes to the filters (status, type, date range)
' or the provider start objTimer. Its tick builds a query with Datas, reads the labs into
' mobjDataSet, fills the grid, builds a request for the selected row, and starts objReportTimer.
' That timer asks for the report asynchronously. The callback keeps it only if ReadMatch ties it
' to the current request, then re-renders through the DataSet setter and LabReport. Notes go back
' through WriteLab. Grid row r always maps to Labs(Count - r - 1).
Option Explicit On 

Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Xml

Imports C1.Win.C1FlexGrid

Imports Microsoft.Win32

Imports HeroClass
Imports HeroClass.Utility
Imports HeroControl

Public Class Labs
    Inherits Form
    Implements _Interface.INotify, _Interface.IRecord

    ' local data
    Private mobjDataSet As LabsDataSet
    ''' <summary>
    ''' Provider whose labs are listed; Datas takes its role identifier, and a Nothing value stops
    ''' both querying and printing.
    ''' </summary>
    Private mobjProviderDataSet As ProviderDataSet
    ''' <summary>
    ''' Request for the selected row's report, built by the LabsDataSet property; ReadMatch compares
    ''' every returned report against it.
    ''' </summary>
    Private mobjInDataSet As LabsDataSet
    ''' <summary>
    ''' Report last accepted for the selected row; the DataSet setter renders it, and an empty
    ''' LabDataSet means no report is shown.
    ''' </summary>
    Private mobjRetDataSet As LabDataSet

    ''' <summary>
    ''' Form caption as designed, captured on load so DataLoad can append the lab count to it
    ''' without stacking counts.
    ''' </summary>
    Private mstrCaption As String
    ''' <summary>
    ''' Set once closing starts so that tpeNotes_LostFocus, which fires while the form tears down,
    ''' does not write the notes a second time.
    ''' </summary>
    Private mblnClosing As Boolean
    ''' <summary>
    ''' Notes as last rendered from the report; tpeNotes_LostFocus compares the editor against this
    ''' to decide whether anything needs saving.
    ''' </summary>
    Private mstrNotes As String
    ''' <summary>
    ''' Rendered report text; txt_TextChanged restores the text box to this value, so the box cannot
    ''' drift from the report.
    ''' </summary>
    Private mstrText As String

    ''' <summary>
    ''' When the returned count reaches this, the caption shows "+" and cmdMore is enabled to page
    ''' further back by end date.
    ''' </summary>
    Private Const MaxLabCount = 500
    ''' <summary>
    ''' Right margin kept between the provider label and the form edge on resize.
    ''' </summary>
    Private Const InsetLabel = 6
    ''' <summary>
    ''' Status combo index selected on reset; while it is selected, the button reads Set Read and
    ''' WriteLab flips the review code accordingly.
    ''' </summary>
    Private Const DefaultIndexStatus = 0
    Private Const DefaultIndexType = 1
    ''' <summary>
    ''' Appended to the form name to make the grid's layout key, so a change here starts from a
    ''' fresh saved layout.
    ''' </summary>
    Private Const GridVersion = 1004
    Private Const GroupResultIndent = 4

    Private Const LabReviewSetRead = "&Set Read"
    Private Const LabReviewSetUnread = "&Set Unread"

    ''' <summary>
    ''' Marker text that, when found in a lab's notes, enables cmdPatient so the lab can be linked
    ''' to a patient by hand.
    ''' </summary>
    Private Const PatientNotFound = "PATIENT NOT FOUND AT FMS"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Grid column positions; the order must match the columns added in ctlGrid_BuildLayout, since
    ''' the cells are written by these indexes.
    ''' </summary>
    Private Enum ColumnIndex
        LabDate
        RequistionNo
        LabLocation
        Abnormal
        Edited
        Final
        LastName
        FirstName
    End Enum


    ''' <summary>
    ''' Builds the lab-list query as one Lab row with one child each for site number, role id, date
    ''' range, review status and type. Constraints are off so the rows can be linked before their
    ''' columns are filled. strModify picks the read mode, and an empty string falls back to
    ''' "ByRoleStatusAndType". The returned set is handed to the Utility read calls by the callers.
    ''' </summary>
    Public Shared Function Datas( _
        ByVal objProviderDataSet As ProviderDataSet, _
        ByVal strStatus As String, _
        ByVal strType As String, _
        ByVal dtmBegDate As Date, _
        ByVal dtmEndDate As Date, _
        ByVal strModify As String _
        ) As DataSet

        Dim objDataSet As New LabsDataSet
        objDataSet.EnforceConstraints = False

        ' labs
        Dim objLab As LabsDataSet.Lab = objDataSet.Labs.NewLab
        objDataSet.Labs.AddLab(objLab)
        objLab.ModifyRead = IIf(Len(strModify) <> 0, strModify, "ByRoleStatusAndType")

        ' site no
        Dim objSiteNo As LabsDataSet.SiteNo = objDataSet.SiteNos.NewSiteNo
        objSiteNo.SetParentRow(objLab)
        objDataSet.SiteNos.AddSiteNo(objSiteNo)
        ' The site number comes from the machine-wide registry value "SiteNo" under the
        ' application key.
        Using objKey As RegistryKey = RegistryKeyLocalMachine
            objSiteNo._NameSpace = CStr(objKey.GetValue("SiteNo"))
        End Using

        ' role id
        Dim dtrRelation As DataRelation
        ' The first child relation of Roles is taken to lead to the RoleID rows. Every role and
        ' role id is visited, and the last identifier seen wins. With no role ids, strObjectID
        ' stays Nothing.
        dtrRelation = objProviderDataSet.Roles.ChildRelations(0)

        Dim strObjectID As String
        For Each objProviderDataSetRole As ProviderDataSet.Role In objProviderDataSet.Roles
            For Each objProviderDataSetRoleID As ProviderDataSet.RoleID In objProviderDataSetRole.GetChildRows(dtrRelation)
                strObjectID = objProviderDataSetRoleID.Identifier
            Next
        Next
        Dim objRoleID As LabsDataSet.RoleID = objDataSet.RoleIDs.NewRoleID
        objRoleID.SetParentRow(objLab)
        objDataSet.RoleIDs.AddRoleID(objRoleID)
        objRoleID.Identifier = strObjectID

        ' date range
        Dim objDateRange As LabsDataSet.DateRange = objDataSet.DateRanges.NewDateRange
        objDateRange.SetParentRow(objLab)
        objDataSet.DateRanges.AddDateRange(objDateRange)
        objDateRange.BegDate = dtmBegDate
        objDateRange.EndDate = dtmEndDate

        ' review
        Dim objReview As LabsDataSet.Review = objDataSet.Reviews.NewReview
        objReview.SetParentRow(objLab)
        objDataSet.Reviews.AddReview(objReview)
        objReview.Code = strStatus

        ' type
        Dim objType As LabsDataSet.Type = objDataSet.Types.NewType
        objType.SetParentRow(objLab)
        objDataSet.Types.AddType(objType)
        objType.Code = strType

        Return objDataSet

    End Function

    ''' <summary>
    ''' Renders a LabDataSet as fixed-width text into strText and returns notes through strNotes.
    ''' With several labs, strNotes ends up holding the last lab's notes. Columns: date 11, result
    ''' 25, value 13, units 12, reference range 26, abnormal flag 5, status 13, then location. These
    ''' add up to 105 before "Loc.", so the header line is 109 characters long.
    ''' </summary>
    Public Shared Sub LabReport( _
        ByVal objDataSet As LabDataSet, _
        ByRef strNotes As String, _
        ByRef strText As String _
        )
        strText = "Date       Result                          Value Units       Ref. Range                Ab.  Status       Loc."
        ' The header width (109) sets the length of the "=" underline and is the width used to
        ' centre group headings.
        Dim intIndent As Integer = Len(strText)
        strText &= vbCrLf & "".PadRight(intIndent, "="c) & vbCrLf

        ' labjoins
        Dim dtrLabItems As DataRelation = objDataSet.Labs.ChildRelations(4)
        Dim dtrGroups As DataRelation = objDataSet.LabItems.ChildRelations(0)
        Dim dtrTestType As DataRelation = objDataSet.LabItems.ChildRelations(1)
        Dim dtrResultType As DataRelation = objDataSet.LabItems.ChildRelations(2)
        Dim dtrAbnormalFlags As DataRelation = objDataSet.LabItems.ChildRelations(3)
        Dim dtrStatus As DataRelation = objDataSet.LabItems.ChildRelations(4)
        Dim dtrLocations As DataRelation = objDataSet.LabItems.ChildRelations(5)
        Dim strGroup As String
        Dim strTestType As String
        Dim strResultType As String
        Dim strAbnormal As String
        Dim strStatus As String

        ' labs
        Dim strLastTestType As String
        For Each objLab As LabDataSet.Lab In objDataSet.Labs
            strLastTestType = ""
            strNotes = objLab.Notes

            ' replace labitem
            For Each objLabItem As LabDataSet.LabItem In objLab.GetChildRows(dtrLabItems)
                For Each objGroup As LabDataSet.Group In objLabItem.GetChildRows(dtrGroups)
                    ' A group heading is written only when the description changes. strGroup is
                    ' not reset between labs, so two adjacent items in the same group share one
                    ' heading. The heading is centred: "CHEMISTRY" (9 characters) gets (109 - 9) /
                    ' 2 = 50 leading spaces.
                    If strGroup <> objGroup.Description Then
                        strGroup = objGroup.Description
                        strText &= vbCrLf & "".PadRight(CInt((intIndent - Len(strGroup)) / 2)) & strGroup & vbCrLf & vbCrLf
                    End If
                Next
                ' An item with no result-type row carries no result columns. The line break
                ' written for the previous item is removed, and 105 spaces (35 + 70, the width up
                ' to Loc.) are added before the location code.
                If objLabItem.GetChildRows(dtrResultType).GetUpperBound(0) < 0 Then
                    strText = Mid(strText, 1, Len(strText) - Len(vbCrLf))
                    strText &= "".PadRight(35 + 70)
                Else
                    strTestType = ""
                    For Each objTestType As LabDataSet.TestType In objLabItem.GetChildRows(dtrTestType)
                        strTestType = objTestType.Description
                    Next
                    strResultType = ""
                    For Each objResultType As LabDataSet.ResultType In objLabItem.GetChildRows(dtrResultType)
                        strResultType = objResultType.Description
                    Next
                    ' When the item has its own test type and it differs from the result name, the
                    ' date and test type go on a heading line, written once per run of the same
                    ' test type. The result is then indented 15 and padded to 21 characters. 15 +
                    ' 21 = 36, which equals the 11 + 25 of the plain layout, so Value stays
                    ' aligned.
                    If Len(Trim(strTestType)) <> 0 And Not (Trim(strTestType) = Trim(strResultType)) Then
                        If Trim(strLastTestType) <> Trim(strTestType) Then
                            strLastTestType = strTestType
                            strText &= CStr(objLabItem.ResultDate).PadRight(11)
                            strText &= Mid(strTestType, 1, 24) & vbCrLf
                        End If
                        strText &= "".PadRight(15)
                        strText &= Mid(strResultType, 1, 24).PadRight(21)
                    Else
                        strText &= CStr(objLabItem.ResultDate).PadRight(11)
                        strText &= Mid(strResultType, 1, 24).PadRight(25)
                    End If
                    ' The value is cut to 12 characters, right-aligned in 12, and followed by one
                    ' space, so numbers line up on their last digit.
                    strText &= Mid(objLabItem.ResultValue, 1, 12).PadLeft(12).PadRight(13)
                    strText &= Mid(objLabItem.Units, 1, 11).PadRight(12)
                    strText &= Mid(objLabItem.ReferenceRange, 1, 25).PadRight(26)
                    strAbnormal = ""
                    ' Where several flags, statuses or locations exist, the last child row wins
                    ' for flags and statuses, while every location code is appended.
                    For Each objAbnormalFlag As LabDataSet.AbnormalFlag In objLabItem.GetChildRows(dtrAbnormalFlags)
                        strAbnormal = objAbnormalFlag.Code
                    Next
                    strText &= Mid(strAbnormal, 1, 4).PadRight(5)
                    strStatus = ""
                    For Each objStatus As LabDataSet.Status In objLabItem.GetChildRows(dtrStatus)
                        strStatus = objStatus.Description.PadRight(13)
                    Next
                    strText &= Mid(strStatus, 1, 12).PadRight(13)
                End If
                For Each objTestLocation As LabDataSet.TestLocation In objLabItem.GetChildRows(dtrLocations)
                    strText &= objTestLocation.Code
                Next
                If Len(objLabItem.Notes) <> 0 Then strText &= vbCrLf & objLabItem.Notes
                strText &= vbCrLf
            Next

            ' One blank line separates the result rows from the referring and copy-to lines, and
            ' only when at least one of them is present.
            If Len(objLab.Referring) <> 0 Or Len(objLab.Consulting) <> 0 Then strText &= vbCrLf
            If Len(objLab.Referring) <> 0 Then strText &= "Refer: " & objLab.Referring & vbCrLf
            If Len(objLab.Consulting) <> 0 Then strText &= "Copy:  " & objLab.Consulting & vbCrLf
        Next


    End Sub

    ''' <summary>
    ''' Builds the report request for the selected grid row: one Lab carrying its requisition number
    ''' and date, and one LabNo copied from the lab's LabNo children (the last one wins). With no
    ''' data, or a row past the end, no Return runs and the property yields Nothing.
    ''' </summary>
    Private ReadOnly Property LabsDataSet() As DataSet
        Get
            If (Not mobjDataSet Is Nothing) AndAlso ctlGrid.Row(False) < mobjDataSet.Labs.Count Then
                Dim objDataSet As New LabsDataSet
                objDataSet.EnforceConstraints = False

                ' lab
                Dim objNewLab As LabsDataSet.Lab = objDataSet.Labs.NewLab
                objDataSet.Labs.AddLab(objNewLab)

                ' labno
                Dim objNewLabNo As LabsDataSet.LabNo = objDataSet.LabNos.NewLabNo
                objNewLabNo.SetParentRow(objNewLab)
                objDataSet.LabNos.AddLabNo(objNewLabNo)

                ' selected lab
                Dim objLab As LabsDataSet.Lab = mobjDataSet.Labs(mobjDataSet.Labs.Count - ctlGrid.Row(False) - 1)
                objNewLab.RequistionNo = objLab.RequistionNo
                objNewLab.LabDate = objLab.LabDate

                ' labno
                Dim dtrLabNos As DataRelation = mobjDataSet.Labs.ChildRelations(0)
                For Each objLabNo As LabsDataSet.LabNo In objLab.GetChildRows(dtrLabNos)
                    objNewLabNo.Identifier = objLabNo.Identifier
                Next

                Return objDataSet
            End If
        End Get
    End Property

    Private Property Notes() As String
        Get
            ' The Integer Count acts as a Boolean here, so an empty request is skipped. When the
            ' shown report does not match the request, it is fetched synchronously before the
            ' notes are returned. The DataSet setter then writes the fetched notes into the
            ' editor, so callers always get the selected lab's notes.
            If Not mobjInDataSet Is Nothing AndAlso mobjInDataSet.Labs.Count AndAlso Not ReadMatch(mobjInDataSet, mobjRetDataSet) Then
                HeroApplication.WaitCursor(True)
                mobjRetDataSet = DirectCast( _
                    Utility.ReadExecute(False, HeroClass.Utility.FileNotifyTypes.Labs, mobjInDataSet, _
                    HeroClass.Utility.NotifyTypes.Write, HeroClass.Utility.NotifyTypes.Read, Me.Parent.Text, "" _
                    ), _
                    LabDataSet)
                HeroApplication.WaitCursor(False)
                DataSet = Nothing
            End If
            Return tpeNotes.Data
        End Get
        Set(ByVal Value As String)
            tpeNotes.Data = Value

        End Set
    End Property

    ''' <summary>
    ''' Builds a patient lookup for the selected lab: one patient whose id is typed "LocalGuid" and
    ''' tied to this site. The identifier is filled only when the lab has a LocalGuid patient id,
    ''' and otherwise stays empty. mobjDataSet must be loaded and the grid row in range before this
    ''' is read.
    ''' </summary>
    Private ReadOnly Property PatientsDataSet() As DataSet
        Get
            Dim objDataSet As New PatientsDataSet
            objDataSet.EnforceConstraints = False

            ' patients
            Dim objPatient As PatientsDataSet.Patient = objDataSet.Patients.NewPatient
            objDataSet.Patients.AddPatient(objPatient)

            ' patientID
            Dim objPatientID As PatientsDataSet.PatientID = objDataSet.PatientIDs.NewPatientID
            objPatientID.SetParentRow(objPatient)
            objDataSet.PatientIDs.AddPatientID(objPatientID)
            objPatientID.Identifier = ""

            ' patientIDType
            Dim objPatientIDType As PatientsDataSet.PatientIDType = objDataSet.PatientIDTypes.NewPatientIDType
            objPatientIDType.SetParentRow(objPatientID)
            objDataSet.PatientIDTypes.AddPatientIDType(objPatientIDType)
            objPatientIDType.Code = "LocalGuid"

            ' patientIDSite
            Dim objPatientIDSite As PatientsDataSet.PatientIDSite = objDataSet.PatientIDSites.NewPatientIDSite
            objPatientIDSite.SetParentRow(objPatientID)
            objDataSet.PatientIDSites.AddPatientIDSite(objPatientIDSite)
            Using objKey As RegistryKey = RegistryKeyLocalMachine
                objPatientIDSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
            End Using
            objPatientIDSite.Universe = "SITENO"

            ' patient of the selected lab
            Dim dtrPatientIDs As DataRelation = mobjDataSet.Labs.ChildRelations(3)
            Dim dtrPatientIDTypes As DataRelation = mobjDataSet.PatientIDs.ChildRelations(0)
            For Each objLabsPatientID As LabsDataSet.PatientID In mobjDataSet.Labs(mobjDataSet.Labs.Count - ctlGrid.Row(False) - 1).GetChildRows(dtrPatientIDs)
                For Each objLabsElement As LabsDataSet.PatientIDType In objLabsPatientID.GetChildRows(dtrPatientIDTypes)
                    If objLabsElement.Code = "LocalGuid" Then
                        objPatientID.Identifier = objLabsPatientID.Identifier
                    End If
                Next
            Next

            Return objDataSet
        End Get
    End Property

    Private ReadOnly Property RegistryKey() As RegistryKey
        Get
            ' Per-user layout key for this form, created if absent. Callers wrap it in Using so
            ' the handle is closed.
            Return Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\FormLayout\" & HeroClass.Proxy.User & "\" & Name)
        End Get
    End Property

    Private Shared ReadOnly Property RegistryKeyLocalMachine() As RegistryKey
        Get
            ' Machine-wide application key, opened read-only; it is read only for "SiteNo".
            Return Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

    Private Sub AdjustReport()
        ' The report fills whatever height of the notes panel lies below the notes splitter; this
        ' is recalculated after every resize or splitter move.
        txtReport.Top = splNotes.Top + splNotes.Height
        txtReport.Height = pnlNotes.Height - txtReport.Top
    End Sub

    Private Sub DataLoad()
        Dim intCount As Integer
        If Not mobjDataSet Is Nothing Then intCount = mobjDataSet.Labs.Count
        ctlGrid.LoadData(intCount)
        ' Caption examples: 37 labs gives "caption (37)", 500 gives "caption (500+)", and 0 leaves
        ' the bare caption.
        Me.Text = mstrCaption & IIf(intCount <> 0, " (" & intCount & IIf(intCount < MaxLabCount, ")", "+)"), "")
        cmdMore.Enabled = (intCount >= MaxLabCount)
    End Sub

    ''' <summary>
    ''' The assigned value is ignored. Setting the property re-renders mobjRetDataSet, with notes
    ''' and text cleared first so that no report shows nothing. mstrNotes is kept as the baseline
    ''' for change detection, and cmdPatient is enabled only when the notes contain PatientNotFound.
    ''' </summary>
    Private WriteOnly Property DataSet() As DataSet
        Set(ByVal Value As DataSet)
            mstrNotes = ""
            mstrText = ""
            If Not mobjRetDataSet Is Nothing AndAlso mobjRetDataSet.Labs.Count Then
                LabReport(mobjRetDataSet, mstrNotes, mstrText)
            End If
            cmdPatient.Enabled = InStr(mstrNotes, PatientNotFound) > 0
            Notes = mstrNotes
            txtReport.Text = mstrText
            txtReport.SelectionLength = 0
        End Set
    End Property

    ''' <summary>
    ''' Label text is "Last, First" from the last name row, followed by " - id" for each role id.
    ''' With no provider, the label is empty.
    ''' </summary>
    Private Sub DisplayProvider()
        Dim strProvider As String
        If Not mobjProviderDataSet Is Nothing Then
            For Each objProviderDataSetName As ProviderDataSet.Name In mobjProviderDataSet.Names
                With objProviderDataSetName
                    strProvider = .LastName & ", " & .FirstName
                End With
            Next
            For Each objProviderDataSetRoleID As ProviderDataSet.RoleID In mobjProviderDataSet.RoleIDs
                With objProviderDataSetRoleID
                    strProvider &= " - " & .Identifier
                End With
            Next
        End If
        lblProvider.Text = strProvider
    End Sub


    ''' <summary>
    ''' Sends one update for the selected lab: the current notes (reading Notes can first trigger a
    ''' synchronous fetch) and a review code. The code is set under the site number from the
    ''' registry. blnDoRead True flips the read state, and False keeps the current one.
    ''' </summary>
    Private Sub WriteLab(ByVal blnDoRead As Boolean)

        ' requisition no
        Dim strRequisitionNo As String
        Dim dtrLabNos As DataRelation = mobjDataSet.Labs.ChildRelations(0)
        For Each objLabsLabNo As LabsDataSet.LabNo In mobjDataSet.Labs(mobjDataSet.Labs.Count - ctlGrid.Row(False) - 1).GetChildRows(dtrLabNos)
            strRequisitionNo = objLabsLabNo.Identifier
        Next

        ' labs
        Dim objWriteDataSet As New LabDataSet
        objWriteDataSet.EnforceConstraints = False

        ' lab
        Dim objLab As LabDataSet.Lab = objWriteDataSet.Labs.NewLab
        objWriteDataSet.Labs.AddLab(objLab)
        objLab.Notes = Notes

        ' labNo
        Dim objLabNo As LabDataSet.LabNo = objWriteDataSet.LabNos.NewLabNo
        objLabNo.SetParentRow(objLab)
        objWriteDataSet.LabNos.AddLabNo(objLabNo)
        objLabNo.Identifier = strRequisitionNo

        ' site
        Dim objSite As LabDataSet.Site = objWriteDataSet.Sites.NewSite
        objSite.SetParentRow(objLabNo)
        objWriteDataSet.Sites.AddSite(objSite)
        Using objKey As RegistryKey = RegistryKeyLocalMachine
            objSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
        End Using
        objSite.Universe = "SITENO"

        ' review
        Dim objReview As LabDataSet.Review = objWriteDataSet.Reviews.NewReview
        objReview.SetParentRow(objLab)
        objWriteDataSet.Reviews.AddReview(objReview)
        ' Not binds before Xor, and the comparison before Not. With index 0: a flip gives False
        ' Xor True, so "Read"; a keep gives True Xor True, so "Unread". With any other index: a
        ' flip gives "Unread" and a keep gives "Read".
        objReview.Code = IIf(Not blnDoRead Xor cboStatus.SelectedIndex = 0, "Read", "Unread")
        objReview.CodeTable = "REVIEW"

        HeroApplication.WaitCursor(True)
        ' Lets the wait cursor paint before the synchronous write blocks the UI thread.
        Application.DoEvents()
        Utility.WriteExecute(HeroClass.Utility.NotifyTypes.Write, objWriteDataSet, Me, Nothing, DirectCast(objWriteDataSet, DataSet), False, Nothing, OperationEnum.Update, False, 0, Nothing, False)
        HeroApplication.WaitCursor(False)
    End Sub

    Private Sub ProxyCallBack(ByVal objAsyncResult As System.IAsyncResult)
        ' The proxy completes on a worker thread; Invoke runs the handler on the form's thread,
        ' because it touches controls.
        Invoke(New ProxyInvoke(AddressOf objProxyInvoke), New Object() {objAsyncResult})
    End Sub

    Private Sub objProxyInvoke(ByVal objAsyncResult As System.IAsyncResult)
        ' The lab list is rebuilt from the asynchronous reply. On failure a message is shown and
        ' the grid is still reloaded from whatever was read, so it never keeps rows that no longer
        ' match mobjDataSet.
        mobjDataSet = Nothing
        Try
            mobjDataSet = New LabsDataSet
            mobjDataSet.EnforceConstraints = False
            mobjDataSet.ReadXml(New XmlNodeReader(CType(objAsyncResult.AsyncState, HeroClass.Proxy).EndExecute(objAsyncResult).Data))
            Dim objDataProcess As New DataProcess
            objDataProcess.UnClean(DirectCast(mobjDataSet, DataSet), False)
        Catch objException As Exception
            MsgBox(objException.Message, MsgBoxStyle.Critical, Me.Text)
        End Try
        DataLoad()
        ' After the reload, the request is rebuilt for whatever row is now selected, and the
        ' report is fetched again.
        mobjInDataSet = DirectCast(LabsDataSet, LabsDataSet)
        objReportTimer.Start()
    End Sub

    Private Sub ProxyReportCallBack(ByVal objAsyncResult As System.IAsyncResult)
        Invoke(New ProxyInvoke(AddressOf objProxyReportInvoke), New Object() {objAsyncResult})
    End Sub

    Private Sub objProxyReportInvoke(ByVal objAsyncResult As System.IAsyncResult)
        Try
            Dim objDataSet As New LabDataSet
            objDataSet.EnforceConstraints = False
            objDataSet.ReadXml(New XmlNodeReader(CType(objAsyncResult.AsyncState, HeroClass.Proxy).EndExecute(objAsyncResult).Data))
            Dim objDataProcess As New DataProcess
            objDataProcess.UnClean(objDataSet, False)
            ' A reply for a row that is no longer selected fails ReadMatch and is dropped, so a
            ' slow reply cannot overwrite the current report.
            If ReadMatch(mobjInDataSet, objDataSet) Then
                mobjRetDataSet = objDataSet
                DataSet = Nothing
            End If
        Catch objException As Exception
            MsgBox(objException.Message, MsgBoxStyle.Critical, Me.Text)
        End Try
    End Sub

    ''' <summary>
    ''' Compares the LabNo identifiers of the request and the returned report. False when either
    ''' set is Nothing. Each requested LabNo must be among the report's LabNos.
    ''' </summary>
    Private Function ReadMatch( _
        ByVal objInDataSet As LabsDataSet, _
        ByVal objRetDataSet As LabDataSet _
        ) As Boolean

        If Not objInDataSet Is Nothing And Not (objRetDataSet Is Nothing) Then
            For Each objWhereLabsLabNo As LabsDataSet.LabNo In objInDataSet.LabNos
                ' Reset for each requested id. The first id with no match in the report ends the
                ' check with False, and a request with no LabNo rows also returns False.
                ReadMatch = False
                For Each objSelectLabNo As LabDataSet.LabNo In objRetDataSet.LabNos
                    If objWhereLabsLabNo.Identifier = objSelectLabNo.Identifier Then
                        ReadMatch = True
                        Exit For
                    End If
                Next
                If Not ReadMatch Then Exit Function
            Next
        End If
    End Function

    Private Sub Lab_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' The notes are flushed before mblnClosing is set, because tpeNotes_LostFocus does nothing
        ' once the flag is on.
        tpeNotes_LostFocus(Me, Nothing)
        mblnClosing = True

    End Sub

    Private Sub Lab_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        HeroApplication.CloseForm(Me)

    End Sub

    Private Sub Lab_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mstrCaption = Me.Text
        ' The report timer fires 250 ms after being started; row changes and reloads only start
        ' it, and the report is requested on its tick.
        objReportTimer.Interval = 250

        ' Sharing the reset path sets the provider, filters and layout, and starts the first
        ' query.
        IRecord_Undo()

    End Sub

    Private Sub Lab_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        lblProvider.Width = Me.ClientSize.Width - lblProvider.Left - InsetLabel
        ctlGrid.Width = Me.ClientSize.Width
        txtReport.Width = Me.ClientSize.Width
        AdjustReport()
        ' The application is told about the resize only when the form is an MDI child.
        If Not Me.MdiParent Is Nothing Then HeroApplication.ResizeForm(Me)

    End Sub

    Private Sub cmdMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMore.Click
        ' The next query ends at the date of the first row of the returned set. Changing the date
        ' also fires ValueChanged, which starts the same timer.
        dtpEndDate.Value = mobjDataSet.Labs(0).LabDate
        objTimer.Start()

    End Sub

    ''' <summary>
    ''' After a patient is chosen, one narrative update is built for the selected lab. It adds a
    ''' link to each LocalGuid patient chosen, adds deleted entries for the lab's current LocalGuid
    ''' patient, and carries the notes, lab number, site and an unchanged review code. The update is
    ''' written synchronously, then the list is re-queried asynchronously. The dialog is disposed
    ''' whatever the result.
    ''' </summary>
    Private Sub cmdPatient_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPatient.Click

        ' find
        If Not mobjDataSet Is Nothing AndAlso ctlGrid.Row(False) < mobjDataSet.Labs.Count Then
            Dim objFindPatient As New FindPatient
            If objFindPatient.ShowDialog(Me) = DialogResult.OK Then

                ' narrative
                Dim objDataSetNarrative As New LabDataSet
                objDataSetNarrative.EnforceConstraints = False

                ' lab
                Dim objLab As LabDataSet.Lab = objDataSetNarrative.Labs.NewLab
                objDataSetNarrative.Labs.AddLab(objLab)
                objLab.Notes = Notes

                ' patients 
                ' throughout the system a foreign identifer in a Patient is represented by a missing patientid
                ' if the patientid exists then the identifier is local
                ' if the patientid is missing but the column identifier is populated then the identifier is foreign
                Dim objPatientsDataSet As PatientsDataSet = DirectCast(DirectCast(objFindPatient, _Interface.IData).DataSet, PatientsDataSet)
                If Not objPatientsDataSet Is Nothing Then
                    Dim dtrPatientID As DataRelation = objPatientsDataSet.PatientIDs.ChildRelations(0)
                    For Each objPatientsPatientID As PatientsDataSet.PatientID In objPatientsDataSet.PatientIDs
                        For Each objPatientsElement As PatientsDataSet.PatientIDType In objPatientsPatientID.GetChildRows(dtrPatientID)
                            If objPatientsElement.Code = "LocalGuid" Then
                                Dim objPatient As LabDataSet.Patient = objDataSetNarrative.Patients.NewPatient
                                objPatient.SetParentRow(objLab)
                                objDataSetNarrative.Patients.AddPatient(objPatient)

                                Dim objPatientID As LabDataSet.PatientID = objDataSetNarrative.PatientIDs.NewPatientID
                                objPatientID.SetParentRow(objPatient)
                                objDataSetNarrative.PatientIDs.AddPatientID(objPatientID)
                                objPatientID.Identifier = objPatientsPatientID.Identifier

                                Dim objPatientAssignor As LabDataSet.PatientAssignor = objDataSetNarrative.PatientAssignors.NewPatientAssignor
                                objPatientAssignor.SetParentRow(objPatientID)
                                objDataSetNarrative.PatientAssignors.AddPatientAssignor(objPatientAssignor)
                                objPatientAssignor.Universe = "GUID"

                                Dim objPatientSite As LabDataSet.PatientSite = objDataSetNarrative.PatientSites.NewPatientSite
                                objPatientSite.SetParentRow(objPatientID)
                                objDataSetNarrative.PatientSites.AddPatientSite(objPatientSite)
                                Using objKey As RegistryKey = RegistryKeyLocalMachine
                                    objPatientSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
                                End Using
                                objPatientSite.Universe = "SITENO"
                            End If
                        Next
                    Next
                End If

                ' patients delete all existing patients
                Dim objDataSet As PatientsDataSet = DirectCast(PatientsDataSet, PatientsDataSet)
                Dim dtrExistingPatientID As DataRelation = objDataSet.PatientIDs.ChildRelations(0)
                For Each objExistingPatientID As PatientsDataSet.PatientID In objDataSet.PatientIDs
                    For Each objExistingElement As PatientsDataSet.PatientIDType In objExistingPatientID.GetChildRows(dtrExistingPatientID)
                        If objExistingElement.Code = "LocalGuid" AndAlso Len(objExistingPatientID.Identifier) <> 0 Then
                            Dim objDeletedPatient As LabDataSet.Patient = objDataSetNarrative.Patients.NewPatient
                            objDeletedPatient.SetParentRow(objLab)
                            objDataSetNarrative.Patients.AddPatient(objDeletedPatient)
                            objDeletedPatient.Deleted = True

                            Dim objDeletedPatientID As LabDataSet.PatientID = objDataSetNarrative.PatientIDs.NewPatientID
                            objDeletedPatientID.SetParentRow(objDeletedPatient)
                            objDataSetNarrative.PatientIDs.AddPatientID(objDeletedPatientID)
                            objDeletedPatientID.Identifier = objExistingPatientID.Identifier

                            Dim objDeletedAssignor As LabDataSet.PatientAssignor = objDataSetNarrative.PatientAssignors.NewPatientAssignor
                            objDeletedAssignor.SetParentRow(objDeletedPatientID)
                            objDataSetNarrative.PatientAssignors.AddPatientAssignor(objDeletedAssignor)
                            objDeletedAssignor.Universe = "GUID"

                            Dim objDeletedSite As LabDataSet.PatientSite = objDataSetNarrative.PatientSites.NewPatientSite
                            objDeletedSite.SetParentRow(objDeletedPatientID)
                            objDataSetNarrative.PatientSites.AddPatientSite(objDeletedSite)
                            Using objKey As RegistryKey = RegistryKeyLocalMachine
                                objDeletedSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
                            End Using
                            objDeletedSite.Universe = "SITENO"
                        End If
                    Next
                Next

                ' labno
                Dim objLabNo As LabDataSet.LabNo = objDataSetNarrative.LabNos.NewLabNo
                objLabNo.SetParentRow(objLab)
                objDataSetNarrative.LabNos.AddLabNo(objLabNo)
                Dim objLabsLab As LabsDataSet.Lab = mobjDataSet.Labs(mobjDataSet.Labs.Count - ctlGrid.Row(False) - 1)
                objLab.RequistionNo = objLabsLab.RequistionNo
                objLab.LabDate = objLabsLab.LabDate
                Dim dtrLabNos As DataRelation = mobjDataSet.Labs.ChildRelations(0)
                For Each objLabsLabNo As LabsDataSet.LabNo In objLabsLab.GetChildRows(dtrLabNos)
                    objLabNo.Identifier = objLabsLabNo.Identifier
                Next

                'Site to identifier 
                Dim objSite As LabDataSet.Site = objDataSetNarrative.Sites.NewSite
                objSite.SetParentRow(objLabNo)
                objDataSetNarrative.Sites.AddSite(objSite)
                Using objKey As RegistryKey = RegistryKeyLocalMachine
                    objSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
                End Using
                objSite.Universe = "SITENO"

                ' review
                Dim objReview As LabDataSet.Review = objDataSetNarrative.Reviews.NewReview
                objReview.SetParentRow(objLab)
                objDataSetNarrative.Reviews.AddReview(objReview)
                ' Keeps the present state: the status at index 0 is written as "Unread", and any
                ' other as "Read".
                objReview.Code = IIf(cboStatus.SelectedIndex = 0, "Unread", "Read")
                objReview.CodeTable = "REVIEW"

                HeroApplication.WaitCursor(True)
                Application.DoEvents()
                Utility.WriteExecute(HeroClass.Utility.NotifyTypes.Write, objDataSetNarrative, Me, Nothing, DirectCast(objDataSetNarrative, DataSet), False, Nothing, OperationEnum.Update, False, 0, Nothing, False)
                HeroApplication.WaitCursor(False)

                Utility.ReadAsyncExecute( _
                    AddressOf ProxyCallBack, _
                    HeroClass.Utility.FileNotifyTypes.Labs, _
                    Datas(mobjProviderDataSet, cboStatus.Text, cboType.Text, dtpBegDate.Value, dtpEndDate.Value, ""), _
                    HeroClass.Utility.FileNotifyTypes.Labs, _
                    HeroClass.Utility.NotifyTypes.Read, _
                    Me.Text _
                    )

            End If
            objFindPatient.Dispose()
        End If

    End Sub

    Private Sub cmdProvider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProvider.Click
        Dim objFindProvider As New FindProvider
        ' The search is limited to providers, with referred and wildcard matching on, and is
        ' seeded with the current provider. Only OK replaces the provider and starts a new query.
        objFindProvider.ProviderOnly = True
        objFindProvider.Referred = True
        objFindProvider.Wild = True
        DirectCast(objFindProvider, _Interface.IData).DataSet = mobjProviderDataSet
        If objFindProvider.ShowDialog(Me) = DialogResult.OK Then
            mobjProviderDataSet = DirectCast(DirectCast(objFindProvider, _Interface.IData).DataSet, ProviderDataSet)
            DisplayProvider()
            objTimer.Start()
        End If
        objFindProvider.Dispose()
    End Sub

    Private Sub cmdSetRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetRead.Click
        If Not mobjDataSet Is Nothing AndAlso ctlGrid.Row(False) < mobjDataSet.Labs.Count Then
            ' The synchronous toggle write finishes before the asynchronous re-query, so the
            ' reloaded list already reflects the new state.
            WriteLab(True)
            Utility.ReadAsyncExecute( _
                AddressOf ProxyCallBack, _
                HeroClass.Utility.FileNotifyTypes.Labs, _
                Datas(mobjProviderDataSet, cboStatus.Text, cboType.Text, dtpBegDate.Value, dtpEndDate.Value, ""), _
                HeroClass.Utility.FileNotifyTypes.Labs, _
                HeroClass.Utility.NotifyTypes.Read, _
                Me.Text _
            )
        End If

    End Sub

    Private Sub cmdTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTask.Click

        ' orders to do at the patient level
        Dim objTask As New PelreNex.Task
        ' The task form is opened even with no lab selected. When a lab is selected, it receives
        ' the patient read first and then the lab request, in that order, through the same DataSet
        ' property.
        HeroApplication.LoadForm(objTask, Nothing)
        If Not mobjDataSet Is Nothing AndAlso ctlGrid.Row(False) < mobjDataSet.Labs.Count Then
            DirectCast(objTask, _Interface.IData).DataSet = Utility.ReadExecute(False, HeroClass.Utility.FileNotifyTypes.Patients, PatientsDataSet, _
                HeroClass.Utility.FileNotifyTypes.Patients, HeroClass.Utility.NotifyTypes.Read, Me.Text, "")
            DirectCast(objTask, _Interface.IData).DataSet = LabsDataSet
        End If
    End Sub

    Private Sub dtpBegDate_ValueChanged() Handles dtpBegDate.ValueChanged
        ' Each filter change only starts objTimer, and the query runs on its tick, so changes made
        ' before it fires share one query.
        objTimer.Start()

    End Sub

    Private Sub dtpEndDate_ValueChanged() Handles dtpEndDate.ValueChanged
        objTimer.Start()

    End Sub

    Private Sub cboStatus_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStatus.SelectedIndexChanged
        objTimer.Start()

    End Sub

    Private Sub cboType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboType.SelectedIndexChanged

        objTimer.Start()
    End Sub

    Private Sub splHorizontal_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splHorizontal.SplitterMoved

        Using objKey As RegistryKey = RegistryKey
            ' Saved per user, and restored by IRecord_Undo when the form resets.
            objKey.SetValue("GridHeight", ctlGrid.Height)
        End Using
        AdjustReport()

    End Sub

    Private Sub splNotes_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splNotes.SplitterMoved

        Using objKey As RegistryKey = RegistryKey
            objKey.SetValue("NotesHeight", tpeNotes.Height)
        End Using
        AdjustReport()

    End Sub

    Private Sub tpeNotes_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpeNotes.LostFocus
        ' Writes only when the editor differs from the rendered notes and a real row is selected.
        ' It is skipped while closing, since Lab_Closing has already flushed the notes.
        If Not mblnClosing AndAlso mstrNotes <> Notes AndAlso Not mobjDataSet Is Nothing AndAlso ctlGrid.Row(False) < mobjDataSet.Labs.Count Then
            WriteLab(False)
        End If
    End Sub

    Private Sub txt_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtReport.KeyPress
        ' Only Ctrl+C passes. Every other key is swallowed, so the report can be
        ' copied but not typed into.
        e.Handled = Asc(e.KeyChar) <> KeyControlC
    End Sub

    Private Sub txt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtReport.TextChanged
        ' Any change to the report box is put back to the rendered text, which together with the
        ' key filter keeps the report read-only but copyable.
        txtReport.Text = mstrText
    End Sub

    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        ' Columns are added in ColumnIndex order. Only "E" differs in its sixth argument.
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Date", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Character, "Req. #", Nothing, 80, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Character, "Lab/Loc.", Nothing, 50, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.SelectOne, "A", "Abnormal", 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.SelectOne, "E", "Edited", 0, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.SelectOne, "F", "Final", 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Character, "Last", Nothing, 120, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Character, "First", Nothing, 90, 0, False, False, False, False, False, Nothing))

    End Sub

    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption

        strCaption = Me.Name
    End Sub

    ''' <summary>
    ''' Rows are filled bottom-up: intRow counts down from Count, so Labs(0) lands in the last row,
    ''' matching the Count - r - 1 lookups. The colour key comes from the abnormal flag and whether
    ''' the status filter is "Unread". It is registered under "Internal$" plus the key, with a flag
    ''' for the "All" type passed along.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intRow As Integer
        Dim dtrPatientName As DataRelation = mobjDataSet.Labs.ChildRelations(2)
        Dim dtrLabLocation As DataRelation = mobjDataSet.Labs.ChildRelations(5)

        intRow = mobjDataSet.Labs.Count
        For Each objLab As LabsDataSet.Lab In mobjDataSet.Labs
            intRow -= 1

            Dim blnUnread As Boolean = (cboStatus.Text = "Unread")
            Dim strColor As String
            If objLab.Abnormal Then
                strColor = IIf(blnUnread, "LAB-ABNOR-ACT", "LAB-ABNOR-INACT")
            Else
                strColor = IIf(blnUnread, "LAB-NORM-ACT", "LAB-NORM-INACT")
            End If
            ctlGrid.Color("Internal$" & strColor, HeroApplication.Color(strColor, (cboType.Text = "All")))

            ctlGrid(intRow, ColumnIndex.LabDate, False) = objLab.LabDate

            ctlGrid(intRow, ColumnIndex.RequistionNo, False) = objLab.RequistionNo
            ctlGrid(intRow, ColumnIndex.Abnormal, False) = objLab.Abnormal
            ctlGrid(intRow, ColumnIndex.Edited, False) = objLab.Edited
            ctlGrid(intRow, ColumnIndex.Final, False) = objLab.Final
            ' When a lab has several patient names or locations, the last child row fills the
            ' cell.
            For Each objPatientName As LabsDataSet.PatientName In objLab.GetChildRows(dtrPatientName)
                ctlGrid(intRow, ColumnIndex.LastName, False) = objPatientName.LastName
                ctlGrid(intRow, ColumnIndex.FirstName, False) = objPatientName.FirstName
            Next
            For Each objLabLocation As LabsDataSet.LabLocation In objLab.GetChildRows(dtrLabLocation)
                ctlGrid(intRow, ColumnIndex.LabLocation, False) = objLabLocation.Code
            Next
            ctlGrid.RePaintRow(intRow)

        Next

    End Sub

    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
        ' Opens the patient form for the selected lab's LocalGuid patient.
        HeroApplication.LoadForm(New Patient, PatientsDataSet)

    End Sub

    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        strRegistryKey = Me.Name & GridVersion
    End Sub

    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        If Not mobjDataSet Is Nothing Then
            ctlGrid.LoadData(mobjDataSet.Labs.Count)
        End If

    End Sub

    Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange

        ' Each row change rebuilds the report request and restarts the report timer, instead of
        ' fetching straight away.
        mobjInDataSet = DirectCast(LabsDataSet, LabsDataSet)
        objReportTimer.Start()

    End Sub

    Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData
        ' Sorting stays off because every row lookup relies on the grid keeping the reversed
        ' dataset order.
        intSortData = NoSort
    End Sub

    Private Sub Notify(ByVal intNotifyType As Integer, ByVal objNewDataSet As DataSet, ByVal objOldDataSet As DataSet) Implements _Interface.INotify.Notify

        ' Reacts only to writes whose first task number equals the selected lab's number. The
        ' notes from that task are merged into the lab, and the lab is saved.
        If intNotifyType = NotifyTypes.Write AndAlso Not mobjDataSet Is Nothing AndAlso ctlGrid.Row(False) < mobjDataSet.Labs.Count AndAlso _
            DirectCast(objNewDataSet, TaskDataSet).TaskNos(0).Identifier = _
            DirectCast(LabsDataSet, LabsDataSet).LabNos(0).Identifier Then
            Dim strNotes As String = DirectCast(objNewDataSet, TaskDataSet).Tasks(0).Notes
            ' The task's notes go before the lab's own, once.
            If InStr(Notes, strNotes) = 0 Then
                Notes = strNotes & vbCrLf & Notes
            End If
            WriteLab(False)
        End If

    End Sub

    ''' <summary>
    ''' Always reports no unsaved changes, because notes are saved as they are edited.
    ''' </summary>
    Private Function Compare() As Boolean Implements _Interface.IRecord.Compare
        Return True
    End Function

    Private Function Delete() As Boolean Implements _Interface.IRecord.Delete

    End Function

    Private Function Description() As String Implements _Interface.IRecord.Description
        Return Me.Name
    End Function

    Private Function FetchData( _
        ByVal objDataRow As DataRow, _
        ByVal intViewIndex As Integer, _
        ByVal intOperation As Integer, _
        ByVal dtmBegDate As Date, _
        ByVal dtmEndDate As Date, _
        ByVal strFilter As String _
        ) As DataSet Implements _Interface.IRecord.FetchData

        ' A "SingleItem" report returns the selected lab's full report, or an empty LabDataSet
        ' when nothing is selected. Any other report runs the list query over the given dates,
        ' which are cut to whole days, and uses the report's override as the read mode.
        If DirectCast(objDataRow, ReportsDataSet.Report).Override = "SingleItem" Then
            Dim objSelectDataSet As New LabDataSet
            If Not mobjDataSet Is Nothing AndAlso ctlGrid.Row(False) < mobjDataSet.Labs.Count Then
                objSelectDataSet = DirectCast(Utility.ReadExecute(False, HeroClass.Utility.FileNotifyTypes.Labs, LabsDataSet, _
                    HeroClass.Utility.NotifyTypes.Write, HeroClass.Utility.NotifyTypes.Read, Me.Text, _
                    ""), LabDataSet)
            End If

            Return objSelectDataSet
        Else

            Return Utility.ReadExecute( _
                Not objDataRow Is Nothing, _
                HeroClass.Utility.FileNotifyTypes.Labs, _
                Datas(mobjProviderDataSet, cboStatus.Text, cboType.Text, dtmBegDate.Date, dtmEndDate.Date, DirectCast(objDataRow, ReportsDataSet.Report).Override), _
                HeroClass.Utility.NotifyTypes.Write, _
                HeroClass.Utility.NotifyTypes.Write, _
                Me.Text, _
                "" _
                )
        End If
    End Function

    Private Function OkCOpy() As Boolean Implements _Interface.IRecord.OkCOpy

    End Function

    Private Function OkDelete() As Boolean Implements _Interface.IRecord.OkDelete

    End Function


    Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements _Interface.IRecord.Print

        ' Reports need a provider. Without one, a message is shown and True is still returned.
        If Not mobjProviderDataSet Is Nothing Then
            Utility.PrintExecute(intPrintType, Me.Name, Me, dtpBegDate.Value, dtpEndDate.Value, cboStatus.Text, cboType.Text, Nothing)

        Else
            MsgBox("Please select a Provider before running a report.", _
                MsgBoxStyle.Exclamation, Me.Text)
        End If
        Return True

    End Function

    Private Function Save() As Boolean Implements _Interface.IRecord.Save
        Return True
    End Function

    Private Sub IRecord_Copy() Implements _Interface.IRecord.Copy
    End Sub

    Private Sub IRecord_Refresh() Implements _Interface.IRecord.Refresh

        objTimer.Start()
    End Sub

    ''' <summary>
    ''' Restores the form to its starting state: the application's provider, default filters, and
    ''' saved splitter heights. It then starts a query, which the filter changes above would also
    ''' have started.
    ''' </summary>
    Private Sub IRecord_Undo() Implements _Interface.IRecord.Undo

        ' initialize the identity
        mobjProviderDataSet = HeroApplication.Provider
        DisplayProvider()

        ' initialize filters
        dtpBegDate.Value = #12/30/1899#
        dtpEndDate.Value = Today
        cboStatus.SelectedIndex = DefaultIndexStatus
        cboType.SelectedIndex = DefaultIndexType

        ' layout
        Using objKey As RegistryKey = RegistryKey
            ' Each height is applied only when a value was saved, so the designer height is kept
            ' on first use.
            If Not objKey.GetValue("GridHeight") Is Nothing Then ctlGrid.Height = CInt(objKey.GetValue("GridHeight"))
            If Not objKey.GetValue("NotesHeight") Is Nothing Then tpeNotes.Height = CInt(objKey.GetValue("NotesHeight"))
        End Using
        AdjustReport()

        objTimer.Start()

    End Sub

    Private Sub objTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles objTimer.Tick

        ' Stopped first so each Start yields exactly one query.
        objTimer.Stop()
        ' The button caption follows the status filter: "Set Read" at the default index, and "Set
        ' Unread" otherwise.
        cmdSetRead.Text = IIf(cboStatus.SelectedIndex = DefaultIndexStatus, LabReviewSetRead, LabReviewSetUnread)

        ' Cleared before the read, so with no provider, or a failed read, the grid empties instead
        ' of showing stale labs.
        mobjDataSet = Nothing
        If Not mobjProviderDataSet Is Nothing Then
            HeroApplication.WaitCursor(True)
            mobjDataSet = DirectCast( _
                Utility.ReadExecute(False, HeroClass.Utility.FileNotifyTypes.Labs, _
                Datas(mobjProviderDataSet, cboStatus.Text, cboType.Text, dtpBegDate.Value, dtpEndDate.Value, ""), _
                HeroClass.Utility.FileNotifyTypes.Labs, HeroClass.Utility.NotifyTypes.Read, Text, ""), LabsDataSet)
            HeroApplication.WaitCursor(False)
        End If
        DataLoad()

        mobjInDataSet = DirectCast(LabsDataSet, LabsDataSet)
        objReportTimer.Start()

    End Sub

    Private Sub objReportTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles objReportTimer.Tick

        objReportTimer.Stop()

        ' Notes can be edited only on a row with a patient name; a row whose last and first names
        ' are both empty is read-only.
        tpeNotes.IsReadOnly = CBool(Len(CStr(ctlGrid(ctlGrid.Row(False), ColumnIndex.LastName, False))) = 0 And Len(CStr(ctlGrid(ctlGrid.Row(False), ColumnIndex.FirstName, False))) = 0)

        ' Asks for the report asynchronously. If the call could not be started, or the report on
        ' screen does not belong to the new request, the display is cleared straight away with an
        ' empty LabDataSet. The reply, if any, fills it in later through objProxyReportInvoke.
        If Not Utility.ReadAsyncExecute(AddressOf ProxyReportCallBack, HeroClass.Utility.FileNotifyTypes.Labs, _
                mobjInDataSet, HeroClass.Utility.NotifyTypes.Write, HeroClass.Utility.NotifyTypes.Read, Me.ParentForm.Text) OrElse Not ReadMatch(mobjInDataSet, mobjRetDataSet) Then
            mobjRetDataSet = New LabDataSet
            DataSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Signature shared by both callbacks so Control.Invoke can move them onto the UI thread.
    ''' </summary>
    Private Delegate Sub ProxyInvoke(ByVal objAsyncResult As IAsyncResult)

End Class
