<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class CodeComplex
    Inherits PelreNex.Code

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents grpData As System.Windows.Forms.GroupBox
    Friend WithEvents lblData1 As System.Windows.Forms.Label
    Friend WithEvents txtData1 As System.Windows.Forms.TextBox
    Friend WithEvents cmdColor As System.Windows.Forms.Button
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents lblLab As System.Windows.Forms.Label
    Friend WithEvents cboLab As System.Windows.Forms.ComboBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpData = New System.Windows.Forms.GroupBox
        Me.cboLab = New System.Windows.Forms.ComboBox
        Me.lblLab = New System.Windows.Forms.Label
        Me.lblColor = New System.Windows.Forms.Label
        Me.cmdColor = New System.Windows.Forms.Button
        Me.txtData1 = New System.Windows.Forms.TextBox
        Me.lblData1 = New System.Windows.Forms.Label
        Me.grpData.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpData
        '
        Me.grpData.Controls.Add(Me.cboLab)
        Me.grpData.Controls.Add(Me.lblLab)
        Me.grpData.Controls.Add(Me.lblColor)
        Me.grpData.Controls.Add(Me.cmdColor)
        Me.grpData.Controls.Add(Me.txtData1)
        Me.grpData.Controls.Add(Me.lblData1)
        Me.grpData.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpData.Location = New System.Drawing.Point(4, 95)
        Me.grpData.Name = "grpData"
        Me.grpData.Size = New System.Drawing.Size(260, 38)
        Me.grpData.TabIndex = 4
        Me.grpData.TabStop = False
        '
        'cboLab
        '
        Me.cboLab.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLab.Items.AddRange(New Object() {"Other", "CML", "GDML", "LifeLabs"})
        Me.cboLab.Location = New System.Drawing.Point(130, 11)
        Me.cboLab.Name = "cboLab"
        Me.cboLab.Size = New System.Drawing.Size(58, 21)
        Me.cboLab.TabIndex = 5
        Me.cboLab.Visible = False
        '
        'lblLab
        '
        Me.lblLab.Location = New System.Drawing.Point(100, 15)
        Me.lblLab.Name = "lblLab"
        Me.lblLab.Size = New System.Drawing.Size(25, 16)
        Me.lblLab.TabIndex = 4
        Me.lblLab.Text = "Lab"
        Me.lblLab.Visible = False
        '
        'lblColor
        '
        Me.lblColor.BackColor = System.Drawing.SystemColors.Window
        Me.lblColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor.Location = New System.Drawing.Point(163, 11)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(21, 21)
        Me.lblColor.TabIndex = 3
        Me.lblColor.Visible = False
        '
        'cmdColor
        '
        Me.cmdColor.Location = New System.Drawing.Point(108, 11)
        Me.cmdColor.Name = "cmdColor"
        Me.cmdColor.Size = New System.Drawing.Size(52, 21)
        Me.cmdColor.TabIndex = 2
        Me.cmdColor.Text = "Color..."
        Me.cmdColor.Visible = False
        '
        'txtData1
        '
        Me.txtData1.Location = New System.Drawing.Point(70, 11)
        Me.txtData1.MaxLength = 5
        Me.txtData1.Name = "txtData1"
        Me.txtData1.Size = New System.Drawing.Size(34, 20)
        Me.txtData1.TabIndex = 1
        Me.txtData1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblData1
        '
        Me.lblData1.Location = New System.Drawing.Point(6, 15)
        Me.lblData1.Name = "lblData1"
        Me.lblData1.Size = New System.Drawing.Size(67, 16)
        Me.lblData1.TabIndex = 0
        '
        'CodeComplex
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(268, 137)
        Me.Controls.Add(Me.grpData)
        Me.Name = "CodeComplex"
        Me.Controls.SetChildIndex(Me.grpData, 0)
        Me.grpData.ResumeLayout(False)
        Me.grpData.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
