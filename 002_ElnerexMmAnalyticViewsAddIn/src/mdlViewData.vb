' Keeps an in-memory list of analytics views and a current-view index, and moves that list to and
' from two stores: numbered attribute namespaces on a map's central topic, and an XML file. Map
' slots are read in order from slot 0 until one is marked "@@notfound@@". A slot marked
' "@@notused@@" is skipped on load, and saving rewrites slots 0 to Count-1 from the list and then
' writes the end marker. ViewRead, ViewUpdate, ViewsLoad and ViewDelete can move currentindex, and
' every Topic method works on the topic list of the view at currentindex, so a view must be
' selected and its topic list created by ViewLoadTopics or ViewsLoadTopics before topics are
' touched. TemplatesLoad fills the list from an XML file found in the local data folder or,
' failing that, under the application folder.
Imports System.Xml
Imports Elnerex.MindManager.Interop

Friend Class mdlViewData
    Dim allviews As New List(Of AView)
    ''' <summary>
    ''' Index of the view the Topic methods work on. Only TopicCountAll and TopicCountInUse check
    ''' that it lies within the list; the others index the list directly.
    ''' </summary>
    Dim currentindex As Integer = 0

    ''' <summary>
    ''' Returns IndexOf, the first entry equal to v, which is the new last entry unless an equal
    ''' view is already in the list; the new view is not made current.
    ''' </summary>
    Public Function ViewCreate(ByVal v As AView) As Integer
        allviews.Add(v)
        Return allviews.IndexOf(v)
    End Function

    ''' <summary>
    ''' currentindex is set before the lookup, so a read also redirects later Topic calls, and it
    ''' changes even when the index is out of range and List.Item throws.
    ''' </summary>
    Public Function ViewRead(ByVal viewindex As Integer) As AView
        currentindex = viewindex
        Return allviews.Item(viewindex)
    End Function

    ''' <summary>
    ''' Replaces the view at viewindex and makes it current; like ViewRead, the index must already
    ''' exist in the list.
    ''' </summary>
    Public Sub ViewUpdate(ByVal viewindex As Integer, ByVal v As AView)
        currentindex = viewindex
        allviews.Item(viewindex) = v
    End Sub

    Public Sub ViewDelete(ByVal viewindex As Integer)
        If viewindex > allviews.Count Then
            MsgBox("Analytics:saveindex out of range", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Dim thistopic As MATopic
        ' Works on the currently open map rather than a passed-in one.
        thistopic.topic = MAGetCurrentMap.map.CentralTopic
        Dim attrs As CustomAttributes
        attrs = thistopic.topic.Attributes("http://www.realize.se/schemas/viewdata/" & viewindex.ToString)
        attrs.DeleteAll()
        ' Writing the marker leaves the slot readable as unused; ViewLoad treats a slot whose
        ' namespace is missing as the end of the views.
        attrs.SetAttributeValue("analyticsname", "@@notused@@")
        ' The map slot is already marked before the list removal is tried, and a failed removal is
        ' reported with a message rather than thrown.
        Try
            allviews.RemoveAt(viewindex)
            ' Example: deleting index 2 makes index 1 current, while deleting index 0 keeps
            ' currentindex as it was, now pointing at the entry that moved into position 0.
            If viewindex > 0 Then
                currentindex = viewindex - 1
            End If
        Catch ex As Exception
            MsgBox(My.Resources.errIndex & " " & viewindex.ToString)
        End Try

        attrs = Nothing
    End Sub

    Public Function ViewsLoad(ByVal map As MAMap) As Integer
        Dim i As Integer = 0
        Dim viewname As String = ""
        ' The existing list is dropped even when the map has no views, and in that case
        ' currentindex keeps its old value.
        allviews.Clear()
        Dim v As AView = ViewLoad(map, i)
        viewname = v.analyticsview
        Do While viewname <> "@@notfound@@"
            If viewname <> "@@notused@@" Then
                currentindex = ViewCreate(v)
            End If
            i = i + 1
            v = ViewLoad(map, i)
            viewname = v.analyticsview
        Loop
        Return i
    End Function

    Public Function HasViews(ByVal map As MAMap) As Boolean
        Dim viewindex As Integer = 0
        Dim v As AView = ViewLoad(map, viewindex)
        Do While v.analyticsview = "@@notused@@"
            viewindex = viewindex + 1
            v = ViewLoad(map, viewindex)
            If v.analyticsview = "@@notfound@@" Then
                Return False
            ElseIf v.analyticsview <> "@@notused@@" Then
                Return True
            End If
        Loop
        ' Reached when slot 0 is not unused, so it is either the end marker or a real view.
        If v.analyticsview = "@@notfound@@" Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Creates each view's topic list when missing and loads its topics from the current map,
    ''' passing the view and its list index. Because ViewRead and ViewUpdate select each index in
    ''' turn, currentindex ends on the last view.
    ''' </summary>
    Public Sub ViewsLoadTopics(ByVal map As MAMap)
        Dim i As Integer
        Dim view As AView
        For i = 0 To allviews.Count - 1
            view = ViewRead(i)
            If IsNothing(view.topiclist) Then view.topiclist = New mdlTopic
            view.topiclist.TopicsLoadFromMap(MAGetCurrentMap, view, i)
            ViewUpdate(i, view)
        Next
    End Sub

    ''' <summary>
    ''' Same as ViewsLoadTopics but only for the view at currentindex, which must be a valid list
    ''' index.
    ''' </summary>
    Public Sub ViewLoadTopics(ByVal map As MAMap)
        Dim v As New AView
        v = allviews.Item(currentindex)
        If IsNothing(v.topiclist) Then v.topiclist = New mdlTopic
        ' The view is stored back before loading, so the call below runs on the list entry that
        ' holds the topic list.
        allviews.Item(currentindex) = v
        allviews.Item(currentindex).topiclist.TopicsLoadFromMap(MAGetCurrentMap, allviews.Item(currentindex), currentindex)
    End Sub

    Private Function ViewLoad(ByVal map As MAMap, ByVal saveindex As Integer) As AView
        Dim thistopic As MATopic
        Dim attrs As CustomAttributes
        Dim result As New AView
        Dim res() As String = {"", "", "", "", "", ""}
        Dim s As String

        thistopic.topic = map.map.CentralTopic
        ViewInit(result)
        If Not thistopic.topic.HasAttributesNamespace("http://www.realize.se/schemas/viewdata/" & saveindex.ToString) Then
            result.analyticsview = "@@notfound@@"
            Return result
        End If

        attrs = thistopic.topic.Attributes("http://www.realize.se/schemas/viewdata/" & saveindex.ToString)
        result.analyticsview = underline2space(attrs.GetAttributeValue("analyticsname"))
        If result.analyticsview = "@@notfound@@" OrElse result.analyticsview = "@@notused@@" Then
            Return result
        End If
        result.analyticstype = underline2space(attrs.GetAttributeValue("analyticstype"))
        result.analyticssettings = underline2space(attrs.GetAttributeValue("analyticssettings"))
        '-- x-values
        s = underline2space(attrs.GetAttributeValue("analyticsx"))
        ' The x attribute holds four comma-joined parts in the order ViewSave writes them: name,
        ' high, low and highisgood, the last parsed with CBool. Example: "Cost,100,0,False" gives
        ' name Cost, high 100, low 0 and highisgood False; fewer than four parts makes res(3)
        ' throw.
        res = Split(s, ",")
        result.analyticsxname = res(0)
        result.analyticsxhigh = res(1)
        result.analyticsxlow = res(2)
        result.analyticsxhighisgood = CBool(res(3))
        '-- y-values
        s = underline2space(attrs.GetAttributeValue("analyticsy"))
        ' Same four-part layout as the x values.
        res = Split(s, ",")
        result.analyticsyname = res(0)
        result.analyticsyhigh = res(1)
        result.analyticsylow = res(2)
        result.analyticsyhighisgood = CBool(res(3))
        result.analyticsarea = underline2space(attrs.GetAttributeValue("analyticsarea"))
        result.analyticscustom = underline2space(attrs.GetAttributeValue("analyticscustom"))
        result.analyticsglg = underline2space(attrs.GetAttributeValue("analyticsglg"))
        result.analyticsicon = underline2space(attrs.GetAttributeValue("analyticsicon"))
        result.analyticsfocus = underline2space(attrs.GetAttributeValue("analyticsfocus"))
        result.analyticslevel = underline2space(attrs.GetAttributeValue("analyticslevel"))
        Return result
    End Function

    ''' <summary>
    ''' Writes every list entry to the slot matching its index and then the end marker at slot
    ''' Count; slots beyond that are left as they were, and ViewsLoad never reaches them.
    ''' </summary>
    Public Sub ViewsSave(ByVal map As MAMap)
        Dim i As Integer
        For i = 0 To allviews.Count - 1
            ViewSave(map, i)
        Next
        '-- mark end of views
        ViewSave(map, allviews.Count)
    End Sub

    ''' <summary>
    ''' Saves topic coordinates for the current view by topic index; a view whose topic list was
    ''' never created is skipped.
    ''' </summary>
    Public Sub ViewSaveTopics(ByVal map As MAMap)
        Dim view As New AView
        view = allviews.Item(currentindex)
        If IsNothing(view.topiclist) Then Exit Sub
        Dim i As Integer
        ' TopicCountAll reads the same current view, so the loop runs over its topic indexes 0 to
        ' count-1.
        For i = 0 To TopicCountAll() - 1
            TopicSaveCoord(map, i)
        Next

    End Sub

    ''' <summary>
    ''' Writes one list entry into map slot saveindex, or the end marker when saveindex equals
    ''' Count; larger indexes are rejected with a message.
    ''' </summary>
    Private Sub ViewSave(ByVal map As MAMap, ByVal saveindex As Integer)
        If saveindex > allviews.Count Then
            MsgBox("Analytics:saveindex out of range", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Dim thistopic As MATopic
        thistopic.topic = map.map.CentralTopic
        Dim attrs As CustomAttributes
        attrs = thistopic.topic.Attributes("http://www.realize.se/schemas/viewdata/" & saveindex.ToString)

        ' Only analyticsname is replaced here, so other attributes an earlier view left in this
        ' slot stay, but ViewLoad stops at the name and reads none of them.
        If saveindex = allviews.Count Then
            '-- just tell that no views found after this
            attrs.SetAttributeValue("analyticsname", "@@notfound@@")
        Else
            attrs.SetAttributeValue("analyticsname", allviews.Item(saveindex).analyticsview)
            ' The list index is stored as the view's id, so ids follow list order after each save.
            attrs.SetAttributeValue("analyticsid", saveindex.ToString)
            attrs.SetAttributeValue("analyticstype", space2underline(allviews.Item(saveindex).analyticstype))
            ' Optional fields are written only when they have a value; an empty one drops what an
            ' earlier view left in this slot.
            If space2underline(allviews.Item(saveindex).analyticssettings) <> "" Then attrs.SetAttributeValue("analyticssettings", space2underline(allviews.Item(saveindex).analyticssettings)) Else attrs.DeleteAttribute("analyticssettings")
            ' x and y settings are packed into one attribute each as name,high,low,highisgood, the
            ' layout ViewLoad splits on commas.
            attrs.SetAttributeValue("analyticsx", _
                                    space2underline(allviews.Item(saveindex).analyticsxname) & "," & _
                                    space2underline(allviews.Item(saveindex).analyticsxhigh) & "," & _
                                    space2underline(allviews.Item(saveindex).analyticsxlow) & "," & _
                                    space2underline(allviews.Item(saveindex).analyticsxhighisgood.ToString))
            attrs.SetAttributeValue("analyticsy", _
                       space2underline(allviews.Item(saveindex).analyticsyname) & "," & _
                       space2underline(allviews.Item(saveindex).analyticsyhigh) & "," & _
                       space2underline(allviews.Item(saveindex).analyticsylow) & "," & _
                       space2underline(allviews.Item(saveindex).analyticsyhighisgood.ToString))
            If space2underline(allviews.Item(saveindex).analyticsarea) <> "" Then attrs.SetAttributeValue("analyticsarea", space2underline(allviews.Item(saveindex).analyticsarea)) Else attrs.DeleteAttribute("analyticsarea")
            If space2underline(allviews.Item(saveindex).analyticscustom) <> "" Then attrs.SetAttributeValue("analyticscustom", space2underline(allviews.Item(saveindex).analyticscustom)) Else attrs.DeleteAttribute("analyticscustom")
            If space2underline(allviews.Item(saveindex).analyticsglg) <> "" Then attrs.SetAttributeValue("analyticsglg", space2underline(allviews.Item(saveindex).analyticsglg)) Else attrs.DeleteAttribute("analyticsglg")
            If space2underline(allviews.Item(saveindex).analyticsicon) <> "" Then attrs.SetAttributeValue("analyticsicon", space2underline(allviews.Item(saveindex).analyticsicon)) Else attrs.DeleteAttribute("analyticsicon")
            If space2underline(allviews.Item(saveindex).analyticsfocus) <> "" Then attrs.SetAttributeValue("analyticsfocus", space2underline(allviews.Item(saveindex).analyticsfocus)) Else attrs.DeleteAttribute("analyticsfocus")
            If space2underline(allviews.Item(saveindex).analyticslevel) <> "" Then attrs.SetAttributeValue("analyticslevel", space2underline(allviews.Item(saveindex).analyticslevel)) Else attrs.DeleteAttribute("analyticslevel")

        End If

    End Sub

    Public Function Count() As Integer
        Return allviews.Count
    End Function

    Public Function IsEmpty() As Boolean
        Return allviews.Count = 0
    End Function

    ''' <summary>
    ''' Linear search by exact name; returns the first matching list index, or -1 when none matches
    ''' or the list is empty.
    ''' </summary>
    Public Function ViewFind(ByVal viewname As String) As Integer
        Dim i As Integer = 0
        Dim v As New AView
        For i = 0 To allviews.Count - 1
            If allviews.Item(i).analyticsview = viewname Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Topic create, read, update and delete pass straight through to the topic list of the view at
    ''' currentindex, which must exist and have a topic list.
    ''' </summary>
    Public Function TopicCreate(ByVal t As TopicInfo) As Integer
        Return allviews.Item(currentindex).topiclist.TopicCreate(t)
    End Function

    Public Function TopicRead(ByVal tindex As Integer) As TopicInfo
        Return allviews.Item(currentindex).topiclist.TopicRead(tindex)
    End Function

    Public Sub TopicUpdate(ByVal tindex As Integer, ByVal t As TopicInfo)
        allviews.Item(currentindex).topiclist.TopicUpdate(tindex, t)
    End Sub

    Public Sub TopicDelete(ByVal tindex As Integer)
        allviews.Item(currentindex).topiclist.TopicDelete(tindex)
    End Sub

    ''' <summary>
    ''' Sets the view field of every topic in the current view to newname, stores each change and
    ''' writes its coordinates to the map; the view's own analyticsview is not changed here. A
    ''' currentindex outside the list gives a count of 0 and returns at once.
    ''' </summary>
    Public Sub TopicsUpdateViewName(ByVal map As MAMap, ByVal newname As String)
        If TopicCountAll() <= 0 Then Exit Sub
        Dim i As Integer
        Dim t As TopicInfo
        For i = 0 To TopicCountAll() - 1
            t = TopicRead(i)
            t.view = newname
            TopicUpdate(i, t)
            TopicSaveCoord(map, t)
        Next
    End Sub

    ''' <summary>
    ''' Both overloads pass currentindex as the view number, so coordinates are saved for the
    ''' current view only; one takes a topic index, the other a TopicInfo.
    ''' </summary>
    Public Sub TopicSaveCoord(ByVal map As MAMap, ByVal tindex As Integer)
        allviews.Item(currentindex).topiclist.TopicSaveCoord(map, currentindex, tindex)
    End Sub

    Public Sub TopicSaveCoord(ByVal map As MAMap, ByVal t As TopicInfo)
        allviews.Item(currentindex).topiclist.TopicSaveCoord(map, currentindex, t)
    End Sub

    Public Function TopicCountAll() As Integer
        Dim result As Integer = 0
        ' The range check makes the count 0 for an out-of-range currentindex, for example after
        ' deleting the only view, which leaves currentindex 0 with an empty list.
        If currentindex >= 0 And currentindex < allviews.Count Then
            result = allviews.Item(currentindex).topiclist.TopicCountAll
        End If
        Return result
    End Function

    Public Function TopicCountInUse() As Integer
        Dim result As Integer = 0
        If currentindex >= 0 And currentindex < allviews.Count Then
            result = allviews.Item(currentindex).topiclist.TopicCountInUse
        End If
        Return result
    End Function

    ''' <summary>
    ''' Unlike the two counts, this and the calls below do not check currentindex first.
    ''' </summary>
    Public Function TopicIsEmpty() As Boolean
        Return allviews.Item(currentindex).topiclist.IsEmpty
    End Function

    Public Function TopicFind(ByVal tname As String) As Integer
        Return allviews.Item(currentindex).topiclist.TopicFind(tname)
    End Function

    Public Sub TopicsDisplay()
        allviews.Item(currentindex).topiclist.TopicsDisplay()
    End Sub

    ''' <summary>
    ''' Rebuilds the list from an XML file. Each text node goes to the AView field named by the most
    ''' recent element, and the closing view element appends the collected view and resets it with
    ''' ViewInit. Elements matching no field and all attributes are ignored; fields missing from a
    ''' view keep their ViewInit values.
    ''' </summary>
    Public Sub ViewsLoad(ByVal filename As String)
        Dim currentTagName As String
        Dim v As AView
        Dim s As String
        Dim xmlr As New XmlTextReader(filename)
        Try
            ' With no resolver, external resources the document refers to are not fetched.
            xmlr.XmlResolver = Nothing
            xmlr.MoveToContent()
            v = New AView
            currentTagName = ""
            s = "start"

            ViewInit(v)
            ' Cleared only after MoveToContent returns, so a failure at that point leaves the
            ' current list as it was.
            allviews.Clear()
            Do While xmlr.Read() = True
                Select Case xmlr.NodeType
                    Case XmlNodeType.Element
                        '-- got element node,
                        '-- keep its name so we know what its name is when the value is found
                        currentTagName = xmlr.Name
                        '-- check if there are any attributes
                        If xmlr.HasAttributes Then
                            '-- yes, walk thru each attribute
                            Do While xmlr.MoveToNextAttribute()

                            Loop
                        End If

                    Case XmlNodeType.Text
                        '-- found a text node
                        s = s & "::" & xmlr.Value
                        If currentTagName = "analyticsview" Then
                            v.analyticsview = xmlr.Value
                        ElseIf currentTagName = "analyticstype" Then
                            v.analyticstype = xmlr.Value
                        ElseIf currentTagName = "analyticssettings" Then
                            v.analyticssettings = xmlr.Value
                        ElseIf currentTagName = "analyticsxname" Then
                            v.analyticsxname = xmlr.Value
                        ElseIf currentTagName = "analyticsxhighisgood" Then
                            ' CBool accepts True or False as ViewsSave writes them; other text
                            ' throws and ends the load, Finally still closes the reader, and views
                            ' already appended stay in the list.
                            v.analyticsxhighisgood = CBool(xmlr.Value)
                        ElseIf currentTagName = "analyticsxlow" Then
                            v.analyticsxlow = xmlr.Value
                        ElseIf currentTagName = "analyticsxhigh" Then
                            v.analyticsxhigh = xmlr.Value
                        ElseIf currentTagName = "analyticsyname" Then
                            v.analyticsyname = xmlr.Value
                        ElseIf currentTagName = "analyticsyhighisgood" Then
                            v.analyticsyhighisgood = CBool(xmlr.Value)
                        ElseIf currentTagName = "analyticsylow" Then
                            v.analyticsylow = xmlr.Value
                        ElseIf currentTagName = "analyticsyhigh" Then
                            v.analyticsyhigh = xmlr.Value
                        ElseIf currentTagName = "analyticsarea" Then
                            v.analyticsarea = xmlr.Value
                        ElseIf currentTagName = "analyticsfocus" Then
                            v.analyticsfocus = xmlr.Value
                        ElseIf currentTagName = "analyticslevel" Then
                            v.analyticslevel = xmlr.Value
                        ElseIf currentTagName = "analyticsicon" Then
                            v.analyticsicon = xmlr.Value
                        ElseIf currentTagName = "analyticsglg" Then
                            v.analyticsglg = xmlr.Value
                        ElseIf currentTagName = "analyticscustom" Then
                            v.analyticscustom = xmlr.Value
                        End If

                    Case XmlNodeType.EndElement
                        If xmlr.Name = "view" Then
                            allviews.Add(v)
                            ViewInit(v)
                        End If

                End Select
            Loop
        Finally
            xmlr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Writes each view as a view element inside an analytics root, one child element per field,
    ''' using the names ViewsLoad reads, so the file loads back into the same fields. Values are
    ''' written as they are, without the underscore conversion used for map attributes.
    ''' </summary>
    Public Sub ViewsSave(ByRef filename As String)
        Dim v As AView
        Dim cnt As Integer = 0


        Dim xmlw As New XmlTextWriter(filename, System.Text.Encoding.UTF8)
        xmlw.Formatting = Formatting.Indented
        xmlw.WriteStartDocument()
        xmlw.WriteComment(My.Resources.xmlcomment)
        xmlw.WriteStartElement("analytics")

        For Each v In allviews
            xmlw.WriteStartElement("view")
            cnt = cnt + 1
            xmlw.WriteStartElement("analyticsview")
            xmlw.WriteString(v.analyticsview)
            xmlw.WriteEndElement() 'End analyticsview
            xmlw.WriteStartElement("analyticstype")
            xmlw.WriteString(v.analyticstype)
            xmlw.WriteEndElement() 'End analyticstype
            xmlw.WriteStartElement("analyticssettings")
            xmlw.WriteString(v.analyticssettings)
            xmlw.WriteEndElement() 'End analyticssettings
            xmlw.WriteStartElement("analyticsxname")
            xmlw.WriteString(v.analyticsxname)
            xmlw.WriteEndElement() 'End analyticsxname
            xmlw.WriteStartElement("analyticsxhighisgood")
            ' CStr gives True or False, which CBool in ViewsLoad reads back.
            xmlw.WriteString(CStr(v.analyticsxhighisgood))
            xmlw.WriteEndElement() 'End analyticsxhighisgood
            xmlw.WriteStartElement("analyticsxlow")
            xmlw.WriteString(v.analyticsxlow)
            xmlw.WriteEndElement() 'End analyticsxlow
            xmlw.WriteStartElement("analyticsxhigh")
            xmlw.WriteString(v.analyticsxhigh)
            xmlw.WriteEndElement() 'End analyticsxhigh
            xmlw.WriteStartElement("analyticsyname")
            xmlw.WriteString(v.analyticsyname)
            xmlw.WriteEndElement() 'End analyticsyname
            xmlw.WriteStartElement("analyticsyhighisgood")
            xmlw.WriteString(CStr(v.analyticsyhighisgood))
            xmlw.WriteEndElement() 'End analyticsyhighisgood
            xmlw.WriteStartElement("analyticsylow")
            xmlw.WriteString(v.analyticsylow)
            xmlw.WriteEndElement() 'End analyticsylow
            xmlw.WriteStartElement("analyticsyhigh")
            xmlw.WriteString(v.analyticsyhigh)
            xmlw.WriteEndElement() 'End analyticsyhigh
            xmlw.WriteStartElement("analyticsarea")
            xmlw.WriteString(v.analyticsarea)
            xmlw.WriteEndElement() 'End analyticsarea
            xmlw.WriteStartElement("analyticsfocus")
            xmlw.WriteString(v.analyticsfocus)
            xmlw.WriteEndElement() 'End analyticsfocus
            xmlw.WriteStartElement("analyticslevel")
            xmlw.WriteString(v.analyticslevel)
            xmlw.WriteEndElement() 'End analyticslevel
            xmlw.WriteStartElement("analyticsicon")
            xmlw.WriteString(v.analyticsicon)
            xmlw.WriteEndElement() 'End analyticsicon
            xmlw.WriteStartElement("analyticsglg")
            xmlw.WriteString(v.analyticsglg)
            xmlw.WriteEndElement() 'End analyticsglg
            xmlw.WriteStartElement("analyticscustom")
            xmlw.WriteString(v.analyticscustom)
            xmlw.WriteEndElement() 'End analyticscustom

            xmlw.WriteEndElement() 'End view
        Next

        xmlw.WriteEndElement()
        ' Closing writes out the buffered document and releases the file.
        xmlw.Close()

    End Sub

    ''' <summary>
    ''' Loads view templates from the views file in the local data folder when it exists, otherwise
    ''' from the same file name under the application's local folder; if neither exists the list is
    ''' left as it was.
    ''' </summary>
    Public Sub TemplatesLoad()
        Dim filecheck As String
        filecheck = MAGetLocalDataPath(My.Resources.fileViews)
        If MAFileExists(filecheck) Then
            ViewsLoad(filecheck)
        Else
            filecheck = System.IO.Path.Combine(My.Resources.fileLocal, My.Resources.fileViews)
            filecheck = MAGetAppPath(filecheck)
            If MAFileExists(filecheck) Then
                ViewsLoad(filecheck)
            End If
        End If
    End Sub

End Class
