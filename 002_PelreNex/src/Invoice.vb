' Declares part of a Windows Forms user control that implements the HeroClass IData, IDefault and
' IPatient interfaces and holds the toolbar, entry controls, typed datasets, lookup settings and
' constants that its members share. The constructor builds the UserControl base first and then
' calls InitializeComponent, so the WithEvents control fields are set only once construction
' finishes. Dispose releases the components container only on an explicit dispose and always
' passes the call on to the base class. The dataset and lookup fields are private state held
' separately by each instance of the control.
Imports System.Data.SqlClient
Imports HeroClass._Variable
Imports Microsoft.Win32

#Region " Invoice(Table:Invoice) "

Partial Public Class Invoice
    Inherits System.Windows.Forms.UserControl
    Implements HeroClass._Interface.IData, HeroClass._Interface.IDefault, HeroClass._Interface.IPatient

#Region " Windows Form Designer generated code "

    Public Sub New()
        ' The base UserControl must be constructed before InitializeComponent runs, because that
        ' call works on this control's own instance.
        MyBase.New()

        InitializeComponent()

    End Sub

    'UserControl 覆寫 Dispose 以清除元件清單。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is released only when disposing is True; on a finalizer call
        ' (False) other managed objects may already have been finalized, so they are left alone.
        If disposing Then
            ' components stays Nothing when nothing was placed in the container, and this check
            ' avoids a NullReferenceException in that case.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base Dispose runs on both paths so the control and its child controls are still
        ' released.
        MyBase.Dispose(disposing)
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Declaring the controls WithEvents lets handler methods attach to their events through
    ''' Handles clauses instead of AddHandler calls.
    ''' </summary>
    Friend WithEvents tlbMain As System.Windows.Forms.ToolBar
    Friend WithEvents btnSeparator0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnPatient As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnLookUp As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnDeleteItem As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnNotes As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnManualReview As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents lblPayor As System.Windows.Forms.Label
    Friend WithEvents cmdPayor As System.Windows.Forms.Button
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents lblInvoiceNo As System.Windows.Forms.Label
    Friend WithEvents lblInvoiceNoText As System.Windows.Forms.Label
    Friend WithEvents dtpAdmitDate As HeroControl.DatePicker
    Friend WithEvents lblAdmitDate As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblRefering As System.Windows.Forms.Label
    Friend WithEvents cmdRefering As System.Windows.Forms.Button
    Friend WithEvents lblStatusText As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents dtpDate As HeroControl.DatePicker
    Friend WithEvents lblFacility As System.Windows.Forms.Label
    Friend WithEvents lblProvider As System.Windows.Forms.Label
    Friend WithEvents txtVersion As System.Windows.Forms.TextBox
    Friend WithEvents lblPatient As System.Windows.Forms.Label
    Friend WithEvents cmdFacility As System.Windows.Forms.Button
    Friend WithEvents cmdProvider As System.Windows.Forms.Button
    Friend WithEvents cmdPatient As System.Windows.Forms.Button
    Friend WithEvents splHorizontal As System.Windows.Forms.Splitter
    Friend WithEvents ctlGrid As PelreNex.Grid
    Friend WithEvents btnSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSaveAndClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnHold As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnListBill As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSuperCode As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSeparator2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnReReplicate As System.Windows.Forms.ToolBarButton
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents lblTotalAmt As System.Windows.Forms.Label
    Friend WithEvents lblPaid As System.Windows.Forms.Label
    Friend WithEvents lblPaidAmt As System.Windows.Forms.Label
    Friend WithEvents lblOpen As System.Windows.Forms.Label
    Friend WithEvents lblOpenAmt As System.Windows.Forms.Label
    Friend WithEvents tpeNotes As PelreNex.TemplateEditor
    Friend WithEvents chkCloseAppointment As System.Windows.Forms.CheckBox
    Friend WithEvents btnCopy As System.Windows.Forms.ToolBarButton
    Friend WithEvents chkPstGst As System.Windows.Forms.CheckBox
#End Region

#Region " Variable Defined.. "

#Region " Data Member "
        ''' <summary>
        ''' Each dataset field is a separate typed DataSet instance, so filling one leaves the
        ''' others unchanged.
        ''' </summary>
        Private mobjDataSet As HeroClass.InvoiceDataSet
        Private mobjPatientDataSet As HeroClass.PatientsDataSet
        ''' <summary>
        ''' The provider and referring fields share the ProviderDataSet type but are kept as two
        ''' fields, so loading one never overwrites the other's rows.
        ''' </summary>
        Private mobjProviderDataSet As HeroClass.ProviderDataSet
        Private mobjFacilityDataSet As HeroClass.CodeDataSet
        Private mobjReferingDataSet As HeroClass.ProviderDataSet
        ''' <summary>
        ''' Like the provider pair, this shares the PatientsDataSet type with mobjPatientDataSet but
        ''' holds its own separate rows.
        ''' </summary>
        Private mobjPatientPayorDataSet As HeroClass.PatientsDataSet
        Private mobjInsurerDataSet As HeroClass.InsurerDataSet
        Private mobjDefaultPatientDataSet As HeroClass.DefaultPatientDataSet
#End Region

#Region " Query LookUp "

''' <summary>
''' Two lookup configurations are kept as fields so each can be set up once and reused, one for the
''' facility lookup and one for the super code lookup.
''' </summary>
Private mobjFacilityLookUpInfo As HeroControl.LookUpInfo
Private mobjSuperCodeLookUpInfo As HeroControl.LookUpInfo

#End Region

#Region " Const..... "
  ''' <summary>
  ''' Because these are Private Const values, they are fixed at compile time and placed directly
  ''' wherever they are used, and nothing outside this class can see them.
  ''' </summary>
  Private Const DefaultIndexType As Integer = 0
  Private Const PrivateIndexType As Integer = 2
  Private Const InsurerIndexType As Integer = 3
  ''' <summary>
  ''' The delimiter is a one-character string, "|", not a Char.
  ''' </summary>
  Private Const DefaultCodeDelimit As String = "|"
  Private Const InsetLabel As Integer = 6
  ''' <summary>
  ''' GridVersion is a fixed integer, 1008, and it can change only when the code is rebuilt.
  ''' </summary>
  Private Const GridVersion As Integer = 1008
#End Region

#End Region

End Class

#End Region
