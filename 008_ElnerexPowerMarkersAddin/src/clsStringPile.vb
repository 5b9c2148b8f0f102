' Keeps a list of distinct strings in insertion order. Storage is a zero-based array grown one
' slot per Add, and Item reads it by indexes 1 to Count. Add is refused with a return of 0
' whenever f_Contains already finds an equal string.
Option Strict On
Option Explicit On

imports mm=Elnerex.MindManager.Interop

Friend Class clsStringPile
REM ------------------------------------------------------------------------------
REM Member vars
REM ------------------------------------------------------------------------------
Private s__Strings() As String = {""}
Private i__Count As Integer = 0


REM ------------------------------------------------------------------------------
Friend Sub New()
  REM initialise
  Destroy()
End Sub

REM ------------------------------------------------------------------------------
REM clean up
Friend Sub Destroy()
  s__Strings = Nothing
  i__Count = 0
End Sub

REM ------------------------------------------------------------------------------
Friend ReadOnly Property Count() As Integer
  Get
    Count = i__Count
  End Get
End Property

REM ------------------------------------------------------------------------------
Friend ReadOnly Property Item(ByVal i_Index As Integer) As String
  Get
    ' An index outside 1..Count returns an empty string, just like a stored empty string.
    Item = ""
    If i_Index > 0 And i_Index <= i__Count Then
      Item = s__Strings(i_Index-1)
    End If
  End Get
End Property

REM ------------------------------------------------------------------------------
Friend Function Add(ByVal s_Item As String) As Integer
  REM Add a string to the pile
  REM Returns no of insertions
  Add = 0
  If f_Contains(s_Item) = False Then
    ReDim Preserve s__Strings(i__Count)
    s__Strings(i__Count) = s_Item
    i__Count += 1
    Add += 1
  End If
End Function

REM ------------------------------------------------------------------------------
Friend Function Contains(ByVal s_Item As String) As Boolean
  Contains = f_Contains(s_Item)
End Function

REM ------------------------------------------------------------------------------
REM Private methods
REM ------------------------------------------------------------------------------
Private Function f_Contains(ByRef s_Item As String) As Boolean
  f_Contains = False
  For i_Cycle As Integer = 1 To i__Count 
    ' VB's string = treats Nothing and "" as equal, so once either is stored the other is refused
    ' as a duplicate.
    If s__Strings(i_Cycle-1) = s_Item Then
      f_Contains = True
      Exit Function
    End If
  Next
End Function
End Class
