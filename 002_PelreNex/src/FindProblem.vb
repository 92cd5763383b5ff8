' A lookup dialog for problem codes: Find sends the trimmed Code and Description entries, each
' with a trailing "%", to Utility.ReadExecute as a one-row ProblemDataSet and keeps the returned
' rows in mobjDataSet. The grid shows only the rows that pass Filter against the current text
' boxes, so typing after a search narrows the list without another query. DataLoad writes the
' filtered rows into consecutive grid rows, so a grid row index lines up with the filtered row
' order counted by RowCount. The ILookUp properties read the selected grid row and return Nothing
' until a search has filled mobjDataSet.
Imports HeroClass

Public Class FindProblem
    Implements HeroClass._Interface.ILookUp

    ''' <summary>
    ''' Result of the last search; Nothing means no search has run or Clear discarded it, and
    ''' RowCount and the ILookUp getters check this before reading.
    ''' </summary>
    Private mobjDataSet As ProblemDataSet

    ''' <summary>
    ''' Values 0, 1 and 2 follow the order the columns are added in ctlGrid_BuildLayout and serve
    ''' both as grid column indexes and, through ToString, as column names.
    ''' </summary>
    Private Enum ColumnIndex
        Code
        Description
        [Class]
    End Enum

    Private ReadOnly Property Filter(ByVal objRow As DataRow) As Boolean
        Get
            Dim drwProblem As ProblemDataSet.Problem = CType(objRow, ProblemDataSet.Problem)
            ' Uses And rather than AndAlso, so both Match calls always run; a row passes only if
            ' both are true.
            Filter = _
                HeroApplication.Match(drwProblem.Code, Me.txtCode.Text) And _
                HeroApplication.Match(drwProblem.Description, Me.txtDescription.Text)
        End Get
    End Property

    Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

    Private ReadOnly Property RowCount() As Integer
        Get
            Dim intCount As Integer
            Dim drwProblems As ProblemDataSet.Problem
            ' Exit Property in a Get returns the Integer default, so the count is 0 when there is
            ' no data.
            If mobjDataSet Is Nothing Then Exit Property
            For Each drwProblems In mobjDataSet.Problems
                If Me.Filter(drwProblems) Then
                    intCount += 1
                End If
            Next
            Return intCount
        End Get
    End Property

#Region "  Event  "

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        ' Clearing the text raises TextChanged while the old data is still held, so the grid
        ' briefly reloads before the data is dropped below.
        Me.txtCode.Text = Nothing
        Me.txtDescription.Text = Nothing
        mobjDataSet = Nothing
        Me.ctlGrid.LoadData(0)
        Me.txtCode.Focus()
    End Sub

    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click
        Dim dsFind As ProblemDataSet
        Dim drwFind As ProblemDataSet.Problem
        mobjDataSet = Nothing
        ' The old results are dropped and the grid emptied first; DoEvents lets the empty grid
        ' paint before the query runs.
        Me.ctlGrid.LoadData(0)
        Application.DoEvents()
        ' RTrim means entries made only of spaces count as empty, in which case no query runs and
        ' mobjDataSet stays Nothing.
        If Len(RTrim(Me.txtCode.Text)) <> 0 _
            Or Len(RTrim(Me.txtDescription.Text)) <> 0 _
        Then
            HeroApplication.WaitCursor(True)
            Enable(False)
            dsFind = New ProblemDataSet
            ' Constraints are turned off so a row holding only Code and Description can be added
            ' to the criteria set.
            dsFind.EnforceConstraints = False
            'Make a new ProblemDataSet.Problem row and set
            'its default values.
            drwFind = dsFind.Problems.NewProblem
            'Add the row to the ProblemDataSet.Problems collection.
            dsFind.Problems.AddProblem(drwFind)
            'Set field values.
            drwFind.Code = RTrim(Me.txtCode.Text) & "%"
            ' For example, a Code entry of "AB " becomes "AB%" and an empty Description becomes
            ' "%".
            drwFind.Description = RTrim(Me.txtDescription.Text) & "%"
            mobjDataSet = _
                CType(Utility.ReadExecute( _
                    False, _
                    2002, _
                    dsFind, _
                    2002, _
                    19, Me.Text, ""), ProblemDataSet)
            HeroApplication.WaitCursor(False)
            Enable(True)
        End If
        ' Reloads the grid with the filtered count for the new results, or with 0 rows when no
        ' query ran.
        Me.txt_TextChanged(Me, Nothing)
    End Sub

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        Dim objLookUpInfo As New HeroControl.LookUpInfo
        objLookUpInfo.Name = "Problem"
        objLookUpInfo.CodeTable = "PROBLEM"
        HeroApplication.NewCode(objLookUpInfo, Nothing)
        Me.cmdCancel.PerformClick()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' OK with no search yet runs Find on the current entries and then forces the grid to sort
        ' the new rows.
        If mobjDataSet Is Nothing Then
            Me.cmdFind_Click(Me, Nothing)
            Me.ctlGrid.SortForce()
        End If
    End Sub

