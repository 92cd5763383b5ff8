' Lets the user search drugs by brand or generic name prefix, or list a chosen provider's
' favourite drugs, and shows the results in a grid. Results sit in mobjDataSet, and the grid's row
' positions come from walking that set. txt_TextChanged counts the rows, ctlGrid_DataLoad fills
' them, and WriteDrug and the IData.DataSet getter map ctlGrid.Row back to a drug. All four repeat
' the same Filter and show-brand expansion rules, so they must change together. The Favourite and
' ShowBrand check boxes persist per user in the registry. objTimer defers a search until after the
' current event finishes.
Imports Microsoft.Win32
Imports HeroClass
Imports HeroClass._Interface
Imports HeroControl

Public Class FindDrug
    Inherits Form
    Implements IData, ILookUp

    ''' <summary>
    ''' Grid column positions; the order must match the columns added in ctlGrid_BuildLayout, where
    ''' Brand is column 0.
    ''' </summary>
    Private Enum ColumnIndex
        Brand
        Strength
        Generic
        Form
    End Enum

    ''' <summary>
    ''' Current search result; Nothing means no search has been run or the last one was cleared.
    ''' </summary>
    Private mobjDataSet As DrugDataSet
    ''' <summary>
    ''' Provider chosen through cmdProvider or passed in through IData.DataSet; needed for
    ''' favourites mode and for every write.
    ''' </summary>
    Private mobjProviderDataSet As ProviderDataSet

    ''' <summary>
    ''' Registry value names under the per-user form layout key.
    ''' </summary>
    Private Const Favourite As String = "Favourite"
    Private Const ShowBrand As String = "ShowBrand"

#Region " Private Property "

#Region " Filter Data Property "
    ''' <summary>
    ''' The result comes from the last ingredient child of the generic row, reached through
    ''' ChildRelations(3), because each pass overwrites it; a generic with no ingredient rows never
    ''' passes. OnGeneric picks the compared pair: ingredient description against txtGeneric, or the
    ''' row's brand name against txtBrand.
    ''' </summary>
    Private ReadOnly Property Filter(ByVal objRow As DataRow) As Boolean
        Get
            Dim objIngredient As DrugDataSet.DrugIngredientList

            For Each objIngredient In objRow.GetChildRows(mobjDataSet.DrugGenerics.ChildRelations(3))
                Filter = Match(IIf(OnGeneric, objIngredient.Description, CType(objRow, DrugDataSet.DrugGeneric).BrandName), IIf(OnGeneric, txtGeneric.Text, txtBrand.Text))
            Next
        End Get
    End Property
#End Region

#Region " Registry Property "
    ''' <summary>
    ''' CreateSubKey opens the key, or creates it when absent, under the current user, separated by
    ''' user and by form Name; callers wrap it in Using so the handle is closed.
    ''' </summary>
    Private ReadOnly Property RegistryKey() As RegistryKey
        Get
            RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\FormLayout\" _
             & Proxy.User & "\" & Name)
        End Get
    End Property

    ''' <summary>
    ''' Opened read-only; used only to read the SiteNo value written into each role site.
    ''' </summary>
    Private ReadOnly Property RegistryKeyLocalMachine() As RegistryKey
        Get
            RegistryKeyLocalMachine = Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property
#End Region

#Region " On Generic Turn On/Off Property "
    ''' <summary>
    ''' Only trailing blanks are trimmed, so "  " gives False while " a" gives True.
    ''' </summary>
    Private ReadOnly Property OnGeneric() As Boolean
        Get
            OnGeneric = (Len(RTrim(txtGeneric.Text)) <> 0)
        End Get
    End Property
#End Region

#End Region

