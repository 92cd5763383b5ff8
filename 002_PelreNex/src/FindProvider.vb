' Implements a provider search dialog. Name or provider-number criteria go into a one-row query
' ProviderDataSet, which Utility.ReadExecute turns into the result set mobjDataSet. That result is
' pruned by the referral and provider-only flags, then filtered locally by the name boxes and
' shown as one grid row per role. The DataSet getter maps the selected grid row back to a role and
' returns it as a new single-provider ProviderDataSet. Callers set Wild, ProviderOnly, Referred
' and Refering before the DataSet setter, which starts a timer that runs the search once.
Imports HeroClass
Imports HeroControl

Public Class FindProvider
    Inherits System.Windows.Forms.Form
    Implements _Interface.IData

    ''' <summary>
    ''' Current search result. Nothing means no search has run yet or the form was cleared, and
    ''' cmdOK then runs a search instead.
    ''' </summary>
    Private mobjDataSet As ProviderDataSet
    ''' <summary>
    ''' Dataset received through the DataSet setter while in wildcard mode. ctlGrid_DataLoad uses
    ''' its provider number and role type to preselect a grid row.
    ''' </summary>
    Private mobjInDataSet As ProviderDataSet
    ''' <summary>
    ''' When True, the search keeps only the first role of each provider, and the group, role and
    ''' speciality columns are shown blank.
    ''' </summary>
    Private mblnProviderOnly As Boolean
    ''' <summary>
    ''' Referred and Refering each set ModifyRead on the query and choose which roles survive the
    ''' REF role-type pruning in cmdFind_Click.
    ''' </summary>
    Private mblnReferred As Boolean
    Private mblnRefering As Boolean
    ''' <summary>
    ''' Wildcard mode: the form searches every last name, and an incoming dataset is kept for row
    ''' preselection instead of being copied into the criteria boxes.
    ''' </summary>
    Private mblnWild As Boolean

    ''' <summary>
    ''' Grid column positions; they must stay in the same order as the columns added in
    ''' ctlGrid_BuildLayout.
    ''' </summary>
    Private Enum ColumnIndex
        LastName
        FirstName
        ProviderNo
        GroupNo
        Role
        Speciality
    End Enum

    Public WriteOnly Property ProviderOnly() As Boolean
        Set(ByVal Value As Boolean)

            mblnProviderOnly = Value

        End Set
    End Property

    Public WriteOnly Property Referred() As Boolean
        Set(ByVal Value As Boolean)

            mblnReferred = Value

        End Set
    End Property

    Public WriteOnly Property Refering() As Boolean
        Set(ByVal Value As Boolean)

            mblnRefering = Value

        End Set
    End Property

    Public WriteOnly Property Wild() As Boolean
        Set(ByVal Value As Boolean)

            mblnWild = Value

            ' Putting "*" in the last name and starting the timer makes objTimer_Tick run the
            ' search for all names without any user input.
            If mblnWild Then
                txtLastName.Text = "*"
                objTimer.Start()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Decides whether a provider passes the name boxes by testing each of its name rows with
    ''' Match. blnFilter is overwritten on every pass, so only the last name row decides the result.
    ''' A provider with no name rows returns False.
    ''' </summary>
    Private ReadOnly Property Filter(ByVal objRow As DataRow) As Boolean
        Get
            ' ChildRelations(1) of Providers is the provider-to-name relation, the same index that
            ' ctlGrid_DataLoad and the DataSet getter use.
            Dim objDataRelation As DataRelation = mobjDataSet.Providers.ChildRelations(1)
            Dim objChildRows As DataRow() = objRow.GetChildRows(objDataRelation)
            Dim blnFilter As Boolean
            Dim i As Integer
            Dim objDataRow As ProviderDataSet.Name

            For i = 0 To objChildRows.Length - 1
                objDataRow = objChildRows(i)
                blnFilter = Match(objDataRow.LastName, txtLastName.Text) And Match(objDataRow.FirstName, txtFirstName.Text)
            Next i

            Return blnFilter

        End Get
    End Property

#Region "Code"
    ''' <summary>
    ''' Opens the local-machine key that holds SiteNo. OpenSubKey with one argument opens it
    ''' read-only, and every caller disposes it with Using.
    ''' </summary>
    Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get

            Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")

        End Get
    End Property
#End Region

    ''' <summary>
    ''' Makes the two kinds of criteria exclusive: the name boxes are enabled only while the
    ''' provider number is empty, and the provider number only while both names are empty.
    ''' </summary>
    Private Sub EnableCriteria()

        ' RTrim with Len treats a box holding only trailing spaces as empty, the same test
        ' cmdFind_Click uses.
        lblLastName.Enabled = (Len(RTrim(txtProviderNo.Text)) = 0) 'Enable Name

        txtLastName.Enabled = lblLastName.Enabled
        lblFirstName.Enabled = lblLastName.Enabled
        txtFirstName.Enabled = lblLastName.Enabled

        lblProviderNo.Enabled = (Len(RTrim(txtLastName.Text)) = 0 And Len(RTrim(txtFirstName.Text)) = 0) 'Enable Provider

        txtProviderNo.Enabled = lblProviderNo.Enabled

    End Sub

#Region "Events"
    ''' <summary>
    ''' Resets the criteria, the result and the wildcard dataset. It then re-enables both kinds of
    ''' criteria, since all boxes are now empty.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClear.Click

        mobjInDataSet = Nothing
        txtFirstName.Text = Nothing
        txtLastName.Text = Nothing
        txtProviderNo.Text = Nothing

        mobjDataSet = Nothing
        ' A row count of zero empties the grid, which matches mobjDataSet being Nothing.
        ctlGrid.LoadData(0)

        txtLastName.Focus()

        EnableCriteria()

    End Sub

    ''' <summary>
    ''' Builds a query dataset from the criteria and reads the results. It removes roles marked
    ''' LocalGuid, then applies the referral and provider-only pruning in that order. Last it
    ''' refreshes the grid through txt_TextChanged, which also runs when no criteria were entered.
    ''' </summary>
    Private Sub cmdFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFind.Click

        mobjDataSet = Nothing
        ctlGrid.LoadData(0)
        ' Lets the emptied grid repaint before the read blocks the UI thread.
        Application.DoEvents()

        Dim objDataSet As ProviderDataSet
        Dim objDataRow As ProviderDataSet.Provider
        Dim objRoleDataRow As ProviderDataSet.Role

        Dim objProviderRoleDataRelation As DataRelation
        Dim objRoleRoleIDDataRelation As DataRelation
        Dim objRoleIDRoleIDTypeDataRelation As DataRelation

        Dim objNameDataRow As ProviderDataSet.Name
        Dim objNameSiteDataRow As ProviderDataSet.NameSite
        Dim objNameTypeDataRow As ProviderDataSet.NameType
        Dim objRoleIDDataRow As ProviderDataSet.RoleID
        Dim objRoleSiteDataRow As ProviderDataSet.RoleSite
        Dim objRoleIDChildRows As DataRow()
        Dim objRoleIDTypeDataRow As ProviderDataSet.RoleIDType
        Dim objRoleChildRows As DataRow()
        Dim objRoleRoleTypeDataRelation As DataRelation
        Dim blnRefer, blnRole As Boolean
        Dim objRoleTypeDataRow As ProviderDataSet.RoleType

        ' With every box empty, no query is sent and mobjDataSet stays Nothing, so the grid ends
        ' up empty.
        If (Len(RTrim(txtFirstName.Text)) <> 0 Or Len(RTrim(txtLastName.Text)) <> 0 Or Len(RTrim(txtProviderNo.Text)) <> 0) Then

            WaitCursor(True)

            Enable(False)

            objDataSet = New ProviderDataSet
            ' Constraint checks are off so rows can be added and parented before their columns are
            ' filled in.
            objDataSet.EnforceConstraints = False

            ' The single provider row is the root of the query. Name criteria hang under a Name
            ' row and the provider number under a Role row.
            objDataRow = objDataSet.Providers.NewProvider
            objDataSet.Providers.AddProvider(objDataRow)

            If Len(RTrim(txtFirstName.Text)) <> 0 Or Len(RTrim(txtLastName.Text)) <> 0 Then

                'Name
                objNameDataRow = objDataSet.Names.NewName
                objNameDataRow.SetParentRow(objDataRow)
                objDataSet.Names.AddName(objNameDataRow)

                ' A trailing "*" is appended to each name, so "Smi" is sent as "Smi*". An empty
                ' first name is sent as "*".
                objNameDataRow.LastName = RTrim(txtLastName.Text) & "*"
                objNameDataRow.FirstName = RTrim(txtFirstName.Text) & "*"

                objNameTypeDataRow = objDataSet.NameTypes.NewNameType
                objNameTypeDataRow.SetParentRow(objNameDataRow)
                objDataSet.NameTypes.AddNameType(objNameTypeDataRow)

                ' Restricts the name query to the Legal name type, the same type ctlGrid_DataLoad
                ' looks for when it shows names.
                objNameTypeDataRow.Code = "Legal"
                objNameTypeDataRow.CodeTable = "NAMETYPE"

                objNameSiteDataRow = objDataSet.NameSites.NewNameSite
                objNameSiteDataRow.SetParentRow(objNameDataRow)
                objDataSet.NameSites.AddNameSite(objNameSiteDataRow)

                ' The site number from the registry scopes the name criteria, in the same way as
                ' the RoleSite below and the copy built in the DataSet getter.
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                    objNameSiteDataRow._NameSpace = objKey.GetValue("SiteNo")
                End Using

            End If

            If Len(RTrim(txtProviderNo.Text)) <> 0 Then

                'Role
                objRoleDataRow = objDataSet.Roles.NewRole
                objRoleDataRow.SetParentRow(objDataRow)
                objDataSet.Roles.AddRole(objRoleDataRow)

                objRoleIDDataRow = objDataSet.RoleIDs.NewRoleID
                objRoleIDDataRow.SetParentRow(objRoleDataRow)
                objDataSet.RoleIDs.AddRoleID(objRoleIDDataRow)

                ' The provider number gets the same trailing "*" as the names, so "12" is sent as
                ' "12*".
                objRoleIDDataRow.Identifier = RTrim(txtProviderNo.Text) & "*"

                objRoleSiteDataRow = objDataSet.RoleSites.NewRoleSite
                objRoleSiteDataRow.SetParentRow(objRoleDataRow)
                objDataSet.RoleSites.AddRoleSite(objRoleSiteDataRow)

                Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                    objRoleSiteDataRow._NameSpace = objKey.GetValue("SiteNo")
                End Using

            End If

            ' If both flags are set, the second assignment wins and ModifyRead ends as "Refering".
            If mblnReferred Then objDataSet.Providers(0).ModifyRead = "Referred"
            If mblnRefering Then objDataSet.Providers(0).ModifyRead = "Refering"

            ' The returned dataset replaces the query and becomes the shared result that every
            ' later handler reads.
            mobjDataSet = Utility.ReadExecute(False, 13, objDataSet, 13, 19, Me.Text, "")

            ' Relations are fetched by position: Providers(0) leads to roles, Roles(0) to role
            ' IDs, and RoleIDs(1) to role ID types. Reordering the relations in ProviderDataSet
            ' would break these lookups.
            objProviderRoleDataRelation = mobjDataSet.Providers.ChildRelations(0)
            objRoleRoleIDDataRelation = mobjDataSet.Roles.ChildRelations(0)
            objRoleIDRoleIDTypeDataRelation = mobjDataSet.RoleIDs.ChildRelations(1)

            For Each objDataRow In mobjDataSet.Providers

                objRoleChildRows = objDataRow.GetChildRows(objProviderRoleDataRelation)

                For Each objRoleDataRow In objRoleChildRows

                    objRoleIDChildRows = objRoleDataRow.GetChildRows(objRoleRoleIDDataRelation)

                    For Each objRoleIDDataRow In objRoleIDChildRows

                        For Each objRoleIDTypeDataRow In objRoleIDDataRow.GetChildRows(objRoleIDRoleIDTypeDataRelation)

                            ' Any role with an identifier of type LocalGuid is removed from the
                            ' results.
                            If objRoleIDTypeDataRow.Code = "LocalGuid" Then

                                objRoleDataRow.Delete()

                            End If

                        Next objRoleIDTypeDataRow

                    Next objRoleIDDataRow

                Next objRoleDataRow

            Next objDataRow

            ' Commits the deletions so the deleted rows leave the tables. Later loops over
            ' Providers and the positional Roles lookup in the DataSet getter then see only the
            ' remaining rows.
            mobjDataSet.AcceptChanges()

            If mblnReferred Or mblnRefering Then

                objRoleRoleTypeDataRelation = mobjDataSet.Roles.ChildRelations(1)

                For Each objDataRow In mobjDataSet.Providers

                    blnRefer = False

                    objRoleChildRows = objDataRow.GetChildRows(objProviderRoleDataRelation)

                    For Each objRoleDataRow In objRoleChildRows

                        For Each objRoleTypeDataRow In objRoleDataRow.GetChildRows(objRoleRoleTypeDataRelation)

                            ' With only Referred set, both halves reduce to Code = "REF", so REF
                            ' roles are deleted and the others are kept. With only Refering set,
                            ' both reduce to Code <> "REF", so only REF roles are kept.
                            If (mblnReferred Xor objRoleTypeDataRow.Code <> "REF") Or (mblnRefering Xor objRoleTypeDataRow.Code = "REF") Then

                                objRoleDataRow.Delete()

                            Else

                                blnRefer = True

                            End If

                        Next

                    Next objRoleDataRow

                    ' A provider is dropped when no role type survived the test above. This
                    ' includes a provider whose roles have no role-type rows at all.
                    If Not blnRefer Then

                        objDataRow.Delete()

                    End If

                Next objDataRow

                mobjDataSet.AcceptChanges()

            End If

            ' Keeps the first role of each provider and deletes the rest, so each provider fills
            ' one grid row.
            If mblnProviderOnly Then

                For Each objDataRow In mobjDataSet.Providers

                    blnRole = False

                    For Each objRoleDataRow In objDataRow.GetChildRows(objProviderRoleDataRelation)

                        If blnRole Then

                            objRoleDataRow.Delete()

                        End If

                        blnRole = True

                    Next objRoleDataRow

                Next objDataRow

                mobjDataSet.AcceptChanges()

            End If

            WaitCursor(False)

            Enable(True)

        End If

        ' Recounts the visible rows and reloads the grid, both after a search and when no search
        ' was made.
        txt_TextChanged(Me, Nothing)

    End Sub

    ''' <summary>
    ''' Hands a new Provider to LoadForm, then triggers this form's Cancel button.
    ''' </summary>
    Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNew.Click

        LoadForm(New Provider, Nothing)

        Me.cmdCancel.PerformClick()

    End Sub

    ''' <summary>
    ''' The first OK with no result yet runs the search instead.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        If mobjDataSet Is Nothing Then

            cmdFind_Click(Me, Nothing)

        End If

    End Sub

