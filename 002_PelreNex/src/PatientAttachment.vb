' Shows a patient's attachments in a grid, with a detail view for the selected row and toolbar and
' menu commands to create or open an attachment. Activate fetches a CdsDataSet through the parent
' form's IRecord once and caches it in mobjDataSet. It then sizes the grid, whose DataLoad handler
' fills the cells and selects row 0; RowChange then passes the detail view a one-row dataset built
' by AttachmentsDataSet. Setting IData.DataSet or calling IData.Clear drops the cached data so
' that the next Activate fetches it again. The active/all filter lives in mblnAllItem, and the
' grid height and filter choice persist in a per-user registry key.
#Region "Imports"

Imports HeroClass
Imports Microsoft.Win32

#End Region

Public Class PatientAttachment
    Implements HeroClass._Interface.IData
#Region "Public Declarations"

#End Region

#Region "Private Declarations"

    ''' <summary>
    ''' Cached fetch result, or Nothing when no data has been loaded; RowCount and ctlGrid_DataLoad
    ''' assume it is set.
    ''' </summary>
    Private mobjDataSet As CdsDataSet
    ''' <summary>
    ''' True when inactive attachments are listed too; kept equal to btnAllItem.Pushed.
    ''' </summary>
    Private mblnAllItem As Boolean
    ''' <summary>
    ''' Appended to the control name in ctlGrid_RegistryKey, so changing it gives the grid a
    ''' different key string.
    ''' </summary>
    Private Const GridVersion As Integer = 1006

#End Region

#Region "Private Enumerations"

    ''' <summary>
    ''' Values must match the button positions in tlbMain, because tlbMain_ButtonClick compares them
    ''' with IndexOf; Separator0 holds position 2.
    ''' </summary>
    Private Enum ToolBarIndex
        NewSource

        OpenSource

        Separator0

        ActiveItem

        AllItem
    End Enum

    ''' <summary>
    ''' Used as grid column indices, so the order must match the columns added in
    ''' ctlGrid_BuildLayout.
    ''' </summary>
    Private Enum ColumnIndex
        CreateDate

        ReceiveDate

        Type

        TypeDescription

        Status

        Priority

        Source

        Description

        Role

        Notes

        EditDate

        EditTime

        User

        Domain
    End Enum

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Builds a new AttachmentsDataSet holding one Attachment row and one child AttachmentNo row,
    ''' which carries the Identifier of the grid's selected row. It returns Nothing when no data is
    ''' loaded, when the selected row is not below RowCount, or when no displayed row matches.
    ''' Constraints are off because the new rows carry only the parent link and the Identifier.
    ''' </summary>
    Private ReadOnly Property AttachmentsDataSet() As DataSet
        Get
            Dim objDataSet As HeroClass.AttachmentsDataSet
            Dim objAttachment As HeroClass.AttachmentsDataSet.Attachment
            Dim objAttachmentNo As HeroClass.AttachmentsDataSet.AttachmentNo
            Dim objAttachmentDataRow As CdsDataSet.Attachment
            Dim objAttachmentNoDataRow As CdsDataSet.AttachmentNo
            Dim objAttachmentNoRelation As DataRelation
            Dim intRowNumber As Integer

            If Not mobjDataSet Is Nothing Then
                ' Row(False) is the selected grid row, and it is only valid when it is below the
                ' number of displayed rows.
                If ctlGrid.Row(False) < RowCount Then

                    objDataSet = New HeroClass.AttachmentsDataSet
                    objDataSet.EnforceConstraints = False
                    objAttachment = objDataSet.Attachments.NewAttachment

                    objDataSet.Attachments.AddAttachment(objAttachment)

                    objAttachmentNo = objDataSet.AttachmentNos.NewAttachmentNo
                    objAttachmentNo.SetParentRow(objAttachment)
                    objDataSet.AttachmentNos.AddAttachmentNo(objAttachmentNo)

                    ' The AttachmentNo rows are read through relation 0 of the cached Attachments
                    ' table.
                    objAttachmentNoRelation = mobjDataSet.Attachments.ChildRelations(0)

                    ' Grid row N is the Nth row that passes DisplayRow. For example, with A
                    ' active, B inactive and C active in active-only mode, A maps to row 0 and C
                    ' to row 1, so selecting row 1 picks C.
                    For Each objAttachmentDataRow In mobjDataSet.Attachments
                        If Me.DisplayRow(objAttachmentDataRow) Then

                            If intRowNumber = ctlGrid.Row(False) Then
                                For Each objAttachmentNoDataRow In objAttachmentDataRow.GetChildRows(objAttachmentNoRelation)
                                    ' When there are several child rows, the Identifier of the
                                    ' last one is kept.
                                    objAttachmentNo.Identifier = objAttachmentNoDataRow.Identifier
                                Next
                                AttachmentsDataSet = objDataSet
                            End If
                            intRowNumber = intRowNumber + 1
                        End If
                    Next
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' With blnDisplayAllItem left True, this applies the current filter. Passed False, the first
    ''' operand is always False, so the result is just the row's Active flag.
    ''' </summary>
    Private ReadOnly Property DisplayRow(ByVal objDataRow As Data.DataRow, Optional ByVal blnDisplayAllItem As Boolean = True) As Boolean
        Get
            Dim objAttachment As CdsDataSet.Attachment

            objAttachment = CType(objDataRow, CdsDataSet.Attachment)

            Return (mblnAllItem And blnDisplayAllItem) OrElse objAttachment.Active
        End Get
    End Property

    ''' <summary>
    ''' Returns the parent form's PatientsDataSet only when it holds at least one patient, and
    ''' Nothing otherwise.
    ''' </summary>
    Private ReadOnly Property PatientsDataSet() As DataSet
        Get
            Dim objDataSet As HeroClass.PatientsDataSet

            objDataSet = CType(CType(Me.ParentForm, HeroClass._Interface.IDatas).DataSet, HeroClass.PatientsDataSet)
            If objDataSet.Patients.Count Then
                Return objDataSet
            End If
        End Get
    End Property

    Private ReadOnly Property RegistryKey() As Microsoft.Win32.RegistryKey
        Get
            ' CreateSubKey opens the key or creates it, so reads and writes never find it absent;
            ' callers dispose it with Using.
            Return Registry.CurrentUser.CreateSubKey("Software\Soldevo\GALRILIO\FormLayout\" & HeroClass.Proxy.User & "\" & Me.Name)
        End Get
    End Property

    ''' <summary>
    ''' Counts the rows that pass DisplayRow under the current filter; this is the row count handed
    ''' to the grid.
    ''' </summary>
    Private ReadOnly Property RowCount() As Integer
        Get
            Dim intCount As Integer
            Dim objAttachmentDataRow As CdsDataSet.Attachment

            For Each objAttachmentDataRow In mobjDataSet.Attachments
                If Me.DisplayRow(objAttachmentDataRow) Then
                    intCount = intCount + 1
                End If
            Next

            Return intCount
        End Get
    End Property

    ''' <summary>
    ''' Makes the two filter buttons act as a pair, with exactly one pushed, and derives mblnAllItem
    ''' from the active-only button.
    ''' </summary>
    Private Sub AdjustDisplay()
        mblnAllItem = Not btnActiveItem.Pushed
        btnAllItem.Pushed = mblnAllItem
    End Sub

#End Region

#Region "Event"

    Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
        ' Toolbar positions are mapped to commands through ToolBarIndex.
        Select Case tlbMain.Buttons.IndexOf(e.Button)
            Case ToolBarIndex.NewSource
                mnuNewSource_Click(Me, Nothing)

            Case ToolBarIndex.OpenSource
                mnuOpenSource_Click(Me, Nothing)

            ' Each filter button pushes the opposite state onto its partner, saves the choice, and
            ' then clears the data so the grid is rebuilt under the new filter.
            Case ToolBarIndex.ActiveItem
                btnAllItem.Pushed = Not btnActiveItem.Pushed
                Me.mblnAllItem = btnAllItem.Pushed
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
                    objKey.SetValue("ActiveItem", btnActiveItem.Pushed)
                End Using

                ' Going through the IData setter discards the cached data and refetches with
                ' operation 20 when data was loaded.
                CType(Me, HeroClass._Interface.IData).DataSet = Nothing

            Case ToolBarIndex.AllItem
                btnActiveItem.Pushed = Not btnAllItem.Pushed
                Me.mblnAllItem = btnAllItem.Pushed
                Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
                    objKey.SetValue("ActiveItem", btnActiveItem.Pushed)
                End Using

                CType(Me, HeroClass._Interface.IData).DataSet = Nothing
        End Select
    End Sub

    Private Sub PatientLab_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim muiMenu As MenuItem

        ' The embedded detail view is only for display; editing goes through the Attachment form.
        Me.AttachmentView.IsReadOnly = True

        Me.ContextMenu = New ContextMenu
        ' These caption-less items only add the Ctrl+N and Ctrl+O shortcuts to the control's
        ' context menu and are hidden straight after.
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, New EventHandler(AddressOf mnuNewSource_Click), Shortcut.CtrlN))
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, New EventHandler(AddressOf mnuOpenSource_Click), Shortcut.CtrlO))

        For Each muiMenu In Me.ContextMenu.MenuItems
            muiMenu.Visible = False
        Next

        btnNew.DropDownMenu = New ContextMenu
        ' The same MenuItem instance is added both to the context menu and to the button
        ' drop-down.
        muiMenu = New MenuItem("Attachment", New EventHandler(AddressOf mnuNewSource_Click), Shortcut.CtrlN)
        Me.ContextMenu.MenuItems.Add(muiMenu)
        btnNew.DropDownMenu.MenuItems.Add(muiMenu)

        btnOpen.DropDownMenu = New ContextMenu
        muiMenu = New MenuItem("Attachment", New EventHandler(AddressOf mnuOpenSource_Click), Shortcut.CtrlO)
        Me.ContextMenu.MenuItems.Add(muiMenu)
        btnOpen.DropDownMenu.MenuItems.Add(muiMenu)

        ' Restores the saved layout; keys written by earlier sessions are optional.
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            If Not objKey.GetValue("GridHeight") Is Nothing Then
                ctlGrid.Height = CType(objKey.GetValue("GridHeight"), Integer)
            End If

            If Not objKey.GetValue("ActiveItem") Is Nothing Then
                btnActiveItem.Pushed = CType(objKey.GetValue("ActiveItem"), Boolean)
            End If
        End Using

        ' Brings mblnAllItem and the All button into line with the restored Active button.
        Me.AdjustDisplay()
    End Sub

    Private Sub splHorizontal_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splHorizontal.SplitterMoved
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            ' Stores the height so PatientLab_Load can restore it next time.
            objKey.SetValue("GridHeight", ctlGrid.Height)
        End Using
    End Sub

    ''' <summary>
    ''' Columns are added in ColumnIndex order. The Role index shows under the caption "Provider".
    ''' </summary>
    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Created", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Received", Nothing, 0, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Character, "Type", Nothing, 80, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Character, "Type Description", Nothing, 100, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Character, "Status", Nothing, 50, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Character, "Priority", Nothing, 50, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Character, "Source", Nothing, 120, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Character, "Description", Nothing, 120, 0, False, False, False, False, False, Nothing))

        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Character, "Provider", Nothing, 80, 0, False, False, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Character, "Notes", Nothing, 50, 0, False, True, True, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Date, "Edit Date", Nothing, 0, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Time, "Edit Time", Nothing, 0, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Character, "User", Nothing, 60, 0, False, True, False, False, False, Nothing))
        ctlGrid.Column(New HeroControl.GridColumn(HeroControl.GridDataType.Character, "Domain", Nothing, 60, 0, False, True, False, False, False, Nothing))
    End Sub

    Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
        strCaption = Me.Name
    End Sub

    ''' <summary>
    ''' Fills one grid row for each attachment that passes DisplayRow, so the rows written equal the
    ''' RowCount that Activate passed to LoadData. Child relations 1 to 6 are fixed positions in the
    ''' cached Attachments table.
    ''' </summary>
    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intRowNumber As Integer
        Dim objSourceDataRow As CdsDataSet.Attachment
        Dim objAttachmentNoRelation As DataRelation
        Dim objAttachmentDomainRelation As DataRelation
        Dim objAttachmentUserRelation As DataRelation
        Dim objAttachmentStatusRelation As DataRelation
        Dim objAttachmentPriorityRelation As DataRelation
        Dim objAttachmentTypeRelation As DataRelation
        Dim objAttachmentDomainDataRow As CdsDataSet.AttachmentDomain
        Dim objAttachmentPriorityDataRow As CdsDataSet.AttachmentPriority
        Dim objAttachmentRoleNameDataRow As CdsDataSet.AttachmentRoleName
        Dim objAttachmentStatusDataRow As CdsDataSet.AttachmentStatus
        Dim objAttachmentTypeDataRow As CdsDataSet.AttachmentType
        Dim objAttachmentUserDataRow As CdsDataSet.AttachmentUser
        Dim blnActive As Boolean
        Dim strColor As String
        Dim strPriority As String

        objAttachmentNoRelation = mobjDataSet.Attachments.ChildRelations(1)
        objAttachmentTypeRelation = mobjDataSet.Attachments.ChildRelations(2)
        objAttachmentStatusRelation = mobjDataSet.Attachments.ChildRelations(3)
        objAttachmentPriorityRelation = mobjDataSet.Attachments.ChildRelations(4)
        objAttachmentUserRelation = mobjDataSet.Attachments.ChildRelations(5)
        objAttachmentDomainRelation = mobjDataSet.Attachments.ChildRelations(6)

        For Each objSourceDataRow In mobjDataSet.Attachments
            If Me.DisplayRow(objSourceDataRow) Then

                ' The row colour depends on the priority code; with several priority rows, the
                ' last one decides.
                For Each objAttachmentPriorityDataRow In objSourceDataRow.GetChildRows(objAttachmentPriorityRelation)
                    strPriority = objAttachmentPriorityDataRow.Code
                Next

                ' Active here means the row's own flag, whatever the filter. For example, an
                ' inactive "High" row listed in all-items mode gets "ATT-HIGH-INACT".
                blnActive = Me.DisplayRow(objSourceDataRow, False)
                Select Case strPriority
                    Case "Low" : strColor = IIf(blnActive, "ATT-LOW-ACT", "ATT-LOW-INACT")
                    Case "Normal" : strColor = IIf(blnActive, "ATT-NORM-ACT", "ATT-NORM-INACT")
                    Case "High" : strColor = IIf(blnActive, "ATT-HIGH-ACT", "ATT-HIGH-INACT")
                    Case "Abnormal" : strColor = IIf(blnActive, "ATT-ABNOR-ACT", "ATT-ABNOR-INACT")
                End Select
                ' Each colour name is registered with the grid under an "Internal$" prefix, using
                ' the colour the application gives for that name.
                ctlGrid.Color("Internal$" & strColor, HeroApplication.Color(strColor))
                ctlGrid.Item(intRowNumber, ColumnIndex.CreateDate) = objSourceDataRow.CreateDate
                ctlGrid.Item(intRowNumber, ColumnIndex.ReceiveDate) = objSourceDataRow.ReceiveDate

                ctlGrid.Item(intRowNumber, ColumnIndex.Source) = objSourceDataRow.Source
                ctlGrid.Item(intRowNumber, ColumnIndex.Description) = objSourceDataRow.Description

                ctlGrid.Item(intRowNumber, ColumnIndex.Notes) = objSourceDataRow.Notes

                For Each objAttachmentRoleNameDataRow In objSourceDataRow.GetChildRows(objAttachmentNoRelation)
                    ' The role column shows the name as "Last, First".
                    ctlGrid.Item(intRowNumber, ColumnIndex.Role) = objAttachmentRoleNameDataRow.LastName & ", " & objAttachmentRoleNameDataRow.FirstName
                Next

                For Each objAttachmentTypeDataRow In objSourceDataRow.GetChildRows(objAttachmentTypeRelation)
                    ctlGrid.Item(intRowNumber, ColumnIndex.Type) = objAttachmentTypeDataRow.Code
                    ctlGrid.Item(intRowNumber, ColumnIndex.TypeDescription) = objAttachmentTypeDataRow.Description
                Next

                For Each objAttachmentStatusDataRow In objSourceDataRow.GetChildRows(objAttachmentStatusRelation)
                    ctlGrid.Item(intRowNumber, ColumnIndex.Status) = objAttachmentStatusDataRow.Code
                Next

                For Each objAttachmentPriorityDataRow In objSourceDataRow.GetChildRows(objAttachmentPriorityRelation)
                    ctlGrid.Item(intRowNumber, ColumnIndex.Priority) = objAttachmentPriorityDataRow.Code
                Next

                ctlGrid.Item(intRowNumber, ColumnIndex.EditDate) = objSourceDataRow.EditDate
                ' The same EditDate value fills both the Date and the Time column; the column type
                ' decides what is shown.
                ctlGrid.Item(intRowNumber, ColumnIndex.EditTime) = objSourceDataRow.EditDate

                For Each objAttachmentUserDataRow In objSourceDataRow.GetChildRows(objAttachmentUserRelation)
                    ctlGrid.Item(intRowNumber, ColumnIndex.User) = objAttachmentUserDataRow.Code
                Next

                For Each objAttachmentDomainDataRow In objSourceDataRow.GetChildRows(objAttachmentDomainRelation)
                    ctlGrid.Item(intRowNumber, ColumnIndex.Domain) = objAttachmentDomainDataRow.Code
                Next

                ' intRowNumber advances only for displayed rows, which keeps grid rows dense and
                ' in the same order AttachmentsDataSet uses.
                ctlGrid.RePaintRow(intRowNumber)
                intRowNumber = intRowNumber + 1
            End If
        Next

        ' Shows the first row in the detail view once the grid is filled.
        ctlGrid_RowChange(0)
    End Sub

    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
        ' Opening a grid cell does the same as the Open command for the selected row.
        mnuOpenSource_Click(Me, Nothing)
    End Sub

    Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
        strRegistryKey = Me.Name & GridVersion
    End Sub

    Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
        ' A grid reload request drops the cache and refetches through the IData setter.
        CType(Me, HeroClass._Interface.IData).DataSet = Nothing
    End Sub

    Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange
        ' The detail view receives Nothing when there is no valid selection.
        CType(AttachmentView, HeroClass._Interface.IData).DataSet = Me.AttachmentsDataSet
    End Sub

#End Region

#Region "_Interface Implementation"

    ''' <summary>
    ''' The getter returns Nothing. The setter ignores Value: it only discards data that is already
    ''' loaded and refetches it at once with operation 20, which skips the wait cursor. If nothing
    ''' is loaded, it does nothing and loading waits for the next Activate.
    ''' </summary>
    Private Property IData_DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get

        End Get
        Set(ByVal Value As System.Data.DataSet)
            If Not mobjDataSet Is Nothing Then
                mobjDataSet = Nothing
                Me.Activate(20)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Leaves the control empty: no cache, an empty detail view and a zero-row grid, until Activate
    ''' fetches again.
    ''' </summary>
    Private Sub IData_Clear() Implements HeroClass._Interface.IData.Clear
        mobjDataSet = Nothing

        CType(Me.AttachmentView, HeroClass._Interface.IData).DataSet = Nothing
        ctlGrid.LoadData(0)
    End Sub

    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Fetches only when nothing is cached, so calling it repeatedly is cheap. Only the default
    ''' operation 19 shows the wait cursor.
    ''' </summary>
    Public Overloads Sub Activate(Optional ByVal intOperation As Integer = 19)

        If mobjDataSet Is Nothing Then
            If intOperation = 19 Then
                HeroApplication.WaitCursor(True)
            End If

            ' Asks the parent form for the attachment view data, with fixed dates and an empty
            ' string as the other arguments.
            mobjDataSet = CType(CType(Me.ParentForm, HeroClass._Interface.IRecord).FetchData(Nothing, FormPatientIndex.AttachmentView, intOperation, #1/1/1900#, #1/1/1900#, ""), CdsDataSet)

            If intOperation = 19 Then
                HeroApplication.WaitCursor(False)
            End If

            ' The grid is sized to the rows that pass the current filter.
            ctlGrid.LoadData(RowCount)
        End If
    End Sub

#End Region

#Region "Private Event"

    Private Sub mnuNewSource_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objAttachment As Attachment

        ' The new Attachment form is loaded without data and then handed the patients dataset,
        ' which is Nothing when there are no patients.
        objAttachment = New Attachment
        HeroApplication.LoadForm(objAttachment, Nothing)

        CType(objAttachment, HeroClass._Interface.IData).DataSet = PatientsDataSet
    End Sub

    Private Sub mnuOpenSource_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objAttachmentDataSet As HeroClass.AttachmentsDataSet

        ' Nothing here means no data is loaded or the selection is not a displayed row, and that
        ' leads to the message below.
        objAttachmentDataSet = CType(AttachmentsDataSet, HeroClass.AttachmentsDataSet)
        If Not objAttachmentDataSet Is Nothing Then
            HeroApplication.LoadForm(New Attachment, objAttachmentDataSet)
        Else
            MsgBox("No items exist to open.", MsgBoxStyle.Exclamation, Me.Name)
        End If
    End Sub

#End Region

End Class
