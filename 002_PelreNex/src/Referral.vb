' Edits one referral record in a Windows Forms window. The private DataSet setter copies the
' ReferralDataSet held in mobjDataSet into the controls and into working patient, provider,
' referred-provider and template data sets. IData_LoadDataSet writes the controls and those
' working sets back into a copy of the record. IRecord_Compare builds that copy in
' mobjLoadDataSet, and Save and Delete then act on the same copy, so Compare must run before them.
' Per-user defaults come from a registry key, the referred provider can be filled in
' asynchronously from the patient's defaults, and recorded audio is kept as a list of byte-array
' blocks that is stored as base64 audio items.
Imports System.Xml
Imports Microsoft.Win32

''' <summary>
''' The form serves the application shell through the IData, IDefault, IPatient, IRecord and
''' IPrinted interfaces; all of their members are implemented privately, so outside code reaches
''' them only through an interface cast.
''' </summary>
Public Class Referral
	Inherits System.Windows.Forms.Form
	Implements HeroClass._Interface.IData
	Implements HeroClass._Interface.IDefault
	Implements HeroClass._Interface.IPatient
	Implements HeroClass._Interface.IRecord
	Implements HeroClass._Interface.IPrinted
    ''' <summary>
    ''' Each value is a zero-based position in tlbMain.Buttons, and the separators take up positions
    ''' too, so this order must match the toolbar's button order exactly or clicks will go to the
    ''' wrong handler.
    ''' </summary>
    Private Enum ToolBarIndex
        NewReferral
        Separator0
        Save
        SaveAndClose
        Separator1
        Patient
        Separator2
        Rewind
        Play
        Record
        Delete
    End Enum
    ''' <summary>
    ''' Passed to Utility.WriteExecute on every save and not changed anywhere in this class.
    ''' </summary>
    Private mblnOverRide As Boolean
    ''' <summary>
    ''' The record as last read or saved; the DataSet setter displays it, and IRecord_Compare copies
    ''' it before the form's values are merged in.
    ''' </summary>
    Private mobjDataSet As HeroClass.ReferralDataSet
    ''' <summary>
    ''' Working copy built by IRecord_Compare from mobjDataSet plus the form's current values;
    ''' IRecord_Save and IRecord_Delete both operate on it.
    ''' </summary>
    Private mobjLoadDataSet As HeroClass.ReferralDataSet
    ''' <summary>
    ''' Patient chosen for the referral, rebuilt from the referral's first patient row or taken from
    ''' FindPatient or IData; Nothing means no patient is set.
    ''' </summary>
    Private mobjPatientDataSet As HeroClass.PatientsDataSet
    ''' <summary>
    ''' The referring provider. It defaults to HeroApplication.Provider, and DataSetSub replaces it
    ''' with any stored role whose type code is not "REF".
    ''' </summary>
    Private mobjProviderDataSet As HeroClass.ProviderDataSet
    ''' <summary>
    ''' The provider being referred to, stored as a role with type code "REF"; Nothing means none
    ''' has been chosen.
    ''' </summary>
    Private mobjReferredDataSet As HeroClass.ProviderDataSet
    ''' <summary>
    ''' Result of the asynchronous default-patient read; objProxyInvoke turns its RoleNames into the
    ''' referred provider.
    ''' </summary>
    Private mobjDefaultPatientDataSet As HeroClass.DefaultPatientDataSet
    ''' <summary>
    ''' Selected template; DisplayTemplate shows its last row, and LoadDataSet copies its code and
    ''' context into the referral.
    ''' </summary>
    Private mobjTemplateDataSet As HeroClass.TemplateDataSet
    ''' <summary>
    ''' Block index where playback starts: 0 after playback finishes, or the wave count when
    ''' recording starts so that playback begins after the existing blocks.
    ''' </summary>
    Private mintBlock As Integer
    ''' <summary>
    ''' Recorded audio as a list of byte arrays, one per stored audio item; Nothing means there is
    ''' no recording.
    ''' </summary>
    Private mobjWaves As ArrayList
    Private mobjWaveIn As HeroControl.WaveIn
    Private WithEvents mobjWaveOut As HeroControl.WaveOut
    ''' <summary>
    ''' Right-hand margin, in pixels, kept between the patient, provider and referred labels and the
    ''' client edge on resize.
    ''' </summary>
    Private Const InsetLabel As Integer = 6
    ''' <summary>
    ''' Status combo index that is selected before any stored status code overrides the text.
    ''' </summary>
    Private Const DefaultIndexStatus As Integer = 0
    ''' <summary>
    ''' Opens, creating it if needed, a per-user key whose path ends with the current user and the
    ''' form name, so each user keeps separate defaults for each form. Every access returns a new
    ''' key that the caller must close.
    ''' </summary>
    Private ReadOnly Property RegistryKeyDefault() As RegistryKey
        Get
            Return Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\Default\" & HeroClass.Proxy.User & "\" & Me.Name)
        End Get
    End Property
    ''' <summary>
    ''' Opens the machine-wide settings key read-only; the code reads its "SiteNo" value to stamp
    ''' site namespaces on new role and referral rows.
    ''' </summary>
    Private ReadOnly Property RegistryKeyLocalMachine() As RegistryKey
        Get
            Return Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property
    ''' <summary>
    ''' The clicked button's position is mapped through ToolBarIndex. Play and Record are toggle
    ''' buttons, so their Pushed state has already changed before AudioPlay and AudioRecord read it.
    ''' </summary>
    Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
        Select Case tlbMain.Buttons.IndexOf(e.Button)
            Case ToolBarIndex.NewReferral
                mnuNewReferral_Click(Me, Nothing)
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
    ''' Runs only when the per-user flag named cmdReferred.Name &amp; "FromPatient" is true. It
    ''' sends a copy of the patient data set as a Read request that returns a DefaultPatientDataSet.
    ''' The call is asynchronous, and ProxyCallback finishes the work.
    ''' </summary>
    Private Sub DefaultFromPatient()
        Dim objKeyDefault As RegistryKey = RegistryKeyDefault
        If CBool(objKeyDefault.GetValue(cmdReferred.Name & "FromPatient")) Then
            Dim objHeroMessage As New HeroClass.HeroMessage
            ' The proxy receives a copy, so the request never shares rows with the form's live
            ' patient data set.
            objHeroMessage.Data = New XmlDataDocument(mobjPatientDataSet.Copy)
            objHeroMessage.InDataSet = HeroClass.HeroMessage.DataSetName.PatientDataSet
            objHeroMessage.RetDataSet = HeroClass.HeroMessage.DataSetName.DefaultPatientDataSet
            objHeroMessage.Operation = HeroClass.HeroMessage.OperationTypes.Read
            Dim objProxy As New HeroClass.Proxy
            ' The proxy object itself is passed as the async state, so the callback can call
            ' EndExecute on the same instance.
            objProxy.BeginExecute(objHeroMessage, New AsyncCallback(AddressOf ProxyCallback), objProxy)
        End If
        ' The flag is checked again in objProxyInvoke, because the setting may change while the
        ' request is in flight.
        objKeyDefault.Close()
    End Sub
    ''' <summary>
    ''' Lets through only the digits 0 to 9 and backspace (ChrW(8)); every other key is marked
    ''' handled and discarded. Pasted text is not filtered, which is why save prefixes the text with
    ''' "0" before CInt.
    ''' </summary>
    Private Sub txtDuration_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDuration.KeyPress
        e.Handled = (e.KeyChar <> ChrW(8)) And ((e.KeyChar < "0") Or (e.KeyChar > "9"))
    End Sub
    ''' <summary>
    ''' Redisplays from mobjTemplateDataSet on every text change, so anything else put in the box is
    ''' overwritten with the selected template's text.
    ''' </summary>
    Private Sub txtTemplate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTemplate.TextChanged
        DisplayTemplate()
    End Sub
    ''' <summary>
    ''' Opens the template finder seeded with a single template row whose Context is this form's
    ''' name. The search is therefore limited to this form's templates. Only an OK result replaces
    ''' the current selection.
    ''' </summary>
    Private Sub txtTemplate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTemplate.DoubleClick
        Dim objFindTemplate As New PelreNex.FindTemplate
        objFindTemplate.Wild = True
        objFindTemplate.OnContext = True
        Dim objTemplateDataSet As New HeroClass.TemplateDataSet
        ' Constraints are off so that a partially filled template row can be added as search
        ' criteria.
        objTemplateDataSet.EnforceConstraints = False
        Dim objTemplate As HeroClass.TemplateDataSet.Template = objTemplateDataSet.Templates.NewTemplate
        objTemplateDataSet.Templates.AddTemplate(objTemplate)
        objTemplate.Context = Me.Name
        CType(objFindTemplate, HeroClass._Interface.IData).DataSet = objTemplateDataSet
        If objFindTemplate.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            mobjTemplateDataSet = CType(CType(objFindTemplate, HeroClass._Interface.IData).DataSet, HeroClass.TemplateDataSet)
            DisplayTemplate()
        End If
        objFindTemplate.Dispose()
    End Sub
    ''' <summary>
    ''' Delete does not raise KeyPress, so the finder is opened from KeyDown for that key.
    ''' </summary>
    Private Sub txtTemplate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTemplate.KeyDown
        If e.KeyCode = Keys.Delete Then txtTemplate_DoubleClick(sender, Nothing)
    End Sub
    ''' <summary>
    ''' Any typed character opens the finder instead of editing the text, so the box only changes
    ''' through a template selection.
    ''' </summary>
    Private Sub txtTemplate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTemplate.KeyPress
        txtTemplate_DoubleClick(sender, Nothing)
        e.Handled = True
    End Sub
    ''' <summary>
    ''' The patient data set returned by the finder replaces the current one. DisplayPatient may
    ''' then start the asynchronous referred-provider default.
    ''' </summary>
    Private Sub cmdPatient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPatient.Click
        Dim objFindPatient As New FindPatient
        If objFindPatient.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            mobjPatientDataSet = CType(CType(objFindPatient, HeroClass._Interface.IData).DataSet, HeroClass.PatientsDataSet)
            DisplayPatient()
        End If
        objFindPatient.Dispose()
    End Sub
    ''' <summary>
    ''' Passes the field ByRef, so ProviderSub writes the chosen provider straight into
    ''' mobjProviderDataSet.
    ''' </summary>
    Private Sub cmdProvider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProvider.Click
        ProviderSub(mobjProviderDataSet, False)
    End Sub
    ''' <summary>
    ''' ByRef as well, with the referred flag set, so the choice lands in mobjReferredDataSet and
    ''' lblReferred.
    ''' </summary>
    Private Sub cmdReferred_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReferred.Click
        ProviderSub(mobjReferredDataSet, True)
    End Sub
    ''' <summary>
    ''' Opens a Task form, then hands it the patient data set and, if one exists, the referred
    ''' provider's data set, each through the IData setter.
    ''' </summary>
    Private Sub cmdTask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTask.Click
        Dim objTask As New Task
        HeroApplication.LoadForm(objTask, Nothing)
        If Not mobjPatientDataSet Is Nothing Then CType(objTask, HeroClass._Interface.IData).DataSet = mobjPatientDataSet
        If Not mobjReferredDataSet Is Nothing Then CType(objTask, HeroClass._Interface.IData).DataSet = mobjReferredDataSet
    End Sub
    Private Sub lblPatient_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPatient.DoubleClick
        mnuPatient_Click(Me, Nothing)
    End Sub
    ''' <summary>
    ''' Opens the referred provider in a Provider form on a copy, so edits there do not change this
    ''' referral's data set.
    ''' </summary>
    Private Sub lblReferred_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblReferred.DoubleClick
        If Not mobjReferredDataSet Is Nothing Then HeroApplication.LoadForm(New Provider, mobjReferredDataSet.Copy)
    End Sub
    ''' <summary>
    ''' Shows the provider finder in one of two modes. When choosing the referred provider it sets
    ''' only Refering. When choosing the referring provider it sets Wild and Referred and seeds the
    ''' search with the current selection. On OK the result is written back through the ByRef
    ''' parameter and shown on the matching label.
    ''' </summary>
    Private Sub ProviderSub(ByRef objDataSet As HeroClass.ProviderDataSet, ByVal blnReferred As Boolean)
        Dim objFindProvider As New PelreNex.FindProvider
        objFindProvider.ProviderOnly = True
        If blnReferred Then
            objFindProvider.Refering = True
        Else
            objFindProvider.Wild = True
            objFindProvider.Referred = True
            CType(objFindProvider, HeroClass._Interface.IData).DataSet = objDataSet
        End If
        If objFindProvider.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            objDataSet = CType(CType(objFindProvider, HeroClass._Interface.IData).DataSet, HeroClass.ProviderDataSet)
            DisplayProvider(objDataSet, blnReferred)
        End If
        objFindProvider.Dispose()
    End Sub
    ''' <summary>
    ''' Signature used to marshal the proxy's completion back onto the form's thread.
    ''' </summary>
    Private Delegate Sub ProxyInvoke(ByVal objAsyncResult As IAsyncResult)
    ''' <summary>
    ''' Runs on the thread that completes the proxy call. Invoke blocks until objProxyInvoke has run
    ''' on the UI thread, because that method touches controls and form fields.
    ''' </summary>
    Private Sub ProxyCallback(ByVal objAsyncResult As IAsyncResult)
        Invoke(New ProxyInvoke(AddressOf objProxyInvoke), New Object() {objAsyncResult})
    End Sub
    ''' <summary>
    ''' Reads the default-patient reply, undoes the service's encoding with UnClean, and, if the
    ''' from-patient flag is still set, builds a referred provider data set from it. Any read or
    ''' parse failure is shown in a message box and leaves the referred provider unchanged.
    ''' </summary>
    Private Sub objProxyInvoke(ByVal objAsyncResult As IAsyncResult)
        mobjDefaultPatientDataSet = New HeroClass.DefaultPatientDataSet
        mobjDefaultPatientDataSet.EnforceConstraints = False
        Try
            ' EndExecute is called on the proxy stored as the async state; its reply XML is read
            ' into the new data set through an XmlNodeReader.
            mobjDefaultPatientDataSet.ReadXml(New XmlNodeReader(CType(objAsyncResult.AsyncState, HeroClass.Proxy).EndExecute(objAsyncResult).Data))
            Dim objDataProcess As New HeroClass.DataProcess
            objDataProcess.UnClean(mobjDefaultPatientDataSet, False)
        Catch objException As Exception
            MsgBox(objException.Message, MsgBoxStyle.Critical, Text)
            Return
        End Try
        Dim objKeyDefault As RegistryKey = RegistryKeyDefault
        If CBool(objKeyDefault.GetValue(cmdReferred.Name & "FromPatient")) Then
            ' Cleared first so that, if the reply has no RoleNames, the label below becomes empty.
            mobjReferredDataSet = Nothing
            ' Each RoleName builds a fresh ProviderDataSet that replaces the previous one, so only
            ' the last role name in the reply survives.
            For Each objRoleName As HeroClass.DefaultPatientDataSet.RoleName In mobjDefaultPatientDataSet.RoleNames
                mobjReferredDataSet = New HeroClass.ProviderDataSet
                mobjReferredDataSet.EnforceConstraints = False
                Dim objProvider As HeroClass.ProviderDataSet.Provider = mobjReferredDataSet.Providers.NewProvider
                mobjReferredDataSet.Providers.AddProvider(objProvider)
                Dim objRole As HeroClass.ProviderDataSet.Role = mobjReferredDataSet.Roles.NewRole
                objRole.SetParentRow(objProvider)
                mobjReferredDataSet.Roles.AddRole(objRole)
                Dim objSite As HeroClass.ProviderDataSet.RoleSite = mobjReferredDataSet.RoleSites.NewRoleSite
                objSite.SetParentRow(objRole)
                mobjReferredDataSet.RoleSites.AddRoleSite(objSite)
                Using objKey As RegistryKey = RegistryKeyLocalMachine
                    ' The site namespace comes from the machine-wide "SiteNo" value, the same
                    ' source used for every role created on this computer.
                    objSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
                End Using
                Dim objID As HeroClass.ProviderDataSet.RoleID = mobjReferredDataSet.RoleIDs.NewRoleID
                objID.SetParentRow(objRole)
                mobjReferredDataSet.RoleIDs.AddRoleID(objID)
                ' Every DefaultPatient row overwrites the same RoleID, so the identifier comes
                ' from the last row; SubIdentifier is always blank.
                For Each objDefaultPatient As HeroClass.DefaultPatientDataSet.DefaultPatient In mobjDefaultPatientDataSet.DefaultPatients
                    With objDefaultPatient
                        objID.Identifier = .RoleIdentifier
                        objID.SubIdentifier = ""
                    End With
                Next
                Dim objRoleType As HeroClass.ProviderDataSet.RoleType = mobjReferredDataSet.RoleTypes.NewRoleType
                objRoleType.SetParentRow(objRole)
                mobjReferredDataSet.RoleTypes.AddRoleType(objRoleType)
                ' "REF" marks the role as the referred provider. DataSetSub and LoadDataSetSub use
                ' this code to tell it apart from the referring provider.
                objRoleType.Code = "REF"
                Dim objName As HeroClass.ProviderDataSet.Name = mobjReferredDataSet.Names.NewName
                objName.SetParentRow(objProvider)
                mobjReferredDataSet.Names.AddName(objName)
                With objRoleName
                    objName.LastName = .LastName
                    objName.FirstName = .FirstName
                End With
            Next
            DisplayProvider(mobjReferredDataSet, True)
        End If
        objKeyDefault.Close()
    End Sub
    ''' <summary>
    ''' Builds the label as "Last, First", then " - " and the birth date, then " - " and each
    ''' HealthNo identifier. With several name rows the last one wins. A birth date equal to the
    ''' literal below is left out.
    ''' </summary>
    Private Sub DisplayPatient()
        Dim strText As String
        If Not mobjPatientDataSet Is Nothing Then
            For Each objName As HeroClass.PatientsDataSet.Name In mobjPatientDataSet.Names
                With objName
                    strText = .LastName & ", " & .FirstName
                End With
            Next
            For Each objPatient As HeroClass.PatientsDataSet.Patient In mobjPatientDataSet.Patients
                With objPatient
                    If .BirthDate <> #12/30/1899# Then
                        strText = strText & " - " & .BirthDate
                    End If
                End With
            Next
            ' The first child relation of PatientIDs is assumed to lead to PatientIDType rows;
            ' reordering the schema's relations would break this lookup.
            Dim objRelationshipPatientIDPatientID As DataRelation = mobjPatientDataSet.PatientIDs.ChildRelations(0)
            For Each objPatientID As HeroClass.PatientsDataSet.PatientID In mobjPatientDataSet.PatientIDs
                With objPatientID
                    For Each objPatientType As HeroClass.PatientsDataSet.PatientIDType In objPatientID.GetChildRows(objRelationshipPatientIDPatientID)
                        If objPatientType.Code = "HealthNo" Then strText = strText & " - " & .Identifier
                    Next
                End With
            Next
            ' Referral defaults are taken from the patient only while mobjDataSet has no referral
            ' row, which means the record is still new; existing referrals keep their stored
            ' referred provider.
            If mobjDataSet.Referrals.Count = 0 Then DefaultFromPatient()
        End If
        lblPatient.Text = strText
    End Sub
    ''' <summary>
    ''' Shows "Last, First - Identifier" on lblReferred when blnReferred is true and on lblProvider
    ''' otherwise. A Nothing data set leaves strText unset, which clears the label. With several
    ''' rows, the last name is kept and every identifier is appended.
    ''' </summary>
    Private Sub DisplayProvider(ByRef objDataSet As HeroClass.ProviderDataSet, ByVal blnReferred As Boolean)
        Dim strText As String
        If Not objDataSet Is Nothing Then
            For Each objName As HeroClass.ProviderDataSet.Name In objDataSet.Names
                With objName
                    strText = .LastName & ", " & .FirstName
                End With
            Next
            For Each objRoleID As HeroClass.ProviderDataSet.RoleID In objDataSet.RoleIDs
                With objRoleID
                    strText = strText & " - " & .Identifier
                End With
            Next
        End If
        If Not blnReferred Then
            lblProvider.Text = strText
        Else
            lblReferred.Text = strText
        End If
    End Sub
    ''' <summary>
    ''' Shows the last template row as its code, followed by " - " and the description when the
    ''' description is not empty. Without a template the text box is cleared.
    ''' </summary>
    Private Sub DisplayTemplate()
        Dim strText As String
        If Not mobjTemplateDataSet Is Nothing Then
            For Each objTemplate As HeroClass.TemplateDataSet.Template In mobjTemplateDataSet.Templates
                With objTemplate
                    strText = .Code
                    ' Len returns an Integer that is used as a condition, so any nonzero length
                    ' counts as true.
                    If Len(.Description) Then strText = strText & " - " & .Description
                End With
            Next
        End If
        ' Set only when it differs, so the TextChanged it raises does not come back here again.
        If txtTemplate.Text <> strText Then txtTemplate.Text = strText
    End Sub
    ''' <summary>
    ''' Play and Delete are enabled or disabled together because both need a recording; Rewind is
    ''' handled separately by the playback code.
    ''' </summary>
    Public Sub ToolsEnable(ByVal blnEnable As Boolean)
        btnPlay.Enabled = blnEnable
        btnDelete.Enabled = blnEnable
    End Sub
    ''' <summary>
    ''' Tells the shell the form has closed so it can release its own reference to it.
    ''' </summary>
    Private Sub Referral_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        HeroApplication.CloseForm(Me)
    End Sub
    ''' <summary>
    ''' HeroApplication.ClosingForm returns True to cancel the close; mnuNewReferral_Click relies on
    ''' the same meaning.
    ''' </summary>
    Private Sub Referral_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = HeroApplication.ClosingForm(Me)
    End Sub
    ''' <summary>
    ''' Builds a context menu of text-less, hidden items that bind the shortcut keys Ctrl+N, F8,
    ''' F10, F11, F12 and Ctrl+Del to their handlers without showing any menu entries.
    ''' </summary>
    Private Sub Referral_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ContextMenu = New ContextMenu
        ContextMenu.MenuItems.Add(New MenuItem(Nothing, New System.EventHandler(AddressOf mnuNewReferral_Click), Shortcut.CtrlN))
        ContextMenu.MenuItems.Add(New MenuItem(Nothing, New System.EventHandler(AddressOf mnuPatient_Click), Shortcut.F8))
        ContextMenu.MenuItems.Add(New MenuItem(Nothing, New System.EventHandler(AddressOf mnuAudioRewind_Click), Shortcut.F10))
        ContextMenu.MenuItems.Add(New MenuItem(Nothing, New System.EventHandler(AddressOf mnuAudioPlay_Click), Shortcut.F11))
        ContextMenu.MenuItems.Add(New MenuItem(Nothing, New System.EventHandler(AddressOf mnuAudioRecord_Click), Shortcut.F12))
        ContextMenu.MenuItems.Add(New MenuItem(Nothing, New System.EventHandler(AddressOf mnuAudioDelete_Click), Shortcut.CtrlDel))
        For Each objMenuItem As MenuItem In ContextMenu.MenuItems
            objMenuItem.Visible = False
        Next
    End Sub
    ''' <summary>
    ''' Stretches the labels to the client width minus their left offset and InsetLabel. With a
    ''' client width of 600 and lblPatient.Left at 100, the width is 600 - 100 - 6 = 494. The notes
    ''' control fills the remaining height below its top.
    ''' </summary>
    Private Sub Referral_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        lblPatient.Width = ClientSize.Width - lblPatient.Left - InsetLabel
        lblProvider.Width = lblPatient.Width
        lblReferred.Width = lblPatient.Width
        pnlSelect.Width = ClientSize.Width
        pnlAppointment.Width = ClientSize.Width
        tpeNotes.Width = ClientSize.Width
        tpeNotes.Height = ClientSize.Height - tpeNotes.Top
        If Not MdiParent Is Nothing Then HeroApplication.ResizeForm(Me)
    End Sub
    ''' <summary>
    ''' Ignores the value it is given and redisplays mobjDataSet. Controls are first reset, using
    ''' per-user registry defaults where present. Then every field of each referral row is copied
    ''' in, so with several rows the last one wins. Finally the patient, providers, template, audio
    ''' and status are rebuilt from the related tables.
    ''' </summary>
    Private WriteOnly Property DataSet() As System.Data.DataSet
        Set(ByVal objDataSet As System.Data.DataSet)
            Dim objFindReferral As HeroClass.ReferralDataSet.Referral
            Dim objStatus As HeroClass.ReferralDataSet.Status
            Dim objFindPatient As HeroClass.ReferralDataSet.Patient
            Dim objFindPatientID As HeroClass.ReferralDataSet.PatientID
            Dim objRelationshipPatientPatientID As DataRelation
            Dim objRelationshipPatientIDPatientIDType As DataRelation
            Dim objRelationshipPatientIDPatientSite As DataRelation
            Dim objRelationshipPatientPatientName As DataRelation
            Dim objFindPatientName As HeroClass.ReferralDataSet.PatientName
            Dim objName As HeroClass.PatientsDataSet.Name
            Dim objPatient As HeroClass.PatientsDataSet.Patient
            Dim objPatientID As HeroClass.PatientsDataSet.PatientID
            Dim objPatientIDSite As HeroClass.PatientsDataSet.PatientIDSite
            Dim objPatientIDType As HeroClass.PatientsDataSet.PatientIDType
            Dim objFindPatientIDType As HeroClass.ReferralDataSet.PatientIDType
            Dim objFindPatientSite As HeroClass.ReferralDataSet.PatientSite
            Dim objNewPatientID As HeroClass.PatientsDataSet.PatientID
            Dim objNewPatientIDType As HeroClass.PatientsDataSet.PatientIDType
            Dim objTemplate As HeroClass.TemplateDataSet.Template
            Dim objFindAudioItem As HeroClass.ReferralDataSet.AudioItem
            ' Clearing the waves and the playback position first keeps audio from a previously
            ' shown record from carrying over.
            mintBlock = 0
            mobjWaves = Nothing
            btnRewind.Enabled = False
            ToolsEnable(False)
            Dim objKeyDefault As RegistryKey = RegistryKeyDefault
            ' A registry value counts as set only when it exists and its text is not empty;
            ' otherwise the control falls back to today's date or to unchecked.
            If objKeyDefault.GetValue(dtpDate.Name) IsNot Nothing AndAlso Len(CStr(objKeyDefault.GetValue(dtpDate.Name))) Then
                dtpDate.Value = CDate(objKeyDefault.GetValue(dtpDate.Name)).Date
            Else
                dtpDate.Value = Today
            End If
            txtRe.Text = ""
            If objKeyDefault.GetValue(chkAllItems.Name) IsNot Nothing AndAlso Len(CStr(objKeyDefault.GetValue(chkAllItems.Name))) Then
                chkAllItems.Checked = CBool(objKeyDefault.GetValue(chkAllItems.Name))
            Else
                chkAllItems.Checked = False
            End If
            If objKeyDefault.GetValue(dtpBegDate.Name) IsNot Nothing AndAlso Len(CStr(objKeyDefault.GetValue(dtpBegDate.Name))) Then
                dtpBegDate.Value = CDate(objKeyDefault.GetValue(dtpBegDate.Name)).Date
            Else
                dtpBegDate.Value = Today
            End If
            ' The end date is never defaulted from the registry and always starts at today;
            ' LoadDataSet counts an end date other than today as a user change.
            dtpEndDate.Value = Today
            If objKeyDefault.GetValue(chkEncounter.Name) IsNot Nothing AndAlso Len(CStr(objKeyDefault.GetValue(chkEncounter.Name))) Then
                chkEncounter.Checked = CBool(objKeyDefault.GetValue(chkEncounter.Name))
            Else
                chkEncounter.Checked = False
            End If
            If objKeyDefault.GetValue(chkProblem.Name) IsNot Nothing AndAlso Len(CStr(objKeyDefault.GetValue(chkProblem.Name))) Then
                chkProblem.Checked = CBool(objKeyDefault.GetValue(chkProblem.Name))
            Else
                chkProblem.Checked = False
            End If
            If objKeyDefault.GetValue(chkRx.Name) IsNot Nothing AndAlso Len(CStr(objKeyDefault.GetValue(chkRx.Name))) Then
                chkRx.Checked = CBool(objKeyDefault.GetValue(chkRx.Name))
            Else
                chkRx.Checked = False
            End If
            If objKeyDefault.GetValue(chkLab.Name) IsNot Nothing AndAlso Len(CStr(objKeyDefault.GetValue(chkLab.Name))) Then
                chkLab.Checked = CBool(objKeyDefault.GetValue(chkLab.Name))
            Else
                chkLab.Checked = False
            End If
            If objKeyDefault.GetValue(chkImmunize.Name) IsNot Nothing AndAlso Len(CStr(objKeyDefault.GetValue(chkImmunize.Name))) Then
                chkImmunize.Checked = CBool(objKeyDefault.GetValue(chkImmunize.Name))
            Else
                chkImmunize.Checked = False
            End If
            If objKeyDefault.GetValue(chkAllergy.Name) IsNot Nothing AndAlso Len(CStr(objKeyDefault.GetValue(chkAllergy.Name))) Then
                chkAllergy.Checked = CBool(objKeyDefault.GetValue(chkAllergy.Name))
            Else
                chkAllergy.Checked = False
            End If
            If objKeyDefault.GetValue(chkRisk.Name) IsNot Nothing AndAlso Len(CStr(objKeyDefault.GetValue(chkRisk.Name))) Then
                chkRisk.Checked = CBool(objKeyDefault.GetValue(chkRisk.Name))
            Else
                chkRisk.Checked = False
            End If
            If objKeyDefault.GetValue(chkAlert.Name) IsNot Nothing AndAlso Len(CStr(objKeyDefault.GetValue(chkAlert.Name))) Then
                chkAlert.Checked = CBool(objKeyDefault.GetValue(chkAlert.Name))
            Else
                chkAlert.Checked = False
            End If
            If objKeyDefault.GetValue(chkFamily.Name) IsNot Nothing AndAlso Len(CStr(objKeyDefault.GetValue(chkFamily.Name))) Then
                chkFamily.Checked = CBool(objKeyDefault.GetValue(chkFamily.Name))
            Else
                chkFamily.Checked = False
            End If
            objKeyDefault.Close()
            txtDuration.Text = ""
            ' The same literal date is used by LoadDataSet to decide whether an appointment was
            ' entered, so the appointment controls must start at exactly this value.
            dtpApptDate.Value = #12/30/1899#
            dtpTime.Value = #12/30/1899#
            tpeNotes.Data = ""
            chkPrinted.Checked = False
            For Each objFindReferral In mobjDataSet.Referrals
                With objFindReferral
                    dtpDate.Value = .ReferralDate
                    txtRe.Text = .Description
                    chkAllItems.Checked = .AllItems
                    dtpBegDate.Value = .BegDate
                    dtpEndDate.Value = .EndDate
                    chkEncounter.Checked = .EncounterItem
                    chkProblem.Checked = .ProblemItem
                    chkRx.Checked = .RxItem
                    chkLab.Checked = .LabItem
                    chkImmunize.Checked = .ImmunizeItem
                    chkAllergy.Checked = .AllergyItem
                    chkRisk.Checked = .RiskItem
                    chkAlert.Checked = .AlertItem
                    chkFamily.Checked = .FamilyItem
                    dtpApptDate.Value = .ApptBegDate
                    dtpTime.Value = .ApptBegDate
                    ' Rebuilds the duration in minutes from the TimeSpan parts. For example, a
                    ' start at 9:00 and an end at 10:30 give 0*1440 + 1*60 + 30 = 90. Seconds are
                    ' dropped.
                    txtDuration.Text = CStr(.ApptEndDate.Subtract(.ApptBegDate).Days * 1440 + .ApptEndDate.Subtract(.ApptBegDate).Hours * 60 + .ApptEndDate.Subtract(.ApptBegDate).Minutes)
                    tpeNotes.Data = .Notes
                    chkPrinted.Checked = .Printed
                End With
            Next
            mobjPatientDataSet = Nothing
            ' Only the referral's first Patients row is turned into a standalone PatientsDataSet
            ' with one name, one LocalGuid identifier and any HealthNo identifiers.
            If mobjDataSet.Patients.Count Then
                mobjPatientDataSet = New HeroClass.PatientsDataSet
                mobjPatientDataSet.EnforceConstraints = False
                objPatient = mobjPatientDataSet.Patients.NewPatient
                mobjPatientDataSet.Patients.AddPatient(objPatient)
                objFindPatient = mobjDataSet.Patients(0)
                objPatient.BirthDate = objFindPatient.BirthDate
                objPatientID = mobjPatientDataSet.PatientIDs.NewPatientID
                objPatientID.SetParentRow(objPatient)
                mobjPatientDataSet.PatientIDs.AddPatientID(objPatientID)
                objPatientIDType = mobjPatientDataSet.PatientIDTypes.NewPatientIDType
                objPatientIDType.SetParentRow(objPatientID)
                mobjPatientDataSet.PatientIDTypes.AddPatientIDType(objPatientIDType)
                ' The first identifier is always typed "LocalGuid" with universe "SITENO", so
                ' LoadDataSet can find the patient's GUID and site again when saving.
                objPatientIDType.Code = "LocalGuid"
                objPatientIDSite = mobjPatientDataSet.PatientIDSites.NewPatientIDSite
                objPatientIDSite.SetParentRow(objPatientID)
                mobjPatientDataSet.PatientIDSites.AddPatientIDSite(objPatientIDSite)
                objPatientIDSite.Universe = "SITENO"
                ' Relation indexes are positional: Patients relation 0 leads to PatientIDs and
                ' relation 1 to PatientNames, and PatientIDs relation 1 leads to types and
                ' relation 2 to sites. Changing the referral schema's relation order would break
                ' these lookups.
                objRelationshipPatientPatientID = mobjDataSet.Patients.ChildRelations(0)
                objRelationshipPatientIDPatientIDType = mobjDataSet.PatientIDs.ChildRelations(1)
                objRelationshipPatientIDPatientSite = mobjDataSet.PatientIDs.ChildRelations(2)
                For Each objFindPatientID In objFindPatient.GetChildRows(objRelationshipPatientPatientID)
                    For Each objFindPatientIDType In objFindPatientID.GetChildRows(objRelationshipPatientIDPatientIDType)
                        If objFindPatientIDType.Code = "LocalGuid" Then
                            objPatientID.Identifier = objFindPatientID.Identifier
                            For Each objFindPatientSite In objFindPatientID.GetChildRows(objRelationshipPatientIDPatientSite)
                                objPatientIDSite._NameSpace = objFindPatientSite._NameSpace
                            Next
                        End If
                        ' Each stored HealthNo identifier becomes an extra PatientID under the
                        ' same patient, which DisplayPatient then appends to the label.
                        If objFindPatientIDType.Code = "HealthNo" Then
                            objNewPatientID = mobjPatientDataSet.PatientIDs.NewPatientID
                            objNewPatientID.SetParentRow(objPatient)
                            mobjPatientDataSet.PatientIDs.AddPatientID(objNewPatientID)
                            objNewPatientIDType = mobjPatientDataSet.PatientIDTypes.NewPatientIDType
                            objNewPatientIDType.SetParentRow(objNewPatientID)
                            mobjPatientDataSet.PatientIDTypes.AddPatientIDType(objNewPatientIDType)
                            objNewPatientIDType.Code = "HealthNo"
                            objNewPatientID.Identifier = objFindPatientID.Identifier
                        End If
                    Next
                Next
                objName = mobjPatientDataSet.Names.NewName
                objName.SetParentRow(objPatient)
                mobjPatientDataSet.Names.AddName(objName)
                objRelationshipPatientPatientName = mobjDataSet.Patients.ChildRelations(1)
                For Each objFindPatientName In objFindPatient.GetChildRows(objRelationshipPatientPatientName)
                    objName.FirstName = objFindPatientName.FirstName
                    objName.LastName = objFindPatientName.LastName
                Next
            End If
            ' Shown before the providers are rebuilt; for a new record this may start the
            ' asynchronous referred-provider default, whose result overwrites the Nothing set just
            ' below.
            DisplayPatient()
            ' Defaults to the application's current provider so that a record without a non-REF
            ' role still has a referring provider.
            mobjProviderDataSet = HeroApplication.Provider
            mobjReferredDataSet = Nothing
            ' At most the first two stored roles are read; DataSetSub puts each one into the
            ' referring or the referred slot by its type code.
            If mobjDataSet.Roles.Count Then DataSetSub(mobjDataSet.Roles(0))
            If mobjDataSet.Roles.Count > 1 Then DataSetSub(mobjDataSet.Roles(1))
            DisplayProvider(mobjProviderDataSet, False)
            DisplayProvider(mobjReferredDataSet, True)
            mobjTemplateDataSet = Nothing
            ' A new TemplateDataSet is created for each row, so only the last stored template is
            ' kept.
            For Each objFindTemplate As HeroClass.ReferralDataSet.Template In mobjDataSet.Templates
                mobjTemplateDataSet = New HeroClass.TemplateDataSet
                mobjTemplateDataSet.EnforceConstraints = False
                objTemplate = mobjTemplateDataSet.Templates.NewTemplate
                mobjTemplateDataSet.Templates.AddTemplate(objTemplate)
                With objFindTemplate
                    objTemplate.Code = .Code
                    objTemplate.Description = .Description
                    objTemplate.Context = .Context
                End With
            Next
            DisplayTemplate()
            If mobjDataSet.AudioItems.Count Then
                mobjWaves = New ArrayList
                ' Each audio item's base64 text is decoded back into one byte-array block of the
                ' playback list, in table order.
                For Each objFindAudioItem In mobjDataSet.AudioItems
                    mobjWaves.Add(Convert.FromBase64String(objFindAudioItem.Base64Data))
                Next
                ToolsEnable(True)
            End If
            ' Selects the default entry, then sets the combo text to the last stored status code,
            ' if any.
            cboStatus.SelectedIndex = DefaultIndexStatus
            For Each objStatus In mobjDataSet.Statuses
                With objStatus
                    cboStatus.Text = .Code
                End With
            Next
        End Set
    End Property
    ''' <summary>
    ''' Turns one stored referral role into a one-provider ProviderDataSet with a site, an
    ''' identifier, a type and a name. It then stores that set in mobjReferredDataSet when the type
    ''' code is "REF" and in mobjProviderDataSet for any other code. A role without a RoleType row
    ''' is built but not stored.
    ''' </summary>
    Private Sub DataSetSub(ByVal objFindRole As HeroClass.ReferralDataSet.Role)
        Dim objFindRoleID As HeroClass.ReferralDataSet.RoleID
        Dim objRelationshipRoleRoleID As DataRelation
        Dim objFindRoleName As HeroClass.ReferralDataSet.RoleName
        Dim objRelationshipRoleRoleName As DataRelation
        Dim objFindRoleType As HeroClass.ReferralDataSet.RoleType
        Dim objRelationshipRoleRoleType As DataRelation
        Dim objProviderDataSet As New HeroClass.ProviderDataSet
        objProviderDataSet.EnforceConstraints = False
        Dim objProvider As HeroClass.ProviderDataSet.Provider = objProviderDataSet.Providers.NewProvider
        objProviderDataSet.Providers.AddProvider(objProvider)
        Dim objRole As HeroClass.ProviderDataSet.Role = objProviderDataSet.Roles.NewRole
        objRole.SetParentRow(objProvider)
        objProviderDataSet.Roles.AddRole(objRole)
        Dim objSite As HeroClass.ProviderDataSet.RoleSite = objProviderDataSet.RoleSites.NewRoleSite()
        objSite.SetParentRow(objRole)
        objProviderDataSet.RoleSites.AddRoleSite(objSite)
        Using objKey As RegistryKey = RegistryKeyLocalMachine
            objSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
        End Using
        Dim objRoleID As HeroClass.ProviderDataSet.RoleID = objProviderDataSet.RoleIDs.NewRoleID
        objRoleID.SetParentRow(objRole)
        objProviderDataSet.RoleIDs.AddRoleID(objRoleID)
        ' Roles relation 0 leads to RoleIDs, relation 1 to RoleTypes and relation 2 to RoleNames;
        ' these positions must match the referral schema.
        objRelationshipRoleRoleID = mobjDataSet.Roles.ChildRelations(0)
        For Each objFindRoleID In objFindRole.GetChildRows(objRelationshipRoleRoleID)
            objRoleID.Identifier = objFindRoleID.Identifier
            objRoleID.SubIdentifier = objFindRoleID.SubIdentifier
        Next
        Dim objRoleType As HeroClass.ProviderDataSet.RoleType = objProviderDataSet.RoleTypes.NewRoleType
        objRoleType.SetParentRow(objRole)
        objProviderDataSet.RoleTypes.AddRoleType(objRoleType)
        objRelationshipRoleRoleType = mobjDataSet.Roles.ChildRelations(1)
        For Each objFindRoleType In objFindRole.GetChildRows(objRelationshipRoleRoleType)
            objRoleType.Code = objFindRoleType.Code
            If objRoleType.Code = "REF" Then
                mobjReferredDataSet = objProviderDataSet
            Else
                mobjProviderDataSet = objProviderDataSet
            End If
        Next
        Dim objName As HeroClass.ProviderDataSet.Name = objProviderDataSet.Names.NewName
        objName.SetParentRow(objProvider)
        objProviderDataSet.Names.AddName(objName)
        objRelationshipRoleRoleName = mobjDataSet.Roles.ChildRelations(2)
        ' Names start out blank, so a role without a RoleName row shows as ", " rather than
        ' failing on a null field.
        With objName
            .LastName = ""
            .FirstName = ""
        End With
        For Each objFindRoleName In objFindRole.GetChildRows(objRelationshipRoleRoleName)
            With objFindRoleName
                objName.LastName = .LastName
                objName.FirstName = .FirstName
            End With
        Next
    End Sub
    ''' <summary>
    ''' The getter returns the record itself. The setter does two things. A PatientsDataSet only
    ''' replaces and redisplays the patient. Any other value, including Nothing, is read through
    ''' Utility.ReadExecute as a ReferralDataSet, becomes the record, and is redisplayed; the
    ''' shell's tree is then refreshed.
    ''' </summary>
    Private Property IData_DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get
            Return mobjDataSet
        End Get
        Set(ByVal objDataSet As System.Data.DataSet)
            If TypeOf objDataSet Is HeroClass.PatientsDataSet Then
                mobjPatientDataSet = CType(objDataSet, HeroClass.PatientsDataSet)
                DisplayPatient()
            Else
                mobjDataSet = CType(Utility.ReadExecute(False, HeroClass.HeroMessage.DataSetName.ReferralDataSet, objDataSet, HeroClass.HeroMessage.DataSetName.ReferralDataSet, HeroClass.HeroMessage.OperationTypes.Read, "", ""), HeroClass.ReferralDataSet)
                ' Assigns to the private DataSet property, whose setter ignores the value and
                ' redisplays mobjDataSet.
                DataSet = Nothing
                HeroApplication.RefreshTree(Me)
            End If
        End Set
    End Property
    Private Sub IData_Clear() Implements HeroClass._Interface.IData.Clear
    End Sub
    ''' <summary>
    ''' Merges the form's state into objDataSet, which must be a ReferralDataSet. It creates a
    ''' referral row if none exists, copies every control, and marks existing patient, role and
    ''' audio rows deleted unless they still match. It then adds rows for new selections and sets
    ''' the status code. If nothing suggests an edit, it rejects all changes so an untouched new
    ''' record compares as unchanged.
    ''' </summary>
    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
        ' Stops any recording in progress first, so its blocks are in mobjWaves before they are
        ' written out as audio items.
        AudioRecord(True)
        Dim blnChange As Boolean
        Dim blnFound As Boolean
        Dim objLoadDataSet As HeroClass.ReferralDataSet = objDataSet
        Dim objLoadPatient As HeroClass.ReferralDataSet.Patient
        Dim objLoadPatientID As HeroClass.ReferralDataSet.PatientID
        Dim objRelationshipPatientPatientID As DataRelation
        Dim objLoadPatientIDType As HeroClass.ReferralDataSet.PatientIDType
        Dim objRelationshipPatientIDPatientIDType As DataRelation
        Dim objLoadReferral As HeroClass.ReferralDataSet.Referral
        Dim objLoadRole As HeroClass.ReferralDataSet.Role
        Dim objStatus As HeroClass.ReferralDataSet.Status
        Dim strGuid As String
        Dim strSiteNo As String
        Dim objPatientSub As HeroClass.PatientsDataSet.Patient
        Dim objPatientID As HeroClass.PatientsDataSet.PatientID
        Dim objRelationshipPatientPatientIDSub As DataRelation
        Dim objRelationshipPatientIDPatientIDSite As DataRelation
        Dim objRelationshipPatientIDPatientIDTypeSub As DataRelation
        Dim objPatientIDType As HeroClass.PatientsDataSet.PatientIDType
        Dim objPatientIDSite As HeroClass.PatientsDataSet.PatientIDSite
        Dim objName As HeroClass.PatientsDataSet.Name
        Dim objPatientAssignor As HeroClass.ReferralDataSet.PatientAssignor
        Dim objFindPatientName As HeroClass.ReferralDataSet.PatientName
        Dim objFindPatientSite As HeroClass.ReferralDataSet.PatientSite
        Dim objFindTemplate As HeroClass.TemplateDataSet.Template
        Dim objTemplate As HeroClass.ReferralDataSet.Template
        Dim objAudioItem As HeroClass.ReferralDataSet.AudioItem
        Dim intAudioItemNoLast As Integer
        Dim bytBase64Binary() As Byte
        ' A new record gets a referral row, a ReferralNo with a new GUID, a site stamped with this
        ' computer's "SiteNo", and an empty status row that is filled from the combo at the end.
        If objLoadDataSet.Referrals.Count Then
            objLoadReferral = objLoadDataSet.Referrals(0)
        Else
            objLoadReferral = objLoadDataSet.Referrals.NewReferral
            objLoadDataSet.Referrals.AddReferral(objLoadReferral)
            Dim objReferralNo As HeroClass.ReferralDataSet.ReferralNo = objLoadDataSet.ReferralNos.NewReferralNo
            objReferralNo.SetParentRow(objLoadReferral)
            objLoadDataSet.ReferralNos.AddReferralNo(objReferralNo)
            objReferralNo.Identifier = Guid.NewGuid.ToString
            Dim objSite As HeroClass.ReferralDataSet.Site = objLoadDataSet.Sites.NewSite
            objSite.SetParentRow(objReferralNo)
            objLoadDataSet.Sites.AddSite(objSite)
            Using objKey As RegistryKey = RegistryKeyLocalMachine
                objSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
            End Using
            objSite.Universe = "SITENO"
            objStatus = objLoadDataSet.Statuses.NewStatus
            objStatus.SetParentRow(objLoadReferral)
            objLoadDataSet.Statuses.AddStatus(objStatus)
            objStatus.CodeTable = "REFERRALSTATUS"
        End If
        With objLoadReferral
            .ApptBegDate = dtpApptDate.Value.Date.Add(dtpTime.Value.TimeOfDay)
            ' Counts the record as changed if any of these holds: description text, an end date
            ' other than today, an appointment date other than the reset value, a duration, or
            ' notes. Each Len result is combined with Or and becomes true when nonzero.
            blnChange = Len(RTrim(txtRe.Text)) Or (dtpEndDate.Value <> Today) Or (.ApptBegDate <> #12/30/1899#) Or Len(RTrim(txtDuration.Text)) Or Len(RTrim(tpeNotes.Data))
            ' Prefixing "0" turns an empty box into 0 minutes and "90" into "090", which is still
            ' 90.
            .ApptEndDate = .ApptBegDate.AddMinutes(CInt("0" & Me.txtDuration.Text))
            .ReferralDate = dtpDate.Value
            .Description = RTrim(txtRe.Text)
            .AllItems = chkAllItems.Checked
            .BegDate = dtpBegDate.Value
            .EndDate = dtpEndDate.Value
            .EncounterItem = chkEncounter.Checked
            .ProblemItem = chkProblem.Checked
            .RxItem = chkRx.Checked
            .LabItem = chkLab.Checked
            .ImmunizeItem = chkImmunize.Checked
            .AllergyItem = chkAllergy.Checked
            .RiskItem = chkRisk.Checked
            .AlertItem = chkAlert.Checked
            .FamilyItem = chkFamily.Checked
            .Notes = tpeNotes.Data
            .Printed = chkPrinted.Checked
        End With
        ' Finds the chosen patient's LocalGuid identifier and its site namespace. These are the
        ' keys used below to match or create the referral's patient row.
        If Not mobjPatientDataSet Is Nothing Then
            blnChange = True
            objRelationshipPatientPatientIDSub = mobjPatientDataSet.Patients.ChildRelations(0)
            objRelationshipPatientIDPatientIDTypeSub = mobjPatientDataSet.PatientIDs.ChildRelations(0)
            objRelationshipPatientIDPatientIDSite = mobjPatientDataSet.PatientIDs.ChildRelations(1)
            For Each objPatientSub In mobjPatientDataSet.Patients
                For Each objPatientID In objPatientSub.GetChildRows(objRelationshipPatientPatientIDSub)
                    For Each objPatientIDType In objPatientID.GetChildRows(objRelationshipPatientIDPatientIDTypeSub)
                        If objPatientIDType.Code = "LocalGuid" Then
                            strGuid = objPatientID.Identifier
                            For Each objPatientIDSite In objPatientID.GetChildRows(objRelationshipPatientIDPatientIDSite)
                                strSiteNo = objPatientIDSite._NameSpace
                            Next
                        End If
                    Next
                Next
            Next
        End If
        objRelationshipPatientPatientID = objLoadDataSet.Patients.ChildRelations(0)
        objRelationshipPatientIDPatientIDType = objLoadDataSet.PatientIDs.ChildRelations(1)
        ' Every existing patient row is marked deleted unless one of its identifiers is a
        ' LocalGuid equal to the chosen patient's GUID. This lets switching patients retire the
        ' old row instead of adding a second live one.
        For Each objLoadPatient In objLoadDataSet.Patients
            blnChange = True
            Dim blnRowFound As Boolean = False
            For Each objLoadPatientID In objLoadPatient.GetChildRows(objRelationshipPatientPatientID)
                For Each objLoadPatientIDType In objLoadPatientID.GetChildRows(objRelationshipPatientIDPatientIDType)
                    If (objLoadPatientIDType.Code = "LocalGuid") And (strGuid = objLoadPatientID.Identifier) Then
                        blnRowFound = True
                        Exit For
                    End If
                Next
                If blnRowFound Then Exit For
            Next
            objLoadPatient.Deleted = Not blnRowFound
            If blnRowFound Then blnFound = True
        Next
        ' When no existing row matched, a complete patient subtree is added: a GUID identifier
        ' with a "GUID" assignor, a "LocalGuid" type, a site with universe "SITENO", and the
        ' patient's last name row.
        If Not mobjPatientDataSet Is Nothing AndAlso Not blnFound Then
            objLoadPatient = objLoadDataSet.Patients.NewPatient
            objLoadPatient.SetParentRow(objLoadReferral)
            objLoadDataSet.Patients.AddPatient(objLoadPatient)
            objLoadPatientID = objLoadDataSet.PatientIDs.NewPatientID
            objLoadPatientID.SetParentRow(objLoadPatient)
            objLoadDataSet.PatientIDs.AddPatientID(objLoadPatientID)
            objLoadPatientID.Identifier = strGuid
            objPatientAssignor = objLoadDataSet.PatientAssignors.NewPatientAssignor
            objPatientAssignor.SetParentRow(objLoadPatientID)
            objLoadDataSet.PatientAssignors.AddPatientAssignor(objPatientAssignor)
            objPatientAssignor.Universe = "GUID"
            objLoadPatientIDType = objLoadDataSet.PatientIDTypes.NewPatientIDType
            objLoadPatientIDType.SetParentRow(objLoadPatientID)
            objLoadDataSet.PatientIDTypes.AddPatientIDType(objLoadPatientIDType)
            objLoadPatientIDType.Code = "LocalGuid"
            objLoadPatientIDType.CodeTable = "PATIENTIDTYPE"
            objFindPatientSite = objLoadDataSet.PatientSites.NewPatientSite
            objFindPatientSite.SetParentRow(objLoadPatientID)
            objLoadDataSet.PatientSites.AddPatientSite(objFindPatientSite)
            objFindPatientSite._NameSpace = strSiteNo
            objFindPatientSite.Universe = "SITENO"
            objFindPatientName = objLoadDataSet.PatientNames.NewPatientName
            objFindPatientName.SetParentRow(objLoadPatient)
            objLoadDataSet.PatientNames.AddPatientName(objFindPatientName)
            For Each objName In mobjPatientDataSet.Names
                With objName
                    objFindPatientName.LastName = .LastName
                    objFindPatientName.FirstName = .FirstName
                End With
            Next
        End If
        ' Every stored role starts out deleted; the two LoadDataSetSub calls undelete a role that
        ' still matches or add a new one, so any role that was cleared or replaced stays deleted.
        For Each objLoadRole In objLoadDataSet.Roles
            blnChange = True
            objLoadRole.Deleted = True
        Next
        LoadDataSetSub(mobjProviderDataSet, objLoadDataSet)
        If Not mobjReferredDataSet Is Nothing Then blnChange = True
        LoadDataSetSub(mobjReferredDataSet, objLoadDataSet)
        ' An existing template row is reused. A new row is added only when a template is selected,
        ' and a stored row is blanked rather than removed when the selection is cleared.
        If objLoadDataSet.Templates.Count Then
            blnChange = True
            objTemplate = objLoadDataSet.Templates(0)
        ElseIf Not mobjTemplateDataSet Is Nothing Then
            objTemplate = objLoadDataSet.Templates.NewTemplate
            objTemplate.SetParentRow(objLoadReferral)
            objLoadDataSet.Templates.AddTemplate(objTemplate)
        End If
        If Not mobjTemplateDataSet Is Nothing Then
            blnChange = True
            For Each objFindTemplate In mobjTemplateDataSet.Templates
                objTemplate.Code = objFindTemplate.Code
                objTemplate.Context = objFindTemplate.Context
            Next
        ElseIf Not objTemplate Is Nothing Then
            objTemplate.Code = ""
            objTemplate.Context = ""
        End If
        ' All audio items start out deleted, and each current wave block then revives or creates
        ' one, so after AudioDelete every stored item stays deleted.
        For Each objAudioItem In objLoadDataSet.AudioItems
            blnChange = True
            objAudioItem.Deleted = True
        Next
        If Not mobjWaves Is Nothing Then
            ' Numbering continues from the first stored item's AudioItemNo, or from 0 when there
            ' are none. For example, stored items 5 and 6 with three blocks reuse 5 and 6 and add
            ' 7.
            If objLoadDataSet.AudioItems.Count Then intAudioItemNoLast = objLoadDataSet.AudioItems(0).AudioItemNo
            For Each bytBase64Binary In mobjWaves
                blnChange = True
                blnFound = False
                For Each objAudioItem In objLoadDataSet.AudioItems
                    blnFound = (objAudioItem.AudioItemNo = intAudioItemNoLast)
                    If blnFound Then Exit For
                Next
                If blnFound Then
                    objAudioItem.Deleted = False
                Else
                    objAudioItem = objLoadDataSet.AudioItems.NewAudioItem
                    objAudioItem.SetParentRow(objLoadReferral)
                    objLoadDataSet.AudioItems.AddAudioItem(objAudioItem)
                End If
                objAudioItem.AudioItemNo = intAudioItemNoLast
                objAudioItem.Base64Data = Convert.ToBase64String(bytBase64Binary)
                intAudioItemNoLast += 1
            Next
        End If
        For Each objStatus In objLoadDataSet.Statuses
            objStatus.Code = cboStatus.Text
        Next
        ' Rolls back every edit made above, including the new referral row, so an untouched new
        ' form does not report unsaved changes.
        If Not blnChange Then objLoadDataSet.RejectChanges()
    End Sub
    ''' <summary>
    ''' Reads the last RoleID identifier and RoleType code from the given provider data set. It then
    ''' undeletes the first stored role matching both. If there is no match and a provider is set,
    ''' it adds a full role subtree under Referrals(0), so a referral row must already exist. A
    ''' Nothing provider only undeletes roles whose identifier and type are both empty.
    ''' </summary>
    Private Sub LoadDataSetSub(ByVal objProviderDataSet As HeroClass.ProviderDataSet, ByVal objLoadDataSet As HeroClass.ReferralDataSet)
        Dim blnFound As Boolean
        Dim objLoadRole As HeroClass.ReferralDataSet.Role
        Dim objLoadRoleID As HeroClass.ReferralDataSet.RoleID
        Dim objRelationshipRoleRoleID As DataRelation
        Dim objLoadRoleType As HeroClass.ReferralDataSet.RoleType
        Dim objRelationshipRoleRoleType As DataRelation
        Dim strRoleIdentifier As String
        Dim strRoleType As String
        Dim objRoleID As HeroClass.ProviderDataSet.RoleID
        Dim objRoleType As HeroClass.ProviderDataSet.RoleType
        Dim objName As HeroClass.ProviderDataSet.Name
        Dim objRoleName As HeroClass.ReferralDataSet.RoleName
        Dim objRoleSite As HeroClass.ReferralDataSet.RoleSite
        ' When several rows exist, the last identifier and the last type code are the ones used
        ' for matching.
        If Not objProviderDataSet Is Nothing Then
            For Each objRoleID In objProviderDataSet.RoleIDs
                strRoleIdentifier = objRoleID.Identifier
            Next
            For Each objRoleType In objProviderDataSet.RoleTypes
                strRoleType = objRoleType.Code
            Next
        End If
        objRelationshipRoleRoleID = objLoadDataSet.Roles.ChildRelations(0)
        objRelationshipRoleRoleType = objLoadDataSet.Roles.ChildRelations(1)
        For Each objLoadRole In objLoadDataSet.Roles
            For Each objLoadRoleID In objLoadRole.GetChildRows(objRelationshipRoleRoleID)
                If strRoleIdentifier = objLoadRoleID.Identifier Then
                    For Each objLoadRoleType In objLoadRole.GetChildRows(objRelationshipRoleRoleType)
                        If strRoleType = objLoadRoleType.Code Then
                            blnFound = True
                            objLoadRole.Deleted = False
                            Exit For
                        End If
                    Next
                    If blnFound Then Exit For
                End If
            Next
        Next
        ' The new role copies the provider's last name row and is stamped with this computer's
        ' "SiteNo" namespace.
        If Not objProviderDataSet Is Nothing AndAlso Not blnFound Then
            objLoadRole = objLoadDataSet.Roles.NewRole
            objLoadRole.SetParentRow(objLoadDataSet.Referrals(0))
            objLoadDataSet.Roles.AddRole(objLoadRole)
            objLoadRoleID = objLoadDataSet.RoleIDs.NewRoleID
            objLoadRoleID.SetParentRow(objLoadRole)
            objLoadDataSet.RoleIDs.AddRoleID(objLoadRoleID)
            objLoadRoleID.Identifier = strRoleIdentifier
            objLoadRoleType = objLoadDataSet.RoleTypes.NewRoleType
            objLoadRoleType.SetParentRow(objLoadRole)
            objLoadDataSet.RoleTypes.AddRoleType(objLoadRoleType)
            objLoadRoleType.Code = strRoleType
            objLoadRoleType.CodeTable = "ROLETYPE"
            objRoleName = objLoadDataSet.RoleNames.NewRoleName
            objRoleName.SetParentRow(objLoadRole)
            objLoadDataSet.RoleNames.AddRoleName(objRoleName)
            For Each objName In objProviderDataSet.Names
                With objName
                    objRoleName.LastName = .LastName
                    objRoleName.FirstName = .FirstName
                End With
            Next
            objRoleSite = objLoadDataSet.RoleSites.NewRoleSite
            objRoleSite.SetParentRow(objLoadRole)
            objLoadDataSet.RoleSites.AddRoleSite(objRoleSite)
            Using objKey As RegistryKey = RegistryKeyLocalMachine
                objRoleSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Reports which focused control's default to store by filling strKey and objValue. A
    ''' from-patient request works only while cmdReferred has focus and stores True. When no
    ''' supported control has focus, it returns a hint listing the eligible fields; the list omits
    ''' Referred when blnSet is true. On success it returns without a value.
    ''' </summary>
    Private Function IDefault_SetDefault(ByVal blnSet As Boolean, ByRef blnFromPatient As Boolean, ByRef strPath As String, ByRef strKey As String, ByRef objValue As Object) As String Implements HeroClass._Interface.IDefault.SetDefault
        If blnFromPatient Then
            blnFromPatient = True
            objValue = True
            If cmdReferred.Focused Then
                strKey = cmdReferred.Name
            Else
                ' With blnFromPatient set but cmdReferred not focused, the only valid target is
                ' named in the returned hint.
                Return "(Referred)"
            End If
        ElseIf dtpDate.HasFocus Then
            strKey = dtpDate.Name
            objValue = dtpDate.Value
        ElseIf chkAllItems.Focused Then
            strKey = chkAllItems.Name
            objValue = chkAllItems.Checked
        ElseIf dtpBegDate.HasFocus Then
            strKey = dtpBegDate.Name
            objValue = dtpBegDate.Value
        ElseIf chkEncounter.Focused Then
            strKey = chkEncounter.Name
            objValue = chkEncounter.Checked
        ElseIf chkProblem.Focused Then
            strKey = chkProblem.Name
            objValue = chkProblem.Checked
        ElseIf chkRx.Focused Then
            strKey = chkRx.Name
            objValue = chkRx.Checked
        ElseIf chkLab.Focused Then
            strKey = chkLab.Name
            objValue = chkLab.Checked
        ElseIf chkImmunize.Focused Then
            strKey = chkImmunize.Name
            objValue = chkImmunize.Checked
        ElseIf chkAllergy.Focused Then
            strKey = chkAllergy.Name
            objValue = chkAllergy.Checked
        ElseIf chkRisk.Focused Then
            strKey = chkRisk.Name
            objValue = chkRisk.Checked
        ElseIf chkAlert.Focused Then
            strKey = chkAlert.Name
            objValue = chkAlert.Checked
        ElseIf chkFamily.Focused Then
            strKey = chkFamily.Name
            objValue = chkFamily.Checked
        Else : Return IIf(blnSet, "(Date, All Items, From, Encounter, Problem, Rx, Lab, Immunize, Allergy, Risk, Alert, or Family)", "(Date, Referred, All Items, From, Encounter, Problem, Rx, Lab, Immunize, Allergy, Risk, Alert, or Family)")
        End If
    End Function
    ''' <summary>
    ''' Lets other forms read the chosen patient; this returns the live data set, not a copy.
    ''' </summary>
    Private ReadOnly Property IPatient_PatientsDataSet() As HeroClass.PatientsDataSet Implements HeroClass._Interface.IPatient.PatientsDataSet
        Get
            Return mobjPatientDataSet
        End Get
    End Property
    ''' <summary>
    ''' Rebuilds mobjLoadDataSet from a fresh copy of the record plus the form's values, then asks
    ''' DataProcess whether that copy differs from the stored record. Save and Delete depend on this
    ''' call having run first.
    ''' </summary>
    Private Function IRecord_Compare() As Boolean Implements HeroClass._Interface.IRecord.Compare
        mobjLoadDataSet = CType(mobjDataSet.Copy, HeroClass.ReferralDataSet)
        IData_LoadDataSet(mobjLoadDataSet)
        Dim objDataProcess As New HeroClass.DataProcess
        Return objDataProcess.Compare(mobjLoadDataSet)
    End Function
    ''' <summary>
    ''' Deletes using the copy made by the latest Compare, not mobjDataSet directly.
    ''' </summary>
    Private Function IRecord_Delete() As Boolean Implements HeroClass._Interface.IRecord.Delete
        Return Utility.DeleteExecute(mobjLoadDataSet, Me)
    End Function
    ''' <summary>
    ''' Gives the tree label as "Last, F", using the patient's last name and first initial, once the
    ''' record has a ReferralNo and a patient; otherwise it returns "Referral, New".
    ''' </summary>
    Private Function IRecord_Description() As String Implements HeroClass._Interface.IRecord.Description
        Dim strDescription As String
        If mobjDataSet.ReferralNos.Count And (Not mobjPatientDataSet Is Nothing) Then
            For Each objName As HeroClass.PatientsDataSet.Name In mobjPatientDataSet.Names
                With objName
                    strDescription = .LastName & ", " & Mid$(.FirstName, 1, 1)
                End With
            Next
        End If
        If Len(strDescription) = 0 Then
            strDescription = "Referral, New"
        End If
        Return strDescription
    End Function
    ''' <summary>
    ''' Re-reads the record from a copy whose first referral's ModifyRead tells the server what is
    ''' reading it. A report row with a non-empty Override sends that value and the form caption.
    ''' Otherwise ModifyRead is the form name. The first ReadExecute argument is true only when a
    ''' report row was passed.
    ''' </summary>
    Private Function IRecord_FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements HeroClass._Interface.IRecord.FetchData
        Dim objSendDataSet As HeroClass.ReferralDataSet = mobjDataSet.Copy
        If Not objDataRow Is Nothing AndAlso Len(CType(objDataRow, HeroClass.ReportsDataSet.Report).Override) Then
            Dim objReadDataSet As New HeroClass.ReferralDataSet
            objSendDataSet.Referrals(0).ModifyRead = CType(objDataRow, HeroClass.ReportsDataSet.Report).Override
            Return Utility.ReadExecute(Not (objDataRow Is Nothing), HeroClass.HeroMessage.DataSetName.ReferralDataSet, objSendDataSet, HeroClass.HeroMessage.DataSetName.ReferralDataSet, HeroClass.HeroMessage.OperationTypes.Read, Me.Text, "")
        End If
        objSendDataSet.Referrals(0).ModifyRead = Me.Name
        Return Utility.ReadExecute(Not (objDataRow Is Nothing), HeroClass.HeroMessage.DataSetName.ReferralDataSet, objSendDataSet, HeroClass.HeroMessage.DataSetName.ReferralDataSet, HeroClass.HeroMessage.OperationTypes.Read, "", "")
    End Function
    Private Function IRecord_OkCOpy() As Boolean Implements HeroClass._Interface.IRecord.OkCOpy
        Return True
    End Function
    Private Function IRecord_OkDelete() As Boolean Implements HeroClass._Interface.IRecord.OkDelete
        Return Utility.OkDeleteExecute(mobjDataSet)
    End Function
    ''' <summary>
    ''' Prints only records that already have a referral row, passing the referred provider to the
    ''' report; new records get a warning instead. The result is True in both cases.
    ''' </summary>
    Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements HeroClass._Interface.IRecord.Print
        If mobjDataSet.Referrals.Count Then
            Utility.PrintExecute(intPrintType, Me.Name, Me, #12/30/1899#, #12/30/1899#, "", "", mobjReferredDataSet)
        Else
            MsgBox("New record.  Please save it before running a report.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Adds a User row and, when the proxy has a domain, a Domain row to the load copy's first
    ''' referral before writing. On success it raises Save and Communication notifications, takes
    ''' the returned data set as the record, and refreshes the tree. When the write fails, the
    ''' function returns its default False.
    ''' </summary>
    Private Function IRecord_Save() As Boolean Implements HeroClass._Interface.IRecord.Save
        If mobjLoadDataSet.Referrals.Count Then
            Dim objReferral As HeroClass.ReferralDataSet.Referral = mobjLoadDataSet.Referrals(0)
            Dim objUser As HeroClass.ReferralDataSet.User = mobjLoadDataSet.Users.NewUser
            objUser.SetParentRow(objReferral)
            mobjLoadDataSet.Users.AddUser(objUser)
            objUser.Code = HeroClass.Proxy.User
            objUser.CodeTable = "USER"
            If Len(HeroClass.Proxy.Domain) Then
                Dim objDomain As HeroClass.ReferralDataSet.Domain = mobjLoadDataSet.Domains.NewDomain
                objDomain.SetParentRow(objReferral)
                mobjLoadDataSet.Domains.AddDomain(objDomain)
                objDomain.Code = HeroClass.Proxy.Domain
                objDomain.CodeTable = "DOMAIN"
            End If
        End If
        Dim objReturnDataSet As System.Data.DataSet = mobjDataSet
        ' objReturnDataSet starts as the current record and is taken as the new record after the
        ' call reports success.
        If Utility.WriteExecute(HeroClass.HeroMessage.DataSetName.ReferralDataSet, mobjLoadDataSet, Me, Nothing, objReturnDataSet, mblnOverRide, Nothing, 0, False, 0, Nothing, False) Then
            HeroApplication.Notify(CType(HeroClass.Log.EventType.Save, Integer), objReturnDataSet, mobjDataSet)
            HeroApplication.Notify(CType(HeroClass.Log.EventType.Communication, Integer), objReturnDataSet, mobjDataSet)
            mobjDataSet = CType(objReturnDataSet, HeroClass.ReferralDataSet)
            HeroApplication.RefreshTree(Me)
            Return True
        End If
    End Function
    ''' <summary>
    ''' Replaces the record with an empty data set but leaves the controls as they are. The next
    ''' Compare therefore builds a new referral row with a new GUID from the current values.
    ''' </summary>
    Private Sub IRecord_Copy() Implements HeroClass._Interface.IRecord.Copy
        mobjDataSet = New HeroClass.ReferralDataSet
        mobjDataSet.EnforceConstraints = False
        HeroApplication.RefreshTree(Me)
    End Sub
    ''' <summary>
    ''' Passes the current record to the shell's refresh routine through the IData getter.
    ''' </summary>
    Private Sub IRecord_Refresh() Implements HeroClass._Interface.IRecord.Refresh
        Utility.RefreshExecute(IData_DataSet, Me)
    End Sub
    ''' <summary>
    ''' Discards edits by redisplaying mobjDataSet through the private DataSet setter.
    ''' </summary>
    Private Sub IRecord_Undo() Implements HeroClass._Interface.IRecord.Undo
        DataSet = Nothing
        HeroApplication.RefreshTree(Me)
    End Sub
    ''' <summary>
    ''' Lets the print code tick the Printed box; LoadDataSet then stores the box's state in the
    ''' referral's Printed field.
    ''' </summary>
    Private WriteOnly Property IPrinted_Printed() As Boolean Implements HeroClass._Interface.IPrinted.Printed
        Set(ByVal blnPrinted As Boolean)
            chkPrinted.Checked = blnPrinted
        End Set
    End Property
    ''' <summary>
    ''' Asks the shell whether to cancel as if closing, for example over unsaved changes. If not
    ''' cancelled, it sets Nothing through IData, which re-reads an empty referral and redisplays
    ''' it.
    ''' </summary>
    Private Sub mnuNewReferral_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not HeroApplication.ClosingForm(Me) Then
            IData_Clear()
            CType(Me, HeroClass._Interface.IData).DataSet = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Opens the patient in a Patient form on a copy, so changes there do not affect this form's
    ''' patient data set.
    ''' </summary>
    Private Sub mnuPatient_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not mobjPatientDataSet Is Nothing Then HeroApplication.LoadForm(New Patient(), mobjPatientDataSet.Copy)
    End Sub
    Private Sub mnuAudioRewind_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If btnRewind.Enabled Then AudioRewind()
    End Sub
    ''' <summary>
    ''' A menu shortcut does not toggle the toolbar button the way a click does, so Pushed is
    ''' flipped here before AudioPlay reads it.
    ''' </summary>
    Private Sub mnuAudioPlay_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If btnPlay.Enabled Then
            btnPlay.Pushed = Not btnPlay.Pushed
            AudioPlay()
        End If
    End Sub
    ''' <summary>
    ''' Flips Pushed for the same reason, so AudioRecord sees the button as if it had been clicked.
    ''' </summary>
    Private Sub mnuAudioRecord_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If btnRecord.Enabled Then
            btnRecord.Pushed = Not btnRecord.Pushed
            AudioRecord()
        End If
    End Sub
    Private Sub mnuAudioDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        AudioDelete()
    End Sub
    ''' <summary>
    ''' Raised when playback reaches the end; resetting mintBlock makes the next play start from the
    ''' first block.
    ''' </summary>
    Private Sub mobjWaveOut_Done() Handles mobjWaveOut.Done
        AudioDone()
        mintBlock = 0
    End Sub
    ''' <summary>
    ''' Releases the player and puts the playback buttons back in their idle state; AudioRecord and
    ''' playback errors use it too.
    ''' </summary>
    Private Sub AudioDone()
        If Not mobjWaveOut Is Nothing Then
            mobjWaveOut.Dispose()
            mobjWaveOut = Nothing
        End If
        btnRewind.Enabled = False
        btnPlay.Pushed = False
    End Sub
    ''' <summary>
    ''' Restarts playback one block before the player's current block, or at block 0 when already
    ''' there. For example, a current block of 3 replays from block 2.
    ''' </summary>
    Private Sub AudioRewind()
        Dim intBlockRewind As Integer = mobjWaveOut.Block()
        mobjWaveOut.Dispose()
        mobjWaveOut = New HeroControl.WaveOut
        mobjWaveOut.Play(mobjWaves, IIf(intBlockRewind = 0, 0, intBlockRewind - 1), 1)
        btnPlay.Pushed = True
    End Sub
    ''' <summary>
    ''' With no player, it creates one and starts at mintBlock. Playback fails when there is no
    ''' output device or Play returns True; on failure the player is released and Play is disabled.
    ''' With a player already running, the button state chooses between pause and resume.
    ''' </summary>
    Private Sub AudioPlay()
        If mobjWaveOut Is Nothing Then
            mobjWaveOut = New HeroControl.WaveOut
            If mobjWaveOut.NumDevices() < 1 OrElse mobjWaveOut.Play(mobjWaves, mintBlock, 1) Then
                mobjWaveOut_Done()
                btnPlay.Enabled = False
            Else
                btnRewind.Enabled = True
                ToolsEnable(True)
            End If
        Else
            If btnPlay.Pushed Then
                mobjWaveOut.Unpause()
            Else
                mobjWaveOut.Pause()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Always stops playback first. Starting a recording sets mintBlock to the existing block
    ''' count, so later playback begins at the new blocks. Stopping, whether by the button or by
    ''' blnForceStop, appends the recorded blocks to mobjWaves and enables playback when any blocks
    ''' exist.
    ''' </summary>
    Private Sub AudioRecord(Optional ByVal blnForceStop As Boolean = False)
        AudioDone()
        If Not mobjWaves Is Nothing And Not blnForceStop Then
            mintBlock = mobjWaves.Count
        Else
            mintBlock = 0
        End If
        If btnRecord.Pushed And Not blnForceStop Then
            mobjWaveIn = New HeroControl.WaveIn
            ' Any of these calls returning True is treated as failure, or a missing input device;
            ' Record is then disabled and unpushed so the button does not stay stuck down.
            If mobjWaveIn.NumDevices() < 1 OrElse mobjWaveIn.Preload() OrElse mobjWaveIn.Start() Then
                mobjWaveIn.Dispose()
                mobjWaveIn = Nothing
                btnRecord.Pushed = False
                btnRecord.Enabled = False
            Else
                ' Play and Delete stay disabled while recording so the wave list is not used until
                ' the new blocks are saved.
                ToolsEnable(False)
            End If
        ElseIf Not mobjWaveIn Is Nothing And (Not btnRecord.Pushed Or blnForceStop) Then
            btnRecord.Pushed = False
            mobjWaveIn.StopRecord()
            ' The recorder returns the wave list with its blocks added, which replaces mobjWaves.
            mobjWaves = mobjWaveIn.Save(mobjWaves, 1)
            mobjWaveIn.Dispose()
            mobjWaveIn = Nothing
            ToolsEnable(Not mobjWaves Is Nothing)
        End If
    End Sub
    ''' <summary>
    ''' After confirmation, it stops playback and drops every block. The next save then leaves all
    ''' stored audio items marked deleted.
    ''' </summary>
    Private Sub AudioDelete()
        If MsgBoxResult.Yes = MsgBox("Delete recording.  Are you sure?", MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.YesNo, Me.Text) Then
            mobjWaveOut_Done()
            mobjWaves = Nothing
            ToolsEnable(False)
        End If
    End Sub
End Class
