' Fills invoice datasets with provider role rows and patient problem rows, supplies default values
' for whichever field has focus, and handles the invoice menu commands. LoadDataSetSub makes sure
' the invoice carries a role that matches a provider. When none matches, it adds role, ID, type,
' suffix, name and site rows. LoadDataSetCds rebuilds patient problems from invoice items flagged
' ToCds and leaves problems that no item supports marked deleted. The menu handlers open lookup,
' patient, bill and payment forms, pass them the patient, payor or insurer dataset, and reload the
' parent form through its IData interface.
Imports HeroClass
Imports HeroClass.DataProcess

Imports C1.Win.C1FlexGrid


Partial Public Class Invoice
    Inherits System.Windows.Forms.UserControl
    Implements _Interface.IData, _Interface.IDefault, _Interface.IPatient

#Region "Variables"

#End Region

#Region " Enums "

    ''' <summary>
    ''' Grid column positions used as column indexes throughout. SetDefault builds its default keys
    ''' from these numbers, so renumbering a column changes the key its default is stored under; for
    ''' example, Fee = 1 gives "Col01".
    ''' </summary>
    Private Enum ColumnIndex As Integer
        ItemDate = 0
        Fee = 1
        FeeDescription = 2
        Suffix = 3
        SuffixDescription = 4
        Diagnosis = 5
        DiagnosisDescription = 6
        Quantity = 7
        Percentage = 8
        UnitAmt = 9
        BillAmt = 10
        PstAmt = 11
        GstAmt = 12
        AdjustAmt = 13
        PaidAmt = 14
        Reconcile = 15
        ToCds = 16
        Process = 17
        ProcessDescription = 18
    End Enum

    ''' <summary>
    ''' Delegate shaped like an asynchronous completion callback that receives the IAsyncResult.
    ''' </summary>
    Private Delegate Sub ProxyInvoke(ByVal objAsyncResult As System.IAsyncResult)

    ''' <summary>
    ''' Toolbar button positions, with separators counted as buttons, so inserting or removing any
    ''' button shifts every later value.
    ''' </summary>
    Private Enum ToolBarIndex As Integer
        NewBill = 0
        OpenBill = 1
        Separator0 = 2
        Save = 3
        SaveAndClose = 4
        Separator1 = 5
        Patient = 6
        LookUp = 7
        Separator2 = 8
        DeleteItem = 9
        CopyItem = 10
        Separator3 = 11
        Notes = 12
        Separator4 = 13
        ManualReview = 14
        Hold = 15
        ReReplicate = 16
        Separator6 = 17
        ListBill = 18
        SuperCode = 19
    End Enum

#End Region

