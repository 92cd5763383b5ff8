Imports System.Configuration
Imports System.Web.Configuration

''' <summary>
''' Each Execute call handles one incoming message. It either forwards the whole message to a
''' configured site server or runs it here against the database through HeroClass.DataProcess.
''' Per-database settings and transmission state live in a shared cache reached through the default
''' property, and the instance fields only mirror that cache for the current call.
''' </summary>
Public Class Process
  ''' <summary>
  ''' Shared by all instances and requests. It is created on the first write through the default
  ''' property as a synchronized list, and every key in it is prefixed with the current database
  ''' name.
  ''' </summary>
  Private Shared mobjSortedList As SortedList
  Private mblnFmsIsSsl As Boolean
  Private mblnSiteIsSsl As Boolean
  Private mstrDataBaseName, mstrFmsUrl, mstrFmsDataBaseName, mstrFmsWebService As String
  Private mstrSiteUrl, mstrSiteDataBaseName, mstrSiteWebService As String
  Private mstrSiteUserName, mstrSitePassWord As String
  Private mstrFmsUserName, mstrFmsPassWord, mstrFmsDomain As String
  Private mblnNoRasDisconnect, mblnNoAuditRead As Boolean
  ''' <summary>
  ''' The client's UTC hour offset minus this server's. It is set only for messages that pass
  ''' through the version checks and stays 0 on a new instance otherwise; reads pass its negation as
  ''' their offset.
  ''' </summary>
  Private mintUtcOffSet As Integer
  ''' <summary>
  ''' Set by Init and compared against incoming message versions, so Init must run before any
  ''' Execute; until then every one of these values is 0. Because they are shared, the last Init
  ''' call wins for every instance.
  ''' </summary>
  Private Shared mdecVersionClient, mdecVersionServer, mdecVersionClientToSite, mdecVersionSiteToFms As Decimal
  Private Shared mintVersionDataBase As Integer
  ''' <summary>
  ''' Appends one timestamped line to the file named by the "Log File" setting. An empty or Nothing
  ''' operation writes nothing, which the plug-in runner relies on to keep empty data sets out of
  ''' the log. A free file number is taken and closed within the call, so no file stays open between
  ''' calls.
  ''' </summary>
  Public Shared Sub Log(ByVal strOperation As String, strSiteNo As String, ByVal strData As String)
    If Len(strOperation) Then
      Dim intFileNum As Integer = FreeFile()
      FileOpen(intFileNum, Setting("Log File"), OpenMode.Append)
      PrintLine(intFileNum, Now & ": " & strOperation.PadRight(4) & " - Site # = " & strSiteNo & " " & strData)
      FileClose(intFileNum)
    End If
  End Sub
  ''' <summary>A file or folder setting (Web.config appSettings), relative to the web folder; its folder is made when missing.</summary>
  Friend Shared Function Setting(ByVal strKey As String) As String
    ' Example: with the application at C:\Web\ and a setting of "Logs\", the result is
    ' C:\Web\Logs\. Outside a web host the application path is Nothing, so the setting stays
    ' relative to the current directory.
    Setting = IO.Path.Combine(If(System.Web.HttpRuntime.AppDomainAppPath, ""), ConfigurationManager.AppSettings(strKey))
    ' Appending "x" makes GetDirectoryName return the folder itself when the setting ends in a
    ' separator ("Logs\" gives ...\Logs) and the file's folder otherwise ("Logs\a.log" gives
    ' ...\Logs). Either way, the folder exists before anyone writes to it.
    IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Setting & "x"))
  End Function
  ''' <summary>
  ''' The application's Web.config as its file holds it now, whose Save changes only what was set. (Mono's
  ''' WebConfigurationManager.OpenWebConfiguration hands out ASP.NET's own copy, and its Save writes each section that
  ''' ASP.NET has read only as far as it was changed there, dropping the rest of the file.)
  ''' </summary>
  Private Shared Function OpenWebConfiguration(ByVal strApplicationPath As String) As System.Configuration.Configuration
    ' Maps the given virtual path onto the physical application folder as an application root, so
    ' the configuration opened is the file on disk.
    Dim objMap As New WebConfigurationFileMap
    objMap.VirtualDirectories.Add(strApplicationPath, New VirtualDirectoryMapping(System.Web.HttpRuntime.AppDomainAppPath, True))
    Return WebConfigurationManager.OpenMappedWebConfiguration(objMap, strApplicationPath)
  End Function
  ''' <summary>
  ''' Stores the version numbers that the version gates in Execute, UpDate, VersionSite and
  ''' VersionFms compare against or stamp on outgoing rows.
  ''' </summary>
  Public Shared Sub Init(ByVal decVersionClient As Decimal, _
    ByVal decVersionServer As Decimal, _
    ByVal decVersionClientToSite As Decimal, _
    ByVal decVersionSiteToFms As Decimal, _
    ByVal intVersionDataBase As Integer)

    mdecVersionClient = decVersionClient
    mdecVersionServer = decVersionServer
    mdecVersionClientToSite = decVersionClientToSite
    mdecVersionSiteToFms = decVersionSiteToFms
    mintVersionDataBase = intVersionDataBase
  End Sub
  ''' <summary>
  ''' Maps the message's operation and data sets onto reads, writes, audits, plug-in runs and
  ''' transmission round trips, and returns a reply message. A HeroException raised anywhere inside
  ''' becomes a SoapException whose text is "Number:Message"; any other exception is wrapped in a
  ''' HeroException.
  ''' </summary>
  Public Function Execute(ByVal strApplicationPath As String, _
    ByVal objUser As System.Security.Principal.IPrincipal, _
    ByVal objInMessage As HeroClass.HeroMessage) As HeroClass.HeroMessage
    Dim objRetMessage As New HeroClass.HeroMessage
    Try
      ' keep database name for duration of page
      mstrDataBaseName = objInMessage.DataBaseName
      ' The fallback applies only when the message names no database and no Site URL is
      ' configured: first the "Site DB" setting, then the fixed name. With a Site URL configured,
      ' the name stays as the message sent it.
      If Len(mstrDataBaseName) = 0 AndAlso Len(ConfigurationManager.AppSettings("Site URL")) = 0 Then
        mstrDataBaseName = ConfigurationManager.AppSettings("Site DB")
        If Len(mstrDataBaseName) = 0 Then
          mstrDataBaseName = "HEROCMS"
        End If
      End If
      ' Reloads the cached settings when they are flagged for reload, on the first call for this
      ' database, or whenever the reply asks for the Site data set. Afterwards the instance fields
      ' hold the current values.
      LoadConfigAndSynchronize(objInMessage.RetDataSet = HeroClass.DataSet.Site) 'load config AppSettings w/ values

      ' A configured Site URL turns this server into a pass-through. The whole message goes to
      ' that server, and none of the local processing below runs.
      If Len(mstrSiteUrl) Then
        ' if to site pass thru
        objRetMessage = PassThruExecute(objInMessage)
      Else
        Dim objInDS As DataSet
        ' objInDS stays Nothing when the message carries no data or its reply data set is
        ' Disconnect.
        If objInMessage.Data Is Nothing = False And Not objInMessage.RetDataSet = HeroClass.DataSet.Disconnect Then
          'read dataset definition for the in message
          objInDS = HeroClass.Factory.DataSet(CType(objInMessage.InDataSet, HeroClass.DataSet))
          ' Constraints are off so that XML holding only part of a set of related tables can still
          ' be loaded.
          objInDS.EnforceConstraints = False
          objInDS.ReadXml(New Xml.XmlNodeReader(objInMessage.Data))
        End If

        'set data process object
        Dim objDP As New HeroClass.DataProcess
        objDP.StringDictionary = Me("StringDictionary")
        objDP.DataBaseName = mstrDataBaseName
        objDP.User = objInMessage.User
        objDP.Domain = objInMessage.Domain
        objDP.RoleNos = objInMessage.RoleNos
        ' Operations with no incoming data set (InDataSet 0) are typed by the data set they ask
        ' for instead.
        objDP.MessageType = IIf(objInMessage.InDataSet <> 0, objInMessage.InDataSet, objInMessage.RetDataSet)
        objDP.Operation = objInMessage.Operation

        ' Site and Disconnect replies skip the UTC offset, the invalid-database gate and both
        ' version checks.
        If objInMessage.RetDataSet <> HeroClass.DataSet.Site And objInMessage.RetDataSet <> HeroClass.DataSet.Disconnect Then
          'utc off set difference between server and client 
          mintUtcOffSet = objInMessage.UtcOffSet - System.TimeZone.CurrentTimeZone.GetUtcOffset(Now).Hours

          'change dates from client to server time
          objDP.AdjustUtc(objInDS, mintUtcOffSet)

          'check for invalid databases
          If objInMessage.InDataSet <> HeroClass.DataSet.Synchronize And _
            objInMessage.InDataSet <> HeroClass.DataSet.FmsTransaction Then
            ' While UpDate has marked the database version invalid, only the four transmission
            ' operations listed get through, so a site can still finish an exchange with the FMS.
            ' Every other operation is refused with the message below.
            Select Case objInMessage.Operation
              Case HeroClass.Operation.TransmizeRead, HeroClass.Operation.TransmizeBatch, _
                HeroClass.Operation.TransmizeUpDateSiteDate, HeroClass.Operation.TransmizeWriteUpDate
                ' ok to do last transaction against invalid databases on fms
              Case Else
                If Me("VersionDataBaseInvalid") Then
                  Throw New HeroClass.HeroException(HeroClass.HeroException.ErrorEnum.General, _
                      "Please do a transmission to the FMS to update the database and then exit the application.", _
                      Nothing)
                End If
            End Select

            'check version compatibility
            Select Case objInMessage.Operation
              ' Only major versions are compared. Decimal.Truncate keeps the integer part, so 8.6
              ' and 8.9 match while 9.0 and 8.9 do not. Site-to-FMS operations are checked against
              ' the site-to-FMS version; every other operation is checked against the
              ' client-to-site version.
              Case HeroClass.Operation.TransmizeWrite, HeroClass.Operation.TransmizeUpDateSiteDate
                If Decimal.Truncate(objInMessage.Version) <> Decimal.Truncate(mdecVersionSiteToFms) Then
                  Throw New HeroClass.HeroException(HeroClass.HeroException.ErrorEnum.General, _
                    "Site message major version (" & objInMessage.Version & ") does not equal FMS message major version (" & mdecVersionSiteToFms & ").", _
                    Nothing)
                End If
              Case Else
                If Decimal.Truncate(objInMessage.Version) <> Decimal.Truncate(mdecVersionClientToSite) Then
                  Throw New HeroClass.HeroException(HeroClass.HeroException.ErrorEnum.General, _
                    "Client message major version (" & objInMessage.Version & ") does not equal server message major version (" & mdecVersionClientToSite & ")." & vbCrLf & _
                    "Please issue menu item /File/Update to update the client software.", _
                    Nothing)
                End If
            End Select
          End If
        End If

        'switch on message operation type
        Select Case objInMessage.Operation
          ' Write operations. A ConfigSite write also flags the cache for reload, which takes
          ' effect at the next LoadConfigAndSynchronize.
          Case HeroClass.Operation.ChangePassWord, HeroClass.Operation.Delete, _
              HeroClass.Operation.Write, HeroClass.Operation.Update, _
              HeroClass.Operation.Add, HeroClass.Operation.Insert, _
              HeroClass.Operation.AuditAdd, HeroClass.Operation.TransmizeAdd, _
              HeroClass.Operation.TransmizeDelete, HeroClass.Operation.TransmizeUpDate
            If objInMessage.InDataSet = HeroClass.DataSet.ConfigSite Then
              'reload configuration 
              Me("ReLoadConfig") = True
            End If
            'switch on message in dataset
            Select Case objInMessage.InDataSet
              ' This data set carries a ChangePasswordDataSet. The change is made on the Windows
              ' account of the calling user, not in the database.
              Case HeroClass.DataSet.DefaultValue
                'update windows password
                Dim objDataEntry As System.DirectoryServices.DirectoryEntry
                Try
                  objDataEntry = New System.DirectoryServices.DirectoryEntry
                  objDataEntry.Path = "WinNT://" & Replace(objUser.Identity.Name, "\", "/")

                  Dim strOldPassWord, strNewPassWord As String
                  ' When several rows are sent, the last row's passwords are the ones used.
                  For Each objChangePassword As HeroClass.ChangePasswordDataSet.ChangePassword In CType(objInDS, HeroClass.ChangePasswordDataSet).ChangePasswords
                    strOldPassWord = HeroClass.Proxy.Decrypt(objChangePassword.OldPassword)
                    strNewPassWord = HeroClass.Proxy.Decrypt(objChangePassword.NewPassword)
                  Next
                  objDataEntry.Invoke("ChangePassword", strOldPassWord, strNewPassWord)
                Catch objException As Exception
                  Throw New HeroClass.HeroException(HeroClass.HeroException.ErrorEnum.General, _
                  "Could not change password.  Could be invalid Old Password, blank New Password, or operation not permitted.", _
                  Nothing)
                End Try
              ' Membership writes alternate with the Web.config. When the HEROCMS connection
              ' string is empty, it is filled from FetchDataString and saved. When it is already
              ' set, the user is created or updated through the ASP.NET Membership API and the
              ' string is cleared again.
              Case HeroClass.DataSet.MemberShip
                'update security
                Try
                  'determine if ASPNETDB connection string name exists
                  Dim objWebConfig As System.Configuration.Configuration = OpenWebConfiguration(strApplicationPath)
                  Dim strSql = objWebConfig.ConnectionStrings.ConnectionStrings("HEROCMS").ConnectionString
                  If Len(strSql) Then
                    'yes ASPNETDB connection string name exists
                    objDP.UnClean(objInDS)
                    Dim strEMail, strPassWord, strName As String
                    For Each objMemberShip As HeroClass.MembershipDataSet.Membership In CType(objInDS, HeroClass.MembershipDataSet).Memberships
                      strName = objMemberShip.UserName
                      strPassWord = HeroClass.Proxy.Decrypt(objMemberShip.Password)
                      strEMail = objMemberShip.EMail
                    Next
                    ' Only the last Membership row is applied. An unknown user name is created
                    ' with that row's password and e-mail.
                    Dim objMembershipUser As System.Web.Security.MembershipUser = System.Web.Security.Membership.GetUser(strName)
                    If objMembershipUser Is Nothing Then
                      'new user
                      System.Web.Security.Membership.CreateUser(strName, strPassWord, strEMail)
                    Else
                      'change password
                      objMembershipUser.UnlockUser()
                      ' ResetPassword produces a fresh password that serves as the old one, so the
                      ' new password is set without knowing the current one. UnlockUser runs first
                      ' so that a locked-out account can be changed too.
                      objMembershipUser.ChangePassword(objMembershipUser.ResetPassword, strPassWord)
                      objMembershipUser.Email = strEMail
                      System.Web.Security.Membership.UpdateUser(objMembershipUser)
                    End If
                    ' Emptied after use, and the save below writes the empty string back.
                    strSql = ""
                  Else
                    ' The string DataProcess reports is stored, so the next Membership write finds
                    ' the connection string set and takes the Membership API path.
                    strSql = objDP.FetchDataString
                  End If
                  objWebConfig.ConnectionStrings.ConnectionStrings("HEROCMS").ConnectionString = strSql
                  objWebConfig.Save()
                Catch objException As System.Exception
                  Throw New HeroClass.HeroException(HeroClass.HeroException.ErrorEnum.General, objException.Message, objException)
                End Try
              Case Else
                ' The general write path. AuditWrite adds audit rows to the incoming data set
                ' before Write, so they reach the database in the same write. AuditPatient then
                ' writes its own AuditDataSet. RetValue and the warnings come back from
                ' DataProcess.
                objDP.RetWarningNo = objInMessage.RetWarningNo
                AuditWrite(objInMessage, objInDS)
                objDP.Write(objInDS)
                AuditPatient(objInMessage, objInDS)
                objRetMessage.RetValue = objDP.RetValue
                objRetMessage.RetWarning = objDP.RetWarning
                objRetMessage.RetWarningNo = objDP.RetWarningNo
            End Select

          ' Read operations. With a ProcessID, repeated calls from one transmission session share
          ' a single read. The first call runs it and stores the result under the ID, calls
          ' arriving while it runs wait ten seconds, and a later call returns a copy of the stored
          ' result and removes the entry.
          Case HeroClass.Operation.AuditRead, HeroClass.Operation.Query, HeroClass.Operation.TransmizeQuery
            objDP.Filter = objInMessage.Filter
            Users.Assign(objInDS, objInMessage.User)
            Dim objRetDS As DataSet = HeroClass.Factory.DataSet(CType(objInMessage.RetDataSet, HeroClass.DataSet))
            objRetDS.EnforceConstraints = False
            Dim strProcessID As String = objInMessage.ProcessID
            If Len(strProcessID) Then
              'handle client web site reentrant calls to site and site to fms during tramsmission sessions
              Dim objSortedList As SortedList = Me("ProcessIDs")
              If FirstEntry(objSortedList, strProcessID) Then
                'first entry
                Try
                  ' The first entry's Read result is only stored here, not put in the reply; the
                  ' data reaches the caller through a later call with the same ProcessID.
                  objDP.Read(objInDS, objRetDS, , 0 - mintUtcOffSet)
                  objSortedList(strProcessID) = New ProcessInfo(objRetDS, Nothing)
                Catch objException As Exception
                  Dim objHeroException As New HeroClass.HeroException(HeroClass.HeroException.ErrorEnum.General, objException.Message, objException)
                  ' A failed read is stored as well, so the later call rethrows the same
                  ' HeroException instead of reading again.
                  objSortedList(strProcessID) = New ProcessInfo(Nothing, objHeroException)
                  Throw objHeroException
                End Try
              Else
                ' Nothing marks a read still in progress, because FirstEntry adds the key with a
                ' Nothing value.
                If objSortedList(strProcessID) Is Nothing Then
                  'hold this thread until process call complete  
                  Threading.Thread.Sleep(10000)
                Else
                  'second entry
                  Dim objProcessInfo As ProcessInfo = objSortedList(strProcessID)
                  If objProcessInfo.DataSet IsNot Nothing Then
                    objRetDS = objProcessInfo.DataSet.Copy()
                    ' An empty result goes back as an XML document holding only a Root element.
                    If objRetDS.Tables(0).Rows.Count Then
                      objRetMessage.Data = New Xml.XmlDataDocument(objRetDS)
                    Else
                      Dim objXmlDataDocument As New Xml.XmlDataDocument(objRetDS)
                      objXmlDataDocument.LoadXml("<Root></Root>")
                      objRetMessage.Data = objXmlDataDocument
                    End If
                  Else
                    Throw objProcessInfo.HeroException
                  End If
                  objSortedList.Remove(strProcessID)
                End If
              End If
            Else
              objRetMessage.Data = objDP.Read(objInDS, objRetDS, , 0 - mintUtcOffSet)
            End If
            ' For Code replies, a True from Users.Read rebuilds the reply data from objRetDS.
            If objInMessage.RetDataSet = HeroClass.DataSetType.Code AndAlso Users.Read(objInDS, objRetDS) Then
              objRetMessage.Data = New Xml.XmlDataDocument(objRetDS.Copy)
            End If
            ' Synchronize replies are stamped with this server's version and then serialized
            ' again.
            If objInMessage.RetDataSet = HeroClass.DataSet.Synchronize Then
              'return server version and date to client
              For Each objSynchronize As HeroClass.SynchronizeDataSet.Synchronize In CType(objRetDS, HeroClass.SynchronizeDataSet).Synchronizes
                objSynchronize.SiteVersionServer = mdecVersionServer
              Next
              objRetMessage.Data = New Xml.XmlDataDocument(objRetDS.Copy)
            End If
            ' Reads are audited only for AuditRead operations that returned data and rows, and
            ' only when NoAuditRead is off or the reply is the Site data set.
            If objRetMessage.Data Is Nothing = False And _
                ((mblnNoAuditRead = False Or objInMessage.RetDataSet = HeroClass.DataSet.Site) And _
                objRetDS.Tables(0).Rows.Count <> 0 And _
                objInMessage.Operation = HeroClass.Operation.AuditRead) Then
              AuditRead(objInMessage, objInDS, objRetDS, objDP)
            End If

          ' One batch exchange with the FMS in three calls. First the local synchronize record is
          ' sent as TransmizeUpDateSiteDate. Then the clock is checked and what the FMS returns is
          ' written here. Finally it is sent back with RetDataSet Null, so the FMS only writes and
          ' returns no data.
          Case HeroClass.Operation.TransmizeBatch
            ' ReplicateID refuses a second transmission session for this database within 90
            ' seconds, before any FMS call is made.
            ReplicateID(objInMessage)
            'call ferry.transmizeread()
            Dim objFmsDS As New HeroClass.SynchronizeDataSet
            objFmsDS.EnforceConstraints = False
            Dim objInProcessMessage As New HeroClass.HeroMessage
            objInProcessMessage.Data = objDP.TransmitRead(objFmsDS)
            objInProcessMessage.SiteNo = objInMessage.SiteNo
            objInProcessMessage.InDataSet = objInMessage.RetDataSet
            objInProcessMessage.RetDataSet = objInMessage.RetDataSet
            objInProcessMessage.Operation = HeroClass.Operation.TransmizeUpDateSiteDate

            'call process.execute(transmizeupdatesitedate) on fms
            Dim objOutProcessMessage As HeroClass.HeroMessage = FmsExecute(objInProcessMessage)

            'call ferry.transmizewrite()
            objFmsDS = New HeroClass.SynchronizeDataSet
            objFmsDS.EnforceConstraints = False
            objFmsDS.ReadXml(New Xml.XmlNodeReader(objOutProcessMessage.Data))
            ' With True, VersionSite throws when the FMS time and this server's clock differ by
            ' more than 10 minutes, so nothing is written on a clock mismatch.
            VersionSite(objFmsDS, True)
            objDP.Write(objFmsDS)

            'call ferry.transmizeupdate()
            objInProcessMessage.Data = New Xml.XmlDataDocument(objFmsDS)
            ' Stamped again without the clock check before the rows go back to the FMS.
            VersionSite(objFmsDS, False)
            objInProcessMessage.RetDataSet = HeroClass.DataSet.Null
            FmsExecute(objInProcessMessage)

          ' Pushes local data to the FMS in batches until the requested ReplicateCnt is reached or
          ' TransmitRead has nothing more to send. Nothing is sent while the database is marked
          ' invalid.
          Case HeroClass.Operation.TransmizeWriteUpDate
            ReplicateID(objInMessage)

            If Not CBool(Me("VersionDataBaseInvalid")) Then
              Dim objOutProcessMessage As New HeroClass.HeroMessage
              objOutProcessMessage.SiteNo = objInMessage.SiteNo
              objOutProcessMessage.ProcessID = objInMessage.ProcessID
              objOutProcessMessage.InDataSet = objInMessage.InDataSet
              objOutProcessMessage.Operation = HeroClass.Operation.TransmizeWrite
              ' Example: from a reply count of 0, a request for 500 with batches of 200 counts
              ' 200, 400, 600 and stops after the third batch, so the total can pass the requested
              ' count.
              While objRetMessage.ReplicateCnt < objInMessage.ReplicateCnt
                Dim objInProcessDS As DataSet = HeroClass.Factory.DataSet(CType(objInMessage.InDataSet, HeroClass.DataSet))
                objInProcessDS.EnforceConstraints = False
                objOutProcessMessage.Data = objDP.TransmitRead(objInProcessDS)
                If objOutProcessMessage.Data Is Nothing Then
                  Exit While
                End If
                ' The data set's plug-in runs once per ProcessID. The first pass runs it; later
                ' passes find the finished entry and skip it.
                Call Me.Execute(objInMessage.ProcessID, objInMessage.InDataSet, objInMessage.Operation, objInProcessDS, Nothing)
                FmsExecute(objOutProcessMessage)
                ' Rows are marked Replicated only after the FMS call returns, so a failed send
                ' leaves them unmarked. Data sets without that column are not written back.
                If objInProcessDS.Tables(0).Columns.Contains("Replicated") Then
                  For Each objDataRow As DataRow In objInProcessDS.Tables(0).Rows
                    objDataRow.Item("Replicated") = True
                  Next
                  objDP.Write(objInProcessDS)
                End If
                objRetMessage.ReplicateCnt += objInProcessDS.Tables(0).Rows.Count
              End While
            End If

          ' Pulls FMS data in batches. Each request also carries the previous batch back, and a
          ' final call with RetDataSet Null returns the last batch without asking for another.
          Case HeroClass.Operation.TransmizeRead
            ReplicateID(objInMessage)
            ' A Disconnect request only hangs up the dial-up connection.
            If objInMessage.RetDataSet = HeroClass.DataSet.Disconnect Then
              Disconnect()
            ElseIf Not CBool(Me("VersionDataBaseInvalid")) Or _
                objInMessage.RetDataSet = HeroClass.DataSet.UpDate Then
              ' While the database version is invalid, only a pull of the UpDate data set is
              ' allowed.
              Dim objOutProcessMessage As New HeroClass.HeroMessage
              objOutProcessMessage.SiteNo = objInMessage.SiteNo
              objOutProcessMessage.ProcessID = objInMessage.ProcessID
              objOutProcessMessage.InDataSet = objInMessage.RetDataSet
              objOutProcessMessage.RetDataSet = objInMessage.RetDataSet
              objOutProcessMessage.Operation = HeroClass.Operation.TransmizeUpDateSiteDate

              Dim objInProcessMessage As HeroClass.HeroMessage
              While objRetMessage.ReplicateCnt < objInMessage.ReplicateCnt
                ' On the first pass the request carries no data. From the second pass on, it
                ' carries the batch just written, as set at the end of the loop.
                objInProcessMessage = FmsExecute(objOutProcessMessage)
                If objInProcessMessage.Data Is Nothing Then
                  Exit While
                End If
                Dim objInProcessDS As DataSet = HeroClass.Factory.DataSet(CType(objInMessage.RetDataSet, HeroClass.DataSet))
                objInProcessDS.EnforceConstraints = False
                objInProcessDS.ReadXml(New Xml.XmlNodeReader(objInProcessMessage.Data))
                Call Me.Execute(objInMessage.ProcessID, objInMessage.RetDataSet, objInMessage.Operation, objInProcessDS, objInMessage.SiteNo)
                objDP.Write(objInProcessDS)
                objRetMessage.ReplicateCnt += objInProcessDS.Tables(0).Rows.Count
                objOutProcessMessage.Data = objInProcessMessage.Data
              End While
              ' The last batch is sent back only when the loop ended with data. A loop ended by an
              ' empty reply makes no further call.
              If objInProcessMessage IsNot Nothing AndAlso objInProcessMessage.Data IsNot Nothing Then
                objOutProcessMessage.RetDataSet = HeroClass.DataSet.Null
                FmsExecute(objOutProcessMessage)
              End If
            End If

          Case HeroClass.Operation.TransmizeSql
            ' The command text carries line breaks as the literal characters "/r/n", which are
            ' turned into real CR LF before the SQL runs.
            objDP.ExecuteSql(Replace(objInMessage.Command, "/r/n", vbCrLf))

          ' The FMS side of a site's push. It writes the site's rows, then runs the data set's
          ' plug-in under TransmizeUpDateSite.
          Case HeroClass.Operation.TransmizeWrite
            objDP.SiteNo = objInMessage.SiteNo
            objDP.RetWarningNo = objInMessage.RetWarningNo
            objDP.Write(objInDS)
            ' what a site sends for its billing files (its bills, its health card checks): their plug-in prepares them
            Call Me.Execute(objInMessage.ProcessID, objInMessage.InDataSet, HeroClass.Operation.TransmizeUpDateSite, objInDS, objInMessage.SiteNo)
            objRetMessage.RetValue = objDP.RetValue
            objRetMessage.RetWarning = objDP.RetWarning
            objRetMessage.RetWarningNo = objDP.RetWarningNo

          ' The FMS side of a pull. It stores the data a site sends back, then reads the next
          ' batch for it. The synchronize date comes from the last incoming Synchronize row, or
          ' from the fixed date literal when the message is not a Synchronize one.
          Case HeroClass.Operation.TransmizeUpDateSiteDate
            If objInMessage.InDataSet = HeroClass.DataSet.Synchronize Then
              For Each objSynchronize As HeroClass.SynchronizeDataSet.Synchronize In CType(objInDS, HeroClass.SynchronizeDataSet).Synchronizes
                objDP.SynchronizeDate = objSynchronize.SynchronizeDate
              Next
            Else
              objDP.SynchronizeDate = #12/30/1899#
            End If

            Dim strSiteNo As String = objInMessage.SiteNo
            objDP.SiteNo = strSiteNo

            ' Incoming data is written unless it is a Synchronize data set in a request that still
            ' wants a reply. The plug-in gate returns False while another call with this ProcessID
            ' is running, and the write is then skipped.
            If objInMessage.Data IsNot Nothing _
                And (objInMessage.InDataSet <> HeroClass.DataSet.Synchronize Or objInMessage.RetDataSet = HeroClass.DataSet.Null) Then
              objDP.Operation = HeroClass.Operation.TransmizeUpDateSite
              If Me.Execute(objInMessage.ProcessID, objInMessage.InDataSet, HeroClass.Operation.TransmizeUpDateSite, objInDS, strSiteNo) Then
                objDP.Write(objInDS)
              End If
            End If

            If objInMessage.RetDataSet <> HeroClass.DataSet.Null Then
              Dim objRetDS As DataSet = HeroClass.Factory.DataSet(CType(objInMessage.RetDataSet, HeroClass.DataSet))
              objRetDS.EnforceConstraints = False
              ' TransmitRead is told whether the reply is a non-Synchronize data set. For a
              ' Synchronize reply, VersionFms merges the site's record into the one read here, and
              ' the reply is rebuilt from the merged rows when TransmitRead returned data.
              objRetMessage.Data = objDP.TransmitRead(objRetDS, , 0 - mintUtcOffSet, objInMessage.RetDataSet <> HeroClass.DataSet.Synchronize)
              If objInMessage.RetDataSet = HeroClass.DataSet.Synchronize Then
                VersionFms(CType(objInDS, HeroClass.SynchronizeDataSet), CType(objRetDS, HeroClass.SynchronizeDataSet))
                If objRetMessage.Data IsNot Nothing Then objRetMessage.Data = New Xml.XmlDataDocument(objRetDS.Copy)
              End If
              ' Runs the plug-in gate on the outgoing batch as TransmizeUpDateSiteDate. This call
              ' removes the ProcessID's finished entry or rethrows its stored failure.
              Call Me.Execute(objInMessage.ProcessID, objInMessage.RetDataSet, objInMessage.Operation, objRetDS, strSiteNo)
            End If

        End Select

        ' Site replies also clear the HEROCMS connection string left by a Membership write,
        ' ignoring any failure, and return the user's role number.
        If objInMessage.RetDataSet = HeroClass.DataSet.Site Then
          'refresh user roles
          Try
            Dim objWebConfig As System.Configuration.Configuration = OpenWebConfiguration(strApplicationPath)
            If Len(objWebConfig.ConnectionStrings.ConnectionStrings("HEROCMS").ConnectionString) Then
              objWebConfig.ConnectionStrings.ConnectionStrings("HEROCMS").ConnectionString = ""
              objWebConfig.Save()
            End If
          Catch
          End Try
          ' RoleNos is -1 for an anonymous user and 0 for a named user in none of the groups.
          ' Administrators is assigned and each further role is added, so the result is the sum of
          ' the matched role values, e.g. Administrators plus Nurse.
          Dim intRoleNo As Integer = -1
          If Len(objUser.Identity.Name) Then
            intRoleNo = 0
            If IsInRole(objUser, HeroClass.RoleType.Administrators) Then
              intRoleNo = HeroClass.RoleType.Administrators
            End If
            If IsInRole(objUser, HeroClass.RoleType.Providers) Then
              intRoleNo += HeroClass.RoleType.Providers
            End If
            If IsInRole(objUser, HeroClass.RoleType.Locum) Then
              intRoleNo += HeroClass.RoleType.Locum
            End If
            If IsInRole(objUser, HeroClass.RoleType.Nurse) Then
              intRoleNo += HeroClass.RoleType.Nurse
            End If
            If IsInRole(objUser, HeroClass.RoleType.Biller) Then
              intRoleNo += HeroClass.RoleType.Biller
            End If
            If IsInRole(objUser, HeroClass.RoleType.Recreation) Then
              intRoleNo += HeroClass.RoleType.Recreation
            End If
            If IsInRole(objUser, HeroClass.RoleType.Group1) Then
              intRoleNo += HeroClass.RoleType.Group1
            End If
            If IsInRole(objUser, HeroClass.RoleType.Group2) Then
              intRoleNo += HeroClass.RoleType.Group2
            End If
            If IsInRole(objUser, HeroClass.RoleType.Group3) Then
              intRoleNo += HeroClass.RoleType.Group3
            End If
            If IsInRole(objUser, HeroClass.RoleType.Group4) Then
              intRoleNo += HeroClass.RoleType.Group4
            End If
            If IsInRole(objUser, HeroClass.RoleType.Group5) Then
              intRoleNo += HeroClass.RoleType.Group5
            End If
          End If
          objRetMessage.RoleNos = intRoleNo

        End If
      End If

    Catch objException As HeroClass.HeroException
      ' HeroExceptions, including those built in the branches above, reach the client as SOAP
      ' faults with the error number in front of the text.
      Throw New System.Web.Services.Protocols.SoapException(Nothing, _
        Web.Services.Protocols.SoapException.ServerFaultCode, _
        objException.Number & ":" & objException.Message, _
        objException)

    Catch objException As Exception
      ' Other exceptions become HeroExceptions and are not turned into SOAP faults here.
      Throw New HeroClass.HeroException(HeroClass.HeroException.ErrorEnum.General, objException.Message, objException)
    End Try

    Return objRetMessage
  End Function
  ''' <summary>
  ''' Returns True when the user is in the domain group for any role flag set in intRoleType, and
  ''' stops checking after the first match. Administrators is checked on objUser; the other roles
  ''' are checked on the thread's current principal.
  ''' </summary>
  Public Shared Function IsInRole(ByVal objUser As System.Security.Principal.IPrincipal, ByVal intRoleType As Integer) As Boolean
    ' The domain is the text before the first backslash, so "CLINIC\ann" gives "CLINIC". A name
    ' without a backslash gives an empty domain, and the group names then start with the
    ' backslash.
    Dim strDomainName As String = Mid(objUser.Identity.Name, 1, Math.Max(InStr(objUser.Identity.Name, "\") - 1, 0))
    Dim blnReturn As Boolean
    ' By precedence this reads (blnReturn = False) And (intRoleType And flag). True converts to
    ' -1, so the test is non-zero only while nothing has matched and the flag's bits are set in
    ' intRoleType.
    If blnReturn = False And intRoleType And HeroClass.RoleType.Administrators Then
      blnReturn = objUser.IsInRole(strDomainName & "\HERO Administrators")
    End If
    If blnReturn = False And intRoleType And HeroClass.RoleType.Providers Then
      blnReturn = System.Threading.Thread.CurrentPrincipal.IsInRole(strDomainName & "\HERO Providers")
    End If
    If blnReturn = False And intRoleType And HeroClass.RoleType.Locum Then
      blnReturn = System.Threading.Thread.CurrentPrincipal.IsInRole(strDomainName & "\HERO Locums")
    End If
    If blnReturn = False And intRoleType And HeroClass.RoleType.Nurse Then
      blnReturn = System.Threading.Thread.CurrentPrincipal.IsInRole(strDomainName & "\HERO Nurses")
    End If
    If blnReturn = False And intRoleType And HeroClass.RoleType.Biller Then
      blnReturn = System.Threading.Thread.CurrentPrincipal.IsInRole(strDomainName & "\HERO Billers")
    End If
    If blnReturn = False And intRoleType And HeroClass.RoleType.Recreation Then
      blnReturn = System.Threading.Thread.CurrentPrincipal.IsInRole(strDomainName & "\HERO Reception")
    End If
    If blnReturn = False And intRoleType And HeroClass.RoleType.Group1 Then
      blnReturn = System.Threading.Thread.CurrentPrincipal.IsInRole(strDomainName & "\HERO Group1")
    End If
    If blnReturn = False And intRoleType And HeroClass.RoleType.Group2 Then
      blnReturn = System.Threading.Thread.CurrentPrincipal.IsInRole(strDomainName & "\HERO Group2")
    End If
    If blnReturn = False And intRoleType And HeroClass.RoleType.Group3 Then
      blnReturn = System.Threading.Thread.CurrentPrincipal.IsInRole(strDomainName & "\HERO Group3")
    End If
    If blnReturn = False And intRoleType And HeroClass.RoleType.Group4 Then
      blnReturn = System.Threading.Thread.CurrentPrincipal.IsInRole(strDomainName & "\HERO Group4")
    End If
    If blnReturn = False And intRoleType And HeroClass.RoleType.Group5 Then
      blnReturn = System.Threading.Thread.CurrentPrincipal.IsInRole(strDomainName & "\HERO Group5")
    End If
    Return blnReturn
  End Function
  ''' <summary>Adds the process ID to the list unless it is there, in one step; True when this call added it.</summary>
  Private Shared Function FirstEntry(ByVal objSortedList As SortedList, ByVal strProcessID As String) As Boolean
    ' The check and the add happen under the list's lock, so of two concurrent calls with the same
    ' ID only one sees True. The Nothing value marks the work as still running.
    SyncLock objSortedList.SyncRoot
      FirstEntry = Not objSortedList.Contains(strProcessID)
      If FirstEntry Then objSortedList.Add(strProcessID, Nothing)
    End SyncLock
  End Function
  ''' <summary>
  ''' A per-database cache: every key is prefixed with mstrDataBaseName, so "ProcessIDs" for two
  ''' databases are separate entries. Get returns Nothing before the first Set and for unknown keys,
  ''' which the CBool and Is Nothing tests in this class read as False or missing.
  ''' </summary>
  Friend Default Property ApplicationAndDataBaseName(ByVal strKey As String) As Object
    Get
      If mobjSortedList IsNot Nothing Then
        Return mobjSortedList(mstrDataBaseName & strKey)
      End If
    End Get
    Set(ByVal Value As Object)
      If mobjSortedList Is Nothing Then
        mobjSortedList = SortedList.Synchronized(New SortedList)
      End If
      mobjSortedList(mstrDataBaseName & strKey) = Value
    End Set
  End Property
  Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
    Get
      ' Opens the application's key under HKLM, falling back to the Wow6432Node path that 32-bit
      ' registrations use on 64-bit Windows. Returns Nothing when neither key exists, and the
      ' caller then leaves the cached credentials as they were.
      Dim objRegistryKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
      If objRegistryKey Is Nothing Then
        '64 bit
        objRegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Wow6432Node\Soldevo\HEROCMS\")
      End If
      Return objRegistryKey
    End Get
  End Property
  ''' <summary>
  ''' Adds one "Read" audit row to each matching audit table and writes them. Only the listed data
  ''' sets and Site are audited; any other data set returns at once.
  ''' </summary>
  Private Sub AuditRead(ByVal objMessage As HeroClass.HeroMessage, ByVal objInDS As DataSet, _
      ByVal objRetDS As DataSet, ByVal objDP As HeroClass.DataProcess)
    Dim intOperation As Integer
    Dim objAuditDS As DataSet
    Select Case objMessage.RetDataSet
      Case HeroClass.DataSet.Address, _
          HeroClass.DataSet.Appointment, _
          HeroClass.DataSet.Enrolment, _
          HeroClass.DataSet.MessageCoverage, _
          HeroClass.DataSet.MessageSubscriber, _
          HeroClass.DataSet.Procedure, _
          HeroClass.DataSet.Letter, _
          HeroClass.DataSet.WorkSafeBC, _
          HeroClass.DataSet.Remittance, _
          HeroClass.DataSet.Claim, _
          HeroClass.DataSet.ICBC
        ' Reads of the listed data sets audit a copy of the returned rows, with AdjustUtc applied
        ' again, under QueryRead. Site reads audit a copy of the request under Update.
        objAuditDS = objRetDS.Copy()
        objDP.AdjustUtc(objAuditDS, mintUtcOffSet)
        intOperation = HeroClass.Operation.QueryRead
      Case HeroClass.DataSet.Site
        objAuditDS = objInDS.Copy()
        intOperation = HeroClass.Operation.Update
      Case Else
        Exit Sub
    End Select
    ' A table counts when its name ends at its first "Audit" and contains the data set's prefix.
    ' For "ClaimDataSet" the prefix is "Claim": "ClaimAudit" matches (Audit at 6, length 10 = 6 +
    ' 5 - 1), while "ClaimAuditUser" (length 14) does not.
    For Each objDT As DataTable In objAuditDS.Tables
      'if table level audit table
      If InStr(1, objDT.TableName, "Audit") > 0 AndAlso _
          Len(objDT.TableName) = (InStr(1, objDT.TableName, "Audit") + Len("Audit") - 1) AndAlso _
          InStr(1, objDT.TableName, Mid(objAuditDS.DataSetName, 1, InStr(objAuditDS.DataSetName, "DataSet") - 1)) Then
        Dim objAudit As DataRow = objDT.NewRow
        ' The audit row hangs under the first row of the table's first parent relation, so a read
        ' is audited once per table, not once per row.
        objAudit.SetParentRow(objDT.ParentRelations(0).ParentTable.Rows(0))
        objAudit.Item("DateTime") = Now
        objAudit.Item("OperationText") = "Read"
        ' A ModifyRead value on the first request row is kept as the audit's ModifyReadText.
        If objInDS.Tables(0).Columns.Contains("ModifyRead") AndAlso _
            objInDS.Tables(0).Rows(0).IsNull("ModifyRead") = False Then
          objAudit.Item("ModifyReadText") = CStr(objInDS.Tables(0).Rows(0).Item("ModifyRead"))
        End If
        AuditSub(objMessage, objAuditDS, objDT, objAudit)
      End If
    Next
    objDP.MessageType = objMessage.RetDataSet
    objDP.Operation = intOperation
    objAuditDS.AcceptChanges()
    objDP.Write(objAuditDS)
  End Sub
  ''' <summary>
  ''' Builds audit rows for write operations: "Add" for adds, inserts and writes, "Update" for
  ''' updates. Other operations, and data sets not listed, get none. The rows are added to the
  ''' incoming data set, so the caller's following Write stores them.
  ''' </summary>
  Private Sub AuditWrite(ByVal objMessage As HeroClass.HeroMessage, ByVal objDS As DataSet)
    Dim strOperationText As String
    Select Case objMessage.Operation
      Case HeroClass.Operation.Add, HeroClass.Operation.Insert, _
          HeroClass.Operation.TransmizeAdd, HeroClass.Operation.AuditAdd, HeroClass.Operation.Write
        strOperationText = "Add"
      Case HeroClass.Operation.Update, HeroClass.Operation.TransmizeUpDate
        strOperationText = "Update"
      Case Else
    End Select
    If Len(strOperationText) Then
      Select Case objMessage.InDataSet
        Case HeroClass.DataSet.Address, HeroClass.DataSet.Appointment, _
            HeroClass.DataSet.ChangeProvider, HeroClass.DataSet.Claim, _
            HeroClass.DataSet.Enrolment, HeroClass.DataSet.ICBC, _
            HeroClass.DataSet.Letter, _
            HeroClass.DataSet.MessageCoverage, HeroClass.DataSet.MessageSubscriber, _
            HeroClass.DataSet.Procedure, HeroClass.DataSet.Remittance, _
            HeroClass.DataSet.WorkSafeBC
          ' One timestamp for the whole write, so every audit row of the message carries the same
          ' time.
          Dim dtmDateTime As DateTime = Now
          Dim objDT As DataTable, objRow, objAudit As DataRow
          ' Unlike AuditRead, any table whose name ends at its first "Audit" counts, without the
          ' prefix test. Each row of its parent table gets its own audit row holding the message's
          ' full XML.
          For Each objDT In objDS.Tables
            'if table level audit table
            If InStr(1, objDT.TableName, "Audit") > 0 AndAlso _
                Len(objDT.TableName) = (InStr(1, objDT.TableName, "Audit") + Len("Audit") - 1) Then
              For Each objRow In objDT.ParentRelations(0).ParentTable.Rows
                objAudit = objDT.NewRow
                objAudit.SetParentRow(objRow)
                objAudit.Item("DateTime") = dtmDateTime
                objAudit.Item("OperationText") = strOperationText
                objAudit.Item("Message") = objMessage.Data.InnerXml
                AuditSub(objMessage, objDS, objDT, objAudit)
              Next
            End If
          Next
      End Select
    End If
  End Sub
  ''' <summary>
  ''' A patient's save is an edit audit of its Demographic tab, unless Setup's NoAuditPatient is set: the message's
  ''' CdsDataSet XML under the patient's LocalGuid, which File›Audit›Edit exports and Past EMR reads back.
  ''' </summary>
  Private Sub AuditPatient(ByVal objMessage As HeroClass.HeroMessage, ByVal objDS As DataSet)
    ' Patients only, and only when the cached NoAuditPatient is not set; a missing value converts
    ' to False.
    If objMessage.InDataSet <> HeroClass.DataSet.Patient OrElse CBool(Me("NoAuditPatient")) Then Exit Sub
    Dim objAuditDS As New HeroClass.AuditDataSet
    ' Each LocalGuid identifier row gives one audit record, keyed by the Identifier of its parent
    ' row through the table's first parent relation. A patient without a LocalGuid row writes an
    ' empty AuditDataSet.
    For Each objPatientIDType As DataRow In objDS.Tables("PatientIDType").Select("Code = 'LocalGuid'")
      Dim objAudit As HeroClass.AuditDataSet.Audit = objAuditDS.Audits.AddAudit(Now, "PatientEdit", objMessage.Data.InnerXml, False)
      objAuditDS.Criterias.AddCriteria(objAudit, CStr(objPatientIDType.GetParentRow(objPatientIDType.Table.ParentRelations(0))("Identifier")), "Demographic")
    Next
    ' A separate DataProcess, with only the database name set, writes the audit.
    Dim objDP As New HeroClass.DataProcess
    objDP.DataBaseName = mstrDataBaseName
    objDP.Write(objAuditDS)
  End Sub
  ''' <summary>
  ''' The audit row is added before its children so they can point to it. The data set needs tables
  ''' named after the audit table plus "User" and "Domain". The user code is always recorded; the
  ''' domain only when the message has one.
  ''' </summary>
  Private Sub AuditSub(ByVal objMessage As HeroClass.HeroMessage, ByVal objDS As DataSet, ByVal objDT As DataTable, ByVal objAudit As DataRow)
    objDT.Rows.Add(objAudit)
    ' Example: "ClaimDataSet" stores "Claim".
    objAudit.Item("DataSetText") = Mid(objDS.DataSetName, 1, InStr(objDS.DataSetName, "DataSet") - 1)

    'user code audit child table
    Dim objUserTable As DataTable = objDS.Tables(objDT.TableName & "User")
    Dim objUserRow As DataRow = objUserTable.NewRow
    objUserRow.SetParentRow(objAudit)
    objUserTable.Rows.Add(objUserRow)
    objUserRow.Item("Code") = objMessage.User
    objUserRow.Item("CodeTable") = "USER"

    'domain code audit child table
    If Len(objMessage.Domain) Then
      Dim objDomainTable As DataTable = objDS.Tables(objDT.TableName & "Domain")
      Dim objDomainRow As DataRow = objDomainTable.NewRow
      objDomainRow.SetParentRow(objAudit)
      objDomainTable.Rows.Add(objDomainRow)
      objDomainRow.Item("Code") = objMessage.Domain
      objDomainRow.Item("CodeTable") = "DOMAIN"
    End If
  End Sub
  ''' <summary>
  ''' Hangs up the dial-up connection with the Windows rasdial command unless NoRasDisconnect is set
  ''' in the configuration. The process is started and not waited for.
  ''' </summary>
  Private Sub Disconnect()
    If mblnNoRasDisconnect = False Then
      Dim objProcessInfo As New ProcessStartInfo
      objProcessInfo.FileName = "RasDial"
      objProcessInfo.Arguments = "/disconnect"
      System.Diagnostics.Process.Start(objProcessInfo)
    End If
  End Sub
  ''' <summary>
  ''' Sends a message to the FMS web service named in the cached synchronize record. The SSL and
  ''' authenticated flags are set on Proxy itself, not on this instance.
  ''' </summary>
  Private Function FmsExecute(ByVal objMessage As HeroClass.HeroMessage) As HeroClass.HeroMessage
    'pass thru to fms transmission
    Dim objProxy As New HeroClass.Proxy
    objProxy.VersionSiteToFms = mdecVersionSiteToFms
    HeroClass.Proxy.Authenticated = True
    HeroClass.Proxy.FmsIsSsl = mblnFmsIsSsl
    objProxy.FmsWebService = mstrFmsWebService
    objProxy.FmsUrl = mstrFmsUrl
    objProxy.FmsDataBaseName = mstrFmsDataBaseName
    ' Registry credentials are attached only when a user name is set; the domain is left empty.
    If Len(mstrFmsUserName) Then
      objProxy.FmsNetworkCredential = New Net.NetworkCredential(mstrFmsUserName, _
        mstrFmsPassWord, _
        "")
    End If
    Try
      Return objProxy.Execute(objMessage)
    Catch objException As Exception
      ' Any failure hangs up the connection and is reported with the FMS URL in front of the
      ' message.
      Disconnect()
      Throw New HeroClass.HeroException(HeroClass.HeroException.ErrorEnum.General, "At Fms URL: " & mstrFmsUrl & " - " & objException.Message, objException)
    End Try
  End Function
  ''' <summary>
  ''' Refreshes the per-database cache from Web.config, the registry and the database, then copies
  ''' it into the instance fields. The copy at the end runs on every call, so each Process instance
  ''' sees the current values.
  ''' </summary>
  Private Sub LoadConfigAndSynchronize(ByVal blnOnSite As Boolean)
    ' Reloads on a ReLoadConfig flag, on the first call for this database (no ProcessIDs yet), or
    ' on any on-site call.
    If Me("ReLoadConfig") Or Me("ProcessIDs") Is Nothing Or blnOnSite Then
      Me("ReLoadConfig") = False

      ' site and fms login needed to pass thru to site and fms
      Me("SiteUrl") = ConfigurationManager.AppSettings("Site URL")
      Me("SiteDataBaseName") = ConfigurationManager.AppSettings("Site DB")
      Me("SiteWebService") = ConfigurationManager.AppSettings("Site WS")
      Me("SiteIsSsl") = False
      If Len(ConfigurationManager.AppSettings("SSL")) Then
        Me("SiteIsSsl") = CType(ConfigurationManager.AppSettings("SSL"), Boolean)
      End If
      ' Site and FMS logins come from the registry, and their passwords pass through
      ' Proxy.Decrypt.
      Dim objRegistryKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
      If objRegistryKey IsNot Nothing Then
        Me("SiteUserName") = CStr(objRegistryKey.GetValue("SiteUserName"))
        Me("SitePassWord") = HeroClass.Proxy.Decrypt(CType(objRegistryKey.GetValue("SitePassword"), String), True)
        Me("FmsUserName") = CStr(objRegistryKey.GetValue("FmsUserName"))
        Me("FmsPassWord") = HeroClass.Proxy.Decrypt(CType(objRegistryKey.GetValue("FmsPassword"), String), True)
      End If

      ' With a Site URL every message is forwarded, so the database checks, record reads and
      ' updates run only on a server that does its own processing.
      If Len(CStr(Me("SiteUrl"))) = 0 Then
        'check incoming database name to onsite database
        Dim blnConflict As Boolean
        Dim strOnSiteDataBaseName As String = Me("SiteDataBaseName")
        If Len(strOnSiteDataBaseName) Then
          ' The configured database wins. An incoming name is allowed only when it matches
          ' ignoring case ("clinic" and "CLINIC" match), an empty incoming name takes the
          ' configured one, and any other name is refused.
          If Len(mstrDataBaseName) <> 0 And UCase(strOnSiteDataBaseName) <> UCase(mstrDataBaseName) Then
            'config data base name conflicts with incoming data base name
            'this line becomes redundant after version 8.6.7 client updates
            blnConflict = True
          Else
            'config database file name takes priority
            mstrDataBaseName = strOnSiteDataBaseName
          End If
        End If
        If blnConflict Then
          Throw New HeroClass.HeroException(HeroClass.HeroException.ErrorEnum.General, "Not authorized to access database " & mstrDataBaseName, Nothing)
        End If

        Dim objDP As New HeroClass.DataProcess
        objDP.DataBaseName = mstrDataBaseName

        'get configuration record
        Dim objInConfig As New HeroClass.ConfigDataSet
        objInConfig.EnforceConstraints = False
        ' The request is one empty Config row. The flags of each returned row are cached, so the
        ' last row wins.
        Dim objConfig As HeroClass.ConfigDataSet.Config = objInConfig.Configs.NewConfig
        objInConfig.Configs.AddConfig(objConfig)
        Dim objOutConfig As New HeroClass.ConfigDataSet
        objOutConfig.EnforceConstraints = False
        objDP.Read(objInConfig, objOutConfig, , 0 - mintUtcOffSet)
        objDP.UnClean(objOutConfig)
        For Each objConfig In objOutConfig.Configs
          'cache configuration record
          Me("NoRasDisconnect") = objConfig.NoRasDisconnect
          Me("NoAuditRead") = objConfig.NoAuditRead
          Me("NoAuditPatient") = objConfig.NoAuditPatient
        Next

        'get database synchronize record
        Dim objInSynchronize As New HeroClass.SynchronizeDataSet
        objInSynchronize.EnforceConstraints = False
        ' Requests the synchronize record with one Synchronize row and one child Site row whose
        ' _NameSpace is "*". The FMS address, database, web service and SSL flag of the returned
        ' row are cached for FmsExecute.
        Dim objSite As HeroClass.SynchronizeDataSet.Site
        Dim objSynchronize As HeroClass.SynchronizeDataSet.Synchronize = objInSynchronize.Synchronizes.NewSynchronize
        objInSynchronize.Synchronizes.AddSynchronize(objSynchronize)
        objSite = objInSynchronize.Sites.NewSite
        objSite.SetParentRow(objSynchronize)
        objInSynchronize.Sites.AddSite(objSite)
        objSite._NameSpace = "*"
        Dim objOutSynchronize As New HeroClass.SynchronizeDataSet
        objOutSynchronize.EnforceConstraints = False
        objDP.Read(objInSynchronize, objOutSynchronize, , 0 - mintUtcOffSet)
        objDP.UnClean(objOutSynchronize)
        For Each objSynchronize In objOutSynchronize.Synchronizes
          Me("FmsIsSsl") = objSynchronize.FmsIsSsl
          Me("FmsUrl") = objSynchronize.FmsUrl
          Me("FmsDataBaseName") = objSynchronize.FmsDataBaseName
          Me("FmsWebService") = objSynchronize.FmsWebService
        Next

        ' Created once per database and kept across reloads, so ProcessID entries still in use
        ' survive a configuration reload.
        If Me("ProcessIDs") Is Nothing Then
          Me("ProcessIDs") = SortedList.Synchronized(New SortedList)
        End If

        ' Each reload makes a fresh StringDictionary, which Execute hands to the DataProcess it
        ' builds.
        Me("StringDictionary") = New Specialized.StringDictionary

        ' Database updates run only for on-site calls; UpDate also sets the VersionDataBaseInvalid
        ' flag that the gate in Execute reads.
        If blnOnSite Then
          'upate sql server database if required
          UpDate()
        End If
      End If
    End If

    ' Keys never cached read as Nothing and convert to False or empty strings, for example the FMS
    ' settings when a Site URL is set.
    mblnFmsIsSsl = Me("FmsIsSsl")
    mstrFmsUrl = Me("FmsUrl")
    mstrFmsDataBaseName = Me("FmsDataBaseName")
    mstrFmsWebService = Me("FmsWebService")
    mblnNoRasDisconnect = Me("NoRasDisconnect")
    mblnNoAuditRead = Me("NoAuditRead")

    mstrSiteUrl = Me("SiteUrl")
    mstrSiteDataBaseName = Me("SiteDataBaseName")
    mstrSiteWebService = Me("SiteWebService")
    mblnSiteIsSsl = Me("SiteIsSsl")

    mstrSiteUserName = Me("SiteUserName")
    mstrSitePassWord = Me("SitePassWord")

    mstrFmsUserName = Me("FmsUserName")
    mstrFmsPassWord = Me("FmsPassWord")
  End Sub
  ''' <summary>
  ''' Forwards the message to the site server named by the Site URL, DB and WS settings, passing the
  ''' message's own version along.
  ''' </summary>
  Private Function PassThruExecute(ByVal objMessage As HeroClass.HeroMessage) As HeroClass.HeroMessage
    'pass thru to site transmission
    Dim objProxy As New HeroClass.Proxy
    HeroClass.Proxy.Authenticated = True
    objProxy.VersionPassThruToSite = objMessage.Version

    HeroClass.Proxy.SiteIsSsl = mblnSiteIsSsl
    objProxy.PassThruDataBaseName = mstrSiteDataBaseName
    objProxy.PassThruWebService = mstrSiteWebService
    objProxy.PassThruUrl = mstrSiteUrl
    If Len(mstrSiteUserName) Then
      objProxy.PassThruNetworkCredential = New Net.NetworkCredential(mstrSiteUserName, _
          mstrSitePassWord, _
          "")
    End If
    Try
      Return objProxy.Execute(objMessage)
    Catch objException As HeroClass.HeroException
      ' Failures are recognised by status codes in the message text: "401" becomes an access
      ' error, "404" a missing web service, and any other keeps its number and text. Exceptions
      ' other than HeroException pass straight to Execute's handler.
      If InStr(objException.Message, "401") > 0 Then
        Throw New HeroClass.HeroException(HeroClass.HeroException.ErrorEnum.General, "Access is denied to the Pass-thru server.", objException)
      ElseIf InStr(objException.Message, "404") > 0 Then
        Throw New HeroClass.HeroException(HeroClass.HeroException.ErrorEnum.General, "The Pass-thru server can not find the web service.", objException)
      Else
        Throw New HeroClass.HeroException(objException.Number, objException.Message, objException)
      End If
    End Try
  End Function
  ''' <summary>
  ''' Runs the plug-in of a File, Mri, Invoice or ObecIn data set once per ProcessID. It returns
  ''' False only while another call with that ID is still running the plug-in; other data sets
  ''' return True at once.
  ''' </summary>
  Private Function Execute(ByVal strProcessID As String, ByVal intDataSet As Integer, ByVal intOperation As Integer, ByVal objDS As DataSet, ByVal strSiteNo As String) As Boolean
    Dim blnExecute As Boolean = True
    Dim objInterface As HeroClass._Interface.IProcess
    Dim strOperation As String
    ' the data set's plug-in, and its name in the log
    Select Case intDataSet
      Case HeroClass.DataSet.File : objInterface = New ProcessFileProcess : strOperation = "File"
      Case HeroClass.DataSet.Mri, HeroClass.DataSet.Invoice : objInterface = New ProcessMriPrepare : strOperation = "Mri"
      Case HeroClass.DataSet.ObecIn : objInterface = New ProcessObecInPrepare : strOperation = "Obec"
    End Select
    ' the call that ends a step (TransmizeUpDateSiteDate) only ends one whose plug-in ran
    If intOperation = HeroClass.Operation.TransmizeUpDateSiteDate AndAlso objInterface IsNot Nothing AndAlso _
      Not CType(Me("ProcessIDs"), SortedList).Contains(strProcessID) Then objInterface = Nothing
    ' An entry's life: FirstEntry adds it as Nothing, and a finished run stores
    ' ProcessInfo(Nothing, Nothing) or the failure. Calls finding Nothing sleep ten seconds and
    ' return False. Only a TransmizeUpDateSiteDate call removes a finished entry or rethrows its
    ' failure; other operations find it and do nothing.
    If objInterface IsNot Nothing Then
      '*** site and fms
      If objDS.Tables(0).Rows.Count = 0 Then
        ' An empty data set still runs the plug-in, but with no name Log writes nothing for it.
        strOperation = Nothing
      End If
      Dim objSortedList As SortedList = Me("ProcessIDs")
      If FirstEntry(objSortedList, strProcessID) Then
        'first entry
        Try
          Process.Log(strOperation, strSiteNo, "Pre Execute")
          objInterface.Execute(mstrDataBaseName, intOperation, objDS, strSiteNo)
          objSortedList(strProcessID) = New ProcessInfo(Nothing, Nothing)
          Process.Log(strOperation, strSiteNo, "Post Execute")
        Catch objException As Exception
          Process.Log(strOperation, strSiteNo, "Exception: " & objException.Message)
          Dim objHeroException As New HeroClass.HeroException(HeroClass.HeroException.ErrorEnum.General, objException.Message, objException)
          ' The failure is stored before rethrowing, so the closing TransmizeUpDateSiteDate call
          ' reports it too.
          objSortedList(strProcessID) = New ProcessInfo(Nothing, objHeroException)
          Throw objHeroException
        End Try
      ElseIf objSortedList(strProcessID) Is Nothing Then
        'hold this thread until process call complete 
        Process.Log(strOperation, strSiteNo, "Sleep")
        blnExecute = False
        Threading.Thread.Sleep(10000)
      ElseIf intOperation = HeroClass.Operation.TransmizeUpDateSiteDate Then
        'second entry
        Dim objProcessInfo As ProcessInfo = objSortedList(strProcessID)
        If objProcessInfo.HeroException IsNot Nothing Then
          Process.Log(strOperation, strSiteNo, "Throw exception")
          Throw objProcessInfo.HeroException
        Else
          Process.Log(strOperation, strSiteNo, "Remove process")
          objSortedList.Remove(strProcessID)
        End If
      End If
    End If
    Return blnExecute
  End Function
  ''' <summary>
  ''' Allows one transmission session per database. A new ReplicateID is refused while another ID is
  ''' cached and its last message came within 90 seconds, and each accepted message refreshes the
  ''' timestamp. Example: 70 seconds after ID A's last message, ID B fails; at 95 seconds B takes
  ''' over.
  ''' </summary>
  Private Sub ReplicateID(ByVal objInMessage As HeroClass.HeroMessage)
    If objInMessage.RetDataSet <> HeroClass.DataSet.Disconnect Then
      If objInMessage.ReplicateID <> CStr(Me("ReplicateID")) Then
        'new ID
        Dim objDateInterval As System.TimeSpan = Now.Subtract(CType(Me("ReplicateDateTime"), DateTime))
        ' The interval is counted from its hours, minutes and seconds. An empty cached ID always
        ' lets the new one in.
        If Len(CStr(Me("ReplicateID"))) <> 0 And objDateInterval.Hours * 3600 + objDateInterval.Minutes * 60 + objDateInterval.Seconds < 90 Then
          'another session is presently doing a transmission or one has been done within the last 90 seconds
          Throw New HeroClass.HeroException(HeroClass.HeroException.ErrorEnum.General, "Another session is already doing (or within the last 90 seconds) a transmission.", Nothing)
        End If
        Me("ReplicateID") = objInMessage.ReplicateID
      End If
      'timestamp
      Me("ReplicateDateTime") = Now
    End If
  End Sub
  ''' <summary>
  ''' Applies pending SQL updates to the database, then marks the database version invalid when the
  ''' highest processed update is below the version passed to Init.
  ''' </summary>
  Private Sub UpDate()
    Dim blnInvalidVersionDataBase As Boolean
    ' OnUpDate is cached per database, so a call arriving while updates run skips them. The flag
    ' is cleared on both the success path and the failure path.
    If Not CBool(Me("OnUpDate")) Then
      'prevent recursive calls
      Me("OnUpDate") = True

      '== do database updates
      'object to read and write from sql server using datasets as parameters
      Dim objDP As New HeroClass.DataProcess
      ' The database version from Init is passed to TransmitRead through SiteNo.
      objDP.SiteNo = CStr(mintVersionDataBase)
      objDP.SynchronizeDate = #12/30/1899#
      objDP.Operation = HeroClass.Operation.TransmizeUpDate
      objDP.DataBaseName = mstrDataBaseName

      'do until no updates read
      Dim blnExecute As Boolean = True
      ' Repeats read-and-execute until a read returns no updates. Each pass that ran any update
      ' writes the set back with Write(objInDS, True) before reading again.
      While blnExecute
        blnExecute = False
        Dim objInDS As New HeroClass.UpdateDataSet
        objInDS.EnforceConstraints = False

        'write all updates not processed
        objDP.TransmitRead(objInDS, "UpDateRead")
        objDP.UnClean(objInDS)
        For Each objUpdate As HeroClass.UpdateDataSet.UpDate In objInDS.UpDates
          Try
            ' The stored notes are the SQL, with "$/r$/n" turned into "/r/n" before execution. A
            ' failing statement stops the run with its message.
            objDP.ExecuteSql(Replace(objUpdate.Notes, "$/r$/n", "/r/n"))
          Catch objException As Exception
            Me("OnUpDate") = False
            Throw New HeroClass.HeroException(HeroClass.HeroException.ErrorEnum.General, objException.Message, objException)
          End Try
          blnExecute = True
        Next
        If blnExecute Then
          objDP.Write(objInDS, True)
        End If
      End While

      '== get server's version
      objDP.SiteNo = Nothing

      'read objupdate
      Dim objOutDS As New HeroClass.UpdateDataSet
      objOutDS.EnforceConstraints = False
      objDP.TransmitRead(objOutDS, "UpDateMaxProcessedRead")
      objDP.UnClean(objOutDS)
      ' No rows counts as invalid; otherwise the last row decides. Example: with version 42 from
      ' Init, a processed version of 41 is invalid, while 42 or more is valid.
      blnInvalidVersionDataBase = True
      For Each objUpdate As HeroClass.UpdateDataSet.UpDate In objOutDS.UpDates
        blnInvalidVersionDataBase = objUpdate.VersionNo < mintVersionDataBase
      Next
      Me("VersionDataBaseInvalid") = blnInvalidVersionDataBase
      Me("OnUpDate") = False
    End If
  End Sub
  ''' <summary>
  ''' Stamps this server's versions and database validity on every synchronize row. With
  ''' blnCheckSystemTime it first refuses rows whose time differs from this clock by more than 10
  ''' minutes.
  ''' </summary>
  Private Sub VersionSite(ByVal objDS As HeroClass.SynchronizeDataSet, ByVal blnCheckSystemTime As Boolean)
    For Each objSynchronize As HeroClass.SynchronizeDataSet.Synchronize In objDS.Synchronizes
      If blnCheckSystemTime Then
        ' Example: a SynchronizeDate of 10:00 with UtcOffSet -2 gives 08:00. At 08:15 the
        ' difference is -15 minutes, 15 as an absolute value, so error 100 asks for the clock to
        ' be set to 08:00.
        Dim datSynchronizeDate As DateTime = objSynchronize.SynchronizeDate.AddHours(objSynchronize.UtcOffSet)
        Dim objDateInterval As System.TimeSpan = datSynchronizeDate.Subtract(Now)
        Dim intMinuteInterval As Integer = objDateInterval.Days * 60 * 24 + objDateInterval.Hours * 60 + objDateInterval.Minutes
        intMinuteInterval = IIf(intMinuteInterval < 0, 0 - intMinuteInterval, intMinuteInterval)
        If intMinuteInterval > 10 Then
          Throw New HeroClass.HeroException(100, _
              "Please set the server system time to: " & datSynchronizeDate, _
              Nothing)
        End If
      End If
      'populate server version information
      objSynchronize.SiteVersionClientToSite = mdecVersionClientToSite
      objSynchronize.SiteVersionSiteToFms = mdecVersionSiteToFms
      objSynchronize.SiteVersionDataBase = mintVersionDataBase
      objSynchronize.SiteVersionDataBaseValid = Not CBool(Me("VersionDataBaseInvalid"))
      objSynchronize.SiteVersionServer = mdecVersionServer
    Next
  End Sub
  ''' <summary>
  ''' Prepares the synchronize reply on the FMS side. It stamps the time, offset and versions on
  ''' each row read here, then merges each incoming site row into it, so with several incoming rows
  ''' the last one decides.
  ''' </summary>
  Private Sub VersionFms(ByVal objInDS As HeroClass.SynchronizeDataSet, ByVal objRetDS As HeroClass.SynchronizeDataSet)
    Dim objDP As New HeroClass.DataProcess
    objDP.UnClean(objInDS)
    objDP.UnClean(objRetDS)
    'update HERO transmission session record
    For Each objRetSynchronize As HeroClass.SynchronizeDataSet.Synchronize In objRetDS.Synchronizes
      objRetSynchronize.SynchronizeDate = Now
      objRetSynchronize.UtcOffSet = mintUtcOffSet
      objRetSynchronize.FmsVersionClientToSite = mdecVersionClientToSite
      objRetSynchronize.FmsVersionSiteToFms = mdecVersionSiteToFms
      objRetSynchronize.FmsVersionDataBase = mintVersionDataBase
      objRetSynchronize.FmsVersionServer = mdecVersionServer
      objRetSynchronize.FmsVersionClient = mdecVersionClient

      ' For each Is flag: a negative value here takes the site's value. Otherwise, unless
      ' LicenceErrorOff, a site value of 1 replaces it; otherwise it stays. Example: here 0 and
      ' site 1 gives 1, or 0 with LicenceErrorOff; here -1 takes the site's value whatever it is.
      For Each objSynchronize As HeroClass.SynchronizeDataSet.Synchronize In objInDS.Synchronizes
        objRetSynchronize.IsCms = IIf(objRetSynchronize.IsCms < 0, _
              objSynchronize.IsCms, _
              IIf(objRetSynchronize.LicenceErrorOff = False And _
                objSynchronize.IsCms = 1, _
              objSynchronize.IsCms, _
              objRetSynchronize.IsCms))
        objRetSynchronize.IsFhn = IIf(objRetSynchronize.IsFhn < 0, _
              objSynchronize.IsFhn, _
              IIf(objRetSynchronize.LicenceErrorOff = False And _
                objSynchronize.IsFhn = 1, _
              objSynchronize.IsFhn, _
              objRetSynchronize.IsFhn))
        objRetSynchronize.IsQuery = IIf(objRetSynchronize.IsQuery < 0, _
              objSynchronize.IsQuery, _
              IIf(objRetSynchronize.LicenceErrorOff = False And _
                objSynchronize.IsQuery = 1, _
              objSynchronize.IsQuery, _
              objRetSynchronize.IsQuery))
        objRetSynchronize.IsReport = IIf(objRetSynchronize.IsReport < 0, _
              objSynchronize.IsReport, _
              IIf(objRetSynchronize.LicenceErrorOff = False And _
                objSynchronize.IsReport = 1, _
              objSynchronize.IsReport, _
              objRetSynchronize.IsReport))
        objRetSynchronize.IsDur = IIf(objRetSynchronize.IsDur < 0, _
              objSynchronize.IsDur, _
              IIf(objRetSynchronize.LicenceErrorOff = False And _
                objSynchronize.IsDur = 1, _
              objSynchronize.IsDur, _
              objRetSynchronize.IsDur))
        objRetSynchronize.IsEarlyDate = IIf(objRetSynchronize.IsEarlyDate < 0, _
              objSynchronize.IsEarlyDate, _
              IIf(objRetSynchronize.LicenceErrorOff = False And _
                objSynchronize.IsEarlyDate = 1, _
              objSynchronize.IsEarlyDate, _
              objRetSynchronize.IsEarlyDate))
        objRetSynchronize.IsLabCode = IIf(objRetSynchronize.IsLabCode < 0, _
              objSynchronize.IsLabCode, _
              IIf(objRetSynchronize.LicenceErrorOff = False And _
                objSynchronize.IsLabCode = 1, _
              objSynchronize.IsLabCode, _
              objRetSynchronize.IsLabCode))
        objRetSynchronize.IsSiteObec = IIf(objRetSynchronize.IsSiteObec < 0, _
              objSynchronize.IsSiteObec, _
              IIf(objRetSynchronize.LicenceErrorOff = False And _
                objSynchronize.IsSiteObec = 1, _
              objSynchronize.IsSiteObec, _
              objRetSynchronize.IsSiteObec))
        objRetSynchronize.IsSiteMri = IIf(objRetSynchronize.IsSiteMri < 0, _
              objSynchronize.IsSiteMri, _
              IIf(objRetSynchronize.LicenceErrorOff = False And _
                objSynchronize.IsSiteMri = 1, _
              objSynchronize.IsSiteMri, _
              objRetSynchronize.IsSiteMri))
        objRetSynchronize.IsReserve0 = IIf(objRetSynchronize.IsReserve0 < 0, _
              objSynchronize.IsReserve0, _
              IIf(objRetSynchronize.LicenceErrorOff = False And _
                objSynchronize.IsReserve0 = 1, _
              objSynchronize.IsReserve0, _
              objRetSynchronize.IsReserve0))
        objRetSynchronize.IsReserve1 = IIf(objRetSynchronize.IsReserve1 < 0, _
              objSynchronize.IsReserve1, _
              IIf(objRetSynchronize.LicenceErrorOff = False And _
                objSynchronize.IsReserve1 = 1, _
              objSynchronize.IsReserve1, _
              objRetSynchronize.IsReserve1))
        objRetSynchronize.IsReserve2 = IIf(objRetSynchronize.IsReserve2 < 0, _
              objSynchronize.IsReserve2, _
              IIf(objRetSynchronize.LicenceErrorOff = False And _
                objSynchronize.IsReserve2 = 1, _
              objSynchronize.IsReserve2, _
              objRetSynchronize.IsReserve2))
        objRetSynchronize.IsReserve3 = IIf(objRetSynchronize.IsReserve3 < 0, _
              objSynchronize.IsReserve3, _
              IIf(objRetSynchronize.LicenceErrorOff = False And _
                objSynchronize.IsReserve3 = 1, _
              objSynchronize.IsReserve3, _
              objRetSynchronize.IsReserve3))
        objRetSynchronize.IsReserve4 = IIf(objRetSynchronize.IsReserve4 < 0, _
              objSynchronize.IsReserve4, _
              IIf(objRetSynchronize.LicenceErrorOff = False And _
                objSynchronize.IsReserve4 = 1, _
              objSynchronize.IsReserve4, _
              objRetSynchronize.IsReserve4))
        objRetSynchronize.IsReserve5 = IIf(objRetSynchronize.IsReserve5 < 0, _
              objSynchronize.IsReserve5, _
              IIf(objRetSynchronize.LicenceErrorOff = False And _
                objSynchronize.IsReserve5 = 1, _
              objSynchronize.IsReserve5, _
              objRetSynchronize.IsReserve5))
        objRetSynchronize.IsReserve6 = IIf(objRetSynchronize.IsReserve6 < 0, _
              objSynchronize.IsReserve6, _
              IIf(objRetSynchronize.LicenceErrorOff = False And _
                objSynchronize.IsReserve6 = 1, _
              objSynchronize.IsReserve6, _
              objRetSynchronize.IsReserve6))
        objRetSynchronize.IsReserve7 = IIf(objRetSynchronize.IsReserve7 < 0, _
              objSynchronize.IsReserve7, _
              IIf(objRetSynchronize.LicenceErrorOff = False And _
                objSynchronize.IsReserve7 = 1, _
              objSynchronize.IsReserve7, _
              objRetSynchronize.IsReserve7))
        ' FmsIsSsl and the text fields use only the unset test (-1 or "-1") and never the licence
        ' rule.
        objRetSynchronize.FmsIsSsl = IIf(objRetSynchronize.FmsIsSsl < 0, _
          objSynchronize.FmsIsSsl, objRetSynchronize.FmsIsSsl)
        objRetSynchronize.SiteMriPrefix = IIf(objRetSynchronize.SiteMriPrefix = "-1", _
          objSynchronize.SiteMriPrefix, objRetSynchronize.SiteMriPrefix)
        objRetSynchronize.FmsUrl = IIf(objRetSynchronize.FmsUrl = "-1", _
          objSynchronize.FmsUrl, objRetSynchronize.FmsUrl)
        objRetSynchronize.FmsDataBaseName = IIf(objRetSynchronize.FmsDataBaseName = "-1", _
          objSynchronize.FmsDataBaseName, objRetSynchronize.FmsDataBaseName)
        objRetSynchronize.FmsWebService = IIf(objRetSynchronize.FmsWebService = "-1", _
          objSynchronize.FmsWebService, objRetSynchronize.FmsWebService)
        ' For the limits, a negative value takes the site's. Otherwise, unless LicenceErrorOff,
        ' the site's value wins when it is larger, or when it is 0 and this one is not. Example:
        ' here 5 and site 8 gives 8; site 0 gives 0; site 3 keeps 5.
        objRetSynchronize.MaxOperator = IIf(objRetSynchronize.MaxOperator < 0, _
          objSynchronize.MaxOperator, _
          IIf(objRetSynchronize.LicenceErrorOff = False And _
              (objSynchronize.MaxOperator > objRetSynchronize.MaxOperator Or _
                (objSynchronize.MaxOperator = 0 And objRetSynchronize.MaxOperator <> 0)), _
            objSynchronize.MaxOperator, _
            objRetSynchronize.MaxOperator))
        objRetSynchronize.MaxMachine = IIf(objRetSynchronize.MaxMachine < 0, _
          objSynchronize.MaxMachine, _
          IIf(objRetSynchronize.LicenceErrorOff = False And _
              (objSynchronize.MaxMachine > objRetSynchronize.MaxMachine Or _
                (objSynchronize.MaxMachine = 0 And objRetSynchronize.MaxMachine <> 0)), _
            objSynchronize.MaxMachine, _
            objRetSynchronize.MaxMachine))
      Next
    Next
  End Sub
  ''' <summary>
  ''' The outcome stored under a ProcessID: the read result for queries, the failure for either
  ''' path, or both Nothing for a finished plug-in run.
  ''' </summary>
  Private Class ProcessInfo
    Public DataSet As DataSet
    Public HeroException As HeroClass.HeroException
    Public Sub New(ByVal objDataSet As DataSet, ByVal objHeroException As HeroClass.HeroException)
      Me.DataSet = objDataSet
      Me.HeroException = objHeroException
    End Sub
  End Class
End Class
