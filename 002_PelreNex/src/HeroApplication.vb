Partial Public Class HeroApplication
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared, so this reference belongs to the type rather than to any one form; every
    ''' HeroApplication instance reads and writes the same field.
    ''' </summary>
    Private Shared mobjHeroApplication As HeroApplication ' Declare the main instance of the application form
    ''' <summary>
    ''' Until assigned, the Boolean flags below are False, the Integers 0, the Strings Nothing
    ''' rather than "", and the object references Nothing. Code reading any of them before setup
    ''' must allow for those values.
    ''' </summary>
    Private mblnArgumentCrossLink As Boolean
    Private mblnCardReader As Boolean
    Private mblnFailedLogOn As Boolean
    Private mblnLockSession As Boolean
    Private mblnIsCms As Boolean
    Private mblnIsFhn As Boolean
    Private mblnIsQuery As Boolean
    Private mblnIsReport As Boolean
    Private mblnIsEarlyDate As Boolean
    Private mblnIsLabCode As Boolean
    Private mblnIsSiteObec As Boolean
    Private mblnIsSiteMri As Boolean
    Private mblnReplicateInvoice As Boolean
    Private mblnReplicateSynchronize As Boolean
    Private mblnReplicateSend As Boolean
    Private mblnReplicateActive As Boolean
    Private mintAutoLockSession As Integer
    ''' <summary>
    ''' These counters are plain Integers. With Visual Basic's default checked arithmetic, going
    ''' past Integer.MaxValue raises an OverflowException instead of wrapping, unless the project
    ''' turns overflow checks off.
    ''' </summary>
    Private mintReplicateDataSet As Integer
    Private mintReplicateCntDataSet As Integer
    Private mintReplicateCntSend As Integer
    Private mintReplicateCntReceive As Integer
    Private mintReplicateCntRetry As Integer
    Private mintReplicateCntToDo As Integer
    ''' <summary>
    ''' Date is a value type and can never be Nothing. Unset, it holds Date.MinValue, and a
    ''' comparison with Nothing is a comparison with that same minimum value.
    ''' </summary>
    Private mdtmActionDate As Date
    Private mstrCaption As String
    Private mstrCharacter As String
    Private mstrProcessID As String
    Private mstrReplicateID As String
    Private mstrUnhandledException As String
    ''' <summary>
    ''' Declared without WithEvents, so no Handles clause can bind to this field. Any event it
    ''' raises has to be wired with AddHandler and released with RemoveHandler. The same applies to
    ''' the provider data set and the ITwain reference below.
    ''' </summary>
    Private mobjCardReader As CardReader
    Private mobjProviderDataSet As HeroClass.ProviderDataSet
    ''' <summary>
    ''' Non-generic SortedList keeps its keys in sorted order. Keys must be mutually comparable and
    ''' non-null, and adding a key that is already present throws ArgumentException. Values come
    ''' back as Object and need a cast.
    ''' </summary>
    Private mobjColors As SortedList
    Private mobjITwain As HeroClass._Interface.ITwain

    ''' <summary>
    ''' Code that uses these constants sees only the string value, not the constant's name.
    ''' TreeViewWidth carries "TreeWidth", so renaming the constant leaves that text alone, while
    ''' editing the text changes the key itself.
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

    ''' <summary>
    ''' Components added to this container are disposed along with it. Any component left out of it
    ''' must be disposed some other way.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Friend WithEvents lets Handles clauses bind to these fields. Assigning a new object to one
    ''' of them moves its handlers to the new object and detaches them from the old one. Setting it
    ''' to Nothing leaves those handlers with no source.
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
    ''' The scanner control is declared WithEvents, unlike the ITwain interface field above it.
    ''' Handlers for its events can therefore use Handles clauses, and they follow whatever object
    ''' is assigned here.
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
    ''' The three timers below are separate components, so each one fires on its own schedule.
    ''' Stopping one of them has no effect on the others.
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
    ''' <summary>
    ''' The licence timer is declared apart from the replicate, status and auto-lock timers above.
    ''' Being a WithEvents field like them, its handlers also stay tied to whichever Timer object is
    ''' currently assigned.
    ''' </summary>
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
    Friend WithEvents txtCardReader As TextBox
    Friend WithEvents mnuSeparator39 As MenuItem
    Friend WithEvents mnuFileAuditPastEmr As MenuItem

End Class
