''' <summary>
''' A base user control that pairs a toolbar and grid with a notes pane, and remembers its layout
''' for each user. On load it builds the context menu and the New/Open drop-down menus from the
''' overridable Has*, Source and Code members. It then restores grid height, notes visibility and
''' the active-item filter from a per-user registry key, and applies them through AdjustDisplay.
''' Toolbar clicks are routed by button position to the source or code handlers, to the
''' HeroApplication save actions or to grid operations, and each layout change is written back
''' through SaveLayout. OpenBill builds a skeleton invoices dataset from the selected grid cell and
''' hands it to a new Bill form.
''' </summary>
Public Class CdsBase
    Inherits System.Windows.Forms.UserControl
#Region " Private Enum "
    ''' <summary>
    ''' These values must match the positions of the buttons in tlbMain.Buttons, separators
    ''' included, because the click handler compares IndexOf against them. For example, Save is 3,
    ''' so it must be the fourth button.
    ''' </summary>
    Private Enum ToolBarIndex
        NewSource
        OpenSource
        Separator0
        Save
        SaveAndClose
        Separator1
        LookUp
        Separator2
        DeleteItem
        Separator3
        Notes
        Separator4
        ActiveItem
        AllItem
    End Enum
#End Region

#Region " Private Constant "
    ''' <summary>
    ''' True when every item is listed rather than only active ones. AdjustDisplay sets it from
    ''' btnActiveItem, and ViewChange inverts it.
    ''' </summary>
    Private mblnAllItem As Boolean
#End Region

#Region " Public Property "
    ''' <summary>
    ''' Code and Source default to the control's name and become the captions of the menu items
    ''' built at load.
    ''' </summary>
    Public Overridable ReadOnly Property Code() As String
        Get
            Return Me.Name
        End Get
    End Property

    ''' <summary>
    ''' The Has* flags decide at load which menu items exist. For the New and Open toolbar buttons,
    ''' they decide whether the source handler or the code handler runs.
    ''' </summary>
    Public Overridable ReadOnly Property HasNewCode() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property HasNewSource() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property HasOpenCode() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property HasOpenSource() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property Source() As String
        Get
            Return Me.Name
        End Get
    End Property
#End Region

#Region " Public Sub "
    ''' <summary>
    ''' Empty here; mnuNewSource_Click and mnuOpenSource_Click reach these through Ctrl+N, Ctrl+O,
    ''' the menus and the toolbar.
    ''' </summary>
    Public Overridable Sub NewSource()

    End Sub

    Public Overridable Sub OpenSource()

    End Sub
#End Region

#Region " Public Function "
    Public Overridable Sub mnuNewCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        HeroApplication.NewCode(ctlGrid.LookUpInfo(-1))

    End Sub

    Public Overridable Sub mnuOpenCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        HeroApplication.OpenCode(ctlGrid.LookUpInfo(-1))

    End Sub

    ''' <summary>
    ''' Inverts the flag rather than reading the buttons, so it relies on AdjustDisplay having
    ''' synced them. The cast throws InvalidCastException unless the derived control implements
    ''' IData.
    ''' </summary>
    Public Overridable Sub ViewChange()
        mblnAllItem = Not mblnAllItem
        CType(Me, HeroClass._Interface.IData).DataSet = Nothing
    End Sub
#End Region

