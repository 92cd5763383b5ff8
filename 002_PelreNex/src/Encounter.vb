' Edits a single encounter record: its date, notes, template, type, description, status, one
' linked patient, one provider role and any recorded audio. A record comes in through the IData
' DataSet setter, which reads it into mobjDataSet. The private DataSet setter then fills the
' controls and builds small PatientsDataSet and ProviderDataSet copies from the encounter's rows.
' Going out, Compare copies mobjDataSet into mobjLoadDataSet, and IData_LoadDataSet writes the
' controls, patient, role and audio into that copy, flagging stale rows Deleted instead of
' removing them. Save and Delete both work on mobjLoadDataSet, so Compare has to run before either
' of them. Audio lives in mobjWaves as one byte array per block and is shared by the record, play,
' rewind and delete handlers.
Option Strict Off
Option Explicit On

Imports HeroClass._Interface
Imports HeroClass

Public Class Encounter

    Inherits Form
    Implements IData, IPatient, IRecord

#Region " Variables "

    ''' <summary>
    ''' Override flag passed unchanged to Utility.WriteExecute in Save.
    ''' </summary>
    Dim mblnOverRide As Boolean
    ''' <summary>
    ''' The encounter as last read or written. Compare copies it, Save replaces it with the written
    ''' result, and the DataSet setter refills the form from it.
    ''' </summary>
    Dim mobjDataSet As HeroClass.EncounterDataSet
    ''' <summary>
    ''' Working copy built by Compare and filled from the form by IData_LoadDataSet. Save and Delete
    ''' both consume it.
    ''' </summary>
    Dim mobjLoadDataSet As HeroClass.EncounterDataSet
    ''' <summary>
    ''' The linked patient, in a PatientsDataSet shape. The DataSet setter rebuilds it from the
    ''' encounter rows; the FindPatient dialog or an IData assignment of a PatientsDataSet replaces
    ''' it. Nothing means no patient is linked.
    ''' </summary>
    Dim mobjPatientDataSet As HeroClass.PatientsDataSet
    ''' <summary>
    ''' The linked provider. The DataSet setter starts it from HeroApplication.Provider, DataSetSub
    ''' replaces it when the encounter carries a role, and the FindProvider dialog can replace it.
    ''' </summary>
    Dim mobjProviderDataSet As HeroClass.ProviderDataSet

    ''' <summary>
    ''' Lookup settings for the Type field against the ENCNTTYPE code table; created in
    ''' Encounter_Load.
    ''' </summary>
    Dim mobjTypeLookUpInfo As HeroControl.LookUpInfo
    ''' <summary>
    ''' Lookup settings for the Re (description) field against the ENCNTRE code table; created in
    ''' Encounter_Load.
    ''' </summary>
    Dim mobjReLookUpInfo As HeroControl.LookUpInfo

    ''' <summary>
    ''' Index into mobjWaves where the next fresh playback starts. Example: with 3 blocks stored,
    ''' starting a recording sets it to 3, so after the new blocks are appended, Play begins at the
    ''' new recording. When playback finishes, it drops back to 0.
    ''' </summary>
    Dim mintBlock As Integer
    ''' <summary>
    ''' Audio blocks as byte arrays, one per AudioItem row, in row order. Nothing when the encounter
    ''' has no audio.
    ''' </summary>
    Dim mobjWaves As ArrayList
    ''' <summary>
    ''' The recorder, set only between a successful start and the stop in AudioRecord.
    ''' </summary>
    Dim mobjWaveIn As HeroControl.WaveIn
    ''' <summary>
    ''' The player, declared WithEvents so its Done event reaches mobjWaveOut_Done. Nothing when
    ''' nothing is playing.
    ''' </summary>
    Dim WithEvents mobjWaveOut As HeroControl.WaveOut

    ''' <summary>
    ''' Gap in pixels left between the patient and provider labels and the right edge of the client
    ''' area.
    ''' </summary>
    Const InsetLabel As Integer = 6
    Const DefaultIndexStatus As Integer = 0

#End Region

