' Edits the extra values of one lookup code row, with the labels, layout, parsing and storage all
' chosen by mobjLookUpInfo.Name ("Type", "SIG", "Color" or "Test"). DataSetSub copies a
' CodeComplexDataSet row into the controls. LoadDataSetSub writes the controls back into that row
' and makes it the parent of the first Codes row. mintColor holds the chosen ARGB color and is
' shared by loading, saving and the color dialog. LookUpInfoSub shows, hides, relabels and moves
' controls for each name.
#Region " Imports "

Imports HeroClass

#End Region

Public Class CodeComplex
    Inherits Code

#Region " Variables "

    Private mintColor As Integer

#End Region

    Protected Overrides ReadOnly Property CodeTableSuffixPart() As String
        Get
            ' Only "Test" returns a value, the lab combo index as text; any other name returns the
            ' String default, Nothing.
            If mobjLookUpInfo.Name = "Test" Then
                Return CType(cboLab.SelectedIndex, String)
            End If
        End Get
    End Property

#Region " Utility "

    Protected Overrides WriteOnly Property DataSetSub() As DataSet
        Set(ByVal value As DataSet)
            Dim objRow As CodeComplexDataSet.CodeComplex

            ' Defaults are set before the loop, so an empty table leaves blank text, the first lab
            ' and white; with several rows, the last row wins.
            txtData1.Text = ""
            cboLab.SelectedIndex = 0
            mintColor = Color.White.ToArgb
            For Each objRow In CType(value, CodeComplexDataSet).CodeComplexes
                txtData1.Text = objRow.Data1
                Select Case mobjLookUpInfo.Name
                    Case "Type"
                        mintColor = objRow.Data2
                    Case "SIG"
                        ' SIG periods are stored in hundredths, so a stored 250 shows as 2.5.
                        txtData1.Text = CDec(objRow.Data1 / 100)
                    Case "Color"
                        mintColor = objRow.Data2
                    Case "Test"
                        cboLab.SelectedIndex = objRow.Data2
                End Select
            Next
            lblColor.BackColor = Color.FromArgb(mintColor)
        End Set
    End Property

    Protected Overrides Sub DisplayAdjustSub(ByVal objDataSet As System.Data.DataSet)
        Select Case mobjLookUpInfo.Name
            Case "Test"
                ' The lab can be chosen only while the Code table has no rows.
                lblLab.Enabled = objDataSet.Tables("Code").Rows.Count = 0
                cboLab.Enabled = lblLab.Enabled
        End Select
    End Sub

    Protected Overrides Sub LoadDataSetSub(ByVal objDataSet As System.Data.DataSet)
        With CType(objDataSet, CodeComplexDataSet)
            Dim objRow As CodeComplexDataSet.CodeComplex

            ' A nonzero Count converts to True, so the first existing row is reused and a new row
            ' is added only when there is none.
            If .CodeComplexes.Count Then
                objRow = .CodeComplexes(0)
            Else
                objRow = .CodeComplexes.NewCodeComplex
                .CodeComplexes.AddCodeComplex(objRow)
            End If
            Select Case mobjLookUpInfo.Name
                Case "Type"
                    ' The "0" prefix makes empty text parse as 0, and "12" becomes "012", which is
                    ' 12.
                    objRow.Data1 = CInt("0" & txtData1.Text)
                    objRow.Data2 = mintColor
                Case "SIG"
                    ' "2.567" becomes "02.567", times 100 is 256.7, and Int truncates it to 256.
                    objRow.Data1 = Int(CDec("0" & txtData1.Text) * 100)
                Case "Color"
                    objRow.Data2 = mintColor
                    HeroApplication.ColorClear()
                Case "Test"
                    objRow.Data1 = CInt("0" & txtData1.Text)
                    objRow.Data2 = cboLab.SelectedIndex
            End Select
            .Codes(0).SetParentRow(objRow)
        End With
    End Sub

    Protected Overrides Sub LookUpInfoSub()
        Select Case mobjLookUpInfo.Name
            Case "Type"
                lblData1.Text = "Duration"
                cmdColor.Visible = True
                lblColor.Visible = True
            Case "SIG"
                lblData1.Text = "Period (hrs.)"
            Case "Color"
                btnNew.Visible = False
                txtData1.Visible = False
                With cmdColor
                    ' txtData1 is hidden here, so the button and color label both shift left by
                    ' the same gap and the button takes the text box's place.
                    Dim intLeftDiff As Integer = .Left - txtData1.Left

                    .Left -= intLeftDiff
                    .Visible = True
                    With lblColor
                        .Left -= intLeftDiff
                        .Visible = True
                    End With
                End With
            Case "Test"
                lblData1.Text = "Position"
                txtData1.Width = 22
                txtData1.MaxLength = 2
                lblLab.Visible = True
                cboLab.Visible = True
        End Select
    End Sub

    Protected Overrides Function OkDelete(ByVal objDataSet As System.Data.DataSet) As Boolean
        ' Color rows are never deletable, and OkDeleteExecute still runs because And does not
        ' short-circuit.
        Return Utility.OkDeleteExecute(objDataSet) And mobjLookUpInfo.Name <> "Color"
    End Function

#End Region

#Region " Event "

    Private Sub cmdColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdColor.Click
        With New ColorDialog
            .AnyColor = True
            .Color = Color.FromArgb(mintColor)
            If .ShowDialog = DialogResult.OK Then
                lblColor.BackColor = .Color
            End If
            ' mintColor is read back from the label, so Cancel keeps the previous color.
            mintColor = lblColor.BackColor.ToArgb
            .Dispose()
        End With
    End Sub

    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtData1.KeyPress
        ' Only backspace and digits get through; a single decimal point only for SIG.
        e.Handled = Not (e.KeyChar = Chr(8) Or (e.KeyChar >= "0" And e.KeyChar <= "9" Or e.KeyChar = "." And mobjLookUpInfo.Name = "SIG" And (txtData1.Text.IndexOf(".") < 0 Or txtData1.SelectedText.IndexOf(".") >= 0)))
    End Sub

#End Region

End Class
