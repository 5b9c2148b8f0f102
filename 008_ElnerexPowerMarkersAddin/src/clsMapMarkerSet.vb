' Tracks every marker group of one map document as clsMarkerGroup objects and answers map-wide
' questions about them: configuration flags, which icons and labels are in use, which markers a
' topic carries and which of them belong on the hot list. LoadGroups builds the Groups array from
' the document. SyncMarkerSet and CheckForEdits are then called repeatedly; each call does a small
' slice of work, and SyncMarkerSet pushes the changes it finds onto the shared NotificationQueue.
' Cached flag values are cleared by the HasConfiguration setter. The icon and label caches and the
' edit-check pointer are cleared by p_DestroyGroups, so any code that reloads groups must go
' through those paths.
Option Strict On
Option Explicit On
Imports MM = Elnerex.MindManager.Interop

''' <summary>
''' Contains all the managed marker groups for a specific map.
''' i.e. all the legends in the map.
''' </summary>
''' <remarks></remarks>
Friend Class clsMapMarkerSet
    ''' <summary>
    ''' The owning map. Most members reach the document through o__Map.Document, so they cannot be
    ''' used once Destroy has cleared this reference.
    ''' </summary>
    Private o__Map As clsMap

    ' Map-level configuration flags (persistent)
    Private b__RollupCT As Utilities.enumExtendedBoolean = Utilities.enumExtendedBoolean.exb_Neither
    ''' <summary>
    ''' Each of these seven flags is a lazy cache. exb_Neither means the value has not been read
    ''' yet, and the matching property resolves it from the document or the options on first read.
    ''' The HasConfiguration setter returns all seven to exb_Neither.
    ''' </summary>
    Private b__IncludeFiltered As Utilities.enumExtendedBoolean = Utilities.enumExtendedBoolean.exb_Neither
    Private b__IgnoreLegends As Utilities.enumExtendedBoolean = Utilities.enumExtendedBoolean.exb_Neither
    Private b__HideCompleted As Utilities.enumExtendedBoolean = Utilities.enumExtendedBoolean.exb_Neither
    Private b__SetFromIndex As Utilities.enumExtendedBoolean = Utilities.enumExtendedBoolean.exb_Neither
    Private b__HasDefaultConfig As Utilities.enumExtendedBoolean = Utilities.enumExtendedBoolean.exb_Neither
    Private b__HasCustomConfig As Utilities.enumExtendedBoolean = Utilities.enumExtendedBoolean.exb_Neither
    ''' <summary>
    ''' A plain Boolean that is not lazily resolved. Only the HasAutoMarkers setter changes it;
    ''' neither HasConfiguration nor p_DestroyGroups clears it.
    ''' </summary>
    Private b__HasAutoMarkers As Boolean = False

    ' Normally, the mmarker set includes all marker groups in the document, regardless
    ' of whether they are managed. In some cases, we want to limit it to managed groups in
    ' order to speed things up. One such case is when we calculate HasExtendedConfig.
    Private b__ManagedGroupsOnly As Boolean = False

    ' Set to True once the marker groups have been loaded.
    Private b__GroupsLoaded As Boolean = False

    ''' <summary>
    ''' Grows by one slot for each CreateGroup call and is indexed from 0 to i__Groups - 1. Groups
    ''' are never removed one at a time: a group that disappears from the document is only flagged
    ''' IsDeleted. This keeps the indexes held in clsIntLists and hot lists valid until
    ''' p_DestroyGroups resets the count. Loops over the array therefore skip deleted entries.
    ''' </summary>
    Private Groups() As clsMarkerGroup
    ''' <summary>
    ''' Set from outside through TaskCompleteMarker. f_CanShowTopic reads this marker from the map's
    ''' session marker set and uses it to keep hideable markers visible on completed tasks.
    ''' </summary>
    Private o__TaskCompleteMarker As clsMarker = Nothing

    ' Set to True if any marker categories have their primary markers modified.
    Private b__CheckForEdits As Boolean = False

    ' Current pointer to marker group we're checking for modified primary markers.
    Private i__CheckForEdits As Integer = 0

    ' Number of groups in the marker set (including deleted groups).
    Private i__Groups As Integer = 0

#Region " Construction and destruction "
    ''' <summary>
    ''' Starts empty and unloaded, so the group-based members return nothing useful until LoadGroups
    ''' runs. b_ManagedGroupsOnly is fixed for the life of the object and makes LoadGroup skip
    ''' unmanaged groups. ResetCheckForEdits here only zeroes the pointer and the flag, because no
    ''' groups exist yet.
    ''' </summary>
    Friend Sub New(ByVal o_Map As clsMap, ByVal b_ManagedGroupsOnly As Boolean)
        o__Map = o_Map

        Groups = Nothing
        i__Groups = 0

        Me.b__ManagedGroupsOnly = b_ManagedGroupsOnly
        Me.b__GroupsLoaded = False

        Me.ResetCheckForEdits()
    End Sub
    ''' <summary>
    ''' Destroys the groups first, which also flushes the caches and the queue while the queue still
    ''' exists. It then drops the transaction, map and TaskComplete references, and destroys the
    ''' queue last. The transaction field is WithEvents, so clearing it also detaches its Execute
    ''' handler.
    ''' </summary>
    Friend Sub Destroy()
        Me.p_DestroyGroups()
        Me.m_GroupLegendsTransaction = Nothing
        o__Map = Nothing
        o__TaskCompleteMarker = Nothing
        If Not (Me.o__NotificationQueue Is Nothing) Then
            Me.o__NotificationQueue.Destroy()
            Me.o__NotificationQueue = Nothing
        End If
    End Sub
#End Region

    Friend ReadOnly Property Map() As clsMap
        Get
            Return o__Map
        End Get
    End Property

