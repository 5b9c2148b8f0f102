Option Explicit On
Option Strict On

Imports Elnerex.MindManager.Interop

''' <summary>
''' A collection of clsMap objects
''' </summary>
Friend Class clsMaps

    ' The collection of Maps
    Private o__Maps() As clsMap

    ' The number of non-empty entries in the Map collection
    Private i__Count As Integer

    ' The current size of the Map collection. Count <= i_Size
    Private i__Size As Integer

    ' The Map for the present Active Document
    Private o__ActiveMap As clsMap

    ' Destroy the contents of the Maps collection
    Friend Sub Destroy()

        ' Each map is destroyed before its slot is released. Afterwards the collection is empty
        ' with size 0, so f_FirstFree can grow it again from nothing.
        For n As Integer = 0 To i__Size - 1

            If Not o__Maps(n) Is Nothing Then
                o__Maps(n).Destroy()
                o__Maps(n) = Nothing
            End If
        Next

        o__Maps = Nothing
        ' The field is set directly rather than through ActiveMap, so the hot list pane is not
        ' refreshed here.
        o__ActiveMap = Nothing
        i__Size = 0
        i__Count = 0

    End Sub  ' Destroy()

    ' Class constructor
    Friend Sub New()

        i__Count = 0
        i__Size = 0
        o__ActiveMap = Nothing
        o__Maps = Nothing

    End Sub ' Constructor

    ' Do we have an Active Map? {T, F}
    Friend ReadOnly Property HasActiveMap() As Boolean
        Get
            Return Not (o__ActiveMap Is Nothing)
        End Get
    End Property

    ' Do we have a Map for the ActiveDocument, and is it valid? {T, F}
    Friend ReadOnly Property HasValidMap() As Boolean
        Get
            Dim b_Temp As Boolean = False
            ' Without an active map this is False. Otherwise the active map decides.
            If HasActiveMap Then Return ActiveMap.IsValidMap
            Return b_Temp
        End Get
    End Property

    ' The current Active Map. This value can be Nothing.
    Friend Property ActiveMap() As clsMap
        Get
            Return o__ActiveMap
        End Get
        Set(ByVal o_Value As clsMap)
            ' Assigning the same map again does nothing. The hot list pane's menu strip and tree
            ' view refresh only when the reference actually changes, and also when it becomes
            ' Nothing.
            If Not (o_Value Is o__ActiveMap) Then
                o__ActiveMap = o_Value
                Utilities.o_HotListPane.UpdateMenuStrip()
                Utilities.o_HotListPane.UpdateTreeView()
            End If

        End Set
    End Property ' ActiveMap

    ' Handle Activation of a Map.
    Friend Sub ActivateDocument(ByVal m_Document As MindManager.Interop.Document)

        ' This creates a record when the document has none, so activation also registers new
        ' documents.
        Dim o_Map As clsMap = Map(m_Document)     ' The Map at hand
        ' The outgoing map's tree view and progress bar are hidden before switching. Reactivating
        ' the map that is already active leaves its panels visible.
        If Not ActiveMap Is Nothing Then
            If Not (ActiveMap Is o_Map) Then  ' If we have an active Map, and it doesn't equal the new map
                If Not ActiveMap.TreeView Is Nothing Then
                    ActiveMap.TreeView.Visible = False
                End If
                If Not ActiveMap.ProgressBar Is Nothing Then
                    ActiveMap.ProgressBar.Visible = False

                End If
            End If
        End If
        ActiveMap = o_Map
        o_Map = Nothing

    End Sub ' ActivateDocument()

    ' Handle removal of the Active document. This makes sense because we always have one Active document in MindManager
    Friend Sub DeactivateDocument()

        ActiveMap = Nothing

    End Sub

    ' Handle removal of a Map when closing the Map in question
    Friend Sub RemoveDocument(ByVal m_Document As MindManager.Interop.Document)

        ' The active reference is cleared before the record is destroyed. This way the hot list
        ' pane refreshes while no destroyed map is active.
        If HasActiveMap AndAlso m_Document Is o__ActiveMap.Document Then ActiveMap = Nothing
        Dim i_Index As Integer = f_IndexOfDocument(m_Document)
        ' A document with no record, or a Nothing document, is ignored, and the count is left
        ' unchanged.
        If (Not i_Index = N_NoIndex) AndAlso (Not (o__Maps(i_Index) Is Nothing)) Then

            o__Maps(i_Index).Destroy()
            o__Maps(i_Index) = Nothing
            i__Count = i__Count - 1
            If i__Count = 0 Then ActiveMap = Nothing
        End If

    End Sub ' RemoveDocument()

    ' How empty is our array? (e.g., if we populate the first two indices, Count = 2)
    Friend ReadOnly Property Count() As Integer
        Get
            Return i__Count
        End Get
    End Property ' Count

    ' Are we in transition?
    Friend ReadOnly Property ActiveMode() As Boolean
        Get
            Dim b_Temp As Boolean = False
            If HasActiveMap() AndAlso o__ActiveMap.ActiveMode Then
                b_Temp = True
            End If
            Return b_Temp
        End Get
    End Property ' ActiveMode


    ' Get/set the value for Indexing status for the active map
    Friend Property IndexingStatus() As clsMap.enumIndexingStatus
        Get
            ' With no active map the status reads as idle, and the setter below does nothing.
            Dim enum_Status As clsMap.enumIndexingStatus = clsMap.enumIndexingStatus.ixs_Idle
            If HasActiveMap Then enum_Status = ActiveMap.IndexingStatus
            Return enum_Status
        End Get
        Set(ByVal value As clsMap.enumIndexingStatus)

            If HasActiveMap Then ActiveMap.IndexingStatus = value

        End Set
    End Property ' IndexingStatus

    ' Invoke the assertion method for the active map
    Friend Function AssertIndexingStatus() As Boolean

        ' Returns False when there is no active map to assert against.
        Dim b_Result As Boolean = False
        If HasActiveMap Then
            b_Result = ActiveMap.AssertIndexingStatus()
        End If

        Return b_Result

    End Function

    ' If a Map is in AutoMode. This only works properly from a configured Map.
    Friend ReadOnly Property AutoMode() As Boolean
        Get

            Dim b_Result As Boolean = False
            If HasActiveMap Then
                b_Result = o__ActiveMap.AutoMode
            End If
            Return b_Result

        End Get
    End Property

    ' Get/set the current Map("SetFromIndex")
    Friend Property SetFromIndex() As Boolean
        Get
            ' This and the following pass-through properties read False when there is no active
            ' map. Their setters are silently dropped in that case.
            Dim b_Result As Boolean = False
            If HasActiveMap Then
                b_Result = o__ActiveMap.SetFromIndex
            End If
            Return b_Result
        End Get
        Set(ByVal value As Boolean)
            If HasActiveMap Then
                ActiveMap.SetFromIndex = value
            End If
        End Set
    End Property ' /SetFromIndex

    ' Get/set HideCompleted for the active map
    Friend Property HideCompleted() As Boolean
        Get
            Dim b_Result As Boolean = False
            If HasActiveMap Then
                b_Result = o__ActiveMap.HideCompleted
            End If
            Return b_Result
        End Get
        Set(ByVal value As Boolean)
            If HasActiveMap Then
                ActiveMap.HideCompleted = value
            End If
        End Set
    End Property ' HideCompleted

    ' Is the transition complete?
    Friend ReadOnly Property TransitionComplete() As Boolean
        Get
            Dim b_Result As Boolean = False
            If HasActiveMap Then
                b_Result = ActiveMap.TransitionComplete
            End If
            Return b_Result
        End Get
    End Property ' TransitionComplete

    ' Does the Map have a Configuration at hand?
    Friend Property HasConfiguration() As Boolean
        Get
            Dim b_Result As Boolean = False
            If HasActiveMap Then
                b_Result = o__ActiveMap.HasConfiguration
            End If
            Return b_Result
        End Get
        Set(ByVal value As Boolean)
            If HasActiveMap Then
                o__ActiveMap.HasConfiguration = value
            End If
        End Set
    End Property  ' HasConfiguration

    ' Is the configuration stale? 
    Friend Property ConfigIsStale() As Boolean
        Get
            Dim b_Result As Boolean = False
            If HasActiveMap Then
                b_Result = o__ActiveMap.ConfigIsStale
            End If
            Return b_Result
        End Get
        Set(ByVal value As Boolean)
            If HasActiveMap Then
                o__ActiveMap.ConfigIsStale = value
            End If
        End Set
    End Property

    ' Configure this Map in full
    Friend Sub Configure(ByVal e_ConfigMethod As Utilities.enumMapConfigurationMethod, Optional ByVal m_Topic As MindManager.Interop.Topic = Nothing, Optional ByVal i_Index As Integer = -1)
        ' Does nothing without an active map. The optional topic and index are passed through
        ' unchanged.
        If HasActiveMap Then
            o__ActiveMap.Configure(e_ConfigMethod, m_Topic, i_Index)
        End If
    End Sub

    ' Update the Group-based Legends
    Friend Sub UpdateGroupLegends()
        If HasActiveMap Then
            o__ActiveMap.UpdateGroupLegends()
        End If
    End Sub

    ' Given a document, return its Map object, creating one if needed
    Friend Function Map(ByVal m_Document As MindManager.Interop.Document) As clsMap

        Dim i_Index As Integer = f_IndexOfDocument(m_Document)
        ' -9999 is the "not found" sentinel used by every lookup in this class. Any caller that
        ' compares against it must use the same value.
        If i_Index = N_NoIndex Then
            ' For the given Map, either increment the Count or append
            i_Index = f_FirstFree(m_Document)
        End If
        Map = o__Maps(i_Index)

    End Function ' Map

    ' For the given Map, either increment the Count or append
    Private Function f_FirstFree(ByVal m_Document As MindManager.Interop.Document) As Integer

        ' Functional variables
        Dim i_FirstFree As Integer = -1  ' First free slot
        Dim n As Integer

        ' First loop over the array looking for early escape code
        For n = 0 To i__Size - 1
            ' Slots emptied by RemoveDocument are reused before the array grows. The array never
            ' shrinks, so i__Size only drops in Destroy.
            If o__Maps(n) Is Nothing Then
                i_FirstFree = n
                Exit For
            End If
        Next n
        '  If the array is full, then we need to expand it first to encompass at least one extra slot
        '  Otherwise, increment the count
        If i_FirstFree < 0 Then
            ' No empty slot was found, so the array grows by exactly one. ReDim Preserve sets the
            ' upper bound, not the length: with 3 full slots this gives index 3 and a 4-element
            ' array, so i__Size becomes 4.
            i_FirstFree = i__Size ' What will be the offset (If i_Size = 0, then 0, else 1-based array size)
            ' Expand the array. We had better know exactly what we are doing or we could waste a lot of time
            ReDim Preserve o__Maps(i_FirstFree)
            ' Update our I_Size value to reflect the array adjustment
            i__Size = i__Size + 1
        End If
        ' Add the entry at the offset we determined
        o__Maps(i_FirstFree) = New clsMap(m_Document, i_FirstFree)

        ' i__Count counts only non-Nothing slots, so it can be less than i__Size when there are
        ' holes.
        i__Count = i__Count + 1

        Return i_FirstFree
    End Function   ' f_FirstFree()


    ''' <summary>
    ''' Compares by reference against the stored map objects. A Nothing argument gives False.
    ''' </summary>
    Friend Function ContainsMap(ByVal o_Map As clsMap) As Boolean

        Return Not f_IndexOfMap(o_Map) = N_NoIndex

    End Function

    ' Does the Map collection contain the given Document? {T, F}
    Friend Function ContainsDocument(ByVal m_Document As MindManager.Interop.Document) As Boolean

        Return Not f_IndexOfDocument(m_Document) = N_NoIndex

    End Function


    ' Return the index for the first Map that has  m_Document
    Private Function f_IndexOfDocument(ByVal m_Document As MindManager.Interop.Document) As Integer

        Dim i_Result As Integer = N_NoIndex  ' If arg = Nothing, return immediately
        ' Initialize the result
        If Not m_Document Is Nothing Then
            Dim n As Integer

            For n = 0 To i__Size - 1
                ' Documents are matched by reference, and the first match wins.
                If Not (o__Maps(n) Is Nothing) AndAlso o__Maps(n).Document Is m_Document Then
                    i_Result = n
                    Exit For
                End If
            Next n
        End If
        Return i_Result

    End Function  ' f_IndexOfDocument()

    ' Return the index of a given Map object
    Private Function f_IndexOfMap(ByVal o_Map As clsMap) As Integer

        Dim i_Result As Integer = N_NoIndex
        If Not o_Map Is Nothing Then
            Dim n As Integer

            For n = 0 To i__Size - 1
                If (Not o__Maps(n) Is Nothing) AndAlso o__Maps(n) Is o_Map Then
                    i_Result = n
                    Exit For
                End If
            Next n
        End If
        Return i_Result

    End Function  ' f_IndexOfMap()

    ' Load a Map for every open Document
    Friend Sub Load()

        For Each m_Document As Document In Utilities.m_MindManager.Documents
            ' Only the active document goes through ActivateDocument, so ActiveMap is set after
            ' startup. Every other document just gets a record.
            If m_Document Is Utilities.m_MindManager.ActiveDocument Then
                ActivateDocument(m_Document) ' Add this code to ensure the Active Document's Map after startup is set correctly
            Else
                Map(m_Document)
            End If
        Next m_Document

    End Sub

    Friend Function Dump(ByVal s_Prefix As String, ByVal b_Extended As Boolean) As String

        Const s_Format As String = "%1% clsMaps[] contains %2% maps%3%"
        Const s_SubFormat As String = "%n%%1%"
        Dim s_SubMap As String = ""

        ' Per-map detail is added only when extended output is requested and at least one map
        ' exists. Only non-empty slots are dumped.
        If b_Extended And Me.i__Count > 0 Then
            For n As Integer = 0 To i__Size - 1
                If Not Me.o__Maps(n) Is Nothing Then
                    s_SubMap = s_SubMap & Utilities.f_Format(s_SubFormat, Me.o__Maps(n).Dump(s_Prefix, b_Extended))
                End If
            Next n
        Else
            s_SubMap = ""
        End If
        ' The reported count is the number of non-empty slots, not the array size.
        Return Utilities.f_Format(s_Format, s_Prefix, Me.i__Count.ToString, s_SubMap)

    End Function

End Class   ' Class clsMaps
