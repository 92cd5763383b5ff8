' Shows a filtered list of invoices for one provider. It also lets the user add invoices to a
' named bill list or remove them, and generate new bills from the invoices on that list. Every
' filter change (provider, insurer, list, status, type, dates) starts objTimer. Its Tick builds a
' query with Datas, reads the result into mobjDataSet, and refreshes the grid and caption through
' DataLoad. Change notifications for invoices or payments rerun the same query asynchronously, and
' ProxyCallBack marshals the result back onto the form's thread. The grid shows invoices in
' reverse order, so several methods turn a grid row into a dataset index as Count - Row - 1.
Imports HeroClass
Imports HeroControl
Imports System.Xml
Imports Leadtools.Ocr
Imports System.Drawing.Imaging
Imports Microsoft.Win32

Public Class Bills
  Inherits System.Windows.Forms.Form
  Implements _Interface.INotify, _Interface.IRecord

#Region " Windows Form Designer generated code "

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
  End Sub

#End Region

  ''' <summary>
  ''' Holds the result of the latest read. It is Nothing when no provider is chosen, and Tick also
  ''' clears it just before each reread.
  ''' </summary>
  Private mobjDataSet As InvoicesDataSet
  Private mobjInsurerDataSet As InsurerDataSet
  Private mobjProviderDataSet As ProviderDataSet
  ''' <summary>
  ''' Lookup settings built in Undo and handed to the code lookup opened from txtList.
  ''' </summary>
  Private mobjListLookUpInfo As LookUpInfo
  Private mobjListDataSet As CodeDataSet
  Private mstrCaption As String
  ''' <summary>
  ''' Code of the chosen list, set by DisplayList. It is sent both in list queries and in list
  ''' writes, and is empty when no list is chosen.
  ''' </summary>
  Private mstrListCode As String
  ''' <summary>
  ''' A read that returns this many invoices or more is treated as cut short: the caption gets a "+"
  ''' and cmdMore is enabled.
  ''' </summary>
  Private Const MaxInvoiceCount As Integer = 1000
  Private Const InsetLabel As Integer = 6
  Private Const DefaultIndexStatus As Integer = 4
  Private Const DefaultIndexType As Integer = 0
  Private Const InsurerIndexType As Integer = 3
  ''' <summary>
  ''' Passed to Datas to choose the status-filtered query shape. It also forms part of the grid's
  ''' settings key.
  ''' </summary>
  Private Const GridVersion As Integer = 1002

  ''' <summary>
  ''' The order matches the columns added in ctlGrid_BuildLayout.
  ''' </summary>
  Private Enum ColumnIndex
    InvoiceDate '0
    InvoiceNo '1
    LastName '2
    FirstName '3
    [Type] '4
  End Enum

  ''' <summary>
  ''' Builds a query InvoicesDataSet with one Invoice row whose child rows carry the site number,
  ''' provider role, date range, status, type and insurer. The read name is strModify when given,
  ''' else "ListByRoleAndType" for the List status, else "ByRoleStatusAndType" plus a status-field
  ''' suffix chosen only when intDataSet equals GridVersion. For example, GridVersion with "Pending"
  ''' gives "ByRoleStatusAndTypeFmsStatus", while 15 with the same status gives plain
  ''' "ByRoleStatusAndType". objProviderDataSet must not be Nothing, because its Roles table is read
  ''' directly.
  ''' </summary>
  Public Shared Function Datas(ByVal intDataSet As Integer, ByVal objProviderDataSet As ProviderDataSet, ByVal objInsurerDataSet As InsurerDataSet, ByVal strStatus As String, ByVal strType As String, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strModify As String, Optional ByVal strListCode As String = "") As DataSet

    Dim objInvoicesDataSet As New InvoicesDataSet
    Dim strFilter As String
    objInvoicesDataSet.EnforceConstraints = False

    Dim objInvoice As InvoicesDataSet.Invoice = objInvoicesDataSet.Invoices.NewInvoice
    objInvoicesDataSet.Invoices.AddInvoice(objInvoice)

    If intDataSet = GridVersion Then
      Select Case strStatus
        Case "Incomplete", "Hold"
          strFilter = "SiteStatus"
        Case "Pending", "Error", "Reconcile"
          strFilter = "FmsStatus"
        Case Else
          strFilter = "ComboStatus"
      End Select
    End If

    objInvoice.ModifyRead = IIf(Len(strModify) <> 0, CObj(strModify), IIf(strStatus = "List", CObj("ListByRoleAndType"), CObj("ByRoleStatusAndType" & strFilter)))

    Dim objSiteNo As InvoicesDataSet.SiteNo = objInvoicesDataSet.SiteNos.NewSiteNo
    objSiteNo.SetParentRow(objInvoice)
    objInvoicesDataSet.SiteNos.AddSiteNo(objSiteNo)
    Using objKey As RegistryKey = RegistryKeyLocalMachine
      objSiteNo._NameSpace = objKey.GetValue("SiteNo")
    End Using

    Dim objProviderRelation, objRoleRelation As DataRelation
    Dim strProviderID, strRoleType As String
    ' The first child relation of Roles leads to RoleID rows and the second to RoleType rows. Only
    ' the last of each found across all roles is sent.
    objProviderRelation = objProviderDataSet.Roles.ChildRelations.Item(0)
    objRoleRelation = objProviderDataSet.Roles.ChildRelations.Item(1)
    For Each Role As ProviderDataSet.Role In objProviderDataSet.Roles
      For Each objRoleID As ProviderDataSet.RoleID In Role.GetChildRows(objProviderRelation)
        strProviderID = objRoleID.Identifier
      Next
      For Each objRoleType As ProviderDataSet.RoleType In Role.GetChildRows(objRoleRelation)
        strRoleType = objRoleType.Code
      Next
    Next

    Dim objNewRoleID As InvoicesDataSet.RoleID = objInvoicesDataSet.RoleIDs.NewRoleID
    objNewRoleID.SetParentRow(objInvoice)
    objInvoicesDataSet.RoleIDs.AddRoleID(objNewRoleID)
    objNewRoleID.Identifier = strProviderID

    Dim objNewRoleType As InvoicesDataSet.RoleType = objInvoicesDataSet.RoleTypes.NewRoleType
    objNewRoleType.SetParentRow(objInvoice)
    objInvoicesDataSet.RoleTypes.AddRoleType(objNewRoleType)
    objNewRoleType.Code = strRoleType

    Dim objDateRange As InvoicesDataSet.DateRange = objInvoicesDataSet.DateRanges.NewDateRange
    objDateRange.SetParentRow(objInvoice)
    objInvoicesDataSet.DateRanges.AddDateRange(objDateRange)
    objDateRange.BegDate = dtmBegDate
    objDateRange.EndDate = dtmEndDate

    Dim objStatus As InvoicesDataSet.Status = objInvoicesDataSet.Statuses.NewStatus
    objStatus.SetParentRow(objInvoice)
    objInvoicesDataSet.Statuses.AddStatus(objStatus)
    ' For the List status, the list code takes the place of the status code.
    objStatus.Code = IIf(strStatus = "List", strListCode, strStatus)

    Dim objType As InvoicesDataSet.Type = objInvoicesDataSet.Types.NewType
    objType.SetParentRow(objInvoice)
    objInvoicesDataSet.Types.AddType(objType)
    ' "All" is sent as the wildcard "*".
    objType.Code = IIf(strType <> "All", strType, "*")

    Dim objInsurer As InvoicesDataSet.Insurer = objInvoicesDataSet.Insurers.NewInsurer
    objInsurer.SetParentRow(objInvoice)
    objInvoicesDataSet.Insurers.AddInsurer(objInsurer)
    ' With no insurer selected, any insurer matches. Otherwise the last InsurerID identifier is
    ' sent, and an insurer set with no InsurerID rows leaves Identifier unset.
    If Not objInsurerDataSet Is Nothing Then
      For Each objInsurerID As InsurerDataSet.InsurerID In objInsurerDataSet.InsurerIDs
        objInsurer.Identifier = objInsurerID.Identifier
      Next
    Else
      objInsurer.Identifier = "*"
    End If

    Return objInvoicesDataSet

  End Function

  ''' <summary>
  ''' Opens the application's settings key under HKEY_LOCAL_MACHINE read-only. Callers own the
  ''' returned key and dispose it with Using after reading "SiteNo".
  ''' </summary>
  Private Shared ReadOnly Property RegistryKeyLocalMachine() As RegistryKey
    Get
      Return Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
    End Get
  End Property

  ''' <summary>
  ''' Hands the grid the current invoice count, which is zero when there is no data, and updates the
  ''' caption and the More button to match.
  ''' </summary>
  Private Sub DataLoad()

    Dim intRowCount As Integer
    If Not mobjDataSet Is Nothing Then
      intRowCount = mobjDataSet.Invoices.Count
    End If
    ctlGrid.LoadData(intRowCount)

    ' With 250 invoices the caption becomes the saved caption plus " (250)". With 1000 it gets "
    ' (1000+)" and cmdMore is enabled. With none, the caption is left bare.
    Text = mstrCaption & IIf(intRowCount <> 0, " (" & intRowCount & IIf(intRowCount < MaxInvoiceCount, ")", "+)"), "")
    cmdMore.Enabled = intRowCount >= MaxInvoiceCount
  End Sub

  ''' <summary>
  ''' Shows the LastName of the chosen insurer's last Name row, or an empty label when no insurer is
  ''' chosen.
  ''' </summary>
  Private Sub DisplayInsurer()

    Dim strLastName As String
    If Not mobjInsurerDataSet Is Nothing Then
      For Each objName As InsurerDataSet.Name In mobjInsurerDataSet.Names
        strLastName = objName.LastName
      Next
    End If

    lblInsurer.Text = strLastName
  End Sub

  ''' <summary>
  ''' Rebuilds mstrListCode and the text box from mobjListDataSet, keeping the last Code row. "%"
  ''' signs are stripped from the description, so code "A1" with description "%Weekly%" shows as "A1
  ''' - Weekly", and an empty description shows the code alone.
  ''' </summary>
  Private Sub DisplayList()

    mstrListCode = ""
    Dim strCode As String = ""
    If Not mobjListDataSet Is Nothing Then
      For Each code As CodeDataSet.Code In mobjListDataSet.Codes
        mstrListCode = code.Code
        strCode = code.Code
        Dim strDescription As String = Replace(code.Description, "%", "")
        If Len(strDescription) <> 0 Then
          strCode = strCode & " - " & strDescription
        End If
      Next
    End If

    txtList.Text = strCode
  End Sub

  ''' <summary>
  ''' Each Name row restarts the text as "Last, First", so the last one wins. Then " -
  ''' Identifier.SubIdentifier" is appended for every RoleID and " - Code" for every RoleType.
  ''' </summary>
  Private Sub DisplayProvider()

    Dim strName As String
    If Not mobjProviderDataSet Is Nothing Then
      For Each objName As ProviderDataSet.Name In mobjProviderDataSet.Names
        strName = objName.LastName & ", " & objName.FirstName
      Next

      For Each objRoleID As ProviderDataSet.RoleID In mobjProviderDataSet.RoleIDs
        strName = strName & " - " & objRoleID.Identifier & "." & objRoleID.SubIdentifier
      Next

      For Each objRoleType As ProviderDataSet.RoleType In mobjProviderDataSet.RoleTypes
        strName = strName & " - " & objRoleType.Code
      Next
    End If

    lblProvider.Text = strName
  End Sub

  ''' <summary>
  ''' "Insert..." signals that in List status, Insert opens a bill search dialog instead of adding
  ''' the selected grid row. Delete and Bill need the List status plus a chosen list and provider;
  ''' Insert needs only the list and the provider.
  ''' </summary>
  Private Sub EnableList()
    cmdInsert.Text = IIf(cboStatus.Text <> "List", "Insert", "Insert...")
    cmdInsert.Enabled = Not mobjListDataSet Is Nothing And Not mobjProviderDataSet Is Nothing
    cmdDelete.Enabled = cboStatus.Text = "List" And Not mobjListDataSet Is Nothing And Not mobjProviderDataSet Is Nothing
    cmdBill.Enabled = cmdDelete.Enabled And Not mobjProviderDataSet Is Nothing
  End Sub

  ''' <summary>
  ''' Decides whether a changed invoice or payment could appear in the current query, so Notify
  ''' knows whether to reread. It requires a provider. A Nothing dataset counts as covered, so while
  ''' a provider is chosen, a notification with one side Nothing always triggers a reread.
  ''' </summary>
  Private Function IsCovered(ByVal intNotifyType As Integer, ByVal objDataSet As DataSet) As Boolean

    If Not mobjProviderDataSet Is Nothing Then
      If objDataSet Is Nothing Then
        ' Provider
        IsCovered = True

      Else
        Select Case intNotifyType
          ' Type 14 carries an InvoiceDataSet. It is covered when a role matches the provider's
          ' last RoleID and last RoleType and the invoice's statuses fit the status combo.
          Case 14
            With DirectCast(objDataSet, InvoiceDataSet)
              Dim objProviderRelation, objRoleRelation As DataRelation
              objProviderRelation = .Roles.ChildRelations.Item(0)
              objRoleRelation = .Roles.ChildRelations.Item(1)
              For Each Invoice As InvoiceDataSet.Invoice In .Invoices
                For Each Role As InvoiceDataSet.Role In .Roles
                  For Each objRoleID As InvoiceDataSet.RoleID In Role.GetChildRows(objProviderRelation)
                    ' Matches against the last RoleID and RoleType of the selected provider, as the request
                    ' sends them.
                    If mobjProviderDataSet.RoleIDs(mobjProviderDataSet.RoleIDs.Count - 1).Identifier = objRoleID.Identifier Then
                      For Each objRoleType As InvoiceDataSet.RoleType In Role.GetChildRows(objRoleRelation)
                        ' "Not IsCovered" keeps an earlier match from being overwritten by later
                        ' role types.
                        If Not IsCovered And mobjProviderDataSet.RoleTypes(mobjProviderDataSet.RoleTypes.Count - 1).Code = objRoleType.Code Then
                          Dim strSiteStatus As String
                          For Each objSiteStatus As InvoiceDataSet.SiteStatus In .SiteStatuses
                            strSiteStatus = objSiteStatus.Code
                          Next
                          Dim strFmsStatus As String = ""
                          For Each objStatus As InvoiceDataSet.Status In .Statuses
                            strFmsStatus = objStatus.Code
                          Next
                          Dim strComboStatus As String = cboStatus.Text
                          ' VB's And binds tighter than Or, so this is three alternatives. The
                          ' first: site status equals the combo and either the combo is "Archive"
                          ' or the FMS status is "Correct" or empty. The second: FMS status equals
                          ' the combo and site status is not "Archive". The third: the combo is
                          ' "Incomplete" and site status is "Open". For example, combo "Pending"
                          ' with FMS "Pending" and site "Open" is covered by the second.
                          IsCovered = strSiteStatus = strComboStatus And (strComboStatus = "Archive" Or strFmsStatus = "Correct" Or strFmsStatus = "") _
                              Or strFmsStatus = strComboStatus And strSiteStatus <> "Archive" _
                              Or strComboStatus = "Incomplete" And strSiteStatus = "Open"
                        End If
                      Next
                    End If
                  Next
                Next
              Next
            End With

          ' Type 16 carries a PaymentDataSet. It is covered when a RoleID matches the provider's
          ' last RoleID and the type combo is "All" or "Private". Each RoleID overwrites the
          ' result, so the last one decides.
          Case 16
            With DirectCast(objDataSet, PaymentDataSet)
              For Each objRoleID As PaymentDataSet.RoleID In .RoleIDs
                IsCovered = mobjProviderDataSet.RoleIDs(mobjProviderDataSet.RoleIDs.Count - 1).Identifier = objRoleID.Identifier _
                    And (cboType.Text = "All" Or cboType.Text = "Private")
              Next
            End With

        End Select
      End If
    End If

  End Function

  ''' <summary>
  ''' Invoke runs objProxyInvoke on the form's thread, because the async read's callback may arrive
  ''' on another thread.
  ''' </summary>
  Private Delegate Sub ProxyInvoke(ByVal objAsyncResult As IAsyncResult)
  Private Sub ProxyCallBack(ByVal objAsyncResult As IAsyncResult)
    Invoke(New ProxyInvoke(AddressOf objProxyInvoke), objAsyncResult)
  End Sub

  ''' <summary>
  ''' Ends the asynchronous read started in INotify_Notify, whose AsyncState is the Proxy, and loads
  ''' the returned XML into a fresh InvoicesDataSet. DataLoad runs even after an error, so the grid
  ''' and caption show whatever was read.
  ''' </summary>
  Private Sub objProxyInvoke(ByVal objAsyncResult As IAsyncResult)
    mobjDataSet = Nothing
    Try
      mobjDataSet = New InvoicesDataSet
      mobjDataSet.EnforceConstraints = False
      mobjDataSet.ReadXml(New XmlNodeReader(DirectCast(objAsyncResult.AsyncState, Proxy).EndExecute(objAsyncResult).Data))
      Dim objDataProcess As New DataProcess
      objDataProcess.UnClean(mobjDataSet, False)
    Catch objException As Exception
      MsgBox(objException.Message, MsgBoxStyle.Critical, Text)
    End Try
    DataLoad()
  End Sub

  ''' <summary>
  ''' Maps the selected grid row back to its invoice; with 5 invoices, row 0 is index 4. It passes
  ''' that invoice's site number to WriteBillSub, and rows at or beyond the invoice count are
  ''' ignored.
  ''' </summary>
  Private Sub WriteBill(ByVal blnDelete As Boolean)

    If Not mobjDataSet Is Nothing Then
      If ctlGrid.Row() < mobjDataSet.Invoices.Count Then
        Dim objRelation As DataRelation = mobjDataSet.Invoices.ChildRelations(0)
        Dim strInvoiceNo As String
        For Each objInvoiceNo As InvoicesDataSet.InvoiceNo In mobjDataSet.Invoices(mobjDataSet.Invoices.Count - ctlGrid.Row - 1).GetChildRows(objRelation)
          strInvoiceNo = objInvoiceNo.SiteInvoiceNo
        Next
        WriteBillSub(strInvoiceNo, blnDelete)
      End If
    End If

  End Sub

  ''' <summary>
  ''' Builds a one-invoice InvoiceDataSet that names the invoice by site number and this site's
  ''' namespace. It adds a List row flagged Deleted or not, and a BILLLIST ListCode holding
  ''' mstrListCode, then writes the set with the Insert operation. Removing an invoice from the list
  ''' goes through the same insert path with Deleted set.
  ''' </summary>
  Private Sub WriteBillSub(ByVal strFindInvoiceNo As String, ByVal blnDelete As Boolean)

    Dim objInvoiceDataSet As New InvoiceDataSet
    objInvoiceDataSet.EnforceConstraints = False

    Dim objInvoice As InvoiceDataSet.Invoice = objInvoiceDataSet.Invoices.NewInvoice
    objInvoiceDataSet.Invoices.AddInvoice(objInvoice)

    Dim objInvoiceNo As InvoiceDataSet.InvoiceNo = objInvoiceDataSet.InvoiceNos.NewInvoiceNo
    objInvoiceNo.SetParentRow(objInvoice)
    objInvoiceDataSet.InvoiceNos.AddInvoiceNo(objInvoiceNo)
    objInvoiceNo.SiteInvoiceNo = strFindInvoiceNo

    Dim objSite As InvoiceDataSet.Site = objInvoiceDataSet.Sites.NewSite
    objSite.SetParentRow(objInvoiceNo)
    objInvoiceDataSet.Sites.AddSite(objSite)
    Using objKey As RegistryKey = RegistryKeyLocalMachine
      objSite._NameSpace = objKey.GetValue("SiteNo")
    End Using
    objSite.Universe = "SITENO"

    Dim objList As InvoiceDataSet.List = objInvoiceDataSet.Lists.NewList
    objList.SetParentRow(objInvoice)
    objInvoiceDataSet.Lists.AddList(objList)
    objList.Deleted = blnDelete

    Dim objListCode As InvoiceDataSet.ListCode = objInvoiceDataSet.ListCodes.NewListCode
    objListCode.SetParentRow(objList)
    objInvoiceDataSet.ListCodes.AddListCode(objListCode)
    objListCode.Code = mstrListCode
    objListCode.CodeTable = "BILLLIST"

    ' Save InvoiceDataSet
    HeroApplication.WaitCursor(True)
    ' Lets the wait cursor paint before the blocking write.
    Application.DoEvents()
    Utility.WriteExecute(DataSetType.Invoice, objInvoiceDataSet, Me, Nothing, objInvoiceDataSet, False, Nothing, OperationEnum.Insert, False, 0, Nothing, False)
    HeroApplication.WaitCursor(False)
  End Sub

  Private Sub Bills_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    HeroApplication.CloseForm(Me)
  End Sub

  ''' <summary>
  ''' The designer caption is saved before DataLoad starts appending counts to it. Undo then applies
  ''' the default filters and starts the first read.
  ''' </summary>
  Private Sub Bills_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    mstrCaption = Text
    CType(Me, _Interface.IRecord).Undo()
  End Sub

  ''' <summary>
  ''' Stretches the labels to the right edge less InsetLabel pixels, and lets the grid fill the rest
  ''' of the client area.
  ''' </summary>
  Private Sub Bills_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

    lblProvider.Width = ClientSize.Width - lblProvider.Left - InsetLabel
    lblInsurer.Width = ClientSize.Width - lblInsurer.Left - InsetLabel
    ctlGrid.Width = ClientSize.Width
    ctlGrid.Height = ClientSize.Height - ctlGrid.Top
    If Not MdiParent Is Nothing Then
      HeroApplication.ResizeForm(Me)
    End If
  End Sub

  Private Sub cboStatus_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStatus.SelectedIndexChanged

    EnableList()
    objTimer.Start()
  End Sub

  ''' <summary>
  ''' Only the insurer type index allows picking an insurer. Any other type drops the insurer, so
  ''' Datas sends the wildcard.
  ''' </summary>
  Private Sub cboType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboType.SelectedIndexChanged

    cmdInsurer.Enabled = cboType.SelectedIndex = InsurerIndexType
    If cmdInsurer.Enabled = False Then
      mobjInsurerDataSet = Nothing
      DisplayInsurer()
    End If
    objTimer.Start()
  End Sub

  ''' <summary>
  ''' Reads every invoice on the chosen list as a template, turns each into a new bill dated
  ''' dtpEndDate, and writes them all in one call.
  ''' </summary>
  Private Sub cmdBill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBill.Click

    If MsgBox("About to auto-generate bills from list [" & mstrListCode & "] for date " & dtpEndDate.Value & ".  Proceed?", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Text) = MsgBoxResult.Yes Then

      Application.DoEvents()
      HeroApplication.WaitCursor(True)
      ' Uses dataset number 15, so the read name gets no status-field suffix (see Datas).
      Dim objInvoicesDataSet As InvoiceDataSet = Utility.ReadExecute(False, GridVersion, Datas(15, mobjProviderDataSet, mobjInsurerDataSet, cboStatus.Text, cboType.Text, dtpBegDate.Value, dtpEndDate.Value, "", mstrListCode), 15, 21, Text, "")

      ' Walks Invoice → Patient → PatientID → PatientIDType by child-relation index, copying the
      ' Version of the patient's "HealthNo" ID onto the invoice.
      Dim objInvoiceInvoiceNoRelation As DataRelation = objInvoicesDataSet.Invoices.ChildRelations(1)
      Dim objPatientNameRelation As DataRelation = objInvoicesDataSet.Patients.ChildRelations(0)
      Dim objPatientIdPatientIDTypeRelation As DataRelation = objInvoicesDataSet.PatientIDs.ChildRelations(1)
      For Each objInvoice As InvoiceDataSet.Invoice In objInvoicesDataSet.Invoices
        objInvoice.InvoiceDate = dtpEndDate.Value
        For Each objPatientName As InvoiceDataSet.Patient In objInvoice.GetChildRows(objInvoiceInvoiceNoRelation)
          For Each objPatientID As InvoiceDataSet.PatientID In objPatientName.GetChildRows(objPatientNameRelation)
            For Each objPatientIDType As InvoiceDataSet.PatientIDType In objPatientID.GetChildRows(objPatientIdPatientIDTypeRelation)
              If objPatientIDType.Code = "HealthNo" Then
                objInvoice.Version = objPatientID.Version
              End If
            Next
          Next
        Next
      Next
      ' Site numbers become "_1", "_2" and so on in row order, FMS numbers are blanked, and the
      ' submit and response dates are reset. The counter also decides below whether anything is
      ' written.
      Dim intInvoiceCount As Integer
      For Each objInvoiceNo As InvoiceDataSet.InvoiceNo In objInvoicesDataSet.InvoiceNos
        intInvoiceCount += 1
        objInvoiceNo.SiteInvoiceNo = "_" & intInvoiceCount
        objInvoiceNo.FmsInvoiceNo = ""
        objInvoiceNo.SubmitDate = CDate(#12/30/1899#)
        objInvoiceNo.ResponseDate = CDate(#12/30/1899#)
      Next
      For Each objPatient As InvoiceDataSet.Patient In objInvoicesDataSet.Patients
        objPatient.InvoiceXPatientShare = True
      Next
      For Each objPatientPayor As InvoiceDataSet.PatientPayor In objInvoicesDataSet.PatientPayors
        objPatientPayor.InvoiceXPatientPayorShare = True
      Next
      For Each objInsurer As InvoiceDataSet.Insurer In objInvoicesDataSet.Insurers
        objInsurer.InvoiceXInsurerShare = True
      Next
      ' Hold and Incomplete statuses are kept; every other site status becomes "Open".
      For Each objSiteStatus As InvoiceDataSet.SiteStatus In objInvoicesDataSet.SiteStatuses
        If objSiteStatus.Code <> "Hold" And objSiteStatus.Code <> "Incomplete" Then
          objSiteStatus.Code = "Open"
          objSiteStatus.CodeTable = "SITESTATUS"
        End If
      Next
      ' the bills made are not put on the list that their templates are on
      objInvoicesDataSet.ListCodes.Clear()
      objInvoicesDataSet.Lists.Clear()
      ' Each item is redated to the bill date, its adjustment is zeroed, and its Reconcile and
      ' ToCds flags are turned off.
      For Each objInvoiceItem As InvoiceDataSet.InvoiceItem In objInvoicesDataSet.InvoiceItems
        objInvoiceItem.Join_Invoice_InvoiceId_InvoiceItem_InvoiceId = True
        objInvoiceItem.ItemDate = dtpEndDate.Value
        objInvoiceItem.AdjustAmt = 0
        objInvoiceItem.Reconcile = False
        objInvoiceItem.ToCds = False
      Next

      ' Nothing is written when the list returned no invoices.
      If intInvoiceCount <> 0 Then
        Utility.WriteExecute(15, objInvoicesDataSet, Me, Nothing, objInvoicesDataSet, False, Nothing, 10, False, 0, Nothing, False)
      End If
      HeroApplication.WaitCursor(False)
    End If
  End Sub

  Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click

    WriteBill(True)
    objTimer.Start()
  End Sub

  ''' <summary>
  ''' Outside List status, the selected grid invoice is added to the chosen list. In List status, a
  ''' search dialog picks the invoice to add, using the last InvoiceNo row it returns.
  ''' </summary>
  Private Sub cmdInsert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInsert.Click
    If cboStatus.Text <> "List" Then
      WriteBill(False)
    Else
      Dim objFindBill As New FindBill
      If objFindBill.ShowDialog() = DialogResult.OK Then
        Dim objInvoicesDataSet As InvoicesDataSet = DirectCast(objFindBill, _Interface.IData).DataSet
        If Not objInvoicesDataSet Is Nothing Then
          Application.DoEvents()
          Dim strInvoiceNo As String
          For Each objInvoiceNo As InvoicesDataSet.InvoiceNo In objInvoicesDataSet.InvoiceNos
            strInvoiceNo = objInvoiceNo.SiteInvoiceNo
          Next
          WriteBillSub(strInvoiceNo, False)
          objTimer.Start()
        End If
      End If
      objFindBill.Dispose()
    End If
  End Sub

  Private Sub cmdInsurer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInsurer.Click

    Dim objFindInsurer As New FindInsurer
    If objFindInsurer.ShowDialog(Me) = DialogResult.OK Then
      mobjInsurerDataSet = DirectCast(objFindInsurer, _Interface.IData).DataSet
      DisplayInsurer()
    End If
    objFindInsurer.Dispose()
    objTimer.Start()
  End Sub

  ''' <summary>
  ''' Moves the end date to the date of the first returned invoice, which the grid shows in its last
  ''' row, and requeries. The button is enabled only after a read reached MaxInvoiceCount, so
  ''' mobjDataSet has rows.
  ''' </summary>
  Private Sub cmdMore_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles cmdMore.Click
    dtpEndDate.Value = mobjDataSet.Invoices(0).InvoiceDate
    objTimer.Start()
  End Sub

  ''' <summary>
  ''' The current provider is passed in as the dialog's starting data. On OK, the new provider
  ''' updates the label, the button states and the query.
  ''' </summary>
  Private Sub cmdProvider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProvider.Click

    Dim objFindProvider As New FindProvider
    objFindProvider.Referred = True
    objFindProvider.Wild = True
    DirectCast(objFindProvider, _Interface.IData).DataSet = mobjProviderDataSet
    If objFindProvider.ShowDialog(Me) = DialogResult.OK Then
      mobjProviderDataSet = DirectCast(objFindProvider, _Interface.IData).DataSet
      DisplayProvider()
      EnableList()
      objTimer.Start()
    End If
    objFindProvider.Dispose()
  End Sub

  Private Sub dtpBegDate_ValueChanged() Handles dtpBegDate.ValueChanged
    objTimer.Start()
  End Sub

  Private Sub dtpEndDate_ValueChanged() Handles dtpEndDate.ValueChanged
    objTimer.Start()
  End Sub

  ''' <summary>
  ''' Typed text never stays, since DisplayList rewrites the box from mobjListDataSet.
  ''' </summary>
  Private Sub txtList_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtList.TextChanged

    DisplayList()
  End Sub

  ''' <summary>
  ''' Opens the BILLLIST code lookup seeded with the current list. On OK, the chosen list becomes
  ''' both the query filter and the target of list writes.
  ''' </summary>
  Private Sub txtList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtList.DoubleClick

    Dim objLookUp As _Interface.ILookUp = New LookUpCode
    DirectCast(objLookUp, LookUpCode).Wild = True
    DirectCast(objLookUp, _Interface.IData).DataSet = mobjListDataSet
    objLookUp.LookUpInfo = mobjListLookUpInfo
    If DirectCast(objLookUp, Form).ShowDialog(Me) = DialogResult.OK Then
      mobjListDataSet = DirectCast(objLookUp, _Interface.IData).DataSet
      DisplayList()
      EnableList()
      objTimer.Start()
    End If
    DirectCast(objLookUp, Form).Dispose()
  End Sub

  ''' <summary>
  ''' The Delete key raises no KeyPress, so it is caught here to open the same lookup.
  ''' </summary>
  Private Sub txtList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtList.KeyDown
    If e.KeyCode = Keys.Delete Then
      txtList_DoubleClick(sender, Nothing)
    End If
  End Sub

  ''' <summary>
  ''' Any character key opens the lookup instead of editing the text.
  ''' </summary>
  Private Sub txtList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtList.KeyPress

    txtList_DoubleClick(sender, Nothing)
    'Suppress the beep
    e.Handled = True
  End Sub

  ''' <summary>
  ''' The column order must match ColumnIndex.
  ''' </summary>
  Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout

    ctlGrid.Column(New GridColumn(CType(2, GridDataType), "Date", , , , , , , , , ))
    ctlGrid.Column(New GridColumn(GridDataType.StringType, "Invoice #", , 85, , , , , , , ))
    ctlGrid.Column(New GridColumn(GridDataType.StringType, "Last", , 120, , , , , , , ))
    ctlGrid.Column(New GridColumn(GridDataType.StringType, "First", , 90, , , , , , , ))
    ctlGrid.Column(New GridColumn(GridDataType.StringType, "Type", , 40, , , True, , , , ))
  End Sub

  Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption

    strCaption = Name
  End Sub

  ''' <summary>
  ''' Fills the grid from mobjDataSet in reverse, so the invoice at index i goes to row Count - 1 -
  ''' i. It uses Invoices child relations 0 (InvoiceNo), 3 (PatientName) and 8 (Type).
  ''' </summary>
  Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad

    Dim objNumberInvoiceNoRelation As DataRelation = mobjDataSet.Invoices.ChildRelations(0) ' InvoiceNo
    Dim objPatientNamePatientRelation As DataRelation = mobjDataSet.Invoices.ChildRelations(3) ' PatientName
    Dim objPaymentTypeTypeRelation As DataRelation = mobjDataSet.Invoices.ChildRelations(8) ' Type
    Dim intRow As Integer = mobjDataSet.Invoices.Count
    Dim strType As String
    For Each objInvoice As InvoicesDataSet.Invoice In mobjDataSet.Invoices
      intRow -= 1
      For Each objType As InvoicesDataSet.Type In objInvoice.GetChildRows(objPaymentTypeTypeRelation)
        ' strType carries over between invoices, so an invoice without a Type row reuses the
        ' previous one's color key. A Type code of "Private" gives "BILL-PRIVATE".
        strType = "BILL-" & UCase(objType.Code)
      Next
      ctlGrid.Color("Internal$" & strType, HeroApplication.Color(strType, cboType.Text = "All"))

      ctlGrid(intRow, ColumnIndex.InvoiceDate) = objInvoice.InvoiceDate
      For Each objInvoiceNo As InvoicesDataSet.InvoiceNo In objInvoice.GetChildRows(objNumberInvoiceNoRelation)
        ctlGrid(intRow, ColumnIndex.InvoiceNo) = objInvoiceNo.SiteInvoiceNo
      Next
      For Each objName As InvoicesDataSet.PatientName In objInvoice.GetChildRows(objPatientNamePatientRelation)
        ctlGrid(intRow, ColumnIndex.LastName) = objName.LastName
        ctlGrid(intRow, ColumnIndex.FirstName) = objName.FirstName
      Next
      For Each objType As InvoicesDataSet.Type In objInvoice.GetChildRows(objPaymentTypeTypeRelation)
        ctlGrid(intRow, ColumnIndex.Type) = objType.Code
      Next
    Next
  End Sub

  ''' <summary>
  ''' Builds a lookup InvoicesDataSet holding the selected invoice's site number and namespace, and
  ''' opens it in a Bill form. The row comes from ctlGrid.Row, using the same reverse mapping as
  ''' WriteBill.
  ''' </summary>
  Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open

    Dim objInvoicesDataSet As New InvoicesDataSet
    objInvoicesDataSet.EnforceConstraints = False

    Dim objInvoice As InvoicesDataSet.Invoice = objInvoicesDataSet.Invoices.NewInvoice
    objInvoicesDataSet.Invoices.AddInvoice(objInvoice)

    Dim objNewInvoiceNo As InvoicesDataSet.InvoiceNo = objInvoicesDataSet.InvoiceNos.NewInvoiceNo
    objNewInvoiceNo.SetParentRow(objInvoice)
    objInvoicesDataSet.InvoiceNos.AddInvoiceNo(objNewInvoiceNo)

    Dim objInvoiceInvoiceNoRelation As DataRelation = mobjDataSet.Invoices.ChildRelations(0)
    For Each objInvoiceNo As InvoicesDataSet.InvoiceNo In mobjDataSet.Invoices(mobjDataSet.Invoices.Count - ctlGrid.Row - 1).GetChildRows(objInvoiceInvoiceNoRelation)
      objNewInvoiceNo.SiteInvoiceNo = objInvoiceNo.SiteInvoiceNo
    Next

    Dim objNewSiteNo As InvoicesDataSet.SiteNo = objInvoicesDataSet.SiteNos.NewSiteNo
    objNewSiteNo.SetParentRow(objInvoice)
    objInvoicesDataSet.SiteNos.AddSiteNo(objNewSiteNo)
    Dim objNumberInvoicesSiteNoRelation As DataRelation = mobjDataSet.Invoices.ChildRelations(1)
    For Each objInvoiceNoSiteNo As InvoicesDataSet.SiteNo In mobjDataSet.Invoices(mobjDataSet.Invoices.Count - ctlGrid.Row - 1).GetChildRows(objNumberInvoicesSiteNoRelation)
      objNewSiteNo._NameSpace = objInvoiceNoSiteNo._NameSpace
    Next

    HeroApplication.LoadForm(New Bill, objInvoicesDataSet)
  End Sub

  Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey

    ' Settings are stored under the form name plus GridVersion, such as Name & "1002", so changing
    ' GridVersion changes the key.
    strRegistryKey = Name & CStr(GridVersion)
  End Sub

  ''' <summary>
  ''' Reloads only when data has been read.
  ''' </summary>
  Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad

    If Not mobjDataSet Is Nothing Then
      ctlGrid.LoadData(mobjDataSet.Invoices.Count)
    End If
  End Sub

  ''' <summary>
  ''' Leaves rows in DataLoad order, which the Count - Row - 1 mapping in WriteBill and ctlGrid_Open
  ''' relies on.
  ''' </summary>
  Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData

    intSortData = NoSort
  End Sub

  ''' <summary>
  ''' Rereads asynchronously only for invoice (14) and payment (16) notifications that touch this
  ''' query. A match on either the new or the old version triggers it, and VB's Or evaluates both
  ''' calls.
  ''' </summary>
  Private Sub INotify_Notify(ByVal intNotifyType As Integer, ByVal objNewDataSet As DataSet, ByVal objOldDataSet As DataSet) Implements _Interface.INotify.Notify

    Select Case intNotifyType
      Case 14, 16
        If IsCovered(intNotifyType, objNewDataSet) Or IsCovered(intNotifyType, objOldDataSet) Then

          Utility.ReadAsyncExecute(AddressOf ProxyCallBack, GridVersion, Datas(GridVersion, mobjProviderDataSet, mobjInsurerDataSet, cboStatus.Text, cboType.Text, dtpBegDate.Value, dtpEndDate.Value, "", mstrListCode), GridVersion, 19, Text)
        End If
    End Select
  End Sub

  Private Function IRecord_Compare() As Boolean Implements _Interface.IRecord.Compare

    Return True
  End Function

  Private Function IRecord_Delete() As Boolean Implements _Interface.IRecord.Delete

    ' Returning Nothing from a Boolean function yields False.
    Return Nothing
  End Function

  Private Function IRecord_Description() As String Implements _Interface.IRecord.Description

    Return Name
  End Function

  ''' <summary>
  ''' Serves report data with the same query as cmdBill's read. When a report row is given, its
  ''' Override replaces the read name and True is passed as the first ReadExecute argument. The time
  ''' part is dropped from both dates.
  ''' </summary>
  Private Function IRecord_FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements _Interface.IRecord.FetchData

    Dim strOverride As String = ""
    If Not objDataRow Is Nothing Then
      strOverride = CType(objDataRow, ReportsDataSet.Report).Override
    End If
    Return Utility.ReadExecute(Not objDataRow Is Nothing, GridVersion, Datas(15, mobjProviderDataSet, mobjInsurerDataSet, cboStatus.Text, cboType.Text, dtmBegDate.Date, dtmEndDate.Date, strOverride, mstrListCode), 15, 21, Text, "")
  End Function

  Private Function IRecord_OkCOpy() As Boolean Implements _Interface.IRecord.OkCOpy

    Return False
  End Function

  Private Function IRecord_OkDelete() As Boolean Implements _Interface.IRecord.OkDelete

    Return False
  End Function

  ''' <summary>
  ''' Reports require a provider. True is returned whether or not a report ran.
  ''' </summary>
  Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements _Interface.IRecord.Print

    If Not mobjProviderDataSet Is Nothing Then
      Utility.PrintExecute(intPrintType, Name, Me, dtpBegDate.Value, dtpEndDate.Value, cboStatus.Text, cboType.Text, Nothing)
    Else
      MsgBox("Please select a Provider before running a report.", MsgBoxStyle.Exclamation, Text)
    End If
    Return True
  End Function

  Private Function IRecord_Save() As Boolean Implements _Interface.IRecord.Save

    Return True
  End Function

  Private Sub IRecord_Copy() Implements _Interface.IRecord.Copy

  End Sub

  ''' <summary>
  ''' Refresh only schedules the timer read.
  ''' </summary>
  Private Sub IRecord_Refresh() Implements _Interface.IRecord.Refresh

    objTimer.Start()
  End Sub

  ''' <summary>
  ''' Restores the defaults: the application's current provider, the begin date reset to a fixed
  ''' literal and the end date to today, the default status and type indexes, and no list.
  ''' </summary>
  Private Sub IRecord_Undo() Implements _Interface.IRecord.Undo

    mobjProviderDataSet = HeroApplication.Provider
    DisplayProvider()

    dtpBegDate.Value = CDate(#12/30/1899#)
    dtpEndDate.Value = Today
    cboStatus.SelectedIndex = DefaultIndexStatus
    cboType.SelectedIndex = DefaultIndexType
    ' The lookup targets BILLLIST codes in dataset 10, with wildcards on.
    mobjListLookUpInfo = New LookUpInfo()
    With mobjListLookUpInfo
      .Name = "Bill List"
      .Wild = True
      .DataSet = 10
      .CodeTable = "BILLLIST"
    End With
    mobjListDataSet = Nothing
    DisplayList()
    objTimer.Start()
  End Sub

  ''' <summary>
  ''' Stopping the timer first makes each tick one-shot, so several filter changes before it fires
  ''' lead to a single read. Without a provider, mobjDataSet stays Nothing and DataLoad empties the
  ''' grid and leaves the caption bare.
  ''' </summary>
  Private Sub objTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles objTimer.Tick

    objTimer.Stop()
    mobjDataSet = Nothing
    If Not mobjProviderDataSet Is Nothing Then
      HeroApplication.WaitCursor(True)
      mobjDataSet = Utility.ReadExecute(False, GridVersion, Datas(GridVersion, mobjProviderDataSet, mobjInsurerDataSet, cboStatus.Text, cboType.Text, dtpBegDate.Value, dtpEndDate.Value, "", mstrListCode), GridVersion, 19, Text, "")
      HeroApplication.WaitCursor(False)
    End If
    DataLoad()
  End Sub

End Class
