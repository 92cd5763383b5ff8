' Handles the main form's File menu. Most items either show a modal search dialog and, on OK, pass
' that dialog's IData.DataSet to LoadForm with a new record form, or act on the active MDI child
' through its IRecord or IAudit interface. The Transmit item resets the replication fields and
' calls ProxyReplicateCallBack once. The Past EMR item rebuilds a patient's risks and alerts from
' audit records up to a chosen time and hands the merged CdsDataSet to the Patient form. The audit
' export writes to a file on a background thread.
Imports HeroClass
Imports HeroControl
Imports HeroClass._Interface
Imports HeroClass.AuditDataSet

Imports System.Xml
Imports System.Data.SqlClient
Imports System.Threading
Imports System.IO
Imports ActiveReports.Serialization

Partial Public Class HeroApplication
    Inherits System.Windows.Forms.Form

#Region "Global Variables"
    '===================================Replicate

    '===================================Provider
#End Region

#Region "Controls Global"
#End Region

#Region "ListBox"
    ''' <summary>
    ''' The list items all open their form with no data set, so LoadForm gets Nothing in place of a
    ''' record.
    ''' </summary>
    Private Sub mnuFileListRecall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileListRecall.Click
        LoadForm(New Recalls, Nothing)
    End Sub

    Private Sub mnuFileListTask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileListTask.Click
        LoadForm(New Tasks, Nothing)
    End Sub

    Private Sub mnuFileListReferral_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileListReferral.Click
        LoadForm(New Referrals, Nothing)
    End Sub

    Private Sub mnuFileListAttachment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileListAttachment.Click
        LoadForm(New Attachments, Nothing)
    End Sub

    Private Sub mnuFileListFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileListFile.Click
        LoadForm(New Files, Nothing)
    End Sub

#End Region