#Region " Private Function "

    ''' <summary>
    ''' Builds the label as "Last, First - Id1 - Id2": the name comes from the last Names row, and
    ''' every role identifier is appended in order. Without a provider the label is set to Nothing
    ''' and shows empty.
    ''' </summary>
    Private Sub DisplayProvider()

        Dim objName As ProviderDataSet.Name
        Dim objRole As ProviderDataSet.RoleID
        Dim strProvider As String

        If Not mobjProviderDataSet Is Nothing Then
            For Each objName In mobjProviderDataSet.Names
                strProvider = objName.LastName & ", " & objName.FirstName
            Next
            For Each objRole In mobjProviderDataSet.RoleIDs
                strProvider = strProvider & " - " & objRole.Identifier
            Next
        End If

        lblProvider.Text = strProvider

    End Sub

    ''' <summary>
    ''' Brand and generic criteria exclude each other: text in one box disables the other box. The
    ''' show-brand box stays usable while generic search is possible, or in favourites mode.
    ''' </summary>
    Private Sub EnableCriteria()

        lblBrand.Enabled = (Len(RTrim(txtGeneric.Text)) = 0)
        txtBrand.Enabled = lblBrand.Enabled
        lblGeneric.Enabled = (Len(RTrim(txtBrand.Text)) = 0)
        txtGeneric.Enabled = lblGeneric.Enabled
        chkShowBrand.Enabled = (lblGeneric.Enabled Or chkFavourite.Checked)

    End Sub

    ''' <summary>
    ''' Sends an add (blnDelete False) or remove (True) of the selected grid drug to the provider's
    ''' favourites. The caller must ensure mobjProviderDataSet is set; cmdInsert and cmdDelete are
    ''' enabled only when it is.
    ''' </summary>
    Private Sub WriteDrug(ByVal blnDelete As Boolean)
        ' The row must fall within the generic count, or within the din count when rows are
        ' expanded to one per brand.
        If Not mobjDataSet Is Nothing AndAlso (ctlGrid.Row < mobjDataSet.DrugGenerics.Count OrElse _
         (OnGeneric AndAlso chkShowBrand.Checked AndAlso ctlGrid.Row < mobjDataSet.DrugDins.Count)) Then
            Dim intCount As Integer
            Dim objGeneric As DrugDataSet.DrugGeneric
            Dim objDin As DrugDataSet.DrugDin

            ' Walks the same rows as txt_TextChanged to find the generic and din at ctlGrid.Row.
            ' Without expansion each generic takes one step on its first din. Example: Row 2 with
            ' passing generics A, B, C gives counts 1, 2, 3; 3 > 2 stops on C and its first din.
            For Each objGeneric In mobjDataSet.DrugGenerics
                If Filter(objGeneric) Then
                    For Each objDin In objGeneric.GetChildRows(mobjDataSet.DrugGenerics.ChildRelations(0))
                        intCount = intCount + 1
                        If intCount > ctlGrid.Row Then Exit For
                        If Not OnGeneric Or Not chkShowBrand.Checked Then Exit For
                    Next
                    If intCount > ctlGrid.Row Then Exit For
                End If
            Next

            Dim objDrugDataSet As New DrugDataSet
            Dim objDrugDin As DrugDataSet.DrugDin
            Dim objRole As DrugDataSet.Role

            ' Turned off so child rows can be added before every key and required column is
            ' filled.
            objDrugDataSet.EnforceConstraints = False

            Dim objNewGeneric As DrugDataSet.DrugGeneric = objDrugDataSet.DrugGenerics.NewDrugGeneric
            objDrugDataSet.DrugGenerics.AddDrugGeneric(objNewGeneric)
            objNewGeneric.Seq = objGeneric.Seq
            objDrugDin = objDrugDataSet.DrugDins.NewDrugDin()
            objDrugDin.SetParentRow(objNewGeneric)
            objDrugDataSet.DrugDins.AddDrugDin(objDrugDin)
            objDrugDin.Din = objDin.Din

            objRole = objDrugDataSet.Roles.NewRole()
            objRole.SetParentRow(objNewGeneric)
            objDrugDataSet.Roles.AddRole(objRole)
            ' The Deleted flag on the role row tells the write whether this is an add or a remove.
            objRole.Deleted = blnDelete
            ' The brand is read from the grid's displayed text rather than from objDin.
            objRole.BrandName = CStr(ctlGrid.Item(ctlGrid.Row(True), 0))

            Dim objDrugRoleID As DrugDataSet.RoleID = objDrugDataSet.RoleIDs.NewRoleID()
            objDrugRoleID.SetParentRow(objRole)
            objDrugDataSet.RoleIDs.AddRoleID(objDrugRoleID)
            Dim objProviderRoleID As ProviderDataSet.RoleID
            ' Each loop keeps only the last provider row's value.
            For Each objProviderRoleID In mobjProviderDataSet.RoleIDs
                objDrugRoleID.Identifier = objProviderRoleID.Identifier
            Next

            Dim objDrugRoleType As DrugDataSet.RoleType = objDrugDataSet.RoleTypes.NewRoleType()
            objDrugRoleType.SetParentRow(objRole)
            objDrugDataSet.RoleTypes.AddRoleType(objDrugRoleType)
            Dim objProviderRoleType As ProviderDataSet.RoleType
            For Each objProviderRoleType In mobjProviderDataSet.RoleTypes
                objDrugRoleType.Code = objProviderRoleType.Code
            Next

            Dim objDrugRoleSite As DrugDataSet.RoleSite = objDrugDataSet.RoleSites.NewRoleSite()
            objDrugRoleSite.SetParentRow(objRole)
            objDrugDataSet.RoleSites.AddRoleSite(objDrugRoleSite)
            ' The site number is read from the local machine key, not the per-user one.
            Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                objDrugRoleSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
            End Using

            WaitCursor(True)
            ' Lets the wait cursor paint before the blocking write.
            Application.DoEvents()
            WriteExecute(22, objDrugDataSet, Me, Nothing, _
             CType(objDrugDataSet, DataSet), False, Nothing, 14, False, 0, Nothing, False)
            WaitCursor(False)
        End If

    End Sub

