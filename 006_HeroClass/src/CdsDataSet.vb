Partial Public Class CdsDataSet

  ''' <summary>How a CdsInfo column grades a patient view; the value is also the tab's image index.</summary>
  Public Enum InfoCategory
    None
    Information
    Alert
  End Enum

  ''' <summary>The positions of the Rx and RxItem child relations in CdsDataSet.xsd.</summary>
  Public Enum RelationshipIndex
    Rxno = 0
    RxRole = 1
    RxItem = 2
    RxUser = 3
    RxDomain = 4
    DrugGeneric = 0
    DrugDin = 1
    Sig = 2
  End Enum

End Class
