' Wraps one mind-map topic and its task so that marker and filter code can ask many yes/no
' questions about it without repeated interop calls. Almost every property reads the topic or task
' once, keeps the answer in per-instance Static locals guarded by a loaded flag, and returns that
' snapshot afterwards. Derived flags are built from lower ones: dates, percent complete and
' duration feed the task-state flags, and TaskFinishNotHidden gates the Task* and NoTask*
' families. The Text property is the one place that writes back, stripping a keyword from the
' topic text with topic events suspended. Dump reads nearly every property to produce a diagnostic
' report, which also forces all of those caches to load.
Option Explicit On

Friend Class clsTopicWrapper

    ''' <summary>
    ''' When True, TaskFinishNotHidden treats a task at 100% complete as hidden, which turns off
    ''' every Task* and NoTask* flag that depends on it.
    ''' </summary>
    Private b__HideCompletedTasks As Boolean

    ''' <summary>
    ''' Task object of the wrapped topic, taken once in the constructor; every date, priority,
    ''' resource, category, duration and percent property reads through it.
    ''' </summary>
    Private m__Task As Elnerex.MindManager.Interop.Task = Nothing

    ''' <summary>
    ''' Drops the interop references the wrapper holds in fields. Values already cached in Static
    ''' locals are not reset, so properties read before this call keep returning their snapshot,
    ''' while any property first read afterwards would dereference the released topic or task.
    ''' </summary>
    Friend Sub Destroy()
        m__Icons = Nothing
        m__TextLabels = Nothing
        m__Task = Nothing
        m__Topic = Nothing
    End Sub

    ''' <summary>
    ''' The topic reference and the hide-completed setting are stored here. The task is fetched
    ''' immediately, so it reflects the topic at construction time.
    ''' </summary>
    Friend Sub New(ByVal m_Topic As Elnerex.MindManager.Interop.Topic, _
        ByVal b_HideCompletedTasks As Boolean)

        m__Topic = m_Topic

        ' With a Nothing topic the task also stays Nothing; nearly every property then
        ' dereferences one of them, so callers must pass a real topic before reading anything.
        If Not m__Topic Is Nothing Then
            m__Task = m__Topic.Task
        End If

        b__HideCompletedTasks = b_HideCompletedTasks

    End Sub

#Region " Topic "

    ''' <summary>
    ''' The wrapped topic; all lazy reads come from it, and only the Text property writes to it.
    ''' </summary>
    Private m__Topic As Elnerex.MindManager.Interop.Topic = Nothing

    Friend ReadOnly Property Topic() As Elnerex.MindManager.Interop.Topic
        Get
            Return m__Topic
        End Get
    End Property

#End Region

#Region " Icons "

    ''' <summary>
    ''' Cached icon collection, filled by the first Icons read and cleared only by Destroy.
    ''' </summary>
    Private m__Icons As Elnerex.MindManager.Interop.Icons = Nothing

    ''' <summary>
    ''' The flag only matters on the first read, because the collection is cached once. Later calls
    ''' return that same collection whatever flag they pass, so a first call with True makes
    ''' HasIcons and the Contains checks work on the set that includes automatic icons.
    ''' </summary>
    Friend ReadOnly Property Icons(ByVal b_IncludeAutomatic As Boolean) As Elnerex.MindManager.Interop.Icons
        Get
            If m__Icons Is Nothing Then
                m__Icons = m__Topic.Icons(b_IncludeAutomatic)
            End If

            Return m__Icons
        End Get
    End Property

    ''' <summary>
    ''' Counts the icons once and caches whether there are any. That lets the two Contains checks
    ''' below skip the collection lookup when the topic has no icons.
    ''' </summary>
    Friend ReadOnly Property HasIcons() As Boolean
        Get
            ' Static locals in an instance property are kept per wrapper object in VB, so each
            ' wrapper has its own loaded flag and value. This pattern repeats in most properties
            ' below: the first read fixes the answer for the life of the wrapper.
            Static b__HasIcons As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasIcons = (Icons(False).Count > 0)
            End If

            Return b__HasIcons
        End Get
    End Property

    ''' <summary>
    ''' Short-circuits on HasIcons, so an icon-free topic answers False without searching the
    ''' collection for the stock icon.
    ''' </summary>
    Friend ReadOnly Property ContainsStockIcon(ByVal e_Icon As Elnerex.MindManager.Interop.MmStockIcon) As Boolean
        Get
            Return (HasIcons) AndAlso (Icons(False).ContainsStockIcon(e_Icon))
        End Get
    End Property

    ''' <summary>
    ''' Same short-circuit as the stock-icon check, but matching a custom icon by its signature
    ''' string.
    ''' </summary>
    Friend ReadOnly Property ContainsCustomIcon(ByVal s_Sig As String) As Boolean
        Get
            Return (HasIcons) AndAlso (Icons(False).ContainsCustomIcon(s_Sig))
        End Get
    End Property

#End Region

#Region " TextLabels "

    ''' <summary>
    ''' Cached text-label collection, loaded on first access and released by Destroy.
    ''' </summary>
    Private m__TextLabels As Elnerex.MindManager.Interop.TextLabels = Nothing

    ''' <summary>
    ''' Fetches the collection from the topic only on the first call and returns the same object
    ''' afterwards.
    ''' </summary>
    Friend ReadOnly Property TextLabels() As Elnerex.MindManager.Interop.TextLabels
        Get
            If m__TextLabels Is Nothing Then
                m__TextLabels = m__Topic.TextLabels
            End If

            Return m__TextLabels
        End Get
    End Property

#End Region

#Region " IsCentralTopic "

    ''' <summary>
    ''' Snapshot of the topic's central-topic flag. Like the other topic-kind flags below, it is not
    ''' refreshed if the topic is moved or changed after the first read.
    ''' </summary>
    Friend ReadOnly Property IsCentralTopic() As Boolean
        Get
            Static b__IsCentralTopic As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__IsCentralTopic = m__Topic.IsCentralTopic
            End If

            Return b__IsCentralTopic
        End Get
    End Property

#End Region

#Region " IsMainTopic "

    ''' <summary>
    ''' Main-topic flag, read from the topic once per wrapper.
    ''' </summary>
    Friend ReadOnly Property IsMainTopic() As Boolean
        Get
            Static b__IsMainTopic As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__IsMainTopic = m__Topic.IsMainTopic
            End If

            Return b__IsMainTopic
        End Get
    End Property

#End Region

#Region " IsFloatingTopic "

    ''' <summary>
    ''' Floating-topic flag, read once and cached.
    ''' </summary>
    Friend ReadOnly Property IsFloatingTopic() As Boolean
        Get
            Static b__IsFloatingTopic As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__IsFloatingTopic = m__Topic.IsFloatingTopic
            End If

            Return b__IsFloatingTopic
        End Get
    End Property

#End Region

#Region " IsCalloutTopic "

    ''' <summary>
    ''' Callout flag, read once and cached.
    ''' </summary>
    Friend ReadOnly Property IsCalloutTopic() As Boolean
        Get
            Static b__IsCalloutTopic As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__IsCalloutTopic = m__Topic.IsCalloutTopic
            End If

            Return b__IsCalloutTopic
        End Get
    End Property

#End Region

#Region " IsSummaryTopic "

    ''' <summary>
    ''' Summary-topic flag, read once and cached.
    ''' </summary>
    Friend ReadOnly Property IsSummaryTopic() As Boolean
        Get
            Static b__IsSummaryTopic As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__IsSummaryTopic = m__Topic.IsSummaryTopic
            End If

            Return b__IsSummaryTopic
        End Get
    End Property

#End Region

#Region " Level "

    ''' <summary>
    ''' Depth of the topic as reported by the topic object, fetched on first read only.
    ''' </summary>
    Friend ReadOnly Property Level() As Integer
        Get
            Static m__Level As Integer
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                m__Level = m__Topic.Level
            End If

            Return m__Level
        End Get
    End Property

#End Region

