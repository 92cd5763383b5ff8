' Stand-in for the DataDynamics ActiveReports 3 viewer control (part of the report engine stand-in):
' a toolbar over a page view that draws the document's pages as the printer does (a preview through
' PrintPreviewControl needs an installed printer). Only the members that HeroControl.ReportViewer calls.
Imports System.Collections.Generic

Namespace DataDynamics.ActiveReports.Viewer

    ''' <summary>
    ''' Viewer puts a WinForms toolbar over a PageView, which renders one page at a time into a
    ''' bitmap and scales it by the zoom. Toolbar, Tools and Tool wrap the toolbar buttons, found by
    ''' the id kept in each button's Tag. ReportViewerPane passes zoom and current page on to the
    ''' same PageView.
    ''' </summary>
    Public Enum ViewType
        Normal
    End Enum

    Public Class Viewer
        Inherits System.Windows.Forms.UserControl

        Private Const PrintToolId As Integer = 2
        Private Const PriorToolId As Integer = 19
        Private Const NextToolId As Integer = 20

        Private WithEvents mobjToolBar As New System.Windows.Forms.ToolBar
        Private mobjPreview As New PageView
        Private mobjDocument As DataDynamics.ActiveReports.Document.Document
        Private mobjTools As DataDynamics.ActiveReports.Viewer.Toolbar
        Private mobjReportViewer As ReportViewerPane

        Public Sub New()
            mobjPreview.Dock = DockStyle.Fill
            mobjToolBar.Appearance = ToolBarAppearance.Flat
            ' The tools in order, separators included: contents, print, copy, find, prior and next page.
            For Each objTool As Object() In New Object()() {New Object() {0, "Contents"}, New Object() {-1, ""}, New Object() {PrintToolId, "Print"}, New Object() {-1, ""}, New Object() {4, "Copy"}, New Object() {-1, ""}, New Object() {6, "Find"}, New Object() {PriorToolId, "<"}, New Object() {NextToolId, ">"}}
                Dim objButton As New ToolBarButton(CStr(objTool(1)))
                objButton.Tag = objTool(0)
                objButton.ToolTipText = CStr(objTool(1))
                If CInt(objTool(0)) < 0 Then objButton.Style = ToolBarButtonStyle.Separator
                mobjToolBar.Buttons.Add(objButton)
            Next
            Controls.Add(mobjPreview)
            Controls.Add(mobjToolBar)
            mobjTools = New DataDynamics.ActiveReports.Viewer.Toolbar(mobjToolBar)
            mobjReportViewer = New ReportViewerPane(mobjPreview)
        End Sub

        Public Property Document As DataDynamics.ActiveReports.Document.Document
            Get
                Return mobjDocument
            End Get
            Set(ByVal Value As DataDynamics.ActiveReports.Document.Document)
                mobjDocument = Value
                mobjPreview.Document = Value
            End Set
        End Property

        Public ReadOnly Property Toolbar As DataDynamics.ActiveReports.Viewer.Toolbar
            Get
                Return mobjTools
            End Get
        End Property

        Public ReadOnly Property ReportViewer As ReportViewerPane
            Get
                Return mobjReportViewer
            End Get
        End Property

        Public ReadOnly Property TableOfContents As New DataDynamics.ActiveReports.Viewer.TableOfContents

        Private Sub mobjToolBar_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs) Handles mobjToolBar.ButtonClick
            ' Only Print, prior and next do anything in this stub; Contents, Copy and Find do
            ' nothing when clicked, unlike in the ActiveReports viewer.
            Select Case CInt(e.Button.Tag)
                Case PrintToolId
                    If Not mobjDocument Is Nothing Then mobjDocument.Print(True, False, False)
                Case PriorToolId
                    mobjPreview.StartPage -= 1
                Case NextToolId
                    mobjPreview.StartPage += 1
            End Select
        End Sub
    End Class

    Public Class Toolbar
        Private mobjToolBar As System.Windows.Forms.ToolBar
        Private mobjTools As Tools

        Friend Sub New(ByVal objToolBar As System.Windows.Forms.ToolBar)
            mobjToolBar = objToolBar
            mobjTools = New Tools(objToolBar)
        End Sub

        Public Property Visible As Boolean
            Get
                Return mobjToolBar.Visible
            End Get
            Set(ByVal Value As Boolean)
                mobjToolBar.Visible = Value
            End Set
        End Property

        Public Property Wrappable As Boolean
            Get
                Return mobjToolBar.Wrappable
            End Get
            Set(ByVal Value As Boolean)
                mobjToolBar.Wrappable = Value
            End Set
        End Property

        Public Property Font As Font
            Get
                Return mobjToolBar.Font
            End Get
            Set(ByVal Value As Font)
                mobjToolBar.Font = Value
            End Set
        End Property

        Public ReadOnly Property Tools As Tools
            Get
                Return mobjTools
            End Get
        End Property
    End Class

    Public Class Tools
        Private mobjToolBar As System.Windows.Forms.ToolBar

        Friend Sub New(ByVal objToolBar As System.Windows.Forms.ToolBar)
            mobjToolBar = objToolBar
        End Sub

        Public Sub RemoveAt(ByVal intIndex As Integer)
            mobjToolBar.Buttons.RemoveAt(intIndex)
        End Sub

        Public Function ToolById(ByVal intId As Integer) As Tool
            For Each objButton As ToolBarButton In mobjToolBar.Buttons
                If CInt(objButton.Tag) = intId Then Return New Tool(objButton)
            Next
            Return Nothing
        End Function
    End Class

    Public Class Tool
        Private mobjButton As ToolBarButton

        Friend Sub New(ByVal objButton As ToolBarButton)
            mobjButton = objButton
        End Sub

        Public Property Caption As String
            Get
                Return mobjButton.Text
            End Get
            Set(ByVal Value As String)
                mobjButton.Text = Value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return mobjButton.Visible
            End Get
            Set(ByVal Value As Boolean)
                mobjButton.Visible = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The page view: zoom -1 fits the page to the window.
    ''' </summary>
    Public Class ReportViewerPane
        Private mobjPreview As PageView

        Friend Sub New(ByVal objPreview As PageView)
            mobjPreview = objPreview
        End Sub

        Public Property Zoom As Single
            Get
                Return If(mobjPreview.AutoZoom, -1, CSng(mobjPreview.Zoom))
            End Get
            Set(ByVal Value As Single)
                mobjPreview.AutoZoom = (Value = -1)
                If Value <> -1 Then mobjPreview.Zoom = Value
                mobjPreview.ShowPage()
            End Set
        End Property

        Public Property CurrentPage As Integer
            Get
                Return mobjPreview.StartPage
            End Get
            Set(ByVal Value As Integer)
                mobjPreview.StartPage = Value
            End Set
        End Property

        ''' <summary>
        ''' These are only stored. The page view always shows a single page with no ruler or
        ''' splitter, whereas the ActiveReports viewer acts on these settings.
        ''' </summary>
        Public Property AllowSplitter As Boolean
        Public Property MultiplePageCols As Integer
        Public Property MultiplePageRows As Integer
        Public Property RulerVisible As Boolean
        Public Property ViewType As DataDynamics.ActiveReports.Viewer.ViewType
    End Class

    ''' <summary>
    ''' Shows one page of the document, drawn at the zoom (-1 fits the page to the width).
    ''' </summary>
    Friend Class PageView
        Inherits Panel
        Private Const PageWidth As Integer = 850
        Private Const PageHeight As Integer = 1100
        Private mobjPicture As New PictureBox
        Private mobjDocument As DataDynamics.ActiveReports.Document.Document
        Private mintStartPage As Integer
        Friend AutoZoom As Boolean = True
        Friend Zoom As Double = 1

        Public Sub New()
            AutoScroll = True
            BackColor = SystemColors.AppWorkspace
            mobjPicture.SizeMode = PictureBoxSizeMode.StretchImage
            Controls.Add(mobjPicture)
        End Sub

        Friend Property Document As DataDynamics.ActiveReports.Document.Document
            Get
                Return mobjDocument
            End Get
            Set(ByVal Value As DataDynamics.ActiveReports.Document.Document)
                mobjDocument = Value
                mintStartPage = 0
                ShowPage()
            End Set
        End Property

        Friend Property StartPage As Integer
            Get
                Return mintStartPage
            End Get
            Set(ByVal Value As Integer)
                mintStartPage = Value
                ShowPage()
            End Set
        End Property

        Friend Sub ShowPage()
            If Not mobjPicture.Image Is Nothing Then mobjPicture.Image.Dispose()
            mobjPicture.Image = Nothing
            If mobjDocument Is Nothing OrElse mobjDocument.Pages.Count = 0 Then Exit Sub
            mintStartPage = Math.Max(0, Math.Min(mintStartPage, mobjDocument.Pages.Count - 1))
            Dim objPage As New Bitmap(PageWidth, PageHeight)
            Using objGraphics As Graphics = Graphics.FromImage(objPage)
                objGraphics.Clear(Color.White)
                mobjDocument.DrawPage(objGraphics, mintStartPage, New Rectangle(50, 50, PageWidth - 100, PageHeight - 100))
            End Using
            Dim dblZoom As Double = If(AutoZoom, Math.Max(0.1, (ClientSize.Width - 20) / PageWidth), Zoom)
            mobjPicture.Image = objPage
            mobjPicture.Size = New Size(CInt(PageWidth * dblZoom), CInt(PageHeight * dblZoom))
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            If AutoZoom Then ShowPage()
        End Sub
    End Class

    ''' <summary>
    ''' Only stored; no contents pane is ever shown here, unlike the ActiveReports viewer, which can
    ''' show a table of contents beside the pages.
    ''' </summary>
    Public Class TableOfContents
        Public Property Enabled As Boolean
        Public Property Text As String
        Public Property Width As Integer
    End Class

End Namespace
