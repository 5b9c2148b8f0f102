#Region " Imports "

Imports System.Drawing
Imports System.Windows.Forms
Imports Elnerex.MindManager.Interop

#End Region

''' <summary>
''' One instance wraps one MindManager document and owns its TreeView, progress bar, change and
''' parent pools, filtered-topic cache and hot list. Destroy must be called to release them, and the
''' document reference goes with them.
''' </summary>
Friend Class clsMap

#Region " Declarations "

    'Constants
    '----------
    '
    Private Const T_ImageNone As String = "none_16"                     'Key for the common Image List
    Private Const T_ImageTopic As String = "topic_16"
    Private Const T_ImageMissing As String = "missing_16"
    '
    'Constants for TreeView nodes
    Private Const T_GroupNodeTag As String = "G"
    ''' <summary>
    ''' Every node gets one of these Tag values before p_SetNodeToolTip runs on it, because that
    ''' method calls Tag.ToString and would throw on a node without a Tag.
    ''' </summary>
    Private Const T_MarkerNodeTag As String = "M"
    Private Const T_TopicNodeTag As String = "T"
    '
    'Constants for translating BaselineFormat/Date attribute values
    Private Const T_AttrBaselineDate As String = "Baseline.Date"                '"YYYYMMDD"
    Private Const T_AttrBaselineFormat As String = "Baseline.Format"            '.NET Date/Time format string
    Private Const T_AttrBaselinePrompt As String = "Baseline.Prompt"            'Delta prompt string
    '
    'Minimum progress bar size to update the status strip
    Private Const K_ProgressThreshold As Integer = 20
    '
    'Variables
    '----------
    '
    'The wrapped MindManager map is not itself needed often 
    Private m__Document As Document
    '
    'Define a word for an "invalid" map to make the code clearer
    Private b__IsValidMap As Boolean = False
    '
    'The session marker set - the result of reconciling the map's current marker set 
    'and the grouping configuration according to the current session options
    Private o__SessionMarkerSet As clsMapMarkerSet = Nothing
    '
    'A stepper for incrementally rendering updates to the session marker set
    Private o__Stepper As clsStepper = Nothing
    '
    'The last-loaded marker set provides access to every marker property on the map 
    'without dealing with group ordering or configuration settings.
    Private o__AllMarkersSet As clsMapMarkerSet = Nothing
    '
    'The current pace is an internal variable and AssertIndexingStatus() validates it when 
    'something big changes such as changing the automatic refresh user preference
    Private e__IndexingStatus As enumIndexingStatus = enumIndexingStatus.ixs_Idle
    '
    'These keep track of the current "persistent" mode 
    Private b__ActiveMode As Boolean = False        'Whether to index markers
    ''' <summary>
    ''' Only p_IndexingStatus writes this field, and it sets it True only together with
    ''' b__ActiveMode, so AutoMode True always implies ActiveMode True.
    ''' </summary>
    Private b__AutoMode As Boolean = False          'Whether to track markers dynamically
    '
    'The handler remembers whether it already discovered that it is necessary 
    'to reconcile the map, thus avoiding repeated checks.
    Private b__ContainsDirtyTopic As Boolean = False
    ''' <summary>
    ''' Setting this through ConfigIsStale drops indexing to Idle on a False-to-True change.
    ''' ReloadMarkers clears the field directly so that clearing never triggers a state change.
    ''' </summary>
    Private b__ConfigIsStale As Boolean = False
    '
    'A high-frequency check is made whether to respond when the 
    'selected tab or active layer changes. This flag allows that check to be suppressed 
    'when in the midst of updating because of a change in the selected map.
    Private b__UpdateInProgress As Boolean = False
    '
    'The currently visible central topic is tracked to avoid processing 
    'separate topics on a map that might otherwise be impacted 
    '    by changes on other (non-visible or non-activated) tabs
    '    by changes on hidden layers
    Private m__VisibleCentralTopic As Topic = Nothing
    '
    'The "Change Pool" records topics that have been impacted by user actions
    'and are dirty (not yet up to date). 
    Private o__ChangePool As clsTopicPool = Nothing
    '
    'The "Parent Pool" records relationship between topics and their parents:
    'callout and links to the central topic are parents of the subsidiary
    'topic.
    Private o__ParentPool As clsTopicPool = Nothing
    '
    'Custom icons must be reloaded after Ad-Hoc activities (opening a map 
    'anew, turning idle detect off, restarting MindManager, etc.)
    Private o__CustomIcons As clsCustomIcons = Nothing
    '
    'Filtered topics are not purged from the TreeView. They are recorded here.
    Private o__FilteredCache As clsTopicPile = Nothing
    '
    'The "Hot List" is a representation of the Map's markers and topics in a form that 
    'is organized to group like markers together for easy access.
    Private o__HotList As clsHotList = Nothing
    '
    'Each map has a TreeView it uses to render its Hot List. Only one 
    'TreeView is visible at a time
    Private WithEvents o__TreeView As TreeView = Nothing
    ''' <summary>
    ''' Nothing in this class advances the state past tvs_Empty. Only the TreeViewState property and
    ''' ClearTreeView write it.
    ''' </summary>
    Private e__TreeViewState As enumTreeViewState = enumTreeViewState.tvs_Empty
    '
    'Maps share a progress bar in a similar way
    Private WithEvents o__ProgressBar As ProgressBar = Nothing
    '
    'Each map tracks its own user preferences
    Private b__SetFromIndex As Boolean = False              'Whether to operate directly on the Hot List
    ''' <summary>
    ''' Every clsTopicWrapper this class creates receives this value, so changing it affects
    ''' wrappers built afterwards only.
    ''' </summary>
    Private b__HideCompleted As Boolean = False             'Whether to ignore Completed tasks
    '
    'A TreeView context menu is activated by right-clicking a group node.
    Private o__ContextNode As TreeNode = Nothing        'The node that was right-clicked
    ''' <summary>
    ''' Set together with o__ContextNode on a right-click of a group node. Both keep their values
    ''' until the next such click.
    ''' </summary>
    Private i__ContextIndex As Integer                  'The group node index for it 
    ''' <summary>
    ''' Non-empty only after SetProgressBar was given a maximum of at least K_ProgressThreshold, or
    ''' after StatusText was assigned. BumpProgressBar does nothing while it is empty.
    ''' </summary>
    Private s__ProgressStatus As String = ""            'Text to display in the status strip
    '
    'Remember whether the marker set has changed and the user should be warned when closing
    Private b__MarkerSetChanged As Boolean = False


#End Region

#Region " Constructor/destructor "

    ''' <summary>
    ''' The order matters: baseline dates are converted before any document setting is read, then
    ''' the saved modes pick the starting pace. Maps that are neither standard nor template get all
    ''' helper objects but stay Idle and read no settings.
    ''' </summary>
    Friend Sub New(ByVal m_Document As Document, ByVal i_Index As Integer)

        'Set initial variables
        m__Document = m_Document
        '
        'Define a word for an "invalid" map to make the code clearer
        b__IsValidMap = _
            m__Document.Type = MmDocumentType.mmDocTypeStandard Or _
            m__Document.Type = MmDocumentType.mmDocTypeTemplate
        '
        'The session marker set
        o__SessionMarkerSet = New clsMapMarkerSet(Me, False)
        '
        'The "Parent Pool" records relationship between topics and their parents
        o__ParentPool = New clsTopicPool(100)
        '
        'The "Change Pool" records topics that are dirty (not yet up to date). 
        o__ChangePool = New clsTopicPool(0)
        '
        'Custom icons
        o__CustomIcons = New clsCustomIcons()
        '
        'Filtered topics
        o__FilteredCache = New clsTopicPile()
        '
        'The "Hot List"
        o__HotList = New clsHotList(Me)
        '
        'Each map has a TreeView it uses to render its Hot List. Only one 
        'TreeView is visible at a time.
        o__TreeView = New TreeView
        With o__TreeView
            .Visible = False
            .BorderStyle = BorderStyle.FixedSingle
            .BackColor = Drawing.Color.White
            .Margin = New Padding(3)
            .ItemHeight = 19
            .ShowLines = True
            .HotTracking = True
            .Scrollable = True
            .Nodes.Clear()
            .ImageList = New ImageList()
            .ImageList.Images.Add(T_ImageNone, _
                CType(My.Resources.MmPowerMarkersAddin.ResourceManager.GetObject(T_ImageNone), Bitmap))
            ' Nodes that never receive their own ImageKey show this blank entry, for example a
            ' marker node whose modified bitmap was not produced.
            .ImageKey = T_ImageNone
            .SelectedImageKey = T_ImageNone
            .ShowNodeToolTips = True
            .Nodes.Clear()
        End With
        '
        o__ProgressBar = New ProgressBar()
        With o__ProgressBar
            .Style = ProgressBarStyle.Blocks
        End With
        '
        'Ensure the map is valid
        If b__IsValidMap Then
            '
            'Convert any older map baseline date format to MM20 conventions
            With m_Document
                ' Templates are valid maps but keep their baseline attributes unconverted. Only
                ' standard documents run the migration.
                If .Type = MmDocumentType.mmDocTypeStandard Then
                    ' The conversion runs before HideCompleted is read below, so its topic
                    ' wrappers see the field's initial False.
                    With New clsTransactionWrapper("Baseline date conversion")
                        .Execute(m_Document, AddressOf p_ConvertBaselineDates, False, "")
                        .Destroy()
                    End With
                End If
            End With
            '
            SetFromIndex = f_ReadDocSetting( _
                                m_Document, _
                                "EditFromTreeview", _
                                B_DefSetFromIndex)
            '
            HideCompleted = f_ReadDocSetting( _
                                m_Document, _
                                "HideCompleted", _
                                B_DefHideCompleted)
            '
            'Initialize the current central topic
            m__VisibleCentralTopic = Nothing
            '
            'Initialize the current pace
            Dim e_InitialPace As enumIndexingStatus = enumIndexingStatus.ixs_Idle
            '
            Dim b_IsNewTab As Boolean = False
            '
            If True Or _
                (b_IsNewTab And f_IsVisibleDocument(m__Document)) Then
                '
                Dim b_ActiveMode As Boolean = _
                    f_ReadDocSetting( _
                        m_Document, _
                        "ActiveMode", _
                        B_DefActiveMode)
                '
                Dim b_AutoMode As Boolean = _
                    f_ReadDocSetting( _
                        m_Document, _
                        "AutoMode", _
                        B_DefAutoMode)
                '
                If o_Options.AutomaticRefresh And _
                    (b_ActiveMode Or b_AutoMode) Then
                    '
                    'Running in AUTOMODE
                    e_InitialPace = enumIndexingStatus.ixs_Auto
                    '
                ElseIf Not o_Options.AutomaticRefresh And _
                        (b_ActiveMode Or b_AutoMode) Then
                    '
                    'Running in PERSISTENT (not auto) mode:
                    '   Execute ACTIVE mode when EITHER option is set
                    e_InitialPace = enumIndexingStatus.ixs_Active
                    '
                End If
            End If
            '
            IndexingStatus = e_InitialPace
        End If
        '
    End Sub

    ''' <summary>
    ''' Compares by reference against the application's visible documents, so a different wrapper
    ''' for the same document would not match.
    ''' </summary>
    Private Function f_IsVisibleDocument( _
                        ByVal m_Document As Document) As Boolean
        '
        Dim o_Document As Document = Nothing
        Dim b_IsVisible As Boolean = False
        '
        For Each o_Document In m_MindManager.VisibleDocuments
            '
            If o_Document Is m_Document Then
                '
                b_IsVisible = True
                '
                Exit For
                '
            End If
            '
        Next
        '
        o_Document = Nothing
        '
        Return b_IsVisible
        '
    End Function

    ''' <summary>
    ''' Each control removal sits in its own Try so that a failure, for example a control that has
    ''' no Parent, does not stop the remaining fields from being cleared.
    ''' </summary>
    Friend Sub Destroy()
        '
        'Release the dependent classes first so they cannot disrupt the termination.
        '
        'Reset dependent classes
        If Not o__SessionMarkerSet Is Nothing Then
            o__SessionMarkerSet.Destroy()
            o__SessionMarkerSet = Nothing
        End If
        '
        If Not o__AllMarkersSet Is Nothing Then
            o__AllMarkersSet.Destroy()
            o__AllMarkersSet = Nothing
        End If
        '
        If Not o__Stepper Is Nothing Then
            o__Stepper.Destroy()
            o__Stepper = Nothing
        End If
        '
        If Not o__FilteredCache Is Nothing Then
            o__FilteredCache.Destroy()
            o__FilteredCache = Nothing
        End If
        '
        m__VisibleCentralTopic = Nothing
        '
        'Tell MindManager to release the document
        m__Document = Nothing
        '
        If Not o__ChangePool Is Nothing Then
            o__ChangePool.Destroy()
            o__ChangePool = Nothing
        End If
        '
        If Not o__ParentPool Is Nothing Then
            o__ParentPool.Destroy()
            o__ParentPool = Nothing
        End If
        '
        If Not o__CustomIcons Is Nothing Then
            o__CustomIcons.Destroy()
            o__CustomIcons = Nothing
        End If
        '
        If Not o__HotList Is Nothing Then
            o__HotList.Destroy()
            o__HotList = Nothing
        End If
        '
        If Not o__TreeView Is Nothing Then
            '
            o__ContextNode = Nothing
            '
            Try
                ' The control is taken off its parent form, if it has one, before being disposed.
                If Not o__TreeView.Parent Is Nothing Then o__TreeView.Parent.Controls.Remove(o__TreeView)
                'Out with the old
                o__TreeView.ImageList.Dispose()
                o__TreeView.Dispose()
            Catch ex As Exception
            End Try
            '
            o__TreeView.ImageList = Nothing
            o__TreeView = Nothing
        End If
        '
        If Not o__ProgressBar Is Nothing Then
            '
            Try
                '
                If Not o__ProgressBar.Parent Is Nothing Then o__ProgressBar.Parent.Controls.Remove(o__ProgressBar)
                o__ProgressBar.Dispose()
                '
            Catch ex As Exception
            End Try
            '
            o__ProgressBar = Nothing
            '
        End If
        '
    End Sub

    ''' <summary>
    ''' Shifts every dated task so it keeps its distance from the stored baseline date, re-anchored
    ''' on a target date. The target defaults to the calendar's today and can be replaced through
    ''' the date picker. For example, with baseline B, a start of B+3 and a due of B+10 become T+3
    ''' and T+10 for target T. Nothing happens unless the PowerMarkers namespace holds both
    ''' Baseline.Format and Baseline.Date. The date is parsed with ParseExact using the stored
    ''' format and its time part is dropped. Any exception outside the per-topic Try abandons the
    ''' migration silently and leaves the attributes in place.
    ''' </summary>
    Private Sub p_ConvertBaselineDates(ByVal m_Document As Document)
        '
        Try
            'Migrate baseline date and format to MM20 attributes
            If m_Document.CentralTopic.HasAttributesNamespace("PowerMarkers") AndAlso _
                m_Document.CentralTopic.Attributes("PowerMarkers").HasAttribute(T_AttrBaselineFormat) AndAlso _
                m_Document.CentralTopic.Attributes("PowerMarkers").HasAttribute(T_AttrBaselineDate) Then
                '
                Dim o_Topic As Topic = Nothing
                Dim o_TopicWrapper As clsTopicWrapper = Nothing
                '
                Dim s_BaselineFormatAttr As String = _
                    m_Document.CentralTopic.Attributes("PowerMarkers") _
                        .GetAttributeValue(T_AttrBaselineFormat).Trim()
                '
                Dim s_Date As String = _
                    m_Document.CentralTopic.Attributes("PowerMarkers") _
                        .GetAttributeValue(T_AttrBaselineDate).Trim()
                '
                Dim d_BaselineDate As DateTime = _
                        DateTime.ParseExact(s_Date, s_BaselineFormatAttr, Nothing)
                '
                d_BaselineDate = d_BaselineDate.Date()
                '
                'Get this once for efficiency
                Dim d_TargetDate As Date = _
                        AutoMarkers.f_GetCalendar(False).Today()
                '
                'Request user input, if requested, now that it can be done intelligently
                If m_Document.CentralTopic.Attributes("PowerMarkers"). _
                    HasAttribute(T_AttrBaselinePrompt) Then
                    '
                    'Request the user input a date, described by a prompt string
                    Dim s_Prompt As String = _
                        m_Document.CentralTopic.Attributes("PowerMarkers").GetAttributeValue(T_AttrBaselinePrompt).Trim()
                    '
                    If s_Prompt.Length > 0 Then
                        '
                        o_clsDatePicker.Form.Prompt = s_Prompt
                        ' The picker opens on today. Cancelling keeps today as the target, and the
                        ' prompt attribute is deleted either way, including when the prompt is
                        ' empty.
                        o_clsDatePicker.Form.TargetDate = d_TargetDate
                        '
                        If o_clsDatePicker.Form.ShowDialog() = DialogResult.OK Then
                            '
                            'Request date
                            d_TargetDate = o_clsDatePicker.Form.TargetDate
                            '
                        End If
                        '
                    End If
                    '
                    'Delete this attribute - migration is complete.
                    m_Document.CentralTopic.Attributes("PowerMarkers").DeleteAttribute(T_AttrBaselinePrompt)
                    '
                End If
                '
                AutoMarkers.f_GetCalendar(True)
                '
                Dim b_TopicEventState As Boolean
                ' Topic events are suspended for the rewrite and the saved state is restored after
                ' the loop, also when an exception escapes the per-topic Try.
                Events.p_SuspendTopicEvents(b_TopicEventState)
                '
                Try
                    For Each o_Topic In m_Document.Range(MmRange.mmRangeAllTopics, True)
                        ' Offsets use whole days: StartDate minus baseline is a TimeSpan whose Days
                        ' part truncates, so 2.5 days becomes 2. A topic with only a start or only a
                        ' due date gets only that date rewritten.
                        o_TopicWrapper = New clsTopicWrapper(o_Topic, b__HideCompleted)
                        '
                        ' Both dates are read (Or, not OrElse) before they are cleared below.
                        If o_TopicWrapper.HasStartDate Or o_TopicWrapper.HasDueDate Then
                            '
                            Try
                                ' Duration and both dates are cleared first. The shifted dates are
                                ' written after this block, even if clearing failed and was reported.
                                With o_Topic
                                    '
                                    If .Task.DurationInHours > 0 Then f_WriteTaskDurationInHours(.Task, 0)
                                    '
                                    'Clear any date
                                    f_WriteTaskDueDate(.Task, AutoMarkers.f_GetCalendar(False).NullDate)
                                    f_WriteTaskStartDate(.Task, AutoMarkers.f_GetCalendar(False).NullDate)
                                    '
                                    f_WriteTaskDueDate(.Task, AutoMarkers.f_GetCalendar(False).NullDate)
                                    '
                                End With
                            Catch ex As Exception
                                ' A failure on one topic is reported and the loop continues with the
                                ' next topic.
                                p_HandleError("While setting topic date to " & _
                                  AutoMarkers.f_GetCalendar(False).NullDate.ToString & " during template map load", _
                                  ex.Message, ex)
                            End Try
                            '
                            If o_TopicWrapper.HasStartDate Then _
                                f_WriteTaskStartDate( _
                                    o_Topic.Task, _
                                    d_TargetDate.AddDays( _
                                        o_TopicWrapper.StartDate.Subtract(d_BaselineDate).Days))
                            '
                            If o_TopicWrapper.HasDueDate Then _
                                f_WriteTaskDueDate( _
                                    o_Topic.Task, _
                                    d_TargetDate.AddDays( _
                                        o_TopicWrapper.DueDate.Subtract(d_BaselineDate).Days))
                            '
                        End If
                        '
                    Next
                    '
                    m_Document.CentralTopic.Attributes("PowerMarkers").DeleteAttribute(T_AttrBaselineDate)
                    ' The attributes are removed only after every topic has been processed, which
                    ' makes the migration run once per map.
                    m_Document.CentralTopic.Attributes("PowerMarkers").DeleteAttribute(T_AttrBaselineFormat)
                    '
                Finally
                    Events.p_RestoreTopicEvents(b_TopicEventState)
                End Try
                '
                If Not o_TopicWrapper Is Nothing Then _
                    o_TopicWrapper.Destroy()
                o_TopicWrapper = Nothing
                o_Topic = Nothing
                '
            End If
        Catch ex As Exception
        End Try
        '
    End Sub

#End Region

#Region " Document property "

    Friend ReadOnly Property Document() As Document
        Get
            Document = m__Document
        End Get
    End Property

#End Region

#Region " Active mode and auto mode and Idle handling "

    ''' <summary>
    ''' Filled lazily from the document on first read. Assigning Nothing forces the next read to
    ''' fetch it again.
    ''' </summary>
    Friend Property VisibleCentralTopic() As Topic
        Get
            If m__VisibleCentralTopic Is Nothing Then
                '
                'Set the visible central topic on first use
                m__VisibleCentralTopic = m__Document.VisibleCentralTopic
                '
            End If
            VisibleCentralTopic = m__VisibleCentralTopic
        End Get
        '
        Set(ByVal m_Topic As Topic)
            '
            'Set the current visible central topic to a particular value.
            m__VisibleCentralTopic = m_Topic
            '
        End Set
    End Property

    ''' <summary>
    ''' Reading this has a side effect: it stores the current visible central topic, so a second
    ''' read right after a change returns False. The first read after initialization also returns
    ''' False. The comparison uses object identity.
    ''' </summary>
    Friend ReadOnly Property VisibleCentralTopicChanged() As Boolean
        Get
            Dim b_Changed As Boolean = False
            '
            Dim o_Topic As Topic = m__Document.VisibleCentralTopic
            '
            If m__VisibleCentralTopic Is Nothing Then
                '
                'The VisibleCentralTopic may not have been initialized yet
                VisibleCentralTopic = o_Topic
                '
            ElseIf Not m__VisibleCentralTopic Is o_Topic Then
                '
                'Otherwise, only return True if the topic is different than the 
                'one remembered.
                VisibleCentralTopic = o_Topic
                b_Changed = True
                '
            End If
            '
            o_Topic = Nothing
            '
            VisibleCentralTopicChanged = b_Changed
            '
        End Get
    End Property

    Friend ReadOnly Property IsValidMap() As Boolean
        Get
            IsValidMap = b__IsValidMap
        End Get
    End Property

    Friend ReadOnly Property AllMarkersSet() As clsMapMarkerSet
        Get
            AllMarkersSet = o__SessionMarkerSet
        End Get
    End Property

    Friend ReadOnly Property SessionMarkerSet() As clsMapMarkerSet
        Get
            SessionMarkerSet = o__SessionMarkerSet
        End Get
    End Property

    ''' <summary>
    ''' Created on first use and bound to the session marker set that exists at that moment.
    ''' </summary>
    Friend ReadOnly Property Stepper() As clsStepper
        Get
            '
            If o__Stepper Is Nothing Then _
                o__Stepper = New clsStepper(Me, o__SessionMarkerSet)
            '
            Stepper = o__Stepper
            '
        End Get
    End Property

    Friend ReadOnly Property CustomIcons() As clsCustomIcons
        Get
            CustomIcons = o__CustomIcons
        End Get
    End Property

    Friend ReadOnly Property HotList() As clsHotList
        Get
            HotList = o__HotList
        End Get
    End Property

    Friend Property SetFromIndex() As Boolean
        Get
            SetFromIndex = b__SetFromIndex
        End Get
        Set(ByVal b_Value As Boolean)
            '
            If b_Value <> b__SetFromIndex Then
                '
                b__SetFromIndex = b_Value
                '
                p_WriteDocSetting( _
                    m__Document, _
                    "EditFromTreeview", _
                    b__SetFromIndex, _
                    B_DefSetFromIndex, _
                    True)
                '
            End If
        End Set
    End Property

    Friend Property HideCompleted() As Boolean
        Get
            HideCompleted = b__HideCompleted
        End Get
        Set(ByVal b_Value As Boolean)
            '
            If b_Value <> b__HideCompleted Then
                '
                b__HideCompleted = b_Value
                '
                p_WriteDocSetting( _
                    m__Document, _
                    "HideCompleted", _
                    b__HideCompleted, _
                    B_DefHideCompleted, _
                    True)
                '
            End If
        End Set
    End Property

    Friend ReadOnly Property TreeView() As System.Windows.Forms.TreeView
        Get
            TreeView = o__TreeView
        End Get
    End Property

    Friend ReadOnly Property ProgressBar() As System.Windows.Forms.ProgressBar
        Get
            ProgressBar = o__ProgressBar
        End Get
    End Property

    ''' <summary>
    ''' Example: ("Indexing", 50) sets range 1 to 50 at value 1 and enables status text.
    ''' ("Indexing", 12) sets the same kind of range but leaves the status empty, so BumpProgressBar
    ''' does nothing. An empty status string clears the status and leaves the bar untouched.
    ''' </summary>
    Friend Sub SetProgressBar( _
                    ByVal s_ProgressStatus As String, _
                    ByVal i_ProgressMaximum As Integer)

        s__ProgressStatus = ""
        '
        If s_ProgressStatus.Length > 0 Then
            '
            o__ProgressBar.Minimum = 1
            o__ProgressBar.Maximum = i_ProgressMaximum
            o__ProgressBar.Value = 1
            o__ProgressBar.Step = 1
            '
            If i_ProgressMaximum >= K_ProgressThreshold Then
                '
                'This unlocks the status strip for updating
                s__ProgressStatus = s_ProgressStatus
                '
            End If
            '
        End If
        '
    End Sub

    ''' <summary>
    ''' Gated both on a non-empty status and on the maximum, so assigning StatusText alone does not
    ''' make a short bar step.
    ''' </summary>
    Friend Sub BumpProgressBar()
        '
        'Call PerformStep() to include a reset if Value exceeds Maximum
        If s__ProgressStatus.Length > 0 AndAlso _
            o__ProgressBar.Maximum >= K_ProgressThreshold Then _
            o__ProgressBar.PerformStep()
        '
    End Sub

    ''' <summary>
    ''' Assigning a non-empty value here lets BumpProgressBar step only if the bar's maximum already
    ''' reaches K_ProgressThreshold.
    ''' </summary>
    Friend Property StatusText() As String
        Get
            StatusText = s__ProgressStatus
            '
        End Get
        Set(ByVal value As String)
            s__ProgressStatus = value
        End Set
    End Property

    Friend ReadOnly Property ContextNode() As TreeNode
        Get
            ContextNode = o__ContextNode
        End Get
    End Property

    Friend ReadOnly Property ContextIndex() As Integer
        Get
            ContextIndex = i__ContextIndex
        End Get
    End Property

    ''' <summary>
    ''' Idle events are off while a dialog or legend export runs and go back to their prior state
    ''' afterwards. When the chosen action reports a change, the state is set to ixs_Cycle, which
    ''' restarts the Stepper only if the map is Active or Auto.
    ''' </summary>
    Friend Sub Configure( _
                    ByVal e_ConfigMethod As enumMapConfigurationMethod, _
                    Optional ByVal m_Topic As Topic = Nothing, _
                    Optional ByVal i_Index As Integer = -1)
        '
        Dim b_ConfigChanged As Boolean
        Dim b_EnableIdle As Boolean = Events.f_EnableIdleEvents(False)
        '
        Select Case e_ConfigMethod
            '
            Case enumMapConfigurationMethod.mcm_ActiveLegends
                '
                If Not o_ActiveLegends Is Nothing Then
                    ' Without an Active Legends object this path counts as a change and always
                    ' restarts indexing.
                    b_ConfigChanged = o_ActiveLegends.ExportActiveLegends(m_Topic)
                Else
                    b_ConfigChanged = True
                End If
                '
            Case enumMapConfigurationMethod.mcm_ConfigurationDialogue
                '
                Dim o_Form As frmConfig = Nothing
                '
                o_Form = New frmConfig(Me)
                '
                'frmConfig modifies the SessionMarkerSet 
                b_ConfigChanged = _
                    o_Form.ShowDialog() = DialogResult.OK
                '
                o_Form.Dispose()
                o_Form = Nothing
                '
                If b_ConfigChanged Then
                    '
                    'Refresh group legends
                    UpdateGroupLegends()
                    '
                End If
                '
            Case enumMapConfigurationMethod.mcm_RemoveGroup
                '
                If i_Index >= 0 And i_Index <= o__SessionMarkerSet.Count - 1 Then
                    '
                    o__SessionMarkerSet.AssertBehaviours()
                    'Delete the grouping by setting its behaviour to Unmanaged
                    o__SessionMarkerSet(i_Index).Behaviour = enumManagedBehaviour.mgb_Unmanaged
                    ' Marks the set as carrying a custom configuration that is no longer the
                    ' stored one. An index outside 0 to Count-1 changes nothing and causes no
                    ' restart.
                    o__SessionMarkerSet.HasCustomConfig = True
                    o__SessionMarkerSet.HasConfiguration = False
                    'Configuration changes are not written to the map here -
                    '    this is up to the caller
                    b_ConfigChanged = True
                    'Refresh group legends
                    UpdateGroupLegends()
                    '
                End If
                '
        End Select
        '
        Events.f_EnableIdleEvents(b_EnableIdle)
        '
        If b_ConfigChanged Then
            '
            'Restart the Stepper to incorporate changes
            IndexingStatus = enumIndexingStatus.ixs_Cycle
            '
        End If
        '
    End Sub

    Friend Sub UpdateGroupLegends()

        'Use the Active Legends class to update the Active Legend information
        '
        If Not o_ActiveLegends Is Nothing Then
            o_ActiveLegends.UpdateGroupLegends( _
                m__Document, _
                True)
        End If
        '
    End Sub

    Friend Property HasConfiguration() As Boolean
        Get
            HasConfiguration = o__SessionMarkerSet.HasConfiguration
        End Get
        Set(ByVal value As Boolean)
            '
            'Update the Session marker set
            o__SessionMarkerSet.HasConfiguration = value
            '
        End Set
    End Property

    ''' <summary>
    ''' True when the set has extended settings or when its RollupCT value differs from
    ''' B_DefRollupCT. False when there is no session marker set.
    ''' </summary>
    Friend ReadOnly Property HasExtendedConfig() As Boolean
        Get
            '
            HasExtendedConfig = False
            '
            If Not o__SessionMarkerSet Is Nothing Then _
                HasExtendedConfig = _
                    o__SessionMarkerSet.HasExtendedConfig Or _
                    Not o__SessionMarkerSet.RollupCT(False) = B_DefRollupCT
            '
        End Get
    End Property

#End Region

#Region " Indexing status and mode state machine "

    '.IndexingStatus and .NotifyObjectChange() are the class's interface to the add-in 
    'for state transitions.

    Friend Enum enumIndexingStatus As Integer
        '
        'Initial state:
        '   ixs_Idle                            Stopped
        '
        'Nominal persistent states:
        '   ixs_Active                          Running while the topic of interest is visible
        '   ixs_Auto                            Running whether or not the topic is visible
        '
        'Transitional and interim states: each changes state when complete
        '
        'Pseudo-code state:
        '   ixs_Cycle                           Restart the current mode
        '
        ixs_ActiveToIdle = 0
        ixs_AutoToIdle = 1
        ixs_Idle = 2
        ixs_IdleToActive = 3
        ixs_ActiveToActive = 4
        ixs_AutoToActive = 5
        ixs_CycleToActive = 6
        ixs_Active = 7
        ixs_IdleToAuto = 8
        ixs_ActiveToAuto = 9
        ixs_AutoToAuto = 10
        ixs_CycleToAuto = 11
        ixs_Auto = 12
        ''' <summary>
        ''' ixs_Cycle is only ever requested. The setter turns it into ixs_CycleToActive or
        ''' ixs_CycleToAuto and never stores it. Only Idle, Active and Auto count as complete in
        ''' TransitionComplete.
        ''' </summary>
        ixs_Cycle = 13
        '
    End Enum

    Friend Enum enumTreeViewState As Integer
        tvs_Empty = 0                   'The TreeView hasn't been loaded
        tvs_Loaded = 1                  'Nodes have been added but not yet placed on the TreeView
        tvs_Rendered = 2                'The TreeView has been populated with nodes
    End Enum

    ''' <summary>
    ''' Switches Active to Auto, or Auto to Active, when the automatic refresh preference has
    ''' changed since the last call on this instance. A VB Static local in an instance method is
    ''' kept per instance. Maps that are Idle or mid-transition when the change is noticed are not
    ''' switched, and the new preference is recorded anyway, so later calls will not switch them
    ''' either.
    ''' </summary>
    Friend Function AssertIndexingStatus() As Boolean
        '
        'Remember the automatic refresh preference between calls
        Static t_LastAutoRefresh As TriState = TriState.UseDefault
        '
        Dim t_AutoRefresh As TriState = f_BoolToTristate(o_Options.AutomaticRefresh)
        Dim b_Changed As Boolean
        '
        b_Changed = False
        '
        If t_LastAutoRefresh = TriState.UseDefault Then
            ' The first call only records the preference, so it never reports a change.
            t_LastAutoRefresh = f_BoolToTristate(o_Options.AutomaticRefresh)
        End If
        '
        'Switch between Active and Auto when the preference has changed
        If f_TriStateToBool(t_LastAutoRefresh) <> o_Options.AutomaticRefresh Then
            Select Case e__IndexingStatus
                Case enumIndexingStatus.ixs_Active
                    If o_Options.AutomaticRefresh Then
                        IndexingStatus = enumIndexingStatus.ixs_Auto
                        b_Changed = True
                    End If
                Case enumIndexingStatus.ixs_Auto
                    If Not o_Options.AutomaticRefresh Then
                        IndexingStatus = enumIndexingStatus.ixs_Active
                        b_Changed = True
                    End If
            End Select
        End If
        '
        t_LastAutoRefresh = t_AutoRefresh
        '
        Return b_Changed
        '
    End Function

    ''' <summary>
    ''' Assigning the current value does nothing. Persistent targets first move through a
    ''' transitional state, and the Stepper is launched with that state. Assigning the persistent
    ''' target again completes the transition, for example ActiveToIdle goes to Idle and IdleToAuto
    ''' goes to Auto. Starting or cycling indexing requires o_Options.IsLicensed.
    ''' </summary>
    Friend Property IndexingStatus() As enumIndexingStatus
        Get
            IndexingStatus = e__IndexingStatus
        End Get
        Set(ByVal e_Value As enumIndexingStatus)
            '
            If e_Value <> e__IndexingStatus Then
                '
                Try
                    Select Case e_Value
                        '
                        Case enumIndexingStatus.ixs_Idle
                            '
                            Select Case e__IndexingStatus
                                ' Active to Idle empties the change pool before recording the
                                ' transition.
                                Case enumIndexingStatus.ixs_Active
                                    o__ChangePool.RemoveAll()
                                    p_IndexingStatus(enumIndexingStatus.ixs_ActiveToIdle)
                                    Stepper.Launch( _
                                        clsStepper.enumStepperCommandCodes.scc_StartoverToFinish, _
                                        e__IndexingStatus, _
                                        False, _
                                        True, _
                                        VisibleCentralTopic)
                                Case enumIndexingStatus.ixs_Auto
                                    p_IndexingStatus(enumIndexingStatus.ixs_AutoToIdle)
                                    o__ChangePool.RemoveAll()
                                    ' Leaving Auto also empties the filtered-topic cache, because
                                    ' in Auto that cache is kept current on every topic change.
                                    ResetCaches()
                                    Stepper.Launch( _
                                        clsStepper.enumStepperCommandCodes.scc_StartoverToFinish, _
                                        e__IndexingStatus, _
                                        False, _
                                        True, _
                                        VisibleCentralTopic)
                                ' Completes a drop to Idle started above.
                                Case enumIndexingStatus.ixs_ActiveToIdle, _
                                        enumIndexingStatus.ixs_AutoToIdle
                                    p_IndexingStatus(enumIndexingStatus.ixs_Idle)
                                Case enumIndexingStatus.ixs_Idle, _
                                        enumIndexingStatus.ixs_IdleToActive, _
                                        enumIndexingStatus.ixs_ActiveToActive, _
                                        enumIndexingStatus.ixs_AutoToActive, _
                                        enumIndexingStatus.ixs_CycleToActive, _
                                        enumIndexingStatus.ixs_IdleToAuto, _
                                        enumIndexingStatus.ixs_ActiveToAuto, _
                                        enumIndexingStatus.ixs_AutoToAuto, _
                                        enumIndexingStatus.ixs_CycleToAuto
                                    'No change
                            End Select
                            '
                        Case enumIndexingStatus.ixs_Active
                            '
                            Select Case e__IndexingStatus
                                Case enumIndexingStatus.ixs_Idle
                                    ' Unlicensed, an Idle map stays Idle without any message.
                                    If o_Options.IsLicensed Then
                                        p_IndexingStatus(enumIndexingStatus.ixs_IdleToActive)
                                        o_HotListPane.UpdateMenuStrip()
                                        Stepper.Launch( _
                                            clsStepper.enumStepperCommandCodes.scc_StartoverToFinish, _
                                            e__IndexingStatus, _
                                            True, _
                                            True, _
                                            VisibleCentralTopic)
                                    End If
                                ' Auto to Active switches immediately with no Stepper run. The
                                ' pools are cleared because Active mode ignores topic additions
                                ' and edits.
                                Case enumIndexingStatus.ixs_Auto
                                    p_IndexingStatus(enumIndexingStatus.ixs_Active)
                                    o__ChangePool.RemoveAll()
                                    ResetCaches()
                                Case enumIndexingStatus.ixs_IdleToActive, _
                                        enumIndexingStatus.ixs_ActiveToActive, _
                                        enumIndexingStatus.ixs_AutoToActive, _
                                        enumIndexingStatus.ixs_CycleToActive
                                    p_IndexingStatus(enumIndexingStatus.ixs_Active)
                                Case enumIndexingStatus.ixs_Active, _
                                        enumIndexingStatus.ixs_IdleToAuto, _
                                        enumIndexingStatus.ixs_ActiveToAuto, _
                                        enumIndexingStatus.ixs_AutoToAuto, _
                                        enumIndexingStatus.ixs_CycleToAuto
                                    'No change
                            End Select
                            '
                        Case enumIndexingStatus.ixs_ActiveToActive
                            '
                            Select Case e__IndexingStatus
                                ' Only valid from Active. Requested from any other state, it does
                                ' nothing.
                                Case enumIndexingStatus.ixs_Active
                                    If o_Options.IsLicensed Then
                                        p_IndexingStatus(enumIndexingStatus.ixs_ActiveToActive)
                                        Stepper.Launch( _
                                            clsStepper.enumStepperCommandCodes.scc_StartoverToFinish, _
                                            e__IndexingStatus, _
                                            True, _
                                            True, _
                                            VisibleCentralTopic)
                                    End If
                            End Select
                            '
                        Case enumIndexingStatus.ixs_CycleToActive, _
                                enumIndexingStatus.ixs_CycleToAuto, _
                                enumIndexingStatus.ixs_Cycle
                            '
                            Select Case e__IndexingStatus
                                ' A cycle requested while Idle or mid-transition does nothing, so
                                ' configuration changes on an idle map do not start indexing.
                                Case enumIndexingStatus.ixs_Active
                                    If o_Options.IsLicensed Then
                                        p_IndexingStatus(enumIndexingStatus.ixs_CycleToActive)
                                        Stepper.Launch( _
                                            clsStepper.enumStepperCommandCodes.scc_StartoverToFinish, _
                                            e__IndexingStatus, _
                                            True, _
                                            True, _
                                            VisibleCentralTopic)
                                    End If
                                Case enumIndexingStatus.ixs_Auto
                                    If o_Options.IsLicensed Then
                                        p_IndexingStatus(enumIndexingStatus.ixs_CycleToAuto)
                                        Stepper.Launch( _
                                            clsStepper.enumStepperCommandCodes.scc_StartoverToFinish, _
                                            e__IndexingStatus, _
                                            False, _
                                            True, _
                                            VisibleCentralTopic)
                                    End If
                                Case enumIndexingStatus.ixs_IdleToAuto, _
                                        enumIndexingStatus.ixs_ActiveToAuto, _
                                        enumIndexingStatus.ixs_AutoToAuto, _
                                        enumIndexingStatus.ixs_CycleToAuto
                                    'No change
                            End Select
                            '
                        Case enumIndexingStatus.ixs_Auto
                            '
                            Select Case e__IndexingStatus
                                Case enumIndexingStatus.ixs_Idle
                                    If o_Options.IsLicensed Then
                                        p_IndexingStatus(enumIndexingStatus.ixs_IdleToAuto)
                                        Stepper.Launch( _
                                            clsStepper.enumStepperCommandCodes.scc_StartoverToFinish, _
                                            e__IndexingStatus, _
                                            True, _
                                            True, _
                                            VisibleCentralTopic)
                                    End If
                                Case enumIndexingStatus.ixs_Active
                                    If o_Options.IsLicensed Then
                                        p_IndexingStatus(enumIndexingStatus.ixs_ActiveToAuto)
                                        ' Unlike the other launches, this one passes the
                                        ' document's central topic rather than the visible central
                                        ' topic.
                                        Stepper.Launch( _
                                            clsStepper.enumStepperCommandCodes.scc_StartoverToFinish, _
                                            e__IndexingStatus, _
                                            False, _
                                            True, _
                                            m__Document.CentralTopic)
                                    End If
                                ' Completes a transition into Auto.
                                Case enumIndexingStatus.ixs_IdleToAuto, _
                                        enumIndexingStatus.ixs_ActiveToAuto, _
                                        enumIndexingStatus.ixs_AutoToAuto, _
                                        enumIndexingStatus.ixs_CycleToAuto
                                    p_IndexingStatus(enumIndexingStatus.ixs_Auto)
                            End Select
                            '
                        Case enumIndexingStatus.ixs_IdleToActive, _
                                enumIndexingStatus.ixs_AutoToActive, _
                                enumIndexingStatus.ixs_IdleToAuto, _
                                enumIndexingStatus.ixs_ActiveToAuto, _
                                enumIndexingStatus.ixs_AutoToAuto
                            'No change
                            '
                    End Select
                    '
                Catch ex As Exception
                    ' An exception is logged and not rethrown. Any p_IndexingStatus call made
                    ' before it has already taken effect.
                    p_HandleError("In clsMap", _
                                  f_Format(".IndexingStatus = %1%", e_Value.ToString), _
                                  ex)
                End Try
                '
            End If
            '
        End Set
    End Property

    ''' <summary>
    ''' Stores the status and derives the persisted flags from it. Those flags are written to the
    ''' document and the pane menu is refreshed only when a flag actually changes.
    ''' </summary>
    Private Sub p_IndexingStatus(ByVal e_NewStatus As enumIndexingStatus)
        '
        If e__IndexingStatus <> e_NewStatus Then
            '
            p_Trace(clsTracePane.enumTraceLevel.trl_Debug, _
                    f_Format("clsMap(%1%).p_IndexingStatus() changing from %2% to %3%", _
                             m__Document.Name, _
                             e__IndexingStatus.ToString, _
                             e_NewStatus.ToString), _
                    False)
            '
            e__IndexingStatus = e_NewStatus
            '
            Dim b_ActiveMode As Boolean = b__ActiveMode
            Dim b_AutoMode As Boolean = b__AutoMode
            Dim b_Changed As Boolean = False
            '
            Select Case e__IndexingStatus
                ' ActiveToAuto still counts as Active only, so Auto handling starts only once the
                ' transition completes.
                Case enumIndexingStatus.ixs_ActiveToActive, _
                        enumIndexingStatus.ixs_AutoToActive, _
                        enumIndexingStatus.ixs_Active, _
                        enumIndexingStatus.ixs_ActiveToAuto
                    b_ActiveMode = True
                    b_AutoMode = False
                Case enumIndexingStatus.ixs_Auto
                    b_ActiveMode = True
                    b_AutoMode = True
                ' This includes IdleToActive, CycleToActive, IdleToAuto, CycleToAuto and both
                ' ToIdle states. During those, ActiveMode and AutoMode read False, topic-change
                ' notifications are ignored, and the saved flags are rewritten as False until the
                ' transition completes.
                Case Else
                    b_ActiveMode = False
                    b_AutoMode = False
            End Select
            '
            'Persist the mode settings on the map
            If b__ActiveMode <> b_ActiveMode Then
                b__ActiveMode = b_ActiveMode
                p_WriteDocSetting(m__Document, "ActiveMode", b__ActiveMode, B_DefActiveMode, False)
                b_Changed = True
            End If
            '
            If b__AutoMode <> b_AutoMode Then
                b__AutoMode = b_AutoMode
                p_WriteDocSetting(m__Document, "AutoMode", b__AutoMode, B_DefAutoMode, False)
                b_Changed = True
            End If
            '
            If b_Changed Then
                o_HotListPane.UpdateMenuStrip()
            End If
            '
        End If
        '
    End Sub

    ''' <summary>
    ''' True only for the three persistent states Idle, Active and Auto.
    ''' </summary>
    Friend ReadOnly Property TransitionComplete() As Boolean
        Get
            Dim b_Complete As Boolean = False
            '
            Select Case e__IndexingStatus
                Case enumIndexingStatus.ixs_Idle, _
                        enumIndexingStatus.ixs_Active, _
                        enumIndexingStatus.ixs_Auto
                    b_Complete = True
            End Select
            '
            TransitionComplete = b_Complete
        End Get
    End Property

    Friend Sub ResetCaches()
        'Clear the filtered topic cache
        o__FilteredCache.RemoveAll()
    End Sub

    ''' <summary>
    ''' Runs on every idle pass once the host's UI is ready (Events.vb). While a pass is under way
    ''' the Stepper takes its next batch of steps. Between passes, marker groups edited in the host
    ''' are checked one step an idle pass, and any change they bring, or a new visible central
    ''' topic, indexes the map afresh; in Auto mode the topics of the change pool, with their
    ''' parents, are indexed again, starting on this idle pass. Without the host's markers-pane
    ''' event, an edit that CheckForEdits finds makes the configuration stale, which drops the map
    ''' to Idle. An idle map does nothing.
    ''' </summary>
    Friend Sub Idle()
        '
        If b__IsValidMap AndAlso e__IndexingStatus <> enumIndexingStatus.ixs_Idle Then
            '
            If Stepper.RunDeltaBatch(Stepper.ProgressBar) Then
                '
                If Not Events.f_HasMarkerPaneRefreshedEvent() AndAlso o__SessionMarkerSet.CheckForEdits() Then _
                    ConfigIsStale = True
                If MarkerSetChanged Then _
                    o__SessionMarkerSet.SyncMarkerSetStatus = clsMapMarkerSet.enumSyncMarkerSetStatus.mss_Start
                If o__SessionMarkerSet.SyncMarkerSetStatus <> clsMapMarkerSet.enumSyncMarkerSetStatus.mss_Stopped Then _
                    o__SessionMarkerSet.SyncMarkerSet()
                '
                Dim b_Reindex As Boolean = VisibleCentralTopicChanged
                Dim e_Change As clsMarkerSetChangeQueue.enumMarkerSetChanges
                Dim o_Group As clsMarkerGroup = Nothing
                Dim m_Group As MapMarkerGroup = Nothing
                Dim o_Marker As clsMarker = Nothing
                Dim m_Marker As MapMarker = Nothing
                Dim s_GUID As String = ""
                Dim i_ReinstateAt As Integer
                '
                Do While o__SessionMarkerSet.NotificationQueue.Pop( _
                            e_Change, o_Group, m_Group, o_Marker, m_Marker, s_GUID, i_ReinstateAt)
                    b_Reindex = True
                Loop
                '
                If b_Reindex Then
                    IndexingStatus = enumIndexingStatus.ixs_Cycle
                ElseIf AutoMode AndAlso o__ChangePool.Count > 0 Then
                    ExpandChangePool()
                    Stepper.Launch( _
                        clsStepper.enumStepperCommandCodes.scc_Startover, _
                        e__IndexingStatus, _
                        False, _
                        False, _
                        VisibleCentralTopic)
                    Stepper.RunDeltaBatch(False)
                End If
                '
            End If
            '
        End If
        '
    End Sub

    ''' <summary>
    ''' The order is deliberate. The hot list is cleared, empty nodes are shown, groups are
    ''' reloaded, the stale flag is reset, and only then is compatibility checked against the fresh
    ''' groups and the control strip URIs reset.
    ''' </summary>
    Friend Sub ReloadMarkers()
        '
        o__HotList.Clear()
        'Tell each group to reconfigure itself
        o__HotList.ShowEmptyNodes(b__SetFromIndex, clsHotList.enumOptionalNodesStatus.ons_None)
        o__SessionMarkerSet.LoadGroups(True)
        'Configs will match after this point. Set the variable directly
        'instead of using the property, which forces a state change.
        b__ConfigIsStale = False
        'Check for compatibility conflicts caused by configuration line items
        p_CompatibilityCheck()
        'Reset the image strip URIs because the active map is changing
        p_ResetControlStripURIs()
    End Sub

    Friend ReadOnly Property ActiveMode() As Boolean
        Get
            ActiveMode = b__ActiveMode
        End Get
    End Property

    Friend ReadOnly Property AutoMode() As Boolean
        Get
            AutoMode = b__AutoMode
        End Get
    End Property

    ''' <summary>
    ''' Only a False-to-True change drops indexing to Idle. Setting True again or setting False
    ''' leaves the status alone.
    ''' </summary>
    Friend Property ConfigIsStale() As Boolean
        Get
            ConfigIsStale = b__ConfigIsStale
        End Get
        Set(ByVal b_Value As Boolean)
            '
            If b_Value And Not b__ConfigIsStale Then
                IndexingStatus = enumIndexingStatus.ixs_Idle
                p_Trace(clsTracePane.enumTraceLevel.trl_Debug, "Configuration has gone stale, quitting active mode", False)
            End If
            '
            'Set the value
            b__ConfigIsStale = b_Value
            '
        End Set
    End Property

    '
    'Check for potential compatibility conflicts and notify the user if any are encountered
    Private Sub p_CompatibilityCheck()
        ' Checks groups that are managed and not deleted. Only the first offending group is traced
        ' and shown. The dialog appears only when CompatibilityWarnings is on, but the trace entry
        ' is written regardless.
        Dim s_ProblemEntries As String = ""
        '
        For i_GroupIndex As Integer = 0 To o__SessionMarkerSet.Count - 1
            '
            If Not o__SessionMarkerSet(i_GroupIndex).IsDeleted AndAlso _
                o__SessionMarkerSet(i_GroupIndex).IsManaged Then
                Select Case o__SessionMarkerSet(i_GroupIndex).Type
                    '
                    Case 4
                        '
                        Select Case o__SessionMarkerSet(i_GroupIndex).Behaviour
                            Case enumManagedBehaviour.mgb_Averaging, _
                                    enumManagedBehaviour.mgb_Combining, _
                                    enumManagedBehaviour.mgb_OrderForwards, _
                                    enumManagedBehaviour.mgb_OrderReverse
                                '
                                'Create an entry
                                s_ProblemEntries = f_Format( _
                                                        My.Resources.MmPowerMarkersAddin.T_frmCompatibility_Body, _
                                                        o__SessionMarkerSet(i_GroupIndex).TypeAsString, _
                                                        o__SessionMarkerSet(i_GroupIndex).Name, _
                                                        f_BehaviourToString( _
                                                            o__SessionMarkerSet(i_GroupIndex).Behaviour))
                                p_Trace(clsTracePane.enumTraceLevel.trl_Normal, s_ProblemEntries, False)
                                Exit For
                                '
                        End Select
                        '
                End Select
            End If
        Next
        '
        If s_ProblemEntries.Length > 0 AndAlso _
            o_Options.CompatibilityWarnings Then
            '
            o_clsCompatibility.Form.BodyText = s_ProblemEntries
            o_clsCompatibility.Form.ShowDialog()
            '
        End If
        '
    End Sub