#Region "Events"
    ''' <summary>
    ''' Also handles the name boxes. After a search, typing narrows the existing result locally
    ''' through Filter without querying again. The grid gets one row for each role of each provider
    ''' that passes.
    ''' </summary>
    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLastName.TextChanged, txtFirstName.TextChanged

        Dim intGridRow As Integer
        Dim objDataRow As ProviderDataSet.Provider
        Dim objRoleDataRow As ProviderDataSet.Role
        Dim objDataRelation As DataRelation

        EnableCriteria()

        If Not mobjDataSet Is Nothing Then

            objDataRelation = mobjDataSet.Providers.ChildRelations(0)

            For Each objDataRow In mobjDataSet.Providers

                If Filter(objDataRow) Then

                    For Each objRoleDataRow In objDataRow.GetChildRows(objDataRelation)

                        intGridRow += 1

                    Next objRoleDataRow

                End If

            Next objDataRow

        End If

        ' With nothing to show, the wildcard preselection dataset is dropped.
        If intGridRow = 0 Then mobjInDataSet = Nothing

        ctlGrid.LoadData(intGridRow)

    End Sub

    Private Sub txtProviderNo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProviderNo.TextChanged

        EnableCriteria()

    End Sub

    ''' <summary>
    ''' Six columns whose order matches ColumnIndex. The widths are in the grid's own units.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout

        ctlGrid.Column(New GridColumn(GridDataType.Character, "Last", Nothing, 110, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Character, "First", Nothing, 90, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Character, "Provider #", Nothing, 60, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Character, "Grp.", Nothing, 38, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Character, "Role", Nothing, 30, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New GridColumn(GridDataType.Character, "Sp.", Nothing, 1, 0, False, False, False, False, False, Nothing))

    End Sub

    ''' <summary>
    ''' Fills the grid in the same order the DataSet getter counts: providers that pass Filter, one
    ''' row per role. Changing this walk without changing the getter would make the selected row
    ''' return the wrong role.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad

        Dim intRow As Integer
        Dim objProviderRoleDataRelation As DataRelation
        Dim objDataRow As ProviderDataSet.Provider
        Dim objProviderNameDataRelation As DataRelation
        Dim objRoleRoleIDDataRelation As DataRelation
        Dim objRoleRoleTypeDataRelation As DataRelation
        Dim objRoleSpecialityDataRelation As DataRelation

        Dim strInProviderNo As String
        Dim strInRoleType As String
        Dim objProviderNameDataRow As ProviderDataSet.Name
        Dim objRoleDataRow As ProviderDataSet.Role
        Dim objNameTypeDataRow As ProviderDataSet.NameType
        Dim objRoleIDDataRow As ProviderDataSet.RoleID
        Dim objNameNameTypeDataRelation As DataRelation
        Dim objRoleTypeDataRow As ProviderDataSet.RoleType
        Dim objSpecialityDataRow As ProviderDataSet.Speciality

        ' Preselection applies only to the untouched wildcard search, with a last name of exactly
        ' "*" and the other boxes empty. The loops keep the last identifier and the last role-type
        ' code of the incoming dataset.
        If Not mobjInDataSet Is Nothing And txtLastName.Text = "*" And Len(RTrim(txtFirstName.Text)) = 0 And Len(RTrim(txtProviderNo.Text)) = 0 Then

            For Each objRoleIDDataRow In mobjInDataSet.RoleIDs

                strInProviderNo = objRoleIDDataRow.Identifier

            Next

            For Each objRoleTypeDataRow In mobjInDataSet.RoleTypes

                strInRoleType = objRoleTypeDataRow.Code

            Next

        Else

            ' Any other criteria clear the preselection dataset for good.
            mobjInDataSet = Nothing

        End If

        objProviderRoleDataRelation = mobjDataSet.Providers.ChildRelations(0)
        objProviderNameDataRelation = mobjDataSet.Providers.ChildRelations(1)
        objNameNameTypeDataRelation = mobjDataSet.Names.ChildRelations(0)
        objRoleRoleIDDataRelation = mobjDataSet.Roles.ChildRelations(0)
        objRoleRoleTypeDataRelation = mobjDataSet.Roles.ChildRelations(1)
        objRoleSpecialityDataRelation = mobjDataSet.Roles.ChildRelations(2)

        For Each objDataRow In mobjDataSet.Providers

            If Filter(objDataRow) Then

                ' Leaves objProviderNameDataRow on the first name row that has a Legal type. The
                ' provider's name then repeats on each of its role rows.
                For Each objProviderNameDataRow In objDataRow.GetChildRows(objProviderNameDataRelation)

                    For Each objNameTypeDataRow In objProviderNameDataRow.GetChildRows(objNameNameTypeDataRelation)

                        If objNameTypeDataRow.Code = "Legal" Then Exit For

                    Next

                    If objNameTypeDataRow.Code = "Legal" Then Exit For

                Next

                For Each objRoleDataRow In objDataRow.GetChildRows(objProviderRoleDataRelation)

                    ctlGrid.Item(intRow, ColumnIndex.LastName) = objProviderNameDataRow.LastName
                    ctlGrid.Item(intRow, ColumnIndex.FirstName) = objProviderNameDataRow.FirstName

                    ' Each child loop overwrites its cells, so the last role ID, role type and
                    ' speciality of a role are the ones shown.
                    For Each objRoleIDDataRow In objRoleDataRow.GetChildRows(objRoleRoleIDDataRelation)

                        ctlGrid.Item(intRow, ColumnIndex.ProviderNo) = objRoleIDDataRow.Identifier
                        ' In provider-only mode the group, role and speciality cells are blank,
                        ' because the single remaining role stands for the whole provider.
                        ctlGrid.Item(intRow, ColumnIndex.GroupNo) = IIf(mblnProviderOnly, "", objRoleIDDataRow.SubIdentifier)

                    Next objRoleIDDataRow

                    For Each objRoleTypeDataRow In objRoleDataRow.GetChildRows(objRoleRoleTypeDataRelation)

                        ctlGrid.Item(intRow, ColumnIndex.Role) = IIf(mblnProviderOnly, "", objRoleTypeDataRow.Code)

                    Next objRoleTypeDataRow

                    For Each objSpecialityDataRow In objRoleDataRow.GetChildRows(objRoleSpecialityDataRelation)

                        ctlGrid.Item(intRow, ColumnIndex.Speciality) = IIf(mblnProviderOnly, "", objSpecialityDataRow.Code)

                    Next objSpecialityDataRow

                    ' Compares the incoming provider number and role type with the last role ID
                    ' and role type visited in the loops above. In provider-only mode the role
                    ' type is ignored.
                    If Not mobjInDataSet Is Nothing And strInProviderNo = objRoleIDDataRow.Identifier And (mblnProviderOnly Or strInRoleType = objRoleTypeDataRow.Code) Then

                        ctlGrid.Row = intRow

                    End If

                    intRow += 1

                Next objRoleDataRow

            End If

        Next objDataRow

        ' After loading, the current column is put back to the first column.
        ctlGrid.Col = 0

    End Sub

    ''' <summary>
    ''' Opening a grid row acts like pressing OK.
    ''' </summary>
    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open

        cmdOK.PerformClick()

    End Sub

    ''' <summary>
    ''' The timer fires once after Wild or the DataSet setter starts it. It is stopped first so the
    ''' search runs only once.
    ''' </summary>
    Private Sub objTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles objTimer.Tick

        objTimer.Stop()
        cmdFind_Click(Me, Nothing)

    End Sub
