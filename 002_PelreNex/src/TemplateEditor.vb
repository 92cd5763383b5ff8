' Implements a rich-text note editor that turns templates into fill-in forms. Fields are
' recognised partly by text markers (": ", ":" plus line feed, "*", "[", "|", "]", " Y ", " N ")
' and partly by font: underlined runs are lookup labels, and Lucida Console or Courier New
' characters mark checkbox, numeric and fixed-width data-entry text. Key, click and context-menu
' handlers route into a small set of helpers: MoveField jumps between markers, DoBoolean toggles
' checkboxes, DoEnter and DoDelete resolve bracketed choices, DoLookUp and LookupDispatch fill a
' label from lookup dialogs, and LookUpTemplate inserts a chosen template after ReplaceKeyWord
' fills its @ keywords. The helpers insert and remove text through the clipboard (PasteData and
' DoCut), clearing it afterwards, and the helpers that probe fonts move the caret and then restore
' it. The two line classifications are cached per line start, so code that changes the line layout
' resets those caches to -1.
#Region "Imports"

Imports HeroClass
Imports HeroClass._Interface
Imports HeroControl.Report
Imports System.ComponentModel

#End Region

<ComClass()> _
Partial Public Class TemplateEditor

#Region "Declarations"

    ''' <summary>
    ''' Raised by LookUpTemplate after the user confirms a template and it has been read, before its
    ''' notes are pasted; the arguments are the code and description of the last template row read,
    ''' and stay Nothing when the read returns no rows.
    ''' </summary>
    Public Event LookedUpTemplate(ByVal strName As String, ByVal strDescription As String)

    ''' <summary>
    ''' Set by the host; PopupMenu enables the Insert submenu only while this is True.
    ''' </summary>
    Private mblnOnEncounter As Boolean
    ''' <summary>
    ''' When True the control edits the template itself: field, checkbox, bracket and overtype
    ''' handling is skipped, keywords are pasted unreplaced, the LookUp submenu is disabled, and
    ''' IsBlockedLine and IsDataEntryLine return their last cached results without rescanning.
    ''' </summary>
    Private mblnOnTemplate As Boolean
    ''' <summary>
    ''' Set when Data receives plain text or a template is pasted; the next Data read reloads the
    ''' control's RTF through itself once and then clears the flag.
    ''' </summary>
    Private mblnInData As Boolean
    ''' <summary>
    ''' Whether Ctrl was held at the last KeyDown; KeyUp clears it, and the Click handler uses it to
    ''' turn a Ctrl+click into a jump back to the field start.
    ''' </summary>
    Private mblnCtrl As Boolean
    ''' <summary>
    ''' Last results of IsBlockedLine and IsDataEntryLine, returned unchanged while the caret stays
    ''' on the line whose first character index is stored in the matching field below.
    ''' </summary>
    Private mblnPriorIsBlockedLine As Boolean
    Private mblnPriorIsDataEntryLine As Boolean
    ''' <summary>
    ''' First character index of the line each cached result belongs to; -1 matches no line, so
    ''' setting it forces the next call to rescan.
    ''' </summary>
    Private mintPriorIsBlockedLineCharIndex As Integer
    Private mintPriorIsDataEntryLineCharIndex As Integer
    ''' <summary>
    ''' Plain text last given to Data; while it is set and the control is not empty, Data returns it
    ''' instead of RTF. Typing a printable character or changing font or colours clears it, so edits
    ''' are then reported as RTF.
    ''' </summary>
    Private mstrInData As String
    ''' <summary>
    ''' The RTF last given to Data and the RTF the control gave back for it: while the control still gives that, Data
    ''' returns the RTF as given (Mono's RichTextBox adds a paragraph to what it reads back).
    ''' </summary>
    Private mstrInRtf, mstrOutRtf As String


    ''' <summary>
    ''' A placeholder character: MoveField stops just before it, typing over it deletes it first
    ''' (KeyPress), and its presence marks pasted notes as a template.
    ''' </summary>
    Private Const ReplaceChar As String = "*" 'fills up end of field
    ''' <summary>
    ''' Brackets delimit a choice between alternatives separated by AcceptCharSeparator, such as
    ''' [yes|no]; MoveField selects one alternative, DoEnter keeps the selected one and removes the
    ''' rest, and DoDelete removes the bracketed text entirely.
    ''' </summary>
    Private Const AcceptCharBeg As String = "["
    Private Const AcceptCharEnd As String = "]"
    Private Const AcceptCharSeparator As String = "|"

    ''' <summary>
    ''' Keywords that ReplaceKeyWord substitutes into template notes; the first four need no
    ''' patient, and the rest are filled from the current patient's record.
    ''' </summary>
    Private Const TheDate As String = "@DATE"
    Private Const TheTime As String = "@TIME"
    Private Const TheUser As String = "@USER"
    Private Const TheDomain As String = "@DOMAIN"
    Private Const TheLastName As String = "@LASTNAME"
    Private Const TheFirstName As String = "@FIRSTNAME"
    Private Const TheMiddleName As String = "@MIDDLENAME"
    Private Const TheTitle As String = "@TITLE"
    Private Const TheSex As String = "@SEX"
    Private Const TheBirthdate As String = "@BIRTHDATE"
    Private Const TheAge As String = "@AGE"
    Private Const TheHeShe As String = "@HESHE"
    Private Const TheHeSheUcase As String = "@HESHEUCASE"
    Private Const TheHimHer As String = "@HIMHER"

    ''' <summary>
    ''' Template markup: ReplaceKeyWord turns each checkbox token into SymbolReplaceBoolean and each
    ''' remaining underscore into a space; the enter sequence is only tested for by IsTemplate.
    ''' </summary>
    Private Const TheBoolean As String = " _\" 'check box
    Private Const TheInput As String = "_" 'wildcard
    Private Const TheEnterSeq1 As String = ":\" 'enter sequence

    ''' <summary>
    ''' A checkbox starts out unchecked; DoBoolean flips between SymbolTrue and SymbolFalse, and
    ''' MoveField stops on the letter inside the space-padded embedded forms.
    ''' </summary>
    Private Const SymbolReplaceBoolean As String = " N\"
    Private Const SymbolTrue As String = "Y"
    Private Const SymbolFalse As String = "N"
    Private Const SymbolTrueEmbedded As String = " Y "
    Private Const SymbolFalseEmbedded As String = " N "

    ''' <summary>
    ''' Shown by the Insert actions when the parent has no patient loaded.
    ''' </summary>
    Private Const WarnSelectPatient As String = "Please specify a patient."

#End Region

