' A Windows Forms editor for one scheduled appointment that moves data between an
' AppointmentDataSet and its controls in both directions. Loading goes through IData_DataSet,
' which reads the record; the private DataSet setter then spreads its rows into separate patient,
' provider, referring-provider and type data sets held in fields. Saving runs the other way:
' Compare copies mobjDataSet into mobjLoadDataSet, and IData_LoadDataSet writes the controls and
' those side data sets back into the copy, which Save and Delete then use. Per-user defaults for
' date, status and referring-from-patient come from a registry key under the current user and form
' name, and a site number comes from a machine-wide key. An asynchronous proxy read fills in a
' default referring provider from the chosen patient, and its result is marshalled back to the UI
' thread.
Option Strict On
Option Explicit On 

Imports HeroClass

Partial Public Class Appointment
    Implements _Interface.IData
    Implements _Interface.IDatas
    Implements _Interface.IDefault
    Implements _Interface.IPatient
    Implements _Interface.IRecord

    ''' <summary>
    ''' InitializeComponent must run before any control is touched. The data-set fields stay Nothing
    ''' until Load or an IData assignment fills them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Public "

    ''' <summary>
    ''' Setting writes the same value into both pickers, so dtpDate carries the day and dtpTime the
    ''' time of day, which IData_LoadDataSet later recombines. Getting returns only dtpDate.Value,
    ''' whose time part is whatever was last assigned to that picker, not the time shown in dtpTime.
    ''' </summary>
    Public Property _Date() As Date
        Get
            Return Me.dtpDate.Value
        End Get
        Set(ByVal Value As Date)
            Me.dtpDate.Value = Value
            Me.dtpTime.Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Prefixing "0" makes an empty box read as 0 and leaves digits unchanged: "45" becomes "045"
    ''' and returns 45. txtDuration_KeyPress keeps the box to digits, but a digit string too large
    ''' for Integer still makes CInt throw.
    ''' </summary>
    Public Property Duration() As Integer
        Get
            Return CInt("0" & Me.txtDuration.Text)
        End Get
        Set(ByVal value As Integer)
            Me.txtDuration.Text = CStr(value)
        End Set
    End Property

    ''' <summary>
    ''' Assigning a provider set also rewrites lblProvider. The referring provider and its label are
    ''' not touched.
    ''' </summary>
    Public Property ProviderDataSet() As HeroClass.ProviderDataSet
        Get
            Return Me.mobjProviderDataSet
        End Get
        Set(ByVal Value As HeroClass.ProviderDataSet)
            Me.mobjProviderDataSet = Value
            DisplayProvider(Me.mobjProviderDataSet, False)
        End Set
    End Property

    ''' <summary>
    ''' Assigning the type set rebuilds txtType through DisplayType, and Nothing empties the box.
    ''' </summary>
    Public Property Type() As HeroClass.CodeComplexDataSet
        Get
            Return Me.mobjTypeDataSet
        End Get
        Set(ByVal Value As HeroClass.CodeComplexDataSet)
            Me.mobjTypeDataSet = Value

            DisplayType()
        End Set
    End Property

#End Region

