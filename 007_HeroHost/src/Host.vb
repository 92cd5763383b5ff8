' The web server's part for 001_HeroWebService (Mono's xsp4 does not start here): listens on 127.0.0.1 at the port
' given on the command line and hands each request to ASP.NET, which serves the web folder (the parent of this bin).
' ASP.NET starts its application anew in a new domain when Web.config changes (Process.vb saves it at a membership
' call): the listener stays in this domain, and a request that the going application left unanswered is answered by
' the new one, as a web server hands it on.
Module Host
    Private mstrRoot As String
    Private mobjHandler As Handler

    Sub Main(ByVal args() As String)
        mstrRoot = IO.Path.GetDirectoryName(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c))
        Dim objListener As New Net.HttpListener
        objListener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        objListener.Start()
        Console.WriteLine("Serving " & Handler(Nothing).Root & " on http://127.0.0.1:" & args(0) & "/")
        Do
            Dim objContext As Net.HttpListenerContext = objListener.GetContext()
            Threading.ThreadPool.QueueUserWorkItem(Sub() Serve(objContext))
        Loop
    End Sub

    ''' <summary>ASP.NET's application as it runs now, started anew when objGone (one that left a request unanswered) is it.</summary>
    Private Function Handler(ByVal objGone As Handler) As Handler
        SyncLock mstrRoot
            If mobjHandler Is objGone Then mobjHandler = CType(System.Web.Hosting.ApplicationHost.CreateApplicationHost(GetType(Handler), "/", mstrRoot), Handler)
            Return mobjHandler
        End SyncLock
    End Function

    Private Sub Serve(ByVal objContext As Net.HttpListenerContext)
        ' File›Update asks for the installer beside the web service (<site>/<its folder>/HEROCMS.msi): the one put in the web folder
        Dim strInstaller As String = IO.Path.Combine(mstrRoot, "HEROCMS.msi")
        If objContext.Request.Url.AbsolutePath.EndsWith("/HEROCMS.msi", StringComparison.OrdinalIgnoreCase) AndAlso IO.File.Exists(strInstaller) Then
            objContext.Response.ContentType = "application/x-msi"
            Using objFile As IO.Stream = IO.File.OpenRead(strInstaller)
                objFile.CopyTo(objContext.Response.OutputStream)
            End Using
            objContext.Response.Close()
            Return
        End If
        Dim objBody As New IO.MemoryStream
        objContext.Request.InputStream.CopyTo(objBody)
        Dim objHandler As Handler = Handler(Nothing)
        Dim objAnswer As New Answer With {.Status = Net.HttpStatusCode.ServiceUnavailable, .Body = New Byte() {}}
        For intTry As Integer = 1 To 3
            Try
                objAnswer = objHandler.Process(objContext.Request.HttpMethod, objContext.Request.Url.AbsolutePath, _
                    objContext.Request.Url.Query, objContext.Request.Headers, objBody.ToArray())
            Catch objException As AppDomainUnloadedException
            End Try
            ' unanswered (the domain unloaded) or "Service unavailable": the application is going, the new one answers
            If objAnswer.Status <> Net.HttpStatusCode.ServiceUnavailable Then Exit For
            objHandler = Handler(objHandler)
        Next
        objContext.Response.StatusCode = objAnswer.Status
        For Each strName As String In objAnswer.Headers
            objContext.Response.Headers(strName) = objAnswer.Headers(strName)
        Next
        objContext.Response.OutputStream.Write(objAnswer.Body, 0, objAnswer.Body.Length)
        objContext.Response.Close()
    End Sub
End Module

''' <summary>ASP.NET's answer to a request: status, headers and body.</summary>
<Serializable()> Public Class Answer
    Public Status As Integer = Net.HttpStatusCode.OK
    Public Headers As New Specialized.NameValueCollection
    Public Body() As Byte
End Class

Public Class Handler
    Inherits MarshalByRefObject
    ' Runs in ASP.NET's application domain.
    Public ReadOnly Property Root() As String
        Get
            Return System.Web.HttpRuntime.AppDomainAppPath
        End Get
    End Property
    ''' <summary>The request handed to ASP.NET, its answer once ASP.NET ended it (Nothing when the application went first).</summary>
    Public Function Process(ByVal strVerb As String, ByVal strPath As String, ByVal strQuery As String, _
            ByVal objHeaders As Specialized.NameValueCollection, ByVal bytBody() As Byte) As Answer
        Dim objOutput As New IO.MemoryStream
        Dim objWriter As New IO.StreamWriter(objOutput)
        Dim objRequest As New Request(strVerb, strPath, strQuery, objHeaders, bytBody, objWriter)
        System.Web.HttpRuntime.ProcessRequest(objRequest)
        ' ASP.NET may queue the request and answer it on another thread
        objRequest.Ended.WaitOne()
        objWriter.Flush()
        objRequest.Answer.Body = objOutput.ToArray()
        Return objRequest.Answer
    End Function
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
End Class

' Passes the verb, Content-Type, SOAPAction and body on, and the status and headers back.
Public Class Request
    Inherits System.Web.Hosting.SimpleWorkerRequest
    Public ReadOnly Answer As New Answer
    Public ReadOnly Ended As New Threading.ManualResetEvent(False)
    Private ReadOnly mstrVerb As String
    Private ReadOnly mobjHeaders As Specialized.NameValueCollection
    Private ReadOnly mbytBody() As Byte
    Public Sub New(ByVal strVerb As String, ByVal strPath As String, ByVal strQuery As String, _
            ByVal objHeaders As Specialized.NameValueCollection, ByVal bytBody() As Byte, ByVal objWriter As IO.TextWriter)
        MyBase.New(strPath.TrimStart("/"c), strQuery.TrimStart("?"c), objWriter)
        mstrVerb = strVerb
        mobjHeaders = objHeaders
        mbytBody = bytBody
    End Sub
    Public Overrides Function GetHttpVerbName() As String
        Return mstrVerb
    End Function
    Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
        Return mobjHeaders(GetKnownRequestHeaderName(index))
    End Function
    Public Overrides Function GetUnknownRequestHeader(ByVal name As String) As String
        Return mobjHeaders(name)
    End Function
    Public Overrides Function GetPreloadedEntityBody() As Byte()
        Return mbytBody
    End Function
    Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
        Return True
    End Function
    Public Overrides Sub SendStatus(ByVal intStatusCode As Integer, ByVal strStatusDescription As String)
        Answer.Status = intStatusCode
    End Sub
    Public Overrides Sub SendKnownResponseHeader(ByVal index As Integer, ByVal value As String)
        If index <> HeaderContentLength Then Answer.Headers(GetKnownResponseHeaderName(index)) = value
    End Sub
    Public Overrides Sub EndOfRequest()
        Ended.Set()
    End Sub
    Public Overrides Sub CloseConnection()
        Ended.Set()
    End Sub
End Class
