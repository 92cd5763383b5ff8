' Provides a Windows form that shows and edits one provider record across Demographic, Schedule
' and Security tabs, and answers the host's audit, data and record calls. Setting the data set
' reads the record, hands it to every tab and rebuilds the header label. Compare copies the loaded
' data set, lets each tab write its edits into the copy and keeps the copy in mobjLoadDataSet.
' Save and Delete then use that copy, so Compare must run before either of them. FetchData builds
' a report data set from a copy of the record, shaped by the report's type, view override and
' AllData flag.
Imports HeroClass
Imports PelreNex.Utility
Imports PelreNex.HeroApplication
Imports HeroClass._Interface

Public Class Provider
    Inherits System.Windows.Forms.Form
    Implements IAudit
    Implements IData
    Implements IRecord

    ''' <summary>
    ''' Passed into each WriteExecute call made by Save.
    ''' </summary>
    Private mblnOverRide As Boolean
    ''' <summary>
    ''' The record as last read. DisplayLabel, Description, Print, OkDelete and FetchData read from
    ''' it.
    ''' </summary>
    Private mobjDataSet As ProviderDataSet
    ''' <summary>
    ''' Set only by IRecord_Compare, as a copy of mobjDataSet that holds the tabs' edits. It stays
    ''' Nothing until Compare has run, and Save and Delete depend on it.
    ''' </summary>
    Private mobjLoadDataSet As ProviderDataSet

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Passes the date to the Schedule tab, then selects tab index 1. When that selection changes
    ''' the index, the SelectedIndexChanged handler runs.
    ''' </summary>
    Public WriteOnly Property EditScheduleDate() As Date
        Set(ByVal Value As Date)
            Schedule.EditScheduleDate = Value
            tabControl.SelectedIndex = 1
        End Set
    End Property

    Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

    ''' <summary>
    ''' Runs after the form has closed. CloseForm is called on every close.
    ''' </summary>
    Private Sub Provider_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        CloseForm(Me)
    End Sub

    Private Sub Provider_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' A True result from ClosingForm cancels the close and keeps the form open.
        e.Cancel = ClosingForm(Me)
    End Sub

    Private Sub Provider_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The tab control fills the full client width and the height below its own top edge. For
        ' example, a 600-pixel client with tabs at top 40 gives tabs 560 pixels high.
        tabControl.Width = ClientSize.Width
        tabControl.Height = ClientSize.Height - tabControl.Top
        If Not MdiParent Is Nothing Then ResizeForm(Me)
    End Sub

    Private Sub tabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabControl.SelectedIndexChanged
        ' Only the Schedule and Security tabs get an Activate call when they become the selected
        ' tab.
        If tabControl.SelectedTab.Equals(tabSchedule) Then Schedule.Activate()
        If tabControl.SelectedTab.Equals(tabSecurity) Then Security.Activate()
    End Sub

#Region "Interface IAudit"
    ''' <summary>
    ''' With no RoleIDs rows, the record is flagged as new and the function returns its default
    ''' False. Otherwise it returns blnEdit, forced to False when the Schedule tab is showing.
    ''' </summary>
    Private Function IAudit_LoadInfo(ByVal blnEdit As Boolean, ByRef blnNew As Boolean, ByRef strIdentifier As String, ByRef strTag As String, ByRef strModifyRead As String) As Boolean Implements HeroClass._Interface.IAudit.LoadInfo
        Dim objRoleID As ProviderDataSet.RoleID

        If mobjDataSet.RoleIDs.Count = 0 Then
            'Record not found
            blnNew = True
        Else
            IAudit_LoadInfo = blnEdit
            ' Each RoleIDs row overwrites the identifier, so the last row's value is the one
            ' returned.
            For Each objRoleID In mobjDataSet.RoleIDs
                strIdentifier = objRoleID.Identifier
            Next
            ' The tag is the name of the first control on the selected tab, and it decides the
            ' Select Case below.
            strTag = tabControl.SelectedTab.Controls(0).Name
            Select Case strTag
                Case Schedule.Name
                    IAudit_LoadInfo = False
            End Select
        End If

    End Function
