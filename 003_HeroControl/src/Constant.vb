''' <summary>
''' Holds shared string, number and date constants for registry paths, report control names, .NET
''' format strings, XML wrapping and text markers.
''' </summary>
Friend Module [Constant]

    Public Const HeroApplication As String = "HeroApplication\"
    Public Const HeroControlReference As String = "\HeroControl.dll"
    ''' <summary>
    ''' Relative registry path ending in a backslash, so a subkey such as FormLayoutKey can be
    ''' appended by plain concatenation.
    ''' </summary>
    Public Const RegistryApplicationKey As String = "Software\Soldevo\HEROCMS\"
    Public Const FormLayoutKey As String = "FormLayout\"
    Public Const PrinterName As String = "PrinterName"
    Public Const PrintCopies As String = "PrintCopies"

    Public Const ErrorCaption As String = "Report"
    Public Const ReportHeaderSection As String = "ReportHeader"
    Public Const BegDateControl As String = "txtBegDate"
    Public Const EndDateControl As String = "txtEndDate"
    Public Const Criteria0Control As String = "txtCriteria0"
    Public Const Criteria1Control As String = "txtCriteria1"
    Public Const LetterheadControl As String = "txtLetterhead"

    Public Const EmptyString As String = ""
    Public Const NoBase64Data As String = "NoBase64Data"

    ''' <summary>
    ''' Standard .NET format strings: "dddd" gives the full weekday name, and "hh:mm tt" gives a
    ''' 12-hour time, so 14:05 gives "02:05 PM".
    ''' </summary>
    Public Const DayOfWeekFormat As String = "dddd"
    Public Const LongDateFormat As String = "D"
    Public Const ShortDateFormat As String = "d"
    Public Const TimeFormat As String = "hh:mm tt"
    ''' <summary>
    ''' Custom numeric format that pads to four digits, so 42 gives "0042".
    ''' </summary>
    Public Const PhoneSuffixFormat As String = "0000"

    ''' <summary>
    ''' Lets several XML fragments be wrapped under one root element.
    ''' </summary>
    Public Const DocumentElementOpen As String = "<Root>"
    Public Const DocumentElementClose As String = "</Root>"

    Public Const EndBrace As String = ">"
    Public Const EndBraceEscape As String = "&gt;"

    ''' <summary>
    ''' Forward slashes, so this is literal text, not a line break.
    ''' </summary>
    Public Const CrLfEscape As String = "/r/n"
    ''' <summary>
    ''' Rich Text content starts with this prefix.
    ''' </summary>
    Public Const IsRtfFlag As String = "{\rtf"
    Public Const SubreportContext As String = "Subreport"

    ''' <summary>
    ''' The integer-part limit that AmtEditor enforces.
    ''' </summary>
    Public Const MaxDecimal As Long = 999999
    Public Const WildCard As String = "*"

    '*** Added to support .Net Frame work
    Public Const EmptyDate As Date = #12/30/1899#

End Module
