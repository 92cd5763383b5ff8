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

  ''' <summary>
  ''' A task list (a read option of TasksDataSet) is the list of the message's user: the request names the user as its
  ''' assignor, and the user, then the user's roles (the groups whose setting lists the user), as its assignees.
  ''' </summary>
  Friend Sub Assign(ByVal objInDS As DataSet, ByVal strUser As String)
    Dim objInTasks As HeroClass.TasksDataSet = TryCast(objInDS, HeroClass.TasksDataSet)
    If objInTasks Is Nothing OrElse objInTasks.Tasks.Count = 0 OrElse objInTasks.Tasks(0).IsNull("ModifyRead") Then Exit Sub
    Dim objAssignor As HeroClass.TasksDataSet.AssignorUser = objInTasks.AssignorUsers.NewAssignorUser
    objAssignor.SetParentRow(objInTasks.Tasks(0))
    objAssignor.Code = strUser
    objInTasks.AssignorUsers.AddAssignorUser(objAssignor)
    Dim objNames As New ArrayList
    objNames.Add(strUser)
    For Each strKey As String In ConfigurationManager.AppSettings.AllKeys
      If Left(strKey, 6) = "Group " AndAlso Array.IndexOf(Split(LCase(Replace(ConfigurationManager.AppSettings(strKey), " ", "")), ","), LCase(strUser)) >= 0 Then
        objNames.Add(Mid(strKey, 7))
      End If
    Next
    For Each strName As String In objNames
      Dim objAssignee As HeroClass.TasksDataSet.AssigneeUser = objInTasks.AssigneeUsers.NewAssigneeUser
      objAssignee.SetParentRow(objInTasks.Tasks(0))
      objAssignee.Code = strName
      objInTasks.AssigneeUsers.AddAssigneeUser(objAssignee)
    Next
  End Sub

End Module