#Region " Private "

    ''' <summary>
    ''' Each read opens, creating it if absent, a writable subkey named from Proxy.User and this
    ''' form's Name, so defaults are kept separately per user and per form. Every get returns a
    ''' newly opened key that the caller must close or dispose, as DefaultFromPatient,
    ''' objProxyInvoke and the DataSet setter do.
    ''' </summary>
    Private ReadOnly Property RegistryKeyDefault() As Microsoft.Win32.RegistryKey
        Get
            Dim strBuffer As String

            strBuffer = "Software\Soldevo\HEROCMS\Default\" & Proxy.User & "\" & Me.Name

            Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey(strBuffer)
        End Get
    End Property
    ''' <summary>
    ''' Opens the machine-wide application key read-only. DataSetSub, IData_LoadDataSet and
    ''' LoadDataSetSub read its SiteNo value to stamp the site namespace on the role and appointment
    ''' rows they create.
    ''' </summary>
    Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            Const StrBuffer As String = "Software\Soldevo\HEROCMS\"

            Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey(StrBuffer)
        End Get
    End Property

    ''' <summary>
    ''' Hands the whole appointment set to the Recurrent dialog through IData by reference, so
    ''' whatever that dialog does with it acts on this form's current record.
    ''' </summary>
    Private Sub Recurrent()
        Dim objRecurrent As New Recurrent

        DirectCast(objRecurrent, _Interface.IData).DataSet = Me.mobjDataSet

        objRecurrent.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Recurrence needs a stored appointment. The DataSet setter disables the button and re-enables
    ''' it only when an Appointment row exists, and Save passes its own result here.
    ''' </summary>
    Public Sub ToolsEnable(ByVal blnEnable As Boolean)
        Me.btnRecurrent.Enabled = blnEnable
    End Sub

    'Bottons on Tool Bar
    Private Enum ToolBarIndex
        ''' <summary>
        ''' Values are the buttons' positions in tlbMain with separators counted, because the click
        ''' handler matches on Buttons.IndexOf. Inserting or moving a toolbar button needs the same
        ''' change here.
        ''' </summary>
        NewAppointment
        OpenAppointment
        Separator0
        Save
        SaveAndClose
        Separator1
        Patient
        LookUp
        Separator2
        Recurrent
    End Enum
    Private Sub tlbMain_ButtonClick(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) _
            Handles tlbMain.ButtonClick
        ' Separator positions have no Case, so clicking them does nothing. Save and SaveAndClose
        ' are handed to HeroApplication rather than run on this form directly.
        Select Case Me.tlbMain.Buttons.IndexOf(e.Button)
            Case ToolBarIndex.NewAppointment
                Me.mnuNewAppointment_Click(Me, Nothing)
            Case ToolBarIndex.OpenAppointment
                Me.mnuOpenAppointment_Click(Me, Nothing)
            Case ToolBarIndex.Save
                HeroApplication.Save()
            Case ToolBarIndex.SaveAndClose
                HeroApplication.SaveAndClose()
            Case ToolBarIndex.Patient
                Me.mnuPatient_Click(Me, Nothing)
            Case ToolBarIndex.LookUp
                Me.mnuLookUp_Click(Me, Nothing)
            Case ToolBarIndex.Recurrent
                Recurrent()
        End Select
    End Sub

    ''' <summary>
    ''' Acts only when the per-user value named after cmdRefering plus "FromPatient" is set; a
    ''' missing value converts to False and sends nothing. It asks the proxy to turn a copy of the
    ''' chosen patient into a DefaultPatientDataSet and returns without waiting. The proxy object
    ''' itself is the async state, so ProxyCallback can call EndExecute on the same instance. The
    ''' key is closed whether or not a request went out.
    ''' </summary>
    Private Sub DefaultFromPatient()
        Dim objKey As Microsoft.Win32.RegistryKey = Me.RegistryKeyDefault
        If CBool(objKey.GetValue(Me.cmdRefering.Name & "FromPatient")) Then
            Dim objHeroMessage As New HeroClass.HeroMessage

            ' The message wraps a copy of the patient set, so later edits to mobjPatientDataSet do
            ' not change the request data.
            objHeroMessage.Data = New System.Xml.XmlDataDocument(Me.mobjPatientDataSet.Copy)
            objHeroMessage.InDataSet = HeroClass.HeroMessage.DataSetName.PatientDataSet
            objHeroMessage.RetDataSet = HeroClass.HeroMessage.DataSetName.DefaultPatientDataSet
            objHeroMessage.Operation = HeroClass.HeroMessage.OperationTypes.Read

            Dim objProxy As New HeroClass.Proxy

            objProxy.BeginExecute(objHeroMessage, AddressOf ProxyCallback, objProxy)
        End If
        objKey.Close()
    End Sub

    Private Sub cmdPatient_Click(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles cmdPatient.Click

        ' A cancelled search keeps the current patient. On OK the returned set replaces it, and
        ' DisplayPatient relabels and, for an appointment with no Appointment row yet, may start
        ' the default referring-provider request.
        Dim objFindPatient As New FindPatient

        If objFindPatient.ShowDialog(Me) = DialogResult.OK Then
            Me.mobjPatientDataSet = CType(DirectCast(objFindPatient, _Interface.IData).DataSet, PatientsDataSet)
            DisplayPatient()
        End If
        objFindPatient.Dispose()
    End Sub
    Private Sub cmdProvider_Click(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles cmdProvider.Click

        ' The field is passed ByRef, so ProviderSub replaces mobjProviderDataSet itself when the
        ' search is confirmed.
        ProviderSub(Me.mobjProviderDataSet, False)
    End Sub
    Private Sub cmdRefering_Click(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles cmdRefering.Click

        ' The field is passed ByRef, so a confirmed referring search replaces mobjReferingDataSet
        ' directly.
        ProviderSub(Me.mobjReferingDataSet, True)
    End Sub
    Private Sub lblPatient_DoubleClick(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles lblPatient.DoubleClick

        ' Same as the Patient menu item: it opens the patient form on a copy and does nothing
        ' while no patient is chosen.
        Me.mnuPatient_Click(Me, Nothing)
    End Sub
    Private Sub lblRefering_DoubleClick(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles lblRefering.DoubleClick

        If Not Me.mobjReferingDataSet Is Nothing Then
            ' The Provider form receives a copy, so edits made there do not alter the referring
            ' provider this appointment will save.
            HeroApplication.LoadForm(New Provider, Me.mobjReferingDataSet.Copy)
        End If
    End Sub

    Private Sub txtDuration_DoubleClick(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles txtDuration.DoubleClick

        ' Goes through mnuLookUp_Click, which opens the schedule finder unless the description or
        ' location box has focus.
        Me.mnuLookUp_Click(Me, Nothing)
    End Sub
    Private Sub txtDuration_KeyPress(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles txtDuration.KeyPress

        ' And binds tighter than Or, so this reads ((not backspace) And below "0") Or above "9".
        ' Digits and backspace pass and every other character is swallowed: "7" is kept, "a"
        ' (above "9") and "-" (below "0") are dropped, and backspace is kept because it fails the
        ' first test.
        e.Handled = (e.KeyChar <> ChrW(8)) And _
                    (e.KeyChar < "0") Or (e.KeyChar > "9")
    End Sub

    Private Sub txtType_TextChanged(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles txtType.TextChanged

        ' txtType is display-only. DisplayType rewrites it from mobjTypeDataSet, undoing any text
        ' change that did not come from the type data set.
        DisplayType()
    End Sub
    Private Sub txtType_DoubleClick(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles txtType.DoubleClick

        Dim objLookUp As _Interface.ILookUp

        ' The lookup starts from the current type set and the APPTTYPE lookup info, so the dialog
        ' receives the existing choice.
        objLookUp = New LookUpCode
        CType(objLookUp, LookUpCode).Wild = True
        DirectCast(objLookUp, _Interface.IData).DataSet = Me.mobjTypeDataSet
        objLookUp.LookUpInfo = Me.mobjTypeLookUpInfo

        If CType(objLookUp, Form).ShowDialog(Me) = DialogResult.OK Then
            Dim objCode As HeroClass.CodeComplexDataSet.Code
            Dim objCodeComplex As HeroClass.CodeComplexDataSet.CodeComplex
            Dim intDuration As Integer

            ' The dialog's data set replaces the type outright. If it returns Nothing, the type is
            ' cleared and DisplayType empties the box.
            Me.mobjTypeDataSet = CType(DirectCast(objLookUp, _Interface.IData).DataSet, CodeComplexDataSet)
            If Not Me.mobjTypeDataSet Is Nothing Then
                For Each objCode In Me.mobjTypeDataSet.Codes
                    ' The chosen description is copied onto every Code row, because DisplayType
                    ' and IData_LoadDataSet read Description from those rows.
                    objCode.Description = objLookUp.Description
                Next
                For Each objCodeComplex In Me.mobjTypeDataSet.CodeComplexes
                    ' Data1 of each code complex supplies a duration in the minutes txtDuration
                    ' uses. Zero leaves the current duration alone, and with several rows the last
                    ' nonzero one wins; for example Data1 = 30 puts "30" in the box.
                    intDuration = objCodeComplex.Data1
                    If intDuration <> 0 Then
                        Me.txtDuration.Text = CStr(intDuration)
                    End If
                Next
            End If
            DisplayType()
        End If

        CType(objLookUp, Form).Dispose()
    End Sub
    Private Sub txtType_KeyDown(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtType.KeyDown

        ' Delete cannot erase the text directly, so it opens the same lookup dialog instead.
        If e.KeyCode = Keys.Delete Then
            Me.txtType_DoubleClick(sender, Nothing)
        End If
    End Sub
    Private Sub txtType_KeyPress(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtType.KeyPress

        ' Any typed character opens the lookup, and marking it handled keeps the character out of
        ' the box, so the type changes only through the dialog.
        Me.txtType_DoubleClick(sender, Nothing)
        e.Handled = True
    End Sub


    Private Sub txtDescription_DoubleClick(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles txtDescription.DoubleClick

        Dim objLookUp As _Interface.ILookUp

        objLookUp = New LookUpCode
        CType(objLookUp, LookUpCode).Wild = True
        ' Uses the APPTRE lookup. An entry without a description still fills the box, with its
        ' code instead, and a cancel leaves the text as it was.
        objLookUp.LookUpInfo = Me.mobjReLookUpInfo

        If CType(objLookUp, Form).ShowDialog(Me) = DialogResult.OK Then
            If Len(objLookUp.Description) = 0 Then
                Me.txtDescription.Text = objLookUp.Code
            Else
                Me.txtDescription.Text = objLookUp.Description
            End If
        End If

        CType(objLookUp, Form).Dispose()
    End Sub
    Private Sub txtLocation_DoubleClick(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles txtLocation.DoubleClick

        Dim objLookUp As _Interface.ILookUp

        objLookUp = New LookUpCode
        CType(objLookUp, LookUpCode).Wild = True
        ' Works like the description lookup but on APPTLOCATION: the description if present,
        ' otherwise the code.
        objLookUp.LookUpInfo = Me.mobjLocationLookUpInfo

        If CType(objLookUp, Form).ShowDialog(Me) = DialogResult.OK Then
            If Len(objLookUp.Description) = 0 Then
                Me.txtLocation.Text = objLookUp.Code
            Else
                Me.txtLocation.Text = objLookUp.Description
            End If
        End If

        CType(objLookUp, Form).Dispose()
    End Sub


#Region " Proxy "
    ''' <summary>
    ''' Matches objProxyInvoke so that Control.Invoke can run it with the async result as its single
    ''' argument.
    ''' </summary>
    Private Delegate Sub ProxyInvoke(ByVal objAsyncResult As IAsyncResult)
    Private Sub ProxyCallback(ByVal objAsyncResult As System.IAsyncResult)
        Dim objArgs(0) As Object

        ' BeginExecute's callback may run off the UI thread, so the work is marshalled to the
        ' form's thread with Invoke, which waits until objProxyInvoke returns.
        objArgs(0) = objAsyncResult
        Me.Invoke(New ProxyInvoke(AddressOf objProxyInvoke), objArgs)
    End Sub
    Private Sub objProxyInvoke(ByVal objAsyncResult As System.IAsyncResult)
        ' A fresh set on each reply keeps rows from earlier requests out. Constraints are off so
        ' partial XML loads without key checks.
        Me.mobjDefaultPatientDataSet = New HeroClass.DefaultPatientDataSet
        Me.mobjDefaultPatientDataSet.EnforceConstraints = False

        Try
            ' EndExecute is called on the proxy carried as AsyncState, and its reply XML is read
            ' into the set. Any exception in this block is shown in a message box and ends the
            ' handler without touching the referring provider.
            Me.mobjDefaultPatientDataSet.ReadXml(New System.Xml.XmlNodeReader(CType(objAsyncResult.AsyncState, HeroClass.Proxy).EndExecute(objAsyncResult).Data))

            Dim objDataProcess As New HeroClass.DataProcess

            objDataProcess.UnClean(Me.mobjDefaultPatientDataSet, False)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
            Return
        End Try


        Dim objDefaultPatient As DefaultPatientDataSet.DefaultPatient
        Dim objRoleName As DefaultPatientDataSet.RoleName
        Dim objReferingName As ProviderDataSet.Name
        Dim objReferingProvider As ProviderDataSet.Provider
        Dim objReferingRole As ProviderDataSet.Role
        Dim objReferingRoleID As ProviderDataSet.RoleID
        Dim objReferingRoleType As ProviderDataSet.RoleType

        Dim objKey As Microsoft.Win32.RegistryKey = Me.RegistryKeyDefault
        ' The flag is checked again here. When it is now off, the reply stays in
        ' mobjDefaultPatientDataSet but is not applied.
        If CBool(objKey.GetValue(Me.cmdRefering.Name & "FromPatient")) Then

            ' Each RoleName builds a new one-provider set tagged with role type REF, so only the
            ' last RoleName survives. With no RoleName rows the referring provider ends up Nothing
            ' and DisplayProvider clears its label.
            Me.mobjReferingDataSet = Nothing
            For Each objRoleName In Me.mobjDefaultPatientDataSet.RoleNames
                Me.mobjReferingDataSet = New ProviderDataSet
                Me.mobjReferingDataSet.EnforceConstraints = False

                objReferingProvider = Me.mobjReferingDataSet.Providers.NewProvider
                Me.mobjReferingDataSet.Providers.AddProvider(objReferingProvider)
                objReferingRole = Me.mobjReferingDataSet.Roles.NewRole
                objReferingRole.SetParentRow(objReferingProvider)
                Me.mobjReferingDataSet.Roles.AddRole(objReferingRole)
                objReferingRoleID = Me.mobjReferingDataSet.RoleIDs.NewRoleID
                objReferingRoleID.SetParentRow(objReferingRole)
                Me.mobjReferingDataSet.RoleIDs.AddRoleID(objReferingRoleID)
                ' The role identifier comes from the DefaultPatient row, the last one if there are
                ' several, and SubIdentifier is blanked.
                For Each objDefaultPatient In Me.mobjDefaultPatientDataSet.DefaultPatients
                    objReferingRoleID.Identifier = objDefaultPatient.RoleIdentifier
                    objReferingRoleID.SubIdentifier = ""
                Next
                objReferingRoleType = Me.mobjReferingDataSet.RoleTypes.NewRoleType
                objReferingRoleType.SetParentRow(objReferingRole)
                Me.mobjReferingDataSet.RoleTypes.AddRoleType(objReferingRoleType)
                objReferingRoleType.Code = "REF"
                objReferingName = Me.mobjReferingDataSet.Names.NewName
                objReferingName.SetParentRow(objReferingProvider)
                Me.mobjReferingDataSet.Names.AddName(objReferingName)
                objReferingName.LastName = objRoleName.LastName
                objReferingName.FirstName = objRoleName.FirstName
            Next
            DisplayProvider(Me.mobjReferingDataSet, True)
        End If
        objKey.Close()
    End Sub
#End Region

    ''' <summary>
    ''' Builds the label as "Last, First", then " - " and the birth date unless it equals the
    ''' sentinel date literal also used to reset dtpTime, then " - " and the identifier for each ID
    ''' typed HealthNo. With several Name rows only the last is used. With no patient, strPatient
    ''' stays Nothing and the label is emptied.
    ''' </summary>
    Private Sub DisplayPatient()
        Dim strPatient As String
        Dim objName As HeroClass.PatientsDataSet.Name
        Dim objPatient As HeroClass.PatientsDataSet.Patient
        Dim objPatientID As HeroClass.PatientsDataSet.PatientID
        Dim objPatientRelation As System.Data.DataRelation
        Dim objPatientIDType As HeroClass.PatientsDataSet.PatientIDType

        If Not Me.mobjPatientDataSet Is Nothing Then
            For Each objName In Me.mobjPatientDataSet.Names
                strPatient = objName.LastName & ", " & objName.FirstName
            Next

            For Each objPatient In Me.mobjPatientDataSet.Patients
                If objPatient.BirthDate <> #12/30/1899# Then
                    strPatient = strPatient & " - " & CStr(objPatient.BirthDate)
                End If
            Next

            ' PatientIDs.ChildRelations(0) is taken as the link to PatientIDType rows. Like every
            ' ChildRelations index in this class, this depends on the order of relations in the
            ' typed data set.
            objPatientRelation = Me.mobjPatientDataSet.PatientIDs.ChildRelations(0)
            For Each objPatientID In Me.mobjPatientDataSet.PatientIDs
                Dim intIndex As Integer
                Dim objChildRows() As Data.DataRow = objPatientID.GetChildRows(objPatientRelation)
                For intIndex = 0 To objChildRows.Length - 1
                    objPatientIDType = DirectCast(objChildRows(intIndex), HeroClass.PatientsDataSet.PatientIDType)
                    If objPatientIDType.Code = "HealthNo" Then
                        strPatient = strPatient & " - " & objPatientID.Identifier
                    End If
                Next
            Next

            ' Only an appointment with no Appointment row yet triggers the default
            ' referring-provider request, so opening a stored appointment does not overwrite its
            ' referring provider.
            If Me.mobjDataSet.Appointments.Count = 0 Then
                Me.DefaultFromPatient()
            End If
        End If

        Me.lblPatient.Text = strPatient
    End Sub
    ''' <summary>
    ''' Label text is "Last, First" from the last Name row followed by " - identifier" for each
    ''' RoleID. One name and role ID 42 gives "Last, First - 42". A Nothing set empties the label,
    ''' and blnRefering chooses lblRefering over lblProvider.
    ''' </summary>
    Private Sub DisplayProvider(ByRef objDataSet As HeroClass.ProviderDataSet, ByVal blnRefering As Boolean)
        Dim strProvider As String
        Dim objName As HeroClass.ProviderDataSet.Name
        Dim objRoleID As HeroClass.ProviderDataSet.RoleID

        If Not objDataSet Is Nothing Then
            For Each objName In objDataSet.Names
                strProvider = objName.LastName & ", " & objName.FirstName
            Next
            For Each objRoleID In objDataSet.RoleIDs
                strProvider = strProvider & " - " & objRoleID.Identifier
            Next
        End If

        If Not blnRefering Then
            Me.lblProvider.Text = strProvider
        Else
            Me.lblRefering.Text = strProvider
        End If
    End Sub
    ''' <summary>
    ''' Shows the last Code row as "code - description", or only the code when the description is
    ''' empty. With no type set the box is emptied.
    ''' </summary>
    Private Sub DisplayType()
        Dim strType As String
        Dim objCode As HeroClass.CodeComplexDataSet.Code

        If Not Me.mobjTypeDataSet Is Nothing Then
            For Each objCode In Me.mobjTypeDataSet.Codes
                strType = objCode.Code
                If Len(objCode.Description) <> 0 Then
                    strType = strType & " - " & objCode.Description
                End If
            Next
        End If
        ' Set only when it differs: Mono raises TextChanged for the same text, which calls this again.
        If Me.txtType.Text <> strType Then Me.txtType.Text = strType
    End Sub
    ''' <summary>
    ''' A referring search opens empty with Refering set. A regular provider search is wild, sets
    ''' Referred and starts from the current provider. Callers pass the field itself ByRef, so OK
    ''' replaces mobjProviderDataSet or mobjReferingDataSet directly and Cancel leaves it unchanged.
    ''' </summary>
    Private Sub ProviderSub(ByRef objDataSet As HeroClass.ProviderDataSet, ByVal blnRefering As Boolean)
        Dim objFindProvider As New FindProvider

        objFindProvider.ProviderOnly = True
        If blnRefering Then
            objFindProvider.Refering = True
        Else
            objFindProvider.Wild = True
            objFindProvider.Referred = True
            DirectCast(objFindProvider, _Interface.IData).DataSet = objDataSet
        End If
        If objFindProvider.ShowDialog(Me) = DialogResult.OK Then
            objDataSet = CType(DirectCast(objFindProvider, _Interface.IData).DataSet, ProviderDataSet)
            DisplayProvider(objDataSet, blnRefering)
        End If
        objFindProvider.Dispose()
    End Sub
    Private Sub Appointment_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Closed tells the shell to drop this form.
        HeroApplication.CloseForm(Me)
    End Sub
    Private Sub Appointment_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing is cancelled whenever HeroApplication.ClosingForm returns True. The same call
        ' guards New Appointment and Open Appointment below.
        e.Cancel = HeroApplication.ClosingForm(Me)
    End Sub
    Private Sub Appointment_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'ContextMenu
        Me.ContextMenu = New System.Windows.Forms.ContextMenu
        ' These four items are added with the Ctrl+N, Ctrl+O, F8 and F9 shortcuts, and the loop
        ' that follows hides them so they take no room in the visible menu.
        Me.ContextMenu.MenuItems.Add(New System.Windows.Forms.MenuItem(Nothing, _
                        New System.EventHandler(AddressOf Me.mnuNewAppointment_Click), Shortcut.CtrlN))
        Me.ContextMenu.MenuItems.Add(New System.Windows.Forms.MenuItem(Nothing, _
                        New System.EventHandler(AddressOf Me.mnuOpenAppointment_Click), Shortcut.CtrlO))
        Me.ContextMenu.MenuItems.Add(New System.Windows.Forms.MenuItem(Nothing, _
            New System.EventHandler(AddressOf Me.mnuPatient_Click), Shortcut.F8))
        Me.ContextMenu.MenuItems.Add(New System.Windows.Forms.MenuItem(Nothing, _
                        New System.EventHandler(AddressOf Me.mnuLookUp_Click), Shortcut.F9))

        Dim menu As System.Windows.Forms.MenuItem
        For Each menu In Me.ContextMenu.MenuItems
            menu.Visible = False
        Next

        Dim menuItem As System.Windows.Forms.MenuItem
        'New
        Me.btnNew.DropDownMenu = New ContextMenu
        ' Each visible item goes into the form's context menu, and a clone goes into a toolbar
        ' drop-down. CloneMenu copies the text, shortcut and Click handler, so both entries run
        ' the same method.
        menuItem = New MenuItem("Patient", AddressOf Me.mnuNewPatient_Click, Shortcut.CtrlT)
        Me.ContextMenu.MenuItems.Add(menuItem)
        Me.btnNew.DropDownMenu.MenuItems.Add(menuItem.CloneMenu())
        menuItem = New MenuItem("-")
        Me.ContextMenu.MenuItems.Add(menuItem)
        Me.btnNew.DropDownMenu.MenuItems.Add(menuItem.CloneMenu())
        menuItem = New MenuItem("Appointment", AddressOf Me.mnuNewAppointment_Click, Shortcut.CtrlN)
        Me.ContextMenu.MenuItems.Add(menuItem)
        Me.btnNew.DropDownMenu.MenuItems.Add(menuItem.CloneMenu())
        menuItem = New MenuItem("-")
        Me.ContextMenu.MenuItems.Add(menuItem)
        Me.btnNew.DropDownMenu.MenuItems.Add(menuItem.CloneMenu())

        menuItem = New MenuItem("Type", AddressOf Me.mnuNewType_Click)
        Me.ContextMenu.MenuItems.Add(menuItem)
        Me.btnNew.DropDownMenu.MenuItems.Add(menuItem.CloneMenu())

        menuItem = New MenuItem("Re", AddressOf Me.mnuNewRe_Click)
        Me.ContextMenu.MenuItems.Add(menuItem)
        Me.btnNew.DropDownMenu.MenuItems.Add(menuItem.CloneMenu())

        menuItem = New MenuItem("Location", AddressOf Me.mnuNewLocation_Click)
        Me.ContextMenu.MenuItems.Add(menuItem)
        Me.btnNew.DropDownMenu.MenuItems.Add(menuItem.CloneMenu())

        'Open
        Me.btnOpen.DropDownMenu = New ContextMenu
        menuItem = New MenuItem("Appointment", AddressOf Me.mnuOpenAppointment_Click, Shortcut.CtrlO)
        Me.ContextMenu.MenuItems.Add(menuItem)
        Me.btnOpen.DropDownMenu.MenuItems.Add(menuItem.CloneMenu())

        menuItem = New MenuItem("Type", AddressOf Me.mnuOpenType_Click)
        Me.ContextMenu.MenuItems.Add(menuItem)
        Me.btnOpen.DropDownMenu.MenuItems.Add(menuItem.CloneMenu())

        menuItem = New MenuItem("Re", AddressOf Me.mnuOpenRe_Click)
        Me.ContextMenu.MenuItems.Add(menuItem)
        Me.btnOpen.DropDownMenu.MenuItems.Add(menuItem.CloneMenu())

        menuItem = New MenuItem("Location", AddressOf Me.mnuOpenLocation_Click)
        Me.ContextMenu.MenuItems.Add(menuItem)
        Me.btnOpen.DropDownMenu.MenuItems.Add(menuItem.CloneMenu())

        ' These lookup descriptors are shared by the double-click lookups and the New and Open
        ' menus, and each one names the code table the dialog reads. Only Type is marked IsColor
        ' and given a DataSet value.
        Me.mobjTypeLookUpInfo = New HeroControl.LookUpInfo
        Me.mobjTypeLookUpInfo.Name = "Type"
        Me.mobjTypeLookUpInfo.IsColor = True
        Me.mobjTypeLookUpInfo.Wild = True
        Me.mobjTypeLookUpInfo.DataSet = 23
        Me.mobjTypeLookUpInfo.CodeTable = "APPTTYPE"
        Me.mobjReLookUpInfo = New HeroControl.LookUpInfo
        Me.mobjReLookUpInfo.Name = "Re"
        Me.mobjReLookUpInfo.Wild = True
        Me.mobjReLookUpInfo.CodeTable = "APPTRE"
        Me.mobjLocationLookUpInfo = New HeroControl.LookUpInfo
        Me.mobjLocationLookUpInfo.Name = "Location"
        Me.mobjLocationLookUpInfo.Wild = True
        Me.mobjLocationLookUpInfo.CodeTable = "APPTLOCATION"
        ' A window that no read has filled starts as a new appointment.
        If Me.mobjDataSet Is Nothing Then IData_Clear() : Me.DataSet = Nothing
    End Sub
    Private Sub Appointment_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Labels stretch to the right edge less InsetLabel: a client width of 600 with
        ' lblPatient.Left at 100 gives 600 - 100 - 6 = 494. tpeNotes takes the full width and all
        ' height below its top.
        Me.lblPatient.Width = Me.ClientSize.Width - Me.lblPatient.Left - InsetLabel
        Me.lblProvider.Width = Me.lblPatient.Width
        Me.lblRefering.Width = Me.lblPatient.Width
        Me.pnlOther.Width = Me.ClientSize.Width
        Me.tpeNotes.Width = Me.ClientSize.Width

        Me.tpeNotes.Height = Me.ClientSize.Height - Me.tpeNotes.Top
        ' Only an MDI child reports its new size to the shell.
        If Not Me.MdiParent Is Nothing Then
            HeroApplication.ResizeForm(Me)
        End If
    End Sub

    ''' <summary>
    ''' Write-only refresh. The assigned value is ignored, and the controls, the side data sets and
    ''' the Recurrent button are rebuilt from mobjDataSet, so callers change mobjDataSet and then
    ''' write Me.DataSet = Nothing. It overwrites the patient, provider, referring and type fields,
    ''' discarding unsaved choices in them.
    ''' </summary>
    Private WriteOnly Property DataSet() As System.Data.DataSet
        Set(ByVal Value As System.Data.DataSet)
            Me.ToolsEnable(False)

            Using objKey As Microsoft.Win32.RegistryKey = Me.RegistryKeyDefault
                ' The date defaults to the date part of the saved per-user value, or to today.
                ' dtpTime gets the sentinel date literal, so its time starts at midnight.
                If Not objKey.GetValue(Me.dtpDate.Name) Is Nothing AndAlso Len(CType(objKey.GetValue(Me.dtpDate.Name), String)) <> 0 Then
                    Me.dtpDate.Value = CType(objKey.GetValue(Me.dtpDate.Name), Date).Date
                Else
                    Me.dtpDate.Value = Today
                End If
            End Using
            Me.dtpTime.Value = #12/30/1899#
            Me.txtDuration.Text = ""
            Me.txtDescription.Text = ""
            Me.txtLocation.Text = ""
            Me.tpeNotes.Data = ""

            Dim objAppointment As HeroClass.AppointmentDataSet.Appointment
            ' If any Appointment row exists, the Recurrent button is enabled and the row's values
            ' replace the defaults. With several rows the last wins.
            For Each objAppointment In Me.mobjDataSet.Appointments
                Me.ToolsEnable(True)
                Me.dtpDate.Value = objAppointment.BegDate
                Me.dtpTime.Value = objAppointment.BegDate
                ' Duration in whole minutes from the TimeSpan parts, with seconds dropped. A gap
                ' of 1 day 2 hours 15 minutes gives 1*1440 + 2*60 + 15 = 1575.
                Me.txtDuration.Text = CStr(objAppointment.EndDate.Subtract(objAppointment.BegDate).Days * 60 * 24 + objAppointment.EndDate.Subtract(objAppointment.BegDate).Hours * 60 + objAppointment.EndDate.Subtract(objAppointment.BegDate).Minutes)
                Me.txtDescription.Text = objAppointment.Description
                Me.txtLocation.Text = objAppointment.Location
                Me.tpeNotes.Data = objAppointment.Notes
            Next

            Dim objRelation As System.Data.DataRelation
            Dim objRelation0 As System.Data.DataRelation
            Dim objRelation1 As System.Data.DataRelation
            Dim objPatient As HeroClass.AppointmentDataSet.Patient
            Dim objPatientID As HeroClass.AppointmentDataSet.PatientID
            Dim objPatientIDType As HeroClass.AppointmentDataSet.PatientIDType
            Dim objPatientSite As HeroClass.AppointmentDataSet.PatientSite
            ' Rebuilds a PatientsDataSet from the first appointment Patient only. It gets one
            ' LocalGuid ID carrying the site namespace and an extra PatientID for each HealthNo ID
            ' found, the shape that DisplayPatient and IData_LoadDataSet read back.
            Me.mobjPatientDataSet = Nothing
            If Me.mobjDataSet.Patients.Count <> 0 Then
                Me.mobjPatientDataSet = New HeroClass.PatientsDataSet
                Me.mobjPatientDataSet.EnforceConstraints = False
                Dim objPatients As HeroClass.PatientsDataSet.Patient = Me.mobjPatientDataSet.Patients.NewPatient
                Me.mobjPatientDataSet.Patients.AddPatient(objPatients)
                objPatient = Me.mobjDataSet.Patients(0)
                objPatients.BirthDate = objPatient.BirthDate
                Dim objPatientIDs As HeroClass.PatientsDataSet.PatientID = Me.mobjPatientDataSet.PatientIDs.NewPatientID
                objPatientIDs.SetParentRow(objPatients)
                Me.mobjPatientDataSet.PatientIDs.AddPatientID(objPatientIDs)
                Dim objPatientIDTypes As HeroClass.PatientsDataSet.PatientIDType = Me.mobjPatientDataSet.PatientIDTypes.NewPatientIDType
                objPatientIDTypes.SetParentRow(objPatientIDs)
                Me.mobjPatientDataSet.PatientIDTypes.AddPatientIDType(objPatientIDTypes)
                objPatientIDTypes.Code = "LocalGuid"
                Dim objPatientIDSites As HeroClass.PatientsDataSet.PatientIDSite = Me.mobjPatientDataSet.PatientIDSites.NewPatientIDSite
                objPatientIDSites.SetParentRow(objPatientIDs)
                Me.mobjPatientDataSet.PatientIDSites.AddPatientIDSite(objPatientIDSites)
                objPatientIDSites.Universe = "SITENO"
                ' Patients.ChildRelations(0) and (1) are taken as the PatientID and PatientName
                ' links, and PatientIDs.ChildRelations(1) and (2) as the ID-type and site links,
                ' all by their position in AppointmentDataSet.
                objRelation = Me.mobjDataSet.Patients.ChildRelations(0)
                objRelation0 = Me.mobjDataSet.PatientIDs.ChildRelations(1)
                objRelation1 = Me.mobjDataSet.PatientIDs.ChildRelations(2)
                For Each objPatientID In objPatient.GetChildRows(objRelation)
                    For Each objPatientIDType In objPatientID.GetChildRows(objRelation0)
                        If objPatientIDType.Code = "LocalGuid" Then
                            objPatientIDs.Identifier = objPatientID.Identifier
                            For Each objPatientSite In objPatientID.GetChildRows(objRelation1)
                                objPatientIDSites._NameSpace = objPatientSite._NameSpace
                            Next
                        End If
                        If objPatientIDType.Code = "HealthNo" Then
                            Dim objPatientIDs1 As HeroClass.PatientsDataSet.PatientID = Me.mobjPatientDataSet.PatientIDs.NewPatientID
                            objPatientIDs1.SetParentRow(objPatients)
                            Me.mobjPatientDataSet.PatientIDs.AddPatientID(objPatientIDs1)
                            Dim objPatientIDTypes1 As HeroClass.PatientsDataSet.PatientIDType = Me.mobjPatientDataSet.PatientIDTypes.NewPatientIDType
                            objPatientIDTypes1.SetParentRow(objPatientIDs1)
                            Me.mobjPatientDataSet.PatientIDTypes.AddPatientIDType(objPatientIDTypes1)
                            objPatientIDTypes1.Code = "HealthNo"
                            objPatientIDs1.Identifier = objPatientID.Identifier
                        End If
                    Next
                Next
                Dim objNames As HeroClass.PatientsDataSet.Name = Me.mobjPatientDataSet.Names.NewName
                objNames.SetParentRow(objPatients)
                Me.mobjPatientDataSet.Names.AddName(objNames)
                Dim objPatientName As HeroClass.AppointmentDataSet.PatientName
                objRelation1 = Me.mobjDataSet.Patients.ChildRelations(1)
                For Each objPatientName In objPatient.GetChildRows(objRelation1)
                    objNames.FirstName = objPatientName.FirstName
                    objNames.LastName = objPatientName.LastName
                Next
            End If
            Me.DisplayPatient()

            ' The provider starts as HeroApplication.Provider and the referring provider as
            ' Nothing. Only the first two Role rows are examined, and DataSetSub routes each one
            ' by its role type.
            Me.mobjProviderDataSet = HeroApplication.Provider
            Me.mobjReferingDataSet = Nothing
            If Me.mobjDataSet.Roles.Count <> 0 Then
                Me.DataSetSub(Me.mobjDataSet.Roles(0))
            End If
            If Me.mobjDataSet.Roles.Count > 1 Then
                Me.DataSetSub(Me.mobjDataSet.Roles(1))
            End If
            Me.DisplayProvider(Me.mobjProviderDataSet, False)
            Me.DisplayProvider(Me.mobjReferingDataSet, True)

            Dim objType As HeroClass.AppointmentDataSet.Type
            Me.mobjTypeDataSet = Nothing
            ' Each Type row becomes a one-code CodeComplexDataSet. With several rows only the last
            ' remains, and with none the type is Nothing.
            For Each objType In Me.mobjDataSet.Types
                Me.mobjTypeDataSet = New HeroClass.CodeComplexDataSet
                Me.mobjTypeDataSet.EnforceConstraints = False
                Dim objCodes As HeroClass.CodeComplexDataSet.Code = Me.mobjTypeDataSet.Codes.NewCode
                Me.mobjTypeDataSet.Codes.AddCode(objCodes)
                objCodes.Code = objType.Code
                objCodes.Description = objType.Description
                objCodes.CodeTable = objType.CodeTable
            Next
            Me.DisplayType()
            Using objKey As Microsoft.Win32.RegistryKey = Me.RegistryKeyDefault
                ' The status default is the saved per-user text, or else index DefaultIndexStatus,
                ' and a stored Status row then overrides it. Priority has no saved default, only
                ' DefaultIndexPriority, which a stored Priority row likewise overrides.
                If Not objKey.GetValue(Me.cboStatus.Name) Is Nothing AndAlso Len(CType(objKey.GetValue(Me.cboStatus.Name), String)) <> 0 Then
                    Me.cboStatus.Text = CType(objKey.GetValue(Me.cboStatus.Name), String)
                Else
                    Me.cboStatus.SelectedIndex = DefaultIndexStatus
                End If
            End Using
            Dim objStatus As HeroClass.AppointmentDataSet.Status
            For Each objStatus In Me.mobjDataSet.Statuses
                Me.cboStatus.Text = objStatus.Code
            Next
            Me.cboPriority.SelectedIndex = DefaultIndexPriority
            Dim objPriority As HeroClass.AppointmentDataSet.Priority
            For Each objPriority In Me.mobjDataSet.Priorities
                Me.cboPriority.Text = objPriority.Code
            Next
        End Set
    End Property

    ''' <summary>
    ''' Converts one appointment Role, with its IDs, type and name, into a standalone one-provider
    ''' ProviderDataSet stamped with the local SiteNo. The set goes to mobjReferingDataSet when the
    ''' role type is REF and to mobjProviderDataSet otherwise, and a role without a RoleType row is
    ''' not stored. Only a reference is stored, so the Name row added after the assignment still
    ''' appears in it.
    ''' </summary>
    Private Sub DataSetSub(ByVal objFindRole As HeroClass.AppointmentDataSet.Role)
        Dim objRoleID As HeroClass.AppointmentDataSet.RoleID
        Dim objRelation As System.Data.DataRelation
        Dim objRoleName As HeroClass.AppointmentDataSet.RoleName
        Dim objRelation1 As System.Data.DataRelation
        Dim objRoleType As HeroClass.AppointmentDataSet.RoleType
        Dim objRelation2 As System.Data.DataRelation
        Dim objProviderDataSet As New HeroClass.ProviderDataSet

        objProviderDataSet.EnforceConstraints = False
        Dim objProviders As HeroClass.ProviderDataSet.Provider = objProviderDataSet.Providers.NewProvider
        objProviderDataSet.Providers.AddProvider(objProviders)
        Dim objRoles As HeroClass.ProviderDataSet.Role = objProviderDataSet.Roles.NewRole
        objRoles.SetParentRow(objProviders)
        objProviderDataSet.Roles.AddRole(objRoles)
        Dim objRoleSites As HeroClass.ProviderDataSet.RoleSite = objProviderDataSet.RoleSites.NewRoleSite
        objRoleSites.SetParentRow(objRoles)
        objProviderDataSet.RoleSites.AddRoleSite(objRoleSites)
        Using objKey As Microsoft.Win32.RegistryKey = Me.RegistryKeyLocalMachine
            objRoleSites._NameSpace = CType(objKey.GetValue("SiteNo"), String)
        End Using
        Dim objRoleIDs As HeroClass.ProviderDataSet.RoleID = objProviderDataSet.RoleIDs.NewRoleID
        objRoleIDs.SetParentRow(objRoles)
        objProviderDataSet.RoleIDs.AddRoleID(objRoleIDs)
        ' Roles.ChildRelations(0), (1) and (2) are taken as the RoleID, RoleType and RoleName
        ' links. Where several child rows exist, the last one's values remain.
        objRelation = Me.mobjDataSet.Roles.ChildRelations(0)
        For Each objRoleID In objFindRole.GetChildRows(objRelation)
            objRoleIDs.Identifier = objRoleID.Identifier
            objRoleIDs.SubIdentifier = objRoleID.SubIdentifier
        Next
        Dim objRoleTypes As HeroClass.ProviderDataSet.RoleType = objProviderDataSet.RoleTypes.NewRoleType
        objRoleTypes.SetParentRow(objRoles)
        objProviderDataSet.RoleTypes.AddRoleType(objRoleTypes)
        objRelation2 = Me.mobjDataSet.Roles.ChildRelations(1)
        For Each objRoleType In objFindRole.GetChildRows(objRelation2)
            objRoleTypes.Code = objRoleType.Code
            If objRoleTypes.Code = "REF" Then
                Me.mobjReferingDataSet = objProviderDataSet
            Else
                Me.mobjProviderDataSet = objProviderDataSet
            End If
        Next
        Dim objNames As HeroClass.ProviderDataSet.Name = objProviderDataSet.Names.NewName
        objNames.SetParentRow(objProviders)
        objProviderDataSet.Names.AddName(objNames)
        objRelation1 = Me.mobjDataSet.Roles.ChildRelations(2)
        objNames.LastName = ""
        objNames.FirstName = ""
        For Each objRoleName In objFindRole.GetChildRows(objRelation1)
            objNames.LastName = objRoleName.LastName
            objNames.FirstName = objRoleName.FirstName
        Next
    End Sub
