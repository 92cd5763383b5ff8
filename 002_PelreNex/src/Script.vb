' Provides a prescription editing control: a header with a date, notes, patient and provider,
' above a grid of prescribed drug items, all backed by an RxDataSet obtained from the parent form
' through IData. Loading runs from the IData.DataSet setter into the private DataSet setter, which
' copies patient and provider rows into separate PatientsDataSet and ProviderDataSet objects for
' display and lookup, then has the grid reload, which calls back into ctlGrid_DataLoad. Grid edits
' raise ctlGrid_PostDE, which keeps begin date, end date, duration, quantity, dose and SIG period
' in step with each other. Writing back runs through ID_LoadDataSet, which merges the header,
' patient, provider and valid grid rows into the RxDataSet and flags unmatched rows as deleted.
' Grid height and notes visibility are remembered per user in the registry.
Option Strict On
Option Explicit On

Imports HeroClass
Imports HeroControl
Imports PelreNex.HeroApplication
Imports Microsoft.Win32

Public Class Script
    Inherits System.Windows.Forms.UserControl
    Implements _Interface.IData
    Implements _Interface.IPatient

    ''' <summary>
    ''' The prescription data set shared with the parent form; it is fetched from ParentForm's IData
    ''' before each load, and every relation lookup below reads from it.
    ''' </summary>
    Private mobjDataSet As RxDataSet
    ''' <summary>
    ''' Patient shown in the header and copied into the Rx on save; Nothing means no patient is
    ''' selected, and ID_LoadDataSet then adds no patient.
    ''' </summary>
    Private mobjPatientDataSet As PatientsDataSet
    ''' <summary>
    ''' Provider shown in the header; it starts as HeroApplication.Provider on each load and is
    ''' replaced by a set built from the Rx role or picked in FindProvider.
    ''' </summary>
    Private mobjProviderDataSet As ProviderDataSet
    ''' <summary>
    ''' Right margin in pixels kept between the header labels and the control edge when resizing.
    ''' </summary>
    Private Const InsetLabel As Integer = 6
    ''' <summary>
    ''' Appended to the grid's layout registry key name, so changing the constant yields a different
    ''' key name.
    ''' </summary>
    Private Const GridVersion As Integer = 1009

    ''' <summary>
    ''' Values must equal button positions in tlbMain, which is why separators have entries: IndexOf
    ''' counts them too.
    ''' </summary>
    Private Enum ToolBarIndex
        NewRx
        Open
        Separator0
        Save
        SaveAndClose
        Separator1
        Patient
        LookUp
        Separator2
        DeleteItem
        Separator3
        Notes
    End Enum

    ''' <summary>
    ''' Values must follow the order in which ctlGrid_BuildLayout adds columns; for example Sig is 9
    ''' and SigDescription 10, matching the SIG lookup column numbers set there.
    ''' </summary>
    Private Enum ColumnIndex
        BegDate
        Seq
        BrandElseGeneric
        Generic
        Brand
        Strength
        Form
        Route
        Quantity
        Sig
        SigDescription
        SigPeriod
        Dose
        [Repeat]
        LongTerm
        ComplianceOk
        Duration
        EndDate
        ToCds
    End Enum

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Exposes the currently selected patient, the same object IPatient returns.
    ''' </summary>
    Public ReadOnly Property PatientDataSet() As PatientsDataSet
        Get
            Return mobjPatientDataSet
        End Get
    End Property

    Private ReadOnly Property RegistryKey() As Microsoft.Win32.RegistryKey
        Get
            ' CreateSubKey opens the key or creates it when absent, so reads and writes here do
            ' not need an existence check; the path is per user (Proxy.User) and per control Name,
            ' and each caller disposes the key through Using.
            Return Registry.CurrentUser.CreateSubKey( _
                "Software\Soldevo\HEROCMS\FormLayout\" & Proxy.User & "\" & Name)
        End Get
    End Property

    Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            ' Opened read-only at machine level; only the SiteNo value is read from it when new Rx
            ' and role site rows are created.
            Return Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

    ''' <summary>
    ''' Default property, so Me(row) in ID_LoadDataSet calls it; a row counts only when its begin
    ''' date differs from the sentinel date literal and it has a Seq, the latter set only by a
    ''' successful drug lookup.
    ''' </summary>
    Default Friend ReadOnly Property ValidRow(ByVal intRow As Integer) As Boolean
        Get
            Return (CDate(ctlGrid.Item(intRow, ColumnIndex.BegDate, False)) <> #12/30/1899#) _
                And (Len(CStr(ctlGrid.Item(intRow, ColumnIndex.Seq, False))) <> 0)
        End Get
    End Property

    ''' <summary>
    ''' With notes shown the grid docks to the top and the splitter and notes editor appear below
    ''' it; otherwise the grid fills the whole area.
    ''' </summary>
    Private Sub AdjustDisplay()
        ctlGrid.Dock = CType(IIf(btnNotes.Pushed, DockStyle.Top, DockStyle.Fill), DockStyle)
        tpeNotes.Visible = btnNotes.Pushed
        splHorizontal.Visible = btnNotes.Pushed
    End Sub

    ''' <summary>
    ''' Builds "Last, First - birth date - health number" for the header label; when no patient is
    ''' loaded the label gets no text.
    ''' </summary>
    Private Sub DisplayPatient()
        Dim strName As String
        Dim objNameData As PatientsDataSet.Name
        Dim objPatientData As PatientsDataSet.Patient
        Dim objPatientIDData As PatientsDataSet.PatientID
        Dim objPatientIDTypeRelation As DataRelation
        Dim objPatientIDTypeData As PatientsDataSet.PatientIDType

        If Not mobjPatientDataSet Is Nothing Then
            ' When several name rows exist the last one wins, because each pass overwrites
            ' strName.
            For Each objNameData In mobjPatientDataSet.Names
                strName = objNameData.LastName & ", " & objNameData.FirstName
            Next

            For Each objPatientData In mobjPatientDataSet.Patients
                ' The sentinel date literal marks an unset birth date, so it is left out of the
                ' label.
                If objPatientData.BirthDate <> #12/30/1899# Then
                    strName &= " - " & CStr(objPatientData.BirthDate)
                End If
            Next

            ' Takes the first child relation of PatientIDs by position, assuming it leads to the
            ' PatientIDType rows; a reordered schema would change what is read.
            objPatientIDTypeRelation = mobjPatientDataSet.PatientIDs.ChildRelations()(0)
            For Each objPatientIDData In mobjPatientDataSet.PatientIDs
                For Each objPatientIDTypeData In objPatientIDData.GetChildRows(objPatientIDTypeRelation)
                    ' Only identifiers typed HealthNo are shown; the LocalGuid identifier stays
                    ' hidden.
                    If objPatientIDTypeData.Code = "HealthNo" Then
                        strName &= " - " & objPatientIDData.Identifier
                    End If
                Next
            Next
        End If

        lblPatient.Text = strName
    End Sub

    ''' <summary>
    ''' Builds "Last, First - identifier..." for the provider label, appending every RoleID
    ''' identifier in table order.
    ''' </summary>
    Private Sub DisplayProvider(ByRef objDataSet As ProviderDataSet)
        Dim strName As String
        Dim objNameData As ProviderDataSet.Name
        Dim objRoleIDData As ProviderDataSet.RoleID

        If Not objDataSet Is Nothing Then
            For Each objNameData In objDataSet.Names
                strName = objNameData.LastName & ", " & objNameData.FirstName
            Next

            For Each objRoleIDData In objDataSet.RoleIDs
                strName &= " - " & objRoleIDData.Identifier
            Next
        End If

        lblProvider.Text = strName
    End Sub

    Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
        ' The clicked button's position maps onto ToolBarIndex, so the enum and the toolbar button
        ' order must stay aligned.
        Select Case tlbMain.Buttons.IndexOf(e.Button)
            Case ToolBarIndex.NewRx
                mnuNewRx_Click(Me, Nothing)
            Case ToolBarIndex.Open
                mnuOpen_Click(Me, Nothing)
            Case ToolBarIndex.Save
                Save()
            Case ToolBarIndex.SaveAndClose
                SaveAndClose()
            Case ToolBarIndex.Patient
                mnuPatient_Click(Me, Nothing)
            Case ToolBarIndex.LookUp
                ctlGrid.LookUpCode()
            Case ToolBarIndex.DeleteItem
                ctlGrid.DeleteItem()
            Case ToolBarIndex.Notes
                ' The notes button's pushed state is saved before the layout changes, so the next
                ' load restores it in Script_Load.
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
                    objKey.SetValue("NotesVisible", btnNotes.Pushed)
                End Using
                AdjustDisplay()
        End Select
    End Sub

    Private Sub cmdPatient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPatient.Click
        Dim frmFind As FindPatient

        frmFind = New FindPatient()
        ' The patient is replaced only on OK; cancelling keeps the previous selection.
        If frmFind.ShowDialog(Me) = DialogResult.OK Then
            mobjPatientDataSet = CType(CType(frmFind, _Interface.IData).DataSet, PatientsDataSet)
            DisplayPatient()
        End If
        ' Disposed after either result, because ShowDialog does not dispose a modal form when it
        ' closes.
        frmFind.Dispose()
    End Sub

    Private Sub cmdProvider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProvider.Click
        Dim frmFind As FindProvider

        frmFind = New FindProvider()
        frmFind.ProviderOnly = True
        frmFind.Wild = True
        frmFind.Referred = True
        ' Seeds the finder with the current provider before showing it, and takes back whatever
        ' set it holds after OK.
        CType(frmFind, _Interface.IData).DataSet = mobjProviderDataSet
        If frmFind.ShowDialog(Me) = DialogResult.OK Then
            mobjProviderDataSet = CType(CType(frmFind, _Interface.IData).DataSet, ProviderDataSet)
            DisplayProvider(mobjProviderDataSet)
        End If
        frmFind.Dispose()
    End Sub

    Private Sub lblPatient_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPatient.DoubleClick
        mnuPatient_Click(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Stores the grid height each time the splitter moves so Script_Load can restore it.
    ''' </summary>
    Private Sub splHorizontal_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splHorizontal.SplitterMoved
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            objKey.SetValue("GridHeight", ctlGrid.Height)
        End Using
    End Sub

    Private Sub Script_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objMenuItem As MenuItem

        ' The first two items carry the Ctrl+N and F8 shortcuts and are then hidden, so no visible
        ' entry appears for them.
        ContextMenu = New ContextMenu()
        ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuNewRx_Click, Shortcut.CtrlN))
        ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuPatient_Click, Shortcut.F8))
        For Each objMenuItem In ContextMenu.MenuItems
            objMenuItem.Visible = False
        Next

        btnNew.DropDownMenu = New ContextMenu()
        objMenuItem = New MenuItem("Rx", AddressOf mnuNewRx_Click, Shortcut.CtrlN)
        ' A MenuItem can belong to only one menu, so each item goes to the drop-down while a
        ' CloneMenu copy, sharing the same Click handler, goes to the context menu.
        ContextMenu.MenuItems.Add(objMenuItem.CloneMenu())
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("-")
        ContextMenu.MenuItems.Add(objMenuItem.CloneMenu())
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("Drug", AddressOf mnuNewDrug_Click)
        ContextMenu.MenuItems.Add(objMenuItem.CloneMenu())
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("SIG", AddressOf mnuNewSig_Click)
        ContextMenu.MenuItems.Add(objMenuItem.CloneMenu())
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)

        btnOpen.DropDownMenu = New ContextMenu()
        objMenuItem = New MenuItem("Drug", AddressOf mnuOpenDrug_Click)
        ContextMenu.MenuItems.Add(objMenuItem.CloneMenu())
        btnOpen.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("SIG", AddressOf mnuOpenSig_Click)
        ContextMenu.MenuItems.Add(objMenuItem.CloneMenu())
        btnOpen.DropDownMenu.MenuItems.Add(objMenuItem)

        ' Restores the saved layout; each value is applied only when present, so a first run keeps
        ' the designer defaults.
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            If Not objKey.GetValue("GridHeight") Is Nothing Then
                ctlGrid.Height = CInt(objKey.GetValue("GridHeight"))
            End If
            If Not objKey.GetValue("NotesVisible") Is Nothing Then
                btnNotes.Pushed = CType(objKey.GetValue("NotesVisible"), Boolean)
            End If
        End Using
        ' Run after restoring NotesVisible so docking matches the restored button state.
        AdjustDisplay()
    End Sub

    Private Sub Script_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Stretches both labels to the right edge; e.g. client width 600 and label left 80 give
        ' 600 - 80 - 6 = 514 pixels.
        lblPatient.Width = ClientSize.Width - lblPatient.Left - InsetLabel
        lblProvider.Width = lblPatient.Width
    End Sub

    ''' <summary>
    ''' Rebuilds the header and grid from mobjDataSet, which ID_DataSet's setter assigns from the
    ''' parent form just before calling this; the assigned Value is not read here.
    ''' </summary>
    Private WriteOnly Property DataSet() As System.Data.DataSet
        Set(ByVal Value As System.Data.DataSet)
            Dim objRxData As RxDataSet.Rx
            Dim objRxPatientData As RxDataSet.Patient
            Dim objRxPatientIDData As RxDataSet.PatientID
            Dim objRxPatientIDRelation As DataRelation
            Dim objRxRoleIDRelation As DataRelation
            Dim objRxPatientNameRelation As DataRelation
            Dim objRxPatientNameData As RxDataSet.PatientName
            Dim objPatientDataRole As DataRelation
            Dim objPatientNameData As PatientsDataSet.Name
            Dim objPatientData As PatientsDataSet.Patient
            Dim objPatientIDData As PatientsDataSet.PatientID
            Dim objPatientIDSiteData As PatientsDataSet.PatientIDSite
            Dim objPatientIDTypeData As PatientsDataSet.PatientIDType
            Dim objRxPatientIDTypeData As RxDataSet.PatientIDType
            Dim objRxPatientSiteData As RxDataSet.PatientSite
            Dim objPatientIDDataAdd As PatientsDataSet.PatientID
            Dim objPatientIDTypeDataAdd As PatientsDataSet.PatientIDType

            ' Defaults first: today's date and empty notes remain when the Rx table has no rows,
            ' otherwise the last Rx row wins.
            dtpDate.Value = Today()
            tpeNotes.Data = ""
            For Each objRxData In mobjDataSet.Rxs
                dtpDate.Value = objRxData.RxDate
                tpeNotes.Data = objRxData.Notes
            Next

            ' Cleared first so an Rx without patient rows leaves no patient from an earlier load.
            mobjPatientDataSet = Nothing
            If mobjDataSet.Patients.Count <> 0 Then
                mobjPatientDataSet = New PatientsDataSet()
                ' Turns off unique and foreign-key checks on the new set so rows can be added
                ' while their columns are still being filled in.
                mobjPatientDataSet.EnforceConstraints = False
                objPatientData = mobjPatientDataSet.Patients.NewPatient()
                mobjPatientDataSet.Patients.AddPatient(objPatientData)
                ' Only the first Rx patient row is converted; further patient rows are ignored
                ' here.
                objRxPatientData = mobjDataSet.Patients(0)
                objPatientData.BirthDate = objRxPatientData.BirthDate

                ' Every patient gets one LocalGuid identifier row with a SITENO site row, filled
                ' in below if the Rx carries a LocalGuid identifier.
                objPatientIDData = mobjPatientDataSet.PatientIDs.NewPatientID()
                objPatientIDData.SetParentRow(objPatientData)
                mobjPatientDataSet.PatientIDs.AddPatientID(objPatientIDData)
                objPatientIDTypeData = mobjPatientDataSet.PatientIDTypes.NewPatientIDType()
                objPatientIDTypeData.SetParentRow(objPatientIDData)
                mobjPatientDataSet.PatientIDTypes.AddPatientIDType(objPatientIDTypeData)
                objPatientIDTypeData.Code = "LocalGuid"

                objPatientIDSiteData = mobjPatientDataSet.PatientIDSites.NewPatientIDSite()
                objPatientIDSiteData.SetParentRow(objPatientIDData)
                mobjPatientDataSet.PatientIDSites.AddPatientIDSite(objPatientIDSiteData)
                objPatientIDSiteData.Universe = "SITENO"

                ' Relations are taken by position in the RxDataSet schema: Patients index 0 leads
                ' to PatientIDs, and PatientIDs index 1 to type rows and index 2 to site rows,
                ' whatever the variable names say.
                objRxPatientIDRelation = mobjDataSet.Patients.ChildRelations()(0)
                objRxRoleIDRelation = mobjDataSet.PatientIDs.ChildRelations()(1)
                objRxPatientNameRelation = mobjDataSet.PatientIDs.ChildRelations()(2)
                For Each objRxPatientIDData In objRxPatientData.GetChildRows(objRxPatientIDRelation)
                    For Each objRxPatientIDTypeData In objRxPatientIDData.GetChildRows(objRxRoleIDRelation)
                        If objRxPatientIDTypeData.Code = "LocalGuid" Then
                            objPatientIDData.Identifier = objRxPatientIDData.Identifier
                            For Each objRxPatientSiteData In objRxPatientIDData.GetChildRows(objRxPatientNameRelation)
                                objPatientIDSiteData._NameSpace = objRxPatientSiteData._NameSpace
                            Next
                        End If
                        ' Each HealthNo identifier becomes its own extra PatientID row, so
                        ' DisplayPatient can append it to the label.
                        If objRxPatientIDTypeData.Code = "HealthNo" Then
                            objPatientIDDataAdd = mobjPatientDataSet.PatientIDs.NewPatientID()
                            objPatientIDDataAdd.SetParentRow(objPatientData)
                            mobjPatientDataSet.PatientIDs.AddPatientID(objPatientIDDataAdd)
                            objPatientIDTypeDataAdd = mobjPatientDataSet.PatientIDTypes.NewPatientIDType()
                            objPatientIDTypeDataAdd.SetParentRow(objPatientIDDataAdd)
                            mobjPatientDataSet.PatientIDTypes.AddPatientIDType(objPatientIDTypeDataAdd)
                            objPatientIDTypeDataAdd.Code = "HealthNo"
                            objPatientIDDataAdd.Identifier = objRxPatientIDData.Identifier
                        End If
                    Next
                Next

                objPatientNameData = mobjPatientDataSet.Names.NewName()
                objPatientNameData.SetParentRow(objPatientData)
                mobjPatientDataSet.Names.AddName(objPatientNameData)
                ' Relation index 1 of Patients leads to the name rows; the last name row wins.
                objPatientDataRole = mobjDataSet.Patients.ChildRelations()(1)
                For Each objRxPatientNameData In objRxPatientData.GetChildRows(objPatientDataRole)
                    objPatientNameData.FirstName = objRxPatientNameData.FirstName
                    objPatientNameData.LastName = objRxPatientNameData.LastName
                Next
            End If
            DisplayPatient()

            ' Starts from the application-wide provider; an Rx that already has a role overrides
            ' it with a set built from its first role.
            mobjProviderDataSet = HeroApplication.Provider
            If mobjDataSet.Roles.Count <> 0 Then
                DataSetSub(mobjDataSet.Roles(0))
            End If
            DisplayProvider(mobjProviderDataSet)

            ' Passes the item count to the grid, which then raises DataLoad to fill the cells.
            ctlGrid.LoadData(mobjDataSet.RxItems.Count)
        End Set
    End Property

    ''' <summary>
    ''' Converts one Rx role into a fresh ProviderDataSet with a single Provider, Role, RoleID,
    ''' RoleType and Name chain, the shape DisplayProvider and ID_LoadDataSet read.
    ''' </summary>
    Private Sub DataSetSub(ByVal objFindRole As RxDataSet.Role)
        mobjProviderDataSet = New ProviderDataSet()
        mobjProviderDataSet.EnforceConstraints = False

        Dim objProviderData As ProviderDataSet.Provider
        Dim objProviderRoleData As ProviderDataSet.Role
        Dim objProviderRoleTypeData As ProviderDataSet.RoleType
        Dim objRxRoleIDData As RxDataSet.RoleID
        Dim objRxRoleIDRelation As DataRelation
        Dim objRxRoleIDTypeData As RxDataSet.RoleType
        Dim objRxRoleNameRelation As DataRelation
        Dim objRxRoleTypeRelation As DataRelation
        Dim objProviderIDData As ProviderDataSet.RoleID
        Dim objProviderRoleName As ProviderDataSet.Name
        Dim objRxRoleNameData As RxDataSet.RoleName

        objProviderData = mobjProviderDataSet.Providers.NewProvider()
        mobjProviderDataSet.Providers.AddProvider(objProviderData)
        objProviderRoleData = mobjProviderDataSet.Roles.NewRole
        objProviderRoleData.SetParentRow(objProviderData)
        mobjProviderDataSet.Roles.AddRole(objProviderRoleData)
        objProviderIDData = mobjProviderDataSet.RoleIDs.NewRoleID()
        objProviderIDData.SetParentRow(objProviderRoleData)
        mobjProviderDataSet.RoleIDs.AddRoleID(objProviderIDData)

        ' Roles relation index 0 leads to RoleID rows, index 1 to RoleType rows and index 2 to
        ' RoleName rows; with several children the last one wins.
        objRxRoleIDRelation = mobjDataSet.Roles.ChildRelations()(0)
        For Each objRxRoleIDData In objFindRole.GetChildRows(objRxRoleIDRelation)
            objProviderIDData.Identifier = objRxRoleIDData.Identifier
            objProviderIDData.SubIdentifier = objRxRoleIDData.SubIdentifier
        Next

        objProviderRoleTypeData = mobjProviderDataSet.RoleTypes.NewRoleType()
        objProviderRoleTypeData.SetParentRow(objProviderRoleData)
        mobjProviderDataSet.RoleTypes.AddRoleType(objProviderRoleTypeData)
        objRxRoleTypeRelation = mobjDataSet.Roles.ChildRelations()(1)
        For Each objRxRoleIDTypeData In objFindRole.GetChildRows(objRxRoleTypeRelation)
            objProviderRoleTypeData.Code = objRxRoleIDTypeData.Code
        Next

        objProviderRoleName = mobjProviderDataSet.Names.NewName()
        objProviderRoleName.SetParentRow(objProviderData)
        mobjProviderDataSet.Names.AddName(objProviderRoleName)
        objRxRoleNameRelation = mobjDataSet.Roles.ChildRelations()(2)
        ' Names start empty so the provider label still formats when the role has no name rows.
        objProviderRoleName.LastName = ""
        objProviderRoleName.FirstName = ""
        For Each objRxRoleNameData In objFindRole.GetChildRows(objRxRoleNameRelation)
            objProviderRoleName.LastName = objRxRoleNameData.LastName
            objProviderRoleName.FirstName = objRxRoleNameData.FirstName
        Next
    End Sub

    ''' <summary>
    ''' Columns must be added in ColumnIndex order, since every cell access elsewhere uses those
    ''' enum values as column positions.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        ctlGrid.Column(New GridColumn(HeroControl.GridDataType.Date, "Begin", Nothing, _
             0, 0, False, False, False, False, True, Nothing))
        ctlGrid.Column(New GridColumn(HeroControl.GridDataType.String, "Seq.", Nothing, _
             40, 0, False, True, False, True, True, Nothing))
        ctlGrid.Column(New GridColumn(HeroControl.GridDataType.String, "Drug", Nothing, _
             215, 0, False, False, False, True, False, Nothing))
        ctlGrid.Column(New GridColumn(HeroControl.GridDataType.String, "Generic", Nothing, _
             215, 0, False, True, False, True, False, Nothing))
        ctlGrid.Column(New GridColumn(HeroControl.GridDataType.String, "Brand", Nothing, _
             215, 0, False, True, False, True, False, Nothing))
        ctlGrid.Column(New GridColumn(HeroControl.GridDataType.String, "Strength", Nothing, _
             70, 0, False, False, True, False, False, Nothing))
        ctlGrid.Column(New GridColumn(HeroControl.GridDataType.String, "Form", Nothing, _
             50, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New GridColumn(HeroControl.GridDataType.String, "Route", Nothing, _
             50, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New GridColumn(HeroControl.GridDataType.Integer, "#", "Quantity", _
             24, 3, False, False, False, False, False, Nothing))

        Dim objLookUpInfo As LookUpInfo

        ' SIG and SIG Description share this lookup; ColumnCode and ColumnSearch 9 and
        ' ColumnDescription 10 point at ColumnIndex.Sig and ColumnIndex.SigDescription.
        objLookUpInfo = New LookUpInfo()
        objLookUpInfo.Name = "SIG"
        objLookUpInfo.ColumnCode = 9
        objLookUpInfo.ColumnDescription = 10
        objLookUpInfo.ColumnSearch = 9
        objLookUpInfo.Wild = True
        objLookUpInfo.DataSet = 23
        objLookUpInfo.CodeTable = "SIG"
        ctlGrid.Column(New GridColumn(HeroControl.GridDataType.String, "SIG", Nothing, _
             35, 15, True, False, False, False, False, objLookUpInfo))

        ctlGrid.Column(New GridColumn(HeroControl.GridDataType.String, "SIG Description", Nothing, _
            120, 0, False, True, False, True, False, objLookUpInfo))

        ctlGrid.Column(New GridColumn(HeroControl.GridDataType.String, "Period", "SIG Period (hrs.)", _
             50, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New GridColumn(HeroControl.GridDataType.Integer, "Dose", Nothing, _
             30, 3, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(HeroControl.GridDataType.Integer, "Rep.", "Repeat", _
             30, 3, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(HeroControl.GridDataType.Boolean, "L", "Long Term", _
             0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(HeroControl.GridDataType.Boolean, "O", "Compliance OK", _
             0, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(HeroControl.GridDataType.Integer, "Dur.", "Duration", _
             30, 3, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(HeroControl.GridDataType.Date, "End", Nothing, _
             0, 0, False, True, False, False, False, Nothing))

        ctlGrid.Column(New GridColumn(HeroControl.GridDataType.Boolean, "C", "To CDS", _
              0, 0, False, True, False, False, False, Nothing))
    End Sub

    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        ' The grid caption is the control's Name.
        strCaption = Name
    End Sub

    ''' <summary>
    ''' Fills one grid row per RxItem in table order; intRow starts at 0 and advances after each
    ''' item, so row n shows the n-th item.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intRow As Integer
        Dim objRxItemData As RxDataSet.RxItem
        Dim objDrugGeneric As RxDataSet.DrugGeneric
        Dim objSig As RxDataSet.Sig
        Dim objDrugDIN As RxDataSet.DrugDin
        Dim objRxItemDrugGeneric As DataRelation
        Dim objRxItemDrugDIN As DataRelation
        Dim objRxItemSig As DataRelation
        Dim objRxItemDrugDosage As DataRelation

        ' RxItems relations by position: 0 generic drug, 1 DIN/brand, 2 SIG, 3 dosage;
        ' ID_LoadDataSet relies on the same order.
        objRxItemDrugGeneric = mobjDataSet.RxItems.ChildRelations()(0)
        objRxItemDrugDIN = mobjDataSet.RxItems.ChildRelations()(1)
        objRxItemSig = mobjDataSet.RxItems.ChildRelations()(2)
        objRxItemDrugDosage = mobjDataSet.RxItems.ChildRelations()(3)
        For Each objRxItemData In mobjDataSet.RxItems
            ctlGrid.Item(intRow, ColumnIndex.BegDate, False) = objRxItemData.BegDate
            ctlGrid.Item(intRow, ColumnIndex.Quantity, False) = objRxItemData.Quantity
            ctlGrid.Item(intRow, ColumnIndex.Dose, False) = objRxItemData.Dose
            ctlGrid.Item(intRow, ColumnIndex.Repeat, False) = objRxItemData.Repeat
            ctlGrid.Item(intRow, ColumnIndex.LongTerm, False) = objRxItemData.LongTerm
            ctlGrid.Item(intRow, ColumnIndex.ComplianceOk, False) = objRxItemData.ComplianceOk
            ctlGrid.Item(intRow, ColumnIndex.Duration, False) = objRxItemData.Duration
            ctlGrid.Item(intRow, ColumnIndex.EndDate, False) = objRxItemData.EndDate
            ctlGrid.Item(intRow, ColumnIndex.ToCds, False) = objRxItemData.ToCds

            For Each objDrugGeneric In objRxItemData.GetChildRows(objRxItemDrugGeneric)
                ctlGrid.Item(intRow, ColumnIndex.Seq, False) = objDrugGeneric.Seq
                ctlGrid.Item(intRow, ColumnIndex.Generic, False) = objDrugGeneric.Description
                ctlGrid.Item(intRow, ColumnIndex.Strength, False) = objDrugGeneric.Strength
                ctlGrid.Item(intRow, ColumnIndex.Form, False) = objDrugGeneric.Form
                ctlGrid.Item(intRow, ColumnIndex.Route, False) = objDrugGeneric.Route
            Next

            For Each objDrugDIN In objRxItemData.GetChildRows(objRxItemDrugDIN)
                ctlGrid.Item(intRow, ColumnIndex.Brand, False) = objDrugDIN.BrandName
            Next
            ' The Drug column shows the brand when one exists and falls back to the generic
            ' description.
            ctlGrid.Item(intRow, ColumnIndex.BrandElseGeneric, False) = IIf(Len(CStr(ctlGrid.Item(intRow, ColumnIndex.Brand, False))) <> 0, ctlGrid.Item(intRow, ColumnIndex.Brand, False), ctlGrid.Item(intRow, ColumnIndex.Generic, False))

            For Each objSig In objRxItemData.GetChildRows(objRxItemSig)
                ctlGrid.Item(intRow, ColumnIndex.Sig, False) = objSig.Code
                ctlGrid.Item(intRow, ColumnIndex.SigDescription, False) = objSig.Description
                ' Data1 is stored in hundredths of an hour; e.g. Data1 1200 shows a period of 12
                ' hours.
                ctlGrid.Item(intRow, ColumnIndex.SigPeriod, False) = CDec(objSig.Data1 / 100)
            Next
            intRow = intRow + 1
        Next
    End Sub

    ''' <summary>
    ''' Seeds a newly appended last row: begin and end both the Rx date (zero duration), dose 1 and
    ''' To CDS ticked.
    ''' </summary>
    Private Sub ctlGrid_DefaultLoad() Handles ctlGrid.DefaultLoad
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.BegDate, False) = dtpDate.Value
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.EndDate, False) = dtpDate.Value
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Dose, False) = 1
        ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.ToCds, False) = True
    End Sub

    ''' <summary>
    ''' The grid is always editable here.
    ''' </summary>
    Private Sub ctlGrid_IsEditable(ByRef blnIsEditable As Boolean) Handles ctlGrid.IsEditable
        blnIsEditable = True
    End Sub

    Private Sub ctlGrid_LookUp(ByVal intRow As Integer, ByVal intCol As Integer, ByVal blnStartEdit As Boolean) Handles ctlGrid.LookUp
        Dim frmFind As FindDrug
        Dim objDataSet As DrugDataSet
        Dim objDrugGenericRow As DrugDataSet.DrugGeneric

        Select Case intCol
            ' Columns 1 to 4 are Seq, Drug, Generic and Brand, so a lookup on any of them opens
            ' the drug finder.
            Case 1, 2, 3, 4
                frmFind = New FindDrug()
                CType(frmFind, _Interface.IData).DataSet = mobjProviderDataSet
                ' Tells the finder whether the lookup began from a keystroke, so it can treat that
                ' key as the start of the search text.
                CType(frmFind, _Interface.ILookUp).FirstKeyStroke = blnStartEdit
                If frmFind.ShowDialog(Me) = DialogResult.OK Then
                    objDataSet = CType(CType(frmFind, _Interface.IData).DataSet, DrugDataSet)
                    ' Seq is cleared first, so if the finder returns no set or no drug rows the
                    ' row loses its Seq and ValidRow rejects it.
                    ctlGrid.Item(intRow, ColumnIndex.Seq, False) = Nothing
                    If Not objDataSet Is Nothing Then
                        For Each objDrugGenericRow In objDataSet.DrugGenerics
                            ctlGrid.Item(intRow, ColumnIndex.Seq, False) = objDrugGenericRow.Seq
                            ctlGrid.Item(intRow, ColumnIndex.Brand, False) = objDrugGenericRow.BrandName
                            ctlGrid.Item(intRow, ColumnIndex.Strength, False) = objDrugGenericRow.Strength
                        Next

                        Dim objDrugDosageForm As DrugDataSet.Form
                        Dim objDrugRoute As DrugDataSet.Route
                        Dim objDrugIngredientList As DrugDataSet.DrugIngredientList
                        For Each objDrugDosageForm In objDataSet.Forms
                            ctlGrid.Item(intRow, ColumnIndex.Form, False) = objDrugDosageForm.Description
                        Next
                        For Each objDrugRoute In objDataSet.Routes
                            ctlGrid.Item(intRow, ColumnIndex.Route, False) = objDrugRoute.Description
                        Next
                        For Each objDrugIngredientList In objDataSet.DrugIngredientLists
                            ctlGrid.Item(intRow, ColumnIndex.Generic, False) = objDrugIngredientList.Description
                        Next
                    End If
                    ' Recomputes the Drug column like DataLoad, but trims trailing spaces so a
                    ' blank-padded brand falls back to the generic name.
                    ctlGrid.Item(intRow, ColumnIndex.BrandElseGeneric, False) = IIf(Len(RTrim(CStr(ctlGrid.Item(intRow, ColumnIndex.Brand, False)))) <> 0, ctlGrid.Item(intRow, ColumnIndex.Brand, False), ctlGrid.Item(intRow, ColumnIndex.Generic, False))
                End If
                frmFind.Dispose()

                ' Runs even after a cancelled dialog; when the Seq column holds duplicates, the
                ' drug description cells of this row are blanked.
                If Not ctlGrid.CheckUnique(CInt(ColumnIndex.Seq)) Then
                    ctlGrid.Item(intRow, ColumnIndex.Generic, False) = Nothing
                    ctlGrid.Item(intRow, ColumnIndex.Brand, False) = Nothing
                    ctlGrid.Item(intRow, ColumnIndex.BrandElseGeneric, False) = Nothing
                    ctlGrid.Item(intRow, ColumnIndex.Strength, False) = Nothing
                    ctlGrid.Item(intRow, ColumnIndex.Form, False) = Nothing
                    ctlGrid.Item(intRow, ColumnIndex.Route, False) = Nothing
                End If
        End Select
    End Sub

    Private Sub ctlGrid_OkAppend(ByRef blnOkAppend As Boolean) Handles ctlGrid.OkAppend
        ' A new row can be appended only when the current last row already has a begin date and a
        ' drug Seq.
        blnOkAppend = ValidRow(ctlGrid.RowCount - 1)
    End Sub

    Private Sub ctlGrid_OkDelete(ByRef blnOkDelete As Boolean, ByVal intRow As Integer) Handles ctlGrid.OkDelete
        blnOkDelete = True
    End Sub

    ''' <summary>
    ''' Recalculates dependent cells after an edit; some cases change intCol and loop again so one
    ''' edit can cascade, and the loop ends because the EndDate and Quantity cases never ask for
    ''' another pass.
    ''' </summary>
    Private Sub ctlGrid_PostDE(ByVal intRow As Integer, ByVal intCol As Integer, ByVal objDataSet As System.Data.DataSet, ByVal objLookUp As HeroClass._Interface.ILookUp) Handles ctlGrid.PostDE
        Dim blnIsRedoCol As Boolean
        Dim intDose As Integer
        Dim decPeriod As Decimal
        Dim intDuration As Integer
        Dim objCodeComplexData As CodeComplexDataSet.CodeComplex

        Do
            blnIsRedoCol = False
            ' Prefixing "0" lets an empty cell convert to 0 instead of failing, e.g. "" gives "0"
            ' and "12" gives "012" = 12; a dose of 0 is treated as 1 to avoid dividing by zero.
            intDose = CInt("0" & CStr(ctlGrid.Item(intRow, ColumnIndex.Dose, False)))
            intDose = CInt(IIf(intDose = 0, 1, intDose))
            decPeriod = CDec("0" & CStr(ctlGrid.Item(intRow, ColumnIndex.SigPeriod, False)))

            Select Case intCol
                Case ColumnIndex.BegDate
                    ' A new begin date moves the end date to keep the duration: begin plus
                    ' Duration days.
                    ctlGrid.Item(intRow, ColumnIndex.EndDate, False) = CDate(ctlGrid.Item(intRow, ColumnIndex.BegDate, False)).AddDays(CDbl(CInt(ctlGrid.Item(intRow, ColumnIndex.Duration, False))))
                Case ColumnIndex.EndDate
                    ' Duration is the whole days between the dates, with a negative span clamped
                    ' to 0.
                    intDuration = CDate(ctlGrid.Item(intRow, ColumnIndex.EndDate, False)).Subtract(CDate(ctlGrid.Item(intRow, ColumnIndex.BegDate, False))).Days
                    ctlGrid.Item(intRow, ColumnIndex.Duration, False) = CInt(IIf(intDuration > 0, intDuration, 0))
                    If decPeriod <> 0 Then
                        ' Quantity = days x dose x 24 / period hours; e.g. 10 days, dose 2, period
                        ' 12 give 10 x 2 x 24 / 12 = 40, and Convert.ToInt32 rounds a fraction
                        ' such as 33.6 to 34.
                        ctlGrid.Item(intRow, ColumnIndex.Quantity, False) = Convert.ToInt32(CInt(ctlGrid.Item(intRow, ColumnIndex.Duration, False)) * intDose * 24 / decPeriod)
                    End If
                Case ColumnIndex.Duration
                    ctlGrid.Item(intRow, ColumnIndex.EndDate, False) = CDate(ctlGrid.Item(intRow, ColumnIndex.BegDate, False)).AddDays(CDbl(CInt(ctlGrid.Item(intRow, ColumnIndex.Duration, False))))
                    ' After setting the end date the loop repeats as an EndDate edit, which
                    ' recomputes Duration and then Quantity.
                    intCol = ColumnIndex.EndDate
                    blnIsRedoCol = True
                Case ColumnIndex.Quantity, ColumnIndex.Dose
                    If decPeriod <> 0 Then
                        ' Duration = Int(quantity / dose x period / 24); e.g. quantity 40, dose 2,
                        ' period 12 give 40 / 2 x 12 / 24 = 10 days, and the end date then moves
                        ' to match.
                        ctlGrid.Item(intRow, ColumnIndex.Duration, False) = Int(CInt(ctlGrid.Item(intRow, ColumnIndex.Quantity, False)) / intDose * Convert.ToDouble(decPeriod) / 24)
                        ctlGrid.Item(intRow, ColumnIndex.EndDate, False) = CDate(ctlGrid.Item(intRow, ColumnIndex.BegDate, False)).AddDays(CDbl(CInt(ctlGrid.Item(intRow, ColumnIndex.Duration, False))))
                    End If
                Case ColumnIndex.Sig, ColumnIndex.SigDescription
                    ' Period resets to 0 and takes Data1 / 100 from the lookup result; a cleared
                    ' SIG leaves 0, so later quantity and duration updates are skipped.
                    ctlGrid.Item(intRow, ColumnIndex.SigPeriod, False) = 0
                    If Not objDataSet Is Nothing Then
                        For Each objCodeComplexData In CType(objDataSet, CodeComplexDataSet).CodeComplexes
                            ctlGrid.Item(intRow, ColumnIndex.SigPeriod, False) = CDec(objCodeComplexData.Data1 / 100)
                        Next
                    End If
                    ' Repeats as a Quantity edit so the new period recomputes duration and end
                    ' date from the current quantity.
                    intCol = ColumnIndex.Quantity
                    blnIsRedoCol = True
            End Select
        Loop While blnIsRedoCol
    End Sub

    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        ' E.g. a control named Script gives Script1009.
        strRegistryKey = Name & CStr(GridVersion)
    End Sub

    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        ' Refetches the set from the parent form before reloading, so the grid shows whatever set
        ' the form currently holds.
        mobjDataSet = CType(CType(ParentForm, _Interface.IData).DataSet, RxDataSet)
        ctlGrid.LoadData(mobjDataSet.RxItems.Count)
    End Sub

