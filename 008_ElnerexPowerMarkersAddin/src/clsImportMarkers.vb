' Collects the markers that a mind map document's topics already use and adds the ones the user
' approves to the document's marker groups. It looks at task resources and categories, text
' labels, colors that are set explicitly, and priority, percent-complete, stock and custom icons.
' ImportMarkers runs three steps over the shared o__ImportList array. f_LoadImportList scans each
' topic into a de-duplicated list through p_AddToImportList. f_GetImportPermissions marks entries
' the groups already hold and asks the user about the rest through one reused dialog, and
' p_ImportMarkers then writes every entry left at imp_Import, with the two counters carrying the
' outcome to the read-only properties.
#Region "Imports Statements"

Imports Elnerex.PowerMarkersAddin.clsImportMarkers
Imports Elnerex.MindManager.Interop

#End Region


''' <summary>
''' Keeps one run's state between calls: the list and both counters are rebuilt by each
''' ImportMarkers call, so the properties reflect only the latest run, while the dialog lives from
''' construction until Destroy.
''' </summary>
Friend Class clsImportMarkers

#Region " Class constructor "

    ''' <summary>
    ''' The import list starts empty and stays so until ImportMarkers loads it.
    ''' </summary>
    Friend Sub New()
        MyBase.New()
        ' One dialog instance serves every prompt of every run; it is loaded with an entry before
        ' each ShowDialog and read back afterwards, and only Destroy disposes it.
        o__frmImportMarker = New frmImportMarker
    End Sub

#End Region 'Class constructor

#Region " Internal method ImportMarkers "

    ''' <summary>
    ''' Returns True when the document yields at least one marker and the permission step leaves a
    ''' non-zero count; markers are written only when at least one was approved. Example: three
    ''' found markers, two already present in the groups and one approved, give True with
    ''' ImportedMarkers = 1. A run where every found marker already exists, or where the user
    ''' cancels, returns False and writes nothing.
    ''' </summary>
    Friend Function ImportMarkers(ByVal m_Document As MindManager.Interop.Document) As Boolean

        Dim l_Return As Boolean = False

        'Reset counters
        i__ImportedMarkers = 0
        ' Both counters must be zero before f_GetImportPermissions runs, because that step only
        ' adds to and subtracts from them.
        i__NonImportedMarkers = 0

        ' The order is required: permissions are decided on the list f_LoadImportList has just
        ' built, and p_ImportMarkers acts on the permissions that step stored in it.
        If f_LoadImportList(m_Document) Then
            If f_GetImportPermissions(m_Document) Then
                ' The write step is skipped when nothing was approved, since
                ' f_GetImportPermissions can return True with only non-importable custom icons
                ' counted.
                If i__ImportedMarkers > 0 Then p_ImportMarkers(m_Document)
                l_Return = True
            End If
        End If

        Return l_Return
    End Function

#End Region 'internal method ImportMarkers

#Region " Internal read-only properties "

    ''' <summary>
    ''' Count of entries approved in the latest run, after subtracting any taken back by a
    ''' skip-group choice; zero after a cancel.
    ''' </summary>
    Friend ReadOnly Property ImportedMarkers() As Integer
        Get
            Return i__ImportedMarkers
        End Get
    End Property

    ''' <summary>
    ''' Count of custom-icon entries that no existing group holds; these are never offered to the
    ''' user. Entries the user declines or skips by group are not counted here, and the count is
    ''' zero after a cancel.
    ''' </summary>
    Friend ReadOnly Property NonImportedMarkers() As Integer
        Get
            Return i__NonImportedMarkers
        End Get
    End Property

#End Region 'Internal read-only properties

#Region " Declarations "

    ''' <summary>
    ''' Per-entry state: imp_None until decided, imp_SkipMarker when the document already has the
    ''' marker, imp_NoImport for unmatched custom icons; otherwise the dialog's answer is stored as
    ''' is, and only imp_Import entries are written.
    ''' </summary>
    Friend Enum enumImportMarkerPermission
        imp_None
        imp_Import
        imp_NoImport
        imp_SkipMarker
        imp_SkipGroup
        imp_Cancel
    End Enum

    ''' <summary>
    ''' One candidate marker. Which fields matter depends on e__GroupType: the name for resources,
    ''' categories and text labels, s__Value and i__Value for priority and percent complete,
    ''' e__IconType with e__StockIcon or s__Value for icons, and i__ARGBValue for colors.
    ''' </summary>
    Friend Structure structImportedMarker
        Dim e__Permission As enumImportMarkerPermission
        Dim e__GroupType As MmMapMarkerGroupType
        Dim s__MarkerName As String
        Dim s__Value As String
        Dim i__Value As Integer
        Dim e__IconType As MmIconType
        Dim e__StockIcon As MmStockIcon
        Dim i__ARGBValue As Integer
    End Structure

    'Member attributes
    Private o__ImportList() As structImportedMarker
    ''' <summary>
    ''' Number of used slots in o__ImportList; every loop is bounded by this count rather than by
    ''' the array, since Erase leaves the array as Nothing.
    ''' </summary>
    Private i__ImportList As Integer = 0
    Private i__ImportedMarkers As Integer = 0
    Private i__NonImportedMarkers As Integer = 0

    'Member objects
    Private o__frmImportMarker As frmImportMarker

