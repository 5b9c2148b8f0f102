' Wraps one marker group of the open map: it keeps a snapshot of the group's name, marker count,
' mutex flag, type and managed behaviour, and builds an array of clsMarker objects for it. The
' constructor only records group data and a signature; LoadMarkers then fills the array through
' CreateMarker, which GetPhysicalMarkers also uses later to append dynamic markers found on
' topics. GetPhysicalMarkers and GetAutoMarkers add marker indexes for a topic to the lists entry
' at this group's Index, and SetExheritedMarkers applies markers from those lists to a topic
' according to the behaviour, possibly prompting before it overwrites. CheckForEdits compares the
' snapshot with the live group, one marker per call, and Destroy releases the markers and back
' references.
Option Explicit On
Option Strict On

Imports Elnerex.MindManager.Interop

Friend Class clsMarkerGroup

    Private Const T_ImageGroup As String = "Group_16_v3"

    '
    ' Private member variables
    '
    Private o__Map As clsMap
    ''' <summary>
    ''' Owning set; CreateMarker searches its other groups for paired markers, and HasAutoMarkers
    ''' raises its flag too.
    ''' </summary>
    Private o__MapMarkerSet As clsMapMarkerSet
    Private m__Group As MapMarkerGroup
    ''' <summary>
    ''' Soft-delete flag; once set, every lookup and collection method below treats the group as
    ''' empty.
    ''' </summary>
    Private b__IsDeleted As Boolean = False
    Private i__Index As Integer = 0
    Private i__DisplayOrder As Integer = 0
    ''' <summary>
    ''' Marker count of the live group at construction, used only by CheckForEdits to notice added
    ''' or removed markers.
    ''' </summary>
    Private i__RawCount As Integer = 0
    Private s__Name As String = ""
    Private s__RawName As String = ""
    ''' <summary>
    ''' Built once in the constructor and never recomputed, even if the group is renamed later.
    ''' </summary>
    Private s__Signature As String = ""
    Private e__Type As MmMapMarkerGroupType
    ''' <summary>
    ''' Cache for TypeAsString; empty means it has not been computed yet.
    ''' </summary>
    Private s__TypeAsString As String = ""
    Private b__IsMutex As Boolean = False
    Private e__Behaviour As enumManagedBehaviour = enumManagedBehaviour.mgb_OrderForwards
    ''' <summary>
    ''' Number of used slots in o__Markers. Every loop runs only to i__Count - 1, because
    ''' p_DestroyMarkers resets this to zero without shrinking the array.
    ''' </summary>
    Private i__Count As Integer = 0
    ''' <summary>
    ''' Stays Nothing until the first marker is created, which is safe because every access is
    ''' guarded by i__Count.
    ''' </summary>
    Private o__Markers() As clsMarker = Nothing
    Private b__HasAutoMarkers As Boolean = False
    ''' <summary>
    ''' CheckForEdits cursor: -1 means the group-level checks run on the next call, and 0 or more is
    ''' the index of the next marker to check.
    ''' </summary>
    Private i__CheckForEdits As Integer = -1
    Private s__ImageKey As String = T_ImageGroup

    '
    ' Destroy method
    '
    Friend Sub Destroy()
        ' Markers are destroyed first, while the array and the map references they may use are
        ' still in place.
        Call p_DestroyMarkers()
        m__Group = Nothing
        o__MapMarkerSet = Nothing
        o__Map = Nothing
    End Sub

    '
    ' Constructor
    ' - constructor initializes but does not load marker array
    '
    Friend Sub New(ByVal o_Map As clsMap, ByVal o_MapMarkerSet As clsMapMarkerSet, ByVal m_Group As MapMarkerGroup, ByVal i_Index As Integer, ByVal e_Type As MmMapMarkerGroupType, ByVal b_IsMutex As Boolean, ByVal e_Behaviour As enumManagedBehaviour, ByVal i_DisplayOrder As Integer)

        o__Map = o_Map
        o__MapMarkerSet = o_MapMarkerSet
        m__Group = m_Group
        i__Index = i_Index

        ' Raw count and raw name are snapshots that CheckForEdits compares against the live group
        ' later.
        i__RawCount = m_Group.Count
        s__RawName = m_Group.Name
        ' The friendly name is the raw name with any behaviour text stripped, so the stored
        ' behaviour does not show in lists.
        s__Name = f_RemoveBehaviourFromString(s__RawName)


        e__Type = e_Type
        b__IsMutex = b_IsMutex
        i__DisplayOrder = i_DisplayOrder
        e__Behaviour = e_Behaviour
        i__Count = 0
        o__Markers = Nothing

        ' Icon and text-label groups include their name in the signature, so two such groups of
        ' the same type get different signatures; every other type is signed by type alone, so two
        ' groups of that type share a signature.
        Select Case e__Type
            Case MmMapMarkerGroupType.mmMarkerGroupTypeIcon, MmMapMarkerGroupType.mmMarkerGroupTypeTextLabel
                s__Signature = f_SignWithInteger(CType(e_Type, Integer)) & _
                    f_SignWithString(s__Name) & "/"
            Case Else
                s__Signature = f_SignWithInteger(CType(e_Type, Integer)) & "/"

        End Select

    End Sub

    '
    ' Load markers into this group
    ' - loads marker array from the map marker group
    '
    Friend Sub LoadMarkers()

        Dim o_Marker As MapMarker
        Dim e_DynamicStatus As clsMarker.enumMarkerDynamicStatus
        Dim i As Integer
        Dim j As Integer

        ' With no live group, the array stays empty and i__Count stays zero.
        If Not m__Group Is Nothing Then

            Select Case e__Type

                ' Slot i must hold priority index i. Here j is the 1-based position in the live
                ' group and advances only when the next group marker's icon name matches the
                ' expected name. For example, if the group holds the markers for indexes 0 and 2,
                ' then i=0 takes group item 1, i=1 gets a placeholder, and i=2 takes group item 2.
                ' This relies on the group's markers appearing in index order.
                Case MmMapMarkerGroupType.mmMarkerGroupTypePriority

                    ' Priorities need to be enumerated in sequence
                    i = 0
                    j = 1
                    Do While i <= UBound(e_PriorityEnums)
                        o_Marker = Nothing
                        ' The default for a missing slot is a system placeholder created without a
                        ' map marker; it becomes a static user marker only when the group supplies
                        ' the icon.
                        e_DynamicStatus = clsMarker.enumMarkerDynamicStatus.mds_DynamicSystem
                        If j <= m__Group.Count Then
                            If m__Group(j).Icon.Name = f_IndexToPriorityName(i) Then
                                o_Marker = m__Group(j)
                                e_DynamicStatus = clsMarker.enumMarkerDynamicStatus.mds_StaticUser
                                j = j + 1
                            End If
                        End If
                        ' CreateMarker also derives the slot from the icon name; the slots are
                        ' filled in order, so the new marker is appended at position i.
                        Call CreateMarker(o_Marker, e_DynamicStatus)
                        i = i + 1
                    Loop

                ' Same matching walk as for priorities: slot i always stands for percent-complete
                ' index i, with placeholders for values the group lacks.
                Case MmMapMarkerGroupType.mmMarkerGroupTypeProgress

                    ' Percent complete markers need to be enumerated in sequence
                    i = 0
                    j = 1
                    Do While i <= UBound(i_PercentCompleteValues)
                        o_Marker = Nothing
                        e_DynamicStatus = clsMarker.enumMarkerDynamicStatus.mds_DynamicSystem
                        If j <= m__Group.Count Then
                            If m__Group(j).Icon.Name = f_IndexToPercentCompleteName(i) Then
                                o_Marker = m__Group(j)
                                j = j + 1
                                e_DynamicStatus = clsMarker.enumMarkerDynamicStatus.mds_StaticUser
                            End If
                        End If
                        Call CreateMarker(o_Marker, e_DynamicStatus)
                        i = i + 1
                    Loop

                ' Color groups have no fixed table, so slots follow the group's own order and each
                ' is a static user marker.
                Case MmMapMarkerGroupType.mmMarkerGroupTypeFillColor, _
                     MmMapMarkerGroupType.mmMarkerGroupTypeTextColor

                    ' Just add the colors
                    For Each o_Marker In m__Group
                        Call CreateMarker(o_Marker, clsMarker.enumMarkerDynamicStatus.mds_StaticUser)
                    Next o_Marker

                Case Else

                    For Each o_Marker In m__Group
                        Call CreateMarker(o_Marker, clsMarker.enumMarkerDynamicStatus.mds_StaticUser)
                    Next o_Marker

            End Select

            ' Drops the loop's last reference to a live map marker.
            o_Marker = Nothing

        End If
    End Sub

    '
    ' Test to see if group still exists
    '
    Friend Function TestExists() As Boolean

        ' Only icon and text-label groups are checked against the live object; every other type
        ' always reports that it exists.
        TestExists = True

        Select Case e__Type
            Case MmMapMarkerGroupType.mmMarkerGroupTypeIcon, MmMapMarkerGroupType.mmMarkerGroupTypeTextLabel
                Try
                    ' Any exception while reading the live group means it is gone, so the group is
                    ' reported as missing.
                    TestExists = m__Group.IsValid
                Catch x As Exception
                    TestExists = False
                End Try
        End Select

    End Function

    '
    ' IsDeleted property
    '
    Friend Property IsDeleted() As Boolean
        Get
            IsDeleted = b__IsDeleted
        End Get
        Set(ByVal b_Value As Boolean)

            Dim i As Integer

            ' Deletion is one-way: setting False, or setting True again, does nothing. The first
            ' deletion cascades to every marker slot in use.
            If Not b__IsDeleted And b_Value Then

                For i = 0 To i__Count - 1
                    o__Markers(i).IsDeleted = True
                Next i

                b__IsDeleted = b_Value

            End If

        End Set
    End Property

    '
    ' MapMarkerSet property
    '
    Friend ReadOnly Property MapMarkerSet() As clsMapMarkerSet
        Get
            MapMarkerSet = o__MapMarkerSet
        End Get
    End Property

    '
    ' Index property
    ' - index of this group within Map's set of groups array
    '
    Friend ReadOnly Property Index() As Integer
        Get
            Index = i__Index
        End Get
    End Property

    '
    ' Display order property
    ' - user specified value to control the order of groups when shown in lists
    '
    Friend Property DisplayOrder() As Integer
        Set(ByVal Value As Integer)
            i__DisplayOrder = Value
        End Set
        Get
            DisplayOrder = i__DisplayOrder
        End Get
    End Property

    '
    ' Count property
    '
    Friend ReadOnly Property Count() As Integer
        Get
            Count = i__Count
        End Get
    End Property

    '
    ' IsManaged property
    '
    Friend ReadOnly Property IsManaged() As Boolean
        Get
            IsManaged = e__Behaviour <> enumManagedBehaviour.mgb_Unmanaged
        End Get
    End Property

    '
    ' IsMutex property
    '
    Friend ReadOnly Property IsMutex(Optional ByVal b_ReadPhysical As Boolean = False) As Boolean
        Get
            IsMutex = b__IsMutex
            ' When asked to read the live group, its mutex flag is returned, or False if it cannot
            ' be read; otherwise the flag captured at construction is returned.
            If b_ReadPhysical Then
                Try
                    IsMutex = m__Group.MutuallyExclusive
                Catch x As Exception
                    IsMutex = False
                End Try
            End If
        End Get
    End Property

    '
    ' HasAutoMarkers property
    '
    Friend Property HasAutoMarkers() As Boolean
        Get
            ' A deleted group always reports False, whatever the stored flag says.
            HasAutoMarkers = Not b__IsDeleted And b__HasAutoMarkers
        End Get
        Set(ByVal b_Value As Boolean)
            ' The flag can only be raised, and raising it also marks the owning set. Nothing here
            ' clears it.
            If Not b__IsDeleted Then
                If b_Value Then
                    b__HasAutoMarkers = True
                    o__MapMarkerSet.HasAutoMarkers = True
                End If
            End If
        End Set
    End Property

    '
    ' HasImageKey property
    '
    Friend ReadOnly Property HasImageKey() As Boolean
        Get
            ' s__ImageKey is set only from the group image constant, so this reflects that
            ' constant's length.
            HasImageKey = s__ImageKey.Length > 0
        End Get
    End Property

    '
    ' HasStockIcon method
    '
    Friend Function HasStockIcon(ByVal e_StockIcon As MmStockIcon) As Boolean

        Dim i As Integer

        HasStockIcon = False
        If Not b__IsDeleted Then

            ' Only icon and single-icon groups hold icon markers; every other type answers False
            ' without scanning.
            Select Case e__Type
                Case MmMapMarkerGroupType.mmMarkerGroupTypeSingleIcon, MmMapMarkerGroupType.mmMarkerGroupTypeIcon

                    ' Deleted markers are skipped and the first stock match ends the scan.
                    For i = 0 To i__Count - 1
                        If Not o__Markers(i).IsDeleted Then
                            If o__Markers(i).IconType = MmIconType.mmIconTypeStock Then
                                If o__Markers(i).StockIcon = e_StockIcon Then
                                    HasStockIcon = True
                                    Exit For
                                End If
                            End If
                        End If
                    Next i

            End Select

        End If

    End Function

    '
    ' HasCustomIcon method
    '
    Friend Function HasCustomIcon(ByVal s_CustomIconSig As String) As Boolean

        Dim i As Integer

        HasCustomIcon = False
        If Not b__IsDeleted Then

            ' Same scan as HasStockIcon, comparing custom icons by their signature string.
            Select Case e__Type
                Case MmMapMarkerGroupType.mmMarkerGroupTypeSingleIcon, MmMapMarkerGroupType.mmMarkerGroupTypeIcon

                    For i = 0 To i__Count - 1
                        If Not o__Markers(i).IsDeleted Then
                            If o__Markers(i).IconType = MmIconType.mmIconTypeCustom Then
                                If o__Markers(i).CustomIconSig = s_CustomIconSig Then
                                    HasCustomIcon = True
                                    Exit For
                                End If
                            End If
                        End If
                    Next i

            End Select

        End If

    End Function

    '
    ' HasTextLabel method
    '
    Friend Function HasTextLabel(ByVal s_TextLabel As String) As Boolean

        Dim i As Integer

        HasTextLabel = False
        If Not b__IsDeleted Then

            Select Case e__Type
                ' Only text-label groups are searched; other types answer False.
                Case MmMapMarkerGroupType.mmMarkerGroupTypeTextLabel, MmMapMarkerGroupType.mmMarkerGroupTypeSingleTextLabel

                    For i = 0 To i__Count - 1
                        If Not o__Markers(i).IsDeleted Then
                            ' Tags compare case-insensitively, with the marker's label as topics carry it.
                            If String.Compare(o__Markers(i).RawName, s_TextLabel, True) = 0 Then
                                HasTextLabel = True
                                Exit For
                            End If
                        End If
                    Next i

            End Select

        End If

    End Function

    '
    ' ImageKey property
    '
    Friend ReadOnly Property ImageKey() As String
        Get
            ImageKey = s__ImageKey
        End Get
    End Property

    '
    ' CreateMarker method
    ' - create a marker in the current group
    ' - returns final index of newly created marker
    ' - returns -9999 if marker does not get accepted
    '
    Friend Function CreateMarker(ByVal m_Marker As MapMarker, ByVal e_DynamicStatus As clsMarker.enumMarkerDynamicStatus, Optional ByVal m_Icon As Icon = Nothing, Optional ByVal s_Name As String = "", Optional ByVal i_ColorValue As Integer = -9999, Optional ByVal i_ReinstateAt As Integer = -1) As Integer
        Dim b As Boolean
        Dim i As Integer
        Dim e_PairedType As MmMapMarkerGroupType
        Dim j As Integer
        Dim o_PairedGroup As clsMarkerGroup

        ' This stays the result when the marker is rejected, which happens only through the queue
        ' check below.
        CreateMarker = N_NoIndex

        ' Only dynamic user markers are refused, and only while the owning set's notification
        ' queue is busy; every other status is always accepted.
        If Not e_DynamicStatus = clsMarker.enumMarkerDynamicStatus.mds_DynamicUser Or Not o__MapMarkerSet.NotificationQueue.IsBusy Then


            ' A requested slot beyond the end is clamped to i__Count, which leads to an append
            ' below. For example, with 5 markers a request for 9 becomes 5.
            If i_ReinstateAt >= 0 Then
                If i_ReinstateAt > i__Count Then
                    i_ReinstateAt = i__Count
                End If
            End If

            ' Detect priority / progress markers
            If Not m_Marker Is Nothing Then
                Select Case e__Type
                    Case MmMapMarkerGroupType.mmMarkerGroupTypeProgress
                        i_ReinstateAt = f_PercentCompleteValueToIndex(f_PercentNameToPercent(m_Marker.Icon.Name))
                        b = True
                    Case MmMapMarkerGroupType.mmMarkerGroupTypePriority
                        i_ReinstateAt = f_PriorityEnumToIndex(f_PriorityNameToPriority(m_Marker.Icon.Name))
                        b = True
                End Select
            End If

            If Not m_Marker Is Nothing And Not b Then

                ' Step 1: check all markers in this group except self
                b = False
                For i = 0 To i__Count - 1
                    If o__Markers(i).DynamicStatus = clsMarker.enumMarkerDynamicStatus.mds_DynamicUser Then
                        If o__Markers(i).IsMarker(m_Marker) Then
                            o__Markers(i).IsDeleted = True
                            b = True
                            Exit For
                        End If
                    End If
                Next i

                If Not b Then
                    ' Step 2: is this group paired with another group type?
                    Select Case e__Type
                        Case MmMapMarkerGroupType.mmMarkerGroupTypeIcon
                            e_PairedType = MmMapMarkerGroupType.mmMarkerGroupTypeSingleIcon
                        Case MmMapMarkerGroupType.mmMarkerGroupTypeTextLabel
                            e_PairedType = MmMapMarkerGroupType.mmMarkerGroupTypeSingleTextLabel
                        Case Else
                            b = True
                    End Select

                    If Not b Then
                        ' Every group of the paired type in the set is scanned, and only the first
                        ' matching dynamic user marker found is retired. The inner Exit For leaves
                        ' the j loop and the check on b then leaves the i loop.
                        For i = 0 To o__MapMarkerSet.Count - 1
                            o_PairedGroup = o__MapMarkerSet(i)
                            If o_PairedGroup.Type = e_PairedType Then
                                For j = 0 To o_PairedGroup.Count - 1
                                    If o_PairedGroup.Marker(j).DynamicStatus = clsMarker.enumMarkerDynamicStatus.mds_DynamicUser Then
                                        If o_PairedGroup.Marker(j).IsMarker(m_Marker) Then
                                            o_PairedGroup.Marker(j).IsDeleted = True
                                            b = True
                                            Exit For
                                        End If
                                    End If
                                Next j
                                If b Then Exit For
                            End If
                            o_PairedGroup = Nothing
                        Next i
                    End If
                End If

            End If

            ' An existing slot is reloaded in place so its index stays stable for lists that
            ' already hold it. Otherwise the array grows by one: with 3 markers and no position,
            ' the marker is appended at index 3 and the count becomes 4.
            If i_ReinstateAt >= 0 And i_ReinstateAt < i__Count Then
                Call o__Markers(i_ReinstateAt).Load(m_Marker, e_DynamicStatus, m_Icon, s_Name, i_ColorValue)
            Else
                ReDim Preserve o__Markers(i__Count)
                i_ReinstateAt = i__Count
                o__Markers(i_ReinstateAt) = New clsMarker(o__Map, i_ReinstateAt, Me, m_Marker, e_DynamicStatus, m_Icon, s_Name, i_ColorValue)
                i__Count = i__Count + 1
            End If

            ' The returned value is the slot actually used, which callers add to their index
            ' lists.
            CreateMarker = i_ReinstateAt

        End If

    End Function

    '
    ' Group property
    '
    Friend ReadOnly Property Group() As MapMarkerGroup
        Get
            Group = m__Group
        End Get
    End Property

    '
    ' Name property
    ' - volatile (as friendly as possible)
    '
    Friend ReadOnly Property Name() As String
        Get
            Name = s__Name
        End Get
    End Property

    '
    ' RawName property
    ' - consistent with name and behaviour fields
    '
    Friend ReadOnly Property RawName(Optional ByVal b_ReadPhysical As Boolean = False) As String
        Get
            RawName = s__RawName
            ' Reading the live name returns an empty string on failure, which CheckForEdits then
            ' reports as a name change.
            If b_ReadPhysical Then
                Try
                    RawName = m__Group.Name
                Catch x As Exception
                    RawName = ""
                End Try
            End If
        End Get
    End Property

    '
    ' Type property
    '
    Friend ReadOnly Property Type() As MmMapMarkerGroupType
        Get
            Type = e__Type
        End Get
    End Property

    '
    ' TypeAsString property
    '
    Friend ReadOnly Property TypeAsString() As String
        Get

            ' Computed on first use and cached; every type not listed gets the literal "Unknown".
            If s__TypeAsString.Length = 0 Then
                Select Case e__Type
                    Case MmMapMarkerGroupType.mmMarkerGroupTypePriority
                        s__TypeAsString = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_MarkerType_Priority, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
                    Case MmMapMarkerGroupType.mmMarkerGroupTypeProgress
                        s__TypeAsString = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_MarkerType_Progress, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
                    Case MmMapMarkerGroupType.mmMarkerGroupTypeTextLabel, MmMapMarkerGroupType.mmMarkerGroupTypeSingleTextLabel
                        s__TypeAsString = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_MarkerType_Tag, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
                    Case MmMapMarkerGroupType.mmMarkerGroupTypeResource
                        s__TypeAsString = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_MarkerType_Resource, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
                    Case MmMapMarkerGroupType.mmMarkerGroupTypeCategory
                        s__TypeAsString = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_MarkerType_Category, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
                    Case MmMapMarkerGroupType.mmMarkerGroupTypeSingleIcon, MmMapMarkerGroupType.mmMarkerGroupTypeIcon
                        s__TypeAsString = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_MarkerType_Icon, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
                    Case MmMapMarkerGroupType.mmMarkerGroupTypeFillColor
                        s__TypeAsString = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_MarkerType_FillColor, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
                    Case MmMapMarkerGroupType.mmMarkerGroupTypeTextColor
                        s__TypeAsString = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_MarkerType_TextColor, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
                    Case Else
                        s__TypeAsString = "Unknown"
                End Select
            End If

            TypeAsString = s__TypeAsString

        End Get
    End Property

    '
    ' Signature property
    '
    Friend ReadOnly Property Signature() As String
        Get
            Signature = s__Signature
        End Get
    End Property

    '
    ' AssertBehaviour method
    ' - used to restore the group's managed behaviour
    '
    Friend Sub AssertBehaviour()
        If Not m__Group Is Nothing Then
            Try
                ' Reads the behaviour stored on the live group, with Unmanaged as the fallback,
                ' and rewrites the cached value only when they differ. Any failure is ignored and
                ' leaves the group untouched.
                If f_ReadBehaviourFromGroup(o__Map.Document, m__Group, True, enumManagedBehaviour.mgb_Unmanaged) <> e__Behaviour Then
                    Me.Behaviour = e__Behaviour
                End If
            Catch x As Exception
            End Try
        End If

    End Sub

    '
    ' Behaviour property
    ' - assume that behaviour cannot be maliciously edited in memory so avoid a read
    '
    Friend Property Behaviour() As enumManagedBehaviour
        Get
            Behaviour = e__Behaviour
        End Get
        Set(ByVal Value As enumManagedBehaviour)
            ' The cache is updated before the write, so Get returns the new value even if the
            ' write to the group fails.
            e__Behaviour = Value
            Call p_WriteBehaviourToGroup(o__Map.Document, m__Group, Value, "")
        End Set
    End Property

    '
    ' To reset check for edits, just set flag to negative one
    '
    Friend Sub ResetCheckForEdits()
        i__CheckForEdits = -1
    End Sub

    '
    ' Check for edits
    '
    Friend Function CheckForEdits(ByRef s_Reason As String) As TriState

        ' Returns True when an edit is found, with s_Reason set; False when a full pass found
        ' nothing; and UseDefault when the pass is still in progress and the caller should call
        ' again.
        s_Reason = ""
        CheckForEdits = TriState.UseDefault

        Try

            ' A new pass starts with group-level checks in a fixed order (name, mutex flag, marker
            ' count, behaviour), and only the first difference is reported. If none is found, the
            ' cursor moves to marker 0 in the same call.
            If i__CheckForEdits < 0 Then
                If s__RawName <> RawName(True) Then
                    s_Reason = s__RawName & ": Group name changed"
                Else
                    Dim b_IsMutex As Boolean = m__Group.MutuallyExclusive
                    If b_IsMutex <> b__IsMutex Then
                        s_Reason = s__RawName & ": Group mutex flag changed"
                    ElseIf m__Group.Count <> i__RawCount Then
                        s_Reason = s__RawName & ": Group marker count changed"
                    ElseIf Me.Behaviour <> f_ValidateGroupBehaviour(f_ReadBehaviourFromGroup(o__Map.Document, m__Group, o__Map.SessionMarkerSet.HasCustomConfig, enumManagedBehaviour.mgb_Unmanaged), b_IsMutex, m__Group.Type) Then
                        s_Reason = s__RawName & ": Group behaviour changed"
                    End If
                End If
                If s_Reason.Length = 0 Then
                    i__CheckForEdits = 0
                End If
            End If

            If s_Reason.Length > 0 Then
                CheckForEdits = TriState.True
                i__CheckForEdits = -1
                Exit Function
            End If

            ' An empty group finishes the pass at once and resets the cursor, so the next call
            ' starts again with the group checks.
            If i__Count <= 0 Then
                CheckForEdits = TriState.False
                i__CheckForEdits = -1
                Exit Function
            End If

            If i__CheckForEdits >= i__Count Then
                CheckForEdits = TriState.False
                i__CheckForEdits = -1
                Exit Function
            End If

            ' One marker is checked per call. For example, with two clean markers, call 1 checks
            ' the group and marker 0, call 2 checks marker 1, and call 3 returns False and resets.
            ' UseDefault from a marker leaves the cursor where it is, so that marker is checked
            ' again on the next call.
            Select Case o__Markers(i__CheckForEdits).IsEdited(s_Reason)
                Case TriState.True
                    CheckForEdits = TriState.True
                    i__CheckForEdits = -1
                    Exit Function
                Case TriState.UseDefault
                Case TriState.False
                    i__CheckForEdits = i__CheckForEdits + 1
            End Select

        Catch x As Exception
            ' Any exception counts as an edit and restarts the pass.
            CheckForEdits = TriState.True
            s_Reason = s__RawName & ": Group not accessible"
            i__CheckForEdits = -1
        End Try

    End Function

    '
    ' Marker property
    '
    Friend ReadOnly Property Marker(ByVal i_Index As Integer) As clsMarker
        Get
            ' An out-of-range index returns Nothing instead of throwing.
            If i_Index >= 0 And i_Index <= i__Count - 1 Then
                Marker = o__Markers(i_Index)
            Else
                Marker = Nothing
            End If
        End Get
    End Property

    '
    ' Contains property
    '
    Friend ReadOnly Property Contains(ByVal i_Index As Integer) As Boolean
        Get
            Contains = False
            ' N_NoIndex is rejected explicitly before the range test.
            If i_Index <> N_NoIndex Then
                Contains = i_Index >= 0 And i_Index <= i__Count - 1
            End If
        End Get
    End Property

    '
    ' GetPhysicalMarkers method
    '
    Friend Sub GetPhysicalMarkers(ByVal o_Topic As clsTopicWrapper, ByVal b_IsLegend As Boolean, ByVal o_PhysicalLists As clsIntLists)

        Dim b As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim s_Value As String
        Dim s_LabelArray() As String
        Dim o_Icon As Icon
        Dim b_Found As Boolean
        Dim o_Tags As TextLabels
        Dim o_Tag As TextLabel
        Dim s_Tag As String
        Dim b_IncludeOrphans As Boolean

        ' b records that the orphan branch has handled this group type, which skips the generic
        ' marker loop at the end.
        b = False
        If Not b__IsDeleted Then

            b_IncludeOrphans = B_DefIncludeOrphans

            If b_IncludeOrphans Then

                Select Case e__Type

                    ' Resource and category text on the topic is split into names. Each name is
                    ' matched case-insensitively against live marker raw names, and a name with no
                    ' match becomes a new dynamic user marker. In legend mode nothing is
                    ' collected, but b still skips the generic loop.
                    Case MmMapMarkerGroupType.mmMarkerGroupTypeResource, MmMapMarkerGroupType.mmMarkerGroupTypeCategory

                        b = True
                        If Not b_IsLegend Then
                            Try
                                If e__Type = MmMapMarkerGroupType.mmMarkerGroupTypeResource Then
                                    s_Value = o_Topic.Resources
                                Else
                                    s_Value = o_Topic.Categories
                                End If
                            Catch x As Exception
                                s_Value = ""
                            End Try

                            If s_Value.Trim.Length > 0 Then

                                ' For example, topic text "A,B" with marker A at slot 0 and no B
                                ' adds 0 to the list, then creates B at the next free slot and
                                ' adds that slot too.
                                s_LabelArray = f_ResourceClean(s_Value).Split(","c)

                                For Each s_Value In s_LabelArray
                                    If s_Value.Length > 0 Then
                                        j = N_NoIndex
                                        For i = 0 To i__Count - 1
                                            If Not o__Markers(i).IsDeleted Then
                                                If s_Value.ToUpper = o__Markers(i).RawName.ToUpper Then
                                                    j = i
                                                    Exit For
                                                End If
                                            End If
                                        Next i
                                        If j = N_NoIndex Then
                                            j = CreateMarker(Nothing, clsMarker.enumMarkerDynamicStatus.mds_DynamicUser, Nothing, s_Value, -9999, -1)
                                        End If
                                        ' CreateMarker returns N_NoIndex while the notification
                                        ' queue is busy, so the name is simply not recorded.
                                        If j <> N_NoIndex Then o_PhysicalLists.Item(i__Index).Add(j)
                                    End If
                                Next s_Value

                            End If

                        End If
                    ' The first live marker with the topic's fill color is used. If there is none,
                    ' a dynamic marker is created with the unknown-type name and that color value.
                    Case MmMapMarkerGroupType.mmMarkerGroupTypeFillColor

                        b = True
                        If Not b_IsLegend Then
                            If o_Topic.HasFillColor Then
                                j = N_NoIndex
                                For i = 0 To i__Count - 1
                                    If Not o__Markers(i).IsDeleted Then
                                        If o__Markers(i).HasColor(o_Topic.FillColorValue) Then
                                            j = i
                                            Exit For
                                        End If
                                    End If
                                Next i
                                If j = N_NoIndex Then
                                    j = CreateMarker(Nothing, clsMarker.enumMarkerDynamicStatus.mds_DynamicUser, Nothing, Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_MarkerType_Unknown, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), o_Topic.FillColorValue)
                                End If
                                If j <> N_NoIndex Then o_PhysicalLists.Item(i__Index).Add(j)
                            End If
                        End If

                    ' Same as fill color, keyed on the topic's text color.
                    Case MmMapMarkerGroupType.mmMarkerGroupTypeTextColor

                        b = True
                        If Not b_IsLegend Then
                            If o_Topic.HasTextColor Then
                                j = N_NoIndex
                                For i = 0 To i__Count - 1
                                    If Not o__Markers(i).IsDeleted Then
                                        If o__Markers(i).HasColor(o_Topic.TextColorValue) Then
                                            j = i
                                            Exit For
                                        End If
                                    End If
                                Next i
                                If j = N_NoIndex Then
                                    j = CreateMarker(Nothing, clsMarker.enumMarkerDynamicStatus.mds_DynamicUser, Nothing, Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_MarkerType_Unknown, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), o_Topic.TextColorValue)
                                End If
                                If j <> N_NoIndex Then o_PhysicalLists.Item(i__Index).Add(j)
                            End If
                        End If

                    ' Icons unknown to every group on the map get a dynamic marker here. b stays
                    ' False, so the generic loop below still collects them together with the other
                    ' markers.
                    Case MmMapMarkerGroupType.mmMarkerGroupTypeSingleIcon

                        For Each o_Icon In o_Topic.Icons(False)

                            b_Found = False

                            Select Case o_Icon.Type
                                Case MmIconType.mmIconTypeStock
                                    b_Found = o__Map.AllMarkersSet.ContainsStockIcon(o_Icon.StockIcon)
                                Case MmIconType.mmIconTypeCustom
                                    b_Found = o__Map.AllMarkersSet.ContainsCustomIcon(o_Icon.CustomIconSignature)
                            End Select

                            If Not b_Found Then
                                j = CreateMarker(Nothing, clsMarker.enumMarkerDynamicStatus.mds_DynamicUser, o_Icon, Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_MarkerType_Unknown, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))
                            End If

                        Next o_Icon
                        o_Icon = Nothing

                    Case MmMapMarkerGroupType.mmMarkerGroupTypeSingleTextLabel

                        o_Tags = o_Topic.TextLabels
                        For Each o_Tag In o_Tags
                            ' Tags are trimmed, blank tags are ignored, and a tag already known
                            ' anywhere on the map is not added again.
                            s_Tag = o_Tag.Name.Trim
                            If s_Tag.Length > 0 Then
                                If Not o__Map.AllMarkersSet.ContainsTextLabel(s_Tag) Then
                                    Call CreateMarker(Nothing, clsMarker.enumMarkerDynamicStatus.mds_DynamicUser, Nothing, s_Tag)
                                End If
                            End If
                        Next o_Tag
                        o_Tag = Nothing

                End Select

            End If

            ' Each live marker reports its physical index for the topic. Unmanaged groups add
            ' nothing, and mutex groups stop after the first hit.
            If Not b Then
                For i = 0 To i__Count - 1
                    If Not o__Markers(i).IsDeleted Then
                        j = o__Markers(i).GetPhysicalMarker(o_Topic, b_IsLegend)
                        If j <> N_NoIndex Then
                            If e__Behaviour <> enumManagedBehaviour.mgb_Unmanaged Then
                                o_PhysicalLists.Item(i__Index).Add(j)
                                If b__IsMutex Then Exit For
                            End If
                        End If
                    End If
                Next i
                b = True
            End If

        End If

    End Sub

    '
    ' GetAutoMarkers method
    '
    Friend Sub GetAutoMarkers(ByVal o_Topic As clsTopicWrapper, ByVal o_AutoLists As clsIntLists)

        Dim i As Integer
        Dim j As Integer
        Dim i_Start As Integer
        Dim i_Stop As Integer
        Dim i_Step As Integer

        If Not b__IsDeleted Then

            ' If unmanaged then exit here
            If e__Behaviour <> enumManagedBehaviour.mgb_Unmanaged Then

                ' Loop properties
                If e__Behaviour = enumManagedBehaviour.mgb_OrderReverse Then
                    ' In reverse order the walk starts at the last marker, so in a mutex group the
                    ' later markers win. With no markers, both directions run zero iterations.
                    i_Start = i__Count - 1
                    i_Step = -1
                    i_Stop = 0
                Else
                    i_Start = 0
                    i_Step = 1
                    i_Stop = i__Count - 1
                End If

                For i = i_Start To i_Stop Step i_Step

                    ' Only live markers with an auto type are asked, and a mutex group keeps just
                    ' the first one that matches.
                    If Not o__Markers(i).IsDeleted Then
                        If o__Markers(i).AutoMarkerType <> clsMarker.enumAutoMarkerType.amt_None Then
                            j = o__Markers(i).GetAutoMarker(o_Topic)
                            If j <> N_NoIndex Then
                                o_AutoLists.Item(i__Index).Add(j)
                                If b__IsMutex Then Exit For
                            End If
                        End If
                    End If

                Next i

            End If

        End If

    End Sub

    '
    ' SetExheritedMarkers method
    ' - returns false if processing has been aborted
    '
    Friend Function SetExheritedMarkers(ByRef e_Continue As Utilities.enumExtendedBoolean, ByVal o_Topic As clsTopicWrapper, ByVal o_SigList As clsSignatureList, ByRef o_LocalLists As clsIntLists, ByRef o_Exherited As clsIntLists, ByVal b_IsPrimaryTopic As Boolean) As Boolean

        Dim i As Integer
        Dim j As Integer
        Dim d_Average As Double
        Dim i_Average As Integer

        ' e_Continue is shared across calls and is changed by f_ContinuePermission. The return
        ' value is False once the run has been cancelled, so callers can stop processing further
        ' topics.
        If Not b__IsDeleted Then

            Select Case e__Behaviour

                ' Hot-list groups act only on the primary topic. They apply every exherited live
                ' marker that the topic does not already carry, with no permission check.
                Case enumManagedBehaviour.mgb_HotListOnly
                    If b_IsPrimaryTopic Then
                        For i = 0 To o_Exherited.Item(i__Index).Count - 1
                            j = o_Exherited.Item(i__Index).Item(i)
                            If Not o__Markers(j).IsDeleted Then
                                If Not o_LocalLists.Item(i__Index).Contains(j) Then
                                    o__Markers(j).SetMarker(o_Topic, True)
                                End If
                                o__Markers(j).Sign(o_SigList, b_IsPrimaryTopic)
                            End If
                        Next i
                    End If

                Case enumManagedBehaviour.mgb_Averaging
                    Select Case e__Type

                        ' Averaging applies only to progress groups: the percent values of all
                        ' exherited markers are averaged.
                        Case MmMapMarkerGroupType.mmMarkerGroupTypeProgress

                            ' If exheriting then calculate the average value of the markers
                            If o_Exherited.Item(i__Index).Count > 0 Then

                                d_Average = 0
                                For i = 0 To o_Exherited.Item(i__Index).Count - 1
                                    d_Average = d_Average + f_IndexToPercentCompleteValue(o_Exherited.Item(i__Index).Item(i))
                                Next i
                                d_Average = d_Average / o_Exherited.Item(i__Index).Count

                                ' An exact average at the first or last table value is kept.
                                ' Otherwise the average is rounded with Math.Round's default
                                ' round-half-to-even, and a result that lands on an end value is
                                ' moved to its neighbour, so a mixed set is never shown as the
                                ' first or last value.
                                If d_Average = i_PercentCompleteValues(0) Or d_Average = i_PercentCompleteValues(UBound(i_PercentCompleteValues)) Then
                                    j = f_PercentCompleteValueToIndex(CInt(d_Average))
                                Else
                                    i_Average = CInt(Math.Round(d_Average))
                                    If i_Average = i_PercentCompleteValues(0) Then
                                        i_Average = i_PercentCompleteValues(1)
                                    ElseIf i_Average = i_PercentCompleteValues(UBound(i_PercentCompleteValues)) Then
                                        i_Average = i_PercentCompleteValues(UBound(i_PercentCompleteValues) - 1)
                                    End If
                                    j = f_PercentCompleteValueToIndex(i_Average)
                                End If

                                If f_ContinuePermission(e_Continue, o_Topic.Topic, o_SigList, o_LocalLists, j) Then

                                    ' Task-complete markers are skipped while the map hides
                                    ' completed tasks.
                                    If Not o__Markers(j).IsDeleted AndAlso (Not o__Markers(j).IsTaskCompleteMarker Or Not o__MapMarkerSet.Map.HideCompleted) Then

                                        ' SetMarker is called only when the topic does not already
                                        ' hold the marker, but the signature is always recorded.
                                        If Not o_LocalLists.Item(i__Index).Contains(j) Then
                                            o__Markers(j).SetMarker(o_Topic, True)
                                        End If

                                        o__Markers(j).Sign(o_SigList, b_IsPrimaryTopic)

                                    End If
                                End If

                            End If

                    End Select

                ' Ordered behaviours use only the first exherited index, which reflects the
                ' direction GetAutoMarkers walked in.
                Case enumManagedBehaviour.mgb_OrderForwards, enumManagedBehaviour.mgb_OrderReverse

                    If o_Exherited.Item(i__Index).Count > 0 Then

                        j = o_Exherited.Item(i__Index).Item(0)
                        If Not o__Markers(j).IsDeleted AndAlso (Not o__Markers(j).IsTaskCompleteMarker Or Not o__MapMarkerSet.Map.HideCompleted) Then
                            If f_ContinuePermission(e_Continue, o_Topic.Topic, o_SigList, o_LocalLists, j) Then
                                If Not o_LocalLists.Item(i__Index).Contains(j) Then
                                    o__Markers(j).SetMarker(o_Topic, True)
                                End If
                                o__Markers(j).Sign(o_SigList, b_IsPrimaryTopic)
                            End If
                        End If

                    End If

                ' Combining applies every exherited marker and stops at the first one refused by
                ' f_ContinuePermission.
                Case enumManagedBehaviour.mgb_Combining

                    For i = 0 To o_Exherited.Item(i__Index).Count - 1
                        j = o_Exherited.Item(i__Index).Item(i)
                        If Not o__Markers(j).IsDeleted AndAlso (Not o__Markers(j).IsTaskCompleteMarker Or Not o__MapMarkerSet.Map.HideCompleted) Then
                            If Not f_ContinuePermission(e_Continue, o_Topic.Topic, o_SigList, o_LocalLists, j) Then Exit For
                            If Not o_LocalLists.Item(i__Index).Contains(j) Then
                                o__Markers(j).SetMarker(o_Topic, True)
                            End If
                            o__Markers(j).Sign(o_SigList, b_IsPrimaryTopic)
                        End If
                    Next i

            End Select

        End If

        SetExheritedMarkers = e_Continue <> enumExtendedBoolean.exb_False

    End Function

    '
    ' ContinuePermission method
    '
    Private Function f_ContinuePermission(ByRef e_Continue As Utilities.enumExtendedBoolean, ByVal m_Topic As Topic, ByVal o_SigList As clsSignatureList, ByRef o_Current As clsIntLists, ByVal i_MarkerIndex As Integer) As Boolean

        f_ContinuePermission = True
        ' In a mutex group the topic's existing local marker replaces the requested index. An
        ' empty local list refuses, and more than one entry is traced as an error while the
        ' requested index is kept.
        If b__IsMutex Then
            If o_Current.Item(i__Index).IsEmpty Then
                f_ContinuePermission = False
            ElseIf o_Current.Item(i__Index).Count = 1 Then
                i_MarkerIndex = o_Current.Item(i__Index).Item(0)
            Else
                Call p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, "Mutex group with more than one marker in it detected", False)
            End If
        End If

        If f_ContinuePermission Then
            ' A marker is allowed only when the topic's local list holds it and its signature is
            ' not yet in the signature list.
            f_ContinuePermission = o_Current.Item(i__Index).Contains(i_MarkerIndex) And Not o_SigList.ContainsMarker(o__Markers(i_MarkerIndex).Signature(True), False, True)
        End If

        If f_ContinuePermission Then
            ' The user is asked only while e_Continue is undecided. Cancel stops the whole run,
            ' Yes allows this and all later markers without asking again, and any other answer
            ' lets this marker proceed but asks again next time.
            If e_Continue = enumExtendedBoolean.exb_Neither Then
                If Utilities.o_Options.WarnBeforeOverwrite Then
                    Select Case f_ContinuePrompt(m_Topic, i_MarkerIndex)
                        Case System.Windows.Forms.DialogResult.Cancel
                            e_Continue = enumExtendedBoolean.exb_False
                        Case System.Windows.Forms.DialogResult.Yes
                            e_Continue = enumExtendedBoolean.exb_True
                        Case Else
                            ' Any other answer - do not change modality
                    End Select
                Else
                    e_Continue = enumExtendedBoolean.exb_True
                End If
            End If
            ' Writes N_NoIndex into the local list at position i_MarkerIndex unless the run has
            ' been cancelled.
            If e_Continue <> enumExtendedBoolean.exb_False Then o_Current.Item(i__Index).Item(i_MarkerIndex) = N_NoIndex
        End If

        ' The returned value comes from e_Continue alone, so False means the run has been
        ' cancelled.
        f_ContinuePermission = e_Continue <> enumExtendedBoolean.exb_False

    End Function

    '
    ' ContinuePrompt method
    '
    Private Function f_ContinuePrompt(ByVal m_Topic As Topic, ByVal i_MarkerIndex As Integer) As System.Windows.Forms.DialogResult

        ' The dialog is shown only if the topic can be scrolled into view; otherwise the function
        ' returns DialogResult's default value, which the caller treats as an undecided answer.
        If f_ScrollToTopic(m_Topic, True) Then
            ' Fills the shared overwrite form with the group's type, then the group name, type,
            ' marker name and cleaned topic text.
            o_clsOverwrite.Form.HeaderText = f_Format(My.Resources.MmPowerMarkersAddin.T_frmOverwrite_Heading, TypeAsString, "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
            o_clsOverwrite.Form.BodyText = f_Format(My.Resources.MmPowerMarkersAddin.T_frmOverwrite_Body, _
            s__Name, _
            TypeAsString, _
            o__Markers(i_MarkerIndex).Name, _
            f_CleanTopicText(m_Topic.Text), _
            "%5%", "%6%", "%7%", "%8%", "%9%")
            f_ContinuePrompt = o_clsOverwrite.Form.ShowDialog
        End If

    End Function

    '
    ' FindMarkerBySignature method
    '
    Friend Function FindMarkerBySignature(ByVal s_Signature As String, ByRef o_Marker As clsMarker) As Boolean

        Dim i As Integer

        o_Marker = Nothing
        ' Returns the first live marker whose signature matches, through o_Marker, and reports
        ' whether one was found.
        If Not b__IsDeleted Then
            For i = 0 To i__Count - 1
                If Not o__Markers(i).IsDeleted Then
                    If o__Markers(i).HasSignatureOf(s_Signature) Then
                        o_Marker = o__Markers(i)
                        Exit For
                    End If
                End If
            Next i
        End If

        FindMarkerBySignature = Not o_Marker Is Nothing

    End Function

    '
    ' FindMarkerByGUID method
    '
    Friend Function FindMarkerByGUID(ByVal m_Marker As MapMarker, ByVal b_StaticOnly As Boolean) As clsMarker

        Dim i As Integer
        Dim s_GUID As String

        FindMarkerByGUID = Nothing

        If Not b__IsDeleted Then

            Try
                If Not m_Marker Is Nothing Then

                    ' A marker with no virtual GUID cannot match, so the search is skipped.
                    s_GUID = f_GetMarkerVirtualGUID(m_Marker)
                    If s_GUID.Length > 0 Then

                        For i = 0 To i__Count - 1
                            If Not o__Markers(i).IsDeleted Then
                                If o__Markers(i).VirtualGUID = s_GUID Then
                                    ' With b_StaticOnly only static user markers match; otherwise
                                    ' static or dynamic user markers match. System placeholders
                                    ' are never returned either way.
                                    If (b_StaticOnly And o__Markers(i).DynamicStatus = clsMarker.enumMarkerDynamicStatus.mds_StaticUser) Then
                                        FindMarkerByGUID = o__Markers(i)
                                        Exit For
                                    ElseIf Not b_StaticOnly And (o__Markers(i).DynamicStatus = clsMarker.enumMarkerDynamicStatus.mds_StaticUser Or _
                                            o__Markers(i).DynamicStatus = clsMarker.enumMarkerDynamicStatus.mds_DynamicUser) Then
                                        FindMarkerByGUID = o__Markers(i)
                                        Exit For
                                    End If
                                End If
                            End If
                        Next i

                    End If
                End If
            Catch x As Exception
                ' Any failure while reading the map marker yields Nothing rather than an
                ' exception.
                FindMarkerByGUID = Nothing
            End Try

        End If

    End Function

    '
    ' DestroyMarkers method
    '
    Private Sub p_DestroyMarkers()
        Dim i As Integer
        For i = 0 To i__Count - 1
            o__Markers(i).Destroy()
            o__Markers(i) = Nothing
        Next i
        ' The array is not resized; only the count is reset, which hides the cleared slots from
        ' every loop.
        i__Count = 0
    End Sub

    '
    ' Dump method
    '
    Friend Function Dump(ByVal s_Prefix As String, ByVal b_Extended As Boolean) As String

        Dim i As Integer
        Dim s_Format As String = "  Name=%1% Type=%2% IsDeleted=%3% Behaviour=%4% Mutex=%5% Signature=<%6%> ImageKey=<%7%>  %8% Marker(s)%9%"
        Dim s_Extended As String

        s_Extended = ""
        ' In extended mode, each marker's own dump is appended with an index-based prefix such as
        ' "/M0", joined through the format's %n% token.
        If b_Extended Then
            For i = 0 To i__Count - 1
                s_Extended = s_Extended & Utilities.f_Format("%n%%1%", o__Markers(i).Dump(s_Prefix & "/M" & i.ToString, b_Extended), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
            Next i
        End If

        Dump = s_Prefix & Utilities.f_Format(s_Format, _
        Utilities.f_Quote(s__Name, ""), _
        Utilities.f_Quote(e__Type.ToString, "mmMapMarkerGroupType"), _
        b__IsDeleted.ToString, _
        e__Behaviour.ToString, _
        b__IsMutex.ToString, _
        s__Signature, _
        s__ImageKey, _
        i__Count.ToString, _
        s_Extended)

    End Function

End Class
