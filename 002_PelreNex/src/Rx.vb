' Edits one Rx record held in a typed dataset and lets the host application drive it through the
' data, patient and record interfaces. Incoming datasets are routed: a patients dataset goes to
' the Script control, and anything else is read through Utility.ReadExecute into mobjDataSet and
' handed to ScriptDur. Compare must run before Save or Delete, because it builds mobjLoadDataSet,
' a copy of mobjDataSet into which Script loads its edits, and those two methods work on that
' copy. After a successful write the host is notified, the result becomes mobjDataSet, and
' DisplayLabel refreshes the caption and tree.
Imports HeroClass
Imports HeroClass._Interface
Public Class Rx
    Implements IData, IPatient, IRecord
    ''' <summary>
    ''' True only while IRecord_Refresh runs, so the DataSet setter reads with the Refresh operation
    ''' instead of Show.
    ''' </summary>
    Private mblnOnRefresh As Boolean
    ''' <summary>
    ''' Passed to WriteExecute on every save attempt.
    ''' </summary>
    Private mblnOverRide As Boolean
    ''' <summary>
    ''' The last record read or saved; it drives the label, printing and the delete check.
    ''' </summary>
    Private mobjDataSet As RxDataSet
    ''' <summary>
    ''' Working copy built by IRecord_Compare; Save and Delete use it, so it is Nothing until
    ''' Compare has run.
    ''' </summary>
    Private mobjLoadDataSet As RxDataSet
    Public Sub New()
        InitializeComponent()
    End Sub
    Private Sub Rx_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        HeroApplication.CloseForm(Me)
    End Sub
    Private Sub Rx_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        e.Cancel = HeroApplication.ClosingForm(Me)
    End Sub
    Private Sub Rx_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        tabControl.Width = Me.ClientSize.Width
        ' Subtracting Top makes the tab control fill only the space below its own top edge.
        tabControl.Height = Me.ClientSize.Height - tabControl.Top
        If MdiParent IsNot Nothing Then HeroApplication.ResizeForm(Me)
    End Sub
    Private Sub tabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabControl.SelectedIndexChanged
        ' ScriptDur is activated only when its own tab becomes the selected one.
        If tabControl.SelectedTab.Equals(tabScriptDur) Then ScriptDur.Activate()
    End Sub

    Private Property IData_DataSet() As System.Data.DataSet Implements _Interface.IData.DataSet
        Get
            IData_DataSet = mobjDataSet
        End Get
        Set(ByVal objDataSet As System.Data.DataSet)
            ' A patients dataset goes to Script alone and leaves mobjDataSet unchanged.
            If TypeOf objDataSet Is PatientsDataSet Then
                CType(Script, IData).DataSet() = objDataSet
            Else
                mobjDataSet = Utility.ReadExecute(False, HeroClass.GroupType.Rx, objDataSet, HeroClass.GroupType.Rx, IIf(mblnOnRefresh, HeroClass.OperationType.Refresh, HeroClass.OperationType.Show), "", "")
                ' ScriptDur receives the dataset as passed in, not the read result stored in
                ' mobjDataSet.
                CType(Script, IData).DataSet() = Nothing
                CType(ScriptDur, IData).DataSet() = objDataSet
                DisplayLabel()
            End If
        End Set
    End Property
    Private Sub IData_Clear() Implements _Interface.IData.Clear
        CType(ScriptDur, IData).Clear()
    End Sub
    ''' <summary>
    ''' Loading is left to the Script control in IRecord_Compare, so this form does nothing here.
    ''' </summary>
    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements _Interface.IData.LoadDataSet
    End Sub

    Private ReadOnly Property IPatient_PatientsDataSet() As PatientsDataSet Implements _Interface.IPatient.PatientsDataSet
        Get
            IPatient_PatientsDataSet = CType(Script, IPatient).PatientsDataSet
        End Get
    End Property

    Private Function IRecord_Compare() As Boolean Implements _Interface.IRecord.Compare
        ' Editing a copy keeps mobjDataSet unchanged until a save succeeds.
        mobjLoadDataSet = CType(mobjDataSet.Copy(), RxDataSet)
        CType(Script, IData).LoadDataSet(mobjLoadDataSet)
        IRecord_Compare = New DataProcess().Compare(mobjLoadDataSet)
    End Function
    Private Function IRecord_Delete() As Boolean Implements _Interface.IRecord.Delete
        IRecord_Delete = Utility.DeleteExecute(mobjLoadDataSet, Me)
    End Function
    Private Function IRecord_Description() As String Implements _Interface.IRecord.Description
        Dim objName As PatientsDataSet.Name
        ' Both conditions are evaluated. With several name rows the last one wins, giving last
        ' name, a comma and the first initial; with no rows or no patient the label falls back to
        ' "Rx, New".
        If mobjDataSet.RxNos.Count <> 0 And Not Script.PatientDataSet Is Nothing Then
            For Each objName In Script.PatientDataSet.Names
                IRecord_Description = objName.LastName & ", " & Mid(objName.FirstName, 1, 1)
            Next
        End If
        If Len(IRecord_Description) = 0 Then IRecord_Description = "Rx, New"
    End Function
  
    Private Function IRecord_FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements _Interface.IRecord.FetchData
        ' Setting ModifyRead on a copy leaves mobjDataSet alone. The first two branches need at
        ' least one Rxs row.
        Dim objDataSet As RxDataSet = mobjDataSet.Copy()
        ' Override text from the report row is sent with Show and the form caption; an AllData row
        ' sends the form name with Refresh; otherwise a plain Refresh read runs.
        If Not objDataRow Is Nothing AndAlso Len(CType(objDataRow, ReportsDataSet.Report).Override) <> 0 Then
            IRecord_FetchData = New RxDataSet()
            objDataSet.Rxs(0).ModifyRead = CType(objDataRow, ReportsDataSet.Report).Override
            IRecord_FetchData = Utility.ReadExecute(objDataRow IsNot Nothing, HeroClass.GroupType.Rx, objDataSet, HeroClass.GroupType.Rx, CType(HeroClass.OperationType.Show, Integer), Me.Text, "")
        ElseIf Not objDataRow Is Nothing AndAlso CType(objDataRow, ReportsDataSet.Report).AllData Then
            objDataSet.Rxs(0).ModifyRead = Me.Name
            IRecord_FetchData = Utility.ReadExecute(objDataRow IsNot Nothing, HeroClass.GroupType.Rx, objDataSet, HeroClass.GroupType.Rx, CType(HeroClass.OperationType.Refresh, Integer), "", "")
        Else
            IRecord_FetchData = Utility.ReadExecute(objDataRow IsNot Nothing, HeroClass.GroupType.Rx, objDataSet, HeroClass.GroupType.Rx, CType(HeroClass.OperationType.Refresh, Integer), "", "")
        End If
    End Function
    Private Function IRecord_OkCOpy() As Boolean Implements _Interface.IRecord.OkCOpy
        IRecord_OkCOpy = True
    End Function
    Private Function IRecord_OkDelete() As Boolean Implements _Interface.IRecord.OkDelete
        IRecord_OkDelete = Utility.OkDeleteExecute(mobjDataSet)
    End Function
    Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements _Interface.IRecord.Print
        ' The count is used as a Boolean, so zero rows means an unsaved record and nothing is
        ' printed; either way the function returns True.
        If mobjDataSet.Rxs.Count Then
            Utility.PrintExecute(intPrintType, Me.Name, Me, #1/1/1900#, #1/1/1900#, "", "", Nothing)
        Else
            MsgBox("New record.  Please save it before running a report.", MsgBoxStyle.Exclamation, Me.Text)
        End If
        IRecord_Print = True
    End Function
    Private Function IRecord_Save() As Boolean Implements _Interface.IRecord.Save
        Dim blnAgain As Boolean
        Dim objDataSet As System.Data.DataSet
        Dim objRx As RxDataSet.Rx
        Dim objUser As RxDataSet.User
        Dim objDomain As RxDataSet.Domain
        Dim intError As Integer
        Dim strDur As String

        ' Stamps the current user, and the domain when one is set, as child rows of the first Rx
        ' row so the write carries them.
        If mobjLoadDataSet.Rxs.Count <> 0 Then
            objRx = mobjLoadDataSet.Rxs(0)
            objUser = mobjLoadDataSet.Users.NewUser()
            objUser.SetParentRow(objRx)
            mobjLoadDataSet.Users.AddUser(objUser)
            objUser.Code = Proxy.User
            objUser.CodeTable = "USER"

            If Len(Proxy.Domain) <> 0 Then
                objDomain = mobjLoadDataSet.Domains.NewDomain()
                objDomain.SetParentRow(objRx)
                mobjLoadDataSet.Domains.AddDomain(objDomain)
                objDomain.Code = Proxy.Domain
                objDomain.CodeTable = "DOMAIN"
            End If
        End If
        objDataSet = mobjDataSet
        intError = HeroClass.ErrorType.NoError
        strDur = Nothing
        ' On each attempt every Rx row gets the current strDur, which is Nothing the first time.
        ' If the write fails with a negative error code, the Dur dialog shows strDur as left by
        ' WriteExecute, and OK retries. Any other outcome ends the loop and returns the default
        ' False.
        Do
            blnAgain = False
            For Each objRx In mobjLoadDataSet.Rxs
                objRx.Dur = strDur
            Next
            ' ScriptDur is cleared before each write attempt.
            CType(Me, IData).Clear()
            If Utility.WriteExecute(HeroClass.GroupType.Rx, mobjLoadDataSet, Me, Nothing, objDataSet, mblnOverRide, Nothing, 0, False, intError, strDur, False) Then
                ' Listeners receive objDataSet together with the previous mobjDataSet before the
                ' field is replaced.
                HeroApplication.Notify(HeroClass.NotifyType.IData, objDataSet, mobjDataSet)
                HeroApplication.Notify(HeroClass.NotifyType.IPatient, objDataSet, mobjDataSet)
                mobjDataSet = objDataSet
                DisplayLabel()
                Return True
            ElseIf intError < HeroClass.ErrorType.NoError Then
                Dim objDialog As New Dur
                objDialog.Data = strDur
                blnAgain = objDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK
                objDialog.Dispose()
            End If
        Loop While blnAgain
    End Function
    Private Sub IRecord_Copy() Implements _Interface.IRecord.Copy
        ' Starting from an empty dataset with constraints off makes the record new, so the label
        ' falls back to "Rx, New".
        mobjDataSet = New RxDataSet()
        mobjDataSet.EnforceConstraints = False
        DisplayLabel()
    End Sub
    Private Sub IRecord_Refresh() Implements _Interface.IRecord.Refresh
        mblnOnRefresh = True
        ' The flag brackets RefreshExecute so that any DataSet set it triggers uses a Refresh
        ' read.
        Utility.RefreshExecute(IData_DataSet, Me)
        mblnOnRefresh = False
    End Sub
    Private Sub IRecord_Undo() Implements _Interface.IRecord.Undo
        ' Only Script is cleared; mobjDataSet keeps the last read or saved record, which the label
        ' then shows again.
        CType(Script, IData).DataSet() = Nothing
        DisplayLabel()

    End Sub
    Private Sub DisplayLabel()
        ' The label text comes from IRecord_Description, so it tracks whichever mobjDataSet is
        ' current.
        lblMain.Text = IRecord_Description()
        HeroApplication.RefreshTree(Me)
    End Sub
End Class
