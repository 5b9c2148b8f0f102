' Keeps the document's map marker groups in step with Active Legend topics. A topic carrying this
' class's business type describes one marker group (type, mutual exclusion, behaviour), and its
' subtopics describe that group's markers. The constructor registers the business type, its three
' custom properties, three commands and a map part, and their event handlers attach, reload,
' refresh or unpack legend topics. ExportActiveLegends drives the main synchronisation: it
' snapshots existing groups into the old tables, reads every legend topic into the new tables,
' settles provisional markers, decides per old group whether to update, rebuild or remove it, and
' rewrites the document. The four tables and the error and warning strings are shared state that
' each export run clears and refills, and topic events are suspended around edits.
Option Strict On

Imports PM = Elnerex.PowerMarkersAddin
Imports MM = Elnerex.MindManager.Interop

''' <summary>
''' One instance owns the business type registration, commands and map part; Destroy releases them,
''' clears the tables and unregisters the type.
''' </summary>
Friend Class clsActiveLegends
#Region " *** Class Variables *** "

    'Group/Marker status each have their own type locally:        
    Private Enum enumGroupEntryDisposition
        ''' <summary>
        ''' f_ResolveDispositions assigns these to old-table rows and copies ged_Update to the
        ''' matched new row; f_CreateNewMarkerSet acts on ged_Remove and ged_Rebuild for old rows
        ''' and on ged_Update for new ones.
        ''' </summary>
        ged_Any = -1            'Sentinel value used when searching for group entries of any disposition
        ged_Unresolved = 0      'The group entry disposition has not been resolved (a consequent action has not yet been determined)
        ged_NoAction = 1        'No change is required
        ged_Update = 2          'Update pending
        ged_Rebuild = 3         'Rebuild pending
        ged_Remove = 4          'Removal pending
    End Enum

    'These must be casable to frmConfig.enumGroupRemovalPermission, which means
    'these must be explicitly numbered in the same order as frmConfig.enumGroupRemovalPermission:
    Friend Enum enumGroupRemovalPermission
        ''' <summary>
        ''' ExportActiveLegends compares o_Options.GroupRemovalPermission against these values:
        ''' grp_Always keeps pending removals, grp_Never cancels them, and every other value,
        ''' grp_AskMe included, prompts.
        ''' </summary>
        grp_Uninitialised = -1  'Indicates an error
        grp_Never = 0           'Never remove any unused unmandatory group types and nuke any unmandatory group type entries prior to refreshing
        grp_AskMe = 1           'Always prompt user with a MessageBox before removing unused unmandatory group types and nuking group type entries
        grp_Always = 2          'Always remove unused unmandatory group types, and nuke any unmandatory group type entries prior to refreshing
    End Enum

    Private Enum enumGroupTypeMatch     'Specify how group types should be matched by f_FindGroupEntry search
        gtm_Ignore = 0                  'Do not compare previous or new group types when searching
        ''' <summary>
        ''' gtm_Normalised compares through f_NormaliseGroupType, so tag, category and text label
        ''' groups all match each other, as do icon and custom icon groups.
        ''' </summary>
        gtm_Normalised = 1              'Treat the new and old marker types as identical if their normalised forms mactch e.g. A Stock Icon group maybe type 5 or 6 in MM Classic
        gtm_Exact = 2                   'New and old type match exactly
    End Enum

    Friend Enum enumMarkerEntryStatus       'Specify the status of a marker entry
        mes_Any = -1                        'All markers
        mes_Invalid = 0                     'Invalid marker
        ''' <summary>
        ''' Provisional rows come from icon legend topics carrying more than one icon;
        ''' f_ResolveProvisionalMarkers turns each one into mes_Valid or mes_Invalid before
        ''' dispositions are worked out.
        ''' </summary>
        mes_Provisional = 1                 'Provisional marker
        mes_Valid = 2                       'Valid marker
    End Enum

    ''' <summary>
    ''' One row of a group table: v__OldGroups rows mirror groups already in the document,
    ''' v__NewGroups rows are built from legend topics, and marker rows point back to them by index.
    ''' </summary>
    Private Structure structGroupEntry
        ''' <summary>
        ''' Raised by f_CreateMarkerEntry for every marker row created for this group, whatever its
        ''' status; f_CompareMarkers and the empty mandatory group test in f_ResolveDispositions
        ''' read it.
        ''' </summary>
        Public i_MarkerCount As Integer
        Public e_GroupType As MM.MmMapMarkerGroupType
        Public s_GroupName As String
        Public b_GroupMutex As Boolean
        Public e_Behaviour As PM.enumManagedBehaviour
        ''' <summary>
        ''' False for every new row; f_CreateGroupEntry turns it on when a second legend topic
        ''' merges into the same row, except for priority and percentage groups.
        ''' </summary>
        Public b_SortMarkers As Boolean
        ''' <summary>
        ''' Set from the document for old rows; a new row receives the old row's group when
        ''' f_ResolveDispositions picks ged_Update, otherwise it stays Nothing and
        ''' f_CreateNewMarkerSet creates or fetches a group.
        ''' </summary>
        Public m_Group As MM.MapMarkerGroup
        Public e_Disposition As enumGroupEntryDisposition
        ''' <summary>
        ''' Set by f_CreateNewMarkerSet when the group's mutex, name, behaviour or marker list
        ''' changed; ExportActiveLegends counts these rows in its report.
        ''' </summary>
        Public b_Updated As Boolean
    End Structure

    ''' <summary>
    ''' One marker row; i_GroupIndex indexes the group table built alongside it, so old markers
    ''' point into v__OldGroups and new markers into v__NewGroups.
    ''' </summary>
    Private Structure structMarkerEntry
        Public i_GroupIndex As Integer
        Public e_EntryStatus As enumMarkerEntryStatus
        ''' <summary>
        ''' The subtopic the marker was read from; Nothing for rows loaded from existing document
        ''' groups.
        ''' </summary>
        Public m_LegendTopic As MM.Topic
        Public s_MarkerName As String
        Public e_IconType As MM.MmIconType
        ''' <summary>
        ''' Comparison key whose form depends on the group type: priority or percentage as an
        ''' integer string, label text, stock icon number, custom icon signature, or colour value as
        ''' an integer string.
        ''' </summary>
        Public s_MarkerValue As String
        Public b_Updated As Boolean
    End Structure

    ''' <summary>
    ''' Names longer than these limits are refused by f_CreateGroupEntry and f_CreateMarkerEntry
    ''' with an error, so a 41-character name stops the export.
    ''' </summary>
    Friend Const N_MaxGroupNameLength As Integer = 40
    Friend Const N_MaxMarkerNameLength As Integer = 40

    ''' <summary>
    ''' Used by f_ReportRemovals: the first when a group's name equals its type's display string,
    ''' the second when it does not, adding the type in brackets; %1% is the name and %2% the type.
    ''' </summary>
    Private Const T_GroupNameFormat1 As String = "    %1%"
    Private Const T_GroupNameFormat2 As String = "    %1% (%2%)"

    ''' <summary>
    ''' o__CustomIcons resolves custom icon signatures; o__CustomIcon holds the last icon looked up
    ''' and is reused by p_LoadActiveLegend and f_CreateNewMarkerSet.
    ''' </summary>
    Private o__CustomIcons As clsCustomIcons = Nothing
    Private o__CustomIcon As clsCustomIcon = Nothing

#Region " *** BusinessType Variables *** "
    'Group Legend
    Private Const T_mpActiveLegend As String = "www.addin-vendor.example/uri/pm/bt/activelegend/cpd/mappart/"
    ''' <summary>
    ''' Attribute in the PowerMarkers namespace marking a subtopic as a marker legend;
    ''' WriteMarkerLegend stores the group type's integer value in it as a string.
    ''' </summary>
    Private Const T_AttrMarkerLegend As String = "marker.legend"
    Private Const T_btGroupLegend As String = "www.addin-vendor.example/uri/pm/bt/activelegend"
    ''' <summary>
    ''' Suffixes that f_BuildURI appends to T_cpdGroupLegend to form the URIs of the behaviour,
    ''' mutex and type properties; reading and writing code matches properties by these full URIs.
    ''' </summary>
    Private Const T_cpdBehaviour As String = "3"
    Private Const T_cpdGroupLegend As String = "www.addin-vendor.example/uri/pm/bt/activelegend/cpd/"
    Private Const T_cpdMutex As String = "2"
    Private Const T_cpdType As String = "1"

    ''' <summary>
    ''' Declared WithEvents so its Reload event reaches m_btActiveLegend_Refresh.
    ''' </summary>
    Private WithEvents m__btActiveLegend As MM.BusinessType

    'CustomPropertiesDefinition
    Private WithEvents m__cpsdActiveLegend As MM.CustomPropertiesDefinition = Nothing
    '---Command objects (applies to BusinessTypes sporting a Command property)
    Private WithEvents m__cmdRebuildMarkerSet As MM.Command = Nothing
    ''' <summary>
    ''' Created on first request by their f_Create* functions and cached here, so a later call
    ''' returns the same command and the WithEvents handlers stay attached.
    ''' </summary>
    Private WithEvents m__cmdAttachActiveLegend As MM.Command = Nothing
    Private WithEvents m__cmdReloadActiveLegend As MM.Command = Nothing

    'Extensions to BusinessType
    Private Const T_AL_Cmd_Reload As String = "Detach and reload Active Legend settings"
    Private Const T_AL_Cmd_Reload_Tip As String = "Extract current Active Legend settings, remove BusinessTopic and reapply to refresh definition"
#End Region

    ''' <summary>
    ''' Map part whose IsMapPartTopic and Refresh events unpack packed topics and replace empty
    ''' legend topics with inserted group legends.
    ''' </summary>
    Private WithEvents m__ActiveLegendMapPart As MM.MapPart = Nothing

    'Prepare Active Legend:
    Private e__GroupTypeList() As MM.MmMapMarkerGroupType = {MM.MmMapMarkerGroupType.mgt_TaskPriorityGroup, MM.MmMapMarkerGroupType.mgt_TaskPercentageCompleteGroup, _
                                                   MM.MmMapMarkerGroupType.mgt_ResourceGroup, MM.MmMapMarkerGroupType.mgt_TextLabelGroup, _
                                                   MM.MmMapMarkerGroupType.mgt_CustomIconGroup, MM.MmMapMarkerGroupType.mgt_IconGroup, _
                                                   MM.MmMapMarkerGroupType.mgt_FillColorGroup, MM.MmMapMarkerGroupType.mgt_TextColorGroup, _
                                                   MM.MmMapMarkerGroupType.mgt_TagGroup}
    ''' <summary>
    ''' Order matters: the constructor adds list options to the type and behaviour properties in the
    ''' order of e__GroupTypeList and e__BehaviourList, and f_ReadGroupLegend and WriteGroupLegend
    ''' translate list option position n to array index n-1 and back.
    ''' </summary>
    Private e__BehaviourList() As enumManagedBehaviour = {enumManagedBehaviour.mgb_Unmanaged, enumManagedBehaviour.mgb_HotListOnly, enumManagedBehaviour.mgb_OrderForwards, _
                                                          enumManagedBehaviour.mgb_OrderReverse, enumManagedBehaviour.mgb_Combining}
    ''' <summary>
    ''' Localised display strings split from resources on '|'; index i must describe
    ''' e__GroupTypeList(i), which f_GroupTypeToString and f_StringToGroupType rely on. The legacy
    ''' list is searched only when the current one has no match.
    ''' </summary>
    Private s__GroupTypeList() As String
    Private s__GroupTypeListLegacy() As String

    ''' <summary>
    ''' Each table is a count plus an array grown one slot at a time by ReDim Preserve; only indices
    ''' 0 to count-1 are used, and the array is Nothing after p_ClearGroupTable or
    ''' p_ClearMarkerTable.
    ''' </summary>
    Private i__OldGroups As Integer
    Private v__OldGroups() As structGroupEntry
    Private i__OldMarkers As Integer
    Private v__OldMarkers() As structMarkerEntry
    ''' <summary>
    ''' New tables hold what the legend topics ask for, old tables what the document already
    ''' contains; marker rows in each set index only the group table of the same set.
    ''' </summary>
    Private i__NewGroups As Integer
    Private v__NewGroups() As structGroupEntry
    Private i__NewMarkers As Integer
    Private v__NewMarkers() As structMarkerEntry
    ''' <summary>
    ''' These start as Nothing; ExportActiveLegends sets them to empty strings before any load,
    ''' which p_AppendError, p_AppendWarning and f_HasErrors need because they call string members
    ''' on them.
    ''' </summary>
    Private s__Errors As String
    Private s__Warnings As String
    ''' <summary>
    ''' Count of distinct errors; p_LoadActiveLegends selects the topic being processed rather than
    ''' m__ErrorTopic when this is above one.
    ''' </summary>
    Private i__Errors As Integer
    Private m__ErrorTopic As MM.Topic
#End Region
#Region " *** Constructor/Destructor *** "
    ''' <summary>
    ''' Order of steps: localised lists first, because the type list options are built through
    ''' f_GroupTypeToString; then the business type, its command and three custom properties; then
    ''' the attach and reload commands, the custom icon helper and the map part. A failing step is
    ''' reported through p_HandleError and later steps still run.
    ''' </summary>
    Friend Sub New()
        Dim e_IteratorA As enumManagedBehaviour
        Dim o_IteratorA As MM.MmMapMarkerGroupType
        Dim o__cpdType As MM.CustomPropertyDefinition = Nothing

        s__GroupTypeList = Split(f_Format(My.Resources.MmPowerMarkersAddin.T_MarkerTypes8, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), "|")
        s__GroupTypeListLegacy = Split(f_Format(My.Resources.MmPowerMarkersAddin.T_MarkerTypes9, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), "|")

        'Register Business Type:
        m__btActiveLegend = Nothing
        Try
            ' If registration throws, m__btActiveLegend stays Nothing and all business type setup
            ' below is skipped.
            m__btActiveLegend = m_MindManager.BusinessTypeRegistry.RegisterBusinessType(T_btGroupLegend, f_ImageBase() & f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Image, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))
        Catch exError As System.Exception
            p_HandleError("While registering Business Type", T_btGroupLegend, exError)
            m__btActiveLegend = Nothing
        End Try

        If Not m__btActiveLegend Is Nothing Then

            With m__btActiveLegend
                .ToolTip = f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Singular, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
                'Working in non-standard data container (/System/Business)
                'Note: By default, nothing sits in the /System/Business container
                .DataContainerType = MM.MmDataContainerType.mdt_Business

                ' Captions for the business type's built-in command, reload and remove entries.
                .SetUiText(MM.MmBusinessTypeUi.btu_Command, f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Cmd_Edit, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))
                .SetUiText(MM.MmBusinessTypeUi.btu_Reload, f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Cmd_Refresh, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))
                .SetUiText(MM.MmBusinessTypeUi.btu_Remove, f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Cmd_Remove, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))
                Try
                    ' Makes the rebuild command the business type's own command;
                    ' f_CreateRebuildCommand returns the cached one if it already exists.
                    .Command = f_CreateRebuildCommand()
                Catch exError As System.Exception
                    p_HandleError("While attaching m__btRebuildCommand", T_btGroupLegend, exError)
                End Try

            End With

            Try
                ' The three legend columns are declared on this definition; without it a topic can
                ' carry the business type but no type, mutex or behaviour property.
                m__cpsdActiveLegend = m__btActiveLegend.DataContainerDefinition.CustomPropertiesDefinition
            Catch exError As System.Exception
                p_HandleError("While accessing custom properties definition", T_btGroupLegend, exError)
                m__cpsdActiveLegend = Nothing
            End Try

            If Not m__cpsdActiveLegend Is Nothing Then

                m__cpsdActiveLegend.ShortForm = True

                ' Type property: a list whose options follow e__GroupTypeList order, so option 1
                ' is the task priority type and option 9 the tag type. The 0, 0 limits set nothing
                ' because the format is not integer.
                o__cpdType = f_AddCustomProperty(m__btActiveLegend, T_cpdType, f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_Col_Type, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), False, MM.MmCustomPropertyFormatType.cpf_List, True, 0, 0)
                If Not o__cpdType Is Nothing Then
                    For Each o_IteratorA In e__GroupTypeList
                        o__cpdType.Format.AddListOption(f_GroupTypeToString(o_IteratorA))
                    Next
                End If
                ' Mutex property: a Boolean column; f_ReadGroupLegend converts its Value with
                ' CBool.
                f_AddCustomProperty(m__btActiveLegend, T_cpdMutex, f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_Col_Mutex, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), False, MM.MmCustomPropertyFormatType.cpf_Boolean, True, 0, 0)
                ' Behaviour property: a list in e__BehaviourList order; o__cpdType is reused to
                ' hold this definition.
                o__cpdType = f_AddCustomProperty(m__btActiveLegend, T_cpdBehaviour, f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_Col_BehaviorExtended, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), False, MM.MmCustomPropertyFormatType.cpf_List, True, 0, 0)
                If Not o__cpdType Is Nothing Then
                    For Each e_IteratorA In e__BehaviourList
                        o__cpdType.Format.AddListOption(f_BehaviourToString(e_IteratorA))
                    Next
                End If
            End If
        End If

        'NOTE FOR BACKWARDS COMPATIBILITY:
        'The Business Type, Definitions AND Commands need to be initialised
        'even when reusing existing Business Type/definitions from older MindManager Types 
        'so the various event handler types assign their handlers to existing Business Types:
        f_CreateAttachCommand()
        f_CreateReloadCommand()

        o__CustomIcons = New clsCustomIcons()

        Try
            ' The map part is added even when the business type registration failed above.
            m__ActiveLegendMapPart = m_MindManager.MapParts.Add(T_mpActiveLegend)
        Catch exError As System.Exception
            p_HandleError("While creating Active Legend Map Part", "", exError)
        End Try

        o__cpdType = Nothing
    End Sub

    ''' <summary>
    ''' Each stage sits in its own Try, so a failure while releasing references does not stop the
    ''' tables being cleared or the business type being unregistered. Only the map part goes through
    ''' p_ReleaseComObject; command and definition fields are just set to Nothing.
    ''' </summary>
    Friend Sub Destroy()

        Try
            If Not m__cmdRebuildMarkerSet Is Nothing Then
                m__cmdRebuildMarkerSet = Nothing
            End If

            If Not m__cmdAttachActiveLegend Is Nothing Then
                m__cmdAttachActiveLegend = Nothing
            End If

            If Not m__cmdReloadActiveLegend Is Nothing Then
                m__cmdReloadActiveLegend = Nothing
            End If

            If Not m__cpsdActiveLegend Is Nothing Then
                m__cpsdActiveLegend = Nothing
            End If

            If Not m__ActiveLegendMapPart Is Nothing Then
                p_ReleaseComObject(m__ActiveLegendMapPart)
                m__ActiveLegendMapPart = Nothing
            End If

        Catch exError As System.Exception

        End Try

        Try
            ' Drops the topic and group references held in all four tables and resets their
            ' counts.
            p_ClearGroupTable(i__OldGroups, v__OldGroups)
            p_ClearMarkerTable(i__OldMarkers, v__OldMarkers)
            p_ClearGroupTable(i__NewGroups, v__NewGroups)
            p_ClearMarkerTable(i__NewMarkers, v__NewMarkers)

        Catch exError As System.Exception

        End Try

        Try
            ' Removes the registration made in the constructor; any error is ignored.
            m_MindManager.BusinessTypeRegistry.UnRegisterBusinessType(T_btGroupLegend)
        Catch exError As System.Exception
        End Try

        m__ErrorTopic = Nothing
        m__btActiveLegend = Nothing
        If Not o__CustomIcon Is Nothing Then
            o__CustomIcon.Destroy()
            o__CustomIcon = Nothing
        End If
        If Not o__CustomIcons Is Nothing Then
            o__CustomIcons.Destroy()
            o__CustomIcons = Nothing
        End If
    End Sub

