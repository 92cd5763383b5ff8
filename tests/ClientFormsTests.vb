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

End Class
