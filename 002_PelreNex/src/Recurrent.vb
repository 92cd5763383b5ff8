Imports HeroClass

''' <summary>
''' Books copies of a saved appointment every n days, weeks or months, the chosen number of times.
''' Each copy keeps the patient, provider, type, length and notes of the appointment.
''' </summary>
Public Class Recurrent
    Implements _Interface.IData

    Private mobjDataSet As AppointmentDataSet

    Private Sub Recurrent_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        cboUnit.SelectedIndex = 1
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Dim objLoadDataSet As AppointmentDataSet
        Dim objDataSet As DataSet
        Dim strInterval As String = Choose(cboUnit.SelectedIndex + 1, "d", "ww", "m")

        HeroApplication.WaitCursor(True)
        For intTime As Integer = 1 To CInt(nudTimes.Value)
            objLoadDataSet = CType(mobjDataSet.Copy, AppointmentDataSet)
            ' The copy is written as a new appointment with a number of its own, as the Appointment window gives one.
            objLoadDataSet.EnforceConstraints = False
            For Each objAppointmentNo As AppointmentDataSet.AppointmentNo In objLoadDataSet.AppointmentNos
                objAppointmentNo.Identifier = Guid.NewGuid.ToString
            Next
            For Each objAppointment As AppointmentDataSet.Appointment In objLoadDataSet.Appointments
                objAppointment.BegDate = DateAdd(strInterval, intTime * nudEvery.Value, objAppointment.BegDate)
                objAppointment.EndDate = DateAdd(strInterval, intTime * nudEvery.Value, objAppointment.EndDate)
            Next
            objDataSet = New AppointmentDataSet
            If Not Utility.WriteExecute(16, objLoadDataSet, Me, Nothing, objDataSet, False) Then Exit For
            HeroApplication.Notify(UserMessage.SaveScheduling, objDataSet, mobjDataSet)
            HeroApplication.Notify(UserMessage.SaveDesk, objDataSet, mobjDataSet)
        Next
        HeroApplication.WaitCursor(False)
    End Sub

    Private Property IData_DataSet() As DataSet Implements _Interface.IData.DataSet
        Get
            Return mobjDataSet
        End Get
        Set(ByVal Value As DataSet)
            mobjDataSet = CType(Value, AppointmentDataSet)
        End Set
    End Property

    Private Sub IData_Clear() Implements _Interface.IData.Clear
        mobjDataSet = Nothing
    End Sub

    Private Sub IData_LoadDataSet(ByVal objDataSet As DataSet) Implements _Interface.IData.LoadDataSet
    End Sub

End Class
