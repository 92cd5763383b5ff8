''' <summary>
''' Lets the user pick a patient and/or a provider, searches for payments that match, and hands the
''' chosen payment back to the caller. The patient and provider choices are kept in two data sets,
''' set by the FindPatient and FindProvider dialogs or by the IData setter. DisplayPatient and
''' DisplayProvider show them in labels. cmdFind_Click builds a request data set holding one
''' payment: the search mode, the site number from the registry, the patient's LocalGuid identifier
''' and a provider role identifier. It sends the request through Utility.ReadExecute and gives the
''' result's row count to the grid, whose DataLoad handler fills the rows. Through IData, a caller
''' can pass in a patient, which starts a one-shot timer that runs the search, and can read back the
''' selected payment's number.
''' </summary>
Public Class FindPayment
    Implements HeroClass._Interface.IData

    ''' <summary>
    ''' Result of the last search. It is reset to Nothing by Clear and at the start of every search,
    ''' and is read by ctlGrid_DataLoad and the IData getter.
    ''' </summary>
    Private mobjDataSet As HeroClass.PaymentsDataSet

    ''' <summary>
    ''' Patient filter. Nothing means the search does not filter by patient.
    ''' </summary>
    Private mobjPatientDataSet As HeroClass.PatientsDataSet
    ''' <summary>
    ''' Provider filter. Form load sets it to HeroApplication.Provider unless a patient has already
    ''' been passed in.
    ''' </summary>
    Private mobjProviderDataSet As HeroClass.ProviderDataSet

    ''' <summary>
    ''' Opens the HEROCMS key under HKEY_LOCAL_MACHINE for reading and returns Nothing if the key is
    ''' absent. The caller owns the returned key, and cmdFind_Click disposes it with Using.
    ''' </summary>
    Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            Dim objRegistryKey As Microsoft.Win32.RegistryKey

            objRegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
            RegistryKeyLocalMachine = objRegistryKey
        End Get
    End Property

    ''' <summary>
    ''' Shows the patient as "Last, First", then the birth date, then the HealthNo identifier.
    ''' Because the name loop assigns rather than appends, only the last name row is shown. With no
    ''' patient, strLabel stays Nothing and the label is cleared.
    ''' </summary>
    Private Sub DisplayPatient()
        Dim strLabel As String
        Dim objName As HeroClass.PatientsDataSet.Name
        Dim objPatient As HeroClass.PatientsDataSet.Patient
        Dim objPatientID As HeroClass.PatientsDataSet.PatientID
        Dim objDataRelation As System.Data.DataRelation
        Dim objType As HeroClass.PatientsDataSet.PatientIDType

        If Not (mobjPatientDataSet Is Nothing) Then
            For Each objName In mobjPatientDataSet.Names
                strLabel = objName.LastName + ", " + objName.FirstName
            Next
            For Each objPatient In mobjPatientDataSet.Patients
                ' A birth date of 1/1/1900 is not shown. Any other date is appended, as in "Smith,
                ' Ann - 3/4/1970".
                If Not (objPatient.BirthDate = #1/1/1900#) Then
                    strLabel += " - " & objPatient.BirthDate
                End If
            Next
            ' Takes the first child relation of PatientIDs as the link from each identifier to its
            ' type rows. Only identifiers whose type code is HealthNo are appended.
            objDataRelation = mobjPatientDataSet.PatientIDs.ChildRelations(0)
            For Each objPatientID In mobjPatientDataSet.PatientIDs
                For Each objType In objPatientID.GetChildRows(objDataRelation)
                    If (objType.Code = "HealthNo") Then
                        strLabel += " - " & objPatientID.Identifier
                    End If
                Next
            Next
        End If
        lblPatient.Text = strLabel
    End Sub

    ''' <summary>
    ''' Shows the provider as "Last, First" followed by every role identifier, as in "Lee, Sam - R1
    ''' - R2". With no provider, the label is cleared.
    ''' </summary>
    Private Sub DisplayProvider()
        Dim strLabel As String
        Dim objName As HeroClass.ProviderDataSet.Name
        Dim objRoleID As HeroClass.ProviderDataSet.RoleID

        If Not (mobjProviderDataSet Is Nothing) Then
            For Each objName In mobjProviderDataSet.Names
                strLabel = objName.LastName + ", " + objName.FirstName
            Next
            For Each objRoleID In mobjProviderDataSet.RoleIDs()
                strLabel += " - " & objRoleID.Identifier
            Next
        End If
        lblProvider.Text = strLabel
    End Sub

    ''' <summary>
    ''' If the IData setter supplied a patient before load, the provider stays Nothing, so the
    ''' timer's search runs by patient only.
    ''' </summary>
    Private Sub FindPayment_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If (mobjPatientDataSet Is Nothing) Then
            mobjProviderDataSet = HeroApplication.Provider
        End If
        DisplayProvider()
    End Sub

    ''' <summary>
    ''' Clears both filters and the results. LoadData(0) empties the grid, and focus returns to the
    ''' patient button for a new choice.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        mobjPatientDataSet = Nothing
        DisplayPatient()
        mobjProviderDataSet = Nothing
        DisplayProvider()
        mobjDataSet = Nothing
        ctlGrid.LoadData(0)
        cmdPatient.Focus()
    End Sub

    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click
        Dim objDataSet As HeroClass.PaymentsDataSet
        Dim objRange As HeroClass.PaymentsDataSet.DateRange
        Dim objNew As HeroClass.PaymentsDataSet.Payment
        Dim objSiteNo As HeroClass.PaymentsDataSet.SiteNo
        Dim objPatient As HeroClass.PatientsDataSet.Patient
        Dim objPatientID As HeroClass.PatientsDataSet.PatientID
        Dim objDataRelation1 As System.Data.DataRelation
        Dim objDataRelation2 As System.Data.DataRelation
        Dim objNewPatientID As HeroClass.PaymentsDataSet.PatientID
        Dim strPatientID As String
        Dim objType As HeroClass.PatientsDataSet.PatientIDType
        Dim objRole As HeroClass.ProviderDataSet.Role
        Dim objRoleID As HeroClass.ProviderDataSet.RoleID
        Dim objDataRelation3 As System.Data.DataRelation
        Dim objNewRoleID As HeroClass.PaymentsDataSet.RoleID
        Dim strRoleID As String

        ' Clears the old results before querying, and DoEvents lets the emptied grid repaint while
        ' the request runs.
        mobjDataSet = Nothing
        ctlGrid.LoadData(0)

        Application.DoEvents()

        ' Without a patient or a provider there is no search, and the grid stays empty.
        If Not mobjPatientDataSet Is Nothing Or Not mobjProviderDataSet Is Nothing Then

            HeroApplication.WaitCursor(True)
            Enable(False)

            ' Create new data set
            objDataSet = New HeroClass.PaymentsDataSet
            ' Constraints are off so that child rows can be linked and added before all their
            ' columns are filled.
            objDataSet.EnforceConstraints = False

            ' Fill new data set
            objNew = objDataSet.Payments.NewPayment
            objDataSet.Payments.AddPayment(objNew)

            ' With both filters the mode is ByPatientAndProvider; with only a patient it is
            ' ByPatient; otherwise it is ByProvider.
            objNew.ModifyRead = IIf((Not (mobjPatientDataSet Is Nothing)) And Not (mobjProviderDataSet Is Nothing), "ByPatientAndProvider", IIf(Not (mobjPatientDataSet Is Nothing), "ByPatient", "ByProvider"))

            objSiteNo = objDataSet.SiteNos.NewSiteNo
            objSiteNo.SetParentRow(objNew)
            objDataSet.SiteNos.AddSiteNo(objSiteNo)
            ' Tags the request with the SiteNo value stored under the HEROCMS registry key.
            Using objKey As Microsoft.Win32.RegistryKey = Me.RegistryKeyLocalMachine
                objSiteNo._NameSpace = CType(objKey.GetValue("SiteNo"), String)
            End Using

            If Not mobjPatientDataSet Is Nothing Then
                ' Get local system patient guid
                objDataRelation1 = mobjPatientDataSet.Patients.ChildRelations(0)
                objDataRelation2 = mobjPatientDataSet.PatientIDs.ChildRelations(0)
                ' Walks Patient, then PatientID, then PatientIDType, keeping the identifier whose
                ' type code is LocalGuid. If several match, the last one is kept; if none match,
                ' Identifier is set to Nothing.
                For Each objPatient In mobjPatientDataSet.Patients
                    For Each objPatientID In objPatient.GetChildRows(objDataRelation1)
                        For Each objType In objPatientID.GetChildRows(objDataRelation2)
                            If (objType.Code = "LocalGuid") Then
                                strPatientID = objPatientID.Identifier
                            End If
                        Next
                    Next
                Next

                objNewPatientID = objDataSet.PatientIDs.NewPatientID
                objNewPatientID.SetParentRow(objNew)
                objDataSet.PatientIDs.AddPatientID(objNewPatientID)
                ' Sends the patient's LocalGuid identifier, not the HealthNo shown in the label.
                objNewPatientID.Identifier = strPatientID
            End If

            ' Find lead provider identifier
            If Not mobjProviderDataSet Is Nothing Then
                objDataRelation3 = mobjProviderDataSet.Roles.ChildRelations(0)
                ' Visits every identifier of every role and sends only the last one found.
                For Each objRole In mobjProviderDataSet.Roles
                    For Each objRoleID In objRole.GetChildRows(objDataRelation3)
                        strRoleID = objRoleID.Identifier
                    Next
                Next

                objNewRoleID = objDataSet.RoleIDs.NewRoleID()
                objNewRoleID.SetParentRow(objNew)
                objDataSet.RoleIDs.AddRoleID(objNewRoleID)
                objNewRoleID.Identifier = strRoleID
            End If

            objRange = objDataSet.DateRanges.NewDateRange
            objRange.SetParentRow(objNew)
            objDataSet.DateRanges.AddDateRange(objRange)
            ' Both bounds get the same 1/1/1900 value that DisplayPatient treats as an empty birth
            ' date.
            objRange.BegDate = #1/1/1900#
            objRange.EndDate = #1/1/1900#

            ' Runs the request as a Payments query labelled with the form's title. The returned
            ' data set becomes the current result.
            mobjDataSet = Utility.ReadExecute(False, _
                                              HeroClass.Enumerations.UI.Payments, _
                                              objDataSet, _
                                              HeroClass.Enumerations.UI.Payments, _
                                              HeroClass.Enumerations.UIAction.Query, _
                                              Me.Text, _
                                              "")

            ' Sizes the grid to the number of returned payments. The cell contents come from
            ' ctlGrid_DataLoad.
            ctlGrid.LoadData(mobjDataSet.Payments.Count)

            HeroApplication.WaitCursor(False)
            Enable(True)
        End If

    End Sub

    ''' <summary>
    ''' If no search has been run yet, OK runs one. When results already exist, this handler does
    ''' nothing more.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If (mobjDataSet Is Nothing) Then
            cmdFind_Click(Me, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' On OK, the patient dialog's data set replaces the patient filter. The dialog is disposed
    ''' whatever the result.
    ''' </summary>
    Private Sub cmdPatient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPatient.Click
        Dim Find As FindPatient

        Find = New FindPatient
        If (Find.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            mobjPatientDataSet = CType(DirectCast((Find), HeroClass._Interface.IData).DataSet, HeroClass.PatientsDataSet)
            DisplayPatient()
        End If
        Find.Dispose()
    End Sub

    ''' <summary>
    ''' The dialog is limited to providers, with the Referred and Wild options set. It receives the
    ''' current provider data set before it is shown, and on OK its data set replaces the filter.
    ''' </summary>
    Private Sub cmdProvider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProvider.Click
        Dim Find As FindProvider

        Find = New FindProvider()
        Find.ProviderOnly = True
        Find.Referred = True
        Find.Wild = True
        DirectCast((Find), HeroClass._Interface.IData).DataSet = mobjProviderDataSet
        If (Find.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            mobjProviderDataSet = CType(DirectCast((Find), HeroClass._Interface.IData).DataSet, HeroClass.ProviderDataSet)
            DisplayProvider()
        End If
        Find.Dispose()
    End Sub

    ''' <summary>
    ''' Column order must match ColumnIndex: Patient, Role, Date, Paid, Reference.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.tString, "Patient", Nothing, 105, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.tString, "Provider", Nothing, 85, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.tShortDate, "Date", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.tCurrency, "Paid", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.tString, "Reference", Nothing, 30, 0, False, False, False, False, False, Nothing))
    End Sub

    ''' <summary>
    ''' Takes Payments' child relations 3 and 5 as the links to patient-name and role-name rows, so
    ''' their order in the data set matters. Grid row n is written from Payments(n), which the IData
    ''' getter relies on. Names appear as last name plus first initial, as in "Smith, J".
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intIndex As Int32
        Dim objDataRelation1 As System.Data.DataRelation
        Dim objDataRelation2 As System.Data.DataRelation
        Dim objRow As HeroClass.PaymentsDataSet.Payment
        Dim objPatientName As HeroClass.PaymentsDataSet.PatientName
        Dim objRoleName As HeroClass.PaymentsDataSet.RoleName

        objDataRelation1 = mobjDataSet.Payments.ChildRelations(3)
        objDataRelation2 = mobjDataSet.Payments.ChildRelations(5)

        For Each objRow In mobjDataSet.Payments
            ctlGrid.Item(intIndex, ColumnIndex._Date, False) = objRow.PaymentDate
            ctlGrid.Item(intIndex, ColumnIndex.Paid, False) = objRow.PaidAmt
            ctlGrid.Item(intIndex, ColumnIndex.Reference, False) = objRow.Reference

            For Each objPatientName In objRow.GetChildRows(objDataRelation1)
                ctlGrid.Item(intIndex, ColumnIndex.Patient, False) = objPatientName.LastName & ", " & Mid(objPatientName.FirstName, 1, 1)
            Next

            For Each objRoleName In objRow.GetChildRows(objDataRelation2)
                ctlGrid.Item(intIndex, ColumnIndex.Role, False) = objRoleName.LastName & ", " & Mid(objRoleName.FirstName, 1, 1)
            Next

            intIndex += 1
        Next
        ctlGrid.Col = 0
        ctlGrid.Focus()
    End Sub

    ''' <summary>
    ''' Values 0 to 4 are the grid column positions set up in ctlGrid_BuildLayout.
    ''' </summary>
    Private Enum ColumnIndex
        Patient
        Role
        _Date
        Paid
        Reference
    End Enum

    ''' <summary>
    ''' Opening a grid row does the same as clicking OK.
    ''' </summary>
    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
        cmdOK.PerformClick()
    End Sub

    ''' <summary>
    ''' Turns sorting off, so grid row numbers keep matching Payments indices for the IData getter.
    ''' </summary>
    Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData
        intSortData = NoSort
    End Sub

    ''' <summary>
    ''' Runs only once: it stops itself and then runs the search that the IData setter queued.
    ''' </summary>
    Private Sub objTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objTimer.Tick
        objTimer.Stop()
        cmdFind_Click(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Turns the four command buttons off during a search and back on afterwards.
    ''' </summary>
    Private Sub Enable(ByVal blnEnable As Boolean)
        cmdOK.Enabled = blnEnable
        cmdCancel.Enabled = blnEnable
        cmdClear.Enabled = blnEnable
        cmdFind.Enabled = blnEnable
    End Sub

