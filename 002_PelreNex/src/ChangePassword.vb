''' <summary>
''' Checks that the new password matches its confirmation, sends the old and new passwords through
''' HeroClass.Proxy.Encrypt in one ChangePasswordDataSet row via Utility.WriteExecute, and on
''' success updates stored SitePassword registry values that held the old password, then exits the
''' application.
''' </summary>
Public Class ChangePassword

#Region "Vars"

#End Region

#Region "Event Handlers"
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' A mismatch returns before anything is sent, leaving the server and registry unchanged.
        If txtNewPassword.Text <> txtConfirmPassword.Text Then
            MsgBox("New Password different than Confirm Password.  Please try again.", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If

        ' Execute change password
        Dim oDataSet As New HeroClass.ChangePasswordDataSet
        ' Constraints are off so the row can be added before its password columns are set.
        oDataSet.EnforceConstraints = False
        Dim oRow As HeroClass.ChangePasswordDataSet.ChangePassword
        oRow = oDataSet.ChangePasswords.NewChangePassword
        oDataSet.ChangePasswords.AddChangePassword(oRow)

        oRow.OldPassword = HeroClass.Proxy.Encrypt(txtOldPassword.Text, False)
        oRow.NewPassword = HeroClass.Proxy.Encrypt(txtNewPassword.Text, False)

        HeroApplication.WaitCursor(True)
        Dim bResult As Boolean = Utility.WriteExecute(10009, oDataSet, Me, Nothing, CType(oDataSet, DataSet), False, Nothing, 0, False, 0, Nothing, False)
        HeroApplication.WaitCursor(False)
        ' On failure the form stays open and the registry is untouched.
        If bResult = True Then
            Me.Hide()

            '  Unencrypt the local registry password
            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\" & HeroClass.Proxy.User)
            ' The stored value is replaced only if it decrypts to the old password typed here.
            If HeroClass.Proxy.Decrypt(CStr(regKey.GetValue("SitePassword")), True) = txtOldPassword.Text Then
                regKey.SetValue("SitePassword", HeroClass.Proxy.Encrypt(txtNewPassword.Text, True))
            End If
            regKey.Close()

            ' Access errors under LocalMachine are swallowed so the exit below still runs.
            Try
                regKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Soldevo\HEROCMS\")
                If HeroClass.Proxy.Decrypt(CStr(regKey.GetValue("SitePassword")), True) = txtOldPassword.Text Then
                    regKey.SetValue("SitePassword", HeroClass.Proxy.Encrypt(txtNewPassword.Text, True))
                End If
            Catch ex As UnauthorizedAccessException
            Catch ex As System.Security.SecurityException
            Finally
                regKey.Close()
            End Try
            MsgBox("NOTE:  The application will now be immediately exited.", MsgBoxStyle.Information, Me.Text)
            Application.Exit()
        End If
    End Sub

#End Region

End Class