#End Region
#Region " *** Business Type Event Delegates *** "
    ''' <summary>
    ''' Business type Reload: an empty untyped legend topic is replaced by inserted group legends,
    ''' any other topic is passed to o_Maps.Configure through p_HandleTopicRefresh.
    ''' </summary>
    Private Sub m_btActiveLegend_Refresh(ByVal m_Document As MM.Document, ByVal m_Topic As MM.Topic) Handles m__btActiveLegend.Reload
        'Refresh all symbols for this business type:
        p_SetMyLanguage()
        p_HandleTopicRefresh(m_Topic)
    End Sub
#End Region
#Region " *** Custom Properties Definition Event Delegates *** "
    ''' <summary>
    ''' Users cannot add their own properties to the legend's data container, so only the three
    ''' declared in the constructor exist.
    ''' </summary>
    Private Sub m_cpdsActiveLegend_CanDefineProperties(ByRef pCanDefineProperties As Boolean) Handles m__cpsdActiveLegend.CanDefineProperties
        pCanDefineProperties = False
    End Sub

    Private Sub m_cpdsActiveLegend_CanShowBasicOrAllProperties(ByRef pCanShowBasicOrAllProperties As Boolean) Handles m__cpsdActiveLegend.CanShowBasicOrAllProperties
        pCanShowBasicOrAllProperties = True
    End Sub