#Region " Text "

    ''' <summary>
    ''' Raw topic text. It is a field rather than a Static local so that every strip branch in Text
    ''' can update it together with the cleaned copy.
    ''' </summary>
    Private m__Text As String

    ''' <summary>
    ''' With the default undefined match mode, returns the cached raw text, or the cleaned text when
    ''' b_Clean is True. With a match mode and non-empty s_StripText, it tests the text and, on a
    ''' match, removes s_StripText, writes the result back to the topic and returns s_StripText; on
    ''' no match it returns an empty string. Callers must therefore read the return value as
    ''' "keyword found" in strip mode and as the text otherwise.
    ''' </summary>
    Friend ReadOnly Property Text(ByVal b_Clean As Boolean, _
        Optional ByVal b_StripMatch As AutoMarkers.enumAutoMarkerKeyword = AutoMarkers.enumAutoMarkerKeyword.amk_Undefined, _
        Optional ByVal s_StripText As String = "") As String

        Get
            ' Both caches are per wrapper, not per argument, so a successful strip changes what
            ' every later Text call on this wrapper returns.
            Static m__CleanText As String
            Static b_LoadedText As Boolean
            Static b_LoadedCleanText As Boolean

            If Not b_LoadedText Then
                b_LoadedText = True
                m__Text = m__Topic.Text
            End If

            ' The cleaned text is derived from the raw text only once; the strip branches below
            ' keep both copies in step themselves.
            If Not b_LoadedCleanText Then
                b_LoadedCleanText = True
                m__CleanText = Utilities.f_CleanTopicText(m__Text)
            End If

            ' Each strip mode has a clean branch and a raw branch. The clean branch matches
            ' case-insensitively against the cleaned text, and after a strip the raw text is
            ' replaced by the cleaned result. The raw branch matches case-sensitively against the
            ' raw text and then re-cleans it.
            Select Case b_StripMatch

                Case AutoMarkers.enumAutoMarkerKeyword.amk_StartsWith

                    ' An empty keyword never strips anything and returns an empty string, so it
                    ' cannot be told apart from a failed match.
                    If s_StripText.Length = 0 Then
                        Return ""
                    End If

                    If b_Clean = True Then

                        If m__CleanText.StartsWith(s_StripText, StringComparison.CurrentCultureIgnoreCase) = True Then
                            Dim b_EventsState As Boolean
                            m__CleanText = m__CleanText.Substring(s_StripText.Length).TrimStart
                            ' The raw text is overwritten with the cleaned string, so anything
                            ' f_CleanTopicText removed from the original is also gone from the
                            ' topic once it is written back.
                            m__Text = m__CleanText
                            ' b_EventsState is shared by the suspend and restore calls around the
                            ' write, so that setting the topic text does not feed back into this
                            ' add-in's topic event handling.
                            Events.p_SuspendTopicEvents(b_EventsState)
                            m__Topic.Text = m__Text
                            Events.p_RestoreTopicEvents(b_EventsState)
                            ' The keyword passed in is returned, not the text as it actually
                            ' appeared in the topic, which may differ in case.
                            Return s_StripText
                        Else
                            Return ""
                        End If

                    Else

                        If m__Text.StartsWith(s_StripText, StringComparison.CurrentCulture) = True Then
                            Dim b_EventsState As Boolean
                            m__Text = m__Text.Substring(s_StripText.Length).TrimStart
                            ' The cleaned copy is recomputed from the new raw text so that later
                            ' Text(True) calls agree with what was written.
                            m__CleanText = Utilities.f_CleanTopicText(m__Text)
                            Events.p_SuspendTopicEvents(b_EventsState)
                            m__Topic.Text = m__Text
                            Events.p_RestoreTopicEvents(b_EventsState)
                            Return s_StripText
                        Else
                            Return ""
                        End If

                    End If

                Case AutoMarkers.enumAutoMarkerKeyword.amk_Contains

                    If s_StripText.Length = 0 Then
                        Return ""
                    End If

                    Dim i_Pos As Integer

                    If b_Clean = True Then
                        i_Pos = m__CleanText.IndexOf(s_StripText, StringComparison.CurrentCultureIgnoreCase)

                        If i_Pos >= 0 Then
                            Dim b_EventsState As Boolean
                            m__CleanText = m__CleanText.Substring(0, i_Pos) & _
                                m__CleanText.Substring(i_Pos + s_StripText.Length).TrimStart

                            m__Text = m__CleanText
                            Events.p_SuspendTopicEvents(b_EventsState)
                            m__Topic.Text = m__Text
                            Events.p_RestoreTopicEvents(b_EventsState)
                            Return s_StripText
                        End If

                        Return ""

                    Else
                        ' Case-sensitive, culture-aware search in the raw text; the first
                        ' occurrence is the one removed.
                        i_Pos = m__Text.IndexOf(s_StripText, StringComparison.CurrentCulture)

                        If i_Pos >= 0 Then
                            Dim b_EventsState As Boolean
                            ' Same splice as the clean branch, built from the raw text instead,
                            ' after which the cleaned copy is rebuilt.
                            m__Text = m__Text.Substring(0, i_Pos) & _
                                m__Text.Substring(i_Pos + s_StripText.Length).TrimStart

                            m__CleanText = Utilities.f_CleanTopicText(m__Text)
                            Events.p_SuspendTopicEvents(b_EventsState)
                            m__Topic.Text = m__Text
                            Events.p_RestoreTopicEvents(b_EventsState)
                            Return s_StripText
                        Else
                            Return ""
                        End If

                    End If

                Case AutoMarkers.enumAutoMarkerKeyword.amk_EndsWith

                    If s_StripText.Length = 0 Then
                        Return ""
                    End If

                    If b_Clean = True Then

                        If m__CleanText.EndsWith(s_StripText, StringComparison.CurrentCultureIgnoreCase) = True Then
                            Dim b_EventsState As Boolean
                            ' Cutting by the keyword's length is correct only because EndsWith
                            ' just confirmed that those last characters are the keyword.
                            m__CleanText = m__CleanText.Substring(0, m__CleanText.Length - s_StripText.Length).TrimEnd
                            m__Text = m__CleanText
                            Events.p_SuspendTopicEvents(b_EventsState)
                            m__Topic.Text = m__Text
                            Events.p_RestoreTopicEvents(b_EventsState)
                            Return s_StripText
                        Else
                            Return ""
                        End If

                    Else

                        If m__Text.EndsWith(s_StripText, StringComparison.CurrentCulture) = True Then
                            Dim b_EventsState As Boolean
                            ' Raw-branch counterpart. Trailing spaces before the removed keyword
                            ' are trimmed, then the cleaned copy is recomputed.
                            m__Text = m__Text.Substring(0, m__Text.Length - s_StripText.Length).TrimEnd
                            m__CleanText = Utilities.f_CleanTopicText(m__Text)
                            Events.p_SuspendTopicEvents(b_EventsState)
                            m__Topic.Text = m__Text
                            Events.p_RestoreTopicEvents(b_EventsState)
                            Return s_StripText
                        Else
                            Return ""
                        End If

                    End If

                Case AutoMarkers.enumAutoMarkerKeyword.amk_Is

                    If s_StripText.Length = 0 Then
                        Return ""
                    End If

                    If b_Clean = True Then

                        If m__CleanText.ToUpper = s_StripText.ToUpper Then
                            Dim b_EventsState As Boolean
                            m__CleanText = ""
                            m__Text = m__CleanText
                            Events.p_SuspendTopicEvents(b_EventsState)
                            m__Topic.Text = m__Text
                            Events.p_RestoreTopicEvents(b_EventsState)
                            Return s_StripText
                        Else
                            Return ""
                        End If

                    Else

                        ' The raw whole-text match uses the = operator instead of upper-casing,
                        ' unlike the clean branch.
                        If (m__Text = s_StripText) = True Then
                            Dim b_EventsState As Boolean
                            m__Text = ""
                            m__CleanText = m__Text
                            Events.p_SuspendTopicEvents(b_EventsState)
                            m__Topic.Text = m__Text
                            Events.p_RestoreTopicEvents(b_EventsState)
                            Return s_StripText
                        Else
                            Return ""
                        End If

                    End If

                ' The undefined mode and any other value skip stripping and fall through to return
                ' the cached text.
                Case Else

            End Select

            ' Reached only when no strip mode applied; returns the snapshot, which reflects any
            ' earlier strip on this wrapper.
            If b_Clean = True Then
                Return m__CleanText
            Else
                Return m__Text
            End If

        End Get

    End Property

#End Region

#Region " FontBold "

    ''' <summary>
    ''' Bold state is computed once through f_FontBold and cached for the wrapper's lifetime.
    ''' </summary>
    Friend ReadOnly Property FontBold() As Boolean
        Get
            Static b__FontBold As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__FontBold = f_FontBold()
            End If

            Return b__FontBold
        End Get
    End Property

    ''' <summary>
    ''' Reports bold only when the topic sets bold explicitly; when the attribute is automatic
    ''' (inherited from the style), the answer is False even if the topic is displayed bold.
    ''' </summary>
    Private Function f_FontBold() As Boolean

        Dim b__Result As Boolean = False

        ' Check if the text is automatic. If so, return false.

        If Not m__Topic.Font.IsAttributeAutomatic(Elnerex.MindManager.Interop.MmAttributeFlags.mmAttributeFontBold) Then
            Return m__Topic.Font.Bold
        End If

        Return b__Result

    End Function

#End Region