#Region "Enums"

    ''' <summary>
    ''' Positions in ContextMenu.MenuItems as the constructor adds them, counting separators (LookUp
    ''' 0, separator 1, Insert 2, ... Bold 18); adding or removing a menu entry in the constructor
    ''' shifts these, so the values here must change with it.
    ''' </summary>
    Private Enum MenuIndex
        LookUp = 0
        Insert = 2
        Undo = 7
        Cut = 9
        Copy = 10
        Paste = 11
        Bold = 18
        Italic = 19
        Underline = 20
    End Enum

#End Region

#Region "Methods"

#Region "Constructors"

    ''' <summary>
    ''' Sets up a wrapping, tab-accepting editor and builds the context menu in code before
    ''' InitializeComponent runs; every menu handler is wired with AddressOf rather than Handles.
    ''' </summary>
    Sub New()

        ' The following code is to ensure<CR><LF> is recognized
        AcceptsTab = True
        WordWrap = True
        ScrollBars = RichTextBoxScrollBars.Both
        ' -1 never equals a line start, so the first IsBlockedLine and IsDataEntryLine calls
        ' always scan.
        mintPriorIsBlockedLineCharIndex = -1
        mintPriorIsDataEntryLineCharIndex = -1

        ' create MenuItem array
        ContextMenu = New ContextMenu
        Dim mnu As MenuItem

        ' create first popup
        mnu = New MenuItem("LookUp")
        ' Template opens LookUpTemplate; each other entry calls LookupDispatch with a name, and
        ' the name passed by Date selects the date-picker branch there.
        mnu.MenuItems.Add(New MenuItem("Template", AddressOf mnuTemplate))
        mnu.MenuItems.Add("-")
        mnu.MenuItems.Add(New MenuItem("Date", AddressOf mnuDate))
        mnu.MenuItems.Add("-")
        mnu.MenuItems.Add(New MenuItem("Alert", AddressOf mnuAlert))
        mnu.MenuItems.Add(New MenuItem("Allergy", AddressOf mnuAllergy))
        mnu.MenuItems.Add(New MenuItem("Contact", AddressOf mnuContact))
        mnu.MenuItems.Add(New MenuItem("Diagnosis", AddressOf mnuDiagnosis))
        mnu.MenuItems.Add(New MenuItem("Drug", AddressOf mnuDrug))
        mnu.MenuItems.Add(New MenuItem("Facility", AddressOf mnuFacility))
        mnu.MenuItems.Add(New MenuItem("Immunization", AddressOf mnuImmunization))
        mnu.MenuItems.Add(New MenuItem("Location", AddressOf mnuLocation))
        mnu.MenuItems.Add(New MenuItem("Problem", AddressOf mnuProblem))
        mnu.MenuItems.Add(New MenuItem("Procedure", AddressOf mnuProcedure))
        mnu.MenuItems.Add(New MenuItem("Re", AddressOf mnuRe))
        mnu.MenuItems.Add(New MenuItem("Reaction", AddressOf mnuReaction))
        mnu.MenuItems.Add(New MenuItem("Recall", AddressOf mnuRecall))
        mnu.MenuItems.Add(New MenuItem("Relation", AddressOf mnuRelation))
        mnu.MenuItems.Add(New MenuItem("Risk", AddressOf mnuRisk))
        mnu.MenuItems.Add(New MenuItem("SIG", AddressOf mnuSIG))
        mnu.MenuItems.Add(New MenuItem("Test", AddressOf mnuTest))
        mnu.MenuItems.Add(New MenuItem("Treatment", AddressOf mnuTreatment))
        mnu.MenuItems.Add(New MenuItem("Type (Appt.)", AddressOf mnuTypeAppointment))
        mnu.MenuItems.Add(New MenuItem("Type (Attach.)", AddressOf mnuTypeAttachment))
        ContextMenu.MenuItems.Add(mnu)
        ContextMenu.MenuItems.Add("-")

        ' create second popup
        mnu = New MenuItem("Insert")
        ' Insert entries are enabled only on an encounter (PopupMenu); Rx and Task read the
        ' parent's patient data, and All runs both.
        mnu.MenuItems.Add(New MenuItem("Rx", AddressOf mnuInsertRx))
        mnu.MenuItems.Add(New MenuItem("Requisition", AddressOf mnuInsertRequisition))
        mnu.MenuItems.Add(New MenuItem("Task", AddressOf mnuInsertTask))
        mnu.MenuItems.Add(New MenuItem("Referral", AddressOf mnuInsertReferral))
        mnu.MenuItems.Add(New MenuItem("Recall", AddressOf mnuInsertRecall))
        mnu.MenuItems.Add("-")
        mnu.MenuItems.Add(New MenuItem("All", AddressOf mnuInsertAll))
        ContextMenu.MenuItems.Add(mnu)
        ContextMenu.MenuItems.Add("-")

        ' other menu items
        ContextMenu.MenuItems.Add(New MenuItem("Enter Action", AddressOf mnuEnter))
        ContextMenu.MenuItems.Add(New MenuItem("Delete Action", AddressOf mnuDelete))
        ContextMenu.MenuItems.Add("-")
        ' Undo, Cut, Copy and Paste call the base control directly, unlike the helpers, so
        ' whatever they put on the clipboard is not cleared afterwards.
        ContextMenu.MenuItems.Add(New MenuItem("Undo", AddressOf mnuUndo, Shortcut.CtrlZ))
        ContextMenu.MenuItems.Add("-")
        ContextMenu.MenuItems.Add(New MenuItem("Cut", AddressOf mnuCut, Shortcut.CtrlX))
        ContextMenu.MenuItems.Add(New MenuItem("Copy", AddressOf mnuCopy, Shortcut.CtrlC))
        ContextMenu.MenuItems.Add(New MenuItem("Paste", AddressOf mnuPaste, Shortcut.CtrlV))
        ContextMenu.MenuItems.Add("-")
        ContextMenu.MenuItems.Add(New MenuItem("Select All", AddressOf mnuSelectAll))
        ContextMenu.MenuItems.Add("-")
        ContextMenu.MenuItems.Add(New MenuItem("Font...", AddressOf mnuFont))
        ContextMenu.MenuItems.Add(New MenuItem("Foreground...", AddressOf mnuTextForeColor))
        ContextMenu.MenuItems.Add(New MenuItem("Background...", AddressOf mnuTextBackColor))
        ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuBold, Shortcut.CtrlB))
        ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuItalic, Shortcut.CtrlI))
        ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuUnderline, Shortcut.CtrlU))
        ContextMenu.MenuItems(MenuIndex.Bold).Visible = False
        ContextMenu.MenuItems(MenuIndex.Italic).Visible = False
        ContextMenu.MenuItems(MenuIndex.Underline).Visible = False
        ' Visibility and enabled state are recomputed from the caret's line each time the menu
        ' opens.
        AddHandler ContextMenu.Popup, AddressOf PopupMenu

        InitializeComponent()

    End Sub

#End Region

#Region "Form Code"

    ''' <summary>
    ''' Inserts strData at objRichTextBoxSrc's selection by way of the clipboard: a hidden scratch
    ''' box is loaded with the text, copied whole and pasted, and the clipboard is then cleared, so
    ''' anything the user had copied is lost. Returns the scratch box's plain-text length, e.g. 3
    ''' for "abc" or for RTF that renders as "abc"; LookUpTemplate uses this length to put the caret
    ''' after the insert.
    ''' </summary>
    Public Shared Function PasteData(ByVal objRichTextBoxSrc As RichTextBox, ByVal strData As String, Optional ByVal blnBold As Boolean = False, Optional ByVal objFont As Font = Nothing) As Integer
        Dim objRichTextBoxDes As New RichTextBox

        objRichTextBoxDes.Visible = False
        If Not objFont Is Nothing Then
            objRichTextBoxDes.Font = objFont
        End If
        ' Bold is applied on top of objFont when both are given, and otherwise on the scratch
        ' box's default font.
        If blnBold Then
            objRichTextBoxDes.Font = New Font(objRichTextBoxDes.Font, Drawing.FontStyle.Bold)
        End If

        ' A binary InStr result of 1 means the string starts with the RTF header, matched exactly
        ' and case-sensitively; RTF carries its own formatting, so objFont and blnBold only shape
        ' plain text.
        If InStr(strData, "{\rtf", CompareMethod.Binary) = 1 Then
            objRichTextBoxDes.Rtf = strData
        Else
            objRichTextBoxDes.Text = strData
        End If
        objRichTextBoxDes.SelectAll()
        objRichTextBoxDes.Copy()

        If HeroApplication.ArgumentCrossLink Then
            ' In cross-link mode the paste is a Ctrl+V keystroke, sent and waited for, which lands
            ' in whichever control has focus rather than necessarily in objRichTextBoxSrc.
            My.Computer.Keyboard.SendKeys("^V", True)
        Else
            objRichTextBoxSrc.Paste()
        End If

        ' Clearing can throw if another process holds the clipboard; the error is ignored and the
        ' copied text then stays on it.
        Try
            My.Computer.Clipboard.Clear()
        Catch
        End Try

        ' The length is read before the scratch box is disposed.
        PasteData = Len(objRichTextBoxDes.Text)
        objRichTextBoxDes.Dispose()
    End Function

    ''' <summary>
    ''' Loads or returns the whole content. Set: text starting with "{\rtf" goes into Rtf and is
    ''' kept together with the control's own RTF for it; other text goes into Text and is kept in
    ''' mstrInData; empty or Nothing clears the control. Get: returns mstrInData while it is set and
    ''' the control is not empty, otherwise the current RTF, or an empty string when the control is
    ''' empty.
    ''' </summary>
    Public Property [Data]() As String
        Get

            Dim strData As String = ""

            ' And evaluates both sides, and an empty Text fails both branches, so an empty control
            ' always reads back as an empty string.
            If Len(mstrInData) <> 0 And Len(Text) <> 0 Then
                strData = mstrInData
            ElseIf Len(Text) <> 0 Then
                strData = Rtf
                ' If the control still produces exactly the RTF the setter recorded, the caller
                ' gets back the string it gave rather than the control's rewrite of it.
                If strData = mstrOutRtf Then strData = mstrInRtf
                ' After plain-text loads and template pastes, the RTF is cleared, reassigned once
                ' and reread, so the value returned is what the control produces from its own
                ' output; clearing the flag limits this to a single pass.
                If mblnInData Then
                    mblnInData = False
                    Rtf = ""
                    Rtf = strData
                    strData = Rtf
                End If
            End If

            Return strData

        End Get
        Set(ByVal Value As String)

            ' All cached inputs are reset first, so a new value never reads back as the previous
            ' one.
            mblnInData = False
            mstrInData = Nothing
            mstrOutRtf = Nothing

            If Len(Value) <> 0 Then
                If InStr(Value, "{\rtf", CompareMethod.Binary) = 1 Then
                    Rtf = Value
                    mstrInRtf = Value
                    ' Read back at once so the getter can tell whether the content has changed
                    ' since.
                    mstrOutRtf = Rtf
                Else
                    mblnInData = True
                    mstrInData = Value
                    Text = Value
                End If
            Else
                Text = ""
            End If

            ' Leaves nothing selected after the load.
            SelectionLength = 0

        End Set
    End Property

    ''' <summary>
    ''' Greys the background while read-only; the handlers check ReadOnly, so template actions stop
    ''' too, though Tab still moves focus.
    ''' </summary>
    Public WriteOnly Property IsReadOnly() As Boolean
        Set(ByVal Value As Boolean)
            Me.ReadOnly = Value
            BackColor = IIf(Value, SystemColors.ButtonFace, SystemColors.Window)
        End Set
    End Property

    Public WriteOnly Property OnEncounter() As Boolean
        Set(ByVal Value As Boolean)
            mblnOnEncounter = Value
        End Set
    End Property

    ''' <summary>
    ''' Switches the template-editing mode described at mblnOnTemplate.
    ''' </summary>
    Public WriteOnly Property OnTemplate() As Boolean
        Set(ByVal Value As Boolean)
            mblnOnTemplate = Value
        End Set
    End Property

    ''' <summary>
    ''' Reports whether the caret's line is entirely in Lucida Console or Courier New. Starting at
    ''' the caret it probes SelectionFont one position at a time going forwards; on reaching a line
    ''' feed it restarts from the caret and walks backwards to the previous line feed. The walk
    ''' stops at the first probe in another font, which leaves False, or at a text boundary, so True
    ''' means every probe on the line was monospaced. The selection is collapsed for the probes and
    ''' restored afterwards.
    ''' </summary>
    Private Function IsBlockedLine() As Boolean

        ' only perform the function if not on template and index changed
        If Not mblnOnTemplate Then
            ' The scan only runs when the line start differs from the cached one, so repeated
            ' calls on one line are cheap but miss font changes on that line; callers that alter
            ' lines reset the cache to -1.
            If Me.GetFirstCharIndexOfCurrentLine <> mintPriorIsBlockedLineCharIndex Then
                mintPriorIsBlockedLineCharIndex = Me.GetFirstCharIndexOfCurrentLine

                Dim intStep As Integer
                Dim intSave As Integer
                Dim intLength As Integer
                Dim blnMore As Boolean

                ' save values
                intSave = Me.SelectionStart
                intLength = Me.SelectionLength
                Me.SelectionLength = 0

                ' move forward or reverse if still blocked
                intStep = 1
                Do
                    blnMore = False
                    ' The font is read at the current probe position before moving, so when the
                    ' walk stops on a line feed the result comes from the last position before it.
                    With Me.SelectionFont
                        ' save the value
                        mblnPriorIsBlockedLine = (.FontFamily.Name = "Lucida Console" Or .FontFamily.Name = "Courier New")
                    End With
                    ' advance one position ahead
                    ' continue if still in range and last position was blocked line
                    If Me.SelectionStart + intStep >= 0 And Me.SelectionStart + intStep < Me.Text.Length Then
                        ' The range check keeps SelectionStart between 0 and the last index; at
                        ' either end the loop finishes with the last font read.
                        blnMore = True
                        Me.SelectionStart += intStep
                        ' check if crossing a carriage return
                        If Mid(Me.Text, Me.SelectionStart + 1, 1) = vbLf Then
                            ' The first line feed ahead ends the forward walk, and the caret is
                            ' reset so the backward walk also starts from the caret's own
                            ' position; a line feed met on the backward walk ends the scan.
                            If intStep = 1 Then
                                ' we are at home field
                                ' try next line
                                intStep = -1
                                Me.SelectionStart = intSave
                            Else
                                ' ok last step crosses CrLf
                                ' get the last value and exit
                                blnMore = False
                            End If
                        End If
                    End If
                Loop While blnMore And mblnPriorIsBlockedLine
                ' reset values
                Me.SelectionStart = intSave
                Me.SelectionLength = intLength
            End If
        End If

        Return mblnPriorIsBlockedLine

    End Function

    ''' <summary>
    ''' Reports whether the caret's line contains any Lucida Console or Courier New text. It uses
    ''' the same forward-then-backward walk as IsBlockedLine, but it continues only while probes are
    ''' not monospaced, so the first monospaced probe ends it with True. Callers combine the two:
    ''' "Not IsBlockedLine() And IsDataEntryLine()" is a line mixing fixed-font fields with ordinary
    ''' text, where typing, Delete, Return and the menu are restricted, while Paste is blocked
    ''' whenever IsDataEntryLine alone is True.
    ''' </summary>
    Private Function IsDataEntryLine() As Boolean

        ' only perform the function if not on template and index changed
        If Not mblnOnTemplate Then
            If Me.GetFirstCharIndexOfCurrentLine <> mintPriorIsDataEntryLineCharIndex Then
                mintPriorIsDataEntryLineCharIndex = Me.GetFirstCharIndexOfCurrentLine

                Dim intStep As Integer
                Dim intSave As Integer
                Dim intLength As Integer
                Dim blnMore As Boolean

                ' save values
                intSave = Me.SelectionStart
                intLength = Me.SelectionLength
                Me.SelectionLength = 0

                ' move forward or reverse if still data entry line
                intStep = 1
                Do
                    blnMore = False
                    With Me.SelectionFont
                        ' save the value
                        mblnPriorIsDataEntryLine = (.FontFamily.Name = "Lucida Console" Or .FontFamily.Name = "Courier New")
                    End With
                    ' advance one position ahead
                    ' continue if still in range and last position was blocked line
                    If Me.SelectionStart + intStep >= 0 And Me.SelectionStart + intStep < Me.Text.Length Then
                        blnMore = True
                        Me.SelectionStart += intStep
                        ' check if crossing a carriage return
                        If Me.SelectionStart > 0 AndAlso (Mid(Me.Text, Me.SelectionStart, 1) = vbLf Or Mid(Me.Text, Me.SelectionStart + 1, 1) = vbLf) Then
                            If intStep = 1 Then
                                ' we are at home field
                                ' try next line
                                intStep = -1
                                Me.SelectionStart = intSave
                            Else
                                ' ok last step crosses CrLf
                                ' get the last value and exit
                                blnMore = False
                            End If
                        End If
                    End If
                Loop While blnMore And Not mblnPriorIsDataEntryLine
                ' reset values
                Me.SelectionStart = intSave
                Me.SelectionLength = intLength
            End If
        End If

        Return mblnPriorIsDataEntryLine

    End Function

    ''' <summary>
    ''' True when the notes contain any field marker (": ", the enter sequence, "*" or "[");
    ''' LookUpTemplate then jumps to the first field instead of placing the caret after the paste.
    ''' </summary>
    Private ReadOnly Property IsTemplate(ByVal strNotes As String) As Boolean
        Get
            ' look for enter sequence, field, or input
            Return InStr(strNotes, ": ") > 0 Or InStr(strNotes, TheEnterSeq1) > 0 Or InStr(strNotes, ReplaceChar) > 0 Or InStr(strNotes, AcceptCharBeg) > 0
        End Get
    End Property

    ''' <summary>
    ''' Toggles a one-character checkbox next to the caret. Fonts are probed at the caret and at one
    ''' and two positions on; it counts as a checkbox only when the middle probe is Lucida Console
    ''' and neither neighbour is, so a longer Lucida Console run (a fixed-width field) is left
    ''' alone. The character at the caret is then replaced, "Y" becoming "N" and anything else "Y",
    ''' and is pasted in the box's font so it stays a checkbox. Returns True only when a toggle
    ''' happened; caret and selection are restored either way.
    ''' </summary>
    Private Function DoBoolean() As Boolean
        'note, there cannot be existing text in the field because of replacement logic

        If Me.SelectionStart > 0 And Not mblnOnTemplate Then

            Dim intSave As Integer
            Dim intLength As Integer
            Dim fntBox As Font
            Dim fntAfter As Font
            Dim fntPrior As Font

            ' The selection is collapsed so that each SelectionFont read reflects a single
            ' position.
            intSave = Me.SelectionStart
            intLength = SelectionLength
            SelectionLength = 0

            fntPrior = SelectionFont
            Me.SelectionStart += 1
            fntBox = SelectionFont
            Me.SelectionStart += 1
            fntAfter = SelectionFont

            Me.SelectionStart = intSave
            ' One character is selected so that SelectedText is the current mark and DoCut removes
            ' only that mark.
            SelectionLength = 1

            ' Example: in "Smoker N " with only the N in Lucida Console and the caret just before
            ' it, the three probes straddle the lone N, so it is cut and Y is pasted in its place.
            If fntPrior.FontFamily.Name <> "Lucida Console" And fntBox.FontFamily.Name = "Lucida Console" And fntAfter.FontFamily.Name <> "Lucida Console" Then
                ' boolean logic N-Y-N
                Dim catData As String = IIf(SelectedText = SymbolTrue, SymbolFalse, SymbolTrue)
                DoCut()
                PasteData(Me, catData, , fntBox)
                DoBoolean = True
            End If

            Me.SelectionStart = intSave
            SelectionLength = intLength

        End If

    End Function

    ''' <summary>
    ''' Removes the selection through the clipboard, either as a sent and awaited Ctrl+X keystroke
    ''' in cross-link mode or with Cut, then clears the clipboard, ignoring failures, so removed
    ''' field text is not left behind for pasting.
    ''' </summary>
    Private Sub DoCut()

        If HeroApplication.ArgumentCrossLink Then
            My.Computer.Keyboard.SendKeys("^X", True)
        Else
            Me.Cut()
        End If

        Try
            My.Computer.Clipboard.Clear()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Removes a whole bracketed choice when the selection is exactly its inside: the character
    ''' before the selection must be "[" and the one after it "]". Example: in "a[yes]b" with "yes"
    ''' selected (start 2, length 3), Mid finds "[" at position 2 and "]" at 6, so the selection
    ''' widens to start 1, length 5, and "[yes]" is cut, leaving "ab". Returns True only then, so
    ''' the Delete and Backspace handlers know whether to fall back to their own logic.
    ''' </summary>
    Private Function DoDelete() As Boolean
        'note, there cannot be existing text in the field because of replacement logic

        If SelectionLength <> 0 And Not mblnOnTemplate Then

            Dim intStart As Integer
            Dim intLength As Integer
            Dim blnIsEnter As Boolean
            Dim blnIsInputEnd As Boolean

            intStart = Me.SelectionStart
            intLength = SelectionLength

            ' Mid is 1-based, so position intStart is the character just before the 0-based
            ' selection start; the intStart <> 0 guard avoids asking Mid for position 0.
            blnIsEnter = intStart <> 0 AndAlso Mid(Text, intStart, 1) = AcceptCharBeg
            blnIsInputEnd = Mid(Text, intStart + intLength + 1, 1) = AcceptCharEnd

            If blnIsEnter And blnIsInputEnd Then
                ' Delete action.  Delete mark
                DoDelete = True
                Me.SelectionStart = intStart - 1
                SelectionLength = intLength + 2
                DoCut()

            End If

        End If

    End Function

    ''' <summary>
    ''' Accepts the selected alternative of a bracketed choice. The nearest "[" at or before the
    ''' selection start and the first "]" after the selection end are found; then everything from
    ''' "[" up to the selection, and everything after the selection up to and including "]", is cut.
    ''' Example: in "a[no|yes]b" with "yes" selected (start 5, length 3), intBegin is 2 and intEnd
    ''' 9; the first cut removes 4 characters from index 1 ("[no|"), leaving "ayes]b", and the
    ''' second removes 1 character at index 4 ("]"), leaving "ayesb". Returns True when both
    ''' brackets were found.
    ''' </summary>
    Private Function DoEnter() As Boolean
        ' this is the reverse process of inserting brackets
        If SelectionLength <> 0 And Not mblnOnTemplate Then

            Dim intBegin As Integer
            Dim intEnd As Integer
            Dim intStart As Integer
            Dim intLength As Integer

            intStart = Me.SelectionStart
            intLength = SelectionLength

            intBegin = InStrRev(Text, AcceptCharBeg, intStart + 1)
            intEnd = InStr(intStart + intLength + 1, Text, AcceptCharEnd)

            If intBegin > 0 And intEnd > 0 Then
                'Enter action.  Delete mark
                DoEnter = True
                Me.SelectionStart = intBegin - 1
                SelectionLength = intStart - intBegin + 1
                DoCut()

                ' The second cut's start allows for the text the first cut removed: the kept
                ' selection now begins at intBegin - 1, so its end is intBegin - 1 + intLength.
                Me.SelectionStart = (intBegin - 1) + intLength
                SelectionLength = intEnd - intStart - intLength
                DoCut()

            End If

        End If

    End Function

    ''' <summary>
    ''' Finds an underlined label at or before the caret and runs the lookup it names. Pass 1 walks
    ''' forwards while probes are underlined, recording the last one in intEnd; the first probe that
    ''' is not underlined switches to walking backwards, where underlined probes set intBegin (and
    ''' intEnd if none was found going forwards). The backward walk ends at a probe that is not
    ''' underlined after a label was found, at a text boundary, or after crossing two line feeds. An
    ''' empty range (intBegin = intEnd) restores the selection and returns False, letting
    ''' DoubleClick try a template instead.
    ''' </summary>
    Private Function DoLookUp() As Boolean
        'note, there cannot be existing text in the field because of replacement logic

        Dim intSave As Integer
        Dim intLength As Integer
        Dim intBegin As Integer
        Dim intEnd As Integer
        Dim intPass As Integer
        Dim intLfCount As Integer
        Dim blnMore As Boolean

        ' save values
        intSave = Me.SelectionStart
        intLength = Me.SelectionLength
        Me.SelectionLength = 0

        ' move forward or reverse to start of update field
        intPass = 1
        Do
            blnMore = False
            ' Style And Underline is nonzero when the probe is underlined, and the If treats any
            ' nonzero value as True.
            With Me.SelectionFont
                ' save first pass
                If .Style And FontStyle.Underline Then
                    ' include all underline positions
                    If intPass = 1 Then
                        intEnd = Me.SelectionStart
                    Else
                        ' When the caret was not on the label, the end is taken from the first
                        ' underlined probe met walking back, and each further one moves intBegin
                        ' back.
                        If intEnd = 0 Then intEnd = Me.SelectionStart
                        intBegin = Me.SelectionStart
                    End If
                Else
                    ' first position is not underline
                    If intPass = 1 Then
                        ' pass 1. fail. move backwards if not Delete action
                        intPass = -1
                    ElseIf intEnd <> 0 Then
                        ' exit loop on pass -1. if any underline found
                        Exit Do
                    End If
                End If
            End With

            ' advance one position ahead, or behind
            ' continue if still in range and not crossing two carriage returns
            If Me.SelectionStart + intPass >= 0 And Me.SelectionStart + intPass < Me.Text.Length Then
                blnMore = True
                Me.SelectionStart += intPass
                ' Line feeds are counted only when walking back, so a label is looked for on the
                ' caret's line and on the line before it.
                If intPass = -1 And Mid(Me.Text, Me.SelectionStart + 1, 1) = vbLf Then
                    ' check if crossing two carriage return
                    intLfCount += 1
                    If intLfCount = 2 Then blnMore = False
                End If
            End If
        Loop While blnMore

        ' try to lookup item
        If intBegin <> intEnd Then
            Dim strWho As String
            Dim strValue As String

            ' The label text has line feeds stripped, and the two characters after it decide where
            ' the value goes. Example: for "Drug: " with "Drug" underlined, strWho is "Drug" and
            ' strValue is ": ", so the caret moves past the colon and space before LookupDispatch
            ' pastes.
            strWho = Replace(Mid(Text, intBegin + 1, intEnd - intBegin), vbLf, "")
            strValue = Mid(Text, intEnd + 1, 2)
            If strValue = ": " Or strValue = ":" + vbLf Then
                Me.SelectionStart = intEnd + 2
            Else
                Me.SelectionStart = intEnd
            End If

            ' Reposition puts the caret back at the insert point afterwards; a label ending in ":"
            ' plus a line feed asks for the value to end with its own line feed.
            LookupDispatch(strWho, True, strValue = ":" + vbLf)

        Else
            ' reset values
            Me.SelectionStart = intSave
            SelectionLength = intLength
        End If

        Return intBegin <> intEnd

    End Function

    ''' <summary>
    ''' Fills in a value for a lookup name at the caret. A name containing "Date" opens the date
    ''' picker; otherwise the name picks a code table and dialog, and the confirmed choice is pasted
    ''' in Lucida Console 10, with a trailing line feed when blnDoLf is set. A cancelled dialog, or
    ''' one returning no data, pastes nothing. With blnReposition the caret and selection go back to
    ''' where they were on entry, which is the start of any pasted value; menu calls leave the caret
    ''' after it.
    ''' </summary>
    Private Sub LookupDispatch(ByVal strLookUp As String, Optional ByVal blnReposition As Boolean = False, Optional ByVal blnDoLf As Boolean = False)
        Dim strLf As String
        Dim intSave As Integer
        Dim intLength As Integer

        If blnDoLf Then strLf = vbLf
        ' strip current selection
        intSave = Me.SelectionStart
        intLength = MyBase.SelectionLength
        MyBase.SelectionLength = 0

        ' Any name containing "Date", such as a label "Visit Date", takes this branch.
        If InStr(strLookUp, "Date") > 0 Then
            ' return date
            Dim datDate As Date = Today
            Try
                ' An existing dd/MM/yyyy value right after the caret is parsed (characters 7-10 as
                ' the year, 4-5 as the month, 1-2 as the day) and cut, so the picker's value
                ' replaces it; anything unparsable throws into the empty Catch, which leaves the
                ' text in place and starts the picker at today.
                Dim strDate As String = Mid(MyBase.Text, intSave + 1, 10)
                datDate = New Date(Mid(strDate, 7, 4), Mid(strDate, 4, 2), Mid(strDate, 1, 2))
                MyBase.SelectionLength = 10
                DoCut()
            Catch
            End Try
            ' The picker is shown over the caret, 3 pixels higher, and focused; the chosen date is
            ' only pasted when the picker loses focus (dtpDate_Leave).
            dtpDate.Value = datDate
            dtpDate.Left = MyBase.GetPositionFromCharIndex(intSave).X
            dtpDate.Top = MyBase.GetPositionFromCharIndex(intSave).Y - 3
            dtpDate.Visible = True
            dtpDate.Focus()
        Else

            ' prepare variables
            Dim blnWild As Boolean = True
            Dim blnIsDiagnosis As Boolean
            Dim blnIsDrug As Boolean
            Dim strCodeTable As String

            ' determine if lookup is Strong String
            Select Case strLookUp
                ' The names set three things: blnIsDrug routes to a dedicated finder instead of
                ' the code-table dialog, blnIsDiagnosis formats the result as "code - description"
                ' rather than "description (code)", and blnWild is passed to the code-table
                ' dialog. Some names are shortened to "Re" or "Type" as the lookup name, while the
                ' table chosen here tells them apart.
                Case "Allergy"
                    blnIsDrug = True
                    blnWild = False
                Case "Diagnosis"
                    blnIsDiagnosis = True
                    blnWild = False
                    strCodeTable = "ONMOHICD09"
                Case "Drug"
                    blnIsDrug = True
                    blnWild = False
                Case "Facility"
                    blnIsDiagnosis = True
                    strCodeTable = "ONMOHFACILITY"
                Case "Immunization"
                    strCodeTable = "IMMUNIZE"
                Case "Location"
                    strCodeTable = "APPTLOCATION"
                Case "Problem"
                    blnIsDrug = True
                    blnWild = False
                Case "Procedure"
                    blnIsDiagnosis = True
                    blnWild = False
                    strCodeTable = "ONMOHMRI"
                Case "Re (Appt.)"
                    strLookUp = "Re"
                    strCodeTable = "APPTRE"
                Case "Re (Encnt.)"
                    strLookUp = "Re"
                    strCodeTable = "ENCNTRE"
                Case "Relation"
                    strCodeTable = "RELATIONSHIP"
                Case "Type (Appt.)"
                    strLookUp = "Type"
                    strCodeTable = "APPTTYPE"
                Case "Type (Attach.)"
                    strLookUp = "Type"
                    strCodeTable = "ATTACHTYPE"
                Case "Type (Encnt.)"
                    strLookUp = "Type"
                    strCodeTable = "ENCNTTYPE"
                ' Any other name uses its upper-case form as the table name, e.g. "Alert" gives
                ' "ALERT" and the menu's plain "Re" gives "RE".
                Case Else
                    strCodeTable = UCase(strLookUp)
            End Select
            ' Every pasted lookup result uses this fixed font.
            Dim fntPrevious As New Font("Lucida Console", 10)

            ' look for item
            If Not blnIsDrug Then
                ' this is a STANDARD Code/Description Lookup
                Dim cluLookUpInfo As New HeroControl.LookUpInfo
                With cluLookUpInfo
                    .Name = strLookUp
                    .Wild = blnWild
                    .CodeTable = strCodeTable
                End With

                Dim catLookUpForm As New LookUpCode
                With CType(catLookUpForm, ILookUp)
                    .LookUpInfo = cluLookUpInfo
                End With

                ' Pasting requires both OK and a non-null result data set.
                If catLookUpForm.ShowDialog(Me) = DialogResult.OK AndAlso Not CType(catLookUpForm, IData).DataSet Is Nothing Then
                    ' Example: a diagnosis with code C and description D pastes "C - D", while a
                    ' lookup that is not a diagnosis pastes "D (C)".
                    PasteData(Me, IIf(blnIsDiagnosis, CType(catLookUpForm, ILookUp).Code & " - ", "") & CType(catLookUpForm, ILookUp).Description & IIf(blnIsDiagnosis, "", " (" & CType(catLookUpForm, ILookUp).Code & ")") & strLf, , fntPrevious)
                End If
                catLookUpForm.Dispose()
            Else
                Select Case strLookUp
                    Case "Allergy"
                        ' this is an ECL Allergy Lookup
                        Dim catFindAllergy As New FindAllergy
                        If catFindAllergy.ShowDialog(Me) = DialogResult.OK AndAlso Not CType(catFindAllergy, ILookUp).Description Is Nothing Then
                            PasteData(Me, CType(catFindAllergy, ILookUp).Description & " - " & CType(catFindAllergy, ILookUp).Type & strLf, , fntPrevious)
                        End If
                        catFindAllergy.Dispose()

                    Case "Drug"
                        ' this is an ECL Drug Lookup
                        Dim catFindDrug As New FindDrug
                        If catFindDrug.ShowDialog(Me) = DialogResult.OK Then
                            Dim catDataSet As DrugDataSet = CType(catFindDrug, IData).DataSet
                            If Not catDataSet Is Nothing Then
                                Dim strBrand = ""
                                Dim strForm = ""
                                Dim strIngredient = ""
                                Dim strStrength = ""
                                ' Each loop keeps only its last row, so with several generics,
                                ' forms or ingredients the last of each is used.
                                For Each catDrugGeneric As DrugDataSet.DrugGeneric In catDataSet.DrugGenerics
                                    strBrand = catDrugGeneric.BrandName
                                    strStrength = catDrugGeneric.Strength
                                Next
                                For Each catForm As DrugDataSet.Form In catDataSet.Forms
                                    strForm = catForm.Description
                                Next
                                For Each catDrugIngredientList As DrugDataSet.DrugIngredientList In catDataSet.DrugIngredientLists
                                    strIngredient = catDrugIngredientList.Description
                                Next
                                ' The brand name is preferred over the ingredient, and strength
                                ' and form are appended with " - " only when present, e.g. brand B
                                ' with no strength and form F gives "B - F".
                                PasteData(Me, IIf(Len(strBrand) <> 0, strBrand, strIngredient) & IIf(Len(strStrength) <> 0, " - " & strStrength, "") & IIf(Len(strForm) <> 0, " - " & strForm, "") & strLf, , fntPrevious)
                            End If
                        End If
                        catFindDrug.Dispose()

                    Case "Problem"
                        ' this is an ECL Problem Lookup
                        Dim catFindProblem As New FindProblem

                        If catFindProblem.ShowDialog(Me) = DialogResult.OK AndAlso Not CType(catFindProblem, ILookUp).Code Is Nothing Then
                            ' Problem results paste as "code description - type".
                            PasteData(Me, CType(catFindProblem, ILookUp).Code & " " & CType(catFindProblem, ILookUp).Description & " - " & CType(catFindProblem, ILookUp).Type & strLf, , fntPrevious)
                        End If
                        catFindProblem.Dispose()
                End Select
            End If
        End If

        If blnReposition Then
            Me.SelectionStart = intSave
            MyBase.SelectionLength = intLength
        End If

    End Sub

    ''' <summary>
    ''' Moves the caret to the next field (blnPrior False) or the previous one (True) and returns
    ''' whether it moved. Each marker kind is searched for separately and the nearest hit wins: the
    ''' position after ": " or ":" plus a line feed, the Y or N inside " Y " or " N ", a "*" itself,
    ''' and the position after "[" or "|". When the caret lands after "[" or "|", the alternative up
    ''' to the next "|" or "]" is selected. A non-zero intSelectionStart restricts the move to
    ''' targets at or after that position, or on its line. Any exception ends the search and returns
    ''' False.
    ''' </summary>
    Private Function MoveField(ByVal blnPrior As Boolean, Optional ByVal intSelectionStart As Integer = 0) As Boolean
        SelectionLength = 0
        MoveField = False
        Try
            Dim intPositionStart As Integer
            Dim intPositionEnter As Integer
            Dim intPositionEnterCrLf As Integer
            Dim intPositionTrueEmbedded As Integer
            Dim intPositionFalseEmbedded As Integer
            Dim intPositionField As Integer
            Dim intPositionInputBeg As Integer
            Dim intPositionInputString As Integer
            Dim intPositionMove As Integer
            Dim strCharacter As String
            Dim intIndex As Integer
            Dim intLen As Integer
            Dim intCount As Integer

            If Not blnPrior Then
                'search for next field from cursor position
                intPositionStart = Me.SelectionStart + 2 ' 2 mimics 6.2.3 logic
                intPositionEnter = InStr(intPositionStart, Text, ": ")
                ' Positions are 1-based InStr results moved past the marker, so intPositionMove -
                ' 1 later is the 0-based caret position just after it. Example: in "Name: x" a
                ' forward search finds ": " at 5, which gives 7, and the caret goes to index 6,
                ' just before "x".
                If intPositionEnter > 0 Then intPositionEnter += Len(": ")
                intPositionEnterCrLf = InStr(intPositionStart, Text, ":" + vbLf)
                If intPositionEnterCrLf > 0 Then intPositionEnterCrLf += Len(":" + vbLf)
                intPositionTrueEmbedded = InStr(intPositionStart, Text, SymbolTrueEmbedded)
                If intPositionTrueEmbedded > 0 Then intPositionTrueEmbedded += 1
                intPositionFalseEmbedded = InStr(intPositionStart, Text, SymbolFalseEmbedded)
                If intPositionFalseEmbedded > 0 Then intPositionFalseEmbedded += 1
                ' The star gets no offset, so the caret lands just before it, and typing then
                ' replaces it (KeyPress).
                intPositionField = InStr(intPositionStart, Text, ReplaceChar)
                intPositionInputBeg = InStr(intPositionStart, Text, AcceptCharBeg)
                If intPositionInputBeg > 0 Then intPositionInputBeg += 1
                intPositionInputString = InStr(intPositionStart, Text, AcceptCharSeparator)
                If intPositionInputString > 0 Then intPositionInputString += 1

                ' Len + 1 means nothing has been found; each marker kind then replaces the
                ' candidate only when it is nearer.
                intPositionMove = Len(Text) + 1
                If Not intPositionEnter = 0 Then intPositionMove = intPositionEnter

                'not crrlf
                If intPositionEnterCrLf > 0 And intPositionEnterCrLf < intPositionMove Then intPositionMove = intPositionEnterCrLf

                'boolean
                If intPositionTrueEmbedded > 0 And intPositionTrueEmbedded < intPositionMove Then intPositionMove = intPositionTrueEmbedded
                If intPositionFalseEmbedded > 0 And intPositionFalseEmbedded < intPositionMove Then intPositionMove = intPositionFalseEmbedded

                'field
                If intPositionField > 0 And intPositionField < intPositionMove Then intPositionMove = intPositionField

                'input beg
                If intPositionInputBeg > 0 And intPositionInputBeg < intPositionMove Then intPositionMove = intPositionInputBeg

                'input string, the following start for repetitive, and not movable 
                If intPositionInputString > 0 And intPositionInputString < intPositionMove Then intPositionMove = intPositionInputString
            Else

                'search for prior field from cursor position
                intPositionStart = Me.SelectionStart - 1
                ' Backward searches begin left of the caret; with the caret at index 0 or 1 there
                ' is nothing to search and the function returns False.
                If intPositionStart < 1 Then Exit Function
                intPositionEnter = InStrRev(Text, ": ", intPositionStart)
                If intPositionEnter > 0 Then intPositionEnter += Len(": ")
                intPositionEnterCrLf = InStrRev(Text, ":" + vbLf, intPositionStart)
                If intPositionEnterCrLf > 0 Then intPositionEnterCrLf += Len(":" + vbLf)
                intPositionTrueEmbedded = InStrRev(Text, SymbolTrueEmbedded, intPositionStart)
                If intPositionTrueEmbedded > 0 Then intPositionTrueEmbedded += 1
                intPositionFalseEmbedded = InStrRev(Text, SymbolFalseEmbedded, intPositionStart)
                If intPositionFalseEmbedded > 0 Then intPositionFalseEmbedded += 1
                intPositionField = InStrRev(Text, ReplaceChar, intPositionStart)
                intPositionInputBeg = InStrRev(Text, AcceptCharBeg, intPositionStart)
                If intPositionInputBeg > 0 Then intPositionInputBeg += 1
                intPositionInputString = InStrRev(Text, AcceptCharSeparator, intPositionStart)
                If intPositionInputString > 0 Then intPositionInputString += 1

                ' 0 means nothing has been found; here the largest, and so the nearest, candidate
                ' wins.
                intPositionMove = 0
                If Not intPositionEnter = 0 Then intPositionMove = intPositionEnter

                'not crrlf
                If intPositionEnterCrLf > 0 And intPositionEnterCrLf > intPositionMove Then intPositionMove = intPositionEnterCrLf

                'boolean
                If intPositionTrueEmbedded > 0 And intPositionTrueEmbedded > intPositionMove Then intPositionMove = intPositionTrueEmbedded
                If intPositionFalseEmbedded > 0 And intPositionFalseEmbedded > intPositionMove Then intPositionMove = intPositionFalseEmbedded

                'field
                If intPositionField > 0 And intPositionField > intPositionMove Then intPositionMove = intPositionField

                'input beg
                If intPositionInputBeg > 0 And intPositionInputBeg > intPositionMove Then intPositionMove = intPositionInputBeg

                'input string
                If intPositionInputString > 0 And intPositionInputString > intPositionMove Then intPositionMove = intPositionInputString

            End If

            If intPositionMove > 0 And intPositionMove <= Len(Text) Then

                'auto insert Lf goes here
                If intSelectionStart = 0 OrElse intSelectionStart <= intPositionMove - 1 OrElse InStr(Mid(Text, intPositionMove - 1, intSelectionStart - intPositionMove + 1), vbLf) < 1 Then
                    MoveField = True
                    Me.SelectionStart = intPositionMove - 1
                    strCharacter = Mid(Text, intPositionMove - 1, 1)
                    ' If the marker just before the caret opens a choice or separates
                    ' alternatives, the scan below measures the alternative that follows it.
                    If strCharacter = AcceptCharBeg Or strCharacter = AcceptCharSeparator Then
                        For intIndex = intPositionMove - 1 To Len(Text)
                            strCharacter = Mid(Text, intIndex, 1)
                            ' Depth counting: "[" or a "|" at depth 0 opens, and "]" or a "|" at
                            ' depth 1 closes. Example: starting on "[" in "[yes|no]", the "["
                            ' gives depth 1 and the "|" after 4 steps returns it to 0, selecting
                            ' intLen - 1 = 3 characters, "yes"; starting on that "|" instead
                            ' selects "no".
                            If strCharacter = AcceptCharEnd Or (intCount = 1 And strCharacter = AcceptCharSeparator) Then
                                intCount -= 1
                            ElseIf strCharacter = AcceptCharBeg Or intCount = 0 And strCharacter = AcceptCharSeparator Then
                                intCount += 1
                            End If
                            If intCount = 0 Then
                                Me.Select(Me.SelectionStart, intLen - 1)
                                Exit For
                            End If
                            intLen += 1
                        Next
                    End If
                End If

            End If
        Catch
        End Try

    End Function

    ''' <summary>
    ''' Lets the user pick a stored template and inserts its notes at the caret, except on lines
    ''' that mix fixed-font and ordinary text. The finder is seeded with one template row whose
    ''' context is "Notes". On OK the choice is read in full, the last row's notes, code and
    ''' description are kept, LookedUpTemplate is raised, keywords are replaced unless templates are
    ''' being edited, and the notes are pasted. Returns True only when the dialog was confirmed, and
    ''' the dialog is disposed either way.
    ''' </summary>
    Private Function LookUpTemplate() As Boolean

        If IsBlockedLine() Or Not IsDataEntryLine() Then
            Dim intLen As Integer
            Dim intStart As Integer
            Dim strNotes As String
            Dim strCode As String
            Dim strDescription As String

            intStart = SelectionStart
            ' Nothing is overwritten: the selection is collapsed so the paste inserts at intStart.
            MyBase.SelectionLength = 0

            'go ahead and call a template lookup
            Dim cluLookUpForm As New FindTemplate

            cluLookUpForm.Wild = True
            cluLookUpForm.OnContext = True

            Dim catDataSet As New TemplateDataSet
            ' Constraint checking is turned off so a row with only Context filled in can be added.
            catDataSet.EnforceConstraints = False
            Dim catTemplate As TemplateDataSet.Template = catDataSet.Templates.NewTemplate()
            catDataSet.Templates.AddTemplate(catTemplate)

            catTemplate.Context = "Notes"

            cluLookUpForm.DataSet = catDataSet
            ' The dialog is owned by the parent control rather than the editor.
            If cluLookUpForm.ShowDialog(Me.Parent) = DialogResult.OK Then
                LookUpTemplate = True
                ' Pending window messages are processed so the area under the closed dialog can
                ' redraw before the database read.
                Windows.Forms.Application.DoEvents()
                catDataSet = cluLookUpForm.DataSet
                strNotes = ""

                ' template info
                'alert for lookup usage
                HeroApplication.WaitCursor(True)

                ' search database
                If Not catDataSet Is Nothing Then
                    ' The data set returned by the dialog is passed to Utility.ReadExecute, and
                    ' the loop keeps the last template row of the result; with no rows, strNotes
                    ' stays empty.
                    catDataSet = Utility.ReadExecute(False, ScreenType.Template, catDataSet, ScreenType.Form, ReadType.Form, "", "")
                    For Each catTemplate In catDataSet.Templates
                        strNotes = catTemplate.Notes
                        strCode = catTemplate.Code
                        strDescription = catTemplate.Description
                    Next
                End If

                'after we load the template, we alert the parent form, so the form can save the template code and text
                RaiseEvent LookedUpTemplate(strCode, strDescription)

                ' In template-editing mode the @ keywords are kept as written.
                If Not mblnOnTemplate Then
                    strNotes = ReplaceKeyWord(strNotes)
                End If

                'ok, change cursor icon
                HeroApplication.WaitCursor(False)

                ' Setting mblnInData makes the next Data read normalise the pasted RTF once.
                intLen = PasteData(Me, strNotes, , Nothing)
                mblnInData = True
                ' Template notes send the caret back to the insert start and then on to the first
                ' field after it; plain notes leave the caret after the pasted characters, using
                ' the length PasteData returns.
                If IsTemplate(strNotes) Then
                    Me.SelectionStart = intStart
                    MoveField(False)
                Else
                    Me.SelectionStart = (intStart) + intLen
                End If
                ' The paste changed the lines, so both line caches are invalidated.
                mintPriorIsBlockedLineCharIndex = -1
                mintPriorIsDataEntryLineCharIndex = -1
            End If
            cluLookUpForm.Dispose()
        End If


    End Function

    ''' <summary>
    ''' Returns the notes with template keywords filled in; every replacement is case-sensitive.
    ''' Markup and session keywords are always replaced, while patient keywords are looked up only
    ''' if at least one is present and stay as written when there is no current patient.
    ''' </summary>
    Private Function ReplaceKeyWord(ByVal strNotes As String) As String

        'keyword processing
        strNotes = Replace(strNotes, TheBoolean, SymbolReplaceBoolean, 1, -1, CompareMethod.Binary)
        strNotes = Replace(strNotes, TheInput, "".PadRight(1), 1, -1, CompareMethod.Binary)
        ' Today is converted with the current culture's short date format, while the time uses a
        ' 12-hour "hh:mm tt" pattern.
        strNotes = Replace(strNotes, TheDate, Today, 1, -1, CompareMethod.Binary)
        strNotes = Replace(strNotes, TheTime, Format(Now, "hh:mm tt"), 1, -1, CompareMethod.Binary)
        strNotes = Replace(strNotes, TheUser, Proxy.User, 1, -1, CompareMethod.Binary)
        strNotes = Replace(strNotes, TheDomain, Proxy.Domain, 1, -1, CompareMethod.Binary)

        If InStr(strNotes, TheLastName, CompareMethod.Binary) > 0 Or _
            InStr(strNotes, TheFirstName, CompareMethod.Binary) > 0 Or _
            InStr(strNotes, TheMiddleName, CompareMethod.Binary) > 0 Or _
            InStr(strNotes, TheTitle, CompareMethod.Binary) > 0 Or _
            InStr(strNotes, TheSex, CompareMethod.Binary) > 0 Or _
            InStr(strNotes, TheBirthdate, CompareMethod.Binary) > 0 Or _
            InStr(strNotes, TheAge, CompareMethod.Binary) > 0 Or _
            InStr(strNotes, TheHeShe, CompareMethod.Binary) > 0 Or _
            InStr(strNotes, TheHeSheUcase, CompareMethod.Binary) > 0 Or _
            InStr(strNotes, TheHimHer, CompareMethod.Binary) > 0 Then

            ' Patient data comes from the application-wide current patient, not from the editor's
            ' parent.
            Dim catPatientsDataSet As PatientsDataSet = HeroApplication.PatientsDataSet
            If Not catPatientsDataSet Is Nothing Then
                Dim catDataSet As CdsDataSet = Utility.ReadExecute(False, ScreenType.CdsDataSet, catPatientsDataSet, ScreenType.General, ReadType.General, "", "")
                Dim cluName As CdsDataSet.Name
                Dim cluPatient As CdsDataSet.Patient
                Dim strAge As String
                Dim strBirthDate As String
                Dim strFirstName As String
                Dim strHe As String
                Dim strHe_ As String
                Dim strHim As String
                Dim strLastName As String
                Dim strMiddleName As String
                Dim strSex As String
                Dim strTitle As String

                ' Each loop keeps its last row, and a sex other than "M" or "F" leaves the pronoun
                ' variables Nothing.
                For Each cluPatient In catDataSet.Patients
                    strSex = cluPatient.Sex
                    strBirthDate = cluPatient.BirthDate
                    strAge = FormatAge(cluPatient.BirthDate)
                    If cluPatient.Sex = "M" Then
                        strHe = "he"
                        strHe_ = "He"
                        strHim = "him"
                    ElseIf cluPatient.Sex = "F" Then
                        strHe = "she"
                        strHe_ = "She"
                        strHim = "her"
                    End If
                Next

                For Each cluName In catDataSet.Names
                    strLastName = cluName.LastName
                    strFirstName = cluName.FirstName
                    strMiddleName = cluName.MiddleName
                    ' Middle name and title get a trailing space only when present, so a template
                    ' such as "@TITLE@FIRSTNAME @MIDDLENAME@LASTNAME" has no doubled spaces when
                    ' either is missing.
                    If Len(strMiddleName) <> 0 Then
                        strMiddleName += "".PadRight(1)
                    End If
                    strTitle = cluName.Title
                    If Len(strTitle) <> 0 Then
                        strTitle += "".PadRight(1)
                    End If
                Next

                strNotes = Replace(strNotes, TheLastName, strLastName, 1, -1, CompareMethod.Binary)
                strNotes = Replace(strNotes, TheFirstName, strFirstName, 1, -1, CompareMethod.Binary)
                strNotes = Replace(strNotes, TheMiddleName, strMiddleName, 1, -1, CompareMethod.Binary)
                strNotes = Replace(strNotes, TheTitle, strTitle, 1, -1, CompareMethod.Binary)
                strNotes = Replace(strNotes, TheSex, strSex, 1, -1, CompareMethod.Binary)
                strNotes = Replace(strNotes, TheBirthdate, strBirthDate, 1, -1, CompareMethod.Binary)
                strNotes = Replace(strNotes, TheAge, strAge, 1, -1, CompareMethod.Binary)
                ' @HESHEUCASE is replaced before @HESHE, its prefix; in the reverse order "UCASE"
                ' would be left after the pronoun.
                strNotes = Replace(strNotes, TheHeSheUcase, strHe_, 1, -1, CompareMethod.Binary)
                strNotes = Replace(strNotes, TheHeShe, strHe, 1, -1, CompareMethod.Binary)
                strNotes = Replace(strNotes, TheHimHer, strHim, 1, -1, CompareMethod.Binary)
            End If
        End If

        Return strNotes

    End Function

