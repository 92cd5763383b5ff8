' Stand-in for the DataDynamics ActiveReports 3 report engine (a renderer, which is not rebuilt here):
' the report loads its layout text, binds the <Root> XML data by the layout's RecordsetPattern, fills
' its text boxes and lays the records' fields out as text pages, which Document prints and previews
' through System.Drawing.Printing and the Export classes write to files. The layout's script is kept
' as text but not run. Only the members that HeroControl and PelreNex call.
'
' The layout text it reads: any root element holding
'   <Style Name="..."/>                                    the style sheet (class names)
'   <Script>...</Script>                                   the script text
'   <DataSource RecordsetPattern="XPath" FileURL="..."/>   any element with a RecordsetPattern attribute
'   <Section Type="ReportHeader|PageHeader|Detail|..." Name="...">
'     <Control Type="TextBox|Field|Label|CheckBox|RichTextBox|..." Name="..." DataField="XPath"
'              Text="..." Font="Arial, 10pt" ClassName="..."/>
'   </Section>
' A Detail section repeats for each record, PageHeader/PageFooter sections on each page, and every
' other section is laid out once where it stands.
Imports System.Collections.Generic
Imports System.IO
Imports System.Text.RegularExpressions

Namespace DataDynamics.ActiveReports

    Public Class ActiveReport3
        Private Const BlankLayout As String = "<Report><StyleSheet><Style Name=""Normal"" /></StyleSheet><Script /><Sections><Section Type=""Detail"" Name=""Detail"" /></Sections></Report>"
        Private Const LinesPerPage As Integer = 60

        Private mobjLayout As Xml.XmlDocument
        Private mobjSections As New SectionCollection
        Private mobjStyleSheet As New StyleSheet
        Private mobjDocument As New Document.Document
        Private mobjScriptReferences As New List(Of String)

        Public Property DataSource As Object
        Public Property Script As String = ""

        Public Sub New()
            LoadLayout(New MemoryStream(System.Text.Encoding.UTF8.GetBytes(BlankLayout)))
        End Sub

        Public ReadOnly Property Sections As SectionCollection
            Get
                Return mobjSections
            End Get
        End Property

        Public ReadOnly Property StyleSheet As StyleSheet
            Get
                Return mobjStyleSheet
            End Get
        End Property

        Public ReadOnly Property Document As Document.Document
            Get
                Return mobjDocument
            End Get
        End Property

        ''' <summary>
        ''' Assemblies the script may use; kept with the report, as the script is not run here.
        ''' </summary>
        Public Sub AddScriptReference(ByVal strPath As String)
            mobjScriptReferences.Add(strPath)
        End Sub

        Public Sub LoadLayout(ByVal objStream As Stream)
            mobjLayout = New Xml.XmlDocument
            mobjLayout.XmlResolver = Nothing
            mobjLayout.Load(objStream)
            mobjSections = New SectionCollection
            mobjStyleSheet = New StyleSheet
            DataSource = Nothing
            Script = ""
            For Each objElement As Xml.XmlElement In mobjLayout.GetElementsByTagName("*")
                Select Case objElement.LocalName
                    Case "Section"
                        mobjSections.Add(New Section(objElement))
                    Case "Style"
                        mobjStyleSheet.Add(New Style(objElement.GetAttribute("Name")))
                    Case "Script"
                        Script = objElement.InnerText
                    Case Else
                        If DataSource Is Nothing AndAlso objElement.HasAttribute("RecordsetPattern") Then
                            DataSource = New DataSources.XMLDataSource(objElement)
                        End If
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Writes the layout back with the report's current script, data source and control settings.
        ''' </summary>
        Friend Sub SaveLayout(ByVal objStream As Stream)
            Dim objRoot As Xml.XmlElement = mobjLayout.DocumentElement
            Dim objScript As Xml.XmlNode = objRoot.SelectSingleNode("//Script")
            If objScript Is Nothing Then objScript = objRoot.AppendChild(mobjLayout.CreateElement("Script"))
            objScript.RemoveAll()
            If Script <> "" Then objScript.InnerText = Script
            If TypeOf DataSource Is DataSources.XMLDataSource Then
                CType(DataSource, DataSources.XMLDataSource).Save(objRoot)
            End If
            mobjLayout.Save(objStream)
        End Sub

        ''' <summary>
        ''' Lays the sections out over the data source's records into the document's pages.
        ''' </summary>
        Public Sub Run(ByVal blnSyncDocument As Boolean)
            Dim objRecords As New List(Of Xml.XmlNode)
            Dim objBody As New List(Of String())
            Dim objPageHeader As New List(Of String())
            Dim objPageFooter As New List(Of String())
            If TypeOf DataSource Is DataSources.XMLDataSource Then
                For Each objRecord As Xml.XmlNode In CType(DataSource, DataSources.XMLDataSource).Records()
                    objRecords.Add(objRecord)
                Next
            End If
            For Each objSection As Section In mobjSections
                If objSection.Kind Like "*Detail*" Then
                    For Each objRecord As Xml.XmlNode In objRecords
                        objBody.Add(objSection.Render(objRecord))
                    Next
                ElseIf objSection.Kind Like "PageHeader*" Then
                    objPageHeader.Add(objSection.Render(Nothing))
                ElseIf objSection.Kind Like "PageFooter*" Then
                    objPageFooter.Add(objSection.Render(Nothing))
                Else
                    objBody.Add(objSection.Render(If(objRecords.Count = 0, Nothing, objRecords(0))))
                End If
            Next
            Dim intWidths As Integer() = ColumnWidths(objPageHeader, objBody, objPageFooter)
            Dim intBodyLines As Integer = Math.Max(1, LinesPerPage - objPageHeader.Count - objPageFooter.Count)
            mobjDocument.Pages.Clear()
            Dim intLine As Integer = 0
            Do
                Dim objPage As New Document.Page
                objPage.Add(objPageHeader, intWidths)
                objPage.Add(objBody.GetRange(intLine, Math.Min(intBodyLines, objBody.Count - intLine)), intWidths)
                objPage.Add(objPageFooter, intWidths)
                mobjDocument.Pages.Add(objPage)
                intLine += intBodyLines
            Loop While intLine < objBody.Count
        End Sub

        ''' <summary>
        ''' The width of each column: the longest text that any line puts in it.
        ''' </summary>
        Private Shared Function ColumnWidths(ByVal ParamArray objLines As List(Of String())()) As Integer()
            Dim intWidths As New List(Of Integer)
            For Each objList As List(Of String()) In objLines
                For Each strCells As String() In objList
                    For i As Integer = 0 To strCells.Length - 1
                        If i = intWidths.Count Then intWidths.Add(0)
                        intWidths(i) = Math.Max(intWidths(i), strCells(i).Length)
                    Next
                Next
            Next
            Return intWidths.ToArray
        End Function
    End Class

    Public Class SectionCollection
        Inherits List(Of Section)

        Default Public Overloads ReadOnly Property Item(ByVal strName As String) As Section
            Get
                Return Find(Function(objSection) objSection.Name = strName)
            End Get
        End Property
    End Class

    Public Class Section
        Private mobjControls As New List(Of ARControl)

        Friend Name As String
        Friend Kind As String

        Friend Sub New(ByVal objElement As Xml.XmlElement)
            Name = objElement.GetAttribute("Name")
            Kind = If(objElement.HasAttribute("Type"), objElement.GetAttribute("Type"), Name)
            For Each objChild As Xml.XmlNode In objElement.ChildNodes
                If objChild.LocalName = "Control" Then mobjControls.Add(ARControl.Create(CType(objChild, Xml.XmlElement)))
            Next
        End Sub

        Public ReadOnly Property Controls As List(Of ARControl)
            Get
                Return mobjControls
            End Get
        End Property

        ''' <summary>
        ''' One line of the section: the text of each control that shows text, in layout order.
        ''' </summary>
        Friend Function Render(ByVal objRecord As Xml.XmlNode) As String()
            Dim strCells As New List(Of String)
            For Each objControl As ARControl In mobjControls
                Dim strText As String = objControl.Render(objRecord)
                If Not strText Is Nothing Then strCells.Add(strText.Replace(vbCr, "").Replace(vbLf, " "))
            Next
            Return strCells.ToArray
        End Function
    End Class

    ''' <summary>
    ''' A control of a section. Controls that show no text (lines, shapes, pictures) render Nothing.
    ''' </summary>
    Public Class ARControl
        Friend Element As Xml.XmlElement

        Public Property Name As String

        Friend Shared Function Create(ByVal objElement As Xml.XmlElement) As ARControl
            Dim strType As String = objElement.GetAttribute("Type")
            Dim objControl As ARControl
            If strType Like "*RichTextBox*" OrElse strType Like "*RTF*" Then
                objControl = New RichTextBox
            ElseIf strType Like "*Label*" Then
                objControl = New Label
            ElseIf strType Like "*CheckBox*" Then
                objControl = New CheckBox
            ElseIf strType Like "*Field*" OrElse strType Like "*TextBox*" Then
                objControl = New TextBox
            Else
                objControl = New ARControl
            End If
            objControl.Element = objElement
            objControl.Name = objElement.GetAttribute("Name")
            Return objControl
        End Function

        Friend Overridable Function Render(ByVal objRecord As Xml.XmlNode) As String
            Return Nothing
        End Function

        ''' <summary>
        ''' The text of the record's node at the control's DataField, or Nothing when there is none.
        ''' </summary>
        Protected Function FieldText(ByVal objRecord As Xml.XmlNode) As String
            Dim strDataField As String = Element.GetAttribute("DataField")
            If objRecord Is Nothing OrElse strDataField.Length = 0 Then Return Nothing
            Dim objNode As Xml.XmlNode = objRecord.SelectSingleNode(strDataField)
            If objNode Is Nothing Then Return ""
            Return objNode.InnerText
        End Function

        ''' <summary>
        ''' Font and ClassName of the text controls, kept in the layout.
        ''' </summary>
        Protected Property LayoutFont As Font
            Get
                If Element.HasAttribute("Font") Then Return CType(New FontConverter().ConvertFromInvariantString(Element.GetAttribute("Font")), Font)
                Return New Font("Arial", 10)
            End Get
            Set(ByVal Value As Font)
                Element.SetAttribute("Font", New FontConverter().ConvertToInvariantString(Value))
            End Set
        End Property

        Protected Property LayoutClassName As String
            Get
                Return If(Element.HasAttribute("ClassName"), Element.GetAttribute("ClassName"), "Normal")
            End Get
            Set(ByVal Value As String)
                Element.SetAttribute("ClassName", Value)
            End Set
        End Property
    End Class

    Public Class TextBox
        Inherits ARControl

        ''' <summary>
        ''' A value set by the caller is shown instead of the record's field.
        ''' </summary>
        Public Property Value As Object

        Public Property Font As Font
            Get
                Return LayoutFont
            End Get
            Set(ByVal Value As Font)
                LayoutFont = Value
            End Set
        End Property

        Public Property ClassName As String
            Get
                Return LayoutClassName
            End Get
            Set(ByVal Value As String)
                LayoutClassName = Value
            End Set
        End Property

        Friend Overrides Function Render(ByVal objRecord As Xml.XmlNode) As String
            If Not Value Is Nothing Then Return CStr(Value)
            Return If(FieldText(objRecord), Element.GetAttribute("Text"))
        End Function
    End Class

    Public Class Label
        Inherits ARControl

        Public Property Font As Font
            Get
                Return LayoutFont
            End Get
            Set(ByVal Value As Font)
                LayoutFont = Value
            End Set
        End Property

        Public Property ClassName As String
            Get
                Return LayoutClassName
            End Get
            Set(ByVal Value As String)
                LayoutClassName = Value
            End Set
        End Property

        Friend Overrides Function Render(ByVal objRecord As Xml.XmlNode) As String
            Return Element.GetAttribute("Text")
        End Function
    End Class

    Public Class CheckBox
        Inherits ARControl

        Public Property Font As Font
            Get
                Return LayoutFont
            End Get
            Set(ByVal Value As Font)
                LayoutFont = Value
            End Set
        End Property

        Public Property ClassName As String
            Get
                Return LayoutClassName
            End Get
            Set(ByVal Value As String)
                LayoutClassName = Value
            End Set
        End Property

        Friend Overrides Function Render(ByVal objRecord As Xml.XmlNode) As String
            Dim strValue As String = FieldText(objRecord)
            Dim blnChecked As Boolean = If(strValue Is Nothing, Element.GetAttribute("Checked"), strValue).ToLower Like "[1t]*"
            Return If(blnChecked, "[X] ", "[ ] ") & Element.GetAttribute("Text")
        End Function
    End Class

    ''' <summary>
    ''' Rich text: RTF set here reads back as its plain text, through the WinForms RichTextBox.
    ''' </summary>
    Public Class RichTextBox
        Inherits ARControl
        Private mobjRichTextBox As New System.Windows.Forms.RichTextBox

        Public Property Visible As Boolean = True

        Public Property RTF As String
            Get
                Return mobjRichTextBox.Rtf
            End Get
            Set(ByVal Value As String)
                mobjRichTextBox.Rtf = Value
            End Set
        End Property

        Public Property Text As String
            Get
                Return mobjRichTextBox.Text
            End Get
            Set(ByVal Value As String)
                mobjRichTextBox.Text = Value
            End Set
        End Property

        Friend Overrides Function Render(ByVal objRecord As Xml.XmlNode) As String
            Dim strValue As String = FieldText(objRecord)
            If strValue Is Nothing Then Return Element.GetAttribute("Text")
            If strValue.StartsWith("{\rtf") Then RTF = strValue Else Text = strValue
            Return Text
        End Function
    End Class

    Public Class StyleSheet
        Inherits List(Of Style)
    End Class

    Public Class Style
        Public Property Name As String

        Friend Sub New(ByVal strName As String)
            Name = strName
        End Sub
    End Class