#Region " Marker groups management "
    ''' <summary>
    ''' Includes deleted groups. It is the upper bound for the indexer, not the number of live
    ''' groups.
    ''' </summary>
    Friend ReadOnly Property Count() As Integer
        Get
            Return i__Groups
        End Get
    End Property
    ''' <summary>
    ''' Reading returns True when either a custom or a default configuration applies;
    ''' HasDefaultConfig is only evaluated when HasCustomConfig is False. Writing ignores the value:
    ''' any assignment returns all seven cached flags to exb_Neither, so the next reads go back to
    ''' the document and the options. LoadGroups relies on this before it rebuilds the set.
    ''' </summary>
    Friend Property HasConfiguration() As Boolean
        Get
            Dim b_Retval As Boolean = True

            If Me.HasCustomConfig = False Then
                If Me.HasDefaultConfig = False Then
                    b_Retval = False
                End If
            End If

            Return b_Retval
        End Get
        Set(ByVal value As Boolean)
            Me.b__HasCustomConfig = enumExtendedBoolean.exb_Neither
            Me.b__HasDefaultConfig = enumExtendedBoolean.exb_Neither

            Me.b__RollupCT = enumExtendedBoolean.exb_Neither
            Me.b__IncludeFiltered = enumExtendedBoolean.exb_Neither
            Me.b__IgnoreLegends = enumExtendedBoolean.exb_Neither
            Me.b__HideCompleted = enumExtendedBoolean.exb_Neither
            Me.b__SetFromIndex = enumExtendedBoolean.exb_Neither
        End Set
    End Property
    Friend Property HasCustomConfig() As Boolean
        Get
            ' Resolved once and then cached. An explicit HasCustomConfig document setting wins.
            ' Otherwise the result is inferred, starting from False: it becomes True if the stored
            ' RollupCT, IncludeFiltered or IgnoreLegends differs from its default, or if any
            ' document group carries a managed behaviour. HideCompleted and SetFromIndex play no
            ' part in this inference.
            If Me.b__HasCustomConfig = enumExtendedBoolean.exb_Neither Then
                If f_ReadDocSetting(o__Map.Document, "HasCustomConfig", False) Then
                    Me.b__HasCustomConfig = enumExtendedBoolean.exb_True
                Else
                    ' Passing True to RollupCT, IncludeFiltered and IgnoreLegends reads the raw
                    ' stored value, falling back to the built-in default. This bypasses both their
                    ' cache and the options fallback, so the comparison sees only what the
                    ' document itself holds.
                    Me.b__HasCustomConfig = enumExtendedBoolean.exb_False

                    ' Default to TRUE if *any* custom parameters were explicitly defined. Also
                    ' set the HasCustomConfig flag in the doc.

                    If Me.RollupCT(True) <> Utilities.B_DefRollupCT Then
                        Me.b__HasCustomConfig = enumExtendedBoolean.exb_True
                    ElseIf Me.IncludeFiltered(True) <> Utilities.B_DefIncludeFiltered Then
                        Me.b__HasCustomConfig = enumExtendedBoolean.exb_True
                    ElseIf Me.IgnoreLegends(True) <> Utilities.B_DefIgnoreLegends Then
                        Me.b__HasCustomConfig = enumExtendedBoolean.exb_True
                    Else
                        ' Check all groups for non-default behaviour.
                        For Each o_Group As MM.MapMarkerGroup In o__Map.Document.MapMarkerGroups
                            ' Reads each group's stored behaviour, defaulting to mgb_Unmanaged,
                            ' and validates it against the group's mutex flag and type. The first
                            ' group that comes out as anything other than unmanaged settles the
                            ' answer. The loop reads document groups directly, so it does not need
                            ' LoadGroups to have run.
                            If Utilities.f_ValidateGroupBehaviour( _
                                    Utilities.f_ReadBehaviourFromGroup( _
                                        o__Map.Document, _
                                        o_Group, _
                                        True, _
                                        enumManagedBehaviour.mgb_Unmanaged), _
                                    o_Group.MutuallyExclusive, _
                                    o_Group.Type _
                                    ) _
                            <> enumManagedBehaviour.mgb_Unmanaged Then
                                Me.b__HasCustomConfig = enumExtendedBoolean.exb_True
                                Exit For
                            End If
                        Next
                    End If

                    ' Only an inferred True is written back to the document, so later loads find
                    ' it directly. A False result stays in the cache alone and is worked out again
                    ' after the next HasConfiguration reset.
                    If Me.b__HasCustomConfig = enumExtendedBoolean.exb_True Then
                        Utilities.p_WriteDocSetting( _
                            o__Map.Document, _
                            "HasCustomConfig", _
                            True, _
                            Utilities.B_DefHasCustomConfig, _
                            False)
                    End If
                End If
            End If

            Return Utilities.f_ExboolToBool(Me.b__HasCustomConfig)
        End Get
        Set(ByVal value As Boolean)
            ' Updates the cache and always writes the document setting. The display-setting
            ' setters below, by contrast, write only when the value changes.
            Me.b__HasCustomConfig = Utilities.f_BoolToExbool(value)
            Utilities.p_WriteDocSetting( _
                        o__Map.Document, _
                        "HasCustomConfig", _
                        value, _
                        Utilities.B_DefHasCustomConfig, _
                        True)

        End Set
    End Property
    Friend Property HasDefaultConfig() As Boolean
        Get
            If Me.b__HasDefaultConfig = enumExtendedBoolean.exb_Neither Then
                ' Caches the answer from the global options' DefconBehaviours for this document.
                ' The setter changes only the cache and writes nothing to the document.
                Me.b__HasDefaultConfig = Utilities.f_BoolToExbool(Utilities.o_Options.DefconBehaviours.AppliesToMap(Me.o__Map.Document))
            End If
            Return Utilities.f_ExboolToBool(Me.b__HasDefaultConfig)
        End Get
        Set(ByVal value As Boolean)
            Me.b__HasDefaultConfig = Utilities.f_BoolToExbool(value)
        End Set
    End Property
    ''' <summary>
    ''' If groups are not loaded, they are loaded without markers just for this test and destroyed
    ''' again afterwards. That path also resets the cached configuration flags (through LoadGroups)
    ''' and flushes the marker caches and the queue (through p_DestroyGroups). If groups are already
    ''' loaded, the existing ones are used. Only the averaging, combining and two ordering
    ''' behaviours count; hot-list-only and unmanaged groups do not.
    ''' </summary>
    Friend ReadOnly Property HasExtendedConfig() As Boolean
        Get
            Dim b_GroupsLoaded As Boolean = False
            Dim b_Retval As Boolean = False

            If Not (Me.b__GroupsLoaded) Then
                Me.LoadGroups(False)
                b_GroupsLoaded = True
            End If

            For Iz As Integer = 0 To Me.i__Groups - 1
                If Not (Me.Groups(Iz).IsDeleted) Then
                    Select Case Me.Groups(Iz).Behaviour
                        Case enumManagedBehaviour.mgb_Averaging, _
                        enumManagedBehaviour.mgb_Combining, _
                        enumManagedBehaviour.mgb_OrderForwards, _
                        enumManagedBehaviour.mgb_OrderReverse
                            b_Retval = True
                            Exit For
                    End Select
                End If
            Next

            If b_GroupsLoaded Then
                Me.p_DestroyGroups()
            End If

            Return b_Retval
        End Get
    End Property
    ''' <summary>
    ''' Calls AssertBehaviour on each live managed group; deleted and unmanaged groups are left
    ''' alone. Before LoadGroups has run, it does nothing.
    ''' </summary>
    Friend Sub AssertBehaviours()
        For Iz As Integer = 0 To i__Groups - 1
            If Not (Groups(Iz).IsDeleted) Then
                If Groups(Iz).IsManaged Then
                    Groups(Iz).AssertBehaviour()
                End If
            End If
        Next
    End Sub
#End Region

#Region " Check if markers modified "
    ''' <summary>
    ''' Resets the edit-check state of every group, deleted ones included. It then rewinds the
    ''' round-robin pointer and clears the latched result, so CheckForEdits starts again from group
    ''' 0.
    ''' </summary>
    Friend Sub ResetCheckForEdits()
        For Iz As Integer = 0 To i__Groups - 1
            Groups(Iz).ResetCheckForEdits()
        Next

        Me.i__CheckForEdits = 0
        Me.b__CheckForEdits = False
    End Sub
    Private o__NotificationQueue As clsMarkerSetChangeQueue = Nothing
    ''' <summary>
    ''' Created on first use and kept until Destroy; LoadGroups and p_DestroyGroups only flush it.
    ''' Because creation is lazy, even reading IsBusy in SyncMarkerSet creates the queue.
    ''' </summary>
    Friend ReadOnly Property NotificationQueue() As clsMarkerSetChangeQueue
        Get
            If Me.o__NotificationQueue Is Nothing Then
                Me.o__NotificationQueue = New clsMarkerSetChangeQueue(Me)
            End If
            Return Me.o__NotificationQueue
        End Get
    End Property
    ''' <summary>
    ''' Asks at most one group per call, which keeps each call cheap when it is polled.
    ''' TriState.True latches the result until ResetCheckForEdits. False moves the pointer to the
    ''' next group. Any other answer leaves the pointer in place, so the same group is asked again
    ''' on the next call. Example with three groups answering False, False, True: calls 1 and 2
    ''' return False, call 3 returns True, and every later call returns True without asking any
    ''' group.
    ''' </summary>
    Friend Function CheckForEdits() As Boolean
        ' Adaptive version of CheckForEdits(). Only checks one group at a time,
        ' tracking which groups have been checked.
        ' Returns true if any marker group primary markers have been modified.

        Dim s_GroupCHM As String = ""
        Dim tri_CheckForEdits As TriState

        If Not (Me.b__CheckForEdits) Then
            ' Wraps the pointer back to 0 after the last group, or after a reload left fewer
            ' groups, so the check keeps cycling through the set.
            If (Me.i__CheckForEdits < 0) Or _
            (Me.i__CheckForEdits >= Me.i__Groups) Then
                Me.i__CheckForEdits = 0
            End If

            ' With no groups loaded, the pointer has just been reset to 0 and this test fails, so
            ' the call simply returns the current flag.
            If Me.i__CheckForEdits < Me.i__Groups Then
                tri_CheckForEdits = Me.Groups(Me.i__CheckForEdits).CheckForEdits(s_GroupCHM)

                Select Case tri_CheckForEdits
                    Case TriState.True
                        Me.b__CheckForEdits = True
                        Me.i__CheckForEdits = 0

                    Case TriState.False
                        Me.i__CheckForEdits = Me.i__CheckForEdits + 1
                End Select
            End If
        End If

        Return Me.b__CheckForEdits
    End Function
#End Region

