' Displays, read-only, the details behind an assigned data set. An attachment set goes straight to
' the embedded AttachmentView, while any other set is fetched through a proxy after a
' quarter-second timer delay. Assigning DataSet stores the request and starts objTimer, and the
' tick chooses a callback by the set's type and starts an asynchronous read through
' Utility.ReadAsyncExecute. Each callback is marshalled to the UI thread, parses the returned XML
' into a typed set and passes it through ReadMatch, which accepts it only if it covers every
' identifier in the current request. An accepted result is kept in mobjRetDataSet and rendered
' into tpeNotes by one of the write-only DataSet* properties.
Imports HeroClass

Public Class ProgressView
    Inherits System.Windows.Forms.UserControl
    Implements HeroClass._Interface.IData

    Private mstrText As String
    ''' <summary>
    ''' The request most recently assigned through IData.DataSet. The timer tick reads it when it
    ''' fires, and every callback compares its result against it, so a response to an older request
    ''' is dropped once a newer one is set.
    ''' </summary>
    Private mobjInDataSet As DataSet
    ''' <summary>
    ''' The last result that passed ReadMatch. The timer tick tests it against a new request to
    ''' decide whether the notes already shown may stay while the new read is pending.
    ''' </summary>
    Private mobjRetDataSet As DataSet

    Private Const TableNo As String = "No"
    ''' <summary>
    ''' Column read from each returned number row in ReadMatch and compared with the request's
    ''' Identifier values.
    ''' </summary>
    Private Const ColumnIdentifier As String = "Identifier"

    ''' <summary>
    ''' Signature shared by the objProxyInvoke methods, so that Me.Invoke can call any of them with
    ''' the IAsyncResult packed in an object array.
    ''' </summary>
    Private Delegate Sub ProxyInvoke(ByVal objAsyncResult As IAsyncResult)

    ''' <summary>
    ''' Completion callbacks handed to ReadAsyncExecute. Each forwards the IAsyncResult through
    ''' Me.Invoke to its matching objProxyInvoke method, because that method touches controls and
    ''' must run on the UI thread. Invoke blocks until that method returns.
    ''' </summary>
    Private Sub ProxyCallBackRx(ByVal objAsyncResult As IAsyncResult)
        Me.Invoke(New ProxyInvoke(AddressOf objProxyInvokeRx), New Object() {objAsyncResult})
    End Sub

    Private Sub ProxyCallBackRequisition(ByVal objAsyncResult As IAsyncResult)
        Me.Invoke(New ProxyInvoke(AddressOf objProxyInvokeRequisition), New Object() {objAsyncResult})
    End Sub

    Private Sub ProxyCallBackLab(ByVal objAsyncResult As IAsyncResult)
        Me.Invoke(New ProxyInvoke(AddressOf objProxyInvokeLab), New Object() {objAsyncResult})
    End Sub

    Private Sub ProxyCallBackAppointment(ByVal objAsyncResult As IAsyncResult)
        Me.Invoke(New ProxyInvoke(AddressOf objProxyInvokeAppointment), New Object() {objAsyncResult})
    End Sub

    Private Sub ProxyCallBackEncounter(ByVal objAsyncResult As IAsyncResult)
        Me.Invoke(New ProxyInvoke(AddressOf objProxyInvokeEncounter), New Object() {objAsyncResult})
    End Sub

    Private Sub ProxyCallBackTask(ByVal objAsyncResult As IAsyncResult)
        Me.Invoke(New ProxyInvoke(AddressOf objProxyInvokeTask), New Object() {objAsyncResult})
    End Sub

    Private Sub ProxyCallBackReferral(ByVal objAsyncResult As IAsyncResult)
        Me.Invoke(New ProxyInvoke(AddressOf objProxyInvokeReferral), New Object() {objAsyncResult})
    End Sub

    ''' <summary>
    ''' Finishes a read on the UI thread. AsyncState must be the HeroClass.Proxy that started the
    ''' call, because EndExecute is called on it. Its Data node is read as XML into a typed set with
    ''' constraints off, so rows that break the schema's keys or relations still load. Any failure
    ''' in these steps is shown in a message box titled with the parent form's text, and the display
    ''' is left unchanged. The other objProxyInvoke methods repeat these steps with their own set
    ''' type and display property.
    ''' </summary>
    Private Sub objProxyInvokeRx(ByVal objAsyncResult As IAsyncResult)
        Try
            Dim objRetDataSet As New RxDataSet
            objRetDataSet.EnforceConstraints = False
            objRetDataSet.ReadXml(New Xml.XmlNodeReader(CType(objAsyncResult.AsyncState, HeroClass.Proxy).EndExecute(objAsyncResult).Data))
            Dim objDataProcess As New DataProcess
            objDataProcess.UnClean(objRetDataSet, False)
            ' A response whose identifiers do not cover the current request, such as one for an
            ' item the user has since moved away from, is discarded here.
            If ReadMatch(mobjInDataSet, objRetDataSet) Then
                mobjRetDataSet = objRetDataSet
                ' mobjRetDataSet is updated before rendering, so the next timer tick tests against
                ' this result.
                Me.DataSetRx = mobjRetDataSet
            End If
        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Critical, Me.ParentForm.Text)
        End Try
    End Sub

    Private Sub objProxyInvokeRequisition(ByVal objAsyncResult As IAsyncResult)
        Try
            Dim objRetDataSet As New RequisitionDataSet
            objRetDataSet.EnforceConstraints = False
            objRetDataSet.ReadXml(New Xml.XmlNodeReader(CType(objAsyncResult.AsyncState, HeroClass.Proxy).EndExecute(objAsyncResult).Data))
            Dim objDataProcess As New DataProcess
            objDataProcess.UnClean(objRetDataSet, False)
            If ReadMatch(mobjInDataSet, objRetDataSet) Then
                mobjRetDataSet = objRetDataSet
                Me.DataSetRequisition = mobjRetDataSet
            End If
        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Critical, Me.ParentForm.Text)
        End Try
    End Sub

    Private Sub objProxyInvokeLab(ByVal objAsyncResult As IAsyncResult)
        Try
            Dim objRetDataSet As New LabDataSet
            objRetDataSet.EnforceConstraints = False
            objRetDataSet.ReadXml(New Xml.XmlNodeReader(CType(objAsyncResult.AsyncState, HeroClass.Proxy).EndExecute(objAsyncResult).Data))
            Dim objDataProcess As New DataProcess
            objDataProcess.UnClean(objRetDataSet, False)
            If ReadMatch(mobjInDataSet, objRetDataSet) Then
                mobjRetDataSet = objRetDataSet
                Me.DataSetLab = mobjRetDataSet
            End If
        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Critical, Me.ParentForm.Text)
        End Try
    End Sub

    Private Sub objProxyInvokeAppointment(ByVal objAsyncResult As IAsyncResult)
        Try
            Dim objRetDataSet As New AppointmentDataSet
            objRetDataSet.EnforceConstraints = False
            objRetDataSet.ReadXml(New Xml.XmlNodeReader(CType(objAsyncResult.AsyncState, HeroClass.Proxy).EndExecute(objAsyncResult).Data))
            Dim objDataProcess As New DataProcess
            objDataProcess.UnClean(objRetDataSet, False)
            If ReadMatch(mobjInDataSet, objRetDataSet) Then
                mobjRetDataSet = objRetDataSet
                Me.DataSetAppointment = mobjRetDataSet
            End If
        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Critical, Me.ParentForm.Text)
        End Try
    End Sub

    Private Sub objProxyInvokeEncounter(ByVal objAsyncResult As IAsyncResult)
        Try
            Dim objRetDataSet As New EncounterDataSet
            objRetDataSet.EnforceConstraints = False
            objRetDataSet.ReadXml(New Xml.XmlNodeReader(CType(objAsyncResult.AsyncState, HeroClass.Proxy).EndExecute(objAsyncResult).Data))
            Dim objDataProcess As New DataProcess
            objDataProcess.UnClean(objRetDataSet, False)
            If ReadMatch(mobjInDataSet, objRetDataSet) Then
                mobjRetDataSet = objRetDataSet
                Me.DataSetEncounter = mobjRetDataSet
            End If
        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Critical, Me.ParentForm.Text)
        End Try
    End Sub

    Private Sub objProxyInvokeTask(ByVal objAsyncResult As IAsyncResult)
        Try
            Dim objRetDataSet As New TaskDataSet
            objRetDataSet.EnforceConstraints = False
            objRetDataSet.ReadXml(New Xml.XmlNodeReader(CType(objAsyncResult.AsyncState, HeroClass.Proxy).EndExecute(objAsyncResult).Data))
            Dim objDataProcess As New DataProcess
            objDataProcess.UnClean(objRetDataSet, False)
            If ReadMatch(mobjInDataSet, objRetDataSet) Then
                mobjRetDataSet = objRetDataSet
                Me.DataSetTask = mobjRetDataSet
            End If
        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Critical, Me.ParentForm.Text)
        End Try
    End Sub

    Private Sub objProxyInvokeReferral(ByVal objAsyncResult As IAsyncResult)
        Try
            Dim objRetDataSet As New ReferralDataSet
            objRetDataSet.EnforceConstraints = False
            objRetDataSet.ReadXml(New Xml.XmlNodeReader(CType(objAsyncResult.AsyncState, HeroClass.Proxy).EndExecute(objAsyncResult).Data))
            Dim objDataProcess As New DataProcess
            objDataProcess.UnClean(objRetDataSet, False)
            If ReadMatch(mobjInDataSet, objRetDataSet) Then
                mobjRetDataSet = objRetDataSet
                Me.DataSetReferral = mobjRetDataSet
            End If
        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Critical, Me.ParentForm.Text)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the request is one of the listed types, the result has that type's
    ''' number table, and every identifier row in the request equals the Identifier of at least one
    ''' returned row. Example: request identifiers A and B against returned rows A and C: A matches,
    ''' B finds none, so the function exits with False. The return value defaults to False, so a
    ''' null set, an unlisted type, a missing table or a request with no identifier rows all yield
    ''' False.
    ''' </summary>
    Private Function ReadMatch(ByVal objInDataSet As DataSet, ByVal objRetDataSet As DataSet) As Boolean
        ' And evaluates both sides, which is harmless here because each side is only a null test.
        If objInDataSet IsNot Nothing And objRetDataSet IsNot Nothing Then
            Dim objDataRow As DataRow
            ' The request is tested by its type, the result only by whether it has the matching
            ' number table.
            If TypeOf objInDataSet Is AppointmentsDataSet And objRetDataSet.Tables("AppointmentNo") IsNot Nothing Then
                For Each objAppointmentNo As AppointmentsDataSet.AppointmentNo In CType(objInDataSet, AppointmentsDataSet).AppointmentNos
                    ReadMatch = False
                    For Each objDataRow In objRetDataSet.Tables("AppointmentNo").Rows
                        ' A chosen identifier matches when any returned row carries it, and every
                        ' chosen identifier must match.
                        If objAppointmentNo.Identifier = CStr(objDataRow(ColumnIdentifier)) Then ReadMatch = True
                    Next
                    If Not ReadMatch Then Exit Function
                Next
            ElseIf TypeOf objInDataSet Is EncounterDataSet And objRetDataSet.Tables("EncounterNo") IsNot Nothing Then
                For Each objEncounterNo As EncounterDataSet.EncounterNo In CType(objInDataSet, EncounterDataSet).EncounterNos
                    ReadMatch = False
                    For Each objDataRow In objRetDataSet.Tables("EncounterNo").Rows
                        If objEncounterNo.Identifier = CStr(objDataRow(ColumnIdentifier)) Then ReadMatch = True
                    Next
                    If Not ReadMatch Then Exit Function
                Next
            ElseIf TypeOf objInDataSet Is RxDataSet And objRetDataSet.Tables("RxNo") IsNot Nothing Then
                For Each objRxNo As RxDataSet.RxNo In CType(objInDataSet, RxDataSet).RxNos
                    ReadMatch = False
                    For Each objDataRow In objRetDataSet.Tables("RxNo").Rows
                        If objRxNo.Identifier = CStr(objDataRow(ColumnIdentifier)) Then ReadMatch = True
                    Next
                    If Not ReadMatch Then Exit Function
                Next
            ElseIf TypeOf objInDataSet Is RequisitionDataSet And objRetDataSet.Tables("RequisitionNo") IsNot Nothing Then
                For Each objRequisitionNo As RequisitionDataSet.RequisitionNo In CType(objInDataSet, RequisitionDataSet).RequisitionNos
                    ReadMatch = False
                    For Each objDataRow In objRetDataSet.Tables("RequisitionNo").Rows
                        If objRequisitionNo.Identifier = CStr(objDataRow(ColumnIdentifier)) Then ReadMatch = True
                    Next
                    If Not ReadMatch Then Exit Function
                Next
            ElseIf TypeOf objInDataSet Is LabsDataSet And objRetDataSet.Tables("LabNo") IsNot Nothing Then
                For Each objLabNo As LabsDataSet.LabNo In CType(objInDataSet, LabsDataSet).LabNos
                    ReadMatch = False
                    For Each objDataRow In objRetDataSet.Tables("LabNo").Rows
                        If objLabNo.Identifier = CStr(objDataRow(ColumnIdentifier)) Then ReadMatch = True
                    Next
                    If Not ReadMatch Then Exit Function
                Next
            ElseIf TypeOf objInDataSet Is TasksDataSet And objRetDataSet.Tables("TaskNo") IsNot Nothing Then
                For Each objTaskNo As TasksDataSet.TaskNo In CType(objInDataSet, TasksDataSet).TaskNos
                    ReadMatch = False
                    For Each objDataRow In objRetDataSet.Tables("TaskNo").Rows
                        If objTaskNo.Identifier = CStr(objDataRow(ColumnIdentifier)) Then ReadMatch = True
                    Next
                    If Not ReadMatch Then Exit Function
                Next
            ElseIf TypeOf objInDataSet Is ReferralDataSet And objRetDataSet.Tables("ReferralNo") IsNot Nothing Then
                For Each objReferralNo As ReferralDataSet.ReferralNo In CType(objInDataSet, ReferralDataSet).ReferralNos
                    ReadMatch = False
                    For Each objDataRow In objRetDataSet.Tables("ReferralNo").Rows
                        If objReferralNo.Identifier = CStr(objDataRow(ColumnIdentifier)) Then ReadMatch = True
                    Next
                    If Not ReadMatch Then Exit Function
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes each appointment as formatted text into a hidden RichTextBox and hands its RTF to
    ''' tpeNotes. A Nothing value still sets tpeNotes, to the RTF of an empty box. The third
    ''' PasteData argument is True for each label and False for each value.
    ''' </summary>
    Private WriteOnly Property DataSetAppointment() As DataSet
        Set(ByVal Value As DataSet)
            Dim objRichTextBox As New RichTextBox
            objRichTextBox.Visible = False
            If Value IsNot Nothing Then
                Dim objFont As New Font("Lucida Console", 9)
                Dim objAppointmentDataSet As AppointmentDataSet = Value
                For Each objAppointment As AppointmentDataSet.Appointment In objAppointmentDataSet.Appointments
                    TemplateEditor.PasteData(objRichTextBox, "Date: ", True, objFont)
                    ' First ten characters of the date's string form in the current culture.
                    TemplateEditor.PasteData(objRichTextBox, Mid(CStr(objAppointment.BegDate), 1, 10), False, objFont)
                    TemplateEditor.PasteData(objRichTextBox, " Time: ", True, objFont)
                    ' hh:mm tt gives a 12-hour clock with an AM/PM designator.
                    TemplateEditor.PasteData(objRichTextBox, Format(objAppointment.BegDate, "hh:mm tt"), False, objFont)
                    TemplateEditor.PasteData(objRichTextBox, " Duration: ", True, objFont)
                    ' Duration in whole minutes, with seconds dropped. Example: 9:00 to 10:30 on
                    ' one day gives 0*1440 + 1*60 + 30 = 90, and a span of one day and two hours
                    ' gives 1440 + 120 = 1560.
                    TemplateEditor.PasteData(objRichTextBox, CStr(objAppointment.EndDate.Subtract(objAppointment.BegDate).Days * 1440 + objAppointment.EndDate.Subtract(objAppointment.BegDate).Hours * 60 + objAppointment.EndDate.Subtract(objAppointment.BegDate).Minutes) & vbCrLf, False, objFont)
                    ' Statuses, Priorities and Types are each walked in full inside the
                    ' appointment loop, so every row of those tables is written under every
                    ' appointment.
                    For Each objStatus As AppointmentDataSet.Status In objAppointmentDataSet.Statuses
                        TemplateEditor.PasteData(objRichTextBox, "Status: ", True, objFont)
                        TemplateEditor.PasteData(objRichTextBox, objStatus.Code, False, objFont)
                    Next
                    For Each objPriority As AppointmentDataSet.Priority In objAppointmentDataSet.Priorities
                        TemplateEditor.PasteData(objRichTextBox, " Priority: ", True, objFont)
                        TemplateEditor.PasteData(objRichTextBox, objPriority.Code, False, objFont)
                    Next
                    TemplateEditor.PasteData(objRichTextBox, " Type: ", True, objFont)
                    For Each objType As AppointmentDataSet.Type In objAppointmentDataSet.Types
                        TemplateEditor.PasteData(objRichTextBox, objType.Code, False, objFont)
                        ' A non-zero length converts to True, so the dash and description are
                        ' added only when the description is non-empty.
                        If Len(objType.Description) Then
                            TemplateEditor.PasteData(objRichTextBox, " - " & objType.Description, False, objFont)
                        End If
                    Next
                    TemplateEditor.PasteData(objRichTextBox, vbCrLf, False, objFont)
                    TemplateEditor.PasteData(objRichTextBox, "Re: ", True, objFont)
                    TemplateEditor.PasteData(objRichTextBox, objAppointment.Description & vbCrLf, False, objFont)
                    TemplateEditor.PasteData(objRichTextBox, "Location: ", True, objFont)
                    TemplateEditor.PasteData(objRichTextBox, objAppointment.Location & vbCrLf & vbCrLf, False, objFont)
                    TemplateEditor.PasteData(objRichTextBox, objAppointment.Notes, False, Nothing)
                Next
                ' The font is disposed only after every paste that uses it.
                objFont.Dispose()
            End If
            tpeNotes.Data = objRichTextBox.Rtf
            ' The box is disposed only after its RTF has been copied to tpeNotes.
            objRichTextBox.Dispose()
        End Set
    End Property

    ''' <summary>
    ''' Shows the plain notes of the last encounter row. When the set has no rows or Value is
    ''' Nothing, strData stays Nothing and tpeNotes is cleared.
    ''' </summary>
    Private WriteOnly Property DataSetEncounter() As DataSet
        Set(ByVal Value As DataSet)
            Dim strData As String
            If Value IsNot Nothing Then
                Dim objEncounterDataSet As EncounterDataSet = Value
                For Each objEncounter As EncounterDataSet.Encounter In objEncounterDataSet.Encounters
                    strData = objEncounter.Notes
                Next
            End If
            tpeNotes.Data = strData
        End Set
    End Property

    Private WriteOnly Property DataSetRx() As DataSet
        Set(ByVal Value As DataSet)
            tpeNotes.Data = "Rx to do"
        End Set
    End Property

    Private WriteOnly Property DataSetRequisition() As DataSet
        Set(ByVal Value As DataSet)
            tpeNotes.Data = "Requisition to do"
        End Set
    End Property

    ''' <summary>
    ''' Labs.LabReport fills a header and a body from the result. A non-empty header is pasted first
    ''' with no font and separated from the body by two line breaks. The body is pasted in Lucida
    ''' Console 9, and the box's RTF goes to tpeNotes even when Value is Nothing.
    ''' </summary>
    Private WriteOnly Property DataSetLab() As DataSet
        Set(ByVal Value As DataSet)
            Dim objRichTextBox As New windows.Forms.RichTextBox
            objRichTextBox.Visible = False
            If Value IsNot Nothing Then
                Dim strLabReportHead As String, strLabReportBody As String
                Call Labs.LabReport(CType(Value, LabDataSet), strLabReportHead, strLabReportBody)
                If Len(strLabReportHead) Then
                    TemplateEditor.PasteData(objRichTextBox, strLabReportHead, False, Nothing)
                    strLabReportBody = vbCrLf & vbCrLf & strLabReportBody
                End If
                Dim objFont As New Font("Lucida Console", 9)
                TemplateEditor.PasteData(objRichTextBox, strLabReportBody, False, objFont)
                objFont.Dispose()
            End If
            tpeNotes.Data = objRichTextBox.Rtf
            objRichTextBox.Dispose()
        End Set
    End Property

    Private WriteOnly Property DataSetTask() As DataSet
        Set(ByVal Value As DataSet)
            tpeNotes.Data = "Task to do"
        End Set
    End Property

    Private WriteOnly Property DataSetReferral() As DataSet
        Set(ByVal Value As DataSet)
            tpeNotes.Data = "Referral to do"
        End Set
    End Property

    ''' <summary>
    ''' Both child views are display-only. The 250 ms interval is the delay between assigning a
    ''' request and starting its read.
    ''' </summary>
    Private Sub ProgressView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.AttachmentView.IsReadOnly = True

        tpeNotes.IsReadOnly = True
        objTimer.Interval = 250 '1/4 second
    End Sub

    ''' <summary>
    ''' Entry point for the host through IData. Attachment sets skip the proxy read: the timer is
    ''' stopped, so a pending read for an earlier request does not start, and the set goes to
    ''' AttachmentView. Other sets start objTimer. Because the tick reads mobjInDataSet when it
    ''' fires, several assignments within one interval lead to a single read of the last one.
    ''' </summary>
    Private Property DataSet() As DataSet Implements HeroClass._Interface.IData.DataSet
        Get
        End Get
        Set(ByVal Value As DataSet)
            mobjInDataSet = Value
            If TypeOf mobjInDataSet Is AttachmentsDataSet Then
                objTimer.Stop()
                tpeNotes.Visible = False
                Me.AttachmentView.Visible = True
                ' AttachmentView is driven through its own IData interface, the same way the host
                ' drives this control.
                CType(Me.AttachmentView, HeroClass._Interface.IData).DataSet = Value
            Else
                objTimer.Start()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns to the notes layout with nothing shown. AttachmentView is emptied both by assigning
    ''' Nothing and through its own Clear. mobjInDataSet and mobjRetDataSet keep their values.
    ''' </summary>
    Private Sub Clear() Implements HeroClass._Interface.IData.Clear
        CType(Me.AttachmentView, HeroClass._Interface.IData).DataSet = Nothing
        tpeNotes.Data = Nothing
        tpeNotes.Visible = True
        CType(Me.AttachmentView, HeroClass._Interface.IData).Clear()
        Me.AttachmentView.Visible = False
    End Sub

    Private Sub LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet

    End Sub

    ''' <summary>
    ''' Runs once per request: the timer stops itself first, so the read is not repeated every
    ''' quarter second. The request's type chooses the callback and the numeric arguments passed to
    ''' ReadAsyncExecute. An unlisted type starts no read and leaves blnOK False.
    ''' </summary>
    Private Sub objTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles objTimer.Tick
        objTimer.Stop()
        tpeNotes.Visible = True
        Me.AttachmentView.Visible = False
        Dim blnOK As Boolean
        If TypeOf mobjInDataSet Is RxDataSet Then
            blnOK = Utility.ReadAsyncExecute(AddressOf ProxyCallBackRx, _
               20, _
               mobjInDataSet, _
               20, _
               19, _
               Me.ParentForm.Text)
        ElseIf TypeOf mobjInDataSet Is RequisitionDataSet Then
            blnOK = Utility.ReadAsyncExecute(AddressOf ProxyCallBackRequisition, _
               31, _
               mobjInDataSet, _
               31, _
               19, _
               Me.ParentForm.Text)
        ElseIf TypeOf mobjInDataSet Is LabsDataSet Then
            blnOK = Utility.ReadAsyncExecute(AddressOf ProxyCallBackLab, _
               1011, _
               mobjInDataSet, _
               21, _
               19, _
               Me.ParentForm.Text)
        ElseIf TypeOf mobjInDataSet Is AppointmentsDataSet Then
            blnOK = Utility.ReadAsyncExecute(AddressOf ProxyCallBackAppointment, _
               1003, _
               mobjInDataSet, _
               16, _
               19, _
               Me.ParentForm.Text)
        ElseIf TypeOf mobjInDataSet Is EncounterDataSet Then
            blnOK = Utility.ReadAsyncExecute(AddressOf ProxyCallBackEncounter, _
               19, _
               mobjInDataSet, _
               19, _
               19, _
               Me.ParentForm.Text)
        ElseIf TypeOf mobjInDataSet Is TasksDataSet Then
            blnOK = Utility.ReadAsyncExecute(AddressOf ProxyCallBackTask, _
               1008, _
               mobjInDataSet, _
               18, _
               19, _
               Me.ParentForm.Text)
        ElseIf TypeOf mobjInDataSet Is ReferralDataSet Then
            blnOK = Utility.ReadAsyncExecute(AddressOf ProxyCallBackReferral, _
               25, _
               mobjInDataSet, _
               25, _
               19, _
               Me.ParentForm.Text)
        End If
        ' Notes shown for an earlier request stay only when the read started and the result
        ' already held covers every identifier of the new request. Otherwise they are cleared
        ' until a callback delivers a matching result.
        If Not blnOK OrElse Not ReadMatch(mobjInDataSet, mobjRetDataSet) Then
            tpeNotes.Data = Nothing
        End If
    End Sub

End Class