#Region " FontItalic "

    Friend ReadOnly Property FontItalic() As Boolean
        Get
            Static b__FontItalic As Boolean
            Static b_Loaded As Boolean
            If Not b_Loaded Then
                b_Loaded = True
                b__FontItalic = f_FontItalic()
            End If

            Return b__FontItalic
        End Get
    End Property

    ''' <summary>
    ''' Same rule as bold: an automatic italic attribute reads as False, and only an explicit
    ''' setting returns the font's Italic value.
    ''' </summary>
    Private Function f_FontItalic() As Boolean

        Dim Result As Boolean = False

        ' Check if the text is automatic. If so, return false.

        If Not m__Topic.Font.IsAttributeAutomatic(Elnerex.MindManager.Interop.MmAttributeFlags.mmAttributeFontItalic) Then
            Return m__Topic.Font.Italic
        End If

        Return Result

    End Function

#End Region

#Region " FontUnderline "

    Friend ReadOnly Property FontUnderline() As Boolean
        Get
            Static b__FontUnderline As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__FontUnderline = f_FontUnderline()
            End If

            Return b__FontUnderline
        End Get
    End Property

    ''' <summary>
    ''' An automatic underline attribute reads as False; only an explicit setting is reported.
    ''' </summary>
    Private Function f_FontUnderline() As Boolean

        Dim Result As Boolean = False

        ' Check if the text is automatic. If so, return false.

        If Not m__Topic.Font.IsAttributeAutomatic(Elnerex.MindManager.Interop.MmAttributeFlags.mmAttributeFontUnderline) Then
            Return m__Topic.Font.Underline
        End If

        Return Result

    End Function

#End Region

#Region " FontStrikethrough "

    Friend ReadOnly Property FontStrikethrough() As Boolean
        Get
            Static b__FontStrikethrough As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__FontStrikethrough = f_FontStrikethroughText()
            End If

            Return b__FontStrikethrough
        End Get
    End Property

    ''' <summary>
    ''' An automatic strikethrough attribute reads as False; only an explicit setting is reported.
    ''' </summary>
    Private Function f_FontStrikethroughText() As Boolean

        Dim Result As Boolean = False

        ' Check if the text is automatic. If so, return false.

        If Not m__Topic.Font.IsAttributeAutomatic(Elnerex.MindManager.Interop.MmAttributeFlags.mmAttributeFontStrikethrough) Then
            Return m__Topic.Font.Strikethrough
        End If

        Return Result

    End Function

#End Region

#Region " NotesText "

    ''' <summary>
    ''' Derived from the cached NotesText, so asking this first also loads the notes text.
    ''' </summary>
    Friend ReadOnly Property HasNotesText() As Boolean
        Get
            Static b__HasNotesText As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasNotesText = (NotesText.Length > 0)
            End If

            Return b__HasNotesText
        End Get
    End Property

    ''' <summary>
    ''' Plain text of the topic's notes, read once. It is not trimmed, so notes made only of
    ''' whitespace still count for HasNotesText.
    ''' </summary>
    Friend ReadOnly Property NotesText() As String
        Get
            Static m__NotesText As String
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                m__NotesText = m__Topic.Notes.Text
            End If

            Return m__NotesText
        End Get
    End Property

#End Region

#Region " ReviewComments "

    ''' <summary>
    ''' Counts review comments once and caches whether there are any.
    ''' </summary>
    Friend ReadOnly Property HasReviewComments() As Boolean
        Get
            Static b__HasReviewComments As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasReviewComments = m__Topic.ReviewComments.Count > 0
            End If

            Return b__HasReviewComments
        End Get
    End Property

#End Region

#Region " TopicLabel "

    ''' <summary>
    ''' True only when the trimmed label is non-empty, so a label of spaces counts as no label.
    ''' </summary>
    Friend ReadOnly Property HasTopicLabel() As Boolean
        Get
            Static b__HasTopicLabel As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasTopicLabel = (TopicLabel.Length > 0)
            End If

            Return b__HasTopicLabel
        End Get
    End Property

    ''' <summary>
    ''' The label is trimmed before caching, which is what HasTopicLabel and Dump see.
    ''' </summary>
    Friend ReadOnly Property TopicLabel() As String
        Get
            Static m__TopicLabel As String
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                m__TopicLabel = m__Topic.TopicLabel.Trim()
            End If

            Return m__TopicLabel
        End Get
    End Property

#End Region

#Region " TopicBookmark "

    ''' <summary>
    ''' Bookmark presence as the topic reports it, read once.
    ''' </summary>
    Friend ReadOnly Property HasTopicBookmark() As Boolean
        Get
            Static b__HasTopicBookmark As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasTopicBookmark = m__Topic.HasTopicBookmark
            End If

            Return b__HasTopicBookmark
        End Get
    End Property

#End Region

#Region " Image "

    ''' <summary>
    ''' Image presence as the topic reports it, read once.
    ''' </summary>
    Friend ReadOnly Property HasImage() As Boolean
        Get
            Static b__HasImage As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasImage = m__Topic.HasImage
            End If

            Return b__HasImage
        End Get
    End Property

#End Region

#Region " Frame "

    ''' <summary>
    ''' Computed through f_HasFrame once and cached.
    ''' </summary>
    Friend ReadOnly Property HasFrame() As Boolean
        Get
            Static b__HasFrame As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasFrame = f_HasFrame()
            End If

            Return b__HasFrame
        End Get
    End Property

#End Region

#Region " Boundary "

    ''' <summary>
    ''' Boundary presence as the topic reports it, read once.
    ''' </summary>
    Friend ReadOnly Property HasBoundary() As Boolean
        Get
            Static b__HasBoundary As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasBoundary = m__Topic.HasBoundary
            End If

            Return b__HasBoundary
        End Get
    End Property

#End Region

#Region " FillColor "

    ''' <summary>
    ''' A frame counts only when the frame object is valid and also visible; an invalid frame
    ''' answers False without reading Visible.
    ''' </summary>
    Private Function f_HasFrame() As Boolean
        Dim b__Result As Boolean = False

        If m__Topic.Frame.IsValid Then
            b__Result = m__Topic.Frame.Visible
        End If

        Return b__Result
    End Function

#End Region

    ''' <summary>
    ''' A fill colour counts only when it is set explicitly, that is, when it is not automatic.
    ''' </summary>
    Friend ReadOnly Property HasFillColor() As Boolean
        Get
            Static b__HasFillColor As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasFillColor = (Not m__Topic.FillColor.IsAutomatic)
            End If

            Return b__HasFillColor
        End Get
    End Property

    ''' <summary>
    ''' Read and cached whether or not the colour is automatic, so callers should check HasFillColor
    ''' before relying on the value.
    ''' </summary>
    Friend ReadOnly Property FillColorValue() As Integer
        Get
            Static i__FillColorValue As Integer
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                i__FillColorValue = m__Topic.FillColor.Value
            End If

            Return i__FillColorValue
        End Get
    End Property

#Region " TextColor "

    ' Note: cannot dynamically observe the TextColor property for items like Relationship objects, since 
    ' no address or way to identify objects in the Legends map.

    Friend ReadOnly Property HasTextColor() As Boolean
        Get
            Static b__HasTextColor As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' As with fill colour, only an explicitly set, non-automatic text colour counts.
                b__HasTextColor = (Not m__Topic.TextColor.IsAutomatic)
            End If

            Return b__HasTextColor
        End Get
    End Property

    ''' <summary>
    ''' Cached even when the colour is automatic; pair it with HasTextColor.
    ''' </summary>
    Friend ReadOnly Property TextColorValue() As Integer
        Get
            Static i__TextColorValue As Integer
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                i__TextColorValue = m__Topic.TextColor.Value
            End If

            Return i__TextColorValue
        End Get
    End Property

#End Region