#Region " CheckForNewGroups routine "
    ''' <summary>
    ''' States of the SyncMarkerSet cycle. Start initialises a pass; CheckExisting walks the tracked
    ''' groups, one per call; CheckNew looks for untracked document groups; Stopping decides whether
    ''' to run another pass; and in Stopped, further calls do nothing.
    ''' </summary>
    Friend Enum enumSyncMarkerSetStatus
        mss_Start = 0
        mss_CheckExisting = 1
        mss_CheckNew = 2
        mss_Stopping = 3
        mss_Stopped = 4
    End Enum
    ''' <summary>
    ''' Starts as Stopped, so SyncMarkerSet does nothing until a caller sets SyncMarkerSetStatus to
    ''' mss_Start.
    ''' </summary>
    Private e__SyncMarkerSetStatus As enumSyncMarkerSetStatus = enumSyncMarkerSetStatus.mss_Stopped
    ''' <summary>
    ''' Records whether the current pass pushed any change or met a busy queue. The mss_Stopping
    ''' state uses it to decide whether to start another pass.
    ''' </summary>
    Private b__SyncMarkerSetStatusActive As Boolean = False
    ''' <summary>
    ''' Index of the next tracked group for mss_CheckExisting. It advances only when the queue was
    ''' not busy.
    ''' </summary>
    Private i__SyncGroup As Integer = 0
    Friend Property SyncMarkerSetStatus() As enumSyncMarkerSetStatus
        Get
            Return Me.e__SyncMarkerSetStatus
        End Get
        Set(ByVal value As enumSyncMarkerSetStatus)
            Me.e__SyncMarkerSetStatus = value
        End Set
    End Property
    ''' <summary>
    ''' Runs one step of the state machine per call and is meant to be called repeatedly. Each
    ''' detected change is pushed as a pair: the change notice itself followed by a matching
    ''' Modified notice. When the queue is busy, the step is skipped and the pass is marked active,
    ''' so the group or type is handled on a later call instead of stacking more notices. A pass
    ''' that finds no changes and never meets a busy queue ends in mss_Stopped.
    ''' </summary>
    Friend Sub SyncMarkerSet()
        Select Case Me.e__SyncMarkerSetStatus
            Case enumSyncMarkerSetStatus.mss_Start
                ' Initialise
                Me.b__SyncMarkerSetStatusActive = False
                Me.e__SyncMarkerSetStatus = enumSyncMarkerSetStatus.mss_CheckExisting
                Me.i__SyncGroup = 0

            Case enumSyncMarkerSetStatus.mss_CheckExisting
                ' While the queue is busy, the index is not advanced, so the same group is checked
                ' again on the next call.
                If (Me.i__SyncGroup >= 0 And Me.i__SyncGroup < Me.i__Groups) Then
                    If Me.NotificationQueue.IsBusy Then
                        Me.b__SyncMarkerSetStatusActive = True
                    Else
                        ' The checks run in this order: the group is gone from the document; its
                        ' name or mutex flag has changed; then the per-marker checks. For this
                        ' group, in this call, only the first check that applies is handled.
                        With Me.Groups(Me.i__SyncGroup)
                            If Not (.IsDeleted) Then
                                ' A group that no longer exists is flagged as deleted rather than
                                ' removed, which keeps every group index stable. Its notices carry
                                ' the tracked group but no document group.
                                If Not (.TestExists()) Then
                                    .IsDeleted = True
                                    Me.NotificationQueue.Push( _
                                        clsMarkerSetChangeQueue.enumMarkerSetChanges.msn_GroupDeleted, _
                                        Me.Groups(Me.i__SyncGroup), _
                                        Nothing, _
                                        Nothing, _
                                        Nothing, _
                                        -1, _
                                        "Group deleted")
                                    Me.NotificationQueue.Push( _
                                        clsMarkerSetChangeQueue.enumMarkerSetChanges.msn_GroupModified, _
                                        Me.Groups(Me.i__SyncGroup), _
                                        Nothing, _
                                        Nothing, _
                                        Nothing, _
                                        -1, _
                                        "")
                                    Me.b__SyncMarkerSetStatusActive = True
                                ElseIf (Not (.RawName(False) = .RawName(True))) _
                                Or (Not (.IsMutex(False) = .IsMutex(True))) Then
                                    ' Checks for renamed groups: we cannot effectively track renamed
                                    ' groups, so we treat them as deleted and created.
                                    .IsDeleted = True
                                    ' A renamed group keeps the same tracked object. The Added and
                                    ' Modified notices are pushed only when the Deleted push
                                    ' returns True. The Added notice carries the document group
                                    ' and its DisplayOrder.
                                    If Me.NotificationQueue.Push( _
                                            clsMarkerSetChangeQueue.enumMarkerSetChanges.msn_GroupDeleted, _
                                            Me.Groups(Me.i__SyncGroup), _
                                            Nothing, _
                                            Nothing, _
                                            Nothing, _
                                            -1, _
                                            "Renamed group removed") _
                                    Then
                                        Me.NotificationQueue.Push( _
                                            clsMarkerSetChangeQueue.enumMarkerSetChanges.msn_GroupAdded, _
                                            Me.Groups(Me.i__SyncGroup), _
                                            .Group, _
                                            Nothing, _
                                            Nothing, _
                                            .DisplayOrder, _
                                            "Renamed group restored")
                                        Me.NotificationQueue.Push( _
                                            clsMarkerSetChangeQueue.enumMarkerSetChanges.msn_GroupModified, _
                                            Me.Groups(Me.i__SyncGroup), _
                                            .Group, _
                                            Nothing, _
                                            Nothing, _
                                            -1, _
                                            "")
                                        Me.b__SyncMarkerSetStatusActive = True
                                    End If
                                Else
                                    ' Check if physical markers have been removed.
                                    For Iz As Integer = 0 To .Count - 1
                                        ' Only static user markers are tested here for
                                        ' disappearance or renaming; markers with any other
                                        ' dynamic status are skipped.
                                        If Not (.Marker(Iz).IsDeleted) Then
                                            If .Marker(Iz).DynamicStatus = clsMarker.enumMarkerDynamicStatus.mds_StaticUser Then
                                                ' A vanished marker is flagged as deleted inside its
                                                ' group, which keeps marker indexes stable, and is
                                                ' announced with a Deleted and Modified pair.
                                                If Not (.Marker(Iz).TestExists()) Then
                                                    .Marker(Iz).IsDeleted = True
                                                    Me.NotificationQueue.Push( _
                                                        clsMarkerSetChangeQueue.enumMarkerSetChanges.msn_MarkerDeleted, _
                                                        Me.Groups(Me.i__SyncGroup), _
                                                        .Group, _
                                                        .Marker(Iz), _
                                                        Nothing, _
                                                        -1, _
                                                        "Marker deleted")
                                                    Me.NotificationQueue.Push( _
                                                        clsMarkerSetChangeQueue.enumMarkerSetChanges.msn_MarkerModified, _
                                                        Me.Groups(Me.i__SyncGroup), _
                                                        .Group, _
                                                        .Marker(Iz), _
                                                        Nothing, _
                                                        -1, _
                                                        "")
                                                    Me.b__SyncMarkerSetStatusActive = True
                                                ' Handled like a renamed group: the Added and
                                                ' Modified notices follow only if the Deleted push
                                                ' returns True. The Added notice carries the
                                                ' marker's own index Iz and its document marker.
                                                ElseIf .Marker(Iz).IsRenamed Then
                                                    ' Renamed markers are likewise
                                                    ' handled as deleted and re-added.
                                                    .Marker(Iz).IsDeleted = True
                                                    If Me.NotificationQueue.Push( _
                                                        clsMarkerSetChangeQueue.enumMarkerSetChanges.msn_MarkerDeleted, _
                                                        Me.Groups(Me.i__SyncGroup), _
                                                        .Group, _
                                                        .Marker(Iz), _
                                                        Nothing, _
                                                        -1, _
                                                        "Renamed marker removed") _
                                                    Then
                                                        Me.NotificationQueue.Push( _
                                                            clsMarkerSetChangeQueue.enumMarkerSetChanges.msn_MarkerAdded, _
                                                            Me.Groups(Me.i__SyncGroup), _
                                                            .Group, _
                                                            .Marker(Iz), _
                                                            .Marker(Iz).Marker, _
                                                            Iz, _
                                                            "Renamed marker restored")
                                                        Me.NotificationQueue.Push( _
                                                            clsMarkerSetChangeQueue.enumMarkerSetChanges.msn_MarkerModified, _
                                                            Me.Groups(Me.i__SyncGroup), _
                                                            .Group, _
                                                            .Marker(Iz), _
                                                            Nothing, _
                                                            -1, _
                                                            "")
                                                        Me.b__SyncMarkerSetStatusActive = True
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next

                                    ' The search for new markers runs only if the removal checks
                                    ' above left the queue idle. Otherwise the group still counts
                                    ' as checked for this pass, and the active flag makes the
                                    ' whole cycle run again.
                                    If Me.NotificationQueue.IsBusy Then
                                        Me.b__SyncMarkerSetStatusActive = True
                                    Else
                                        Dim o_Marker As clsMarker = Nothing
                                        Dim o_MMMarker As MM.MapMarker = Nothing

                                        ' Every document marker in the group that has no tracked
                                        ' counterpart by GUID is announced as added. The notice
                                        ' carries index -1 and no clsMarker, since
                                        ' FindMarkerByGUID returned none.
                                        For Each o_MMMarker In DirectCast(.Group, MM.IMapMarkerGroup)
                                            o_Marker = .FindMarkerByGUID(o_MMMarker, True)
                                            If (o_Marker Is Nothing) Then
                                                Me.NotificationQueue.Push( _
                                                    clsMarkerSetChangeQueue.enumMarkerSetChanges.msn_MarkerAdded, _
                                                    Me.Groups(Me.i__SyncGroup), _
                                                    .Group, _
                                                    Nothing, _
                                                    o_MMMarker, _
                                                    -1, _
                                                    "New marker added")
                                                Me.NotificationQueue.Push( _
                                                    clsMarkerSetChangeQueue.enumMarkerSetChanges.msn_MarkerModified, _
                                                    Me.Groups(Me.i__SyncGroup), _
                                                    .Group, _
                                                    Nothing, _
                                                    o_MMMarker, _
                                                    -1, _
                                                    "")
                                                Me.b__SyncMarkerSetStatusActive = True
                                            End If
                                        Next
                                        o_Marker = Nothing
                                        o_MMMarker = Nothing
                                    End If
                                End If
                            End If
                        End With

                        ' Advances after every non-busy check, including groups already flagged as
                        ' deleted, which pass through without any work.
                        Me.i__SyncGroup = Me.i__SyncGroup + 1
                    End If
                End If

                ' Past the last group, or at once when there are no groups, the cycle moves on to
                ' looking for new groups.
                If Me.i__SyncGroup >= Me.i__Groups Then
                    Me.e__SyncMarkerSetStatus = enumSyncMarkerSetStatus.mss_CheckNew
                    Me.i__SyncGroup = 0
                End If

            ' Examines every non-mandatory group type in this single call and reports at most one
            ' new group per type. Types skipped because the queue was busy are looked at again on
            ' the next pass, which the active flag forces.
            Case enumSyncMarkerSetStatus.mss_CheckNew
                Dim o_AddedGroup As MM.MapMarkerGroup = Nothing

                For Each e_Type As MM.MmMapMarkerGroupType In Utilities.e_NonMandatoryGroupTypes
                    If Me.NotificationQueue.IsBusy Then
                        Me.b__SyncMarkerSetStatusActive = True
                    Else
                        o_AddedGroup = Me.f_FindAddedGroup(e_Type)
                        If Not (o_AddedGroup Is Nothing) Then
                            ' A newly found group has no clsMarkerGroup yet, so its notices carry
                            ' only the document group, with display order 0.
                            Me.NotificationQueue.Push( _
                                                    clsMarkerSetChangeQueue.enumMarkerSetChanges.msn_GroupAdded, _
                                                    Nothing, _
                                                    o_AddedGroup, _
                                                    Nothing, _
                                                    Nothing, _
                                                    0, _
                                                    "New group detected: " & o_AddedGroup.Name)
                            Me.NotificationQueue.Push( _
                                                    clsMarkerSetChangeQueue.enumMarkerSetChanges.msn_GroupModified, _
                                                    Nothing, _
                                                    o_AddedGroup, _
                                                    Nothing, _
                                                    Nothing, _
                                                    0, _
                                                    "")
                            Me.b__SyncMarkerSetStatusActive = True
                        End If
                    End If
                Next e_Type

                o_AddedGroup = Nothing

                Me.e__SyncMarkerSetStatus = enumSyncMarkerSetStatus.mss_Stopping

            ' A pass that pushed anything, or met a busy queue, starts over from mss_Start. The
            ' cycle therefore keeps running until a whole pass finds nothing, and only then
            ' settles in mss_Stopped.
            Case enumSyncMarkerSetStatus.mss_Stopping
                If Me.b__SyncMarkerSetStatusActive Then
                    Me.e__SyncMarkerSetStatus = enumSyncMarkerSetStatus.mss_Start
                Else
                    Me.e__SyncMarkerSetStatus = enumSyncMarkerSetStatus.mss_Stopped
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Collects the document groups and the live tracked groups of one type. Only when the document
    ''' has more of them does it return the first document group whose name matches no tracked
    ''' group's RawName(False); otherwise it returns Nothing. Names are compared case-sensitively.
    ''' Example: document text groups A, B, C against tracked A, B gives 3 &gt; 2, and C is
    ''' returned. With equal counts nothing is searched, even if the names differ.
    ''' </summary>
    Private Function f_FindAddedGroup(ByVal e_Type As MM.MmMapMarkerGroupType) _
    As MM.MapMarkerGroup
        ' Find out if a new group has been born
        Dim b_Exists As Boolean
        Dim o_Found As MM.MapMarkerGroup

        Dim i_DocGroups As Integer = 0
        Dim i_TrackedGroups As Integer = 0

        Dim o_DocGroups() As MM.MapMarkerGroup = Nothing
        Dim o_TrackedGroups() As clsMarkerGroup = Nothing

        ' Get marker groups of type e_Type in physical doc
        With o__Map.Document
            ' The document collection is 1-based. Both temporary arrays grow by one slot per
            ' match.
            For Iz As Integer = 1 To .MapMarkerGroups.Count
                If .MapMarkerGroups.Item(Iz).Type = e_Type Then
                    ReDim Preserve o_DocGroups(i_DocGroups)
                    o_DocGroups(i_DocGroups) = .MapMarkerGroups.Item(Iz)
                    i_DocGroups = i_DocGroups + 1
                End If
            Next
        End With

        ' Get marker groups of type e_Type in marker set
        o_Found = Nothing

        For Iz As Integer = 0 To Me.i__Groups - 1
            If Not (Me.Groups(Iz).IsDeleted) Then
                If Me.Groups(Iz).Type = e_Type Then
                    ReDim Preserve o_TrackedGroups(i_TrackedGroups)
                    o_TrackedGroups(i_TrackedGroups) = Me.Groups(Iz)
                    i_TrackedGroups = i_TrackedGroups + 1
                End If
            End If
        Next

        ' Look for document groups that are not tracked
        If i_DocGroups > i_TrackedGroups Then
            For Iz As Integer = 0 To i_DocGroups - 1
                b_Exists = False
                For Iy As Integer = 0 To i_TrackedGroups - 1
                    If String.Compare(DirectCast(o_DocGroups(Iz), MM.IMapMarkerGroup).Name, _
                    o_TrackedGroups(Iy).RawName(False)) = 0 Then
                        b_Exists = True
                        Exit For
                    End If
                Next
                If Not (b_Exists) Then
                    o_Found = o_DocGroups(Iz)
                    Exit For
                End If
            Next
        End If

        ' Clean up temp collections
        For Iz As Integer = 0 To i_DocGroups - 1
            o_DocGroups(Iz) = Nothing
        Next
        o_DocGroups = Nothing

        For Iz As Integer = 0 To i_TrackedGroups - 1
            o_TrackedGroups(Iz) = Nothing
        Next
        o_TrackedGroups = Nothing

        Return o_Found
    End Function
#End Region

#Region " Marker cache management "
    ''' <summary>
    ''' Three append-only caches of values known to be used by some live group, each with its own
    ''' count; the arrays start empty with upper bound -1. Only hits are cached, so a value that is
    ''' not in use is checked against the groups again on every call. RemoveFromMarkerCaches blanks
    ''' entries rather than removing them, so each count also covers blanked slots.
    ''' </summary>
    Private e__StockIconCache(-1) As MM.MmStockIcon
    Private i__StockIconCache As Integer = 0

    Private s__CustomIconCache(-1) As String
    Private i__CustomIconCache As Integer = 0

    Private s__TextLabelCache(-1) As String
    Private i__TextLabelCache As Integer = 0

    ''' <summary>
    ''' Returns True when any live group has the icon. It checks the cache before scanning the
    ''' groups and caches the first hit. The value 1 is never looked up and always returns False.
    ''' RemoveFromMarkerCaches writes that same value into freed slots, so a freed slot never
    ''' produces a hit.
    ''' </summary>
    Friend Function ContainsStockIcon(ByVal e_StockIcon As MM.MmStockIcon) As Boolean
        Dim b_Retval As Boolean = False

        If e_StockIcon <> CType(1, MM.MmStockIcon) Then
            For Iz As Integer = 0 To Me.i__StockIconCache - 1
                If e_StockIcon = Me.e__StockIconCache(Iz) Then
                    b_Retval = True
                    Exit For
                End If
            Next

            If Not (b_Retval) Then
                For Iz As Integer = 0 To Me.i__Groups - 1
                    If Not (Me.Groups(Iz).IsDeleted) Then
                        If Me.Groups(Iz).HasStockIcon(e_StockIcon) Then
                            b_Retval = True

                            ReDim Preserve Me.e__StockIconCache(Me.i__StockIconCache)
                            Me.e__StockIconCache(Me.i__StockIconCache) = e_StockIcon
                            Me.i__StockIconCache = Me.i__StockIconCache + 1

                            Exit For
                        End If
                    End If
                Next
            End If
        End If

        Return b_Retval
    End Function
    ''' <summary>
    ''' Same pattern, keyed by custom icon signature and compared exactly. An empty signature
    ''' returns False at once, which also means blanked cache slots can never match.
    ''' </summary>
    Friend Function ContainsCustomIcon(ByVal s_CustomIconSig As String) As Boolean
        Dim b_Retval As Boolean = False

        If s_CustomIconSig.Length > 0 Then
            For Iz As Integer = 0 To Me.i__CustomIconCache - 1
                If s_CustomIconSig = Me.s__CustomIconCache(Iz) Then
                    b_Retval = True
                    Exit For
                End If
            Next

            If Not (b_Retval) Then
                For Iz As Integer = 0 To Me.i__Groups - 1
                    If Not (Me.Groups(Iz).IsDeleted) Then
                        If Me.Groups(Iz).HasCustomIcon(s_CustomIconSig) Then
                            b_Retval = True

                            ReDim Preserve Me.s__CustomIconCache(Me.i__CustomIconCache)
                            Me.s__CustomIconCache(Me.i__CustomIconCache) = s_CustomIconSig
                            Me.i__CustomIconCache = Me.i__CustomIconCache + 1

                            Exit For
                        End If
                    End If
                Next
            End If
        End If

        Return b_Retval
    End Function
    Friend Function ContainsTextLabel(ByVal s_TextLabel As String) As Boolean
        Dim b_Retval As Boolean = False

        ' The label is trimmed before both the cache lookup and the group scan, and the cache
        ' comparison ignores case, so " Urgent " and "urgent" hit the same cached entry. A label
        ' that is empty or all spaces returns False.
        s_TextLabel = s_TextLabel.Trim

        If s_TextLabel.Length > 0 Then
            For Iz As Integer = 0 To Me.i__TextLabelCache - 1
                If String.Compare(s_TextLabel, Me.s__TextLabelCache(Iz), True) = 0 Then
                    b_Retval = True
                    Exit For
                End If
            Next

            If Not (b_Retval) Then
                For Iz As Integer = 0 To Me.i__Groups - 1
                    If Not (Me.Groups(Iz).IsDeleted) Then
                        If Me.Groups(Iz).HasTextLabel(s_TextLabel) Then
                            b_Retval = True

                            ReDim Preserve Me.s__TextLabelCache(Me.i__TextLabelCache)
                            Me.s__TextLabelCache(Me.i__TextLabelCache) = s_TextLabel
                            Me.i__TextLabelCache = Me.i__TextLabelCache + 1

                            Exit For
                        End If
                    End If
                Next
            End If
        End If

        Return b_Retval
    End Function
    ''' <summary>
    ''' Blanks the first cache entry that matches the marker, so the next Contains call for that
    ''' value rescans the live groups instead of answering from the cache. For icon groups, the
    ''' marker's IconType chooses between the stock and custom caches; for text and emoticon groups,
    ''' its RawName is compared ignoring case. Returns True only if an entry was blanked. Counts and
    ''' array sizes never shrink.
    ''' </summary>
    Friend Function RemoveFromMarkerCaches(ByVal o_Marker As clsMarker) As Boolean
        Dim b_Retval As Boolean = False

        Select Case o_Marker.Type
            Case MM.MmMapMarkerGroupType.mmGroupTypeStockIcon, _
            MM.MmMapMarkerGroupType.mmGroupTypeCustomIcon
                Select Case o_Marker.IconType
                    Case MM.MmIconType.mmIconStock
                        Dim e_StockIcon As MM.MmStockIcon = o_Marker.StockIcon

                        For Iz As Integer = 0 To Me.i__StockIconCache - 1
                            If e_StockIcon = Me.e__StockIconCache(Iz) Then
                                Me.e__StockIconCache(Iz) = CType(1, MM.MmStockIcon)
                                b_Retval = True
                                Exit For
                            End If
                        Next

                    Case MM.MmIconType.mmIconCustom
                        Dim s_CustomIconSig As String = o_Marker.CustomIconSig

                        For Iz As Integer = 0 To Me.i__CustomIconCache - 1
                            If s_CustomIconSig = Me.s__CustomIconCache(Iz) Then
                                Me.s__CustomIconCache(Iz) = ""
                                b_Retval = True
                                Exit For
                            End If
                        Next
                End Select

            Case MM.MmMapMarkerGroupType.mmGroupTypeTextEmoticon, _
            MM.MmMapMarkerGroupType.mmGroupTypeTextLabel
                Dim s_TextLabel As String = o_Marker.RawName

                For Iz As Integer = 0 To Me.i__TextLabelCache - 1
                    If String.Compare(s_TextLabel, Me.s__TextLabelCache(Iz), True) = 0 Then
                        Me.s__TextLabelCache(Iz) = ""
                        b_Retval = True
                        Exit For
                    End If
                Next
        End Select

        Return b_Retval
    End Function
    ''' <summary>
    ''' With all counts at 0, no loop indexes the released arrays. ReDim Preserve in the Contains
    ''' methods creates them again on the next hit.
    ''' </summary>
    Friend Sub FlushMarkerCaches()
        Me.i__StockIconCache = 0
        Me.e__StockIconCache = Nothing

        Me.i__CustomIconCache = 0
        Me.s__CustomIconCache = Nothing

        Me.i__TextLabelCache = 0
        Me.s__TextLabelCache = Nothing
    End Sub
