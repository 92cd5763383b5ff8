Namespace Global.HeroClass
  ''' <summary>
  ''' The server's names for the dataset ids that travel in HeroMessage.InDataSet and RetDataSet (the same numbers
  ''' as HeroClass.Factory). Friend, so it never hides System.Data.DataSet from the client.
  ''' </summary>
  Friend Enum DataSet
    Null = 0
    Patient = 14
    Invoice = 15
    Appointment = 16
    File = 28
    ConfigSite = 32
    Mri = 101
    Site = 2000
    Synchronize = 2001
    FmsTransaction = 2003
    Disconnect = 2004
    UpDate = 2005
    ObecIn = 2008
    DefaultValue = 10009
    MemberShip = 10010
    Address = 3001
    Enrolment = 3002
    MessageCoverage = 3003
    MessageSubscriber = 3004
    Procedure = 3005
    Letter = 3006
    WorkSafeBC = 3007
    Remittance = 3008
    Claim = 3009
    ICBC = 3010
    ChangeProvider = 3011
  End Enum
End Namespace
