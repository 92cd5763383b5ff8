' Gathers the module-level plumbing that record forms rely on. It runs a report to a printer,
' preview, file, e-mail attachment or fax. It exports the provider's patients either to
' per-patient folders or to stylesheet-transformed XML files, and imports such files back. It also
' holds the ReadExecute, ReadAsyncExecute, WriteExecute and DeleteExecute wrappers, which pack a
' dataset into a HeroMessage and send it through Proxy. PrintExecute gathers choices through
' dialogs and hands them to a ReportWrapper, whose Execute fetches the data and renders it, in
' most cases on a background thread. Each request carries the user, domain and roles from Proxy
' plus the site number from the machine-wide registry key, which also supplies the mail server,
' sender address, fax server and cover page.
Imports System.Xml
Imports System.Xml.Xsl
Imports Microsoft.Win32
Imports System.IO
Imports System.Threading
Imports HeroClass
Imports HeroControl
Imports Interop.FxsComEx
Imports HERONote = HeroClass.PrintType

Friend Module Utility

    ''' <summary>
    ''' Opens the machine-wide settings key read-only on each access, so every caller gets its own
    ''' key object. Callers that wrap it in Using release it. The SiteNo, Smtp, Return, Cover and
    ''' FaxServer values read in this module all come through here.
    ''' </summary>
    Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            Return Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property
    ''' <summary>
    ''' Per-user key for one report, built from the current proxy user, then the report context,
    ''' then the report code. For user U printing report R in context C, the path ends in U\C\R.
    ''' CreateSubKey makes the key on first use, so a report never configured yields an empty key
    ''' whose GetValue returns Nothing. PrintExecute then falls back to the application key.
    ''' </summary>
    Private ReadOnly Property RegistryKey(ByVal strContext As String, ByVal strReportName As String) As Microsoft.Win32.RegistryKey
        Get
            Return Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\ReportPrinter\" & Proxy.User & "\" & _
                strContext & "\" & strReportName)
        End Get
    End Property
    ''' <summary>
    ''' Snapshot of every input to one output job, filled by Initialize from PrintExecute's dialogs.
    ''' Because of this, Execute depends on nothing else in the UI and can run on a separate thread.
    ''' Initialize must run before Execute, and PrintExecute creates a new wrapper for each job.
    ''' </summary>
    Private Class ReportWrapper
        Private mblnLetterhead As Boolean
        Private mintPrintCopies As Integer
        Private mintPrintType As Integer
        Private mdtmBegDate As Date
        Private mdtmEndDate As Date
        Private mstrCriteria0 As String
        Private mstrCriteria1 As String
        Private mstrFilter As String
        ''' <summary>
        ''' Destination file. For attachment and fax jobs it is a temporary file in the user's
        ''' application-data folder, and Execute deletes it once sending ends, whether or not
        ''' sending succeeded.
        ''' </summary>
        Private mstrPathNFile As String
        Private mstrPrinterName As String
        ''' <summary>
        ''' Semicolon-separated entries of the form number,name. Execute consumes this field while
        ''' parsing it and leaves it empty.
        ''' </summary>
        Private mstrFaxToList As String
        Private mstrFaxSubject As String
        Private mstrFaxNote As String
        Private mobjRecord As _Interface.IRecord
        Private mobjReport As ReportsDataSet.Report
        ''' <summary>
        ''' Set only for preview jobs, from the PrintPreview form that PrintExecute loads; Nothing
        ''' for other types.
        ''' </summary>
        Private mobjReportViewer As ReportViewer
        ''' <summary>
        ''' Built only for attachment jobs, carrying addresses, subject and body; Execute adds the
        ''' rendered file to it before sending.
        ''' </summary>
        Private mobjMailMessage As Web.Mail.MailMessage
        ''' <summary>
        ''' Only copies arguments into fields. Nothing is checked here, so an empty path or
        ''' recipient list shows up later, inside Execute.
        ''' </summary>
        Public Sub Initialize(ByVal objReport As ReportsDataSet.Report, _
                              ByVal objRecord As _Interface.IRecord, _
                              ByVal intPrintType As Integer, _
                              ByVal strPrinterName As String, _
                              ByVal intPrintCopies As Integer, _
                              ByVal objReportViewer As ReportViewer, _
                              ByVal strPathNFile As String, _
                              ByVal dtmBegDate As Date, _
                              ByVal dtmEndDate As Date, _
                              ByVal strFilter As String, _
                              ByVal strCriteria0 As String, _
                              ByVal strCriteria1 As String, _
                              ByVal blnLetterHead As Boolean, _
                              ByVal objMailMessage As Web.Mail.MailMessage, _
                              ByVal strFaxToList As String, _
                              ByVal strFaxSubject As String, _
                              ByVal strFaxnote As String)

            mobjReport = objReport
            mobjRecord = objRecord
            mintPrintType = intPrintType
            mstrPrinterName = strPrinterName
            mintPrintCopies = intPrintCopies
            mobjReportViewer = objReportViewer
            mstrPathNFile = strPathNFile
            mdtmBegDate = dtmBegDate
            mdtmEndDate = dtmEndDate
            mstrFilter = strFilter
            mstrCriteria0 = strCriteria0
            mstrCriteria1 = strCriteria1
            mblnLetterhead = blnLetterHead
            mobjMailMessage = objMailMessage
            mstrFaxToList = strFaxToList
            mstrFaxSubject = strFaxSubject
            mstrFaxNote = strFaxnote

        End Sub
        ''' <summary>
        ''' Fetches the report data from the record, then either writes it as XML or renders it
        ''' through the report control. For mail and fax types it then sends the rendered file and
        ''' deletes it. Exceptions from the fetch or the rendering are not caught here; both places
        ''' in PrintExecute that call Execute wrap it in a Try that shows them.
        ''' </summary>
        Public Sub Execute()

            ' The record builds the dataset for the chosen report and is passed the begin date,
            ' end date and filter picked in the report dialog.
            Dim objData As DataSet = mobjRecord.FetchData(mobjReport, -1, 19, mdtmBegDate, mdtmEndDate, mstrFilter)

            Application.DoEvents()
            Select Case mintPrintType
                ' XML output skips the report control entirely. The fetched data is cleaned and
                ' written to the chosen file as it stands, so nothing else in this method runs for
                ' this type.
                Case HERONote.Xml
                    Dim objDataProcess As New DataProcess
                    objDataProcess.Clean(objData)
                    objData.WriteXml(mstrPathNFile)
                Case Else
                    ' The report control is handed every destination setting at once (printer name
                    ' and copies, the preview viewer, the output path) along with the print type.
                    ' For mail and fax types it produces the file that the branches below send.
                    Dim objReportControl As New HeroControl.Report
                    objReportControl.Initialize(mobjReport.Code, mobjReport.Context, objData, mintPrintType, _
                    mstrPrinterName, mintPrintCopies, mobjReportViewer, True, True, mstrPathNFile, _
                       mdtmBegDate, mdtmEndDate, mstrCriteria0, mstrCriteria1, mblnLetterhead)
                    Select Case mintPrintType
                        Case HERONote.PdfAttachment, HERONote.RtfAttachment
                            Try
                                ' Attaches the rendered file with UUEncode encoding. The file must
                                ' already exist when it is attached, which is why rendering runs
                                ' first.
                                mobjMailMessage.Attachments.Add(New Web.Mail.MailAttachment( _
                                    mstrPathNFile, Web.Mail.MailEncoding.UUEncode))
                                ' A non-empty Smtp registry value replaces the process-wide
                                ' SmtpServer setting. When the value is absent, Len of Nothing is
                                ' 0 and the current server setting stays.
                                Dim strName As String = RegistryKeyLocalMachine.GetValue("Smtp")
                                If Len(strName) Then Web.Mail.SmtpMail.SmtpServer = strName
                                Web.Mail.SmtpMail.Send(mobjMailMessage)
                            Catch objException As Exception
                                ' Send failures are reported here and not rethrown, so the thread
                                ' lambda in PrintExecute never sees them.
                                MsgBox(objException.Message, MsgBoxStyle.Critical)
                            Finally
                                ' Runs after success or failure, so the temporary attachment does
                                ' not outlive the job.
                                Kill(mstrPathNFile)
                            End Try
                        ' All recipients go onto one fax document, so a single submission covers
                        ' the whole list.
                        Case HERONote.PdfFax, HERONote.RtfFax
                            Dim objFaxServer As FaxServer = Nothing
                            Try
                                Dim objFaxDocument As New FaxDocument
                                Dim strCover As String
                                Dim intPosition As Integer
                                Dim strFaxToList As String
                                Dim strFaxToName As String
                                Dim strFaxToNo As String
                                ' Splits on semicolons, then splits each entry on its first comma
                                ' into number and name. For "1234,Front desk;5678", the first pass
                                ' takes "1234,Front desk" (number 1234, name Front desk) and
                                ' leaves "5678". The second pass finds no semicolon, takes the
                                ' rest as number 5678 with an empty name, and empties the list,
                                ' which stops the loop. The body always runs once, so an empty
                                ' list still makes one pass.
                                Do
                                    intPosition = InStr(mstrFaxToList, ";")
                                    If intPosition > 0 Then
                                        strFaxToList = Mid(mstrFaxToList, 1, intPosition - 1)
                                        mstrFaxToList = Mid(mstrFaxToList, intPosition + 1)
                                    Else
                                        strFaxToList = mstrFaxToList
                                        mstrFaxToList = ""
                                    End If
                                    intPosition = InStr(strFaxToList, ",")
                                    If intPosition > 0 Then
                                        strFaxToNo = Mid(strFaxToList, 1, intPosition - 1)
                                        strFaxToName = Mid(strFaxToList, intPosition + 1)
                                    Else
                                        strFaxToNo = strFaxToList
                                        strFaxToName = ""
                                    End If
                                    ' Entries whose number is blank after trimming, such as the
                                    ' gap in "a;;b", are skipped rather than added as recipients.
                                    If Len(Trim(strFaxToNo)) Then objFaxDocument.Recipients.Add(Trim(strFaxToNo), Trim(strFaxToName))
                                Loop Until Len(mstrFaxToList) = 0
                                objFaxDocument.Subject = mstrFaxSubject
                                objFaxDocument.Note = mstrFaxNote
                                ' A Cover registry value selects a server-stored cover page of
                                ' that name. With no value, the document's cover page properties
                                ' are left untouched.
                                Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                                    strCover = objKey.GetValue("Cover")
                                End Using
                                If Len(strCover) Then
                                    objFaxDocument.CoverPage = strCover
                                    objFaxDocument.CoverPageType = FAX_COVERPAGE_TYPE_ENUM.fcptSERVER
                                End If
                                ' Sender details come from the fax service's default sender
                                ' profile, not from the fax dialog.
                                objFaxDocument.Sender.LoadDefaultSender()
                                ' The rendered file becomes the fax body, and the server to
                                ' connect to is named by the FaxServer registry value.
                                objFaxDocument.Body = mstrPathNFile
                                objFaxServer = New FaxServer
                                Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                                    objFaxServer.Connect(objKey.GetValue("FaxServer"))
                                End Using
                                ' ConnectedSubmit relies on the Connect call above having
                                ' succeeded. Any failure in this block is reported by a message
                                ' box.
                                objFaxDocument.ConnectedSubmit(objFaxServer)
                            Catch objException As Exception
                                MsgBox(objException.Message, MsgBoxStyle.Critical)
                            Finally
                                ' Disconnects only when a server object was created, then deletes
                                ' the rendered file in every case.
                                If Not objFaxServer Is Nothing Then objFaxServer.Disconnect()
                                Kill(mstrPathNFile)
                            End Try
                    End Select
            End Select

        End Sub
    End Class
    ''' <summary>
    ''' Exports each patient matched by a query into its own folder under a chosen directory. Each
    ''' folder gets a PDF and an XML of the patient's profile data, plus an Attachments folder of
    ''' decoded base64 files. Cancelling either dialog exits with nothing written, and each dialog
    ''' created is disposed.
    ''' </summary>
    Private Sub DataPortExportCms(ByVal frmMain As Form)

        Dim objQuery As New Query
        ' The query dialog is bound to the current provider's dataset, and its filter later
        ' narrows the patient read.
        objQuery.DataSet = 14
        objQuery.FormDataSet = HeroApplication.Provider
        If objQuery.ShowDialog = DialogResult.OK Then
            Dim objFolderBrowserDialog As New FolderBrowserDialog
            If objFolderBrowserDialog.ShowDialog = DialogResult.OK Then
                Application.DoEvents()
                WaitCursor(True)
                Dim strPath As String = objFolderBrowserDialog.SelectedPath & "\"
                Dim strDirectory As String
                ' Works on a copy of the provider dataset, so setting ModifyRead to Demographic
                ' leaves the shared HeroApplication.Provider unchanged.
                Dim objProviderDataSet As ProviderDataSet = CType(HeroApplication.Provider.Copy, ProviderDataSet)
                objProviderDataSet.Providers(0).ModifyRead = "Demographic"
                ' A single request returns all of the provider's patients that match the query
                ' filter, together with their identifier rows.
                Dim objPatientDataSet As CdsDataSet = CType(ReadExecute(True, DataSetEnum.RoutePatient, objProviderDataSet, DataSetEnum.Cds, _
                   OperationEnum.All, frmMain.Text, objQuery.Filter(False)), CdsDataSet)
                ' Relations are taken by position. The first child relation of Patients yields
                ' PatientID rows. The second child relation of PatientIDs yields the
                ' identifier-type rows whose Code tells LocalGuid apart from HealthNo.
                Dim objPatientIDsRelation As DataRelation = objPatientDataSet.Patients.ChildRelations(0)
                Dim objPatientIDTypeRelation As DataRelation = objPatientDataSet.PatientIDs.ChildRelations(1)
                Dim objPatientRow As CdsDataSet.Patient
                Dim objPatientIDRow As CdsDataSet.PatientID
                Dim objPatientIDTypeRow As CdsDataSet.PatientIDType
                Dim strLocalGuid As String
                Dim strHealthNo As String
                Dim objDataProcess As New DataProcess
                For Each objPatientRow In objPatientDataSet.Patients

                    ' Cleared for each patient, because an empty value is what selects the
                    ' GUID-based folder name below.
                    strHealthNo = ""
                    For Each objPatientIDRow In objPatientRow.GetChildRows(objPatientIDsRelation)
                        For Each objPatientIDTypeRow In objPatientIDRow.GetChildRows(objPatientIDTypeRelation)
                            Select Case objPatientIDTypeRow.Code
                                Case "LocalGuid"
                                    strLocalGuid = objPatientIDRow.Identifier
                                Case "HealthNo"
                                    strHealthNo = objPatientIDRow.Identifier
                            End Select
                        Next
                    Next

                    ' Builds a one-patient request: a patient row with ModifyRead Profile, one
                    ' LocalGuid identifier, and an identifier site whose namespace is this
                    ' machine's SiteNo. Constraints are off so rows with only these columns filled
                    ' raise no constraint errors, and parent links are set by hand.
                    Dim objPatientDataSet2 As New PatientsDataSet
                    objPatientDataSet2.EnforceConstraints = False
                    Dim objInPatientRow As PatientsDataSet.Patient = objPatientDataSet2.Patients.NewPatient
                    objPatientDataSet2.Patients.AddPatient(objInPatientRow)
                    objInPatientRow.ModifyRead = "Profile"

                    Dim objInPatientIDRow As PatientsDataSet.PatientID = objPatientDataSet2.PatientIDs.NewPatientID
                    objInPatientIDRow.SetParentRow(objInPatientRow)
                    objPatientDataSet2.PatientIDs.AddPatientID(objInPatientIDRow)
                    objInPatientIDRow.Identifier = strLocalGuid

                    Dim objInPatientIDType As PatientsDataSet.PatientIDType = objPatientDataSet2.PatientIDTypes.NewPatientIDType
                    objInPatientIDType.SetParentRow(objInPatientIDRow)
                    objPatientDataSet2.PatientIDTypes.AddPatientIDType(objInPatientIDType)
                    objInPatientIDType.Code = "LocalGuid"

                    Dim objInPatientIDSite As PatientsDataSet.PatientIDSite = objPatientDataSet2.PatientIDSites.NewPatientIDSite
                    objInPatientIDSite.SetParentRow(objInPatientIDRow)
                    objPatientDataSet2.PatientIDSites.AddPatientIDSite(objInPatientIDSite)
                    Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                        objInPatientIDSite._NameSpace = objKey.GetValue("SiteNo")
                    End Using

                    ' Reads that patient's profile. The same request row is reused further down
                    ' with a different ModifyRead to fetch attachments.
                    Dim objOmdCdsDataSet As CdsDataSet = ReadExecute(True, DataSetEnum.TempContact9002, objPatientDataSet2, DataSetEnum.Cds, OperationEnum.All, frmMain.Text)

                    ' The folder is named by the health number when there is one. Otherwise it
                    ' uses three groups of the LocalGuid without hyphens: for a standard GUID such
                    ' as 0f8fad5b-d9cb-469f-a165-70867728950e, characters 15 to 18, 20 to 23 and
                    ' 25 to 36 give 469fa16570867728950e.
                    strDirectory = strPath & IIf( _
                        Len(strHealthNo), strHealthNo, _
                        Mid(strLocalGuid, 15, 4) & _
                        Mid(strLocalGuid, 20, 4) & _
                        Mid(strLocalGuid, 25, 12))

                    ' MkDir throws when the folder already exists; the empty Catch lets a repeated
                    ' export write into it.
                    Try
                        MkDir(strDirectory)
                    Catch
                    End Try

                    ' Renders the profile to Cds.Pdf in the patient folder before the data is
                    ' cleaned or its notes reformatted, so the PDF shows the data as read. The
                    ' 12/30/1899 dates are the same no-date values PrintExecute uses as defaults.
                    Dim objReport As New HeroControl.Report
                    objReport.Initialize("CDS", "Patient", _
                        objOmdCdsDataSet, HERONote.PdfFile, "", 1, Nothing, True, True, _
                        strDirectory & "\Cds.Pdf", #12/30/1899#, #12/30/1899#, "", "", False)

                    ' Clean and the Notes conversion below affect only the XML copy, since the PDF
                    ' has already been produced. Each non-null Notes column in each table goes
                    ' through FormatRtf, and any /r/n text is then removed.
                    objDataProcess.Clean(objOmdCdsDataSet)

                    Dim objDataTable As DataTable
                    Dim objDataRow As DataRow
                    Dim objDataColumn As DataColumn
                    For Each objDataTable In objOmdCdsDataSet.Tables
                        For Each objDataRow In objDataTable.Rows
                            For Each objDataColumn In objDataTable.Columns
                                If objDataColumn.ColumnName = "Notes" AndAlso Not objDataRow.IsNull(objDataColumn) Then _
                                    objDataRow(objDataColumn) = _
                                    Replace(HeroControl.Report.FormatRtf(objDataRow(objDataColumn)), "/r/n", "")
                            Next
                        Next
                    Next

                    ' WriteXml replaces any Cds.Xml left by an earlier export of the same patient.
                    objOmdCdsDataSet.WriteXml(strDirectory & "\Cds.Xml")

                    ' Switching ModifyRead on the same request row to OmdCds and reading again
                    ' produces the dataset whose Attachments table is walked below. The profile
                    ' dataset is no longer needed at this point.
                    objInPatientRow.ModifyRead = "OmdCds"
                    objOmdCdsDataSet = ReadExecute(True, DataSetEnum.TempContact9002, objPatientDataSet2, DataSetEnum.Cds, OperationEnum.All, frmMain.Text)

                    strDirectory &= "\Attachments"
                    ' The Attachments subfolder is created only when rows exist. From here on
                    ' strDirectory points at it either way, and rows without data write nothing.
                    If objOmdCdsDataSet.Attachments.Count Then
                        Try
                            MkDir(strDirectory)
                        Catch
                        End Try
                    End If
                    ' Numbering restarts at 10000 for each patient and advances only when a file
                    ' is written. This keeps names unique within one folder even when two
                    ' attachments share a file name.
                    Dim intFileNamePart As Integer = 10000
                    Dim objOmdCdsAttachmentRow As CdsDataSet.Attachment
                    Dim strBase64Data As String
                    Dim strFileName As String
                    For Each objOmdCdsAttachmentRow In objOmdCdsDataSet.Attachments
                        strBase64Data = objOmdCdsAttachmentRow.Base64Data
                        ' Rows with no data, or holding the NoBase64Data marker, are skipped.
                        If Len(strBase64Data) <> 0 And strBase64Data <> "NoBase64Data" Then
                            strFileName = objOmdCdsAttachmentRow.FileName
                            ' GetFileName drops any directory part stored with the name, so every
                            ' file lands in this folder.
                            If Len(strFileName) Then strFileName = Path.GetFileName(strFileName)
                            If Len(strFileName) Then
                                ' Inserts the counter before the last extension: scan.pdf becomes
                                ' scan.10000.pdf. A name with no dot, such as scan, gets position
                                ' Len+1 and becomes scan.10000. An empty name becomes 10000.gif.
                                Dim intPosition As Integer = InStrRev(strFileName, ".")
                                If intPosition <= 0 Then intPosition = Len(strFileName) + 1
                                strFileName = Mid(strFileName, 1, intPosition - 1) & "." & intFileNamePart & Mid(strFileName, intPosition)
                            Else
                                strFileName = intFileNamePart & ".gif"
                            End If
                            ' The decoded bytes are written with FileMode.Create, which replaces
                            ' any file of the same name.
                            Dim objBase64Data As Byte() = System.Convert.FromBase64String(strBase64Data)
                            Dim objStream As New FileStream(strDirectory & "\" & strFileName, _
                                FileMode.Create, FileAccess.Write)
                            objStream.Write(objBase64Data, 0, objBase64Data.Length)
                            objStream.Close()
                            intFileNamePart += 1
                        End If
                    Next
                Next
                ' The wait cursor is restored only on this path; cancelling a dialog earlier means
                ' it was never set.
                WaitCursor(False)
            End If
            objFolderBrowserDialog.Dispose()
        End If
        objQuery.Dispose()

    End Sub
    ''' <summary>
    ''' Entry point for export. It refuses to run without a selected provider. It offers the
    ''' stylesheet-based per-patient format only when IsFhn is true and the user answers Yes;
    ''' otherwise it runs the folder-per-patient export.
    ''' </summary>
    Public Sub DataPortExport(ByVal frmMain As Form)

        If HeroApplication.Provider Is Nothing Then
            MsgBox("Please select a Provider before exporting or importing.", MsgBoxStyle.Exclamation, "Data Port")
        ElseIf IsFhn AndAlso MsgBoxResult.Yes = MsgBox( _
            "Export using OntarioMD Data Portability format?", _
            MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.Critical, frmMain.Text) Then
            DataPortExportOmd(frmMain)
        Else
            DataPortExportCms(frmMain)
        End If

    End Sub
    ''' <summary>
    ''' Exports each queried patient as one stylesheet-transformed XML file, named by its
    ''' GUID-derived ID. It splices in the XML text stored with the patient, records per-section
    ''' sizes in ExportEventLog.txt, and ends with a ReadMe.txt summarising the run. All files go
    ''' straight into the chosen folder.
    ''' </summary>
    Private Sub DataPortExportOmd(ByVal frmMain As Form)

        Dim objQuery As New Query
        objQuery.DataSet = 14
        objQuery.FormDataSet = HeroApplication.Provider
        If objQuery.ShowDialog = DialogResult.OK Then
            Dim objFolderBrowserDialog As New FolderBrowserDialog
            If objFolderBrowserDialog.ShowDialog = DialogResult.OK Then
                Application.DoEvents()
                WaitCursor(True)
                Dim strPath As String = objFolderBrowserDialog.SelectedPath & "\"
                Dim objXslCompiledTransform As New XslCompiledTransform
                ' The stylesheet is loaded once from the application folder and reused for every
                ' patient; if the file is missing, Load throws before any patient is read.
                objXslCompiledTransform.Load(Application.StartupPath & "\HEROToOmdCds.xslt")
                Dim objProviderDataSet As ProviderDataSet = CType(HeroApplication.Provider.Copy, ProviderDataSet)
                objProviderDataSet.Providers(0).ModifyRead = "Demographic"
                Dim objPatientDataSet As CdsDataSet = CType(ReadExecute(True, DataSetEnum.RoutePatient, objProviderDataSet, DataSetEnum.Cds, _
                   OperationEnum.All, frmMain.Text, objQuery.Filter(False)), CdsDataSet)
                Dim objPatientIDsRelation As DataRelation = objPatientDataSet.Patients.ChildRelations(0)
                Dim objPatientIDTypeRelation As DataRelation = objPatientDataSet.PatientIDs.ChildRelations(1)
                Dim objPatientRow As CdsDataSet.Patient
                Dim objPatientIDRow As CdsDataSet.PatientID
                Dim objPatientIDTypeRow As CdsDataSet.PatientIDType
                Dim strLocalGuid As String
                Dim objDataProcess As New DataProcess
                Dim lngByteCnt As Long
                Dim lngTotal As Long
                Dim strBegID As String
                Dim strEndID As String
                Dim strID As String
                Dim intPatientCnt As Integer
                ' Creates or truncates the log with its header before the loop, so that
                ' ExportEventLog can append one row per patient.
                ExportEventLogInit(strPath)
                For Each objPatientRow In objPatientDataSet.Patients
                    For Each objPatientIDRow In objPatientRow.GetChildRows(objPatientIDsRelation)
                        For Each objPatientIDTypeRow In objPatientIDRow.GetChildRows(objPatientIDTypeRelation)
                            Select Case objPatientIDTypeRow.Code
                                Case "LocalGuid"
                                    strLocalGuid = objPatientIDRow.Identifier
                            End Select
                        Next
                    Next

                    Dim objPatientDataSet2 As New PatientsDataSet
                    objPatientDataSet2.EnforceConstraints = False
                    Dim objInPatientRow As PatientsDataSet.Patient = objPatientDataSet2.Patients.NewPatient
                    objPatientDataSet2.Patients.AddPatient(objInPatientRow)
                    ' Unlike the folder export, this single request asks for OmdCds data. Its
                    ' OmdCdses rows supply the stored XML text merged below.
                    objInPatientRow.ModifyRead = "OmdCds"

                    Dim objInPatientIDRow As PatientsDataSet.PatientID = objPatientDataSet2.PatientIDs.NewPatientID
                    objInPatientIDRow.SetParentRow(objInPatientRow)
                    objPatientDataSet2.PatientIDs.AddPatientID(objInPatientIDRow)
                    objInPatientIDRow.Identifier = strLocalGuid

                    Dim objInPatientIDType As PatientsDataSet.PatientIDType = objPatientDataSet2.PatientIDTypes.NewPatientIDType
                    objInPatientIDType.SetParentRow(objInPatientIDRow)
                    objPatientDataSet2.PatientIDTypes.AddPatientIDType(objInPatientIDType)
                    objInPatientIDType.Code = "LocalGuid"

                    Dim objInPatientIDSite As PatientsDataSet.PatientIDSite = objPatientDataSet2.PatientIDSites.NewPatientIDSite
                    objInPatientIDSite.SetParentRow(objInPatientIDRow)
                    objPatientDataSet2.PatientIDSites.AddPatientIDSite(objInPatientIDSite)
                    Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                        objInPatientIDSite._NameSpace = objKey.GetValue("SiteNo")
                    End Using

                    Dim objOmdCdsDataSet2 As CdsDataSet = ReadExecute(True, DataSetEnum.TempContact9002, objPatientDataSet2, DataSetEnum.Cds, OperationEnum.All, frmMain.Text)

                    ' Clean and the Notes conversion must run before the dataset is wrapped for
                    ' the transform, because XmlDataDocument presents the dataset's current
                    ' values.
                    objDataProcess.Clean(objOmdCdsDataSet2)
                    Dim objDataTable2 As DataTable
                    Dim objDataRow2 As DataRow
                    Dim objDataColumn2 As DataColumn
                    For Each objDataTable2 In objOmdCdsDataSet2.Tables
                        For Each objDataRow2 In objDataTable2.Rows
                            For Each objDataColumn2 In objDataTable2.Columns
                                If objDataColumn2.ColumnName = "Notes" AndAlso Not objDataRow2.IsNull(objDataColumn2) Then _
                                    objDataRow2(objDataColumn2) = _
                                    Replace(HeroControl.Report.FormatRtf(objDataRow2(objDataColumn2)), "/r/n", "")
                            Next
                        Next
                    Next
                    Dim objXmlDataDocument As New XmlDataDocument(objOmdCdsDataSet2)
                    Dim objXmlNodeReader As New XmlNodeReader(objXmlDataDocument)
                    ' The ID is built the same way as the folder export's fallback folder name,
                    ' from three groups of the LocalGuid. It names the output file and fills the
                    ' log and the ReadMe range.
                    strID = Mid(strLocalGuid, 15, 4) & Mid(strLocalGuid, 20, 4) & Mid(strLocalGuid, 25, 12)
                    ' The range runs from first to last in processing order, not sorted. The begin
                    ' ID is set once and the end ID is overwritten for each patient.
                    If Len(strBegID) = 0 Then strBegID = strID
                    strEndID = strID
                    intPatientCnt += 1
                    ' Writes the transform result as UTF-8 with four-space indentation, replacing
                    ' any file of the same name.
                    Dim objXmlTextWriter As New XmlTextWriter(strPath & strID & ".xml", System.Text.Encoding.UTF8)
                    objXmlTextWriter.Formatting = Formatting.Indented
                    objXmlTextWriter.Indentation = 4
                    objXslCompiledTransform.Transform(objXmlNodeReader, objXmlTextWriter)
                    objXmlTextWriter.Close()

                    ' The file is read back as a string so that stored XML fragments can be
                    ' spliced in by character position.
                    Dim objXmlDocument As New XmlDocument
                    objXmlDocument.Load(strPath & strID & ".xml")
                    Dim strXmlText3 As String = objXmlDocument.InnerXml

                    Dim objOmdCdsDatRow As CdsDataSet.OmdCds
                    ' Each stored XmlText is merged in section by section. Positions come from
                    ' InStrRev, which returns 0 when a tag is absent, so adding the tag length
                    ' yields exactly that length as a not-found signal. For example, 0 + 13 = 13
                    ' for </HealthCard>, which then falls back to just after </DateOfBirth>.
                    For Each objOmdCdsDatRow In objOmdCdsDataSet2.OmdCdses
                        Dim strXmlText2 As String = objOmdCdsDatRow.XmlText
                        Dim intPosition As Integer = InStrRev(strXmlText3, "</HealthCard>") + 13 'length
                        If intPosition = 13 Then intPosition = InStrRev(strXmlText3, "</DateOfBirth>") + 14
                        MergeXml(intPosition, strXmlText3, strXmlText2, "ChartNumber", True)
                        ' Address goes after </UniqueVendorIdSequence>. PhoneNumber goes after the
                        ' last Address, falling back to the same vendor-ID tag. ChartNumber,
                        ' Address and PhoneNumber are skipped when the output already has them.
                        intPosition = InStrRev(strXmlText3, "</UniqueVendorIdSequence>") + 25
                        MergeXml(intPosition, strXmlText3, strXmlText2, "Address", True)
                        intPosition = InStrRev(strXmlText3, "</Address>") + 10
                        If intPosition = 10 Then intPosition = InStrRev(strXmlText3, "</UniqueVendorIdSequence>") + 25
                        MergeXml(intPosition, strXmlText3, strXmlText2, "PhoneNumber", True)
                        ' Contact goes after the last phone number, else after the last address,
                        ' else after the vendor-ID tag. It is merged even when the output already
                        ' holds a Contact.
                        intPosition = InStrRev(strXmlText3, "</PhoneNumber>") + 14
                        If intPosition = 14 Then intPosition = InStrRev(strXmlText3, "</Address>") + 10
                        If intPosition = 10 Then intPosition = InStrRev(strXmlText3, "</UniqueVendorIdSequence>") + 25
                        MergeXml(intPosition, strXmlText3, strXmlText2, "Contact")
                        ' The clinical sections share one ByRef position that starts after
                        ' </Demographics> and moves past each insert. Sections the output lacks
                        ' are therefore added in the order listed.
                        intPosition = InStrRev(strXmlText3, "</Demographics>") + 15
                        MergeXml(intPosition, strXmlText3, strXmlText2, "PersonalHistory")
                        MergeXml(intPosition, strXmlText3, strXmlText2, "FamilyHistory")
                        MergeXml(intPosition, strXmlText3, strXmlText2, "PastHealth")
                        MergeXml(intPosition, strXmlText3, strXmlText2, "ProblemList")
                        MergeXml(intPosition, strXmlText3, strXmlText2, "RiskFactors")
                        MergeXml(intPosition, strXmlText3, strXmlText2, "AllergiesAndAdverseReactions")
                        MergeXml(intPosition, strXmlText3, strXmlText2, "MedicationsAndTreatments")
                        MergeXml(intPosition, strXmlText3, strXmlText2, "Immunizations")
                        MergeXml(intPosition, strXmlText3, strXmlText2, "LaboratoryResults")
                        MergeXml(intPosition, strXmlText3, strXmlText2, "Appointments")
                        MergeXml(intPosition, strXmlText3, strXmlText2, "ClinicalNotes")
                        MergeXml(intPosition, strXmlText3, strXmlText2, "ReportsReceived")

                    Next

                    ' LoadXml rejects text that is not well-formed, so a splice that breaks the
                    ' markup raises an exception here instead of being saved. Otherwise the merged
                    ' text replaces the transformed file.
                    objXmlDocument = New XmlDocument
                    objXmlDocument.LoadXml(strXmlText3)
                    objXmlDocument.Save(strPath & strID & ".xml")

                    ' Logs the saved file and returns its size through lngTotal, which is summed
                    ' into the ReadMe byte count.
                    ExportEventLog(strPath, strID, lngTotal)
                    lngByteCnt += lngTotal
                Next
                WaitCursor(False)
                ' Writes the summary after the loop. With no patients, the count and byte total
                ' are 0 and the ID range is empty.
                ReadMe(strPath, lngByteCnt, intPatientCnt, strBegID, strEndID)
            End If
            objFolderBrowserDialog.Dispose()
        End If
        objQuery.Dispose()

    End Sub

    ''' <summary>
    ''' Copies one element out of strSrcXmlText, from the first &lt;strElement to the end of the
    ''' last &lt;/strElement&gt;, and inserts it into strXmlText. If the target already holds that
    ''' element, the copy goes right after its last closing tag, unless blnNoOverWrite asks to skip.
    ''' Otherwise it goes at intPosition. intPosition comes back just past the insert, so chained
    ''' calls keep their order. Nothing changes when the source lacks either tag.
    ''' </summary>
    Private Sub MergeXml(ByRef intPosition As Integer, ByRef strXmlText As String, ByVal strSrcXmlText As String, ByVal strElement As String, _
        Optional ByVal blnNoOverWrite As Boolean = False)
        Dim intSrcPosition As Integer = InStr(strSrcXmlText, "<" & strElement)
        Dim intSrcPosition2 As Integer = InStrRev(strSrcXmlText, "</" & strElement & ">")
        If intSrcPosition > 0 And intSrcPosition2 > 0 Then
            ' The length counts through the closing tag, which is 3 + Len(strElement) characters.
            ' With strElement Address, "<Address" at 5 and "</Address>" at 40, the span is 40 + 3
            ' + 7 - 5 = 45 characters, ending at 49.
            Dim strInsert As String = Mid(strSrcXmlText, intSrcPosition, intSrcPosition2 + 3 + Len(strElement) - intSrcPosition)
            intSrcPosition = InStrRev(strXmlText, "</" & strElement & ">")
            ' Skips only when overwriting is refused and the target already has the element. When
            ' the element is present, the insert point moves past its last closing tag, replacing
            ' the caller's position.
            If Not blnNoOverWrite Or intSrcPosition = 0 Then
                If intSrcPosition Then intPosition = intSrcPosition + 3 + Len(strElement)
                strXmlText = Mid(strXmlText, 1, intPosition - 1) & strInsert & Mid(strXmlText, intPosition)
                intPosition += Len(strInsert)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Creates or truncates the export log and writes its column header. ExportEventLog's padding
    ''' widths, 21 for the ID and 8 per number, line up with it.
    ''' </summary>
    Private Sub ExportEventLogInit(ByVal strPath As String)

        Dim intFileHandle As Integer = FreeFile()
        FileOpen(intFileHandle, strPath & "ExportEventLog.txt", OpenMode.Output)
        PrintLine(intFileHandle, "Patient ID           Demo.   Person. Family  Past    Problem Risk    Allerg. Medic.  Immun.  Lab.    Appt.   Clin.   Rept.   Total")
        FileClose(intFileHandle)

    End Sub
    ''' <summary>
    ''' Appends one log row for a saved patient file: the character span of each section, then the
    ''' file's size in bytes. The size is also handed back through lngTotal.
    ''' </summary>
    Private Sub ExportEventLog(ByVal strPath As String, ByVal strID As String, ByRef lngTotal As Long)

        Dim strOutput As String = My.Computer.FileSystem.ReadAllText(strPath & strID & ".xml")
        Dim intFileHandle As Integer = FreeFile()
        FileOpen(intFileHandle, strPath & "ExportEventLog.txt", OpenMode.Append)
        Dim intDemo As Integer = CategoryByteCnt(strOutput, "Demographics")
        Dim intPerson As Integer = CategoryByteCnt(strOutput, "PersonalHistory")
        Dim intFamily As Integer = CategoryByteCnt(strOutput, "FamilyHistory")
        Dim intPast As Integer = CategoryByteCnt(strOutput, "PastHealth")
        Dim intProblem As Integer = CategoryByteCnt(strOutput, "ProblemList")
        Dim intRisk As Integer = CategoryByteCnt(strOutput, "RiskFactors")
        Dim intAllerg As Integer = CategoryByteCnt(strOutput, "AllergiesAndAdverseReactions")
        Dim intMedic As Integer = CategoryByteCnt(strOutput, "MedicationsAndTreatments")
        Dim intImmun As Integer = CategoryByteCnt(strOutput, "Immunizations")
        Dim intLab As Integer = CategoryByteCnt(strOutput, "LaboratoryResults")
        Dim intAppt As Integer = CategoryByteCnt(strOutput, "Appointments")
        Dim intClin As Integer = CategoryByteCnt(strOutput, "ClinicalNotes")
        Dim intRept As Integer = CategoryByteCnt(strOutput, "ReportsReceived")
        ' The file length is in bytes, while the section counts are characters of the decoded
        ' text, so the two can differ for non-ASCII content.
        lngTotal = My.Computer.FileSystem.GetFileInfo(strPath & strID & ".xml").Length
        PrintLine(intFileHandle, strID.PadRight(21) & intDemo.ToString.PadRight(8) & intPerson.ToString.PadRight(8) & _
            intFamily.ToString.PadRight(8) & intPast.ToString.PadRight(8) & intProblem.ToString.PadRight(8) & _
            intRisk.ToString.PadRight(8) & intAllerg.ToString.PadRight(8) & intMedic.ToString.PadRight(8) & _
            intImmun.ToString.PadRight(8) & intLab.ToString.PadRight(8) & intAppt.ToString.PadRight(8) & _
            intClin.ToString.PadRight(8) & intRept.ToString.PadRight(8) & lngTotal.ToString.PadRight(8))
        FileClose(intFileHandle)

    End Sub
    ''' <summary>
    ''' Measures from the first opening tag written without attributes to the end of the last
    ''' closing tag. For &lt;RiskFactors&gt;x&lt;/RiskFactors&gt;, the closing tag starts at 15, so
    ''' the result is 15 + 3 + 11 - 1 = 28, the whole string. A missing tag falls through to the
    ''' Integer default of 0.
    ''' </summary>
    Private Function CategoryByteCnt(ByVal strData As String, ByVal strElement As String) As Integer

        Dim intBeg As Integer = InStr(strData, "<" & strElement & ">")
        Dim intEnd As Integer = InStrRev(strData, "</" & strElement & ">")
        If intBeg > 0 And intEnd > 0 Then Return intEnd + 3 + Len(strElement) - intBeg

    End Function
    ''' <summary>
    ''' Writes ReadMe.txt: the site number as physician group, fixed vendor and media lines, the
    ''' current time, the total byte count, the patient count and the first-to-last ID range from
    ''' the export.
    ''' </summary>
    Private Sub ReadMe(ByVal strPath As String, ByVal lngByteCnt As Long, ByVal intPatientCnt As Integer, ByVal strBegID As String, ByVal strEndID As String)

        Dim intFileHandle As Integer = FreeFile()
        FileOpen(intFileHandle, strPath & "ReadMe.txt", OpenMode.Output)
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
            PrintLine(intFileHandle, "Physician Group: " & objKey.GetValue("SiteNo"))
        End Using
        PrintLine(intFileHandle, "CMS Vendor, Product & Version: SOLDEVO Inc., HERO CMS for LORVAVEL (Version 3.0)")
        PrintLine(intFileHandle, "Application Support Contact: SOLDEVO Inc. Support, (555) 010-0199")
        PrintLine(intFileHandle, "Media type: Disk")
        PrintLine(intFileHandle, "Number of media: 1")
        PrintLine(intFileHandle, "Date and Time stamp: " & Now)
        PrintLine(intFileHandle, "Total byte count of the export file(s): " & lngByteCnt)
        PrintLine(intFileHandle, "Total patients files extracted: " & intPatientCnt)
        PrintLine(intFileHandle, "Number of errors: 0")
        PrintLine(intFileHandle, "Patient ID range: " & strBegID & " to " & strEndID)
        FileClose(intFileHandle)

    End Sub
    ''' <summary>
    ''' Imports every .xml file in a chosen folder. Each file is transformed into a CdsDataSet,
    ''' re-keyed to this site and the current provider, tidied, and inserted as a new patient, with
    ''' its untransformed text kept in an OmdCds row. When the insert fails and the file carries a
    ''' health number, an existing patient with that number is updated instead. If no such patient
    ''' exists, the number is dropped and the insert retried.
    ''' </summary>
    Public Sub DataPortImport(ByVal frmMain As Form)

        If HeroApplication.Provider Is Nothing Then
            MsgBox("Please select a Provider before exporting or importing.", MsgBoxStyle.Exclamation, "Data Port")
            Exit Sub
        End If
        Dim objFolderBrowserDialog As New FolderBrowserDialog
        If objFolderBrowserDialog.ShowDialog = DialogResult.OK Then
            Application.DoEvents()
            WaitCursor(True)
            Dim objStringType As Type = Type.GetType("System.String")
            Dim strPath As String = objFolderBrowserDialog.SelectedPath & "\"
            Dim strRoleID As String
            Dim strRoleType As String
            ' This site number is applied to every imported patient-site and role-site row, and is
            ' used for the health-number lookup.
            Dim strDefaultSiteNo As String = RegistryKeyLocalMachine.GetValue("SiteNo")
            Dim objRoleID As ProviderDataSet.RoleID
            ' Only the last role identifier and the last role type of the provider survive these
            ' loops, and they replace every role in the imported data.
            For Each objRoleID In HeroApplication.Provider.RoleIDs
                strRoleID = objRoleID.Identifier
            Next
            Dim objRoleType As ProviderDataSet.RoleType
            For Each objRoleType In HeroApplication.Provider.RoleTypes
                strRoleType = objRoleType.Code
            Next
            Dim objXslCompiledTransform As New XslCompiledTransform
            objXslCompiledTransform.Load(Application.StartupPath & "\OmdCdsToHEROCds.xslt")
            ' Dir with a pattern starts the listing. Dir() with no arguments at the end of the
            ' loop returns the next match, and an empty string ends the loop.
            Dim strFileName As String = Dir(strPath & "*.xml")
            Do While Len(strFileName)
                Dim objXmlDocument As New XmlDocument
                ' With no resolver, loading does not fetch external resources referenced by the
                ' file, such as DTDs.
                objXmlDocument.XmlResolver = Nothing
                objXmlDocument.Load(strPath & strFileName)
                ' The kept copy of the text starts from InnerXml, which includes any XML
                ' declaration; the next step cuts that off. For <?xml version="1.0"?><root/>, the
                ' first > after the declaration's start ends it and <root/> remains.
                Dim strXmlText As String = objXmlDocument.InnerXml
                Dim intPosition As Integer = InStr(strXmlText, "<?xml")
                If intPosition > 0 Then
                    intPosition = InStr(intPosition + 1, strXmlText, ">")
                    strXmlText = Mid(strXmlText, intPosition + 1)
                End If
                ' Removing every cds: prefix leaves unprefixed tags, which are what MergeXml
                ' searches for when this text is exported again.
                strXmlText = Replace(strXmlText, "cds:", "")
                Dim strHealthNo As String = ""
                Dim strMsg As String
                ' The transform reads the parsed document, not the edited string. Its output is
                ' buffered in memory, and the stream is rewound before ReadXml because writing
                ' leaves it at the end.
                Dim objXmlNodeReader2 As New XmlNodeReader(objXmlDocument)
                Dim objMemoryStream As New MemoryStream
                Dim objXmlTextWriter As New XmlTextWriter(objMemoryStream, System.Text.Encoding.UTF8)
                objXmlTextWriter.Formatting = Formatting.Indented
                objXmlTextWriter.Indentation = 4
                objXslCompiledTransform.Transform(objXmlNodeReader2, objXmlTextWriter)
                ' Constraints are off so the transformed rows load even when keys or relations are
                ' incomplete.
                Dim objCdsDataSet2 As New CdsDataSet
                objCdsDataSet2.EnforceConstraints = False
                objMemoryStream.Position = 0
                objCdsDataSet2.ReadXml(objMemoryStream)
                objXmlTextWriter.Close()
                Dim objDataTable As DataTable
                Dim objDataRow As DataRow
                Dim objDataColumn As DataColumn
                ' Trailing spaces are trimmed from every non-null string column before any
                ' comparison against codes such as Primary.
                For Each objDataTable In objCdsDataSet2.Tables
                    For Each objDataRow In objDataTable.Rows
                        For Each objDataColumn In objDataTable.Columns
                            If objStringType.Equals(objDataColumn.DataType) AndAlso Not objDataRow.IsNull(objDataColumn) Then _
                                objDataRow(objDataColumn) = RTrim(objDataRow(objDataColumn))
                        Next
                    Next
                Next
                Dim objPatientIDTypeRelation As DataRelation = objCdsDataSet2.PatientIDs.ChildRelations(1)
                Dim objCdsPatientIDTypeRow As CdsDataSet.PatientIDType
                Dim objPatientIDRow As CdsDataSet.PatientID
                ' Every LocalGuid identifier gets a fresh GUID, so an imported patient does not
                ' reuse the identity it had in the file. The last HealthNo seen is kept for the
                ' existing-patient check.
                For Each objPatientIDRow In objCdsDataSet2.PatientIDs
                    For Each objCdsPatientIDTypeRow In objPatientIDRow.GetChildRows(objPatientIDTypeRelation)
                        Select Case objCdsPatientIDTypeRow.Code
                            Case "LocalGuid"
                                objPatientIDRow.Identifier = Guid.NewGuid.ToString
                            Case "HealthNo"
                                strHealthNo = objPatientIDRow.Identifier
                        End Select
                    Next
                Next
                Dim objCdsPatientSiteRow As CdsDataSet.PatientSite
                ' Site and role rows are rewritten to this site and the current provider, whatever
                ' the file said.
                For Each objCdsPatientSiteRow In objCdsDataSet2.PatientSites
                    objCdsPatientSiteRow._NameSpace = strDefaultSiteNo
                Next
                Dim objCdsRoleIDsRow As CdsDataSet.RoleID
                For Each objCdsRoleIDsRow In objCdsDataSet2.RoleIDs
                    objCdsRoleIDsRow.Identifier = strRoleID
                Next
                Dim objCdsRoleTypeRow As CdsDataSet.RoleType
                For Each objCdsRoleTypeRow In objCdsDataSet2.RoleTypes
                    objCdsRoleTypeRow.Code = strRoleType
                Next
                Dim objCdsRoleSiteRow As CdsDataSet.RoleSite
                For Each objCdsRoleSiteRow In objCdsDataSet2.RoleSites
                    objCdsRoleSiteRow._NameSpace = strDefaultSiteNo
                Next
                Dim objAddressTypeRelation As DataRelation = objCdsDataSet2.Addresses.ChildRelations(2)
                Dim objCdsAddressRow As CdsDataSet.Address
                Dim objCdsAddressTypeRow As CdsDataSet.AddressType
                strMsg = ""
                ' Deleting an Added row removes it from the table, which breaks a running For
                ' Each. So each pass deletes at most one non-primary address and then restarts,
                ' until a full pass deletes nothing. Each dropped address adds a line to the note
                ' prepended to the patient.
                Dim blnContinue2, blnBreak2 As Boolean 'repeatwhile not permitted
                Do
                    blnContinue2 = False
                    blnBreak2 = False
                    For Each objCdsAddressRow In objCdsDataSet2.Addresses
                        For Each objCdsAddressTypeRow In objCdsAddressRow.GetChildRows(objAddressTypeRelation)
                            If objCdsAddressTypeRow.Code <> "Primary" Then
                                strMsg &= "*** More to do *** (i.e.Non-primary address line dropped.)" & Chr(13) & Chr(10)
                                objCdsAddressRow.Delete()
                                blnContinue2 = True
                                blnBreak2 = True
                                Exit For
                            End If
                        Next
                        If blnBreak2 Then Exit For 'exit for loses latest position of objCdsAddressRow
                    Next
                Loop While blnContinue2 'repeat msgbox not sole statement in repeatwhile
                Dim objCdsPhoneNoRow As CdsDataSet.PhoneNo
                ' Same restart pattern: phones that have neither a non-zero number nor a memo are
                ' removed, one per pass.
                Do
                    blnContinue2 = False
                    For Each objCdsPhoneNoRow In objCdsDataSet2.PhoneNos
                        If (objCdsPhoneNoRow.IsNull("PhoneNo") OrElse objCdsPhoneNoRow.PhoneNo = 0) And _
                            (objCdsPhoneNoRow.IsNull("Memo") OrElse Len(objCdsPhoneNoRow.Memo) = 0) Then
                            objCdsPhoneNoRow.Delete()
                            blnContinue2 = True
                            Exit For
                        End If
                    Next
                Loop While blnContinue2 'repeat msgbox not sole statement in repeatwhile
                ' Numbers the remaining phones in table order, leaving 1 for a primary phone. If
                ' the first phone has a non-Primary type row, the counter is bumped first, so a
                ' first phone typed Home gets 2 and the next gets 3. When the first phone is
                ' Primary, numbering runs 1, 2, 3.
                Dim intSequenceNumber As Integer = 0
                Dim objPhoneNoTypeRelation As DataRelation = objCdsDataSet2.PhoneNos.ChildRelations(0)
                Dim objPhoneNoTypeRow As CdsDataSet.PhoneNoType
                For Each objCdsPhoneNoRow In objCdsDataSet2.PhoneNos
                    If intSequenceNumber = 0 Then
                        For Each objPhoneNoTypeRow In objCdsPhoneNoRow.GetChildRows(objPhoneNoTypeRelation)
                            If objPhoneNoTypeRow.Code <> "Primary" Then intSequenceNumber += 1
                        Next
                    End If
                    intSequenceNumber += 1
                    objCdsPhoneNoRow.SequenceNo = intSequenceNumber
                Next
                ' Attaches the stripped source text to the first patient as an OmdCds row. This
                ' XmlText is what the stylesheet export later merges back in, section by section.
                Dim objCdsOmdCds As CdsDataSet.OmdCds = objCdsDataSet2.OmdCdses.NewOmdCds
                objCdsOmdCds.SetParentRow(objCdsDataSet2.Patients(0))
                objCdsDataSet2.OmdCdses.AddOmdCds(objCdsOmdCds)
                objCdsOmdCds.XmlText = strXmlText
                Dim objCdsPatientRow As CdsDataSet.Patient = objCdsDataSet2.Patients(0)
                ' Notes about dropped addresses go ahead of any notes the file supplied.
                If Len(strMsg) Then objCdsPatientRow.Notes = strMsg & Chr(13) & Chr(10) & objCdsPatientRow.Notes
                Dim blnContinue3 As Boolean
                strMsg = ""
                ' Tries the insert at most twice: once as read, and once more after a health
                ' number with no matching patient has been removed.
                Do
                    blnContinue3 = False
                    ' Inserts copies, so the working dataset stays unchanged for a retry or an
                    ' update. The last argument makes WriteExecute auto-accept warnings and skip
                    ' its validation and record-exists messages.
                    If Not WriteExecute(DataSetEnum.Cds, objCdsDataSet2.Copy, frmMain, Nothing, objCdsDataSet2.Copy, False, , OperationEnum.Insert, , , , True) _
                        AndAlso Len(strHealthNo) Then
                        Dim objPatientDataSet As New PatientsDataSet
                        objPatientDataSet.EnforceConstraints = False
                        Dim objPatientRow As PatientsDataSet.Patient = objPatientDataSet.Patients.NewPatient
                        objPatientDataSet.Patients.AddPatient(objPatientRow)
                        objPatientRow.ModifyRead = "OmdCds"
                        Dim objInPatientIDRow As PatientsDataSet.PatientID = objPatientDataSet.PatientIDs.NewPatientID
                        objInPatientIDRow.SetParentRow(objPatientRow)
                        objPatientDataSet.PatientIDs.AddPatientID(objInPatientIDRow)
                        objInPatientIDRow.Identifier = strHealthNo
                        Dim objInPatientIDType As PatientsDataSet.PatientIDType = objPatientDataSet.PatientIDTypes.NewPatientIDType
                        objInPatientIDType.SetParentRow(objInPatientIDRow)
                        objPatientDataSet.PatientIDTypes.AddPatientIDType(objInPatientIDType)
                        objInPatientIDType.Code = "HealthNo"
                        Dim objInPatientIDSite As PatientsDataSet.PatientIDSite = objPatientDataSet.PatientIDSites.NewPatientIDSite
                        objInPatientIDSite.SetParentRow(objInPatientIDRow)
                        objPatientDataSet.PatientIDSites.AddPatientIDSite(objInPatientIDSite)
                        objInPatientIDSite._NameSpace = strDefaultSiteNo
                        ' Looks up an existing patient by this health number at this site.
                        Dim objOmdCdsDataSet As CdsDataSet = ReadExecute(True, DataSetEnum.TempContact9002, objPatientDataSet, DataSetEnum.Cds, OperationEnum.All, frmMain.Text)
                        ' A match means the imported file is folded into the existing record
                        ' instead of creating a new patient.
                        If objOmdCdsDataSet.Patients.Count Then
                            blnContinue3 = False
                            strMsg &= "*** More to do *** (i.e. Patient already existed.  Display imported Name, Address, Phone, etc.)" & Chr(13) & Chr(10) & Chr(13) & Chr(10)
                            Do
                                blnContinue2 = False
                                blnBreak2 = False
                                ' Removes the imported LocalGuid and ChartNo identifiers one per
                                ' pass, using the restart pattern, and notes each chart number
                                ' removed.
                                For Each objCdsPatientIDRow As CdsDataSet.PatientID In objCdsDataSet2.PatientIDs
                                    For Each objCdsPatientIDTypeRow In objCdsPatientIDRow.GetChildRows(objPatientIDTypeRelation)
                                        Select Case objCdsPatientIDTypeRow.Code
                                            Case "LocalGuid"
                                                objCdsPatientIDRow.Delete()
                                                blnContinue2 = True
                                                blnBreak2 = True
                                                Exit For
                                            Case "ChartNo"
                                                strMsg &= "Chart #=" & objCdsPatientIDRow.Identifier & Chr(13) & Chr(10)
                                                objCdsPatientIDRow.Delete()
                                                blnContinue2 = True
                                                blnBreak2 = True
                                                Exit For
                                        End Select
                                    Next
                                    If blnBreak2 Then Exit For 'exit for loses latest position of objCdsPatientIDRow
                                Next
                            Loop While blnContinue2 'repeat msgbox not sole statement in repeatwhile
                            ' All names, addresses and phone numbers from the file are removed, so
                            ' none of the file's contact rows are written by the update.
                            Do
                                blnContinue2 = False
                                For Each objAlternateCdsNameRow As CdsDataSet.Name In objCdsDataSet2.Names
                                    objAlternateCdsNameRow.Delete()
                                    blnContinue2 = True
                                    Exit For
                                Next
                            Loop While blnContinue2 'repeat msgbox not sole statement in repeatwhile
                            Do
                                blnContinue2 = False
                                For Each objAlternateCdsAddressRow As CdsDataSet.Address In objCdsDataSet2.Addresses
                                    objAlternateCdsAddressRow.Delete()
                                    blnContinue2 = True
                                    Exit For
                                Next
                            Loop While blnContinue2 'repeat msgbox not sole statement in repeatwhile
                            Do
                                blnContinue2 = False
                                For Each objAlternateCdsPhoneNoRow As CdsDataSet.PhoneNo In objCdsDataSet2.PhoneNos
                                    objAlternateCdsPhoneNoRow.Delete()
                                    blnContinue2 = True
                                    Exit For
                                Next
                            Loop While blnContinue2 'repeat msgbox not sole statement in repeatwhile
                            ' Birth date, death date, sex, roster date, Fhn, inactive flag and
                            ' e-mail are taken from the existing patient. The notes combine the
                            ' import message, the file's notes and the existing notes converted by
                            ' FormatRtf.
                            Dim objAlternateCdsPatientRow As CdsDataSet.Patient = objOmdCdsDataSet.Patients(0)
                            objCdsPatientRow.BirthDate = objAlternateCdsPatientRow.BirthDate
                            objCdsPatientRow.DeathDate = objAlternateCdsPatientRow.DeathDate
                            objCdsPatientRow.Sex = objAlternateCdsPatientRow.Sex
                            objCdsPatientRow.RosterDate = objAlternateCdsPatientRow.RosterDate
                            objCdsPatientRow.Fhn = objAlternateCdsPatientRow.Fhn
                            objCdsPatientRow.Inactive = objAlternateCdsPatientRow.Inactive
                            objCdsPatientRow.Email = objAlternateCdsPatientRow.Email
                            objCdsPatientRow.Notes = strMsg & Chr(13) & Chr(10) & objCdsPatientRow.Notes & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                                HeroControl.Report.FormatRtf(objAlternateCdsPatientRow.Notes)
                            ' Updates in place. This call does not set blnNoError, so its warnings
                            ' and errors reach the user.
                            WriteExecute(DataSetEnum.Cds, objCdsDataSet2, frmMain, Nothing, objCdsDataSet2, False, , OperationEnum.Update)
                        Else
                            ' No match: the health number is recorded in the notes with its
                            ' version and end date, its identifier row is deleted, and the loop
                            ' runs the insert again without it.
                            blnContinue3 = True
                            strHealthNo = ""
                            blnBreak2 = False
                            For Each objPatientIDRow In objCdsDataSet2.PatientIDs
                                For Each objCdsPatientIDTypeRow In objPatientIDRow.GetChildRows(objPatientIDTypeRelation)
                                    If objCdsPatientIDTypeRow.Code = "HealthNo" Then
                                        strMsg &= "Invalid Health #=" & objPatientIDRow.Identifier
                                        ' Version and EndDate are read inside empty Try blocks
                                        ' because typed-dataset accessors throw when the column is
                                        ' null; in that case the note simply lacks that part.
                                        Try
                                            strMsg &= " - " & objPatientIDRow.Version
                                        Catch
                                        End Try
                                        Try
                                            strMsg &= " - " & objPatientIDRow.EndDate
                                        Catch
                                        End Try
                                        strMsg &= Chr(13) & Chr(10)
                                        objPatientIDRow.Delete()
                                        objCdsPatientRow.Notes = strMsg & Chr(13) & Chr(10) & objCdsPatientRow.Notes
                                        blnBreak2 = True
                                        Exit For
                                    End If
                                Next
                                If blnBreak2 Then Exit For
                            Next
                        End If
                    End If
                Loop While blnContinue3
                ' Advances the listing started by Dir(strPath & "*.xml").
                strFileName = Dir() 'none dir query is criteria free so has default path, I am local so path still intact
            Loop
            WaitCursor(False)
        End If
        objFolderBrowserDialog.Dispose()

    End Sub
    ''' <summary>
    ''' Creates or truncates ImportEventLog.txt with a two-column header matching the 21-character
    ''' ID padding used by ImportEventLog.
    ''' </summary>
    Private Sub ImportEventLogInit(ByVal strPath As String)

        Dim intFileHandle As Integer = FreeFile()
        FileOpen(intFileHandle, strPath & "ImportEventLog.txt", OpenMode.Output)
        PrintLine(intFileHandle, "Patient ID           Status")
        FileClose(intFileHandle)

    End Sub
    ''' <summary>
    ''' Appends one status row; an empty ID is reported as an unreadable file, naming strFileName.
    ''' </summary>
    Private Sub ImportEventLog(ByVal strPath As String, ByVal strID As String, ByVal strFileName As String)

        Dim intFileHandle As Integer = FreeFile()
        FileOpen(intFileHandle, strPath & "ImportEventLog.txt", OpenMode.Append)
        PrintLine(intFileHandle, strID.PadRight(21) & IIf(Len(strID), "Imported OK.", "File " & strFileName & " unreadable."))
        FileClose(intFileHandle)

    End Sub
    ''' <summary>
    ''' Returns the inner text of the first node matched by the XPath expression, with tabs,
    ''' carriage returns and line feeds removed and the ends trimmed. When nothing matches, the
    ''' function falls through and returns Nothing.
    ''' </summary>
    Private Function ReadNode(ByVal objXmlDocument As Xml.XmlDocument, ByVal strPath As String) As String

        Dim objXmlNode As XmlNode = objXmlDocument.SelectSingleNode(strPath)
        If Not objXmlNode Is Nothing Then
            Return Trim(Replace(Replace(Replace(objXmlNode.InnerText, Chr(9), ""), Chr(13), ""), Chr(10), ""))
        End If
    End Function
    ''' <summary>
    ''' Sets the Deleted column on the first row of the first table and returns the record's Save
    ''' result, so the row is flagged rather than removed locally.
    ''' </summary>
    Public Function DeleteExecute( _
        ByVal objDataSet As DataSet, ByVal objRecord As _Interface.IRecord) As Boolean

        'called when a record requires deletion

        objDataSet.Tables(0).Rows(0)("Deleted") = True
        DeleteExecute = objRecord.Save

    End Function
    ''' <summary>
    ''' The row count converts to Boolean: any non-zero count gives True, and an empty table gives
    ''' False.
    ''' </summary>
    Public Function OkDeleteExecute(ByVal objDataSet As DataSet) As Boolean

        'called before a record is deleted
        'permits deletion if dataset is not empty

        OkDeleteExecute = objDataSet.Tables(0).Rows.Count

    End Function
    ''' <summary>
    ''' Shows the report dialog for strContext, then collects the output destination for the chosen
    ''' print type and runs a ReportWrapper: preview in place, everything else on a new thread.
    ''' blnExit stops the run when a destination dialog is cancelled. After that, Printed is set on
    ''' records that support it, for printer, mail and fax jobs.
    ''' </summary>
    Public Sub PrintExecute(ByVal intPrintType As Integer, ByVal strContext As String, ByVal objRecord As _Interface.IRecord, _
        Optional ByVal dtmBegDate As Date = #12/30/1899#, Optional ByVal dtmEndDate As Date = #12/30/1899#, _
        Optional ByVal strCriteria0 As String = "", Optional ByVal strCriteria1 As String = "", _
        Optional ByVal objProviderDataSet As ProviderDataSet = Nothing)

        Dim blnExit As Boolean
        Dim intPrintCopies As Integer
        Dim objMailMessage As Web.Mail.MailMessage
        Dim objReportViewer As ReportViewer
        Dim strBody As String
        Dim strSubject As String
        Dim strToList As String
        Dim strPathNFile As String
        Dim strPrinterName As String
        Dim strFilter As String

        'build a report file dataset using criterion dataset to permit default writethru
        'does not re-use criterion dataset for export to avoid schema error
        Dim objDataSet As ReportsDataSet = New ReportsDataSet
        ' Constraints are off because the new row starts with only code, description and context
        ' filled.
        objDataSet.EnforceConstraints = False
        Dim objTableRow As ReportsDataSet.Report = objDataSet.Reports.NewReport
        objDataSet.Reports.AddReport(objTableRow)

        'permits recoding without re-programming
        'permits default context to differ from default code
        objTableRow.Code = ""
        objTableRow.Description = ""
        objTableRow.Context = strContext

        Dim objFindReport As New FindReport
        objFindReport.OnContext = True

        'copy dates to permit prepopulation
        If dtmBegDate <> #12/30/1899# Or dtmEndDate <> #12/30/1899# Then
            ' Dates are handed to the dialog only when either differs from #12/30/1899#, the
            ' no-date default of both parameters.
            objFindReport.BegDate = dtmBegDate
            objFindReport.EndDate = dtmEndDate
        End If

        CType(objFindReport, _Interface.IData).DataSet = objDataSet

        'permits other events to access printtype, objdataset.reports[0].code and context
        objFindReport.PrintType = intPrintType

        'to ensure that print type change criteria is only if object qualifies
        'next line requires the below to avoid criterion dataset schema error
        If TypeOf objRecord Is _Interface.IData Then objFindReport.FormDataSet = CType(objRecord, _Interface.IData).DataSet

        If objFindReport.ShowDialog = DialogResult.OK Then

            ' The dialog can hand back a different dataset, so the chosen report's code and
            ' context are read from its first row.
            objDataSet = CType(CType(objFindReport, _Interface.IData).DataSet, ReportsDataSet)
            If Not objDataSet Is Nothing Then
                Application.DoEvents()

                Dim objReportRow As ReportsDataSet.Report = objDataSet.Reports(0)

                Select Case intPrintType
                    ' Printer name and copies come from the per-user key for this report. When no
                    ' printer name is stored there, both values come from the application key
                    ' instead. A missing PrintCopies converts from Nothing to 0.
                    Case HERONote.Printer
                        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey(objReportRow.Context, objReportRow.Code)
                            strPrinterName = objKey.GetValue("PrinterName")
                            intPrintCopies = objKey.GetValue("PrintCopies")
                        End Using
                        If Len(strPrinterName) = 0 Then
                            Using objKey As Microsoft.Win32.RegistryKey = HeroApplication.RegistryKey
                                strPrinterName = objKey.GetValue("PrinterName")
                                intPrintCopies = objKey.GetValue("PrintCopies")
                            End Using
                        End If

                    ' blnExit starts True, so cancelling the e-mail dialog ends the job; only a
                    ' complete entry clears it.
                    Case HERONote.PdfAttachment, HERONote.RtfAttachment
                        blnExit = True
                        Dim blnRetry As Boolean
                        Dim objEmail As New Email
                        objEmail.ProviderDataSet(False) = objProviderDataSet
                        blnRetry = True 'permits re-entry on error
                        ' Reshows the dialog after a missing To address or attachment name. OK
                        ' with both filled builds the message and leaves the loop.
                        Do While blnRetry
                            blnRetry = False
                            If objEmail.ShowDialog = DialogResult.OK Then
                                If Len(objEmail.ToList) = 0 Then
                                    MsgBox("Please specify a To e-mail address.", MsgBoxStyle.Exclamation, CType(objRecord, Form).Text)
                                    blnRetry = True
                                ElseIf Len(Trim(objEmail.Attachment)) = 0 Then
                                    MsgBox("Please specify an attachment name.", MsgBoxStyle.Exclamation, CType(objRecord, Form).Text)
                                    blnRetry = True
                                Else
                                    blnExit = False
                                    objMailMessage = New Web.Mail.MailMessage
                                    objMailMessage.To = objEmail.ToList
                                    ' The sender address comes from the Return registry value when
                                    ' it is set.
                                    Dim strName As String = RegistryKeyLocalMachine.GetValue("Return")
                                    If Len(strName) Then objMailMessage.From = strName
                                    objMailMessage.Cc = objEmail.CcList
                                    objMailMessage.Subject = objEmail.Subject
                                    objMailMessage.Body = objEmail.Body
                                    ' The attachment is rendered into the user's application-data
                                    ' folder under the typed name, and the print type follows the
                                    ' dialog's PDF choice. Name Invoice with PDF ticked gives
                                    ' ...\Invoice.pdf and PdfAttachment, even when RtfAttachment
                                    ' was requested.
                                    strPathNFile = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & _
                                            Path.DirectorySeparatorChar & objEmail.Attachment & IIf(objEmail.PDF, ".pdf", ".rtf")
                                    intPrintType = IIf(objEmail.PDF, HERONote.PdfAttachment, HERONote.RtfAttachment)
                                End If
                            End If
                        Loop
                        objEmail.Dispose()

                    ' Same retry pattern as e-mail, but only a To list is required. Every fax
                    ' renders to a file named $$$ with the chosen extension in the
                    ' application-data folder, and Execute deletes it after sending.
                    Case HERONote.PdfFax, HERONote.RtfFax
                        blnExit = True
                        Dim blnRetry As Boolean
                        Dim objFax As New Fax
                        objFax.ProviderDataSet = objProviderDataSet
                        blnRetry = True 'permits re-entry on error
                        Do While blnRetry
                            blnRetry = False
                            If objFax.ShowDialog = DialogResult.OK Then
                                If Len(objFax.ToList) = 0 Then
                                    MsgBox("Please specify a To fax #.", MsgBoxStyle.Exclamation, CType(objRecord, Form).Text)
                                    blnRetry = True
                                Else
                                    blnExit = False
                                    strToList = objFax.ToList
                                    strSubject = objFax.Subject
                                    strBody = objFax.Body
                                    strPathNFile = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & _
                                            Path.DirectorySeparatorChar & "$$$" & IIf(objFax.PDF, ".pdf", ".rtf")
                                    intPrintType = IIf(objFax.PDF, HERONote.PdfFax, HERONote.RtfFax)
                                End If
                            End If
                        Loop
                        objFax.Dispose()

                    ' Preview loads the viewer form first, so its ReportViewer can be passed to
                    ' the wrapper.
                    Case HERONote.Preview
                        Dim objPrintPreview As New PrintPreview
                        LoadForm(objPrintPreview, Nothing)
                        objReportViewer = objPrintPreview.ReportViewer

                    ' File types pick the save-dialog filter by print type; cancelling the dialog
                    ' sets blnExit.
                    Case HERONote.PdfFile, HERONote.RtfFile, HERONote.Text, HERONote.Excel, HERONote.Xml
                        Dim objSaveFileDialog As New SaveFileDialog
                        Select Case intPrintType
                            Case HERONote.PdfFile
                                strFilter = "PDF files(*.pdf)|*.pdf"
                            Case HERONote.RtfFile
                                strFilter = "RTF files(*.rtf)|*.rtf"
                            Case HERONote.Text
                                strFilter = "Text files(*.txt)|*.txt"
                            Case HERONote.Excel
                                strFilter = "XLS files(*.xls)|*.xls"
                            Case HERONote.Xml
                                strFilter = "XML files(*.xml)|*.xml"
                        End Select
                        objSaveFileDialog.Filter = strFilter
                        If objSaveFileDialog.ShowDialog = DialogResult.OK Then
                            strPathNFile = objSaveFileDialog.FileName
                        Else
                            blnExit = True
                        End If
                        objSaveFileDialog.Dispose()
                End Select

                ' Dates, filter and letterhead are taken from the report dialog, not from this
                ' method's own date parameters.
                If Not blnExit Then
                    Dim objReportWrapper As New ReportWrapper
                    objReportWrapper.Initialize(objReportRow, objRecord, intPrintType, _
                        strPrinterName, intPrintCopies, objReportViewer, strPathNFile, _
                        objFindReport.BegDate, objFindReport.EndDate, objFindReport.Filter, _
                        strCriteria0, strCriteria1, objFindReport.Letterhead, objMailMessage, _
                        strToList, strSubject, strBody)
                    ' Preview runs synchronously, so the wait cursor covers the whole render and
                    ' is cleared in Finally even on error.
                    Select Case intPrintType
                        Case HERONote.Preview
                            WaitCursor(True)
                            Try
                                objReportWrapper.Execute()
                            Catch objException As Exception
                                MsgBox(objException.Message, MsgBoxStyle.Critical, CType(objRecord, Form).Text)
                            Finally
                                WaitCursor(False)
                            End Try
                        Case Else
                            ' Only Preview runs here, under the wait cursor and this Try.
                            ' Every other type runs on a new thread, whose errors are shown as
                            ' the mail branch inside Execute shows its own.
                            Dim objThread As New Thread(Sub()
                                                            Try
                                                                objReportWrapper.Execute()
                                                            Catch objException As Exception
                                                                MsgBox(objException.Message, MsgBoxStyle.Critical)
                                                            End Try
                                                        End Sub)
                            objThread.Start()
                    End Select
                    ' Printed is set right after the job starts, without waiting for the
                    ' background thread. Preview and file types never set it.
                    If TypeOf objRecord Is _Interface.IPrinted Then
                        Select Case intPrintType
                            Case HERONote.PdfAttachment, HERONote.RtfAttachment, HERONote.Printer, HERONote.PdfFax, HERONote.RtfFax
                                CType(objRecord, _Interface.IPrinted).Printed = True
                        End Select
                    End If
                End If
            End If
        End If
        ' Disposed on every path, including a cancelled report dialog.
        objFindReport.Dispose()

    End Sub
    ''' <summary>
    ''' Starts an asynchronous request carrying the same identity and site fields as ReadExecute,
    ''' but with no filter or process ID. Returns True only when BeginExecute was reached without
    ''' throwing. An empty or missing input dataset returns False and starts nothing.
    ''' </summary>
    Public Function ReadAsyncExecute(ByVal objAsyncCallback As AsyncCallback, _
        ByVal intInDataSet As Integer, ByVal objInDataSet As DataSet, ByVal intRetDataSet As Integer, _
        Optional ByVal intOperation As Integer = OperationEnum.All, Optional ByVal strCaption As String = "") As Boolean

        'initializes asynchronous read or previous data with callback to form handler to set datasource etc.

        If Not objInDataSet Is Nothing AndAlso objInDataSet.Tables(0).Rows.Count Then
            Dim objHeroMessage As New HeroMessage
            Dim objDataProcess As New DataProcess
            objHeroMessage.User = Proxy.User
            objHeroMessage.Domain = Proxy.Domain
            objHeroMessage.RoleNos = Proxy.RoleNos
            objHeroMessage.SiteNo = RegistryKeyLocalMachine.GetValue("SiteNo")
            objHeroMessage.Data = New XmlDataDocument(objDataProcess.Compact(objInDataSet))
            objHeroMessage.InDataSet = intInDataSet
            objHeroMessage.RetDataSet = intRetDataSet
            objHeroMessage.Operation = intOperation
            Try 'because error recovery not possible, any proxy error is fatal
                Dim objProxy As New Proxy
                ' The proxy is passed as the async state object, so the callback receives the
                ' instance that started the call.
                objProxy.BeginExecute(objHeroMessage, objAsyncCallback, objProxy)
                ReadAsyncExecute = True
            Catch objException As Exception
                MsgBox(objException.Message, MsgBoxStyle.Critical, strCaption)
            End Try
        End If

    End Function
    ''' <summary>
    ''' Sends a synchronous request and returns the reply loaded into a fresh dataset of the return
    ''' type. That dataset comes back empty when there is no input, and also after an error has been
    ''' shown.
    ''' </summary>
    Public Function ReadExecute(ByVal blnRetry As Boolean, ByVal intInDataSet As Integer, ByVal objInDataSet As DataSet, ByVal intRetDataSet As Integer, _
        Optional ByVal intOperation As Integer = OperationEnum.All, Optional ByVal strCaption As String = "", _
        Optional ByVal strFilter As String = "") As DataSet
        'initializes synchronous read of previous data

        HeroApplication.Action() 'enables abort

        'initializes form data
        ReadExecute = Factory.DataSet(intRetDataSet)

        'ensures no cast error if no record
        ReadExecute.EnforceConstraints = False

        'exits routine if there is no previous data
        If objInDataSet Is Nothing OrElse objInDataSet.Tables(0).Rows.Count = 0 Then Exit Function

        'instantiates message control
        Dim objHeroMessage As New HeroMessage
        Dim objDataProcess As New DataProcess

        'initializes message data
        objHeroMessage.User = Proxy.User
        objHeroMessage.Domain = Proxy.Domain
        objHeroMessage.RoleNos = Proxy.RoleNos
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
            objHeroMessage.SiteNo = objKey.GetValue("SiteNo")
        End Using
        objHeroMessage.Data = New XmlDataDocument(objDataProcess.Compact(objInDataSet))
        objHeroMessage.InDataSet = intInDataSet
        objHeroMessage.RetDataSet = intRetDataSet
        objHeroMessage.Operation = intOperation
        objHeroMessage.Filter = strFilter
        ' One process ID is made before the loop, so every replay of a retried request carries the
        ' same ID.
        If blnRetry Then objHeroMessage.ProcessID = Guid.NewGuid.ToString

        Dim blnRetry1 As Boolean
        Dim objHeroMessage1 As HeroMessage
        Dim objException As Exception
        ' Replays when the reply has no data, whatever blnRetry is set to. It also replays when
        ' blnRetry is set and the exception text contains "operation has time". Any other
        ' exception is shown and ends the loop.
        Do
            blnRetry1 = False
            Try
                objHeroMessage1 = (New Proxy).Execute(objHeroMessage)
                ' The reply XML is read into the typed dataset, and UnClean runs on it before it
                ' is returned.
                If Not objHeroMessage1.Data Is Nothing Then
                    ReadExecute.ReadXml(New XmlNodeReader(objHeroMessage1.Data))
                    objDataProcess.UnClean(ReadExecute)
                Else
                    blnRetry1 = True
                End If
            Catch objException
                If blnRetry And InStr(objException.Message, "operation has time") > 0 Then
                    blnRetry1 = True
                Else
                    MsgBox(objException.Message, MsgBoxStyle.Critical, strCaption)
                End If
            End Try
            'loop is replay, exit is normal end or failure message
        Loop While blnRetry1

    End Function
    ''' <summary>
    ''' Replaces the form's dataset and calls Undo only when the new data has rows and the form is
    ''' not closing; otherwise the form is left as it was.
    ''' </summary>
    Public Sub RefreshExecute(ByVal objDataSet As DataSet, ByVal objRecord As _Interface.IRecord)

        'fetches from message control and refreshes form data
        If objDataSet.Tables(0).Rows.Count AndAlso Not ClosingForm(CType(objRecord, Form)) Then _
            CType(objRecord, _Interface.IData).DataSet = objDataSet : objRecord.Undo()

    End Sub
    ''' <summary>
    ''' Sends a dataset for writing and returns True when the reply carries no warning to stop on.
    ''' Warnings with negative numbers go back through intRetWarningNo and strRetWarning. Other
    ''' warnings are confirmed with the user and the request is resent with that number.
    ''' HeroException errors are handled by kind, and frmFind is disposed on every path.
    ''' </summary>
    Public Function WriteExecute(ByVal intDataSet As Integer, ByVal objLoadDataSet As DataSet, ByVal frmMain As Form, ByVal frmFind As Form, _
        ByRef objDataSet As DataSet, ByRef blnOverRide As Boolean, Optional ByRef strRetValue As String = Nothing, Optional ByVal intOperation As Integer = 0, _
        Optional ByVal blnNoCompact As Boolean = False, Optional ByRef intRetWarningNo As Integer = 0, Optional ByRef strRetWarning As String = Nothing, Optional ByVal blnNoError As Boolean = False) As Boolean

        'writes to or deletes from message controller

        HeroApplication.Action() 'enables abort

        'declares variables
        Dim objDataProcess As New DataProcess
        Dim objHeroMessage As New HeroMessage
        ' Carries any warning number passed in by the caller into the first request.
        objHeroMessage.RetWarningNo = intRetWarningNo

        'initializes message data
        objHeroMessage.User = Proxy.User
        objHeroMessage.Domain = Proxy.Domain
        objHeroMessage.RoleNos = Proxy.RoleNos
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
            objHeroMessage.SiteNo = objKey.GetValue("SiteNo")
        End Using
        ' With blnNoCompact set, the dataset is sent as is rather than through Compact.
        If blnNoCompact Then
            objHeroMessage.Data = New XmlDataDocument(objLoadDataSet)
        Else
            objHeroMessage.Data = New XmlDataDocument(objDataProcess.Compact(objLoadDataSet))
        End If
        objHeroMessage.InDataSet = intDataSet

        'initializes add vs update if no retvalue request
        If objDataSet.Tables(0).Rows.Count Then
            ' The operation defaults to Update when the target dataset has rows, else Insert if
            ' blnOverRide is set, else New_of. The override flag is one-shot and is cleared as it
            ' is used. A non-zero intOperation then replaces the default; the import passes Insert
            ' this way.
            objHeroMessage.Operation = OperationEnum.Update
        ElseIf blnOverRide Then
            blnOverRide = False
            objHeroMessage.Operation = OperationEnum.Insert
        Else
            objHeroMessage.Operation = OperationEnum.New_of
        End If

        'initializes retvalue request
        If intOperation Then objHeroMessage.Operation = intOperation

        'goes to message processing control
        Dim blnExit As Boolean
        Try
            Do
                blnExit = True

                'fetches from message control
                Dim objHeroMessage1 As HeroMessage = (New Proxy).Execute(objHeroMessage)
                ' RetValue goes back to the caller on every pass, whatever the outcome.
                strRetValue = objHeroMessage1.RetValue
                ' RetData and DeleteOk requests ignore warnings and always take the success
                ' branch.
                If intOperation <> OperationEnum.RetData AndAlso _
                   intOperation <> OperationEnum.DeleteOk AndAlso _
                   Len(objHeroMessage1.RetWarning) Then
                    ' Negative warning numbers are handed back without prompting. blnExit stays
                    ' True and the function returns False.
                    If objHeroMessage1.RetWarningNo < 0 Then
                        intRetWarningNo = objHeroMessage1.RetWarningNo
                        strRetWarning = objHeroMessage1.RetWarning
                    Else
                        ' The reply's warning number is copied into the request, so a resend
                        ' carries it.
                        objHeroMessage.RetWarningNo = objHeroMessage1.RetWarningNo
                        ' Answering No exits with False. Answering Yes, or having blnNoError set,
                        ' sets blnExit False, so the loop resends the request.
                        If Not blnNoError AndAlso MsgBoxResult.Yes <> MsgBox( _
                          "WARNING: " & objHeroMessage1.RetWarning & ".  Accept anyway?", _
                        MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, _
                        frmMain.Text) Then _
                            blnExit = True Else blnExit = False
                        Application.DoEvents()
                    End If
                Else

                    'retrieved data from controller
                    objDataSet = objLoadDataSet

                    'cleans unwanted utility column(s)
                    objDataProcess.UnClean(objDataSet)

                    ' On success the caller's objDataSet is replaced by the data that was sent,
                    ' after UnClean; the reply's own data is not read.
                    WriteExecute = True
                End If
            Loop Until blnExit
            'cast fails on active this even if nothing is thrown
        Catch objException As HeroClass.HeroException
            ' RecordExist offers to open the find form with the sent data, unless blnNoError is
            ' set.
            Select Case objException.Number
                Case HeroException.ErrorEnum.RecordExist
                    If Not blnNoError AndAlso MsgBoxResult.Yes = MsgBox("NEW FAILED: Record with same identifier already exists. Find record?", _
                        MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, frmMain.Text) Then
                        objDataProcess.UnClean(objLoadDataSet)
                        Find(objLoadDataSet, frmMain, frmFind)
                    End If
                Case HeroException.ErrorEnum.DuplicateRecord
                    Select Case MsgBox("NEW FAILED: Similar record(s) exist. Find record(s)?", _
                        MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel Or _
                        MsgBoxStyle.Critical, frmMain.Text)
                        Case MsgBoxResult.Yes
                            Find(objLoadDataSet, frmMain, frmFind)
                        Case MsgBoxResult.No
                            ' Choosing No and then confirming sets the caller's override flag and
                            ' saves the main form again. A save that comes back through here with
                            ' that flag sends Insert instead of New_of.
                            If MsgBoxResult.Yes = MsgBox("WARNING: About to create a possible duplicate record. Continue?", _
                                MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, frmMain.Text) Then _
                                blnOverRide = True : CType(frmMain, _Interface.IRecord).Save()
                    End Select
                ' Validation messages are suppressed by blnNoError; any other HeroException kind
                ' is always shown.
                Case HeroException.ErrorEnum.Validation
                    If Not blnNoError Then MsgBox(objException.Message, MsgBoxStyle.Exclamation, frmMain.Text)
                Case Else
                    MsgBox(objException.Message, MsgBoxStyle.Critical, frmMain.Text)
            End Select
        Catch objException As Exception

            ' catch all other exceptions in deployment, since they should not happen
            MsgBox(objException.Message, MsgBoxStyle.Critical, frmMain.Text)
        Finally
            ' frmFind is disposed here even after Find has shown it, so each call needs a form
            ' that has not been disposed.
            If Not frmFind Is Nothing Then frmFind.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Shows the find form prefilled with the rejected data. On OK, the main form is cleared and
    ''' takes the found dataset. Without a find form, nothing happens.
    ''' </summary>
    Private Sub Find(ByVal objDataSet As DataSet, ByVal frmMain As Form, ByVal frmFind As Form)

        If frmFind Is Nothing Then Exit Sub 'general definition
        CType(frmFind, _Interface.IData).DataSet = objDataSet
        'resets dataset to revalidate
        If frmFind.ShowDialog(frmMain) = DialogResult.OK Then _
            CType(frmMain, _Interface.IData).Clear() : _
            CType(frmMain, _Interface.IData).DataSet = CType(frmFind, _Interface.IData).DataSet
    End Sub
End Module