#End Region

#Region "Event Methods"

#Region "Text"

    ''' <summary>
    ''' On every click outside template mode, tries to toggle a checkbox at the caret. A Ctrl+click
    ''' first moves back to the start of the field on the clicked line; the caret is advanced one
    ''' position beforehand so a field beginning exactly at the click is still found by the backward
    ''' search, and if no field is found the click position is restored unless it is at the very
    ''' start.
    ''' </summary>
    Private Sub TemplateEditor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click

        If mblnOnTemplate Then Exit Sub
        Dim intStart As Integer
        Dim intLength As Integer
        Dim blnField As Boolean

        If mblnCtrl Then
            'reposition to cursor position using ctrl-shift-tab
            intStart = Me.SelectionStart
            intLength = SelectionLength
            Me.SelectionStart = Me.SelectionStart + 1
            blnField = MoveField(True, Me.SelectionStart)
            If Not blnField Then
                If Me.SelectionStart > 0 Then
                    Me.SelectionStart = intStart
                    SelectionLength = intLength
                End If
            End If

        End If
        DoBoolean()

    End Sub

    ''' <summary>
    ''' Snaps back to the field start like a Ctrl+click, then tries, in order, accepting a bracketed
    ''' choice, an underlined-label lookup and a template insert. The first that succeeds ends the
    ''' chain, and if none does, the original caret and selection are restored. F9 runs the same
    ''' handler.
    ''' </summary>
    Private Sub TemplateEditor_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick

        If Me.ReadOnly Then Exit Sub

        Dim intStart As Integer
        Dim intLength As Integer

        intStart = Me.SelectionStart
        intLength = SelectionLength
        Me.SelectionStart = Me.SelectionStart + 1
        If Not MoveField(True, Me.SelectionStart) Then Me.SelectionStart = intStart

        'use enter processing first
        If Not DoEnter() Then
            If Not DoLookUp() Then
                If Not LookUpTemplate() Then
                    Me.SelectionStart = intStart
                    SelectionLength = intLength
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles keys that must be caught before the control edits text; setting e.Handled to True
    ''' stops the control's own processing of the key.
    ''' </summary>
    Private Sub TemplateEditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        mblnCtrl = e.Control
        If Not Me.ReadOnly Then
            Select Case e.KeyCode
                Case Keys.F9
                    TemplateEditor_DoubleClick(Me, Nothing)
                ' Tab and Shift+Tab move to the next or previous field and, when there is none, to
                ' the next or previous control in tab order.
                Case Keys.Tab
                    ' For tab-stops.  Autoinserts are left alone.  Goes to prior.
                    If Not MoveField(e.Shift, 0) Then Parent.SelectNextControl(Me, Not e.Shift, True, True, True)
                    ' Delete action
                Case Keys.Delete
                    ' Delete first tries to remove a bracketed choice; otherwise it is swallowed
                    ' on mixed lines so fixed-width fields keep their length.
                    e.Handled = DoDelete()
                    If Not e.Handled Then
                        ' Supprt delete on multiple lines
                        e.Handled = Not IsBlockedLine() And IsDataEntryLine()
                    End If
                Case Keys.Back
                    e.Handled = DoDelete()
                    If Not e.Handled Then
                        ' Supprt backspace on multiple lines
                        If Not IsBlockedLine() And IsDataEntryLine() Then
                            e.Handled = True
                            ' On a mixed line, Backspace after a monospaced character blanks it
                            ' instead of deleting it: the character is cut, a space is pasted in
                            ' the same font, and the caret steps back before the space, so a field
                            ' "12345" becomes "1234 " with the caret before the blank.
                            Dim currentfont As Font = SelectionFont
                            If Me.SelectionStart > 0 AndAlso (currentfont.FontFamily.Name = "Lucida Console" Or currentfont.FontFamily.Name = "Courier New") Then
                                Me.SelectionStart -= 1
                                SelectionLength = 1
                                DoCut()
                                PasteData(Me, "".PadRight(1), , currentfont)
                                Me.SelectionStart -= 1
                            End If
                        End If
                    End If
                ' Return accepts a bracketed choice, or else is swallowed on mixed lines so that
                ' no line break splits a data-entry line.
                Case Keys.Return
                    ' Enter action
                    e.Handled = DoEnter()
                    If Not e.Handled Then
                        ' from six.2.3 logic, certian controls always do cr-lf
                        ' Supprt enter on multiple lines
                        e.Handled = Not IsBlockedLine() And IsDataEntryLine()
                    End If
            End Select

        ElseIf e.KeyCode = Keys.Tab Then
            ' Read-only editors still pass Tab and Shift+Tab on to neighbouring controls.
            Parent.SelectNextControl(Me, Not e.Shift, True, True, True)
        End If
    End Sub

    Private Sub TemplateEditor_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        mblnCtrl = False
    End Sub

    ''' <summary>
    ''' Applies overtype rules to typed characters. Asc of the key character is compared with Keys
    ''' values, which match the control-character codes for Tab (9), Backspace (8) and Return (13).
    ''' </summary>
    Private Sub TemplateEditor_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If Not Me.ReadOnly Then
            'clear the constant flag
            Select Case Asc(e.KeyChar)
                ' Tab characters are never inserted, since KeyDown has already navigated.
                Case Keys.Tab 'no tab autoinsert
                    e.Handled = True
                Case Keys.Back
                ' Return is about to create a new line, so both line caches are invalidated.
                Case Keys.Return
                    ' auto insert Lf goes here
                    mintPriorIsBlockedLineCharIndex = -1
                    mintPriorIsDataEntryLineCharIndex = -1
                Case Else
                    ' Any typed character ends the plain-text shortcut in Data, so the edited
                    ' content is then returned as RTF.
                    mstrInData = Nothing
                    If Not mblnOnTemplate Then
                        Dim fntNext As Font
                        'You could have both boolean and field.  Pressing a boolean or a field, moves to next _.
                        Dim intSave As Integer = Me.SelectionStart
                        ' Probes the font one position on, at the character about to be typed
                        ' over.
                        Me.SelectionStart += 1 'I think, the cause of the boolean/field
                        fntNext = SelectionFont
                        Me.SelectionStart = intSave
                        'ok, if this is a  boolean, displace next line $ boolean by typing
                        If IsBlockedLine() Then
                            e.Handled = False
                        ElseIf Mid(Text, intSave + 1, 1) = ReplaceChar Then
                            Me.SelectionStart = intSave
                            SelectionLength = 1
                            DoCut()
                        ElseIf fntNext.FontFamily.Name = "Lucida Console" Then
                            If DoBoolean() Then
                                e.Handled = True
                            Else
                                Me.SelectionStart = intSave
                                SelectionLength = 1
                                DoCut()
                            End If
                        ElseIf fntNext.FontFamily.Name = "Courier New" Then
                            ' And binds tighter than Or, so this reads as a digit range, or ".",
                            ' or a space.
                            If e.KeyChar >= "0" And e.KeyChar <= "9" Or e.KeyChar = "." Or e.KeyChar = " " Then
                                Me.SelectionStart = intSave
                                SelectionLength = 1
                                DoCut()
                            Else
                                e.Handled = True
                            End If
                        ElseIf IsDataEntryLine() Then
                            e.Handled = True
                        End If
                    End If
            End Select
        End If
    End Sub

#End Region

#Region "Mouse"

    ''' <summary>
    ''' Reports mouse activity to HeroApplication.Action on every move.
    ''' </summary>
    Private Sub TemplateEditor_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        HeroApplication.Action()
    End Sub

