#Region "Imports"

Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices

Imports HeroClass

Imports Leadtools.Ocr
Imports PegasusImaging.WinForms.TwainPro4

#End Region
''' <summary>
''' Form for viewing and editing one attachment record, whose content is either one chosen file kept
''' as base64 text or a list of pages that are scanned images or OCR text. The DataSet setter fills
''' the controls from mobjDataSet. IData_LoadDataSet writes the controls back into a dataset.
''' IRecord_Compare puts that result into mobjLoadDataSet, which IRecord_Save and IRecord_Delete
''' then use. mobjLoadDataSet is only assigned in IRecord_Compare, so Save and Delete depend on
''' Compare having run first.
''' </summary>
Public Class Attachment
    Implements HeroClass._Interface.IData, HeroClass._Interface.IPatient, HeroClass._Interface.IRecord, HeroClass._Interface.ITwain

#Region "Form Control Variable Declarations"
    ''' <summary>
    ''' Passed to WriteExecute as its override flag when saving; no shown code assigns it.
    ''' </summary>
    Private mblnOverRide As Boolean

    ''' <summary>
    ''' The record as last read or written. The DataSet setter redisplays from it and
    ''' IRecord_Compare copies it. It is replaced by the ReadExecute result in the IData_DataSet
    ''' setter and by the written dataset after a successful save.
    ''' </summary>
    Private mobjDataSet As AttachmentDataSet
    ''' <summary>
    ''' Copy of mobjDataSet with the form's edits applied, built by IRecord_Compare and consumed by
    ''' save and delete.
    ''' </summary>
    Private mobjLoadDataSet As AttachmentDataSet

    ''' <summary>
    ''' Set to True only at the end of Attachment_Load. Until then the combo change handlers do
    ''' nothing, so filling the combos during Load does not open a TWAIN session.
    ''' </summary>
    Private mblnLoaded As Boolean
    ''' <summary>
    ''' Pixel width of the image currently shown, or 0 when none is shown. It is also used as the
    ''' registry value name for the zoomed display width, so each source width keeps its own zoom.
    ''' For example, a 1700-pixel-wide scan saves its display width under the value "1700".
    ''' </summary>
    Private mintImageWidth As Integer
    ''' <summary>
    ''' Whole content of the chosen file as base64. It is "" when there is no file and
    ''' "NoBase64Data" when reading failed; both are skipped by cmdView.
    ''' </summary>
    Private mstrBase64Data As String
    ''' <summary>
    ''' Per-user temp folder path ending in a backslash, set in Load; it holds viewed file copies
    ''' and the OCR recognition file.
    ''' </summary>
    Private mstrFilePath As String

    ''' <summary>
    ''' Selected patient, or Nothing; shaped by the DataSet setter or taken from FindPatient or the
    ''' IData_DataSet setter.
    ''' </summary>
    Private mobjPatientDataSet As PatientsDataSet
    ''' <summary>
    ''' Selected provider; it starts as HeroApplication.Provider unless the record has a stored
    ''' role.
    ''' </summary>
    Private mobjProviderDataSet As ProviderDataSet

    ''' <summary>
    ''' Lookup settings for the attachment type code, built in Load and shared by the type lookup
    ''' and the New/Open code menus.
    ''' </summary>
    Private mobjTypeLookUpInfo As HeroControl.LookUpInfo
    ''' <summary>
    ''' Chosen type code, or Nothing when no type is set; DisplayType shows its last Codes row.
    ''' </summary>
    Private mobjTypeDataSet As CodeDataSet

    ''' <summary>
    ''' Page list where each entry is an Image or a String; nudPage value n shows entry n-1, and
    ''' value 0 means no page.
    ''' </summary>
    Private mobjDatas As ArrayList
#End Region
#Region "Form Constant Variable Declarations"
    ''' <summary>
    ''' Default combo indexes: status and priority are set from them before the stored codes are
    ''' applied, and resolution and pixel type are used when the registry has no saved index.
    ''' </summary>
    Private Const DefaultIndexStatus As Integer = 0
    Private Const DefaultIndexPriority As Integer = 1
    Private Const DefaultIndexResolution As Integer = 3
    Private Const DefaultIndexPixel As Integer = 1

    Private Const InsetLabel As Integer = 6
    ''' <summary>
    ''' Right-hand margin kept by Attachment_Resize when stretching fields to the client width.
    ''' </summary>
    Private Const InsetText As Integer = 6

    ''' <summary>
    ''' In ExecuteOcr, a line whose character counter exceeds this value at its line break gets an
    ''' extra blank line after it.
    ''' </summary>
    Private Const CountCharParagraph As Integer = 50

    ''' <summary>
    ''' Registry value names under which the chosen resolution and pixel combo indexes are
    ''' remembered.
    ''' </summary>
    Private Const IndexResolution As String = "IndexResolution"
    Private Const IndexPixel As String = "IndexPixel"

    ''' <summary>
    ''' Registry value holding the "show scanner interface" checkbox state.
    ''' </summary>
    Private Const UserInterface As String = "UserInterface"


    ''' <summary>
    ''' Recognition data file for the OCR engine, placed in the temp folder and deleted before each
    ''' run.
    ''' </summary>
    Private Const RecognitionFileName As String = "$$$.rdf"

#End Region
#Region "Form Enumerations"
    ''' <summary>
    ''' Button positions in tlbMain; the separators take indexes 2 and 5, so this order must match
    ''' the toolbar's button order exactly.
    ''' </summary>
    Private Enum ToolBarIndex
        NewAttachment
        OpenAttachment
        Separator0
        Save
        SaveAndClose
        Separator1
        Patient
    End Enum
#End Region
#Region "Control Property Methods"
    ''' <summary>
    ''' CreateSubKey opens the per-user key for this user and form, creating it if missing. Each
    ''' access returns a new handle, which is why every caller wraps it in Using.
    ''' </summary>
    Private ReadOnly Property RegistryKey() As Microsoft.Win32.RegistryKey
        Get
            RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\FormLayout\" & Proxy.User & "\" & Me.Name)
        End Get
    End Property

    ''' <summary>
    ''' Opens the machine-wide settings key read-only; it is used to read the SiteNo value for new
    ''' site rows.
    ''' </summary>
    Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            RegistryKeyLocalMachine = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property