#Region " Methods "

    ''' <summary>
    ''' Ensures the invoice dataset has a role for the provider in objProviderDataSet. A role whose
    ''' ID and type both match is un-deleted; otherwise a new role with ID, type, suffix, name and
    ''' site rows is added under the first invoice. When the provider dataset is Nothing, no role is
    ''' added.
    ''' </summary>
    Private Sub LoadDataSetSub(ByVal objProviderDataSet As ProviderDataSet, ByVal objLoadDataSet As InvoiceDataSet)
        Dim blnFound As Boolean
        Dim strIdentifier, strSubIdentifier, strCode As String
        Dim objRole As InvoiceDataSet.Role
        Dim objRoleID As InvoiceDataSet.RoleID
        Dim objRoleType As InvoiceDataSet.RoleType
        Dim objRoleName As InvoiceDataSet.RoleName
        Dim objRoleSuffix As InvoiceDataSet.RoleSuffix
        Dim objRoleSite As InvoiceDataSet.RoleSite
        Dim dtrRoleID As DataRelation
        Dim dtrRoleType As DataRelation

        If Not objProviderDataSet Is Nothing Then
            ' Only the last RoleID row's identifier and sub-identifier survive this loop.
            For Each objProviderRoleID As ProviderDataSet.RoleID In objProviderDataSet.RoleIDs
                strIdentifier = objProviderRoleID.Identifier
                strSubIdentifier = objProviderRoleID.SubIdentifier
            Next objProviderRoleID

            ' Likewise, only the last role type code is kept.
            For Each objProviderRoleType As ProviderDataSet.RoleType In objProviderDataSet.RoleTypes
                strCode = objProviderRoleType.Code
            Next objProviderRoleType
        End If

        ' Relies on the Roles table's first child relation leading to role IDs and the second to
        ' role types. Reordering relations in the schema changes what is searched.
        dtrRoleID = objLoadDataSet.Roles.ChildRelations(0)
        dtrRoleType = objLoadDataSet.Roles.ChildRelations(1)
        ' A role matches when any of its IDs equals the provider identifier and any of its types
        ' equals the provider code. The nested Exit For statements stop all three loops at the
        ' first match.
        For Each objRole In objLoadDataSet.Roles
            For Each objRoleID In objRole.GetChildRows(dtrRoleID)
                If strIdentifier = objRoleID.Identifier Then
                    For Each objRoleType In objRole.GetChildRows(dtrRoleType)
                        If strCode = objRoleType.Code Then
                            blnFound = True
                            ' Clearing the Deleted flag revives a role already on the invoice
                            ' instead of adding a duplicate.
                            objRole.Deleted = False
                            Exit For
                        End If
                    Next objRoleType
                    If blnFound Then
                        Exit For
                    End If
                End If
            Next objRoleID
            If blnFound Then
                Exit For
            End If
        Next objRole

        ' Reached with blnFound still False, meaning no role matched. Invoices(0) must exist or
        ' the parent link fails.
        If Not objProviderDataSet Is Nothing AndAlso Not blnFound Then
            objRole = objLoadDataSet.Roles.NewRole
            objRole.SetParentRow(objLoadDataSet.Invoices(0))
            objLoadDataSet.Roles.AddRole(objRole)

            objRoleID = objLoadDataSet.RoleIDs.NewRoleID
            objRoleID.SetParentRow(objRole)
            objLoadDataSet.RoleIDs.AddRoleID(objRoleID)
            objRoleID.Identifier = strIdentifier
            objRoleID.SubIdentifier = strSubIdentifier

            objRoleType = objLoadDataSet.RoleTypes.NewRoleType
            objRoleType.SetParentRow(objRole)
            objLoadDataSet.RoleTypes.AddRoleType(objRoleType)
            objRoleType.Code = strCode
            ' Marks the type code as coming from the role type code table.
            objRoleType.CodeTable = "ROLETYPE"

            ' Adds one suffix row per provider suffix, in provider order.
            For Each objProviderSuffix As ProviderDataSet.Suffix In objProviderDataSet.Suffices
                objRoleSuffix = objLoadDataSet.RoleSuffices.NewRoleSuffix
                objRoleSuffix.SetParentRow(objRole)
                objLoadDataSet.RoleSuffices.AddRoleSuffix(objRoleSuffix)
                objRoleSuffix.Code = objProviderSuffix.Code
            Next objProviderSuffix

            objRoleName = objLoadDataSet.RoleNames.NewRoleName
            objRoleName.SetParentRow(objRole)
            objLoadDataSet.RoleNames.AddRoleName(objRoleName)
            ' A single name row is created, so with several provider names the last one's first
            ' and last names win.
            For Each objProviderName As ProviderDataSet.Name In objProviderDataSet.Names
                objRoleName.LastName = objProviderName.LastName
                objRoleName.FirstName = objProviderName.FirstName
            Next objProviderName

            objRoleSite = objLoadDataSet.RoleSites.NewRoleSite
            objRoleSite.SetParentRow(objRole)
            objLoadDataSet.RoleSites.AddRoleSite(objRoleSite)
            ' The site namespace comes from the SiteNo value of the machine registry key, and the
            ' Using block disposes the key after the read. A missing value gives Nothing.
            Using objSiteKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                objRoleSite._NameSpace = CType(objSiteKey.GetValue("SiteNo"), String)
            End Using
        End If
    End Sub

#Region " _Class "