#End Region

    ''' <summary>
    ''' Turns the action buttons off during the read and back on afterwards, so no other command
    ''' starts mid-search.
    ''' </summary>
    Private Sub Enable(ByVal blnEnable As Boolean)

        cmdOK.Enabled = blnEnable
        cmdNew.Enabled = blnEnable
        cmdCancel.Enabled = blnEnable

        cmdClear.Enabled = blnEnable
        cmdFind.Enabled = blnEnable

    End Sub

#Region "Properties"
    ''' <summary>
    ''' The getter finds the role shown on ctlGrid.Row. intGridRole counts visible rows, and intRole
    ''' counts every role row to get an absolute index into Roles. That index is only right if the
    ''' Roles table lists roles grouped in provider order. For example, with A shown (2 roles), B
    ''' hidden (1) and C shown (1) and row 2 selected, the walk stops at C's first role with intRole
    ''' = 3, giving Roles(3).
    ''' </summary>
    Friend Property DataSet() As System.Data.DataSet Implements _Interface.IData.DataSet
        Get

            Dim intRole, intGridRole As Integer
            Dim blnFound As Boolean
            Dim objDataRow As ProviderDataSet.Provider
            Dim objRoleDataRow As ProviderDataSet.Role
            Dim objProviderRoleDataRelation As DataRelation
            Dim objNewDataSet As ProviderDataSet
            Dim objNameDataRow As ProviderDataSet.Name

            Dim objProviderNameDataRelation As DataRelation
            Dim objProviderDataRow As ProviderDataSet.Provider
            Dim objProviderNameDataRow As ProviderDataSet.Name
            Dim objCurrentRoleDataRow As ProviderDataSet.Role
            Dim objRoleIDDataRow As ProviderDataSet.RoleID
            Dim objCurrentRoleIDDataRow As ProviderDataSet.RoleID

            Dim objNameChildRows As DataRow()
            Dim objRoleIDRoleChildRows As DataRow()

            Dim objRoleRoleIDDataRelation As DataRelation
            Dim objRoleRoleTypeDataRelation As DataRelation
            Dim objRoleSpecialityDataRelation As DataRelation

            Dim objRoleSiteDataRow As ProviderDataSet.RoleSite
            Dim objRoleTypeChildRows As DataRow()
            Dim objRoleTypeDataRow As ProviderDataSet.RoleType
            Dim objCurrentRoleTypeDataRow As ProviderDataSet.RoleType
            Dim objRoleChildRows As DataRow()
            Dim objRoleSpecialityDataRow As ProviderDataSet.Speciality

            Dim objRoleRoleSuffixDataRelation As DataRelation
            Dim objRoleSuffixDataRow As ProviderDataSet.Suffix

            If Not mobjDataSet Is Nothing Then

                objProviderRoleDataRelation = mobjDataSet.Providers.ChildRelations(0)

                For Each objDataRow In mobjDataSet.Providers

                    If Filter(objDataRow) Then

                        objRoleChildRows = objDataRow.GetChildRows(objProviderRoleDataRelation)

                        For Each objRoleDataRow In objRoleChildRows

                            If intGridRole = ctlGrid.Row Then
                                blnFound = True
                                Exit For
                            End If

                            intGridRole += 1
                            intRole += 1

                        Next objRoleDataRow

                        ' Only a role found above ends the walk. A provider whose last role is
                        ' just before the selected row goes on, so hidden providers between it
                        ' and the next shown one are still counted in intRole.
                        If blnFound Then Exit For

                    Else

                        objRoleChildRows = objDataRow.GetChildRows(objProviderRoleDataRelation)

                        For Each objRoleDataRow In objRoleChildRows

                            intRole += 1

                        Next objRoleDataRow

                    End If

                Next objDataRow

                ' The Count check rejects a walk that ran off the end with intGridRole equal to
                ' Row. For example, when Row equals the number of shown rows, intRole reaches
                ' Roles.Count and nothing is returned.
                If intGridRole = ctlGrid.Row And intRole < mobjDataSet.Roles.Count Then

                    objNewDataSet = New ProviderDataSet
                    ' The returned dataset holds one provider with one role, role ID, role type,
                    ' role site and name, in the same shape as the query cmdFind_Click builds.
                    objNewDataSet.EnforceConstraints = False

                    objProviderDataRow = objNewDataSet.Providers.NewProvider
                    objNewDataSet.Providers.AddProvider(objProviderDataRow)

                    objRoleDataRow = objNewDataSet.Roles.NewRole
                    objRoleDataRow.SetParentRow(objProviderDataRow)
                    objNewDataSet.Roles.AddRole(objRoleDataRow)

                    objRoleIDDataRow = objNewDataSet.RoleIDs.NewRoleID
                    objRoleIDDataRow.SetParentRow(objRoleDataRow)
                    objNewDataSet.RoleIDs.AddRoleID(objRoleIDDataRow)

                    objRoleTypeDataRow = objNewDataSet.RoleTypes.NewRoleType
                    objRoleTypeDataRow.SetParentRow(objRoleDataRow)
                    objNewDataSet.RoleTypes.AddRoleType(objRoleTypeDataRow)

                    objRoleSiteDataRow = objNewDataSet.RoleSites.NewRoleSite
                    objRoleSiteDataRow.SetParentRow(objRoleDataRow)
                    objNewDataSet.RoleSites.AddRoleSite(objRoleSiteDataRow)

                    Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                        objRoleSiteDataRow._NameSpace = objKey.GetValue("SiteNo")
                    End Using

                    'Name
                    objNameDataRow = objNewDataSet.Names.NewName
                    objNameDataRow.SetParentRow(objProviderDataRow)
                    objNewDataSet.Names.AddName(objNameDataRow)

                    'Get Provider
                    objCurrentRoleDataRow = mobjDataSet.Roles(intRole)
                    ' objProviderDataRow is reused here for the source provider. The new role and
                    ' name were already parented to the new provider row above, so they are not
                    ' affected.
                    objProviderDataRow = objCurrentRoleDataRow.GetParentRow(mobjDataSet.Roles.ParentRelations(0))

                    'Provider Name
                    objProviderNameDataRelation = mobjDataSet.Providers.ChildRelations(1)
                    objNameChildRows = objProviderDataRow.GetChildRows(objProviderNameDataRelation)

                    ' The name rows overwrite each other, so the copied name comes from the
                    ' provider's last name row, not necessarily the Legal one shown in the grid.
                    For Each objProviderNameDataRow In objNameChildRows

                        objNameDataRow.FirstName = objProviderNameDataRow.FirstName
                        objNameDataRow.LastName = objProviderNameDataRow.LastName

                    Next objProviderNameDataRow

                    'Role ID
                    objRoleDataRow.LocationCode = objCurrentRoleDataRow.LocationCode

                    objRoleRoleIDDataRelation = mobjDataSet.Roles.ChildRelations(0)
                    objRoleIDRoleChildRows = objCurrentRoleDataRow.GetChildRows(objRoleRoleIDDataRelation)

                    ' Only one RoleID and one RoleType row exist in the copy, so the last source
                    ' row's values win. Specialities and suffixes below get one new row each.
                    For Each objCurrentRoleIDDataRow In objRoleIDRoleChildRows

                        objRoleIDDataRow.Identifier = objCurrentRoleIDDataRow.Identifier
                        objRoleIDDataRow.SubIdentifier = objCurrentRoleIDDataRow.SubIdentifier

                    Next objCurrentRoleIDDataRow

                    objRoleRoleTypeDataRelation = mobjDataSet.Roles.ChildRelations(1)
                    objRoleTypeChildRows = objCurrentRoleDataRow.GetChildRows(objRoleRoleTypeDataRelation)

                    For Each objCurrentRoleTypeDataRow In objRoleTypeChildRows

                        objRoleTypeDataRow.Code = objCurrentRoleTypeDataRow.Code
                        objRoleTypeDataRow.Description = objCurrentRoleTypeDataRow.Description

                    Next objCurrentRoleTypeDataRow

                    'Speciality
                    objRoleSpecialityDataRelation = mobjDataSet.Roles.ChildRelations(2)
                    objRoleChildRows = objCurrentRoleDataRow.GetChildRows(objRoleSpecialityDataRelation)

                    For Each objRoleSpecialityDataRow In objRoleChildRows

                        Dim objSpecialityDataRow As ProviderDataSet.Speciality
                        objSpecialityDataRow = objNewDataSet.Specialities.NewSpeciality
                        objSpecialityDataRow.SetParentRow(objRoleDataRow)
                        objNewDataSet.Specialities.AddSpeciality(objSpecialityDataRow)

                        objSpecialityDataRow.Code = objRoleSpecialityDataRow.Code
                        objSpecialityDataRow.Description = objRoleSpecialityDataRow.Description

                    Next objRoleSpecialityDataRow

                    'Suffix
                    objRoleRoleSuffixDataRelation = mobjDataSet.Roles.ChildRelations(3)
                    objRoleChildRows = objCurrentRoleDataRow.GetChildRows(objRoleRoleSuffixDataRelation)

                    For Each objRoleSuffixDataRow In objRoleChildRows

                        Dim objSuffixDataRow As ProviderDataSet.Suffix
                        objSuffixDataRow = objNewDataSet.Suffices.NewSuffix
                        objSuffixDataRow.SetParentRow(objRoleDataRow)
                        objNewDataSet.Suffices.AddSuffix(objSuffixDataRow)

                        objSuffixDataRow.Code = objRoleSuffixDataRow.Code
                        objSuffixDataRow.Description = objRoleSuffixDataRow.Description

                    Next objRoleSuffixDataRow

                    ' In a VB property Get, assigning to the property name sets the return value.
                    ' If no role was selected, the getter returns Nothing.
                    DataSet = objNewDataSet

                End If

            End If

        End Get

        Set(ByVal Value As System.Data.DataSet)

            Dim objNameDataRow As ProviderDataSet.Name
            Dim objDataSet As ProviderDataSet
            Dim objRoleIDDataRow As ProviderDataSet.RoleID

            ' Anything that is not a ProviderDataSet is ignored. Wild must already be set for an
            ' incoming dataset to be kept for preselection.
            If Not Value Is Nothing AndAlso TypeOf Value Is ProviderDataSet Then

                If mblnWild Then

                    mobjInDataSet = Value

                Else

                    ' Copies the last name row and the last role ID into the criteria boxes. Their
                    ' TextChanged handlers re-run EnableCriteria.
                    objDataSet = Value

                    For Each objNameDataRow In objDataSet.Names

                        txtFirstName.Text = objNameDataRow.FirstName
                        txtLastName.Text = objNameDataRow.LastName

                    Next

                    For Each objRoleIDDataRow In objDataSet.RoleIDs

                        txtProviderNo.Text = objRoleIDDataRow.Identifier

                    Next

                    ' The search is started by the timer rather than directly, so it runs through
                    ' objTimer_Tick after this setter returns.
                    objTimer.Start()

                End If

            End If

        End Set
    End Property

    Private Sub Clear() Implements _Interface.IData.Clear

    End Sub

    Private Sub LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements _Interface.IData.LoadDataSet


    End Sub
#End Region

#End Region

End Class
