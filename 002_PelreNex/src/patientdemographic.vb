' Declares the designer half of a partial UserControl for entering patient demographics: name,
' address, health card and chart details, contact numbers and a notes editor, plus a toolbar with
' open and new buttons. It holds three typed data sets and a set of fixed default index constants,
' and implements IData and IDefault. The shown part only builds and tears down the control, and
' the fields declared here are shared with the rest of the partial class.
Imports HeroClass
Imports HeroClass._Interface
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic


Partial Public Class PatientDemographic
    Inherits System.Windows.Forms.UserControl
    Implements IData
    Implements IDefault
    ''' <summary>
    ''' mobjProviderDataSet and mobjReferingDataSet below are separate fields of the same
    ''' ProviderDataSet type, so the rest of the class can work with each one independently of this
    ''' main data set.
    ''' </summary>
    Private mobjDataSet As CdsDataSet
    Private mobjProviderDataSet As ProviderDataSet
    Private mobjReferingDataSet As ProviderDataSet
    ''' <summary>
    ''' Several of these constants share a value: 8 for Prov and ProvId, and 0 for Phone1 and
    ''' Phone2. Because each has its own name, changing one default leaves the others untouched.
    ''' </summary>
    Private Const DefaultIndexProv As Integer = 8
    Private Const DefaultIndexCountry As Integer = 0
    Private Const DefaultIndexProvId As Integer = 8
    Private Const DefaultIndexSex As Integer = 2
    Private Const DefaultIndexPhone1 As Integer = 0
    Private Const DefaultIndexPhone2 As Integer = 0
    Private Const DefaultIndexPhone3 As Integer = 5
    Private Const DefaultIndexPhone4 As Integer = 6
#Region " Windows Form Designer generated code "

    Public Sub New()
        ' The base UserControl is constructed first. Field initializers such as the one for
        ' tpeNotes also run after this call, before InitializeComponent.
        MyBase.New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call, not during
        ' finalization. The Nothing check covers the case where no components container was
        ' created.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base class is disposed in every case, so its own resources are freed whatever the
        ' value of disposing.
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods attach through Handles clauses. Friend access exposes these
    ''' controls to other code in the same assembly.
    ''' </summary>
    Friend WithEvents tlbMain As System.Windows.Forms.ToolBar
    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
    Friend WithEvents btnOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents grpName As System.Windows.Forms.GroupBox
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents lblMiddleName As System.Windows.Forms.Label
    Friend WithEvents lblAddress1 As System.Windows.Forms.Label
    Friend WithEvents lblAddress2 As System.Windows.Forms.Label
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents cboTitle As System.Windows.Forms.ComboBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents grpAddress As System.Windows.Forms.GroupBox
    Friend WithEvents lblCity As System.Windows.Forms.Label
    Friend WithEvents txtCity As System.Windows.Forms.TextBox
    Friend WithEvents lblProvince As System.Windows.Forms.Label
    Friend WithEvents lblPostal As System.Windows.Forms.Label
    Friend WithEvents txtPostal As System.Windows.Forms.TextBox
    Friend WithEvents lblCountry As System.Windows.Forms.Label
    Friend WithEvents cboCountry As System.Windows.Forms.ComboBox
    Friend WithEvents grpMisc As System.Windows.Forms.GroupBox
    Friend WithEvents txtHealthNo As System.Windows.Forms.TextBox
    Friend WithEvents txtVersion As System.Windows.Forms.TextBox
    Friend WithEvents lblHealthNo As System.Windows.Forms.Label
    Friend WithEvents lblProvId As System.Windows.Forms.Label
    Friend WithEvents cboProvId As System.Windows.Forms.ComboBox
    Friend WithEvents lblExpiry As System.Windows.Forms.Label
    Friend WithEvents lblSex As System.Windows.Forms.Label
    Friend WithEvents cboSex As System.Windows.Forms.ComboBox
    Friend WithEvents lblBirth As System.Windows.Forms.Label
    Friend WithEvents lblAge As System.Windows.Forms.Label
    Friend WithEvents lblDeath As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblChartNo As System.Windows.Forms.Label
    Friend WithEvents txtSubChartNo As System.Windows.Forms.TextBox
    Friend WithEvents txtChartNo As System.Windows.Forms.TextBox
    Friend WithEvents grpContact As System.Windows.Forms.GroupBox
    Friend WithEvents txtArea1 As System.Windows.Forms.TextBox
    Friend WithEvents txtPrefix1 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Unlike the other controls, this editor is created at its declaration, so it already exists
    ''' when InitializeComponent runs.
    ''' </summary>
    Friend WithEvents tpeNotes As TemplateEditor = New TemplateEditor

#End Region
End Class