#End Region 'Declarations

#Region " Private method f_LoadImportList "

    ''' <summary>
    ''' Rebuilds the candidate list from every topic in m__Document.Range() and returns True if it
    ''' holds at least one entry. One structure, o_Marker, is reused for every add, so fields set
    ''' for an earlier topic stay set. This does no harm only because p_AddToImportList copies just
    ''' the fields that the entry's group type uses.
    ''' </summary>
    Private Function f_LoadImportList(ByVal m__Document As MindManager.Interop.Document) As Boolean
        Dim x As Integer
        Dim o_Icon As MindManager.Interop.Icon
        Dim o_TextLabel As MindManager.Interop.TextLabel
        Dim o_Topic As MindManager.Interop.Topic
        Dim o_Marker As structImportedMarker
        Dim a_Resources() As String
        Dim s__String As String

        ' Starts the reused structure with every field at its default.
        o_Marker = Nothing

        'Clear existing list
        Erase o__ImportList
        ' The list is emptied on every call, so entries never carry over from an earlier run.
        i__ImportList = 0

        'Build list of markers to be imported
        For Each o_Topic In m__Document.Range()
            'Topic resources
            If f_TaskResourcesIsRW(o_Topic.Task) Then
                ' Resources are read only when f_TaskResourcesIsRW allows; the categories below
                ' have no such check.
                s__String = o_Topic.Task.Resources.Trim
                If (s__String.Length > 0) Then
                    s__String = s__String.Replace(";", ",")   'Be forgiving, in case someone used semicolons instead of commas to delimit them
                    ' Example: "alpha; beta,,gamma " is trimmed and becomes "alpha, beta,,gamma",
                    ' then splits into "alpha", " beta", "" and "gamma". That yields three trimmed
                    ' resource entries, with the empty piece dropped by the length test.
                    a_Resources = s__String.Split(",")
                    For x = 0 To UBound(a_Resources)
                        If a_Resources(x).Trim.Length > 0 Then
                            o_Marker.e__GroupType = MmMapMarkerGroupType.mmMapMarkerGroupTypeResource
                            o_Marker.s__MarkerName = a_Resources(x).Trim
                            p_AddToImportList(o_Marker)
                        End If
                    Next x
                End If
            End If

            'Topic categories
            s__String = o_Topic.Task.Categories.Trim
            ' Blank category text adds nothing; the same category on several topics is folded into
            ' one entry by name in p_AddToImportList.
            If (s__String.Length > 0) Then
                s__String = s__String.Replace(";", ",")   'Be forgiving, in case someone used semicolons instead of commas to delimit them
                a_Resources = s__String.Split(",")
                For x = 0 To UBound(a_Resources)
                    If a_Resources(x).Trim.Length > 0 Then
                        o_Marker.e__GroupType = MmMapMarkerGroupType.mmMapMarkerGroupTypeCategory
                        o_Marker.s__MarkerName = a_Resources(x).Trim
                        p_AddToImportList(o_Marker)
                    End If
                Next x
            End If

            'Text labels
            For Each o_TextLabel In o_Topic.TextLabels()
                ' Every text label becomes an entry keyed by its name, so a label used on many
                ' topics gives one entry.
                o_Marker.e__GroupType = MmMapMarkerGroupType.mmMapMarkerGroupTypeTextLabel
                o_Marker.s__MarkerName = o_TextLabel.Name
                p_AddToImportList(o_Marker)
            Next o_TextLabel

            'Fill and text color
            If Not o_Topic.FillColor.IsAutomatic Then
                ' Only explicitly set colors count; the marker name is blanked, and the ARGB value
                ' alone identifies the entry.
                o_Marker.e__GroupType = MmMapMarkerGroupType.mmMapMarkerGroupTypeFillColor
                o_Marker.s__MarkerName = ""
                o_Marker.i__ARGBValue = o_Topic.FillColor.Value
                p_AddToImportList(o_Marker)
            End If
            If Not o_Topic.TextColor.IsAutomatic Then
                o_Marker.e__GroupType = MmMapMarkerGroupType.mmMapMarkerGroupTypeTextColor
                o_Marker.s__MarkerName = ""
                o_Marker.i__ARGBValue = o_Topic.TextColor.Value
                p_AddToImportList(o_Marker)
            End If

            'Topic icons
            For Each o_Icon In o_Topic.Icons()
                ' Icons of any type other than the four handled below add nothing.
                Select Case o_Icon.Type

                    Case MmIconType.mmIconPercentComplete
                        If f_TaskCompleteIsRW(o_Topic.Task) Then    'Don't add as marker if hidden by a Context add-in
                            ' A Complete value of -1 is skipped, so such a topic adds no
                            ' percent-complete entry.
                            If o_Topic.Task.Complete <> -1 Then
                                o_Marker.e__GroupType = MmMapMarkerGroupType.mmMapMarkerGroupTypePercentComplete
                                o_Marker.s__Value = o_Icon.Name
                                ' The icon name is the entry's key for de-duplication and for the
                                ' existence check, while i__Value carries the index that
                                ' p_ImportMarkers turns back with f_IndexToPercentCompleteValue.
                                o_Marker.i__Value = f_PercentCompleteValueToIndex(o_Topic.Task.Complete)
                                o_Marker.s__MarkerName = ""
                                p_AddToImportList(o_Marker)
                            End If
                        End If

                    Case MmIconType.mmIconPriority
                        If f_TaskPriorityIsRW(o_Topic.Task) Then    'Don't add as marker if hidden by a Context add-in
                            ' A priority of mmTaskPriorityUnknown adds no entry; otherwise the
                            ' icon name is the key, and i__Value is the index turned back by
                            ' f_IndexToPriorityEnum at import time.
                            If o_Topic.Task.Priority <> MmTaskPriority.mmTaskPriorityUnknown Then
                                o_Marker.e__GroupType = MmMapMarkerGroupType.mmMapMarkerGroupTypePriority
                                o_Marker.s__Value = o_Icon.Name
                                o_Marker.i__Value = f_PriorityEnumToIndex(o_Topic.Task.Priority)
                                o_Marker.s__MarkerName = ""
                                p_AddToImportList(o_Marker)
                            End If
                        End If

                    Case MmIconType.mmIconStock
                        ' Stock icon entries are keyed by both the stock icon and the icon name.
                        o_Marker.e__GroupType = MmMapMarkerGroupType.mmMapMarkerGroupTypeStockIcon
                        o_Marker.e__IconType = MmIconType.mmIconStock
                        o_Marker.e__StockIcon = o_Icon.StockIcon
                        o_Marker.s__Value = o_Icon.Name
                        o_Marker.s__MarkerName = ""
                        p_AddToImportList(o_Marker)

                    Case MmIconType.mmIconCustom
                        ' Custom icons share the stock icon group type and are told apart by
                        ' e__IconType; their signature in s__Value is their only key.
                        o_Marker.e__GroupType = MmMapMarkerGroupType.mmMapMarkerGroupTypeStockIcon
                        o_Marker.e__IconType = MmIconType.mmIconCustom
                        o_Marker.s__Value = o_Icon.CustomIconSignature
                        o_Marker.s__MarkerName = ""
                        p_AddToImportList(o_Marker)

                End Select
            Next o_Icon
        Next o_Topic

        'Release objects
        If o_TextLabel IsNot Nothing Then o_TextLabel = Nothing
        ' Clearing the loop variables drops this method's references to the last interop objects
        ' visited.
        If o_Icon IsNot Nothing Then o_Icon = Nothing
        If o_Topic IsNot Nothing Then o_Topic = Nothing

        ' An empty document, or one whose topics carry none of the handled markers, returns False,
        ' and ImportMarkers stops there.
        Return (i__ImportList > 0)
    End Function

