Imports System.Drawing
Imports MM = Elnerex.MindManager.Interop

''' <summary>
''' Commands, in the order Connect adds them: 1 New, 2 Add, 3 View, 4 and 5 (templates, no views),
''' 6 to 25 the View menu's entries for views 0 to 19, 26 to 45 the Add menu's.
''' </summary>
Public Class AnalyticViewsTests

    ''' <summary>
    ''' AddInHost runs this setup before OnConnection. The add-in therefore connects to a map that
    ''' already holds two views: Risk in slot 0 and Cost in slot 1, with the end marker in slot 2.
    ''' Alpha is placed in Cost only.
    ''' </summary>
    Private Shared Sub RiskAndCost(ByVal o_Host As AddInHost)
        o_Host.SaveView(0, "Risk", "Impact", "Likelihood")
        o_Host.SaveView(1, "Cost", "Effort", "Value")
        ' Beta and Gamma stay unplaced. The Add tests rely on Alpha already having a place in slot
        ' 1.
        o_Host.Place("Alpha", 1, "20.0;80.0")
    End Sub

    <Fact>
    Public Sub LoadsOnlyInPro()
        ' In the Essential edition Connect registers nothing: no commands, no ribbon group and no
        ' event handlers. Disconnect is called for this edition only, as AddInHost allows.
        Using o_Host As New AddInHost(MM.MmEdition.mm_Essential)
            Assert.Equal(0, o_Host.App.Commands.Count)
            Assert.Equal(0, o_Host.App.Ribbon.Tabs(MM.MmRibbonTabType.mmTabAnalyze).Groups.Count)
            Assert.Equal(0, o_Host.App.Events.Count)
            o_Host.Disconnect()
        End Using
        Using o_Host As New AddInHost(MM.MmEdition.mm_Professional, AddressOf RiskAndCost)
            Dim o_Group As MM.RibbonGroup = o_Host.App.Ribbon.Tabs(MM.MmRibbonTabType.mmTabAnalyze).Groups(1)
            ' New, then the two-part View and Add buttons with a menu entry for each of 20 views.
            Assert.Equal(3, o_Group.GroupControls.Count)
            ' GroupControls(3) is the Add button. Its 20 entries match commands 26 to 45, so the
            ' total of 45 is 5 plus 20 plus 20.
            Assert.Equal(20, o_Group.GroupControls(3).Controls.Count)
            Assert.Equal(45, o_Host.App.Commands.Count)
            ' The entries carry the saved views' names; those past the last view are hidden.
            Assert.Equal({"Risk", "Cost", "Risk", "Cost"}, _
                         {6, 7, 26, 27}.Select(Function(i) o_Host.App.Commands(i).Caption).ToArray())
            ' Commands 8 and 28 belong to view 2, the slot that holds the end marker, so both
            ' menus stop after Cost.
            Assert.True(o_Host.App.Commands(27).VisibleInDynamicMenu)
            Assert.False(o_Host.App.Commands(8).VisibleInDynamicMenu)
            Assert.False(o_Host.App.Commands(28).VisibleInDynamicMenu)
        End Using
    End Sub

    <Fact>
    Public Sub NewMakesANamedViewOfTheSelectedTopics()
        Using o_Host As New AddInHost(MM.MmEdition.mm_Professional)
            ' No view yet: only New is enabled.
            o_Host.SelectTopics("Alpha", "Beta")
            ' Commands 1, 2 and 3 are New, Add and View. Without a saved view only New can act.
            Assert.Equal({True, False, False}, {o_Host.IsEnabled(1), o_Host.IsEnabled(2), o_Host.IsEnabled(3)})

            ' The input box is modal, so its answer is queued first. The timer from Answer fires
            ' inside the box's message loop, types the name and clicks OK.
            AddInHost.Answer("Risk")
            Assert.True(o_Host.Click(1))
            Assert.Equal("Risk", o_Host.Attr("Plan", AddInHost.ViewData & "0", "analyticsname"))
            ' Saving slot 0 also writes the end marker into slot 1, the same layout that SaveView
            ' builds.
            Assert.Equal("@@notfound@@", o_Host.Attr("Plan", AddInHost.ViewData & "1", "analyticsname"))
            For Each s_Topic As String In {"Alpha", "Beta"}
                ' New puts every selected topic in the middle of the chart, 50 on both axes.
                ' Unselected Gamma gets no data for the view.
                Assert.Equal("50.0;50.0", o_Host.Attr(s_Topic, AddInHost.TopicData & "0", "analyticscoord"))
                Assert.Equal("inuse", o_Host.Attr(s_Topic, AddInHost.TopicData & "0", "analyticsstatus"))
            Next
            Assert.False(o_Host.Topic("Gamma").HasAttributesNamespace(AddInHost.TopicData & "0"))
            Assert.Equal("Analytic Views - Risk", AddInHost.ViewForm().Text)

            ' The menus follow when the selection changes or the map gains focus; Add needs a
            ' selected topic, and a read-only map allows neither New nor Add.
            o_Host.App.Events.FireDocumentEvent(MM.MmEventType.mmEventSelectionChanged, MM.MmEventTime.mmEventTimeAfter, o_Host.Map)
            Assert.Equal("Risk", o_Host.App.Commands(6).Caption)
            Assert.True(o_Host.App.Commands(6).VisibleInDynamicMenu)
            ' Activation recomputes the enabled states. Alpha and Beta are still selected, so Add
            ' is enabled too.
            o_Host.Activate()
            Assert.Equal({True, True, True}, {o_Host.IsEnabled(1), o_Host.IsEnabled(2), o_Host.IsEnabled(3)})
            o_Host.Map.Selection.RemoveAll()
            Assert.False(o_Host.IsEnabled(2))
            o_Host.SelectTopics("Gamma")
            ' With Gamma selected but the map read-only, New and Add turn off while View stays on.
            o_Host.Map.IsEditable = False
            Assert.Equal({False, False, True}, {o_Host.IsEnabled(1), o_Host.IsEnabled(2), o_Host.IsEnabled(3)})
        End Using
    End Sub

    <Fact>
    Public Sub CancelledNameMakesNoView()
        Using o_Host As New AddInHost(MM.MmEdition.mm_Professional)
            o_Host.SelectTopics("Alpha")
            ' Answering Nothing cancels the input box. The click still reports True, but neither
            ' the map nor Alpha gains view data.
            AddInHost.Answer(Nothing)
            Assert.True(o_Host.Click(1))
            Assert.False(o_Host.Topic("Plan").HasAttributesNamespace(AddInHost.ViewData & "0"))
            Assert.False(o_Host.Topic("Alpha").HasAttributesNamespace(AddInHost.TopicData & "0"))
        End Using
    End Sub

    <Fact>
    Public Sub AddPutsTheSelectionIntoTheChosenViewAndKeepsPlacedTopics()
        Using o_Host As New AddInHost(MM.MmEdition.mm_Professional, AddressOf RiskAndCost)
            o_Host.SelectTopics("Alpha", "Beta")
            ' Command 27 is the Add menu entry for view 1, Cost. Alpha keeps its 20;80 place,
            ' while Beta enters at the middle and is left out of view 0.
            Assert.True(o_Host.Click(27))
            Assert.Equal("20.0;80.0", o_Host.Attr("Alpha", AddInHost.TopicData & "1", "analyticscoord"))
            Assert.Equal("50.0;50.0", o_Host.Attr("Beta", AddInHost.TopicData & "1", "analyticscoord"))
            Assert.Equal("inuse", o_Host.Attr("Beta", AddInHost.TopicData & "1", "analyticsstatus"))
            Assert.False(o_Host.Topic("Beta").HasAttributesNamespace(AddInHost.TopicData & "0"))
            Assert.Equal("Analytic Views - Cost", AddInHost.ViewForm().Text)
        End Using
    End Sub

    <Fact>
    Public Sub PlacesAreStoredWithAPointInACultureThatWritesADecimalComma()
        Dim o_Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' In de-DE a double is written as 20,5, yet the stored text must still read 20.5;80.5
        ' after Add runs over the placed topic. The old culture is restored in Finally, so tests
        ' that run after this one are unaffected.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Using o_Host As New AddInHost(MM.MmEdition.mm_Professional, AddressOf RiskAndCost)
                o_Host.Place("Alpha", 1, "20.5;80.5")
                o_Host.SelectTopics("Alpha")
                Assert.True(o_Host.Click(27))
                Assert.Equal("20.5;80.5", o_Host.Attr("Alpha", AddInHost.TopicData & "1", "analyticscoord"))
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = o_Culture
        End Try
    End Sub

    <Fact>
    Public Sub ViewReopensASavedViewAndSavesAMovedTopic()
        Using o_Host As New AddInHost(MM.MmEdition.mm_Professional, AddressOf RiskAndCost)
            ' Command 7 is the View menu entry for view 1, so the form opens Cost with its saved
            ' axis names.
            Assert.True(o_Host.Click(7))
            Dim o_Form As Form = AddInHost.ViewForm()
            Assert.Equal("Analytic Views - Cost", o_Form.Text)
            Assert.Equal("Effort", AddInHost.Find(Of TextBox)(o_Form, "txtXName").Text)
            Assert.Equal("Value", AddInHost.Find(Of TextBox)(o_Form, "txtYName").Text)

            ' Alpha is drawn 20% along and 80% up the axes, which span 0.15 to 0.85 of the chart.
            Dim o_Chart As Panel = AddInHost.Find(Of Panel)(o_Form, "pnlChart")
            ' Worked point: x is 0.15 + 0.20 × 0.70 = 0.29 of the width. Y counts down from the
            ' top, so it is 0.85 − 0.80 × 0.70 = 0.29 of the height.
            Dim o_Alpha As New Point(CInt(0.29 * o_Chart.ClientSize.Width), CInt(0.29 * o_Chart.ClientSize.Height))
            Using o_Bitmap As New Bitmap(o_Chart.Width, o_Chart.Height)
                ' Rendering the panel to a bitmap shows Alpha drawn in SteelBlue at exactly that
                ' pixel.
                o_Chart.DrawToBitmap(o_Bitmap, New Rectangle(Point.Empty, o_Chart.Size))
                Assert.Equal(Color.SteelBlue.ToArgb(), o_Bitmap.GetPixel(o_Alpha.X, o_Alpha.Y).ToArgb())
            End Using

            ' Dragged to the middle of the chart: 50% on both axes, saved on the topic.
            Mouse(o_Chart, "OnMouseDown", o_Alpha)
            ' Releasing at the centre gives (0.5 − 0.15) / 0.70 = 0.5, which is 50 on each axis.
            ' The range of ±0.5 absorbs the integer halving of odd sizes.
            Mouse(o_Chart, "OnMouseUp", New Point(o_Chart.ClientSize.Width \ 2, o_Chart.ClientSize.Height \ 2))
            Dim a_Coord() As String = o_Host.Attr("Alpha", AddInHost.TopicData & "1", "analyticscoord").Split(";"c)
            Assert.InRange(CDbl(a_Coord(0)), 49.5, 50.5)
            Assert.InRange(CDbl(a_Coord(1)), 49.5, 50.5)

            ' A renamed axis is saved with the view.
            AddInHost.Find(Of TextBox)(o_Form, "txtXName").Text = "Money spent"
            AddInHost.Find(Of Button)(o_Form, "btnSave").PerformClick()
            ' Save stores the axis name with its space turned into an underscore, plus the same
            ' ,,,True tail that SaveView writes. View 0 is left as it was.
            Assert.Equal("Money_spent,,,True", o_Host.Attr("Plan", AddInHost.ViewData & "1", "analyticsx"))
            Assert.Equal("Risk", o_Host.Attr("Plan", AddInHost.ViewData & "0", "analyticsname"))
        End Using
    End Sub

    ''' <summary>
    ''' OnMouseDown and OnMouseUp are protected, so reflection calls them with a single left-button
    ''' click at the given point, raising the panel's mouse handlers without a real pointer.
    ''' </summary>
    Private Shared Sub Mouse(ByVal o_Control As Control, ByVal s_Handler As String, ByVal o_At As Point)
        GetType(Control).GetMethod(s_Handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(o_Control, New Object() {New MouseEventArgs(MouseButtons.Left, 1, o_At.X, o_At.Y, 0)})
    End Sub

End Class
