Option Strict Off
Option Explicit On
Imports System.Math
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Export.Pdf
Imports DataDynamics.ActiveReports.Export.Rtf
Imports HEROClass
Imports System.Data.SqlClient
Imports PegasusImaging.WinForms.TwainPro4.License
Partial Public Class HeroApplication
	Inherits System.Windows.Forms.Form
	#Region " Windows Form Designer generated code "

	Public Sub New()
		MyBase.New()
		InitializeComponent()
		mobjHeroApplication = Me
	End Sub

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso Not (components Is Nothing) Then components.Dispose()
		MyBase.Dispose(disposing)
	End Sub

	''' <summary>
	''' The argument CrossLink (in any case) makes the template editor paste and cut through the
	''' clipboard keys.
	''' </summary>
	<STAThread()> Public Shared Sub Main()
		Dim frmMain As New HeroApplication
		' The handler is attached before Application.Run so that exceptions raised on the UI
		' thread during the message loop go to UnHandledException rather than the default dialog.
		AddHandler Application.ThreadException, AddressOf frmMain.UnHandledException
		' The match is case-insensitive and finds the word anywhere in the command line, e.g.
		' /crosslink or NoCrossLink both set the flag. It is set before Run, so the form's Load
		' already sees it.
		frmMain.mblnArgumentCrossLink = InStr(1, Command(), "CrossLink", CompareMethod.Text) > 0
		Application.Run(frmMain)
	End Sub

#End Region
End Class
