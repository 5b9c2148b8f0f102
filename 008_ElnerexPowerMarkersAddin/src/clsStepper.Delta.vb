Option Explicit On

Imports Elnerex.MindManager

''' <summary>
''' The stepper's engine. Launch flushes the set stack to its base item and Delta then runs one
''' indexing pass one step at a time: the base item starts and ends the pass, and ends the map's
''' transition to the persistent status it was launched for.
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

        Me.o__Map.ReloadMarkers()
        If Me.b__UpdateActiveLegends Then Me.o__Map.UpdateGroupLegends()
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

        ' An aborted pass ends the transition too. Assigning a persistent status the map already
        ' has changes nothing.
        Me.e__EndingCode = e_EndingCode
        Me.o__Map.IndexingStatus = f_PersistentStatus(Me.e__TargetStatus)
        Utilities.o_HotListPane.UpdateTreeView()
        Return e_EndingCode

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
