Imports HeroClass

''' <summary>HeroClass: the SOAP client's answers and errors, password encryption, the dataset ids, and the DataSet helpers.</summary>
Public Class HeroClassTests

  ''' <summary>A one-request web server on 127.0.0.1 that answers with the given status and SOAP body, or not at all.</summary>
  Private Class OneAnswer
    ''' <summary>
    ''' The base address with the free port, ending in a slash as HttpListener prefixes require;
    ''' Execute points the proxy at it.
    ''' </summary>
    Public Url As String
    ''' <summary>
    ''' The raw body the client posted, read on the server thread before any answer is written, so a
    ''' call that got its answer can read it.
    ''' </summary>
    Public Request As String
    Private ReadOnly mobjListener As New System.Net.HttpListener
    Private ReadOnly mobjThread As Threading.Thread

    Public Sub New(ByVal intStatus As Integer, ByVal strBody As String)
      ' Port 0 lets the system pick a free loopback port; this listener is stopped at once so that
      ' the HttpListener can take that port.
      Dim objTcp As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
      objTcp.Start()
      Url = "http://127.0.0.1:" & CType(objTcp.LocalEndpoint, System.Net.IPEndPoint).Port & "/"
      objTcp.Stop()
      mobjListener.Prefixes.Add(Url)
      mobjListener.Start()
      mobjThread = New Threading.Thread(Sub()
                                          ' GetContext blocks until the first request arrives; the
                                          ' thread serves that one request and ends, so only one
                                          ' request is ever answered.
                                          Dim objContext As System.Net.HttpListenerContext = mobjListener.GetContext()
                                          Request = New IO.StreamReader(objContext.Request.InputStream).ReadToEnd()
                                          ' Status 0 sends no reply at all and leaves the
                                          ' connection open, so the client runs into its timeout.
                                          If intStatus = 0 Then Exit Sub
                                          objContext.Response.StatusCode = intStatus
                                          objContext.Response.ContentType = "text/xml; charset=utf-8"
                                          Dim bytBody() As Byte = Text.Encoding.UTF8.GetBytes(strBody)
                                          objContext.Response.OutputStream.Write(bytBody, 0, bytBody.Length)
                                          ' Closing the response completes it, and that is what
                                          ' lets the client's call return.
                                          objContext.Response.Close()
                                        End Sub)
      ' As a background thread it cannot keep the test process alive when no request ever comes.
      mobjThread.IsBackground = True
      mobjThread.Start()
    End Sub

    Public Sub [Stop]()
      ' Abort shuts the listener down at once, dropping any connection still open, such as the
      ' unanswered one of status 0.
      mobjListener.Abort()
    End Sub
  End Class

  Private Shared Function Envelope(ByVal strBody As String) As String
    ' Wraps strBody in a SOAP 1.1 envelope, the form in which the server's answer arrives.
    Return "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" & _
      strBody & "</soap:Body></soap:Envelope>"
  End Function

  ''' <summary>
  ''' Sends one message to the one-answer server with a 2-second timeout and stops the server
  ''' whether the call returns or throws.
  ''' </summary>
  Private Shared Function Execute(ByVal objServer As OneAnswer, ByVal objMessage As HeroMessage) As HeroMessage
    Dim objProxy As New Proxy
    objProxy.Url = objServer.Url
    objProxy.Timeout = 2000
    Try
      Return objProxy.Execute(objMessage)
    Finally
      objServer.Stop()
    End Try
  End Function

  <Fact()> _
  Public Sub ExecuteSendsTheVersionAndKeepsTheSiteRoles()
    Dim objServer As New OneAnswer(200, Envelope("<ExecuteResult xmlns=""http://www.vendor.example""><RoleNos>5</RoleNos><RetValue>42</RetValue>" & _
      "<Data><PatientsDataSet><Name><LastName>Smith</LastName></Name></PatientsDataSet></Data></ExecuteResult>"))
    Dim objMessage As New HeroMessage
    objMessage.Operation = Operation.AuditRead
    objMessage.RetDataSet = 2000
    Dim objReply As HeroMessage = Execute(objServer, objMessage)

    ' The posted envelope must hold the InMessage element in the service's namespace and the
    ' version number that the proxy adds.
    Assert.Contains("<InMessage xmlns=""http://www.vendor.example"">", objServer.Request)
    Assert.Contains("<Version>1005.001</Version>", objServer.Request)
    Assert.Equal("42", objReply.RetValue)
    Assert.Equal(5, Proxy.RoleNos) ' the roles of a Site (2000) answer are kept
    Dim objDataSet As New System.Data.DataSet
    ' Data comes back as an XML node; reading it through a node reader infers one table per nested
    ' element, so Name becomes a table with a LastName column.
    objDataSet.ReadXml(New Xml.XmlNodeReader(objReply.Data))
    Assert.Equal("Smith", objDataSet.Tables("Name").Rows(0)("LastName"))
  End Sub

  <Fact()> _
  Public Sub ServerFaultBecomesItsHeroException()
    ' The fault as Process.Execute throws it: SoapException(Nothing, ServerFaultCode, Number & ":" & Message, ...),
    ' so "Number:Message" travels as the fault's actor.
    Dim objServer As New OneAnswer(500, Envelope("<soap:Fault><faultcode>soap:Server</faultcode>" & _
      "<faultstring>Exception of type 'System.Web.Services.Protocols.SoapException' was thrown.</faultstring>" & _
      "<faultactor>101:Record exists</faultactor></soap:Fault>"))

    ' Assert.Throws passes only for exactly HeroException, so neither a SoapException nor a
    ' subclass would do.
    Dim objException As HeroException = Assert.Throws(Of HeroException)(Function() Execute(objServer, New HeroMessage))
    ' The actor "101:Record exists" is split at the colon: 101 becomes Number, which must be the
    ' RecordExist member, and the rest becomes Message.
    Assert.Equal(HeroException.ErrorEnum.RecordExist, CType(objException.Number, HeroException.ErrorEnum))
    Assert.Equal("Record exists", objException.Message)
  End Sub

  <Fact()> _
  Public Sub HttpErrorAndTimeoutBecomeHeroExceptions()
    ' A 404 with a body that is not SOAP still turns into a HeroException, and its message names
    ' the status.
    Dim objException As HeroException = Assert.Throws(Of HeroException)(Function() Execute(New OneAnswer(404, "Not Found"), New HeroMessage))
    Assert.Contains("404", objException.Message)

    ' Status 0 never answers, so the 2000 ms timeout set in Execute runs out; the message is
    ' matched on a fragment only.
    objException = Assert.Throws(Of HeroException)(Function() Execute(New OneAnswer(0, ""), New HeroMessage))
    Assert.Contains("operation has time", objException.Message)
  End Sub

  <Fact()> _
  Public Sub EncryptIsReversedByDecryptWithTheSameFlag()
    For Each blnRegistry As Boolean In New Boolean() {True, False}
      ' Both flag values are tried, and each cipher must be decrypted with the flag it was made
      ' with.
      Dim strCipher As String = Proxy.Encrypt("s3cret pässword", blnRegistry)
      ' The cipher must not show the plain text, and the non-ASCII "ä" must survive the round
      ' trip.
      Assert.DoesNotContain("s3cret", strCipher)
      Assert.Equal("s3cret pässword", Proxy.Decrypt(strCipher, blnRegistry))
    Next
    ' Decrypting Nothing gives an empty string rather than an error.
    Assert.Equal("", Proxy.Decrypt(Nothing, True))
  End Sub

  <Fact()> _
  Public Sub FactoryBuildsTheTypedSetOfEachId()
    ' IsType checks the exact type, so the last case shows that an unknown id gets a plain untyped
    ' DataSet and not one of the typed sets.
    Assert.IsType(Of PatientsDataSet)(Factory.DataSet(1001))
    Assert.IsType(Of CdsDataSet)(Factory.DataSet(14))
    Assert.IsType(Of ProviderDataSet)(Factory.DataSet(13))
    Assert.IsType(Of LicenceDataSet)(Factory.DataSet(2009))
    Assert.IsType(Of System.Data.DataSet)(Factory.DataSet(99999))
  End Sub

  ''' <summary>
  ''' Two tables: Patient, with its flags and the ModifyRead text, and PatientID, related to Patient
  ''' by Id; patient 2 is marked Deleted.
  ''' </summary>
  Private Shared Function Patients() As System.Data.DataSet
    Dim objDataSet As New System.Data.DataSet("PatientsDataSet")
    Dim objTable As DataTable = objDataSet.Tables.Add("Patient")
    objTable.Columns.Add("Id", GetType(Integer))
    objTable.Columns.Add("Name", GetType(String))
    objTable.Columns.Add("Deleted", GetType(Boolean))
    objTable.Columns.Add("Check", GetType(Boolean))
    objTable.Columns.Add("ModifyRead", GetType(String))
    Dim objChild As DataTable = objDataSet.Tables.Add("PatientID")
    objChild.Columns.Add("Id", GetType(Integer))
    objChild.Columns.Add("Identifier", GetType(String))
    ' The relation ties each PatientID row to the Patient row with the same Id, which is how
    ' removing patient 2 can take identifier B2 with it.
    objDataSet.Relations.Add(objTable.Columns("Id"), objChild.Columns("Id"))
    objTable.Rows.Add(1, "Kept", False, False, "Profile")
    objTable.Rows.Add(2, "Gone", True, False, "Profile")
    objChild.Rows.Add(1, "A1")
    objChild.Rows.Add(2, "B2")
    ' AcceptChanges leaves every row Unchanged, so the tests' later edits are the only pending
    ' changes.
    objDataSet.AcceptChanges()
    Return objDataSet
  End Function

  <Fact()> _
  Public Sub CompactLeavesFalseFlagsOutAndUnCleanPutsThemBack()
    Dim objDataSet As System.Data.DataSet = Patients()
    Dim objCompact As System.Data.DataSet = New DataProcess().Compact(objDataSet)

    ' Compact works on a copy: the original keeps its False flag while the copy's flag is null.
    Assert.NotSame(objDataSet, objCompact)
    Assert.False(CBool(objDataSet.Tables(0).Rows(0)("Check")))
    Assert.True(objCompact.Tables(0).Rows(0).IsNull("Check"))
    Assert.True(CBool(objCompact.Tables(0).Rows(1)("Deleted")))
    ' Null columns are left out of the XML, so a False flag adds nothing to the compact data sent.
    Assert.DoesNotContain("<Check>", New Xml.XmlDataDocument(objCompact).OuterXml)

    ' UnClean puts False back into the empty flags and accepts the result, leaving no pending
    ' changes.
    Call New DataProcess().UnClean(objCompact)
    Assert.False(CBool(objCompact.Tables(0).Rows(0)("Check")))
    Assert.False(objCompact.HasChanges())
  End Sub

  <Fact()> _
  Public Sub CleanDropsDeletedRowsAndEmptiesFlags()
    Dim objDataSet As System.Data.DataSet = Patients()
    Call New DataProcess().Clean(objDataSet)

    ' Patient 2 was marked Deleted, so Clean removes it, and its PatientID row goes with it.
    Assert.Equal(1, objDataSet.Tables("Patient").Rows.Count)
    Assert.Equal("Kept", objDataSet.Tables("Patient").Rows(0)("Name"))
    Assert.Equal(1, objDataSet.Tables("PatientID").Rows.Count)
    ' On the row that is kept, both the Deleted flag and the ModifyRead text are emptied.
    Assert.True(objDataSet.Tables("Patient").Rows(0).IsNull("Deleted"))
    Assert.True(objDataSet.Tables("Patient").Rows(0).IsNull("ModifyRead"))
  End Sub

  <Fact()> _
  Public Sub CompareCountsRealChangesOnly()
    Dim objDataSet As System.Data.DataSet = Patients()
    Dim objRow As DataRow = objDataSet.Tables("PatientID").Rows(0)
    ' Setting the Check flag and writing the same "A1" back must not count as a change.
    objDataSet.Tables("Patient").Rows(0)("Check") = True
    objRow("Identifier") = "A1"
    Assert.False(New DataProcess().Compare(objDataSet))

    objRow("Identifier") = "A2"
    ' A real new value, "A2", is seen both by CompareRow for that row and by Compare for the whole
    ' set.
    Assert.True(New DataProcess().CompareRow(objDataSet, objRow.Table, objRow))
    Assert.True(New DataProcess().Compare(objDataSet))
  End Sub

  <Fact()> _
  Public Sub AdjustUtcMovesTimesButNotDates()
    Dim objDataSet As New System.Data.DataSet
    Dim objTable As DataTable = objDataSet.Tables.Add("Appointment")
    objTable.Columns.Add("BegDate", GetType(Date))
    objTable.Columns.Add("BirthDate", GetType(Date))
    objTable.Rows.Add(#3/1/2024 9:30:00 AM#, #3/1/1960#)
    ' With an offset of -5 hours, the 9:30 BegDate becomes 4:30 on the same day, while BirthDate
    ' keeps its value.
    Call New DataProcess().AdjustUtc(objDataSet, -5)

    Assert.Equal(#3/1/2024 4:30:00 AM#, objTable.Rows(0)("BegDate"))
    Assert.Equal(#3/1/1960#, objTable.Rows(0)("BirthDate"))
  End Sub

End Class