#Region " Interface-IData "
    ''' <summary>
    ''' The getter hands out the shared RxDataSet that ID_LoadDataSet fills.
    ''' </summary>
    Private Property ID_DataSet() As System.Data.DataSet Implements _Interface.IData.DataSet
        Get
            Return mobjDataSet
        End Get
        Set(ByVal Value As System.Data.DataSet)
            ' A PatientsDataSet only swaps the patient and refreshes the header; any other value
            ' triggers a full reload from the parent form's RxDataSet.
            If TypeOf Value Is PatientsDataSet Then
                mobjPatientDataSet = CType(Value, PatientsDataSet)
                DisplayPatient()
            Else
                mobjDataSet = CType(CType(ParentForm, _Interface.IData).DataSet, RxDataSet)
                DataSet = Nothing
            End If
        End Set
    End Property

    Private Sub ID_Clear() Implements _Interface.IData.Clear
    End Sub

    ''' <summary>
    ''' Writes the control's state into the given RxDataSet: header, patient, provider role and grid
    ''' items are merged, unmatched existing rows get their Deleted field set, and if nothing was
    ''' touched all pending changes are rejected.
    ''' </summary>
    Private Sub ID_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements _Interface.IData.LoadDataSet
        Dim objRxDataSet As RxDataSet
        Dim objRxRxData As RxDataSet.Rx
        Dim objRxSiteData As RxDataSet.Site
        Dim objRxRxNoData As RxDataSet.RxNo
        Dim objRxPatientAssignorData As RxDataSet.PatientAssignor

        Dim objPatientData As PatientsDataSet.Patient
        Dim objPatientIDData As PatientsDataSet.PatientID
        Dim objPatientIDTypeData As PatientsDataSet.PatientIDType
        Dim objPatientIDSiteData As PatientsDataSet.PatientIDSite
        Dim objPatientNameData As PatientsDataSet.Name
        Dim objRxPatientData As RxDataSet.Patient
        Dim objRxPatientRxNoData As RxDataSet.PatientID
        Dim objRxPatientRxNoTypeData As RxDataSet.PatientIDType
        Dim objRxPatientSiteData As RxDataSet.PatientSite
        Dim objRxPatientNameData As RxDataSet.PatientName

        Dim objProviderRole As ProviderDataSet.RoleID
        Dim objProviderCode As ProviderDataSet.RoleType
        Dim objProviderNameData As ProviderDataSet.Name

        Dim objRxRoleData As RxDataSet.Role
        Dim objRxRoleIDData As RxDataSet.RoleID
        Dim objRxRoleCodeData As RxDataSet.RoleType
        Dim objRxRoleNameData As RxDataSet.RoleName
        Dim objRxRoleSiteData As RxDataSet.RoleSite
        Dim objRxRoleIDRelation As DataRelation
        Dim objRxRoleTypeRelation As DataRelation

        Dim objRxItemData As RxDataSet.RxItem
        Dim objRxItemDetailDrugData As RxDataSet.DrugGeneric
        Dim objRxItemSigData As RxDataSet.Sig
        Dim objRxDrugDinData As RxDataSet.DrugDin
        Dim objRxItemDoseTypeData As RxDataSet.DoseType

        Dim objRxGenericRelation As DataRelation
        Dim objRxNoRelation As DataRelation
        Dim objRxDoseTypeRelation As DataRelation
        Dim objRxDrugDinRelation As DataRelation
        Dim objPatientRelation As DataRelation
        Dim objPatientIDTypeRelation As DataRelation
        Dim objPatientIDSiteRelation As DataRelation
        Dim objRxPatientRxNoRelation As DataRelation
        Dim objRxPatientIDTypeRelation As DataRelation

        Dim blnSelect As Boolean
        Dim strPatientNo As String
        Dim strSiteNo As String
        Dim strProviderNo As String
        Dim strProviderType As String
        Dim intSequenceNo As Integer
        Dim blnMatch As Boolean
        Dim blnPatientMatch As Boolean
        Dim intRowIndex As Integer

        objRxDataSet = CType(objDataSet, RxDataSet)

        ' Reuses the first Rx row; without one it creates the header with a new GUID Rx number and
        ' a SITENO site whose namespace comes from the machine-level SiteNo value.
        If objRxDataSet.Rxs.Count <> 0 Then
            objRxRxData = objRxDataSet.Rxs(0)
        Else
            objRxRxData = objRxDataSet.Rxs.NewRx
            objRxDataSet.Rxs.AddRx(objRxRxData)
            objRxRxNoData = objRxDataSet.RxNos.NewRxNo()
            objRxRxNoData.SetParentRow(objRxRxData)
            objRxDataSet.RxNos.AddRxNo(objRxRxNoData)
            objRxRxNoData.Identifier = Guid.NewGuid.ToString()

            objRxSiteData = objRxDataSet.Sites.NewSite()
            objRxSiteData.SetParentRow(objRxRxNoData)
            objRxDataSet.Sites.AddSite(objRxSiteData)
            Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                objRxSiteData._NameSpace = CStr(objKey.GetValue("SiteNo"))
            End Using
            objRxSiteData.Universe = "SITENO"
        End If

        objRxRxData.RxDate = dtpDate.Value
        objRxRxData.Notes = tpeNotes.Data
        ' blnSelect records whether there is anything worth keeping; it starts true only for a
        ' changed date or non-blank notes, and any patient, role or item row sets it later.
        blnSelect = dtpDate.Value <> Today Or Len(RTrim(tpeNotes.Data)) <> 0

        'LOOKUP GUID IN FOUND PATIENT
        If Not mobjPatientDataSet Is Nothing Then
            blnSelect = True
            objPatientRelation = mobjPatientDataSet.Patients.ChildRelations()(0)
            objPatientIDTypeRelation = mobjPatientDataSet.PatientIDs.ChildRelations()(0)
            objPatientIDSiteRelation = mobjPatientDataSet.PatientIDs.ChildRelations()(1)
            For Each objPatientData In mobjPatientDataSet.Patients
                For Each objPatientIDData In objPatientData.GetChildRows(objPatientRelation)
                    For Each objPatientIDTypeData In objPatientIDData.GetChildRows(objPatientIDTypeRelation)
                        If objPatientIDTypeData.Code = "LocalGuid" Then
                            strPatientNo = objPatientIDData.Identifier
                            For Each objPatientIDSiteData In objPatientIDData.GetChildRows(objPatientIDSiteRelation)
                                strSiteNo = objPatientIDSiteData._NameSpace
                            Next
                        End If
                    Next
                Next
            Next
        End If

        'LOOKUP PATIENT GUID AND TAG PATIENT DELETED TO T OR F BY RESULT OF LOOKUP
        objRxPatientRxNoRelation = objRxDataSet.Patients.ChildRelations()(0)
        objRxPatientIDTypeRelation = objRxDataSet.PatientIDs.ChildRelations()(1)
        ' An Rx patient survives only when its LocalGuid identifier equals the selected patient's;
        ' every other patient row gets Deleted set to true, which also happens to all of them when
        ' no patient is selected.
        For Each objRxPatientData In objRxDataSet.Patients
            blnSelect = True
            blnPatientMatch = False
            For Each objRxPatientRxNoData In objRxPatientData.GetChildRows(objRxPatientRxNoRelation)
                For Each objRxPatientRxNoTypeData In objRxPatientRxNoData.GetChildRows(objRxPatientIDTypeRelation)
                    If objRxPatientRxNoTypeData.Code = "LocalGuid" And strPatientNo = objRxPatientRxNoData.Identifier Then
                        blnPatientMatch = True
                        blnMatch = True
                        Exit For
                    End If
                Next
                If blnPatientMatch Then Exit For
            Next
            objRxPatientData.Deleted = Not blnPatientMatch
        Next

        'ADD PATIENT INFORMATION IF NOT PRESENT LOADED and IDENTIFIER NOT FOUND
        If Not mobjPatientDataSet Is Nothing AndAlso Not blnMatch Then
            objRxPatientData = objRxDataSet.Patients.NewPatient
            objRxPatientData.SetParentRow(objRxRxData)
            objRxDataSet.Patients.AddPatient(objRxPatientData)

            objRxPatientRxNoData = objRxDataSet.PatientIDs.NewPatientID()
            objRxPatientRxNoData.SetParentRow(objRxPatientData)
            objRxDataSet.PatientIDs.AddPatientID(objRxPatientRxNoData)
            objRxPatientRxNoData.Identifier = strPatientNo

            objRxPatientAssignorData = objRxDataSet.PatientAssignors.NewPatientAssignor()
            objRxPatientAssignorData.SetParentRow(objRxPatientRxNoData)
            objRxDataSet.PatientAssignors.AddPatientAssignor(objRxPatientAssignorData)
            objRxPatientAssignorData.Universe = "GUID"

            objRxPatientRxNoTypeData = objRxDataSet.PatientIDTypes.NewPatientIDType()
            objRxPatientRxNoTypeData.SetParentRow(objRxPatientRxNoData)
            objRxDataSet.PatientIDTypes.AddPatientIDType(objRxPatientRxNoTypeData)
            objRxPatientRxNoTypeData.Code = "LocalGuid"
            objRxPatientRxNoTypeData.CodeTable = "PATIENTIDTYPE"

            objRxPatientSiteData = objRxDataSet.PatientSites.NewPatientSite()
            objRxPatientSiteData.SetParentRow(objRxPatientRxNoData)
            objRxDataSet.PatientSites.AddPatientSite(objRxPatientSiteData)
            objRxPatientSiteData._NameSpace = strSiteNo
            objRxPatientSiteData.Universe = "SITENO"

            objRxPatientNameData = objRxDataSet.PatientNames.NewPatientName()
            objRxPatientNameData.SetParentRow(objRxPatientData)
            objRxDataSet.PatientNames.AddPatientName(objRxPatientNameData)

            For Each objPatientNameData In mobjPatientDataSet.Names
                objRxPatientNameData.LastName = objPatientNameData.LastName
                objRxPatientNameData.FirstName = objPatientNameData.FirstName
            Next
        End If

        ' All roles are first flagged deleted; the merge below clears the flag on the one matching
        ' the current provider.
        For Each objRxRoleData In objRxDataSet.Roles
            blnSelect = True
            objRxRoleData.Deleted = True
        Next

        'LOOKUP ROLE IDENTIFIERS FROM LOADED PROVDER
        If Not mobjProviderDataSet Is Nothing Then
            ' With several RoleID or RoleType rows the last identifier and code win.
            For Each objProviderRole In mobjProviderDataSet.RoleIDs
                strProviderNo = objProviderRole.Identifier
            Next
            For Each objProviderCode In mobjProviderDataSet.RoleTypes
                strProviderType = objProviderCode.Code
            Next
        End If

        'MARGE LOADED PROVIDER INTO ROLE OR ADD IF NOTPRESENT
        objRxRoleIDRelation = objRxDataSet.Roles.ChildRelations()(0)
        objRxRoleTypeRelation = objRxDataSet.Roles.ChildRelations()(1)
        ' Reset because blnMatch still holds the patient result; the role match requires both
        ' identifier and role type code to agree.
        blnMatch = False
        For Each objRxRoleData In objRxDataSet.Roles
            For Each objRxRoleIDData In objRxRoleData.GetChildRows(objRxRoleIDRelation)
                If strProviderNo = objRxRoleIDData.Identifier Then
                    For Each objRxRoleCodeData In objRxRoleData.GetChildRows(objRxRoleTypeRelation)
                        If strProviderType = objRxRoleCodeData.Code Then
                            blnMatch = True
                            objRxRoleData.Deleted = False
                            Exit For
                        End If
                    Next
                    If blnMatch Then Exit For
                End If
            Next
        Next

        'Lookup triggered add
        If Not mobjProviderDataSet Is Nothing AndAlso Not blnMatch Then
            objRxRoleData = objRxDataSet.Roles.NewRole
            objRxRoleData.SetParentRow(objRxRxData)
            objRxDataSet.Roles.AddRole(objRxRoleData)

            objRxRoleIDData = objRxDataSet.RoleIDs.NewRoleID()
            objRxRoleIDData.SetParentRow(objRxRoleData)
            objRxDataSet.RoleIDs.AddRoleID(objRxRoleIDData)
            objRxRoleIDData.Identifier = strProviderNo

            objRxRoleCodeData = objRxDataSet.RoleTypes.NewRoleType()
            objRxRoleCodeData.SetParentRow(objRxRoleData)
            objRxDataSet.RoleTypes.AddRoleType(objRxRoleCodeData)
            objRxRoleCodeData.Code = strProviderType
            objRxRoleCodeData.CodeTable = "ROLETYPE"

            objRxRoleNameData = objRxDataSet.RoleNames.NewRoleName()
            objRxRoleNameData.SetParentRow(objRxRoleData)
            objRxDataSet.RoleNames.AddRoleName(objRxRoleNameData)

            For Each objProviderNameData In mobjProviderDataSet.Names
                objRxRoleNameData.LastName = objProviderNameData.LastName
                objRxRoleNameData.FirstName = objProviderNameData.FirstName
            Next

            objRxRoleSiteData = objRxDataSet.RoleSites.NewRoleSite()
            objRxRoleSiteData.SetParentRow(objRxRoleData)
            objRxDataSet.RoleSites.AddRoleSite(objRxRoleSiteData)
            Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                objRxRoleSiteData._NameSpace = CStr(objKey.GetValue("SiteNo"))
            End Using
        End If

        objRxGenericRelation = objRxDataSet.RxItems.ChildRelations()(0)
        objRxDrugDinRelation = objRxDataSet.RxItems.ChildRelations()(1)
        objRxNoRelation = objRxDataSet.RxItems.ChildRelations()(2)
        objRxDoseTypeRelation = objRxDataSet.RxItems.ChildRelations()(3)
        ' Flags every item deleted and finds the highest SequenceNo; e.g. existing numbers 3 and 5
        ' make new items 6, 7 and so on.
        For Each objRxItemData In objRxDataSet.RxItems
            blnSelect = True
            objRxItemData.Deleted = True
            If intSequenceNo < objRxItemData.SequenceNo Then intSequenceNo = objRxItemData.SequenceNo
        Next
        For intRowIndex = 0 To ctlGrid.RowCount - 1
            ' Only rows passing ValidRow are saved; incomplete rows are skipped, so their items
            ' stay flagged deleted.
            If Me(intRowIndex) Then
                blnSelect = True
                blnMatch = False
                For Each objRxItemData In objRxDataSet.RxItems
                    ' An existing item is reused only when both its begin date and its generic
                    ' drug Seq equal the grid row's; after Exit For the loop variable still holds
                    ' that item.
                    If objRxItemData.BegDate = CDate(ctlGrid.Item(intRowIndex, ColumnIndex.BegDate, False)) Then
                        For Each objRxItemDetailDrugData In objRxItemData.GetChildRows(objRxGenericRelation)
                            blnMatch = objRxItemDetailDrugData.Seq = CStr(ctlGrid.Item(intRowIndex, ColumnIndex.Seq, False))
                            If blnMatch Then Exit For
                        Next
                    End If
                    If blnMatch Then Exit For
                Next

                If blnMatch Then
                    objRxItemData.Deleted = False
                Else
                    ' A new item gets the next sequence number plus empty generic-drug and
                    ' dose-type children, which the loops below fill.
                    objRxItemData = objRxDataSet.RxItems.NewRxItem()
                    objRxItemData.SetParentRow(objRxRxData)
                    objRxDataSet.RxItems.AddRxItem(objRxItemData)
                    objRxItemData.Deleted = False
                    intSequenceNo += 1
                    objRxItemData.SequenceNo = intSequenceNo
                    objRxItemDetailDrugData = objRxDataSet.DrugGenerics.NewDrugGeneric()
                    objRxItemDetailDrugData.SetParentRow(objRxItemData)
                    objRxDataSet.DrugGenerics.AddDrugGeneric(objRxItemDetailDrugData)
                    objRxItemDoseTypeData = objRxDataSet.DoseTypes.NewDoseType()
                    objRxItemDoseTypeData.SetParentRow(objRxItemData)
                    objRxDataSet.DoseTypes.AddDoseType(objRxItemDoseTypeData)
                End If
                objRxItemData.BegDate = CDate(ctlGrid.Item(intRowIndex, ColumnIndex.BegDate, False))
                objRxItemData.Quantity = CInt(ctlGrid.Item(intRowIndex, ColumnIndex.Quantity, False))
                objRxItemData.Dose = CInt(ctlGrid.Item(intRowIndex, ColumnIndex.Dose, False))
                objRxItemData.Repeat = CInt(ctlGrid.Item(intRowIndex, ColumnIndex.Repeat, False))
                objRxItemData.LongTerm = CBool(ctlGrid.Item(intRowIndex, ColumnIndex.LongTerm, False))
                objRxItemData.ComplianceOk = CBool(ctlGrid.Item(intRowIndex, ColumnIndex.ComplianceOk, False))
                objRxItemData.Duration = CInt(ctlGrid.Item(intRowIndex, ColumnIndex.Duration, False))
                objRxItemData.EndDate = CDate(ctlGrid.Item(intRowIndex, ColumnIndex.EndDate, False))
                objRxItemData.ToCds = CBool(ctlGrid.Item(intRowIndex, ColumnIndex.ToCds, False))
                For Each objRxItemDetailDrugData In objRxItemData.GetChildRows(objRxGenericRelation)
                    objRxItemDetailDrugData.Seq = CStr(ctlGrid.Item(intRowIndex, ColumnIndex.Seq, False))
                Next
                ' A brand child row is created only when the grid has a brand and the item has
                ' none yet; GetUpperBound(0) < 0 means the child array is empty.
                If Len(CStr(ctlGrid.Item(intRowIndex, ColumnIndex.Brand, False))) <> 0 And objRxItemData.GetChildRows(objRxDrugDinRelation).GetUpperBound(0) < 0 Then
                    objRxDrugDinData = objRxDataSet.DrugDins.NewDrugDin()
                    objRxDrugDinData.SetParentRow(objRxItemData)
                    objRxDataSet.DrugDins.AddDrugDin(objRxDrugDinData)
                End If
                For Each objRxDrugDinData In objRxItemData.GetChildRows(objRxDrugDinRelation)
                    objRxDrugDinData.BrandName = RTrim(CStr(ctlGrid.Item(intRowIndex, ColumnIndex.Brand, False)))
                Next
                ' Same rule for the SIG child row, which is reached through relation index 2;
                ' CodeTable is set to SIG only when a code is present.
                If Len(CStr(ctlGrid.Item(intRowIndex, ColumnIndex.Sig, False))) <> 0 And objRxItemData.GetChildRows(objRxNoRelation).GetUpperBound(0) < 0 Then
                    objRxItemSigData = objRxDataSet.Sigs.NewSig()
                    objRxItemSigData.SetParentRow(objRxItemData)
                    objRxDataSet.Sigs.AddSig(objRxItemSigData)
                End If
                For Each objRxItemSigData In objRxItemData.GetChildRows(objRxNoRelation)
                    objRxItemSigData.Code = CStr(ctlGrid.Item(intRowIndex, ColumnIndex.Sig, False))
                    objRxItemSigData.CodeTable = CStr(IIf(Len(objRxItemSigData.Code) <> 0, "SIG", ""))
                Next

                ' Every saved item gets the same fixed dose type code, description and code table.
                For Each objRxItemDoseTypeData In objRxItemData.GetChildRows(objRxDoseTypeRelation)
                    objRxItemDoseTypeData.Code = "02"
                    objRxItemDoseTypeData.Description = "MAINTENANCE"
                    objRxItemDoseTypeData.CodeTable = "DOSETYPE"
                Next
            End If
        Next

        If Not blnSelect Then
            ' Nothing was selected or entered, so the header rows created for a new Rx are
            ' discarded along with any other pending changes.
            objRxDataSet.RejectChanges()
        End If
    End Sub
