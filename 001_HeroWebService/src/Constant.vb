''' <summary>
''' Version constants that the web service's Execute method passes to HeroProcess.Process.Init on
''' every call.
''' </summary>
Public Module Constant

    Public Const VersionClient As Decimal = 3.14D
    Public Const VersionServer As Decimal = 3.14D
    Public Const VersionClientToSite As Decimal = 1005.001D
    Public Const VersionSiteToFms As Decimal = 1001.001D
    Public Const VersionDataBase As Integer = 1016

End Module
