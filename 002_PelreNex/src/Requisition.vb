' Windows form for editing one lab requisition: the date, the lab, the status, notes, a patient,
' an ordering provider and the ordered tests. Tests come either from the grid or from the fixed
' check boxes in pnlRequisition. Data enters through IData_DataSet, which reads the record into
' mobjDataSet; the DataSet setter then copies that into the controls and into private patient and
' provider datasets. IRecord_Compare copies mobjDataSet into mobjLoadDataSet and merges the
' controls' state back through IData_LoadDataSet. IRecord_Save and IRecord_Delete then work on
' that merged copy, so Compare has to run before either of them.
Imports HeroClass
Imports HeroControl
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class Requisition
    Inherits System.Windows.Forms.Form
    Implements _Interface.IData, _Interface.IDefault, _Interface.IPatient, _Interface.IRecord

    ''' <summary>
    ''' Doubles as a plain integer index (Code = 0, Description = 1): for grid columns, and also for
    ''' row and relation positions in the typed datasets.
    ''' </summary>
    Private Enum ColumnIndex
        Code
        Description
    End Enum
    ''' <summary>
    ''' The order has to match the toolbar's button order, separators included, because
    ''' tlbMain_ButtonClick compares these values with the clicked button's position in
    ''' tlbMain.Buttons.
    ''' </summary>
    Private Enum ToolBarIndex
        NewRequisition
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
    ''' Passed to WriteExecute on every save. No shown code assigns it, so it stays False.
    ''' </summary>
    Private mblnOverRide As Boolean
    ''' <summary>
    ''' The requisition as last read or saved. The controls are filled from it, and it is the base
    ''' that each compare copies.
    ''' </summary>
    Private mobjDataSet As RequisitionDataSet
    ''' <summary>
    ''' The copy of mobjDataSet with the form's edits merged in. IRecord_Compare builds it; Save and
    ''' Delete use it.
    ''' </summary>
    Private mobjLoadDataSet As RequisitionDataSet
    ''' <summary>
    ''' Patient picked for this requisition, held as a one-patient PatientsDataSet. Nothing means no
    ''' patient.
    ''' </summary>
    Private mobjPatientDataSet As PatientsDataSet
    ''' <summary>
    ''' Provider picked for this requisition. It starts as HeroApplication.Provider unless the
    ''' record already names a role.
    ''' </summary>
    Private mobjProviderDataSet As ProviderDataSet
    ''' <summary>
    ''' Describes the test code lookup. Requisition_Load replaces this initial instance with a
    ''' configured one.
    ''' </summary>
    Private mobjLookUpInfo As New LookUpInfo()

    ''' <summary>
    ''' Right margin, in pixels, kept between the patient and provider labels and the form edge on
    ''' resize.
    ''' </summary>
    Private Const InsetLabel As Integer = 6
    Private Const DefaultIndexStatus As Integer = 0
    ''' <summary>
    ''' Appended to the form name to build the grid's registry key, so a grid layout saved under
    ''' another key is not reused.
    ''' </summary>
    Private Const GridVersion As Integer = 2001
    ''' <summary>
    ''' Separator between a test code and the original caption on a check box that has a code, as in
    ''' "CODE: caption".
    ''' </summary>
    Private Const LabCodeDelimit As String = ": "

    ''' <summary>
    ''' Per-user key for this form's layout (grid height, notes visibility). CreateSubKey opens the
    ''' key or creates it, so the result is not Nothing. Every caller disposes it with Using.
    ''' </summary>
    Private ReadOnly Property RegistryKey() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\FormLayout\" & Proxy.User & "\" & Me.Name)
        End Get
    End Property
    ''' <summary>
    ''' Per-user key holding default values keyed by control name. The DataSet setter reads the date
    ''' and lab defaults from here.
    ''' </summary>
    Private ReadOnly Property RegistryKeyDefault() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\Default\" & Proxy.User & "\" & Me.Name)
        End Get
    End Property
    ''' <summary>
    ''' Machine-wide key read for "SiteNo" when new requisition and role site rows are stamped.
    ''' OpenSubKey returns Nothing if the key is absent, and no null check follows.
    ''' </summary>
    Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property
    ''' <summary>
    ''' A grid row counts only if its first (code) cell is non-empty. CStr of an empty cell gives a
    ''' zero length, so blank trailing rows are neither saved nor let a new row be appended.
    ''' </summary>
    Private ReadOnly Property ValidRow(ByVal intRow As Integer) As Boolean
        Get
            Return Len(CStr(ctlGrid.Item(intRow, 0))) <> 0
        End Get
    End Property
    ''' <summary>
    ''' With notes shown, the grid docks to the top so the splitter and the notes editor can take
    ''' the rest of the space. With notes hidden, the grid fills the form.
    ''' </summary>
    Private Sub AdjustDisplay()
        ctlGrid.Dock = IIf(btnNotes.Pushed, DockStyle.Top, DockStyle.Fill)
        tpeNotes.Visible = btnNotes.Pushed
        splHorizontal.Visible = btnNotes.Pushed
    End Sub
    ''' <summary>
    ''' Strips a leading "CODE: " prefix, so "X1: Iron" becomes "Iron" again. A box without the
    ''' delimiter is left unchanged, so calling this twice does no harm.
    ''' </summary>
    Private Sub ClearCheckBox(ByVal objCheckBox As CheckBox)
        If InStr(objCheckBox.Text, LabCodeDelimit) > 0 Then objCheckBox.Text = Mid(objCheckBox.Text, InStr(objCheckBox.Text, LabCodeDelimit) + Len(LabCodeDelimit))
    End Sub
    ''' <summary>
    ''' Resets every check box in the panel to unchecked and restores its original caption. Controls
    ''' that are not check boxes are skipped.
    ''' </summary>
    Private Sub ClearCheckBoxes()
        For Each objControl As Control In pnlRequisition.Controls
            If TypeOf objControl Is CheckBox Then
                With CType(objControl, CheckBox)
                    .Checked = False
                    ClearCheckBox(CType(objControl, CheckBox))
                End With
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds the patient label as "Last, First", then " - birth date" unless it equals the
    ''' 1/1/1900 placeholder, then " - id" for each HealthNo identifier. When a table has several
    ''' rows, the name loop keeps only the last name.
    ''' </summary>
    Private Sub DisplayPatient()
        Dim strPatient As String

        If Not mobjPatientDataSet Is Nothing Then
            For Each objName As PatientsDataSet.Name In mobjPatientDataSet.Names
                strPatient = objName.LastName & ", " & objName.FirstName
            Next
            For Each objPatient As PatientsDataSet.Patient In mobjPatientDataSet.Patients
                If objPatient.BirthDate <> #1/1/1900# Then strPatient = strPatient & " - " & objPatient.BirthDate
            Next
            ' Looks the PatientID to PatientIDType relation up by position, which relies on the
            ' order of relations in the typed dataset schema.
            Dim objRelation As DataRelation = mobjPatientDataSet.PatientIDs.ChildRelations(0)
            For Each objPatientId As PatientsDataSet.PatientID In mobjPatientDataSet.PatientIDs
                For Each objPatientIDType As PatientsDataSet.PatientIDType In objPatientId.GetChildRows(objRelation)
                    If objPatientIDType.Code = "HealthNo" Then
                        strPatient = strPatient & " - " & objPatientId.Identifier
                    End If
                Next
            Next
        End If
        ' With no patient dataset, strPatient is still Nothing, so the label is blanked.
        lblPatient.Text = strPatient
    End Sub
    ''' <summary>
    ''' Label text is "Last, First" from the last name row, followed by " - identifier" for every
    ''' role ID row. A Nothing dataset blanks the label.
    ''' </summary>
    Private Sub DisplayProvider(ByRef objDataSet As ProviderDataSet)
        Dim strProvider As String

        If Not objDataSet Is Nothing Then
            For Each objName As ProviderDataSet.Name In objDataSet.Names
                strProvider = objName.LastName & ", " & objName.FirstName
            Next
            For Each objRoleId As ProviderDataSet.RoleID In objDataSet.RoleIDs
                strProvider = strProvider & " - " & objRoleId.Identifier
            Next
        End If
        lblProvider.Text = strProvider
    End Sub
    ''' <summary>
    ''' Maps the clicked button's position back to a ToolBarIndex value. Separators never match a
    ''' case, so clicking them does nothing.
    ''' </summary>
    Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
        Select Case tlbMain.Buttons.IndexOf(e.Button)
            Case ToolBarIndex.NewRequisition : mnuNewRequisition_Click(Me, Nothing)
            Case ToolBarIndex.Open : mnuOpenTest_Click(Me, Nothing)
            Case ToolBarIndex.Save : Save()
            Case ToolBarIndex.SaveAndClose : SaveAndClose()
            Case ToolBarIndex.Patient : mnuPatient_Click(Me, Nothing)
            Case ToolBarIndex.LookUp : ctlGrid.LookUpCode()
            Case ToolBarIndex.DeleteItem : ctlGrid.DeleteItem()
            ' Saves the notes toggle's Pushed state before relayout, so Requisition_Load restores
            ' it next time the form opens.
            Case ToolBarIndex.Notes
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
                    objKey.SetValue("NotesVisible", btnNotes.Pushed)
                End Using
                AdjustDisplay()
        End Select
    End Sub
    ''' <summary>
    ''' Changing lab uncodes every check box, because their codes were looked up for the old lab
    ''' (LabIndex is passed to the lookup). The grid is then reloaded starting from column 0.
    ''' </summary>
    Private Sub cboLab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLab.SelectedIndexChanged
        For Each objControl As Control In pnlRequisition.Controls
            If TypeOf objControl Is CheckBox Then
                With CType(objControl, CheckBox)
                    .Checked = False
                    ClearCheckBox(CType(objControl, CheckBox))
                End With
            End If
        Next
        ctlGrid.LoadData(ColumnIndex.Code)
    End Sub
    ''' <summary>
    ''' Runs for the test check boxes and finds which one was clicked through keyboard focus rather
    ''' than sender. intPosition starts at the control count minus 2 and drops by one for each check
    ''' box ahead of the focused one. For example, with 32 controls and three check boxes before it,
    ''' the position is 27. That position is handed to the lookup dialog.
    ''' </summary>
    Private Sub chk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTest01.Click, _
                 chkTest02.Click, chkTest03.Click, chkTest04.Click, chkTest05.Click, chkTest06.Click, chkTest07.Click, chkTest08.Click, chkTest09.Click, chkTest10.Click, _
                 chkTest11.Click, chkTest12.Click, chkTest13.Click, chkTest14.Click, chkTest15.Click, chkTest16.Click, chkTest18.Click, chkTest19.Click, _
                 chkTest17.Click, chkTest20.Click, chkTest21.Click, chkTest22.Click, chkTest23.Click, chkTest24.Click, chkTest25.Click, chkTest26.Click, _
                 chkTest27.Click, chkTest28.Click, chkTest29.Click, chkTest30.Click
        Dim intPosition As Integer = pnlRequisition.Controls.Count - 2
        Dim chkCheck As CheckBox

        For Each objControl As Control In pnlRequisition.Controls
            If TypeOf objControl Is CheckBox Then
                chkCheck = CType(objControl, CheckBox)
                If chkCheck.Focused Then Exit For
                intPosition = intPosition - 1
            End If
        Next
        ' The caption is stripped first, so unchecking leaves a plain caption, and a recheck never
        ' stacks two prefixes.
        ClearCheckBox(chkCheck)
        ' If the click left the box checked, it is unchecked again until the lookup returns a
        ' non-empty code. Cancelling the dialog or choosing nothing therefore leaves the box
        ' clear.
        If chkCheck.Checked Then
            chkCheck.Checked = False
            Dim objLookUpCode As New LookUpCode()
            CType(objLookUpCode, _Interface.ILookUp).LookUpInfo = mobjLookUpInfo
            objLookUpCode.Position = intPosition
            objLookUpCode.LabIndex = cboLab.SelectedIndex
            If objLookUpCode.ShowDialog(Me) = DialogResult.OK Then
                If Len(CType(objLookUpCode, _Interface.ILookUp).Code) <> 0 Then
                    chkCheck.Checked = True
                    ' Prefixes the chosen code. IData_LoadDataSet later splits this text at the
                    ' delimiter to get the code and the description.
                    chkCheck.Text = CType(objLookUpCode, _Interface.ILookUp).Code & LabCodeDelimit & chkCheck.Text
                End If
            End If
            objLookUpCode.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' On OK, the found patient's dataset replaces the current one outright. On cancel, the current
    ''' patient is kept.
    ''' </summary>
    Private Sub cmdPatient_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPatient.Click
        Dim objFindPatient As New FindPatient()
        If objFindPatient.ShowDialog(Me) = DialogResult.OK Then
            mobjPatientDataSet = CType(CType(objFindPatient, _Interface.IData).DataSet, PatientsDataSet)
            DisplayPatient()
        End If
        objFindPatient.Dispose()
    End Sub
    Private Sub cmdProvider_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProvider.Click
        Dim objFindProvider As New FindProvider()
        ' The finder is seeded with the current provider dataset, and the result replaces it only
        ' when the dialog returns OK.
        objFindProvider.ProviderOnly = True
        objFindProvider.Wild = True
        objFindProvider.Referred = True

        CType(objFindProvider, _Interface.IData).DataSet = mobjProviderDataSet
        If objFindProvider.ShowDialog(Me) = DialogResult.OK Then
            mobjProviderDataSet = CType(CType(objFindProvider, _Interface.IData).DataSet, ProviderDataSet)
            DisplayProvider(mobjProviderDataSet)
        End If
        objFindProvider.Dispose()
    End Sub
    Private Sub lblPatient_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPatient.DoubleClick
        mnuPatient_Click(Me, Nothing)
    End Sub
    ''' <summary>
    ''' Stores the grid height whenever the splitter moves. Requisition_Load reads it back.
    ''' </summary>
    Private Sub splHorizontal_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splHorizontal.SplitterMoved
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            objKey.SetValue("GridHeight", ctlGrid.Height)
        End Using
    End Sub

    Private Sub Requisition_Closed(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles MyBase.Closed
        CloseForm(Me)
    End Sub
    ''' <summary>
    ''' ClosingForm's result cancels the close, so the form stays open whenever it returns True.
    ''' </summary>
    Private Sub Requisition_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
        Handles MyBase.Closing
        e.Cancel = ClosingForm(Me)
    End Sub
    ''' <summary>
    ''' The first two context menu items have no text and are hidden, so Ctrl+N and F8 work as
    ''' shortcuts without showing up in the menu. The items added after the hide loop stay visible.
    ''' </summary>
    Private Sub Requisition_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ContextMenu = New ContextMenu()
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf Me.mnuNewRequisition_Click, Shortcut.CtrlN))
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf Me.mnuPatient_Click, Shortcut.F8))
        Dim objMenuItem As MenuItem
        For Each objMenuItem In Me.ContextMenu.MenuItems
            objMenuItem.Visible = False
        Next

        btnNew.DropDownMenu = New ContextMenu()
        objMenuItem = New MenuItem("Requisition", AddressOf Me.mnuNewRequisition_Click, Shortcut.CtrlN)
        ' CloneMenu is needed because a MenuItem can belong to only one menu. The original goes to
        ' the button's drop-down and the copy to the form's context menu.
        Me.ContextMenu.MenuItems.Add(objMenuItem.CloneMenu())
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("-")
        Me.ContextMenu.MenuItems.Add(objMenuItem.CloneMenu())
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("Test", AddressOf Me.mnuNewTest_Click)
        Me.ContextMenu.MenuItems.Add(objMenuItem.CloneMenu())
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)

        btnOpen.DropDownMenu = New ContextMenu()
        objMenuItem = New MenuItem("Test", AddressOf Me.mnuOpenTest_Click)
        Me.ContextMenu.MenuItems.Add(objMenuItem.CloneMenu())
        btnOpen.DropDownMenu.MenuItems.Add(objMenuItem)

        ' Restores the saved layout before AdjustDisplay, so docking uses the restored notes state
        ' and grid height.
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            If Not objKey.GetValue("GridHeight") Is Nothing Then ctlGrid.Height = objKey.GetValue("GridHeight")
            If Not objKey.GetValue("NotesVisible") Is Nothing Then btnNotes.Pushed = objKey.GetValue("NotesVisible")
        End Using
        AdjustDisplay()

        ' Sets up the test lookup that the check boxes, the grid lookup and the New/Open Test
        ' menus share. Code is both the displayed column and the search column.
        mobjLookUpInfo = New LookUpInfo()
        With mobjLookUpInfo
            .Name = "Test"
            .Wild = True
            .ColumnCode = ColumnIndex.Code
            .ColumnDescription = ColumnIndex.Description
            .ColumnSearch = ColumnIndex.Code
            .DataSet = _DataSet.Test
            .CodeTable = "TEST"
        End With
    End Sub
    ''' <summary>
    ''' Stretches the labels and the notes editor to the client area. ResizeForm only runs when the
    ''' form has an MDI parent.
    ''' </summary>
    Private Sub Requisition_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        lblPatient.Width = Me.ClientSize.Width - lblPatient.Left - InsetLabel
        lblProvider.Width = lblPatient.Width
        tpeNotes.Width = Me.ClientSize.Width
        tpeNotes.Height = Me.ClientSize.Height - tpeNotes.Top
        If Not MdiParent Is Nothing Then ResizeForm(Me)
    End Sub
    ''' <summary>
    ''' Refreshes every control from mobjDataSet. The assigned value is not read, and callers assign
    ''' Nothing to trigger a refresh. Each field first gets a default, and a value present in the
    ''' record then overrides it.
    ''' </summary>
    Private WriteOnly Property DataSet() As DataSet
        Set(ByVal Value As DataSet)
            Dim objLab As RequisitionDataSet.Lab
            Dim objRequisition As RequisitionDataSet.Requisition
            Dim objStatus As RequisitionDataSet.Status
            Dim objPatient As RequisitionDataSet.Patient
            Dim objPatientID As RequisitionDataSet.PatientID
            Dim objRelation, objRelationPath1, objRelationPath2 As DataRelation
            Dim objPatientIDType As RequisitionDataSet.PatientIDType

            Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyDefault
                ' An empty or missing registry default falls back to today's date. A requisition
                ' row, if there is one, then overwrites the date.
                If Not objKey.GetValue(dtpDate.Name) Is Nothing AndAlso Len(CStr(objKey.GetValue(dtpDate.Name))) <> 0 Then
                    dtpDate.Value = CDate(objKey.GetValue(dtpDate.Name)).Date
                Else
                    dtpDate.Value = Today
                End If
            End Using
            tpeNotes.Data = ""
            For Each objRequisition In mobjDataSet.Requisitions
                dtpDate.Value = objRequisition.RequisitionDate
                tpeNotes.Data = objRequisition.Notes
            Next

            ' Rebuilds a PatientsDataSet from the requisition's first patient. It holds one
            ' patient with a LocalGuid ID and site, one HealthNo ID per HealthNo type row, and one
            ' name. Constraints are off so rows can be added before their required values are set.
            mobjPatientDataSet = Nothing
            If mobjDataSet.Patients.Count <> 0 Then
                Dim objName As PatientsDataSet.Name
                Dim objNewPatient As PatientsDataSet.Patient
                Dim objNewPatientID As PatientsDataSet.PatientID
                Dim objNewPatientIDType As PatientsDataSet.PatientIDType
                Dim objNewPatientIDSite As PatientsDataSet.PatientIDSite
                Dim objPatientName As RequisitionDataSet.PatientName
                Dim objPatientSite As RequisitionDataSet.PatientSite

                mobjPatientDataSet = New PatientsDataSet()
                mobjPatientDataSet.EnforceConstraints = False

                objNewPatient = mobjPatientDataSet.Patients.NewPatient()
                mobjPatientDataSet.Patients.AddPatient(objNewPatient)
                ' ColumnIndex.Code is 0 here, so only the requisition's first patient row is used.
                objPatient = mobjDataSet.Patients(ColumnIndex.Code)
                objNewPatient.BirthDate = objPatient.BirthDate

                objNewPatientID = mobjPatientDataSet.PatientIDs.NewPatientID()
                objNewPatientID.SetParentRow(objNewPatient)
                mobjPatientDataSet.PatientIDs.AddPatientID(objNewPatientID)

                objNewPatientIDType = mobjPatientDataSet.PatientIDTypes.NewPatientIDType()
                objNewPatientIDType.SetParentRow(objNewPatientID)
                mobjPatientDataSet.PatientIDTypes.AddPatientIDType(objNewPatientIDType)
                objNewPatientIDType.Code = "LocalGuid"

                objNewPatientIDSite = mobjPatientDataSet.PatientIDSites.NewPatientIDSite()
                objNewPatientIDSite.SetParentRow(objNewPatientID)
                mobjPatientDataSet.PatientIDSites.AddPatientIDSite(objNewPatientIDSite)
                objNewPatientIDSite.Universe = "SITENO"

                ' The relations are taken by position: 0 for Patient to PatientID, 1 for PatientID
                ' to PatientIDType and 2 for PatientID to PatientSite. Reordering the schema's
                ' relations would break this mapping.
                objRelation = mobjDataSet.Patients.ChildRelations(0)
                objRelationPath1 = mobjDataSet.PatientIDs.ChildRelations(1)
                objRelationPath2 = mobjDataSet.PatientIDs.ChildRelations(2)
                For Each objPatientID In objPatient.GetChildRows(objRelation)
                    For Each objPatientIDType In objPatientID.GetChildRows(objRelationPath1)
                        If objPatientIDType.Code = "LocalGuid" Then
                            objNewPatientID.Identifier = objPatientID.Identifier

                            For Each objPatientSite In objPatientID.GetChildRows(objRelationPath2)
                                ' When there are several site rows, the last one's namespace is
                                ' kept.
                                objNewPatientIDSite._NameSpace = objPatientSite._NameSpace
                            Next
                        End If
                        ' Each HealthNo identifier becomes its own PatientID row under the new
                        ' patient, so DisplayPatient can show all of them.
                        If objPatientIDType.Code = "HealthNo" Then
                            Dim objNewPatientID02 As PatientsDataSet.PatientID
                            Dim objNewPatientIDType02 As PatientsDataSet.PatientIDType

                            objNewPatientID02 = mobjPatientDataSet.PatientIDs.NewPatientID()
                            objNewPatientID02.SetParentRow(objNewPatient)
                            mobjPatientDataSet.PatientIDs.AddPatientID(objNewPatientID02)

                            objNewPatientIDType02 = mobjPatientDataSet.PatientIDTypes.NewPatientIDType()
                            objNewPatientIDType02.SetParentRow(objNewPatientID02)
                            mobjPatientDataSet.PatientIDTypes.AddPatientIDType(objNewPatientIDType02)
                            objNewPatientIDType02.Code = "HealthNo"

                            objNewPatientID02.Identifier = objPatientID.Identifier
                        End If
                    Next
                Next

                objName = mobjPatientDataSet.Names.NewName()
                objName.SetParentRow(objNewPatient)
                mobjPatientDataSet.Names.AddName(objName)
                ' Relation 1 (ColumnIndex.Description) is taken to be Patient to PatientName. When
                ' there are several name rows, the last one wins.
                objRelation = mobjDataSet.Patients.ChildRelations(ColumnIndex.Description)
                For Each objPatientName In objPatient.GetChildRows(objRelation)
                    objName.FirstName = objPatientName.FirstName
                    objName.LastName = objPatientName.LastName
                Next
            End If
            DisplayPatient()

            ' The application's provider is the default. Only the record's first role, if any,
            ' replaces it.
            mobjProviderDataSet = HeroApplication.Provider
            If mobjDataSet.Roles.Count <> 0 Then DataSetSub(mobjDataSet.Roles(ColumnIndex.Code))
            DisplayProvider(mobjProviderDataSet)

            Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyDefault
                ' Setting the lab here can raise SelectedIndexChanged, which clears the check
                ' boxes and reloads the grid. The record's own lab code then overrides the
                ' registry default.
                If Not objKey.GetValue(cboLab.Name) Is Nothing AndAlso Len(CStr(objKey.GetValue(cboLab.Name))) <> 0 Then
                    cboLab.Text = CStr(objKey.GetValue(cboLab.Name))
                Else
                    cboLab.SelectedIndex = 0
                End If
            End Using
            For Each objLab In mobjDataSet.Labs
                cboLab.Text = objLab.Code
            Next

            cboStatus.SelectedIndex = 0
            For Each objStatus In mobjDataSet.Statuses
                cboStatus.Text = objStatus.Code
            Next

            ' Check boxes are cleared explicitly when there are no items, since there are then no
            ' coded tests to restore. The item count is passed to the grid's LoadData.
            If mobjDataSet.RequisitionItems.Count = 0 Then
                ClearCheckBoxes()
            End If
            ctlGrid.LoadData(mobjDataSet.RequisitionItems.Count)
        End Set
    End Property
    ''' <summary>
    ''' Converts one requisition role into a single-provider ProviderDataSet. The new dataset has
    ''' one provider, role, role ID, role type and name, so DisplayProvider and the provider finder
    ''' can use it. When there are several child rows, the last one supplies each value.
    ''' </summary>
    Private Sub DataSetSub(ByVal objFindRole As RequisitionDataSet.Role)
        Dim objRelationPath1, objRelationPath2, objRelationPath3 As DataRelation
        Dim objRoleID As RequisitionDataSet.RoleID
        Dim objRoleName As RequisitionDataSet.RoleName
        Dim objRoleType As RequisitionDataSet.RoleType

        mobjProviderDataSet = New ProviderDataSet()
        mobjProviderDataSet.EnforceConstraints = False

        Dim objNewProvider As ProviderDataSet.Provider = mobjProviderDataSet.Providers.NewProvider()
        mobjProviderDataSet.Providers.AddProvider(objNewProvider)

        Dim objNewProviderRole As ProviderDataSet.Role = mobjProviderDataSet.Roles.NewRole()
        objNewProviderRole.SetParentRow(objNewProvider)
        mobjProviderDataSet.Roles.AddRole(objNewProviderRole)

        Dim objNewRoleID As ProviderDataSet.RoleID = mobjProviderDataSet.RoleIDs.NewRoleID()
        objNewRoleID.SetParentRow(objNewProviderRole)
        mobjProviderDataSet.RoleIDs.AddRoleID(objNewRoleID)

        ' Relations are taken by position: 0 for Role to RoleID, 1 for Role to RoleType and 2 for
        ' Role to RoleName.
        objRelationPath1 = mobjDataSet.Roles.ChildRelations(ColumnIndex.Code)
        For Each objRoleID In objFindRole.GetChildRows(objRelationPath1)
            objNewRoleID.Identifier = objRoleID.Identifier
            objNewRoleID.SubIdentifier = objRoleID.SubIdentifier
        Next

        Dim objNewRoleType As ProviderDataSet.RoleType = mobjProviderDataSet.RoleTypes.NewRoleType()
        objNewRoleType.SetParentRow(objNewProviderRole)
        mobjProviderDataSet.RoleTypes.AddRoleType(objNewRoleType)
        objRelationPath2 = mobjDataSet.Roles.ChildRelations(ColumnIndex.Description)
        For Each objRoleType In objFindRole.GetChildRows(objRelationPath2)
            objNewRoleType.Code = objRoleType.Code
        Next

        Dim objName As ProviderDataSet.Name = mobjProviderDataSet.Names.NewName()
        objName.SetParentRow(objNewProvider)
        mobjProviderDataSet.Names.AddName(objName)
        objRelationPath3 = mobjDataSet.Roles.ChildRelations(2)
        ' The name defaults to empty strings, so a role without a name row still gives a defined
        ' name rather than nulls.
        objName.LastName = ""
        objName.FirstName = ""
        For Each objRoleName In objFindRole.GetChildRows(objRelationPath3)
            objName.LastName = objRoleName.LastName
            objName.FirstName = objRoleName.FirstName
        Next
    End Sub
    ''' <summary>
    ''' Two columns: the test code, with lookup enabled and a 15-character width setting, then its
    ''' description.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        ctlGrid.Column(New GridColumn(GridDataType.Code, "Test", Nothing, 40, 15, True, False, False, True, True, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Code, "Description", Nothing, 120, 0, False, False, False, True, False, Nothing))
    End Sub
    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Name
    End Sub
    ''' <summary>
    ''' Fills the check boxes and grid from the requisition's tests. A test whose Data1 is non-zero
    ''' came from a check box. Data1 was saved as the control count minus the box's child index, so
    ''' Count - Data1 gives that index back. For example, with 32 controls, index 5 is saved as 27
    ''' and 32 - 27 points to 5 again. This works only while the panel's controls keep the same
    ''' count and order.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        ClearCheckBoxes()

        Dim lngRow As Integer
        Dim chkControl As CheckBox
        Dim objRelation As DataRelation
        Dim objRequisitionItem As RequisitionDataSet.RequisitionItem
        Dim objTest As RequisitionDataSet.Test

        ' Relation 0 is RequisitionItem to Test. lngRow starts at 0 and advances only for grid
        ' tests, so grid rows stay contiguous whatever the mix of tests.
        objRelation = mobjDataSet.RequisitionItems.ChildRelations(0)
        For Each objRequisitionItem In mobjDataSet.RequisitionItems
            For Each objTest In objRequisitionItem.GetChildRows(objRelation)
                If objTest.Data1 <> 0 Then
                    chkControl = pnlRequisition.Controls(pnlRequisition.Controls.Count - objTest.Data1)
                    chkControl.Checked = True
                    chkControl.Text = objTest.Code & LabCodeDelimit & chkControl.Text
                Else
                    ctlGrid.Item(lngRow, 0) = objTest.Code
                    ctlGrid.Item(lngRow, 1) = objTest.Description
                    lngRow = lngRow + 1
                End If
            Next
        Next
    End Sub
    Private Sub ctlGrid_IsEditable(ByRef blnIsEditable As Boolean) Handles ctlGrid.IsEditable
        blnIsEditable = True
    End Sub
    ''' <summary>
    ''' A lookup on either column fills both the code and the description. LabIndex ties the lookup
    ''' to the current lab.
    ''' </summary>
    Private Sub ctlGrid_LookUp(ByVal intRow As Integer, ByVal intCol As Integer, ByVal blnStartEdit As Boolean) Handles ctlGrid.LookUp
        Dim objLookUpCode As LookUpCode

        Select Case intCol
            Case ColumnIndex.Code, ColumnIndex.Description
                objLookUpCode = New LookUpCode()
                CType(objLookUpCode, _Interface.ILookUp).LookUpInfo = mobjLookUpInfo
                objLookUpCode.Position = 0
                objLookUpCode.LabIndex = cboLab.SelectedIndex
                If objLookUpCode.ShowDialog(Me) = DialogResult.OK Then
                    ctlGrid.Item(intRow, 0) = CType(objLookUpCode, _Interface.ILookUp).Code
                    ctlGrid.Item(intRow, 1) = CType(objLookUpCode, _Interface.ILookUp).Description
                End If
                objLookUpCode.Dispose()
                ' When CheckUnique on column 0 reports a duplicate code, the row's description is
                ' blanked.
                If Not ctlGrid.CheckUnique(0) Then ctlGrid.Item(intRow, 1) = Nothing
        End Select
    End Sub
    ''' <summary>
    ''' A new row may be appended only once the current last row has a code, so there is never more
    ''' than one empty row at the end.
    ''' </summary>
    Private Sub ctlGrid_OkAppend(ByRef blnOkAppend As Boolean) Handles ctlGrid.OkAppend
        blnOkAppend = ValidRow(ctlGrid.RowCount - 1)
    End Sub
    Private Sub ctlGrid_OkDelete(ByRef blnOkDelete As Boolean, ByVal intRow As Integer) Handles ctlGrid.OkDelete
        blnOkDelete = True
    End Sub
    ''' <summary>
    ''' For example, a form named X gets the grid key "X2001".
    ''' </summary>
    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        strRegistryKey = Name & GridVersion
    End Sub
    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        ctlGrid.LoadData(mobjDataSet.RequisitionItems.Count)
    End Sub

