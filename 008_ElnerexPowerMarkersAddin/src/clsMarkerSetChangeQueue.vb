' Queues marker-set change notifications so they can be handled later rather than as they arrive.
' Push adds a notification unless an identical one is already waiting. It stores the entry in a
' reusable slot of a growable array. Slots are chained by index into a first-in first-out list
' whose head and tail are tracked separately. Pop hands back the oldest entry through its ByRef
' arguments and frees its slot, FlushAll empties every slot at once, and Destroy flushes before
' dropping the owning set reference.
Option Explicit On
Option Strict On

Imports Elnerex.MindManager.Interop

''' <summary>
''' Helper to hold a set of notifications from Mindmanager which will be released when convenient but certainly not synchronously
''' </summary>
Friend Class clsMarkerSetChangeQueue
  ''' <summary>
  ''' Kinds of change an entry can carry; msn_None is the first member and therefore the enum's
  ''' default value.
  ''' </summary>
  Friend Enum enumMarkerSetChanges
    msn_None
    msn_GroupDeleted
    msn_GroupAdded
    msn_GroupModified
    msn_MarkerDeleted
    msn_MarkerAdded
    msn_MarkerModified
  End Enum

#Region " Constructor / Destructor "
  ''' <summary>
  ''' Owning marker set, held from construction until Destroy clears it.
  ''' </summary>
  Private o__MapMarkerSet As clsMapMarkerSet
  Friend Sub New(ByVal o_MapMarkerSet As clsMapMarkerSet)
    MyBase.New()
    o__MapMarkerSet = o_MapMarkerSet
  End Sub
  ''' <summary>
  ''' Flushing first makes every slot drop its group and marker references before the owner
  ''' reference is released.
  ''' </summary>
  Friend Sub Destroy()
    ' ----- before release
    FlushAll()
    o__MapMarkerSet = Nothing
  End Sub
#End Region

