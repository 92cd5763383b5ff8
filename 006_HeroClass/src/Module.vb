' Names that client files import and use nothing from: here so those imports resolve.

Public Module _Variable
End Module

Public Module HeroGlobal
End Module

Public Module HeroSession
End Module

Public Module HeroFunction
End Module

Public Module DataDic
End Module

Namespace Tools

  Public Module [String]
  End Module

  Public Module Exception
  End Module

End Namespace
