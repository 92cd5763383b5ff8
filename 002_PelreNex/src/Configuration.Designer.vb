<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Configuration
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblSiteNo As System.Windows.Forms.Label
    Friend WithEvents txtSiteNo As System.Windows.Forms.TextBox
    Friend WithEvents lblSiteUrl As System.Windows.Forms.Label
    Friend WithEvents txtSiteUrl As System.Windows.Forms.TextBox
    Friend WithEvents chkLogOn As System.Windows.Forms.CheckBox
    Friend WithEvents lblSiteDataBaseName As System.Windows.Forms.Label
    Friend WithEvents txtSiteDataBaseName As System.Windows.Forms.TextBox
    Friend WithEvents lblSmtp As System.Windows.Forms.Label
    Friend WithEvents txtSmtp As System.Windows.Forms.TextBox
    Friend WithEvents lblReturn As System.Windows.Forms.Label
    Friend WithEvents txtReturn As System.Windows.Forms.TextBox
    Friend WithEvents cmdServer As System.Windows.Forms.Button
    Friend WithEvents cmdDomain As System.Windows.Forms.Button
    Friend WithEvents cmdMisc As System.Windows.Forms.Button
    Friend WithEvents lblAutoLockSession As System.Windows.Forms.Label
    Friend WithEvents txtAutoLockSession As System.Windows.Forms.TextBox
    Friend WithEvents lblSiteWebService As System.Windows.Forms.Label
    Friend WithEvents txtSiteWebService As System.Windows.Forms.TextBox
    Friend WithEvents txtSiteUserName As System.Windows.Forms.TextBox
    Friend WithEvents txtSitePassword As System.Windows.Forms.TextBox
    Friend WithEvents lblSiteUserName As System.Windows.Forms.Label
    Friend WithEvents lblSitePassword As System.Windows.Forms.Label
    Friend WithEvents lblFmsUserName As System.Windows.Forms.Label
    Friend WithEvents txtFmsUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblFmsPassword As System.Windows.Forms.Label
    Friend WithEvents txtFmsPassword As System.Windows.Forms.TextBox
    Friend WithEvents chkCardReader As System.Windows.Forms.CheckBox
    Friend WithEvents lblFaxServer As System.Windows.Forms.Label
    Friend WithEvents txtFaxServer As System.Windows.Forms.TextBox
    Friend WithEvents lblCover As System.Windows.Forms.Label
    Friend WithEvents txtCover As System.Windows.Forms.TextBox
    Friend WithEvents chkIsSsl As System.Windows.Forms.CheckBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Configuration))
        Me.lblSiteNo = New System.Windows.Forms.Label
        Me.txtSiteNo = New System.Windows.Forms.TextBox
        Me.lblSiteUrl = New System.Windows.Forms.Label
        Me.txtSiteUrl = New System.Windows.Forms.TextBox
        Me.chkLogOn = New System.Windows.Forms.CheckBox
        Me.lblSiteDataBaseName = New System.Windows.Forms.Label
        Me.txtSiteDataBaseName = New System.Windows.Forms.TextBox
        Me.lblSmtp = New System.Windows.Forms.Label
        Me.txtSmtp = New System.Windows.Forms.TextBox
        Me.lblReturn = New System.Windows.Forms.Label
        Me.txtReturn = New System.Windows.Forms.TextBox
        Me.cmdServer = New System.Windows.Forms.Button
        Me.cmdDomain = New System.Windows.Forms.Button
        Me.cmdMisc = New System.Windows.Forms.Button
        Me.lblAutoLockSession = New System.Windows.Forms.Label
        Me.txtAutoLockSession = New System.Windows.Forms.TextBox
        Me.chkIsSsl = New System.Windows.Forms.CheckBox
        Me.lblSiteWebService = New System.Windows.Forms.Label
        Me.txtSiteWebService = New System.Windows.Forms.TextBox
        Me.txtSiteUserName = New System.Windows.Forms.TextBox
        Me.txtSitePassword = New System.Windows.Forms.TextBox
        Me.lblSiteUserName = New System.Windows.Forms.Label
        Me.lblSitePassword = New System.Windows.Forms.Label
        Me.lblFmsUserName = New System.Windows.Forms.Label
        Me.txtFmsUserName = New System.Windows.Forms.TextBox
        Me.lblFmsPassword = New System.Windows.Forms.Label
        Me.txtFmsPassword = New System.Windows.Forms.TextBox
        Me.chkCardReader = New System.Windows.Forms.CheckBox
        Me.lblFaxServer = New System.Windows.Forms.Label
        Me.txtFaxServer = New System.Windows.Forms.TextBox
        Me.lblCover = New System.Windows.Forms.Label
        Me.txtCover = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'lblSiteNo
        '
        Me.lblSiteNo.Location = New System.Drawing.Point(6, 10)
        Me.lblSiteNo.Name = "lblSiteNo"
        Me.lblSiteNo.Size = New System.Drawing.Size(38, 16)
        Me.lblSiteNo.TabIndex = 0
        Me.lblSiteNo.Text = "&Site #"
        '
        'txtSiteNo
        '
        Me.txtSiteNo.Location = New System.Drawing.Point(67, 6)
        Me.txtSiteNo.MaxLength = 20
        Me.txtSiteNo.Name = "txtSiteNo"
        Me.txtSiteNo.Size = New System.Drawing.Size(125, 20)
        Me.txtSiteNo.TabIndex = 1
        '
        'lblSiteUrl
        '
        Me.lblSiteUrl.Location = New System.Drawing.Point(6, 34)
        Me.lblSiteUrl.Name = "lblSiteUrl"
        Me.lblSiteUrl.Size = New System.Drawing.Size(51, 15)
        Me.lblSiteUrl.TabIndex = 3
        Me.lblSiteUrl.Text = "Site URL"
        '
        'txtSiteUrl
        '
        Me.txtSiteUrl.Location = New System.Drawing.Point(67, 30)
        Me.txtSiteUrl.Name = "txtSiteUrl"
        Me.txtSiteUrl.Size = New System.Drawing.Size(224, 20)
        Me.txtSiteUrl.TabIndex = 4
        '
        'chkLogOn
        '
        Me.chkLogOn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkLogOn.Location = New System.Drawing.Point(9, 296)
        Me.chkLogOn.Name = "chkLogOn"
        Me.chkLogOn.Size = New System.Drawing.Size(101, 17)
        Me.chkLogOn.TabIndex = 25
        Me.chkLogOn.Text = "Require Log On"
        '
        'lblSiteDataBaseName
        '
        Me.lblSiteDataBaseName.Location = New System.Drawing.Point(6, 58)
        Me.lblSiteDataBaseName.Name = "lblSiteDataBaseName"
        Me.lblSiteDataBaseName.Size = New System.Drawing.Size(43, 15)
        Me.lblSiteDataBaseName.TabIndex = 5
        Me.lblSiteDataBaseName.Text = "Site DB"
        '
        'txtSiteDataBaseName
        '
        Me.txtSiteDataBaseName.Location = New System.Drawing.Point(67, 54)
        Me.txtSiteDataBaseName.Name = "txtSiteDataBaseName"
        Me.txtSiteDataBaseName.Size = New System.Drawing.Size(224, 20)
        Me.txtSiteDataBaseName.TabIndex = 6
        '
        'lblSmtp
        '
        Me.lblSmtp.Location = New System.Drawing.Point(6, 202)
        Me.lblSmtp.Name = "lblSmtp"
        Me.lblSmtp.Size = New System.Drawing.Size(37, 16)
        Me.lblSmtp.TabIndex = 17
        Me.lblSmtp.Text = "SMTP"
        '
        'txtSmtp
        '
        Me.txtSmtp.Location = New System.Drawing.Point(67, 198)
        Me.txtSmtp.Name = "txtSmtp"
        Me.txtSmtp.Size = New System.Drawing.Size(224, 20)
        Me.txtSmtp.TabIndex = 18
        '
        'lblReturn
        '
        Me.lblReturn.Location = New System.Drawing.Point(6, 226)
        Me.lblReturn.Name = "lblReturn"
        Me.lblReturn.Size = New System.Drawing.Size(39, 12)
        Me.lblReturn.TabIndex = 19
        Me.lblReturn.Text = "Return"
        '
        'txtReturn
        '
        Me.txtReturn.Location = New System.Drawing.Point(67, 222)
        Me.txtReturn.Name = "txtReturn"
        Me.txtReturn.Size = New System.Drawing.Size(224, 20)
        Me.txtReturn.TabIndex = 20
        '
        'cmdServer
        '
        Me.cmdServer.Enabled = False
        Me.cmdServer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdServer.Location = New System.Drawing.Point(4, 317)
        Me.cmdServer.Name = "cmdServer"
        Me.cmdServer.Size = New System.Drawing.Size(88, 23)
        Me.cmdServer.TabIndex = 29
        Me.cmdServer.Text = "Server..."
        '
        'cmdDomain
        '
        Me.cmdDomain.Enabled = False
        Me.cmdDomain.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDomain.Location = New System.Drawing.Point(104, 317)
        Me.cmdDomain.Name = "cmdDomain"
        Me.cmdDomain.Size = New System.Drawing.Size(88, 23)
        Me.cmdDomain.TabIndex = 30
        Me.cmdDomain.Text = "Domain..."
        '
        'cmdMisc
        '
        Me.cmdMisc.Enabled = False
        Me.cmdMisc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdMisc.Location = New System.Drawing.Point(203, 317)
        Me.cmdMisc.Name = "cmdMisc"
        Me.cmdMisc.Size = New System.Drawing.Size(88, 23)
        Me.cmdMisc.TabIndex = 31
        Me.cmdMisc.Text = "Misc..."
        '
        'lblAutoLockSession
        '
        Me.lblAutoLockSession.Location = New System.Drawing.Point(113, 298)
        Me.lblAutoLockSession.Name = "lblAutoLockSession"
        Me.lblAutoLockSession.Size = New System.Drawing.Size(57, 13)
        Me.lblAutoLockSession.TabIndex = 26
        Me.lblAutoLockSession.Text = "Auto Lock"
        '
        'txtAutoLockSession
        '
        Me.txtAutoLockSession.Location = New System.Drawing.Point(170, 296)
        Me.txtAutoLockSession.MaxLength = 2
        Me.txtAutoLockSession.Name = "txtAutoLockSession"
        Me.txtAutoLockSession.Size = New System.Drawing.Size(22, 20)
        Me.txtAutoLockSession.TabIndex = 27
        '
        'chkIsSsl
        '
        Me.chkIsSsl.Location = New System.Drawing.Point(199, 7)
        Me.chkIsSsl.Name = "chkIsSsl"
        Me.chkIsSsl.Size = New System.Drawing.Size(48, 20)
        Me.chkIsSsl.TabIndex = 2
        Me.chkIsSsl.Text = "SSL"
        '
        'lblSiteWebService
        '
        Me.lblSiteWebService.Location = New System.Drawing.Point(6, 82)
        Me.lblSiteWebService.Name = "lblSiteWebService"
        Me.lblSiteWebService.Size = New System.Drawing.Size(46, 15)
        Me.lblSiteWebService.TabIndex = 7
        Me.lblSiteWebService.Text = "Site WS"
        '
        'txtSiteWebService
        '
        Me.txtSiteWebService.Location = New System.Drawing.Point(67, 78)
        Me.txtSiteWebService.Name = "txtSiteWebService"
        Me.txtSiteWebService.Size = New System.Drawing.Size(224, 20)
        Me.txtSiteWebService.TabIndex = 8
        '
        'txtSiteUserName
        '
        Me.txtSiteUserName.AcceptsReturn = True
        Me.txtSiteUserName.Location = New System.Drawing.Point(67, 102)
        Me.txtSiteUserName.Name = "txtSiteUserName"
        Me.txtSiteUserName.Size = New System.Drawing.Size(224, 20)
        Me.txtSiteUserName.TabIndex = 10
        '
        'txtSitePassword
        '
        Me.txtSitePassword.Location = New System.Drawing.Point(67, 126)
        Me.txtSitePassword.Name = "txtSitePassword"
        Me.txtSitePassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSitePassword.Size = New System.Drawing.Size(224, 20)
        Me.txtSitePassword.TabIndex = 12
        Me.txtSitePassword.UseSystemPasswordChar = True
        '
        'lblSiteUserName
        '
        Me.lblSiteUserName.Location = New System.Drawing.Point(6, 106)
        Me.lblSiteUserName.Name = "lblSiteUserName"
        Me.lblSiteUserName.Size = New System.Drawing.Size(54, 15)
        Me.lblSiteUserName.TabIndex = 9
        Me.lblSiteUserName.Text = "Site User"
        '
        'lblSitePassword
        '
        Me.lblSitePassword.Location = New System.Drawing.Point(6, 130)
        Me.lblSitePassword.Name = "lblSitePassword"
        Me.lblSitePassword.Size = New System.Drawing.Size(57, 15)
        Me.lblSitePassword.TabIndex = 11
        Me.lblSitePassword.Text = "Password"
        '
        'lblFmsUserName
        '
        Me.lblFmsUserName.Location = New System.Drawing.Point(6, 154)
        Me.lblFmsUserName.Name = "lblFmsUserName"
        Me.lblFmsUserName.Size = New System.Drawing.Size(58, 15)
        Me.lblFmsUserName.TabIndex = 13
        Me.lblFmsUserName.Text = "FMS User"
        '
        'txtFmsUserName
        '
        Me.txtFmsUserName.AcceptsReturn = True
        Me.txtFmsUserName.Location = New System.Drawing.Point(67, 150)
        Me.txtFmsUserName.Name = "txtFmsUserName"
        Me.txtFmsUserName.Size = New System.Drawing.Size(224, 20)
        Me.txtFmsUserName.TabIndex = 14
        '
        'lblFmsPassword
        '
        Me.lblFmsPassword.Location = New System.Drawing.Point(6, 178)
        Me.lblFmsPassword.Name = "lblFmsPassword"
        Me.lblFmsPassword.Size = New System.Drawing.Size(57, 15)
        Me.lblFmsPassword.TabIndex = 15
        Me.lblFmsPassword.Text = "Password"
        '
        'txtFmsPassword
        '
        Me.txtFmsPassword.Location = New System.Drawing.Point(67, 174)
        Me.txtFmsPassword.Name = "txtFmsPassword"
        Me.txtFmsPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtFmsPassword.Size = New System.Drawing.Size(224, 20)
        Me.txtFmsPassword.TabIndex = 16
        Me.txtFmsPassword.UseSystemPasswordChar = True
        '
        'chkCardReader
        '
        Me.chkCardReader.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkCardReader.Location = New System.Drawing.Point(209, 296)
        Me.chkCardReader.Name = "chkCardReader"
        Me.chkCardReader.Size = New System.Drawing.Size(80, 17)
        Me.chkCardReader.TabIndex = 28
        Me.chkCardReader.Text = "Card Reader"
        '
        'lblFaxServer
        '
        Me.lblFaxServer.AutoSize = True
        Me.lblFaxServer.Location = New System.Drawing.Point(6, 250)
        Me.lblFaxServer.Name = "lblFaxServer"
        Me.lblFaxServer.Size = New System.Drawing.Size(58, 13)
        Me.lblFaxServer.TabIndex = 21
        Me.lblFaxServer.Text = "Fax Server"
        '
        'txtFaxServer
        '
        Me.txtFaxServer.Location = New System.Drawing.Point(67, 246)
        Me.txtFaxServer.Name = "txtFaxServer"
        Me.txtFaxServer.Size = New System.Drawing.Size(224, 20)
        Me.txtFaxServer.TabIndex = 22
        '
        'lblCover
        '
        Me.lblCover.AutoSize = True
        Me.lblCover.Location = New System.Drawing.Point(6, 274)
        Me.lblCover.Name = "lblCover"
        Me.lblCover.Size = New System.Drawing.Size(35, 13)
        Me.lblCover.TabIndex = 23
        Me.lblCover.Text = "Cover"
        '
        'txtCover
        '
        Me.txtCover.Location = New System.Drawing.Point(67, 270)
        Me.txtCover.Name = "txtCover"
        Me.txtCover.Size = New System.Drawing.Size(224, 20)
        Me.txtCover.TabIndex = 24
        '
        'Configuration
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(296, 345)
        Me.Controls.Add(Me.txtCover)
        Me.Controls.Add(Me.lblCover)
        Me.Controls.Add(Me.txtFaxServer)
        Me.Controls.Add(Me.lblFaxServer)
        Me.Controls.Add(Me.chkCardReader)
        Me.Controls.Add(Me.txtFmsPassword)
        Me.Controls.Add(Me.lblFmsPassword)
        Me.Controls.Add(Me.txtFmsUserName)
        Me.Controls.Add(Me.lblFmsUserName)
        Me.Controls.Add(Me.lblSitePassword)
        Me.Controls.Add(Me.lblSiteUserName)
        Me.Controls.Add(Me.txtSitePassword)
        Me.Controls.Add(Me.txtSiteUserName)
        Me.Controls.Add(Me.txtSiteWebService)
        Me.Controls.Add(Me.lblSiteWebService)
        Me.Controls.Add(Me.chkIsSsl)
        Me.Controls.Add(Me.txtAutoLockSession)
        Me.Controls.Add(Me.lblAutoLockSession)
        Me.Controls.Add(Me.cmdMisc)
        Me.Controls.Add(Me.cmdDomain)
        Me.Controls.Add(Me.cmdServer)
        Me.Controls.Add(Me.txtReturn)
        Me.Controls.Add(Me.txtSmtp)
        Me.Controls.Add(Me.txtSiteDataBaseName)
        Me.Controls.Add(Me.txtSiteUrl)
        Me.Controls.Add(Me.txtSiteNo)
        Me.Controls.Add(Me.lblReturn)
        Me.Controls.Add(Me.lblSmtp)
        Me.Controls.Add(Me.lblSiteDataBaseName)
        Me.Controls.Add(Me.chkLogOn)
        Me.Controls.Add(Me.lblSiteUrl)
        Me.Controls.Add(Me.lblSiteNo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Configuration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Configuration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
