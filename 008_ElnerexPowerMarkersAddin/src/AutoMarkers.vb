Imports Elnerex.MindManager.Interop


''' <summary>
''' Parses marker names that carry a rule after "$" into up to five condition fields, and tests a
''' topic against those fields to decide whether the marker applies to it. f_ConfigureAutoMarker
''' splits the name, passes each field through f_TextToEnum and returns how the marker is to be
''' managed. f_GetAutoMarkerStatus takes such a field array together with a topic wrapper and the
''' marker's group type, picks a rule family from field 0, and reads fields 1 to 4 as sub-keywords,
''' operators, values, counts and units. Every date test goes through the single calendar returned
''' by f_GetCalendar, which is the module's only stored state; p_DestroyCalendar drops it so the
''' next test builds a new one. f_DumpConditionFields turns a parsed array into one line of text.
''' </summary>
Friend Module AutoMarkers

' =================== Constants ===================

   Friend Const N_MaxAutoFields As Integer = 5

#Region "Constants"

   ''' <summary>
   ''' A value wrapped in this character, or in T_AutoDelimiter2, is kept as typed and compared
   ''' case-sensitively. Both ends must use the same character.
   ''' </summary>
   Private Const T_AutoDelimiter1 As String = "'"
   ''' <summary>
   ''' Chr(34) is the double quote. The parser tries the single quote first and strips one pair
   ''' only. So '"a"' keeps its inner double quotes, "'a'" keeps its inner single quotes, and both
   ''' get b_IsQuoted set. Changing either delimiter changes which fields count as quoted, and with
   ''' it which comparisons become case-sensitive.
   ''' </summary>
   Private Const T_AutoDelimiter2 As String = Chr(34)
   ''' <summary>
   ''' Everything after the first occurrence of this text in a marker name is rule text, and the
   ''' part before it is the display name.
   ''' </summary>
   Friend Const T_AutoMarkerPrefix As String = "$"
   ''' <summary>
   ''' This must stay a single character. Split uses CChar, which takes only the first character,
   ''' while the padding loop appends the whole string.
   ''' </summary>
   Friend Const T_AutoMarkerSeparator As String = ":"

   ''' <summary>
   ''' Every keyword has a full form and a short form, and both are lowercase because rule text
   ''' is lowercased before lookup.
   ''' </summary>
   Friend Const T_amk_ActiveLegend As String = "activelegend"
   ''' <summary>
   ''' Each short form shares a Case with its full form in f_TextToEnum, so both spellings give the
   ''' same enum value. Any new short form must differ from every constant here. Select Case takes
   ''' the first Case that matches, so a second keyword with the same text would never be reached,
   ''' and a rule using that text would silently mean the earlier keyword.
   ''' </summary>
   Friend Const T_amk_ActiveLegend2 As String = "al"
   Friend Const T_amk_Attachment As String = "attachment"
   Friend Const T_amk_Attachment2 As String = "at"
   Friend Const T_amk_Bold As String = "bold"
   Friend Const T_amk_Bold2 As String = "bo"
   Friend Const T_amk_Bookmark As String = "bookmark"
   Friend Const T_amk_Bookmark2 As String = "bm"
   Friend Const T_amk_Boundary As String = "boundary"
   Friend Const T_amk_Boundary2 As String = "bd"
   Friend Const T_amk_BusinessTopic As String = "businesstopic"
   Friend Const T_amk_BusinessTopic2 As String = "bt"
   Friend Const T_amk_CalloutTopic As String = "callouttopic"
   Friend Const T_amk_CalloutTopic2 As String = "co"
   Friend Const T_amk_CentralTopic As String = "centraltopic"
   Friend Const T_amk_CentralTopic2 As String = "ce"
   Friend Const T_amk_Comments As String = "comments"
   Friend Const T_amk_Comments2 As String = "cm"
   Friend Const T_amk_Complete As String = "complete"
   Friend Const T_amk_Complete2 As String = "cp"
   ''' <summary>
   ''' The full form is "constrip". Only this text and "cs" reach amk_ControlStrip. The longer word
   ''' "controlstrip" matches no Case in f_TextToEnum and is read as amk_StringValue, which as a
   ''' first field goes to the final Case Else of f_GetAutoMarkerStatus and gives False.
   ''' </summary>
   Friend Const T_amk_ControlStrip As String = "constrip"
   Friend Const T_amk_ControlStrip2 As String = "cs"
   Friend Const T_amk_Contains As String = "contains"
   Friend Const T_amk_Contains2 As String = "ct"
   ''' <summary>
   ''' "date" and "dates" are separate keywords. Select Case compares whole strings, so "dates"
   ''' never matches "date". As a first field, "date" matches when either topic date fits the test,
   ''' and "dates" matches only when both do. The same split exists under "task".
   ''' </summary>
   Friend Const T_amk_Date As String = "date"
   Friend Const T_amk_Date2 As String = "dt"
   Friend Const T_amk_Dates As String = "dates"
   Friend Const T_amk_Dates2 As String = "ds"
   Friend Const T_amk_Day As String = "day"
   Friend Const T_amk_Day2 As String = "dy"
   Friend Const T_amk_DueDate As String = "duedate"
   Friend Const T_amk_DueDate2 As String = "dd"
   Friend Const T_amk_Duration As String = "duration"
   Friend Const T_amk_Duration2 As String = "du"
   Friend Const T_amk_Email As String = "email"
   Friend Const T_amk_Email2 As String = "em"
   Friend Const T_amk_EndsWith As String = "endswith"
   Friend Const T_amk_EndsWith2 As String = "ew"
   Friend Const T_amk_File As String = "file"
   Friend Const T_amk_File2 As String = "fl"
   Friend Const T_amk_FillColor As String = "fillcolor"
   Friend Const T_amk_FillColor2 As String = "fc"
   Friend Const T_amk_FloatingTopic As String = "floatingtopic"
   Friend Const T_amk_FloatingTopic2 As String = "ft"
   Friend Const T_amk_Folder As String = "folder"
   Friend Const T_amk_Folder2 As String = "fd"
   Friend Const T_amk_FontColor As String = "fontcolor"
   ''' <summary>
   ''' The short form for font colour is "fn", because "fc" already belongs to fill colour. The two
   ''' colour rules are also blocked by different group types in f_GetAutoMarkerStatus: font colour
   ''' for font groups and fill colour for fill groups.
   ''' </summary>
   Friend Const T_amk_FontColor2 As String = "fn"
   Friend Const T_amk_Frame As String = "frame"
   Friend Const T_amk_Frame2 As String = "fr"
   Friend Const T_amk_Future As String = "future"
   Friend Const T_amk_Future2 As String = "fu"
   ''' <summary>
   ''' fyear and fquarter select the calendar's FYear and FQuarter period tests in the past, future,
   ''' last, this and next forms. The overdue forms and the plain count forms accept neither as a
   ''' unit. With either of them, those forms leave the result False.
   ''' </summary>
   Friend Const T_amk_FYear As String = "fyear"
   Friend Const T_amk_FYear2 As String = "fy"
   Friend Const T_amk_FQuarter As String = "fquarter"
   Friend Const T_amk_FQuarter2 As String = "fq"
   Friend Const T_amk_Hyperlink As String = "hyperlink"
   Friend Const T_amk_Hyperlink2 As String = "hl"
   Friend Const T_amk_Image As String = "image"
   Friend Const T_amk_Image2 As String = "im"
   Friend Const T_amk_Incomplete As String = "incomplete"
   Friend Const T_amk_Incomplete2 As String = "ic"
   ''' <summary>
   ''' "is" has no separate short form.
   ''' </summary>
   Friend Const T_amk_Is As String = "is"
   ''' <summary>
   ''' Italic, like bold, underline and strikethrough, has a meaning only as field 1 of a "text"
   ''' rule. Used as the first field it reaches the final Case Else of f_GetAutoMarkerStatus. That
   ''' Case acts only on "level", so the rule gives False.
   ''' </summary>
   Friend Const T_amk_Italic As String = "italic"
   Friend Const T_amk_Italic2 As String = "it"
   Friend Const T_amk_Key As String = "key"
   Friend Const T_amk_Key2 As String = "ky"
   Friend Const T_amk_Label As String = "label"
   Friend Const T_amk_Label2 As String = "lb"
   Friend Const T_amk_Last As String = "last"
   Friend Const T_amk_Last2 As String = "ls"
   Friend Const T_amk_Level As String = "level"
   Friend Const T_amk_Level2 As String = "lv"
   Friend Const T_amk_MainTopic As String = "maintopic"
   Friend Const T_amk_MainTopic2 As String = "ma"
   Friend Const T_amk_Next As String = "next"
   Friend Const T_amk_Next2 As String = "nx"
   Friend Const T_amk_None As String = "none"
   ''' <summary>
   ''' Both "none" and "no" give amk_None. A quoted 'none' does too, because the lookup runs after
   ''' the quotes are removed. For example, "task:resources:'none'" is still the none form and calls
   ''' NoTaskResources, not a test for a resource named none.
   ''' </summary>
   Friend Const T_amk_None2 As String = "no"
   Friend Const T_amk_Notes As String = "notes"
   Friend Const T_amk_Notes2 As String = "nt"
   Friend Const T_amk_Overdue As String = "overdue"
   Friend Const T_amk_Overdue2 As String = "od"
   Friend Const T_amk_PartTask As String = "part"
   ''' <summary>
   ''' The full form is "part", not "parttask". A field typed as "parttask" becomes amk_StringValue.
   ''' "task:parttask" then matches none of the task sub-rules, because that inner Select has no
   ''' Case Else, and returns False.
   ''' </summary>
   Friend Const T_amk_PartTask2 As String = "pt"
   Friend Const T_amk_Past As String = "past"
   Friend Const T_amk_Past2 As String = "ps"
   Friend Const T_amk_Priority As String = "priority"
   Friend Const T_amk_Priority2 As String = "pr"
   Friend Const T_amk_Relationship As String = "relationship"
   Friend Const T_amk_Relationship2 As String = "rl"
   Friend Const T_amk_Resources As String = "resources"
   Friend Const T_amk_Resources2 As String = "rs"
   Friend Const T_amk_StartDate As String = "startdate"
   Friend Const T_amk_StartDate2 As String = "sd"
   Friend Const T_amk_StartsWith As String = "startswith"
   ''' <summary>
   ''' Constant order has no effect. f_TextToEnum compares the whole text in each Case, so
   ''' "started", "startswith" and "startdate" never collide, even though all three begin with
   ''' "start".
   ''' </summary>
   Friend Const T_amk_Started As String = "started"
   Friend Const T_amk_Started2 As String = "st"
   Friend Const T_amk_StartsWith2 As String = "sw"
   Friend Const T_amk_Strikethrough As String = "strikethrough"
   Friend Const T_amk_Strikethrough2 As String = "so"
   Friend Const T_amk_SummaryTopic As String = "summarytopic"
   Friend Const T_amk_SummaryTopic2 As String = "su"
   Friend Const T_amk_Task As String = "task"
   Friend Const T_amk_Task2 As String = "tk"
   Friend Const T_amk_Text As String = "text"
   Friend Const T_amk_Text2 As String = "tx"
   Friend Const T_amk_This As String = "this"
   Friend Const T_amk_This2 As String = "th"
   Friend Const T_amk_Month As String = "month"
   ''' <summary>
   ''' Month is one of the four units that every date form accepts: past, future, last, this, next,
   ''' overdue windows and plain counts. Quarter, fquarter and fyear are each rejected by at least
   ''' one of those forms.
   ''' </summary>
   Friend Const T_amk_Month2 As String = "mo"
   Friend Const T_amk_Quarter As String = "quarter"
   Friend Const T_amk_Quarter2 As String = "qt"
   Friend Const T_amk_Today As String = "today"
   Friend Const T_amk_Today2 As String = "td"
   Friend Const T_amk_Tomorrow As String = "tomorrow"
   Friend Const T_amk_Tomorrow2 As String = "tm"
   Friend Const T_amk_Topic As String = "topic"
   Friend Const T_amk_Topic2 As String = "tp"
   Friend Const T_amk_Underline As String = "underline"
   Friend Const T_amk_Underline2 As String = "ul"
   Friend Const T_amk_Unstarted As String = "unstarted"
   Friend Const T_amk_Unstarted2 As String = "us"
   Friend Const T_amk_Web As String = "web"
   ''' <summary>
   ''' The short form is "ww". It is read only as field 1 of a hyperlink rule, where it selects the
   ''' prefix test against s_WebLinkPrefixes.
   ''' </summary>
   Friend Const T_amk_Web2 As String = "ww"
   Friend Const T_amk_Week As String = "week"
   Friend Const T_amk_Week2 As String = "wk"
   Friend Const T_amk_XMacro As String = "xmacro"
   ''' <summary>
   ''' As a first field, "xmacro" tests only whether the topic has an XMacro. Fields 1 to 4 are
   ''' never read for this rule, so "xmacro:anything" behaves exactly like "xmacro".
   ''' </summary>
   Friend Const T_amk_XMacro2 As String = "xm"
   Friend Const T_amk_Year As String = "year"
   Friend Const T_amk_Year2 As String = "yr"
   Friend Const T_amk_Yesterday As String = "yesterday"
   ''' <summary>
   ''' Yesterday, today and tomorrow take no unit. In every date rule they are passed straight to
   ''' IsYesterday, IsToday or IsTomorrow, and the fields after them are not read.
   ''' </summary>
   Friend Const T_amk_Yesterday2 As String = "yd"

