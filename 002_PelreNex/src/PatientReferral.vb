' Lists a patient's referrals in a read-only grid, using data fetched once through the parent form
' and cached in mobjDataSet. Activate fills the cache and sizes the grid with RowCount. DataLoad
' then writes one grid row per referral that passes the default DisplayRow filter. OpenSource
' repeats the same filtered walk to map the selected grid row back to its referral, which it opens
' in a Referral form. Clear, the DataSet setter and the grid's ReLoad event drop the cache so that
' the next fetch reads fresh data.
Option Strict On
Option Explicit On

Imports HeroClass
Imports HeroControl

Partial Public Class PatientReferral
  Inherits CdsBase
  Implements HeroClass._Interface.IData

  Public Sub New()
    InitializeComponent()
  End Sub

#Region " CdsBase "

  ''' <summary>
  ''' Nothing means nothing is loaded, and Activate, OpenSource and the DataSet setter all test for
  ''' that before acting.
  ''' </summary>
  Private mobjDataSet As CdsDataSet

#End Region

#Region " IData "

  ''' <summary>
  ''' Fetches only while the cache is empty, so a repeat call leaves the grid alone. The parent form
  ''' must implement IRecord and must return a CdsDataSet, or the DirectCast calls throw. The wait
  ''' cursor is shown only for Operation.Load, not for a refresh.
  ''' </summary>
  Public Sub Activate(Optional ByVal intOperation As Integer = Operation.Load)

    If mobjDataSet Is Nothing Then

      If intOperation = Operation.Load Then
        HeroApplication.WaitCursor(True)
      End If

      mobjDataSet = DirectCast(DirectCast(Me.ParentForm, HeroClass._Interface.IRecord).FetchData(Nothing, FormPatientIndex.ReferralView, intOperation, #12/30/1899#, #12/30/1899#, ""), CdsDataSet)

      If intOperation = Operation.Load Then
        HeroApplication.WaitCursor(False)
      End If

      ' Sizes the grid to the number of referrals that pass the display filter, which is exactly
      ' the number of rows DataLoad writes.
      ctlGrid.LoadData(Me.RowCount)

    End If

  End Sub

  ''' <summary>
  ''' Setting any value, Nothing included, discards the cache and refetches with Operation.Refresh.
  ''' The assigned value is never read, and nothing happens while no data is loaded.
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

  Public Overrides Sub NewSource()

    Dim objData As New Referral
    HeroApplication.LoadForm(objData, Nothing)

    DirectCast(objData, HeroClass._Interface.IData).DataSet = Me.PatientsDataSet

  End Sub

  ''' <summary>
  ''' RowCount walks mobjDataSet, so it is only reached because AndAlso stops on Nothing first. A
  ''' selected row at or past the count, such as row 3 when there are 3 rows, gets the message
  ''' instead.
  ''' </summary>
  Public Overrides Sub OpenSource()

    If Not mobjDataSet Is Nothing AndAlso ctlGrid.Row(False) < RowCount Then

      ' A one-referral data set with a single child number row. Constraints are off so that these
      ' otherwise empty rows can be added.
      Dim dstData As New ReferralDataSet
      dstData.EnforceConstraints = False

      Dim dtrReferral As ReferralDataSet.Referral = dstData.Referrals.NewReferral
      dstData.Referrals.AddReferral(dtrReferral)

      Dim dtrReferralNo As ReferralDataSet.ReferralNo = dstData.ReferralNos.NewReferralNo
      dtrReferralNo.SetParentRow(dtrReferral)
      dstData.ReferralNos.AddReferralNo(dtrReferralNo)

      Dim datRelation As DataRelation = mobjDataSet.Referrals.ChildRelations(0)
      Dim intRow As Integer

      For Each dtrReferral2 As CdsDataSet.Referral In mobjDataSet.Referrals

        ' intRow counts only filtered referrals, the same way DataLoad numbers grid rows, so the
        ' Nth shown referral is grid row N.
        If Me(dtrReferral2) Then

          If intRow = ctlGrid.Row(False) Then

            Dim dtrReferralNo2 As CdsDataSet.ReferralNo
            ' With several number rows, the Identifier of the last one is the one kept.
            For Each dtrChildRow As DataRow In dtrReferral2.GetChildRows(datRelation)
              dtrReferralNo2 = DirectCast(dtrChildRow, CdsDataSet.ReferralNo)
              dtrReferralNo.Identifier = dtrReferralNo2.Identifier
            Next

            HeroApplication.LoadForm(New Referral, dstData)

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
  ''' Default property, so Me(row) calls it. With the flag True, a row shows when DisplayAllItem is
  ''' on or when the referral is active. Passing False tests Active alone. For example, with
  ''' DisplayAllItem on, an inactive referral gives Me(row) True and Me(row, False) False.
  ''' </summary>
  Default Friend ReadOnly Property DisplayRow(ByVal objDataRow As System.Data.DataRow, Optional ByVal blnDisplayAllItem As Boolean = True) As Boolean
    Get
      Return (Me.DisplayAllItem And blnDisplayAllItem) OrElse DirectCast(objDataRow, CdsDataSet.Referral).Active
    End Get
  End Property

  ''' <summary>
  ''' Restarts from zero on each read and needs a loaded cache.
  ''' </summary>
  Private ReadOnly Property RowCount() As Integer
    Get

      For Each dtrReferral As CdsDataSet.Referral In mobjDataSet.Referrals
        If Me(dtrReferral) Then RowCount += 1
      Next

      Return RowCount

    End Get
  End Property

