' Implements a search dialog that finds appointments by patient, provider or both within a date
' range and lets the user pick one. The patient and provider are chosen through the FindPatient
' and FindProvider dialogs and kept as whole datasets in fields. cmdFind_Click turns them, the
' site number and the dates into a request dataset for ReadExecute, and the grid handlers draw the
' returned appointments. The DataSet getter hands back the selected appointment's number. A
' patient passed in through the setter starts a timer that runs the search once.
Imports HEROClass
Imports HEROClass._Interface
Imports Microsoft.Win32
Public Class FindAppointment
    Inherits System.Windows.Forms.Form
    Implements IData

#Region " Private Declarations "

    ''' <summary>
    ''' Result of the last search, or Nothing when no search has run or it was cleared; the grid row
    ''' count and the DataSet getter both read from it.
    ''' </summary>
    Private mobjDataSet As AppointmentsDataSet
    ''' <summary>
    ''' Patient chosen through FindPatient or passed to the DataSet setter; Nothing means the search
    ''' is not limited by patient.
    ''' </summary>
    Private mobjPatientDataSet As PatientsDataSet
    ''' <summary>
    ''' Provider chosen through FindProvider or preset on load from HeroApplication.Provider;
    ''' Nothing means the search is not limited by provider.
    ''' </summary>
    Private mobjProviderDataSet As ProviderDataSet

#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Each read opens a new key, so callers must dispose it, as cmdFind_Click does with Using;
    ''' OpenSubKey returns Nothing when the key does not exist.
    ''' </summary>
    Private ReadOnly Property RegistryKeyLocalMachine() As RegistryKey
        Get
            Return Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

#Region " Controls "

#Region " Form "

    Private Sub FindAppointment_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        dtpBegDate.Value = Today
        ' The end picker starts at the sentinel date that cmdFind_Click treats as no end date.
        dtpEndDate.Value = #12/30/1899#

        ' When no patient was handed in through the DataSet setter before loading, the
        ' application's current provider is preselected.
        If mobjPatientDataSet Is Nothing Then
            mobjProviderDataSet = HeroApplication.Provider
        End If

        DisplayProvider()

    End Sub

#End Region

