Partial Class TemplateEditor
    Inherits System.Windows.Forms.RichTextBox

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents dtpDate As HeroControl.DatePicker

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TemplateEditor))
        Me.dtpDate = New HeroControl.DatePicker
        Me.Controls.Add(Me.dtpDate)
        '
        'dtpDate
        '
        Me.dtpDate.Location = New System.Drawing.Point(64, 62)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(83, 20)
        Me.dtpDate.TabIndex = 11
        Me.dtpDate.Value = New Date(1899, 12, 30, 0, 0, 0, 0)
        Me.dtpDate.Visible = False
    End Sub

End Class