#End Region
#Region "Enumerations"

   ''' <summary>
   ''' Rule keywords, grouped by topic feature. Explicit values leave gaps between groups. Within
   ''' this module, only amk_Undefined = 0 matters, because that is the value a newly created
   ''' structConditionField holds.
   ''' </summary>
   Public Enum enumAutoMarkerKeyword As Integer

      ''' <summary>
      ''' An empty field. Tests of "&lt;&gt; amk_Undefined" throughout the status code mean "a
      ''' value was given".
      ''' </summary>
      amk_Undefined
      ''' <summary>
      ''' Any non-empty text that is not a keyword, such as a label or an address.
      ''' </summary>
      amk_StringValue
      ''' <summary>
      ''' Parsed from "none" or "no". Used in date, duration, resources and priority rules to
      ''' test for absence.
      ''' </summary>
      amk_None

      ''' <summary>
      ''' A member without an explicit value is one more than the member before it, so this group
      ''' runs from 10 (floating) to 15 (level). Each topic-kind keyword is acted on only as the
      ''' first field, where it maps to one Is... property of the wrapper. amk_Level is the
      ''' exception: it reads a count from field 1.
      ''' </summary>
      amk_FloatingTopic = 10
      amk_CalloutTopic
      amk_SummaryTopic
      amk_CentralTopic
      amk_MainTopic
      amk_Level

      ''' <summary>
      ''' This group runs from 20 to 26. amk_Web, amk_Email, amk_File, amk_Folder and amk_Topic are
      ''' read only as field 1 of a hyperlink rule. amk_Relationship is read only as a first field,
      ''' where it maps to HasRelationships.
      ''' </summary>
      amk_Hyperlink = 20
      amk_Web
      amk_Email
      amk_File
      amk_Folder
      amk_Topic
      amk_Relationship

      ''' <summary>
      ''' Attachment is 30 and XMacro 31. Both are presence tests that read field 0 only.
      ''' </summary>
      amk_Attachment = 30
      amk_XMacro

      ''' <summary>
      ''' BusinessTopic is 40 and ControlStrip 41. Like the other single-property rules, they ignore
      ''' every later field.
      ''' </summary>
      amk_BusinessTopic = 40
      amk_ControlStrip

      amk_ActiveLegend = 50

      amk_Notes = 60
      amk_Comments = 70
      amk_Label = 80
      amk_Bookmark = 90

      amk_Frame = 100
      amk_Boundary = 110
      amk_Image = 120
      amk_FillColor = 130
      amk_FontColor = 140

      ''' <summary>
      ''' amk_Text is 200, and the four formatting flags take 201 to 204. amk_Key is set to 206
      ''' explicitly, so 205 belongs to no member. Dumped fields print the member name through
      ''' ToString, so renaming a member changes the dump output.
      ''' </summary>
      amk_Text = 200
      amk_Bold
      amk_Italic
      amk_Underline
      amk_Strikethrough
      amk_Key = 206

      ''' <summary>
      ''' The four operators take 250 to 253. Key rules pass the operator's enum value itself to the
      ''' wrapper's Text method, so these members travel beyond this module and not only through
      ''' comparisons inside it.
      ''' </summary>
      amk_Is = 250
      amk_Contains
      amk_StartsWith
      amk_EndsWith

      ''' <summary>
      ''' amk_PartTask is 300, and the task group starts again at 310 and runs to amk_Priority at
      ''' 318. Duration, resources and priority lead to different tests at the two levels. As a
      ''' first field they use the topic's Has... properties, and after "task" they use the task
      ''' properties, including the none forms.
      ''' </summary>
      amk_PartTask = 300
      amk_Task = 310
      amk_Overdue
      amk_Unstarted
      amk_Started
      amk_Incomplete
      amk_Complete
      amk_Duration
      amk_Resources
      amk_Priority

      ''' <summary>
      ''' StartDate is 400, DueDate 410, Date 420 and Dates 421. Each appears both as a first field
      ''' and as field 1 after "task", and the field positions shift by one between the two.
      ''' </summary>
      amk_StartDate = 400
      amk_DueDate = 410
      amk_Date = 420
      amk_Dates

      ''' <summary>
      ''' These run from 433 to 437. Past and future fall back to a plain IsPast or IsFuture test
      ''' when no unit follows. Last, this and next have no fallback and need a unit.
      ''' </summary>
      amk_Past = 433
      amk_Last
      amk_This
      amk_Next
      amk_Future

      ''' <summary>
      ''' Yesterday is 444, Today 445 and Tomorrow 446. Each is tested directly on a date and never
      ''' takes a unit.
      ''' </summary>
      amk_Yesterday = 444
      amk_Today
      amk_Tomorrow

      ''' <summary>
      ''' The units take 452 to 458. Their order has no effect, because every unit test here
      ''' compares for equality and never by range.
      ''' </summary>
      amk_Day = 452
      amk_Week
      amk_Month
      amk_Quarter
      amk_Year
      amk_FYear
      amk_FQuarter

   End Enum

   ''' <summary>
   ''' One parsed field of a rule. s_StringValue is the trimmed text with quotes removed, and it
   ''' is lowercased unless the field was quoted. i_Value and i_NegativeValue are meaningful only
   ''' when b_IsInteger is True, and field 0 never sets it.
   ''' </summary>
   Friend Structure structConditionField

      ''' <summary>
      ''' amk_Undefined when the field was empty, and amk_StringValue for non-keyword text.
      ''' </summary>
      Public e_Keyword As enumAutoMarkerKeyword
      ''' <summary>
      ''' Set for every field, including field 0 and empty fields. An empty pair of quotes sets it
      ''' True while the value stays "", and f_TextToEnum then returns amk_Undefined. The field is
      ''' therefore quoted and absent at the same time.
      ''' </summary>
      Public b_IsQuoted As Boolean
      ''' <summary>
      ''' Only the ordinary space character counts. A tab inside the value leaves this False,
      ''' because the test is IndexOf(" ") on the unquoted, trimmed text.
      ''' </summary>
      Public b_ContainsSpaces As Boolean
      ''' <summary>
      ''' After configuration this is always a string, "" for an empty field, because every field is
      ''' taken from a Split piece. The status tests call ToUpper, IndexOf and similar methods on it
      ''' without checking for Nothing.
      ''' </summary>
      Public s_StringValue As String
      ''' <summary>
      ''' Left False for field 0, because ReDim creates each element fresh and only fields 1 to 4
      ''' run the numeric test. A True here is what allows i_Value and i_NegativeValue to be read at
      ''' all.
      ''' </summary>
      Public b_IsInteger As Boolean
      ''' <summary>
      ''' Holds the result of CInt on the field text. The count forms read it with its sign, the
      ''' week forms multiply it by 7, and the level rule rejects values below 0.
      ''' </summary>
      Public i_Value As Integer
      ''' <summary>
      ''' Equals -Abs(i_Value): 5 gives -5, -5 gives -5, and 0 gives 0. Only the overdue windows
      ''' read it, so the sign typed in an overdue count makes no difference.
      ''' </summary>
      Public i_NegativeValue As Integer

   End Structure

#End Region

   ''' <summary>
   ''' A single calendar is shared by every rule evaluation. It is created lazily by
   ''' f_GetCalendar and dropped by p_DestroyCalendar.
   ''' </summary>
   Private o_Calendar As clsCalendar = Nothing

   ''' <summary>
   ''' Returns the shared calendar and creates it on first use. All date rules below go through
   ''' this method, so they all measure against the same calendar instance.
   ''' </summary>
   Friend Function f_GetCalendar(Optional ByVal b_Refresh As Boolean = False) As clsCalendar

      ' The first call builds the calendar whatever b_Refresh says, so a refresh request on an
      ' empty cache behaves the same as a plain call.
      If o_Calendar Is Nothing Then
         o_Calendar = New clsCalendar
      ElseIf b_Refresh Then
         ' The calendar is rebuilt only when a refresh is requested and the cached calendar no
         ' longer answers IsToday for the current date, that is, after the day has changed.
         ' Every call in this module uses the default False and so reuses the cached calendar
         ' unchanged.
         If Not o_Calendar.IsToday(Now.Date) Then
            ' The new calendar replaces the cached one for later calls. A caller that kept a
            ' reference to the earlier return value still holds the old calendar.
            o_Calendar = Nothing
            o_Calendar = New clsCalendar
         End If
      End If

      ' Both branches above leave o_Calendar set before this assignment, so the function never
      ' returns Nothing, provided the clsCalendar constructor succeeds. The same object comes back
      ' until it is replaced here or cleared by p_DestroyCalendar.
      f_GetCalendar = o_Calendar

   End Function

   ''' <summary>
   ''' Releases the shared calendar. The next f_GetCalendar call builds a new one, so calling
   ''' this is also a way to force date rules to pick up a new day.
   ''' </summary>
   Friend Sub p_DestroyCalendar()

      ' Calling this when no calendar exists does nothing. The field simply stays Nothing until
      ' the next f_GetCalendar call builds one.
      If o_Calendar IsNot Nothing Then
         o_Calendar = Nothing
      End If

   End Sub

   ''' <summary>
   ''' Splits a marker name of the form "Name $ keyword:field:field..." into the display name
   ''' (s_Name) and up to N_MaxAutoFields parsed fields, and returns how the marker is to be
   ''' managed. All three ByRef arguments matter: s_Name and v_ConditionFields are outputs, and
   ''' s_FullName is only read.
   ''' </summary>
   Friend Function f_ConfigureAutoMarker(ByRef s_FullName As String, ByRef s_Name As String, ByRef v_ConditionFields() As structConditionField) _
                                        As clsMarker.enumAutoMarkerType

      ' Holds the Split pieces. Separators are appended before the split, so this array has at
      ' least N_MaxAutoFields entries, and only the first five are ever read.
      Dim v_Temp As String()
      Dim e_MarkerType As clsMarker.enumAutoMarkerType
      ' Reused twice. First it holds the whole rule text, which stays "" when the name has no "$".
      ' Then, inside the loop, it holds each trimmed field in turn while that field is unquoted
      ' and lowercased.
      Dim s_Temp As String = ""
      Dim i_Field As Integer

      ' Without a "$", the display name is the full text as given and is not trimmed. Trimming
      ' happens only in the branch below, when a rule is split off.
      s_Name = s_FullName
      ' Because the parameter is ByRef, ReDim replaces the caller's array with N_MaxAutoFields
      ' fresh elements, so nothing from an earlier configuration survives. A new element has
      ' e_Keyword = amk_Undefined (0), and the loop below then overwrites every field.
      ReDim v_ConditionFields(N_MaxAutoFields - 1)

      ' The rule text is everything after the first "$". Any later "$" characters stay part of
      ' the rule text. Without a "$", s_Temp stays empty, every field comes out empty, and the
      ' marker type becomes amt_None.
      If s_FullName.Contains(T_AutoMarkerPrefix) Then
         ' Example: for "Overdue $ task:duedate:overdue", IndexOf finds "$" at index 8.
         ' Substring(9) is " task:duedate:overdue", which trims to "task:duedate:overdue". Len is
         ' used, so a longer prefix would also be skipped correctly.
         s_Temp = s_FullName.Substring(s_FullName.IndexOf(T_AutoMarkerPrefix) + Len(T_AutoMarkerPrefix)).Trim
         ' The display name is everything before that same first "$", trimmed. For "A$$b", the
         ' name is "A" and the rule text is "$b". "$b" is not a keyword, so it becomes
         ' amk_StringValue and the marker is created and removed but never matches.
         s_Name = s_FullName.Substring(0, s_FullName.IndexOf(T_AutoMarkerPrefix)).Trim
         ' A name that begins with "$" would leave an empty display name, so the full text,
         ' rule included, is kept as the name instead.
         If s_Name.Length = 0 Then
            ' Example: "$ task" gives the rule text "task" and the display name "$ task". The rule
            ' has already been extracted above, so the marker still works even though its name
            ' keeps the rule text.
            s_Name = s_FullName
         End If
      End If

      ' Make sure we have exactly N_MaxAutoFields-1 delimiters:

      For i_Field = 1 To N_MaxAutoFields - 1
         ' Appending N_MaxAutoFields-1 separators guarantees that Split yields at least
         ' N_MaxAutoFields pieces, so v_Temp(0) to v_Temp(4) always exist, even for short or
         ' empty rule text. Example: "task:duedate" becomes "task:duedate::::" and splits into
         ' "task", "duedate", "", "", "", "". The sixth and any later pieces are never read, so
         ' text after the fifth field of a rule is silently dropped.
         s_Temp &= T_AutoMarkerSeparator
      Next

      ' Populate the condition fields:

      v_Temp = (s_Temp).Split(CChar(T_AutoMarkerSeparator))

      ' Fields are filled by position, so an empty piece still takes its slot. "task::none" gives
      ' an empty field 1 (amk_Undefined) and amk_None in field 2. The status tests read fixed
      ' positions, so a missing field shifts nothing.
      For i_Field = 0 To N_MaxAutoFields - 1

         Dim ex As Exception
         ' Trimming first means padding around quotes, as in " 'Abc' ", does not stop the quote
         ' test below. Spaces inside the quotes are kept, because trimming happens only before the
         ' quotes are removed.
         s_Temp = v_Temp(i_Field).Trim

         ' Field 0 is the rule keyword and never gets a numeric reading. Fields 1 to 4 may
         ' carry counts, such as the 3 in "startdate:3:day" or "task:duedate:overdue:3:day".
         If i_Field > 0 Then
            ' The Try covers only the numeric reading. Quote removal, lowercasing and the keyword
            ' lookup below run for every field, whatever happens in this block.
            Try
               ' The numeric test runs on the trimmed text before quotes are removed. A quoted
               ' number such as '5' is therefore never treated as an integer and stays a plain
               ' string value.
               v_ConditionFields(i_Field).b_IsInteger = IsNumeric(s_Temp)
               If v_ConditionFields(i_Field).b_IsInteger Then
                  ' IsNumeric accepts more than plain integers, and CInt then rounds. For
                  ' example, in a culture with "." as decimal point, "2.6" gives 3. Text
                  ' outside the Integer range makes CInt throw, and the Catch turns that field
                  ' into a non-integer one.
                  v_ConditionFields(i_Field).i_Value = CInt(s_Temp)
                  ' i_NegativeValue is always zero or negative, whatever sign was typed: "3"
                  ' and "-3" both give -3. The overdue rules pass this value, so the sign typed
                  ' in an overdue count has no effect. The plain count rules use i_Value and
                  ' keep the sign.
                  v_ConditionFields(i_Field).i_NegativeValue = -1 * Math.Abs(v_ConditionFields(i_Field).i_Value)
               End If
            Catch ex
               ' Reached when CInt overflows, for example on "3000000000", or when Math.Abs
               ' overflows on the lowest Integer, "-2147483648". In the second case i_Value
               ' already holds the number, but with b_IsInteger False no rule reads it.
               v_ConditionFields(i_Field).b_IsInteger = False
            End Try
         End If

         ' Quotes are stripped only when the same quote character opens and closes the field.
         ' Mixed quotes, as in 'abc", are kept as typed and lowercased like any unquoted text.
         If s_Temp.Length >= 2 * Len(T_AutoDelimiter1) And s_Temp.StartsWith(T_AutoDelimiter1) And s_Temp.EndsWith(T_AutoDelimiter1) Then
            ' For "'Abc'", which is five characters, this keeps Substring(1, 3), that is "Abc". An
            ' empty pair "''" keeps "", a quoted but absent field. A lone "'" is too short to
            ' count as quoted, so it is lowercased and becomes amk_StringValue.
            s_Temp = s_Temp.Substring(Len(T_AutoDelimiter1), s_Temp.Length - 2 * Len(T_AutoDelimiter1))
            ' A quoted value keeps its case. The hyperlink, text and label rules honour this flag
            ' with case-sensitive comparisons. The resources, task resources and key rules never
            ' read it.
            v_ConditionFields(i_Field).b_IsQuoted = True
         ElseIf s_Temp.Length >= 2 * Len(T_AutoDelimiter2) And s_Temp.StartsWith(T_AutoDelimiter2) And s_Temp.EndsWith(T_AutoDelimiter2) Then
            s_Temp = s_Temp.Substring(Len(T_AutoDelimiter2), s_Temp.Length - 2 * Len(T_AutoDelimiter2))
            v_ConditionFields(i_Field).b_IsQuoted = True
         Else
            ' Unquoted text is lowercased here, so every unquoted comparison in
            ' f_GetAutoMarkerStatus must ignore case. Quoted text keeps its case and is
            ' compared case-sensitively where the rule supports quoting.
            s_Temp = s_Temp.ToLower
            ' Every field without matching quotes ends up lowercase, including field 0, so
            ' "Task:DueDate" parses exactly like "task:duedate".
            v_ConditionFields(i_Field).b_IsQuoted = False
         End If

         ' Fields were split at ":" before quotes are examined, so a quoted value cannot
         ' contain ":". The separator always ends a field, even inside quotes.
         v_ConditionFields(i_Field).s_StringValue = s_Temp
         ' The keyword lookup runs on the text after quote removal, so quoting does not stop a
         ' word being read as a keyword. 'Today' still yields amk_Today, with b_IsQuoted set to
         ' True. Value tests elsewhere read s_StringValue, so a value that happens to be a
         ' keyword still works as text.
         v_ConditionFields(i_Field).e_Keyword = f_TextToEnum(s_Temp)
         ' Spaces are counted after trimming and quote removal, so only spaces inside the value
         ' count, including any kept inside quotes as in ' a'. In this module the flag is read
         ' only by f_DumpConditionFields.
         v_ConditionFields(i_Field).b_ContainsSpaces = s_Temp.IndexOf(" ") >= 0

      Next

      ' An empty first field means there is no rule, so the type is amt_None. "key" rules are
      ' create-only. Every other first word gives amt_CreateRemove, including an unrecognised
      ' word returned as amk_StringValue, for which f_GetAutoMarkerStatus always returns False.
      Select Case v_ConditionFields(0).e_Keyword
         ' Example: "Name $ :task" leaves field 0 empty, so the marker is amt_None even though
         ' "task" sits in field 1. Only field 0 decides the marker type.
         Case enumAutoMarkerKeyword.amk_Undefined
            e_MarkerType = clsMarker.enumAutoMarkerType.amt_None

         ' Both "key" and "ky" land here. So does a quoted 'key', because the quotes are removed
         ' before the keyword lookup.
         Case enumAutoMarkerKeyword.amk_Key
            e_MarkerType = clsMarker.enumAutoMarkerType.amt_CreateOnly

         ' Besides rule keywords, this covers words that have a meaning only later in a rule, such
         ' as "bold" or "week" placed first. Those markers are managed as create-and-remove, like
         ' any working rule.
         Case Else
            e_MarkerType = clsMarker.enumAutoMarkerType.amt_CreateRemove

      End Select

      f_ConfigureAutoMarker = e_MarkerType

   End Function

   ''' <summary>
   ''' Maps one field to its keyword, accepting either the full word or its short form and
   ''' ignoring case. Empty or blank text gives amk_Undefined, which the status tests read as
   ''' "field absent". Any other text that is not a keyword gives amk_StringValue.
   ''' </summary>
   Private Function f_TextToEnum(ByVal s_Keyword As String) As enumAutoMarkerKeyword

      ' Stays amk_Undefined for blank input. That is how an empty field, a whitespace-only field
      ' and an empty quoted pair all come to count as absent.
      Dim e_Found As enumAutoMarkerKeyword = enumAutoMarkerKeyword.amk_Undefined

      ' The parser has already trimmed the text and lowercased it unless it was quoted. Quoted
      ' text keeps its case, so lowering it here is what lets 'Today' still match the lowercase
      ' constants.
      s_Keyword = s_Keyword.Trim.ToLower

      If s_Keyword.Length > 0 Then

         ' The text has already been lowercased, and all keyword constants are written in
         ' lowercase to match it. Select Case takes the first Case that matches.
         Select Case s_Keyword.Trim.ToLower

            ' The Cases are grouped by first letter for readability only. Every constant text is
            ' distinct, so their order cannot change which enum value a word gets.
            Case T_amk_ActiveLegend, T_amk_ActiveLegend2 : e_Found = enumAutoMarkerKeyword.amk_ActiveLegend
            Case T_amk_Attachment, T_amk_Attachment2 : e_Found = enumAutoMarkerKeyword.amk_Attachment

            Case T_amk_BusinessTopic, T_amk_BusinessTopic2 : e_Found = enumAutoMarkerKeyword.amk_BusinessTopic
            Case T_amk_Bold, T_amk_Bold2 : e_Found = enumAutoMarkerKeyword.amk_Bold
            Case T_amk_Bookmark, T_amk_Bookmark2 : e_Found = enumAutoMarkerKeyword.amk_Bookmark
            Case T_amk_Boundary, T_amk_Boundary2 : e_Found = enumAutoMarkerKeyword.amk_Boundary
            Case T_amk_CalloutTopic, T_amk_CalloutTopic2 : e_Found = enumAutoMarkerKeyword.amk_CalloutTopic
            Case T_amk_CentralTopic, T_amk_CentralTopic2 : e_Found = enumAutoMarkerKeyword.amk_CentralTopic
            Case T_amk_Comments, T_amk_Comments2 : e_Found = enumAutoMarkerKeyword.amk_Comments
            Case T_amk_Complete, T_amk_Complete2 : e_Found = enumAutoMarkerKeyword.amk_Complete
            Case T_amk_Contains, T_amk_Contains2 : e_Found = enumAutoMarkerKeyword.amk_Contains
            Case T_amk_ControlStrip, T_amk_ControlStrip2 : e_Found = enumAutoMarkerKeyword.amk_ControlStrip

            Case T_amk_Duration, T_amk_Duration2 : e_Found = enumAutoMarkerKeyword.amk_Duration
            ' Select Case compares the whole string, so "dates" passes this Case and matches the
            ' next one.
            Case T_amk_Date, T_amk_Date2 : e_Found = enumAutoMarkerKeyword.amk_Date
            Case T_amk_Dates, T_amk_Dates2 : e_Found = enumAutoMarkerKeyword.amk_Dates
            Case T_amk_Day, T_amk_Day2 : e_Found = enumAutoMarkerKeyword.amk_Day
            Case T_amk_DueDate, T_amk_DueDate2 : e_Found = enumAutoMarkerKeyword.amk_DueDate
            Case T_amk_Email, T_amk_Email2 : e_Found = enumAutoMarkerKeyword.amk_Email
            Case T_amk_EndsWith, T_amk_EndsWith2 : e_Found = enumAutoMarkerKeyword.amk_EndsWith

            Case T_amk_File, T_amk_File2 : e_Found = enumAutoMarkerKeyword.amk_File
            Case T_amk_FillColor, T_amk_FillColor2 : e_Found = enumAutoMarkerKeyword.amk_FillColor
            Case T_amk_FloatingTopic, T_amk_FloatingTopic2 : e_Found = enumAutoMarkerKeyword.amk_FloatingTopic
            Case T_amk_Folder, T_amk_Folder2 : e_Found = enumAutoMarkerKeyword.amk_Folder
            Case T_amk_FontColor, T_amk_FontColor2 : e_Found = enumAutoMarkerKeyword.amk_FontColor
            Case T_amk_Future, T_amk_Future2 : e_Found = enumAutoMarkerKeyword.amk_Future
            Case T_amk_Frame, T_amk_Frame2 : e_Found = enumAutoMarkerKeyword.amk_Frame
            Case T_amk_FYear, T_amk_FYear2 : e_Found = enumAutoMarkerKeyword.amk_FYear
            Case T_amk_FQuarter, T_amk_FQuarter2 : e_Found = enumAutoMarkerKeyword.amk_FQuarter
            Case T_amk_Hyperlink, T_amk_Hyperlink2 : e_Found = enumAutoMarkerKeyword.amk_Hyperlink
            Case T_amk_Image, T_amk_Image2 : e_Found = enumAutoMarkerKeyword.amk_Image
            Case T_amk_Incomplete, T_amk_Incomplete2 : e_Found = enumAutoMarkerKeyword.amk_Incomplete

            ' Only the exact text "is" maps here. There is no short form to match.
            Case T_amk_Is : e_Found = enumAutoMarkerKeyword.amk_Is
            Case T_amk_Italic, T_amk_Italic2 : e_Found = enumAutoMarkerKeyword.amk_Italic
            Case T_amk_Key, T_amk_Key2 : e_Found = enumAutoMarkerKeyword.amk_Key
            Case T_amk_Label, T_amk_Label2 : e_Found = enumAutoMarkerKeyword.amk_Label
            Case T_amk_Last, T_amk_Last2 : e_Found = enumAutoMarkerKeyword.amk_Last
            Case T_amk_Level, T_amk_Level2 : e_Found = enumAutoMarkerKeyword.amk_Level

            Case T_amk_MainTopic, T_amk_MainTopic2 : e_Found = enumAutoMarkerKeyword.amk_MainTopic
            Case T_amk_Month, T_amk_Month2 : e_Found = enumAutoMarkerKeyword.amk_Month

            Case T_amk_Next, T_amk_Next2 : e_Found = enumAutoMarkerKeyword.amk_Next
            ' amk_None is acted on only by the date, duration, resources and priority sub-rules.
            ' Elsewhere it is plain text: "hyperlink:none" compares the whole address with "none",
            ' and "resources:none" is a presence test.
            Case T_amk_None, T_amk_None2 : e_Found = enumAutoMarkerKeyword.amk_None
            Case T_amk_Notes, T_amk_Notes2 : e_Found = enumAutoMarkerKeyword.amk_Notes

            Case T_amk_Overdue, T_amk_Overdue2 : e_Found = enumAutoMarkerKeyword.amk_Overdue

            Case T_amk_PartTask, T_amk_PartTask2 : e_Found = enumAutoMarkerKeyword.amk_PartTask
            Case T_amk_Past, T_amk_Past2 : e_Found = enumAutoMarkerKeyword.amk_Past
            Case T_amk_Priority, T_amk_Priority2 : e_Found = enumAutoMarkerKeyword.amk_Priority
            Case T_amk_Quarter, T_amk_Quarter2 : e_Found = enumAutoMarkerKeyword.amk_Quarter

            Case T_amk_Relationship, T_amk_Relationship2 : e_Found = enumAutoMarkerKeyword.amk_Relationship
            Case T_amk_Resources, T_amk_Resources2 : e_Found = enumAutoMarkerKeyword.amk_Resources

            Case T_amk_StartDate, T_amk_StartDate2 : e_Found = enumAutoMarkerKeyword.amk_StartDate
            Case T_amk_Started, T_amk_Started2 : e_Found = enumAutoMarkerKeyword.amk_Started
            Case T_amk_StartsWith, T_amk_StartsWith2 : e_Found = enumAutoMarkerKeyword.amk_StartsWith
            Case T_amk_Strikethrough, T_amk_Strikethrough2 : e_Found = enumAutoMarkerKeyword.amk_Strikethrough
            Case T_amk_SummaryTopic, T_amk_SummaryTopic2 : e_Found = enumAutoMarkerKeyword.amk_SummaryTopic

            Case T_amk_Task, T_amk_Task2 : e_Found = enumAutoMarkerKeyword.amk_Task
            Case T_amk_Text, T_amk_Text2 : e_Found = enumAutoMarkerKeyword.amk_Text
            Case T_amk_This, T_amk_This2 : e_Found = enumAutoMarkerKeyword.amk_This
            Case T_amk_Today, T_amk_Today2 : e_Found = enumAutoMarkerKeyword.amk_Today
            Case T_amk_Tomorrow, T_amk_Tomorrow2 : e_Found = enumAutoMarkerKeyword.amk_Tomorrow
            Case T_amk_Topic, T_amk_Topic2 : e_Found = enumAutoMarkerKeyword.amk_Topic

            Case T_amk_Underline, T_amk_Underline2 : e_Found = enumAutoMarkerKeyword.amk_Underline
            Case T_amk_Unstarted, T_amk_Unstarted2 : e_Found = enumAutoMarkerKeyword.amk_Unstarted

            Case T_amk_Web, T_amk_Web2 : e_Found = enumAutoMarkerKeyword.amk_Web
            Case T_amk_Week, T_amk_Week2 : e_Found = enumAutoMarkerKeyword.amk_Week

            Case T_amk_XMacro, T_amk_XMacro2 : e_Found = enumAutoMarkerKeyword.amk_XMacro

            Case T_amk_Year, T_amk_Year2 : e_Found = enumAutoMarkerKeyword.amk_Year
            Case T_amk_Yesterday, T_amk_Yesterday2 : e_Found = enumAutoMarkerKeyword.amk_Yesterday

            ' Anything not listed becomes amk_StringValue, including numbers such as "3" and text
            ' with spaces. Numeric meaning is carried separately in b_IsInteger, so a count field
            ' is both amk_StringValue and an integer.
            Case Else : e_Found = enumAutoMarkerKeyword.amk_StringValue

         End Select

      End If

      f_TextToEnum = e_Found

   End Function

   ''' <summary>
   ''' Decides whether one topic satisfies a rule already parsed by f_ConfigureAutoMarker. The
   ''' array must have at least N_MaxAutoFields elements, because fields up to index 4 are read.
   ''' The fields are not modified. The result starts as False, and any branch whose sub-keyword,
   ''' unit or value is not recognised leaves it False. A rule never reports a match by default.
   ''' </summary>
   Friend Function f_GetAutoMarkerStatus(ByRef v_ConditionFields() As structConditionField,
                                         ByVal o_Topic As clsTopicWrapper,
                                         ByVal e_GroupType As MmMapMarkerGroupType _
                                        ) As Boolean

      Dim b_HasMarker As Boolean = False
      Dim s_Temp As String
      Dim s_Prefix As String
      Dim o_Wrapper As clsTopicWrapper = o_Topic

      ' Only field 0 chooses the rule family. Each family reads the later fields at its own
      ' positions, so the same word can play different roles. The unit is field 2 in
      ' "startdate:3:day" but field 3 in "task:startdate:3:day".
      Select Case v_ConditionFields(0).e_Keyword

         Case enumAutoMarkerKeyword.amk_Hyperlink

            ' Every hyperlink test, including the bare "hyperlink" form, needs a hyperlink on
            ' the topic. Without one, the result stays False.
            If o_Wrapper.HasHyperlink Then

               ' Field 1 picks the hyperlink test. The outer If has already confirmed that a
               ' hyperlink exists, so every inner test runs only on topics that have one.
               Select Case v_ConditionFields(1).e_Keyword
                  Case enumAutoMarkerKeyword.amk_Web
                     ' The address must begin with one of the entries in s_WebLinkPrefixes,
                     ' ignoring case. The first hit ends the loop.
                     For Each s_Prefix In s_WebLinkPrefixes
                        If o_Wrapper.HyperlinkAddress.StartsWith(s_Prefix, StringComparison.CurrentCultureIgnoreCase) Then
                           b_HasMarker = True
                           Exit For
                        End If
                     Next
                  ' Only the start of the address is compared. An e-mail prefix that appears later
                  ' in the address does not count.
                  Case enumAutoMarkerKeyword.amk_Email
                     ' Same prefix test against s_EmailLinkPrefixes, also ignoring case.
                     For Each s_Prefix In s_EmailLinkPrefixes
                        If o_Wrapper.HyperlinkAddress.StartsWith(s_Prefix, StringComparison.CurrentCultureIgnoreCase) Then
                           b_HasMarker = True
                           Exit For
                        End If
                     Next
                  ' The wrapper alone decides what counts as a file or a folder link, and fields 2
                  ' to 4 are not read.
                  Case enumAutoMarkerKeyword.amk_File
                     b_HasMarker = o_Wrapper.HyperlinkIsFile
                  Case enumAutoMarkerKeyword.amk_Folder
                     b_HasMarker = o_Wrapper.HyperlinkIsFolder
                  ' Example: "hyperlink:topic" matches a topic whose hyperlink address is "". Any
                  ' non-empty address fails, whatever it points to.
                  Case enumAutoMarkerKeyword.amk_Topic
                     ' An empty address is what counts as a link to a topic.
                     b_HasMarker = (o_Wrapper.HyperlinkAddress.Length = 0)
                  Case enumAutoMarkerKeyword.amk_Contains
                     ' "contains", "startswith" and "endswith" need a non-empty field 2.
                     ' "hyperlink:contains" alone therefore yields False.
                     If v_ConditionFields(2).e_Keyword <> enumAutoMarkerKeyword.amk_Undefined Then
                        ' A quoted value is compared case-sensitively. An unquoted value was
                        ' lowercased when parsed, so it has to be compared ignoring case.
                        If v_ConditionFields(2).b_IsQuoted Then
                           ' Example: a quoted 'Docs' finds ".../Docs/..." but not ".../docs/...".
                           ' An unquoted docs, lowercased at parse time, finds both.
                           b_HasMarker = (o_Wrapper.HyperlinkAddress.IndexOf(v_ConditionFields(2).s_StringValue,
                                                                             StringComparison.CurrentCulture) >= 0)
                        Else
                           b_HasMarker = (o_Wrapper.HyperlinkAddress.IndexOf(v_ConditionFields(2).s_StringValue,
                                                                             StringComparison.CurrentCultureIgnoreCase) >= 0)
                        End If
                     End If
                  ' StartsWith follows the same quoting rule as contains. It also needs a value,
                  ' so "hyperlink:startswith" alone gives False.
                  Case enumAutoMarkerKeyword.amk_StartsWith
                     If v_ConditionFields(2).e_Keyword <> enumAutoMarkerKeyword.amk_Undefined Then
                        If v_ConditionFields(2).b_IsQuoted Then
                           b_HasMarker = (o_Wrapper.HyperlinkAddress.StartsWith(v_ConditionFields(2).s_StringValue,
                                          StringComparison.CurrentCulture))
                        Else
                           b_HasMarker = (o_Wrapper.HyperlinkAddress.StartsWith(v_ConditionFields(2).s_StringValue,
                                          StringComparison.CurrentCultureIgnoreCase))
                        End If
                     End If
                  ' Example: an unquoted .pdf matches "Report.PDF", while a quoted '.pdf' needs
                  ' the lowercase ending.
                  Case enumAutoMarkerKeyword.amk_EndsWith
                     If v_ConditionFields(2).e_Keyword <> enumAutoMarkerKeyword.amk_Undefined Then
                        If v_ConditionFields(2).b_IsQuoted Then
                           b_HasMarker = (o_Wrapper.HyperlinkAddress.EndsWith(v_ConditionFields(2).s_StringValue,
                                          StringComparison.CurrentCulture))
                        Else
                           b_HasMarker = (o_Wrapper.HyperlinkAddress.EndsWith(v_ConditionFields(2).s_StringValue,
                                          StringComparison.CurrentCultureIgnoreCase))
                        End If
                     End If
                  Case enumAutoMarkerKeyword.amk_Is
                     ' Unlike the other operators, "is" does not check field 2 for emptiness.
                     ' With field 2 empty, s_StringValue is "", and only an empty address
                     ' matches.
                     If v_ConditionFields(2).b_IsQuoted Then
                        ' A quoted value must equal the address exactly, including case and any
                        ' surrounding spaces kept inside the quotes.
                        b_HasMarker = (o_Wrapper.HyperlinkAddress = v_ConditionFields(2).s_StringValue)
                     Else
                        ' Upper-casing both sides makes the comparison case-insensitive. An
                        ' exact comparison would fail for any address with capitals, because
                        ' the unquoted value was lowercased at parse time.
                        b_HasMarker = (o_Wrapper.HyperlinkAddress.ToUpper = v_ConditionFields(2).s_StringValue.ToUpper)
                     End If
                  ' Example: "hyperlink:none" and "hyperlink:today" reach this Case, because those
                  ' keywords have no hyperlink meaning. They compare the whole address with the
                  ' text "none" or "today".
                  Case Else
                     ' Any other field 1, even a word that is itself a keyword, is compared
                     ' with the whole address. An empty field 1 means "has any hyperlink".
                     If v_ConditionFields(1).e_Keyword <> enumAutoMarkerKeyword.amk_Undefined Then
                        If v_ConditionFields(1).b_IsQuoted Then
                           b_HasMarker = (o_Wrapper.HyperlinkAddress = v_ConditionFields(1).s_StringValue)
                        Else
                           b_HasMarker = (o_Wrapper.HyperlinkAddress.ToUpper = v_ConditionFields(1).s_StringValue.ToUpper)
                        End If
                     Else
                        ' Reached by "hyperlink" alone. The outer If has already confirmed a
                        ' hyperlink, so the result is True.
                        b_HasMarker = True
                     End If
               End Select

            End If

         ' The relationship, attachment, XMacro and control-strip rules read only field 0.
         ' Anything typed after the keyword has no effect.
         Case enumAutoMarkerKeyword.amk_Relationship : b_HasMarker = o_Wrapper.HasRelationships
         Case enumAutoMarkerKeyword.amk_Attachment : b_HasMarker = o_Wrapper.HasAttachments

         Case enumAutoMarkerKeyword.amk_XMacro : b_HasMarker = o_Wrapper.HasXMacro

         Case enumAutoMarkerKeyword.amk_ControlStrip : b_HasMarker = o_Wrapper.HasControlStrip

         ' A first-field "duration" uses the topic-level HasDuration. The task sub-rule
         ' "task:duration" uses HasTaskDuration and also offers a none form, which this level
         ' lacks.
         Case enumAutoMarkerKeyword.amk_Duration : b_HasMarker = o_Wrapper.HasDuration
         ' There is no none form at this level: "priority:none" still tests HasPriority. Use
         ' "task:priority:none" for the absence test.
         Case enumAutoMarkerKeyword.amk_Priority : b_HasMarker = o_Wrapper.HasPriority

         ' Topic resources. Every comparison here ignores case, whether or not the value was
         ' quoted.
         Case enumAutoMarkerKeyword.amk_Resources

            ' No HasResources check guards the operator forms. They compare the value from field 2
            ' directly against o_Wrapper.Resources.
            Select Case v_ConditionFields(1).e_Keyword
               Case enumAutoMarkerKeyword.amk_Contains
                  ' "Exit Select" leaves only this inner Select, so an operator without a value
                  ' yields False.
                  If v_ConditionFields(2).e_Keyword = enumAutoMarkerKeyword.amk_Undefined Then Exit Select
                  ' Example: "resources:contains:team" matches a Resources text of "Design Team",
                  ' because the search ignores case and position.
                  b_HasMarker = (o_Wrapper.Resources.IndexOf(v_ConditionFields(2).s_StringValue,
                                 StringComparison.CurrentCultureIgnoreCase) >= 0)
               Case enumAutoMarkerKeyword.amk_StartsWith
                  If v_ConditionFields(2).e_Keyword = enumAutoMarkerKeyword.amk_Undefined Then Exit Select
                  b_HasMarker = (o_Wrapper.Resources.StartsWith(v_ConditionFields(2).s_StringValue,
                                 StringComparison.CurrentCultureIgnoreCase))
               Case enumAutoMarkerKeyword.amk_EndsWith
                  If v_ConditionFields(2).e_Keyword = enumAutoMarkerKeyword.amk_Undefined Then Exit Select
                  b_HasMarker = (o_Wrapper.Resources.EndsWith(v_ConditionFields(2).s_StringValue,
                                 StringComparison.CurrentCultureIgnoreCase))
               Case enumAutoMarkerKeyword.amk_Is
                  ' Here "is" does require a non-empty value, unlike the hyperlink and label
                  ' "is" tests.
                  If v_ConditionFields(2).e_Keyword = enumAutoMarkerKeyword.amk_Undefined Then Exit Select
                  ' Upper-casing both sides makes the whole Resources text match the value
                  ' exactly, but without regard to case.
                  b_HasMarker = (o_Wrapper.Resources.ToUpper = v_ConditionFields(2).s_StringValue.ToUpper)
               ' Example: "resources" alone and "resources:none" both land here. The second still
               ' tests for presence, because this rule has no none form.
               Case Else
                  ' An empty field 1, or any non-operator word there, tests only whether
                  ' resources are present.
                  b_HasMarker = o_Wrapper.HasResources
            End Select

         Case enumAutoMarkerKeyword.amk_BusinessTopic

            ' Fields 1 to 4 are not read, so this rule only asks whether the topic is a business
            ' topic.
            b_HasMarker = o_Wrapper.IsBusinessTopic

         Case enumAutoMarkerKeyword.amk_ActiveLegend

            ' o_ActiveLegends may not exist, and in that case no topic matches the
            ' active-legend rule.
            If o_ActiveLegends IsNot Nothing Then
               ' The underlying Topic object, not the wrapper, is handed to the legend test.
               b_HasMarker = o_ActiveLegends.IsGroupLegend(o_Wrapper.Topic)
            Else
               b_HasMarker = False
            End If

         ' The notes and comments rules read only field 0. "comments" maps to the wrapper's
         ' review-comment check.
         Case enumAutoMarkerKeyword.amk_Notes : b_HasMarker = o_Wrapper.HasNotesText
         Case enumAutoMarkerKeyword.amk_Comments : b_HasMarker = o_Wrapper.HasReviewComments

         ' The bookmark, boundary, image and frame rules likewise read only field 0, each from a
         ' single Has property.
         Case enumAutoMarkerKeyword.amk_Bookmark : b_HasMarker = o_Wrapper.HasTopicBookmark
         Case enumAutoMarkerKeyword.amk_Boundary : b_HasMarker = o_Wrapper.HasBoundary

         Case enumAutoMarkerKeyword.amk_Image : b_HasMarker = o_Wrapper.HasImage
         Case enumAutoMarkerKeyword.amk_Frame : b_HasMarker = o_Wrapper.HasFrame

         Case enumAutoMarkerKeyword.amk_Task
            ' For a marker in a progress group, every task rule returns False without looking
            ' at the topic.
            If e_GroupType <> MmMapMarkerGroupType.mmGroupTypeProgress Then
               ' Field 1 picks the task test, and the deeper fields belong to the sub-rule chosen
               ' here.
               Select Case v_ConditionFields(1).e_Keyword
                  ' "task" alone matches any task. An unrecognised word in field 1 matches none
                  ' of the Cases and leaves the result False.
                  Case enumAutoMarkerKeyword.amk_Undefined : b_HasMarker = o_Wrapper.IsATask
                  ' Each status word from "part" to "complete" maps to one wrapper property and
                  ' ignores fields 2 to 4.
                  Case enumAutoMarkerKeyword.amk_PartTask : b_HasMarker = o_Wrapper.IsPartTask
                  Case enumAutoMarkerKeyword.amk_Unstarted : b_HasMarker = o_Wrapper.IsUnstartedTask
                  Case enumAutoMarkerKeyword.amk_Started : b_HasMarker = o_Wrapper.IsStartedTask
                  Case enumAutoMarkerKeyword.amk_Incomplete : b_HasMarker = o_Wrapper.IsIncompleteTask
                  Case enumAutoMarkerKeyword.amk_Complete : b_HasMarker = o_Wrapper.IsCompleteTask
                  ' "none" in field 2 tests for the absence of a duration. Anything else,
                  ' including an empty field, tests for its presence.
                  Case enumAutoMarkerKeyword.amk_Duration
                     ' Example: "task:duration:none" calls NoTaskDuration. "task:duration:3" still
                     ' tests HasTaskDuration, because the number is never compared with the
                     ' duration.
                     Select Case v_ConditionFields(2).e_Keyword
                        Case enumAutoMarkerKeyword.amk_None
                           b_HasMarker = o_Wrapper.NoTaskDuration
                        Case Else
                           b_HasMarker = o_Wrapper.HasTaskDuration
                     End Select
                  ' The operator sits in field 2 and its value in field 3. The operators need a
                  ' non-empty field 3, and comparisons always ignore case, even for quoted
                  ' values.
                  Case enumAutoMarkerKeyword.amk_Resources
                     Select Case v_ConditionFields(2).e_Keyword
                        Case enumAutoMarkerKeyword.amk_None
                           b_HasMarker = o_Wrapper.NoTaskResources
                        ' Example: "task:resources:contains:team" searches TaskResources for
                        ' "team" anywhere, ignoring case.
                        Case enumAutoMarkerKeyword.amk_Contains
                           If v_ConditionFields(3).e_Keyword <> enumAutoMarkerKeyword.amk_Undefined Then
                              b_HasMarker = (o_Wrapper.TaskResources.IndexOf(v_ConditionFields(3).s_StringValue,
                                             StringComparison.CurrentCultureIgnoreCase) >= 0)
                           End If
                        Case enumAutoMarkerKeyword.amk_StartsWith
                           If v_ConditionFields(3).e_Keyword <> enumAutoMarkerKeyword.amk_Undefined Then
                              b_HasMarker = o_Wrapper.TaskResources.StartsWith(v_ConditionFields(3).s_StringValue,
                                            StringComparison.CurrentCultureIgnoreCase)
                           End If
                        Case enumAutoMarkerKeyword.amk_EndsWith
                           If v_ConditionFields(3).e_Keyword <> enumAutoMarkerKeyword.amk_Undefined Then
                              b_HasMarker = o_Wrapper.TaskResources.EndsWith(v_ConditionFields(3).s_StringValue,
                                            StringComparison.CurrentCultureIgnoreCase)
                           End If
                        Case enumAutoMarkerKeyword.amk_Is
                           If v_ConditionFields(3).e_Keyword <> enumAutoMarkerKeyword.amk_Undefined Then
                              b_HasMarker = (o_Wrapper.TaskResources.ToUpper = v_ConditionFields(3).s_StringValue.ToUpper)
                           End If
                        ' An empty field 2, or any other word there, simply tests whether the
                        ' task has resources.
                        Case Else
                           b_HasMarker = o_Wrapper.HasTaskResources
                     End Select
                  ' As with duration, "none" tests for absence, and anything else in field 2
                  ' tests for presence.
                  Case enumAutoMarkerKeyword.amk_Priority
                     ' Example: "task:priority:none" calls NoTaskPriority. "task:priority:1" is
                     ' not compared with the priority value and simply tests HasTaskPriority.
                     Select Case v_ConditionFields(2).e_Keyword
                        Case enumAutoMarkerKeyword.amk_None
                           b_HasMarker = o_Wrapper.NoTaskPriority
                        Case Else
                           b_HasMarker = o_Wrapper.HasTaskPriority
                     End Select
                  Case enumAutoMarkerKeyword.amk_StartDate
                     ' Field 2 picks the start-date form. Plain counts also sit in field 2 with
                     ' their unit in field 3. For overdue, the count and unit move to fields 3 and
                     ' 4.
                     Select Case v_ConditionFields(2).e_Keyword
                        Case enumAutoMarkerKeyword.amk_None
                           b_HasMarker = o_Wrapper.NoTaskStartDate
                        ' Overdue start date with an optional window taken from fields 3 and 4.
                        ' For example, "task:startdate:overdue:2:week" calls
                        ' IsInXDays(StartDate, -14), and "-2" gives the same result. Without an
                        ' integer in field 3, any overdue start date matches. With an integer
                        ' but a missing or unrecognised unit in field 4, the result stays
                        ' False.
                        Case enumAutoMarkerKeyword.amk_Overdue
                           ' The overdue gate always applies first. A start date that is not
                           ' overdue gives False, whatever window fields 3 and 4 describe.
                           If o_Wrapper.HasOverdueTaskStartDate Then
                              If v_ConditionFields(3).b_IsInteger Then
                                 ' The unit is read from field 4 here, one place later than in the
                                 ' plain count form, because field 2 holds "overdue".
                                 Select Case v_ConditionFields(4).e_Keyword
                                    ' Example: "task:startdate:overdue:3:day" tests
                                    ' IsInXDays(StartDate, -3), and so does "…:-3:day".
                                    Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.StartDate, v_ConditionFields(3).i_NegativeValue)
                                    Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.StartDate, 7 * v_ConditionFields(3).i_NegativeValue)
                                    Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsInXMonths(o_Wrapper.StartDate, v_ConditionFields(3).i_NegativeValue)
                                    ' Quarter is measured with IsInXYears and the same count as
                                    ' year. "…:overdue:1:quarter" and "…:overdue:1:year" therefore
                                    ' test the same window.
                                    Case enumAutoMarkerKeyword.amk_Quarter, enumAutoMarkerKeyword.amk_Year
                                       b_HasMarker = f_GetCalendar().IsInXYears(o_Wrapper.StartDate, v_ConditionFields(3).i_NegativeValue)
                                 End Select
                              Else
                                 ' Example: "task:startdate:overdue" with nothing after it matches
                                 ' every task whose start date is overdue, and field 4 is not
                                 ' read.
                                 b_HasMarker = True
                              End If
                           End If
                        ' All remaining forms need a task start date. The inner Select reads
                        ' field 2 again. "none" and "overdue" were taken by the outer Select
                        ' and cannot reach it, so an empty field 2 here simply means "has a
                        ' start date".
                        Case Else
                           ' HasTaskStartDate guards every calendar call below, so no period test
                           ' runs on a missing start date.
                           If o_Wrapper.HasTaskStartDate Then
                              Select Case v_ConditionFields(2).e_Keyword
                                 Case enumAutoMarkerKeyword.amk_Undefined : b_HasMarker = True
                                 ' Past takes its unit from field 3. A word there that is not a
                                 ' unit keyword, such as "days", reaches the unit-less IsPast
                                 ' fallback.
                                 Case enumAutoMarkerKeyword.amk_Past
                                    Select Case v_ConditionFields(3).e_Keyword
                                       Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsPastDay(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsPastWeek(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsPastMonth(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsPastQuarter(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsPastFQuarter(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsPastYear(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsPastFYear(o_Wrapper.StartDate)
                                       ' "past" with no unit, or with an unrecognised unit,
                                       ' falls back to the plain IsPast test. "last", "this"
                                       ' and "next" have no such fallback and return False
                                       ' without a unit.
                                       Case Else : b_HasMarker = f_GetCalendar().IsPast(o_Wrapper.StartDate)
                                    End Select
                                 ' Future mirrors past, including the fallback to IsFuture when
                                 ' field 3 has no unit or an unknown word.
                                 Case enumAutoMarkerKeyword.amk_Future
                                    Select Case v_ConditionFields(3).e_Keyword
                                       Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsFutureDay(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsFutureWeek(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsFutureMonth(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsFutureQuarter(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsFutureFQuarter(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsFutureYear(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsFutureFYear(o_Wrapper.StartDate)
                                       Case Else : b_HasMarker = f_GetCalendar().IsFuture(o_Wrapper.StartDate)
                                    End Select
                                 ' Today, yesterday and tomorrow do not read field 3, so
                                 ' "task:startdate:today:week" is the same as
                                 ' "task:startdate:today".
                                 Case enumAutoMarkerKeyword.amk_Today
                                    b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.StartDate)
                                 Case enumAutoMarkerKeyword.amk_Yesterday
                                    b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.StartDate)
                                 Case enumAutoMarkerKeyword.amk_Tomorrow
                                    b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.StartDate)
                                 ' With no unit, or a unit word that is not a keyword, none of the
                                 ' inner Cases match and the result stays False.
                                 Case enumAutoMarkerKeyword.amk_Last
                                    Select Case v_ConditionFields(3).e_Keyword
                                       ' For the "day" unit, "last", "this" and "next" are the
                                       ' same as yesterday, today and tomorrow.
                                       Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsLastWeek(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsLastMonth(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsLastQuarter(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsLastFQuarter(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsLastYear(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsLastFYear(o_Wrapper.StartDate)
                                    End Select
                                 Case enumAutoMarkerKeyword.amk_This
                                    Select Case v_ConditionFields(3).e_Keyword
                                       Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsThisWeek(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsThisMonth(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsThisQuarter(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsThisFQuarter(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsThisYear(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsThisFYear(o_Wrapper.StartDate)
                                    End Select
                                 Case enumAutoMarkerKeyword.amk_Next
                                    Select Case v_ConditionFields(3).e_Keyword
                                       Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsNextWeek(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsNextMonth(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsNextQuarter(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsNextFQuarter(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsNextYear(o_Wrapper.StartDate)
                                       Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsNextFYear(o_Wrapper.StartDate)
                                    End Select
                                 ' Also reached by any word in field 2 that no Case above handles.
                                 ' That word is not an integer, so nothing is tested and the
                                 ' result stays False.
                                 Case Else
                                    ' Count form: "task:startdate:3:day" calls
                                    ' IsInXDays(StartDate, 3), and "task:startdate:2:week"
                                    ' calls IsInXDays(StartDate, 14). Here the sign is kept,
                                    ' unlike the overdue form. Only day, week, month and year
                                    ' are acted on.
                                    If v_ConditionFields(2).b_IsInteger Then
                                       ' Example: "task:startdate:-2:day" tests
                                       ' IsInXDays(StartDate, -2), with the sign kept.
                                       ' "task:startdate:2:quarter" matches no unit here and stays
                                       ' False.
                                       Select Case v_ConditionFields(3).e_Keyword
                                          Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.StartDate, v_ConditionFields(2).i_Value)
                                          Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.StartDate, 7 * v_ConditionFields(2).i_Value)
                                          Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsInXMonths(o_Wrapper.StartDate, v_ConditionFields(2).i_Value)
                                          Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsInXYears(o_Wrapper.StartDate, v_ConditionFields(2).i_Value)
                                       End Select
                                    End If
                              End Select
                           End If
                     End Select
                  ' The task due-date rule mirrors the task start-date rule field by field:
                  ' field 2 holds the qualifier, field 3 the count or unit, and field 4 the
                  ' overdue unit.
                  Case enumAutoMarkerKeyword.amk_DueDate
                     ' Each form reads the same field positions as the start-date rule, but tests
                     ' DueDate through its own Has, No and HasOverdue properties.
                     Select Case v_ConditionFields(2).e_Keyword
                        Case enumAutoMarkerKeyword.amk_None
                           b_HasMarker = o_Wrapper.NoTaskDueDate
                        ' An overdue due date with an integer in field 3 is limited to a window
                        ' of that size, measured with i_NegativeValue. Without an integer in
                        ' field 3, any overdue due date matches.
                        Case enumAutoMarkerKeyword.amk_Overdue
                           ' HasOverdueTaskDueDate is the gate. The window in fields 3 and 4 is
                           ' tested only after it passes.
                           If o_Wrapper.HasOverdueTaskDueDate Then
                              If v_ConditionFields(3).b_IsInteger Then
                                 Select Case v_ConditionFields(4).e_Keyword
                                    Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.DueDate, v_ConditionFields(3).i_NegativeValue)
                                    ' Example: "task:duedate:overdue:2:week" calls
                                    ' IsInXDays(DueDate, 7 * -2), that is -14, and so does
                                    ' "…:-2:week".
                                    Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.DueDate, 7 * v_ConditionFields(3).i_NegativeValue)
                                    Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsInXMonths(o_Wrapper.DueDate, v_ConditionFields(3).i_NegativeValue)
                                    ' Quarter shares IsInXYears and the same count with year, as
                                    ' in the start-date overdue form.
                                    Case enumAutoMarkerKeyword.amk_Quarter, enumAutoMarkerKeyword.amk_Year
                                       b_HasMarker = f_GetCalendar().IsInXYears(o_Wrapper.DueDate, v_ConditionFields(3).i_NegativeValue)
                                 End Select
                              Else
                                 ' Without a count, any overdue due date matches, and field 4 is
                                 ' not read.
                                 b_HasMarker = True
                              End If
                           End If
                        Case Else
                           ' Every non-overdue form needs a due date. Without one, even
                           ' "task:duedate:past" stays False.
                           If o_Wrapper.HasTaskDueDate Then
                              Select Case v_ConditionFields(2).e_Keyword
                                 Case enumAutoMarkerKeyword.amk_Undefined : b_HasMarker = True
                                 Case enumAutoMarkerKeyword.amk_Past
                                    Select Case v_ConditionFields(3).e_Keyword
                                       Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsPastDay(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsPastWeek(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsPastMonth(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsPastQuarter(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsPastFQuarter(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsPastYear(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsPastFYear(o_Wrapper.DueDate)
                                       ' A unit-less "task:duedate:past", or one followed by an
                                       ' unknown word, falls back to IsPast on the due date.
                                       Case Else : b_HasMarker = f_GetCalendar().IsPast(o_Wrapper.DueDate)
                                    End Select
                                 Case enumAutoMarkerKeyword.amk_Future
                                    Select Case v_ConditionFields(3).e_Keyword
                                       Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsFutureDay(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsFutureWeek(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsFutureMonth(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsFutureQuarter(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsFutureFQuarter(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsFutureYear(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsFutureFYear(o_Wrapper.DueDate)
                                       Case Else : b_HasMarker = f_GetCalendar().IsFuture(o_Wrapper.DueDate)
                                    End Select
                                 Case enumAutoMarkerKeyword.amk_Today
                                    b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.DueDate)
                                 Case enumAutoMarkerKeyword.amk_Yesterday
                                    b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.DueDate)
                                 Case enumAutoMarkerKeyword.amk_Tomorrow
                                    b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.DueDate)
                                 Case enumAutoMarkerKeyword.amk_Last
                                    Select Case v_ConditionFields(3).e_Keyword
                                       Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsLastWeek(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsLastMonth(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsLastQuarter(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsLastFQuarter(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsLastYear(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsLastFYear(o_Wrapper.DueDate)
                                    End Select
                                 Case enumAutoMarkerKeyword.amk_This
                                    Select Case v_ConditionFields(3).e_Keyword
                                       Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsThisWeek(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsThisMonth(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsThisQuarter(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsThisFQuarter(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsThisYear(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsThisFYear(o_Wrapper.DueDate)
                                    End Select
                                 Case enumAutoMarkerKeyword.amk_Next
                                    Select Case v_ConditionFields(3).e_Keyword
                                       Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsNextWeek(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsNextMonth(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsNextQuarter(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsNextFQuarter(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsNextYear(o_Wrapper.DueDate)
                                       Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsNextFYear(o_Wrapper.DueDate)
                                    End Select
                                 ' Reached by a count in field 2, and also by any other word
                                 ' there. A word that is not an integer leaves the result False.
                                 Case Else
                                    If v_ConditionFields(2).b_IsInteger Then
                                       Select Case v_ConditionFields(3).e_Keyword
                                          Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.DueDate, v_ConditionFields(2).i_Value)
                                          ' Example: "task:duedate:3:week" calls
                                          ' IsInXDays(DueDate, 21).
                                          Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.DueDate, 7 * v_ConditionFields(2).i_Value)
                                          Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsInXMonths(o_Wrapper.DueDate, v_ConditionFields(2).i_Value)
                                          ' The count is passed as typed, so
                                          ' "task:duedate:-1:year" sends -1 to IsInXYears.
                                          Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsInXYears(o_Wrapper.DueDate, v_ConditionFields(2).i_Value)
                                       End Select
                                    End If
                              End Select
                           End If
                     End Select
                  ' "task:date" matches when either task date fits. Each sub-rule tests the due
                  ' date first and tries the start date only if that gave False.
                  Case enumAutoMarkerKeyword.amk_Date
                     ' Field 2 picks the form again, with the same positions as the start-date and
                     ' due-date task rules.
                     Select Case v_ConditionFields(2).e_Keyword
                        ' NoTaskDate is taken from the wrapper as it is. It is not built here from
                        ' the two single-date properties.
                        Case enumAutoMarkerKeyword.amk_None : b_HasMarker = o_Wrapper.NoTaskDate
                        ' Example: "task:date:overdue" matches a task whose start date is overdue,
                        ' even if its due date is not.
                        Case enumAutoMarkerKeyword.amk_Overdue
                           ' Either date being overdue opens the test. The window, if given, is
                           ' then checked on the due date first and on the start date second,
                           ' and each date is used only if the task has it.
                           If o_Wrapper.HasOverdueTaskStartDate Or o_Wrapper.HasOverdueTaskDueDate Then
                              ' Or evaluates both overdue properties before deciding. Only then is
                              ' the optional window read from fields 3 and 4.
                              If v_ConditionFields(3).b_IsInteger Then
                                 Select Case v_ConditionFields(4).e_Keyword
                                    Case enumAutoMarkerKeyword.amk_Day
                                       ' Only one of the two task dates may be set, so each is
                                       ' guarded by its own Has check before being passed to
                                       ' the calendar.
                                       If o_Wrapper.HasTaskDueDate Then
                                          ' Example: "task:date:overdue:3:day" first tries
                                          ' IsInXDays(DueDate, -3) and, if that fails,
                                          ' IsInXDays(StartDate, -3).
                                          b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.DueDate, v_ConditionFields(3).i_NegativeValue)
                                       End If
                                       ' The start date is tried whenever the due-date test did
                                       ' not match. It is tried whether or not the start date is
                                       ' itself overdue, because only the gate above looked at
                                       ' overdue status.
                                       If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                          b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.StartDate, v_ConditionFields(3).i_NegativeValue)
                                       End If
                                    Case enumAutoMarkerKeyword.amk_Week
                                       If o_Wrapper.HasTaskDueDate Then
                                          ' Weeks become days: a count of 2 gives 7 * -2 = -14 for
                                          ' whichever dates are tried.
                                          b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.DueDate, 7 * v_ConditionFields(3).i_NegativeValue)
                                       End If
                                       If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                          b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.StartDate, 7 * v_ConditionFields(3).i_NegativeValue)
                                       End If
                                    Case enumAutoMarkerKeyword.amk_Month
                                       If o_Wrapper.HasTaskDueDate Then
                                          b_HasMarker = f_GetCalendar().IsInXMonths(o_Wrapper.DueDate, v_ConditionFields(3).i_NegativeValue)
                                       End If
                                       If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                          b_HasMarker = f_GetCalendar().IsInXMonths(o_Wrapper.StartDate, v_ConditionFields(3).i_NegativeValue)
                                       End If
                                    ' As in the single-date rules, quarter uses the year window
                                    ' with the same count.
                                    Case enumAutoMarkerKeyword.amk_Year, enumAutoMarkerKeyword.amk_Quarter
                                       If o_Wrapper.HasTaskDueDate Then
                                          b_HasMarker = f_GetCalendar().IsInXYears(o_Wrapper.DueDate, v_ConditionFields(3).i_NegativeValue)
                                       End If
                                       If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                          b_HasMarker = f_GetCalendar().IsInXYears(o_Wrapper.StartDate, v_ConditionFields(3).i_NegativeValue)
                                       End If
                                 End Select
                              Else
                                 ' With no count, the overdue gate alone decides, so either
                                 ' overdue date is enough.
                                 b_HasMarker = True
                              End If
                           End If

                        Case Else
                           ' HasTaskDate gates the remaining "task:date" forms. An empty field
                           ' 2 then means "has either task date".
                           If o_Wrapper.HasTaskDate Then
                              Select Case v_ConditionFields(2).e_Keyword
                                 Case enumAutoMarkerKeyword.amk_Undefined : b_HasMarker = True
                                 Case enumAutoMarkerKeyword.amk_Past
                                    Select Case v_ConditionFields(3).e_Keyword
                                       Case enumAutoMarkerKeyword.amk_Day
                                          If o_Wrapper.HasTaskDueDate Then
                                             ' Each period test in "task:date" follows the same
                                             ' two steps: the due date first if the task has one,
                                             ' then the start date only if that did not match.
                                             b_HasMarker = f_GetCalendar().IsPastDay(o_Wrapper.DueDate)
                                          End If
                                          ' AndAlso skips the start-date check once the due date
                                          ' has matched, so the result is True when either date is
                                          ' in the period.
                                          If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                             b_HasMarker = f_GetCalendar().IsPastDay(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Week
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsPastWeek(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                             b_HasMarker = f_GetCalendar().IsPastWeek(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Month
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsPastMonth(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                             b_HasMarker = f_GetCalendar().IsPastMonth(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Quarter
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsPastQuarter(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                             b_HasMarker = f_GetCalendar().IsPastQuarter(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FQuarter
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsPastFQuarter(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                             b_HasMarker = f_GetCalendar().IsPastFQuarter(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Year
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsPastYear(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                             b_HasMarker = f_GetCalendar().IsPastYear(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FYear
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsPastFYear(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                             b_HasMarker = f_GetCalendar().IsPastFYear(o_Wrapper.StartDate)
                                          End If
                                       Case Else
                                          ' A unit-less past, or an unknown word in field 3, falls
                                          ' back to IsPast on either date.
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsPast(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                             b_HasMarker = f_GetCalendar().IsPast(o_Wrapper.StartDate)
                                          End If
                                    End Select
                                 Case enumAutoMarkerKeyword.amk_Future
                                    Select Case v_ConditionFields(3).e_Keyword
                                       Case enumAutoMarkerKeyword.amk_Day
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsFutureDay(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                             b_HasMarker = f_GetCalendar().IsFutureDay(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Week
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsFutureWeek(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                             b_HasMarker = f_GetCalendar().IsFutureWeek(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Month
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsFutureMonth(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                             b_HasMarker = f_GetCalendar().IsFutureMonth(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Quarter
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsFutureQuarter(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                             b_HasMarker = f_GetCalendar().IsFutureQuarter(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FQuarter
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsFutureFQuarter(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                             b_HasMarker = f_GetCalendar().IsFutureFQuarter(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Year
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsFutureYear(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                             b_HasMarker = f_GetCalendar().IsFutureYear(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FYear
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsFutureFYear(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                             b_HasMarker = f_GetCalendar().IsFutureFYear(o_Wrapper.StartDate)
                                          End If
                                       Case Else
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsFuture(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker AndAlso o_Wrapper.HasTaskStartDate Then
                                             b_HasMarker = f_GetCalendar().IsFuture(o_Wrapper.StartDate)
                                          End If
                                    End Select
                                 ' Example: "task:date:yesterday" matches a task whose due date
                                 ' fails IsYesterday but whose start date passes it.
                                 Case enumAutoMarkerKeyword.amk_Yesterday
                                    If o_Wrapper.HasTaskDueDate Then
                                       b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.DueDate)
                                    End If
                                    ' The nested If keeps the same order as AndAlso above: the
                                    ' start date is checked only after the due date failed or was
                                    ' missing.
                                    If Not b_HasMarker Then
                                       If o_Wrapper.HasTaskStartDate Then
                                          b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.StartDate)
                                       End If
                                    End If
                                 Case enumAutoMarkerKeyword.amk_Today
                                    If o_Wrapper.HasTaskDueDate Then
                                       b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.DueDate)
                                    End If
                                    If Not b_HasMarker Then
                                       If o_Wrapper.HasTaskStartDate Then
                                          b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.StartDate)
                                       End If
                                    End If
                                 Case enumAutoMarkerKeyword.amk_Tomorrow
                                    If o_Wrapper.HasTaskDueDate Then
                                       b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.DueDate)
                                    End If
                                    If Not b_HasMarker Then
                                       If o_Wrapper.HasTaskStartDate Then
                                          b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.StartDate)
                                       End If
                                    End If
                                 ' Last takes its unit from field 3, with day mapped to
                                 ' IsYesterday. Without a unit, nothing is tested.
                                 Case enumAutoMarkerKeyword.amk_Last
                                    Select Case v_ConditionFields(3).e_Keyword
                                       Case enumAutoMarkerKeyword.amk_Day
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.StartDate)
                                             End If
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Week
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsLastWeek(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsLastWeek(o_Wrapper.StartDate)
                                             End If
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Month
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsLastMonth(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsLastMonth(o_Wrapper.StartDate)
                                             End If
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Quarter
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsLastQuarter(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsLastQuarter(o_Wrapper.StartDate)
                                             End If
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FQuarter
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsLastFQuarter(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsLastFQuarter(o_Wrapper.StartDate)
                                             End If
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Year
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsLastYear(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsLastYear(o_Wrapper.StartDate)
                                             End If
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FYear
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsLastFYear(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsLastFYear(o_Wrapper.StartDate)
                                             End If
                                          End If
                                    End Select
                                 ' With day, this uses IsToday. The other units call the
                                 ' current-period tests on either date, due date first.
                                 Case enumAutoMarkerKeyword.amk_This
                                    Select Case v_ConditionFields(3).e_Keyword
                                       Case enumAutoMarkerKeyword.amk_Day
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.StartDate)
                                             End If
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Week
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsThisWeek(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsThisWeek(o_Wrapper.StartDate)
                                             End If
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Month
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsThisMonth(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsThisMonth(o_Wrapper.StartDate)
                                             End If
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Quarter
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsThisQuarter(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsThisQuarter(o_Wrapper.StartDate)
                                             End If
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FQuarter
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsThisFQuarter(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsThisFQuarter(o_Wrapper.StartDate)
                                             End If
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Year
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsThisYear(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsThisYear(o_Wrapper.StartDate)
                                             End If
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FYear
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsThisFYear(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsThisFYear(o_Wrapper.StartDate)
                                             End If
                                          End If
                                    End Select
                                 ' With day, next uses IsTomorrow. The other units call the
                                 ' next-period tests, and a missing unit leaves the result False.
                                 Case enumAutoMarkerKeyword.amk_Next
                                    Select Case v_ConditionFields(3).e_Keyword
                                       Case enumAutoMarkerKeyword.amk_Day
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.StartDate)
                                             End If
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Week
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsNextWeek(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsNextWeek(o_Wrapper.StartDate)
                                             End If
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Month
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsNextMonth(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsNextMonth(o_Wrapper.StartDate)
                                             End If
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Quarter
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsNextQuarter(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsNextQuarter(o_Wrapper.StartDate)
                                             End If
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FQuarter
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsNextFQuarter(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsNextFQuarter(o_Wrapper.StartDate)
                                             End If
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Year
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsNextYear(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsNextYear(o_Wrapper.StartDate)
                                             End If
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FYear
                                          If o_Wrapper.HasTaskDueDate Then
                                             b_HasMarker = f_GetCalendar().IsNextFYear(o_Wrapper.DueDate)
                                          End If
                                          If Not b_HasMarker Then
                                             If o_Wrapper.HasTaskStartDate Then
                                                b_HasMarker = f_GetCalendar().IsNextFYear(o_Wrapper.StartDate)
                                             End If
                                          End If
                                    End Select
                                 Case Else
                                    ' Count form for "task:date". "task:date:3:day" is true if
                                    ' the due date or the start date passes IsInXDays with 3.
                                    ' Weeks are multiplied by 7, and other units give False.
                                    If v_ConditionFields(2).b_IsInteger Then
                                       Select Case v_ConditionFields(3).e_Keyword
                                          Case enumAutoMarkerKeyword.amk_Day
                                             If o_Wrapper.HasTaskDueDate Then
                                                b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.DueDate, v_ConditionFields(2).i_Value)
                                             End If
                                             If Not b_HasMarker Then
                                                If o_Wrapper.HasTaskStartDate Then
                                                   b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.StartDate, v_ConditionFields(2).i_Value)
                                                End If
                                             End If
                                          Case enumAutoMarkerKeyword.amk_Week
                                             If o_Wrapper.HasTaskDueDate Then
                                                ' Example: "task:date:3:week" passes 21 to IsInXDays
                                                ' for each date tried.
                                                b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.DueDate, 7 * v_ConditionFields(2).i_Value)
                                             End If
                                             If Not b_HasMarker Then
                                                If o_Wrapper.HasTaskStartDate Then
                                                   b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.StartDate, 7 * v_ConditionFields(2).i_Value)
                                                End If
                                             End If
                                          Case enumAutoMarkerKeyword.amk_Month
                                             If o_Wrapper.HasTaskDueDate Then
                                                ' Example: "task:date:2:month" calls IsInXMonths
                                                ' with 2 on the due date, then on the start date if
                                                ' the first test failed.
                                                b_HasMarker = f_GetCalendar().IsInXMonths(o_Wrapper.DueDate, v_ConditionFields(2).i_Value)
                                             End If
                                             If Not b_HasMarker Then
                                                If o_Wrapper.HasTaskStartDate Then
                                                   b_HasMarker = f_GetCalendar().IsInXMonths(o_Wrapper.StartDate, v_ConditionFields(2).i_Value)
                                                End If
                                             End If
                                          Case enumAutoMarkerKeyword.amk_Year
                                             If o_Wrapper.HasTaskDueDate Then
                                                b_HasMarker = f_GetCalendar().IsInXYears(o_Wrapper.DueDate, v_ConditionFields(2).i_Value)
                                             End If
                                             If Not b_HasMarker Then
                                                If o_Wrapper.HasTaskStartDate Then
                                                   b_HasMarker = f_GetCalendar().IsInXYears(o_Wrapper.StartDate, v_ConditionFields(2).i_Value)
                                                End If
                                             End If
                                       End Select
                                    End If
                              End Select
                           End If
                     End Select
                  ' "task:dates" requires both task dates to fit every test.
                  Case enumAutoMarkerKeyword.amk_Dates
                     ' The field positions are the same as in "task:date", but every form here
                     ' needs both dates to fit.
                     Select Case v_ConditionFields(2).e_Keyword
                        Case enumAutoMarkerKeyword.amk_None
                           ' NoTaskDates is taken from the wrapper as it is, in the same way as
                           ' NoTaskDate above.
                           b_HasMarker = o_Wrapper.NoTaskDates
                        ' Example: a task with only its due date overdue fails
                        ' "task:dates:overdue", because both overdue properties must be True.
                        Case enumAutoMarkerKeyword.amk_Overdue
                           ' Both dates must be overdue. The optional window must then hold for
                           ' both dates, measured with the same i_NegativeValue.
                           If o_Wrapper.HasOverdueTaskStartDate And o_Wrapper.HasOverdueTaskDueDate Then
                              If v_ConditionFields(3).b_IsInteger Then
                                 Select Case v_ConditionFields(4).e_Keyword
                                    Case enumAutoMarkerKeyword.amk_Day
                                       ' "And" evaluates both calls. For example,
                                       ' "task:dates:overdue:3:day" needs both dates to pass
                                       ' IsInXDays(…, -3).
                                       b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.DueDate, v_ConditionFields(3).i_NegativeValue) And
                                                     f_GetCalendar().IsInXDays(o_Wrapper.StartDate, v_ConditionFields(3).i_NegativeValue)
                                    ' A count of 2 gives 7 * -2 = -14 days for both calls.
                                    Case enumAutoMarkerKeyword.amk_Week
                                       b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.DueDate, 7 * v_ConditionFields(3).i_NegativeValue) And
                                                     f_GetCalendar().IsInXDays(o_Wrapper.StartDate, 7 * v_ConditionFields(3).i_NegativeValue)
                                    Case enumAutoMarkerKeyword.amk_Month
                                       b_HasMarker = f_GetCalendar().IsInXMonths(o_Wrapper.DueDate, v_ConditionFields(3).i_NegativeValue) And
                                                     f_GetCalendar().IsInXMonths(o_Wrapper.StartDate, v_ConditionFields(3).i_NegativeValue)
                                    ' Quarter and year share IsInXYears with the same count, and
                                    ' both dates must pass.
                                    Case enumAutoMarkerKeyword.amk_Quarter, enumAutoMarkerKeyword.amk_Year
                                       b_HasMarker = f_GetCalendar().IsInXYears(o_Wrapper.DueDate, v_ConditionFields(3).i_NegativeValue) And
                                                     f_GetCalendar().IsInXYears(o_Wrapper.StartDate, v_ConditionFields(3).i_NegativeValue)
                                 End Select
                              Else
                                 ' Without a count, both dates being overdue is enough, and field
                                 ' 4 is not read.
                                 b_HasMarker = True
                              End If
                           End If
                        Case Else
                           ' The remaining forms need both task dates. An empty field 2 then
                           ' means "has both".
                           If o_Wrapper.HasTaskDates Then
                              ' Field 2 is read again here. None and overdue were taken by the
                              ' outer Select, so they cannot arrive.
                              Select Case v_ConditionFields(2).e_Keyword
                                 Case enumAutoMarkerKeyword.amk_Undefined : b_HasMarker = True
                                 Case enumAutoMarkerKeyword.amk_Past
                                    Select Case v_ConditionFields(3).e_Keyword
                                       Case enumAutoMarkerKeyword.amk_Day
                                          ' The start date is tested only when the due date
                                          ' passes. If the due date fails, the result stays
                                          ' False.
                                          If f_GetCalendar().IsPastDay(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsPastDay(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Week
                                          If f_GetCalendar().IsPastWeek(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsPastWeek(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Month
                                          If f_GetCalendar().IsPastMonth(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsPastMonth(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Quarter
                                          If f_GetCalendar().IsPastQuarter(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsPastQuarter(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FQuarter
                                          If f_GetCalendar().IsPastFQuarter(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsPastFQuarter(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Year
                                          If f_GetCalendar().IsPastYear(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsPastYear(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FYear
                                          If f_GetCalendar().IsPastFYear(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsPastFYear(o_Wrapper.StartDate)
                                          End If
                                       ' With no unit or an unknown word, both dates must pass
                                       ' IsPast, the due date checked first.
                                       Case Else
                                          If f_GetCalendar().IsPast(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsPast(o_Wrapper.StartDate)
                                          End If
                                    End Select
                                 Case enumAutoMarkerKeyword.amk_Future
                                    Select Case v_ConditionFields(3).e_Keyword
                                       Case enumAutoMarkerKeyword.amk_Day
                                          If f_GetCalendar().IsFutureDay(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsFutureDay(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Week
                                          If f_GetCalendar().IsFutureWeek(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsFutureWeek(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Month
                                          If f_GetCalendar().IsFutureMonth(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsFutureMonth(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Quarter
                                          If f_GetCalendar().IsFutureQuarter(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsFutureQuarter(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FQuarter
                                          If f_GetCalendar().IsFutureFQuarter(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsFutureFQuarter(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Year
                                          If f_GetCalendar().IsFutureYear(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsFutureYear(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FYear
                                          If f_GetCalendar().IsFutureFYear(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsFutureFYear(o_Wrapper.StartDate)
                                          End If
                                       Case Else
                                          If f_GetCalendar().IsFuture(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsFuture(o_Wrapper.StartDate)
                                          End If
                                    End Select
                                 ' Yesterday, today and tomorrow need both dates to pass the same
                                 ' test, due date first.
                                 Case enumAutoMarkerKeyword.amk_Yesterday
                                    If f_GetCalendar().IsYesterday(o_Wrapper.DueDate) Then
                                       b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.StartDate)
                                    End If
                                 Case enumAutoMarkerKeyword.amk_Today
                                    If f_GetCalendar().IsToday(o_Wrapper.DueDate) Then
                                       b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.StartDate)
                                    End If
                                 Case enumAutoMarkerKeyword.amk_Tomorrow
                                    If f_GetCalendar().IsTomorrow(o_Wrapper.DueDate) Then
                                       b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.StartDate)
                                    End If
                                 ' Last, this and next need a unit in field 3. Without one, the
                                 ' result stays False.
                                 Case enumAutoMarkerKeyword.amk_Last
                                    Select Case v_ConditionFields(3).e_Keyword
                                       Case enumAutoMarkerKeyword.amk_Day
                                          If f_GetCalendar().IsYesterday(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Week
                                          If f_GetCalendar().IsLastWeek(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsLastWeek(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Month
                                          If f_GetCalendar().IsLastMonth(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsLastMonth(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Quarter
                                          If f_GetCalendar().IsLastQuarter(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsLastQuarter(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FQuarter
                                          If f_GetCalendar().IsLastFQuarter(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsLastFQuarter(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Year
                                          If f_GetCalendar().IsLastYear(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsLastYear(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FYear
                                          If f_GetCalendar().IsLastFYear(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsLastFYear(o_Wrapper.StartDate)
                                          End If
                                    End Select
                                 Case enumAutoMarkerKeyword.amk_This
                                    Select Case v_ConditionFields(3).e_Keyword
                                       Case enumAutoMarkerKeyword.amk_Day
                                          If f_GetCalendar().IsToday(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Week
                                          If f_GetCalendar().IsThisWeek(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsThisWeek(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Month
                                          If f_GetCalendar().IsThisMonth(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsThisMonth(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Quarter
                                          If f_GetCalendar().IsThisQuarter(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsThisQuarter(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FQuarter
                                          If f_GetCalendar().IsThisFQuarter(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsThisFQuarter(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Year
                                          If f_GetCalendar().IsThisYear(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsThisYear(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FYear
                                          If f_GetCalendar().IsThisFYear(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsThisFYear(o_Wrapper.StartDate)
                                          End If
                                    End Select
                                 Case enumAutoMarkerKeyword.amk_Next
                                    Select Case v_ConditionFields(3).e_Keyword
                                       Case enumAutoMarkerKeyword.amk_Day
                                          If f_GetCalendar().IsTomorrow(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Week
                                          If f_GetCalendar().IsNextWeek(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsNextWeek(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Month
                                          If f_GetCalendar().IsNextMonth(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsNextMonth(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Quarter
                                          If f_GetCalendar().IsNextQuarter(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsNextQuarter(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FQuarter
                                          If f_GetCalendar().IsNextFQuarter(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsNextFQuarter(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_Year
                                          If f_GetCalendar().IsNextYear(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsNextYear(o_Wrapper.StartDate)
                                          End If
                                       Case enumAutoMarkerKeyword.amk_FYear
                                          If f_GetCalendar().IsNextFYear(o_Wrapper.DueDate) Then
                                             b_HasMarker = f_GetCalendar().IsNextFYear(o_Wrapper.StartDate)
                                          End If
                                    End Select
                                 ' Only an integer in field 2 leads to a test. Any other word
                                 ' leaves the result False.
                                 Case Else
                                    If v_ConditionFields(2).b_IsInteger Then
                                       Select Case v_ConditionFields(3).e_Keyword
                                          Case enumAutoMarkerKeyword.amk_Day
                                             ' Count form for "task:dates". Both dates must lie
                                             ' in the same forward window, for example
                                             ' "task:dates:1:month" needs both to pass
                                             ' IsInXMonths(…, 1).
                                             b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.StartDate, v_ConditionFields(2).i_Value) And
                                                           f_GetCalendar().IsInXDays(o_Wrapper.DueDate, v_ConditionFields(2).i_Value)
                                          ' Example: "task:dates:1:week" needs both dates to pass
                                          ' IsInXDays with 7.
                                          Case enumAutoMarkerKeyword.amk_Week
                                             b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.StartDate, 7 * v_ConditionFields(2).i_Value) And
                                                           f_GetCalendar().IsInXDays(o_Wrapper.DueDate, 7 * v_ConditionFields(2).i_Value)
                                          Case enumAutoMarkerKeyword.amk_Month
                                             b_HasMarker = f_GetCalendar().IsInXMonths(o_Wrapper.StartDate, v_ConditionFields(2).i_Value) And
                                                           f_GetCalendar().IsInXMonths(o_Wrapper.DueDate, v_ConditionFields(2).i_Value)
                                          Case enumAutoMarkerKeyword.amk_Year
                                             b_HasMarker = f_GetCalendar().IsInXYears(o_Wrapper.StartDate, v_ConditionFields(2).i_Value) And
                                                           f_GetCalendar().IsInXYears(o_Wrapper.DueDate, v_ConditionFields(2).i_Value)
                                       End Select
                                    End If
                              End Select
                           End If
                     End Select
               End Select

            End If

         ' Topic-level start date. The fields sit one position earlier than in the
         ' "task:startdate" form: field 1 holds the qualifier or count, and field 2 holds the
         ' unit. There is no overdue form here, so "startdate:overdue" reaches Case Else, is
         ' not an integer, and stays False.
         Case enumAutoMarkerKeyword.amk_StartDate
            ' "startdate:none" is true exactly when the topic has no start date. Every other
            ' form requires one.
            If v_ConditionFields(1).e_Keyword = enumAutoMarkerKeyword.amk_None Then
               b_HasMarker = Not o_Wrapper.HasStartDate
            Else
               If o_Wrapper.HasStartDate Then
                  Select Case v_ConditionFields(1).e_Keyword
                     ' Example: "startdate" alone matches every topic with a start date.
                     Case enumAutoMarkerKeyword.amk_Undefined : b_HasMarker = True
                     ' Past with no unit falls back to IsPast. A unit word that is not a keyword,
                     ' such as "days", reaches the same fallback.
                     Case enumAutoMarkerKeyword.amk_Past
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsPastDay(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsPastWeek(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsPastMonth(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsPastQuarter(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsPastFQuarter(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsPastYear(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsPastFYear(o_Wrapper.StartDate)
                           Case Else : b_HasMarker = f_GetCalendar().IsPast(o_Wrapper.StartDate)
                        End Select
                     ' Future mirrors past, so "startdate:future" and "startdate:future:soon" both
                     ' end in IsFuture.
                     Case enumAutoMarkerKeyword.amk_Future
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsFutureDay(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsFutureWeek(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsFutureMonth(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsFutureQuarter(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsFutureFQuarter(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsFutureYear(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsFutureFYear(o_Wrapper.StartDate)
                           Case Else : b_HasMarker = f_GetCalendar().IsFuture(o_Wrapper.StartDate)
                        End Select
                     ' The single-day words ignore field 2, so "startdate:today:week" is the same
                     ' as "startdate:today".
                     Case enumAutoMarkerKeyword.amk_Yesterday : b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.StartDate)
                     Case enumAutoMarkerKeyword.amk_Today : b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.StartDate)
                     Case enumAutoMarkerKeyword.amk_Tomorrow : b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.StartDate)
                     ' Last needs a unit, so "startdate:last" alone leaves the result False.
                     Case enumAutoMarkerKeyword.amk_Last
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsLastWeek(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsLastMonth(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsLastQuarter(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsLastFQuarter(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsLastYear(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsLastFYear(o_Wrapper.StartDate)
                        End Select
                     Case enumAutoMarkerKeyword.amk_This
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsThisWeek(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsThisMonth(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsThisQuarter(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsThisFQuarter(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsThisYear(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsThisFYear(o_Wrapper.StartDate)
                        End Select
                     Case enumAutoMarkerKeyword.amk_Next
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsNextWeek(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsNextMonth(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsNextQuarter(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsNextFQuarter(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsNextYear(o_Wrapper.StartDate)
                           Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsNextFYear(o_Wrapper.StartDate)
                        End Select
                     ' Also reached by any non-keyword word in field 1. Its b_IsInteger is False,
                     ' so nothing is tested.
                     Case Else
                        ' Count form, with the sign kept. "startdate:3:day" calls
                        ' IsInXDays(StartDate, 3), and "startdate:2:week" calls
                        ' IsInXDays(StartDate, 14). Only day, week, month and year are accepted
                        ' as units. Quarter, fquarter or a missing unit leave the result False.
                        If v_ConditionFields(1).b_IsInteger Then
                           Select Case v_ConditionFields(2).e_Keyword
                              Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.StartDate, v_ConditionFields(1).i_Value)
                              Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.StartDate, 7 * v_ConditionFields(1).i_Value)
                              Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsInXMonths(o_Wrapper.StartDate, v_ConditionFields(1).i_Value)
                              ' Example: "startdate:1:year" passes 1 to IsInXYears, and
                              ' "startdate:-1:year" passes -1.
                              Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsInXYears(o_Wrapper.StartDate, v_ConditionFields(1).i_Value)
                           End Select
                        End If
                  End Select
               End If
            End If

         ' Topic-level due date, laid out exactly like the start-date rule above: field 1 holds
         ' the qualifier or count, and field 2 holds the unit. It has no overdue form.
         Case enumAutoMarkerKeyword.amk_DueDate
            ' Example: "duedate:no" is the same as "duedate:none", since both words parse to
            ' amk_None.
            If v_ConditionFields(1).e_Keyword = enumAutoMarkerKeyword.amk_None Then
               b_HasMarker = Not o_Wrapper.HasDueDate
            Else
               If o_Wrapper.HasDueDate Then
                  Select Case v_ConditionFields(1).e_Keyword
                     Case enumAutoMarkerKeyword.amk_Undefined : b_HasMarker = True
                     Case enumAutoMarkerKeyword.amk_Past
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsPastDay(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsPastWeek(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsPastMonth(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsPastQuarter(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsPastFQuarter(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsPastYear(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsPastFYear(o_Wrapper.DueDate)
                           ' A unit word that is not a keyword falls back to IsPast here as well.
                           Case Else : b_HasMarker = f_GetCalendar().IsPast(o_Wrapper.DueDate)
                        End Select
                     Case enumAutoMarkerKeyword.amk_Future
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsFutureDay(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsFutureWeek(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsFutureMonth(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsFutureQuarter(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsFutureFQuarter(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsFutureYear(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsFutureFYear(o_Wrapper.DueDate)
                           Case Else : b_HasMarker = f_GetCalendar().IsFuture(o_Wrapper.DueDate)
                        End Select
                     ' Yesterday, today and tomorrow ignore field 2 for the due date, as they do
                     ' for the start date.
                     Case enumAutoMarkerKeyword.amk_Yesterday : b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.DueDate)
                     Case enumAutoMarkerKeyword.amk_Today : b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.DueDate)
                     Case enumAutoMarkerKeyword.amk_Tomorrow : b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.DueDate)
                     Case enumAutoMarkerKeyword.amk_Last
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsLastWeek(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsLastMonth(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsLastQuarter(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsLastFQuarter(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsLastYear(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsLastFYear(o_Wrapper.DueDate)
                        End Select
                     Case enumAutoMarkerKeyword.amk_This
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsThisWeek(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsThisMonth(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsThisQuarter(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsThisFQuarter(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsThisYear(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsThisFYear(o_Wrapper.DueDate)
                        End Select
                     Case enumAutoMarkerKeyword.amk_Next
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsNextWeek(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsNextMonth(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Quarter : b_HasMarker = f_GetCalendar().IsNextQuarter(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_FQuarter : b_HasMarker = f_GetCalendar().IsNextFQuarter(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsNextYear(o_Wrapper.DueDate)
                           Case enumAutoMarkerKeyword.amk_FYear : b_HasMarker = f_GetCalendar().IsNextFYear(o_Wrapper.DueDate)
                        End Select
                     Case Else
                        ' "duedate:N:unit" works like the start-date count. Weeks are
                        ' multiplied by 7, and only day, week, month and year are acted on.
                        If v_ConditionFields(1).b_IsInteger Then
                           Select Case v_ConditionFields(2).e_Keyword
                              ' Example: "duedate:0:day" passes 0 to IsInXDays. What a window of 0
                              ' covers is decided by the calendar.
                              Case enumAutoMarkerKeyword.amk_Day : b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.DueDate, v_ConditionFields(1).i_Value)
                              Case enumAutoMarkerKeyword.amk_Week : b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.DueDate, 7 * v_ConditionFields(1).i_Value)
                              ' Month counts go to IsInXMonths unchanged, with the sign as typed.
                              Case enumAutoMarkerKeyword.amk_Month : b_HasMarker = f_GetCalendar().IsInXMonths(o_Wrapper.DueDate, v_ConditionFields(1).i_Value)
                              Case enumAutoMarkerKeyword.amk_Year : b_HasMarker = f_GetCalendar().IsInXYears(o_Wrapper.DueDate, v_ConditionFields(1).i_Value)
                           End Select
                        End If
                  End Select
               End If
            End If

         ' Topic-level "date" matches when either date fits. The due date is tested first, and
         ' the start date only if the due date gave False, so the result is an OR of the two
         ' tests.
         Case enumAutoMarkerKeyword.amk_Date
            ' Unlike "task:date", the none form here is computed as Not HasDate rather than taken
            ' from a separate No property.
            If v_ConditionFields(1).e_Keyword = enumAutoMarkerKeyword.amk_None Then
               b_HasMarker = Not o_Wrapper.HasDate
            Else
               If o_Wrapper.HasDate Then
                  Select Case v_ConditionFields(1).e_Keyword
                     ' Example: "date" alone matches any topic for which HasDate is True.
                     Case enumAutoMarkerKeyword.amk_Undefined : b_HasMarker = True
                     Case enumAutoMarkerKeyword.amk_Past
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day
                              ' Each date is guarded by its own Has check, because a topic
                              ' passing HasDate may carry only one of the two dates.
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsPastDay(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsPastDay(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Week
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsPastWeek(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsPastWeek(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Month
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsPastMonth(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsPastMonth(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Quarter
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsPastQuarter(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsPastQuarter(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_FQuarter
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsPastFQuarter(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsPastFQuarter(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Year
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsPastYear(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsPastYear(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_FYear
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsPastFYear(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsPastFYear(o_Wrapper.StartDate)
                                 End If
                              End If
                           ' A unit-less past, or an unknown word in field 2, falls back to IsPast
                           ' on either date.
                           Case Else
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsPast(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsPast(o_Wrapper.StartDate)
                                 End If
                              End If
                        End Select
                     Case enumAutoMarkerKeyword.amk_Future
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsFutureDay(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsFutureDay(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Week
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsFutureWeek(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsFutureWeek(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Month
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsFutureMonth(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsFutureMonth(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Quarter
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsFutureQuarter(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsFutureQuarter(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_FQuarter
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsFutureFQuarter(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsFutureFQuarter(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Year
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsFutureYear(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsFutureYear(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_FYear
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsFutureFYear(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsFutureFYear(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case Else
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsFuture(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsFuture(o_Wrapper.StartDate)
                                 End If
                              End If
                        End Select
                     ' Example: "date:yesterday" matches a topic whose due date fails IsYesterday
                     ' but whose start date passes it.
                     Case enumAutoMarkerKeyword.amk_Yesterday
                        If o_Wrapper.HasDueDate Then
                           b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.DueDate)
                        End If
                        If Not b_HasMarker Then
                           If o_Wrapper.HasStartDate Then
                              b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.StartDate)
                           End If
                        End If
                     Case enumAutoMarkerKeyword.amk_Today
                        If o_Wrapper.HasDueDate Then
                           b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.DueDate)
                        End If
                        If Not b_HasMarker Then
                           If o_Wrapper.HasStartDate Then
                              b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.StartDate)
                           End If
                        End If
                     Case enumAutoMarkerKeyword.amk_Tomorrow
                        If o_Wrapper.HasDueDate Then
                           b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.DueDate)
                        End If
                        If Not b_HasMarker Then
                           If o_Wrapper.HasStartDate Then
                              b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.StartDate)
                           End If
                        End If
                     ' Last with day is IsYesterday. Without a unit, nothing is tested and the
                     ' result stays False.
                     Case enumAutoMarkerKeyword.amk_Last
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Week
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsLastWeek(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsLastWeek(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Month
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsLastMonth(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsLastMonth(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Quarter
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsLastQuarter(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsLastQuarter(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_FQuarter
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsLastFQuarter(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsLastFQuarter(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Year
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsLastYear(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsLastYear(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_FYear
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsLastFYear(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsLastFYear(o_Wrapper.StartDate)
                                 End If
                              End If
                        End Select
                     Case enumAutoMarkerKeyword.amk_This
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Week
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsThisWeek(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsThisWeek(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Month
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsThisMonth(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsThisMonth(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Quarter
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsThisQuarter(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsThisQuarter(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_FQuarter
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsThisFQuarter(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsThisFQuarter(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Year
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsThisYear(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsThisYear(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_FYear
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsThisFYear(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsThisFYear(o_Wrapper.StartDate)
                                 End If
                              End If
                        End Select
                     Case enumAutoMarkerKeyword.amk_Next
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Week
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsNextWeek(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsNextWeek(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Month
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsNextMonth(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsNextMonth(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Quarter
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsNextQuarter(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsNextQuarter(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_FQuarter
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsNextFQuarter(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsNextFQuarter(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_Year
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsNextYear(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsNextYear(o_Wrapper.StartDate)
                                 End If
                              End If
                           Case enumAutoMarkerKeyword.amk_FYear
                              If o_Wrapper.HasDueDate Then
                                 b_HasMarker = f_GetCalendar().IsNextFYear(o_Wrapper.DueDate)
                              End If
                              If Not b_HasMarker Then
                                 If o_Wrapper.HasStartDate Then
                                    b_HasMarker = f_GetCalendar().IsNextFYear(o_Wrapper.StartDate)
                                 End If
                              End If
                        End Select
                     Case Else
                        ' Count form of "date". "date:3:day" is true if either the due date or
                        ' the start date passes IsInXDays with 3.
                        If v_ConditionFields(1).b_IsInteger Then
                           ' The units are the four count units: day, week, month and year.
                           ' Quarter, fquarter and fyear leave the result False.
                           Select Case v_ConditionFields(2).e_Keyword
                              Case enumAutoMarkerKeyword.amk_Day
                                 If o_Wrapper.HasDueDate Then
                                    b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.DueDate, v_ConditionFields(1).i_Value)
                                 End If
                                 If Not b_HasMarker Then
                                    If o_Wrapper.HasStartDate Then
                                       b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.StartDate, v_ConditionFields(1).i_Value)
                                    End If
                                 End If
                              Case enumAutoMarkerKeyword.amk_Week
                                 If o_Wrapper.HasDueDate Then
                                    ' Example: "date:2:week" passes 14 to IsInXDays, for the due
                                    ' date first.
                                    b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.DueDate, 7 * v_ConditionFields(1).i_Value)
                                 End If
                                 If Not b_HasMarker Then
                                    If o_Wrapper.HasStartDate Then
                                       b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.StartDate, 7 * v_ConditionFields(1).i_Value)
                                    End If
                                 End If
                              Case enumAutoMarkerKeyword.amk_Month
                                 If o_Wrapper.HasDueDate Then
                                    b_HasMarker = f_GetCalendar().IsInXMonths(o_Wrapper.DueDate, v_ConditionFields(1).i_Value)
                                 End If
                                 If Not b_HasMarker Then
                                    If o_Wrapper.HasStartDate Then
                                       b_HasMarker = f_GetCalendar().IsInXMonths(o_Wrapper.StartDate, v_ConditionFields(1).i_Value)
                                    End If
                                 End If
                              Case enumAutoMarkerKeyword.amk_Year
                                 If o_Wrapper.HasDueDate Then
                                    b_HasMarker = f_GetCalendar().IsInXYears(o_Wrapper.DueDate, v_ConditionFields(1).i_Value)
                                 End If
                                 If Not b_HasMarker Then
                                    If o_Wrapper.HasStartDate Then
                                       b_HasMarker = f_GetCalendar().IsInXYears(o_Wrapper.StartDate, v_ConditionFields(1).i_Value)
                                    End If
                                 End If
                           End Select
                        End If
                  End Select
               End If
            End If

         ' Topic-level "dates" requires both dates to fit. Each period test on the due date
         ' must pass before the start date is even tested, so the result is an AND.
         Case enumAutoMarkerKeyword.amk_Dates
            ' Example: "dates:none" is Not HasDates, and fields 2 to 4 are not read.
            If v_ConditionFields(1).e_Keyword = enumAutoMarkerKeyword.amk_None Then
               b_HasMarker = Not o_Wrapper.HasDates
            Else
               If o_Wrapper.HasDates Then
                  Select Case v_ConditionFields(1).e_Keyword
                     ' Example: "dates" alone matches when HasDates is True.
                     Case enumAutoMarkerKeyword.amk_Undefined : b_HasMarker = True
                     Case enumAutoMarkerKeyword.amk_Past
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day
                              ' Neither date is checked on its own here. The only guard is the
                              ' HasDates test above.
                              If f_GetCalendar().IsPastDay(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsPastDay(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Week
                              If f_GetCalendar().IsPastWeek(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsPastWeek(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Month
                              If f_GetCalendar().IsPastMonth(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsPastMonth(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Quarter
                              If f_GetCalendar().IsPastQuarter(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsPastQuarter(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_FQuarter
                              If f_GetCalendar().IsPastFQuarter(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsPastFQuarter(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Year
                              If f_GetCalendar().IsPastYear(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsPastYear(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_FYear
                              If f_GetCalendar().IsPastFYear(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsPastFYear(o_Wrapper.StartDate)
                              End If
                           ' With no unit or an unknown word, both dates must pass IsPast, the due
                           ' date checked first.
                           Case Else
                              If f_GetCalendar().IsPast(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsPast(o_Wrapper.StartDate)
                              End If
                        End Select
                     Case enumAutoMarkerKeyword.amk_Future
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day
                              If f_GetCalendar().IsFutureDay(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsFutureDay(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Week
                              If f_GetCalendar().IsFutureWeek(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsFutureWeek(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Month
                              If f_GetCalendar().IsFutureMonth(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsFutureMonth(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Quarter
                              If f_GetCalendar().IsFutureQuarter(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsFutureQuarter(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_FQuarter
                              If f_GetCalendar().IsFutureFQuarter(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsFutureFQuarter(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Year
                              If f_GetCalendar().IsFutureYear(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsFutureYear(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_FYear
                              If f_GetCalendar().IsFutureFYear(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsFutureFYear(o_Wrapper.StartDate)
                              End If
                           Case Else
                              If f_GetCalendar().IsFuture(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsFuture(o_Wrapper.StartDate)
                              End If
                        End Select
                     ' The single-day words need both dates to pass the same test and ignore field
                     ' 2.
                     Case enumAutoMarkerKeyword.amk_Yesterday
                        If f_GetCalendar().IsYesterday(o_Wrapper.DueDate) Then
                           b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.StartDate)
                        End If
                     Case enumAutoMarkerKeyword.amk_Today
                        If f_GetCalendar().IsToday(o_Wrapper.DueDate) Then
                           b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.StartDate)
                        End If
                     Case enumAutoMarkerKeyword.amk_Tomorrow
                        If f_GetCalendar().IsTomorrow(o_Wrapper.DueDate) Then
                           b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.StartDate)
                        End If
                     ' Last, this and next need a unit. Without one, the result stays False.
                     Case enumAutoMarkerKeyword.amk_Last
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day
                              If f_GetCalendar().IsYesterday(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsYesterday(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Week
                              If f_GetCalendar().IsLastWeek(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsLastWeek(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Month
                              If f_GetCalendar().IsLastMonth(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsLastMonth(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Quarter
                              If f_GetCalendar().IsLastQuarter(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsLastQuarter(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_FQuarter
                              If f_GetCalendar().IsLastFQuarter(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsLastFQuarter(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Year
                              If f_GetCalendar().IsLastYear(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsLastYear(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_FYear
                              If f_GetCalendar().IsLastFYear(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsLastFYear(o_Wrapper.StartDate)
                              End If
                        End Select
                     Case enumAutoMarkerKeyword.amk_This
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day
                              If f_GetCalendar().IsToday(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsToday(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Week
                              If f_GetCalendar().IsThisWeek(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsThisWeek(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Month
                              If f_GetCalendar().IsThisMonth(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsThisMonth(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Quarter
                              If f_GetCalendar().IsThisQuarter(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsThisQuarter(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_FQuarter
                              If f_GetCalendar().IsThisFQuarter(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsThisFQuarter(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Year
                              If f_GetCalendar().IsThisYear(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsThisYear(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_FYear
                              If f_GetCalendar().IsThisFYear(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsThisFYear(o_Wrapper.StartDate)
                              End If
                        End Select
                     Case enumAutoMarkerKeyword.amk_Next
                        Select Case v_ConditionFields(2).e_Keyword
                           Case enumAutoMarkerKeyword.amk_Day
                              If f_GetCalendar().IsTomorrow(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsTomorrow(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Week
                              If f_GetCalendar().IsNextWeek(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsNextWeek(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Month
                              If f_GetCalendar().IsNextMonth(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsNextMonth(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Quarter
                              If f_GetCalendar().IsNextQuarter(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsNextQuarter(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_FQuarter
                              If f_GetCalendar().IsNextFQuarter(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsNextFQuarter(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_Year
                              If f_GetCalendar().IsNextYear(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsNextYear(o_Wrapper.StartDate)
                              End If
                           Case enumAutoMarkerKeyword.amk_FYear
                              If f_GetCalendar().IsNextFYear(o_Wrapper.DueDate) Then
                                 b_HasMarker = f_GetCalendar().IsNextFYear(o_Wrapper.StartDate)
                              End If
                        End Select
                     ' Reached by a count in field 1, or by any non-keyword word there. Only an
                     ' integer is acted on.
                     Case Else
                        If v_ConditionFields(1).b_IsInteger Then
                           Select Case v_ConditionFields(2).e_Keyword
                              Case enumAutoMarkerKeyword.amk_Day
                                 ' "And" evaluates both calls. The rule matches only when the
                                 ' due date and the start date both fall in the window, for
                                 ' example "dates:2:week" requires both within IsInXDays(…,
                                 ' 14).
                                 b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.DueDate, v_ConditionFields(1).i_Value) And
                                               f_GetCalendar().IsInXDays(o_Wrapper.StartDate, v_ConditionFields(1).i_Value)
                              ' Example: "dates:1:week" needs both dates to pass IsInXDays with 7.
                              Case enumAutoMarkerKeyword.amk_Week
                                 b_HasMarker = f_GetCalendar().IsInXDays(o_Wrapper.DueDate, 7 * v_ConditionFields(1).i_Value) And
                                               f_GetCalendar().IsInXDays(o_Wrapper.StartDate, 7 * v_ConditionFields(1).i_Value)
                              Case enumAutoMarkerKeyword.amk_Month
                                 b_HasMarker = f_GetCalendar().IsInXMonths(o_Wrapper.DueDate, v_ConditionFields(1).i_Value) And
                                               f_GetCalendar().IsInXMonths(o_Wrapper.StartDate, v_ConditionFields(1).i_Value)
                              Case enumAutoMarkerKeyword.amk_Year
                                 b_HasMarker = f_GetCalendar().IsInXYears(o_Wrapper.DueDate, v_ConditionFields(1).i_Value) And
                                               f_GetCalendar().IsInXYears(o_Wrapper.StartDate, v_ConditionFields(1).i_Value)
                           End Select
                        End If
                  End Select
               End If
            End If

         ' Text rules. Field 1 holds a formatting flag, an operator followed by a value in
         ' field 2, or the value itself.
         Case enumAutoMarkerKeyword.amk_Text

            Select Case v_ConditionFields(1).e_Keyword

               ' The formatting flags ignore fields 2 to 4.
               Case enumAutoMarkerKeyword.amk_Bold : b_HasMarker = o_Wrapper.FontBold
               ' The formatting tests do not look at the text. "text:italic" asks only whether the
               ' font is italic.
               Case enumAutoMarkerKeyword.amk_Italic : b_HasMarker = o_Wrapper.FontItalic
               Case enumAutoMarkerKeyword.amk_Underline : b_HasMarker = o_Wrapper.FontUnderline
               Case enumAutoMarkerKeyword.amk_Strikethrough : b_HasMarker = o_Wrapper.FontStrikethrough

               ' Example: "text:contains:'Q1'" finds "Q1" case-sensitively, while
               ' "text:contains:q1" finds it in any case.
               Case enumAutoMarkerKeyword.amk_Contains
                  If v_ConditionFields(2).e_Keyword <> enumAutoMarkerKeyword.amk_Undefined Then
                     If v_ConditionFields(2).b_IsQuoted Then
                        ' The first argument to Text follows quoting: False for a quoted,
                        ' case-sensitive comparison, True otherwise. The last two arguments,
                        ' amk_Undefined and "", ask for plain text. The key rule passes an
                        ' operator and a value in those positions instead.
                        b_HasMarker = o_Wrapper.Text(False, enumAutoMarkerKeyword.amk_Undefined, "").IndexOf(v_ConditionFields(2).s_StringValue,
                                                             StringComparison.CurrentCulture) >= 0
                     Else
                        b_HasMarker = o_Wrapper.Text(True, enumAutoMarkerKeyword.amk_Undefined, "").IndexOf(v_ConditionFields(2).s_StringValue,
                                                             StringComparison.CurrentCultureIgnoreCase) >= 0
                     End If
                  End If

               ' StartsWith and EndsWith apply the same quoting rule, to the start or the end of
               ' the text.
               Case enumAutoMarkerKeyword.amk_StartsWith
                  If v_ConditionFields(2).e_Keyword <> enumAutoMarkerKeyword.amk_Undefined Then
                     If v_ConditionFields(2).b_IsQuoted Then
                        b_HasMarker = (o_Wrapper.Text(False, enumAutoMarkerKeyword.amk_Undefined, "").StartsWith(v_ConditionFields(2).s_StringValue,
                                       StringComparison.CurrentCulture))
                     Else
                        b_HasMarker = (o_Wrapper.Text(True, enumAutoMarkerKeyword.amk_Undefined, "").StartsWith(v_ConditionFields(2).s_StringValue,
                                       StringComparison.CurrentCultureIgnoreCase))
                     End If
                  End If

               Case enumAutoMarkerKeyword.amk_EndsWith
                  If v_ConditionFields(2).e_Keyword <> enumAutoMarkerKeyword.amk_Undefined Then
                     If v_ConditionFields(2).b_IsQuoted Then
                        b_HasMarker = (o_Wrapper.Text(False, enumAutoMarkerKeyword.amk_Undefined, "").EndsWith(v_ConditionFields(2).s_StringValue,
                                       StringComparison.CurrentCulture))
                     Else
                        b_HasMarker = (o_Wrapper.Text(True, enumAutoMarkerKeyword.amk_Undefined, "").EndsWith(v_ConditionFields(2).s_StringValue,
                                       StringComparison.CurrentCultureIgnoreCase))
                     End If
                  End If
               ' Example: "text:is:'Done'" needs the exact text "Done", while "text:is:done" also
               ' accepts "DONE".
               Case enumAutoMarkerKeyword.amk_Is
                  ' "text:is" needs a non-empty value, so an empty field 2 cannot match empty
                  ' text.
                  If v_ConditionFields(2).e_Keyword <> enumAutoMarkerKeyword.amk_Undefined Then
                     If v_ConditionFields(2).b_IsQuoted Then
                        b_HasMarker = (o_Wrapper.Text(False, enumAutoMarkerKeyword.amk_Undefined, "") = v_ConditionFields(2).s_StringValue)
                     Else
                        b_HasMarker = (o_Wrapper.Text(True, enumAutoMarkerKeyword.amk_Undefined, "").ToUpper = v_ConditionFields(2).s_StringValue.ToUpper)
                     End If
                  End If

               ' Example: "text:today" reaches this Case, because "today" has no text meaning, and
               ' compares the whole text with "today", ignoring case.
               Case Else
                  ' A bare value in field 1 is compared with the whole text. An empty field 1
                  ' leaves the result False, so "text" alone matches nothing.
                  If v_ConditionFields(1).e_Keyword <> enumAutoMarkerKeyword.amk_Undefined Then
                     If v_ConditionFields(1).b_IsQuoted Then
                        b_HasMarker = (o_Wrapper.Text(False, enumAutoMarkerKeyword.amk_Undefined, "") = v_ConditionFields(1).s_StringValue)
                     Else
                        b_HasMarker = (o_Wrapper.Text(True, enumAutoMarkerKeyword.amk_Undefined, "").ToUpper = v_ConditionFields(1).s_StringValue.ToUpper)
                     End If
                  End If

            End Select

         ' A key rule matches whenever Text, given the operator and value, returns a non-empty
         ' string. Such markers were configured as create-only by f_ConfigureAutoMarker.
         Case enumAutoMarkerKeyword.amk_Key

            ' Field 1 is either one of the four operators, with the value in field 2, or the value
            ' itself.
            Select Case v_ConditionFields(1).e_Keyword
               ' The operator's own enum value is passed to Text, so all four operators share one
               ' call.
               Case enumAutoMarkerKeyword.amk_Is,
                    enumAutoMarkerKeyword.amk_Contains,
                    enumAutoMarkerKeyword.amk_StartsWith,
                    enumAutoMarkerKeyword.amk_EndsWith

                  ' The operator forms need a value in field 2. Without one, the result stays
                  ' False.
                  If v_ConditionFields(2).e_Keyword = enumAutoMarkerKeyword.amk_Undefined Then Exit Select
                  ' Quoting is not honoured here. The first argument is always True, and the value
                  ' is passed as parsed, lowercased unless it was quoted.
                  b_HasMarker = (o_Wrapper.Text(True, v_ConditionFields(1).e_Keyword, v_ConditionFields(2).s_StringValue).Length > 0)
               ' Example: "key:bold" lands here, because amk_Bold is not an operator. It asks Text
               ' for an "is" match on "bold".
               Case Else
                  ' Any other non-empty field 1 is itself the value and is tested with the "is"
                  ' operator. Unquoted values arrive lowercased.
                  If v_ConditionFields(1).e_Keyword <> enumAutoMarkerKeyword.amk_Undefined Then
                     b_HasMarker = (o_Wrapper.Text(True, enumAutoMarkerKeyword.amk_Is,
                                    v_ConditionFields(1).s_StringValue).Length > 0)
                  End If
            End Select

         Case enumAutoMarkerKeyword.amk_Label
            ' Every label test needs a label on the topic.
            If o_Wrapper.HasTopicLabel Then
               ' Field 1 either picks an operator, whose value then sits in field 2, or holds the
               ' value itself.
               Select Case v_ConditionFields(1).e_Keyword
                  ' The operators need a non-empty field 2. Quoted values are compared
                  ' case-sensitively, and unquoted values ignoring case.
                  Case enumAutoMarkerKeyword.amk_Contains
                     If v_ConditionFields(2).e_Keyword <> enumAutoMarkerKeyword.amk_Undefined Then
                        If v_ConditionFields(2).b_IsQuoted Then
                           ' Example: "label:contains:urgent" matches the label "Not Urgent",
                           ' because the unquoted search ignores case.
                           b_HasMarker = o_Wrapper.TopicLabel.IndexOf(v_ConditionFields(2).s_StringValue,
                                         StringComparison.CurrentCulture) >= 0
                        Else
                           b_HasMarker = o_Wrapper.TopicLabel.IndexOf(v_ConditionFields(2).s_StringValue,
                                         StringComparison.CurrentCultureIgnoreCase) >= 0
                        End If
                     End If
                  Case enumAutoMarkerKeyword.amk_StartsWith
                     If v_ConditionFields(2).e_Keyword <> enumAutoMarkerKeyword.amk_Undefined Then
                        If v_ConditionFields(2).b_IsQuoted Then
                           b_HasMarker = o_Wrapper.TopicLabel.StartsWith(v_ConditionFields(2).s_StringValue,
                                         StringComparison.CurrentCulture)
                        Else
                           b_HasMarker = o_Wrapper.TopicLabel.StartsWith(v_ConditionFields(2).s_StringValue,
                                         StringComparison.CurrentCultureIgnoreCase)
                        End If
                     End If
                  Case enumAutoMarkerKeyword.amk_EndsWith
                     If v_ConditionFields(2).e_Keyword <> enumAutoMarkerKeyword.amk_Undefined Then
                        If v_ConditionFields(2).b_IsQuoted Then
                           b_HasMarker = o_Wrapper.TopicLabel.EndsWith(v_ConditionFields(2).s_StringValue,
                                         StringComparison.CurrentCulture)
                        Else
                           b_HasMarker = o_Wrapper.TopicLabel.EndsWith(v_ConditionFields(2).s_StringValue,
                                         StringComparison.CurrentCultureIgnoreCase)
                        End If
                     End If
                  ' As with hyperlinks, "is" does not check for an empty value. With field 2
                  ' empty, only an empty label would match.
                  Case enumAutoMarkerKeyword.amk_Is
                     If v_ConditionFields(2).b_IsQuoted Then
                        ' Example: "label:is:'A'" matches only the exact label "A".
                        b_HasMarker = (o_Wrapper.TopicLabel = v_ConditionFields(2).s_StringValue)
                     Else
                        b_HasMarker = (o_Wrapper.TopicLabel.ToUpper = v_ConditionFields(2).s_StringValue.ToUpper)
                     End If
                  Case Else
                     ' A bare value in field 1 must equal the whole label. An empty field 1
                     ' means "has any label".
                     If v_ConditionFields(1).e_Keyword <> enumAutoMarkerKeyword.amk_Undefined Then
                        If v_ConditionFields(1).b_IsQuoted Then
                           b_HasMarker = (o_Wrapper.TopicLabel = v_ConditionFields(1).s_StringValue)
                        Else
                           b_HasMarker = (o_Wrapper.TopicLabel.ToUpper = v_ConditionFields(1).s_StringValue.ToUpper)
                        End If
                     Else
                        ' Reached by "label" alone. The outer If has already confirmed that a
                        ' label exists.
                        b_HasMarker = True
                     End If
               End Select
            End If

         ' Fields 1 to 4 are not read, so only the presence of a fill colour counts.
         Case enumAutoMarkerKeyword.amk_FillColor
            ' For a marker in a fill group, the fill-colour rule always returns False.
            If e_GroupType <> MmMapMarkerGroupType.mmGroupTypeFill Then
               b_HasMarker = o_Wrapper.HasFillColor
            End If

         ' Fields 1 to 4 are not read here either. HasTextColor alone decides.
         Case enumAutoMarkerKeyword.amk_FontColor
            ' For a marker in a font group, the font-colour rule always returns False.
            If e_GroupType <> MmMapMarkerGroupType.mmGroupTypeFont Then
               b_HasMarker = o_Wrapper.HasTextColor
            End If

         ' The topic-kind rules read only field 0, each from one wrapper property.
         Case enumAutoMarkerKeyword.amk_CentralTopic : b_HasMarker = o_Wrapper.IsCentralTopic
         Case enumAutoMarkerKeyword.amk_MainTopic : b_HasMarker = o_Wrapper.IsMainTopic
         Case enumAutoMarkerKeyword.amk_FloatingTopic : b_HasMarker = o_Wrapper.IsFloatingTopic
         Case enumAutoMarkerKeyword.amk_CalloutTopic : b_HasMarker = o_Wrapper.IsCalloutTopic
         Case enumAutoMarkerKeyword.amk_SummaryTopic : b_HasMarker = o_Wrapper.IsSummaryTopic

         Case Else
            ' Case Else also receives amk_Undefined, amk_StringValue and keywords that have no
            ' rule of their own when used first (for example "today" or "web"). Only "level" is
            ' acted on here, and all the others return False. Example: "level:2" matches when
            ' o_Wrapper.Level is 2. A negative, empty or non-integer count never matches.
            If v_ConditionFields(0).e_Keyword = enumAutoMarkerKeyword.amk_Level Then
               ' Example: "level:'2'" is quoted, so IsNumeric saw the quotes and b_IsInteger is
               ' False, and the rule never matches.
               If v_ConditionFields(1).b_IsInteger Then
                  ' Example: "level:-1" is an integer but fails this check, so it matches no
                  ' topic.
                  If v_ConditionFields(1).i_Value >= 0 Then
                     ' Example: "level:0" matches a topic whose Level is 0.
                     b_HasMarker = (v_ConditionFields(1).i_Value = o_Wrapper.Level)
                  End If
               End If
            End If

      End Select

      ' This clears only the local reference. The caller's o_Topic is not affected.
      o_Wrapper = Nothing
      f_GetAutoMarkerStatus = b_HasMarker

   End Function

   ''' <summary>
   ''' Builds a one-line diagnostic with one bracketed entry per field: index, text, keyword
   ''' name, quoting and inner spaces. The numeric reading (b_IsInteger, i_Value) is not
   ''' included. The array must have at least N_MaxAutoFields elements.
   ''' </summary>
   Friend Function f_DumpConditionFields(ByRef v_ConditionFields() As structConditionField) As String

      Dim i_Field As Integer
      ' Each entry ends with a space, so the result ends with a space after the last bracket.
      Dim s_Result As String = ""

      ' Reads exactly five fields, the size set by f_ConfigureAutoMarker.
      For i_Field = 0 To N_MaxAutoFields - 1

         ' The five strings are passed in the order of the %1% to %5% markers. e_Keyword.ToString
         ' gives the member name, such as amk_Today.
         s_Result &= f_Format("[Field %1% Text=<%2%> Enum=%3% IsQuoted=%4% ContainsSpaces=%5%] ",
                              i_Field.ToString,
                              v_ConditionFields(i_Field).s_StringValue,
                              v_ConditionFields(i_Field).e_Keyword.ToString,
                              v_ConditionFields(i_Field).b_IsQuoted.ToString,
                              v_ConditionFields(i_Field).b_ContainsSpaces.ToString
                             )
      Next
      f_DumpConditionFields = s_Result

   End Function

End Module