#End Region

#Region " Interface-IPatient "
    ''' <summary>
    ''' Gives other forms the patient selected in this control.
    ''' </summary>
    Private ReadOnly Property IP_PatientsDataSet() As PatientsDataSet Implements _Interface.IPatient.PatientsDataSet
        Get
            Return mobjPatientDataSet
        End Get
    End Property
#End Region

#Region " Menu Command "
    Private Sub mnuNewRx_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Only when ClosingForm reports False is the parent form cleared and given a Nothing data
        ' set, which routes back through ID_DataSet and reloads an empty Rx.
        If Not ClosingForm(ParentForm) Then
            CType(ParentForm, _Interface.IData).Clear()
            CType(ParentForm, _Interface.IData).DataSet = Nothing
        End If
    End Sub

    Private Sub mnuNewDrug_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadForm(New Drug(), Nothing)
    End Sub

    Private Sub mnuNewSig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Uses the SIG column's lookup settings from the grid to create a new SIG code.
        NewCode(ctlGrid.LookUpInfo(ColumnIndex.Sig), Nothing)
    End Sub

    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The plain Open button opens a drug.
        mnuOpenDrug_Click(Me, Nothing)
    End Sub

    Private Sub mnuOpenDrug_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmFind As FindDrug

        frmFind = New FindDrug()
        If frmFind.ShowDialog(Me) = DialogResult.OK Then
            ' Opens a drug form loaded with the data set chosen in the finder, only on OK.
            LoadForm(New Drug(), CType(frmFind, _Interface.IData).DataSet)
        End If
        frmFind.Dispose()
    End Sub

    Private Sub mnuOpenSig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OpenCode(ctlGrid.LookUpInfo(ColumnIndex.Sig))
    End Sub

    Private Sub mnuPatient_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not mobjPatientDataSet Is Nothing Then
            ' Passes a copy so edits in the patient form do not change the patient held by this
            ' control.
            LoadForm(New Patient(), mobjPatientDataSet.Copy())
        End If
    End Sub

#End Region

End Class