#End Region

#Region " Control Procedures "

#Region " Form "

  Private Sub PatientReferral_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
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
  ''' Values are column positions and must follow the order in BuildLayout. Role is the Provider
  ''' column and Description is the Re column.
  ''' </summary>
  Private Enum ColumnIndex
    ReferralDate
    Role
    Referred
    Status
    Description
    Notes
    EditDate
    EditTime
    User
    Domain
  End Enum

  Private Sub ctlGrid_BuildLayout() Handles ctlGrid.BuildLayout

    ctlGrid.Column(New GridColumn(GridDataType.DateType, "Date", Nothing, 0, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New GridColumn(GridDataType.String, "Provider", Nothing, 140, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New GridColumn(GridDataType.String, "Referred", Nothing, 140, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New GridColumn(GridDataType.String, "Status", Nothing, 56, 0, False, False, False, False, False, Nothing))
    ctlGrid.Column(New GridColumn(GridDataType.String, "Re", Nothing, 100, 0, False, False, False, False, False, Nothing))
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
  ''' Relations are read by position, so the schema order matters: on referrals, 1 leads to roles, 2
  ''' to status, 3 to user and 4 to domain; on roles, 0 leads to type and 1 to name.
  ''' </summary>
  Private Sub ctlGrid_DataLoad() Handles ctlGrid.DataLoad

    Dim intRow As Integer
    Dim strRole As String

    Dim datReferralX As DataRelation = mobjDataSet.Referrals.ChildRelations(1)
    Dim datStatus As DataRelation = mobjDataSet.Referrals.ChildRelations(2)
    Dim datUser As DataRelation = mobjDataSet.Referrals.ChildRelations(3)
    Dim datDomain As DataRelation = mobjDataSet.Referrals.ChildRelations(4)

    Dim datName As DataRelation = mobjDataSet.ReferralRoles.ChildRelations(1)
    Dim datType As DataRelation = mobjDataSet.ReferralRoles.ChildRelations(0)

    For Each dtrReferral As CdsDataSet.Referral In mobjDataSet.Referrals

      If Me(dtrReferral) Then

        ' Inactive referrals reach this point only when DisplayAllItem is on, and they take the
        ' inactive colour.
        If Me(dtrReferral, False) Then
          ctlGrid.Color("Internal$REFERRAL-ACT", HeroApplication.Color("REFERRAL-ACT", Me.DisplayAllItem))
        Else
          ctlGrid.Color("Internal$REFERRAL-INACT", HeroApplication.Color("REFERRAL-INACT", Me.DisplayAllItem))
        End If

        ctlGrid(intRow, ColumnIndex.ReferralDate, False) = dtrReferral.ReferralDate
        ctlGrid(intRow, ColumnIndex.Description, False) = dtrReferral.Description
        ctlGrid(intRow, ColumnIndex.Notes, False) = dtrReferral.Notes

        Dim dtrStatus As CdsDataSet.ReferralStatus
        ' Each child row overwrites the cell, so when there are several children the last one
        ' stays.
        For Each dtrChildRow As DataRow In dtrReferral.GetChildRows(datStatus)
          dtrStatus = DirectCast(dtrChildRow, CdsDataSet.ReferralStatus)
          ctlGrid(intRow, ColumnIndex.Status, False) = dtrStatus.Code
        Next

        Dim dtrName As CdsDataSet.ReferralRoleName
        Dim dtrType As CdsDataSet.ReferralRoleType
        ' Each role becomes the last name, a comma and space, and the first letter of the first
        ' name. A type code of REF fills Referred, and any other code fills Provider.
        For Each dtrReferralX As CdsDataSet.ReferralRole In dtrReferral.GetChildRows(datReferralX)

          ' Reset for each role, so a role with no name row writes Nothing rather than the
          ' previous role's name.
          strRole = Nothing

          For Each dtrChildRow As DataRow In dtrReferralX.GetChildRows(datName)
            dtrName = DirectCast(dtrChildRow, CdsDataSet.ReferralRoleName)
            strRole = dtrName.LastName & ", " & Mid(dtrName.FirstName, 1, 1)
          Next

          For Each dtrChildRow As DataRow In dtrReferralX.GetChildRows(datType)

            dtrType = DirectCast(dtrChildRow, CdsDataSet.ReferralRoleType)
            If dtrType.Code = "REF" Then
              ctlGrid(intRow, ColumnIndex.Referred, False) = strRole
            Else
              ctlGrid(intRow, ColumnIndex.Role, False) = strRole
            End If

          Next

        Next

        ' Both columns get the same EditDate value, and their Date and Time column types decide
        ' what each shows.
        ctlGrid(intRow, ColumnIndex.EditDate, False) = dtrReferral.EditDate
        ctlGrid(intRow, ColumnIndex.EditTime, False) = dtrReferral.EditDate

        Dim dtrUser As CdsDataSet.ReferralUser
        For Each dtrChildRow As DataRow In dtrReferral.GetChildRows(datUser)
          dtrUser = DirectCast(dtrChildRow, CdsDataSet.ReferralUser)
          ctlGrid(intRow, ColumnIndex.User, False) = dtrUser.Code
        Next

        Dim dtrDomain As CdsDataSet.ReferralDomain
        For Each dtrChildRow As DataRow In dtrReferral.GetChildRows(datDomain)
          dtrDomain = DirectCast(dtrChildRow, CdsDataSet.ReferralDomain)
          ctlGrid(intRow, ColumnIndex.Domain, False) = dtrDomain.Code
        Next

        ctlGrid.RePaintRow(intRow)
        intRow += 1

      End If

    Next

    ctlGrid_RowChange(0)

  End Sub

#End Region

#Region " Grid Key "

  ''' <summary>
  ''' Appended to Me.Name to form the grid key; for example, a Name of PatientReferral gives
  ''' PatientReferral1003.
  ''' </summary>
  Private Const GridVersion As Integer = 1003

  Private Sub ctlGrid_RegistryKey(ByRef strRegistryKey As String) Handles ctlGrid.RegistryKey
    strRegistryKey = Me.Name & GridVersion
  End Sub

#End Region

#Region " Grid Row "

  Private Sub ctlGrid_RowChange(ByVal intRow As Integer) Handles ctlGrid.RowChange
    tpeNotes.Data = CStr(ctlGrid(intRow, ColumnIndex.Notes, False))
  End Sub

#End Region

#Region " Grid Event "

  Private Sub ctlGrid_Open(ByVal intRow As Integer, ByVal intCol As Integer) Handles ctlGrid.Open
    Me.OpenSource()
  End Sub

  ''' <summary>
  ''' Assigning the property runs its setter, which clears the cache and refetches.
  ''' </summary>
  Private Sub ctlGrid_ReLoad() Handles ctlGrid.ReLoad
    IData_DataSet = Nothing
  End Sub

#End Region

#End Region

#End Region

End Class
