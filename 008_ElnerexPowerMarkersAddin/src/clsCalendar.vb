' Sorts dates into day, week, month, quarter, year and fiscal period buckets relative to a "today"
' that each instance fixes on first read. Every boundary is a Static local set on its first read
' and then frozen for the instance. They chain outward from Today: Yesterday and Tomorrow,
' WeekStart, MonthStart, then QuarterStart and YearStart, then FYearStart and from it
' FQuarterStart. The fiscal start comes from options parsed out of a resource string into three
' parallel arrays. Utilities.o_Options.FYearIndex picks the option, so FYearHighestIndex must run
' before the first fiscal boundary is read while options exist. Each period test uses half-open
' ranges from one start to the next; the IsInX tests use inclusive windows.
Option Strict On
Option Explicit On

''' <summary>
''' Static locals in instance members are kept per instance, so two instances first read on either
''' side of midnight hold different Today values and different derived boundaries.
''' </summary>
Friend Class clsCalendar

    ' Calendar
    ' Constants
    ' ---------
    '   These point to days months and quarters in relation to the current date

    ' The literal values are the offsets from Today to the YearStart, MonthStart, etc.

    Private Const N_NullDateYear As Integer = 1899
    ''' <summary>
    ''' Also serves as the upper limit (12) when fiscal start months are validated in
    ''' FYearHighestIndex, so changing it changes that check too.
    ''' </summary>
    Private Const N_NullDateMonth As Integer = 12
    Private Const N_NullDateDay As Integer = 30

    ''' <summary>
    ''' Every quarter step, calendar and fiscal, uses this: L1 is minus 3 months, N1 plus 3 and N2
    ''' plus 6.
    ''' </summary>
    Private Const N_MonthsInQuarter As Integer = 3

#Region "Week Calcs"

    ' Rules for defining weeks

    ' Weeks always start on monday in Power Markers as this makes the basing functions easier.
    ' Consequently we only need to know the offset from Today to each day in the week

    Private i_WeekStartDay As Integer() = New Integer() {-6, 0, -1, -2, -3, -4, -5}

    ' Notes:
    ' 1) Index is based on the Weekday value from Today, starting from monday (weekday 2)
    ' 2) This takes the implicit assumption that weeks always start on monday. However it would be a fairly 
    '    simple matter to specify week start as sunday or monday in options and assign the correct index here.
    ' 3) Week calculations return the first date of the week defined

#End Region

#Region "Month Calcs"


    ''' <summary>
    ''' Indexed by Today.Month (1 to 12); element 0 is never read. Each value is the first month of
    ''' that calendar quarter, e.g. month 8 gives 7, so QuarterStart moves back one month to 1 July.
    ''' </summary>
    Private i_QuarterMonths As Integer() = New Integer() {0, 1, 1, 1, 4, 4, 4, 7, 7, 7, 10, 10, 10}

    ' Notes:
    ' Index is based on Todays month of the year. Doing it this way just means we do not have to test or
    ' calculate anything to then calc the quarter start - so a little but slightly faster.

#End Region

