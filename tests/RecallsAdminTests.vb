Imports System.Windows.Forms
Imports HeroClass
Imports Microsoft.Win32

''' <summary>
''' The test host with the test's user and the machine user that SetupTests logs on as in the Windows group HERO
''' Administrators (Web.config), as a site sets it up.
''' </summary>
Public Class AdminHost
    Inherits ServerHost

    Public Sub New()
        MyBase.New(Copy())
    End Sub

    Private Shared Function Copy() As String
        Dim objDirectory As New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not IO.File.Exists(IO.Path.Combine(objDirectory.FullName, "001_HeroWebService/src/bin/HeroHost.exe"))
            objDirectory = objDirectory.Parent
        End While
        Dim strFrom As String = IO.Path.Combine(objDirectory.FullName, "001_HeroWebService/src")
        Dim strFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(strFolder, "bin"))
        For Each strFile As String In IO.Directory.GetFiles(strFrom).Concat(IO.Directory.GetFiles(IO.Path.Combine(strFrom, "bin")))
            IO.File.Copy(strFile, strFolder & strFile.Substring(strFrom.Length))
        Next
        ' set in the file's text, which stays as the configuration API writes it
        Dim strConfig As String = IO.Path.Combine(strFolder, "Web.config")
        IO.File.WriteAllText(strConfig, IO.File.ReadAllText(strConfig).Replace("key=""Group HERO Administrators"" value=""""", _
            "key=""Group HERO Administrators"" value=""" & Proxy.User & "," & SetupTests.LogOnUser & """"))
        Return strFolder
    End Function
End Class

''' <summary>
''' The administration commands of the File menu from the main window of an administrator (File›Audit, Reorganize),
''' membership, and File›Transmit between the test host as the site and a second host as the FMS.
''' </summary>
Public Class RecallsAdminTests
    Implements IClassFixture(Of AdminHost), IDisposable

    Private ReadOnly mobjHost As AdminHost
    Private ReadOnly mobjClientSite As ClientSite
    Private ReadOnly mfrmMain As PelreNex.HeroApplication
    Private ReadOnly mintSeat As Integer
    Private ReadOnly mobjAnswers As DialogAnswers
    Private mobjAnswer As Func(Of Form, Boolean)

    Public Sub New(ByVal objHost As AdminHost)
        mobjHost = objHost
        mobjClientSite = New ClientSite(objHost.Url)
        Proxy.NetworkCredential = New Net.NetworkCredential(Proxy.User, "")
        mintSeat = ClientStartTests.Seat("INSERT INTO licence (""user"", machine) VALUES (@user, @machine) RETURNING licenceid")
        mobjAnswers = New DialogAnswers(Function(frmForm) mobjAnswer IsNot Nothing AndAlso mobjAnswer(frmForm))
        mfrmMain = ShowMain()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mfrmMain.Dispose()
        mobjAnswers.Dispose()
        Proxy.NetworkCredential = Nothing
        ClientStartTests.Seat("DELETE FROM licence WHERE licenceid = @licenceid", mintSeat)
        mobjClientSite.Dispose()
    End Sub

    ''' <summary>A File menu command, which the administrator's main window has enabled.</summary>
    Private Sub Menu(ByVal strName As String)
        ClickMenu(mfrmMain, strName)
    End Sub

    <Fact>
    Public Sub AuditEditOfASavedPatientIsWrittenToTheChosenFile()
        Dim strLastName As String = "Audit" & Guid.NewGuid.ToString("N").Substring(0, 10)
        Dim frmPatient As Form = TypeNewPatient(mfrmMain, strLastName)
        ' notes of two lines: the file holds the whole edit, not what stands before the line break
        Member(Of PelreNex.TemplateEditor)(Member(Of Control)(frmPatient, "Demographic"), "tpeNotes").Text = "Seen" & vbCrLf & "again"
        With CType(frmPatient, _Interface.IRecord)
            Assert.True(.Compare() AndAlso .Save(), "the patient was not saved")
        End With
        Dim strGuid As String = Nothing
        CType(frmPatient, _Interface.IAudit).LoadInfo(True, False, strGuid, "", "")

        Dim strPathNFile As String = IO.Path.Combine(IO.Path.GetTempPath(), strLastName & ".xml")
        mobjAnswer = Function(frmForm) DialogAnswers.SaveAs(frmForm, strPathNFile)
        Dim dtmEnd As Date = Now.AddSeconds(5)
        Do Until mfrmMain.ActiveMdiChild Is frmPatient Or Now > dtmEnd
            Application.DoEvents()
        Loop
        Menu("mnuFileAuditEdit")
        dtmEnd = Now.AddSeconds(60)
        Do Until IO.File.Exists(strPathNFile) AndAlso New IO.FileInfo(strPathNFile).Length > 0 Or Now > dtmEnd
            Application.DoEvents()
            Threading.Thread.Sleep(300)
        Loop
        Threading.Thread.Sleep(300)
        Dim objAudit As New AuditDataSet
        objAudit.ReadXml(strPathNFile)
        Dim objFile As New Xml.XmlDocument
        objFile.Load(strPathNFile)
        IO.File.Delete(strPathNFile)
        ' the save's edit of its Demographic tab: the patient as the save sent it (the CdsDataSet XML that Past EMR reads),
        ' which the file holds as markup
        Assert.Single(objAudit.Audits)
        Assert.Equal(strLastName, objFile.SelectSingleNode("//Audit/Message/Patient/Name/LastName").InnerText)
        Assert.StartsWith("1970-03-04", objFile.SelectSingleNode("//Audit/Message/Patient/BirthDate").InnerText)
        Assert.Equal(strGuid, Assert.Single(objAudit.Criterias).Identifier)
        Assert.Equal("Demographic", objAudit.Criterias(0).Tag)
        Assert.Empty(mobjAnswers.Messages)
        ' a file that can't be written: the export's error is shown, and the client goes on
        mobjAnswer = Function(frmForm) DialogAnswers.SaveAs(frmForm, "/proc/" & strLastName & ".xml")
        Menu("mnuFileAuditEdit")
        WaitFor(Function() mobjAnswers.Messages.Count > 0)
        Assert.Single(mobjAnswers.Messages)
    End Sub

    <Fact>
    Public Sub ReorganizeSendsItsScriptAndShowsWhatTheDatabaseRefuses()
        Menu("mnuFileReorganize")
        Assert.Equal(2, mobjAnswers.Messages.Count)
        Assert.Contains("DBCC", mobjAnswers.Messages(1))
    End Sub

    ''' <summary>SQL on the site's database (herocms) or the FMS's (herofms), as their administrators set them up; the first value back.</summary>
    Friend Shared Function Sql(ByVal strDataBase As String, ByVal strSql As String, ParamArray objValues() As Object) As Object
        Using objConnection As New Npgsql.NpgsqlConnection("Host=localhost;Username=hero;Password=hero;Database=" & strDataBase), _
              objCommand As New Npgsql.NpgsqlCommand(strSql, objConnection)
            objConnection.Open()
            For intValue As Integer = 0 To objValues.Length - 1
                objCommand.Parameters.AddWithValue("p" & intValue, objValues(intValue))
            Next
            Return objCommand.ExecuteScalar
        End Using
    End Function

    ''' <summary>A database's synchronize row as it is now, and the SQL that puts it back so.</summary>
    Friend Shared Function Restore(ByVal strDataBase As String, ByVal intSynchronizeId As Integer) As Action
        Dim strRow As String = CStr(Sql(strDataBase, "SELECT CAST(row_to_json(s) AS text) FROM synchronize s WHERE synchronizeid = @p0", intSynchronizeId))
        Dim strColumns As String = CStr(Sql(strDataBase, "SELECT string_agg(quote_ident(column_name), ',') FROM information_schema.columns " & _
            "WHERE table_name = 'synchronize' AND is_generated = 'NEVER' AND column_name <> 'synchronizeid'"))
        Return Sub() Sql(strDataBase, "UPDATE synchronize SET (" & strColumns & ") = (SELECT " & strColumns & _
            " FROM json_populate_record(NULL::synchronize, CAST(@p0 AS json))) WHERE synchronizeid = @p1", strRow, intSynchronizeId)
    End Function

    <Fact>
    Public Sub TransmitFromTheMenuSynchronizesTheSiteWithTheFmsEndsAndNothingLicensedStaysSo()
        Using objFms As New AdminHost
            ' the site's record set to its FMS, as Setup does; the FMS's copy of it (same key) leaves the site's FMS settings
            ' and limits as the site has them (-1)
            Dim intSite As Integer = CInt(Sql("herocms", "SELECT min(synchronizeid) FROM synchronize"))
            Dim objRestoreSite As Action = Restore("herocms", intSite), objRestoreFms As Action = Restore("herofms", intSite)
            ' a database update at the FMS, as its administrator adds one
            Dim strScript As String = "SELECT 'Transmit" & Guid.NewGuid.ToString("N") & "'"
            Sql("herofms", "INSERT INTO ""update"" (notes, versionno) VALUES (@p0, 1016)", strScript)
            ' the site's billing at the FMS: a provider of the site whose claims it prepares, an Open bill of the provider and
            ' the ministry's remittance advice paying it
            Dim strSiteNo As String = Guid.NewGuid.ToString("N"), strBillingNo As String = CStr(New Random().Next(100000, 999999))
            Dim strInvoiceNo As String = Left(Guid.NewGuid.ToString("N"), 8)
            Dim objBilling As New ServerTests(objFms) With {.DataBaseName = "herofms"}
            mobjClientSite.SetValue("SiteNo", strSiteNo)
            objBilling.NewProvider(strSiteNo, strBillingNo)
            objBilling.NewInvoice(strBillingNo, strInvoiceNo, "Open")
            objBilling.NewFile(strSiteNo, strBillingNo, "PA" & strBillingNo, "HR4" & "00000000001" & "1" & strBillingNo & "00" & strInvoiceNo & vbCrLf & _
                "HR5" & "00000000001" & "1" & "20261201" & "01" & "A007A" & " " & "003370" & "003370" & " " & vbCrLf)
            Dim strSiteInvoiceNo As String = Nothing, strHealthNo As String = CStr(1000000000L + New Random().Next(1, 99999999))
            Try
                Sql("herocms", "UPDATE synchronize SET fmsurl = @p0, fmswebservice = 'HERO_WebService.asmx', fmsdatabasename = 'herofms' " & _
                    "WHERE synchronizeid = @p1", New Uri(objFms.Url).Authority, intSite)
                Sql("herofms", "UPDATE synchronize SET fmsurl = '-1', fmswebservice = '-1', fmsdatabasename = '-1', fmsisssl = -1, " & _
                    "maxoperator = -1, maxmachine = -1 WHERE synchronizeid = @p0", intSite)
                Using frmMain As PelreNex.HeroApplication = ShowMain()
                    ' a bill of the provider saved at the site: File›New›Patient saved, File›New›Bill for it with one item
                    SetWorkingProvider(frmMain, strBillingNo)
                    Dim ctlDemographic As Object = Member(Of Object)(TypeNewPatient(frmMain, "Transmit" & strInvoiceNo), "Demographic")
                    Member(Of TextBox)(ctlDemographic, "txtHealthNo").Text = strHealthNo
                    Member(Of TextBox)(ctlDemographic, "txtVersion").Text = "CD"
                    Assert.True(PelreNex.HeroApplication.Save(), "the patient was not saved")
                    Dim ctlInvoice As Object = Member(Of Object)(ClientMembers.Menu(frmMain, "mnuFileNewBill"), "Invoice")
                    Dim ctlGrid As PelreNex.Grid = Member(Of PelreNex.Grid)(ctlInvoice, "ctlGrid")
                    ctlGrid.RowCount = 1
                    ctlGrid(0, 0) = Today : ctlGrid(0, 1) = "A007" : ctlGrid(0, 3) = "A" : ctlGrid(0, 7) = 1 : ctlGrid(0, 10) = 33.7D
                    Assert.True(PelreNex.HeroApplication.Save(), "the bill was not saved")
                    strSiteInvoiceNo = Member(Of Label)(ctlInvoice, "lblInvoiceNo").Text
                    ' File›Transmit, Yes to its questions (Bills too), until it releases its button with what it counted
                    Dim mnuTransmit As MenuItem = Member(Of MenuItem)(frmMain, "mnuFileTransmit")
                    Assert.True(mnuTransmit.Enabled, "Transmit is not enabled for a site with an FMS")
                    mnuTransmit.PerformClick()
                    Dim dtmEnd As Date = Now.AddSeconds(120)
                    Do While mnuTransmit.Checked And Now < dtmEnd
                        Application.DoEvents()
                    Loop
                    Assert.False(mnuTransmit.Checked, "the transmission did not end")
                    Assert.Matches("^Transmit: [1-9]\d* sent, [1-9]\d* received$", Member(Of StatusBarPanel)(frmMain, "pnlMessage").Text)
                    Assert.All(mobjAnswers.Messages, Sub(strMessage) Assert.EndsWith("?", strMessage))
                    ' the bill saved with Re-transmit/submit is sent again: the bills step of File›Transmit once more (the site's
                    ' server refuses a new transmission within 90 seconds, so as part of the same one)
                    Member(Of ToolBarButton)(ctlInvoice, "btnReReplicate").Pushed = True
                    Assert.True(PelreNex.HeroApplication.Save(), "the bill was not saved")
                    Dim objProxy As New Proxy With {.Url = mobjHost.Url}
                    objProxy.Execute(New HeroMessage With {.User = Proxy.User, .SiteNo = strSiteNo, .ProcessID = Guid.NewGuid.ToString, _
                        .ReplicateID = Member(Of String)(frmMain, "mstrReplicateID"), .ReplicateCnt = 10, .InDataSet = 15, _
                        .Operation = Operation.TransmizeWriteUpDate})
                End Using
                ' the site has the update once, and what it sent back added none at the FMS
                Assert.Equal(1L, Sql("herocms", "SELECT count(*) FROM ""update"" WHERE notes = @p0", strScript))
                Assert.Equal(1L, Sql("herofms", "SELECT count(*) FROM ""update"" WHERE notes = @p0", strScript))
                ' the site has the FMS's versions and keeps its FMS; the FMS has the site's versions; no licence came of it
                Assert.Equal(New Uri(objFms.Url).Authority, Sql("herocms", "SELECT fmsurl FROM synchronize WHERE fmsversionserver > 0 AND synchronizeid = @p0", intSite))
                Assert.Equal(1L, Sql("herofms", "SELECT count(*) FROM synchronize WHERE siteversionserver > 0 AND synchronizeid = @p0", intSite))
                Assert.Equal(0L, Sql("herocms", "SELECT count(*) FROM synchronize WHERE COALESCE(iscms, 0) + COALESCE(isfhn, 0) + COALESCE(isquery, 0) + COALESCE(isreport, 0) <> 0"))
                ' the FMS prepared the site's claim file when the bills came, its own Open bill and the site's (under the site's
                ' number, one claim header by the health number and the bill's version), and applied the remittance advice it
                ' handed the site; the bill sent again is in the next claim file, and the FMS keeps one copy of it
                Dim strMris() As String = IO.Directory.GetFiles(IO.Path.Combine(objFms.Folder, "App_Data/Mri"), "H" & Chr(64 + Today.Month) & strBillingNo & ".*")
                Array.Sort(strMris)
                Assert.Equal(2, strMris.Length)
                Assert.Contains(strInvoiceNo & "HCPP", IO.File.ReadAllText(strMris(0)))
                For Each strMri As String In strMris
                    Assert.Equal("HEH" & strHealthNo & "CD19700304" & strSiteInvoiceNo.PadRight(8) & "HCPP", Assert.Single(IO.File.ReadAllLines(strMri), _
                        Function(strLine) strLine.StartsWith("HEH") And strLine.Contains(strSiteInvoiceNo.PadRight(8) & "HCPP")).TrimEnd)
                Next
                Assert.Equal(1L, Sql("herofms", "SELECT count(*) FROM invoiceno n JOIN site s USING (invoicenoid) JOIN status USING (invoiceid) " & _
                    "WHERE n.siteinvoiceno = @p0 AND s.namespace = @p1 AND n.submitdate = CURRENT_DATE AND status.code = 'Submitted'", strSiteInvoiceNo, strSiteNo))
                ' the site's bill is sent, so the next transmission does not send it again
                Assert.Equal(True, Sql("herocms", "SELECT replicated FROM invoice JOIN invoiceno USING (invoiceid) WHERE siteinvoiceno = @p0", strSiteInvoiceNo))
                Assert.Equal("Paid", Assert.Single(objBilling.NewInvoice(strBillingNo, strInvoiceNo, Nothing).Statuses).Code)
                Dim strLog As String = IO.File.ReadAllText(IO.Path.Combine(objFms.Folder, "App_Data/Log/Log.txt"))
                Assert.Contains("Mri  - Site # = " & strSiteNo & " Post Execute", strLog)
                Assert.Contains("File - Site # = " & strSiteNo & " Post Execute", strLog)
            Finally
                objRestoreSite()
                objRestoreFms()
                Sql("herocms", "DELETE FROM ""update"" WHERE notes = @p0", strScript)
                Sql("herofms", "DELETE FROM ""update"" WHERE notes = @p0", strScript)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' File›Change Password of a user of this machine who logged on (the LogOn setting): the server checks the old
    ''' password and gives the new one, which the next log on takes; that log on changes it back the same way.
    ''' </summary>
    <Fact>
    Public Sub ChangePasswordFromTheMenuIsTakenByTheNextLogOn()
        Const strUser As String = "herochange" ' made by .ci/run, password herochange
        Dim strTestUser As String = Proxy.User
        mobjClientSite.SetValue("LogOn", True)
        Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\" & strUser).SetValue("SiteWebService", _
            Registry.CurrentUser.OpenSubKey("Software\Soldevo\HEROCMS\" & strTestUser).GetValue("SiteWebService"))
        Proxy.User = strUser
        Dim intSeat As Integer = ClientStartTests.Seat("INSERT INTO licence (""user"", machine) VALUES (@user, @machine) RETURNING licenceid")
        Try
            For Each strPasswords() As String In {New String() {strUser, "new" & strUser}, New String() {"new" & strUser, strUser}}
                Dim lstAnswered As New List(Of String)
                mobjAnswer = Function(frmForm)
                                 Dim blnLogOn As Boolean = TypeOf frmForm Is PelreNex.LogOn
                                 If Application.OpenForms.Cast(Of Form).Any(Function(frmOpen) frmOpen.GetType.Name = "MessageBoxForm") Then Return False
                                 ' asked again (refused): closed
                                 If lstAnswered.Contains(frmForm.Name) Then frmForm.Close() : Return True
                                 lstAnswered.Add(frmForm.Name)
                                 Dim strBoxes() As String = If(blnLogOn, {"txtUserName", "txtPassword"}, {"txtOldPassword", "txtNewPassword", "txtConfirmPassword"})
                                 Dim strTexts() As String = If(blnLogOn, {strUser, strPasswords(0)}, {strPasswords(0), strPasswords(1), strPasswords(1)})
                                 For intBox As Integer = 0 To strBoxes.Length - 1
                                     DialogAnswers.Find(Of TextBox)(frmForm, strBoxes(intBox)).Text = strTexts(intBox)
                                 Next
                                 frmForm.BeginInvoke(New Action(AddressOf DialogAnswers.Find(Of Button)(frmForm, If(blnLogOn, "cmdOk", "cmdOK")).PerformClick))
                                 Return True
                             End Function
                mobjAnswers.Messages.Clear()
                Using frmMain As PelreNex.HeroApplication = ShowMain()
                    Assert.Empty(mobjAnswers.Messages)
                    Member(Of MenuItem)(frmMain, "mnuFileChangePassword").PerformClick()
                End Using
                Assert.Equal("NOTE:  The application will now be immediately exited.", Assert.Single(mobjAnswers.Messages))
            Next
        Finally
            Proxy.User = strTestUser
            Proxy.NetworkCredential = New Net.NetworkCredential(Proxy.User, "")
            ClientStartTests.Seat("DELETE FROM licence WHERE licenceid = @licenceid", intSeat)
            Registry.CurrentUser.DeleteSubKeyTree("Software\Soldevo\HEROCMS\" & strUser, False)
        End Try
    End Sub

    <Fact>
    Public Sub MembershipOfASavedPatientIsKeptInThePortalStoreAndAShortPasswordIsRefused()
        Dim strHealthNo As String = CStr(1000000000L + New Random().Next(1, 99999999))
        Dim frmPatient As Form = TypeNewPatient(mfrmMain, "Portal" & strHealthNo)
        Dim ctlDemographic As Object = Member(Of Object)(frmPatient, "Demographic")
        Member(Of TextBox)(ctlDemographic, "txtHealthNo").Text = strHealthNo
        Member(Of TextBox)(ctlDemographic, "txtEmail").Text = "ann@example.com"
        With CType(frmPatient, _Interface.IRecord)
            Assert.True(.Compare() AndAlso .Save(), "the patient was not saved")
        End With

        ' the Demographic toolbar's Membership: OK with a short password, then with a good one
        Dim objPasswords As New Queue(Of String)({"abc", "pw" & Right(strHealthNo, 6)})
        mobjAnswer = Function(frmForm)
                         If frmForm.GetType.Name <> "Membership" OrElse objPasswords.Count = 0 OrElse _
                             Application.OpenForms.Cast(Of Form).Any(Function(frmOpen) frmOpen.GetType.Name = "MessageBoxForm") Then Return False
                         DialogAnswers.Find(Of TextBox)(frmForm, "txtPassword").Text = objPasswords.Dequeue()
                         frmForm.BeginInvoke(New Action(AddressOf DialogAnswers.Find(Of Button)(frmForm, "cmdOK").PerformClick))
                         Return True
                     End Function
        Dim cmdMembership As Action = Sub() GetType(ToolBar).GetMethod("OnButtonClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke( _
            Member(Of ToolBar)(ctlDemographic, "tlbMain"), New Object() {New ToolBarButtonClickEventArgs(Member(Of ToolBarButton)(ctlDemographic, "btnMembership"))})
        Dim strConfig As String = IO.Path.Combine(mobjHost.Folder, "Web.config")
        Dim bytConfig() As Byte = IO.File.ReadAllBytes(strConfig)
        cmdMembership()
        Assert.Equal("Password must be at least 4 characters long.  Please try again.", Assert.Single(mobjAnswers.Messages))
        ' the server's Web.config, its connection string filled for the account and emptied again, is as it was
        Assert.Equal(bytConfig, IO.File.ReadAllBytes(strConfig))
        ' the patient's portal account, by health number, with the e-mail, and the password kept as a hash
        Assert.Equal("ann@example.com", Sql("herocms", "SELECT email FROM membership WHERE username = @p0", strHealthNo))
        Dim strHash As String = CStr(Sql("herocms", "SELECT password FROM membership WHERE username = @p0", strHealthNo))
        Assert.DoesNotContain(Right(strHealthNo, 6), strHash)
        ' again, with another e-mail: the account takes the new password and e-mail
        Member(Of TextBox)(ctlDemographic, "txtEmail").Text = "ann@example.org"
        objPasswords.Enqueue("pw" & Left(strHealthNo, 6))
        cmdMembership()
        Assert.Equal("ann@example.org", Sql("herocms", "SELECT email FROM membership WHERE username = @p0", strHealthNo))
        Assert.NotEqual(strHash, Sql("herocms", "SELECT password FROM membership WHERE username = @p0", strHealthNo))
        Assert.Single(mobjAnswers.Messages)
    End Sub

End Class
