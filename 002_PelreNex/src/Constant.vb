''' <summary>
''' Gathers the application's shared literal values as Public Const members of a module, so any code
''' in the project can use them by bare name and the compiler substitutes each value where it is
''' used. The values fall into several groups: format strings, path and registry fragments,
''' code-table keys with their expected code values, color-table keys, column and attribute names,
''' and messages shown to the user. A few are built from others at compile time, such as
''' StyleInternal from InternalContext and InsertAndDialogCommand from InsertCommand, so changing
''' the base also changes the derived text. Many distinct names share the same text, for example
''' several Type, Archive and List values, so a comparison by value cannot tell which constant
''' produced a string. Fragments meant for concatenation carry their own backslashes, spaces or
''' underscores, so joining them needs no further separator.
''' </summary>
Module Constant
#Region " Const "

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Version Configuration
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const VersionFormat As String = "#0.00"
    ''' <summary>
    ''' VersionFormat "#0.00" always keeps at least one integer digit and exactly two decimals, so
    ''' 3.04 prints "3.04" and 0.5 prints "0.50". The build format "00" pads to two digits, so 5
    ''' prints "05". A value of 100 still prints all three digits, because custom numeric formats
    ''' never drop integer digits.
    ''' </summary>
    Public Const VersionBuildFormat As String = "00"
    ''' <summary>
    ''' Pads to four digits, so 7 prints "0007" and 1234 prints unchanged.
    ''' </summary>
    Public Const VersionDataBaseFormat As String = "0000"
    ''' <summary>
    ''' Fixes four integer places and three decimals. 1005.001 prints "1005.001", 5.1 prints
    ''' "0005.100", and a fourth decimal is rounded away, so 1.2345 prints "0001.235" under the
    ''' usual midpoint rounding.
    ''' </summary>
    Public Const VersionMessageFormat As String = "0000.000"
    Public Const ParentCaptionMain As String = "HERO"
    ''' <summary>
    ''' ParentCaptionCms and ParentCaptionFhn each begin with a space, so either can be appended
    ''' directly to ParentCaptionMain to make a readable caption.
    ''' </summary>
    Public Const ParentCaptionCms As String = " CMS"
    Public Const ParentCaptionFhn As String = " for LORVAVEL"
    Public Const Win98Domain As String = "Win98"
    Public Const DemoSiteNoPart As String = "DEMO"
    '-----------------------------------------------------------------------------------------------------------------------------

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Dependent Constants
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const EmptyInteger As Integer = 0
    Public Const EmptyString As String = ""
    Public Const EmptyBoolean As Boolean = False
    ''' <summary>
    ''' Matches the standard 32-hex-digit GUID string with its four hyphens (32 + 4 = 36), the form
    ''' Guid.ToString() returns by default; the braced or bare-digit forms are 38 and 32 characters
    ''' and would not fit this length.
    ''' </summary>
    Public Const GuidLength As Integer = 36
    Public Const CodeLength As Integer = 15
    Public Const MaxEdtFileLineLength As Integer = 132
    ''' <summary>
    ''' Declared as Long. It is the largest six-digit whole number, so adding 1 gives 1000000, which
    ''' needs a seventh digit.
    ''' </summary>
    Public Const MaxDecimal As Long = 999999
    ''' <summary>
    ''' ReadWaitTime, DoubleClickTime, CardReadGobbleTime and LicenceTime are plain Integers, and
    ''' the constant itself fixes no unit. CardReadGobbleTime is ten times ReadWaitTime, and
    ''' LicenceTime is twelve times CardReadGobbleTime.
    ''' </summary>
    Public Const ReadWaitTime As Integer = 250
    Public Const DoubleClickTime As Integer = 600
    Public Const CardReadGobbleTime As Integer = 2500
    Public Const LicenceTime As Integer = 30000
    Public Const PositionTopForm As Integer = 0
    Public Const PositionLeftForm As Integer = 0
    Public Const PositionTopCode As Integer = 70
    Public Const PositionLeftCode As Integer = 70
    ''' <summary>
    ''' Has the same value, -1000, as WellOffScreen, so the two cannot be told apart by value alone.
    ''' </summary>
    Public Const NoSort As Integer = -1000
    Public Const DefaultIndexLab As Integer = 0
    Public Const WildCard As String = "*"
    ''' <summary>
    ''' In a SQL Server LIKE pattern, % matches any run of characters, the role * plays in file and
    ''' user patterns. Swapping one character for the other turns "Sm*" into "Sm%".
    ''' </summary>
    Public Const SqlServerWildCard As String = "%"
    ''' <summary>
    ''' GO is the batch separator understood by SQL Server script tools, not a T-SQL statement.
    ''' Because the constant includes CR LF, a search for it finds GO only where it ends a line.
    ''' </summary>
    Public Const CommandGoCrlf As String = "GO" & vbCrLf
    Public Const BackSlash As String = "\"
    Public Const Period As String = "."
    ''' <summary>
    ''' ChrW with a constant argument is allowed in a constant expression, so this character can be
    ''' a Const and not a ReadOnly field.
    ''' </summary>
    Public Const BulletChar As String = ChrW(21)
    ''' <summary>
    ''' The classic WinForms MenuItem draws a Text of a single hyphen as a separator line instead of
    ''' a clickable item.
    ''' </summary>
    Public Const MenuItemSeparatorText As String = "-"
    ''' <summary>
    ''' Uses the same character as SqlServerWildCard, so a test for either one also matches the
    ''' other.
    ''' </summary>
    Public Const StartSentinel As String = "%"
    Public Const GridLayoutSortData As String = "SortData"
    Public Const GridLayoutColumn As String = "Col"
    ''' <summary>
    ''' XML allows exactly one root element. Wrapping several sibling fragments between this pair,
    ''' for example "&lt;Root&gt;" &amp; "&lt;a/&gt;&lt;b/&gt;" &amp; "&lt;/Root&gt;", makes text
    ''' that parses as a single document.
    ''' </summary>
    Public Const DocumentElementOpen As String = "<Root>"
    Public Const DocumentElementClose As String = "</Root>"
    Public Const BegBrace As String = "<"
    ''' <summary>
    ''' The standard XML entity for &lt;. Replacing each BegBrace with it lets text holding angle
    ''' brackets sit inside element content without being read as markup.
    ''' </summary>
    Public Const BegBraceEscape As String = "&lt;"
    Public Const EndBrace As String = ">"
    ''' <summary>
    ''' The matching entity for &gt;. The pair is needed together so that an escaped "&lt;b&gt;"
    ''' becomes "&amp;lt;b&amp;gt;" and reads back to the same text.
    ''' </summary>
    Public Const EndBraceEscape As String = "&gt;"
    Public Const CDataEndTag As String = "]]>"
    ''' <summary>
    ''' The sequence "]]&gt;" ends a CDATA section, so it cannot appear inside one. Replacing its
    ''' closing &gt; with &amp;gt; turns "x]]&gt;y" into "x]]&amp;gt;y", which keeps the section
    ''' open.
    ''' </summary>
    Public Const CDataEndTagEscape As String = "]]&gt;"
    ''' <summary>
    ''' Made of forward slashes and letters, not escape sequences: it is four literal characters.
    ''' Replacing vbCrLf with it turns "a" &amp; vbCrLf &amp; "b" into "a/r/nb", and the reverse
    ''' replacement restores the line break.
    ''' </summary>
    Public Const CrLfEscape As String = "/r/n"
    ''' <summary>
    ''' NoBase64Data and IsStringData are each twelve characters, all drawn from the Base64
    ''' alphabet, so each is itself decodable as Base64. Only their exact text tells them apart from
    ''' real encoded data.
    ''' </summary>
    Public Const NoBase64Data As String = "NoBase64Data"
    Public Const IsStringData As String = "IsStringData"
    ''' <summary>
    ''' These are ASCII character codes as they arrive in a KeyPress KeyChar, not Keys enumeration
    ''' values. Ctrl with a letter gives that letter's place in the alphabet, so C is 3 and V is 22,
    ''' while Backspace, Tab and Enter are 8, 9 and 13.
    ''' </summary>
    Public Const KeyControlC As Integer = 3
    Public Const KeyControlV As Integer = 22
    Public Const KeyBackSpace As Integer = 8
    Public Const KeyTab As Integer = 9
    Public Const KeyEnter As Integer = 13
    Public Const DefaultImageWidth As Integer = 425
    Public Const ZoomFactor As Integer = 90
    ''' <summary>
    ''' The path has no trailing separator and DataSourceTempFileName starts with one, so joining
    ''' the two gives a file at the root of drive C.
    ''' </summary>
    Public Const DataSourceTempPath As String = "C:"
    Public Const DataSourceTempFileName As String = "\$$$.xml"
    ''' <summary>
    ''' Starts with a backslash, so it is meant to follow a folder path that has no trailing
    ''' separator. The two XSLT names below have no leading separator and need one supplied.
    ''' </summary>
    Public Const OmdCdsFileName As String = "\OmdCds.xml"
    Public Const HeroToCdsXsltFileName As String = "HEROToOmdCds.xslt"
    Public Const CdsToHeroCdsXsltFileName As String = "OmdCdsToHEROCds.xslt"
    ''' <summary>
    ''' Has separators on both sides, so it can sit between a base folder without a trailing
    ''' backslash and a file name without a leading one.
    ''' </summary>
    Public Const AttachmentTempFolder As String = "\Temp\"
    ''' <summary>
    ''' The input value is made only of repeated RetValueInputFragment characters, so removing every
    ''' fragment from it leaves an empty string.
    ''' </summary>
    Public Const RetValueInput As String = "_______________"
    Public Const RetValueInputFragment As String = "_"
    ''' <summary>
    ''' Prefix, count and suffix join into text such as " (12)". The "+)" variant gives " (50+)"
    ''' when the count shown is not the full total.
    ''' </summary>
    Public Const ListCountPrefix As String = " ("
    Public Const ListCountSuffix As String = ")"
    Public Const ListCountMoreAndSuffix As String = "+)"
    Public Const InternalContext As String = "Internal"
    Public Const ReportSingleItem As String = "SingleItem"
    ''' <summary>
    ''' Evaluated at compile time from InternalContext, giving "Internal$". Renaming InternalContext
    ''' renames this style too.
    ''' </summary>
    Public Const StyleInternal As String = InternalContext & "$"
    ''' <summary>
    ''' RTF documents begin with this group-and-control-word opening, so a StartsWith test on it
    ''' separates RTF text from plain text. Leading whitespace before the brace would defeat such a
    ''' test.
    ''' </summary>
    Public Const IsRtfFlag As String = "{\rtf"
    Public Const EnterSeq0 As String = ": "
    ''' <summary>
    ''' EnterSeq0 puts a space after the colon, while EnterSeq1 puts a bare line feed (vbLf), not CR
    ''' LF, so text split on vbCrLf does not break at it.
    ''' </summary>
    Public Const EnterSeq1 As String = ":" & vbLf
    ''' <summary>
    ''' Both input fonts are monospaced, so each character takes the same width and fixed-length
    ''' entries line up in columns.
    ''' </summary>
    Public Const CharInputFont As String = "Lucida Console"
    Public Const DigitInputFont As String = "Courier New"
    Public Const FaxDelimit As String = ";"
    Public Const FaxSeparator As String = ","
    Public Const ReplicateCnt As Integer = 10
    Public Const ReplicateCntRetry As Integer = 10
    Public Const ReplicateTimeOutRetry As Integer = 5000
    ''' <summary>
    ''' A coordinate of -1000 places a control far outside the visible area, while it keeps its size
    ''' and state.
    ''' </summary>
    Public Const WellOffScreen As Integer = -1000
    ''' <summary>
    ''' These four values are fragments taken from the middle of exception messages, and "operation
    ''' has time" is cut short on purpose so that it also matches "timed". They can only be found by
    ''' a substring search, and only in the English wording of those messages.
    ''' </summary>
    Public Const ErrorXmlDocument As String = "XML document"
    Public Const OperationTimedOut As String = "operation has time"
    Public Const TimeOutExpired As String = "Timeout expired"
    Public Const UnderlyingConnection As String = "underlying connection was closed"
    ''' <summary>
    ''' Color keys are upper-case hyphenated words. Most entities come in an ACT and an INACT pair,
    ''' and a few add levels such as LOW, NORM, HIGH, ABNOR, MILD, MOD, SEVERE or OVER. Every key in
    ''' this list is distinct.
    ''' </summary>
    Public Const ColorKeyAlertActive As String = "ALERT-ACT"
    Public Const ColorKeyAlertInactive As String = "ALERT-INACT"
    Public Const ColorKeyAllergyMild As String = "ALLERGY-MILD"
    Public Const ColorKeyAllergyModerate As String = "ALLERGY-MOD"
    Public Const ColorKeyAllergySevere As String = "ALLERGY-SEVERE"
    Public Const ColorKeyAppointmentActive As String = "APPT-ACT"
    Public Const ColorKeyAppointmentInActive As String = "APPT-INACT"
    Public Const ColorKeyAppointmentHighPriority As String = "APPT-HIGH"
    Public Const ColorKeyAttachmentLowActive As String = "ATT-LOW-ACT"
    Public Const ColorKeyAttachmentLowInactive As String = "ATT-LOW-INACT"
    Public Const ColorKeyAttachmentNormalActive As String = "ATT-NORM-ACT"
    Public Const ColorKeyAttachmentNormalInactive As String = "ATT-NORM-INACT"
    Public Const ColorKeyAttachmentHighActive As String = "ATT-HIGH-ACT"
    Public Const ColorKeyAttachmentHighInactive As String = "ATT-HIGH-INACT"
    Public Const ColorKeyAttachmentAbnormalActive As String = "ATT-ABNOR-ACT"
    Public Const ColorKeyAttachmentAbnormalInactive As String = "ATT-ABNOR-INACT"
    Public Const ColorKeyEncounterActive As String = "ENCOUNTER-ACT"
    Public Const ColorKeyEncounterInactive As String = "ENCOUNTER-INACT"
    Public Const ColorKeyLabAbnormalActive As String = "LAB-ABNOR-ACT"
    Public Const ColorKeyLabAbnormalInactive As String = "LAB-ABNOR-INACT"
    Public Const ColorKeyLabNormalActive As String = "LAB-NORM-ACT"
    Public Const ColorKeyLabNormalInactive As String = "LAB-NORM-INACT"
    Public Const ColorKeyProblemActive As String = "PROB-ACT"
    Public Const ColorKeyProblemInactive As String = "PROB-INACT"
    Public Const ColorKeyProblemICD9Active As String = "PROB-ICD9-ACT"
    Public Const ColorKeyProblemICD9Inactive As String = "PROB-ICD9-INACT"
    Public Const ColorKeyProblemMohFeeActive As String = "PROB-MOH-ACT"
    Public Const ColorKeyProblemMohFeeInactive As String = "PROB-MOH-INACT"
    Public Const ColorKeyProblemUdfActive As String = "PROB-UDF-ACT"
    Public Const ColorKeyProblemUdfInactive As String = "PROB-UDF-INACT"
    Public Const ColorKeyRecallActive As String = "RECALL-ACT"
    Public Const ColorKeyRecallInactive As String = "RECALL-INACT"
    Public Const ColorKeyRecallOverDue As String = "RECALL-OVER"
    Public Const ColorKeyReferralActive As String = "REFERRAL-ACT"
    Public Const ColorKeyReferralInactive As String = "REFERRAL-INACT"
    Public Const ColorKeyRequisitionActive As String = "REQ-ACT"
    Public Const ColorKeyRequisitionInactive As String = "REQ-INACT"
    Public Const ColorKeyRiskActive As String = "RISK-ACT"
    Public Const ColorKeyRiskInactive As String = "RISK-INACT"
    Public Const ColorKeyRxActive As String = "RX-ACT"
    Public Const ColorKeyRxInactive As String = "RX-INACT"
    Public Const ColorKeyTaskLowActive As String = "TASK-LOW-ACT"
    Public Const ColorKeyTaskLowInactive As String = "TASK-LOW-INACT"
    Public Const ColorKeyTaskNormalActive As String = "TASK-NORM-ACT"
    Public Const ColorKeyTaskNormalInactive As String = "TASK-NORM-INACT"
    Public Const ColorKeyTaskHighActive As String = "TASK-HIGH-ACT"
    Public Const ColorKeyTaskHighInactive As String = "TASK-HIGH-INACT"
    Public Const ColorKeyProgressActive As String = "PROGRESS-ACT"
    Public Const ColorKeyProgressInactive As String = "PROGRESS-INACT"
    Public Const ColorKeyBillPrefix As String = "BILL-"
    ''' <summary>
    ''' The status prefix is "APPTS-", not "APPT-". A key built as prefix plus status code therefore
    ''' has S in fifth place, and fixed keys such as APPT-HIGH have a hyphen there, so the two
    ''' families never collide.
    ''' </summary>
    Public Const ColorKeyAppointmentStatusPrefix As String = "APPTS-"
    ''' <summary>
    ''' Read as a 32-bit ARGB value, -1 is all bits set, 0xFFFFFFFF, which is opaque white;
    ''' Color.FromArgb(-1) yields white.
    ''' </summary>
    Public Const ColorWhite As Integer = -1
    '-----------------------------------------------------------------------------------------------------------------------------

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Standard Column Names
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const AnyId As String = "Id"
    Public Const NotesColumn As String = "Notes"
    Public Const ReplicatedColumn As String = "Replicated"
    Public Const CheckColumn As String = "Check"
    Public Const DeletedColumn As String = "Deleted"
    Public Const SearchColumn As String = "Search"
    Public Const SearchableColumn As String = "Searchable"
    Public Const NotReadOnlyColumn As String = "NotReadOnly"
    Public Const ReadOnlyColumn As String = "ReadOnly"
    Public Const ReadOnlyChildrenColumn As String = "ReadOnlyChildren"
    ''' <summary>
    ''' Holds the same text as ColumnModifyRead. The two are separate constants, so editing one
    ''' leaves the other unchanged.
    ''' </summary>
    Public Const ModifyReadColumn As String = "ModifyRead"
    Public Const AllDataOnlyColumn As String = "AllDataOnly"
    Public Const WriteOnlyColumn As String = "WriteOnly"
    ''' <summary>
    ''' Holds the same text as ColumnCodeTable, and the same separation applies: keep both in step
    ''' by hand.
    ''' </summary>
    Public Const CodeTableColumn As String = "CodeTable"
    Public Const ShareTableSuffix As String = "Share"
    Public Const NoCleanDelete As String = "NoCleanDelete"
    Public Const NoQueryColumn As String = "NoQuery"
    ''' <summary>
    ''' Ends in an underscore, so putting it before a column name gives text such as Join_Code with
    ''' no separator to add.
    ''' </summary>
    Public Const JoinPrefixColumn As String = "Join_"
    Public Const AuditTableFragment As String = "Audit"
    '-----------------------------------------------------------------------------------------------------------------------------

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Names
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const NameGeneric As String = "Generic"
    Public Const NameProvider As String = "Provider"
    Public Const NamePatient As String = "Patient"
    Public Const NameDemographic As String = "Demographic"
    Public Const NameCds As String = "Cds"
    Public Const NameAppointment As String = "Appointment"
    Public Const NameEncounter As String = "Encounter"
    Public Const NameRx As String = "Rx"
    Public Const NameRequisition As String = "Requisition"
    Public Const NameLab As String = "Lab"
    Public Const NameTask As String = "Task"
    Public Const NameReferral As String = "Referral"
    Public Const NameAttachment As String = "Attachment"
    Public Const NameBill As String = "Bill"
    Public Const NameInvoice As String = "Invoice"
    Public Const NameInvoiceItem As String = "InvoiceItem"
    Public Const NameLabItem As String = "LabItem"
    Public Const NameRxItem As String = "RxItem"
    Public Const NameMro As String = "Mro"
    Public Const NameStatement As String = "Statement"
    Public Const NameSummary As String = "Summary"
    Public Const NameSchedule As String = "Schedule"
    Public Const NameFacility As String = "Facility"
    Public Const NameDiagnosis As String = "Diagnosis"
    Public Const NameProcedure As String = "Procedure"
    Public Const NameProblem As String = "Problem"
    Public Const NameRecall As String = "Recall"
    Public Const NameDrug As String = "Drug"
    ''' <summary>
    ''' "SIG" is also the value of CodeTableSig, so this display name and that table key compare
    ''' equal.
    ''' </summary>
    Public Const NameSig As String = "SIG"
    Public Const NameTest As String = "Test"
    ''' <summary>
    ''' NameAppointmentType, NameEncounterType and NameAttachmentType all hold "Type", and the two
    ''' Re names both hold "Re", so a string alone does not show which entity it came from.
    ''' </summary>
    Public Const NameAppointmentType As String = "Type"
    Public Const NameAppointmentRe As String = "Re"
    Public Const NameAppointmentLocation As String = "Location"
    Public Const NameEncounterType As String = "Type"
    Public Const NameEncounterRe As String = "Re"
    Public Const NameDayView As String = "DayView"
    Public Const NameAttachmentType As String = "Type"
    ''' <summary>
    ''' Unlike most names here, the two list names contain a space, and NameAppointments ends in a
    ''' period, so they cannot serve as bare identifiers or column names.
    ''' </summary>
    Public Const NameBillList As String = "Bill List"
    Public Const NamePatientList As String = "Patient List"
    Public Const NameSuperCode As String = "SuperCode"
    Public Const NameInsurer As String = "Insurer"
    Public Const NameAppointments As String = "Appts."
    Public Const NameColor As String = "Color"
    Public Const NameNotes As String = "Notes"
    Public Const NameQuery As String = "Query"
    ''' <summary>
    ''' In WinForms control text, &amp; marks the next character as the access key, so both captions
    ''' show an underlined P. The trailing ellipsis marks a command that opens a further dialog.
    ''' </summary>
    Public Const PayorTextPayor As String = "&Payor..."
    Public Const PayorTextPatient As String = "&Patient..."
    '-----------------------------------------------------------------------------------------------------------------------------

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Report Parameters
    Public Const WildCardFile As String = "*.*"
    ''' <summary>
    ''' Includes the leading period, the same form Path.GetExtension returns, so the two compare
    ''' directly. It is lower case, so a case-sensitive comparison misses ".XML".
    ''' </summary>
    Public Const XmlExtension As String = ".xml"
    ''' <summary>
    ''' Each filter follows the file-dialog Filter syntax "description|pattern". Several are joined
    ''' with another bar, for example XmlFilter &amp; "|" &amp; AllFilter, to offer two choices.
    ''' </summary>
    Public Const AllFilter As String = "All files (*.*)|*.*"
    Public Const PDFFilter As String = "PDF files(*.pdf)|*.pdf"
    Public Const RtfFilter As String = "RTF files(*.rtf)|*.rtf"
    Public Const TextFilter As String = "Text files(*.txt)|*.txt"
    Public Const XlsFilter As String = "XLS files(*.xls)|*.xls"
    Public Const XmlFilter As String = "XML files(*.xml)|*.xml"
    Public Const MDFFilter As String = "MDF files(*.mdf)|*.mdf"
    ''' <summary>
    ''' Groups thousands and forces two decimals: 1234.5 prints "1,234.50" and 0 prints "0.00". The
    ''' truncate variant drops the group separator, so 1234.5 prints "1234.50", and larger values
    ''' still print all their integer digits.
    ''' </summary>
    Public Const AmtFormat As String = "###,##0.00"
    Public Const AmtTruncateFormat As String = "#####0.00"
    ''' <summary>
    ''' Pads to four digits, so 42 prints "0042".
    ''' </summary>
    Public Const PhoneSuffixFormat As String = "0000"
    ''' <summary>
    ''' Day first, then month, then a four-digit year. Capital MM is month, since lower-case mm
    ''' would be minutes. In .NET custom formats the / is replaced by the current culture's date
    ''' separator.
    ''' </summary>
    Public Const DateFormat As String = "dd/MM/yyyy"
    ''' <summary>
    ''' hh is a 12-hour clock and tt the AM/PM designator, so 14:05 prints "02:05 PM" in an English
    ''' culture. ShortTimeFormat holds the same text but is a separate constant.
    ''' </summary>
    Public Const TimeFormat As String = "hh:mm tt"
    Public Const ShortTimeFormat As String = "hh:mm tt"
    '-----------------------------------------------------------------------------------------------------------------------------

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Command
    Public Const InsertCommand As String = "Insert"
    ''' <summary>
    ''' Built at compile time from InsertCommand, giving "Insert...". Renaming the command renames
    ''' this caption too.
    ''' </summary>
    Public Const InsertAndDialogCommand As String = InsertCommand & "..."
    '-----------------------------------------------------------------------------------------------------------------------------

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Registry
    Public Const RegistryApplicationKey As String = "Software\Soldevo\HEROCMS\"
    ''' <summary>
    ''' RegistryApplicationKey and these sub-key parts all end in a backslash, so they chain into a
    ''' sub-key path without extra separators. The names below that have no trailing backslash are
    ''' value names that end such a path.
    ''' </summary>
    Public Const FormLayoutKey As String = "FormLayout\"
    Public Const GridLayoutKey As String = "GridLayout\"
    Public Const DefaultKey As String = "Default\"
    Public Const ReportPrinterKey As String = "ReportPrinter\"
    Public Const DefaultFromPatientSuffixKey As String = "FromPatient"
    Public Const SiteNoKey As String = "SiteNo"
    Public Const SiteIsSslKey As String = "SiteIsSsl"
    Public Const SiteUrlKey As String = "SiteUrl"
    Public Const SiteDataBaseNameKey As String = "SiteDataBaseName"
    Public Const SiteWebServiceKey As String = "SiteWebService"
    Public Const SiteUserNameKey As String = "SiteUserName"
    Public Const SitePasswordKey As String = "SitePassword"
    Public Const FmsUserNameKey As String = "FmsUserName"
    Public Const FmsPassWordKey As String = "FmsPassword"
    Public Const ProfileKey As String = "Profile"
    Public Const SmtpKey As String = "Smtp"
    Public Const ReturnKey As String = "Return"
    Public Const FaxServerKey As String = "FaxServer"
    Public Const CoverKey As String = "Cover"
    Public Const LogOnKey As String = "LogOn"
    Public Const AutoLockSession As String = "AutoLockSession"
    Public Const CardReaderKey As String = "CardReader"
    Public Const NoPersonalKey As String = "NoPersonal"
    Public Const NoSlotKey As String = "NoSlot"
    Public Const NoSynchKey As String = "NoSynch"
    Public Const UserNameKey As String = "UserName"
    Public Const PrinterName As String = "PrinterName"
    Public Const PrintCopies As String = "PrintCopies"
    Public Const PrintLetterhead As String = "PrintLetterhead"
    '-----------------------------------------------------------------------------------------------------------------------------

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Data Port
    Public Const TransmitCaption As String = "Transmit"
    Public Const ReorganizeCaption As String = "Reorganize"
    Public Const BackupCaption As String = "Backup"
    Public Const DataPortCaption As String = "Data Port"
    '-----------------------------------------------------------------------------------------------------------------------------

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Messages to User
    Public Const DeleteWarning As String = "No deleting this record."
    Public Const NoItemsToOpen As String = "No items exist to open."
    Public Const PrintNoSaveWarning As String = "New record.  Please save it before running a report."
    Public Const PrintNoProviderWarning As String = "Please select a Provider before running a report."
    Public Const SelectProviderOnToolBar As String = "Please ensure a Provider is selected on the main toolbar."
    Public Const RecallProcessWarning As String = "WARNING:  This operation is not reversible.  Are you absolutely certain?"
    Public Const NoDefaultWarning As String = "No defaults for this document"
    Public Const NoDefaultFromPatientWarning As String = "No [Default from Patient]'s for this document"
    ''' <summary>
    ''' Ends in a space so that a list of field names can be appended directly after "fields".
    ''' </summary>
    Public Const NoDefaultFieldWarning As String = "Please position on one of fields "
    Public Const DataPortNoProviderWarning = "Please select a Provider before exporting or importing."
    '-----------------------------------------------------------------------------------------------------------------------------

    '-----------------------------------------------------------------------------------------------------------------------------
    ' VB Converter Hacks
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const FormatAndIssuerId As String = "B610054"
    ''' <summary>
    ''' A negative index cannot clash with a real zero-based position, so -1 can mark every item
    ''' without colliding with item 0.
    ''' </summary>
    Public Const ViewIndexAll As Integer = -1

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Role
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const RoleAdministrator As String = "HERO Administrators"
    ''' <summary>
    ''' Each role name starts with the same word as ParentCaptionMain plus a space, but is written
    ''' out in full, not built from it, so changing the caption does not rename the roles.
    ''' </summary>
    Public Const RoleProvider As String = "HERO Providers"
    Public Const RoleLocum As String = "HERO Locums"
    Public Const RoleNurse As String = "HERO Nurses"
    Public Const RoleBiller As String = "HERO Billers"
    Public Const RoleReception As String = "HERO Reception"
    Public Const RoleGroup1 As String = "HERO Group1"
    Public Const RoleGroup2 As String = "HERO Group2"
    Public Const RoleGroup3 As String = "HERO Group3"
    Public Const RoleGroup4 As String = "HERO Group4"
    Public Const RoleGroup5 As String = "HERO Group5"

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Lab View Attributes
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const GridHeight As String = "GridHeight"
    Public Const NotesHeight As String = "NotesHeight"
    Public Const NotesVisible As String = "NotesVisible"
    Public Const ActiveItem As String = "ActiveItem"
    Public Const ByTag As String = "ByTag"

    '-----------------------------------------------------------------------------------------------------------------------------
    ' New Record Defaults
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const DefaultSex As String = "X"
    ''' <summary>
    ''' Kept as a String so that its leading zeros survive; converting it to a number would give 0.
    ''' </summary>
    Public Const DefaultGroupNo As String = "0000"
    Public Const ProvinceCodeON As String = "ON"
    ''' <summary>
    ''' Same text as ProvinceCodeON but declared separately, so the default can be changed without
    ''' altering the province code itself.
    ''' </summary>
    Public Const DefaultProvinceCode As String = "ON"
    ''' <summary>
    ''' A full country name, unlike the two-letter province value, so it compares only with
    ''' code-table entries stored in the same full form.
    ''' </summary>
    Public Const DefaultCountryCode As String = "Canada"
    Public Const RoleTypeRefering As String = "REF"
    ''' <summary>
    ''' The default permission has the deny text, the counterpart of AllowPermission, so a record
    ''' with no explicit permission carries "Deny".
    ''' </summary>
    Public Const DefaultPermission As String = "Deny"
    Public Const AllowPermission As String = "Allow"
    ''' <summary>
    ''' Each default code is paired with its description: None with No access, N with No response,
    ''' 00 with Family Practice, A with General, A with Active, and MODERATE with Moderate.
    ''' </summary>
    Public Const DefaultAccess As String = "None"
    Public Const DefaultAccessDescription As String = "No access"
    Public Const DefaultRecall As String = "N"
    Public Const DefaultRecallDescription As String = "No response"
    ''' <summary>
    ''' A two-character string, so "00" keeps its zeros. The suffix letters A, B and C are single
    ''' capital letters compared as text.
    ''' </summary>
    Public Const DefaultSpeciality As String = "00"
    Public Const DefaultSpecialityDescription As String = "Family Practice"
    Public Const DefaultSuffix As String = "A"
    Public Const DefaultSuffixDescription As String = "General"
    Public Const TechnicalSuffix As String = "B"
    Public Const ProfessionalSuffix As String = "C"
    Public Const DefaultProblemStatus As String = "A"
    Public Const DefaultProblemStatusDescription As String = "Active"
    Public Const DefaultSeverity As String = "MODERATE"
    Public Const DefaultSeverityDescription As String = "Moderate"

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Code Table Names
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const CodeTableName As String = "Code"
    '-----------------------------------------------------------------------------------------------------------------------------

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Column Names
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const ColumnCode As String = "Code"
    ''' <summary>
    ''' ColumnCode has the same text as CodeTableName, so the code table and its code column share
    ''' one name.
    ''' </summary>
    Public Const ColumnDescription As String = "Description"
    ''' <summary>
    ''' Same text as CodeTableColumn and kept separately, so edit both together.
    ''' </summary>
    Public Const ColumnCodeTable As String = "CodeTable"
    ''' <summary>
    ''' Same text as ModifyReadColumn, and the same applies.
    ''' </summary>
    Public Const ColumnModifyRead As String = "ModifyRead"

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Standard Code Values
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const CodeTableAccess As String = "ACCESS"
    ''' <summary>
    ''' Code table keys are upper-case words with no separators. Several begin with a fixed prefix
    ''' and differ from the plain entity names, so each key must match its stored table name
    ''' exactly.
    ''' </summary>
    Public Const CodeTableUser As String = "USER"
    Public Const CodeTableDomain As String = "DOMAIN"
    Public Const CodeTableMachine As String = "MACHINE"
    Public Const CodeTableNameType As String = "NAMETYPE"
    Public Const CodeTablePatientIDType As String = "PATIENTIDTYPE"
    Public Const CodeTableRoleType As String = "ROLETYPE"
    Public Const CodeTableRoleIDType As String = "ROLEIDTYPE"
    Public Const CodeTableSuffix As String = "SUFFIX"
    Public Const CodeTableSpeciality As String = "SPECIALITY"
    Public Const CodeTableProvince As String = "PROVINCE"
    Public Const CodeTableCountry As String = "COUNTRY"
    Public Const CodeTableAddressType As String = "ADDRESSTYPE"
    Public Const CodeTablePhoneNoType As String = "PHONENOTYPE"
    Public Const CodeTableFacility As String = "ONMOHFACILITY"
    Public Const CodeTableContact As String = "CONTACT"
    ''' <summary>
    ''' CodeTableDiagnosis and CodeTableIcd09 are different keys for separate tables, even though
    ''' both end in ICD09.
    ''' </summary>
    Public Const CodeTableDiagnosis As String = "ONMOHICD09"
    Public Const CodeTableIcd09 As String = "ICD09"
    Public Const CodeTableProblem As String = "PROBLEM"
    Public Const CodeTableProblemClass As String = "PROBLEMCLASS"
    Public Const CodeTableProblemStatus As String = "PROBLEMSTATUS"
    Public Const CodeTableProcedure As String = "ONMOHMRI"
    Public Const CodeTableDrug As String = "CANDIN"
    ''' <summary>
    ''' Same text as NameSig, so this table key and that display name compare equal.
    ''' </summary>
    Public Const CodeTableSig As String = "SIG"
    Public Const CodeTableLab As String = "LAB"
    Public Const CodeTableTest As String = "TEST"
    Public Const CodeTableInsurer As String = "INSURER"
    Public Const CodeTableImmunization As String = "IMMUNIZE"
    Public Const CodeTableAllergy As String = "ALLERGY"
    ''' <summary>
    ''' The severity table's key is SEVERE, while its default code, DefaultSeverity, is MODERATE;
    ''' the key and the code values are different things.
    ''' </summary>
    Public Const CodeTableSeverity As String = "SEVERE"
    Public Const CodeTableReaction As String = "REACTION"
    Public Const CodeTableIngredientBase As String = "INGREDIENTBASE"
    Public Const CodeTableSpecific As String = "SPECIFIC"
    Public Const CodeTableRisk As String = "RISK"
    Public Const CodeTableAlert As String = "ALERT"
    Public Const CodeTableFamily As String = "FAMILY"
    Public Const CodeTableRelationShip As String = "RELATIONSHIP"
    Public Const CodeTableTreatment As String = "TREATMENT"
    Public Const CodeTableInvoiceType As String = "INVOICETYPE"
    Public Const CodeTableSiteStatus As String = "SITESTATUS"
    Public Const CodeTableAppointmentPriority As String = "APPTPRIORITY"
    Public Const CodeTableAppointmentStatus As String = "APPTSTATUS"
    Public Const CodeTableAppointmentType As String = "APPTTYPE"
    Public Const CodeTableAppointmentRe As String = "APPTRE"
    Public Const CodeTableAppointmentLocation As String = "APPTLOCATION"
    Public Const CodeTableEncounterType As String = "ENCNTTYPE"
    Public Const CodeTableEncounterRe As String = "ENCNTRE"
    Public Const CodeTablePaymentType As String = "PAYTYPE"
    Public Const CodeTableTaskPriority As String = "TASKPRIORITY"
    Public Const CodeTableTaskStatus As String = "TASKSTATUS"
    Public Const CodeTableEncounterStatus As String = "ENCNTSTATUS"
    Public Const CodeTableRequisitionStatus As String = "REQSTATUS"
    Public Const CodeTableRecall As String = "RECALL"
    Public Const CodeTableRecallResponse As String = "RECALLRESPONSE"
    Public Const CodeTableForm As String = "FORM"
    Public Const CodeTableRoute As String = "ROUTE"
    Public Const CodeTableDoseType As String = "DOSETYPE"
    Public Const CodeTableReview As String = "REVIEW"
    Public Const CodeTableAttachmentType As String = "ATTACHTYPE"
    Public Const CodeTableAttachmentStatus As String = "ATTACHSTATUS"
    Public Const CodeTableAttachmentPriority As String = "ATTACHPRIORITY"
    Public Const CodeTableReferralStatus As String = "REFERRALSTATUS"
    Public Const CodeTableBillList As String = "BILLLIST"
    Public Const CodeTablePatientList As String = "PATIENTLIST"
    Public Const CodeTableFileType As String = "FILETYPE"
    Public Const CodeTableSuperCode As String = "SUPERCODE"
    Public Const CodeTableColor As String = "COLOR"
    Public Const CodeTableQuery As String = "QUERY"
    Public Const CodeTableIDStatus As String = "ONMOHHCV"

    ' Name Type
    Public Const NameTypeLegal = "Legal"

    ' Patient ID Type
    Public Const PatientIDTypeHealthNo As String = "HealthNo"
    Public Const PatientIDTypeChartNo As String = "ChartNo"
    ''' <summary>
    ''' Same text as RoleIDTypeLocalGuid, so a LocalGuid identifier type reads the same for patients
    ''' and for roles.
    ''' </summary>
    Public Const PatientIDTypeLocalGuid As String = "LocalGuid"

    ' Role ID Type
    Public Const RoleIDTypeProviderNo As String = "ProviderNo"
    Public Const RoleIDTypeLocalGuid As String = "LocalGuid"

    ' Address Type
    Public Const AddressTypePrimary As String = "Primary"

    ' Phone No Type
    Public Const PhoneNoTypePrimary As String = "Primary"
    Public Const PhoneNoTypeOther As String = "Other"

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Indentifier Names
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const NameSpacePatientAssignorPhn As String = "PHN"
    ''' <summary>
    ''' Identifier namespace names are upper-case words, a different case convention from the
    ''' mixed-case identifier types above.
    ''' </summary>
    Public Const NameSpaceRoleAssignorProviderNo As String = "PROVIDERNO"
    Public Const NameSpaceSiteNoAssignor As String = "SITENO"
    Public Const NameSpaceGuid As String = "GUID"

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Patient ID Status
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const PatientStatusIncomplete As String = "Incomplete"

    '-----------------------------------------------------------------------------------------------------------------------------
    ' ID Status
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const IDStatusOpen As String = "Open"
    Public Const IDStatusPending As String = "Pending"
    ''' <summary>
    ''' These two status codes are numeric text, not numbers, so they compare as strings; "50" is
    ''' not equal to "050".
    ''' </summary>
    Public Const IDStatus50 As String = "50"
    Public Const IDStatus51 As String = "51"
    Public Const IDStatusNonMohltc As String = "Non-MOHLTC"

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Site Status
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const SiteStatusIncomplete As String = "Incomplete"
    ''' <summary>
    ''' SiteStatusIncomplete has the same text as PatientStatusIncomplete, and SiteStatusArchive the
    ''' same as FmsStatusArchive and AttachmentStatusArchive.
    ''' </summary>
    Public Const SiteStatusHold As String = "Hold"
    Public Const SiteStatusOpen As String = "Open"
    Public Const SiteStatusConvertPending As String = "ConvertPending"
    Public Const SiteStatusArchive As String = "Archive"

    '-----------------------------------------------------------------------------------------------------------------------------
    ' FMS Status
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const FmsStatusCorrect As String = "Correct"
    Public Const FmsStatusArchive As String = "Archive"

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Appointment Status
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const AppointmentStatusCancelled As String = "Cancelled"
    ''' <summary>
    ''' AppointmentStatusCompleted, ReferralStatusCompleted and the Cancelled and No Show pairs hold
    ''' equal text. TaskStatusComplete has no final d, so it does not equal the Completed values.
    ''' </summary>
    Public Const AppointmentStatusCompleted As String = "Completed"
    Public Const AppointmentStatusClosed As String = "Closed"
    ''' <summary>
    ''' The exact text includes a slash and two periods, and a comparison must match it character
    ''' for character.
    ''' </summary>
    Public Const AppointmentStatusClosedNoShow As String = "Closed/N.S."
    Public Const AppointmentStatusNoShow As String = "No Show"

    ' Appointment Priority
    Public Const AppointmentPriorityHigh As String = "High"

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Recall Status
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const RecallStatusRefused As String = "R"

    ' Task Status
    Public Const TaskStatusComplete As String = "Complete"
    ' Referral Status
    Public Const ReferralStatusCompleted As String = "Completed"
    Public Const ReferralStatusCancelled As String = "Cancelled"
    Public Const ReferralStatusNoShow As String = "No Show"
    '-----------------------------------------------------------------------------------------------------------------------------
    ' Biller Status
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const DefaultInvoiceType As String = "HCP"
    ''' <summary>
    ''' TypeAll has the same text as PriorityAll, so an "All" value does not show whether it came
    ''' from a type or a priority.
    ''' </summary>
    Public Const TypeAll As String = "All"
    Public Const TypePrivate As String = "Private"
    Public Const StatusBillList As String = "List"
    ''' <summary>
    ''' StatusBillList and StatusPatientList both hold "List", so the status alone does not tell the
    ''' two lists apart.
    ''' </summary>
    Public Const StatusPatientList As String = "List"

    ' Standard Codes
    Public Const PriorityLow As String = "Low"
    Public Const PriorityNormal As String = "Normal"
    ''' <summary>
    ''' PriorityHigh has the same text as AppointmentPriorityHigh.
    ''' </summary>
    Public Const PriorityHigh As String = "High"
    Public Const PriorityAbnormal As String = "Abnormal"
    Public Const PriorityAll As String = "All"
    Public Const LabReviewRead As String = "Read"
    ''' <summary>
    ''' Holds "Unread" with a lower-case r despite the name. Under VB's default binary comparison,
    ''' "UnRead" would not match it. It also equals AttachmentStatusUnread, and LabReviewRead equals
    ''' AttachmentStatusRead.
    ''' </summary>
    Public Const LabReviewUnRead As String = "Unread"

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Attachment Status
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const AttachmentStatusUnread As String = "Unread"
    Public Const AttachmentStatusRead As String = "Read"
    Public Const AttachmentStatusArchive As String = "Archive"

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Allergy Type
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const AllergyTypeBrand As String = "Brand"
    ''' <summary>
    ''' Same text as NameGeneric, and AllergyTypeUDF has the same text as ProblemClassUDF.
    ''' </summary>
    Public Const AllergyTypeGeneric As String = "Generic"
    Public Const AllergyTypeIngredient As String = "Ingredient"
    Public Const AllergyTypeBase As String = "Base"
    Public Const AllergyTypeGroup As String = "Group"
    Public Const AllergyTypeUDF As String = "UDF"

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Dose Type
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Const DefaultDoseType As String = "02"
    ''' <summary>
    ''' A two-character string, so its leading zero is kept; parsing it as a number would give 2.
    ''' </summary>
    Public Const DefaultDoseTypeDescription As String = "MAINTENANCE"

    '-----------------------------------------------------------------------------------------------------------------------------
    ' FileType
    '-----------------------------------------------------------------------------------------------------------------------------\
    Public Const FileTypeMro As String = "MRO"

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Problem Class
    '-----------------------------------------------------------------------------------------------------------------------------\
    Public Const ProblemClassMriProcedure As String = "MOHFEE"
    ''' <summary>
    ''' The class values differ in form: one uses a hyphen and the others do not, so they must be
    ''' matched exactly as written.
    ''' </summary>
    Public Const ProblemClassMriDiagnosis As String = "ICD-9"
    Public Const ProblemClassMriBillDiagnosis As String = "MOHICD"
    Public Const ProblemClassUDF As String = "UDF"

    '-----------------------------------------------------------------------------------------------------------------------------
    ' Images
    '-----------------------------------------------------------------------------------------------------------------------------\
    Public Const TypeOmdCds As Integer = -1


#End Region

#Region " Variable "

    ''' <summary>
    ''' Formatted with VersionFormat, this prints "3.04". The D suffix makes the literal a Decimal,
    ''' which holds 3.04 exactly, where a Double would not.
    ''' </summary>
    Public Const VersionClient As Decimal = 3.04D
    ''' <summary>
    ''' With VersionMessageFormat this prints "1005.001". Its three decimals fit that format
    ''' exactly, so no rounding occurs.
    ''' </summary>
    Public Const VersionClientToSite As Decimal = 1005.001D
    ''' <summary>
    ''' This is the OLE Automation base date, so DateTime.FromOADate(0) returns it and calling
    ''' ToOADate on it returns 0.
    ''' </summary>
    Public Const EmptyDate As Date = #12/30/1899#
    ''' <summary>
    ''' The D suffix types the literal as Decimal, so comparing it with other Decimal values needs
    ''' no conversion.
    ''' </summary>
    Public Const EmptyDecimal As Decimal = 0D
#End Region

End Module
