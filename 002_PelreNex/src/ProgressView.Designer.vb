<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents AttachmentView As AttachmentView

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents tpeNotes As TemplateEditor
    Friend WithEvents objTimer As System.Windows.Forms.Timer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.objTimer = New System.Windows.Forms.Timer(Me.components)
        Me.tpeNotes = New PelreNex.TemplateEditor
        Me.AttachmentView = New PelreNex.AttachmentView
        Me.SuspendLayout()
        '
        'objTimer
        '
        Me.objTimer.Interval = 1
        '
        'tpeNotes
        '
        Me.tpeNotes.AcceptsTab = True
        Me.tpeNotes.Data = ""
        Me.tpeNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpeNotes.Location = New System.Drawing.Point(0, 0)
        Me.tpeNotes.Name = "tpeNotes"
        Me.tpeNotes.Size = New System.Drawing.Size(442, 279)
        Me.tpeNotes.TabIndex = 2
        Me.tpeNotes.Text = ""
        Me.tpeNotes.WordWrap = False
        '
        'AttachmentView
        '
        Me.AttachmentView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AttachmentView.Location = New System.Drawing.Point(0, 0)
        Me.AttachmentView.Name = "AttachmentView"
        Me.AttachmentView.Notes = ""
        Me.AttachmentView.Size = New System.Drawing.Size(442, 279)
        Me.AttachmentView.TabIndex = 0
        Me.AttachmentView.Visible = False
        '
        'ProgressView
        '
        Me.Controls.Add(Me.tpeNotes)
        Me.Controls.Add(Me.AttachmentView)
        Me.Name = "ProgressView"
        Me.Size = New System.Drawing.Size(442, 279)
        Me.ResumeLayout(False)

    End Sub

End Class