#Region " Dates "

    ''' <summary>
    ''' True when either a due date or a start date is present; compare HasDates, which needs both.
    ''' </summary>
    Friend ReadOnly Property HasDate() As Boolean
        Get
            Static b__HasDate As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasDate = f_HasDate()
            End If

            Return b__HasDate
        End Get
    End Property

    Private Function f_HasDate() As Boolean
        ' OrElse stops after HasDueDate is True, so the start-date properties are not loaded in
        ' that case.
        Return (HasDueDate) OrElse (HasStartDate)
    End Function

    ''' <summary>
    ''' True only when both a due date and a start date are present.
    ''' </summary>
    Friend ReadOnly Property HasDates() As Boolean
        Get
            Static b__HasDates As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasDates = f_HasDates()
            End If

            Return b__HasDates
        End Get
    End Property

    ''' <summary>
    ''' Returns HasStartDate only when a due date exists, so the result needs both dates.
    ''' </summary>
    Private Function f_HasDates() As Boolean
        Dim b__Result As Boolean = False

        If HasDueDate Then
            Return HasStartDate
        End If

        Return b__Result
    End Function

#End Region

#Region " StartDate "

    ''' <summary>
    ''' Whether the task's start date is usable in the current setup, as decided by Utilities for
    ''' this task; HasStartDate requires it.
    ''' </summary>
    Friend ReadOnly Property StartDateIsRW() As Boolean
        Get
            Static b__StartDateIsRW As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__StartDateIsRW = Utilities.f_TaskStartDateIsRW(m__Task)
            End If

            Return b__StartDateIsRW
        End Get
    End Property 'StartDateIsRW

    Friend ReadOnly Property HasStartDate() As Boolean
        Get
            Static b__HasStartDate As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' A start date counts only if the calendar accepts it as a date and the field is
                ' RW. The non-short-circuit And evaluates both sides, so StartDate and
                ' StartDateIsRW are always loaded here.
                b__HasStartDate = (AutoMarkers.f_GetCalendar(False).IsADate(StartDate) And StartDateIsRW)
            End If

            Return b__HasStartDate
        End Get
    End Property

    ''' <summary>
    ''' The time part is dropped with .Date, so all start-date comparisons work in whole days.
    ''' </summary>
    Friend ReadOnly Property StartDate() As Date
        Get
            Static d__StartDate As Date
            Static b__Loaded As Boolean

            If Not b__Loaded Then
                b__Loaded = True
                d__StartDate = m__Task.StartDate.Date
            End If

            Return d__StartDate
        End Get
    End Property

    ' Overdue if task start date is in the past and task is not done.

    Friend ReadOnly Property HasOverdueTaskStartDate() As Boolean
        Get
            Static b__HasOverdueTaskStartDate As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasOverdueTaskStartDate = f_HasOverdueTaskStartDate()
            End If

            Return b__HasOverdueTaskStartDate
        End Get
    End Property

    ''' <summary>
    ''' Decides whether an incomplete task should already have started. With a due date, it works
    ''' back from the due date by the share of the duration still to do; without one, it falls back
    ''' to an unstarted task whose start date has passed.
    ''' </summary>
    Private Function f_HasOverdueTaskStartDate() As Boolean

        Dim b__Result As Boolean

        ' Complete tasks and non-tasks are never overdue to start.
        If IsIncompleteTask = False Then
            Return False
        End If

        If HasDueDate = True Then
            Dim i_DurationDays As Integer = 0

            ' An explicit duration in days is preferred. Otherwise the span between the dates is
            ' counted inclusively: start on the 6th and due on the 10th gives 5 days. With
            ' neither, the duration stays 0.
            If HasDuration = True Then
                i_DurationDays = DurationInDays
            ElseIf HasStartDate = True Then
                i_DurationDays = DueDate.Subtract(StartDate).Days + 1
            End If

            ' The remaining share of the duration is scaled by the remaining percent. Example: 5
            ' days at 40% complete leaves 60%, so 5*60 = 300, 300/100 = 3 days. Because CInt
            ' rounds half to even, 5 days at 50% gives 2.5, which becomes 2.
            i_DurationDays = CInt(Math.Round(i_DurationDays * PercentCompleteRemaining) / 100)

            ' The latest start that still meets the due date is due + 1 - remaining days. Example:
            ' due on the 10th with 3 days left gives the 8th. If the later of today and the start
            ' date is after that, the task is overdue to start. With 0 days left, this is due + 1,
            ' so it only trips from two days after the due date.
            b__Result = (f_StartDateEarliestToday > DueDate.AddDays(1 - i_DurationDays).Date)

        ElseIf (HasStartDate = True) AndAlso (IsUnstartedTask = True) Then
            ' Without a due date there is no duration to work back from, so only an unstarted task
            ' with a start date already in the past is flagged.
            b__Result = (AutoMarkers.f_GetCalendar(False).IsPast(StartDate))
        Else
            b__Result = False
        End If

        Return b__Result

    End Function

#End Region

#Region " F_StartDateEarliestToday "

    ''' <summary>
    ''' Returns the later of today and the task's start date. A future start date therefore pushes
    ''' the overdue check forward, and a past or missing one leaves it at today.
    ''' </summary>
    Private Function f_StartDateEarliestToday() As Date
        Dim d__Result As Date

        d__Result = AutoMarkers.f_GetCalendar(False).Today

        If (HasStartDate AndAlso (StartDate > AutoMarkers.f_GetCalendar(False).Today)) Then
            d__Result = StartDate
        End If

        Return d__Result

    End Function

#End Region

#Region " DueDate "

    ''' <summary>
    ''' Whether the task's due date is usable in the current setup, per Utilities; HasDueDate
    ''' requires it.
    ''' </summary>
    Friend ReadOnly Property DueDateIsRW() As Boolean
        Get
            Static b__DueDateIsRW As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__DueDateIsRW = Utilities.f_TaskDueDateIsRW(m__Task)
            End If

            Return b__DueDateIsRW
        End Get
    End Property

    Friend ReadOnly Property HasDueDate() As Boolean
        Get
            Static b__HasDueDate As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' As for the start date, both the calendar's date check and the RW check are
                ' evaluated, and both must hold.
                b__HasDueDate = (AutoMarkers.f_GetCalendar(False).IsADate(DueDate) And DueDateIsRW)
            End If

            Return b__HasDueDate
        End Get
    End Property

    ''' <summary>
    ''' The time of day is stripped, so due-date arithmetic and IsPast compare whole days.
    ''' </summary>
    Friend ReadOnly Property DueDate() As Date
        Get
            Static d__DueDate As Date
            Static b__Loaded As Boolean

            If Not b__Loaded Then
                b__Loaded = True
                d__DueDate = m__Task.DueDate.Date
            End If

            Return d__DueDate
        End Get
    End Property

    Friend ReadOnly Property HasOverdueTaskDueDate() As Boolean
        Get
            Static b__HasOverdueTaskDueDate As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasOverdueTaskDueDate = f_HasOverdueTaskDueDate()
            End If

            Return b__HasOverdueTaskDueDate
        End Get
    End Property

    ''' <summary>
    ''' HasTaskDueDate already requires a visible task, so hidden completed tasks never count as
    ''' overdue even before the percent check.
    ''' </summary>
    Private Function f_HasOverdueTaskDueDate() As Boolean

        If (IsIncompleteTask = True) AndAlso (HasTaskDueDate = True) Then
            Return AutoMarkers.f_GetCalendar(False).IsPast(DueDate)
        End If

        Return False

    End Function
#End Region

#Region " IsTask "

    Friend ReadOnly Property IsPartTask() As Boolean
        Get
            Static b__IsPartTask As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__IsPartTask = f_IsPartTask()
            End If

            Return b__IsPartTask
        End Get
    End Property

    ''' <summary>
    ''' A partial task has non-empty task data but does not qualify as a full task. Topics that are
    ''' themselves percent, priority or resource legend entries are excluded, so that legend rows
    ''' are not treated as work items.
    ''' </summary>
    Private Function f_IsPartTask() As Boolean

        ' Full tasks are handled by IsATask, so the two flags are never both True.
        If IsATask = True Then
            Return False
        End If

        If IsMarkerLegendByType(Elnerex.MindManager.Interop.MmMapMarkerGroupType.mmMapMarkerGroupTypePercentageComplete) Then
            Return False
        End If

        If IsMarkerLegendByType(Elnerex.MindManager.Interop.MmMapMarkerGroupType.mmMapMarkerGroupTypePriority) Then
            Return False
        End If

        If IsMarkerLegendByType(Elnerex.MindManager.Interop.MmMapMarkerGroupType.mmMapMarkerGroupTypeResource) Then
            Return False
        End If

        ' Reached only for non-task, non-legend topics; any task field set on the topic makes it a
        ' partial task.
        Return (m__Task.IsEmpty = False)

    End Function

    ''' <summary>
    ''' A topic counts as a task when it has a usable percent complete, unless the topic is itself a
    ''' percent-complete marker legend entry. Most task-state flags below start from this.
    ''' </summary>
    Friend ReadOnly Property IsATask() As Boolean
        Get
            Static b__IsATask As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' And evaluates both sides, so the legend type is loaded even when there is no
                ' percent complete.
                b__IsATask = ((HasPercentComplete = True) And _
                    (IsMarkerLegendByType(Elnerex.MindManager.Interop.MmMapMarkerGroupType.mmMapMarkerGroupTypePercentageComplete) = False))
            End If

            Return b__IsATask
        End Get
    End Property

    Friend ReadOnly Property IsUnstartedTask() As Boolean
        Get
            Static b__IsUnstartedTask As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' Example: 0% gives unstarted. Any value at or below 0 qualifies once IsATask
                ' holds.
                b__IsUnstartedTask = ((IsATask = True) And (PercentComplete <= 0))
            End If

            Return b__IsUnstartedTask
        End Get
    End Property

    Friend ReadOnly Property IsStartedTask() As Boolean
        Get
            Static b__IsStartedTask As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' Strictly between 0 and 100: 1% and 99% are started, while 0% and 100% are not.
                b__IsStartedTask = ((IsATask = True) And (PercentComplete > 0) And (PercentComplete < 100))
            End If

            Return b__IsStartedTask
        End Get
    End Property

    Friend ReadOnly Property IsIncompleteTask() As Boolean
        Get
            Static b__IsIncompleteTask As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' Covers unstarted and started tasks alike, meaning anything below 100%.
                b__IsIncompleteTask = ((IsATask = True) And (PercentComplete < 100))
            End If

            Return b__IsIncompleteTask
        End Get
    End Property

    Friend ReadOnly Property IsCompleteTask() As Boolean
        Get
            Static b__IsCompleteTask As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' Only exactly 100% counts as complete.
                b__IsCompleteTask = ((IsATask = True) And (PercentComplete = 100))
            End If

            Return b__IsCompleteTask
        End Get
    End Property

#End Region

#Region " TaskFinish "

    Friend ReadOnly Property TaskFinishNotHidden() As Boolean
        Get
            Static b__TaskFinishNotHidden As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__TaskFinishNotHidden = f_TaskFinishNotHidden()
            End If

            Return b__TaskFinishNotHidden
        End Get
    End Property

    ''' <summary>
    ''' Not a task gives False. A task gives True, unless completed tasks are hidden and this one is
    ''' at 100%. Example: hiding on, 100% gives False; hiding on, 60% gives True; hiding off always
    ''' gives True for a task.
    ''' </summary>
    Private Function f_TaskFinishNotHidden() As Boolean

        Dim b__Result As Boolean = False

        If IsATask = True Then
            b__Result = True

            If b__HideCompletedTasks = True Then
                Return (Not IsCompleteTask)
            End If
        End If

        Return b__Result

    End Function

