' Describes one grid column: its data type, caption, size limits, display and edit flags, and
' optional lookup settings. The fields are public and mutable. The parameterized constructor fills
' everything except Name in a single call, so template definitions stay compact.
Option Strict On
Option Explicit On

Imports HeroClass

Public Class GridColumn

    ''' <summary>
    ''' Not set by either constructor, so the caller assigns it.
    ''' </summary>
    Public Name As String
    Public DataType As GridDataType
    Public Caption As String
    Public Description As String
    Public Width As Integer
    Public MaxLength As Integer
    Public UpperCase As Boolean
    Public Hide As Boolean
    Public OnlyRead As Boolean
    Public AutoLookUp As Boolean
    Public Unique As Boolean
    ''' <summary>
    ''' Nothing unless a lookup is supplied.
    ''' </summary>
    Public LookUpInfo As HeroControl.LookUpInfo


    '************************************************************************************************
    '*  New
    '*  Default constructor, must be present if others are defined
    '************************************************************************************************

#Region " RoutineHeader (New)"

#End Region

    ''' <summary>
    ''' Leaves every field at its default: Nothing strings, zero sizes and False flags.
    ''' </summary>
    Sub New()

        '*** Nop

    End Sub

    '************************************************************************************************
    '*  New
    '*  Other constructor, primarily used to simplify the template definitions
    '************************************************************************************************

#Region " RoutineHeader (New)"

#End Region

    Sub New(ByVal enumDataType As GridDataType, _
            ByVal strCaption As String, _
            Optional ByVal strDescription As String = Nothing, _
            Optional ByVal intWidth As Integer = Nothing, _
            Optional ByVal intMaxLength As Integer = Nothing, _
            Optional ByVal blnUpperCase As Boolean = Nothing, _
            Optional ByVal blnHide As Boolean = Nothing, _
            Optional ByVal blnOnlyRead As Boolean = Nothing, _
            Optional ByVal blnAutoLookUp As Boolean = Nothing, _
            Optional ByVal blnUnique As Boolean = Nothing, _
            Optional ByVal objLookUpInfo As LookUpInfo = Nothing)

        Me.DataType = enumDataType
        Me.Caption = strCaption
        ' Description falls back to the caption. Example: New(type, "Qty") gives Description
        ' "Qty", Width 0, all flags False and LookUpInfo Nothing.
        Me.Description = CType(IIf(strDescription Is Nothing, strCaption, strDescription), String)

        Me.Width = intWidth
        Me.MaxLength = intMaxLength
        Me.UpperCase = blnUpperCase
        Me.Hide = blnHide
        Me.OnlyRead = blnOnlyRead
        Me.AutoLookUp = blnAutoLookUp
        Me.Unique = blnUnique
        Me.LookUpInfo = objLookUpInfo

    End Sub

End Class