#End Region

#Region " HasAutoMarkers flag "
    Friend Property HasAutoMarkers() As Boolean
        Get
            Return Me.b__HasAutoMarkers
        End Get
        Set(ByVal value As Boolean)
            Me.b__HasAutoMarkers = value
        End Set
    End Property
#End Region

#Region " TaskComplete marker "
    Friend Property TaskCompleteMarker() As clsMarker
        Get
            Return Me.o__TaskCompleteMarker
        End Get
        Set(ByVal value As clsMarker)
            Me.o__TaskCompleteMarker = value
        End Set
    End Property
#End Region

#Region " Marker group indexer "
    ''' <summary>
    ''' Returns Nothing for an index outside 0 to Count - 1 instead of throwing. Deleted groups are
    ''' still returned, so callers check IsDeleted.
    ''' </summary>
    Default Friend ReadOnly Property Group(ByVal i_Index As Integer) As clsMarkerGroup
        Get
            If (i_Index >= 0) And (i_Index <= (Me.i__Groups - 1)) Then
                Return Me.Groups(i_Index)
            Else
                Return Nothing
            End If
        End Get
    End Property
#End Region

#Region " Map-level display settings "
    ''' <summary>
    ''' With b_ReadCustomConfig True, the document setting is read directly, falling back to
    ''' B_DefRollupCT, and nothing is cached. Otherwise the value is resolved once: from the
    ''' document setting when the map has a custom configuration, else from the global option
    ''' DefconRollupCT. Example: with no custom configuration and DefconRollupCT True, exb_True is
    ''' cached, and later changes to the option are not seen until HasConfiguration resets the
    ''' cache.
    ''' </summary>
    Friend Property RollupCT(Optional ByVal b_ReadCustomConfig As Boolean = False) As Boolean
        Get
            If b_ReadCustomConfig Then
                Return Utilities.f_ReadDocSetting( _
                    o__Map.Document, _
                    "RollupCT", _
                    Utilities.B_DefRollupCT)
            Else
                If Me.b__RollupCT = enumExtendedBoolean.exb_Neither Then
                    Me.b__RollupCT = enumExtendedBoolean.exb_False

                    ' Read from custom config if there is one, otherwise return default value
                    If Me.HasCustomConfig Then
                        If Utilities.f_ReadDocSetting( _
                            o__Map.Document, _
                            "RollupCT", _
                            Utilities.B_DefRollupCT) _
                        Then
                            Me.b__RollupCT = enumExtendedBoolean.exb_True
                        End If
                    Else
                        If Utilities.o_Options.DefconRollupCT Then
                            Me.b__RollupCT = enumExtendedBoolean.exb_True
                        End If
                    End If
                End If

                Return Utilities.f_ExboolToBool(Me.b__RollupCT)
            End If
        End Get
        Set(ByVal value As Boolean)
            ' Writes only when the converted value differs from the cached one, so repeating the
            ' same assignment does not touch the document.
            If Me.b__RollupCT <> Utilities.f_BoolToExbool(value) Then
                Me.b__RollupCT = Utilities.f_BoolToExbool(value)
                Utilities.p_WriteDocSetting( _
                    Me.o__Map.Document, _
                    "RollupCT", _
                    value, _
                    Utilities.B_DefRollupCT, _
                    True)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Resolved the same way as RollupCT, using the IncludeFiltered document key and the
    ''' DefconIncludeFiltered option.
    ''' </summary>
    Friend Property IncludeFiltered(Optional ByVal b_ReadCustomConfig As Boolean = False) As Boolean
        Get
            If b_ReadCustomConfig Then
                Return Utilities.f_ReadDocSetting( _
                    o__Map.Document, _
                    "IncludeFiltered", _
                    Utilities.B_DefIncludeFiltered)
            Else
                If Me.b__IncludeFiltered = enumExtendedBoolean.exb_Neither Then
                    Me.b__IncludeFiltered = enumExtendedBoolean.exb_False

                    ' Read from custom config if THERE IS one, otherwise return default value
                    If b_ReadCustomConfig Or Me.HasCustomConfig Then
                        If Utilities.f_ReadDocSetting( _
                            Me.o__Map.Document, _
                            "IncludeFiltered", _
                            Utilities.B_DefIncludeFiltered) _
                        Then
                            Me.b__IncludeFiltered = enumExtendedBoolean.exb_True
                        End If
                    Else
                        If Utilities.o_Options.DefconIncludeFiltered Then
                            Me.b__IncludeFiltered = enumExtendedBoolean.exb_True
                        End If
                    End If
                End If

                Return Utilities.f_ExboolToBool(Me.b__IncludeFiltered)
            End If
        End Get
        Set(ByVal value As Boolean)
            If Me.b__IncludeFiltered <> Utilities.f_BoolToExbool(value) Then
                Me.b__IncludeFiltered = Utilities.f_BoolToExbool(value)
                Utilities.p_WriteDocSetting( _
                    Me.o__Map.Document, _
                    "IncludeFiltered", _
                    value, _
                    Utilities.B_DefIncludeFiltered, _
                    True)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same scheme, using the HideCompleted key and the DefconHideCompleted option. f_CanShowTopic
    ''' and p_GroupLegendsTransaction read HideCompleted from the map, not from this property.
    ''' </summary>
    Friend Property HideCompleted(Optional ByVal b_ReadCustomConfig As Boolean = False) As Boolean
        Get
            If b_ReadCustomConfig Then
                Return Utilities.f_ReadDocSetting( _
                    Me.o__Map.Document, _
                    "HideCompleted", _
                    Utilities.B_DefHideCompleted)
            Else
                If Me.b__HideCompleted = enumExtendedBoolean.exb_Neither Then
                    Me.b__HideCompleted = enumExtendedBoolean.exb_False

                    ' Read from custom config if THERE IS one, otherwise return default value
                    If b_ReadCustomConfig Or Me.HasCustomConfig Then
                        If Utilities.f_ReadDocSetting( _
                            Me.o__Map.Document, _
                            "HideCompleted", _
                            Utilities.B_DefHideCompleted) _
                        Then
                            Me.b__HideCompleted = enumExtendedBoolean.exb_True
                        End If
                    Else
                        If Utilities.o_Options.DefconHideCompleted Then
                            Me.b__HideCompleted = enumExtendedBoolean.exb_True
                        End If
                    End If
                End If

                Return Utilities.f_ExboolToBool(Me.b__HideCompleted)
            End If
        End Get
        Set(ByVal value As Boolean)
            If Me.b__HideCompleted <> Utilities.f_BoolToExbool(value) Then
                Me.b__HideCompleted = Utilities.f_BoolToExbool(value)
                Utilities.p_WriteDocSetting( _
                    Me.o__Map.Document, _
                    "HideCompleted", _
                    value, _
                    Utilities.B_DefHideCompleted, _
                    True)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same scheme, but the value is stored under the document key EditFromTreeview, so searching
    ''' the document for the property name will not find it.
    ''' </summary>
    Friend Property SetFromIndex(Optional ByVal b_ReadCustomConfig As Boolean = False) As Boolean
        Get
            If b_ReadCustomConfig Then
                Return Utilities.f_ReadDocSetting( _
                    Me.o__Map.Document, _
                    "EditFromTreeview", _
                    Utilities.B_DefSetFromIndex)
            Else
                If Me.b__SetFromIndex = enumExtendedBoolean.exb_Neither Then
                    Me.b__SetFromIndex = enumExtendedBoolean.exb_False

                    ' Read from custom config if THERE IS one, otherwise return default value
                    If b_ReadCustomConfig Or Me.HasCustomConfig Then
                        If Utilities.f_ReadDocSetting( _
                            Me.o__Map.Document, _
                            "EditFromTreeview", _
                            Utilities.B_DefSetFromIndex) _
                        Then
                            Me.b__SetFromIndex = enumExtendedBoolean.exb_True
                        End If
                    Else
                        If Utilities.o_Options.DefconSetFromIndex Then
                            Me.b__SetFromIndex = enumExtendedBoolean.exb_True
                        End If
                    End If
                End If

                Return Utilities.f_ExboolToBool(Me.b__SetFromIndex)
            End If
        End Get
        Set(ByVal value As Boolean)
            If Me.b__SetFromIndex <> Utilities.f_BoolToExbool(value) Then
                Me.b__SetFromIndex = Utilities.f_BoolToExbool(value)
                Utilities.p_WriteDocSetting( _
                    Me.o__Map.Document, _
                    "EditFromTreeview", _
                    value, _
                    Utilities.B_DefSetFromIndex, _
                    True)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same scheme, using the IgnoreLegends key. GetMarkers reads this property from the map's
    ''' session marker set, not from the set it is running on.
    ''' </summary>
    Friend Property IgnoreLegends(Optional ByVal b_ReadCustomConfig As Boolean = False) As Boolean
        Get
            If b_ReadCustomConfig Then
                Return Utilities.f_ReadDocSetting( _
                    Me.o__Map.Document, _
                    "IgnoreLegends", _
                    Utilities.B_DefIgnoreLegends)
            Else
                If Me.b__IgnoreLegends = enumExtendedBoolean.exb_Neither Then
                    Me.b__IgnoreLegends = enumExtendedBoolean.exb_False

                    ' Read from custom config if THERE IS one, otherwise return default value
                    If b_ReadCustomConfig Or Me.HasCustomConfig Then
                        If Utilities.f_ReadDocSetting( _
                            Me.o__Map.Document, _
                            "IgnoreLegends", _
                            Utilities.B_DefIgnoreLegends) _
                        Then
                            Me.b__IgnoreLegends = enumExtendedBoolean.exb_True
                        End If
                    Else
                        If Utilities.o_Options.DefconIgnoreLegends Then
                            Me.b__IgnoreLegends = enumExtendedBoolean.exb_True
                        End If
                    End If
                End If

                Return Utilities.f_ExboolToBool(Me.b__IgnoreLegends)
            End If
        End Get
        Set(ByVal value As Boolean)
            If Me.b__IgnoreLegends <> Utilities.f_BoolToExbool(value) Then
                Me.b__IgnoreLegends = Utilities.f_BoolToExbool(value)
                Utilities.p_WriteDocSetting( _
                    Me.o__Map.Document, _
                    "IgnoreLegends", _
                    value, _
                    Utilities.B_DefIgnoreLegends, _
                    True)
            End If
        End Set
    End Property
