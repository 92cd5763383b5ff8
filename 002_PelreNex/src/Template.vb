' A Windows Forms editor for one template record (code, description, context and formatted notes),
' which is loaded through a find dialog, shown, compared, saved and deleted through shared helper
' routines. Incoming data passes through the IData DataSet setter, which sends it to ReadExecute,
' keeps the result in mobjDataSet and copies its row into the controls. Going out,
' IData_LoadDataSet copies the controls back into a dataset. mobjLoadDataSet is filled only by
' IRecord_Compare, so Delete and Save hand on whatever the last comparison built. DisplayAdjust
' runs after each load, copy, undo and save.
Option Strict Off
Option Explicit On

Imports HeroClass

Public Class Template
    Inherits System.Windows.Forms.Form
    Implements HeroClass._Interface.IData, HeroClass._Interface.IRecord

    Private mblnOverRide As Boolean
    ''' <summary>
    ''' The dataset as last read or saved; the controls display its rows, and DisplayAdjust reads
    ''' its row count.
    ''' </summary>
    Private mobjDataSet As TemplateDataSet
    ''' <summary>
    ''' A copy of mobjDataSet with the form's edits written into it, built in IRecord_Compare and
    ''' passed to WriteExecute and DeleteExecute.
    ''' </summary>
    Private mobjLoadDataSet As TemplateDataSet
    Private Const DefaultIndexContext As Integer = 0

    ''' <summary>
    ''' Each font property builds a new Font on every read. The keyword paste and the font buttons
    ''' share them, so blanks of one field kind always get the same font.
    ''' </summary>
    Private ReadOnly Property CharFont() As System.Drawing.Font
        Get
            CharFont = New System.Drawing.Font("Lucida Console", 9)
        End Get
    End Property

    Private ReadOnly Property DigitFont() As System.Drawing.Font
        Get
            DigitFont = New System.Drawing.Font("Courier New", 10)
        End Get
    End Property

    Private ReadOnly Property BooleanFont() As System.Drawing.Font
        Get
            BooleanFont = New System.Drawing.Font("Lucida Console", 10)
        End Get
    End Property

    Private ReadOnly Property FindFont() As System.Drawing.Font
        Get
            FindFont = New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 8, System.Drawing.FontStyle.Underline)
        End Get
    End Property

    ''' <summary>
    ''' The values must match the button order on tlbMain, because the click handler compares them
    ''' with IndexOf; index 2 is a separator and has no case.
    ''' </summary>
    Private Enum ToolBarIndex ''' Indexes for the toolbar on tlbMain
        NewTemplate = 0
        OpenTemplate = 1
        Separator0 = 2
        Save = 3
        SaveAndClose = 4
    End Enum

    Private Enum KeyWordIndex ''' Indexes for KeyWord list on cboKeyWord
        ColonAndSpace = 0
        ColonAndCrLf = 1
    End Enum

    ''' <summary>
    ''' The keyword list and every font button are enabled only when the context text is exactly
    ''' "Notes"; any other context disables them all.
    ''' </summary>
    Private Sub cboContext_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboContext.SelectedIndexChanged
        lblKeyWord.Enabled = cboContext.Text = "Notes"
        cboKeyWord.Enabled = lblKeyWord.Enabled
        cmdDefault.Enabled = lblKeyWord.Enabled
        cmdChar.Enabled = lblKeyWord.Enabled
        cmdDigit.Enabled = lblKeyWord.Enabled
        cmdBoolean.Enabled = lblKeyWord.Enabled
        cmdLookUp.Enabled = lblKeyWord.Enabled
    End Sub

    ''' <summary>
    ''' Turns the chosen keyword entry into one or more pastes into tpeNotes, each with its own
    ''' font, and ends with a trailing separator paste. For example, "Field -&gt; Numeric" pastes ":
    ''' ", then "_____" in DigitFont, then " ". An entry naming several of Alpha, Numeric and Y/N
    ''' pastes each blank in turn.
    ''' </summary>
    Private Sub cboKeyWord_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboKeyWord.SelectedIndexChanged
        Dim strKeyWord As String
        Dim intIndexOfColon As Integer

        strKeyWord = cboKeyWord.Text
        ' The two plain colon entries contain no marker and no underscore, so after this remapping
        ' they fall through to the final paste alone.
        If strKeyWord = ": + space" Then
            strKeyWord = ": "
        End If
        If strKeyWord = ": + CRLF" Then
            strKeyWord = ":" & vbLf
        End If
        If strKeyWord = "Date: + space" Then
            TemplateEditor.PasteData(tpeNotes, "Date", False, FindFont)
            strKeyWord = ": "
        ElseIf InStr(strKeyWord, "Field ->") > 0 Then
            TemplateEditor.PasteData(tpeNotes, ": ", False, Nothing)
            If InStr(strKeyWord, "Alpha") > 0 Then
                TemplateEditor.PasteData(tpeNotes, "__________", False, CharFont)
            End If
            If InStr(strKeyWord, "Numeric") > 0 Then
                TemplateEditor.PasteData(tpeNotes, "_____", False, DigitFont)
            End If
            If InStr(strKeyWord, "Y/N") > 0 Then
                TemplateEditor.PasteData(tpeNotes, "_", False, BooleanFont)
            End If
            strKeyWord = " "
        ElseIf InStr(strKeyWord, "LookUp ->") > 0 Then
            ' "LookUp -> " is ten characters long, so Mid from 11 keeps only the name after the
            ' arrow; "LookUp -> Staff" pastes "Staff" in FindFont, then a colon and line feed.
            TemplateEditor.PasteData(tpeNotes, Mid(strKeyWord, 11), False, FindFont)
            strKeyWord = ":" & vbLf
        ElseIf InStr(strKeyWord, "_") > 1 Then
            intIndexOfColon = InStr(strKeyWord, "_")
            TemplateEditor.PasteData(tpeNotes, Mid(strKeyWord, 1, intIndexOfColon - 1), False, Nothing)
            TemplateEditor.PasteData(tpeNotes, Mid(strKeyWord, intIndexOfColon), False, DigitFont)
            strKeyWord = " "
        End If

        TemplateEditor.PasteData(tpeNotes, strKeyWord, False, Nothing)
    End Sub

    ''' <summary>
    ''' Resets the selection to 8-point sans-serif, the family FindFont uses but without the
    ''' underline.
    ''' </summary>
    Private Sub cmdDefault_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDefault.Click
        tpeNotes.SelectionFont = New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 8)
    End Sub

    Private Sub cmdChar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChar.Click
        tpeNotes.SelectionFont = CharFont()
    End Sub

    Private Sub cmdDigit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDigit.Click
        tpeNotes.SelectionFont = DigitFont()
    End Sub

    Private Sub cmdBoolean_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBoolean.Click
        tpeNotes.SelectionFont = BooleanFont()
    End Sub

    Private Sub cmdLookUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLookUp.Click
        tpeNotes.SelectionFont = FindFont()
    End Sub

    ''' <summary>
    ''' Clicking the separator matches no case and does nothing.
    ''' </summary>
    Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
        Select Case tlbMain.Buttons.IndexOf(e.Button)
            Case ToolBarIndex.NewTemplate
                mnuNewTemplate_Click(Me, Nothing)
            Case ToolBarIndex.OpenTemplate
                mnuOpenTemplate_Click(Me, Nothing)
            Case ToolBarIndex.Save
                Save()
            Case ToolBarIndex.SaveAndClose
                SaveAndClose()
        End Select
    End Sub

    ''' <summary>
    ''' Double-clicking the name or description opens the same find dialog as the Open button.
    ''' </summary>
    Private Sub txt_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.DoubleClick, txtDescription.DoubleClick
        mnuOpenTemplate_Click(Me, Nothing)
    End Sub

    Private Sub Template_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        CloseForm(Me)
    End Sub

    ''' <summary>
    ''' Closing is cancelled whenever ClosingForm returns True; the New and Open handlers also stop
    ''' on that same result.
    ''' </summary>
    Private Sub Template_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = ClosingForm(Me)
    End Sub

    Private Sub Template_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mi As System.Windows.Forms.MenuItem
        tpeNotes.OnTemplate = True
        ' The items have no text and are hidden; they bind Ctrl+N and Ctrl+O to the same handlers
        ' as the New and Open toolbar buttons.
        Me.ContextMenu = New System.Windows.Forms.ContextMenu()
        Me.ContextMenu.MenuItems.Add(New System.Windows.Forms.MenuItem(Nothing, New System.EventHandler(AddressOf mnuNewTemplate_Click), System.Windows.Forms.Shortcut.CtrlN))
        Me.ContextMenu.MenuItems.Add(New System.Windows.Forms.MenuItem(Nothing, New System.EventHandler(AddressOf mnuOpenTemplate_Click), System.Windows.Forms.Shortcut.CtrlO))
        For Each mi In Me.ContextMenu.MenuItems
            mi.Visible = False
        Next
    End Sub

    ''' <summary>
    ''' The notes editor fills the client width and everything below its own top edge; ResizeForm
    ''' runs only when the form is an MDI child.
    ''' </summary>
    Private Sub Template_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        tpeNotes.Width = ClientSize.Width
        tpeNotes.Height = ClientSize.Height - tpeNotes.Top
        If MdiParent IsNot Nothing Then
            ResizeForm(Me)
        End If
    End Sub

    ''' <summary>
    ''' The value is ignored; the setter always redisplays mobjDataSet. The controls are cleared
    ''' first, so an empty table leaves a blank form, and with several rows the last one wins.
    ''' </summary>
    Private WriteOnly Property DataSet() As System.Data.DataSet
        Set(ByVal Value As System.Data.DataSet)
            Dim objData As TemplateDataSet.Template
            txtName.Text = vbNullString
            txtDescription.Text = vbNullString
            cboContext.SelectedIndex = 0
            tpeNotes.Data = Nothing
            For Each objData In mobjDataSet.Templates
                txtName.Text = objData.Code
                txtDescription.Text = objData.Description
                cboContext.Text = objData.Context
                tpeNotes.Data = objData.Notes
            Next objData
        End Set
    End Property

    ''' <summary>
    ''' The setter passes the incoming set to ReadExecute, keeps the result as a TemplateDataSet and
    ''' redisplays it. The getter returns the stored set, which IRecord_Refresh hands to
    ''' RefreshExecute.
    ''' </summary>
    Private Property IData_DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get
            Return (mobjDataSet)
        End Get
        Set(ByVal Value As System.Data.DataSet)

            mobjDataSet = CType(ReadExecute(False, 26, Value, _
                                                             26, 19, _
                                                             "", ""), HeroClass.TemplateDataSet)

            DataSet = Nothing
            DisplayAdjust()
        End Set
    End Property

    Private Sub IData_Clear() Implements HeroClass._Interface.IData.Clear

    End Sub

    ''' <summary>
    ''' Writes the control values into the first row of the given dataset, adding a row when the
    ''' table is empty. If the name, description and notes are all blank after right-trimming,
    ''' RejectChanges undoes these writes and removes an added row, so a blank form leaves no
    ''' pending changes. Context is not checked, so picking a context alone counts as no data.
    ''' </summary>
    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
        Dim blnContainsData As Boolean
        Dim objData As TemplateDataSet.Template
        Dim objDataSetNew As TemplateDataSet

        objDataSetNew = CType(objDataSet, TemplateDataSet)

        ' Under Option Strict Off the row count is used as a Boolean: any nonzero count is True.
        If objDataSetNew.Templates.Count Then
            objData = objDataSetNew.Templates(0)
        Else
            objData = objDataSetNew.Templates.NewTemplate
            objDataSetNew.Templates.AddTemplate(objData)
        End If

        blnContainsData = (Len(RTrim(txtName.Text)) <> 0) Or _
                          (Len(RTrim(txtDescription.Text)) <> 0) Or _
                          (Len(RTrim(tpeNotes.Data)) <> 0)

        objData.Code = RTrim(txtName.Text)
        objData.Description = RTrim(txtDescription.Text)
        objData.Context = cboContext.Text
        objData.Notes = tpeNotes.Data

        If blnContainsData = False Then
            objDataSetNew.RejectChanges()
        End If

    End Sub

    ''' <summary>
    ''' Works on a copy, so mobjDataSet keeps its stored values; the result is whatever
    ''' DataProcess.Compare reports for the edited copy.
    ''' </summary>
    Private Function IRecord_Compare() As Boolean Implements HeroClass._Interface.IRecord.Compare
        Dim objProcess As DataProcess

        mobjLoadDataSet = CType(mobjDataSet.Copy, TemplateDataSet)
        IData_LoadDataSet(mobjLoadDataSet)

        objProcess = New DataProcess
        IRecord_Compare = objProcess.Compare(mobjLoadDataSet)


    End Function

    Private Function IRecord_Delete() As Boolean Implements HeroClass._Interface.IRecord.Delete
        IRecord_Delete = DeleteExecute(mobjLoadDataSet, Me)
    End Function

    ''' <summary>
    ''' The loop keeps the code of the last row. With no rows or an empty code, the text is
    ''' "Template, New".
    ''' </summary>
    Private Function IRecord_Description() As String Implements HeroClass._Interface.IRecord.Description
        Dim objData As TemplateDataSet.Template
        Dim strCode As String

        For Each objData In mobjDataSet.Templates
            strCode = objData.Code
        Next

        If Len(strCode) = 0 Then
            strCode = "New"
        End If

        IRecord_Description = "Template, " & strCode
    End Function

    Private Function IRecord_FetchData(ByVal objDataRow As System.Data.DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements HeroClass._Interface.IRecord.FetchData

    End Function

    Private Function IRecord_OkCOpy() As Boolean Implements HeroClass._Interface.IRecord.OkCOpy
        IRecord_OkCOpy = True

    End Function

    Private Function IRecord_OkDelete() As Boolean Implements HeroClass._Interface.IRecord.OkDelete
        IRecord_OkDelete = OkDeleteExecute(mobjDataSet)

    End Function

    Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements HeroClass._Interface.IRecord.Print

    End Function

    ''' <summary>
    ''' On success, mobjDataSet takes what objDataSet holds after the call and the display is
    ''' adjusted. On failure the function keeps its default False and nothing changes.
    ''' </summary>
    Private Function IRecord_Save() As Boolean Implements HeroClass._Interface.IRecord.Save
        Dim objDataSet As System.Data.DataSet = mobjDataSet
        If WriteExecute(26, mobjLoadDataSet, Me, New FindTemplate, objDataSet, mblnOverRide, Nothing, 0, False, 0, Nothing, False) Then

            mobjDataSet = CType(objDataSet, TemplateDataSet)
            DisplayAdjust()
            IRecord_Save = True
        End If

    End Function

    ''' <summary>
    ''' Blanks only the name and swaps in an empty dataset; description, context and notes stay on
    ''' screen. Zero rows lets DisplayAdjust unlock name and context so the copy can get a new code.
    ''' </summary>
    Private Sub IRecord_Copy() Implements HeroClass._Interface.IRecord.Copy

        txtName.Text = ""

        mobjDataSet = New TemplateDataSet
        mobjDataSet.EnforceConstraints = False

        DisplayAdjust()
    End Sub

    Private Sub IRecord_Refresh() Implements HeroClass._Interface.IRecord.Refresh
        RefreshExecute(IData_DataSet, Me)
    End Sub

    ''' <summary>
    ''' Redisplays mobjDataSet, which discards any control edits not yet saved.
    ''' </summary>
    Private Sub IRecord_Undo() Implements HeroClass._Interface.IRecord.Undo
        DataSet = Nothing
        DisplayAdjust()
    End Sub

    Private Sub mnuNewTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Goes ahead only when ClosingForm returns False, the same result that lets the form
        ' close.
        If ClosingForm(Me) Then
        Else
            IData_Clear()
            IData_DataSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The dialog's DataSet is read only after OK, and only if ClosingForm returns False; the
    ''' dialog is disposed on every path.
    ''' </summary>
    Private Sub mnuOpenTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objForm As FindTemplate
        objForm = New FindTemplate
        objForm.Wild = True
        If objForm.ShowDialog() = DialogResult.OK Then
            System.Windows.Forms.Application.DoEvents()
            If ClosingForm(Me) Then
            Else
                System.Windows.Forms.Application.DoEvents()
                WaitCursor(True)
                IData_Clear()
                IData_DataSet = CType(objForm, HeroClass._Interface.IData).DataSet
                WaitCursor(False)
            End If
        End If
        objForm.Dispose()
    End Sub

    ''' <summary>
    ''' Name and context are editable only while no row is stored, so a loaded or saved template
    ''' keeps its code and context; description and notes stay editable.
    ''' </summary>
    Private Sub DisplayAdjust()
        RefreshTree(Me)

        lblName.Enabled = mobjDataSet.Templates.Count = 0

        txtName.Enabled = lblName.Enabled
        lblContext.Enabled = lblName.Enabled
        cboContext.Enabled = lblName.Enabled

    End Sub
End Class
