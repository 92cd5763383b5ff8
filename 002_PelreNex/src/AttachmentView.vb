' Shows an attachment's notes and its content pages, which are images or text, with zoom, paging
' and opening of file attachments. Setting the IData DataSet stores the request and starts a
' timer. The tick starts an asynchronous read, and its callback moves onto the UI thread, checks
' the reply against the request by identifier, and then rebuilds the pages through the private
' DataSet setter. AdjustData shows one page at a time and sizes images from a zoom width saved in
' the registry. The Notes getter reads synchronously when no matching result has arrived yet.
Imports HeroClass
Imports Microsoft.Win32
Imports System.Xml

Public Class AttachmentView
    Inherits System.Windows.Forms.UserControl
    Implements _Interface.IData

    ''' <summary>
    ''' Raised whenever the notes editor loses focus, so the host can react to edited notes.
    ''' </summary>
    Public Event NotesLostFocus()
    ''' <summary>
    ''' Used with Invoke so the read callback continues on the control's own thread.
    ''' </summary>
    Private Delegate Sub ProxyInvoke(ByVal objAsyncResult As IAsyncResult)
    ''' <summary>
    ''' The Attachment Parameter DataSet.
    ''' </summary>
    Private mobjInDataSet As AttachmentsDataSet
    ''' <summary>
    ''' Last read result; the IData getter, NotesOriginal and the page builder all read from it.
    ''' </summary>
    Private mobjRetDataSet As AttachmentDataSet
    ''' <summary>
    ''' Natural width of the image on show, used as the registry value name for its saved display
    ''' width, so all images of the same width share one zoom; 0 when no page is shown.
    ''' </summary>
    Private mintImageWidth As Integer
    ''' <summary>
    ''' Payload of a file attachment, kept for cmdView; empty when the attachment has no file name.
    ''' </summary>
    Private mstrBase64Data As String
    ''' <summary>
    ''' Set in Load with a trailing backslash, because Dir, Kill and SetAttr append file names to it
    ''' directly.
    ''' </summary>
    Private mstrFilePath As String
    ''' <summary>
    ''' One entry per page, either an Image or a String, indexed by nudPage.Value - 1.
    ''' </summary>
    Private mobjDatas As ArrayList


    ''' <summary>
    ''' Image pages hide the text box, take the saved width for this image width or
    ''' DefaultImageWidth, and keep the aspect ratio: an 800x600 image with saved width 400 is shown
    ''' at 400x300. String pages show the text and collapse the picture. Nothing collapses both and
    ''' resets mintImageWidth. Other types leave the controls as they are.
    ''' </summary>
    Private Sub AdjustData(ByVal objData As Object)
        If objData IsNot Nothing Then
            If TypeOf objData Is Image Then
                Dim objImage As Image
                Dim intPicWidth As Integer

                txtNotes.Visible = False

                objImage = CType(objData, Image)

                mintImageWidth = objImage.Width
                intPicWidth = DefaultImageWidth

                ' The RegistryKey property creates the key if it is absent, so GetValue is never
                ' called on Nothing.
                Using objKey As RegistryKey = RegistryKey
                    If objKey.GetValue(CStr(mintImageWidth)) IsNot Nothing Then
                        intPicWidth = CInt(objKey.GetValue(CStr(mintImageWidth)))
                    End If
                End Using

                picMain.Width = intPicWidth
                picMain.Height = (intPicWidth * objImage.Height) / objImage.Width
                picMain.Image = objImage
            ElseIf TypeOf objData Is String Then
                txtNotes.Text = CStr(objData)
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

        EnableTools()
    End Sub

    ''' <summary>
    ''' Dir with ReadOnly Or Hidden also lists normal files, so this pass removes every file it
    ''' finds. A file that cannot be deleted, for example one still open in a viewer, gets its
    ''' attributes back and is tried again on a later pass.
    ''' </summary>
    Private Sub CleanTempFolder()
        Dim strFileName As String

        ' Read Only Files
        strFileName = Dir(mstrFilePath & "*.*", FileAttribute.ReadOnly Or FileAttribute.Hidden)
        Do While Len(strFileName) <> 0
            Try
                SetAttr(mstrFilePath & strFileName, FileAttribute.Normal)
                Kill(mstrFilePath & strFileName)
            Catch
                SetAttr(mstrFilePath & strFileName, FileAttribute.ReadOnly Or FileAttribute.Hidden)
            End Try

            strFileName = Dir()
        Loop
    End Sub

    ''' <summary>
    ''' Returns Nothing when the combined path resolves outside the temp folder, as with "..\x" or a
    ''' rooted name. Callers then skip the write.
    ''' </summary>
    Private Function TempFilePath(ByVal strFileName As String) As String
        Dim strBase As String = System.IO.Path.GetFullPath(mstrFilePath)
        Dim strPath As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(strBase, strFileName))

        If Not strPath.StartsWith(strBase, StringComparison.OrdinalIgnoreCase) Then
            Return Nothing
        End If

        Return strPath
    End Function

    Private Sub EnableFile(ByVal blnEnable As Boolean)
        cmdView.Enabled = blnEnable
    End Sub

    ''' <summary>
    ''' Zoom buttons are enabled when the current page index is past the list or the current page is
    ''' an Image. With two pages and page 1 holding text, both buttons are disabled unless blnEnable
    ''' is True. With no page list, both are enabled.
    ''' </summary>
    Private Sub EnableTools(Optional ByVal blnEnable As Boolean = False)
        Dim blnZoomEnable As Boolean
        Dim blnPageEnable As Boolean

        If mobjDatas IsNot Nothing Then
            blnPageEnable = (CInt(nudPage.Value - 1) >= mobjDatas.Count)
            blnZoomEnable = blnPageEnable Or Not ((CInt(nudPage.Value - 1) >= mobjDatas.Count) OrElse (TypeOf mobjDatas.Item(CInt(nudPage.Value - 1)) IsNot Image))
        Else
            blnPageEnable = True
            blnZoomEnable = True
        End If

        cmdPlus.Enabled = blnEnable Or blnZoomEnable
        cmdMinus.Enabled = blnEnable Or blnZoomEnable
    End Sub

    ''' <summary>
    ''' The DataSet setter passes True for attachments without a file name and False for file
    ''' attachments, which turns zoom and paging off.
    ''' </summary>
    Private Sub EnableTwain(ByVal blnEnable As Boolean)
        cmdMinus.Enabled = blnEnable
        cmdPlus.Enabled = blnEnable
        nudPage.Enabled = blnEnable
    End Sub

    Public WriteOnly Property IsReadOnly() As Boolean
        Set(ByVal Value As Boolean)
            tpeNotes.IsReadOnly = Value
        End Set
    End Property

    ''' <summary>
    ''' When the request has attachments and the stored result does not match it, this reads
    ''' synchronously and rebuilds the view, so tpeNotes holds the fetched notes before it is
    ''' returned.
    ''' </summary>
    Public Property Notes() As String
        Get
            If mobjInDataSet IsNot Nothing Then
                If mobjInDataSet.Attachments.Count Then
                    If Not ReadMatch(mobjInDataSet, Me.mobjRetDataSet) Then
                        HeroApplication.WaitCursor(True)
                        mobjRetDataSet = CType(Utility.ReadExecute(False, EIRAction.Attachment, mobjInDataSet, EIRAction.Attachment, EIREvent.ReadInsert, Parent.Text, ""), AttachmentDataSet)
                        HeroApplication.WaitCursor(False)

                        Me.DataSet = Nothing
                    End If
                End If
            End If

            Return tpeNotes.Data
        End Get
        Set(ByVal Value As String)
            tpeNotes.Data = Value
        End Set
    End Property

    ''' <summary>
    ''' Notes of the first attachment as read, unaffected by edits in tpeNotes. It returns Nothing
    ''' when there is no result or no rows.
    ''' </summary>
    Public ReadOnly Property NotesOriginal() As String
        Get
            If Me.mobjRetDataSet IsNot Nothing Then
                If Me.mobjRetDataSet.Attachments.Count Then
                    Return Me.mobjRetDataSet.Attachments(0).Notes
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' The key path includes the user and both the parent's and this control's names, so each
    ''' placement keeps its own zoom and notes height.
    ''' </summary>
    Private ReadOnly Property RegistryKey() As RegistryKey
        Get
            Return Registry.CurrentUser.CreateSubKey(String.Concat("Software\Soldevo\HEROCMS\FormLayout\", _
                                                        Proxy.User, "\", Parent.Name, "\", Name))
        End Get
    End Property

    ''' <summary>
    ''' The value is ignored, and the view is rebuilt from mobjRetDataSet, so that field must be
    ''' assigned first. When there are several attachments, the last one's notes and file name win.
    ''' </summary>
    Private WriteOnly Property DataSet() As DataSet
        Set(ByVal Value As DataSet)
            Dim objAttachment As AttachmentDataSet.Attachment
            Dim objRelation As DataRelation
            Dim objItem As AttachmentDataSet.AttachmentItem
            Dim objByte() As Byte
            Dim objStream As System.IO.MemoryStream
            Dim objImage As Image

            tpeNotes.Data = ""
            lblFileName.Text = ""
            mstrBase64Data = ""

            AdjustData(Nothing)

            mobjDatas = New ArrayList

            ' Items are reached through the fourth child relation of the Attachments table.
            objRelation = mobjRetDataSet.Attachments.ChildRelations(3)
            For Each objAttachment In mobjRetDataSet.Attachments
                EnableTwain(Len(objAttachment.FileName) = 0)
                EnableFile(Not (Len(objAttachment.FileName) = 0))

                tpeNotes.Data = objAttachment.Notes
                lblFileName.Text = objAttachment.FileName

                ' "NoBase64Data" items are skipped. For a file attachment, the last payload is
                ' kept for viewing. Otherwise, items prefixed "IsStringData" become text pages,
                ' with the literal "/r/n" turned into CRLF, and all others are decoded into
                ' bitmaps.
                For Each objItem In objAttachment.GetChildRows(objRelation)
                    If objItem.Base64Data <> "NoBase64Data" Then
                        If Len(lblFileName.Text) Then
                            mstrBase64Data = objItem.Base64Data
                        Else
                            If Mid(objItem.Base64Data, 1, Len("IsStringData")) <> "IsStringData" Then
                                objByte = System.Convert.FromBase64String(objItem.Base64Data)
                                objStream = New System.IO.MemoryStream
                                objStream.Write(objByte, 0, objByte.Length)
                                objImage = New Bitmap(objStream)
                                mobjDatas.Add(objImage)
                            Else
                                mobjDatas.Add(Replace(Mid(objItem.Base64Data, Len("IsStringData") + 1), "/r/n", ControlChars.CrLf))
                            End If
                        End If
                    End If
                Next
            Next

            ' Value is reset before Maximum is lowered, and Maximum is at least 1, so an empty
            ' list still leaves a valid control. Three pages give Maximum 3 with paging on, and
            ' one page turns paging off.
            nudPage.Value = 1
            nudPage.Maximum = CInt(IIf(mobjDatas.Count, mobjDatas.Count, 1))
            nudPage.Enabled = (nudPage.Maximum <> 1)

            ' Shows the first page explicitly, because ValueChanged does not fire when the value
            ' was already 1.
            If mobjDatas.Count Then
                AdjustData(mobjDatas.Item(0))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Runs on the thread that completes the read, so the work is passed to Invoke and the controls
    ''' are only touched on their own thread.
    ''' </summary>
    Private Sub ProxyCallBack(ByVal objAsyncResult As IAsyncResult)
        Dim objArguments(0) As Object

        objArguments(0) = objAsyncResult
        Invoke(New ProxyInvoke(AddressOf objProxyInvoke), objArguments)
    End Sub

    ''' <summary>
    ''' Replies that no longer match mobjInDataSet, for instance after the request changed during
    ''' the read, are dropped. Any failure is shown in a message box titled with the parent form's
    ''' caption.
    ''' </summary>
    Private Sub objProxyInvoke(ByVal objAsyncResult As IAsyncResult)
        Try
            Dim objProxy As Proxy
            Dim objDataSet As AttachmentDataSet
            Dim objDataProcess As DataProcess

            objProxy = CType(objAsyncResult.AsyncState, Proxy)
            objDataSet = New AttachmentDataSet
            objDataSet.EnforceConstraints = False
            objDataSet.ReadXml(New XmlNodeReader(objProxy.EndExecute(objAsyncResult).Data))

            objDataProcess = New DataProcess
            objDataProcess.UnClean(objDataSet, False)

            If ReadMatch(mobjInDataSet, objDataSet) Then
                mobjRetDataSet = objDataSet
                Me.DataSet = Nothing
            End If
        Catch objException As Exception
            MsgBox(objException.Message, CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), ParentForm.Text)
        End Try
    End Sub

    ''' <summary>
    ''' True only when every AttachmentNo identifier of the request appears in the result. A request
    ''' for 5 and 7 against a result of 5, 7 and 9 gives True, while 5 and 8 gives False at 8. It
    ''' also gives False when either argument is Nothing or the request has no AttachmentNos.
    ''' </summary>
    Private Function ReadMatch(ByVal objInDataSet As AttachmentsDataSet, ByVal objRetDataSet As AttachmentDataSet) As Boolean
        Dim objInAttachmentNo As AttachmentsDataSet.AttachmentNo
        Dim objRetAttachmentNo As AttachmentDataSet.AttachmentNo

        If objInDataSet Is Nothing Or objRetDataSet Is Nothing Then Exit Function

        For Each objInAttachmentNo In objInDataSet.AttachmentNos
            ReadMatch = False
            For Each objRetAttachmentNo In objRetDataSet.AttachmentNos
                If objInAttachmentNo.Identifier = objRetAttachmentNo.Identifier Then
                    ReadMatch = True
                    Exit For
                End If
            Next
            If Not ReadMatch Then Exit Function
        Next
    End Function

    ''' <summary>
    ''' Shrinks by 10%, so 500 becomes 450. The width is saved only when it is nonzero, so a
    ''' collapsed picture never overwrites a stored zoom.
    ''' </summary>
    Private Sub cmdMinus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMinus.Click
        picMain.Width = picMain.Width * 90 / 100
        picMain.Height = picMain.Height * 90 / 100

        If picMain.Width Then
            Using objKey As RegistryKey = RegistryKey
                objKey.SetValue(CStr(mintImageWidth), picMain.Width)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Scales by 100/90, which undoes one shrink apart from rounding: 450 becomes 500.
    ''' </summary>
    Private Sub cmdPlus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPlus.Click
        picMain.Width = picMain.Width * 100 / 90
        picMain.Height = picMain.Height * 100 / 90

        If picMain.Width Then
            Using objKey As RegistryKey = RegistryKey
                objKey.SetValue(CStr(mintImageWidth), picMain.Width)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Writes the payload to the temp folder under the attachment's file name and opens it with its
    ''' associated program. The folder is purged first, and any error in that part propagates after
    ''' the stream is closed.
    ''' </summary>
    Private Sub cmdView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdView.Click
        Dim objStream As System.IO.FileStream
        Dim strPath As String

        If Len(mstrBase64Data) <> 0 And (mstrBase64Data <> "NoBase64Data") Then
            Dim objByte() As Byte

            Try
                CleanTempFolder()

                strPath = TempFilePath(lblFileName.Text)
                If strPath Is Nothing Then
                    Exit Sub
                End If

                objByte = System.Convert.FromBase64String(mstrBase64Data)
                objStream = New System.IO.FileStream(strPath, IO.FileMode.Create, IO.FileAccess.Write)
                objStream.Write(objByte, 0, objByte.Length)
                objStream.Close()

                System.Diagnostics.Process.Start(strPath)
            Finally
                If objStream IsNot Nothing Then
                    objStream.Close()
                End If
            End Try
        End If

        ' Marks the written file read-only and hidden; errors here, such as no file having been
        ' written, are ignored.
        Try
            strPath = TempFilePath(lblFileName.Text)
            If strPath IsNot Nothing Then
                SetAttr(strPath, FileAttribute.ReadOnly Or FileAttribute.Hidden)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Pages are 1-based, and a value past the list leaves objData as Nothing, which clears the
    ''' view.
    ''' </summary>
    Private Sub nudPage_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudPage.ValueChanged
        Dim objData As Object

        If mobjDatas IsNot Nothing Then
            If nudPage.Value <= mobjDatas.Count Then
                objData = mobjDatas.Item(CInt(nudPage.Value - 1))
            End If

            AdjustData(objData)
        End If
    End Sub

    ''' <summary>
    ''' Saved height is restored in Load.
    ''' </summary>
    Private Sub splHorizontal_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splHorizontal.SplitterMoved
        Using objKey As RegistryKey = RegistryKey
            objKey.SetValue("NotesHeight", tpeNotes.Height)
        End Using
    End Sub

    Private Sub tpeNotes_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpeNotes.LostFocus
        RaiseEvent NotesLostFocus()
    End Sub
    ''' <summary>
    ''' Creating an existing folder raises an error, which is ignored. Leftover files from earlier
    ''' sessions are purged, and the 250 ms interval delays the read after each DataSet assignment.
    ''' </summary>
    Private Sub AttachmentView_Load(ByVal sender As System.Object, ByVal e As EventArgs) Handles MyBase.Load
        Using objKey As RegistryKey = RegistryKey
            If objKey.GetValue("NotesHeight") IsNot Nothing Then
                tpeNotes.Height = CInt(objKey.GetValue("NotesHeight"))
            End If
        End Using

        mstrFilePath = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Temp\"

        Try
            MkDir(mstrFilePath)
        Catch
        End Try

        CleanTempFolder()
        objTimer.Interval = 250
    End Sub

    ''' <summary>
    ''' Stretches the file name label to the right edge, less InsetText, and makes the notes panel
    ''' fill the area below its top.
    ''' </summary>
    Private Sub AttachmentView_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        lblFileName.Width = Me.ClientSize.Width - lblFileName.Left - InsetText
        pnlNotes.Width = Me.ClientSize.Width
        pnlNotes.Height = Me.ClientSize.Height - pnlNotes.Top
    End Sub

    Private Const InsetText As Integer = 6