#Region " Local Functions "

    ''' <summary>
    ''' Date currently shown in the date picker, exposed for other code.
    ''' </summary>
    Public ReadOnly Property EncounterDate() As Date
        Get
            Return dtpDate.Value
        End Get
    End Property

    ''' <summary>
    ''' Every caller here assigns Nothing. The setter refills the form, the patient copy, the
    ''' provider copy and the audio blocks from mobjDataSet, not from the value it is given.
    ''' </summary>
    Private WriteOnly Property DataSet() As System.Data.DataSet

        Set(ByVal Value As System.Data.DataSet)
            Dim objFindEncounter As HeroClass.EncounterDataSet.Encounter
            Dim objFindStatus As HeroClass.EncounterDataSet.Status
            Dim objFindPatient As HeroClass.EncounterDataSet.Patient
            Dim objFindPatientID As HeroClass.EncounterDataSet.PatientID
            Dim objFindPatientIDType As HeroClass.EncounterDataSet.PatientIDType
            Dim objFindPatientSite As HeroClass.EncounterDataSet.PatientSite
            Dim objPatientIDRelation As DataRelation
            Dim objPatientSiteRelation As DataRelation
            Dim objPatientNameRelation As DataRelation
            Dim objFindPatientName As HeroClass.EncounterDataSet.PatientName
            Dim objPatientNameRelation1 As DataRelation
            Dim objNewName As HeroClass.PatientsDataSet.Name
            Dim objNewPatient As HeroClass.PatientsDataSet.Patient
            Dim objNewPatientID As HeroClass.PatientsDataSet.PatientID
            Dim objNewPatientIDType As HeroClass.PatientsDataSet.PatientIDType
            Dim objNewPatientIDSite As HeroClass.PatientsDataSet.PatientIDSite
            Dim objNewHealthID As HeroClass.PatientsDataSet.PatientID
            Dim objNewHealthIDType As HeroClass.PatientsDataSet.PatientIDType
            Dim objFindAudioItem As HeroClass.EncounterDataSet.AudioItem

            ' Audio state is reset first, so a record with no audio leaves Play, Delete and Rewind
            ' disabled and the start block at 0.
            mintBlock = 0
            mobjWaves = Nothing
            btnRewind.Enabled = False
            ToolsEnable(False)

            'Zero the form
            dtpDate.Value = Today
            tpeNotes.Data = ""
            txtTemplate.Text = ""
            txtType.Text = ""
            txtDescription.Text = ""

            ' Each encounter row overwrites the fields, so the last row wins. With no rows, the
            ' blank values and today's date set above remain.
            For Each objFindEncounter In mobjDataSet.Encounters
                dtpDate.Value = objFindEncounter.EncounterDate
                tpeNotes.Data = objFindEncounter.Notes
                txtTemplate.Text = objFindEncounter.Template
                txtType.Text = objFindEncounter.Type
                txtDescription.Text = objFindEncounter.Description
            Next

            'Fill in the patient part
            mobjPatientDataSet = Nothing
            ' Builds a one-patient PatientsDataSet from the first encounter patient row.
            ' Constraints are off so rows can be added and linked before their required columns
            ' are filled.
            If mobjDataSet.Patients.Count <> 0 Then
                mobjPatientDataSet = New HeroClass.PatientsDataSet
                mobjPatientDataSet.EnforceConstraints = False

                objNewPatient = mobjPatientDataSet.Patients.NewPatient()
                mobjPatientDataSet.Patients.AddPatient(objNewPatient)

                objFindPatient = mobjDataSet.Patients.Item(0)
                objNewPatient.BirthDate = objFindPatient.BirthDate

                ' A LocalGuid ID row with a SITENO site row is always created. Its identifier and
                ' namespace are filled only if the source has a LocalGuid ID.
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

                ' Relations are picked by position in ChildRelations, so they depend on the order
                ' in the typed dataset's schema. Patients.ChildRelations(0) is the one used here
                ' to reach patient ID rows, and reordering the schema would silently pick the
                ' wrong ones.
                objPatientNameRelation1 = mobjDataSet.Patients.ChildRelations(0)
                objPatientIDRelation = mobjDataSet.PatientIDs.ChildRelations(1)
                objPatientSiteRelation = mobjDataSet.PatientIDs.ChildRelations(2)

                ' For each source ID, a LocalGuid type copies the identifier and site namespace
                ' into the prebuilt row, and a HealthNo type adds its own ID row. Example: sources
                ' LocalGuid "a1" and HealthNo "77" yield two PatientID rows, "a1" and "77".
                For Each objFindPatientID In objFindPatient.GetChildRows(objPatientNameRelation1)
                    For Each objFindPatientIDType In objFindPatientID.GetChildRows(objPatientIDRelation)
                        If objFindPatientIDType.Code = "LocalGuid" Then
                            objNewPatientID.Identifier = objFindPatientID.Identifier
                            For Each objFindPatientSite In objFindPatientID.GetChildRows(objPatientSiteRelation)
                                objNewPatientIDSite._NameSpace = objFindPatientSite._NameSpace
                            Next
                        End If
                        If objFindPatientIDType.Code = "HealthNo" Then
                            objNewHealthID = mobjPatientDataSet.PatientIDs.NewPatientID()
                            objNewHealthID.SetParentRow(objNewPatient)
                            mobjPatientDataSet.PatientIDs.AddPatientID(objNewHealthID)
                            objNewHealthIDType = mobjPatientDataSet.PatientIDTypes.NewPatientIDType()
                            objNewHealthIDType.SetParentRow(objNewHealthID)
                            mobjPatientDataSet.PatientIDTypes.AddPatientIDType(objNewHealthIDType)
                            objNewHealthIDType.Code = "HealthNo"
                            objNewHealthID.Identifier = objFindPatientID.Identifier
                        End If
                    Next
                Next

                ' One Name row holds the patient's name. When several name rows exist, the last
                ' one's first and last names win.
                objNewName = mobjPatientDataSet.Names.NewName()
                objNewName.SetParentRow(objNewPatient)
                mobjPatientDataSet.Names.AddName(objNewName)

                objPatientNameRelation = mobjDataSet.Patients.ChildRelations(1)
                For Each objFindPatientName In objFindPatient.GetChildRows(objPatientNameRelation)
                    objNewName.FirstName = objFindPatientName.FirstName
                    objNewName.LastName = objFindPatientName.LastName
                Next
            End If
            DisplayPatient()

            ' Starts from the application's current provider. The first encounter role, if any,
            ' replaces it just below.
            mobjProviderDataSet = HeroApplication.Provider

            'Set mobjProvider roles to current encounter roles

            If mobjDataSet.Roles.Count <> 0 Then
                ' Only the first role row is taken; any further roles are not shown.
                DataSetSub(mobjDataSet.Roles.Item(0))
            End If
            DisplayProvider(mobjProviderDataSet)

            ' Each AudioItem's Base64 text is decoded back to bytes. IData_LoadDataSet re-encodes
            ' them with ToBase64String, so blocks round-trip unchanged.
            If mobjDataSet.AudioItems.Count <> 0 Then
                mobjWaves = New ArrayList
                For Each objFindAudioItem In mobjDataSet.AudioItems
                    mobjWaves.Add(System.Convert.FromBase64String(objFindAudioItem.Base64Data))
                Next
                ToolsEnable(True)
            End If

            ' Index 0 is selected first so an encounter without a status row still shows the first
            ' list entry. Otherwise the last status row's code is placed in the combo text.
            cboStatus.SelectedIndex = 0
            For Each objFindStatus In mobjDataSet.Statuses
                cboStatus.Text = objFindStatus.Code
            Next

        End Set

    End Property

    ''' <summary>
    ''' Opens the application's key under HKEY_LOCAL_MACHINE read-only. Callers read the SiteNo
    ''' value from it and close it. OpenSubKey returns Nothing if the key is absent.
    ''' </summary>
    Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

#End Region

#Region " Controls "

    ''' <summary>
    ''' Buttons are identified by their position in tlbMain.Buttons, which has to match
    ''' ToolBarIndex, separators included. Adding or moving a button shifts every index after it.
    ''' </summary>
    Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick

        Select Case tlbMain.Buttons.IndexOf(e.Button)
            Case ToolBarIndex.NewEncounter
                mnuNewEncounter_Click(Me, Nothing)
            Case ToolBarIndex.Open
                mnuOpenType_Click(Me, Nothing)
            Case ToolBarIndex.Save
                HeroApplication.Save()
            Case ToolBarIndex.SaveAndClose
                HeroApplication.SaveAndClose()
            Case ToolBarIndex.Patient
                mnuPatient_Click(Me, Nothing)
            Case ToolBarIndex.Rewind
                AudioRewind()
            Case ToolBarIndex.Play
                AudioPlay()
            Case ToolBarIndex.Record
                AudioRecord()
            Case ToolBarIndex.Delete
                AudioDelete()
        End Select

    End Sub

    ''' <summary>
    ''' Only an OK result replaces the linked patient. Cancelling keeps the current one, and the
    ''' dialog is disposed either way.
    ''' </summary>
    Private Sub cmdPatient_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPatient.Click

        Dim objForm As New FindPatient

        If objForm.ShowDialog(Me) = DialogResult.OK Then
            mobjPatientDataSet = CType(objForm, HeroClass._Interface.IData).DataSet
            DisplayPatient()
        End If
        objForm.Dispose()

    End Sub

    ''' <summary>
    ''' The dialog starts from the current provider, so cancelling leaves it unchanged. On OK, the
    ''' chosen provider replaces it and the label is redrawn.
    ''' </summary>
    Private Sub cmdProvider_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdProvider.Click

        Dim objForm As New FindProvider

        objForm.ProviderOnly = True
        objForm.Wild = True
        objForm.Referred = True
        CType(objForm, HeroClass._Interface.IData).DataSet = mobjProviderDataSet

        If objForm.ShowDialog(Me) = DialogResult.OK Then
            mobjProviderDataSet = CType(objForm, HeroClass._Interface.IData).DataSet
            DisplayProvider(mobjProviderDataSet)
        End If
        objForm.Dispose()

    End Sub

    ''' <summary>
    ''' Double-clicking the patient label opens the full patient form, as F8 does.
    ''' </summary>
    Private Sub lblPatient_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lblPatient.DoubleClick

        mnuPatient_Click(Me, Nothing)

    End Sub

    ''' <summary>
    ''' Builds "Last, First - birthdate - health number" from mobjPatientDataSet. Example: Smith,
    ''' John with HealthNo 77 gives "Smith, John - &lt;birthdate&gt; - 77". With no patient linked,
    ''' the label is cleared.
    ''' </summary>
    Private Sub DisplayPatient()

        Dim strDisplay As String
        Dim objFindName As HeroClass.PatientsDataSet.Name
        Dim objFindPatient As HeroClass.PatientsDataSet.Patient
        Dim objFindPatientID As HeroClass.PatientsDataSet.PatientID
        Dim objFindPatientNo As HeroClass.PatientsDataSet.PatientIDType
        Dim objPatientNoRelation As DataRelation

        If Not mobjPatientDataSet Is Nothing Then
            For Each objFindName In mobjPatientDataSet.Names
                strDisplay = objFindName.LastName & ", " & objFindName.FirstName
            Next

            For Each objFindPatient In mobjPatientDataSet.Patients
                ' The birth date is appended only when it differs from the literal tested here.
                If objFindPatient.BirthDate <> #12/30/1899# Then strDisplay = strDisplay & " - " & objFindPatient.BirthDate
            Next

            ' PatientIDs.ChildRelations(0) leads from an ID row to its type rows, the same index
            ' IData_LoadDataSet uses. Only IDs typed HealthNo are appended; the LocalGuid is not
            ' shown.
            objPatientNoRelation = mobjPatientDataSet.PatientIDs.ChildRelations(0)
            For Each objFindPatientID In mobjPatientDataSet.PatientIDs

                For Each objFindPatientNo In objFindPatientID.GetChildRows(objPatientNoRelation)
                    If objFindPatientNo.Code = "HealthNo" Then strDisplay = strDisplay & " - " & objFindPatientID.Identifier
                Next
            Next

        End If
        lblPatient.Text = strDisplay

    End Sub

    ''' <summary>
    ''' Builds "Last, First - roleid" from the provider dataset, with one " - identifier" for every
    ''' RoleID row. Nothing clears the label.
    ''' </summary>
    Private Sub DisplayProvider(ByRef objDataSet As HeroClass.ProviderDataSet)

        Dim strDisplay As String
        Dim objFindName As HeroClass.ProviderDataSet.Name
        Dim objFindRoleID As HeroClass.ProviderDataSet.RoleID

        If Not objDataSet Is Nothing Then
            For Each objFindName In objDataSet.Names
                strDisplay = objFindName.LastName & ", " & objFindName.FirstName
            Next

            For Each objFindRoleID In objDataSet.RoleIDs
                strDisplay = strDisplay & " - " & objFindRoleID.Identifier
            Next

        End If
        lblProvider.Text = strDisplay

    End Sub

    ''' <summary>
    ''' Only Play and Delete follow audio availability. Rewind is switched separately, because it
    ''' needs a running player.
    ''' </summary>
    Public Sub ToolsEnable(ByVal blnEnable As Boolean)

        btnPlay.Enabled = blnEnable
        btnDelete.Enabled = blnEnable

    End Sub

    ''' <summary>
    ''' The template's description is preferred; its name is shown when the description is empty.
    ''' </summary>
    Private Sub tpeNotes_LookedUpTemplate(ByVal strName As String, ByVal strDescription As String) Handles tpeNotes.LookedUpTemplate

        txtTemplate.Text = IIf(Len(strDescription) = 0, strName, strDescription)

    End Sub

    ''' <summary>
    ''' Picks a Re code from ENCNTRE. On OK, the description is used, or the code when the
    ''' description is empty.
    ''' </summary>
    Private Sub txtDescription_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txtDescription.DoubleClick

        Dim objForm As HeroClass._Interface.ILookUp

        objForm = New LookUpCode
        DirectCast(objForm, LookUpCode).Wild = True
        objForm.LookUpInfo = mobjReLookUpInfo

        If DirectCast(objForm, LookUpCode).ShowDialog(Me) = DialogResult.OK Then
            If Len(objForm.Description) = 0 Then
                txtDescription.Text = objForm.Code
            Else
                txtDescription.Text = objForm.Description
            End If
        End If
        DirectCast(objForm, LookUpCode).Dispose()


    End Sub

    ''' <summary>
    ''' Picks an encounter type from ENCNTTYPE with the same rule: the description, or the code when
    ''' the description is empty.
    ''' </summary>
    Private Sub txtType_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txtType.DoubleClick

        Dim objForm As HeroClass._Interface.ILookUp

        objForm = New LookUpCode
        DirectCast(objForm, LookUpCode).Wild = True
        objForm.LookUpInfo = mobjTypeLookUpInfo

        If DirectCast(objForm, LookUpCode).ShowDialog(Me) = DialogResult.OK Then
            If Len(objForm.Description) = 0 Then
                txtType.Text = objForm.Code
            Else
                txtType.Text = objForm.Description
            End If
        End If
        DirectCast(objForm, LookUpCode).Dispose()

    End Sub

