' A user control that wraps an ActiveReports viewer, trims its toolbar when it loads, and accepts
' a finished document from Report. Report sets Document before running a preview, then calls
' Initialize to show or hide the toolbar and set the zoom.
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Public Class ReportViewer
    'Fields and Constants (Private):
    Private Const Separator0Index As Int32 = 1
    Private Const Separator1Index As Int32 = 3
    Private Const Separator2Index As Int32 = 5
    ''' <summary>
    ''' Tool ids looked up with ToolById; unlike the separator indexes they do not shift when tools
    ''' are removed.
    ''' </summary>
    Private Const TocToolId As Int32 = 0
    Private Const PrintToolId As Int32 = 2
    Private Const CopyToolId As Int32 = 4
    Private Const FindToolId As Int32 = 6
    Private Const PriorToolId As Int32 = 19
    Private Const NextToolId As Int32 = 20
    ''' <summary>
    ''' Zoom used when not fitting to the window; Zoom is a Single, so it is converted with CSng.
    ''' </summary>
    Private Const ReadableZoomFactor As Decimal = 0.8193D

    'Event Subscription
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    'Properties (Write Only):
    Public WriteOnly Property Document() As DataDynamics.ActiveReports.Document.Document
        Set(ByVal Value As DataDynamics.ActiveReports.Document.Document)
            ' Ignored when the inner viewer has not been created.
            If Not Me.objViewer Is Nothing Then Me.objViewer.Document = Value
        End Set
    End Property

    'Methods (Public):
    'Parameters:
    '   blnToolBar     :
    '   blnFitToWindow :
    Public Sub Initialize(ByVal blnToolBar As Boolean, _
                          ByVal blnFitToWindow As Boolean)
        If Not objViewer Is Nothing Then
            objViewer.Toolbar.Visible = blnToolBar
            ' Zoom is set only when the document has pages: -1 when fitting to the window,
            ' otherwise ReadableZoomFactor.
            If objViewer.Document.Pages.Count <> Nothing Then objViewer.ReportViewer.Zoom = CSng(IIf(blnFitToWindow, -1, ReadableZoomFactor))
        End If
    End Sub

    'Event Handlers (Private):
    '------------------------------------------------------------------
    'Handles UserControl.Load event.
    '------------------------------------------------------------------
    Private Sub ReportViewer_Load(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles MyBase.Load
        ' Keeps the toolbar on a single row.
        objViewer.Toolbar.Wrappable = False
        ' Removed from the highest index down: removing index 1 first would shift the separators
        ' at 3 and 5 to 2 and 4.
        objViewer.Toolbar.Tools.RemoveAt(Separator2Index)  'remove print group separator
        objViewer.Toolbar.Tools.RemoveAt(Separator1Index)  'remove copy group separator
        objViewer.Toolbar.Tools.RemoveAt(Separator0Index)  'remove find/navigate group separator
        ' The print tool keeps its button but loses its caption.
        objViewer.Toolbar.Tools.ToolById(PrintToolId).Caption = ""
        objViewer.Toolbar.Tools.ToolById(TocToolId).Visible = False
        objViewer.Toolbar.Tools.ToolById(CopyToolId).Visible = False
        objViewer.Toolbar.Tools.ToolById(FindToolId).Visible = False
        objViewer.Toolbar.Tools.ToolById(PriorToolId).Visible = False
        objViewer.Toolbar.Tools.ToolById(NextToolId).Visible = False
    End Sub
End Class
