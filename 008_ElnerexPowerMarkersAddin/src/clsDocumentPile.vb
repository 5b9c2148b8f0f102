Option Strict On
Option Explicit On

imports mm=Elnerex.MindManager.Interop

''' <summary>
''' Holds distinct documents by reference in insertion order. Item is 1-based. Remove closes the
''' gap, so positions shift.
''' </summary>
Friend Class clsDocumentPile
REM ------------------------------------------------------------------------------
REM Member vars
REM ------------------------------------------------------------------------------
Private m_Documents() As mm.Document
Private i__Count As Integer = 0

REM ------------------------------------------------------------------------------
Friend Sub New()
  REM initialise collection
  Destroy()
End Sub

REM ------------------------------------------------------------------------------
REM
Friend Sub Destroy()
  REM clean up
  For i_Cycle As Integer = 0 To i__Count - 1
    If m_Documents(i_Cycle) IsNot Nothing Then
      m_Documents(i_Cycle) = Nothing
    End If
  Next
  ' The array is dropped and the count reset, so Add rebuilds the array from scratch.
  m_Documents = Nothing
  i__Count = 0
End Sub
    
REM ------------------------------------------------------------------------------
REM
Friend ReadOnly Property Count() As Integer
  Get
    Count = i__Count
  End Get
End Property

REM ------------------------------------------------------------------------------
REM read document by index
Friend ReadOnly Property Item(ByVal i_Index As Integer) As mm.Document
  Get
    Item = Nothing
    ' Item is 1-based. An out-of-range index returns Nothing.
    If i_Index > 0 And i_Index <= i__Count Then
      Item = m_Documents(i_Index-1)
    End If
  End Get
End Property

REM ------------------------------------------------------------------------------
REM Add a document to the collection
REM Returns no of insertions
Friend Function Add(ByVal m_Item As mm.Document) As Integer
  Add = 0
  REM document already in pile? 
  Dim i_Ptr As Integer
  ' Only a document not already present, compared by reference, is added.
  If f_Contains(m_Item, i_Ptr) = False Then
    REM No, create space for it
    ReDim Preserve m_Documents(i__Count)
    REM add document to pile
    m_Documents(i__Count) = m_Item
    REM increment count. zero based pointers, one based items, remember
    i__Count += 1
    Add += 1
  End If
End Function

REM ------------------------------------------------------------------------------
REM Remove an item from the collection
Friend Function Remove(ByVal m_Item As mm.Document) As Integer
  Dim i_Ptr As Integer
  Remove = 0
  If f_Contains(m_Item, i_Ptr) Then
    REM found it
    m_Documents(i_Ptr) = Nothing
    REM compress array, note that i__Count includes recently eliminated
    REM 1-based phys to 0-based pointer to last element, remember
    For i_Cycle As Integer = i_Ptr To i__Count -2
      ' Each later document moves up one place, which keeps the remaining order.
      m_Documents(i_Cycle) = m_Documents(i_Cycle+1)
    Next
REM Nullify the last element, we've moved it up a notch already
    m_Documents(i__Count-1) = Nothing
REM maintain count
    i__Count -= 1
    REM resize array
    ReDim Preserve m_Documents(i__Count-0)
    ' The array is left with one trailing Nothing slot. Add resizes by count, so that slot is
    ' overwritten.
    Remove += 1
  End If
End Function

REM ------------------------------------------------------------------------------
REM Does document exist in pile?
Friend Function Contains(ByVal m_Item As mm.Document) As Boolean
  ' The position output is not needed here, so a literal is passed and the index is discarded.
  Contains = f_Contains(m_Item, 0)
End Function

REM ------------------------------------------------------------------------------
Private Function f_Contains( _
  ByVal m_Item As mm.Document, _
  ByRef i_Ptr As Integer) As Boolean
REM Returns index of item in pile in i_Ptr and True/False
REM purpose is checking existence rather than getting reference to object
REM Assumes -1 if not found
  i_Ptr = -1
  For i_Cycle As Integer = 0 To i__Count - 1
    If m_Documents(i_Cycle) Is m_Item Then
      REM found it
      i_Ptr = i_Cycle
      Exit For
    End If
  Next
  f_Contains = (i_Ptr >= 0)
End Function

REM ------------------------------------------------------------------------------
Friend Sub Dump(ByVal s_Caption As String)
REM Display contents in debug window
  Dim s_Dump As String = ""
  s_Dump &= vbCrLf + "------------------------"
  s_Dump &= vbCrLf + s_Caption + " clsTopicPile{}" & vbCrLf
  s_Dump &= vbCrLf + i__Count.ToString + " items"
  For i_Cycle As Integer = 0 To i__Count - 1
    ' Reading the name of a document that has since been closed can throw. The dump then records a
    ' placeholder line instead of failing.
    Try
      s_Dump &= vbCrLf + f_Quote(f_CleanTopicText(m_Documents(i_Cycle).Name),"") 
    Catch ex As Exception
      s_Dump &= vbCrLf + "Document out of scope"
    End Try
  Next
  s_Dump &= vbCrLf + "------------------------"
  p_Trace(clsTracePane.enumTraceLevel.trl_Debug, s_Dump, False)
End Sub

End Class
