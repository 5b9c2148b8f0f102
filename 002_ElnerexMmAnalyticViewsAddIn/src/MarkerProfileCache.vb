' Caches marker profiles keyed by icon filename, so that markers can be applied to and removed
' from topics without reading marker properties through COM each time. Callers either cache a live
' MapMarker with f_CacheMarker or pass only a filename. An unknown filename is cached as a recent
' custom icon whose signature comes from the application utilities. Applying a profile first
' strips whatever profile was stored on the topic, then sets the task priority, the percent
' complete or an icon, and writes the profile back to the topic as a pipe-separated attribute.
' That stored attribute lets p_RemoveMarkerByStoredProfile undo the marker without consulting the
' cache, and filename lookups fall back to a converted icon name.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.IO
Imports Elnerex.MindManager.Interop

''' <summary>
''' The module-level arrays and counters are shared by every caller; cache entries are only ever
''' added or overwritten, never removed.
''' </summary>
Module MarkerProfileCache
    ' ---------------------------------------------------------------
    ' ===============================================================
    ' Marker Type to Icon Name Conversion
    ' For simple markers we are interested in the icon name that 
    ' MindManager uses when populating the marker combo since these
    ' names carry the AV details.
    ' ===============================================================
    ' ---------------------------------------------------------------
    Private ReadOnly s_IconNameConversion() As String = _
                 {"3-1.jpg", "TaskPriorityIcon-1.jpg", _
                  "3-2.jpg", "TaskPriorityIcon-2.jpg", _
                  "3-3.jpg", "TaskPriorityIcon-3.jpg", _
                  "3-4.jpg", "TaskPriorityIcon-4.jpg", _
                  "3-5.jpg", "TaskPriorityIcon-5.jpg", _
                  "4-1.jpg", "TaskCompleteIcon-0.jpg", _
                  "4-2.jpg", "TaskCompleteIcon-2.jpg", _
                  "4-3.jpg", "TaskCompleteIcon-4.jpg", _
                  "4-4.jpg", "TaskCompleteIcon-6.jpg", _
                  "4-5.jpg", "TaskCompleteIcon-8.jpg", _
                  "5-1.jpg", "StockIcon-46.jpg", _
                  "5-2.jpg", "StockIcon-64.jpg", _
                  "5-3.jpg", "StockIcon-45.jpg", _
                  "5-4.jpg", "StockIcon-44.jpg", _
                  "5-5.jpg", "StockIcon-54.jpg", _
                  "5-6.jpg", "StockIcon-8.jpg", _
                  "5-7.jpg", "StockIcon-15.jpg", _
                  "5-8.jpg", "StockIcon-49.jpg", _
                  "6-1.jpg", "StockIcon-19.jpg", _
                  "6-2.jpg", "StockIcon-22.jpg", _
                  "6-3.jpg", "StockIcon-21.jpg", _
                  "6-4.jpg", "StockIcon-17.jpg", _
                  "6-5.jpg", "StockIcon-23.jpg", _
                  "6-6.jpg", "StockIcon-18.jpg", _
                  "6-7.jpg", "StockIcon-20.jpg", _
                  "7-1.jpg", "StockIcon-36.jpg", _
                  "7-2.jpg", "StockIcon-66.jpg", _
                  "7-3.jpg", "StockIcon-65.jpg", _
                  "7-4.jpg", "StockIcon-37.jpg", _
                  "8-1.jpg", "StockIcon-2.jpg", _
                  "8-2.jpg", "StockIcon-3.jpg", _
                  "8-3.jpg", "StockIcon-4.jpg"}

    ' Percent complete values and the icon names that represent them
    Private i__PercentValues() As Integer = {0, 10, 25, 35, 50, 65, 75, 90, 100}
    ''' <summary>
    ''' Parallel to i__PercentValues: the icon name at index n stands for the percent at index n, so
    ''' TaskCompleteIcon-4 maps to 50. Both arrays must keep the same length and order for
    ''' f_PercentIconNameToPercent.
    ''' </summary>
    Private s__PercentIconNames() As String = _
                 {"TaskCompleteIcon-0", "TaskCompleteIcon-1", "TaskCompleteIcon-2", _
                  "TaskCompleteIcon-3", "TaskCompleteIcon-4", "TaskCompleteIcon-5", _
                  "TaskCompleteIcon-6", "TaskCompleteIcon-7", "TaskCompleteIcon-8"}

    ' Priority levels and the icon names that represent them
    Private e__PriorityLevels() As MmTaskPriority = _
                 {MmTaskPriority.mmTaskPriority1, MmTaskPriority.mmTaskPriority2, MmTaskPriority.mmTaskPriority3, _
                  MmTaskPriority.mmTaskPriority4, MmTaskPriority.mmTaskPriority5, MmTaskPriority.mmTaskPriority6, _
                  MmTaskPriority.mmTaskPriority7, MmTaskPriority.mmTaskPriority8, MmTaskPriority.mmTaskPriority9}
    ''' <summary>
    ''' Parallel to e__PriorityLevels, with nine entries each; TaskPriorityIcon-3 sits at index 2
    ''' and maps to mmTaskPriority3.
    ''' </summary>
    Private s__PriorityIconNames() As String = _
                 {"TaskPriorityIcon-1", "TaskPriorityIcon-2", "TaskPriorityIcon-3", _
                  "TaskPriorityIcon-4", "TaskPriorityIcon-5", "TaskPriorityIcon-6", _
                  "TaskPriorityIcon-7", "TaskPriorityIcon-8", "TaskPriorityIcon-9"}

    ' ---------------------------------------------------------------
    ' ===============================================================
    ' CACHE
    ' The Cache holds the marker profiles of previously used 
    ' markers. By looking up the filename in the cache we can
    ' get the proile of the marker without needing to invoke
    ' slow COM methods every time.
    '
    ' Markers are identified by both marker type and filename.
    ' If a new filename is found, it is added to the cache.
    '
    ' The marker profiles of Simple and Complex markers are known
    ' by their filename. The marker type has to be investigated by
    ' accessing the ranges of AV defined markers so simply by 
    ' knowing the filename does not preclude them from being AV
    ' markers.
    ' 
    ' CORRECTION: It turns out that every Marker type is also
    ' in the ranges, so the filename does uniquely define a marker
    ' ---------------------------------------------------------------
    ' ===============================================================
    ' ---------------------------------------------------------------
    Public Structure structMarkerProfile
        ''' <summary>
        ''' Which fields matter depends on e_MarkerType. Priority markers use e_TaskPriority,
        ''' stock-icon group markers use i_PercentComplete, and custom or recent custom markers use
        ''' e_IconType with either e_StockIcon or s_CustomIconSig. s_FileName is the cache key and
        ''' is compared case-insensitively.
        ''' </summary>
        Public e_MarkerType As MmMapMarkerGroupType
        Public e_TaskPriority As MmTaskPriority
        Public i_PercentComplete As Integer
        Public e_IconType As MmIconType
        Public e_StockIcon As MmStockIcon
        Public s_CustomIconSig As String
        Public s_FileName As String
    End Structure
    ''' <summary>
    ''' Namespace of the topic attribute that holds the serialised profile of the marker last
    ''' applied to that topic through this module; T_MarkerProfileAttr names the attribute within
    ''' it.
    ''' </summary>
    Private Const T_NamespaceUri As String = "http://elnerex.com/addins/analysisview/storedmarkerprofile"
    Private Const T_MarkerProfileAttr As String = "MarkerProfile"
    ''' <summary>
    ''' Cache storage. i__MarkerProfiles counts the used slots, which also equals the array length
    ''' because the array grows one slot at a time from Nothing.
    ''' </summary>
    Private v__MarkerProfiles() As structMarkerProfile
    Private i__MarkerProfiles As Integer

    ''' <summary>
    ''' Used both between a title and its value and between pairs, giving Title|Value|Title|Value;
    ''' the titles below are the keys written and read back.
    ''' </summary>
    Private Const T_Sep As String = "|"
    Private Const T_MarkerType As String = "MarkerType"
    Private Const T_TaskPriority As String = "TaskPriority"
    Private Const T_PercentComplete As String = "PercentComplete"
    Private Const T_IconType As String = "IconType"
    Private Const T_StockIcon As String = "StockIcon"
    Private Const T_CustomIconSig As String = "CustomIconSig"
    Private Const T_Filename As String = "Filename"

    ' ---------------------------------------------------------------
    ' ===============================================================
    ' TOPIC MARKING
    ' We only ever add markers by marker type and filename. We 
    ' obtain the filename either directly from the user when they
    ' have selected a marker in the marker combo, or if they have
    ' applied filter using the specifiecation filter
    ' In both cases the marker being added to a Topic is replacing
    ' any existing marker so we do not need to use the marker 
    ' position to work out which one to remove.
    ' ---------------------------------------------------------------
    ' ===============================================================
    ' ---------------------------------------------------------------
    Friend Function f_CacheMarker(ByVal m_Marker As MapMarker, ByVal s_FileName As String) As Integer
        ' Reuses the entry for this filename if one exists, otherwise appends a new slot. On
        ' reuse, fields that the branch below does not set keep their earlier values.
        Dim i_Index As Integer = f_FindMarkerByFilename(s_FileName)
        If i_Index < 0 Then
            i_Index = f_ExtendMarkerProfileCache()
        End If

        With v__MarkerProfiles(i_Index)
            .e_MarkerType = m_Marker.Type

            ' Capture the text so we can determine the task priority and % complete so we can remove the marker later
            Select Case .e_MarkerType
                ' For the stock-icon group, the icon name is mapped to a percent through the
                ' parallel arrays. An unrecognised name yields -1, the same value
                ' p_RemoveMarkerByProfile writes to clear completion.
                Case MmMapMarkerGroupType.mmStockIconGroupType
                    .i_PercentComplete = f_PercentIconNameToPercent(m_Marker.Icon.Name)

                ' An unrecognised priority icon name yields mmNoTaskPriority, so applying such a
                ' profile clears the priority instead of setting one.
                Case MmMapMarkerGroupType.mmPriorityGroupType
                    .e_TaskPriority = f_PriorityIconNameToPriority(m_Marker.Icon.Name)

                ' Custom markers keep either a stock icon id or a custom icon signature, depending
                ' on the icon type; other icon types store neither.
                Case MmMapMarkerGroupType.mmCustomGroupType, MmMapMarkerGroupType.mmRecentCustomGroupType
                    .e_IconType = m_Marker.Icon.Type
                    Select Case .e_IconType
                        Case MmIconType.mmStockIcon
                            .e_StockIcon = m_Marker.Icon.StockIcon

                        Case MmIconType.mmCustomIcon
                            .s_CustomIconSig = m_Marker.Icon.CustomIconSignature

                    End Select
            End Select
            ' The key is stored as passed. A later lookup of a name whose table conversion equals
            ' this key also lands here: with the key TaskPriorityIcon-2.jpg, a lookup of 3-2.jpg
            ' finds this entry.
            .s_FileName = s_FileName

        End With

        Return i_Index
    End Function
    ''' <summary>
    ''' Caches a filename without a MapMarker, so the entry is always treated as a recent custom
    ''' icon identified by the signature computed for the file. If that call throws, the signature
    ''' stays empty, and apply and remove then skip the icon for this entry.
    ''' </summary>
    Friend Function f_CacheFilename(ByVal s_Filename As String) As Integer
        Dim i_Index As Integer = f_FindMarkerByFilename(s_Filename)
        If i_Index < 0 Then
            i_Index = f_ExtendMarkerProfileCache()
        End If

        With v__MarkerProfiles(i_Index)
            .e_MarkerType = MmMapMarkerGroupType.mmRecentCustomGroupType
            .s_FileName = s_Filename
            .e_IconType = MmIconType.mmCustomIcon
            Try
                .s_CustomIconSig = m_ApplicationObject.Utilities.GetCustomIconSignature(s_Filename)
            Catch ex As Exception
                .s_CustomIconSig = ""
            End Try

        End With

        Return i_Index
    End Function
    ''' <summary>
    ''' Grows the array by one and returns the new slot's index. With three entries (indices 0 to
    ''' 2), ReDim Preserve to upper bound 3 gives four slots, the function returns 3 and the count
    ''' becomes 4.
    ''' </summary>
    Private Function f_ExtendMarkerProfileCache() As Integer
        ReDim Preserve v__MarkerProfiles(i__MarkerProfiles)
        Dim i_Index As Integer = i__MarkerProfiles
        i__MarkerProfiles += 1

        Return i_Index
    End Function
    ''' <summary>
    ''' An unknown filename is cached first, so a profile always exists to act on.
    ''' </summary>
    Friend Sub p_RemoveMarkerByFilename(ByVal m_Topic As Topic, ByVal s_FileName As String)
        Dim i_Index As Integer = f_FindMarkerByFilename(s_FileName)
        If i_Index < 0 Then
            i_Index = f_CacheFilename(s_FileName)
        End If

        p_RemoveMarkerByProfile(m_Topic, v__MarkerProfiles(i_Index))

    End Sub
    ''' <summary>
    ''' Clears the topic property that the profile describes: priority becomes mmNoTaskPriority,
    ''' completion becomes -1, or the icon is removed only if the topic has it. Priority and
    ''' completion are cleared whatever their current values are.
    ''' </summary>
    Friend Sub p_RemoveMarkerByProfile(ByVal m_Topic As Topic, ByRef v_MarkerProfile As structMarkerProfile)

        With v_MarkerProfile
            Select Case .e_MarkerType
                Case MmMapMarkerGroupType.mmPriorityGroupType
                    m_Topic.Task.Priority = MmTaskPriority.mmNoTaskPriority

                Case MmMapMarkerGroupType.mmStockIconGroupType
                    m_Topic.Task.Complete = -1

                Case MmMapMarkerGroupType.mmCustomGroupType, MmMapMarkerGroupType.mmRecentCustomGroupType
                    Select Case .e_IconType
                        Case MmIconType.mmStockIcon
                            If m_Topic.AllIcons.HasStockIcon(.e_StockIcon) Then
                                m_Topic.AllIcons.RemoveStockIcon(.e_StockIcon)
                            End If

                        Case MmIconType.mmCustomIcon
                            If .s_CustomIconSig.Length > 0 Then
                                If m_Topic.AllIcons.HasCustomIcon(.s_CustomIconSig) Then
                                    m_Topic.AllIcons.RemoveCustomIcon(.s_CustomIconSig)
                                End If
                            End If

                    End Select
            End Select
        End With

    End Sub
    ''' <summary>
    ''' Undoes the marker recorded in the topic's own attribute, independent of the cache, and then
    ''' deletes the attribute. The attribute is deleted even when the stored text cannot be parsed,
    ''' so an unreadable profile is discarded; an empty value is left in place.
    ''' </summary>
    Friend Sub p_RemoveMarkerByStoredProfile(ByVal m_Topic As Topic)

        If m_Topic.HasAttributesNamespace(T_NamespaceUri) Then
            If m_Topic.Attributes(T_NamespaceUri).HasAttribute(T_MarkerProfileAttr) Then
                Dim s_Profile As String = m_Topic.Attributes(T_NamespaceUri).GetAttributeValue(T_MarkerProfileAttr)
                If s_Profile.Length > 0 Then
                    Dim v_MarkerProfile As New structMarkerProfile
                    If f_DeserialiseMarkerProfile(s_Profile, v_MarkerProfile) Then
                        p_RemoveMarkerByProfile(m_Topic, v_MarkerProfile)
                    End If
                    m_Topic.Attributes(T_NamespaceUri).DeleteAttribute(T_MarkerProfileAttr)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Follows the same lookup-or-cache path as p_RemoveMarkerByFilename; the cache entry itself is
    ''' passed ByRef into p_ApplyMarkerByProfile.
    ''' </summary>
    Friend Sub p_ApplyMarkerByFilename(ByVal m_Topic As Topic, ByVal s_FileName As String)
        Dim i_Index As Integer = f_FindMarkerByFilename(s_FileName)
        If i_Index < 0 Then
            i_Index = f_CacheFilename(s_FileName)
        End If

        p_ApplyMarkerByProfile(m_Topic, v__MarkerProfiles(i_Index))

    End Sub
    ''' <summary>
    ''' Applies a profile and records it on the topic so it can be undone later. The previous stored
    ''' profile is removed first, so a topic carries at most one recorded marker from this module at
    ''' a time.
    ''' </summary>
    Friend Sub p_ApplyMarkerByProfile(ByVal m_Topic As Topic, ByRef v_MarkerProfile As structMarkerProfile)

        Dim b_UpdateAttributes As Boolean = False

        ' Ensure that the item we are marking does not already have an AV marker assigned.
        ' If it does, then remove it first.
        p_RemoveMarkerByStoredProfile(m_Topic)

        With v_MarkerProfile
            Select Case .e_MarkerType
                Case MmMapMarkerGroupType.mmPriorityGroupType
                    m_Topic.Task.Priority = .e_TaskPriority
                    b_UpdateAttributes = True
                    
                Case MmMapMarkerGroupType.mmStockIconGroupType
                    m_Topic.Task.Complete = .i_PercentComplete
                    b_UpdateAttributes = True
                    
                Case MmMapMarkerGroupType.mmCustomGroupType, MmMapMarkerGroupType.mmRecentCustomGroupType
                    Select Case .e_IconType
                        Case MmIconType.mmStockIcon
                            ' If the icon is already on the topic, nothing is added and no profile
                            ' is stored, so a later stored-profile removal leaves that icon in
                            ' place.
                            If Not m_Topic.AllIcons.HasStockIcon(.e_StockIcon) Then
                                m_Topic.AllIcons.AddStockIcon(.e_StockIcon, True)
                                b_UpdateAttributes = True
                            End If
                            
                        Case MmIconType.mmCustomIcon
                            ' An empty signature, which f_CacheFilename leaves when the signature
                            ' call throws, means there is no icon to add.
                            If .s_CustomIconSig.Length > 0 Then
                                If Not m_Topic.AllIcons.HasCustomIcon(.s_CustomIconSig) Then
                                    m_Topic.AllIcons.AddCustomIconFromMap(.s_CustomIconSig, True)
                                    b_UpdateAttributes = True
                                End If
                            End If
                            
                    End Select
            End Select
        End With

        ' Only a change made by this call is recorded, and the serialised text replaces any
        ' earlier value of the attribute.
        If b_UpdateAttributes Then
            m_Topic.Attributes(T_NamespaceUri).SetAttributeValue(T_MarkerProfileAttr, f_SerialiseMarkerProfile(v_MarkerProfile))
        End If

    End Sub
    ''' <summary>
    ''' Tries the filename as given, then its converted icon name. No document is passed, so only
    ''' the s_IconNameConversion table applies. Returns -1 if neither name is cached.
    ''' </summary>
    Private Function f_FindMarkerByFilename(ByVal s_Filename As String) As Integer
        Dim i_MarkerProfile As Integer = f_SearchForFilename(s_Filename)
        If i_MarkerProfile = -1 Then
            i_MarkerProfile = f_SearchForFilename(f_IconNameConversion(s_Filename))
        End If

        Return i_MarkerProfile
    End Function
    ''' <summary>
    ''' Scans the used slots linearly with a case-insensitive comparison and returns the first
    ''' match, or -1.
    ''' </summary>
    Private Function f_SearchForFilename(ByVal s_Filename As String) As Integer
        Dim i_MarkerProfile As Integer = -1
        For i_Count As Integer = 0 To i__MarkerProfiles - 1
            If String.Compare(s_Filename, v__MarkerProfiles(i_Count).s_FileName, True) = 0 Then
                i_MarkerProfile = i_Count
                Exit For
            End If
        Next

        Return i_MarkerProfile
    End Function

    ' ---------------------------------------------------------------
    ' ===============================================================
    ' SERIALISATION
    ' ---------------------------------------------------------------
    ' ===============================================================
    ' ---------------------------------------------------------------
    Private Function f_SerialiseMarkerProfile(ByRef v_MarkerProfile As structMarkerProfile) As String
        ' Writes every field, whatever the marker type, as Title|Value pairs in a fixed order,
        ' with enums as integers, for example MarkerType|n|TaskPriority|n|...|Filename|name.
        ' Values must not contain the separator, because the reader splits the whole string on it
        ' and the pairs would misalign.
        Dim s_Serialised As String = ""

        With v_MarkerProfile
            p_AppendToSerialisation(s_Serialised, T_MarkerType, CInt(.e_MarkerType).ToString)
            p_AppendToSerialisation(s_Serialised, T_TaskPriority, CInt(.e_TaskPriority).ToString)
            p_AppendToSerialisation(s_Serialised, T_PercentComplete, .i_PercentComplete.ToString)
            p_AppendToSerialisation(s_Serialised, T_IconType, CInt(.e_IconType).ToString)
            p_AppendToSerialisation(s_Serialised, T_StockIcon, CInt(.e_StockIcon).ToString)
            p_AppendToSerialisation(s_Serialised, T_CustomIconSig, .s_CustomIconSig)
            p_AppendToSerialisation(s_Serialised, T_Filename, .s_FileName)
        End With

        Return s_Serialised

    End Function
    Private Sub p_AppendToSerialisation(ByRef s_Serialised As String, ByVal s_Title As String, ByVal s_Value As String)
        ' The separator goes before every pair except the first, so the text never starts with
        ' one.
        If s_Serialised.Length > 0 Then
            s_Serialised += T_Sep
        End If
        s_Serialised += (s_Title & T_Sep & s_Value)
    End Sub
    ''' <summary>
    ''' Reads the fields in the order they were written and stops at the first missing title. A
    ''' non-numeric value makes CInt throw, which is caught and reported as False. Fields read
    ''' before a failure stay written to the ByRef profile, which p_RemoveMarkerByStoredProfile
    ''' ignores when False is returned.
    ''' </summary>
    Private Function f_DeserialiseMarkerProfile(ByVal s_Serialised As String, ByRef v_MarkerProfile As structMarkerProfile) As Boolean
        Dim s_Value As String = ""
        Dim b_Found As Boolean = True
        Dim b_Success As Boolean = False

        With v_MarkerProfile
            Try
                ' Splitting places titles at even indices and values at odd ones.
                Dim s_Split As String() = Split(s_Serialised, T_Sep)

                If b_Found Then
                    b_Found = f_FindSerialisedValue(s_Split, T_MarkerType, s_Value)
                End If
                If b_Found Then
                    .e_MarkerType = CType(CInt(s_Value), MmMapMarkerGroupType)
                End If

                If b_Found Then
                    b_Found = f_FindSerialisedValue(s_Split, T_TaskPriority, s_Value)
                End If
                If b_Found Then
                    .e_TaskPriority = CType(CInt(s_Value), MmTaskPriority)
                End If

                If b_Found Then
                    b_Found = f_FindSerialisedValue(s_Split, T_PercentComplete, s_Value)
                End If
                If b_Found Then
                    .i_PercentComplete = CInt(s_Value)
                End If

                If b_Found Then
                    b_Found = f_FindSerialisedValue(s_Split, T_IconType, s_Value)
                End If
                If b_Found Then
                    .e_IconType = CType(CInt(s_Value), MmIconType)
                End If

                If b_Found Then
                    b_Found = f_FindSerialisedValue(s_Split, T_StockIcon, s_Value)
                End If
                If b_Found Then
                    .e_StockIcon = CType(CInt(s_Value), MmStockIcon)
                End If

                If b_Found Then
                    b_Found = f_FindSerialisedValue(s_Split, T_CustomIconSig, s_Value)
                End If
                If b_Found Then
                    .s_CustomIconSig = s_Value
                End If

                If b_Found Then
                    b_Found = f_FindSerialisedValue(s_Split, T_Filename, s_Value)
                End If
                If b_Found Then
                    .s_FileName = s_Value
                End If

                ' Success requires all seven titles to be present; any extra titles are ignored.
                If b_Found Then
                    b_Success = True
                End If

            Catch ex As Exception
                b_Success = False
            End Try
        End With

        Return b_Success
    End Function
    Private Function f_FindSerialisedValue(ByRef s_Split() As String, _
                                           ByVal s_Title As String, ByRef s_Value As String) As Boolean
        Dim b_Found As Boolean = False

        ' Visits even indices up to Count - 2, so i_Count + 1 is always a valid value index and a
        ' trailing unpaired element is never read as a title. When nothing matches, s_Value keeps
        ' whatever it held.
        For i_Count As Integer = 0 To s_Split.Count - 2 Step 2
            If s_Split(i_Count) = s_Title Then
                s_Value = s_Split(i_Count + 1)
                b_Found = True
                Exit For
            End If
        Next

        Return b_Found

    End Function

    ' ----------------------------------------------------------------------------
    ' ============================================================================
    ' Utility Conversions
    ' ----------------------------------------------------------------------------
    ' ============================================================================
    ' ----------------------------------------------------------------------------
    Private Function f_PriorityIconNameToPriority(ByVal s_IconName As String) As MmTaskPriority
        Dim e_Priority As MmTaskPriority = MmTaskPriority.mmNoTaskPriority

        ' The loop bounds come from the levels array, so the names array must be at least as long
        ' and in the same order.
        For i_Priority As Integer = 0 To e__PriorityLevels.Count - 1
            If s_IconName = s__PriorityIconNames(i_Priority) Then
                e_Priority = e__PriorityLevels(i_Priority)
                Exit For
            End If
        Next

        Return e_Priority
    End Function
    ''' <summary>
    ''' Returns -1 when no name matches; for example, TaskCompleteIcon-9 is not in the table.
    ''' </summary>
    Private Function f_PercentIconNameToPercent(ByVal s_IconName As String) As Integer
        Dim i_Percent As Integer = -1

        For i_Count As Integer = 0 To i__PercentValues.Count - 1
            If s_IconName = s__PercentIconNames(i_Count) Then
                i_Percent = i__PercentValues(i_Count)
                Exit For
            End If
        Next

        Return i_Percent

    End Function
    ''' <summary>
    ''' Converts a marker file path to the icon-name form used for lookup. With a document, the base
    ''' name is read as two hyphen-separated integers and replaced by f_GetMapMarkerName's result
    ''' for them. Without a document, or if that step throws, the s_IconNameConversion table is
    ''' used, so 3-2.jpg becomes TaskPriorityIcon-2.jpg. An unmatched name, or a path with no file
    ''' name, is returned unchanged.
    ''' </summary>
    Friend Function f_IconNameConversion(ByVal s_FilePath As String, _
                                Optional ByVal m_Document As Document = Nothing) As String

        Dim s_Filename As String = Path.GetFileName(s_FilePath)
        Dim b_Converted As Boolean = False
        Dim s_ConvertedPath As String = s_FilePath

        If s_Filename.Length > 0 Then
            If Not m_Document Is Nothing Then
                Try
                    ' The marker name in MM is incorrectly named.
                    ' We rename it as it is added so that it matches the icon name. Then we can simply
                    ' obtain the name to obtain the icon name, and then replace the text in the icon name
                    ' with the name to determine the icon name.
                    ' Now the marker needs to have a meaningful name
                    Dim s_Replacement As String
                    Dim s_Components() As String
                    ' For 5-3.jpg the base name is 5-3, giving components 5 and 3. A base name
                    ' without a hyphen, or with non-numeric parts, throws and falls through to the
                    ' table.
                    Dim s_Split() As String = Split(s_Filename, ".")
                    s_Components = Split(s_Split(0), "-")
                    s_Replacement = f_GetMapMarkerName(CInt(s_Components(0)), CInt(s_Components(1)))
                    ' Only the base name text is replaced, so the directory and extension are
                    ' kept.
                    s_ConvertedPath = s_FilePath.Replace(s_Split(0), s_Replacement)
                    b_Converted = True

                Catch ex As Exception
                    ' this should never occur, but just in case
                    b_Converted = False

                End Try
            End If

            If Not b_Converted Then
                ' Not an AV marker icon (or one that follows MM conventions for icon name).
                ' Try a simple conversion of the icon name.
                For i_Count As Integer = 0 To s_IconNameConversion.Length - 2 Step 2
                    If String.Compare(s_Filename, s_IconNameConversion(i_Count), True) = 0 Then
                        s_ConvertedPath = s_FilePath.Replace(s_Filename, s_IconNameConversion(i_Count + 1))
                        Exit For
                    End If
                Next
            End If

        End If

        Return s_ConvertedPath

    End Function

End Module
