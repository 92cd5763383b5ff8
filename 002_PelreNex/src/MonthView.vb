' Draws one month of a provider's schedules as a six-by-seven grid on pnlMain and lets the user
' copy, paste, clear and block days through a context menu. Painting runs PaintGrid, PaintDays and
' PaintSchedule in that order. PaintSchedule also sets the minutes-per-pixel scale mintTimeScale,
' which PaintFill needs to draw booked appointments as white lines inside each day's block. When
' the month changes, ClearGrid reloads the month's provider schedules into mobjProviderDataSet and
' starts objTimer, which fetches one day's appointments per tick, caches them in
' mobjSchedulesDataSets and paints them. Every edit reads the affected date range, changes the
' rows, merges them into a freshly read provider record through ProviderScheduleWrite and
' refreshes the parent form, with #12/30/1899# serving throughout as the "no date yet" marker.
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports HeroClass
Imports Microsoft.VisualBasic

Public Class MonthView
    Inherits System.Windows.Forms.UserControl
    Implements HeroClass._Interface.IData

    ''' <summary>
    ''' Values are positions in mobjContextMenu.MenuItems as built in MonthView_Load, where
    ''' separators count as items: Paste day is the fourth item added, so its index is 3. Adding or
    ''' moving a menu item shifts these. Nop is 0, which EnableMenu treats as "enable nothing", so
    ''' the Copy day item at index 0 is never toggled.
    ''' </summary>
    Private Enum MenuIndex
        Nop = 0
        PasteDay = 3
        PasteWeek = 4
        PasteFrom = 6
        PasteTo = 7
    End Enum

    ''' <summary>
    ''' Set by pnlMain_MouseDown when the last press landed on a day of the displayed month;
    ''' pnlMain_DoubleClick acts only when it is True.
    ''' </summary>
    Private mblnValidMouseDown As Boolean
    ''' <summary>
    ''' Width and height in pixels of one day cell, computed in MonthView_Resize and used by every
    ''' paint routine and by the hit test in pnlMain_MouseDown.
    ''' </summary>
    Private mintWidth As Integer
    Private mintHeight As Integer
    ''' <summary>
    ''' Minutes represented by one pixel row inside a cell; set by PaintSchedule and read by
    ''' PaintFill, so PaintFill must run after PaintSchedule has computed it.
    ''' </summary>
    Private mintTimeScale As Integer

    ''' <summary>
    ''' Date the grid is showing, taken from the parent's _Date; menu commands act on this day, and
    ''' setting it to #12/30/1899# makes the next PaintDays reload the month.
    ''' </summary>
    Private mdtmDate As Date
    ''' <summary>
    ''' Source of the pending copy: the chosen day for Copy day, or the Sunday of the chosen week
    ''' for Copy week.
    ''' </summary>
    Private mdtmCopyDate As Date
    ''' <summary>
    ''' Sunday where a Paste from / Paste to range starts; mnuPasteTo advances it by seven days per
    ''' chunk.
    ''' </summary>
    Private mdtmFromDate As Date
    ''' <summary>
    ''' Day the timer sweep fetches next, and the day the sweep started from; objTimer_Tick uses
    ''' both to walk forward to month end and then backward.
    ''' </summary>
    Private mdtmFillDate As Date
    Private mdtmFillBegDate As Date

    ''' <summary>
    ''' Provider schedules for the displayed month, read by ScheduleMonthRead; Nothing when no month
    ''' is loaded, which also keeps the context menu from being attached.
    ''' </summary>
    Private mobjProviderDataSet As ProviderDataSet
    ''' <summary>
    ''' Parent form, set in MonthView_Load; its _Date is the selected day and its ProviderDataSet is
    ''' copied as the template for every read and write.
    ''' </summary>
    Private mobjAppointments As Appointments
    ''' <summary>
    ''' Appointment data sets already fetched by the timer sweep, kept so pnlMain_Paint can redraw
    ''' the fills without calling the service; ClearGrid empties it on a month change.
    ''' </summary>
    Private mobjSchedulesDataSets As ArrayList
    ''' <summary>
    ''' Built once in MonthView_Load and attached to the control only by pnlMain_MouseDown.
    ''' </summary>
    Private mobjContextMenu As ContextMenu

    ''' <summary>
    ''' Grid layout in pixels: the first row starts 23 below the top, cells sit 3 from the left edge
    ''' and 3 apart, and a schedule block is the cell width minus 40 minus InsetSchedule wide.
    ''' </summary>
    Const InsetGridTop As Integer = 23
    Const InsetGrid As Integer = 3
    Const InsetDay As Integer = 0
    Const InsetBlock As Integer = 3
    Const InsetScheduleLeft As Integer = 20
    Const InsetSchedule As Integer = 4
    Const SpaceGrid As Integer = 3

    ''' <summary>
    ''' OpenSubKey with a single argument opens the key read-only and returns Nothing when it does
    ''' not exist; each access opens a new key object.
    ''' </summary>
    Private ReadOnly Property RegistryKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            Return Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
        End Get
    End Property

    ''' <summary>
    ''' Full reload for a newly displayed month: redraws the empty grid and day numbers, drops
    ''' cached appointment fills, reads the month's schedules, paints them and restarts the fill
    ''' sweep at the selected day.
    ''' </summary>
    Private Sub ClearGrid()

        ' Clears grid and ensures the user data object is populated

        mdtmDate = mobjAppointments._Date

        Using objClearGraphics As Graphics = pnlMain.CreateGraphics
            objClearGraphics.Clear(Color.FromKnownColor(KnownColor.Control))
        End Using
        PaintGrid()
        PaintDays()
        mobjSchedulesDataSets.Clear()
        ' Lets pending window messages, such as the repaint of the cleared grid, be processed
        ' before the month's schedules are read.
        Application.DoEvents()
        ScheduleMonthRead()
        ' Runs after the read so the blocks and mintTimeScale reflect the new month before any
        ' fill is painted.
        PaintSchedule()
        ' Both fill dates start at the selected day, so the sweep fetches the appointments the
        ' user is looking at first.
        mdtmFillDate = mdtmDate
        mdtmFillBegDate = mdtmDate
        objTimer.Start()

    End Sub

    ''' <summary>
    ''' Writes each day number into its cell, starting at the column of the month's first weekday; a
    ''' month change detected here triggers ClearGrid first.
    ''' </summary>
    Private Sub PaintDays()

        ' Prints the days of the week across the controls canvas

        Dim intIndex As Integer
        Dim intDayOfWeek As Integer
        Dim intDayOfMonth As Integer

        Dim intXPos As Integer
        Dim intYPos As Integer

        Dim intFirstDay As Integer
        Dim intNumDays As Integer
        Dim dtmCurDate As Date

        Dim objGraphics As Graphics
        Dim objDayFont As Font

        dtmCurDate = mobjAppointments._Date

        ' Month and year are both compared, so the same month in another year also counts as a
        ' change.
        If dtmCurDate.Month <> mdtmDate.Month Or dtmCurDate.Year <> mdtmDate.Year Then
            ' Ensure grid is cleared if new month
            ClearGrid()
        End If

        mdtmDate = dtmCurDate

        ' Moves back to the 1st of the month, keeping the time of day; DayOfWeek then gives the
        ' first cell's column, Sunday being 0.
        dtmCurDate = dtmCurDate.AddDays(-dtmCurDate.Day + 1)
        intFirstDay = dtmCurDate.DayOfWeek
        intNumDays = Date.DaysInMonth(dtmCurDate.Year, dtmCurDate.Month)

        objGraphics = pnlMain.CreateGraphics
        objDayFont = New Font(FontFamily.GenericSansSerif, 7, FontStyle.Bold)

        ' Six rows are walked because a 31-day month starting on Saturday reaches the sixth row:
        ' day 1 sits in cell 6 and day 31 in cell 36.
        For intIndex = 0 To 5 Step 1
            intYPos = InsetGridTop + (intIndex * (mintHeight + SpaceGrid))
            For intDayOfWeek = 0 To 6 Step 1

                intXPos = InsetGrid + (intDayOfWeek * (mintWidth + SpaceGrid))

                ' Determine if date is to be filled with data

                If intDayOfMonth <> 0 Or intFirstDay = intDayOfWeek Then
                    ' The counter stays 0 through the leading blank cells and starts at the first
                    ' weekday's column; from then on it advances in every cell. Example: a month
                    ' starting on Wednesday leaves cells 0 to 2 blank and puts 1 in cell 3.
                    intDayOfMonth = intDayOfMonth + 1
                End If
                ' Only 1 to intNumDays are drawn. The selected date is blue, today red unless
                ' selected, other days black; the selected-date test matches because both sides
                ' carry the same time of day taken from _Date.
                If intDayOfMonth <> 0 And intDayOfMonth <= intNumDays Then

                    ' Draw date on control

                    objGraphics.DrawString( _
                            intDayOfMonth, _
                            objDayFont, _
                            IIf(dtmCurDate.AddDays(intDayOfMonth - 1) = mdtmDate, _
                                Brushes.Blue, _
                                IIf(dtmCurDate.AddDays(intDayOfMonth - 1) = System.DateTime.Today, _
                                    Brushes.Red, _
                                    Brushes.Black _
                                ) _
                            ), _
                            intXPos + InsetDay, _
                            intYPos + InsetDay _
                    )

                End If
            Next
        Next

        objDayFont.Dispose()
        objGraphics.Dispose()

    End Sub

    ''' <summary>
    ''' Draws one day's booked appointments as white lines inside that day's block. Each
    ''' appointment's offset from the provider's first start that day, divided by mintTimeScale,
    ''' gives its first pixel row, and its Duration divided by the scale gives how many rows it
    ''' covers.
    ''' </summary>
    Private Sub PaintFill( _
            ByVal objSchedulesDataSet As SchedulesDataSet _
    )

        Dim intXPos As Integer
        Dim intYPos As Integer
        Dim intXAdd As Integer
        Dim intHeight As Integer

        Dim intHour As Integer
        Dim intMinute As Integer
        Dim intPaint As Integer

        Dim objGraphics As Graphics
        Dim objPenControlLight As Pen

        Dim dtmDayOfWeekSun As Date
        Dim dtmCurSchedule As Date
        Dim intDayOfWeek As Integer

        Dim intDuration As Integer
        Dim dtmDifference As TimeSpan
        Dim objProviderSchedule As ProviderDataSet.Schedule

        dtmDayOfWeekSun = mdtmDate
        ' Despite its name this holds the 1st of the displayed month; a schedule's day offset from
        ' it plus the 1st's weekday gives its cell index.
        dtmDayOfWeekSun = dtmDayOfWeekSun.AddDays(-dtmDayOfWeekSun.Day + 1)

        objGraphics = pnlMain.CreateGraphics
        objPenControlLight = New Pen(Color.White)
        ' Same block width PaintSchedule uses, so the lines stay within the drawn block.
        intXAdd = mintWidth - 40 - InsetSchedule

        ' Process Schedules

        dtmCurSchedule = #12/30/1899#

        For Each objSchedule As SchedulesDataSet.Schedule In objSchedulesDataSet.Schedules

            ' Check that schedule is in current month

            If objSchedule.BegDate.Month <> mdtmDate.Month Or _
                objSchedule.BegDate.Year <> mdtmDate.Year _
            Then
                ' The loop stops at the first schedule outside the displayed month, so rows after
                ' it are not drawn even if they fall back inside the month.
                Exit For
            End If

            ' Check for new day

            If dtmCurSchedule = #12/30/1899# Or _
                objSchedule.BegDate.Day <> dtmCurSchedule.Day _
            Then
                ' A day's appointments are expected to be adjacent; a change of day number
                ' recomputes the cell position and looks up that day's provider schedule.
                dtmCurSchedule = objSchedule.BegDate

                dtmDifference = dtmCurSchedule.Subtract(dtmDayOfWeekSun)
                ' Cell index counted from the first grid cell. Example: in a month whose 1st is a
                ' Tuesday (2), the 10th is 9 days later, index 11, which is row 1 (Int(11 / 7))
                ' and column 4.
                intDayOfWeek = dtmDifference.Days + dtmDayOfWeekSun.DayOfWeek
                intYPos = 27 + (Int(intDayOfWeek / 7) * (mintHeight + 3))
                intXPos = InsetGridTop + (intDayOfWeek Mod 7) * (mintWidth + 3)

                ' Finds the first provider schedule with the same day of month; its BegDate is the
                ' top of the block PaintSchedule drew for that day. Matching uses the day number
                ' only.
                For Each objProviderSchedule In mobjProviderDataSet.Schedules

                    If objProviderSchedule.BegDate.Day = dtmCurSchedule.Day Then
                        Exit For
                    End If
                Next
            End If

            dtmDifference = objSchedule.BegDate.Subtract(objProviderSchedule.BegDate)
            ' Only the Hours and Minutes parts of the difference are used, so the offset is taken
            ' as lying within one day.
            intHour = (dtmDifference.Hours * 60 + _
                objSchedule.BegDate.Subtract(objProviderSchedule.BegDate).Minutes)
            ' Int truncates the start row, while the Duration division below is rounded when
            ' stored in the Integer. Example with a scale of 8: a start 45 minutes after the block
            ' top gives row 5, and a 20-minute duration gives 2.5, which banker's rounding stores
            ' as 2.
            intHour = Int(intHour / mintTimeScale)

            intDuration = objSchedule.Duration / mintTimeScale

            ' Runs from 0 to intDuration inclusive, so a duration of 2 rows draws 3 lines; the +2
            ' offsets place the lines inside the block's frame, where FillRectangle also starts.
            For intPaint = 0 To intDuration Step 1
                objGraphics.DrawLine( _
                    objPenControlLight, _
                    intXPos + 2, _
                    intYPos + intHour + 2 + intPaint, _
                    intXPos + intXAdd + 1, _
                    intYPos + intHour + 2 + intPaint _
                )
            Next
        Next

        objPenControlLight.Dispose()
        objGraphics.Dispose()

    End Sub

    ''' <summary>
    ''' Draws each of the 42 cells with a sunken border: dark top and left edges, white right and
    ''' bottom edges. Cell (row, column) starts at x = 3 + column × (width + 3) and y = 23 + row ×
    ''' (height + 3); with 100 by 80 cells, row 1, column 2 starts at (209, 106).
    ''' </summary>
    Private Sub PaintGrid()

        Dim intIndex As Integer
        Dim intDayOfMonth As Integer

        Dim intXPos As Integer
        Dim intYPos As Integer
        Dim objGraphics As Graphics

        Dim objPenControlDarkDark As Pen
        Dim objPenControlLight As Pen

        objGraphics = pnlMain.CreateGraphics
        objPenControlDarkDark = New Pen(Color.FromKnownColor(KnownColor.ControlDark))
        objPenControlLight = New Pen(Color.White)

        For intIndex = 0 To 5 Step 1
            intYPos = InsetGridTop + (intIndex * (mintHeight + SpaceGrid))
            For intDayOfMonth = 0 To 6 Step 1

                intXPos = InsetGrid + (intDayOfMonth * (mintWidth + SpaceGrid))

                ' Draw lines

                objGraphics.DrawLine(objPenControlDarkDark, intXPos, intYPos, intXPos + mintWidth - 2, intYPos)
                objGraphics.DrawLine(objPenControlLight, intXPos + mintWidth - 1, intYPos, intXPos + mintWidth - 1, intYPos + mintHeight - 1)
                objGraphics.DrawLine(objPenControlLight, intXPos + mintWidth - 2, intYPos + mintHeight - 1, intXPos, intYPos + mintHeight - 1)
                objGraphics.DrawLine(objPenControlDarkDark, intXPos, intYPos + mintHeight - 2, intXPos, intYPos + 1)

            Next
        Next

        objPenControlDarkDark.Dispose()
        objPenControlLight.Dispose()
        objGraphics.Dispose()

    End Sub

    ''' <summary>
    ''' Draws one framed block per day of the month's provider schedules, spanning from the day's
    ''' first start to its last end; unblocked days are filled dark, blocked days show a description
    ''' instead. It also sets mintTimeScale, so it must run before PaintFill.
    ''' </summary>
    Private Sub PaintSchedule()

        Dim intIndex As Integer
        Dim intXPos As Integer
        Dim intYPos As Integer
        Dim intXAdd As Integer
        Dim intDuration As Integer

        Dim dtmCurSchedule As Date
        Dim dtmDayOfWeekSun As Date
        Dim intDayOfWeek As Integer
        Dim intTotalLength As Integer

        Dim objGraphics As Graphics
        Dim objPenControlDarkDark As Pen
        Dim objPenControlLight As Pen

        Dim objProviderDataSchedule As ProviderDataSet.Schedule
        Dim objBrush As SolidBrush

        Dim blnBlocked As Boolean
        Dim intMinutes As Integer

        If mobjProviderDataSet Is Nothing Then
            ' Do Nothing
        Else

            ' Get total time length of day

            dtmCurSchedule = #12/30/1899#

            ' First pass finds the longest day in minutes: each row's end is measured from the
            ' first start of its day, and the largest value over the month becomes intTotalLength.
            For Each objProviderDataSchedule In mobjProviderDataSet.Schedules

                ' A new day is detected by a change of day number only, so rows of the same day
                ' must be adjacent in the set.
                If dtmCurSchedule = #12/30/1899# Or _
                    objProviderDataSchedule.BegDate.Day <> dtmCurSchedule.Day _
                Then
                    dtmCurSchedule = objProviderDataSchedule.BegDate
                End If

                ' Only Hours and Minutes of the span are counted, so a span is taken as shorter
                ' than one day.
                intMinutes = (objProviderDataSchedule.EndDate.Subtract(dtmCurSchedule).Hours * 60 + _
                     objProviderDataSchedule.EndDate.Subtract(dtmCurSchedule).Minutes)
                If intMinutes > intTotalLength Then
                    intTotalLength = intMinutes
                End If

            Next

            ' Calculate scale for time length

            intDuration = mintHeight - 8 - InsetSchedule
            ' Pixel rows available for a block are the cell height minus 12; the floor of 1 keeps
            ' the scale division defined when cells are very small.
            If intDuration <= 0 Then
                intDuration = 1
            End If

            ' Adding 1 makes the scale large enough for the longest day to fit. Example: a
            ' 540-minute day with 68 available rows gives Int(7.94) + 1 = 8 minutes per row, and
            ' that day's block is then Int(540 / 8) + 1 = 68 rows high. With no spans the scale is
            ' 1.
            mintTimeScale = Int(intTotalLength / intDuration) + 1

            ' Get schedule for day and paint

            intXAdd = mintWidth - 40 - InsetSchedule

            dtmCurSchedule = #12/30/1899#
            dtmDayOfWeekSun = mobjAppointments._Date.AddDays(-mobjAppointments._Date.Day + 1)

            objGraphics = pnlMain.CreateGraphics
            objPenControlDarkDark = New Pen(Color.FromKnownColor(KnownColor.ControlDark))
            objPenControlLight = New Pen(Color.White)
            objBrush = New SolidBrush(Color.FromKnownColor(KnownColor.ControlDark))

            For intIndex = 0 To mobjProviderDataSet.Schedules.Count - 1 Step 1

                objProviderDataSchedule = mobjProviderDataSet.Schedules(intIndex)

                ' Check for change of day

                If dtmCurSchedule = #12/30/1899# Or _
                    objProviderDataSchedule.BegDate.Day <> dtmCurSchedule.Day _
                Then
                    ' At the first row of a day the blocked state starts from that row; the AND
                    ' below keeps it True only if every row of the day is blocked.
                    dtmCurSchedule = objProviderDataSchedule.BegDate
                    blnBlocked = objProviderDataSchedule.Blocked
                End If

                blnBlocked = blnBlocked And objProviderDataSchedule.Blocked

                ' Check for change of day
                '   We need to read ahead for end of schedule

                If intIndex <> mobjProviderDataSet.Schedules.Count - 1 Then
                    ' Read-ahead: while the next row is on the same day nothing is drawn, so each
                    ' day is painted once, at its last row, from the first row's BegDate to the
                    ' last row's EndDate.
                    If CType( _
                            mobjProviderDataSet.Schedules(intIndex + 1), _
                            ProviderDataSet.Schedule _
                        ).BegDate.Day = dtmCurSchedule.Day _
                    Then
                        Continue For
                    End If
                End If

                intDuration = (objProviderDataSchedule.EndDate.Subtract(dtmCurSchedule).Hours * 60 + _
                    objProviderDataSchedule.EndDate.Subtract(dtmCurSchedule).Minutes)
                ' Block height in rows, rounded down plus one as in the scale example above.
                intDuration = Int(intDuration / mintTimeScale) + 1

                ' Cell index from the 1st of the month, computed the same way as in PaintFill.
                intDayOfWeek = objProviderDataSchedule.BegDate.Subtract(dtmDayOfWeekSun).Days + dtmDayOfWeekSun.DayOfWeek
                intYPos = 27 + (Int(intDayOfWeek / 7) * (mintHeight + 3))
                intXPos = InsetGridTop + (intDayOfWeek Mod 7) * (mintWidth + 3)

                ' Frame around the block in the same sunken style as the grid: dark top and left,
                ' white right and bottom.
                objGraphics.DrawLine( _
                    objPenControlDarkDark, _
                    intXPos, _
                    intYPos, _
                    intXPos + intXAdd - 2 + InsetSchedule, _
                    intYPos _
                )
                objGraphics.DrawLine( _
                    objPenControlLight, _
                    intXPos + intXAdd - 1 + InsetSchedule, _
                    intYPos, _
                    intXPos + intXAdd - 1 + InsetSchedule, _
                    intYPos + intDuration - 1 + InsetSchedule _
                )
                objGraphics.DrawLine( _
                    objPenControlLight, _
                    intXPos + intXAdd - 2 + InsetSchedule, _
                    intYPos + intDuration - 1 + InsetSchedule, _
                    intXPos, _
                    intYPos + intDuration - 1 + InsetSchedule _
                )
                objGraphics.DrawLine( _
                    objPenControlDarkDark, _
                    intXPos, _
                    intYPos + intDuration - 2 + InsetSchedule, _
                    intXPos, _
                    intYPos + 1 _
                )

                ' Unblocked days get a dark filled block for PaintFill to draw white appointment
                ' lines on; a fully blocked day is left unfilled and shows the Description of its
                ' last row, wrapped within the block rectangle.
                If blnBlocked = False Then
                    objGraphics.FillRectangle(objBrush, intXPos + 2, intYPos + 2, intXAdd, intDuration)
                Else
                    Dim objFont As System.Drawing.Font = New Font(FontFamily.GenericSansSerif, 7, FontStyle.Regular)
                    objGraphics.DrawString(objProviderDataSchedule.Description, objFont, Brushes.Black, New RectangleF(intXPos + 3, intYPos + 3, intXAdd, intDuration))
                    objFont.Dispose()
                End If

            Next

            objBrush.Dispose()
            objPenControlDarkDark.Dispose()
            objPenControlLight.Dispose()
            objGraphics.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Loads mobjProviderDataSet for the month of mdtmDate, from its 1st to the 1st plus the number
    ''' of days in the month; with the #12/30/1899# marker it sets the data to Nothing, so
    ''' PaintSchedule draws nothing.
    ''' </summary>
    Private Sub ScheduleMonthRead()

        Dim dtmSunday As Date

        If mdtmDate <> #12/30/1899# Then
            dtmSunday = mdtmDate
            dtmSunday = dtmSunday.AddDays(-dtmSunday.Day + 1)
            mobjProviderDataSet = ScheduleRead(dtmSunday, dtmSunday.AddDays(Date.DaysInMonth(mdtmDate.Year, mdtmDate.Month)))
        Else
            mobjProviderDataSet = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Reads provider schedules for a date range: copies the parent's provider data set, adds one
    ''' DateRange per role with the given bounds and sends the copy to ReadExecute. Returns Nothing
    ''' when the parent has no provider data set; the parent's own data set is not changed here.
    ''' </summary>
    Private Function ScheduleRead( _
            ByVal dtmBegDate As Date, _
            ByVal dtmEndDate As Date _
        ) As ProviderDataSet

        Dim objProviderDataSetLocal As ProviderDataSet
        Dim objProviderDataSetReturn As ProviderDataSet
        Dim objProviderDataSetLocalRole As ProviderDataSet.Role
        Dim objProviderDataSetLocalDateRange As ProviderDataSet.DateRange

        ' Read Schedule

        If mobjAppointments.ProviderDataSet Is Nothing Then
        Else
            WaitCursor(True)

            objProviderDataSetLocal = mobjAppointments.ProviderDataSet.Copy
            ' Constraint checking is off so the DateRange rows can be added to the copy without
            ' it.
            objProviderDataSetLocal.EnforceConstraints = False
            objProviderDataSetLocal.Providers(0).ModifyRead = "Schedule"

            For Each objProviderDataSetLocalRole In objProviderDataSetLocal.Roles
                objProviderDataSetLocalDateRange = objProviderDataSetLocal.DateRanges.NewDateRange
                objProviderDataSetLocalDateRange.SetParentRow(objProviderDataSetLocalRole)
                objProviderDataSetLocal.DateRanges.AddDateRange(objProviderDataSetLocalDateRange)
                objProviderDataSetLocalDateRange.BegDate = dtmBegDate
                objProviderDataSetLocalDateRange.EndDate = dtmEndDate
            Next

            objProviderDataSetReturn = ReadExecute(False, DataSets.App.provider, objProviderDataSetLocal, DataSets.App.provider, HeroClass.Operation.app.Read, Text, "")

            WaitCursor(False)
        End If

        Return objProviderDataSetReturn

    End Function

    ''' <summary>
    ''' Fetches and paints the appointments of mdtmFillDate. Returns True when the sweep may move
    ''' on: nothing loaded, no provider schedule on that day, or the day was read and painted.
    ''' Returns False when a provider schedule exists but the work inside the Try fails, which
    ''' leaves objTimer stopped.
    ''' </summary>
    Private Function ScheduleFillRead() As Boolean

        Dim objProviderDataSetLocal As SchedulesDataSet
        Dim objProviderDataSetLocalID As SchedulesDataSet.ID
        Dim objProviderDataSetLocalDateRange As SchedulesDataSet.DateRange
        Dim objDataMain As HeroClass.DataProcess
        Dim objProcessMessage As HeroClass.HeroMessage
        Dim objProviderDataSetChangeSchedule As SchedulesDataSet.Schedule
        Dim objSchedulesDataSet As SchedulesDataSet
        Dim objProviderDataSetScheduleType As SchedulesDataSet.ScheduleType
        Dim objProviderDataSetRoleID As ProviderDataSet.RoleID

        ScheduleFillRead = True

        ' Read Schedule

        If mobjAppointments.ProviderDataSet Is Nothing Or mdtmDate = #12/30/1899# Then
            ' Do Nothing
        Else
            ' A day is requested only if it has a provider schedule; the match uses the day number
            ' only.
            For Each objProviderDataSchedule As ProviderDataSet.Schedule In mobjProviderDataSet.Schedules
                If objProviderDataSchedule.BegDate.Day = mdtmFillDate.Day Then
                    ScheduleFillRead = False

                    ' The request holds one Schedule row with a ScheduleType child coded "*", an
                    ' ID child and a DateRange child covering mdtmFillDate to the next day.
                    objProviderDataSetLocal = New SchedulesDataSet
                    objProviderDataSetLocal.EnforceConstraints = False

                    objProviderDataSetChangeSchedule = objProviderDataSetLocal.Schedules.NewSchedule
                    objProviderDataSetLocal.Schedules.AddSchedule(objProviderDataSetChangeSchedule)

                    objProviderDataSetScheduleType = objProviderDataSetLocal.ScheduleTypes.NewScheduleType
                    objProviderDataSetScheduleType.SetParentRow(objProviderDataSetChangeSchedule)
                    objProviderDataSetLocal.ScheduleTypes.AddScheduleType(objProviderDataSetScheduleType)
                    objProviderDataSetScheduleType.Code = "*"

                    objProviderDataSetLocalID = objProviderDataSetLocal.IDs.NewID
                    objProviderDataSetLocalID.SetParentRow(objProviderDataSetChangeSchedule)
                    objProviderDataSetLocal.IDs.AddID(objProviderDataSetLocalID)
                    objProviderDataSetLocalID.Identifier = "*"

                    ' Each RoleID overwrites the identifier, so the last RoleID's identifier is
                    ' sent; with no RoleIDs "*" remains.
                    For Each objProviderDataSetRoleID In mobjAppointments.ProviderDataSet.RoleIDs
                        objProviderDataSetLocalID.Identifier = objProviderDataSetRoleID.Identifier
                    Next

                    objProviderDataSetLocalDateRange = objProviderDataSetLocal.DateRanges.NewDateRange
                    objProviderDataSetLocalDateRange.SetParentRow(objProviderDataSetChangeSchedule)
                    objProviderDataSetLocal.DateRanges.AddDateRange(objProviderDataSetLocalDateRange)
                    objProviderDataSetLocalDateRange.BegDate = mdtmFillDate
                    objProviderDataSetLocalDateRange.EndDate = mdtmFillDate.AddDays(1)

                    objDataMain = New HeroClass.DataProcess
                    objProcessMessage = New HeroClass.HeroMessage
                    objProcessMessage.Data = New Xml.XmlDataDocument(objProviderDataSetLocal)
                    objProcessMessage.InDataSet = HeroClass.DataSets.App.schedules
                    objProcessMessage.RetDataSet = HeroClass.DataSets.App.schedules
                    objProcessMessage.Operation = HeroClass.Operation.app.Read

                    objSchedulesDataSet = New HeroClass.SchedulesDataSet
                    objSchedulesDataSet.EnforceConstraints = False

                    Try
                        Dim objProxy As New HeroClass.Proxy()
                        ' Execute returns the reply message, whose Data is read back into the
                        ' fresh SchedulesDataSet below.
                        objProcessMessage = objProxy.Execute(objProcessMessage)

                        objSchedulesDataSet.ReadXml(New Xml.XmlNodeReader(objProcessMessage.Data))
                        objDataMain.UnClean(objSchedulesDataSet, False)

                        ' Cached before painting so that later pnlMain_Paint calls redraw this day
                        ' too.
                        mobjSchedulesDataSets.Add(objSchedulesDataSet)
                        PaintFill(objSchedulesDataSet)

                        ScheduleFillRead = True

                        ' Exit Function still runs the Finally block, so the wait cursor is reset
                        ' on success as well.
                        Exit Function

                    Catch objException As Exception
                        MsgBox(objException.Message, MsgBoxStyle.Critical, Text)
                    Finally
                        WaitCursor(False)
                    End Try

                    Exit For
                End If
            Next
        End If

    End Function

    ' User Interface

    Private Sub MonthView_Load( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs _
        ) Handles MyBase.Load

        ' The control must sit on an Appointments form; CType throws an InvalidCastException
        ' otherwise.
        mobjAppointments = CType(Me.ParentForm, Appointments)
        mobjSchedulesDataSets = New ArrayList

        mobjContextMenu = New ContextMenu()

        ' The order of these Add calls, separators included, fixes the indexes in MenuIndex.
        mobjContextMenu.MenuItems.Add(New MenuItem("Copy day", New EventHandler(AddressOf mnuCopyDay)))
        mobjContextMenu.MenuItems.Add(New MenuItem("Copy week", New EventHandler(AddressOf mnuCopyWeek)))

        mobjContextMenu.MenuItems.Add("-")

        mobjContextMenu.MenuItems.Add(New MenuItem("Paste day", New EventHandler(AddressOf mnuPasteDay)))
        mobjContextMenu.MenuItems.Add(New MenuItem("Paste week", New EventHandler(AddressOf mnuPasteWeek)))

        mobjContextMenu.MenuItems.Add("-")

        mobjContextMenu.MenuItems.Add(New MenuItem("Paste from (Sun)", New EventHandler(AddressOf mnuPasteFrom)))
        mobjContextMenu.MenuItems.Add(New MenuItem("Paste to", New EventHandler(AddressOf mnuPasteTo)))

        mobjContextMenu.MenuItems.Add("-")

        mobjContextMenu.MenuItems.Add(New MenuItem("Edit", New EventHandler(AddressOf mnuEdit)))

        mobjContextMenu.MenuItems.Add("-")

        mobjContextMenu.MenuItems.Add(New MenuItem("Clear", New EventHandler(AddressOf mnuClear)))

        mobjContextMenu.MenuItems.Add("-")

        mobjContextMenu.MenuItems.Add(New MenuItem("Block", New EventHandler(AddressOf mnuBlock)))
        mobjContextMenu.MenuItems.Add(New MenuItem("Unblock", New EventHandler(AddressOf mnuUnBlock)))

        ' All paste items start disabled until a copy command enables one.
        EnableMenu(MenuIndex.Nop)

    End Sub

    ''' <summary>
    ''' Recomputes cell size from pnlMain's client area and lines the weekday labels up with the
    ''' columns.
    ''' </summary>
    Private Sub MonthView_Resize( _
           ByVal sender As Object, _
           ByVal e As System.EventArgs _
       ) Handles MyBase.Resize

        ' Seven columns share the width left after 3-pixel margins on both sides and six 3-pixel
        ' gaps. Example: a 745-pixel client width gives (745 − 24) / 7 = 103, rounded when stored
        ' in the Integer.
        mintWidth = (pnlMain.ClientSize.Width - InsetGrid * 2 - 3 * 6) / 7
        mintWidth = IIf(mintWidth > 0, mintWidth, 0)
        ' Six rows share the height left after 26 pixels of top inset and margin and five 3-pixel
        ' gaps; a 539-pixel height gives (539 − 41) / 6 = 83.
        mintHeight = (pnlMain.ClientSize.Height - 26 - 3 * 5) / 6

        ' Set label to new size

        lblSun.Width = mintWidth
        lblMon.Width = mintWidth
        lblTue.Width = mintWidth
        lblWed.Width = mintWidth
        lblThu.Width = mintWidth
        lblFri.Width = mintWidth
        lblSat.Width = mintWidth

        ' Label lefts match the x positions PaintGrid uses for each column.
        lblSun.Left = InsetGrid
        lblMon.Left = InsetGrid + (1 * (mintWidth + SpaceGrid))
        lblTue.Left = InsetGrid + (2 * (mintWidth + SpaceGrid))
        lblWed.Left = InsetGrid + (3 * (mintWidth + SpaceGrid))
        lblThu.Left = InsetGrid + (4 * (mintWidth + SpaceGrid))
        lblFri.Left = InsetGrid + (5 * (mintWidth + SpaceGrid))
        lblSat.Left = InsetGrid + (6 * (mintWidth + SpaceGrid))

    End Sub

    ''' <summary>
    ''' Maps the press to a day of the displayed month, stores it as the parent's _Date, and
    ''' attaches the context menu only for a valid day with month data loaded.
    ''' </summary>
    Private Sub pnlMain_MouseDown( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs _
        ) Handles pnlMain.MouseDown

        Dim intDay As Integer

        ' Cleared first so a press outside the month's days gets no menu.
        Me.ContextMenu = Nothing

        ' Check for a valid day of the week

        intDay = (Int((e.Y - InsetGridTop) / (mintHeight + SpaceGrid)) * 7 + _
            Int((e.X - 3) / (mintWidth + SpaceGrid))) - _
            mdtmDate.AddDays(-mdtmDate.Day + 1).DayOfWeek

        ' intDay is the cell index minus the 1st's weekday, a zero-based day. Example with 100 by
        ' 80 cells: a press at (250, 120) is row Int(97 / 83) = 1 and column Int(247 / 103) = 2,
        ' index 9; in a month starting on Wednesday that is day 6, the 7th. Presses in a 3-pixel
        ' gap count toward the cell to the left or above.
        If intDay >= 0 And intDay < Date.DaysInMonth(mdtmDate.Year, mdtmDate.Month) Then
            If mobjProviderDataSet Is Nothing Then
            Else
                Me.ContextMenu = mobjContextMenu
            End If
            ' The 1st plus intDay, keeping the time of day of mdtmDate.
            mobjAppointments._Date = mdtmDate.AddDays(-mdtmDate.Day + 1).AddDays(intDay)
            mblnValidMouseDown = True
        Else
            mblnValidMouseDown = False
        End If

    End Sub

    ''' <summary>
    ''' Redraws from cached data only, with no service call; PaintSchedule runs before the fill loop
    ''' because it sets mintTimeScale.
    ''' </summary>
    Private Sub pnlMain_Paint( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.PaintEventArgs _
        ) Handles pnlMain.Paint

        PaintGrid()
        PaintDays()
        PaintSchedule()

        For Each objSchedulesDataSet As HeroClass.SchedulesDataSet In mobjSchedulesDataSets
            PaintFill(objSchedulesDataSet)
        Next

    End Sub

    Private Sub pnlMain_DoubleClick( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs _
        ) Handles pnlMain.DoubleClick

        ' Acts only when the preceding mouse-down hit a day, switching the parent's SelectedIndex
        ' to 0.
        If mblnValidMouseDown Then
            mobjAppointments.SelectedIndex = 0
        End If

    End Sub

    ' Interfaces

    Private Property DataSet() As System.Data.DataSet Implements HeroClass._Interface.IData.DataSet
        Get
            ' The getter only resets mdtmDate to the #12/30/1899# marker and returns Nothing; the
            ' next PaintDays then sees a month change and reloads the month through ClearGrid.
            mdtmDate = #12/30/1899#
        End Get
        Set(ByVal Value As System.Data.DataSet)
            ' On showing calendar, control is loaded with data
            '   for refresh purposes
            If Not mobjAppointments Is Nothing Then
                ' The setter repaints only while the parent's SelectedIndex is 1, and only after
                ' MonthView_Load has set mobjAppointments.
                If mobjAppointments.SelectedIndex = 1 Then
                    PaintDays()
                End If
            End If
        End Set
    End Property

    Private Sub Clear() Implements HeroClass._Interface.IData.Clear
    End Sub

    Private Sub LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements HeroClass._Interface.IData.LoadDataSet
    End Sub

    ''' <summary>
    ''' Advances the fill sweep one day per tick: forward from the start day to the end of the
    ''' month, then backward from the day before the start until the month is left. Example in a
    ''' 30-day month starting on the 28th: 28, 29, 30, 27, 26 … 1, then stop.
    ''' </summary>
    Private Sub objTimer_Tick( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs _
        ) Handles objTimer.Tick

        ' Stopped during the fetch so no tick fires while ScheduleFillRead is reading or showing
        ' an error; it is restarted only after a successful step.
        objTimer.Stop()

        If ScheduleFillRead() Then
            ' Once below the start day the sweep keeps going backward.
            If mdtmFillDate < mdtmFillBegDate Then
                mdtmFillDate = mdtmFillDate.AddDays(-1)
            ElseIf mdtmFillDate.Day < Date.DaysInMonth(mdtmDate.Year, mdtmDate.Month) Then
                mdtmFillDate = mdtmFillDate.AddDays(1)
            Else
                ' After the last day of the month the sweep jumps to the day before the start;
                ' when the start was the 1st that day lies in the previous month and the sweep
                ' ends.
                mdtmFillDate = mdtmFillBegDate.AddDays(-1)
            End If
            ' Leaving the month in either direction ends the sweep; a False result from
            ' ScheduleFillRead also ends it, since the timer is not restarted.
            If mdtmFillDate.Month <> mdtmFillBegDate.Month Then
            Else
                objTimer.Start()
            End If
        End If

    End Sub

    ' Context Menu

    Private Sub EnableMenu(ByVal intIndex As Integer)

        ' Disables all four paste items and enables only the one passed in, so a new copy replaces
        ' any pending paste; Edit, Clear, Block and Unblock pass Nop, which enables none.
        mobjContextMenu.MenuItems(MenuIndex.PasteDay).Enabled = False
        mobjContextMenu.MenuItems(MenuIndex.PasteWeek).Enabled = False
        mobjContextMenu.MenuItems(MenuIndex.PasteFrom).Enabled = False
        mobjContextMenu.MenuItems(MenuIndex.PasteTo).Enabled = False

        If intIndex <> MenuIndex.Nop Then
            mobjContextMenu.MenuItems(intIndex).Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Remembers the current day as the copy source and enables only Paste day.
    ''' </summary>
    Private Sub mnuCopyDay(ByVal sender As Object, ByVal e As System.EventArgs)

        EnableMenu(MenuIndex.PasteDay)

        mdtmCopyDate = mdtmDate

    End Sub

    ''' <summary>
    ''' Remembers the Sunday of the current week (DayOfWeek counts Sunday as 0, so a Wednesday moves
    ''' back 3 days) and enables Paste week and Paste from.
    ''' </summary>
    Private Sub mnuCopyWeek(ByVal sender As Object, ByVal e As System.EventArgs)

        EnableMenu(MenuIndex.PasteWeek)

        mobjContextMenu.MenuItems(MenuIndex.PasteFrom).Enabled = True

        mdtmCopyDate = mdtmDate.AddDays(-mdtmDate.DayOfWeek)

    End Sub

    Private Sub mnuPasteDay(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Skipped when target and source are the same day, because the clear would delete the
        ' source before it is copied. Clearing first leaves only the copied schedules on the
        ' target, and Paste day stays enabled for further pastes.
        If mdtmDate.Date <> mdtmCopyDate.Date Then
            ProviderScheduleClear(mdtmDate, 1)
            ProviderScheduleCopy(mdtmCopyDate, mdtmDate, 1)
        End If

    End Sub

    Private Sub mnuPasteWeek(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim dtmDate As Date

        ' The target is the Sunday of the current week, matching the Sunday stored by Copy week.
        dtmDate = mdtmDate.AddDays(-mdtmDate.DayOfWeek)
        If dtmDate.Date <> mdtmCopyDate.Date Then
            ProviderScheduleClear(dtmDate, 7)
            ProviderScheduleCopy(mdtmCopyDate, dtmDate, 7)
        End If

    End Sub

    ''' <summary>
    ''' Only Copy week enables this item; it stores the Sunday of the current week as the range
    ''' start and enables Paste to.
    ''' </summary>
    Private Sub mnuPasteFrom(ByVal sender As Object, ByVal e As System.EventArgs)

        mobjContextMenu.MenuItems(MenuIndex.PasteTo).Enabled = True

        mdtmFromDate = mdtmDate.AddDays(-mdtmDate.DayOfWeek)

    End Sub

    Private Sub mnuPasteTo(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim intDays As Integer
        Dim intIndex As Integer
        Dim intCopyRange As Integer

        ' Paste to works once per Paste from.
        mobjContextMenu.MenuItems(MenuIndex.PasteTo).Enabled = False

        ' Days from the start Sunday through the current day inclusive: the Tuesday one week after
        ' it gives 9 + 1 = 10. A current day before the start gives 0 or less, and nothing is
        ' pasted.
        intDays = mdtmDate.Subtract(mdtmFromDate).Days + 1
        If intDays > 0 Then
            ' Each chunk of 7 days is cleared and the copied week pasted into it, the last one
            ' shortened; the copied week itself is left as it is. Example: 17 days paste 7, 7 and
            ' 3 days.
            While intIndex < intDays
                intCopyRange = 7
                If intDays - intIndex < 7 Then
                    intCopyRange = intDays - intIndex
                End If
                If mdtmFromDate.Date <> mdtmCopyDate.Date Then
                    ProviderScheduleClear(mdtmFromDate, intCopyRange)
                    ' Refresh is off per chunk; the parent form refreshes once after the loop.
                    ProviderScheduleCopy(mdtmCopyDate, mdtmFromDate, intCopyRange, False)
                End If
                intIndex = intIndex + 7
                mdtmFromDate = mdtmFromDate.AddDays(7)
            End While


            CType(ParentForm, HeroClass._Interface.IRecord).Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Cancels any pending paste, opens the Provider form on a copy of the parent's provider data,
    ''' then sets its EditScheduleDate to the current day.
    ''' </summary>
    Private Sub mnuEdit(ByVal sender As Object, ByVal e As System.EventArgs)

        EnableMenu(MenuIndex.Nop)

        Dim objProvider As New Provider

        LoadForm(objProvider, mobjAppointments.ProviderDataSet.Copy)

        objProvider.EditScheduleDate = mdtmDate

    End Sub

    ''' <summary>
    ''' Deletes the current day's schedules and refreshes the parent form, cancelling any pending
    ''' paste.
    ''' </summary>
    Private Sub mnuClear(ByVal sender As Object, ByVal e As System.EventArgs)

        EnableMenu(MenuIndex.Nop)

        ProviderScheduleClear(mdtmDate, 1)

        CType(ParentForm, HeroClass._Interface.IRecord).Refresh()

    End Sub

    ''' <summary>
    ''' Blocks the current day's schedules through ProviderScheduleBlock.
    ''' </summary>
    Private Sub mnuBlock(ByVal sender As Object, ByVal e As System.EventArgs)

        EnableMenu(MenuIndex.Nop)

        ProviderScheduleBlock(mdtmDate, 1, True)

    End Sub

    ''' <summary>
    ''' Unblocks the current day's schedules through ProviderScheduleBlock.
    ''' </summary>
    Private Sub mnuUnBlock(ByVal sender As Object, ByVal e As System.EventArgs)

        EnableMenu(MenuIndex.Nop)

        ProviderScheduleBlock(mdtmDate, 1, False)

    End Sub

    ''' <summary>
    ''' Sets Blocked and Description on every schedule in the range, writes them and refreshes the
    ''' parent. Blocking asks for a description through the Block dialog; unblocking leaves
    ''' strDescription unassigned, so Description becomes Nothing.
    ''' </summary>
    Private Sub ProviderScheduleBlock(ByVal dtmDate As Date, ByVal intRange As Integer, ByVal blnBlock As Boolean)

        Dim intMaxDuration As Integer
        Dim dtmCurSchedule As Date
        Dim intMinutes As Integer
        Dim objProviderSchedule As ProviderDataSet.Schedule
        Dim objProviderDataSet As ProviderDataSet
        Dim objBlock As Block
        Dim strDescription As String

        objProviderDataSet = ScheduleRead(dtmDate, dtmDate.AddDays(intRange))

        ' A day with no schedule gets one new schedule so there is something to mark blocked; its
        ' length is the longest day span of the loaded month, measured as in PaintSchedule.
        If blnBlock And objProviderDataSet.Schedules.Count = 0 Then
            dtmCurSchedule = #12/30/1899#

            For Each objTempProviderSchedule As ProviderDataSet.Schedule In mobjProviderDataSet.Schedules
                If dtmCurSchedule = #12/30/1899# Or _
                    objTempProviderSchedule.BegDate.Day <> dtmCurSchedule.Day Then
                    dtmCurSchedule = objTempProviderSchedule.BegDate
                End If
                intMinutes = (objTempProviderSchedule.EndDate.Subtract(dtmCurSchedule).Hours * 60 + _
                     objTempProviderSchedule.EndDate.Subtract(dtmCurSchedule).Minutes)
                If intMinutes > intMaxDuration Then
                    intMaxDuration = intMinutes
                End If
            Next

            ' Capped at 300 minutes and defaulting to 300 when the month has no spans. Example: a
            ' longest span of 540 becomes 300, one of 120 stays 120, and the new schedule then
            ' runs from one hour after dtmDate for that many minutes.
            If intMaxDuration = 0 Or intMaxDuration > 300 Then
                intMaxDuration = 300
            End If

            objProviderSchedule = objProviderDataSet.Schedules.NewSchedule
            objProviderSchedule.SetParentRow(objProviderDataSet.Providers.Item(0))
            objProviderDataSet.Schedules.AddSchedule(objProviderSchedule)
            objProviderSchedule.BegDate = dtmDate.AddHours(1)
            objProviderSchedule.EndDate = dtmDate.AddHours(1).AddMinutes(intMaxDuration)
            objProviderSchedule.Duration = intMaxDuration
            objProviderSchedule.DefaultDuration = intMaxDuration
            objProviderSchedule.OverBook = 100
        End If

        If blnBlock Then
            objBlock = New Block
            objBlock.ShowDialog()
            ' Read after the modal dialog closes and before it is disposed.
            strDescription = objBlock.Description
            objBlock.Dispose()
        End If

        For Each objProviderSchedule In objProviderDataSet.Schedules
            objProviderSchedule.Blocked = blnBlock
            objProviderSchedule.Description = strDescription
        Next

        ProviderScheduleWrite(objProviderDataSet)

        CType(ParentForm, HeroClass._Interface.IRecord).Refresh()

    End Sub

    ''' <summary>
    ''' Sets each schedule row's Deleted field for the range and writes them; it does not refresh,
    ''' so its callers do.
    ''' </summary>
    Private Sub ProviderScheduleClear(ByVal dtmDate As Date, ByVal intRange As Integer)

        Dim objProviderDataSet As ProviderDataSet

        objProviderDataSet = ScheduleRead(dtmDate, dtmDate.AddDays(intRange))
        For Each objProviderSchedule As ProviderDataSet.Schedule In objProviderDataSet.Schedules
            objProviderSchedule.Deleted = True
        Next

        ProviderScheduleWrite(objProviderDataSet)

    End Sub

    ''' <summary>
    ''' Copies intRange days of schedules starting at dtmCopyDate onto dtmDate by shifting every
    ''' BegDate and EndDate by the whole-day difference. Example: copying a week onto the Sunday two
    ''' weeks later shifts every row by 14 days; a target before the source gives a negative shift.
    ''' </summary>
    Private Sub ProviderScheduleCopy(ByVal dtmCopyDate As Date, ByVal dtmDate As Date, ByVal intRange As Integer, Optional ByVal blnRefresh As Boolean = True)

        Dim intDays As Integer
        Dim objProviderDataSet As ProviderDataSet

        intDays = dtmDate.Subtract(dtmCopyDate).Days
        objProviderDataSet = ScheduleRead(dtmCopyDate, dtmCopyDate.AddDays(intRange))
        For Each objProviderSchedule As ProviderDataSet.Schedule In objProviderDataSet.Schedules
            ' The copy is a new schedule: the read gave it the source's key, which its type rows follow.
            objProviderSchedule.ScheduleId = -objProviderSchedule.ScheduleId
            objProviderSchedule.BegDate = objProviderSchedule.BegDate.AddDays(intDays)
            objProviderSchedule.EndDate = objProviderSchedule.EndDate.AddDays(intDays)
        Next

        ProviderScheduleWrite(objProviderDataSet)

        If blnRefresh Then
            CType(Me.ParentForm, _Interface.IRecord).Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Reads the full provider record fresh through a copy of the parent's data set, merges the
    ''' changed schedule rows into it and writes the whole result back. DataSet.Merge matches rows
    ''' by primary key where one is defined, updating matching rows and adding the others, such as
    ''' copies with a negated ScheduleId.
    ''' </summary>
    Private Sub ProviderScheduleWrite(ByVal objInProviderDataSet As HeroClass.ProviderDataSet)

        Dim objProviderDataSet As HeroClass.ProviderDataSet
        Dim objOutDataSet As System.Data.DataSet

        WaitCursor(True)

        objProviderDataSet = CType(mobjAppointments.ProviderDataSet.Copy, ProviderDataSet)
        objProviderDataSet.Providers(0).ModifyRead = "Provider"

        objOutDataSet = ReadExecute(False, DataSets.App.provider, objProviderDataSet, DataSets.App.provider, HeroClass.Operation.app.Read, ParentForm.Text, "")
        objOutDataSet.Merge(CType(objInProviderDataSet, System.Data.DataSet))

        WriteExecute( _
            DataSets.App.provider, _
            objOutDataSet, _
            ParentForm, _
            Nothing, _
            objOutDataSet, _
            False, _
            Nothing, _
            HeroClass.Operation.app.Write, _
            True, _
            0, _
            Nothing, _
            False _
        )
        WaitCursor(False)

    End Sub

End Class
