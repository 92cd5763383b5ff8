''' <summary>
''' Cell alignment names the client passes where GridColumn takes its length limit; General is
''' 0, no limit.
''' </summary>
Public Enum GridAlignment
    General
    Left
    Center
    Right
End Enum