#End Region

#Region " Implements IData "

    ''' <summary>
    ''' Getting returns the loaded appointment set. Setting with a PatientsDataSet only preselects a
    ''' patient, and only when none is chosen yet. Any other set is the key for a read through the
    ''' Scheduling service that replaces mobjDataSet, after which the screen and the shell's tree
    ''' are refreshed.
    ''' </summary>
    Private Property IData_DataSet() As System.Data.DataSet Implements _Interface.IData.DataSet
        Get
            Return Me.mobjDataSet
        End Get
        Set(ByVal Value As System.Data.DataSet)
            If TypeOf Value Is HeroClass.PatientsDataSet Then
                If Me.mobjPatientDataSet Is Nothing Then
                    Me.mobjPatientDataSet = CType(Value, HeroClass.PatientsDataSet)
                    Me.DisplayPatient()
                End If
            Else
                Me.mobjDataSet = CType(Utility.ReadExecute(False, 1003, Value, HeroClass.DataBase.Hero, HeroClass.Service.Scheduling), HeroClass.AppointmentDataSet)

                Me.DataSet = Nothing

                HeroApplication.RefreshTree(Me)
            End If
        End Set
    End Property

    Private Sub IData_Clear() Implements _Interface.IData.Clear
        ' Installs an empty appointment set without constraint checks. Screen fields keep their
        ' values until the DataSet setter runs.
        Me.mobjDataSet = New HeroClass.AppointmentDataSet
        Me.mobjDataSet.EnforceConstraints = False
    End Sub

    ''' <summary>
    ''' Writes the screen into objDataSet, which is the copy Compare made. An existing first
    ''' Appointment row is updated; an empty set gets a new Appointment with a fresh GUID number,
    ''' the local site, and Status and Priority rows. blnChange records whether anything worth
    ''' saving is present, and if nothing is, RejectChanges undoes every pending change, so a blank
    ''' new appointment adds no rows.
    ''' </summary>
    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements _Interface.IData.LoadDataSet
        Dim objLoadDataSet As HeroClass.AppointmentDataSet = CType(objDataSet, HeroClass.AppointmentDataSet)

        Dim blnChange As Boolean
        Dim blnDelete As Boolean
        Dim blnPatientMatch As Boolean
        Dim objAppointment As HeroClass.AppointmentDataSet.Appointment
        If objLoadDataSet.Appointments.Count <> 0 Then
            objAppointment = objLoadDataSet.Appointments(0)
        Else
            objAppointment = objLoadDataSet.Appointments.NewAppointment
            objLoadDataSet.Appointments.AddAppointment(objAppointment)
            Dim objAppointmentNo As HeroClass.AppointmentDataSet.AppointmentNo = objLoadDataSet.AppointmentNos.NewAppointmentNo
            objAppointmentNo.SetParentRow(objAppointment)
            objLoadDataSet.AppointmentNos.AddAppointmentNo(objAppointmentNo)
            objAppointmentNo.Identifier = System.Guid.NewGuid.ToString
            Dim objSite As HeroClass.AppointmentDataSet.Site = objLoadDataSet.Sites.NewSite
            objSite.SetParentRow(objAppointmentNo)
            objLoadDataSet.Sites.AddSite(objSite)
            Using objKey As Microsoft.Win32.RegistryKey = Me.RegistryKeyLocalMachine
                objSite._NameSpace = CType(objKey.GetValue("SiteNo"), String)
            End Using
            objSite.Universe = "SITENO"
            Dim objStatus As HeroClass.AppointmentDataSet.Status = objLoadDataSet.Statuses.NewStatus
            objStatus.SetParentRow(objAppointment)
            objLoadDataSet.Statuses.AddStatus(objStatus)
            objStatus.CodeTable = "APPTSTATUS"
            Dim objPriority As HeroClass.AppointmentDataSet.Priority = objLoadDataSet.Priorities.NewPriority
            objPriority.SetParentRow(objAppointment)
            objLoadDataSet.Priorities.AddPriority(objPriority)
            objPriority.CodeTable = "APPTPRIORITY"
        End If
        ' BegDate joins the day from dtpDate with the time of day from dtpTime. EndDate adds the
        ' duration in minutes, so 14:30 with "45" ends at 15:15, and an empty box ends at the
        ' start time.
        objAppointment.BegDate = Me.dtpDate.Value.Date.Add(Me.dtpTime.Value.TimeOfDay)
        blnChange = (Len(RTrim(Me.txtDuration.Text)) <> 0) Or _
                    (Len(RTrim(Me.txtDescription.Text)) <> 0) Or _
                    (Len(RTrim(Me.txtLocation.Text)) <> 0) Or _
                    (Len(RTrim(Me.tpeNotes.Data)) <> 0)
        objAppointment.EndDate = objAppointment.BegDate.AddMinutes(CInt("0" & Me.txtDuration.Text))
        objAppointment.Description = RTrim(Me.txtDescription.Text)
        objAppointment.Location = RTrim(Me.txtLocation.Text)
        objAppointment.Notes = Me.tpeNotes.Data

        Dim objPatient As HeroClass.PatientsDataSet.Patient
        Dim objPatientID As HeroClass.PatientsDataSet.PatientID
        Dim strIdentifier As String
        Dim strNameSpace As String
        Dim objRelation As System.Data.DataRelation
        Dim objRelation0 As System.Data.DataRelation
        Dim objRelation1 As System.Data.DataRelation
        Dim objPatientIDType As HeroClass.PatientsDataSet.PatientIDType
        Dim objPatientIDSite As HeroClass.PatientsDataSet.PatientIDSite
        ' A chosen patient counts as a change. Its LocalGuid identifier and site namespace, the
        ' last found if there are several, are what the stored patients are matched against.
        If Not Me.mobjPatientDataSet Is Nothing Then
            blnChange = True
            objRelation = Me.mobjPatientDataSet.Patients.ChildRelations(0)
            objRelation0 = Me.mobjPatientDataSet.PatientIDs.ChildRelations(0)
            objRelation1 = Me.mobjPatientDataSet.PatientIDs.ChildRelations(1)
            For Each objPatient In Me.mobjPatientDataSet.Patients
                For Each objPatientID In objPatient.GetChildRows(objRelation)
                    For Each objPatientIDType In objPatientID.GetChildRows(objRelation0)
                        If objPatientIDType.Code = "LocalGuid" Then
                            strIdentifier = objPatientID.Identifier
                            For Each objPatientIDSite In objPatientID.GetChildRows(objRelation1)
                                strNameSpace = objPatientIDSite._NameSpace
                            Next
                        End If
                    Next
                Next
            Next
        End If
        Dim objRelation2 As System.Data.DataRelation = objLoadDataSet.Patients.ChildRelations(0)
        Dim objAllRelation As System.Data.DataRelation = objLoadDataSet.PatientIDs.ChildRelations(1)
        Dim objPatientIDType1 As HeroClass.AppointmentDataSet.PatientIDType
        Dim objPatientID1 As HeroClass.AppointmentDataSet.PatientID
        ' Each stored Patient row counts as a change. A row whose LocalGuid ID equals the chosen
        ' patient's is kept, and every other row has Deleted set, so changing or clearing the
        ' patient flags the old one. blnDelete records that a match was found.
        For Each objPatient1 As HeroClass.AppointmentDataSet.Patient In objLoadDataSet.Patients
            blnChange = True
            blnPatientMatch = False
            For Each objPatientID1 In objPatient1.GetChildRows(objRelation2)
                For Each objPatientIDType1 In objPatientID1.GetChildRows(objAllRelation)
                    If objPatientIDType1.Code = "LocalGuid" And strIdentifier = objPatientID1.Identifier Then
                        blnPatientMatch = True
                        blnDelete = True
                        Exit For
                    End If
                Next
                If blnPatientMatch Then
                    Exit For
                End If
            Next
            objPatient1.Deleted = Not blnPatientMatch
        Next
        ' With no matching stored patient, the chosen one is added with a GUID-universe assignor,
        ' a LocalGuid type, the site namespace and the last Name row. No HealthNo ID is written
        ' here.
        If Not Me.mobjPatientDataSet Is Nothing AndAlso Not blnDelete Then
            Dim objPatient2 As HeroClass.AppointmentDataSet.Patient = objLoadDataSet.Patients.NewPatient
            objPatient2.SetParentRow(objAppointment)
            objLoadDataSet.Patients.AddPatient(objPatient2)
            Dim objPatientID2 As HeroClass.AppointmentDataSet.PatientID = objLoadDataSet.PatientIDs.NewPatientID
            objPatientID2.SetParentRow(objPatient2)
            objLoadDataSet.PatientIDs.AddPatientID(objPatientID2)
            objPatientID2.Identifier = strIdentifier
            Dim objPatientAssignor As HeroClass.AppointmentDataSet.PatientAssignor = objLoadDataSet.PatientAssignors.NewPatientAssignor
            objPatientAssignor.SetParentRow(objPatientID2)
            objLoadDataSet.PatientAssignors.AddPatientAssignor(objPatientAssignor)
            objPatientAssignor.Universe = "GUID"
            Dim objPatientIDType2 As HeroClass.AppointmentDataSet.PatientIDType = objLoadDataSet.PatientIDTypes.NewPatientIDType
            objPatientIDType2.SetParentRow(objPatientID2)
            objLoadDataSet.PatientIDTypes.AddPatientIDType(objPatientIDType2)
            objPatientIDType2.Code = "LocalGuid"
            objPatientIDType2.CodeTable = "PATIENTIDTYPE"
            Dim objPatientSite As HeroClass.AppointmentDataSet.PatientSite = objLoadDataSet.PatientSites.NewPatientSite
            objPatientSite.SetParentRow(objPatientID2)
            objLoadDataSet.PatientSites.AddPatientSite(objPatientSite)
            objPatientSite._NameSpace = strNameSpace
            objPatientSite.Universe = "SITENO"
            Dim objPatientName As HeroClass.AppointmentDataSet.PatientName = objLoadDataSet.PatientNames.NewPatientName
            objPatientName.SetParentRow(objPatient2)
            objLoadDataSet.PatientNames.AddPatientName(objPatientName)
            Dim objName As HeroClass.PatientsDataSet.Name
            For Each objName In Me.mobjPatientDataSet.Names
                objPatientName.LastName = objName.LastName
                objPatientName.FirstName = objName.FirstName
            Next
        End If

        Dim objRole As HeroClass.AppointmentDataSet.Role
        ' Every existing role is flagged Deleted first. LoadDataSetSub then clears the flag on the
        ' role that still matches the provider, and after that on the one matching the referring
        ' provider, and adds a role where no match exists.
        For Each objRole In objLoadDataSet.Roles
            blnChange = True
            objRole.Deleted = True
        Next

        Me.LoadDataSetSub(Me.mobjProviderDataSet, objLoadDataSet)
        ' A chosen provider alone does not set blnChange, but a referring provider does.
        If Not Me.mobjReferingDataSet Is Nothing Then
            blnChange = True
        End If
        Me.LoadDataSetSub(Me.mobjReferingDataSet, objLoadDataSet)
        Dim objStatus1 As HeroClass.AppointmentDataSet.Status
        ' Status and Priority rows take the combo text. A set without such rows has none added
        ' here.
        For Each objStatus1 In objLoadDataSet.Statuses
            objStatus1.Code = CType(Me.cboStatus.Text, String)
        Next
        Dim objPriority1 As HeroClass.AppointmentDataSet.Priority
        For Each objPriority1 In objLoadDataSet.Priorities
            objPriority1.Code = CType(Me.cboPriority.Text, String)
        Next

        Dim objType As HeroClass.AppointmentDataSet.Type
        ' An existing Type row is reused, and a new one is created only when a type is chosen.
        ' With no type chosen, an existing row is blanked rather than removed.
        If objLoadDataSet.Types.Count <> 0 Then
            blnChange = True
            objType = objLoadDataSet.Types(0)
        ElseIf Not Me.mobjTypeDataSet Is Nothing Then
            objType = objLoadDataSet.Types.NewType
            objType.SetParentRow(objAppointment)
            objLoadDataSet.Types.AddType(objType)
        End If
        Dim objCode As HeroClass.CodeComplexDataSet.Code
        If Not Me.mobjTypeDataSet Is Nothing Then
            blnChange = True
            For Each objCode In Me.mobjTypeDataSet.Codes
                objType.Code = objCode.Code
                objType.Description = objCode.Description
                objType.CodeTable = objCode.CodeTable
            Next
        ElseIf Not objType Is Nothing Then
            objType.Code = ""
            objType.Description = ""
            objType.CodeTable = ""
        End If

        If Not blnChange Then
            objLoadDataSet.RejectChanges()
        End If
    End Sub
    ''' <summary>
    ''' Matches one provider set against the appointment's roles by the last RoleID identifier and
    ''' the last RoleType code. A role matching both loses its Deleted flag. If nothing matches and
    ''' a set was given, a new Role is added under the first Appointment with ID, type, name and the
    ''' local SiteNo. A referring set with ID 7 and type REF reuses a stored role with ID 7 and type
    ''' REF.
    ''' </summary>
    Private Sub LoadDataSetSub(ByVal objProviderDataSet As HeroClass.ProviderDataSet, ByVal objLoadDataSet As HeroClass.AppointmentDataSet)
        Dim blnFound As Boolean

        Dim strIdentifier As String
        Dim strType As String
        Dim objRoleID As HeroClass.ProviderDataSet.RoleID
        Dim objRoleType As HeroClass.ProviderDataSet.RoleType
        If Not objProviderDataSet Is Nothing Then
            For Each objRoleID In objProviderDataSet.RoleIDs
                strIdentifier = objRoleID.Identifier
            Next
            For Each objRoleType In objProviderDataSet.RoleTypes
                strType = objRoleType.Code
            Next
        End If

        Dim objRelation As System.Data.DataRelation = objLoadDataSet.Roles.ChildRelations(0)
        Dim objRelation0 As System.Data.DataRelation = objLoadDataSet.Roles.ChildRelations(1)
        Dim objRole As HeroClass.AppointmentDataSet.Role
        Dim objRoleID1 As HeroClass.AppointmentDataSet.RoleID
        Dim objRoleType1 As HeroClass.AppointmentDataSet.RoleType
        For Each objRole In objLoadDataSet.Roles()
            For Each objRoleID1 In objRole.GetChildRows(objRelation)
                If strIdentifier = objRoleID1.Identifier Then
                    For Each objRoleType1 In objRole.GetChildRows(objRelation0)
                        If strType = objRoleType1.Code Then
                            blnFound = True
                            objRole.Deleted = False
                            Exit For
                        End If
                    Next
                    If blnFound Then
                        Exit For
                    End If
                End If
            Next
        Next
        If Not objProviderDataSet Is Nothing AndAlso Not blnFound Then
            objRole = objLoadDataSet.Roles.NewRole
            objRole.SetParentRow(objLoadDataSet.Appointments(0))
            objLoadDataSet.Roles.AddRole(objRole)
            objRoleID1 = objLoadDataSet.RoleIDs.NewRoleID
            objRoleID1.SetParentRow(objRole)
            objLoadDataSet.RoleIDs.AddRoleID(objRoleID1)
            objRoleID1.Identifier = strIdentifier
            objRoleType1 = objLoadDataSet.RoleTypes.NewRoleType
            objRoleType1.SetParentRow(objRole)
            objLoadDataSet.RoleTypes.AddRoleType(objRoleType1)
            objRoleType1.Code = strType
            objRoleType1.CodeTable = "ROLETYPE"

            Dim objName As HeroClass.ProviderDataSet.Name
            Dim objRoleName As HeroClass.AppointmentDataSet.RoleName = objLoadDataSet.RoleNames.NewRoleName
            objRoleName.SetParentRow(objRole)
            objLoadDataSet.RoleNames.AddRoleName(objRoleName)
            For Each objName In objProviderDataSet.Names
                objRoleName.LastName = objName.LastName
                objRoleName.FirstName = objName.FirstName
            Next
            Dim objRoleSite As HeroClass.AppointmentDataSet.RoleSite = objLoadDataSet.RoleSites.NewRoleSite
            objRoleSite.SetParentRow(objRole)
            objLoadDataSet.RoleSites.AddRoleSite(objRoleSite)
            Using objKey As Microsoft.Win32.RegistryKey = Me.RegistryKeyLocalMachine
                objRoleSite._NameSpace = CType(objKey.GetValue("SiteNo"), String)
            End Using
        End If
    End Sub
