' A form that hosts a report viewer control and exposes it read-only. It passes its lifecycle to
' HeroApplication: ClosingForm's result can cancel closing, the closed form goes to CloseForm, and
' resizes are forwarded.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports HEROControl
Imports HEROClass

Public Class PrintPreview
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#Region " Public Properties "

    Public ReadOnly Property ReportViewer() As HEROControl.ReportViewer
        Get
            ReportViewer = objReportViewer
        End Get
    End Property

    Private Sub Preview_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        HeroApplication.CloseForm(Me)

    End Sub

    Private Sub Preview_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing

        e.Cancel = HeroApplication.ClosingForm(Me)

    End Sub

    Private Sub Preview_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize

        ' Resizes are forwarded only while the form sits inside an MDI parent.
        If MdiParent IsNot Nothing Then
            HeroApplication.ResizeForm(Me)
        End If

    End Sub

#End Region

End Class
