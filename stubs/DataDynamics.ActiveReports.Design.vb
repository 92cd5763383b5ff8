' Stand-in for the DataDynamics ActiveReports 3 end-user designer and report explorer (part of the
' report engine stand-in): the layout is edited as its text; the controls named on the caret's line
' are the selection; the explorer lists the sections, their controls and the data source's fields.
' Only the members that PelreNex's Designer form calls.
Imports System.Collections.Generic
Imports System.IO

Namespace DataDynamics.ActiveReports.Design

    ''' <summary>
    ''' Edits to the layout text reach the report only when Report is next read, which parses the
    ''' text into a fresh report. Selection and the toolbar queries read it the same way.
    ''' ReportExplorer builds its tree once, when ReportDesigner is set, so it does not follow later
    ''' edits until it is set again.
    ''' </summary>
    Public Enum DesignerAction
        AligntoGrid
        Bottoms
        BringToFront
        CenterHor
        CenterVert
        Centers
        FontBold
        FontItalic
        FontUnderline
        FormatBullets
        FormatDecreaseIndent
        FormatIncreaseIndent
        HorizSpaceDecr
        HorizSpaceEq
        HorizSpaceIncr
        HorizSpaceRemove
        Lefts
        Middles
        Open
        ParaCenter
        ParaJustify
        ParaLeft
        ParaRight
        ReOrderGroups
        ReportSettings
        Rights
        SameHeight
        SameSize
        SameWidth
        Save
        Sendtoback
        ToggleGrid
        Tops
        VerticalSpaceDecr
        VerticalSpaceEq
        VerticalSpaceIncr
        VerticalSpaceRemove
        ViewCode
    End Enum

    Public Class Designer
        Inherits System.Windows.Forms.UserControl

        Private WithEvents mobjEditor As New System.Windows.Forms.TextBox
        Private mobjReport As New ActiveReport3
        Private mblnEdited As Boolean
        Private mblnShowing As Boolean
        Private mintLine As Integer = -1
        Private mobjToolBoxItem As Object

        Public Event StatusChanged(ByVal sender As Object, ByVal e As EventArgs)
        Public Event SelectionChanged()

        ''' <summary>
        ''' These settings are only stored and nothing in this stub reads them, whereas the
        ''' ActiveReports designer uses PropertyGrid and Toolbox to show the selection's properties
        ''' and its toolbox, and acts on the flags.
        ''' </summary>
        Public Property EnablePreview As Boolean
        Public Property IsDirty As Boolean
        Public Property LockControls As Boolean
        Public Property ReportTabsVisible As Boolean
        Public Property ShowDataSourceIcon As Boolean
        Public Property PropertyGrid As System.Windows.Forms.PropertyGrid
        Public Property Toolbox As Object

        Public Sub New()
            mobjEditor.Multiline = True
            mobjEditor.ScrollBars = ScrollBars.Both
            mobjEditor.WordWrap = False
            mobjEditor.AcceptsTab = True
            mobjEditor.Font = New Font(FontFamily.GenericMonospace, 9)
            mobjEditor.Dock = DockStyle.Fill
            Controls.Add(mobjEditor)
            ShowLayout()
        End Sub

        ''' <summary>
        ''' The report being designed; text typed in the editor is taken into it first.
        ''' </summary>
        Public ReadOnly Property Report As ActiveReport3
            Get
                If mblnEdited Then
                    mblnEdited = False
                    Dim objReport As New ActiveReport3
                    objReport.LoadLayout(New MemoryStream(System.Text.Encoding.UTF8.GetBytes(mobjEditor.Text)))
                    mobjReport = objReport
                End If
                Return mobjReport
            End Get
        End Property

        ''' <summary>
        ''' The controls named on the caret's line of the layout text.
        ''' </summary>
        Public ReadOnly Property Selection As List(Of Object)
            Get
                Dim objSelection As New List(Of Object)
                Dim intLine As Integer = mobjEditor.GetLineFromCharIndex(mobjEditor.SelectionStart)
                If intLine < 0 OrElse intLine >= mobjEditor.Lines.Length Then Return objSelection
                For Each objSection As Section In Report.Sections
                    For Each objControl As ARControl In objSection.Controls
                        If objControl.Name <> "" AndAlso mobjEditor.Lines(intLine).Contains("Name=""" & objControl.Name & """") Then objSelection.Add(objControl)
                    Next
                Next
                Return objSelection
            End Get
        End Property

        ''' <summary>
        ''' Setting a toolbox item's name inserts a control of that type at the caret.
        ''' </summary>
        Public Property ToolBoxItem As Object
            Get
                Return mobjToolBoxItem
            End Get
            Set(ByVal Value As Object)
                mobjToolBoxItem = Value
                If TypeOf Value Is String Then
                    Dim intCount As Integer = 1
                    For Each objSection As Section In Report.Sections
                        intCount += objSection.Controls.Count
                    Next
                    mobjEditor.SelectedText = "<Control Type=""" & CStr(Value) & """ Name=""" & CStr(Value) & intCount & """ DataField="""" Text="""" />" & vbCrLf
                End If
            End Set
        End Property

        Public Sub NewReport()
            mobjReport = New ActiveReport3
            ShowLayout()
        End Sub

        Public Sub LoadReport(ByVal objStream As Stream)
            Dim objReport As New ActiveReport3
            objReport.LoadLayout(objStream)
            mobjReport = objReport
            ShowLayout()
        End Sub

        Public Sub SaveReport(ByVal objStream As Stream)
            Dim objText As New MemoryStream
            Report.SaveLayout(objText)
            objText.Position = 0
            objText.CopyTo(objStream)
            ShowLayout()
        End Sub

        ''' <summary>
        ''' Open and Save use a layout file; the font styles apply to the selected text controls.
        ''' The layout actions of a drawing surface have no meaning in the text and stay disabled.
        ''' </summary>
        Public Sub ExecuteAction(ByVal enumAction As DesignerAction)
            ' Any action not matched here changes nothing and only raises StatusChanged, whereas
            ' the ActiveReports designer carries out alignment, spacing, ordering and paragraph
            ' actions on its design surface.
            Select Case enumAction
                Case DesignerAction.Open
                    Using objDialog As New OpenFileDialog
                        If objDialog.ShowDialog() = DialogResult.OK Then
                            Using objStream As Stream = File.OpenRead(objDialog.FileName)
                                LoadReport(objStream)
                            End Using
                        End If
                    End Using
                Case DesignerAction.Save
                    Using objDialog As New SaveFileDialog
                        If objDialog.ShowDialog() = DialogResult.OK Then
                            Using objStream As Stream = File.Create(objDialog.FileName)
                                SaveReport(objStream)
                            End Using
                        End If
                    End Using
                Case DesignerAction.FontBold, DesignerAction.FontItalic, DesignerAction.FontUnderline
                    Dim objStyle As FontStyle = FontStyleOf(enumAction)
                    For Each objControl As Object In Selection
                        If Not TypeOf objControl Is ARControl OrElse TypeOf objControl Is RichTextBox Then Continue For
                        Dim objFont As Font = objControl.Font
                        objControl.Font = New Font(objFont, objFont.Style Xor objStyle)
                    Next
                    ShowLayout()
                    IsDirty = True
            End Select
            RaiseEvent StatusChanged(Me, EventArgs.Empty)
        End Sub

        Public Function QueryActionEnabled(ByVal enumAction As DesignerAction) As Boolean
            Select Case enumAction
                Case DesignerAction.Open, DesignerAction.Save
                    Return True
                Case DesignerAction.FontBold, DesignerAction.FontItalic, DesignerAction.FontUnderline
                    Return FirstTextControl() IsNot Nothing
            End Select
            Return False
        End Function

        Public Function QueryActionChecked(ByVal enumAction As DesignerAction) As Boolean
            Dim objControl As Object = FirstTextControl()
            Select Case enumAction
                Case DesignerAction.FontBold, DesignerAction.FontItalic, DesignerAction.FontUnderline
                    Return objControl IsNot Nothing AndAlso (CType(objControl.Font, Font).Style And FontStyleOf(enumAction)) <> 0
            End Select
            Return False
        End Function

        Private Function FirstTextControl() As Object
            For Each objControl As Object In Selection
                If TypeOf objControl Is TextBox OrElse TypeOf objControl Is Label OrElse TypeOf objControl Is CheckBox Then Return objControl
            Next
            Return Nothing
        End Function

        Private Shared Function FontStyleOf(ByVal enumAction As DesignerAction) As FontStyle
            Select Case enumAction
                Case DesignerAction.FontBold : Return FontStyle.Bold
                Case DesignerAction.FontItalic : Return FontStyle.Italic
                Case Else : Return FontStyle.Underline
            End Select
        End Function

        ''' <summary>
        ''' Shows the report's layout text as the report would save it.
        ''' </summary>
        Private Sub ShowLayout()
            Dim objText As New MemoryStream
            mobjReport.SaveLayout(objText)
            mblnShowing = True
            mobjEditor.Text = System.Text.Encoding.UTF8.GetString(objText.ToArray).TrimStart(ChrW(&HFEFF))
            mblnShowing = False
            mblnEdited = False
        End Sub

        Private Sub mobjEditor_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mobjEditor.TextChanged
            If mblnShowing Then Exit Sub
            mblnEdited = True
            IsDirty = True
            RaiseEvent StatusChanged(Me, EventArgs.Empty)
        End Sub

        Private Sub mobjEditor_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles mobjEditor.Enter
            If Not mblnEdited Then ShowLayout()
        End Sub

        Private Sub mobjEditor_CaretMoved(ByVal sender As Object, ByVal e As EventArgs) Handles mobjEditor.KeyUp, mobjEditor.MouseUp
            Dim intLine As Integer = mobjEditor.GetLineFromCharIndex(mobjEditor.SelectionStart)
            If intLine <> mintLine Then
                mintLine = intLine
                RaiseEvent SelectionChanged()
                RaiseEvent StatusChanged(Me, EventArgs.Empty)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' A tree of the designer's report: its sections and their controls, and the fields of the
    ''' data source's first record.
    ''' </summary>
    Public Class ReportExplorer
        Inherits System.Windows.Forms.UserControl

        Private mobjTree As New TreeView
        Private mobjDesigner As Designer

        Public Sub New()
            mobjTree.Dock = DockStyle.Fill
            Controls.Add(mobjTree)
        End Sub

        Public Property ReportDesigner As Designer
            Get
                Return mobjDesigner
            End Get
            Set(ByVal Value As Designer)
                mobjDesigner = Value
                mobjTree.Nodes.Clear()
                If Value Is Nothing Then Exit Property
                Dim objReport As ActiveReport3 = Value.Report
                For Each objSection As Section In objReport.Sections
                    Dim objNode As TreeNode = mobjTree.Nodes.Add(objSection.Name)
                    For Each objControl As ARControl In objSection.Controls
                        objNode.Nodes.Add(objControl.Name)
                    Next
                Next
                Dim objFields As TreeNode = mobjTree.Nodes.Add("Fields")
                If TypeOf objReport.DataSource Is DataSources.XMLDataSource Then
                    Dim objSource As DataSources.XMLDataSource = CType(objReport.DataSource, DataSources.XMLDataSource)
                    Try
                        For Each objRecord As Xml.XmlNode In objSource.Records()
                            For Each objField As Xml.XmlNode In objRecord.ChildNodes
                                objFields.Nodes.Add(objField.LocalName)
                            Next
                            Exit For
                        Next
                    Catch objException As Xml.XPath.XPathException
                        objFields.Nodes.Add(objException.Message)
                    End Try
                End If
                mobjTree.ExpandAll()
            End Set
        End Property
    End Class

End Namespace