#End Region

#Region " Control Event "

#Region " CheckBox "
    ''' <summary>
    ''' Saves the setting, then recounts the grid through txt_TextChanged; cmdFind also calls this
    ''' after each search to load the grid.
    ''' </summary>
    Private Sub chkShowBrand_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowBrand.Click

        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            objKey.SetValue(ShowBrand, chkShowBrand.Checked)
        End Using
        txt_TextChanged(Me, Nothing)

    End Sub
    ''' <summary>
    ''' Saves the setting and updates the buttons: Delete works in favourites mode and Insert in
    ''' search mode, and both need a provider. Clearing the boxes raises TextChanged. Starting the
    ''' timer runs one search on the next tick, after this handler returns.
    ''' </summary>
    Private Sub chkFavourite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFavourite.Click

        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            objKey.SetValue(Favourite, chkFavourite.Checked)
        End Using
        cmdDelete.Enabled = (chkFavourite.Checked And Not mobjProviderDataSet Is Nothing)
        cmdInsert.Enabled = (Not chkFavourite.Checked And Not mobjProviderDataSet Is Nothing)
        EnableCriteria()
        DisplayProvider()
        If chkFavourite.Checked Then
            txtBrand.Text = ""
            txtGeneric.Text = ""
        End If
        objTimer.Start()

    End Sub
#End Region

#Region " Button "
    ''' <summary>
    ''' The texts are cleared first, which raises TextChanged against the old results; the results
    ''' are then dropped and the grid emptied.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClear.Click

        txtBrand.Text = Nothing
        txtGeneric.Text = Nothing
        mobjDataSet = Nothing
        ctlGrid.LoadData(0)
        txtBrand.Focus()
        EnableCriteria()

    End Sub
    ''' <summary>
    ''' Restarts the timer so the favourites list is searched again after the removal; inserting
    ''' does not refresh.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDelete.Click

        WriteDrug(True)
        objTimer.Start()

    End Sub
    ''' <summary>
    ''' Empties the grid before any work. Nothing is searched when both boxes are blank and
    ''' favourites mode is off.
    ''' </summary>
    Private Sub cmdFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFind.Click

        mobjDataSet = Nothing
        ctlGrid.LoadData(0)
        Application.DoEvents()
        If (Len(RTrim(txtBrand.Text)) <> 0 Or Len(RTrim(txtGeneric.Text)) <> 0 Or chkFavourite.Checked) Then
            WaitCursor(True)
            Enable(False)
            ' In favourites mode without a provider, mobjDataSet stays Nothing and the grid stays
            ' empty.
            If chkFavourite.Checked Then
                If Not mobjProviderDataSet Is Nothing Then
                    Dim objDataProcess As DataProcess
                    ' Works on a copy, so the provider's Names rows survive for DisplayProvider
                    ' after DeleteTable runs on the copy.
                    Dim objProviderDataSet As ProviderDataSet = mobjProviderDataSet.Copy

                    objDataProcess = New DataProcess
                    objDataProcess.DeleteTable(objProviderDataSet.Names)
                    mobjDataSet = ReadExecute(False, 13, objProviderDataSet, 22, 19, Text, "")
                End If
            Else
                ' Builds a query set of one generic row, with an optional brand din and an
                ' optional ingredient row.
                Dim objDrugDataSet As New DrugDataSet

                objDrugDataSet.EnforceConstraints = False
                Dim objDrugGeneric As DrugDataSet.DrugGeneric = objDrugDataSet.DrugGenerics.NewDrugGeneric()
                objDrugDataSet.DrugGenerics.AddDrugGeneric(objDrugGeneric)
                If Len(RTrim(txtBrand.Text)) <> 0 Then
                    Dim objDrugDin As DrugDataSet.DrugDin = objDrugDataSet.DrugDins.NewDrugDin()
                    objDrugDin.SetParentRow(objDrugGeneric)
                    objDrugDataSet.DrugDins.AddDrugDin(objDrugDin)
                    objDrugDin.Din = "*"
                    ' A trailing "*" is added to each term, so typing "amox" sends "amox*".
                    objDrugDin.BrandName = RTrim(txtBrand.Text) & "*"
                End If
                If OnGeneric Then
                    Dim objDrugIngredient As DrugDataSet.DrugIngredientList = objDrugDataSet.DrugIngredientLists.NewDrugIngredientList()
                    objDrugIngredient.SetParentRow(objDrugGeneric)
                    objDrugDataSet.DrugIngredientLists.AddDrugIngredientList(objDrugIngredient)
                    objDrugIngredient.Description = RTrim(txtGeneric.Text) & "*"
                End If

                mobjDataSet = ReadExecute(False, 22, objDrugDataSet, 22, 19, Text, "")
            End If
            ' Saves the show-brand setting and loads the grid from the new results.
            chkShowBrand_Click(Me, Nothing)
            WaitCursor(False)
            Enable(True)
        End If

    End Sub
    Private Sub cmdInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInsert.Click

        WriteDrug(False)

    End Sub
    Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNew.Click

        ' Opens a new drug form, then cancels this one.
        LoadForm(New Drug, Nothing)
        cmdCancel.PerformClick()

    End Sub
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' Runs a search when no results exist yet; otherwise this handler does nothing more.
        If mobjDataSet Is Nothing Then cmdFind_Click(Me, Nothing)

    End Sub
    ''' <summary>
    ''' The provider dialog starts from the current provider. On OK the provider is replaced, and
    ''' chkFavourite_Click updates the buttons and schedules a search.
    ''' </summary>
    Private Sub cmdProvider_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProvider.Click

        Dim objForm As New FindProvider
        With objForm
            .ProviderOnly = True
            .Referred = True
            .Wild = True
            CType(objForm, IData).DataSet = mobjProviderDataSet
            If .ShowDialog(Me) = DialogResult.OK Then
                mobjProviderDataSet = CType(objForm, IData).DataSet
                DisplayProvider()
                chkFavourite_Click(Me, Nothing)
            End If
            .Dispose()
        End With

    End Sub
#End Region

#Region " TextBox "
    ''' <summary>
    ''' Counts the grid rows under the current filter and reloads the grid with that count. When
    ''' generic search and show-brand are both on, each din of a passing generic is its own row: a
    ''' generic with 3 dins gives 3 rows, otherwise 1.
    ''' </summary>
    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGeneric.TextChanged, txtBrand.TextChanged

        EnableCriteria()

        Dim intCount As Integer
        Dim objGeneric As DrugDataSet.DrugGeneric
        Dim objDin As DrugDataSet.DrugDin

        If Not mobjDataSet Is Nothing Then
            For Each objGeneric In mobjDataSet.DrugGenerics
                If Filter(objGeneric) Then
                    If OnGeneric And chkShowBrand.Checked Then
                        For Each objDin In objGeneric.GetChildRows(mobjDataSet.DrugGenerics.ChildRelations(0))
                            intCount = intCount + 1
                        Next
                    Else
                        intCount = intCount + 1
                    End If
                End If
            Next
        End If
        ctlGrid.LoadData(intCount)

    End Sub
