Imports MM = Elnerex.MindManager.Interop

''' <summary>
''' Each test builds its own AddInHost inside Using, so the add-in is always disconnected at the
''' end, even when an assertion fails.
''' </summary>
Public Class ConnectTests

    ''' <summary>
    ''' Gives the add-in one text label marker group with two markers, and one subtopic, Design,
    ''' that already carries Open.
    ''' </summary>
    Private Shared Sub StatusGroup(ByVal m_Map As MM.Document)
        With m_Map.MapMarkerGroups.AddTextLabelMarkerGroup("Status*")
            .AddTextLabelMarker("Open")
            .AddTextLabelMarker("Done")
        End With
        m_Map.CentralTopic.AddSubTopic("Design").TextLabels().AddTextLabel("Open")
    End Sub

    <Fact>
    Public Sub ConnectionSetsUpCommandsEventsAndPanes()
        ' The trial is unexpired and the default host version is used, so the add-in should set up
        ' everything it offers.
        Using o_Host As New AddInHost(False, AddressOf StatusGroup)
            With o_Host.App
                ' View1 is a two-part button in the Home tab's Tools group, the other three its menu.
                Dim o_Button As MM.Control = .Ribbon.Tabs(1).Groups(1).GroupControls(1)
                Assert.True(o_Button.IsTwoPart)
                Assert.Same(.Commands(1), o_Button.Command)
                Assert.Equal(New String() {"Hot list", "Auto indexing" & vbLf & "Track markers", "Configure" & vbLf & "Marker groups"}, _
                             o_Button.Controls.Cast(Of MM.Control).Select(Function(c) c.Caption).ToArray())
                ' Four commands, because no debug tab was added; with b_DebugTab a fifth,
                ' Diagnostics, appears.
                Assert.Equal(4, .Commands.Count)
                ' Idle, document and topic events, and the markers pane event of this host version.
                Assert.Equal(9, .Events.Count)
                Assert.Equal("frmHotList", o_Host.PaneForm("Power Markers").Name)
                ' No options pane yet: it is only added on the first idle pass after the add-in
                ' judges the host's UI ready.
                Assert.Equal(0, .OptionPanes.Count)
            End With

            ' The options pane comes with the first idle pass that finds the UI ready.
            o_Host.Idle()
            ' Idle waited about two seconds the first time, so the add-in now sees the UI as
            ' ready.
            Assert.Equal("Power Markers", o_Host.App.OptionPanes(1).Title)
            Assert.True(o_Host.IsEnabled(1))
            Assert.True(o_Host.IsEnabled(4))
        End Using
    End Sub

    <Fact>
    Public Sub AMapWithABaselineHasItsDatesMovedToTodayAtConnection()
        ' The setup runs before OnConnection, so the add-in finds the baseline when it connects.
        Using o_Host As New AddInHost(False, _
            Sub(m)
                m.CentralTopic.Attributes("PowerMarkers").SetAttributeValue("Baseline.Format", "yyyyMMdd")
                m.CentralTopic.Attributes("PowerMarkers").SetAttributeValue("Baseline.Date", "20240101")
                With m.CentralTopic.AddSubTopic("Both").Task
                    .StartDate = New Date(2024, 1, 3)
                    .DueDate = New Date(2024, 1, 11)
                End With
                m.CentralTopic.AddSubTopic("Undated")
            End Sub)
            ' The baseline is 20240101 and the start date 20240103, two days later, so the start
            ' date moves to today plus 2; the due date, 20240111, moves to today plus 10.
            Assert.Equal(Date.Today.AddDays(2), o_Host.Topic("Both").Task.StartDate)
            Assert.Equal(Date.Today.AddDays(10), o_Host.Topic("Both").Task.DueDate)
            ' A topic with no dates gets none.
            Assert.True(o_Host.Topic("Undated").Task.IsEmpty)
            ' After moving the dates, the add-in drops Baseline.Date from the central topic.
            Assert.False(o_Host.Map.CentralTopic.Attributes("PowerMarkers").HasAttribute("Baseline.Date"))
        End Using
    End Sub

    <Fact>
    Public Sub WhileTheTrialHasExpiredTheCommandsAreDisabled()
        Using o_Host As New AddInHost(True, AddressOf StatusGroup)
            ' Two idle passes after the UI is ready, so the add-in has run its usual state checks
            ' under the expired trial.
            o_Host.Idle(2)
            For i As Integer = 1 To 4
                Assert.False(o_Host.IsEnabled(i))
                ' PerformClick returns False for a disabled command, so no command can run either.
                Assert.False(o_Host.App.Commands(i).PerformClick())
            Next
            ' The hot list's own buttons follow the same check.
            Dim o_Strip As ToolStrip = AddInHost.Find(Of ToolStrip)(o_Host.PaneForm("Power Markers"), "tsHotList")
            Assert.False(o_Strip.Items("tsbtnAuto").Enabled)
            Assert.False(o_Strip.Items("tsbtnConfigure").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CboLevelSetsTheDiagnosticsLevel()
        ' With the debug tab in the ribbon, the add-in adds the Diagnostics command as command 5.
        Using o_Host As New AddInHost(False, Nothing, b_DebugTab:=True)
            Assert.Equal("Diagnostics", o_Host.App.Commands(5).Caption)
            Assert.True(o_Host.App.Commands(5).PerformClick())
            Dim o_Form As Form = o_Host.PaneForm("Diagnostics")
            Dim o_Strip As ToolStrip = AddInHost.Find(Of ToolStrip)(o_Form, "ToolStrip")
            Dim o_Level As ToolStripComboBox = CType(o_Strip.Items("CboLevel"), ToolStripComboBox)
            Dim o_Text As TextBox = AddInHost.Find(Of TextBox)(o_Form, "txtTrace")
            Assert.Contains("Diagnostics activated", o_Text.Text)
            ' Index 2 is the level that diagnostics starts at.
            Assert.Equal(2, o_Level.SelectedIndex)

            ' Index 0 is ERROR, and index 3 is Events; the trace box logs each change.
            o_Level.SelectedIndex = 0
            Assert.Contains("Diagnostics level changed to ERROR", o_Text.Text)
            ' Text commands need Debug level or above.
            Assert.False(o_Strip.Items("TxtCommand").Enabled)
            o_Level.SelectedIndex = 3
            Assert.Contains("Diagnostics level changed to Events", o_Text.Text)
            Assert.True(o_Strip.Items("TxtCommand").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub OptionsWrittenByTheOptionsPaneAreReadBack()
        ' b_KeepOptions is False, so the options key is deleted first and the checks below see the
        ' defaults.
        Using o_Host As New AddInHost(False, Nothing)
            o_Host.Idle()
            Dim o_Pane As MM.OptionPane = o_Host.App.OptionPanes(1)
            o_Pane.Open()
            Dim o_Form As Form = AddInHost.OptionsForm()
            Assert.False(AddInHost.Find(Of CheckBox)(o_Form, "chkFocusWhenSelecting").Checked)
            Assert.True(AddInHost.Find(Of CheckBox)(o_Form, "chkAutomaticRefresh").Checked)
            Assert.Equal(1, AddInHost.Find(Of ComboBox)(o_Form, "cboFYStart").SelectedIndex)
            AddInHost.Find(Of CheckBox)(o_Form, "chkFocusWhenSelecting").Checked = True
            AddInHost.Find(Of CheckBox)(o_Form, "chkAutomaticRefresh").Checked = False
            AddInHost.Find(Of ComboBox)(o_Form, "cboFYStart").SelectedIndex = 3
            ' Apply writes the three changed values under OptionsKey in the current user's
            ' registry.
            Assert.True(o_Pane.Apply())
        End Using

        ' This time the key is kept, so the second connection reads back what the first one wrote.
        Using o_Host As New AddInHost(False, Nothing, b_KeepOptions:=True)
            o_Host.Idle()
            o_Host.App.OptionPanes(1).Open()
            Dim o_Form As Form = AddInHost.OptionsForm()
            Assert.True(AddInHost.Find(Of CheckBox)(o_Form, "chkFocusWhenSelecting").Checked)
            Assert.False(AddInHost.Find(Of CheckBox)(o_Form, "chkAutomaticRefresh").Checked)
            Assert.Equal(3, AddInHost.Find(Of ComboBox)(o_Form, "cboFYStart").SelectedIndex)
            ' Without automatic refresh, the hot list offers a manual update.
            Dim o_Strip As ToolStrip = AddInHost.Find(Of ToolStrip)(o_Host.PaneForm("Power Markers"), "tsHotList")
            Assert.True(o_Strip.Items("tsbtnUpdate").Available)
        End Using
        ' Removes the saved options so that they are not left in the current user's registry after
        ' the test.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(AddInHost.OptionsKey, False)
    End Sub

End Class