#Region " Buttons "

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click

        ' The patient and provider are reset before their Display methods run, so both labels end
        ' up empty.
        mobjPatientDataSet = Nothing
        DisplayPatient()

        mobjProviderDataSet = Nothing
        DisplayProvider()

        dtpBegDate.Value = #12/30/1899#
        dtpEndDate.Value = Today

        mobjDataSet = Nothing
        ' Loading zero rows empties the grid, which matches mobjDataSet being Nothing.
        ctlGrid.LoadData(0)

        cmdPatient.Focus()

    End Sub

    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click

        Dim objDataSet As AppointmentsDataSet
        Dim objAppointment As AppointmentsDataSet.Appointment

        Dim objDateRange As AppointmentsDataSet.DateRange
        Dim objSiteNo As AppointmentsDataSet.SiteNo

        Dim objPatient As PatientsDataSet.Patient
        Dim objPatientID As PatientsDataSet.PatientID
        Dim objPatientToID As DataRelation
        Dim objPatientIDToType As DataRelation
        Dim objAppPatientID As HEROClass.AppointmentsDataSet.PatientID
        Dim strLocalGuid As String
        Dim objPatientIDType As PatientsDataSet.PatientIDType

        Dim objProvider As ProviderDataSet.Role
        Dim objProviderID As ProviderDataSet.RoleID
        Dim objProviderToID As DataRelation
        Dim objProviderRoleID As HEROClass.AppointmentsDataSet.RoleID
        Dim strRoleID As String

        ' The old result is dropped and the grid emptied first, so a failed or skipped search
        ' leaves no stale rows behind.
        mobjDataSet = Nothing
        ctlGrid.LoadData(0)

        ' Lets the emptied grid repaint before the blocking read below.
        System.Windows.Forms.Application.DoEvents()

        ' A search needs at least a patient or a provider; with neither set the button only clears
        ' the grid.
        If Not mobjPatientDataSet Is Nothing Or Not mobjProviderDataSet Is Nothing Then

            HeroApplication.WaitCursor(True)
            Enable(False)

            objDataSet = New AppointmentsDataSet
            ' Constraints are off, so the request rows can be built without unique and foreign-key
            ' checks firing along the way.
            objDataSet.EnforceConstraints = False
            objAppointment = objDataSet.Appointments.NewAppointment

            objDataSet.Appointments.AddAppointment(objAppointment)
            ' Picks the server read mode: both set gives "ByPatientAndProvider", a patient alone
            ' gives "ByPatient", and a provider alone gives the third string.
            objAppointment.ModifyRead = CStr(IIf(Not mobjPatientDataSet Is Nothing And Not mobjProviderDataSet Is Nothing, _
                                                      "ByPatientAndProvider", _
                                                      IIf(Not mobjPatientDataSet Is Nothing, _
                                                                        "ByPatient", "ByProviderProvider")))

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'MakeCorrections 24-DEC-2008
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            objSiteNo = objDataSet.SiteNos.NewSiteNo
            objSiteNo.SetParentRow(objAppointment)
            objDataSet.SiteNos.AddSiteNo(objSiteNo)
            Using objKey As RegistryKey = RegistryKeyLocalMachine
                ' The site number is read from the "SiteNo" value of the local-machine key, and
                ' Using closes the key afterwards.
                objSiteNo._NameSpace = objKey.GetValue("SiteNo")
            End Using

            ''''''''''''''''''''''''
            ' Look up Patient GUID /if allowed for one patient/
            ''''''''''''''''''''''''
            If Not mobjPatientDataSet Is Nothing Then

                ' Relation index 0 is taken as patient to IDs and, on the next line, as ID to ID
                ' type; this depends on the order of relations in PatientsDataSet.
                objPatientToID = mobjPatientDataSet.Patients.ChildRelations(0)          'Patient Child IDs
                objPatientIDToType = mobjPatientDataSet.PatientIDs.ChildRelations(0)    'PatientID Child Types
                For Each objPatient In mobjPatientDataSet.Patients
                    For Each objPatientID In objPatient.GetChildRows(objPatientToID)
                        For Each objPatientIDType In objPatientID.GetChildRows(objPatientIDToType)
                            If objPatientIDType.Code = "LocalGuid" Then
                                ' When several IDs are of type "LocalGuid", the last one visited
                                ' is the one sent.
                                strLocalGuid = objPatientID.Identifier
                            End If
                        Next
                    Next
                Next

                objAppPatientID = objDataSet.PatientIDs.NewPatientID
                objAppPatientID.SetParentRow(objAppointment)
                objDataSet.PatientIDs.AddPatientID(objAppPatientID)
                objAppPatientID.Identifier = strLocalGuid

            End If

            ''''''''''''''''''''''''
            ' Look up Provider role /if allowed for one provider/
            ''''''''''''''''''''''''
            If Not mobjProviderDataSet Is Nothing Then

                objProviderToID = mobjProviderDataSet.Roles.ChildRelations(0)          'ProviderRole Child Role ID
                For Each objProvider In mobjProviderDataSet.Roles
                    For Each objProviderID In objProvider.GetChildRows(objProviderToID)
                        ' Every role ID is visited and only the last one is kept, so a provider
                        ' with several roles is searched by one role.
                        strRoleID = objProviderID.Identifier
                    Next
                Next

                objProviderRoleID = objDataSet.RoleIDs.NewRoleID
                objProviderRoleID.SetParentRow(objAppointment)
                objDataSet.RoleIDs.AddRoleID(objProviderRoleID)
                objProviderRoleID.Identifier = strRoleID

            End If

            objDateRange = objDataSet.DateRanges.NewDateRange
            objDateRange.SetParentRow(objAppointment)
            objDataSet.DateRanges.AddDateRange(objDateRange)
            objDateRange.BegDate = dtpBegDate.Value
            objDateRange.EndDate = dtpEndDate.Value

            ' Unless the end is the sentinel, one day is added so the whole end day is inside the
            ' range; an end picked as the 5th is sent as the 6th.
            If objDateRange.EndDate <> #12/30/1899# Then
                objDateRange.EndDate = objDateRange.EndDate.AddDays(1)
            End If

            ' The numeric arguments and the form title are passed through unchanged to the shared
            ' ReadExecute helper; the grid is then sized to the returned appointment count.
            mobjDataSet = ReadExecute(False, 1003, objDataSet, 1003, 19, Me.Text, "")
            ctlGrid.LoadData(mobjDataSet.Appointments.Count)

            ' The wait cursor and the buttons are restored only after the grid has loaded.
            HeroApplication.WaitCursor(False)
            Enable(True)

        End If

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' OK with no search yet runs one first; after a search it does nothing here.
        If mobjDataSet Is Nothing Then
            cmdFind_Click(Me, Nothing)
        End If

    End Sub

    Private Sub cmdPatient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPatient.Click

        Dim objFind As New FindPatient

        If objFind.ShowDialog(Me) = DialogResult.OK Then
            mobjPatientDataSet = objFind.DataSet
            DisplayPatient()
        End If

        ' The dialog is disposed whether or not the user confirmed, because the chosen dataset was
        ' already taken from it.
        objFind.Dispose()

    End Sub

    Private Sub cmdProvider_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProvider.Click

        Dim objFind As New FindProvider

        objFind.ProviderOnly = True
        objFind.Referred = True
        objFind.Wild = True
        ' The current provider is handed to the dialog, so it opens on the previous choice.
        objFind.DataSet = mobjProviderDataSet
        If objFind.ShowDialog(Me) = DialogResult.OK Then
            mobjProviderDataSet = objFind.DataSet
            DisplayProvider()
        End If

        objFind.Dispose()

    End Sub

