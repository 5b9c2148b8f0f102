Imports Elnerex.MindManager.Interop

''' <summary>
''' One marker of a map marker group. It holds the type-specific identity (index, label, icon or
''' colour) and a signature built from it. It also tracks dynamic status and deleted state, and
''' reads, writes or removes the marker on topics.
''' </summary>
Friend Class clsMarker
    ''' <summary>
    ''' i_ARGBValue defaults to the -9999 sentinel, meaning the colour is taken from m_Marker.
    ''' </summary>
    Friend Sub New(ByVal o_Map As clsMap, ByVal i_Index As Integer, ByVal o_MarkerGroup As clsMarkerGroup, _
                   ByVal m_Marker As MapMarker, ByVal e_DynamicStatus As enumMarkerDynamicStatus, _
                   Optional ByVal m_Icon As Icon = Nothing, Optional ByVal s_Name As String = "", _
                   Optional ByVal i_ARGBValue As Integer = -9999)
        ' preserve
        s__RawName = f_Format(My.Resources.MmPowerMarkersAddin.T_MarkerType_Unknown)
        s__Name = f_Format(My.Resources.MmPowerMarkersAddin.T_MarkerType_Unknown)

        ' tie external references
        o__Map = o_Map
        i__Index = i_Index
        o__MarkerGroup = o_MarkerGroup
        ' Type, mutex flag and parent signature are copied from the group once, so all markers
        ' of a group share them. Load needs these fields set before it runs.
        e__Type = o__MarkerGroup.Type
        b__IsMutex = o__MarkerGroup.IsMutex
        s__ParentSig = o__MarkerGroup.Signature

        ' load with the input data
        Call Load(m_Marker, e_DynamicStatus, m_Icon, s_Name, i_ARGBValue)
    End Sub

    ''' <summary>
    ''' After this the group and map references are gone, so members that use them can no longer
    ''' be called.
    ''' </summary>
    Friend Sub Destroy()
        ' drop references
        o__Map = Nothing
        o__MarkerGroup = Nothing
        m__Marker = Nothing
        o__CustomIcon = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds all type-specific state from either a live marker, an icon, or a raw name,
    ''' tried in that order for the name. o__MarkerGroup must already be set.
    ''' </summary>
    Friend Sub Load(ByVal m_Marker As MapMarker, ByVal e_DynamicStatus As enumMarkerDynamicStatus, _
                    Optional ByVal m_Icon As Icon = Nothing, Optional ByVal s_Name As String = "", _
                    Optional ByVal i_ColorValue As Integer = -9999)
        ' Load can run again on an existing instance, for example from the IsDeleted setter.
        ' Every type-specific field is reset first so values from the previous load cannot
        ' leak into the new signature. e__IconType and e__StockIcon are not reset here and
        ' carry over.
        b__IsTaskCompleteMarker = False
        i__PercentCompleteValue = -1
        e__PriorityValue = MmTaskPriority.mmTaskPriorityNone
        s__Name = f_Format(My.Resources.MmPowerMarkersAddin.T_MarkerType_Unknown)
        e__ImageType = enumMarkerImageType.mit_None
        s__ImageKey = ""
        o__CustomIcon = Nothing
        s__Label = ""
        i__ColorValue = 0
        s__VirtualGUID = ""

        ' reset the signature
        s__Signature = ""

        ' default these raw values
        s__RawName = f_Format(My.Resources.MmPowerMarkersAddin.T_MarkerType_Unknown)

        ' set the marker
        v__ConditionFields = Nothing
        b__IsHideable = True
        ' Passing Nothing through the setter only clears m__Marker. The raw name and virtual
        ' GUID reset above are left as they are.
        Me.Marker = Nothing
        e__DynamicStatus = e_DynamicStatus
        If Not (m_Marker Is Nothing) Then
            ' The setter copies the marker's Label into s__RawName and records its virtual
            ' GUID. That is why the raw name must be settled before f_ConfigureAutoMarker and
            ' the signature code below read it.
            Me.Marker = m_Marker
        ElseIf s_Name.Length > 0 Then
            s__RawName = s_Name
        Else
            s__RawName = f_Format(My.Resources.MmPowerMarkersAddin.T_MarkerType_Unknown)
        End If

        ' configure as an automarker if necessary
        e__AutoMarkerType = f_ConfigureAutoMarker(s__RawName, _
                                                  s__Name, _
                                                  v__ConditionFields)
        ' This only ever sets the group flag to True. A reload that turns an auto-marker into
        ' a plain marker does not clear it.
        If e__AutoMarkerType <> enumAutoMarkerType.amt_None Then o__MarkerGroup.HasAutoMarkers = True

        ' input raw name specific to marker type
        ' it is cleaned during the load
        Select Case e__Type
            ' Progress markers are never hideable. Other types are hideable unless their
            ' auto-marker condition starts with the task keyword followed by complete.
            Case MmMapMarkerGroupType.mmMapMarkerGroupTypeProgress : b__IsHideable = False
            Case Else
                ' For every type except progress, v__ConditionFields must hold at least two
                ' entries at this point, because elements 0 and 1 are read unconditionally. It
                ' is filled by f_ConfigureAutoMarker just above.
                Select Case v__ConditionFields(0).e_Keyword
                    Case AutoMarkers.enumAutoMarkerKeyword.amk_Task
                        Select Case v__ConditionFields(1).e_Keyword
                            Case AutoMarkers.enumAutoMarkerKeyword.amk_Complete
                                b__IsHideable = False
                            Case Else : b__IsHideable = True
                        End Select
                    Case Else : b__IsHideable = True
                End Select
        End Select

        Select Case e__Type
            Case MmMapMarkerGroupType.mmMapMarkerGroupTypePriority, _
                 MmMapMarkerGroupType.mmMapMarkerGroupTypeProgress
                ' add type specific signature
                s__Signature &= f_SignWithInteger(i__Index)

                ' type specific properties
                Select Case e__Type
                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypePriority
                        ' set the image info
                        Call SetImage(f_IndexToPriorityName(i__Index))
                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeProgress
                        ' set the image info
                        Call SetImage(f_IndexToPercentCompleteName(i__Index))

                        ' is this the dynamic taskcomplete progress marker
                        If f_IndexToPercentCompleteValue(i__Index) = 100 Then
                            b__IsTaskCompleteMarker = True
                            o__MarkerGroup.MapMarkerSet.TaskCompleteMarker = Me
                        End If
                End Select

            Case MmMapMarkerGroupType.mmMapMarkerGroupTypeCategory, _
                 MmMapMarkerGroupType.mmMapMarkerGroupTypeHyperlink, _
                 MmMapMarkerGroupType.mmMapMarkerGroupTypeResource, _
                 MmMapMarkerGroupType.mmMapMarkerGroupTypeTextLabel
                ' commonly used it modifying raw name
                ' add type specific signature
                s__Label = s__RawName
                s__Signature &= f_SignWithString(s__Label)

                ' type specific properties
                Select Case e__Type
                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeResource
                        ' set the image info
                        Call SetImage("resource_16")
                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeCategory, _
                         MmMapMarkerGroupType.mmMapMarkerGroupTypeHyperlink
                        ' set the image info
                        Call SetImage("label_16")
                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeTextLabel
                        ' set the image info
                        Call SetImage("label_16")
                End Select

            Case MmMapMarkerGroupType.mmMapMarkerGroupTypeCustomIcon, _
                 MmMapMarkerGroupType.mmMapMarkerGroupTypeIcon

                ' obtain the icon type because it is used several places
                If Not (m_Marker Is Nothing) Then
                    e__IconType = m_Marker.Icon.Type
                ElseIf Not (m_Icon Is Nothing) Then
                    e__IconType = m_Icon.Type
                Else
                    ' With neither a marker nor an icon, e__IconType keeps whatever it held
                    ' before. That is the field default on the first load, or the previous
                    ' value on a reload, and the signature is built from it.
                    Call p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, _
                                 "new icon marker added but no source info")
                End If

                ' add type specific signature
                s__Signature &= f_SignWithInteger(e__IconType)

                ' type specific properties
                Select Case e__IconType
                    Case MmIconType.mmIconTypeStock

                        ' obtain the values from the marker or icon
                        If Not (m_Marker Is Nothing) Then
                            Me.StockIcon = m_Marker.Icon.StockIcon
                            Call SetImage(m_Marker.Icon.Name)
                        ElseIf Not (m_Icon Is Nothing) Then
                            Me.StockIcon = m_Icon.StockIcon
                            Call SetImage(m_Icon.Name)
                        End If

                        ' add type specific signature
                        s__Signature &= f_SignWithInteger(e__StockIcon)

                    Case Else
                        ' add type specific signature
                        s__Signature &= f_SignWithInteger(MmIconType.mmIconTypeCustom)

                        ' check if the custom icon is recognized
                        If Not (m_Marker Is Nothing) Then
                            ' The custom icon is resolved from the map's collection by the
                            ' marker's signature. The following lines dereference the result
                            ' without a check.
                            o__CustomIcon = o__Map.CustomIcons.Item(m_Marker.Icon.CustomIconSignature)
                            Call SetImage(m_Marker.Icon.CustomIconSignature, _
                                          enumMarkerImageType.mit_CustomIcon)
                            s__Signature &= f_SignWithString(o__CustomIcon.CleanSig)
                        ElseIf Not (m_Icon Is Nothing) Then
                            o__CustomIcon = o__Map.CustomIcons.Item(m_Icon.CustomIconSignature)
                            Call SetImage(m_Icon.CustomIconSignature, _
                                          enumMarkerImageType.mit_CustomIcon)
                            s__Signature &= f_SignWithString(o__CustomIcon.CleanSig)
                        End If

                End Select

            Case MmMapMarkerGroupType.mmMapMarkerGroupTypeFillColor, _
                 MmMapMarkerGroupType.mmMapMarkerGroupTypeTextColor

                ' obtain the values from the marker or icon
                If (m_Marker Is Nothing And i_ColorValue = -9999) Then
                    ' the transparent color is a system (invisible) marker
                    e__DynamicStatus = enumMarkerDynamicStatus.mds_System
                ElseIf i_ColorValue = -9999 Then
                    i__ColorValue = m_Marker.Color.Value
                Else
                    i__ColorValue = i_ColorValue
                End If

                ' add type specific signature (RGBColor property returns MSB first so flip it)
                s__Signature &= f_SignWithString(f_SignWithInteger(i__ColorValue))

                ' type specific properties
                Select Case e__Type
                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeFillColor
                        ' set the image info
                        Call SetImage("fillcolor_16")
                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeTextColor
                        ' set the image info
                        Call SetImage("fontcolor_16")
                End Select

        End Select

        ' display the marker by default
        Me.IsDeleted = False
    End Sub

    ''' <summary>
    ''' A label that cannot be read yields "", so an inaccessible marker counts as renamed
    ''' unless its cached raw name is also empty.
    ''' </summary>
    Friend Function IsRenamed() As Boolean
        IsRenamed = False
        If Not (Me.Marker Is Nothing) Then
            IsRenamed = (Me.RawName(False) <> Me.RawName(True))
        End If
    End Function

    ''' <summary>
    ''' Label-like types compare case-insensitively. Hyperlink and text label markers match a
    ''' live marker of either of those two types. A custom icon marker with no resolved icon
    ''' never matches.
    ''' </summary>
    Friend Function IsMarker(ByVal m_Marker As MapMarker) As Boolean
        ' compare the immutable indentifying characteristics of the marker instance 
        ' note if no active marker it is possible this marker has already been deleted
        ' single source of truth for marker instance identification
        IsMarker = False
        If Not (m_Marker Is Nothing) Then
            Select Case e__Type
                Case MmMapMarkerGroupType.mmMapMarkerGroupTypePriority
                    ' compare both the type & index
                    If m_Marker.Type = e__Type Then
                        ' Priority and progress identity is the icon name derived from the
                        ' index, not the label.
                        IsMarker = (m_Marker.Icon.Name = f_IndexToPriorityName(i__Index))
                    End If
                Case MmMapMarkerGroupType.mmMapMarkerGroupTypeProgress
                    ' compare both the type & index
                    If m_Marker.Type = e__Type Then
                        IsMarker = (m_Marker.Icon.Name = f_IndexToPercentCompleteName(i__Index))
                    End If
                Case MmMapMarkerGroupType.mmMapMarkerGroupTypeCategory, _
                     MmMapMarkerGroupType.mmMapMarkerGroupTypeResource
                    ' compare both the type & RawName
                    If m_Marker.Type = e__Type Then
                        IsMarker = (String.Compare(m_Marker.Label, _
                                            s__RawName, True) = 0)
                    End If
                Case MmMapMarkerGroupType.mmMapMarkerGroupTypeHyperlink, _
                     MmMapMarkerGroupType.mmMapMarkerGroupTypeTextLabel
                    ' compare both the type & RawName cause users may have one item
                    ' with a link attached and another one simply with a similar RawName
                    If m_Marker.Type = MmMapMarkerGroupType.mmMapMarkerGroupTypeHyperlink _
                    Or m_Marker.Type = MmMapMarkerGroupType.mmMapMarkerGroupTypeTextLabel Then
                        IsMarker = (String.Compare(m_Marker.Label, _
                                            s__RawName, True) = 0)
                    End If
                Case MmMapMarkerGroupType.mmMapMarkerGroupTypeIcon, _
                     MmMapMarkerGroupType.mmMapMarkerGroupTypeCustomIcon
                    ' commonly used it modifying raw name
                    ' add type specific signature
                    If (m_Marker.Type = MmMapMarkerGroupType.mmMapMarkerGroupTypeCustomIcon) _
                     Or (m_Marker.Type = MmMapMarkerGroupType.mmMapMarkerGroupTypeIcon) Then

                        ' ensure the primary icon sub types are the same
                        If m_Marker.Icon.Type = e__IconType Then

                            Select Case e__IconType
                                Case MmIconType.mmIconTypeCustom
                                    If Not (o__CustomIcon Is Nothing) Then
                                        IsMarker = (m_Marker.Icon.CustomIconSignature = o__CustomIcon.PrimarySig)
                                    End If
                                Case MmIconType.mmIconTypeStock
                                    IsMarker = (m_Marker.Icon.StockIcon = e__StockIcon)
                            End Select

                        End If
                    End If
                Case MmMapMarkerGroupType.mmMapMarkerGroupTypeTextColor, _
                     MmMapMarkerGroupType.mmMapMarkerGroupTypeFillColor
                    ' type specific properties
                    ' compare both the icon types and color values
                    If m_Marker.Type = e__Type Then
                        ' Colour markers match only on the exact integer value.
                        IsMarker = (m_Marker.Color.Value = i__ColorValue)
                    End If
                Case MmMapMarkerGroupType.mmMapMarkerGroupTypeAny
                    ' should never see any type
                Case Else
            End Select

        End If
    End Function

    ''' <summary>
    ''' Returns True when there is no live marker at all, which is the case for system markers.
    ''' It returns False when IsValid fails and no marker in the group carries the same virtual
    ''' GUID. Label-like types also fail when the live label no longer matches the cached raw
    ''' name.
    ''' </summary>
    Friend Function TestExists() As Boolean
        TestExists = True ' to offset the Or on the Select Case below

        ' test if dynamic system marker has been deleted by mindmanager
        Try
            ' A failing IsValid read is treated the same as a deleted marker.
            If Not (m__Marker Is Nothing) Then TestExists = m__Marker.IsValid
        Catch ex As Exception
            TestExists = False
        End Try

        ' test if label has been changed
        If Not TestExists Then
            Try
                Dim mActiveMarker As MapMarker
                ' An empty virtual GUID skips the search, so a marker without one is reported
                ' as gone as soon as IsValid fails.
                If s__VirtualGUID.Length > 0 Then
                    For Each mActiveMarker In o__MarkerGroup.Group
                        ' currently this is the only way to determine if
                        ' MindManager has actually deleted a non system marker
                        ' unless something changes with the property reads (IsValid
                        ' for textmarker currently says invalid if any property read
                        ' resturns an empty string, they should just test to see if
                        ' the core reference to the values exist or not)
                        If s__VirtualGUID = f_GetMarkerVirtualGUID(mActiveMarker) Then
                            ' still exists
                            m__Marker = mActiveMarker
                            ' The rebind writes the field directly instead of going through
                            ' the Marker setter, so s__RawName keeps its old value. That stale
                            ' name is what lets IsRenamed below detect a label edit on the
                            ' rebound marker.
                            TestExists = True
                            Exit For
                        End If
                    Next mActiveMarker
                    mActiveMarker = Nothing
                End If
            Catch ex As Exception
                TestExists = False
            End Try
        End If

        Select Case e__Type
            Case MmMapMarkerGroupType.mmMapMarkerGroupTypeHyperlink, _
                 MmMapMarkerGroupType.mmMapMarkerGroupTypeResource, _
                 MmMapMarkerGroupType.mmMapMarkerGroupTypeTextLabel, _
                 MmMapMarkerGroupType.mmMapMarkerGroupTypeCategory
                ' Label-like markers also stop existing when the live label differs from the
                ' cached raw name.
                TestExists = TestExists And Not (Me.IsRenamed)
        End Select
    End Function

    ''' <summary>
    ''' Setting Nothing leaves s__RawName and s__VirtualGUID unchanged. Only a non-null marker
    ''' refreshes them.
    ''' </summary>
    Friend Property Marker() As MapMarker
        Get
            Return m__Marker
        End Get

        Set(ByVal m_Marker As MapMarker)
            If Not (m_Marker Is Nothing) Then
                s__RawName = m_Marker.Label
                s__VirtualGUID = f_GetMarkerVirtualGUID(m_Marker)
            End If
            m__Marker = m_Marker
        End Set
    End Property

    ''' <summary>
    ''' For custom icons the image key is left untouched. After Load it stays "", and the icon
    ''' is reached through CustomIcon instead.
    ''' </summary>
    Friend Sub SetImage(ByVal s_IconName As String, _
                        Optional ByVal e_ImageType As enumMarkerImageType = enumMarkerImageType.mit_MyResources)
        e__ImageType = e_ImageType
        Select Case e__ImageType
            Case enumMarkerImageType.mit_MyResources
                s__ImageKey = f_CleanImageName(s_IconName)
            Case enumMarkerImageType.mit_CustomIcon
        End Select
    End Sub

#Region "ENUM DEFINITION"
    ''' <summary>
    ''' The values start at 1, so 0 is not a valid status.
    ''' </summary>
    Friend Enum enumMarkerDynamicStatus
        ' system marker is a protected type of dynamic marker
        ' filter, visibility, and create markers do not apply to protected system markers
        mds_System = 1
        mds_DynamicSystem = 2
        mds_DynamicUser = 3
        mds_StaticUser = 4
    End Enum

    Friend Enum enumAutoMarkerType
        amt_None = 0
        amt_CreateOnly = 1
        amt_CreateRemove = 2
    End Enum

    Friend Enum enumMarkerImageType
        ' there are three image sources:
        ' all bitmaps prefixed with the mmMapMarkerGroupType from the master image strip
        ' MindManager set MarkerIcons from the MapMarkerGroup that can be looked up 
        '  by the Mindmanager interface by simply passing the name
        ' CustomIcons that can be looked up by the CurrentMap.CustomIcons.Item(sig) 
        '  interface (but no way to determing MouseOver or TopicID from there)
        mit_None = 0
        mit_MyResources = 1
        mit_CustomIcon = 2
    End Enum