#Region " Protected Property "
    Protected Property DisplayAllItem() As Boolean
        Get
            Return mblnAllItem
        End Get
        Set(ByVal Value As Boolean)
            mblnAllItem = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the parent form's patients dataset only when its Patients table has rows; with zero
    ''' rows the getter falls through and returns Nothing.
    ''' </summary>
    Protected ReadOnly Property PatientsDataSet() As DataSet
        Get
            Dim dsoPatients As HeroClass.PatientsDataSet = _
                CType(CType(Me.ParentForm, HeroClass._Interface.IDatas).DataSet, HeroClass.PatientsDataSet)

            If dsoPatients.Patients.Count Then
                Return dsoPatients
            End If
        End Get
    End Property

    ''' <summary>
    ''' Decides the registry key suffix and the layout defaults used at load.
    ''' </summary>
    Protected ReadOnly Property Profile() As Boolean
        Get
            Return TypeOf Me.Parent Is Profile
        End Get
    End Property

    Protected WriteOnly Property IsReadOnly() As Boolean
        Set(ByVal Value As Boolean)
            tpeNotes.IsReadOnly = Value
        End Set
    End Property
#End Region

#Region " Protected Sub "
    ''' <summary>
    ''' The form is loaded empty first, and the patients dataset, which may be Nothing, is assigned
    ''' afterwards through IData.
    ''' </summary>
    Protected Sub NewBill()
        Dim _Bill As New Bill

        HeroApplication.LoadForm(_Bill, Nothing)
        CType(_Bill, HeroClass._Interface.IData).DataSet = Me.PatientsDataSet
    End Sub

    ''' <summary>
    ''' intCol selects the grid column on the current row that holds the invoice number. An empty
    ''' cell shows a message instead of opening a form.
    ''' </summary>
    Protected Sub OpenBill(ByVal intCol As Integer)
        Dim strInvoiceNo As String

        strInvoiceNo = ctlGrid.Item(ctlGrid.Row, intCol)
        If Len(strInvoiceNo) Then
            Dim dsoInvoices As New HeroClass.InvoicesDataSet

            ' Relaxes constraints so that the new rows can be added while their other required
            ' columns are unset.
            dsoInvoices.EnforceConstraints = False

            Dim dtrInvoicesInvoice As HeroClass.InvoicesDataSet.Invoice = _
                dsoInvoices.Invoices.NewInvoice
            dsoInvoices.Invoices.AddInvoice(dtrInvoicesInvoice)

            Dim drvInvoiceNosInvoiceNo As HeroClass.InvoicesDataSet.InvoiceNo = _
                dsoInvoices.InvoiceNos.NewInvoiceNo
            ' InvoiceNo and SiteNo rows are both parented to the single Invoice row, so the
            ' dataset describes one invoice.
            drvInvoiceNosInvoiceNo.SetParentRow(dtrInvoicesInvoice)
            dsoInvoices.InvoiceNos.AddInvoiceNo(drvInvoiceNosInvoiceNo)
            drvInvoiceNosInvoiceNo.SiteInvoiceNo = strInvoiceNo

            Dim drvSiteNosSiteNo As HeroClass.InvoicesDataSet.SiteNo = dsoInvoices.SiteNos.NewSiteNo
            drvSiteNosSiteNo.SetParentRow(dtrInvoicesInvoice)
            dsoInvoices.SiteNos.AddSiteNo(drvSiteNosSiteNo)
            Using rkyLocalMachine As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                ' The site namespace comes from the machine-wide SiteNo registry value, not from
                ' the grid.
                drvSiteNosSiteNo._NameSpace = CStr(rkyLocalMachine.GetValue("SiteNo"))
            End Using

            HeroApplication.LoadForm(New Bill, dsoInvoices)
        Else
            MsgBox("No source document exists for the current item.", MsgBoxStyle.Exclamation, Me.Name)
        End If
    End Sub
#End Region

#Region " Readonly Property "
    ''' <summary>
    ''' CreateSubKey opens the key or creates it, one per user and control name. For example, a
    ''' control named X inside a Profile uses ...\FormLayout\&lt;user&gt;\XProfile. Each read opens
    ''' a new key that the caller must close.
    ''' </summary>
    Private ReadOnly Property RegistryKey() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey( _
                    "Software\Soldevo\HEROCMS\FormLayout\" & HeroClass.Proxy.User & "\" & Me.Name & _
                    IIf(Me.Profile, "Profile", ""))
        End Get
    End Property

    Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey( _
                    "Software\Soldevo\HEROCMS\")
        End Get
    End Property
#End Region

#Region " Event "
#Region " Control.OnEvent "
    Private Sub tlbMain_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
        ' A separator's index matches no case, so clicks on separators do nothing.
        Select Case tlbMain.Buttons.IndexOf(e.Button)
            Case ToolBarIndex.NewSource
                If Me.HasNewSource Then
                    Me.mnuNewSource_Click(Me, Nothing)
                Else
                    Me.mnuNewCode_Click(Me, Nothing)
                End If
            Case ToolBarIndex.OpenSource
                If Me.HasOpenSource Then
                    Me.mnuOpenSource_Click(Me, Nothing)
                Else
                    Me.mnuOpenCode_Click(Me, Nothing)
                End If

            Case ToolBarIndex.Save
                HeroApplication.Save()

            Case ToolBarIndex.SaveAndClose
                HeroApplication.SaveAndClose()

            Case ToolBarIndex.LookUp
                ctlGrid.LookUpCode()

            Case ToolBarIndex.DeleteItem
                ctlGrid.DeleteItem()

            Case ToolBarIndex.Notes
                ' Persists the new notes state before reapplying the layout.
                Me.SaveLayout("NotesVisible", btnNotes.Pushed)

                Call Me.AdjustDisplay()

            Case ToolBarIndex.ActiveItem
                ' The Active and All buttons are kept opposite. Each click pushes the other button
                ' the opposite way, flips the view and stores the ActiveItem state.
                btnAllItem.Pushed = Not btnActiveItem.Pushed
                Me.ViewChange()
                Me.SaveLayout("ActiveItem", btnActiveItem.Pushed)

            Case ToolBarIndex.AllItem
                btnActiveItem.Pushed = Not btnAllItem.Pushed
                Me.ViewChange()
                Me.SaveLayout("ActiveItem", btnActiveItem.Pushed)
        End Select
    End Sub

    ''' <summary>
    ''' Handles the Load event: it builds the menus first, then restores the saved layout.
    ''' </summary>
    Private Sub CdsBase_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim _MenuItem As MenuItem

        Me.ContextMenu = New ContextMenu
        ' Two caption-less items bound to Ctrl+N and Ctrl+O are added and then hidden, before the
        ' visible items are added.
        Me.ContextMenu.MenuItems.Add( _
                    New MenuItem(Nothing, _
                    AddressOf Me.mnuNewSource_Click, Shortcut.CtrlN))
        Me.ContextMenu.MenuItems.Add( _
                    New MenuItem(Nothing, _
                    AddressOf Me.mnuOpenSource_Click, Shortcut.CtrlO))
        For Each _MenuItem In Me.ContextMenu.MenuItems
            _MenuItem.Visible = False
        Next

        ' Each visible item goes into the context menu, and a clone goes into the drop-down,
        ' because a MenuItem can belong to only one menu.
        btnNew.DropDownMenu = New ContextMenu
        If Me.HasNewSource Then
            _MenuItem = New MenuItem(Me.Source, _
                    AddressOf Me.mnuNewSource_Click, Shortcut.CtrlN)
            Me.ContextMenu.MenuItems.Add(_MenuItem)
            btnNew.DropDownMenu.MenuItems.Add(_MenuItem.CloneMenu())
        End If
        If Me.HasNewCode Then
            _MenuItem = New MenuItem(Me.Code, _
                    AddressOf Me.mnuNewCode_Click)
            Me.ContextMenu.MenuItems.Add(_MenuItem)
            btnNew.DropDownMenu.MenuItems.Add(_MenuItem.CloneMenu())
        End If

        btnOpen.DropDownMenu = New ContextMenu
        If Me.HasOpenSource Then
            _MenuItem = New MenuItem(Me.Source, _
                    AddressOf Me.mnuOpenSource_Click, Shortcut.CtrlO)
            Me.ContextMenu.MenuItems.Add(_MenuItem)
            btnOpen.DropDownMenu.MenuItems.Add(_MenuItem.CloneMenu())
        End If
        If Me.HasOpenCode Then
            _MenuItem = New MenuItem(Me.Code, _
                    AddressOf Me.mnuOpenCode_Click)
            Me.ContextMenu.MenuItems.Add(_MenuItem)
            btnOpen.DropDownMenu.MenuItems.Add(_MenuItem.CloneMenu())
        End If

        Dim rkyLayout As Microsoft.Win32.RegistryKey = RegistryKey
        ' The default is half the control height; for example, 400 gives 200. Me.Height / 2 is a
        ' Double, so CInt rounds it.
        ctlGrid.Height = CInt(rkyLayout.GetValue("GridHeight", Me.Height / 2))

        ' Outside a Profile, notes are shown and the active-only filter is off by default; inside
        ' a Profile it is the reverse.
        btnNotes.Pushed = CBool(rkyLayout.GetValue("NotesVisible", Not Me.Profile))
        btnActiveItem.Pushed = CBool(rkyLayout.GetValue("ActiveItem", Me.Profile))
        rkyLayout.Close()

        ' Applies the restored button states to the docking, the visibility and the flag.
        Me.AdjustDisplay()
    End Sub
#End Region

#Region " Utility "
    Private Sub AdjustDisplay()
        ' When notes are shown, the grid docks to the top so the splitter and notes take the
        ' remaining space; otherwise the grid fills the control.
        ctlGrid.Dock = IIf(btnNotes.Pushed, DockStyle.Top, DockStyle.Fill)
        tpeNotes.Visible = btnNotes.Pushed
        splHorizontal.Visible = btnNotes.Pushed

        ' Re-derives the flag and the All button from the Active button, so the two buttons always
        ' start out opposite.
        mblnAllItem = Not btnActiveItem.Pushed
        btnAllItem.Pushed = mblnAllItem
    End Sub

    ''' <summary>
    ''' Opens, writes and closes the layout key on every call, so each change is persisted at once.
    ''' </summary>
    Private Sub SaveLayout(ByVal strName As String, ByVal objValue As Object)
        Dim rkyLayout As Microsoft.Win32.RegistryKey = RegistryKey
        rkyLayout.SetValue(strName, objValue)
        rkyLayout.Close()
    End Sub
#End Region

#Region " Control.OnEvent "
    Private Sub splHorizontal_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splHorizontal.SplitterMoved
        ' Stores the height that a dragged splitter leaves the grid, which Load reads back as
        ' GridHeight.
        Me.SaveLayout("GridHeight", ctlGrid.Height)
    End Sub

    ''' <summary>
    ''' These adapters let menus and toolbar reach the overridable NewSource and OpenSource through
    ''' event-handler signatures.
    ''' </summary>
    Private Sub mnuNewSource_Click( _
                    ByVal sender As System.Object, _
                    ByVal e As System.EventArgs)
        Me.NewSource()
    End Sub

    Private Sub mnuOpenSource_Click( _
                    ByVal sender As System.Object, _
                    ByVal e As System.EventArgs)
        Me.OpenSource()
    End Sub
#End Region
#End Region
End Class
