Option Strict Off
Option Explicit On

Imports HEROClass.HeroSession
Imports HEROClass.HeroFunction
Imports System
Imports System.IO
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports PegasusImaging.WinForms.TwainPro4
Imports FxScripter

Partial Public Class HeroApplication
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        Call Application.EnableVisualStyles()

        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HeroApplication))
        Me.mnuMain = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFileNew = New System.Windows.Forms.MenuItem
        Me.mnuFileNewPatient = New System.Windows.Forms.MenuItem
        Me.mnuFileNewAppointment = New System.Windows.Forms.MenuItem
        Me.mnuFileNewBill = New System.Windows.Forms.MenuItem
        Me.mnuFileNewPayment = New System.Windows.Forms.MenuItem
        Me.mnuSeparator19 = New System.Windows.Forms.MenuItem
        Me.mnuFileNewEncounter = New System.Windows.Forms.MenuItem
        Me.mnuSeparator17 = New System.Windows.Forms.MenuItem
        Me.mnuFileNewRx = New System.Windows.Forms.MenuItem
        Me.mnuSeparator15 = New System.Windows.Forms.MenuItem
        Me.mnuFileNewRequisition = New System.Windows.Forms.MenuItem
        Me.mnuSeparator32 = New System.Windows.Forms.MenuItem
        Me.mnuFileNewTask = New System.Windows.Forms.MenuItem
        Me.mnuFileNewReferral = New System.Windows.Forms.MenuItem
        Me.mnuSeparator26 = New System.Windows.Forms.MenuItem
        Me.mnuFileNewAttachment = New System.Windows.Forms.MenuItem
        Me.mnuSeparator5 = New System.Windows.Forms.MenuItem
        Me.mnuFileNewSetup = New System.Windows.Forms.MenuItem
        Me.mnuFileNewSetupProvider = New System.Windows.Forms.MenuItem
        Me.mnuFileNewSetupInsurer = New System.Windows.Forms.MenuItem
        Me.mnuSeparator22 = New System.Windows.Forms.MenuItem
        Me.mnuFileNewSetupReport = New System.Windows.Forms.MenuItem
        Me.mnuFileNewSetupTemplate = New System.Windows.Forms.MenuItem
        Me.mnuSeparator6 = New System.Windows.Forms.MenuItem
        Me.mnuFileNewSetupCode = New System.Windows.Forms.MenuItem
        Me.mnuFileNewSetupCodeDiagnosis = New System.Windows.Forms.MenuItem
        Me.mnuFileNewSetupCodeProcedure = New System.Windows.Forms.MenuItem
        Me.mnuSeparator20 = New System.Windows.Forms.MenuItem
        Me.mnuFileNewSetupCodeDrug = New System.Windows.Forms.MenuItem
        Me.mnuFileOpen = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenPatient = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenAppointment = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenBill = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenPayment = New System.Windows.Forms.MenuItem
        Me.mnuSeparator7 = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenSetup = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenSetupConfiguration = New System.Windows.Forms.MenuItem
        Me.mnuSeparator10 = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenSetupProvider = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenSetupInsurer = New System.Windows.Forms.MenuItem
        Me.mnuSeparator23 = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenSetupReport = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenSetupTemplate = New System.Windows.Forms.MenuItem
        Me.mnuSeparator30 = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenSetupColor = New System.Windows.Forms.MenuItem
        Me.mnuSeparator8 = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenSetupCode = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenSetupCodeDiagnosis = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenSetupCodeProcedure = New System.Windows.Forms.MenuItem
        Me.mnuSeparator21 = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenSetupCodeDrug = New System.Windows.Forms.MenuItem
        Me.mnuFileList = New System.Windows.Forms.MenuItem
        Me.mnuFileListPatient = New System.Windows.Forms.MenuItem
        Me.mnuFileListAppointment = New System.Windows.Forms.MenuItem
        Me.mnuFileListBill = New System.Windows.Forms.MenuItem
        Me.mnuFileListPayment = New System.Windows.Forms.MenuItem
        Me.mnuSeparator35 = New System.Windows.Forms.MenuItem
        Me.mnuFileListEncounter = New System.Windows.Forms.MenuItem
        Me.mnuSeparator18 = New System.Windows.Forms.MenuItem
        Me.mnuFileListRx = New System.Windows.Forms.MenuItem
        Me.mnuFileListLab = New System.Windows.Forms.MenuItem
        Me.mnuSeparator16 = New System.Windows.Forms.MenuItem
        Me.mnuFileListRecall = New System.Windows.Forms.MenuItem
        Me.mnuFileListTask = New System.Windows.Forms.MenuItem
        Me.mnuFileListReferral = New System.Windows.Forms.MenuItem
        Me.mnuSeparator27 = New System.Windows.Forms.MenuItem
        Me.mnuFileListAttachment = New System.Windows.Forms.MenuItem
        Me.mnuSeparator28 = New System.Windows.Forms.MenuItem
        Me.mnuFileListFile = New System.Windows.Forms.MenuItem
        Me.mnuSeparator0 = New System.Windows.Forms.MenuItem
        Me.mnuFileProvider = New System.Windows.Forms.MenuItem
        Me.mnuSeparator36 = New System.Windows.Forms.MenuItem
        Me.mnuFileLockSession = New System.Windows.Forms.MenuItem
        Me.mnuSeparator11 = New System.Windows.Forms.MenuItem
        Me.mnuFileTransmit = New System.Windows.Forms.MenuItem
        Me.mnuSeparator9 = New System.Windows.Forms.MenuItem
        Me.mnuFileSave = New System.Windows.Forms.MenuItem
        Me.mnuFileSaveAndClose = New System.Windows.Forms.MenuItem
        Me.mnuFileCopy = New System.Windows.Forms.MenuItem
        Me.mnuFileDelete = New System.Windows.Forms.MenuItem
        Me.mnuSeparator12 = New System.Windows.Forms.MenuItem
        Me.mnuFileEMail = New System.Windows.Forms.MenuItem
        Me.mnuFileFax = New System.Windows.Forms.MenuItem
        Me.mnuSeparator25 = New System.Windows.Forms.MenuItem
        Me.mnuFilePrint = New System.Windows.Forms.MenuItem
        Me.mnuFilePrintPreview = New System.Windows.Forms.MenuItem
        Me.mnuSeparator13 = New System.Windows.Forms.MenuItem
        Me.mnuFilePrinterSetup = New System.Windows.Forms.MenuItem
        Me.mnuSeparator14 = New System.Windows.Forms.MenuItem
        Me.mnuFileReorganize = New System.Windows.Forms.MenuItem
        Me.mnuFileBackup = New System.Windows.Forms.MenuItem
        Me.mnuSeparator34 = New System.Windows.Forms.MenuItem
        Me.mnuFileAudit = New System.Windows.Forms.MenuItem
        Me.mnuFileAuditAccess = New System.Windows.Forms.MenuItem
        Me.mnuFileAuditEdit = New System.Windows.Forms.MenuItem
        Me.mnuSeparator39 = New System.Windows.Forms.MenuItem
        Me.mnuFileAuditPastEmr = New System.Windows.Forms.MenuItem
        Me.mnuSeparator33 = New System.Windows.Forms.MenuItem
        Me.mnuFileDataPort = New System.Windows.Forms.MenuItem
        Me.mnuFileDataPortExport = New System.Windows.Forms.MenuItem
        Me.mnuFileDataPortImport = New System.Windows.Forms.MenuItem
        Me.mnuFileExport = New System.Windows.Forms.MenuItem
        Me.mnuFileExportPdf = New System.Windows.Forms.MenuItem
        Me.mnuFileExportRtf = New System.Windows.Forms.MenuItem
        Me.mnuFileExportText = New System.Windows.Forms.MenuItem
        Me.mnuFileExportXls = New System.Windows.Forms.MenuItem
        Me.mnuSeparator24 = New System.Windows.Forms.MenuItem
        Me.mnuFileExportXml = New System.Windows.Forms.MenuItem
        Me.mnuSeparator38 = New System.Windows.Forms.MenuItem
        Me.mnuFileChangePassword = New System.Windows.Forms.MenuItem
        Me.mnuSeparator1 = New System.Windows.Forms.MenuItem
        Me.mnuFileUpdate = New System.Windows.Forms.MenuItem
        Me.mnuSeparator37 = New System.Windows.Forms.MenuItem
        Me.mnuFileClose = New System.Windows.Forms.MenuItem
        Me.mnuSeparator2 = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.mnuEdit = New System.Windows.Forms.MenuItem
        Me.mnuEditUndo = New System.Windows.Forms.MenuItem
        Me.mnuSeparator29 = New System.Windows.Forms.MenuItem
        Me.mnuEditSetDefault = New System.Windows.Forms.MenuItem
        Me.mnuEditFromPatientDefault = New System.Windows.Forms.MenuItem
        Me.mnuEditClearDefault = New System.Windows.Forms.MenuItem
        Me.mnuView = New System.Windows.Forms.MenuItem
        Me.mnuViewRefresh = New System.Windows.Forms.MenuItem
        Me.mnuSeparator3 = New System.Windows.Forms.MenuItem
        Me.mnuViewTreeView = New System.Windows.Forms.MenuItem
        Me.mnuViewAction = New System.Windows.Forms.MenuItem
        Me.mnuViewStatus = New System.Windows.Forms.MenuItem
        Me.mnuSeparator31 = New System.Windows.Forms.MenuItem
        Me.mnuViewColorAllItems = New System.Windows.Forms.MenuItem
        Me.mnuViewColorActiveItems = New System.Windows.Forms.MenuItem
        Me.mnuSeparator4 = New System.Windows.Forms.MenuItem
        Me.mnuViewReset = New System.Windows.Forms.MenuItem
        Me.mnuViewResetDefault = New System.Windows.Forms.MenuItem
        Me.mnuViewResetFormSize = New System.Windows.Forms.MenuItem
        Me.mnuViewResetGridLayout = New System.Windows.Forms.MenuItem
        Me.mnuViewReportPrinterOption = New System.Windows.Forms.MenuItem
        Me.mnuWindow = New System.Windows.Forms.MenuItem
        Me.mnuWindowCascade = New System.Windows.Forms.MenuItem
        Me.mnuWindowHorizontal = New System.Windows.Forms.MenuItem
        Me.mnuWindowVertical = New System.Windows.Forms.MenuItem
        Me.mnuWindowArrange = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuHelpAbout = New System.Windows.Forms.MenuItem
        Me.stbMain = New System.Windows.Forms.StatusBar
        Me.pnlMessage = New System.Windows.Forms.StatusBarPanel
        Me.pnlDate = New System.Windows.Forms.StatusBarPanel
        Me.pnlTime = New System.Windows.Forms.StatusBarPanel
        Me.tlbMain = New System.Windows.Forms.ToolBar
        Me.btnFileNew = New System.Windows.Forms.ToolBarButton
        Me.btnFileOpen = New System.Windows.Forms.ToolBarButton
        Me.btnFileList = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator0 = New System.Windows.Forms.ToolBarButton
        Me.btnFileCopy = New System.Windows.Forms.ToolBarButton
        Me.btnFileDelete = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator1 = New System.Windows.Forms.ToolBarButton
        Me.btnFilePrint = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator2 = New System.Windows.Forms.ToolBarButton
        Me.btnFileClose = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator3 = New System.Windows.Forms.ToolBarButton
        Me.btnEditUndo = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator4 = New System.Windows.Forms.ToolBarButton
        Me.btnViewRefresh = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator5 = New System.Windows.Forms.ToolBarButton
        Me.btnTransmit = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator6 = New System.Windows.Forms.ToolBarButton
        Me.btnViewTreeView = New System.Windows.Forms.ToolBarButton
        Me.btnViewAction = New System.Windows.Forms.ToolBarButton
        Me.btnViewStatus = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator7 = New System.Windows.Forms.ToolBarButton
        Me.btnViewColorAllItems = New System.Windows.Forms.ToolBarButton
        Me.btnViewColorActiveItems = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator8 = New System.Windows.Forms.ToolBarButton
        Me.btnLockSession = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator9 = New System.Windows.Forms.ToolBarButton
        Me.btnProvider = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator10 = New System.Windows.Forms.ToolBarButton
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.imlTreeView = New System.Windows.Forms.ImageList(Me.components)
        Me.lblProvider = New System.Windows.Forms.Label
        Me.objTwain = New PegasusImaging.WinForms.TwainPro4.PICTwainPro
        Me.tlbAction = New System.Windows.Forms.ToolBar
        Me.btnNewPatient = New System.Windows.Forms.ToolBarButton
        Me.btnNewAppointment = New System.Windows.Forms.ToolBarButton
        Me.btnNewBill = New System.Windows.Forms.ToolBarButton
        Me.btnNewPayment = New System.Windows.Forms.ToolBarButton
        Me.btnNewEncounter = New System.Windows.Forms.ToolBarButton
        Me.btnNewRx = New System.Windows.Forms.ToolBarButton
        Me.btnNewRequisition = New System.Windows.Forms.ToolBarButton
        Me.btnNewTask = New System.Windows.Forms.ToolBarButton
        Me.btnNewReferral = New System.Windows.Forms.ToolBarButton
        Me.btnNewAttachment = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator00 = New System.Windows.Forms.ToolBarButton
        Me.btnOpenPatient = New System.Windows.Forms.ToolBarButton
        Me.btnOpenAppointment = New System.Windows.Forms.ToolBarButton
        Me.btnOpenBill = New System.Windows.Forms.ToolBarButton
        Me.btnOpenPayment = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator01 = New System.Windows.Forms.ToolBarButton
        Me.btnOpenProvider = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator02 = New System.Windows.Forms.ToolBarButton
        Me.btnListPatient = New System.Windows.Forms.ToolBarButton
        Me.btnListAppointment = New System.Windows.Forms.ToolBarButton
        Me.btnListBill = New System.Windows.Forms.ToolBarButton
        Me.btnListPayment = New System.Windows.Forms.ToolBarButton
        Me.btnListEncounter = New System.Windows.Forms.ToolBarButton
        Me.btnListRx = New System.Windows.Forms.ToolBarButton
        Me.btnListLab = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator03 = New System.Windows.Forms.ToolBarButton
        Me.btnListRecall = New System.Windows.Forms.ToolBarButton
        Me.btnListTask = New System.Windows.Forms.ToolBarButton
        Me.btnListReferral = New System.Windows.Forms.ToolBarButton
        Me.btnListAttachment = New System.Windows.Forms.ToolBarButton
        Me.btnListFile = New System.Windows.Forms.ToolBarButton
        Me.btnSeparator04 = New System.Windows.Forms.ToolBarButton
        Me.imlActionBar = New System.Windows.Forms.ImageList(Me.components)
        Me.trvMain = New System.Windows.Forms.TreeView
        Me.splVertical = New System.Windows.Forms.Splitter
        Me.objStatusTimer = New System.Windows.Forms.Timer(Me.components)
        Me.objReplicateTimer = New System.Windows.Forms.Timer(Me.components)
        Me.objAutoLockSessionTimer = New System.Windows.Forms.Timer(Me.components)
        Me.objLicenceTimer = New System.Windows.Forms.Timer(Me.components)
        Me.btnNewSeparator02 = New System.Windows.Forms.ToolBarButton
        Me.txtCardReader = New System.Windows.Forms.TextBox
        CType(Me.pnlMessage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuEdit, Me.mnuView, Me.mnuWindow, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileNew, Me.mnuFileOpen, Me.mnuFileList, Me.mnuSeparator0, Me.mnuFileProvider, Me.mnuSeparator36, Me.mnuFileLockSession, Me.mnuSeparator11, Me.mnuFileTransmit, Me.mnuSeparator9, Me.mnuFileSave, Me.mnuFileSaveAndClose, Me.mnuFileCopy, Me.mnuFileDelete, Me.mnuSeparator12, Me.mnuFileEMail, Me.mnuFileFax, Me.mnuSeparator25, Me.mnuFilePrint, Me.mnuFilePrintPreview, Me.mnuSeparator13, Me.mnuFilePrinterSetup, Me.mnuSeparator14, Me.mnuFileReorganize, Me.mnuFileBackup, Me.mnuSeparator34, Me.mnuFileAudit, Me.mnuSeparator33, Me.mnuFileDataPort, Me.mnuFileExport, Me.mnuSeparator38, Me.mnuFileChangePassword, Me.mnuSeparator1, Me.mnuFileUpdate, Me.mnuSeparator37, Me.mnuFileClose, Me.mnuSeparator2, Me.mnuFileExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Index = 0
        Me.mnuFileNew.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileNewPatient, Me.mnuFileNewAppointment, Me.mnuFileNewBill, Me.mnuFileNewPayment, Me.mnuSeparator19, Me.mnuFileNewEncounter, Me.mnuSeparator17, Me.mnuFileNewRx, Me.mnuSeparator15, Me.mnuFileNewRequisition, Me.mnuSeparator32, Me.mnuFileNewTask, Me.mnuFileNewReferral, Me.mnuSeparator26, Me.mnuFileNewAttachment, Me.mnuSeparator5, Me.mnuFileNewSetup})
        Me.mnuFileNew.Text = "&New"
        '
        'mnuFileNewPatient
        '
        Me.mnuFileNewPatient.Index = 0
        Me.mnuFileNewPatient.Shortcut = System.Windows.Forms.Shortcut.CtrlT
        Me.mnuFileNewPatient.Text = "Pa&tient"
        '
        'mnuFileNewAppointment
        '
        Me.mnuFileNewAppointment.Index = 1
        Me.mnuFileNewAppointment.Shortcut = System.Windows.Forms.Shortcut.CtrlA
        Me.mnuFileNewAppointment.Text = "&Appointment"
        '
        'mnuFileNewBill
        '
        Me.mnuFileNewBill.Index = 2
        Me.mnuFileNewBill.Shortcut = System.Windows.Forms.Shortcut.CtrlB
        Me.mnuFileNewBill.Text = "&Bill"
        '
        'mnuFileNewPayment
        '
        Me.mnuFileNewPayment.Index = 3
        Me.mnuFileNewPayment.Shortcut = System.Windows.Forms.Shortcut.CtrlY
        Me.mnuFileNewPayment.Text = "Pa&yment"
        '
        'mnuSeparator19
        '
        Me.mnuSeparator19.Index = 4
        Me.mnuSeparator19.Text = "-"
        '
        'mnuFileNewEncounter
        '
        Me.mnuFileNewEncounter.Enabled = False
        Me.mnuFileNewEncounter.Index = 5
        Me.mnuFileNewEncounter.Shortcut = System.Windows.Forms.Shortcut.CtrlE
        Me.mnuFileNewEncounter.Text = "&Encounter"
        '
        'mnuSeparator17
        '
        Me.mnuSeparator17.Index = 6
        Me.mnuSeparator17.Text = "-"
        '
        'mnuFileNewRx
        '
        Me.mnuFileNewRx.Enabled = False
        Me.mnuFileNewRx.Index = 7
        Me.mnuFileNewRx.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.mnuFileNewRx.Text = "&Rx"
        '
        'mnuSeparator15
        '
        Me.mnuSeparator15.Index = 8
        Me.mnuSeparator15.Text = "-"
        '
        'mnuFileNewRequisition
        '
        Me.mnuFileNewRequisition.Enabled = False
        Me.mnuFileNewRequisition.Index = 9
        Me.mnuFileNewRequisition.Shortcut = System.Windows.Forms.Shortcut.CtrlQ
        Me.mnuFileNewRequisition.Text = "Re&quisition"
        '
        'mnuSeparator32
        '
        Me.mnuSeparator32.Index = 10
        Me.mnuSeparator32.Text = "-"
        '
        'mnuFileNewTask
        '
        Me.mnuFileNewTask.Enabled = False
        Me.mnuFileNewTask.Index = 11
        Me.mnuFileNewTask.Shortcut = System.Windows.Forms.Shortcut.CtrlK
        Me.mnuFileNewTask.Text = "Tas&k"
        '
        'mnuFileNewReferral
        '
        Me.mnuFileNewReferral.Enabled = False
        Me.mnuFileNewReferral.Index = 12
        Me.mnuFileNewReferral.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        Me.mnuFileNewReferral.Text = "Re&ferral"
        '
        'mnuSeparator26
        '
        Me.mnuSeparator26.Index = 13
        Me.mnuSeparator26.Text = "-"
        '
        'mnuFileNewAttachment
        '
        Me.mnuFileNewAttachment.Enabled = False
        Me.mnuFileNewAttachment.Index = 14
        Me.mnuFileNewAttachment.Shortcut = System.Windows.Forms.Shortcut.CtrlH
        Me.mnuFileNewAttachment.Text = "Attac&hment"
        '
        'mnuSeparator5
        '
        Me.mnuSeparator5.Index = 15
        Me.mnuSeparator5.Text = "-"
        '
        'mnuFileNewSetup
        '
        Me.mnuFileNewSetup.Index = 16
        Me.mnuFileNewSetup.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileNewSetupProvider, Me.mnuFileNewSetupInsurer, Me.mnuSeparator22, Me.mnuFileNewSetupReport, Me.mnuFileNewSetupTemplate, Me.mnuSeparator6, Me.mnuFileNewSetupCode})
        Me.mnuFileNewSetup.Text = "Setup"
        '
        'mnuFileNewSetupProvider
        '
        Me.mnuFileNewSetupProvider.Index = 0
        Me.mnuFileNewSetupProvider.Text = "Provider"
        '
        'mnuFileNewSetupInsurer
        '
        Me.mnuFileNewSetupInsurer.Index = 1
        Me.mnuFileNewSetupInsurer.Text = "Insurer"
        '
        'mnuSeparator22
        '
        Me.mnuSeparator22.Index = 2
        Me.mnuSeparator22.Text = "-"
        '
        'mnuFileNewSetupReport
        '
        Me.mnuFileNewSetupReport.Enabled = False
        Me.mnuFileNewSetupReport.Index = 3
        Me.mnuFileNewSetupReport.Text = "Report"
        '
        'mnuFileNewSetupTemplate
        '
        Me.mnuFileNewSetupTemplate.Enabled = False
        Me.mnuFileNewSetupTemplate.Index = 4
        Me.mnuFileNewSetupTemplate.Text = "Template"
        '
        'mnuSeparator6
        '
        Me.mnuSeparator6.Index = 5
        Me.mnuSeparator6.Text = "-"
        '
        'mnuFileNewSetupCode
        '
        Me.mnuFileNewSetupCode.Index = 6
        Me.mnuFileNewSetupCode.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileNewSetupCodeDiagnosis, Me.mnuFileNewSetupCodeProcedure, Me.mnuSeparator20, Me.mnuFileNewSetupCodeDrug})
        Me.mnuFileNewSetupCode.Text = "Code"
        '
        'mnuFileNewSetupCodeDiagnosis
        '
        Me.mnuFileNewSetupCodeDiagnosis.Index = 0
        Me.mnuFileNewSetupCodeDiagnosis.Text = "Diagnosis"
        '
        'mnuFileNewSetupCodeProcedure
        '
        Me.mnuFileNewSetupCodeProcedure.Index = 1
        Me.mnuFileNewSetupCodeProcedure.Text = "Procedure"
        '
        'mnuSeparator20
        '
        Me.mnuSeparator20.Index = 2
        Me.mnuSeparator20.Text = "-"
        '
        'mnuFileNewSetupCodeDrug
        '
        Me.mnuFileNewSetupCodeDrug.Enabled = False
        Me.mnuFileNewSetupCodeDrug.Index = 3
        Me.mnuFileNewSetupCodeDrug.Text = "Drug"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Index = 1
        Me.mnuFileOpen.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileOpenPatient, Me.mnuFileOpenAppointment, Me.mnuFileOpenBill, Me.mnuFileOpenPayment, Me.mnuSeparator7, Me.mnuFileOpenSetup})
        Me.mnuFileOpen.Text = "&Open"
        '
        'mnuFileOpenPatient
        '
        Me.mnuFileOpenPatient.Index = 0
        Me.mnuFileOpenPatient.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftT
        Me.mnuFileOpenPatient.Text = "Pa&tient"
        '
        'mnuFileOpenAppointment
        '
        Me.mnuFileOpenAppointment.Index = 1
        Me.mnuFileOpenAppointment.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftA
        Me.mnuFileOpenAppointment.Text = "&Appointment"
        '
        'mnuFileOpenBill
        '
        Me.mnuFileOpenBill.Index = 2
        Me.mnuFileOpenBill.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftB
        Me.mnuFileOpenBill.Text = "&Bill"
        '
        'mnuFileOpenPayment
        '
        Me.mnuFileOpenPayment.Index = 3
        Me.mnuFileOpenPayment.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftY
        Me.mnuFileOpenPayment.Text = "Pa&yment"
        '
        'mnuSeparator7
        '
        Me.mnuSeparator7.Index = 4
        Me.mnuSeparator7.Text = "-"
        '
        'mnuFileOpenSetup
        '
        Me.mnuFileOpenSetup.Index = 5
        Me.mnuFileOpenSetup.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileOpenSetupConfiguration, Me.mnuSeparator10, Me.mnuFileOpenSetupProvider, Me.mnuFileOpenSetupInsurer, Me.mnuSeparator23, Me.mnuFileOpenSetupReport, Me.mnuFileOpenSetupTemplate, Me.mnuSeparator30, Me.mnuFileOpenSetupColor, Me.mnuSeparator8, Me.mnuFileOpenSetupCode})
        Me.mnuFileOpenSetup.Text = "Setup"
        '
        'mnuFileOpenSetupConfiguration
        '
        Me.mnuFileOpenSetupConfiguration.Index = 0
        Me.mnuFileOpenSetupConfiguration.Text = "Configuration"
        '
        'mnuSeparator10
        '
        Me.mnuSeparator10.Index = 1
        Me.mnuSeparator10.Text = "-"
        '
        'mnuFileOpenSetupProvider
        '
        Me.mnuFileOpenSetupProvider.Index = 2
        Me.mnuFileOpenSetupProvider.Text = "Provider"
        '
        'mnuFileOpenSetupInsurer
        '
        Me.mnuFileOpenSetupInsurer.Index = 3
        Me.mnuFileOpenSetupInsurer.Text = "Insurer"
        '
        'mnuSeparator23
        '
        Me.mnuSeparator23.Index = 4
        Me.mnuSeparator23.Text = "-"
        '
        'mnuFileOpenSetupReport
        '
        Me.mnuFileOpenSetupReport.Enabled = False
        Me.mnuFileOpenSetupReport.Index = 5
        Me.mnuFileOpenSetupReport.Text = "Report"
        '
        'mnuFileOpenSetupTemplate
        '
        Me.mnuFileOpenSetupTemplate.Enabled = False
        Me.mnuFileOpenSetupTemplate.Index = 6
        Me.mnuFileOpenSetupTemplate.Text = "Template"
        '
        'mnuSeparator30
        '
        Me.mnuSeparator30.Index = 7
        Me.mnuSeparator30.Text = "-"
        '
        'mnuFileOpenSetupColor
        '
        Me.mnuFileOpenSetupColor.Enabled = False
        Me.mnuFileOpenSetupColor.Index = 8
        Me.mnuFileOpenSetupColor.Text = "Color"
        '
        'mnuSeparator8
        '
        Me.mnuSeparator8.Index = 9
        Me.mnuSeparator8.Text = "-"
        '
        'mnuFileOpenSetupCode
        '
        Me.mnuFileOpenSetupCode.Index = 10
        Me.mnuFileOpenSetupCode.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileOpenSetupCodeDiagnosis, Me.mnuFileOpenSetupCodeProcedure, Me.mnuSeparator21, Me.mnuFileOpenSetupCodeDrug})
        Me.mnuFileOpenSetupCode.Text = "Code"
        '
        'mnuFileOpenSetupCodeDiagnosis
        '
        Me.mnuFileOpenSetupCodeDiagnosis.Index = 0
        Me.mnuFileOpenSetupCodeDiagnosis.Text = "Diagnosis"
        '
        'mnuFileOpenSetupCodeProcedure
        '
        Me.mnuFileOpenSetupCodeProcedure.Index = 1
        Me.mnuFileOpenSetupCodeProcedure.Text = "Procedure"
        '
        'mnuSeparator21
        '
        Me.mnuSeparator21.Index = 2
        Me.mnuSeparator21.Text = "-"
        '
        'mnuFileOpenSetupCodeDrug
        '
        Me.mnuFileOpenSetupCodeDrug.Enabled = False
        Me.mnuFileOpenSetupCodeDrug.Index = 3
        Me.mnuFileOpenSetupCodeDrug.Text = "Drug"
        '
        'mnuFileList
        '
        Me.mnuFileList.Index = 2
        Me.mnuFileList.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileListPatient, Me.mnuFileListAppointment, Me.mnuFileListBill, Me.mnuFileListPayment, Me.mnuSeparator35, Me.mnuFileListEncounter, Me.mnuSeparator18, Me.mnuFileListRx, Me.mnuFileListLab, Me.mnuSeparator16, Me.mnuFileListRecall, Me.mnuFileListTask, Me.mnuFileListReferral, Me.mnuSeparator27, Me.mnuFileListAttachment, Me.mnuSeparator28, Me.mnuFileListFile})
        Me.mnuFileList.Text = "L&ist"
        '
        'mnuFileListPatient
        '
        Me.mnuFileListPatient.Index = 0
        Me.mnuFileListPatient.Text = "&Patient"
        '
        'mnuFileListAppointment
        '
        Me.mnuFileListAppointment.Index = 1
        Me.mnuFileListAppointment.Text = "&Appointment"
        '
        'mnuFileListBill
        '
        Me.mnuFileListBill.Index = 2
        Me.mnuFileListBill.Text = "&Bill"
        '
        'mnuFileListPayment
        '
        Me.mnuFileListPayment.Index = 3
        Me.mnuFileListPayment.Text = "Pa&yment"
        '
        'mnuSeparator35
        '
        Me.mnuSeparator35.Index = 4
        Me.mnuSeparator35.Text = "-"
        '
        'mnuFileListEncounter
        '
        Me.mnuFileListEncounter.Enabled = False
        Me.mnuFileListEncounter.Index = 5
        Me.mnuFileListEncounter.Text = "&Encounter"
        '
        'mnuSeparator18
        '
        Me.mnuSeparator18.Index = 6
        Me.mnuSeparator18.Text = "-"
        '
        'mnuFileListRx
        '
        Me.mnuFileListRx.Enabled = False
        Me.mnuFileListRx.Index = 7
        Me.mnuFileListRx.Text = "R&x"
        '
        'mnuFileListLab
        '
        Me.mnuFileListLab.Enabled = False
        Me.mnuFileListLab.Index = 8
        Me.mnuFileListLab.Text = "&Lab"
        '
        'mnuSeparator16
        '
        Me.mnuSeparator16.Index = 9
        Me.mnuSeparator16.Text = "-"
        '
        'mnuFileListRecall
        '
        Me.mnuFileListRecall.Enabled = False
        Me.mnuFileListRecall.Index = 10
        Me.mnuFileListRecall.Text = "&Recall"
        '
        'mnuFileListTask
        '
        Me.mnuFileListTask.Enabled = False
        Me.mnuFileListTask.Index = 11
        Me.mnuFileListTask.Text = "Tas&k"
        '
        'mnuFileListReferral
        '
        Me.mnuFileListReferral.Enabled = False
        Me.mnuFileListReferral.Index = 12
        Me.mnuFileListReferral.Text = "Re&ferral"
        '
        'mnuSeparator27
        '
        Me.mnuSeparator27.Index = 13
        Me.mnuSeparator27.Text = "-"
        '
        'mnuFileListAttachment
        '
        Me.mnuFileListAttachment.Enabled = False
        Me.mnuFileListAttachment.Index = 14
        Me.mnuFileListAttachment.Text = "Attac&hment"
        '
        'mnuSeparator28
        '
        Me.mnuSeparator28.Index = 15
        Me.mnuSeparator28.Text = "-"
        '
        'mnuFileListFile
        '
        Me.mnuFileListFile.Index = 16
        Me.mnuFileListFile.Text = "F&ile"
        '
        'mnuSeparator0
        '
        Me.mnuSeparator0.Index = 3
        Me.mnuSeparator0.Text = "-"
        '
        'mnuFileProvider
        '
        Me.mnuFileProvider.Index = 4
        Me.mnuFileProvider.Text = "Provider"
        '
        'mnuSeparator36
        '
        Me.mnuSeparator36.Index = 5
        Me.mnuSeparator36.Text = "-"
        '
        'mnuFileLockSession
        '
        Me.mnuFileLockSession.Enabled = False
        Me.mnuFileLockSession.Index = 6
        Me.mnuFileLockSession.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.mnuFileLockSession.Text = "&Lock Session"
        '
        'mnuSeparator11
        '
        Me.mnuSeparator11.Index = 7
        Me.mnuSeparator11.Text = "-"
        '
        'mnuFileTransmit
        '
        Me.mnuFileTransmit.Enabled = False
        Me.mnuFileTransmit.Index = 8
        Me.mnuFileTransmit.Text = "&Transmit"
        '
        'mnuSeparator9
        '
        Me.mnuSeparator9.Index = 9
        Me.mnuSeparator9.Text = "-"
        '
        'mnuFileSave
        '
        Me.mnuFileSave.Index = 10
        Me.mnuFileSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.mnuFileSave.Text = "&Save"
        '
        'mnuFileSaveAndClose
        '
        Me.mnuFileSaveAndClose.Index = 11
        Me.mnuFileSaveAndClose.Shortcut = System.Windows.Forms.Shortcut.CtrlL
        Me.mnuFileSaveAndClose.Text = "Save and C&lose "
        '
        'mnuFileCopy
        '
        Me.mnuFileCopy.Index = 12
        Me.mnuFileCopy.Text = "Copy"
        '
        'mnuFileDelete
        '
        Me.mnuFileDelete.Index = 13
        Me.mnuFileDelete.Shortcut = System.Windows.Forms.Shortcut.CtrlD
        Me.mnuFileDelete.Text = "&Delete"
        '
        'mnuSeparator12
        '
        Me.mnuSeparator12.Index = 14
        Me.mnuSeparator12.Text = "-"
        '
        'mnuFileEMail
        '
        Me.mnuFileEMail.Index = 15
        Me.mnuFileEMail.Text = "&E-mail"
        '
        'mnuFileFax
        '
        Me.mnuFileFax.Index = 16
        Me.mnuFileFax.Text = "&Fax"
        '
        'mnuSeparator25
        '
        Me.mnuSeparator25.Index = 17
        Me.mnuSeparator25.Text = "-"
        '
        'mnuFilePrint
        '
        Me.mnuFilePrint.Index = 18
        Me.mnuFilePrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.mnuFilePrint.Text = "&Print"
        '
        'mnuFilePrintPreview
        '
        Me.mnuFilePrintPreview.Index = 19
        Me.mnuFilePrintPreview.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftP
        Me.mnuFilePrintPreview.Text = "Print Preview"
        '
        'mnuSeparator13
        '
        Me.mnuSeparator13.Index = 20
        Me.mnuSeparator13.Text = "-"
        '
        'mnuFilePrinterSetup
        '
        Me.mnuFilePrinterSetup.Index = 21
        Me.mnuFilePrinterSetup.Text = "Printer Setup"
        '
        'mnuSeparator14
        '
        Me.mnuSeparator14.Index = 22
        Me.mnuSeparator14.Text = "-"
        '
        'mnuFileReorganize
        '
        Me.mnuFileReorganize.Enabled = False
        Me.mnuFileReorganize.Index = 23
        Me.mnuFileReorganize.Text = "Reorganize"
        '
        'mnuFileBackup
        '
        Me.mnuFileBackup.Enabled = False
        Me.mnuFileBackup.Index = 24
        Me.mnuFileBackup.Text = "Backup"
        '
        'mnuSeparator34
        '
        Me.mnuSeparator34.Index = 25
        Me.mnuSeparator34.Text = "-"
        '
        'mnuFileAudit
        '
        Me.mnuFileAudit.Enabled = False
        Me.mnuFileAudit.Index = 26
        Me.mnuFileAudit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileAuditAccess, Me.mnuFileAuditEdit, Me.mnuSeparator39, Me.mnuFileAuditPastEmr})
        Me.mnuFileAudit.Text = "Audit"
        '
        'mnuFileAuditAccess
        '
        Me.mnuFileAuditAccess.Index = 0
        Me.mnuFileAuditAccess.Text = "Access"
        '
        'mnuFileAuditEdit
        '
        Me.mnuFileAuditEdit.Index = 1
        Me.mnuFileAuditEdit.Text = "Edit"
        '
        'mnuSeparator39
        '
        Me.mnuSeparator39.Index = 2
        Me.mnuSeparator39.Text = "-"
        '
        'mnuFileAuditPastEmr
        '
        Me.mnuFileAuditPastEmr.Enabled = False
        Me.mnuFileAuditPastEmr.Index = 3
        Me.mnuFileAuditPastEmr.Text = "Past EMR"
        '
        'mnuSeparator33
        '
        Me.mnuSeparator33.Index = 27
        Me.mnuSeparator33.Text = "-"
        '
        'mnuFileDataPort
        '
        Me.mnuFileDataPort.Enabled = False
        Me.mnuFileDataPort.Index = 28
        Me.mnuFileDataPort.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileDataPortExport, Me.mnuFileDataPortImport})
        Me.mnuFileDataPort.Text = "Data Port"
        '
        'mnuFileDataPortExport
        '
        Me.mnuFileDataPortExport.Index = 0
        Me.mnuFileDataPortExport.Text = "Export"
        '
        'mnuFileDataPortImport
        '
        Me.mnuFileDataPortImport.Enabled = False
        Me.mnuFileDataPortImport.Index = 1
        Me.mnuFileDataPortImport.Text = "Import"
        '
        'mnuFileExport
        '
        Me.mnuFileExport.Index = 29
        Me.mnuFileExport.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileExportPdf, Me.mnuFileExportRtf, Me.mnuFileExportText, Me.mnuFileExportXls, Me.mnuSeparator24, Me.mnuFileExportXml})
        Me.mnuFileExport.Text = "Export"
        '
        'mnuFileExportPdf
        '
        Me.mnuFileExportPdf.Index = 0
        Me.mnuFileExportPdf.Text = "PDF"
        '
        'mnuFileExportRtf
        '
        Me.mnuFileExportRtf.Index = 1
        Me.mnuFileExportRtf.Text = "RTF"
        '
        'mnuFileExportText
        '
        Me.mnuFileExportText.Index = 2
        Me.mnuFileExportText.Text = "Text"
        '
        'mnuFileExportXls
        '
        Me.mnuFileExportXls.Index = 3
        Me.mnuFileExportXls.Text = "XLS"
        '
        'mnuSeparator24
        '
        Me.mnuSeparator24.Index = 4
        Me.mnuSeparator24.Text = "-"
        '
        'mnuFileExportXml
        '
        Me.mnuFileExportXml.Index = 5
        Me.mnuFileExportXml.Text = "XML"
        '
        'mnuSeparator38
        '
        Me.mnuSeparator38.Index = 30
        Me.mnuSeparator38.Text = "-"
        '
        'mnuFileChangePassword
        '
        Me.mnuFileChangePassword.Enabled = False
        Me.mnuFileChangePassword.Index = 31
        Me.mnuFileChangePassword.Text = "Change Password"
        '
        'mnuSeparator1
        '
        Me.mnuSeparator1.Index = 32
        Me.mnuSeparator1.Text = "-"
        '
        'mnuFileUpdate
        '
        Me.mnuFileUpdate.Index = 33
        Me.mnuFileUpdate.Text = "Update"
        '
        'mnuSeparator37
        '
        Me.mnuSeparator37.Index = 34
        Me.mnuSeparator37.Text = "-"
        '
        'mnuFileClose
        '
        Me.mnuFileClose.Index = 35
        Me.mnuFileClose.Shortcut = System.Windows.Forms.Shortcut.CtrlF4
        Me.mnuFileClose.Text = "&Close"
        '
        'mnuSeparator2
        '
        Me.mnuSeparator2.Index = 36
        Me.mnuSeparator2.Text = "-"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 37
        Me.mnuFileExit.Shortcut = System.Windows.Forms.Shortcut.AltF4
        Me.mnuFileExit.Text = "Exit"
        '
        'mnuEdit
        '
        Me.mnuEdit.Index = 1
        Me.mnuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEditUndo, Me.mnuSeparator29, Me.mnuEditSetDefault, Me.mnuEditFromPatientDefault, Me.mnuEditClearDefault})
        Me.mnuEdit.Text = "&Edit"
        '
        'mnuEditUndo
        '
        Me.mnuEditUndo.Index = 0
        Me.mnuEditUndo.Shortcut = System.Windows.Forms.Shortcut.CtrlZ
        Me.mnuEditUndo.Text = "&Undo"
        '
        'mnuSeparator29
        '
        Me.mnuSeparator29.Index = 1
        Me.mnuSeparator29.Text = "-"
        '
        'mnuEditSetDefault
        '
        Me.mnuEditSetDefault.Index = 2
        Me.mnuEditSetDefault.Text = "&Set Default"
        '
        'mnuEditFromPatientDefault
        '
        Me.mnuEditFromPatientDefault.Index = 3
        Me.mnuEditFromPatientDefault.Text = "Default from &Patient"
        '
        'mnuEditClearDefault
        '
        Me.mnuEditClearDefault.Index = 4
        Me.mnuEditClearDefault.Text = "&Clear Default"
        '
        'mnuView
        '
        Me.mnuView.Index = 2
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuViewRefresh, Me.mnuSeparator3, Me.mnuViewTreeView, Me.mnuViewAction, Me.mnuViewStatus, Me.mnuSeparator31, Me.mnuViewColorAllItems, Me.mnuViewColorActiveItems, Me.mnuSeparator4, Me.mnuViewReset})
        Me.mnuView.Text = "&View"
        '
        'mnuViewRefresh
        '
        Me.mnuViewRefresh.Index = 0
        Me.mnuViewRefresh.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.mnuViewRefresh.Text = "&Refresh"
        '
        'mnuSeparator3
        '
        Me.mnuSeparator3.Index = 1
        Me.mnuSeparator3.Text = "-"
        '
        'mnuViewTreeView
        '
        Me.mnuViewTreeView.Checked = True
        Me.mnuViewTreeView.Index = 2
        Me.mnuViewTreeView.Text = "&TreeView Bar"
        '
        'mnuViewAction
        '
        Me.mnuViewAction.Index = 3
        Me.mnuViewAction.Text = "Action Bar"
        '
        'mnuViewStatus
        '
        Me.mnuViewStatus.Checked = True
        Me.mnuViewStatus.Index = 4
        Me.mnuViewStatus.Text = "&Status Bar"
        '
        'mnuSeparator31
        '
        Me.mnuSeparator31.Index = 5
        Me.mnuSeparator31.Text = "-"
        '
        'mnuViewColorAllItems
        '
        Me.mnuViewColorAllItems.Checked = True
        Me.mnuViewColorAllItems.Index = 6
        Me.mnuViewColorAllItems.Text = "Color On/Off"
        '
        'mnuViewColorActiveItems
        '
        Me.mnuViewColorActiveItems.Index = 7
        Me.mnuViewColorActiveItems.Text = "Color All Views"
        '
        'mnuSeparator4
        '
        Me.mnuSeparator4.Index = 8
        Me.mnuSeparator4.Text = "-"
        '
        'mnuViewReset
        '
        Me.mnuViewReset.Index = 9
        Me.mnuViewReset.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuViewResetDefault, Me.mnuViewResetFormSize, Me.mnuViewResetGridLayout, Me.mnuViewReportPrinterOption})
        Me.mnuViewReset.Text = "Reset"
        '
        'mnuViewResetDefault
        '
        Me.mnuViewResetDefault.Index = 0
        Me.mnuViewResetDefault.Text = "Defaults"
        '
        'mnuViewResetFormSize
        '
        Me.mnuViewResetFormSize.Index = 1
        Me.mnuViewResetFormSize.Text = "Form Sizes"
        '
        'mnuViewResetGridLayout
        '
        Me.mnuViewResetGridLayout.Index = 2
        Me.mnuViewResetGridLayout.Text = "Grid Layouts"
        '
        'mnuViewReportPrinterOption
        '
        Me.mnuViewReportPrinterOption.Index = 3
        Me.mnuViewReportPrinterOption.Text = "Print Options"
        '
        'mnuWindow
        '
        Me.mnuWindow.Index = 3
        Me.mnuWindow.MdiList = True
        Me.mnuWindow.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuWindowCascade, Me.mnuWindowHorizontal, Me.mnuWindowVertical, Me.mnuWindowArrange})
        Me.mnuWindow.Text = "&Window"
        '
        'mnuWindowCascade
        '
        Me.mnuWindowCascade.Index = 0
        Me.mnuWindowCascade.Text = "&Cascade"
        '
        'mnuWindowHorizontal
        '
        Me.mnuWindowHorizontal.Index = 1
        Me.mnuWindowHorizontal.Text = "Tile &Horizontally"
        '
        'mnuWindowVertical
        '
        Me.mnuWindowVertical.Index = 2
        Me.mnuWindowVertical.ShowShortcut = False
        Me.mnuWindowVertical.Text = "Tile &Vertically"
        '
        'mnuWindowArrange
        '
        Me.mnuWindowArrange.Index = 3
        Me.mnuWindowArrange.Text = "&Arrange Icons"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 4
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpAbout})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Index = 0
        Me.mnuHelpAbout.Text = "&About Hero CMS"
        '
        'stbMain
        '
        Me.stbMain.Location = New System.Drawing.Point(0, 523)
        Me.stbMain.Name = "stbMain"
        Me.stbMain.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.pnlMessage, Me.pnlDate, Me.pnlTime})
        Me.stbMain.ShowPanels = True
        Me.stbMain.Size = New System.Drawing.Size(856, 22)
        Me.stbMain.SizingGrip = False
        Me.stbMain.TabIndex = 1
        Me.stbMain.Visible = False
        '
        'pnlMessage
        '
        Me.pnlMessage.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.pnlMessage.Name = "pnlMessage"
        Me.pnlMessage.Width = 720
        '
        'pnlDate
        '
        Me.pnlDate.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.pnlDate.Name = "pnlDate"
        Me.pnlDate.Width = 74
        '
        'pnlTime
        '
        Me.pnlTime.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.pnlTime.Name = "pnlTime"
        Me.pnlTime.Width = 62
        '
        'tlbMain
        '
        Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMain.AutoSize = False
        Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnFileNew, Me.btnFileOpen, Me.btnFileList, Me.btnSeparator0, Me.btnFileCopy, Me.btnFileDelete, Me.btnSeparator1, Me.btnFilePrint, Me.btnSeparator2, Me.btnFileClose, Me.btnSeparator3, Me.btnEditUndo, Me.btnSeparator4, Me.btnViewRefresh, Me.btnSeparator5, Me.btnTransmit, Me.btnSeparator6, Me.btnViewTreeView, Me.btnViewAction, Me.btnViewStatus, Me.btnSeparator7, Me.btnViewColorAllItems, Me.btnViewColorActiveItems, Me.btnSeparator8, Me.btnLockSession, Me.btnSeparator9, Me.btnProvider, Me.btnSeparator10})
        Me.tlbMain.ButtonSize = New System.Drawing.Size(24, 24)
        Me.tlbMain.DropDownArrows = True
        Me.tlbMain.ImageList = Me.imlToolBar
        Me.tlbMain.Location = New System.Drawing.Point(0, 0)
        Me.tlbMain.Name = "tlbMain"
        Me.tlbMain.ShowToolTips = True
        Me.tlbMain.Size = New System.Drawing.Size(856, 33)
        Me.tlbMain.TabIndex = 2
        '
        'btnFileNew
        '
        Me.btnFileNew.ImageIndex = 0
        Me.btnFileNew.Name = "btnFileNew"
        Me.btnFileNew.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.btnFileNew.ToolTipText = "New"
        '
        'btnFileOpen
        '
        Me.btnFileOpen.ImageIndex = 1
        Me.btnFileOpen.Name = "btnFileOpen"
        Me.btnFileOpen.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.btnFileOpen.ToolTipText = "Open"
        '
        'btnFileList
        '
        Me.btnFileList.ImageIndex = 2
        Me.btnFileList.Name = "btnFileList"
        Me.btnFileList.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.btnFileList.ToolTipText = "List"
        '
        'btnSeparator0
        '
        Me.btnSeparator0.Name = "btnSeparator0"
        Me.btnSeparator0.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnFileCopy
        '
        Me.btnFileCopy.ImageIndex = 3
        Me.btnFileCopy.Name = "btnFileCopy"
        Me.btnFileCopy.ToolTipText = "Copy"
        '
        'btnFileDelete
        '
        Me.btnFileDelete.ImageIndex = 4
        Me.btnFileDelete.Name = "btnFileDelete"
        Me.btnFileDelete.ToolTipText = "Delete (Ctrl+D)"
        '
        'btnSeparator1
        '
        Me.btnSeparator1.Name = "btnSeparator1"
        Me.btnSeparator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnFilePrint
        '
        Me.btnFilePrint.ImageIndex = 5
        Me.btnFilePrint.Name = "btnFilePrint"
        Me.btnFilePrint.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.btnFilePrint.ToolTipText = "Print"
        '
        'btnSeparator2
        '
        Me.btnSeparator2.Name = "btnSeparator2"
        Me.btnSeparator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnFileClose
        '
        Me.btnFileClose.ImageIndex = 6
        Me.btnFileClose.Name = "btnFileClose"
        Me.btnFileClose.ToolTipText = "Close (Ctrl+F4)"
        '
        'btnSeparator3
        '
        Me.btnSeparator3.Name = "btnSeparator3"
        Me.btnSeparator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.btnSeparator3.ToolTipText = "Undo (Ctrl+Z)"
        '
        'btnEditUndo
        '
        Me.btnEditUndo.ImageIndex = 7
        Me.btnEditUndo.Name = "btnEditUndo"
        Me.btnEditUndo.ToolTipText = "Undo (Ctrl+Z)"
        '
        'btnSeparator4
        '
        Me.btnSeparator4.Name = "btnSeparator4"
        Me.btnSeparator4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnViewRefresh
        '
        Me.btnViewRefresh.ImageIndex = 8
        Me.btnViewRefresh.Name = "btnViewRefresh"
        Me.btnViewRefresh.ToolTipText = "Refresh (F5)"
        '
        'btnSeparator5
        '
        Me.btnSeparator5.Name = "btnSeparator5"
        Me.btnSeparator5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnTransmit
        '
        Me.btnTransmit.Enabled = False
        Me.btnTransmit.ImageIndex = 9
        Me.btnTransmit.Name = "btnTransmit"
        Me.btnTransmit.ToolTipText = "Transmit"
        '
        'btnSeparator6
        '
        Me.btnSeparator6.Name = "btnSeparator6"
        Me.btnSeparator6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnViewTreeView
        '
        Me.btnViewTreeView.ImageIndex = 10
        Me.btnViewTreeView.Name = "btnViewTreeView"
        Me.btnViewTreeView.Pushed = True
        Me.btnViewTreeView.ToolTipText = "TreeView Bar"
        '
        'btnViewAction
        '
        Me.btnViewAction.ImageIndex = 11
        Me.btnViewAction.Name = "btnViewAction"
        Me.btnViewAction.ToolTipText = "Action Bar"
        '
        'btnViewStatus
        '
        Me.btnViewStatus.ImageIndex = 12
        Me.btnViewStatus.Name = "btnViewStatus"
        Me.btnViewStatus.Pushed = True
        Me.btnViewStatus.ToolTipText = "Status Bar"
        '
        'btnSeparator7
        '
        Me.btnSeparator7.Name = "btnSeparator7"
        Me.btnSeparator7.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnViewColorAllItems
        '
        Me.btnViewColorAllItems.ImageIndex = 13
        Me.btnViewColorAllItems.Name = "btnViewColorAllItems"
        Me.btnViewColorAllItems.Pushed = True
        Me.btnViewColorAllItems.ToolTipText = "Color On/Off"
        '
        'btnViewColorActiveItems
        '
        Me.btnViewColorActiveItems.ImageIndex = 14
        Me.btnViewColorActiveItems.Name = "btnViewColorActiveItems"
        Me.btnViewColorActiveItems.ToolTipText = "Color All Views"
        '
        'btnSeparator8
        '
        Me.btnSeparator8.Name = "btnSeparator8"
        Me.btnSeparator8.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnLockSession
        '
        Me.btnLockSession.Enabled = False
        Me.btnLockSession.ImageIndex = 15
        Me.btnLockSession.Name = "btnLockSession"
        Me.btnLockSession.ToolTipText = "Lock Session (F1)"
        '
        'btnSeparator9
        '
        Me.btnSeparator9.Name = "btnSeparator9"
        Me.btnSeparator9.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnProvider
        '
        Me.btnProvider.ImageIndex = 16
        Me.btnProvider.Name = "btnProvider"
        Me.btnProvider.ToolTipText = "Select Provider"
        '
        'btnSeparator10
        '
        Me.btnSeparator10.Name = "btnSeparator10"
        Me.btnSeparator10.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'imlToolBar
        '
        Me.imlToolBar.ImageStream = CType(resources.GetObject("imlToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlToolBar.TransparentColor = System.Drawing.Color.White
        Me.imlToolBar.Images.SetKeyName(0, "New.bmp")
        Me.imlToolBar.Images.SetKeyName(1, "Open.bmp")
        Me.imlToolBar.Images.SetKeyName(2, "List.bmp")
        Me.imlToolBar.Images.SetKeyName(3, "Copy.bmp")
        Me.imlToolBar.Images.SetKeyName(4, "Delete.bmp")
        Me.imlToolBar.Images.SetKeyName(5, "Print.bmp")
        Me.imlToolBar.Images.SetKeyName(6, "Close.bmp")
        Me.imlToolBar.Images.SetKeyName(7, "Undo.bmp")
        Me.imlToolBar.Images.SetKeyName(8, "Refresh.bmp")
        Me.imlToolBar.Images.SetKeyName(9, "Transmit.bmp")
        Me.imlToolBar.Images.SetKeyName(10, "TreeView.bmp")
        Me.imlToolBar.Images.SetKeyName(11, "ActionBar.bmp")
        Me.imlToolBar.Images.SetKeyName(12, "StatusBar.bmp")
        Me.imlToolBar.Images.SetKeyName(13, "ColorOnOff.bmp")
        Me.imlToolBar.Images.SetKeyName(14, "ColorAll.bmp")
        Me.imlToolBar.Images.SetKeyName(15, "Lock.bmp")
        Me.imlToolBar.Images.SetKeyName(16, "Provider.bmp")
        '
        'imlTreeView
        '
        Me.imlTreeView.ImageStream = CType(resources.GetObject("imlTreeView.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlTreeView.TransparentColor = System.Drawing.Color.Transparent
        Me.imlTreeView.Images.SetKeyName(0, "NotSelected.bmp")
        Me.imlTreeView.Images.SetKeyName(1, "Selected.bmp")
        Me.imlTreeView.Images.SetKeyName(2, "Patients.bmp")
        Me.imlTreeView.Images.SetKeyName(3, "Appointments.bmp")
        Me.imlTreeView.Images.SetKeyName(4, "Bills.bmp")
        Me.imlTreeView.Images.SetKeyName(5, "Payments.bmp")
        Me.imlTreeView.Images.SetKeyName(6, "Cds.bmp")
        Me.imlTreeView.Images.SetKeyName(7, "Lists.bmp")
        '
        'lblProvider
        '
        Me.lblProvider.Location = New System.Drawing.Point(673, 11)
        Me.lblProvider.Name = "lblProvider"
        Me.lblProvider.Size = New System.Drawing.Size(248, 13)
        Me.lblProvider.TabIndex = 9
        '
        'objTwain
        '
        Me.objTwain.Caption = ""
        Me.objTwain.CaptionHeight = 0
        Me.objTwain.CaptionLeft = 0
        Me.objTwain.CaptionTop = 0
        Me.objTwain.CaptionWidth = 0
        Me.objTwain.ClipCaption = False
        Me.objTwain.CloseOnCancel = True
        Me.objTwain.Debug = False
        Me.objTwain.EnableExtCaps = True
        Me.objTwain.EvalMode = CType(0, PegasusImaging.WinForms.TwainPro4.tagenumEvaluationMode)
        Me.objTwain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.objTwain.ForeColor = System.Drawing.Color.FromArgb(CType(CType(92, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(121, Byte), Integer))
        Me.objTwain.FTPPassword = ""
        Me.objTwain.FTPUserName = ""
        Me.objTwain.HAlign = CType(0, PegasusImaging.WinForms.TwainPro4.tagenumHAlign)
        Me.objTwain.Manufacturer = ""
        Me.objTwain.MaxImages = -1
        Me.objTwain.PICPassword = ""
        Me.objTwain.ProductFamily = ""
        Me.objTwain.ProductName = ""
        Me.objTwain.ProxyServer = ""
        Me.objTwain.SaveJPEGChromFactor = 36
        Me.objTwain.SaveJPEGLumFactor = 32
        Me.objTwain.SaveJPEGProgressive = False
        Me.objTwain.SaveJPEGSubSampling = CType(2, PegasusImaging.WinForms.TwainPro4.tagenumSubSample)
        Me.objTwain.SaveMultiPage = False
        Me.objTwain.SaveTIFFCompression = CType(0, PegasusImaging.WinForms.TwainPro4.tagenumSaveTIFFCompressionType)
        Me.objTwain.ShadowText = True
        Me.objTwain.ShowUI = True
        Me.objTwain.SN = "YOUR-TWAINPRO-SERIAL"
        Me.objTwain.TransferMode = CType(0, PegasusImaging.WinForms.TwainPro4.tagenumTransferMode)
        Me.objTwain.VAlign = CType(0, PegasusImaging.WinForms.TwainPro4.tagenumVAlign)
        Me.objTwain.VersionInfo = ""
        '
        'tlbAction
        '
        Me.tlbAction.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbAction.AutoSize = False
        Me.tlbAction.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnNewPatient, Me.btnNewAppointment, Me.btnNewBill, Me.btnNewPayment, Me.btnNewEncounter, Me.btnNewRx, Me.btnNewRequisition, Me.btnNewTask, Me.btnNewReferral, Me.btnNewAttachment, Me.btnSeparator00, Me.btnOpenPatient, Me.btnOpenAppointment, Me.btnOpenBill, Me.btnOpenPayment, Me.btnSeparator01, Me.btnOpenProvider, Me.btnSeparator02, Me.btnListPatient, Me.btnListAppointment, Me.btnListBill, Me.btnListPayment, Me.btnListEncounter, Me.btnListRx, Me.btnListLab, Me.btnSeparator03, Me.btnListRecall, Me.btnListTask, Me.btnListReferral, Me.btnListAttachment, Me.btnListFile, Me.btnSeparator04})
        Me.tlbAction.ButtonSize = New System.Drawing.Size(24, 24)
        Me.tlbAction.DropDownArrows = True
        Me.tlbAction.ImageList = Me.imlActionBar
        Me.tlbAction.Location = New System.Drawing.Point(0, 33)
        Me.tlbAction.Name = "tlbAction"
        Me.tlbAction.ShowToolTips = True
        Me.tlbAction.Size = New System.Drawing.Size(856, 33)
        Me.tlbAction.TabIndex = 11
        '
        'btnNewPatient
        '
        Me.btnNewPatient.ImageIndex = 0
        Me.btnNewPatient.Name = "btnNewPatient"
        Me.btnNewPatient.ToolTipText = "New Patient (Ctlr+T)"
        '
        'btnNewAppointment
        '
        Me.btnNewAppointment.ImageIndex = 1
        Me.btnNewAppointment.Name = "btnNewAppointment"
        Me.btnNewAppointment.ToolTipText = "New Appointment (Ctrl+A)"
        '
        'btnNewBill
        '
        Me.btnNewBill.ImageIndex = 2
        Me.btnNewBill.Name = "btnNewBill"
        Me.btnNewBill.ToolTipText = "New Bill (Ctrl+B)"
        '
        'btnNewPayment
        '
        Me.btnNewPayment.ImageIndex = 3
        Me.btnNewPayment.Name = "btnNewPayment"
        Me.btnNewPayment.ToolTipText = "New Payment (Ctrl+Y)"
        '
        'btnNewEncounter
        '
        Me.btnNewEncounter.Enabled = False
        Me.btnNewEncounter.ImageIndex = 4
        Me.btnNewEncounter.Name = "btnNewEncounter"
        Me.btnNewEncounter.ToolTipText = "New Encounter (Ctrl+E)"
        '
        'btnNewRx
        '
        Me.btnNewRx.Enabled = False
        Me.btnNewRx.ImageIndex = 5
        Me.btnNewRx.Name = "btnNewRx"
        Me.btnNewRx.ToolTipText = "New Rx (Ctrl+R)"
        '
        'btnNewRequisition
        '
        Me.btnNewRequisition.Enabled = False
        Me.btnNewRequisition.ImageIndex = 6
        Me.btnNewRequisition.Name = "btnNewRequisition"
        Me.btnNewRequisition.ToolTipText = "New Requisition (Ctrl+Q)"
        '
        'btnNewTask
        '
        Me.btnNewTask.Enabled = False
        Me.btnNewTask.ImageIndex = 7
        Me.btnNewTask.Name = "btnNewTask"
        Me.btnNewTask.ToolTipText = "New Task (Ctrl+K)"
        '
        'btnNewReferral
        '
        Me.btnNewReferral.Enabled = False
        Me.btnNewReferral.ImageIndex = 8
        Me.btnNewReferral.Name = "btnNewReferral"
        Me.btnNewReferral.ToolTipText = "New Referral (Ctrl+F)"
        '
        'btnNewAttachment
        '
        Me.btnNewAttachment.Enabled = False
        Me.btnNewAttachment.ImageIndex = 9
        Me.btnNewAttachment.Name = "btnNewAttachment"
        Me.btnNewAttachment.ToolTipText = "New Attachment (Ctrl+H)"
        '
        'btnSeparator00
        '
        Me.btnSeparator00.Name = "btnSeparator00"
        Me.btnSeparator00.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnOpenPatient
        '
        Me.btnOpenPatient.ImageIndex = 10
        Me.btnOpenPatient.Name = "btnOpenPatient"
        Me.btnOpenPatient.ToolTipText = "Open Patient (Ctrl+Shift+T)"
        '
        'btnOpenAppointment
        '
        Me.btnOpenAppointment.ImageIndex = 11
        Me.btnOpenAppointment.Name = "btnOpenAppointment"
        Me.btnOpenAppointment.ToolTipText = "Open Appointment (Ctrl+Shift+A)"
        '
        'btnOpenBill
        '
        Me.btnOpenBill.ImageIndex = 12
        Me.btnOpenBill.Name = "btnOpenBill"
        Me.btnOpenBill.ToolTipText = "Open Bill (Ctrl+Shift+B)"
        '
        'btnOpenPayment
        '
        Me.btnOpenPayment.ImageIndex = 13
        Me.btnOpenPayment.Name = "btnOpenPayment"
        Me.btnOpenPayment.ToolTipText = "Open Payment (Ctrl+Shift+Y)"
        '
        'btnSeparator01
        '
        Me.btnSeparator01.Name = "btnSeparator01"
        Me.btnSeparator01.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnOpenProvider
        '
        Me.btnOpenProvider.ImageIndex = 14
        Me.btnOpenProvider.Name = "btnOpenProvider"
        Me.btnOpenProvider.ToolTipText = "Open Provider"
        '
        'btnSeparator02
        '
        Me.btnSeparator02.Name = "btnSeparator02"
        Me.btnSeparator02.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnListPatient
        '
        Me.btnListPatient.ImageIndex = 15
        Me.btnListPatient.Name = "btnListPatient"
        Me.btnListPatient.ToolTipText = "List Patient"
        '
        'btnListAppointment
        '
        Me.btnListAppointment.ImageIndex = 16
        Me.btnListAppointment.Name = "btnListAppointment"
        Me.btnListAppointment.ToolTipText = "List Appointment"
        '
        'btnListBill
        '
        Me.btnListBill.ImageIndex = 17
        Me.btnListBill.Name = "btnListBill"
        Me.btnListBill.ToolTipText = "List Bill"
        '
        'btnListPayment
        '
        Me.btnListPayment.ImageIndex = 18
        Me.btnListPayment.Name = "btnListPayment"
        Me.btnListPayment.ToolTipText = "List Payment"
        '
        'btnListEncounter
        '
        Me.btnListEncounter.Enabled = False
        Me.btnListEncounter.ImageIndex = 19
        Me.btnListEncounter.Name = "btnListEncounter"
        Me.btnListEncounter.ToolTipText = "List Encounter"
        '
        'btnListRx
        '
        Me.btnListRx.Enabled = False
        Me.btnListRx.ImageIndex = 20
        Me.btnListRx.Name = "btnListRx"
        Me.btnListRx.ToolTipText = "List Rx"
        '
        'btnListLab
        '
        Me.btnListLab.Enabled = False
        Me.btnListLab.ImageIndex = 21
        Me.btnListLab.Name = "btnListLab"
        Me.btnListLab.ToolTipText = "List Lab"
        '
        'btnSeparator03
        '
        Me.btnSeparator03.Name = "btnSeparator03"
        Me.btnSeparator03.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnListRecall
        '
        Me.btnListRecall.Enabled = False
        Me.btnListRecall.ImageIndex = 22
        Me.btnListRecall.Name = "btnListRecall"
        Me.btnListRecall.ToolTipText = "List Recall"
        '
        'btnListTask
        '
        Me.btnListTask.Enabled = False
        Me.btnListTask.ImageIndex = 23
        Me.btnListTask.Name = "btnListTask"
        Me.btnListTask.ToolTipText = "List Task"
        '
        'btnListReferral
        '
        Me.btnListReferral.Enabled = False
        Me.btnListReferral.ImageIndex = 24
        Me.btnListReferral.Name = "btnListReferral"
        Me.btnListReferral.ToolTipText = "List Referral"
        '
        'btnListAttachment
        '
        Me.btnListAttachment.Enabled = False
        Me.btnListAttachment.ImageIndex = 25
        Me.btnListAttachment.Name = "btnListAttachment"
        Me.btnListAttachment.ToolTipText = "List Attachment"
        '
        'btnListFile
        '
        Me.btnListFile.ImageIndex = 26
        Me.btnListFile.Name = "btnListFile"
        Me.btnListFile.ToolTipText = "List File"
        '
        'btnSeparator04
        '
        Me.btnSeparator04.Name = "btnSeparator04"
        Me.btnSeparator04.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'imlActionBar
        '
        Me.imlActionBar.ImageStream = CType(resources.GetObject("imlActionBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlActionBar.TransparentColor = System.Drawing.Color.White
        Me.imlActionBar.Images.SetKeyName(0, "NewPatient.bmp")
        Me.imlActionBar.Images.SetKeyName(1, "NewAppointment.bmp")
        Me.imlActionBar.Images.SetKeyName(2, "NewBill.bmp")
        Me.imlActionBar.Images.SetKeyName(3, "NewPayment.bmp")
        Me.imlActionBar.Images.SetKeyName(4, "NewEncounter.bmp")
        Me.imlActionBar.Images.SetKeyName(5, "NewRx.bmp")
        Me.imlActionBar.Images.SetKeyName(6, "NewRequisition.bmp")
        Me.imlActionBar.Images.SetKeyName(7, "NewTask.bmp")
        Me.imlActionBar.Images.SetKeyName(8, "NewReferral.bmp")
        Me.imlActionBar.Images.SetKeyName(9, "NewAttachment.bmp")
        Me.imlActionBar.Images.SetKeyName(10, "OpenPatient.bmp")
        Me.imlActionBar.Images.SetKeyName(11, "OpenAppointment.bmp")
        Me.imlActionBar.Images.SetKeyName(12, "OpenBill.bmp")
        Me.imlActionBar.Images.SetKeyName(13, "OpenPayment.bmp")
        Me.imlActionBar.Images.SetKeyName(14, "OpenProvider.bmp")
        Me.imlActionBar.Images.SetKeyName(15, "ListPatient.bmp")
        Me.imlActionBar.Images.SetKeyName(16, "ListAppointment.bmp")
        Me.imlActionBar.Images.SetKeyName(17, "ListBill.bmp")
        Me.imlActionBar.Images.SetKeyName(18, "ListPayment.bmp")
        Me.imlActionBar.Images.SetKeyName(19, "ListEncounter.bmp")
        Me.imlActionBar.Images.SetKeyName(20, "ListRx.bmp")
        Me.imlActionBar.Images.SetKeyName(21, "ListLab.bmp")
        Me.imlActionBar.Images.SetKeyName(22, "ListRecall.bmp")
        Me.imlActionBar.Images.SetKeyName(23, "ListTask.bmp")
        Me.imlActionBar.Images.SetKeyName(24, "ListReferral.bmp")
        Me.imlActionBar.Images.SetKeyName(25, "ListAttachment.bmp")
        Me.imlActionBar.Images.SetKeyName(26, "ListFile.bmp")
        '
        'trvMain
        '
        Me.trvMain.Dock = System.Windows.Forms.DockStyle.Left
        Me.trvMain.HideSelection = False
        Me.trvMain.ImageIndex = 0
        Me.trvMain.ImageList = Me.imlTreeView
        Me.trvMain.Location = New System.Drawing.Point(0, 66)
        Me.trvMain.Name = "trvMain"
        Me.trvMain.SelectedImageIndex = 1
        Me.trvMain.Size = New System.Drawing.Size(130, 457)
        Me.trvMain.TabIndex = 12
        Me.trvMain.Visible = False
        '
        'splVertical
        '
        Me.splVertical.Location = New System.Drawing.Point(130, 66)
        Me.splVertical.MinExtra = 100
        Me.splVertical.MinSize = 50
        Me.splVertical.Name = "splVertical"
        Me.splVertical.Size = New System.Drawing.Size(3, 457)
        Me.splVertical.TabIndex = 14
        Me.splVertical.TabStop = False
        '
        'objStatusTimer
        '
        Me.objStatusTimer.Interval = 5000
        '
        'objReplicateTimer
        '
        Me.objReplicateTimer.Interval = 1
        '
        'objAutoLockSessionTimer
        '
        Me.objAutoLockSessionTimer.Interval = 30000
        '
        'objLicenceTimer
        '
        Me.objLicenceTimer.Interval = 1
        '
        'btnNewSeparator02
        '
        Me.btnNewSeparator02.Name = "btnNewSeparator02"
        Me.btnNewSeparator02.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'txtCardReader
        '
        Me.txtCardReader.Enabled = False
        Me.txtCardReader.Location = New System.Drawing.Point(783, 6)
        Me.txtCardReader.Name = "txtCardReader"
        Me.txtCardReader.Size = New System.Drawing.Size(20, 20)
        Me.txtCardReader.TabIndex = 16
        Me.txtCardReader.Visible = False
        '
        'HeroApplication
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(856, 545)
        Me.Controls.Add(Me.txtCardReader)
        Me.Controls.Add(Me.splVertical)
        Me.Controls.Add(Me.trvMain)
        Me.Controls.Add(Me.tlbAction)
        Me.Controls.Add(Me.lblProvider)
        Me.Controls.Add(Me.tlbMain)
        Me.Controls.Add(Me.stbMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Menu = Me.mnuMain
        Me.Name = "HeroApplication"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.pnlMessage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
