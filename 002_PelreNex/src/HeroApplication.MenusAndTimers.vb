' Handles the main form's menu commands, its background timers and its unhandled-exception prompt.
' Database maintenance and backup send SQL text through HeroClass.Proxy, and the About box and the
' audit export build small request DataSets for Utility.ReadExecute. Default, refresh and undo
' commands act on the active MDI child only when it implements the matching HeroClass._Interface
' contract. View toggles keep each toolbar button, its menu check and a registry value in step.
' The reset commands delete per-user registry subtrees and then exit.
Partial Public Class HeroApplication
  Inherits System.Windows.Forms.Form

  Private Sub mnuFileReorganize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileReorganize.Click

    Dim objMessage As HeroClass.HeroMessage

    ' WaitCursor(False) sits after the Try block and the Catch swallows the exception, so the
    ' cursor is restored whether or not Execute fails.
    If MsgBoxResult.Yes = MsgBox("Are you sure you want to reorganize the database?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Reorganize") Then
      WaitCursor(True)

      objMessage = New HeroClass.HeroMessage
      objMessage.Operation = HeroClass.Operation.TransmizeSql
      ' The GO lines split the script into batches. Any "]" in the database name is doubled so
      ' that the name stays one bracketed identifier.
      objMessage.Command = "DBCC CHECKDB" & vbCrLf & _
                           "GO" & vbCrLf & _
                           "EXEC ReIndexAll" & vbCrLf & _
                           "GO" & vbCrLf & _
                           "DBCC CHECKDB" & vbCrLf & _
                           "GO" & vbCrLf & _
                           "DBCC SHRINKDATABASE([" & Replace(HeroClass.Proxy.SiteDataBaseName, "]", "]]") & "] , 10)" & vbCrLf & _
                           "GO" & vbCrLf
      ' Each CR/LF pair is sent as the literal text "/r/n", so the command travels as a single
      ' line.
      objMessage.Command = Replace(objMessage.Command, vbCrLf, "/r/n")
      Try
        objMessage = (New HeroClass.Proxy).Execute(objMessage)

      Catch objException As Exception
        ' An error whose text contains "operation has time" is not shown to the user. Any other
        ' error is reported as critical.
        If InStr(objException.Message, "operation has time") <= 0 Then
          MsgBox(objException.Message, MsgBoxStyle.Critical, Me.Text)
        End If
      End Try

      WaitCursor(False)
    End If

  End Sub

  Private Sub mnuFileBackup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileBackup.Click

    Dim objMessage As HeroClass.HeroMessage
    Dim objException As Exception

    If MsgBoxResult.Yes = MsgBox("Are you sure you want to do a backup at the server?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Backup") Then
      WaitCursor(True)

      objMessage = New HeroClass.HeroMessage
      objMessage.Operation = HeroClass.Operation.TransmizeSql
      ' The name goes into both a bracketed identifier and a quoted path, so "]" and "'" are
      ' escaped separately. With SiteNo 7 the backup file is ".\<name>.7.BAK". WITH INIT
      ' overwrites any earlier backup sets in that file.
      objMessage.Command = "BACKUP DATABASE [" & Replace(HeroClass.Proxy.SiteDataBaseName, "]", "]]") & "] TO DISK = '.\" & Replace(HeroClass.Proxy.SiteDataBaseName, "'", "''") & "." & Replace(CStr(RegistryKeyLocalMachine.GetValue("SiteNo")), "'", "''") & ".BAK' WITH INIT" & vbCrLf & _
                           "GO" & vbCrLf
      ' Line breaks are encoded the same way as in the reorganize command.
      objMessage.Command = Replace(objMessage.Command, vbCrLf, "/r/n")
      Try
        objMessage = (New HeroClass.Proxy).Execute(objMessage)

      Catch objException
        If InStr(objException.Message, "operation has time") <= 0 Then
          MsgBox(objException.Message, MsgBoxStyle.Critical, Me.Text)
        End If
      End Try

      WaitCursor(False)
    End If

  End Sub

  Private Sub munFileChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileChangePassword.Click

    Dim objChangePassword As Form

    ' ShowDialog does not dispose the form when it closes, so the form is disposed explicitly
    ' after the dialog returns.
    objChangePassword = New ChangePassword
    objChangePassword.ShowDialog()
    objChangePassword.Dispose()

  End Sub

  Private Sub mnuFileUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileUpdate.Click

    Dim strSiteUrl As String
    Dim intIndex As Integer
    Dim strSiteWebService As String
    Dim strUrl As String

    If MsgBoxResult.Ok = MsgBox("Are you sure you want to exit and update the application?", MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, Me.Text) Then
      strSiteUrl = RegistryKeyLocalMachine.GetValue("SiteUrl")

      strSiteWebService = RegistryKeyApplication.GetValue("SiteWebService")
      ' Only the part before the first "/" of the web service setting is kept. For example,
      ' "HEROWebService/Service.asmx" becomes "HEROWebService".
      intIndex = InStr(strSiteWebService, "/")
      If intIndex > 0 Then strSiteWebService = Mid$(strSiteWebService, 1, intIndex - 1)

      strUrl = "http" & IIf(RegistryKeyLocalMachine.GetValue("SiteIsSsl"), "s", "") & "://" & _
               IIf(Len(strSiteUrl) <> 0, strSiteUrl, "localhost") & "/" & _
               IIf(Len(strSiteWebService) <> 0, strSiteWebService, "HEROWebService") & _
               "/HEROCMS.msi"

      ' The URL is handed to the shell, and the application exits right after it.
      Process.Start(strUrl)
      Application.Exit()
    End If

  End Sub

  Private Sub mnuFileDataPortExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileDataPortExport.Click

    Utility.DataPortExport(Me)

  End Sub

  Private Sub mnuFileDataPortImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileDataPortImport.Click

    Utility.DataPortImport(Me)

  End Sub

  ''' <summary>
  ''' Each export menu item differs only in the code it passes to PrintSub.
  ''' </summary>
  Private Sub mnuFileExportPdf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExportPdf.Click

    PrintSub(4)

  End Sub

  Private Sub mnuFileExportRtf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExportRtf.Click

    PrintSub(5)

  End Sub

  Private Sub mnuFileExportText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExportText.Click

    PrintSub(6)

  End Sub

  Private Sub mnuFileExportXls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExportXls.Click

    PrintSub(7)

  End Sub

  Private Sub mnuFileExportXml_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExportXml.Click

    PrintSub(8)

  End Sub

  Private Sub mnuFileClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileClose.Click

    ' Does nothing when no child window is open.
    If MyBase.ActiveMdiChild IsNot Nothing Then MyBase.ActiveMdiChild.Close()

  End Sub

  Private Sub mnuFileExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click

    Me.Close()

  End Sub

  Private Sub mnuEditUndo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditUndo.Click

    ' When Compare returns True, the user must confirm before Undo runs. Otherwise Undo runs
    ' without a prompt.
    If TypeOf MyBase.ActiveMdiChild Is HeroClass._Interface.IRecord Then
      If DirectCast(MyBase.ActiveMdiChild, HeroClass._Interface.IRecord).Compare() Then
        If MsgBoxResult.Ok = MsgBox("Are you sure you want to undo changes?", MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, MyBase.ActiveMdiChild.Text) Then
          DirectCast(MyBase.ActiveMdiChild, HeroClass._Interface.IRecord).Undo()
        End If
      Else
        DirectCast(MyBase.ActiveMdiChild, HeroClass._Interface.IRecord).Undo()
      End If
    End If

  End Sub

  Private Sub mnuEditSetDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditSetDefault.Click

    DefaultSub(True, False)

  End Sub

  Private Sub mnuEditFromPatientDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditFromPatientDefault.Click

    DefaultSub(True, True)

  End Sub

  Private Sub mnuEditClearDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditClearDefault.Click

    DefaultSub(False, False)

  End Sub

  ''' <summary>
  ''' Sets or clears the default for the active child's current field and stores it in that child's
  ''' site registry key. The child's SetDefault reports the table, column and value, and returns a
  ''' message when it cannot act.
  ''' </summary>
  Private Sub DefaultSub(ByVal blnSet As Boolean, ByVal blnFromPatientIn As Boolean)

    Dim strMessage As String
    Dim blnFromPatient As Boolean
    Dim objValue As Object
    Dim strTableName, strColumnName As String

    If TypeOf MyBase.ActiveMdiChild Is HeroClass._Interface.IDefault Then
      ' The request flag is copied so that its value after SetDefault can be compared with what
      ' was asked. A from-patient request only succeeds if the flag comes back unchanged.
      blnFromPatient = blnFromPatientIn
      strMessage = DirectCast(MyBase.ActiveMdiChild, HeroClass._Interface.IDefault).SetDefault(blnSet, blnFromPatient, strTableName, strColumnName, objValue)
      ' The test passes when the message is empty and the request was either not from-patient or
      ' kept its flag. For example, with set=True, from-patient=True, column "Dose" and an
      ' unchanged flag, the value is written under "DosePatient"-style naming, that is,
      ' "DoseFromPatient".
      If ((blnFromPatientIn = blnFromPatient) Or Not blnFromPatientIn) And Len(strMessage) = 0 Then
        If blnSet Then
          Using objKey As Microsoft.Win32.RegistryKey = Me.RegistryKeySite(strTableName, MyBase.ActiveMdiChild)
            objKey.SetValue(strColumnName & IIf(blnFromPatientIn, "FromPatient", ""), objValue)
          End Using
        Else
          Using objKey As Microsoft.Win32.RegistryKey = Me.RegistryKeySite(strTableName, MyBase.ActiveMdiChild)
            ' Clearing stores an empty string under the plain column name. Whether the
            ' "FromPatient" entry is also cleared depends on the flag as it comes back from
            ' SetDefault, not on the request.
            objKey.SetValue(strColumnName, "")
          End Using
          If blnFromPatient Then
            Using objKey As Microsoft.Win32.RegistryKey = Me.RegistryKeySite(strTableName, MyBase.ActiveMdiChild)
              objKey.SetValue(strColumnName & "FromPatient", False)
            End Using
          End If
        End If
      Else
        ' A changed from-patient flag means the document has no from-patient defaults. Otherwise
        ' SetDefault's message is taken as the list of fields to position on.
        strMessage = IIf(((blnFromPatientIn = blnFromPatient) Or Not blnFromPatientIn), "Please position on one of fields " & strMessage & ".", "No [Default from Patient]'s for this document")
      End If
    Else
      strMessage = "No defaults for this document"
    End If

    ' The message box title comes from the active child, or from this form when no child is open.
    If Len(strMessage) <> 0 Then MsgBox(strMessage, MsgBoxStyle.Exclamation, If(MyBase.ActiveMdiChild, Me).Text)

  End Sub

  Private Sub mnuViewRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewRefresh.Click

    If TypeOf MyBase.ActiveMdiChild Is HeroClass._Interface.IRecord Then
      WaitCursor(True)
      DirectCast(MyBase.ActiveMdiChild, HeroClass._Interface.IRecord).Refresh()
      WaitCursor(False)
    End If

  End Sub

  Private Sub mnuViewTreeView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewTreeView.Click

    ' Each view toggle flips its button, mirrors that state in the menu check, saves it under this
    ' form's registry key and then re-lays out the form.
    btnViewTreeView.Pushed = Not btnViewTreeView.Pushed
    mnuViewTreeView.Checked = btnViewTreeView.Pushed
    Using objKey As Microsoft.Win32.RegistryKey = RegistryKey(Me)
      objKey.SetValue(TreeViewVisible, btnViewTreeView.Pushed)
    End Using
    AdjustDisplay()

  End Sub

  Private Sub mnuViewAction_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewAction.Click

    btnViewAction.Pushed = Not btnViewAction.Pushed
    mnuViewAction.Checked = btnViewAction.Pushed
    Using objKey As Microsoft.Win32.RegistryKey = RegistryKey(Me)
      objKey.SetValue(ActionVisible, btnViewAction.Pushed)
    End Using
    AdjustDisplay()

  End Sub

  Private Sub mnuViewStatus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewStatus.Click

    btnViewStatus.Pushed = Not btnViewStatus.Pushed
    mnuViewStatus.Checked = btnViewStatus.Pushed
    Using objKey As Microsoft.Win32.RegistryKey = RegistryKey(Me)
      objKey.SetValue(StatusVisible, btnViewStatus.Pushed)
    End Using
    AdjustDisplay()

  End Sub

  Private Sub mnuViewColorAllItems_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewColorAllItems.Click

    btnViewColorAllItems.Pushed = Not btnViewColorAllItems.Pushed
    mnuViewColorAllItems.Checked = btnViewColorAllItems.Pushed
    Using objKey As Microsoft.Win32.RegistryKey = RegistryKey(Me)
      objKey.SetValue(ColorAllItems, btnViewColorAllItems.Pushed)
    End Using

    ' Active-item colouring depends on all-item colouring. Turning all-item colouring off disables
    ' and unchecks the active-item button and menu item. Turning it back on only re-enables them.
    If btnViewColorAllItems.Pushed = False Then
      btnViewColorActiveItems.Enabled = False : btnViewColorActiveItems.Pushed = False : mnuViewColorActiveItems.Enabled = False : mnuViewColorActiveItems.Checked = False
    Else
      btnViewColorActiveItems.Enabled = True : mnuViewColorActiveItems.Enabled = True
    End If

  End Sub

  Private Sub mnuViewColorActiveItems_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewColorActiveItems.Click

    btnViewColorActiveItems.Pushed = Not btnViewColorActiveItems.Pushed
    mnuViewColorActiveItems.Checked = btnViewColorActiveItems.Pushed
    Using objKey As Microsoft.Win32.RegistryKey = RegistryKey(Me)
      objKey.SetValue(ColorActiveItems, btnViewColorActiveItems.Pushed)
    End Using

  End Sub

  Private Sub mnuViewResetDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewResetDefault.Click

    If MsgBoxResult.Ok = MsgBox("Are you sure you want to reset the defaults throughout the application and exit?", MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, Me.Text) Then
      Try
        ' The Catch is empty, so a missing subtree, for example after an earlier reset, does not
        ' stop the exit. The same holds for the three resets that follow.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Soldevo\HEROCMS\Default\" & HeroClass.Proxy.User & "\")
      Catch
      End Try
      Application.Exit()
    End If

  End Sub

  Private Sub mnuViewResetFormSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewResetFormSize.Click

    If MsgBoxResult.Ok = MsgBox("Are you sure you want to reset the form sizes throughout the application and exit?", MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, Me.Text) Then
      Try
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Soldevo\HEROCMS\FormLayout\" & HeroClass.Proxy.User & "\")
      Catch
      End Try
      Application.Exit()
    End If

  End Sub

  Private Sub mnuViewResetGridLayout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewResetGridLayout.Click

    If MsgBoxResult.Ok = MsgBox("Are you sure you want to reset the grid layouts throughout the application and exit?", MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, Me.Text) Then
      Try
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Soldevo\HEROCMS\GridLayout\" & HeroClass.Proxy.User & "\")
      Catch
      End Try
      Application.Exit()
    End If

  End Sub

  Private Sub mnuViewReportPrinterOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewReportPrinterOption.Click

    If MsgBoxResult.Ok = MsgBox("Are you sure you want to reset the print options throughout the application and exit?", MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, Me.Text) Then
      Try
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Soldevo\HEROCMS\ReportPrinter\" & HeroClass.Proxy.User & "\")
      Catch
      End Try
      Application.Exit()
    End If

  End Sub

  Private Sub mnuWindowCascade_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWindowCascade.Click

    LayoutMdi(MdiLayout.Cascade)

  End Sub

  Private Sub mnuWindowHorizontal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWindowHorizontal.Click

    LayoutMdi(MdiLayout.TileHorizontal)

  End Sub

  Private Sub mnuWindowVertical_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWindowVertical.Click

    LayoutMdi(MdiLayout.TileVertical)

  End Sub

  Private Sub mnuWindowArrange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWindowArrange.Click

    LayoutMdi(MdiLayout.ArrangeIcons)

  End Sub

  Private Sub mnuHelpAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click

    Dim strMessage As String
    Dim objSynchronizeDataSet, objSynchronizeReadDataSet As HeroClass.SynchronizeDataSet
    Dim objSite As HeroClass.SynchronizeDataSet.Site
    Dim objSynchronize As HeroClass.SynchronizeDataSet.Synchronize

    ' FormatVersionAndBuild(3.04, True, True) gives " (Ver. 3.00) Build - 04".
    strMessage = ParentCaption & Me.FormatVersionAndBuild(3.04D, True, True) & " (c) 2002 - 2008 - All rights reserved"

    objSynchronizeDataSet = New HeroClass.SynchronizeDataSet
    ' Constraints are off so that the Synchronize row and its child Site row can be added before
    ' their other columns are filled.
    objSynchronizeDataSet.EnforceConstraints = False
    objSynchronize = objSynchronizeDataSet.Synchronizes.NewSynchronize
    objSynchronizeDataSet.Synchronizes.AddSynchronize(objSynchronize)
    objSite = objSynchronizeDataSet.Sites.NewSite
    objSite.SetParentRow(objSynchronize)
    objSynchronizeDataSet.Sites.AddSite(objSite)
    ' The namespace "*" is set on the single Site row as the request criterion.
    objSite._NameSpace = "*"

    WaitCursor(True)
    objSynchronizeReadDataSet = Utility.ReadExecute(False, 2001, objSynchronizeDataSet, 2001, 19, Me.Text, "")
    WaitCursor(False)

    For Each objSynchronize In objSynchronizeReadDataSet.Synchronizes
      ' A row whose FmsVersionClient is 0 adds nothing, so the box can show only the caption line.
      If objSynchronize.FmsVersionClient <> 0 Then
        strMessage = strMessage & vbCrLf & vbCrLf & FormatVersionAndBuild(objSynchronize.FmsVersionClient, True, False) & " client available at FMS"
        strMessage = strMessage & vbCrLf & vbCrLf & FormatVersionAndBuild(objSynchronize.SiteVersionServer, True, False) & " server running"
        strMessage = strMessage & vbCrLf & FormatVersionAndBuild(objSynchronize.FmsVersionServer, True, False) & " server available at FMS"
        strMessage = strMessage & vbCrLf & vbCrLf & FormatVersion("0000", objSynchronize.SiteVersionDataBase) & " database running at server"
        strMessage = strMessage & vbCrLf & FormatVersion("0000", objSynchronize.FmsVersionDataBase) & " database available at FMS"
        strMessage = strMessage & vbCrLf & vbCrLf & FormatVersion("0000.000", objSynchronize.SiteVersionClientToSite) & " Client/Site messaging running at server"
        strMessage = strMessage & vbCrLf & FormatVersion("0000.000", objSynchronize.FmsVersionClientToSite) & " Client/Site messaging available at FMS"
        strMessage = strMessage & vbCrLf & vbCrLf & FormatVersion("0000.000", objSynchronize.SiteVersionSiteToFms) & " Site/FMS messaging running at server"
        strMessage = strMessage & vbCrLf & FormatVersion("0000.000", objSynchronize.FmsVersionSiteToFms) & " Site/FMS messaging available at FMS"
        strMessage = strMessage & vbCrLf & vbCrLf & "Last transmission to FMS at " & objSynchronize.SynchronizeDate
      End If
    Next

    MsgBox(strMessage, MsgBoxStyle.OkOnly, ParentCaption)

  End Sub

  ''' <summary>
  ''' Wraps a formatted number. For example, "0000" with 12 gives "(Ver. 0012)", and "0000.000" with
  ''' 1.5 gives "(Ver. 0001.500)".
  ''' </summary>
  Private Function FormatVersion(ByVal strFormat As String, ByVal decValue As Decimal) As String

    FormatVersion = "(Ver. " & Format(decValue, strFormat) & ")"

  End Function

  ''' <summary>
  ''' Splits a decimal at the "." of its two-place form. The integer part becomes the version,
  ''' always shown with ".00", and the two fraction digits become the build. When blnSpace is False,
  ''' strSpace stays Nothing, which concatenates as no text.
  ''' </summary>
  Private Function FormatVersionAndBuild(ByVal decValue As Decimal, ByVal blnBuild As Boolean, ByVal blnSpace As Boolean) As String

    Dim intIndex As Integer
    Dim strBuild As String
    Dim strVersion As String
    Dim strSpace As String

    If blnSpace Then strSpace = New String(" "c, 1)

    Dim strFormat As String
    strFormat = Trim(Format(decValue, "#0.00"))
    intIndex = InStr(strFormat, ".")
    strVersion = Mid$(strFormat, 1, intIndex - 1) & ".00"
    strBuild = Mid$(strFormat, intIndex + 1)
    FormatVersionAndBuild = strSpace & "(Ver. " & strVersion & ")" & _
                            IIf(blnBuild, " Build - " & strBuild, "")

  End Function

#Region "Audit Wrapper Class"

  ''' <summary>
  ''' Holds the arguments of one audit query and writes its result to a file. Initialize must be
  ''' called before Execute, because Execute reads only the stored fields.
  ''' </summary>
  Private Class AuditWrapper

    Private mstrModifyRead As String
    Private mstrIdentifier As String
    Private mstrTag As String
    Private mstrFileName As String
    Private mstrCaption As String

    Public Sub Initialize(ByVal strModifyRead As String, _
                          ByVal strIdentifier As String, _
                          ByVal strTag As String, ByVal strFileName As String, ByVal strCaption As String)

      mstrModifyRead = strModifyRead
      mstrIdentifier = strIdentifier
      mstrTag = strTag
      mstrFileName = strFileName
      mstrCaption = strCaption

    End Sub

    Public Sub Execute()

      Dim intFileNumber As Integer
      Dim objSynchronizeDataSet, objSynchronizeReadDataSet As HeroClass.AuditDataSet
      Dim objAudit As HeroClass.AuditDataSet.Audit
      Dim objCriteria As HeroClass.AuditDataSet.Criteria
      Dim objDataProcess As HeroClass.DataProcess
      Dim objMemoryStream As System.IO.MemoryStream
      Dim objXmlTextWriter As System.Xml.XmlTextWriter
      Dim objStreamReader As System.IO.StreamReader

      objSynchronizeDataSet = New HeroClass.AuditDataSet
      objSynchronizeDataSet.EnforceConstraints = False
      ' The request holds one Audit row with one Criteria child, carrying the stored ModifyRead,
      ' Identifier and Tag values.
      objAudit = objSynchronizeDataSet.Audits.NewAudit
      objSynchronizeDataSet.Audits.AddAudit(objAudit)
      objAudit.ModifyRead = mstrModifyRead
      objCriteria = objSynchronizeDataSet.Criterias.NewCriteria
      objCriteria.SetParentRow(objAudit)
      objSynchronizeDataSet.Criterias.AddCriteria(objCriteria)
      objCriteria.Identifier = mstrIdentifier
      objCriteria.Tag = mstrTag

      objMemoryStream = New System.IO.MemoryStream
      ' Passing Nothing as the encoding makes XmlTextWriter write UTF-8.
      objXmlTextWriter = New System.Xml.XmlTextWriter(objMemoryStream, Nothing)

      objSynchronizeReadDataSet = Utility.ReadExecute(True, 2007, objSynchronizeDataSet, 2007, 19, mstrCaption, "")

      objDataProcess = New HeroClass.DataProcess
      ' The returned DataSet is passed through DataProcess.Clean before it is serialized without
      ' its schema.
      objDataProcess.Clean(objSynchronizeReadDataSet)
      objSynchronizeReadDataSet.WriteXml(objXmlTextWriter, Data.XmlWriteMode.IgnoreSchema)
      ' The stream is rewound so the reader starts at the first byte written.
      objMemoryStream.Position = 0
      objStreamReader = New System.IO.StreamReader(objMemoryStream)
      intFileNumber = FreeFile()
      ' OpenMode.Output replaces any existing file at that path.
      FileOpen(intFileNumber, mstrFileName, OpenMode.Output)
      ' The whole stream is written, line breaks inside values included.
      ' &lt; and &gt; in text come back as raw < and >, while &amp; stays escaped.
      PrintLine(intFileNumber, Replace(Replace(objStreamReader.ReadToEnd(), "&lt;", "<"), "&gt;", ">"))
      FileClose(intFileNumber)
      objMemoryStream.Close()

    End Sub

  End Class

#End Region

  Private Sub objAutoLockSessionTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles objAutoLockSessionTimer.Tick

    ' Locks only while the lock button is enabled. With a limit of 15, a tick 15 or more minutes
    ' after mdtmActionDate locks the session.
    If btnLockSession.Enabled And Now.Subtract(mdtmActionDate).TotalMinutes >= mintAutoLockSession Then
      LockSession()
    End If

  End Sub

  Private Sub objLicenceTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objLicenceTimer.Tick

    ' The timer is stopped for the duration of the check. Later runs use a 30,000 ms (30 second)
    ' interval.
    objLicenceTimer.Stop()
    objLicenceTimer.Interval = 30000

    ' A minimized window skips the check and only restarts the timer. After a check is sent, this
    ' handler does not restart the timer.
    If Me.WindowState <> FormWindowState.Minimized Then
      Dim objLicenceDataSet As HeroClass.LicenceDataSet
      Dim objLicence As HeroClass.LicenceDataSet.Licence

      objLicenceDataSet = New HeroClass.LicenceDataSet
      objLicenceDataSet.EnforceConstraints = False
      objLicence = objLicenceDataSet.Licences.NewLicence
      objLicenceDataSet.Licences.AddLicence(objLicence)
      objLicence.User = HeroClass.Proxy.User
      objLicence.Machine = Environment.MachineName

      ' A check that can not be sent ends the application, as a refused one does.
      If Not Utility.ReadAsyncExecute(AddressOf ProxyLicenceCallBack, 2009, objLicenceDataSet, 2009, 19, Me.Text) Then Application.Exit()
    Else
      objLicenceTimer.Start()
    End If

  End Sub

  Private Sub objReplicateTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objReplicateTimer.Tick

    ' Stopping first keeps the tick from firing again while ProxyReplicateCallBack runs. It is
    ' called directly with no async result, and this handler does not restart the timer.
    objReplicateTimer.Stop()
    ProxyReplicateCallBack(Nothing)

  End Sub

  Private Sub objStatusTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles objStatusTimer.Tick

    pnlDate.Text = Today
    ' The "hh:mm tt" format gives 12-hour time, for example "02:05 PM".
    pnlTime.Text = Format(Now, "hh:mm tt")

  End Sub

  ''' <summary>
  ''' Its signature matches a thread-exception handler. The exit prompt appears only when the
  ''' message text equals the one immediately before it.
  ''' </summary>
  Private Sub UnHandledException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)

    MsgBox("An unhandled exception occurred.  If it continues, contact SOLDEVO Inc. support." & vbCrLf & vbCrLf & _
           "EXCEPTION:  " & e.Exception.Message & vbCrLf & vbCrLf & _
           e.Exception.StackTrace, MsgBoxStyle.Critical, Me.Text)
    If mstrUnhandledException = e.Exception.Message Then
      If MsgBoxResult.Ok = MsgBox("The unhandled exception has been repeated.  Do you want to immediately exit the application?", MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, Me.Text) Then
        Application.Exit()
      End If
    End If
    ' Only the latest message is kept, so errors that alternate between two messages never trigger
    ' the exit prompt.
    mstrUnhandledException = e.Exception.Message

  End Sub

  ''' <summary>
  ''' Takes an IAsyncResult, the same shape as the asynchronous proxy callbacks.
  ''' </summary>
  Private Delegate Sub ProxyInvoke(ByVal objAsyncResult As System.IAsyncResult)

  ''' <summary>
  ''' Values run from 0 in declaration order.
  ''' </summary>
  Private Enum TreeViewImageIndex
    NotSelected
    Selected
    Patients
    Appointments
    Bills
    Payments
    Cds
    Lists
  End Enum

  ''' <summary>
  ''' Separator entries take up positions too, so each later value counts them. For example,
  ''' FilePrint is 7.
  ''' </summary>
  Private Enum ToolBarIndex
    FileNew
    FileOpen
    FileList
    Separator0
    FileCopy
    FileDelete
    Separator1
    FilePrint
    Separator2
    FileClose
    Separator3
    EditUndo
    Separator4
    ViewRefresh
    Separator5
    Transmit
    Separator6
    ViewTreeView
    ViewAction
    ViewStatus
    Separator7
    ColorAllItems
    ColorActiveItems
    Separator8
    FileLockSession
    Separator9
    FileProvider
  End Enum

  ''' <summary>
  ''' Values follow declaration position, not the numbers in the names. Separator3 is 17 even though
  ''' no Separator2 exists.
  ''' </summary>
  Private Enum ActionBarIndex
    NewPatient
    NewAppointment
    NewBill
    NewPayment
    NewEncounter
    NewRx
    NewRequisition
    NewTask
    NewReferral
    NewAttachment
    Separator0
    OpenPatient
    OpenAppointment
    OpenBill
    OpenPayment
    Separator1
    OpenProvider
    Separator3
    ListPatient
    ListAppointment
    ListBill
    ListPayment
    ListEncounter
    ListRx
    ListLab
    Separator4
    ListRecall
    ListTask
    ListReferral
    ListAttachment
    ListFile
  End Enum

End Class
