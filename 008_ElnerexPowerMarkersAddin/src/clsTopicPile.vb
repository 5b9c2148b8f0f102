Option Strict On
Option Explicit On

imports mm=Elnerex.MindManager.Interop

''' <summary>
''' Holds topics by reference. Removed slots stay in place as Nothing and are reused later, so
''' i__Alloc counts slots, not topics, and order is not kept.
''' </summary>
Friend Class clsTopicPile
REM ------------------------------------------------------------------------------
REM Member vars
REM ------------------------------------------------------------------------------
Private m__Topics() As mm.Topic
Private i__Alloc As Integer = 0

REM ------------------------------------------------------------------------------
Friend Sub New()
  RemoveAll()
End Sub

REM ------------------------------------------------------------------------------
REM Remove topic
Friend Sub Remove(ByVal m_Topic As mm.Topic)
  Dim i_Index As Integer = f_Contains(m_Topic)
  If i_Index >= 0 Then
    f_Remove(i_Index)
  End If
End Sub

REM ------------------------------------------------------------------------------
REM Remove all
Friend Sub RemoveAll()
  ' Each slot is cleared first, then the array is dropped and the slot count reset to zero.
  For i_Cycle As Integer = 0 To i__Alloc -1
    f_Remove(i_Cycle)
  Next
  m__Topics = Nothing
  i__Alloc = 0
End Sub


REM ------------------------------------------------------------------------------
REM Add topic to pile
REM Returns zero if failed or duplicate, 1 if added
Friend Function Add(ByVal m_Topic As mm.Topic) As Integer
  ' Passing Nothing matches the first empty slot if there is one, and then nothing is added.
  Add = 0
  REM dup already in pile? 
  If f_Contains(m_Topic) >= 0 Then
    REM already there
    Exit Function
  End If
  REM not in pile, find space and add if permitted
  Dim i_NextFree As Integer = f_NextFree()
  ' f_NextFree hands back either the first empty slot or a newly added one.
  m__Topics(i_NextFree) = m_Topic
  Add += 1
End Function

REM ------------------------------------------------------------------------------
REM Does topic exist in pile?
REM Returns True if so
Friend Function Contains(ByVal m_Topic As mm.Topic) As Boolean
  Contains = (f_Contains(m_Topic) >= 0)
End Function

REM ------------------------------------------------------------------------------
Friend Sub Dump( _
  ByVal s_Caption As String)
REM Display contents in debug window
  Dim s_Dump As String = ""
  s_Dump &= vbCrLf + "------------------------"
  s_Dump &= vbCrLf + s_Caption + " clsTopicPile{}"
  ' Empty slots are counted in this figure but are not listed.
  s_Dump &= vbCrLf + i__Alloc.ToString + " slots allocated"
  For i_Cycle As Integer = 0 To i__Alloc -1
    If m__Topics(i_Cycle) IsNot Nothing _
      Then s_Dump &= vbCrLf + _
        f_Quote(f_CleanTopicText(m__Topics(i_Cycle).Text),"") 
  Next
  s_Dump &= vbCrLf + "------------------------"
  p_Trace(clsTracePane.enumTraceLevel.trl_Debug, s_Dump, False)
End Sub

REM ------------------------------------------------------------------------------
Friend Sub Destroy()
  RemoveAll()
End Sub

REM ------------------------------------------------------------------------------
REM Private methods
REM ------------------------------------------------------------------------------
Private Sub f_Remove(ByVal i_Index As Integer)
REM Assumes we're conscious of it already
  If i_Index >= 0 Then
    ' Clearing the slot leaves its position and i__Alloc unchanged, so the slot can be reused.
    If m__Topics(i_Index) IsNot Nothing Then 
      m__Topics(i_Index) = Nothing
    End If
  End If
End Sub

REM ------------------------------------------------------------------------------
REM generate next available slot available either by creating it or reusing free
REM space
Private Function f_NextFree() As Integer
  Dim i_Free As Integer = -1
  REM first look for free space
  For i_Cycle As Integer = 0 To i__Alloc -1
    REM already allocated but free?
    If m__Topics(i_Cycle) Is Nothing Then
      REM we'll use this space
      i_Free = i_Cycle
      Exit For
    End If
  Next
  REM no free space or array not sized, if required extend array &  add
  If i_Free < 0 Then
    REM no free space, extend array
    ReDim Preserve m__Topics(i__Alloc+0)
    ' ReDim to i__Alloc gives i__Alloc+1 elements, so the new slot's index is the old i__Alloc.
    i_Free = i__Alloc
    i__Alloc += 1
  End If
  REM return next available free space
  f_NextFree = i_Free
End Function

REM ------------------------------------------------------------------------------
Private Function f_Contains(ByVal m_Topic As mm.Topic) As Integer
REM return index or -1
REM remember, we allow empty slots in m__Topics()
  f_Contains = -1
  For i_Cycle As Integer = 0 To i__Alloc -1
    ' Topics are compared by object identity, not by text.
    If m__Topics(i_Cycle) Is m_Topic Then
      REM found it
      f_Contains = i_Cycle
      Exit Function
    End If
  Next
End Function

End Class
