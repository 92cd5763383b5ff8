Partial Public Class HeroApplication
    Inherits System.Windows.Forms.Form

#Region " Menu & Tool Bar Items "

    ''' <summary>
    ''' A new patient form is loaded with no data. Unlike the documents below that go through
    ''' NewDocument, it is not given the active window's patient.
    ''' </summary>
    Private Sub mnuFileNewPatient_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNewPatient.Click
        LoadForm(New Patient, Nothing)
    End Sub

    ''' <summary>
    ''' Each document item below passes a newly constructed form to NewDocument, which attaches the
    ''' active patient. So each of these form types must implement IData for that step to succeed.
    ''' </summary>
    Private Sub mnuFileNewAppointment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNewAppointment.Click
        NewDocument(New Appointment)
    End Sub

    Private Sub mnuFileNewBill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNewBill.Click
        NewDocument(New Bill)
    End Sub

    Private Sub mnuFileNewPayment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNewPayment.Click
        NewDocument(New Payment)
    End Sub

    Private Sub mnuFileNewEncounter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNewEncounter.Click
        NewDocument(New Encounter)
    End Sub

    Private Sub mnuFileNewRx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNewRx.Click
        NewDocument(New Rx)
    End Sub

    Private Sub mnuFileNewRequisition_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNewRequisition.Click
        NewDocument(New Requisition)
    End Sub

    Private Sub mnuFileNewTask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNewTask.Click
        NewDocument(New Task)
    End Sub

    Private Sub mnuFileNewReferral_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNewReferral.Click
        NewDocument(New Referral)
    End Sub

    Private Sub mnuFileNewAttachment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNewAttachment.Click
        NewDocument(New Attachment)
    End Sub

    ''' <summary>
    ''' A new document is for the patient of the active window, when it shows one: loaded with no data, then given the
    ''' patient, as the chart's New items do.
    ''' </summary>
    Private Sub NewDocument(ByVal frmF As Form)
        ' This is read before LoadForm so the patient is the one shown when the item was chosen.
        ' If loading the new form changes the active window, reading it afterwards could give a
        ' different patient or Nothing.
        Dim objPatient As HeroClass.PatientsDataSet = PatientsDataSet
        LoadForm(frmF, Nothing)
        ' With no patient, the form keeps the empty state LoadForm gave it. CType throws
        ' InvalidCastException if the form does not implement IData.
        If Not objPatient Is Nothing Then CType(frmF, HeroClass._Interface.IData).DataSet = objPatient
    End Sub

    ''' <summary>
    ''' Setup items load an empty form the same way but never attach a patient.
    ''' </summary>
    Private Sub mnuFileNewSetupProvider_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNewSetupProvider.Click
        LoadForm(New Provider, Nothing)
    End Sub

    Private Sub mnuFileNewSetupInsurer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNewSetupInsurer.Click
        LoadForm(New Insurer, Nothing)
    End Sub

    Private Sub mnuFileNewSetupReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNewSetupReport.Click
        ' The wait cursor covers construction and loading of the Designer form, and is turned off
        ' once LoadForm returns.
        WaitCursor(True)
        LoadForm(New Designer, Nothing)
        WaitCursor(False)
    End Sub

    Private Sub mnuFileNewSetupTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNewSetupTemplate.Click
        LoadForm(New Template, Nothing)
    End Sub

    Private Sub mnuFileNewSetupCodeDiagnosis_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNewSetupCodeDiagnosis.Click
        ' Code setup items describe their code table through a LookUpInfo and hand it to NewCode
        ' with no data.
        Dim objLookUpInfo As New HeroControl.LookUpInfo

        objLookUpInfo.Name = "Diagnosis"
        objLookUpInfo.CodeTable = "ONMOHICD09"
        NewCode(objLookUpInfo, Nothing)
    End Sub

    Private Sub mnuFileNewSetupCodeProcedure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNewSetupCodeProcedure.Click
        Dim objLookUpInfo As New HeroControl.LookUpInfo

        objLookUpInfo.Name = "Procedure"
        objLookUpInfo.CodeTable = "ONMOHMRI"
        ' Only the procedure item sets DataSet. Its CodeTable and DataSet values match those of
        ' the Procedure lookup in the invoice grid.
        objLookUpInfo.DataSet = 11
        NewCode(objLookUpInfo, Nothing)
    End Sub

    Private Sub mnuFileNewSetupCodeDrug_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNewSetupCodeDrug.Click
        LoadForm(New Drug, Nothing)
    End Sub

    Private Sub mnuFileOpenPatient_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpenPatient.Click
        ' Patients are searched without a patient filter (False). Appointments, bills and payments
        ' below pass True, so their find dialog is narrowed to the active window's patient when
        ' there is one.
        OpenDocument(New FindPatient, New Patient, False)
    End Sub

    Private Sub mnuFileOpenAppointment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpenAppointment.Click
        OpenDocument(New FindAppointment, New Appointment, True)
    End Sub

    Private Sub mnuFileOpenBill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpenBill.Click
        OpenDocument(New FindBill, New Bill, True)
    End Sub

    Private Sub mnuFileOpenPayment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpenPayment.Click
        OpenDocument(New FindPayment, New Payment, True)
    End Sub

    ''' <summary>
    ''' The find dialog searches, under the active window's patient when blnPatient is set; on OK the
    ''' document opens with what it found.
    ''' </summary>
    Private Sub OpenDocument(ByVal frmFind As Form, ByVal frmF As Form, ByVal blnPatient As Boolean)
        ' The filter is set only when it is requested and a patient exists; otherwise the find
        ' dialog opens with whatever DataSet it already has. Both forms come from the caller. Each
        ' is disposed here on every path, except the document form after OK, which is handed to
        ' LoadForm instead.
        If blnPatient AndAlso Not PatientsDataSet Is Nothing Then CType(frmFind, HeroClass._Interface.IData).DataSet = PatientsDataSet
        ' ShowDialog blocks until the dialog closes and shows it owned by this window. Any result
        ' other than OK discards the document form.
        If frmFind.ShowDialog(Me) = DialogResult.OK Then
            ' The document receives the dialog's DataSet as it stands after the search. It is read
            ' here, before the dialog is disposed below.
            LoadForm(frmF, CType(frmFind, HeroClass._Interface.IData).DataSet)
        Else
            frmF.Dispose()
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so the find dialog is
        ' released here on both paths.
        frmFind.Dispose()
    End Sub

    ''' <summary>
    ''' List items load their list forms with no data and no patient filter.
    ''' </summary>
    Private Sub mnuFileListPatient_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileListPatient.Click
        LoadForm(New Patients, Nothing)
    End Sub

    Private Sub mnuFileListAppointment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileListAppointment.Click
        LoadForm(New Appointments, Nothing)
    End Sub

    Private Sub mnuFileListBill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileListBill.Click
        LoadForm(New Bills, Nothing)
    End Sub

    Private Sub mnuFileListPayment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileListPayment.Click
        LoadForm(New Payments, Nothing)
    End Sub

    Private Sub mnuFileListEncounter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileListEncounter.Click
        LoadForm(New Encounters, Nothing)
    End Sub

    Private Sub mnuFileListRx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileListRx.Click
        LoadForm(New Rxs, Nothing)
    End Sub

    Private Sub mnuFileListLab_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileListLab.Click
        LoadForm(New Labs, Nothing)
    End Sub

    Private Sub trvMain_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvMain.AfterSelect
        ' Nodes whose Tag holds a Form bring that window to the front. Nodes with any other Tag,
        ' or none, are ignored.
        If TypeOf e.Node.Tag Is Form Then CType(e.Node.Tag, Form).Activate()
    End Sub

    ''' <summary>
    ''' This handles mouse movement over both the action bar and the tree view, so Action runs on
    ''' every move event over either control.
    ''' </summary>
    Private Sub tlbAction_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tlbAction.MouseMove, trvMain.MouseMove
        Action()
    End Sub

    Private Sub objTwain_PostScan(ByVal sender As Object, ByVal e As System.EventArgs) Handles objTwain.PostScan
        ' Notify is forwarded only when mobjITwain has been set. With none, a finished scan is
        ' ignored.
        If Not mobjITwain Is Nothing Then mobjITwain.Notify()
    End Sub

#End Region

End Class