#Region " IData "
    ''' <summary>
    ''' Assigning a PatientsDataSet only swaps the patient. Any other value, including Nothing, is
    ''' read through ReadExecute into a new mobjDataSet, which is then shown through the DataSet
    ''' setter and reflected in the tree.
    ''' </summary>
    Private Property IData_DataSet() As DataSet Implements _Interface.IData.DataSet
        Get
            Return mobjDataSet
        End Get
        Set(ByVal Value As DataSet)
            If TypeOf Value Is PatientsDataSet Then
                mobjPatientDataSet = Value
                DisplayPatient()
            Else
                mobjDataSet = CType(ReadExecute(False, _DataSet.Requisition, Value, _DataSet.Requisition, 19, "", ""), RequisitionDataSet)
                DataSet = Nothing
                RefreshTree(Me)
            End If
        End Set
    End Property
    Private Sub IData_Clear() Implements _Interface.IData.Clear

    End Sub
    ''' <summary>
    ''' Merges the form's state into objLoadDataSet, a copy of mobjDataSet. Existing patient, role
    ''' and item rows are flagged Deleted and then revived when they still match. New rows are added
    ''' for anything not yet present. blnChanges records whether anything worth saving exists. If
    ''' nothing is, all changes, including a freshly created requisition skeleton, are rejected.
    ''' </summary>
    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements _Interface.IData.LoadDataSet
        Dim objLoadDataSet As RequisitionDataSet = CType(objDataSet, RequisitionDataSet)
        Dim objLab As RequisitionDataSet.Lab
        Dim objRequisition As RequisitionDataSet.Requisition
        Dim objStatus As RequisitionDataSet.Status
        Dim blnChanges As Boolean
        Dim strPatientId As String
        Dim strProviderId As String
        Dim strRoleType As String
        Dim strSiteNo As String

        ' An existing record reuses its first requisition. A new one gets a requisition row with a
        ' fresh GUID number, a site from the machine's SiteNo, and empty lab and status rows for
        ' the later steps to fill.
        If objLoadDataSet.Requisitions.Count <> 0 Then
            objRequisition = objLoadDataSet.Requisitions(ColumnIndex.Code)
        Else
            objRequisition = objLoadDataSet.Requisitions.NewRequisition()
            objLoadDataSet.Requisitions.AddRequisition(objRequisition)
            Dim objRequisitionNo As RequisitionDataSet.RequisitionNo = objLoadDataSet.RequisitionNos.NewRequisitionNo()
            objRequisitionNo.SetParentRow(objRequisition)
            objLoadDataSet.RequisitionNos.AddRequisitionNo(objRequisitionNo)
            objRequisitionNo.Identifier = Guid.NewGuid.ToString()
            Dim objNewSite As RequisitionDataSet.Site = objLoadDataSet.Sites.NewSite()
            objNewSite.SetParentRow(objRequisitionNo)
            objLoadDataSet.Sites.AddSite(objNewSite)
            Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                objNewSite._NameSpace = objKey.GetValue("SiteNo")
            End Using
            objNewSite.Universe = "SITENO"
            objLab = objLoadDataSet.Labs.NewLab()
            objLab.SetParentRow(objRequisition)
            objLoadDataSet.Labs.AddLab(objLab)
            objStatus = objLoadDataSet.Statuses.NewStatus()
            objStatus.SetParentRow(objRequisition)
            objLoadDataSet.Statuses.AddStatus(objStatus)
            objStatus.CodeTable = "REQSTATUS"
        End If

        ' Non-blank notes alone count as a change. A new requisition with only a date and a lab is
        ' rejected at the end.
        blnChanges = Len(RTrim(tpeNotes.Data)) <> 0
        objRequisition.RequisitionDate = dtpDate.Value
        objRequisition.Notes = tpeNotes.Data
        For Each objLab In objLoadDataSet.Labs
            objLab.Code = cboLab.Text
            objLab.CodeTable = "LAB"
        Next

        ' Picks the selected patient's LocalGuid identifier and its site namespace. These are the
        ' keys used both to match existing patient rows and to build a new one.
        If Not mobjPatientDataSet Is Nothing Then
            Dim objRelation1, objRelation2, objRelation3 As DataRelation
            Dim objFindPatientID As PatientsDataSet.PatientID

            blnChanges = True
            objRelation1 = mobjPatientDataSet.Patients.ChildRelations(ColumnIndex.Code)
            objRelation2 = mobjPatientDataSet.PatientIDs.ChildRelations(ColumnIndex.Code)
            objRelation3 = mobjPatientDataSet.PatientIDs.ChildRelations(ColumnIndex.Description)
            For Each objFindPatient As PatientsDataSet.Patient In mobjPatientDataSet.Patients
                For Each objFindPatientID In objFindPatient.GetChildRows(objRelation1)
                    For Each objFindPatientIDType As PatientsDataSet.PatientIDType In objFindPatientID.GetChildRows(objRelation2)
                        If objFindPatientIDType.Code = "LocalGuid" Then
                            Dim objPatientIDSite As PatientsDataSet.PatientIDSite

                            strPatientId = objFindPatientID.Identifier
                            For Each objPatientIDSite In objFindPatientID.GetChildRows(objRelation3)
                                strSiteNo = objPatientIDSite._NameSpace
                            Next
                        End If
                    Next
                Next
            Next
        End If

        Dim blnComplete, blnFound As Boolean
        Dim objRelationPatient, objRelationPatientID As DataRelation
        Dim objPatient As RequisitionDataSet.Patient
        Dim objPatientID As RequisitionDataSet.PatientID
        Dim objPatientIDType As RequisitionDataSet.PatientIDType

        objRelationPatient = objLoadDataSet.Patients.ChildRelations(ColumnIndex.Code)
        objRelationPatientID = objLoadDataSet.PatientIDs.ChildRelations(ColumnIndex.Description)
        ' Any existing patient row counts as a change. Each row stays only if one of its LocalGuid
        ' IDs equals the selected patient's ID; the rest are flagged Deleted, so changing the
        ' patient replaces the old one.
        For Each objPatient In objLoadDataSet.Patients
            blnChanges = True
            blnComplete = False
            For Each objPatientID In objPatient.GetChildRows(objRelationPatient)
                For Each objPatientIDType In objPatientID.GetChildRows(objRelationPatientID)
                    If objPatientIDType.Code = "LocalGuid" And strPatientId = objPatientID.Identifier Then
                        blnComplete = True
                        Exit For
                    End If
                Next
                If blnComplete Then Exit For
            Next
            objPatient.Deleted = Not blnComplete
            blnFound = blnFound Or blnComplete
        Next
        ' No existing row matched, so the selected patient is copied in. The new rows are a
        ' patient, a LocalGuid ID with a GUID assignor and the site, and the last name row.
        If Not mobjPatientDataSet Is Nothing AndAlso Not blnFound Then
            Dim objPatientAssignor As RequisitionDataSet.PatientAssignor
            Dim objPatientName As RequisitionDataSet.PatientName
            Dim objPatientSite As RequisitionDataSet.PatientSite
            Dim objName As PatientsDataSet.Name

            objPatient = objLoadDataSet.Patients.NewPatient()
            objPatient.SetParentRow(objRequisition)
            objLoadDataSet.Patients.AddPatient(objPatient)
            For Each objFindPatient As PatientsDataSet.Patient In mobjPatientDataSet.Patients
                objPatient.BirthDate = objFindPatient.BirthDate
            Next
            objPatientID = objLoadDataSet.PatientIDs.NewPatientID()
            objPatientID.SetParentRow(objPatient)
            objLoadDataSet.PatientIDs.AddPatientID(objPatientID)
            objPatientID.Identifier = strPatientId
            objPatientAssignor = objLoadDataSet.PatientAssignors.NewPatientAssignor()
            objPatientAssignor.SetParentRow(objPatientID)
            objLoadDataSet.PatientAssignors.AddPatientAssignor(objPatientAssignor)
            objPatientAssignor.Universe = "GUID"
            objPatientIDType = objLoadDataSet.PatientIDTypes.NewPatientIDType()
            objPatientIDType.SetParentRow(objPatientID)
            objLoadDataSet.PatientIDTypes.AddPatientIDType(objPatientIDType)
            objPatientIDType.Code = "LocalGuid"
            objPatientIDType.CodeTable = "PATIENTIDTYPE"
            objPatientSite = objLoadDataSet.PatientSites.NewPatientSite()
            objPatientSite.SetParentRow(objPatientID)
            objLoadDataSet.PatientSites.AddPatientSite(objPatientSite)
            objPatientSite._NameSpace = strSiteNo
            objPatientSite.Universe = "SITENO"
            objPatientName = objLoadDataSet.PatientNames.NewPatientName()
            objPatientName.SetParentRow(objPatient)
            objLoadDataSet.PatientNames.AddPatientName(objPatientName)
            For Each objName In mobjPatientDataSet.Names
                objPatientName.LastName = objName.LastName
                objPatientName.FirstName = objName.FirstName
            Next
        End If

        Dim objRelationRole, objRelationRoleType As DataRelation
        Dim objRole As RequisitionDataSet.Role
        Dim objRoleID As RequisitionDataSet.RoleID
        Dim objRoleName As RequisitionDataSet.RoleName
        Dim objRoleSite As RequisitionDataSet.RoleSite
        Dim objRoleTypeDerived As RequisitionDataSet.RoleType
        Dim objProviderRoleID As ProviderDataSet.RoleID
        Dim objProviderRoleType As ProviderDataSet.RoleType

        ' Every role starts flagged Deleted. Only a role whose ID and role type both match the
        ' selected provider is revived below.
        For Each objRole In objLoadDataSet.Roles
            blnChanges = True
            objRole.Deleted = True
        Next
        ' When there are several ID or role type rows, the last one supplies the value to match.
        If Not mobjProviderDataSet Is Nothing Then
            For Each objProviderRoleID In mobjProviderDataSet.RoleIDs
                strProviderId = objProviderRoleID.Identifier
            Next
            For Each objProviderRoleType In mobjProviderDataSet.RoleTypes
                strRoleType = objProviderRoleType.Code
            Next
        End If
        objRelationRole = objLoadDataSet.Roles.ChildRelations(ColumnIndex.Code)
        objRelationRoleType = objLoadDataSet.Roles.ChildRelations(ColumnIndex.Description)
        blnComplete = False
        For Each objRole In objLoadDataSet.Roles
            For Each objRoleID In objRole.GetChildRows(objRelationRole)
                If strProviderId = objRoleID.Identifier Then
                    For Each objRoleTypeDerived In objRole.GetChildRows(objRelationRoleType)
                        If strRoleType = objRoleTypeDerived.Code Then
                            blnComplete = True
                            objRole.Deleted = False
                            Exit For
                        End If
                    Next
                    If blnComplete Then Exit For
                End If
            Next
        Next
        ' No existing role matched the selected provider, so a new role is added with its ID, role
        ' type, name and this machine's site.
        If Not mobjProviderDataSet Is Nothing AndAlso Not blnComplete Then
            Dim objName As ProviderDataSet.Name

            objRole = objLoadDataSet.Roles.NewRole()
            objRole.SetParentRow(objRequisition)
            objLoadDataSet.Roles.AddRole(objRole)
            objRoleID = objLoadDataSet.RoleIDs.NewRoleID()
            objRoleID.SetParentRow(objRole)
            objLoadDataSet.RoleIDs.AddRoleID(objRoleID)
            objRoleID.Identifier = strProviderId
            objRoleTypeDerived = objLoadDataSet.RoleTypes.NewRoleType()
            objRoleTypeDerived.SetParentRow(objRole)
            objLoadDataSet.RoleTypes.AddRoleType(objRoleTypeDerived)
            objRoleTypeDerived.Code = strRoleType
            objRoleTypeDerived.CodeTable = "ROLETYPE"

            objRoleName = objLoadDataSet.RoleNames.NewRoleName()
            objRoleName.SetParentRow(objRole)
            objLoadDataSet.RoleNames.AddRoleName(objRoleName)
            For Each objName In mobjProviderDataSet.Names
                objRoleName.LastName = objName.LastName
                objRoleName.FirstName = objName.FirstName
            Next

            objRoleSite = objLoadDataSet.RoleSites.NewRoleSite()
            objRoleSite.SetParentRow(objRole)
            objLoadDataSet.RoleSites.AddRoleSite(objRoleSite)
            Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                objRoleSite._NameSpace = objKey.GetValue("SiteNo")
            End Using
        End If

        ' All items start flagged Deleted, and intSequenceNo ends up holding the highest existing
        ' SequenceNo. If existing items are numbered 1, 2 and 5, the next new items get 6 and 7.
        Dim objRequisitionItem As RequisitionDataSet.RequisitionItem
        Dim intSequenceNo As Integer
        For Each objRequisitionItem In objLoadDataSet.RequisitionItems
            blnChanges = True
            objRequisitionItem.Deleted = True
            If intSequenceNo < objRequisitionItem.SequenceNo Then intSequenceNo = objRequisitionItem.SequenceNo
        Next
        ' Grid rows are stored with Data1 = 0, which is how ctlGrid_DataLoad tells them apart from
        ' check box tests.
        For i As Integer = 0 To ctlGrid.RowCount - 1
            If ValidRow(i) Then
                blnChanges = True
                LoadDataSetSub(intSequenceNo, CStr(ctlGrid.Item(i, 0)), objLoadDataSet, objRequisition, 0, CStr(ctlGrid.Item(i, 1)))
            End If
        Next
        For Each objControl As Control In pnlRequisition.Controls
            If TypeOf objControl Is CheckBox Then
                With CType(objControl, CheckBox)
                    If InStr(.Text, LabCodeDelimit) > 0 Then
                        blnChanges = True
                        ' The code is the text before the delimiter, so "ABC: Glucose" gives
                        ' "ABC", the description the text after it. Data1 is the box's number as
                        ' ctlGrid_DataLoad counts it back from the end of the panel's controls.
                        LoadDataSetSub(intSequenceNo, Mid(.Text, 1, InStr(.Text, LabCodeDelimit) - 1), objLoadDataSet, objRequisition, _
                            pnlRequisition.Controls.Count - pnlRequisition.Controls.GetChildIndex(objControl), Mid(.Text, InStr(.Text, LabCodeDelimit) + Len(LabCodeDelimit)))
                    End If
                End With
            End If
        Next

        ' The status code is written last. It does not set blnChanges, so a status change by
        ' itself is not kept when nothing else changed.
        For Each objStatus In objLoadDataSet.Statuses
            objStatus.Code = cboStatus.Text
        Next
        If Not blnChanges Then objLoadDataSet.RejectChanges()
    End Sub
    ''' <summary>
    ''' Revives the first item whose test code equals strCode, or else adds an item with the next
    ''' sequence number and an empty test. The test is then overwritten with the code, the
    ''' lab-specific code table, Data1 and the description. The same code given twice maps to one
    ''' item, and the later call's values win.
    ''' </summary>
    Private Sub LoadDataSetSub(ByRef intSequenceNo As Integer, ByVal strCode As String, ByVal objLoadDataSet As RequisitionDataSet, ByVal objRequisition As RequisitionDataSet.Requisition, _
            ByVal intData1 As Integer, ByVal strDescription As String)
        Dim objRelation As DataRelation = objLoadDataSet.RequisitionItems.ChildRelations(ColumnIndex.Code)
        Dim blnAddTest As Boolean = False
        Dim objRequisitionItem As RequisitionDataSet.RequisitionItem
        Dim objTest As RequisitionDataSet.Test

        For Each objRequisitionItem In objLoadDataSet.RequisitionItems
            For Each objTest In objRequisitionItem.GetChildRows(objRelation)
                blnAddTest = objTest.Code = strCode
                If blnAddTest Then Exit For
            Next
            If blnAddTest Then Exit For
        Next

        If blnAddTest Then
            objRequisitionItem.Deleted = False
        Else
            objRequisitionItem = objLoadDataSet.RequisitionItems.NewRequisitionItem()
            objRequisitionItem.SetParentRow(objRequisition)
            objLoadDataSet.RequisitionItems.AddRequisitionItem(objRequisitionItem)
            objRequisitionItem.Deleted = False
            intSequenceNo = intSequenceNo + 1
            objRequisitionItem.SequenceNo = intSequenceNo

            objTest = objLoadDataSet.Tests.NewTest()
            objTest.SetParentRow(objRequisitionItem)
            objLoadDataSet.Tests.AddTest(objTest)
        End If

        For Each objTest In objRequisitionItem.GetChildRows(objRelation)
            objTest.Code = strCode
            ' The code table carries the lab index; for example, lab index 2 gives "TEST2".
            objTest.CodeTable = "TEST" & cboLab.SelectedIndex
            objTest.Data1 = intData1
            objTest.Description = strDescription
        Next
    End Sub
#End Region

#Region " IDefault "
    ''' <summary>
    ''' Reports which control's value to store as a default, keyed by its Name, which is the same
    ''' name the DataSet setter reads back. With neither the date nor the lab focused, it returns a
    ''' hint listing the supported fields. Otherwise it returns Nothing.
    ''' </summary>
    Private Function IDefault_SetDefault(ByVal blnSet As Boolean, ByRef blnFromPatient As Boolean, ByRef strPath As String, ByRef strKey As String, ByRef objValue As Object) As String Implements _Interface.IDefault.SetDefault
        blnFromPatient = False
        If dtpDate.HasFocus Then
            strKey = dtpDate.Name
            objValue = dtpDate.Value
        ElseIf cboLab.Focused Then
            strKey = cboLab.Name
            objValue = cboLab.Text
        Else
            Return "(Date, or Lab)"
        End If
    End Function