#End Region

#Region " Implements IDatas "

    Private ReadOnly Property IDatas_DataSet() As System.Data.DataSet Implements _Interface.IDatas.DataSet
        Get
            ' Builds a key-only AppointmentsDataSet: one Appointment whose AppointmentNo holds the
            ' last stored identifier, or an empty set for an appointment with no Appointment row.
            ' FetchData and Refresh pass it on to name this record.
            Dim objDataSet As New HeroClass.AppointmentsDataSet
            Dim objAppointment As HeroClass.AppointmentsDataSet.Appointment
            Dim objAppointmentNo As HeroClass.AppointmentsDataSet.AppointmentNo
            Dim objAppointmentNos As HeroClass.AppointmentDataSet.AppointmentNo

            objDataSet.EnforceConstraints = False
            If Me.mobjDataSet.Appointments.Count <> 0 Then
                objAppointment = objDataSet.Appointments.NewAppointment
                objDataSet.Appointments.AddAppointment(objAppointment)
                objAppointmentNo = objDataSet.AppointmentNos.NewAppointmentNo
                objAppointmentNo.SetParentRow(objAppointment)
                objDataSet.AppointmentNos.AddAppointmentNo(objAppointmentNo)
                For Each objAppointmentNos In Me.mobjDataSet.AppointmentNos
                    objAppointmentNo.Identifier = objAppointmentNos.Identifier
                Next
            End If

            Return objDataSet
        End Get
    End Property

