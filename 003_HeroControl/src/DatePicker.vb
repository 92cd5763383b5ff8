' Wraps a DateTimePicker so it can hold an empty date, stored as the picker's MinDate and read
' back as Constant.EmptyDate. While the picker sits at MinDate, the overlay panel pnlMain covers
' it. Entering the control or clicking the overlay hides the panel and focuses the picker.
' Backspace or Delete clears the date. ValueChanged fires on every picker change when
' AllChangeNotify is set. Otherwise it fires once on Leave if the value differs from the one
' recorded on Enter.
Option Strict On
Option Explicit On

Imports System.ComponentModel

Public Class DatePicker

    Inherits System.Windows.Forms.UserControl

    Public Sub New()

        InitializeComponent()

    End Sub

#Region " Public Interface "

    Public Event ValueChanged()

    Private mblnAllChangeNotify As Boolean
    WriteOnly Property AllChangeNotify() As Boolean
        Set(ByVal Value As Boolean)
            mblnAllChangeNotify = Value
        End Set
    End Property

    WriteOnly Property Date1800() As Boolean
        Set(ByVal Value As Boolean)
            ' Only True lowers the minimum. False leaves the current MinDate in place.
            If Value Then dtpMain.MinDate = #1/1/1800#
        End Set
    End Property

    ReadOnly Property HasFocus() As Boolean
        Get
            Return dtpMain.Focused
        End Get
    End Property

    Property Value() As Date

        Get
            ' The comparison is strict, so a picker at MinDate reads as Constant.EmptyDate.
            Return CType(IIf(dtpMain.Value > dtpMain.MinDate, dtpMain.Value, Constant.EmptyDate), Date)
        End Get

        Set(ByVal Value As Date)
            ' EmptyDate, and any date at or before MinDate, is stored as MinDate, so such dates
            ' round-trip as empty.
            dtpMain.Value = CType(IIf((Value > dtpMain.MinDate) And (Value <> Constant.EmptyDate), _
                                       Value, dtpMain.MinDate), Date)
        End Set

    End Property

#End Region

#Region " Private Methods "

    Private mdtmDatePrior As Date

    Private Sub DatePicker_Enter(ByVal sender As Object, ByVal e As System.EventArgs) _
                                 Handles MyBase.Enter
        ' Recorded so Leave can tell whether the date changed during this visit.
        mdtmDatePrior = Value
        pnlMain.Visible = False
        dtpMain.Focus()
    End Sub

    Private Sub DatePicker_Leave(ByVal sender As Object, ByVal e As System.EventArgs) _
                                 Handles MyBase.Leave

        Display()
        ' In all-change mode, dtpMain_ValueChanged has already reported each change, so Leave does
        ' not raise the event again.
        If (mdtmDatePrior <> Value) And (Not mblnAllChangeNotify) Then RaiseEvent ValueChanged()

    End Sub


    Private Sub dtpMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
                                Handles dtpMain.KeyDown

        If (e.KeyCode = Keys.Back) Or (e.KeyCode = Keys.Delete) Then

            e.Handled = True
            ' Setting MinDate marks the date as empty. Display then shows the overlay again.
            Me.Value = dtpMain.MinDate
            Display()

        End If

    End Sub

    Private Sub dtpMain_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                     Handles dtpMain.ValueChanged

        Display()
        If mblnAllChangeNotify Then RaiseEvent ValueChanged()

    End Sub


    Private Sub pnlMain_MouseDown(ByVal sender As Object, _
                                      ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlMain.MouseDown

        pnlMain.Visible = False
        dtpMain.Focus()

    End Sub

    Private Sub Display()

        ' The overlay is visible exactly when the picker holds MinDate, the empty marker.
        pnlMain.Visible = (dtpMain.Value = dtpMain.MinDate)

    End Sub

#End Region

End Class
