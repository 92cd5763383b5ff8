' Stands for System.DirectoryServices' Windows account directory (a DirectoryEntry on a WinNT://domain/user path), a
' sign-in service that Mono's System.DirectoryServices does not implement, for the server's password change
' (Process.vb, write 10009): the user is a user of this machine, as for the LogonUser stand-in (advapi32.c).
' ChangePassword checks the old password through that stand-in (the shadow file) and gives the user the new one with
' chpasswd, so that the next log on takes it. Only the members that Process.vb calls.
Namespace System.DirectoryServices
    Public Class DirectoryEntry
        Public Property Path As String

        Public Function Invoke(ByVal methodName As String, ByVal ParamArray args() As Object) As Object
            Dim strUser As String = Path.Substring(Path.LastIndexOf("/"c) + 1)
            Dim intToken As IntPtr
            If methodName <> "ChangePassword" Then Throw New NotSupportedException(methodName)
            If Not LogonUser(strUser, "", CStr(args(0)), 2, 0, intToken) Then Throw New UnauthorizedAccessException("The old password is not the user's.")
            If Len(args(1)) = 0 Then Throw New ArgumentException("The new password is blank.")
            Using objProcess As Diagnostics.Process = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("chpasswd") With {.UseShellExecute = False, .RedirectStandardInput = True})
                objProcess.StandardInput.WriteLine(strUser & ":" & CStr(args(1)))
                objProcess.StandardInput.Close()
                objProcess.WaitForExit()
                If objProcess.ExitCode <> 0 Then Throw New UnauthorizedAccessException("The password of " & strUser & " was not changed.")
            End Using
            Return Nothing
        End Function

        Private Declare Auto Function LogonUser Lib "advapi32.dll" (ByVal lpszUsername As String, ByVal lpszDomain As String, ByVal lpszPassword As String, _
            ByVal dwLogonType As Integer, ByVal dwLogonProvider As Integer, ByRef phToken As IntPtr) As Boolean
    End Class
End Namespace
