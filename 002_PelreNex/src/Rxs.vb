' Lists prescriptions for one chosen provider over a date range in a grid, and opens one of them
' in its own form. Changing the dates or the provider, or a refresh, only starts objTimer. The
' tick then builds a request with Datas, fetches synchronously into mobjDataSet and calls DataLoad
' to fill the grid and caption. A change notice of type 20 that touches the provider's role
' instead fetches asynchronously. ProxyCallBack moves that reply onto the form's thread through
' Invoke before objProxyInvoke reads it and calls DataLoad.
Imports System.Xml
Imports HeroClass
Imports HeroClass._Interface

Partial Public Class Rxs
    Inherits System.Windows.Forms.Form
    Implements _Interface.INotify
    Implements _Interface.IRecord

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region " Class Scope Declarations "

    Private Enum ColumnIndex
        RxDate = 0
        LastName = 1
        FirstName = 2
    End Enum

    ''' <summary>
    ''' The last fetched result, or Nothing before the first fetch, when no provider is set, or when
    ''' a fetch fails.
    ''' </summary>
    Private mobjDataSet As HeroClass.RxsDataSet
    Private mobjProviderDataSet As ProviderDataSet
    Private mstrCaption As String
    ''' <summary>
    ''' A result this large is treated as possibly cut off, which drives the "+" in the caption and
    ''' the More button.
    ''' </summary>
    Private Const MaxRxCount As Integer = 500
    Private Const InsetLabel As Integer = 6
    Private Const GridVersion As Integer = 1003

#End Region

#Region " Support Procedures "

    ''' <summary>
    ''' Builds the request dataset: one Rx row set to ModifyRead "ByRole", with a RoleID, a SiteNo
    ''' and a DateRange child. The date range is passed in and the role comes from the provider.
    ''' </summary>
    Public Shared Function Datas(ByVal objProviderDataSet As ProviderDataSet, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date) As DataSet
        Dim objDataSet As New RxsDataSet
        Dim objDateRange As RxsDataSet.DateRange
        Dim objProviderRoleID As ProviderDataSet.RoleID
        Dim objRxRoleID As RxsDataSet.RoleID
        Dim objRx As RxsDataSet.Rx
        Dim objPatientSiteNo As RxsDataSet.SiteNo

        ' Constraint checks are off so the request rows can be added while most of their columns
        ' are still unset.
        objDataSet.EnforceConstraints = False

        objRx = objDataSet.Rxs.NewRx
        objDataSet.Rxs.AddRx(objRx)
        objRx.ModifyRead = "ByRole"

        objRxRoleID = objDataSet.RoleIDs.NewRoleID
        objRxRoleID.SetParentRow(objRx)
        objDataSet.RoleIDs.AddRoleID(objRxRoleID)
        ' Each pass overwrites the same row, so only the provider's last RoleID is sent. With no
        ' provider roles, Identifier stays unset.
        For Each objProviderRoleID In objProviderDataSet.RoleIDs
            objRxRoleID.Identifier = objProviderRoleID.Identifier
        Next

        ' Temp Patch - Remove if syncronization is used
        objPatientSiteNo = objDataSet.SiteNos.NewSiteNo
        objPatientSiteNo.SetParentRow(objRx)
        objDataSet.SiteNos.AddSiteNo(objPatientSiteNo)
        ' Using disposes the registry key once the site number is read.
        Using objRegistryKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
            objPatientSiteNo._NameSpace = CType(objRegistryKey.GetValue("SiteNo"), String)
        End Using
        ' Temp Patch - Remove if syncronization is used

        objDateRange = objDataSet.DateRanges.NewDateRange
        objDateRange.SetParentRow(objRx)
        objDataSet.DateRanges.AddDateRange(objDateRange)
        objDateRange.BegDate = dtmBegDate
        objDateRange.EndDate = dtmEndDate

        Return objDataSet
    End Function

    Private Shared ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

    ''' <summary>
    ''' Count stays 0 when there is no result, so the grid is emptied and the caption is reset to
    ''' its saved text.
    ''' </summary>
    Private Sub DataLoad()
        Dim intTotalCount As Integer

        If Not mobjDataSet Is Nothing Then intTotalCount = mobjDataSet.Rxs.Count
        ctlGrid.LoadData(intTotalCount)
        ' Examples: 12 rows gives " (12)", 500 rows gives " (500+)", and 0 rows adds nothing to
        ' the saved caption.
        Me.Text = mstrCaption & IIf(intTotalCount <> 0, " (" & intTotalCount & IIf(intTotalCount < Rxs.MaxRxCount, _
         ")", "+)"), "")
        cmdMore.Enabled = intTotalCount >= MaxRxCount
    End Sub

    ''' <summary>
    ''' Shows "Last, First - role - role": the name from the last Names row, then every RoleID
    ''' appended. With no provider the label is cleared.
    ''' </summary>
    Private Sub DisplayProvider()
        Dim strName As String
        Dim objName As ProviderDataSet.Name
        Dim objRoleID As ProviderDataSet.RoleID

        If Not mobjProviderDataSet Is Nothing Then
            For Each objName In mobjProviderDataSet.Names
                strName = objName.LastName & ", " & objName.FirstName
            Next
            For Each objRoleID In mobjProviderDataSet.RoleIDs
                strName &= " - " & objRoleID.Identifier
            Next
        End If
        lblProvider.Text = strName
    End Sub

    Private Function IsCovered(ByVal objDataSet As DataSet) As Boolean
        Dim objRoleID As RxDataSet.RoleID

        ' With no provider nothing is covered. A missing dataset counts as covered, so Notify
        ' refetches whenever one side of a change is absent.
        If Not mobjProviderDataSet Is Nothing Then
            If objDataSet Is Nothing Then
                IsCovered = True
            Else
                For Each objRoleID In CType(objDataSet, RxDataSet).RoleIDs
                    ' Only the last RoleID row of the notice decides the result, and it is
                    ' compared with the provider's last role, as the request sends it. With no RoleID rows the
                    ' result stays False.
                    IsCovered = mobjProviderDataSet.RoleIDs(mobjProviderDataSet.RoleIDs.Count - 1).Identifier = objRoleID.Identifier
                Next
            End If
        End If
    End Function