#End Region 'Private method f_LoadImportList

#Region " Private method p_AddToImportList "
    ''' <summary>
    ''' Appends o_NewMarker unless an entry of the same group type with the same key is already
    ''' present; the structure is only read, never changed. The check is a linear scan over all
    ''' entries, and each append grows the array by one slot with ReDim Preserve. New entries always
    ''' start at imp_None.
    ''' </summary>
    Private Sub p_AddToImportList(ByRef o_NewMarker As structImportedMarker)
        Dim l_Existing As Boolean
        Dim x As Integer

        'Check if marker already exists in list
        For x = 0 To i__ImportList - 1
            ' Reset for each existing entry so that a match must come from that entry alone; with
            ' an empty list the loop body never runs and l_Existing stays False.
            l_Existing = False
            If o__ImportList(x).e__GroupType = o_NewMarker.e__GroupType Then
                Select Case o_NewMarker.e__GroupType
                    ' Priority and percent complete compare the icon name, not i__Value.
                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypePriority, MmMapMarkerGroupType.mmMapMarkerGroupTypePercentComplete
                        l_Existing = (o__ImportList(x).s__Value = o_NewMarker.s__Value)
                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeResource, _
                         MmMapMarkerGroupType.mmMapMarkerGroupTypeCategory, _
                         MmMapMarkerGroupType.mmMapMarkerGroupTypeTextLabel, _
                         MmMapMarkerGroupType.mmMapMarkerGroupTypeTitleText
                        l_Existing = (o__ImportList(x).s__MarkerName = o_NewMarker.s__MarkerName)
                    ' Icons match only with equal icon types. Stock icons also need an equal
                    ' e__StockIcon and an equal name, and custom icons need equal signatures.
                    ' Example: the same stock icon under two different names gives two entries.
                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeStockIcon, MmMapMarkerGroupType.mmMapMarkerGroupTypeFlagIcon
                        If o__ImportList(x).e__IconType = o_NewMarker.e__IconType Then
                            Select Case o_NewMarker.e__IconType
                                Case MmIconType.mmIconStock
                                    If o__ImportList(x).e__StockIcon = o_NewMarker.e__StockIcon Then
                                        l_Existing = (o__ImportList(x).s__Value = o_NewMarker.s__Value)
                                    End If
                                Case MmIconType.mmIconCustom
                                    l_Existing = (o__ImportList(x).s__Value = o_NewMarker.s__Value)
                            End Select
                        End If
                    Case MmMapMarkerGroupType.mmMapMarkerGroupTypeFillColor, MmMapMarkerGroupType.mmMapMarkerGroupTypeTextColor
                        l_Existing = (o__ImportList(x).i__ARGBValue = o_NewMarker.i__ARGBValue)
                    ' Group types not listed here never match, so each such candidate is appended.
                    Case Else    'Transparency markers not supported yet
                End Select
            End If

            If l_Existing Then Exit For
        Next x

        'Add to list if it doesn't exist yet
        If l_Existing = False Then
            ' ReDim Preserve on index i__ImportList grows the array to i__ImportList + 1 slots;
            ' for the first entry it creates a one-slot array.
            ReDim Preserve o__ImportList(i__ImportList)
            ' Only the fields that the group type uses are copied; the rest keep the default
            ' values of the new slot, which keeps stale values in the caller's reused structure
            ' out of the list.
            o__ImportList(i__ImportList).e__Permission = enumImportMarkerPermission.imp_None
            o__ImportList(i__ImportList).e__GroupType = o_NewMarker.e__GroupType
            o__ImportList(i__ImportList).s__MarkerName = o_NewMarker.s__MarkerName
            Select Case o_NewMarker.e__GroupType
                Case MmMapMarkerGroupType.mmMapMarkerGroupTypePriority, MmMapMarkerGroupType.mmMapMarkerGroupTypePercentComplete
                    o__ImportList(i__ImportList).i__Value = o_NewMarker.i__Value
                    o__ImportList(i__ImportList).s__Value = o_NewMarker.s__Value
                Case MmMapMarkerGroupType.mmMapMarkerGroupTypeStockIcon, MmMapMarkerGroupType.mmMapMarkerGroupTypeFlagIcon
                    o__ImportList(i__ImportList).e__IconType = o_NewMarker.e__IconType
                    Select Case o_NewMarker.e__IconType
                        Case MmIconType.mmIconStock
                            o__ImportList(i__ImportList).e__StockIcon = o_NewMarker.e__StockIcon
                            o__ImportList(i__ImportList).s__Value = o_NewMarker.s__Value
                        Case MmIconType.mmIconCustom
                            o__ImportList(i__ImportList).s__Value = o_NewMarker.s__Value
                    End Select
                Case MmMapMarkerGroupType.mmMapMarkerGroupTypeFillColor, MmMapMarkerGroupType.mmMapMarkerGroupTypeTextColor
                    o__ImportList(i__ImportList).i__ARGBValue = o_NewMarker.i__ARGBValue
            End Select
            ' The count advances only after the slot is filled, so i__ImportList always equals the
            ' number of valid entries.
            i__ImportList += 1
        End If
    End Sub
