' The billing-file modules that ProcessBillingFile.vb calls (the maker's own, missing from the first commit), with only the
' members it calls. They work on the bills (InvoiceDataSet) through DataProcess: the ministry's fixed-width records,
' a bill found by its accounting number (InvoiceNo.SiteInvoiceNo) and the provider by its billing number (RoleID).
Namespace Global.HEROOnMroProc
  Public Class OnMro
    ''' <summary>Reads a ministry error response file (E/F) of a provider into the database: the bills it names are set to Error.</summary>
    Public Sub ProcessResponseError(ByVal strSiteNo As String, ByVal strDataBaseName As String, ByVal strFileName As String, _
        ByVal strNotes As String, ByVal objState As Object)
      Response(strDataBaseName, strFileName, strNotes, "HXH", "Error")
    End Sub
    ''' <summary>
    ''' Reads a ministry remittance advice file (P/S) of a provider into the database: the bills it names are set to Paid,
    ''' and what it pays is the ministry's payment (PaymentDataSet, referenced by the file's name), whose results name the
    ''' bill, item date and fee code of each item.
    ''' </summary>
    Public Sub ProcessResponseRa(ByVal strSiteNo As String, ByVal strDataBaseName As String, ByVal strFileName As String, _
        ByVal strNotes As String, ByVal objState As Object)
      Response(strDataBaseName, strFileName, strNotes, "HR4", "Paid")
    End Sub
    ' a claim record (strClaim) gives the accounting number (24-31); an RA item (HR5) the service date (16-23), the
    ' service code (26-30) and the amount paid (38-43, sign 44)
    Private Sub Response(ByVal strDataBaseName As String, ByVal strFileName As String, ByVal strNotes As String, ByVal strClaim As String, _
        ByVal strStatus As String)
      Dim objDP As New HeroClass.DataProcess
      objDP.DataBaseName = strDataBaseName
      Dim objPaymentDS As New HeroClass.PaymentDataSet
      objPaymentDS.EnforceConstraints = False
      Dim objPayment As HeroClass.PaymentDataSet.Payment = objPaymentDS.Payments.NewPayment
      objPaymentDS.Payments.AddPayment(objPayment)
      objPayment.PaymentDate = Today
      objPayment.Reference = strFileName
      objPayment.PaidAmt = 0
      objPayment.OpenAmt = 0
      Dim strInvoiceNo As String = ""
      For Each strLine As String In Split(Replace(strNotes & "", vbCr, ""), vbLf)
        If Left(strLine, 3) = strClaim Then
          strInvoiceNo = Trim(Mid(strLine, 24, 8))
          Dim objInvoiceDS As HeroClass.InvoiceDataSet = HEROOnMriProc.OnMri.Invoices(objDP, "SiteInvoiceNo", strInvoiceNo)
          For Each objStatus As HeroClass.InvoiceDataSet.Status In objInvoiceDS.Statuses
            objStatus.Code = strStatus
          Next
          For Each objInvoiceNo As HeroClass.InvoiceDataSet.InvoiceNo In objInvoiceDS.InvoiceNos
            objInvoiceNo.ResponseDate = Today
          Next
          objDP.Write(objInvoiceDS)
        ElseIf Left(strLine, 3) = "HR5" Then
          Dim objResult As HeroClass.PaymentDataSet.InvoiceItemResult = objPaymentDS.InvoiceItemResults.NewInvoiceItemResult
          objResult.SetParentRow(objPayment)
          objPaymentDS.InvoiceItemResults.AddInvoiceItemResult(objResult)
          objResult.PaidAmt = Val(Mid(strLine, 38, 6)) / 100 * IIf(Mid(strLine, 44, 1) = "-", -1, 1)
          objResult.ResultDate = Today
          objPayment.PaidAmt += objResult.PaidAmt
          Dim objInvoiceNo As HeroClass.PaymentDataSet.InvoiceNo = objPaymentDS.InvoiceNos.NewInvoiceNo
          objInvoiceNo.SetParentRow(objResult)
          objPaymentDS.InvoiceNos.AddInvoiceNo(objInvoiceNo)
          objInvoiceNo.SiteInvoiceNo = strInvoiceNo
          Dim objItem As HeroClass.PaymentDataSet.InvoiceItem = objPaymentDS.InvoiceItems.NewInvoiceItem
          objItem.SetParentRow(objResult)
          objPaymentDS.InvoiceItems.AddInvoiceItem(objItem)
          objItem.ItemDate = Date.ParseExact(Mid(strLine, 16, 8), "yyyyMMdd", Nothing)
          Dim objFee As HeroClass.PaymentDataSet.ItemFee = objPaymentDS.ItemFees.NewItemFee
          objFee.SetParentRow(objResult)
          objPaymentDS.ItemFees.AddItemFee(objFee)
          objFee.Code = Trim(Mid(strLine, 26, 5))
        End If
      Next
      If objPaymentDS.InvoiceItemResults.Count Then objDP.Write(objPaymentDS)
    End Sub
  End Class
