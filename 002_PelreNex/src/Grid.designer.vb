Partial Class Grid
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ctlFlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.objCellTimer = New System.Windows.Forms.Timer(Me.components)
        Me.objLookUpTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.ctlFlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ctlFlexGrid
        '
        Me.ctlFlexGrid.AllowEditing = False
        Me.ctlFlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.ctlFlexGrid.AutoResize = False
        Me.ctlFlexGrid.ColumnInfo = "0,0,0,0,0,75,Columns:"
        Me.ctlFlexGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlFlexGrid.ExtendLastCol = True
        Me.ctlFlexGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Solid
        Me.ctlFlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.ctlFlexGrid.Location = New System.Drawing.Point(0, 0)
        Me.ctlFlexGrid.Name = "ctlFlexGrid"
        Me.ctlFlexGrid.Rows.Count = 1
        Me.ctlFlexGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.ctlFlexGrid.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Never
        Me.ctlFlexGrid.Size = New System.Drawing.Size(272, 176)
        Me.ctlFlexGrid.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Border:None,1,Black,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fixed" & _
        "{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:InactiveCaptionText;ForeColor:Bl" & _
        "ack;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Focus{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "S" & _
        "earch{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Window;ForeColor:Red;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Empty" & _
        "Area{Border:Flat,1,Window,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtot" & _
        "al0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtot" & _
        "al2{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtot" & _
        "al4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "")
        Me.ctlFlexGrid.TabIndex = 0
        '
        'objCellTimer
        '
        Me.objCellTimer.Enabled = True
        Me.objCellTimer.Interval = 1
        '
        'objLookUpTimer
        '
        Me.objLookUpTimer.Enabled = True
        Me.objLookUpTimer.Interval = 1
        '
        'Grid
        '
        Me.Controls.Add(Me.ctlFlexGrid)
        Me.Name = "Grid"
        Me.Size = New System.Drawing.Size(272, 176)
        CType(Me.ctlFlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents objCellTimer As System.Windows.Forms.Timer
    Friend WithEvents objLookUpTimer As System.Windows.Forms.Timer
    Friend WithEvents ctlFlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
End Class
