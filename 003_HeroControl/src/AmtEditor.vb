' Holds a decimal amount in a text box, shown with thousands separators and two decimals while
' idle and as plain digits while typing. The Value setter writes formatted text, and the first
' keystroke afterwards strips the separators. TextChanged then reverts any edit that breaks the
' limits to the last accepted text. mstrEditText carries that last accepted text between the
' handlers, and Nothing in it means the box still shows formatted text. Leaving the control reads
' Value, which re-formats the text, and raises ValueChanged.
Option Strict On
Option Explicit On

Public Class AmtEditor

    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Last accepted edit text, restored by txtMain_TextChanged when a new edit is rejected, or
    ''' Nothing when the box shows formatted text that KeyPress must strip first.
    ''' </summary>
    Private mstrEditText As String


    ''' <summary>
    ''' Display format used by the Value setter: grouping separators and exactly two decimals.
    ''' </summary>
    Private Const AmtFormat As String = "###,##0.00"
    ''' <summary>
    ''' No grouping, so formatting through it drops the separators that AmtFormat adds.
    ''' </summary>
    Private Const ConvertFormat As String = "######.##"


    ''' <summary>
    ''' Raised on every Leave, whether or not the amount changed.
    ''' </summary>
    Public Event ValueChanged()


    '************************************************************************************************
    '*  New
    '************************************************************************************************

#Region " RoutineHeader (New)"

#End Region

    Public Sub New()

        InitializeComponent()

    End Sub

    '************************************************************************************************
    '*  Value
    '************************************************************************************************

#Region " RoutineHeader (Value)"

#End Region

    Public Property Value() As Decimal

        Get
            Dim decNew As Decimal

            '*** Remove commas and non-numeric characters
            decNew = CDec("0" + Trim(Format(CDec("0" + txtMain.Text), ConvertFormat)))
            ' Reading the value also rewrites the box in display format, so a read has the side
            ' effect of re-formatting the text.
            Me.Value = decNew
            Return decNew

        End Get

        Set(ByVal decValue As Decimal)

            ' Held here while the assignment below raises TextChanged, so the formatted text
            ' counts as the accepted text if that handler rejects it.
            mstrEditText = Format(decValue, AmtFormat)
            txtMain.Text = mstrEditText
            ' Cleared so the next keystroke strips the separators before editing starts.
            mstrEditText = Nothing

        End Set

    End Property


    '************************************************************************************************
    '*  AmtEditor_Leave
    '************************************************************************************************

#Region " RoutineHeader (AmtEditor_Leave)"

#End Region

    Private Sub AmtEditor_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                Handles MyBase.Leave

        Dim objAmount As Decimal

        ' Read only for its side effect of re-formatting the text, so the displayed amount is
        ' normalized before ValueChanged is raised.
        objAmount = Value
        mstrEditText = Nothing
        RaiseEvent ValueChanged()

    End Sub

    '************************************************************************************************
    '*  txtMain_KeyPress
    '************************************************************************************************

#Region " RoutineHeader (txtMain_KeyPress)"

#End Region

    Private Sub txtMain_KeyPress(ByVal sender As System.Object, _
                                 ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                                 Handles txtMain.KeyPress

        ' Only the first keystroke after formatting replaces the text with the separator-free
        ' form, and that form becomes the accepted text.
        If mstrEditText Is Nothing Then

            '*** Get the prior entry but remove the commma
            mstrEditText = Trim(Format(CDec("0" + txtMain.Text), ConvertFormat))
            txtMain.Text = mstrEditText

        End If

        '*** Allow BS, .
        e.Handled = (e.KeyChar <> ChrW(8)) And (e.KeyChar <> ".") And _
                    ((e.KeyChar < "0") Or (e.KeyChar > "9"))

    End Sub

    '************************************************************************************************
    '*  txtMain_TextChanged
    '************************************************************************************************

#Region " RoutineHeader (txtMain_TextChanged)"

#End Region

    Private Sub txtMain_TextChanged(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles txtMain.TextChanged

        Dim strStart As String
        Dim intDecLoc As Integer
        Dim lngTest As Long

        strStart = txtMain.Text
        intDecLoc = InStr(1, strStart, ".")

        Try
            ' Text that does not parse, for example one with a second decimal point, throws here
            ' and is treated as over the limit.
            lngTest = CLng(Fix(CDec("0" + strStart)))
        Catch
            lngTest = Constant.MaxDecimal + 1
        End Try

        ' Reverts when the whole part is too large or more than two digits follow the point.
        ' Example: "12.345" has its point at 3 and a length of 6, and 6 - 3 = 3 > 2, so the
        ' previous text comes back.
        If (lngTest > Constant.MaxDecimal) Or ((intDecLoc <> 0) And (Len(strStart) - intDecLoc > 2)) Then
            strStart = mstrEditText
        End If

        mstrEditText = strStart
        ' Writes the text back, which is the previous accepted text when the edit was rejected.
        txtMain.Text = strStart

    End Sub

End Class
