Imports HeroClass.Utility

Public Class Fax

#Region " Windows Form Designer generated code "

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()
    ' the caption that the text brings takes no room from the controls
    ClientSize = ClientSize

    'Add any initialization after the InitializeComponent() call
  End Sub

#End Region


#Region " Public Properties"

  Public WriteOnly Property ProviderDataSet() As HeroClass.ProviderDataSet
    Set(ByVal Value As HeroClass.ProviderDataSet)
      ' Nothing is ignored, and an empty Providers table leaves the recipient line unchanged.
      If Not Value Is Nothing Then
        If Value.Providers.Count = 0 Then
          Exit Property
        Else
          Value.Providers(0).ModifyRead = "Provider"
          ' The data set is replaced by the fax lookup result, and names and numbers are then read
          ' from that result.
          Value = ReadExecute(False, ProviderDB.SelectAction.GetPrimary, _
                Value, ProviderDB.SelectAction.GetFaxTo, 20, "", "")
        End If

        Dim oDName As HeroClass.ProviderDataSet.Name
        Dim strName As String
        ' Only the last name row is kept, so a data set with several names is addressed to the
        ' final one.
        For Each oDName In Value.Names
          strName = oDName.FirstName & " " & oDName.LastName
        Next

        Dim oDPhoneNo As HeroClass.ProviderDataSet.PhoneNo
        Dim oDPhoneNoType As HeroClass.ProviderDataSet.PhoneNoType
        ' This assumes the first child relation of PhoneNos leads to the PhoneNoType rows that are
        ' cast below.
        Dim oDRelation As DataRelation = Value.PhoneNos.ChildRelations(0)
        Dim aryDataRows() As DataRow
        Dim dr As DataRow
        Dim strPhoneNo As String
        For Each oDPhoneNo In Value.PhoneNos
          aryDataRows = oDPhoneNo.GetChildRows(oDRelation)
          For Each dr In aryDataRows
            oDPhoneNoType = dr
            ' Providers and insurers match on the "Other" type, while patients match on "Fax". If
            ' several numbers match, the last one wins.
            If oDPhoneNoType.Code = "Other" Then
              ' An area code of 0 is left out. Otherwise it is joined with no separator, so 555
              ' and "1234567" give "5551234567".
              strPhoneNo = IIf(oDPhoneNo.AreaCode <> 0, CStr(oDPhoneNo.AreaCode), "") & _
                           oDPhoneNo.PhoneNo
            End If
          Next
        Next
        txtTo.Text &= Address(txtTo.Text, strPhoneNo, strName)
      End If
    End Set
  End Property

  ''' <summary>
  ''' Recipients are the text of txtTo, entries split by FaxDelimit, each as "number, name".
  ''' </summary>
  Public ReadOnly Property ToList() As String
    Get
      Return Trim(txtTo.Text)
    End Get
  End Property

  Public ReadOnly Property Subject() As String
    Get
      Return Trim(txtSubject.Text)
    End Get
  End Property

  Public ReadOnly Property Body() As String
    Get
      Return Trim(txtNotes.Text)
    End Get
  End Property

  Public ReadOnly Property PDF() As Boolean
    Get
      Return radPdf.Checked
    End Get
  End Property

#End Region

#Region " Private Sub Functions "

  'This sub is called when the user clicks the Insurer button
  ' The sub instantiates the FindInsurer Window
  ' As it's data set is populated it sets the properties of this
  '  module.
  Private Sub InsurerSub()
    Dim frmInsurer As New FindInsurer
    If frmInsurer.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
      '    'Added in Version 1.0.2067 to fix an issue with the combo box
      Application.DoEvents()
      '    'Version 1.0.2067 changes stop here
      Dim oDs As HeroClass.InsurerDataSet =
          ReadExecute(False, InsurerDB.SelectAction.GetPrimary, _
                  frmInsurer.DataSet, InsurerDB.SelectAction.GetFaxTo, 20, "", "")

      Dim oDName As HeroClass.InsurerDataSet.Name
      Dim strName As String
      For Each oDName In oDs.Names
        strName = oDName.LastName
      Next

      Dim oDPhoneNo As HeroClass.InsurerDataSet.PhoneNo
      Dim oDPhoneNoType As HeroClass.InsurerDataSet.PhoneNoType
      Dim oDRelation As DataRelation = oDs.PhoneNos.ChildRelations(0)
      Dim aryDataRows() As DataRow
      Dim dr As DataRow
      Dim strPhoneNo As String
      For Each oDPhoneNo In oDs.PhoneNos
        aryDataRows = oDPhoneNo.GetChildRows(oDRelation)
        For Each dr In aryDataRows
          oDPhoneNoType = dr
          If oDPhoneNoType.Code = "Other" Then
            strPhoneNo = IIf(oDPhoneNo.AreaCode <> 0, CStr(oDPhoneNo.AreaCode), "") & _
                         oDPhoneNo.PhoneNo
          End If
        Next
      Next
      txtTo.Text &= Address(txtTo.Text, strPhoneNo, strName)
    End If
    ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here on both
    ' OK and cancel.
    frmInsurer.Dispose()
  End Sub

  'This sub is called when the user clicks the provider button
  ' The sub instantiates the FindProvider Window
  ' As it's data set is populated it sets the properties of this
  '  module.
  Private Sub ProviderSub()
    Dim frmProvider As New FindProvider
    frmProvider.ProviderOnly = True
    frmProvider.Refering = True
    If frmProvider.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
      '    'Added in Version 1.0.2067 to fix an issue with the combo box
      Application.DoEvents()
      '    'Version 1.0.2067 changes stop here
      ProviderDataSet = frmProvider.DataSet
    End If
    frmProvider.Dispose()
  End Sub

  'This sub is called when the user clicks the patient button
  ' The sub instantiates the FindPatient Window
  ' As it's data set is populated it sets the properties of this
  '  module.
  Private Sub PatientSub()
    Dim frmPatient As New FindPatient
    If frmPatient.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
      '    'Added in Version 1.0.2067 to fix an issue with the combo box
      Application.DoEvents()
      '    'Version 1.0.2067 changes stop here
      Dim oDs As HeroClass.CdsDataSet =
          ReadExecute(False, PatientDB.SelectAction.GetPrimary, _
                  frmPatient.DataSet, PatientDB.SelectAction.GetFaxTo, 20, "", "")

      Dim oDName As HeroClass.CdsDataSet.Name
      Dim strName As String
      For Each oDName In oDs.Names
        strName = oDName.FirstName & " " & oDName.LastName
      Next

      Dim oDPhoneNo As HeroClass.CdsDataSet.PhoneNo
      Dim oDPhoneNoType As HeroClass.CdsDataSet.PhoneNoType
      Dim oDRelation As DataRelation = oDs.PhoneNos.ChildRelations(0)
      Dim aryDataRows() As DataRow
      Dim dr As DataRow
      Dim strPhoneNo As String
      For Each oDPhoneNo In oDs.PhoneNos
        aryDataRows = oDPhoneNo.GetChildRows(oDRelation)
        For Each dr In aryDataRows
          oDPhoneNoType = dr
          If oDPhoneNoType.Code = "Fax" Then
            strPhoneNo = IIf(oDPhoneNo.AreaCode <> 0, CStr(oDPhoneNo.AreaCode), "") & _
                         oDPhoneNo.PhoneNo
          End If
        Next
      Next
      txtTo.Text &= Address(txtTo.Text, strPhoneNo, strName)
    End If
    frmPatient.Dispose()
  End Sub

  ''' <summary>
  ''' Returns only the text to append, not the whole line. A separator goes first when the line
  ''' already holds text, so "5551234567, Smith" plus "5559876543" for "Jones" gives ";5559876543,
  ''' Jones". With a blank number it returns Nothing, so nothing is appended and the name is dropped
  ''' too.
  ''' </summary>
  Private Function Address(ByVal strText As String, _
          ByVal strPhoneNo As String, ByVal strName As String) As String
    Dim strFax As String
    If Len(Trim(strPhoneNo)) Then
      strFax = IIf(Len(Trim(strText)), FaxDelimit, "") & strPhoneNo
      If Len(strName) Then
        strFax &= ", " & strName
      End If
    End If
    Return strFax
  End Function

#End Region


#Region " Private Events "

  ''' <summary>
  ''' This separates recipients in txtTo and ToList.
  ''' </summary>
  Private Const FaxDelimit As String = ";"

  Private Sub radPdf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radPdf.Click
    ' This keeps exactly one format checked, so PDF being False means RTF.
    radRtf.Checked = Not radPdf.Checked
  End Sub

  Private Sub radRtf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radRtf.Click
    radPdf.Checked = Not radRtf.Checked
  End Sub

  Private Sub cmdToProvider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToProvider.Click
    ProviderSub()
  End Sub

  Private Sub cmdToInsurer_Click(sender As System.Object, e As System.EventArgs) Handles cmdToInsurer.Click
    InsurerSub()
  End Sub

  Private Sub cmdToPatient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToPatient.Click
    PatientSub()
  End Sub

#End Region

End Class