#End Region

#Region "  Key Down  "

    Private Sub txt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
     Handles txtCode.TextChanged, txtDescription.TextChanged
        Me.ctlGrid.LoadData(Me.RowCount)
    End Sub

#End Region

#Region "  Grid  "

    Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout
        Me.ctlGrid.Column( _
            New HeroControl.GridColumn( _
                HeroControl.GridDataType.String, _
                ColumnIndex.Code.ToString, _
                Nothing, 80, 0, False, False, False, False, False, Nothing _
            ) _
        )
        Me.ctlGrid.Column( _
            New HeroControl.GridColumn( _
                HeroControl.GridDataType.String, _
                ColumnIndex.Description.ToString, _
                Nothing, 160, 0, False, False, False, False, False, Nothing _
            ) _
        )
        ' Width 1 keeps the Class column almost out of view while it still holds the value the
        ' Type property reads.
        Me.ctlGrid.Column( _
            New HeroControl.GridColumn( _
                HeroControl.GridDataType.String, _
                ColumnIndex.Class.ToString, _
                Nothing, 1, 0, False, False, False, False, False, Nothing _
            ) _
        )
    End Sub

    Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad
        Dim intRow As Integer
        Dim drwProblem As ProblemDataSet.Problem
        ' Only rows passing Filter are written, numbered from 0, so the rows written match the
        ' count RowCount gave to LoadData.
        For Each drwProblem In mobjDataSet.Problems
            If Me.Filter(drwProblem) Then
                Me.ctlGrid.Item(intRow, ColumnIndex.Code, False) = drwProblem.Code
                Me.ctlGrid.Item(intRow, ColumnIndex.Description, False) = drwProblem.Description
                Me.ctlGrid.Item(intRow, ColumnIndex.Class, False) = Problem.CodeTableToClass(drwProblem.CodeTable)
                intRow += 1
            End If
        Next
        Me.ctlGrid.Col = ColumnIndex.Code
    End Sub

    ''' <summary>
    ''' Opening a grid row acts the same as pressing OK.
    ''' </summary>
    Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
        Me.cmdOK.PerformClick()
    End Sub

#End Region

    ''' <summary>
    ''' All five buttons change together, so none can be clicked while a query is running.
    ''' </summary>
    Private Sub Enable(ByVal blnEnable As Boolean)
        Me.cmdOK.Enabled = blnEnable
        Me.cmdNew.Enabled = blnEnable
        Me.cmdCancel.Enabled = blnEnable
        Me.cmdClear.Enabled = blnEnable
        Me.cmdFind.Enabled = blnEnable
    End Sub

#Region " ILookUp "

    Private WriteOnly Property FirstKeyStroke() As Boolean Implements HeroClass._Interface.ILookUp.FirstKeyStroke
        Set(ByVal Value As Boolean)
            If Value Then
                ' Seeds the Code box with the character that opened the lookup; setting the text
                ' raises TextChanged, and the caret is moved to the end so further typing appends.
                Me.txtCode.Text = RTrim(HeroApplication.Character)
                Me.txtCode.SelectionStart = Len(Me.txtCode.Text)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The value passed in is ignored.
    ''' </summary>
    Private WriteOnly Property LookUpInfo() As Object Implements HeroClass._Interface.ILookUp.LookUpInfo
        Set(ByVal Value As Object)
        End Set
    End Property

    Private ReadOnly Property Code() As String Implements HeroClass._Interface.ILookUp.Code
        Get
            If mobjDataSet Is Nothing Then Exit Property
            ' The selection is used only when it falls within the filtered rows; any other row
            ' gives Nothing.
            If Me.ctlGrid.Row(False) < Me.RowCount Then
                Return CStr(Me.ctlGrid.Item(Me.ctlGrid.Row(True), ColumnIndex.Code, False))
            End If
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property Description() As String Implements HeroClass._Interface.ILookUp.Description
        Get
            If mobjDataSet Is Nothing Then Exit Property
            If Me.ctlGrid.Row(False) < Me.RowCount Then
                Return CStr(Me.ctlGrid.Item(Me.ctlGrid.Row(True), ColumnIndex.Description, False))
            End If
            Return Nothing
        End Get
    End Property


    Private ReadOnly Property Type() As String Implements HeroClass._Interface.ILookUp.Type
        Get
            If mobjDataSet Is Nothing Then Exit Property
            If Me.ctlGrid.Row(False) < Me.RowCount Then
                ' Returns the Class column, filled from Problem.CodeTableToClass during DataLoad.
                Return CStr(Me.ctlGrid.Item(Me.ctlGrid.Row(True), ColumnIndex.Class, False))
            End If
            Return Nothing
        End Get
    End Property

#End Region

End Class
