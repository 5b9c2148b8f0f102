' Tracks which topics appear under which marker groups in the HotList tree view and applies
' changes to that tree in batches. clsHotList keeps an array of clsHotListItem slots, and a slot
' with status hli_Removed is empty and reusable. An update pass calls BeginUpdate to orphan every
' live item, Add for each topic still present, which revives an item or fills a slot in the
' hli_Rendering state, and EndUpdate to empty items that were never re-added. Render then walks
' the slots, adding nodes for items being rendered and removing nodes for items still orphaned. It
' also applies any pending show or hide of empty nodes recorded by ShowEmptyNodes.
Option Strict On
Option Explicit On

Imports Elnerex.MindManager.Interop

Friend Class clsHotList
    ''' <summary>
    ''' The owning map, which supplies the tree view operations used by Clear and Render.
    ''' </summary>
    Private o__Map As clsMap = Nothing
    ''' <summary>
    ''' Grows one slot at a time and is discarded only by p_RemoveAll; i__Count equals its element
    ''' count.
    ''' </summary>
    Private o__HotListItems() As clsHotListItem = _
        Nothing
    Private i__Count As Integer = 0

    ''' <summary>
    ''' ons_Showing, ons_Hiding and ons_Refreshing are pending requests that Render carries out,
    ''' while ons_Shown and ons_Hidden are settled states. ons_None is never stored and only serves
    ''' as the default argument of ShowEmptyNodes, meaning the Boolean decides.
    ''' </summary>
    Friend Enum enumOptionalNodesStatus
        ons_None
        ons_Hidden
        ons_Hiding
        ons_Showing
        ons_Shown
        ons_Refreshing
    End Enum

    Private e__ShowEmptyNodes As _
        enumOptionalNodesStatus = _
            enumOptionalNodesStatus.ons_Hidden

    Friend Sub Destroy()
        p_RemoveAll()
        o__HotListItems = Nothing
        o__Map = Nothing
    End Sub

    Friend Sub New(ByVal o_Parent As clsMap)
        o__Map = o_Parent
        p_RemoveAll()
    End Sub

    ''' <summary>
    ''' Marks every non-empty item orphaned; Add revives the ones still wanted and EndUpdate empties
    ''' the rest.
    ''' </summary>
    Friend Sub BeginUpdate( _
            Optional ByVal m_Topic As Topic = _
                Nothing _
        )
        For i_HotListItem As Integer = 0 To _
                i__Count - 1
            With o__HotListItems(i_HotListItem)
                If Not .IsEmpty Then .Orphan()
            End With
        Next
    End Sub

    ''' <summary>
    ''' Items still orphaned after the Add calls become empty slots here, so Render skips them and
    ''' they are free for reuse.
    ''' </summary>
    Friend Sub EndUpdate()
        For i_HotListItem As Integer = 0 To _
                i__Count - 1
            With o__HotListItems(i_HotListItem)
                If .IsOrphaned Then .Remove()
            End With
        Next
    End Sub

    ''' <summary>
    ''' Loads the item for this group, marker and topic. The search includes orphaned items, so one
    ''' marked by BeginUpdate is revived instead of duplicated. Without a match, the first empty
    ''' slot is reused, or else the array grows by one. Example: with 3 slots and slot 1 empty, slot
    ''' 1 is reloaded; with no empty slot, a fourth slot with index 3 is created.
    ''' </summary>
    Friend Sub Add( _
            ByVal i_GroupIndex As Integer, _
            ByVal i_MarkerIndex As Integer, _
            ByVal m_Topic As Topic _
        )
        Dim i_HotList As Integer
        Dim o_HotListItem As clsHotListItem = _
            Nothing

        If Not Me.Contains( _
                    o_HotListItem, True, _
                    i_GroupIndex, _
                    i_MarkerIndex, _
                    m_Topic _
                    ) Then
            For i_HotList = 0 To _
                    i__Count - 1
                If o__HotListItems(i_HotList). _
                        IsEmpty Then
                    o_HotListItem = _
                        o__HotListItems(i_HotList)
                    Exit For
                End If
            Next

            If o_HotListItem Is Nothing Then
                ' The slot's position becomes the item's permanent index, which Render passes to
                ' the map when adding or removing its tree node.
                ReDim Preserve o__HotListItems(i__Count)
                o__HotListItems(i__Count) = _
                    New clsHotListItem(i__Count)
                o_HotListItem = _
                    o__HotListItems(i__Count)
                i__Count += 1
            End If
        End If

        ' Load resets the status to hli_Rendering, so a revived item is rendered again on the next
        ' Render.
        o_HotListItem.Load( _
                        i_GroupIndex, _
                        i_MarkerIndex, _
                        m_Topic _
                    )

        o_HotListItem = Nothing
    End Sub

    ''' <summary>
    ''' Orphans every item, returns the empty-node state to ons_Hidden, and empties the tree view
    ''' inside one begin/end update bracket.
    ''' </summary>
    Friend Sub Clear()
        Me.Orphan()
        e__ShowEmptyNodes = _
            enumOptionalNodesStatus.ons_Hidden

        With o__Map
            .BeginTreeViewUpdate()
            .ClearTreeView()
            .EndTreeViewUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Orphans every non-orphaned item that matches the filters. N_NoIndex and Nothing act as
    ''' wildcards, so a call without arguments orphans all live items.
    ''' </summary>
    Friend Sub Orphan( _
            Optional ByVal _
                i_GroupIndex As Integer = N_NoIndex, _
            Optional ByVal i_MarkerIndex _
                As Integer = N_NoIndex, _
            Optional ByVal m_Topic As _
                Topic = Nothing _
        )
        Dim o_HotListItem As _
            clsHotListItem = Nothing

        ' Contains skips items that are already orphaned, so each pass finds a new match and the
        ' loop ends once none remain.
        While Me.Contains( _
                    o_HotListItem, False, _
                    i_GroupIndex, _
                    i_MarkerIndex, _
                    m_Topic _
                )
            o_HotListItem.Orphan()
        End While

        o_HotListItem = Nothing
    End Sub

    ''' <summary>
    ''' Returns Nothing for an index outside 0 to i__Count - 1 instead of throwing; a returned slot
    ''' may be empty.
    ''' </summary>
    Default Friend ReadOnly Property Item( _
            ByVal i_Index As Integer _
        ) As clsHotListItem
        Get
            Item = Nothing
            If (i_Index >= 0) And _
                    (i_Index < i__Count) _
                        Then
                Item = o__HotListItems(i_Index)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Finds the first non-empty slot matching the filters and returns it through o_HotListItem
    ''' with True, or returns Nothing and False. Orphaned items count only when b_IncludeOrphaned is
    ''' set: Add passes True to revive them, and Orphan passes False so that its loop terminates.
    ''' </summary>
    Friend Function Contains( _
            ByRef _
                o_HotListItem As _
                    clsHotListItem, _
            ByVal b_IncludeOrphaned _
                As Boolean, _
            Optional ByVal i_GroupIndex _
                As Integer = N_NoIndex, _
            Optional ByVal i_MarkerIndex _
                As Integer = N_NoIndex, _
            Optional ByVal m_Topic As _
                Topic = Nothing _
        ) As Boolean
        Contains = False
        o_HotListItem = Nothing
        For i_HotList As Integer = 0 To _
                i__Count - 1
            If Not _
                    o__HotListItems( _
                        i_HotList) _
                            .IsEmpty Then
                If b_IncludeOrphaned Or _
                        Not _
                            o__HotListItems( _
                                i_HotList) _
                                    .IsOrphaned _
                    Then
                    If o__HotListItems( _
                            i_HotList) _
                                .Contains( _
                                        i_GroupIndex, _
                                        i_MarkerIndex, _
                                        m_Topic) _
                        Then
                        o_HotListItem = _
                            o__HotListItems( _
                                i_HotList _
                                    )
                        Contains = True
                        Exit For
                    End If
                End If
            End If
        Next
    End Function

    Friend Sub RemoveAll()
        p_RemoveAll()
    End Sub

    ''' <summary>
    ''' Calls Remove on each item, which clears its topic and status without touching the tree view,
    ''' then drops the array so the next Add starts at index 0.
    ''' </summary>
    Private Sub p_RemoveAll()
        For i_HotListItem As Integer = 0 To _
                i__Count - 1
            o__HotListItems(i_HotListItem). _
                Remove()
        Next
        o__HotListItems = Nothing
        i__Count = 0
    End Sub

    ''' <summary>
    ''' Records a request to show or hide empty marker nodes, which Render then performs. The
    ''' request is e_ShowEmptyNodes, or, when that is ons_None, ons_Showing or ons_Hiding chosen by
    ''' b_ShowEmptyNodes. A pending state absorbs an opposite request: asking to show while
    ''' ons_Hiding returns to ons_Shown, and asking to hide while ons_Showing returns to ons_Hidden.
    ''' A refresh is taken only from ons_Showing or ons_Shown. A request in the current direction
    ''' leaves the state unchanged.
    ''' </summary>
    Friend Sub ShowEmptyNodes( _
            Optional ByVal _
                b_ShowEmptyNodes As Boolean _
                = True, _
            Optional ByVal _
                e_ShowEmptyNodes As _
                enumOptionalNodesStatus _
                    = enumOptionalNodesStatus. _
                        ons_None _
        )
        If e_ShowEmptyNodes = _
                enumOptionalNodesStatus.ons_None _
                    Then
            If b_ShowEmptyNodes Then
                e_ShowEmptyNodes = _
                    enumOptionalNodesStatus. _
                        ons_Showing
            Else
                e_ShowEmptyNodes = _
                    enumOptionalNodesStatus. _
                        ons_Hiding
            End If
        End If

        With e__ShowEmptyNodes
            ' States are compared by their names rather than their values, which gives the same
            ' outcome.
            Select Case .ToString()
                Case enumOptionalNodesStatus. _
                    ons_Hidden.ToString()
                    Select Case _
                        e_ShowEmptyNodes. _
                            ToString()
                        Case (enumOptionalNodesStatus. _
                                    ons_Showing. _
                                        ToString), _
                                 (enumOptionalNodesStatus. _
                                    ons_Shown. _
                                        ToString)
                            e__ShowEmptyNodes = _
                                enumOptionalNodesStatus. _
                                    ons_Showing
                    End Select
                Case enumOptionalNodesStatus. _
                    ons_Hiding.ToString()
                    Select Case _
                        e_ShowEmptyNodes. _
                            ToString()
                        Case (enumOptionalNodesStatus. _
                                    ons_Showing. _
                                        ToString), _
                                 (enumOptionalNodesStatus. _
                                    ons_Shown. _
                                        ToString)
                            e__ShowEmptyNodes = _
                                enumOptionalNodesStatus. _
                                    ons_Shown
                    End Select
                Case enumOptionalNodesStatus. _
                    ons_Showing.ToString()
                    Select Case _
                        e_ShowEmptyNodes. _
                            ToString()
                        Case (enumOptionalNodesStatus. _
                                    ons_Hidden.ToString()), _
                                (enumOptionalNodesStatus. _
                                    ons_Hiding.ToString())
                            e__ShowEmptyNodes = _
                                enumOptionalNodesStatus. _
                                    ons_Hidden
                        Case (enumOptionalNodesStatus. _
                                    ons_Refreshing.ToString())
                            e__ShowEmptyNodes = _
                                enumOptionalNodesStatus. _
                                    ons_Refreshing
                    End Select
                Case enumOptionalNodesStatus. _
                    ons_Shown.ToString()
                    Select Case _
                        e_ShowEmptyNodes. _
                            ToString()
                        Case (enumOptionalNodesStatus. _
                                    ons_Hidden.ToString), _
                                (enumOptionalNodesStatus. _
                                    ons_Hiding.ToString)
                            e__ShowEmptyNodes = _
                                enumOptionalNodesStatus. _
                                    ons_Hiding
                        Case (enumOptionalNodesStatus. _
                                    ons_Refreshing.ToString)
                            e__ShowEmptyNodes = _
                                enumOptionalNodesStatus. _
                                    ons_Refreshing
                    End Select
                Case enumOptionalNodesStatus. _
                    ons_Refreshing.ToString()
                    Select Case _
                        e_ShowEmptyNodes. _
                            ToString()
                        Case (enumOptionalNodesStatus. _
                                    ons_Hidden.ToString()), _
                                (enumOptionalNodesStatus. _
                                    ons_Hiding.ToString())
                            ' A hide request during a pending refresh becomes ons_Hiding, so
                            ' Render hides the nodes without showing them again.
                            e__ShowEmptyNodes = _
                                enumOptionalNodesStatus. _
                                    ons_Hiding
                    End Select
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Applies all pending changes inside one tree view update. A pending show or refresh runs
    ''' before the items render, each item then adds or removes its own node, and a pending hide
    ''' runs after them.
    ''' </summary>
    Friend Sub Render()
        o__Map.BeginTreeViewUpdate()
        If e__ShowEmptyNodes = enumOptionalNodesStatus. _
                    ons_Showing Then
            o__Map.ShowEmptyNodes()
            e__ShowEmptyNodes = _
                enumOptionalNodesStatus.ons_Shown
        ElseIf e__ShowEmptyNodes = _
                    enumOptionalNodesStatus. _
                        ons_Refreshing Then
            ' A refresh hides and then shows the empty nodes again, and settles in ons_Shown.
            o__Map.HideEmptyNodes()
            o__Map.ShowEmptyNodes()
            e__ShowEmptyNodes = _
                enumOptionalNodesStatus.ons_Shown
        End If

        For i_HotListItem As Integer = 0 To _
                i__Count - 1
            With o__HotListItems(i_HotListItem)
                .Render(o__Map)
            End With
        Next

        If e__ShowEmptyNodes = _
                    enumOptionalNodesStatus. _
                        ons_Hiding Then
            o__Map.HideEmptyNodes()
            e__ShowEmptyNodes = _
                enumOptionalNodesStatus.ons_Hidden
        End If
        ' A tree view state of tvs_Empty becomes tvs_Rendered; other states are left as they are.
        If o__Map.TreeViewState = _
                    clsMap.enumTreeViewState. _
                        tvs_Empty Then
            o__Map.TreeViewState = _
                clsMap.enumTreeViewState. _
                    tvs_Rendered
        End If
        o__Map.EndTreeViewUpdate()
        o__Map.PresetTreeView()
    End Sub

    ''' <summary>
    ''' The header names the map's document, the caption and the slot count, which includes empty
    ''' slots; b_Extended appends each slot's dump.
    ''' </summary>
    Friend Function Dump( _
            ByVal s_Caption As String, _
            ByVal b_Extended As Boolean _
        ) As String
        Dim s_Result As String = ""
        s_Result = s_Result & _
            Utilities.f_Format( _
                "HotList for map <%1%> " & _
                    "%2%  %3% entries", _
                o__Map.Document.Name, _
                s_Caption, _
                i__Count.ToString _
            )
        If b_Extended Then
            For i_HotListItem As Integer = 0 To _
                    i__Count - 1
                s_Result = s_Result & _
                    Utilities.f_Format( _
                        "%n%" & _
                        "%1%", _
                        o__HotListItems( _
                            i_HotListItem) _
                                .Dump(" ", _
                                        b_Extended _
                                    ) _
                        )
            Next
        End If

        Return s_Result
    End Function