#End Region

#Region " Web Service Calls "

    Private Delegate Sub ProxyInvoke(ByVal objAsyncResult As IAsyncResult)

    Private Sub ProxyCallBack(ByVal objAsyncResult As IAsyncResult)

        Dim objParameters(0) As Object

        objParameters(0) = objAsyncResult
        ' The async callback can arrive off the UI thread, so the reply is handled on the form's
        ' thread through Invoke.
        Me.Invoke(New ProxyInvoke(AddressOf objProxyInvoke), objParameters)
    End Sub

    Private Sub objProxyInvoke(ByVal objAsyncResult As IAsyncResult)

        Dim objXmlNodeReader As XmlNodeReader
        Dim objDataProcess As DataProcess

        ' The result is cleared first so that a failed read never leaves the previous result on
        ' show.
        mobjDataSet = Nothing
        Try
            mobjDataSet = New RxsDataSet
            mobjDataSet.EnforceConstraints = False
            objXmlNodeReader = New XmlNodeReader(CType(objAsyncResult.AsyncState, Proxy).EndExecute(objAsyncResult).Data)
            mobjDataSet.ReadXml(objXmlNodeReader)
            objDataProcess = New DataProcess
            ' If reading fails, the message is shown and DataLoad still runs, using whatever was
            ' read into the new dataset.
            objDataProcess.UnClean(mobjDataSet, False)
        Catch objException As Exception
            MsgBox(objException.Message, MsgBoxStyle.Critical, Me.Text)
        End Try
        DataLoad()

    End Sub

#End Region

#Region " Form Level Event Procedures "

    Private Sub Rxs_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        HeroApplication.CloseForm(Me)
    End Sub

    Private Sub Rxs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The designer caption is saved before DataLoad appends the row count to it.
        mstrCaption = Me.Text
        ' Loading runs the same reset as Undo: the default provider, the full date range and a
        ' timer-driven fetch.
        CType(Me, _Interface.IRecord).Undo()
    End Sub

    Private Sub Rxs_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Keeps a gap of InsetLabel pixels between the label's right edge and the form's edge.
        lblProvider.Width = Me.ClientSize.Width - lblProvider.Left - Rxs.InsetLabel
        ctlGrid.Width = Me.ClientSize.Width
        ctlGrid.Height = Me.ClientSize.Height - ctlGrid.Top
        If Not Me.MdiParent Is Nothing Then HeroApplication.ResizeForm(Me)
    End Sub

