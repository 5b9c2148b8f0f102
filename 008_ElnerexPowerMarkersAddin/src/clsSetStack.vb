Option Strict On
Option Explicit On

imports mm=Elnerex.MindManager.Interop

''' <summary>
''' Stack of clsSetData items. Index 0 holds the base item that Flush creates.
''' </summary>
Friend Class clsSetStack

REM ------------------------------------------------------------------------------
REM Member vars
REM ------------------------------------------------------------------------------
Private Const N_AllocSize As Integer = 10
Private o__Items() As clsSetData
Private i__Top As Integer
Private i__Size As Integer

REM ------------------------------------------------------------------------------
Friend Sub New()
  Flush()
End Sub

REM ------------------------------------------------------------------------------
Friend ReadOnly Property IsEmpty() As Boolean
  Get
    ' Top at 0 still counts as empty, so Pop never removes the base item.
    IsEmpty = (i__Top <= 0)
  End Get
End Property

REM ------------------------------------------------------------------------------
Friend ReadOnly Property Item(Optional ByVal i_RelativeIndex As Int32 = 0) _
  As clsSetData
  Get
    ' Item(0) is the top and negative values reach further down. A positive value, or one below
    ' the bottom, returns the top.
    If i_RelativeIndex <= 0 And i__Top + i_RelativeIndex >= 0 Then
      Item = o__Items(i__Top + i_RelativeIndex)
    Else
      Item = o__Items(i__Top)
    End If
  End Get
End Property

REM ------------------------------------------------------------------------------
Friend Sub Push(Optional ByVal m_Topic As mm.Topic = Nothing, _
  Optional ByVal e_NextStep As clsStepper.enumStepperStateMachine _
    = clsStepper.enumStepperStateMachine.ssm_0_None)
REM load new item on stack
  If i__Top >= i__Size - 1 Then
    REM need to resize for extra topic
    ReDim Preserve o__Items(i__Size+N_AllocSize-1)
    ' The array grows in steps of N_AllocSize. Example: after Destroy, with size 0 and top -1, the
    ' first Push makes slots 0 to 9 and size 10.
    i__Size += N_AllocSize       
  End If
  REM expand array by one
  i__Top += 1
  REM wipe previous item if existing
  p_DestroyItem(o__Items(i__Top))
  REM add new empty item
  o__Items(i__Top) = New clsSetData(m_Topic, e_NextStep)
End Sub

REM ------------------------------------------------------------------------------
REM remove item from stack 
Friend Function Pop() As Boolean
  Pop = False
  If IsEmpty = False Then
    REM wipe contents of stack
    o__Items(i__Top) = Nothing
    REM compress
    i__Top -= 1
    Pop = True
  End If
End Function

REM ------------------------------------------------------------------------------
REM load stack with new head
Friend Sub Flush()     
  ' Destroy leaves top at -1, so the following Push places the base item at index 0.
  Destroy()
  REM add new empty item
  Push()
  REM reset new item to defaults
  o__Items(i__Top) = New clsSetData(Nothing, clsStepper.enumStepperStateMachine.ssm_0_None)
End Sub

REM ------------------------------------------------------------------------------
REM delete current item on stack
Private Sub p_DestroyItem(ByVal o_Item As clsSetData)
  If o_Item IsNot Nothing Then
    o_Item.Destroy()
    ' o_Item is passed ByVal, so this clears only the local copy and not the array slot.
    o_Item = Nothing
  End If
End Sub

REM ------------------------------------------------------------------------------
REM dump out contents of object
Friend Function Dump( _
  ByVal s_Prefix As String, _
  ByVal b_Extended As Boolean) _
    As String
  Dim s_Template0 As String = "%1%clsSetStack[] " _
    & "Size=%2% TopIndex=%3%%4%"
  Dim s_Item As String
  Dim s_Format As String = "%n%%1%Index=%2% %3%"
  Dim s_ItemTemp As String
  s_Item = ""
REM extended dump
  If b_Extended = True Then
    ' The dump lists items from the top down to the base.
    For i_Cycle As Integer = i__Top To 0 Step -1
      s_ItemTemp = o__Items(i_Cycle).Dump(s_Prefix, b_Extended)
      s_Item &= f_Format(s_Format, s_Prefix, i_Cycle.ToString, _
        s_ItemTemp, "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
    Next
  End If
  Dump = f_Format(s_Template0, s_Prefix, i__Size.ToString, i__Top.ToString, _
    s_Item, "%5%", "%6%", "%7%", "%8%", "%9%")
End Function

REM ------------------------------------------------------------------------------
REM clean up
Friend Sub Destroy()
  REM delete each item on stack
  For i_Cycle As Integer = 0 To i__Size - 1
    p_DestroyItem(o__Items(i_Cycle))
  Next
  o__Items = Nothing
  i__Size = 0
  ' Top becomes -1 so that the next Push lands on index 0.
  i__Top = i__Size - 1
End Sub
End Class
