Option Explicit On

Imports Elnerex.MindManager

''' <summary>
''' The stepper's engine. Launch flushes the set stack to its base item and Delta then runs one
''' indexing pass one step at a time: the base item starts and ends the pass, and ends the map's
''' transition to the persistent status it was launched for. Each topic gets an item of its own
''' that walks its floating topics (central topic only), callouts and subtopics depth first, then
''' updates the topic: its auto markers and roll-ups are set and signed, markers signed before
''' that no longer apply come off, and its hot-list entries are renewed. What it then holds goes
''' up to its parent's item for the parent's roll-up.
''' </summary>
Partial Friend Class clsStepper

    '------------------------------------------------------------------------------
    Friend Function Delta(ByVal b_ProgressBar As Boolean, ByVal m_Topic As Interop.Topic) As enumStepperEndingCodes

        Dim o_Item As clsSetData

        ' A finished or aborted pass stays so until the next startover.
        If Me.e__EndingCode = enumStepperEndingCodes.sec_Finished _
            Or Me.e__EndingCode = enumStepperEndingCodes.sec_Aborted Then Return Me.e__EndingCode

        Delta = enumStepperEndingCodes.sec_Pending
        o_Item = Me.o__SetStack.Item()

        Try
            Select Case o_Item.NextStep
                Case enumStepperStateMachine.ssm_0_None
                    '---
                    'Launched: the pass starts from the given topic, else the visible central topic
                    '---
                    If m_Topic Is Nothing Then m_Topic = Me.o__Map.VisibleCentralTopic
                    o_Item.Topic = m_Topic
                    o_Item.NextStep = enumStepperStateMachine.ssm_1_StartPass

                Case enumStepperStateMachine.ssm_1_StartPass
                    Delta = Me.f_StartPass(o_Item, b_ProgressBar)

                Case enumStepperStateMachine.ssm_1_ProcTopic
                    o_Item.NextStep = enumStepperStateMachine.ssm_0_FinishPass

                Case enumStepperStateMachine.ssm_0_FinishPass
                    Delta = Me.f_EndPass(enumStepperEndingCodes.sec_Finished)

                Case enumStepperStateMachine.ssm_0_AbortPass
                    Delta = Me.f_EndPass(enumStepperEndingCodes.sec_Aborted)

                '---
                'One item a topic, walked depth first: its subtopics end before it is updated
                '---
                Case enumStepperStateMachine.ssm_4_CheckFloatingTopics
                    ' SubLists gathers what the subtopics hold for the roll-up. A topic with
                    ' nothing dirty at or below it is only read for its parent.
                    o_Item.SubLists = New clsIntLists(Me.o__MapMarkerSet)
                    If Not Me.o__Map.ContainsDirtyTopic(o_Item.Topic) Then
                        o_Item.NextStep = enumStepperStateMachine.ssm_4_FinishTopic
                    ElseIf o_Item.Topic.IsCentralTopic Then
                        o_Item.NextStep = enumStepperStateMachine.ssm_4_ProcFloatingTopics
                    Else
                        o_Item.NextStep = enumStepperStateMachine.ssm_4_CheckCalloutTopics
                    End If

                Case enumStepperStateMachine.ssm_4_ProcFloatingTopics
                    ' Floating topics count as subtopics of the central topic (f_GetParentTopic),
                    ' whose own callouts are not walked (as in clsMap.p_FilterTree).
                    If Not Me.f_PushSubTopic(o_Item, f_FloatingTopics(o_Item.Topic.Document)) Then
                        o_Item.NextStep = enumStepperStateMachine.ssm_4_CheckSubtopics
                    End If

                Case enumStepperStateMachine.ssm_4_CheckCalloutTopics
                    o_Item.Counter1 = 0
                    o_Item.NextStep = enumStepperStateMachine.ssm_4_ProcCalloutTopics

                Case enumStepperStateMachine.ssm_4_ProcCalloutTopics
                    If Not Me.f_PushSubTopic(o_Item, o_Item.Topic.CalloutTopics(True)) Then
                        o_Item.NextStep = enumStepperStateMachine.ssm_4_CheckSubtopics
                    End If

                Case enumStepperStateMachine.ssm_4_CheckSubtopics
                    o_Item.Counter1 = 0
                    o_Item.NextStep = enumStepperStateMachine.ssm_4_ProcSubtopics

                Case enumStepperStateMachine.ssm_4_ProcSubtopics
                    If Not Me.f_PushSubTopic(o_Item, o_Item.Topic.SubTopics(True)) Then
                        o_Item.NextStep = enumStepperStateMachine.ssm_4_UpdateTopic
                    End If

                Case enumStepperStateMachine.ssm_4_UpdateTopic
                    o_Item.NextStep = enumStepperStateMachine.ssm_4_FinishTopic
                    If Not Me.f_UpdateTopic(o_Item) Then
                        ' Cancelled in the overwrite prompt: the rest of the pass is dropped.
                        Me.o__SetStack.Flush()
                        Me.o__SetStack.Item().NextStep = enumStepperStateMachine.ssm_0_AbortPass
                    End If
                    Delta = enumStepperEndingCodes.sec_Changed

                Case enumStepperStateMachine.ssm_4_FinishTopic
                    Me.p_FinishTopic(o_Item)

            End Select

        Catch ex As Exception
            p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, f_GetExceptionText(ex, "clsStepper.Delta(Catch) = "))
            Delta = Me.f_EndPass(enumStepperEndingCodes.sec_Aborted)
        End Try

        Me.e__EndingCode = Delta

    End Function
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Private Function f_StartPass(ByVal o_Item As clsSetData, ByVal b_ProgressBar As Boolean) As enumStepperEndingCodes

        ' Going idle only takes the map's entries off the hot list.
        o_Item.NextStep = enumStepperStateMachine.ssm_1_ProcTopic
        If f_PersistentStatus(Me.e__TargetStatus) = clsMap.enumIndexingStatus.ixs_Idle Then
            Me.o__Map.HotList.Clear()
            Return enumStepperEndingCodes.sec_Changed
        End If

        ' A transition or a cycle indexes the whole map afresh. A pass in Auto mode takes in the
        ' topics of the change pool only (clsMap.ContainsDirtyTopic).
        If Not Me.o__Map.AutoMode Then
            Me.o__Map.ReloadMarkers()
            If Me.b__UpdateActiveLegends Then Me.o__Map.UpdateGroupLegends()
        End If
        Me.e__OverwritePermission = enumExtendedBoolean.exb_Neither
        If b_ProgressBar Then
            Me.o__Map.SetProgressBar(f_Format(My.Resources.MmPowerMarkersAddin.T_frmProgress_Body), _
                                     o_Item.Topic.Document.Range(Interop.MmRange.mmRangeAllTopics, True).Count)
            Utilities.o_HotListPane.UpdateTreeView()
        End If

        Me.o__SetStack.Push(o_Item.Topic, enumStepperStateMachine.ssm_4_CheckFloatingTopics)
        Return enumStepperEndingCodes.sec_Changed

    End Function
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Private Function f_EndPass(ByVal e_EndingCode As enumStepperEndingCodes) As enumStepperEndingCodes

        ' Only the topic events that Launch suspended are restored.
        If Me.b__RestoreTopicEvents Then
            Events.p_RestoreTopicEvents(Me.b__RestoreTopicEvents)
            Me.b__RestoreTopicEvents = False
        End If
        Me.o__SetStack.Flush()
        Me.o__Map.SetProgressBar("", 0)
        Me.o__Map.ContainsDirtyTopic = False
        Me.DeltaBatchSize = N_NormalDeltaBatch

        ' An aborted pass ends the transition too. A map that has settled meanwhile (Auto switched
        ' to Active by the options) keeps its status: assigning Auto to it would start Auto afresh.
        If Not Me.o__Map.TransitionComplete Then Me.o__Map.IndexingStatus = f_PersistentStatus(Me.e__TargetStatus)
        Utilities.o_HotListPane.UpdateMenuStrip()
        Utilities.o_HotListPane.UpdateTreeView()
        Return e_EndingCode

    End Function
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Private Function f_PushSubTopic(ByVal o_Item As clsSetData, ByVal o_Topics As IEnumerable) As Boolean

        ' Counter1 counts the topics of this collection taken so far. Filtered topics, with all
        ' below them, stay out unless the map includes them.
        Dim i_Skip As Integer = o_Item.Counter1

        For Each m_Topic As Interop.Topic In o_Topics
            If i_Skip = 0 Then
                o_Item.Counter1 += 1
                If f_IsTopicInScope(m_Topic) AndAlso _
                    (Not m_Topic.Filtered OrElse Me.o__MapMarkerSet.IncludeFiltered(False)) Then
                    Me.o__SetStack.Push(m_Topic, enumStepperStateMachine.ssm_4_CheckFloatingTopics)
                End If
                Return True
            End If
            i_Skip -= 1
        Next

        Return False

    End Function
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Private Function f_UpdateTopic(ByVal o_Item As clsSetData) As Boolean

        Dim o_Topic As New clsTopicWrapper(o_Item.Topic, Me.o__Map.HideCompleted)
        Dim o_SigList As New clsSignatureList(o_Item.Topic)
        Dim o_Local As New clsIntLists(Me.o__MapMarkerSet)
        Dim o_Auto As New clsIntLists(Me.o__MapMarkerSet)
        Dim b_Continue As Boolean = True

        ' The central topic takes nothing from its subtopics unless the map rolls up to it.
        If o_Item.Topic.IsCentralTopic And Not Me.o__MapMarkerSet.RollupCT(False) Then o_Item.SubLists.Clear()

        ' The topic's auto markers go on it as its own (primary topic); then each group's
        ' behaviour decides what it takes from its subtopics.
        Me.o__MapMarkerSet.GetMarkers(o_Topic, o_Local, o_Auto)
        For i_Group As Integer = 0 To Me.o__MapMarkerSet.Count - 1
            b_Continue = Me.o__MapMarkerSet(i_Group).SetExheritedMarkers(Me.e__OverwritePermission, o_Topic, o_SigList, o_Local, o_Auto, True) _
                AndAlso Me.o__MapMarkerSet(i_Group).SetExheritedMarkers(Me.e__OverwritePermission, o_Topic, o_SigList, o_Local, o_Item.SubLists, False)
            If Not b_Continue Then Exit For
        Next

        If b_Continue Then
            ' Markers signed on an earlier pass that no longer apply come off the topic.
            Me.o__MapMarkerSet.RemoveSignedMarkers(o_Topic, o_SigList, o_Local, True)
            o_SigList.Save()

            o_Local.Import(o_Auto, True)
            Me.o__MapMarkerSet.RefreshTopicOnHotList(o_Topic, Me.o__Map.HotList, o_SigList, o_Local, o_Item.SubLists)
            Me.o__Map.ClearChangedTopic(o_Item.Topic)
            Me.o__Map.BumpProgressBar()
        Else
            ' Cancelled in the overwrite prompt: the roll-ups set on the topic so far stay signed.
            o_SigList.Save()
        End If

        o_Auto.Destroy()
        o_Local.Destroy()
        o_SigList.Destroy()
        o_Topic.Destroy()
        Return b_Continue

    End Function
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Private Sub p_FinishTopic(ByVal o_Item As clsSetData)

        ' What the topic holds now, its own markers and those set on it, goes up to its parent.
        Dim o_Topic As New clsTopicWrapper(o_Item.Topic, Me.o__Map.HideCompleted)
        Dim o_Lists As New clsIntLists(Me.o__MapMarkerSet)

        Me.o__MapMarkerSet.GetMarkers(o_Topic, o_Lists, Nothing)
        Me.o__SetStack.Pop()
        If Me.o__SetStack.Item().SubLists IsNot Nothing Then Me.o__SetStack.Item().SubLists.Import(o_Lists, False)

        o_Lists.Destroy()
        o_Topic.Destroy()

    End Sub
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Private Shared Function f_FloatingTopics(ByVal m_Document As Interop.Document) As List(Of Interop.Topic)

        f_FloatingTopics = New List(Of Interop.Topic)
        For Each m_Topic As Interop.Topic In m_Document.Range(Interop.MmRange.mmRangeAllTopics, True)
            If m_Topic.IsFloatingTopic Then f_FloatingTopics.Add(m_Topic)
        Next

    End Function
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Private Shared Function f_PersistentStatus(ByVal e_Status As clsMap.enumIndexingStatus) As clsMap.enumIndexingStatus

        ' The transitional statuses are numbered just below the persistent one they lead to.
        Select Case e_Status
            Case Is <= clsMap.enumIndexingStatus.ixs_Idle : Return clsMap.enumIndexingStatus.ixs_Idle
            Case Is <= clsMap.enumIndexingStatus.ixs_Active : Return clsMap.enumIndexingStatus.ixs_Active
            Case Else : Return clsMap.enumIndexingStatus.ixs_Auto
        End Select

    End Function
    '------------------------------------------------------------------------------

End Class