#End Region

#Region " TaskStartDate "

    Friend ReadOnly Property HasTaskStartDate() As Boolean
        Get
            Static b__HasTaskStartDate As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasTaskStartDate = f_HasTaskStartDate()
            End If

            Return b__HasTaskStartDate
        End Get
    End Property

    ''' <summary>
    ''' Start-date presence, counted only for tasks that are not hidden.
    ''' </summary>
    Private Function f_HasTaskStartDate() As Boolean
        Dim b__Result As Boolean = False

        If TaskFinishNotHidden = True Then
            Return HasStartDate
        End If

        Return b__Result

    End Function

    Friend ReadOnly Property NoTaskStartDate() As Boolean
        Get
            Static b__NoTaskStartDate As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__NoTaskStartDate = f_NoTaskStartDate()
            End If

            Return b__NoTaskStartDate
        End Get
    End Property

    ''' <summary>
    ''' Not simply the negation of HasTaskStartDate: a hidden task or a non-task answers False to
    ''' both.
    ''' </summary>
    Private Function f_NoTaskStartDate() As Boolean

        If TaskFinishNotHidden = False Then
            Return False
        End If

        Return (Not HasStartDate)

    End Function

#End Region

#Region " TaskDueDate "

    Friend ReadOnly Property HasTaskDueDate() As Boolean
        Get
            Static b__HasTaskDueDate As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasTaskDueDate = f_HasTaskDueDate()
            End If

            Return b__HasTaskDueDate
        End Get
    End Property

    ''' <summary>
    ''' Due-date presence, counted only for visible tasks.
    ''' </summary>
    Private Function f_HasTaskDueDate() As Boolean
        Dim b__Result As Boolean = False

        If TaskFinishNotHidden = True Then
            Return HasDueDate
        End If

        Return b__Result

    End Function

    Friend ReadOnly Property NoTaskDueDate() As Boolean
        Get
            Static b__NoTaskDueDate As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__NoTaskDueDate = f_NoTaskDueDate()
            End If

            Return b__NoTaskDueDate
        End Get
    End Property

    ''' <summary>
    ''' Like NoTaskStartDate, both this and HasTaskDueDate are False for non-tasks and hidden tasks.
    ''' </summary>
    Private Function f_NoTaskDueDate() As Boolean

        If TaskFinishNotHidden = False Then
            Return False
        End If

        Return (Not HasDueDate)

    End Function

#End Region

#Region " TaskDate "

    Friend ReadOnly Property HasTaskDate() As Boolean
        Get
            Static b__HasTaskDate As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasTaskDate = f_HasTaskDate()
            End If

            Return b__HasTaskDate
        End Get
    End Property

    ''' <summary>
    ''' Either date on a visible task is enough.
    ''' </summary>
    Private Function f_HasTaskDate() As Boolean
        Return (HasTaskStartDate) OrElse (HasTaskDueDate)
    End Function

    Friend ReadOnly Property NoTaskDate() As Boolean
        Get
            Static b__NoTaskDate As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__NoTaskDate = f_NoTaskDate()
            End If

            Return b__NoTaskDate
        End Get
    End Property

    ''' <summary>
    ''' True when at least one of the two dates is missing on a visible task, so a task with only a
    ''' due date is both HasTaskDate and NoTaskDate.
    ''' </summary>
    Private Function f_NoTaskDate() As Boolean
        Return (NoTaskStartDate) OrElse (NoTaskDueDate)
    End Function

    Friend ReadOnly Property HasTaskDates() As Boolean
        Get
            Static b__HasTaskDates As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasTaskDates = f_HasTaskDates()
            End If

            Return b__HasTaskDates
        End Get
    End Property

    ''' <summary>
    ''' Needs both dates on a visible task.
    ''' </summary>
    Private Function f_HasTaskDates() As Boolean
        Dim b__Result As Boolean = False

        If HasTaskStartDate Then
            Return HasTaskDueDate
        End If

        Return b__Result

    End Function

    Friend ReadOnly Property NoTaskDates() As Boolean
        Get
            Static b__NoTaskDates As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__NoTaskDates = f_NoTaskDates()
            End If

            Return b__NoTaskDates
        End Get
    End Property

    ''' <summary>
    ''' Needs both dates missing on a visible task.
    ''' </summary>
    Private Function f_NoTaskDates() As Boolean

        If NoTaskStartDate = False Then
            Return False
        End If

        Return NoTaskDueDate

    End Function

#End Region

#Region " PercentComplete "

    ' To change % complete via a pre-populated task % complete marker (or via the Task Pane),
    ' the Marker Legends map must be opened in read-write mode.

    Friend ReadOnly Property PercentCompleteIsRW() As Boolean
        Get
            Static b__PercentCompleteIsRW As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' Whether the task's percent complete is usable in the current setup, per
                ' Utilities; HasPercentComplete depends on it.
                b__PercentCompleteIsRW = Utilities.f_TaskCompleteIsRW(m__Task)
            End If

            Return b__PercentCompleteIsRW
        End Get
    End Property

    Friend ReadOnly Property HasPercentComplete() As Boolean
        Get
            Static b__HasPercentComplete As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' A value of 0 or more counts only when RW, but exactly 100 counts regardless. A
                ' negative value without 100 never counts, so such a topic is not a task.
                b__HasPercentComplete = ((PercentComplete >= 0 And PercentCompleteIsRW) Or PercentComplete = 100)
            End If

            Return b__HasPercentComplete
        End Get
    End Property

    Friend ReadOnly Property PercentComplete() As Integer
        Get
            Static m__PercentComplete As Integer
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' Raw percent from the task, cached. The range checks elsewhere treat values below
                ' 0 separately.
                m__PercentComplete = m__Task.Complete
            End If

            Return m__PercentComplete
        End Get
    End Property

    Friend ReadOnly Property PercentCompleteRemaining() As Integer
        Get
            Static m__PercentCompleteRemaining As Integer
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                m__PercentCompleteRemaining = f_PercentCompleteRemaining()
            End If

            Return m__PercentCompleteRemaining
        End Get
    End Property

    ''' <summary>
    ''' A negative percent is treated as nothing done, giving 100 remaining. Otherwise the result is
    ''' 100 minus the percent, so 40 gives 60. f_HasOverdueTaskStartDate uses it to scale the
    ''' duration.
    ''' </summary>
    Private Function f_PercentCompleteRemaining() As Integer

        If PercentComplete < 0 Then
            Return 100
        Else
            Return (100 - PercentComplete)
        End If

    End Function

#End Region

#Region " Priority "

    ''' <summary>
    ''' Unlike its siblings, this is not cached and asks Utilities again on every read.
    ''' </summary>
    Friend ReadOnly Property PriorityIsRW() As Boolean
        Get
            Return Utilities.f_TaskPriorityIsRW(m__Task)
        End Get
    End Property

    Friend ReadOnly Property Priority() As Elnerex.MindManager.Interop.MmTaskPriority
        Get
            Static m__Priority As Elnerex.MindManager.Interop.MmTaskPriority
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' Raw priority enum from the task, read once.
                m__Priority = m__Task.Priority
            End If

            Return m__Priority
        End Get
    End Property

    Friend ReadOnly Property HasPriority() As Boolean
        Get
            Static b__HasPriority As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' Priority value 0 counts as no priority, and the RW check must also pass.
                b__HasPriority = ((Priority <> 0) And PriorityIsRW)
            End If

            Return b__HasPriority
        End Get
    End Property

#End Region