#Region " Local "

    ''' <summary>
    ''' Rebuilds the patient problem list from invoice items flagged ToCds. Every problem is first
    ''' marked deleted. Each live item with a diagnosis then revives the patient's problem with the
    ''' same begin date and code, or creates one. Afterwards only problems backed by some item stay
    ''' undeleted, and problems flagged by CompareRow get the current user and domain.
    ''' </summary>
    Private Sub LoadDataSetCds(ByVal objDataSet As InvoiceDataSet)
        Dim objItem As InvoiceDataSet.InvoiceItem
        Dim objInvoiceNo As InvoiceDataSet.InvoiceNo
        Dim objItemDiagnosis As InvoiceDataSet.ItemDiagnosis
        Dim objPatient As InvoiceDataSet.Patient
        Dim objProblem As InvoiceDataSet.Problem
        Dim dtrItemDiagnosis As DataRelation
        Dim dtrProblemType As DataRelation
        Dim dtrPatientProblem As DataRelation
        Dim dtrProblemStatus As DataRelation
        Dim dtrProblemDomain As DataRelation
        Dim dtrProblemUser As DataRelation
        Dim strSiteInvoiceNo As String
        Dim blnFound As Boolean
        Dim dtmItemDate As Date
        Dim objProblemType As InvoiceDataSet.ProblemType
        Dim strSearchCode, strCodeTable As String
        Dim objProblemUser As InvoiceDataSet.ProblemUser
        Dim objProblemDomain As InvoiceDataSet.ProblemDomain
        Dim objProblemStatus As InvoiceDataSet.ProblemStatus

        ' With several invoice number rows, the last site invoice number is written to every
        ' problem.
        For Each objInvoiceNo In objDataSet.InvoiceNos
            strSiteInvoiceNo = objInvoiceNo.SiteInvoiceNo
        Next objInvoiceNo

        ' Depends on relation order: the third child of InvoiceItems holds diagnoses, the third
        ' child of Patients holds problems, and the first two children of Problems hold types and
        ' statuses.
        dtrItemDiagnosis = objDataSet.InvoiceItems.ChildRelations(2)
        dtrPatientProblem = objDataSet.Patients.ChildRelations(2)
        dtrProblemType = objDataSet.Problems.ChildRelations(0)
        dtrProblemStatus = objDataSet.Problems.ChildRelations(1)
        ' Soft-deletes every problem. The loop below undoes this for each problem still backed by
        ' an item.
        For Each objProblem In objDataSet.Problems
            objProblem.Deleted = True
        Next objProblem

        For Each objPatient In objDataSet.Patients
            If Not objPatient.Deleted Then
                For Each objItem In objDataSet.InvoiceItems
                    ' Uses And rather than AndAlso, so both flags are read for every item. Only
                    ' live items marked ToCds feed problems.
                    If Not objItem.Deleted And objItem.ToCds Then
                        dtmItemDate = objItem.ItemDate
                        strSearchCode = ""
                        ' An item with several diagnoses contributes only its last one. With none,
                        ' the code stays empty and the item is skipped below.
                        For Each objItemDiagnosis In objItem.GetChildRows(dtrItemDiagnosis)
                            strSearchCode = objItemDiagnosis.Code
                            strCodeTable = objItemDiagnosis.CodeTable
                        Next objItemDiagnosis

                        blnFound = False
                        ' A match needs a begin date equal to the item date. Because blnFound is
                        ' reassigned for each type row, the problem's last type row decides; for
                        ' example, with types A then B, only search code B matches.
                        For Each objProblem In objPatient.GetChildRows(dtrPatientProblem)
                            If objProblem.BegDate = dtmItemDate Then
                                For Each objProblemType In objProblem.GetChildRows(dtrProblemType)
                                    blnFound = objProblemType.Code = strSearchCode And objProblemType.CodeTable = strCodeTable
                                Next objProblemType
                                If blnFound Then
                                    Exit For
                                End If
                            End If
                        Next objProblem

                        ' Len returns 0 for an empty code, which converts to False, so an item
                        ' without a diagnosis creates or revives nothing.
                        If Len(strSearchCode) Then
                            If blnFound Then
                                ' The Exit For above left objProblem on the matched row, so this
                                ' revives exactly that problem.
                                objProblem.Deleted = False
                            Else
                                ' A new problem gets one type, status, user and domain child row
                                ' each, so the updates below and the final stamping loop have rows
                                ' to fill.
                                objProblem = objDataSet.Problems.NewProblem
                                objProblem.SetParentRow(objPatient)
                                objDataSet.Problems.AddProblem(objProblem)
                                objProblem.Deleted = False

                                objProblemType = objDataSet.ProblemTypes.NewProblemType
                                objProblemType.SetParentRow(objProblem)
                                objDataSet.ProblemTypes.AddProblemType(objProblemType)

                                objProblemStatus = objDataSet.ProblemStatuses.NewProblemStatus
                                objProblemStatus.SetParentRow(objProblem)
                                objDataSet.ProblemStatuses.AddProblemStatus(objProblemStatus)

                                objProblemUser = objDataSet.ProblemUsers.NewProblemUser
                                objProblemUser.SetParentRow(objProblem)
                                objDataSet.ProblemUsers.AddProblemUser(objProblemUser)

                                objProblemDomain = objDataSet.ProblemDomains.NewProblemDomain
                                objProblemDomain.SetParentRow(objProblem)
                                objDataSet.ProblemDomains.AddProblemDomain(objProblemDomain)
                            End If

                            ' Applied to revived and new problems alike, so a revived problem is
                            ' relinked to the current invoice number.
                            objProblem.BegDate = dtmItemDate
                            objProblem.InvoiceNo = strSiteInvoiceNo

                            ' The type code table is set to this fixed value regardless of the
                            ' diagnosis row's own code table. A later run matches this problem
                            ' only for items whose diagnosis code table equals it.
                            For Each objProblemType In objProblem.GetChildRows(dtrProblemType)
                                objProblemType.Code = strSearchCode
                                objProblemType.CodeTable = "ONMOHICD09"
                            Next objProblemType

                            ' Every problem touched here is set to active status.
                            For Each objProblemStatus In objProblem.GetChildRows(dtrProblemStatus)
                                objProblemStatus.Code = "A"
                                objProblemStatus.Description = "Active"
                                objProblemStatus.CodeTable = "PROBLEMSTATUS"
                            Next objProblemStatus
                        End If
                    End If
                Next objItem
            End If
        Next objPatient

        ' Relies on the third and fourth child relations of Problems being users and domains.
        dtrProblemUser = objDataSet.Problems.ChildRelations(2)
        dtrProblemDomain = objDataSet.Problems.ChildRelations(3)
        For Each objProblem In objDataSet.Problems
            ' Only problems for which DataProcess.CompareRow returns True are stamped with the
            ' proxy's user and domain.
            If (New DataProcess).CompareRow(objDataSet, objDataSet.Problems, objProblem) Then
                For Each objProblemUser In objProblem.GetChildRows(dtrProblemUser)
                    objProblemUser.Code = Proxy.User
                    objProblemUser.CodeTable = "USER"
                Next objProblemUser

                For Each objProblemDomain In objProblem.GetChildRows(dtrProblemDomain)
                    objProblemDomain.Code = Proxy.Domain
                    ' The code table is "DOMAIN" only when the proxy supplied a non-empty domain;
                    ' otherwise it is left empty to match.
                    objProblemDomain.CodeTable = CType(IIf(Len(objProblemDomain.Code), "DOMAIN", ""), String)
                Next objProblemDomain
            End If
        Next objProblem
    End Sub

