''' <summary>
''' Fetches clinical records through the parent form and shows them two ways: as an XML file opened
''' in a web browser, and as formatted rich text loaded into a template editor. Load or Activate
''' calls ReportLoad, which rebuilds both views and starts a timer; the tick fetches the rows, joins
''' them into one XML document, saves it, and walks its tree to build the rich text. The walk shares
''' the m-prefixed fields across recursive calls, holding a label's text until the next record,
''' category or label node or the end of the tick writes it out. The parent form is cast to both
''' IData and IRecord.
''' </summary>
Public Class PatientOmdCds
    Implements HeroClass._Interface.IData

    Private mobjDataSet As HeroClass.CdsDataSet
    Private mobjTemplateEditor As TemplateEditor
    Private mobjWebBrowser As WebBrowser
    Private mobjRichTextBox As RichTextBox
    Private mobjFontNormal As Font
    Private mobjFontHeader As Font

    Private mblnRoot As Boolean
    ''' <summary>
    ''' Counts values already added under the ResidualInfo label, so long lists wrap after
    ''' ResidualInfoMaxCnt values.
    ''' </summary>
    Private mintResidualInfoCnt As Integer
    Private mstrElement As String
    ''' <summary>
    ''' Text of the current label, held back until the next node at depth 1 to 3, or the end of the
    ''' tick, pastes it.
    ''' </summary>
    Private mstrText As String
    Private mstrCategory As String

    Private Const ResidualInfoMaxCnt As Integer = 4

    Private Const ElementDelimit As String = ": "
    Private Const DataDelimit As String = " | "
    Private Const PreAttributeDelimit As String = "["
    Private Const PostAttributeDelimit As String = "]"
    Private Const ResidualInfoPad As String = "                "
    Private Const ResidualInfoElement As String = "ResidualInfo"

    ''' <summary>
    ''' Recursion depth compared as an integer: 0 is the root, 1 a patient record, 2 a category, 3 a
    ''' label; anything deeper goes to Case Else.
    ''' </summary>
    Private Enum XmlDocumentLevel
        Root
        PatientRecord
        Category
        Label
    End Enum

    Private ReadOnly Property FormData() As HeroClass._Interface.IData
        Get
            Return CType(Me.ParentForm, HeroClass._Interface.IData)
        End Get
    End Property


    ''' <summary>
    ''' mobjDataSet is set only by the timer tick, so this reloads only before the first fetch or
    ''' after myClear or the DataSet setter has dropped it.
    ''' </summary>
    Public Sub Activate()
        Application.DoEvents()

        If mobjDataSet Is Nothing Then Call ReportLoad()
    End Sub

    ''' <summary>
    ''' Replaces both views with new controls and starts the timer, so the fetch runs on a later
    ''' tick rather than inside this call.
    ''' </summary>
    Private Sub ReportLoad()
        HeroApplication.WaitCursor(True)

        If Not mobjTemplateEditor Is Nothing Then mobjTemplateEditor.Dispose()
        If Not mobjWebBrowser Is Nothing Then mobjWebBrowser.Dispose()

        mobjTemplateEditor = New TemplateEditor
        mobjTemplateEditor.Dock = DockStyle.Fill

        mobjWebBrowser = New WebBrowser
        mobjWebBrowser.Dock = DockStyle.Fill

        ' Must follow creation of both controls because it sets their Visible flags; exactly one
        ' of the two is shown.
        Call radImport_Click(Me, Nothing)

        pnlMain.Controls.Clear()
        pnlMain.Controls.AddRange(New Control() {mobjTemplateEditor, mobjWebBrowser})

        objTimer.Start()
    End Sub

    Private Sub PatientOmdCds_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Application.DoEvents()
        Call ReportLoad()
    End Sub

    Private Sub radImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radImport.Click, radTemplateEditor.Click
        mobjTemplateEditor.Visible = radTemplateEditor.Checked
        mobjWebBrowser.Visible = Not mobjTemplateEditor.Visible
    End Sub

    Private Property myDataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get
            Dim objDataSet As System.Data.DataSet

            Return objDataSet
        End Get
        Set(ByVal Value As System.Data.DataSet)
            ' The incoming value itself is never stored; a non-null value only drops the cached
            ' data and reloads, and only when data was already loaded.
            If (Not mobjDataSet Is Nothing) AndAlso (Not Value Is Nothing) Then
                mobjDataSet = Nothing

                Call Activate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The next Activate will see Nothing and reload.
    ''' </summary>
    Private Sub myClear() Implements HeroClass._Interface.IData.Clear
        mobjDataSet = Nothing
    End Sub

    Private Sub myLoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet

    End Sub

    Private Sub objTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objTimer.Tick

        Dim objDataSet As HeroClass.ReportsDataSet
        Dim objReportsDataSetReportsRow As HeroClass.ReportsDataSet.Report
        Dim objCdsDataSetOmdCdsRow As HeroClass.CdsDataSet.OmdCds
        Dim strXml As String

        ' Stopped first so each ReportLoad produces a single fetch.
        objTimer.Stop()

        If radTemplateEditor.Enabled Then
            objDataSet = New HeroClass.ReportsDataSet
            objReportsDataSetReportsRow = objDataSet.Reports.NewReport
            With objReportsDataSetReportsRow
                .DataSetType = -1
                .Override = ""
            End With

            ' Throws InvalidCastException unless the parent form implements IRecord and the result
            ' is a CdsDataSet.
            mobjDataSet = CType(CType(Me.ParentForm, HeroClass._Interface.IRecord).FetchData(objReportsDataSetReportsRow, 0, 19, #12/30/1899#, #12/30/1899#, ""), HeroClass.CdsDataSet)

            For Each objCdsDataSetOmdCdsRow In mobjDataSet.OmdCdses
                ' strXml starts as Nothing, which Len treats as zero, so only the first row opens
                ' the Root element; with no rows nothing is saved or shown.
                If Len(strXml) = 0 Then strXml = "<Root>"
                ' Each row holds an escaped XML fragment. Only &lt; and &gt; are turned back into
                ' markup, and the fragments are joined under one Root element so several records
                ' form a single document.
                strXml &= Replace(Replace(objCdsDataSetOmdCdsRow.XmlText, "&lt;", "<"), "&gt;", ">")
            Next

            If Len(strXml) Then
                strXml &= "</Root>"

                Dim strFileName As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\" & "$$$" & ".xml"
                Dim blnRetry As Boolean
                Dim objXmlDocument As New Xml.XmlDocument
                ' With no resolver, external DTDs and entities are not fetched while parsing.
                objXmlDocument.XmlResolver = Nothing
                objXmlDocument.LoadXml(strXml)

                ' Save is repeated while it throws and the user chooses to retry. The
                ' browser below opens this same file.
                Do : blnRetry = False
                    Try
                        objXmlDocument.Save(strFileName)
                    Catch ex As Exception
                        blnRetry = (MsgBox(ex.Message, MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, Text) = MsgBoxResult.Retry)
                    End Try : Loop While blnRetry

                Call HeroApplication.WaitCursor(True)
                ' Objects from an earlier tick are disposed before new ones replace them; the
                ' hidden box exists only to build RTF.
                If Not mobjRichTextBox Is Nothing Then mobjRichTextBox.Dispose()
                If Not mobjFontNormal Is Nothing Then mobjFontNormal.Dispose()
                If Not mobjFontHeader Is Nothing Then mobjFontHeader.Dispose()
                mobjRichTextBox = New RichTextBox
                mobjRichTextBox.Visible = False
                mobjFontNormal = New Font("Lucida Console", 9.0F)
                mobjFontHeader = New Font("Lucida Console", 14.0F)
                Call RecurseXmlDocument(objXmlDocument.DocumentElement, 0)

                ' The last label's text is still pending after the walk, because text is normally
                ' pasted only when the next node at depth 1 to 3 begins.
                If Len(mstrText) Then Call TemplateEditor.PasteData(mobjRichTextBox, mstrText & vbCrLf, False, mobjFontNormal)

                mobjTemplateEditor.Data = mobjRichTextBox.Rtf

                mobjWebBrowser.Navigate(strFileName)
            End If
        End If

        Call HeroApplication.WaitCursor(False)
    End Sub

    ''' <summary>
    ''' Depth-first walk: each node first flushes pending text if it sits at depth 1 to 3, then
    ''' updates the shared state for its depth, then visits its children at depth plus one. A label
    ''' element L with one attribute valued v and text t gives "L: " in bold, then "[v] | t", since
    ''' its text node is at depth 4.
    ''' </summary>
    Private Sub RecurseXmlDocument(ByVal objXmlNode As Xml.XmlNode, ByVal intLevel As Integer)
        Dim objChildXmlNode As Xml.XmlNode
        Dim objXmlAttribute As Xml.XmlAttribute
        Dim strData As String
        Dim strElement As String = ""

        strData = ""

        Select Case objXmlNode.NodeType
            Case Xml.XmlNodeType.Element
                strElement = objXmlNode.Name
            Case Xml.XmlNodeType.Text
                ' Cleaned by the current label's name, not by the text node's own parent.
                strData = Clean(objXmlNode.Value, mstrElement)
        End Select

        If Not objXmlNode.Attributes Is Nothing Then
            For Each objXmlAttribute In objXmlNode.Attributes
                ' Each attribute overwrites strData, so only the last attribute's value is kept.
                strData = PreAttributeDelimit & objXmlAttribute.Value & PostAttributeDelimit
            Next
        End If

        Select Case intLevel
            Case XmlDocumentLevel.Label, XmlDocumentLevel.Category, XmlDocumentLevel.PatientRecord
                If Len(mstrText) Then Call TemplateEditor.PasteData(mobjRichTextBox, mstrText & vbCrLf, False, mobjFontNormal)
        End Select

        Select Case intLevel
            Case XmlDocumentLevel.Root
                mblnRoot = True
                mstrText = ""
            Case XmlDocumentLevel.PatientRecord
                mstrElement = ""
                mstrText = ""
                mstrCategory = ""
            Case XmlDocumentLevel.Category
                mstrText = ""

                ' A large header is pasted only when the category name changes; a repeat of the
                ' same name gets just a blank line. mstrCategory is reset for each patient record,
                ' so each record starts with a header, and mblnRoot leaves out the leading line
                ' break before the very first one.
                If mstrCategory <> strElement Then
                    Call TemplateEditor.PasteData(mobjRichTextBox, IIf(mblnRoot, "", vbCrLf) & strElement & vbCrLf & vbCrLf, True, mobjFontHeader)
                    mblnRoot = False
                Else
                    Call TemplateEditor.PasteData(mobjRichTextBox, vbCrLf, False, mobjFontNormal)
                End If

                mstrCategory = strElement
            Case XmlDocumentLevel.Label
                mstrText = strData
                Call TemplateEditor.PasteData(mobjRichTextBox, strElement & ElementDelimit, True, mobjFontNormal)
                mstrElement = strElement
                mintResidualInfoCnt = 0
            Case Else
                If Len(strData) Then
                    If Len(mstrText) Then mstrText &= DataDelimit

                    If mstrElement = ResidualInfoElement Then
                        ' With values a to e under ResidualInfo, the fifth value finds the count
                        ' at 4, so the trailing " | " is cut and a line break plus sixteen spaces
                        ' is added, giving "a | b | c | d", then a padded "e" with the count back
                        ' at 1.
                        If mintResidualInfoCnt = ResidualInfoMaxCnt Then
                            mintResidualInfoCnt = 0
                            mstrText = Mid(mstrText, 1, Len(mstrText) - Len(DataDelimit)) & vbCrLf & ResidualInfoPad
                        End If

                        mintResidualInfoCnt += 1
                    End If
                End If

                mstrText &= strData
        End Select

        For Each objChildXmlNode In objXmlNode.ChildNodes
            RecurseXmlDocument(objChildXmlNode, intLevel + 1)
        Next
    End Sub

    Private Function Clean(ByVal strData As String, ByVal strElement As String) As String
       ' "Content" text becomes a fixed notice; clinical notes lose only tabs and keep their line
       ' breaks; every other value loses tabs, CR and LF and is trimmed, so multi-line values fold
       ' onto one line.
       Select Case strElement
            Case "Content"
                Clean = "Please see Attachment"
            Case "MyClinicalNotesContent"
                Clean = Replace(strData, vbTab, "")
            Case Else
                Clean = Trim( _
                    Replace( _
                        Replace( _
                            Replace(strData, vbTab, ""), _
                                    vbCr, ""), _
                                    vbLf, _
                                    "") _
                        )
            End Select
    End Function
End Class
