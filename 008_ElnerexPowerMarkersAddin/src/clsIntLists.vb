' Keeps one integer list per entry of a marker set, where each list's insertion rules come from
' that entry's group. clsIntLists builds its children on Reload and passes itself as their parent.
' Any child that becomes non-empty then marks the whole collection non-empty, and only Clear,
' Reload or Destroy reset that flag. Import copies values list by list between two collections of
' equal size. Dump renders the collection as text, listing every child when extended and otherwise
' only the non-empty ones.
Option Explicit On
Friend Class clsIntList
   ''' <summary>
   ''' Back-reference used only by the IsEmpty setter; Destroy sets it to Nothing so later changes
   ''' no longer reach the collection.
   ''' </summary>
   Private o__Parent As clsIntLists
   ''' <summary>
   ''' Sized exactly to i__Count and Nothing when the count is zero, so every loop is bounded by
   ''' i__Count rather than by the array's length.
   ''' </summary>
   Private i__IndicesArray() As Integer
   Private i__Count As Integer = 0
   Private b__IsEmpty As Boolean = True
   Private b__IsMutex As Boolean = False
   ''' <summary>
   ''' Selects the insertion rule used by Add; it is replaced by the group's setting when a group is
   ''' supplied.
   ''' </summary>
   Private e__Behaviour As Utilities.enumManagedBehaviour = Utilities.enumManagedBehaviour.mgb_Combining '// Default behaviour

   Friend Sub New(ByVal o_Parent As clsIntLists, ByVal o_Group As clsMarkerGroup)
      MyBase.New()
      o__Parent = o_Parent
      ' Clear runs before the group settings are read; its IsEmpty = True is not forwarded,
      ' because only a False value reaches the parent.
      Clear()

      If o_Group IsNot Nothing Then
         b__IsMutex = o_Group.IsMutex(False)
         e__Behaviour = o_Group.Behaviour
      End If
   End Sub

   Friend Sub Clear()
      i__Count = 0
      i__IndicesArray = Nothing
      Me.IsEmpty = True
   End Sub

   ''' <summary>
   ''' Passes the arguments in swapped order so Array.Sort yields descending order; for example
   ''' 3,9,5 becomes 9,5,3, since boxed integers fall back to their own numeric comparison.
   ''' </summary>
   Private Class clsReverseSorter
      Implements IComparer

      Public Function Compare(ByVal o_X As Object, ByVal o_Y As Object) As Integer Implements IComparer.Compare
         Dim o_ComparerObject As New CaseInsensitiveComparer

         Return o_ComparerObject.Compare(o_Y, o_X)
      End Function
   End Class

