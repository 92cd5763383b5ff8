' Three IProcess implementations that act only when a TransmizeUpDateSite operation arrives with
' rows in the first table of its data set. Each one loads the site's providers through a
' DataProcess set up with the database name, the site number and a fixed synchronize date.
' ProcessFileProcess walks each provider's roles, role IDs and role ID types. For every role ID
' whose type code is not LocalGuid, it reads the linked files and sends each file to an OnMro
' handler chosen by the first letter of the file's name. ProcessMriPrepare and
' ProcessObecInPrepare instead hand the whole provider data set to a single submit call on OnMri
' or OnObecIn, with output folders taken from the settings. Each Execute creates its own
' DataProcess and handler objects.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Web.HttpContext
Imports System.Web.Mail
Imports HEROClass
Imports HEROOnMroProc
Imports HEROOnMriProc
Imports HEROOnObecInProc

''' <summary>
''' Reads the site's files linked to provider role identifiers and feeds each one to OnMro as either
''' an error response or an Ra response.
''' </summary>
Public Class ProcessFileProcess
    Implements HeroClass._Interface.IProcess

    ''' <summary>
    ''' Role ID types with this code are skipped, so their identifiers never drive a file read.
    ''' </summary>
    Private Const RoleIDTypeLocalGuid As String = "LocalGuid"

    ''' <summary>
    ''' Exceptions from loading providers or reading files propagate to the caller; only exceptions
    ''' raised by the OnMro calls are caught and logged, one file at a time.
    ''' </summary>
    Private Sub Execute(ByVal strDataBaseName As String, ByVal intOperation As Integer, ByVal objDS As System.Data.DataSet, ByVal strSiteNo As String) Implements _Interface.IProcess.Execute
        ' Nothing happens unless the operation is TransmizeUpDateSite and the first table of objDS
        ' has at least one row.
        If intOperation = HeroClass.Operation.TransmizeUpDateSite And objDS.Tables(0).Rows.Count <> 0 Then
            Dim objDataProcess As New DataProcess
            Dim objStaticProviderDataSet As ProviderDataSet
            Dim objStaticProvider As ProviderDataSet.Provider
            Dim objStaticRole As ProviderDataSet.Role
            Dim objStaticRoleID As ProviderDataSet.RoleID
            Dim objStaticRoleIDType As ProviderDataSet.RoleIDType
            Dim objStaticFileDataSet As FileDataSet
            Dim objStaticFile As FileDataSet.File
            Dim objFileUpdateFilesDataSet As FilesDataSet
            Dim objFileUpdateFilesFile As FilesDataSet.File
            Dim objFileUpdateFilesRoleID As FilesDataSet.RoleID
            Dim objFileUpdateFilesSiteNo As FilesDataSet.SiteNo
            Dim objOnMro As HeroOnMroProc.OnMro
            Dim objParentRelation As DataRelation
            Dim objGrandParentRelation As DataRelation
            Dim objGreatGrandParentRelation As DataRelation
            Dim bolIsReadable As Boolean
            ' Every later TransmitRead and Read call goes through this one instance, so the
            ' database, site and synchronize date must be set before the first read.
            objDataProcess.DataBaseName = strDataBaseName
            objDataProcess.SiteNo = strSiteNo
            objDataProcess.SynchronizeDate = #12/30/1899#
            objStaticProviderDataSet = New ProviderDataSet
            ' With constraints off, the read can fill rows without key or relation checks throwing
            ' on incomplete data.
            objStaticProviderDataSet.EnforceConstraints = False
            objDataProcess.TransmitRead(objStaticProviderDataSet, "ProviderFileBySiteRead", 0, True)
            objDataProcess.UnClean(objStaticProviderDataSet, False)
            ' One OnMro instance serves every file of every provider in this call.
            objOnMro = New HeroOnMroProc.OnMro
            ' The relations are looked up once, by position. The first child relation of Providers
            ' leads to Roles, the first of Roles leads to RoleIDs, and the second (index 1) of
            ' RoleIDs leads to RoleIDTypes. Reordering the relations in ProviderDataSet therefore
            ' changes what these loops walk.
            objParentRelation = objStaticProviderDataSet.Providers.ChildRelations.Item(0)
            objGrandParentRelation = objStaticProviderDataSet.Roles.ChildRelations.Item(0)
            objGreatGrandParentRelation = objStaticProviderDataSet.RoleIDs.ChildRelations.Item(1)
            For Each objStaticProvider In objStaticProviderDataSet.Providers
                ' Reset for each provider, so the early exit below applies per provider rather
                ' than to the whole site.
                bolIsReadable = False
                For Each objStaticRole In objStaticProvider.GetChildRows(objParentRelation)
                    For Each objStaticRoleID In objStaticRole.GetChildRows(objGrandParentRelation)
                        For Each objStaticRoleIDType In objStaticRoleID.GetChildRows(objGreatGrandParentRelation)
                            ' Each matching type row triggers its own file read for the parent
                            ' role ID, so a role ID with two non-LocalGuid types is read twice.
                            If objStaticRoleIDType.Code <> RoleIDTypeLocalGuid Then
                                bolIsReadable = True
                                ' A fresh request set is built for each read. It holds one File
                                ' row marked ModifyRead "FileProcess", with a RoleID child
                                ' carrying the identifier and a SiteNo child carrying the site
                                ' number. The set is passed to Read as its first argument, and the
                                ' result is taken from objStaticFileDataSet.
                                objFileUpdateFilesDataSet = New FilesDataSet
                                objFileUpdateFilesDataSet.EnforceConstraints = False
                                objFileUpdateFilesFile = objFileUpdateFilesDataSet.Files.NewFile
                                objFileUpdateFilesDataSet.Files.AddFile(objFileUpdateFilesFile)
                                objFileUpdateFilesFile.ModifyRead = "FileProcess"
                                objFileUpdateFilesRoleID = objFileUpdateFilesDataSet.RoleIDs.NewRoleID
                                ' SetParentRow links the child to the File row before the child is
                                ' added, so it is attached when it enters its table.
                                objFileUpdateFilesRoleID.SetParentRow(objFileUpdateFilesFile)
                                objFileUpdateFilesDataSet.RoleIDs.AddRoleID(objFileUpdateFilesRoleID)
                                objFileUpdateFilesRoleID.Identifier = objStaticRoleID.Identifier
                                objFileUpdateFilesSiteNo = objFileUpdateFilesDataSet.SiteNos.NewSiteNo
                                objFileUpdateFilesSiteNo.SetParentRow(objFileUpdateFilesFile)
                                objFileUpdateFilesDataSet.SiteNos.AddSiteNo(objFileUpdateFilesSiteNo)
                                objFileUpdateFilesSiteNo._NameSpace = strSiteNo
                                objStaticFileDataSet = New FileDataSet
                                objStaticFileDataSet.EnforceConstraints = False
                                objDataProcess.Read(objFileUpdateFilesDataSet, objStaticFileDataSet, False, 0)
                                objDataProcess.UnClean(objStaticFileDataSet, False)
                                For Each objStaticFile In objStaticFileDataSet.Files
                                    ' Dispatch uses the uppercased first character of FileName. E
                                    ' or F goes to ProcessResponseError, and P or S goes to
                                    ' ProcessResponseRa. Any other letter, or an empty name,
                                    ' matches no case and the file is skipped. For example,
                                    ' "sample.txt" gives "S" and goes to ProcessResponseRa.
                                    Select Case UCase(Mid(objStaticFile.FileName, 1, 1))
                                        Case "E", "F"
                                            ' A failing file is logged under "File" with the site
                                            ' number, and the loop moves on to the next file; the
                                            ' (E) or (P/S) tag in the message shows which handler
                                            ' failed.
                                            Try
                                                objOnMro.ProcessResponseError(strSiteNo, strDataBaseName, objStaticFile.FileName, objStaticFile.Notes, Nothing)
                                            Catch objException As Exception
                                                Process.Log("File", strSiteNo, "Exception Catch (E): " & objException.Message)
                                            End Try
                                        Case "P", "S"
                                            Try
                                                objOnMro.ProcessResponseRa(strSiteNo, strDataBaseName, objStaticFile.FileName, objStaticFile.Notes, Nothing)
                                            Catch objException As Exception
                                                Process.Log("File", strSiteNo, "Exception Catch (P/S): " & objException.Message)
                                            End Try
                                    End Select
                                Next objStaticFile
                            End If
                        Next objStaticRoleIDType
                    Next objStaticRoleID
                    ' After the first role that produced a non-LocalGuid role ID, the provider's
                    ' remaining roles are skipped; all of that role's own role IDs are still
                    ' processed first. A provider whose role IDs carry only LocalGuid types has
                    ' every role examined.
                    If bolIsReadable Then Exit For
                Next objStaticRole
            Next objStaticProvider
        End If
    End Sub
End Class

''' <summary>
''' Loads the site's providers with ProviderMriBySiteRead and passes the whole set to OnMri in one
''' ProcessSubmit call, along with the log file and Mri folder from the settings.
''' </summary>
Public Class ProcessMriPrepare
    Implements HeroClass._Interface.IProcess

    Private Sub Execute(ByVal strDataBaseName As String, ByVal intOperation As Integer, ByVal objDS As System.Data.DataSet, ByVal strSiteNo As String) Implements _Interface.IProcess.Execute
        ' Same gate as the other processes: any other operation, or an empty first table, does
        ' nothing.
        If intOperation = HeroClass.Operation.TransmizeUpDateSite And objDS.Tables(0).Rows.Count <> 0 Then
            Dim objDataProcess As New DataProcess
            Dim objStaticProviderDataSet As ProviderDataSet
            Dim objOnMri As HeroOnMriProc.OnMri
            objDataProcess.DataBaseName = strDataBaseName
            objDataProcess.SiteNo = strSiteNo
            objDataProcess.SynchronizeDate = #12/30/1899#
            objStaticProviderDataSet = New ProviderDataSet
            objStaticProviderDataSet.EnforceConstraints = False
            objDataProcess.TransmitRead(objStaticProviderDataSet, "ProviderMriBySiteRead", 0, True)
            objDataProcess.UnClean(objStaticProviderDataSet, False)
            ' ProcessSubmit receives the entire provider data set at once; this method does no
            ' per-provider loop or filtering of its own.
            objOnMri = New HeroOnMriProc.OnMri
            ' The log file and output folder are settings (Web.config).
            objOnMri.ProcessSubmit(Process.Setting("Log File"), strSiteNo, strDataBaseName, objStaticProviderDataSet, Process.Setting("Mri Folder"), False, Nothing)
        End If
    End Sub
End Class
''' <summary>
''' Loads this site's providers with ProviderObecInBySiteRead and hands them to OnObecIn for
''' submission, in the output folder of the settings.
''' </summary>
Public Class ProcessObecInPrepare
    Implements HeroClass._Interface.IProcess

    ''' <summary>
    ''' Follows the same steps as ProcessMriPrepare, but with a different read procedure and
    ''' handler.
    ''' </summary>
    Private Sub Execute(ByVal strDataBaseName As String, ByVal intOperation As Integer, ByVal objDS As System.Data.DataSet, ByVal strSiteNo As String) Implements _Interface.IProcess.Execute
        If intOperation = HeroClass.Operation.TransmizeUpDateSite And objDS.Tables(0).Rows.Count <> 0 Then
            Dim objDataProcess As New DataProcess
            Dim objStaticProviderDataSet As ProviderDataSet
            Dim objOnObecIn As HeroOnObecInProc.OnObecIn
            objDataProcess.DataBaseName = strDataBaseName
            objDataProcess.SiteNo = strSiteNo
            objDataProcess.SynchronizeDate = #12/30/1899#
            objStaticProviderDataSet = New ProviderDataSet
            objStaticProviderDataSet.EnforceConstraints = False
            objDataProcess.TransmitRead(objStaticProviderDataSet, "ProviderObecInBySiteRead", 0, True)
            objDataProcess.UnClean(objStaticProviderDataSet, False)
            objOnObecIn = New HeroOnObecInProc.OnObecIn
            ' Unlike the Mri submit, no log file setting is passed; only the site, the database,
            ' the provider set and the "Obec In Folder" setting go to ProcessSubmit.
            objOnObecIn.ProcessSubmit(strSiteNo, strDataBaseName, objStaticProviderDataSet, Process.Setting("Obec In Folder"), False, Nothing)
        End If
    End Sub
End Class