#End Region

#Region " Implements IDefault "

    ''' <summary>
    ''' Tells the caller which control's value to keep as a default. In the from-patient case, focus
    ''' must be on the referring button, and its name is returned through strKey with the value
    ''' True. Otherwise the focused date picker (its Value) or status combo (its text) is taken.
    ''' With no suitable focus, a hint listing the eligible fields is returned, worded by blnSet; on
    ''' success the function returns Nothing.
    ''' </summary>
    Private Function SetDefault(ByVal blnSet As Boolean, ByRef blnFromPatient As Boolean, ByRef strPath As String, ByRef strKey As String, ByRef objValue As Object) As String Implements _Interface.IDefault.SetDefault
        If blnFromPatient Then
            blnFromPatient = True
            objValue = True
            If Me.cmdRefering.Focused Then
                strKey = Me.cmdRefering.Name
            Else
                Return "(Referring)"
            End If
        Else
            If Me.dtpDate.HasFocus Then
                strKey = Me.dtpDate.Name
                objValue = Me.dtpDate.Value
            ElseIf Me.cboStatus.Focused Then
                strKey = Me.cboStatus.Name
                objValue = CType(Me.cboStatus.Text, String)
            Else
                Return CStr(IIf(blnSet, "(Date, or Status)", "(Date, Referred, or Status)"))
            End If
        End If
    End Function

#End Region

#Region " IPatient "
    Private ReadOnly Property PatientsDataSet() As HeroClass.PatientsDataSet Implements _Interface.IPatient.PatientsDataSet
        Get
            ' Nothing while no patient is chosen.
            Return mobjPatientDataSet
        End Get
    End Property
#End Region

#Region " Implements IRecord "

    ''' <summary>
    ''' Builds mobjLoadDataSet as a copy of the loaded appointment with the screen written in, then
    ''' lets DataProcess judge whether it differs. Within this class this is the only place
    ''' mobjLoadDataSet is assigned, so Save and Delete act on whatever the last Compare built.
    ''' </summary>
    Private Function Compare() As Boolean Implements _Interface.IRecord.Compare
        Dim objDataProcess As New HeroClass.DataProcess

        Me.mobjLoadDataSet = CType(Me.mobjDataSet.Copy, HeroClass.AppointmentDataSet)
        IData_LoadDataSet(Me.mobjLoadDataSet)
        Return objDataProcess.Compare(Me.mobjLoadDataSet)
    End Function

    Private Function Delete() As Boolean Implements _Interface.IRecord.Delete
        Return Utility.DeleteExecute(Me.mobjLoadDataSet, Me)
    End Function

    ''' <summary>
    ''' Tree label. A stored appointment with a patient shows "Last, F" from the last Name row, so
    ''' LastName "Doe" and FirstName "Jan" give "Doe, J". A stored one without a patient shows
    ''' "Blocking". An appointment with no AppointmentNo, or one with a patient but no Name row,
    ''' gives "Appointment, New".
    ''' </summary>
    Private Function Description() As String Implements _Interface.IRecord.Description
        Dim strLabel As String
        Dim objName As HeroClass.PatientsDataSet.Name

        If Me.mobjDataSet.AppointmentNos.Count <> 0 Then
            If Not Me.mobjPatientDataSet Is Nothing Then
                For Each objName In Me.mobjPatientDataSet.Names
                    strLabel = objName.LastName & ", " & Mid(objName.FirstName, 1, 1)
                Next
            Else
                strLabel = "Blocking"
            End If
        End If
        If Len(strLabel) = 0 Then
            strLabel = "Appointment, New"
        End If
        Return strLabel
    End Function

    ''' <summary>
    ''' Report reads keyed by IDatas_DataSet. A report row with a non-empty Override puts that text
    ''' in ModifyRead and reads through the Scheduling service with this form's title. An AllData
    ''' report puts the form's Name in ModifyRead. Anything else is a plain read. The first argument
    ''' is True whenever a report row is given.
    ''' </summary>
    Private Function FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements _Interface.IRecord.FetchData
        Dim objAppointments As HeroClass.AppointmentsDataSet = CType(Me.IDatas_DataSet, HeroClass.AppointmentsDataSet)

        If Not objDataRow Is Nothing AndAlso Len(CType(objDataRow, HeroClass.ReportsDataSet.Report).Override) <> 0 Then
            Dim objDataSet As System.Data.DataSet

            objDataSet = New System.Data.DataSet
            objAppointments.Appointments(0).ModifyRead = CType(objDataRow, HeroClass.ReportsDataSet.Report).Override
            Return Utility.ReadExecute((Not objDataRow Is Nothing), 1003, objAppointments, HeroClass.DataBase.Hero, HeroClass.Service.Scheduling, Me.Text)
        ElseIf Not objDataRow Is Nothing AndAlso CType(objDataRow, HeroClass.ReportsDataSet.Report).AllData Then
            objAppointments.Appointments(0).ModifyRead = Me.Name
            Return Utility.ReadExecute((Not objDataRow Is Nothing), 1003, objAppointments, HeroClass.DataBase.Hero, CType(20, HeroClass.Service), "")
        Else
            Return Utility.ReadExecute((Not objDataRow Is Nothing), 1003, objAppointments, HeroClass.DataBase.Hero, CType(20, HeroClass.Service), "")
        End If
    End Function

    Private Function OkCOpy() As Boolean Implements _Interface.IRecord.OkCOpy
        Return True
    End Function

    Private Function OkDelete() As Boolean Implements _Interface.IRecord.OkDelete
        ' Delete permission is judged on the loaded set, while Delete itself sends
        ' mobjLoadDataSet.
        Return Utility.OkDeleteExecute(Me.mobjDataSet)
    End Function

    Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements _Interface.IRecord.Print
        ' Only an appointment with an Appointment row is printed, and an unsaved one gets a
        ' warning instead. True is returned in both cases.
        If Me.mobjDataSet.Appointments.Count <> 0 Then
            Utility.PrintExecute(intPrintType, Me.Name, Me, #12/30/1899#, #12/30/1899#)
        Else
            MsgBox("New record.  Please save it before running a report.", MsgBoxStyle.Exclamation, Me.Text)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Stamps the prepared copy with a User row and, when a domain is set, a Domain row, then
    ''' writes it. On success the scheduling and desk views are notified with objDataSet and the
    ''' not-yet-replaced mobjDataSet, objDataSet becomes the form's set, and the tree refreshes.
    ''' Save stays False on failure, which also disables the Recurrent button through ToolsEnable.
    ''' </summary>
    Private Function Save() As Boolean Implements _Interface.IRecord.Save
        Dim objDataSet As System.Data.DataSet

        ' The copy has an Appointment row unless IData_LoadDataSet rejected all its changes, which
        ' removes a newly added row.
        If Me.mobjLoadDataSet.Appointments.Count <> 0 Then
            Dim objAppointment As HeroClass.AppointmentDataSet.Appointment
            objAppointment = Me.mobjLoadDataSet.Appointments(0)

            Dim objUser As HeroClass.AppointmentDataSet.User
            objUser = Me.mobjLoadDataSet.Users.NewUser
            objUser.SetParentRow(objAppointment)
            Me.mobjLoadDataSet.Users.AddUser(objUser)
            objUser.Code = Proxy.User
            objUser.CodeTable = "USER"

            If Len(Proxy.Domain) <> 0 Then
                Dim objDomain As HeroClass.AppointmentDataSet.Domain
                objDomain = Me.mobjLoadDataSet.Domains.NewDomain
                objDomain.SetParentRow(objAppointment)
                Me.mobjLoadDataSet.Domains.AddDomain(objDomain)
                objDomain.Code = Proxy.Domain
                objDomain.CodeTable = "DOMAIN"
            End If
        End If

        objDataSet = Me.mobjDataSet
        If Utility.WriteExecute(CType(16, HeroClass.Service), Me.mobjLoadDataSet, Me, Nothing, objDataSet, Me.mblnOverRide) Then
            HeroApplication.Notify(UserMessage.SaveScheduling, objDataSet, Me.mobjDataSet)
            HeroApplication.Notify(UserMessage.SaveDesk, objDataSet, Me.mobjDataSet)

            Me.mobjDataSet = CType(objDataSet, HeroClass.AppointmentDataSet)

            HeroApplication.RefreshTree(Me)

            Save = True
        End If

        ToolsEnable(Save)
    End Function

    ''' <summary>
    ''' Detaches the screen from the stored record. The fields keep their values, status returns to
    ''' its default, and the empty set makes the next IData_LoadDataSet create a new Appointment
    ''' with a fresh GUID.
    ''' </summary>
    Private Sub Copy() Implements _Interface.IRecord.Copy
        Me.cboStatus.SelectedIndex = DefaultIndexStatus
        Me.mobjDataSet = New HeroClass.AppointmentDataSet
        Me.mobjDataSet.EnforceConstraints = False

        HeroApplication.RefreshTree(Me)
    End Sub

    Private Sub Refresh() Implements _Interface.IRecord.Refresh
        Utility.RefreshExecute(Me.IDatas_DataSet, Me)
    End Sub

    Private Sub Undo() Implements _Interface.IRecord.Undo
        ' Rebuilds every control from mobjDataSet, discarding edits not yet saved.
        Me.DataSet = Nothing

        HeroApplication.RefreshTree(Me)
    End Sub

#End Region

#Region " Menu "

#Region " New "

    Private Sub mnuNewPatient_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        HeroApplication.LoadForm(New Patient, Nothing)
    End Sub
    Private Sub mnuNewAppointment_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A True from ClosingForm keeps the current record. Otherwise an empty set is installed
        ' and the screen is reset to defaults.
        If Not HeroApplication.ClosingForm(Me) Then
            IData_Clear()
            Me.DataSet = Nothing
        End If
    End Sub

    Private Sub mnuNewType_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        HeroApplication.NewCode(Me.mobjTypeLookUpInfo, Nothing)
    End Sub
    Private Sub mnuNewRe_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        HeroApplication.NewCode(Me.mobjReLookUpInfo, Nothing)
    End Sub
    Private Sub mnuNewLocation_Click(ByVal sender As Object, _
            ByVal e As System.EventArgs)
        HeroApplication.NewCode(Me.mobjLocationLookUpInfo, Nothing)
    End Sub
#End Region


#Region " Open "

    Private Sub mnuOpenAppointment_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objFindAppointment As New FindAppointment

        ' The finder is seeded with the current patient, which is Nothing when none is chosen.
        DirectCast(objFindAppointment, _Interface.IData).DataSet = Me.mobjPatientDataSet
        If objFindAppointment.ShowDialog = DialogResult.OK Then
            ' After OK, DoEvents runs pending window messages before ClosingForm is asked and
            ' again before the read. The set is cleared just before IData_DataSet loads the chosen
            ' appointment.
            System.Windows.Forms.Application.DoEvents()
            If Not HeroApplication.ClosingForm(Me) Then
                System.Windows.Forms.Application.DoEvents()
                HeroApplication.WaitCursor(True)
                IData_Clear()

                IData_DataSet = DirectCast(objFindAppointment, _Interface.IData).DataSet

                HeroApplication.WaitCursor(False)
            End If
        End If
        objFindAppointment.Dispose()
    End Sub

    Private Sub mnuOpenType_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        HeroApplication.OpenCode(Me.mobjTypeLookUpInfo)
    End Sub
    Private Sub mnuOpenRe_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        HeroApplication.OpenCode(Me.mobjReLookUpInfo)
    End Sub
    Private Sub mnuOpenLocation_Click(ByVal sender As Object, _
            ByVal e As System.EventArgs)
        HeroApplication.OpenCode(Me.mobjLocationLookUpInfo)
    End Sub

#End Region

    Private Sub mnuPatient_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The patient form gets a copy, and nothing opens while no patient is chosen.
        If Not Me.mobjPatientDataSet Is Nothing Then
            HeroApplication.LoadForm(New Patient, Me.mobjPatientDataSet.Copy)
        End If
    End Sub

    ''' <summary>
    ''' F9 and double-clicks dispatch by focus. Description and location open their code lookups,
    ''' and anything else opens the schedule finder, whose OK sets the provider and both date and
    ''' time pickers from the chosen slot.
    ''' </summary>
    Private Sub mnuLookUp_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.txtDescription.Focused Then
            Me.txtDescription_DoubleClick(Me, Nothing)
        ElseIf Me.txtLocation.Focused Then
            Me.txtLocation_DoubleClick(Me, Nothing)
        Else
            Dim objFindSchedule As New FindSchedule(Me)

            If objFindSchedule.ShowDialog(Me) = DialogResult.OK Then
                Me.mobjProviderDataSet = CType(DirectCast(objFindSchedule, _Interface.IData).DataSet, ProviderDataSet)
                DisplayProvider(Me.mobjProviderDataSet, False)
                Me.dtpDate.Value = objFindSchedule._Date
                Me.dtpTime.Value = objFindSchedule._Date
            End If
            objFindSchedule.Dispose()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The appointment as last read, cleared or saved. It is the source for the screen and for
    ''' Compare's copy.
    ''' </summary>
    Private mobjDataSet As HeroClass.AppointmentDataSet
    ''' <summary>
    ''' Boolean passed as the last argument of WriteExecute in Save.
    ''' </summary>
    Private mblnOverRide As Boolean

    ''' <summary>
    ''' Working copy built by Compare, with the screen written in, and sent by Save and Delete.
    ''' </summary>
    Private mobjLoadDataSet As HeroClass.AppointmentDataSet
    ''' <summary>
    ''' The chosen patient as a standalone set, built by the DataSet setter or returned by the
    ''' patient finder.
    ''' </summary>
    Private mobjPatientDataSet As HeroClass.PatientsDataSet
    ''' <summary>
    ''' The appointment's provider. It starts as HeroApplication.Provider and is replaced by a
    ''' stored role or a search.
    ''' </summary>
    Private mobjProviderDataSet As HeroClass.ProviderDataSet
    ''' <summary>
    ''' The referring provider, Nothing when none. It is filled from a REF role, a referring search,
    ''' or the default-from-patient reply.
    ''' </summary>
    Private mobjReferingDataSet As HeroClass.ProviderDataSet
    ''' <summary>
    ''' Last reply of the default-from-patient request.
    ''' </summary>
    Private mobjDefaultPatientDataSet As HeroClass.DefaultPatientDataSet

    ''' <summary>
    ''' Lookup descriptors created in Load and shared by the lookups and the New and Open menus.
    ''' </summary>
    Private mobjTypeLookUpInfo As HeroControl.LookUpInfo
    Private mobjReLookUpInfo As HeroControl.LookUpInfo
    Private mobjLocationLookUpInfo As HeroControl.LookUpInfo
    ''' <summary>
    ''' The chosen appointment type as code rows, or Nothing when no type is set.
    ''' </summary>
    Private mobjTypeDataSet As HeroClass.CodeComplexDataSet

    ''' <summary>
    ''' Right margin in pixels kept by the stretched labels in Appointment_Resize.
    ''' </summary>
    Private Const InsetLabel As Integer = 6
    ''' <summary>
    ''' Index into cboStatus items, used when no per-user status default exists and by Copy.
    ''' </summary>
    Private Const DefaultIndexStatus As Integer = 5
    ''' <summary>
    ''' Index into cboPriority items, used until a stored Priority row overrides it.
    ''' </summary>
    Private Const DefaultIndexPriority As Integer = 1
End Class
