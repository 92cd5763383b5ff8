Imports HeroClass
Imports Microsoft.Win32

''' <summary>
''' Lists one provider's attachments, filtered by type, date range, status and priority. Grid
''' rows run in reverse order of the data set: grid row r shows Attachments(Count - r - 1).
''' </summary>
Public Class Attachments
       Inherits System.Windows.Forms.Form
       Implements _Interface.INotify, _Interface.IRecord

       '============================================
       ' Private Constants
       '============================================
       Private Const MaxAttachmentCount As Integer = 500
       Private Const InsetLabel As Integer = 6
       ''' <summary>
       ''' Index 0 of cboStatus is "Unread".
       ''' </summary>
       Private Const DefaultIndexStatus As Integer = 0
       ''' <summary>
       ''' Index 0 of cboPriority is "All", which Datas sends as "*".
       ''' </summary>
       Private Const DefaultIndexPriority As Integer = 0
       ''' <summary>
       ''' Part of the grid's registry key name, so changing it makes the grid use a new layout
       ''' key, such as "Attachments1003".
       ''' </summary>
       Private Const GridVersion As Integer = 1003
       ''' <summary>
       ''' The button caption shows this while the Unread status is selected, and the other caption
       ''' for any other status.
       ''' </summary>
       Private Const AttachmentStatusSetRead As String = "&Set Read"
       Private Const AttachmentStatusSetUnread As String = "&Set Unread"
       '============================================
       ' Grid Column Enumeration
       '============================================
       Private Enum ColumnIndex
           ''' <summary>
           ''' The order of these values must match the column order added in ctlGrid_BuildLayout,
           ''' because the values are used as grid column positions.
           ''' </summary>
           CreateDate = 0
           ReceiveDate
           Type
           TypeDescription
           Source
           Description
           Priority
           Name
           LastName
           FirstName
       End Enum
       '============================================
       ' Attachments Data Set
       '============================================
       Private mobjDataSet As AttachmentsDataSet
       ''' <summary>
       ''' Builds a one-row data set holding the selected attachment's create date and number.
       ''' Returns Nothing when no data is loaded or the selected row is past the end.
       ''' </summary>
       Private ReadOnly Property AttachmentsDataSet() As DataSet
           Get
               AttachmentsDataSet = Nothing
               If Not mobjDataSet Is Nothing AndAlso ctlGrid.Row(False) < mobjDataSet.Attachments.Count Then
                   Dim objAttachmentsDataSet As New AttachmentsDataSet
                   ' Constraints stay off because only a few columns of each row are filled.
                   objAttachmentsDataSet.EnforceConstraints = False

                   Dim objDataRow As AttachmentsDataSet.Attachment = objAttachmentsDataSet.Attachments.NewAttachment
                   objAttachmentsDataSet.Attachments.AddAttachment(objDataRow)

                   Dim objAttachmentNoDataRow As AttachmentsDataSet.AttachmentNo = objAttachmentsDataSet.AttachmentNos.NewAttachmentNo
                   objAttachmentNoDataRow.SetParentRow(objDataRow)
                   objAttachmentsDataSet.AttachmentNos.AddAttachmentNo(objAttachmentNoDataRow)

                   ' Maps the grid row to the data set row. For example, with Count = 3, grid row
                   ' 0 reads Attachments(2).
                   Dim objAttachmentDataRow As AttachmentsDataSet.Attachment = mobjDataSet.Attachments(mobjDataSet.Attachments.Count - ctlGrid.Row(False) - 1)

                   objDataRow.CreateDate = objAttachmentDataRow.CreateDate
                   Dim objMasterAttachmentNoDataRow As AttachmentsDataSet.AttachmentNo
                   ' If there is more than one number row, the identifier of the last one wins.
                   For Each objMasterAttachmentNoDataRow In objAttachmentDataRow.GetChildRows(mobjDataSet.Attachments.ChildRelations(0))
                       objAttachmentNoDataRow.Identifier = objMasterAttachmentNoDataRow.Identifier
                   Next

                   AttachmentsDataSet = objAttachmentsDataSet
               End If
           End Get
       End Property
       '============================================
       ' Provider Data Set
       '============================================
       Private mobjProviderDataSet As ProviderDataSet
       '============================================
       ' Type Data Set
       '============================================
       Private mobjTypeDataSet As CodeDataSet
       '============================================
       ' Configuration File
       '============================================
       Private ReadOnly Property RegistryKey() As RegistryKey
           Get
               ' CreateSubKey makes the key when it is missing, so on first use GetValue returns
               ' Nothing. The key is per user and per form Name.
               RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\FormLayout\" & Proxy.User & "\" & Name)
           End Get
       End Property
       Private Shared ReadOnly Property RegistryKeyLocalMachine() As RegistryKey
           Get
               ' Opened read-only; the site number read through it is sent with every query and
               ' write.
               RegistryKeyLocalMachine = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
           End Get
       End Property
       '============================================
       ' Form Caption
       '============================================
       Private mstrCaption As String
       '============================================
       ' Public Functions - Data Functions
       '============================================
       Public Shared Function Datas(ByVal objProviderDataSet As ProviderDataSet, ByVal objTypeDataSet As CodeDataSet, ByVal strStatus As String, ByVal strPriority As String, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date) As DataSet
           ' Builds the query data set. Datas is Shared, so it uses only its arguments and never
           ' the form's state.
           Dim objDataSet As New AttachmentsDataSet
           objDataSet.EnforceConstraints = False
           '============================================
           ' Attachment
           '============================================
           Dim objAttachmentDataRow As AttachmentsDataSet.Attachment = objDataSet.Attachments.NewAttachment
           objDataSet.Attachments.AddAttachment(objAttachmentDataRow)
           objAttachmentDataRow.ModifyRead = "ByRoleStatusAndPriority"
           '============================================
           ' Attachment - Provider
           '============================================
           Dim objProviderRoleDataRow As ProviderDataSet.RoleID
           Dim objAttachmentRoleDataRow As AttachmentsDataSet.RoleID = objDataSet.RoleIDs.NewRoleID
           objAttachmentRoleDataRow.SetParentRow(objAttachmentDataRow)
           objDataSet.RoleIDs.AddRoleID(objAttachmentRoleDataRow)
           ' Only the last role row of the provider is kept as the filter.
           For Each objProviderRoleDataRow In objProviderDataSet.RoleIDs
               objAttachmentRoleDataRow.Identifier = objProviderRoleDataRow.Identifier
           Next
           '============================================
           ' Attachment - Site
           '============================================
           Dim objAttachmentSiteNoDataRow As AttachmentsDataSet.SiteNo = objDataSet.SiteNos.NewSiteNo
           objAttachmentSiteNoDataRow.SetParentRow(objAttachmentDataRow)
           objDataSet.SiteNos.AddSiteNo(objAttachmentSiteNoDataRow)
           Using objKey As RegistryKey = RegistryKeyLocalMachine
               objAttachmentSiteNoDataRow._NameSpace = objKey.GetValue("SiteNo")
           End Using
           '============================================
           ' Attachment - Date
           '============================================
           Dim objAttachmentDateDataRow As AttachmentsDataSet.DateRange = objDataSet.DateRanges.NewDateRange
           objAttachmentDateDataRow.SetParentRow(objAttachmentDataRow)
           objDataSet.DateRanges.AddDateRange(objAttachmentDateDataRow)
           objAttachmentDateDataRow.BegDate = dtmBegDate
           objAttachmentDateDataRow.EndDate = dtmEndDate
           '============================================
           ' Attachment - By Type
           '============================================
           Dim objAttachmentTypeDataRow As AttachmentsDataSet.Type = objDataSet.Types.NewType
           objAttachmentTypeDataRow.SetParentRow(objAttachmentDataRow)
           objDataSet.Types.AddType(objAttachmentTypeDataRow)
           ' "*" means no type filter, matching how "All" becomes "*" for priority below.
           Dim strType As String = "*"
           Dim objTypeCodeDataRow As CodeDataSet.Code
           If Not objTypeDataSet Is Nothing Then
               ' With several codes selected, only the last one is sent.
               For Each objTypeCodeDataRow In objTypeDataSet.Codes
                   strType = objTypeCodeDataRow.Code
               Next
           End If
           objAttachmentTypeDataRow.Code = strType
           '============================================
           ' Attachment - By Status
           '============================================
           Dim objAttachmentStatusDataRow As AttachmentsDataSet.Status = objDataSet.Statuses.NewStatus
           objAttachmentStatusDataRow.SetParentRow(objAttachmentDataRow)
           objDataSet.Statuses.AddStatus(objAttachmentStatusDataRow)
           ' The combo text is sent as is: "Unread", "Read" or "Archive".
           objAttachmentStatusDataRow.Code = strStatus
           '============================================
           ' Attachment - By Priority
           '============================================
           Dim objAttachmentPriorityDataRow As AttachmentsDataSet.Priority = objDataSet.Priorities.NewPriority
           objAttachmentPriorityDataRow.SetParentRow(objAttachmentDataRow)
           objDataSet.Priorities.AddPriority(objAttachmentPriorityDataRow)
           ' "All" is sent as "*"; any other priority is sent by name.
           objAttachmentPriorityDataRow.Code = IIf(strPriority <> "All", strPriority, "*")

           Datas = objDataSet
       End Function
       ''' <summary>
       ''' Query for the selected attachment's patient by its LocalGuid identifier at this site.
       ''' Callers must first check that data is loaded and the selected row is in range, because
       ''' this reads the row without a check.
       ''' </summary>
       Private ReadOnly Property PatientsDataSet() As DataSet
           Get
               Dim objDataSet As New PatientsDataSet
               objDataSet.EnforceConstraints = False
               '============================================
               ' Patient
               '============================================
               Dim objPatientDataRow As PatientsDataSet.Patient = objDataSet.Patients.NewPatient
               objDataSet.Patients.AddPatient(objPatientDataRow)
               '============================================
               ' Patient - By Identifier
               '============================================
               Dim objPatientIDDataRow As PatientsDataSet.PatientID = objDataSet.PatientIDs.NewPatientID
               objPatientIDDataRow.SetParentRow(objPatientDataRow)
               objDataSet.PatientIDs.AddPatientID(objPatientIDDataRow)
               '============================================
               ' Patient - By Identifier Type
               '============================================
               Dim objPatientIDTypeDataRow As PatientsDataSet.PatientIDType = objDataSet.PatientIDTypes.NewPatientIDType
               objPatientIDTypeDataRow.SetParentRow(objPatientIDDataRow)
               objDataSet.PatientIDTypes.AddPatientIDType(objPatientIDTypeDataRow)
               objPatientIDTypeDataRow.Code = "LocalGuid"
               '============================================
               ' Patient - By Identifier Site
               '============================================
               Dim objPatientIDSiteDataRow As PatientsDataSet.PatientIDSite = objDataSet.PatientIDSites.NewPatientIDSite
               objPatientIDSiteDataRow.SetParentRow(objPatientIDDataRow)
               objDataSet.PatientIDSites.AddPatientIDSite(objPatientIDSiteDataRow)
               Using objKey As RegistryKey = RegistryKeyLocalMachine
                   objPatientIDSiteDataRow._NameSpace = objKey.GetValue("SiteNo")
               End Using
               objPatientIDSiteDataRow.Universe = "SITENO"
               '============================================
               ' Find Identifier
               '============================================
               Dim objMasterPatientIDDataRow As AttachmentsDataSet.PatientID
               Dim objMasterPatientIDTypeDataRow As AttachmentsDataSet.PatientIDType

               ' Relations are taken by position, so these indices depend on the relation order
               ' defined in AttachmentsDataSet.
               Dim objMasterPatientIDParentRelation As DataRelation = mobjDataSet.Attachments.ChildRelations(3)
               Dim objMasterPatientIDTypeParentRelation As DataRelation = mobjDataSet.PatientIDs.ChildRelations(0)
               For Each objMasterPatientIDDataRow In mobjDataSet.Attachments(mobjDataSet.Attachments.Count - ctlGrid.Row(False) - 1).GetChildRows(objMasterPatientIDParentRelation)
                   For Each objMasterPatientIDTypeDataRow In objMasterPatientIDDataRow.GetChildRows(objMasterPatientIDTypeParentRelation)
                       ' Only the identifier whose type is LocalGuid is copied; other identifier
                       ' types are skipped.
                       If objMasterPatientIDTypeDataRow.Code = "LocalGuid" Then
                           objPatientIDDataRow.Identifier = objMasterPatientIDDataRow.Identifier
                       End If
                   Next objMasterPatientIDTypeDataRow
               Next objMasterPatientIDDataRow

               PatientsDataSet = objDataSet
           End Get
       End Property
       '============================================
       ' Private Functions - Interface
       '============================================
       Private Sub DataLoad()
           '====================================================
           ' Add Grid Data
           '====================================================
           Dim intAttachmentCount As Integer
           If Not mobjDataSet Is Nothing Then
               intAttachmentCount = mobjDataSet.Attachments.Count
           End If

           ' A Nothing data set loads the grid with 0 rows.
           ctlGrid.LoadData(intAttachmentCount)
           ' Caption examples: 12 rows gives " (12)", 500 gives " (500+)", and 0 adds nothing. It
           ' starts from mstrCaption so counts never pile up.
           Text = mstrCaption & IIf(intAttachmentCount <> 0, " (" & intAttachmentCount & IIf(intAttachmentCount < MaxAttachmentCount, ")", "+)"), "")
           ' More is only offered when the result reached the cap, since older rows may remain.
           cmdMore.Enabled = intAttachmentCount >= MaxAttachmentCount
       End Sub
       Private Sub DisplayProvider()
           Dim strProvider As String
           Dim objProviderName As ProviderDataSet.Name
           Dim objProviderRoleID As ProviderDataSet.RoleID
           If Not mobjProviderDataSet Is Nothing Then
               For Each objProviderName In mobjProviderDataSet.Names
                   ' Shows "Last, First" from the last name row, then appends " - " and each role
                   ' identifier.
                   strProvider = objProviderName.LastName & ", " & objProviderName.FirstName
               Next objProviderName
               For Each objProviderRoleID In mobjProviderDataSet.RoleIDs
                   strProvider &= " - " & objProviderRoleID.Identifier
               Next objProviderRoleID
           End If
           lblProvider.Text = strProvider
       End Sub
       Private Sub DisplayType()
           Dim strType As String
           Dim objCodeDataRow As CodeDataSet.Code
           If Not mobjTypeDataSet Is Nothing Then
               For Each objCodeDataRow In mobjTypeDataSet.Codes
                   strType = objCodeDataRow.Code
                   ' Len acts as a test for any text: an empty description shows the code alone.
                   If Len(objCodeDataRow.Description) Then
                       strType &= " - " & objCodeDataRow.Description
                   End If
               Next objCodeDataRow
           End If
           lblType.Text = strType
       End Sub
       ''' <summary>
       ''' False when no provider is chosen. True when the data set is Nothing. Otherwise the
       ''' result comes from the last role row compared with the provider's last role, as the request
       ''' sends it, and a data
       ''' set with no role rows gives False.
       ''' </summary>
       Private Function IsCovered(ByVal objDataSet As DataSet) As Boolean
           If Not mobjProviderDataSet Is Nothing Then
               If objDataSet Is Nothing Then
                   IsCovered = True
               Else
                   Dim objRoleRow As AttachmentDataSet.RoleID
                   For Each objRoleRow In DirectCast(objDataSet, AttachmentDataSet).RoleIDs
                       IsCovered = mobjProviderDataSet.RoleIDs(mobjProviderDataSet.RoleIDs.Count - 1).Identifier = objRoleRow.Identifier
                   Next
               End If
           End If
       End Function
       ''' <summary>
       ''' Saves the notes and status of the selected attachment. The caller must first check that
       ''' data is loaded and the row is in range.
       ''' </summary>
       Private Sub WriteAttachment(ByVal blnDoRead As Boolean)
           '============================================
           ' Find Identifier
           '============================================
           Dim objMasterAttachmentNoDataRow As AttachmentsDataSet.AttachmentNo
           Dim strAttachmentNo As String

           Dim objMasterAttachmentNoParentRelation As DataRelation = mobjDataSet.Attachments.ChildRelations(0)
           Dim objDataRow As DataRow
           ' Like AttachmentsDataSet, this keeps the last number row's identifier.
           For Each objDataRow In mobjDataSet.Attachments.Item(mobjDataSet.Attachments.Count - ctlGrid.Row(False) - 1).GetChildRows(objMasterAttachmentNoParentRelation)
               objMasterAttachmentNoDataRow = DirectCast(objDataRow, AttachmentsDataSet.AttachmentNo)
               strAttachmentNo = objMasterAttachmentNoDataRow.Identifier
           Next objDataRow
           '============================================
           ' Write Site Datas
           '============================================
           Dim objAttachmentDataSet As New AttachmentDataSet
           objAttachmentDataSet.EnforceConstraints = False
           Dim objAttachmentDataRow As AttachmentDataSet.Attachment = objAttachmentDataSet.Attachments.NewAttachment
           objAttachmentDataSet.Attachments.AddAttachment(objAttachmentDataRow)

           objAttachmentDataRow.Notes = AttachmentView.Notes
           Dim objAttachmentNoDataRow As AttachmentDataSet.AttachmentNo = objAttachmentDataSet.AttachmentNos.NewAttachmentNo
           objAttachmentNoDataRow.SetParentRow(objAttachmentDataRow)
           objAttachmentDataSet.AttachmentNos.AddAttachmentNo(objAttachmentNoDataRow)
           objAttachmentNoDataRow.Identifier = strAttachmentNo

           Dim objSiteDataRow As AttachmentDataSet.Site = objAttachmentDataSet.Sites.NewSite
           objSiteDataRow.SetParentRow(objAttachmentNoDataRow)
           objAttachmentDataSet.Sites.AddSite(objSiteDataRow)
           Using objKey As RegistryKey = RegistryKeyLocalMachine
               objSiteDataRow._NameSpace = objKey.GetValue("SiteNo")
           End Using
           objSiteDataRow.Universe = "SITENO"

           Dim objStatusDataRow As AttachmentDataSet.Status = objAttachmentDataSet.Statuses.NewStatus
           objStatusDataRow.SetParentRow(objAttachmentDataRow)
           objAttachmentDataSet.Statuses.AddStatus(objStatusDataRow)

           ' With Unread selected, blnDoRead True writes "Read" and False writes "Unread". With
           ' Read or Archive selected, True writes "Unread"; False writes "Read" or "Archive". A
           ' notes-only save therefore leaves an item in the status it is listed under.
           objStatusDataRow.Code = IIf(Not blnDoRead And cboStatus.Text = "Archive", "Archive", IIf(Not blnDoRead Xor (cboStatus.SelectedIndex = 0), "Read", "Unread"))
           objStatusDataRow.CodeTable = "ATTACHSTATUS"

           WaitCursor(True)
           ' Lets the wait cursor paint before the write blocks the UI thread.
           Application.DoEvents()

           WriteExecute(ProcessTypes.ModifyAttachment, objAttachmentDataSet, Me, Nothing, DirectCast(objAttachmentDataSet, DataSet), False, Nothing, eOptimistic.BySite, False, 0, Nothing, False)
           WaitCursor(False)
       End Sub

       Private Delegate Sub ProxyInvoke(ByVal objAsyncResult As IAsyncResult)
       ''' <summary>
       ''' The async read completes off the UI thread. Invoke moves the work onto the form's thread
       ''' and waits for it to finish.
       ''' </summary>
       Private Sub ProxyCallBack(ByVal objAsyncResult As IAsyncResult)
           Dim objArguments(0) As Object
           objArguments(0) = objAsyncResult
           Invoke(New ProxyInvoke(AddressOf objProxyInvoke), objArguments)
       End Sub
       Private Sub objProxyInvoke(ByVal objAsyncResult As IAsyncResult)
           ' Cleared first so that a failed read leaves an empty grid, not the old rows.
           mobjDataSet = Nothing

           Try
               mobjDataSet = New AttachmentsDataSet
               mobjDataSet.EnforceConstraints = False
               mobjDataSet.ReadXml(New Xml.XmlNodeReader(DirectCast(objAsyncResult.AsyncState, HeroClass.Proxy).EndExecute(objAsyncResult).Data))
               Dim objDataProcess As New DataProcess
               objDataProcess.UnClean(mobjDataSet, False)

           Catch objException As Exception
               MsgBox(objException.Message, MsgBoxStyle.Critical, Text)
           End Try

           ' Runs even after an error, so the grid and caption always match mobjDataSet.
           DataLoad()
           DirectCast(AttachmentView, _Interface.IData).DataSet = AttachmentsDataSet
       End Sub
       '============================================
       ' Private Functions - Control
       '============================================
       Private Sub Attachments_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
           ' Saves changed notes before the form closes, in case the notes box never lost focus.
           AttachmentView_NotesLostFocus()

           CloseForm(Me)
       End Sub
       Private Sub Attachments_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
           ' Kept before any count is added, so DataLoad can rebuild the caption each time.
           mstrCaption = MyBase.Text

           ' Sets the default filters and starts the first load.
           DirectCast(Me, _Interface.IRecord).Undo()
       End Sub
       Private Sub Attachments_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
           ' Stretches the labels to the right edge, leaving a 6 px margin.
           lblProvider.Width = ClientSize.Width - lblProvider.Left - 6
           lblType.Width = ClientSize.Width - lblType.Left - 6
           ctlGrid.Width = ClientSize.Width

           If Not MdiParent Is Nothing Then
               ResizeForm(Me)
           End If
       End Sub
       ''' <summary>
       ''' Attachments(0) is the last grid row. Its create date becomes the new end date, so the
       ''' next load lists rows from that date back.
       ''' </summary>
       Private Sub cmdMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMore.Click
           dtpEndDate.Value = mobjDataSet.Attachments.Item(0).CreateDate
           objTimer.Start()
       End Sub
       Private Sub cmdProvider_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProvider.Click
           Dim objFindProvider As New FindProvider
           With objFindProvider
               .ProviderOnly = True
               .Referred = True
               .Wild = True
               ' Opens the finder with the current provider already selected.
               DirectCast(objFindProvider, _Interface.IData).DataSet = mobjProviderDataSet
               If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                   mobjProviderDataSet = DirectCast(objFindProvider, _Interface.IData).DataSet
                   DisplayProvider()
                   ' The grid reloads only when a provider is picked; Cancel keeps the current
                   ' list.
                   objTimer.Start()
               End If
               .Dispose()
           End With
       End Sub
       Private Sub cmdType_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdType.Click
           Dim objLookUp As _Interface.ILookUp = New LookUpCode
           DirectCast(objLookUp, LookUpCode).Wild = True
           DirectCast(objLookUp, _Interface.IData).DataSet = mobjTypeDataSet
           Dim objLookUpInfo As New HeroControl.LookUpInfo
           objLookUpInfo.Name = "Type"
           objLookUpInfo.Wild = True
           objLookUpInfo.DataSet = DataSets.Code
           objLookUpInfo.CodeTable = "ATTACHTYPE"
           objLookUp.LookUpInfo = objLookUpInfo
           If DirectCast(objLookUp, Form).ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
               mobjTypeDataSet = DirectCast(objLookUp, _Interface.IData).DataSet
               If Not mobjTypeDataSet Is Nothing Then
                   Dim objCodeDataRow As CodeDataSet.Code
                   For Each objCodeDataRow In mobjTypeDataSet.Codes
                       ' Copies the chosen description onto every code row so DisplayType can
                       ' show it.
                       objCodeDataRow.Description = objLookUp.Description
                   Next
               End If
               DisplayType()
               objTimer.Start()
           End If
           DirectCast(objLookUp, Form).Dispose()
       End Sub
       Private Sub cmdSetRead_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSetRead.Click
           ' Writes the new status first, then reloads in the background so the item drops out of
           ' the current status list.
           If Not mobjDataSet Is Nothing AndAlso ctlGrid.Row(False) < mobjDataSet.Attachments.Count Then
               WriteAttachment(True)
               'Read
               ReadAsyncExecute(AddressOf ProxyCallBack, ProcessTypes.RetrieveAttachment, Datas(mobjProviderDataSet, mobjTypeDataSet, cboStatus.Text, cboPriority.Text, dtpBegDate.Value, dtpEndDate.Value), DataSets.Attachments, ModuleTypes.Attachments, Me.Text)
           End If
       End Sub
       Private Sub cmdTask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTask.Click
           ' The task form opens even with no row selected, and then gets no data.
           Dim frmMe As New Task
           LoadForm(frmMe, Nothing)

           If Not mobjDataSet Is Nothing AndAlso ctlGrid.Row(False) < mobjDataSet.Attachments.Count Then
               '============================================
               ' Search Master Patient
               '============================================
               DirectCast(frmMe, _Interface.IData).DataSet = ReadExecute(False, ProcessTypes.RetrieveMasterPatient, PatientsDataSet, DataSets.MasterPatient, ModuleTypes.Attachments, Me.Text, "")
               '============================================
               ' Set Attachment
               '============================================
               DirectCast(frmMe, _Interface.IData).DataSet = AttachmentsDataSet
           End If
       End Sub
       '============================================
       ' Private Functions - Control Events
       '============================================
       Private Sub dtpBegDate_ValueChanged() Handles dtpBegDate.ValueChanged
           ' The date, status and priority handlers only start the timer. Changes made before it
           ' fires lead to a single reload.
           objTimer.Start()
       End Sub
       Private Sub dtpEndDate_ValueChanged() Handles dtpEndDate.ValueChanged
           objTimer.Start()
       End Sub
       Private Sub cboStatus_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboStatus.SelectedIndexChanged
           objTimer.Start()
       End Sub
       Private Sub cboPriority_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPriority.SelectedIndexChanged
           objTimer.Start()
       End Sub
       '============================================
       ' Private Functions - Splitter Events
       '============================================
       Private Sub splHorizontal_SplitterMoved(ByVal sender As Object, ByVal e As SplitterEventArgs) Handles splHorizontal.SplitterMoved
           ' Stored per user and restored by Undo.
           Using objKey As RegistryKey = RegistryKey
               objKey.SetValue("GridHeight", ctlGrid.Height)
           End Using
       End Sub
       '============================================
       ' Private Functions - AttachmentView
       '============================================
       Private Sub AttachmentView_NotesLostFocus() Handles AttachmentView.NotesLostFocus
           ' Writes only when the notes differ from what was loaded.
           If AttachmentView.Notes <> AttachmentView.NotesOriginal Then
               If Not mobjDataSet Is Nothing AndAlso ctlGrid.Row(False) < mobjDataSet.Attachments.Count Then
                   WriteAttachment(False)
               End If
           End If
       End Sub
       '============================================
       ' Control Events
       '============================================
       Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
           ' Adds the columns in the same order as ColumnIndex.
           ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Created", Nothing, 0, 0, False, False, False, False, False, Nothing))
           ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Received", Nothing, 0, 0, False, True, False, False, False, Nothing))
           ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Type", Nothing, 60, 0, False, False, False, False, False, Nothing))
           ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Type Description", Nothing, 100, 0, False, True, False, False, False, Nothing))
           ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Source", Nothing, 100, 0, False, False, False, False, False, Nothing))
           ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Description", Nothing, 100, 0, False, False, False, False, False, Nothing))
           ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Priority", Nothing, 40, 0, False, True, False, False, False, Nothing))
           ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Name", Nothing, 80, 0, False, False, False, False, False, Nothing))
           ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Last", Nothing, 120, 0, False, True, False, False, False, Nothing))
           ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "First", Nothing, 90, 0, False, True, False, False, False, Nothing))
       End Sub
       Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
           strCaption = Name
       End Sub
       Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
           ' Relation positions 2, 6 and 7 follow the relation order defined in
           ' AttachmentsDataSet.
           Dim objPatientDataRelation As DataRelation = mobjDataSet.Attachments.ChildRelations(2)
           Dim objTypeDataRelation As DataRelation = mobjDataSet.Attachments.ChildRelations(6)
           Dim objPriorityDataRelation As DataRelation = mobjDataSet.Attachments.ChildRelations(7)
           Dim intIndex As Integer = mobjDataSet.Attachments.Count
           Dim objAttachmentDataRow As AttachmentsDataSet.Attachment
           Dim objPatientNameDataRow As AttachmentsDataSet.PatientName
           Dim objTypeCodeDataRow As AttachmentsDataSet.Type
           Dim objPriorityDataRow As AttachmentsDataSet.Priority
           Dim strPriority As String
           Dim strBitMapKey As String
           Dim blnStatus As Boolean
           For Each objAttachmentDataRow In mobjDataSet.Attachments
               For Each objPriorityDataRow In objAttachmentDataRow.GetChildRows(objPriorityDataRelation)
                   strPriority = objPriorityDataRow.Code
               Next objPriorityDataRow
               ' Rows use the active icon color only while the Unread list is shown.
               blnStatus = cboStatus.Text = "Unread"
               Select Case strPriority
                   Case "Low"
                       strBitMapKey = IIf(blnStatus, "ATT-LOW-ACT", "ATT-LOW-INACT")
                   Case "Normal"
                       strBitMapKey = IIf(blnStatus, "ATT-NORM-ACT", "ATT-NORM-INACT")
                   Case "High"
                       strBitMapKey = IIf(blnStatus, "ATT-HIGH-ACT", "ATT-HIGH-INACT")
                   Case "Abnormal"
                       strBitMapKey = IIf(blnStatus, "ATT-ABNOR-ACT", "ATT-ABNOR-INACT")
               End Select
               ctlGrid.Color("Internal$" & strBitMapKey, HeroApplication.Color(strBitMapKey, cboPriority.Text = "All"))
               '============================================
               ' Set Data
               '============================================
               intIndex -= 1
               ctlGrid.Item(intIndex, CInt(ColumnIndex.CreateDate), False) = objAttachmentDataRow.CreateDate
               ctlGrid.Item(intIndex, CInt(ColumnIndex.ReceiveDate), False) = objAttachmentDataRow.ReceiveDate
               ctlGrid.Item(intIndex, CInt(ColumnIndex.Source), False) = objAttachmentDataRow.Source
               ctlGrid.Item(intIndex, CInt(ColumnIndex.Description), False) = objAttachmentDataRow.Description

               For Each objPatientNameDataRow In objAttachmentDataRow.GetChildRows(objPatientDataRelation)
                   ' Short name as "Last, F", using the first letter of the first name; an empty
                   ' first name gives "Last, ".
                   ctlGrid.Item(intIndex, CInt(ColumnIndex.Name), False) = objPatientNameDataRow.LastName & ", " & Mid(objPatientNameDataRow.FirstName, 1, 1)
                   ctlGrid.Item(intIndex, CInt(ColumnIndex.LastName), False) = objPatientNameDataRow.LastName
                   ctlGrid.Item(intIndex, CInt(ColumnIndex.FirstName), False) = objPatientNameDataRow.FirstName
               Next objPatientNameDataRow

               For Each objTypeCodeDataRow In objAttachmentDataRow.GetChildRows(objTypeDataRelation)
                   ctlGrid.Item(intIndex, CInt(ColumnIndex.Type), False) = objTypeCodeDataRow.Code
                   ctlGrid.Item(intIndex, CInt(ColumnIndex.TypeDescription), False) = objTypeCodeDataRow.Description
               Next objTypeCodeDataRow

               For Each objPriorityDataRow In objAttachmentDataRow.GetChildRows(objPriorityDataRelation)
                   ctlGrid.Item(intIndex, CInt(ColumnIndex.Priority), False) = objPriorityDataRow.Code
               Next objPriorityDataRow
               ctlGrid.RePaintRow(intIndex)
           Next
       End Sub
       Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
           ' Opens the selected attachment; a Nothing data set is passed when no row is selected.
           LoadForm(New Attachment, AttachmentsDataSet)
       End Sub
       Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
           strRegistryKey = Name & GridVersion
       End Sub
       Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
           If Not mobjDataSet Is Nothing Then
               ctlGrid.LoadData(mobjDataSet.Attachments.Count)
           End If
       End Sub
       Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange
           DirectCast(AttachmentView, _Interface.IData).DataSet = AttachmentsDataSet
       End Sub
       Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData
           intSortData = NoSort
       End Sub
       '============================================
       ' INotify Interface
       '============================================
       Public Sub Notify(ByVal intNotifyType As Integer, ByVal objNewDataSet As DataSet, ByVal objOldDataSet As DataSet) Implements _Interface.INotify.Notify
           ' Only notify type 22 is handled; other types are ignored.
           If intNotifyType = 22 Then
               If TypeOf objNewDataSet Is TaskDataSet Then
                   ' Reacts only to a task whose number matches the selected attachment's number.
                   If Not mobjDataSet Is Nothing AndAlso ctlGrid.Row(False) < mobjDataSet.Attachments.Count AndAlso DirectCast(objNewDataSet, TaskDataSet).TaskNos(0).Identifier = DirectCast(AttachmentsDataSet, AttachmentsDataSet).AttachmentNos(0).Identifier Then
                       Dim strNotes As String = DirectCast(objNewDataSet, TaskDataSet).Tasks(0).Notes
                       ' The task's notes go before the attachment's own, once.
                       If InStr(AttachmentView.Notes, strNotes) = 0 Then
                           AttachmentView.Notes = strNotes & vbNewLine & AttachmentView.Notes
                       End If
                       ' False keeps the status of the list being viewed while saving the merged
                       ' notes.
                       WriteAttachment(False)
                   End If
               Else
                   ' Other changes reload the list only when they touch the chosen provider's
                   ' role.
                   If IsCovered(objNewDataSet) Or IsCovered(objOldDataSet) Then
                       ReadAsyncExecute(AddressOf ProxyCallBack, ProcessTypes.RetrieveAttachment, Datas(mobjProviderDataSet, mobjTypeDataSet, cboStatus.Text, cboPriority.Text, dtpBegDate.Value, dtpEndDate.Value), DataSets.Attachments, ModuleTypes.Attachments, Me.Text)
                   End If
               End If
           End If
       End Sub
       '============================================
       ' IRecord Interface
       '============================================
       Private Function IRecord_Compare() As Boolean Implements _Interface.IRecord.Compare
           ' Always reports no changes; notes and status are written by WriteAttachment as they
           ' are edited.
           IRecord_Compare = True
       End Function
       Private Function IRecord_Delete() As Boolean Implements _Interface.IRecord.Delete

       End Function
       Private Function IRecord_Description() As String Implements _Interface.IRecord.Description
           IRecord_Description = Name
       End Function
       Private Function IRecord_FetchData(ByVal objDataRow As DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As DataSet Implements _Interface.IRecord.FetchData
       End Function
       Private Function IRecord_OkCOpy() As Boolean Implements _Interface.IRecord.OkCOpy

       End Function
       Private Function IRecord_OkDelete() As Boolean Implements _Interface.IRecord.OkDelete

       End Function
       Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements _Interface.IRecord.Print

       End Function
       Private Function IRecord_Save() As Boolean Implements _Interface.IRecord.Save
           IRecord_Save = True
       End Function
       Private Sub IRecord_Copy() Implements _Interface.IRecord.Copy

       End Sub
       Private Sub IRecord_Refresh() Implements _Interface.IRecord.Refresh
           ' Reloads on the next timer tick with the current filters.
           objTimer.Start()
       End Sub
       Private Sub IRecord_Undo() Implements _Interface.IRecord.Undo
           mobjProviderDataSet = HeroApplication.Provider

           DisplayProvider()

           ' The range runs from the picker's designer default date up to today.
           dtpBegDate.Value = #12/30/1899#
           dtpEndDate.Value = Today

           mobjTypeDataSet = Nothing
           DisplayType()

           cboStatus.SelectedIndex = DefaultIndexStatus
           cboPriority.SelectedIndex = DefaultIndexPriority

           ' The value exists only after the splitter has been moved once for this user and form.
           Using objKey As RegistryKey = RegistryKey
               If Not objKey.GetValue("GridHeight") Is Nothing Then
                   ctlGrid.Height = CType(objKey.GetValue("GridHeight"), Integer)
               End If
           End Using

           ' The property changes above also start the timer, but only one reload follows.
           objTimer.Start()
       End Sub
       Private Sub objTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles objTimer.Tick
           ' Stopped first so each Start gives exactly one reload.
           objTimer.Stop()

           cmdSetRead.Text = IIf(cboStatus.SelectedIndex = 0, AttachmentStatusSetRead, AttachmentStatusSetUnread)

           ' With no provider the data stays Nothing and the grid shows no rows.
           mobjDataSet = Nothing
           If Not mobjProviderDataSet Is Nothing Then
               WaitCursor(True)
               ' A synchronous read, unlike the background reloads started from Set Read and
               ' Notify.
               mobjDataSet = CType(ReadExecute(False, ProcessTypes.RetrieveAttachment, Datas(mobjProviderDataSet, mobjTypeDataSet, cboStatus.Text, cboPriority.Text, dtpBegDate.Value, dtpEndDate.Value), DataSets.Attachments, ModuleTypes.Attachments, Me.Text, ""), AttachmentsDataSet)
               WaitCursor(False)
           End If
           DataLoad()
           DirectCast(AttachmentView, _Interface.IData).DataSet = AttachmentsDataSet
       End Sub
   End Class
