' Main MDI window of the application, with Shared members through which child windows reach its
' one instance. On load it can ask the user to log on, reads the site's flags from the server to
' enable menu and toolbar items, and restores its layout from the user's registry key. LoadForm
' opens child windows or brings forward one that already shows the same record, and lists them in
' the tree of open windows. ClosingForm and Save handle unsaved records, Notify passes changes to
' listening windows, and Color and UsersAndRoles read lookup data from the server. Timers drive
' the status bar, the licence check, the idle lock and transmission; the server's answers arrive
' on another thread and are moved back to the window's thread with Invoke before any control is
' touched.
Partial Public Class HeroApplication
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Action and FindNode check this field for Nothing. LoadForm, Notify, Save, Color, the Is…
    ''' properties and the other Shared members use it directly, so they need the main window to
    ''' exist first.
    ''' </summary>
    Private Shared mobjHeroApplication As HeroApplication ' Declare the main instance of the application form
    Private mblnArgumentCrossLink As Boolean
    ''' <summary>
    ''' Read from the machine key at load. When False, mobjCardReader stays Nothing and KeyPress
    ''' never touches it.
    ''' </summary>
    Private mblnCardReader As Boolean
    ''' <summary>
    ''' Set when the startup log on fails, so Closing skips writing the layout of a window the user
    ''' never saw.
    ''' </summary>
    Private mblnFailedLogOn As Boolean
    ''' <summary>
    ''' Re-entrancy guard for LockSession: it stays True while the unlock dialog is open, so a
    ''' second lock request returns at once instead of stacking dialogs.
    ''' </summary>
    Private mblnLockSession As Boolean
    ''' <summary>
    ''' The site flags below are filled from the server's synchronize row in Load. Each stays False
    ''' when its column is null or no row comes back.
    ''' </summary>
    Private mblnIsCms As Boolean
    Private mblnIsFhn As Boolean
    Private mblnIsQuery As Boolean
    Private mblnIsReport As Boolean
    Private mblnIsEarlyDate As Boolean
    Private mblnIsLabCode As Boolean
    Private mblnIsSiteObec As Boolean
    Private mblnIsSiteMri As Boolean
    ''' <summary>
    ''' When False, the transmission sequence skips data set 15.
    ''' </summary>
    Private mblnReplicateInvoice As Boolean
    ''' <summary>
    ''' True while the current transmission step is the first entry of the sequence, whose answer
    ''' counts neither as sent nor as received.
    ''' </summary>
    Private mblnReplicateSynchronize As Boolean
    ''' <summary>
    ''' True while the current data set is 15 or 2008, so answer counts go to the sent total.
    ''' </summary>
    Private mblnReplicateSend As Boolean
    ''' <summary>
    ''' Cleared on an error or once the sequence runs past its last data set; a transmission then
    ''' stops at the next answer.
    ''' </summary>
    Private mblnReplicateActive As Boolean
    ''' <summary>
    ''' Taken from the machine key through Val, so a missing or non-numeric value gives 0 and the
    ''' auto lock timer is not started.
    ''' </summary>
    Private mintAutoLockSession As Integer
    Private mintReplicateDataSet As Integer
    ''' <summary>
    ''' Index into the transmission sequence. It is -1 before the first step, so the first increment
    ''' selects index 0.
    ''' </summary>
    Private mintReplicateCntDataSet As Integer
    Private mintReplicateCntSend As Integer
    Private mintReplicateCntReceive As Integer
    ''' <summary>
    ''' Counts timeouts in a row. A successful answer resets it, and after three repeats the next
    ''' timeout is reported as an error.
    ''' </summary>
    Private mintReplicateCntRetry As Integer
    ''' <summary>
    ''' Batch size sent with each request. An answer with fewer rows than this ends the current data
    ''' set.
    ''' </summary>
    Private mintReplicateCntToDo As Integer
    ''' <summary>
    ''' Time of the last key press or recorded activity, which the auto lock measures idle time
    ''' from. It is set at load and after an unlock.
    ''' </summary>
    Private mdtmActionDate As Date
    Private mstrCaption As String
    ''' <summary>
    ''' The last key character typed anywhere in the application, exposed through Character.
    ''' </summary>
    Private mstrCharacter As String
    ''' <summary>
    ''' Empty at the start of a transmission; the callback uses that to begin a new ReplicateID.
    ''' Each request then gets a fresh GUID here.
    ''' </summary>
    Private mstrProcessID As String
    ''' <summary>
    ''' One GUID shared by all requests of a single transmission.
    ''' </summary>
    Private mstrReplicateID As String
    Private mstrUnhandledException As String
    Private mobjCardReader As CardReader
    Private mobjProviderDataSet As HeroClass.ProviderDataSet
    ''' <summary>
    ''' COLOR codes mapped to colours. Color fills it on first use and ColorClear drops it.
    ''' </summary>
    Private mobjColors As SortedList
    ''' <summary>
    ''' The window given through TwainNotify.
    ''' </summary>
    Private mobjITwain As HeroClass._Interface.ITwain

    ''' <summary>
    ''' Value names under the per-user, per-window layout key. LoadForm and ResizeForm use FormWidth
    ''' and FormHeight for child windows too.
    ''' </summary>
    Private Const FormMaximized As String = "FormMaximized"
    Private Const FormLeft As String = "FormLeft"
    Private Const FormTop As String = "FormTop"
    Private Const FormHeight As String = "FormHeight"
    Private Const FormWidth As String = "FormWidth"
    Private Const TreeViewWidth As String = "TreeWidth"
    Private Const TreeViewVisible As String = "TreeViewVisible"
    Private Const ActionVisible As String = "ActionVisible"
    Private Const StatusVisible As String = "StatusVisible"
    Private Const ColorAllItems As String = "ColorAllItems"
    Private Const ColorActiveItems As String = "ColorActiveItems"

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Controls of the window; WithEvents lets methods bind their events through Handles clauses.
    ''' </summary>
    Friend WithEvents stbMain As StatusBar
    Friend WithEvents mnuMain As MainMenu
    Friend WithEvents mnuFile As MenuItem
    Friend WithEvents mnuFileNew As MenuItem
    Friend WithEvents mnuWindow As MenuItem
    Friend WithEvents pnlMessage As StatusBarPanel
    Friend WithEvents mnuWindowCascade As MenuItem
    Friend WithEvents mnuWindowHorizontal As MenuItem
    Friend WithEvents mnuWindowVertical As MenuItem
    Friend WithEvents mnuWindowArrange As MenuItem
    Friend WithEvents mnuHelp As MenuItem
    Friend WithEvents mnuHelpAbout As MenuItem
    Friend WithEvents btnSeparator0 As ToolBarButton
    Friend WithEvents btnFileNew As ToolBarButton
    Friend WithEvents btnFileOpen As ToolBarButton
    Friend WithEvents btnFileList As ToolBarButton
    Friend WithEvents btnFileDelete As ToolBarButton
    Friend WithEvents btnSeparator1 As ToolBarButton
    Friend WithEvents btnFileClose As ToolBarButton
    Friend WithEvents btnEditUndo As ToolBarButton
    Friend WithEvents mnuFileOpen As MenuItem
    Friend WithEvents mnuFileSave As MenuItem
    Friend WithEvents mnuFileSaveAndClose As MenuItem
    Friend WithEvents mnuFileListAppointment As MenuItem
    Friend WithEvents mnuFileListBill As MenuItem
    Friend WithEvents mnuFileList As MenuItem
    Friend WithEvents mnuFileDelete As MenuItem
    Friend WithEvents mnuFileClose As MenuItem
    Friend WithEvents mnuFileExit As MenuItem
    Friend WithEvents mnuEdit As MenuItem
    Friend WithEvents mnuEditUndo As MenuItem
    Friend WithEvents mnuEditSetDefault As MenuItem
    Friend WithEvents mnuEditFromPatientDefault As MenuItem
    Friend WithEvents mnuEditClearDefault As MenuItem
    Friend WithEvents mnuSeparator0 As MenuItem
    Friend WithEvents mnuSeparator1 As MenuItem
    Friend WithEvents mnuSeparator2 As MenuItem
    Friend WithEvents mnuSeparator3 As MenuItem
    Friend WithEvents mnuSeparator4 As MenuItem
    Friend WithEvents mnuFileNewPatient As MenuItem
    Friend WithEvents mnuFileOpenPatient As MenuItem
    Friend WithEvents tlbMain As ToolBar
    Friend WithEvents mnuFileNewBill As MenuItem
    Friend WithEvents mnuFileOpenBill As MenuItem
    Friend WithEvents imlToolBar As ImageList
    Friend WithEvents imlTreeView As ImageList
    Friend WithEvents btnViewRefresh As ToolBarButton
    Friend WithEvents btnViewStatus As ToolBarButton
    Friend WithEvents btnViewTreeView As ToolBarButton
    Friend WithEvents mnuView As MenuItem
    Friend WithEvents mnuViewRefresh As MenuItem
    Friend WithEvents mnuViewTreeView As MenuItem
    Friend WithEvents mnuViewStatus As MenuItem
    Friend WithEvents mnuViewReset As MenuItem
    Friend WithEvents mnuFileOpenSetupCodeProcedure As MenuItem
    Friend WithEvents mnuFileOpenSetupCodeDiagnosis As MenuItem
    Friend WithEvents mnuSeparator8 As MenuItem
    Friend WithEvents mnuFileOpenSetupCode As MenuItem
    Friend WithEvents mnuFileOpenSetupProvider As MenuItem
    Friend WithEvents mnuSeparator7 As MenuItem
    Friend WithEvents mnuFileOpenSetup As MenuItem
    Friend WithEvents mnuSeparator6 As MenuItem
    Friend WithEvents mnuSeparator5 As MenuItem
    Friend WithEvents mnuFileNewSetupCodeProcedure As MenuItem
    Friend WithEvents mnuFileNewSetupCodeDiagnosis As MenuItem
    Friend WithEvents mnuFileNewSetupCode As MenuItem
    Friend WithEvents mnuFileNewSetupProvider As MenuItem
    Friend WithEvents mnuFileNewSetup As MenuItem
    Friend WithEvents mnuSeparator9 As MenuItem
    Friend WithEvents mnuFileProvider As MenuItem
    Friend WithEvents lblProvider As Label
    Friend WithEvents mnuFileOpenSetupConfiguration As MenuItem
    Friend WithEvents mnuSeparator10 As MenuItem
    Friend WithEvents btnTransmit As ToolBarButton
    Friend WithEvents mnuSeparator11 As MenuItem
    Friend WithEvents mnuFileTransmit As MenuItem
    Friend WithEvents mnuFileOpenAppointment As MenuItem
    Friend WithEvents mnuFileNewAppointment As MenuItem
    Friend WithEvents btnProvider As ToolBarButton
    Friend WithEvents mnuFileListPatient As MenuItem
    Friend WithEvents mnuFileCopy As MenuItem
    Friend WithEvents btnFileCopy As ToolBarButton
    Friend WithEvents mnuFileListPayment As MenuItem
    Friend WithEvents mnuFileOpenPayment As MenuItem
    Friend WithEvents mnuFileNewPayment As MenuItem
    Friend WithEvents mnuFileOpenSetupReport As MenuItem
    Friend WithEvents mnuFileOpenSetupInsurer As MenuItem
    Friend WithEvents mnuFileNewSetupInsurer As MenuItem
    Friend WithEvents mnuSeparator12 As MenuItem
    Friend WithEvents mnuFilePrinterSetup As MenuItem
    Friend WithEvents mnuFilePrintPreview As MenuItem
    Friend WithEvents mnuFilePrint As MenuItem
    Friend WithEvents btnSeparator2 As ToolBarButton
    Friend WithEvents btnSeparator8 As ToolBarButton
    Friend WithEvents btnSeparator7 As ToolBarButton
    Friend WithEvents btnSeparator6 As ToolBarButton
    Friend WithEvents btnSeparator5 As ToolBarButton
    Friend WithEvents btnSeparator4 As ToolBarButton
    Friend WithEvents btnSeparator3 As ToolBarButton
    Friend WithEvents btnFilePrint As ToolBarButton
    Friend WithEvents mnuFileExportXls As MenuItem
    Friend WithEvents mnuFileExportText As MenuItem
    Friend WithEvents mnuSeparator13 As MenuItem
    Friend WithEvents mnuSeparator14 As MenuItem
    Friend WithEvents mnuFileExport As MenuItem
    Friend WithEvents mnuFileExportXml As MenuItem
    Friend WithEvents mnuSeparator15 As MenuItem
    Friend WithEvents mnuSeparator16 As MenuItem
    Friend WithEvents mnuFileListRecall As MenuItem
    Friend WithEvents mnuFileListTask As MenuItem
    Friend WithEvents mnuFileNewTask As MenuItem
    Friend WithEvents mnuSeparator18 As MenuItem
    Friend WithEvents mnuSeparator19 As MenuItem
    Friend WithEvents mnuSeparator23 As MenuItem
    Friend WithEvents mnuSeparator22 As MenuItem
    Friend WithEvents mnuFileListLab As MenuItem
    Friend WithEvents mnuFileNewReferral As MenuItem
    Friend WithEvents mnuFileNewEncounter As MenuItem
    Friend WithEvents mnuSeparator17 As MenuItem
    Friend WithEvents mnuFileNewRx As MenuItem
    Friend WithEvents mnuFileNewSetupCodeDrug As MenuItem
    Friend WithEvents mnuSeparator20 As MenuItem
    Friend WithEvents mnuSeparator21 As MenuItem
    Friend WithEvents mnuFileOpenSetupCodeDrug As MenuItem
    Friend WithEvents mnuFileOpenSetupTemplate As MenuItem
    Friend WithEvents mnuFileNewSetupTemplate As MenuItem
    Friend WithEvents mnuFileNewSetupReport As MenuItem
    Friend WithEvents mnuSeparator25 As MenuItem
    Friend WithEvents mnuFileEMail As MenuItem
    Friend WithEvents mnuFileExportPdf As MenuItem
    Friend WithEvents mnuFileExportRtf As MenuItem
    Friend WithEvents mnuSeparator24 As MenuItem
    Friend WithEvents mnuSeparator26 As MenuItem
    Friend WithEvents mnuFileNewAttachment As MenuItem
    Friend WithEvents mnuFileListAttachment As MenuItem
    Friend WithEvents mnuSeparator27 As MenuItem
    Friend WithEvents mnuFileListRx As MenuItem
    Friend WithEvents mnuFileListFile As MenuItem
    Friend WithEvents mnuSeparator28 As MenuItem
    Friend WithEvents mnuSeparator29 As MenuItem
    ''' <summary>
    ''' Scanner control, handed to other windows through the Twain property.
    ''' </summary>
    Friend WithEvents objTwain As PegasusImaging.WinForms.TwainPro4.PICTwainPro
    Friend WithEvents tlbAction As ToolBar
    Friend WithEvents trvMain As TreeView
    Friend WithEvents splVertical As Splitter
    Friend WithEvents mnuViewAction As MenuItem
    Friend WithEvents btnNewPatient As ToolBarButton
    Friend WithEvents btnViewAction As ToolBarButton
    Friend WithEvents imlActionBar As ImageList
    Friend WithEvents btnNewBill As ToolBarButton
    Friend WithEvents btnSeparator00 As ToolBarButton
    Friend WithEvents pnlDate As StatusBarPanel
    Friend WithEvents pnlTime As StatusBarPanel
    ''' <summary>
    ''' Timers: Load starts the status, licence and auto lock timers, and a transmission timeout
    ''' restarts the replicate timer.
    ''' </summary>
    Friend WithEvents objReplicateTimer As Timer
    Friend WithEvents objStatusTimer As Timer
    Friend WithEvents objAutoLockSessionTimer As Timer
    Friend WithEvents mnuFileOpenSetupColor As MenuItem
    Friend WithEvents mnuSeparator30 As MenuItem
    Friend WithEvents mnuViewColorActiveItems As MenuItem
    Friend WithEvents mnuViewColorAllItems As MenuItem
    Friend WithEvents mnuSeparator31 As MenuItem
    Friend WithEvents btnSeparator9 As ToolBarButton
    Friend WithEvents btnViewColorActiveItems As ToolBarButton
    Friend WithEvents btnViewColorAllItems As ToolBarButton
    Friend WithEvents mnuFileNewRequisition As MenuItem
    Friend WithEvents mnuSeparator32 As MenuItem
    Friend WithEvents mnuFileBackup As MenuItem
    Friend WithEvents mnuSeparator33 As MenuItem
    Friend WithEvents mnuFileReorganize As MenuItem
    Friend WithEvents mnuFileAudit As MenuItem
    Friend WithEvents mnuSeparator34 As MenuItem
    Friend WithEvents mnuFileAuditAccess As MenuItem
    Friend WithEvents mnuFileAuditEdit As MenuItem
    Friend WithEvents mnuFileListEncounter As MenuItem
    Friend WithEvents mnuSeparator35 As MenuItem
    Friend WithEvents mnuFileLockSession As MenuItem
    Friend WithEvents mnuSeparator36 As MenuItem
    Friend WithEvents btnLockSession As ToolBarButton
    Friend WithEvents btnSeparator10 As ToolBarButton
    Friend WithEvents objLicenceTimer As Timer
    Friend WithEvents mnuViewResetDefault As MenuItem
    Friend WithEvents mnuViewResetFormSize As MenuItem
    Friend WithEvents mnuViewResetGridLayout As MenuItem
    Friend WithEvents mnuViewReportPrinterOption As MenuItem
    Friend WithEvents mnuFileUpdate As MenuItem
    Friend WithEvents mnuSeparator37 As MenuItem
    Friend WithEvents btnNewAppointment As ToolBarButton
    Friend WithEvents btnNewPayment As ToolBarButton
    Friend WithEvents btnNewEncounter As ToolBarButton
    Friend WithEvents btnSeparator01 As ToolBarButton
    Friend WithEvents btnNewRx As ToolBarButton
    Friend WithEvents btnNewRequisition As ToolBarButton
    Friend WithEvents btnNewTask As ToolBarButton
    Friend WithEvents btnNewReferral As ToolBarButton
    Friend WithEvents btnNewAttachment As ToolBarButton
    Friend WithEvents btnOpenPatient As ToolBarButton
    Friend WithEvents btnNewSeparator02 As ToolBarButton
    Friend WithEvents btnOpenAppointment As ToolBarButton
    Friend WithEvents btnOpenBill As ToolBarButton
    Friend WithEvents btnOpenPayment As ToolBarButton
    Friend WithEvents btnOpenProvider As ToolBarButton
    Friend WithEvents btnSeparator02 As ToolBarButton
    Friend WithEvents btnListPatient As ToolBarButton
    Friend WithEvents btnListAppointment As ToolBarButton
    Friend WithEvents btnListBill As ToolBarButton
    Friend WithEvents btnListPayment As ToolBarButton
    Friend WithEvents btnListEncounter As ToolBarButton
    Friend WithEvents btnListRx As ToolBarButton
    Friend WithEvents btnListLab As ToolBarButton
    Friend WithEvents btnListRecall As ToolBarButton
    Friend WithEvents btnListTask As ToolBarButton
    Friend WithEvents btnListAttachment As ToolBarButton
    Friend WithEvents btnListFile As ToolBarButton
    Friend WithEvents btnSeparator03 As ToolBarButton
    Friend WithEvents mnuFileListReferral As MenuItem
    Friend WithEvents btnListReferral As ToolBarButton
    Friend WithEvents mnuSeparator38 As MenuItem
    Friend WithEvents mnuFileChangePassword As MenuItem
    Friend WithEvents btnSeparator04 As ToolBarButton
    Friend WithEvents mnuFileDataPort As MenuItem
    Friend WithEvents mnuFileDataPortExport As MenuItem
    Friend WithEvents mnuFileDataPortImport As MenuItem
    Friend WithEvents mnuFileFax As MenuItem
    ''' <summary>
    ''' Kept hidden and disabled except while a card is read; see EnableCardReaderTextBox.
    ''' </summary>
    Friend WithEvents txtCardReader As TextBox
    Friend WithEvents mnuSeparator39 As MenuItem
    Friend WithEvents mnuFileAuditPastEmr As MenuItem