#End Region
#Region "Control Event Methods"
    ''' <summary>
    ''' Maps the clicked button's index onto ToolBarIndex; separators match no case and do nothing.
    ''' </summary>
    Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick

        Select Case tlbMain.Buttons.IndexOf(e.Button)
            Case ToolBarIndex.NewAttachment
                Call mnuNewAttachment_Click(Me, Nothing)
            Case ToolBarIndex.OpenAttachment
                Call mnuOpenCode_Click(Me, Nothing)
            Case ToolBarIndex.Save
                Call Save()
            Case ToolBarIndex.SaveAndClose
                Call SaveAndClose()
            Case ToolBarIndex.Patient
                Call mnuPatient_Click(Me, Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' After load, a resolution change opens a TWAIN session and applies it. If that succeeds, the
    ''' pixel type is reapplied on the same session without opening another.
    ''' </summary>
    Private Sub cboResolution_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboResolution.SelectedIndexChanged
        If mblnLoaded Then
            If SetResolution(True) Then Call SetPixel(False)
        End If
    End Sub
    ''' <summary>
    ''' Mirror of the resolution handler: apply the pixel type with a new session, then reapply the
    ''' resolution on success.
    ''' </summary>
    Private Sub cboPixel_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboPixel.SelectedIndexChanged
        If mblnLoaded Then
            If SetPixel(True) Then Call SetResolution(False)
        End If
    End Sub

    ''' <summary>
    ''' Persisted here and read back in cmdClear_Click.
    ''' </summary>
    Private Sub chkInterface_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkInterface.Click
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            objKey.SetValue(UserInterface, chkInterface.Checked)
        End Using
    End Sub

    ''' <summary>
    ''' Resets the content to an empty state where both scanning and file selection are allowed.
    ''' Saved combo and checkbox choices are restored from the registry.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClear.Click
        Call EnableTwain(True)
        Call EnableFile(True)

        mobjDatas = New ArrayList

        Call EnableTools(True)
        ' Collapses the picture and hides the notes, then recomputes the tools. With the list now
        ' empty, this leaves zoom and OCR disabled despite the EnableTools(True) above.
        Call AdjustData(Nothing)

        ' Setting Value to 0 fires nudPage_ValueChanged, which finds no page and shows nothing.
        nudPage.Value = 0
        nudPage.Maximum = 0

        ' While mblnLoaded is False, as during Load, the index changes this causes do not reach
        ' the scanner.
        Call ResolutionAndPixel()

        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            ' The Boolean was stored as text by chkInterface_Click and is converted back on
            ' assignment.
            If Not (objKey.GetValue(UserInterface) Is Nothing) Then chkInterface.Checked = objKey.GetValue(UserInterface)
        End Using

        mstrBase64Data = ""
        lblFileName.Text = ""
    End Sub

    ''' <summary>
    ''' Reads a user-chosen file completely into mstrBase64Data and disables the scan controls,
    ''' since an attachment holds either a file or scanned pages. The sentinel is set before
    ''' reading. A failed read therefore leaves "NoBase64Data" and clears fileName, so the label
    ''' becomes empty.
    ''' </summary>
    Private Sub cmdFileName_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFileName.Click
        Dim objFile As FileStream

        Dim objOpenFile As OpenFileDialog = New OpenFileDialog
        Dim fileName As String

        With objOpenFile
            .Filter = "All files (*.*)|*.*"

            If .ShowDialog() = DialogResult.OK Then
                Call EnableTwain(False)

                fileName = .FileName
                mstrBase64Data = "NoBase64Data"

                Try
                    objFile = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                    ' VB array bounds are inclusive, so a 10-byte file gives New Byte(9), which
                    ' holds exactly 10 bytes.
                    Dim buffer As Byte() = New Byte(objFile.Length - 1) {}
                    ' A single Read call is relied on to fill the whole buffer.
                    objFile.Read(buffer, 0, objFile.Length) '// FileStream.Read to read the data and place it in the buffer.
                    mstrBase64Data = Convert.ToBase64String(buffer) '// Base64 encode the buffer.
                Catch
                    fileName = ""
                Finally
                    If Not (objFile Is Nothing) Then Call objFile.Close()
                End Try

                ' Keeps only the text after the last backslash. For "C:\docs\scan.pdf", InStrRev
                ' returns 8 and Mid from 9 gives "scan.pdf". An empty fileName yields "".
                Me.lblFileName.Text = Mid(fileName, InStrRev(fileName, "\") + 1)
            End If
        End With

        objOpenFile.Dispose()
    End Sub


    ''' <summary>
    ''' Shrinks the picture by 10 percent, for example from 500 to 450 pixels wide; the Double
    ''' result is rounded back to Integer.
    ''' </summary>
    Private Sub cmdMinus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdMinus.Click
        picMain.Width = picMain.Width * 90 / 100
        picMain.Height = picMain.Height * 90 / 100

        ' A width of 0 means no image is shown, so no zoom is remembered.
        If (picMain.Width <> 0) Then
            Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
                ' Stored under the source image width so that AdjustData restores this zoom for
                ' images of the same width.
                objKey.SetValue(mintImageWidth, picMain.Width)
            End Using
        End If
    End Sub


    ''' <summary>
    ''' Runs OCR on the current page. The Try catches errors in picking the page, such as page 0
    ''' giving index -1 or a page that is already text and cannot be passed as an Image. Errors
    ''' inside the OCR run are reported by ExecuteOcr itself.
    ''' </summary>
    Private Sub cmdOcr_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOcr.Click
        Dim objForm As Ocr
        Dim strData As String

        Try
            strData = ExecuteOcr(mobjDatas(nudPage.Value - 1))
        Catch objException As Exception
            MsgBox(objException.Message, MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End Try

        objForm = New Ocr
        objForm.Data = strData

        ' On OK the page's image is replaced by the recognized text, so from then on the page is a
        ' String shown in txtNotes and is saved with the IsStringData prefix.
        If objForm.ShowDialog(Me) = DialogResult.OK Then
            mobjDatas(nudPage.Value - 1) = strData
            Call AdjustData(strData)
        End If

        objForm.Dispose()
    End Sub

    ''' <summary>
    ''' Grows the picture by the inverse factor, for example from 450 back to 500 pixels wide, and
    ''' remembers the width as cmdMinus_Click does.
    ''' </summary>
    Private Sub cmdPlus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPlus.Click
        picMain.Width = picMain.Width * 100 / 90
        picMain.Height = picMain.Height * 100 / 90

        If (picMain.Width <> 0) Then
            Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
                objKey.SetValue(mintImageWidth, picMain.Width)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' On OK the dialog's dataset becomes the selected patient; IData_LoadDataSet later turns it
    ''' into attachment patient rows.
    ''' </summary>
    Private Sub cmdPatient_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPatient.Click
        Dim objFindPatient As FindPatient = New FindPatient

        If objFindPatient.ShowDialog(Me) = DialogResult.OK Then
            mobjPatientDataSet = CType(objFindPatient, HeroClass._Interface.IData).DataSet

            Call DisplayPatient()
        End If

        objFindPatient.Dispose()
    End Sub

    ''' <summary>
    ''' The current provider dataset is handed to the dialog as its starting point. On OK the result
    ''' replaces it and is shown in lblProvider.
    ''' </summary>
    Private Sub cmdProvider_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdProvider.Click
        Dim objFindProvider As FindProvider = New FindProvider

        objFindProvider.ProviderOnly = True
        objFindProvider.Wild = True
        objFindProvider.Referred = True
        CType(objFindProvider, HeroClass._Interface.IData).DataSet = mobjProviderDataSet

        If objFindProvider.ShowDialog(Me) = DialogResult.OK Then
            mobjProviderDataSet = CType(objFindProvider, HeroClass._Interface.IData).DataSet

            Call DisplayProvider(mobjProviderDataSet, False)
        End If

        objFindProvider.Dispose()
    End Sub
    ''' <summary>
    ''' Only the referring provider's display text is kept, written into txtSource; its dataset is
    ''' not stored.
    ''' </summary>
    Private Sub cmdRefer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRefer.Click
        Dim objDataSet As ProviderDataSet
        Dim objFindProvider As FindProvider = New FindProvider

        objFindProvider.ProviderOnly = True
        objFindProvider.Refering = True

        If objFindProvider.ShowDialog(Me) = DialogResult.OK Then
            objDataSet = CType(objFindProvider, HeroClass._Interface.IData).DataSet

            Call DisplayProvider(objDataSet, True)
        End If

        objFindProvider.Dispose()
    End Sub

    ''' <summary>
    ''' Registers this form as the TWAIN receiver so that ITwain_Notify gets each scanned page.
    ''' DoEvents lets the cleared display repaint before the session starts. Without the scanner's
    ''' own interface, the combo settings are applied first. Any error ends the scan silently.
    ''' </summary>
    Private Sub cmdScan_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdScan.Click
        Try
            HeroApplication.TwainNotify = Me

            HeroApplication.Twain.ShowUI = chkInterface.Checked

            Call AdjustData(Nothing)
            Call Application.DoEvents()

            If Not chkInterface.Checked Then
                If SetResolution(True) Then Call SetPixel(False)
            End If

            HeroApplication.Twain.StartSession()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' After choosing a source, reloads the saved combo indexes and reapplies them by calling both
    ''' change handlers, which act only once mblnLoaded is set.
    ''' </summary>
    Private Sub cmdSource_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSource.Click
        Try
            HeroApplication.Twain.SelectSource()
        Catch
        End Try

        Call ResolutionAndPixel()

        Call cboResolution_SelectedIndexChanged(Me, Nothing)
        Call cboPixel_SelectedIndexChanged(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Writes the stored file content to the temp folder under its displayed name and opens it with
    ''' its associated application. The copy is then marked read-only and hidden, which is the
    ''' attribute set CleanTempFolder searches for when deleting leftovers.
    ''' </summary>
    Private Sub cmdView_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdView.Click
        Dim objFile As FileStream
        Dim strPath As String = mstrFilePath & Path.GetFileName(Me.lblFileName.Text)

        ' Runs only when real content exists, skipping both "" and the "NoBase64Data" sentinel;
        ' the attribute change below still runs and its errors are ignored.
        If Not (Len(mstrBase64Data) = 0) And Not (mstrBase64Data = "NoBase64Data") Then
            Try
                ' Removes earlier viewed copies before writing a new one.
                Call CleanTempFolder()

                Dim decodedBuffer() As Byte
                decodedBuffer = Convert.FromBase64String(mstrBase64Data) '// Convert Base64 back to a byte array.

                objFile = New FileStream(strPath, FileMode.Create, FileAccess.Write)
                objFile.Write(decodedBuffer, 0, (decodedBuffer.Length)) '// Write the converted byte array

                Call Process.Start(strPath)
            Finally
                If Not (objFile Is Nothing) Then Call objFile.Close()
            End Try
        End If

        Try
            ' The attribute flags are distinct bits, so adding them combines them.
            Call SetAttr(strPath, FileAttribute.ReadOnly + FileAttribute.Hidden)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking the patient label opens the selected patient's form.
    ''' </summary>
    Private Sub lblPatient_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lblPatient.DoubleClick
        Call mnuPatient_Click(Me, Nothing)
    End Sub


    ''' <summary>
    ''' Shows page n, which is list entry n-1. Value 0 or a value beyond the list leaves objData as
    ''' Nothing, so the display is cleared.
    ''' </summary>
    Private Sub nudPage_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudPage.ValueChanged
        Dim objData As Object

        If Not (mobjDatas Is Nothing) Then
            If Not (nudPage.Value = 0) And Not (nudPage.Value > mobjDatas.Count) Then
                objData = mobjDatas(nudPage.Value - 1)
            End If

            Call AdjustData(objData)
        End If
    End Sub


    ''' <summary>
    ''' The notes height is restored from this value in Attachment_Load.
    ''' </summary>
    Private Sub splHorizontal_SplitterMoved(ByVal sender As Object, ByVal e As SplitterEventArgs) Handles splHorizontal.SplitterMoved
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            objKey.SetValue("NotesHeight", tpeNotes.Height)
        End Using
    End Sub


    ''' <summary>
    ''' DisplayType rewrites the text from mobjTypeDataSet, so the field shows only the chosen code.
    ''' Its equality check stops the resulting TextChanged from recursing.
    ''' </summary>
    Private Sub txtType_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtType.TextChanged
        Call DisplayType()
    End Sub
    ''' <summary>
    ''' Opens the type code lookup seeded with the current choice. On OK the dialog's description is
    ''' copied into every code row before display.
    ''' </summary>
    Private Sub txtType_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txtType.DoubleClick
        Dim objItem As CodeDataSet.Code
        Dim objForm As HeroClass._Interface.ILookUp = New LookUpCode

        CType(objForm, LookUpCode).Wild = True
        CType(objForm, HeroClass._Interface.IData).DataSet = mobjTypeDataSet
        objForm.LookUpInfo = mobjTypeLookUpInfo

        If CType(objForm, Form).ShowDialog(Me) = DialogResult.OK Then
            mobjTypeDataSet = CType(objForm, HeroClass._Interface.IData).DataSet

            If Not (mobjTypeDataSet Is Nothing) Then
                For Each objItem In mobjTypeDataSet.Codes
                    objItem.Description = objForm.Description
                Next
            End If

            Call DisplayType()
        End If

        CType(objForm, Form).Dispose()
    End Sub
    ''' <summary>
    ''' Delete does not raise KeyPress, so it is routed to the lookup here as well.
    ''' </summary>
    Private Sub txtType_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtType.KeyDown
        If e.KeyCode = Keys.Delete Then
            Call txtType_DoubleClick(sender, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Any typed character opens the lookup and is discarded, so the type can only be set through
    ''' the lookup.
    ''' </summary>
    Private Sub txtType_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtType.KeyPress
        Call txtType_DoubleClick(sender, Nothing)
        e.Handled = True
    End Sub
#End Region

#Region "Form Custom Methods"
    ''' <summary>
    ''' Displays one page. An Image is drawn at its remembered or default width with proportional
    ''' height. A String is shown in txtNotes with the picture collapsed. Nothing hides both and
    ''' resets mintImageWidth to 0. Any other object type changes only the tool state.
    ''' </summary>
    Private Sub AdjustData(ByVal objData As Object)
        Dim objImage As Image
        Dim intWidth As Integer

        If Not (objData Is Nothing) Then
            If TypeOf objData Is Image Then
                txtNotes.Visible = False

                objImage = objData

                mintImageWidth = objImage.Width
                intWidth = DefaultImageWidth

                Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
                    ' The value name is the image's source width, as written by the zoom buttons.
                    If Not (objKey.GetValue(mintImageWidth) Is Nothing) Then intWidth = objKey.GetValue(mintImageWidth)
                End Using

                picMain.Width = intWidth
                ' Keeps the aspect ratio. For example, a 1700x2200 image at width 850 gets height
                ' 850 * 2200 / 1700 = 1100.
                picMain.Height = (intWidth * objImage.Height) / objImage.Width
                picMain.Image = objImage
            ElseIf TypeOf objData Is String Then
                txtNotes.Text = objData
                txtNotes.Visible = True

                picMain.Width = 0
                picMain.Height = 0
            End If
        Else
            txtNotes.Visible = False

            mintImageWidth = 0
            picMain.Width = 0
            picMain.Height = 0
        End If

        ' Zoom and OCR end up enabled only when the shown page is an image.
        Call EnableTools()
    End Sub


    ''' <summary>
    ''' Deletes every file Dir returns from the temp folder. Attributes are reset to Normal first so
    ''' Kill can remove read-only or hidden copies. A file that cannot be deleted, such as one still
    ''' open in a viewer, gets read-only and hidden back so a later call finds it again.
    ''' </summary>
    Private Sub CleanTempFolder()
        Dim strFile As String = Dir(mstrFilePath & "*.*", FileAttribute.ReadOnly + FileAttribute.Hidden)

        Do Until Len(strFile) = 0
            Try
                Call SetAttr(mstrFilePath & strFile, FileAttribute.Normal)

                Call Kill(mstrFilePath & strFile)
            Catch
                Call SetAttr(mstrFilePath & strFile, FileAttribute.ReadOnly + FileAttribute.Hidden)
            End Try

            ' Dir with no arguments continues the same listing; it returns "" when finished, which
            ' ends the loop.
            strFile = Dir()
        Loop
    End Sub

    ''' <summary>
    ''' Builds the patient label as "Last, First", then each birth date other than the excluded
    ''' literal, then each HealthNo identifier, joined by " - ". When several name rows exist, the
    ''' last one wins.
    ''' </summary>
    Private Sub DisplayPatient()
        Dim strName As String

        If Not (mobjPatientDataSet Is Nothing) Then
            For Each objName As PatientsDataSet.Name In mobjPatientDataSet.Names
                strName = objName.LastName & ", " & objName.FirstName
            Next
            For Each objPatient As PatientsDataSet.Patient In mobjPatientDataSet.Patients
                If (objPatient.BirthDate <> #12/30/1899#) Then
                    strName = strName & " - " & CStr(objPatient.BirthDate)
                End If
            Next
            ' The first child relation of PatientIDs is the one used to reach each ID's
            ' PatientIDType rows.
            Dim objParentRelation As System.Data.DataRelation = mobjPatientDataSet.PatientIDs.ChildRelations.Item(0)
            For Each objPatientID As PatientsDataSet.PatientID In mobjPatientDataSet.PatientIDs
                For Each objRow As PatientsDataSet.PatientIDType In objPatientID.GetChildRows(objParentRelation)
                    If objRow.Code = "HealthNo" Then
                        strName = strName & " - " & objPatientID.Identifier
                    End If
                Next
            Next
        End If

        Me.lblPatient.Text = strName
    End Sub
    ''' <summary>
    ''' Formats a provider as "Last, First" followed by " - identifier" for each RoleID. The text
    ''' goes to lblProvider, or to txtSource for a referring provider.
    ''' </summary>
    Private Sub DisplayProvider(ByRef objDataSet As ProviderDataSet, ByVal blnRefering As Boolean)
        Dim strName As String = ""

        If Not (objDataSet Is Nothing) Then
            For Each objName As ProviderDataSet.Name In objDataSet.Names
                strName = objName.LastName & ", " & objName.FirstName
            Next
            For Each objRoleID As ProviderDataSet.RoleID In objDataSet.RoleIDs
                strName = strName & " - " & objRoleID.Identifier
            Next
        End If

        If Not blnRefering Then
            lblProvider.Text = strName
        Else
            txtSource.Text = strName
        End If
    End Sub
    ''' <summary>
    ''' Shows "Code - Description", or only the code when the description is empty, taken from the
    ''' last Codes row. It shows empty text when no type is set.
    ''' </summary>
    Private Sub DisplayType()
        Dim strText As String

        If Not (mobjTypeDataSet Is Nothing) Then
            For Each objRow As CodeDataSet.Code In mobjTypeDataSet.Codes
                strText = objRow.Code

                If Len(objRow.Description) <> 0 Then strText = strText & " - " & objRow.Description
            Next
        End If

        ' Set only when it differs, so the TextChanged it raises does not come back here again.
        If txtType.Text <> strText Then txtType.Text = strText
    End Sub

    ''' <summary>
    ''' Enables or disables the file-mode buttons; OCR is toggled too, but EnableTools later
    ''' recomputes it from the current page.
    ''' </summary>
    Private Sub EnableFile(ByVal blnEnable As Boolean)
        Me.cmdView.Enabled = blnEnable
        Me.cmdFileName.Enabled = blnEnable

        Me.cmdOcr.Enabled = blnEnable
    End Sub
    ''' <summary>
    ''' Zoom and OCR are enabled when forced, or when the current page exists and is an Image. The
    ''' plain And evaluates both bounds, while AndAlso keeps the list from being indexed at page 0.
    ''' For example, page 2 of 3 holding an image enables them, and page 0 disables them.
    ''' </summary>
    Private Sub EnableTools(Optional ByVal blnEnable As Boolean = False)
        Dim blnEnableTools As Boolean = (nudPage.Value <> 0 And nudPage.Value - 1 < mobjDatas.Count) AndAlso (TypeOf mobjDatas(nudPage.Value - 1) Is Image)

        Me.cmdPlus.Enabled = blnEnable Or blnEnableTools
        Me.cmdMinus.Enabled = blnEnable Or blnEnableTools

        Me.cmdOcr.Enabled = blnEnable Or blnEnableTools
    End Sub
    ''' <summary>
    ''' Switches every scanning and page control together; DataSet uses it to lock scanning when the
    ''' record holds a file.
    ''' </summary>
    Private Sub EnableTwain(ByVal blnEnable As Boolean)
        Me.cmdMinus.Enabled = blnEnable
        Me.cmdPlus.Enabled = blnEnable

        Me.nudPage.Enabled = blnEnable
        Me.cmdScan.Enabled = blnEnable

        Me.cmdOcr.Enabled = blnEnable

        Me.cmdSource.Enabled = blnEnable

        Me.cboResolution.Enabled = blnEnable
        Me.cboPixel.Enabled = blnEnable

        Me.chkInterface.Enabled = blnEnable
    End Sub

    ''' <summary>
    ''' Runs OCR on one image and returns the recognized text with paragraph spacing added. Any
    ''' failure is shown in a message box and leaves the text gathered so far, possibly empty. The
    ''' engine is shut down in every case.
    ''' </summary>
    Private Function ExecuteOcr(ByVal objImage As Image) As String
        Dim objRasterOcr As RasterOcr
        Dim strText As String
        Dim strResult As String
        Dim strChar As String
        Dim intParagraph As Integer

        Dim intCount As Integer

        Try
            ' Lets the form repaint before the wait cursor and the long recognition step.
            Application.DoEvents()
            Call WaitCursor(True)

            objRasterOcr = New RasterOcr

            objRasterOcr.StartUp()

            objRasterOcr.SpellLanguageID = RasterOcrLanguage.English
            objRasterOcr.EnableSubSystem = True
            objRasterOcr.EnableCorrection = True
            objRasterOcr.AddPage(New Leadtools.RasterImage(objImage), -1)

            Try
                ' Removes a stale recognition file from an earlier run; a missing file raises an
                ' error that is ignored.
                Kill(mstrFilePath & RecognitionFileName)
            Catch
            End Try

            objRasterOcr.RecognitionDataFileName = mstrFilePath & RecognitionFileName

            ' Recognizes one page starting at index 0, the page just added, then removes it from
            ' the engine.
            objRasterOcr.Recognize(0, 1)
            objRasterOcr.RemovePage(0)

            strResult = objRasterOcr.SaveResultsToMemory()

            ' Each Chr(21) in the result becomes a period, and line breaks are reduced to single
            ' CR characters so the loop below can test one character.
            strResult = Replace(strResult, Chr(21), ".")
            strResult = Replace(strResult, vbCrLf, vbCr)

            ' Copies the text character by character and adds a blank line after long lines. The
            ' counter is 1 right after a CR, so a later line needs 50 or more characters while the
            ' first line needs 51 or more.
            For intCount = 1 To Len(strResult)
                strChar = Mid(strResult, intCount, 1)
                strText = strText & strChar

                If strChar = vbCr Then
                    If intParagraph > CountCharParagraph Then
                        strText = strText & vbCr
                    End If

                    intParagraph = 0
                End If
                intParagraph = intParagraph + 1
            Next

            ' Converts the CR breaks back to CRLF for display in a text box.
            strText = Replace(strText, vbCr, vbCrLf)
        Catch objException As Exception
            MsgBox(objException.Message, MsgBoxStyle.Exclamation, Me.Text)
        Finally
            Call WaitCursor(False)

            Try
                If Not (objRasterOcr Is Nothing) Then Call objRasterOcr.ShutDown()
            Catch
            End Try
        End Try

        ExecuteOcr = strText
    End Function

    ''' <summary>
    ''' Selects the saved resolution and pixel indexes, or indexes 3 and 1 when nothing is saved.
    ''' The selection fires the change handlers, which act only after load.
    ''' </summary>
    Private Sub ResolutionAndPixel()
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            cboResolution.SelectedIndex = objKey.GetValue(IndexResolution, DefaultIndexResolution)
        End Using
        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            cboPixel.SelectedIndex = objKey.GetValue(IndexPixel, DefaultIndexPixel)
        End Using
    End Sub

    ''' <summary>
    ''' Applies the selected resolution as one value to both the X and Y capabilities, for example
    ''' combo text "300" sends 300.0. It returns False when nothing is selected, when either
    ''' capability is unsupported or when anything throws. On False the selection is cleared and the
    ''' combo disabled. The index is saved to the registry before support is checked.
    ''' </summary>
    Private Function SetResolution(ByVal blnOpenSession As Boolean) As Boolean
        Dim blnChange As Boolean

        Try
            If cboResolution.SelectedIndex >= 0 Then
                blnChange = True

                If blnOpenSession Then HeroApplication.Twain.OpenSession()

                Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
                    objKey.SetValue(IndexResolution, cboResolution.SelectedIndex)
                End Using

                Twain.Capability = tagenumCapability.ICAP_XRESOLUTION
                If Twain.CapSupported Then
                    Twain.CapTypeOut = tagenumCapType.TWON_ONEVALUE
                    Twain.CapValueOut = CSng(cboResolution.Text)
                    Twain.SetCapOut()
                Else
                    blnChange = False
                End If

                Twain.Capability = tagenumCapability.ICAP_YRESOLUTION
                If Twain.CapSupported Then
                    Twain.CapTypeOut = tagenumCapType.TWON_ONEVALUE
                    Twain.CapValueOut = CSng(cboResolution.Text)
                    Twain.SetCapOut()
                Else
                    blnChange = False
                End If
            End If
        Catch
            blnChange = False
        End Try

        ' Clearing the selection fires the change handler again, but that call sees index -1 and
        ' returns False without another change, so it does not loop.
        If Not blnChange Then cboResolution.SelectedIndex = -1

        cboResolution.Enabled = blnChange
        SetResolution = blnChange
    End Function
    ''' <summary>
    ''' Applies the selected pixel type. The combo index itself is sent as the TWAIN pixel type
    ''' code, so the list order must follow that numbering. Failure handling matches SetResolution.
    ''' </summary>
    Private Function SetPixel(ByVal blnOpenSession As Boolean) As Boolean
        Dim blnChange As Boolean

        Try
            If cboPixel.SelectedIndex >= 0 Then
                blnChange = True

                If blnOpenSession Then HeroApplication.Twain.OpenSession()

                Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
                    objKey.SetValue(IndexPixel, cboPixel.SelectedIndex)
                End Using

                Twain.Capability = tagenumCapability.ICAP_PIXELTYPE
                If Twain.CapSupported Then
                    Twain.CapTypeOut = tagenumCapType.TWON_ONEVALUE
                    Twain.CapValueOut = CSng(cboPixel.SelectedIndex)
                    Twain.SetCapOut()
                Else
                    blnChange = False
                End If
            End If
        Catch
            blnChange = False
        End Try

        If Not blnChange Then cboPixel.SelectedIndex = -1

        cboPixel.Enabled = blnChange
        SetPixel = blnChange
    End Function

    ''' <summary>
    ''' Rebuilds every control from mobjDataSet; the assigned value is not read. Fields are first
    ''' reset to today's dates and empty text. Each attachment row then chooses file mode or scan
    ''' mode by whether FileName is set. Its items fill mstrBase64Data or the page list, and the
    ''' patient, provider, type, status and priority displays are rebuilt after that.
    ''' </summary>
    Private WriteOnly Property DataSet() As System.Data.DataSet
        Set(ByVal objDataSet As System.Data.DataSet)
            dtpCreateDate.Value = Today
            dtpReceiveDate.Value = Today
            txtSource.Text = ""
            txtDescription.Text = ""
            tpeNotes.Data = ""
            lblFileName.Text = ""
            mstrBase64Data = ""

            Call AdjustData(Nothing)

            mobjDatas = New ArrayList

            ' The fourth child relation of Attachments is the one used to reach AttachmentItem
            ' rows.
            Dim objChildRelation As System.Data.DataRelation = mobjDataSet.Attachments.ChildRelations.Item(3)

            For Each objAttachment As AttachmentDataSet.Attachment In mobjDataSet.Attachments
                Call EnableTwain(Len(objAttachment.FileName) = 0)
                Call EnableFile(Len(objAttachment.FileName) <> 0)

                dtpCreateDate.Value = objAttachment.CreateDate
                dtpReceiveDate.Value = objAttachment.ReceiveDate
                txtSource.Text = objAttachment.Source
                txtDescription.Text = objAttachment.Description
                tpeNotes.Data = objAttachment.Notes
                lblFileName.Text = objAttachment.FileName

                For Each objRow As AttachmentDataSet.AttachmentItem In objAttachment.GetChildRows(objChildRelation)
                    ' Items written with the sentinel by IData_LoadDataSet are skipped.
                    If objRow.Base64Data <> "NoBase64Data" Then
                        Dim objImage As System.Drawing.Image

                        ' In file mode the item holds the whole file; if several items exist, the
                        ' last one's data is kept.
                        If Len(lblFileName.Text) <> 0 Then
                            mstrBase64Data = objRow.Base64Data
                        Else
                            '
                            ' Check to see if image or string data.
                            If Mid(objRow.Base64Data, 1, Len("IsStringData")) <> "IsStringData" Then
                                Dim byteData() As Byte = Convert.FromBase64String(objRow.Base64Data)
                                Dim objMemoryData As New MemoryStream

                                objMemoryData.Write(byteData, 0, byteData.Length)
                                objMemoryData.Position = 0
                                ' The memory stream is left open because a Bitmap built from a
                                ' stream needs that stream for its lifetime.
                                objImage = New Bitmap(objMemoryData)

                                mobjDatas.Add(objImage)
                            Else
                                ' String data: remove the IsStringData prefix and turn "/r/n" back into CRLF.
                                mobjDatas.Add(Replace(Mid(objRow.Base64Data, Len("IsStringData") + 1), "/r/n", vbCrLf))
                            End If
                        End If
                    End If
                Next
            Next
            ' Maximum is set before Value so Value is not clamped. Setting Value to 1 shows page 1
            ' through ValueChanged. The explicit AdjustData below covers the case where Value was
            ' already 1 and no event fires.
            nudPage.Maximum = mobjDatas.Count
            nudPage.Value = IIf(mobjDatas.Count = 0, 0, 1)

            If mobjDatas.Count <> 0 Then Call AdjustData(mobjDatas(0))

            ' Rebuilds a PatientsDataSet with constraints off from the first stored patient: one
            ' Patient, a LocalGuid ID with its site, one extra ID per HealthNo, and one Name. This
            ' is the shape DisplayPatient and IData_LoadDataSet read.
            mobjPatientDataSet = Nothing

            If mobjDataSet.Patients.Count <> 0 Then
                mobjPatientDataSet = New PatientsDataSet
                mobjPatientDataSet.EnforceConstraints = False

                Dim objPatient As PatientsDataSet.Patient

                objPatient = mobjPatientDataSet.Patients.NewPatient
                mobjPatientDataSet.Patients.AddPatient(objPatient)

                Dim objRow As AttachmentDataSet.Patient = mobjDataSet.Patients(0)

                objPatient.BirthDate = objRow.BirthDate

                Dim objPatientId As PatientsDataSet.PatientID

                objPatientId = mobjPatientDataSet.PatientIDs.NewPatientID
                objPatientId.SetParentRow(objPatient)
                mobjPatientDataSet.PatientIDs.AddPatientID(objPatientId)

                Dim objPatientIDType As PatientsDataSet.PatientIDType

                objPatientIDType = mobjPatientDataSet.PatientIDTypes.NewPatientIDType
                objPatientIDType.SetParentRow(objPatientId)
                mobjPatientDataSet.PatientIDTypes.AddPatientIDType(objPatientIDType)

                objPatientIDType.Code = "LocalGuid"

                Dim objPatientIDSite As PatientsDataSet.PatientIDSite

                objPatientIDSite = mobjPatientDataSet.PatientIDSites.NewPatientIDSite
                objPatientIDSite.SetParentRow(objPatientId)
                mobjPatientDataSet.PatientIDSites.AddPatientIDSite(objPatientIDSite)

                objPatientIDSite.Universe = "SITENO"

                Dim objParentRelation As System.Data.DataRelation
                Dim objSiteRelation As System.Data.DataRelation
                Dim objNameSpace As System.Data.DataRelation

                ' Relation indexes used: Patients child 0 leads to IDs and child 1 to names;
                ' PatientIDs child 1 leads to ID types and child 2 to sites.
                objParentRelation = mobjDataSet.Patients.ChildRelations.Item(0)

                objNameSpace = mobjDataSet.PatientIDs.ChildRelations.Item(1)
                objSiteRelation = mobjDataSet.PatientIDs.ChildRelations.Item(2)

                For Each objLoadPatientID As AttachmentDataSet.PatientID In objRow.GetChildRows(objParentRelation)
                    For Each objRow2 As AttachmentDataSet.PatientIDType In objLoadPatientID.GetChildRows(objNameSpace)
                        ' The LocalGuid identifier fills the prepared ID, and the site namespace
                        ' comes from the last PatientSite row.
                        If objRow2.Code = "LocalGuid" Then
                            objPatientId.Identifier = objLoadPatientID.Identifier
                            For Each objRow3 As AttachmentDataSet.PatientSite In objLoadPatientID.GetChildRows(objSiteRelation)
                                objPatientIDSite._NameSpace = objRow3._NameSpace
                            Next
                        End If

                        ' Each HealthNo identifier gets its own ID row, which DisplayPatient
                        ' appends to the label.
                        If objRow2.Code = "HealthNo" Then
                            Dim objPatientId2 As PatientsDataSet.PatientID

                            objPatientId2 = mobjPatientDataSet.PatientIDs.NewPatientID
                            objPatientId2.SetParentRow(objPatient)
                            mobjPatientDataSet.PatientIDs.AddPatientID(objPatientId2)

                            Dim objPatientIDType2 As PatientsDataSet.PatientIDType

                            objPatientIDType2 = mobjPatientDataSet.PatientIDTypes.NewPatientIDType
                            objPatientIDType2.SetParentRow(objPatientId2)
                            mobjPatientDataSet.PatientIDTypes.AddPatientIDType(objPatientIDType2)

                            objPatientIDType2.Code = "HealthNo"


                            objPatientId2.Identifier = objLoadPatientID.Identifier
                        End If
                    Next
                Next

                Dim objPatientName As PatientsDataSet.Name

                objPatientName = mobjPatientDataSet.Names.NewName
                objPatientName.SetParentRow(objPatient)
                mobjPatientDataSet.Names.AddName(objPatientName)

                objParentRelation = mobjDataSet.Patients.ChildRelations.Item(1)
                For Each objRow2 As AttachmentDataSet.PatientName In objRow.GetChildRows(objParentRelation)
                    objPatientName.FirstName = objRow2.FirstName
                    objPatientName.LastName = objRow2.LastName
                Next
            End If

            Call DisplayPatient()

            ' Defaults to HeroApplication.Provider; a stored role replaces it with a dataset built
            ' by DataSetSub.
            mobjProviderDataSet = HeroApplication.Provider

            If mobjDataSet.Roles.Count <> 0 Then
                Call DataSetSub(mobjDataSet.Roles(0))
            End If

            Call DisplayProvider(mobjProviderDataSet, False)

            ' A new CodeDataSet is created for each Type row, so only the last one survives; with
            ' no rows the type stays Nothing.
            mobjTypeDataSet = Nothing

            For Each objRow As AttachmentDataSet.Type In mobjDataSet.Types
                mobjTypeDataSet = New CodeDataSet
                mobjTypeDataSet.EnforceConstraints = False

                Dim objType As CodeDataSet.Code

                objType = mobjTypeDataSet.Codes.NewCode
                mobjTypeDataSet.Codes.AddCode(objType)

                objType.Code = objRow.Code
                objType.Description = objRow.Description
                objType.CodeTable = objRow.CodeTable
            Next
            Call DisplayType()

            ' The default index is applied first, then the text of each stored status row, so the
            ' last row decides; priority follows the same pattern.
            cboStatus.SelectedIndex = DefaultIndexStatus
            For Each objStatus As AttachmentDataSet.Status In mobjDataSet.Statuses
                cboStatus.Text = objStatus.Code
            Next
            cboPriority.SelectedIndex = DefaultIndexPriority
            For Each objPriority As AttachmentDataSet.Priority In mobjDataSet.Priorities
                cboPriority.Text = objPriority.Code
            Next
        End Set
    End Property

    ''' <summary>
    ''' Converts a stored attachment role into a one-provider ProviderDataSet with Role, RoleID,
    ''' RoleType and Name rows. Roles child relations 0, 1 and 2 lead to RoleID, RoleType and
    ''' RoleName rows, and the last row of each kind wins. The name starts as empty strings when
    ''' none is stored.
    ''' </summary>
    Private Sub DataSetSub(ByVal objFindRole As AttachmentDataSet.Role)
        mobjProviderDataSet = New ProviderDataSet
        mobjProviderDataSet.EnforceConstraints = False

        Dim objProvider As ProviderDataSet.Provider

        objProvider = mobjProviderDataSet.Providers.NewProvider
        mobjProviderDataSet.Providers.AddProvider(objProvider)

        Dim objRole As ProviderDataSet.Role

        objRole = mobjProviderDataSet.Roles.NewRole
        objRole.SetParentRow(objProvider)
        mobjProviderDataSet.Roles.AddRole(objRole)

        Dim objRoleID As ProviderDataSet.RoleID

        objRoleID = mobjProviderDataSet.RoleIDs.NewRoleID
        objRoleID.SetParentRow(objRole)
        mobjProviderDataSet.RoleIDs.AddRoleID(objRoleID)

        Dim objChildRelation As System.Data.DataRelation = mobjDataSet.Roles.ChildRelations.Item(0)
        For Each objLoadRoleID As AttachmentDataSet.RoleID In objFindRole.GetChildRows(objChildRelation)
            objRoleID.Identifier = objLoadRoleID.Identifier
            objRoleID.SubIdentifier = objLoadRoleID.SubIdentifier
        Next

        Dim objRoleType As ProviderDataSet.RoleType

        objRoleType = mobjProviderDataSet.RoleTypes.NewRoleType
        objRoleType.SetParentRow(objRole)
        mobjProviderDataSet.RoleTypes.AddRoleType(objRoleType)

        objChildRelation = mobjDataSet.Roles.ChildRelations.Item(1)
        For Each objLoadRoleType As AttachmentDataSet.RoleType In objFindRole.GetChildRows(objChildRelation)
            objRoleType.Code = objLoadRoleType.Code
        Next

        Dim objName As ProviderDataSet.Name

        objName = mobjProviderDataSet.Names.NewName
        objName.SetParentRow(objProvider)
        mobjProviderDataSet.Names.AddName(objName)

        objChildRelation = mobjDataSet.Roles.ChildRelations.Item(2)

        objName.LastName = ""
        objName.FirstName = ""
        For Each objRowName As AttachmentDataSet.RoleName In objFindRole.GetChildRows(objChildRelation)
            objName.LastName = objRowName.LastName
            objName.FirstName = objRowName.FirstName
        Next
    End Sub
#End Region

#Region "Form Event Methods"
    ''' <summary>
    ''' Deletes the temp copies, unregisters the form and stops scanned pages from being sent here.
    ''' </summary>
    Private Sub Attachment_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        Call CleanTempFolder()
        Call HeroApplication.CloseForm(Me)

        HeroApplication.TwainNotify = Nothing
    End Sub

    ''' <summary>
    ''' The value returned by HeroApplication.ClosingForm becomes Cancel, so it can keep the form
    ''' open.
    ''' </summary>
    Private Sub Attachment_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        e.Cancel = HeroApplication.ClosingForm(Me)
    End Sub

    ''' <summary>
    ''' Builds the menus, restores the notes height and type lookup settings, resets the content,
    ''' prepares the temp folder and finally allows scanner calls from the combos.
    ''' </summary>
    Private Sub Attachment_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim objMenuItem As System.Windows.Forms.MenuItem

        Me.ContextMenu = New System.Windows.Forms.ContextMenu

        Me.ContextMenu.MenuItems.Add(New System.Windows.Forms.MenuItem(Nothing, AddressOf mnuNewAttachment_Click, Shortcut.CtrlN))
        Me.ContextMenu.MenuItems.Add(New System.Windows.Forms.MenuItem(Nothing, AddressOf mnuPatient_Click, Shortcut.F8))

        ' Hides the two shortcut-only items added so far, so Ctrl+N and F8 work without showing
        ' them.
        For Each objMenuItem In Me.ContextMenu.MenuItems
            objMenuItem.Visible = False
        Next

        CType(Me.btnNew, ToolBarButton).DropDownMenu = New System.Windows.Forms.ContextMenu

        objMenuItem = New System.Windows.Forms.MenuItem("Attachment", AddressOf mnuNewAttachment_Click, Shortcut.CtrlN)

        Me.ContextMenu.MenuItems.Add(objMenuItem)
        CType(Me.btnNew, ToolBarButton).DropDownMenu.MenuItems.Add(objMenuItem)

        objMenuItem = New System.Windows.Forms.MenuItem("-")

        Me.ContextMenu.MenuItems.Add(objMenuItem)
        CType(Me.btnNew, ToolBarButton).DropDownMenu.MenuItems.Add(objMenuItem)

        objMenuItem = New System.Windows.Forms.MenuItem("Type", AddressOf mnuNewCode_Click)

        Me.ContextMenu.MenuItems.Add(objMenuItem)
        CType(Me.btnNew, ToolBarButton).DropDownMenu.MenuItems.Add(objMenuItem)


        Using objKey As Microsoft.Win32.RegistryKey = RegistryKey
            If Not (objKey.GetValue("NotesHeight") Is Nothing) Then
                tpeNotes.Height = objKey.GetValue("NotesHeight")
            End If
        End Using

        mobjTypeLookUpInfo = New HeroControl.LookUpInfo
        mobjTypeLookUpInfo.Name = "Type"
        mobjTypeLookUpInfo.Wild = True
        mobjTypeLookUpInfo.DataSet = DataSetType.Code
        mobjTypeLookUpInfo.CodeTable = "ATTACHTYPE"

        mobjDatas = New ArrayList

        ' Runs while mblnLoaded is still False, so restoring the combos does not touch the
        ' scanner.
        Call cmdClear_Click(Me, Nothing)

        mstrFilePath = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Temp\"

        Try
            ' MkDir fails when the folder already exists, which is ignored.
            Call MkDir(mstrFilePath)
        Catch
        End Try
        Call CleanTempFolder()

        mblnLoaded = True
    End Sub

    ''' <summary>
    ''' Stretches the fields to the client width minus InsetText and lets the notes panel fill the
    ''' remaining height; inside an MDI parent the application is also told.
    ''' </summary>
    Private Sub Attachment_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        Me.lblPatient.Width = Me.ClientSize.Width - Me.lblPatient.Left - InsetText
        Me.lblProvider.Width = Me.lblPatient.Width

        Me.pnlMisc.Width = Me.ClientSize.Width

        Me.txtSource.Width = Me.ClientSize.Width - Me.txtSource.Left - InsetText
        Me.txtDescription.Width = Me.ClientSize.Width - Me.txtDescription.Left - InsetText

        Me.lblFileName.Width = Me.ClientSize.Width - Me.lblFileName.Left - InsetText

        Me.pnlNotes.Width = Me.ClientSize.Width
        Me.pnlNotes.Height = Me.ClientSize.Height - Me.pnlNotes.Top

        If Not (MdiParent Is Nothing) Then HeroApplication.ResizeForm(Me)
    End Sub
#End Region

#Region "Interface - HeroClass.IData"
    ''' <summary>
    ''' Get returns the current record. Set treats a PatientsDataSet as a patient choice. Any other
    ''' value, including Nothing from mnuNewAttachment_Click, goes through ReadExecute, and the form
    ''' is redisplayed from the result.
    ''' </summary>
    Private Property IData_DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get
            IData_DataSet = mobjDataSet
        End Get
        Set(ByVal objDataSet As System.Data.DataSet)
            If TypeOf objDataSet Is PatientsDataSet Then
                mobjPatientDataSet = objDataSet
                Call DisplayPatient()
            Else
                mobjDataSet = ReadExecute(False, DataSetType.Attachment, objDataSet, DataSetType.Attachment, 19, "", "")

                Me.DataSet = Nothing

                Call RefreshTree(Me)
            End If
        End Set
    End Property
    Private Sub IData_Clear() Implements HeroClass._Interface.IData.Clear
    End Sub
    ''' <summary>
    ''' Writes the form's state into the given attachment dataset, normally a copy. An empty dataset
    ''' first gets a new attachment with a fresh GUID number, site, status and priority. Existing
    ''' child rows are flagged with their Deleted field and restored when they still match, instead
    ''' of being removed. blnData records whether anything meaningful exists. If nothing does, every
    ''' change is rejected, so an untouched new form leaves the dataset unchanged.
    ''' </summary>
    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
        Dim objDataSetAttachment As AttachmentDataSet = objDataSet

        Dim blnData As Boolean
        Dim blnFound As Boolean

        Dim strGuid As String
        Dim strOrganization As String

        Dim objLoadAttachment As AttachmentDataSet.Attachment

        If objDataSetAttachment.Attachments.Count <> 0 Then
            objLoadAttachment = objDataSetAttachment.Attachments(0)
        Else
            objLoadAttachment = objDataSetAttachment.Attachments.NewAttachment()
            objDataSetAttachment.Attachments.AddAttachment(objLoadAttachment)

            Dim objLoadAttachmentNo As AttachmentDataSet.AttachmentNo

            objLoadAttachmentNo = objDataSetAttachment.AttachmentNos.NewAttachmentNo()
            objLoadAttachmentNo.SetParentRow(objLoadAttachment)
            objDataSetAttachment.AttachmentNos.AddAttachmentNo(objLoadAttachmentNo)

            objLoadAttachmentNo.Identifier = Guid.NewGuid.ToString

            Dim objLoadSite As AttachmentDataSet.Site

            objLoadSite = objDataSetAttachment.Sites.NewSite()
            objLoadSite.SetParentRow(objLoadAttachmentNo)
            objDataSetAttachment.Sites.AddSite(objLoadSite)

            Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                objLoadSite._NameSpace = objKey.GetValue("SiteNo")
            End Using
            objLoadSite.Universe = "SITENO"

            Dim objNewStatus As AttachmentDataSet.Status

            objNewStatus = objDataSetAttachment.Statuses.NewStatus
            objNewStatus.SetParentRow(objLoadAttachment)
            objDataSetAttachment.Statuses.AddStatus(objNewStatus)

            objNewStatus.CodeTable = "ATTACHSTATUS"

            Dim objNewPriority As AttachmentDataSet.Priority

            objNewPriority = objDataSetAttachment.Priorities.NewPriority()
            objNewPriority.SetParentRow(objLoadAttachment)
            objDataSetAttachment.Priorities.AddPriority(objNewPriority)

            objNewPriority.CodeTable = "ATTACHPRIORITY"
        End If
        ' Blank-only text does not count, because RTrim("   ") is empty; a create date other than
        ' today does count.
        blnData = (dtpCreateDate.Value <> Today) Or (Len(RTrim(txtSource.Text)) <> 0) Or (Len(RTrim(txtDescription.Text)) <> 0) Or (Len(RTrim(tpeNotes.Data)) <> 0)

        objLoadAttachment.CreateDate = dtpCreateDate.Value
        objLoadAttachment.ReceiveDate = dtpReceiveDate.Value
        objLoadAttachment.Source = txtSource.Text
        objLoadAttachment.Description = txtDescription.Text
        objLoadAttachment.Notes = tpeNotes.Data
        objLoadAttachment.FileName = Me.lblFileName.Text

        'Check Patient Ids.
        If Not (mobjPatientDataSet Is Nothing) Then
            blnData = True

            Dim objParentRelation As System.Data.DataRelation = mobjPatientDataSet.Patients.ChildRelations.Item(0)
            Dim objIdsRelation As System.Data.DataRelation = mobjPatientDataSet.PatientIDs.ChildRelations.Item(0)
            Dim objIdSiteRelation As System.Data.DataRelation = mobjPatientDataSet.PatientIDs.ChildRelations.Item(1)

            For Each objPatient As PatientsDataSet.Patient In mobjPatientDataSet.Patients
                For Each objId As PatientsDataSet.PatientID In objPatient.GetChildRows(objParentRelation)
                    For Each objIdType As PatientsDataSet.PatientIDType In objId.GetChildRows(objIdsRelation)
                        If (objIdType.Code = "LocalGuid") Then
                            strGuid = objId.Identifier
                            For Each objOrganization As PatientsDataSet.PatientIDSite In objId.GetChildRows(objIdSiteRelation)
                                strOrganization = objOrganization._NameSpace
                            Next
                        End If
                    Next
                Next
            Next
        End If

        Dim objAttachmentDeletePatientAssignor As System.Data.DataRelation = objDataSetAttachment.Patients.ChildRelations.Item(0)
        Dim objAttachmentDeletePatientSite As System.Data.DataRelation = objDataSetAttachment.PatientIDs.ChildRelations.Item(1)
        ' Each stored patient is flagged Deleted unless one of its IDs is a LocalGuid equal to the
        ' selected patient's identifier.
        For Each objLoadPatient As AttachmentDataSet.Patient In objDataSetAttachment.Patients
            blnData = True
            For Each objLoadPatientID As AttachmentDataSet.PatientID In objLoadPatient.GetChildRows(objAttachmentDeletePatientAssignor)
                For Each objLoadPatientIdType As AttachmentDataSet.PatientIDType In objLoadPatientID.GetChildRows(objAttachmentDeletePatientSite)
                    If (objLoadPatientIdType.Code = "LocalGuid" And strGuid = objLoadPatientID.Identifier) Then
                        blnFound = True
                        Exit For
                    End If
                Next

                If (blnFound) Then Exit For
            Next

            objLoadPatient.Deleted = Not (blnFound)
        Next

        ' When a patient is selected but no stored row matched, a new patient is added with a GUID
        ' assignor, a LocalGuid ID type, the site namespace and the name; HealthNo IDs are not
        ' written here.
        If (Not (mobjPatientDataSet Is Nothing) AndAlso Not (blnFound)) Then
            Dim objLoadPatient As AttachmentDataSet.Patient

            objLoadPatient = objDataSetAttachment.Patients.NewPatient
            objLoadPatient.SetParentRow(objLoadAttachment)
            objDataSetAttachment.Patients.AddPatient(objLoadPatient)

            Dim objLoadPatientID As AttachmentDataSet.PatientID

            objLoadPatientID = objDataSetAttachment.PatientIDs.NewPatientID
            objLoadPatientID.SetParentRow(objLoadPatient)
            objDataSetAttachment.PatientIDs.AddPatientID(objLoadPatientID)

            objLoadPatientID.Identifier = strGuid

            Dim objLoadPatientAssignor As AttachmentDataSet.PatientAssignor

            objLoadPatientAssignor = objDataSetAttachment.PatientAssignors.NewPatientAssignor
            objLoadPatientAssignor.SetParentRow(objLoadPatientID)
            objDataSetAttachment.PatientAssignors.AddPatientAssignor(objLoadPatientAssignor)

            objLoadPatientAssignor.Universe = "GUID"

            Dim objLoadPatientIDType As AttachmentDataSet.PatientIDType

            objLoadPatientIDType = objDataSetAttachment.PatientIDTypes.NewPatientIDType
            objLoadPatientIDType.SetParentRow(objLoadPatientID)
            objDataSetAttachment.PatientIDTypes.AddPatientIDType(objLoadPatientIDType)

            objLoadPatientIDType.Code = "LocalGuid"
            objLoadPatientIDType.CodeTable = "PATIENTIDTYPE"

            Dim objLoadPatientSite As AttachmentDataSet.PatientSite
            objLoadPatientSite = objDataSetAttachment.PatientSites.NewPatientSite
            objLoadPatientSite.SetParentRow(objLoadPatientID)
            objDataSetAttachment.PatientSites.AddPatientSite(objLoadPatientSite)

            objLoadPatientSite._NameSpace = strOrganization
            objLoadPatientSite.Universe = "SITENO"

            Dim objLoadPatientName As AttachmentDataSet.PatientName

            objLoadPatientName = objDataSetAttachment.PatientNames.NewPatientName
            objLoadPatientName.SetParentRow(objLoadPatient)
            objDataSetAttachment.PatientNames.AddPatientName(objLoadPatientName)

            For Each objPatientName As PatientsDataSet.Name In mobjPatientDataSet.Names
                objLoadPatientName.LastName = objPatientName.LastName
                objLoadPatientName.FirstName = objPatientName.FirstName
            Next
        End If

        ' Every stored role is flagged Deleted first; the search below restores the one that still
        ' matches the provider.
        For Each objLoadRole As AttachmentDataSet.Role In objDataSetAttachment.Roles
            blnData = True

            objLoadRole.Deleted = True
        Next

        Dim strRoleID As String
        Dim strRoleType As String

        ' The last RoleID identifier and the last RoleType code of the provider are used for
        ' matching.
        If Not (mobjProviderDataSet Is Nothing) Then
            For Each objRoleID As ProviderDataSet.RoleID In mobjProviderDataSet.RoleIDs
                strRoleID = objRoleID.Identifier
            Next
            For Each objRoleType As ProviderDataSet.RoleType In mobjProviderDataSet.RoleTypes
                strRoleType = objRoleType.Code
            Next

        End If

        Dim objAttachmentRoleIDRelation As System.Data.DataRelation = objDataSetAttachment.Roles.ChildRelations.Item(0)
        Dim objAttachmentRoleTypeRelation As System.Data.DataRelation = objDataSetAttachment.Roles.ChildRelations.Item(1)

        blnFound = False
        ' A role is kept when both its ID and its type match; the search stops at the first match
        ' within a role.
        For Each objLoadRole As AttachmentDataSet.Role In objDataSetAttachment.Roles
            For Each objLoadRoleID As AttachmentDataSet.RoleID In objLoadRole.GetChildRows(objAttachmentRoleIDRelation)
                If strRoleID = objLoadRoleID.Identifier Then
                    For Each objLoadRoleType As AttachmentDataSet.RoleType In objLoadRole.GetChildRows(objAttachmentRoleTypeRelation)
                        If (strRoleType = objLoadRoleType.Code) Then
                            blnFound = True
                            objLoadRole.Deleted = False
                            Exit For
                        End If
                    Next
                    If (blnFound) Then Exit For
                End If
            Next
        Next

        ' Otherwise a new role is added with ID, type, name and a site whose namespace is the
        ' machine's SiteNo registry value.
        If Not (mobjProviderDataSet Is Nothing) And Not (blnFound) Then
            Dim objLoadRole As AttachmentDataSet.Role

            objLoadRole = objDataSetAttachment.Roles.NewRole
            objLoadRole.SetParentRow(objLoadAttachment)
            objDataSetAttachment.Roles.AddRole(objLoadRole)

            Dim objLoadRoleID As AttachmentDataSet.RoleID

            objLoadRoleID = objDataSetAttachment.RoleIDs.NewRoleID
            objLoadRoleID.SetParentRow(objLoadRole)
            objDataSetAttachment.RoleIDs.AddRoleID(objLoadRoleID)

            objLoadRoleID.Identifier = strRoleID

            Dim objLoadRoleType As AttachmentDataSet.RoleType

            objLoadRoleType = objDataSetAttachment.RoleTypes.NewRoleType
            objLoadRoleType.SetParentRow(objLoadRole)
            objDataSetAttachment.RoleTypes.AddRoleType(objLoadRoleType)

            objLoadRoleType.Code = strRoleType
            objLoadRoleType.CodeTable = "ROLETYPE"

            Dim objLoadRoleName As AttachmentDataSet.RoleName

            objLoadRoleName = objDataSetAttachment.RoleNames.NewRoleName
            objLoadRoleName.SetParentRow(objLoadRole)
            objDataSetAttachment.RoleNames.AddRoleName(objLoadRoleName)

            For Each objName As ProviderDataSet.Name In mobjProviderDataSet.Names
                objLoadRoleName.LastName = objName.LastName
                objLoadRoleName.FirstName = objName.FirstName
            Next

            Dim objLoadRoleSite As AttachmentDataSet.RoleSite

            objLoadRoleSite = objDataSetAttachment.RoleSites.NewRoleSite
            objLoadRoleSite.SetParentRow(objLoadRole)
            objDataSetAttachment.RoleSites.AddRoleSite(objLoadRoleSite)

            Using objKey As Microsoft.Win32.RegistryKey = RegistryKeyLocalMachine
                objLoadRoleSite._NameSpace = objKey.GetValue("SiteNo")
            End Using
        End If

        ' Every status and priority row gets the current combo text.
        For Each objLoadStatus As AttachmentDataSet.Status In objDataSetAttachment.Statuses
            objLoadStatus.Code = cboStatus.Text
        Next
        For Each objLoadPriority As AttachmentDataSet.Priority In objDataSetAttachment.Priorities
            objLoadPriority.Code = cboPriority.Text
        Next

        Dim objLoadType As AttachmentDataSet.Type

        ' Reuses the first stored Type row or creates one when a type is chosen; when the type was
        ' cleared, the existing row's fields are blanked.
        If objDataSetAttachment.Types.Count <> 0 Then
            blnData = True

            objLoadType = objDataSetAttachment.Types(0)
        ElseIf Not (mobjTypeDataSet Is Nothing) Then
            objLoadType = objDataSetAttachment.Types.NewType
            objLoadType.SetParentRow(objLoadAttachment)
            objDataSetAttachment.Types.AddType(objLoadType)
        End If

        If Not (mobjTypeDataSet Is Nothing) Then
            blnData = True

            For Each objType As CodeDataSet.Code In mobjTypeDataSet.Codes
                objLoadType.Code = objType.Code
                objLoadType.CodeTable = objType.CodeTable
            Next
        ElseIf Not (objLoadType Is Nothing) Then
            objLoadType.Code = ""
            objLoadType.Description = ""
            objLoadType.CodeTable = ""
        End If

        ' All items start flagged Deleted with the sentinel data; those still in use are restored
        ' below, and DataSet skips the rest on reload.
        For Each objLoadAttachmentItem As AttachmentDataSet.AttachmentItem In objDataSetAttachment.AttachmentItems
            blnData = True
            objLoadAttachmentItem.Deleted = True
            objLoadAttachmentItem.Base64Data = "NoBase64Data"
        Next

        ' In file mode the first existing item is reused, since the loop exits with it still
        ' assigned, or a new one is created; it receives the whole file's base64.
        If Len(lblFileName.Text) <> 0 Then
            Dim objLoadAttachmentItem As AttachmentDataSet.AttachmentItem

            blnData = True

            blnFound = False
            For Each objLoadAttachmentItem In objDataSetAttachment.AttachmentItems
                blnFound = True
                Exit For
            Next

            If (blnFound) Then
                objLoadAttachmentItem.Deleted = False
            Else
                objLoadAttachmentItem = objDataSetAttachment.AttachmentItems.NewAttachmentItem
                objLoadAttachmentItem.SetParentRow(objLoadAttachment)

                objDataSetAttachment.AttachmentItems.AddAttachmentItem(objLoadAttachmentItem)
            End If

            objLoadAttachmentItem.Base64Data = mstrBase64Data
        Else
            Dim objData As Object
            Dim intCount As Integer

            Dim objImage As Image
            Dim objMemoryData As System.IO.MemoryStream
            Dim byteData() As Byte
            Dim objLoadAttachmentItem As AttachmentDataSet.AttachmentItem

            ' In page mode page i, counted from 0, reuses the item whose PageNo is i or gets a new
            ' one.
            For Each objData In mobjDatas
                blnData = True

                blnFound = False
                For Each objLoadAttachmentItem In objDataSetAttachment.AttachmentItems
                    blnFound = (objLoadAttachmentItem.PageNo = intCount)
                    If (blnFound) Then Exit For
                Next

                If (blnFound) Then
                    objLoadAttachmentItem.Deleted = False
                Else
                    objLoadAttachmentItem = objDataSetAttachment.AttachmentItems.NewAttachmentItem
                    objLoadAttachmentItem.SetParentRow(objLoadAttachment)

                    objDataSetAttachment.AttachmentItems.AddAttachmentItem(objLoadAttachmentItem)
                End If

                objLoadAttachmentItem.PageNo = intCount

                ' Images are saved as GIF and stored as base64.
                If TypeOf objData Is Image Then
                    objImage = objData
                    objMemoryData = New System.IO.MemoryStream

                    objImage.Save(objMemoryData, System.Drawing.Imaging.ImageFormat.Gif)
                    objMemoryData.Position = 0

                    ReDim byteData(objMemoryData.Length)

                    objMemoryData.Read(byteData, 0, objMemoryData.Length)
                    objMemoryData.Close()

                    objLoadAttachmentItem.Base64Data = Convert.ToBase64String(byteData)
                    '
                    ' Change CRLF to the character "/r/n".  When displaying data change the character "/r/n" to CRLF. That way I can use the IsStringData
                    ' in the data.  Else data that begins with IsStringData will not be stored.
                    '
                ElseIf TypeOf objData Is String Then
                    ' Text pages are stored with the marker prefix and CRLF written as "/r/n". For
                    ' example, "A" CRLF "B" becomes "IsStringDataA/r/nB", which DataSet turns back
                    ' into the original text.
                    objLoadAttachmentItem.Base64Data = "IsStringData" & Replace(objData, vbCrLf, "/r/n")
                End If
                intCount = intCount + 1
            Next
        End If

        ' The rejection is applied to the passed dataset as a whole.
        If Not (blnData) Then objDataSet.RejectChanges()
    End Sub
#End Region
#Region "Interface - HeroClass.IPatient"
    Private ReadOnly Property IPatient_PatientsDataSet() As PatientsDataSet Implements HeroClass._Interface.IPatient.PatientsDataSet
        Get
            IPatient_PatientsDataSet = mobjPatientDataSet
        End Get
    End Property
#End Region
#Region "Interface - HeroClass.IRecord"
    ''' <summary>
    ''' Builds mobjLoadDataSet from a copy of the record plus the form's edits and returns
    ''' DataProcess.Compare's verdict on it; Save and Delete then act on this copy.
    ''' </summary>
    Private Function IRecord_Compare() As Boolean Implements HeroClass._Interface.IRecord.Compare
        mobjLoadDataSet = mobjDataSet.Copy
        Call IData_LoadDataSet(mobjLoadDataSet)

        IRecord_Compare = (New DataProcess).Compare(mobjLoadDataSet)
    End Function
    Private Function IRecord_Delete() As Boolean Implements HeroClass._Interface.IRecord.Delete
        IRecord_Delete = DeleteExecute(mobjLoadDataSet, Me)
    End Function

    ''' <summary>
    ''' Gives "Last, F" using the first initial when the record has a number and a patient is set,
    ''' and "Attachment, New" otherwise.
    ''' </summary>
    Private Function IRecord_Description() As String Implements HeroClass._Interface.IRecord.Description
        Dim strDescription As String

        If mobjDataSet.AttachmentNos.Count <> 0 And Not (mobjPatientDataSet Is Nothing) Then
            For Each objPatientName As PatientsDataSet.Name In mobjPatientDataSet.Names
                strDescription = objPatientName.LastName & ", " & Mid(objPatientName.FirstName, 1, 1)
            Next
        End If

        If Len(strDescription) = 0 Then
            strDescription = "Attachment, New"
        End If

        IRecord_Description = strDescription
    End Function

    ''' <summary>
    ''' Returns a copy of the current record whatever arguments are passed.
    ''' </summary>
    Private Function IRecord_FetchData(ByVal objDataRow As DataRow, ByVal intViewIndex As Integer, ByVal intOperation As Integer, ByVal dtmBegDate As Date, ByVal dtmEndDate As Date, ByVal strFilter As String) As System.Data.DataSet Implements HeroClass._Interface.IRecord.FetchData
        IRecord_FetchData = mobjDataSet.Copy
    End Function
    Private Function IRecord_OkCOpy() As Boolean Implements HeroClass._Interface.IRecord.OkCOpy
        IRecord_OkCOpy = True
    End Function
    Private Function IRecord_OkDelete() As Boolean Implements HeroClass._Interface.IRecord.OkDelete
        IRecord_OkDelete = OkDeleteExecute(mobjDataSet)
    End Function
    ''' <summary>
    ''' Prints only when an attachment row exists, otherwise shows a message; it returns True in
    ''' both cases.
    ''' </summary>
    Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements HeroClass._Interface.IRecord.Print
        If (mobjDataSet.Attachments.Count <> 0) Then
            PrintExecute(intPrintType, Me.Name, Me, #12/30/1899#, #12/30/1899#, "", "", Nothing)
        Else
            MsgBox("New record.  Please save it before running a report.", MsgBoxStyle.Exclamation, Me.Text)
        End If

        IRecord_Print = True
    End Function

    ''' <summary>
    ''' Adds the current user, and the domain when there is one, as child rows of the load copy. It
    ''' then writes the copy. On success both datasets are passed to the save and open
    ''' notifications, the written dataset becomes the current record and the tree is refreshed.
    ''' </summary>
    Private Function IRecord_Save() As Boolean Implements HeroClass._Interface.IRecord.Save
        Dim objDataSet As System.Data.DataSet
        'set user and domain in LoadDataSet Copy.

        If mobjLoadDataSet.Attachments.Count <> 0 Then
            Dim objLoadAttachment As AttachmentDataSet.Attachment

            objLoadAttachment = mobjLoadDataSet.Attachments(0)

            Dim objLoadUser As AttachmentDataSet.User

            objLoadUser = mobjLoadDataSet.Users.NewUser
            objLoadUser.SetParentRow(objLoadAttachment)
            mobjLoadDataSet.Users.AddUser(objLoadUser)

            objLoadUser.Code = Proxy.User
            objLoadUser.CodeTable = "USER"

            If Len((Proxy.Domain)) <> 0 Then

                Dim objLoadDomain As AttachmentDataSet.Domain

                objLoadDomain = mobjLoadDataSet.Domains.NewDomain
                objLoadDomain.SetParentRow(objLoadAttachment)
                mobjLoadDataSet.Domains.AddDomain(objLoadDomain)

                objLoadDomain.Code = Proxy.Domain
                objLoadDomain.CodeTable = "DOMAIN"
            End If
        End If

        objDataSet = mobjDataSet

        If WriteExecute(DataSetType.Attachment, mobjLoadDataSet, Me, Nothing, objDataSet, mblnOverRide, Nothing, 0, False, 0, Nothing, False) Then

            Call HeroApplication.Notify(NotificationType.Save, objDataSet, mobjDataSet)
            Call HeroApplication.Notify(NotificationType.OpenAttachment, objDataSet, mobjDataSet)

            mobjDataSet = objDataSet

            Call RefreshTree(Me)

            IRecord_Save = True
        End If
    End Function

    ''' <summary>
    ''' Replaces the record with an empty dataset while keeping the fields. The next
    ''' IData_LoadDataSet therefore creates a new attachment with a fresh GUID.
    ''' </summary>
    Private Sub IRecord_Copy() Implements HeroClass._Interface.IRecord.Copy
        mobjDataSet = New AttachmentDataSet
        mobjDataSet.EnforceConstraints = False

        Call RefreshTree(Me)
    End Sub
    Private Sub IRecord_Refresh() Implements HeroClass._Interface.IRecord.Refresh
        Call RefreshExecute(IData_DataSet, Me)
    End Sub
    ''' <summary>
    ''' Redisplays from mobjDataSet, discarding unsaved edits.
    ''' </summary>
    Private Sub IRecord_Undo() Implements HeroClass._Interface.IRecord.Undo
        Me.DataSet = Nothing

        Call RefreshTree(Me)
    End Sub
#End Region
#Region "Interface - HeroClass.ITwain"
    ''' <summary>
    ''' Receives each scanned page. The GIF round trip yields a Bitmap independent of the scanner's
    ''' picture. The page goes into the slot after the current one: viewing page 2 of 2 appends page
    ''' 3, while viewing page 1 of 2 replaces page 2. File mode is disabled because the record now
    ''' holds pages.
    ''' </summary>
    Private Sub ITwain_Notify() Implements HeroClass._Interface.ITwain.Notify
        Dim objImage As Image = HeroApplication.Twain.Picture

        If Not (objImage Is Nothing) Then
            Dim objMemoryData As New MemoryStream

            objImage.Save(objMemoryData, System.Drawing.Imaging.ImageFormat.Gif)
            objMemoryData.Position = 0

            ' The memory stream stays open for the Bitmap's lifetime.
            Dim objBitmap As Bitmap = New Bitmap(objMemoryData)

            Call EnableFile(False)

            If nudPage.Value = nudPage.Maximum Then nudPage.Maximum += 1

            nudPage.Value += 1

            If (nudPage.Value > mobjDatas.Count) Then
                mobjDatas.Insert(nudPage.Value - 1, objBitmap)
            Else
                mobjDatas(nudPage.Value - 1) = objBitmap
            End If

            nudPage.Maximum = mobjDatas.Count

            Call AdjustData(objBitmap)
        End If
    End Sub
#End Region
#Region "Event Menu Methods"
    ''' <summary>
    ''' Starts a new attachment only when ClosingForm returns False.
    ''' </summary>
    Private Sub mnuNewAttachment_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Not HeroApplication.ClosingForm(Me) Then
            Call IData_Clear()
            IData_DataSet = Nothing
        End If
    End Sub
    Private Sub mnuNewCode_Click(ByVal sender As Object, ByVal e As EventArgs)
        Call NewCode(mobjTypeLookUpInfo, Nothing)
    End Sub
    Private Sub mnuOpenCode_Click(ByVal sender As Object, ByVal e As EventArgs)
        Call OpenCode(mobjTypeLookUpInfo)
    End Sub

    ''' <summary>
    ''' The patient form receives a copy, so its changes do not alter this form's patient data.
    ''' </summary>
    Private Sub mnuPatient_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Not (mobjPatientDataSet Is Nothing) Then
            Call LoadForm(New Patient, mobjPatientDataSet.Copy)
        End If
    End Sub
#End Region
End Class