#End Region
#Region " *** Command Create/Event Delegates *** "
    ''' <summary>
    ''' Builds the command once through p_GetCommand, which fills the ByRef field; later calls
    ''' return the cached object. If building fails the field may still be Nothing, and that is
    ''' returned.
    ''' </summary>
    Private Function f_CreateRebuildCommand() As MM.Command

        If Not m__cmdRebuildMarkerSet Is Nothing Then
            Return m__cmdRebuildMarkerSet
        Else

            Try

                p_GetCommand(m__cmdRebuildMarkerSet, f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Cmd_Refresh, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), _
                             f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Cmd_Refresh_Tip, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), _
                             f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Image, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))

            Catch exError As System.Exception
                p_HandleError("While creating Rebuild command", "", exError)
            End Try

            Return m__cmdRebuildMarkerSet
        End If
    End Function

    ''' <summary>
    ''' The rebuild command is always enabled and never shown checked.
    ''' </summary>
    Private Sub m__cmdRebuildMarkerSet_UpdateState(ByRef Enabled As Boolean, ByRef Checked As Boolean) Handles m__cmdRebuildMarkerSet.UpdateState
        Checked = False
        Enabled = True
    End Sub

    ''' <summary>
    ''' Acts on the primary selected topic only; nothing happens when there is none.
    ''' </summary>
    Private Sub m__cmdRebuildMarkerSet_Click() Handles m__cmdRebuildMarkerSet.Execute

        Dim m_Topic As MM.Topic = Nothing

        p_SetMyLanguage()

        f_GetPrimarySelection(m_Topic, Nothing)

        If Not m_Topic Is Nothing Then
            p_HandleTopicRefresh(m_Topic)
        End If

        m_Topic = Nothing

    End Sub

    ''' <summary>
    ''' f_HandleLegendInsertion with b_Execute True both tests and acts; for any topic that is not
    ''' an empty legend, o_Maps.Configure is called with the Active Legends method and -1.
    ''' </summary>
    Private Sub p_HandleTopicRefresh(ByVal m_Topic As MM.Topic)
        If Not f_HandleLegendInsertion(m_Topic, True) Then
            o_Maps.Configure(PM.enumMapConfigurationMethod.mcm_ActiveLegends, m_Topic, -1)
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the topic carries the business type but has no type property and no
    ''' subtopics, which f_ReadGroupLegend reports through b_IsActiveLegend. With b_Execute True
    ''' such a topic loses the business type and the active map's InsertGroupLegends runs; with
    ''' False it is only tested, as IsMapPartTopic requires.
    ''' </summary>
    Private Function f_HandleLegendInsertion(ByVal m_Topic As MM.Topic, ByVal b_Execute As Boolean) As Boolean

        Dim e_GroupType As MM.MmMapMarkerGroupType = MM.MmMapMarkerGroupType.mgt_TaskPriorityGroup
        Dim s_GroupName As String = ""
        Dim b_GroupMutex As Boolean = False
        Dim e_Behaviour As PM.enumManagedBehaviour = PM.enumManagedBehaviour.mgb_Unmanaged
        Dim b_IsActiveLegend As Boolean = False

        Dim b_ReturnValue As Boolean = False

        Try

            ' A complete legend makes f_ReadGroupLegend return True, so only incomplete ones reach
            ' the b_IsActiveLegend test.
            If Not f_ReadGroupLegend(m_Topic, e_GroupType, s_GroupName, b_GroupMutex, e_Behaviour, b_IsActiveLegend) Then
                If b_IsActiveLegend Then
                    b_ReturnValue = True
                    If b_Execute Then
                        p_DetachGroupLegend(m_Topic, True)
                        o_Maps.ActiveMap.InsertGroupLegends()
                    End If
                End If
            End If

        Catch exError As System.Exception
            p_HandleError("While handling map part", "", exError)
        End Try

        Return b_ReturnValue
    End Function


    ''' <summary>
    ''' Packed topics are attributes PackedTopic.1, PackedTopic.2 and so on in the PowerMarkers
    ''' namespace, each holding topic XML; only PackedTopic.1 decides the result.
    ''' </summary>
    Private Function f_HandleMapPartUnpacking(ByVal m_Topic As MM.Topic, ByVal b_Execute As Boolean) As Boolean

        Dim b_ReturnValue As Boolean = False

        If m_Topic.HasAttributesNamespace("PowerMarkers") Then
            Dim i_Attribute As Integer = 1
            Dim s_Attribute As String = "PackedTopic." & i_Attribute.ToString

            If m_Topic.Attributes("PowerMarkers").HasAttribute(s_Attribute) Then

                b_ReturnValue = True
                If b_Execute Then
                    ' Unpacks numbers in sequence and stops at the first gap: with .1, .2 and .4
                    ' present, .1 and .2 become subtopics and are deleted while .4 stays.
                    Do While m_Topic.Attributes("PowerMarkers").HasAttribute(s_Attribute)
                        ' The stored XML is loaded into a fresh subtopic and the attribute is then
                        ' deleted, so a later refresh does not unpack it again.
                        m_Topic.AddSubTopic().Xml = m_Topic.Attributes("PowerMarkers").GetAttributeValue(s_Attribute)
                        m_Topic.Attributes("PowerMarkers").DeleteAttribute(s_Attribute)
                        i_Attribute += 1
                        s_Attribute = "PackedTopic." & i_Attribute.ToString
                    Loop
                End If
            End If
        End If

        Return b_ReturnValue
    End Function


    ''' <summary>
    ''' Claims the topic for this map part when it holds packed topics or is an empty legend,
    ''' testing unpacking first; name and undo caption are set only for claimed topics.
    ''' </summary>
    Private Sub m__ActiveLegendMapPart_IsMapPartTopic(ByVal m_Topic As MM.Topic, ByRef b_IsMapPartTopic As Boolean, ByRef s_Name As String, ByRef s_UndoCaption As String) Handles m__ActiveLegendMapPart.IsMapPartTopic

        b_IsMapPartTopic = False

        If f_HandleMapPartUnpacking(m_Topic, False) Then
            b_IsMapPartTopic = True
        ElseIf f_HandleLegendInsertion(m_Topic, False) Then
            b_IsMapPartTopic = True
        End If

        If b_IsMapPartTopic Then
            s_Name = f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Plural, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
            s_UndoCaption = s_Name
        End If
    End Sub

    ''' <summary>
    ''' Only newly inserted topics are unpacked and converted; b_Success is reported True in every
    ''' case, also when neither applies.
    ''' </summary>
    Private Sub m__ActiveLegendMapPart_Refresh(ByVal m_Topic As MM.Topic, ByVal b_IsNewTopic As Boolean, ByRef b_Success As Boolean) Handles m__ActiveLegendMapPart.Refresh

        p_SetMyLanguage()

        If b_IsNewTopic Then
            f_HandleMapPartUnpacking(m_Topic, True)
            f_HandleLegendInsertion(m_Topic, True)
        End If
        b_Success = True

    End Sub

    ''' <summary>
    ''' Adds one property definition under the URI built from s_URISuffix and sets its basic,
    ''' read-only and format values. Integer limits are set only for integer formats with i_MinValue
    ''' below i_MaxValue, so 0, 0 sets none. Returns Nothing if adding or formatting fails.
    ''' </summary>
    Private Function f_AddCustomProperty(ByVal m_BusType As MM.BusinessType, ByVal s_URISuffix As String, ByVal s_Caption As String, ByVal b_ReadOnly As Boolean, ByVal e_FormatType As MM.MmCustomPropertyFormatType, ByVal b_Basic As Boolean, ByVal i_MinValue As Integer, ByVal i_MaxValue As Integer) As MM.CustomPropertyDefinition

        Dim s_URI As String

        s_URI = f_BuildURI(s_URISuffix)

        f_AddCustomProperty = Nothing

        Try
            f_AddCustomProperty = m_BusType.DataContainerDefinition.CustomPropertiesDefinition.CustomPropertyDefinitionCollection.AddCustomPropertyDefinition(s_URI, s_Caption)
        Catch exError As System.Exception
            f_AddCustomProperty = Nothing
            p_HandleError("While adding custom property definition", "URI = " & s_URI, exError)
        End Try

        If Not f_AddCustomProperty Is Nothing Then

            Try
                With f_AddCustomProperty

                    .Basic = b_Basic
                    .ReadOnly = b_ReadOnly
                    .Format.FormatType = e_FormatType
                    If e_FormatType = MM.MmCustomPropertyFormatType.cpf_Integer Then
                        If i_MinValue < i_MaxValue Then
                            .Format.MinimumIntegerLimit = i_MinValue
                            .Format.MaximumIntegerLimit = i_MaxValue
                        End If
                    End If
                End With

            Catch exError As System.Exception
                ' A definition that was added but could not be formatted is returned as Nothing,
                ' so the constructor adds no list options to it.
                f_AddCustomProperty = Nothing
                p_HandleError("While setting custom property format", "URI = " & s_URI, exError)
            End Try

        End If
    End Function

    ''' <summary>
    ''' Same caching pattern as f_CreateRebuildCommand; the reload command is also placed on the
    ''' topic and floating dynamic menus.
    ''' </summary>
    Private Function f_CreateReloadCommand() As MM.Command

        If Not m__cmdReloadActiveLegend Is Nothing Then

            Return m__cmdReloadActiveLegend

        Else

            Try
                p_GetCommand(m__cmdReloadActiveLegend, f_Format(T_AL_Cmd_Reload, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), _
                             f_Format(T_AL_Cmd_Reload_Tip, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), _
                             f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Image, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))

                m__cmdReloadActiveLegend.SetDynamicMenu(MM.MmDynamicMenu.dmn_Topic Or MM.MmDynamicMenu.dmn_Floating, False)

            Catch exError As System.Exception
                p_HandleError("While creating Reload command", "", exError)
            End Try

            Return m__cmdReloadActiveLegend
        End If
    End Function

    ''' <summary>
    ''' Enabled only when the primary selection is already a legend; without a primary selection
    ''' b_Enabled keeps the value passed in.
    ''' </summary>
    Private Sub m__cmdReloadActiveLegend_UpdateState(ByRef b_Enabled As Boolean, ByRef b_Checked As Boolean) Handles m__cmdReloadActiveLegend.UpdateState

        Dim m_Topic As MM.Topic = Nothing

        If f_GetPrimarySelection(m_Topic, Nothing) Then
            b_Enabled = IsGroupLegend(m_Topic)
        End If
        b_Checked = False
        m_Topic = Nothing
    End Sub

    Private Sub m__cmdReloadGroupLegend_Click() Handles m__cmdReloadActiveLegend.Execute
        p_SetMyLanguage()
        p_ReloadGroupLegends(True)
    End Sub

    ''' <summary>
    ''' Reloads every selected topic, not only the primary one; with b_SuspendEvents True, events
    ''' are suspended once around the whole loop through the shared b_SuppressTopicEvents flag.
    ''' </summary>
    Private Sub p_ReloadGroupLegends(ByVal b_SuspendEvents As Boolean)
        Dim b_SuppressTopicEvents As Boolean = True

        If b_SuspendEvents Then
            p_SuspendTopicEvents(b_SuppressTopicEvents)
        End If

        Try
            ' The selection is read only when a document is open and active.
            If m_MindManager.Documents.Count > 0 AndAlso Not m_MindManager.ActiveDocument Is Nothing Then
                For Each o_Object As MM.DocumentObject In m_MindManager.ActiveDocument.Selection
                    If o_Object.Type = MM.MmDocumentObjectType.mdo_Topic Then
                        p_ReloadGroupLegend(CType(o_Object, MM.Topic), True)
                    End If
                Next
            End If
        Catch exError As System.Exception
            p_HandleError("While reloading BusinessType " & T_btGroupLegend & " to Topic", "", exError)
        End Try

        If b_SuspendEvents Then
            p_RestoreTopicEvents(b_SuppressTopicEvents)
        End If

    End Sub

    ''' <summary>
    ''' Reads the current settings, always including the name, then removes and re-applies the
    ''' business type and writes the read settings back. AttachGroupLegend guesses fresh settings in
    ''' between, so the final WriteGroupLegend is what restores the original type, name, mutex and
    ''' behaviour.
    ''' </summary>
    Private Sub p_ReloadGroupLegend(ByVal m_Topic As MM.Topic, ByVal b_SuspendEvents As Boolean)
        Dim e_GroupType As MM.MmMapMarkerGroupType
        Dim s_GroupName As String = ""
        Dim b_GroupMutex As Boolean = False
        Dim e_Behaviour As PM.enumManagedBehaviour = PM.enumManagedBehaviour.mgb_Unmanaged
        Dim b_IsActiveLegend As Boolean = False

        Try
            f_ReadGroupLegend(m_Topic, e_GroupType, s_GroupName, b_GroupMutex, e_Behaviour, b_IsActiveLegend, True)
            p_DetachGroupLegend(m_Topic, b_SuspendEvents)
            AttachGroupLegend(m_Topic, b_SuspendEvents)
            WriteGroupLegend(m_Topic, e_GroupType, s_GroupName, b_GroupMutex, e_Behaviour, b_SuspendEvents)
        Catch exError As System.Exception
            p_HandleError("While reloading Active Legend business topic", "", exError)
        End Try
    End Sub

    ''' <summary>
    ''' Attaches the business type to every selected topic; AttachGroupLegend leaves topics that are
    ''' already legends unchanged.
    ''' </summary>
    Private Sub p_AttachGroupLegends(ByVal b_SuspendEvents As Boolean)
        Dim b_SuppressTopicEvents As Boolean = True

        If b_SuspendEvents Then
            p_SuspendTopicEvents(b_SuppressTopicEvents)
        End If

        Try
            If m_MindManager.Documents.Count > 0 AndAlso Not m_MindManager.ActiveDocument Is Nothing Then
                For Each o_Object As MM.DocumentObject In m_MindManager.ActiveDocument.Selection
                    If o_Object.Type = MM.MmDocumentObjectType.mdo_Topic Then
                        AttachGroupLegend(CType(o_Object, MM.Topic), True)
                    End If
                Next
            End If
        Catch exError As System.Exception
            p_HandleError("While attaching BusinessType " & T_btGroupLegend & " to Topic", "", exError)
        End Try

        If b_SuspendEvents Then
            p_RestoreTopicEvents(b_SuppressTopicEvents)
        End If
    End Sub

    ''' <summary>
    ''' Attach command, cached like the others and shown on the topic and floating dynamic menus.
    ''' </summary>
    Private Function f_CreateAttachCommand() As MM.Command

        If Not m__cmdAttachActiveLegend Is Nothing Then

            Return m__cmdAttachActiveLegend

        Else

            Try
                p_GetCommand(m__cmdAttachActiveLegend, f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Cmd_Convert, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Cmd_Convert_Tip, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Image, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))

                m__cmdAttachActiveLegend.SetDynamicMenu(MM.MmDynamicMenu.dmn_Topic Or MM.MmDynamicMenu.dmn_Floating, False)

            Catch exError As System.Exception
                p_HandleError("While creating Attach command", "", exError)
            End Try

            Return m__cmdAttachActiveLegend
        End If
    End Function

    ''' <summary>
    ''' The inverse of the reload command's state: enabled only when the primary selection is not
    ''' yet a legend.
    ''' </summary>
    Private Sub m__cmdAttachActiveLegend_UpdateState(ByRef b_Enabled As Boolean, ByRef b_Checked As Boolean) Handles m__cmdAttachActiveLegend.UpdateState

        Dim m_Topic As MM.Topic = Nothing

        If f_GetPrimarySelection(m_Topic, Nothing) Then
            b_Enabled = Not IsGroupLegend(m_Topic)
        End If
        b_Checked = False
        m_Topic = Nothing
    End Sub

    Private Sub m__cmdAttachGroupLegend_Click() Handles m__cmdAttachActiveLegend.Execute
        p_SetMyLanguage()
        p_AttachGroupLegends(True)
    End Sub
#End Region

    ''' <summary>
    ''' Turns a plain topic into a legend and derives its first settings. If the topic text, with
    ''' any behaviour removed, names an existing document group, that group's type, mutex and
    ''' behaviour are used; otherwise the type is guessed from the first subtopic and the behaviour
    ''' comes from the text or the DefCon options.
    ''' </summary>
    Friend Sub AttachGroupLegend(ByVal m_Topic As MM.Topic, ByVal b_SuspendEvents As Boolean)
        Dim b_SuppressTopicEvents As Boolean = True
        Dim e_Behaviour As PM.enumManagedBehaviour

        ' The name comes from the cleaned topic text and may still contain a behaviour, which is
        ' removed below once one is found.
        Dim s_GroupName As String = f_CleanTopicText(f_GetTopicText(m_Topic))
        Dim b_GroupExists As Boolean = False
        ' Text label is the type used when no group matches and the first subtopic gives no hint.
        Dim e_GroupType As MM.MmMapMarkerGroupType = MM.MmMapMarkerGroupType.mgt_TextLabelGroup
        Dim b_GroupMutex As Boolean = False

        e_Behaviour = PM.enumManagedBehaviour.mgb_Unmanaged

        If Not IsGroupLegend(m_Topic) Then

            If b_SuspendEvents Then
                p_SuspendTopicEvents(b_SuppressTopicEvents)
            End If

            ' Setting the URI is what makes IsGroupLegend true for this topic and brings in the
            ' three properties declared in the constructor.
            m_Topic.BusinessTopic.BusinessTypeUri = T_btGroupLegend
            With m_Topic.DataContainer
                ' Properties are shown as columns and the container is made resizable; each is
                ' written only when it differs.
                If .CustomProperties.CustomPropertiesViewMode <> MM.MmCustomPropertiesViewMode.cpv_Columns Then
                    .CustomProperties.CustomPropertiesViewMode = MM.MmCustomPropertiesViewMode.cpv_Columns
                End If

                If Not .Resizable Then
                    .Resizable = True
                End If
            End With

            If Not b_GroupExists Then

                'Try to match the group name against an existing group
                For Each m_MapMarkerGroup As MM.MapMarkerGroup In m_Topic.Document.MapMarkerGroups

                    ' Names are compared exactly after f_RemoveBehaviourFromString on both sides,
                    ' unlike UpdateGroupLegend which upper-cases them; the first matching group
                    ' wins.
                    If f_RemoveBehaviourFromString(m_MapMarkerGroup.Name) = f_RemoveBehaviourFromString(s_GroupName) Then
                        e_GroupType = m_MapMarkerGroup.Type
                        b_GroupMutex = m_MapMarkerGroup.MutuallyExclusive
                        ' A behaviour written in the topic text takes precedence; the group's
                        ' stored behaviour is used only when the text names none, and the name is
                        ' stripped only when the text did name one.
                        e_Behaviour = f_ReadBehaviourFromString(s_GroupName, enumManagedBehaviour.mgb_Unmanaged)
                        If e_Behaviour = enumManagedBehaviour.mgb_Unmanaged Then
                            e_Behaviour = f_ReadBehaviourFromGroup(m_Topic.Document, m_MapMarkerGroup, True, enumManagedBehaviour.mgb_Unmanaged)
                        Else
                            s_GroupName = f_RemoveBehaviourFromString(s_GroupName)
                        End If
                        b_GroupExists = True
                        Exit For
                    End If

                Next

            End If

            If Not b_GroupExists Then
                ' e_Behaviour is still mgb_Unmanaged here and serves as the default when the text
                ' names no behaviour.
                e_Behaviour = f_ReadBehaviourFromString(s_GroupName, e_Behaviour)
                s_GroupName = f_RemoveBehaviourFromString(s_GroupName)

                'If the text does not specify a behaviour, attempt to guess
                'a suitable group type. Because text like "Urgent" might be from
                'a task priority gropu or mapped from a text string, we can
                'have a stab at guessing the group type:

                If m_Topic.SubTopics.Count > 0 Then

                    ' Only the first subtopic is inspected, in a fixed order: percentage complete,
                    ' priority, resources, categories, icons, fill colour, text colour. A subtopic
                    ' with both a priority and a percentage set therefore gives a percentage
                    ' group.
                    With m_Topic.SubTopics(False)(1)


                        If f_TaskCompleteIsRW(.Task) And .Task.Complete >= 0 Then

                            e_GroupType = MM.MmMapMarkerGroupType.mgt_TaskPercentageCompleteGroup

                        ElseIf f_TaskPriorityIsRW(.Task) And (.Task.Priority <> MM.MmTaskPriority.tpr_None) Then

                            e_GroupType = MM.MmMapMarkerGroupType.mgt_TaskPriorityGroup

                        ElseIf f_TaskResourcesIsRW(.Task) And .Task.Resources.Length > 0 Then

                            e_GroupType = MM.MmMapMarkerGroupType.mgt_ResourceGroup

                        ElseIf .Task.Categories.Length > 0 Then

                            e_GroupType = MM.MmMapMarkerGroupType.mgt_CategoryGroup

                        ElseIf .Icons.Count > 0 Then

                            e_GroupType = MM.MmMapMarkerGroupType.mgt_CustomIconGroup

                        ElseIf Not .FillColor.IsAutomatic Then

                            e_GroupType = MM.MmMapMarkerGroupType.mgt_FillColorGroup

                        ElseIf Not .TextColor.IsAutomatic Then

                            e_GroupType = MM.MmMapMarkerGroupType.mgt_TextColorGroup
                        End If

                    End With

                End If

                'Only run the DefCon process once:
                If Not o_Options Is Nothing Then
                    ' When options are loaded, the DefCon behaviour for the guessed type replaces
                    ' any behaviour taken from the topic text.
                    e_Behaviour = o_Options.DefconBehaviours.Behaviour(e_GroupType, "")
                End If

                ' Mutex is validated first because f_ValidateGroupBehaviour receives the final
                ' mutex.
                b_GroupMutex = f_ValidateGroupMutex(e_GroupType, b_GroupMutex)

                e_Behaviour = f_ValidateGroupBehaviour(e_Behaviour, b_GroupMutex, e_GroupType)

            End If

            WriteGroupLegend(m_Topic, e_GroupType, s_GroupName, b_GroupMutex, e_Behaviour, b_SuspendEvents)

            ' Makes Visible equal Not b_GroupExists: shown when the settings were guessed, hidden
            ' when an existing group was matched; written only if it differs.
            If m_Topic.DataContainer.Visible = b_GroupExists Then
                m_Topic.DataContainer.Visible = Not b_GroupExists
            End If

            If b_SuspendEvents Then
                p_RestoreTopicEvents(b_SuppressTopicEvents)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Example: suffix "1" gives T_cpdGroupLegend followed by "1"; spaces become dots, so "a b"
    ''' gives the base followed by "a.b".
    ''' </summary>
    Private Function f_BuildURI(ByVal s_URISuffix As String) As String
        Return T_cpdGroupLegend & s_URISuffix.Replace(" ", ".")
    End Function
    ''' <summary>
    ''' Visits every topic in the document's mrg_AllTopics range; UpdateGroupLegend skips those that
    ''' are not legends.
    ''' </summary>
    Friend Sub UpdateGroupLegends(ByVal m_Document As MM.Document, ByVal b_SuspendEvents As Boolean)
        Dim m_Topic As MM.Topic

        For Each m_Topic In m_Document.Range(MM.MmRange.mrg_AllTopics, True)
            UpdateGroupLegend(m_Topic, b_SuspendEvents)
        Next
        m_Topic = Nothing
    End Sub
    ''' <summary>
    ''' Copies mutex and behaviour from the document's marker groups into a complete legend topic. A
    ''' group matches when its type equals the legend's and its name, behaviour removed and
    ''' upper-cased, equals the topic text treated the same way; each match whose mutex or behaviour
    ''' differs triggers WriteGroupLegend.
    ''' </summary>
    Friend Sub UpdateGroupLegend(ByVal m_Topic As MM.Topic, ByVal b_SuspendEvents As Boolean)
        Dim b_SuppressTopicEvents As Boolean
        Dim e_GroupType As MM.MmMapMarkerGroupType
        Dim s_GroupName As String
        Dim b_GroupMutex As Boolean
        Dim e_Behaviour As enumManagedBehaviour
        Dim b_IsGroupLegend As Boolean

        If IsGroupLegend(m_Topic) Then

            b_SuppressTopicEvents = True
            s_GroupName = ""
            b_GroupMutex = False
            b_IsGroupLegend = False

            If b_SuspendEvents Then
                p_SuspendTopicEvents(b_SuppressTopicEvents)
            End If

            If f_ReadGroupLegend(m_Topic, e_GroupType, s_GroupName, b_GroupMutex, e_Behaviour, b_IsGroupLegend) Then

                For Each m_MapMarkerGroup As MM.MapMarkerGroup In m_Topic.Document.MapMarkerGroups

                    ' Example: a topic reading Status matches a group named STATUS of the same
                    ' type, since both sides are compared upper-cased.
                    If m_MapMarkerGroup.Type = e_GroupType AndAlso f_RemoveBehaviourFromString(f_CleanTopicText(f_GetTopicText(m_Topic))).ToUpper = f_RemoveBehaviourFromString(m_MapMarkerGroup.Name).ToUpper Then
                        Dim b_ActiveLegendMutex As Boolean = m_MapMarkerGroup.MutuallyExclusive
                        Dim e_ActiveLegendBehaviour As enumManagedBehaviour = f_ReadBehaviourFromGroup(m_Topic.Document, m_MapMarkerGroup, True, enumManagedBehaviour.mgb_Unmanaged)

                        If b_ActiveLegendMutex <> b_GroupMutex Or e_ActiveLegendBehaviour <> e_Behaviour Then
                            WriteGroupLegend(m_Topic, e_GroupType, s_GroupName, b_ActiveLegendMutex, e_ActiveLegendBehaviour, b_SuspendEvents)
                        End If
                    End If
                Next
            End If

            If b_SuspendEvents Then
                p_RestoreTopicEvents(b_SuppressTopicEvents)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clearing the URI removes the business type; the topic's other content is not touched here.
    ''' </summary>
    Private Sub p_DetachGroupLegend(ByVal m_Topic As MM.Topic, ByVal b_SuspendEvents As Boolean)
        Dim b_SuppressTopicEvents As Boolean = True

        If IsGroupLegend(m_Topic) Then
            If b_SuspendEvents Then
                p_SuspendTopicEvents(b_SuppressTopicEvents)
            End If
            m_Topic.BusinessTopic.BusinessTypeUri = ""
            If b_SuspendEvents Then
                p_RestoreTopicEvents(b_SuppressTopicEvents)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs the full synchronisation after an OK/Cancel confirmation. Returns False when the user
    ''' cancels, errors are found, a warning or removal prompt is declined; otherwise the document
    ''' is rewritten and the counts of updated groups and markers are reported.
    ''' </summary>
    Friend Function ExportActiveLegends(ByVal m_Topic As MM.Topic) As Boolean
        Dim i_Indexer As Integer
        Dim i_RebuiltGroups As Integer = 0
        Dim i_RebuiltMarkers As Integer = 0

        ExportActiveLegends = True

        ExportActiveLegends = MsgBox(f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Cmd_Refresh_Prompt, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, f_Format(My.Resources.MmPowerMarkersAddin.T_AddIn_DisplayName, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")) = MsgBoxResult.Ok

        If ExportActiveLegends Then

            ' Must run before any loading: p_AppendError, p_AppendWarning and f_HasErrors assume
            ' these strings are not Nothing.
            i__Errors = 0
            s__Errors = ""
            s__Warnings = ""
            m__ErrorTopic = Nothing

            p_ClearGroupTable(i__OldGroups, v__OldGroups)
            p_ClearMarkerTable(i__OldMarkers, v__OldMarkers)

            ' The new tables are cleared and filled only when the document's existing groups
            ' loaded without error; provisional icon markers are settled right after all legends
            ' are read.
            If f_LoadOldMarkerSet(m_Topic.Document) Then

                p_ClearGroupTable(i__NewGroups, v__NewGroups)
                p_ClearMarkerTable(i__NewMarkers, v__NewMarkers)

                p_LoadActiveLegends(m_Topic)
                f_ResolveProvisionalMarkers()

            End If

            ' Errors end the run with False; warnings alone ask whether to continue.
            If f_HasErrors() Then

                MsgBox(f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Cmd_Refresh_Errors, s__Errors, "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), MsgBoxStyle.Exclamation, f_Format(My.Resources.MmPowerMarkersAddin.T_AddIn_DisplayName, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))
                ExportActiveLegends = False

            ElseIf f_HasWarnings() Then

                ExportActiveLegends = MsgBox(f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Cmd_Refresh_Warnings, s__Warnings, "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, f_Format(My.Resources.MmPowerMarkersAddin.T_AddIn_DisplayName, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")) = MsgBoxResult.Ok

            End If

            If ExportActiveLegends Then
                ' f_ResolveDispositions returns True only when some old group is marked
                ' ged_Remove, so the permission check and prompt happen only then.
                If f_ResolveDispositions() Then

                    Select Case o_Options.GroupRemovalPermission
                        Case enumGroupRemovalPermission.grp_Always
                            'Remove unused groups and nuke group type entries if they are unmandatory
                            ExportActiveLegends = True
                        Case enumGroupRemovalPermission.grp_Never
                            p_CancelPendingRemovals()
                            ExportActiveLegends = True
                        Case Else

                            ' Answer Yes keeps the removals, No turns them into ged_NoAction, and
                            ' any other answer cancels the export.
                            Select Case MsgBox(f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Cmd_Remove_Prompt, f_ReportRemovals(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, f_Format(My.Resources.MmPowerMarkersAddin.T_AddIn_DisplayName, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))
                                Case MsgBoxResult.Yes
                                    ExportActiveLegends = True
                                Case MsgBoxResult.No
                                    p_CancelPendingRemovals()
                                    ExportActiveLegends = True
                                Case Else
                                    ExportActiveLegends = False
                            End Select
                    End Select
                End If

                If ExportActiveLegends Then

                    ' Applies all dispositions and new group settings to the document; afterwards
                    ' b_Updated on the new rows tells what changed.
                    f_CreateNewMarkerSet(m_Topic.Document)

                    ' Example: three new groups of which one was renamed, and five markers of
                    ' which two were added, give a report of 1 and 2.
                    For i_Indexer = 0 To i__NewGroups - 1
                        If v__NewGroups(i_Indexer).b_Updated Then
                            i_RebuiltGroups = i_RebuiltGroups + 1
                        End If
                    Next
                    For i_Indexer = 0 To i__NewMarkers - 1
                        If v__NewMarkers(i_Indexer).b_Updated Then
                            i_RebuiltMarkers = i_RebuiltMarkers + 1
                        End If
                    Next
                    MsgBox(f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Cmd_Refresh_Report, i_RebuiltGroups.ToString, i_RebuiltMarkers.ToString, "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), MsgBoxStyle.Information, f_Format(My.Resources.MmPowerMarkersAddin.T_AddIn_DisplayName, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))
                End If
            End If

        End If
    End Function
#Region " *** Active Legend Sub-Routines *** "
    ''' <summary>
    ''' Loads the legend at m_Topic first, then every other topic in the document, stopping at the
    ''' first one that produced an error. The selected topic is m__ErrorTopic when exactly one error
    ''' was recorded with a topic, otherwise the topic being loaded when the loop stopped.
    ''' </summary>
    Private Sub p_LoadActiveLegends(ByVal m_Topic As MM.Topic)
        Dim m_ActiveLegendTopic As MM.Topic = Nothing

        If IsGroupLegend(m_Topic) Then
            p_LoadActiveLegend(m_Topic)
        End If

        If Not f_HasErrors() Then

            For Each m_ActiveLegendTopic In m_Topic.Document.Range(MM.MmRange.mrg_AllTopics, False)

                ' The starting topic was already loaded above, and skipping it here keeps its
                ' group and markers from being read twice.
                If m_ActiveLegendTopic IsNot m_Topic Then
                    p_LoadActiveLegend(m_ActiveLegendTopic)
                    If f_HasErrors() Then
                        'm_Topic is only used after breaching the loop to select the topic.
                        m_Topic = m_ActiveLegendTopic
                        Exit For
                    End If
                End If
            Next
        End If

        If f_HasErrors() Then
            If i__Errors > 1 Or m__ErrorTopic Is Nothing Then
                m__ErrorTopic = m_Topic
            End If
            m__ErrorTopic.SelectOnly()
        End If
        m_ActiveLegendTopic = Nothing
    End Sub

    ''' <summary>
    ''' Adds one legend topic to the new tables: a group row, merged with an existing row of the
    ''' same type and name, and marker rows for qualifying subtopics. Qualifying subtopics get the
    ''' marker legend attribute and the others lose it. Incomplete legends, for which
    ''' f_ReadGroupLegend returns False, are skipped.
    ''' </summary>
    Private Sub p_LoadActiveLegend(ByVal m_GroupTopic As MM.Topic)
        Dim e_MarkerEntryStatus As enumMarkerEntryStatus
        Dim e_GroupType As MM.MmMapMarkerGroupType
        Dim i_GroupIndex As Integer
        Dim i_MarkerEntryIndex As Integer
        Dim s_GroupName As String = ""
        Dim b_GroupMutex As Boolean = False
        Dim e_Behaviour As PM.enumManagedBehaviour = PM.enumManagedBehaviour.mgb_Unmanaged
        Dim b_IsGroupLegend As Boolean = False
        Dim m_Icon As MM.Icon

        If f_ReadGroupLegend(m_GroupTopic, e_GroupType, s_GroupName, b_GroupMutex, e_Behaviour, b_IsGroupLegend) Then

            ' A False result without an error means the row's mutex or behaviour differ from the
            ' topic's, either corrected by validation or kept from an earlier topic with the same
            ' group; the row's values are written back to the topic.
            If Not f_CreateGroupEntry(m_GroupTopic, True, i__NewGroups, v__NewGroups, i_GroupIndex, e_GroupType, s_GroupName, b_GroupMutex, e_Behaviour) AndAlso Not f_HasErrors() Then
                WriteGroupLegend(m_GroupTopic, e_GroupType, s_GroupName, v__NewGroups(i_GroupIndex).b_GroupMutex, v__NewGroups(i_GroupIndex).e_Behaviour, True)
            End If

            If Not f_HasErrors() Then

                Select Case e_GroupType

                    Case MM.MmMapMarkerGroupType.mgt_TaskPriorityGroup

                        For Each m_MarkerLegendTopic As MM.Topic In m_GroupTopic.SubTopics

                            ' Subtopics with no readable priority, or priority none, are not
                            ' markers and lose the attribute; the stored value is the priority as
                            ' an integer string.
                            If f_TaskPriorityIsRW(m_MarkerLegendTopic.Task) And (m_MarkerLegendTopic.Task.Priority <> MM.MmTaskPriority.tpr_None) Then
                                WriteMarkerLegend(m_MarkerLegendTopic, True, True, e_GroupType)
                                f_CreateMarkerEntry(m_MarkerLegendTopic, i__NewMarkers, v__NewMarkers, i_MarkerEntryIndex, enumMarkerEntryStatus.mes_Valid, v__NewGroups, i_GroupIndex, m_MarkerLegendTopic, f_TopicTextToMarkerName(m_MarkerLegendTopic.Text), CInt(m_MarkerLegendTopic.Task.Priority).ToString, MM.MmIconType.mit_StockIcon)
                                If f_HasErrors() Then Exit For
                            Else
                                WriteMarkerLegend(m_MarkerLegendTopic, False, True, MM.MmMapMarkerGroupType.mgt_TaskPriorityGroup)
                            End If

                        Next

                    Case MM.MmMapMarkerGroupType.mgt_TaskPercentageCompleteGroup

                        For Each m_MarkerLegendTopic As MM.Topic In m_GroupTopic.SubTopics

                            If f_TaskCompleteIsRW(m_MarkerLegendTopic.Task) And (m_MarkerLegendTopic.Task.Complete >= 0) Then
                                WriteMarkerLegend(m_MarkerLegendTopic, True, True, e_GroupType)
                                f_CreateMarkerEntry(m_MarkerLegendTopic, i__NewMarkers, v__NewMarkers, i_MarkerEntryIndex, enumMarkerEntryStatus.mes_Valid, v__NewGroups, i_GroupIndex, m_MarkerLegendTopic, f_TopicTextToMarkerName(m_MarkerLegendTopic.Text), m_MarkerLegendTopic.Task.Complete.ToString, MM.MmIconType.mit_StockIcon)
                                If f_HasErrors() Then Exit For
                            Else
                                WriteMarkerLegend(m_MarkerLegendTopic, False, True, MM.MmMapMarkerGroupType.mgt_TaskPriorityGroup)
                            End If

                        Next

                    ' Text-based types use the cleaned subtopic text as both name and value, so
                    ' every subtopic qualifies.
                    Case MM.MmMapMarkerGroupType.mgt_ResourceGroup, MM.MmMapMarkerGroupType.mgt_CategoryGroup, MM.MmMapMarkerGroupType.mgt_TextLabelGroup, MM.MmMapMarkerGroupType.mgt_TagGroup

                        For Each m_MarkerLegendTopic As MM.Topic In m_GroupTopic.SubTopics

                            WriteMarkerLegend(m_MarkerLegendTopic, True, True, e_GroupType)

                            f_CreateMarkerEntry(m_MarkerLegendTopic, i__NewMarkers, v__NewMarkers, i_MarkerEntryIndex, enumMarkerEntryStatus.mes_Valid, v__NewGroups, i_GroupIndex, m_MarkerLegendTopic, f_TopicTextToMarkerName(m_MarkerLegendTopic.Text), f_TopicTextToMarkerName(m_MarkerLegendTopic.Text), MM.MmIconType.mit_StockIcon)
                            If f_HasErrors() Then Exit For

                        Next

                    Case MM.MmMapMarkerGroupType.mgt_IconGroup, MM.MmMapMarkerGroupType.mgt_CustomIconGroup

                        For Each m_MarkerLegendTopic As MM.Topic In m_GroupTopic.SubTopics

                            ' A topic with several icons gives one provisional row per stock or
                            ' custom icon; with a single icon the row is valid at once. Icons of
                            ' other types add no row.
                            If m_MarkerLegendTopic.Icons.Count > 0 Then

                                WriteMarkerLegend(m_MarkerLegendTopic, True, True, e_GroupType)
                                e_MarkerEntryStatus = enumMarkerEntryStatus.mes_Valid
                                ' Provisional rows are settled by f_ResolveProvisionalMarkers,
                                ' which drops those whose value a valid row of the same group type
                                ' already holds.
                                If m_MarkerLegendTopic.Icons.Count > 1 Then e_MarkerEntryStatus = enumMarkerEntryStatus.mes_Provisional

                            Else
                                WriteMarkerLegend(m_MarkerLegendTopic, False, True, MM.MmMapMarkerGroupType.mgt_TaskPriorityGroup)
                            End If

                            For Each m_Icon In m_MarkerLegendTopic.Icons

                                Select Case m_Icon.Type
                                    Case MM.MmIconType.mit_StockIcon
                                        f_CreateMarkerEntry(m_MarkerLegendTopic, i__NewMarkers, v__NewMarkers, i_MarkerEntryIndex, e_MarkerEntryStatus, v__NewGroups, i_GroupIndex, m_MarkerLegendTopic, f_TopicTextToMarkerName(m_MarkerLegendTopic.Text), CInt(m_Icon.StockIcon).ToString, m_Icon.Type)
                                        If f_HasErrors() Then Exit For
                                    Case MM.MmIconType.mit_CustomIcon
                                        If Not o__CustomIcons Is Nothing Then
                                            o__CustomIcon = o__CustomIcons.Item(m_Icon.CustomIconSignature, m_MarkerLegendTopic)
                                        End If
                                        f_CreateMarkerEntry(m_MarkerLegendTopic, i__NewMarkers, v__NewMarkers, i_MarkerEntryIndex, e_MarkerEntryStatus, v__NewGroups, i_GroupIndex, m_MarkerLegendTopic, f_TopicTextToMarkerName(m_MarkerLegendTopic.Text), m_Icon.CustomIconSignature, m_Icon.Type)
                                        If f_HasErrors() Then Exit For
                                End Select

                            Next

                            If f_HasErrors() Then Exit For

                        Next

                    Case MM.MmMapMarkerGroupType.mgt_FillColorGroup

                        For Each m_MarkerLegendTopic As MM.Topic In m_GroupTopic.SubTopics

                            ' Colour rows store the colour Value as an integer string, which
                            ' f_CreateNewMarkerSet parses back with CInt.
                            If Not m_MarkerLegendTopic.FillColor.IsAutomatic Then
                                WriteMarkerLegend(m_MarkerLegendTopic, True, True, e_GroupType)
                                f_CreateMarkerEntry(m_MarkerLegendTopic, i__NewMarkers, v__NewMarkers, i_MarkerEntryIndex, enumMarkerEntryStatus.mes_Valid, v__NewGroups, i_GroupIndex, m_MarkerLegendTopic, f_TopicTextToMarkerName(m_MarkerLegendTopic.Text), m_MarkerLegendTopic.FillColor.Value.ToString, MM.MmIconType.mit_StockIcon)
                                If f_HasErrors() Then Exit For
                            Else
                                WriteMarkerLegend(m_MarkerLegendTopic, False, True, MM.MmMapMarkerGroupType.mgt_TaskPriorityGroup)
                            End If

                        Next

                    Case MM.MmMapMarkerGroupType.mgt_TextColorGroup

                        For Each m_MarkerLegendTopic As MM.Topic In m_GroupTopic.SubTopics

                            If Not m_MarkerLegendTopic.TextColor.IsAutomatic Then
                                WriteMarkerLegend(m_MarkerLegendTopic, True, True, e_GroupType)
                                f_CreateMarkerEntry(m_MarkerLegendTopic, i__NewMarkers, v__NewMarkers, i_MarkerEntryIndex, enumMarkerEntryStatus.mes_Valid, v__NewGroups, i_GroupIndex, m_MarkerLegendTopic, f_TopicTextToMarkerName(m_MarkerLegendTopic.Text), m_MarkerLegendTopic.TextColor.Value.ToString, MM.MmIconType.mit_StockIcon)
                                If f_HasErrors() Then Exit For
                            Else
                                WriteMarkerLegend(m_MarkerLegendTopic, False, True, MM.MmMapMarkerGroupType.mgt_TaskPriorityGroup)
                            End If

                        Next

                End Select

            End If

            ' The property container is shown when any error has been recorded in this run and
            ' hidden otherwise.
            m_GroupTopic.DataContainer.Visible = f_HasErrors()
        End If

        m_Icon = Nothing
    End Sub
