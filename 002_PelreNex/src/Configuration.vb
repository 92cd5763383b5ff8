' Edits the application's connection, mail, fax and log-on settings, kept in the registry under a
' machine-wide key and a per-user subkey named after Proxy.User. Load and the Refresh and Undo
' handlers fill the controls from both keys, Compare reports whether the controls differ from what
' is stored, and Save writes them back and then ends the application. Most values live in the
' machine key, while the web service, user name and password are read from the user key. Saving
' needs write access to HKEY_LOCAL_MACHINE.
Imports Microsoft.Win32
Imports HeroClass
Public Class Configuration
    Implements HeroClass._Interface.IAudit, HeroClass._Interface.IRecord

    ''' <summary>
    ''' Per-user key for Proxy.User; CreateSubKey creates it if it is absent. Each read returns a
    ''' new key object, which callers release with Using.
    ''' </summary>
    Private ReadOnly Property RegistryKey() As RegistryKey
        Get
            Dim strKeyPath As String = "Software\Soldevo\HEROCMS\" & Proxy.User
            Return Registry.CurrentUser.CreateSubKey(strKeyPath)
        End Get
    End Property

    ''' <summary>
    ''' Machine-wide key opened read-only; it is Nothing when the key does not exist yet, and Load
    ''' and Compare branch on that.
    ''' </summary>
    Private ReadOnly Property RegistryKeyLocalMachine() As RegistryKey
        Get
            Return Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

    Private Sub Configuration_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        HeroApplication.CloseForm(Me)
    End Sub

    ''' <summary>
    ''' The close is cancelled whenever HeroApplication.ClosingForm returns True for this form.
    ''' </summary>
    Private Sub Configuration_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        e.Cancel = HeroApplication.ClosingForm(Me)
    End Sub

    Private Sub Configuration_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only bit 1 of RoleNos is tested: RoleNos 5 (binary 101) gives 5 And 1 = 1, so the button
        ' is enabled; RoleNos 4 gives 0, so it is disabled. The Domain and Misc buttons also need
        ' an authenticated user.
        cmdServer.Enabled = (Proxy.RoleNos And 1) <> 0
        cmdDomain.Enabled = Proxy.Authenticated And cmdServer.Enabled
        cmdMisc.Enabled = cmdDomain.Enabled

        Using objMachineKey As RegistryKey = RegistryKeyLocalMachine, objUserKey As RegistryKey = RegistryKey
        ' With no machine key, the controls keep their current contents. A missing value comes
        ' back as Nothing, which becomes an empty text or an unchecked box.
        If Not objMachineKey Is Nothing Then
            txtSiteNo.Text = objMachineKey.GetValue("SiteNo")
            chkIsSsl.Checked = objMachineKey.GetValue("SiteIsSsl")
            txtSiteUrl.Text = objMachineKey.GetValue("SiteUrl")
            txtSiteDataBaseName.Text = objMachineKey.GetValue("SiteDataBaseName")
            ' These three values come from the per-user key, although Save also writes copies of
            ' the user name and password to the machine key.
            txtSiteWebService.Text = objUserKey.GetValue("SiteWebService")
            txtSiteUserName.Text = objUserKey.GetValue("SiteUserName")
            txtSitePassword.Text = Proxy.Decrypt(objUserKey.GetValue("SitePassword"), True)
            txtFmsUserName.Text = objMachineKey.GetValue("FmsUserName")
            txtFmsPassword.Text = Proxy.Decrypt(objMachineKey.GetValue("FmsPassword"), True)
            txtSmtp.Text = objMachineKey.GetValue("Smtp")
            txtReturn.Text = objMachineKey.GetValue("Return")
            txtFaxServer.Text = objMachineKey.GetValue("FaxServer")
            txtCover.Text = objMachineKey.GetValue("Cover")
            chkLogOn.Checked = objMachineKey.GetValue("LogOn")
            chkCardReader.Checked = objMachineKey.GetValue("CardReader")
            txtAutoLockSession.Text = objMachineKey.GetValue("AutoLockSession")
            ' Run after LogOn is loaded so the auto-lock field is enabled or cleared to match the
            ' restored check state.
            chkLogOn_Click(Me, Nothing)
        End If
        End Using
    End Sub

    Private Sub Configuration_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Layout is only adjusted when the form is hosted as an MDI child.
        If Not MdiParent Is Nothing Then HeroApplication.ResizeForm(Me)
    End Sub

    ''' <summary>
    ''' The auto-lock timeout applies only while log-on is checked, so unchecking it also clears the
    ''' value.
    ''' </summary>
    Private Sub chkLogOn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLogOn.Click
        lblAutoLockSession.Enabled = chkLogOn.Checked And chkLogOn.Enabled
        txtAutoLockSession.Enabled = lblAutoLockSession.Enabled
        If Not chkLogOn.Checked Then txtAutoLockSession.Text = ""
    End Sub

    Private Sub cmdDomain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDomain.Click
        ' Each settings dialog is shown modally, then disposed as soon as it closes.
        Dim dmn As New Domain : dmn.ShowDialog(Me) : dmn.Dispose()
    End Sub

    Private Sub cmdMisc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMisc.Click
        Dim msc As New Misc : msc.ShowDialog(Me) : msc.Dispose()
    End Sub

    Private Sub cmdServer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdServer.Click
        Dim srv As New Server : srv.ShowDialog(Me) : srv.Dispose()
    End Sub

    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAutoLockSession.KeyPress
        ' And binds tighter than Or, so the key is rejected when it is below "0" and not
        ' backspace, or above "9". For example, "5" and backspace pass, while "a" (above "9") and
        ' "-" (below "0") are rejected.
        e.Handled = e.KeyChar <> Chr(8) And e.KeyChar < "0" Or e.KeyChar > "9"
    End Sub

    Private Function LoadInfo(ByVal blnEdit As Boolean, ByRef blnNew As Boolean, ByRef strIdentifier As String, ByRef strTag As String, ByRef strModifyRead As String) As Boolean Implements HeroClass._Interface.IAudit.LoadInfo
        ' Returns True only when the form is not being opened for editing. The ByRef arguments are
        ' left unchanged.
        Return Not blnEdit
    End Function

    Private Function Compare() As Boolean Implements HeroClass._Interface.IRecord.Compare
        Using objMachineKey As RegistryKey = RegistryKeyLocalMachine, objUserKey As RegistryKey = RegistryKey
        If Not objMachineKey Is Nothing Then
            ' True means there are unsaved changes. Texts are right-trimmed in the same way Save
            ' trims them, so trailing spaces alone do not count as a change. Passwords are
            ' compared in decrypted form.
            Return RTrim(txtSiteNo.Text) <> CStr(objMachineKey.GetValue("SiteNo")) _
            Or chkIsSsl.Checked <> CBool(objMachineKey.GetValue("SiteIsSsl")) _
            Or RTrim(txtSiteUrl.Text) <> CStr(objMachineKey.GetValue("SiteUrl")) _
            Or RTrim(txtSiteDataBaseName.Text) <> CStr(objMachineKey.GetValue("SiteDataBaseName")) _
            Or RTrim(txtSiteWebService.Text) <> CStr(objUserKey.GetValue("SiteWebService")) _
            Or RTrim(txtSiteUserName.Text) <> CStr(objUserKey.GetValue("SiteUserName")) _
            Or RTrim(txtSitePassword.Text) <> Proxy.Decrypt(objUserKey.GetValue("SitePassword"), True) _
            Or RTrim(txtFmsUserName.Text) <> CStr(objMachineKey.GetValue("FmsUserName")) _
            Or RTrim(txtFmsPassword.Text) <> Proxy.Decrypt(objMachineKey.GetValue("FmsPassword"), True) _
            Or RTrim(txtSmtp.Text) <> CStr(objMachineKey.GetValue("Smtp")) _
            Or RTrim(txtReturn.Text) <> CStr(objMachineKey.GetValue("Return")) _
            Or RTrim(txtFaxServer.Text) <> CStr(objMachineKey.GetValue("FaxServer")) _
            Or RTrim(txtCover.Text) <> CStr(objMachineKey.GetValue("Cover")) _
            Or chkLogOn.Checked <> CBool(objMachineKey.GetValue("LogOn")) _
            Or RTrim(txtAutoLockSession.Text) <> CStr(objMachineKey.GetValue("AutoLockSession")) _
            Or chkCardReader.Checked <> CBool(objMachineKey.GetValue("CardReader"))
        Else
            ' With nothing stored yet, any non-blank field or checked box counts as a change.
            Return Len(RTrim(txtSiteNo.Text)) <> 0 _
        Or chkIsSsl.Checked _
        Or Len(RTrim(txtSiteUrl.Text)) <> 0 _
        Or Len(RTrim(txtSiteDataBaseName.Text)) <> 0 _
        Or Len(RTrim(txtSiteWebService.Text)) <> 0 _
        Or Len(RTrim(txtSiteUserName.Text)) <> 0 _
        Or Len(RTrim(txtSitePassword.Text)) <> 0 _
        Or Len(RTrim(txtFmsUserName.Text)) <> 0 _
        Or Len(RTrim(txtFmsPassword.Text)) <> 0 _
        Or Len(RTrim(txtSmtp.Text)) <> 0 _
        Or Len(RTrim(txtReturn.Text)) <> 0 _
        Or Len(RTrim(txtFaxServer.Text)) <> 0 _
        Or Len(RTrim(txtCover.Text)) <> 0 _
        Or chkLogOn.Checked _
        Or chkCardReader.Checked
        End If
        End Using

    End Function

    ''' <summary>
    ''' Delete, Description, FetchData, Print and Copy have no bodies, so the functions return their
    ''' type's default value (False or Nothing).
    ''' </summary>
    Private Function Delete() As Boolean Implements HeroClass._Interface.IRecord.Delete

    End Function

    Private Function Description() As String Implements HeroClass._Interface.IRecord.Description

    End Function

    Private Function FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements HeroClass._Interface.IRecord.FetchData

    End Function

    ''' <summary>
    ''' Copying and deleting are never offered for this record.
    ''' </summary>
    Private Function OkCOpy() As Boolean Implements HeroClass._Interface.IRecord.OkCOpy
        Return False
    End Function

    Private Function OkDelete() As Boolean Implements HeroClass._Interface.IRecord.OkDelete
        Return False
    End Function

    Private Function Print(ByVal intPrintType As Integer) As Boolean Implements HeroClass._Interface.IRecord.Print

    End Function

    Private Function Save() As Boolean Implements HeroClass._Interface.IRecord.Save
        Try
            ' CreateSubKey opens the machine key for writing and creates it when needed. Without
            ' permission it throws, and the Catch below turns that into a message and a False
            ' result.
            Using key As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Soldevo\HEROCMS\"), objUserKey As RegistryKey = RegistryKey

            key.SetValue("SiteNo", RTrim(txtSiteNo.Text))
            ' A Boolean is stored as its text form, which the implicit conversion in Load and the
            ' CBool calls in Compare read back.
            key.SetValue("SiteIsSsl", chkIsSsl.Checked)
            key.SetValue("SiteUrl", RTrim(txtSiteUrl.Text))
            key.SetValue("SiteDataBaseName", RTrim(txtSiteDataBaseName.Text))
            objUserKey.SetValue("SiteWebService", RTrim(txtSiteWebService.Text))
            key.SetValue("SiteUserName", RTrim(txtSiteUserName.Text))
            objUserKey.SetValue("SiteUserName", RTrim(txtSiteUserName.Text))
            ' The password is encrypted with the same flag Load passes to Decrypt.
            key.SetValue("SitePassword", Proxy.Encrypt(RTrim(txtSitePassword.Text), True))
            objUserKey.SetValue("SitePassword", Proxy.Encrypt(RTrim(txtSitePassword.Text), True))
            key.SetValue("FmsUserName", RTrim(txtFmsUserName.Text))
            key.SetValue("FmsPassword", Proxy.Encrypt(RTrim(txtFmsPassword.Text), True))
            key.SetValue("Smtp", RTrim(txtSmtp.Text))
            key.SetValue("Return", RTrim(txtReturn.Text))
            key.SetValue("FaxServer", RTrim(txtFaxServer.Text))
            key.SetValue("Cover", RTrim(txtCover.Text))
            key.SetValue("LogOn", chkLogOn.Checked)
            key.SetValue("AutoLockSession", RTrim(txtAutoLockSession.Text))
            key.SetValue("CardReader", chkCardReader.Checked)
            End Using

            MsgBox("NOTE:  The application will now be immediately exited.", MsgBoxStyle.Information, Text)
            ' The application exits right after a successful save. The message box above warns the
            ' user first.
            System.Windows.Forms.Application.Exit()
        Catch
            MsgBox("You must have permission to create/write HKEY_LOCAL_MACHINE registry entries", MsgBoxStyle.Critical, Text)
            Return False
        End Try
        ' Reached only when every value was written.
        Return True
    End Function

    Private Sub Copy() Implements HeroClass._Interface.IRecord.Copy

    End Sub

    Private Sub Refresh() Implements HeroClass._Interface.IRecord.Refresh
        ' Refresh and Undo both reload the controls from the registry, which discards any unsaved
        ' edits.
        Configuration_Load(Me, Nothing)
    End Sub

    Private Sub Undo() Implements HeroClass._Interface.IRecord.Undo
        Configuration_Load(Me, Nothing)
    End Sub

End Class