#End Region

#Region " IPatient "
    Private ReadOnly Property IPatient_PatientsDataSet() As HeroClass.PatientsDataSet Implements _Interface.IPatient.PatientsDataSet
        Get
            Return mobjPatientDataSet
        End Get
    End Property
#End Region

#Region " IRecord "
    ''' <summary>
    ''' Works on a copy, so mobjDataSet stays as last read and Undo can redisplay it. The merged
    ''' copy is kept for Save and Delete.
    ''' </summary>
    Private Function IRecord_Compare() As Boolean Implements _Interface.IRecord.Compare
        mobjLoadDataSet = CType(mobjDataSet.Copy(), RequisitionDataSet)
        IData_LoadDataSet(mobjLoadDataSet)
        Return New DataProcess().Compare(mobjLoadDataSet)
    End Function
    Private Function IRecord_Delete() As Boolean Implements _Interface.IRecord.Delete
        ' Uses the copy built by the last IRecord_Compare.
        Return DeleteExecute(mobjLoadDataSet, Me)
    End Function
    ''' <summary>
    ''' Gives "LastName, first initial" once the record has a requisition number and a patient.
    ''' Otherwise it gives the "Requisition, New" placeholder.
    ''' </summary>
    Private Function IRecord_Description() As String Implements _Interface.IRecord.Description
        Dim strName As String

        If mobjDataSet.RequisitionNos.Count <> 0 And Not mobjPatientDataSet Is Nothing Then
            For Each objName As PatientsDataSet.Name In mobjPatientDataSet.Names
                strName = objName.LastName & ", " & Mid(objName.FirstName, 1, 1)
            Next
        End If
        If Len(strName) = 0 Then strName = "Requisition, New"
        Return strName
    End Function
    ''' <summary>
    ''' A report row with an Override value puts it into ModifyRead and reads with 19 and the form
    ''' text. Otherwise an AllData report puts the form name into ModifyRead, and the read uses 20.
    ''' Either way it works on a copy of mobjDataSet.
    ''' </summary>
    Private Function IRecord_FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements _Interface.IRecord.FetchData
        Dim objReadDataSet As RequisitionDataSet = CType(mobjDataSet.Copy(), RequisitionDataSet)
        Dim objTempDataSet As System.Data.DataSet

        If Not objDataRow Is Nothing AndAlso Len(CType(objDataRow, ReportsDataSet.Report).Override) <> 0 Then
            objTempDataSet = New RequisitionDataSet()
            objReadDataSet.Requisitions(ColumnIndex.Code).ModifyRead = CType(objDataRow, ReportsDataSet.Report).Override
            objTempDataSet = ReadExecute(Not objDataRow Is Nothing, _DataSet.Requisition, objReadDataSet, _DataSet.Requisition, 19, Text, "")
        Else
            If Not objDataRow Is Nothing AndAlso CType(objDataRow, ReportsDataSet.Report).AllData Then objReadDataSet.Requisitions(ColumnIndex.Code).ModifyRead = Name
            objTempDataSet = ReadExecute(Not objDataRow Is Nothing, _DataSet.Requisition, objReadDataSet, _DataSet.Requisition, 20, "", "")
        End If

        Return objTempDataSet
    End Function
    Private Function IRecord_OkCOpy() As Boolean Implements _Interface.IRecord.OkCOpy
        Return True
    End Function
    Private Function IRecord_OkDelete() As Boolean Implements _Interface.IRecord.OkDelete
        Return OkDeleteExecute(mobjDataSet)
    End Function
    ''' <summary>
    ''' A record without a requisition row has not been saved, so the report is refused with a
    ''' message. The result is True either way.
    ''' </summary>
    Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements _Interface.IRecord.Print
        If mobjDataSet.Requisitions.Count <> 0 Then
            PrintExecute(intPrintType, Name, Me, #1/1/1900#, #1/1/1900#, "", "", Nothing)
        Else
            MsgBox("New record.  Please save it before running a report.", MsgBoxStyle.Exclamation, Text)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Stamps the merged copy with the current user and, when one is set, the domain before
    ''' writing. On success, WriteExecute hands back the stored data in objDataSet, and that becomes
    ''' the new mobjDataSet. A failed write returns False.
    ''' </summary>
    Private Function IRecord_Save() As Boolean Implements _Interface.IRecord.Save
        Dim objDataSet As System.Data.DataSet
        Dim objRequisition As RequisitionDataSet.Requisition
        Dim objUser As RequisitionDataSet.User
        Dim objDomain As RequisitionDataSet.Domain

        If mobjLoadDataSet.Requisitions.Count <> 0 Then
            objRequisition = mobjLoadDataSet.Requisitions(ColumnIndex.Code)

            objUser = mobjLoadDataSet.Users.NewUser()
            objUser.SetParentRow(objRequisition)
            mobjLoadDataSet.Users.AddUser(objUser)
            objUser.Code = Proxy.User
            objUser.CodeTable = "USER"

            If Len(Proxy.Domain) <> 0 Then
                objDomain = mobjLoadDataSet.Domains.NewDomain()
                objDomain.SetParentRow(objRequisition)
                mobjLoadDataSet.Domains.AddDomain(objDomain)
                objDomain.Code = Proxy.Domain
                objDomain.CodeTable = "DOMAIN"
            End If
        End If

        objDataSet = mobjDataSet
        If WriteExecute(_DataSet.Requisition, mobjLoadDataSet, Me, Nothing, objDataSet, mblnOverRide, Nothing, 0, False, 0, Nothing, False) Then
            Notify(CloseBtn.Reload, objDataSet, mobjDataSet)
            mobjDataSet = CType(objDataSet, RequisitionDataSet)
            RefreshTree(Me)
            Return True
        End If
    End Function
    ''' <summary>
    ''' Only the dataset is replaced; the controls keep their values. The next compare therefore
    ''' builds a new requisition from what is on screen, with the status reset to the first entry.
    ''' </summary>
    Private Sub IRecord_Copy() Implements _Interface.IRecord.Copy
        cboStatus.SelectedIndex = 0
        mobjDataSet = New RequisitionDataSet()
        mobjDataSet.EnforceConstraints = False
        RefreshTree(Me)
    End Sub
    Private Sub IRecord_Refresh() Implements _Interface.IRecord.Refresh
        RefreshExecute(IData_DataSet, Me)
    End Sub
    ''' <summary>
    ''' Redisplays mobjDataSet, discarding any unsaved edits in the controls.
    ''' </summary>
    Private Sub IRecord_Undo() Implements _Interface.IRecord.Undo
        DataSet = Nothing
        RefreshTree(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Goes ahead only if ClosingForm does not ask to cancel. Assigning Nothing through IData
    ''' reloads the form through the ReadExecute path.
    ''' </summary>
    Private Sub mnuNewRequisition_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not ClosingForm(Me) Then
            IData_Clear()
            CType(Me, _Interface.IData).DataSet = Nothing
        End If
    End Sub
    Private Sub mnuNewTest_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        NewCode(mobjLookUpInfo, Nothing)
    End Sub
    Private Sub mnuOpenTest_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        OpenCode(mobjLookUpInfo)
    End Sub
    ''' <summary>
    ''' Opens the patient form on a copy, so edits there do not change this form's patient dataset.
    ''' </summary>
    Private Sub mnuPatient_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not mobjPatientDataSet Is Nothing Then LoadForm(New Patient(), CType(mobjPatientDataSet.Copy(), System.Data.DataSet))
    End Sub
End Class