#End Region

#Region " Change Pool functionality "

    'There are two pools, the ChangePool and the ParentPool.
    '
    'The ChangePool contains a list of topics that have been modified 
    '   and whose markers therefore no longer reflect the state 
    '   of the underlying Map
    '       -Present in this pool means a topic needs attention.
    '       -Absence in this pool means a topic is up-to-date with markers.
    '
    'The ParentPool associates each Callout or Link with its parent topic 
    'which adopts its markers. It is also needed to deal with moved or deleted 
    'objects (Callouts, Links or Boundaries), when the parentage cannot be deduced 
    'from the object reference.

    Friend Property ContainsDirtyTopic( _
                        Optional ByVal m_Topic As Topic = Nothing) As Boolean
        Get
            ' Outside AutoMode a valid map always reports dirty, which forces full processing. An
            ' invalid map never does. In AutoMode the answer is the remembered flag or the topic's
            ' presence in the change pool.
            Dim b_Dirty As Boolean = False
            '
            If b__IsValidMap Then
                If AutoMode Then
                    b_Dirty = b__ContainsDirtyTopic Or _
                        o__ChangePool.ContainsPrimary(m_Topic)
                Else
                    b_Dirty = True
                End If
            End If
            '
            ContainsDirtyTopic = b_Dirty
        End Get
        Set(ByVal value As Boolean)
            b__ContainsDirtyTopic = value
        End Set
    End Property

    ''' <summary>
    ''' Every in-scope dirty topic pulls all its in-scope ancestors into the pool. Ancestors that
    ''' are out of scope are skipped but the walk carries on past them. The walk stops at the root,
    ''' or at a filtered ancestor when filtered topics are excluded, and that ancestor is removed.
    ''' Dirty topics that are themselves out of scope are dropped.
    ''' </summary>
    Friend Sub ExpandChangePool()
        'Make sure pool is expanded to include all parents higher up the tree
        '
        Dim i_Index As Integer
        Dim o_Parents() As Topic = Nothing
        '
        'Load the parents into an array
        If o__ChangePool.PrimaryTopics(o_Parents) > 0 Then
            '
            For i_Index = 0 To UBound(o_Parents)
                If f_IsTopicInScope(o_Parents(i_Index)) Then
                    ' Each array slot is reused as the cursor for its own upward walk.
                    Do
                        'Look for another parent
                        o_Parents(i_Index) = f_GetParentTopic(o_Parents(i_Index))
                        If o_Parents(i_Index) Is Nothing Then
                            '
                            'Drop out when we reach the end of the chain
                            Exit Do
                            '
                        ElseIf o_Parents(i_Index).Filtered And Not _
                            o__SessionMarkerSet.IncludeFiltered(False) Then
                            'If the parent is filtered out, remove it and stop.
                            o__ChangePool.Remove(o_Parents(i_Index))
                            Exit Do
                            '
                        ElseIf f_IsTopicInScope(o_Parents(i_Index)) Then
                            'Updates should not include filtered topics unless 
                            'the Show Filtered Topics option is set
                            o__ChangePool.Add( _
                                Nothing, _
                                o_Parents(i_Index), _
                                Nothing, _
                                Nothing)
                            '
                        End If
                    Loop
                Else
                    'There may be prior additions that are no longer of interest.
                    o__ChangePool.Remove(o_Parents(i_Index))
                End If
                'Release each element of the array as it is no longer needed
                o_Parents(i_Index) = Nothing
            Next
            '
        End If
        '
    End Sub

