''' <summary>
''' Keeps an in-memory, index-addressed list of TopicInfo records for one analytic view and moves
''' them to and from the map's topics. Each topic's data lives in custom attributes under a
''' namespace ending in the view's number: "analyticscoord" as "x;y", plus "analyticsstatus" and
''' "analyticsglg". TopicsLoadFromMap clears the list and refills it by a depth-first walk from the
''' central topic. TopicLoadCoord refreshes one record by GUID, and TopicSaveCoord writes one record
''' back. Indices from TopicCreate and TopicFind stay valid only until TopicDelete, TopicDeleteAll
''' or a reload changes the list.
''' </summary>
Friend Class mdlTopic
    'contains several analyticviews that contain several topics that contains axis info and level
    'the order of the subnodes in the File: Map structure is important for future insight map

    Private alltopics As New List(Of mdlUtil.Topicinfo)

    ''' <summary>
    ''' Returns IndexOf of the added value. TopicInfo is a structure compared field by field, so
    ''' adding a record equal to an earlier one returns that earlier index rather than the last
    ''' position.
    ''' </summary>
    Public Function TopicCreate(ByVal t As mdlUtil.Topicinfo) As Integer
        alltopics.Add(t)
        Return alltopics.IndexOf(t)
    End Function
    Public Function TopicRead(ByVal tindex As Integer) As mdlUtil.Topicinfo
        ' The result is a structure copy, so changing it alters nothing here until TopicUpdate
        ' stores it. An index outside 0 to TopicCountAll - 1 throws, and unlike TopicDelete
        ' nothing catches it.
        Return alltopics.Item(tindex)
    End Function
    Public Sub TopicUpdate(ByVal tindex As Integer, ByVal t As mdlUtil.Topicinfo)
        alltopics.Item(tindex) = t
    End Sub

    Public Sub TopicDelete(ByVal tindex As Integer)
        Try
            ' A successful removal shifts every later index down by one. An out-of-range index is
            ' caught below and reported in a message box.
            alltopics.RemoveAt(tindex)
        Catch e As Exception
            MsgBox(My.Resources.MmAnalyticViewsAddIn.errTopicIndex)
        End Try
    End Sub

    Public Sub TopicDeleteAll()
        alltopics.Clear()
    End Sub
    Public Function TopicCountAll() As Integer
        Return alltopics.Count
    End Function
    Friend Function TopicCountInUse() As Integer
        Dim i_InUseCount As Integer = 0
        For i As Integer = 0 To alltopics.Count - 1 Step 1
            ' The comparison ignores case, so "InUse" counts too. Any other status, including an
            ' empty one, is not counted.
            If String.Compare(alltopics.Item(i).status, "inuse", True) = 0 Then
                i_InUseCount = i_InUseCount + 1
            End If
        Next i
        Return i_InUseCount
    End Function
    Public Function IsEmpty() As Boolean
        Return alltopics.Count = 0
    End Function
    Public Function TopicFind(ByVal tname As String) As Integer
        '-1 = not found
        Dim count As Integer
        Dim tmptopic As mdlUtil.TopicInfo = New mdlUtil.TopicInfo
        count = 0
        ' Returns the position of the first topic whose text equals tname, in list order. The
        ' record created above is simply overwritten by the loop.
        For Each tmptopic In alltopics
            If tmptopic.text = tname Then
                Return count
            End If
            count = count + 1
        Next

        Return -1
    End Function
    Public Sub TopicsDisplay()
        Dim s As String = "Topics in current view=" & vbCrLf & vbCrLf
        For i As Integer = 0 To alltopics.Count - 1
            s = s & alltopics.Item(i).text & ":" & alltopics.Item(i).status & vbCrLf
        Next i
        MsgBox(s)
    End Sub

