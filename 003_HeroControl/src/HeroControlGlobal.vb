' A name that Risk.vb imports and uses nothing from: here so the import resolves.
Public Module HeroControlGlobal
End Module