#End Region

#Region "Interface IData"
    Private Property IData_DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get
            IData_DataSet = mobjDataSet
        End Get
        Set(ByVal Value As System.Data.DataSet)
            ' Before the read, the first Providers row's ModifyRead is stamped with this form's
            ' name. A Nothing value or an empty Providers table skips the stamp but still reaches
            ' ReadExecute.
            Dim objDataSet As ProviderDataSet = Value

            If Not objDataSet Is Nothing Then
                If objDataSet.Providers.Count <> 0 Then objDataSet.Providers(0).ModifyRead = Me.Name
            End If

            mobjDataSet = ReadExecute(False, 13, Value, 13, 19, "", "")
            ' The tabs receive the incoming Value, not the result of ReadExecute held in
            ' mobjDataSet.
            CType(Demographic, IData).DataSet = Value
            CType(Schedule, IData).DataSet = Value
            CType(Security, IData).DataSet = Value

            ' Runs last, so the label is built from the freshly read mobjDataSet.
            DisplayLabel()

        End Set
    End Property

    Private Sub IData_Clear() Implements HeroClass._Interface.IData.Clear
        ' Only the Schedule and Security tabs are cleared. Demographic keeps its data.
        CType(Schedule, IData).Clear()
        CType(Security, IData).Clear()
    End Sub

    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
    End Sub
#End Region

