' Keeps the add-in's diagnostics trace. Messages are filtered by a trace level, consecutive
' identical messages are folded into one line with a repeat count, and the history is shown in a
' form hosted in a host-application task pane. Setting Activated creates the form and pane, and
' Destroy tears them down. Until Activated is first set, a warm-up flag lets Trace record messages
' even with no pane. The history is a StringBuilder of finished lines plus one pending "last
' message", which is merged into the builder only when a different message arrives, or on Clear or
' Copy. Report turns typed command codes or names into reports gathered from other add-in objects
' and writes them out through p_Trace.
Imports Elnerex.MindManager.Interop
Imports Microsoft.Win32
Imports System.Text


Friend Class clsTracePane

    Friend Const T_CmdDiagnostics_Name As String = "Diagnostics"
    Friend Const T_CmdDiagnostics_Image As String = "PowerMarkersTrace16x16.gif"
    ''' <summary>
    ''' The %...% tokens in these strings are placeholders filled in by f_Format where each string
    ''' is used.
    ''' </summary>
    Friend Const T_CmdDiagnostics_Tip As String = "Enable or disable the %pma% Diagnostics task pane%lf%Diagnostics pane"
    Friend Const T_251 As String = "Level"
    Friend Const T_252 As String = "Copy Diagnostics history to Clipboard"
    Friend Const T_253 As String = "Clear Diagnostics history"
    Friend Const T_254 As String = "Output report to Diagnostics history"
    Friend Const T_258 As String = "Help on the Diagnostics task pane"
    Friend Const T_259 As String = "Deactivate Diagnostics task pane"
    ''' <summary>
    ''' %1% receives the trimmed marker text from p_Mark.
    ''' </summary>
    Friend Const T_262 As String = "%n%%n%Mark -------------- %1% --------------%n%"
    Friend Const T_263 As String = "Diagnostics level changed to %1%"
    Friend Const T_264 As String = "Diagnostics text on Clipboard"
    Friend Const T_265 As String = "Diagnostics history cleared"
    Friend Const T_266 As String = "Diagnostics activated"
    Friend Const T_267 As String = "Diagnostics deactivated"
    Friend Const T_268 As String = "PowerMarkersTrace.ico"
    ''' <summary>
    ''' Filled by f_RenderMsg with the timestamp, the cleaned level name and the message text.
    ''' </summary>
    Friend Const T_269 As String = "%1% [%2%]  %3%"
    ''' <summary>
    ''' %1% is the total number of occurrences, which is the repeat counter plus one.
    ''' </summary>
    Friend Const T_270 As String = " (x %1%)"

    Private b__Activated As Boolean = False
    ''' <summary>
    ''' Stays True until Activated is first set, either way. While it is True, Trace records
    ''' messages even though no pane exists yet.
    ''' </summary>
    Private b__Warmup As Boolean = True
    Private m__TracePane As Elnerex.MindManager.Interop.TaskPane = Nothing
    ''' <summary>
    ''' These two values are held between the TaskPane create and destroy helpers, and both helpers
    ''' receive them.
    ''' </summary>
    Private b__TracePaneExisted As Boolean = False
    Private i__TracePaneSavedHWnd As Integer = 0
    Private o__TracePage As frmTrace = Nothing

    Friend Sub New()
        ' The flag count equals the number of enumWatchFlags members, currently 3, so the valid
        ' indices are 0 to 2. WatchFlag indexes this array by enum value, so the members must stay
        ' numbered 0 to n-1 with no gaps.
        i__WatchFlags = UBound([Enum].GetValues(GetType(enumWatchFlags)), 1) + 1
        ReDim b__WatchFlags(i__WatchFlags - 1)
        p_ClearWatchFlags()
    End Sub

    ''' <summary>
    ''' Creates and loads the form only once. Later calls keep the existing form and return True.
    ''' </summary>
    Private Function f_CreateTraceForm() As Boolean
        Dim b_Success As Boolean = True
        If o__TracePage Is Nothing Then
            o__TracePage = New frmTrace
            If o__TracePage Is Nothing Then
                b_Success = False
            Else
                o__TracePage.p_Load()
            End If
        End If
        Return b_Success
    End Function
    ''' <summary>
    ''' Asks the TaskPane helper to create a pane only when none is held. If a pane already exists,
    ''' this returns True without doing anything.
    ''' </summary>
    Private Function f_CreateTracePane(ByVal i_HWnd As Integer, ByVal s_IconPath As String, _
            ByVal s_Caption As String, ByVal s_TabCaption As String) As Boolean
        Dim b_Success As Boolean = True
        If m__TracePane Is Nothing Then
            b_Success = TaskPane.f_CreateTaskPane(m__TracePane, b__TracePaneExisted, i__TracePaneSavedHWnd, _
                i_HWnd, s_IconPath, s_Caption, s_TabCaption)
        End If
        Return b_Success
    End Function
    Private Function f_SetTracePaneHWnd(ByVal i_HWnd As Integer) As Boolean
        Dim b_Success As Boolean = TaskPane.f_SetTaskPaneHWnd(m__TracePane, i_HWnd)
        ' Rebinding the pane is followed by the same document reselection step that f_AddLine
        ' takes after it updates the text box.
        p_ReselectActiveDocument()
        Return b_Success
    End Function
    Private Function f_DestroyTracePane() As Boolean
        Return TaskPane.f_DestroyTaskPane(m__TracePane, b__TracePaneExisted, i__TracePaneSavedHWnd)
    End Function
    Private Sub p_DestroyTraceForm()
        If Not o__TracePage Is Nothing Then
            o__TracePage.Dispose()
            o__TracePage = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Only the first switch to True does any work: it creates the form and pane, syncs the
    ''' controls to the current level and logs T_266. Setting True again only reasserts the flag.
    ''' Setting False destroys the pane but keeps the form for reuse; only Destroy disposes the
    ''' form.
    ''' </summary>
    Friend Property Activated() As Boolean
        Get
            Return b__Activated
        End Get
        Set(ByVal b_Value As Boolean)
            ' Any assignment ends the warm-up, so from here on Trace records messages only while
            ' the trace is activated.
            b__Warmup = False
            If b_Value Then
                If b_Value <> b__Activated Then
                    'create the trace form and its pane
                    If f_CreateTraceForm() AndAlso Not f_CreateTracePane(o__TracePage.Handle.ToInt32, f_GetImagePath(f_Format(T_268)), _
                            f_Format(T_CmdDiagnostics_Name), _
                            f_Format(T_CmdDiagnostics_Name)) Then
                        'just give up
                        b_Value = False
                        Exit Property
                    End If
                    'initialize the trace setting controls
                    If Not o__TracePage Is Nothing Then
                        ' Level values map directly to combo indices, so trl_ERROR (0) through
                        ' trl_Events (3) must match the order of the combo items.
                        o__TracePage.CboLevel.SelectedIndex = e__TraceLevel
                        ' The command box and its button are usable only at trl_Debug or
                        ' trl_Events.
                        o__TracePage.TxtCommand.Enabled = (e__TraceLevel >= enumTraceLevel.trl_Debug)
                        o__TracePage.BtnCommand.Enabled = (e__TraceLevel >= enumTraceLevel.trl_Debug)
                    End If
                    'first thing to be traced
                    f_AddLine(enumTraceLevel.trl_Normal, f_Format(T_266), False)
                End If
                b__Activated = True
            Else
                b__Activated = False
                If Not m__TracePane Is Nothing Then
                    ' The line is written through f_AddLine, which does not check b__Activated. It
                    ' therefore still reaches the history even though the flag was cleared just
                    ' above.
                    f_AddLine(enumTraceLevel.trl_Normal, f_Format(T_267), False)
                    TaskPane.f_DestroyTaskPane(m__TracePane, b__TracePaneExisted, i__TracePaneSavedHWnd)
                    ' After the trace pane is removed, focus moves to the first remaining pane.
                    ' The host collection is indexed from 1 here.
                    If m_MindManager.TaskPanes.Count > 0 Then
                        m_MindManager.TaskPanes(1).Activate()
                    End If
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only True has an effect, and only while activated with a pane present. Assigning False is
    ''' ignored.
    ''' </summary>
    Friend WriteOnly Property Visible() As Boolean
        Set(ByVal b_Value As Boolean)
            If b_Value Then
                If b__Activated AndAlso Not m__TracePane Is Nothing Then
                    m__TracePane.Activate()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Larger values are more verbose. A message is kept when its level is less than or equal to
    ''' the current level. For example, at trl_Normal, ERROR and Normal messages pass while Debug
    ''' and Events messages are dropped. trl_Unknown means "use the current level".
    ''' </summary>
    Friend Enum enumTraceLevel
        trl_Unknown = -1
        '  define levels
        trl_ERROR = 0
        trl_Normal = 1
        trl_Debug = 2
        trl_Events = 3
    End Enum
    Private e__TraceLevel As enumTraceLevel = enumTraceLevel.trl_Debug
    ''' <summary>
    ''' The combo box is moved to the new level only when b_Refresh is True. Otherwise the combo
    ''' keeps its current selection.
    ''' </summary>
    Friend Property Level(Optional ByVal b_Refresh As Boolean = False) As enumTraceLevel
        Get
            Return e__TraceLevel
        End Get
        Set(ByVal e_Value As enumTraceLevel)
            If e__TraceLevel <> e_Value Then
                ' The change is logged before the new level is stored, and it goes straight to
                ' f_AddLine, so it is recorded whatever the old or new level is.
                f_AddLine(enumTraceLevel.trl_Normal, f_Format(T_263, f_CleanEnumName(e_Value.ToString)), False)
                e__TraceLevel = e_Value
                If Not o__TracePage Is Nothing Then
                    o__TracePage.TxtCommand.Enabled = (e__TraceLevel >= enumTraceLevel.trl_Debug)
                    o__TracePage.BtnCommand.Enabled = (e__TraceLevel >= enumTraceLevel.trl_Debug)
                End If
                If b_Refresh AndAlso Not o__TracePage Is Nothing Then
                    o__TracePage.CboLevel.SelectedIndex = e__TraceLevel
                End If
            End If
        End Set
    End Property
    Friend ReadOnly Property TimeNow() As String
        Get
            ' Gives 24-hour time with milliseconds, for example 14:05:09.123.
            Return Format(Now, "HH:mm:ss.fff")
        End Get
    End Property
    ''' <summary>
    ''' Returns True when the message is filtered out or not recorded. It returns False only when
    ''' f_AddLine rejects a suppressed repeat. For example, at level trl_Normal a trl_Debug message
    ''' is dropped and the call returns True.
    ''' </summary>
    Friend Function Trace(ByVal e_TraceLevel As enumTraceLevel, ByVal s_Msg As String, Optional ByVal b_SuppressRepeats As Boolean = False) As Boolean
        Dim b_Success As Boolean = True
        If b__Activated Or b__Warmup Then
            If e_TraceLevel = enumTraceLevel.trl_Unknown Then
                e_TraceLevel = e__TraceLevel
            End If
            If e_TraceLevel <= e__TraceLevel Then
                b_Success = f_AddLine(e_TraceLevel, s_Msg, b_SuppressRepeats)
            End If
        End If
        Return b_Success
    End Function
    Private Const B_ConsolidateRepeats As Boolean = True
    ''' <summary>
    ''' This state holds the pending line: its first timestamp, text, level and extra-occurrence
    ''' count. It stays outside sb__TraceText until p_MergeLastMsg runs.
    ''' </summary>
    Private s__LastStamp As String
    Private s__LastMsg As String = ""
    Private e__LastLevel As enumTraceLevel = enumTraceLevel.trl_Unknown
    Private i__LastRepeat As Integer = 0
    ''' <summary>
    ''' A message with the same text and level as the pending one only increments the counter, so
    ''' the timestamp stays that of the first occurrence. A different message pushes the pending
    ''' line into the history and starts a new one. For example, logging "Saved" three times at
    ''' Normal leaves i__LastRepeat at 2, which renders with " (x 3)".
    ''' </summary>
    Private Function f_AddLine(ByVal e_TraceLevel As enumTraceLevel, ByVal s_Msg As String, _
            ByVal b_SuppressRepeats As Boolean) As Boolean
        Dim b_Success As Boolean = True
        If s_Msg.Length > 0 Then
            If s_Msg = s__LastMsg And e_TraceLevel = e__LastLevel Then
                ' With suppression requested, a repeat is neither counted nor displayed, and the
                ' call reports False.
                If b_SuppressRepeats Then
                    b_Success = False
                Else
                    i__LastRepeat += 1
                End If
            Else
                p_MergeLastMsg()
                s__LastStamp = TimeNow
                e__LastLevel = e_TraceLevel
                s__LastMsg = s_Msg
                i__LastRepeat = 0
            End If
            ' Without a form, nothing is displayed, but the lines still accumulate in
            ' sb__TraceText through p_MergeLastMsg.
            If b_Success And Not o__TracePage Is Nothing Then
                With o__TracePage.txtTrace
                    ' The whole text box is rebuilt on every call from the finished history plus
                    ' the freshly rendered pending line, so the cost grows with the length of the
                    ' history.
                    Dim s_Text As String = sb__TraceText.ToString
                    If s_Text.Length > 0 Then
                        s_Text &= vbNewLine
                    End If
                    .Text = s_Text & f_RenderMsg(s__LastStamp, i__LastRepeat, e__LastLevel, s__LastMsg)
                    p_ReselectActiveDocument()
                End With
            End If
            Return b_Success
        End If
    End Function
    Private sb__TraceText As New StringBuilder("")
    ''' <summary>
    ''' Moves the pending line into the history, separated by a newline, and then blanks it. Because
    ''' empty messages never reach the comparison in f_AddLine, the blank text guarantees that the
    ''' next message starts a fresh pending line.
    ''' </summary>
    Private Sub p_MergeLastMsg()
        If s__LastMsg.Length > 0 Then
            If sb__TraceText.Length > 0 Then sb__TraceText.Append(vbNewLine)
            sb__TraceText.Append(f_RenderMsg(s__LastStamp, i__LastRepeat, e__LastLevel, s__LastMsg))
        End If
        s__LastMsg = ""
        e__LastLevel = enumTraceLevel.trl_ERROR
        i__LastRepeat = 0
    End Sub
    ''' <summary>
    ''' If formatting throws, the error is shown in a message box and an empty string is returned.
    ''' </summary>
    Private Function f_RenderMsg(ByVal s_Stamp As String, ByVal i_Repeat As Integer, _
            ByVal e_Level As enumTraceLevel, ByVal s_Msg As String) As String
        Dim s_Text As String = ""
        Try
            s_Text = f_Format(T_269, s_Stamp, f_CleanEnumName(e_Level.ToString), s_Msg)
            If i_Repeat > 0 Then
                s_Text &= f_Format(T_270, (i_Repeat + 1).ToString)
            End If
        Catch ex As Exception
            f_MessageBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        Return s_Text
    End Function
    Friend Sub Mark()
        p_Mark()
    End Sub
    ''' <summary>
    ''' With no text supplied, the user is prompted. If the prompt is cancelled or left empty, no
    ''' marker is written.
    ''' </summary>
    Private Sub p_Mark(Optional ByVal s_Text As String = "")
        If s_Text.Length = 0 Then
            If Not f_InputBox("Marker text", s_Text) Then
                Exit Sub
            End If
        End If
        If s_Text.Length > 0 Then
            p_Trace(enumTraceLevel.trl_Normal, f_Format(T_262, s_Text.Trim))
        End If
    End Sub
    Private i__WatchFlags As Integer = 0
    Private b__WatchFlags() As Boolean
    Friend Enum enumWatchFlags
        twf_Events
        twf_MapUpdates
        twf_LicenseKey
    End Enum
    ''' <summary>
    ''' An out-of-range flag reads as False, and a write to one is ignored.
    ''' </summary>
    Friend Property WatchFlag(ByVal e_Flag As enumWatchFlags) As Boolean
        Get
            Dim i_Flag As Integer = e_Flag
            Return i_Flag >= 0 And i_Flag < i__WatchFlags AndAlso b__WatchFlags(i_Flag)
        End Get
        Set(ByVal b_Value As Boolean)
            Dim i_Flag As Integer = e_Flag
            If i_Flag >= 0 And i_Flag < i__WatchFlags Then
                ' The change is traced at trl_Debug only when the value actually differs, and the
                ' trace happens before the new value is stored.
                If b_Value <> b__WatchFlags(i_Flag) Then
                    p_Trace(enumTraceLevel.trl_Debug, "Watch flag " & f_CleanEnumName(e_Flag.ToString) & _
                        " changed to " & b_Value.ToString)
                End If
                b__WatchFlags(i_Flag) = b_Value
            End If
        End Set
    End Property
    Private Sub p_ClearWatchFlags()
        'reset watch state
        For i As Integer = 0 To i__WatchFlags - 1
            b__WatchFlags(i) = False
        Next
    End Sub
    ''' <summary>
    ''' The pending line is merged first so that it is discarded together with the rest. Only when
    ''' b_Log is True is a new line added, which also refreshes the text box.
    ''' </summary>
    Friend Sub Clear(ByVal b_Log As Boolean)
        p_MergeLastMsg()
        sb__TraceText.Length = 0
        If b_Log Then
            f_AddLine(enumTraceLevel.trl_Normal, f_Format(T_265), False)
        End If
    End Sub
    Friend Sub Copy(ByVal b_Silent As Boolean)
        ' Merging first makes sure the pending line is included in the clipboard text.
        p_MergeLastMsg()
        Windows.Forms.Clipboard.SetData(DataFormats.Text, sb__TraceText.ToString)
        If Not b_Silent Then
            f_MessageBox(f_Format(T_264), MsgBoxStyle.Information Or MsgBoxStyle.OkOnly)
        End If
    End Sub
    ''' <summary>
    ''' These are the codes a user can type as a trace command. Report accepts either the number or
    ''' the name.
    ''' </summary>
    Friend Enum enumTraceReports
        trr_Undefined = 0
        trr_Clear = 1
        trr_Help = 2
        trr_Mark = 3
        '  define reports here
        trr_ReportWatchFlags = 100
        trr_ReportRegistry = 101
        trr_ReportOptions = 102
        trr_ReportMarkerSetNotifications = 103
        trr_PopMarkerSetNotification = 104
        trr_ReportSelectedTopics = 110
        trr_ReportSelectedTopicsExtended = 111
        trr_ReportMaps = 112
        trr_ReportMapMarkerSet = 113
        trr_ReportCustomIcons = 114
        trr_ReportHotList = 115
        trr_ReportTreeView = 116
        trr_ReportLicense = 117
        trr_ReportCalendar = 118
        trr_ReportTopicWrapper = 119
        trr_PerUserInstall = 120
        trr_PerUserInstallForced = 121
        trr_PerUserUninstall = 122
        trr_PerUserReport = 123
        '  trace watch flags
        trr_WatchEvents = 200
        trr_WatchMapUpdates = 201
    End Enum
    Friend Sub Report(ByVal i_TraceLevel As enumTraceLevel, _
            Optional ByVal e_Report As enumTraceReports = enumTraceReports.trr_Undefined, _
            Optional ByVal s_Report As String = "")
        'initialize
        Dim m_Topic As Topic = Nothing
        'convert a string report name to an enum
        If e_Report = enumTraceReports.trr_Undefined And s_Report.Length > 0 Then
            ' "Help" is compared after trimming and without regard to case, against the cleaned
            ' name of trr_Help.
            If s_Report.Trim.ToUpper = f_CleanEnumName(enumTraceReports.trr_Help.ToString).ToUpper Then
                e_Report = enumTraceReports.trr_Help
            Else
                Try
                    ' A numeric string such as "110" converts to the matching member. Text that is
                    ' not numeric throws and leaves trr_Undefined. A number that is not in the
                    ' enum, such as "999", converts without error, matches no Case and does
                    ' nothing.
                    e_Report = CType(s_Report.Trim, enumTraceReports)
                Catch ex As Exception
                    e_Report = enumTraceReports.trr_Undefined
                End Try
                'try this as well
                If e_Report = enumTraceReports.trr_Undefined Then
                    Try
                        ' Prepends the prefix produced by f_CleanEnumName with True to the
                        ' untrimmed input and parses the result. Enum.Parse is case-sensitive by
                        ' default, so the typed name must match the member's spelling.
                        e_Report = CType([Enum].Parse(GetType(enumTraceReports), _
                            f_CleanEnumName(enumTraceReports.trr_Undefined.ToString, True) & s_Report), enumTraceReports)
                    Catch ex As Exception
                        e_Report = enumTraceReports.trr_Undefined
                    End Try
                End If
            End If
        End If
        Select Case e_Report
            Case enumTraceReports.trr_Clear
                Clear(True)
            Case enumTraceReports.trr_Help
                Dim s_Text As String = "Valid trace commands:"
                ' Lists every member except 0 with a three-digit code, so trr_Clear appears as
                ' "001".
                For Each i_Code As Integer In [Enum].GetValues(GetType(enumTraceReports))
                    If i_Code <> 0 Then
                        p_AppendLine(s_Text, Format(i_Code, "000") & " = " & _
                            f_CleanEnumName([Enum].GetName(GetType(enumTraceReports), i_Code)))
                    End If
                Next
                p_Trace(i_TraceLevel, f_Indent(s_Text))
            Case enumTraceReports.trr_Mark
                p_Mark()
            Case enumTraceReports.trr_ReportRegistry
                p_Trace(i_TraceLevel, f_ReportRegistry)
            Case enumTraceReports.trr_ReportWatchFlags
                Dim s_Text As String = "Watch flags report"
                For i As Integer = 0 To i__WatchFlags - 1
                    Dim e_Flag As enumWatchFlags = CType(i, enumWatchFlags)
                    s_Text = f_Append(s_Text, vbNewLine, f_CleanEnumName(e_Flag.ToString) & " = " & _
                        WatchFlag(e_Flag).ToString)
                Next
                p_Trace(i_TraceLevel, s_Text)
            Case enumTraceReports.trr_WatchEvents
                ' Toggles the flag. The WatchFlag setter itself traces the change.
                WatchFlag(enumWatchFlags.twf_Events) = Not WatchFlag(enumWatchFlags.twf_Events)
            Case enumTraceReports.trr_WatchMapUpdates
                WatchFlag(enumWatchFlags.twf_MapUpdates) = Not WatchFlag(enumWatchFlags.twf_MapUpdates)
            Case enumTraceReports.trr_ReportMaps
                p_Trace(i_TraceLevel, o_Maps.Dump("", True))
            Case enumTraceReports.trr_ReportMapMarkerSet
                If o_Maps.HasValidMap Then
                    'just in case
                    If Not o_Maps.ActiveMode Then
                        o_Maps.ActiveMap.SessionMarkerSet.LoadGroups()
                    End If
                    p_Trace(i_TraceLevel, f_Format("%n%%1%%n%%2%%n%%1%", _
                        "------------------------", o_Maps.ActiveMap.SessionMarkerSet.Dump("", True)))
                    p_Trace(i_TraceLevel, o_Maps.ActiveMap.SessionMarkerSet.Check)
                Else
                    p_Trace(i_TraceLevel, "No document open")
                End If
            Case enumTraceReports.trr_ReportMarkerSetNotifications
                If o_Maps.HasValidMap Then
                    p_Trace(i_TraceLevel, f_Format("Marker Set Notification queue%n%%1%", o_Maps.ActiveMap.AllMarkersSet.NotificationQueue.Dump))
                End If
            Case enumTraceReports.trr_PopMarkerSetNotification
                If o_Maps.HasValidMap Then
                    ' The starting values act as "not supplied" markers for the outputs of Pop: an
                    ' index of -1 and an empty GUID are left out of the report.
                    Dim e_Notification As clsMarkerSetChangeQueue.enumMarkerSetChanges = _
                        clsMarkerSetChangeQueue.enumMarkerSetChanges.msn_None
                    Dim o_MarkerGroup As clsMarkerGroup = Nothing
                    Dim m_MarkerGroup As MapMarkerGroup = Nothing
                    Dim o_Marker As clsMarker = Nothing
                    Dim m_Marker As MapMarker = Nothing
                    Dim s_MarkerGUID As String = ""
                    Dim i_InsertAt As Integer = -1
                    With o_Maps.ActiveMap.AllMarkersSet.NotificationQueue
                        Dim s_Text As String = "Pop marker set notification queue"
                        If .Pop(e_Notification, o_MarkerGroup, _
                                m_MarkerGroup, o_Marker, m_Marker, s_MarkerGUID, _
                                i_InsertAt) Then
                            s_Text &= f_Format("%n%e_Notification=%1%", e_Notification.ToString)
                            If Not o_MarkerGroup Is Nothing Then
                                s_Text &= f_Format(", o_MarkerGroup=%1%", o_MarkerGroup.Name)
                            End If
                            If Not m_MarkerGroup Is Nothing Then
                                s_Text &= f_Format(", m_MarkerGroup=%1%", _
                                    m_MarkerGroup.Name)
                            End If
                            If Not o_Marker Is Nothing Then
                                s_Text &= f_Format(", o_Marker=%1%", o_Marker.Name)
                            End If
                            If Not m_Marker Is Nothing Then
                                ' Only the presence of the host marker is reported, as True.
                                s_Text &= f_Format(", m_Marker=%1%", True.ToString)
                            End If
                            If s_MarkerGUID.Length > 0 Then
                                s_Text &= f_Format(", s_MarkerGUID=%1%", s_MarkerGUID)
                            End If
                            If i_InsertAt >= 0 Then
                                s_Text &= f_Format(", i_InsertAt=%1%", i_InsertAt.ToString)
                            End If
                        End If
                        ' The busy state is reported whether or not Pop returned an item.
                        s_Text &= f_Format("%n%Queue is busy = %1%", .IsBusy.ToString)
                        p_Trace(i_TraceLevel, s_Text)
                    End With
                    o_MarkerGroup = Nothing
                    m_MarkerGroup = Nothing
                    o_Marker = Nothing
                    m_Marker = Nothing
                End If
            Case enumTraceReports.trr_ReportCustomIcons
                If o_Maps.HasValidMap Then
                    p_Trace(i_TraceLevel, o_Maps.ActiveMap.CustomIcons.Dump("", True))
                End If
            Case enumTraceReports.trr_ReportHotList
                If o_Maps.HasValidMap Then
                    p_Trace(i_TraceLevel, o_Maps.ActiveMap.HotList.Dump("", True))
                End If
            Case enumTraceReports.trr_ReportTreeView
                If Not o_HotListPane Is Nothing Then
                    p_Trace(i_TraceLevel, o_HotListPane.Dump("", True))
                End If
            Case enumTraceReports.trr_ReportOptions
                If Not o_Options Is Nothing Then
                    p_Trace(i_TraceLevel, o_Options.Dump("Option settings", True))
                End If
            Case enumTraceReports.trr_ReportLicense
                If Not o_Options Is Nothing Then
                    p_Trace(i_TraceLevel, "IsLicensed = " & o_Options.IsLicensed.ToString)
                End If
            Case enumTraceReports.trr_ReportCalendar
                p_Trace(i_TraceLevel, f_GetCalendar(True).Dump("Current calendar"))
            ' Both codes share this loop over the selection, which is indexed from 1. Only the
            ' extended code passes True to Dump. Selected objects that are not topics are skipped,
            ' and unsigned topics get a note instead.
            Case enumTraceReports.trr_ReportSelectedTopics, enumTraceReports.trr_ReportSelectedTopicsExtended
                If f_IsDocumentActive() Then
                    For i As Integer = 1 To m_MindManager.ActiveDocument.Selection.Count
                        If m_MindManager.ActiveDocument.Selection(i).Type = _
                                MmDocumentObjectType.mmDocumentObjectTypeTopic Then
                            m_Topic = m_MindManager.ActiveDocument.Selection(i)
                            Dim o_TopicSigs As New clsSignatureList(m_Topic)
                            If o_TopicSigs.Count > 0 Then
                                p_Trace(i_TraceLevel, o_TopicSigs.Dump("", e_Report = enumTraceReports.trr_ReportSelectedTopicsExtended))
                            Else
                                p_Trace(i_TraceLevel, f_Format("Topic %1% is not signed", _
                                    f_Quote(f_CleanTopicText(m_Topic.Text))))
                            End If
                            o_TopicSigs = Nothing
                        End If
                    Next
                End If
            Case enumTraceReports.trr_ReportTopicWrapper
                If f_IsDocumentActive Then
                    With m_MindManager.ActiveDocument
                        If .Selection.Count > 0 AndAlso .Selection.PrimaryObject.Type = _
                                Elnerex.MindManager.Interop.MmDocumentObjectType.mmDocumentObjectTypeTopic Then
                            Dim o_TopicWrapper As New clsTopicWrapper(.Selection.PrimaryTopic, o_Maps.HideCompleted)
                            p_Trace(i_TraceLevel, o_TopicWrapper.Dump)
                            o_TopicWrapper = Nothing
                        End If
                    End With
                End If
        End Select
        'clean up
        m_Topic = Nothing
    End Sub
    Private Function f_ReportRegistry() As String
        Return "Registry keys report"

    End Function
    ''' <summary>
    ''' The report text begins with "Hive\Key, Value", with doubled backslashes collapsed for
    ''' display only; the key is still opened with the original string. Only three hives are
    ''' handled. A key that is missing also yields " Unable to read this root", because OpenSubKey
    ''' returns Nothing for it.
    ''' </summary>
    Private Function f_ReportRegistryKey(ByVal e_Hive As RegistryHive, ByVal s_Key As String, ByVal s_Value As String) As String
        Dim o_Key As Microsoft.Win32.RegistryKey
        Dim s_Value2 As String
        Dim s_Report As String = ""

        s_Value2 = ""
        s_Report = e_Hive.ToString & "\" & s_Key.Replace("\\", "\") & ", " & s_Value
        Select Case e_Hive
            Case Microsoft.Win32.RegistryHive.ClassesRoot
                o_Key = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(s_Key, False)
            Case Microsoft.Win32.RegistryHive.CurrentUser
                o_Key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(s_Key, False)
            Case Microsoft.Win32.RegistryHive.LocalMachine
                o_Key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(s_Key, False)
            Case Else
                o_Key = Nothing
        End Select
        If Not o_Key Is Nothing Then
            ' Because the default is an empty string, a missing value and a value that is empty
            ' both end up reported as "Not found".
            s_Value2 = o_Key.GetValue(s_Value, "").ToString
            o_Key.Close()
            o_Key = Nothing
            If s_Value2.Length > 0 Then
                s_Report = s_Report & " = " & s_Value2
            Else
                s_Report = s_Report & " Not found"
            End If
        Else
            s_Report = s_Report & " Unable to read this root"
        End If
        Return s_Report

    End Function

    ''' <summary>
    ''' Deactivating must come first, because it logs through f_AddLine, which uses sb__TraceText,
    ''' before the builder is released. The form is disposed last, after the pane that hosts it is
    ''' gone.
    ''' </summary>
    Friend Sub Destroy()
        Me.Activated = False
        sb__TraceText = Nothing
        p_ClearWatchFlags()
        p_DestroyTraceForm()
    End Sub
End Class
