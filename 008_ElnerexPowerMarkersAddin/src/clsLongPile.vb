' Keeps a list of distinct Long values in insertion order. Storage is a zero-based array grown by
' one slot per new value, while Item and the scan loop count from 1 to Count. Add checks
' f_Contains first, so a repeated value is ignored and Add returns 0 instead of 1. New calls
' Destroy, so the array starts as Nothing.
Option Strict On
Option Explicit On

imports mm=Elnerex.MindManager.Interop

Friend Class clsLongPile
REM ------------------------------------------------------------------------------
REM Member vars
REM ------------------------------------------------------------------------------
Private j__Longs() As Long
Private i__Count As Integer = 0

REM ------------------------------------------------------------------------------
Friend Sub New()
  REM initialise
  Destroy()
End Sub

REM ------------------------------------------------------------------------------
REM clean up
Friend Sub Destroy()
  j__Longs = Nothing
  i__Count = 0
End Sub

REM ------------------------------------------------------------------------------
Friend ReadOnly Property Count() As Integer
  Get
    Count = i__Count
  End Get
End Property

REM ------------------------------------------------------------------------------
Friend ReadOnly Property Item(ByVal i_Index As Integer) As Long
  Get
    ' Assigning Nothing to a Long yields 0, so an index outside 1..Count returns 0, just like a
    ' stored 0.
    Item = Nothing
    If i_Index > 0 And i_Index <= i__Count Then
      Item = j__Longs(i_Index-1)
    End If
  End Get
End Property

REM ------------------------------------------------------------------------------
Friend Function Add(ByVal j_Item As Long) As Integer
  REM Add a long to the pile
  REM Returns no of insertions
  Add = 0
  If f_Contains(j_Item) = False Then
    ' With 3 items, ReDim to upper bound 3 gives slots 0..3, and the new value lands in slot 3.
    ReDim Preserve j__Longs(i__Count)
    j__Longs(i__Count) = j_Item
    i__Count += 1
    Add += 1
  End If
End Function

REM ------------------------------------------------------------------------------
Friend Function Contains(ByVal j_Item As Long) As Boolean
  Contains = f_Contains(j_Item)
End Function

REM ------------------------------------------------------------------------------
REM Private methods
REM ------------------------------------------------------------------------------
Private Function f_Contains(ByVal j_Item As Long) As Boolean
  f_Contains = False
  ' When Count is 0 the loop body never runs, so the array being Nothing is harmless.
  For i_Cycle As Integer = 1 To i__Count 
    If j__Longs(i_Cycle-1) = j_Item Then
      f_Contains = True
      Exit Function
    End If
  Next
End Function
End Class
