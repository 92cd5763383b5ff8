Imports System.Web.Services
Imports System.Web.Services.Protocols

<WebService(Namespace:="http://www.vendor.example")> _
Public Class HeroWebService
    Inherits System.Web.Services.WebService

#Region " Web Services Designer Generated Code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Web Services Designer.
        InitializeComponent()

    End Sub

    'Required by the Web Services Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Services Designer
    'It can be modified using the Web Services Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        'CODEGEN: This procedure is required by the Web Services Designer
        'Do not modify it using the code editor.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region


    ''' <summary>
    ''' Bare style makes the HeroMessage element the whole SOAP body with no wrapper, so changing it
    ''' breaks existing clients.
    ''' </summary>
    <WebMethod(Description:="HERO Web Service - Execute method"), _
        SoapDocumentMethod(ParameterStyle:=SoapParameterStyle.Bare)> _
    Public Function Execute(ByVal InMessage As HeroClass.HeroMessage) As HeroClass.HeroMessage

        ' Init runs on every call, before the Process is created, so the versions are set before
        ' Execute.
        HeroProcess.Process.Init(Constant.VersionClient, Constant.VersionServer, Constant.VersionClientToSite, _
            Constant.VersionSiteToFms, Constant.VersionDataBase)

        Dim objProcess As New HeroProcess.Process()
        ' Passes the application's virtual root path and the caller's principal, which may be
        ' anonymous.
        Return objProcess.Execute(Context.Request.ApplicationPath, User, InMessage)

    End Function
End Class
