' Event handlers for the Invoice user control. Lookup buttons open modal dialogs; when a dialog
' returns OK, its dataset replaces the matching module-level dataset and the matching Display
' routine redraws it. Invoice_Load builds the menus and creates the facility and SuperCode lookup
' settings that later lookups read. It also restores the grid height and notes state from the
' RegistryKey property, where SplitterMoved saves the grid height. Invoice_Resize keeps the header
' labels stretched to the control's right edge.
#Region "Option Statements"

Option Explicit On

#End Region

Partial Public Class Invoice
    Inherits System.Windows.Forms.UserControl
    Implements HeroClass._Interface.IData
    Implements HeroClass._Interface.IDefault
    Implements HeroClass._Interface.IPatient

#Region "Constructors"

#End Region

#Region "Member Variables"



#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Opens a wildcard LookUpCode dialog seeded with the current facility dataset and lookup
    ''' settings. On OK it adopts the returned dataset, copies the dialog's Description onto its
    ''' codes and redraws. The dialog is disposed after either OK or cancel.
    ''' </summary>
    Private Sub cmdFacility_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFacility.Click

        Dim objForm As HeroClass._Interface.ILookUp
        Dim objCode As HeroClass.CodeDataSet.Code

        objForm = New LookUpCode
        DirectCast(objForm, LookUpCode).Wild = True
        ' The dialog is reached through IData to receive the current dataset; the same interface
        ' is read back below on OK.
        DirectCast(objForm, HeroClass._Interface.IData).DataSet = mobjFacilityDataSet
        ' These lookup settings are created in Invoice_Load, which sets the code table and
        ' wildcard mode.
        objForm.LookUpInfo = mobjFacilityLookUpInfo

        If DirectCast(objForm, System.Windows.Forms.Form).ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            mobjFacilityDataSet = DirectCast(objForm, HeroClass._Interface.IData).DataSet

            ' The dialog may hand back Nothing; the description copy is then skipped, but
            ' DisplayFacility still runs to show the empty state.
            If Not mobjFacilityDataSet Is Nothing Then

                ' Every Code row receives the same Description, the single text the dialog
                ' exposes.
                For Each objCode In mobjFacilityDataSet.Codes
                    objCode.Description = objForm.Description
                Next

            End If

            DisplayFacility()

        End If

        DirectCast(objForm, System.Windows.Forms.Form).Dispose()

    End Sub

    Private Sub cmdRefering_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRefering.Click

        ' The referring provider dataset is passed with True to the shared provider routine, which
        ' does the lookup and display.
        ProviderSub(mobjReferingDataSet, True)

    End Sub

    Private Sub cmdPayor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPayor.Click

        ' Index 2 of cboType routes to a patient search; any other index searches insurers. Each
        ' branch fills only its own dataset and redraws only its own label.
        If cboType.SelectedIndex = 2 Then

            Dim objFindPatient As New FindPatient

            If objFindPatient.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                mobjPatientPayorDataSet = objFindPatient.DataSet
                DisplayPatientPayor()

            End If

            objFindPatient.Dispose()

        Else

            Dim objFindInsurer As New FindInsurer

            If objFindInsurer.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                mobjInsurerDataSet = objFindInsurer.DataSet
                DisplayInsurer()

            End If

            objFindInsurer.Dispose()

        End If

    End Sub

    Private Sub lblPatient_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPatient.DoubleClick

        ' Reuses the patient menu handler, passing Nothing as the event args, so that handler must
        ' not read e.
        mnuPatient_Click(Me, Nothing)

    End Sub

    Private Sub lblRefering_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblRefering.DoubleClick

        If Not mobjReferingDataSet Is Nothing Then
            ' A copy is passed, so edits made in the opened Provider form do not alter this
            ' control's dataset.
            HeroApplication.LoadForm(New Provider, mobjReferingDataSet.Copy)
        End If

    End Sub

    Private Sub splHorizontal_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splHorizontal.SplitterMoved

        ' Using disposes the key object the property returns. The stored height is what
        ' Invoice_Load applies on the next load.
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            objKey.SetValue("GridHeight", ctlGrid.Height)
        End Using

    End Sub

    ''' <summary>
    ''' Builds the control's context menu and the New and Open drop-downs, restores saved layout,
    ''' then prepares the lookup settings used by the facility and SuperCode lookups.
    ''' </summary>
    Private Sub Invoice_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim objMenuItem As System.Windows.Forms.MenuItem

        ContextMenu = New ContextMenu

        ' These six text-less items carry only shortcut keys for the context menu and are hidden
        ' by the loop below.
        ContextMenu.MenuItems.Add(New System.Windows.Forms.MenuItem(Nothing, New EventHandler(AddressOf mnuNewBill_Click), Windows.Forms.Shortcut.CtrlN))
        ContextMenu.MenuItems.Add(New System.Windows.Forms.MenuItem(Nothing, New EventHandler(AddressOf mnuNewPayment_Click), Windows.Forms.Shortcut.CtrlY))
        ContextMenu.MenuItems.Add(New System.Windows.Forms.MenuItem(Nothing, New EventHandler(AddressOf mnuOpenBill_Click), Windows.Forms.Shortcut.CtrlO))
        ContextMenu.MenuItems.Add(New System.Windows.Forms.MenuItem(Nothing, New EventHandler(AddressOf mnuOpenPayment_Click), Windows.Forms.Shortcut.CtrlShiftY))
        ContextMenu.MenuItems.Add(New System.Windows.Forms.MenuItem(Nothing, New EventHandler(AddressOf mnuPatient_Click), Windows.Forms.Shortcut.F8))
        ContextMenu.MenuItems.Add(New System.Windows.Forms.MenuItem(Nothing, New EventHandler(AddressOf mnuCopyItem_Click), Windows.Forms.Shortcut.CtrlV))

        ' This runs before the labelled items are added, so only the six shortcut items are
        ' hidden.
        For Each objMenuItem In ContextMenu.MenuItems
            objMenuItem.Visible = False
        Next

        btnNew.DropDownMenu = New ContextMenu
        ' Each labelled item goes into ContextMenu and a clone into the drop-down, because one
        ' MenuItem can sit in only one menu. The "-" items become separators in both.
        objMenuItem = New MenuItem("Patient", New EventHandler(AddressOf mnuNewPatient_Click), Windows.Forms.Shortcut.CtrlT)
        ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())
        objMenuItem = New MenuItem("-")
        ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())
        objMenuItem = New MenuItem("Bill", New EventHandler(AddressOf mnuNewBill_Click), Windows.Forms.Shortcut.CtrlN)
        ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())
        objMenuItem = New MenuItem("-")
        ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())
        objMenuItem = New MenuItem("Payment", New EventHandler(AddressOf mnuNewPayment_Click), Windows.Forms.Shortcut.CtrlY)
        ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())
        objMenuItem = New MenuItem("-")
        ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())
        objMenuItem = New MenuItem("Facility", New EventHandler(AddressOf mnuNewFacility_Click))
        ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())
        objMenuItem = New MenuItem("Procedure", New EventHandler(AddressOf mnuNewProcedure_Click))
        ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())
        objMenuItem = New MenuItem("Diagnosis", New EventHandler(AddressOf mnuNewDiagnosis_Click))
        ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())
        objMenuItem = New MenuItem("-")
        ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())
        objMenuItem = New MenuItem("SuperCode", New EventHandler(AddressOf mnuNewSuperCode_Click))
        ContextMenu.MenuItems.Add(objMenuItem)
        btnNew.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())

        btnOpen.DropDownMenu = New ContextMenu
        objMenuItem = New MenuItem("Bill", New EventHandler(AddressOf mnuOpenBill_Click), Windows.Forms.Shortcut.CtrlO)
        ContextMenu.MenuItems.Add(objMenuItem)
        btnOpen.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())
        objMenuItem = New MenuItem("-")
        ContextMenu.MenuItems.Add(objMenuItem)
        btnOpen.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())
        objMenuItem = New MenuItem("Payment", New EventHandler(AddressOf mnuOpenPayment_Click), Windows.Forms.Shortcut.CtrlShiftY)
        ContextMenu.MenuItems.Add(objMenuItem)
        btnOpen.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())
        objMenuItem = New MenuItem("-")
        ContextMenu.MenuItems.Add(objMenuItem)
        btnOpen.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())
        objMenuItem = New MenuItem("Facility", New EventHandler(AddressOf mnuOpenFacility_Click))
        ContextMenu.MenuItems.Add(objMenuItem)
        btnOpen.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())
        objMenuItem = New MenuItem("Procedure", New EventHandler(AddressOf mnuOpenProcedure_Click))
        ContextMenu.MenuItems.Add(objMenuItem)
        btnOpen.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())
        objMenuItem = New MenuItem("Diagnosis", New EventHandler(AddressOf mnuOpenDiagnosis_Click))
        ContextMenu.MenuItems.Add(objMenuItem)
        btnOpen.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())
        objMenuItem = New MenuItem("-")
        ContextMenu.MenuItems.Add(objMenuItem)
        btnOpen.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())
        objMenuItem = New MenuItem("SuperCode", New EventHandler(AddressOf mnuOpenSuperCode_Click))
        ContextMenu.MenuItems.Add(objMenuItem)
        btnOpen.DropDownMenu.MenuItems.Add(objMenuItem.CloneMenu())

        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            ' GetValue returns Nothing when the value has never been saved, so the designer height
            ' stays in place.
            If Not objKey.GetValue("GridHeight") Is Nothing Then
                ' The stored object is converted implicitly to the Integer height.
                ctlGrid.Height = objKey.GetValue("GridHeight")
            End If
        End Using

        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            If Not objKey.GetValue("NotesVisible") Is Nothing Then
                ' The saved pushed state is applied before AdjustDisplay, so the layout reflects
                ' whether notes are shown.
                btnNotes.Pushed = objKey.GetValue("NotesVisible")
            End If
        End Using

        ' Called only after both registry values are applied, so it lays out with the restored
        ' height and notes state.
        AdjustDisplay()

        mobjFacilityLookUpInfo = New HeroControl.LookUpInfo
        mobjFacilityLookUpInfo.Name = "Facility"
        mobjFacilityLookUpInfo.Wild = True
        ' Facility lookups read the ONMOHFACILITY code table with wildcard matching.
        mobjFacilityLookUpInfo.CodeTable = "ONMOHFACILITY"

        mobjSuperCodeLookUpInfo = New HeroControl.LookUpInfo
        ' SuperCode lookups draw on the procedure dataset rather than the default one.
        mobjSuperCodeLookUpInfo.DataSet = HeroControl.LookUpInfo.LookUpDataSet.Procedure
        mobjSuperCodeLookUpInfo.Name = "SuperCode"
        mobjSuperCodeLookUpInfo.Wild = True
        mobjSuperCodeLookUpInfo.CodeTable = "SUPERCODE"

    End Sub

    Private Sub Invoice_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' Each label ends 6 pixels from the right edge. For example, ClientSize.Width 800 with
        ' lblProvider.Left 100 gives a provider width of 694.
        lblPatient.Width = ClientSize.Width - lblPatient.Left - 6
        lblProvider.Width = ClientSize.Width - lblProvider.Left - 6
        ' Facility, referring and payor labels copy the provider width, so all of them end at the
        ' same right edge.
        lblFacility.Width = lblProvider.Width
        lblRefering.Width = lblProvider.Width
        lblPayor.Width = lblProvider.Width

    End Sub

#End Region

End Class