#End Region
#Region " *** Business Type Manipulation *** "
    ''' <summary>
    ''' Returns False for a topic that is a group legend or carries the marker legend attribute,
    ''' True for any other topic.
    ''' </summary>
    Friend Function IsNotActiveLegend(ByVal m_Topic As MM.Topic) As Boolean
        If m_Topic.BusinessTopic.BusinessTypeUri = T_btGroupLegend Then
            Return False
        ElseIf Not m_Topic.HasAttributesNamespace("PowerMarkers") Then
            Return True        'Short circuit the next test because there is not point
        ElseIf Not m_Topic.Attributes("PowerMarkers").HasAttribute(T_AttrMarkerLegend) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' A topic is a group legend exactly when its business type URI equals this class's; its
    ''' properties are not checked.
    ''' </summary>
    Friend Function IsGroupLegend(ByVal m_Topic As MM.Topic) As Boolean
        IsGroupLegend = False
        If m_Topic.BusinessTopic.BusinessTypeUri = T_btGroupLegend Then

            IsGroupLegend = True

        End If
    End Function

    ''' <summary>
    ''' Reads type, mutex and behaviour from the legend's properties and returns True only when all
    ''' three were found, then fills s_GroupName from the cleaned text. When the type is missing and
    ''' the topic has no subtopics, b_IsActiveLegend is set instead. b_AlwaysReadName reads the name
    ''' from any other incomplete legend.
    ''' </summary>
    Private Function f_ReadGroupLegend(ByVal m_Topic As MM.Topic, ByRef e_GroupType As MM.MmMapMarkerGroupType, ByRef s_GroupName As String, ByRef b_GroupMutex As Boolean, ByRef e_Behaviour As PM.enumManagedBehaviour, ByRef b_IsActiveLegend As Boolean, Optional ByVal b_AlwaysReadName As Boolean = False) As Boolean

        Dim i_Indexer As Integer
        Dim b_HasType As Boolean = False
        Dim b_HasMutex As Boolean = False
        Dim b_HasBehaviour As Boolean = False

        f_ReadGroupLegend = False
        ' Mutex defaults to True for a legend with no mutex property; callers requiring all three
        ' properties do not use it then.
        b_GroupMutex = True
        b_IsActiveLegend = False

        If IsGroupLegend(m_Topic) Then

            Try

                For Each m_Property As MM.CustomProperty In m_Topic.DataContainer.CustomProperties.CustomPropertyCollection
                    Select Case m_Property.Uri
                        Case f_BuildURI(T_cpdType)
                            For i_Indexer = 1 To m_Property.CustomPropertyFormat.GetListOptionCount
                                ' List values are matched by display text: the 1-based position n
                                ' of the option equal to DisplayValue gives e__GroupTypeList(n-1).
                                ' Example: a value equal to option 3 gives the resource group
                                ' type; options past the array end leave b_HasType False.
                                If m_Property.CustomPropertyFormat.GetListOption(i_Indexer) = m_Property.DisplayValue Then
                                    If i_Indexer - 1 > UBound(e__GroupTypeList) Then
                                        Exit For
                                    Else
                                        e_GroupType = e__GroupTypeList(i_Indexer - 1)
                                        b_HasType = True
                                    End If
                                    Exit For
                                End If
                            Next

                        Case f_BuildURI(T_cpdMutex)
                            b_GroupMutex = CBool(m_Property.Value)
                            b_HasMutex = True

                        Case f_BuildURI(T_cpdBehaviour)
                            For i_Indexer = 1 To m_Property.CustomPropertyFormat.GetListOptionCount
                                If m_Property.CustomPropertyFormat.GetListOption(i_Indexer) = m_Property.DisplayValue Then
                                    If i_Indexer - 1 > UBound(e__BehaviourList) Then
                                        Exit For
                                    Else
                                        e_Behaviour = e__BehaviourList(i_Indexer - 1)
                                        b_HasBehaviour = True
                                    End If
                                    Exit For
                                End If
                            Next
                    End Select

                Next

            Catch exError As System.Exception
                ' An exception does not force a False result: the checks below still use whatever
                ' properties were read before it.
                f_ReadGroupLegend = False
            End Try

            If b_HasType And b_HasMutex And b_HasBehaviour Then

                s_GroupName = f_CleanTopicText(f_GetTopicText(m_Topic))
                f_ReadGroupLegend = True

            ElseIf (Not b_HasType) And m_Topic.SubTopics(True).Count = 0 Then

                b_IsActiveLegend = True

            ElseIf b_AlwaysReadName Then

                s_GroupName = f_CleanTopicText(f_GetTopicText(m_Topic))

            End If
        End If
    End Function

    ''' <summary>
    ''' Writes name, type, mutex and behaviour to a legend topic, changing only values that differ,
    ''' or all of them when the stored set is incomplete. Behaviour is normalised first, so
    ''' mgb_Averaging is written as mgb_Combining. On a topic without the business type an error is
    ''' reported and nothing is written.
    ''' </summary>
    Friend Sub WriteGroupLegend(ByVal m_Topic As MM.Topic, ByVal e_GroupType As MM.MmMapMarkerGroupType, ByVal s_GroupName As String, ByVal b_GroupMutex As Boolean, ByVal e_Behaviour As PM.enumManagedBehaviour, ByVal b_SuspendEvents As Boolean)
        Dim b_SuppressTopicEvents As Boolean = True
        Dim s_OldGroupName As String = ""
        Dim e_OldGroupType As MM.MmMapMarkerGroupType = MM.MmMapMarkerGroupType.mgt_TextLabelGroup
        Dim b_OldGroupMutex As Boolean = False
        Dim e_OldBehaviour As PM.enumManagedBehaviour = PM.enumManagedBehaviour.mgb_Unmanaged
        Dim b_OldIsGroupLegend As Boolean = False

        If b_SuspendEvents Then
            p_SuspendTopicEvents(b_SuppressTopicEvents)
        End If

        e_Behaviour = f_NormaliseBehaviour(e_Behaviour)
        If IsGroupLegend(m_Topic) Then

            Dim b_IsIncomplete As Boolean = Not f_ReadGroupLegend(m_Topic, e_OldGroupType, s_OldGroupName, b_OldGroupMutex, e_OldBehaviour, b_OldIsGroupLegend, True)

            Try

                If s_OldGroupName <> s_GroupName Then
                    ' The topic text is the group name; it is rewritten only when it differs from
                    ' the cleaned current text.
                    m_Topic.Text = s_GroupName
                End If

                For Each m_Property As MM.CustomProperty In m_Topic.DataContainer.CustomProperties.CustomPropertyCollection
                    Select Case m_Property.Uri
                        Case f_BuildURI(T_cpdType)
                            If b_IsIncomplete Or e_GroupType <> e_OldGroupType Then
                                Dim i_Indexer As Integer
                                ' Reverse of the mapping in f_ReadGroupLegend: the type's index i
                                ' selects list option i+1. Example: mgt_ResourceGroup at index 2
                                ' writes option 3. A type not in the list, such as the category
                                ' type, leaves the property unchanged.
                                For i_Indexer = 0 To UBound(e__GroupTypeList)
                                    If e__GroupTypeList(i_Indexer) = e_GroupType Then
                                        If i_Indexer + 1 > m_Property.CustomPropertyFormat.GetListOptionCount Then
                                            Exit For
                                        Else
                                            m_Property.Value = m_Property.CustomPropertyFormat.GetListOption(i_Indexer + 1)
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If

                        Case f_BuildURI(T_cpdMutex)
                            If b_IsIncomplete Or b_GroupMutex <> b_OldGroupMutex Then
                                ' Assigned as a Boolean, which f_ReadGroupLegend reads back with
                                ' CBool.
                                m_Property.Value = b_GroupMutex
                            End If

                        Case f_BuildURI(T_cpdBehaviour)
                            If b_IsIncomplete Or e_Behaviour <> e_OldBehaviour Then
                                Dim i_Indexer As Integer
                                ' Same index-to-option mapping as the type property, against
                                ' e__BehaviourList.
                                For i_Indexer = 0 To UBound(e__BehaviourList)
                                    If e__BehaviourList(i_Indexer) = e_Behaviour Then
                                        If i_Indexer + 1 > m_Property.CustomPropertyFormat.GetListOptionCount Then
                                            Exit For
                                        Else
                                            m_Property.Value = m_Property.CustomPropertyFormat.GetListOption(i_Indexer + 1)
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                    End Select

                Next

            Catch exError As System.Exception
                p_HandleError("While writing Active Legend properties", "", exError)
            End Try

        Else
            p_HandleError("While writing Active Legend properties", "Topic is not an Active Legend", Nothing)
        End If

        If b_SuspendEvents Then
            p_RestoreTopicEvents(b_SuppressTopicEvents)
        End If
    End Sub