#End Region

#Region " Grid "

    ''' <summary>
    ''' The order must match the column order added in ctlGrid_BuildLayout, because cells are
    ''' addressed by these values.
    ''' </summary>
    Private Enum ColumnIndex
        Patient
        Role
        _Date
        Day
        Begin
        Duration
    End Enum

    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout

        ctlGrid.Column(New HEROControl.GridColumn(HEROControl.GridDataType.String, "Patient", Nothing, 95, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HEROControl.GridColumn(HEROControl.GridDataType.String, "Provider", Nothing, 80, 0, False, False, False, False, False, Nothing))
        ' Date and Day are filled with the same value, and each column's grid data type decides
        ' how it is shown.
        ctlGrid.Column(New HEROControl.GridColumn(HEROControl.GridDataType._Date, "Date", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HEROControl.GridColumn(HEROControl.GridDataType.Day, "Day", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HEROControl.GridColumn(HEROControl.GridDataType.Time, "Beg.", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HEROControl.GridColumn(HEROControl.GridDataType.String, "Dur.", Nothing, 30, 0, False, False, False, False, False, Nothing))

    End Sub

    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad

        Dim intRow As Integer
        Dim objRelationship As DataRow

        Dim objPatient As AppointmentsDataSet.Appointment
        Dim objRelationNo As DataRelation
        Dim objRelationType As DataRelation
        Dim objRelationName As DataRelation

        Dim intIndex As Integer
        Dim intProvider As Integer
        Dim objPatientName As AppointmentsDataSet.PatientName
        Dim objProviderRoleType As AppointmentsDataSet.RoleType
        Dim objProviderRoleName As AppointmentsDataSet.RoleName

        ' Child relation indices 3, 5 and 6 are taken as patient names, role types and role names;
        ' this depends on the relation order in AppointmentsDataSet.
        objRelationNo = mobjDataSet.Appointments.ChildRelations(3)
        objRelationType = mobjDataSet.Appointments.ChildRelations(5)
        objRelationName = mobjDataSet.Appointments.ChildRelations(6)

        For Each objPatient In mobjDataSet.Appointments

            ctlGrid.Item(intRow, ColumnIndex._Date, False) = objPatient.BegDate.Date
            ctlGrid.Item(intRow, ColumnIndex.Day, False) = objPatient.BegDate.Date
            ' Only the time of day matters here, so it is placed on today's date for the Time
            ' column.
            ctlGrid.Item(intRow, ColumnIndex.Begin, False) = (Today.Add(objPatient.BegDate.TimeOfDay))
            ' Minutes are built from the hours and minutes of the span; an appointment from 9:00
            ' to 10:30 gives 1 * 60 + 30 = 90.
            ctlGrid.Item(intRow, ColumnIndex.Duration, False) = CStr((objPatient.EndDate.Subtract(objPatient.BegDate).Hours * 60) + objPatient.EndDate.Subtract(objPatient.BegDate).Minutes)

            For Each objRelationship In objPatient.GetChildRows(objRelationNo)
                objPatientName = CType(objRelationship, AppointmentsDataSet.PatientName)
                ' Shown as last name plus first initial, for example "Smith, J"; with several name
                ' rows the last one wins.
                ctlGrid.Item(intRow, ColumnIndex.Patient, False) = objPatientName.LastName & ", " & Mid(objPatientName.FirstName, 1, 1)
            Next

            intProvider = 0
            For Each objRelationship In objPatient.GetChildRows(objRelationType)
                objProviderRoleType = CType(objRelationship, AppointmentsDataSet.RoleType)
                ' Finds the position of the last role whose type code is not "REF"; with types REF
                ' then ATT, intIndex becomes 1.
                If objProviderRoleType.Code <> "REF" Then
                    intIndex = intProvider
                End If

                intProvider += 1
            Next

            intProvider = 0
            For Each objRelationship In objPatient.GetChildRows(objRelationName)
                objProviderRoleName = CType(objRelationship, AppointmentsDataSet.RoleName)
                ' The name at the same position as the chosen type is shown, so type rows and name
                ' rows must come back in matching order.
                If intProvider = intIndex Then
                    ctlGrid.Item(intRow, ColumnIndex.Role, False) = objProviderRoleName.LastName & ", " & Mid(objProviderRoleName.FirstName, 1, 1)
                End If

                intProvider += 1
            Next

            intRow += 1

        Next

        ctlGrid.Col = 0
        ctlGrid.Focus()

    End Sub

    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open

        ' Opening a grid row acts as pressing OK.
        cmdOK.PerformClick()

    End Sub

    Private Sub ctlGrid_SortData(ByRef intSortData As Integer) Handles ctlGrid.SortData

        ' Sorting stays off, so grid row n is always Appointments(n), which the DataSet getter
        ' relies on.
        intSortData = NoSort

    End Sub

#End Region

#Region " Timer "

    Private Sub objTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objTimer.Tick

        ' The timer is stopped first, so the automatic search runs only once per start.
        objTimer.Stop()
        cmdFind_Click(Me, Nothing)

    End Sub

#End Region

#End Region

#Region " Methods "

    Private Sub DisplayPatient()

        Dim strPatient As String
        Dim objName As PatientsDataSet.Name
        Dim objPatient As PatientsDataSet.Patient
        Dim objID As PatientsDataSet.PatientID
        Dim objIDRelation As DataRelation
        Dim objPatientID As PatientsDataSet.PatientIDType

        If Not mobjPatientDataSet Is Nothing Then

            ' With several name rows only the last one is shown; birth dates and health numbers
            ' are appended to it.
            For Each objName In mobjPatientDataSet.Names
                strPatient = objName.LastName & ", " & objName.FirstName
            Next

            For Each objPatient In mobjPatientDataSet.Patients
                ' A birth date equal to the sentinel date is treated as unknown and left out.
                If objPatient.BirthDate <> #12/30/1899# Then
                    strPatient &= " - " & CStr(objPatient.BirthDate)
                End If
            Next

            objIDRelation = mobjPatientDataSet.PatientIDs.ChildRelations(0)
            For Each objID In mobjPatientDataSet.PatientIDs
                For Each objPatientID In objID.GetChildRows(objIDRelation)
                    ' Only IDs whose type code is "HealthNo" are shown; other identifiers are
                    ' skipped.
                    If objPatientID.Code = "HealthNo" Then
                        strPatient &= " - " & objID.Identifier
                    End If
                Next
            Next

        End If

        ' With no patient the string stays Nothing, so the label shows as empty.
        lblPatient.Text = strPatient

    End Sub

    Private Sub DisplayProvider()

        ' Provider will only zoom in on one role.
        ' Even though a provider might have multiple roles,
        ' if we wish to find all appointments by a provider, we search at role level

        Dim strProvider As String
        Dim objName As ProviderDataSet.Name
        Dim objRole As ProviderDataSet.RoleID

        If Not mobjProviderDataSet Is Nothing Then

            For Each objName In mobjProviderDataSet.Names
                strProvider = objName.LastName & ", " & objName.FirstName
            Next

            For Each objRole In mobjProviderDataSet.RoleIDs
                ' Every role identifier is appended, for example "Brown, Ann - 12 - 34".
                strProvider &= " - " & objRole.Identifier
            Next

        End If

        lblProvider.Text = strProvider

    End Sub

    ''' <summary>
    ''' Only the four action buttons are toggled; the patient and provider buttons stay usable
    ''' during a search.
    ''' </summary>
    Private Sub Enable(ByVal blnEnable As Boolean)

        cmdOK.Enabled = blnEnable
        cmdCancel.Enabled = blnEnable
        cmdClear.Enabled = blnEnable
        cmdFind.Enabled = blnEnable

    End Sub

#End Region

#Region " IData "

    Property DataSet() As System.Data.DataSet Implements HEROClass._Interface.IData.DataSet
        Get

            Dim objDataSet As AppointmentsDataSet
            Dim objAppointment As AppointmentsDataSet.Appointment
            Dim objKey As AppointmentsDataSet.AppointmentNo
            Dim objRelationship As DataRelation
            Dim objRelation As AppointmentsDataSet.AppointmentNo

            If Not mobjDataSet Is Nothing Then

                ' Returns Nothing when no search has run or the grid row is beyond the last
                ' appointment.
                If ctlGrid.Row(False) < mobjDataSet.Appointments.Count Then

                    ' The result is a new, minimal dataset holding one appointment with a single
                    ' AppointmentNo, not the searched row itself.
                    objDataSet = New AppointmentsDataSet
                    objDataSet.EnforceConstraints = False

                    objAppointment = objDataSet.Appointments.NewAppointment
                    objDataSet.Appointments.AddAppointment(objAppointment)

                    objKey = objDataSet.AppointmentNos.NewAppointmentNo
                    objKey.SetParentRow(objAppointment)
                    objDataSet.AppointmentNos.AddAppointmentNo(objKey)

                    ' Relation index 0 is taken as appointment to appointment number; if several
                    ' numbers exist, the last one is copied.
                    objRelationship = mobjDataSet.Appointments.ChildRelations(0)
                    For Each objRelation In mobjDataSet.Appointments(ctlGrid.Row(False)).GetChildRows(objRelationship)
                        objKey.Identifier = objRelation.Identifier
                    Next

                    Return objDataSet

                Else
                    Return Nothing
                End If

            Else
                Return Nothing
            End If

        End Get
        Set(ByVal Value As System.Data.DataSet)
            ' Only a patient dataset is accepted; any other type is ignored. The timer then runs
            ' the search once the form is ready.
            If TypeOf Value Is PatientsDataSet Then
                mobjPatientDataSet = CType(Value, PatientsDataSet)
                DisplayPatient()
                objTimer.Start()
            End If
        End Set
    End Property

    Sub Clear() Implements HEROClass._Interface.IData.Clear

    End Sub

    Sub LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HEROClass._Interface.IData.LoadDataSet

    End Sub

#End Region

End Class
