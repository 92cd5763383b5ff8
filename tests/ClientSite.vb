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

    ''' <summary>Opened at each use: under Mono, a key that the client closes ends the other open keys of its path.</summary>
    Public ReadOnly Property Site() As RegistryKey
        Get
            Return Registry.LocalMachine.CreateSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

    Private ReadOnly Property mobjUser() As RegistryKey
        Get
            Return Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\" & HeroClass.Proxy.User)
        End Get
    End Property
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

    ''' <summary>
    ''' Lets the windows work (timers, dialogs, replies) a while and until the condition holds (at most a minute); whether it
    ''' holds. Mono hands the paint of a window that is gone (an earlier test's) on and fails marking it; that is let go, as
    ''' ClientStartTests.Pump does.
    ''' </summary>
    Public Function WaitFor(ByVal objCondition As Func(Of Boolean)) As Boolean
        Dim dtmEnd As Date = Now.AddSeconds(60)
        Do
            Threading.Thread.Sleep(20)
            Try
                System.Windows.Forms.Application.DoEvents()
            Catch objException As ArgumentException When objException.Message = "Form must be MdiChild"
            End Try
        Loop Until objCondition() Or Now > dtmEnd
        Return objCondition()
    End Function

    ''' <summary>A find dialog of type T answered: strText in its box strBox, Find, then OK takes what it found; False for
    ''' another window.</summary>
    Public Function AnswerFind(Of T As System.Windows.Forms.Form)(ByVal frmF As System.Windows.Forms.Form, ByVal strBox As String, ByVal strText As String) As Boolean
        If Not TypeOf frmF Is T Then Return False
        Member(Of System.Windows.Forms.TextBox)(frmF, strBox).Text = strText
        Member(Of System.Windows.Forms.Button)(frmF, "cmdFind").PerformClick()
        Member(Of System.Windows.Forms.Button)(frmF, "cmdOK").PerformClick()
        Return True
    End Function

    ''' <summary>A main window command, and the window it opens once Mono has made it active.</summary>
    Public Function Menu(ByVal frmMain As PelreNex.HeroApplication, ByVal strName As String) As System.Windows.Forms.Form
        Dim frmActive As System.Windows.Forms.Form = frmMain.ActiveMdiChild
        Member(Of System.Windows.Forms.MenuItem)(frmMain, strName).PerformClick()
        WaitFor(Function() frmMain.ActiveMdiChild IsNot Nothing AndAlso frmMain.ActiveMdiChild IsNot frmActive)
        Return frmMain.ActiveMdiChild
    End Function

    ''' <summary>
    ''' As Sub Main: the main window made and shown (Load reads the site from the server), its messages handled until the
    ''' licence check had the server's answer and timed the next one (at most a minute), so none comes to a closed window.
    ''' </summary>
    Public Function ShowMain() As PelreNex.HeroApplication
        ShowMain = New PelreNex.HeroApplication
        ShowMain.Show()
        Dim objLicenceTimer As System.Windows.Forms.Timer = Member(Of System.Windows.Forms.Timer)(ShowMain, "objLicenceTimer")
        Dim dtmEnd As Date = Now.AddSeconds(60)
        Do Until objLicenceTimer.Enabled And objLicenceTimer.Interval = 30000 Or Now > dtmEnd
            System.Windows.Forms.Application.DoEvents()
        Loop
    End Function

    ''' <summary>
    ''' ShowMain behind the licence gate: the feature flag strFlag (mblnIsCms, mblnIsFhn, mblnIsQuery, mblnIsReport) set
    ''' in this process as the FMS's answer would set it, and the menu items that Load enables by that flag enabled.
    ''' </summary>
    Public Function ShowMainLicensed(ByVal strFlag As String, ParamArray strMenus() As String) As PelreNex.HeroApplication
        ShowMainLicensed = ShowMain()
        GetType(PelreNex.HeroApplication).GetField(strFlag, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(ShowMainLicensed, True)
        For Each strMenu As String In strMenus
            Member(Of System.Windows.Forms.MenuItem)(ShowMainLicensed, strMenu).Enabled = True
        Next
    End Function

    ''' <summary>A menu command of the main window, which Load (by the licence or the user's role) has enabled.</summary>
    Public Sub ClickMenu(ByVal frmMain As PelreNex.HeroApplication, ByVal strName As String)
        Dim mnuItem As System.Windows.Forms.MenuItem = Member(Of System.Windows.Forms.MenuItem)(frmMain, strName)
        Assert.True(mnuItem.Enabled, strName & " is not enabled")
        mnuItem.PerformClick()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>File›New›Patient of the main window, with the names, sex F and birth date 1970-03-04 typed.</summary>
    Public Function TypeNewPatient(ByVal frmMain As PelreNex.HeroApplication, ByVal strLastName As String, _
            Optional ByVal strFirstName As String = "Ann") As System.Windows.Forms.Form
        Member(Of System.Windows.Forms.MenuItem)(frmMain, "mnuFileNewPatient").PerformClick()
        System.Windows.Forms.Application.DoEvents()
        TypeNewPatient = frmMain.MdiChildren(frmMain.MdiChildren.Length - 1)
        TypeNewPatient.Activate()
        Dim ctlDemographic As Object = Member(Of Object)(TypeNewPatient, "Demographic")
        Member(Of System.Windows.Forms.TextBox)(ctlDemographic, "txtLastName").Text = strLastName
        Member(Of System.Windows.Forms.TextBox)(ctlDemographic, "txtFirstName").Text = strFirstName
        Member(Of System.Windows.Forms.ComboBox)(ctlDemographic, "cboSex").Text = "F"
        Member(Of HeroControl.DatePicker)(ctlDemographic, "dtpBirthDate").Value = #3/4/1970#
    End Function

    ''' <summary>The working provider of a run (a GP with the billing number strNo), made the main window's as File›Provider
    ''' chooses it.</summary>
    Public Sub SetWorkingProvider(ByVal frmMain As PelreNex.HeroApplication, ByVal strNo As String)
        Dim objDataSet As New HeroClass.ProviderDataSet With {.EnforceConstraints = False}
        Dim objProvider As HeroClass.ProviderDataSet.Provider = objDataSet.Providers.NewProvider
        objDataSet.Providers.AddProvider(objProvider)
        Dim objRole As HeroClass.ProviderDataSet.Role = objDataSet.Roles.NewRole
        objRole.SetParentRow(objProvider) : objDataSet.Roles.AddRole(objRole)
        Dim objRoleID As HeroClass.ProviderDataSet.RoleID = objDataSet.RoleIDs.NewRoleID
        objRoleID.SetParentRow(objRole) : objDataSet.RoleIDs.AddRoleID(objRoleID)
        objRoleID.Identifier = strNo : objRoleID.SubIdentifier = "00"
        Dim objRoleType As HeroClass.ProviderDataSet.RoleType = objDataSet.RoleTypes.NewRoleType
        objRoleType.SetParentRow(objRole) : objDataSet.RoleTypes.AddRoleType(objRoleType)
        objRoleType.Code = "GP"
        Dim objName As HeroClass.ProviderDataSet.Name = objDataSet.Names.NewName
        objName.SetParentRow(objProvider) : objDataSet.Names.AddName(objName)
        objName.LastName = "Billing" : objName.FirstName = "Test"
        GetType(PelreNex.HeroApplication).GetField("mobjProviderDataSet", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(frmMain, objDataSet)
    End Sub
End Module
