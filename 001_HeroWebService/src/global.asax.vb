Imports System.Web
Imports System.Web.SessionState

''' <summary>
''' ASP.NET binds these handlers by their names, so renaming one silently stops it from being
''' called. All of them are empty, so application, session and request events change nothing here.
''' </summary>
Public Class [Global]
    Inherits System.Web.HttpApplication

#Region " Component Designer Generated Code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the application is started
    End Sub

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the session is started
    End Sub

    Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires at the beginning of each request
    End Sub

    ''' <summary>
    ''' A stand-in for the Windows sign-in and groups that this host lacks: a caller that sends its log on (HTTP Basic,
    ''' Proxy.NetworkCredential) is that user of this machine, in each group "X" whose setting "Group X" lists the user;
    ''' any other caller stays anonymous. The password is not checked.
    ''' </summary>
    Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires upon attempting to authenticate the user
        If Left(Request.Headers("Authorization"), 6) <> "Basic " Then Exit Sub
        Dim strUser As String = Split(Text.Encoding.UTF8.GetString(Convert.FromBase64String(Mid(Request.Headers("Authorization"), 7))), ":")(0)
        Dim objRoles As New ArrayList
        For Each strKey As String In System.Configuration.ConfigurationManager.AppSettings.AllKeys
            If Left(strKey, 6) = "Group " AndAlso Array.IndexOf(Split(LCase(System.Configuration.ConfigurationManager.AppSettings(strKey)), ","), LCase(strUser)) >= 0 Then
                objRoles.Add(Environment.MachineName & "\" & Mid(strKey, 7))
            End If
        Next
        Context.User = New System.Security.Principal.GenericPrincipal(New System.Security.Principal.GenericIdentity( _
            Environment.MachineName & "\" & strUser, "Basic"), CType(objRoles.ToArray(GetType(String)), String()))
    End Sub

    ''' <summary>
    ''' With this handler empty, unhandled errors fall through to ASP.NET's default error handling.
    ''' </summary>
    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when an error occurs
    End Sub

    ''' <summary>
    ''' Session_End is raised only when session state is kept in process.
    ''' </summary>
    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the session ends
    End Sub

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the application ends
    End Sub

End Class
