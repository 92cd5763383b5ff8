Imports System.Configuration

''' <summary>
''' The site's users and roles, as a read of the code table USER answers them (HeroApplication.UsersAndRoles, the User/Role
''' look-ups of Task and Security): the Windows groups that Process.IsInRole asks for, as the settings "Group &lt;name&gt;"
''' give them, and the users those groups hold.
''' </summary>
Friend Module Users

  ''' <summary>Adds the users and roles to objRetDS when objInDS asks for the code table USER; False when it does not.</summary>
  Friend Function Read(ByVal objInDS As DataSet, ByVal objRetDS As DataSet) As Boolean
    Dim objInCodes As HeroClass.CodeDataSet = TryCast(objInDS, HeroClass.CodeDataSet)
    If objInCodes Is Nothing OrElse objInCodes.Codes.Select("CodeTable = 'USER'").Length = 0 Then Return False
    Dim objNames As New SortedList(StringComparer.OrdinalIgnoreCase)
    For Each strKey As String In ConfigurationManager.AppSettings.AllKeys
      If Left(strKey, 6) <> "Group " Then Continue For
      objNames(Mid(strKey, 7)) = "Role"
      For Each strUser As String In Split(ConfigurationManager.AppSettings(strKey), ",")
        If Len(Trim(strUser)) Then objNames(Trim(strUser)) = "User"
      Next
    Next
    With CType(objRetDS, HeroClass.CodeDataSet)
      For Each objName As DictionaryEntry In objNames
        Dim objCode As HeroClass.CodeDataSet.Code = .Codes.NewCode
        objCode.Code = CStr(objName.Key)
        objCode.CodeTable = "USER"
        objCode.Description = CStr(objName.Value)
        .Codes.AddCode(objCode)
      Next
    End With
    Return True
  End Function

End Module
