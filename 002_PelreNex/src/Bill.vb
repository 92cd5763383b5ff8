' Hosts a bill form that pairs an Invoice view and an InvoiceStatus view inside a tab control, and
' exposes them through the shared record interfaces. Data arrives through the IData.DataSet
' setter, which reads the invoice with ReadExecute into mobjDataSet, clears Invoice and passes the
' incoming set to InvoiceStatus. IRecord_FetchData then merges status data into mobjDataSet once
' per load, guarded by mblnFetchDataInvoiceStatus. IRecord_Compare copies mobjDataSet into
' mobjLoadDataSet and loads that copy into Invoice, and Save and Delete work on that copy, so
' Compare has to run before either of them. After a successful write, Save sends notifications,
' applies the returned invoice number and refreshes the label and tree.
Imports Microsoft.Win32

Imports HeroClass
Imports HeroClass.Utility
Imports HeroClass._Interface
Partial Public Class Bill
    Inherits System.Windows.Forms.Form
    Implements HeroClass._Interface.IData
    Implements HeroClass._Interface.IDatas
    Implements HeroClass._Interface.INotify
    Implements HeroClass._Interface.IPatient
    Implements HeroClass._Interface.IDefault
    Implements HeroClass._Interface.IRecord

    ''' <summary>
    ''' Filled by Appointment and used in Save to close the appointment this bill came from.
    ''' </summary>
    Dim mobjProviderDataSet As ProviderDataSet
    Dim mobjAppointmentsDataSet As AppointmentsDataSet
    Dim mobjAppointment As AppointmentsDataSet.Appointment
    Dim mobjAppointments As Appointments
    ''' <summary>
    ''' True while IRecord_Refresh runs, so any DataSet assignment made during that call reads with
    ''' OperationType.Refresh instead of OperationType.Report.
    ''' </summary>
    Dim mblnOnRefresh As Boolean
    ''' <summary>
    ''' Set by IRecord_Delete; from then on IRecord_Compare returns False.
    ''' </summary>
    Dim mblnDeleted As Boolean
    ''' <summary>
    ''' Passed to WriteExecute in Save as the override argument.
    ''' </summary>
    Dim mblnOverRide As Boolean
    ''' <summary>
    ''' Makes the status merge in IRecord_FetchData happen once; IData_Clear and IRecord_Refresh
    ''' reset it.
    ''' </summary>
    Dim mblnFetchDataInvoiceStatus As Boolean
    ''' <summary>
    ''' Baseline invoice data as last read or saved; it feeds the description, the read key and the
    ''' copies made by Compare.
    ''' </summary>
    Dim mobjDataSet As InvoiceDataSet
    ''' <summary>
    ''' Working copy built by IRecord_Compare and edited through Invoice; Save and Delete write from
    ''' it.
    ''' </summary>
    Dim mobjLoadDataSet As InvoiceDataSet

    Public WriteOnly Property _Date() As Date
        Set(ByVal Value As Date)
            Invoice._Date = Value
        End Set
    End Property

    ''' <summary>
    ''' When an appointment set is supplied, a successful Save closes that appointment through
    ''' DayView.CloseAppointment and then drops the reference.
    ''' </summary>
    Public Sub Appointment(ByVal objProviderDataSet As ProviderDataSet, ByVal objAppointmentsDataSet As AppointmentsDataSet, _
            ByVal objAppointment As AppointmentsDataSet.Appointment, ByVal objAppointments As Appointments)
        mobjProviderDataSet = objProviderDataSet
        mobjAppointmentsDataSet = objAppointmentsDataSet
        mobjAppointment = objAppointment
        mobjAppointments = objAppointments
    End Sub

    ''' <summary>
    ''' Opens the application key under HKLM read-only; the caller disposes it through Using.
    ''' </summary>
    Private ReadOnly Property RegistryKeyLocalMachine() As RegistryKey
        Get
            Return Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

    Private Sub Bill_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        HeroApplication.CloseForm(Me)
    End Sub

    Private Sub Bill_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' HeroApplication decides whether the form may close; True cancels the close.
        e.Cancel = HeroApplication.ClosingForm(Me)
    End Sub

    Private Sub Bill_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The tab control fills the client width and the height left below its own top offset.
        tabControl.Width = Me.ClientSize.Width
        tabControl.Height = Me.ClientSize.Height - tabControl.Top

        ' Resizing through HeroApplication happens only when the form is an MDI child.
        If Not (Me.MdiParent Is Nothing) Then
            HeroApplication.ResizeForm(Me)
        End If
    End Sub

    Private Sub tabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabControl.SelectedIndexChanged
        ' The status view is activated each time its tab is selected.
        If tabControl.SelectedTab.Equals(tabInvoiceStatus) Then
            InvoiceStatus.Activate()
        End If
    End Sub

    Private Property IData_DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get
            IData_DataSet = mobjDataSet
        End Get
        Set(ByVal Value As System.Data.DataSet)
            ' A patient data set goes straight to the Invoice view and leaves mobjDataSet
            ' untouched.
            If TypeOf Value Is PatientsDataSet Then
                CType(Invoice, HeroClass._Interface.IData).DataSet = Value
                Return
            End If

            ' Any other set is treated as the read key; the result replaces mobjDataSet.
            mobjDataSet = ReadExecute(False, 1002, Value, 15, CInt(IIf(mblnOnRefresh, OperationType.Refresh, _
                    OperationType.Report)), "", "")
            ' Invoice is emptied here and is loaded again later through IRecord_Compare;
            ' InvoiceStatus receives the raw key.
            CType(Invoice, HeroClass._Interface.IData).DataSet = Nothing
            CType(InvoiceStatus, HeroClass._Interface.IData).DataSet = Value
            DisplayLabel()
        End Set
    End Property

    ''' <summary>
    ''' Clearing also lowers the fetch flag, so the next IRecord_FetchData reads status data again.
    ''' </summary>
    Private Sub IData_Clear() Implements HeroClass._Interface.IData.Clear
        CType(InvoiceStatus, HeroClass._Interface.IData).Clear()
        mblnFetchDataInvoiceStatus = False
    End Sub

    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
    End Sub

    ''' <summary>
    ''' Builds a read key from mobjDataSet: one Invoice row, with one InvoiceNo child carrying the
    ''' site invoice number and one SiteNo child carrying the registry SiteNo value. If mobjDataSet
    ''' has no invoices, the set comes back empty.
    ''' </summary>
    Private ReadOnly Property DataSet() As System.Data.DataSet Implements HeroClass._Interface.IDatas.DataSet
        Get
            Dim objDataSet As New InvoicesDataSet
            Dim objBillDataSet As InvoiceDataSet.InvoiceNo
            Dim objInvoiceNo As InvoicesDataSet.Invoice
            Dim objInvoiceNos As InvoicesDataSet.InvoiceNo
            Dim objSiteNos As InvoicesDataSet.SiteNo

            ' Constraints are off because the new rows fill only the key columns.
            objDataSet.EnforceConstraints = False
            If (mobjDataSet.Invoices.Count <> 0) Then
                objInvoiceNo = objDataSet.Invoices.NewInvoice()
                objDataSet.Invoices.AddInvoice(objInvoiceNo)

                objInvoiceNos = objDataSet.InvoiceNos.NewInvoiceNo()
                objInvoiceNos.SetParentRow(objInvoiceNo)
                objDataSet.InvoiceNos.AddInvoiceNo(objInvoiceNos)

                ' If there are several InvoiceNos rows the last one wins; with none, SiteInvoiceNo
                ' keeps its default.
                For Each objBillDataSet In mobjDataSet.InvoiceNos
                    objInvoiceNos.SiteInvoiceNo = objBillDataSet.SiteInvoiceNo
                Next

                objSiteNos = objDataSet.SiteNos.NewSiteNo()
                objSiteNos.SetParentRow(objInvoiceNo)
                objDataSet.SiteNos.AddSiteNo(objSiteNos)

                Using objRegistryKey As RegistryKey = RegistryKeyLocalMachine
                    objSiteNos._NameSpace = CStr(objRegistryKey.GetValue("SiteNo"))
                End Using
            End If

            Return objDataSet
        End Get
    End Property

    ''' <summary>
    ''' Notification type 1 refreshes only when IRecord_Compare returns False; the Compare call also
    ''' rebuilds mobjLoadDataSet as a side effect.
    ''' </summary>
    Private Sub INotify_Notify(ByVal intNotifyType As Integer, ByVal objNewDataSet As System.Data.DataSet, ByVal objOldDataSet As System.Data.DataSet) Implements HeroClass._Interface.INotify.Notify
        Select Case intNotifyType
            Case 1
                If Not (IRecord_Compare()) Then
                    IRecord_Refresh()
                End If
        End Select
    End Sub

    Private ReadOnly Property IPatient_PatientsDataSet() As HeroClass.PatientsDataSet Implements HeroClass._Interface.IPatient.PatientsDataSet
        Get
            Return CType(Invoice, HeroClass._Interface.IPatient).PatientsDataSet
        End Get
    End Property

    ''' <summary>
    ''' True when the record is not deleted and either Invoice has ReReplicate set while the first
    ''' table of the copy has rows, or DataProcess.Compare returns True for the copy. For example,
    ''' after IRecord_Delete the result is False whatever the data holds.
    ''' </summary>
    Private Function IRecord_Compare() As Boolean Implements HeroClass._Interface.IRecord.Compare
        ' The Invoice view writes into a separate copy, so mobjDataSet stays as the unedited
        ' baseline.
        mobjLoadDataSet = mobjDataSet.Copy()
        CType(Invoice, HeroClass._Interface.IData).LoadDataSet(mobjLoadDataSet)

        Return Not mblnDeleted And ((Invoice.ReReplicate And _
                Not (mobjLoadDataSet.Tables(0).Rows.Count = 0)) Or (New DataProcess().Compare(mobjLoadDataSet)))
    End Function

    ''' <summary>
    ''' Uses mobjLoadDataSet from the last Compare: every Problem row is flagged Deleted and
    ''' mblnDeleted is set before DeleteExecute.
    ''' </summary>
    Private Function IRecord_Delete() As Boolean Implements HeroClass._Interface.IRecord.Delete
        Dim objProblemClassDataSet As InvoiceDataSet.Problem

        For Each objProblemClassDataSet In mobjLoadDataSet.Problems
            objProblemClassDataSet.Deleted = True
        Next

        mblnDeleted = True
        Return DeleteExecute(mobjLoadDataSet, Me)
    End Function

    ''' <summary>
    ''' For each InvoiceNo row the text restarts from that row's number, so the last row decides the
    ''' result. Number 1045 with patient Smith, John gives "1045 - Smith, J". Several patient names
    ''' are joined with no separator. With no rows, or an empty result, the text is "Bill, New".
    ''' </summary>
    Private Function IRecord_Description() As String Implements HeroClass._Interface.IRecord.Description
        Dim objInvoiceNo As InvoiceDataSet.InvoiceNo
        Dim strDescription As String
        Dim objPatientClassDataSet As PatientsDataSet.Name

        For Each objInvoiceNo In mobjDataSet.InvoiceNos
            strDescription = objInvoiceNo.SiteInvoiceNo
            ' A nonzero length converts to True, which adds the separator.
            If Len(strDescription) Then
                strDescription = strDescription & " - "
            End If

            If Not (Invoice.PatientDataSet Is Nothing) Then
                For Each objPatientClassDataSet In Invoice.PatientDataSet.Names
                    strDescription = strDescription & objPatientClassDataSet.LastName & ", " & Mid(objPatientClassDataSet.FirstName, 1, 1)
                Next
            End If
        Next

        If Len(strDescription) = 0 Then
            strDescription = "Bill, New"
        End If

        Return strDescription
    End Function

    ''' <summary>
    ''' Chooses a read by the report row. Override text triggers a report read marked with that
    ''' text. AllData triggers a refresh read marked with Invoice's name. Otherwise there is an
    ''' optional refresh read, followed by a status merge for view index -1 or 1.
    ''' </summary>
    Private Function IRecord_FetchData(ByVal objDataRow As System.Data.DataRow, _
            ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, _
            ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements HeroClass._Interface.IRecord.FetchData
        Dim objInvoicesDataSet As InvoicesDataSet

        objInvoicesDataSet = DataSet
        ' When no branch assigns a result, the current mobjDataSet is returned.
        IRecord_FetchData = mobjDataSet

        ' The row is cast to ReportsDataSet.Report, so a report row is expected whenever
        ' objDataRow is not Nothing.
        If Not (objDataRow Is Nothing) AndAlso Len(CType(objDataRow, ReportsDataSet.Report).Override) Then
            IRecord_FetchData = New System.Data.DataSet
            objInvoicesDataSet.Invoices(0).ModifyRead = CType(objDataRow, ReportsDataSet.Report).Override
            IRecord_FetchData = ReadExecute(Not (objDataRow Is Nothing), 1002, objInvoicesDataSet, 15, OperationType.Report, Me.Text, "")
        ElseIf Not (objDataRow Is Nothing) AndAlso CType(objDataRow, ReportsDataSet.Report).AllData Then
            objInvoicesDataSet.Invoices(0).ModifyRead = Invoice.Name
            IRecord_FetchData = ReadExecute(Not (objDataRow Is Nothing), 1002, objInvoicesDataSet, 15, OperationType.Refresh, "", "")
        Else
            If Not (objDataRow Is Nothing) Then
                IRecord_FetchData = ReadExecute(Not (objDataRow Is Nothing), 1002, objInvoicesDataSet, 15, OperationType.Refresh, "", "")
            End If

            ' Only view index -1 or 1 loads status data; other indexes return without merging.
            Select Case intViewIndex
                Case -1, 1
                    If Not (mblnFetchDataInvoiceStatus) Then
                        mblnFetchDataInvoiceStatus = True

                        ' The Count check protects Invoices(0) when the key is empty for a new
                        ' bill.
                        If objInvoicesDataSet.Invoices.Count <> 0 Then
                            objInvoicesDataSet.Invoices(0).ModifyRead = InvoiceStatus.Name
                        End If

                        ' The status rows are merged into mobjDataSet, then accepted, so they
                        ' count as unchanged baseline for later comparisons.
                        mobjDataSet.Merge(ReadExecute(Not (objDataRow Is Nothing), 1002, objInvoicesDataSet, 15, intOperation, "", ""))
                        Invoice.SetCloseAppointment()
                        mobjDataSet.AcceptChanges()
                    End If
            End Select
        End If
    End Function
    ''' <summary>
    ''' Copying is allowed only while the Invoice tab is selected.
    ''' </summary>
    Private Function IRecord_OkCOpy() As Boolean Implements HeroClass._Interface.IRecord.OkCOpy
        Return (tabControl.SelectedTab.Equals(tabInvoice))
    End Function
    Private Function IRecord_OkDelete() As Boolean Implements HeroClass._Interface.IRecord.OkDelete
        Return OkDeleteExecute(mobjDataSet)
    End Function

    ''' <summary>
    ''' Prints when there is at least one invoice row and warns otherwise; the result is True in
    ''' both cases.
    ''' </summary>
    Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements HeroClass._Interface.IRecord.Print
        If mobjDataSet.Invoices.Count Then
            PrintExecute(intPrintType, Me.Name, Me, #12/30/1899#, #12/30/1899#, "", "", Nothing)
        Else
            MsgBox("New record.  Please save it before running a report.", CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, MsgBoxStyle), Me.Text)
        End If

        Return True
    End Function

    Private Function IRecord_Save() As Boolean Implements HeroClass._Interface.IRecord.Save
        Dim objDataSet As System.Data.DataSet
        Dim objBillDataSet As InvoiceDataSet.Status
        Dim strCode As String
        Dim strInvoiceNo As String
        Dim objBillClassDataSet As InvoiceDataSet.Invoice
        Dim objUserDataSet As InvoiceDataSet.User
        Dim objDomainDataSet As InvoiceDataSet.Domain

        ' Stamps the first invoice of the working copy with a User row from Proxy.User, and with a
        ' Domain row when Proxy.Domain is not empty.
        If (mobjLoadDataSet.Invoices.Count) Then
            objBillClassDataSet = mobjLoadDataSet.Invoices(0)

            objUserDataSet = mobjLoadDataSet.Users.NewUser()
            objUserDataSet.SetParentRow(objBillClassDataSet)
            mobjLoadDataSet.Users.AddUser(objUserDataSet)
            objUserDataSet.Code = Proxy.User
            objUserDataSet.CodeTable = "USER"

            If Len(Proxy.Domain) Then
                objDomainDataSet = mobjLoadDataSet.Domains.NewDomain()
                objDomainDataSet.SetParentRow(objBillClassDataSet)
                mobjLoadDataSet.Domains.AddDomain(objDomainDataSet)
                objDomainDataSet.Code = Proxy.Domain
                objDomainDataSet.CodeTable = "DOMAIN"
            End If
        End If

        ' Takes the last status code. Unless it or the last site status code is "Archive", every
        ' status row becomes "Correct". For example, status "Open" with an empty site status gives
        ' "Correct", while status "Archive" stays unchanged.
        For Each objBillDataSet In mobjLoadDataSet.Statuses
            strCode = objBillDataSet.Code
        Next
        If Not (strCode = "Archive") Then
            Dim objSiteStatusDataSet As InvoiceDataSet.SiteStatus
            Dim strSiteCode As String
            For Each objSiteStatusDataSet In mobjLoadDataSet.SiteStatuses
                strSiteCode = objSiteStatusDataSet.Code
            Next
            If Not (strSiteCode = "Archive") Then
                For Each objBillDataSet In mobjLoadDataSet.Statuses
                    objBillDataSet.Code = "Correct"
                Next
            End If
        End If
        ' objDataSet starts as the current data; after the write it is sent out as the new set,
        ' with mobjDataSet as the old one, and then becomes mobjDataSet.
        objDataSet = mobjDataSet
        If WriteExecute(DataSetType.Invoice, mobjLoadDataSet, Me, Nothing, objDataSet, mblnOverRide, strInvoiceNo, 0, False, 0, Nothing, False) Then
            If Not (mobjAppointmentsDataSet Is Nothing) Then
                DayView.CloseAppointment(mobjProviderDataSet, mobjAppointmentsDataSet, mobjAppointment, mobjAppointments, objDataSet)
            End If
            ' Cleared so later saves do not close the appointment a second time.
            mobjAppointmentsDataSet = Nothing

            ' Notifications 5, 14 and 0 go out in that order, while mobjDataSet still holds the
            ' old data.
            HeroApplication.Notify(5, objDataSet, mobjDataSet)
            HeroApplication.Notify(14, objDataSet, mobjDataSet)
            HeroApplication.Notify(0, objDataSet, mobjDataSet)

            mobjDataSet = objDataSet
            ' A non-empty invoice number is copied to the label, to every InvoiceNo row and to
            ' every Problem row, then accepted so it does not show up as an edit.
            If Len(strInvoiceNo) Then
                Dim objInvoiceNo As InvoiceDataSet.InvoiceNo
                Dim objProblem As InvoiceDataSet.Problem
                Invoice.lblInvoiceNo.Text = strInvoiceNo
                For Each objInvoiceNo In mobjDataSet.InvoiceNos
                    objInvoiceNo.SiteInvoiceNo = strInvoiceNo
                Next
                For Each objProblem In mobjDataSet.Problems
                    objProblem.InvoiceNo = strInvoiceNo
                Next
                mobjDataSet.AcceptChanges()
            End If

            DisplayLabel()
            Invoice.DisplayStatus(mobjDataSet)

            ' Indexes Invoices(0), so a saved set is expected to hold an invoice row; the
            ' ReReplicate flag is cleared on both the view and the data.
            If mobjDataSet.Invoices(0).ReReplicate Then
                Invoice.ReReplicate = False
                mobjDataSet.Invoices(0).ReReplicate = False
                mobjDataSet.AcceptChanges()
            End If

            ' The Invoice view can ask for a full refresh after saving.
            If (Invoice.DoRefresh) Then
                IRecord_Refresh()
            End If

            Return True
        End If
    End Function

    ''' <summary>
    ''' Turns the shown record into a new unsaved one. The invoice number and site status codes are
    ''' cleared, FmsStatuses rows are deleted and the status is redisplayed. mobjDataSet is then
    ''' replaced by an empty set, so the description becomes "Bill, New" and the next save writes a
    ''' new record.
    ''' </summary>
    Private Sub IRecord_Copy() Implements HeroClass._Interface.IRecord.Copy
        Dim objDataProcess As DataProcess
        Dim objSiteStatus As HeroClass.InvoiceDataSet.SiteStatus
        Invoice.lblInvoiceNo.Text = String.Empty
        For Each objSiteStatus In mobjDataSet.SiteStatuses
            objSiteStatus.Code = String.Empty
        Next
        objDataProcess = New DataProcess()
        objDataProcess.DeleteTable(mobjDataSet.FmsStatuses)
        mobjDataSet.AcceptChanges()
        Invoice.DisplayStatus(mobjDataSet)
        mobjDataSet = New InvoiceDataSet
        mobjDataSet.EnforceConstraints = False
        IData_Clear()
        DisplayLabel()
    End Sub

    Private Sub IRecord_Refresh() Implements HeroClass._Interface.IRecord.Refresh
        ' The flag is reset so status data is fetched again after the refresh.
        mblnFetchDataInvoiceStatus = False
        mblnOnRefresh = True
        RefreshExecute(DataSet, Me)
        mblnOnRefresh = False
    End Sub

    ''' <summary>
    ''' Only the Invoice view is cleared; mobjDataSet keeps the last loaded data.
    ''' </summary>
    Private Sub IRecord_Undo() Implements HeroClass._Interface.IRecord.Undo
        CType(Invoice, HeroClass._Interface.IData).DataSet = Nothing
        DisplayLabel()
    End Sub

    Private Function IDefault_SetDefault(ByVal blnSet As Boolean, ByRef blnFromPatient As Boolean, ByRef strPath As String, ByRef strKey As String, ByRef objValue As Object) As String Implements HeroClass._Interface.IDefault.SetDefault
        ' Default handling is passed straight to the Invoice view.
        Return CType(Invoice, HeroClass._Interface.IDefault).SetDefault(blnSet, blnFromPatient, strPath, strKey, objValue)
    End Function

    ''' <summary>
    ''' Sets the header from IRecord_Description, then asks HeroApplication to refresh the tree for
    ''' this form.
    ''' </summary>
    Private Sub DisplayLabel()
        lblMain.Text = IRecord_Description()
        HeroApplication.RefreshTree(Me)
    End Sub
End Class
