Imports HEROClass.DataDic
Imports HEROClass.HeroApplication
Imports HEROClass

Partial Public Class HeroApplication
    Inherits System.Windows.Forms.Form

#Region " Tool Bar Buttons "

    ''' <summary>
    ''' Buttons are matched by their position in tlbMain.Buttons against ToolBarIndex. Reordering,
    ''' adding or removing a button shifts every later case, and the enum values must follow. An
    ''' index with no case does nothing.
    ''' </summary>
    Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
        Select Case tlbMain.Buttons.IndexOf(e.Button)
            Case ToolBarIndex.FileNew, ToolBarIndex.FileOpen, ToolBarIndex.FileList
                ' New, Open and List buttons show their drop-down ContextMenu just below the
                ' button's left edge, in tlbMain coordinates. The CType throws if DropDownMenu is
                ' not a ContextMenu.
                CType(e.Button.DropDownMenu, ContextMenu).Show(tlbMain, New Point(e.Button.Rectangle.Left, e.Button.Rectangle.Bottom))
            ' The remaining buttons call the matching menu handler with the toolbar's sender and
            ' event args, so menu and toolbar share one code path. A handler that reads sender or
            ' e sees toolbar values.
            Case ToolBarIndex.FileCopy : mnuFileCopy_Click(sender, e)
            Case ToolBarIndex.FileDelete : mnuFileDelete_Click(sender, e)
            Case ToolBarIndex.FilePrint : mnuFilePrint_Click(sender, e)
            Case ToolBarIndex.FileClose : mnuFileClose_Click(sender, e)
            Case ToolBarIndex.EditUndo : mnuEditUndo_Click(sender, e)
            Case ToolBarIndex.ViewRefresh : mnuViewRefresh_Click(sender, e)
            Case ToolBarIndex.Transmit : mnuFileTransmit_Click(sender, e)
            Case ToolBarIndex.ViewTreeView : mnuViewTreeView_Click(sender, e)
            Case ToolBarIndex.ViewAction : mnuViewAction_Click(sender, e)
            Case ToolBarIndex.ViewStatus : mnuViewStatus_Click(sender, e)
            Case ToolBarIndex.ColorAllItems : mnuViewColorAllItems_Click(sender, e)
            Case ToolBarIndex.ColorActiveItems : mnuViewColorActiveItems_Click(sender, e)
            Case ToolBarIndex.FileLockSession : mnuFileLockSession_Click(sender, e)
            Case ToolBarIndex.FileProvider : mnuFileProvider_Click(sender, e)
        End Select
    End Sub

    ''' <summary>
    ''' Action bar buttons are matched by position against ActionBarIndex, in the same way as the
    ''' main toolbar. Each forwards to the File New, Open or List handler of the same name, so the
    ''' action bar and the menu share one code path.
    ''' </summary>
    Private Sub tlbAction_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbAction.ButtonClick
        Select Case tlbAction.Buttons.IndexOf(e.Button)
            Case ActionBarIndex.NewPatient : mnuFileNewPatient_Click(sender, e)
            Case ActionBarIndex.NewAppointment : mnuFileNewAppointment_Click(sender, e)
            Case ActionBarIndex.NewBill : mnuFileNewBill_Click(sender, e)
            Case ActionBarIndex.NewPayment : mnuFileNewPayment_Click(sender, e)
            Case ActionBarIndex.NewEncounter : mnuFileNewEncounter_Click(sender, e)
            Case ActionBarIndex.NewRx : mnuFileNewRx_Click(sender, e)
            Case ActionBarIndex.NewRequisition : mnuFileNewRequisition_Click(sender, e)
            Case ActionBarIndex.NewTask : mnuFileNewTask_Click(sender, e)
            Case ActionBarIndex.NewReferral : mnuFileNewReferral_Click(sender, e)
            Case ActionBarIndex.NewAttachment : mnuFileNewAttachment_Click(sender, e)
            Case ActionBarIndex.OpenPatient : mnuFileOpenPatient_Click(sender, e)
            Case ActionBarIndex.OpenAppointment : mnuFileOpenAppointment_Click(sender, e)
            Case ActionBarIndex.OpenBill : mnuFileOpenBill_Click(sender, e)
            Case ActionBarIndex.OpenPayment : mnuFileOpenPayment_Click(sender, e)
            ' Opening a provider calls OpenProvider directly rather than a File Open menu handler.
            Case ActionBarIndex.OpenProvider : OpenProvider(sender, e)
            Case ActionBarIndex.ListPatient : mnuFileListPatient_Click(sender, e)
            Case ActionBarIndex.ListAppointment : mnuFileListAppointment_Click(sender, e)
            Case ActionBarIndex.ListBill : mnuFileListBill_Click(sender, e)
            Case ActionBarIndex.ListPayment : mnuFileListPayment_Click(sender, e)
            Case ActionBarIndex.ListEncounter : mnuFileListEncounter_Click(sender, e)
            Case ActionBarIndex.ListRx : mnuFileListRx_Click(sender, e)
            Case ActionBarIndex.ListLab : mnuFileListLab_Click(sender, e)
            Case ActionBarIndex.ListRecall : mnuFileListRecall_Click(sender, e)
            Case ActionBarIndex.ListTask : mnuFileListTask_Click(sender, e)
            Case ActionBarIndex.ListReferral : mnuFileListReferral_Click(sender, e)
            Case ActionBarIndex.ListAttachment : mnuFileListAttachment_Click(sender, e)
            Case ActionBarIndex.ListFile : mnuFileListFile_Click(sender, e)
        End Select
    End Sub

#End Region

#Region " Application Menu "
#End Region


#Region " Menu 3/26/09"
#End Region

#Region "  Menu Change password Task #1593 9/15/2009"
#End Region
#Region "Data Port - Export - Import - 11/09/2010"
#End Region
#Region "Fax Menu Item implementation"
    'added variables for fax functionality
#End Region
End Class