#Region " HeroClass.IData Interface Implementation "

    ''' <summary>
    ''' The getter returns a new data set with one Payment and one PaymentNo that carries the
    ''' selected row's payment number; if there are several, the last is used. It returns Nothing
    ''' when no search has run or the selected row is past the end of the results. The setter
    ''' accepts only a PatientsDataSet: it shows the patient and starts the timer, and other types
    ''' are ignored.
    ''' </summary>
    Private Property Heroclass_Idata_DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get
            Dim objNewDataSet As HeroClass.PaymentsDataSet
            Dim objNewPayment As HeroClass.PaymentsDataSet.PaymentNo
            Dim objNewPaymentNo As HeroClass.PaymentsDataSet.PaymentNo
            Dim objNewRow As HeroClass.PaymentsDataSet.Payment
            Dim objDataRelation As System.Data.DataRelation

            If (Not (mobjDataSet Is Nothing)) _
                  AndAlso ctlGrid.Row(False) < mobjDataSet.Payments.Count Then
                objNewDataSet = New HeroClass.PaymentsDataSet()
                objNewDataSet.EnforceConstraints = False

                objNewRow = objNewDataSet.Payments.NewPayment
                objNewDataSet.Payments.AddPayment(objNewRow)

                objNewPaymentNo = objNewDataSet.PaymentNos.NewPaymentNo
                objNewPaymentNo.SetParentRow(objNewRow)
                objNewDataSet.PaymentNos.AddPaymentNo(objNewPaymentNo)

                objDataRelation = mobjDataSet.Payments.ChildRelations(0)
                ' Payments' first child relation is taken as the link to the PaymentNo rows.
                For Each objNewPayment In mobjDataSet.Payments(ctlGrid.Row(False)).GetChildRows(objDataRelation)
                    objNewPaymentNo.Identifier = objNewPayment.Identifier
                Next

                Return objNewDataSet
            End If
        End Get
        Set(ByVal Value As System.Data.DataSet)
            If TypeOf Value Is HeroClass.PatientsDataSet Then
                mobjPatientDataSet = CType(Value, HeroClass.PatientsDataSet)
                DisplayPatient()
                objTimer.Start()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Clear and LoadDataSet are empty, so calling them through IData has no effect.
    ''' </summary>
    Private Sub Heroclass_Idata_Clear() Implements HeroClass._Interface.IData.Clear
    End Sub

    Private Sub Heroclass_Idata_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
    End Sub

#End Region

End Class
