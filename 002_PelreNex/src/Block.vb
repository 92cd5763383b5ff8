''' <summary>
''' Exposes the text typed into txtDescription as a read-only description.
''' </summary>
Public Class Block

    Public ReadOnly Property Description() As String
        Get
            Description = txtDescription.Text
        End Get
    End Property
End Class
