''' <summary>
''' Lets the user pick an .mdf file, attaches it under the site database name, then sets up logins
''' and access for it. cmdFile_Click must run first because it fills lblFile and enables cmdOK,
''' whose handler reads that path. SqlText and SqlName escape the values spliced into both SQL
''' batches.
''' </summary>
Public Class Server

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub cmdFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFile.Click
        Dim objFileName As OpenFileDialog
        ' Clearing the path and disabling OK first means a cancelled dialog leaves nothing to
        ' attach.
        Me.lblFile.Text = ""
        Me.cmdOK.Enabled = False

        objFileName = New OpenFileDialog
        objFileName.Filter = "MDF files(*.mdf)|*.mdf"
        If objFileName.ShowDialog = DialogResult.OK Then
            Me.lblFile.Text = objFileName.FileName
            Me.cmdOK.Enabled = True
        End If
        objFileName.Dispose()
        objFileName = Nothing
    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value stays inside a T-SQL string literal, e.g. O'Brien becomes
    ''' O''Brien.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Brackets an identifier and doubles any closing bracket, so a]b becomes [a]]b].
    ''' </summary>
    Private Function SqlName(ByVal value As String) As String
        Return "[" & Replace(value, "]", "]]") & "]"
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim objData As New HeroClass.DataProcess
        objData.DataBaseName = HeroClass.Proxy.SiteDataBaseName
        Dim objError As Exception

        Try
            HeroApplication.WaitCursor(True)
            ' The log path is the data path minus its last three characters plus LDF, so
            ' C:\x\site.mdf yields C:\x\site.LDF.
            objData.ExecuteSql("EXEC sp_attach_db @dbname = '" & SqlText(HeroClass.Proxy.SiteDataBaseName) & "', " & _
                               "@filename1 = '" & SqlText(Me.lblFile.Text) & "', @filename2 = '" & _
                               SqlText(Mid(Me.lblFile.Text, 1, Len(Me.lblFile.Text) - 3)) & "LDF'" & vbCrLf & "GO" & vbCrLf, True)
        Catch objError
            ' A failure here only shows a message; the second batch still runs afterwards.
            HeroApplication.WaitCursor(False)
            MsgBox(objError.Message, MsgBoxStyle.Information, Me.Text)
        End Try

        Dim objError2 As Exception
        Try
            HeroApplication.WaitCursor(True)
            ' Removes the listed server logins, creates a login with FetchData(False) as its
            ' password, and makes it db_owner; its database user is revoked before being granted.
            objData.ExecuteSql("USE " & SqlName(HeroClass.Proxy.SiteDataBaseName) & vbCrLf & _
                                "EXEC sp_revokelogin 'BUILTIN\Administrators'" & vbCrLf & _
                                "EXEC sp_revokelogin 'BUILTIN\Users'" & vbCrLf & _
                                "EXEC sp_revokelogin '" & SqlText(System.Environment.MachineName) & "\SQLServer2005MSSQLUser$" & SqlText(System.Environment.MachineName) & "$HEROCMS'" & vbCrLf & _
                                "EXEC sp_dropsrvrolemember 'NT AUTHORITY\SYSTEM', 'sysadmin'" & vbCrLf & _
                                "EXEC sp_addlogin '" & SqlText(HeroClass.DataProcess.UserName(False)) & "' ,'" & SqlText(HeroClass.DataProcess.FetchData(False)) & "'" & vbCrLf & _
                                "EXEC sp_revokedbaccess '" & SqlText(HeroClass.DataProcess.UserName(False)) & "'" & vbCrLf & _
                                "EXEC sp_grantdbaccess '" & SqlText(HeroClass.DataProcess.UserName(False)) & "'" & vbCrLf & _
                                "EXEC sp_addrolemember 'db_owner', '" & SqlText(HeroClass.DataProcess.UserName(False)) & "'" & vbCrLf & _
                                "EXEC sp_addmessage 2000000, 11, '%s', @replace='REPLACE'" & vbCrLf & "GO" & vbCrLf, True)
        Catch objError2
            HeroApplication.WaitCursor(False)
            MsgBox(objError2.Message, MsgBoxStyle.Information, Me.Text)
        End Try
        ' Resets the cursor on success too, since the Catch blocks reset it only on error.
        HeroApplication.WaitCursor(False)
    End Sub
End Class