#End Region

#Region " Selection and Object/Topic Change notification mechanism "

    'NotifySelectionChange records the parents of the selected objects 
    'in the Parent Pool.
    Friend Sub NotifySelectionChange()

        ' Records selected objects and their related topics, so later delete notifications can
        ' find which topics were affected even though a deleted object can no longer be queried.
        Dim o_TopSel As DocumentObject
        Dim o_Source As Topic = Nothing
        Dim o_Parent As Topic = Nothing
        Dim o_Boundary As Boundary = Nothing
        Dim o_Link As Relationship = Nothing
        Dim o_To As Topic = Nothing
        Dim o_From As Topic = Nothing
        '
        For Each o_TopSel In m__Document.Selection
            '
            Select Case o_TopSel.Type
                '
                Case MmDocumentObjectType.mmObjectTopic
                    '
                    'A selected topic and its parent are added to the pool
                    o_Source = CType(o_TopSel, Topic)
                    o_Parent = f_GetParentTopic(o_Source)
                    'Parent could be nothing for the central topic
                    If Not o_Parent Is Nothing Then
                        o__ParentPool.Add(Nothing, o_Source, o_Parent, Nothing)
                        o_Parent = Nothing
                    End If
                    'Garbage collect
                    o_Source = Nothing
                    '
                Case MmDocumentObjectType.mmObjectBoundary
                    '
                    'The boundary's topic is added to the pool
                    o_Boundary = CType(o_TopSel, Boundary)
                    ' A boundary is recorded against the topic it encloses.
                    o__ParentPool.Add(o_TopSel, Nothing, o_Boundary.Topic, Nothing)
                    'Garbage collect
                    o_Boundary = Nothing
                    '
                Case MmDocumentObjectType.mmObjectRelationship
                    '
                    o_Link = CType(o_TopSel, Relationship)
                    o_From = Nothing
                    o_To = Nothing
                    'Record the connected topics
                    If f_ObjectToDocumentObject(o_Link.ConnectedObject1).Type = MmDocumentObjectType.mmObjectTopic Then _
                        o_From = CType(o_Link.ConnectedObject1, Topic)
                    If f_ObjectToDocumentObject(o_Link.ConnectedObject2).Type = MmDocumentObjectType.mmObjectTopic Then _
                        o_To = CType(o_Link.ConnectedObject2, Topic)
                    ' Link ends that are not topics stay Nothing. A link is recorded only if at
                    ' least one end is a topic.
                    If Not o_From Is Nothing Or Not o_To Is Nothing Then
                        o__ParentPool.Add(o_TopSel, Nothing, o_From, o_To)
                        o_From = Nothing
                        o_To = Nothing
                    End If
                    'Garbage collect
                    o_Link = Nothing
                    '
            End Select
        Next
        '
    End Sub

    'NotifyObjectChange() is used by the ObjectChanged() handler when it detects a 
    'link or boundary change. The affected topics are passed on to NotifyTopicChange().
    '
    'The symmetric function is NotifyTopicChange().
    Friend Sub NotifyObjectChange( _
                    ByVal m_DocumentObject As DocumentObject, _
                    ByVal e_Change As Events.enumTopicChangeNotifications)
        '
        Dim o_Parent As Topic
        '
        'Nothing to do unless this is a valid map
        If b__IsValidMap Then
            '
            Select Case m_DocumentObject.Type
                '
                'A boundary that has been added, moved or deleted affects its topic
                Case MmDocumentObjectType.mmObjectBoundary
                    '
                    o_Parent = Nothing
                    ' For a deleted boundary, the topic comes from the parent pool entry made at
                    ' selection time, and that entry is then dropped.
                    Select Case e_Change
                        Case Events.enumTopicChangeNotifications.tce_Added, _
                                Events.enumTopicChangeNotifications.tce_AfterModified
                            o_Parent = CType(m_DocumentObject, Boundary).Topic
                        Case Events.enumTopicChangeNotifications.tce_Deleted
                            'For delete the topic object is not available
                            o_Parent = o__ParentPool.SecondaryTopicA(m_DocumentObject)
                            'Release/remove from pool when no longer needed
                            o__ParentPool.Remove(m_DocumentObject)
                    End Select
                    '
                    If Not o_Parent Is Nothing Then
                        ' Both notifications are sent, so the filter cache is synchronized before
                        ' the topic is queued.
                        NotifyTopicChange(o_Parent, Events.enumTopicChangeNotifications.tce_BeforeModified)
                        NotifyTopicChange(o_Parent, Events.enumTopicChangeNotifications.tce_AfterModified)
                        o_Parent = Nothing
                    End If
                    '
                Case MmDocumentObjectType.mmObjectRelationship
                    '
                    'Translate a Relationship event into a Topic event.
                    'Link events are symmetric and can change the state of either party.
                    Dim o_Topic1 As Topic = Nothing
                    Dim o_Topic2 As Topic = Nothing
                    '
                    Select Case e_Change
                        ' Either end of a link can be affected, so both ends are notified
                        ' independently.
                        Case Events.enumTopicChangeNotifications.tce_Added, _
                                Events.enumTopicChangeNotifications.tce_AfterModified
                            '
                            'Get the objects contained in the relationship
                            Dim o_Ship As Relationship = CType(m_DocumentObject, Relationship)
                            '
                            If f_ObjectToDocumentObject(o_Ship.ConnectedObject1).Type = MmDocumentObjectType.mmObjectTopic Then _
                                o_Topic1 = CType(o_Ship.ConnectedObject1, Topic)

                            If f_ObjectToDocumentObject(o_Ship.ConnectedObject2).Type = MmDocumentObjectType.mmObjectTopic Then _
                                o_Topic2 = CType(o_Ship.ConnectedObject2, Topic)

                            o_Ship = Nothing
                            '
                        Case Events.enumTopicChangeNotifications.tce_Deleted
                            'Get the topics recorded for the deleted link
                            o_Topic1 = o__ParentPool.SecondaryTopicA(m_DocumentObject)
                            o_Topic2 = o__ParentPool.SecondaryTopicB(m_DocumentObject)
                            'Release/remove from pool when no longer needed
                            o__ParentPool.Remove(m_DocumentObject)
                    End Select
                    'Notify both possible parents if present
                    If Not o_Topic1 Is Nothing Then
                        NotifyTopicChange(o_Topic1, Events.enumTopicChangeNotifications.tce_BeforeModified)
                        NotifyTopicChange(o_Topic1, Events.enumTopicChangeNotifications.tce_AfterModified)
                        o_Topic1 = Nothing
                    End If
                    If Not o_Topic2 Is Nothing Then
                        NotifyTopicChange(o_Topic2, Events.enumTopicChangeNotifications.tce_BeforeModified)
                        NotifyTopicChange(o_Topic2, Events.enumTopicChangeNotifications.tce_AfterModified)
                        o_Topic2 = Nothing
                    End If
                    '
            End Select
        End If
        '
    End Sub

    'NotifyTopicChange() is used when the map or an editing operation affects a topic. 
    'The ChangePool is updated to register the topic for reindexing.
    '
    'The symmetric function is NotifyObjectChange().
    Friend Sub NotifyTopicChange( _
                    ByVal m_Topic As Topic, _
                    ByVal e_Change As Events.enumTopicChangeNotifications)
        '
        'Nothing to do unless this is a valid map
        If b__IsValidMap Then
            '
            'Promote this object to a DocumentObject
            Dim m_DocumentObject As DocumentObject = CType(m_Topic, DocumentObject)
            '
            Select Case e_Change
                ' Deletions are handled in ActiveMode, which includes Auto. Additions and
                ' modifications are handled in AutoMode only.
                Case Events.enumTopicChangeNotifications.tce_Deleted
                    '
                    'Clear any of its representations in the hot list 
                    If ActiveMode Then
                        '
                        'Delete the object from the pools
                        o__ChangePool.Remove(m_DocumentObject)
                        'Clear any marker references to the topic
                        o__HotList.Orphan( _
                                    N_NoIndex, N_NoIndex, _
                                    m_Topic)
                        'Check if this topic is a child in the parent pool and clear any reference
                        If o__ParentPool.ContainsPrimary(m_DocumentObject) Then
                            'Add the parent to the change pool.
                            Dim o_Parent2 As Topic = o__ParentPool.SecondaryTopicA(m_DocumentObject)
                            ' The deleted topic's recorded parent is queued only if it is still in
                            ' scope.
                            If f_IsTopicInScope(o_Parent2) Then
                                o__ChangePool.Add(Nothing, o_Parent2, Nothing, Nothing)
                            End If
                            o_Parent2 = Nothing
                            '
                            'Delete this from the parent pool. It will no longer be needed
                            o__ParentPool.Remove(m_DocumentObject)
                            '
                        End If
                        'Also remove any filtering information for the topic
                        o__FilteredCache.Remove(m_Topic)
                    End If
                    '
                Case Events.enumTopicChangeNotifications.tce_Added
                    '
                    If AutoMode Then
                        '
                        'Newly added topics are directly added to the change pool.
                        If f_IsTopicInScope(m_Topic) Then
                            '
                            o__ChangePool.Add(m_DocumentObject, Nothing, Nothing, Nothing)
                            '
                        End If
                    End If
                    '
                Case Events.enumTopicChangeNotifications.tce_BeforeModified
                    '
                    If AutoMode Then
                        '
                        'Fix the filter cache to add or remove a topic
                        If m_Topic.Filtered Then
                            ' Keeps the cache matching the topic's filter state before the change,
                            ' so AfterModified can tell whether the state flipped.
                            o__FilteredCache.Add(m_Topic)
                        Else
                            o__FilteredCache.Remove(m_Topic)
                        End If
                    End If
                    '
                Case Events.enumTopicChangeNotifications.tce_AfterModified
                    '
                    If AutoMode Then
                        '
                        If o__SessionMarkerSet.IncludeFiltered(False) Then
                            'All topics are already in play, so simply add
                            'the topic to the Change Pool if it belongs.
                            If f_IsTopicInScope(m_Topic) Then
                                ' When filtered topics are shown, filtering does not change
                                ' membership and the topic is only queued.
                                o__ChangePool.Add(m_DocumentObject, Nothing, Nothing, Nothing)
                            End If
                        ElseIf m_Topic.Filtered Then
                            'If just changed to filtered, add the topic to the cache 
                            'and cull the tree
                            If Not o__FilteredCache.Contains(m_Topic) Then
                                o__FilteredCache.Add(m_Topic)
                                ' A newly filtered topic culls its whole subtree from the hot
                                ' list, and its nearest unfiltered parent is queued.
                                p_FilterTree(m_Topic, True)
                            End If
                        ElseIf o__FilteredCache.Contains(m_Topic) Then
                            'If in cache but unfiltered now, remove it from the cache
                            'and add its subtree to the Change Pool
                            o__FilteredCache.Remove(m_Topic)
                            ' Unfiltering re-queues the whole subtree. The larger batch size
                            ' reflects that extra work.
                            p_UnFilterTree(m_Topic, True)
                            'Increase the weight of this step.
                            o__Stepper.DeltaBatchSize = clsStepper.N_FastDeltaBatch
                        ElseIf f_IsTopicInScope(m_Topic) Then
                            'Otherwise add the topic to the Change Pool
                            o__ChangePool.Add(m_DocumentObject, Nothing, Nothing, Nothing)
                        End If
                    End If
                    '
            End Select
            'Garbage collect
            m_DocumentObject = Nothing
        End If
        '
    End Sub

    ''' <summary>
    ''' Reading this clears it, so only the first read after a change returns True.
    ''' </summary>
    Friend Property MarkerSetChanged() As Boolean
        Get
            MarkerSetChanged = b__MarkerSetChanged
            b__MarkerSetChanged = False
        End Get
        Set(ByVal value As Boolean)
            b__MarkerSetChanged = value
        End Set
    End Property

#End Region

#Region " Filtered Topics "

    ''' <summary>
    ''' Clears the topic and, recursively, its subtopics and callouts from the change pool and the
    ''' hot list. Only the call with b_IsTreeRoot True queues the nearest unfiltered parent.
    ''' Callouts are not walked for the central topic.
    ''' </summary>
    Private Sub p_FilterTree( _
                    ByVal m_Topic As Topic, _
                    ByVal b_IsTreeRoot As Boolean)
        '
        If b__IsValidMap Then
            'When a topic is filtered, the tree must be culled to remove all its children
            o__ChangePool.Remove(m_Topic)
            o__HotList.Orphan(N_NoIndex, N_NoIndex, m_Topic)
            '
            'If the root of the tree, add the parent to the change pool
            If b_IsTreeRoot Then _
                o__ChangePool.Add( _
                    Nothing, _
                    f_GetUnfilteredParentTopic(m_Topic), _
                    Nothing, _
                    Nothing)
            '
            'Remove subtree members
            Dim o_SubT As Topic = Nothing
            '
            For Each o_SubT In m_Topic.SubTopics(True)
                p_FilterTree(o_SubT, False)
            Next
            '
            If Not m_Topic.IsCentralTopic Then
                '
                For Each o_SubT In m_Topic.CalloutTopics(True)
                    p_FilterTree(o_SubT, False)
                Next
                '
            End If
            '
            'Garbage collect
            o_SubT = Nothing
        End If
        '
    End Sub

    ''' <summary>
    ''' Queues the topic and every subtopic and callout below it. Callouts of the central topic are
    ''' skipped, mirroring p_FilterTree.
    ''' </summary>
    Private Sub p_UnFilterTree( _
                    ByVal m_Topic As Topic, _
                    ByVal b_IsTreeRoot As Boolean)
        '
        If b__IsValidMap Then
            'When a topic is no longer filtered, its subtree is added to the change pool
            o__ChangePool.Add(Nothing, m_Topic, Nothing, Nothing)
            '
            Dim o_SubT As Topic = Nothing
            '
            For Each o_SubT In m_Topic.SubTopics(True)
                p_UnFilterTree(o_SubT, False)
            Next
            '
            If Not m_Topic.IsCentralTopic Then
                '
                For Each o_SubT In m_Topic.CalloutTopics(True)
                    p_UnFilterTree(o_SubT, False)
                Next
                '
            End If
            'Garbage collect
            o_SubT = Nothing
        End If
        '
    End Sub


