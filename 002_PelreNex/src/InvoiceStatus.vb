Imports HeroClass

''' <summary>
''' The bill's status tab: each claim number of the invoice with its submit and response dates,
''' the invoice's status and the amount paid. The data is read through the bill the first
''' time the tab is shown after each load.
''' </summary>
Public Class InvoiceStatus
    Implements _Interface.IData

    Private mobjDataSet As InvoiceDataSet

    Public Sub Activate(Optional ByVal intOperation As Integer = 19)
        Dim strStatus As String = ""
        Dim decPaidAmt As Decimal

        If Not mobjDataSet Is Nothing Then Exit Sub
        mobjDataSet = CType(CType(ParentForm, _Interface.IRecord).FetchData(Nothing, FormBillIndex.InvoiceStatusView, intOperation, #12/30/1899#, #12/30/1899#, ""), InvoiceDataSet)
        lvwStatus.Items.Clear()
        If mobjDataSet Is Nothing Then Exit Sub
        ' the last status is the bill's, as Bill.Save keeps it
        For Each objStatus As DataRow In mobjDataSet.SiteStatuses
            strStatus = objStatus("Code").ToString
        Next
        For Each objResult As DataRow In mobjDataSet.InvoiceItemResults
            If Not IsDBNull(objResult("PaidAmt")) Then decPaidAmt += CDec(objResult("PaidAmt"))
        Next
        For Each objInvoiceNo As DataRow In mobjDataSet.InvoiceNos
            lvwStatus.Items.Add(New ListViewItem(New String() {objInvoiceNo("SiteInvoiceNo").ToString, _
                objInvoiceNo("FmsInvoiceNo").ToString, DateText(objInvoiceNo("SubmitDate")), _
                DateText(objInvoiceNo("ResponseDate")), strStatus, Format(decPaidAmt, "###,##0.00")}))
        Next
    End Sub

    ''' <summary>
    ''' An empty date, or the zero date 12/30/1899, shows as blank.
    ''' </summary>
    Private Function DateText(ByVal objValue As Object) As String
        If IsDBNull(objValue) OrElse CDate(objValue) = #12/30/1899# Then Return ""
        Return Format(CDate(objValue), "yyyy/MM/dd")
    End Function

    ''' <summary>
    ''' A new bill empties the tab; it is read again when next shown.
    ''' </summary>
    Private Property IData_DataSet() As DataSet Implements _Interface.IData.DataSet
        Get
            Return mobjDataSet
        End Get
        Set(ByVal Value As DataSet)
            IData_Clear()
            If Visible Then Activate()
        End Set
    End Property

    Private Sub IData_Clear() Implements _Interface.IData.Clear
        mobjDataSet = Nothing
        lvwStatus.Items.Clear()
    End Sub

    Private Sub IData_LoadDataSet(ByVal objDataSet As DataSet) Implements _Interface.IData.LoadDataSet
    End Sub

End Class
