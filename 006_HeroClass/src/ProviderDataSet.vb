Partial Public Class ProviderDataSet

  ''' <summary>The role flags in HeroMessage.RoleNos that may send bills in a replication.</summary>
  <Flags()> _
  Public Enum RoleNoType
    Office = 1
    Assistant = 2
    Carrier = 4
  End Enum

End Class