#End Region

#Region "MARKER CREATION"
    '========================================
    '== MARKER CREATION: virtual PROPERTIES
    '========================================
    ' common easy read properties
    Friend ReadOnly Property Index() As Integer
        Get
            Return i__Index
        End Get
    End Property
    ''' <summary>
    ''' The full signature is the group's signature followed by the marker's own part. For
    ''' example, a group signature "G" and a marker part "M" give "GM". Pass False to get "M"
    ''' alone.
    ''' </summary>
    Friend ReadOnly Property Signature(Optional ByVal b_IncludeParent As Boolean = True) As String
        Get
            Signature = s__Signature
            If b_IncludeParent Then Signature = s__ParentSig & Signature
        End Get
    End Property
    ''' <summary>
    ''' System markers never match a signature, whatever its value.
    ''' </summary>
    Friend Function HasSignatureOf(ByVal s_Signature As String) As Boolean
        ' test immutable identifying characteristics of the marker instance 
        ' note if no active marker it is possible this marker has already been deleted
        ' single source of truth for marker instance identification
        HasSignatureOf = False
        If (Not Me.DynamicStatus = enumMarkerDynamicStatus.mds_System) Then
            If Me.Signature = s_Signature Then HasSignatureOf = True
        End If
    End Function
    ''' <summary>
    ''' Non-colour markers hold 0 here, so a colour value of 0 also matches them.
    ''' </summary>
    Friend Function HasColor(ByVal i_ColorValue As Integer) As Boolean
        Return (i_ColorValue = Me.i__ColorValue)
    End Function

    ' type specific properties
    Friend ReadOnly Property RawName(Optional ByVal b_ReadPhysical As Boolean = False) As String
        Get
            ' readonly base name
            ' load during InitMarkers only type specific values are loaded here
            ' either the raw InitMarkers name or physical marker is the source
            RawName = s__RawName
            ' When there is no live marker, reading Label throws and the result is "".
            If b_ReadPhysical Then
                Try
                    ' will puke if the marker has been trashed or a System marker
                    RawName = Me.Marker.Label
                Catch z_ex As Exception
                    RawName = ""
                End Try
            End If
        End Get
    End Property
    Friend ReadOnly Property Name() As String
        Get
            ' formatted display name
            Name = s__Name
        End Get
    End Property
    Friend ReadOnly Property VirtualGUID() As String
        Get
            VirtualGUID = s__VirtualGUID
        End Get
    End Property
    Friend ReadOnly Property ColorValue() As Integer
        Get
            ' MSB Red, Green, Blue LSB
            ' displayable ARGB in memory and on screen automatically displays on any system
            ' the DIB byte order needs the Blue,Green,Red order for the 24 bit RGB color value
            ColorValue = i__ColorValue
        End Get
    End Property
    ''' <summary>
    ''' Computed lazily. -1 means not yet computed, and non-progress markers stay at -1.
    ''' </summary>
    Friend ReadOnly Property PercentCompleteValue() As Integer
        Get
            ' upper or lower limit 0 to 100% Complete value
            If i__PercentCompleteValue < 0 Then
                If Me.Type = MmMapMarkerGroupType.mmMapMarkerGroupTypeProgress Then
                    i__PercentCompleteValue = f_IndexToPercentCompleteValue(i__Index)
                End If
            End If
            PercentCompleteValue = i__PercentCompleteValue
        End Get
    End Property
    ''' <summary>
    ''' Recomputed while the stored value is 0. Non-priority markers keep their reset value.
    ''' </summary>
    Friend ReadOnly Property PriorityValue() As MmTaskPriority
        Get
            ' lower bound MmTaskPriority enum
            If e__PriorityValue = 0 Then
                If Me.Type = MmMapMarkerGroupType.mmMapMarkerGroupTypePriority Then
                    e__PriorityValue = f_IndexToPriorityEnum(i__Index)
                End If
            End If
            PriorityValue = e__PriorityValue
        End Get
    End Property
    Friend Property DynamicStatus() As enumMarkerDynamicStatus
        Get
            ' indicates if this marker has active logic in use in external programs
            ' updated during discovery or event driven markers
            DynamicStatus = e__DynamicStatus
        End Get
        Set(ByVal e_DynamicStatus As enumMarkerDynamicStatus)
            e__DynamicStatus = e_DynamicStatus
        End Set
    End Property
    Friend ReadOnly Property Type() As Elnerex.MindManager.Interop.MmMapMarkerGroupType
        Get
            ' marker type is always an int cast of group type
            Type = e__Type
        End Get
    End Property
    Friend ReadOnly Property IsTaskCompleteMarker() As Boolean
        Get
            ' this is the keyed dynamic identity
            IsTaskCompleteMarker = b__IsTaskCompleteMarker
        End Get
    End Property
    Friend Property IconType() As MmIconType
        Get
            Return e__IconType
        End Get
        Set(ByVal e_IconType As MmIconType)
            e__IconType = e_IconType
        End Set
    End Property
    Friend Property StockIcon() As MmStockIcon
        Get
            ' ms icon number 
            Return e__StockIcon
        End Get
        Set(ByVal e_StockIcon As MmStockIcon)
            e__StockIcon = e_StockIcon
        End Set
    End Property
    Friend ReadOnly Property IsHideable() As Boolean
        Get
            Return b__IsHideable
        End Get
    End Property
    ''' <summary>
    ''' Deleted, System and DynamicSystem markers are all kept out of display.
    ''' </summary>
    Friend ReadOnly Property IsDisplayable() As Boolean
        Get
            Return (Not b__IsDeleted And _
                    Not (e__DynamicStatus = enumMarkerDynamicStatus.mds_System) And _
                    Not (e__DynamicStatus = enumMarkerDynamicStatus.mds_DynamicSystem))
        End Get
    End Property

    '====================================
    '== MARKER INSTANCE: RUNTIME MANAGEMENT
    '====================================
    Friend Property IsDeleted() As Boolean
        Get
            Return b__IsDeleted
        End Get
        Set(ByVal b_Deleted As Boolean)
            ' Only a change of state does anything, so repeating the same value is a no-op.
            If b__IsDeleted <> b_Deleted Then
                If b_Deleted Then

                    ' for complicated types like priority markers delete the marker from the map
                    Select Case e__DynamicStatus

                        Case enumMarkerDynamicStatus.mds_DynamicUser, _
                             enumMarkerDynamicStatus.mds_StaticUser
                            ' only the user defined markers get deleted
                            ' system markers are just hidden in the markers pane
                            Select Case e__Type
                                Case MmMapMarkerGroupType.mmMapMarkerGroupTypePriority, _
                                     MmMapMarkerGroupType.mmMapMarkerGroupTypeProgress
                                    ' complicated types are converted to system markers
                                    Call Me.Load(Nothing, enumMarkerDynamicStatus.mds_DynamicSystem)

                                Case Else
                                    ' other complex markers are simply deleted
                                    b__IsDeleted = True
                            End Select

                        Case enumMarkerDynamicStatus.mds_System
                        Case enumMarkerDynamicStatus.mds_DynamicSystem
                    End Select

                    ' remove the marker from all the caches
                    Call o__MarkerGroup.MapMarkerSet.RemoveFromMarkerCaches(Me)
                Else
                    b__IsDeleted = False
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns True when the live label differs from the cached raw name, or when reading it
    ''' throws. Deleted markers always give False, and UseDefault is never returned.
    ''' </summary>
    Friend Function IsEdited(ByRef s_Reason As String) As TriState
        s_Reason = ""
        IsEdited = TriState.False
        If Not b__IsDeleted Then
            Try
                If Not (m__Marker Is Nothing) Then
                    If m__Marker.Label <> s__RawName Then
                        s_Reason = s__RawName & ": Marker name changed"
                    End If
                End If
            Catch ex As Exception
                s_Reason = s__RawName & ": Marker inaccessible"
            End Try
            If s_Reason.Length > 0 Then IsEdited = TriState.True
        End If
    End Function

    Friend ReadOnly Property ImageType() As enumMarkerImageType
        Get
            ImageType = e__ImageType
        End Get
    End Property
    Friend ReadOnly Property ImageKey() As String
        Get
            ImageKey = s__ImageKey
        End Get
    End Property
    Friend ReadOnly Property CustomIcon() As clsCustomIcon
        Get
            CustomIcon = o__CustomIcon
        End Get
    End Property
    Friend ReadOnly Property CustomIconSig() As String
        Get
            CustomIconSig = ""
            If Not o__CustomIcon Is Nothing Then CustomIconSig = o__CustomIcon.PrimarySig
        End Get
    End Property
    Friend Function ModifyBitmap(ByVal o_Bitmap As System.Drawing.Bitmap) As Boolean
        ' apply this marker's color to the bitmap passed
        ModifyBitmap = f_ModifyBitmap(o_Bitmap, i__ColorValue)
    End Function

    '========================================
    '== MARKER INSTANCE: DISCOVERY Functionality
    '========================================
    ' discover if the physical marker instance is on this topic returning the i__Index
    ' that has a Cleaned Raw type specific Name attached (not signature based)
    Friend Function GetPhysicalMarker(ByVal o_Topic As clsTopicWrapper, _
                                      ByVal b_IsLegend As Boolean) As Integer
        ' Returns i__Index when the topic carries this marker, otherwise -9999. Any exception
        ' also yields -9999. Legend topics never produce a match, but custom icons are still
        ' refreshed for them.
        GetPhysicalMarker = N_NoIndex
        Dim o_TopicWrapper As clsTopicWrapper = o_Topic

        Try
            ' no discovery for deleted markers
            If Not Me.IsDeleted Then

                Select Case e__Type
                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypePriority
                        ' legend priority markers are never updated
                        ' if this is a legend and this is one of the first two entries discover it
                        If Not b_IsLegend Then
                            ' test the internal property directly
                            If o_TopicWrapper.HasPriority Then
                                If f_PriorityEnumToIndex(o_TopicWrapper.Priority) = i__Index Then
                                    GetPhysicalMarker = i__Index
                                End If
                            End If
                        End If

                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeProgress
                        If Not b_IsLegend Then
                            ' legend progress markers are never updated
                            If o_TopicWrapper.HasPercentComplete Then
                                If f_PercentCompleteValueToIndex(o_TopicWrapper.PercentComplete) = i__Index Then
                                    GetPhysicalMarker = i__Index
                                End If
                            End If
                        End If

                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeResource
                        If Not b_IsLegend Then
                            ' legend resource markers are never updated
                            If f_ResourceContains(o_TopicWrapper.Resources, s__Label) Then
                                GetPhysicalMarker = i__Index
                            End If
                        End If

                        ' the label/hyperlink type specific marker IndexOf functions  
                        ' should be using the RawName not the full Label property since
                        ' it can have the hyperlink linefeed and URL embedded in it
                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeHyperlink, _
                         MmMapMarkerGroupType.mmMapMarkerGroupTypeTextLabel
                        If Not b_IsLegend Then
                            ' legend labels/hyperlinks categories are never updated
                            ' label markers are no longer tied to a database item
                            ' so we need to check the core object to see if a label exists
                            If o_TopicWrapper.TextLabels.ContainsTextLabel(s__Label) Then
                                GetPhysicalMarker = i__Index
                            End If
                        End If

                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeCategory
                        If Not b_IsLegend Then
                            ' legend resource markers are never updated
                            If f_ResourceContains(o_TopicWrapper.Categories, s__Label) Then
                                GetPhysicalMarker = i__Index
                            End If
                        End If

                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeIcon, _
                         MmMapMarkerGroupType.mmMapMarkerGroupTypeCustomIcon
                        Select Case e__IconType
                            Case MmIconType.mmIconTypeStock
                                If Not b_IsLegend Then
                                    ' legend icon markers are never updated
                                    If o_TopicWrapper.ContainsStockIcon(e__StockIcon) Then
                                        GetPhysicalMarker = i__Index
                                    End If
                                End If

                            Case MmIconType.mmIconTypeCustom
                                ' o__CustomIcon must be set here. Otherwise the exception is
                                ' caught below and the result is -9999.
                                If o_TopicWrapper.ContainsCustomIcon(Me.o__CustomIcon.PrimarySig) Then
                                    ' any custom icon (legend or not) that matches the primary SIG
                                    ' must be tested even though the user may be in the process of modifying them                                            
                                    ' we always always always update with the new created instance
                                    ' any time a custom icon marker is discovered on a topic
                                    ' by the label start event
                                    If Not b_IsLegend Then
                                        ' update with the new created instance
                                        GetPhysicalMarker = i__Index
                                    End If

                                    ' we still have to update the manager instance of the custom icon
                                    ' in case it is a modified version of the existing one
                                    ' dont waste cpu cycles comparing GUIDs to see if it has really changed
                                    Call o__CustomIcon.Update(o_TopicWrapper.Topic)

                                ElseIf o__CustomIcon.IsLoaded Then
                                    ' test if this marker refers to a legacy imported custom icon
                                    ' only legacy custom icons can be discovered by the secondary sig
                                    If Not b_IsLegend Then
                                        ' The secondary signature is tried only when the icon
                                        ' is loaded and the primary signature did not match.
                                        If o_TopicWrapper.ContainsCustomIcon(Me.o__CustomIcon.SecondarySig) Then
                                            GetPhysicalMarker = i__Index
                                        End If
                                    End If
                                Else
                                    ' there is no marker discovery of an unknown custom icon
                                End If
                        End Select

                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeFillColor
                        If Not b_IsLegend Then
                            ' legend colors are never updated
                            ' use the internal topic color property to avoid expensive lookups
                            If o_TopicWrapper.HasFillColor Then
                                If i__ColorValue = o_TopicWrapper.FillColorValue Then GetPhysicalMarker = i__Index
                            End If
                        End If

                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeTextColor
                        If Not b_IsLegend Then
                            ' legend colors are never updated
                            ' use the internal topic color property to avoid expensive lookups
                            If o_TopicWrapper.HasTextColor Then
                                If i__ColorValue = o_TopicWrapper.TextColorValue Then GetPhysicalMarker = i__Index
                            End If
                        End If
                End Select
            End If

        Catch ex As Exception
            GetPhysicalMarker = N_NoIndex
        End Try

        o_TopicWrapper = Nothing
    End Function

    Friend ReadOnly Property AutoMarkerType() As enumAutoMarkerType
        Get
            ' None, On, Off
            AutoMarkerType = e__AutoMarkerType
        End Get
    End Property
    ''' <summary>
    ''' Returns i__Index only for auto-markers whose conditions hold on the topic, otherwise
    ''' -9999.
    ''' </summary>
    Friend Function GetAutoMarker(ByVal o_Topic As clsTopicWrapper) As Integer
        GetAutoMarker = N_NoIndex
        If Not (Me.AutoMarkerType() = enumAutoMarkerType.amt_None) Then
            If f_GetAutoMarkerStatus(Me.v__ConditionFields, o_Topic, o__MarkerGroup.Type) Then
                GetAutoMarker = i__Index
            End If
        End If
    End Function

    '========================================
    '== MARKER INSTANCE: SET Functionality
    '========================================
    Friend Sub SetMarker(ByVal o_Topic As clsTopicWrapper, ByVal b_SuspendEvents As Boolean)
        ' this same workhorse function set the physical marker instance type specific property
        ' here
        '  by using the internal marker indexes it allows latent getting away from the current marker use of names

        ' ensure that the configuration phase of marker has been completed and it is marker is allowed to be set on the topic
        Dim b_EventsState As Boolean
        ' Deleted markers and System markers are never written to a topic.
        If Not Me.IsDeleted Then
            If Not (Me.DynamicStatus = enumMarkerDynamicStatus.mds_System) Then

                '-- if event firing is disabled don't set icon markers by default 
                '   users are given the option to do this
                If b_SuspendEvents Then
                    ' this suppression is a workaround for a MindManager core bug where 
                    ' it throws an NRE any time a IElnerexEvents_TopicCustomIconRemoved 
                    ' event gets raised here otherwise it wouldnt be necessary
                    ' this should be an undocumented hard coded behavior. If IME are 
                    ' suppressed then custom icons are not set or modified on the topic
                    ' this also ensures that naked visual basic or OLE automation
                    ' won't break the application
                    Call p_SuspendTopicEvents(b_EventsState)
                End If

                ' type specific properties
                Try
                    Select Case e__Type

                        Case MmMapMarkerGroupType.mmMapMarkerGroupTypePriority
                            Call f_WriteTaskPriority(o_Topic.Topic.Task, _
                                                     f_IndexToPriorityEnum(i__Index))

                        Case MmMapMarkerGroupType.mmMapMarkerGroupTypeProgress
                            Call f_WriteTaskComplete(o_Topic.Topic.Task, _
                                                     f_IndexToPercentCompleteValue(i__Index))

                        Case MmMapMarkerGroupType.mmMapMarkerGroupTypeResource
                            Call f_WriteTaskResources(o_Topic.Topic.Task, _
                                                      f_ResourceReformat(f_ResourceAdd(o_Topic.Topic.Task.Resources, s__Label)))

                        Case MmMapMarkerGroupType.mmMapMarkerGroupTypeHyperlink, _
                             MmMapMarkerGroupType.mmMapMarkerGroupTypeTextLabel
                            o_Topic.Topic.TextLabels.AddTextLabel(s__Label, True)

                        Case MmMapMarkerGroupType.mmMapMarkerGroupTypeCategory
                            o_Topic.Topic.Task.Categories = f_ResourceReformat(f_ResourceAdd(o_Topic.Topic.Task.Categories, s__Label))

                        Case MmMapMarkerGroupType.mmMapMarkerGroupTypeIcon, _
                             MmMapMarkerGroupType.mmMapMarkerGroupTypeCustomIcon
                            Select Case e__IconType
                                Case MmIconType.mmIconTypeStock
                                    o_Topic.Topic.Icons.AddStockIcon(e__StockIcon, True)
                                Case MmIconType.mmIconTypeCustom
                                    ' A custom icon is added by file path, and only when the
                                    ' icon is loaded. Otherwise nothing is written.
                                    If Me.CustomIcon.IsLoaded Then
                                        o_Topic.Topic.Icons.AddCustomIcon(Me.o__CustomIcon.Path, True)
                                    End If
                            End Select

                        Case MmMapMarkerGroupType.mmMapMarkerGroupTypeFillColor
                            o_Topic.Topic.FillColor.Value = Me.i__ColorValue

                        Case MmMapMarkerGroupType.mmMapMarkerGroupTypeTextColor
                            o_Topic.Topic.TextColor.Value = Me.i__ColorValue
                    End Select
                Catch ex As Exception
                    ' okay to get errors
                End Try

                If b_SuspendEvents Then
                    Call p_RestoreTopicEvents(b_EventsState)
                End If
            End If
        End If
    End Sub

    '========================================
    '== MARKER INSTANCE:  REMOVE Functionality
    '========================================
    Friend Sub RemoveMarker(ByVal o_Topic As clsTopicWrapper, ByVal b_SuspendEvents As Boolean)
        ' this same workhorse function sets the physical marker instance type specific property
        ' here
        '  by using the internal marker indexes it allows latent getting away from the current marker use of names

        ' ensure that the configuration phase of marker has been completed )
        ' and it is allowed to remove this marker off the topic
        If Not (Me.DynamicStatus = enumMarkerDynamicStatus.mds_System) Then
            Dim b_EventsState As Boolean

            '-- if event firing is disabled, don't set icon markers by default 
            '   users are given the option to do this
            If b_SuspendEvents Then
                ' this suppression is a workaround for a MindManager core bug where 
                ' it throws an NRE any time a IElnerexEvents_TopicCustomIconRemoved 
                ' event gets raised in this function inside this function otherwise it wouldnt be necessary
                ' this also ensures that naked Visual Basic or OLE Automation
                ' won't break the application
                Call p_SuspendTopicEvents(b_EventsState)
            End If


            ' type specific properties
            Try
                Select Case e__Type
                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypePriority
                        Call f_WriteTaskPriority(o_Topic.Topic.Task, MmTaskPriority.mmTaskPriorityNone)

                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeProgress
                        ' -1 is passed as the percent value when clearing progress.
                        Call f_WriteTaskComplete(o_Topic.Topic.Task, -1)

                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeResource
                        Call f_WriteTaskResources(o_Topic.Topic.Task, f_ResourceReformat(f_ResourceRemove(o_Topic.Topic.Task.Resources, s__Label)))

                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeHyperlink, _
                         MmMapMarkerGroupType.mmMapMarkerGroupTypeTextLabel
                        o_Topic.Topic.TextLabels.RemoveTextLabel(s__Label)

                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeCategory
                        o_Topic.Topic.Task.Categories = f_ResourceReformat(f_ResourceRemove(o_Topic.Topic.Task.Categories, s__Label))

                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeIcon, _
                         MmMapMarkerGroupType.mmMapMarkerGroupTypeCustomIcon
                        Select Case e__IconType
                            Case MmIconType.mmIconTypeStock
                                o_Topic.Topic.Icons.RemoveStockIcon(e__StockIcon)
                            Case MmIconType.mmIconTypeCustom
                                ' there will be errors if try to remove a icon in the 
                                ' current core layer as well as this topic layer 
                                ' that has an existing OR inherited custom icon
                                o_Topic.Topic.Icons.RemoveCustomIcon(Me.o__CustomIcon.PrimarySig)
                                If Me.o__CustomIcon.IsLoaded Then ' only legacy custom icons can be removed using secondary sig approach
                                    o_Topic.Topic.Icons.RemoveCustomIcon(Me.o__CustomIcon.SecondarySig)
                                    ' note there is no warning if the secondary sig is not found check the existence if necessary
                                End If
                        End Select

                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeFillColor
                        ' Removing a colour marker resets the colour to automatic rather than
                        ' writing a value.
                        o_Topic.Topic.FillColor.SetAutomatic()

                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeTextColor
                        o_Topic.Topic.TextColor.SetAutomatic()

                End Select
            Catch ex As Exception
                ' Unlike SetMarker, failures here are reported rather than ignored.
                Call p_HandleError("In clsMarker.RemoveMarker", "", ex)
            End Try

            If b_SuspendEvents Then
                Call p_RestoreTopicEvents(b_EventsState)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mutex markers without a custom icon go through Update with the parent signature, so the
    ''' list keeps one entry per group. All others are added. The flag passed on is True only on
    ''' the primary topic for CreateRemove auto-markers, because CreateOnly ones are skipped
    ''' there.
    ''' </summary>
    Friend Sub Sign(ByVal o_SigList As clsSignatureList, ByVal b_IsPrimaryTopic As Boolean)
        If Not (Me.b__IsDeleted) Then
            ' skip system markers (weren't on the current topic but inherited from above)
            If Not (Me.DynamicStatus = enumMarkerDynamicStatus.mds_System) Then
                ' skip create-only automarkers on the primary topic
                If Not (b_IsPrimaryTopic And Me.AutoMarkerType = enumAutoMarkerType.amt_CreateOnly) Then
                    ' determine if this is a mutual and as required find the legacy icons
                    If Me.b__IsMutex And (Me.CustomIcon Is Nothing) Then
                        o_SigList.Update(Me.Signature, _
                                         b_IsPrimaryTopic And Not (Me.AutoMarkerType = enumAutoMarkerType.amt_None), _
                                          s__ParentSig)
                    Else
                        o_SigList.Add(Me.Signature, _
                                      b_IsPrimaryTopic And Not (Me.AutoMarkerType = enumAutoMarkerType.amt_None))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Condition keywords are joined with ":". For example, fields "task" and "complete" give
    ''' "task:complete".
    ''' </summary>
    Friend Function Dump(ByVal s_Prefix As String, ByVal b_Extended As Boolean) As String
        Dump = s_Prefix

        Dim s_Keyword As String = ""
        For Each o_Field As AutoMarkers.structConditionField In Me.v__ConditionFields
            If o_Field.s_StringValue.Length > 0 Then
                If s_Keyword.Length > 0 Then s_Keyword &= ":"
                s_Keyword &= o_Field.s_StringValue
            End If
        Next

        Dump &= f_Format(" Index=%1% IsDeleted=%2% DynamicStatus=%3% RawName=%4% Name=%5% AutoKeyword= %6% ImageKey=%7% VirtualGUID=%8% ", _
                         i__Index.ToString, Me.IsDeleted.ToString, Me.DynamicStatus.ToString, f_Quote(Me.RawName(False)), f_Quote(Me.Name), _
                         f_Quote(s_Keyword), f_Quote(Me.ImageKey), f_Quote(Me.VirtualGUID))

        ' add dump of the runtime properties unique to this marker
        Select Case e__Type
            Case MmMapMarkerGroupType.mmMapMarkerGroupTypePriority
                Dump &= f_Format("Priority=%1% ", _
                                 Me.PriorityValue.ToString)
            Case MmMapMarkerGroupType.mmMapMarkerGroupTypeProgress
                Dump &= f_Format("PercentComplete=%1%% ", _
                                 Me.PercentCompleteValue.ToString)
            Case MmMapMarkerGroupType.mmMapMarkerGroupTypeResource
                Dump &= f_Format("Resource=%1% ", _
                                 f_Quote(s__Label))
            Case MmMapMarkerGroupType.mmMapMarkerGroupTypeHyperlink, _
                 MmMapMarkerGroupType.mmMapMarkerGroupTypeTextLabel
                Dump &= f_Format("Label=%1% ", _
                                 f_Quote(s__Label))
            Case MmMapMarkerGroupType.mmMapMarkerGroupTypeCategory
                Dump &= f_Format("Category=%1% ", _
                                 f_Quote(s__Label))
            Case MmMapMarkerGroupType.mmMapMarkerGroupTypeIcon, _
                 MmMapMarkerGroupType.mmMapMarkerGroupTypeCustomIcon
                Select Case e__IconType
                    Case MmIconType.mmIconTypeStock
                        Dump &= f_Format("%1%/%2% ", _
                                         f_Quote(e__IconType.ToString, "mmIconType"), f_Quote(e__StockIcon.ToString, "mmStockIcon"))
                    Case MmIconType.mmIconTypeCustom
                        Dump &= f_Format("%1% IconSig=%2% ", _
                                         f_Quote(e__IconType.ToString, "mmIconType"), f_Quote(o__CustomIcon.PrimarySig))
                End Select
            Case MmMapMarkerGroupType.mmMapMarkerGroupTypeFillColor, _
                 MmMapMarkerGroupType.mmMapMarkerGroupTypeTextColor
                ' Hex prints without leading zeros. For example, 255 shows as "0xFF".
                Dump &= f_Format("ColorValue=%1% ", _
                                 f_Quote("0x" & Hex(i__ColorValue)))
            Case Else
                Dump &= f_Format("Unhandled type = %1% ", _
                                 e__Type.ToString)
        End Select

        Dump &= f_Format("Signature=%1%", _
                         f_Quote(Me.Signature))
    End Function