End Namespace

Namespace Global.HEROOnMriProc
  Public Class OnMri
    ''' <summary>
    ''' Writes the claim (MRI) file of each billing number of the providers to the folder: a batch header (HEB), and for
    ''' each Open bill a claim header (HEH) and its items (HET), then the trailer (HEE); the bills become Submitted
    ''' (blnTest: the file only).
    ''' </summary>
    Public Sub ProcessSubmit(ByVal strLogFile As String, ByVal strSiteNo As String, ByVal strDataBaseName As String, _
        ByVal objProviderDS As HeroClass.ProviderDataSet, ByVal strFolder As String, ByVal blnTest As Boolean, ByVal objState As Object)
      Dim objDP As New HeroClass.DataProcess
      objDP.DataBaseName = strDataBaseName
      For Each objProvider As HeroClass.ProviderDataSet.Provider In objProviderDS.Providers
        For Each objRoleID As HeroClass.ProviderDataSet.RoleID In BillingNos(objProvider)
          Dim objInvoiceDS As HeroClass.InvoiceDataSet = Invoices(objDP, "Open", objRoleID.Identifier)
          If objInvoiceDS.Invoices.Count = 0 Then Continue For
          Dim objFile As New Text.StringBuilder
          Dim intItems As Integer
          objFile.AppendLine(("HEBV03" & Left(objProvider.OfficeCode & " ", 1) & Format(Today, "yyyyMMdd") & "0001" & _
            Space(11) & "0000" & objRoleID.Identifier.PadLeft(6, "0"c) & "00").PadRight(79))
          For Each objInvoice As HeroClass.InvoiceDataSet.Invoice In objInvoiceDS.Invoices
            ' one claim header, by the patient's health number (not its other identifiers) and the bill's version
            For Each objPatient As HeroClass.InvoiceDataSet.Patient In objInvoice.GetPatients()
              For Each objPatientID As HeroClass.InvoiceDataSet.PatientID In objPatient.GetPatientIDs()
                If objPatientID.GetPatientIDTypes().Length = 0 OrElse objPatientID.GetPatientIDTypes()(0).Code <> "HealthNo" Then Continue For
                objFile.AppendLine(("HEH" & Left(objPatientID.Identifier, 10).PadRight(10) & Left(objInvoice.Version & "", 2).PadRight(2) & _
                  Format(objPatient.BirthDate, "yyyyMMdd") & Left(objInvoice.GetInvoiceNos()(0).SiteInvoiceNo, 8).PadRight(8) & "HCPP").PadRight(79))
              Next
            Next
            For Each objItem As HeroClass.InvoiceDataSet.InvoiceItem In objInvoice.GetInvoiceItems()
              intItems += 1
              objFile.AppendLine(("HET" & Left(objItem.GetItemFees()(0).Code, 5).PadRight(5) & "  " & Format(objItem.BillAmt * 100, "000000") & _
                Format(objItem.Quantity, "00") & Format(objItem.ItemDate, "yyyyMMdd")).PadRight(79))
            Next
            ' a bill that its site sent Open has no status at the FMS before its claim
            If objInvoice.GetStatuses().Length = 0 Then objInvoiceDS.Statuses.AddStatus(objInvoice, "")
            objInvoice.GetStatuses()(0).Code = "Submitted"
            objInvoice.GetInvoiceNos()(0).SubmitDate = Today
          Next
          objFile.AppendLine(("HEE" & Format(objInvoiceDS.Invoices.Count, "0000") & "0000" & Format(intItems, "00000")).PadRight(79))
          ' H, the month's letter, the billing number, then the file's sequence number
          Dim strFileName As String = FileName(strFolder, "H", objRoleID.Identifier)
          IO.File.WriteAllText(strFileName, objFile.ToString)
          IO.File.AppendAllText(strLogFile, Now & ": MRI  - Site # = " & strSiteNo & " " & strFileName & vbCrLf)
          If Not blnTest Then objDP.Write(objInvoiceDS)
        Next
      Next
    End Sub

    ''' <summary>The provider's billing numbers: its RoleIDs other than the local one.</summary>
    Friend Shared Function BillingNos(ByVal objProvider As HeroClass.ProviderDataSet.Provider) As Generic.List(Of HeroClass.ProviderDataSet.RoleID)
      BillingNos = New Generic.List(Of HeroClass.ProviderDataSet.RoleID)
      For Each objRole As HeroClass.ProviderDataSet.Role In objProvider.GetRoles()
        For Each objRoleID As HeroClass.ProviderDataSet.RoleID In objRole.GetRoleIDs()
          If objRoleID.GetRoleIDTypes().Length = 0 OrElse objRoleID.GetRoleIDTypes()(0).Code <> "LocalGuid" Then BillingNos.Add(objRoleID)
        Next
      Next
    End Function

    ''' <summary>The bills with this status (or, for "SiteInvoiceNo", this accounting number) of a billing number (any when Nothing).</summary>
    Friend Shared Function Invoices(ByVal objDP As HeroClass.DataProcess, ByVal strStatus As String, ByVal strValue As String) As HeroClass.InvoiceDataSet
      Dim objInDS As New HeroClass.InvoiceDataSet
      objInDS.EnforceConstraints = False
      Dim objInvoice As HeroClass.InvoiceDataSet.Invoice = objInDS.Invoices.NewInvoice
      objInDS.Invoices.AddInvoice(objInvoice)
      If strStatus = "SiteInvoiceNo" Then
        Dim objInvoiceNo As HeroClass.InvoiceDataSet.InvoiceNo = objInDS.InvoiceNos.NewInvoiceNo
        objInvoiceNo.SetParentRow(objInvoice)
        objInDS.InvoiceNos.AddInvoiceNo(objInvoiceNo)
        objInvoiceNo.SiteInvoiceNo = strValue
      Else
        Dim objStatus As HeroClass.InvoiceDataSet.Status = objInDS.Statuses.NewStatus
        objStatus.SetParentRow(objInvoice)
        objInDS.Statuses.AddStatus(objStatus)
        objStatus.Code = strStatus
        Dim objRole As HeroClass.InvoiceDataSet.Role = objInDS.Roles.NewRole
        objRole.SetParentRow(objInvoice)
        objInDS.Roles.AddRole(objRole)
        Dim objRoleID As HeroClass.InvoiceDataSet.RoleID = objInDS.RoleIDs.NewRoleID
        objRoleID.SetParentRow(objRole)
        objInDS.RoleIDs.AddRoleID(objRoleID)
        objRoleID.Identifier = strValue
      End If
      Invoices = New HeroClass.InvoiceDataSet
      Invoices.EnforceConstraints = False
      objDP.Read(objInDS, Invoices)
      objDP.UnClean(Invoices)
    End Function

    ''' <summary>The next free file name of the folder: the prefix, the month's letter (A is January), the number, ".001" on.</summary>
    Friend Shared Function FileName(ByVal strFolder As String, ByVal strPrefix As String, ByVal strNo As String) As String
      Dim intSequence As Integer = 1
      Do
        FileName = IO.Path.Combine(strFolder, strPrefix & Chr(64 + Today.Month) & strNo & "." & Format(intSequence, "000"))
        intSequence += 1
      Loop While IO.File.Exists(FileName)
    End Function
  End Class