#End Region

#Region "Menu"

    Private Sub mnuTemplate(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookUpTemplate()
    End Sub

    ''' <summary>
    ''' Each LookUp menu entry passes its name to LookupDispatch without repositioning, so the caret
    ''' ends after the pasted value.
    ''' </summary>
    Private Sub mnuDate(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Date")
    End Sub

    Private Sub mnuAlert(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Alert")
    End Sub

    Private Sub mnuAllergy(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Allergy")
    End Sub

    Private Sub mnuContact(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Contact")
    End Sub

    Private Sub mnuDiagnosis(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Diagnosis")
    End Sub

    Private Sub mnuDrug(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Drug")
    End Sub

    Private Sub mnuFacility(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Facility")
    End Sub

    Private Sub mnuImmunization(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Immunization")
    End Sub

    Private Sub mnuLocation(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Location")
    End Sub

    Private Sub mnuProblem(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Problem")
    End Sub

    Private Sub mnuProcedure(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Procedure")
    End Sub

    ''' <summary>
    ''' Plain "Re" falls through to LookupDispatch's Case Else and uses table "RE"; only the
    ''' labelled forms "Re (Appt.)" and "Re (Encnt.)" map to their own tables.
    ''' </summary>
    Private Sub mnuRe(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Re")
    End Sub

    Private Sub mnuReaction(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Reaction")
    End Sub

    Private Sub mnuRecall(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Recall")
    End Sub

    Private Sub mnuRelation(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Relation")
    End Sub

    Private Sub mnuRisk(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Risk")
    End Sub

    Private Sub mnuSIG(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("SIG")
    End Sub

    Private Sub mnuTest(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Test")
    End Sub

    Private Sub mnuTreatment(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Treatment")
    End Sub

    ''' <summary>
    ''' The bracketed names map to specific tables in LookupDispatch and are shortened to "Type"
    ''' there.
    ''' </summary>
    Private Sub mnuTypeAppointment(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Type (Appt.)")
    End Sub

    Private Sub mnuTypeAttachment(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LookupDispatch("Type (Attach.)")
    End Sub

    ''' <summary>
    ''' Inserts one fixed-width line per prescription item dated on the encounter's date. It works
    ''' only when the parent is an Encounter with a patient, and it reads through a copy of the
    ''' patient data set, so setting ModifyRead does not touch the shared one. Each line is pasted
    ''' in Lucida Console 10 so the padded columns line up.
    ''' </summary>
    Private Sub mnuInsertRx(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If TypeOf Parent Is Encounter Then
            Dim catPatientsDataSet As PatientsDataSet = CType(Parent, IPatient).PatientsDataSet
            If catPatientsDataSet Is Nothing Then
                MsgBox(WarnSelectPatient, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Parent.Text)
            Else
                catPatientsDataSet = catPatientsDataSet.Copy
                catPatientsDataSet.Patients(0).ModifyRead = "Rx"
                Dim catDataSet As CdsDataSet = Utility.ReadExecute(False, ScreenType.CdsDataSet, catPatientsDataSet, ScreenType.General, ReadType.Form, "", "")
                Dim cluLookUpForm As Encounter = Parent
                Dim datEncounter As Date = cluLookUpForm.EncounterDate
                ' Relations are taken by position in ChildRelations, so they depend on the order
                ' in which the data set defines them: index 2 of Rxs gives the items, and indexes
                ' 0, 1 and 2 of RxItems give the rows read below for description and strength,
                ' brand name, and sig code.
                Dim catRxDataRelation As DataRelation = catDataSet.Rxs.ChildRelations(2)
                Dim catRxItemDataRelationDrugDin = catDataSet.RxItems.ChildRelations(0)
                Dim catDrugDataRelationDrugGeneric As DataRelation = catDataSet.RxItems.ChildRelations(1)
                Dim catRxItemDataRelationSig As DataRelation = catDataSet.RxItems.ChildRelations(2)
                Dim cluRx As CdsDataSet.Rx
                For Each cluRx In catDataSet.Rxs
                    With cluRx
                        ' Date.Compare needs an exact match, time of day included.
                        If Date.Compare(.RxDate, datEncounter) = 0 Then
                            Dim cluRxItem As CdsDataSet.RxItem

                            For Each cluRxItem In cluRx.GetChildRows(catRxDataRelation)
                                Dim strText As String
                                Dim strRx As String
                                Dim strDescription As String
                                Dim strStrength As String
                                Dim strSig As String

                                ' Columns are: the date as dd/MM/yyyy, the name (brand, else
                                ' generic description) cut to 30 and padded to 31, strength 15,
                                ' quantity 3, sig 5, dose 3, "L" for long-term in 1, then the
                                ' duration and a line feed; PadRight never truncates, so longer
                                ' values push later columns to the right.
                                strText = Format(.RxDate, "dd/MM/yyyy")
                                strRx = ""
                                Dim cluDrugDin As CdsDataSet.DrugDin

                                For Each cluDrugDin In cluRxItem.GetChildRows(catDrugDataRelationDrugGeneric)
                                    strRx = cluDrugDin.BrandName
                                Next
                                strDescription = ""
                                strStrength = ""
                                Dim cluDrugGeneric As CdsDataSet.DrugGeneric

                                For Each cluDrugGeneric In cluRxItem.GetChildRows(catRxItemDataRelationDrugDin)
                                    strDescription = cluDrugGeneric.Description
                                    strStrength = cluDrugGeneric.Strength
                                Next
                                strText += " " & Mid(IIf(Len(strRx) <> 0, strRx, strDescription), 1, 30).PadRight(31)
                                strText += " " & strStrength.PadRight(15)
                                strText += " " & CStr(cluRxItem.Quantity).PadRight(3)
                                strSig = ""
                                Dim cluSig As CdsDataSet.Sig

                                For Each cluSig In cluRxItem.GetChildRows(catRxItemDataRelationSig)
                                    strSig = cluSig.Code
                                Next
                                strText += " " & strSig.PadRight(5)
                                strText += " " & CStr(cluRxItem.Dose).PadRight(3)
                                strText += " " & CStr(IIf(cluRxItem.LongTerm, "L", "")).PadRight(1)
                                strText += " " & cluRxItem.Duration & vbLf
                                PasteData(Me, strText, , New Font("Lucida Console", 10))
                            Next
                        End If
                    End With
                Next
            End If
        End If
    End Sub

    Private Sub mnuInsertRequisition(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox("Not implemented yet.")
    End Sub

    ''' <summary>
    ''' Inserts tasks last edited on the encounter's date, under the same Encounter and patient
    ''' checks as mnuInsertRx. Each task gives a fixed-width Lucida Console line of due date, status
    ''' code (8), priority code (6), description (30) and assignee code, followed by the task notes
    ''' in the default font and a line feed.
    ''' </summary>
    Private Sub mnuInsertTask(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If TypeOf Parent Is Encounter Then
            Dim catPatientsDataSet As PatientsDataSet = CType(Parent, IPatient).PatientsDataSet
            If catPatientsDataSet Is Nothing Then
                MsgBox(WarnSelectPatient, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Parent.Text)
            Else

                catPatientsDataSet = catPatientsDataSet.Copy
                catPatientsDataSet.Patients(0).ModifyRead = "Task"
                Dim catDataSet As CdsDataSet = Utility.ReadExecute(False, ScreenType.CdsDataSet, catPatientsDataSet, ScreenType.General, ReadType.Form, "", "")
                Dim cluLookUpForm As Encounter = Parent
                Dim datEncounter As Date = cluLookUpForm.EncounterDate
                ' Relations are again taken by position: Tasks indexes 1, 3 and 4 give the
                ' assignee, priority and status rows.
                Dim catTaskDataRelation As DataRelation = catDataSet.Tasks.ChildRelations(1)
                Dim catTaskDataRelationPriority As DataRelation = catDataSet.Tasks.ChildRelations(3)
                Dim catTaskDataRelationStatus As DataRelation = catDataSet.Tasks.ChildRelations(4)
                Dim cluTask As CdsDataSet.Task
                For Each cluTask In catDataSet.Tasks
                    ' Only the date part of EditDate is compared, unlike the Rx match.
                    If Date.Compare(cluTask.EditDate.Date, datEncounter) = 0 Then
                        Dim strText As String
                        Dim strUser As String = ""
                        Dim strPriority As String = ""
                        Dim strStatus As String = ""

                        strText = Format(cluTask.DueDate, "dd/MM/yyyy")
                        Dim cluTaskStatus As CdsDataSet.TaskStatus

                        For Each cluTaskStatus In cluTask.GetChildRows(catTaskDataRelationStatus)
                            strStatus = cluTaskStatus.Code
                        Next
                        strText += " " & strStatus.PadRight(8)
                        Dim cluTaskPriority As CdsDataSet.TaskPriority

                        For Each cluTaskPriority In cluTask.GetChildRows(catTaskDataRelationPriority)
                            strPriority = cluTaskPriority.Code
                        Next
                        strText += " " & strPriority.PadRight(6)
                        strText += " " & cluTask.Description.PadRight(30)
                        Dim cluAssigneeUser As CdsDataSet.AssigneeUser

                        For Each cluAssigneeUser In cluTask.GetChildRows(catTaskDataRelation)
                            strUser = cluAssigneeUser.Code
                        Next
                        strText += " " & strUser & vbLf
                        PasteData(Me, strText, , New Font("Lucida Console", 10))
                        PasteData(Me, cluTask.Notes)
                        PasteData(Me, vbLf)
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub mnuInsertReferral(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox("Not implemented yet.")
    End Sub

    Private Sub mnuInsertRecall(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox("Not implemented yet.")
    End Sub

    ''' <summary>
    ''' Rx lines, then a line feed, then tasks; each part repeats its own parent and patient checks.
    ''' </summary>
    Private Sub mnuInsertAll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        mnuInsertRx(Me, Nothing)
        PasteData(Me, vbLf)
        mnuInsertTask(Me, Nothing)
    End Sub

    Private Sub mnuEnter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DoEnter()
    End Sub

    Private Sub mnuDelete(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DoDelete()
    End Sub

    Private Sub mnuUndo(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Undo()
    End Sub

    Private Sub mnuCut(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Cut()
    End Sub

    Private Sub mnuCopy(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Copy()
    End Sub

    Private Sub mnuPaste(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Pasting is blocked on any line holding monospaced text, which protects fixed-width
        ' fields.
        If Not IsDataEntryLine() Then Paste()
    End Sub

    Private Sub mnuSelectAll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SelectAll()
    End Sub

    Private Sub mnuFont(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim catFontDialog As New FontDialog
        catFontDialog.Font = SelectionFont
        If catFontDialog.ShowDialog = DialogResult.OK Then
            ' Formatting changes end the plain-text shortcut in Data, so the new formatting is
            ' returned.
            mstrInData = Nothing
            SelectionFont = catFontDialog.Font
        End If
        catFontDialog.Dispose()
    End Sub

    Private Sub mnuTextForeColor(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim catColorDialog As New ColorDialog
        catColorDialog.Color = SelectionColor
        If catColorDialog.ShowDialog = DialogResult.OK Then
            mstrInData = Nothing
            SelectionColor = catColorDialog.Color
        End If
        catColorDialog.Dispose()
    End Sub

    Private Sub mnuTextBackColor(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim catColorDialog As New ColorDialog
        catColorDialog.Color = SelectionBackColor
        If catColorDialog.ShowDialog = DialogResult.OK Then
            mstrInData = Nothing
            SelectionBackColor = catColorDialog.Color
        End If
        catColorDialog.Dispose()
    End Sub

    ''' <summary>
    ''' Toggles bold while keeping italic and underline; SelectionFont is Nothing when the selection
    ''' spans several fonts, and then nothing changes.
    ''' </summary>
    Private Sub mnuBold(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim catFontStyle As FontStyle

        If SelectionFont Is Nothing Then Exit Sub
        catFontStyle = IIf(SelectionFont.Bold, FontStyle.Regular, FontStyle.Bold)
        If SelectionFont.Italic Then catFontStyle = catFontStyle Or FontStyle.Italic
        If SelectionFont.Underline Then catFontStyle = catFontStyle Or FontStyle.Underline
        SelectionFont = New Font(SelectionFont, catFontStyle)

    End Sub
    ''' <summary>
    ''' Same pattern as mnuBold, toggling italic while keeping bold and underline.
    ''' </summary>
    Private Sub mnuItalic(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim catFontStyle As FontStyle

        If SelectionFont Is Nothing Then Exit Sub
        catFontStyle = IIf(SelectionFont.Italic, FontStyle.Regular, FontStyle.Italic)
        If SelectionFont.Bold Then catFontStyle = catFontStyle Or FontStyle.Bold
        If SelectionFont.Underline Then catFontStyle = catFontStyle Or FontStyle.Underline
        SelectionFont = New Font(SelectionFont, catFontStyle)

    End Sub

    ''' <summary>
    ''' Same pattern as mnuBold, toggling underline while keeping bold and italic.
    ''' </summary>
    Private Sub mnuUnderline(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim catFontStyle As FontStyle

        If SelectionFont Is Nothing Then Exit Sub
        catFontStyle = IIf(SelectionFont.Underline, FontStyle.Regular, FontStyle.Underline)
        If SelectionFont.Bold Then catFontStyle = catFontStyle Or FontStyle.Bold
        If SelectionFont.Italic Then catFontStyle = catFontStyle Or FontStyle.Italic
        SelectionFont = New Font(SelectionFont, catFontStyle)

    End Sub

#End Region

#Region "C1DateEditor"
    ''' <summary>
    ''' True only while dtpDate_Leave is moving focus back to the editor, so a Leave raised during
    ''' that Focus call skips the paste and the date is inserted only once.
    ''' </summary>
    Private mblnFocus As Boolean
    ''' <summary>
    ''' Hides the picker and pastes its value as dd/MM/yyyy at the editor's caret.
    ''' </summary>
    Private Sub dtpDate_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpDate.Leave
        dtpDate.Visible = False
        If Not mblnFocus Then
            PasteData(Me, Format(dtpDate.Value, "dd/MM/yyyy"))
        End If
        If Not Focused Then
            mblnFocus = True
            Focus()
        End If
        mblnFocus = False
    End Sub
#End Region

#Region "Context Menu"

    ''' <summary>
    ''' Rebuilds the menu state each time it opens. On a read-only editor or a mixed line every item
    ''' is hidden. Otherwise indexes 0 to 17 are shown and enabled by context: LookUp outside
    ''' template mode, Insert on encounters, Undo when possible, Cut and Copy with a selection, and
    ''' Paste when the clipboard holds RTF or text.
    ''' </summary>
    Private Sub PopupMenu(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.ReadOnly Or (Not IsBlockedLine() And IsDataEntryLine()) Then
            Dim cluMenuItem As MenuItem
            For Each cluMenuItem In ContextMenu.MenuItems
                cluMenuItem.Visible = False
            Next
        Else
            Dim intIndex As Integer
            ' The loop stops below MenuIndex.Bold so the three shortcut-only items stay hidden.
            For intIndex = 0 To MenuIndex.Bold - 1
                ContextMenu.MenuItems(intIndex).Visible = True
            Next
            ContextMenu.MenuItems(MenuIndex.LookUp).Enabled = Not mblnOnTemplate
            ContextMenu.MenuItems(MenuIndex.Insert).Enabled = mblnOnEncounter
            ContextMenu.MenuItems(MenuIndex.Undo).Enabled = CanUndo
            ContextMenu.MenuItems(MenuIndex.Cut).Enabled = SelectedText.Length <> 0
            ContextMenu.MenuItems(MenuIndex.Copy).Enabled = SelectedText.Length <> 0
            ContextMenu.MenuItems(MenuIndex.Paste).Enabled = CanPaste(DataFormats.GetFormat(DataFormats.Rtf)) Or CanPaste(DataFormats.GetFormat(DataFormats.Text))
            ContextMenu.MenuItems(MenuIndex.Cut).Enabled = SelectedText.Length <> 0
        End If
    End Sub

#End Region

#End Region

#End Region

End Class