#End Region
#Region " *** Marker Legend *** "
    ''' <summary>
    ''' Returns the trimmed marker legend attribute, or an empty string when the topic has no
    ''' PowerMarkers namespace or no such attribute.
    ''' </summary>
    Friend Function MarkerLegendTypeAsString(ByVal m_Topic As MM.Topic) As String
        MarkerLegendTypeAsString = ""

        If m_Topic.HasAttributesNamespace("PowerMarkers") Then

            If m_Topic.Attributes("PowerMarkers").HasAttribute(T_AttrMarkerLegend) Then

                MarkerLegendTypeAsString = m_Topic.Attributes("PowerMarkers").GetAttributeValue(T_AttrMarkerLegend).Trim

            End If

        End If
    End Function

    ''' <summary>
    ''' Example: a topic whose attribute holds the integer of mgt_FillColorGroup as a string is a
    ''' marker legend for that type only.
    ''' </summary>
    Friend Function IsMarkerLegendByType(ByVal m_Topic As MM.Topic, ByVal e_GroupType As MM.MmMapMarkerGroupType) As Boolean

        Return (MarkerLegendTypeAsString(m_Topic) = CInt(e_GroupType).ToString)

    End Function

    ''' <summary>
    ''' With b_Apply True sets the attribute to the group type's integer string unless it already
    ''' matches; with False deletes the attribute if present, and e_GroupType plays no part. Events
    ''' are suspended only around an actual write or delete.
    ''' </summary>
    Friend Sub WriteMarkerLegend(ByVal m_Topic As MM.Topic, ByVal b_Apply As Boolean, ByVal b_SuspendEvents As Boolean, Optional ByVal e_GroupType As MM.MmMapMarkerGroupType = MM.MmMapMarkerGroupType.mgt_TaskPriorityGroup)

        Dim b_SuppressTopicEvents As Boolean = True

        If b_Apply Then

            If Not IsMarkerLegendByType(m_Topic, e_GroupType) Then

                If b_SuspendEvents Then
                    p_SuspendTopicEvents(b_SuppressTopicEvents)
                End If

                m_Topic.Attributes("PowerMarkers").SetAttributeValue(T_AttrMarkerLegend, CInt(e_GroupType).ToString)

                If b_SuspendEvents Then
                    p_RestoreTopicEvents(b_SuppressTopicEvents)
                End If

            End If

        Else
            If m_Topic.HasAttributesNamespace("PowerMarkers") Then
                If m_Topic.Attributes("PowerMarkers").HasAttribute(T_AttrMarkerLegend) Then

                    If b_SuspendEvents Then
                        p_SuspendTopicEvents(b_SuppressTopicEvents)
                    End If

                    m_Topic.Attributes("PowerMarkers").DeleteAttribute(T_AttrMarkerLegend)

                    If b_SuspendEvents Then
                        p_RestoreTopicEvents(b_SuppressTopicEvents)
                    End If

                End If

            End If
        End If

    End Sub
#End Region
#Region " *** Active Legend Synchronization *** "
#Region " *** Topic/Marker Maniuplation *** "
    ''' <summary>
    ''' Cleans the text and drops one leading '#' with the spaces around it. Example: cleaned text
    ''' "#  High" becomes "  High" once its first character is removed, then "High" after Trim; text
    ''' without '#' is returned cleaned.
    ''' </summary>
    Private Function f_TopicTextToMarkerName(ByVal s_Text As String) As String

        s_Text = f_CleanTopicText(s_Text)

        If s_Text.StartsWith("#") Then
            s_Text = Trim(Right(s_Text, s_Text.Length - "#".Length))
        End If

        f_TopicTextToMarkerName = s_Text
    End Function

    ''' <summary>
    ''' Settles every provisional row in three passes and returns True if any status changed. First,
    ''' a provisional row whose value a valid row in a group of the same type already holds becomes
    ''' invalid. Second, a provisional row that finds another still provisional with the same value
    ''' and group type is invalidated with a warning. Third, all remaining provisional rows become
    ''' valid.
    ''' </summary>
    Private Function f_ResolveProvisionalMarkers() As Boolean
        Dim i_Marker As Integer = -1
        Dim i_OtherMarker As Integer

        f_ResolveProvisionalMarkers = False

        ' i_Marker advances past each hit because f_FindMarkerEntry starts after the index it was
        ' given; values are compared ignoring case.
        Do While f_FindMarkerEntry(i__NewMarkers, v__NewMarkers, i_Marker, enumMarkerEntryStatus.mes_Provisional)

            i_OtherMarker = -1
            If f_FindMarkerEntry(i__NewMarkers, v__NewMarkers, i_OtherMarker, enumMarkerEntryStatus.mes_Valid, , , , v__NewMarkers(i_Marker).s_MarkerValue) Then
                If v__NewGroups(v__NewMarkers(i_Marker).i_GroupIndex).e_GroupType = v__NewGroups(v__NewMarkers(i_OtherMarker).i_GroupIndex).e_GroupType Then
                    v__NewMarkers(i_Marker).e_EntryStatus = enumMarkerEntryStatus.mes_Invalid
                    f_ResolveProvisionalMarkers = True
                End If
            End If

        Loop

        i_Marker = -1
        Do While f_FindMarkerEntry(i__NewMarkers, v__NewMarkers, i_Marker, enumMarkerEntryStatus.mes_Provisional)

            i_OtherMarker = -1
            ' Example: provisional rows A then B with the same value and type: at A the search
            ' finds B, so A becomes invalid; at B the search finds only B itself, as A is no
            ' longer provisional, so B survives and becomes valid in the third pass.
            Do While f_FindMarkerEntry(i__NewMarkers, v__NewMarkers, i_OtherMarker, enumMarkerEntryStatus.mes_Provisional, , , , v__NewMarkers(i_Marker).s_MarkerValue)
                If (i_Marker <> i_OtherMarker) Then
                    If v__NewGroups(v__NewMarkers(i_Marker).i_GroupIndex).e_GroupType = v__NewGroups(v__NewMarkers(i_OtherMarker).i_GroupIndex).e_GroupType Then
                        v__NewMarkers(i_Marker).e_EntryStatus = enumMarkerEntryStatus.mes_Invalid
                        p_AppendWarning(f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Err_MarkerAmbiguous, f_GroupTypeToString(v__NewGroups(v__NewMarkers(i_Marker).i_GroupIndex).e_GroupType), v__NewGroups(v__NewMarkers(i_Marker).i_GroupIndex).s_GroupName, v__NewMarkers(i_Marker).s_MarkerName, "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), Nothing)
                        f_ResolveProvisionalMarkers = True
                    End If
                End If
            Loop

        Loop

        i_Marker = -1
        Do While f_FindMarkerEntry(i__NewMarkers, v__NewMarkers, i_Marker, enumMarkerEntryStatus.mes_Provisional)
            v__NewMarkers(i_Marker).e_EntryStatus = enumMarkerEntryStatus.mes_Valid
            f_ResolveProvisionalMarkers = True
        Loop

    End Function
#End Region
#Region " *** Group Legend Duplication *** "
    ''' <summary>
    ''' Snapshots the document's marker groups into the old tables, skipping category groups. Each
    ''' group becomes a row holding its live group and its name without behaviour; each marker
    ''' becomes a row keyed the way the legend loader keys values. Returns False if any group row
    ''' was refused with an error, but loading carries on with the next group.
    ''' </summary>
    Private Function f_LoadOldMarkerSet(ByVal m_Document As MM.Document) As Boolean
        Dim b_IsStockSet As Boolean
        Dim i_Group As Integer
        Dim i_Marker As Integer
        Dim b_Status As Boolean = True
        Dim e_GroupType As MM.MmMapMarkerGroupType
        Dim s_GroupName As String
        Dim b_GroupMutex As Boolean
        Dim e_Behaviour As PM.enumManagedBehaviour

        Dim m_MapMarkerGroup As MM.MapMarkerGroup
        Dim m_MapMarker As MM.MapMarker = Nothing
        Dim s_MarkerValue As String
        Dim e_IconType As MM.MmIconType


        For Each m_MapMarkerGroup In m_Document.MapMarkerGroups
            b_IsStockSet = (m_MapMarkerGroup.Type <> MM.MmMapMarkerGroupType.mgt_CategoryGroup)
            If b_IsStockSet Then

                s_GroupName = m_MapMarkerGroup.Name
                e_GroupType = m_MapMarkerGroup.Type
                b_GroupMutex = m_MapMarkerGroup.MutuallyExclusive
                e_Behaviour = f_ReadBehaviourFromGroup(m_Document, m_MapMarkerGroup, True, enumManagedBehaviour.mgb_Unmanaged)
                ' Duplicates are not allowed here, so a second group with the same type and name,
                ' or a second group of a single-instance type, records an error; a row whose mutex
                ' or behaviour validation corrected still receives its markers.
                If Not f_CreateGroupEntry(Nothing, False, i__OldGroups, v__OldGroups, i_Group, e_GroupType, f_RemoveBehaviourFromString(s_GroupName), b_GroupMutex, e_Behaviour, m_MapMarkerGroup) AndAlso f_HasErrors() Then
                    b_Status = False
                Else

                    For Each m_MapMarker In m_MapMarkerGroup

                        s_MarkerValue = ""
                        e_IconType = MM.MmIconType.mit_StockIcon
                        Select Case m_MapMarkerGroup.Type
                            Case MM.MmMapMarkerGroupType.mgt_TaskPriorityGroup
                                ' Priority and percentage markers are identified by their icon
                                ' name and converted to the same integer strings the legend loader
                                ' stores.
                                s_MarkerValue = CInt(f_PriorityNameToPriority(m_MapMarker.Icon.Name)).ToString
                            Case MM.MmMapMarkerGroupType.mgt_TaskPercentageCompleteGroup
                                s_MarkerValue = f_PercentNameToPercent(m_MapMarker.Icon.Name).ToString
                            Case MM.MmMapMarkerGroupType.mgt_ResourceGroup, MM.MmMapMarkerGroupType.mgt_CategoryGroup, MM.MmMapMarkerGroupType.mgt_TextLabelGroup, MM.MmMapMarkerGroupType.mgt_TagGroup
                                s_MarkerValue = m_MapMarker.Label
                            Case MM.MmMapMarkerGroupType.mgt_IconGroup, MM.MmMapMarkerGroupType.mgt_CustomIconGroup
                                e_IconType = m_MapMarker.Icon.Type
                                Select Case m_MapMarker.Icon.Type
                                    Case MM.MmIconType.mit_StockIcon
                                        s_MarkerValue = CInt(m_MapMarker.Icon.StockIcon).ToString
                                    Case MM.MmIconType.mit_CustomIcon
                                        s_MarkerValue = m_MapMarker.Icon.CustomIconSignature
                                End Select
                            Case MM.MmMapMarkerGroupType.mgt_FillColorGroup, MM.MmMapMarkerGroupType.mgt_TextColorGroup
                                s_MarkerValue = m_MapMarker.Color.Value.ToString
                        End Select

                        ' Old markers use their label as name and have no legend topic;
                        ' f_CreateMarkerEntry's length and duplicate checks apply here too.
                        f_CreateMarkerEntry(Nothing, i__OldMarkers, v__OldMarkers, i_Marker, enumMarkerEntryStatus.mes_Valid, v__OldGroups, i_Group, Nothing, m_MapMarker.Label, s_MarkerValue, e_IconType)
                    Next
                End If
            End If
        Next

        m_MapMarkerGroup = Nothing
        m_MapMarker = Nothing

        Return b_Status
    End Function

    ''' <summary>
    ''' Decides for every old group whether it is updated from a matching new group, left alone or
    ''' removed, then marks old groups whose marker values reappear in another group for rebuild.
    ''' Returns True when any old group is marked ged_Remove.
    ''' </summary>
    Private Function f_ResolveDispositions() As Boolean
        Dim i_OldGroup As Integer
        Dim i_NewGroup As Integer
        Dim i_OldMarker As Integer
        Dim i_NewMarker As Integer

        Dim b_RemovalsPending As Boolean = False
        Dim e_Disposition As enumGroupEntryDisposition

        i_OldGroup = -1
        ' gtm_Ignore with ged_Any and no name matches every row, so this loop walks all old groups
        ' in order.
        Do While f_FindGroupEntry(i__OldGroups, v__OldGroups, i_OldGroup, enumGroupTypeMatch.gtm_Ignore, MM.MmMapMarkerGroupType.mgt_TaskPriorityGroup, False, "", -1, enumManagedBehaviour.mgb_Any, enumGroupEntryDisposition.ged_Any)

            e_Disposition = enumGroupEntryDisposition.ged_Unresolved
            ' Mandatory types match by type alone. An unmatched empty mandatory group needs
            ' nothing; one holding markers is marked for removal, which f_CreateNewMarkerSet
            ' handles by emptying and renaming it.
            If f_IsMandatoryGroupType(v__OldGroups(i_OldGroup).e_GroupType) Then
                i_NewGroup = -1
                If f_FindGroupEntry(i__NewGroups, v__NewGroups, i_NewGroup, enumGroupTypeMatch.gtm_Exact, v__OldGroups(i_OldGroup).e_GroupType, False, "") Then
                    e_Disposition = enumGroupEntryDisposition.ged_Update
                Else
                    If v__OldGroups(i_OldGroup).i_MarkerCount = 0 Then
                        e_Disposition = enumGroupEntryDisposition.ged_NoAction
                    Else
                        e_Disposition = enumGroupEntryDisposition.ged_Remove
                    End If
                End If
            Else
                i_NewGroup = -1
                ' Other types need the same type and a case-insensitive name. Failing that, a new
                ' group of the same type with the same marker values still counts as an update, so
                ' a renamed legend keeps its document group.
                If f_FindGroupEntry(i__NewGroups, v__NewGroups, i_NewGroup, enumGroupTypeMatch.gtm_Exact, v__OldGroups(i_OldGroup).e_GroupType, True, v__OldGroups(i_OldGroup).s_GroupName) Then
                    e_Disposition = enumGroupEntryDisposition.ged_Update
                Else
                    e_Disposition = enumGroupEntryDisposition.ged_Remove

                    'Scan old markers for compatibility before assuming a total rebuild is needed...
                    i_NewGroup = -1
                    ' Walks every new group of the same type whatever its name; the first with
                    ' matching marker values is taken.
                    Do While f_FindGroupEntry(i__NewGroups, v__NewGroups, i_NewGroup, enumGroupTypeMatch.gtm_Exact, v__OldGroups(i_OldGroup).e_GroupType, False)
                        If f_CompareMarkers(i_OldGroup, i_NewGroup) Then
                            e_Disposition = enumGroupEntryDisposition.ged_Update
                            Exit Do
                        End If
                    Loop

                End If
            End If
            If e_Disposition <> enumGroupEntryDisposition.ged_Unresolved Then
                v__OldGroups(i_OldGroup).e_Disposition = e_Disposition
                If e_Disposition = enumGroupEntryDisposition.ged_Update Then
                    ' The new row takes over the old row's live group, which makes
                    ' f_CreateNewMarkerSet modify that group rather than create one.
                    v__NewGroups(i_NewGroup).e_Disposition = e_Disposition
                    v__NewGroups(i_NewGroup).m_Group = v__OldGroups(i_OldGroup).m_Group
                ElseIf e_Disposition = enumGroupEntryDisposition.ged_Remove Then
                    b_RemovalsPending = True
                End If
            End If

        Loop

        i_NewGroup = -1
        ' Second pass: for each new marker, any other old group of the same normalised type that
        ' is not being removed and holds the same value, ignoring case, is marked ged_Rebuild, so
        ' its markers are flushed before the new set is written.
        Do While f_FindGroupEntry(i__NewGroups, v__NewGroups, i_NewGroup, enumGroupTypeMatch.gtm_Ignore, MM.MmMapMarkerGroupType.mgt_TaskPriorityGroup, False, "")

            i_NewMarker = -1
            Do While f_FindMarkerEntry(i__NewMarkers, v__NewMarkers, i_NewMarker, enumMarkerEntryStatus.mes_Any, i_NewGroup, True, "")

                i_OldGroup = -1
                Do While f_FindGroupEntry(i__OldGroups, v__OldGroups, i_OldGroup, enumGroupTypeMatch.gtm_Normalised, v__NewGroups(i_NewGroup).e_GroupType, False, "")
                    If (v__OldGroups(i_OldGroup).e_Disposition <> enumGroupEntryDisposition.ged_Remove) AndAlso (v__OldGroups(i_OldGroup).m_Group IsNot v__NewGroups(i_NewGroup).m_Group) Then
                        i_OldMarker = -1
                        If f_FindMarkerEntry(i__OldMarkers, v__OldMarkers, i_OldMarker, enumMarkerEntryStatus.mes_Any, i_OldGroup, True, , v__NewMarkers(i_NewMarker).s_MarkerValue) Then
                            v__OldGroups(i_OldGroup).e_Disposition = enumGroupEntryDisposition.ged_Rebuild
                        End If
                    End If
                Loop
            Loop
        Loop

        Return b_RemovalsPending
    End Function
    ''' <summary>
    ''' Lists every old group marked ged_Remove for the removal prompt, separated by "%n%". Example:
    ''' a group named Team whose type string differs gives "    Team (" plus the type string plus
    ''' ")"; a group named exactly as its type string gives only the indented name.
    ''' </summary>
    Private Function f_ReportRemovals() As String
        Dim i_OldGroup As Integer

        f_ReportRemovals = ""
        i_OldGroup = -1
        Do While f_FindGroupEntry(i__OldGroups, v__OldGroups, i_OldGroup, enumGroupTypeMatch.gtm_Ignore, MM.MmMapMarkerGroupType.mgt_TaskPriorityGroup, False, "", -1, enumManagedBehaviour.mgb_Any, enumGroupEntryDisposition.ged_Remove)
            If f_ReportRemovals.Length > 0 Then
                f_ReportRemovals = f_ReportRemovals & f_Format("%n%", "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
            End If

            If v__OldGroups(i_OldGroup).s_GroupName = f_GroupTypeToString(v__OldGroups(i_OldGroup).e_GroupType) Then
                f_ReportRemovals = f_ReportRemovals & f_Format(T_GroupNameFormat1, v__OldGroups(i_OldGroup).s_GroupName, f_GroupTypeToString(v__OldGroups(i_OldGroup).e_GroupType), "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
            Else
                f_ReportRemovals = f_ReportRemovals & f_Format(T_GroupNameFormat2, v__OldGroups(i_OldGroup).s_GroupName, f_GroupTypeToString(v__OldGroups(i_OldGroup).e_GroupType), "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
            End If

        Loop
    End Function

    ''' <summary>
    ''' Turns every pending removal into ged_NoAction, used when removals are refused by the option
    ''' or at the prompt.
    ''' </summary>
    Private Sub p_CancelPendingRemovals()
        Dim e_Disposition As enumGroupEntryDisposition
        Dim i_Indexer As Integer

        For i_Indexer = 0 To i__OldGroups - 1
            e_Disposition = v__OldGroups(i_Indexer).e_Disposition
            If e_Disposition = enumGroupEntryDisposition.ged_Remove Then
                v__OldGroups(i_Indexer).e_Disposition = enumGroupEntryDisposition.ged_NoAction
            End If
        Next
    End Sub

    ''' <summary>
    ''' True when both groups hold the same number of rows and every old marker's value is found in
    ''' the new group, ignoring case and order. Example: old 1, 2, 3 against new 3, 1, 2 gives True;
    ''' old 1, 2 against new 1, 3 gives False.
    ''' </summary>
    Private Function f_CompareMarkers(ByVal i_OldGroupIndex As Integer, ByVal i_NewGroupIndex As Integer) As Boolean
        Dim i_NewMarker As Integer
        Dim i_OldMarker As Integer

        f_CompareMarkers = False
        If v__OldGroups(i_OldGroupIndex).i_MarkerCount = v__NewGroups(i_NewGroupIndex).i_MarkerCount Then

            f_CompareMarkers = True

            i_OldMarker = -1
            Do While f_FindMarkerEntry(i__OldMarkers, v__OldMarkers, i_OldMarker, enumMarkerEntryStatus.mes_Any, i_OldGroupIndex)
                i_NewMarker = -1
                If Not f_FindMarkerEntry(i__NewMarkers, v__NewMarkers, i_NewMarker, enumMarkerEntryStatus.mes_Any, i_NewGroupIndex, True, "", v__OldMarkers(i_OldMarker).s_MarkerValue) Then
                    f_CompareMarkers = False
                    Exit Do
                End If
            Loop
        End If
    End Function

    ''' <summary>
    ''' Writes the resolved state into the document with topic events suspended throughout. Old
    ''' groups marked for removal or rebuild are emptied first; then each new group is either
    ''' adjusted in place, when it took over a live group, or created or fetched, and its markers
    ''' are rewritten.
    ''' </summary>
    Private Function f_CreateNewMarkerSet(ByVal m_Document As MM.Document) As Boolean

        Dim b_RemovalsPending As Boolean
        Dim i_IndexA As Integer
        Dim i_Sort As Integer
        Dim i_Indexer As Integer
        Dim i_MarkerCount As Integer
        Dim i_MarkerPointer As Integer
        Dim b_Swapped As Boolean
        Dim b_AddMarker As Boolean
        Dim i_Index As Integer
        Dim i_NewMarkers() As Integer

        Dim m_MapMarkerGroup As MM.MapMarkerGroup = Nothing
        Dim m_MapMarker As MM.MapMarker
        Dim s_GroupName As String
        Dim b_Status As Boolean = True
        Dim e_Behaviour As PM.enumManagedBehaviour
        Dim m_OrderedColor As MM.Color = New MM.ColorClass

        p_SuspendTopicEvents(b_Status)

        'Flush groups out. Delete unmandatory groups
        For i_Indexer = 0 To i__OldGroups - 1
            Select Case v__OldGroups(i_Indexer).e_Disposition
                Case enumGroupEntryDisposition.ged_Remove
                    ' Mandatory groups are kept: a removal empties them and resets their name to
                    ' the type's display string; other groups are emptied and deleted.
                    If f_IsMandatoryGroupType(v__OldGroups(i_Indexer).e_GroupType) Then
                        f_FlushMarkers(v__OldGroups(i_Indexer).m_Group)
                        s_GroupName = f_GroupTypeToString(v__OldGroups(i_Indexer).e_GroupType)
                        If v__OldGroups(i_Indexer).m_Group.Name <> s_GroupName Then
                            v__OldGroups(i_Indexer).m_Group.Name = s_GroupName
                        End If
                    Else
                        f_FlushMarkers(v__OldGroups(i_Indexer).m_Group)
                        v__OldGroups(i_Indexer).m_Group.Delete()
                    End If
                Case enumGroupEntryDisposition.ged_Rebuild
                    f_FlushMarkers(v__OldGroups(i_Indexer).m_Group)
            End Select
        Next

        For i_Indexer = 0 To i__NewGroups - 1

            Try

                s_GroupName = v__NewGroups(i_Indexer).s_GroupName
                e_Behaviour = v__NewGroups(i_Indexer).e_Behaviour

                ' Adjusts in place when the row took over a live group through ged_Update; only
                ' differing properties are written, and each change marks the row updated.
                If (((v__NewGroups(i_Indexer).e_Disposition = enumGroupEntryDisposition.ged_Update Or v__NewGroups(i_Indexer).e_Disposition = enumGroupEntryDisposition.ged_Rebuild)) And Not v__NewGroups(i_Indexer).m_Group Is Nothing) Then

                    m_MapMarkerGroup = v__NewGroups(i_Indexer).m_Group
                    If m_MapMarkerGroup.MutuallyExclusive <> v__NewGroups(i_Indexer).b_GroupMutex Then
                        m_MapMarkerGroup.MutuallyExclusive = v__NewGroups(i_Indexer).b_GroupMutex
                        v__NewGroups(i_Indexer).b_Updated = True
                    End If
                    If f_RemoveBehaviourFromString(m_MapMarkerGroup.Name) <> s_GroupName Then
                        m_MapMarkerGroup.Name = s_GroupName
                        v__NewGroups(i_Indexer).b_Updated = True
                    End If
                    If f_ReadBehaviourFromGroup(m_Document, m_MapMarkerGroup, True, enumManagedBehaviour.mgb_Unmanaged) <> e_Behaviour Then
                        p_WriteBehaviourToGroup(m_Document, m_MapMarkerGroup, e_Behaviour, s_GroupName)
                        v__NewGroups(i_Indexer).b_Updated = True
                    End If

                Else

                    ' Otherwise the group is obtained: icon and text label types get a new group
                    ' under the row's name, every other type uses the document's mandatory group
                    ' of that type, whose name and behaviour are then adjusted.
                    Select Case v__NewGroups(i_Indexer).e_GroupType

                        'Create an icon group for the current element type:
                        Case MM.MmMapMarkerGroupType.mgt_CustomIconGroup

                            ' A freshly added group always has the row's behaviour written and is
                            ' marked updated.
                            m_MapMarkerGroup = m_Document.MapMarkerGroups.AddIconMarkerGroup(s_GroupName)

                            p_WriteBehaviourToGroup(m_Document, m_MapMarkerGroup, e_Behaviour, s_GroupName)

                            If m_MapMarkerGroup.MutuallyExclusive <> v__NewGroups(i_Indexer).b_GroupMutex Then
                                m_MapMarkerGroup.MutuallyExclusive = v__NewGroups(i_Indexer).b_GroupMutex
                            End If
                            v__NewGroups(i_Indexer).b_Updated = True

                        Case MM.MmMapMarkerGroupType.mgt_TextLabelGroup

                            m_MapMarkerGroup = m_Document.MapMarkerGroups.AddTextLabelMarkerGroup(s_GroupName)

                            p_WriteBehaviourToGroup(m_Document, m_MapMarkerGroup, e_Behaviour, s_GroupName)

                            If m_MapMarkerGroup.MutuallyExclusive <> v__NewGroups(i_Indexer).b_GroupMutex Then
                                m_MapMarkerGroup.MutuallyExclusive = v__NewGroups(i_Indexer).b_GroupMutex
                            End If
                            v__NewGroups(i_Indexer).b_Updated = True

                        Case Else
                            'NOTE: It may be wise to abstract away the MindManager.RequiredMarkerGroupType property
                            'in case a future release is missing these groups.

                            m_MapMarkerGroup = m_Document.MapMarkerGroups.GetMandatoryMarkerGroup(v__NewGroups(i_Indexer).e_GroupType)

                            If m_MapMarkerGroup.MutuallyExclusive <> v__NewGroups(i_Indexer).b_GroupMutex Then
                                m_MapMarkerGroup.MutuallyExclusive = v__NewGroups(i_Indexer).b_GroupMutex
                                v__NewGroups(i_Indexer).b_Updated = True
                            End If
                            If f_RemoveBehaviourFromString(m_MapMarkerGroup.Name) <> s_GroupName Then
                                m_MapMarkerGroup.Name = s_GroupName
                                v__NewGroups(i_Indexer).b_Updated = True
                            End If
                            If f_ReadBehaviourFromGroup(m_Document, m_MapMarkerGroup, True, enumManagedBehaviour.mgb_Unmanaged) <> e_Behaviour Then

                                p_WriteBehaviourToGroup(m_Document, m_MapMarkerGroup, e_Behaviour, s_GroupName)

                                v__NewGroups(i_Indexer).b_Updated = True
                            End If

                    End Select

                End If

            Catch exError As System.Exception
                p_HandleError("f_CreateNewMarkerSet(), creating new group", "GroupIndex = " & i_Indexer.ToString, exError)
                ' A failure while obtaining the group skips marker writing for this row, since
                ' m_MapMarkerGroup may still refer to an earlier row's group.
                Continue For
            End Try

            'Now create Markers for the group:
            Try
                i_MarkerCount = 0
                i_NewMarkers = Nothing
                i_Index = -1
                ' Collects the valid marker rows of this group in table order, which is the order
                ' in which the legend subtopics were read.
                Do While f_FindMarkerEntry(i__NewMarkers, v__NewMarkers, i_Index, enumMarkerEntryStatus.mes_Valid, i_Indexer)
                    ReDim Preserve i_NewMarkers(i_MarkerCount)
                    i_NewMarkers(i_MarkerCount) = i_Index
                    i_MarkerCount = i_MarkerCount + 1
                Loop

                ' Bubble sort by marker name with String.Compare, repeated until a pass makes no
                ' swap. Example: Beta, Alpha, Gamma becomes Alpha, Beta, Gamma after one swapping
                ' pass and one clean pass.
                If v__NewGroups(i_Indexer).b_SortMarkers And i_MarkerCount > 1 Then

                    b_Swapped = True

                    Do While b_Swapped

                        b_Swapped = False

                        For i_Sort = 0 To i_MarkerCount - 2
                            If String.Compare(v__NewMarkers(i_NewMarkers(i_Sort)).s_MarkerName, v__NewMarkers(i_NewMarkers(i_Sort + 1)).s_MarkerName) > 0 Then
                                i_IndexA = i_NewMarkers(i_Sort)
                                i_NewMarkers(i_Sort) = i_NewMarkers(i_Sort + 1)
                                i_NewMarkers(i_Sort + 1) = i_IndexA
                                b_Swapped = True
                            End If
                        Next
                    Loop
                End If

                ' i_MarkerPointer walks the group's existing markers, 1-based, in step with the
                ' wanted list. A marker at the pointer matching the wanted value is kept and
                ' relabelled if needed; a mismatch deletes it and every later marker, and the
                ' wanted one is appended. Example: existing P1, P2, P3 with wanted P1, P3: P1
                ' kept, P2 and P3 deleted, P3 added.
                i_MarkerPointer = 1
                If i_MarkerCount > 0 Then

                    For Each i_Index In i_NewMarkers

                        b_AddMarker = True

                        Select Case m_MapMarkerGroup.Type
                            Case MM.MmMapMarkerGroupType.mgt_TaskPriorityGroup
                                If m_MapMarkerGroup.Count >= i_MarkerPointer Then
                                    If CInt(f_PriorityNameToPriority(m_MapMarkerGroup.Item(i_MarkerPointer).Icon.Name)) = CInt(v__NewMarkers(i_Index).s_MarkerValue) Then
                                        b_AddMarker = False
                                        If m_MapMarkerGroup.Item(i_MarkerPointer).Label <> v__NewMarkers(i_Index).s_MarkerName Then
                                            m_MapMarkerGroup.Item(i_MarkerPointer).Label = v__NewMarkers(i_Index).s_MarkerName
                                            v__NewMarkers(i_Index).b_Updated = True
                                        End If
                                    Else
                                        f_FlushMarkers(m_MapMarkerGroup, i_MarkerPointer)
                                    End If
                                End If
                                If b_AddMarker Then
                                    m_MapMarker = m_MapMarkerGroup.AddPriorityMarker(v__NewMarkers(i_Index).s_MarkerName, CType(CInt(v__NewMarkers(i_Index).s_MarkerValue), MM.MmTaskPriority))
                                    v__NewMarkers(i_Index).b_Updated = True
                                End If

                            Case MM.MmMapMarkerGroupType.mgt_TaskPercentageCompleteGroup
                                If m_MapMarkerGroup.Count >= i_MarkerPointer Then
                                    If f_PercentNameToPercent(m_MapMarkerGroup.Item(i_MarkerPointer).Icon.Name) = CInt(v__NewMarkers(i_Index).s_MarkerValue) Then
                                        b_AddMarker = False
                                        If m_MapMarkerGroup.Item(i_MarkerPointer).Label <> v__NewMarkers(i_Index).s_MarkerName Then
                                            m_MapMarkerGroup.Item(i_MarkerPointer).Label = v__NewMarkers(i_Index).s_MarkerName
                                            v__NewMarkers(i_Index).b_Updated = True
                                        End If
                                    Else
                                        f_FlushMarkers(m_MapMarkerGroup, i_MarkerPointer)
                                    End If
                                End If
                                If b_AddMarker Then
                                    m_MapMarker = m_MapMarkerGroup.AddPercentageCompleteMarker(v__NewMarkers(i_Index).s_MarkerName, CInt(v__NewMarkers(i_Index).s_MarkerValue))
                                    v__NewMarkers(i_Index).b_Updated = True
                                End If

                            Case MM.MmMapMarkerGroupType.mgt_ResourceGroup
                                If m_MapMarkerGroup.Count >= i_MarkerPointer Then
                                    If m_MapMarkerGroup.Item(i_MarkerPointer).Label = v__NewMarkers(i_Index).s_MarkerValue Then
                                        b_AddMarker = False
                                        If m_MapMarkerGroup.Item(i_MarkerPointer).Label <> v__NewMarkers(i_Index).s_MarkerName Then
                                            m_MapMarkerGroup.Item(i_MarkerPointer).Label = v__NewMarkers(i_Index).s_MarkerName
                                            v__NewMarkers(i_Index).b_Updated = True
                                        End If
                                    Else
                                        f_FlushMarkers(m_MapMarkerGroup, i_MarkerPointer)
                                    End If
                                End If
                                If b_AddMarker Then
                                    m_MapMarker = m_MapMarkerGroup.AddResourceMarker(v__NewMarkers(i_Index).s_MarkerValue)
                                    v__NewMarkers(i_Index).b_Updated = True
                                End If
                                ' Resource legends also get the reformatted resource written back
                                ' to their topic's task.
                                If Not v__NewMarkers(i_Index).m_LegendTopic Is Nothing Then
                                    f_WriteTaskResources(v__NewMarkers(i_Index).m_LegendTopic.Task, f_ResourceReformat(v__NewMarkers(i_Index).s_MarkerValue))
                                End If

                            Case MM.MmMapMarkerGroupType.mgt_IconGroup, MM.MmMapMarkerGroupType.mgt_CustomIconGroup
                                If m_MapMarkerGroup.Count >= i_MarkerPointer Then
                                    ' Icon markers match only when the icon type and the stock
                                    ' number or signature both agree; otherwise everything from
                                    ' the pointer on is deleted.
                                    If m_MapMarkerGroup.Item(i_MarkerPointer).Icon.Type = v__NewMarkers(i_Index).e_IconType Then
                                        Select Case m_MapMarkerGroup.Item(i_MarkerPointer).Icon.Type
                                            Case MM.MmIconType.mit_StockIcon
                                                If CInt(m_MapMarkerGroup.Item(i_MarkerPointer).Icon.StockIcon) = CInt(v__NewMarkers(i_Index).s_MarkerValue) Then
                                                    b_AddMarker = False
                                                End If
                                            Case MM.MmIconType.mit_CustomIcon
                                                If m_MapMarkerGroup.Item(i_MarkerPointer).Icon.CustomIconSignature = v__NewMarkers(i_Index).s_MarkerValue Then
                                                    b_AddMarker = False
                                                End If
                                        End Select
                                    End If
                                    If Not b_AddMarker Then
                                        If m_MapMarkerGroup.Item(i_MarkerPointer).Label <> v__NewMarkers(i_Index).s_MarkerName Then
                                            m_MapMarkerGroup.Item(i_MarkerPointer).Label = v__NewMarkers(i_Index).s_MarkerName
                                            v__NewMarkers(i_Index).b_Updated = True
                                        End If
                                    Else
                                        f_FlushMarkers(m_MapMarkerGroup, i_MarkerPointer)
                                    End If
                                End If
                                If b_AddMarker Then
                                    If v__NewMarkers(i_Index).e_IconType = MM.MmIconType.mit_CustomIcon Then
                                        If Not o__CustomIcons Is Nothing Then
                                            o__CustomIcon = o__CustomIcons.Item(v__NewMarkers(i_Index).s_MarkerValue, Nothing)
                                            If Not o__CustomIcon Is Nothing Then
                                                Try
                                                    m_MapMarker = m_MapMarkerGroup.AddCustomIconMarker(v__NewMarkers(i_Index).s_MarkerName, o__CustomIcon.Path)
                                                    With v__NewMarkers(i_Index)
                                                        ' The legend topic's icon is replaced by the file at
                                                        ' o__CustomIcon.Path, and the row's value becomes
                                                        ' the signature of the newly added marker.
                                                        If .m_LegendTopic.Icons.ContainsCustomIcon(o__CustomIcon.PrimarySig) Then
                                                            .m_LegendTopic.Icons.RemoveCustomIcon(o__CustomIcon.PrimarySig)
                                                        End If
                                                        .m_LegendTopic.Icons.AddCustomIcon(o__CustomIcon.Path, True)
                                                        .s_MarkerValue = m_MapMarker.Icon.CustomIconSignature
                                                    End With
                                                Catch exError As System.Exception
                                                    p_HandleError("While adding custom icon in f_CreateNewMarkerSet", "Path=" & o__CustomIcon.Path, exError)
                                                End Try
                                            End If
                                        End If
                                    ElseIf v__NewMarkers(i_Index).e_IconType = MM.MmIconType.mit_StockIcon Then
                                        Try
                                            m_MapMarker = m_MapMarkerGroup.AddStockIconMarker(v__NewMarkers(i_Index).s_MarkerName, CType(CInt(v__NewMarkers(i_Index).s_MarkerValue), MM.MmStockIcon))
                                        Catch exError As System.Exception
                                            p_HandleError("While adding stock icon in f_CreateNewMarkerSet", "", exError)
                                        End Try
                                    End If
                                    v__NewMarkers(i_Index).b_Updated = True
                                End If

                            Case MM.MmMapMarkerGroupType.mgt_TextLabelGroup, MM.MmMapMarkerGroupType.mgt_TagGroup
                                If m_MapMarkerGroup.Count >= i_MarkerPointer Then
                                    If m_MapMarkerGroup.Item(i_MarkerPointer).Label = v__NewMarkers(i_Index).s_MarkerValue Then
                                        b_AddMarker = False
                                        If m_MapMarkerGroup.Item(i_MarkerPointer).Label <> v__NewMarkers(i_Index).s_MarkerName Then
                                            m_MapMarkerGroup.Item(i_MarkerPointer).Label = v__NewMarkers(i_Index).s_MarkerName
                                            v__NewMarkers(i_Index).b_Updated = True
                                        End If
                                    Else
                                        f_FlushMarkers(m_MapMarkerGroup, i_MarkerPointer)
                                    End If
                                End If
                                If b_AddMarker Then
                                    m_MapMarker = m_MapMarkerGroup.AddTextLabelMarker(v__NewMarkers(i_Index).s_MarkerValue)
                                    v__NewMarkers(i_Index).b_Updated = True
                                End If
                                If Not v__NewMarkers(i_Index).m_LegendTopic Is Nothing Then
                                    With v__NewMarkers(i_Index)
                                        ' The legend topic ends up holding exactly this text
                                        ' label: if it is missing, any other labels are removed
                                        ' before it is added.
                                        If Not .m_LegendTopic.TextLabels.ContainsTextLabel(.s_MarkerValue) Then
                                            If .m_LegendTopic.TextLabels.Count > 0 Then
                                                .m_LegendTopic.TextLabels.RemoveAll()
                                            End If
                                            .m_LegendTopic.TextLabels.AddTextLabel(.s_MarkerValue, True)
                                        End If
                                    End With
                                End If

                            Case MM.MmMapMarkerGroupType.mgt_FillColorGroup
                                ' The stored integer string is parsed into the single reused
                                ' colour object; e.g. "255" sets Value 255 before comparing and
                                ' adding.
                                m_OrderedColor.Value = CInt(v__NewMarkers(i_Index).s_MarkerValue)
                                If m_MapMarkerGroup.Count >= i_MarkerPointer Then
                                    If m_MapMarkerGroup.Item(i_MarkerPointer).Color.Value = m_OrderedColor.Value Then
                                        b_AddMarker = False
                                        If m_MapMarkerGroup.Item(i_MarkerPointer).Label <> v__NewMarkers(i_Index).s_MarkerName Then
                                            m_MapMarkerGroup.Item(i_MarkerPointer).Label = v__NewMarkers(i_Index).s_MarkerName
                                            v__NewMarkers(i_Index).b_Updated = True
                                        End If
                                    Else
                                        f_FlushMarkers(m_MapMarkerGroup, i_MarkerPointer)
                                    End If
                                End If
                                If b_AddMarker Then
                                    m_MapMarker = m_MapMarkerGroup.AddFillColorMarker(v__NewMarkers(i_Index).s_MarkerName, m_OrderedColor)
                                    v__NewMarkers(i_Index).b_Updated = True
                                End If

                            Case MM.MmMapMarkerGroupType.mgt_TextColorGroup
                                m_OrderedColor.Value = CInt(v__NewMarkers(i_Index).s_MarkerValue)
                                If m_MapMarkerGroup.Count >= i_MarkerPointer Then
                                    If m_MapMarkerGroup.Item(i_MarkerPointer).Color.Value = m_OrderedColor.Value Then
                                        b_AddMarker = False
                                        If m_MapMarkerGroup.Item(i_MarkerPointer).Label <> v__NewMarkers(i_Index).s_MarkerName Then
                                            m_MapMarkerGroup.Item(i_MarkerPointer).Label = v__NewMarkers(i_Index).s_MarkerName
                                            v__NewMarkers(i_Index).b_Updated = True
                                        End If
                                    Else
                                        f_FlushMarkers(m_MapMarkerGroup, i_MarkerPointer)
                                    End If
                                End If
                                If b_AddMarker Then
                                    m_MapMarker = m_MapMarkerGroup.AddTextColorMarker(v__NewMarkers(i_Index).s_MarkerName, m_OrderedColor)
                                    v__NewMarkers(i_Index).b_Updated = True
                                End If

                        End Select

                        i_MarkerPointer = i_MarkerPointer + 1
                    Next

                End If
                ' Deletes any existing markers past the last wanted one; with no wanted markers
                ' the pointer is still 1 and the group is emptied.
                If f_FlushMarkers(m_MapMarkerGroup, i_MarkerPointer) Then
                    v__NewGroups(i_Indexer).b_Updated = True
                End If
            Catch exError As System.Exception
                p_HandleError("f_CreateNewMarkerSet(), adding markers to group", "GroupIndex = " & i_Indexer.ToString & ", MarkerIndex = " & i_Index.ToString, exError)
            End Try

        Next

        m_MapMarkerGroup = Nothing
        m_MapMarker = Nothing
        m_OrderedColor = Nothing
        p_RestoreTopicEvents(b_Status)

        Return b_RemovalsPending
    End Function

    ''' <summary>
    ''' Deletes every marker from position i_MarkerPointer onward by deleting that position while
    ''' the count reaches it, and returns True if anything was deleted. Example: five markers and
    ''' pointer 3 delete three times at position 3, leaving two.
    ''' </summary>
    Private Function f_FlushMarkers(ByVal m_Group As MM.MapMarkerGroup, Optional ByVal i_MarkerPointer As Integer = 1) As Boolean
        f_FlushMarkers = False

        With m_Group
            Do While .Count >= i_MarkerPointer
                .Item(i_MarkerPointer).Delete()
                f_FlushMarkers = True
            Loop
        End With
    End Function

    ''' <summary>
    ''' Maps a display string to a group type through the current list, then through the legacy list
    ''' by the same index; a legacy index beyond e__GroupTypeList leaves the result False.
    ''' </summary>
    Private Function f_StringToGroupType(ByVal s_GroupType As String, ByRef e_GroupType As MM.MmMapMarkerGroupType) As Boolean
        Dim i_Indexer As Integer

        f_StringToGroupType = False

        For i_Indexer = 0 To UBound(s__GroupTypeList)
            If s_GroupType = s__GroupTypeList(i_Indexer) Then
                e_GroupType = e__GroupTypeList(i_Indexer)
                f_StringToGroupType = True
                Exit For
            End If
        Next

        If Not f_StringToGroupType Then

            For i_Indexer = 0 To UBound(s__GroupTypeListLegacy)
                If s_GroupType = s__GroupTypeListLegacy(i_Indexer) Then
                    'Extrapolate a 1:1 relationship between legacy and modern group arrays.
                    'If a legacy index from s__GroupTypeListLegacy does not exist in modern
                    'group array e__GroupTypeList then throw away the group mapping.
                    If i_Indexer <= UBound(e__GroupTypeList) Then
                        e_GroupType = e__GroupTypeList(i_Indexer)
                        f_StringToGroupType = True
                        Exit For
                    End If
                End If
            Next

        End If
    End Function

    ''' <summary>
    ''' Returns the display string at the type's index in e__GroupTypeList, or an empty string for
    ''' types outside the list, such as the category type.
    ''' </summary>
    Private Function f_GroupTypeToString(ByVal e_GroupType As MM.MmMapMarkerGroupType) As String
        Dim i_Indexer As Integer

        f_GroupTypeToString = ""
        For i_Indexer = 0 To UBound(e__GroupTypeList)
            If e_GroupType = e__GroupTypeList(i_Indexer) Then
                f_GroupTypeToString = s__GroupTypeList(i_Indexer)
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Folds mgb_Averaging into mgb_Combining; every other behaviour passes unchanged.
    ''' </summary>
    Public Function f_NormaliseBehaviour(ByVal e_Behaviour As PM.enumManagedBehaviour) As PM.enumManagedBehaviour

        Select Case e_Behaviour
            Case PM.enumManagedBehaviour.mgb_Averaging
                Return PM.enumManagedBehaviour.mgb_Combining
            Case Else
                Return e_Behaviour
        End Select

    End Function

