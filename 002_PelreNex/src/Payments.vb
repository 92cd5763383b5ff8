' A Windows form that lists one provider's payments, filtered by status, type, insurer and date
' range. Each filter change starts objTimer, and its Tick builds a request with Datas, reads it
' synchronously and calls DataLoad to fill ctlGrid and the caption. A type-16 notification that
' concerns the current provider re-reads the list asynchronously, and the callback marshals onto
' the UI thread before replacing mobjDataSet. Opening a grid row builds a one-payment request from
' that row's payment number and passes it to a Payment form. Load saves the base caption, then
' runs Undo to set the default filters and the first read.
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Util
Imports HeroClass._Interface
Imports HeroControl

Partial Public Class Payments : Inherits System.Windows.Forms.Form : Implements INotify, IRecord

  ''' <summary>
  ''' Holds the latest result. ctlGrid_DataLoad and ctlGrid_Open both index its Payments rows, so it
  ''' must not change between filling the grid and opening a row.
  ''' </summary>
  Private mobjDataSet As HeroClass.PaymentsDataSet
  ''' <summary>
  ''' When this is Nothing, Datas sends "*" as the insurer.
  ''' </summary>
  Private mobjInsurerDataSet As HeroClass.InsurerDataSet
  ''' <summary>
  ''' A read happens only when a provider is set; objTimer_Tick and IsCovered both check for it.
  ''' </summary>
  Private mobjProviderDataSet As HeroClass.ProviderDataSet

  ''' <summary>
  ''' Saved at Load, so the count suffix is rebuilt on each reload instead of piling up.
  ''' </summary>
  Private mstrCaption As String

  ''' <summary>
  ''' A result this large is treated as possibly cut off: 500 rows show "(500+)" and enable cmdMore,
  ''' while 499 show "(499)".
  ''' </summary>
  Private Const MaxPaymentCount As Integer = 500

  Private Const InsetLabel As Integer = 6

  Private Const DefaultIndexStatus As Integer = 0
  Private Const DefaultIndexType As Integer = 0
  Private Const InsurerIndexType As Integer = 1

  ''' <summary>
  ''' Appended to the form name for the grid's registry key, so changing it makes the grid use a
  ''' different stored key.
  ''' </summary>
  Private Const GridVersion As Integer = 1002

  ''' <summary>
  ''' Builds a request with one Payment row and one child row each for site, role, date range,
  ''' status, type and insurer. The same request is used by the timer read and the notification
  ''' read.
  ''' </summary>
  Public Shared Function Datas(ByVal objProviderDataSet As HeroClass.ProviderDataSet, ByVal objInsurerDataSet As HeroClass.InsurerDataSet, ByVal strStatus As String, ByVal strType As String, ByVal dtmBegDate As DateTime, ByVal dtmEndDate As DateTime, ByVal strModify As String) As DataSet

    Dim objDataSet As New HeroClass.PaymentsDataSet

    ' Turned off so child rows can be added before their columns are set.
    objDataSet.EnforceConstraints = False

    With objDataSet

      Dim objPayment As HeroClass.PaymentsDataSet.Payment = .Payments.NewPayment
      .Payments.AddPayment(objPayment)
      objPayment.ModifyRead = strModify

      Dim objSiteNo As HeroClass.PaymentsDataSet.SiteNo = .SiteNos.NewSiteNo
      objSiteNo.SetParentRow(objPayment)
      .SiteNos.AddSiteNo(objSiteNo)
      Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
        objSiteNo._NameSpace = CStr(objKey.GetValue("SiteNo"))
      End Using

      ' Relation 0 is taken as Role to RoleID. The loops keep the last identifier over all roles,
      ' and it stays Nothing when there are none.
      Dim objRelationProviderRoleID As DataRelation = objProviderDataSet.Roles.ChildRelations(0)
      Dim strRoleID As String

      For Each objProviderRole As HeroClass.ProviderDataSet.Role In objProviderDataSet.Roles
        For Each objProviderRoleID As HeroClass.ProviderDataSet.RoleID In objProviderRole.GetChildRows(objRelationProviderRoleID)
          strRoleID = objProviderRoleID.Identifier
        Next
      Next

      Dim objRoleID As HeroClass.PaymentsDataSet.RoleID = .RoleIDs.NewRoleID
      objRoleID.SetParentRow(objPayment)
      .RoleIDs.AddRoleID(objRoleID)
      objRoleID.Identifier = strRoleID

      Dim objDateRange As HeroClass.PaymentsDataSet.DateRange = .DateRanges.NewDateRange
      objDateRange.SetParentRow(objPayment)
      .DateRanges.AddDateRange(objDateRange)
      objDateRange.BegDate = dtmBegDate
      objDateRange.EndDate = dtmEndDate

      Dim objStatus As HeroClass.PaymentsDataSet.Status = .Statuses.NewStatus
      objStatus.SetParentRow(objPayment)
      .Statuses.AddStatus(objStatus)
      objStatus.Code = strStatus

      Dim objType As HeroClass.PaymentsDataSet.[Type] = .Types.NewType
      objType.SetParentRow(objPayment)
      .Types.AddType(objType)
      ' "All" becomes the wildcard "*", and any other combo text is sent unchanged.
      objType.Code = CStr(IIf(strType <> "All", strType, "*"))

      Dim objInsurer As HeroClass.PaymentsDataSet.Insurer = .Insurers.NewInsurer
      objInsurer.SetParentRow(objPayment)
      .Insurers.AddInsurer(objInsurer)
      ' The last InsurerID wins. An insurer dataset with no IDs leaves Identifier unset, and a
      ' missing one sends "*".
      If objInsurerDataSet IsNot Nothing Then
        For Each objInsurerID As HeroClass.InsurerDataSet.InsurerID In objInsurerDataSet.InsurerIDs
          objInsurer.Identifier = objInsurerID.Identifier
        Next
      Else
        objInsurer.Identifier = "*"
      End If

    End With

    Return objDataSet

  End Function

  ''' <summary>
  ''' Opens the key read-only, and the caller's Using disposes it.
  ''' </summary>
  Private Shared ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
    Get
      Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
    End Get
  End Property

  ''' <summary>
  ''' The order must match the column order added in ctlGrid_BuildLayout.
  ''' </summary>
  Private Enum ColumnIndex
    PaymentDate
    Paid
    Reference
    LastName
    FirstName
  End Enum

