' clsStepper holds the settings and run state for stepping through a map with its marker set, and
' it advances the work one step per Delta call. Launch records the target status and progress-bar
' choice. For startover commands it also flushes the set stack and resets the ending code; it then
' runs one Delta step, and run-to-finish commands additionally suspend topic events. RunDeltaBatch
' and p_StepperTransaction repeat Delta and watch its ending codes to decide when to stop.
' clsTopicPool is a growable table of document objects, each with up to two secondary topics,
' deduplicated by reference. It uses serial stamps to keep only recent entries and retrieval
' counters to drop entries that have been read too often.
Option Explicit On

Imports Elnerex.MindManager

Partial Friend Class clsStepper
    '------------------------------------------------------------------------------
    Friend Const N_NormalDeltaBatch As Integer = 5    'Number of steps for a delta timer run
    ''' <summary>
    ''' Larger step count that callers can assign through DeltaBatchSize; the default is
    ''' N_NormalDeltaBatch.
    ''' </summary>
    Friend Const N_FastDeltaBatch As Integer = 40
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Const B_UseStepperTransaction As Boolean = False     'Context: GUI
    Friend Const B_ForegroundExecution As Boolean = False      'Execution style: background

    '------------------------------------------------------------------------------

    Private o__Map As clsMap = Nothing
    Private o__MapMarkerSet As clsMapMarkerSet = Nothing
    ''' <summary>
    ''' Filled by p_SuspendTopicEvents in Launch with the state needed to restore topic events
    ''' later.
    ''' </summary>
    Private b__RestoreTopicEvents As Boolean = False
    Private i__DeltaBatchSize As Integer = N_NormalDeltaBatch
    ''' <summary>
    ''' Set on every Launch call, regardless of the command.
    ''' </summary>
    Private e__TargetStatus As clsMap.enumIndexingStatus = clsMap.enumIndexingStatus.ixs_Idle
    Private b__ProgressBar As Boolean = False
    ''' <summary>
    ''' Reset to sec_Idle on startover; p_StepperTransaction keeps looping until this becomes
    ''' sec_Finished or sec_Aborted.
    ''' </summary>
    Private e__EndingCode As enumStepperEndingCodes = enumStepperEndingCodes.sec_Idle
    Private o__SetStack As clsSetStack = Nothing
    Private e__OverwritePermission As Utilities.enumExtendedBoolean = Utilities.enumExtendedBoolean.exb_Neither
    Private b__UpdateActiveLegends As Boolean = False

    Private WithEvents m_StepperTransaction As Interop.Transaction = Nothing


    '------------------------------------------------------------------------------
    Friend Sub New(ByVal o_Map As clsMap, ByVal o_MapMarkerSet As clsMapMarkerSet)

        Me.o__Map = o_Map
        Me.o__MapMarkerSet = o_MapMarkerSet
        ' The map and the marker set are held by reference; the set stack is owned and released in
        ' Destroy.
        Me.o__SetStack = New clsSetStack

    End Sub

    Friend Sub Destroy()
        If Me.o__SetStack IsNot Nothing Then
            ' The stack is asked to release its own contents before the reference is dropped.
            Me.o__SetStack.Destroy()
            Me.o__SetStack = Nothing
        End If

        Me.m_StepperTransaction = Nothing
        Me.o__Map = Nothing

    End Sub

    Friend ReadOnly Property ProgressBar() As Boolean
        Get
            Return Me.b__ProgressBar
        End Get
    End Property

    Friend Sub Launch(ByVal e_StepperCommand As enumStepperCommandCodes _
                    , ByVal e_TargetStatus As clsMap.enumIndexingStatus _
                    , ByVal b_UpdateActiveLegends As Boolean _
                    , ByVal b_ProgressBar As Boolean _
                    , Optional ByVal m_Topic As Interop.Topic = Nothing _
                    )

        Me.e__TargetStatus = e_TargetStatus
        Me.b__ProgressBar = b_ProgressBar

        ' Only the two startover commands flush the stack and reset the ending code;
        ' scc_RunToFinish continues from the current state.
        If e_StepperCommand = enumStepperCommandCodes.scc_Startover _
            Or e_StepperCommand = enumStepperCommandCodes.scc_StartoverToFinish Then
            '-------
            'Startover
            '-------

            Me.o__SetStack.Flush()

            ' Active legends are updated only when the caller asks for it and the options report
            ' active legends.
            Me.b__UpdateActiveLegends = (b_UpdateActiveLegends And Utilities.o_Options.HasActiveLegends)

            Me.e__EndingCode = enumStepperEndingCodes.sec_Idle
        End If

        ' One step runs for every command, before any suspension of topic events.
        Me.Delta(b_ProgressBar, m_Topic)

        ' scc_RunToFinish and scc_StartoverToFinish suspend topic events after the first step, and
        ' the restore state is kept in b__RestoreTopicEvents.
        If e_StepperCommand = enumStepperCommandCodes.scc_RunToFinish _
            Or e_StepperCommand = enumStepperCommandCodes.scc_StartoverToFinish Then

            Events.p_SuspendTopicEvents(Me.b__RestoreTopicEvents)
        End If

    End Sub
    '------------------------------------------------------------------------------

    Private Sub p_StepperTransaction(ByVal m_Document As Interop.Document)

        ' Calls Delta repeatedly until the run is finished or aborted; Thread.Sleep(0) gives up
        ' the rest of the time slice to other ready threads between steps.
        Do
            Me.Delta(Me.b__ProgressBar, Nothing)
            Threading.Thread.Sleep(0)
        Loop Until Me.e__EndingCode = clsStepper.enumStepperEndingCodes.sec_Finished _
            Or Me.e__EndingCode = clsStepper.enumStepperEndingCodes.sec_Aborted

    End Sub
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Function RunDeltaBatch(ByVal b_ProgressBar As Boolean) As Boolean

        Dim i_Count As Integer
        Dim e_EndingCode As enumStepperEndingCodes

        ' Returns True when the run ended (finished or aborted) and False when the batch was used
        ' up.
        RunDeltaBatch = False

        '-------------
        'Init counter
        '-------------
        i_Count = Me.DeltaBatchSize

        Do
            '-------------------------
            'Move one node at a time
            '-------------------------
            e_EndingCode = Me.Delta(b_ProgressBar, Nothing)

            ' Only sec_Changed uses up the counter; any other code loops again without counting.
            ' Example: with size 5, five sec_Changed results return False, while Changed, Changed,
            ' Finished returns True. A size of 0 or less exits on the first sec_Changed.
            Select Case e_EndingCode
                Case enumStepperEndingCodes.sec_Changed
                    'Get out when counter is empty
                    '------------------------------
                    i_Count -= 1
                    If i_Count <= 0 Then Exit Do
                Case enumStepperEndingCodes.sec_Finished, enumStepperEndingCodes.sec_Aborted
                    'End of run
                    '-----------
                    RunDeltaBatch = True
                    Exit Do

            End Select
        Loop

    End Function

    ''' <summary>
    ''' No range check; the value takes effect from the next RunDeltaBatch call.
    ''' </summary>
    Friend Property DeltaBatchSize() As Integer
        '-----------------------------------------------------------------
        'Set the number of steps to be executed for the next delta timer
        'run
        '-----------------------------------------------------------------
        Get
            Return i__DeltaBatchSize
        End Get
        Set(ByVal Value As Integer)
            i__DeltaBatchSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Results of a Delta step; sec_Finished and sec_Aborted end both RunDeltaBatch and
    ''' p_StepperTransaction.
    ''' </summary>
    Friend Enum enumStepperEndingCodes
        sec_Idle
        sec_Finished
        sec_Aborted
        sec_Pending
        sec_Changed

    End Enum

    ''' <summary>
    ''' Startover variants reset the run in Launch; the ToFinish variants also suspend topic events.
    ''' </summary>
    Friend Enum enumStepperCommandCodes
        scc_Startover
        scc_StartoverToFinish
        scc_RunToFinish

    End Enum

    ''' <summary>
    ''' Explicit starting values keep each mode in a contiguous range: mode 0 covers 0–2, mode 1
    ''' covers 3–4, mode 2 covers 5–8, mode 3 covers 9–16 and mode 4 covers 17–28.
    ''' </summary>
    Friend Enum enumStepperStateMachine
        '---
        'Mode 0: Pass setup, abort pass, run to finish pass
        '---
        '(ssm_0_AbortPass      , icon)   Abort a pass when requested by another mode
        '(ssm_0_FinishPass     , icon)   Finish a pass when no more topics on this level

        ssm_0_None = 0
        ssm_0_AbortPass
        ssm_0_FinishPass
        '---
        'Mode 1: Start a new pass
        '---
        '(ssm_1_StartPass, icon)   Initial substep: initialize pass
        '(ssm_1_ProcTopic  , icon)   Process subnode to completion

        ssm_1_StartPass = 3
        ssm_1_ProcTopic
        '---
        'Mode 2: Process a topic
        '---
        '(ssm_2_StartPass  , icon)   First substep: start a new pass
        '(ssm_2_StartTree  , icon)   Initialize a new tree
        '(ssm_2_StartTopic , icon)   Define root topic for a new tree
        '(ssm_2_FinishTopic, icon)   Last substep: finish up pass

        ssm_2_StartPass = 5
        ssm_2_StartTree
        ssm_2_StartTopic
        ssm_2_FinishTopic
        '---
        'Mode 3: Process topic, centered on an existing topic
        '(ssm_3_CheckMainTopics, icon)   Look for first subtopic
        '(ssm_3_ProcMainTopics, icon)   Process subnode to completion
        '(ssm_3_CheckFloatingTopics, icon)   Look for first floating topic
        '(ssm_3_ProcFloatingTopics, icon)   Process subnode to completion
        '(ssm_3_CheckRelationships, icon)   Look for first relationship
        '(ssm_3_CheckRelationshipCallouts, icon)   Look for first relationship callout
        '(ssm_3_ProcRelationshipCallouts, icon)   Process relationship callout to completion
        '(ssm_3_FinishTopic, icon)   Last substep: finish up pass

        ssm_3_CheckMainTopics = 9
        ssm_3_ProcMainTopics
        ssm_3_CheckFloatingTopics
        ssm_3_ProcFloatingTopics
        ssm_3_CheckRelationships
        ssm_3_CheckRelationshipCallouts
        ssm_3_ProcRelationshipCallouts
        ssm_3_FinishTopic
        '---
        'Mode 4: Process a topic (full coverage)
        '(ssm_4_CheckFloatingTopics, icon)   Look for first floating topic
        '(ssm_4_ProcFloatingTopics, icon)   Process floating topic to completion
        '(ssm_4_CheckRelationships, icon)   Look for first relationship
        '(ssm_4_CheckRelationshipCallouts, icon)   Look for first relationship callout
        '(ssm_4_ProcRelationshipCallouts, icon)   Process relationship callout to completion
        '(ssm_4_CheckCalloutTopics, icon)   Look for first callout
        '(ssm_4_ProcCalloutTopics, icon)   Process callout to completion
        '(ssm_4_CheckSummaryTopic, icon)   Look for summary topic
        '(ssm_4_CheckSubtopics, icon)   Look for first subtopic
        '(ssm_4_ProcSubtopics, icon)   Process subnode to completion
        '(ssm_4_UpdateTopic, icon)   Substep: visit every topic when requested
        '(ssm_4_FinishTopic, icon)   Last substep: finish up pass

        ssm_4_CheckFloatingTopics = 17
        ssm_4_ProcFloatingTopics
        ssm_4_CheckRelationships
        ssm_4_CheckRelationshipCallouts
        ssm_4_ProcRelationshipCallouts
        ssm_4_CheckCalloutTopics
        ssm_4_ProcCalloutTopics
        ssm_4_CheckSummaryTopic
        ssm_4_CheckSubtopics
        ssm_4_ProcSubtopics
        ssm_4_UpdateTopic
        ssm_4_FinishTopic

    End Enum

End Class

''' <summary>
''' A slot is free when its m_PrimaryObject is Nothing. i__Slots counts the allocated entries and
''' i__Count the occupied ones.
''' </summary>
Friend Class clsTopicPool
    ''' <summary>
    ''' Initial table size, and also the number of slots added each time the table is full.
    ''' </summary>
    Private Const N_AllocSize As Integer = 10
    ''' <summary>
    ''' PrimaryTopics returns an entry at most this many times; the next call after that removes it.
    ''' </summary>
    Private Const N_MaxRetrievals As Integer = 10

    ''' <summary>
    ''' One pool entry: k_Serial records when it was added, and i_Retrievals counts how often
    ''' PrimaryTopics returned it.
    ''' </summary>
    Public Structure structTopicPair
        Public m_PrimaryObject As Interop.DocumentObject
        Public m_SecondaryTopicA As Interop.Topic
        Public m_SecondaryTopicB As Interop.Topic
        Public i_Retrievals As Integer
        Public k_Serial As Long
    End Structure

    '------------------------------------------------------------------------------
    Friend Sub Destroy()

        Me.RemoveAll()
        Me.o__Items = Nothing
        Me.i__Slots = 0

    End Sub
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Sub New(ByVal k_Keep As Long)

        ' k_Keep sets how many recent entries pruning preserves; a value of 0 or less disables
        ' pruning.
        Me.k__Keep = k_Keep

        Me.i__Slots = N_AllocSize

        ReDim Me.o__Items(0 To Me.i__Slots - 1)

        ' Clearing here gives every new slot the free state that f_FirstFree looks for.
        Me.RemoveAll()

    End Sub
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Sub Add(ByVal m_PrimaryObject As Interop.DocumentObject _
                 , ByVal m_PrimaryTopic As Interop.Topic _
                 , Optional ByVal m_SecondaryTopicA As Interop.Topic = Nothing _
                 , Optional ByVal m_SecondaryTopicB As Interop.Topic = Nothing _
                 )

        '-------------------------
        'Exit on zero reference
        '-------------------------
        If m_PrimaryTopic IsNot Nothing Then m_PrimaryObject = m_PrimaryTopic
        ' A primary topic, when given, replaces the primary object; if both are Nothing, nothing
        ' is stored.
        If m_PrimaryObject Is Nothing Then Exit Sub '    ==>

        '---------------------------------------------
        'If item not in table, add it
        '---------------------------------------------
        Dim i_Index As Integer

        ' Objects already present are matched by reference and ignored, so their secondaries and
        ' serial are not refreshed.
        i_Index = Me.f_ContainsPrimary(m_PrimaryObject:=m_PrimaryObject)

        If i_Index >= 0 Then Exit Sub '=>

        '---------------------
        'Find the first free
        '---------------------
        i_Index = Me.f_FirstFree
        '-------------------------
        'Add PrimaryObject/Topic
        '-------------------------
        With Me.o__Items(i_Index)
            ' f_FirstFree may grow the table before this slot is filled.
            .m_PrimaryObject = m_PrimaryObject
            .m_SecondaryTopicA = m_SecondaryTopicA
            .m_SecondaryTopicB = m_SecondaryTopicB

            .i_Retrievals = 0
            .k_Serial = Me.k__Serial
        End With
        ' Serials rise by one for each added entry, starting at 1, so a higher serial always means
        ' a later add.
        Me.k__Serial += 1

        Me.i__Count += 1

        ' Example: with Keep 5, the 11th add leaves k__Serial at 12, and KeepLatest removes
        ' serials below 7, which leaves 5 entries. With Keep 0, KeepLatest is reached on every add
        ' but returns at once.
        If Me.i__Count > CInt(2 * Me.k__Keep) Then
            Me.KeepLatest()
        End If

    End Sub
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend ReadOnly Property Count() As Integer

        Get
            Return Me.i__Count
        End Get

    End Property
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Function ContainsPrimary(ByVal m_PrimaryItem As Interop.DocumentObject) As Boolean

        ContainsPrimary = (Me.f_ContainsPrimary(m_PrimaryItem) >= 0)

    End Function
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Sub Remove(ByVal m_PrimaryItem As Interop.DocumentObject)

        Dim i_PrimaryIndex As Integer

        i_PrimaryIndex = Me.f_ContainsPrimary(m_PrimaryItem)

        ' An object that is not in the pool is ignored.
        If i_PrimaryIndex >= 0 Then Me.p_Remove((i_PrimaryIndex))

    End Sub
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Function PrimaryTopics(ByRef m_Topics() As Interop.Topic) As Integer

        Dim i_PrimaryIndex As Integer
        Dim i_Count As Integer
        Dim m_Topic As Interop.Topic

        i_Count = 0
        If Me.i__Count = 0 Then
            m_Topics = Nothing

        Else
            ' The array is sized to the count before any removals, so positions at or beyond the
            ' returned count may stay Nothing.
            ReDim m_Topics(0 To Me.i__Count - 1)

            For i_PrimaryIndex = 0 To Me.i__Slots - 1
                With Me.o__Items(i_PrimaryIndex)
                    ' Only topic entries are returned or removed; other object types are left
                    ' untouched.
                    If .m_PrimaryObject IsNot Nothing AndAlso _
                        .m_PrimaryObject.Type = Interop.MmDocumentObjectType.mmDocumentObjectTopic Then

                        m_Topic = DirectCast(.m_PrimaryObject, Interop.Topic)

                        ' An entry that is out of scope or has reached N_MaxRetrievals is removed
                        ' during the scan; otherwise it is returned and its retrieval counter goes
                        ' up.
                        If Utilities.f_IsTopicInScope(m_Topic) And .i_Retrievals < N_MaxRetrievals Then
                            m_Topics(i_Count) = m_Topic
                            i_Count += 1
                            .i_Retrievals += 1

                        Else
                            Me.p_Remove((i_PrimaryIndex))

                        End If

                    End If

                End With

            Next

        End If

        m_Topic = Nothing

        Return i_Count

    End Function
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Function SecondaryTopicA(ByVal m_PrimaryObject As Interop.DocumentObject) As Interop.Topic

        Dim i_PrimaryIndex As Integer

        ' Returns Nothing when the object is absent or when no secondary topic was stored for it.
        i_PrimaryIndex = Me.f_ContainsPrimary(m_PrimaryObject:=m_PrimaryObject)

        If i_PrimaryIndex < 0 Then
            SecondaryTopicA = Nothing
        Else
            SecondaryTopicA = Me.o__Items(i_PrimaryIndex).m_SecondaryTopicA
            Exit Function

        End If

    End Function
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Function SecondaryTopicB(ByVal m_PrimaryObject As Interop.DocumentObject) As Interop.Topic

        Dim i_PrimaryIndex As Integer

        i_PrimaryIndex = Me.f_ContainsPrimary(m_PrimaryObject:=m_PrimaryObject)

        If i_PrimaryIndex < 0 Then
            SecondaryTopicB = Nothing
        Else
            SecondaryTopicB = Me.o__Items(i_PrimaryIndex).m_SecondaryTopicB
            Exit Function

        End If

    End Function
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Private Function f_FirstFree() As Integer
        '----------------------------------------------------------------
        'Returns the index of the first available location in the table
        '----------------------------------------------------------------
        Dim i_Index As Integer
        Dim i_PrimaryIndex As Integer

        '------------------------------------------
        'check for available location in the table
        '------------------------------------------
        f_FirstFree = -1
        ' Relies on i__Count matching the number of occupied slots. When the table is full,
        ' N_AllocSize cleared slots are appended and the first new index is returned. Example:
        ' with 10 slots all used, it returns 10, and slots 10–19 are cleared.
        If Me.i__Count < Me.i__Slots Then
            For i_PrimaryIndex = 0 To Me.i__Slots - 1
                If Me.o__Items(i_PrimaryIndex).m_PrimaryObject Is Nothing Then
                    f_FirstFree = i_PrimaryIndex
                    Exit For
                End If
            Next
        Else

            f_FirstFree = Me.i__Slots
            Me.i__Slots += N_AllocSize
            ReDim Preserve Me.o__Items(0 To Me.i__Slots - 1)
            For i_Index = f_FirstFree To Me.i__Slots - 1
                Me.p_Clear((i_Index))

            Next

        End If

    End Function
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Private Function f_ContainsPrimary(ByVal m_PrimaryObject As Interop.DocumentObject) As Integer
        '-------------------------------------------------------------------
        'Returns the index of the specific item in the pairs of PrimaryObjectrs
        '-------------------------------------------------------------------

        '------------
        'Search item
        '------------
        Dim i_PrimaryIndex As Integer

        f_ContainsPrimary = -1

        ' Nothing never matches, so a free slot is never reported as a hit.
        If m_PrimaryObject Is Nothing Then Exit Function '      ==>

        For i_PrimaryIndex = 0 To Me.i__Slots - 1
            ' Compares by object reference with Is, not by value.
            If m_PrimaryObject Is Me.o__Items(i_PrimaryIndex).m_PrimaryObject Then
                f_ContainsPrimary = i_PrimaryIndex
                Exit Function
            End If

        Next

    End Function
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Sub KeepLatest()
        '--------------------------------------------------------------
        'Remove aged entries so that the topics can still be revisited
        '--------------------------------------------------------------

        'No topics shall be kept
        '------------------------
        If Me.k__Keep <= 0 Then Exit Sub '==>

        '--------------------
        'Exclude early items
        '--------------------
        Dim i_PrimaryIndex As Integer

        ' k__Serial is the next stamp to be handed out, so entries with serials from k__Serial -
        ' k__Keep upward are kept; this can also be called directly.
        For i_PrimaryIndex = 0 To Me.i__Slots - 1
            If Me.o__Items(i_PrimaryIndex).m_PrimaryObject IsNot Nothing _
           AndAlso Me.o__Items(i_PrimaryIndex).k_Serial < Me.k__Serial - Me.k__Keep Then
                Me.p_Remove((i_PrimaryIndex))

            End If

        Next

    End Sub
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Sub RemoveAll()

        Dim i_PrimaryIndex As Integer

        ' Clears every allocated slot but keeps the allocation size.
        For i_PrimaryIndex = 0 To Me.i__Slots - 1
            Me.p_Clear((i_PrimaryIndex))

        Next
        Me.i__Count = 0

    End Sub
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Private Sub p_Clear(ByVal i_Index As Integer)

        ' Does not change the count; p_Remove adjusts it, so it must only be used on occupied
        ' slots, as every caller here checks.
        With Me.o__Items(i_Index)
            .m_PrimaryObject = Nothing
            .m_SecondaryTopicA = Nothing
            .m_SecondaryTopicB = Nothing
            .k_Serial = 0
            .i_Retrievals = 0

        End With

    End Sub
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Private Sub p_Remove(ByVal i_Index As Integer)

        Me.p_Clear(i_Index)
        Me.i__Count -= 1

    End Sub
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Function Dump(ByVal s_Caption As String) As String

        Dim i_PrimaryIndex As Integer

        Dump = ""

        ' The header shows size, count and Keep, followed by one line per occupied slot; the
        ' secondary topics are only reported as defined, not shown.
        Dump = f_Format("clsTopicPool:%1%%n%Size=%2%  Used count=%3%  Keep=%4%" _
                        , s_Caption, Me.i__Slots.ToString, Me.i__Count.ToString, Me.k__Keep.ToString _
                        )
        For i_PrimaryIndex = 0 To Me.i__Slots - 1
            With Me.o__Items(i_PrimaryIndex)
                If .m_PrimaryObject IsNot Nothing Then

                    Dump &= Utilities.f_Format("%n%[%1%] PrimaryObjectType=<%2%> Retrievals=<%3%> Serial=%4%" _
                                               , i_PrimaryIndex.ToString, .m_PrimaryObject.Type.ToString _
                                               , .i_Retrievals.ToString, .k_Serial.ToString _
                                               )

                    If .m_SecondaryTopicA IsNot Nothing Then Dump &= Utilities.f_Format(" SecondaryTopicA defined")
                    If .m_SecondaryTopicB IsNot Nothing Then Dump &= Utilities.f_Format(" SecondaryTopicB defined")
                End If
            End With
        Next

    End Function
    '------------------------------------------------------------------------------

    Private o__Items() As structTopicPair
    Private i__Slots As Integer = 0             'Number of allocated entries
    Private i__Count As Integer = 0             'Number of used entries
    ''' <summary>
    ''' Starts at 1, so the 0 stored in cleared slots is older than any real entry.
    ''' </summary>
    Private k__Serial As Long = 1L              'Commits time stamp when entry added
    Private k__Keep As Long = 0L                'Number of topics per pool of objects to be kept
End Class