#End Region

#Region " Control Event Procedures "

    Private Sub cmdMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMore.Click
        ' Table row 0 is shown at the bottom of the grid. Moving the end date back to that row's
        ' date lets the next fetch continue past the 500-row cut. The button is enabled only when
        ' a full result exists, so row 0 is there.
        dtpEndDate.Value = mobjDataSet.Rxs(0).RxDate
        objTimer.Start()
    End Sub

    Private Sub cmdProvider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProvider.Click
        Dim objFindProvider As FindProvider

        objFindProvider = New FindProvider
        objFindProvider.ProviderOnly = True
        objFindProvider.Referred = True
        objFindProvider.Wild = True
        CType(objFindProvider, _Interface.IData).DataSet = mobjProviderDataSet
        ' The provider and display change only on OK. On cancel the earlier provider stays.
        If objFindProvider.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            mobjProviderDataSet = CType(CType(objFindProvider, _Interface.IData).DataSet, ProviderDataSet)
            DisplayProvider()
            objTimer.Start()
        End If
        objFindProvider.Dispose()
    End Sub

#End Region

#Region " DataPicker Event Procedures "

    ''' <summary>
    ''' The fetch is left to the timer tick, so several quick date edits lead to one fetch.
    ''' </summary>
    Private Sub dtpBegDate_ValueChanged() Handles dtpBegDate.ValueChanged
        objTimer.Start()
    End Sub

    Private Sub dtpEndDate_ValueChanged() Handles dtpEndDate.ValueChanged
        objTimer.Start()
    End Sub

#End Region

#Region " Grid Event Procedures "

    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        ' A width of 0 is given for the date column, while the name columns get 120 and 90.
        ctlGrid.Column(New HeroControl.GridColumn _
         (HeroControl.GridDataType.gdtDate, "Date", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn _
         (HeroControl.GridDataType.gdtString, "Last", Nothing, 120, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn _
         (HeroControl.GridDataType.gdtString, "First", Nothing, 90, 0, False, False, False, False, False, Nothing))
    End Sub

    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Me.Name
    End Sub

    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim objDataRelation As DataRelation
        Dim intRow As Integer
        Dim objRx As RxsDataSet.Rx
        Dim objPatientName As RxsDataSet.PatientName

        ' The relation is picked by position, using the FirstName value (2) as the index. Its
        ' child rows are read as patient names.
        objDataRelation = mobjDataSet.Rxs.ChildRelations(Rxs.ColumnIndex.FirstName)
        intRow = mobjDataSet.Rxs.Count
        For Each objRx In mobjDataSet.Rxs
            ' Rows are written in reverse. With 3 rows, table row 0 goes to grid row 2 and table
            ' row 2 to grid row 0.
            intRow -= 1
            ctlGrid(intRow, Rxs.ColumnIndex.RxDate) = objRx.RxDate
            ' If a prescription has several name rows, the last one wins. If it has none, the name
            ' cells stay blank.
            For Each objPatientName In objRx.GetChildRows(objDataRelation)
                ctlGrid(intRow, Rxs.ColumnIndex.LastName) = objPatientName.LastName
                ctlGrid(intRow, Rxs.ColumnIndex.FirstName) = objPatientName.FirstName
            Next
        Next
    End Sub

    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
        Dim objDataSet As RxsDataSet
        Dim objRx As RxsDataSet.Rx
        Dim objRxNo As RxsDataSet.RxNo
        Dim objDataRelation As DataRelation
        Dim objRxNoTarget As RxsDataSet.RxNo


        ' Builds a request holding only an Rx row with one RxNo child, for the Rx form to load.
        objDataSet = New RxsDataSet
        objDataSet.EnforceConstraints = False
        objRx = objDataSet.Rxs.NewRx
        objDataSet.Rxs.AddRx(objRx)
        objRxNoTarget = objDataSet.RxNos.NewRxNo
        objRxNoTarget.SetParentRow(objRx)
        objDataSet.RxNos.AddRxNo(objRxNoTarget)

        objDataRelation = mobjDataSet.Rxs.ChildRelations(0)
        ' Undoes the reversal from ctlGrid_DataLoad. With 3 rows, grid row 0 maps to table row 3 -
        ' 0 - 1 = 2. Only the last RxNo child's identifier is kept.
        For Each objRxNo In mobjDataSet.Rxs(mobjDataSet.Rxs.Count - ctlGrid.Row() - 1).GetChildRows(objDataRelation)
            objRxNoTarget.Identifier = objRxNo.Identifier
        Next
        HeroApplication.LoadForm(New Rx, objDataSet)
    End Sub

    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        ' Joining GridVersion to the key means that changing it gives the grid a new settings key,
        ' instead of reusing layouts saved under the old one.
        strRegistryKey = Me.Name & Rxs.GridVersion
    End Sub

    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        If Not mobjDataSet Is Nothing Then
            ctlGrid.LoadData(mobjDataSet.Rxs.Count)
        End If
    End Sub

    Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData
        ' The index mapping in ctlGrid_Open depends on the grid keeping the reversed order that
        ' ctlGrid_DataLoad wrote.
        intSortData = NoSort
    End Sub

#End Region

#Region " INotify Interface Procedures "

    Private Overloads Sub Notify(ByVal intNotifyType As Integer, ByVal objNewDataSet As DataSet, ByVal objOldDataSet As DataSet) Implements _Interface.INotify.Notify

        If intNotifyType = 20 Then
            ' Both the new and the old dataset are checked, so a notice that moves the role onto
            ' or off this provider still triggers a refetch.
            If IsCovered(objNewDataSet) Or IsCovered(objOldDataSet) Then
                Utility.ReadAsyncExecute(AddressOf ProxyCallBack, 1010, Rxs.Datas(mobjProviderDataSet, dtpBegDate.Value, dtpEndDate.Value), 1010, 19, Me.Text)
            End If
        End If
    End Sub

#End Region

#Region " IRecord Interface Procedures "

    ''' <summary>
    ''' Always reports no pending changes, so the list never asks to save.
    ''' </summary>
    Private Function CompareRecord() As Boolean Implements _Interface.IRecord.Compare
        Return True
    End Function

    ''' <summary>
    ''' Functions with no body return their type's default, so the Delete, OkCopy, OkDelete and
    ''' Print checks report False and FetchData returns Nothing.
    ''' </summary>
    Private Function DeleteRecord() As Boolean Implements _Interface.IRecord.Delete
    End Function

    Private Function DescriptionRecord() As String Implements _Interface.IRecord.Description
        DescriptionRecord = Me.Name
    End Function

    Private Function FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As DataSet Implements _Interface.IRecord.FetchData
    End Function

    Private Function OkCopyRecord() As Boolean Implements _Interface.IRecord.OkCOpy
    End Function

    Private Function OkDeleteRecord() As Boolean Implements _Interface.IRecord.OkDelete
    End Function

    Private Function OkPrintRecord(ByVal intPrintType As Integer) As Boolean Implements _Interface.IRecord.Print
    End Function

    Private Function SaveRecord() As Boolean Implements _Interface.IRecord.Save
        Return True
    End Function

    Private Sub CopyRecord() Implements _Interface.IRecord.Copy
    End Sub

    Private Sub RefreshRecord() Implements _Interface.IRecord.Refresh
        objTimer.Start()
    End Sub

    Private Sub UndoRecord() Implements _Interface.IRecord.Undo
        mobjProviderDataSet = HeroApplication.Provider
        DisplayProvider()
        ' The earliest date is used as the start of the range, so by default no start limit is
        ' applied.
        dtpBegDate.Value = #12/30/1899#
        dtpEndDate.Value = Today()
        objTimer.Start()
    End Sub

#End Region

    ''' <summary>
    ''' Stopping first makes one tick give one fetch. The fetch is skipped without a provider, which
    ''' leaves an empty grid.
    ''' </summary>
    Private Sub objTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objTimer.Tick

        objTimer.Stop()
        mobjDataSet = Nothing
        If Not mobjProviderDataSet Is Nothing Then
            HeroApplication.WaitCursor(True)
            mobjDataSet = Utility.ReadExecute _
             (False, 1010, Rxs.Datas(mobjProviderDataSet, dtpBegDate.Value, dtpEndDate.Value), 1010, 19, Me.Text, "")
            HeroApplication.WaitCursor(False)
        End If
        DataLoad()
    End Sub
End Class