#End Region

#End Region

#Region " Grid Event "
    ''' <summary>
    ''' Column order here decides the ColumnIndex values and the column 0 brand read in WriteDrug
    ''' and IData.DataSet.
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout

        With ctlGrid
            .Column(New GridColumn(GridDataType.Text, "Brand", Nothing, 180, 0, False, False, False, False, False, Nothing))
            .Column(New GridColumn(GridDataType.Text, "Strength", Nothing, 90, 0, False, False, False, False, False, Nothing))
            .Column(New GridColumn(GridDataType.Text, "Generic", Nothing, 200, 0, False, False, False, False, False, Nothing))
            .Column(New GridColumn(GridDataType.Text, "Form", Nothing, 120, 0, False, False, False, False, False, Nothing))
        End With

    End Sub

    ''' <summary>
    ''' Fills rows in the same order as txt_TextChanged counts them. Strength, Form and Generic use
    ''' the last matching child and go on the first row of each generic only. When expanded, the
    ''' later din rows of that generic get only a brand.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad

        Dim intRow As Integer

        ' Relation positions (0 din, 1 form, 2 route, 3 ingredient) follow the DrugGenerics child
        ' relations and are shared with WriteDrug and IData.DataSet.
        Dim objRelationGeneric As DataRelation = mobjDataSet.DrugGenerics.ChildRelations(0)
        Dim objGeneric As DrugDataSet.DrugGeneric
        Dim objRelationDin As DataRelation
        Dim objRelationForm As DataRelation = mobjDataSet.DrugGenerics.ChildRelations(1)
        objRelationDin = mobjDataSet.DrugGenerics.ChildRelations(3)

        Dim objIngredient As DrugDataSet.DrugIngredientList
        Dim objForm As DrugDataSet.Form
        Dim objDin As DrugDataSet.DrugDin

        For Each objGeneric In mobjDataSet.DrugGenerics
            If Filter(objGeneric) Then
                ctlGrid.Item(intRow, ColumnIndex.Strength) = objGeneric.Strength
                For Each objForm In objGeneric.GetChildRows(objRelationForm)
                    ctlGrid.Item(intRow, ColumnIndex.Form) = objForm.Description
                Next
                For Each objIngredient In objGeneric.GetChildRows(objRelationDin)
                    ctlGrid.Item(intRow, ColumnIndex.Generic) = objIngredient.Description
                Next
                If OnGeneric And chkShowBrand.Checked Then
                    For Each objDin In objGeneric.GetChildRows(objRelationGeneric)
                        ctlGrid.Item(intRow, ColumnIndex.Brand) = objDin.BrandName
                        intRow = intRow + 1
                    Next
                Else
                    ctlGrid.Item(intRow, ColumnIndex.Brand) = objGeneric.BrandName
                    intRow = intRow + 1
                End If
            End If
        Next
        ' Puts the current cell back on the Brand column after loading.
        ctlGrid.Col = 0

    End Sub

    ''' <summary>
    ''' Opening a grid row acts as pressing OK.
    ''' </summary>
    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open

        cmdOK.PerformClick()

    End Sub
