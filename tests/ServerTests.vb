Imports HeroClass

''' <summary>
''' Starts the web service host (001_HeroWebService/src/bin/HeroHost.exe) on a free port of 127.0.0.1 for the
''' server tests; PostgreSQL with the schema loaded (README) must be running.
''' </summary>
Public Class ServerHost
    Implements IDisposable

    ''' <summary>
    ''' Base address of the running host, built once from the free port; Execute and each Proxy
    ''' created in these tests point at it, and the constructor polls it with "?wsdl" appended to
    ''' learn when the host answers.
    ''' </summary>
    Public ReadOnly Url As String
    ''' <summary>The web folder the host serves (Web.config, App_Data).</summary>
    Public ReadOnly Folder As String
    ''' <summary>
    ''' The host started under mono; Dispose kills it, so it lives exactly as long as this fixture
    ''' object.
    ''' </summary>
    Private ReadOnly mobjProcess As Diagnostics.Process
    ''' <summary>
    ''' True only when a folder was passed in, so Dispose deletes just the temporary copies NewHost
    ''' makes and never the web folder in the source tree.
    ''' </summary>
    Private ReadOnly mblnCopy As Boolean

    ''' <summary>
    ''' xUnit builds the class fixture through this parameterless constructor, which serves the
    ''' tree's own web folder by passing Nothing.
    ''' </summary>
    Public Sub New()
        Me.New(Nothing)
    End Sub

    ''' <summary>A host of another web folder (a copy with its own Web.config), or of the tree's when Nothing.</summary>
    Friend Sub New(ByVal strFolder As String)
        ' Climbs from the test assembly's folder one parent at a time until the relative host path
        ' exists below it, so the tests find the host whatever depth the build output sits at.
        Dim objDirectory As New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not IO.File.Exists(IO.Path.Combine(objDirectory.FullName, "001_HeroWebService/src/bin/HeroHost.exe"))
            objDirectory = objDirectory.Parent
        End While
        ' A given folder is used as is, and the host is then started from its own bin folder, so a
        ' copy must hold bin/HeroHost.exe as well as Web.config.
        Folder = If(strFolder, IO.Path.Combine(objDirectory.FullName, "001_HeroWebService/src"))
        mblnCopy = strFolder IsNot Nothing
        ' Binding to port 0 lets the system pick a free port; its number is read back and the
        ' listener stopped so the host can bind the same port.
        Dim objListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        objListener.Start()
        Dim intPort As Integer = CType(objListener.LocalEndpoint, Net.IPEndPoint).Port
        objListener.Stop()
        Url = "http://127.0.0.1:" & intPort & "/HERO_WebService.asmx"
        ' The executable path is quoted so a folder with spaces stays one argument, and the port
        ' follows it as the host's second argument; UseShellExecute False starts mono directly
        ' rather than through the shell.
        mobjProcess = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mono", _
            """" & IO.Path.Combine(Folder, "bin/HeroHost.exe") & """ " & intPort) With {.UseShellExecute = False})
        ' Up to 120 tries 500 ms apart, about a minute in all; a WebException means the host is
        ' not listening yet, and the loop ends at the first WSDL that downloads.
        For intTry As Integer = 1 To 120
            Try
                Using objClient As New Net.WebClient
                    objClient.DownloadString(Url & "?wsdl")
                End Using
                Exit For
            Catch objException As Net.WebException
                Threading.Thread.Sleep(500)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' The process is stopped before its folder is deleted, since that folder is what it serves.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        mobjProcess.Kill()
        If mblnCopy Then IO.Directory.Delete(Folder, True)
    End Sub
End Class

''' <summary>The server side: messages through HeroClass.Proxy to the web service, HeroProcess and PostgreSQL.</summary>
Public Class ServerTests
    Implements IClassFixture(Of ServerHost)

    ''' <summary>
    ''' Not ReadOnly: tests that need a second server swap it for another host and restore it in a
    ''' Finally, and Execute reads it on every call, so the swap redirects all helpers at once.
    ''' </summary>
    Private mobjHost As ServerHost
    ''' <summary>The database the messages name (the server's own when Nothing), as a site names its FMS's.</summary>
    Friend DataBaseName As String

    ''' <summary>
    ''' xUnit passes the one ServerHost it creates for the whole class, so every test here shares
    ''' one host process and one database, which is why the tests make their names, codes and site
    ''' numbers unique with Guids.
    ''' </summary>
    Public Sub New(ByVal objHost As ServerHost)
        mobjHost = objHost
    End Sub

    ''' <summary>
    ''' Builds a message under the fixed user "test" and the current DataBaseName, sends it through
    ''' a new Proxy aimed at the current host, and returns the reply; server errors arrive as
    ''' HeroException, which several tests assert on. A Version of 0 is sent unless one is given.
    ''' </summary>
    Private Function Execute(ByVal intInDataSet As Integer, ByVal objDataSet As DataSet, ByVal intRetDataSet As Integer, _
            ByVal intOperation As Integer, Optional ByVal decVersion As Decimal = 0) As HeroMessage
        Dim objMessage As New HeroMessage
        objMessage.User = "test"
        objMessage.DataBaseName = DataBaseName
        objMessage.InDataSet = intInDataSet
        objMessage.RetDataSet = intRetDataSet
        objMessage.Operation = intOperation
        objMessage.Version = decVersion
        ' The set is first compacted by DataProcess and then wrapped as an XmlDataDocument; with
        ' no set the message goes out with no Data.
        If objDataSet IsNot Nothing Then objMessage.Data = New Xml.XmlDataDocument(New DataProcess().Compact(objDataSet))
        Dim objProxy As New Proxy
        objProxy.Url = mobjHost.Url
        Return objProxy.Execute(objMessage)
    End Function

    ''' <summary>
    ''' Builds an unsaved patient with one legal name and one phone number, for callers to send as
    ''' an Add or, with an id and Deleted set, as an Update.
    ''' </summary>
    Private Function NewPatient(ByVal strLastName As String, ByVal strFirstName As String) As CdsDataSet
        Dim objDataSet As New CdsDataSet
        ' Constraints are off so rows can be added before their required columns are filled in.
        objDataSet.EnforceConstraints = False
        Dim objPatient As CdsDataSet.Patient = objDataSet.Patients.NewPatient
        ' The patient row is added to its table before its fields are set, which only works with
        ' constraints off.
        objDataSet.Patients.AddPatient(objPatient)
        objPatient.Sex = "F"
        objPatient.BirthDate = #3/4/1970#
        Dim objName As CdsDataSet.Name = objDataSet.Names.NewName
        ' SetParentRow ties each child to its parent through the set's relation, so the compacted
        ' XML nests the name under the patient.
        objName.SetParentRow(objPatient)
        objDataSet.Names.AddName(objName)
        objName.LastName = strLastName
        objName.FirstName = strFirstName
        Dim objNameType As CdsDataSet.NameType = objDataSet.NameTypes.NewNameType
        objNameType.SetParentRow(objName)
        objDataSet.NameTypes.AddNameType(objNameType)
        objNameType.Code = "Legal"
        objNameType.CodeTable = "NAMETYPE"
        Dim objPhoneNo As CdsDataSet.PhoneNo = objDataSet.PhoneNos.NewPhoneNo
        objPhoneNo.SetParentRow(objPatient)
        objDataSet.PhoneNos.AddPhoneNo(objPhoneNo)
        ' FindByPhoneNoTakesTheRowsOfItsSqlFunction reads this number back, so the area code sent
        ' there must stay equal to this one.
        objPhoneNo.AreaCode = 416
        objPhoneNo.PhoneNo = 5550199
        Return objDataSet
    End Function

    ''' <summary>A find by name as FindPatient sends it: the names with a trailing "*".</summary>
    Private Function FindByName(ByVal strLastName As String, ByVal strFirstName As String) As PatientsDataSet
        ' Sends a search set of one patient with one name and loads the reply's Data into a fresh
        ' set with constraints off, so partial rows from the server load; a find that matches
        ' nothing must still return Data.
        Dim objDataSet As New PatientsDataSet
        objDataSet.EnforceConstraints = False
        Dim objPatient As PatientsDataSet.Patient = objDataSet.Patients.NewPatient
        objDataSet.Patients.AddPatient(objPatient)
        Dim objName As PatientsDataSet.Name = objDataSet.Names.NewName
        objName.SetParentRow(objPatient)
        objDataSet.Names.AddName(objName)
        ' With the trailing "*" a leading part of a name matches, as the test that searches on the
        ' first 20 characters and "An" relies on.
        objName.LastName = strLastName & "*"
        objName.FirstName = strFirstName & "*"
        Dim objReply As HeroMessage = Execute(1001, objDataSet, 1001, 19)
        Assert.NotNull(objReply.Data)
        Dim objRetDataSet As New PatientsDataSet
        objRetDataSet.EnforceConstraints = False
        ' XmlNodeReader reads the reply's XmlDataDocument as it stands, with no round trip through
        ' text.
        objRetDataSet.ReadXml(New Xml.XmlNodeReader(objReply.Data))
        Return objRetDataSet
    End Function

    <Fact>
    Public Sub NewPatientIsFoundByNameAndAnUnknownNameFindsNothing()
        ' "Test" plus 32 hex digits gives a 36-character name no earlier run has used, so rows
        ' left in the shared database cannot match.
        Dim strLastName As String = "Test" & Guid.NewGuid.ToString("N")

        ' The reply of an Add carries the new patient's id in RetValue.
        Dim objReply As HeroMessage = Execute(14, NewPatient(strLastName, "Ann"), 0, Operation.Add)
        Assert.True(CInt(objReply.RetValue) > 0)

        ' Left(…, 20) keeps "Test" and 16 hex digits, which with the "*" is still unique enough
        ' that exactly one patient must come back.
        Dim objFound As PatientsDataSet = FindByName(Left(strLastName, 20), "An")
        Dim objPatient As PatientsDataSet.Patient = Assert.Single(objFound.Patients)
        Assert.Equal(CInt(objReply.RetValue), objPatient.PatientId)
        Assert.Equal(#3/4/1970#, objPatient.BirthDate)
        Assert.Equal(strLastName, Assert.Single(objFound.Names).LastName)

        ' The same last name with a first name that does not match finds nothing, and so does a
        ' fresh random last name with an empty first name.
        Assert.Empty(FindByName(strLastName, "Bob").Patients)
        Assert.Empty(FindByName("Nobody" & Guid.NewGuid.ToString("N"), "").Patients)
    End Sub

    <Fact>
    Public Sub FindByPhoneNoTakesTheRowsOfItsSqlFunction()
        ' The patient is saved first, and its set is kept so the phone number can be read back
        ' from it below.
        Dim objPatient As CdsDataSet = NewPatient("Test" & Guid.NewGuid.ToString("N"), "Ann")
        Dim intPatientId As Integer = CInt(Execute(14, objPatient, 0, Operation.Add).RetValue)

        ' as FindPatient sends it: ModifyRead PhoneNo, the area code in Status, the number's start in Site
        Dim objDataSet As New PatientsDataSet
        objDataSet.EnforceConstraints = False
        objDataSet.Patients.AddPatient(objDataSet.Patients.NewPatient)
        ' "PhoneNo" in ModifyRead picks the phone search; the area code goes in a Status row and
        ' the number in a Site row, both under one StatusNSite.
        objDataSet.Patients(0).ModifyRead = "PhoneNo"
        objDataSet.StatusNSites.AddStatusNSite(objDataSet.StatusNSites.NewStatusNSite)
        objDataSet.StatusNSites(0).SetParentRow(objDataSet.Patients(0))
        objDataSet.Statuses.AddStatus(objDataSet.Statuses.NewStatus)
        objDataSet.Statuses(0).SetParentRow(objDataSet.StatusNSites(0))
        objDataSet.Statuses(0).Code = "416"
        objDataSet.Sites.AddSite(objDataSet.Sites.NewSite)
        objDataSet.Sites(0).SetParentRow(objDataSet.StatusNSites(0))
        ' With the number 5550199 from NewPatient, Universe becomes "5550199"; together with the
        ' code "416" the patient just saved must be among the rows.
        objDataSet.Sites(0).Universe = CStr(objPatient.PhoneNos(0).PhoneNo)

        Dim objFound As New PatientsDataSet
        objFound.ReadXml(New Xml.XmlNodeReader(Execute(1001, objDataSet, 1001, 19).Data))
        ' Other runs' patients share this phone number, so the result is filtered by PatientId
        ' rather than expected to hold one patient.
        Assert.Single(objFound.Patients.Select("PatientId = " & intPatientId))

        ' The same number under another area code must leave the patient out, which shows the area
        ' code narrows the search.
        objDataSet.Statuses(0).Code = "905"
        objFound = New PatientsDataSet
        objFound.ReadXml(New Xml.XmlNodeReader(Execute(1001, objDataSet, 1001, 19).Data))
        Assert.Empty(objFound.Patients.Select("PatientId = " & intPatientId))
    End Sub

    <Fact>
    Public Sub PatientWrittenWithDeletedSetIsGone()
        ' Two patients share one unique last name, so the later find tells the deleted one from
        ' the kept one by first name alone.
        Dim strLastName As String = "Test" & Guid.NewGuid.ToString("N")
        Dim intPatientId As Integer = CInt(Execute(14, NewPatient(strLastName, "Ann"), 0, Operation.Add).RetValue)
        Execute(14, NewPatient(strLastName, "Bob"), 0, Operation.Add)

        Dim objDataSet As CdsDataSet = NewPatient(strLastName, "Ann")
        ' The rewrite carries the first patient's id and Deleted True and goes out as an Update,
        ' not as a new patient.
        objDataSet.Patients(0).PatientId = intPatientId
        objDataSet.Patients(0).Deleted = True
        Execute(14, objDataSet, 0, Operation.Update)

        ' An empty first name searches on "*" alone, so every patient of that last name comes
        ' back; only the second may remain.
        Assert.Equal("Bob", Assert.Single(FindByName(strLastName, "").Names).FirstName)
    End Sub

    <Fact>
    Public Sub WrongMajorVersionComesBackAsTheServersError()
        ' The client sends version 2005.001 and the server, whose version the expected text gives
        ' as 1005.001, refuses the message with error number 100, which the proxy raises as a
        ' HeroException.
        Dim objException As HeroException = Assert.Throws(Of HeroException)( _
            Function() Execute(1001, FindByNameDataSet(), 1001, 19, 2005.001D))
        Assert.Equal(100, objException.Number)
        Assert.StartsWith("Client message major version (2005.001) does not equal server message major version (1005.001).", objException.Message)
    End Sub

    ''' <summary>
    ''' One empty patient row, enough to make a well-formed message for the version check.
    ''' </summary>
    Private Function FindByNameDataSet() As PatientsDataSet
        Dim objDataSet As New PatientsDataSet
        objDataSet.EnforceConstraints = False
        objDataSet.Patients.AddPatient(objDataSet.Patients.NewPatient)
        Return objDataSet
    End Function

    <Fact>
    Public Sub SiteReadAsTheClientStartSendsItAddsNoSynchronizeRow()
        ' the site's own synchronize row ("*") answered as Site (2000): the server audits the request, and writes none of it
        Dim objDataSet As New SynchronizeDataSet
        objDataSet.EnforceConstraints = False
        ' One Synchronize row with one Site row under it, whose namespace is set to "*".
        objDataSet.Synchronizes.AddSynchronize(objDataSet.Synchronizes.NewSynchronize)
        objDataSet.Sites.AddSite(objDataSet.Sites.NewSite)
        objDataSet.Sites(0).SetParentRow(objDataSet.Synchronizes(0))
        objDataSet.Sites(0)._NameSpace = "*"
        ' Sent twice so that a row the first read wrote would show up on the second; each reply
        ' must hold exactly one Synchronize row with FmsIsSsl 0.
        For intTime As Integer = 1 To 2
            Dim objFound As New SynchronizeDataSet
            objFound.ReadXml(New Xml.XmlNodeReader(Execute(2001, objDataSet, 2000, Operation.AuditRead).Data))
            Assert.Equal(0, Assert.Single(objFound.Synchronizes).FmsIsSsl)
        Next
    End Sub

    <Fact>
    Public Sub SiteMessageRunsThePendingDatabaseUpdate()
        ' A unique table name keeps runs apart in the shared database.
        Dim strTable As String = "UpdateTest" & Guid.NewGuid.ToString("N")
        Dim objProxy As New Proxy
        objProxy.Url = mobjHost.Url
        Dim objMessage As New HeroMessage
        ' TransmizeSql runs Command as SQL on the server's database.
        objMessage.Operation = Operation.TransmizeSql
        ' a script of two batches, its line breaks written $/r$/n
        objMessage.Command = "INSERT INTO ""update"" (notes, versionno) VALUES ('CREATE TABLE " & strTable & " (a integer)$/r$/nGO$/r$/n" & _
            "INSERT INTO " & strTable & " VALUES (1)', 1016)"
        ' Queues the script as a row of the "update" table with version number 1016, to run on the
        ' next site message.
        objProxy.Execute(objMessage)

        ' A Query message answered as dataset 2000 runs the queued update before answering.
        Dim objSite As New HeroMessage
        objSite.RetDataSet = 2000
        objSite.Operation = Operation.Query
        objProxy.Execute(objSite)

        ' the update made the table, and the database counts as up to date (else this SQL is refused)
        objMessage.Command = "DROP TABLE " & strTable
        ' The DROP succeeds only because the update created the table.
        objProxy.Execute(objMessage)
        ' a done update does not run again
        objProxy.Execute(objSite)
        ' Had the second Query run the update again, the table would exist and this DROP would
        ' pass; it must fail instead.
        Assert.Throws(Of HeroException)(Function() objProxy.Execute(objMessage))
    End Sub

    <Fact>
    Public Sub ReportReadAndSavedAgainIsUpdated()
        ' A unique report code keeps this report apart from other runs' reports.
        Dim strCode As String = "Test" & Guid.NewGuid.ToString("N")
        Dim objReports As New ReportDataSet
        objReports.EnforceConstraints = False
        objReports.Reports.AddReport(objReports.Reports.NewReport)
        objReports.Reports(0).Code = strCode
        objReports.Reports(0).XmlText = "<Report />"
        Execute(12, objReports, 0, Operation.Add)
        ' With XmlText cleared the same set serves afterwards as a read request keyed by the code
        ' alone.
        objReports.Reports(0).SetXmlTextNull()

        ' as the designer: read by code, change, save
        Dim objRead As New ReportDataSet
        ' The read copy is changed and sent back as an Update.
        objRead.ReadXml(New Xml.XmlNodeReader(Execute(12, objReports, 12, Operation.AuditRead).Data))
        objRead.Reports(0).XmlText = "<Report Name=""B"" />"
        Execute(12, objRead, 0, Operation.Update)

        objRead = New ReportDataSet
        ' Reading by code again must give one report with the new text, so the Update wrote the
        ' existing row rather than adding a second one.
        objRead.ReadXml(New Xml.XmlNodeReader(Execute(12, objReports, 12, Operation.AuditRead).Data))
        Assert.Equal("<Report Name=""B"" />", Assert.Single(objRead.Reports).XmlText)
    End Sub

    <Fact>
    Public Sub WriteOfATakenKeyIsRecordExist()
        ' The unique code is used both as the index name and as the one code value the index
        ' covers.
        Dim strCode As String = "Test" & Guid.NewGuid.ToString("N")
        Dim objSql As New HeroMessage
        objSql.Operation = Operation.TransmizeSql
        ' A partial unique index on this one value makes only the test's own rows collide, leaving
        ' other codes in the table free to repeat.
        objSql.Command = "CREATE UNIQUE INDEX " & strCode & " ON code (code) WHERE code = '" & strCode & "'"
        Dim objProxy As New Proxy
        objProxy.Url = mobjHost.Url
        objProxy.Execute(objSql)
        Try
            Dim objDataSet As New CodeDataSet
            objDataSet.EnforceConstraints = False
            objDataSet.Codes.AddCode(objDataSet.Codes.NewCode)
            objDataSet.Codes(0).Code = strCode
            ' The first Add passes; the same set sent again breaks the index, and the server must
            ' report it with the RecordExist number.
            Execute(10, objDataSet, 0, Operation.Add)
            Assert.Equal(CInt(HeroException.ErrorEnum.RecordExist), _
                Assert.Throws(Of HeroException)(Function() Execute(10, objDataSet, 0, Operation.Add)).Number)
        Finally
            ' Dropped in Finally so the index goes even when an assertion fails.
            objSql.Command = "DROP INDEX " & strCode
            objProxy.Execute(objSql)
        End Try
    End Sub

    <Fact>
    Public Sub SqlCommandRunsBatchBetweenGoLines()
        Dim objMessage As New HeroMessage
        objMessage.Operation = Operation.TransmizeSql
        ' GO lines split the script into batches, and a lowercase "go" splits it too; both batches
        ' here are valid.
        objMessage.Command = "SELECT 1/r/nGO/r/nSELECT 2/r/ngo/r/n"
        Dim objProxy As New Proxy
        objProxy.Url = mobjHost.Url
        objProxy.Execute(objMessage)

        ' The second batch is invalid SQL, so the whole command must fail even though the first
        ' batch is valid.
        objMessage.Command = "SELECT 1/r/nGO/r/nSELEC 2/r/nGO/r/n"
        Assert.Throws(Of HeroException)(Function() objProxy.Execute(objMessage))
    End Sub

    ' == the billing-file plug-ins (ProcessBillingFile.vb) as a transmission runs them on a site: a provider with a billing number
    ' at the site, one of its bills, the files the ministry answers with

    Friend Function NewProvider(ByVal strSiteNo As String, ByVal strBillingNo As String) As Integer
        ' Saves a provider whose role has a "BillingNo" identifier and a role site named by the
        ' site number, and returns the id the Add gives back.
        Dim objDataSet As New ProviderDataSet
        objDataSet.EnforceConstraints = False
        objDataSet.Providers.AddProvider(objDataSet.Providers.NewProvider)
        objDataSet.Providers(0).PrepareMri = True
        objDataSet.Providers(0).OfficeCode = "N"
        objDataSet.Roles.AddRole(objDataSet.Roles.NewRole)
        objDataSet.Roles(0).SetParentRow(objDataSet.Providers(0))
        objDataSet.RoleIDs.AddRoleID(objDataSet.RoleIDs.NewRoleID)
        objDataSet.RoleIDs(0).SetParentRow(objDataSet.Roles(0))
        objDataSet.RoleIDs(0).Identifier = strBillingNo
        objDataSet.RoleIDTypes.AddRoleIDType(objDataSet.RoleIDTypes.NewRoleIDType)
        objDataSet.RoleIDTypes(0).SetParentRow(objDataSet.RoleIDs(0))
        objDataSet.RoleIDTypes(0).Code = "BillingNo"
        objDataSet.RoleSites.AddRoleSite(objDataSet.RoleSites.NewRoleSite)
        objDataSet.RoleSites(0).SetParentRow(objDataSet.Roles(0))
        objDataSet.RoleSites(0)._NameSpace = strSiteNo
        Return CInt(Execute(13, objDataSet, 0, Operation.Add).RetValue)
    End Function

    ''' <summary>A bill of one item (A007A, 33.70 on 12/1/2026) for the health number 1234567890 AB; Nothing as the status reads it.</summary>
    Friend Function NewInvoice(ByVal strBillingNo As String, ByVal strInvoiceNo As String, ByVal strStatus As String) As InvoiceDataSet
        ' With a status, builds and adds a bill and returns the set that was sent; with Nothing,
        ' sends only the invoice number as a key and returns the server's answer, so one helper
        ' both creates and reads back bills.
        Dim objDataSet As New InvoiceDataSet
        objDataSet.EnforceConstraints = False
        objDataSet.Invoices.AddInvoice(objDataSet.Invoices.NewInvoice)
        objDataSet.InvoiceNos.AddInvoiceNo(objDataSet.InvoiceNos.NewInvoiceNo)
        objDataSet.InvoiceNos(0).SetParentRow(objDataSet.Invoices(0))
        objDataSet.InvoiceNos(0).SiteInvoiceNo = strInvoiceNo
        If strStatus Is Nothing Then
            Dim objRead As New InvoiceDataSet
            ' Reads by invoice number alone, so the result holds whatever status and results the
            ' server now keeps for that bill.
            objRead.ReadXml(New Xml.XmlNodeReader(Execute(15, objDataSet, 15, 19).Data))
            Return objRead
        End If
        objDataSet.Statuses.AddStatus(objDataSet.Statuses.NewStatus)
        objDataSet.Statuses(0).SetParentRow(objDataSet.Invoices(0))
        objDataSet.Statuses(0).Code = strStatus
        objDataSet.Roles.AddRole(objDataSet.Roles.NewRole)
        objDataSet.Roles(0).SetParentRow(objDataSet.Invoices(0))
        objDataSet.RoleIDs.AddRoleID(objDataSet.RoleIDs.NewRoleID)
        objDataSet.RoleIDs(0).SetParentRow(objDataSet.Roles(0))
        ' The billing number ties the bill to the provider NewProvider saved with the same number.
        objDataSet.RoleIDs(0).Identifier = strBillingNo
        objDataSet.Patients.AddPatient(objDataSet.Patients.NewPatient)
        objDataSet.Patients(0).SetParentRow(objDataSet.Invoices(0))
        objDataSet.Patients(0).BirthDate = #3/4/1970#
        objDataSet.PatientIDs.AddPatientID(objDataSet.PatientIDs.NewPatientID)
        objDataSet.PatientIDs(0).SetParentRow(objDataSet.Patients(0))
        objDataSet.PatientIDs(0).Identifier = "1234567890"
        objDataSet.PatientIDs(0).Version = "AB"
        objDataSet.PatientIDTypes.AddPatientIDType(objDataSet.PatientIDTypes.NewPatientIDType)
        objDataSet.PatientIDTypes(0).SetParentRow(objDataSet.PatientIDs(0))
        objDataSet.PatientIDTypes(0).Code = "HealthNo"
        ' The bill carries the same version code as the patient's health number.
        objDataSet.Invoices(0).Version = "AB"
        objDataSet.InvoiceItems.AddInvoiceItem(objDataSet.InvoiceItems.NewInvoiceItem)
        objDataSet.InvoiceItems(0).SetParentRow(objDataSet.Invoices(0))
        objDataSet.InvoiceItems(0).ItemDate = #12/1/2026#
        objDataSet.InvoiceItems(0).BillAmt = 33.7D
        objDataSet.InvoiceItems(0).Quantity = 1
        objDataSet.ItemFees.AddItemFee(objDataSet.ItemFees.NewItemFee)
        objDataSet.ItemFees(0).SetParentRow(objDataSet.InvoiceItems(0))
        objDataSet.ItemFees(0).Code = "A007A"
        Execute(15, objDataSet, 0, Operation.Add)
        Return objDataSet
    End Function

    ''' <summary>A file as Files.vb adds it: its text, the site, the provider's billing number.</summary>
    Friend Sub NewFile(ByVal strSiteNo As String, ByVal strBillingNo As String, ByVal strFileName As String, ByVal strNotes As String)
        ' Adds one file row holding its text in Notes, a file number under the site, and a role
        ' carrying the billing number, as a TransmizeAdd.
        Dim objDataSet As New FileDataSet
        objDataSet.EnforceConstraints = False
        objDataSet.Files.AddFile(objDataSet.Files.NewFile)
        objDataSet.Files(0).FileName = strFileName
        objDataSet.Files(0).Notes = strNotes
        objDataSet.FileNos.AddFileNo(objDataSet.FileNos.NewFileNo)
        objDataSet.FileNos(0).SetParentRow(objDataSet.Files(0))
        objDataSet.Sites.AddSite(objDataSet.Sites.NewSite)
        objDataSet.Sites(0).SetParentRow(objDataSet.FileNos(0))
        objDataSet.Sites(0)._NameSpace = strSiteNo
        objDataSet.Roles.AddRole(objDataSet.Roles.NewRole)
        objDataSet.Roles(0).SetParentRow(objDataSet.Files(0))
        objDataSet.RoleIDs.AddRoleID(objDataSet.RoleIDs.NewRoleID)
        objDataSet.RoleIDs(0).SetParentRow(objDataSet.Roles(0))
        objDataSet.RoleIDs(0).Identifier = strBillingNo
        Execute(28, objDataSet, 0, Operation.TransmizeAdd)
    End Sub

    ''' <summary>The FMS hands the site a set of this kind (File 28, Mri 101, ObecIn 2008): its plug-in runs (operation 17).</summary>
    Private Sub Transmit(ByVal intDataSet As Integer, ByVal strSiteNo As String)
        ' Factory makes the set for the given number; one row is added to its first table with
        ' Deleted True and the rest left unset, and the message goes out with version 1001.001,
        ' the site number and a fresh ProcessID.
        Dim objDataSet As DataSet = Factory.DataSet(intDataSet)
        objDataSet.EnforceConstraints = False
        objDataSet.Tables(0).Rows.Add(objDataSet.Tables(0).NewRow())
        objDataSet.Tables(0).Rows(0)("Deleted") = True
        Dim objMessage As New HeroMessage
        objMessage.InDataSet = intDataSet
        objMessage.Operation = Operation.TransmizeUpDateSiteDate
        objMessage.Version = 1001.001D
        objMessage.SiteNo = strSiteNo
        objMessage.ProcessID = Guid.NewGuid.ToString
        objMessage.Data = New Xml.XmlDataDocument(New DataProcess().Compact(objDataSet))
        Dim objProxy As New Proxy
        objProxy.Url = mobjHost.Url
        objProxy.Execute(objMessage)
    End Sub

    <Fact>
    Public Sub ATransmitReadOfNoRowsReadsNone()
        ' Replication and process ids no earlier call has used; the reply must count zero
        ' replicated rows.
        Dim objMessage As New HeroMessage
        objMessage.Operation = Operation.TransmizeRead
        objMessage.RetDataSet = 28
        objMessage.ReplicateID = Guid.NewGuid.ToString
        objMessage.ProcessID = Guid.NewGuid.ToString
        Dim objProxy As New Proxy
        objProxy.Url = mobjHost.Url
        Assert.Equal(0, objProxy.Execute(objMessage).ReplicateCnt)
    End Sub

    <Fact>
    Public Sub ResponseFilesGoIntoTheBillsAndAFileThatFailsIsLogged()
        ' A unique site number, a random six-digit billing number (Next excludes its upper bound)
        ' and an eight-character invoice number tie every row of this test together.
        Dim strSiteNo As String = Guid.NewGuid.ToString("N")
        Dim strBillingNo As String = CStr(New Random().Next(100000, 999999))
        Dim strInvoiceNo As String = Left(Guid.NewGuid.ToString("N"), 8)
        NewProvider(strSiteNo, strBillingNo)
        NewInvoice(strBillingNo, strInvoiceNo, "Submitted")
        ' The header line both response files share; it names the provider's billing number and
        ' the bill's invoice number.
        Dim strClaim As String = "HR4" & "00000000001" & "1" & strBillingNo & "00" & strInvoiceNo & vbCrLf
        ' Amounts are written without a decimal point: 003370 for the bill's 33.70 and 003000 for
        ' the 30 the test then expects as paid.
        NewFile(strSiteNo, strBillingNo, "PA" & strBillingNo, strClaim & "HR5" & "00000000001" & "1" & "20261201" & "01" & "A007A" & " " & "003370" & "003000" & " " & vbCrLf)
        ' This file's item line has letters where the other file has digits, so processing it
        ' fails and is logged rather than applied.
        NewFile(strSiteNo, strBillingNo, "SA" & strBillingNo, strClaim & "HR5" & "00000000001" & "1" & "2026XX01" & vbCrLf)

        ' One transmission of dataset 28 runs the plug-in over both files of the site.
        Transmit(28, strSiteNo)

        Dim objInvoice As InvoiceDataSet = NewInvoice(strBillingNo, strInvoiceNo, Nothing)
        Assert.Equal("Paid", Assert.Single(objInvoice.Statuses).Code)
        Assert.Equal(30D, Assert.Single(objInvoice.InvoiceItemResults).PaidAmt)
        ' The log is shared by all tests on this host, so the check looks for the line naming this
        ' test's unique site number.
        Assert.Contains("Site # = " & strSiteNo & " Exception Catch (P/S): ", IO.File.ReadAllText(IO.Path.Combine(mobjHost.Folder, "App_Data/Log/Log.txt")))

        ' an error report sets the bill to Error
        NewFile(strSiteNo, strBillingNo, "EA" & strBillingNo, "HXH" & "1234567890AB19700304" & strInvoiceNo & vbCrLf)
        ' The error report names the health number, version and invoice number of the same bill.
        Transmit(28, strSiteNo)
        Assert.Equal("Error", Assert.Single(NewInvoice(strBillingNo, strInvoiceNo, Nothing).Statuses).Code)
    End Sub

    <Fact>
    Public Sub OpenBillsGoIntoTheClaimFileAndTheHealthCardCheckFile()
        Dim strSiteNo As String = Guid.NewGuid.ToString("N")
        Dim strBillingNo As String = CStr(New Random().Next(100000, 999999))
        Dim strInvoiceNo As String = Left(Guid.NewGuid.ToString("N"), 8)
        NewProvider(strSiteNo, strBillingNo)
        NewInvoice(strBillingNo, strInvoiceNo, "Open")
        ' In March, say, Chr(64 + 3) is "C", so billing number 123456 gives "?C123456.*"; the "?"
        ' is replaced below by "O" or "H" to match each file's name.
        Dim strName As String = "?" & Chr(64 + Today.Month) & strBillingNo & ".*"

        ' Dataset 2008 writes the check file into App_Data/Obec/In; exactly one such file with one
        ' line must exist, and the bill stays Open.
        Transmit(2008, strSiteNo)
        Dim strObec As String = Assert.Single(IO.Directory.GetFiles(IO.Path.Combine(mobjHost.Folder, "App_Data/Obec/In"), strName.Replace("?", "O")))
        Assert.Equal("OBEC011234567890AB", Assert.Single(IO.File.ReadAllLines(strObec)))
        Assert.Equal("Open", Assert.Single(NewInvoice(strBillingNo, strInvoiceNo, Nothing).Statuses).Code)

        Transmit(101, strSiteNo)
        ' Dataset 101 writes the claim file into App_Data/Mri with four lines, after which the
        ' bill must be Submitted.
        Dim strMri As String = Assert.Single(IO.Directory.GetFiles(IO.Path.Combine(mobjHost.Folder, "App_Data/Mri"), strName.Replace("?", "H")))
        Dim strLines As String() = IO.File.ReadAllLines(strMri)
        Assert.Equal(4, strLines.Length)
        Assert.StartsWith("HEBV03N", strLines(0))
        Assert.StartsWith("HEH1234567890AB19700304" & strInvoiceNo & "HCPP", strLines(1))
        Assert.StartsWith("HETA007A  0033700120261201", strLines(2))
        Assert.StartsWith("HEE0001000000001", strLines(3))
        Assert.Equal("Submitted", Assert.Single(NewInvoice(strBillingNo, strInvoiceNo, Nothing).Statuses).Code)
        ' a submitted bill is not claimed again
        Transmit(101, strSiteNo)
        ' Still a single file, so the second transmission wrote no new claim.
        Assert.Single(IO.Directory.GetFiles(IO.Path.Combine(mobjHost.Folder, "App_Data/Mri"), strName.Replace("?", "H")))
    End Sub

    ''' <summary>A second server: a copy of this one's web folder with these settings (key, value, ...) in its Web.config.</summary>
    Private Function NewHost(ByVal ParamArray strSettings() As String) As ServerHost
        ' Copies the current host's top-level files and its bin folder into a fresh temporary
        ' folder; other subfolders are not copied.
        Dim strFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(strFolder, "bin"))
        For Each strFile As String In IO.Directory.GetFiles(mobjHost.Folder).Concat(IO.Directory.GetFiles(IO.Path.Combine(mobjHost.Folder, "bin")))
            ' The destination drops the source folder's prefix, so …/src/bin/HeroHost.exe becomes
            ' <temp>/bin/HeroHost.exe.
            IO.File.Copy(strFile, strFolder & strFile.Substring(mobjHost.Folder.Length))
        Next
        Dim objConfig As New Xml.XmlDocument
        objConfig.Load(IO.Path.Combine(strFolder, "Web.config"))
        ' Settings come in pairs of key and value; an existing key has its value replaced, and a
        ' missing one is appended to appSettings.
        For intSetting As Integer = 0 To strSettings.Length - 1 Step 2
            Dim objSetting As Xml.XmlElement = objConfig.SelectSingleNode("//appSettings/add[@key='" & strSettings(intSetting) & "']")
            If objSetting Is Nothing Then objSetting = objConfig.SelectSingleNode("//appSettings").AppendChild(objConfig.CreateElement("add"))
            objSetting.SetAttribute("key", strSettings(intSetting))
            objSetting.SetAttribute("value", strSettings(intSetting + 1))
        Next
        objConfig.Save(IO.Path.Combine(strFolder, "Web.config"))
        ' The new host serves the copy and, being a copy, deletes it when disposed.
        Return New ServerHost(strFolder)
    End Function

    <Fact>
    Public Sub WithSiteUrlSetTheServerPassesTheMessageOnToThatSite()
        Dim strLastName As String = "Test" & Guid.NewGuid.ToString("N")
        Execute(14, NewPatient(strLastName, "Ann"), 0, Operation.Add)

        ' the second server points at this one, and can't reach a database of its own
        Dim objUri As New Uri(mobjHost.Url)
        Dim objFirst As ServerHost = mobjHost
        Using objPassThru As ServerHost = NewHost("Site URL", objUri.Authority, "Site WS", objUri.AbsolutePath.TrimStart("/"c), "Site SQL", "Host=127.0.0.1;Port=1")
            ' Execute and FindByName now talk to the second server; the Finally puts back the
            ' first host, which the remaining tests of the shared fixture go on using.
            mobjHost = objPassThru
            Try
                Assert.Equal("Ann", Assert.Single(FindByName(strLastName, "").Names).FirstName)
            Finally
                mobjHost = objFirst
            End Try
        End Using
    End Sub

    ''' <summary>Web.config written anew, as Process.vb saves it: ASP.NET takes it up in a new application, and the calls
    ''' that come meanwhile are answered as the web service answers them.</summary>
    <Fact>
    Public Sub CallsThatComeWhileTheServerTakesUpAChangedWebConfigAreAnswered()
        Dim objFirst As ServerHost = mobjHost
        Using objHost As ServerHost = NewHost()
            mobjHost = objHost
            Try
                Dim strConfig As String = IO.Path.Combine(objHost.Folder, "Web.config")
                ' Writing the same text again still rewrites Web.config, which ASP.NET takes up as
                ' a change.
                IO.File.WriteAllText(strConfig, IO.File.ReadAllText(strConfig))
                ' Calls keep coming for five seconds while the change is taken up, and each reply
                ' must carry RoleNos -1.
                Dim dtmEnd As Date = Now.AddSeconds(5)
                Do
                    Assert.Equal(-1, Execute(0, Nothing, 2000, Operation.Query).RoleNos)
                Loop Until Now > dtmEnd
            Finally
                mobjHost = objFirst
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SiteAnswerHasTheRolesOfTheUsersGroups()
        Dim objFirst As ServerHost = mobjHost
        ' Each group setting lists user names separated by commas; the same user appears in both
        ' lists, once with a capital letter.
        Using objHost As ServerHost = NewHost("Group HERO Administrators", "ann", "Group HERO Nurses", "bob,Ann")
            mobjHost = objHost
            Try
                ' NetworkCredential is set on the Proxy type, not on one proxy, so it is reset to
                ' Nothing in the Finally before other tests run.
                Proxy.NetworkCredential = New Net.NetworkCredential("ann", "")
                ' The user in both lists gets both roles, which shows the names match regardless
                ' of case.
                Assert.Equal(RoleType.Administrators Or RoleType.Nurse, CType(Execute(0, Nothing, 2000, Operation.Query).RoleNos, RoleType))
                Proxy.NetworkCredential = New Net.NetworkCredential("carl", "")
                ' A user in neither list gets no roles.
                Assert.Equal(0, Execute(0, Nothing, 2000, Operation.Query).RoleNos)
                ' a user name with no domain part, as a forms or local sign-in gives, has no HERO role
                Assert.False(HeroProcess.Process.IsInRole(New Security.Principal.GenericPrincipal(New Security.Principal.GenericIdentity("ann"), Nothing), RoleType.Administrators))
            Finally
                Proxy.NetworkCredential = Nothing
                mobjHost = objFirst
            End Try
        End Using
    End Sub


End Class