#Region "Interface IData"

    ''' <summary>
    ''' The setter only stores the request and starts the timer, so assignments made before the tick
    ''' lead to one read, using whichever request is stored at that time.
    ''' </summary>
    Private Property IData_DataSet() As DataSet Implements _Interface.IData.DataSet
        Get
            Return mobjRetDataSet
        End Get
        Set(ByVal Value As DataSet)
            mobjInDataSet = CType(Value, AttachmentsDataSet)
            objTimer.Start()
        End Set
    End Property

    Private Sub Clear() Implements _Interface.IData.Clear
    End Sub

    Private Sub LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements _Interface.IData.LoadDataSet
    End Sub

#End Region


    ''' <summary>
    ''' Stops first so each assignment triggers one read. If the read cannot start or the stored
    ''' result does not match the request, the view is cleared to an empty result until the callback
    ''' supplies the matching one.
    ''' </summary>
    Private Sub objTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objTimer.Tick
        objTimer.Stop()
        If Not Utility.ReadAsyncExecute(AddressOf ProxyCallBack, EIRAction.Attachment, mobjInDataSet, EIRAction.Attachment, EIREvent.ReadInsert, ParentForm.Text) OrElse Not ReadMatch(mobjInDataSet, Me.mobjRetDataSet) Then
            mobjRetDataSet = New AttachmentDataSet
            Me.DataSet = Nothing
        End If
    End Sub
End Class
