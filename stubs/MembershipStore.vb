' Stands for ASP.NET's membership store (SqlMembershipProvider and its SQL Server database ASPNETDB), which the
' server's patient portal accounts (Process.vb, write 10010) use through System.Web.Security.Membership: the users
' are kept in PostgreSQL's table "membership" (db/admin.sql) on the connection string the provider is given
' (connectionStringName in Web.config), read anew on each call as Process.vb fills and empties it. Passwords are
' kept as salted PBKDF2 hashes. Only the members that Process.vb calls work; the rest are not supported.
Public Class MembershipStore
    Inherits System.Web.Security.MembershipProvider

    ''' <summary>
    ''' The application name is kept, but no query uses it, so users are not scoped by application
    ''' name as SqlMembershipProvider scopes them.
    ''' </summary>
    Private mstrApplicationName As String = "/"
    Private mstrConnectionStringName As String

    ''' <summary>
    ''' Nothing checks that connectionStringName is present. The other config attributes, such as
    ''' the password rules and question and answer, are not read, unlike SqlMembershipProvider; the
    ''' settings below are fixed instead.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal name As String, ByVal config As Specialized.NameValueCollection)
        mstrConnectionStringName = config("connectionStringName")
        MyBase.Initialize(name, config)
    End Sub

    ''' <summary>The command on the connection string as the Web.config file holds it now (not ASP.NET's copy of it), with
    ''' the values as parameters @p0, @p1 ...</summary>
    Private Function Command(ByVal strSql As String, ByVal ParamArray objValues() As Object) As Npgsql.NpgsqlCommand
        Dim objConfig As System.Configuration.Configuration = System.Configuration.ConfigurationManager.OpenMappedExeConfiguration(New System.Configuration.ExeConfigurationFileMap With { _
            .ExeConfigFilename = IO.Path.Combine(System.Web.HttpRuntime.AppDomainAppPath, "Web.config")}, System.Configuration.ConfigurationUserLevel.None)
        Dim objConnection As New Npgsql.NpgsqlConnection(objConfig.ConnectionStrings.ConnectionStrings(mstrConnectionStringName).ConnectionString)
        objConnection.Open()
        Dim objCommand As New Npgsql.NpgsqlCommand(strSql, objConnection)
        For intValue As Integer = 0 To objValues.Length - 1
            objCommand.Parameters.AddWithValue("p" & intValue, If(objValues(intValue), DBNull.Value))
        Next
        Return objCommand
    End Function

    ''' <summary>Runs the SQL and returns the number of rows it changed.</summary>
    Private Function Execute(ByVal strSql As String, ByVal ParamArray objValues() As Object) As Integer
        Using objCommand As Npgsql.NpgsqlCommand = Command(strSql, objValues), objConnection As Npgsql.NpgsqlConnection = objCommand.Connection
            Return objCommand.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>A new salt and the hash of the password with it, as "salt:hash".</summary>
    Private Shared Function Hash(ByVal strPassword As String, Optional ByVal strSalt As String = Nothing) As String
        Dim bytSalt() As Byte = If(strSalt Is Nothing, Nothing, Convert.FromBase64String(strSalt))
        Using objHash As Security.Cryptography.Rfc2898DeriveBytes = If(bytSalt Is Nothing, New Security.Cryptography.Rfc2898DeriveBytes(strPassword, 16, 10000), New Security.Cryptography.Rfc2898DeriveBytes(strPassword, bytSalt, 10000))
            Return Convert.ToBase64String(objHash.Salt) & ":" & Convert.ToBase64String(objHash.GetBytes(32))
        End Using
    End Function

    ''' <summary>
    ''' userIsOnline is ignored, so the last activity date is not updated, unlike
    ''' SqlMembershipProvider. The user is always returned approved and not locked out.
    ''' </summary>
    Public Overloads Overrides Function GetUser(ByVal username As String, ByVal userIsOnline As Boolean) As System.Web.Security.MembershipUser
        Using objCommand As Npgsql.NpgsqlCommand = Command("SELECT membershipid, email, creationdate, passwordchangeddate FROM membership WHERE username = @p0", username), _
              objConnection As Npgsql.NpgsqlConnection = objCommand.Connection, objReader As Npgsql.NpgsqlDataReader = objCommand.ExecuteReader()
            If Not objReader.Read() Then Return Nothing
            Return New System.Web.Security.MembershipUser(Name, username, objReader.GetInt32(0), If(objReader.IsDBNull(1), Nothing, objReader.GetString(1)), Nothing, Nothing, _
                True, False, objReader.GetDateTime(2), Date.MinValue, Date.MinValue, objReader.GetDateTime(3), Date.MinValue)
        End Using
    End Function

    ''' <summary>
    ''' Only an empty name, an empty password or a duplicate name is refused. Password length and
    ''' strength, question and answer, email uniqueness, isApproved and providerUserKey are not
    ''' applied, unlike SqlMembershipProvider.
    ''' </summary>
    Public Overrides Function CreateUser(ByVal username As String, ByVal password As String, ByVal email As String, ByVal passwordQuestion As String, _
            ByVal passwordAnswer As String, ByVal isApproved As Boolean, ByVal providerUserKey As Object, ByRef status As System.Web.Security.MembershipCreateStatus) As System.Web.Security.MembershipUser
        If Len(username) = 0 Then
            status = System.Web.Security.MembershipCreateStatus.InvalidUserName
        ElseIf Len(password) = 0 Then
            status = System.Web.Security.MembershipCreateStatus.InvalidPassword
        ElseIf GetUser(username, False) IsNot Nothing Then
            status = System.Web.Security.MembershipCreateStatus.DuplicateUserName
        Else
            Execute("INSERT INTO membership (username, password, email) VALUES (@p0, @p1, @p2)", username, Hash(password), email)
            status = System.Web.Security.MembershipCreateStatus.Success
            Return GetUser(username, False)
        End If
        Return Nothing
    End Function

    Public Overrides Sub UpdateUser(ByVal user As System.Web.Security.MembershipUser)
        Execute("UPDATE membership SET email = @p1 WHERE username = @p0", user.UserName, user.Email)
    End Sub

    ''' <summary>Sets the new password when the old one is the user's.</summary>
    Public Overrides Function ChangePassword(ByVal username As String, ByVal oldPassword As String, ByVal newPassword As String) As Boolean
        Dim strHash As String
        Using objCommand As Npgsql.NpgsqlCommand = Command("SELECT password FROM membership WHERE username = @p0", username), objConnection As Npgsql.NpgsqlConnection = objCommand.Connection
            strHash = CStr(objCommand.ExecuteScalar())
        End Using
        If strHash Is Nothing OrElse Len(newPassword) = 0 OrElse Hash(oldPassword, Split(strHash, ":")(0)) <> strHash Then Return False
        Return Execute("UPDATE membership SET password = @p1, passwordchangeddate = now() WHERE username = @p0", username, Hash(newPassword)) = 1
    End Function

    ''' <summary>Gives the user a new generated password and returns it.</summary>
    Public Overrides Function ResetPassword(ByVal username As String, ByVal answer As String) As String
        Dim strPassword As String = System.Web.Security.Membership.GeneratePassword(8, 0)
        If Execute("UPDATE membership SET password = @p1, passwordchangeddate = now() WHERE username = @p0", username, Hash(strPassword)) = 0 Then
            Throw New System.Configuration.Provider.ProviderException("The user " & username & " was not found.")
        End If
        Return strPassword
    End Function

    ''' <summary>This store locks no one out (nothing here validates passwords): a user that it holds is unlocked.</summary>
    Public Overrides Function UnlockUser(ByVal userName As String) As Boolean
        Return GetUser(userName, False) IsNot Nothing
    End Function

    Public Overrides Property ApplicationName() As String
        Get
            Return mstrApplicationName
        End Get
        Set(ByVal value As String)
            mstrApplicationName = value
        End Set
    End Property

    Public Overrides ReadOnly Property EnablePasswordReset() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property EnablePasswordRetrieval() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property PasswordFormat() As System.Web.Security.MembershipPasswordFormat
        Get
            Return System.Web.Security.MembershipPasswordFormat.Hashed
        End Get
    End Property

    Public Overrides ReadOnly Property RequiresQuestionAndAnswer() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property RequiresUniqueEmail() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' These password rule properties throw here, where SqlMembershipProvider returns its
    ''' configured values.
    ''' </summary>
    Public Overrides ReadOnly Property MaxInvalidPasswordAttempts() As Integer
        Get
            Throw New NotSupportedException
        End Get
    End Property

    Public Overrides ReadOnly Property MinRequiredNonAlphanumericCharacters() As Integer
        Get
            Throw New NotSupportedException
        End Get
    End Property

    Public Overrides ReadOnly Property MinRequiredPasswordLength() As Integer
        Get
            Throw New NotSupportedException
        End Get
    End Property

    Public Overrides ReadOnly Property PasswordAttemptWindow() As Integer
        Get
            Throw New NotSupportedException
        End Get
    End Property

    Public Overrides ReadOnly Property PasswordStrengthRegularExpression() As String
        Get
            Throw New NotSupportedException
        End Get
    End Property

    Public Overrides Function ChangePasswordQuestionAndAnswer(ByVal username As String, ByVal password As String, ByVal newPasswordQuestion As String, ByVal newPasswordAnswer As String) As Boolean
        Throw New NotSupportedException
    End Function

    Public Overrides Function DeleteUser(ByVal username As String, ByVal deleteAllRelatedData As Boolean) As Boolean
        Throw New NotSupportedException
    End Function

    Public Overrides Function FindUsersByEmail(ByVal emailToMatch As String, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRecords As Integer) As System.Web.Security.MembershipUserCollection
        Throw New NotSupportedException
    End Function

    Public Overrides Function FindUsersByName(ByVal usernameToMatch As String, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRecords As Integer) As System.Web.Security.MembershipUserCollection
        Throw New NotSupportedException
    End Function

    Public Overrides Function GetAllUsers(ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRecords As Integer) As System.Web.Security.MembershipUserCollection
        Throw New NotSupportedException
    End Function

    Public Overrides Function GetNumberOfUsersOnline() As Integer
        Throw New NotSupportedException
    End Function

    Public Overrides Function GetPassword(ByVal username As String, ByVal answer As String) As String
        Throw New NotSupportedException
    End Function

    Public Overloads Overrides Function GetUser(ByVal providerUserKey As Object, ByVal userIsOnline As Boolean) As System.Web.Security.MembershipUser
        Throw New NotSupportedException
    End Function

    Public Overrides Function GetUserNameByEmail(ByVal email As String) As String
        Throw New NotSupportedException
    End Function

    ''' <summary>
    ''' Throws, where SqlMembershipProvider checks the password against the stored one.
    ''' </summary>
    Public Overrides Function ValidateUser(ByVal username As String, ByVal password As String) As Boolean
        Throw New NotSupportedException
    End Function

End Class