#End Region

#Region " Timer Event "
    ''' <summary>
    ''' Stopped first so each Start gives exactly one search.
    ''' </summary>
    Private Sub objTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles objTimer.Tick

        objTimer.Stop()
        cmdFind_Click(Me, Nothing)

    End Sub
#End Region

#Region " Sub "
    ''' <summary>
    ''' Turns the command buttons off while a search runs and back on afterwards.
    ''' </summary>
    Private Sub Enable(ByVal blnEnable As Boolean)

        cmdOK.Enabled = blnEnable
        cmdNew.Enabled = blnEnable
        cmdCancel.Enabled = blnEnable
        cmdClear.Enabled = blnEnable
        cmdFind.Enabled = blnEnable

    End Sub
#End Region

#Region " IData Property "

    ''' <summary>
    ''' The getter returns Nothing when there are no results, or when ctlGrid.Row lies past the
    ''' counted rows. Otherwise it returns a new set describing the selected row: brand from the
    ''' grid, Seq and Strength from the generic, and the last din, form, route and ingredient of
    ''' that generic. The din brand is set to "*", and form and route default to "".
    ''' </summary>
    Private Property IDataSet() As DataSet Implements IData.DataSet
        Get
            IDataSet = Nothing
            If Not mobjDataSet Is Nothing Then
                Dim objDrugDataSet As New DrugDataSet
                Dim objDrugGeneric As DrugDataSet.DrugGeneric
                Dim objDrugDin As DrugDataSet.DrugDin
                Dim intCount As Integer
                Dim blnFound As Boolean

                objDrugDataSet.EnforceConstraints = False
                Dim objNewDin As DrugDataSet.DrugDin
                Dim objNewGeneric As DrugDataSet.DrugGeneric = objDrugDataSet.DrugGenerics.NewDrugGeneric()
                objDrugDataSet.DrugGenerics.AddDrugGeneric(objNewGeneric)

                objNewGeneric.BrandName = CStr(ctlGrid.Item(ctlGrid.Row(True), 0))
                objNewDin = objDrugDataSet.DrugDins.NewDrugDin()
                objNewDin.SetParentRow(objNewGeneric)
                objDrugDataSet.DrugDins.AddDrugDin(objNewDin)

                Dim objNewIngredientList As DrugDataSet.DrugIngredientList
                Dim objNewForm As DrugDataSet.Form = objDrugDataSet.Forms.NewForm()
                objNewForm.SetParentRow(objNewGeneric)
                objDrugDataSet.Forms.AddForm(objNewForm)
                objNewForm.Description = ""
                Dim objNewRoute As DrugDataSet.Route = objDrugDataSet.Routes.NewRoute()
                objNewRoute.SetParentRow(objNewGeneric)
                objDrugDataSet.Routes.AddRoute(objNewRoute)
                objNewRoute.Description = ""
                objNewIngredientList = objDrugDataSet.DrugIngredientLists.NewDrugIngredientList()
                objNewIngredientList.SetParentRow(objNewGeneric)
                objDrugDataSet.DrugIngredientLists.AddDrugIngredientList(objNewIngredientList)

                Dim objRelationGeneric As DataRelation = mobjDataSet.DrugGenerics.ChildRelations(0)
                Dim objRelationForm As DataRelation = mobjDataSet.DrugGenerics.ChildRelations(1)
                Dim objRelationRoute As DataRelation = mobjDataSet.DrugGenerics.ChildRelations(2)
                Dim objRelationDin As DataRelation = mobjDataSet.DrugGenerics.ChildRelations(3)

                ' Same row counting as txt_TextChanged; the loop stops on the generic whose rows
                ' pass ctlGrid.Row.
                For Each objDrugGeneric In mobjDataSet.DrugGenerics
                    If Filter(objDrugGeneric) Then
                        If OnGeneric And chkShowBrand.Checked Then
                            For Each objDrugDin In objDrugGeneric.GetChildRows(objRelationGeneric)
                                intCount = intCount + 1
                            Next
                        Else
                            intCount = intCount + 1
                        End If
                    End If
                    If intCount > ctlGrid.Row Then
                        blnFound = True
                        Exit For
                    End If
                Next

                If blnFound Then
                    objNewGeneric.Seq = objDrugGeneric.Seq
                    objNewGeneric.Strength = objDrugGeneric.Strength
                    Dim objDrugForm As DrugDataSet.Form
                    Dim objDrugRoute As DrugDataSet.Route
                    Dim objDrugIngredientList As DrugDataSet.DrugIngredientList
                    For Each objDrugDin In objDrugGeneric.GetChildRows(objRelationGeneric)
                        objNewDin.Din = objDrugDin.Din
                        objNewDin.BrandName = "*"
                    Next

                    For Each objDrugForm In objDrugGeneric.GetChildRows(objRelationForm)
                        objNewForm.Description = objDrugForm.Description
                    Next
                    For Each objDrugRoute In objDrugGeneric.GetChildRows(objRelationRoute)
                        objNewRoute.Description = objDrugRoute.Description
                    Next
                    For Each objDrugIngredientList In objDrugGeneric.GetChildRows(objRelationDin)
                        objNewIngredientList.Description = objDrugIngredientList.Description
                    Next

                    Return objDrugDataSet
                End If
            End If
        End Get
        Set(ByVal value As DataSet)
            ' Restores the saved check box states; a missing value keeps the designer default.
            ' Setting Checked does not raise Click, so the explicit chkFavourite_Click call below
            ' applies the state and schedules the search.
            chkFavourite.Enabled = True
            cmdProvider.Enabled = True
            Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
                If Not objKey.GetValue(Favourite) Is Nothing Then
                    chkFavourite.Checked = CBool(objKey.GetValue(Favourite))
                End If
                If Not objKey.GetValue(ShowBrand) Is Nothing Then
                    chkShowBrand.Checked = CBool(objKey.GetValue(ShowBrand))
                End If
            End Using
            ' Any other DataSet type leaves the current provider unchanged.
            If TypeOf value Is ProviderDataSet Then
                mobjProviderDataSet = value
            End If
            chkFavourite_Click(Me, Nothing)
        End Set
    End Property

    ''' <summary>
    ''' Does nothing for this form.
    ''' </summary>
    Private Sub IDataClear() Implements IData.Clear

    End Sub
    ''' <summary>
    ''' Does nothing; the passed set is ignored.
    ''' </summary>
    Private Sub IDataLoad(ByVal objDataSet As DataSet) Implements IData.LoadDataSet

    End Sub