#End Region

#End Region

#End Region

#Region "IDefault interface"

    ''' <summary>
    ''' Implements IDefault for the invoice. It always sets strPath to ProviderNoAndType, picks
    ''' strKey and objValue from whichever control has focus, and returns Nothing on success. When
    ''' no supported control is focused, it returns a text listing the fields that accept defaults.
    ''' With blnFromPatient True on entry, it only names the key and sets objValue to True;
    ''' otherwise it reads the current value.
    ''' </summary>
    Private Function SetDefault(ByVal blnSet As Boolean, ByRef blnFromPatient As Boolean, ByRef strPath As String, ByRef strKey As String, ByRef objValue As Object) As String Implements _Interface.IDefault.SetDefault
        strPath = ProviderNoAndType

        If blnFromPatient Then
            objValue = True
            If dtpAdmitDate.HasFocus Then
                strKey = dtpAdmitDate.Name
            ElseIf cmdFacility.Focused Then
                strKey = cmdFacility.Name
            ElseIf cmdRefering.Focused Then
                strKey = cmdRefering.Name
            ElseIf cmdPayor.Focused Then
                strKey = cmdPayor.Name
            ElseIf ctlGrid.HasFocus And (ctlGrid.Col = ColumnIndex.Fee Or ctlGrid.Col = ColumnIndex.Diagnosis) Then
                ' Pads the column to two digits: Diagnosis is 5, so 100 + 5 gives "105", Mid from
                ' position 2 gives "05", and the key is "Col05".
                strKey = "Col" & Mid(CStr(100 + ctlGrid.Col), 2, 2)
            Else
                ' No supported control has focus, so the caller gets this hint instead of a key.
                Return "(Admitted, Facility, Referring, Payor, Proc., or Diag.)"
            End If
        Else
            If dtpDate.HasFocus Then
                strKey = dtpDate.Name
                objValue = dtpDate.Value
            ElseIf dtpAdmitDate.HasFocus Then
                ' Admit date, facility, referring, payor and grid fee or diagnosis defaults set
                ' blnFromPatient True. Date, type, the check boxes and ToCds leave it as passed
                ' in.
                blnFromPatient = True
                strKey = dtpAdmitDate.Name
                objValue = dtpAdmitDate.Value
            ElseIf cboType.Focused Then
                strKey = cboType.Name
                objValue = cboType.Text
            ElseIf chkCloseAppointment.Focused Then
                strKey = chkCloseAppointment.Name
                objValue = chkCloseAppointment.Checked
            ElseIf chkPstGst.Focused Then
                strKey = chkPstGst.Name
                objValue = chkPstGst.Checked
            ElseIf cmdFacility.Focused Then
                blnFromPatient = True
                strKey = cmdFacility.Name
                objValue = ""
                ' The value stays "" when no facility is loaded; otherwise it becomes
                ' "code|description" of the last code row.
                If Not mobjFacilityDataSet Is Nothing Then
                    For Each objCode As CodeDataSet.Code In mobjFacilityDataSet.Codes
                        objValue = objCode.Code & "|" & objCode.Description
                    Next objCode
                End If
            ElseIf cmdRefering.Focused Then
                blnFromPatient = True
                strKey = cmdRefering.Name
                objValue = ""
                If Not mobjReferingDataSet Is Nothing Then
                    ' The identifier is assigned, so only the last RoleID survives, while names
                    ' are appended; one of each gives "id|last|first".
                    For Each objRoleID As ProviderDataSet.RoleID In mobjReferingDataSet.RoleIDs
                        objValue = objRoleID.Identifier & "|"
                    Next objRoleID
                    For Each objName As ProviderDataSet.Name In mobjReferingDataSet.Names
                        objValue &= objName.LastName & "|" & objName.FirstName
                    Next objName
                End If
            ElseIf Not blnSet And cmdPayor.Focused Then
                blnFromPatient = True
                strKey = cmdPayor.Name
            ElseIf ctlGrid.HasFocus And (ctlGrid.Col = ColumnIndex.Fee Or ctlGrid.Col = ColumnIndex.Diagnosis Or ctlGrid.Col = ColumnIndex.ToCds) Then
                ' ToCds is 16, so 100 + 16 gives "116" and the key is "Col16".
                strKey = "Col" & Mid(CStr(100 + ctlGrid.Col), 2, 2)
                objValue = ""
                Select Case ctlGrid.Col
                    Case ColumnIndex.Fee
                        blnFromPatient = True
                        ' Fee and diagnosis values are stored as "code|description" only when the
                        ' cell holds a code; an empty cell leaves "".
                        If Len(ctlGrid.Item(ctlGrid.Row, ColumnIndex.Fee)) Then
                            objValue = ctlGrid.Item(ctlGrid.Row, ColumnIndex.Fee) & "|" & ctlGrid.Item(ctlGrid.Row, ColumnIndex.FeeDescription)
                        End If
                    Case ColumnIndex.Diagnosis
                        blnFromPatient = True
                        If Len(ctlGrid.Item(ctlGrid.Row, ColumnIndex.Diagnosis)) Then
                            objValue = ctlGrid.Item(ctlGrid.Row, ColumnIndex.Diagnosis) & "|" & ctlGrid.Item(ctlGrid.Row, ColumnIndex.DiagnosisDescription)
                        End If
                    Case ColumnIndex.ToCds
                        ' The ToCds cell value is passed through unchanged.
                        objValue = ctlGrid.Item(ctlGrid.Row, ColumnIndex.ToCds)
                End Select
            Else
                ' The hint lists differ by blnSet, matching which fields the branches above
                ' accept.
                Return CStr(IIf(blnSet, "(Date, Type, Facility, Referring, Close Appointment, Pst/Gst, Proc., Diag., or ToCds)", "(Date, Admitted, Type, Facility, Referring, Close Appointment, Pst/Gst, Payor, Proc., Diag., or ToCds)"))
            End If
        End If
    End Function

#End Region

#Region "IPatient interface"

    ''' <summary>
    ''' Exposes this control's patient dataset through IPatient. It can be Nothing, as the patient
    ''' menu handler's check shows.
    ''' </summary>
    Private ReadOnly Property _Interface_IPatient_PatientsDataSet() As PatientsDataSet Implements _Interface.IPatient.PatientsDataSet
        Get
            Return mobjPatientDataSet
        End Get
    End Property

#End Region

#Region " Menu Handler "

    ''' <summary>
    ''' Duplicates the current grid row onto a new last row dated from a calendar pick. It copies
    ''' quantity, ToCds, fee, suffix, diagnosis and their descriptions, but not percentage, amounts
    ''' or process columns, and it resets Reconcile to False.
    ''' </summary>
    Private Sub mnuCopyItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim objCalendar As New Calendar

        ' AndAlso keeps the control's default indexer from being read when the grid has no rows.
        ' The current row must be reported true by Me(...) before copying.
        If ctlGrid.RowCount > 0 AndAlso Me(ctlGrid.Row) Then
            If objCalendar.ShowDialog = DialogResult.OK Then
                ctlGrid.RowCount += 1
                ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.ItemDate) = objCalendar._Date
                ' Source values are read through ctlGrid.Row, so every copy must happen before Row
                ' moves to the new line.
                ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Quantity) = ctlGrid.Item(ctlGrid.Row, ColumnIndex.Quantity)
                ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.ToCds) = ctlGrid.Item(ctlGrid.Row, ColumnIndex.ToCds)
                ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Fee) = ctlGrid.Item(ctlGrid.Row, ColumnIndex.Fee)
                ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.FeeDescription) = ctlGrid.Item(ctlGrid.Row, ColumnIndex.FeeDescription)
                ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Suffix) = ctlGrid.Item(ctlGrid.Row, ColumnIndex.Suffix)
                ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.SuffixDescription) = ctlGrid.Item(ctlGrid.Row, ColumnIndex.SuffixDescription)
                ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Diagnosis) = ctlGrid.Item(ctlGrid.Row, ColumnIndex.Diagnosis)
                ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.DiagnosisDescription) = ctlGrid.Item(ctlGrid.Row, ColumnIndex.DiagnosisDescription)
                ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Reconcile) = False
                ' Moving to the new row first makes CheckUnique test the copied fee. If it passes,
                ' an asynchronous read of that fee code starts; otherwise the fee and its
                ' description are cleared.
                ctlGrid.Row = ctlGrid.RowCount - 1
                If ctlGrid.CheckUnique(ColumnIndex.Fee) Then
                    ctlGrid.CodeAsyncRead(ctlGrid.LookUpInfo(ColumnIndex.Fee), ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Fee))
                Else
                    ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.Fee) = Nothing
                    ctlGrid.Item(ctlGrid.RowCount - 1, ColumnIndex.FeeDescription) = Nothing
                End If
            End If
        Else
            MsgBox("Please add (or position on) a valid item before using Copy Item.", MsgBoxStyle.Exclamation, Me.ParentForm.Text)
        End If
        ' The calendar is disposed whether the dialog was accepted, cancelled or never shown.
        objCalendar.Dispose()
    End Sub

    Private Sub mnuNewPatient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        HeroApplication.LoadForm(New Patient, Nothing)
    End Sub

    Private Sub mnuNewBill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' A True result from ClosingForm cancels the new bill and leaves the current one
        ' untouched.
        If HeroApplication.ClosingForm(Me.ParentForm) Then
            Exit Sub
        End If

        ' The parent form must implement IData. Clear followed by a Nothing dataset resets it to
        ' an empty bill.
        CType(Me.ParentForm, _Interface.IData).Clear()
        CType(Me.ParentForm, _Interface.IData).DataSet = Nothing
    End Sub

    ''' <summary>
    ''' Opens a Payment form fed with the payor dataset when one is loaded, else the patient
    ''' dataset. With cboType at index 3, the insurer dataset replaces that choice.
    ''' </summary>
    Private Sub mnuNewPayment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim objForm As New Payment

        HeroApplication.LoadForm(objForm, Nothing)
        CType(objForm, _Interface.IData).DataSet = CType(IIf(mobjPatientPayorDataSet Is Nothing, mobjPatientDataSet, mobjPatientPayorDataSet), PatientsDataSet)
        If cboType.SelectedIndex = 3 Then
            CType(objForm, _Interface.IData).DataSet = mobjInsurerDataSet
        End If
    End Sub

    ''' <summary>
    ''' Creates a code through the facility lookup. The procedure and diagnosis variants below use
    ''' the grid's fee and diagnosis column lookups.
    ''' </summary>
    Private Sub mnuNewFacility_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        HeroApplication.NewCode(mobjFacilityLookUpInfo, Nothing)
    End Sub

    Private Sub mnuNewProcedure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        HeroApplication.NewCode(ctlGrid.LookUpInfo(ColumnIndex.Fee), Nothing)
    End Sub

    Private Sub mnuNewDiagnosis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        HeroApplication.NewCode(ctlGrid.LookUpInfo(ColumnIndex.Diagnosis), Nothing)
    End Sub

    Private Sub mnuNewSuperCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        HeroApplication.NewCode(mobjSuperCodeLookUpInfo, Nothing)
    End Sub

    ''' <summary>
    ''' Lets the user pick a bill for the current patient. On OK, and unless ClosingForm cancels,
    ''' the parent form is cleared and loaded with the chosen dataset under a wait cursor.
    ''' </summary>
    Private Sub mnuOpenBill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim objForm As New FindBill

        CType(objForm, _Interface.IData).DataSet = mobjPatientDataSet
        If objForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' DoEvents lets pending window messages run after the dialog closes, before the
            ' closing check and again before the reload.
            Windows.Forms.Application.DoEvents()
            If Not HeroApplication.ClosingForm(Me.ParentForm) Then
                Windows.Forms.Application.DoEvents()
                HeroApplication.WaitCursor(True)
                CType(Me.ParentForm, _Interface.IData).Clear()
                CType(Me.ParentForm, _Interface.IData).DataSet = CType(objForm, _Interface.IData).DataSet
                HeroApplication.WaitCursor(False)
            End If
        End If
        objForm.Dispose()
    End Sub

    ''' <summary>
    ''' Uses the same payor-or-patient choice as a new payment, and opens the found payment dataset
    ''' in a new Payment form.
    ''' </summary>
    Private Sub mnuOpenPayment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim objForm As New FindPayment

        CType(objForm, _Interface.IData).DataSet = CType(IIf(mobjPatientPayorDataSet Is Nothing, mobjPatientDataSet, mobjPatientPayorDataSet), PatientsDataSet)
        If objForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            HeroApplication.LoadForm(New Payment, CType(objForm, _Interface.IData).DataSet)
        End If
        objForm.Dispose()
    End Sub

    ''' <summary>
    ''' Opens existing codes through the same lookups as the matching New handlers.
    ''' </summary>
    Private Sub mnuOpenFacility_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        HeroApplication.OpenCode(mobjFacilityLookUpInfo)
    End Sub

    Private Sub mnuOpenProcedure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        HeroApplication.OpenCode(ctlGrid.LookUpInfo(ColumnIndex.Fee))
    End Sub

    Private Sub mnuOpenDiagnosis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        HeroApplication.OpenCode(ctlGrid.LookUpInfo(ColumnIndex.Diagnosis))
    End Sub

    Private Sub mnuOpenSuperCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        HeroApplication.OpenCode(mobjSuperCodeLookUpInfo)
    End Sub

    ''' <summary>
    ''' Passes a copy of the dataset, so edits in the patient form do not change the instance this
    ''' invoice holds.
    ''' </summary>
    Private Sub mnuPatient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not mobjPatientDataSet Is Nothing Then
            HeroApplication.LoadForm(New Patient, mobjPatientDataSet.Copy())
        End If
    End Sub

#End Region

End Class
