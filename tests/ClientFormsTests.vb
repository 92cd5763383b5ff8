Imports System.Linq
Imports System.Collections.Generic
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' The client's windows open: each form and user control of PelreNex is created, so its
''' InitializeComponent finds every control, member and resource (image lists, icons) it reads.
''' Runs under Xvfb, since WinForms needs a display.
''' </summary>
Public Class ClientFormsTests

    <Fact>
    Public Sub EveryFormAndUserControlIsCreated()
        Dim lstFailed As New List(Of String)
        Dim intCreated As Integer

        For Each objType As Type In GetType(PelreNex.Grid).Assembly.GetTypes()
            If (GetType(Form).IsAssignableFrom(objType) OrElse GetType(UserControl).IsAssignableFrom(objType)) _
                AndAlso Not objType.IsAbstract AndAlso objType.GetConstructor(Type.EmptyTypes) IsNot Nothing Then
                Try
                    CType(Activator.CreateInstance(objType), IDisposable).Dispose()
                    intCreated += 1
                Catch objException As TargetInvocationException
                    lstFailed.Add(objType.Name & ": " & objException.InnerException.ToString())
                End Try
            End If
        Next

        Assert.Empty(lstFailed)
        Assert.NotEqual(0, intCreated)
    End Sub

    ''' <summary>
    ''' Grid.vb holds the rows its host puts in at DataLoad and, a browse grid, sorts them by its first column.
    ''' </summary>
    <Fact>
    Public Sub GridHoldsTheLoadedRowsSortedByItsFirstColumn()
        Dim astrNames() As String = {"Brown", "Adams", "Clark"}
        Using frmHost As New Form, ctlGrid As New PelreNex.Grid
            AddHandler ctlGrid.BuildLayout, Sub() ctlGrid.Column(New HeroControl.GridColumn With {.Caption = "Name", .DataType = HeroControl.GridDataType.String, .Width = 80})
            AddHandler ctlGrid.DataLoad, Sub()
                                             For intRow As Integer = 0 To astrNames.Length - 1
                                                 ctlGrid(intRow, 0) = astrNames(intRow)
                                             Next
                                         End Sub
            frmHost.Controls.Add(ctlGrid)
            frmHost.Show()
            ctlGrid.LoadData(astrNames.Length)
            ctlGrid.SortForce()

            Assert.Equal(New String() {"Adams", "Brown", "Clark"}, Enumerable.Range(0, ctlGrid.RowCount).Select(Function(intRow) CStr(ctlGrid(intRow, 0))).ToArray)
        End Using
    End Sub

End Class
