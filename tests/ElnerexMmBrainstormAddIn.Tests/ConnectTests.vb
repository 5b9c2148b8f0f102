Imports MM = Elnerex.MindManager.Interop
Imports Elnerex.MmBrainstormAddIn

''' <summary>
''' Each test builds its own BrainstormHost, with the trial expired or not. It then drives the
''' add-in through host commands, the task pane's buttons and the dialogs they open, and checks the
''' map, the forms and the files written under LocalData.
''' </summary>
Public Class ConnectTests

    ''' <summary>
    ''' The result is compared as an array, so both the order and the count of a topic's user icons
    ''' matter.
    ''' </summary>
    Private Shared Function Icons(ByVal m_Topic As MM.Topic) As MM.MmStockIcon()
        Return m_Topic.UserIcons.Cast(Of MM.Icon)().Select(Function(i) i.StockIcon).ToArray()
    End Function

    Private Shared Function SubTopicTexts(ByVal m_Topic As MM.Topic) As String()
        Return m_Topic.SubTopics.Cast(Of MM.Topic)().Select(Function(t) t.Text).ToArray()
    End Function

    <Fact>
    Public Sub WhileTheTrialHasExpiredOnlyTheChallengeCommandIsEnabled()
        ' BrainstormHost(True) marks the trial expired before Connect runs. The add-in still
        ' registers all five commands, in this order.
        Using o_Host As New BrainstormHost(True)
            Assert.Equal(New String() {"brainstorm", "brainstorm2", "challenge", "idea", "inspiration"}, _
                         o_Host.App.Commands.Cast(Of MM.Command)().Select(Function(c) c.Name).ToArray())
            For Each s_Name As String In New String() {"brainstorm", "brainstorm2", "idea", "inspiration"}
                Assert.False(o_Host.IsEnabled(s_Name))
                ' A disabled command also refuses a direct click, so PerformClick returns False.
                Assert.False(o_Host.Command(s_Name).PerformClick())
            Next
            Assert.True(o_Host.IsEnabled("challenge"))

            ' The pane's own buttons that change the map follow the same check.
            Dim o_Form As Form = CType(Control.FromHandle(New IntPtr(o_Host.App.TaskPanes(1).hWnd)), Form)
            ' Connect has already created the pane, so it is found through its window handle
            ' without clicking brainstorm. The button name is passed as the message, so a failure
            ' names it.
            For Each s_Button As String In New String() {"btnEnterIdeas", "btnPredefinedChallenges", "btnCustomChallenges", _
                                                         "btnFocusOnSelectedChallenge", "btnAddCategorization", "btnAddRefinement"}
                Assert.False(BrainstormHost.Find(Of Button)(o_Form, s_Button).Enabled, s_Button)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ACustomChallengeBecomesATopicWithNotesAndTheQuestionIcon()
        Using o_Host As New BrainstormHost(True)
            ' Challenge stays usable after the trial. The click returns while the challenge dialog
            ' is still open, so the test fills it in afterwards.
            Assert.True(o_Host.Command("challenge").PerformClick())
            Dim o_Dialog As frmChallenges = BrainstormHost.OpenForm(Of frmChallenges)()
            BrainstormHost.Find(Of TextBox)(o_Dialog, "txtChallenge").Text = "How can we sell more?"
            BrainstormHost.Find(Of TextBox)(o_Dialog, "txtNotes").Text = "This year"
            BrainstormHost.Click(o_Dialog, "OK_Button")

            ' The new map starts with no subtopics, so item 1 of the one-based collection is the
            ' topic just added. The count of 1 checked further down confirms it.
            Dim m_Topic As MM.Topic = o_Host.Map.CentralTopic.SubTopics()(1)
            Assert.Equal("How can we sell more?", m_Topic.Text)
            Assert.Equal("This year", m_Topic.Notes.Text)
            Assert.Equal(New MM.MmStockIcon() {MM.MmStockIcon.mmStockIconQuestion}, Icons(m_Topic))
            ' The map gets the add-in's marker group with its three icons, and one undo step.
            Dim m_Group As MM.MapMarkerGroup = o_Host.Map.MapMarkerGroups.Cast(Of MM.MapMarkerGroup)().Single(Function(g) g.Name = "Brainstorm")
            Assert.Equal(New String() {"Brainstorm - Challenges", "Brainstorm - Ideas", "Focus on selected challenge"}, _
                         m_Group.Cast(Of MM.MapMarker)().Select(Function(m) m.Label).ToArray())
            ' The topic, its notes, its icon and the marker group arrive together as one undo
            ' step.
            Assert.Equal(New String() {"Add to map"}, o_Host.Map.UndoCaptions.ToArray())
            ' The box is emptied for the next challenge, which leaves OK disabled.
            Assert.False(BrainstormHost.Find(Of Button)(o_Dialog, "OK_Button").Enabled)
            ' Enter in the empty box adds no topic, and is kept out of the box.
            Dim o_Enter As New KeyEventArgs(Keys.Return)
            ' OnKeyDown is protected, so reflection raises it on the emptied box with Return. The
            ' same KeyEventArgs object is then read back to see whether the handler suppressed the
            ' key press.
            GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                .Invoke(BrainstormHost.Find(Of TextBox)(o_Dialog, "txtChallenge"), New Object() {o_Enter})
            Assert.Equal(1, o_Host.Map.CentralTopic.SubTopics().Count)
            Assert.True(o_Enter.SuppressKeyPress)
        End Using
    End Sub

    <Fact>
    Public Sub PredefinedChallengesGoUnderTheSelectedTopic()
        Using o_Host As New BrainstormHost(False)
            ' Sales is selected before the pane opens, so the chosen challenges must land under it
            ' rather than under the central topic.
            Dim m_Parent As MM.Topic = o_Host.Map.CentralTopic.AddSubTopic("Sales")
            o_Host.Map.Selection.Add(m_Parent)
            ' ShowPane clicks brainstorm and takes the pane's form from the first task pane's
            ' window handle.
            BrainstormHost.Click(o_Host.ShowPane(), "btnPredefinedChallenges")
            Dim o_Dialog As frmChallenges = BrainstormHost.OpenForm(Of frmChallenges)()
            ' The list comes from the challenges file shipped with the add-in.
            Dim o_List As ListBox = BrainstormHost.Find(Of ListBox)(o_Dialog, "lstChallenges")
            Assert.Equal("How can we attract new customers?", o_List.Items(0))
            ' Two items are selected with one skipped between them. The result keeps list order
            ' and holds only those two.
            o_List.SetSelected(0, True)
            o_List.SetSelected(2, True)
            BrainstormHost.Click(o_Dialog, "OK_Button")

            Assert.Equal(New String() {"How can we attract new customers?", "How can we shorten our delivery times?"}, SubTopicTexts(m_Parent))
            Assert.All(m_Parent.SubTopics.Cast(Of MM.Topic)(), _
                       Sub(t) Assert.Equal(New MM.MmStockIcon() {MM.MmStockIcon.mmStockIconQuestion}, Icons(t)))
            ' After adding, the list's selection is cleared for the next round.
            Assert.Equal(0, o_List.SelectedItems.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AnIdeaBecomesATopicWithNotesAndTheLightBulb()
        Using o_Host As New BrainstormHost(False)
            ' The idea command follows the same path as challenge, with frmEnterIdeas and the
            ' light bulb in place of the question icon.
            Assert.True(o_Host.Command("idea").PerformClick())
            Dim o_Dialog As frmEnterIdeas = BrainstormHost.OpenForm(Of frmEnterIdeas)()
            BrainstormHost.Find(Of TextBox)(o_Dialog, "txtIdea").Text = "Free delivery"
            BrainstormHost.Find(Of TextBox)(o_Dialog, "txtNotes").Text = "On orders over 50"
            BrainstormHost.Click(o_Dialog, "OK_Button")

            Dim m_Topic As MM.Topic = o_Host.Map.CentralTopic.SubTopics()(1)
            Assert.Equal("Free delivery", m_Topic.Text)
            Assert.Equal("On orders over 50", m_Topic.Notes.Text)
            Assert.Equal(New MM.MmStockIcon() {MM.MmStockIcon.mmStockIconLightBulb}, Icons(m_Topic))
        End Using
    End Sub

    <Fact>
    Public Sub FocusMarksTheSelectedChallengeOnceATopicIsSelected()
        Using o_Host As New BrainstormHost(False)
            Dim o_Form As Form = o_Host.ShowPane()
            Dim o_Focus As Button = BrainstormHost.Find(Of Button)(o_Form, "btnFocusOnSelectedChallenge")
            ' Before the add-in has been told of any selection, Focus is off even though the pane
            ' is shown.
            Assert.False(o_Focus.Enabled)

            ' The host reports the opened map, then the selection of a topic in it.
            o_Host.App.Events.FireDocumentEvent(MM.MmEventType.mmEventDocumentOpen, MM.MmEventTime.mmEventTimeAfter, o_Host.Map)
            Dim m_Topic As MM.Topic = o_Host.Map.CentralTopic.AddSubTopic("Grow")
            ' The selection is made on the map and then reported through BrowserSelection, after
            ' which the button is enabled.
            m_Topic.SelectOnly()
            o_Host.App.Events.FireDocumentEvent(MM.MmEventType.mmEventBrowserSelection, MM.MmEventTime.mmEventTimeAfter, m_Topic)
            Assert.True(o_Focus.Enabled)
            BrainstormHost.Click(o_Form, "btnFocusOnSelectedChallenge")
            ' Focus gives the chosen topic the target icon and no other icon.
            Assert.Equal(New MM.MmStockIcon() {MM.MmStockIcon.mmStockIconTarget}, Icons(m_Topic))

            ' A map that cannot be edited disables the button again.
            o_Host.Map.IsEditable = False
            ' Reporting the read-only map as opened again makes the add-in switch Focus off.
            o_Host.App.Events.FireDocumentEvent(MM.MmEventType.mmEventDocumentOpen, MM.MmEventTime.mmEventTimeAfter, o_Host.Map)
            Assert.False(o_Focus.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub BranchSetsAddCategorizationAndRefinementBranches()
        Using o_Host As New BrainstormHost(False)
            Dim o_Form As Form = o_Host.ShowPane()
            ' Opening the branch-set section preselects SWOT for categorization.
            BrainstormHost.Click(o_Form, "btnCategorizeNRefine")
            Assert.Equal("SWOT", BrainstormHost.Find(Of ComboBox)(o_Form, "cboAddCategorization").Text)
            ' Categorization goes under the central topic without a selection, and only once.
            BrainstormHost.Click(o_Form, "btnAddCategorization")
            ' A second click adds no copy: the central topic still holds a single SWOT branch.
            BrainstormHost.Click(o_Form, "btnAddCategorization")
            Dim m_Swot As MM.Topic = o_Host.Map.CentralTopic.SubTopics()(1)
            Assert.Equal(New String() {"SWOT"}, SubTopicTexts(o_Host.Map.CentralTopic))
            Assert.Equal(New String() {"Strengths", "Weaknesses", "Opportunities", "Threats"}, SubTopicTexts(m_Swot))

            ' Refinement adds the branches of the chosen set to every selected topic.
            BrainstormHost.Find(Of ComboBox)(o_Form, "cboAddRefinement").SelectedIndex = 1
            ' Subtopic indexes are one-based, so these are Strengths and Threats. The refinement
            ' set at SelectedIndex 1 adds Benefit, Cost and Effort.
            o_Host.Map.Selection.Add(m_Swot.SubTopics()(1))
            o_Host.Map.Selection.Add(m_Swot.SubTopics()(4))
            BrainstormHost.Click(o_Form, "btnAddRefinement")
            Assert.Equal(New String() {"Benefit", "Cost", "Effort"}, SubTopicTexts(m_Swot.SubTopics()(1)))
            Assert.Equal(New String() {"Benefit", "Cost", "Effort"}, SubTopicTexts(m_Swot.SubTopics()(4)))
            ' Weaknesses was not selected and gains nothing.
            Assert.Empty(SubTopicTexts(m_Swot.SubTopics()(2)))
        End Using
    End Sub

    <Fact>
    Public Sub AnEditedBranchSetIsSavedAndShown()
        Using o_Host As New BrainstormHost(False)
            Dim o_Form As Form = o_Host.ShowPane()
            BrainstormHost.Click(o_Form, "btnCategorizeNRefine")
            ' The editor opens beside the pane, owned by its window. A modal one would leave the pane
            ' disabled; it is hidden here, so that the test fails rather than waits.
            BrainstormHost.WithDialog(Of frmEditBranches)( _
                Sub() BrainstormHost.Click(o_Form, "btnEditCategorization"), _
                Sub(o_Modal) If o_Modal.Modal Then o_Modal.Hide())
            ' The editor is modeless, so it can be found after the click returns. Its owner is the
            ' window that holds the pane.
            Dim o_Dialog As frmEditBranches = BrainstormHost.OpenForm(Of frmEditBranches)()
            Assert.Same(o_Form.TopLevelControl, o_Dialog.Owner)
            ' Cancel hides it, and the next Edit click shows it again.
            BrainstormHost.Click(o_Dialog, "Cancel_Button")
            Assert.False(o_Dialog.Visible)
            BrainstormHost.Click(o_Form, "btnEditCategorization")
            ' Asserting on the same o_Dialog object proves the hidden instance is reused, not
            ' replaced by a new form.
            Assert.True(o_Dialog.Visible)

            ' Focus must be in the box before the text is set, or moving focus to OK would not
            ' count as leaving it.
            BrainstormHost.Find(Of TextBox)(o_Dialog, "txtBranches").Focus()
            BrainstormHost.Find(Of TextBox)(o_Dialog, "txtBranches").Text = "Inside" & vbCrLf & "Outside"
            ' Leaving the box stores the edit, as a click on Save does.
            BrainstormHost.Find(Of Button)(o_Dialog, "OK_Button").Focus()
            BrainstormHost.Click(o_Dialog, "OK_Button")
            Assert.False(o_Dialog.Visible)

            ' The pane's list shows the edited SWOT set, one item per line typed.
            Dim o_List As ListBox = BrainstormHost.Find(Of ListBox)(o_Form, "lstAddCategorization")
            Assert.Equal(New Object() {"Inside", "Outside"}, o_List.Items.Cast(Of Object)().ToArray())
            ' The sets are written to BrainstormBranches.xml in the add-in's folder under
            ' LocalData, with SWOT as the first set.
            Dim x_Saved As XDocument = XDocument.Load(Path.Combine(o_Host.LocalData, "BrainstormingAddIn", "BrainstormBranches.xml"))
            Dim x_Set As XElement = x_Saved.Root.Elements("set").First()
            Assert.Equal("SWOT", x_Set.@name)
            Assert.Equal(New String() {"Inside", "Outside"}, x_Set.Elements("branch").Select(Function(b) b.Value).ToArray())
            ' The other sets are saved unchanged.
            Assert.Equal(5, x_Saved.Root.Elements("set").Count())
        End Using
    End Sub

    <Fact>
    Public Sub CardsTurnForwardAndBackAndAFavoriteIsFoundAndSaved()
        Using o_Host As New BrainstormHost(False)
            Dim o_Form As Form = o_Host.ShowPane()
            ' Idea impulse cards come in deck order.
            BrainstormHost.Click(o_Form, "btnGenerateIdeas")
            Dim o_Prompt As TextBox = BrainstormHost.Find(Of TextBox)(o_Form, "txtPromptBig")
            BrainstormHost.Click(o_Form, "btnPrevious")
            Assert.Equal("Combine two ideas you already have.", o_Prompt.Text)
            BrainstormHost.Click(o_Form, "btnNext")
            Assert.Equal("Turn it around: what would make the problem worse?", o_Prompt.Text)
            BrainstormHost.Click(o_Form, "btnNext")
            Assert.Equal("How would a child solve it?", o_Prompt.Text)
            ' Next favorite stays hidden while no card is starred.
            Assert.False(BrainstormHost.Find(Of Button)(o_Form, "btnNextFavorite").Visible)

            BrainstormHost.Click(o_Form, "btnFavorite")
            Assert.True(BrainstormHost.Find(Of Button)(o_Form, "btnNextFavorite").Visible)
            BrainstormHost.Click(o_Form, "btnNext")
            ' Moving off the starred card and then asking for the next favorite returns to it.
            BrainstormHost.Click(o_Form, "btnNextFavorite")
            Assert.Equal("How would a child solve it?", o_Prompt.Text)

            ' The star is kept with the deck.
            o_Host.Shutdown()
            ' Shutdown runs OnBeginShutdown, which saves the changed deck to BrainstormCards.mmbd.
            ' Single requires exactly one card marked as favorite, the one starred above.
            Dim x_Card As XElement = XDocument.Load(Path.Combine(o_Host.LocalData, "BrainstormingAddIn", "BrainstormCards.mmbd")) _
                .Root.Elements("card").Single(Function(c) c.@favorite = "true")
            Assert.Equal("How would a child solve it?", x_Card.@text)
        End Using
    End Sub

    <Fact>
    Public Sub ADeckFileThatCannotBeReadLeavesTheDeckAsItWas()
        Using o_Host As New BrainstormHost(False)
            Dim o_Form As Form = o_Host.ShowPane()
            BrainstormHost.Click(o_Form, "btnGenerateIdeas")
            Dim s_File As String = Path.Combine(o_Host.LocalData, "broken.mmbd")
            ' The XML is cut off mid-element, so it cannot be parsed.
            File.WriteAllText(s_File, "<deck><card text=""Broken""")
            ' The file dialog is given the file, and the error message its OK.
            Dim i_Answered As Integer = 0
            Dim o_Timer As New Timer With {.Interval = 50}
            AddHandler o_Timer.Tick, Sub()
                                         ' Each tick answers whichever visible modal form is open.
                                         ' The file dialog gets the path typed into its ComboBox,
                                         ' and both forms are accepted through their AcceptButton.
                                         Dim o_Dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Modal)
                                         If o_Dialog Is Nothing Then Exit Sub
                                         If TypeOf o_Dialog.ActiveControl Is ComboBox Then o_Dialog.ActiveControl.Text = s_File
                                         i_Answered += 1
                                         ' Unlike WithDialog, this timer keeps running, so the
                                         ' error message that opens after the file dialog is
                                         ' answered too.
                                         o_Dialog.AcceptButton.PerformClick()
                                     End Sub
            o_Timer.Start()
            ' The menu click returns only after both modal forms have closed, so exactly two
            ' answers are counted before the timer is disposed.
            BrainstormHost.Find(Of TextBox)(o_Form, "txtPromptBig").ContextMenuStrip.Items("LoadCardDeckToolStripMenuItem").PerformClick()
            o_Timer.Dispose()

            Assert.Equal(2, i_Answered)
            ' The failed load leaves the deck in use unchanged, so its next card reads as in an
            ' untouched deck.
            BrainstormHost.Click(o_Form, "btnNext")
            Assert.Equal("Turn it around: what would make the problem worse?", BrainstormHost.Find(Of TextBox)(o_Form, "txtPromptBig").Text)
        End Using
    End Sub

    <Fact>
    Public Sub TheInspirationCommandOpensTheCardWindowOnACard()
        Using o_Host As New BrainstormHost(False)
            Dim o_Form As Form = o_Host.ShowPane()
            ' The inspiration command shows the prompt in a separate card window and hides the
            ' pane's own card panel.
            Assert.True(o_Host.Command("inspiration").PerformClick())
            Application.DoEvents()
            Dim o_Card As frmCard = BrainstormHost.OpenForm(Of frmCard)()
            Assert.True(BrainstormHost.Find(Of TextBox)(o_Card, "txtPromptBig").Visible)
            Assert.Equal("Turn it around: what would make the problem worse?", BrainstormHost.Find(Of TextBox)(o_Card, "txtPromptBig").Text)
            Assert.False(BrainstormHost.Find(Of Panel)(o_Form, "pnlCard").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ANewCardIsSavedInTheDeckAtShutdown()
        Using o_Host As New BrainstormHost(False)
            Dim o_Form As Form = o_Host.ShowPane()
            BrainstormHost.Click(o_Form, "btnGenerateIdeas")
            Dim o_Menu As ContextMenuStrip = BrainstormHost.Find(Of TextBox)(o_Form, "txtPromptBig").ContextMenuStrip
            ' WithDialog answers frmEditCard from its timer: it fills in the front and back text
            ' and presses OK.
            BrainstormHost.WithDialog(Of frmEditCard)( _
                Sub() o_Menu.Items("NewCardToolStripMenuItem").PerformClick(), _
                Sub(o_Dialog)
                    BrainstormHost.Find(Of TextBox)(o_Dialog, "txtText").Text = "What would a rival do?"
                    BrainstormHost.Find(Of TextBox)(o_Dialog, "txtBackText").Text = "Think like them."
                    BrainstormHost.Find(Of Button)(o_Dialog, "OK_Button").PerformClick()
                End Sub)
            ' The new card is shown at once.
            Assert.Equal("What would a rival do?", BrainstormHost.Find(Of TextBox)(o_Form, "txtPromptBig").Text)

            ' Shutdown saves the changed deck, including the new card.
            o_Host.Shutdown()
            Dim x_Card As XElement = XDocument.Load(Path.Combine(o_Host.LocalData, "BrainstormingAddIn", "BrainstormCards.mmbd")) _
                .Root.Elements("card").Single(Function(c) c.@text = "What would a rival do?")
            ' A card added while generating ideas is saved with mode Ideas and type Regular, with
            ' its back text kept as an attribute.
            Assert.Equal("Ideas", x_Card.@mode)
            Assert.Equal("Regular", x_Card.@type)
            Assert.Equal("Think like them.", x_Card.@backtext)
            ' Single already rules out a second copy of the new card. The deck it sits in holds 14
            ' cards in all.
            Assert.Equal(14, x_Card.Parent.Elements("card").Count())
        End Using
    End Sub

End Class
