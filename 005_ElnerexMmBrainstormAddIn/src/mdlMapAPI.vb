' Wraps the MindManager interop objects behind small MAMap/MATopic structures so the add-in can
' read and edit the active map without touching interop types directly. setMMapp must run first
' and stores the application and task pane; the path helpers return an empty string until it has.
' MAGetCurrentMap, MAGetCentralTopic and MAStartUndo refresh the shared currentmap, which the
' selection helpers, MAIsEditable and MAEndUndo then read, so one of them must run before those.
' Topic search writes its match into the shared foundtopic, and the icon-setting paths first
' ensure the add-in's marker group and its three stock-icon markers exist in the document.
Imports Elnerex.MindManager.Interop
Module mdlMapAPI
    ''' <summary>
    ''' Value-type wrapper holding one document reference; copying the structure copies the
    ''' reference, so all copies point at the same map.
    ''' </summary>
    Structure MAMap
        Dim map As Document
    End Structure
    ''' <summary>
    ''' Value-type wrapper holding one topic reference; a default instance holds Nothing, which
    ''' MAIsTopic reports as not a topic.
    ''' </summary>
    Structure MATopic
        Dim topic As Topic
    End Structure

    Private mmapp As Application = Nothing ' Provides a handle to the MindManager application
    Private mmtaskpane As TaskPane = Nothing  ' The MindManager Task Pane for this add-in


    Private currentmap As MAMap
    ''' <summary>
    ''' Set by MAGetCentralTopic and used by MAFindTopic as the search root when the given start
    ''' topic is not a topic.
    ''' </summary>
    Private centraltopic As MATopic
    ''' <summary>
    ''' Result slot for the recursive findtopic; it is Nothing after a search that matched nothing.
    ''' </summary>
    Private foundtopic As Topic
    ''' <summary>
    ''' Transaction opened by MAStartUndo and committed by MAEndUndo, so calls must come in that
    ''' order.
    ''' </summary>
    Private undotransaction As Transaction

    Public deckchanged As Boolean = False

    '
    '  --- MindMap API ---
    '
    Public Sub setMMapp(ByVal mmappobj As Application, ByVal taskpane As TaskPane)
        mmapp = mmappobj
        mmtaskpane = taskpane
        currentmap.map = Nothing
        centraltopic.topic = Nothing
        foundtopic = Nothing
    End Sub
    Public Sub MAShowGui()
        mmtaskpane.TabVisible = True
    End Sub


    ''' <summary>
    ''' Builds &lt;local data&gt;\BrainstormingAddIn\filename, creating the folder on the way;
    ''' returns "" when no application handle is set.
    ''' </summary>
    Public Function MAGetLocalDataPath(ByVal filename As String) As String
        MAGetLocalDataPath = ""
        If Not IsNothing(mmapp) Then
            MAGetLocalDataPath = mmapp.GetPath(MmDirectory.mmDirLocalData)
            MAGetLocalDataPath = System.IO.Path.Combine(MAGetLocalDataPath, "BrainstormingAddIn")
            ' Dir with default attributes matches files rather than folders, so this branch can
            ' run even when the folder exists; CreateDirectory has no effect on an existing
            ' folder.
            If Dir(MAGetLocalDataPath) = "" Then
                System.IO.Directory.CreateDirectory(MAGetLocalDataPath)
            End If
            MAGetLocalDataPath = System.IO.Path.Combine(MAGetLocalDataPath, filename)
        End If
    End Function
    Public Function MAGetAppPath(ByVal filename As String) As String
        MAGetAppPath = ""
        If Not IsNothing(mmapp) Then
            MAGetAppPath = mmapp.GetPath(MmDirectory.mmDirApplication)
            MAGetAppPath = System.IO.Path.Combine(MAGetAppPath, "BrainstormingAddIn")
            MAGetAppPath = System.IO.Path.Combine(MAGetAppPath, filename)
        End If
    End Function
    Public Function MAGetImagePath(ByVal filename As String) As String
        MAGetImagePath = ""
        If Not IsNothing(mmapp) Then
            MAGetImagePath = mmapp.GetPath(MmDirectory.mmDirApplication)
            MAGetImagePath = System.IO.Path.Combine(MAGetImagePath, "BrainstormingAddIn")
            MAGetImagePath = System.IO.Path.Combine(MAGetImagePath, filename)
        End If
    End Function
    ''' <summary>
    ''' Same base as MAGetAppPath with one more folder, e.g. "x.png" gives
    ''' &lt;app&gt;\BrainstormingAddIn\BrainstormCardImages\x.png.
    ''' </summary>
    Public Function MAGetCardImagePath(ByVal filename As String) As String
        MAGetCardImagePath = ""
        If Not IsNothing(mmapp) Then
            MAGetCardImagePath = mmapp.GetPath(MmDirectory.mmDirApplication)
            MAGetCardImagePath = System.IO.Path.Combine(MAGetCardImagePath, "BrainstormingAddIn")
            MAGetCardImagePath = System.IO.Path.Combine(MAGetCardImagePath, "BrainstormCardImages")
            MAGetCardImagePath = System.IO.Path.Combine(MAGetCardImagePath, filename)
        End If
    End Function
    Public Function MAFileExists(ByVal filename As String) As Boolean
        MAFileExists = False
        If Dir(filename) <> "" Then MAFileExists = True
    End Function
    ''' <summary>
    ''' Re-reads the active document on every call and stores it in the shared currentmap before
    ''' returning a copy.
    ''' </summary>
    Public Function MAGetCurrentMap() As MAMap
        currentmap.map = Nothing
        currentmap.map = mmapp.ActiveDocument
        MAGetCurrentMap = currentmap
    End Function
    ''' <summary>
    ''' Reads the cached map without refreshing it, so it reflects the last MAGetCurrentMap call and
    ''' returns False when no map is cached.
    ''' </summary>
    Public Function MAIsEditable() As Boolean
        MAIsEditable = False
        If Not IsNothing(currentmap.map) Then MAIsEditable = currentmap.map.IsEditable
    End Function
    ''' <summary>
    ''' Refreshes currentmap and caches the visible central topic for later MAFindTopic calls; a
    ''' NullReferenceException follows when no document is active.
    ''' </summary>
    Public Function MAGetCentralTopic() As MATopic
        centraltopic.topic = Nothing
        currentmap = Nothing
        currentmap = MAGetCurrentMap()
        centraltopic.topic = currentmap.map.VisibleCentralTopic
        MAGetCentralTopic = centraltopic
    End Function
    Public Sub MAClearTopic(ByRef topic As MATopic)
        topic.topic = Nothing
    End Sub
    ''' <summary>
    ''' True only for a non-Nothing topic that is central, main, sub, floating or callout.
    ''' </summary>
    Public Function MAIsTopic(ByVal topic As MATopic) As Boolean
        MAIsTopic = False
        If Not (IsNothing(topic.topic)) Then
            If topic.topic.IsCentralTopic Or topic.topic.IsMainTopic Or topic.topic.IsSubTopic Or _
            topic.topic.IsFloatingTopic Or topic.topic.IsCalloutTopic Then MAIsTopic = True
        End If
    End Function
    ''' <summary>
    ''' Searches the start topic and its whole subtree depth-first for a topic whose text equals
    ''' searchtext exactly; the result holds Nothing when nothing matches.
    ''' </summary>
    Public Function MAFindTopic(ByVal starttopic As MATopic, ByVal searchtext As String) As MATopic
        MAFindTopic.topic = Nothing
        If MAIsTopic(starttopic) Then
            findtopic(starttopic.topic, searchtext)
        Else
            findtopic(centraltopic.topic, searchtext)
        End If
        MAFindTopic.topic = foundtopic
    End Function
    ''' <summary>
    ''' Returns a default MATopic (Nothing inside) when the parent is not a topic; the note is
    ''' written and committed only when non-empty.
    ''' </summary>
    Public Function MAAddSubTopic(ByVal addtotopic As MATopic, ByVal text As String, Optional ByVal note As String = "") As MATopic
        If MAIsTopic(addtotopic) Then
            MAAddSubTopic.topic = addtotopic.topic.AddSubTopic(text)
            If note <> "" Then
                MAAddSubTopic.topic.Notes.Text = note
                MAAddSubTopic.topic.Notes.Commit()
            End If
        End If
    End Function
    Public Function MAAddBitmapTopic(ByVal addtotopic As MATopic, ByVal bitmap As System.Drawing.Bitmap) As MATopic
        ' The image goes through a fixed temporary file, so each call overwrites the one before.
        Dim imagefile As String = MAGetLocalDataPath("tmpimage.bmp")
        bitmap.Save(imagefile)
        If MAIsTopic(addtotopic) Then
            MAAddBitmapTopic.topic = addtotopic.topic.AddSubTopic("")
            MAAddBitmapTopic.topic.CreateImage(imagefile)
        End If
    End Function
    ''' <summary>
    ''' Returns the existing topic when any topic in the parent's subtree, or the parent itself,
    ''' already has this text; otherwise adds a new subtopic.
    ''' </summary>
    Public Function MAAddUniqueTopic(ByVal addtotopic As MATopic, ByVal topictext As String, Optional ByVal topicnote As String = "") As MATopic
        MAAddUniqueTopic = MAFindTopic(addtotopic, topictext)
        If Not MAIsTopic(MAAddUniqueTopic) Then MAAddUniqueTopic = MAAddSubTopic(addtotopic, topictext, topicnote)
    End Function
    ''' <summary>
    ''' notearr is read at the same index as strarr, so it needs at least as many entries; a string
    ''' already present is skipped without changing its note.
    ''' </summary>
    Public Sub MAAddSubTopics(ByVal topic As MATopic, ByVal strarr() As String, ByVal notearr() As String)
        Dim i As Integer = 0
        Dim str As String
        For Each str In strarr
            MAAddUniqueTopic(topic, str, notearr(i))
            i = i + 1
        Next
    End Sub
    ''' <summary>
    ''' Refreshes currentmap and starts a named transaction on it; nothing is started when no
    ''' document is active.
    ''' </summary>
    Public Sub MAStartUndo(ByVal undotext As String)
        MAGetCurrentMap()
        If Not IsNothing(currentmap.map) Then
            undotransaction = currentmap.map.NewTransaction(undotext)
            undotransaction.Start()
        End If
    End Sub
    Public Sub MAEndUndo()
        If Not IsNothing(currentmap.map) Then
            undotransaction.Commit()
        End If
    End Sub

    ''' <summary>
    ''' Finds or creates the icon marker group named by the connectName resource, then ensures its
    ''' question, light-bulb and target markers; True only when the group exists and all three icon
    ''' checks succeed.
    ''' </summary>
    Private Function f_AssertMarkerGroup(ByVal m_Doc As Document) As Boolean
        Dim s_MarkerGroupName As String = My.Resources.connectName
        Dim m_New As MapMarkerGroup = Nothing
        Dim m_Old As MapMarkerGroup = Nothing

        f_AssertMarkerGroup = False

        For Each m_Old In m_Doc.MapMarkerGroups
            Select Case m_Old.Type
                Case MmMapMarkerGroupType.mmGroupIcon
                    If m_Old.Name = s_MarkerGroupName Then
                        m_New = m_Old
                        Exit For
                    End If
            End Select
        Next

        ' The group is created only when no icon group with this name was found; a failure while
        ' creating it leaves m_New as Nothing and the function returns False.
        If m_New Is Nothing Then
            Try
                m_New = m_Doc.MapMarkerGroups.AddIconMarkerGroup(s_MarkerGroupName)
                'Prevents the marker group from deleting it's markers when 
                'the user selects a marker on the same topic within that marker group
                m_New.MutuallyExclusive = False

            Catch ex As Exception
                m_New = Nothing
            End Try
        End If
        If Not m_New Is Nothing Then
            ' The checks run in order and each runs only if the one before succeeded.
            If (f_AssertStockIcon(m_Doc, m_New, MmStockIcon.mmStockIconQuestion, My.Resources.frmChallengesTitle)) Then
                If (f_AssertStockIcon(m_Doc, m_New, MmStockIcon.mmStockIconLightBulb, My.Resources.frmEnterIdeasTitle)) Then
                    If (f_AssertStockIcon(m_Doc, m_New, MmStockIcon.mmStockIconTarget, My.Resources.btnFocusOnSelectedChallenge)) Then
                        f_AssertMarkerGroup = True
                    End If
                End If
            End If
        End If

        m_Old = Nothing
        m_New = Nothing
    End Function

    ''' <summary>
    ''' Looks through priority and icon marker groups for a stock marker with this icon. A match in
    ''' a priority group is deleted and recreated in the add-in's group with s_Label; a match in any
    ''' icon group counts as success without adding. Any exception yields False.
    ''' </summary>
    Private Function f_AssertStockIcon(ByVal m_Doc As Document, ByVal m_BSGroup As MapMarkerGroup, _
                                    ByVal e_StockIcon As MmStockIcon, ByVal s_Label As String) As Boolean
        Dim m_Marker As MapMarker = Nothing
        Dim m_Old As MapMarkerGroup
        Dim m_OldMarker As MapMarker

        Try
            For Each m_Old In m_Doc.MapMarkerGroups
                Select Case m_Old.Type
                    Case MmMapMarkerGroupType.mmGroupPriorities, MmMapMarkerGroupType.mmGroupIcon
                        For Each m_OldMarker In m_Old
                            Select Case m_OldMarker.Type
                                Case MmMapMarkerGroupType.mmGroupPriorities, MmMapMarkerGroupType.mmGroupIcon
                                    If m_OldMarker.Icon.Type = MmIconType.mmIconTypeStock Then
                                        If m_OldMarker.Icon.StockIcon = e_StockIcon Then
                                            m_Marker = m_OldMarker
                                            Exit For
                                        End If
                                    End If
                            End Select
                        Next
                        If Not m_Marker Is Nothing Then
                            If m_Old.Type = MmMapMarkerGroupType.mmGroupPriorities Then
                                m_Marker.Delete()
                                m_Marker = Nothing
                            Else
                                f_AssertStockIcon = True
                            End If
                            ' Stops at the first group holding a match, so later groups are not
                            ' scanned.
                            Exit For
                        End If
                End Select
            Next

            ' Reached when no match was found or the priority-group match was deleted; the marker
            ' is then added to the add-in's group.
            If m_Marker Is Nothing Then
                m_Marker = m_BSGroup.AddStockIconMarker(s_Label, e_StockIcon)
                f_AssertStockIcon = True
            End If

        Catch ex As Exception
            f_AssertStockIcon = False
        End Try

        m_OldMarker = Nothing
        m_Old = Nothing
        m_Marker = Nothing
    End Function

    ''' <summary>
    ''' Dispatches on attr; unknown attr names change nothing. Returns True for every attr that does
    ''' not throw, including invalid colors, which only show a message box.
    ''' </summary>
    Public Function MASetAttr(ByVal topic As MATopic, ByVal attr As String, ByVal value1 As String, Optional ByVal value2 As String = "") As Boolean
        Dim priorityvalue As Integer
        Dim r As Byte
        Dim g As Byte
        Dim b As Byte

        If (attr = "Text") Then
            topic.topic.Text = value1
        ElseIf (attr = "Notes") Then
            topic.topic.Notes.Text = value1
            topic.topic.Notes.Commit()
        ElseIf (attr = "Priority") Then
            ' Val reads leading digits, so "2" or "2x" give 2 (medium); 1 is high, 3 is low, and
            ' 0, empty text or any other number clears the priority.
            priorityvalue = CInt(Val(value1))
            If priorityvalue = 0 Then
                topic.topic.Task.Priority = MmTaskPriority.mmPriorityNone
            ElseIf priorityvalue = 1 Then
                topic.topic.Task.Priority = MmTaskPriority.mmPriorityHigh
            ElseIf priorityvalue = 2 Then
                topic.topic.Task.Priority = MmTaskPriority.mmPriorityMedium
            ElseIf priorityvalue = 3 Then
                topic.topic.Task.Priority = MmTaskPriority.mmPriorityLow
            Else
                topic.topic.Task.Priority = MmTaskPriority.mmPriorityNone
            End If
        ElseIf (attr = "TextColor") Then
            ' Expects fixed-width "RRR GGG BBB": "255 128 000" gives r=255, g=128, b=0; CByte
            ' throws on any part above 255 or not numeric.
            If (Len(value1) <> 11) Then
                MsgBox("Error:MaSetAttr:Invalid Color Size")
            Else
                r = CByte(Mid(value1, 1, 3))
                g = CByte(Mid(value1, 5, 3))
                b = CByte(Mid(value1, 9, 3))
                topic.topic.TextColor.SetARGB(255, r, g, b)
            End If
        ElseIf (attr = "ShapeColor") Then
            If (Len(value1) <> 11) Then
                MsgBox("Error:MaSetAttr:Invalid Color Size")
            Else
                r = CByte(Mid(value1, 1, 3))
                g = CByte(Mid(value1, 5, 3))
                b = CByte(Mid(value1, 9, 3))
                topic.topic.FillColor.SetARGB(255, r, g, b)
            End If
        ElseIf (attr = "Custom") Then
            Dim attributes As CustomAttributes = topic.topic.Attributes("http://schemas.realize.se/therealizer/therealizeraddin/1.0")
            attributes.SetAttributeValue(value1, value2)
        ElseIf (attr = "Icon") Then
            ' Only the "PreDefined" kind with "Bulb" or "Question" adds an icon; other values
            ' leave icon as None and nothing is applied.
            If (value1 = "PreDefined") Then
                Dim icon As MmStockIcon = MmStockIcon.mmStockIconNone

                Select Case value2
                    Case "Bulb"
                        icon = MmStockIcon.mmStockIconLightBulb
                    Case "Question"
                        icon = MmStockIcon.mmStockIconQuestion
                End Select

                If icon <> MmStockIcon.mmStockIconNone Then
                    Try
                        ' The marker group is ensured before the icon is added, and errors are
                        ' only traced.
                        If f_AssertMarkerGroup(topic.topic.Document) Then
                            topic.topic.AllIcons.AddStockIcon(icon)
                        End If
                    Catch ex As Exception
                        Trace.WriteLine("Error creating or applying map marker", ex.Message)
                    End Try
                End If
            End If
        End If
        MASetAttr = True
    End Function


    ''' <summary>
    ''' Inverse of MASetAttr for the same attr names; unknown names return the MAError resource
    ''' string.
    ''' </summary>
    Public Function MAGetAttr(ByVal topic As MATopic, ByVal attr As String, Optional ByVal value As String = "") As String
        If (attr = "Text") Then
            MAGetAttr = topic.topic.Text
        ElseIf (attr = "Notes") Then
            MAGetAttr = topic.topic.Notes.Text
        ElseIf (attr = "Priority") Then
            ' Priorities map back to "1" high, "2" medium, "3" low and "0" for none or anything
            ' else.
            If (topic.topic.Task.Priority = MmTaskPriority.mmPriorityHigh) Then
                MAGetAttr = "1"
            ElseIf (topic.topic.Task.Priority = MmTaskPriority.mmPriorityMedium) Then
                MAGetAttr = "2"
            ElseIf (topic.topic.Task.Priority = MmTaskPriority.mmPriorityLow) Then
                MAGetAttr = "3"
            ElseIf (topic.topic.Task.Priority = MmTaskPriority.mmPriorityNone) Then
                MAGetAttr = "0"
            Else
                MAGetAttr = "0"
            End If
        ElseIf (attr = "TextColor") Then
            Dim r As Byte
            Dim g As Byte
            Dim b As Byte
            Dim a As Byte
            Dim retstr As String = ""
            topic.topic.TextColor.GetARGB(a, r, g, b)
            ' Components are written unpadded with the alpha dropped, e.g. 255,128,0 gives "255
            ' 128 0".
            retstr = CStr(r) & " " & CStr(g) & " " & CStr(b)
            MAGetAttr = retstr
            Exit Function
        ElseIf (attr = "ShapeColor") Then
            Dim r As Byte
            Dim g As Byte
            Dim b As Byte
            Dim a As Byte
            Dim retstr As String = ""
            topic.topic.FillColor.GetARGB(a, r, g, b)
            retstr = CStr(r) & " " & CStr(g) & " " & CStr(b)
            MAGetAttr = retstr
            Exit Function
        ElseIf (attr = "Custom") Then
            ' value names the custom attribute to read from the same namespace MASetAttr writes
            ' to.
            Dim attributes As CustomAttributes = topic.topic.Attributes("http://schemas.realize.se/therealizer/therealizeraddin/1.0")
            MAGetAttr = attributes.GetAttributeValue(value)
        Else
            MAGetAttr = My.Resources.MAError
        End If
    End Function


    ''' <summary>
    ''' Adds the target icon to the topic's user icons, but only after the marker group and its
    ''' markers are ensured.
    ''' </summary>
    Public Sub MAMarkTopic(ByVal topic As MATopic)
        If f_AssertMarkerGroup(topic.topic.Document) Then
            topic.topic.UserIcons.AddStockIcon(MmStockIcon.mmStockIconTarget)
        End If
    End Sub

    ''' <summary>
    ''' Swaps texts through a temporary: with topic1 "A" and topic2 "B", str holds "B", topic2
    ''' becomes "A", then topic1 becomes "B".
    ''' </summary>
    Public Sub MASwitchTopicText(ByVal topic1 As MATopic, ByVal topic2 As MATopic)
        Dim str As String
        str = MAGetAttr(topic2, "Text", "")
        MASetAttr(topic2, "Text", MAGetAttr(topic1, "Text", ""), "")
        MASetAttr(topic1, "Text", str, "")
    End Sub

    '
    '  --- Selection Handling ----
    '
    Public Function MAHasSelection() As Boolean
        ' All selection helpers use the cached currentmap, so a current map must have been fetched
        ' first.
        MAHasSelection = Not currentmap.map.Selection.IsEmpty
    End Function
    Public Sub MASelectionClear()
        currentmap.map.Selection.RemoveAll()
    End Sub
    Public Sub MASelectionAdd(ByVal topic As MATopic)
        currentmap.map.Selection.Add(topic.topic)
    End Sub
    Public Function MAGetSelectedTopic() As MATopic
        ' The primary topic is the one the selection treats as main when several are selected.
        MAGetSelectedTopic.topic = currentmap.map.Selection.PrimaryTopic
    End Function
    ''' <summary>
    ''' Resizes topicarr to the selection count and fills it in selection order; a count of 0 gives
    ''' an empty array. Returns True whenever it completes.
    ''' </summary>
    Public Function MAGetSelectedTopics(ByRef topicarr() As MATopic) As Boolean
        Dim size As Integer
        size = MAGetSelectionSize()
        ReDim Preserve topicarr(0 To size - 1)
        Dim i As Integer = 0
        Dim topic As Topic
        For Each topic In currentmap.map.Selection
            topicarr(i).topic = topic
            i = i + 1
        Next
        MAGetSelectedTopics = True
    End Function
    Public Function MAGetSelectionSize() As Integer
        MAGetSelectionSize = currentmap.map.Selection.Count
    End Function

    ''' <summary>
    ''' Depth-first, pre-order: the topic itself is tested before its subtopics, and the first match
    ''' ends the search with its topic in foundtopic.
    ''' </summary>
    Private Function findtopic(ByVal topic As Topic, ByVal strfind As String) As Boolean
        ' Each call clears foundtopic first, so after a fruitless search it is Nothing; a match
        ' returns at once, so no later call clears it.
        foundtopic = Nothing
        If (strfind = topic.Text) Then
            foundtopic = topic
            findtopic = True
            Exit Function
        Else
            Dim innerTopic As Topic
            For Each innerTopic In topic.SubTopics
                If (findtopic(innerTopic, strfind)) Then
                    findtopic = True
                    Exit Function
                End If
            Next
        End If
        findtopic = False
    End Function

    ''' <summary>
    ''' The same three stock icons f_AssertMarkerGroup places in the add-in's marker group.
    ''' </summary>
    Private Const e_IdeaStockIcon As MmStockIcon = MmStockIcon.mmStockIconLightBulb
    Private Const e_ChallengeStockIcon As MmStockIcon = MmStockIcon.mmStockIconQuestion
    Private Const e_FocusStockIcon As MmStockIcon = MmStockIcon.mmStockIconTarget

End Module
