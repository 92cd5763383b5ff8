''' <summary>
''' SOAP client of the web service's Execute(HeroMessage) As HeroMessage (document style, bare). One class
''' reaches three endpoints: the FMS when FmsUrl is set, a pass-thru site when PassThruUrl is set, and
''' otherwise the site named by the registry values that the Configuration form writes. A fault or HTTP
''' error comes back as a HeroException.
''' </summary>
<System.Web.Services.WebServiceBinding(Name:="HeroWebServiceSoap", [Namespace]:=Proxy.WebServiceNameSpace)> _
Public Class Proxy
  Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

  Friend Const WebServiceNameSpace As String = "http://www.vendor.example"
  Private Const RegistryKeyPath As String = "Software\Soldevo\HEROCMS\"
  Private Const DefaultWebService As String = "HEROWebService/HERO_WebService.asmx"
  ''' <summary>Client-to-site message version, as in the client's and the web service's Constant.vb.</summary>
  Private Const VersionClientToSite As Decimal = 1005.001D
  ''' <summary>The Site dataset id: the server answers it with the user's RoleNos.</summary>
  Private Const SiteDataSet As Integer = 2000
  ''' <summary>The text callers look for to tell a timeout from other errors.</summary>
  Private Const OperationTimedOut As String = "The operation has timed out"

  Public Enum Operation
    Display = 19
    Clear = 20
  End Enum

  Public Class ExecuteInfo
    Public Enum enuFormat
      Data = 19
    End Enum
    Public Enum enuAction
      Save = 15
      SaveCloseAppointment = 16
    End Enum
  End Class

  Private Shared mstrUser As String = Environment.UserName
  Private Shared mintRoleNos As Integer
  Private Shared mblnAuthenticated, mblnFmsIsSsl As Boolean
  Private Shared mblnSiteIsSsl As Boolean?
  Private Shared mobjNetworkCredential As System.Net.NetworkCredential

  Private mstrFmsUrl, mstrFmsWebService, mstrFmsDataBaseName As String
  Private mstrPassThruUrl, mstrPassThruWebService, mstrPassThruDataBaseName As String
  Private mobjFmsNetworkCredential, mobjPassThruNetworkCredential As System.Net.NetworkCredential
  Private mdecVersionSiteToFms, mdecVersionPassThruToSite As Decimal
  Private mobjAsyncMessage As HeroMessage

  Public Shared Property User() As String
    Get
      Return mstrUser
    End Get
    Set(ByVal Value As String)
      mstrUser = Value
    End Set
  End Property

  Public Shared ReadOnly Property Domain() As String
    Get
      Return Environment.UserDomainName
    End Get
  End Property

  ''' <summary>RoleType flags of the user, as the last Site reply gave them.</summary>
  Public Shared ReadOnly Property RoleNos() As Integer
    Get
      Return mintRoleNos
    End Get
  End Property

  ''' <summary>The credentials of the user's log on, for the site; setting them makes the session Authenticated.</summary>
  Public Shared Property NetworkCredential() As System.Net.NetworkCredential
    Get
      Return mobjNetworkCredential
    End Get
    Set(ByVal Value As System.Net.NetworkCredential)
      mobjNetworkCredential = Value
      mblnAuthenticated = Value IsNot Nothing
    End Set
  End Property

  ''' <summary>When set, credentials go with the first request instead of after a 401.</summary>
  Public Shared Property Authenticated() As Boolean
    Get
      Return mblnAuthenticated
    End Get
    Set(ByVal Value As Boolean)
      mblnAuthenticated = Value
    End Set
  End Property

  Public Shared Property FmsIsSsl() As Boolean
    Get
      Return mblnFmsIsSsl
    End Get
    Set(ByVal Value As Boolean)
      mblnFmsIsSsl = Value
    End Set
  End Property

  ''' <summary>The registry's SiteIsSsl until a caller sets it.</summary>
  Public Shared Property SiteIsSsl() As Boolean
    Get
      If mblnSiteIsSsl.HasValue Then Return mblnSiteIsSsl.Value
      Return Len(LocalMachineValue("SiteIsSsl")) <> 0 AndAlso CBool(LocalMachineValue("SiteIsSsl"))
    End Get
    Set(ByVal Value As Boolean)
      mblnSiteIsSsl = Value
    End Set
  End Property

  Public Shared ReadOnly Property SiteDataBaseName() As String
    Get
      Return LocalMachineValue("SiteDataBaseName")
    End Get
  End Property

  Public Property FmsUrl() As String
    Get
      Return mstrFmsUrl
    End Get
    Set(ByVal Value As String)
      mstrFmsUrl = Value
    End Set
  End Property

  Public Property FmsWebService() As String
    Get
      Return mstrFmsWebService
    End Get
    Set(ByVal Value As String)
      mstrFmsWebService = Value
    End Set
  End Property

  Public Property FmsDataBaseName() As String
    Get
      Return mstrFmsDataBaseName
    End Get
    Set(ByVal Value As String)
      mstrFmsDataBaseName = Value
    End Set
  End Property

  Public Property FmsNetworkCredential() As System.Net.NetworkCredential
    Get
      Return mobjFmsNetworkCredential
    End Get
    Set(ByVal Value As System.Net.NetworkCredential)
      mobjFmsNetworkCredential = Value
    End Set
  End Property

  Public Property VersionSiteToFms() As Decimal
    Get
      Return mdecVersionSiteToFms
    End Get
    Set(ByVal Value As Decimal)
      mdecVersionSiteToFms = Value
    End Set
  End Property

  Public Property PassThruUrl() As String
    Get
      Return mstrPassThruUrl
    End Get
    Set(ByVal Value As String)
      mstrPassThruUrl = Value
    End Set
  End Property

  Public Property PassThruWebService() As String
    Get
      Return mstrPassThruWebService
    End Get
    Set(ByVal Value As String)
      mstrPassThruWebService = Value
    End Set
  End Property

  Public Property PassThruDataBaseName() As String
    Get
      Return mstrPassThruDataBaseName
    End Get
    Set(ByVal Value As String)
      mstrPassThruDataBaseName = Value
    End Set
  End Property

  Public Property PassThruNetworkCredential() As System.Net.NetworkCredential
    Get
      Return mobjPassThruNetworkCredential
    End Get
    Set(ByVal Value As System.Net.NetworkCredential)
      mobjPassThruNetworkCredential = Value
    End Set
  End Property

  Public Property VersionPassThruToSite() As Decimal
    Get
      Return mdecVersionPassThruToSite
    End Get
    Set(ByVal Value As Decimal)
      mdecVersionPassThruToSite = Value
    End Set
  End Property

  <System.Web.Services.Protocols.SoapDocumentMethod(WebServiceNameSpace & "/Execute", _
    Use:=System.Web.Services.Description.SoapBindingUse.Literal, _
    ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
  Public Function Execute(<System.Xml.Serialization.XmlElement([Namespace]:=WebServiceNameSpace)> ByVal InMessage As HeroMessage) _
    As <System.Xml.Serialization.XmlElement("ExecuteResult", [Namespace]:=WebServiceNameSpace)> HeroMessage
    Prepare(InMessage)
    Try
      Return Received(InMessage, CType(Invoke("Execute", New Object() {InMessage})(0), HeroMessage))
    Catch objException As Exception
      Throw HeroError(objException)
    End Try
  End Function

  Public Function BeginExecute(ByVal InMessage As HeroMessage, ByVal callback As AsyncCallback, ByVal asyncState As Object) As IAsyncResult
    Prepare(InMessage)
    mobjAsyncMessage = InMessage
    Return BeginInvoke("Execute", New Object() {InMessage}, callback, asyncState)
  End Function

  Public Function EndExecute(ByVal asyncResult As IAsyncResult) As HeroMessage
    Try
      Return Received(mobjAsyncMessage, CType(EndInvoke(asyncResult)(0), HeroMessage))
    Catch objException As Exception
      Throw HeroError(objException)
    End Try
  End Function

  ''' <summary>
  ''' Reversible encryption of a password: True for the values kept in the registry, False for the ones
  ''' sent in messages. Decrypt must get the same flag.
  ''' </summary>
  Public Shared Function Encrypt(ByVal strText As String, Optional ByVal blnRegistry As Boolean = False) As String
    If Len(strText) = 0 Then Return ""
    Using objRijndael As New System.Security.Cryptography.RijndaelManaged
      objRijndael.Key = CipherKey(blnRegistry)
      objRijndael.GenerateIV()
      Dim bytText() As Byte = System.Text.Encoding.UTF8.GetBytes(strText)
      Dim bytCipher() As Byte = objRijndael.CreateEncryptor.TransformFinalBlock(bytText, 0, bytText.Length)
      Dim bytOut(objRijndael.IV.Length + bytCipher.Length - 1) As Byte
      objRijndael.IV.CopyTo(bytOut, 0)
      bytCipher.CopyTo(bytOut, objRijndael.IV.Length)
      Return Convert.ToBase64String(bytOut)
    End Using
  End Function

  Public Shared Function Decrypt(ByVal strText As String, Optional ByVal blnRegistry As Boolean = False) As String
    If Len(strText) = 0 Then Return ""
    Dim bytIn() As Byte = Convert.FromBase64String(strText)
    Using objRijndael As New System.Security.Cryptography.RijndaelManaged
      objRijndael.Key = CipherKey(blnRegistry)
      Dim bytIV(objRijndael.BlockSize \ 8 - 1) As Byte
      Array.Copy(bytIn, bytIV, bytIV.Length)
      objRijndael.IV = bytIV
      Dim bytText() As Byte = objRijndael.CreateDecryptor.TransformFinalBlock(bytIn, bytIV.Length, bytIn.Length - bytIV.Length)
      Return System.Text.Encoding.UTF8.GetString(bytText)
    End Using
  End Function

  Private Shared Function CipherKey(ByVal blnRegistry As Boolean) As Byte()
    Using objSha As New System.Security.Cryptography.SHA256Managed
      Return objSha.ComputeHash(System.Text.Encoding.UTF8.GetBytes("HEROCMS " & IIf(blnRegistry, "Registry", "Message")))
    End Using
  End Function

  ''' <summary>
  ''' Points the call at its endpoint and fills what the server reads but the callers leave out: the
  ''' message version, the UTC offset and the database name.
  ''' </summary>
  Private Sub Prepare(ByVal objMessage As HeroMessage)
    Dim strUrl, strWebService As String
    If Len(mstrFmsUrl) Then
      strUrl = "http" & IIf(FmsIsSsl, "s", "") & "://" & mstrFmsUrl & "/" & mstrFmsWebService
      If Len(mstrFmsDataBaseName) Then objMessage.DataBaseName = mstrFmsDataBaseName
      If objMessage.Version = 0 Then objMessage.Version = mdecVersionSiteToFms
      Credentials = mobjFmsNetworkCredential
    ElseIf Len(mstrPassThruUrl) Then
      strUrl = "http" & IIf(SiteIsSsl, "s", "") & "://" & mstrPassThruUrl & "/" & mstrPassThruWebService
      If Len(mstrPassThruDataBaseName) Then objMessage.DataBaseName = mstrPassThruDataBaseName
      If objMessage.Version = 0 Then objMessage.Version = mdecVersionPassThruToSite
      Credentials = mobjPassThruNetworkCredential
    Else
      strUrl = LocalMachineValue("SiteUrl")
      strWebService = UserValue("SiteWebService")
      strUrl = "http" & IIf(SiteIsSsl, "s", "") & "://" & IIf(Len(strUrl), strUrl, "localhost") & "/" & _
        IIf(Len(strWebService), strWebService, DefaultWebService)
      If Len(objMessage.DataBaseName) = 0 Then objMessage.DataBaseName = SiteDataBaseName
      If mobjNetworkCredential IsNot Nothing Then
        Credentials = mobjNetworkCredential
      ElseIf Len(UserValue("SiteUserName")) Then
        Credentials = New System.Net.NetworkCredential(UserValue("SiteUserName"), Decrypt(UserValue("SitePassword"), True), "")
      Else
        Credentials = System.Net.CredentialCache.DefaultCredentials
      End If
    End If
    If Len(Url) = 0 Then Url = strUrl
    If objMessage.Version = 0 Then objMessage.Version = VersionClientToSite
    If objMessage.UtcOffSet = 0 Then objMessage.UtcOffSet = System.TimeZone.CurrentTimeZone.GetUtcOffset(Now).Hours
    PreAuthenticate = Authenticated
  End Sub

  ''' <summary>Keeps the user's roles from the answer to a Site request.</summary>
  Private Function Received(ByVal objInMessage As HeroMessage, ByVal objRetMessage As HeroMessage) As HeroMessage
    If objInMessage IsNot Nothing AndAlso objInMessage.RetDataSet = SiteDataSet Then mintRoleNos = objRetMessage.RoleNos
    Return objRetMessage
  End Function

  ''' <summary>
  ''' The server sends a HeroException as a SOAP fault whose actor (or text) is "Number:Message"; it becomes
  ''' that HeroException again. Any other error becomes HeroException 100 with its own text; a timeout
  ''' keeps the framework's words, which callers look for.
  ''' </summary>
  Private Shared Function HeroError(ByVal objException As Exception) As Exception
    If TypeOf objException Is HeroException Then Return objException
    If TypeOf objException Is System.Net.WebException AndAlso _
        CType(objException, System.Net.WebException).Status = System.Net.WebExceptionStatus.Timeout Then
      Return New HeroException(HeroException.ErrorEnum.General, OperationTimedOut, objException)
    End If
    If TypeOf objException Is System.Web.Services.Protocols.SoapException Then
      For Each strText As String In New String() {CType(objException, System.Web.Services.Protocols.SoapException).Actor, objException.Message}
        Dim objMatch As System.Text.RegularExpressions.Match = _
          System.Text.RegularExpressions.Regex.Match(strText & "", "^(-?\d+):(.*)$", System.Text.RegularExpressions.RegexOptions.Singleline)
        If objMatch.Success Then Return New HeroException(CInt(objMatch.Groups(1).Value), objMatch.Groups(2).Value, objException)
      Next
    End If
    If TypeOf objException Is System.Net.WebException AndAlso _
        TypeOf CType(objException, System.Net.WebException).Response Is System.Net.HttpWebResponse Then
      ' the status number in the text, which callers look for (401, 404)
      With CType(CType(objException, System.Net.WebException).Response, System.Net.HttpWebResponse)
        Return New HeroException(HeroException.ErrorEnum.General, "The request failed with HTTP status " & CInt(.StatusCode) & ": " & .StatusDescription & ".", objException)
      End With
    End If
    Return New HeroException(HeroException.ErrorEnum.General, objException.Message, objException)
  End Function

  Private Shared Function LocalMachineValue(ByVal strName As String) As String
    Dim objKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(RegistryKeyPath)
    If objKey Is Nothing Then Return ""
    Return CStr(objKey.GetValue(strName))
  End Function

  Private Shared Function UserValue(ByVal strName As String) As String
    Dim objKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(RegistryKeyPath & User)
    If objKey Is Nothing Then Return ""
    Return CStr(objKey.GetValue(strName))
  End Function

End Class
