' Wraps calls into the MindManager interop object model behind MA-prefixed functions that pass
' maps and topics around inside the small MAMap and MATopic structures. setMMapp must run first,
' because most functions go through m_ApplicationObject or the task pane it stores. The module
' keeps shared state: currentmap is refreshed by MAGetCurrentMap and then read by the selection
' and undo functions. The recursive searches findtopic and findviewtopic write their results into
' module fields, which MAFindTopic and MAGetViewTopics read back. Marker icons are cached as JPEG
' files under the local data folder and registered with MarkerProfileCache.
Imports Microsoft.Win32
Imports Elnerex.MmAnalyticViewsAddIn.mdlUtil
Imports Microsoft.VisualBasic
Imports Elnerex.MindManager.Interop


Module mdlMapAPI

    ' Basic datatypes used in all functions.
    Public Structure MAMap
        ''' <summary>
        ''' Holds the interop document for one map; Nothing means no map is held.
        ''' </summary>
        Public map As Elnerex.MindManager.Interop.Document
    End Structure
    Public Structure MATopic
        ''' <summary>
        ''' Holds one interop topic; MAIsTopic treats a Nothing value as "no topic".
        ''' </summary>
        Public topic As Elnerex.MindManager.Interop.Topic
    End Structure

    ''' <summary>
    ''' Cached map, refreshed by MAGetCurrentMap and the parameterless MAGetCentralTopic, and read
    ''' without refreshing by MAIsEditable, the selection functions and MAEndUndo.
    ''' </summary>
    Dim currentmap As MAMap
    ''' <summary>
    ''' Set by the parameterless MAGetCentralTopic; MAFindTopic starts its search here when its
    ''' start topic is not a topic.
    ''' </summary>
    Dim centraltopic As MATopic

    Private m_Taskpane As TaskPane = Nothing

    'This module is normaly the interface to the underLying mindmanager object. To make it more useful the following applies

    ' 1) Each function shall only interface a single function in the Mindmanager.
    '	    O No other comand must ever haveto touch the Mindmanager Object.
    ' Since each function should be entirly self containd and only interface the mindmanageropbjects.
    ' Handling on commands when several functions must be called is done by the maincode in file mdlMain.vb.

    Private m_FoundTopic As Elnerex.MindManager.Interop.Topic
    ''' <summary>
    ''' Opened by MAStartUndo and committed by MAEndUndo, so the two calls must be made as a pair on
    ''' the same map.
    ''' </summary>
    Private m_Transaction As Elnerex.MindManager.Interop.Transaction

    ''' <summary>
    ''' Resets the cached map, central topic and search result so that nothing from an earlier
    ''' application object is reused.
    ''' </summary>
    Public Sub setMMapp(ByVal mmappobj As Elnerex.MindManager.Interop.Application, ByVal taskpane As TaskPane)
        m_ApplicationObject = mmappobj
        m_Taskpane = taskpane
        currentmap.map = Nothing
        centraltopic.topic = Nothing

        m_FoundTopic = Nothing
    End Sub

    Public Sub MAShowGui()
        m_Taskpane.TabVisible = True
    End Sub

    ' Identity Dependent Functions ----------------------------------------------------------
    Public Function MAGetLocalDataPath(ByVal filename As String) As String
        Dim datadirpath As String = ""

        ' Added sanity check
        If Not IsNothing(m_ApplicationObject) Then

            ' Builds <local data>\AnalyticViewsAddIn\<filename>; with no application object the
            ' empty string is returned instead.
            datadirpath = m_ApplicationObject.GetPath(MmDirectory.mmDirectoryTypeLocalData)
            datadirpath = System.IO.Path.Combine(datadirpath, "AnalyticViewsAddIn")
            If Dir(datadirpath) = "" Then
                ' Directory.CreateDirectory returns without error when the folder already exists.
                System.IO.Directory.CreateDirectory(datadirpath)
            End If

            datadirpath = System.IO.Path.Combine(datadirpath, filename)
        End If

        Return datadirpath

    End Function

    ''' <summary>
    ''' Same as MAGetLocalDataPath with an extra Icons folder: "x.jpg" gives &lt;local
    ''' data&gt;\AnalyticViewsAddIn\Icons\x.jpg, and both folders are created on the way.
    ''' </summary>
    Public Function MAGetLocalIconPath(ByVal filename As String) As String
        Dim datadirpath As String = ""

        ' Added sanity check
        If Not IsNothing(m_ApplicationObject) Then

            datadirpath = m_ApplicationObject.GetPath(MmDirectory.mmDirectoryTypeLocalData)
            datadirpath = System.IO.Path.Combine(datadirpath, "AnalyticViewsAddIn")
            If Dir(datadirpath) = "" Then
                System.IO.Directory.CreateDirectory(datadirpath)
            End If
            datadirpath = System.IO.Path.Combine(datadirpath, "Icons")
            If Dir(datadirpath) = "" Then
                System.IO.Directory.CreateDirectory(datadirpath)
            End If

            If Not IsNothing(MAGetCurrentMap.map) Then
            End If

            datadirpath = System.IO.Path.Combine(datadirpath, filename)
        End If

        Return datadirpath

    End Function

    ''' <summary>
    ''' Deletes the whole Icons folder recursively, so the next MASaveIcons finds no cached files
    ''' and saves every marker icon again.
    ''' </summary>
    Public Sub MAClearIconCache()

        Dim strmydocspath As String = m_ApplicationObject.GetPath(MmDirectory.mmDirectoryTypeLocalData)
        strmydocspath = System.IO.Path.Combine(strmydocspath, "AnalyticViewsAddIn")
        strmydocspath = System.IO.Path.Combine(strmydocspath, "Icons")

        p_Trace("MAClearIconCache()")

        If System.IO.Directory.Exists(strmydocspath) Then
            System.IO.Directory.Delete(strmydocspath, True)
        End If

    End Sub

    ''' <summary>
    ''' Walks every marker group of the active map and saves each named marker's icon as a JPEG in
    ''' the icon folder, unless the file already exists. Either way, it registers the marker and its
    ''' path with MarkerProfileCache. Each MAGetCurrentMap call also refreshes currentmap.
    ''' </summary>
    Public Sub MASaveIcons()

        p_Trace("MASaveIcons() map=" & MAGetCurrentMap.map.Name)

        '*** Cache the file path where the Custom Marker is saved.
        'Count of custom marker TYPES
        Dim i_CustomMarkerCount As Integer
        Dim oMarkerGroup As MapMarkerGroup


        'Marker Group Object
        i_CustomMarkerCount = MAGetCurrentMap.map.MapMarkerGroups.Count
        Dim l_MarkerCount As Integer
        Dim k As Integer


        ' Group and marker indices are 1-based, matching the Item calls on the interop
        ' collections.
        For i As Integer = 1 To i_CustomMarkerCount

            oMarkerGroup = MAGetCurrentMap.map.MapMarkerGroups.Item(i)
            l_MarkerCount = oMarkerGroup.Count

            For k = 1 To l_MarkerCount
                Dim sMarkerName As String
                sMarkerName = f_GetMapMarkerName(i, k)

                ' An empty name comes from unsupported group types or from a failed lookup, and
                ' such markers are neither saved nor cached.
                If sMarkerName.Length > 0 Then
                    sMarkerName = MAGetLocalIconPath(sMarkerName & ".jpg")

                    If MAFileExists(sMarkerName) Then
                        ' do nothing
                    Else
                        ' An existing file is kept as it is, so a changed icon with the same name
                        ' shows the old image until MAClearIconCache runs.
                        oMarkerGroup.Item(k).SaveIcon(sMarkerName, MmGraphicType.mmGraphicTypeJPEG)

                    End If

                    'Add the markername and the icon path to the cache.
                    MarkerProfileCache.f_CacheMarker(oMarkerGroup.Item(k), sMarkerName)

                End If
            Next
            oMarkerGroup = Nothing
        Next


    End Sub


    ''' <summary>
    ''' Names only markers in user-defined, priority, facial-expression and task-completion groups.
    ''' Custom icons are named by their cleaned signature and stock icons by their icon name. Any
    ''' other group type or any exception yields "".
    ''' </summary>
    Public Function f_GetMapMarkerName(ByVal i_GroupIndex As Integer, ByVal i_MarkerIndex As Integer) As String

        Dim oMapMarkerGroup As MapMarkerGroup = Nothing
        f_GetMapMarkerName = ""


        Try

            oMapMarkerGroup = MAGetCurrentMap.map.MapMarkerGroups.Item(i_GroupIndex)

            Select Case oMapMarkerGroup.Type

                Case MmMapMarkerGroupType.mmMapMarkerGroupTypeUserDefined, MmMapMarkerGroupType.mmMapMarkerGroupTypeDefaultPriorities, MmMapMarkerGroupType.mmMapMarkerGroupTypeDefaultFacialExpressions, MmMapMarkerGroupType.mmMapMarkerGroupTypeDefaultTaskCompletion

                    If oMapMarkerGroup.Item(i_MarkerIndex).Icon.Type = Elnerex.MindManager.Interop.MmIconType.mmIconCustom Then
                        f_GetMapMarkerName = f_CleanFileRootName(oMapMarkerGroup.Item(i_MarkerIndex).Icon.CustomIconSignature)
                    Else
                        f_GetMapMarkerName = oMapMarkerGroup.Item(i_MarkerIndex).Icon.Name

                    End If

                Case Else
                    f_GetMapMarkerName = ""

            End Select

        Catch ex As Exception
            f_GetMapMarkerName = ""
        End Try


        oMapMarkerGroup = Nothing


    End Function

    ''' <summary>
    ''' Strips the Windows-forbidden filename characters and "..". For example, "a/b..c?" loses "/"
    ''' and then "?", giving "ab..c", and then "..", giving "abc". A single dot survives, so "..."
    ''' becomes ".". A name that becomes empty is replaced by "empty", but an empty input is
    ''' returned unchanged.
    ''' </summary>
    Private Function f_CleanFileRootName(ByVal s_FileName As String) As String

        Dim s_BannedCharacters(9) As String
        Dim s_Banned As String


        s_BannedCharacters(0) = "<"
        s_BannedCharacters(1) = ">"
        s_BannedCharacters(2) = ":"
        s_BannedCharacters(3) = """"
        s_BannedCharacters(4) = "/"
        s_BannedCharacters(5) = "\"
        s_BannedCharacters(6) = "|"
        s_BannedCharacters(7) = "?"
        s_BannedCharacters(8) = "*"
        s_BannedCharacters(9) = ".."

        'Remove Banned Characters
        If s_FileName.Length > 0 Then

            For Each s_Banned In s_BannedCharacters

                s_FileName = s_FileName.Replace(s_Banned, "")

            Next


            If s_FileName.Length = 0 Then
                s_FileName = "empty"
            End If

        End If


        Return s_FileName
    End Function

    ''' <summary>
    ''' Points into the application's install folder; unlike the local data paths, no folder is
    ''' created.
    ''' </summary>
    Public Function MAGetAppPath(ByVal filename As String) As String
        Dim datadirpath As String = ""

        ' Added sanity check
        If Not IsNothing(m_ApplicationObject) Then

            datadirpath = m_ApplicationObject.GetPath(MmDirectory.mmDirectoryTypeApp)
            datadirpath = System.IO.Path.Combine(datadirpath, "AnalyticViewsAddIn")
            datadirpath = System.IO.Path.Combine(datadirpath, filename)
        End If

        Return datadirpath
    End Function

    Public Function MAGetImagePath(ByVal s_Filename As String, Optional ByVal b_Return16x16 As Boolean = False) As String
        Dim datadirpath As String = ""

        ' Added sanity check
        If Not IsNothing(m_ApplicationObject) Then

            datadirpath = m_ApplicationObject.GetPath(MmDirectory.mmDirectoryTypeApp)
            datadirpath = System.IO.Path.Combine(datadirpath, "AnalyticViewsAddIn")
            If b_Return16x16 Then
                ' Every "32" in the name is replaced, so "icon32.png" becomes "icon16.png" and
                ' "a32b32" becomes "a16b16".
                s_Filename = s_Filename.Replace("32", "16")
            End If
            datadirpath = System.IO.Path.Combine(datadirpath, s_Filename)
        End If

        Return datadirpath
    End Function

    Public Function MAFileExists(ByVal filename As String) As Boolean
        ' Dir returns the matching file name or "" when nothing matches.
        If (Dir(filename) = "") Then
            Return False
        Else
            Return True
        End If
    End Function

    ' Map Functions -------------------------------------------------------------------------
    Public Function MAGetCurrentMap() As MAMap
        ' The final assignment takes ActiveDocument whatever the document count, so the result is
        ' always the active document. The module's currentmap is updated as a side effect.
        currentmap.map = Nothing
        ' Added sanity check
        If m_ApplicationObject.Documents.Count > 0 Then
            currentmap.map = m_ApplicationObject.ActiveDocument
        End If

        currentmap.map = m_ApplicationObject.ActiveDocument
        Return currentmap
    End Function
    Public Function MAIsEditable() As Boolean
        ' Uses the cached map without refreshing it; with no cached map the answer is False.
        If IsNothing(currentmap.map) Then
            Return (False)
        End If
        Return (currentmap.map.IsEditable)
    End Function

    ' Topic Functions --------------------------------------------------------------------------

    Public Function MAGetTopicUid(ByVal t As MATopic) As String
        Return t.topic.Guid
    End Function

    ''' <summary>
    ''' Refreshes currentmap and takes its visible central topic, storing it in the module field
    ''' that MAFindTopic falls back to.
    ''' </summary>
    Public Function MAGetCentralTopic() As MATopic
        centraltopic.topic = Nothing
        currentmap = New MAMap
        currentmap = MAGetCurrentMap()
        centraltopic.topic = currentmap.map.VisibleCentralTopic
        Return (centraltopic)
    End Function

    Public Function MAGetCentralTopic(ByVal map As MAMap) As MATopic
        ' This local variable hides the module field, so this overload leaves module state
        ' untouched and uses the map's CentralTopic rather than VisibleCentralTopic.
        Dim centraltopic As MATopic
        centraltopic.topic = Nothing

        centraltopic.topic = map.map.CentralTopic
        Return (centraltopic)
    End Function

    Public Sub MAClearTopic(ByRef topic As MATopic)
        topic.topic = Nothing
    End Sub

    Public Function MAIsTopic(ByVal topic As MATopic) As Boolean
        If Not IsNothing(topic.topic) Then
            ' True only for the five topic kinds listed; Or evaluates every property, not just up
            ' to the first True.
            If topic.topic.IsCentralTopic Or topic.topic.IsMainTopic Or topic.topic.IsSubTopic Or _
            topic.topic.IsFloatingTopic Or topic.topic.IsCalloutTopic Then
                Return True
            Else
                Return False
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' Searches depth-first from starttopic, or from the cached central topic, for the first topic
    ''' whose text equals searchtext. A miss returns a wrapper whose topic is Nothing.
    ''' </summary>
    Public Function MAFindTopic(ByVal starttopic As mdlMapAPI.MATopic, ByVal searchtext As String) As mdlMapAPI.MATopic
        Dim topic As MATopic
        topic.topic = Nothing

        If MAIsTopic(starttopic) Then
            findtopic(starttopic.topic, searchtext)
        Else
            findtopic(centraltopic.topic, searchtext)
        End If

        topic.topic = m_FoundTopic

        Return (topic)
    End Function

    ''' <summary>
    ''' The note is written and committed only when non-empty. When addtotopic is not a topic, no
    ''' Return runs and the default MATopic, with topic Nothing, comes back.
    ''' </summary>
    Public Function MAAddSubTopic(ByVal addtotopic As MATopic, ByVal text As String, Optional ByVal note As String = "") As MATopic
        Dim tmp As MATopic
        If mdlMapAPI.MAIsTopic(addtotopic) Then
            tmp.topic = addtotopic.topic.AddSubTopic(text)
            If note <> "" Then
                tmp.topic.Notes.Text = note
                tmp.topic.Notes.Commit()
            End If
            Return (tmp)
        End If
    End Function

    Public Function MAAddBitmapTopic(ByVal addtotopic As MATopic, ByVal bitmap As System.Drawing.Bitmap) As MATopic
        ' The bitmap is always written to the same file, overwriting the previous image, even when
        ' addtotopic turns out not to be a topic.
        Dim imagename As String = MAGetLocalDataPath("tmpimage.bmp")
        bitmap.Save(imagename)
        Dim tmp As MATopic

        If mdlMapAPI.MAIsTopic(addtotopic) Then
            tmp.topic = addtotopic.topic.AddSubTopic("")
            tmp.topic.CreateImage(imagename)

            Return (tmp)
        End If
    End Function

    Public Function MAAddUniqueTopic(ByVal addtotopic As MATopic, ByVal topictext As String, Optional ByVal topicnote As String = "") As MATopic
        ' Check if it's a Topic
        Dim fsttopic As mdlMapAPI.MATopic

        ' The search covers addtotopic itself and its whole subtree, not just its direct children.
        ' A match anywhere below, or addtotopic's own text, is returned instead of adding a new
        ' subtopic.
        fsttopic = MAFindTopic(addtotopic, topictext)
        If Not MAIsTopic(fsttopic) Then
            fsttopic = MAAddSubTopic(addtotopic, topictext, topicnote)
        End If
        Return fsttopic
    End Function

    Public Sub MAAddSubTopics(ByVal topic As MATopic, ByVal strarr() As String, ByVal notearr() As String)
        Dim str As String
        Dim notecount As Integer
        notecount = 0
        ' notearr is read by position, so it needs at least as many entries as strarr.
        For Each str In strarr
            MAAddUniqueTopic(topic, str, notearr(notecount))
            notecount = notecount + 1
        Next str
    End Sub

    ' Since this is only a undo to one function - not so important
    Public Sub MAStartUndo(ByVal undotext As String)
        ' Refreshes currentmap; no transaction is started when there is no active map.
        MAGetCurrentMap()
        If Not IsNothing(currentmap.map) Then
            m_Transaction = currentmap.map.NewTransaction(undotext)
            m_Transaction.Start()
        End If
    End Sub

    Public Sub MAEndUndo()
        If Not IsNothing(currentmap.map) Then
            m_Transaction.Commit()
        End If
    End Sub

    ' Note-Map API Functions ------------------------------------------------------------------
    Public Function MASetAttr(ByVal topic As MATopic, _
                            ByVal attr As String, _
                            ByVal value1 As String, _
                            Optional ByVal value2 As String = "") As Boolean

        ' Chooses the change by the attr name. Unknown names change nothing, and True is returned
        ' in every case.
        If attr = "Text" Then
            topic.topic.Text = value1
        ElseIf attr = "Notes" Then
            topic.topic.Notes.Text = value1
            topic.topic.Notes.Commit()

        ElseIf attr = "Priority" Then
            ' Val reads the leading number, so "2.7" gives 2.7 and CInt rounds it to 3. A
            ' non-numeric value gives 0, and anything outside 0 to 4 clears the priority.
            Dim priority As Integer = CInt(Val(value1))
            If priority = 0 Then
                topic.topic.Task.Priority = Elnerex.MindManager.Interop.MmTaskPriority.mmTaskPriorityNone
            ElseIf priority = 1 Then
                topic.topic.Task.Priority = Elnerex.MindManager.Interop.MmTaskPriority.mmTaskPriority1
            ElseIf priority = 2 Then
                topic.topic.Task.Priority = Elnerex.MindManager.Interop.MmTaskPriority.mmTaskPriority2
            ElseIf priority = 3 Then
                topic.topic.Task.Priority = Elnerex.MindManager.Interop.MmTaskPriority.mmTaskPriority3
            ElseIf priority = 4 Then
                topic.topic.Task.Priority = Elnerex.MindManager.Interop.MmTaskPriority.mmTaskPriority4
            Else
                topic.topic.Task.Priority = Elnerex.MindManager.Interop.MmTaskPriority.mmTaskPriorityNone
            End If
            ' elseif added to set a custom marker.
        ElseIf attr = "CustIcon" Then

            ' value1 is passed on as the marker file name for MarkerProfileCache to apply.
            MarkerProfileCache.p_ApplyMarkerByFilename(topic.topic, value1)

        ElseIf attr = "TextColor" Then
            Dim red As Byte
            Dim green As Byte
            Dim blue As Byte
            ' value1 must be exactly 11 characters in the form "rrr ggg bbb", each part padded to
            ' three digits: "255 000 128" gives red 255, green 0, blue 128. Characters 4 and 8 are
            ' not read, and a part above 255 makes CByte throw. On a wrong length the message is
            ' shown and the colour is left as it is.
            If Not Len(value1) = 11 Then
                MsgBox("Error:MaSetAttr:Invalid Color Size")
            Else
                red = CByte(Mid(value1, 1, 3))
                green = CByte(Mid(value1, 5, 3))
                blue = CByte(Mid(value1, 9, 3))

                topic.topic.TextColor.SetARGB(255, red, green, blue)
            End If
        ElseIf attr = "ShapeColor" Then
            ' Same "rrr ggg bbb" format as TextColor, applied to the fill colour.
            Dim red As Byte
            Dim green As Byte
            Dim blue As Byte
            If Not Len(value1) = 11 Then
                MsgBox("Error:MaSetAttr:Invalid Color Size")
            Else
                red = CByte(Mid(value1, 1, 3))
                green = CByte(Mid(value1, 5, 3))
                blue = CByte(Mid(value1, 9, 3))

                topic.topic.FillColor.SetARGB(255, red, green, blue)
            End If
        ElseIf attr = "Custom" Then
            ' we assume a to big freedom here, validation should be done on the topic level
            Dim customattributes As CustomAttributes = topic.topic.Attributes("http://schemas.realize.se/therealizer/therealizeraddin/1.0")
            customattributes.SetAttributeValue(value1, value2)
            customattributes = Nothing

        ElseIf attr = "Icon" Then
            ' We parse the pre defined title here, in order to decouple it from the topic.

            If value1 = "PreDefined" Then
                ' Only "PreDefined" with one of these three names adds an icon; other values are
                ' ignored.
                If value2 = "Bulb" Then
                    topic.topic.UserIcons.AddStockIcon(MmStockIcon.mmStockIconLightBulb, True)
                ElseIf value2 = "Question" Then
                    topic.topic.UserIcons.AddStockIcon(MmStockIcon.mmStockIconQuestionLightBlue, True)
                ElseIf value2 = "Scale" Then
                    topic.topic.UserIcons.AddStockIcon(MmStockIcon.mmStockIconScaleYellow, True)
                End If
            End If
        End If

        Return (True)
    End Function

    ''' <summary>
    ''' Reads what MASetAttr writes. Unknown attr names return the MAError resource string.
    ''' </summary>
    Public Function MAGetAttr(ByVal topic As MATopic, _
                            ByVal attr As String, _
                            Optional ByVal value As String = "") As String

        If attr = "Text" Then
            Return (f_GetTopicText(topic.topic))

        ElseIf attr = "Notes" Then
            Return (topic.topic.Notes.Text)

        ElseIf attr = "Priority" Then
            ' Only priorities 1 to 3 are mapped; mmTaskPriority4 and every other value fall
            ' through to "0".
            If topic.topic.Task.Priority = Elnerex.MindManager.Interop.MmTaskPriority.mmTaskPriority1 Then
                Return ("1")
            ElseIf topic.topic.Task.Priority = Elnerex.MindManager.Interop.MmTaskPriority.mmTaskPriority2 Then
                Return ("2")
            ElseIf topic.topic.Task.Priority = Elnerex.MindManager.Interop.MmTaskPriority.mmTaskPriority3 Then
                Return ("3")
            ElseIf topic.topic.Task.Priority = Elnerex.MindManager.Interop.MmTaskPriority.mmTaskPriorityNone Then
                Return ("0")
            Else
                Return ("0")
            End If

        ElseIf attr = "TextColor" Then
            Dim myred, myblue, mygreen, myalpha As Byte
            topic.topic.TextColor.GetARGB(myalpha, myred, mygreen, myblue)
            ' Parts are not zero-padded: red 255, green 0, blue 128 gives "255 0 128".
            Return myred & " " & mygreen & " " & myblue
        ElseIf attr = "ShapeColor" Then
            Dim myred, myblue, mygreen, myalpha As Byte
            topic.topic.FillColor.GetARGB(myalpha, myred, mygreen, myblue)
            Return myred & " " & mygreen & " " & myblue
        ElseIf attr = "Custom" Then
            Dim temp As CustomAttributes = topic.topic.Attributes("http://schemas.realize.se/therealizer/therealizeraddin/1.0")
            Dim result As String = temp.GetAttributeValue(value)
            temp = Nothing
            Return result

        Else
            Return My.Resources.MmAnalyticViewsAddIn.MAError

        End If
    End Function

    ' Specific Functions --------------------------------------------------------------------------
    Public Sub MAMarkTopic(ByVal topic As MATopic)
        topic.topic.UserIcons.AddStockIcon(MmStockIcon.mmStockIconGoldStar, True)
    End Sub

    Public Sub MASwitchTopicText(ByVal topic1 As MATopic, ByVal topic2 As MATopic)
        ' The text of topic2 is kept first so that it survives being overwritten.
        Dim text As String = MAGetAttr(topic2, "Text")
        MASetAttr(topic2, "Text", MAGetAttr(topic1, "Text"))
        MASetAttr(topic1, "Text", text)
    End Sub

    ' Selection Handling Functions -----------------------------------------------------------------
    Public Function MAHasSelection() As Boolean
        ' The selection functions use the cached currentmap, so MAGetCurrentMap or
        ' MAGetCentralTopic must have run before them.
        Return (currentmap.map.Selection.HasTopic)
    End Function

    Public Sub MASelectionClear()
        currentmap.map.Selection.RemoveAll()
    End Sub

    Public Sub MASelectionAdd(ByVal topic As MATopic)
        currentmap.map.Selection.Add(topic.topic)
    End Sub

    Public Function MAGetSelectedTopic() As MATopic
        Dim topic As MATopic
        topic.topic = currentmap.map.Selection.PrimaryTopic
        Return (topic)
    End Function

    ''' <summary>
    ''' Returns False and leaves the array untouched when nothing is selected. Otherwise, ReDim to
    ''' the count makes the upper bound equal the count, so the last element stays empty, and
    ''' selected objects that are not topics are skipped.
    ''' </summary>
    Public Function MAGetSelectedTopics(ByRef topicarr() As MATopic) As Boolean
        ' Array Creation 

        If Not MAHasSelection() Then
            Return (False)
        End If
        Dim selectioncount As Integer = MAGetSelectionSize()

        ReDim Preserve topicarr(selectioncount)

        Dim count As Integer
        count = 0
        If (currentmap.map.Selection.HasTopic) Then
            Dim obj As Elnerex.MindManager.Interop.DocumentObject
            For Each obj In currentmap.map.Selection
                If obj.Type = MmDocumentObjectType.mmDocumentObjectTypeTopic Then
                    topicarr(count).topic = obj
                    count = count + 1
                End If
            Next obj
            obj = Nothing
        End If
        Return (True)
    End Function

    Public Function MAGetViewTopics_old(ByRef topicarr() As MATopic, ByVal nospaceview As String) As Boolean
        Dim count As Integer
        count = 0
        ReDim Preserve topicarr(count)

        Dim topic As MATopic
        Dim attributevalue As String
        Dim t As Elnerex.MindManager.Interop.Topic

        ' Looks only at direct children of the central topic and shows a message box for each one.
        For Each t In currentmap.map.CentralTopic.SubTopics(False)
            topic.topic = t
            attributevalue = MAGetAttr(topic, "Custom", "analyticsview_" & nospaceview)
            MsgBox("topic=" & f_GetTopicText(topic.topic) & " " & count.ToString)
            If Not attributevalue = "" Then
                ReDim Preserve topicarr(count + 1)
                topicarr(count).topic = t
                count = count + 1
            End If

        Next t

        Return (True)
    End Function


    ' USED FUNCTIONS NOW --------------------------------------

    Private viewtopics() As MATopic
    Private viewtopicscount As Integer
    ''' <summary>
    ''' Walks the whole tree from the visible central topic and copies the matches out. With two
    ''' matches, viewtopics(0) and (1) are set and (2) stays Nothing, so topicarr gets three
    ''' elements and 2 is returned.
    ''' </summary>
    Public Function MAGetViewTopics(ByRef topicarr() As MATopic, ByVal searchview As String) As Integer
        viewtopicscount = 0
        Dim i As Integer

        ReDim Preserve viewtopics(viewtopicscount)
        findviewtopic(MAGetCentralTopic.topic, searchview)
        ReDim Preserve topicarr(viewtopicscount)
        For i = 0 To viewtopicscount
            topicarr(i).topic = viewtopics(i).topic
        Next


        Return viewtopicscount
    End Function
    ''' <summary>
    ''' Pre-order walk: a topic is tested before its subtopics, so parents come before their
    ''' descendants. A topic matches when its "analyticsview_" plus strfind custom attribute is
    ''' non-empty.
    ''' </summary>
    Private Function findviewtopic(ByVal topic As Elnerex.MindManager.Interop.Topic, ByVal strfind As String) As Boolean
        Dim newtopic As Elnerex.MindManager.Interop.Topic
        Dim thistopic As MATopic
        thistopic.topic = topic

        Dim attributevalue As String
        attributevalue = MAGetAttr(thistopic, "Custom", "analyticsview_" & strfind)

        If Not attributevalue = "" Then
            ' The array is always kept one element longer than the count, leaving room for the
            ' next match.
            ReDim Preserve viewtopics(viewtopicscount + 1)
            viewtopics(viewtopicscount).topic = topic
            viewtopicscount = viewtopicscount + 1
        End If

        For Each newtopic In topic.SubTopics(False)
            findviewtopic(newtopic, strfind)
        Next

        Return (True)
    End Function


    ''' <summary>
    ''' Counts only selected objects of topic type, matching what MAGetSelectedTopics stores.
    ''' </summary>
    Public Function MAGetSelectionSize() As Integer
        Dim count As Integer = 0
        If (currentmap.map.Selection.HasTopic) Then
            Dim obj As Elnerex.MindManager.Interop.DocumentObject
            For Each obj In currentmap.map.Selection
                If obj.Type = MmDocumentObjectType.mmDocumentObjectTypeTopic Then
                    count = count + 1
                End If
            Next obj
            obj = Nothing
        End If
        Return (count)

    End Function

    ''' <summary>
    ''' Each call clears m_FoundTopic on entry, so a failed subtree leaves it Nothing. A match
    ''' returns at once, so the found topic stays set and the first match in pre-order wins.
    ''' </summary>
    Private Function findtopic(ByVal topic As Elnerex.MindManager.Interop.Topic, ByVal strfind As String) As Boolean

        m_FoundTopic = Nothing
        If strfind = f_GetTopicText(topic) Then
            m_FoundTopic = topic
            Return True
        Else
            Dim t As Elnerex.MindManager.Interop.Topic
            For Each t In topic.SubTopics(False)
                If findtopic(t, strfind) Then
                    Return (True)
                End If
            Next t
        End If
        Return (False)

    End Function

End Module
