Imports HeroClass

''' <summary>
''' The prescription's DUR tab: the drug utilization review warnings saved with the prescription.
''' </summary>
Public Class ScriptDur
    Implements _Interface.IData

    Private mobjDataSet As RxDataSet

    Public Sub Activate()
        If Not mobjDataSet Is Nothing Then Exit Sub
        mobjDataSet = CType(CType(ParentForm, _Interface.IData).DataSet, RxDataSet)
        txtDur.Text = ""
        If mobjDataSet Is Nothing Then Exit Sub
        For Each objRx As DataRow In mobjDataSet.Rxs
            txtDur.Text &= objRx("Dur").ToString
        Next
    End Sub

    ''' <summary>
    ''' A new prescription empties the tab; it is shown again when next selected.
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
        txtDur.Text = ""
    End Sub

    Private Sub IData_LoadDataSet(ByVal objDataSet As DataSet) Implements _Interface.IData.LoadDataSet
    End Sub

End Class
