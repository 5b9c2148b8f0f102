' Shows a configuration dialog for one map: a scrollable table with one row per marker group,
' where each row sets how that group is managed, beside a column of map-wide options and an import
' button. The constructor loads the texts. It then copies the map's session settings and marker
' groups into fields and clsGroupSetting rows, and sizes and positions every control. Edits change
' only those copies, and IsEdited compares them with the stored values to enable the save button.
' Saving writes the options to the map session and each row to its document group, while the
' defaults button copies them into the global options instead.
Imports Elnerex.MindManager.Interop

Friend Class frmConfig

#Region "Declarations"

    ''' <summary>
    ''' Caps the visible height of the marker table, so a taller table scrolls inside its panel
    ''' instead of growing the form.
    ''' </summary>
    Private Const N_InitialTableHeight As Integer = 420
    Private Const B_IncludeV3Controls As Boolean = False
    ''' <summary>
    ''' Width passed to f_Wrap for the option texts and the import label; the import prompt uses 60
    ''' instead.
    ''' </summary>
    Private Const N_TextBlockWidth As Integer = 72

    ' - clsMap for one map only
    Private o__Map As clsMap = Nothing
    ' - clsMap.HasExtendedConfig
    Private b__ExtendedConfig As Boolean

    ''' <summary>
    ''' The document of o__Map, used for the caption, the marker groups and the import.
    ''' </summary>
    Private m__Document As Document = Nothing
    ''' <summary>
    ''' Working copies of the map options. p_LoadMap fills them from the session marker set, the
    ''' check boxes update them, and f_DocumentOptionsEdited compares them with the session values
    ''' to detect edits.
    ''' </summary>
    Private b__RollupCT As Boolean
    ''' <summary>
    ''' No control edits this value; p_LoadMap rereads it from the session and it is written back
    ''' unchanged.
    ''' </summary>
    Private b__IncludeFiltered As Boolean = Utilities.B_DefIncludeFiltered
    Private b__IgnoreLegends As Boolean
    Private b__HideCompleted As Boolean
    Private b__SetFromIndex As Boolean
    ''' <summary>
    ''' Number of filled entries in o__GroupSettings; every loop over the rows uses this count
    ''' rather than the array length.
    ''' </summary>
    Private i__GroupCount As Integer = 0
    ''' <summary>
    ''' Grown one entry at a time by p_AddGroup and set to Nothing by p_RemoveGroupTable.
    ''' </summary>
    Private o__GroupSettings As clsGroupSetting()
    ''' <summary>
    ''' Set by the save button so that FormClosing closes without asking about unsaved changes.
    ''' </summary>
    Private b__CancelPermission As Boolean = False
    ''' <summary>
    ''' Kept across imports so its counters can be read after each ImportMarkers call, and released
    ''' in Destroy.
    ''' </summary>
    Private o__ImportMarkers As New clsImportMarkers

#End Region


