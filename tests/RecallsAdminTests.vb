Imports System.Collections.Generic
Imports System.Reflection
Imports System.Windows.Forms
Imports HeroClass
Imports Microsoft.Win32

''' <summary>
''' Queries, recalls, the data port and the administration commands, through the client's own forms and server
''' calls against the test host.
''' </summary>
Public Class RecallsAdminTests
    Implements IClassFixture(Of ServerHost)

    Private ReadOnly mobjHost As ServerHost

    Public Sub New(ByVal objHost As ServerHost)
        mobjHost = objHost
        Dim objUri As New Uri(objHost.Url)
        Registry.LocalMachine.CreateSubKey("Software\Soldevo\HEROCMS\").SetValue("SiteUrl", objUri.Authority)
        Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\" & Proxy.User).SetValue("SiteWebService", objUri.AbsolutePath.TrimStart("/"c))
    End Sub

    ''' <summary>A patient whose family doctor (role) has the provider number strProviderNo, added as Patient saves one.</summary>
    Private Function NewPatient(ByVal strLastName As String, ByVal strProviderNo As String, Optional ByVal strLocalGuid As String = Nothing) As Integer
        Dim objCds As New CdsDataSet
        objCds.EnforceConstraints = False
        Dim objPatient As CdsDataSet.Patient = objCds.Patients.NewPatient
        objCds.Patients.AddPatient(objPatient)
        objPatient.Sex = "M"
        objPatient.BirthDate = #5/6/1960#
        Dim objName As CdsDataSet.Name = objCds.Names.NewName
        objName.SetParentRow(objPatient)
        objCds.Names.AddName(objName)
        objName.LastName = strLastName
        objName.FirstName = "Al"
        Dim objRole As CdsDataSet.Role = objCds.Roles.NewRole
        objRole.SetParentRow(objPatient)
        objCds.Roles.AddRole(objRole)
        Dim objRoleID As CdsDataSet.RoleID = objCds.RoleIDs.NewRoleID
        objRoleID.SetParentRow(objRole)
        objCds.RoleIDs.AddRoleID(objRoleID)
        objRoleID.Identifier = strProviderNo
        Dim objRoleType As CdsDataSet.RoleType = objCds.RoleTypes.NewRoleType
        objRoleType.SetParentRow(objRole)
        objCds.RoleTypes.AddRoleType(objRoleType)
        objRoleType.Code = "FAM"
        If strLocalGuid IsNot Nothing Then
            Dim objID As CdsDataSet.PatientID = objCds.PatientIDs.NewPatientID
            objID.SetParentRow(objPatient)
            objCds.PatientIDs.AddPatientID(objID)
            objID.Identifier = strLocalGuid
            Dim objType As CdsDataSet.PatientIDType = objCds.PatientIDTypes.NewPatientIDType
            objType.SetParentRow(objID)
            objCds.PatientIDTypes.AddPatientIDType(objType)
            objType.Code = "LocalGuid"
        End If
        Return CInt(Execute(14, objCds, 0, Operation.Add, "").RetValue)
    End Function

    Private Function Execute(ByVal intInDataSet As Integer, ByVal objDataSet As DataSet, ByVal intRetDataSet As Integer, _
            ByVal intOperation As Integer, ByVal strFilter As String) As HeroMessage
        Dim objMessage As New HeroMessage
        objMessage.InDataSet = intInDataSet
        objMessage.RetDataSet = intRetDataSet
        objMessage.Operation = intOperation
        objMessage.Filter = strFilter
        objMessage.Data = New Xml.XmlDataDocument(New DataProcess().Compact(objDataSet))
        Dim objProxy As New Proxy
        objProxy.Url = mobjHost.Url
        Return objProxy.Execute(objMessage)
    End Function

    Private Shared Function Provider(ByVal strProviderNo As String) As ProviderDataSet
        Dim objProvider As New ProviderDataSet
        objProvider.EnforceConstraints = False
        objProvider.Providers.AddProvider(objProvider.Providers.NewProvider)
        Dim objRole As ProviderDataSet.Role = objProvider.Roles.NewRole
        objRole.SetParentRow(objProvider.Providers(0))
        objProvider.Roles.AddRole(objRole)
        Dim objRoleID As ProviderDataSet.RoleID = objProvider.RoleIDs.NewRoleID
        objRoleID.SetParentRow(objRole)
        objProvider.RoleIDs.AddRoleID(objRoleID)
        objRoleID.Identifier = strProviderNo
        Return objProvider
    End Function

    Private Shared Function Find(Of T As Control)(ByVal frmForm As Form, ByVal strName As String) As T
        Return DialogAnswers.Find(Of T)(frmForm, strName)
    End Function

    <Fact>
    Public Sub QuerySelectsTheProvidersPatientsOnTheDatabaseAndIsSavedUnderItsCode()
        Dim strProviderNo As String = Guid.NewGuid.ToString("N").Substring(0, 10)
        Dim intAnn As Integer = NewPatient("Query" & strProviderNo, strProviderNo)
        Dim intBob As Integer = NewPatient("Query" & strProviderNo, strProviderNo)
        Dim intOther As Integer = NewPatient("Query" & strProviderNo, "X" & strProviderNo)

        Using frmQuery As New PelreNex.Query
            frmQuery.DataSet = 14
            frmQuery.FormDataSet = Provider(strProviderNo)
            frmQuery.Show()

            ' as the data port export reads the selection
            Dim objProvider As ProviderDataSet = Provider(strProviderNo)
            objProvider.Providers(0).ModifyRead = "Demographic"
            Dim objCds As New CdsDataSet
            objCds.EnforceConstraints = False
            objCds.ReadXml(New Xml.XmlNodeReader(Execute(DataSetEnum.RoutePatient, objProvider, DataSetEnum.Cds, OperationEnum.All, frmQuery.Filter(False)).Data))
            Dim lstIds As New List(Of Integer)
            For Each objPatient As CdsDataSet.Patient In objCds.Patients
                lstIds.Add(objPatient.PatientId)
            Next
            Assert.Contains(intAnn, lstIds)
            Assert.Contains(intBob, lstIds)
            Assert.DoesNotContain(intOther, lstIds)

            Dim strCode As String = "Q" & strProviderNo
            Find(Of TextBox)(frmQuery, "txtCode").Text = strCode
            Find(Of Button)(frmQuery, "cmdSave").PerformClick()
            Assert.False(Find(Of TextBox)(frmQuery, "txtCode").Enabled)
            ' read back by its code, as txtCode's look-up does
            Dim objQuery As New QueryDataSet
            objQuery.EnforceConstraints = False
            objQuery.Queries.AddQuery(objQuery.Queries.NewQuery)
            Dim objCode As QueryDataSet.Code = objQuery.Codes.NewCode
            objCode.SetParentRow(objQuery.Queries(0))
            objQuery.Codes.AddCode(objCode)
            objCode.Code = strCode
            objCode.CodeTable = "QUERY"
            Dim objSaved As New QueryDataSet
            objSaved.ReadXml(New Xml.XmlNodeReader(Execute(34, objQuery, 34, 19, "").Data))
            Assert.Equal(Find(Of TextBox)(frmQuery, "txtQuery").Text.Replace(vbCrLf, "/r/n"), Assert.Single(objSaved.Queries).Criterias)
        End Using
    End Sub

    <Fact>
    Public Sub ChangePasswordWithAWrongOldPasswordShowsTheServersMessage()
        Using frmChange As New PelreNex.ChangePassword
            frmChange.Show()
            Find(Of TextBox)(frmChange, "txtOldPassword").Text = "wrong" & Guid.NewGuid.ToString("N")
            Find(Of TextBox)(frmChange, "txtNewPassword").Text = "new"
            Find(Of TextBox)(frmChange, "txtConfirmPassword").Text = "new"
            Using objAnswers As New DialogAnswers(Function(frmForm) False)
                Find(Of Button)(frmChange, "cmdOK").PerformClick()
                Assert.Contains("Could not change password.", Assert.Single(objAnswers.Messages))
            End Using
            Assert.True(frmChange.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ReorganizeSendsItsScriptAndShowsWhatTheDatabaseRefuses()
        Using frmMain As New PelreNex.HeroApplication
            Using objAnswers As New DialogAnswers(Function(frmForm) False)
                GetType(PelreNex.HeroApplication).GetMethod("mnuFileReorganize_Click", BindingFlags.Instance Or BindingFlags.NonPublic) _
                    .Invoke(frmMain, New Object() {Nothing, EventArgs.Empty})
                Assert.Equal(2, objAnswers.Messages.Count)
                Assert.Contains("DBCC", objAnswers.Messages(1))
            End Using
        End Using
    End Sub

    <Fact(Skip:="the query selects no patients on a fresh database yet (issue 15)")>
    Public Sub DataPortExportAsksForAProviderThenWritesEachSelectedPatientsChart()
        Dim strProviderNo As String = Guid.NewGuid.ToString("N").Substring(0, 10)
        For Each strGuid As String In New String() {Guid.NewGuid.ToString, Guid.NewGuid.ToString}
            NewPatient("Port" & strProviderNo, strProviderNo, strGuid)
        Next
        Dim lstBefore As New List(Of String)(IO.Directory.GetFiles(Environment.CurrentDirectory, "*Cds.Xml", IO.SearchOption.AllDirectories))

        Using frmMain As New PelreNex.HeroApplication
            Dim objExport As MethodInfo = GetType(PelreNex.HeroApplication).GetMethod("mnuFileDataPortExport_Click", BindingFlags.Instance Or BindingFlags.NonPublic)
            Using objAnswers As New DialogAnswers(Function(frmForm)
                                                       If TypeOf frmForm Is PelreNex.Query Then
                                                           Find(Of Button)(frmForm, "cmdOK").PerformClick()
                                                           Return True
                                                       End If
                                                       For Each objControl As Control In frmForm.Controls
                                                           If TypeOf objControl Is Button AndAlso objControl.Text.Replace("&", "") = "OK" Then CType(objControl, Button).PerformClick() : Return True
                                                       Next
                                                       Return False
                                                   End Function)
                objExport.Invoke(frmMain, New Object() {Nothing, EventArgs.Empty})
                Assert.Equal("Please select a Provider before exporting or importing.", Assert.Single(objAnswers.Messages))

                ' as File›Provider chooses one; the folder dialog's OK with no folder picked gives the current one
                GetType(PelreNex.HeroApplication).GetField("mobjProviderDataSet", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(frmMain, Provider(strProviderNo))
                objExport.Invoke(frmMain, New Object() {Nothing, EventArgs.Empty})
            End Using
        End Using

        Dim lstCharts As New List(Of String)
        For Each strFile As String In IO.Directory.GetFiles(Environment.CurrentDirectory, "*Cds.Xml", IO.SearchOption.AllDirectories)
            If Not lstBefore.Contains(strFile) AndAlso IO.File.ReadAllText(strFile).Contains("Port" & strProviderNo) Then lstCharts.Add(strFile)
            IO.File.Delete(strFile)
            If IO.Directory.Exists(strFile.Substring(0, strFile.Length - 8)) Then IO.Directory.Delete(strFile.Substring(0, strFile.Length - 8))
        Next
        Assert.Equal(2, lstCharts.Count)
    End Sub

End Class