#Region " *** Group Table Operations *** "
    ''' <summary>
    ''' Drops the group references first, then the array; ByRef lets it reset the caller's field and
    ''' count together.
    ''' </summary>
    Private Sub p_ClearGroupTable(ByRef i_Groups As Integer, ByRef v_Groups() As structGroupEntry)
        Dim i_Indexer As Integer

        For i_Indexer = 0 To i_Groups - 1
            v_Groups(i_Indexer).m_Group = Nothing
        Next
        v_Groups = Nothing
        i_Groups = 0
    End Sub

    ''' <summary>
    ''' Searches forward from the row after i_GroupIndex, so any negative value starts at 0 and
    ''' repeated calls continue past the last hit; on success i_GroupIndex moves to the match, on
    ''' failure it is left unchanged. A criterion is skipped at its default: gtm_Ignore, empty name,
    ''' negative mutex, mgb_Any or ged_Any.
    ''' </summary>
    Private Function f_FindGroupEntry(ByRef i_Groups As Integer, ByRef v_Groups() As structGroupEntry, ByRef i_GroupIndex As Integer, Optional ByVal e_GroupTypeMatch As enumGroupTypeMatch = enumGroupTypeMatch.gtm_Ignore, Optional ByVal e_GroupType As MM.MmMapMarkerGroupType = MM.MmMapMarkerGroupType.mgt_TaskPriorityGroup, Optional ByVal b_IgnoreCase As Boolean = False, Optional ByVal s_GroupName As String = "", Optional ByVal i_GroupMutex As Integer = -1, Optional ByVal e_Behaviour As PM.enumManagedBehaviour = PM.enumManagedBehaviour.mgb_Any, Optional ByVal e_Disposition As enumGroupEntryDisposition = enumGroupEntryDisposition.ged_Any) As Boolean
        Dim i_FirstGroup As Integer
        Dim i_Group As Integer
        Dim b_Match As Boolean

        f_FindGroupEntry = False
        If i_GroupIndex < 0 Then
            i_GroupIndex = -1
        End If
        i_FirstGroup = i_GroupIndex + 1

        For i_Group = i_FirstGroup To i_Groups - 1

            b_Match = True

            If b_Match Then
                If e_GroupTypeMatch = enumGroupTypeMatch.gtm_Exact Then
                    b_Match = (v_Groups(i_Group).e_GroupType = e_GroupType)
                ElseIf e_GroupTypeMatch = enumGroupTypeMatch.gtm_Normalised Then
                    b_Match = (f_NormaliseGroupType(v_Groups(i_Group).e_GroupType) = f_NormaliseGroupType(e_GroupType))
                End If
            End If

            If b_Match Then
                If s_GroupName.Length > 0 Then
                    b_Match = (String.Compare(v_Groups(i_Group).s_GroupName, s_GroupName, b_IgnoreCase) = 0)
                End If
            End If

            If b_Match Then
                If i_GroupMutex >= 0 Then
                    ' i_GroupMutex uses 0 for False and any positive value for True, so a negative
                    ' value disables this filter.
                    b_Match = (v_Groups(i_Group).b_GroupMutex = CBool(IIf(i_GroupMutex = 0, False, True)))
                End If
            End If

            If b_Match Then
                If e_Behaviour <> PM.enumManagedBehaviour.mgb_Any Then
                    b_Match = (v_Groups(i_Group).e_Behaviour = e_Behaviour)
                End If
            End If

            If b_Match Then
                If e_Disposition <> enumGroupEntryDisposition.ged_Any Then
                    b_Match = (v_Groups(i_Group).e_Disposition = e_Disposition)
                End If
            End If

            If b_Match Then
                i_GroupIndex = i_Group
                f_FindGroupEntry = True
                Exit For
            End If

        Next
    End Function

    ''' <summary>
    ''' Adds a group row or, with b_AllowDuplicates, merges into an existing row of the same type
    ''' and case-insensitive name. Returns True only when the row holds exactly the given mutex and
    ''' behaviour; False on an error, when validation corrected them, or when a merged row has
    ''' different ones. Except after an error, i_GroupIndex points at the row used.
    ''' </summary>
    Private Function f_CreateGroupEntry(ByVal m_GroupTopic As MM.Topic, ByVal b_AllowDuplicates As Boolean, ByRef i_Groups As Integer, ByRef v_Groups() As structGroupEntry, ByRef i_GroupIndex As Integer, ByVal e_GroupType As MM.MmMapMarkerGroupType, ByVal s_GroupName As String, ByVal b_GroupMutex As Boolean, ByVal e_Behaviour As PM.enumManagedBehaviour, Optional ByVal m_Group As MM.MapMarkerGroup = Nothing) As Boolean
        Dim b_Status As Boolean = True
        Dim b_LegalMutex As Boolean
        Dim e_LegalBehaviour As PM.enumManagedBehaviour
        Dim b_ReturnValue As Boolean = True

        i_GroupIndex = -1
        If f_FindGroupEntry(i_Groups, v_Groups, i_GroupIndex, enumGroupTypeMatch.gtm_Exact, e_GroupType, True, s_GroupName) Then
            If b_AllowDuplicates Then
                Select Case e_GroupType
                    ' Merging a second legend into a row turns sorting on, except for priority and
                    ' percentage groups.
                    Case MM.MmMapMarkerGroupType.mgt_TaskPercentageCompleteGroup, MM.MmMapMarkerGroupType.mgt_TaskPriorityGroup
                        v_Groups(i_GroupIndex).b_SortMarkers = False
                    Case Else
                        v_Groups(i_GroupIndex).b_SortMarkers = True
                End Select
                b_ReturnValue = ((b_GroupMutex = v_Groups(i_GroupIndex).b_GroupMutex) And (e_Behaviour = v_Groups(i_GroupIndex).e_Behaviour))
            Else
                p_AppendError(f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Err_GroupDuplicate, f_GroupTypeToString(e_GroupType), v_Groups(i_GroupIndex).s_GroupName, "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), m_GroupTopic)
                b_Status = False
                b_ReturnValue = False
            End If
        Else
            If b_Status Then
                If s_GroupName.Length > N_MaxGroupNameLength Then
                    p_AppendError(f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Err_GroupNameLength, s_GroupName, N_MaxGroupNameLength.ToString, "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), m_GroupTopic)
                    b_Status = False
                    b_ReturnValue = False
                End If
            End If

            If b_Status Then
                Select Case e_GroupType
                    ' The listed types allow one row each: a second row of the same type under a
                    ' different name is an error. Text label and custom icon groups are not listed
                    ' and may appear under several names.
                    Case MM.MmMapMarkerGroupType.mgt_FillColorGroup, MM.MmMapMarkerGroupType.mgt_TextColorGroup, _
                         MM.MmMapMarkerGroupType.mgt_TaskPriorityGroup, MM.MmMapMarkerGroupType.mgt_TaskPercentageCompleteGroup, _
                         MM.MmMapMarkerGroupType.mgt_IconGroup, MM.MmMapMarkerGroupType.mgt_ResourceGroup, _
                         MM.MmMapMarkerGroupType.mgt_CategoryGroup, MM.MmMapMarkerGroupType.mgt_TagGroup

                        'Disallow duplicate entries for any other group type
                        i_GroupIndex = -1

                        Do While f_FindGroupEntry(i_Groups, v_Groups, i_GroupIndex, enumGroupTypeMatch.gtm_Exact, e_GroupType)
                            If v_Groups(i_GroupIndex).s_GroupName.ToUpper <> s_GroupName.ToUpper Then
                                p_AppendError(f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Err_GroupExists, f_GroupTypeToString(e_GroupType), v_Groups(i_GroupIndex).s_GroupName, s_GroupName, "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), m_GroupTopic)
                                b_Status = False
                                b_ReturnValue = False
                                Exit Do
                            End If
                        Loop

                End Select
            End If

            If b_Status Then
                ' Corrections made by validation are stored in the row and reported through a
                ' False result.
                b_LegalMutex = f_ValidateGroupMutex(e_GroupType, b_GroupMutex)
                If b_GroupMutex <> b_LegalMutex Then
                    b_GroupMutex = b_LegalMutex
                    b_ReturnValue = False
                End If

                e_LegalBehaviour = f_ValidateGroupBehaviour(e_Behaviour, b_GroupMutex, e_GroupType)
                If e_LegalBehaviour <> e_Behaviour Then
                    e_Behaviour = e_LegalBehaviour
                    b_ReturnValue = False
                End If

                'CAREFUL!!! Resizing the v_GroupEntries table may cause 
                'interior objects in subroutines using a reference array
                'to be lost at reizing if the calling sub passed the 
                'reference array by reference using ByRef.
                ReDim Preserve v_Groups(i_Groups)
                i_GroupIndex = i_Groups
                i_Groups = i_Groups + 1

                v_Groups(i_GroupIndex).i_MarkerCount = 0
                v_Groups(i_GroupIndex).m_Group = m_Group
                v_Groups(i_GroupIndex).e_GroupType = e_GroupType
                v_Groups(i_GroupIndex).s_GroupName = s_GroupName
                v_Groups(i_GroupIndex).b_GroupMutex = b_GroupMutex
                v_Groups(i_GroupIndex).e_Behaviour = e_Behaviour
                v_Groups(i_GroupIndex).b_SortMarkers = False
                v_Groups(i_GroupIndex).e_Disposition = enumGroupEntryDisposition.ged_Unresolved
                v_Groups(i_GroupIndex).b_Updated = False
            End If

        End If

        Return b_ReturnValue
    End Function

    ''' <summary>
    ''' Builds a readable listing of a group table, one line per row with type, name, marker count,
    ''' mutex, behaviour and disposition.
    ''' </summary>
    Private Function f_DumpGroupTable(ByRef i_Groups As Integer, ByRef v_Groups() As structGroupEntry, ByVal s_Caption As String) As String
        Dim i_Indexer As Integer

        f_DumpGroupTable = f_Format("%n%%1% Group(s) from %2%", i_Groups.ToString, s_Caption, "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        For i_Indexer = 0 To i_Groups - 1
            f_DumpGroupTable = f_DumpGroupTable & f_Format("%n%  %1%.  Type=%2%  Name=<%3%>  MarkerCount=%4%  Mutex=%5%  Behaviour=<%6%>  Disposition=%7%", i_Indexer.ToString, f_GroupTypeToString(v_Groups(i_Indexer).e_GroupType), v_Groups(i_Indexer).s_GroupName, v_Groups(i_Indexer).i_MarkerCount.ToString, v_Groups(i_Indexer).b_GroupMutex.ToString, f_BehaviourToString(v_Groups(i_Indexer).e_Behaviour), v_Groups(i_Indexer).e_Disposition.ToString, "%8%", "%9%")
        Next

    End Function
#End Region
#Region " *** Marker Table Operations *** "
    ''' <summary>
    ''' Same pattern as p_ClearGroupTable, for marker rows and their legend topics.
    ''' </summary>
    Private Sub p_ClearMarkerTable(ByRef i_Markers As Integer, ByRef v_Markers() As structMarkerEntry)
        Dim i_Indexer As Integer

        For i_Indexer = 0 To i_Markers - 1
            v_Markers(i_Indexer).m_LegendTopic = Nothing
        Next
        v_Markers = Nothing
        i_Markers = 0
    End Sub

    ''' <summary>
    ''' Forward search with the same cursor rules as f_FindGroupEntry. Name and value comparisons
    ''' ignore case by default; a negative group index, empty name or empty value disables that
    ''' filter.
    ''' </summary>
    Private Function f_FindMarkerEntry(ByRef i_Markers As Integer, ByRef v_Markers() As structMarkerEntry, ByRef i_MarkerIndex As Integer, Optional ByVal e_EntryStatus As enumMarkerEntryStatus = enumMarkerEntryStatus.mes_Any, Optional ByVal i_GroupIndex As Integer = -1, Optional ByVal b_IgnoreCase As Boolean = True, Optional ByVal s_MarkerName As String = "", Optional ByVal s_MarkerValue As String = "") As Boolean
        Dim i_FirstMarker As Integer
        Dim i_Marker As Integer
        Dim b_Match As Boolean

        f_FindMarkerEntry = False
        If i_MarkerIndex < 0 Then
            i_MarkerIndex = -1
        End If
        i_FirstMarker = i_MarkerIndex + 1

        For i_Marker = i_FirstMarker To i_Markers - 1

            b_Match = True
            If b_Match Then
                If e_EntryStatus <> enumMarkerEntryStatus.mes_Any Then
                    b_Match = (v_Markers(i_Marker).e_EntryStatus = e_EntryStatus)
                End If
            End If

            If b_Match Then
                If i_GroupIndex >= 0 Then
                    b_Match = (v_Markers(i_Marker).i_GroupIndex = i_GroupIndex)
                End If
            End If

            If b_Match Then
                If s_MarkerName.Length > 0 Then
                    b_Match = (String.Compare(v_Markers(i_Marker).s_MarkerName, s_MarkerName, b_IgnoreCase) = 0)
                End If
            End If

            If b_Match Then
                If s_MarkerValue.Length > 0 Then
                    b_Match = (String.Compare(v_Markers(i_Marker).s_MarkerValue, s_MarkerValue, b_IgnoreCase) = 0)
                End If
            End If

            If b_Match Then
                i_MarkerIndex = i_Marker
                f_FindMarkerEntry = True
                Exit For
            End If

        Next
    End Function

    ''' <summary>
    ''' Appends a marker row unless its name exceeds the limit, which is an error, or a valid row in
    ''' a group of the same normalised type already holds the same value, which is a warning.
    ''' Provisional rows are not searched, so they may share values until
    ''' f_ResolveProvisionalMarkers runs. On success the group's marker count is raised and True
    ''' returned.
    ''' </summary>
    Private Function f_CreateMarkerEntry(ByVal m_MarkerTopic As MM.Topic, ByRef i_Markers As Integer, ByRef v_Markers() As structMarkerEntry, ByRef i_MarkerIndex As Integer, ByVal e_EntryStatus As enumMarkerEntryStatus, ByRef v_Groups() As structGroupEntry, ByVal i_GroupIndex As Integer, ByVal m_LegendTopic As MM.Topic, ByVal s_MarkerName As String, ByVal s_MarkerValue As String, ByVal e_IconType As MM.MmIconType) As Boolean
        Dim b_Status As Boolean = True

        Dim b_ReturnValue As Boolean = False

        If b_Status Then
            If s_MarkerName.Length > N_MaxMarkerNameLength Then
                p_AppendError(f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Err_MarkerNameLength, s_MarkerName, N_MaxMarkerNameLength.ToString, "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), m_MarkerTopic)
                b_Status = False
            End If
        End If

        If b_Status Then
            'Disallow duplicate entries of any type
            i_MarkerIndex = -1

            Do While f_FindMarkerEntry(i_Markers, v_Markers, i_MarkerIndex, enumMarkerEntryStatus.mes_Valid, , True, "", s_MarkerValue)
                ' Example: a tag group marker Done clashes with a valid done already in a text
                ' label group, since both types normalise to text label and values are compared
                ' ignoring case.
                If f_NormaliseGroupType(v_Groups(v_Markers(i_MarkerIndex).i_GroupIndex).e_GroupType) = f_NormaliseGroupType(v_Groups(i_GroupIndex).e_GroupType) Then
                    p_AppendWarning(f_Format(My.Resources.MmPowerMarkersAddin.T_AL_Err_MarkerDuplicate, f_GroupTypeToString(v_Groups(i_GroupIndex).e_GroupType), s_MarkerName, "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), m_MarkerTopic)
                    b_Status = False
                End If
            Loop
        End If

        If b_Status Then

            ReDim Preserve v_Markers(i_Markers)
            i_MarkerIndex = i_Markers
            i_Markers = i_Markers + 1

            v_Markers(i_MarkerIndex).e_EntryStatus = e_EntryStatus
            v_Markers(i_MarkerIndex).m_LegendTopic = m_LegendTopic
            v_Markers(i_MarkerIndex).s_MarkerName = s_MarkerName
            v_Markers(i_MarkerIndex).s_MarkerValue = s_MarkerValue
            v_Markers(i_MarkerIndex).e_IconType = e_IconType
            v_Markers(i_MarkerIndex).i_GroupIndex = i_GroupIndex
            v_Markers(i_MarkerIndex).b_Updated = False
            v_Groups(i_GroupIndex).i_MarkerCount = v_Groups(i_GroupIndex).i_MarkerCount + 1
            b_ReturnValue = True
        End If

        Return b_ReturnValue
    End Function

    ''' <summary>
    ''' Tag and category become text label and icon becomes custom icon, so old and new forms of a
    ''' group type compare as one.
    ''' </summary>
    Private Function f_NormaliseGroupType(ByVal e_GroupType As MM.MmMapMarkerGroupType) As MM.MmMapMarkerGroupType

        Select Case e_GroupType
            Case MM.MmMapMarkerGroupType.mgt_TagGroup
                'Convert to the new group type:
                Return (MM.MmMapMarkerGroupType.mgt_TextLabelGroup)

            Case MM.MmMapMarkerGroupType.mgt_IconGroup
                'Convert to the new group type:
                Return (MM.MmMapMarkerGroupType.mgt_CustomIconGroup)

            Case MM.MmMapMarkerGroupType.mgt_CategoryGroup
                'Convert to the new group type:
                Return (MM.MmMapMarkerGroupType.mgt_TextLabelGroup)

            Case Else
                'Continue through without making any changes:
                Return (e_GroupType)
        End Select


    End Function

    ''' <summary>
    ''' Builds a readable listing of a marker table, one line per row with status, group index,
    ''' name, value and icon type.
    ''' </summary>
    Private Function f_DumpMarkerTable(ByRef i_Markers As Integer, ByRef v_Markers() As structMarkerEntry, ByVal s_Caption As String) As String
        Dim i_Indexer As Integer

        f_DumpMarkerTable = f_Format("%n%%1% Marker(s) from %2%", i_Markers.ToString, s_Caption, "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        For i_Indexer = 0 To i_Markers - 1
            f_DumpMarkerTable = f_DumpMarkerTable & f_Format("%n%  %1%.  EntryStatus=%2%  GroupIndex=%3%  MarkerName=<%4%>  MarkerValue=%5%  IconType=%6%", i_Indexer.ToString, v_Markers(i_Indexer).e_EntryStatus.ToString, v_Markers(i_Indexer).i_GroupIndex.ToString, v_Markers(i_Indexer).s_MarkerName, v_Markers(i_Indexer).s_MarkerValue, v_Markers(i_Indexer).e_IconType.ToString, "%7%", "%8%", "%9%")
        Next

    End Function
#End Region
#Region " *** Error Handling *** "
    ''' <summary>
    ''' Records an error once: a message already contained in the collected text, even inside a
    ''' longer one, is skipped and not counted. A given topic becomes m__ErrorTopic, which
    ''' p_LoadActiveLegends may select.
    ''' </summary>
    Private Sub p_AppendError(ByVal s_Error As String, Optional ByVal m_Topic As MM.Topic = Nothing)
        If Not s__Errors.Contains(s_Error) Then
            i__Errors = i__Errors + 1
            If s__Errors.Length > 0 Then
                s__Errors = s__Errors & f_Format("%n%%1%", s_Error, "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
            Else
                s__Errors = s__Errors & f_Format("%1%", s_Error, "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
            End If
            If Not m_Topic Is Nothing Then
                m__ErrorTopic = m_Topic
            End If
        End If
    End Sub

    ''' <summary>
    ''' Errors exist whenever the collected text is non-empty; i__Errors is not consulted.
    ''' </summary>
    Private Function f_HasErrors() As Boolean
        f_HasErrors = (s__Errors.Length > 0)
    End Function

    ''' <summary>
    ''' Same deduplication as p_AppendError, without a count or error topic.
    ''' </summary>
    Private Sub p_AppendWarning(ByVal s_Warning As String, Optional ByVal m_Topic As MM.Topic = Nothing)
        If Not s__Warnings.Contains(s_Warning) Then
            If s__Warnings.Length > 0 Then
                s__Warnings = s__Warnings & f_Format("%n%%1%", s_Warning, "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
            Else
                s__Warnings = s__Warnings & f_Format("%1%", s_Warning, "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
            End If
        End If
    End Sub

    Private Function f_HasWarnings() As Boolean
        f_HasWarnings = (s__Warnings.Length > 0)
    End Function
#End Region
#End Region
#End Region

End Class