#Region " Application "

    Public Enum Types
        Appointment = 3
        Encounter = 5
        Rx = 7
        Requisition = 8
        Lab = 9
        Task = 16
        Referral = 17
        Attachment = 18
    End Enum

    ''' <summary>
    ''' Read is the read operation that ReadExecute sends; Create and Completed are the notify types
    ''' of a written bill, as Bill.vb sends them to the bill and payment lists.
    ''' </summary>
    Public Enum NotifyActions
        Create = 14
        Completed = 16
        Read = 19
    End Enum

    Private Sub HeroApplication_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objSynchronizeDataSet As New HeroClass.SynchronizeDataSet
        Dim objSynchronize As HeroClass.SynchronizeDataSet.Synchronize
        Dim objSite As HeroClass.SynchronizeDataSet.Site
        ' The LogOn value defaults to False, so without it no log on is asked for, and locking and
        ' password change stay disabled.
        Dim blnLogOn As Boolean = CBool(RegistryKeyLocalMachine.GetValue("LogOn", False))
        Dim blnFms As Boolean

        ' LogOnSub(False) returns False on Exit or Cancel. The flag then keeps Closing from saving
        ' the layout.
        If blnLogOn AndAlso Not LogOnSub(False) Then
            mblnFailedLogOn = True
            ' Closed once shown: a window closed inside its own Load is disposed before it is made visible.
            BeginInvoke(New MethodInvoker(AddressOf Close))
            Exit Sub
        End If
        ' CBool of the stored value enables the card reader; a missing value means no reader.
        mblnCardReader = CBool(RegistryKeyLocalMachine.GetValue("CardReader", False))
        ' For example, a stored "15" gives 15 and starts the auto lock timer, while an empty value
        ' gives 0.
        mintAutoLockSession = Val(RegistryKeyLocalMachine.GetValue("AutoLockSession", ""))

        ' The site row "*" asks for the site's own synchronize row, as Help About does; the Site answer
        ' (2000) also gives the user's roles.
        objSynchronizeDataSet.EnforceConstraints = False
        objSynchronize = objSynchronizeDataSet.Synchronizes.NewSynchronize
        objSynchronizeDataSet.Synchronizes.AddSynchronize(objSynchronize)
        objSite = objSynchronizeDataSet.Sites.NewSite
        objSite.SetParentRow(objSynchronize)
        objSynchronizeDataSet.Sites.AddSite(objSite)
        objSite._NameSpace = "*"
        WaitCursor(True)
        ' ReadExecute returns the server's data set, which replaces the request. The 19 is the
        ' Read operation of NotifyActions.
        objSynchronizeDataSet = Utility.ReadExecute(False, 2001, objSynchronizeDataSet, 2000, 19, ParentCaptionMain, "")
        WaitCursor(False)
        ' When several synchronize rows come back, the last one's flags win. When none come back,
        ' every flag and blnFms stay False.
        For Each objSynchronize In objSynchronizeDataSet.Synchronizes
            mblnIsCms = Flag(objSynchronize, "IsCms")
            mblnIsFhn = Flag(objSynchronize, "IsFhn")
            mblnIsQuery = Flag(objSynchronize, "IsQuery")
            mblnIsReport = Flag(objSynchronize, "IsReport")
            mblnIsEarlyDate = Flag(objSynchronize, "IsEarlyDate")
            mblnIsLabCode = Flag(objSynchronize, "IsLabCode")
            mblnIsSiteObec = Flag(objSynchronize, "IsSiteObec")
            mblnIsSiteMri = Flag(objSynchronize, "IsSiteMri")
            ' An empty or null FmsUrl gives length 0 and leaves transmission disabled.
            blnFms = Len(objSynchronize("FmsUrl").ToString) <> 0
        Next

        ' Clinical items follow IsCms, recalls IsFhn, reports IsReport, transmission a configured
        ' FMS, locking and passwords the log on, and the database tools the administrators (role 1).
        For Each objItem As Object In New Object() {mnuFileNewEncounter, btnNewEncounter, mnuFileListEncounter, btnListEncounter, _
            mnuFileNewRx, btnNewRx, mnuFileListRx, btnListRx, mnuFileNewRequisition, btnNewRequisition, mnuFileListLab, btnListLab, _
            mnuFileNewTask, btnNewTask, mnuFileListTask, btnListTask, mnuFileNewReferral, btnNewReferral, mnuFileListReferral, btnListReferral, _
            mnuFileNewAttachment, btnNewAttachment, mnuFileListAttachment, btnListAttachment, mnuFileNewSetupTemplate, mnuFileOpenSetupTemplate, _
            mnuFileNewSetupCodeDrug, mnuFileOpenSetupCodeDrug, mnuFileAuditPastEmr, mnuFileDataPort}
            ' Enabled is set late-bound on Object, which works for both MenuItem and ToolBarButton
            ' because each has that property.
            objItem.Enabled = mblnIsCms
        Next
        mnuFileListRecall.Enabled = mblnIsFhn : btnListRecall.Enabled = mblnIsFhn
        mnuFileNewSetupReport.Enabled = mblnIsReport : mnuFileOpenSetupReport.Enabled = mblnIsReport
        mnuFileTransmit.Enabled = blnFms : btnTransmit.Enabled = blnFms
        mnuFileLockSession.Enabled = blnLogOn : btnLockSession.Enabled = blnLogOn : mnuFileChangePassword.Enabled = blnLogOn
        For Each objItem As Object In New Object() {mnuFileOpenSetupColor, mnuFileReorganize, mnuFileBackup, mnuFileAudit, mnuFileDataPortImport}
            ' RoleNos is a bit mask, and bit 1 grants these tools. For example, RoleNos 3 gives 3
            ' And 1 = 1, so they are enabled; RoleNos 2 gives 0, so they are disabled.
            objItem.Enabled = (HeroClass.Proxy.RoleNos And 1) <> 0
        Next

        ' The drop-down buttons offer the items of their menus, as enabled above.
        btnFileNew.DropDownMenu = New ContextMenu : btnFileNew.DropDownMenu.MergeMenu(mnuFileNew)
        btnFileOpen.DropDownMenu = New ContextMenu : btnFileOpen.DropDownMenu.MergeMenu(mnuFileOpen)
        btnFileList.DropDownMenu = New ContextMenu : btnFileList.DropDownMenu.MergeMenu(mnuFileList)
        ' The print button gets clones of five chosen items instead of a whole menu.
        btnFilePrint.DropDownMenu = New ContextMenu(New MenuItem() {mnuFilePrint.CloneMenu, mnuFilePrintPreview.CloneMenu, mnuFileEMail.CloneMenu, mnuFileFax.CloneMenu, mnuFileExport.CloneMenu})

        ' ParentCaption depends on mblnIsCms and mblnIsFhn, so it is read only after the flags
        ' have come from the server.
        mstrCaption = ParentCaption
        Text = mstrCaption
        ' RegistryKey creates the key when it is missing, so the defaults given to GetValue apply
        ' on a first start.
        With RegistryKey(Me)
            btnViewTreeView.Pushed = CBool(.GetValue(TreeViewVisible, True)) : mnuViewTreeView.Checked = btnViewTreeView.Pushed
            btnViewAction.Pushed = CBool(.GetValue(ActionVisible, False)) : mnuViewAction.Checked = btnViewAction.Pushed
            btnViewStatus.Pushed = CBool(.GetValue(StatusVisible, True)) : mnuViewStatus.Checked = btnViewStatus.Pushed
            btnViewColorAllItems.Pushed = CBool(.GetValue(ColorAllItems, True)) : mnuViewColorAllItems.Checked = btnViewColorAllItems.Pushed
            ' Colouring of active items is on only while colouring of all items is on. For
            ' example, ColorAllItems False with ColorActiveItems True leaves the button unpushed
            ' and disabled.
            btnViewColorActiveItems.Pushed = CBool(.GetValue(ColorActiveItems, False)) And btnViewColorAllItems.Pushed
            mnuViewColorActiveItems.Checked = btnViewColorActiveItems.Pushed
            btnViewColorActiveItems.Enabled = btnViewColorAllItems.Pushed : mnuViewColorActiveItems.Enabled = btnViewColorAllItems.Pushed
            ' Falls back to the tree's current width when no width was kept.
            trvMain.Width = CInt(.GetValue(TreeViewWidth, trvMain.Width))
            ' Bounds are restored only when a left position was kept. Closing writes Left, Top,
            ' Width and Height together.
            If Not .GetValue(FormLeft) Is Nothing Then
                StartPosition = FormStartPosition.Manual
                SetBounds(CInt(.GetValue(FormLeft)), CInt(.GetValue(FormTop)), CInt(.GetValue(FormWidth)), CInt(.GetValue(FormHeight)))
            End If
            ' Maximizing after SetBounds keeps the restored bounds as the window's normal size.
            If CBool(.GetValue(FormMaximized, False)) Then WindowState = FormWindowState.Maximized
        End With
        ' Turns the restored button states into the visibility of the tree, splitter, action bar
        ' and status bar.
        AdjustDisplay()

        ' Every key reaches the form first: the last one is kept for lookups, a swipe goes to the
        ' card reader.
        KeyPreview = True
        ' The reader is built only when enabled; KeyPress checks mblnCardReader before using it.
        If mblnCardReader Then mobjCardReader = New CardReader(Me)

        ' Idle time for the auto lock starts counting at load.
        mdtmActionDate = Now
        ' The tick handler is run once directly, so its work does not wait for the timer's first
        ' interval.
        objStatusTimer_Tick(Nothing, Nothing)
        objStatusTimer.Start()
        objLicenceTimer.Start()
        ' Only a positive AutoLockSession starts the idle lock.
        If mintAutoLockSession > 0 Then objAutoLockSessionTimer.Start()
    End Sub

    ''' <summary>
    ''' A site flag, off when the site row leaves it empty.
    ''' </summary>
    Private Shared Function Flag(ByVal objRow As DataRow, ByVal strName As String) As Boolean
        ' IsNull is tested first because CBool of a DBNull value throws.
        Return Not objRow.IsNull(strName) AndAlso CBool(objRow(strName))
    End Function

    Private Sub HeroApplication_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Each window decides through its own Closing, which asks ClosingForm.
        If e.Cancel Then Exit Sub
        ' MdiChildren returns a new array, so closing windows inside the loop does not disturb the
        ' iteration.
        For Each frmF As Form In MdiChildren
            frmF.Close()
        Next
        ' Any child still open after its own Close keeps the main window open.
        e.Cancel = MdiChildren.Length <> 0
        If e.Cancel Or mblnFailedLogOn Then Exit Sub
        ' after View›Reset›Form Sizes (the layout deleted) the next start comes up in the sizes the program gives
        If Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Soldevo\HEROCMS\FormLayout\" & HeroClass.Proxy.User & "\" & Name) Is Nothing Then Exit Sub
        ' The maximized state is always written, but the bounds are written only in the normal
        ' state. A maximized exit therefore keeps the last normal bounds for the next start.
        With RegistryKey(Me)
            .SetValue(FormMaximized, WindowState = FormWindowState.Maximized)
            If WindowState = FormWindowState.Normal Then
                .SetValue(FormLeft, Left) : .SetValue(FormTop, Top) : .SetValue(FormWidth, Width) : .SetValue(FormHeight, Height)
            End If
            .SetValue(TreeViewWidth, trvMain.Width)
        End With
    End Sub

    Private Sub HeroApplication_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Kept for lookups that open from this key; see Character.
        mstrCharacter = e.KeyChar
        ' Any key counts as activity and resets the idle time of the auto lock.
        Action()
        If mblnCardReader Then
            ' While a swipe is being read, the reader's answer decides whether the key is
            ' swallowed or reaches the window.
            If mobjCardReader.InRead Then
                e.Handled = mobjCardReader.Character(e.KeyChar)
            ElseIf e.KeyChar = "%" Then
                ' A track starts with %; the rest of the swipe is gathered by the reader.
                mobjCardReader.BegRead()
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the form as a window of the application. A form that compares records (ICompare)
    ''' and already shows the same record is brought forward instead, and the new one is dropped.
    ''' </summary>
    Public Shared Function LoadForm(ByVal frmF As Form, ByVal objDataSet As System.Data.DataSet) As Form
        ' Without a data set no duplicate check is made, and a new window opens every time.
        If Not objDataSet Is Nothing Then
            For Each frmC As Form In mobjHeroApplication.MdiChildren
                ' A window counts as a duplicate only when it is of the same type, implements
                ' ICompare, and its Compare accepts the data set.
                If frmC.GetType Is frmF.GetType AndAlso TypeOf frmC Is HeroClass._Interface.ICompare AndAlso _
                    CType(frmC, HeroClass._Interface.ICompare).Compare(objDataSet) Then
                    ' The new form is disposed without ever being shown, and the existing window
                    ' is returned to the caller instead.
                    frmF.Dispose()
                    frmC.Activate()
                    Return frmC
                End If
            Next
        End If
        ' The parent is set before Show so the window opens inside the main window and RefreshTree
        ' accepts it.
        frmF.MdiParent = mobjHeroApplication
        ' the kept size is read before Show, whose Resize keeps the designer's size, and goes on after it, which scales
        ' the designer's size to the screen's font
        Dim objKey As Microsoft.Win32.RegistryKey = RegistryKey(frmF)
        Dim objWidth As Object = objKey.GetValue(FormWidth), objHeight As Object = objKey.GetValue(FormHeight)
        ' The key is closed before Show; the values read have already been copied out.
        objKey.Close()
        frmF.Show()
        ' Width and height are applied together, because ResizeForm writes both.
        If Not objWidth Is Nothing Then frmF.Size = New Size(CInt(objWidth), CInt(objHeight))
        ' The record is given after Show, so the window's Load has already run when it receives
        ' its data.
        If TypeOf frmF Is HeroClass._Interface.IData Then CType(frmF, HeroClass._Interface.IData).DataSet = objDataSet
        ' Runs last so the tree node takes the caption the window has after receiving its data.
        RefreshTree(frmF)
        Return frmF
    End Function

    ''' <summary>
    ''' True cancels: the user kept the window open, or its changes could not be saved.
    ''' </summary>
    Public Shared Function ClosingForm(ByVal frmF As Form) As Boolean
        ' Windows that are not IRecord never cancel, so the function returns False for them.
        If TypeOf frmF Is HeroClass._Interface.IRecord Then
            With CType(frmF, HeroClass._Interface.IRecord)
                ' Compare returning True means the record has unsaved changes; otherwise the
                ' window closes without asking.
                If .Compare() Then
                    frmF.Activate()
                    Select Case MsgBox("Do you want to save the changes?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, frmF.Text)
                        Case MsgBoxResult.Yes
                            ' Lets the message box finish repainting away before the save blocks
                            ' the thread.
                            Application.DoEvents()
                            WaitCursor(True)
                            ' A save that fails returns False from Save, which turns into True
                            ' here and keeps the window open.
                            ClosingForm = Not .Save()
                            WaitCursor(False)
                        Case MsgBoxResult.No
                            ' Undone, so a second check of the same window does not ask again.
                            .Undo()
                        ' Cancel, or closing the message box, keeps the window open.
                        Case Else
                            ClosingForm = True
                    End Select
                End If
            End With
        End If
    End Function

    Public Shared Sub CloseForm(ByVal frmF As Form)
        ' A window that has no node, such as one opened without an MDI parent, leaves the tree
        ' unchanged.
        Dim objNode As TreeNode = FindNode(frmF)
        If Not objNode Is Nothing Then objNode.Remove()
    End Sub

    ''' <summary>
    ''' Keeps the window's size, which LoadForm gives it the next time.
    ''' </summary>
    Public Shared Sub ResizeForm(ByVal frmF As Form)
        ' Maximized or minimized sizes are not kept, so a window reopens at its last normal size.
        If frmF.WindowState = FormWindowState.Normal Then
            Using objKey As Microsoft.Win32.RegistryKey = RegistryKey(frmF)
                objKey.SetValue(FormWidth, frmF.Width)
                objKey.SetValue(FormHeight, frmF.Height)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Adds the window to the tree of open windows, or renews its caption there.
    ''' </summary>
    Public Shared Sub RefreshTree(ByVal frmF As Form)
        ' Looked up before the parent check; FindNode returns Nothing while the main window does
        ' not exist.
        Dim objNode As TreeNode = FindNode(frmF)
        Dim intImage As TreeViewImageIndex = TreeViewImageIndex.NotSelected

        ' Windows outside the MDI parent, such as dialogs, are kept out of the tree.
        If frmF.MdiParent Is Nothing Then Exit Sub
        If objNode Is Nothing Then
            ' The node starts with an empty caption; its text is set below on every call.
            objNode = mobjHeroApplication.trvMain.Nodes.Add("")
            objNode.Tag = frmF
        End If
        ' The order matters: a Patient window gets the Patients image even if it implements
        ' IPatient, and a window implementing both IPatient and INotify gets Cds. A window
        ' matching none of these keeps NotSelected.
        If TypeOf frmF Is Patient Then
            intImage = TreeViewImageIndex.Patients
        ElseIf TypeOf frmF Is Appointment Then
            intImage = TreeViewImageIndex.Appointments
        ElseIf TypeOf frmF Is Bill Then
            intImage = TreeViewImageIndex.Bills
        ElseIf TypeOf frmF Is Payment Then
            intImage = TreeViewImageIndex.Payments
        ElseIf TypeOf frmF Is HeroClass._Interface.IPatient Then
            intImage = TreeViewImageIndex.Cds
        ElseIf TypeOf frmF Is HeroClass._Interface.INotify Then
            intImage = TreeViewImageIndex.Lists
        End If
        objNode.Text = frmF.Text
        objNode.ImageIndex = intImage
        ' The selected image is the same for every kind of window.
        objNode.SelectedImageIndex = TreeViewImageIndex.Selected
    End Sub

    ''' <summary>
    ''' Linear search of the top-level nodes by identity of the Tag. Falling out of the loop returns
    ''' Nothing.
    ''' </summary>
    Private Shared Function FindNode(ByVal frmF As Form) As TreeNode
        If mobjHeroApplication Is Nothing Then Return Nothing
        For Each objNode As TreeNode In mobjHeroApplication.trvMain.Nodes
            If objNode.Tag Is frmF Then Return objNode
        Next
    End Function

    ''' <summary>
    ''' Passes a change to every window that listens (INotify).
    ''' </summary>
    Public Shared Sub Notify(ByVal intNotifyType As Integer, ByVal objNewDataSet As System.Data.DataSet, ByVal objOldDataSet As System.Data.DataSet)
        ' Each listening window gets the same type and data sets, in the order of MdiChildren, and
        ' decides for itself what to do with them.
        For Each frmF As Form In mobjHeroApplication.MdiChildren
            If TypeOf frmF Is HeroClass._Interface.INotify Then
                CType(frmF, HeroClass._Interface.INotify).Notify(intNotifyType, objNewDataSet, objOldDataSet)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Saves the active window's record when it has changes; True when nothing is left unsaved.
    ''' </summary>
    Public Shared Function Save() As Boolean
        ' With no active window, the TypeOf test fails and True is returned.
        Dim frmF As Form = mobjHeroApplication.ActiveMdiChild

        ' True unless the save below is tried and fails.
        Save = True
        If TypeOf frmF Is HeroClass._Interface.IRecord Then
            WaitCursor(True)
            With CType(frmF, HeroClass._Interface.IRecord)
                If .Compare() Then Save = .Save()
            End With
            WaitCursor(False)
        End If
    End Function

    Public Shared Sub SaveAndClose()
        ' Closes the active window only after a successful save, or when nothing needed saving.
        If Save() AndAlso Not mobjHeroApplication.ActiveMdiChild Is Nothing Then mobjHeroApplication.ActiveMdiChild.Close()
    End Sub

    ''' <summary>
    ''' Opens the code editor that the lookup's data set and name call for.
    ''' </summary>
    Public Shared Sub NewCode(ByVal objLookUpInfo As HeroControl.LookUpInfo, Optional ByVal objDataSet As System.Data.DataSet = Nothing)
        Dim frmF As Form

        ' The name is tested first, so a SuperCode lookup gets SuperCode whatever its data set
        ' number. Data set 23 is the one LoadColors reads as a CodeComplexDataSet.
        If objLookUpInfo.Name = "SuperCode" Then
            frmF = New SuperCode
        ElseIf objLookUpInfo.DataSet = 11 Then
            frmF = New Fee
        ElseIf objLookUpInfo.DataSet = 23 Then
            frmF = New CodeComplex
        Else
            frmF = New Code
        End If
        ' Each editor chosen above has to implement ILookUp; otherwise this cast throws.
        CType(frmF, HeroClass._Interface.ILookUp).LookUpInfo = objLookUpInfo
        LoadForm(frmF, objDataSet)
    End Sub

    Public Shared Sub OpenCode(ByVal objLookUpInfo As HeroControl.LookUpInfo)
        Dim objLookUp As HeroClass._Interface.ILookUp = New LookUpCode

        objLookUp.LookUpInfo = objLookUpInfo
        ' The dialog is owned by the main window. On OK, the chosen record opens through LoadForm,
        ' which may bring forward a window that already shows it.
        If CType(objLookUp, Form).ShowDialog(mobjHeroApplication) = DialogResult.OK Then
            Application.DoEvents()
            WaitCursor(True)
            NewCode(objLookUpInfo, CType(objLookUp, HeroClass._Interface.IData).DataSet)
            WaitCursor(False)
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here on
        ' every path.
        CType(objLookUp, Form).Dispose()
    End Sub

    Public Shared Sub WaitCursor(ByVal blnWait As Boolean)
        ' UseWaitCursor covers all open windows, and Cursor.Current changes the cursor at once
        ' during blocking work. Calls come in pairs: True before the work, False after it.
        Application.UseWaitCursor = blnWait
        System.Windows.Forms.Cursor.Current = IIf(blnWait, Cursors.WaitCursor, Cursors.Default)
    End Sub

    ''' <summary>
    ''' True when the text holds the searched text, in any case, with "*" and "?" as wild cards as the find dialogs
    ''' send them (the first search "*"); an empty search matches all.
    ''' </summary>
    Public Shared Function Match(ByVal strText As String, ByVal strSearch As String) As Boolean
        ' Both sides are lower-cased and the search is wrapped in "*" for the Like operator. For
        ' example, Match("Smith", "sm?th") tests "smith" Like "*sm?th*", which gives True. Like
        ' also treats "#" and "[" as pattern characters.
        Return LCase(strText) Like "*" & LCase(strSearch) & "*"
    End Function

    ''' <summary>
    ''' Records activity; the auto lock counts idle time from here.
    ''' </summary>
    Public Shared Sub Action()
        ' The Nothing check lets the method be called before the main window exists.
        If Not mobjHeroApplication Is Nothing Then mobjHeroApplication.mdtmActionDate = Now
    End Sub

    Public Shared ReadOnly Property Provider() As HeroClass.ProviderDataSet
        Get
            Return mobjHeroApplication.mobjProviderDataSet
        End Get
    End Property

    Public Shared ReadOnly Property IsCms() As Boolean
        Get
            Return mobjHeroApplication.mblnIsCms
        End Get
    End Property

    Public Shared ReadOnly Property IsFhn() As Boolean
        Get
            Return mobjHeroApplication.mblnIsFhn
        End Get
    End Property

    Public Shared ReadOnly Property IsQuery() As Boolean
        Get
            Return mobjHeroApplication.mblnIsQuery
        End Get
    End Property

    Public Shared ReadOnly Property IsEarlyDate() As Boolean
        Get
            Return mobjHeroApplication.mblnIsEarlyDate
        End Get
    End Property

    Public Shared ReadOnly Property IsLabCode() As Boolean
        Get
            Return mobjHeroApplication.mblnIsLabCode
        End Get
    End Property

    Public Shared ReadOnly Property IsColorAllItems() As Boolean
        Get
            ' Read straight from the toolbar button, so it follows the user's current choice.
            Return mobjHeroApplication.btnViewColorAllItems.Pushed
        End Get
    End Property

    Public Shared ReadOnly Property ArgumentCrossLink() As Boolean
        Get
            Return mobjHeroApplication.mblnArgumentCrossLink
        End Get
    End Property

    ''' <summary>
    ''' The last key typed in the application, which a lookup opened by it starts with.
    ''' </summary>
    Public Shared ReadOnly Property Character() As String
        Get
            Return mobjHeroApplication.mstrCharacter
        End Get
    End Property

    Public Shared ReadOnly Property Children() As Form()
        Get
            Return mobjHeroApplication.MdiChildren
        End Get
    End Property

    ''' <summary>
    ''' The patient of the active window, Nothing when it shows none.
    ''' </summary>
    Public Shared ReadOnly Property PatientsDataSet() As HeroClass.PatientsDataSet
        Get
            ' Returns Nothing (the default) when the active window is not IPatient or when none is
            ' open.
            If TypeOf mobjHeroApplication.ActiveMdiChild Is HeroClass._Interface.IPatient Then
                Return CType(mobjHeroApplication.ActiveMdiChild, HeroClass._Interface.IPatient).PatientsDataSet
            End If
        End Get
    End Property

    ''' <summary>
    ''' The active window of the application (the card reader fills an open chart), Nothing when none is open.
    ''' </summary>
    Public Shared Shadows ReadOnly Property ActiveForm() As Form
        Get
            Return mobjHeroApplication.ActiveMdiChild
        End Get
    End Property

    Public Shared ReadOnly Property Twain() As PegasusImaging.WinForms.TwainPro4.PICTwainPro
        Get
            Return mobjHeroApplication.objTwain
        End Get
    End Property

    ''' <summary>
    ''' The window that receives the scanned page.
    ''' </summary>
    Public Shared WriteOnly Property TwainNotify() As HeroClass._Interface.ITwain
        Set(ByVal Value As HeroClass._Interface.ITwain)
            mobjHeroApplication.mobjITwain = Value
        End Set
    End Property

    ''' <summary>
    ''' The colour kept for a COLOR code, white for none. A view of active items only is coloured
    ''' when Color Active Items is on; without the view's flag the colour is given.
    ''' </summary>
    Public Shared Function Color(ByVal strCode As String, Optional ByVal blnAllItems As Boolean = True) As System.Drawing.Color
        ' White is returned when the code has no colour or colouring is off for the view.
        Color = System.Drawing.Color.White
        With mobjHeroApplication
            ' The colours are read from the server on first use, and again after ColorClear.
            If .mobjColors Is Nothing Then .LoadColors()
            ' For example, a view of active items (blnAllItems False) with Color Active Items off
            ' gets White even for a known code.
            If (blnAllItems Or .btnViewColorActiveItems.Pushed) AndAlso .mobjColors.ContainsKey(strCode) Then Color = .mobjColors(strCode)
        End With
    End Function

    ''' <summary>
    ''' Drops the colours, so the next Color reads them again.
    ''' </summary>
    Public Shared Sub ColorClear()
        mobjHeroApplication.mobjColors = Nothing
    End Sub

    Private Sub LoadColors()
        Dim objDataSet As New HeroClass.CodeComplexDataSet
        Dim objCodeComplex As HeroClass.CodeComplexDataSet.CodeComplex
        Dim objCode As HeroClass.CodeComplexDataSet.Code

        ' Constraints are off so the request's parent and child rows can be added with their
        ' required columns unset.
        objDataSet.EnforceConstraints = False
        objCodeComplex = objDataSet.CodeComplexes.NewCodeComplex
        objDataSet.CodeComplexes.AddCodeComplex(objCodeComplex)
        objCode = objDataSet.Codes.NewCode
        objCode.SetParentRow(objCodeComplex)
        objDataSet.Codes.AddCode(objCode)
        ' A code and description of "%" with CodeTable COLOR make up the request, the same request
        ' form used by UsersAndRoles.
        objCode.Code = "%"
        objCode.Description = "%"
        objCode.CodeTable = "COLOR"
        ' A new list replaces any earlier one before the read.
        mobjColors = New SortedList
        objDataSet = Utility.ReadExecute(False, 23, objDataSet, 23, 19, Text, "")
        For Each objCodeComplex In objDataSet.CodeComplexes
            ' Codes are reached through the first child relation of the CodeComplex table, the
            ' parent the request's code row was attached to.
            For Each objCode In objCodeComplex.GetChildRows(objCodeComplex.Table.ChildRelations(0))
                ' Data2 is taken as an ARGB integer, so &HFFFF0000 gives opaque red. When a code
                ' appears more than once, the later row wins.
                mobjColors(objCode.Code) = System.Drawing.Color.FromArgb(objCodeComplex.Data2)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The users, and with blnRoles the role types, as lookup data "code,description|...".
    ''' </summary>
    Public Shared Function UsersAndRoles(ByVal strCaption As String, ByVal blnRoles As Boolean) As String
        Dim objDataSet As New HeroClass.CodeDataSet
        Dim objCode As HeroClass.CodeDataSet.Code

        objDataSet.EnforceConstraints = False
        ' One request row per code table: users alone, or users and role types.
        For Each strCodeTable As String In If(blnRoles, New String() {"USER", "ROLETYPE"}, New String() {"USER"})
            objCode = objDataSet.Codes.NewCode
            objDataSet.Codes.AddCode(objCode)
            objCode.Code = "%"
            objCode.Description = "%"
            objCode.CodeTable = strCodeTable
        Next
        objDataSet = Utility.ReadExecute(False, 10, objDataSet, 10, 19, strCaption, "")
        For Each objCode In objDataSet.Codes
            ' For example, rows (A, Alpha) and (B, Beta) give "A,Alpha|B,Beta". The result starts
            ' as Nothing, whose length is 0, so there is no leading "|"; with no rows, Nothing is
            ' returned.
            UsersAndRoles = UsersAndRoles & IIf(Len(UsersAndRoles) <> 0, "|", "") & objCode.Code & "," & objCode.Description
        Next
    End Function

    ''' <summary>
    ''' Closing a patient closes the other windows on that patient.
    ''' </summary>
    Public Shared Sub ClosePatient(ByVal frmPatient As Patient)
        For Each frmF As Form In mobjHeroApplication.MdiChildren
            ' The patient window's own ICompare judges each other IPatient window's patient. The
            ' patient window itself is skipped, since it is already closing.
            If Not frmF Is frmPatient AndAlso TypeOf frmF Is HeroClass._Interface.IPatient AndAlso _
                CType(frmPatient, HeroClass._Interface.ICompare).Compare(CType(frmF, HeroClass._Interface.IPatient).PatientsDataSet) Then
                ' Each window's own Closing can still keep it open.
                frmF.Close()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the hidden text box while a card is read, so the swipe's keys leave the window in use.
    ''' </summary>
    Public Shared Sub EnableCardReaderTextBox(ByVal blnEnable As Boolean)
        With mobjHeroApplication.txtCardReader
            ' The box is enabled and shown before Focus, because a hidden or disabled control
            ' cannot take focus.
            .Enabled = blnEnable
            .Visible = blnEnable
            If blnEnable Then .Focus()
        End With
    End Sub

    ''' <summary>
    ''' The user's key of a window's layout and options; with no window, the main window's.
    ''' </summary>
    Public Shared ReadOnly Property RegistryKey(Optional ByVal frmF As Form = Nothing) As Microsoft.Win32.RegistryKey
        Get
            If frmF Is Nothing Then frmF = mobjHeroApplication
            ' CreateSubKey opens the key or creates it, and the caller closes it, as LoadForm and
            ' ResizeForm do. The key is chosen by user and window Name, so windows that share a
            ' Name share one layout.
            Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\FormLayout\" & HeroClass.Proxy.User & "\" & frmF.Name)
        End Get
    End Property

    ''' <summary>
    ''' The user's defaults of a window, under its name and the part that SetDefault gives.
    ''' </summary>
    Private ReadOnly Property RegistryKeySite(ByVal strPath As String, ByVal frmF As Form) As Microsoft.Win32.RegistryKey
        Get
            ' strPath is appended to the window's name as given.
            Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\Default\" & HeroClass.Proxy.User & "\" & frmF.Name & strPath)
        End Get
    End Property

    Private ReadOnly Property RegistryKeyApplication() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\" & HeroClass.Proxy.User)
        End Get
    End Property

    Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            ' Opened read-only, as a new key object on each access.
            Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

    Private ReadOnly Property ParentCaption() As String
        Get
            ' CMS takes precedence: with both IsCms and IsFhn set, the caption is the main caption
            ' plus the CMS caption.
            Return ParentCaptionMain & IIf(mblnIsCms, ParentCaptionCms, IIf(mblnIsFhn, ParentCaptionFhn, ""))
        End Get
    End Property

    Private Sub AdjustDisplay()
        trvMain.Visible = btnViewTreeView.Pushed
        ' The splitter is shown only with the tree it resizes.
        splVertical.Visible = trvMain.Visible
        tlbAction.Visible = btnViewAction.Pushed
        stbMain.Visible = btnViewStatus.Pushed
    End Sub

    ''' <summary>
    ''' Log on (or unlock, which checks the password of the last log on); False on Exit, and on
    ''' Cancel of a log on.
    ''' </summary>
    Private Function LogOnSub(ByVal blnUnLock As Boolean) As Boolean
        Dim frmLogOn As New LogOn

        ' In unlock mode, the dialog checks the password of the current log on.
        frmLogOn.UnLockSession = blnUnLock
        ' The dialog is shown again until a log on succeeds, Exit is chosen, or a first log on is
        ' cancelled.
        Do
            Select Case frmLogOn.ShowDialog()
                Case DialogResult.OK
                    ' A False answer shows the message below and the dialog comes up again.
                    If frmLogOn(ParentCaptionMain) Then
                        ' On unlock, the credential of the existing log on is kept.
                        If Not blnUnLock Then HeroClass.Proxy.NetworkCredential = frmLogOn.NetworkCredential
                        LogOnSub = True
                        Exit Do
                    End If
                    MsgBox("The user name or password is incorrect.", MsgBoxStyle.Exclamation, frmLogOn.Text)
                ' Abort is the dialog's Exit.
                Case DialogResult.Abort
                    Exit Do
                Case Else
                    ' During an unlock, Cancel shows the dialog again, so a locked session ends
                    ' only through the right password or Exit.
                    If Not blnUnLock Then Exit Do
            End Select
        Loop
        ' LogOnSub is still False here unless a log on succeeded.
        frmLogOn.Dispose()
    End Function

    ''' <summary>
    ''' Hides the windows until the user unlocks; Exit ends the application.
    ''' </summary>
    Private Sub LockSession()
        ' Guards against a second lock while the unlock dialog is already open.
        If mblnLockSession Then Exit Sub
        mblnLockSession = True
        ' Hiding the main window also hides the child windows inside it.
        Visible = False
        If LogOnSub(True) Then
            Visible = True
            ' Idle time starts again so the auto lock does not fire again right after the unlock.
            mdtmActionDate = Now
        Else
            Application.Exit()
        End If
        ' Cleared after the unlock, or after the exit request, so a later lock can run.
        mblnLockSession = False
    End Sub

    ''' <summary>
    ''' The server's answer to the seat check: the licence row for this user and machine when a seat
    ''' is granted. Without it the application ends; with it the next check is timed.
    ''' </summary>
    Private Sub ProxyLicenceCallBack(ByVal objAsyncResult As System.IAsyncResult)
        Dim objLicenceDataSet As New HeroClass.LicenceDataSet
        Dim blnLicence As Boolean

        ' The answer arrives on a worker thread and is sent again through Invoke to the window's
        ' thread, where the controls and timer can be used.
        If InvokeRequired Then
            ' an answer that comes after the window closed has nothing left to check
            If Not IsDisposed Then Invoke(New ProxyInvoke(AddressOf ProxyLicenceCallBack), objAsyncResult)
            Exit Sub
        End If
        Try
            objLicenceDataSet.EnforceConstraints = False
            ' The async state is the Proxy that started the call, on which EndExecute collects the
            ' answer; its Data is read as XML into the data set.
            objLicenceDataSet.ReadXml(New System.Xml.XmlNodeReader(CType(objAsyncResult.AsyncState, HeroClass.Proxy).EndExecute(objAsyncResult).Data))
            For Each objLicence As HeroClass.LicenceDataSet.Licence In objLicenceDataSet.Licences
                ' Any row that matches both this user and this machine grants the seat.
                blnLicence = blnLicence Or (objLicence.User = HeroClass.Proxy.User And objLicence.Machine = Environment.MachineName)
            Next
        Catch objException As Exception
            ' On an error, blnLicence stays False, so the message below follows and the
            ' application ends.
            MsgBox(objException.Message, MsgBoxStyle.Critical, Text)
        End Try
        If blnLicence Then
            ' The timer is started again only after a seat is granted.
            objLicenceTimer.Start()
        Else
            MsgBox("No licence is available for this user on this machine.  The application will now be exited.", MsgBoxStyle.Critical, Text)
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' One step of a transmission per answer: the site is synchronized with the FMS, the bills (when
    ''' asked for) and the eligibility checks (at an OBEC site) are sent, then the database updates,
    ''' the files and the lab results come back, each data set in batches of mintReplicateCntToDo rows
    ''' until a batch comes back short. Releasing Transmit stops it.
    ''' </summary>
    Private Sub ProxyReplicateCallBack(ByVal objAsyncResult As System.IAsyncResult)
        ' The order of the steps: index 0 is the synchronize step, 15 and 2008 are sends, and the
        ' rest are reads.
        Dim intDataSets() As Integer = {2001, 15, 2008, 2005, 28, 21}
        Dim objHeroMessage As HeroClass.HeroMessage
        ' An empty ProcessID marks the first call of a transmission.
        Dim blnNext As Boolean = Len(mstrProcessID) = 0

        If InvokeRequired Then
            ' The answer arrives on a worker thread, so the whole step is rerun on the window's
            ' thread.
            Invoke(New ProxyInvoke(AddressOf ProxyReplicateCallBack), objAsyncResult)
            Exit Sub
        End If
        If blnNext Then
            ' A new ReplicateID ties together all requests of this transmission, and the index is
            ' set back before the first step.
            mstrReplicateID = Guid.NewGuid.ToString
            mintReplicateCntDataSet = -1
        End If
        ' Called without an answer, the step goes straight to choosing and sending the next
        ' request.
        If Not objAsyncResult Is Nothing Then
            Try
                objHeroMessage = CType(objAsyncResult.AsyncState, HeroClass.Proxy).EndExecute(objAsyncResult)
                mintReplicateCntRetry = 0
                If mblnReplicateSend Then
                    ' Answers of the synchronize step count as neither sent nor received.
                    mintReplicateCntSend += objHeroMessage.ReplicateCnt
                ElseIf Not mblnReplicateSynchronize Then
                    mintReplicateCntReceive += objHeroMessage.ReplicateCnt
                End If
                ' The synchronize step moves on after one answer; other data sets move on when a
                ' batch comes back short. For example, with 100 rows to do, an answer of 100 asks
                ' for the same data set again, while 37 moves to the next one.
                blnNext = mblnReplicateSynchronize Or objHeroMessage.ReplicateCnt < mintReplicateCntToDo
            Catch objException As Exception
                mintReplicateCntRetry += 1
                ' A timeout is retried up to three times by restarting the timer; a fourth timeout
                ' in a row, or any other error, is shown and stops the transmission.
                If InStr(objException.Message, "operation has time") > 0 And mintReplicateCntRetry <= 3 Then
                    ' The timer repeats the same step.
                    objReplicateTimer.Start()
                    Exit Sub
                End If
                MsgBox(objException.Message, MsgBoxStyle.Critical, TransmitCaption)
                mblnReplicateActive = False
            End Try
        End If
        If blnNext Then
            ' Steps forward, skipping 15 without invoicing and 2008 outside an OBEC site. And
            ' binds tighter than Or in this condition. For example, with both off, the index goes
            ' 0, then 1 (skipped), 2 (skipped), then stops at 3, which is 2005.
            Do
                mintReplicateCntDataSet += 1
            Loop While mintReplicateCntDataSet < intDataSets.Length AndAlso _
                (intDataSets(mintReplicateCntDataSet) = 15 And Not mblnReplicateInvoice Or intDataSets(mintReplicateCntDataSet) = 2008 And Not mblnIsSiteObec)
            ' Running past the last data set ends the transmission.
            mblnReplicateActive = mblnReplicateActive And mintReplicateCntDataSet < intDataSets.Length
            If mblnReplicateActive Then
                mintReplicateDataSet = intDataSets(mintReplicateCntDataSet)
                mblnReplicateSynchronize = mintReplicateCntDataSet = 0
                ' Steps 15 and 2008 send rows, so their answer counts go to the sent total.
                mblnReplicateSend = mintReplicateDataSet = 15 Or mintReplicateDataSet = 2008
            End If
        End If
        ' The status bar shows the running totals after every answer.
        pnlMessage.Text = TransmitCaption & ": " & mintReplicateCntSend & " sent, " & mintReplicateCntReceive & " received"

        ' Releasing Transmit stops the transmission at the next answer, because no further request
        ' is sent.
        If mblnReplicateActive And btnTransmit.Pushed Then
            objHeroMessage = New HeroClass.HeroMessage
            objHeroMessage.User = HeroClass.Proxy.User
            objHeroMessage.Domain = HeroClass.Proxy.Domain
            objHeroMessage.RoleNos = HeroClass.Proxy.RoleNos
            Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                ' The site number is read from the machine key for every request.
                objHeroMessage.SiteNo = objKey.GetValue("SiteNo")
            End Using
            ' Each request gets its own ProcessID under the shared ReplicateID.
            mstrProcessID = Guid.NewGuid.ToString
            objHeroMessage.ProcessID = mstrProcessID
            objHeroMessage.ReplicateID = mstrReplicateID
            ' Asks for a batch of mintReplicateCntToDo rows; the answer's count decides whether
            ' the same data set is asked for again.
            objHeroMessage.ReplicateCnt = mintReplicateCntToDo
            ' The synchronize step sends a batch operation, send steps send their data set as
            ' input, and the other steps read it back.
            If mblnReplicateSynchronize Then
                objHeroMessage.Operation = HeroClass.Operation.TransmizeBatch
                objHeroMessage.RetDataSet = mintReplicateDataSet
            ElseIf mblnReplicateSend Then
                objHeroMessage.Operation = HeroClass.Operation.TransmizeWriteUpDate
                objHeroMessage.InDataSet = mintReplicateDataSet
            Else
                objHeroMessage.Operation = HeroClass.Operation.TransmizeRead
                objHeroMessage.RetDataSet = mintReplicateDataSet
            End If
            Dim objProxy As New HeroClass.Proxy
            ' The proxy is passed as its own async state, so this callback can call EndExecute on
            ' it.
            objProxy.BeginExecute(objHeroMessage, AddressOf ProxyReplicateCallBack, objProxy)
        Else
            ' On stop, the flag, the Transmit button and the menu check are set back together.
            mblnReplicateActive = False
            btnTransmit.Pushed = False
            mnuFileTransmit.Checked = False
        End If
    End Sub

#End Region

End Class
