''' <summary>
''' Grid settings named by the client's designer files.
''' </summary>
Public Class [Enum]

    Public Enum GridSelectionMode
        [Single]
    End Enum

End Class
