' Lists a patient's requisitions in a read-only grid, using data fetched once through the parent
' form and kept in mobjDataSet. Activate fills that cache and sizes the grid with RowCount.
' DataLoad writes one row per requisition that passes the default DisplayRow filter. OpenSource
' counts with the same filter to find the selected requisition and opens it in a Requisition form.
' Clear, the DataSet setter and the grid's ReLoad event drop the cache so that the next fetch
' reads fresh data.
Option Strict On
Option Explicit On

Imports HeroClass
Imports HeroControl

Partial Public Class PatientRequisition
  Inherits CdsBase
  Implements HeroClass._Interface.IData

  Public Sub New()
    InitializeComponent()
  End Sub

#Region " CdsBase "

  ''' <summary>
  ''' Nothing marks the unloaded state that Activate, OpenSource and the DataSet setter check.
  ''' </summary>
  Private mobjDataSet As CdsDataSet

#End Region

#Region " IData "

  ''' <summary>
  ''' Does nothing while data is cached. The parent form must implement IRecord, and its result must
  ''' cast to CdsDataSet. Only Operation.Load shows the wait cursor.
  ''' </summary>
  Public Sub Activate(Optional ByVal intOperation As Integer = Operation.Load)

    If mobjDataSet Is Nothing Then

      If intOperation = Operation.Load Then
        HeroApplication.WaitCursor(True)
      End If

      mobjDataSet = DirectCast(DirectCast(Me.ParentForm, HeroClass._Interface.IRecord).FetchData(Nothing, FormPatientIndex.RequisitionView, intOperation, #12/30/1899#, #12/30/1899#, ""), CdsDataSet)

      If intOperation = Operation.Load Then
        HeroApplication.WaitCursor(False)
      End If

      ctlGrid.LoadData(Me.RowCount)

    End If

  End Sub

  ''' <summary>
  ''' Reading returns Nothing. Writing any value, which is ignored, discards a loaded cache and
  ''' refetches with Operation.Refresh.
  ''' </summary>
  Private Property IData_DataSet() As System.Data.DataSet Implements _Interface.IData.DataSet
    Get
    End Get
    Set(ByVal Value As System.Data.DataSet)
      If Not mobjDataSet Is Nothing Then
        mobjDataSet = Nothing
        Activate(Operation.Refresh)
      End If
    End Set
  End Property

  ''' <summary>
  ''' After this, the next Activate fetches again, because the cache is empty.
  ''' </summary>
  Private Sub IData_Clear() Implements _Interface.IData.Clear
    mobjDataSet = Nothing
    tpeNotes.Data = Nothing
    ctlGrid.LoadData(0)
  End Sub

  Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements _Interface.IData.LoadDataSet
  End Sub

#End Region

#Region " Overrides "

  Public Overrides ReadOnly Property HasNewCode() As Boolean
    Get
      Return False
    End Get
  End Property

  Public Overrides ReadOnly Property HasOpenCode() As Boolean
    Get
      Return False
    End Get
  End Property

  ''' <summary>
  ''' The new Requisition form is loaded first and only afterwards given the patient data through
  ''' its IData.DataSet setter.
  ''' </summary>
  Public Overrides Sub NewSource()

    Dim objData As New Requisition
    HeroApplication.LoadForm(objData, Nothing)

    DirectCast(objData, HeroClass._Interface.IData).DataSet = Me.PatientsDataSet

  End Sub

  ''' <summary>
  ''' The Nothing test must come first, because RowCount reads mobjDataSet. A selected row index
  ''' equal to or above RowCount shows the message.
  ''' </summary>
  Public Overrides Sub OpenSource()

    If Not mobjDataSet Is Nothing AndAlso ctlGrid.Row(False) < RowCount Then

      ' Holds one blank requisition and its number row for the form to open. Constraints are
      ' disabled so that the blank rows can be added.
      Dim dstData As New RequisitionDataSet
      dstData.EnforceConstraints = False

      Dim dtrRequisition As RequisitionDataSet.Requisition = dstData.Requisitions.NewRequisition
      dstData.Requisitions.AddRequisition(dtrRequisition)

      Dim dtrRequisitionNo As RequisitionDataSet.RequisitionNo = dstData.RequisitionNos.NewRequisitionNo
      dtrRequisitionNo.SetParentRow(dtrRequisition)
      dstData.RequisitionNos.AddRequisitionNo(dtrRequisitionNo)

      Dim intRow As Integer

      For Each dtrRequisition2 As CdsDataSet.Requisition In mobjDataSet.Requisitions

        ' Counts only requisitions that pass the filter, matching DataLoad's row numbering, so
        ' grid row N maps to the Nth shown requisition.
        If Me(dtrRequisition2) Then

          If intRow = ctlGrid.Row(False) Then

            Dim datRelation As DataRelation = mobjDataSet.Requisitions.ChildRelations(0)
            Dim dtrRequisitionNo2 As CdsDataSet.RequisitionNo
            ' Relation 0 leads to number rows, and the last child's Identifier is the one copied.
            For Each dtrChildRow As DataRow In dtrRequisition2.GetChildRows(datRelation)
              dtrRequisitionNo2 = DirectCast(dtrChildRow, CdsDataSet.RequisitionNo)
              dtrRequisitionNo.Identifier = dtrRequisitionNo2.Identifier
            Next

            HeroApplication.LoadForm(New Requisition, dstData)

            Exit For

          End If

          intRow += 1

        End If

      Next

    Else

      MsgBox("No items exist to open.", MsgBoxStyle.Exclamation, Me.Name)

    End If

  End Sub