#Region "Dump() Addin debugging function"

    ''' <summary>
    ''' Reading each property here runs its one-time Static initialiser, so an early call fixes
    ''' every boundary for this instance, including the fiscal ones, which read the option arrays.
    ''' </summary>
    Friend Function Dump(ByVal s_Caption As String) As String
        Dump = Utilities.f_Format("clsCalendar() %1%", s_Caption, "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        Dump = Dump & Utilities.f_Format("%n%MonthsInQuarter = %1%", N_MonthsInQuarter.ToString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%Yesterday = %1%", Yesterday.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%Today = %1%", Today.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%Tomorrow = %1%", Tomorrow.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%WeekL1Start = %1%", WeekL1Start.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%WeekStart = %1%", WeekStart.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%WeekN1Start = %1%", WeekN1Start.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%WeekN2Start = %1%", WeekN2Start.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%MonthL1Start = %1%", MonthL1Start.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%MonthStart = %1%", MonthStart.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%MonthN1Start = %1%", MonthN1Start.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%MonthN2Start = %1%", MonthN2Start.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%QuarterL1Start = %1%", QuarterL1Start.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%QuarterStart = %1%", QuarterStart.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%QuarterN1Start = %1%", QuarterN1Start.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%QuarterN2Start = %1%", QuarterN2Start.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        ' Printing the fiscal quarter lines before the fiscal year lines does not change any
        ' value, because FQuarterStart itself reads FYearStart first.
        Dump = Dump & Utilities.f_Format("%n%FQuarterL1Start = %1%", FQuarterL1Start.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%FQuarterStart = %1%", FQuarterStart.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%FQuarterN1Start = %1%", FQuarterN1Start.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%FQuarterN2Start = %1%", FQuarterN2Start.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%YearL1Start = %1%", YearL1Start.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%YearStart = %1%", YearStart.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%YearN1Start = %1%", YearN1Start.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%YearN2Start = %1%", YearN2Start.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%FYearL1Start = %1%", FYearL1Start.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%FYearStart = %1%", FYearStart.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%FYearN1Start = %1%", FYearN1Start.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Dump = Dump & Utilities.f_Format("%n%FYearN2Start = %1%", FYearN2Start.ToShortDateString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

    End Function

#End Region


#Region "Fiscal Year environment"

    ' This functionality depends on a literal value placed on the English language resource file
    ' An options list is "parsed" from the T_frmOptions_FY_Picklist, the options are added to this class as literal text
    ' in arrays with each of the options retrievable via the class indexer.

    Private i__FYearCount As Integer = 0             ' Number of fiscal year options parsed from literal text

    ''' <summary>
    ''' The three arrays are parallel: one index describes one option, and each holds i__FYearCount
    ''' elements after parsing.
    ''' </summary>
    Private s__FYearNames() As String                ' Names of each Fiscal Year option parsed from literal text
    Private i__FYearDays() As Integer                ' Start Day of the Fiscal Year option parsed from literal text
    Private i__FYearMonths() As Integer              ' Start Month of the Fiscal Year option parsed from literal text

    ''' <summary>
    ''' Returns i__FYearCount - 1, or -1 when nothing was parsed. Parsing runs only while the count
    ''' is 0, so text that yields no complete group is parsed again on every read.
    ''' </summary>
    Friend ReadOnly Property FYearHighestIndex() As Integer
        Get
            ' Parse the literal text into three arrays containing FYear Names, StartDay and StartMonth

            'Note: We parse the options once only - i.e. on first call, assuming the options are not going to change
            '      on the fly after the initial startup - if they are changed then we would need to be notified of 
            '      that change with a flag and re-parse the options when flooded with the new value.

            If i__FYearCount = 0 Then
                Dim s_FYTextList As String
                Dim i_Finger As Integer
                Dim s_FYO_Field() As String

                ' The resource text is passed through Utilities.f_Format before being split on "|"
                ' into flat fields.
                s_FYTextList = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_frmOptions_FY_Picklist, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
                s_FYO_Field = s_FYTextList.Split(CChar("|"))

                ' The count is 0 whenever this runs, so the arrays are cleared and each ReDim
                ' Preserve below grows them from a single element.
                s__FYearNames = Nothing
                i__FYearDays = Nothing
                i__FYearMonths = Nothing

                ' The bound Length - 4 reads only complete groups of four. Nine fields give
                ' i_Finger 0 and 4, so two options, and the ninth field is dropped. Fewer than
                ' four fields skip the loop. The fourth field of each group (i_Finger + 3) is
                ' never read.
                For i_Finger = 0 To s_FYO_Field.Length - 4 Step 4
                    ' Each option grows all three arrays by one element while keeping the earlier
                    ' entries.
                    ReDim Preserve s__FYearNames(i__FYearCount)
                    ReDim Preserve i__FYearDays(i__FYearCount)
                    ReDim Preserve i__FYearMonths(i__FYearCount)

                    ' Field order in each group is name, then start month, then start day.
                    s__FYearNames(i__FYearCount) = s_FYO_Field(i_Finger + 0)
                    ' A non-numeric month or one outside 1 to 12 falls back to 1.
                    i__FYearMonths(i__FYearCount) = f_ToInt(s_FYO_Field(i_Finger + 1), 1, clsCalendar.N_NullDateMonth)
                    ' The day is checked only against 1 to 31, not against its month, so month 2
                    ' with day 31 is accepted and f_FYearStart later rolls it forward into March.
                    i__FYearDays(i__FYearCount) = f_ToInt(s_FYO_Field(i_Finger + 2), 1, 31)

                    ' The count is incremented last, so it always equals the number of filled
                    ' elements.
                    i__FYearCount = i__FYearCount + 1
                Next i_Finger
            End If

            'Assignment to Get Result
            FYearHighestIndex = i__FYearCount - 1

        End Get
    End Property

    ''' <summary>
    ''' Returns i_Min as the fallback for text that is not numeric or is out of range. For example
    ''' ("0", 1, 12) gives 1, while ("7", 1, 12) gives 7.
    ''' </summary>
    Private Function f_ToInt(ByVal s_String As String, ByVal i_Min As Integer, ByVal i_Max As Integer) As Integer

        f_ToInt = i_Min
        If IsNumeric(s_String) Then
            Dim i_IntVal As Integer

            ' CInt rounds fractional text to the nearest even integer ("2.5" gives 2) and throws
            ' OverflowException for numbers beyond the Integer range.
            i_IntVal = CInt(s_String)
            If i_IntVal >= i_Min And i_IntVal <= i_Max Then f_ToInt = i_IntVal

        End If

    End Function

    ''' <summary>
    ''' With no options object the fiscal month is 1. Otherwise the arrays are indexed by FYearIndex
    ''' with no bounds check, so FYearHighestIndex must already have filled them and FYearIndex must
    ''' lie between 0 and FYearHighestIndex, or an exception follows.
    ''' </summary>
    Private Function f_FYearMonth() As Integer

        f_FYearMonth = 1
        If Not Utilities.o_Options Is Nothing Then f_FYearMonth = i__FYearMonths(Utilities.o_Options.FYearIndex)

    End Function

    ''' <summary>
    ''' Defaults to day 1, so with no options object the fiscal year starts on 1 January, the same
    ''' as the calendar year.
    ''' </summary>
    Private Function f_FYearDay() As Integer

        f_FYearDay = 1
        If Not Utilities.o_Options Is Nothing Then f_FYearDay = i__FYearDays(Utilities.o_Options.FYearIndex)

    End Function

    ''' <summary>
    ''' As the default indexer, this lets instance(i) return option names. The range check reads
    ''' FYearHighestIndex, which triggers parsing, so this can safely be the first member used.
    ''' </summary>
    Default Friend ReadOnly Property FYearName(ByVal i_Index As Integer) As String
        Get
            FYearName = "Out of range"
            ' AndAlso keeps the array from being indexed out of range. When the highest index is
            ' -1, every index returns "Out of range".
            If i_Index >= 0 AndAlso i_Index <= FYearHighestIndex Then FYearName = s__FYearNames(i_Index)
        End Get
    End Property

#End Region

#Region "Boundary Tests"

    Friend ReadOnly Property NullDate() As Date               ' A Date that generally cannot possibly be a real date
        Get
            ' Built once through DateSerial from the three constants and then reused.
            Static mo_NullDate As Date = DateSerial(N_NullDateYear, N_NullDateMonth, N_NullDateDay)
            NullDate = mo_NullDate
        End Get
    End Property

    Friend ReadOnly Property IsADate(ByVal d_Date As Date) As Boolean       ' Test whether a value is a date
        Get
            ' Only the exact NullDate value, time of day included, tests False.
            IsADate = d_Date <> NullDate
        End Get
    End Property

    Friend ReadOnly Property IsPastDay(ByVal d_Date As Date) As Boolean
        Get
            ' True only for dates strictly before yesterday's midnight, so any time yesterday is
            ' not a past day, unlike IsPast.
            IsPastDay = d_Date < Yesterday
        End Get
    End Property

    Friend ReadOnly Property IsPast(ByVal d_Date As Date) As Boolean
        Get
            ' True for anything before today's midnight, so 23:00 yesterday is past while 08:00
            ' today is not.
            IsPast = d_Date < Today
        End Get
    End Property

#End Region

#Region "Day Calcs"

    Friend ReadOnly Property Yesterday() As Date
        Get
            ' Derived from the frozen Today, so it stays one day before it for the life of the
            ' instance.
            Static md_Yesterday As Date = Today.AddDays(-1).Date
            Yesterday = md_Yesterday
        End Get
    End Property

    Friend ReadOnly Property IsYesterday(ByVal d_Date As Date) As Boolean
        Get
            ' This is exact equality with midnight, so a value carrying a time of day never
            ' matches. The same holds for IsToday and IsTomorrow.
            IsYesterday = d_Date = Yesterday
        End Get
    End Property

    Friend ReadOnly Property Today() As Date
        Get
            ' Use a standalone date variable so that it does not change after startup,
            ' then when users see the date it will definitely be today - unless they 
            ' actually change the value of today themselves, or use their time machine !

            Static md_Today As Date = Now.Date
            ' Every other boundary in the class derives from this value, so all of them share the
            ' one day captured on first read.
            Today = md_Today
        End Get
    End Property

    Friend ReadOnly Property IsToday(ByVal d_Date As Date) As Boolean
        Get
            IsToday = d_Date = Today
        End Get
    End Property

    Friend ReadOnly Property Tomorrow() As Date
        Get
            Static md_Tomorrow As Date = Today.AddDays(1).Date
            Tomorrow = md_Tomorrow
        End Get
    End Property

    Friend ReadOnly Property IsTomorrow(ByVal d_Date As Date) As Boolean
        Get
            IsTomorrow = d_Date = Tomorrow
        End Get
    End Property

    Friend ReadOnly Property IsFuture(ByVal d_Date As Date) As Boolean
        Get
            ' Any time later today is above today's midnight, so today 09:00 counts as future.
            IsFuture = d_Date > Today
        End Get
    End Property

    Friend ReadOnly Property IsFutureDay(ByVal d_Date As Date) As Boolean
        Get
            ' Compares with tomorrow's midnight: tomorrow 00:00 gives False, but tomorrow 12:00
            ' gives True.
            IsFutureDay = d_Date > Tomorrow
        End Get
    End Property

    ''' <summary>
    ''' Holds a one-slot cache of the last span and its boundary, starting at 3, recomputed only
    ''' when the span changes; alternating spans recompute each call. Because .Date drops fractions,
    ''' a span of 2.5 reaches noon two days on and truncates to two days on.
    ''' </summary>
    Friend ReadOnly Property IsInXDays(ByVal d_Date As Date, ByVal i_Span As Double) As Boolean
        Get
            Static mi_Span As Double = 3
            Static md_Span As Date = Today.AddDays(mi_Span).Date

            ' In days 
            ' Input is (+ve and future) or (-ve and historical), else it is today

            If i_Span <> mi_Span Then
                mi_Span = i_Span
                md_Span = Today.AddDays(mi_Span).Date
            End If

            ' mi_Span was just synced with i_Span, so both branch tests see the same value. With
            ' span 3 and Today a Monday, Monday through Thursday inclusive match. And evaluates
            ' both sides.
            If mi_Span > 0 Then
                IsInXDays = d_Date >= Today And d_Date <= md_Span
            ElseIf i_Span < 0 Then
                ' With span -2 the window runs from two days back through Today, both ends
                ' inclusive.
                IsInXDays = d_Date <= Today And d_Date >= md_Span
            Else
                ' A span of 0 reduces to the exact-equality IsToday test.
                IsInXDays = IsToday(d_Date)
            End If

        End Get
    End Property

#End Region

#Region "Calendar Week Calcs"

    Private ReadOnly Property WeekL1Start() As Date
        Get
            ' Each initialiser reads the boundary it depends on, so it does not matter which week
            ' property is read first.
            Static md_WeekL1Start As Date = WeekStart.AddDays(-7).Date
            WeekL1Start = md_WeekL1Start
        End Get
    End Property

    Private ReadOnly Property WeekStart() As Date
        Get
            ' DayOfWeek runs from Sunday = 0 to Saturday = 6, and the array gives the days back to
            ' Monday. Wednesday (3) maps to -2, landing on Monday. Sunday (0) maps to -6, so
            ' Sunday belongs to the week that began the previous Monday.
            Static md_WeekStart As Date = Today.AddDays(i_WeekStartDay(CInt(Today.DayOfWeek))).Date
            WeekStart = md_WeekStart
        End Get
    End Property

    Private ReadOnly Property WeekN1Start() As Date
        Get
            Static md_WeekN1Start As Date = WeekStart.AddDays(7).Date
            WeekN1Start = md_WeekN1Start
        End Get
    End Property

    Private ReadOnly Property WeekN2Start() As Date
        Get
            Static md_WeekN2Start As Date = WeekStart.AddDays(14).Date
            WeekN2Start = md_WeekN2Start
        End Get
    End Property

    ''' <summary>
    ''' The five week tests split the timeline at shared boundaries: below L1, L1 to Start, Start to
    ''' N1, N1 to N2, and N2 onward. Every date therefore falls in exactly one of them.
    ''' </summary>
    Friend ReadOnly Property IsPastWeek(ByVal d_Date As Date) As Boolean
        Get
            IsPastWeek = d_Date < WeekL1Start
        End Get
    End Property

    Friend ReadOnly Property IsLastWeek(ByVal d_Date As Date) As Boolean
        Get
            IsLastWeek = d_Date >= WeekL1Start AndAlso d_Date < WeekStart
        End Get
    End Property

    Friend ReadOnly Property IsThisWeek(ByVal d_Date As Date) As Boolean
        Get
            IsThisWeek = d_Date >= WeekStart AndAlso d_Date < WeekN1Start
        End Get
    End Property

    Friend ReadOnly Property IsNextWeek(ByVal d_Date As Date) As Boolean
        Get
            IsNextWeek = d_Date >= WeekN1Start AndAlso d_Date < WeekN2Start
        End Get
    End Property

    Friend ReadOnly Property IsFutureWeek(ByVal d_Date As Date) As Boolean
        Get
            IsFutureWeek = d_Date >= WeekN2Start
        End Get
    End Property

#End Region

#Region "Calendar Month Calcs"

    Private ReadOnly Property MonthL1Start() As Date
        Get
            ' MonthStart is always the 1st, so AddMonths never clamps to a month end and L1, N1
            ' and N2 are always 1sts as well.
            Static md_MonthL1Start As Date = MonthStart.AddMonths(-1).Date
            MonthL1Start = md_MonthL1Start
        End Get
    End Property

    Private ReadOnly Property MonthStart() As Date
        Get
            ' Moves back to the 1st of the month: on the 17th, AddDays(-16) lands on the 1st.
            Static md_MonthStart As Date = Today.AddDays(1 - Today.Day).Date
            MonthStart = md_MonthStart
        End Get
    End Property

    Private ReadOnly Property MonthN1Start() As Date
        Get
            Static md_MonthN1Start As Date = MonthStart.AddMonths(1).Date
            MonthN1Start = md_MonthN1Start
        End Get
    End Property

    Private ReadOnly Property MonthN2Start() As Date
        Get
            Static md_MonthN2Start As Date = MonthStart.AddMonths(2).Date
            MonthN2Start = md_MonthN2Start
        End Get
    End Property

    Friend ReadOnly Property IsPastMonth(ByVal d_Date As Date) As Boolean
        Get
            IsPastMonth = d_Date < MonthL1Start
        End Get
    End Property

    Friend ReadOnly Property IsLastMonth(ByVal d_Date As Date) As Boolean
        Get
            IsLastMonth = d_Date >= MonthL1Start AndAlso d_Date < MonthStart
        End Get
    End Property

    Friend ReadOnly Property IsThisMonth(ByVal d_Date As Date) As Boolean
        Get
            IsThisMonth = d_Date >= MonthStart AndAlso d_Date < MonthN1Start
        End Get
    End Property

    Friend ReadOnly Property IsNextMonth(ByVal d_Date As Date) As Boolean
        Get
            IsNextMonth = d_Date >= MonthN1Start AndAlso d_Date < MonthN2Start
        End Get
    End Property

    Friend ReadOnly Property IsFutureMonth(ByVal d_Date As Date) As Boolean
        Get
            IsFutureMonth = d_Date >= MonthN2Start
        End Get
    End Property

    ''' <summary>
    ''' Keeps the same one-slot span cache as IsInXDays. AddMonths clamps to the month end, so from
    ''' 31 January a span of 1 ends on 28 or 29 February.
    ''' </summary>
    Friend ReadOnly Property IsInXMonths(ByVal d_Date As Date, ByVal i_Span As Integer) As Boolean
        Get
            Static mi_Span As Integer = 3
            Static md_Span As Date = Today.AddMonths(mi_Span).Date

            ' In months
            ' Input is (+ve and future) or (-ve and historical), else it is today

            If i_Span <> mi_Span Then
                mi_Span = i_Span
                md_Span = Today.AddMonths(mi_Span).Date
            End If

            If mi_Span > 0 Then
                ' The window includes both Today and the boundary date. And evaluates both sides.
                IsInXMonths = d_Date >= Today And d_Date <= md_Span
            ElseIf i_Span < 0 Then
                IsInXMonths = d_Date <= Today And d_Date >= md_Span
            Else
                IsInXMonths = IsToday(d_Date)
            End If

        End Get
    End Property

#End Region

#Region "Calendar Quarter Calcs"

    Private ReadOnly Property QuarterL1Start() As Date
        Get
            ' From a QuarterStart of 1 January this gives 1 October of the previous year.
            Static md_QuarterL1Start As Date = QuarterStart.AddMonths(-N_MonthsInQuarter).Date
            QuarterL1Start = md_QuarterL1Start
        End Get
    End Property

    Private ReadOnly Property QuarterStart() As Date
        Get
            ' Goes to the 1st of the month, then shifts by (quarter month - month). In month 11
            ' the table gives 10, so AddMonths(-1) reaches 1 October. In month 1 the shift is 0.
            Static md_QuarterStart As Date = Today.AddDays(1 - Today.Day).AddMonths(i_QuarterMonths(Today.Month) - Today.Month)
            QuarterStart = md_QuarterStart
        End Get
    End Property

    Private ReadOnly Property QuarterN1Start() As Date
        Get
            Static md_QuarterN1Start As Date = QuarterStart.AddMonths(N_MonthsInQuarter).Date
            QuarterN1Start = md_QuarterN1Start
        End Get
    End Property

    Private ReadOnly Property QuarterN2Start() As Date
        Get
            ' Two quarters ahead, six months after QuarterStart.
            Static md_QuarterN2Start As Date = QuarterStart.AddMonths(N_MonthsInQuarter + N_MonthsInQuarter).Date
            QuarterN2Start = md_QuarterN2Start
        End Get
    End Property

    Friend ReadOnly Property IsPastQuarter(ByVal d_Date As Date) As Boolean
        Get
            ' Like the week tests, the five quarter tests partition the timeline, so each date
            ' matches exactly one.
            IsPastQuarter = d_Date < QuarterL1Start
        End Get
    End Property

    Friend ReadOnly Property IsLastQuarter(ByVal d_Date As Date) As Boolean
        Get
            IsLastQuarter = d_Date >= QuarterL1Start AndAlso d_Date < QuarterStart
        End Get
    End Property

    Friend ReadOnly Property IsThisQuarter(ByVal d_Date As Date) As Boolean
        Get
            IsThisQuarter = d_Date >= QuarterStart AndAlso d_Date < QuarterN1Start
        End Get
    End Property

    Friend ReadOnly Property IsNextQuarter(ByVal d_Date As Date) As Boolean
        Get
            IsNextQuarter = d_Date >= QuarterN1Start AndAlso d_Date < QuarterN2Start
        End Get
    End Property

    Friend ReadOnly Property IsFutureQuarter(ByVal d_Date As Date) As Boolean
        Get
            IsFutureQuarter = d_Date >= QuarterN2Start
        End Get
    End Property

#End Region

#Region "Calendar Year Calcs"

    Private ReadOnly Property YearL1Start() As Date
        Get
            ' YearStart is always 1 January, so AddYears never meets a 29 February here.
            Static md_YearL1Start As Date = YearStart.AddYears(-1).Date
            YearL1Start = md_YearL1Start
        End Get
    End Property

    Private ReadOnly Property YearStart() As Date
        Get
            ' Starts from MonthStart so the day is already 1. From 1 May (month 5), AddMonths(-4)
            ' gives 1 January.
            Static md_YearStart As Date = Me.MonthStart.AddMonths(1 - MonthStart.Month).Date
            YearStart = md_YearStart
        End Get
    End Property

    Private ReadOnly Property YearN1Start() As Date
        Get
            Static md_YearN1Start As Date = YearStart.AddYears(1).Date
            YearN1Start = md_YearN1Start
        End Get
    End Property

    Private ReadOnly Property YearN2Start() As Date
        Get
            Static md_YearN2Start As Date = YearStart.AddYears(2).Date
            YearN2Start = md_YearN2Start
        End Get
    End Property

    Friend ReadOnly Property IsPastYear(ByVal d_Date As Date) As Boolean
        Get
            IsPastYear = d_Date < YearL1Start
        End Get
    End Property

    Friend ReadOnly Property IsLastYear(ByVal d_Date As Date) As Boolean
        Get
            IsLastYear = d_Date >= YearL1Start AndAlso d_Date < YearStart
        End Get
    End Property

    Friend ReadOnly Property IsThisYear(ByVal d_Date As Date) As Boolean
        Get
            IsThisYear = d_Date >= YearStart AndAlso d_Date < YearN1Start
        End Get
    End Property

    Friend ReadOnly Property IsNextYear(ByVal d_Date As Date) As Boolean
        Get
            IsNextYear = d_Date >= YearN1Start AndAlso d_Date < YearN2Start
        End Get
    End Property

    Friend ReadOnly Property IsFutureYear(ByVal d_Date As Date) As Boolean
        Get
            IsFutureYear = d_Date >= YearN2Start
        End Get
    End Property

    ''' <summary>
    ''' Keeps the same one-slot cache as the other IsInX tests. AddYears maps 29 February to 28
    ''' February in a non-leap year, so from that day the window ends on 28 February.
    ''' </summary>
    Friend ReadOnly Property IsInXYears(ByVal d_Date As Date, ByVal i_Span As Integer) As Boolean
        Get
            Static mi_Span As Integer = 3
            Static md_Span As Date = Today.AddYears(mi_Span).Date

            ' In Years
            ' Input is (+ve and future) or (-ve and historical), else it is today

            If i_Span <> mi_Span Then
                mi_Span = i_Span
                md_Span = Today.AddYears(mi_Span).Date
            End If

            If mi_Span > 0 Then
                IsInXYears = d_Date >= Today And d_Date <= md_Span
            ElseIf i_Span < 0 Then
                IsInXYears = d_Date <= Today And d_Date >= md_Span
            Else
                IsInXYears = IsToday(d_Date)
            End If

        End Get
    End Property

#End Region

#Region "Fiscal Year Calcs"

    Private ReadOnly Property FYearL1Start() As Date
        Get
            Static md_FYearL1Start As Date = FYearStart.AddYears(-1).Date
            FYearL1Start = md_FYearL1Start
        End Get
    End Property

    Private ReadOnly Property FYearStart() As Date
        Get
            ' Reads the options once on first access. A later change to FYearIndex does not move
            ' this instance's fiscal boundaries.
            Static md_FYearStart As Date = f_FYearStart()
            FYearStart = md_FYearStart
        End Get
    End Property

    Private Function f_FYearStart() As Date
        ' Start date is relative to today...
        ' We want the start date to be no more than 364 days away either way - i.e. go back one year on new year's day

        f_FYearStart = Me.YearStart.AddMonths(f_FYearMonth - 1).AddDays(f_FYearDay - 1).Date

        ' With month 4 and day 6: 1 January plus 3 months is 1 April, plus 5 days is 6 April. If
        ' Today is 10 February, 6 April is still ahead, so the start steps back a year. The result
        ' is never later than Today. A day past the month end rolls forward, e.g. month 2 day 30
        ' becomes 2 March (1 March in a leap year).
        If Today < f_FYearStart Then f_FYearStart = f_FYearStart.AddYears(-1).Date

    End Function

    Private ReadOnly Property FYearN1Start() As Date
        Get
            Static md_FYearN1Start As Date = FYearStart.AddYears(1).Date
            FYearN1Start = md_FYearN1Start
        End Get
    End Property

    Private ReadOnly Property FYearN2Start() As Date
        Get
            Static md_FYearN2Start As Date = FYearStart.AddYears(2).Date
            FYearN2Start = md_FYearN2Start
        End Get
    End Property

    Friend ReadOnly Property IsPastFYear(ByVal d_Date As Date) As Boolean
        Get
            IsPastFYear = d_Date < FYearL1Start
        End Get
    End Property

    Friend ReadOnly Property IsLastFYear(ByVal d_Date As Date) As Boolean
        Get
            ' The five fiscal year tests partition the timeline at FYearL1Start, FYearStart,
            ' FYearN1Start and FYearN2Start.
            IsLastFYear = d_Date >= FYearL1Start AndAlso d_Date < FYearStart
        End Get
    End Property

    Friend ReadOnly Property IsThisFYear(ByVal d_Date As Date) As Boolean
        Get
            IsThisFYear = d_Date >= FYearStart AndAlso d_Date < FYearN1Start
        End Get
    End Property

    Friend ReadOnly Property IsNextFYear(ByVal d_Date As Date) As Boolean
        Get
            IsNextFYear = d_Date >= FYearN1Start AndAlso d_Date < FYearN2Start
        End Get
    End Property

    Friend ReadOnly Property IsFutureFYear(ByVal d_Date As Date) As Boolean
        Get
            IsFutureFYear = d_Date >= FYearN2Start
        End Get
    End Property

#End Region

#Region "Fiscal Quarter Calcs"

    Private ReadOnly Property FQuarterL1Start() As Date
        Get
            Static md_FQuarterL1Start As Date = FQuarterStart.AddMonths(-N_MonthsInQuarter).Date
            FQuarterL1Start = md_FQuarterL1Start
        End Get
    End Property

    Private ReadOnly Property FQuarterStart() As Date
        Get
            ' Cached on first read, which also fixes FYearStart if it is not yet set.
            Static md_FQuarterStart As Date = f_FQuarterStart()
            FQuarterStart = md_FQuarterStart
        End Get
    End Property

    ''' <summary>
    ''' Example: with FYearStart 6 April and Today 20 November, 6 July and 6 October are both
    ''' reached, while 6 January lies ahead, so the result is 6 October. Since FYearStart is never
    ''' after Today, at most three steps normally run.
    ''' </summary>
    Private Function f_FQuarterStart() As Date

        Dim d_FQStart As Date

        d_FQStart = FYearStart
        ' Step forward a quarter at a time, at most four times, while today lies beyond the current quarter
        Dim i_Count As Integer = 4
        ' Each step adds three months to the previous result, so a clamped day carries forward. A
        ' 31 January start steps to 30 April and then to 30 July. And evaluates both sides.
        Do While i_Count > 0 And Today >= d_FQStart.AddMonths(N_MonthsInQuarter)
            d_FQStart = d_FQStart.AddMonths(N_MonthsInQuarter)
            i_Count = i_Count - 1
        Loop

        Return d_FQStart
    End Function


    Private ReadOnly Property FQuarterN1Start() As Date
        Get
            ' Built from FQuarterStart rather than from FYearStart, so any day clamped during the
            ' quarter stepping carries into N1 and N2.
            Static md_FQuarterN1Start As Date = FQuarterStart.AddMonths(N_MonthsInQuarter).Date
            FQuarterN1Start = md_FQuarterN1Start
        End Get
    End Property

    Private ReadOnly Property FQuarterN2Start() As Date
        Get
            Static md_FQuarterN2Start As Date = FQuarterStart.AddMonths(N_MonthsInQuarter + N_MonthsInQuarter).Date
            FQuarterN2Start = md_FQuarterN2Start
        End Get
    End Property

    Friend ReadOnly Property IsPastFQuarter(ByVal d_Date As Date) As Boolean
        Get
            ' The five fiscal quarter tests partition the timeline at the four fiscal quarter
            ' boundaries, so each date matches exactly one.
            IsPastFQuarter = d_Date < FQuarterL1Start
        End Get
    End Property

    Friend ReadOnly Property IsLastFQuarter(ByVal d_Date As Date) As Boolean
        Get
            IsLastFQuarter = d_Date >= FQuarterL1Start AndAlso d_Date < FQuarterStart
        End Get
    End Property

    Friend ReadOnly Property IsThisFQuarter(ByVal d_Date As Date) As Boolean
        Get
            IsThisFQuarter = d_Date >= FQuarterStart AndAlso d_Date < FQuarterN1Start
        End Get
    End Property

    Friend ReadOnly Property IsNextFQuarter(ByVal d_Date As Date) As Boolean
        Get
            IsNextFQuarter = d_Date >= FQuarterN1Start AndAlso d_Date < FQuarterN2Start
        End Get
    End Property

    Friend ReadOnly Property IsFutureFQuarter(ByVal d_Date As Date) As Boolean
        Get
            IsFutureFQuarter = d_Date >= FQuarterN2Start
        End Get
    End Property

#End Region

End Class