#End Region

#Region " InsertGroupLegends routine "
    ''' <summary>
    ''' Declared WithEvents so that Start raises Execute into p_GroupLegendsTransaction. It holds a
    ''' transaction only while InsertGroupLegends runs.
    ''' </summary>
    Private WithEvents m_GroupLegendsTransaction As MM.Transaction = Nothing
    ''' <summary>
    ''' Runs the legend building inside a non-undoable document transaction with topic events
    ''' suspended. It blocks, first for 10 ms and then polling every 5 ms, until the transaction
    ''' stops executing, and only then restores events. If no transaction can be created, the same
    ''' routine runs directly on the document without suspending events.
    ''' </summary>
    Friend Sub InsertGroupLegends()
        Dim b_EventsState As Boolean

        Me.m_GroupLegendsTransaction = o__Map.Document.NewTransaction("MmPowerMarkersAddin.TO.3")

        If Not (Me.m_GroupLegendsTransaction Is Nothing) Then
            Me.m_GroupLegendsTransaction.IsUndoable = False

            Events.p_SuspendTopicEvents(b_EventsState)

            Me.m_GroupLegendsTransaction.Start()
            System.Threading.Thread.Sleep(10)
            Do Until Not (Me.m_GroupLegendsTransaction.IsExecuting)
                System.Threading.Thread.Sleep(5)
            Loop

            Events.p_RestoreTopicEvents(b_EventsState)
        Else
            p_GroupLegendsTransaction(o__Map.Document)
        End If

        Me.m_GroupLegendsTransaction = Nothing
    End Sub
    ''' <summary>
    ''' Builds a legend tree under the selected topic, or under a new legends topic added to the
    ''' visible central topic when nothing is selected. Live groups are ordered first by
    ''' e_GroupTypeOrder and then by their position in Groups. Each gets its own subtopic, with one
    ''' child per displayable marker, and the group topic is collapsed afterwards. Exceptions are
    ''' caught per group, so a failing group is logged and the rest are still built.
    ''' </summary>
    Private Sub p_GroupLegendsTransaction(ByVal m_Document As MM.Document) Handles m_GroupLegendsTransaction.Execute
        Dim o_MainTopic As MM.Topic = Nothing
        Dim o_NewTopic As MM.Topic = Nothing
        Dim o_GroupLegend As clsTopicWrapper = Nothing

        If Not (Utilities.f_GetPrimarySelection(o_MainTopic, m_Document)) Then
            o_MainTopic = m_Document.VisibleCentralTopic.AddSubTopic( _
                Utilities.f_Format( _
                My.Resources.MmPowerMarkersAddin.T_AL_Plural, _
                "%1%"))
        End If

        For Each e_Type As MM.MmMapMarkerGroupType In Utilities.e_GroupTypeOrder
            For Iz As Integer = 0 To (Me.i__Groups - 1)
                If Not Me.Groups(Iz).IsDeleted Then
                    If Me.Groups(Iz).Type = e_Type Then
                        Try
                            ' AttachGroupLegend and WriteGroupLegend record the group's type,
                            ' name, mutex flag and behaviour on the new topic before any marker
                            ' children are added.
                            o_NewTopic = o_MainTopic.AddSubTopic(Me.Groups(Iz).Name)
                            Utilities.o_ActiveLegends.AttachGroupLegend(o_NewTopic, True)
                            Utilities.o_ActiveLegends.WriteGroupLegend( _
                                o_NewTopic, _
                                Me.Groups(Iz).Type, _
                                Me.Groups(Iz).Name, _
                                Me.Groups(Iz).IsMutex, _
                                Me.Groups(Iz).Behaviour, _
                                True)

                            For Iy As Integer = 0 To (Me.Groups(Iz).Count - 1)
                                If Me.Groups(Iz).Marker(Iy).IsDisplayable Then
                                    ' Do not add unknown marker legends to map.
                                    If Not (Me.Groups(Iz).Marker(Iy).RawName(False) = _
                                        Utilities.f_Format( _
                                            My.Resources.MmPowerMarkersAddin.T_MarkerType_Unknown, _
                                            "%1%")) Then

                                        ' Each marker topic is wrapped only long enough to apply
                                        ' the marker with SetMarker and write its legend data; the
                                        ' wrapper is destroyed straight away.
                                        o_GroupLegend = New clsTopicWrapper( _
                                            o_NewTopic.AddSubTopic( _
                                            Me.Groups(Iz).Marker(Iy).Name), _
                                            Me.Map.HideCompleted)
                                        Me.Groups(Iz).Marker(Iy).SetMarker(o_GroupLegend, True)
                                        Utilities.o_ActiveLegends.WriteMarkerLegend( _
                                            o_GroupLegend.Topic, _
                                            True, _
                                            True, _
                                            Me.Groups(Iz).Type)
                                        o_GroupLegend.Destroy() : o_GroupLegend = Nothing
                                    End If
                                End If
                            Next Iy

                            o_NewTopic.SetLevelOfDetail(0)
                        Catch ex As System.Exception
                            Utilities.p_HandleError("In p_GroupLegendsTransaction()", "", ex)
                        End Try
                    End If
                End If
            Next Iz
        Next e_Type

        o_NewTopic = Nothing
        o_MainTopic = Nothing

        If Not (o_GroupLegend Is Nothing) Then
            o_GroupLegend.Destroy() : o_GroupLegend = Nothing
        End If
    End Sub
#End Region

#Region " Marker group creation and destruction "
    ''' <summary>
    ''' Rebuilds the set from scratch. It clears the cached configuration flags, destroys the
    ''' current groups, flushes pending notifications, and then loads document groups type by type
    ''' in e_GroupTypeOrder. Display order counts every document group of a listed type, including
    ''' ones LoadGroup skips, so positions can have gaps when only managed groups are loaded.
    ''' Example with order [icon, text] and groups T1, I1, T2: I1 gets 0, T1 gets 1 and T2 gets 2.
    ''' Groups of a type missing from e_GroupTypeOrder are not loaded.
    ''' </summary>
    Friend Sub LoadGroups(Optional ByVal b_LoadMarkers As Boolean = True)
        ' Go through supported marker group types, load marker groups
        Dim o_MapGroup As MM.MapMarkerGroup = Nothing
        Dim i_DisplayOrder As Integer = 0

        ' Kill all existing marker groups. This can leave artefacts on the marker legends
        ' as stale default markers accumulate.

        Me.HasConfiguration = False
        Me.p_DestroyGroups()
        If Not (Me.o__NotificationQueue Is Nothing) Then
            Me.o__NotificationQueue.FlushAll()
        End If

        For Each e_Type As MM.MmMapMarkerGroupType In Utilities.e_GroupTypeOrder
            For Each o_MapGroup In o__Map.Document.MapMarkerGroups
                If e_Type = o_MapGroup.Type Then
                    LoadGroup(o_MapGroup, i_DisplayOrder, b_LoadMarkers)
                    i_DisplayOrder = i_DisplayOrder + 1
                End If
            Next
        Next

        ' Set only after every group is in place. ResetCheckForEdits then starts the edit check
        ' from group 0 over the new groups.
        Me.b__GroupsLoaded = True
        Me.ResetCheckForEdits()
        o_MapGroup = Nothing
    End Sub
    ''' <summary>
    ''' Reads the group's behaviour, using the custom configuration only when HasCustomConfig is
    ''' True, and validates it against the mutex flag and type. The group is created unless the set
    ''' holds managed groups only and the behaviour comes out unmanaged; in that case Nothing is
    ''' returned and no index is used up. Markers are loaded only when b_LoadMarkers is True.
    ''' </summary>
    Friend Function LoadGroup( _
    ByVal m_Group As MM.MapMarkerGroup, _
    ByVal i_DisplayOrder As Integer, _
    Optional ByVal b_LoadMarkers As Boolean = True) _
    As clsMarkerGroup
        Dim e_Behaviour As enumManagedBehaviour = enumManagedBehaviour.mgb_Unmanaged
        Dim e_Type As MM.MmMapMarkerGroupType = m_Group.Type
        Dim b_IsMutex As Boolean = False
        Dim o_NewGroup As clsMarkerGroup = Nothing

        ' Load specific marker group.
        b_IsMutex = m_Group.MutuallyExclusive
        e_Behaviour = Utilities.f_ValidateGroupBehaviour( _
            Utilities.f_ReadBehaviourFromGroup( _
                Me.o__Map.Document, _
                m_Group, _
                Me.HasCustomConfig, _
                enumManagedBehaviour.mgb_Unmanaged), _
            b_IsMutex, _
            e_Type)

        ' Equivalent to: not managed-only, or the behaviour is something other than mgb_Unmanaged.
        If Not (Me.b__ManagedGroupsOnly) Or _
        (Me.b__ManagedGroupsOnly And Not (e_Behaviour = enumManagedBehaviour.mgb_Unmanaged)) Then
            o_NewGroup = Me.CreateGroup(m_Group, i_DisplayOrder, e_Type, b_IsMutex, e_Behaviour)

            If b_LoadMarkers Then
                o_NewGroup.LoadMarkers()
            End If
        End If

        Return o_NewGroup
    End Function
    ''' <summary>
    ''' Appends a group without reading the document. The new group receives its own array index,
    ''' the same index that GetMarkers, RemoveSignedMarkers and the hot-list code use for it. The
    ''' count is raised only after the group is stored. After p_DestroyGroups, the first ReDim
    ''' Preserve here shrinks the old array back to one slot.
    ''' </summary>
    Friend Function CreateGroup( _
    ByVal m_Group As MM.MapMarkerGroup, _
    ByVal i_DisplayOrder As Integer, _
    ByVal e_Type As MM.MmMapMarkerGroupType, _
    ByVal b_IsMutex As Boolean, _
    ByVal e_Behaviour As enumManagedBehaviour) _
    As clsMarkerGroup
        ' Load specific marker group.
        ReDim Preserve Me.Groups(Me.i__Groups)

        Me.Groups(Me.i__Groups) = New clsMarkerGroup( _
            o__Map, _
            Me, _
            m_Group, _
            Me.i__Groups, _
            e_Type, _
            b_IsMutex, _
            e_Behaviour, _
            i_DisplayOrder)

        CreateGroup = Me.Groups(Me.i__Groups)

        Me.i__Groups = Me.i__Groups + 1
    End Function
#End Region

#Region " Marker signature processing routines "
    ''' <summary>
    ''' Fills two lists of marker indexes for a topic, both indexed by group position:
    ''' o_PhysicalLists through GetPhysicalMarkers and o_AutoLists through GetAutoMarkers. Either
    ''' argument may be Nothing to skip that half. Only live managed groups contribute.
    ''' </summary>
    Friend Sub GetMarkers( _
    ByVal o_Topic As clsTopicWrapper, _
    ByVal o_PhysicalLists As clsIntLists, _
    ByVal o_AutoLists As clsIntLists)
        Dim b_FilterMarker As Boolean = False
        Dim i_ShowLegend As Integer = -1

        ' Get all marker indexes into respective clsIntLists structures...

        If Not (o_PhysicalLists Is Nothing) Then
            For Iz As Integer = 0 To Me.i__Groups - 1
                If Not (Me.Groups(Iz).IsDeleted) Then
                    If Me.Groups(Iz).IsManaged Then
                        b_FilterMarker = False

                        ' When legends are ignored, markers on a topic that is a marker legend for
                        ' this group's type are filtered, unless the topic text starts with "#".
                        ' That text test runs at most once per call and is reused for later
                        ' groups. Example: a legend topic titled "#Priority" sets i_ShowLegend to
                        ' 1, so its markers are kept.
                        If Me.o__Map.SessionMarkerSet.IgnoreLegends(False) Then
                            ' Check for markers to be filtered.
                            b_FilterMarker = o_Topic.IsMarkerLegendByType(Me.Groups(Iz).Type)

                            If b_FilterMarker Then
                                If i_ShowLegend < 0 Then
                                    i_ShowLegend = CInt(IIf(o_Topic.Text(True).StartsWith("#"), 1, 0))
                                End If

                                b_FilterMarker = (i_ShowLegend = 0)
                            End If
                        End If

                        Me.Groups(Iz).GetPhysicalMarkers( _
                            o_Topic, _
                            b_FilterMarker, _
                            o_PhysicalLists)
                    End If
                End If
            Next
        End If

        If Not (o_AutoLists Is Nothing) Then
            ' Legend groups do not have auto markers: automark exceptions
            ' are handled in the primary marker group legends.
            If Not (o_Topic.IsGroupLegend) Then
                For Iz As Integer = 0 To Me.i__Groups - 1
                    If Not (Me.Groups(Iz).IsDeleted) Then
                        If Me.Groups(Iz).IsManaged Then
                            If Me.Groups(Iz).HasAutoMarkers Then
                                ' Skip marker group legends here.
                                If Not (o_Topic.IsMarkerLegendByType(Me.Groups(Iz).Type)) Then
                                    Me.Groups(Iz).GetAutoMarkers(o_Topic, o_AutoLists)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each selected signature is matched against every live managed group whose signature is a
    ''' prefix of it. The matching marker is removed from the topic and dropped from that group's
    ''' entry in o_PhysicalLists, which must be indexed by group position, as GetMarkers builds it.
    ''' Returns True if anything was removed.
    ''' </summary>
    Friend Function RemoveSignedMarkers( _
    ByVal o_Topic As clsTopicWrapper, _
    ByVal o_SigList As clsSignatureList, _
    ByVal o_PhysicalLists As clsIntLists, _
    ByVal b_Abandoned As Boolean) _
    As Boolean
        ' Enumerates marker signature list and removes markers. If b_Abandoned specified,
        ' it only removes markers from abandoned groups (marker sigs with exclamation marks).
        Dim o_Groups As clsIntList = New clsIntList(Nothing, Nothing)
        Dim o_Marker As clsMarker = Nothing
        Dim b_Retval As Boolean = False

        For Iz As Integer = 0 To o_SigList.Count - 1
            If Not (b_Abandoned) Or (b_Abandoned And o_SigList.Item(Iz).Abandon) Then
                Dim s_Sig As String = o_SigList.Item(Iz).Text

                ' One signature can match several groups when one group's signature is a prefix of
                ' another's, so each candidate group is tried in turn.
                If Me.FindGroupsBySignature(s_Sig, o_Groups) Then
                    For Iy As Integer = 0 To o_Groups.Count - 1
                        If Me.Groups(o_Groups.Item(Iy)).FindMarkerBySignature( _
                            s_Sig, _
                            o_Marker) _
                        Then
                            o_Marker.RemoveMarker(o_Topic, True)
                            ' The marker index is removed from the list of the group it came from,
                            ' keeping the caller's physical lists in step with the topic.
                            If Not (o_PhysicalLists Is Nothing) Then
                                o_PhysicalLists.Item(o_Groups.Item(Iy)).Remove(o_Marker.Index)
                            End If
                            b_Retval = True
                        End If
                    Next
                End If
            End If
        Next

        o_Marker = Nothing

        o_Groups.Destroy()
        o_Groups = Nothing

        Return b_Retval
    End Function
    ''' <summary>
    ''' Clears o_GroupList, then adds the index of every live managed group whose signature begins
    ''' the given signature. Example: with group signatures "A" and "AB", the signature "AB3" yields
    ''' both indexes. Returns whether any group matched.
    ''' </summary>
    Friend Function FindGroupsBySignature _
    (ByVal s_Signature As String, _
    ByRef o_GroupList As clsIntList) _
    As Boolean
        Dim b_Retval As Boolean = False

        o_GroupList.Clear()

        For Iz As Integer = 0 To Me.i__Groups - 1
            If Not Me.Groups(Iz).IsDeleted Then
                If Me.Groups(Iz).IsManaged Then
                    If s_Signature.StartsWith(Me.Groups(Iz).Signature) Then
                        o_GroupList.Add(Iz)
                    End If
                End If
            End If
        Next

        Return o_GroupList.Count > 0
    End Function
#End Region

#Region " Topic-marker association lists routines "
    ''' <summary>
    ''' Rebuilds the hot-list entries for one topic: it calls Orphan for the topic first, then
    ''' re-adds markers from o_Local group by group. Ordering, combining and averaging groups go
    ''' through signature checks. Hot-list-only groups add every showable local marker without
    ''' signature checks, whether or not they are mutex. Groups with any other behaviour add
    ''' nothing. Entries equal to N_NoIndex are skipped.
    ''' </summary>
    Friend Sub RefreshTopicOnHotList( _
    ByVal o_Topic As clsTopicWrapper, _
    ByVal o_HotList As clsHotList, _
    ByVal o_SigList As clsSignatureList, _
    ByRef o_Local As clsIntLists, _
    ByRef o_Exherited As clsIntLists)
        o_HotList.Orphan(N_NoIndex, N_NoIndex, o_Topic.Topic)

        For Iz As Integer = 0 To Me.i__Groups - 1
            If Not Me.Groups(Iz).IsDeleted Then
                Select Case Me.Groups(Iz).Behaviour
                    Case enumManagedBehaviour.mgb_OrderForwards, _
                    enumManagedBehaviour.mgb_OrderReverse, _
                    enumManagedBehaviour.mgb_Combining, _
                    enumManagedBehaviour.mgb_Averaging
                        ' For a mutex group, only the first local marker is considered, and not
                        ' even that one when the group has exherited markers.
                        If Me.Groups(Iz).IsMutex Then
                            If Not o_Exherited.Item(Iz).IsEmpty Then
                                ' Mutex group: if there are exherited non-filtered auto
                                ' markers, they are hot.
                                ' Nothing to do here.
                            ElseIf Not o_Local.Item(Iz).IsEmpty Then
                                ' Mutex group: if there are non-filtered local markers,
                                ' only one is hot.
                                Dim i_Marker As Integer = o_Local.Item(Iz).Item(0)
                                If i_Marker <> N_NoIndex Then
                                    With Me.Groups(Iz).Marker(i_Marker)
                                        If f_CanShowTopic(Iz, i_Marker, o_Topic, o_SigList) Then
                                            ' An auto marker is added if its signature is found
                                            ' when the last flag is True, or is not found at all
                                            ' when that flag is False. A plain marker is added
                                            ' only while its signature is absent under the
                                            ' arguments False, True.
                                            If .AutoMarkerType <> clsMarker.enumAutoMarkerType.amt_None Then
                                                'Don't add exceptions if dupe sigs exist
                                                If o_SigList.ContainsMarker(.Signature(True), True, True) Then
                                                    o_HotList.Add(Iz, i_Marker, o_Topic.Topic)
                                                    'Don't augment topic if exceptions are not yet in sigList
                                                ElseIf Not (o_SigList.ContainsMarker(.Signature(True), True, False)) Then
                                                    o_HotList.Add(Iz, i_Marker, o_Topic.Topic)
                                                End If
                                            Else
                                                If Not (o_SigList.ContainsMarker(.Signature(True), False, True)) Then
                                                    ' Mutex group: if there are non-filtered local markers,
                                                    ' only one is hot.
                                                    o_HotList.Add(Iz, i_Marker, o_Topic.Topic)
                                                End If
                                            End If
                                        End If
                                    End With
                                End If
                            End If
                        Else
                            ' Non-mutex groups apply the same tests to every local marker, so
                            ' several markers of one group can be hot at once.
                            For Iy As Integer = 0 To o_Local.Item(Iz).Count - 1
                                Dim i_Marker As Integer = o_Local.Item(Iz).Item(Iy)
                                If i_Marker <> N_NoIndex Then
                                    With Me.Groups(Iz).Marker(i_Marker)
                                        If f_CanShowTopic(Iz, i_Marker, o_Topic, o_SigList) Then
                                            If .AutoMarkerType <> clsMarker.enumAutoMarkerType.amt_None Then
                                                'Don't add exceptions if dupe sigs exist
                                                If o_SigList.ContainsMarker(.Signature(True), True, True) Then
                                                    o_HotList.Add(Iz, i_Marker, o_Topic.Topic)
                                                    'Don't augment topic if exceptions are not yet in sigList
                                                ElseIf Not (o_SigList.ContainsMarker(.Signature(True), True, False)) Then
                                                    o_HotList.Add(Iz, i_Marker, o_Topic.Topic)
                                                End If
                                            Else
                                                If Not (o_SigList.ContainsMarker(Me.Groups(Iz).Marker(i_Marker).Signature(True), False, True)) Then
                                                    o_HotList.Add(Iz, i_Marker, o_Topic.Topic)
                                                End If
                                            End If
                                        End If
                                    End With
                                End If
                            Next
                        End If

                    Case enumManagedBehaviour.mgb_HotListOnly
                        For Iy As Integer = 0 To o_Local.Item(Iz).Count - 1
                            Dim i_Marker As Integer = o_Local.Item(Iz).Item(Iy)

                            If (i_Marker <> N_NoIndex) Then
                                If f_CanShowTopic(Iz, i_Marker, o_Topic, o_SigList) Then
                                    o_HotList.Add(Iz, i_Marker, o_Topic.Topic)
                                End If
                            End If
                        Next
                End Select
            End If
        Next
    End Sub
    ''' <summary>
    ''' Deleted groups, deleted markers and system markers never qualify. On a completed task, with
    ''' the map hiding completed items, hideable markers are dropped. The exception is when the
    ''' session set's TaskComplete marker signature is in the topic's signature list; then every
    ''' hideable marker stays. Any exception is traced and treated as not showable.
    ''' </summary>
    Private Function f_CanShowTopic( _
    ByVal i_GroupIndex As Integer, _
    ByVal i_MarkerIndex As Integer, _
    ByVal o_Topic As clsTopicWrapper, _
    ByVal o_Siglist As clsSignatureList) _
    As Boolean
        Dim b_Retval As Boolean = False

        Try
            If Not (Me.Groups(i_GroupIndex).IsDeleted) Then
                With Me.Groups(i_GroupIndex).Marker(i_MarkerIndex)
                    If Not (.IsDeleted) Then
                        If Not (.DynamicStatus = clsMarker.enumMarkerDynamicStatus.mds_System) Then
                            b_Retval = True

                            If o_Topic.IsCompleteTask Then
                                If Me.o__Map.HideCompleted Then
                                    ' If this marker is Hideable, it is not shown...
                                    If .IsHideable Then
                                        b_Retval = False

                                        ' ...unless this IS the Hideable (TaskComplete) marker
                                        If Not (Me.o__Map.SessionMarkerSet.TaskCompleteMarker Is Nothing) Then
                                            If o_Siglist.ContainsMarker(Me.o__Map.SessionMarkerSet.TaskCompleteMarker.Signature(True), False, True) Then
                                                b_Retval = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            End If
        Catch ex As System.Exception
            Utilities.p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, Utilities.f_Format( _
                "clsMapMarkerSet.CanShowTopic() error: %1%%n%%2%", _
                ex.Message, ex.StackTrace), False)
            b_Retval = False
        End Try

        Return b_Retval
    End Function