#Region " Load/Save topic data (elnerex) "

    ''' <summary>
    ''' Works on its own copy of t and returns it with status, x, y and glg refreshed, so the caller
    ''' must store the result, for example with TopicUpdate. A topic not found by GUID, without the
    ''' view's namespace, or with an empty "analyticscoord" comes back with status "notused" and its
    ''' other fields untouched.
    ''' </summary>
    Public Function TopicLoadCoord(ByVal map As mdlMapAPI.MAMap, ByVal views As mdlViewData, ByVal t As mdlUtil.Topicinfo) As mdlUtil.Topicinfo
        'status must be returned from this
        Dim xattributes As elnerex.MindManager.Interop.CustomAttributes
        Dim mtopic As mdlMapAPI.MATopic
        Dim coordparam(5) As String

        mtopic.topic = map.map.Range(elnerex.MindManager.Interop.MmRange.mmRangeMap).FindByGuid(t.topicguid)
        If Not mdlMapAPI.MAIsTopic(mtopic) Then
            t.status = "notused"
            Return t
        End If

        Dim viewno As Integer
        Dim coord As String
        ' The view number from ViewFind selects the attribute namespace, so one topic can hold
        ' separate data for each view.
        viewno = views.ViewFind(t.view)

        If Not mtopic.topic.HasAttributesNamespace("http://www.realize.se/schemas/topicdata/" & Trim(viewno.ToString)) Then
            t.status = "notused"
            Return t
        End If
        xattributes = mtopic.topic.Attributes("http://www.realize.se/schemas/topicdata/" & Trim(viewno.ToString))
        coord = xattributes.GetAttributeValue("analyticscoord")
        If coord = "" Then
            t.status = "notused"
            Return t
            'exit if topic has no analytics settings
        End If
        coordparam = Split(coord, ";")
        Dim x As String = coordparam(0)
        Dim y As String = coordparam(1)
        t.status = xattributes.GetAttributeValue("analyticsstatus")
        ' A blank coordinate overrides the stored status. For example, "40.0;" sets x to 40,
        ' leaves y as it was and marks the topic "notused".
        If x = "" Or y = "" Then
            t.status = "notused"
        End If
        If x <> "" Then
            ' Val always takes a point as the decimal separator and stops at the first character
            ' it cannot use, which matches the invariant format that TopicSaveCoord writes.
            t.x = Val(x)
        End If
        If y <> "" Then
            t.y = Val(y)
        End If
        If t.status = "" Then
            t.status = "notused"
        End If
        ' Without this attribute, glg keeps the value t came in with.
        If xattributes.HasAttribute("analyticsglg") Then
            t.glg = xattributes.GetAttributeValue("analyticsglg")
        End If
        mtopic.topic = Nothing

        Return t

    End Function
    Public Sub TopicSaveCoord(ByVal map As mdlMapAPI.MAMap, ByVal viewno As Integer, ByVal index As Integer)
        Dim t As mdlUtil.Topicinfo

        t = Me.TopicRead(index)
        TopicSaveCoord(map, viewno, t)
    End Sub
    ''' <summary>
    ''' Status and glg are written only when non-empty, so clearing them in t does not clear a value
    ''' already stored on the topic. A topic not found by GUID leaves the map unchanged.
    ''' </summary>
    Public Sub TopicSaveCoord(ByVal map As mdlMapAPI.MAMap, ByVal viewno As Integer, ByVal t As mdlUtil.Topicinfo)

        ' This only warns and saving continues, because viewno, not the view name, chooses the
        ' namespace.
        If t.view = "" Then
            MsgBox("Analytics: can't save topicinfo, no viewname")
        End If
        Dim xattributes As elnerex.MindManager.Interop.CustomAttributes
        Dim mtopic As mdlMapAPI.MATopic

        mtopic.topic = map.map.Range(elnerex.MindManager.Interop.MmRange.mmRangeMap).FindByGuid(t.topicguid)
        If Not mdlMapAPI.MAIsTopic(mtopic) Then
            Exit Sub
        End If
        If viewno >= 0 Then
            xattributes = mtopic.topic.Attributes("http://www.realize.se/schemas/topicdata/" & Trim(viewno.ToString))
        Else
            MsgBox(My.Resources.MmAnalyticViewsAddIn.errTopicView, MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' One decimal place with a point in every culture, e.g. 12.34 is saved as "12.3".
        Dim x As String = t.x.ToString("##0.0", Globalization.CultureInfo.InvariantCulture)
        Dim y As String = t.y.ToString("##0.0", Globalization.CultureInfo.InvariantCulture)
        xattributes.SetAttributeValue("analyticscoord", x & ";" & y)
        If t.status <> "" Then
            xattributes.SetAttributeValue("analyticsstatus", t.status)
        End If
        If t.glg <> "" Then
            xattributes.SetAttributeValue("analyticsglg", t.glg)
        End If

        mtopic.topic = Nothing
    End Sub
    ''' <summary>
    ''' Replaces the whole list with the topics that hold data for viewno, in the map's own order.
    ''' </summary>
    Public Sub TopicsLoadFromMap(ByVal map As mdlMapAPI.MAMap, ByVal view As mdlUtil.AView, ByVal viewno As Integer)
        'goes within active view and checks for topics for that view
        'suffix of custom params determines the view the topic belongs to. This may be clumsy
        Dim t_CentralTopic As Elnerex.MindManager.Interop.Topic
        ' The walk starts from the central topic of the map returned by MAGetCurrentMap.
        t_CentralTopic = mdlMapAPI.MAGetCurrentMap.map.CentralTopic

        alltopics.Clear()
        Call GetTopicsInfo(t_CentralTopic, view, viewno)
        t_CentralTopic = Nothing

    End Sub
    ''' <summary>
    ''' Pre-order recursion adds a topic before any of its subtopics, so the list follows the map
    ''' tree from the top down. Topics without the view namespace are not added, but their subtopics
    ''' are still visited.
    ''' </summary>
    Private Sub GetTopicsInfo(ByVal intopic As Elnerex.MindManager.Interop.Topic, ByVal v As mdlUtil.AView, ByVal viewno As Integer)
        Dim t_PossibleTopic As Elnerex.MindManager.Interop.Topic
        Dim xattributes As Elnerex.MindManager.Interop.CustomAttributes
        Dim tmptopic As New mdlUtil.TopicInfo
        Dim coord(5) As String
        Dim coordStr As String

        If intopic.HasAttributesNamespace("http://www.realize.se/schemas/topicdata/" & Trim(viewno.ToString)) Then
            xattributes = intopic.Attributes("http://www.realize.se/schemas/topicdata/" & Trim(viewno.ToString))
            tmptopic.view = v.analyticsview
            tmptopic.text = mdlUtil.f_GetTopicText(intopic)
            tmptopic.topicguid = intopic.Guid
            coordStr = xattributes.GetAttributeValue("analyticscoord")

            If coordStr = "" Then
                tmptopic.status = "notused"
            Else
                coord = Split(coordStr, ";")
                tmptopic.x = Convert.ToDouble(coord(0), Globalization.CultureInfo.InvariantCulture)
                tmptopic.y = Convert.ToDouble(coord(1), Globalization.CultureInfo.InvariantCulture)

                tmptopic.status = xattributes.GetAttributeValue("analyticsstatus")
            End If
            ' glg is read even when the coordinates are missing.
            tmptopic.glg = xattributes.GetAttributeValue("analyticsglg")
            Call TopicCreate(tmptopic)
        End If

        If intopic.SubTopics(False).Count > 0 Then
            For Each t_PossibleTopic In intopic.SubTopics(False)
                Call GetTopicsInfo(t_PossibleTopic, v, viewno)
            Next
        End If
    End Sub
#End Region


End Class
