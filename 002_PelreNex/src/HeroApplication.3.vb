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
#End Region
End Class
