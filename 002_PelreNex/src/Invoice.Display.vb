' Manages the invoice control's display and its per-user defaults. Registry keys are scoped by
' user, control or parent form, and provider, and they hold layout choices and "FromPatient"
' default flags. Each Display* method turns one dataset field into a label string. The Default*
' methods build insurer or payor datasets from a default-patient result. A default-patient request
' is sent asynchronously through the proxy only for a new invoice whose flags ask for
' patient-based defaults. DisplayTotal sums the grid's charge columns and the payments stored on
' each item's results.
Imports System.Xml
Imports HeroClass
Imports HeroClass._Interface
Imports HeroClass.Proxy

Partial Public Class Invoice
    Inherits System.Windows.Forms.UserControl
    Implements IData, IPatient, IDefault

#Region " Windows Form Designer generated code "


#End Region


    ''' <summary>
    ''' Sets DoCloseAppointment on every invoice row. A stored value under the checkbox's name is
    ''' used when it exists and is non-empty; otherwise the flag defaults to True. The key is
    ''' reopened and disposed for each invoice.
    ''' </summary>
    Public Sub SetCloseAppointment()
        Dim objInvoice As InvoiceDataSet.Invoice

        For Each objInvoice In mobjDataSet.Invoices
            Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyDefault
                If objKey.GetValue(chkCloseAppointment.Name) IsNot Nothing AndAlso Len(CStr(objKey.GetValue(chkCloseAppointment.Name))) Then
                    objInvoice.DoCloseAppointment = CBool(objKey.GetValue(chkCloseAppointment.Name))
                Else
                    objInvoice.DoCloseAppointment = True
                End If
            End Using
        Next
    End Sub

    ''' <summary>
    ''' CreateSubKey opens the key or creates it, so callers always get a writable key. The key is
    ''' scoped to the current user and this control's Name and holds layout state such as
    ''' NotesVisible.
    ''' </summary>
    Private ReadOnly Property RegistryKey() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\FormLayout\" & HeroClass.Proxy.User & "\" & Name)
        End Get
    End Property

    ''' <summary>
    ''' Holds the defaults chosen per user, parent form and provider. When no provider is loaded the
    ''' suffix is Nothing, so the path ends at the form name and one shared key is used.
    ''' </summary>
    Private ReadOnly Property RegistryKeyDefault() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\Default\" & HeroClass.Proxy.User & "\" & ParentForm.Name & ProviderNoAndType)
        End Get
    End Property

    ''' <summary>
    ''' Builds a suffix from the first RoleID identifier and the first RoleType code only. For
    ''' example, identifier "A1" and code "X" give "\A1X". The result is Nothing when no provider
    ''' dataset is set.
    ''' </summary>
    Private ReadOnly Property ProviderNoAndType() As String
        Get
            Dim objRoleID As ProviderDataSet.RoleID
            Dim objRoleType As ProviderDataSet.RoleType
            Dim strReturn As String

            If mobjProviderDataSet IsNot Nothing Then
                strReturn = "\"
                For Each objRoleID In mobjProviderDataSet.RoleIDs
                    strReturn &= objRoleID.Identifier
                    Exit For
                Next

                For Each objRoleType In mobjProviderDataSet.RoleTypes
                    strReturn &= objRoleType.Code
                    Exit For
                Next
            End If

            Return strReturn
        End Get
    End Property

    ''' <summary>
    ''' Opened read-only; DefaultPatientPayor reads SiteNo from it.
    ''' </summary>
    Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

    ''' <summary>
    ''' A row counts as valid when column 0 holds a date other than the sentinel date literal and
    ''' column 1 has text.
    ''' </summary>
    Default Friend ReadOnly Property ValidRow(ByVal intRow As Integer) As Boolean
        Get
            Return CDate(ctlGrid.Item(intRow, 0, False)) <> #12/30/1899# And Len(CStr(ctlGrid.Item(intRow, 1, False))) <> Nothing
        End Get
    End Property

    ''' <summary>
    ''' Dispatches on the button's position in the toolbar, not on its name, so reordering buttons
    ''' changes behaviour. Indexes that are not listed do nothing.
    ''' </summary>
    Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
        Select Case tlbMain.Buttons.IndexOf(e.Button)
            Case 0
                mnuNewBill_Click(Me, Nothing)
            Case 1
                mnuOpenBill_Click(Me, Nothing)
            Case 3
                HeroApplication.Save()
            Case 4
                HeroApplication.SaveAndClose()
            Case 6
                mnuPatient_Click(Me, Nothing)
            Case 7
                ctlGrid.LookUpCode()
            Case 9
                ctlGrid.DeleteItem()
            Case 10
                mnuCopyItem_Click(Me, Nothing)
            Case 12
                ' Saves the Notes toggle state for this user and control before the layout is
                ' applied.
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
                    objKey.SetValue("NotesVisible", btnNotes.Pushed)
                End Using
                AdjustDisplay()
            Case 18
                ListBill()
            Case 19
                SuperCode()
        End Select
    End Sub

    ''' <summary>
    ''' With notes shown, the grid docks to the top so the notes pane and splitter can take the
    ''' remaining space; otherwise the grid fills the control.
    ''' </summary>
    Private Sub AdjustDisplay()
        ctlGrid.Dock = IIf(btnNotes.Pushed, DockStyle.Top, DockStyle.Fill)
        tpeNotes.Visible = btnNotes.Pushed
        splHorizontal.Visible = btnNotes.Pushed
    End Sub

    ''' <summary>
    ''' Any one flag triggers the default request. CBool of a missing value gives False, so flags
    ''' that were never stored count as off.
    ''' </summary>
    Private Sub DefaultFromPatient()
        Dim blnFromPatient As Boolean
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyDefault
            ' Mid(CStr(101), 2, 2) yields "01", so the grid column keys are "Col01FromPatient" and
            ' "Col05FromPatient".
            blnFromPatient = CBool(objKey.GetValue(dtpAdmitDate.Name & "FromPatient")) _
                Or CBool(objKey.GetValue(cmdFacility.Name & "FromPatient")) _
                Or CBool(objKey.GetValue(cmdRefering.Name & "FromPatient")) _
                Or CBool(objKey.GetValue(cmdPayor.Name & "FromPatient")) _
                Or CBool(objKey.GetValue("Col" & Mid(CStr(101), 2, 2) & "FromPatient")) _
                Or CBool(objKey.GetValue("Col" & Mid(CStr(105), 2, 2) & "FromPatient"))
        End Using
        If blnFromPatient Then

            Dim objHM As New HeroMessage
            ' A copy of the patient dataset is sent, so the request does not share rows with the
            ' live dataset.
            objHM.Data = New XmlDataDocument(mobjPatientDataSet.Copy())
            objHM.InDataSet = HeroMessage.DataSetName.PatientDataSet
            objHM.RetDataSet = HeroMessage.DataSetName.DefaultPatientDataSet
            objHM.Operation = HeroMessage.OperationTypes.Read
            Dim objProxy As New Proxy()

            ' Asynchronous call; the DefaultPatientDataSet result is delivered to ProxyCallback,
            ' with the proxy passed as the state object.
            objProxy.BeginExecute(objHM, AddressOf ProxyCallback, objProxy)
        End If
    End Sub

    ''' <summary>
    ''' Builds a one-insurer InsurerDataSet from the default-patient result when the payor flag is
    ''' set. Each InsurerNames row replaces mobjInsurerDataSet, so the last name row is the one
    ''' kept.
    ''' </summary>
    Private Sub DefaultInsurer()
        Dim objInsurerName As DefaultPatientDataSet.InsurerName
        Dim objDefaultInvoice As DefaultPatientDataSet.DefaultPatient
        Dim objInsurer As InsurerDataSet.Insurer
        Dim objInsurerID As InsurerDataSet.InsurerID
        Dim objName As InsurerDataSet.Name

        Dim blnFromPatient As Boolean
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyDefault
            blnFromPatient = CBool(objKey.GetValue(cmdPayor.Name & "FromPatient"))
        End Using
        If mobjDefaultPatientDataSet IsNot Nothing And blnFromPatient Then
            For Each objInsurerName In mobjDefaultPatientDataSet.InsurerNames
                mobjInsurerDataSet = New InsurerDataSet
                ' Constraints are off so rows can be added and linked before their required
                ' columns are filled.
                mobjInsurerDataSet.EnforceConstraints = False

                objInsurer = mobjInsurerDataSet.Insurers.NewInsurer
                mobjInsurerDataSet.Insurers.AddInsurer(objInsurer)

                objInsurerID = mobjInsurerDataSet.InsurerIDs.NewInsurerID
                objInsurerID.SetParentRow(objInsurer)
                mobjInsurerDataSet.InsurerIDs.AddInsurerID(objInsurerID)

                ' Every DefaultPatients row overwrites Identifier, so the last row's
                ' InsurerIdentifier wins.
                For Each objDefaultInvoice In mobjDefaultPatientDataSet.DefaultPatients
                    objInsurerID.Identifier = objDefaultInvoice.InsurerIdentifier
                Next

                objName = mobjInsurerDataSet.Names.NewName
                objName.SetParentRow(objInsurer)
                mobjInsurerDataSet.Names.AddName(objName)

                objName.LastName = objInsurerName.LastName
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds a PatientsDataSet for a patient payor with an ID typed "LocalGuid" and a site of
    ''' universe "SITENO". Its namespace comes from the machine-wide SiteNo value. As with insurers,
    ''' each PayorNames row replaces the dataset, and the last row wins.
    ''' </summary>
    Private Sub DefaultPatientPayor()
        Dim objPayerName As DefaultPatientDataSet.PayorName
        Dim objDefaultInvoice As DefaultPatientDataSet.DefaultPatient
        Dim objName As PatientsDataSet.Name
        Dim objPatient As PatientsDataSet.Patient
        Dim objPatientID As PatientsDataSet.PatientID
        Dim objPatientIDSite As PatientsDataSet.PatientIDSite
        Dim objPatientIDType As PatientsDataSet.PatientIDType

        Dim blnFromPatient As Boolean
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyDefault
            blnFromPatient = CBool(objKey.GetValue(cmdPayor.Name & "FromPatient"))
        End Using
        If mobjDefaultPatientDataSet IsNot Nothing And blnFromPatient Then
            For Each objPayerName In mobjDefaultPatientDataSet.PayorNames
                mobjPatientPayorDataSet = New PatientsDataSet
                mobjPatientPayorDataSet.EnforceConstraints = False

                objPatient = mobjPatientPayorDataSet.Patients.NewPatient
                mobjPatientPayorDataSet.Patients.AddPatient(objPatient)

                objPatientID = mobjPatientPayorDataSet.PatientIDs.NewPatientID
                objPatientID.SetParentRow(objPatient)
                mobjPatientPayorDataSet.PatientIDs.AddPatientID(objPatientID)

                objPatientIDType = mobjPatientPayorDataSet.PatientIDTypes.NewPatientIDType
                objPatientIDType.SetParentRow(objPatientID)
                mobjPatientPayorDataSet.PatientIDTypes.AddPatientIDType(objPatientIDType)
                objPatientIDType.Code = "LocalGuid"

                objPatientIDSite = mobjPatientPayorDataSet.PatientIDSites.NewPatientIDSite
                objPatientIDSite.SetParentRow(objPatientID)
                mobjPatientPayorDataSet.PatientIDSites.AddPatientIDSite(objPatientIDSite)
                objPatientIDSite._NameSpace = RegistryKeyLocalMachine.GetValue("SiteNo")
                objPatientIDSite.Universe = "SITENO"

                ' The last DefaultPatients row supplies the payor identifier.
                For Each objDefaultInvoice In mobjDefaultPatientDataSet.DefaultPatients
                    objPatientID.Identifier = objDefaultInvoice.PayorIdentifier
                Next

                objName = mobjPatientPayorDataSet.Names.NewName
                objName.SetParentRow(objPatient)
                mobjPatientPayorDataSet.Names.AddName(objName)

                objName.LastName = objPayerName.LastName
                objName.FirstName = objPayerName.FirstName
            Next
        End If
    End Sub

    ''' <summary>
    ''' Only the last Codes row is shown, as "Code - Description", or as just the code when the
    ''' description is empty. With no dataset the label is cleared.
    ''' </summary>
    Private Sub DisplayFacility()
        Dim strReturnValue As String
        Dim objCode As CodeDataSet.Code

        If mobjFacilityDataSet IsNot Nothing Then
            For Each objCode In mobjFacilityDataSet.Codes
                strReturnValue = objCode.Code
                If Len(objCode.Description) Then strReturnValue &= " - " & objCode.Description
            Next
        End If

        lblFacility.Text = strReturnValue
    End Sub

    ''' <summary>
    ''' Discards any earlier default-patient result, so defaults from a previous patient cannot be
    ''' applied.
    ''' </summary>
    Private Sub DisplayPatient()
        mobjDefaultPatientDataSet = Nothing

        Dim strReturnValue As String, strVersion As String
        Dim objName As PatientsDataSet.Name
        Dim objPatient As PatientsDataSet.Patient
        Dim objPatientID As PatientsDataSet.PatientID
        Dim objRelation As DataRelation
        Dim objPatientIDType As PatientsDataSet.PatientIDType

        If mobjPatientDataSet IsNot Nothing Then
            For Each objName In mobjPatientDataSet.Names
                ' The last Names row supplies the text, as "Last, First".
                strReturnValue = objName.LastName & ", " & objName.FirstName
            Next

            For Each objPatient In mobjPatientDataSet.Patients
                ' The sentinel date literal means no birth date, so nothing is appended.
                If objPatient.BirthDate <> #12/30/1899# Then strReturnValue &= " - " & objPatient.BirthDate
            Next

            ' Relation 0 is assumed to lead to PatientIDType rows, because the child rows are
            ' typed as PatientIDType in the loop. Only IDs typed "HealthNo" are appended, and
            ' their Version goes to txtVersion. An example result is "Smith, Ann - <birth date> -
            ' 123456".
            objRelation = mobjPatientDataSet.PatientIDs.ChildRelations(0)
            For Each objPatientID In mobjPatientDataSet.PatientIDs
                For Each objPatientIDType In objPatientID.GetChildRows(objRelation)
                    If objPatientIDType.Code = "HealthNo" Then
                        strVersion = objPatientID.Version
                        strReturnValue &= " - " & objPatientID.Identifier
                    End If
                Next
            Next

            ' Defaults are requested only for a new invoice; an existing invoice keeps its stored
            ' values.
            If mobjDataSet.Invoices.Count = 0 Then DefaultFromPatient()
        End If

        txtVersion.Text = strVersion
        lblPatient.Text = strReturnValue
    End Sub

    ''' <summary>
    ''' When blnRefering is set, the text goes to lblRefering without SubIdentifier or role codes.
    ''' For example, a billing provider reads "Doe, Jo - A1.2 - X", while the same referring
    ''' provider reads "Doe, Jo - A1".
    ''' </summary>
    Private Sub DisplayProvider(ByRef objDataSet As ProviderDataSet, ByVal blnRefering As Boolean)
        Dim strReturnValue As String
        Dim objName As ProviderDataSet.Name
        Dim objRoleID As ProviderDataSet.RoleID
        Dim objRoleType As ProviderDataSet.RoleType

        If objDataSet IsNot Nothing Then
            For Each objName In objDataSet.Names
                strReturnValue = objName.LastName & ", " & objName.FirstName
            Next

            For Each objRoleID In objDataSet.RoleIDs
                strReturnValue &= " - " & objRoleID.Identifier
                If Not blnRefering Then strReturnValue &= "." & objRoleID.SubIdentifier
            Next

            If Not blnRefering Then
                For Each objRoleType In objDataSet.RoleTypes
                    strReturnValue &= " - " & objRoleType.Code
                Next
            End If
        End If

        If Not blnRefering Then
            lblProvider.Text = strReturnValue
        Else
            lblRefering.Text = strReturnValue
        End If
    End Sub

    ''' <summary>
    ''' Writes the same lblPayor as DisplayInsurer, so whichever runs last decides the payor label.
    ''' </summary>
    Private Sub DisplayPatientPayor()
        Dim strReturnValue As String
        Dim objName As PatientsDataSet.Name

        If mobjPatientPayorDataSet IsNot Nothing Then
            For Each objName In mobjPatientPayorDataSet.Names
                strReturnValue = objName.LastName & ", " & objName.FirstName
            Next
        End If

        lblPayor.Text = strReturnValue
    End Sub

    Private Sub DisplayInsurer()
        Dim strReturnValue As String
        Dim objName As InsurerDataSet.Name

        If mobjInsurerDataSet IsNot Nothing Then
            For Each objName In mobjInsurerDataSet.Names
                strReturnValue = objName.LastName
            Next
        End If

        lblPayor.Text = strReturnValue
    End Sub

    ''' <summary>
    ''' For each grid row, columns 10, 11 and 12 are added and column 13 is subtracted. Paid amounts
    ''' come from every InvoiceItem's children through relation 4, which is typed as
    ''' InvoiceItemResult.
    ''' </summary>
    Private Sub DisplayTotal()
        Dim decPaid As Decimal, decTotal As Decimal
        Dim intRow As Integer
        Dim objInvoiceItem As InvoiceDataSet.InvoiceItem
        Dim objRelation As DataRelation
        Dim objResult As InvoiceDataSet.InvoiceItemResult

        For intRow = 0 To ctlGrid.RowCount - 1
            decTotal += CDec(ctlGrid.Item(intRow, 10, False)) + CDec(ctlGrid.Item(intRow, 11, False)) + CDec(ctlGrid.Item(intRow, 12, False)) - CDec(ctlGrid.Item(intRow, 13, False))
        Next

        objRelation = mobjDataSet.InvoiceItems.ChildRelations(4)
        For Each objInvoiceItem In mobjDataSet.InvoiceItems
            For Each objResult In objInvoiceItem.GetChildRows(objRelation)
                decPaid += objResult.PaidAmt
            Next
        Next

        ' Zero totals show blank. For example, a grid total of 95 and payments of 40 show "95.00",
        ' "40.00" and an open amount of "55.00". A value of 1234.5 formats as "1,234.50".
        lblTotalAmt.Text = IIf(decTotal <> 0, Format(decTotal, "###,##0.00"), "")
        lblPaidAmt.Text = IIf(decPaid <> 0, Format(decPaid, "###,##0.00"), "")
        lblOpenAmt.Text = IIf(decTotal <> 0 Or decPaid <> 0, Format(decTotal - decPaid, "###,##0.00"), "")
    End Sub

End Class
