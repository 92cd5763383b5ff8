''' <summary>
''' A Windows form that collects an email's recipients, subject, body, attachment and format choice,
''' and exposes each as a trimmed read-only property for the caller. Four buttons open provider or
''' patient search dialogs. Each dialog's data set is re-read through Utility.ReadExecute, and every
''' returned row's email is appended to the To or Cc box. Address joins entries with the delimiter
''' only when the box already holds text. The two radio-button click handlers keep the format
''' choices opposite.
''' </summary>
Public Class Email

  Inherits System.Windows.Forms.Form

  Private Const EmailDelimit As String = ";"

  ''' <summary>
  ''' The optional flag sends addresses to Cc instead of To. A null or empty data set leaves both
  ''' boxes unchanged.
  ''' </summary>
  Public WriteOnly Property ProviderDataSet(Optional ByVal blnOnCc As Boolean = False) As HeroClass.ProviderDataSet

    Set(ByVal Value As HeroClass.ProviderDataSet)
      If Not Value Is Nothing AndAlso Value.Providers.Count <> 0 Then
        Dim rowProvider As HeroClass.ProviderDataSet.Provider
        Value.Providers(0).ModifyRead = "Provider"
        ' The loop walks the data set that ReadExecute returns, not the one passed in. The first
        ' row's ModifyRead is set beforehand.
        Value = Utility.ReadExecute(False, 13, Value, 13, 20, "", "")
        For Each rowProvider In Value.Providers
          If blnOnCc Then
            txtCc.Text += Address(txtCc.Text, rowProvider.Email)
          Else
            txtTo.Text += Address(txtTo.Text, rowProvider.Email)
          End If
        Next
      End If
    End Set
  End Property

  Public ReadOnly Property ToList() As String
    Get
      ToList = Trim(txtTo.Text)
    End Get
  End Property

  Public ReadOnly Property CcList() As String
    Get
      CcList = Trim(txtCc.Text)
    End Get
  End Property

  Public ReadOnly Property Subject() As String
    Get
      Subject = Trim(txtSubject.Text)
    End Get
  End Property

  Public ReadOnly Property Body() As String
    Get
      Body = Trim(txtNotes.Text)
    End Get
  End Property

  Public ReadOnly Property Attachment() As String
    Get
      Attachment = Trim(txtAttach.Text)
    End Get
  End Property

  Public ReadOnly Property PDF() As Boolean
    Get
      PDF = radPdf.Checked
    End Get
  End Property

#Region " Windows Form Designer generated code "

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()
    ' the caption that the text brings takes no room from the controls
    ClientSize = ClientSize
  End Sub

#End Region

  Private Sub ProviderSub(ByVal blnOnCc As Boolean)

    Dim frm As New FindProvider
    frm.ProviderOnly = True
    frm.Refering = True

    If frm.ShowDialog(Me) = DialogResult.OK Then
      ' This processes pending window messages, such as the repaint after the dialog closes,
      ' before the read runs.
      Application.DoEvents()
      ' Routing the result through the property setter gives dialog picks the same handling as
      ' data sets assigned from outside.
      ProviderDataSet(blnOnCc) = CType(frm, HeroClass._Interface.IData).DataSet
    End If
    frm.Dispose()
  End Sub

  Private Sub PatientSub(ByVal blnOnCc As Boolean)

    Dim frm As New FindPatient
    Dim dsFind As HeroClass.CdsDataSet
    Dim rowPat As HeroClass.CdsDataSet.Patient

    If frm.ShowDialog(Me) = DialogResult.OK Then

      Application.DoEvents()
      dsFind = Utility.ReadExecute(False, 1001, CType(frm, HeroClass._Interface.IData).DataSet, 14, 20, "", "")
      For Each rowPat In dsFind.Patients
        If blnOnCc Then
          txtCc.Text += Address(txtCc.Text, rowPat.Email)
        Else
          txtTo.Text += Address(txtTo.Text, rowPat.Email)
        End If
      Next
    End If
    ' The dialog is disposed whether or not the user confirmed it.
    frm.Dispose()
  End Sub

  Private Function Address(ByVal strText As String, ByVal strEmail As String) As String

    ' The nonzero length serves as True, so a blank email returns Nothing and appends nothing. For
    ' example, with "a@x" already present, "b@y" returns ";b@y". With an empty or whitespace-only
    ' box, it returns "b@y".
    If Len(Trim(strEmail)) Then
      Address = IIf(Len(Trim(strText)), EmailDelimit, "") & strEmail
    End If
  End Function

  Private Sub radPdf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radPdf.Click

    ' Each handler sets the other button to the opposite state, so exactly one format stays
    ' selected.
    radRtf.Checked = Not radPdf.Checked
  End Sub

  Private Sub radRtf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radRtf.Click

    radPdf.Checked = Not radRtf.Checked
  End Sub

  Private Sub cmdToProvider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToProvider.Click

    ProviderSub(False)
  End Sub

  Private Sub cmdCcProvider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCcProvider.Click

    ProviderSub(True)
  End Sub

  Private Sub cmdToPatient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToPatient.Click

    PatientSub(False)
  End Sub

  Private Sub cmdCcPatient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCcPatient.Click

    PatientSub(True)
  End Sub

End Class
