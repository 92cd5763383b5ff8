' A patient search form with three groups of criteria: name, health or chart number, and phone
' area/prefix/suffix. EnableCriteria keeps the groups mutually exclusive. Find turns the filled
' boxes into a query PatientsDataSet with wildcard values, sends it through Utility.ReadExecute
' and keeps the result in mobjDataSet. TextChanged and the grid's DataLoad handler both count and
' fill rows through Filter, so later edits to the name boxes narrow the fetched patients locally
' without a new query. Through IData, the DataSet getter returns a reduced copy of the patient on
' the selected grid row. The setter prefills the boxes from an incoming dataset and starts a timer
' that runs Find.
Imports HeroClass.PatientsDataSet

Partial Public Class FindPatient
    Implements HeroClass._Interface.IData

    ''' <summary>
    ''' Grid column positions; ctlGrid_BuildLayout adds its columns in this same order, so the two
    ''' must change together.
    ''' </summary>
    Private Enum ColumnIndex
        LastName = 0
        FirstName = 1
        BirthDate = 2
        HealthChartNo = 3
    End Enum

    ''' <summary>
    ''' Set by edits to the name boxes and reset by Find; while True, Filter matches fetched rows
    ''' against the current name boxes, and while False every fetched patient is shown.
    ''' </summary>
    Private mblnTextChanged As Boolean
    ''' <summary>
    ''' Result of the last Find; Nothing before any search and after Clear, which is how cmdOK_Click
    ''' knows a search is still needed.
    ''' </summary>
    Private mobjDataSet As HeroClass.PatientsDataSet

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Methods"

    ''' <summary>
    ''' Starts a timer whose tick stops it and focuses the health number box, so the focus change
    ''' happens on a later tick rather than inside this call.
    ''' </summary>
    Public Sub HealthNoFocus()
        objTimerHealthNo.Start()
    End Sub

    Public Sub ChartNoFocus()
        objTimerChartNo.Start()
    End Sub

    Public Sub PhoneNoFocus()
        objTimerPhoneNo.Start()
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Decides whether a fetched patient appears in the grid; TextChanged, ctlGrid_DataLoad and the
    ''' DataSet getter all call it, so grid row counts, grid contents and row-to-patient mapping
    ''' stay in step.
    ''' </summary>
    Private ReadOnly Property Filter(ByVal objRow As System.Data.DataRow) As Boolean
        Get
            Dim objRelation As System.Data.DataRelation
            Dim objNameRows() As System.Data.DataRow
            Dim objName As HeroClass.PatientsDataSet.Name
            Dim blnYes As Boolean
            Dim intRow As Integer

            blnYes = True
            If mblnTextChanged Then
                ' Patients.ChildRelations(1) is used as the Patient-to-Name relation here, in
                ' ctlGrid_DataLoad and in the DataSet getter; index 0 is the PatientID relation.
                objRelation = Me.mobjDataSet.Patients.ChildRelations(1)
                objNameRows = objRow.GetChildRows(objRelation)
                ' A patient with no name rows keeps blnYes True and is shown; with several name
                ' rows each pass overwrites blnYes, so the last name row decides.
                For intRow = 0 To objNameRows.Length - 1
                    objName = objNameRows(intRow)
                    ' Both boxes must match through HeroApplication.Match, combined with And.
                    blnYes = HeroApplication.Match(objName.LastName, Me.txtLastName.Text) And _
                        HeroApplication.Match(objName.FirstName, Me.txtFirstName.Text)
                Next
            End If
            Return blnYes
        End Get
    End Property

    Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            ' Opens a fixed subkey under HKEY_LOCAL_MACHINE read-only; the caller disposes it.
            RegistryKeyLocalMachine = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

    ''' <summary>
    ''' Reads the SiteNo value as an untyped Object; Find stores it in the _NameSpace columns of the
    ''' query rows.
    ''' </summary>
    Private Function SiteNo() As Object
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
            Return objKey.GetValue("SiteNo")
        End Using
    End Function

#End Region

#Region "Procedures"

    ''' <summary>
    ''' Makes the three criteria groups exclusive by enabling each control only while the other
    ''' groups are blank after trailing spaces are trimmed. For example, typing "Smith" in the last
    ''' name box disables the health, chart and phone boxes, and typing a health number disables the
    ''' name, chart and phone boxes. The phone boxes are never disabled by their own text, so area,
    ''' prefix and suffix can all be filled together.
    ''' </summary>
    Private Sub EnableCriteria()
        lblLastName.Enabled = Len(RTrim(Me.txtHealthNo.Text)) = 0 And Len(RTrim(Me.txtChartNo.Text)) = 0 _
            And Len(RTrim(Me.txtArea.Text)) = 0 And Len(RTrim(Me.txtPrefix.Text)) = 0 And Len(RTrim(Me.txtSuffix.Text)) = 0
        txtLastName.Enabled = lblLastName.Enabled
        lblFirstName.Enabled = lblLastName.Enabled
        txtFirstName.Enabled = lblLastName.Enabled
        lblHealthNo.Enabled = Len(RTrim(Me.txtLastName.Text)) = 0 And Len(RTrim(Me.txtFirstName.Text)) = 0 _
            And Len(RTrim(Me.txtChartNo.Text)) = 0 And Len(RTrim(Me.txtArea.Text)) = 0 _
            And Len(RTrim(Me.txtPrefix.Text)) = 0 And Len(RTrim(Me.txtSuffix.Text)) = 0
        txtHealthNo.Enabled = lblHealthNo.Enabled
        lblChartNo.Enabled = Len(RTrim(Me.txtLastName.Text)) = 0 And Len(RTrim(Me.txtFirstName.Text)) = 0 _
            And Len(RTrim(Me.txtHealthNo.Text)) = 0 And Len(RTrim(Me.txtArea.Text)) = 0 _
            And Len(RTrim(Me.txtPrefix.Text)) = 0 And Len(RTrim(Me.txtSuffix.Text)) = 0
        txtChartNo.Enabled = lblChartNo.Enabled
        lblPhoneNo.Enabled = Len(RTrim(Me.txtLastName.Text)) = 0 And Len(RTrim(Me.txtFirstName.Text)) = 0 _
            And Len(RTrim(Me.txtHealthNo.Text)) = 0 And Len(RTrim(Me.txtChartNo.Text)) = 0
        txtArea.Enabled = lblPhoneNo.Enabled
        txtPrefix.Enabled = lblPhoneNo.Enabled
        txtSuffix.Enabled = lblPhoneNo.Enabled
    End Sub

    ''' <summary>
    ''' Recounts how many fetched patients pass Filter and reloads the grid with that count;
    ''' ctlGrid_DataLoad writes exactly the rows that pass the same Filter, so the two agree.
    ''' </summary>
    Private Sub TextChanged()
        Dim intRows As Integer

        EnableCriteria()
        ' With no search result the count stays 0 and the grid is emptied.
        If Not Me.mobjDataSet Is Nothing Then
            For Each objPatient As HeroClass.PatientsDataSet.Patient In Me.mobjDataSet.Patients
                If Filter(objPatient) Then
                    intRows += 1
                End If
            Next
        End If
        Me.ctlGrid.LoadData(intRows)
    End Sub