End Class

Friend Class clsHotListItem
    ''' <summary>
    ''' The slot position, passed along with the group and marker indexes when this item's tree node
    ''' is added or removed.
    ''' </summary>
    Private i__Index As Integer

    ''' <summary>
    ''' hli_Removed marks an empty, reusable slot, hli_Removing an orphan awaiting node removal,
    ''' hli_Rendering a loaded item awaiting node creation, and hli_Rendered a displayed item.
    ''' </summary>
    Friend Enum enumHotListItemStatus
        hli_Removing
        hli_Removed
        hli_Rendering
        hli_Rendered
    End Enum

    Private e__Status As enumHotListItemStatus = _
        enumHotListItemStatus.hli_Removed

    Private i__GroupIndex As Integer = N_NoIndex
    Private i__MarkerIndex As Integer = N_NoIndex
    Private m__Topic As Topic = Nothing
    Private s__Text As String = ""

    Friend Sub Destroy()
        p_Remove()
    End Sub

    Friend Sub New(ByVal i_Index As Integer)
        i__Index = i_Index
        e__Status = _
            enumHotListItemStatus.hli_Removed
    End Sub

    Friend Property Status() As _
            enumHotListItemStatus
        Get
            Status = e__Status
        End Get
        Set(ByVal e_Status As _
                    enumHotListItemStatus)
            e__Status = e_Status
        End Set
    End Property

    Friend ReadOnly Property IsEmpty() As Boolean
        Get
            IsEmpty = _
                e__Status = _
                    enumHotListItemStatus. _
                        hli_Removed
        End Get
    End Property

    Friend ReadOnly Property IsOrphaned() As Boolean
        Get
            IsOrphaned = _
                e__Status = _
                    enumHotListItemStatus. _
                        hli_Removing
        End Get
    End Property

    ''' <summary>
    ''' Stores the new identity and marks the item hli_Rendering so the next Render adds its node.
    ''' The cleaned topic text is cached; a failure leaves it empty, and a Nothing topic keeps the
    ''' previous text.
    ''' </summary>
    Friend Sub Load( _
            ByVal i_GroupIndex As Integer, _
            ByVal i_MarkerIndex As Integer, _
            ByVal m_Topic As Topic)
        i__MarkerIndex = i_MarkerIndex
        i__GroupIndex = i_GroupIndex
        m__Topic = m_Topic

        If Not m__Topic Is Nothing Then
            Try
                s__Text = _
                    Utilities. _
                        f_CleanTopicText( _
                            Utilities. _
                                f_GetTopicText( _
                                    m__Topic _
                                ) _
                        )
            Catch ex As Exception
                s__Text = ""
            End Try
        End If

        e__Status = _
            enumHotListItemStatus.hli_Rendering
    End Sub

    ''' <summary>
    ''' Matches when every given filter equals the stored value. N_NoIndex and Nothing are
    ''' wildcards, and the topic is compared by reference. Example: an item for group 2 and marker 5
    ''' matches Contains(2) and Contains(2, 5) but not Contains(2, 4).
    ''' </summary>
    Friend Function Contains( _
            Optional ByVal _
                i_GroupIndex As Integer = _
                    N_NoIndex, _
            Optional ByVal _
                i_MarkerIndex As Integer = _
                    N_NoIndex, _
            Optional ByVal _
                m_Topic As Topic = Nothing _
        ) As Boolean
        Contains = False
        If (i_GroupIndex = N_NoIndex) Or _
                (i_GroupIndex = i__GroupIndex) Then
            If (i_MarkerIndex = N_NoIndex) Or _
                    (i_MarkerIndex = _
                        i__MarkerIndex) Then
                Contains = _
                    (m_Topic Is Nothing) Or _
                    (m_Topic Is m__Topic)
            End If
        End If
    End Function

    Friend ReadOnly Property Text() As String
        Get
            Text = s__Text
        End Get
    End Property

    Friend ReadOnly Property Topic() As Topic
        Get
            Topic = m__Topic
        End Get
    End Property

    ''' <summary>
    ''' Only sets the status. The node is removed by the next Render, unless Add revives the item
    ''' first or EndUpdate empties it.
    ''' </summary>
    Friend Sub Orphan()
        e__Status = _
            enumHotListItemStatus.hli_Removing
    End Sub

    Friend Sub Remove()
        p_Remove()
    End Sub

    Private Sub p_Remove()
        m__Topic = Nothing
        e__Status = _
            enumHotListItemStatus.hli_Removed
    End Sub

    ''' <summary>
    ''' An orphaned item removes its node and becomes empty. An item being rendered becomes
    ''' hli_Rendered only if AddTreeViewTopicNode reports success; otherwise it stays hli_Rendering
    ''' and is tried again on the next Render. Rendered and empty items are left alone.
    ''' </summary>
    Friend Sub Render(ByVal o_Map As clsMap)
        Select Case e__Status
            Case enumHotListItemStatus. _
                    hli_Removing
                o_Map.RemoveTreeViewTopicNode( _
                    i__GroupIndex, _
                    i__MarkerIndex, _
                    i__Index)
                p_Remove()
            Case enumHotListItemStatus. _
                    hli_Rendering
                Dim o_TreeNode As _
                    Windows.Forms.TreeNode = _
                        Nothing
                If o_Map.AddTreeViewTopicNode( _
                        o_TreeNode, _
                        i__GroupIndex, _
                        i__MarkerIndex, _
                        i__Index) Then _
                    e__Status = _
                        enumHotListItemStatus. _
                            hli_Rendered
                o_TreeNode = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Single-line diagnostic of the slot's fields; the topic appears only as Defined or Undefined.
    ''' </summary>
    Friend Function Dump( _
            ByVal s_Prefix As String, _
            ByVal b_Extended As Boolean _
        ) As String
        Dim s_Result As String = ""
        Return Utilities.f_Format( _
                "%1%HotList index %2%: Status=%3%, " & _
                    "GroupIndex=%4%, " & _
                    "MarkerIndex=%5%, " & _
                    "Text=<%6%>, " & _
                    "Topic=%7%", _
                s_Prefix, _
                i__Index.ToString, _
                e__Status.ToString(), _
                i__GroupIndex.ToString(), _
                i__MarkerIndex.ToString(), _
                s__Text, _
                CStr(IIf(Not m__Topic Is Nothing, _
                    "Defined", _
                    "Undefined")))
    End Function

End Class
