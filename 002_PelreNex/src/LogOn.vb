''' <summary>
''' Login form that checks a user either against Windows or, when unlocking, against the password
''' kept from the last log on attempt. Load fills in the user name saved in the current user's
''' registry key, picks the domain to log on to and starts a timer that later moves focus to the
''' password box. The caller sets UnLockSession, shows the form, then reads the default property
''' Authenticate; NetworkCredential saves the typed name back to the registry. The password field is
''' Shared, so a log on instance and a later unlock instance share it.
''' </summary>
Public Class LogOn

#Region " Directive & Declare "
    Private Shared mstrPassword As String
    Private mstrDomain As String
    Private mblnUnlockSession As Boolean
#End Region

#Region " Readonly Property "
    ''' <summary>
    ''' Opens, or creates if absent, a writable key named after HeroClass.Proxy.User; each read
    ''' returns a new key that the caller must dispose, as the Using blocks do.
    ''' </summary>
    Private ReadOnly Property RegistryKey() As Microsoft.Win32.RegistryKey
        Get
            RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\" & HeroClass.Proxy.User)
        End Get
    End Property
#End Region

#Region " Writeonly Property "
    Public WriteOnly Property UnLockSession() As Boolean
        Set(ByVal Value As Boolean)
            mblnUnlockSession = Value
            lblUserName.Enabled = Not Value
            txtUserName.Enabled = lblUserName.Enabled
            ' the caption that the text brings takes no room from the controls
            Dim objClientSize As Size = ClientSize
            Text = "HERO" & CStr(IIf(Value, " Unlock Session", " Log On"))
            ClientSize = objClientSize
        End Set
    End Property
#End Region

#Region " Property "
    Default Public ReadOnly Property Authenticate(ByVal strCaption As String) As Boolean
        Get
            ' Unlock mode never calls Windows: it only compares the typed text with the Shared
            ' password from the last log on attempt.
            If mblnUnlockSession Then
                Return (mstrPassword = txtPassword.Text)
            Else
                ' Proxy.User is set first, so the RegistryKey path used later by NetworkCredential
                ' follows the typed name.
                HeroClass.Proxy.User = txtUserName.Text
                Dim NullToken As New IntPtr(0)
                NullToken = IntPtr.Zero
                ' Logon type 2 is interactive and provider 0 is the system default; a blank
                ' mstrDomain falls back to HeroClass.Proxy.Domain.
                Authenticate = LogonUser(txtUserName.Text, CStr(IIf(Len(Trim(mstrDomain)) <> 0, mstrDomain, HeroClass.Proxy.Domain)), txtPassword.Text, 2, 0, NullToken)
                If Authenticate Then
                    System.Threading.Thread.CurrentPrincipal = New System.Security.Principal.WindowsPrincipal(New System.Security.Principal.WindowsIdentity(NullToken))
                End If
                ' Stored after every attempt, failed or not, so a later unlock compares against
                ' the last typed password.
                mstrPassword = txtPassword.Text
            End If
        End Get
    End Property
#End Region

#Region " ReadOnly Property "
    Public ReadOnly Property NetworkCredential() As System.Net.NetworkCredential
        Get
            ' Saving the right-trimmed name here is what lets Load prefill it next time.
            Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
                objKey.SetValue("UserName", RTrim(txtUserName.Text))
            End Using
            ' The credential carries an empty domain, whatever domain was used for LogonUser.
            NetworkCredential = New System.Net.NetworkCredential(txtUserName.Text, txtPassword.Text, "")
        End Get
    End Property
#End Region

#Region " Declare "
    Private Declare Auto Function LogonUser Lib "advapi32.dll" (ByVal lpszUsername As String, ByVal lpszDomain As String, ByVal lpszPassword As String, ByVal dwLogonType As Integer, ByVal dwLogonProvider As Integer, ByRef phToken As IntPtr) As Boolean
#End Region

#Region " Private Routine "
    Private Sub LogOn_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            txtUserName.Text = CType(objKey.GetValue("UserName"), String)
        End Using
        ' The domain is kept only when it is neither the local machine name nor "Win98".
        If (HeroClass.Proxy.Domain <> System.Environment.MachineName) And (HeroClass.Proxy.Domain <> "Win98") Then mstrDomain = HeroClass.Proxy.Domain
        ' Focus is deferred to the first tick because the form's controls are not yet shown during
        ' Load.
        objTimer.Start()
    End Sub
#End Region

#Region " Public Routine "
    Private Sub objTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles objTimer.Tick
        objTimer.Stop()
        txtPassword.Focus()
    End Sub
#End Region

End Class