#End Region

#Region "Event Procedures"

    ''' <summary>
    ''' Each Text assignment fires the TextChanged handlers, which re-filter the old result;
    ''' mobjDataSet is dropped only after that, and the grid is then reloaded empty.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        Me.txtFirstName.Text = Nothing
        Me.txtLastName.Text = Nothing
        Me.txtHealthNo.Text = Nothing
        Me.txtChartNo.Text = Nothing
        Me.txtArea.Text = Nothing
        Me.txtPrefix.Text = Nothing
        Me.txtSuffix.Text = Nothing
        Me.mobjDataSet = Nothing
        Me.ctlGrid.LoadData(0)
        Me.txtLastName.Focus()
        ' Runs once more after every box is blank, so all criteria groups end up enabled.
        EnableCriteria()
    End Sub

    ''' <summary>
    ''' Runs the server search: it resets local name filtering, empties the grid, builds a
    ''' one-patient query dataset from whichever criteria group is filled, fetches the result and
    ''' redraws the grid through TextChanged.
    ''' </summary>
    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click
        mblnTextChanged = False
        mobjDataSet = Nothing

        Me.ctlGrid.LoadData(0)
        ' Lets the emptied grid repaint before the query starts.
        System.Windows.Forms.Application.DoEvents()
        ' Len values are Integers, so Or combines them bitwise and any non-zero length counts as
        ' True; for example lengths 0 and 3 give 3. When every box is blank no query runs and
        ' TextChanged shows an empty grid.
        If Len(RTrim(Me.txtFirstName.Text)) Or Len(RTrim(Me.txtLastName.Text)) Or _
            Len(RTrim(Me.txtHealthNo.Text)) Or Len(RTrim(Me.txtChartNo.Text)) Or _
            Len(RTrim(Me.txtArea.Text)) Or Len(RTrim(Me.txtPrefix.Text)) Or _
            Len(RTrim(Me.txtSuffix.Text)) Then
            HeroApplication.WaitCursor(True)
            ' Disables the command buttons while the query runs; they are re-enabled after
            ' ReadExecute returns.
            Me.Enable(False)

            Dim objDataSet As New HeroClass.PatientsDataSet
            Dim objPatient As HeroClass.PatientsDataSet.Patient

            ' Constraints are off so the query dataset can hold partially filled rows that only
            ' carry criteria.
            objDataSet.EnforceConstraints = False
            objPatient = objDataSet.Patients.NewPatient
            objDataSet.Patients.AddPatient(objPatient)

            If Len(RTrim(Me.txtFirstName.Text)) Or Len(RTrim(Me.txtLastName.Text)) Then
                Dim objName As HeroClass.PatientsDataSet.Name

                objName = objDataSet.Names.NewName
                objName.SetParentRow(objPatient)
                objDataSet.Names.AddName(objName)

                ' Each name part gets a trailing "*"; a last name of "Smi" with a blank first name
                ' sends "Smi*" and "*".
                objName.LastName = RTrim(Me.txtLastName.Text) + "*"
                objName.FirstName = RTrim(Me.txtFirstName.Text) + "*"

                Dim objPatientNameSite As HeroClass.PatientsDataSet.PatientNameSite
                objPatientNameSite = objDataSet.PatientNameSites.NewPatientNameSite
                objPatientNameSite.SetParentRow(objName)
                objDataSet.PatientNameSites.AddPatientNameSite(objPatientNameSite)
                objPatientNameSite._NameSpace = SiteNo()
            End If

            If Len(RTrim(Me.txtHealthNo.Text)) Or Len(RTrim(Me.txtChartNo.Text)) Then
                Dim objPatientID As HeroClass.PatientsDataSet.PatientID
                Dim objPatientIDType As HeroClass.PatientsDataSet.PatientIDType
                Dim objPatientIDSite As HeroClass.PatientsDataSet.PatientIDSite

                objPatientID = objDataSet.PatientIDs.NewPatientID
                objPatientID.SetParentRow(objPatient)
                objDataSet.PatientIDs.AddPatientID(objPatientID)
                ' EnableCriteria normally leaves only one of the two number boxes filled, so the
                ' concatenation is that single value; "12345" becomes "12345*".
                objPatientID.Identifier = Trim(Me.txtHealthNo.Text + Me.txtChartNo.Text) + "*"
                objPatientIDType = objDataSet.PatientIDTypes.NewPatientIDType
                objPatientIDType.SetParentRow(objPatientID)
                objDataSet.PatientIDTypes.AddPatientIDType(objPatientIDType)
                ' The health number takes precedence: any text in its box marks the identifier as
                ' HealthNo, otherwise as ChartNo.
                objPatientIDType.Code = IIf(Len(RTrim(Me.txtHealthNo.Text)), "HealthNo", "ChartNo")
                objPatientIDSite = objDataSet.PatientIDSites.NewPatientIDSite
                objPatientIDSite.SetParentRow(objPatientID)
                objDataSet.PatientIDSites.AddPatientIDSite(objPatientIDSite)
                ' A health number is scoped to this site's SiteNo; a chart number uses "*"
                ' instead.
                objPatientIDSite._NameSpace = IIf(Len(RTrim(Me.txtHealthNo.Text)), SiteNo(), "*")
            End If
            If Len(RTrim(Me.txtArea.Text)) Or Len(RTrim(Me.txtPrefix.Text)) Or Len(RTrim(Me.txtSuffix.Text)) Then
                Dim objStatusNSite As HeroClass.PatientsDataSet.StatusNSite
                Dim objStatus As HeroClass.PatientsDataSet.Status
                Dim objSite As HeroClass.PatientsDataSet.Site

                ' Marks the query as a phone search.
                objPatient.ModifyRead = "PhoneNo"
                objStatusNSite = objDataSet.StatusNSites.NewStatusNSite
                objStatusNSite.SetParentRow(objPatient)
                objDataSet.StatusNSites.AddStatusNSite(objStatusNSite)
                objStatus = objDataSet.Statuses.NewStatus
                objStatus.SetParentRow(objStatusNSite)
                objDataSet.Statuses.AddStatus(objStatus)
                ' The area code travels in Status.Code.
                objStatus.Code = RTrim(Me.txtArea.Text)
                objSite = objDataSet.Sites.NewSite
                objSite.SetParentRow(objStatusNSite)
                objDataSet.Sites.AddSite(objSite)
                objSite._NameSpace = SiteNo()
                ' The suffix is appended only when the trimmed prefix has exactly three
                ' characters; prefix "555" with suffix "1234" gives "5551234", while prefix "55"
                ' gives "55" alone.
                objSite.Universe = RTrim(Me.txtPrefix.Text) + IIf(Len(RTrim(Me.txtPrefix.Text)) = 3, RTrim(Me.txtSuffix.Text), "")
            End If

            ' The returned dataset becomes the result that Filter, the grid and the DataSet getter
            ' read.
            Me.mobjDataSet = Utility.ReadExecute(False, 1001, objDataSet, 1001, 19, Me.Text, "")

            HeroApplication.WaitCursor(False)
            Me.Enable(True)
        End If
        ' mblnTextChanged is False at this point, so every returned patient is counted.
        TextChanged()
    End Sub

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        ' Opens a blank Patient form, then triggers cmdCancel's click on this form.
        HeroApplication.LoadForm(New Patient, Nothing)
        Me.cmdCancel.PerformClick()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' With no result yet, OK runs a search; once a result exists this handler does nothing.
        If mobjDataSet Is Nothing Then
            cmdFind_Click(Me, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Name edits turn on local filtering and refresh the grid immediately against the last result.
    ''' </summary>
    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLastName.TextChanged, txtFirstName.TextChanged
        mblnTextChanged = True
        TextChanged()
    End Sub

    ''' <summary>
    ''' Number edits only update which criteria are enabled; the grid changes only after Find.
    ''' </summary>
    Private Sub txtNo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHealthNo.TextChanged, txtChartNo.TextChanged
        EnableCriteria()
    End Sub

    Private Sub txtArea_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtArea.TextChanged
        EnableCriteria()
        ' Moves to the prefix box once the area box is full; the Focused check keeps programmatic
        ' text changes from moving focus.
        If Len(txtArea.Text) = txtArea.MaxLength And txtArea.Focused Then
            txtPrefix.Focus()
        End If
    End Sub

    Private Sub txtPrefix_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPrefix.TextChanged
        EnableCriteria()
        If Len(txtPrefix.Text) = txtPrefix.MaxLength And txtPrefix.Focused Then
            txtSuffix.Focus()
        End If
    End Sub

    Private Sub txtSuffix_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSuffix.TextChanged
        EnableCriteria()
    End Sub

    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArea.KeyPress, txtPrefix.KeyPress, txtSuffix.KeyPress
        '----------------------------------------------------------------------------------------------
        'e.Handled = True exits function and does not process the KeyChar
        'Idea is that KeyChar equals Backspace OR KeyChar equals 0 through 9; this is opposite, exit
        '----------------------------------------------------------------------------------------------
        e.Handled = Not e.KeyChar = Chr(Keys.Back) And e.KeyChar < "0" Or e.KeyChar > "9"
    End Sub

    ''' <summary>
    ''' Adds the four columns in ColumnIndex order.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Last", Nothing, 110, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "First", Nothing, 90, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.DateSel, "Birthdate", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Text, "Chart/Health #", Nothing, 70, 0, False, False, False, False, False, Nothing))
    End Sub

    ''' <summary>
    ''' Writes one grid row per patient that passes Filter, with intRow advancing only for shown
    ''' patients so the rows stay contiguous. With several name rows the last one fills the name
    ''' columns. The number column shows the HealthNo identifier when the health box has text,
    ''' otherwise the ChartNo identifier.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim objPatient As HeroClass.PatientsDataSet.Patient
        Dim objName As HeroClass.PatientsDataSet.Name
        Dim objPatientID As HeroClass.PatientsDataSet.PatientID
        Dim objPatientIDType As HeroClass.PatientsDataSet.PatientIDType
        Dim objRelationNames As System.Data.DataRelation
        Dim objRelationPatientIDs As System.Data.DataRelation
        Dim objRelationPatientIDTypes As System.Data.DataRelation
        Dim objNameRows() As System.Data.DataRow
        Dim objPatientIDRows() As System.Data.DataRow
        Dim objPatientIDTypeRows() As System.Data.DataRow
        Dim intRow As Integer

        objRelationPatientIDs = Me.mobjDataSet.Patients.ChildRelations(0)
        ' PatientIDs.ChildRelations(0) is treated as the PatientID-to-PatientIDType relation, as
        ' in the DataSet getter.
        objRelationPatientIDTypes = Me.mobjDataSet.PatientIDs.ChildRelations(0)
        objRelationNames = Me.mobjDataSet.Patients.ChildRelations(1)
        For Each objPatient In Me.mobjDataSet.Patients
            If Filter(objPatient) Then
                Me.ctlGrid.Item(intRow, ColumnIndex.BirthDate) = objPatient.BirthDate
                objNameRows = objPatient.GetChildRows(objRelationNames)
                For intCount As Integer = 0 To objNameRows.Length - 1
                    objName = objNameRows(intCount)
                    Me.ctlGrid.Item(intRow, ColumnIndex.LastName) = objName.LastName
                    Me.ctlGrid.Item(intRow, ColumnIndex.FirstName) = objName.FirstName
                Next
                objPatientIDRows = objPatient.GetChildRows(objRelationPatientIDs)
                For intCount As Integer = 0 To objPatientIDRows.Length - 1
                    objPatientID = objPatientIDRows(intCount)
                    objPatientIDTypeRows = objPatientID.GetChildRows(objRelationPatientIDTypes)
                    For intSubCount As Integer = 0 To objPatientIDTypeRows.Length - 1
                        objPatientIDType = objPatientIDTypeRows(intSubCount)
                        If Len(RTrim(Me.txtHealthNo.Text)) Then
                            If objPatientIDType.Code = "HealthNo" Then
                                Me.ctlGrid.Item(intRow, ColumnIndex.HealthChartNo) = objPatientID.Identifier.ToString
                            End If
                        Else
                            If objPatientIDType.Code = "ChartNo" Then
                                Me.ctlGrid.Item(intRow, ColumnIndex.HealthChartNo) = objPatientID.Identifier.ToString
                            End If
                        End If
                    Next
                Next
                intRow += 1
            End If
        Next
        Me.ctlGrid.Col = ColumnIndex.LastName
    End Sub

    ''' <summary>
    ''' Opening a grid row acts like pressing OK.
    ''' </summary>
    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
        cmdOK.PerformClick()
    End Sub

    ''' <summary>
    ''' Started by the DataSet setter, so a prefilled search runs on a later tick; it stops first so
    ''' the search runs only once.
    ''' </summary>
    Private Sub objTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles objTimer.Tick
        objTimer.Stop()
        cmdFind_Click(Me, Nothing)
    End Sub

    Private Sub Enable(ByVal blnEnable As Boolean)
        cmdOK.Enabled = blnEnable
        cmdNew.Enabled = blnEnable
        cmdCancel.Enabled = blnEnable
        cmdClear.Enabled = blnEnable
        cmdFind.Enabled = blnEnable
    End Sub
#End Region

#Region "IData"

    ''' <summary>
    ''' Get maps the selected grid row back to its patient in mobjDataSet and returns a new
    ''' PatientsDataSet holding that patient's birth date, LocalGuid and HealthNo identifiers and
    ''' name. It returns Nothing when there is no result or no matching row. Set prefills the
    ''' criteria boxes from an incoming dataset and schedules a Find.
    ''' </summary>
    Friend Property DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get
            Dim intIndex As Integer
            Dim intGridRow As Integer

            ' Walks patients with the same Filter the grid used, counting shown rows in intGridRow
            ' and all rows in intIndex. For example, with four patients of which 0, 2 and 3 pass
            ' and grid row 1 selected, the walk stops at patient 2 with intIndex 2.
            If mobjDataSet IsNot Nothing Then
                For Each objPatient As HeroClass.PatientsDataSet.Patient In Me.mobjDataSet.Patients
                    If Filter(objPatient) Then
                        If intGridRow = Me.ctlGrid.Row Then Exit For
                        intGridRow += 1
                    End If
                    intIndex += 1
                Next
                ' If the walk ends without reaching the selected row, intIndex equals
                ' Patients.Count and nothing is returned.
                If intGridRow = Me.ctlGrid.Row And intIndex < Me.mobjDataSet.Patients.Count Then
                    Dim objDataSet As New HeroClass.PatientsDataSet
                    Dim objPatient As HeroClass.PatientsDataSet.Patient
                    Dim objName As HeroClass.PatientsDataSet.Name
                    Dim objPatientID As HeroClass.PatientsDataSet.PatientID
                    Dim objPatientIDType As HeroClass.PatientsDataSet.PatientIDType
                    Dim objPatientIDSite As HeroClass.PatientsDataSet.PatientIDSite
                    Dim objOldPatient As HeroClass.PatientsDataSet.Patient
                    Dim objOldPatientID As HeroClass.PatientsDataSet.PatientID
                    Dim objOldPatientIDType As HeroClass.PatientsDataSet.PatientIDType
                    Dim objOldPatientIDSite As HeroClass.PatientsDataSet.PatientIDSite
                    Dim objNewPatientID As HeroClass.PatientsDataSet.PatientID
                    Dim objNewPatientIDType As HeroClass.PatientsDataSet.PatientIDType
                    Dim objRelationNames As System.Data.DataRelation
                    Dim objRelationPatientIDs As System.Data.DataRelation
                    Dim objRelationPatientIDTypes As System.Data.DataRelation
                    Dim objRelationPatientIDSites As System.Data.DataRelation
                    Dim objNameRows() As System.Data.DataRow
                    Dim objPatientIDRows() As System.Data.DataRow
                    Dim objPatientIDTypeRows() As System.Data.DataRow
                    Dim objPatientIDSiteRows() As System.Data.DataRow

                    objOldPatient = Me.mobjDataSet.Patients(intIndex)
                    objDataSet.EnforceConstraints = False
                    objPatient = objDataSet.Patients.NewPatient
                    objDataSet.Patients.AddPatient(objPatient)
                    objPatient.BirthDate = objOldPatient.BirthDate
                    objPatientID = objDataSet.PatientIDs.NewPatientID
                    objPatientID.SetParentRow(objPatient)
                    objDataSet.PatientIDs.AddPatientID(objPatientID)
                    objPatientIDType = objDataSet.PatientIDTypes.NewPatientIDType
                    objPatientIDType.SetParentRow(objPatientID)
                    objDataSet.PatientIDTypes.AddPatientIDType(objPatientIDType)
                    ' The copy always carries a LocalGuid identifier row; its Identifier and
                    ' _NameSpace are filled only if the source patient has a LocalGuid identifier.
                    objPatientIDType.Code = "LocalGuid"
                    objPatientIDSite = objDataSet.PatientIDSites.NewPatientIDSite
                    objPatientIDSite.SetParentRow(objPatientID)
                    objDataSet.PatientIDSites.AddPatientIDSite(objPatientIDSite)
                    objPatientIDSite.Universe = "SITENO"
                    objRelationPatientIDs = Me.mobjDataSet.Patients.ChildRelations(0)
                    objRelationPatientIDTypes = Me.mobjDataSet.PatientIDs.ChildRelations(0)
                    ' PatientIDs.ChildRelations(1) is treated as the PatientID-to-PatientIDSite
                    ' relation.
                    objRelationPatientIDSites = Me.mobjDataSet.PatientIDs.ChildRelations(1)
                    objPatientIDRows = objOldPatient.GetChildRows(objRelationPatientIDs)
                    For intCount As Integer = 0 To objPatientIDRows.Length - 1
                        objOldPatientID = objPatientIDRows(intCount)
                        objPatientIDTypeRows = objOldPatientID.GetChildRows(objRelationPatientIDTypes)
                        For intSubCount As Integer = 0 To objPatientIDTypeRows.Length - 1
                            objOldPatientIDType = objPatientIDTypeRows(intSubCount)
                            If objOldPatientIDType.Code = "LocalGuid" Then
                                objPatientID.Identifier = objOldPatientID.Identifier
                                objPatientIDSiteRows = objOldPatientID.GetChildRows(objRelationPatientIDSites)
                                For intSiteCount As Integer = 0 To objPatientIDSiteRows.Length - 1
                                    objOldPatientIDSite = objPatientIDSiteRows(intSiteCount)
                                    objPatientIDSite._NameSpace = objOldPatientIDSite._NameSpace
                                Next
                            End If
                            ' Each HealthNo identifier is copied into its own new PatientID row,
                            ' together with its Version.
                            If objOldPatientIDType.Code = "HealthNo" Then
                                objNewPatientID = objDataSet.PatientIDs.NewPatientID
                                objNewPatientID.SetParentRow(objPatient)
                                objDataSet.PatientIDs.AddPatientID(objNewPatientID)
                                objNewPatientIDType = objDataSet.PatientIDTypes.NewPatientIDType
                                objNewPatientIDType.SetParentRow(objNewPatientID)
                                objDataSet.PatientIDTypes.AddPatientIDType(objNewPatientIDType)
                                objNewPatientIDType.Code = "HealthNo"
                                objNewPatientID.Identifier = objOldPatientID.Identifier
                                objNewPatientID.Version = objOldPatientID.Version
                            End If
                        Next
                    Next
                    objName = objDataSet.Names.NewName
                    objName.SetParentRow(objPatient)
                    objDataSet.Names.AddName(objName)
                    objRelationNames = Me.mobjDataSet.Patients.ChildRelations(1)
                    objNameRows = objOldPatient.GetChildRows(objRelationNames)
                    ' All source names are written into the single new name row, so the last one
                    ' is kept.
                    For intCount As Integer = 0 To objNameRows.Length - 1
                        objName = objNameRows(intCount)
                        objDataSet.Names(0).FirstName = objName.FirstName
                        objDataSet.Names(0).LastName = objName.LastName
                    Next
                    ' Assigning to the property name inside Get sets the value it returns.
                    DataSet = objDataSet
                End If
            End If
        End Get
        Set(ByVal value As System.Data.DataSet)
            Dim objCdsDataSet As HeroClass.CdsDataSet
            If Not value Is Nothing Then
                ' For a CdsDataSet only names whose NameType code is "Legal" fill the name boxes;
                ' the HealthNo identifier fills the health box.
                If TypeOf value Is HeroClass.CdsDataSet Then
                    objCdsDataSet = value
                    Dim objRelation As System.Data.DataRelation
                    Dim objRows() As System.Data.DataRow
                    Dim objPatientID As HeroClass.CdsDataSet.PatientID
                    Dim objName As HeroClass.CdsDataSet.Name
                    Dim objNameType As HeroClass.CdsDataSet.NameType
                    Dim objPatientIDType As HeroClass.CdsDataSet.PatientIDType

                    'Define relation names look for patient
                    objRelation = objCdsDataSet.Names.ChildRelations(0)
                    For Each objName In objCdsDataSet.Names
                        objRows = objName.GetChildRows(objRelation)
                        For intRow As Integer = 0 To objRows.Length - 1
                            objNameType = objRows(intRow)
                            If objNameType.Code = "Legal" Then
                                Me.txtFirstName.Text = objName.FirstName
                                Me.txtLastName.Text = objName.LastName
                            End If
                        Next

                    Next
                    'Define Health No
                    objRelation = objCdsDataSet.PatientIDs.ChildRelations(1)
                    For Each objPatientID In objCdsDataSet.PatientIDs
                        objRows = objPatientID.GetChildRows(objRelation)
                        For intRow As Integer = 0 To objRows.Length - 1
                            objPatientIDType = objRows(intRow)
                            If objPatientIDType.Code = "HealthNo" Then
                                Me.txtHealthNo.Text = objPatientID.Identifier.ToString
                            End If
                        Next
                    Next
                    'No need to look for chart no since the grid will show all patients with healthno and or chartno.
                ElseIf TypeOf value Is HeroClass.PatientsDataSet Then
                    Dim objDataSet As HeroClass.PatientsDataSet
                    Dim objRelation As System.Data.DataRelation
                    Dim objRows() As System.Data.DataRow
                    Dim objPatientID As HeroClass.PatientsDataSet.PatientID
                    Dim objName As HeroClass.PatientsDataSet.Name
                    Dim objPatientIDType As HeroClass.PatientsDataSet.PatientIDType

                    objDataSet = value
                    ' Every name row overwrites the boxes, so the last one remains.
                    For Each objName In objDataSet.Names
                        Me.txtFirstName.Text = objName.FirstName
                        Me.txtLastName.Text = objName.LastName
                    Next
                    'Define Health No
                    objRelation = objDataSet.PatientIDs.ChildRelations(0)
                    For Each objPatientID In objDataSet.PatientIDs
                        objRows = objPatientID.GetChildRows(objRelation)
                        For intRow As Integer = 0 To objRows.Length - 1
                            objPatientIDType = objRows(intRow)
                            If objPatientIDType.Code = "HealthNo" Then
                                Me.txtHealthNo.Text = objPatientID.Identifier.ToString
                            End If
                        Next
                    Next
                End If
                ' Setting the boxes has already fired their TextChanged handlers; the timer then
                ' runs a full Find. It starts for any non-Nothing value, even one of neither type.
                objTimer.Start()
            End If
        End Set
    End Property

    Private Sub Clear() Implements HeroClass._Interface.IData.Clear
    End Sub

    Private Sub LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
    End Sub

#End Region

#Region "Procedures"

    ''' <summary>
    ''' Stops the one-shot timer started by HealthNoFocus and applies the deferred focus; the chart
    ''' and phone timers below follow the same pattern.
    ''' </summary>
    Private Sub objTimerHealthNo_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objTimerHealthNo.Tick
        objTimerHealthNo.Stop()
        Me.txtHealthNo.Focus()
    End Sub

    Private Sub objTimerChartNo_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objTimerChartNo.Tick
        objTimerChartNo.Stop()
        Me.txtChartNo.Focus()
    End Sub

    Private Sub objTimerPhoneNo_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objTimerPhoneNo.Tick
        objTimerPhoneNo.Stop()
        Me.txtArea.Focus()
    End Sub

#End Region

End Class
