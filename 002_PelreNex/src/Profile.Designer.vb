<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Profile
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Problem = New PelreNex.Problem
        Me.Rx = New PelreNex.PatientRx
        Me.Allergy = New PelreNex.Allergy
        Me.Risk = New PelreNex.Risk
        Me.Alert = New PelreNex.Alert
        Me.Family = New PelreNex.Family
        Me.SuspendLayout()
        '
        'Problem
        '
        Me.Problem.Name = "Problem"
        Me.Problem.TabIndex = 0
        '
        'Rx
        '
        Me.Rx.Name = "Rx"
        Me.Rx.TabIndex = 1
        '
        'Allergy
        '
        Me.Allergy.Name = "Allergy"
        Me.Allergy.TabIndex = 2
        '
        'Risk
        '
        Me.Risk.Name = "Risk"
        Me.Risk.TabIndex = 3
        '
        'Alert
        '
        Me.Alert.Name = "Alert"
        Me.Alert.TabIndex = 4
        '
        'Family
        '
        Me.Family.Name = "Family"
        Me.Family.TabIndex = 5
        '
        'Profile
        '
        Me.Controls.Add(Me.Family)
        Me.Controls.Add(Me.Alert)
        Me.Controls.Add(Me.Risk)
        Me.Controls.Add(Me.Allergy)
        Me.Controls.Add(Me.Rx)
        Me.Controls.Add(Me.Problem)
        Me.Name = "Profile"
        Me.Size = New System.Drawing.Size(671, 480)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Problem As PelreNex.Problem
    Friend WithEvents Rx As PelreNex.PatientRx
    Friend WithEvents Allergy As PelreNex.Allergy
    Friend WithEvents Risk As PelreNex.Risk
    Friend WithEvents Alert As PelreNex.Alert
    Friend WithEvents Family As PelreNex.Family
End Class
