' Lets the user search for invoice items to bill, using the patient, insurer and provider chosen
' elsewhere, and hands back the selected item. Those context data sets come in through the IData
' DataSet setter, which also shows them in labels. Setting the provider data set starts a timer
' whose tick runs the search. cmdFind_Click builds a request data set from the context, runs it
' through Utility.ReadExecute and loads the result into the grid in reverse row order. The DataSet
' getter then copies the selected grid row into a new one-item data set, using the same reverse
' mapping.
Imports System.Windows.Forms
Imports HeroClass.InvoiceItemsDataSet
Imports HeroClass.PatientsDataSet
Imports HeroClass.InsurerDataSet
Imports HeroClass.ProviderDataSet
Imports HeroClass

Public Class FindBillItem
   Inherits System.Windows.Forms.Form
   Implements HeroClass._Interface.IData

#Region " Windows Form Designer generated code "

   Public Sub New()
      MyBase.New()

      'This call is required by the Windows Form Designer.
      InitializeComponent()

      'Add any initialization after the InitializeComponent() call

   End Sub

#End Region

   ''' <summary>
   ''' Result of the last search; Nothing before the first search and while a search is running.
   ''' cmdOK_Click and the DataSet getter both test it.
   ''' </summary>
   Private mobjDataSet As InvoiceItemsDataSet
   Private mobjPatientDataSet As PatientsDataSet
   Private mobjInsurerDataSet As InsurerDataSet
   Private mobjProviderDataSet As ProviderDataSet

   ''' <summary>
   ''' Grid column positions; they must follow the order in which ctlGrid_BuildLayout adds the
   ''' columns.
   ''' </summary>
   Private Enum ColumnIndex
      InvoiceNo = 0
      ItemDate = 1
      Fee = 2
      OpenAmt = 3
      Patient = 4
   End Enum

   ''' <summary>
   ''' Opens a read-only handle on each access; the caller owns it and disposes it with Using.
   ''' </summary>
   Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
      Get
         Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
      End Get
   End Property

   ''' <summary>
   ''' Shows the last name of the insurer's last Name row; the label is left blank when no insurer
   ''' data set has been supplied.
   ''' </summary>
   Private Sub DisplayInsurer()
      Dim strInsurer As String

      If Not mobjInsurerDataSet Is Nothing Then
         For Each objName As InsurerDataSet.Name In mobjInsurerDataSet.Names
            strInsurer = objName.LastName
         Next
      End If
      lblInsurer.Text = strInsurer
   End Sub

   ''' <summary>
   ''' Builds a label such as "Last, First - birthdate - healthnumber" from the last Name row. Each
   ''' birth date that differs from the literal tested below is appended, and so is each identifier
   ''' whose child type has the code HealthNo.
   ''' </summary>
   Private Sub DisplayPatient()
      Dim objPatient As PatientsDataSet.Patient
      Dim objPatientID As PatientsDataSet.PatientID
      Dim objDataRelation As DataRelation
      Dim objPatientIDType As PatientsDataSet.PatientIDType
      Dim objName As PatientsDataSet.Name
      Dim strPatient As String

      If Not mobjPatientDataSet Is Nothing Then
         For Each objName In mobjPatientDataSet.Names
            strPatient = objName.LastName & ", " & objName.FirstName
         Next
         For Each objPatient In mobjPatientDataSet.Patients
            If Not objPatient.BirthDate = #12/30/1899# Then
               strPatient = strPatient & " - " & objPatient.BirthDate
            End If
         Next
         ' The first child relation of PatientIDs leads to each ID's type rows, and only that
         ' relation is used to find the ID's code.
         objDataRelation = mobjPatientDataSet.PatientIDs.ChildRelations(0)
         For Each objPatientID In mobjPatientDataSet.PatientIDs
            For Each objPatientIDType In objPatientID.GetChildRows(objDataRelation)
               If objPatientIDType.Code = "HealthNo" Then
                  strPatient = strPatient & " - " & objPatientID.Identifier
               End If
            Next
         Next
      End If
      lblPatient.Text = strPatient
   End Sub

   ''' <summary>
   ''' Shows "Last, First" from the last Name row, followed by " - identifier" for every RoleID row.
   ''' </summary>
   Private Sub DisplayProvider()
      Dim objName As ProviderDataSet.Name
      Dim objRoleID As ProviderDataSet.RoleID
      Dim strProvider As String

      If Not mobjProviderDataSet Is Nothing Then
         For Each objName In mobjProviderDataSet.Names
            strProvider = objName.LastName & ", " & objName.FirstName
         Next
         For Each objRoleID In mobjProviderDataSet.RoleIDs
            strProvider = strProvider & " - " & objRoleID.Identifier
         Next
      End If
      lblProvider.Text = strProvider
   End Sub

   ''' <summary>
   ''' Builds a one-item InvoiceItemsDataSet as the search request, runs it and fills the grid with
   ''' the result. The patient and provider data sets are read here without a null check, so both
   ''' must be supplied first.
   ''' </summary>
   Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click
      Dim objDataSet As InvoiceItemsDataSet
      Dim objInvoiceItem As InvoiceItemsDataSet.InvoiceItem
      Dim objInvoiceNo As InvoiceItemsDataSet.InvoiceNo
      Dim objItemFee As InvoiceItemsDataSet.ItemFee
      Dim objPatientName As InvoiceItemsDataSet.PatientName
      Dim objSiteNo As InvoiceItemsDataSet.SiteNo
      Dim objPatientID As InvoiceItemsDataSet.PatientID
      Dim objPatientsPatientID As PatientsDataSet.PatientID
      Dim objPatientIDType As PatientsDataSet.PatientIDType
      Dim objInsurerID As InsurerDataSet.InsurerID
      Dim objInsurer As InvoiceItemsDataSet.Insurer
      Dim objRole As ProviderDataSet.Role
      Dim objProviderRoleID As ProviderDataSet.RoleID
      Dim objRoleID As InvoiceItemsDataSet.RoleID
      Dim strPatientID As String
      Dim strRoleID As String
      Dim strInsurerID As String
      Dim objDataRelation As DataRelation
      Dim objPatientIDRelation As DataRelation

      ' Clears the previous result and empties the grid, so OK and the getter see no stale rows
      ' while the search runs. DoEvents lets the form repaint before the blocking call.
      mobjDataSet = Nothing
      ctlGrid.LoadData(0)
      System.Windows.Forms.Application.DoEvents()
      HeroApplication.WaitCursor(True)
      Enable(False)

      objDataSet = New InvoiceItemsDataSet
      ' Lets request rows be added with only the fields the search needs filled in.
      objDataSet.EnforceConstraints = False

      objInvoiceItem = objDataSet.InvoiceItems.NewInvoiceItem
      objDataSet.InvoiceItems.AddInvoiceItem(objInvoiceItem)
      ' The request mode depends only on whether an insurer data set was supplied.
      objInvoiceItem.ModifyRead = CStr(IIf(mobjInsurerDataSet Is Nothing, "Private", "Insurer"))

      objSiteNo = objDataSet.SiteNos.NewSiteNo
      objSiteNo.SetParentRow(objInvoiceItem)
      objDataSet.SiteNos.AddSiteNo(objSiteNo)
      ' The site number is read from the machine registry each time a search runs.
      Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
         objSiteNo._NameSpace = CStr(objKey.GetValue("SiteNo"))
      End Using

      objDataRelation = mobjPatientDataSet.Patients.ChildRelations(0)
      objPatientIDRelation = mobjPatientDataSet.PatientIDs.ChildRelations(0)
      ' Walks Patients to their PatientIDs and then to their ID types. The identifier of the last
      ' ID whose type code is LocalGuid is kept; if none is found, the request carries an empty
      ' identifier.
      For Each objPatient As PatientsDataSet.Patient In mobjPatientDataSet.Patients
         For Each objPatientsPatientID In objPatient.GetChildRows(objDataRelation)
            For Each objPatientIDType In objPatientsPatientID.GetChildRows(objPatientIDRelation)
               If objPatientIDType.Code = "LocalGuid" Then
                  strPatientID = objPatientsPatientID.Identifier
               End If
            Next
         Next
      Next
      objPatientID = objDataSet.PatientIDs.NewPatientID
      objPatientID.SetParentRow(objInvoiceItem)
      objDataSet.PatientIDs.AddPatientID(objPatientID)
      objPatientID.Identifier = strPatientID

      ' Keeps the identifier of the last RoleID found under any Role.
      objDataRelation = mobjProviderDataSet.Roles.ChildRelations(0)
      For Each objRole In mobjProviderDataSet.Roles
         For Each objProviderRoleID In objRole.GetChildRows(objDataRelation)
            strRoleID = objProviderRoleID.Identifier
         Next
      Next
      objRoleID = objDataSet.RoleIDs.NewRoleID
      objRoleID.SetParentRow(objInvoiceItem)
      objDataSet.RoleIDs.AddRoleID(objRoleID)
      objRoleID.Identifier = strRoleID

      ' An Insurer row is added to the request only in insurer mode, matching the ModifyRead value
      ' set above.
      If Not mobjInsurerDataSet Is Nothing Then
         For Each objInsurerID In mobjInsurerDataSet.InsurerIDs
            strInsurerID = objInsurerID.Identifier
         Next
         objInsurer = objDataSet.Insurers.NewInsurer
         objInsurer.SetParentRow(objInvoiceItem)
         objDataSet.Insurers.AddInsurer(objInsurer)
         objInsurer.Identifier = strInsurerID
      End If

      ' The returned data set replaces mobjDataSet, and its item count sizes the grid.
      mobjDataSet = CType(Utility.ReadExecute(False, 1015, objDataSet, 1015, 19, Text, ""), InvoiceItemsDataSet)
      ctlGrid.LoadData(mobjDataSet.InvoiceItems.Count)

      HeroApplication.WaitCursor(False)
      Enable(True)
   End Sub

   ''' <summary>
   ''' When no search has finished yet, OK runs one first; otherwise this handler does nothing
   ''' itself.
   ''' </summary>
   Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
      If mobjDataSet Is Nothing Then
         cmdFind_Click(Me, Nothing)
      End If
   End Sub

   ''' <summary>
   ''' Columns are added in ColumnIndex order; the Proc. column holds the fee code.
   ''' </summary>
   Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
      ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Invoice #", Nothing, 60, 0, False, False, False, False, False, Nothing))
      ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Date", Nothing, 0, 0, False, False, False, False, False, Nothing))
      ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Proc.", Nothing, 35, 0, False, False, False, False, False, Nothing))
      ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Currency, "Open", Nothing, 0, 0, False, False, False, False, False, Nothing))
      ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.String, "Patient", Nothing, 105, 0, False, False, False, False, False, Nothing))
   End Sub

   ''' <summary>
   ''' Rows are filled in reverse order. With 3 items, the first item goes to row 2 and the last to
   ''' row 0. The DataSet getter undoes this with Count - Row - 1.
   ''' </summary>
   Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
      Dim intRow As Integer
      Dim objInvoiceItem As InvoiceItemsDataSet.InvoiceItem
      Dim objInvoiceNo As InvoiceItemsDataSet.InvoiceNo
      Dim objItemFee As InvoiceItemsDataSet.ItemFee
      Dim objPatientName As InvoiceItemsDataSet.PatientName
      Dim objDataRelation1 As DataRelation
      Dim objDataRelation2 As DataRelation
      Dim objDataRelation3 As DataRelation

      ' Child relations 4, 5 and 6 of InvoiceItems are taken to be InvoiceNos, ItemFees and
      ' PatientNames. The DataSet getter uses the same indexes, so both places must change
      ' together.
      objDataRelation1 = mobjDataSet.InvoiceItems.ChildRelations(4)
      objDataRelation2 = mobjDataSet.InvoiceItems.ChildRelations(5)
      objDataRelation3 = mobjDataSet.InvoiceItems.ChildRelations(6)
      intRow = mobjDataSet.InvoiceItems.Count
      For Each objInvoiceItem In mobjDataSet.InvoiceItems
         intRow -= 1
         ctlGrid.Item(intRow, ColumnIndex.ItemDate) = objInvoiceItem.ItemDate
         ' Open amount is bill plus both taxes, less adjustments and payments. For example, 100 +
         ' 8 + 5 - 10 - 50 = 53.
         ctlGrid.Item(intRow, ColumnIndex.OpenAmt) = _
            objInvoiceItem.BillAmt + objInvoiceItem.PstAmt + objInvoiceItem.GstAmt _
               - objInvoiceItem.AdjustAmt - objInvoiceItem.PaidAmt
         For Each objInvoiceNo In objInvoiceItem.GetChildRows(objDataRelation1)
            ctlGrid.Item(intRow, ColumnIndex.InvoiceNo) = objInvoiceNo.SiteInvoiceNo
         Next
         For Each objItemFee In objInvoiceItem.GetChildRows(objDataRelation2)
            ctlGrid.Item(intRow, ColumnIndex.Fee) = objItemFee.Code
         Next
         For Each objPatientName In objInvoiceItem.GetChildRows(objDataRelation3)
            ' Shows last name and first initial, for example "Last, F".
            ctlGrid.Item(intRow, ColumnIndex.Patient) = objPatientName.LastName & ", " & Mid(objPatientName.FirstName, 1, 1)
         Next
      Next
      ctlGrid.Col = ColumnIndex.InvoiceNo
      ctlGrid.Focus()
   End Sub

   ''' <summary>
   ''' Opening a row acts the same as pressing OK.
   ''' </summary>
   Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
      cmdOK.PerformClick()
   End Sub

   ''' <summary>
   ''' Sorting is turned off because the getter finds the source item by row position; a sorted grid
   ''' would return the wrong item.
   ''' </summary>
   Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData
      intSortData = NoSort
   End Sub

   ''' <summary>
   ''' Fires once: the timer is stopped before the search, so the search runs a single time after
   ''' the provider data set arrives.
   ''' </summary>
   Private Sub objTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objTimer.Tick
      objTimer.Stop()
      cmdFind_Click(Me, Nothing)
   End Sub

   ''' <summary>
   ''' Disables the buttons during a search so OK, Cancel or Find cannot run while the grid is being
   ''' reloaded.
   ''' </summary>
   Private Sub Enable(ByVal blnEnable As Boolean)
      cmdOK.Enabled = blnEnable
      cmdCancel.Enabled = blnEnable
      cmdFind.Enabled = blnEnable
   End Sub

   ''' <summary>
   ''' The getter returns Nothing when there is no result or the grid row lies past the last item.
   ''' Otherwise it returns a new data set holding one item, with its invoice number, fee and
   ''' patient name copied from the selected row. The setter takes the context data sets one at a
   ''' time, by type.
   ''' </summary>
   Private Property DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
      Get
         Dim objDataSet As InvoiceItemsDataSet
         Dim objInvoiceItem As InvoiceItemsDataSet.InvoiceItem
         Dim objInvoiceNo As InvoiceItemsDataSet.InvoiceNo
         Dim objItemFee As InvoiceItemsDataSet.ItemFee
         Dim objPatientName As InvoiceItemsDataSet.PatientName
         Dim objSourceItem As InvoiceItemsDataSet.InvoiceItem
         Dim objSourceInvoiceNo As InvoiceItemsDataSet.InvoiceNo
         Dim objSourceItemFee As InvoiceItemsDataSet.ItemFee
         Dim objSourcePatientName As InvoiceItemsDataSet.PatientName

         If Not mobjDataSet Is Nothing Then
            ' Row 0 with 3 items maps to source index 3 - 0 - 1 = 2, which is the row DataLoad
            ' wrote last item into.
            If ctlGrid.Row < mobjDataSet.InvoiceItems.Count Then
               objDataSet = New InvoiceItemsDataSet
               objDataSet.EnforceConstraints = False

               objInvoiceItem = objDataSet.InvoiceItems.NewInvoiceItem
               objDataSet.InvoiceItems.AddInvoiceItem(objInvoiceItem)

               objInvoiceNo = objDataSet.InvoiceNos.NewInvoiceNo
               objInvoiceNo.SetParentRow(objInvoiceItem)
               objDataSet.InvoiceNos.AddInvoiceNo(objInvoiceNo)

               objItemFee = objDataSet.ItemFees.NewItemFee
               objItemFee.SetParentRow(objInvoiceItem)
               objDataSet.ItemFees.AddItemFee(objItemFee)

               objPatientName = objDataSet.PatientNames.NewPatientName
               objPatientName.SetParentRow(objInvoiceItem)
               objDataSet.PatientNames.AddPatientName(objPatientName)

               objSourceItem = mobjDataSet.InvoiceItems(mobjDataSet.InvoiceItems.Count - ctlGrid.Row - 1)
               objInvoiceItem.ItemDate = objSourceItem.ItemDate
               objInvoiceItem.BillAmt = objSourceItem.BillAmt
               objInvoiceItem.PstAmt = objSourceItem.PstAmt
               objInvoiceItem.GstAmt = objSourceItem.GstAmt
               objInvoiceItem.AdjustAmt = objSourceItem.AdjustAmt
               objInvoiceItem.PaidAmt = objSourceItem.PaidAmt
               For Each objSourceInvoiceNo In objSourceItem.GetChildRows(mobjDataSet.InvoiceItems.ChildRelations(4))
                  objInvoiceNo.SiteInvoiceNo = objSourceInvoiceNo.SiteInvoiceNo
               Next
               For Each objSourceItemFee In objSourceItem.GetChildRows(mobjDataSet.InvoiceItems.ChildRelations(5))
                  objItemFee.Code = objSourceItemFee.Code
                  objItemFee.Description = objSourceItemFee.Description
               Next
               For Each objSourcePatientName In objSourceItem.GetChildRows(mobjDataSet.InvoiceItems.ChildRelations(6))
                  objPatientName.LastName = objSourcePatientName.LastName
                  objPatientName.FirstName = objSourcePatientName.FirstName
               Next
               Return objDataSet
            End If
         End If
      End Get
      Set(ByVal Value As System.Data.DataSet)
         ' The type checks are independent, so each call stores and displays only the data set
         ' type it was given.
         If TypeOf Value Is PatientsDataSet Then
            mobjPatientDataSet = CType(Value, PatientsDataSet)
            DisplayPatient()
         End If
         If TypeOf Value Is InsurerDataSet Then
            ' Supplying an insurer relabels the payor button to offer switching back to the
            ' patient.
            cmdPayor.Text = "&Patient..."
            mobjInsurerDataSet = CType(Value, InsurerDataSet)
            DisplayInsurer()
         End If
         If TypeOf Value Is ProviderDataSet Then
            mobjProviderDataSet = CType(Value, ProviderDataSet)
            DisplayProvider()
            ' The provider data set starts the automatic search, so the patient data set must
            ' already have been set when it arrives.
            objTimer.Start()
         End If
      End Set
   End Property

   ''' <summary>
   ''' Required by IData; this form keeps no state that needs clearing here.
   ''' </summary>
   Private Sub Clear() Implements HeroClass._Interface.IData.Clear
      ' Nothing to do.
   End Sub

   ''' <summary>
   ''' Required by IData; context data arrives only through the DataSet setter.
   ''' </summary>
   Private Sub LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
      ' Nothing to do.
   End Sub

End Class
