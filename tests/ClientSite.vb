Imports System.Collections.Generic
Imports System.Reflection
Imports Microsoft.Win32

''' <summary>
''' The client's settings that a test class changes, pointed at its test host as Configuration would (HKLM
''' Software\Soldevo\HEROCMS: SiteUrl and what else the class sets; HKCU ...\&lt;user&gt;: SiteWebService), and put back as
''' they were at Dispose.
''' </summary>
Public Class ClientSite
    Implements IDisposable

    Public ReadOnly Site As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Soldevo\HEROCMS\")
    Private ReadOnly mobjUser As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\" & HeroClass.Proxy.User)
    Private ReadOnly mobjOldWebService As Object = mobjUser.GetValue("SiteWebService")
    Private ReadOnly mobjOld As New Dictionary(Of String, Object)

    Public Sub New(ByVal strUrl As String)
        Dim objUri As New Uri(strUrl)
        SetValue("SiteUrl", objUri.Authority)
        mobjUser.SetValue("SiteWebService", objUri.AbsolutePath.TrimStart("/"c))
    End Sub

    ''' <summary>A site setting for the class's tests.</summary>
    Public Sub SetValue(ByVal strName As String, ByVal objValue As Object)
        If Not mobjOld.ContainsKey(strName) Then mobjOld(strName) = Site.GetValue(strName)
        Site.SetValue(strName, objValue)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each objOld As KeyValuePair(Of String, Object) In mobjOld
            If objOld.Value Is Nothing Then Site.DeleteValue(objOld.Key, False) Else Site.SetValue(objOld.Key, objOld.Value)
        Next
        If mobjOldWebService Is Nothing Then mobjUser.DeleteValue("SiteWebService", False) Else mobjUser.SetValue("SiteWebService", mobjOldWebService)
    End Sub
End Class

Public Module ClientMembers
    ''' <summary>A member of a window or control (its controls, menu items, timers), public or not.</summary>
    Public Function Member(Of T)(ByVal objOwner As Object, ByVal strName As String) As T
        Dim objProperty As PropertyInfo = objOwner.GetType.GetProperty(strName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        If objProperty IsNot Nothing Then Return CType(objProperty.GetValue(objOwner, Nothing), T)
        Return CType(objOwner.GetType.GetField(strName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(objOwner), T)
    End Function
End Module
