' Holds the patient demographic control's role matching, default-field reporting and menu actions.
' LoadDataSetSub compares a provider record with the role rows of a CdsDataSet. It either clears
' Deleted on a matching role or appends a new role tree under the first patient. SetDefault
' reports which focused text box supplies a default value. The New menu handlers open related
' forms and hand each the current PatientsDataSet. OpenPatientSub builds search criteria from the
' screen, runs the FindPatient dialog and, on OK, replaces the parent form's data with the
' finder's.
Imports HeroClass

Partial Public Class PatientDemographic
    Inherits System.Windows.Forms.UserControl
    Implements _Interface.IDefault

    ''' <summary>
    ''' Separators take values too, so each member's value is its place in the full sequence: Save
    ''' is 3, Provider is 6 and Membership is 11.
    ''' </summary>
    Private Enum ToolBarIndex
        NewSource
        OpenPatient
        Separator0
        Save
        SaveAndClose
        Separator1
        Provider
        Separator2
        ReReplicate
        ListInsert
        Separator3
        Membership
    End Enum

    ''' <summary>
    ''' When objProviderDataSet is Nothing, the provider strings stay unset and the step that adds a
    ''' role is skipped; only the scan of existing roles runs.
    ''' </summary>
    Private Sub LoadDataSetSub(ByVal objProviderDataSet As HeroClass.ProviderDataSet, ByVal objLoadDataSet As HeroClass.CdsDataSet)
        Dim _Role As HeroClass.CdsDataSet.Role
        Dim _RoleID As HeroClass.CdsDataSet.RoleID
        Dim _RoleIDRelation As DataRelation
        Dim _RoleType As HeroClass.CdsDataSet.RoleType
        Dim _RoleTypeRelation As DataRelation
        Dim strProviderRoleID As String
        Dim strProviderRoleType As String
        Dim enmRoleIDs As IEnumerator
        Dim enmRoleTypes As IEnumerator
        Dim found As Boolean
        Dim objProviderRoleID As HeroClass.ProviderDataSet.RoleID
        Dim objProviderRoleType As HeroClass.ProviderDataSet.RoleType
        Dim objProviderName As HeroClass.ProviderDataSet.Name
        Dim _RoleName As HeroClass.CdsDataSet.RoleName
        Dim _RoleSite As HeroClass.CdsDataSet.RoleSite

        If objProviderDataSet Is Nothing = False Then
            ' Get the last RoleID's value
            enmRoleIDs = objProviderDataSet.RoleIDs.GetEnumerator
            ' Each pass overwrites the string, so only the final row counts: with RoleIDs X then
            ' Y, matching uses Y. An empty table leaves the string Nothing.
            Do While enmRoleIDs.MoveNext
                objProviderRoleID = CType(enmRoleIDs.Current, HeroClass.ProviderDataSet.RoleID)
                strProviderRoleID = objProviderRoleID.Identifier
            Loop

            ' Get the last RoleType's value
            enmRoleTypes = objProviderDataSet.RoleTypes.GetEnumerator
            ' Same last-row rule for the role type code.
            Do While enmRoleTypes.MoveNext
                objProviderRoleType = CType(enmRoleTypes.Current, HeroClass.ProviderDataSet.RoleType)
                strProviderRoleType = objProviderRoleType.Code
            Loop
        End If

        ' Get my relations
        _RoleIDRelation = objLoadDataSet.Roles.ChildRelations(0)
        ' Relations are chosen by position, so the first child relation of Roles must lead to
        ' RoleIDs and the second to RoleTypes, or the casts below fail.
        _RoleTypeRelation = objLoadDataSet.Roles.ChildRelations(1)

        Dim enmRoles As IEnumerator
        enmRoles = objLoadDataSet.Roles.GetEnumerator
        ' A role matches when one of its identifiers equals the provider's and one of its type
        ' codes equals the provider's. A match clears its Deleted flag, so the existing role is
        ' kept instead of a new one being added.
        Do While enmRoles.MoveNext
            _Role = CType(enmRoles.Current, HeroClass.CdsDataSet.Role)

            Dim value As DataRow
            Dim i As Integer
            i = 0
            While i < _Role.GetChildRows(_RoleIDRelation).Length()
                value = _Role.GetChildRows(_RoleIDRelation)(i)
                _RoleID = CType(value, HeroClass.CdsDataSet.RoleID)
                If strProviderRoleID = _RoleID.Identifier Then

                    Dim j As Integer
                    j = 0
                    While j < _Role.GetChildRows(_RoleTypeRelation).Length()
                        value = _Role.GetChildRows(_RoleTypeRelation)(j)
                        _RoleType = CType(value, HeroClass.CdsDataSet.RoleType)
                        If strProviderRoleType = _RoleType.Code Then
                            found = True
                            _Role.Deleted = False
                            ' Exit While leaves only the type loop. The found check below then
                            ' leaves the identifier loop, while the outer Do loop still goes on to
                            ' the remaining roles.
                            Exit While
                        End If
                        j = j + 1
                    End While

                    If found = True Then
                        Exit While
                    End If
                End If
                i = i + 1
            End While
        Loop

        If objProviderDataSet Is Nothing = False Then
            ' No role matched, so a new Role is built under the first patient with one RoleID,
            ' RoleType, RoleName and RoleSite child. The dataset must already hold a patient row.
            If found = False Then
                _Role = objLoadDataSet.Roles.NewRole
                _Role.SetParentRow(objLoadDataSet.Patients(0))
                objLoadDataSet.Roles.AddRole(_Role)

                _RoleID = objLoadDataSet.RoleIDs.NewRoleID
                _RoleID.SetParentRow(_Role)
                objLoadDataSet.RoleIDs.AddRoleID(_RoleID)
                _RoleID.Identifier = strProviderRoleID

                _RoleType = objLoadDataSet.RoleTypes.NewRoleType
                _RoleType.SetParentRow(_Role)
                objLoadDataSet.RoleTypes.AddRoleType(_RoleType)

                _RoleType.Code = strProviderRoleType
                _RoleType.CodeTable = "ROLETYPE"

                _RoleName = objLoadDataSet.RoleNames.NewRoleName
                _RoleName.SetParentRow(_Role)
                objLoadDataSet.RoleNames.AddRoleName(_RoleName)

                Dim enmNames As IEnumerator
                enmNames = objProviderDataSet.Names.GetEnumerator
                ' As with the IDs, the last provider Name row supplies both parts of the role
                ' name. With no Name rows the RoleName row gets no names.
                Do While enmNames.MoveNext
                    objProviderName = CType(enmNames.Current, HeroClass.ProviderDataSet.Name)
                    _RoleName.LastName = objProviderName.LastName
                    _RoleName.FirstName = objProviderName.FirstName
                Loop

                _RoleSite = objLoadDataSet.RoleSites.NewRoleSite
                _RoleSite.SetParentRow(_Role)
                objLoadDataSet.RoleSites.AddRoleSite(_RoleSite)
                ' The site namespace comes from the SiteNo value of the machine-level registry
                ' key, which is disposed when the Using block ends.
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                    _RoleSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
                End Using
            End If

        End If
    End Sub

    ''' <summary>
    ''' blnFromPatient is always cleared. When City, Postal or an area or prefix box of the first
    ''' two phone numbers has focus, strKey gets that control's Name and objValue its text. The
    ''' function then ends with its default return of Nothing. If none of those boxes has focus, the
    ''' returned string lists the supported fields instead.
    ''' </summary>
    Private Function SetDefault(ByVal blnSet As Boolean, ByRef blnFromPatient As Boolean, ByRef strPath As String, ByRef strKey As String, ByRef objValue As Object) As String Implements _Interface.IDefault.SetDefault
        blnFromPatient = False
        If txtCity.Focused = True Then
            strKey = txtCity.Name
            objValue = txtCity.Text
        ElseIf txtPostal.Focused = True Then
            strKey = txtPostal.Name
            objValue = txtPostal.Text
        ElseIf txtArea1.Focused = True Then
            strKey = txtArea1.Name
            objValue = txtArea1.Text
        ElseIf txtPrefix1.Focused = True Then
            strKey = txtPrefix1.Name
            objValue = txtPrefix1.Text
        ElseIf txtArea2.Focused = True Then
            strKey = txtArea2.Name
            objValue = txtArea2.Text
        ElseIf txtPrefix2.Focused = True Then
            strKey = txtPrefix2.Name
            objValue = txtPrefix2.Text
        Else
            Return "(City, Postal, or first 2 Phone #'s Area or Prefix)"
        End If

    End Function

    Private Sub mnuNewPatient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' If ClosingForm returns False, the parent form is cleared and its DataSet set to Nothing,
        ' leaving an empty patient; on True nothing changes.
        If HeroApplication.ClosingForm(ParentForm) = False Then
            CType(ParentForm, _Interface.IData).Clear()
            CType(ParentForm, _Interface.IData).DataSet = Nothing
        End If
    End Sub

    Private Sub mnuNewAppointment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmNew As Appointment

        frmNew = New Appointment
        ' The form is loaded with no data first and only then given PatientsDataSet through IData;
        ' each New handler below repeats this order.
        HeroApplication.LoadForm(frmNew, Nothing)
        CType(frmNew, _Interface.IData).DataSet = PatientsDataSet
    End Sub

    Private Sub mnuNewBill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmNew As Bill

        frmNew = New Bill
        HeroApplication.LoadForm(frmNew, Nothing)
        CType(frmNew, _Interface.IData).DataSet = PatientsDataSet
    End Sub

    Private Sub mnuNewEncounter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmNew As Encounter

        frmNew = New Encounter
        HeroApplication.LoadForm(frmNew, Nothing)
        CType(frmNew, _Interface.IData).DataSet = PatientsDataSet
    End Sub

    Private Sub mnuNewRx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmNew As Rx

        frmNew = New Rx
        HeroApplication.LoadForm(frmNew, Nothing)
        CType(frmNew, _Interface.IData).DataSet = PatientsDataSet
    End Sub

    Private Sub mnuNewRequisition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmNew As Requisition

        frmNew = New Requisition
        HeroApplication.LoadForm(frmNew, Nothing)
        CType(frmNew, _Interface.IData).DataSet = PatientsDataSet
    End Sub

    Private Sub mnuNewTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmNew As Task

        frmNew = New Task
        HeroApplication.LoadForm(frmNew, Nothing)
        CType(frmNew, _Interface.IData).DataSet = PatientsDataSet
    End Sub

    Private Sub mnuNewReferral_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmNew As Referral

        frmNew = New Referral
        HeroApplication.LoadForm(frmNew, Nothing)
        CType(frmNew, _Interface.IData).DataSet = PatientsDataSet
    End Sub

    Private Sub mnuNewAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmNew As Attachment

        frmNew = New Attachment
        HeroApplication.LoadForm(frmNew, Nothing)
        CType(frmNew, _Interface.IData).DataSet = PatientsDataSet
    End Sub

    Private Sub mnuOpenPatient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OpenPatientSub()
    End Sub

    ''' <summary>
    ''' With no flag set, the name boxes become criteria, and with blnHealthNoFocus the health
    ''' number does. With only the chart or phone flag set, the criteria stay empty and the flag
    ''' just picks the finder field that gets focus.
    ''' </summary>
    Private Sub OpenPatientSub(Optional ByVal blnHealthNoFocus As Boolean = False, Optional ByVal blnChartNoFocus As Boolean = False, Optional ByVal blnPhoneNoFocus As Boolean = False)
        Dim frmFindPatient As FindPatient
        Dim objTemp As HeroClass.PatientsDataSet
        Dim _Patient As HeroClass.PatientsDataSet.Patient

        frmFindPatient = New FindPatient
        objTemp = New HeroClass.PatientsDataSet
        ' Constraint checks are off because the criteria rows hang off a Patient row that is
        ' created but never added to the Patients table.
        objTemp.EnforceConstraints = False
        _Patient = objTemp.Patients.NewPatient
        If blnHealthNoFocus = False And blnChartNoFocus = False And blnPhoneNoFocus = False Then
            Dim _Name As HeroClass.PatientsDataSet.Name
            _Name = objTemp.Names.NewName
            _Name.SetParentRow(_Patient)
            objTemp.Names.AddName(_Name)
            ' Trailing spaces are trimmed from the name boxes; leading spaces are kept.
            _Name.FirstName = RTrim(txtFirstName.Text)
            _Name.LastName = RTrim(txtLastName.Text)
        End If
        If blnHealthNoFocus = True Then
            Dim _ID As HeroClass.PatientsDataSet.PatientID
            Dim _IDType As HeroClass.PatientsDataSet.PatientIDType
            _ID = objTemp.PatientIDs.NewPatientID
            _ID.SetParentRow(_Patient)
            objTemp.PatientIDs.AddPatientID(_ID)
            _IDType = objTemp.PatientIDTypes.NewPatientIDType
            _IDType.SetParentRow(_ID)
            objTemp.PatientIDTypes.AddPatientIDType(_IDType)

            ' The HealthNo code marks the identifier as a health number.
            _IDType.Code = "HealthNo"
            _ID.Identifier = RTrim(txtHealthNo.Text)
        End If

        CType(frmFindPatient, _Interface.IData).DataSet = objTemp
        If blnHealthNoFocus = True Then frmFindPatient.HealthNoFocus()
        If blnChartNoFocus = True Then frmFindPatient.ChartNoFocus()
        If blnPhoneNoFocus = True Then frmFindPatient.PhoneNoFocus()

        ' Only an OK result changes anything: the parent is cleared first, then given the finder's
        ' DataSet.
        If frmFindPatient.ShowDialog() = DialogResult.OK Then
            ' We have a patientIdentifier
            System.Windows.Forms.Application.DoEvents()
            If HeroApplication.ClosingForm(ParentForm) = False Then
                System.Windows.Forms.Application.DoEvents()
                ' The wait cursor is on only while the parent is cleared and reloaded.
                HeroApplication.WaitCursor(True)
                CType(ParentForm, _Interface.IData).Clear()
                CType(ParentForm, _Interface.IData).DataSet = CType(frmFindPatient, _Interface.IData).DataSet
                HeroApplication.WaitCursor(False)
            End If
        End If
        ' The dialog is disposed whether or not it returned OK.
        frmFindPatient.Dispose()
    End Sub

    Private Sub mnuProvider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Nothing opens until a referring data set is held; the Provider form then receives its
        ' Copy rather than the held instance.
        If mobjReferingDataSet Is Nothing = False Then HeroApplication.LoadForm(New Provider, mobjReferingDataSet.Copy)
    End Sub

End Class