#Region "Form Procedures"

  ''' <summary>
  ''' With no dataset the count is 0, which shows the bare caption. Twelve rows show, for example,
  ''' "Payments (12)".
  ''' </summary>
  Private Sub DataLoad()

    Dim intCount As Integer

    If mobjDataSet IsNot Nothing Then intCount = mobjDataSet.Payments.Count

    ctlGrid.LoadData(intCount)

    Text = mstrCaption & CStr(IIf(intCount <> 0, " (" & CStr(intCount) & CStr(IIf(intCount < MaxPaymentCount, ")", "+)")), ""))

    cmdMore.Enabled = (intCount >= MaxPaymentCount)

  End Sub

  ''' <summary>
  ''' Shows the LastName of the last Name row, or a blank label when there is no insurer.
  ''' </summary>
  Private Sub DisplayInsurer()

    Dim strInsurerName As String

    If mobjInsurerDataSet IsNot Nothing Then
      For Each objName As HeroClass.InsurerDataSet.Name In mobjInsurerDataSet.Names
        strInsurerName = objName.LastName
      Next
    End If

    lblInsurer.Text = strInsurerName

  End Sub

  ''' <summary>
  ''' Builds "Last, First" from the last Name row and appends every RoleID, giving "Last, First -
  ''' id1 - id2".
  ''' </summary>
  Private Sub DisplayProvider()

    Dim strProviderName As String

    If mobjProviderDataSet IsNot Nothing Then
      For Each objName As HeroClass.ProviderDataSet.Name In mobjProviderDataSet.Names
        strProviderName = objName.LastName & ", " & objName.FirstName
      Next
      For Each objRoleID As HeroClass.ProviderDataSet.RoleID In mobjProviderDataSet.RoleIDs
        strProviderName = strProviderName & " - " & objRoleID.Identifier
      Next
    End If

    lblProvider.Text = strProviderName

  End Sub

  ''' <summary>
  ''' A missing dataset counts as covered. Otherwise the last RoleID decides, compared with the
  ''' provider's last RoleID, which the request sends. Without a provider, the result is False.
  ''' </summary>
  Private Function IsCovered(ByVal objDataSet As DataSet) As Boolean

    If mobjProviderDataSet IsNot Nothing Then
      If objDataSet Is Nothing Then
        IsCovered = True
      Else
        ' Notified datasets are cast to the single-payment PaymentDataSet type, not this list's
        ' PaymentsDataSet.
        For Each objRoleID As HeroClass.PaymentDataSet.RoleID In CType(objDataSet, HeroClass.PaymentDataSet).RoleIDs
          IsCovered = (mobjProviderDataSet.RoleIDs(mobjProviderDataSet.RoleIDs.Count - 1).Identifier = objRoleID.Identifier)
        Next
      End If
    End If

  End Function

  Private Delegate Sub ProxyInvoke(ByVal objAsyncResult As IAsyncResult)

  ''' <summary>
  ''' Runs on the thread that completes the async read. Invoke blocks until objProxyInvoke has
  ''' finished on the UI thread.
  ''' </summary>
  Private Sub ProxyCallBack(ByVal objAsyncResult As IAsyncResult)

    Me.Invoke(New ProxyInvoke(AddressOf objProxyInvoke), New Object() {objAsyncResult})

  End Sub

  ''' <summary>
  ''' AsyncState carries the Proxy that started the call, and EndExecute returns the XML node read
  ''' here. On an error a message box is shown, and the grid still reloads with whatever was read.
  ''' </summary>
  Private Sub objProxyInvoke(ByVal objAsyncResult As IAsyncResult)

    mobjDataSet = Nothing

    Try
      mobjDataSet = New HeroClass.PaymentsDataSet
      mobjDataSet.EnforceConstraints = False

      mobjDataSet.ReadXml(New System.Xml.XmlNodeReader(CType(objAsyncResult.AsyncState, HeroClass.Proxy).EndExecute(objAsyncResult).Data))

      Dim objDataProcess As New HeroClass.DataProcess
      objDataProcess.UnClean(mobjDataSet, False)
    Catch objException As Exception
      MsgBox(objException.Message, MsgBoxStyle.Critical, Text)
    End Try

    DataLoad()

  End Sub

  Private Sub Payments_Closed(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
    HeroApplication.CloseForm(Me)
  End Sub

  Private Sub Payments_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

    ' Must come before Undo, because Undo's read ends in DataLoad, which appends the count to this
    ' caption.
    mstrCaption = Text

    IRecord_Undo()

  End Sub

  Private Sub Payments_Resize(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
    ' The labels stretch to the right edge less InsetLabel pixels, and the grid fills all space
    ' below its Top.
    lblProvider.Width = ClientSize.Width - lblProvider.Left - InsetLabel
    lblInsurer.Width = ClientSize.Width - lblInsurer.Left - InsetLabel
    ctlGrid.Width = ClientSize.Width
    ctlGrid.Height = ClientSize.Height - ctlGrid.Top
    If MdiParent IsNot Nothing Then HeroApplication.ResizeForm(Me)
  End Sub

  Private Sub cmdInsurer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInsurer.Click

    Dim dlgFindInsurer As New FindInsurer

    If dlgFindInsurer.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
      mobjInsurerDataSet = CType(CType(dlgFindInsurer, IData).DataSet, HeroClass.InsurerDataSet)
      DisplayInsurer()
    End If

    dlgFindInsurer.Dispose()

    ' Starts even when the dialog is cancelled, so the list is re-read either way.
    objTimer.Start()

  End Sub

  Private Sub cmdProvider_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdProvider.Click

    Dim dlgFindProvider As New FindProvider

    dlgFindProvider.ProviderOnly = True
    dlgFindProvider.Referred = True
    dlgFindProvider.Wild = True

    ' Passes in the current provider so the dialog starts from the present selection.
    CType(dlgFindProvider, IData).DataSet = mobjProviderDataSet

    If dlgFindProvider.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
      mobjProviderDataSet = CType(CType(dlgFindProvider, IData).DataSet, HeroClass.ProviderDataSet)
      DisplayProvider()
      objTimer.Start()
    End If

    dlgFindProvider.Dispose()

  End Sub

  Private Sub cboStatus_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboStatus.SelectedIndexChanged
    objTimer.Start()
  End Sub

  Private Sub cboType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboType.SelectedIndexChanged
    ' An insurer can only be chosen when type index 1 is selected. Any other type clears the
    ' insurer, so Datas sends "*".
    cmdInsurer.Enabled = (cboType.SelectedIndex = InsurerIndexType)
    If Not cmdInsurer.Enabled Then
      mobjInsurerDataSet = Nothing
      DisplayInsurer()
    End If
    objTimer.Start()
  End Sub

  ''' <summary>
  ''' Each filter change only starts the timer, so changes made before the next tick are combined
  ''' into one read.
  ''' </summary>
  Private Sub dtpBegDate_ValueChanged() Handles dtpBegDate.ValueChanged
    objTimer.Start()
  End Sub

  Private Sub dtpEndDate_ValueChanged() Handles dtpEndDate.ValueChanged
    objTimer.Start()
  End Sub

  Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout

    ctlGrid.Column(New GridColumn(GridDataType.DateTime, "Date", Nothing, 0, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New GridColumn(GridDataType.Decimal, "Paid", Nothing, 0, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New GridColumn(GridDataType.String, "Reference", Nothing, 100, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New GridColumn(GridDataType.String, "Last", Nothing, 120, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New GridColumn(GridDataType.String, "First", Nothing, 90, 0, False, False, False, False, False, Nothing))

  End Sub

  Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption

    strCaption = Name

  End Sub

  Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad

    Dim intRow As Integer
    ' Relation 3 is taken as Payment to PatientName.
    Dim objPaymentRelation As DataRelation = mobjDataSet.Payments.ChildRelations(3)

    intRow = mobjDataSet.Payments.Count

    ' Rows are filled in reverse, so with three payments, payments 0, 1 and 2 go to grid rows 2, 1
    ' and 0. When a payment has several patient names, the last one wins.
    For Each objPayment As HeroClass.PaymentsDataSet.Payment In mobjDataSet.Payments

      intRow -= 1

      ctlGrid.Item(intRow, ColumnIndex.PaymentDate) = objPayment.PaymentDate
      ctlGrid.Item(intRow, ColumnIndex.Paid) = objPayment.PaidAmt
      ctlGrid.Item(intRow, ColumnIndex.Reference) = objPayment.Reference
      For Each objPatientName As HeroClass.PaymentsDataSet.PatientName In objPayment.GetChildRows(objPaymentRelation)
        ctlGrid.Item(intRow, ColumnIndex.LastName) = objPatientName.LastName
        ctlGrid.Item(intRow, ColumnIndex.FirstName) = objPatientName.FirstName
      Next

    Next

  End Sub

  Private Sub ctlGrid_Open(ByVal intRow As System.Int32, ByVal intCol As System.Int32) Handles ctlGrid.Open

    Dim objDataSet As New HeroClass.PaymentsDataSet

    objDataSet.EnforceConstraints = False

    With objDataSet

      Dim objPayment As HeroClass.PaymentsDataSet.Payment = .Payments.NewPayment
      .Payments.AddPayment(objPayment)

      Dim objNewPaymentNo As HeroClass.PaymentsDataSet.PaymentNo = .PaymentNos.NewPaymentNo
      objNewPaymentNo.SetParentRow(objPayment)
      .PaymentNos.AddPaymentNo(objNewPaymentNo)

      Dim objRelationPaymentNo As DataRelation = mobjDataSet.Payments.ChildRelations(0)

      ' Reverses the mapping from ctlGrid_DataLoad: with Count 3, grid row 0 maps to payment index
      ' 2. It reads ctlGrid.Row, not the intRow argument.
      For Each objPaymentNo As HeroClass.PaymentsDataSet.PaymentNo In mobjDataSet.Payments(mobjDataSet.Payments.Count - ctlGrid.Row - 1).GetChildRows(objRelationPaymentNo)
        objNewPaymentNo.Identifier = objPaymentNo.Identifier
      Next

    End With

    HeroApplication.LoadForm(New Payment, objDataSet)

  End Sub

  Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey

    strRegistryKey = Name & GridVersion

  End Sub

  Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad

    If mobjDataSet IsNot Nothing Then
      ctlGrid.LoadData(mobjDataSet.Payments.Count)
    End If

  End Sub

  Private Sub ctlGrid_SortData(ByRef intSortData As System.Int32) Handles ctlGrid.SortData

    ' Sorting is turned off because a sorted grid would break the row-to-payment mapping in
    ' ctlGrid_Open.
    intSortData = NoSort

  End Sub

#End Region

#Region " INotify "

  Private Sub INotify_Notify(ByVal intNotifyType As Integer, ByVal objNewDataSet As System.Data.DataSet, ByVal objOldDataSet As System.Data.DataSet) Implements INotify.Notify

    Select Case intNotifyType
      ' IsCovered is False without a provider, so no read starts then. A Nothing dataset counts as
      ' covered, so a notification where one side is missing triggers a re-read. The request is
      ' the same one objTimer_Tick sends, but it is read asynchronously.
      Case 16 : If IsCovered(objNewDataSet) Or IsCovered(objOldDataSet) Then Utility.ReadAsyncExecute(AddressOf ProxyCallBack, 1004, Datas(mobjProviderDataSet, mobjInsurerDataSet, cboStatus.Text, cboType.Text, dtpBegDate.Value, dtpEndDate.Value, ""), 1004, 19, Text)
    End Select

  End Sub

#End Region

#Region " IRecord "

  ''' <summary>
  ''' This list holds no editable record: Compare and Save report success, while copy and delete are
  ''' refused.
  ''' </summary>
  Private Function IRecord_Compare() As Boolean Implements IRecord.Compare
    Return True
  End Function

  Private Function IRecord_Delete() As Boolean Implements IRecord.Delete

  End Function

  Private Function IRecord_Description() As String Implements IRecord.Description
    Return Name
  End Function

  Private Function IRecord_FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements IRecord.FetchData

  End Function

  Private Function IRecord_OkCOpy() As Boolean Implements IRecord.OkCOpy
    Return False
  End Function

  Private Function IRecord_OkDelete() As Boolean Implements IRecord.OkDelete
    Return False
  End Function

  Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements IRecord.Print

  End Function

  Private Function IRecord_Save() As Boolean Implements IRecord.Save
    Return True
  End Function

  Private Sub IRecord_Copy() Implements IRecord.Copy
  End Sub

  ''' <summary>
  ''' A refresh only starts the timer, which does the actual read.
  ''' </summary>
  Private Sub IRecord_Refresh() Implements IRecord.Refresh
    objTimer.Start()
  End Sub

  Private Sub IRecord_Undo() Implements IRecord.Undo

    mobjProviderDataSet = HeroApplication.Provider
    DisplayProvider()

    ' Setting these indexes raises the change handlers, which start the timer. The type change
    ' also clears any insurer.
    cboStatus.SelectedIndex = DefaultIndexStatus
    cboType.SelectedIndex = DefaultIndexType
    ' By default the range runs from this fixed early date through today.
    dtpBegDate.Value = #12/30/1899#
    dtpEndDate.Value = Today

    mobjInsurerDataSet = Nothing
    DisplayInsurer()

    objTimer.Start()

  End Sub

#End Region

  Private Sub objTimer_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles objTimer.Tick

    ' Stopped first so one batch of changes produces exactly one read.
    objTimer.Stop()

    mobjDataSet = Nothing

    ' Without a provider mobjDataSet stays Nothing, and DataLoad shows an empty grid.
    If mobjProviderDataSet IsNot Nothing Then
      ' The wait cursor covers the synchronous read, which blocks the UI thread.
      HeroApplication.WaitCursor(True)
      mobjDataSet = CType(Utility.ReadExecute(False, 1004, Datas(mobjProviderDataSet, mobjInsurerDataSet, cboStatus.Text, cboType.Text, dtpBegDate.Value, dtpEndDate.Value, ""), 1004, 19, Text, ""), HeroClass.PaymentsDataSet)
      HeroApplication.WaitCursor(False)
    End If

    DataLoad()

  End Sub
End Class
