Imports MM = Elnerex.MindManager.Interop

Public Class IndexingTests

    ''' <summary>
    ''' A hot-list-only label group with a due-date auto marker, a roll-up icon group (the highest,
    ''' that is the first, marker goes up), and topics that carry their markers.
    ''' </summary>
    Private Shared Sub MarkedMap(ByVal m_Map As MM.Document)
        With m_Map.MapMarkerGroups.AddTextLabelMarkerGroup("Status*")
            .AddTextLabelMarker("Open")
            .AddTextLabelMarker("Late$task:duedate:overdue")
        End With
        With m_Map.MapMarkerGroups.AddIconMarkerGroup("Signals+")
            .AddStockIconMarker("Idea", MM.MmStockIcon.mmStockIconLightBulb)
            .AddStockIconMarker("Goal", MM.MmStockIcon.mmStockIconTarget)
        End With
        With m_Map.CentralTopic
            .AddSubTopic("Design").TextLabels().AddTextLabel("Open")
            With .AddSubTopic("Build")
                With .AddSubTopic("Tests")
                    .TextLabels().AddTextLabel("Open")
                    .Icons(False).AddStockIcon(MM.MmStockIcon.mmStockIconTarget)
                End With
                .AddSubTopic("Code").Icons(False).AddStockIcon(MM.MmStockIcon.mmStockIconLightBulb)
            End With
            With .AddSubTopic("Ship").Task
                .DueDate = Date.Today.AddDays(-2)
                .Complete = 0
            End With
        End With
    End Sub

    ''' <summary>Connects with the trial unexpired, shows the hot list and lets Auto mode index the map.</summary>
    Private Shared Function IndexedHost() As AddInHost
        Dim o_Host As New AddInHost(False, AddressOf MarkedMap)
        Assert.True(o_Host.App.Commands(1).PerformClick())
        o_Host.Idle(3)
        Return o_Host
    End Function

    Private Shared Function Icons(ByVal m_Topic As MM.Topic) As String()
        Return m_Topic.Icons(False).Cast(Of MM.Icon).Select(Function(i) i.Name).ToArray()
    End Function

    <Fact>
    Public Sub AutoModeFillsTheHotList()
        Using o_Host As AddInHost = IndexedHost()
            Assert.Equal(New String() {"Status/Open/Design", "Status/Open/Tests", "Status/Late/Ship", _
                                       "Signals/Idea/Code", "Signals/Goal/Tests"}, o_Host.HotList())
            ' Indexing is on, and the map keeps its own markers.
            Dim b_Enabled, b_Checked As Boolean
            o_Host.App.Commands(3).QueryState(b_Enabled, b_Checked)
            Assert.True(b_Enabled And b_Checked)
        End Using
    End Sub

    <Fact>
    Public Sub IndexingStaysOffWhileTheTrialHasExpired()
        Using o_Host As New AddInHost(True, AddressOf MarkedMap)
            o_Host.Idle(3)
            Assert.Empty(o_Host.Topic("Build").Icons(False).Cast(Of Object))
            Assert.False(o_Host.Topic("Ship").TextLabels().ContainsTextLabel("Late$task:duedate:overdue"))
            Assert.Empty(o_Host.HotList())

            ' Once the trial no longer counts as expired, Auto indexing can be switched on.
            o_Host.App.TrialExpired = False
            Assert.True(o_Host.App.Commands(3).PerformClick())
            o_Host.Idle(3)
            Assert.Contains("Signals/Idea/Code", o_Host.HotList())
            Assert.Equal(New String() {"StockIcon-3"}, Icons(o_Host.Topic("Build")))
        End Using
    End Sub

    <Fact>
    Public Sub MarkerChangesShowInTheHotListAfterTheNextIdle()
        Using o_Host As AddInHost = IndexedHost()
            Dim m_Design As MM.Topic = o_Host.Topic("Design")
            m_Design.Icons(False).AddStockIcon(MM.MmStockIcon.mmStockIconTarget)
            o_Host.Modified(m_Design)
            o_Host.Idle()
            Assert.Contains("Signals/Goal/Design", o_Host.HotList())

            m_Design.TextLabels().RemoveTextLabel("Open")
            o_Host.Modified(m_Design)
            o_Host.Idle()
            Assert.DoesNotContain("Status/Open/Design", o_Host.HotList())
            Assert.Contains("Status/Open/Tests", o_Host.HotList())
        End Using
    End Sub

    <Fact>
    Public Sub AMarkerAddedInTheHostIsIndexedOnceTheMarkersPaneRefreshes()
        Using o_Host As AddInHost = IndexedHost()
            o_Host.Map.MapMarkerGroups(1).AddTextLabelMarker("Blocked")
            o_Host.Topic("Code").TextLabels().AddTextLabel("Blocked")
            o_Host.App.Events.FireUserInterfaceEvent(4, MM.MmEventTime.mmEventTimeAfter, o_Host.Map)
            ' The groups are checked one step an idle pass, then the map is indexed afresh.
            o_Host.Idle(5)
            Assert.Contains("Status/Blocked/Code", o_Host.HotList())
        End Using
    End Sub

    <Fact>
    Public Sub OnceAutoIndexingIsSwitchedOffTheHotListsButtonsCanSwitchItOnAgain()
        Using o_Host As AddInHost = IndexedHost()
            Assert.True(o_Host.App.Commands(3).PerformClick())
            o_Host.Idle(3)
            Dim o_Strip As ToolStrip = AddInHost.Find(Of ToolStrip)(o_Host.PaneForm("Power Markers"), "tsHotList")
            Assert.True(o_Strip.Items("tsbtnAuto").Enabled)
            Assert.True(o_Strip.Items("tsbtnConfigure").Enabled)
            o_Strip.Items("tsbtnAuto").PerformClick()
            o_Host.Idle(3)
            Assert.Contains("Signals/Idea/Code", o_Host.HotList())
        End Using
    End Sub

    <Fact>
    Public Sub WithoutTheMarkersPaneEventAMarkerRenamedInTheHostStopsIndexingUntilItIsSwitchedOnAgain()
        ' A host from before the markers-pane event: the add-in checks the groups itself.
        Using o_Host As New AddInHost(False, AddressOf MarkedMap, s_Version:="10.1.161")
            Assert.True(o_Host.App.Commands(1).PerformClick())
            o_Host.Idle(3)
            Assert.Contains("Signals/Goal/Tests", o_Host.HotList())
            o_Host.Map.MapMarkerGroups(2)(2).Label = "Aim"
            o_Host.Idle(12)
            ' The hot list gives way to the note that the groups have changed.
            Assert.Empty(o_Host.HotList())
            Assert.Equal("Index again", AddInHost.Find(Of LinkLabel)(o_Host.PaneForm("Power Markers"), "linkListStatus").Text)
            Assert.True(o_Host.App.Commands(3).PerformClick())
            o_Host.Idle(3)
            Assert.Contains("Signals/Aim/Tests", o_Host.HotList())
        End Using
    End Sub

    <Fact>
    Public Sub AutomaticRefreshSwitchedOffDuringAPassLeavesTheMapActive()
        Using o_Host As AddInHost = IndexedHost()
            ' Five edited topics and their parents: their pass takes more than one idle.
            For Each s_Topic As String In New String() {"Design", "Build", "Tests", "Code", "Ship"}
                o_Host.Modified(o_Host.Topic(s_Topic))
            Next
            o_Host.Idle()
            o_Host.App.OptionPanes(1).Open()
            AddInHost.Find(Of CheckBox)(AddInHost.OptionsForm(), "chkAutomaticRefresh").Checked = False
            Assert.True(o_Host.App.OptionPanes(1).Apply())
            o_Host.Idle(3)
            ' The map is Active with no transition under way, so it can be configured.
            Assert.True(o_Host.IsEnabled(4))
        End Using
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(AddInHost.OptionsKey, False)
    End Sub

    <Fact>
    Public Sub ADueDateAutoMarkerComesAndGoesWithTheLateTask()
        Using o_Host As AddInHost = IndexedHost()
            Dim m_Ship As MM.Topic = o_Host.Topic("Ship")
            Assert.True(m_Ship.TextLabels().ContainsTextLabel("Late$task:duedate:overdue"))
            ' Signed as an auto marker, so that it can be taken off again.
            Assert.EndsWith("$$", m_Ship.Attributes("PowerMarkers").GetAttributeValue("SignatureList"))
            ' A task with no due date is not late.
            Dim m_Design As MM.Topic = o_Host.Topic("Design")
            m_Design.Task.Complete = 0
            o_Host.Modified(m_Design)
            o_Host.Idle()
            Assert.False(m_Design.TextLabels().ContainsTextLabel("Late$task:duedate:overdue"))

            m_Ship.Task.Complete = 100
            o_Host.Modified(m_Ship)
            o_Host.Idle()
            Assert.False(m_Ship.TextLabels().ContainsTextLabel("Late$task:duedate:overdue"))
            Assert.False(m_Ship.Attributes("PowerMarkers").HasAttribute("SignatureList"))
            Assert.DoesNotContain("Status/Late/Ship", o_Host.HotList())
        End Using
    End Sub

    <Fact>
    Public Sub AutoMarkersMatchTheCleanedTopicTextAndShortKeywords()
        Using o_Host As New AddInHost(False, _
                Sub(m_Map)
                    With m_Map.MapMarkerGroups.AddTextLabelMarkerGroup("Flags")
                        .AddTextLabelMarker("Quoted$text:contains:'")
                        .AddTextLabelMarker("Urgent$key:contains:urgent")
                        .AddTextLabelMarker("Soon$task:duedate:fu")
                    End With
                    m_Map.CentralTopic.AddSubTopic("Bob's part")
                    m_Map.CentralTopic.AddSubTopic("Fix  the urgent bug")
                    With m_Map.CentralTopic.AddSubTopic("Plan").Task
                        .DueDate = Date.Today.AddDays(3)
                        .Complete = 0
                    End With
                End Sub)
            Assert.True(o_Host.App.Commands(1).PerformClick())
            o_Host.Idle(3)
            ' A lone quote is a value, not an empty quoted one.
            Assert.True(o_Host.Topic("Bob's part").TextLabels().ContainsTextLabel("Quoted$text:contains:'"))
            ' The key is cut from the cleaned text and the rest of that text is kept.
            Dim m_Fix As MM.Topic = o_Host.Map.CentralTopic.SubTopics()(2)
            Assert.Equal("Fix the bug", m_Fix.Text)
            Assert.True(m_Fix.TextLabels().ContainsTextLabel("Urgent$key:contains:urgent"))
            ' "fu" is the short form of "future"; "ft" stands for a floating topic.
            Assert.True(o_Host.Topic("Plan").TextLabels().ContainsTextLabel("Soon$task:duedate:fu"))
        End Using
    End Sub

    <Fact>
    Public Sub ARollUpGroupSetsTheParentsMarkerFromItsSubtopics()
        Using o_Host As AddInHost = IndexedHost()
            ' Idea ranks above Goal, so Build takes Idea; the central topic takes nothing.
            Assert.Equal(New String() {"StockIcon-3"}, Icons(o_Host.Topic("Build")))
            Assert.Empty(Icons(o_Host.Topic("Project")))
            ' A marker taken from the subtopics is not the parent's own: it stays off the hot list.
            Assert.DoesNotContain("Signals/Idea/Build", o_Host.HotList())

            Dim m_Code As MM.Topic = o_Host.Topic("Code")
            m_Code.Icons(False).RemoveStockIcon(MM.MmStockIcon.mmStockIconLightBulb)
            o_Host.Modified(m_Code)
            o_Host.Idle()
            Assert.Equal(New String() {"StockIcon-8"}, Icons(o_Host.Topic("Build")))
        End Using
    End Sub

    <Fact>
    Public Sub ARollUpSetBeforeACancelInTheOverwritePromptStaysSigned()
        Using o_Host As New AddInHost(False, _
            Sub(m)
                m.MapMarkerGroups.AddTextLabelMarkerGroup("Phase+").AddTextLabelMarker("Alpha")
                m.MapMarkerGroups.AddIconMarkerGroup("Signals+").AddStockIconMarker("Idea", MM.MmStockIcon.mmStockIconLightBulb)
                With m.CentralTopic.AddSubTopic("Build")
                    .Icons(False).AddStockIcon(MM.MmStockIcon.mmStockIconLightBulb)
                    With .AddSubTopic("Code")
                        .TextLabels().AddTextLabel("Alpha")
                        .Icons(False).AddStockIcon(MM.MmStockIcon.mmStockIconLightBulb)
                    End With
                End With
            End Sub)
            ' Build takes Alpha from Code; its own Idea would become Code's too: the prompt asks, and Cancel ends the pass.
            Dim i_Prompts As Integer = 0
            Using o_Timer As Timer = AddInHost.Answer( _
                Sub(o_Form)
                    If o_Form.Name <> "frmOverwrite" Then Return
                    i_Prompts += 1
                    AddInHost.Find(Of Button)(o_Form, "btnCancel").PerformClick()
                End Sub)
                Assert.True(o_Host.App.Commands(1).PerformClick())
                o_Host.Idle(3)
            End Using
            Assert.Equal(1, i_Prompts)
            Assert.True(o_Host.Topic("Build").TextLabels().ContainsTextLabel("Alpha"))

            ' Alpha is signed as taken from Code, so it goes once Code no longer has it.
            Dim m_Code As MM.Topic = o_Host.Topic("Code")
            m_Code.TextLabels().RemoveTextLabel("Alpha")
            m_Code.Icons(False).RemoveStockIcon(MM.MmStockIcon.mmStockIconLightBulb)
            o_Host.Modified(m_Code)
            o_Host.Idle()
            Assert.False(o_Host.Topic("Build").TextLabels().ContainsTextLabel("Alpha"))
        End Using
    End Sub

    ''' <summary>A left click on the node's label, as the tree view reports it.</summary>
    Private Shared Sub Click(ByVal o_Tree As TreeView, ByVal o_Node As TreeNode)
        Dim o_Point As Drawing.Point = o_Node.Bounds.Location + New Drawing.Size(2, o_Node.Bounds.Height \ 2)
        GetType(Control).GetMethod("OnMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(o_Tree, New Object() {New MouseEventArgs(MouseButtons.Left, 1, o_Point.X, o_Point.Y, 0)})
    End Sub

    <Fact>
    Public Sub ClickingATopicNodeSelectsTheTopic()
        Using o_Host As AddInHost = IndexedHost()
            Dim o_Tree As TreeView = o_Host.HotListTree()
            ' A marker node comes closed: a click opens it, and a click on one of its topics selects that topic.
            Click(o_Tree, o_Tree.Nodes(0).Nodes(0))
            Assert.Equal("Tests", o_Tree.Nodes(0).Nodes(0).Nodes(1).Text)
            Click(o_Tree, o_Tree.Nodes(0).Nodes(0).Nodes(1))
            Assert.Same(o_Host.Topic("Tests"), o_Host.Map.Selection.PrimaryTopic)
            Assert.Equal(1, o_Host.Map.Selection.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AChangeInTheConfigurationDialogReindexesTheMap()
        Using o_Host As AddInHost = IndexedHost()
            ' Signals rolls up the lowest marker from now on.
            Using o_Timer As Timer = AddInHost.Answer( _
                Sub(o_Form)
                    If o_Form.Name <> "frmConfig" Then Return
                    Dim o_Behaviour As ComboBox = AddInHost.Find(Of TableLayoutPanel)(o_Form, "tblMarkerSet").Controls.OfType(Of ComboBox)().ElementAt(1)
                    o_Behaviour.SelectedIndex = o_Behaviour.Items.Cast(Of String).ToList().FindIndex(Function(s) s.Contains("lowest"))
                    AddInHost.Find(Of Button)(o_Form, "btnOK").PerformClick()
                End Sub)
                Assert.True(o_Host.App.Commands(4).PerformClick())
            End Using
            o_Host.Idle(3)
            Assert.Equal("-", o_Host.Map.MapMarkerGroups(2).GetAttributes("PowerMarkers").GetAttributeValue("GroupBehaviour"))
            Assert.Equal(New String() {"StockIcon-8"}, Icons(o_Host.Topic("Build")))
        End Using
    End Sub

    <Fact>
    Public Sub ImportMarkersAddsATopicsOrphanMarkersToTheMapsGroups()
        Using o_Host As AddInHost = IndexedHost()
            o_Host.Topic("Design").TextLabels().AddTextLabel("Urgent")
            o_Host.Topic("Design").Icons(False).AddStockIcon(MM.MmStockIcon.mmStockIconQuestion)
            Dim i_MessageBoxes As Integer = 0
            Dim b_InReach As Boolean = False
            Using o_Timer As Timer = AddInHost.Answer( _
                Sub(o_Form)
                    Select Case o_Form.Name
                        Case "frmConfig"
                            ' Import, then (once its dialogs are done) close without saving.
                            Dim o_Import As Button = AddInHost.Find(Of Button)(o_Form, "btnImport")
                            If o_Import.Tag Is Nothing AndAlso o_Import.Visible Then
                                ' The button and its label lie inside the dialog, clear of the other buttons.
                                Dim o_Label As Drawing.Rectangle = AddInHost.Find(Of Label)(o_Form, "lblImport").Bounds
                                b_InReach = o_Form.ClientRectangle.Contains(Drawing.Rectangle.Union(o_Import.Bounds, o_Label)) _
                                    AndAlso o_Form.GetChildAtPoint(o_Import.Location + New Drawing.Size(o_Import.Width \ 2, o_Import.Height \ 2)) Is o_Import _
                                    AndAlso Not o_Form.Controls.OfType(Of Button).Any(Function(b) b IsNot o_Import AndAlso b.Visible AndAlso _
                                        (b.Bounds.IntersectsWith(o_Import.Bounds) OrElse b.Bounds.IntersectsWith(o_Label)))
                                o_Import.Tag = "pressed"
                                o_Import.PerformClick()
                            Else
                                o_Form.Close()
                            End If
                        Case "frmImportMarker"
                            ' The label and the icon, named here, are imported; the task's completion, an orphan too, is not.
                            Dim o_Name As TextBox = AddInHost.Find(Of TextBox)(o_Form, "txtMarkerName")
                            If AddInHost.Find(Of Label)(o_Form, "lblIconCaption").Text = "Icon" Then o_Name.Text = "Ask"
                            AddInHost.Find(Of Button)(o_Form, If(o_Name.Text = "", "btnSkipMarker", "btnImport")).PerformClick()
                        Case Else
                            ' The message boxes: the import prompt and the report, then
                            ' the question whether to save the dialog's own changes.
                            If o_Form.Controls.OfType(Of Button).Any(Function(b) b.Text = "OK") Then
                                i_MessageBoxes += 1
                                AddInHost.Press(o_Form, "OK")
                            Else
                                AddInHost.Press(o_Form, "No")
                            End If
                    End Select
                End Sub)
                Assert.True(o_Host.App.Commands(4).PerformClick())
            End Using
            Assert.True(b_InReach)
            Assert.Equal(2, i_MessageBoxes)
            ' The map's text label group takes the new label; labels it holds are not offered.
            Assert.Equal(New String() {"Open", "Late$task:duedate:overdue", "Urgent"}, _
                         o_Host.Map.MapMarkerGroups(1).Cast(Of MM.MapMarker).Select(Function(m) m.Label).ToArray())
            ' The icon goes into the map's stock icon group, once.
            Assert.Equal(New String() {"Ask"}, o_Host.Map.MapMarkerGroups.GetMandatoryMarkerGroup(MM.MmMapMarkerGroupType.mmMapMarkerGroupTypeStockIcon) _
                         .Cast(Of MM.MapMarker).Select(Function(m) m.Label).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub WithActiveLegendsTheReloadCommandReattachesALegend()
        ' Active Legends come on with their map part file in the user's map schema folder.
        Dim s_Folder As String = IO.Path.Combine(New MM.Application(MM.MmEdition.mm_Professional).Path(MM.MmDirectory.mmDirUserMapSchema), "Power Markers")
        IO.Directory.CreateDirectory(s_Folder)
        IO.File.WriteAllText(IO.Path.Combine(s_Folder, "Active Legends.mmmp"), "")
        Try
            Using o_Host As New AddInHost(False, Sub(m) m.CentralTopic.AddSubTopic("Legend"))
                Dim m_Legend As MM.Topic = o_Host.Topic("Legend")
                o_Host.Map.Selection.Add(m_Legend)
                Assert.Equal(New String() {"Rebuild markers", "Attach Active Legend", "Detach and reload Active Legend settings"}, _
                             o_Host.App.Commands.Cast(Of MM.Command).Skip(4).Select(Function(c) c.Caption).ToArray())
                ' Reload is for legends only.
                Assert.False(o_Host.App.Commands(7).PerformClick())
                Assert.True(o_Host.App.Commands(6).PerformClick())
                Assert.True(o_Host.App.Commands(7).PerformClick())
                Assert.Equal("www.addin-vendor.example/uri/pm/bt/activelegend", m_Legend.BusinessTopic.BusinessTypeUri)
            End Using
        Finally
            IO.Directory.Delete(s_Folder, True)
        End Try
    End Sub

End Class