#End Region

#Region " Hot List class "

    Friend Sub ClearChangedTopic(ByVal m_Topic As Topic)
        If b__IsValidMap Then _
            o__ChangePool.Remove(m_Topic)
    End Sub

    ''' <summary>
    ''' Uses a temporary marker set loaded from the map, so the session marker set and its
    ''' configuration stay as they are.
    ''' </summary>
    Friend Sub InsertGroupLegends()
        'Insert group legends manually
        If Not o_ActiveLegends Is Nothing Then
            Dim o_Markers As clsMapMarkerSet = Nothing
            o_Markers = New clsMapMarkerSet(Me, False)
            o_Markers.LoadGroups(True)
            o_Markers.InsertGroupLegends()
            o_Markers.Destroy()
            o_Markers = Nothing
        End If
    End Sub

#End Region

#Region " TreeView "

    ''' <summary>
    ''' Node kind comes from the parsed key. A marker index of -9999 means a group node, a list
    ''' index of -9999 means a marker node, and anything else is a topic node. Only clicks on a
    ''' node's image or label are handled. Clicks on the expander fall through to the TreeView's own
    ''' handling.
    ''' </summary>
    Private Sub p_TreeView_MouseClick( _
                    ByVal sender As Object, _
                    ByVal e As System.Windows.Forms.MouseEventArgs) _
                        Handles o__TreeView.MouseClick
        '
        Dim m_HitTestInfo As TreeViewHitTestInfo
        Dim o_TopicNode As TreeNode
        Dim i_MarkerIndex As Integer
        Dim i_ListIndex As Integer
        Dim i_GroupIndex As Integer
        '
        'Evaluate the node and hit test info
        Dim m_Point As New Point(e.X, e.Y)
        m_HitTestInfo = o__TreeView.HitTest(m_Point)
        '
        Select Case m_HitTestInfo.Location
            '
            Case TreeViewHitTestLocations.Image, _
                TreeViewHitTestLocations.Label
                '
                o_TopicNode = m_HitTestInfo.Node
                '
                If Not o_TopicNode Is Nothing Then
                    '
                    'Parse the parameters from the node's name
                    If f_ParseTreeViewNodeKey(o_TopicNode.Name, _
                        i_GroupIndex, i_MarkerIndex, i_ListIndex) Then
                        '
                        Dim o_Item As clsHotListItem
                        '
                        If i_MarkerIndex = N_NoIndex Then
                            '
                            'Click of a Group node
                            Select Case e.Button
                                Case MouseButtons.Left
                                    'Toggle node expand/contract
                                    o_TopicNode.Toggle()
                                Case MouseButtons.Right
                                    'Display the context menu for the group
                                    o__TreeView.SelectedNode = o_TopicNode
                                    o__ContextNode = o_TopicNode
                                    i__ContextIndex = i_GroupIndex
                                    ' The menu handlers read ContextNode and ContextIndex, which
                                    ' are set just above.
                                    o_HotListPane.Form.mnuGroupContext.Show(o__TreeView, m_Point)
                            End Select
                            '
                        ElseIf i_ListIndex = N_NoIndex Then
                            '
                            'Click of a marker node
                            Select Case e.Button
                                Case MouseButtons.Left
                                    'Set or remove the marker on the selected topics
                                    If b__SetFromIndex Then
                                        ' In SetFromIndex mode a left click on a marker edits the
                                        ' selected topics instead of expanding the node.
                                        p_ToggleSelection(i_GroupIndex, i_MarkerIndex)
                                    Else
                                        'Toggle node expand/contract
                                        o_TopicNode.Toggle()
                                    End If
                                Case MouseButtons.Right
                                    'Select the node
                                    o__TreeView.SelectedNode = o_TopicNode
                            End Select
                        Else
                            '
                            'Click of a topic - Evaluate mouse button
                            Select Case e.Button
                                Case MouseButtons.Left
                                    'Get the topic
                                    o_Item = o__HotList.Item(i_ListIndex)
                                    If Not o_Item Is Nothing Then
                                        'Shift the focus to the topic
                                        Try
                                            If Not o_Item.Topic Is Nothing AndAlso _
                                                o_Item.Topic.IsValid Then
                                                ' Items whose topic is Nothing or no longer valid
                                                ' are ignored, and errors while focusing or
                                                ' scrolling are swallowed.
                                                If o_Options.FocusWhenSelecting Then
                                                    f_FocusOnTopic(o_Item.Topic)
                                                Else
                                                    f_ScrollToTopic(o_Item.Topic, True)
                                                End If
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    End If
                                    '
                                Case MouseButtons.Right
                                    'Select the node
                                    o__TreeView.SelectedNode = o_TopicNode
                            End Select
                        End If
                    End If
                    '
                    'Garbage collect
                    o_TopicNode = Nothing
                    '
                End If
                '
        End Select
        '
        'Garbage collect
        m_HitTestInfo = Nothing
        m_Point = Nothing
        '
    End Sub

    ''' <summary>
    ''' If every selected topic already carries the marker, it is removed from all of them.
    ''' Otherwise it is set on all of them. For example, three selected topics where two have the
    ''' marker all end up with it set. Non-topic selections are skipped. Selection indices run from
    ''' 1 to Count. A topic is changed only when f_ScrollToTopic returns True for it.
    ''' </summary>
    Friend Sub p_ToggleSelection( _
                    ByVal i_GroupIndex As Integer, _
                    ByVal i_MarkerIndex As Integer)
        '
        Dim o_TopicLst As clsTopicWrapper = Nothing
        Dim o_Marker As clsMarker = Nothing
        Dim b_Current As Boolean = False
        Dim b_Consistent As Boolean = True
        Dim i_Index As Integer
        Dim b_Delete As Boolean
        Dim b_FirstTopic As Boolean = True
        '
        'Scan the selection: if all selected topics have the marker, it is removed, 
        'otherwise it is set
        For i_Index = 1 To m__Document.Selection.Count()
            'Only toggle the state of topic selection
            If m__Document.Selection(i_Index).Type = MmDocumentObjectType.mmObjectTopic Then
                o_TopicLst = New clsTopicWrapper(CType(m__Document.Selection(i_Index), Topic), b__HideCompleted)
                ' GetPhysicalMarker returns -9999 when the topic lacks the marker, so b_Delete
                ' means "already has it".
                b_Delete = Not o__SessionMarkerSet(i_GroupIndex).Marker(i_MarkerIndex). _
                                GetPhysicalMarker(o_TopicLst, False) = N_NoIndex
                'Clear the root object
                o_TopicLst.Destroy()
                o_TopicLst = Nothing
                '
                If b_FirstTopic Then
                    b_Current = b_Delete
                    b_FirstTopic = False
                ElseIf b_Current <> b_Delete Then
                    'The selected topics are not consistent
                    b_Consistent = False
                    Exit For
                End If
            End If
        Next
        '
        'Repeat this step, this time adding or removing markers
        For i_Index = 1 To m__Document.Selection.Count
            If m__Document.Selection(i_Index).Type = MmDocumentObjectType.mmObjectTopic Then
                o_TopicLst = New clsTopicWrapper(CType(m__Document.Selection(i_Index), Topic), b__HideCompleted)
                o_Marker = o__SessionMarkerSet(i_GroupIndex).Marker(i_MarkerIndex)
                If f_ScrollToTopic(o_TopicLst.Topic, False) Then
                    ' Removal happens only when the scan found all topics consistent and all
                    ' carrying the marker.
                    If b_Consistent And b_Current Then
                        o_Marker.RemoveMarker(o_TopicLst, False)
                    Else
                        o_Marker.SetMarker(o_TopicLst, False)
                    End If
                End If
                'Clear the root object
                o_TopicLst.Destroy()
                o_TopicLst = Nothing
            End If
        Next
        '
        o_Marker = Nothing
        If Not o_TopicLst Is Nothing Then
            o_TopicLst.Destroy()
            o_TopicLst = Nothing
        End If
        '
    End Sub

    Friend Sub BeginTreeViewUpdate()
        o__TreeView.BeginUpdate()
    End Sub

    Friend Sub EndTreeViewUpdate()
        o__TreeView.EndUpdate()
    End Sub

    Friend Property TreeViewState() As enumTreeViewState
        Get
            TreeViewState = e__TreeViewState
        End Get
        Set(ByVal e_Value As enumTreeViewState)
            e__TreeViewState = e_Value
        End Set
    End Property

    Friend Sub ClearTreeView()

        'Clear all nodes and group markers
        o__TreeView.Nodes.Clear()
        '
        e__TreeViewState = enumTreeViewState.tvs_Empty
        '
    End Sub

    Friend Sub HideEmptyNodes()
        '
        Dim b_Contracted As Boolean = False
        Dim o_GroupNode As TreeNode = Nothing
        Dim o_TopicNode As TreeNode = Nothing
        '
        b_Contracted = False
        ' The scan restarts after every single removal because nodes cannot be removed from a
        ' collection while For Each is walking it. One pass removes either an empty group or one
        ' empty marker node, so a group with two empty markers takes four passes, the last one
        ' finding nothing.
        Do While Not b_Contracted
            b_Contracted = True
            For Each o_GroupNode In o__TreeView.Nodes
                If o_GroupNode.Nodes.Count = 0 Then
                    '
                    'Delete the node
                    o_GroupNode.Remove()
                    b_Contracted = False
                Else
                    For Each o_TopicNode In o_GroupNode.Nodes
                        If o_TopicNode.Nodes.Count = 0 Then
                            o_TopicNode.Remove()
                            b_Contracted = False
                            Exit For
                        End If
                    Next
                End If
                If Not b_Contracted Then Exit For
            Next
        Loop
        '
        'Refresh the node tooltips
        p_RefreshNodeToolTips()
        '
        'Garbage collect
        o_TopicNode = Nothing
        o_GroupNode = Nothing
        '
    End Sub

    'ShowEmptyNodes() renders the full session
    '   marker set
    Friend Sub ShowEmptyNodes()
        '
        Dim i_GroupIndex As Integer
        ' Shows only displayable static user markers, and only for groups that are managed and not
        ' deleted. Groups with no such marker get no node.
        Dim i_MarkerIndex As Integer
        Dim o_TreeNode As TreeNode = Nothing
        '
        'Load the tree view with all markers
        For i_GroupIndex = 0 To o__SessionMarkerSet.Count - 1
            With o__SessionMarkerSet(i_GroupIndex)
                '
                If Not .IsDeleted AndAlso _
                    .IsManaged Then
                    For i_MarkerIndex = 0 To o__SessionMarkerSet(i_GroupIndex).Count - 1
                        'Only show displayable static markers
                        If .Marker(i_MarkerIndex).IsDisplayable AndAlso _
                            .Marker(i_MarkerIndex).DynamicStatus = clsMarker.enumMarkerDynamicStatus.mds_StaticUser Then _
                            f_AddTreeViewMarkerNode(o_TreeNode, i_GroupIndex, i_MarkerIndex)
                    Next i_MarkerIndex
                End If
            End With
        Next i_GroupIndex
        '
        p_RefreshNodeToolTips()
        '
        o_TreeNode = Nothing
        '
    End Sub

    ''' <summary>
    ''' Refreshes groups and markers only. Topic node tooltips keep their existing text.
    ''' </summary>
    Private Sub p_RefreshNodeToolTips()
        '
        Dim o_TreeNodeG As TreeNode = Nothing
        Dim o_TreeNodeM As TreeNode = Nothing
        For Each o_TreeNodeG In o__TreeView.Nodes
            p_SetNodeToolTip(o_TreeNodeG)
            For Each o_TreeNodeM In o_TreeNodeG.Nodes
                p_SetNodeToolTip(o_TreeNodeM)
            Next
        Next
        'Garbage collect
        o_TreeNodeM = Nothing
        o_TreeNodeG = Nothing
        '
    End Sub

    ''' <summary>
    ''' Groups are kept sorted by DisplayOrder. A new group goes before the first group with a
    ''' strictly higher order, so groups with equal order stay in insertion order. An existing node
    ''' keeps its position and only has its text refreshed. Returns False only when the group image
    ''' could not be added.
    ''' </summary>
    Private Function f_AddTreeViewGroupNode( _
                        ByRef o_GroupNode As TreeNode, _
                        ByVal i_GroupIndex As Integer) _
                            As Boolean
        '
        Dim b_Success As Boolean = True
        Dim s_NodeKey As String = ""
        Dim i_DisplayIndex As Integer
        Dim s_ImageKey As String = ""
        Dim i_DIndex As Integer
        Dim i_MIndex As Integer
        Dim i_HIndex As Integer
        '
        'Build the node key
        s_NodeKey = f_BuildTreeViewNodeKey(i_GroupIndex)
        s_ImageKey = ""
        Dim s_DisplayText As String = o__SessionMarkerSet(i_GroupIndex).Name.TrimEnd()
        'The group sorting index
        i_DisplayIndex = o__SessionMarkerSet(i_GroupIndex).DisplayOrder
        'If the node does not already exist, create it.
        b_Success = True
        ' The name is trimmed before the flag space is appended, so only the pending-expansion
        ' flag can produce a trailing space. Refreshing the text keeps that flag if it has not
        ' been consumed.
        If o__TreeView.Nodes.ContainsKey(s_NodeKey) Then
            '
            o_GroupNode = o__TreeView.Nodes.Item(s_NodeKey)
            'A trailing space marks a node to be expanded
            If o_GroupNode.Text.EndsWith(" ") Then
                o_GroupNode.Text = s_DisplayText & " "
            Else
                o_GroupNode.Text = s_DisplayText
            End If
            '
        Else
            ' Nodes whose key cannot be parsed are skipped when choosing the position.
            Dim i_NodeIndex As Integer = o__TreeView.Nodes.Count
            'Compare the display index to every node that exists
            For Each o_GroupNode In o__TreeView.Nodes
                If f_ParseTreeViewNodeKey( _
                        o_GroupNode.Name, _
                        i_DIndex, i_MIndex, i_HIndex) AndAlso _
                    o__SessionMarkerSet(i_DIndex).DisplayOrder > i_DisplayIndex Then
                    '
                    'Insert before the first group with a higher display order
                    i_NodeIndex = o_GroupNode.Index
                    Exit For
                    '
                End If
            Next
            '
            'Add the new node with a trailing space so it is expanded when the tree is preset
            o_GroupNode = _
                o__TreeView.Nodes.Insert( _
                                    i_NodeIndex, _
                                    s_NodeKey, _
                                    s_DisplayText & " ")
            '
            'Flag the node as a group node
            o_GroupNode.Tag = T_GroupNodeTag
            ' The Tag must be assigned before the tooltip is built.
            p_SetNodeToolTip(o_GroupNode)
            '
            'Render Group title icon if available
            If o__SessionMarkerSet(i_GroupIndex).HasImageKey Then
                '
                s_ImageKey = o__SessionMarkerSet(i_GroupIndex).ImageKey
                '
                Try
                    'Add the bitmap from the resources
                    If Not o__TreeView.ImageList.Images.ContainsKey(s_ImageKey) Then
                        o__TreeView.ImageList.Images.Add( _
                            s_ImageKey, _
                            CType(My.Resources.MmPowerMarkersAddin.ResourceManager.GetObject(s_ImageKey), Bitmap))
                    End If
                    o_GroupNode.ImageKey = s_ImageKey
                    o_GroupNode.SelectedImageKey = s_ImageKey
                Catch ex As Exception
                    b_Success = False
                End Try
            End If
            'Set the font and color to distinguish a group header
            o_GroupNode.NodeFont = New Font("Arial", 9, FontStyle.Bold)
            o_GroupNode.ForeColor = Drawing.Color.FromArgb(255, 60, 91, 208)
        End If
        '
        Return b_Success
        '
    End Function

    ''' <summary>
    ''' Ensures the group node exists, then finds or inserts the marker node ordered by marker
    ''' index, and assigns an image. New marker nodes carry the trailing-space flag. Returns False
    ''' when the image could not be resolved, but the node is still created.
    ''' </summary>
    Private Function f_AddTreeViewMarkerNode( _
                        ByRef o_MarkerNode As TreeNode, _
                        ByVal i_GroupIndex As Integer, _
                        ByVal i_MarkerIndex As Integer) _
                            As Boolean
        '
        Dim b_Success As Boolean = True
        Dim s_NodeKey As String = ""
        Dim o_GroupNode As TreeNode = Nothing
        Dim s_ImageKey As String = ""
        Dim i_GIndex As Integer
        Dim i_MIndex As Integer
        Dim i_HIndex As Integer
        '
        'Build the node key
        s_NodeKey = f_BuildTreeViewNodeKey(i_GroupIndex, i_MarkerIndex)
        o_GroupNode = Nothing
        s_ImageKey = ""
        Dim s_DisplayText As String = _
                            o__SessionMarkerSet(i_GroupIndex).Marker(i_MarkerIndex).Name.TrimEnd()
        'Add the group node if it doesn't already exist
        b_Success = f_AddTreeViewGroupNode(o_GroupNode, i_GroupIndex)
        ' An existing node keeps its position and only has its text and image refreshed.
        If o_GroupNode.Nodes.ContainsKey(s_NodeKey) Then
            '
            o_MarkerNode = o_GroupNode.Nodes.Item(s_NodeKey)
            'A trailing space marks a node to be expanded
            If o_MarkerNode.Text.EndsWith(" ") Then
                o_MarkerNode.Text = s_DisplayText & " "
            Else
                o_MarkerNode.Text = s_DisplayText
            End If
            '
        Else
            '
            Dim i_NodeIndex As Integer = o_GroupNode.Nodes.Count
            '
            'Position the new node by marker index
            For Each o_MarkerNode In o_GroupNode.Nodes
                If f_ParseTreeViewNodeKey( _
                        o_MarkerNode.Name, _
                        i_GIndex, i_MIndex, i_HIndex) AndAlso _
                    i_MIndex > i_MarkerIndex Then
                    '
                    i_NodeIndex = o_MarkerNode.Index
                    Exit For
                    '
                End If
            Next
            '
            'Add the new node at the position found
            o_MarkerNode = _
                o_GroupNode.Nodes.Insert(i_NodeIndex, _
                                         s_NodeKey, _
                                         s_DisplayText & " ")
            '
            'Flag the node as a marker node
            o_MarkerNode.Tag = T_MarkerNodeTag
            ' The group tooltip is refreshed as well, because it shows the count of marker nodes.
            p_SetNodeToolTip(o_MarkerNode)
            p_SetNodeToolTip(o_GroupNode)
        End If
        'Set the image to reflect that of the marker
        Try
            ' Images are cached in the shared ImageList by key, so each resource or custom icon is
            ' loaded once per TreeView.
            Select Case o__SessionMarkerSet(i_GroupIndex).Marker(i_MarkerIndex).ImageType
                Case clsMarker.enumMarkerImageType.mit_MyResources
                    'Extract the image from resources
                    s_ImageKey = o__SessionMarkerSet(i_GroupIndex).Marker(i_MarkerIndex).ImageKey
                    If Not o__TreeView.ImageList.Images.ContainsKey(s_ImageKey) Then
                        o__TreeView.ImageList.Images.Add( _
                            s_ImageKey, _
                            CType(My.Resources.MmPowerMarkersAddin.ResourceManager.GetObject(s_ImageKey), Bitmap))
                    End If
                Case clsMarker.enumMarkerImageType.mit_CustomIcon
                    'Extract the image from the custom icon file
                    If Not o__SessionMarkerSet(i_GroupIndex).Marker(i_MarkerIndex).CustomIcon Is Nothing AndAlso _
                        o__SessionMarkerSet(i_GroupIndex).Marker(i_MarkerIndex).CustomIcon.IsLoaded Then
                        '
                        s_ImageKey = o__SessionMarkerSet(i_GroupIndex).Marker(i_MarkerIndex).CustomIcon.PrimarySig
                        If Not o__TreeView.ImageList.Images.ContainsKey(s_ImageKey) Then
                            ' Custom icons are keyed by their signature and read from the file
                            ' path. An icon that is missing or not loaded leaves the key empty.
                            o__TreeView.ImageList.Images.Add(s_ImageKey, _
                                New Bitmap( _
                                        o__SessionMarkerSet(i_GroupIndex).Marker(i_MarkerIndex).CustomIcon.Path))
                        End If
                    End If
                    '
                    'Failed but still draw the node with a missing image
                    If s_ImageKey.Length = 0 Then
                        ' A missing custom icon is drawn with the "missing" image and reported as
                        ' a failure.
                        s_ImageKey = T_ImageMissing
                        If Not o__TreeView.ImageList.Images.ContainsKey(s_ImageKey) Then
                            o__TreeView.ImageList.Images.Add( _
                                s_ImageKey, _
                                CType(My.Resources.MmPowerMarkersAddin.ResourceManager.GetObject(s_ImageKey), Bitmap))
                        End If
                        b_Success = False
                    End If
            End Select
            '
            'Some group types get a modified copy of the image
            Select Case o__SessionMarkerSet(i_GroupIndex).Type
                ' Only these group types get a modified copy of the image. If ModifyBitmap returns
                ' False, the node's image is left unassigned.
                Case 1, 2
                    'Create a new bitmap
                    Dim o_Bmp As New Bitmap(CType(o__TreeView.ImageList.Images(s_ImageKey).Clone(), Image))
                    If o__SessionMarkerSet(i_GroupIndex).Marker(i_MarkerIndex).ModifyBitmap( _
                                                                o_Bmp) Then
                        ' The modified image is stored under the base key plus the marker's value,
                        ' so differently modified copies of one icon get different keys.
                        s_ImageKey = s_ImageKey & o__SessionMarkerSet(i_GroupIndex).Marker(i_MarkerIndex).Signature(False)
                        o__TreeView.ImageList.Images.Add(s_ImageKey, o_Bmp)
                        o_MarkerNode.ImageKey = s_ImageKey
                        o_MarkerNode.SelectedImageKey = s_ImageKey
                    Else
                        o_Bmp.Dispose()
                    End If
                    o_Bmp = Nothing
                Case Else
                    o_MarkerNode.ImageKey = s_ImageKey
                    o_MarkerNode.SelectedImageKey = s_ImageKey
            End Select
            '
        Catch ex As Exception
            b_Success = False
        End Try
        'Garbage collect
        o_GroupNode = Nothing
        '
        Return b_Success
        '
    End Function

    ''' <summary>
    ''' Inserts the topic under its marker node in case-insensitive alphabetical order, creating the
    ''' group and marker nodes as needed. A new node is created only when o_TopicNode is Nothing at
    ''' that point, either as passed in or after a rename removed the old node. Topic nodes carry no
    ''' trailing-space flag, so PresetTreeView never touches them. The return value reflects only
    ''' the marker node step.
    ''' </summary>
    Friend Function AddTreeViewTopicNode( _
                            ByRef o_TopicNode As TreeNode, _
                            ByVal i_GroupIndex As Integer, _
                            ByVal i_MarkerIndex As Integer, _
                            ByVal i_HotListIndex As Integer) As Boolean
        '
        Dim b_Success As Boolean = True
        Dim s_NodeKey As String = ""
        Dim i_NodeIndex As Integer
        Dim o_MarkerNode As TreeNode = Nothing
        Dim s_ImageKey As String = ""
        '
        'Build the node key
        s_NodeKey = f_BuildTreeViewNodeKey(i_GroupIndex, i_MarkerIndex, i_HotListIndex)
        o_MarkerNode = Nothing
        s_ImageKey = T_ImageTopic
        '
        Dim s_DisplayText As String = o__HotList.Item(i_HotListIndex).Text
        ' Empty topic text is shown as the resource's "unnamed" label and also sorts under that
        ' label.
        If s_DisplayText.Length = 0 Then _
            s_DisplayText = f_Format(My.Resources.MmPowerMarkersAddin.T_frmHotList_Unnamed)
        'Ensure that the group and marker nodes exist in the TreeView
        b_Success = f_AddTreeViewMarkerNode(o_MarkerNode, i_GroupIndex, i_MarkerIndex)
        '
        'If renaming a topic, then rebuild the node to enforce updated tree view order
        If o_MarkerNode.Nodes.ContainsKey(s_NodeKey) Then
            ' A renamed topic keeps its key but is removed and inserted again so the alphabetical
            ' order holds.
            o_TopicNode = o_MarkerNode.Nodes.Item(s_NodeKey)
            If o_TopicNode.Text <> s_DisplayText Then
                o_TopicNode.Remove()
                o_TopicNode = Nothing
            End If
        End If
        '
        If o_TopicNode Is Nothing Then
            '
            i_NodeIndex = o_MarkerNode.Nodes.Count
            'Sort the nodes as they are loaded
            Dim i_Index As Integer
            For i_Index = 0 To o_MarkerNode.Nodes.Count - 1
                ' The node goes before the first existing node that compares greater or equal. For
                ' example, with "apple" and "Cherry" present, "banana" goes in at index 1 and
                ' "Apple" at index 0.
                If String.Compare(o_MarkerNode.Nodes.Item(i_Index).Text(), s_DisplayText, True) >= 0 Then
                    i_NodeIndex = i_Index
                    Exit For
                End If
            Next
            o_TopicNode = _
                o_MarkerNode.Nodes.Insert(i_NodeIndex, s_NodeKey, s_DisplayText)
            o_TopicNode.Tag = T_TopicNodeTag
            ' The marker tooltip is refreshed too, because it shows the topic count.
            p_SetNodeToolTip(o_TopicNode)
            p_SetNodeToolTip(o_MarkerNode)
            Try
                'Use a common image key for all topics
                If Not o__TreeView.ImageList.Images.ContainsKey(s_ImageKey) Then
                    o__TreeView.ImageList.Images.Add( _
                        s_ImageKey, _
                        CType(My.Resources.MmPowerMarkersAddin.ResourceManager.GetObject(s_ImageKey), Bitmap))
                End If
                o_TopicNode.ImageKey = s_ImageKey
                o_TopicNode.SelectedImageKey = s_ImageKey
            Catch ex As Exception
            End Try
        End If
        'Garbage collect
        o_MarkerNode = Nothing
        '
        Return b_Success
        '
    End Function


    ''' <summary>
    ''' Group tips show the name and the number of marker nodes. Marker tips show group, marker and
    ''' topic count, or a fixed hint in SetFromIndex mode. Topic tips show marker and topic. Text is
    ''' wrapped at 40 characters.
    ''' </summary>
    Private Sub p_SetNodeToolTip( _
                    ByVal o_Node As TreeNode)
        '
        Dim s_ToolTip As String = ""
        Dim s_Tag As String = o_Node.Tag.ToString
        '
        If s_Tag = T_GroupNodeTag Then
            s_ToolTip = f_Format(My.Resources.MmPowerMarkersAddin.T_frmHotList_Group_Tip, _
                                 f_Wrap(o_Node.Text, 40), _
                                 o_Node.Nodes.Count.ToString())
        ElseIf s_Tag = T_MarkerNodeTag Then
            'In SetFromIndex mode, use a different tooltip
            If b__SetFromIndex Then
                s_ToolTip = f_Format(My.Resources.MmPowerMarkersAddin.T_frmHotList_Topic_Tip2)
            Else
                s_ToolTip = f_Format(My.Resources.MmPowerMarkersAddin.T_frmHotList_Marker_Tip, _
                                 f_Wrap(o_Node.Parent.Text, 40), _
                                 f_Indent(f_Wrap(o_Node.Text, 40)), _
                                 f_Indent(o_Node.Nodes.Count.ToString()))
            End If
        ElseIf s_Tag = T_TopicNodeTag Then
            s_ToolTip = f_Format(My.Resources.MmPowerMarkersAddin.T_frmHotList_Topic_Tip, _
                                 f_Wrap(o_Node.Parent.Text, 40), _
                                 f_Indent(f_Wrap(o_Node.Text, 40)))
        End If
        '
        o_Node.ToolTipText = _
                    f_Pad( _
                        s_ToolTip, _
                        "", _
                        " ")
        '
    End Sub

    ''' <summary>
    ''' Returns True only if the topic node was found and removed. A missing group or marker node
    ''' returns False without raising an error. In SetFromIndex mode, empty marker nodes for
    ''' displayable markers and empty groups that are not deleted remain as targets to click.
    ''' </summary>
    Friend Function RemoveTreeViewTopicNode( _
                        ByVal i_GroupIndex As Integer, _
                        ByVal i_MarkerIndex As Integer, _
                        ByVal i_HotListIndex As Integer) As Boolean
        '
        Dim o_GroupNode As TreeNode = Nothing
        Dim o_MarkerNode As TreeNode = Nothing
        Dim s_NodeKey As String = ""
        Dim b_Success As Boolean = False
        '
        Try
            'Get the group node
            s_NodeKey = f_BuildTreeViewNodeKey(i_GroupIndex)
            '
            If o__TreeView.Nodes.ContainsKey(s_NodeKey) Then
                '
                o_GroupNode = o__TreeView.Nodes.Item(s_NodeKey)
                'Get the marker node
                s_NodeKey = f_BuildTreeViewNodeKey(i_GroupIndex, i_MarkerIndex)
                '
                If o_GroupNode.Nodes.ContainsKey(s_NodeKey) Then
                    '
                    o_MarkerNode = o_GroupNode.Nodes.Item(s_NodeKey)
                    'Get the hot list node
                    s_NodeKey = f_BuildTreeViewNodeKey(i_GroupIndex, i_MarkerIndex, i_HotListIndex)
                    '
                    If o_MarkerNode.Nodes.ContainsKey(s_NodeKey) Then
                        o_MarkerNode.Nodes.Item(s_NodeKey).Remove()
                        p_SetNodeToolTip(o_MarkerNode)
                        b_Success = True
                    End If
                    '
                    'Do not delete placeholder nodes if we are in SetFromIndex mode
                    If o_MarkerNode.Nodes.Count = 0 AndAlso _
                        (Not b__SetFromIndex Or _
                            Not o__SessionMarkerSet(i_GroupIndex).Marker(i_MarkerIndex).IsDisplayable) Then
                        '
                        o_MarkerNode.Remove()
                        'Update the tooltip with the new count
                        p_SetNodeToolTip(o_GroupNode)
                        '
                    End If
                    '
                End If
                '
                'Remove empty group nodes unless they are kept for SetFromIndex mode
                If o_GroupNode.Nodes.Count = 0 AndAlso _
                    (Not b__SetFromIndex Or _
                        o__SessionMarkerSet(i_GroupIndex).IsDeleted) Then
                    o_GroupNode.Remove()
                End If
            End If
            '
        Catch ex As Exception
            p_HandleError("While removing node from TreeView", _
                            "", ex)
            b_Success = False
        End Try
        '
        'Garbage collect
        o_MarkerNode = Nothing
        o_GroupNode = Nothing
        '
        Return b_Success
        '
    End Function

    ''' <summary>
    ''' Keys are "group,marker,list," followed by the group signature and, for marker and topic
    ''' nodes, the marker's value. Absent indices are left empty. For example, group 2 gives "2,,,"
    ''' plus the group signature, and group 2, marker 5, list 17 gives "2,5,17," plus both suffixes.
    ''' Because the signatures are part of the key, a node built before a signature changed is no
    ''' longer found by ContainsKey.
    ''' </summary>
    Private Function f_BuildTreeViewNodeKey( _
                        Optional ByVal i_GroupIndex As Integer = N_NoIndex, _
                        Optional ByVal i_MarkerIndex As Integer = N_NoIndex, _
                        Optional ByVal i_HotListIndex As Integer = N_NoIndex) As String
        '
        'Build the node key
        Dim s_NodeKey As String = _
                f_Format("%2%%1%%3%%1%%4%%1%", _
                         ",", _
                         CStr(IIf(i_GroupIndex = N_NoIndex, _
                                  "", _
                                  i_GroupIndex.ToString)), _
                         CStr(IIf(i_MarkerIndex = N_NoIndex, _
                                  "", _
                                  i_MarkerIndex.ToString)), _
                         CStr(IIf(i_HotListIndex = N_NoIndex, _
                                  "", _
                                  i_HotListIndex.ToString)))
        '
        If i_GroupIndex <> N_NoIndex Then
            If i_GroupIndex >= 0 And i_GroupIndex < o__SessionMarkerSet.Count Then
                s_NodeKey = s_NodeKey & o__SessionMarkerSet(i_GroupIndex).Signature
                '
                If i_MarkerIndex <> N_NoIndex Then
                    If i_MarkerIndex >= 0 And i_MarkerIndex < _
                        o__SessionMarkerSet(i_GroupIndex).Count Then
                        s_NodeKey = s_NodeKey & _
                                o__SessionMarkerSet(i_GroupIndex).Marker(i_MarkerIndex).Signature(True)
                    Else
                        ' Out-of-range indices still produce a key, ending in "?", so callers get
                        ' a key that matches no normally built node rather than an exception.
                        s_NodeKey &= "?"
                    End If
                End If
            Else
                s_NodeKey &= "?"
            End If
        End If
        '
        Return s_NodeKey
        '
    End Function

    ''' <summary>
    ''' Reads only the first three comma-separated fields, so commas inside the signature suffix do
    ''' not matter. Empty fields stay -9999. A blank name or a non-numeric field returns False. A
    ''' name with fewer than three commas returns True with all three indices at -9999.
    ''' </summary>
    Private Function f_ParseTreeViewNodeKey( _
                        ByVal s_Name As String, _
                        ByRef i_GroupIndex As Integer, _
                        ByRef i_MarkerIndex As Integer, _
                        ByRef i_HotListIndex As Integer) As Boolean
        '
        Dim a_Params() As String
        Dim b_Success As Boolean = False
        '
        i_GroupIndex = N_NoIndex
        i_MarkerIndex = N_NoIndex
        i_HotListIndex = N_NoIndex
        '
        Try
            '
            If s_Name.Trim.Length > 0 Then
                'The key starts with the comma-separated indices
                a_Params = s_Name.Split(New Char() {","c})
                If UBound(a_Params) >= 2 Then
                    If a_Params(0).Length > 0 Then _
                        i_GroupIndex = CInt(a_Params(0))
                    If a_Params(1).Length > 0 Then _
                        i_MarkerIndex = CInt(a_Params(1))
                    If a_Params(2).Length > 0 Then _
                        i_HotListIndex = CInt(a_Params(2))
                End If
                b_Success = True
            End If
            '
        Catch ex As Exception
            b_Success = False
        End Try
        '
        Return b_Success
        '
    End Function

    ''' <summary>
    ''' Consumes the trailing-space flags left by node creation. Returns True if any group ended up
    ''' expanded. The first node is then scrolled into view.
    ''' </summary>
    Friend Function PresetTreeView() As Boolean
        'Expand the nodes that have been marked for expansion
        Dim b_Success As Boolean = False
        Dim o_GroupNode As TreeNode = Nothing
        For Each o_GroupNode In o__TreeView.Nodes
            If f_PresetTreeviewGroupNode(o_GroupNode) Then
                b_Success = True
            End If
        Next
        'Garbage collect
        o_GroupNode = Nothing
        '
        'Make sure the first node is visible
        If o__TreeView.Nodes.Count > 0 Then o__TreeView.Nodes(0).EnsureVisible()
        '
        Return b_Success
        '
    End Function

    ''' <summary>
    ''' A group expands if it is newly flagged itself or any of its marker nodes is flagged, so
    ''' adding a marker to an existing collapsed group opens it. Only the group's own flag is
    ''' trimmed here. Marker flags are trimmed by f_PresetTreeviewMarkerNode.
    ''' </summary>
    Private Function f_PresetTreeviewGroupNode( _
                        ByVal o_GroupNode As TreeNode) _
                            As Boolean
        '
        'If the group node or any of its marker nodes has a trailing space,
        '   the group node is expanded and the trailing space is removed.
        '
        Dim o_MarkerNode As TreeNode = Nothing
        Dim b_Expanded As Boolean = o_GroupNode.Text.EndsWith(" ")
        Dim b_ExpandAll As Boolean = False
        For Each o_MarkerNode In o_GroupNode.Nodes
            If f_PresetTreeviewMarkerNode(o_MarkerNode) Then
                b_ExpandAll = True
            End If
        Next
        If b_Expanded Or b_ExpandAll Then
            If Not o_GroupNode.IsExpanded Then
                o_GroupNode.Expand()
            End If
            If b_Expanded Then _
                o_GroupNode.Text = o_GroupNode.Text.TrimEnd()
            b_ExpandAll = True
        End If
        'Garbage collect
        o_MarkerNode = Nothing
        Return b_ExpandAll
        '
    End Function

    ''' <summary>
    ''' A flagged marker node is collapsed, not expanded, so a newly shown group lists its markers
    ''' closed.
    ''' </summary>
    Private Function f_PresetTreeviewMarkerNode( _
                        ByVal o_MarkerNode As TreeNode) _
                            As Boolean
        '
        'If the node text has a trailing space, the node is collapsed
        '   and the trailing space is removed.
        '
        Dim b_Expanded As Boolean = o_MarkerNode.Text.EndsWith(" ")
        Dim b_Changed As Boolean = False
        If b_Expanded Then
            If o_MarkerNode.IsExpanded Then
                o_MarkerNode.Collapse(False)
            End If
            If b_Expanded Then _
                o_MarkerNode.Text = o_MarkerNode.Text.TrimEnd()
            b_Changed = True
        End If
        Return b_Changed
        '
    End Function

    ''' <summary>
    ''' Renders the tree as indented text. A group line has no indent, a marker line one indent and
    ''' a topic line two, for example "Priority", "  High", "    Task A" with the default indent.
    ''' Topics whose text starts with "#" are left out. Groups and markers are written only when
    ''' they contain at least one written topic.
    ''' </summary>
    Friend Function TreeViewAsString( _
                        Optional ByVal s_Indent As String = "  ") As String
        '
        Dim s_Map As String = ""
        Dim o_GroupNode As TreeNode = Nothing
        Dim o_MarkerNode As TreeNode = Nothing
        Dim o_TopicNode As TreeNode = Nothing
        Dim s_GroupRendition As String
        Dim s_MarkerRendition As String
        Dim i_GroupOrdinal As Integer
        Dim i_MarkerOrdinal As Integer
        Dim i_TopicOrdinal As Integer
        '
        i_GroupOrdinal = 0
        For Each o_GroupNode In o__TreeView.Nodes
            'Process a group node
            s_GroupRendition = ""
            i_MarkerOrdinal = 0
            For Each o_MarkerNode In o_GroupNode.Nodes
                'Process a marker node
                s_MarkerRendition = ""
                i_TopicOrdinal = 0
                For Each o_TopicNode In o_MarkerNode.Nodes
                    'Process a topic node
                    Dim s_Buffer As String = ""
                    'Skip nodes whose text starts with "#"
                    If Not o_TopicNode.Text.StartsWith("#") Then
                        i_TopicOrdinal += 1
                        s_Buffer = f_Format("%1%%1%%2%%n%", _
                                            s_Indent, _
                                            o_TopicNode.Text, _
                                            i_GroupOrdinal.ToString, _
                                            i_MarkerOrdinal.ToString, _
                                            i_TopicOrdinal.ToString)
                    End If
                    If s_Buffer.Length > 0 Then
                        ' The group and marker headers are emitted on the first written topic
                        ' under them, which keeps empty headers out of the output.
                        If s_MarkerRendition.Length = 0 Then
                            If s_GroupRendition.Length = 0 Then
                                i_GroupOrdinal += 1
                                s_GroupRendition = f_Format("%2%%n%", _
                                                            s_Indent, _
                                                            o_GroupNode.Text, _
                                                            i_GroupOrdinal.ToString)
                                s_Map &= s_GroupRendition
                            End If
                            'Begin rendering this marker node
                            i_MarkerOrdinal += 1
                            s_MarkerRendition = f_Format("%1%%2%%n%", _
                                                         s_Indent, _
                                                         o_MarkerNode.Text, _
                                                         i_GroupOrdinal.ToString, _
                                                         i_MarkerOrdinal.ToString)
                            s_Map &= s_MarkerRendition
                        End If
                        'Add this topic line to the buffer
                        s_Map &= s_Buffer
                    End If
                Next
            Next
        Next
        'Garbage collect
        o_TopicNode = Nothing
        o_MarkerNode = Nothing
        o_GroupNode = Nothing
        Return s_Map
        '
    End Function


#End Region

#Region " Debugging aids "

    Friend Function Dump( _
                        ByVal s_Prefix As String, _
                        ByVal b_Extended As Boolean) _
                            As String
        '
        Const T_DumpLine As String = _
            "%1% Map <%2%> ActiveMode=%3% AutoMode=%4%"
        '
        Return f_Format(T_DumpLine, _
                        s_Prefix, _
                        m__Document.Name, _
                        ActiveMode.ToString, _
                        AutoMode.ToString)
        '
    End Function

#End Region

End Class
