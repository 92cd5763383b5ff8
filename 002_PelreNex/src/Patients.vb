' Shows patients in a grid, filtered either by a status picked in cboStatus or, for "List", by a
' chosen patient list code, and lets the user add the selected patient to that list or remove it.
' Most refreshes go through objTimer: handlers start it, and its tick builds a request with Datas,
' reads it synchronously into mobjDataSet, and calls DataLoad, which gives the grid a row count;
' the grid then calls ctlGrid_DataLoad to fill the cells. Paging is keyed on the shared mstrMore,
' which More sets to the last row's last name and which a status change, Top, Load and Undo clear.
' Notifications of type 13 start an asynchronous reload whose result is passed back to the UI
' thread through ProxyCallBack and objProxyInvoke. Insert and Delete build a separate CdsDataSet
' request in WritePatientSub and submit it through WriteExecute.
Option Strict On
Option Explicit On

Imports System.Xml
Imports HeroClass
Imports HeroControl
Imports Microsoft.Win32

''' <summary>
''' INotify lets the host push record changes to this form, and IRecord lets it refresh, undo, print
''' and fetch data; several IRecord members just return constants.
''' </summary>
Public Class Patients
    Implements HeroClass._Interface.INotify
    Implements HeroClass._Interface.IRecord

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Matches ProxyCallBack's signature so that Me.Invoke can run objProxyInvoke on the form's own
    ''' thread.
    ''' </summary>
    Private Delegate Sub ProxyInvoke(ByVal objAsyncResult As IAsyncResult)

    ''' <summary>
    ''' The values 0 to 3 are used as grid column indexes, so their order must match the order in
    ''' which ctlGrid_BuildLayout adds the columns.
    ''' </summary>
    Private Enum ColumnIndex
        BirthDate
        HealthNo
        LastName
        FirstName
    End Enum

    Private Const StatusIncomplete As String = "Incomplete"
    Private Const StatusError As String = "Error"

    ''' <summary>
    ''' Index into the cboStatus items that Load and Undo select; it must change if the combo items
    ''' are reordered.
    ''' </summary>
    Private Const DefaultIndexStatus As Integer = 3 '0 incomplete, 1 open, 2 pending, 3 error, 4 list
    ''' <summary>
    ''' In a paged status, a result with at least this many rows is treated as possibly incomplete:
    ''' More is enabled and the caption count gets a "+".
    ''' </summary>
    Private Const MaxPatientCount As Integer = 500
    ''' <summary>
    ''' Appended to the form name to make the grid's registry key, so changing it makes the grid use
    ''' a new key.
    ''' </summary>
    Private Const GridVersion As Integer = 1002

    ''' <summary>
    ''' Last name the next page starts from; empty means the first page. It is Shared because the
    ''' shared Datas function reads it.
    ''' </summary>
    Private Shared mstrMore As String
    ''' <summary>
    ''' Current result set; DataLoad treats Nothing as zero rows.
    ''' </summary>
    Private mobjDataSet As PatientsDataSet
    Private mobjListLookUpInfo As LookUpInfo
    ''' <summary>
    ''' Codes picked in the list lookup; Nothing means no list is chosen, which disables both Insert
    ''' and Delete.
    ''' </summary>
    Private mobjListDataSet As CodeDataSet
    Private mstrCaption As String
    ''' <summary>
    ''' Set by DisplayList to the code of the last row in mobjListDataSet, or empty when there is
    ''' none.
    ''' </summary>
    Private mstrListCode As String

    ''' <summary>
    ''' Builds the read request as one Patient with a StatusNSite child, which in turn has a Status
    ''' child and a Site child. The Status code carries the page start key, the list code or the
    ''' status name, and ModifyRead carries the status or an override. Shared, so it does not depend
    ''' on any form instance.
    ''' </summary>
    Public Shared Function Datas _
    (ByVal strStatus As String, ByVal strModify As String, ByVal blnPaged As Boolean, _
    Optional ByVal strListCode As String = "", Optional ByVal blnOnFetchData As Boolean = False) As DataSet
        Dim objDataSet As New PatientsDataSet
        Dim objPatient As PatientsDataSet.Patient
        Dim objStatusNSite As PatientsDataSet.StatusNSite
        Dim objStatus As PatientsDataSet.Status
        Dim objSite As PatientsDataSet.Site

        ' Turned off so rows can be added and then parented while their other columns are still
        ' empty.
        objDataSet.EnforceConstraints = False

        'Patient
        objPatient = objDataSet.Patients.NewPatient
        objDataSet.Patients.AddPatient(objPatient)

        'StatusNSite
        objStatusNSite = objDataSet.StatusNSites.NewStatusNSite
        objStatusNSite.SetParentRow(objPatient)
        objDataSet.StatusNSites.AddStatusNSite(objStatusNSite)

        'Status
        objStatus = objDataSet.Statuses.NewStatus
        objStatus.SetParentRow(objStatusNSite)
        objDataSet.Statuses.AddStatus(objStatus)
        ' ModifyRead gets the status for Incomplete, Error and List; for Open it is skipped when
        ' blnOnFetchData is set, and a non-empty strModify below replaces it in every case.
        Select Case strStatus
            Case StatusIncomplete, StatusError, "List"
                objPatient.ModifyRead = strStatus
            Case "Open"
                If Not blnOnFetchData Then
                    objPatient.ModifyRead = strStatus
                End If
        End Select
        If Len(strModify) <> 0 Then
            objPatient.ModifyRead = strModify
        End If
        ' With paging and no override, the code is the page key: "Open", paged, with mstrMore
        ' "SMITH" gives Code "SMITH". Otherwise "List" with list code "X1" gives "X1", and "Error"
        ' gives "Error".
        If blnPaged And Len(strModify) = 0 Then
            objStatus.Code = mstrMore
        Else
            objStatus.Code = CStr(IIf(strStatus = "List", strListCode, strStatus))

        End If

        'Site
        objSite = objDataSet.Sites.NewSite
        objSite.SetParentRow(objStatusNSite)
        objDataSet.Sites.AddSite(objSite)
        ' The site number is read from the "SiteNo" value of the application's local-machine key;
        ' Using disposes the key.
        Using objKey As RegistryKey = RegistryKeyLocalMachine
            objSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
        End Using

        Return objDataSet
    End Function

    ''' <summary>
    ''' Builds a CdsDataSet request naming one patient by its local GUID, with a GUID assignor, a
    ''' LocalGuid type and a SITENO site, plus a List row whose ListCode is the list. blnDelete
    ''' marks the List row Deleted, so both adding and removing are sent as an Insert operation
    ''' through WriteExecute.
    ''' </summary>
    Public Shared Sub WritePatientSub _
    (ByVal strFindGuid As String, ByVal strListCode As String, ByVal frmMain As Form, Optional ByVal blnDelete As Boolean = False)
        Dim objDataSet As New CdsDataSet
        Dim objPatient As CdsDataSet.Patient
        Dim objPatientID As CdsDataSet.PatientID
        Dim objPatientAssignor As CdsDataSet.PatientAssignor
        Dim objPatientIDType As CdsDataSet.PatientIDType
        Dim objPatientSite As CdsDataSet.PatientSite
        Dim objList As CdsDataSet.List
        Dim objListCode As CdsDataSet.ListCode

        objDataSet.EnforceConstraints = False

        objPatient = objDataSet.Patients.NewPatient
        objDataSet.Patients.AddPatient(objPatient)

        'PatientID
        objPatientID = objDataSet.PatientIDs.NewPatientID
        objPatientID.SetParentRow(objPatient)
        objDataSet.PatientIDs.AddPatientID(objPatientID)
        objPatientID.Identifier = strFindGuid

        'PatientAssignor
        objPatientAssignor = objDataSet.PatientAssignors.NewPatientAssignor
        objPatientAssignor.SetParentRow(objPatientID)
        objDataSet.PatientAssignors.AddPatientAssignor(objPatientAssignor)
        objPatientAssignor.Universe = "GUID"

        'PatientIDType
        objPatientIDType = objDataSet.PatientIDTypes.NewPatientIDType
        objPatientIDType.SetParentRow(objPatientID)
        objDataSet.PatientIDTypes.AddPatientIDType(objPatientIDType)
        objPatientIDType.Code = "LocalGuid"
        objPatientIDType.CodeTable = "PATIENTIDTYPE"

        'PatientIDSite
        objPatientSite = objDataSet.PatientSites.NewPatientSite
        objPatientSite.SetParentRow(objPatientID)
        objDataSet.PatientSites.AddPatientSite(objPatientSite)
        Using objKey As RegistryKey = RegistryKeyLocalMachine
            objPatientSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
        End Using
        objPatientSite.Universe = "SITENO"

        'List
        objList = objDataSet.Lists.NewList
        objList.SetParentRow(objPatient)
        objDataSet.Lists.AddList(objList)
        objList.Deleted = blnDelete

        'ListCode
        objListCode = objDataSet.ListCodes.NewListCode
        objListCode.SetParentRow(objList)
        objDataSet.ListCodes.AddListCode(objListCode)
        objListCode.Code = strListCode
        objListCode.CodeTable = "PATIENTLIST"

        ' DoEvents lets pending messages, including the cursor change, be handled before the write
        ' blocks the thread.
        HeroApplication.WaitCursor(True)
        Application.DoEvents()
        WriteExecute(DataSetType.Patient, objDataSet, frmMain, Nothing, CType(objDataSet, DataSet), False, Nothing, OperationEnum.Insert, False, 0, Nothing, False)
        HeroApplication.WaitCursor(False)
    End Sub

    ''' <summary>
    ''' OpenSubKey with a single argument opens the key read-only and returns Nothing when it is
    ''' absent; callers dispose it through Using.
    ''' </summary>
    Private Shared ReadOnly Property RegistryKeyLocalMachine() As RegistryKey
        Get
            Return Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property
    ''' <summary>
    ''' Only the Incomplete, Error and Open views page their results; List and any other status are
    ''' read whole.
    ''' </summary>
    Private ReadOnly Property Paged() As Boolean
        Get
            Return cboStatus.Text = StatusIncomplete Or cboStatus.Text = StatusError Or cboStatus.Text = "Open"
        End Get
    End Property

    ''' <summary>
    ''' Example: base caption "Patients" with 500 rows in Open gives "Patients (500+)" and enables
    ''' More; 12 rows give "Patients (12)"; 0 rows leave just "Patients". Top is enabled only when a
    ''' later page is shown.
    ''' </summary>
    Private Sub DataLoad()
        Dim intPatientCount As Integer

        If Not (mobjDataSet Is Nothing) Then
            intPatientCount = mobjDataSet.Patients.Count
        End If
        ctlGrid.LoadData(intPatientCount)
        Me.Text = mstrCaption & CStr(IIf(intPatientCount = 0, "", " (" & CStr(intPatientCount) & CStr(IIf(intPatientCount < MaxPatientCount Or Not Paged, ")", "+)"))))
        Me.cmdMore.Enabled = intPatientCount >= MaxPatientCount And Paged
        Me.cmdTop.Enabled = Len(mstrMore) <> 0 And Paged
    End Sub

    ''' <summary>
    ''' Every code is visited, but only the last one remains in both mstrListCode and the text. "%"
    ''' is removed from the description: code "A" with description "Diabetes%" shows "A - Diabetes".
    ''' </summary>
    Private Sub DisplayList()
        Dim strList As String = ""
        Dim objCode As CodeDataSet.Code
        Dim strDescription As String

        mstrListCode = ""
        If Not (mobjListDataSet Is Nothing) Then
            For Each objCode In mobjListDataSet.Codes
                mstrListCode = objCode.Code
                strList = objCode.Code
                strDescription = Replace(objCode.Description, "%", "")
                If Len(strDescription) <> 0 Then
                    strList = strList & " - " & strDescription
                End If
            Next
        End If
        txtList.Text = strList
    End Sub

    ''' <summary>
    ''' In List mode Insert opens a dialog, hence the ellipsis. Both buttons need a list to be
    ''' chosen, and Delete also needs the List view.
    ''' </summary>
    Private Sub EnableList()
        cmdInsert.Text = CStr(IIf(cboStatus.Text <> "List", "Insert", "Insert..."))
        cmdInsert.Enabled = Not (mobjListDataSet Is Nothing)
        cmdDelete.Enabled = cboStatus.Text = "List" And Not (mobjListDataSet Is Nothing)
    End Sub

    ''' <summary>
    ''' Decides whether a changed record affects the current view. Nothing always counts as covered,
    ''' and a record with no statuses counts only in the Incomplete view.
    ''' </summary>
    Private Function IsCovered(ByVal objDataSet As DataSet) As Boolean
        Dim objPatientStatus As CdsDataSet.PatientStatus

        If objDataSet Is Nothing Then
            Return True
        End If
        If CType(objDataSet, CdsDataSet).PatientStatuses.Count = 0 Then
            Return cboStatus.Text = StatusIncomplete
        End If

        ' In the Error view, any code outside the listed ones returns True at once; for example,
        ' statuses "Open" and "Error" return True at "Error". In other views each status is
        ' compared in turn and the last one sets the result.
        For Each objPatientStatus In CType(objDataSet, CdsDataSet).PatientStatuses
            If cboStatus.Text = StatusError Then
                Select Case objPatientStatus.Code
                    Case "Open", "Pending", "50", "51", "Non-MOHLTC"
                    Case Else
                        Return True
                End Select
            Else
                IsCovered = cboStatus.Text = objPatientStatus.Code
            End If
        Next
    End Function

    ''' <summary>
    ''' Runs on the thread that completes the call; Me.Invoke runs objProxyInvoke on the UI thread
    ''' and waits for it to finish.
    ''' </summary>
    Private Sub ProxyCallBack(ByVal objAsyncResult As IAsyncResult)
        Dim objArguments(0) As Object

        objArguments(0) = objAsyncResult
        Me.Invoke(New ProxyInvoke(AddressOf objProxyInvoke), objArguments)
    End Sub

    ''' <summary>
    ''' Ends the call through the Proxy held in AsyncState, reads the returned XML node into a new
    ''' dataset and post-processes it with UnClean. An exception only shows a message, and DataLoad
    ''' runs in either case.
    ''' </summary>
    Private Sub objProxyInvoke(ByVal objAsyncResult As IAsyncResult)
        mobjDataSet = Nothing
        Try
            mobjDataSet = New PatientsDataSet
            mobjDataSet.EnforceConstraints = False
            mobjDataSet.ReadXml(New XmlNodeReader(CType(objAsyncResult.AsyncState, Proxy).EndExecute(objAsyncResult).Data))
            Dim _DataProcess As New DataProcess
            _DataProcess.UnClean(mobjDataSet, False)
        Catch objException As Exception
            MsgBox(objException.Message, MsgBoxStyle.Critical, Me.Text)
        End Try

        DataLoad()
    End Sub

    ''' <summary>
    ''' Finds the LocalGuid identifier of the patient in the grid's current row and sends the list
    ''' add or remove; if there are several, the last one found is used.
    ''' </summary>
    Private Sub WritePatient(ByVal blnDelete As Boolean)
        Dim objPatientID As PatientsDataSet.PatientID
        Dim objPatientIDType As PatientsDataSet.PatientIDType
        Dim objPatientRelation As DataRelation
        Dim objPatientIDRelation As DataRelation
        Dim strFindGuid As String

        If Not (mobjDataSet Is Nothing) Then
            If ctlGrid.Row < mobjDataSet.Patients.Count Then
                ' Relation 0 on Patients is used as the link to PatientID and relation 0 on
                ' PatientIDs as the link to PatientIDType, so reordering relations in the schema
                ' would break the lookup.
                objPatientRelation = mobjDataSet.Patients.ChildRelations(0)
                objPatientIDRelation = mobjDataSet.PatientIDs.ChildRelations(0)
                For Each objPatientID In mobjDataSet.Patients(ctlGrid.Row).GetChildRows(objPatientRelation)
                    For Each objPatientIDType In objPatientID.GetChildRows(objPatientIDRelation)
                        If objPatientIDType.Code = "LocalGuid" Then
                            strFindGuid = objPatientID.Identifier
                        End If
                    Next
                Next
                WritePatientSub(strFindGuid, mstrListCode, Me, blnDelete)
            End If
        End If
    End Sub

    Private Sub Patients_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        HeroApplication.CloseForm(Me)
    End Sub

    ''' <summary>
    ''' Saves the designer caption before DataLoad starts adding counts to it; Undo then sets the
    ''' defaults and starts the first read.
    ''' </summary>
    Private Sub Patients_Load _
    (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mstrMore = ""
        mstrCaption = Me.Text
        IRecord_Undo()
    End Sub

    ''' <summary>
    ''' The grid fills the full width and the height below its own top.
    ''' </summary>
    Private Sub Patients_Resize _
    (ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        ctlGrid.Width = Me.ClientSize.Width
        ctlGrid.Height = Me.ClientSize.Height - ctlGrid.Top
        If Me.MdiParent IsNot Nothing Then
            HeroApplication.ResizeForm(Me)
        End If
    End Sub

    ''' <summary>
    ''' A new status restarts paging from the first page; the timer delays the reload until after
    ''' the event. Setting SelectedIndex in Undo also raises this event when the index changes.
    ''' </summary>
    Private Sub cboStatus_SelectedIndexChanged _
    (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStatus.SelectedIndexChanged
        mstrMore = ""
        EnableList()
        objTimer.Start()
    End Sub

    Private Sub cmdDelete_Click _
    (ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        WritePatient(True)
        objTimer.Start()
    End Sub

    ''' <summary>
    ''' Uses the last name of the final row, found through relation 1, as the start key of the next
    ''' page; for example, a last row "SMITH" makes the next request's Status code "SMITH".
    ''' </summary>
    Private Sub cmdMore_Click _
    (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMore.Click
        Dim objName As PatientsDataSet.Name
        For Each objName In mobjDataSet.Patients(mobjDataSet.Patients.Count - 1).GetChildRows(mobjDataSet.Patients.ChildRelations(1))
            mstrMore = objName.LastName
        Next
        objTimer.Start()
    End Sub

    ''' <summary>
    ''' Clearing the key brings the next read back to the first page.
    ''' </summary>
    Private Sub cmdTop_Click _
    (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTop.Click
        mstrMore = ""
        objTimer.Start()
    End Sub

    ''' <summary>
    ''' Outside List mode this adds the patient in the selected grid row to the chosen list. In List
    ''' mode it asks FindPatient for a patient and takes the LocalGuid identifier from any PatientID
    ''' in the returned dataset.
    ''' </summary>
    Private Sub cmdInsert_Click _
    (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsert.Click
        Dim objFindPatient As FindPatient
        Dim objDataSet As PatientsDataSet
        Dim objPatientID As PatientsDataSet.PatientID
        Dim objPatientIDType As PatientsDataSet.PatientIDType
        Dim objPatientRelation As DataRelation
        Dim strFindGuid As String

        If cboStatus.Text <> "List" Then
            WritePatient(False)
            Exit Sub
        End If

        objFindPatient = New FindPatient
        If objFindPatient.ShowDialog() = Windows.Forms.DialogResult.OK Then
            objDataSet = CType(CType(objFindPatient, _Interface.IData).DataSet, PatientsDataSet)
            If Not (objDataSet Is Nothing) Then
                Application.DoEvents()

                objPatientRelation = objDataSet.PatientIDs.ChildRelations(0)

                For Each objPatientID In objDataSet.PatientIDs
                    For Each objPatientIDType In objPatientID.GetChildRows(objPatientRelation)
                        If objPatientIDType.Code = "LocalGuid" Then
                            strFindGuid = objPatientID.Identifier
                        End If
                    Next
                Next
                WritePatientSub(strFindGuid, mstrListCode, Me)
                objTimer.Start()
            End If
        End If
        ' Disposed whether or not the dialog returned OK.
        objFindPatient.Dispose()
    End Sub

    ''' <summary>
    ''' Redraws from mobjListDataSet, so the box always shows the chosen list and not typed text.
    ''' </summary>
    Private Sub txtList_TextChanged _
    (ByVal sender As Object, ByVal e As EventArgs) Handles txtList.TextChanged
        DisplayList()
    End Sub

    ''' <summary>
    ''' Opens a wildcard code lookup seeded with the current selection. On OK the selection is
    ''' replaced, the text and buttons are updated and a reload is queued.
    ''' </summary>
    Private Sub txtList_DoubleClick _
    (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtList.DoubleClick
        Dim frmLookUpCode As _Interface.ILookUp

        frmLookUpCode = New LookUpCode
        CType(frmLookUpCode, LookUpCode).Wild = True
        CType(frmLookUpCode, _Interface.IData).DataSet = mobjListDataSet
        frmLookUpCode.LookUpInfo = mobjListLookUpInfo
        If CType(frmLookUpCode, Form).ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            mobjListDataSet = CType(CType(frmLookUpCode, _Interface.IData).DataSet, CodeDataSet)
            DisplayList()
            EnableList()
            objTimer.Start()
        End If
        CType(frmLookUpCode, Form).Dispose()
    End Sub

    ''' <summary>
    ''' The Delete key also opens the lookup, so the list is changed only through it.
    ''' </summary>
    Private Sub txtList_KeyDown _
    (ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtList.KeyDown
        If e.KeyCode = Keys.Delete Then
            txtList_DoubleClick(sender, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Any typed character opens the lookup and is then dropped, so the box can't be edited
    ''' directly.
    ''' </summary>
    Private Sub txtList_KeyPress _
    (ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtList.KeyPress
        txtList_DoubleClick(sender, Nothing)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Columns are added in ColumnIndex order: birth date, health number, last name, first name.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        ctlGrid.Column(New GridColumn(GridDataType.DateTime, "Birthdate", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.String, "Health #", Nothing, 85, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.String, "Last", Nothing, 120, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.String, "First", Nothing, 90, 0, False, False, False, False, False, Nothing))
    End Sub
    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Me.Name
    End Sub
    ''' <summary>
    ''' Row numbers follow the order of Patients, because sorting is turned off. HealthNo is cleared
    ''' first so a patient without a HealthNo identifier shows an empty cell; if a patient has
    ''' several names, the last one fills the row.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intRow As Integer
        Dim objPatientRelation As DataRelation
        Dim objPatientIDRelation As DataRelation
        Dim dtm As DataRelation
        Dim objPatient As PatientsDataSet.Patient
        Dim objPatientID As PatientsDataSet.PatientID
        Dim objPatientIDType As PatientsDataSet.PatientIDType
        Dim objName As PatientsDataSet.Name

        objPatientRelation = mobjDataSet.Patients.ChildRelations(0)
        objPatientIDRelation = mobjDataSet.PatientIDs.ChildRelations(0)
        dtm = mobjDataSet.Patients.ChildRelations(1)
        For Each objPatient In mobjDataSet.Patients
            ctlGrid.Item(intRow, ColumnIndex.BirthDate) = CObj(objPatient.BirthDate)
            ctlGrid.Item(intRow, ColumnIndex.HealthNo) = Nothing
            For Each objPatientID In objPatient.GetChildRows(objPatientRelation)
                For Each objPatientIDType In objPatientID.GetChildRows(objPatientIDRelation)
                    If objPatientIDType.Code = "HealthNo" Then
                        ctlGrid.Item(intRow, ColumnIndex.HealthNo) = objPatientID.Identifier
                    End If
                Next
            Next
            For Each objName In objPatient.GetChildRows(dtm)
                ctlGrid.Item(intRow, ColumnIndex.LastName) = objName.LastName
                ctlGrid.Item(intRow, ColumnIndex.FirstName) = objName.FirstName
            Next
            intRow += 1
        Next
    End Sub
    ''' <summary>
    ''' Builds a new request holding the selected patient's LocalGuid identifier and that
    ''' identifier's site namespace, found through relation 1 on PatientIDs, and opens a Patient
    ''' form with it. The row comes from ctlGrid.Row, not from intRow.
    ''' </summary>
    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
        Dim objDataSet As New PatientsDataSet
        Dim objPatient As PatientsDataSet.Patient
        Dim objSelected As PatientsDataSet.Patient
        Dim objPatientID As PatientsDataSet.PatientID
        Dim objPatientIDSite As PatientsDataSet.PatientIDSite
        Dim objSelectedID As PatientsDataSet.PatientID
        Dim objSelectedIDType As PatientsDataSet.PatientIDType
        Dim objSelectedIDSite As PatientsDataSet.PatientIDSite
        Dim objRelationPatient As DataRelation
        Dim objRelationPatientID As DataRelation
        Dim objRelationPatientIDSite As DataRelation

        objDataSet.EnforceConstraints = False

        'New Request
        objPatient = objDataSet.Patients.NewPatient
        objSelected = CType(mobjDataSet.Patients(ctlGrid.Row), PatientsDataSet.Patient)

        objDataSet.Patients.AddPatient(objPatient)

        objPatientID = objDataSet.PatientIDs.NewPatientID
        objPatientID.SetParentRow(objPatient)
        objDataSet.PatientIDs.AddPatientID(objPatientID)

        objPatientIDSite = objDataSet.PatientIDSites.NewPatientIDSite
        objPatientIDSite.SetParentRow(objPatientID)
        objDataSet.PatientIDSites.AddPatientIDSite(objPatientIDSite)
        objPatientIDSite.Universe = "SITENO"

        objRelationPatient = mobjDataSet.Patients.ChildRelations(0)
        objRelationPatientID = mobjDataSet.PatientIDs.ChildRelations(0)
        objRelationPatientIDSite = mobjDataSet.PatientIDs.ChildRelations(1)
        For Each objSelectedID In objSelected.GetChildRows(objRelationPatient)
            For Each objSelectedIDType In objSelectedID.GetChildRows(objRelationPatientID)
                If objSelectedIDType.Code = "LocalGuid" Then
                    objPatientID.Identifier = objSelectedID.Identifier
                    For Each objSelectedIDSite In objSelectedID.GetChildRows(objRelationPatientIDSite)
                        objPatientIDSite._NameSpace = objSelectedIDSite._NameSpace
                    Next
                End If
            Next
        Next

        HeroApplication.LoadForm(New Patient, objDataSet)
    End Sub
    ''' <summary>
    ''' For example, a form named "Patients" stores its grid settings under "Patients1002".
    ''' </summary>
    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        strRegistryKey = Me.Name & GridVersion
    End Sub
    ''' <summary>
    ''' Gives the grid the row count again without reading new data.
    ''' </summary>
    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        ctlGrid.LoadData(mobjDataSet.Patients.Count)
    End Sub
    ''' <summary>
    ''' Sorting stays off because grid rows are mapped straight to Patients(row) by index.
    ''' </summary>
    Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData
        intSortData = NoSort
    End Sub

    ''' <summary>
    ''' Checking the old version too catches records that move out of the current view, not only
    ''' those that move into it.
    ''' </summary>
    Private Sub _Interface_INotify_Notify _
    (ByVal intNotifyType As Integer, ByVal objNewDataSet As System.Data.DataSet, ByVal objOldDataSet As System.Data.DataSet) _
    Implements _Interface.INotify.Notify
        If intNotifyType = 13 Then
            If IsCovered(objNewDataSet) Or IsCovered(objOldDataSet) Then
                ReadAsyncExecute _
                (AddressOf ProxyCallBack, 1001, Datas(cboStatus.Text, "", Paged, mstrListCode), 1001, 19, Me.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' No record is edited here: Compare and Save return True, OkCOpy and OkDelete return False,
    ''' and Copy does nothing.
    ''' </summary>
    Private Function _Interface_IRecord_Compare() As Boolean Implements _Interface.IRecord.Compare
        Return True
    End Function

    Private Function _Interface_IRecord_Delete() As Boolean Implements _Interface.IRecord.Delete
    End Function

    Private Function _Interface_IRecord_Description() As String Implements _Interface.IRecord.Description
        Return Me.Name
    End Function

    ''' <summary>
    ''' With no report row this returns the current data. A report row with an Override or with a
    ''' DataSetType other than 1001 triggers a new read with blnOnFetchData set, so in the Open view
    ''' ModifyRead gets the override when there is one and is otherwise left unset.
    ''' </summary>
    Private Function _Interface_IRecord_FetchData _
    (ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, _
    ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) _
    As System.Data.DataSet Implements _Interface.IRecord.FetchData
        Dim strModify As String
        Dim intDataSetType As Integer
        Dim objDataSet As DataSet

        intDataSetType = 1001
        If Not (objDataRow Is Nothing) Then
            strModify = CType(objDataRow, ReportsDataSet.Report).Override
            intDataSetType = CType(objDataRow, ReportsDataSet.Report).DataSetType
        End If
        objDataSet = mobjDataSet

        If Len(strModify) <> 0 Or intDataSetType <> 1001 Then
            objDataSet = ReadExecute _
            (Not (objDataRow Is Nothing), 1001, Datas(cboStatus.Text, strModify, Paged, mstrListCode, True), intDataSetType, 21, Me.Text, "")
        End If

        Return objDataSet
    End Function

    Private Function _Interface_IRecord_OkCOpy() As Boolean Implements _Interface.IRecord.OkCOpy
        Return False
    End Function

    Private Function _Interface_IRecord_OkDelete() As Boolean Implements _Interface.IRecord.OkDelete
        Return False
    End Function

    ''' <summary>
    ''' The current status text is passed to PrintExecute as the filter.
    ''' </summary>
    Private Function _Interface_IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements _Interface.IRecord.Print
        PrintExecute(intPrintType, Me.Name, Me, #12/30/1899#, #12/30/1899#, cboStatus.Text, "", Nothing)
        Return True
    End Function

    Private Function _Interface_IRecord_Save() As Boolean Implements _Interface.IRecord.Save
        Return True
    End Function

    Private Sub _Interface_IRecord_Copy() Implements _Interface.IRecord.Copy
    End Sub

    ''' <summary>
    ''' Goes through the timer, as the other reloads do.
    ''' </summary>
    Private Sub _Interface_IRecord_Refresh() Implements _Interface.IRecord.Refresh
        objTimer.Start()
    End Sub

    ''' <summary>
    ''' Back to the default status, a fresh lookup setup for the PATIENTLIST code table, and no
    ''' chosen list, followed by a reload.
    ''' </summary>
    Private Sub IRecord_Undo() Implements _Interface.IRecord.Undo
        mstrMore = ""
        cboStatus.SelectedIndex = DefaultIndexStatus

        mobjListLookUpInfo = New LookUpInfo
        mobjListLookUpInfo.Name = "Patient List"
        mobjListLookUpInfo.Wild = True
        mobjListLookUpInfo.DataSet = 10
        mobjListLookUpInfo.CodeTable = "PATIENTLIST"

        mobjListDataSet = Nothing
        DisplayList()
        objTimer.Start()
    End Sub

    ''' <summary>
    ''' Stopping first makes each Start call a single deferred read, so several Start calls made
    ''' before a tick result in one read. The read is synchronous and runs under the wait cursor.
    ''' </summary>
    Private Sub objTimer_Tick _
    (ByVal sender As Object, ByVal e As System.EventArgs) Handles objTimer.Tick
        objTimer.Stop()

        HeroApplication.WaitCursor(True)
        mobjDataSet = CType(ReadExecute _
        (False, 1001, Datas(cboStatus.Text, "", Paged, mstrListCode, False), 1001, 19, Me.Text, ""), PatientsDataSet)
        HeroApplication.WaitCursor(False)

        DataLoad()
    End Sub
End Class
