' Searches for insurers by last name, lists them in a grid and returns the chosen one as a small
' data set. On load, a timer defers the first search so the form can show before the query runs.
' cmdFind_Click builds a query data set: an insurer row, a child name row holding the pattern, and
' a grandchild name site row holding the site number from the registry. It runs the query through
' Utility.ReadExecute and keeps the reply in mobjDataSet. The DataSet property then copies the
' selected grid row's identifier and last name into a new data set.
Option Strict On
Option Explicit On 

Imports HeroControl
Imports HeroClass


Public Class FindInsurer
    Implements HeroClass._Interface.IData
    ''' <summary>
    ''' Holds the last search reply. It is Nothing before a search finishes or after Clear, and then
    ''' the DataSet property returns Nothing.
    ''' </summary>
    Private mobjDataSet As HeroClass.InsurerDataSet
    ''' <summary>
    ''' Grid column positions. Name is 0, which matches the only column that ctlGrid_BuildLayout
    ''' adds.
    ''' </summary>
    Private Enum ColumnIndex
        Name
    End Enum

    Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            ' The returned key is opened read-only, and the caller disposes it through Using.
            Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

    Private Sub FindInsurer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A non-blank pattern keeps the deferred search from exiting early on empty text.
        txtName.Text = "*"
        ' The search waits for the timer's first tick, so the form paints before the blocking
        ' query.
        objTimer.Start()

    End Sub


    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click

        txtName.Text = Nothing
        mobjDataSet = Nothing
        ' Clearing the reply and loading zero rows leaves the grid empty and makes the DataSet
        ' property return Nothing.
        ctlGrid.LoadData(0)
        txtName.Focus()

    End Sub

    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click

        mobjDataSet = Nothing
        ctlGrid.LoadData(0)
        ' Lets the emptied grid repaint before the query blocks the UI thread.
        System.Windows.Forms.Application.DoEvents()

        ' Only trailing spaces are trimmed, so text made only of spaces ends the search here and
        ' leaves the grid empty.
        If (Len(RTrim(txtName.Text)) = 0) Then
            Exit Sub
        End If

        HeroApplication.WaitCursor(True)
        Enable(False)

        Dim objDataSet As New HeroClass.InsurerDataSet
        ' Constraints are turned off so query rows whose other columns are left unset can be
        ' added.
        objDataSet.EnforceConstraints = False

        Dim objInsurer As HeroClass.InsurerDataSet.Insurer
        objInsurer = objDataSet.Insurers.NewInsurer

        objDataSet.Insurers.AddInsurer(objInsurer)

        Dim objName As HeroClass.InsurerDataSet.Name
        objName = objDataSet.Names.NewName()
        objName.SetParentRow(objInsurer)
        objDataSet.Names.AddName(objName)
        ' A trailing wildcard is appended, so "Smi  " becomes the pattern "Smi*".
        objName.LastName = RTrim(txtName.Text) & "*"

        Dim objNameSite As HeroClass.InsurerDataSet.NameSite
        objNameSite = objDataSet.NameSites.NewNameSite()
        objNameSite.SetParentRow(objName)
        objDataSet.NameSites.AddNameSite(objNameSite)
        Using objKey As Microsoft.Win32.RegistryKey = Me.RegistryKeyLocalMachine
            ' The registry "SiteNo" value is stored in the name site row's _NameSpace.
            objNameSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
        End Using

        mobjDataSet = CType(Utility.ReadExecute(False, 24, objDataSet, _
                                               24, 19, Me.Text, ""), HeroClass.InsurerDataSet)
        ' The grid is sized by the number of returned insurers.
        ctlGrid.LoadData(mobjDataSet.Insurers.Count)

        HeroApplication.WaitCursor(False)
        Enable(True)

    End Sub

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click

        HeroApplication.LoadForm(New Insurer, Nothing)
        cmdCancel.PerformClick()

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' With no reply yet, OK runs the search instead. Otherwise the caller reads the selection
        ' through the DataSet property.
        If (mobjDataSet Is Nothing) Then
            Me.cmdFind_Click(Me, Nothing)
        End If

    End Sub

    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout

        ctlGrid.Column(New GridColumn(GridDataType.String, "Name", Nothing, 110, 0, False, False, False, False, False, Nothing))

    End Sub

    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad

        Dim intIndex As Integer
        Dim objInsurer As HeroClass.InsurerDataSet.Insurer
        ' Relation index 1 is used for Name children, while the DataSet getter uses index 0 for
        ' InsurerID children.
        Dim objNameRelation As DataRelation = mobjDataSet.Insurers.ChildRelations(1)

        For Each objInsurer In mobjDataSet.Insurers
            Dim objName As InsurerDataSet.Name
            ' If an insurer has several names, the last one overwrites the cell. intIndex advances
            ' once per insurer, so grid row n maps to Insurers(n), which the DataSet getter relies
            ' on.
            For Each objName In objInsurer.GetChildRows(objNameRelation)
                ctlGrid.Item(intIndex, ColumnIndex.Name, False) = objName.LastName
            Next
            intIndex += 1
        Next

        ctlGrid.Col = ColumnIndex.Name
        ctlGrid.Focus()

    End Sub

    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open

        ' Opening a grid row acts like pressing OK.
        cmdOK.PerformClick()

    End Sub

    Private Sub objTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objTimer.Tick

        ' The timer is stopped first, so the search runs only once.
        objTimer.Stop()
        cmdFind_Click(Me, Nothing)

    End Sub

    Private Sub Enable(ByVal blnEnable As Boolean)

        cmdOK.Enabled = blnEnable
        cmdNew.Enabled = blnEnable
        cmdCancel.Enabled = blnEnable
        cmdClear.Enabled = blnEnable
        cmdFind.Enabled = blnEnable

    End Sub

    Friend Property DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get
            ' Returns Nothing if no search has run or if the selected row is past the last
            ' insurer, for example row 3 when only 3 insurers came back.
            If (mobjDataSet Is Nothing) OrElse (ctlGrid.Row(False) >= mobjDataSet.Insurers.Count) Then
                Return Nothing
            End If

            Dim objDataSet As New HeroClass.InsurerDataSet
            objDataSet.EnforceConstraints = False

            Dim objInsurer As HeroClass.InsurerDataSet.Insurer
            objInsurer = objDataSet.Insurers.NewInsurer()
            objDataSet.Insurers.AddInsurer(objInsurer)

            Dim objInsurerID As InsurerDataSet.InsurerID
            objInsurerID = objDataSet.InsurerIDs.NewInsurerID()
            objInsurerID.SetParentRow(objInsurer)
            objDataSet.InsurerIDs.AddInsurerID(objInsurerID)

            Dim ndxChildRelation As DataRelation = mobjDataSet.Insurers.ChildRelations(0)

            Dim objOldInsurer As HeroClass.InsurerDataSet.Insurer
            objOldInsurer = mobjDataSet.Insurers(ctlGrid.Row(False))

            Dim objOldInsurerID As InsurerDataSet.InsurerID
            ' If there are several identifiers, the last one wins. If there are none, Identifier
            ' stays unset.
            For Each objOldInsurerID In objOldInsurer.GetChildRows(ndxChildRelation)
                objInsurerID.Identifier = objOldInsurerID.Identifier
            Next

            Dim objName As InsurerDataSet.Name
            objName = objDataSet.Names.NewName()
            objName.SetParentRow(objInsurer)
            objDataSet.Names.AddName(objName)

            ndxChildRelation = mobjDataSet.Insurers.ChildRelations(1)
            Dim objOldName As InsurerDataSet.Name
            ' Likewise, the last name copied is that of the last Name child.
            For Each objOldName In objOldInsurer.GetChildRows(ndxChildRelation)
                objName.LastName = objOldName.LastName
            Next

            Return objDataSet
        End Get

        Set(ByVal value As System.Data.DataSet)

        End Set
    End Property

    Private Sub Clear() Implements _Interface.IData.Clear
        ' Nothing to Clear
    End Sub

    Private Sub LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements _Interface.IData.LoadDataSet
        ' Nothing to Load
    End Sub
End Class