#Region "SetupFile"

    Private Sub mnuFileOpenSetupConfiguration_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpenSetupConfiguration.Click
        LoadForm(New Configuration, Nothing)
    End Sub

    ''' <summary>
    ''' Only the provider flag is set here. OpenProvider also sets Referred and Wild before showing
    ''' the same dialog.
    ''' </summary>
    Private Sub mnuFileOpenSetupProvider_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpenSetupProvider.Click
        Dim objFindProvider As New FindProvider

        objFindProvider.ProviderOnly = True
        ' LoadForm runs only on OK. The search dialog is disposed on both outcomes, after its
        ' DataSet has been handed over.
        If objFindProvider.ShowDialog(Me) = DialogResult.OK Then
            LoadForm(New Provider, CType(objFindProvider, IData).DataSet)
        End If
        objFindProvider.Dispose()
    End Sub

    ''' <summary>
    ''' Has the event-handler signature but no Handles clause. Apart from the Referred and Wild
    ''' flags, it matches the Provider setup item.
    ''' </summary>
    Private Sub OpenProvider(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim objFindProvider As New FindProvider

        objFindProvider.ProviderOnly = True
        objFindProvider.Referred = True
        objFindProvider.Wild = True
        If objFindProvider.ShowDialog(Me) = DialogResult.OK Then
            LoadForm(New Provider, CType(objFindProvider, IData).DataSet)
        End If
        objFindProvider.Dispose()
    End Sub

    ''' <summary>
    ''' Follows the same search, load and dispose order as the provider item, with no extra search
    ''' flags.
    ''' </summary>
    Private Sub mnuFileOpenSetupInsurer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpenSetupInsurer.Click
        Dim frmF As New FindInsurer

        If frmF.ShowDialog(Me) = DialogResult.OK Then
            LoadForm(New Insurer, CType(frmF, IData).DataSet)
        End If
        frmF.Dispose()
    End Sub

    Private Sub mnuFileOpenSetupTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpenSetupTemplate.Click
        Dim frmF As New FindTemplate

        frmF.Wild = True
        If frmF.ShowDialog(Me) = DialogResult.OK Then
            LoadForm(New Template, CType(frmF, IData).DataSet)
        End If
        frmF.Dispose()
    End Sub

    ''' <summary>
    ''' A colour lookup is marked with IsColor and Wild and carries the Color data set, then goes to
    ''' OpenCode with the other code tables.
    ''' </summary>
    Private Sub mnuFileOpenSetupColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpenSetupColor.Click
        Dim objLookUpInfo As New LookUpInfo

        objLookUpInfo.Name = "Color"
        objLookUpInfo.IsColor = True
        objLookUpInfo.Wild = True
        objLookUpInfo.DataSet = DataSetCode.Color
        objLookUpInfo.CodeTable = "COLOR"
        OpenCode(objLookUpInfo)
    End Sub

    Private Sub mnuFileOpenSetupReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpenSetupReport.Click
        Dim frmF As New FindReport

        frmF.Wild = True
        If frmF.ShowDialog(Me) = DialogResult.OK Then
            ' The wait cursor covers only LoadForm of the Designer. It is switched back off after
            ' LoadForm returns.
            WaitCursor(True)
            LoadForm(New Designer, CType(frmF, IData).DataSet)
            WaitCursor(False)
        End If
        frmF.Dispose()
    End Sub

    ''' <summary>
    ''' Unlike Procedure and Color, no DataSet is assigned here, so OpenCode receives the LookUpInfo
    ''' with only its Name and CodeTable set.
    ''' </summary>
    Private Sub mnuFileOpenSetupCodeDiagnosis_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpenSetupCodeDiagnosis.Click
        Dim objLookUpInfo As New LookUpInfo

        objLookUpInfo.Name = "Diagnosis"
        objLookUpInfo.CodeTable = "ONMOHICD09"
        OpenCode(objLookUpInfo)
    End Sub

    Private Sub mnuFileOpenSetupCodeProcedure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpenSetupCodeProcedure.Click
        Dim objLookUpInfo As New LookUpInfo

        objLookUpInfo.Name = "Procedure"
        objLookUpInfo.CodeTable = "ONMOHMRI"
        objLookUpInfo.DataSet = DataSetCode.Procedure
        OpenCode(objLookUpInfo)
    End Sub

    Private Sub mnuFileOpenSetupCodeDrug_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpenSetupCodeDrug.Click
        Dim frmF As New FindDrug

        If frmF.ShowDialog(Me) = DialogResult.OK Then
            LoadForm(New Drug, CType(frmF, IData).DataSet)
        End If
        frmF.Dispose()
    End Sub

    ''' <summary>
    ''' LockSession is called only when the user answers Yes. Any other answer leaves the session as
    ''' it is.
    ''' </summary>
    Private Sub mnuFileLockSession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileLockSession.Click
        If MsgBoxResult.Yes = MsgBox("LOCK SESSION:  Are you really sure you want to lock the session?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.Question, Me.Text) Then
            LockSession()
        End If
    End Sub

    ''' <summary>
    ''' Seeds the search dialog with the current mobjProviderDataSet, so it opens on the last
    ''' choice. On OK the returned set replaces the field, even when it is Nothing.
    ''' </summary>
    Private Sub mnuFileProvider_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileProvider.Click
        Dim frmF As New FindProvider
        Dim strProvider As String
        Dim strName As String

        frmF.Referred = True
        frmF.Wild = True
        CType(frmF, IData).DataSet = mobjProviderDataSet
        If frmF.ShowDialog(Me) = DialogResult.OK Then
            mobjProviderDataSet = CType(frmF, IData).DataSet
            If Not mobjProviderDataSet Is Nothing Then
                ' Each name row overwrites strProvider, so only the last name is kept. The other
                ' three loops append to that text.
                For Each objName As ProviderDataSet.Name In mobjProviderDataSet.Names
                    strProvider = objName.LastName & ", " & objName.FirstName
                Next
                For Each objRoleID As ProviderDataSet.RoleID In mobjProviderDataSet.RoleIDs
                    strProvider = strProvider & " - " & objRoleID.Identifier & "." & objRoleID.SubIdentifier
                Next
                For Each objRoleType As ProviderDataSet.RoleType In mobjProviderDataSet.RoleTypes
                    strProvider = strProvider & " - " & objRoleType.Code
                Next
                ' Worked example: one name L/F, one role ID I.S, one role type R and one
                ' speciality S gives "L, F - I.S - R, S".
                For Each objSpeciality As ProviderDataSet.Speciality In mobjProviderDataSet.Specialities
                    strProvider = strProvider & ", " & objSpeciality.Code
                Next
            End If
            ' When the returned set is Nothing, strProvider is never assigned before it reaches
            ' the label.
            lblProvider.Text = strProvider
        End If
        frmF.Dispose()
    End Sub

#End Region

#Region "File"
    ''' <summary>
    ''' Acts as a toggle keyed on btnTransmit.Pushed. When the button is pushed, it asks to stop.
    ''' Otherwise it asks about invoices and then asks to start.
    ''' </summary>
    Private Sub mnuFileTransmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileTransmit.Click
        If btnTransmit.Pushed Then
            If MsgBoxResult.Yes = MsgBox("Stop sending and receiving data?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Transmit") Then
                ' Stopping only clears the button and menu check. No replication field is reset on
                ' this path.
                btnTransmit.Pushed = False
                mnuFileTransmit.Checked = False
            End If
        Else
            ' Reset before the question, so an earlier answer never carries over to a new start.
            mblnReplicateInvoice = False
            ' In VB, And binds tighter than Or, so this tests whether RoleNos shares any bit with
            ' Office, Assistant or Carrier. Other roles are not asked about bills.
            If Proxy.RoleNos And ProviderDataSet.RoleNoType.Office _
                Or Proxy.RoleNos And ProviderDataSet.RoleNoType.Assistant _
                Or Proxy.RoleNos And ProviderDataSet.RoleNoType.Carrier Then
                If MsgBoxResult.Yes = MsgBox("Do you want to send Bills in this replication?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Transmit") Then
                    mblnReplicateInvoice = True
                End If
            End If
            If MsgBoxResult.Yes = MsgBox("Start sending and receiving data to be replicated?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Transmit") Then
                ' All of the replication state is set before ProxyReplicateCallBack runs. The
                ' send, receive and retry counters start at zero, the process ID is empty, and the
                ' to-do count is 10.
                btnTransmit.Pushed = True
                mnuFileTransmit.Checked = True
                mstrProcessID = ""
                mblnReplicateActive = True
                mblnReplicateSynchronize = True
                mintReplicateCntSend = 0
                mintReplicateCntReceive = 0
                mintReplicateCntRetry = 0
                mintReplicateCntToDo = 10
                ' Called directly with Nothing as its argument, once the fields above are in
                ' place.
                ProxyReplicateCallBack(Nothing)
            End If
        End If
    End Sub

    Private Sub mnuFileSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileSave.Click
        Save()
    End Sub

    Private Sub mnuFileSaveAndClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileSaveAndClose.Click
        SaveAndClose()
    End Sub

    ''' <summary>
    ''' Only children that implement IRecord are handled. With any other active child, or none, the
    ''' item does nothing.
    ''' </summary>
    Private Sub mnuFileCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileCopy.Click
        Dim frmR As IRecord

        If TypeOf ActiveMdiChild Is IRecord Then
            frmR = ActiveMdiChild
            If frmR.OkCOpy Then
                ' Copy runs only when OkCOpy is True and ClosingForm returns False for the active
                ' child.
                If Not ClosingForm(ActiveMdiChild) Then
                    frmR.Copy()
                End If
            Else
                MsgBox("Can not copy the record.", MsgBoxStyle.Exclamation, ActiveMdiChild.Text)
            End If
        End If
    End Sub

    Private Sub mnuFileDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileDelete.Click
        Dim frmR As IRecord

        If TypeOf ActiveMdiChild Is IRecord Then
            frmR = ActiveMdiChild
            ' Compare runs first, so OkDelete is read after whatever state Compare sets on the
            ' record.
            frmR.Compare()
            If frmR.OkDelete Then
                If MsgBoxResult.Ok = MsgBox("Are you sure you want to delete record?", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel, ActiveMdiChild.Text) Then
                    ' Pending window messages are processed so the form repaints once the confirm
                    ' box closes, before the wait cursor is shown.
                    Application.DoEvents()
                    WaitCursor(True)
                    ' The child form is closed only when Delete returns True. In both cases the
                    ' wait cursor is turned off afterwards.
                    If frmR.Delete() Then
                        ActiveMdiChild.Close()
                    End If
                    WaitCursor(False)
                End If
            Else
                MsgBox("No deleting this record.", MsgBoxStyle.Exclamation, ActiveMdiChild.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The four output items differ only in the integer passed to PrintSub, which hands it
    ''' unchanged to the record's Print method.
    ''' </summary>
    Private Sub mnuFileEMail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileEMail.Click
        PrintSub(0)
    End Sub

    Private Sub mnuFileFax_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileFax.Click
        PrintSub(9)
    End Sub

    Private Sub mnuFilePrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFilePrint.Click
        PrintSub(2)
    End Sub

    Private Sub mnuFilePrintPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFilePrintPreview.Click
        PrintSub(3)
    End Sub

    ''' <summary>
    ''' A False from Print and an active form without IRecord show the same message. The If operator
    ''' falls back to the main form's caption when no child is open.
    ''' </summary>
    Private Sub PrintSub(ByVal intPrintType As Integer)
        If TypeOf ActiveMdiChild Is IRecord Then
            If Not CType(ActiveMdiChild, IRecord).Print(intPrintType) Then
                MsgBox("No running reports for this document.", MsgBoxStyle.Exclamation, ActiveMdiChild.Text)
            End If
        Else
            MsgBox("No running reports for this document.", MsgBoxStyle.Exclamation, If(ActiveMdiChild, Me).Text)
        End If
    End Sub

    Private Sub mnuFilePrinterSetup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFilePrinterSetup.Click
        Dim blnEmail As Boolean

        ' The loop runs at most twice. If showing the dialog throws while a printer name is
        ' stored, the name is cleared and the dialog opens again. A second failure finds an empty
        ' name and ends the loop.
        Do
            blnEmail = False
            Using frmPrint As New PrintDialog
                Try
                    frmPrint.PrinterSettings = New System.Drawing.Printing.PrinterSettings
                    ' The stored printer name and copy count are read back from the registry to
                    ' preselect the dialog. They are written back only when the user confirms.
                    frmPrint.PrinterSettings.PrinterName = RegistryKey(Me).GetValue("PrinterName")
                    frmPrint.PrinterSettings.Copies = RegistryKey(Me).GetValue("PrintCopies")
                    If DialogResult.OK = frmPrint.ShowDialog() Then
                        RegistryKey(Me).SetValue("PrinterName", frmPrint.PrinterSettings.PrinterName)
                        RegistryKey(Me).SetValue("PrintCopies", frmPrint.PrinterSettings.Copies)
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
                    ' Len of the stored name works as a Boolean here: any non-zero length clears
                    ' the name and sets the retry flag.
                    If Len(CStr(RegistryKey(Me).GetValue("PrinterName"))) Then
                        RegistryKey(Me).SetValue("PrinterName", "")
                        blnEmail = True
                    End If
                End Try
            End Using
        Loop While blnEmail
    End Sub
#End Region

#Region "Audit"
    ''' <summary>
    ''' Access and Edit audits share AuditSub. The flag selects both the LoadInfo mode and the word
    ''' joined into the audit name.
    ''' </summary>
    Private Sub mnuFileAuditAccess_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileAuditAccess.Click
        AuditSub(False)
    End Sub

    Private Sub mnuFileAuditEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileAuditEdit.Click
        AuditSub(True)
    End Sub

    Private Sub mnuFileAuditPastEmr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileAuditPastEmr.Click
        Dim strIdentifier As String
        Dim strTag As String
        Dim strModule As String

        ' Only a Patient child can rebuild past EMR data. Its LoadInfo is asked for edit-audit
        ' information.
        If TypeOf ActiveMdiChild Is Patient Then
            Dim frmP As Patient = ActiveMdiChild
            Dim blnNew As Boolean = True
            ' This call passes strModule fourth and strTag fifth. After a dialog OK, strModule is
            ' replaced by "Demographic" before it is used.
            If CType(ActiveMdiChild, IAudit).LoadInfo(True, blnNew, strIdentifier, strModule, strTag) Then
                Dim frmP2 As New PastEmr
                Dim dtmE As Date
                ' The chosen DateTime is the cut-off. Only audits at or before it are replayed
                ' onto the current patient data.
                If DialogResult.OK = frmP2.ShowDialog Then
                    dtmE = frmP2.DateTime
                    strModule = "Demographic"
                    ' Reads the patient's present record as a CdsDataSet. It is the base that the
                    ' audited risks and alerts are merged into.
                    Dim objCdsDataSet As CdsDataSet = ReadExecute( _
                                                           False, WorkerMsgType.ReadPatient, _
                                                           CType(ActiveMdiChild, IDatas).DataSet, _
                                                           ModuleType.Patient, WorkerType.GetPatientInfo, _
                                                           mstrCaption, "")
                    Dim objRowPatient As CdsDataSet.Patient
                    Dim objRelationRisk As DataRelation
                    Dim objRelation As DataRelation
                    With objCdsDataSet
                        ' Assumes at least one patient row. The first child relation of Risks and
                        ' of Alerts leads to the type rows used for matching below.
                        objRowPatient = .Patients(0)
                        objRelationRisk = .Risks.ChildRelations(0)
                        objRelation = .Alerts.ChildRelations(0)
                    End With

                    'Data from audit database
                    Dim objDataSet As New AuditDataSet
                    Dim objWorker As AuditDataSet
                    Dim objRowAudit As Audit
                    Dim objRowCriteria As Criteria
                    ' Constraints are turned off so the query's Audit and Criteria rows can be
                    ' added with only the columns the search needs filled in.
                    With objDataSet
                        .EnforceConstraints = False
                        objRowAudit = .Audits.NewAudit
                        .Audits.AddAudit(objRowAudit)
                        ' The audit is selected by the form's Name followed by "Edit", plus the
                        ' record identifier and the "Demographic" tag.
                        objRowAudit.ModifyRead = frmP.Name & "Edit"
                        objRowCriteria = .Criterias.NewCriteria
                        objRowCriteria.SetParentRow(objRowAudit)
                        .Criterias.AddCriteria(objRowCriteria)
                        objRowCriteria.Identifier = strIdentifier
                        objRowCriteria.Tag = strModule
                    End With
                    objWorker = ReadExecute( _
                                    True, WorkerMsgType.Read, objDataSet, _
                                    WorkerModuleType.Audit, WorkerType.Selects, _
                                    mstrCaption, "")
                    Dim objProcess As New DataProcess
                    ' Audits are replayed in the order the worker returns them. A later audit of
                    ' the same risk or alert overwrites the fields an earlier one set.
                    For Each objRowAudit In objWorker.Audits
                        If objRowAudit.DateTime <= dtmE Then
                            Dim objCdsDataSetWk As New CdsDataSet
                            With objCdsDataSetWk
                                .EnforceConstraints = False
                                ' The relation indexes 0, 1 and 2 pick the type, user and domain
                                ' children of Risks and of Alerts in the freshly loaded working
                                ' set.
                                Dim objRiskRelation As DataRelation = .Risks.ChildRelations(0)
                                Dim objRiskUserRelation As DataRelation = .Risks.ChildRelations(1)
                                Dim objRiskDomainRelation As DataRelation = .Risks.ChildRelations(2)
                                Dim objAlertRelation As DataRelation = .Alerts.ChildRelations(0)
                                Dim objAlertUserRelation As DataRelation = .Alerts.ChildRelations(1)
                                Dim objAlertDomainRelation As DataRelation = .Alerts.ChildRelations(2)
                                Dim objRow As CdsDataSet.Risk
                                Dim strRiskType As String
                                Dim strRiskDescription As String
                                Dim objRowRisk As CdsDataSet.Risk
                                Dim objRowRiskType As CdsDataSet.RiskType
                                Dim objRowRiskUser As CdsDataSet.RiskUser
                                Dim objRowRiskDomain As CdsDataSet.RiskDomain
                                Dim blnFind As Boolean
                                Dim objRowAlertWk As CdsDataSet.Alert
                                Dim objRowAlert As CdsDataSet.Alert
                                Dim objRowAlertType As CdsDataSet.AlertType
                                Dim objRowAlertUser As CdsDataSet.AlertUser
                                Dim objRowAlertDomain As CdsDataSet.AlertDomain
                                Dim strAlertType As String
                                Dim strAlertDescription As String

                                ' Each audit's Message holds the XML of a CdsDataSet. It is loaded
                                ' into a new working set and passed through UnClean with True
                                ' before its rows are read.
                                Dim objReader As New XmlTextReader(objRowAudit.Message, XmlNodeType.Document, Nothing)
                                .ReadXml(objReader)
                                objProcess.UnClean(objCdsDataSetWk, True)

                                For Each objRow In objCdsDataSetWk.Risks
                                    ' When a risk has several type rows, the last one supplies the
                                    ' code and description used for matching.
                                    For Each objRowRiskTypeWk As CdsDataSet.RiskType In objRow.GetChildRows(objRiskRelation)
                                        strRiskType = objRowRiskTypeWk.Code
                                        strRiskDescription = objRowRiskTypeWk.Description
                                    Next
                                    blnFind = False
                                    ' A risk matches when its BegDate equals the audited one and
                                    ' its type code equals the audited code. The search stops at
                                    ' the first match.
                                    For Each objRowRisk In objCdsDataSet.Risks
                                        If objRowRisk.BegDate = objRow.BegDate Then
                                            For Each objRowRiskType In objRowRisk.GetChildRows(objRelationRisk)
                                                ' Only the comparison with the last type row of each
                                                ' candidate risk decides the match. Example: audited
                                                ' type X on the same BegDate matches a risk typed X;
                                                ' type Y adds a new risk.
                                                blnFind = (objRowRiskType.Code = strRiskType)
                                            Next
                                        End If
                                        If blnFind Then Exit For
                                    Next
                                    If Not blnFind Then
                                        ' An unmatched audited risk becomes a new risk under the
                                        ' patient. It gets a type row with the audited code and
                                        ' "RISK" as code table, plus empty user and domain rows
                                        ' that the loops below fill in.
                                        objRowRisk = objCdsDataSet.Risks.NewRisk
                                        objRowRisk.SetParentRow(objRowPatient)
                                        objCdsDataSet.Risks.AddRisk(objRowRisk)
                                        objRowRiskType = objCdsDataSet.RiskTypes.NewRiskType
                                        objRowRiskType.SetParentRow(objRowRisk)
                                        objCdsDataSet.RiskTypes.AddRiskType(objRowRiskType)
                                        objRowRiskType.Code = strRiskType
                                        objRowRiskType.Description = strRiskDescription
                                        objRowRiskType.CodeTable = "RISK"
                                        objRowRiskUser = objCdsDataSet.RiskUsers.NewRiskUser
                                        objRowRiskUser.SetParentRow(objRowRisk)
                                        objCdsDataSet.RiskUsers.AddRiskUser(objRowRiskUser)
                                        objRowRiskDomain = objCdsDataSet.RiskDomains.NewRiskDomain
                                        objRowRiskDomain.SetParentRow(objRowRisk)
                                        objCdsDataSet.RiskDomains.AddRiskDomain(objRowRiskDomain)
                                    Else
                                        ' A matched risk takes the audited user and domain into its own rows.
                                        ' A risk imported by Data Port has none, nor have its audits.
                                        objRowRiskUser = If(objRowRisk.GetRiskUsers().Length, objRowRisk.GetRiskUsers()(0), Nothing)
                                        objRowRiskDomain = If(objRowRisk.GetRiskDomains().Length, objRowRisk.GetRiskDomains()(0), Nothing)
                                    End If
                                    ' EditDate is set to the audit's time, not to any date stored
                                    ' in the audited XML.
                                    objRowRisk.EditDate = objRowAudit.DateTime
                                    objRowRisk.BegDate = objRow.BegDate
                                    objRowRisk.EndDate = objRow.EndDate
                                    objRowRisk.Quantity = objRow.Quantity
                                    objRowRisk.Confidential = objRow.Confidential
                                    objRowRisk.Notes = objRow.Notes
                                    objRowRisk.Deleted = objRow.Deleted
                                    For Each objRowRiskUserWk As CdsDataSet.RiskUser In objRow.GetChildRows(objRiskUserRelation)
                                        ' With several audited user or domain rows, the last one's
                                        ' code and code table are kept.
                                        objRowRiskUser.Code = objRowRiskUserWk.Code
                                        objRowRiskUser.CodeTable = objRowRiskUserWk.CodeTable
                                    Next
                                    For Each objRowRiskDomainWk As CdsDataSet.RiskDomain In objRow.GetChildRows(objRiskDomainRelation)
                                        objRowRiskDomain.Code = objRowRiskDomainWk.Code
                                        objRowRiskDomain.CodeTable = objRowRiskDomainWk.CodeTable
                                    Next
                                Next

                                ' Alerts go through the same matching and merge as risks. The key
                                ' is BegDate plus alert type code, and new type rows get "ALERT"
                                ' as code table.
                                For Each objRowAlertWk In objCdsDataSetWk.Alerts
                                    For Each objRowAlertTypeWk As CdsDataSet.AlertType In objRowAlertWk.GetChildRows(objAlertRelation)
                                        strAlertType = objRowAlertTypeWk.Code
                                        strAlertDescription = objRowAlertTypeWk.Description
                                    Next
                                    blnFind = False
                                    For Each objRowAlert In objCdsDataSet.Alerts
                                        If objRowAlert.BegDate = objRowAlertWk.BegDate Then
                                            For Each objRowAlertType In objRowAlert.GetChildRows(objRelation)
                                                blnFind = (objRowAlertType.Code = strAlertType)
                                            Next
                                        End If
                                        If blnFind Then Exit For
                                    Next
                                    If Not blnFind Then
                                        objRowAlert = objCdsDataSet.Alerts.NewAlert
                                        objRowAlert.SetParentRow(objRowPatient)
                                        objCdsDataSet.Alerts.AddAlert(objRowAlert)
                                        objRowAlertType = objCdsDataSet.AlertTypes.NewAlertType
                                        objRowAlertType.SetParentRow(objRowAlert)
                                        objCdsDataSet.AlertTypes.AddAlertType(objRowAlertType)
                                        objRowAlertType.Code = strAlertType
                                        objRowAlertType.Description = strAlertDescription
                                        objRowAlertType.CodeTable = "ALERT"
                                        objRowAlertUser = objCdsDataSet.AlertUsers.NewAlertUser
                                        objRowAlertUser.SetParentRow(objRowAlert)
                                        objCdsDataSet.AlertUsers.AddAlertUser(objRowAlertUser)
                                        objRowAlertDomain = objCdsDataSet.AlertDomains.NewAlertDomain
                                        objRowAlertDomain.SetParentRow(objRowAlert)
                                        objCdsDataSet.AlertDomains.AddAlertDomain(objRowAlertDomain)
                                    Else
                                        ' An alert imported by Data Port has no user or domain, nor have its audits.
                                        objRowAlertUser = If(objRowAlert.GetAlertUsers().Length, objRowAlert.GetAlertUsers()(0), Nothing)
                                        objRowAlertDomain = If(objRowAlert.GetAlertDomains().Length, objRowAlert.GetAlertDomains()(0), Nothing)
                                    End If
                                    ' EditDate takes the audit time, as for risks. Alerts copy no
                                    ' Quantity field.
                                    objRowAlert.EditDate = objRowAudit.DateTime
                                    objRowAlert.BegDate = objRowAlertWk.BegDate
                                    objRowAlert.EndDate = objRowAlertWk.EndDate
                                    objRowAlert.Confidential = objRowAlertWk.Confidential
                                    objRowAlert.Notes = objRowAlertWk.Notes
                                    objRowAlert.Deleted = objRowAlertWk.Deleted
                                    For Each objRowAlertUserWk As CdsDataSet.AlertUser In objRowAlertWk.GetChildRows(objAlertUserRelation)
                                        objRowAlertUser.Code = objRowAlertUserWk.Code
                                        objRowAlertUser.CodeTable = objRowAlertUserWk.CodeTable
                                    Next
                                    For Each objRowAlertDomainWk As CdsDataSet.AlertDomain In objRowAlertWk.GetChildRows(objAlertDomainRelation)
                                        objRowAlertDomain.Code = objRowAlertDomainWk.Code
                                        objRowAlertDomain.CodeTable = objRowAlertDomainWk.CodeTable
                                    Next
                                Next
                            End With
                        End If
                    Next

                    Dim objRowCdsInfo As CdsDataSet.CdsInfo

                    ' Sets the section flags of every CdsInfo row. Only problems, immunizations,
                    ' allergies, risks, alerts and family get a flag, set from whether their table
                    ' has rows; every other section is cleared.
                    For Each objRowCdsInfo In objCdsDataSet.CdsInfos
                        objRowCdsInfo.Contact = False
                        objRowCdsInfo.Insurance = False
                        objRowCdsInfo.Appointment = False
                        objRowCdsInfo.Invoice = False
                        objRowCdsInfo.Encounter = False
                        objRowCdsInfo.Problem = IIf(objCdsDataSet.Problems.Count, 1, 0)
                        objRowCdsInfo.Rx = False
                        objRowCdsInfo.Requisition = False
                        objRowCdsInfo.Lab = False
                        objRowCdsInfo.Immunize = IIf(objCdsDataSet.Immunizations.Count, 1, 0)
                        objRowCdsInfo.Allergy = IIf(objCdsDataSet.Allergies.Count, 1, 0)
                        ' IIf yields 1 for any non-zero count: three risks give 1, none gives 0.
                        objRowCdsInfo.Risk = IIf(objCdsDataSet.Risks.Count, 1, 0)
                        objRowCdsInfo.Alert = IIf(objCdsDataSet.Alerts.Count, 1, 0)
                        objRowCdsInfo.Family = IIf(objCdsDataSet.Families.Count, 1, 0)
                        objRowCdsInfo.Recall = False
                        objRowCdsInfo.Task = False
                        objRowCdsInfo.Referral = False
                        objRowCdsInfo.Attachment = False
                    Next
                    ' The merged set goes through UnClean with False, unlike the True used on each
                    ' audited working set, before the Patient form receives it.
                    objProcess.UnClean(objCdsDataSet, False)
                    frmP.PastEmr(objCdsDataSet)
                End If
                ' Disposed on both outcomes of the date dialog, once any rebuild has finished.
                frmP2.Dispose()
            Else
                ' A False from LoadInfo means no past EMR is built. The message always calls the
                ' document new, whatever blnNew holds.
                MsgBox("No Past EMR for a new document.", MsgBoxStyle.Exclamation, ActiveMdiChild.Text)
            End If
        Else
            MsgBox("No Past EMR for this document.", MsgBoxStyle.Exclamation, If(ActiveMdiChild, Me).Text)
        End If
    End Sub

    ''' <summary>
    ''' Exports one audit kind of the active IAudit child to an XML file the user picks. The wrapper
    ''' does the work on a separate thread.
    ''' </summary>
    Private Sub AuditSub(ByVal blnEdit As Boolean)
        Dim blnNew As Boolean
        Dim strIdentifier As String
        Dim strTag As String
        Dim strModule As String

        If TypeOf ActiveMdiChild Is IAudit Then
            ' blnNew set by LoadInfo separates a new, unsaved document from a tab that has no
            ' audit of the requested kind, and picks the message below.
            If CType(ActiveMdiChild, IAudit).LoadInfo(blnEdit, blnNew, strIdentifier, strTag, strModule) Then
                Dim frmF As New SaveFileDialog
                frmF.Filter = "XML files(*.xml)|*.xml"
                If (frmF.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
                    Dim objWrapper As New AuditWrapper
                    ' The audit name joins the form Name, "Edit" or "Access", and the module from
                    ' LoadInfo. Example: form X, edit, module Y gives "XEditY".
                    objWrapper.Initialize(ActiveMdiChild.Name & IIf(blnEdit, "Edit", "Access") & strModule, strIdentifier, strTag, frmF.FileName, Me.Text)
                    Dim objThread As New Thread(Sub()
                                                    Try
                                                        objWrapper.Execute()
                                                    Catch objException As Exception
                                                        ' Runs on the worker thread, so a failure of Execute
                                                        ' is reported there and never reaches the menu
                                                        ' handler.
                                                        MsgBox(objException.Message, MsgBoxStyle.Critical)
                                                    End Try
                                                End Sub)
                    ' The thread is started and not waited on, so the menu returns before the
                    ' export finishes. Its error is shown in a message box.
                    objThread.Start()
                End If
                ' The chosen file name was already passed to Initialize, so the dialog can be
                ' disposed while the thread is still running.
                frmF.Dispose()
            Else
                MsgBox(IIf(blnNew, "No auditing for a new document.", "No " & IIf(blnEdit, "edit", "access") & " auditing for currently selected tab."), MsgBoxStyle.Exclamation, ActiveMdiChild.Text)
            End If
        Else
            MsgBox("No auditing for this document.", MsgBoxStyle.Exclamation, If(ActiveMdiChild, Me).Text)
        End If
    End Sub

#End Region

End Class