#End Region 'Private method p_AddToImportList

#Region " Private method f_GetImportPermissions "

    ''' <summary>
    ''' Decides each entry's permission and returns True if at least one entry was approved or
    ''' counted as non-importable. Group types are visited in e_GroupTypeOrder order, and within a
    ''' type in list order, so the user is asked group by group. Each entry is first compared with
    ''' the document's existing markers, where a match sets imp_SkipMarker and no prompt is shown.
    ''' Entries still at imp_None go to the dialog.
    ''' </summary>
    Private Function f_GetImportPermissions(ByVal m__Document As MindManager.Interop.Document) As Boolean
        ' Holds the latest dialog answer across both loops; only imp_Cancel in it stops the outer
        ' loop.
        Dim l_Continue As enumImportMarkerPermission = enumImportMarkerPermission.imp_None
        Dim x As Integer
        Dim y As Integer
        Dim e_GroupType As MmMapMarkerGroupType
        Dim o_ExistingGroup As MapMarkerGroup = Nothing

        Dim o_ExistingMarker As MapMarker = Nothing
        Dim o_Group As MapMarkerGroup = Nothing

        'Loop through list of markers to be imported and get permission from user to import each one
        For Each e_GroupType In e_GroupTypeOrder
            For x = 0 To i__ImportList - 1
                ' Only entries of the current type are handled, so each entry is judged once, in
                ' its own type's pass.
                If o__ImportList(x).e__GroupType = e_GroupType Then
                    Select Case o__ImportList(x).e__GroupType
                        ' Priority and percent-complete entries match an existing marker of the
                        ' mandatory group by icon name.
                        Case MmMapMarkerGroupType.mmMapMarkerGroupTypePercentComplete, MmMapMarkerGroupType.mmMapMarkerGroupTypePriority
                            If o__ImportList(x).e__GroupType = MmMapMarkerGroupType.mmMapMarkerGroupTypePriority Then
                                o_Group = m__Document.MapMarkerGroups.GetMandatoryMarkerGroup(MmMapMarkerGroupType.mmMapMarkerGroupTypePriority)
                            Else
                                o_Group = m__Document.MapMarkerGroups.GetMandatoryMarkerGroup(MmMapMarkerGroupType.mmMapMarkerGroupTypePercentComplete)
                            End If
                            ' The first existing marker with the same icon name marks the entry;
                            ' an empty group leaves it at imp_None, and it is then offered to the
                            ' user.
                            For Each o_ExistingMarker In o_Group
                                If o_ExistingMarker.Icon.Name = o__ImportList(x).s__Value Then
                                    o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_SkipMarker
                                    Exit For
                                End If
                            Next o_ExistingMarker
                        ' Resources and categories match an existing marker of their mandatory
                        ' group by label, using VB string equality.
                        Case MmMapMarkerGroupType.mmMapMarkerGroupTypeResource
                            o_Group = m__Document.MapMarkerGroups.GetMandatoryMarkerGroup(MmMapMarkerGroupType.mmMapMarkerGroupTypeResource)
                            For Each o_ExistingMarker In o_Group
                                If o_ExistingMarker.Label = o__ImportList(x).s__MarkerName Then
                                    o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_SkipMarker
                                    Exit For
                                End If
                            Next o_ExistingMarker

                        Case MmMapMarkerGroupType.mmMapMarkerGroupTypeCategory
                            o_Group = m__Document.MapMarkerGroups.GetMandatoryMarkerGroup(MmMapMarkerGroupType.mmMapMarkerGroupTypeCategory)
                            For Each o_ExistingMarker In o_Group
                                If o_ExistingMarker.Label = o__ImportList(x).s__MarkerName Then
                                    o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_SkipMarker
                                    Exit For
                                End If
                            Next o_ExistingMarker

                        ' Text labels are looked up in every group of text label or title text
                        ' type, matching the places p_ImportMarkers may write them to.
                        Case MmMapMarkerGroupType.mmMapMarkerGroupTypeTextLabel, MmMapMarkerGroupType.mmMapMarkerGroupTypeTitleText
                            For Each o_ExistingGroup In m__Document.MapMarkerGroups
                                If o_ExistingGroup.Type = MmMapMarkerGroupType.mmMapMarkerGroupTypeTextLabel Or o_ExistingGroup.Type = MmMapMarkerGroupType.mmMapMarkerGroupTypeTitleText Then
                                    For Each o_ExistingMarker In o_ExistingGroup
                                        If o_ExistingMarker.Label = o__ImportList(x).s__MarkerName Then
                                            o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_SkipMarker
                                            ' The GoTo leaves the inner marker loop directly, and
                                            ' the test at s02 then leaves the group loop.
                                            GoTo s02
                                        End If
                                    Next o_ExistingMarker
                                End If
' Reached both after a jump and after a group is searched without a match; in the second case the
' loop moves on to the next group.
s02:                                If o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_SkipMarker Then Exit For
                            Next o_ExistingGroup

                        ' Stock icons are matched by stock icon alone across flag and stock icon
                        ' groups, ignoring the name that de-duplication also compared.
                        Case MmMapMarkerGroupType.mmMapMarkerGroupTypeStockIcon, MmMapMarkerGroupType.mmMapMarkerGroupTypeFlagIcon
                            If o__ImportList(x).e__IconType = MmIconType.mmIconStock Then
                                For Each o_ExistingGroup In m__Document.MapMarkerGroups
                                    If o_ExistingGroup.Type = MmMapMarkerGroupType.mmMapMarkerGroupTypeFlagIcon Or o_ExistingGroup.Type = MmMapMarkerGroupType.mmMapMarkerGroupTypeStockIcon Then
                                        For Each o_ExistingMarker In o_ExistingGroup
                                            If o_ExistingMarker.Icon.Type = MmIconType.mmIconStock Then
                                                If o_ExistingMarker.Icon.StockIcon = o__ImportList(x).e__StockIcon Then
                                                    o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_SkipMarker
                                                    GoTo s03
                                                End If
                                            End If
                                        Next o_ExistingMarker
                                    End If
s03:                                    If o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_SkipMarker Then Exit For
                                Next o_ExistingGroup
                            ElseIf o__ImportList(x).e__IconType = MmIconType.mmIconCustom Then
                                ' Custom icons are matched by signature in the same flag and stock
                                ' icon groups.
                                For Each o_ExistingGroup In m__Document.MapMarkerGroups
                                    If o_ExistingGroup.Type = MmMapMarkerGroupType.mmMapMarkerGroupTypeFlagIcon Or o_ExistingGroup.Type = MmMapMarkerGroupType.mmMapMarkerGroupTypeStockIcon Then
                                        For Each o_ExistingMarker In o_ExistingGroup
                                            If o_ExistingMarker.Icon.Type = MmIconType.mmIconCustom Then
                                                If o_ExistingMarker.Icon.CustomIconSignature = o__ImportList(x).s__Value Then
                                                    o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_SkipMarker
                                                    GoTo s04
                                                End If
                                            End If
                                        Next o_ExistingMarker
                                    End If
s04:                                    If o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_SkipMarker Then Exit For
                                Next o_ExistingGroup
                                ' An unmatched custom icon is marked imp_NoImport and counted as
                                ' non-imported instead of being offered, so custom icons never
                                ' reach the dialog.
                                If o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_None Then o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_NoImport
                            End If

                        Case MmMapMarkerGroupType.mmMapMarkerGroupTypeFillColor, MmMapMarkerGroupType.mmMapMarkerGroupTypeTextColor
                            If o__ImportList(x).e__GroupType = MmMapMarkerGroupType.mmMapMarkerGroupTypeFillColor Then
                                o_Group = m__Document.MapMarkerGroups.GetMandatoryMarkerGroup(MmMapMarkerGroupType.mmMapMarkerGroupTypeFillColor)
                            Else
                                o_Group = m__Document.MapMarkerGroups.GetMandatoryMarkerGroup(MmMapMarkerGroupType.mmMapMarkerGroupTypeTextColor)
                            End If
                            For Each o_ExistingMarker In o_Group
                                ' Colors match only on the exact same ARGB integer, so a differing
                                ' alpha byte counts as a different color.
                                If o_ExistingMarker.Color.Value = o__ImportList(x).i__ARGBValue Then
                                    o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_SkipMarker
                                    GoTo s05
                                End If
                            Next o_ExistingMarker
                    End Select

' All group branches meet here, and the jump out of the color loop lands here with the permission
' already set.
s05:
                    'Get permission(s) to import a marker
                    Select Case o__ImportList(x).e__Permission
                        ' Only entries set to imp_NoImport above are counted; entries at
                        ' imp_SkipMarker fall to Case Else and count nowhere.
                        Case enumImportMarkerPermission.imp_NoImport
                            i__NonImportedMarkers += 1

                        Case enumImportMarkerPermission.imp_None
                            ' The dialog is modal, so the run waits here until the user closes it.
                            o__frmImportMarker.LoadMarker(o__ImportList(x))
                            o__frmImportMarker.ShowDialog()
                            l_Continue = o__frmImportMarker.Permission
                            o__ImportList(x).e__Permission = l_Continue
                            ' The name left in the dialog replaces the found one, and that name is
                            ' what p_ImportMarkers writes.
                            o__ImportList(x).s__MarkerName = o__frmImportMarker.MarkerName
                            Select Case l_Continue
                                Case enumImportMarkerPermission.imp_Import
                                    i__ImportedMarkers += 1
                                ' Skip group applies to every entry of the current type, including
                                ' ones already approved, whose count is taken back. Example:
                                ' approve two resources, then choose skip group on the third; the
                                ' count drops from 2 to 0, and no resource is imported.
                                Case enumImportMarkerPermission.imp_SkipGroup
                                    For y = 0 To i__ImportList - 1
                                        If o__ImportList(y).e__GroupType = e_GroupType Then
                                            If o__ImportList(y).e__Permission = enumImportMarkerPermission.imp_Import Then i__ImportedMarkers -= 1
                                            o__ImportList(y).e__Permission = enumImportMarkerPermission.imp_SkipGroup
                                        End If
                                    Next y
                                    ' Leaves the entry loop so the rest of this type is not
                                    ' prompted; the outer loop goes on to the next type.
                                    Exit For
                                ' Cancel zeroes both counters, so the function returns False and
                                ' ImportMarkers writes nothing, even though earlier entries still
                                ' hold imp_Import.
                                Case enumImportMarkerPermission.imp_Cancel
                                    i__ImportedMarkers = 0
                                    i__NonImportedMarkers = 0
                                    Exit For
                                Case Else
                            End Select
                        Case Else
                    End Select
                End If
            Next x
            ' Leaves the type loop only after a cancel; any other answer lets the next type be
            ' processed.
            If l_Continue = enumImportMarkerPermission.imp_Cancel Then Exit For
        Next e_GroupType

        'Release objects
        If o_ExistingGroup IsNot Nothing Then o_ExistingGroup = Nothing
        If o_ExistingMarker IsNot Nothing Then o_ExistingMarker = Nothing
        If o_Group IsNot Nothing Then o_Group = Nothing

        ' False when nothing was approved and no custom icon was counted, for example when every
        ' entry already existed, every prompt was declined, or the user cancelled.
        Return (i__ImportedMarkers + i__NonImportedMarkers > 0)
    End Function

#End Region 'Private method f_GetImportPermissions

#Region " Private method p_ImportMarkers "

    ''' <summary>
    ''' Writes every entry at imp_Import to its group, visiting types in e_GroupTypeOrder order.
    ''' Each branch fetches its group only on the first approved entry, so types with no approvals
    ''' never touch the document. Names come from the dialog, and priority and percent-complete
    ''' values are turned back from the stored index.
    ''' </summary>
    Private Sub p_ImportMarkers(ByVal m_Document As MindManager.Interop.Document)
        Dim x As Integer
        ' One Color object is reused for every color marker; its Value is set just before each
        ' add.
        Dim ARGB As Color = New ColorClass
        Dim e_GroupType As MmMapMarkerGroupType
        Dim o_Group As MapMarkerGroup
        Dim o_TempGroup As MapMarkerGroup
        Dim o_Exception1 As Exception
        Dim o_Exception2 As Exception
        Dim l_GroupDelegated As Boolean

        'Import markers (process groups in order of markers)
        For Each e_GroupType In e_GroupTypeOrder
            Select Case e_GroupType

                Case MmMapMarkerGroupType.mmMapMarkerGroupTypePriority
                    ' Reset for each type so that a group fetched for an earlier type is never
                    ' reused.
                    o_Group = Nothing
                    For x = 0 To i__ImportList - 1
                        If o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_Import _
                        And o__ImportList(x).e__GroupType = MmMapMarkerGroupType.mmMapMarkerGroupTypePriority Then
                            If o_Group Is Nothing Then
                                o_Group = m_Document.MapMarkerGroups.GetMandatoryMarkerGroup(MmMapMarkerGroupType.mmMapMarkerGroupTypePriority)
                            End If
                            'Make the new marker
                            o_Group.AddPriorityMarker(o__ImportList(x).s__MarkerName, f_IndexToPriorityEnum(o__ImportList(x).i__Value))
                        End If
                    Next x

                Case MmMapMarkerGroupType.mmMapMarkerGroupTypePercentComplete
                    o_Group = Nothing
                    For x = 0 To i__ImportList - 1
                        If o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_Import _
                        And o__ImportList(x).e__GroupType = MmMapMarkerGroupType.mmMapMarkerGroupTypePercentComplete Then

                            If o_Group Is Nothing Then
                                o_Group = m_Document.MapMarkerGroups.GetMandatoryMarkerGroup(MmMapMarkerGroupType.mmMapMarkerGroupTypePercentComplete)
                            End If
                            'Make the new marker
                            o_Group.AddPercentageCompleteMarker(o__ImportList(x).s__MarkerName, f_IndexToPercentCompleteValue(o__ImportList(x).i__Value))
                        End If
                    Next x

                Case MmMapMarkerGroupType.mmMapMarkerGroupTypeResource
                    o_Group = Nothing
                    For x = 0 To i__ImportList - 1
                        If o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_Import _
                        And o__ImportList(x).e__GroupType = MmMapMarkerGroupType.mmMapMarkerGroupTypeResource Then
                            If o_Group Is Nothing Then
                                o_Group = m_Document.MapMarkerGroups.GetMandatoryMarkerGroup(MmMapMarkerGroupType.mmMapMarkerGroupTypeResource)
                            End If
                            'Make the new marker
                            o_Group.AddResourceMarker(o__ImportList(x).s__MarkerName)
                        End If
                    Next x

                Case MmMapMarkerGroupType.mmMapMarkerGroupTypeCategory
                    o_Group = Nothing
                    For x = 0 To i__ImportList - 1
                        If o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_Import _
                        And o__ImportList(x).e__GroupType = MmMapMarkerGroupType.mmMapMarkerGroupTypeCategory Then
                            If o_Group Is Nothing Then
                                o_Group = m_Document.MapMarkerGroups.GetMandatoryMarkerGroup(MmMapMarkerGroupType.mmMapMarkerGroupTypeCategory)
                            End If
                            'Make the new marker
                            o_Group.AddCategoryMarker(o__ImportList(x).s__MarkerName)
                        End If
                    Next x

                ' Runs for both the text label and title text types, and the filter on e_GroupType
                ' keeps each entry to its own pass; the loader itself only produces text label
                ' entries.
                Case MmMapMarkerGroupType.mmMapMarkerGroupTypeTextLabel, MmMapMarkerGroupType.mmMapMarkerGroupTypeTitleText
                    o_Group = Nothing
                    For x = 0 To i__ImportList - 1
                        If o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_Import _
                        And o__ImportList(x).e__GroupType = e_GroupType Then
                            If o_Group Is Nothing Then

                                'First, see if a user-delegated text label group already exists
                                Try
                                    ' A failure to get a title text group is treated the same as
                                    ' there being none.
                                    o_Group = m_Document.MapMarkerGroups.GetMandatoryMarkerGroup(MmMapMarkerGroupType.mmMapMarkerGroupTypeTitleText)
                                Catch o_Exception1
                                    o_Group = Nothing
                                End Try
                                If o_Group Is Nothing Then
                                    ' Without a title text group, a text label group named by the
                                    ' formatted resource string is used; if several such groups
                                    ' exist, the last one found wins, since the loop never exits
                                    ' early.
                                    For Each o_TempGroup In m_Document.MapMarkerGroups
                                        If o_TempGroup.Type = MmMapMarkerGroupType.mmMapMarkerGroupTypeTextLabel _
                                        AndAlso o_TempGroup.Name = f_Format(My.Resources.MmPowerMarkersAddin.T_frmImportMarker_GeneralTags) Then
                                            o_Group = o_TempGroup
                                        End If
                                    Next o_TempGroup
                                End If

                                'If there is no delegated text label group, create a default one
                                If o_Group Is Nothing Then
                                    ' Only when neither kind of group exists is a new text label
                                    ' group created under the same formatted name, so later
                                    ' lookups find it.
                                    o_Group = m_Document.MapMarkerGroups.AddTextLabelMarkerGroup(f_Format(My.Resources.MmPowerMarkersAddin.T_frmImportMarker_GeneralTags))
                                End If
                            End If

                            If o_Group IsNot Nothing Then
                                Try
                                    'Make the new marker
                                    o_Group.AddTextLabelMarker(o__ImportList(x).s__MarkerName)
                                Catch o_Exception2
                                    'Bypass errors due to, say, another add-in having added it's own overload of this group
                                    p_HandleError("While adding marker to " & o_Group.Type.ToString & " group", "", o_Exception2)
                                    ' The failed marker is logged by p_HandleError and skipped;
                                    ' clearing the group makes the next approved entry run the
                                    ' whole lookup again instead of reusing this group.
                                    o_Group = Nothing    'Probably the wrong group
                                End Try
                            End If
                        End If
                    Next x

                ' Only stock icons are added here, once: their entries carry the stock icon type (the
                ' flag icon type is an entry of e_GroupTypeOrder too). Custom icons never reach imp_Import.
                Case MmMapMarkerGroupType.mmMapMarkerGroupTypeStockIcon
                    o_Group = Nothing
                    For x = 0 To i__ImportList - 1
                        If o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_Import _
                        And (o__ImportList(x).e__GroupType = MmMapMarkerGroupType.mmMapMarkerGroupTypeFlagIcon _
                             Or o__ImportList(x).e__GroupType = MmMapMarkerGroupType.mmMapMarkerGroupTypeStockIcon _
                            ) And o__ImportList(x).e__IconType = MmIconType.mmIconStock Then
                            ' Fetched once for this pass; the read-only handling below depends on
                            ' the type of the group this call returns.
                            If o_Group Is Nothing Then o_Group = m_Document.MapMarkerGroups.GetMandatoryMarkerGroup(MmMapMarkerGroupType.mmMapMarkerGroupTypeStockIcon)

                            'Make the new marker
                            l_GroupDelegated = False
                            ' A read-only flag icon group is opened only for the add and then set
                            ' read-only again, so its read-only state is left as it was found.
                            If o_Group.Type = MmMapMarkerGroupType.mmMapMarkerGroupTypeFlagIcon Then
                                If o_Group.ReadOnly Then
                                    l_GroupDelegated = True
                                    o_Group.ReadOnly = False
                                End If
                            End If
                            o_Group.AddStockIconMarker(o__ImportList(x).s__MarkerName, o__ImportList(x).e__StockIcon)
                            If l_GroupDelegated Then o_Group.ReadOnly = True
                        End If
                    Next x

                Case MmMapMarkerGroupType.mmMapMarkerGroupTypeFillColor
                    o_Group = Nothing
                    For x = 0 To i__ImportList - 1
                        If o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_Import _
                        And o__ImportList(x).e__GroupType = MmMapMarkerGroupType.mmMapMarkerGroupTypeFillColor Then
                            If o_Group Is Nothing Then
                                o_Group = m_Document.MapMarkerGroups.GetMandatoryMarkerGroup(MmMapMarkerGroupType.mmMapMarkerGroupTypeFillColor)
                            End If
                            'Make the new marker
                            ARGB.Value = o__ImportList(x).i__ARGBValue
                            ' The same Color object is passed on every call, so each add sees the
                            ' Value set on the line before it.
                            o_Group.AddFillColorMarker(o__ImportList(x).s__MarkerName, ARGB)
                        End If
                    Next x

                Case MmMapMarkerGroupType.mmMapMarkerGroupTypeTextColor
                    o_Group = Nothing
                    For x = 0 To i__ImportList - 1
                        If o__ImportList(x).e__Permission = enumImportMarkerPermission.imp_Import _
                        And o__ImportList(x).e__GroupType = MmMapMarkerGroupType.mmMapMarkerGroupTypeTextColor Then
                            If o_Group Is Nothing Then
                                o_Group = m_Document.MapMarkerGroups.GetMandatoryMarkerGroup(MmMapMarkerGroupType.mmMapMarkerGroupTypeTextColor)
                            End If
                            'Make the new marker
                            ARGB.Value = o__ImportList(x).i__ARGBValue
                            o_Group.AddTextColorMarker(o__ImportList(x).s__MarkerName, ARGB)
                        End If
                    Next x
                Case Else 'Transparency markers not supported yet
            End Select
        Next e_GroupType

        'Release object references
        If o_Group IsNot Nothing Then o_Group = Nothing
        If o_TempGroup IsNot Nothing Then o_TempGroup = Nothing
        ' Dropping the references ends this method's hold on the interop objects it used.
        If ARGB IsNot Nothing Then ARGB = Nothing
    End Sub

#End Region 'Private method p_ImportMarkers

#Region " Debugging "

    ''' <summary>
    ''' Returns a text listing of the import list for debugging: a header with the entry count, then
    ''' one line per entry with its permission, type, name and both values, each prefixed by
    ''' s_Prefix. The placeholders are filled by f_Format, and colors and icon types are not shown.
    ''' </summary>
    Friend Function Dump(ByVal s_Prefix As String, ByVal b_Extended As Boolean) As String
        Dim s_Return As String = ""
        Dim x As Integer

        s_Return &= f_Format("%1%Marker Import List (%2% items)", s_Prefix, i__ImportList.ToString)
        ' Bounded by i__ImportList, so an empty or erased list gives only the header.
        For x = 0 To i__ImportList - 1
            s_Return &= f_Format("%n%%1%Item #%2%  Permissions=%3%  Type=%4%  MarkerName=%5%  i_Value=%6%  s_Value=%7%", s_Prefix, x.ToString, o__ImportList(x).e__Permission.ToString, o__ImportList(x).e__GroupType.ToString, o__ImportList(x).s__MarkerName, o__ImportList(x).i__Value.ToString, o__ImportList(x).s__Value)
        Next x

        Return s_Return
    End Function

#End Region 'Debugging

#Region " Destructor "

    ''' <summary>
    ''' Disposes the dialog made in the constructor; after this the object can no longer prompt. The
    ''' reference is cleared, so a second call finds Nothing and does nothing.
    ''' </summary>
    Friend Sub Destroy()
        If Not o__frmImportMarker Is Nothing Then
            If Not o__frmImportMarker.IsDisposed Then
                o__frmImportMarker.Destroy()
                ' The dialog's own Destroy runs before Dispose, while the form still exists.
                o__frmImportMarker.Dispose()
            End If
            o__frmImportMarker = Nothing
        End If
    End Sub

#End Region

End Class  'clsImportMarkers