#End Region

#Region " Helper "

  ''' <summary>
  ''' Default property used as Me(row). The flag False limits the test to Active. For example, with
  ''' DisplayAllItem on, an inactive requisition is shown but Me(row, False) is False.
  ''' </summary>
  Default Friend ReadOnly Property DisplayRow(ByVal objDataRow As System.Data.DataRow, Optional ByVal blnDisplayAllItem As Boolean = True) As Boolean
    Get
      Return (Me.DisplayAllItem And blnDisplayAllItem) OrElse DirectCast(objDataRow, CdsDataSet.Requisition).Active
    End Get
  End Property

  ''' <summary>
  ''' Counts the rows DataLoad will write. The count starts at zero on every read.
  ''' </summary>
  Private ReadOnly Property RowCount() As Integer
    Get

      For Each dtrRequisition As CdsDataSet.Requisition In mobjDataSet.Requisitions
        If Me(dtrRequisition) Then RowCount += 1
      Next

      Return RowCount

    End Get
  End Property

#End Region

#Region " Control Procedures "

#Region " Form "

  ''' <summary>
  ''' Hides the save, look-up and delete buttons with their separators, leaving only viewing and
  ''' opening records.
  ''' </summary>
  Private Sub PatientRequisition_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Me.btnSave.Visible = False
    Me.btnSaveAndClose.Visible = False
    Me.btnSeparator1.Visible = False
    Me.btnLookUp.Visible = False
    Me.btnSeparator2.Visible = False
    Me.btnDeleteItem.Visible = False
    Me.btnSeparator3.Visible = False
    Me.IsReadOnly = True
  End Sub

#End Region

#Region " Grid "

#Region " Grid Format "

  ''' <summary>
  ''' Positions must match the column order in BuildLayout; Role is the Provider column.
  ''' </summary>
  Private Enum ColumnIndex
    RequisitionDate
    Status
    Role
    Notes
    EditDate
    EditTime
    User
    Domain
  End Enum

  Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout

    ctlGrid.Column(New GridColumn(GridDataType.DateType, "Date", Nothing, 0, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New GridColumn(GridDataType.String, "Status", Nothing, 55, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New GridColumn(GridDataType.String, "Provider", Nothing, 80, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New GridColumn(GridDataType.String, "Notes", Nothing, 50, 0, False, True, True, False, False, Nothing))
    ctlGrid.Column(New GridColumn(GridDataType.DateType, "Edit Date", Nothing, 0, 0, False, True, False, False, False, Nothing))
    ctlGrid.Column(New GridColumn(GridDataType.Time, "Edit Time", Nothing, 0, 0, False, True, False, False, False, Nothing))
    ctlGrid.Column(New GridColumn(GridDataType.String, "User", Nothing, 60, 0, False, True, False, False, False, Nothing))
    ctlGrid.Column(New GridColumn(GridDataType.String, "Domain", Nothing, 60, 0, False, True, False, False, False, Nothing))

  End Sub

#End Region

#Region " Grid Data "

  Private Sub ctlGrid_Caption(ByRef strCaption As String) Handles ctlGrid.Caption
    strCaption = Me.Name
  End Sub

  ''' <summary>
  ''' Relations are taken by index from the schema: 1 name, 2 status, 3 user and 4 domain.
  ''' </summary>
  Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad

    Dim intRow As Integer
    Dim strColor As String

    Dim datName As DataRelation = mobjDataSet.Requisitions.ChildRelations(1)
    Dim datStatus As DataRelation = mobjDataSet.Requisitions.ChildRelations(2)
    Dim datUser As DataRelation = mobjDataSet.Requisitions.ChildRelations(3)
    Dim datDomain As DataRelation = mobjDataSet.Requisitions.ChildRelations(4)

    For Each dtrRequisition As CdsDataSet.Requisition In mobjDataSet.Requisitions

      If Me(dtrRequisition) Then

        ' Inactive requisitions reach here only when DisplayAllItem is on, and they get the
        ' REQ-INACT colour.
        strColor = CStr(IIf(Me(dtrRequisition, False), "REQ-ACT", "REQ-INACT"))

        ctlGrid.Color("Internal$" & strColor, HeroApplication.Color(strColor, True))

        ctlGrid(intRow, ColumnIndex.RequisitionDate, False) = dtrRequisition.RequisitionDate
        ctlGrid(intRow, ColumnIndex.Notes, False) = dtrRequisition.Notes

        Dim dtrStatus As CdsDataSet.RequisitionStatus
        For Each dtrChildRow As DataRow In dtrRequisition.GetChildRows(datStatus)
          dtrStatus = DirectCast(dtrChildRow, CdsDataSet.RequisitionStatus)
          ctlGrid(intRow, ColumnIndex.Status, False) = dtrStatus.Code
        Next

        Dim dtrName As CdsDataSet.RequisitionRoleName
        ' The full first name is used. With several name rows, the last one fills the cell, as in
        ' the other child loops.
        For Each dtrChildRow As DataRow In dtrRequisition.GetChildRows(datName)
          dtrName = DirectCast(dtrChildRow, CdsDataSet.RequisitionRoleName)
          ctlGrid(intRow, ColumnIndex.Role, False) = dtrName.LastName & ", " & dtrName.FirstName
        Next

        ' One EditDate value feeds both columns, and the Date and Time column types shape what
        ' each displays.
        ctlGrid(intRow, ColumnIndex.EditDate, False) = dtrRequisition.EditDate
        ctlGrid(intRow, ColumnIndex.EditTime, False) = dtrRequisition.EditDate

        Dim dtrUser As CdsDataSet.RequisitionUser
        For Each dtrChildRow As DataRow In dtrRequisition.GetChildRows(datUser)
          dtrUser = DirectCast(dtrChildRow, CdsDataSet.RequisitionUser)
          ctlGrid(intRow, ColumnIndex.User, False) = dtrUser.Code
        Next

        Dim dtrDomain As CdsDataSet.RequisitionDomain
        For Each dtrChildRow As DataRow In dtrRequisition.GetChildRows(datDomain)
          dtrDomain = DirectCast(dtrChildRow, CdsDataSet.RequisitionDomain)
          ctlGrid(intRow, ColumnIndex.Domain, False) = dtrDomain.Code
        Next

        intRow += 1

      End If

    Next

    ' Fills the notes pane from the first row once loading ends.
    ctlGrid_RowChange(0)

  End Sub

#End Region

#Region " Grid Key "

  ''' <summary>
  ''' Combined with Me.Name in ctlGrid_RegistryKey, so a different value yields a different key.
  ''' </summary>
  Private Const GridVersion As Integer = 1003

  Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
    strRegistryKey = Me.Name & GridVersion
  End Sub

#End Region

#Region " Grid Row "

  Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange
    ' CStr converts the selected row's notes cell to text for the notes pane.
    tpeNotes.Data = CStr(ctlGrid(intRow, ColumnIndex.Notes, False))
  End Sub

#End Region

#Region " Grid Event "

  Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
    Me.OpenSource()
  End Sub

  Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
    IData_DataSet = Nothing
  End Sub

#End Region

#End Region

#End Region

End Class
