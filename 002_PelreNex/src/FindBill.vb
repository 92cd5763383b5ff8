' Searches invoices by one of three criteria and lists the matches in ctlGrid: a typed invoice
' number, a patient picked through FindPatient, or a provider picked through FindProvider
' (defaulting to HeroApplication.Provider on load). The patient and provider data sets are the
' shared state. They feed the two labels and decide which inputs EnableCriteria enables.
' cmdFind_Click also reads identifiers from them to build a request data set for
' Utility.ReadExecute. After ctlGrid.LoadData receives the invoice count, the grid pulls its rows
' through the DataLoad event. Through IData, a caller can preset a patient, which triggers a timed
' search, and can read back a one-invoice data set for the selected row.
Imports HeroClass._Interface
Imports HeroControl
Imports HeroClass.InvoicesDataSet

Public Class FindBill
  Implements IData

  ''' <summary>
  ''' Values index the grid columns, so their order must match the order in which
  ''' ctlGrid_BuildLayout adds the columns.
  ''' </summary>
  Private Enum ColumnIndex
    Patient
    Role
    InvoiceDate
    InvoiceNo
  End Enum

  Public Sub New()
    MyBase.New()

    InitializeComponent()
  End Sub

  ''' <summary>
  ''' Result of the last search, or Nothing before any search and after Clear; ctlGrid_DataLoad and
  ''' the IData getter both read it.
  ''' </summary>
  Private mobjDataSet As HeroClass.InvoicesDataSet
  ''' <summary>
  ''' A patient is part of the search only when this is not Nothing; it is set by FindPatient or by
  ''' the IData setter.
  ''' </summary>
  Private mobjPatientDataSet As HeroClass.PatientsDataSet
  ''' <summary>
  ''' Provider criterion, preloaded from HeroApplication.Provider on Load unless a patient was
  ''' already supplied.
  ''' </summary>
  Private mobjProviderDataSet As HeroClass.ProviderDataSet

  ''' <summary>
  ''' Each Get opens a fresh key, so the caller must dispose it, as the Using block in cmdFind_Click
  ''' does.
  ''' </summary>
  Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
    Get
      Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
    End Get
  End Property
  ''' <summary>
  ''' Builds "Last, First - birthdate - health number"; the name loop overwrites, so only the last
  ''' Name row counts. When the data set is Nothing, strPatient stays Nothing and the label is
  ''' blanked.
  ''' </summary>
  Private Sub DisplayPatient()
    Dim strPatient As String

    If mobjPatientDataSet Is Nothing = False Then
      For Each objName As HeroClass.PatientsDataSet.Name In mobjPatientDataSet.Names
        strPatient = objName.LastName & ", " & objName.FirstName
      Next
      For Each objPatient As HeroClass.PatientsDataSet.Patient In mobjPatientDataSet.Patients
        ' A birth date equal to this sentinel literal is treated as unknown and left out.
        If objPatient.BirthDate = #12/30/1899# = False Then
          strPatient = strPatient & " - " & objPatient.BirthDate
        End If
      Next
      ' Assumes the first child relation of PatientIDs leads to the ID type rows; only identifiers
      ' typed "HealthNo" are appended.
      Dim objRel As System.Data.DataRelation = mobjPatientDataSet.PatientIDs.ChildRelations.Item(0)
      For Each objPatientID As HeroClass.PatientsDataSet.PatientID In mobjPatientDataSet.PatientIDs
        For Each objType As HeroClass.PatientsDataSet.PatientIDType In objPatientID.GetChildRows(objRel)
          If objType.Code = "HealthNo" Then
            strPatient = strPatient & " - " & objPatientID.Identifier
          End If
        Next
      Next
    End If
    lblPatient.Text = strPatient
  End Sub
  ''' <summary>
  ''' The name is overwritten by each Name row, while every RoleID ("id.subid") and RoleType code is
  ''' appended in turn.
  ''' </summary>
  Private Sub DisplayProvider()
    Dim strProvider As String

    If mobjProviderDataSet Is Nothing = False Then
      For Each objName As HeroClass.ProviderDataSet.Name In mobjProviderDataSet.Names
        strProvider = objName.LastName & ", " & objName.FirstName
      Next
      For Each objRoleID As HeroClass.ProviderDataSet.RoleID In mobjProviderDataSet.RoleIDs
        strProvider = strProvider & " - " & objRoleID.Identifier & "." & objRoleID.SubIdentifier
      Next
      For Each objRoleType As HeroClass.ProviderDataSet.RoleType In mobjProviderDataSet.RoleTypes
        strProvider = strProvider & " - " & objRoleType.Code
      Next
    End If
    lblProvider.Text = strProvider
  End Sub
  ''' <summary>
  ''' Invoice number and person criteria exclude each other: any typed text disables both pickers,
  ''' and a chosen patient or provider disables the number box.
  ''' </summary>
  Private Sub EnableCriteria()
    cmdPatient.Enabled = Len(txtInvoiceNo.Text) = 0
    cmdProvider.Enabled = cmdPatient.Enabled
    lblInvoiceNo.Enabled = mobjPatientDataSet Is Nothing And mobjProviderDataSet Is Nothing
    txtInvoiceNo.Enabled = lblInvoiceNo.Enabled
  End Sub

  ''' <summary>
  ''' The IData setter can store a patient before Load runs; in that case the default provider is
  ''' not applied.
  ''' </summary>
  Private Sub FindBill_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    If mobjPatientDataSet Is Nothing Then
      mobjProviderDataSet = HeroApplication.Provider
    End If
    DisplayProvider()
    EnableCriteria()
  End Sub

  ''' <summary>
  ''' Nulling each data set before calling its Display method blanks the label, and LoadData(0)
  ''' empties the grid.
  ''' </summary>
  Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
    mobjPatientDataSet = Nothing
    DisplayPatient()
    mobjProviderDataSet = Nothing
    DisplayProvider()
    txtInvoiceNo.Text = Nothing
    mobjDataSet = Nothing
    ctlGrid.LoadData(0)
    cmdPatient.Focus()
    EnableCriteria()
  End Sub

  Private Sub cmdFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFind.Click
    Dim objRead As HeroClass.InvoicesDataSet
    Dim objDateRange As HeroClass.InvoicesDataSet.DateRange
    Dim objInvoice As HeroClass.InvoicesDataSet.Invoice
    Dim objSiteNo As HeroClass.InvoicesDataSet.SiteNo
    Dim objInvoiceNo As HeroClass.InvoicesDataSet.InvoiceNo
    Dim objPatientID As HeroClass.InvoicesDataSet.PatientID
    Dim objRole As HeroClass.InvoicesDataSet.RoleID
    Dim objRoleType As HeroClass.InvoicesDataSet.RoleType

    ' Drops the old result and repaints the empty grid before the possibly slow read.
    mobjDataSet = Nothing
    ctlGrid.LoadData(0)
    Application.DoEvents()
    ' Searches only when at least one criterion is present; otherwise the click does nothing.
    If Len(RTrim(txtInvoiceNo.Text)) <> 0 Or mobjPatientDataSet Is Nothing = False Or mobjProviderDataSet Is Nothing = False Then
      HeroApplication.WaitCursor(True)
      Enable(False)

      objRead = New HeroClass.InvoicesDataSet
      ' The request rows are filled only partially, so constraint checking is switched off while
      ' they are built.
      objRead.EnforceConstraints = False
      objInvoice = objRead.Invoices.NewInvoice
      objRead.Invoices.AddInvoice(objInvoice)
      ' The invoice number takes priority, then both persons, then either one. Example: patient
      ' and provider set with an empty box gives "ByPatientAndRole".
      objInvoice.ModifyRead = IIf(Len(RTrim(txtInvoiceNo.Text)) <> 0, "ByInvoiceNo", IIf(mobjPatientDataSet Is Nothing = False And mobjProviderDataSet Is Nothing = False, "ByPatientAndRole", IIf(mobjPatientDataSet Is Nothing = False, "ByPatient", "ByRole")))
      objSiteNo = objRead.SiteNos.NewSiteNo
      objSiteNo.SetParentRow(objInvoice)
      objRead.SiteNos.AddSiteNo(objSiteNo)
      ' The site number comes from the "SiteNo" value under the local-machine key.
      Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
        objSiteNo._NameSpace = objKey.GetValue("SiteNo")
      End Using
      If Len(RTrim(txtInvoiceNo.Text)) <> 0 Then
        objInvoiceNo = objRead.InvoiceNos.NewInvoiceNo
        objInvoiceNo.SetParentRow(objInvoice)
        objRead.InvoiceNos.AddInvoiceNo(objInvoiceNo)
        ' A "*" is appended to the trimmed text, so "1234 " is sent as "1234*".
        objInvoiceNo.SiteInvoiceNo = RTrim(txtInvoiceNo.Text) & "*"
      End If
      ' Uses the patient identifier whose type code is "LocalGuid"; the last match wins, and with
      ' no match the Identifier is set to Nothing.
      If mobjPatientDataSet Is Nothing = False Then
        Dim strGuid As String
        Dim objPatientRelObj As System.Data.DataRelation = mobjPatientDataSet.Patients.ChildRelations.Item(0)
        Dim objPatIDRelObj As System.Data.DataRelation = mobjPatientDataSet.PatientIDs.ChildRelations.Item(0)
        For Each objPatient As HeroClass.PatientsDataSet.Patient In mobjPatientDataSet.Patients
          For Each objPatientObj As HeroClass.PatientsDataSet.PatientID In objPatient.GetChildRows(objPatientRelObj)
            For Each objPatIDObj As HeroClass.PatientsDataSet.PatientIDType In objPatientObj.GetChildRows(objPatIDRelObj)
              If objPatIDObj.Code = "LocalGuid" Then
                strGuid = objPatientObj.Identifier
              End If
            Next
          Next
        Next
        objPatientID = objRead.PatientIDs.NewPatientID
        objPatientID.SetParentRow(objInvoice)
        objRead.PatientIDs.AddPatientID(objPatientID)
        objPatientID.Identifier = strGuid
      End If
      ' Takes the last RoleID identifier and the last RoleType code across all roles. Relies on
      ' relation 0 of Roles leading to RoleIDs and relation 1 to RoleTypes.
      If mobjProviderDataSet Is Nothing = False Then
        Dim strIdentifier As String
        Dim strCode As String
        Dim objRoleRelObj As System.Data.DataRelation = mobjProviderDataSet.Roles.ChildRelations.Item(0)
        Dim objTypeRelObj As System.Data.DataRelation = mobjProviderDataSet.Roles.ChildRelations.Item(1)
        For Each objRoleObj As HeroClass.ProviderDataSet.Role In mobjProviderDataSet.Roles
          For Each objRoleID As HeroClass.ProviderDataSet.RoleID In objRoleObj.GetChildRows(objRoleRelObj)
            strIdentifier = objRoleID.Identifier
          Next
          For Each objProviderRoleType As HeroClass.ProviderDataSet.RoleType In objRoleObj.GetChildRows(objTypeRelObj)
            strCode = objProviderRoleType.Code
          Next
        Next
        objRole = objRead.RoleIDs.NewRoleID
        objRole.SetParentRow(objInvoice)
        objRead.RoleIDs.AddRoleID(objRole)
        objRole.Identifier = strIdentifier
        objRoleType = objRead.RoleTypes.NewRoleType
        objRoleType.SetParentRow(objInvoice)
        objRead.RoleTypes.AddRoleType(objRoleType)
        objRoleType.Code = strCode
      End If
      objDateRange = objRead.DateRanges.NewDateRange
      objDateRange.SetParentRow(objInvoice)
      objRead.DateRanges.AddDateRange(objDateRange)
      ' Both bounds get the same sentinel value that DisplayPatient treats as unset.
      objDateRange.BegDate = #12/30/1899#
      objDateRange.EndDate = #12/30/1899#
      ' LoadData with the invoice count makes the grid raise DataLoad, which fills the rows from
      ' mobjDataSet.
      mobjDataSet = Utility.ReadExecute(False, 1002, objRead, 1002, 19, Me.Text, "")
      ctlGrid.LoadData(mobjDataSet.Invoices.Count)

      HeroApplication.WaitCursor(False)
      Enable(True)
    End If
  End Sub

  Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
    ' Searches only when no result exists yet; with a result present, this handler does nothing
    ' further.
    If mobjDataSet Is Nothing = True Then
      cmdFind_Click(Me, Nothing)
    End If
  End Sub
  ''' <summary>
  ''' The patient is replaced only on OK, and the dialog is disposed either way.
  ''' </summary>
  Private Sub cmdPatient_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPatient.Click
    Dim objFindPatient As New FindPatient

    If objFindPatient.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
      mobjPatientDataSet = CType(objFindPatient, IData).DataSet
      DisplayPatient()
      EnableCriteria()
    End If
    objFindPatient.Dispose()
  End Sub
  Private Sub cmdProvider_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProvider.Click
    Dim objFindProvider As New FindProvider

    objFindProvider.Referred = True
    objFindProvider.Wild = True
    ' Passes the current provider in so the dialog starts from it; it is replaced only on OK.
    CType(objFindProvider, IData).DataSet = mobjProviderDataSet
    If objFindProvider.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
      mobjProviderDataSet = CType(objFindProvider, IData).DataSet
      DisplayProvider()
      EnableCriteria()
    End If
    objFindProvider.Dispose()
  End Sub

  Private Sub txtInvoiceNo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtInvoiceNo.TextChanged
    EnableCriteria()
  End Sub
  Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtInvoiceNo.KeyPress
    ' Only digits, backspace, "*", "?" and Ctrl+V get through. The box also
    ' upper-cases input and stops at 8 characters.
    e.Handled = e.KeyChar <> Chr(8) And e.KeyChar <> "*" And e.KeyChar <> "?" And Asc(e.KeyChar) <> KeyControlV And (e.KeyChar < "0" Or e.KeyChar > "9")
  End Sub

  ''' <summary>
  ''' Column order matches ColumnIndex: Patient, Provider, Date, Invoice #.
  ''' </summary>
  Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
    ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Patient", Nothing, 110, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Provider", Nothing, 90, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Date", Nothing, 0, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Invoice #", Nothing, 70, 0, False, False, False, False, False, Nothing))
  End Sub
  Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
    Dim intRow As Integer
    Dim objObj As HeroClass.InvoicesDataSet.Invoice

    ' Relations are taken by position (0 invoice numbers, 3 patient names, 5 role types, 6 role
    ' names), so the data set's relation order must not change.
    Dim objRelation As System.Data.DataRelation = mobjDataSet.Invoices.ChildRelations.Item(0)
    Dim objPatRelation As System.Data.DataRelation = mobjDataSet.Invoices.ChildRelations.Item(3)
    Dim objRoleTypeRelation As System.Data.DataRelation = mobjDataSet.Invoices.ChildRelations.Item(5)
    Dim objRoleNameRelation As System.Data.DataRelation = mobjDataSet.Invoices.ChildRelations.Item(6)
    For Each objObj In mobjDataSet.Invoices
      Dim intCol As Integer
      Dim intRole As Integer = 0

      ' intRow starts at 0 and rises once per invoice, so grid rows follow Invoices order, which
      ' the IData getter depends on.
      ctlGrid.Item(intRow, ColumnIndex.InvoiceDate, False) = objObj.InvoiceDate
      For Each objInvoiceNo As HeroClass.InvoicesDataSet.InvoiceNo In objObj.GetChildRows(objRelation)
        ctlGrid.Item(intRow, ColumnIndex.InvoiceNo, False) = objInvoiceNo.SiteInvoiceNo
      Next
      For Each objPatient As HeroClass.InvoicesDataSet.PatientName In objObj.GetChildRows(objPatRelation)
        ' Patient appears as last name plus first initial, e.g. "Last, F".
        ctlGrid.Item(intRow, ColumnIndex.Patient, False) = objPatient.LastName & ", " & Mid(objPatient.FirstName, 1, 1)
      Next
      ' Finds the position of the last role type that is not "REF", then shows the role name at
      ' that same position, pairing the two lists by order. Example: types REF, ATT give intRole
      ' 1, so the second name is shown. If every type is REF, the first name is shown.
      intCol = 0
      For Each objName As HeroClass.InvoicesDataSet.RoleType In objObj.GetChildRows(objRoleTypeRelation)
        If objName.Code <> "REF" Then
          intRole = intCol
        End If
        intCol = intCol + 1
      Next
      intCol = 0
      For Each objPerson As HeroClass.InvoicesDataSet.RoleName In objObj.GetChildRows(objRoleNameRelation)
        If intCol = intRole Then
          ctlGrid.Item(intRow, ColumnIndex.Role, False) = objPerson.LastName & ", " & Mid(objPerson.FirstName, 1, 1)
        End If
        intCol = intCol + 1
      Next

      intRow = intRow + 1
    Next
    ctlGrid.Col = ColumnIndex.Patient
    ctlGrid.Focus()
  End Sub
  ''' <summary>
  ''' Opening a grid row acts like pressing OK.
  ''' </summary>
  Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
    cmdOK.PerformClick()
  End Sub
  Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData
    ' Keeping the grid unsorted keeps grid row numbers equal to Invoices indexes.
    intSortData = NoSort
  End Sub

  Private Sub objTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objTimer.Tick
    ' One-shot timer, started by the IData setter, so a preset patient is searched once after the
    ' form is running.
    objTimer.Stop()
    cmdFind_Click(Me, Nothing)
  End Sub

  ''' <summary>
  ''' Disables the buttons while a search runs; cmdFind_Click re-enables them afterwards.
  ''' </summary>
  Private Sub Enable(ByVal blnEnable As Boolean)
    cmdOK.Enabled = blnEnable
    cmdCancel.Enabled = blnEnable
    cmdClear.Enabled = blnEnable
    cmdFind.Enabled = blnEnable
  End Sub

#Region "IData"

  ''' <summary>
  ''' The getter copies only the invoice number and site namespace of the selected row into a new
  ''' one-invoice data set (relation 0 for numbers, 1 for sites). It returns Nothing when there is
  ''' no result or the row is past the last invoice.
  ''' </summary>
  Private Property IData_DataSet() As System.Data.DataSet Implements IData.DataSet
    Get
      If mobjDataSet Is Nothing = False Then
        If ctlGrid.Row(False) < mobjDataSet.Invoices.Count Then
          Dim objDataSet As New HeroClass.InvoicesDataSet

          objDataSet.EnforceConstraints = False
          Dim objInvoice As HeroClass.InvoicesDataSet.Invoice = objDataSet.Invoices.NewInvoice
          objDataSet.Invoices.AddInvoice(objInvoice)

          Dim objResultInvoiceNo As HeroClass.InvoicesDataSet.InvoiceNo = objDataSet.InvoiceNos.NewInvoiceNo
          objResultInvoiceNo.SetParentRow(objInvoice)
          objDataSet.InvoiceNos.AddInvoiceNo(objResultInvoiceNo)
          Dim objInvoiceNoRelation As System.Data.DataRelation = mobjDataSet.Invoices.ChildRelations(0)
          For Each objResponseInvoiceNo As HeroClass.InvoicesDataSet.InvoiceNo In DirectCast(mobjDataSet.Invoices(ctlGrid.Row(False)), HeroClass.InvoicesDataSet.Invoice).GetChildRows(objInvoiceNoRelation)
            objResultInvoiceNo.SiteInvoiceNo = objResponseInvoiceNo.SiteInvoiceNo
          Next

          Dim objResultSiteNo As HeroClass.InvoicesDataSet.SiteNo = objDataSet.SiteNos.NewSiteNo
          objResultSiteNo.SetParentRow(objInvoice)
          objDataSet.SiteNos.AddSiteNo(objResultSiteNo)
          Dim objSiteNoRelation As System.Data.DataRelation = mobjDataSet.Invoices.ChildRelations(1)
          For Each objResponseSiteNo As HeroClass.InvoicesDataSet.SiteNo In DirectCast(mobjDataSet.Invoices(ctlGrid.Row(False)), HeroClass.InvoicesDataSet.Invoice).GetChildRows(objSiteNoRelation)
            objResultSiteNo._NameSpace = objResponseSiteNo._NameSpace
          Next
          Return objDataSet
        End If
      End If
    End Get
    Set(ByVal Value As System.Data.DataSet)
      ' Only a PatientsDataSet is accepted; any other value is ignored.
      If TypeOf Value Is HeroClass.PatientsDataSet Then
        mobjPatientDataSet = Value
        DisplayPatient()
        objTimer.Start()
      End If
    End Set
  End Property
  ''' <summary>
  ''' Clear and LoadDataSet are implemented with empty bodies, so calling them has no effect.
  ''' </summary>
  Private Sub IData_Clear() Implements IData.Clear
  End Sub
  Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements IData.LoadDataSet
  End Sub

#End Region

End Class