End Namespace

Namespace Global.HEROOnObecInProc
  Public Class OnObecIn
    ''' <summary>
    ''' Writes the health card validation (OBEC) request file of each billing number of the providers to the folder: one
    ''' record (OBEC01, health number, version code) for each patient of its Open bills, checked before they are claimed.
    ''' </summary>
    Public Sub ProcessSubmit(ByVal strSiteNo As String, ByVal strDataBaseName As String, _
        ByVal objProviderDS As HeroClass.ProviderDataSet, ByVal strFolder As String, ByVal blnTest As Boolean, ByVal objState As Object)
      Dim objDP As New HeroClass.DataProcess
      objDP.DataBaseName = strDataBaseName
      For Each objProvider As HeroClass.ProviderDataSet.Provider In objProviderDS.Providers
        For Each objRoleID As HeroClass.ProviderDataSet.RoleID In HEROOnMriProc.OnMri.BillingNos(objProvider)
          Dim objFile As New Text.StringBuilder
          For Each objPatientID As HeroClass.InvoiceDataSet.PatientID In HEROOnMriProc.OnMri.Invoices(objDP, "Open", objRoleID.Identifier).PatientIDs
            If objPatientID.GetPatientIDTypes().Length = 0 OrElse objPatientID.GetPatientIDTypes()(0).Code <> "HealthNo" Then Continue For
            objFile.AppendLine("OBEC01" & Left(objPatientID.Identifier, 10).PadRight(10) & Left(objPatientID.Version & "", 2).PadRight(2))
          Next
          If objFile.Length Then IO.File.WriteAllText(HEROOnMriProc.OnMri.FileName(strFolder, "O", objRoleID.Identifier), objFile.ToString)
        Next
      Next
    End Sub
  End Class
End Namespace