#Region " Properties "
   Friend ReadOnly Property Count() As Integer
      Get
         Return i__Count
      End Get
   End Property
   ''' <summary>
   ''' An index outside 0..Count-1 returns N_NoIndex on read and is ignored on write; writes bypass
   ''' Add, so they skip the duplicate check and re-sorting.
   ''' </summary>
   Default Friend Property Item(ByVal i_Index As Integer) As Integer
      Get
         If (i_Index <> N_NoIndex) And (i__Count > 0) And (i_Index >= 0) And (i_Index <= i__Count - 1) Then
            Return i__IndicesArray(i_Index)
         End If
         Return N_NoIndex
      End Get
      Set(ByVal i_Value As Integer)
         If (i_Index <> N_NoIndex) And (i__Count > 0) And (i_Index >= 0) And (i_Index <= i__Count - 1) Then
            i__IndicesArray(i_Index) = i_Value
         End If
      End Set
   End Property
   ''' <summary>
   ''' For a mutex list with b_ObserveMutex set, only the source's first value is kept, replacing
   ''' the current contents, and an empty source changes nothing. Otherwise every value goes through
   ''' Add, so this list's behaviour decides duplicates and order; for example, importing 4,2 into
   ''' an OrderForwards list holding 3 gives 2,3,4.
   ''' </summary>
   Friend Sub Import(ByVal o_List As clsIntList, ByVal b_ObserveMutex As Boolean)
      If b_ObserveMutex And b__IsMutex Then
         If o_List.Count >= 1 Then
            Clear()
            Add(o_List(0))
         End If
      Else
         For i As Integer = 0 To o_List.Count - 1
            Add(o_List(i))
         Next i
      End If
   End Sub

   ''' <summary>
   ''' Only False is pushed to the parent; True is not, because sibling lists may still hold values.
   ''' </summary>
   Friend Property IsEmpty() As Boolean
      Get
         Return b__IsEmpty
      End Get
      Set(ByVal b_Value As Boolean)
         b__IsEmpty = b_Value
         If Not b__IsEmpty Then
            If o__Parent IsNot Nothing Then
               o__Parent.IsEmpty = False
            End If
         End If
      End Set
   End Property
#End Region

   ''' <summary>
   ''' Linear scan over the used part of the array, so each Add costs time proportional to the
   ''' count.
   ''' </summary>
   Friend ReadOnly Property Contains(ByVal i_Value As Integer) As Boolean
      Get
         Dim b_Found As Boolean = False

         For i As Integer = 0 To i__Count - 1
            If i__IndicesArray(i) = i_Value Then
               b_Found = True
               Exit For
            End If
         Next i
         Return b_Found
      End Get
   End Property

   Friend Sub Add(ByVal i_Value As Integer)
      ' N_NoIndex is never stored through Add.
      If i_Value <> N_NoIndex Then
         Select Case e__Behaviour
            Case Utilities.enumManagedBehaviour.mgb_HotListOnly, Utilities.enumManagedBehaviour.mgb_Combining
               If Contains(i_Value) Then Exit Sub
               i__Count += 1
               ReDim Preserve i__IndicesArray(i__Count - 1)
               i__IndicesArray(i__Count - 1) = i_Value
               IsEmpty = False

            Case Utilities.enumManagedBehaviour.mgb_OrderForwards, Utilities.enumManagedBehaviour.mgb_OrderReverse
               If Contains(i_Value) Then Exit Sub
               i__Count += 1
               ReDim Preserve i__IndicesArray(i__Count - 1)
               i__IndicesArray(i__Count - 1) = i_Value
               IsEmpty = False
               ' The whole array is re-sorted after every append, so the list stays ordered after
               ' each insertion.
               If i__Count > 1 Then '// Arrays must contain more than one item to be sorted
                  If e__Behaviour = Utilities.enumManagedBehaviour.mgb_OrderForwards Then
                     Array.Sort(i__IndicesArray)
                  Else
                     Dim o_ReverseSorter As New clsReverseSorter
                     Array.Sort(i__IndicesArray, o_ReverseSorter)
                     o_ReverseSorter = Nothing
                  End If
               End If

            ' Duplicates are kept here, so adding 7 twice gives a count of 2.
            Case Utilities.enumManagedBehaviour.mgb_Averaging
               '// Allow duplicates
               i__Count += 1
               ReDim Preserve i__IndicesArray(i__Count - 1)
               i__IndicesArray(i__Count - 1) = i_Value
               IsEmpty = False
         End Select
      End If
   End Sub

   ''' <summary>
   ''' Only the first matching value is removed, and later elements shift left by one; for example,
   ''' removing 5 from 5,8,5 leaves 8,5.
   ''' </summary>
   Friend Sub Remove(ByVal i_Value As Integer)
      If i_Value <> N_NoIndex Then
         For i As Integer = 0 To i__Count - 1
            If i__IndicesArray(i) = i_Value Then
               For j As Integer = i To i__Count - 2
                  i__IndicesArray(j) = i__IndicesArray(j + 1)
               Next j
               i__Count -= 1
               If i__Count = 0 Then
                  i__IndicesArray = Nothing
                  ' The parent's flag is left as it is, because it is not recomputed from the
                  ' other children.
                  IsEmpty = True
               Else
                  ReDim Preserve i__IndicesArray(i__Count - 1)
               End If
               Exit For
            End If
         Next i
      End If
   End Sub

   Friend Sub Destroy()
      If o__Parent IsNot Nothing Then
         o__Parent = Nothing
      End If
   End Sub

   Friend Function Dump(ByVal s_Prefix As String, ByVal b_Extended As Boolean) As String
      Dim s_Format As String = "%1%clsIndexList[IsEmpty=%2% Count=%3%%4%]"
      Dim s_ListValues As String = " List=%1%"
      Dim s_List As String = ""

      ' With no values the List part is dropped entirely, and N_NoIndex entries appear as Nan.
      Select Case i__Count
         Case 0
            s_ListValues = ""
         Case Else
            For i As Integer = 0 To i__Count - 1
               If s_List.Length > 0 Then s_List = s_List & ","
               If i__IndicesArray(i) = N_NoIndex Then
                  s_List = s_List & "Nan"
               Else
                  s_List = s_List & i__IndicesArray(i).ToString
               End If
            Next i
            s_ListValues = Utilities.f_Format(s_ListValues, Utilities.f_Quote(s_List, ""), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
      End Select

      Return Utilities.f_Format(s_Format, s_Prefix, Utilities.f_Quote(Me.IsEmpty.ToString, ""), Utilities.f_Quote(i__Count.ToString, ""), s_ListValues, "%5%", "%6%", "%7%", "%8%", "%9%")
   End Function

End Class

Friend Class clsIntLists

   Private o__IndexLists() As clsIntList
   Private i__Count As Integer = 0
   Private b__IsEmpty As Boolean = True

   Friend Sub New(ByVal o_Markerset As clsMapMarkerSet)
      MyBase.New()
      Reload(o_Markerset)
   End Sub

   ''' <summary>
   ''' Destroy runs first so the old children are detached; a Nothing or empty marker set leaves the
   ''' collection with a count of zero.
   ''' </summary>
   Friend Sub Reload(ByVal o_Markerset As clsMapMarkerSet)
      Destroy()

      If o_Markerset IsNot Nothing Then
         If o_Markerset.Count > 0 Then
            i__Count = o_Markerset.Count
            ReDim o__IndexLists(i__Count - 1)

            For i As Integer = 0 To i__Count - 1
               o__IndexLists(i) = New clsIntList(Me, o_Markerset(i))
            Next i

            ' Resets both the children and the collection flag after construction.
            Clear()
         End If
      End If
   End Sub

   Friend Sub Clear()
      For i As Integer = 0 To i__Count - 1
         o__IndexLists(i).Clear()
      Next i
      b__IsEmpty = True
   End Sub

   Friend ReadOnly Property Count() As Integer
      Get
         Return i__Count
      End Get
   End Property
   Default Friend ReadOnly Property Item(ByVal i_Index As Integer) As clsIntList
      Get
         ' Returns Nothing for an index outside 0..Count-1, so callers such as Import rely on the
         ' counts matching.
         If (i_Index <> N_NoIndex) And (i_Index >= 0) And (i_Index <= i__Count - 1) Then
            Return o__IndexLists(i_Index)
         End If
         Return Nothing
      End Get
   End Property

   Friend Property IsEmpty() As Boolean
      Get
         Return b__IsEmpty
      End Get
      Set(ByVal b_Value As Boolean)
         b__IsEmpty = b_Value
      End Set
   End Property

   Friend Sub Import(ByVal o_ImportLists As clsIntLists, ByVal b_ObserveMutex As Boolean)
      ' Lists are paired by position; when the counts differ nothing is imported and no error is
      ' raised.
      If i__Count = o_ImportLists.Count Then '// Others can't be imported.
         For i As Integer = 0 To i__Count - 1
            Item(i).Import(o_ImportLists(i), b_ObserveMutex)
         Next i
      End If
   End Sub

   Friend Function Dump(ByVal s_Prefix As String, ByVal b_Extended As Boolean) As String
      Dim s_Dump As String = s_Prefix
      Dim s_Format As String = "%1%clsIntLists() %2% lists"
      Dim s_SubFormat As String = "%n%clsIndexLists(%1%) = %2%"

      s_Dump = Utilities.f_Format(s_Format, s_Prefix, i__Count.ToString, "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

      For i As Integer = 0 To i__Count - 1
         ' Unless extended, empty lists are left out of the output.
         If b_Extended Or Not o__IndexLists(i).IsEmpty Then
            s_Dump = s_Dump & Utilities.f_Format(s_SubFormat, i.ToString, o__IndexLists(i).Dump(s_Prefix, b_Extended), "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
         End If
      Next i

      Return s_Dump
   End Function

   ''' <summary>
   ''' Detaches each child before releasing the array, then resets the count and the empty flag.
   ''' </summary>
   Friend Sub Destroy()
      For i As Integer = 0 To i__Count - 1
         o__IndexLists(i).Destroy()
         o__IndexLists(i) = Nothing
      Next i
      o__IndexLists = Nothing
      i__Count = 0
      b__IsEmpty = True
   End Sub
End Class