#End Region

#Region " Form "

    ''' <summary>
    ''' Lets the application drop this form from its bookkeeping once it has closed.
    ''' </summary>
    Private Sub Encounter_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed

        HeroApplication.CloseForm(Me)

    End Sub

    ''' <summary>
    ''' Whatever HeroApplication.ClosingForm returns becomes Cancel, so True keeps the form open.
    ''' mnuNewEncounter_Click uses the same call as its guard.
    ''' </summary>
    Private Sub Encounter_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        e.Cancel = HeroApplication.ClosingForm(Me)

    End Sub

    ''' <summary>
    ''' Sets up keyboard shortcuts, the New and Open drop-downs, and the two lookup definitions.
    ''' These lookups must exist before the Type or Re fields or menus are used.
    ''' </summary>
    Private Sub Encounter_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Dim objMenuItem As MenuItem

        'Load

        tpeNotes.OnEncounter = True

        ' The first six items carry the keyboard shortcuts for the form's commands and are hidden
        ' from the popup.
        ContextMenu = New ContextMenu
        ContextMenu.MenuItems.Add(New MenuItem(Nothing, New EventHandler(AddressOf mnuNewEncounter_Click), Shortcut.CtrlN))
        ContextMenu.MenuItems.Add(New MenuItem(Nothing, New EventHandler(AddressOf mnuPatient_Click), Shortcut.F8))
        ContextMenu.MenuItems.Add(New MenuItem(Nothing, New EventHandler(AddressOf mnuAudioRewind_Click), Shortcut.F10))
        ContextMenu.MenuItems.Add(New MenuItem(Nothing, New EventHandler(AddressOf mnuAudioPlay_Click), Shortcut.F11))
        ContextMenu.MenuItems.Add(New MenuItem(Nothing, New EventHandler(AddressOf mnuAudioRecord_Click), Shortcut.F12))
        ContextMenu.MenuItems.Add(New MenuItem(Nothing, New EventHandler(AddressOf mnuAudioDelete_Click), Shortcut.CtrlDel))
        For Each objMenuItem In ContextMenu.MenuItems
            objMenuItem.Visible = False
        Next

        ' Each drop-down item object is added to both the form's context menu and the button's
        ' drop-down menu.
        btnNew.DropDownMenu = New ContextMenu
        objMenuItem = New MenuItem("Encounter", New EventHandler(AddressOf mnuNewEncounter_Click), Shortcut.CtrlN)
        ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("-")
        ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("Type", New EventHandler(AddressOf mnuNewType_Click))
        ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("Re", New EventHandler(AddressOf mnuNewRe_Click))
        ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem)

        btnOpen.DropDownMenu = New ContextMenu
        objMenuItem = New MenuItem("Type", New EventHandler(AddressOf mnuOpenType_Click))
        ContextMenu.MenuItems.Add(objMenuItem)
        btnOpen.DropDownMenu.MenuItems.Add(objMenuItem)
        objMenuItem = New MenuItem("Re", New EventHandler(AddressOf mnuOpenRe_Click))
        ContextMenu.MenuItems.Add(objMenuItem)
        btnOpen.DropDownMenu.MenuItems.Add(objMenuItem)

        ' Wild lookups against the ENCNTTYPE and ENCNTRE tables. They are shared by the textbox
        ' double-clicks and the New and Open menu items.
        mobjTypeLookUpInfo = New HeroControl.LookUpInfo
        mobjTypeLookUpInfo.Name = "Type"
        mobjTypeLookUpInfo.Wild = True
        mobjTypeLookUpInfo.CodeTable = "ENCNTTYPE"

        mobjReLookUpInfo = New HeroControl.LookUpInfo
        mobjReLookUpInfo.Name = "Re"
        mobjReLookUpInfo.Wild = True
        mobjReLookUpInfo.CodeTable = "ENCNTRE"

    End Sub

    ''' <summary>
    ''' Stretches the labels to the right edge less InsetLabel and lets the notes editor fill the
    ''' space below its top. Example: a client width of 600 and a label left of 80 give a label
    ''' width of 514.
    ''' </summary>
    Private Sub Encounter_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize

        'Work out sizes

        lblPatient.Width = ClientSize.Width - lblPatient.Left - InsetLabel
        lblProvider.Width = lblPatient.Width

        tpeNotes.Width = ClientSize.Width
        tpeNotes.Height = ClientSize.Height - tpeNotes.Top

        'Are we resizeing on first display or is the MDI renderring

        If Not MdiParent Is Nothing Then
            HeroApplication.ResizeForm(Me)
        End If

    End Sub