#Region "Interface IRecord"
    Private Function IRecord_Compare() As Boolean Implements HeroClass._Interface.IRecord.Compare
        Dim objDataProcess As DataProcess

        ' The copy is built first so the tabs write into it and leave mobjDataSet untouched.
        ' DataProcess.Compare then judges the result.
        mobjLoadDataSet = mobjDataSet.Copy
        CType(Demographic, IData).LoadDataSet(mobjLoadDataSet)
        CType(Schedule, IData).LoadDataSet(mobjLoadDataSet)
        CType(Security, IData).LoadDataSet(mobjLoadDataSet)
        objDataProcess = New DataProcess
        IRecord_Compare = objDataProcess.Compare(mobjLoadDataSet)
    End Function

    Private Function IRecord_Delete() As Boolean Implements HeroClass._Interface.IRecord.Delete
        IRecord_Delete = DeleteExecute(mobjLoadDataSet, Me)
    End Function

    Private Function IRecord_Description() As String Implements HeroClass._Interface.IRecord.Description
        Dim objName As ProviderDataSet.Name

        ' Each Names row overwrites the result, so the last row gives "Last, First". For example,
        ' LastName "A" and FirstName "B" give "A, B".
        For Each objName In mobjDataSet.Names
            IRecord_Description = objName.LastName & ", " & objName.FirstName
        Next

        ' With no Names rows the result stays empty, and the fallback text is used instead.
        If Len(IRecord_Description) = 0 Then IRecord_Description = "Provider, New"
    End Function

    Private Function IRecord_FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements HeroClass._Interface.IRecord.FetchData
        Dim lngDataSetType As Integer = CType(objDataRow, ReportsDataSet.Report).DataSetType
        Dim objDataSet As System.Data.DataSet = mobjDataSet
        Dim strView As String = CType(objDataRow, ReportsDataSet.Report).Override

        ' Report type 13 with no Override and AllData False returns mobjDataSet as is. Every other
        ' combination builds a new output set from a copy.
        If lngDataSetType <> 13 Or Len(strView) <> 0 Or CType(objDataRow, ReportsDataSet.Report).AllData Then
            objDataSet = New System.Data.DataSet
            Dim objOutDataSet As ProviderDataSet = mobjDataSet.Copy
            Dim objRole As ProviderDataSet.Role
            Dim objRoleID As ProviderDataSet.RoleID
            ' The first child relation of Roles is taken as Roles to RoleIDs. The second child
            ' relation of RoleIDs is taken as RoleIDs to their type rows, the same one
            ' DisplayLabel uses.
            Dim objParentRelation As System.Data.DataRelation = CType(objOutDataSet.Roles, System.Data.DataTable).ChildRelations(0)
            Dim objChildRelation As System.Data.DataRelation = CType(objOutDataSet.RoleIDs, System.Data.DataTable).ChildRelations(1)
            Dim objDateRange As ProviderDataSet.DateRange
            Dim objRoleIDType As ProviderDataSet.RoleIDType
            Dim objDataProcess As DataProcess

            For Each objRoleID In objOutDataSet.RoleIDs
                ' Every RoleID in the output copy carries the Demographic tab's group number as
                ' its SubIdentifier.
                objRoleID.SubIdentifier = Demographic.GroupNo
            Next

            For Each objRole In objOutDataSet.Roles
                ' Each Role gets one new DateRange child row holding only the date parts of the
                ' requested range.
                objDateRange = objOutDataSet.DateRanges.NewDateRange
                objDateRange.SetParentRow(objRole)
                objOutDataSet.DateRanges.AddDateRange(objDateRange)

                objDateRange.BegDate = dtmBegDate.Date
                objDateRange.EndDate = dtmEndDate.Date

                Select Case lngDataSetType
                    Case 15, 10001
                    Case Else
                        ' Except for types 15 and 10001, the end date moves one day later: an end
                        ' of 3/31 becomes 4/1. An end equal to #12/30/1899# is left unchanged.
                        If objDateRange.EndDate <> #12/30/1899# Then objDateRange.EndDate = objDateRange.EndDate.AddDays(1)
                End Select

                For Each objRoleID In objRole.GetChildRows(objParentRelation)
                    For Each objRoleIDType In objRoleID.GetChildRows(objChildRelation)
                        Select Case objRoleIDType.Code
                            Case "LocalGuid"
                                ' A Role with any RoleID of type "LocalGuid" is marked deleted in
                                ' the output copy.
                                objRole.Delete()
                        End Select
                    Next
                Next
            Next

            If Len(strView) = 0 Then
                ' A view name is derived only when the report has no Override. Types not listed
                ' here, such as 10007, leave it empty.
                Select Case lngDataSetType
                    Case 20000     'Generic
                        strView = "Generic"
                    Case 14        'HERO_DEMOGRAPHIC
                        ' A type 14 report with AllData set gets no view here. Below, its
                        ' ModifyRead becomes "" & "Profile", which is "Profile".
                        If CType(objDataRow, ReportsDataSet.Report).AllData = False Then
                            strView = "Demographic"
                        End If
                    Case 16        'HERO_APPOINTMENT
                        strView = "Appointment"
                    Case 15        'HERO_INVOICE
                        strView = "Invoice"
                    Case 10006     'HERO_INVOICEITEM
                        strView = "InvoiceItem"
                    Case 10005     'HERO_LABITEM
                        strView = "LabItem"
                    Case 10004     'HERO_RXITEM
                        strView = "RxItem"
                    Case 101        'HERO_MRO
                        strView = "Mro"
                    Case 10001     'HERO_STATEMENT
                        strView = "Statement"
                    Case 10002     'HERO_SUMMARY
                        strView = "Summary"
                End Select
            End If
            objOutDataSet.Providers(0).ModifyRead = strView

            Select Case lngDataSetType
                Case 13        'HERO_PROVIDER
                    ' With no view and AllData set, the provider copy is stripped of Schedules and
                    ' Securities. ReadExecute then runs twice, with ModifyRead set to the Schedule
                    ' and then the Security tab's name, and both results are merged back in.
                    If Len(strView) = 0 And CType(objDataRow, ReportsDataSet.Report).AllData Then
                        Dim objProviderDataSet As ProviderDataSet

                        objProviderDataSet = mobjDataSet.Copy
                        objDataProcess = New DataProcess
                        objDataProcess.DeleteTable(objProviderDataSet.Schedules)
                        objDataProcess.DeleteTable(objProviderDataSet.Securities)
                        ' AcceptChanges after DeleteTable leaves the stripped tables empty, with
                        ' no pending deletions, before the merges.
                        objProviderDataSet.AcceptChanges()

                        objOutDataSet.Providers(0).ModifyRead = Schedule.Name
                        objProviderDataSet.Merge(ReadExecute((objDataRow Is Nothing = False), 13, objOutDataSet, 13, 19, "", ""))
                        objOutDataSet.Providers(0).ModifyRead = Security.Name
                        objProviderDataSet.Merge(ReadExecute((objDataRow Is Nothing = False), 13, objOutDataSet, 13, 19, "", ""))
                        objDataSet = objProviderDataSet
                    Else
                        objDataSet = ReadExecute((objDataRow Is Nothing = False), 13, objOutDataSet, lngDataSetType, 19, "", "")
                    End If
                Case 14        'HERO_DEMOGRAPHIC - For Profile
                    If CType(objDataRow, ReportsDataSet.Report).AllData Then
                        objOutDataSet.Providers(0).ModifyRead = strView & "Profile"
                        objDataSet = ReadExecute((objDataRow Is Nothing = False), 13, objOutDataSet, lngDataSetType, 21, Me.Text, strFilter)
                    Else
                        objDataSet = ReadExecute((objDataRow Is Nothing = False), 13, objOutDataSet, lngDataSetType, 21, Me.Text, strFilter)
                    End If
                Case 16, 15, 10006, 10005, 10004, 101, 10001, 10002, 10007     'HERO_APPOINTMENT, HERO_INVOICE, HERO_INVOICEITEM,HERO_LABITEM,HERO_RXITEM,HERO_MRO ,HERO_STATEMENT,HERO_SUMMARY,HERO_CUTOFF
                    objDataSet = ReadExecute((objDataRow Is Nothing = False), 13, objOutDataSet, lngDataSetType, 21, Me.Text, strFilter)
                Case 20000     'HERO_GENERIC
                    objDataSet = ReadExecute((objDataRow Is Nothing = False), 13, objOutDataSet, lngDataSetType, 21, Me.Text, strFilter)
                    Dim objGeneric As GenericDataSet.Generic

                    For Each objGeneric In CType(objDataSet, GenericDataSet).Generics
                        ' Each of the twenty text fields has its literal "/r/n" sequences turned
                        ' into real line breaks. For example, "a/r/nb" becomes two lines.
                        objGeneric.Field00 = Replace(objGeneric.Field00, "/r/n", vbCrLf)
                        objGeneric.Field01 = Replace(objGeneric.Field01, "/r/n", vbCrLf)
                        objGeneric.Field02 = Replace(objGeneric.Field02, "/r/n", vbCrLf)
                        objGeneric.Field03 = Replace(objGeneric.Field03, "/r/n", vbCrLf)
                        objGeneric.Field04 = Replace(objGeneric.Field04, "/r/n", vbCrLf)
                        objGeneric.Field05 = Replace(objGeneric.Field05, "/r/n", vbCrLf)
                        objGeneric.Field06 = Replace(objGeneric.Field06, "/r/n", vbCrLf)
                        objGeneric.Field07 = Replace(objGeneric.Field07, "/r/n", vbCrLf)
                        objGeneric.Field08 = Replace(objGeneric.Field08, "/r/n", vbCrLf)
                        objGeneric.Field09 = Replace(objGeneric.Field09, "/r/n", vbCrLf)
                        objGeneric.Field10 = Replace(objGeneric.Field10, "/r/n", vbCrLf)
                        objGeneric.Field11 = Replace(objGeneric.Field11, "/r/n", vbCrLf)
                        objGeneric.Field12 = Replace(objGeneric.Field12, "/r/n", vbCrLf)
                        objGeneric.Field13 = Replace(objGeneric.Field13, "/r/n", vbCrLf)
                        objGeneric.Field14 = Replace(objGeneric.Field14, "/r/n", vbCrLf)
                        objGeneric.Field15 = Replace(objGeneric.Field15, "/r/n", vbCrLf)
                        objGeneric.Field16 = Replace(objGeneric.Field16, "/r/n", vbCrLf)
                        objGeneric.Field17 = Replace(objGeneric.Field17, "/r/n", vbCrLf)
                        objGeneric.Field18 = Replace(objGeneric.Field18, "/r/n", vbCrLf)
                        objGeneric.Field19 = Replace(objGeneric.Field19, "/r/n", vbCrLf)
                    Next
            End Select
        End If

        IRecord_FetchData = objDataSet
    End Function

    Private Function IRecord_OkCOpy() As Boolean Implements HeroClass._Interface.IRecord.OkCOpy
        ' Copying is allowed only while the Demographic tab is selected.
        IRecord_OkCOpy = tabControl.SelectedTab.Equals(tabDemographic)
    End Function

    Private Function IRecord_OkDelete() As Boolean Implements HeroClass._Interface.IRecord.OkDelete
        IRecord_OkDelete = OkDeleteExecute(mobjDataSet)
    End Function

    Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements HeroClass._Interface.IRecord.Print
        ' A nonzero Providers count counts as a saved record. The result is True whether or not a
        ' report ran.
        If mobjDataSet.Providers.Count Then
            PrintExecute(intPrintType, Me.Name, Me, #12/30/1899#, #12/30/1899#, "", "", Nothing)
        Else
            MsgBox("New record.  Please save it before running a report.", MsgBoxStyle.Exclamation, Text)
        End If
        IRecord_Print = True
    End Function

    Private Function IRecord_Save() As Boolean Implements HeroClass._Interface.IRecord.Save
        Dim objDataProcess As New DataProcess
        Dim objDataSet As System.Data.DataSet
        ' Save works on a compacted copy of mobjLoadDataSet, so IRecord_Compare must have run
        ' first.
        Dim objCompactDataSet As ProviderDataSet = objDataProcess.Compact(mobjLoadDataSet.Copy)
        Dim objOutDataSet As ProviderDataSet
        Dim strProviderId As String = Nothing

        objCompactDataSet.AcceptChanges()
        objOutDataSet = objCompactDataSet.Copy
        ' The first write sends the record without Schedules. The second sends it without
        ' Securities, so each table goes out in its own write.
        objDataProcess.DeleteTable(objOutDataSet.Schedules)
        objOutDataSet.AcceptChanges()

        objDataSet = mobjDataSet
        If WriteExecute(DataSetType.Provider, objOutDataSet, Me, New FindProvider(), objDataSet, mblnOverRide, strProviderId, 0, True, 0, Nothing, False) Then
            objOutDataSet = objCompactDataSet.Copy
            objDataProcess.DeleteTable(objOutDataSet.Securities)
            objOutDataSet.AcceptChanges()

            ' The second write is skipped only when the Deleted column holds False. A null Deleted
            ' value or True both make the write run.
            If Not mobjLoadDataSet.Providers(0).IsNull("Deleted") Then
                If mobjLoadDataSet.Providers(0).Deleted = False Then
                    If WriteExecute(DataSetType.Provider, objOutDataSet, Me, New FindProvider(), objDataSet, mblnOverRide, Nothing, 12, True, 0, Nothing, False) = False Then Exit Function
                End If
            Else
                If WriteExecute(DataSetType.Provider, objOutDataSet, Me, New FindProvider(), objDataSet, mblnOverRide, Nothing, 12, True, 0, Nothing, False) = False Then Exit Function
            End If

            ' Only after every write succeeds is the record read back, by the key the first write's answer gives, so that
            ' the window and its tabs hold the server's rows with their keys, not the edited rows with temporary ones.
            objDataProcess.UnClean(mobjLoadDataSet)
            Notify(2, objDataSet, mobjLoadDataSet)
            Dim objReadDataSet As New ProviderDataSet
            objReadDataSet.Providers.AddProvider(objReadDataSet.Providers.NewProvider)
            objReadDataSet.Providers(0).ProviderId = CInt(strProviderId)
            IData_DataSet = objReadDataSet
            IRecord_Save = True
        End If
    End Function

    ''' <summary>
    ''' After the schedule is cleared and the tabs activated, mobjDataSet is replaced by an empty
    ''' set with constraints off. DisplayLabel then shows "Provider, New" and enables the provider
    ''' number, because the Providers table is empty.
    ''' </summary>
    Private Sub IRecord_Copy() Implements HeroClass._Interface.IRecord.Copy
        Dim objDataProcess As DataProcess
        Dim objRoleID As ProviderDataSet.RoleID

        CType(Schedule, IData).Clear()
        Schedule.Activate()
        Security.Activate()

        For Each objRoleID In mobjDataSet.RoleIDs
            objRoleID.Identifier = ""
        Next

        objDataProcess = New DataProcess
        ' AcceptChanges after DeleteTable leaves no pending row deletions behind.
        objDataProcess.DeleteTable(mobjDataSet.Names)
        mobjDataSet.AcceptChanges()

        CType(Demographic, IData).DataSet = Nothing
        mobjDataSet = New ProviderDataSet
        mobjDataSet.EnforceConstraints = False

        DisplayLabel()
    End Sub

    Private Sub IRecord_Refresh() Implements HeroClass._Interface.IRecord.Refresh
        RefreshExecute(mobjDataSet, Me)
    End Sub

    Private Sub IRecord_Undo() Implements HeroClass._Interface.IRecord.Undo
        ' Only the tabs lose their data. mobjDataSet is kept, so the label is rebuilt from the
        ' record as last read.
        CType(Demographic, IData).DataSet = Nothing
        CType(Schedule, IData).DataSet = Nothing
        CType(Security, IData).DataSet = Nothing
        DisplayLabel()
    End Sub
#End Region

    ''' <summary>
    ''' Builds the header from the description plus the identifier of the first RoleID whose type is
    ''' not "LocalGuid", for example "A, B - 1234". A "LocalGuid" type elsewhere turns on
    ''' blnLocalExist.
    ''' </summary>
    Private Sub DisplayLabel()
        Dim objRoleID As ProviderDataSet.RoleID
        Dim objParentRelation As System.Data.DataRelation
        Dim blnLocalExist As Boolean
        Dim blnName As Boolean
        Dim strText As String
        Dim objRoleIDType As ProviderDataSet.RoleIDType

        strText = IRecord_Description()
        objParentRelation = CType(mobjDataSet.RoleIDs, System.Data.DataTable).ChildRelations(1)
        For Each objRoleID In mobjDataSet.RoleIDs
            For Each objRoleIDType In objRoleID.GetChildRows(objParentRelation)
                Select Case objRoleIDType.Code
                    Case "LocalGuid"
                        If blnLocalExist = False Then blnLocalExist = True
                    Case Else
                        If blnName = False Then strText &= " - " & objRoleID.Identifier
                        blnName = True
                End Select
            Next
        Next

        lblMain.Text = strText
        RefreshTree(Me)
        ' The provider number can be edited when a LocalGuid identifier exists or the record has
        ' no Providers row.
        Demographic.lblProviderNo.Enabled = blnLocalExist Or mobjDataSet.Providers.Count = 0
        Demographic.txtProviderNo.Enabled = Demographic.lblProviderNo.Enabled
    End Sub
End Class
