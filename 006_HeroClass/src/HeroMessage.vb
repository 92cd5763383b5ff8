''' <summary>
''' The message that travels between the client, the site and the FMS through the web service's Execute
''' method. Public fields and a parameterless constructor, so the XmlSerializer of the SOAP layer can
''' write and read it on both ends.
''' </summary>
Public Class HeroMessage

  Public Enum DataSetName
    ReferralDataSet = 25
    PatientDataSet = 1001
    DefaultPatientDataSet = 2006
  End Enum

  Public Enum OperationTypes
    Read = 19
  End Enum

  Public User As String
  Public Domain As String
  Public RoleNos As Integer
  Public SiteNo As String
  Public DataBaseName As String
  ''' <summary>Message protocol version; Proxy fills it when the caller leaves it 0.</summary>
  Public Version As Decimal
  ''' <summary>The sender's offset from UTC in hours.</summary>
  Public UtcOffSet As Integer
  ''' <summary>Dataset id of Data.</summary>
  Public InDataSet As Integer
  ''' <summary>Dataset id wanted back.</summary>
  Public RetDataSet As Integer
  Public Operation As Integer
  Public Filter As String
  ''' <summary>Set by a read that may be replayed; the server answers a replay from its cache.</summary>
  Public ProcessID As String
  ''' <summary>SQL for TransmizeSql, with each line break written as the text /r/n.</summary>
  Public Command As String
  Public RetValue As String
  Public RetWarning As String
  Public RetWarningNo As Integer
  Public ReplicateID As String
  Public ReplicateCnt As Integer
  ''' <summary>The dataset as XML (an XmlDataDocument or its document element); Nothing when none.</summary>
  Public Data As Xml.XmlNode

End Class
