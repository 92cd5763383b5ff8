Option Strict On
Option Explicit On

''' <summary>
''' Settings for a code lookup.
''' </summary>
Public Class LookUpInfo

    Public Name As String = ""
    Public Height As Integer
    Public Width As Integer
    Public WidthCode As Integer
    ''' <summary>
    ''' -1 means the column is not assigned.
    ''' </summary>
    Public ColumnCode As Integer = -1
    Public ColumnDescription As Integer = -1
    Public ColumnSearch As Integer = -1
    Public Data As String = ""
    Public DataLoad As Boolean
    Public CodeTable As String = ""
    Public DataSet As Integer = 10          ' Default data table is CDW Table Code 
    Public IsColor As Boolean = False       ' True if the lookup form is for color code table.
    Public Wild As Boolean = False
    Public Search As String

    ''' <summary>
    ''' DataSet ids of the lookups named by the client: SuperCodeDataSet, and the appointment type
    ''' color codes (APPTTYPE).
    ''' </summary>
    Public Enum LookUpDataSet
        ScheduleType = 23
        Procedure = 29
    End Enum

End Class