#Region " TaskPriority "

    Friend ReadOnly Property HasTaskPriority() As Boolean
        Get
            Static b__HasTaskPriority As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasTaskPriority = f_HasTaskPriority()
            End If

            Return b__HasTaskPriority
        End Get
    End Property

    Private Function f_HasTaskPriority() As Boolean
        Dim b__Result As Boolean = False

        ' Counted only for a visible task that is not itself a priority legend entry.
        If (TaskFinishNotHidden) AndAlso (IsMarkerLegendByType(Elnerex.MindManager.Interop.MmMapMarkerGroupType.mmMapMarkerGroupTypePriority) = False) Then
            Return HasPriority
        End If

        Return b__Result

    End Function

    Friend ReadOnly Property NoTaskPriority() As Boolean
        Get
            Static b__NoTaskPriority As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__NoTaskPriority = f_NoTaskPriority()
            End If

            Return b__NoTaskPriority
        End Get
    End Property

    Private Function f_NoTaskPriority() As Boolean
        Dim b__Result As Boolean = False

        ' Same gate as HasTaskPriority, so a legend topic or a non-task answers False to both.
        If (TaskFinishNotHidden) AndAlso (IsMarkerLegendByType(Elnerex.MindManager.Interop.MmMapMarkerGroupType.mmMapMarkerGroupTypePriority) = False) Then
            Return (Not HasPriority)
        End If

        Return b__Result

    End Function

#End Region

#Region " Resources "

    Friend ReadOnly Property ResourcesIsRW() As Boolean
        Get
            Static b__ResourcesIsRW As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' Whether resources can be used for this task, per Utilities.
                b__ResourcesIsRW = Utilities.f_TaskResourcesIsRW(m__Task)
            End If

            Return b__ResourcesIsRW
        End Get
    End Property 'ResourcesIsRW

    Friend ReadOnly Property Resources() As String
        Get
            Static m__Resources As String
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' Trimmed before caching, so a value of only spaces becomes empty.
                m__Resources = m__Task.Resources.Trim
            End If

            Return m__Resources
        End Get
    End Property 'Resources

#Region " HasResources "

    Friend ReadOnly Property HasResources() As Boolean
        Get
            Static b__HasResources As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' Needs non-empty trimmed resources and the RW check.
                b__HasResources = ((Resources.Length > 0) And (ResourcesIsRW))
            End If

            Return b__HasResources
        End Get
    End Property 'HasResources

#End Region

#End Region

#Region " TaskResources "