#End Region

#Region " MyBase "

    ''' <summary>
    ''' Builds a one-provider ProviderDataSet from one encounter role, with a single RoleID,
    ''' RoleType and Name row. Roles.ChildRelations 0, 1 and 2 are taken as the ID, type and name
    ''' relations, and IData_LoadDataSet relies on the same order.
    ''' </summary>
    Private Sub DataSetSub(ByVal objFindRole As HeroClass.EncounterDataSet.Role)

        Dim objFindRoleID As HeroClass.EncounterDataSet.RoleID
        Dim objRoleIDRelations As DataRelation
        Dim objFindRoleName As HeroClass.EncounterDataSet.RoleName
        Dim objRoleNameRelations As DataRelation
        Dim objFindRoleType As HeroClass.EncounterDataSet.RoleType
        Dim objRoleTypeRelations As DataRelation
        Dim objNewProvider As HeroClass.ProviderDataSet.Provider
        Dim objNewRole As HeroClass.ProviderDataSet.Role
        Dim objNewRoleID As HeroClass.ProviderDataSet.RoleID
        Dim objNewRoleType As HeroClass.ProviderDataSet.RoleType
        Dim objNewName As HeroClass.ProviderDataSet.Name

        mobjProviderDataSet = New HeroClass.ProviderDataSet
        mobjProviderDataSet.EnforceConstraints = False

        objNewProvider = mobjProviderDataSet.Providers.NewProvider()
        mobjProviderDataSet.Providers.AddProvider(objNewProvider)

        objNewRole = mobjProviderDataSet.Roles.NewRole()
        objNewRole.SetParentRow(objNewProvider)
        mobjProviderDataSet.Roles.AddRole(objNewRole)
        objNewRoleID = mobjProviderDataSet.RoleIDs.NewRoleID()
        objNewRoleID.SetParentRow(objNewRole)
        mobjProviderDataSet.RoleIDs.AddRoleID(objNewRoleID)

        ' When several ID rows exist, the last one's identifier and sub-identifier win.
        objRoleIDRelations = mobjDataSet.Roles.ChildRelations(0)
        For Each objFindRoleID In objFindRole.GetChildRows(objRoleIDRelations)
            objNewRoleID.Identifier = objFindRoleID.Identifier
            objNewRoleID.SubIdentifier = objFindRoleID.SubIdentifier
        Next

        objNewRoleType = mobjProviderDataSet.RoleTypes.NewRoleType()
        objNewRoleType.SetParentRow(objNewRole)
        mobjProviderDataSet.RoleTypes.AddRoleType(objNewRoleType)
        objRoleTypeRelations = mobjDataSet.Roles.ChildRelations(1)
        For Each objFindRoleType In objFindRole.GetChildRows(objRoleTypeRelations)
            objNewRoleType.Code = objFindRoleType.Code
        Next

        objNewName = mobjProviderDataSet.Names.NewName()
        objNewName.SetParentRow(objNewProvider)
        mobjProviderDataSet.Names.AddName(objNewName)
        objRoleNameRelations = mobjDataSet.Roles.ChildRelations(2)
        ' Name fields are set to empty strings before copying, so a role without a name row still
        ' has defined values.
        objNewName.LastName = ""
        objNewName.FirstName = ""
        For Each objFindRoleName In objFindRole.GetChildRows(objRoleNameRelations)
            objNewName.LastName = objFindRoleName.LastName
            objNewName.FirstName = objFindRoleName.FirstName
        Next

    End Sub

    ''' <summary>
    ''' Get returns the encounter as last read. Set treats a PatientsDataSet as a new patient link
    ''' only. Any other dataset is used to read an encounter through Utility.ReadExecute, after
    ''' which the form and the tree are refreshed.
    ''' </summary>
    Private Property IData_DataSet() As System.Data.DataSet Implements _Interface.IData.DataSet

        Get
            Return mobjDataSet
        End Get

        Set(ByVal Value As System.Data.DataSet)

            If TypeOf Value Is HeroClass.PatientsDataSet Then
                mobjPatientDataSet = Value
                DisplayPatient()
            Else
                mobjDataSet = Utility.ReadExecute(False, _Interface.INotifyType.Encounter, Value, _Interface.INotifyType.Encounter, _Interface.INotifyType.Encounter, "", "")
                DataSet = Nothing
                HeroApplication.RefreshTree(Me)
            End If

        End Set
    End Property

    Private Sub IData_Clear() Implements _Interface.IData.Clear

    End Sub

    ''' <summary>
    ''' Writes the form's state into the given encounter dataset, normally the copy made by Compare.
    ''' blnChanged records whether there is anything to keep. blnPatient is reused as a match flag,
    ''' first for the patient, then for the role, then for each audio block.
    ''' </summary>
    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements _Interface.IData.LoadDataSet


        Dim blnChanged As Boolean
        Dim blnPatient As Boolean
        Dim blnMatched As Boolean
        Dim strPatientLookupGuid As String
        Dim objEditEncounter As HeroClass.EncounterDataSet = CType(objDataSet, HeroClass.EncounterDataSet)
        Dim objFindEncounter As HeroClass.EncounterDataSet.Encounter

        Dim objFindEncounterPatient As HeroClass.EncounterDataSet.Patient
        Dim objFindEncounterPatientID As HeroClass.EncounterDataSet.PatientID
        Dim objFindEncounterPatientIDType As HeroClass.EncounterDataSet.PatientIDType
        Dim objEncounterPatientIDRelations As DataRelation
        Dim objEncounterPatientIDTypeRelations As DataRelation

        Dim objFindEncounterRole As HeroClass.EncounterDataSet.Role
        Dim objFindEncounterRoleID As HeroClass.EncounterDataSet.RoleID
        Dim objFindEncounterRoleType As HeroClass.EncounterDataSet.RoleType
        Dim objEncounterRoleIDRelations As DataRelation
        Dim objEncounterRoleTypeRelations As DataRelation

        Dim objFindEncounterStatus As HeroClass.EncounterDataSet.Status

        Dim objFindEncounterNo As HeroClass.EncounterDataSet.EncounterNo

        Dim objFindEncounterSiteNumber As HeroClass.EncounterDataSet.Site

        Dim objFindPatient As HeroClass.PatientsDataSet.Patient
        Dim objFindPatientID As HeroClass.PatientsDataSet.PatientID
        Dim objPatientIDRelationship As DataRelation
        Dim objPatientIDTypeRelationship As DataRelation
        Dim objPatientSiteRelation As DataRelation
        Dim objFindPatientIDType As HeroClass.PatientsDataSet.PatientIDType
        Dim objFindPatientIDSite As HeroClass.PatientsDataSet.PatientIDSite
        Dim strSiteNo As String


        Dim objFindName As HeroClass.PatientsDataSet.Name
        Dim objFindPatientAssignor As HeroClass.EncounterDataSet.PatientAssignor

        Dim objFindPatientName As HeroClass.EncounterDataSet.PatientName
        Dim objFindPatientSite As HeroClass.EncounterDataSet.PatientSite


        Dim objFindRoleID As HeroClass.ProviderDataSet.RoleID
        Dim objFindRoleType As HeroClass.ProviderDataSet.RoleType
        Dim objFindRoleName As HeroClass.ProviderDataSet.Name

        Dim objFindEncounterRoleName As HeroClass.EncounterDataSet.RoleName
        Dim objFindEncounterRoleSite As HeroClass.EncounterDataSet.RoleSite
        Dim strFindRoleGuid As String
        Dim strFindRoleTypeId As String

        Dim objFindAudioItem As HeroClass.EncounterDataSet.AudioItem
        Dim intAudioItemNo As Integer
        Dim bytWave As Byte()

        ' Stop the wave file being played
        ' -------------------------------
        AudioRecord(True)

        ' Copy changes from the accepted dataset into the loaddataset
        ' -----------------------------------------------------------
        If objEditEncounter.Encounters.Count <> 0 Then
            ' An existing record edits its first encounter row.
            objFindEncounter = objEditEncounter.Encounters.Item(0)
        Else

            ' Fill in the encounter, if there is none
            ' ---------------------------------------
            objFindEncounter = objEditEncounter.Encounters.NewEncounter
            ' A new record gets an encounter row, an EncounterNo with a fresh GUID, a site from
            ' the registry SiteNo under SITENO, and an ENCNTSTATUS status row whose code is set
            ' from the combo later on.
            objEditEncounter.Encounters.AddEncounter(objFindEncounter)

            'Add the audit records

            objFindEncounterNo = objEditEncounter.EncounterNos.NewEncounterNo
            objFindEncounterNo.SetParentRow(objFindEncounter)
            objEditEncounter.EncounterNos.AddEncounterNo(objFindEncounterNo)

            ' Create a new guid for this encounter record.
            ' --------------------------------------------
            objFindEncounterNo.Identifier = Guid.NewGuid.ToString

            ' site number record 
            ' ------------------
            objFindEncounterSiteNumber = objEditEncounter.Sites.NewSite
            objFindEncounterSiteNumber.SetParentRow(objFindEncounterNo)
            objEditEncounter.Sites.AddSite(objFindEncounterSiteNumber)
            Dim objSiteKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
            objFindEncounterSiteNumber._NameSpace = objSiteKey.GetValue("SiteNo")
            objSiteKey.Close()
            objFindEncounterSiteNumber.Universe = "SITENO"

            'Add the default status.

            objFindEncounterStatus = objEditEncounter.Statuses.NewStatus
            objFindEncounterStatus.SetParentRow(objFindEncounter)
            objEditEncounter.Statuses.AddStatus(objFindEncounterStatus)
            objFindEncounterStatus.CodeTable = "ENCNTSTATUS"

        End If

        ' the encounter fields might be unchanged?
        ' ============================================
        blnChanged = dtpDate.Value <> Today
        blnChanged = blnChanged Or Len(RTrim(tpeNotes.Data)) <> 0
        blnChanged = blnChanged Or Len(RTrim(txtTemplate.Text)) <> 0
        blnChanged = blnChanged Or Len(RTrim(txtType.Text)) <> 0
        blnChanged = blnChanged Or Len(RTrim(txtDescription.Text)) <> 0

        ' The fields are written whether or not they changed. RejectChanges at the end undoes them
        ' when nothing counted as a change.
        objFindEncounter.EncounterDate = dtpDate.Value
        objFindEncounter.Notes = tpeNotes.Data
        objFindEncounter.Template = txtTemplate.Text
        objFindEncounter.Type = txtType.Text
        objFindEncounter.Description = txtDescription.Text

        ' grab the identifier for the local patient guid
        ' ==============================================
        If Not mobjPatientDataSet Is Nothing Then

            ' Any linked patient counts as a change.
            blnChanged = True

            ' find the relationships between the patients collection and the patientids
            ' collection (1:N) relationship and between patientids and the patientidtype
            ' (1:N) relationship
            ' -----------------------------------------------------------------------------
            objPatientIDRelationship = mobjPatientDataSet.Patients.ChildRelations(0)
            objPatientIDTypeRelationship = mobjPatientDataSet.PatientIDs.ChildRelations(0)
            objPatientSiteRelation = mobjPatientDataSet.PatientIDs.ChildRelations(1)

            For Each objFindPatient In mobjPatientDataSet.Patients
                For Each objFindPatientID In objFindPatient.GetChildRows(objPatientIDRelationship)
                    For Each objFindPatientIDType In objFindPatientID.GetChildRows(objPatientIDTypeRelationship)

                        ' if we find a match in our patientids records to the local patient guid
                        ' record then remember it and its site
                        ' ---------------------------------------------------------------------------------
                        If objFindPatientIDType.Code = "LocalGuid" Then
                            strPatientLookupGuid = objFindPatientID.Identifier
                            For Each objFindPatientIDSite In objFindPatientID.GetChildRows(objPatientSiteRelation)
                                strSiteNo = objFindPatientIDSite._NameSpace

                            Next
                        End If
                    Next
                Next
            Next


        End If

        '  now that we have the cross-reference patient guid from our patients dataset
        '  lets find the patient in the encounter dataset. we know
        '  about what to delete but have any guids or patient dataset been added/updated
        ' ===============================================================================

        objEncounterPatientIDRelations = objEditEncounter.Patients.ChildRelations(0)
        objEncounterPatientIDTypeRelations = objEditEncounter.PatientIDs.ChildRelations(1)

        ' Each encounter patient row is kept only if one of its LocalGuid IDs equals the linked
        ' patient's GUID. Other rows are flagged with the Deleted column, not removed. Example:
        ' switching from patient A to B flags A's row Deleted and adds B below.
        For Each objFindEncounterPatient In objEditEncounter.Patients

            'Find the same record

            blnChanged = True
            blnMatched = False
            For Each objFindEncounterPatientID In objFindEncounterPatient.GetChildRows(objEncounterPatientIDRelations)
                For Each objFindEncounterPatientIDType In objFindEncounterPatientID.GetChildRows(objEncounterPatientIDTypeRelations)

                    If objFindEncounterPatientIDType.Code = "LocalGuid" And _
                            strPatientLookupGuid = objFindEncounterPatientID.Identifier Then

                        ' we have a match.
                        ' ------------------------------------------------------------------
                        blnMatched = True
                        Exit For
                    End If
                Next
                If blnMatched Then Exit For
            Next
            objFindEncounterPatient.Deleted = Not blnMatched
            ' Remembers that an existing encounter patient already points at the linked patient,
            ' so no new link row is needed.
            If blnMatched Then blnPatient = True
        Next

        ' If we have a local patient dataset and do not have a pointer to the global
        ' dataset add one, Otherwise we check if it exists then we just set the pointer.
        ' -------------------------------------------------------------------------------
        If Not mobjPatientDataSet Is Nothing Then
            ' Adds a link to the patient: an ID holding the GUID with a GUID assignor, a LocalGuid
            ' type in PATIENTIDTYPE, a SITENO site, and a copy of the name, where the last name
            ' row wins.
            If Not blnPatient Then

                objFindEncounterPatient = objEditEncounter.Patients.NewPatient
                objFindEncounterPatient.SetParentRow(objFindEncounter)
                objEditEncounter.Patients.AddPatient(objFindEncounterPatient)
                objFindEncounterPatientID = objEditEncounter.PatientIDs.NewPatientID
                objFindEncounterPatientID.SetParentRow(objFindEncounterPatient)
                objEditEncounter.PatientIDs.AddPatientID(objFindEncounterPatientID)


                objFindEncounterPatientID.Identifier = strPatientLookupGuid
                objFindPatientAssignor = objEditEncounter.PatientAssignors.NewPatientAssignor
                objFindPatientAssignor.SetParentRow(objFindEncounterPatientID)
                objEditEncounter.PatientAssignors.AddPatientAssignor(objFindPatientAssignor)
                objFindPatientAssignor.Universe = "GUID"

                objFindEncounterPatientIDType = objEditEncounter.PatientIDTypes.NewPatientIDType
                objFindEncounterPatientIDType.SetParentRow(objFindEncounterPatientID)
                objEditEncounter.PatientIDTypes.AddPatientIDType(objFindEncounterPatientIDType)
                objFindEncounterPatientIDType.Code = "LocalGuid"
                objFindEncounterPatientIDType.CodeTable = "PATIENTIDTYPE"

                objFindPatientSite = objEditEncounter.PatientSites.NewPatientSite
                objFindPatientSite.SetParentRow(objFindEncounterPatientID)
                objEditEncounter.PatientSites.AddPatientSite(objFindPatientSite)
                objFindPatientSite._NameSpace = strSiteNo
                objFindPatientSite.Universe = "SITENO"


                'Get the cross reference name

                objFindPatientName = objEditEncounter.PatientNames.NewPatientName
                objFindPatientName.SetParentRow(objFindEncounterPatient)
                objEditEncounter.PatientNames.AddPatientName(objFindPatientName)

                For Each objFindName In mobjPatientDataSet.Names
                    objFindPatientName.LastName = objFindName.LastName
                    objFindPatientName.FirstName = objFindName.FirstName
                Next

            End If
        End If

        ' set the roles deleted
        ' =====================

        For Each objFindEncounterRole In objEditEncounter.Roles
            blnChanged = True

            objFindEncounterRole.Deleted = True
        Next

        ' the provider might not be loaded ie if clinic is in the hospital reporting
        ' to a doctor or the doctor is in his office recording his own encounters
        ' =========================================================================

        If Not mobjProviderDataSet Is Nothing Then

            ' Grab the identifier and code this fill will replace.
            ' ----------------------------------------------------

            For Each objFindRoleID In mobjProviderDataSet.RoleIDs
                strFindRoleGuid = objFindRoleID.Identifier
            Next
            For Each objFindRoleType In mobjProviderDataSet.RoleTypes
                strFindRoleTypeId = objFindRoleType.Code
            Next

        End If

        ' Set up the relations between the role collection and the roleid collection and
        ' also between the role collection and the roletype collection
        ' ==============================================================================

        objEncounterRoleIDRelations = objEditEncounter.Roles.ChildRelations(0)
        ' Role relations by position, as in DataSetSub: 0 leads to role IDs and 1 to role types.
        objEncounterRoleTypeRelations = objEditEncounter.Roles.ChildRelations(1)

        blnPatient = False

        ' first cycle thru the existing role records attempting to match the role guid 
        ' and role typeid
        ' ----------------------------------------------------------------------------

        For Each objFindEncounterRole In objEditEncounter.Roles
            For Each objFindEncounterRoleID In objFindEncounterRole.GetChildRows(objEncounterRoleIDRelations)
                If strFindRoleGuid = objFindEncounterRoleID.Identifier Then
                    For Each objFindEncounterRoleType In objFindEncounterRole.GetChildRows(objEncounterRoleTypeRelations)
                        If strFindRoleTypeId = objFindEncounterRoleType.Code Then
                            blnPatient = True
                            objFindEncounterRole.Deleted = False
                            Exit For
                        End If
                    Next
                    If blnPatient Then Exit For
                End If
            Next
        Next


        ' now if we either have no guid associated with the encounter roles or we
        ' have a different guid to the one associated with this encounter role
        ' ---------------------------------------------------------------------------------

        If Not mobjProviderDataSet Is Nothing Then
            ' Without a match, a new role is added with the provider's identifier, a ROLETYPE
            ' code, a copy of the name and a site namespace read from the registry SiteNo.
            If Not blnPatient Then
                objFindEncounterRole = objEditEncounter.Roles.NewRole
                objFindEncounterRole.SetParentRow(objFindEncounter)
                objEditEncounter.Roles.AddRole(objFindEncounterRole)

                objFindEncounterRoleID = objEditEncounter.RoleIDs.NewRoleID
                objFindEncounterRoleID.SetParentRow(objFindEncounterRole)
                objEditEncounter.RoleIDs.AddRoleID(objFindEncounterRoleID)
                objFindEncounterRoleID.Identifier = strFindRoleGuid

                objFindEncounterRoleType = objEditEncounter.RoleTypes.NewRoleType
                objFindEncounterRoleType.SetParentRow(objFindEncounterRole)
                objEditEncounter.RoleTypes.AddRoleType(objFindEncounterRoleType)
                objFindEncounterRoleType.Code = strFindRoleTypeId
                objFindEncounterRoleType.CodeTable = "ROLETYPE"

                'Get the cross reference name

                objFindEncounterRoleName = objEditEncounter.RoleNames.NewRoleName
                objFindEncounterRoleName.SetParentRow(objFindEncounterRole)
                objEditEncounter.RoleNames.AddRoleName(objFindEncounterRoleName)

                For Each objFindRoleName In mobjProviderDataSet.Names
                    objFindEncounterRoleName.LastName = objFindRoleName.LastName
                    objFindEncounterRoleName.FirstName = objFindRoleName.FirstName
                Next

                objFindEncounterRoleSite = objEditEncounter.RoleSites.NewRoleSite
                objFindEncounterRoleSite.SetParentRow(objFindEncounterRole)
                objEditEncounter.RoleSites.AddRoleSite(objFindEncounterRoleSite)
                Dim objRoleSiteKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                objFindEncounterRoleSite._NameSpace = objRoleSiteKey.GetValue("SiteNo")
                objRoleSiteKey.Close()


            End If
        End If

        ' delete audio
        ' ============

        For Each objFindAudioItem In objEditEncounter.AudioItems
            blnChanged = True
            objFindAudioItem.Deleted = True
        Next

        If Not mobjWaves Is Nothing Then

            ' Numbering continues from the first item's AudioItemNo, or 0. Example: items 0, 1 and
            ' 2 with four blocks now restore items 0 to 2 and add item 3. With two blocks, item 2
            ' stays Deleted.
            intAudioItemNo = 0
            If objEditEncounter.AudioItems.Count <> 0 Then
                intAudioItemNo = objEditEncounter.AudioItems.Item(0).AudioItemNo
            End If

            For Each bytWave In mobjWaves
                blnChanged = True

                ' Find an existing audio item with this number
                ' --------------------------------------------
                blnPatient = False

                ' Finds the item with the current number. If none matches, a new row is created
                ' and given that number.
                For Each objFindAudioItem In objEditEncounter.AudioItems
                    blnPatient = objFindAudioItem.AudioItemNo = intAudioItemNo
                    If blnPatient Then Exit For
                Next
                If blnPatient Then
                    objFindAudioItem.Deleted = False
                Else
                    objFindAudioItem = objEditEncounter.AudioItems.NewAudioItem
                    objFindAudioItem.SetParentRow(objFindEncounter)
                    objEditEncounter.AudioItems.AddAudioItem(objFindAudioItem)
                End If
                objFindAudioItem.AudioItemNo = intAudioItemNo
                objFindAudioItem.Base64Data = System.Convert.ToBase64String(bytWave)

                intAudioItemNo = intAudioItemNo + 1
            Next

        End If

        ' set the status

        For Each objFindEncounterStatus In objEditEncounter.Statuses
            objFindEncounterStatus.Code = cboStatus.Text
        Next

        ' return to normal
        ' ================

        If Not blnChanged Then objEditEncounter.RejectChanges()

    End Sub

    ''' <summary>
    ''' Lets other forms reach the linked patient.
    ''' </summary>
    Private ReadOnly Property IPatient_PatientsDataSet() As HeroClass.PatientsDataSet Implements _Interface.IPatient.PatientsDataSet
        Get
            Return mobjPatientDataSet
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds mobjLoadDataSet from a copy of mobjDataSet plus the form's state, then asks
    ''' DataProcess.Compare about it. As a side effect, this leaves the copy ready for Save and
    ''' Delete.
    ''' </summary>
    Private Function Compare() As Boolean Implements _Interface.IRecord.Compare

        mobjLoadDataSet = mobjDataSet.Copy
        IData_LoadDataSet(mobjLoadDataSet)

        Return New HeroClass.DataProcess().Compare(mobjLoadDataSet)

    End Function

    ''' <summary>
    ''' Uses mobjLoadDataSet, so it depends on a Compare having run first.
    ''' </summary>
    Private Function Delete() As Boolean Implements _Interface.IRecord.Delete

        Return Utility.DeleteExecute(mobjLoadDataSet, Me)

    End Function
    ''' <summary>
    ''' Returns "Last, F" for a record that has an EncounterNo and a linked patient, for example
    ''' Smith and John give "Smith, J". Otherwise it returns "Encounter, New".
    ''' </summary>
    Private Function Description() As String Implements _Interface.IRecord.Description

        Dim strDescription As String
        Dim objFindName As HeroClass.PatientsDataSet.Name

        If mobjDataSet.EncounterNos.Count <> 0 And Not mobjPatientDataSet Is Nothing Then
            For Each objFindName In mobjPatientDataSet.Names
                strDescription = objFindName.LastName & ", " & Mid(objFindName.FirstName, 1, 1)
            Next
        End If
        If Len(strDescription) = 0 Then strDescription = "Encounter, New"
        Description = strDescription

    End Function

    ''' <summary>
    ''' Reads the record again from a copy of mobjDataSet, with three cases keyed on the report row.
    ''' Override text goes into ModifyRead along with the form's title. AllData puts the form's Name
    ''' into ModifyRead and resets the grid. Anything else, including no row, only resets the grid.
    ''' </summary>
    Private Function FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements _Interface.IRecord.FetchData

        Dim objEditEncounter As HeroClass.EncounterDataSet

        objEditEncounter = mobjDataSet.Copy

        If Not objDataRow Is Nothing AndAlso Len(CType(objDataRow, HeroClass.ReportsDataSet.Report).Override) <> 0 Then
            FetchData = New HeroClass.EncounterDataSet
            ' ModifyRead is set on the first encounter row, so this branch needs the copy to hold
            ' an encounter.
            objEditEncounter.Encounters.Item(0).ModifyRead = CType(objDataRow, HeroClass.ReportsDataSet.Report).Override
            FetchData = Utility.ReadExecute(Not objDataRow Is Nothing, _Interface.INotifyType.Encounter, objEditEncounter, _Interface.INotifyType.Encounter, _Interface.INotifyType.Encounter, Me.Text, "")
        ElseIf Not objDataRow Is Nothing AndAlso CType(objDataRow, HeroClass.ReportsDataSet.Report).AllData Then
            objEditEncounter.Encounters.Item(0).ModifyRead = Me.Name
            FetchData = Utility.ReadExecute(Not objDataRow Is Nothing, _Interface.INotifyType.Encounter, objEditEncounter, _Interface.INotifyType.Encounter, CodeType.ResetGrid, "", "")
        Else
            FetchData = Utility.ReadExecute(Not objDataRow Is Nothing, _Interface.INotifyType.Encounter, objEditEncounter, _Interface.INotifyType.Encounter, CodeType.ResetGrid, "", "")
        End If

    End Function

    ''' <summary>
    ''' Copying is always allowed.
    ''' </summary>
    Private Function OkCopy() As Boolean Implements _Interface.IRecord.OkCOpy

        Return True

    End Function
    ''' <summary>
    ''' Whether deletion is allowed is decided from the encounter as last read.
    ''' </summary>
    Private Function OkDelete() As Boolean Implements _Interface.IRecord.OkDelete

        Return Utility.OkDeleteExecute(mobjDataSet)

    End Function

    ''' <summary>
    ''' Reports run only for a record that already has an encounter row. A new one gets a message
    ''' instead. Either way the function returns True.
    ''' </summary>
    Private Function Print(ByVal intPrintType As Integer) As Boolean Implements _Interface.IRecord.Print

        If mobjDataSet.Encounters.Count <> 0 Then
            Utility.PrintExecute(intPrintType, Name, Me, #12/30/1899#, #12/30/1899#, "", "", Nothing)
        Else
            MsgBox("New record.  Please save it before running a report.", MsgBoxStyle.Exclamation, Text)
        End If
        Print = True

    End Function

    ''' <summary>
    ''' Stamps the working copy with a USER row from HeroClass.Proxy.User, and a DOMAIN row when a
    ''' domain is set, then writes it. On success it notifies listeners, adopts the written dataset
    ''' and refreshes the tree. It returns False when the write fails.
    ''' </summary>
    Private Function Save() As Boolean Implements _Interface.IRecord.Save

        'Process

        Dim objEditDataSet As System.Data.DataSet
        Dim objFindEncounter As HeroClass.EncounterDataSet.Encounter
        Dim objNewUser As HeroClass.EncounterDataSet.User
        Dim objNewDomain As HeroClass.EncounterDataSet.Domain

        If mobjLoadDataSet.Encounters.Count <> 0 Then
            objFindEncounter = mobjLoadDataSet.Encounters.Item(0)
            objNewUser = mobjLoadDataSet.Users.NewUser
            objNewUser.SetParentRow(objFindEncounter)
            mobjLoadDataSet.Users.AddUser(objNewUser)
            objNewUser.Code = HeroClass.Proxy.User
            objNewUser.CodeTable = "USER"
            If Len(HeroClass.Proxy.Domain) <> 0 Then
                objNewDomain = mobjLoadDataSet.Domains.NewDomain
                objNewDomain.SetParentRow(objFindEncounter)
                mobjLoadDataSet.Domains.AddDomain(objNewDomain)
                objNewDomain.Code = HeroClass.Proxy.Domain
                objNewDomain.CodeTable = "DOMAIN"
            End If
        End If

        ' Starts as the current encounter. After a successful write, it becomes mobjDataSet.
        objEditDataSet = mobjDataSet
        If Utility.WriteExecute(_Interface.INotifyType.Encounter, mobjLoadDataSet, Me, Nothing, objEditDataSet, _
                                mblnOverRide, Nothing, 0, False, 0, Nothing, False) Then

            ' Both notifications run before mobjDataSet is replaced, so listeners receive the new
            ' and previous datasets under each notify key.
            HeroApplication.Notify(NotifyIndex.Encounter, objEditDataSet, mobjDataSet)
            HeroApplication.Notify(_Interface.INotifyType.Encounter, objEditDataSet, mobjDataSet)

            mobjDataSet = objEditDataSet
            HeroApplication.RefreshTree(Me)
            Save = True
        End If

    End Function

    ''' <summary>
    ''' Keeps what is on screen but swaps in an empty encounter dataset. The next Compare then finds
    ''' no encounter row and builds a new one with a fresh GUID.
    ''' </summary>
    Private Sub Copy() Implements _Interface.IRecord.Copy
        cboStatus.SelectedIndex = 0
        mobjDataSet = New HeroClass.EncounterDataSet
        mobjDataSet.EnforceConstraints = False
        HeroApplication.RefreshTree(Me)
    End Sub

    ''' <summary>
    ''' Re-reads the record through Utility.RefreshExecute, starting from the encounter as last
    ''' read.
    ''' </summary>
    Private Sub IRecord_Refresh() Implements _Interface.IRecord.Refresh
        Utility.RefreshExecute(IData_DataSet, Me)
    End Sub
    ''' <summary>
    ''' Discards unsaved edits in the controls by reloading everything from mobjDataSet. The patient
    ''' and provider revert as well.
    ''' </summary>
    Private Sub UnDo() Implements _Interface.IRecord.Undo
        DataSet = Nothing
        HeroApplication.RefreshTree(Me)
    End Sub
