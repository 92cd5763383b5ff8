' The billing-file modules that Process.2.vb calls (the maker's own, missing from the first commit), with only the
' members it calls. Their work (issue 19) is not written yet: each says so when called.
Namespace Global.HEROOnMroProc
  Public Class OnMro
    ''' <summary>Reads a ministry error response file (E/F) of a provider into the database.</summary>
    Public Sub ProcessResponseError(ByVal strSiteNo As String, ByVal strDataBaseName As String, ByVal strFileName As String, _
        ByVal strNotes As String, ByVal objState As Object)
      Throw New NotImplementedException("ProcessResponseError: " & strFileName)
    End Sub
    ''' <summary>Reads a ministry remittance advice file (P/S) of a provider into the database.</summary>
    Public Sub ProcessResponseRa(ByVal strSiteNo As String, ByVal strDataBaseName As String, ByVal strFileName As String, _
        ByVal strNotes As String, ByVal objState As Object)
      Throw New NotImplementedException("ProcessResponseRa: " & strFileName)
    End Sub
  End Class
End Namespace

Namespace Global.HEROOnMriProc
  Public Class OnMri
    ''' <summary>Writes the claim (MRI) files of the providers to the folder.</summary>
    Public Sub ProcessSubmit(ByVal strLogFile As String, ByVal strSiteNo As String, ByVal strDataBaseName As String, _
        ByVal objProviderDS As HeroClass.ProviderDataSet, ByVal strFolder As String, ByVal blnTest As Boolean, ByVal objState As Object)
      Throw New NotImplementedException("OnMri.ProcessSubmit: " & strFolder)
    End Sub
  End Class
End Namespace

Namespace Global.HEROOnObecInProc
  Public Class OnObecIn
    ''' <summary>Writes the health card validation (OBEC) request files of the providers to the folder.</summary>
    Public Sub ProcessSubmit(ByVal strSiteNo As String, ByVal strDataBaseName As String, _
        ByVal objProviderDS As HeroClass.ProviderDataSet, ByVal strFolder As String, ByVal blnTest As Boolean, ByVal objState As Object)
      Throw New NotImplementedException("OnObecIn.ProcessSubmit: " & strFolder)
    End Sub
  End Class
End Namespace
