' Lists referrals for one chosen provider, filtered by status, type, printed flag and a date
' range, and opens a chosen referral in its own form. Filter changes, provider picks, Undo and
' Refresh only start objTimer. Its Tick builds a request with Datas, reads it synchronously into
' mobjDataSet and calls DataLoad, which fills the grid and caption. Notify takes a second path: it
' runs the same request asynchronously, and ProxyCallBack marshals the result to the UI thread.
' The grid shows rows in reverse of the data set, and sorting is turned off, so Open can map a
' grid row back to its referral.
Imports System.Xml

Public Class Referrals
    Implements HeroClass._Interface.INotify, HeroClass._Interface.IRecord

    ''' <summary>
    ''' Current result; Nothing means no result, and DataLoad then shows zero rows.
    ''' </summary>
    Private mobjDataSet As HeroClass.ReferralsDataSet
    ''' <summary>
    ''' Provider whose referrals are listed; with Nothing, no query runs.
    ''' </summary>
    Private mobjProviderDataSet As HeroClass.ProviderDataSet
    ''' <summary>
    ''' Base caption saved at load, so DataLoad can add a count each time without stacking earlier
    ''' ones.
    ''' </summary>
    Private mstrCaption As String

    ''' <summary>
    ''' A result of this size or more is treated as possibly truncated: the caption gets a "+" and
    ''' cmdMore is enabled.
    ''' </summary>
    Private Const MaxReferralCount As Integer = 500
    Private Const InsetLabel As Integer = 6
    Private Const DefaultIndexStatus As Integer = 0
    Private Const DefaultIndexType As Integer = 3
    Private Const DefaultIndexPrinted As Integer = 2
    Private Const GridVersion As Integer = 1002

    ''' <summary>
    ''' Must follow the column order added in ctlGrid_BuildLayout.
    ''' </summary>
    Private Enum ColumnIndex
        ReferralDate
        LastName
        FirstName
    End Enum

    Private Delegate Sub ProxyInvoke(ByVal objAsyncResult As System.IAsyncResult)

    ''' <summary>
    ''' Builds a request data set with a single Referral row marked "ByRole" and one child row each
    ''' for role ID, site number, status, type, printed code and date range. Constraints stay off,
    ''' so these partial rows can be added without checks. Both the timer path and the Notify path
    ''' use it.
    ''' </summary>
    Public Shared Function Datas(ByVal objProviderDataSet As HeroClass.ProviderDataSet, ByVal strStatus As String, ByVal strType As String, ByVal strPrinted As String, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date) As DataSet

        Dim objDataSet As New HeroClass.ReferralsDataSet
        Dim objReferralRow As HeroClass.ReferralsDataSet.Referral
        Dim objRoleIDRow As HeroClass.ReferralsDataSet.RoleID
        Dim objProviderRoleIDRow As HeroClass.ProviderDataSet.RoleID
        Dim objSiteNoRow As HeroClass.ReferralsDataSet.SiteNo
        Dim objStatusRow As HeroClass.ReferralsDataSet.Status
        Dim objTypeRow As HeroClass.ReferralsDataSet.[Type]
        Dim objPrintedRow As HeroClass.ReferralsDataSet.Printed
        Dim objDateRangeRow As HeroClass.ReferralsDataSet.DateRange

        objDataSet.EnforceConstraints = False
        objReferralRow = objDataSet.Referrals.NewReferral
        objDataSet.Referrals.AddReferral(objReferralRow)
        objReferralRow.ModifyRead = "ByRole"

        objRoleIDRow = objDataSet.RoleIDs.NewRoleID
        objRoleIDRow.SetParentRow(objReferralRow)
        objDataSet.RoleIDs.AddRoleID(objRoleIDRow)
        ' The assignment is overwritten on each pass, so the request carries the provider's last
        ' role ID.
        For Each objProviderRoleIDRow In objProviderDataSet.RoleIDs
            objRoleIDRow.Identifier = objProviderRoleIDRow.Identifier
        Next

        objSiteNoRow = objDataSet.SiteNos.NewSiteNo
        objSiteNoRow.SetParentRow(objReferralRow)
        objDataSet.SiteNos.AddSiteNo(objSiteNoRow)
        ' The site number comes from the "SiteNo" value under the application's HKEY_LOCAL_MACHINE
        ' key.
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
            objSiteNoRow._NameSpace = objKey.GetValue("SiteNo")
        End Using

        objStatusRow = objDataSet.Statuses.NewStatus
        objStatusRow.SetParentRow(objReferralRow)
        objDataSet.Statuses.AddStatus(objStatusRow)
        objStatusRow.Code = strStatus

        objTypeRow = objDataSet.Types.NewType
        objTypeRow.SetParentRow(objReferralRow)
        objDataSet.Types.AddType(objTypeRow)
        objTypeRow.Code = strType

        objPrintedRow = objDataSet.Printeds.NewPrinted
        objPrintedRow.SetParentRow(objReferralRow)
        objDataSet.Printeds.AddPrinted(objPrintedRow)
        objPrintedRow.Code = strPrinted

        objDateRangeRow = objDataSet.DateRanges.NewDateRange
        objDateRangeRow.SetParentRow(objReferralRow)
        objDataSet.DateRanges.AddDateRange(objDateRangeRow)
        objDateRangeRow.BegDate = dtmBegDate
        objDateRangeRow.EndDate = dtmEndDate

        Return objDataSet

    End Function

    ''' <summary>
    ''' Each call opens a new key handle, and callers dispose it through Using.
    ''' </summary>
    Private Shared ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

    Private Sub DataLoad()

        Dim intCount As Integer

        If Not mobjDataSet Is Nothing Then intCount = mobjDataSet.Referrals.Count
        ctlGrid.LoadData(intCount)
        ' With 37 rows the caption reads mstrCaption & " (37)"; with 500 it reads " (500+)". With
        ' 0 the caption gets no suffix.
        Me.Text = mstrCaption & IIf(intCount <> 0, " (" & intCount & IIf(intCount < MaxReferralCount, ")", "+)"), "")
        cmdMore.Enabled = intCount >= MaxReferralCount

    End Sub

    Private Sub DisplayProvider()

        Dim strProvider As String
        Dim objNameRow As HeroClass.ProviderDataSet.Name
        Dim objRoleIDRow As HeroClass.ProviderDataSet.RoleID

        ' The name comes from the last Name row, and each role ID is then appended, giving "Last,
        ' First - ID".
        If Not mobjProviderDataSet Is Nothing Then
            For Each objNameRow In mobjProviderDataSet.Names
                strProvider = objNameRow.LastName & ", " & objNameRow.FirstName
            Next
            For Each objRoleIDRow In mobjProviderDataSet.RoleIDs
                strProvider = strProvider & " - " & objRoleIDRow.Identifier
            Next
        End If

        lblProvider.Text = strProvider

    End Sub

    ''' <summary>
    ''' Returns False when no provider is selected. A missing data set counts as covered, so a
    ''' change with only a new or only an old side still causes a reload.
    ''' </summary>
    Private Function IsCovered(ByVal objDataSet As DataSet) As Boolean

        Dim objReferralDataSet As HeroClass.ReferralDataSet
        Dim objRoleIDRow As HeroClass.ReferralDataSet.RoleID

        If Not mobjProviderDataSet Is Nothing Then
            If objDataSet Is Nothing Then
                Return True
            Else
                objReferralDataSet = objDataSet
                For Each objRoleIDRow In objReferralDataSet.RoleIDs
                    ' Only the provider's last role ID is compared, as in the request. Any match
                    ' among the changed referral's role IDs counts as covered.
                    IsCovered = IsCovered Or mobjProviderDataSet.RoleIDs(mobjProviderDataSet.RoleIDs.Count - 1).Identifier = objRoleIDRow.Identifier
                Next
            End If
        End If

    End Function

    Private Sub ProxyCallBack(ByVal objAsyncResult As IAsyncResult)

        ' The async callback may run off the UI thread, so the form's Invoke moves the work onto
        ' it before any control is touched.
        Invoke(New ProxyInvoke(AddressOf objProxyInvoke), New Object() {objAsyncResult})

    End Sub

    Private Sub objProxyInvoke(ByVal objAsyncResult As IAsyncResult)

        Dim objDataProcess As HeroClass.DataProcess

        ' If EndExecute or ReadXml throws, mobjDataSet is left empty or partly filled, and
        ' DataLoad still runs after the message.
        mobjDataSet = Nothing

        Try

            mobjDataSet = New HeroClass.ReferralsDataSet
            mobjDataSet.EnforceConstraints = False
            mobjDataSet.ReadXml(New XmlNodeReader(DirectCast(objAsyncResult.AsyncState, HeroClass.Proxy).EndExecute(objAsyncResult).Data))

            objDataProcess = New HeroClass.DataProcess
            objDataProcess.UnClean(mobjDataSet, False)

        Catch e As Exception

            MsgBox(e.Message, MsgBoxStyle.Critical, Text)

        End Try

        DataLoad()

    End Sub

    Private Sub Referrals_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        HeroApplication.CloseForm(Me)
    End Sub

    Private Sub Referrals_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Saved before IRecord_Undo, which starts the first query and so changes the caption.
        mstrCaption = MyBase.Text
        IRecord_Undo()
    End Sub

    Private Sub Referrals_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Stretches the label to the right edge, less a 6-pixel inset; the grid fills the width
        ' and everything below its top.
        lblProvider.Width = Me.ClientSize.Width - lblProvider.Left - InsetLabel
        ctlGrid.Width = Me.ClientSize.Width
        ctlGrid.Height = Me.ClientSize.Height - ctlGrid.Top
        If Not Me.MdiParent Is Nothing Then HeroApplication.ResizeForm(Me)
    End Sub

    Private Sub cbo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboType.SelectedIndexChanged, cboStatus.SelectedIndexChanged, cboPrinted.SelectedIndexChanged

        ' Only starts the timer. The query runs at the next Tick, which stops the timer, so
        ' several changes made before it fire lead to one fetch.
        objTimer.Start()

    End Sub

    ''' <summary>
    ''' Enabled only when the result holds at least MaxReferralCount rows, so row 0 exists. Moving
    ''' the end date to that row's date re-queries from there.
    ''' </summary>
    Private Sub cmdMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMore.Click
        dtpEndDate.Value = mobjDataSet.Referrals(0).ReferralDate
        objTimer.Start()
    End Sub

    Private Sub cmdProvider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProvider.Click

        ' The finder is seeded with the current provider. Only OK replaces it, then shows the new
        ' provider and re-queries, and the dialog is disposed either way.
        Dim frmProviders As FindProvider
        frmProviders = New FindProvider
        frmProviders.ProviderOnly = True
        frmProviders.Referred = True
        frmProviders.Wild = True
        DirectCast(frmProviders, HeroClass._Interface.IData).DataSet = mobjProviderDataSet
        If frmProviders.ShowDialog(Me) = DialogResult.OK Then
            mobjProviderDataSet = DirectCast(frmProviders, HeroClass._Interface.IData).DataSet
            DisplayProvider()
            objTimer.Start()
        End If
        frmProviders.Dispose()

    End Sub

    Private Sub dtpBegDate_ValueChanged() Handles dtpBegDate.ValueChanged
        objTimer.Start()
    End Sub

    Private Sub dtpEndDate_ValueChanged() Handles dtpEndDate.ValueChanged
        objTimer.Start()
    End Sub

    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Date", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Last", Nothing, 120, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "First", Nothing, 90, 0, False, False, False, False, False, Nothing))

    End Sub

    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Me.Name
    End Sub

    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad

        Dim intRow As Integer
        Dim objRelation As DataRelation
        Dim objReferralRow As HeroClass.ReferralsDataSet.Referral
        Dim objPatientNameRow As HeroClass.ReferralsDataSet.PatientName
        Dim objReferralDataRows() As DataRow
        Dim intReferral As Integer

        ' Child relation 2 links each referral to its patient name rows; if there are several, the
        ' last one's name is shown.
        objRelation = mobjDataSet.Referrals.ChildRelations(2)
        intRow = mobjDataSet.Referrals.Count

        For Each objReferralRow In mobjDataSet.Referrals

            ' Fills the grid bottom-up: with 3 referrals, data set row 0 goes to grid row 2 and
            ' row 2 to grid row 0.
            intRow -= 1
            ctlGrid(intRow, ColumnIndex.ReferralDate, False) = objReferralRow.ReferralDate

            objReferralDataRows = objReferralRow.GetChildRows(objRelation)
            For intReferral = 0 To objReferralDataRows.Length - 1
                objPatientNameRow = objReferralDataRows(intReferral)
                ctlGrid(intRow, ColumnIndex.LastName, False) = objPatientNameRow.LastName
                ctlGrid(intRow, ColumnIndex.FirstName, False) = objPatientNameRow.FirstName
            Next

        Next

    End Sub

    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open

        Dim objReferralDataSet As New HeroClass.ReferralsDataSet
        Dim objReferralRow As HeroClass.ReferralsDataSet.Referral
        Dim objReferralNoRow As HeroClass.ReferralsDataSet.ReferralNo
        Dim objReferralNoDataRow As HeroClass.ReferralsDataSet.ReferralNo
        Dim objReferralDataRows() As DataRow
        Dim objRelation As DataRelation
        Dim intReferral As Integer

        objReferralDataSet.EnforceConstraints = False
        objReferralRow = objReferralDataSet.Referrals.NewReferral
        objReferralDataSet.Referrals.AddReferral(objReferralRow)
        objReferralNoRow = objReferralDataSet.ReferralNos.NewReferralNo
        objReferralNoRow.SetParentRow(objReferralRow)
        objReferralDataSet.ReferralNos.AddReferralNo(objReferralNoRow)

        ' Child relation 0 holds the referral number rows, and the last identifier is kept. The
        ' index reverses the grid order: with Count 3, grid row 0 maps to data set row 2.
        objRelation = mobjDataSet.Referrals.ChildRelations(0)
        objReferralDataRows = mobjDataSet.Referrals(mobjDataSet.Referrals.Count - ctlGrid.Row(False) - 1).GetChildRows(objRelation)
        For intReferral = 0 To objReferralDataRows.Length - 1
            objReferralNoDataRow = objReferralDataRows(intReferral)
            objReferralNoRow.Identifier = objReferralNoDataRow.Identifier
        Next

        ' Opens a Referral form with a one-row request data set that carries only the referral
        ' number.
        HeroApplication.LoadForm(New PelreNex.Referral, objReferralDataSet)

    End Sub

    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey

        'Patient on where clause, so need to bump version number
        strRegistryKey = Me.Name & GridVersion

    End Sub

    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        If Not mobjDataSet Is Nothing Then ctlGrid.LoadData(mobjDataSet.Referrals.Count)
    End Sub

    Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData
        ' Sorting is off so the grid keeps the reversed order that ctlGrid_Open relies on.
        intSortData = NoSort
    End Sub

    Private Sub Notify(ByVal intNotifyType As Integer, ByVal objNewDataSet As System.Data.DataSet, ByVal objOldDataSet As System.Data.DataSet) Implements HeroClass._Interface.INotify.Notify

        ' Both IsCovered calls always run because Or does not short-circuit. The reload uses the
        ' current filter values and returns through ProxyCallBack.
        If intNotifyType = 23 Then
            If IsCovered(objNewDataSet) Or IsCovered(objOldDataSet) Then
                Utility.ReadAsyncExecute(AddressOf ProxyCallBack, 1013, Datas(mobjProviderDataSet, cboStatus.Text, cboType.Text, cboPrinted.Text, dtpBegDate.Value, dtpEndDate.Value), 1013, 19, Text)
            End If
        End If

    End Sub

    Private Function IRecord_Compare() As Boolean Implements HeroClass._Interface.IRecord.Compare
        ' With no editable state, the record always reports as unchanged.
        Return True
    End Function

    ''' <summary>
    ''' The empty IRecord members return False or Nothing, the language defaults.
    ''' </summary>
    Private Function IRecord_Delete() As Boolean Implements HeroClass._Interface.IRecord.Delete
    End Function

    Private Function Description() As String Implements HeroClass._Interface.IRecord.Description
        Description = Me.Name
    End Function

    Private Function FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements HeroClass._Interface.IRecord.FetchData
    End Function

    Private Function OkCOpy() As Boolean Implements HeroClass._Interface.IRecord.OkCOpy
    End Function

    Private Function OkDelete() As Boolean Implements HeroClass._Interface.IRecord.OkDelete
    End Function

    Private Function Print(ByVal intPrintType As Integer) As Boolean Implements HeroClass._Interface.IRecord.Print
    End Function

    Private Function Save() As Boolean Implements HeroClass._Interface.IRecord.Save

        Return True 'Not empty prevents prompting to saving chagnges

    End Function

    Private Sub IRecord_Copy() Implements HeroClass._Interface.IRecord.Copy
    End Sub

    Private Sub IRecord_Refresh() Implements HeroClass._Interface.IRecord.Refresh
        ' Refresh goes through the same timer path as any filter change.
        objTimer.Start()
    End Sub

    ''' <summary>
    ''' Resets the provider to the application's current one, the begin date to a fixed early value
    ''' and the combos to their default indexes. Each assignment may fire a change handler that
    ''' starts the timer; the final Start makes sure a query runs even if nothing changed.
    ''' </summary>
    Private Sub IRecord_Undo() Implements HeroClass._Interface.IRecord.Undo
        mobjProviderDataSet = HeroApplication.Provider
        DisplayProvider()
        dtpBegDate.Value = #12/30/1899#
        dtpEndDate.Value = Today
        cboStatus.SelectedIndex = DefaultIndexStatus
        cboType.SelectedIndex = DefaultIndexType
        cboPrinted.SelectedIndex = DefaultIndexPrinted
        objTimer.Start()
    End Sub

    Private Sub objTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objTimer.Tick

        ' Stopped first so one Tick gives one query, until a later change starts the timer again.
        objTimer.Stop()
        mobjDataSet = Nothing
        If Not mobjProviderDataSet Is Nothing Then
            ' The read blocks the UI thread, so the wait cursor is shown around it.
            HeroApplication.WaitCursor(True)
            mobjDataSet = Utility.ReadExecute(False, 1013, Datas(mobjProviderDataSet, cboStatus.Text, cboType.Text, cboPrinted.Text, dtpBegDate.Value, dtpEndDate.Value), 1013, 19, Text, "")
            HeroApplication.WaitCursor(False)
        End If
        DataLoad()

    End Sub
End Class
