''' <summary>
''' An error with a number that the server sends as a SOAP fault "Number:Message" and Proxy turns back
''' into this exception. 100 is the general error.
''' </summary>
Public Class HeroException
  Inherits System.Exception

  Public Enum ErrorEnum
    General = 100
    RecordExist = 101
    DuplicateRecord = 102
    Validation = 103
  End Enum

  Private mintNumber As Integer

  Public Sub New(ByVal intNumber As Integer, ByVal strMessage As String, ByVal objInnerException As Exception)
    MyBase.New(strMessage, objInnerException)
    mintNumber = intNumber
  End Sub

  Public ReadOnly Property Number() As Integer
    Get
      Return mintNumber
    End Get
  End Property

End Class