#End Region

#Region " User Defined "

    ''' <summary>
    ''' Stops when HeroApplication.ClosingForm returns True. Otherwise it calls IData_Clear and
    ''' refills the controls through the DataSet setter.
    ''' </summary>
    Private Sub mnuNewEncounter_Click(ByVal sender As Object, ByVal e As EventArgs)

        If HeroApplication.ClosingForm(Me) Then Exit Sub

        IData_Clear()
        DataSet = Nothing

    End Sub

    ''' <summary>
    ''' Opens the code editor to add a new ENCNTTYPE entry.
    ''' </summary>
    Private Sub mnuNewType_Click(ByVal sender As Object, ByVal e As EventArgs)

        HeroApplication.NewCode(mobjTypeLookUpInfo, Nothing)

    End Sub

    ''' <summary>
    ''' Opens the code editor to add a new ENCNTRE entry.
    ''' </summary>
    Private Sub mnuNewRe_Click(ByVal sender As Object, ByVal e As EventArgs)

        HeroApplication.NewCode(mobjReLookUpInfo, Nothing)

    End Sub

    ''' <summary>
    ''' Opens the ENCNTTYPE code list.
    ''' </summary>
    Private Sub mnuOpenType_Click(ByVal sender As Object, ByVal e As EventArgs)

        HeroApplication.OpenCode(mobjTypeLookUpInfo)

    End Sub

    ''' <summary>
    ''' Opens the ENCNTRE code list.
    ''' </summary>
    Private Sub mnuOpenRe_Click(ByVal sender As Object, ByVal e As EventArgs)

        HeroApplication.OpenCode(mobjReLookUpInfo)

    End Sub