End Namespace

Namespace DataDynamics.ActiveReports.DataSources

    ''' <summary>
    ''' XML data: records are the nodes that RecordsetPattern (XPath) selects, from the XML loaded
    ''' here or else from the file at FileURL. Default namespaces (as a typed DataSet writes them)
    ''' are dropped, so the layout's paths name elements plainly.
    ''' </summary>
    Public Class XMLDataSource
        Private mobjElement As Xml.XmlElement
        Private mobjData As Xml.XmlDocument

        Public Property FileURL As String = ""
        Public Property RecordsetPattern As String = ""

        Public Sub New()
        End Sub

        Friend Sub New(ByVal objElement As Xml.XmlElement)
            mobjElement = objElement
            FileURL = objElement.GetAttribute("FileURL")
            RecordsetPattern = objElement.GetAttribute("RecordsetPattern")
        End Sub

        Public Sub LoadXML(ByVal strXml As String)
            mobjData = Parse(strXml)
        End Sub

        Friend Function Records() As Xml.XmlNodeList
            Dim objData As Xml.XmlDocument = mobjData
            If objData Is Nothing AndAlso File.Exists(FileURL) Then objData = Parse(File.ReadAllText(FileURL))
            If objData Is Nothing Then Return New Xml.XmlDocument().ChildNodes
            Return objData.SelectNodes(If(RecordsetPattern = "", "/*/*", RecordsetPattern))
        End Function

        Private Shared Function Parse(ByVal strXml As String) As Xml.XmlDocument
            Dim objData As New Xml.XmlDocument
            objData.XmlResolver = Nothing
            objData.LoadXml(Regex.Replace(strXml, "\sxmlns=""[^""]*""", ""))
            Return objData
        End Function

        Friend Sub Save(ByVal objRoot As Xml.XmlElement)
            If mobjElement Is Nothing OrElse mobjElement.OwnerDocument IsNot objRoot.OwnerDocument Then
                mobjElement = CType(objRoot.AppendChild(objRoot.OwnerDocument.CreateElement("DataSource")), Xml.XmlElement)
            End If
            mobjElement.SetAttribute("FileURL", FileURL)
            mobjElement.SetAttribute("RecordsetPattern", RecordsetPattern)
        End Sub
    End Class

End Namespace

Namespace DataDynamics.ActiveReports.Document

    ''' <summary>
    ''' The pages a run lays out. Printer prints them; Print sends them to the printer.
    ''' </summary>
    Public Class Document
        Private mobjPages As New Pages
        Private mobjPrinter As DocumentPrinter

        Public Sub New()
            mobjPrinter = New DocumentPrinter(Me)
        End Sub

        Public ReadOnly Property Pages As Pages
            Get
                Return mobjPages
            End Get
        End Property

        Public ReadOnly Property Printer As System.Drawing.Printing.PrintDocument
            Get
                Return mobjPrinter
            End Get
        End Property

        ''' <summary>
        ''' Prints on the caller's thread (Report runs on its own thread already); with
        ''' blnShowPrintDialog the user picks the printer first.
        ''' </summary>
        Public Sub Print(ByVal blnShowPrintDialog As Boolean, ByVal blnShowProgressDialog As Boolean, ByVal blnUsePrintingThread As Boolean)
            If blnShowPrintDialog Then
                Using objDialog As New PrintDialog
                    objDialog.Document = mobjPrinter
                    If objDialog.ShowDialog() <> DialogResult.OK Then Exit Sub
                End Using
            End If
            mobjPrinter.Print()
        End Sub

        ''' <summary>
        ''' Draws one page's lines in a fixed-pitch font, wrapped to the page width.
        ''' </summary>
        Friend Sub DrawPage(ByVal objGraphics As Graphics, ByVal intPage As Integer, ByVal objBounds As Rectangle)
            Using objFont As New Font(FontFamily.GenericMonospace, 9)
                Dim sngY As Single = objBounds.Top
                For Each strLine As String In mobjPages(intPage).Wrapped()
                    objGraphics.DrawString(strLine, objFont, Brushes.Black, objBounds.Left, sngY)
                    sngY += objFont.GetHeight(objGraphics)
                Next
            End Using
        End Sub
    End Class

    Public Class Pages
        Inherits List(Of Page)
    End Class

    ''' <summary>
    ''' One page: its lines as text and as the cells they were made of.
    ''' </summary>
    Public Class Page
        Friend Const Width As Integer = 100
        Friend Lines As New List(Of String)
        Friend Rows As New List(Of String())

        Friend Sub Add(ByVal objRows As List(Of String()), ByVal intWidths As Integer())
            For Each strCells As String() In objRows
                Dim strLine As String = ""
                For i As Integer = 0 To strCells.Length - 1
                    strLine &= If(i = 0, "", "  ") & strCells(i).PadRight(intWidths(i))
                Next
                Lines.Add(strLine.TrimEnd)
                Rows.Add(strCells)
            Next
        End Sub

        Friend Function Wrapped() As List(Of String)
            Dim objLines As New List(Of String)
            For Each strLine As String In Lines
                Do
                    objLines.Add(Left(strLine, Width))
                    strLine = Mid(strLine, Width + 1)
                Loop While strLine.Length > 0
            Next
            Return objLines
        End Function
    End Class

    Friend Class DocumentPrinter
        Inherits System.Drawing.Printing.PrintDocument
        Private mobjDocument As Document
        Private mintPage As Integer

        Public Sub New(ByVal objDocument As Document)
            mobjDocument = objDocument
        End Sub

        Protected Overrides Sub OnBeginPrint(ByVal e As System.Drawing.Printing.PrintEventArgs)
            mintPage = 0
            MyBase.OnBeginPrint(e)
        End Sub

        Protected Overrides Sub OnPrintPage(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            If mintPage < mobjDocument.Pages.Count Then mobjDocument.DrawPage(e.Graphics, mintPage, e.MarginBounds)
            mintPage += 1
            e.HasMorePages = mintPage < mobjDocument.Pages.Count
            MyBase.OnPrintPage(e)
        End Sub
    End Class

End Namespace
