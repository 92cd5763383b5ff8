' The web server's part for 001_HeroWebService (Mono's xsp4 does not start here): listens on 127.0.0.1 at the port
' given on the command line and hands each request to ASP.NET, which serves the web folder (the parent of this bin).
Module Host
    Sub Main(ByVal args() As String)
        Dim strRoot As String = IO.Path.GetDirectoryName(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c))
        ' ASP.NET starts the application anew when Web.config changes (Process.vb saves it): listen again then
        Do
            Try
                CType(System.Web.Hosting.ApplicationHost.CreateApplicationHost(GetType(Handler), "/", strRoot), Handler).Listen(args(0))
            Catch objException As AppDomainUnloadedException
            End Try
        Loop
    End Sub
End Module

Public Class Handler
    Inherits MarshalByRefObject
    ' Runs in ASP.NET's application domain, so the requests never cross domains.
    Public Sub Listen(ByVal strPort As String)
        Dim objListener As New Net.HttpListener
        objListener.Prefixes.Add("http://127.0.0.1:" & strPort & "/")
        objListener.Start()
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() objListener.Close()
        Console.WriteLine("Serving " & System.Web.HttpRuntime.AppDomainAppPath & " on http://127.0.0.1:" & strPort & "/")
        Do While objListener.IsListening
            Try
                Dim objContext As Net.HttpListenerContext = objListener.GetContext()
                Threading.ThreadPool.QueueUserWorkItem(Sub() Process(objContext))
            Catch objException As Net.HttpListenerException
            Catch objException As ObjectDisposedException ' the domain unloads (the bin was rebuilt): Main listens again
            End Try
        Loop
    End Sub
    Public Sub Process(ByVal objContext As Net.HttpListenerContext)
        ' File›Update asks for the installer beside the web service (<site>/<its folder>/HEROCMS.msi): the one put in the web folder
        Dim strInstaller As String = IO.Path.Combine(System.Web.HttpRuntime.AppDomainAppPath, "HEROCMS.msi")
        If objContext.Request.Url.AbsolutePath.EndsWith("/HEROCMS.msi", StringComparison.OrdinalIgnoreCase) AndAlso IO.File.Exists(strInstaller) Then
            objContext.Response.ContentType = "application/x-msi"
            Using objFile As IO.Stream = IO.File.OpenRead(strInstaller)
                objFile.CopyTo(objContext.Response.OutputStream)
            End Using
            objContext.Response.Close()
            Return
        End If
        Dim objWriter As New IO.StreamWriter(objContext.Response.OutputStream)
        System.Web.HttpRuntime.ProcessRequest(New Request(objContext, objWriter))
        objWriter.Flush()
        objContext.Response.Close()
    End Sub
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
End Class

' Passes the verb, Content-Type, SOAPAction and body on, and the status and headers back.
Public Class Request
    Inherits System.Web.Hosting.SimpleWorkerRequest
    Private ReadOnly mobjContext As Net.HttpListenerContext
    Public Sub New(ByVal objContext As Net.HttpListenerContext, ByVal objWriter As IO.TextWriter)
        MyBase.New(objContext.Request.Url.AbsolutePath.TrimStart("/"c), objContext.Request.Url.Query.TrimStart("?"c), objWriter)
        mobjContext = objContext
    End Sub
    Public Overrides Function GetHttpVerbName() As String
        Return mobjContext.Request.HttpMethod
    End Function
    Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
        Return mobjContext.Request.Headers(GetKnownRequestHeaderName(index))
    End Function
    Public Overrides Function GetUnknownRequestHeader(ByVal name As String) As String
        Return mobjContext.Request.Headers(name)
    End Function
    Public Overrides Function GetPreloadedEntityBody() As Byte()
        Dim objStream As New IO.MemoryStream
        mobjContext.Request.InputStream.CopyTo(objStream)
        Return objStream.ToArray()
    End Function
    Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
        Return True
    End Function
    Public Overrides Sub SendStatus(ByVal intStatusCode As Integer, ByVal strStatusDescription As String)
        mobjContext.Response.StatusCode = intStatusCode
    End Sub
    Public Overrides Sub SendKnownResponseHeader(ByVal index As Integer, ByVal value As String)
        If index <> HeaderContentLength Then mobjContext.Response.Headers(GetKnownResponseHeaderName(index)) = value
    End Sub
End Class
