''' <summary>
''' Operation ids of HeroMessage.Operation. The server's write set (ChangePassWord ... TransmizeUpDate) holds
''' every write the client sends (0, 7, 10, 11, 12, 14), and its read set (AuditRead, Query, TransmizeQuery)
''' is the client's 19, 20 and 21. A class of constants rather than an enum, for the nested app.
''' </summary>
Public Class Operation

  ' writes: the server stores the rows by their state and Deleted flag
  Public Const Write As Integer = 0
  Public Const ChangePassWord As Integer = 1
  Public Const Delete As Integer = 2
  Public Const AuditAdd As Integer = 3
  Public Const TransmizeDelete As Integer = 4
  Public Const TransmizeAdd As Integer = 7
  Public Const Add As Integer = 10
  Public Const Update As Integer = 11
  Public Const TransmizeUpDate As Integer = 12
  Public Const Insert As Integer = 14
  ''' <summary>The audit rows a read leaves.</summary>
  Public Const QueryRead As Integer = 13

  ' reads
  Public Const AuditRead As Integer = 19
  Public Const Query As Integer = 20
  Public Const TransmizeQuery As Integer = 21

  ' site and FMS transmission
  Public Const TransmizeUpDateSite As Integer = 17
  Public Const TransmizeSql As Integer = 22
  Public Const TransmizeBatch As Integer = 23
  Public Const TransmizeWriteUpDate As Integer = 24
  Public Const TransmizeRead As Integer = 25
  Public Const TransmizeWrite As Integer = 26
  Public Const TransmizeUpDateSiteDate As Integer = 27

  ' the client's names for its reads
  Public Const Open As Integer = AuditRead
  Public Const Load As Integer = AuditRead
  Public Const Street As Integer = AuditRead
  Public Const RetrieveColumn As Integer = AuditRead
  Public Const Refresh As Integer = Query
  Public Const Patient As Integer = Query

  Public Enum app
    Write = TransmizeUpDate
    Read = AuditRead
  End Enum

End Class