#Region " Circular buffer to hold queue of added notifications "
  ''' <summary>
  ''' One slot of the queue. b__IsEmpty marks the slot as free for reuse, and i__NextItem holds the
  ''' array index of the next queued slot, or -1 at the tail, so queue order lives in these links
  ''' rather than in array position.
  ''' </summary>
  Private Structure structMarkerSetNotification
    Public b__IsEmpty As Boolean
    Public i__NextItem As Integer
    Public i__Serial As Integer
    Public e__Notification As enumMarkerSetChanges
    Public o__MarkerGroup As clsMarkerGroup
    Public m__MarkerGroup As MapMarkerGroup
    Public o__Marker As clsMarker
    Public m__Marker As MapMarker
    Public s__MarkerGUID As String
    Public i__ReinstateAt As Integer
    Public s__Comment As String
  End Structure
  ''' <summary>
  ''' Number of slots in v__Items; it grows by one whenever Push finds no free slot and is never
  ''' reduced.
  ''' </summary>
  Private i__Size As Integer = 0
  Private v__Items() As structMarkerSetNotification = New structMarkerSetNotification() {}
  ''' <summary>
  ''' Tail and head indexes of the linked queue; -1 means there is no such entry.
  ''' </summary>
  Private i__LastInput As Integer = -1
  Private i__NextOutput As Integer = -1
  ''' <summary>
  ''' Occupied slot count, raised by Push and lowered by p_FlushItem; IsBusy is true while it is
  ''' above zero.
  ''' </summary>
  Private i__Count As Integer = 0
  ''' <summary>
  ''' Push increments this before storing it, so the first entry gets serial 1001.
  ''' </summary>
  Private i__Serial As Integer = 1000

  Friend Function Push(e_Notification As enumMarkerSetChanges, Optional ByVal o_MarkerGroup As clsMarkerGroup = Nothing, _
                       Optional ByVal m_MarkerGroup As MapMarkerGroup = Nothing, Optional ByVal o_Marker As clsMarker = Nothing, _
                       Optional ByVal m_Marker As MapMarker = Nothing, Optional ByVal i_ReinstateAt As Integer = -1, _
                       Optional ByVal s_Comment As String = "") As Boolean
    ' ----- return true if notification added, false if already present
    Dim i As Integer
    Dim i_Existing As Integer = -1
    ' The GUID is derived once and stored with the entry, so duplicate checks compare this string
    ' rather than the MapMarker object.
    Dim s_GUID As String = Utilities.f_GetMarkerVirtualGUID(m_Marker)

    Push = False
    ' ----- is this notification already queued?
    For i = 0 To i__Size - 1
      ' An entry counts as a duplicate when kind, wrapper objects (compared by reference) and
      ' marker GUID all match. m_MarkerGroup, i_ReinstateAt and s_Comment are ignored, so a
      ' repeated push keeps the first entry's values and its place in line.
      If Not v__Items(i).b__IsEmpty AndAlso _
         e_Notification = v__Items(i).e__Notification AndAlso _
         o_MarkerGroup Is v__Items(i).o__MarkerGroup AndAlso _
         o_Marker Is v__Items(i).o__Marker AndAlso _
         s_GUID = v__Items(i).s__MarkerGUID Then
        ' ----- yes, find existing index
        i_Existing = i
        Exit For
      End If
    Next i
    If i_Existing < 0 Then
      ' ----- assign a serial number
      i__Serial += 1
      ' ----- no, find an empty slot (should always find one)
      For i = 0 To i__Size - 1
        If v__Items(i).b__IsEmpty Then
          i_Existing = i
          Exit For
        End If
      Next i
      ' No free slot, so the array grows by one: with i__Size 0, ReDim Preserve v__Items(0)
      ' creates a one-element array and i__Size becomes 1.
      If i_Existing < 0 Then
        i_Existing = i__Size
        ReDim Preserve v__Items(i_Existing)
        i__Size += 1
      End If
      With v__Items(i_Existing)
        .b__IsEmpty = False
        .i__Serial = i__Serial
        .e__Notification = e_Notification
        .o__MarkerGroup = o_MarkerGroup
        .m__MarkerGroup = m_MarkerGroup
        .o__Marker = o_Marker
        .m__Marker = m_Marker
        .s__MarkerGUID = s_GUID
        .i__ReinstateAt = i_ReinstateAt
        .s__Comment = s_Comment
        .i__NextItem = -1
      End With
      ' Links the previous tail to the new slot and makes the new slot the tail; if the queue had
      ' no head, this entry also becomes the head.
      If i__LastInput >= 0 Then
        v__Items(i__LastInput).i__NextItem = i_Existing
      End If
      i__LastInput = i_Existing
      If i__NextOutput < 0 Then
        i__NextOutput = i_Existing
      End If
      i__Count += 1
      Push = True
    End If
  End Function

  Friend ReadOnly Property IsBusy As Boolean
    Get
      Return i__Count > 0
    End Get
  End Property

  ''' <summary>
  ''' Returns False and leaves every ByRef argument untouched when nothing is queued. Otherwise it
  ''' copies the head entry out, advances the head along its link and frees the slot.
  ''' </summary>
  Friend Function Pop(ByRef e_Notification As enumMarkerSetChanges, ByRef o_MarkerGroup As clsMarkerGroup, _
                      ByRef m_MarkerGroup As MapMarkerGroup, ByRef o_Marker As clsMarker, _
                      ByRef m_Marker As MapMarker, ByRef s_MarkerGUID As String, ByRef i_ReinstateAt As Integer) _
                      As Boolean
    ' ----- get next notification in queue
    Dim i_Current As Integer
    Dim s_Comment As String
    Dim i_Serial As Integer

    Pop = False
    If i__Count > 0 Then
      i_Current = i__NextOutput
      s_Comment = ""
      i_Serial = 0
      If i_Current >= 0 Then
        With v__Items(i_Current)
          If Not .b__IsEmpty Then
            i_Serial = .i__Serial
            e_Notification = .e__Notification
            o_MarkerGroup = .o__MarkerGroup
            m_MarkerGroup = .m__MarkerGroup
            o_Marker = .o__Marker
            m_Marker = .m__Marker
            s_MarkerGUID = .s__MarkerGUID
            i_ReinstateAt = .i__ReinstateAt
            s_Comment = .s__Comment

            ' The head must move on before the slot is flushed, because flushing resets
            ' i__NextItem to -1 and the link would be lost.
            i__NextOutput = .i__NextItem
            Pop = True
          End If
        End With
        ' ----- tidy up
        p_FlushItem(i_Current)
      End If
    End If
  End Function

  ''' <summary>
  ''' The count drops only for a slot still in use, so flushing an already empty slot changes
  ''' nothing. The notification kind and serial are left in place and overwritten when the slot is
  ''' reused.
  ''' </summary>
  Private Sub p_FlushItem(ByVal i_Index As Integer)
    With v__Items(i_Index)
      If Not .b__IsEmpty Then
        .b__IsEmpty = True
        .o__MarkerGroup = Nothing
        .m__MarkerGroup = Nothing
        .o__Marker = Nothing
        .m__Marker = Nothing
        .i__NextItem = -1
        .s__MarkerGUID = ""
        .i__ReinstateAt = -1
        i__Count -= 1
      End If
    End With
  End Sub

  ''' <summary>
  ''' Every slot is flushed but the array is kept, so later pushes reuse slots instead of growing
  ''' it.
  ''' </summary>
  Friend Sub FlushAll()
    Dim i As Integer
    For i = 0 To i__Size - 1
      p_FlushItem(i)
    Next i
    i__Count = 0
    Me.i__LastInput = -1
    Me.i__NextOutput = -1
  End Sub

  ''' <summary>
  ''' Walks the queue from head to tail along the i__NextItem links, not in array order, and lists
  ''' only the fields that are set.
  ''' </summary>
  Public Function Dump() As String
    Dim s_Result As String
    Dim i As Integer
    Dim i_Index As Integer

    s_Result = Utilities.f_Format("Notification queue buffer size %1%, %2% slots in use", _
                  i__Size.ToString, i__Count.ToString)
    i_Index = i__NextOutput
    Do While i_Index >= 0
      i = i_Index
      s_Result &= Utilities.f_Format("%n%Index=%1%", i_Index.ToString)
      s_Result &= Utilities.f_Format(", b_IsEmpty=%1%", v__Items(i).b__IsEmpty.ToString)
      s_Result &= Utilities.f_Format(", e__Notification=%1%", v__Items(i).e__Notification.ToString)
      If v__Items(i).o__MarkerGroup IsNot Nothing Then _
        s_Result &= Utilities.f_Format(", o__MarkerGroup=%1%", v__Items(i).o__MarkerGroup.Name)
      If v__Items(i).o__Marker IsNot Nothing Then _
        s_Result &= Utilities.f_Format(", o__Marker=%1%", v__Items(i).o__Marker.Name)
      If v__Items(i).m__Marker IsNot Nothing Then _
        s_Result &= Utilities.f_Format(", m__Marker=%1%", True.ToString)
      If v__Items(i).s__MarkerGUID.Length > 0 Then _
        s_Result &= Utilities.f_Format(", s__MarkerGUID=%1%", v__Items(i).s__MarkerGUID)
      If v__Items(i).i__ReinstateAt >= 0 Then _
        s_Result &= Utilities.f_Format(", i__ReinstateAt=%1%", v__Items(i).i__ReinstateAt.ToString)
      If v__Items(i).i__NextItem >= 0 Then _
        s_Result &= Utilities.f_Format(", i__NextItem=%1%", v__Items(i).i__NextItem.ToString)
      i_Index = v__Items(i).i__NextItem
    Loop
    Return s_Result
  End Function
#End Region

End Class
