Imports HeroClass

Partial Class MonthView
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents lblSun As System.Windows.Forms.Label
    Friend WithEvents lblMon As System.Windows.Forms.Label
    Friend WithEvents lblTue As System.Windows.Forms.Label
    Friend WithEvents lblWed As System.Windows.Forms.Label
    Friend WithEvents lblThu As System.Windows.Forms.Label
    Friend WithEvents lblFri As System.Windows.Forms.Label
    Friend WithEvents lblSat As System.Windows.Forms.Label
    Friend WithEvents objTimer As System.Windows.Forms.Timer
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.lblSat = New System.Windows.Forms.Label
        Me.lblFri = New System.Windows.Forms.Label
        Me.lblThu = New System.Windows.Forms.Label
        Me.lblWed = New System.Windows.Forms.Label
        Me.lblTue = New System.Windows.Forms.Label
        Me.lblMon = New System.Windows.Forms.Label
        Me.lblSun = New System.Windows.Forms.Label
        Me.objTimer = New System.Windows.Forms.Timer(Me.components)
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblSat, Me.lblFri, Me.lblThu, Me.lblWed, Me.lblTue, Me.lblMon, Me.lblSun})
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(316, 226)
        Me.pnlMain.TabIndex = 2
        '
        'lblSat
        '
        Me.lblSat.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSat.Location = New System.Drawing.Point(266, 3)
        Me.lblSat.Name = "lblSat"
        Me.lblSat.Size = New System.Drawing.Size(39, 17)
        Me.lblSat.TabIndex = 6
        Me.lblSat.Text = "Sat"
        Me.lblSat.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblFri
        '
        Me.lblFri.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFri.Location = New System.Drawing.Point(222, 3)
        Me.lblFri.Name = "lblFri"
        Me.lblFri.Size = New System.Drawing.Size(39, 17)
        Me.lblFri.TabIndex = 5
        Me.lblFri.Text = "Fri"
        Me.lblFri.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThu
        '
        Me.lblThu.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblThu.Location = New System.Drawing.Point(178, 3)
        Me.lblThu.Name = "lblThu"
        Me.lblThu.Size = New System.Drawing.Size(39, 17)
        Me.lblThu.TabIndex = 4
        Me.lblThu.Text = "Thu"
        Me.lblThu.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWed
        '
        Me.lblWed.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblWed.Location = New System.Drawing.Point(134, 3)
        Me.lblWed.Name = "lblWed"
        Me.lblWed.Size = New System.Drawing.Size(39, 17)
        Me.lblWed.TabIndex = 3
        Me.lblWed.Text = "Wed"
        Me.lblWed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTue
        '
        Me.lblTue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTue.Location = New System.Drawing.Point(90, 3)
        Me.lblTue.Name = "lblTue"
        Me.lblTue.Size = New System.Drawing.Size(39, 17)
        Me.lblTue.TabIndex = 2
        Me.lblTue.Text = "Tue"
        Me.lblTue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMon
        '
        Me.lblMon.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMon.Location = New System.Drawing.Point(46, 3)
        Me.lblMon.Name = "lblMon"
        Me.lblMon.Size = New System.Drawing.Size(39, 17)
        Me.lblMon.TabIndex = 1
        Me.lblMon.Text = "Mon"
        Me.lblMon.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSun
        '
        Me.lblSun.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSun.Location = New System.Drawing.Point(3, 3)
        Me.lblSun.Name = "lblSun"
        Me.lblSun.Size = New System.Drawing.Size(39, 17)
        Me.lblSun.TabIndex = 0
        Me.lblSun.Text = "Sun"
        Me.lblSun.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'objTimer
        '
        Me.objTimer.Interval = 1
        '
        'MonthView
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlMain})
        Me.Name = "MonthView"
        Me.Size = New System.Drawing.Size(316, 226)
        Me.pnlMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
