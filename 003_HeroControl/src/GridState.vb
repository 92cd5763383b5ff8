Option Strict On
Option Explicit On

Imports HeroClass

''' <summary>
''' Bundles a code, its lookup settings, a message object and a proxy into one object that can be
''' passed around.
''' </summary>
Public Class GridState

    Public Code As String
    Public LookUpInfo As HeroControl.LookUpInfo
    Public HeroMessage As HeroMessage
    Public Proxy As Proxy

    '************************************************************************************************
    '*  New
    '*  Primary constructor, not expected to modified by the user
    '************************************************************************************************

#Region " RoutineHeader (New)"

#End Region

    ''' <summary>
    ''' Stores the four arguments as given, without checks, so any of them may be Nothing.
    ''' </summary>
    Public Sub New(ByVal strCode As String, _
                   ByVal objLookUpInfo As HeroControl.LookUpInfo, _
                   ByVal objHeroMessage As HeroMessage, _
                   ByVal objProxy As Proxy)

        Me.Code = strCode
        Me.LookUpInfo = objLookUpInfo
        Me.HeroMessage = objHeroMessage
        Me.Proxy = objProxy

    End Sub

End Class
