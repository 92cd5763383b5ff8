Imports HeroClass

''' <summary>
''' Starts the web service host (001_HeroWebService/src/bin/HeroHost.exe) on a free port of 127.0.0.1 for the
''' server tests; PostgreSQL with the schema loaded (README) must be running.
''' </summary>
Public Class ServerHost
    Implements IDisposable

    Public ReadOnly Url As String
    Private ReadOnly mobjProcess As Diagnostics.Process

    Public Sub New()
        Dim objDirectory As New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not IO.File.Exists(IO.Path.Combine(objDirectory.FullName, "001_HeroWebService/src/bin/HeroHost.exe"))
            objDirectory = objDirectory.Parent
        End While
        Dim objListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        objListener.Start()
        Dim intPort As Integer = CType(objListener.LocalEndpoint, Net.IPEndPoint).Port
        objListener.Stop()
        Url = "http://127.0.0.1:" & intPort & "/HERO_WebService.asmx"
        mobjProcess = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mono", _
            """" & IO.Path.Combine(objDirectory.FullName, "001_HeroWebService/src/bin/HeroHost.exe") & """ " & intPort) With {.UseShellExecute = False})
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

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjProcess.Kill()
    End Sub
End Class

''' <summary>The server side: messages through HeroClass.Proxy to the web service, HeroProcess and PostgreSQL.</summary>
Public Class ServerTests
    Implements IClassFixture(Of ServerHost)

    Private ReadOnly mobjHost As ServerHost

    Public Sub New(ByVal objHost As ServerHost)
        mobjHost = objHost
    End Sub

    Private Function Execute(ByVal intInDataSet As Integer, ByVal objDataSet As DataSet, ByVal intRetDataSet As Integer, _
            ByVal intOperation As Integer, Optional ByVal decVersion As Decimal = 0) As HeroMessage
        Dim objMessage As New HeroMessage
        objMessage.User = "test"
        objMessage.InDataSet = intInDataSet
        objMessage.RetDataSet = intRetDataSet
        objMessage.Operation = intOperation
        objMessage.Version = decVersion
        If objDataSet IsNot Nothing Then objMessage.Data = New Xml.XmlDataDocument(New DataProcess().Compact(objDataSet))
        Dim objProxy As New Proxy
        objProxy.Url = mobjHost.Url
        Return objProxy.Execute(objMessage)
    End Function

    Private Function NewPatient(ByVal strLastName As String, ByVal strFirstName As String) As CdsDataSet
        Dim objDataSet As New CdsDataSet
        objDataSet.EnforceConstraints = False
        Dim objPatient As CdsDataSet.Patient = objDataSet.Patients.NewPatient
        objDataSet.Patients.AddPatient(objPatient)
        objPatient.Sex = "F"
        objPatient.BirthDate = #3/4/1970#
        Dim objName As CdsDataSet.Name = objDataSet.Names.NewName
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
        objPhoneNo.AreaCode = 416
        objPhoneNo.PhoneNo = 5550199
        Return objDataSet
    End Function

    ''' <summary>A find by name as FindPatient sends it: the names with a trailing "*".</summary>
    Private Function FindByName(ByVal strLastName As String, ByVal strFirstName As String) As PatientsDataSet
        Dim objDataSet As New PatientsDataSet
        objDataSet.EnforceConstraints = False
        Dim objPatient As PatientsDataSet.Patient = objDataSet.Patients.NewPatient
        objDataSet.Patients.AddPatient(objPatient)
        Dim objName As PatientsDataSet.Name = objDataSet.Names.NewName
        objName.SetParentRow(objPatient)
        objDataSet.Names.AddName(objName)
        objName.LastName = strLastName & "*"
        objName.FirstName = strFirstName & "*"
        Dim objReply As HeroMessage = Execute(1001, objDataSet, 1001, 19)
        Assert.NotNull(objReply.Data)
        Dim objRetDataSet As New PatientsDataSet
        objRetDataSet.EnforceConstraints = False
        objRetDataSet.ReadXml(New Xml.XmlNodeReader(objReply.Data))
        Return objRetDataSet
    End Function

    <Fact>
    Public Sub NewPatientIsFoundByNameAndAnUnknownNameFindsNothing()
        Dim strLastName As String = "Test" & Guid.NewGuid.ToString("N")

        Dim objReply As HeroMessage = Execute(14, NewPatient(strLastName, "Ann"), 0, Operation.Add)
        Assert.True(CInt(objReply.RetValue) > 0)

        Dim objFound As PatientsDataSet = FindByName(Left(strLastName, 20), "An")
        Dim objPatient As PatientsDataSet.Patient = Assert.Single(objFound.Patients)
        Assert.Equal(CInt(objReply.RetValue), objPatient.PatientId)
        Assert.Equal(#3/4/1970#, objPatient.BirthDate)
        Assert.Equal(strLastName, Assert.Single(objFound.Names).LastName)

        Assert.Empty(FindByName(strLastName, "Bob").Patients)
        Assert.Empty(FindByName("Nobody" & Guid.NewGuid.ToString("N"), "").Patients)
    End Sub

    <Fact>
    Public Sub FindByPhoneNoTakesTheRowsOfItsSqlFunction()
        Dim objPatient As CdsDataSet = NewPatient("Test" & Guid.NewGuid.ToString("N"), "Ann")
        Dim intPatientId As Integer = CInt(Execute(14, objPatient, 0, Operation.Add).RetValue)

        ' as FindPatient sends it: ModifyRead PhoneNo, the area code in Status, the number's start in Site
        Dim objDataSet As New PatientsDataSet
        objDataSet.EnforceConstraints = False
        objDataSet.Patients.AddPatient(objDataSet.Patients.NewPatient)
        objDataSet.Patients(0).ModifyRead = "PhoneNo"
        objDataSet.StatusNSites.AddStatusNSite(objDataSet.StatusNSites.NewStatusNSite)
        objDataSet.StatusNSites(0).SetParentRow(objDataSet.Patients(0))
        objDataSet.Statuses.AddStatus(objDataSet.Statuses.NewStatus)
        objDataSet.Statuses(0).SetParentRow(objDataSet.StatusNSites(0))
        objDataSet.Statuses(0).Code = "416"
        objDataSet.Sites.AddSite(objDataSet.Sites.NewSite)
        objDataSet.Sites(0).SetParentRow(objDataSet.StatusNSites(0))
        objDataSet.Sites(0).Universe = CStr(objPatient.PhoneNos(0).PhoneNo)

        Dim objFound As New PatientsDataSet
        objFound.ReadXml(New Xml.XmlNodeReader(Execute(1001, objDataSet, 1001, 19).Data))
        Assert.Single(objFound.Patients.Select("PatientId = " & intPatientId))

        objDataSet.Statuses(0).Code = "905"
        objFound = New PatientsDataSet
        objFound.ReadXml(New Xml.XmlNodeReader(Execute(1001, objDataSet, 1001, 19).Data))
        Assert.Empty(objFound.Patients.Select("PatientId = " & intPatientId))
    End Sub

    <Fact>
    Public Sub PatientWrittenWithDeletedSetIsGone()
        Dim strLastName As String = "Test" & Guid.NewGuid.ToString("N")
        Dim intPatientId As Integer = CInt(Execute(14, NewPatient(strLastName, "Ann"), 0, Operation.Add).RetValue)
        Execute(14, NewPatient(strLastName, "Bob"), 0, Operation.Add)

        Dim objDataSet As CdsDataSet = NewPatient(strLastName, "Ann")
        objDataSet.Patients(0).PatientId = intPatientId
        objDataSet.Patients(0).Deleted = True
        Execute(14, objDataSet, 0, Operation.Update)

        Assert.Equal("Bob", Assert.Single(FindByName(strLastName, "").Names).FirstName)
    End Sub

    <Fact>
    Public Sub WrongMajorVersionComesBackAsTheServersError()
        Dim objException As HeroException = Assert.Throws(Of HeroException)( _
            Function() Execute(1001, FindByNameDataSet(), 1001, 19, 2005.001D))
        Assert.Equal(100, objException.Number)
        Assert.StartsWith("Client message major version (2005.001) does not equal server message major version (1005.001).", objException.Message)
    End Sub

    Private Function FindByNameDataSet() As PatientsDataSet
        Dim objDataSet As New PatientsDataSet
        objDataSet.EnforceConstraints = False
        objDataSet.Patients.AddPatient(objDataSet.Patients.NewPatient)
        Return objDataSet
    End Function

    <Fact>
    Public Sub SiteMessageRunsThePendingDatabaseUpdate()
        Dim strTable As String = "UpdateTest" & Guid.NewGuid.ToString("N")
        Dim objProxy As New Proxy
        objProxy.Url = mobjHost.Url
        Dim objMessage As New HeroMessage
        objMessage.Operation = Operation.TransmizeSql
        objMessage.Command = "INSERT INTO ""update"" (notes, versionno) VALUES ('CREATE TABLE " & strTable & " (a integer)', 1016)"
        objProxy.Execute(objMessage)

        Dim objSite As New HeroMessage
        objSite.RetDataSet = 2000
        objSite.Operation = Operation.Query
        objProxy.Execute(objSite)

        ' the update made the table, and the database counts as up to date (else this SQL is refused)
        objMessage.Command = "DROP TABLE " & strTable
        objProxy.Execute(objMessage)
        ' a done update does not run again
        objProxy.Execute(objSite)
        Assert.Throws(Of HeroException)(Function() objProxy.Execute(objMessage))
    End Sub

    <Fact>
    Public Sub SqlCommandRunsBatchBetweenGoLines()
        Dim objMessage As New HeroMessage
        objMessage.Operation = Operation.TransmizeSql
        objMessage.Command = "SELECT 1/r/nGO/r/nSELECT 2/r/ngo/r/n"
        Dim objProxy As New Proxy
        objProxy.Url = mobjHost.Url
        objProxy.Execute(objMessage)

        objMessage.Command = "SELECT 1/r/nGO/r/nSELEC 2/r/nGO/r/n"
        Assert.Throws(Of HeroException)(Function() objProxy.Execute(objMessage))
    End Sub

End Class