#End Region

#Region "MARKER INSTANCE: DECLARATIONS"
    '========================================
    '== MARKER INSTANCE: DECLARATIONS
    '========================================
    ' a reference to the internal markers group 
    Private o__Map As clsMap = Nothing
    Private o__MarkerGroup As clsMarkerGroup = Nothing
    Private m__Marker As Elnerex.MindManager.Interop.MapMarker = Nothing ' null for system markers
    Private i__Index As Integer = 0
    Private e__ImageType As enumMarkerImageType = enumMarkerImageType.mit_None
    Private s__ImageKey As String = ""
    Private o__CustomIcon As clsCustomIcon = Nothing


    'common but type specific properties
    Private s__Signature As String = ""
    Private s__ParentSig As String = ""
    Private s__Label As String = ""
    ''' <summary>
    ''' There is no initializer. The constructor and Load always assign it before use.
    ''' </summary>
    Private s__RawName As String
    Private s__Name As String
    Private s__VirtualGUID As String = ""
    Private i__ColorValue As Integer = 0
    Private i__PercentCompleteValue As Integer = -1
    Private e__PriorityValue As Elnerex.MindManager.Interop.MmTaskPriority = MmTaskPriority.mmTaskPriorityNone
    ' note the type is not settable instance by instance only at the group level
    ' group level map marker info (all markers from the same MarkerGroup will have the same type)
    Private e__Type As Elnerex.MindManager.Interop.MmMapMarkerGroupType
    Private b__IsMutex As Boolean = False
    Private e__DynamicStatus As enumMarkerDynamicStatus = enumMarkerDynamicStatus.mds_StaticUser
    ''' <summary>
    ''' Defaults to False, so a new marker starts as not deleted.
    ''' </summary>
    Private b__IsDeleted As Boolean
    Private v__ConditionFields() As AutoMarkers.structConditionField
    Private e__AutoMarkerType As enumAutoMarkerType = enumAutoMarkerType.amt_None
    Private b__IsTaskCompleteMarker As Boolean = False
    Private b__IsHideable As Boolean = True
    ' type specific properties
    '  Marker.Icon does not get set for Progress, Tags, Category, Attachment, Priority legend
    '  and dynamically defined Resource MapMarker types
    ' type specific MarkerIcon properties
    Private e__IconType As Elnerex.MindManager.Interop.MmIconType = MmIconType.mmIconTypeStock
    ''' <summary>
    ''' Used until a stock icon marker loads. Load does not reset it, so a reload keeps the
    ''' earlier stock icon.
    ''' </summary>
    Private e__StockIcon As Elnerex.MindManager.Interop.MmStockIcon = CType(1, MmStockIcon)

#End Region
End Class