#Region "Form_Control"

    ' One config form instance supports one single map
    Friend Sub New(ByVal o_Map As clsMap)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' - Capture incoming parameters
        o__Map = o_Map
        m__Document = o__Map.Document
        ' Chooses between the combo-box layout, with a behaviour list per group, and the simpler
        ' check-box layout; many methods below read this flag again.
        b__ExtendedConfig = o__Map.HasExtendedConfig

        ' Texts come first because p_ResizeOnLoad measures the labels and check boxes, and it
        ' relies on the Enabled flags set here.
        p_LoadTexts()
        ' The table must be filled before p_ResizeOnLoad measures its width and height.
        p_LoadMap()

        ' - Refresh the edit status
        Me.IsEdited = True

        p_ResizeOnLoad()

        ' Cancel stays the result unless a save, or an import with at least one imported marker,
        ' sets it to OK.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub p_LoadTexts()

        ' This local is False and hides the constant, so both branches that test it take their
        ' Else path: the mutex heading stays hidden and the clear and defaults buttons are
        ' disabled.
        Dim b__IncludeV3Controls As Boolean = False

        With Me
            .lblGroupHeading.Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_Col_Type, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

            If b__ExtendedConfig Then
                .lblBehaviourHeading.Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_Col_BehaviorExtended, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
            Else
                .lblBehaviourHeading.Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_Col_Behavior, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
            End If

            If (b__ExtendedConfig And b__IncludeV3Controls) Then
                .lblMutexHeading.Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_Col_Mutex, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

                .tblMarkerSet.ColumnCount = 3
                .tblMarkerSet.ColumnStyles.Add(New ColumnStyle)
                .tblMarkerSet.Controls.Add(Me.lblMutexHeading, 2, 0)
            Else
                .lblMutexHeading.Visible = False
            End If

            .lblOptionsHeading.Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_OptionsHeading, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
            .chkSetFromIndex.Text = f_Wrap(f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_Chk_SetFromIndex, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), N_TextBlockWidth)
            .chkHideCompleted.Text = f_Wrap(f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_Chk_HideCompleted, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), N_TextBlockWidth)
            .btnImport.Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_Btn_Import, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
            .lblImport.Text = f_Wrap(f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_Lbl_Import, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), N_TextBlockWidth)
            .btnImport.Visible = True
            .lblImport.Visible = True

            ' Without active legends the check box is disabled as well as hidden, so
            ' p_ResizeOnLoad, which tests Enabled, leaves no room for it.
            If Utilities.o_Options.HasActiveLegends Then
                .chkIgnoreLegends.Text = f_Wrap(f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_Chk_Legends, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), N_TextBlockWidth)
            Else
                .chkIgnoreLegends.Enabled = False
                .chkIgnoreLegends.Visible = False
            End If

            If b__ExtendedConfig Then
                ' - clsMap.HasExtendedConfig
                .chkRollupCT.Text = f_Wrap(f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_Chk_Rollup, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), N_TextBlockWidth)
            Else
                .chkRollupCT.Enabled = False
                .chkRollupCT.Visible = False
            End If

            If (b__ExtendedConfig And b__IncludeV3Controls) Then
                .btnClear.Text = Ribbon.f_CropShortcut(f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_Btn_Clear, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))
                .btnDefcon.Text = Ribbon.f_CropShortcut(f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_Btn_Default, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))
            Else
                ' Disabled buttons are left out of the button row width and placement in
                ' p_ResizeOnLoad.
                .btnClear.Enabled = False
                .btnClear.Visible = False
                .btnDefcon.Enabled = False
                .btnDefcon.Visible = False
            End If

            .btnOK.Text = Ribbon.f_CropShortcut(f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_Btn_Save, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))
            .btnCancel.Text = Ribbon.f_CropShortcut(f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_Btn_Cancel, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))

        End With

    End Sub

    ''' <summary>
    ''' Sizes the form in two passes. The first pass measures the marker panel, the widest option
    ''' control and the stacked option height. The second sets the client size and its limits, then
    ''' lays out the options top-down on the right and the buttons right-to-left along the bottom.
    ''' Option controls take part only when Enabled.
    ''' </summary>
    Private Sub p_ResizeOnLoad()

        ' N_Text collects the widest option control, N_HeightInit the stacked option height
        ' starting from a 6-pixel top margin, and N_OKbuttons the width of the bottom button row.
        Dim N_Text As Integer = 0
        Dim N_HeightInit As Integer = 6
        Dim N_OKbuttons As Integer = 0

        Dim N_FormX As Integer
        Dim N_FormY As Integer
        Dim O_TotalSize As Drawing.Size = Nothing
        With Me

            ' Difference between the outer form size and its client size
            N_FormX = .Width - .ClientSize.Width
            ' These border sizes are added back when the minimum and maximum sizes are set,
            ' because those apply to the outer form size.
            N_FormY = .Height - .ClientSize.Height

            With .pnlMarkerSet
                ' The panel takes the table with its margins plus the scrollbars
                Dim N_TableWidth As Integer = Me.tblMarkerSet.Margin.Left + Me.tblMarkerSet.Width + Me.tblMarkerSet.Margin.Right + SystemInformation.VerticalScrollBarWidth
                Dim N_TableBottom As Integer = Me.tblMarkerSet.Margin.Top + Me.tblMarkerSet.Height + Me.tblMarkerSet.Margin.Bottom
                Dim N_InitialTableBottom As Integer = Me.tblMarkerSet.Margin.Top + N_InitialTableHeight
                ' The panel is as wide as the table plus a vertical scrollbar. It is as tall as
                ' the table, but no taller than N_InitialTableHeight plus margins, plus a
                ' horizontal scrollbar. With margins of 3 and a 600-pixel table, the table bottom
                ' is 606 and the cap is 3 + 420 + 3 = 426, so the panel client height is 426 plus
                ' the scrollbar height.
                O_TotalSize = New Drawing.Size(N_TableWidth, Utilities.f_LowerOf(N_TableBottom, N_InitialTableBottom + Me.tblMarkerSet.Margin.Bottom) + SystemInformation.HorizontalScrollBarHeight)
                .ClientSize = O_TotalSize
                ' The table sits at the panel origin so that it scrolls within the panel.
                Me.tblMarkerSet.Left = 0
                Me.tblMarkerSet.Top = 0
            End With

            N_Text = Utilities.f_HigherOf(N_Text, .lblOptionsHeading.Width)
            N_HeightInit = N_HeightInit + .lblOptionsHeading.Height
            ' Each enabled option adds its height plus a 6-pixel gap to the column height.
            If .chkSetFromIndex.Enabled Then
                N_Text = Utilities.f_HigherOf(N_Text, .chkSetFromIndex.Width)
                N_HeightInit = N_HeightInit + 6 + .chkSetFromIndex.Height
            End If

            If .chkHideCompleted.Enabled Then
                N_Text = Utilities.f_HigherOf(N_Text, .chkHideCompleted.Width)
                N_HeightInit = N_HeightInit + 6 + .chkHideCompleted.Height
            End If

            ' p_LoadTexts shows the import button and its label; as with the options, Enabled
            ' tells whether they take part (Visible reads False until the form is shown).
            If .btnImport.Enabled Then
                ' Ensure the button height before measuring
                .btnImport.Height = K_ButtonHeight
                N_Text = Utilities.f_HigherOf(N_Text, .btnImport.Width)
                ' The import block reserves 12 pixels above the button and 6 above and below its
                ' label, which adds up to the same 24 pixels of gaps used when it is placed
                ' further down.
                N_HeightInit = N_HeightInit + 12 + .btnImport.Height
                N_Text = Utilities.f_HigherOf(N_Text, .lblImport.Width)
                N_HeightInit = N_HeightInit + 6 + .lblImport.Height + 6
            End If

            If .chkIgnoreLegends.Enabled Then
                N_Text = Utilities.f_HigherOf(N_Text, .chkIgnoreLegends.Width)
                N_HeightInit = N_HeightInit + 6 + .chkIgnoreLegends.Height
            End If

            If .chkRollupCT.Enabled Then
                N_Text = Utilities.f_HigherOf(N_Text, .chkRollupCT.Width)
                N_HeightInit = N_HeightInit + 6 + .chkRollupCT.Height
            End If

            ' The bottom row width starts with Cancel and OK and adds each enabled extra button
            ' with a 6-pixel gap; with 80-pixel buttons, Cancel and OK give 80 + 6 + 80 = 166.
            .btnCancel.Width = K_ButtonWidth
            N_OKbuttons = .btnCancel.Width
            .btnCancel.Height = K_ButtonHeight
            .btnOK.Width = K_ButtonWidth
            N_OKbuttons = N_OKbuttons + 6 + .btnOK.Width
            .btnOK.Height = K_ButtonHeight
            If .btnDefcon.Enabled Then
                .btnDefcon.Width = 128
                .btnDefcon.Height = K_ButtonHeight
                N_OKbuttons = N_OKbuttons + 6 + .btnDefcon.Width
            End If
            If .btnClear.Enabled Then
                .btnClear.Width = K_ButtonWidth
                .btnClear.Height = K_ButtonHeight
                N_OKbuttons = N_OKbuttons + 6 + .btnClear.Width
            End If

            ' The width is the larger of the two columns with margins and the button row with
            ' margins. For a 300-pixel panel and 200-pixel options, 6 + 300 + 6 + 200 + 24 = 536,
            ' which exceeds a 6 + 166 + 6 = 178 button row.
            Dim N_TotalW As Integer = Utilities.f_HigherOf(6 + .pnlMarkerSet.Width + 6 + N_Text + 24, 6 + N_OKbuttons + 6)
            ' The minimum keeps at least the group heading visible next to the options, and the
            ' maximum allows the whole table width without scrolling.
            Dim N_TotalWmin As Integer = 6 + .lblGroupHeading.Width + 6 + N_Text + 24
            Dim N_TotalWmax As Integer = 6 + .tblMarkerSet.Width + 6 + N_Text + 24
            ' The 12 + 24 + 6 under the taller column leaves a gap, the 24-pixel button row and
            ' the bottom margin; the minimum height fits the options alone and the maximum fits
            ' the full table.
            Dim N_TotalH As Integer = 6 + Utilities.f_HigherOf(.pnlMarkerSet.Height, N_HeightInit) + 12 + 24 + 6
            Dim N_TotalHmin As Integer = 6 + N_HeightInit + 12 + 24 + 6
            Dim N_TotalHmax As Integer = 6 + Utilities.f_HigherOf(.tblMarkerSet.Height, N_HeightInit) + 12 + 24 + 6

            .ClientSize = New Drawing.Size(N_TotalW, N_TotalH)
            .MinimumSize = New Drawing.Size(N_FormX + N_TotalWmin, N_FormY + N_TotalHmin)
            .MaximumSize = New Drawing.Size(N_FormX + N_TotalWmax, N_FormY + N_TotalHmax)

            ' From here N_HeightInit is reused as the top of the next option control.
            N_HeightInit = 6

            With .pnlMarkerSet
                .Top = N_HeightInit
                .Left = 6
                ' Anchored on all sides, the panel absorbs any resize, while the options anchored
                ' top-right and the buttons anchored bottom-right move with the form edges.
                .Anchor = (AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right)
            End With

            With .lblOptionsHeading
                .Top = N_HeightInit
                ' Every option control shares this left edge, 6 pixels right of the panel.
                .Left = Me.pnlMarkerSet.Left + Me.pnlMarkerSet.Width + 6
                .Anchor = (AnchorStyles.Top Or AnchorStyles.Right)
                N_HeightInit = N_HeightInit + .Height + 6
            End With

            If .chkSetFromIndex.Enabled Then
                With .chkSetFromIndex
                    .Top = N_HeightInit
                    .Left = Me.lblOptionsHeading.Left
                    .Anchor = (AnchorStyles.Top Or AnchorStyles.Right)
                    N_HeightInit = N_HeightInit + .Height + 6
                End With
            End If

            If .chkHideCompleted.Enabled Then
                With .chkHideCompleted
                    .Top = N_HeightInit
                    .Left = Me.lblOptionsHeading.Left
                    .Anchor = (AnchorStyles.Top Or AnchorStyles.Right)
                    N_HeightInit = N_HeightInit + .Height + 6
                End With
            End If

            If .btnImport.Enabled Then
                With .btnImport
                    .Top = N_HeightInit + 6
                    .Left = Me.lblOptionsHeading.Left
                    .Anchor = (AnchorStyles.Top Or AnchorStyles.Right)
                    N_HeightInit = N_HeightInit + 6 + .Height + 6
                End With
                With .lblImport
                    .Top = N_HeightInit
                    .Left = Me.lblOptionsHeading.Left
                    .Anchor = (AnchorStyles.Top Or AnchorStyles.Right)
                    N_HeightInit = N_HeightInit + .Height + 12
                End With
            End If

            If .chkIgnoreLegends.Enabled Then
                With .chkIgnoreLegends
                    .Top = N_HeightInit
                    .Left = Me.lblOptionsHeading.Left
                    .Anchor = (AnchorStyles.Top Or AnchorStyles.Right)
                    N_HeightInit = N_HeightInit + .Height + 6
                End With
            End If

            If .chkRollupCT.Enabled Then
                With .chkRollupCT
                    .Top = N_HeightInit
                    .Left = Me.lblOptionsHeading.Left
                    .Anchor = (AnchorStyles.Top Or AnchorStyles.Right)
                    N_HeightInit = N_HeightInit + .Height + 6
                End With
            End If

            ' Buttons are placed right to left from Cancel, each 6 pixels left of the previous
            ' one, in a 24-pixel row 6 pixels above the bottom edge.
            .btnCancel.Left = .ClientSize.Width - 6 - .btnCancel.Width
            .btnCancel.Top = .ClientSize.Height - 6 - 24
            .btnCancel.Anchor = (AnchorStyles.Bottom Or AnchorStyles.Right)

            .btnOK.Left = .btnCancel.Left - 6 - .btnOK.Width
            .btnOK.Top = .btnCancel.Top
            .btnOK.Anchor = (AnchorStyles.Bottom Or AnchorStyles.Right)

            If .btnDefcon.Enabled Then
                .btnDefcon.Left = .btnOK.Left - 6 - .btnDefcon.Width
                .btnDefcon.Top = .btnCancel.Top
                .btnDefcon.Anchor = (AnchorStyles.Bottom Or AnchorStyles.Right)
            End If
            If .btnClear.Enabled Then
                ' btnClear is positioned from btnDefcon, which p_LoadTexts enables under the same
                ' condition, so the clear button sits left of the defaults button.
                .btnClear.Left = .btnDefcon.Left - 6 - .btnClear.Width
                .btnClear.Top = .btnCancel.Top
                .btnClear.Anchor = (AnchorStyles.Bottom Or AnchorStyles.Right)
            End If
        End With
        O_TotalSize = Nothing

    End Sub

    ''' <summary>
    ''' Asks the check box for its preferred height at the given width and then fixes its width to
    ''' that width; o_Size is reused as the proposed size.
    ''' </summary>
    Private Sub p_ClampCheckbox(ByRef o_Size As Drawing.Size, ByRef o_Checkbox As CheckBox, ByVal i_MaxWidth As Integer)

        o_Size.Width = i_MaxWidth
        o_Size.Height = 0
        o_Checkbox.Height = o_Checkbox.GetPreferredSize(o_Size).Height
        o_Checkbox.Width = o_Size.Width

    End Sub

    ''' <summary>
    ''' Works as p_ClampCheckbox, for a label.
    ''' </summary>
    Private Sub p_ClampLabel(ByRef o_Size As Drawing.Size, ByRef o_Label As Label, ByVal i_MaxWidth As Integer)

        o_Size.Width = i_MaxWidth
        o_Size.Height = 0
        ' GetPreferredSize takes the width, but may also change the height
        o_Label.Height = o_Label.GetPreferredSize(o_Size).Height
        ' Set the width now, to the specified target
        o_Label.Width = o_Size.Width

    End Sub

    ''' <summary>
    ''' Each check box handler copies the new state into its working field and asks IsEdited to
    ''' recompute, so ticking a box back to its stored value disables the save button again.
    ''' </summary>
    Private Sub p_RollupCT_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkRollupCT.CheckedChanged

        b__RollupCT = chkRollupCT.Checked
        Me.IsEdited = True

    End Sub

    Private Sub p_IgnoreLegends_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkIgnoreLegends.CheckedChanged

        b__IgnoreLegends = chkIgnoreLegends.Checked
        Me.IsEdited = True

    End Sub

    Private Sub chkHideCompleted_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkHideCompleted.CheckedChanged

        b__HideCompleted = chkHideCompleted.Checked
        Me.IsEdited = True

    End Sub

    Private Sub chkSetFromIndex_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSetFromIndex.CheckedChanged

        b__SetFromIndex = chkSetFromIndex.Checked
        Me.IsEdited = True

    End Sub

    ''' <summary>
    ''' Asks for confirmation and imports markers into the document with o__ImportMarkers. The group
    ''' table is rebuilt when markers were imported, and the outcome is reported in a single
    ''' message.
    ''' </summary>
    Private Sub p_Import_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnImport.Click

        Dim s As String = ""

        ' Return if the prompt is not confirmed
        If Utilities.f_MessageBox(f_Wrap(f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_ImportPrompt, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), 60), MsgBoxStyle.OkCancel Or MsgBoxStyle.Question) <> MsgBoxResult.Ok Then
            Exit Sub
        End If

        Me.UseWaitCursor = True

        ' A False result adds only the first report text, while a True result adds the imported
        ' count; either way the failed count follows when it is non-zero. For example, 3 imported
        ' and 1 failed gives the imported report with 3 followed by the failure report with 1.
        If Not o__ImportMarkers.ImportMarkers(m__Document) Then
            s = s + f_Format(My.Resources.MmPowerMarkersAddin.T_frmImportMarker_ReportOrphan0, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Else
            If o__ImportMarkers.ImportedMarkers > 0 Then
                ' The map has changed, so the dialog result is OK
                Me.DialogResult = Windows.Forms.DialogResult.OK
                ' p_LoadMap rebuilds the rows so the new groups appear, and it rereads the options
                ' from the session, discarding unsaved edits in the rows and options.
                p_LoadMap()

            End If

            s += f_Format(My.Resources.MmPowerMarkersAddin.T_frmImportMarker_ReportOrphan1, o__ImportMarkers.ImportedMarkers.ToString, "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        End If

        ' Also report the markers that could not be imported
        If o__ImportMarkers.NonImportedMarkers > 0 Then
            s += f_Format(My.Resources.MmPowerMarkersAddin.T_frmImportMarker_ReportFail, o__ImportMarkers.NonImportedMarkers.ToString, "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        End If

        Utilities.f_MessageBox(s, MsgBoxStyle.Information)
        Me.UseWaitCursor = False

    End Sub

    ''' <summary>
    ''' Resets the rollup box to its default and each row to its saved mutex state and unmanaged
    ''' behaviour; nothing is written to the map until the form is saved.
    ''' </summary>
    Private Sub p_Clear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click

        Dim I_Index As Integer
        With Me
            .chkRollupCT.Checked = Utilities.B_DefRollupCT
            For I_Index = 0 To i__GroupCount - 1
                ' Each row resets only its controls and working values, so the result is compared
                ' with the stored references as usual.
                o__GroupSettings(I_Index).Clear()
            Next
            .IsEdited = True
        End With

    End Sub

    Private Sub p_SaveAsDefaultConfig_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDefcon.Click

        p_SaveAsDefaultConfig()

    End Sub

    ''' <summary>
    ''' b__CancelPermission is set first so the FormClosing raised by Close skips the
    ''' unsaved-changes prompt. That prompt would read IsEdited, which needs o__Map, and Destroy has
    ''' already cleared it.
    ''' </summary>
    Private Sub p_OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click

        b__CancelPermission = True
        p_Save()

        ' Destroy removes and releases the rows before the form closes.
        Me.Destroy()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Writes only when there is an active map and something differs from the stored values, and
    ''' only then marks the dialog result OK.
    ''' </summary>
    Private Sub p_Save()

        If Utilities.o_Maps.HasActiveMap AndAlso Me.IsEdited Then
            p_UnloadToMap()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub

#End Region


#Region "Generic_Utilities"

    ''' <summary>
    ''' Closing by any path other than the save button asks about unsaved changes, and a False
    ''' answer cancels the close.
    ''' </summary>
    Private Sub p_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        ' - Check cancel permissions unless they've been given
        If Not b__CancelPermission Then
            If Not f_CancelPermission() Then
                e.Cancel = True
            End If
        End If

    End Sub

    Private Sub frmConfig_KeyDown(ByVal o_Sender As Object, ByVal o_KeyEventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        p_ConsumeF1Key(o_KeyEventArgs)

    End Sub

    ''' <summary>
    ''' Other keys pass through untouched.
    ''' </summary>
    Private Sub p_ConsumeF1Key(ByRef o_KeyEventArgs As System.Windows.Forms.KeyEventArgs)

        ' Show the help for F1 only, and mark the key as handled
        If o_KeyEventArgs.KeyValue = Keys.F1 Then
            With o_KeyEventArgs
                m_MindManager.ShowHelp(MmHelpType.mmHelpToc)
                .Handled = True
            End With
        End If

    End Sub

    ''' <summary>
    ''' Without edits, closing is allowed at once. With edits, a Yes answer saves before closing,
    ''' Cancel keeps the form open, and any other answer closes without saving.
    ''' </summary>
    Private Function f_CancelPermission() As Boolean

        Dim B__ApplyChanges As Boolean = True
        Dim B__CancelPermission As Boolean = True

        If Me.IsEdited Then
            Select Case MsgBox(f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_QuitPrompt, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, My.Resources.MmPowerMarkersAddin.T_AddIn_DisplayName)
                Case MsgBoxResult.Yes
                    p_Save()
                Case MsgBoxResult.Cancel
                    B__CancelPermission = False
                Case Else
                    ' Close without saving
            End Select
        End If

        Return B__CancelPermission

    End Function

#End Region

#Region "Map_Utilities"

#Region "LoadMap"

    ''' <summary>
    ''' Loads the map state into the form: the caption with the document name, the working option
    ''' copies and their check boxes, and the group table rebuilt from the document's marker groups.
    ''' Runs from the constructor and after an import.
    ''' </summary>
    Private Sub p_LoadMap()

        o__Map.HasConfiguration = False

        Me.Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_Caption, m__Document.Name, "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        tblMarkerSet.GrowStyle = TableLayoutPanelGrowStyle.AddRows
        pnlMarkerSet.AutoSize = False
        tblMarkerSet.AutoSizeMode = AutoSizeMode.GrowOnly

        ' Each field is set before its check box, so the CheckedChanged event raised by the box
        ' writes back the same value.
        b__RollupCT = o__Map.SessionMarkerSet.RollupCT(False)
        chkRollupCT.Checked = b__RollupCT

        b__IncludeFiltered = o__Map.SessionMarkerSet.IncludeFiltered(False)

        b__HideCompleted = o__Map.SessionMarkerSet.HideCompleted(False)
        chkHideCompleted.Checked = b__HideCompleted

        b__SetFromIndex = o__Map.SessionMarkerSet.SetFromIndex(False)
        chkSetFromIndex.Checked = b__SetFromIndex

        b__IgnoreLegends = o__Map.SessionMarkerSet.IgnoreLegends(False)
        chkIgnoreLegends.Checked = b__IgnoreLegends

        ' The row loop runs only when f_AddAllGroups found groups; with none, the table keeps only
        ' its heading row.
        If f_AddAllGroups() > 0 Then
            ' Hide the table while it is rebuilt, to avoid a visible repaint
            tblMarkerSet.Visible = False

            ' Add the controls of each group, one row at a time
            For I_Index As Integer = 0 To i__GroupCount - 1
                ' With AddRows, the controls of a group fill the next free cells in order, name
                ' label first, so each group forms one row.
                tblMarkerSet.Controls.Add(Me.o__GroupSettings(I_Index).NameLabel())
                If b__ExtendedConfig Then
                    tblMarkerSet.Controls.Add(Me.o__GroupSettings(I_Index).BehaviourCombo())
                    tblMarkerSet.Controls.Add(Me.o__GroupSettings(I_Index).MutexCheck())
                Else
                    tblMarkerSet.Controls.Add(Me.o__GroupSettings(I_Index).BehaviourCheck())
                End If
            Next

            tblMarkerSet.Visible = True
        End If

        ' - Row styles are set only after all the controls are added
        For I_Index As Integer = 0 To tblMarkerSet.RowStyles.Count - 1
            tblMarkerSet.RowStyles(I_Index).SizeType = SizeType.AutoSize
        Next

    End Sub

    ''' <summary>
    ''' Takes each row's controls out of the table, last group first, releases its clsGroupSetting
    ''' and empties the array. With a zero count the loop does nothing and the array is simply set
    ''' to Nothing.
    ''' </summary>
    Private Sub p_RemoveGroupTable()

        tblMarkerSet.Visible = False

        For I_Index As Integer = i__GroupCount - 1 To 0 Step -1
            If (b__ExtendedConfig) Then
                tblMarkerSet.Controls.Remove(Me.o__GroupSettings(I_Index).BehaviourCombo())
            Else
                tblMarkerSet.Controls.Remove(Me.o__GroupSettings(I_Index).BehaviourCheck())
            End If

            tblMarkerSet.Controls.Remove(Me.o__GroupSettings(I_Index).NameLabel())
            Me.o__GroupSettings(I_Index).Destroy()
            Me.o__GroupSettings(I_Index) = Nothing
        Next
        tblMarkerSet.Visible = True

        ' - The array is reinitialized
        o__GroupSettings = Nothing
        i__GroupCount = 0

    End Sub

    ' Returns the group count
    Private Function f_AddAllGroups() As Integer

        ' Groups are added type by type in the order of Utilities.e_GroupTypeOrder, so rows of one
        ' type stay together, in document order within that type.
        Dim E_Type As MmMapMarkerGroupType

        ' - Remove any existing groups; this also resets the group count to 0
        p_RemoveGroupTable()

        For Each E_Type In Utilities.e_GroupTypeOrder

            Select Case E_Type
                ' Note marker groups are listed only when they hold at least one marker; every
                ' other type is listed even when empty.
                Case MmMapMarkerGroupType.mmMapNoteMarkers

                    p_AddGroupType(m__Document.MapMarkerGroups(), E_Type, False)

                Case Else
                    p_AddGroupType(m__Document.MapMarkerGroups(), E_Type, True)

            End Select
        Next

        Return i__GroupCount

    End Function

    ''' <summary>
    ''' Walks the whole groups collection for each type requested, keeping only the groups of that
    ''' type.
    ''' </summary>
    Private Sub p_AddGroupType(ByVal m_Groups As MapMarkerGroups, ByVal e_Type As MmMapMarkerGroupType, Optional ByVal b_AddEmptyGroups As Boolean = True)

        Dim m_Group As MapMarkerGroup = Nothing

        For Each m_Group In m_Groups
            If m_Group.Type = e_Type Then
                If b_AddEmptyGroups Or (m_Group.Count > 0) Then

                    p_AddGroup(m_Group)

                End If

            End If
        Next
        m_Group = Nothing

    End Sub

    ''' <summary>
    ''' Appends one row: the array grows by one slot, the new clsGroupSetting fills it, and only
    ''' then is the count increased. If the constructor throws, the count stays unchanged and the
    ''' next group reuses the slot.
    ''' </summary>
    Private Sub p_AddGroup(ByVal m_Group As MapMarkerGroup)

        Try

            ReDim Preserve Me.o__GroupSettings(i__GroupCount)

            ' Tab indices step by 10 per group (0, 10, 20 and so on), leaving room for the tab
            ' stops a row takes. While this constructor runs the row is not yet counted, so
            ' IsEdited calls made from its event handlers skip it.
            Me.o__GroupSettings(i__GroupCount) = New clsGroupSetting(Me, m__Document, m_Group, o__Map.SessionMarkerSet.HasCustomConfig, b__ExtendedConfig, False, 10 * i__GroupCount)
            i__GroupCount += 1

        Catch o_Exception As Exception
            Utilities.p_HandleError("While creating clsGroupSettings", "", o_Exception)
        End Try

    End Sub

#End Region

#Region "UnloadMap"

    ''' <summary>
    ''' Writes the working copies to the session marker set and the map, and refreshes the hot
    ''' list's empty-node display for SetFromIndex. It then writes every row to its document group
    ''' and marks the session as having a custom configuration. Nothing happens without an active
    ''' map.
    ''' </summary>
    Private Sub p_UnloadToMap()

        If Utilities.o_Maps.HasActiveMap Then

            o__Map.SessionMarkerSet.RollupCT(True) = b__RollupCT
            o__Map.SessionMarkerSet.IncludeFiltered(True) = b__IncludeFiltered
            o__Map.SessionMarkerSet.IgnoreLegends(False) = b__IgnoreLegends

            o__Map.HideCompleted = b__HideCompleted
            o__Map.SessionMarkerSet.HideCompleted(False) = b__HideCompleted

            Utilities.o_Maps.SetFromIndex = b__SetFromIndex
            o__Map.SessionMarkerSet.SetFromIndex(False) = b__SetFromIndex
            ' Uses the global value just assigned, so the hot list follows the new setting.
            o__Map.HotList.ShowEmptyNodes(Utilities.o_Maps.SetFromIndex, clsHotList.enumOptionalNodesStatus.ons_None)

            ' - Write every group back to the document
            For I_Index As Integer = 0 To i__GroupCount - 1
                ' Every row writes its group, whether or not that row was edited.
                Me.o__GroupSettings(I_Index).UnloadToDocument()
            Next

            o__Map.SessionMarkerSet.HasCustomConfig = True
            o__Map.SessionMarkerSet.HasConfiguration = False

        End If

    End Sub

    ''' <summary>
    ''' Stores the current, possibly unsaved, form state as defaults in the global options; the map
    ''' itself is not changed.
    ''' </summary>
    Private Sub p_SaveAsDefaultConfig()

        Utilities.o_Options.DefconRollupCT = b__RollupCT
        Utilities.o_Options.DefconIncludeFiltered = b__IncludeFiltered
        Utilities.o_Options.DefconIgnoreLegends = b__IgnoreLegends
        Utilities.o_Options.DefconHideCompleted = b__HideCompleted
        Utilities.o_Options.DefconSetFromIndex = b__SetFromIndex

        ' The list is cleared first so the saved defaults hold exactly the managed rows shown now.
        ' For example, two managed rows and one unmanaged row leave two entries, keyed by group
        ' type and clean name.
        Utilities.o_Options.DefconBehaviours.Clear()
        For I_Index As Integer = 0 To i__GroupCount - 1
            ' Only managed groups are stored as defaults
            If Me.o__GroupSettings(I_Index).Behaviour <> Utilities.enumManagedBehaviour.mgb_Unmanaged Then
                Utilities.o_Options.DefconBehaviours.Add(Me.o__GroupSettings(I_Index).Type, Me.o__GroupSettings(I_Index).Name, Me.o__GroupSettings(I_Index).Behaviour)
            End If
        Next
        Utilities.o_Options.DefconBehaviours.Save()

    End Sub

#End Region

#End Region


#Region "Group_Behaviour_Utilities"

    ' The setter ignores the value and refreshes the Save button from the actual edit state
    Friend Property IsEdited() As Boolean
        Get
            ' Or evaluates both checks every time; the result is True when any row or any option
            ' differs from its stored value.
            Return f_GroupBehaviourEdited() Or f_DocumentOptionsEdited()
        End Get
        Set(ByVal value As Boolean)
            ' The button is changed only when its state differs, which avoids redundant updates
            ' from the many handlers calling this setter.
            Dim b__IsEdited As Boolean = Me.IsEdited
            If Me.btnOK.Enabled <> b__IsEdited Then
                Me.btnOK.Enabled = b__IsEdited
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stops at the first edited row.
    ''' </summary>
    Private Function f_GroupBehaviourEdited() As Boolean

        Dim B__BehaviourEdited As Boolean = False

        For I_Index As Integer = 0 To i__GroupCount - 1
            If Me.o__GroupSettings(I_Index).IsEdited Then
                B__BehaviourEdited = True
                Exit For
            End If
        Next

        Return B__BehaviourEdited

    End Function

    Private Function f_DocumentOptionsEdited() As Boolean

        Dim B__OptionsEdited As Boolean = False

        ' An option counts as edited when its working copy differs from the value the session
        ' marker set reports now.
        B__OptionsEdited = B__OptionsEdited Or (b__RollupCT <> o__Map.SessionMarkerSet.RollupCT(False))
        B__OptionsEdited = B__OptionsEdited Or (b__IncludeFiltered <> o__Map.SessionMarkerSet.IncludeFiltered(False))
        B__OptionsEdited = B__OptionsEdited Or (b__IgnoreLegends <> o__Map.SessionMarkerSet.IgnoreLegends(False))
        B__OptionsEdited = B__OptionsEdited Or (b__HideCompleted <> o__Map.SessionMarkerSet.HideCompleted(False))
        B__OptionsEdited = B__OptionsEdited Or (b__SetFromIndex <> o__Map.SessionMarkerSet.SetFromIndex(False))

        Return B__OptionsEdited

    End Function

#End Region

    ''' <summary>
    ''' Releases the rows, the import helper and the map references; after this o__Map is Nothing,
    ''' so IsEdited and the map methods cannot run again.
    ''' </summary>
    Friend Sub Destroy()

        p_RemoveGroupTable()
        If o__ImportMarkers IsNot Nothing Then
            o__ImportMarkers.Destroy()
            o__ImportMarkers = Nothing
        End If

        o__Map = Nothing
        m__Document = Nothing

    End Sub


#Region "Helper_Classes"

    ''' <summary>
    ''' Each instance owns the controls of one table row and working copies of its group's mutex
    ''' flag and behaviour, with reference values for edit detection. UnloadToDocument writes the
    ''' copies to the group and makes them the new references.
    ''' </summary>
    Friend Class clsGroupSetting
        ' Provides the UI and the settings for one marker group

        ' Used to refresh the edit status of the parent form
        Private o__ParentForm As frmConfig = Nothing
        Private m__Document As Document = Nothing
        Private m__Group As MapMarkerGroup = Nothing
        Private b__ExtendedConfig As Boolean

        ''' <summary>
        ''' Group name with the behaviour part removed by f_RemoveBehaviourFromString; it is shown
        ''' in the label, used as the defaults key and written back as the group name.
        ''' </summary>
        Private s__CleanName As String = ""
        ' Current and saved mutex state
        Private b__IsMutex As Boolean = False
        Private b__IsMutexRef As Boolean = False
        Private e__Type As MmMapMarkerGroupType

        Private o__NameLabel As Label = Nothing

        ''' <summary>
        ''' Reads the group state and builds the label, then either a behaviour combo or a check box
        ''' depending on b_ExtendedConfig. A mutex check box is added only when both the extended
        ''' and V3 flags are True. i_TabIndex advances for each control created. Any error is
        ''' reported and rethrown to the caller.
        ''' </summary>
        Public Sub New(ByVal o_ParentForm As frmConfig, ByVal m_Document As Document, ByVal m_Group As MapMarkerGroup, ByVal b_HasCustomConfig As Boolean, ByVal b_ExtendedConfig As Boolean, ByVal b_IncludeV3Controls As Boolean, ByVal i_TabIndex As Integer)

            Try

                Me.o__ParentForm = o_ParentForm
                Me.m__Document = m_Document
                Me.b__ExtendedConfig = b_ExtendedConfig

                Me.m__Group = m_Group
                Me.e__Type = Me.m__Group.Type
                Me.b__IsMutex = Me.m__Group.MutuallyExclusive()
                Me.b__IsMutexRef = Me.b__IsMutex
                ' The stored behaviour, or mgb_Unmanaged when none is found, is validated against
                ' the mutex flag and group type before it becomes both the current and the
                ' reference value.
                Me.e__Behaviour = Utilities.f_ValidateGroupBehaviour(f_ReadBehaviourFromGroup(Me.m__Document, m_Group, b_HasCustomConfig, Utilities.enumManagedBehaviour.mgb_Unmanaged), Me.b__IsMutex, Me.e__Type)
                Me.e__BehaviourRef = Me.e__Behaviour
                Me.s__CleanName = Utilities.f_RemoveBehaviourFromString(m_Group.Name.Trim)

                Me.o__NameLabel = New Label
                With Me.o__NameLabel
                    .AutoSize = True
                    .Margin = New Padding(4)
                    .Anchor = (AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right)
                    .BorderStyle = BorderStyle.None
                    .TextAlign = ContentAlignment.MiddleLeft
                    .Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmConfig_GroupName, Me.s__CleanName, m_Group.Count.ToString, "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
                End With

                If b_ExtendedConfig Then
                    Me.o__BehaviourCombo = New ComboBox
                    With Me.o__BehaviourCombo
                        .DropDownStyle = ComboBoxStyle.DropDownList
                        .Anchor = (AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right)
                        .Margin = New Padding(4)
                        .Width = 170
                        .TabStop = True
                        .TabIndex = i_TabIndex
                        i_TabIndex += 1
                    End With
                    p_LoadBehaviourControl()
                    ' Setting the selection raises SelectedIndexChanged, which rereads
                    ' e__Behaviour from the combo and updates the parent's edit status.
                    p_SetBehaviourControl(Me.e__Behaviour)
                Else
                    Me.o__BehaviourCheck = New CheckBox
                    With Me.o__BehaviourCheck
                        .AutoSize = True
                        .Margin = New Padding(4)
                        .Anchor = (AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right)
                        .CheckAlign = ContentAlignment.MiddleCenter
                        .Text = My.Resources.MmPowerMarkersAddin.T_frmConfig_Chk_Behaviour
                        .TabStop = True
                        .TabIndex = i_TabIndex
                        i_TabIndex += 1
                    End With
                    p_LoadBehaviourControl()
                    ' A managed behaviour ticks the box and raises CheckedChanged, which rereads
                    ' the behaviour as mgb_HotListOnly. Any other managed value then differs from
                    ' its reference, and the row counts as edited.
                    p_SetBehaviourControl(Me.e__Behaviour)
                End If

                If (b__ExtendedConfig And b_IncludeV3Controls) Then
                    Me.o__MutexCheck = New CheckBox
                    With Me.o__MutexCheck
                        .AutoSize = True
                        .Margin = New Padding(4)
                        .Anchor = (AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right)
                        .CheckAlign = ContentAlignment.MiddleCenter
                        .Text = ""
                        .TabStop = True
                        .TabIndex = i_TabIndex
                        i_TabIndex += 1
                        .Checked = Me.b__IsMutex
                    End With

                    ' Enabled by default, disabled for the standard groups
                    Select Case Me.e__Type
                        Case MmMapMarkerGroupType.mmMapTaskPriorityMarkers, _
                        MmMapMarkerGroupType.mmMapTaskProgressMarkers, _
                        MmMapMarkerGroupType.mmMapTaskStatusMarkers, _
                        MmMapMarkerGroupType.mmMapTaskResourceMarkers, _
                        MmMapMarkerGroupType.mmMapPriorityMarkers, _
                        MmMapMarkerGroupType.mmMapProgressMarkers, _
                        MmMapMarkerGroupType.mmMapStatusMarkers

                            Me.o__MutexCheck.Enabled = False

                        Case Else
                            Me.o__MutexCheck.Enabled = True

                    End Select

                End If

            Catch o_Exception As Exception
                Utilities.p_HandleError("While instantiating clsGroupSetting", "", o_Exception)
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' Drops the references to the controls, the group, the document and the parent form; the
        ''' form removes the table controls beforehand.
        ''' </summary>
        Friend Sub Destroy()

            Me.o__NameLabel = Nothing

            If Me.o__MutexCheck IsNot Nothing Then
                Me.o__MutexCheck = Nothing
            End If
            If Me.o__BehaviourCombo IsNot Nothing Then
                Me.o__BehaviourCombo = Nothing
            End If
            If Me.o__BehaviourCheck IsNot Nothing Then
                Me.o__BehaviourCheck = Nothing
            End If

            Me.m__Group = Nothing
            Me.m__Document = Nothing
            Me.o__ParentForm = Nothing

        End Sub

        ' Resets the controls; the document is changed only on unload
        Friend Sub Clear()

            ' Restoring the mutex box raises its handler when the state changes, which reloads the
            ' behaviour list before the unmanaged choice is applied.
            If Me.o__MutexCheck IsNot Nothing Then
                Me.o__MutexCheck.Checked = Me.b__IsMutexRef
            End If
            p_SetBehaviourControl(enumManagedBehaviour.mgb_Unmanaged)

        End Sub

        ''' <summary>
        ''' Writes this row to its group. The mutex flag is written only when it changed, then the
        ''' clean name and behaviour go through p_WriteBehaviourToGroup. Finally the current values
        ''' become the references, so IsEdited reads False.
        ''' </summary>
        Friend Sub UnloadToDocument()

            Dim b__WasReadOnly As Boolean = False

            ' Read-only user icon groups are unlocked while they are written
            If Me.m__Group.Type() = MmMapMarkerGroupType.mmMapUserIconMarkers Then
                b__WasReadOnly = Me.m__Group.ReadOnly
                If b__WasReadOnly Then

                    Me.m__Group.ReadOnly = False
                End If
            End If

            If b__IsMutex <> b__IsMutexRef Then
                m__Group.MutuallyExclusive() = b__IsMutex
                b__IsMutexRef = b__IsMutex
            End If

            m__Group.Name() = s__CleanName
            p_WriteBehaviourToGroup(m__Document, Me.m__Group, Me.e__Behaviour, "")
            Me.e__BehaviourRef = Me.e__Behaviour

            ' Restore the read-only state
            If b__WasReadOnly Then
                Me.m__Group.ReadOnly() = True
            End If

        End Sub

        Friend Property IsEdited() As Boolean
            Get
                ' A row is edited when either its mutex flag or its behaviour differs from the
                ' values read at creation or written last.
                Return (Me.b__IsMutex <> Me.b__IsMutexRef) Or (Me.e__Behaviour <> Me.e__BehaviourRef)
            End Get
            Set(ByVal value As Boolean)
                ' The value is passed on, but the parent setter recomputes the state itself.
                o__ParentForm.IsEdited = value
            End Set
        End Property

        ' ---------------
        ' Type
        ' ---------------
        Friend ReadOnly Property Type() As MmMapMarkerGroupType
            Get
                Return Me.e__Type
            End Get
        End Property

        ' ---------------
        ' Name
        ' ---------------
        Friend ReadOnly Property Name() As String
            Get
                Return Me.s__CleanName
            End Get
        End Property
        ' ---------------
        ' NameLabel
        ' ---------------
        Friend ReadOnly Property NameLabel() As Label
            Get
                Return Me.o__NameLabel
            End Get
        End Property

        ' ---------------
        ' MutexCheck
        ' ---------------
        Friend ReadOnly Property MutexCheck() As CheckBox
            Get
                Return Me.o__MutexCheck
            End Get
        End Property

        ''' <summary>
        ''' Created only in the extended layout with V3 controls; otherwise it stays Nothing, and
        ''' MutexCheck returns Nothing.
        ''' </summary>
        Private WithEvents o__MutexCheck As CheckBox = Nothing

        Private Sub p_MutexCheck_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles o__MutexCheck.CheckedChanged

            ' The selection is read before the list is reloaded, because Items.Clear discards it.
            Dim e__Selection As enumManagedBehaviour = f_ReadBehaviourControl()

            Me.b__IsMutex = Me.o__MutexCheck.Checked

            ' Reload the valid behaviours and restore the selection
            p_LoadBehaviourControl()
            ' p_SetBehaviourControl validates the old choice against the new mutex flag; if its
            ' text is no longer listed, no item is selected.
            p_SetBehaviourControl(e__Selection)
            Me.IsEdited = True

        End Sub


        ' ---------------
        ' Behaviour
        ' ---------------
        Friend ReadOnly Property Behaviour() As enumManagedBehaviour
            Get
                Return Me.e__Behaviour
            End Get
        End Property

        ' ---------------
        ' BehaviourCombo
        ' ---------------
        Friend ReadOnly Property BehaviourCombo() As ComboBox
            Get
                Return Me.o__BehaviourCombo
            End Get
        End Property

        Private WithEvents o__BehaviourCombo As ComboBox = Nothing

        ''' <summary>
        ''' Runs on every selection change, including those made by p_SetBehaviourControl.
        ''' </summary>
        Private Sub p_BehaviourCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles o__BehaviourCombo.SelectedIndexChanged
            Me.e__Behaviour = f_ReadBehaviourControl()
            Me.IsEdited = True
        End Sub


        ' ---------------
        ' BehaviourCheck
        ' ---------------
        Friend ReadOnly Property BehaviourCheck() As CheckBox
            Get
                Return Me.o__BehaviourCheck
            End Get
        End Property

        Private WithEvents o__BehaviourCheck As CheckBox = Nothing

        Private Sub p_BehaviourCheck_CheckChanged(ByVal sender As Object, ByVal e As EventArgs) Handles o__BehaviourCheck.CheckedChanged
            Me.e__Behaviour = f_ReadBehaviourControl()
            Me.IsEdited = True
        End Sub

        ''' <summary>
        ''' Lists the six behaviours in a fixed order, keeping only those f_IsBehaviourValid allows
        ''' for this group type and mutex flag. The items are display strings, which
        ''' f_ReadBehaviourControl maps back to behaviours.
        ''' </summary>
        Private Sub p_LoadBehaviourControl()
            ' Called each time the mutex state changes

            If Me.o__BehaviourCombo IsNot Nothing Then
                With Me.o__BehaviourCombo
                    ' Sorted stays False so the items keep the order of the array below.
                    .Sorted = False
                    .Items.Clear()

                    Dim e_Behaviour As enumManagedBehaviour
                    For Each e_Behaviour In New enumManagedBehaviour() {enumManagedBehaviour.mgb_Unmanaged, _
                                                        enumManagedBehaviour.mgb_HotListOnly, _
                                                        enumManagedBehaviour.mgb_OrderForwards, _
                                                        enumManagedBehaviour.mgb_OrderReverse, _
                                                        enumManagedBehaviour.mgb_Averaging, _
                                                        enumManagedBehaviour.mgb_Combining}
                        If Utilities.f_IsBehaviourValid(e_Behaviour, Me.e__Type, Me.b__IsMutex) Then
                            .Items.Add(Utilities.f_BehaviourToString(e_Behaviour))
                        End If
                    Next e_Behaviour

                End With
            ElseIf Me.o__BehaviourCheck IsNot Nothing Then
                ' Nothing to load for the check box
            End If

        End Sub

        Private e__Behaviour As enumManagedBehaviour
        Private e__BehaviourRef As enumManagedBehaviour

        ''' <summary>
        ''' Sets e__Behaviour to the validated value, then shows it. The combo selects the item with
        ''' the same text, changing SelectedIndex only when needed to avoid an extra event. The
        ''' check box is ticked for any behaviour other than mgb_Unmanaged.
        ''' </summary>
        Private Sub p_SetBehaviourControl(ByVal e_Behaviour As enumManagedBehaviour)

            Me.e__Behaviour = Utilities.f_ValidateGroupBehaviour(e_Behaviour, Me.b__IsMutex, Me.e__Type)
            If Me.o__BehaviourCombo IsNot Nothing Then
                For I_Index As Integer = 0 To Me.o__BehaviourCombo.Items.Count - 1
                    If Me.o__BehaviourCombo.Items(I_Index).ToString = Utilities.f_BehaviourToString(Me.e__Behaviour) Then
                        If Me.o__BehaviourCombo.SelectedIndex <> I_Index Then
                            ' Select the located index
                            Me.o__BehaviourCombo.SelectedIndex = I_Index
                        End If

                        Exit For
                    End If
                Next
            ElseIf Me.o__BehaviourCheck IsNot Nothing Then
                Me.o__BehaviourCheck.Checked = (e_Behaviour <> enumManagedBehaviour.mgb_Unmanaged)
            End If

        End Sub

        ''' <summary>
        ''' Maps the control state back to a behaviour by comparing the selected text with each
        ''' behaviour's string. No selection, an unmatched text or the unmanaged entry gives
        ''' mgb_Unmanaged, and a ticked check box gives mgb_HotListOnly. With neither control
        ''' present it returns mgb_Unmanaged.
        ''' </summary>
        Private Function f_ReadBehaviourControl() As enumManagedBehaviour

            Dim e_Behaviour As enumManagedBehaviour = enumManagedBehaviour.mgb_Unmanaged

            If Me.o__BehaviourCombo IsNot Nothing Then
                ' Nothing may be selected yet
                If Me.o__BehaviourCombo.SelectedItem IsNot Nothing Then
                    Dim s__SelectedItem As String = Me.o__BehaviourCombo.SelectedItem.ToString
                    If s__SelectedItem = Utilities.f_BehaviourToString(enumManagedBehaviour.mgb_HotListOnly) Then
                        e_Behaviour = enumManagedBehaviour.mgb_HotListOnly
                    ElseIf s__SelectedItem = Utilities.f_BehaviourToString(enumManagedBehaviour.mgb_OrderForwards) Then
                        e_Behaviour = enumManagedBehaviour.mgb_OrderForwards
                    ElseIf s__SelectedItem = Utilities.f_BehaviourToString(enumManagedBehaviour.mgb_OrderReverse) Then
                        e_Behaviour = enumManagedBehaviour.mgb_OrderReverse
                    ElseIf s__SelectedItem = Utilities.f_BehaviourToString(enumManagedBehaviour.mgb_Averaging) Then
                        e_Behaviour = enumManagedBehaviour.mgb_Averaging
                    ElseIf s__SelectedItem = Utilities.f_BehaviourToString(enumManagedBehaviour.mgb_Combining) Then
                        e_Behaviour = enumManagedBehaviour.mgb_Combining
                    End If
                End If

            ElseIf Me.o__BehaviourCheck IsNot Nothing Then

                If Me.o__BehaviourCheck.Checked Then
                    e_Behaviour = enumManagedBehaviour.mgb_HotListOnly
                Else
                    e_Behaviour = enumManagedBehaviour.mgb_Unmanaged
                End If

            End If

            Return e_Behaviour

        End Function

    End Class

#End Region


End Class