#Region " Property and Function "

    Friend ReadOnly Property TaskResources() As String
        Get
            Static m__TaskResources As String
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                m__TaskResources = f_TaskResources()
            End If

            Return m__TaskResources

        End Get
    End Property 'TaskResources

    ''' <summary>
    ''' Returns the resources text only when HasTaskResources holds, otherwise an empty string.
    ''' </summary>
    Private Function f_TaskResources() As String

        Dim s__Result As String = ""

        If HasTaskResources = True Then
            s__Result = Resources
        End If

        Return s__Result

    End Function

    Friend ReadOnly Property HasTaskResources() As Boolean
        Get
            Static b__HasTaskResources As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasTaskResources = f_HasTaskResources()
            End If

            Return b__HasTaskResources
        End Get
    End Property 'HasTaskResources

    Private Function f_HasTaskResources() As Boolean

        Dim b__Result As Boolean = False

        ' Counted only for a visible task that is not itself a resource legend entry.
        If (TaskFinishNotHidden) AndAlso (IsMarkerLegendByType(Elnerex.MindManager.Interop.MmMapMarkerGroupType.mmMapMarkerGroupTypeResource) = False) Then
            Return HasResources
        End If

        Return b__Result

    End Function

    Friend ReadOnly Property NoTaskResources() As Boolean
        Get
            Static b__NoTaskResources As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__NoTaskResources = f_NoTaskResources()
            End If

            Return b__NoTaskResources

        End Get
    End Property 'NoTaskResources

    Private Function f_NoTaskResources() As Boolean

        Dim b__Result As Boolean = False

        ' Same gate as HasTaskResources; outside it, both answer False.
        If (TaskFinishNotHidden) AndAlso (IsMarkerLegendByType(Elnerex.MindManager.Interop.MmMapMarkerGroupType.mmMapMarkerGroupTypeResource) = False) Then
            Return (Not HasResources)
        End If

        Return b__Result

    End Function

#End Region

#End Region

#Region " Categories "

    Friend ReadOnly Property HasCategories() As Boolean
        Get
            Static b__HasCategories As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' Uses the trimmed categories, so blank text means no categories. Unlike
                ' resources, no RW check is made.
                b__HasCategories = (Categories.Length > 0)
            End If

            Return b__HasCategories
        End Get
    End Property 'HasCategories

    Friend ReadOnly Property Categories() As String
        Get
            Static m__Categories As String
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' Trimmed before caching.
                m__Categories = m__Task.Categories.Trim
            End If

            Return m__Categories
        End Get
    End Property 'Categories

#End Region

#Region " Duration "

    Friend ReadOnly Property DurationIsRW() As Boolean
        Get
            Static b__DurationIsRW As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' Whether the duration is usable for this task, per Utilities; HasDuration
                ' requires it.
                b__DurationIsRW = Utilities.f_TaskDurationIsRW(m__Task)
            End If

            Return b__DurationIsRW
        End Get
    End Property 'DurationIsRW

    Friend ReadOnly Property HasDuration() As Boolean
        Get
            Static b__HasDuration As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' Presence is judged in hours, so any positive hour count counts as a duration,
                ' provided the RW check passes.
                b__HasDuration = (DurationInHours > 0 And DurationIsRW)
            End If

            Return b__HasDuration
        End Get
    End Property 'HasDuration

    Friend ReadOnly Property DurationUnit() As Elnerex.MindManager.Interop.MmDurationUnit
        Get
            Static m__DurationUnit As Elnerex.MindManager.Interop.MmDurationUnit
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' Unit the task stores its duration in, read once; the DurationIn* properties ask
                ' for explicit units instead.
                m__DurationUnit = m__Task.DurationUnit
            End If

            Return m__DurationUnit
        End Get
    End Property 'DurationUnit

    Friend ReadOnly Property DurationInHours() As Integer
        Get
            Static i__DurationInHours As Integer
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' The duration converted to hours by the task object.
                i__DurationInHours = m__Task.GetDuration(Elnerex.MindManager.Interop.MmDurationUnit.mmHours)
            End If

            Return i__DurationInHours
        End Get
    End Property 'DurationInHours

    Friend ReadOnly Property DurationInDays() As Integer
        Get
            Static i__DurationInDays As Integer
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' The duration in days, used by f_HasOverdueTaskStartDate when HasDuration is
                ' True.
                i__DurationInDays = m__Task.GetDuration(Elnerex.MindManager.Interop.MmDurationUnit.mmDays)
            End If

            Return i__DurationInDays
        End Get
    End Property 'DurationInDays

    Friend ReadOnly Property DurationInWeeks() As Integer
        Get
            Static i__DurationInWeeks As Integer
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' The duration in weeks, read once.
                i__DurationInWeeks = m__Task.GetDuration(Elnerex.MindManager.Interop.MmDurationUnit.mmWeeks)
            End If

            Return i__DurationInWeeks
        End Get
    End Property 'DurationInWeeks

    Friend ReadOnly Property DurationInMonths() As Integer
        Get
            Static i__DurationInMonths As Integer
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' The duration in months, read once.
                i__DurationInMonths = m__Task.GetDuration(Elnerex.MindManager.Interop.MmDurationUnit.mmMonths)
            End If

            Return i__DurationInMonths
        End Get
    End Property 'DurationInMonths

    Friend ReadOnly Property HasTaskDuration() As Boolean
        Get
            Static b__HasTaskDuration As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasTaskDuration = f_HasTaskDuration()
            End If

            Return b__HasTaskDuration
        End Get
    End Property 'HasTaskDuration

    ''' <summary>
    ''' Duration presence, counted only for visible tasks.
    ''' </summary>
    Private Function f_HasTaskDuration() As Boolean

        If TaskFinishNotHidden = True Then
            Return HasDuration
        End If

        Return False

    End Function

    Friend ReadOnly Property NoTaskDuration() As Boolean
        Get
            Static b__NoTaskDuration As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__NoTaskDuration = f_NoTaskDuration()
            End If

            Return b__NoTaskDuration
        End Get
    End Property 'NoTaskDuration

    ''' <summary>
    ''' Same gate: False for non-tasks and hidden tasks, and otherwise the opposite of HasDuration.
    ''' </summary>
    Private Function f_NoTaskDuration() As Boolean

        If TaskFinishNotHidden Then
            Return (Not HasDuration)
        End If

        Return False

    End Function

#End Region

#Region " Relationships "

    Friend ReadOnly Property HasRelationships() As Boolean
        Get
            Static b__HasRelationships As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' Counts the topic's relationships, passing False to the Relationships call, and
                ' caches whether there are any.
                b__HasRelationships = (m__Topic.Relationships(False).Count > 0)
            End If

            Return b__HasRelationships

        End Get
    End Property

#End Region

#Region " Hyperlink "

    Friend ReadOnly Property HasHyperlink() As Boolean
        Get
            Static b__HasHyperlink As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasHyperlink = m__Topic.HasHyperlink
            End If

            Return b__HasHyperlink
        End Get
    End Property

    Friend ReadOnly Property HyperlinkAddress() As String
        Get
            Static m__HyperlinkAddress As String
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                m__HyperlinkAddress = f_HyperlinkAddress()
            End If

            Return m__HyperlinkAddress
        End Get
    End Property

    ''' <summary>
    ''' Trimmed address when the topic has a hyperlink, otherwise an empty string; the file and
    ''' folder checks build on this.
    ''' </summary>
    Private Function f_HyperlinkAddress() As String

        If HasHyperlink = True Then
            Return m__Topic.Hyperlink.Address.Trim
        End If

        Return ""

    End Function

    Friend ReadOnly Property HyperlinkIsFileOrFolder() As Boolean
        Get
            Static b__HyperlinkIsFileOrFolder As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HyperlinkIsFileOrFolder = f_HyperlinkIsFileOrFolder()
            End If

            Return b__HyperlinkIsFileOrFolder
        End Get
    End Property

    ''' <summary>
    ''' An address counts as a file or folder when it is non-empty and starts with none of the
    ''' prefixes in Utilities.s_NonFilePrefixes, compared without regard to case.
    ''' </summary>
    Private Function f_HyperlinkIsFileOrFolder() As Boolean

        Dim b__Result As Boolean = False
        Dim s_Test As String

        If HyperlinkAddress.Length > 0 Then
            b__Result = True

            ' The first matching prefix ends the loop with False; only an address that passes
            ' every prefix keeps True.
            For Each s_Test In Utilities.s_NonFilePrefixes

                If HyperlinkAddress.StartsWith(s_Test, StringComparison.CurrentCultureIgnoreCase) Then
                    Return False
                End If

            Next
        End If

        Return b__Result

    End Function


    Friend ReadOnly Property HyperlinkIsFile() As Boolean
        Get
            Static b__HyperlinkIsFile As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HyperlinkIsFile = f_HyperlinkIsFile()
            End If

            Return b__HyperlinkIsFile
        End Get
    End Property

    ''' <summary>
    ''' Any file-or-folder address that does not end in a backslash is treated as a file.
    ''' </summary>
    Private Function f_HyperlinkIsFile() As Boolean

        If HyperlinkIsFileOrFolder = True Then
            Return (Not HyperlinkIsFolder)
        End If

        Return False

    End Function

    Friend ReadOnly Property HyperlinkIsFolder() As Boolean
        Get
            Static b__HyperlinkIsFolder As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HyperlinkIsFolder = f_HyperlinkIsFolder()
            End If

            Return b__HyperlinkIsFolder
        End Get
    End Property

    Private Function f_HyperlinkIsFolder() As Boolean

        If HyperlinkIsFileOrFolder = True Then
            ' Folder detection rests only on a trailing backslash: "C:\Docs\" is a folder, while
            ' "C:\Docs" counts as a file.
            Return (HyperlinkAddress.EndsWith("\"))
        End If

        Return False

    End Function

#End Region

#Region " Attachments "

    Friend ReadOnly Property HasAttachments() As Boolean
        Get
            Static b__HasAttachments As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasAttachments = (m__Topic.Attachments.Count > 0)
            End If

            Return b__HasAttachments
        End Get
    End Property

#End Region

#Region " HasXMacro "

    ''' <summary>
    ''' Computed once through f_HasXMacro and cached.
    ''' </summary>
    Friend ReadOnly Property HasXMacro() As Boolean
        Get
            Static b__HasXMacro As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__HasXMacro = f_HasXMacro()
            End If

            Return b__HasXMacro
        End Get
    End Property

#End Region

#Region " ControlStrip "

    Friend ReadOnly Property HasControlStrip() As Boolean
        Get
            Static b__HasControlStrip As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' Control-strip detection is delegated to Utilities and cached.
                b__HasControlStrip = Utilities.f_HasControlStripType(m__Topic)
            End If

            Return b__HasControlStrip
        End Get
    End Property

#End Region

    ''' <summary>
    ''' True only when the topic carries the macro attribute namespace, that namespace has a
    ''' MacroSource attribute, and the attribute's value converts to a non-empty string.
    ''' </summary>
    Private Function f_HasXMacro() As Boolean

        Dim bResult As Boolean = False

        Try

            ' Each level is checked before the next is read, so a missing namespace or attribute
            ' answers False without a lookup.
            If m__Topic.HasAttributesNamespace("http://www.x-macros.com/x-macros/") = True Then

                If m__Topic.Attributes("http://www.x-macros.com/x-macros/").HasAttribute("MacroSource") = True Then
                    bResult = (m__Topic.Attributes("http://www.x-macros.com/x-macros/").GetAttributeValue("MacroSource").ToString.Length > 0)
                End If

            End If

        Catch err As System.Exception
            ' Any failure while reading the attributes is treated as "no macro" rather than passed
            ' to the caller.
            bResult = False
        End Try

        Return bResult

    End Function

#Region " BusinessTopic "

    Friend ReadOnly Property IsBusinessTopic() As Boolean
        Get
            Static b__IsBusinessTopic As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                ' A topic counts as a business topic when its business type URI is non-empty.
                b__IsBusinessTopic = (m__Topic.BusinessTopic.BusinessTypeUri.Length > 0)
            End If

            Return b__IsBusinessTopic
        End Get
    End Property

#End Region

#Region " Group Legend "

    Friend ReadOnly Property IsGroupLegend() As Boolean
        Get
            Static b__IsGroupLegend As Boolean
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                b__IsGroupLegend = f_IsGroupLegend(m__Topic)
            End If

            Return b__IsGroupLegend
        End Get
    End Property

    ''' <summary>
    ''' Without an active legends object there is nothing to compare against, so the answer is
    ''' False.
    ''' </summary>
    Private Function f_IsGroupLegend(ByVal m_Topic As Elnerex.MindManager.Interop.Topic) As Boolean

        Dim b__Result As Boolean = False

        If Not Utilities.o_ActiveLegends Is Nothing Then
            b__Result = Utilities.o_ActiveLegends.IsGroupLegend(m_Topic)
        End If

        Return b__Result

    End Function

#End Region

#Region " Marker Legend "

    ''' <summary>
    ''' The topic's legend type is looked up once and cached as a string. Each call then compares it
    ''' with the requested group type, so different types can be asked cheaply.
    ''' </summary>
    Friend ReadOnly Property IsMarkerLegendByType( _
        ByVal e_GroupType As Elnerex.MindManager.Interop.MmMapMarkerGroupType) As Boolean
        Get
            Static s__MarkerLegendType As String
            Static b_Loaded As Boolean

            If Not b_Loaded Then
                b_Loaded = True
                s__MarkerLegendType = f_MarkerLegendType(m__Topic)
            End If

            ' CStr of an enum value gives its numeric text, so this only matches when
            ' MarkerLegendTypeAsString returns the type in that same form. An empty string,
            ' returned when there are no active legends, matches no type.
            Return (s__MarkerLegendType = CStr(e_GroupType))
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string when no legends object is active, which makes every
    ''' IsMarkerLegendByType check False.
    ''' </summary>
    Private Function f_MarkerLegendType(ByVal m_Topic As Elnerex.MindManager.Interop.Topic) As String

        Dim s__Result As String = ""

        If Not Utilities.o_ActiveLegends Is Nothing Then
            s__Result = Utilities.o_ActiveLegends.MarkerLegendTypeAsString(m_Topic)
        End If

        Return s__Result

    End Function

#End Region

#Region " Dump "

    ' Note: List in alpha order.

    Friend Function Dump() As String

        ' Builds a multi-line diagnostic report, one "name = <value>" line per property. Reading
        ' them all loads every cached value at once.
        Dim s__Result As String

        ' Each f_Format call fills the %1% slot with one value. The remaining arguments are the
        ' literal placeholder names for slots %2% to %9%, which the templates never use.
        s__Result = Utilities.f_Format( _
            "Topic Wrapper dump for topic <%1%>%n%", _
            Text(True), _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.Categories = <%1%>%n%", _
           Categories.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.DueDate = <%1%>%n%", _
            DueDate.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.DueDateIsRW = <%1%>%n%", _
            DueDateIsRW.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.DurationInDays = <%1%>%n%", _
            DurationInDays.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.DurationInHours = <%1%>%n%", _
            DurationInHours.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.DurationInMonths = <%1%>%n%", _
            DurationInMonths.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.DurationInWeeks = <%1%>%n%", _
            DurationInWeeks.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.DurationIsRW = <%1%>%n%", _
            DurationIsRW.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.DurationUnit = <%1%>%n%", _
            DurationUnit.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.FillColorValue = <%1%>%n%", _
            FillColorValue.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.FontBold = <%1%>%n%", _
            FontBold.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.FontItalic = <%1%>%n%", _
            FontItalic.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.FontStrikethrough = <%1%>%n%", _
            FontStrikethrough.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.FontUnderline = <%1%>%n%", _
            FontUnderline.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.HasAttachments = <%1%>%n%", _
            HasAttachments.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.HasBoundary = <%1%>%n%", _
            HasBoundary.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.HasCategories = <%1%>%n%", _
           HasCategories.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.HasDate = <%1%>%n%", _
           HasDate.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.HasDates = <%1%>%n%", _
           HasDates.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.HasDueDate = <%1%>%n%", _
           HasDueDate.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.HasDuration = <%1%>%n%", _
           HasDuration.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.HasFillColor = <%1%>%n%", _
           HasFillColor.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.HasFrame = <%1%>%n%", _
           HasFrame.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.HasHyperlink = <%1%>%n%", _
            HasHyperlink.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.HasIcons = <%1%>%n%", _
            HasIcons.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.HasImage = <%1%>%n%", _
            HasImage.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.HasNotesText = <%1%>%n%", _
            HasNotesText.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.HasOverdueTaskDueDate = <%1%>%n%", _
           HasOverdueTaskDueDate.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.HasOverdueTaskStartDate = <%1%>%n%", _
            HasOverdueTaskStartDate.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.HasPercentComplete = <%1%>%n%", _
            HasPercentComplete.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.HasPriority = <%1%>%n%", _
            HasPriority.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.HasRelationships = <%1%>%n%", _
            HasRelationships.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.HasResources = <%1%>%n%", _
            HasResources.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
              "clsTopicWrapper.HasReviewComments = <%1%>%n%", _
              HasReviewComments.ToString, _
              "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.HasStartDate = <%1%>%n%", _
           HasStartDate.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.HasTextColor = <%1%>%n%", _
           HasTextColor.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.HasTopicBookmark = <%1%>%n%", _
            HasTopicBookmark.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.HasTopicLabel = <%1%>%n%", _
            HasTopicLabel.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.HasXMacro = <%1%>%n%", _
            HasXMacro.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
          "clsTopicWrapper.HyperlinkAddress = <%1%>%n%", _
          HyperlinkAddress.ToString, _
          "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.HyperlinkIsFile = <%1%>%n%", _
           HyperlinkIsFile.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.HyperlinkIsFileOrFolder = <%1%>%n%", _
           HyperlinkIsFileOrFolder.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.HyperlinkIsFolder = <%1%>%n%", _
           HyperlinkIsFolder.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.IsBusinessTopic = <%1%>%n%", _
            IsBusinessTopic.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
             "clsTopicWrapper.IsCalloutTopic = <%1%>%n%", _
             IsCalloutTopic.ToString, _
             "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.IsCentralTopic = <%1%>%n%", _
            IsCentralTopic.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.IsCompleteTask = <%1%>%n%", _
           IsCompleteTask.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.IsFloatingTopic = <%1%>%n%", _
           IsFloatingTopic.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.IsGroupLegend = <%1%>%n%", _
           IsGroupLegend.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.IsIncompleteTask = <%1%>%n%", _
           IsIncompleteTask.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
          "clsTopicWrapper.IsMainTopic = <%1%>%n%", _
          IsMainTopic.ToString, _
          "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        ' One line per marker group type, so the report shows which legend category, if any, the
        ' topic belongs to.
        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.IsMarkerLegendByType(mmMapMarkerGroupTypeCategory) = <%1%>%n%", _
            IsMarkerLegendByType(Elnerex.MindManager.Interop.MmMapMarkerGroupType.mmMapMarkerGroupTypeCategory).ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.IsMarkerLegendByType(mmMapMarkerGroupTypeFillColor) = <%1%>%n%", _
            IsMarkerLegendByType(Elnerex.MindManager.Interop.MmMapMarkerGroupType.mmMapMarkerGroupTypeFillColor).ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
          "clsTopicWrapper.IsMarkerLegendByType(mmMapMarkerGroupTypeIcon) = <%1%>%n%", _
          IsMarkerLegendByType(Elnerex.MindManager.Interop.MmMapMarkerGroupType.mmMapMarkerGroupTypeIcon).ToString, _
          "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.IsMarkerLegendByType(mmMapMarkerGroupTypePercentageComplete) = <%1%>%n%", _
            IsMarkerLegendByType(Elnerex.MindManager.Interop.MmMapMarkerGroupType.mmMapMarkerGroupTypePercentageComplete).ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.IsMarkerLegendByType(mmMapMarkerGroupTypePriority) = <%1%>%n%", _
           IsMarkerLegendByType(Elnerex.MindManager.Interop.MmMapMarkerGroupType.mmMapMarkerGroupTypePriority).ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
          "clsTopicWrapper.IsMarkerLegendByType(mmMapMarkerGroupTypeResource) = <%1%>%n%", _
          IsMarkerLegendByType(Elnerex.MindManager.Interop.MmMapMarkerGroupType.mmMapMarkerGroupTypeResource).ToString, _
          "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.IsMarkerLegendByType(mmMapMarkerGroupTypeSingleIcon) = <%1%>%n%", _
            IsMarkerLegendByType(Elnerex.MindManager.Interop.MmMapMarkerGroupType.mmMapMarkerGroupTypeSingleIcon).ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.IsMarkerLegendByType(mmMapMarkerGroupTypeSingleTextLabel) = <%1%>%n%", _
           IsMarkerLegendByType(Elnerex.MindManager.Interop.MmMapMarkerGroupType.mmMapMarkerGroupTypeSingleTextLabel).ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.IsMarkerLegendByType(mmMapMarkerGroupTypeTextColor) = <%1%>%n%", _
           IsMarkerLegendByType(Elnerex.MindManager.Interop.MmMapMarkerGroupType.mmMapMarkerGroupTypeTextColor).ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.IsMarkerLegendByType(mmMapMarkerGroupTypeTextLabel) = <%1%>%n%", _
           IsMarkerLegendByType(Elnerex.MindManager.Interop.MmMapMarkerGroupType.mmMapMarkerGroupTypeTextLabel).ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.IsPartTask = <%1%>%n%", _
            IsPartTask.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.IsStartedTask = <%1%>%n%", _
            IsStartedTask.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.IsSummaryTopic = <%1%>%n%", _
           IsSummaryTopic.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.IsATask = <%1%>%n%", _
           IsATask.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.IsUnstartedTask = <%1%>%n%", _
           IsUnstartedTask.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
         "clsTopicWrapper.NoTaskDate = <%1%>%n%", _
         NoTaskDate.ToString, _
         "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.NoTaskDates = <%1%>%n%", _
            NoTaskDates.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.NoTaskDueDate = <%1%>%n%", _
           NoTaskDueDate.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.NoTaskDuration = <%1%>%n%", _
           NoTaskDuration.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.NoTaskPriority = <%1%>%n%", _
            NoTaskPriority.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
          "clsTopicWrapper.NoTaskDate = <%1%>%n%", _
          NoTaskDate.ToString, _
          "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
             "clsTopicWrapper.NoTaskResources = <%1%>%n%", _
             NoTaskResources.ToString, _
             "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.NoTaskStartDate = <%1%>%n%", _
            NoTaskStartDate.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.NotesText = <%1%>%n%", _
            NotesText.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.PercentComplete = <%1%>%n%", _
            PercentComplete.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.PercentCompleteIsRW = <%1%>%n%", _
            PercentCompleteIsRW.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.PercentCompleteRemaining = <%1%>%n%", _
            PercentCompleteRemaining.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.Priority = <%1%>%n%", _
           Priority.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.PriorityIsRW = <%1%>%n%", _
           PriorityIsRW.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.Resources = <%1%>%n%", _
            Resources.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
             "clsTopicWrapper.ResourcesIsRW = <%1%>%n%", _
             ResourcesIsRW.ToString, _
             "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.StartDate = <%1%>%n%", _
           StartDate.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.StartDateIsRW = <%1%>%n%", _
            StartDateIsRW.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
           "clsTopicWrapper.TaskFinishNotHidden = <%1%>%n%", _
           TaskFinishNotHidden.ToString, _
           "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
          "clsTopicWrapper.TaskResources = <%1%>%n%", _
          TaskResources.ToString, _
          "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        ' Text(True) is read with the default undefined strip mode, so dumping never alters the
        ' topic text.
        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.Text = <%1%>%n%", _
            Text(True).ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.TextColorValue = <%1%>%n%", _
            TextColorValue.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        s__Result += Utilities.f_Format( _
            "clsTopicWrapper.TopicLabel = <%1%>%n%", _
            TopicLabel.ToString, _
            "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        ' The report ends with the final line's own terminator and has no summary.
        Return s__Result

    End Function

#End Region

End Class