#End Region

#Region " Administration and maintenance routines "
    ''' <summary>
    ''' Compares each non-deleted marker of each non-deleted group with every marker in every group,
    ''' skipping only the marker itself. Example: if G0/M1 and G2/M0 share a signature, the report
    ''' contains both "at G0/M1 and G2/M0" and "at G2/M0 and G0/M1". The text ends in OK only when
    ''' no duplicate was found.
    ''' </summary>
    Friend Function Check() As String
        Dim s_Retval As String = ""
        Dim b_DupsFound As Boolean = False

        ' Check for duplicate marker sigs
        s_Retval = s_Retval & "Verifying unique marker signatures... "
        For Iz As Integer = 0 To Me.i__Groups - 1
            For Iy As Integer = 0 To Me.Groups(Iz).Count - 1
                If Not Me.Groups(Iz).IsDeleted Then
                    ' Now run through every group and every marker in each group
                    ' looking for identical marker signatures.
                    ' Simple approach with the side effect of getting
                    ' duplicates in output.
                    For Ix As Integer = 0 To Me.i__Groups - 1
                        For Iw As Integer = 0 To Me.Groups(Ix).Count - 1
                            If Not ((Iy = Iw) And (Iz = Ix)) Then
                                If Not Me.Groups(Iz).Marker(Iy).IsDeleted Then
                                    If Me.Groups(Iz).Marker(Iy).Signature(True) = _
                                    Me.Groups(Ix).Marker(Iw).Signature(True) Then
                                        b_DupsFound = True
                                        s_Retval = s_Retval & Utilities.f_Format( _
                                            "%n%Duplicate marker signature %1% " & _
                                            "at G%2%/M%3% and G%4%/M%5%", _
                                            Utilities.f_Quote( _
                                            Me.Groups(Iz).Marker(Iy).Signature(True)), _
                                            Iz.ToString, Iy.ToString, Ix.ToString, Iw.ToString)
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
            Next
        Next
        If Not (b_DupsFound) Then
            s_Retval = s_Retval & "OK"
        End If

        Return s_Retval
    End Function

    ''' <summary>
    ''' Joins the group report and the three cache reports, in that order.
    ''' </summary>
    Friend Function Dump(ByVal s_Prefix As String, ByVal b_Extended As Boolean) _
    As String
        Return Utilities.f_Format( _
            "%1%%n%%n%%2%%n%%3%%n%%4%", _
            Me.f_DumpGroups(s_Prefix, b_Extended), _
            Me.f_DumpStockIconCache(s_Prefix), _
            Me.f_DumpCustomIconCache(s_Prefix), _
            Me.f_DumpTextLabelCache(s_Prefix))
    End Function
    ''' <summary>
    ''' The header with the document name and group count is always produced; the configuration
    ''' flags and per-group dumps appear only when b_Extended is True. Reading these properties has
    ''' side effects: CheckForEdits may ask one group and advance its pointer, and HasCustomConfig
    ''' may write the document setting.
    ''' </summary>
    Private Function f_DumpGroups(ByVal s_Prefix As String, ByVal b_Extended As Boolean) _
    As String
        Dim s_Pattern As String = "%1% Marker List Document = %2% " & _
            " Marker Group count: %3%%4%"
        Dim s_Groups As String = ""

        If b_Extended Then
            s_Groups = s_Groups & _
                Utilities.f_Format("%n%HasConfiguration: %1%", Me.HasConfiguration.ToString)

            s_Groups = s_Groups & _
                Utilities.f_Format("%n%HasDefaultConfig: %1%", Me.HasDefaultConfig.ToString)

            s_Groups = s_Groups & _
                Utilities.f_Format("%n%HasCustomConfig: %1%", Me.HasCustomConfig.ToString)

            s_Groups = s_Groups & _
                Utilities.f_Format("%n%CheckForEdits: %1%", Me.CheckForEdits.ToString)

            s_Groups = s_Groups & _
                Utilities.f_Format("%n%RollupCT: %1%", Me.RollupCT.ToString)

            s_Groups = s_Groups & _
                Utilities.f_Format("%n%IncludeFiltered: %1%", Me.IncludeFiltered.ToString)

            For Iz As Integer = 0 To Me.i__Groups - 1
                s_Groups = s_Groups & Utilities.f_Format( _
                    "%n%%n%%1%", Me.Groups(Iz).Dump( _
                    s_Prefix & "G" & Iz.ToString, b_Extended))
            Next
        End If

        Return Utilities.f_Format( _
            s_Pattern, s_Prefix, _
            Utilities.f_Quote(Me.o__Map.Document.Name), _
            Utilities.f_Quote(Me.i__Groups.ToString), _
            s_Groups)
    End Function
    ''' <summary>
    ''' Blanked slots are listed as entries too, because RemoveFromMarkerCaches never lowers the
    ''' count.
    ''' </summary>
    Private Function f_DumpStockIconCache(ByVal s_Prefix As String) _
    As String
        Dim s_Pattern As String = "%1%StockIcon Cache has %2% entries:%n%%3%%n%"
        Dim s_Entries As String = ""

        For Iz As Integer = 0 To Me.i__StockIconCache - 1
            s_Entries = s_Entries & Utilities.f_Format( _
                "%1%#%2%. %3%%n%", s_Prefix, Iz.ToString, _
                Me.e__StockIconCache(Iz).ToString)
        Next
        Return Utilities.f_Format( _
            s_Pattern, s_Prefix, _
            Me.i__StockIconCache.ToString, s_Entries)
    End Function
    Private Function f_DumpCustomIconCache(ByVal s_Prefix As String) _
    As String
        Dim s_Pattern As String = "%1%Custom Icon Cache has %2% entries:%n%%3%%n%"
        Dim s_Entries As String = ""

        For Iz As Integer = 0 To Me.i__CustomIconCache - 1
            s_Entries = s_Entries & Utilities.f_Format( _
                "%1%#%2%. %3%%n%", s_Prefix, Iz.ToString, _
                Me.s__CustomIconCache(Iz))
        Next
        Return Utilities.f_Format( _
            s_Pattern, s_Prefix, _
            Me.i__CustomIconCache.ToString, s_Entries)
    End Function
    Private Function f_DumpTextLabelCache(ByVal s_Prefix As String) _
    As String
        Dim s_Pattern As String = "%1%TextLabel Cache has %2% entries:%n%%3%%n%"
        Dim s_Entries As String = ""

        For Iz As Integer = 0 To Me.i__TextLabelCache - 1
            s_Entries = s_Entries & Utilities.f_Format( _
                "%1%#%2%. %3%%n%", s_Prefix, Iz.ToString, _
                Me.s__TextLabelCache(Iz))
        Next
        Return Utilities.f_Format( _
            s_Pattern, s_Prefix, _
            Me.i__TextLabelCache.ToString, s_Entries)
    End Function

#End Region

#Region " Private routines "
    ''' <summary>
    ''' Destroys and releases each group, deleted ones included. The count is set to 0 before
    ''' ResetCheckForEdits runs, so that call only rewinds the pointer and never touches the
    ''' released groups. The Groups array keeps its size until CreateGroup shrinks it on the next
    ''' append. The marker caches and pending notifications are flushed as well, since both describe
    ''' the old groups.
    ''' </summary>
    Private Sub p_DestroyGroups()
        ' Go through and destroy the groups collection.
        For Iz As Integer = 0 To Me.i__Groups - 1
            Me.Groups(Iz).Destroy()
            Me.Groups(Iz) = Nothing
        Next

        Me.i__Groups = 0
        Me.b__GroupsLoaded = False
        Me.ResetCheckForEdits()
        Me.FlushMarkerCaches()

        If Not (Me.o__NotificationQueue Is Nothing) Then
            Me.o__NotificationQueue.FlushAll()
        End If
    End Sub
#End Region

End Class