#Region " Patient "

    ''' <summary>
    ''' Opens the patient form on a copy, so edits there do not touch this form's patient dataset.
    ''' Nothing happens when no patient is linked.
    ''' </summary>
    Private Sub mnuPatient_Click(ByVal sender As Object, ByVal e As EventArgs)

        'Display

        If Not mobjPatientDataSet Is Nothing Then HeroApplication.LoadForm(New Patient, mobjPatientDataSet.Copy)

    End Sub

#End Region

#Region " Tools "

    ''' <summary>
    ''' The F10 shortcut follows the toolbar button, rewinding only while Rewind is enabled.
    ''' </summary>
    Private Sub mnuAudioRewind_Click(ByVal sender As Object, ByVal e As EventArgs)

        'Display

        If btnRewind.Enabled Then AudioRewind()

    End Sub

    ''' <summary>
    ''' Flips Pushed as a button click would, because AudioPlay reads Pushed to decide between
    ''' pausing and resuming.
    ''' </summary>
    Private Sub mnuAudioPlay_Click(ByVal sender As Object, ByVal e As EventArgs)

        'Display

        If btnPlay.Enabled Then
            btnPlay.Pushed = Not btnPlay.Pushed
            AudioPlay()
        End If

    End Sub

    ''' <summary>
    ''' Flips Pushed before calling AudioRecord, which reads it to decide between starting and
    ''' stopping.
    ''' </summary>
    Private Sub mnuAudioRecord_Click(ByVal sender As Object, ByVal e As EventArgs)

        'Display
        If btnRecord.Enabled Then
            btnRecord.Pushed = Not btnRecord.Pushed
            AudioRecord()
        End If

    End Sub

    Private Sub mnuAudioDelete_Click(ByVal sender As Object, ByVal e As EventArgs)

        'Display

        AudioDelete()

    End Sub

    ''' <summary>
    ''' When playback ends, the player is released and the next play starts again from the first
    ''' block.
    ''' </summary>
    Private Sub mobjWaveOut_Done() Handles mobjWaveOut.Done

        'Project

        AudioDone()
        mintBlock = 0

    End Sub

    ''' <summary>
    ''' Releases the player if there is one. Rewind is disabled and Play shown released, so the next
    ''' Play creates a new player.
    ''' </summary>
    Private Sub AudioDone()

        'Project

        If Not mobjWaveOut Is Nothing Then
            mobjWaveOut.Dispose()
            mobjWaveOut = Nothing
        End If
        btnRewind.Enabled = False
        btnPlay.Pushed = False

    End Sub

    ''' <summary>
    ''' Restarts playback one block before the player's current block. Example: at block 5 it plays
    ''' from 4, and at block 0 it stays at 0. It relies on an active player, which is the only time
    ''' Rewind is enabled.
    ''' </summary>
    Private Sub AudioRewind()

        'Project

        ' take care in the first block across the recording

        Dim blockPtr As Integer

        blockPtr = mobjWaveOut.Block

        mobjWaveOut.Dispose()
        mobjWaveOut = New HeroControl.WaveOut
        mobjWaveOut.Play(mobjWaves, CInt(IIf(blockPtr <> 0, blockPtr - 1, 0)), 1)
        btnPlay.Pushed = True

    End Sub

    ''' <summary>
    ''' With no player, one is created and started at mintBlock. No device, or Play returning True,
    ''' is treated as failure: the player is torn down and Play disabled. With a player running,
    ''' Pushed chooses resume or pause.
    ''' </summary>
    Private Sub AudioPlay()

        'Project

        If mobjWaveOut Is Nothing Then
            mobjWaveOut = New HeroControl.WaveOut
            If mobjWaveOut.NumDevices < 1 OrElse mobjWaveOut.Play(mobjWaves, mintBlock, 1) Then
                mobjWaveOut_Done()
                btnPlay.Enabled = False
            Else
                btnRewind.Enabled = True
                ToolsEnable(True)
            End If
        ElseIf btnPlay.Pushed Then
            mobjWaveOut.Unpause()
        Else
            mobjWaveOut.Pause()
        End If

    End Sub

    ''' <summary>
    ''' Stops playback and then either starts or stops recording, depending on Pushed. blnForceStop
    ''' stops without starting, as IData_LoadDataSet needs. Preload or Start returning True counts
    ''' as failure and disables Record.
    ''' </summary>
    Private Sub AudioRecord(Optional ByVal blnForceStop As Boolean = False)

        'Project

        AudioDone()
        ' A normal toggle points playback at the current end of the block list. Example: 3 blocks
        ' set mintBlock to 3. A forced stop, or no audio, resets it to 0.
        If Not mobjWaves Is Nothing And Not blnForceStop Then
            mintBlock = mobjWaves.Count
        Else
            mintBlock = 0
        End If

        If btnRecord.Pushed And blnForceStop = False Then
            mobjWaveIn = New HeroControl.WaveIn
            If mobjWaveIn.NumDevices < 1 OrElse mobjWaveIn.Preload() OrElse mobjWaveIn.Start() Then
                mobjWaveIn.Dispose()
                mobjWaveIn = Nothing
                btnRecord.Pushed = False
                btnRecord.Enabled = False
            Else
                ToolsEnable(False)
            End If
        ElseIf Not mobjWaveIn Is Nothing And (btnRecord.Pushed = False Or blnForceStop = True) Then
            btnRecord.Pushed = False
            mobjWaveIn.StopRecord()

            ' The current block list is handed to WaveIn.Save, and the list it returns becomes
            ' mobjWaves. Play and Delete are enabled only if audio is then present.
            mobjWaves = mobjWaveIn.Save(mobjWaves, 1)
            mobjWaveIn.Dispose()
            mobjWaveIn = Nothing
            ToolsEnable(Not mobjWaves Is Nothing)
        End If

    End Sub

    ''' <summary>
    ''' After confirmation, playback stops and all blocks are dropped. The next IData_LoadDataSet
    ''' then leaves every stored audio item flagged Deleted.
    ''' </summary>
    Private Sub AudioDelete()

        'Project

        If vbYes = MsgBox("Delete recording.  Are you sure?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, Text) Then
            mobjWaveOut_Done()
            mobjWaves = Nothing
            ToolsEnable(False)
        End If
    End Sub

#End Region

#End Region

#Region " Constants "

    ''' <summary>
    ''' Values follow the toolbar's button order, separators included. NewEncounter is 0 and Delete
    ''' is 11.
    ''' </summary>
    Private Enum ToolBarIndex

        NewEncounter 'New Type Re
        Open
        Separator0
        Save
        SaveAndClose
        Separator1
        Patient
        Separator2
        Rewind
        Play
        Record
        [Delete]

    End Enum

#End Region


End Class