#End Region

#Region " ILookUp Property "
    ''' <summary>
    ''' Seeds the brand box with the key that opened the lookup and moves the caret to its end.
    ''' Unless favourites mode is saved as on, the pending timer search is stopped, so the typed
    ''' prefix waits for the user.
    ''' </summary>
    Private WriteOnly Property FirstKeyStroke() As Boolean Implements ILookUp.FirstKeyStroke
        Set(ByVal Value As Boolean)
            If Value Then
                txtBrand.Text = RTrim(Character)
                txtBrand.SelectionStart = Len(txtBrand.Text)
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
                    If objKey.GetValue(Favourite) Is Nothing OrElse _
                     Not CBool(objKey.GetValue(Favourite)) Then objTimer.Stop()
                End Using
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ignored by this form.
    ''' </summary>
    Private WriteOnly Property ILookUpInfo() As Object Implements ILookUp.LookUpInfo
        Set(ByVal Value As Object)

        End Set
    End Property
    ''' <summary>
    ''' No value is assigned, so it returns Nothing; Description and Type below do the same.
    ''' </summary>
    Private ReadOnly Property Code() As String Implements ILookUp.Code
        Get

        End Get
    End Property
    Private ReadOnly Property Description() As String Implements ILookUp.Description
        Get

        End Get
    End Property
    Private ReadOnly Property [Type]() As String Implements ILookUp.Type
        Get

        End Get
    End Property
#End Region

End Class
