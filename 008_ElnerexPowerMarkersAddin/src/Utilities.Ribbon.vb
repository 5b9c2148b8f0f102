' Builds and removes the add-in's ribbon presence in the MindManager host: a group on the host's
' home tab holding a two-part button with three menu buttons under it, plus a diagnostics button
' in a group on a debug tab. p_InitialiseRibbon finds each tab by URI, finds or creates the group,
' then calls p_AddButton, which gets a host Command through p_GetCommand and attaches a control
' for it. The module-level fields keep the tab, group, control and command references, so the
' destroy routines can delete controls and drop references later, and so the Handles clauses
' receive each command's UpdateState and Click events. Image paths resolve against the host's
' add-in directory, which is looked up once and cached. The click handlers set the language and
' then toggle the hot list pane, the indexing mode, the configuration dialogue or the trace pane.
Imports System.Drawing

Imports Elnerex.MindManager.Interop

Friend Module Ribbon
  '//////////////////////////////////////////////////////////////////////////////////////
  '
  ' PUBLIC and PRIVATE Ribbon Declarations
  '
  '//////////////////////////////////////////////////////////////////////////////////////

  '//////////////////////////////////////////////////////////////////////////////////////
  '
  ' PRIVATE RIBBON CONSTANTS
  '
  '//////////////////////////////////////////////////////////////////////////////////////

#Region "Private Ribbon Consts"
  ''' <summary>
  ''' Template for command ids. p_GetCommand passes it to f_Format together with the next
  ''' f_CommandCount value for the %1% marker, so each command it creates gets a distinct id.
  ''' </summary>
  Private Const T_CommandBase As String = "MmPowerMarkersAddin.CMD.%1%"

  ''' <summary>
  ''' Host tab used first to ask the host for the home tab's URI. The URI constant on the next line
  ''' is only the fallback when that lookup throws.
  ''' </summary>
  Private Const K_MMHostTab As MmRibbonTab = MmRibbonTab.mmRibbonTabHome
  Private Const T_MMHostTabURI As String = "http://www.elnerex.com/MindManager/Ribbon/2007/HomeTab"
  Private Const T_MMDebugTabURI As String = "http://www.elnerex.com/MindManager/Ribbon/2007/DebugDraftTab"
  Private Const T_HostTabGroup_URI As String = "http://www.elnerex.com/MindManager/Ribbon/2007/ToolsGroup"
  Private Const T_DebugTabGroupURI As String = "http://www.elnerex.com/uri/powermarkers/debuggroup"

#End Region

  '//////////////////////////////////////////////////////////////////////////////////////
  '
  ' PRIVATE RIBBON VARIABLES
  '
  '//////////////////////////////////////////////////////////////////////////////////////

#Region "Private Ribbon Vars"
  ''' <summary>
  ''' The tab reference is only looked up, never created or deleted here. A non-Nothing value is
  ''' what tells p_InitialiseRibbon that a host group was built before.
  ''' </summary>
  Private m_HostTab As MindManager.Interop.ribbonTab = Nothing
  Private m_GroupHostTab As RibbonGroup = Nothing

  ''' <summary>
  ''' Stays Nothing until p_AddButton creates the control. This View1 control is also the parent of
  ''' the View2, Auto and Configure menu buttons.
  ''' </summary>
  Private m_BtnHostTabView1 As Control = Nothing
  ''' <summary>
  ''' Declared WithEvents so the handlers below are bound once p_GetCommand assigns a new Command
  ''' through its ByRef parameter.
  ''' </summary>
  Private WithEvents m_CmdHostTabView1 As Command

  Private m_BtnHostTabView2 As Control = Nothing
  Private WithEvents m_CmdHostTabView2 As Command

  Private m_BtnHostTabAuto As Control = Nothing
  Private WithEvents m_CmdHostTabAuto As Command

  Private m_BtnHostTabConfigure As Control = Nothing
  Private WithEvents m_CmdHostTabConfigure As Command

  Private m_DebugTab As MindManager.Interop.ribbonTab = Nothing
  Private m_GroupDebugTab As RibbonGroup = Nothing

  Private m_BtnDebugTabTrace As Control = Nothing
  Private WithEvents m_CmdDebugTabTrace As Command
#End Region

  '//////////////////////////////////////////////////////////////////////////////////////
  '
  ' RIBBON FUNCTIONS - URIs
  '
  '//////////////////////////////////////////////////////////////////////////////////////

#Region "Ribbon URI Functions"
  ''' <summary>
  ''' The Static cache means the host is asked only until a non-empty URI is stored. If the
  ''' FindRibbonTab lookup throws, the constant is cached instead and the host is never asked again.
  ''' </summary>
  Private Function f_MMHostTabURI() As String
    Static s_URI As String = ""

    If s_URI.Length = 0 Then
      Try
        s_URI = m_MindManager.Ribbon.Tabs.FindRibbonTab(K_MMHostTab).Uri
      Catch e As Exception
        s_URI = T_MMHostTabURI
      End Try
    End If

    Return s_URI
  End Function
  ''' <summary>
  ''' Always yields the constant. The Static cache only mirrors the pattern of f_MMHostTabURI.
  ''' </summary>
  Private Function f_MMDebugTabURI() As String
    Static s_URI As String = ""

    If s_URI.Length = 0 Then s_URI = T_MMDebugTabURI

    Return s_URI
  End Function
#End Region

  '//////////////////////////////////////////////////////////////////////////////////////
  '
  ' RIBBON SUBROUTINES - TABS and GROUPS
  '
  '//////////////////////////////////////////////////////////////////////////////////////

#Region "Ribbon Tab and Group Subs"
  ''' <summary>
  ''' will set up the Ribbon as required by PowerMarkers
  ''' </summary>
  Friend Sub p_InitialiseRibbon()
    ' p_AddButton and p_GetCommand skip any field that is already set. Clearing the previous host
    ' buttons and commands here makes a second initialisation build fresh controls instead of
    ' silently keeping the old references.
    If m_HostTab IsNot Nothing Then
      p_DestroyHostTabGroup()
    End If

    'NOTE that if the principal tab is overridden by the user, we will not
    'be able to determine its visibility (for the purposes of enabling commands
    'and buttons), so we will assume that if we are able to find the tab, then
    'it is Visible.

    ' MMHostTab
    m_HostTab = f_GetRibbonTab(f_MMHostTabURI)

    'Globalisation:  read resource for the desired tab caption

    If m_HostTab IsNot Nothing Then
      ' Create the tab's commands and controls

      Dim i_tabindex As Integer = 0
      ' The resource gives the group's position on the tab. A non-numeric value leaves it at 0,
      ' and the index matters only when the group has to be created.
      If IsNumeric(My.Resources.MmPowerMarkersAddin.T_CmdView1_Index) Then
        i_tabindex = My.Resources.MmPowerMarkersAddin.T_CmdView1_Index
      End If
      ' f_GetRibbonTab is called without a caption, so it can only find the host tab, never add
      ' it. If the host has no tab at that URI, nothing is added to it.
      m_GroupHostTab = f_GetRibbonGroup(m_HostTab, f_Format(My.Resources.MmPowerMarkersAddin.T_TabGroup_Caption), f_Format(My.Resources.MmPowerMarkersAddin.T_TabGroup_Image), f_Format(T_HostTabGroup_URI), i_tabindex)

      If m_GroupHostTab IsNot Nothing Then
        Dim i_Index As Integer

        ' Position of the View1 button inside the group, capped at 2. For example, a new empty
        ' group gives 0, and a group that already holds 5 controls gives 2.
        Select Case m_GroupHostTab.GroupControls.Count
          Case 0 : i_Index = 0
          Case 1 : i_Index = 1
          Case Else : i_Index = 2
        End Select

        ' View1 must be created first, as a two-part button in the group, because the next three
        ' calls pass m_BtnHostTabView1 as their parent and so become menu items with no group of
        ' their own. If View1 is not created, those calls reach GroupControls on a Nothing group,
        ' and p_HandleError reports the resulting exception.
        p_AddButton(m_CmdHostTabView1, f_Format(My.Resources.MmPowerMarkersAddin.T_CmdView1_Caption), f_Format(My.Resources.MmPowerMarkersAddin.T_CmdView1_Image), f_Format(My.Resources.MmPowerMarkersAddin.T_CmdView1_Tip), True, m_GroupHostTab, i_Index, Nothing, m_BtnHostTabView1)
        p_AddButton(m_CmdHostTabView2, f_Format(My.Resources.MmPowerMarkersAddin.T_CmdView2_Caption), f_Format(My.Resources.MmPowerMarkersAddin.T_CmdView2_Image), f_Format(My.Resources.MmPowerMarkersAddin.T_CmdView2_Tip), False, Nothing, 0, m_BtnHostTabView1, m_BtnHostTabView2)
        p_AddButton(m_CmdHostTabAuto, f_Format(My.Resources.MmPowerMarkersAddin.T_CmdEnable_Caption), f_Format(My.Resources.MmPowerMarkersAddin.T_CmdEnable_Image), f_Format(My.Resources.MmPowerMarkersAddin.T_CmdEnable_Tip), False, Nothing, 0, m_BtnHostTabView1, m_BtnHostTabAuto)
        p_AddButton(m_CmdHostTabConfigure, f_Format(My.Resources.MmPowerMarkersAddin.T_CmdConfigure_Name), f_Format(My.Resources.MmPowerMarkersAddin.T_CmdConfigure_Image), f_Format(My.Resources.MmPowerMarkersAddin.T_CmdConfigure_Tip), False, Nothing, 0, m_BtnHostTabView1, m_BtnHostTabConfigure)
      End If
    End If

    ' MMDebugTab
    '///////////////////////////////
    'NOTE that if the DevelopmentTab is overridden by the user, we will not
    'be able to determine its visibility (for the purposes of enabling commands
    'and buttons).
    m_DebugTab = f_GetRibbonTab(f_MMDebugTabURI)
    If m_DebugTab IsNot Nothing Then
      ' Here the caption is given, so f_GetRibbonGroup creates the debug group at index 0 when no
      ' group with that URI exists yet.
      m_GroupDebugTab = f_GetRibbonGroup(m_DebugTab, f_Format(My.Resources.MmPowerMarkersAddin.T_TabGroup_Caption), f_Format(My.Resources.MmPowerMarkersAddin.T_TabGroup_Image), f_Format(T_DebugTabGroupURI))

      If m_GroupDebugTab IsNot Nothing Then
        ' Uses literal text rather than resources. The %lf% in the tip is also a break marker
        ' recognised by f_CropShortcut.
        p_AddButton(m_CmdDebugTabTrace, f_Format("Diagnostics"), f_Format("PowerMarkersTrace16x16.gif"), f_Format("Enable or disable the %pma% Diagnostics task pane%lf%Diagnostics pane"), False, m_GroupDebugTab, 0, Nothing, m_BtnDebugTabTrace)
      End If
    End If

  End Sub

  ''' <summary>
  ''' Any lookup exception is reported and treated as "not found". A new tab is added only when a
  ''' caption is supplied, and every caller in this module omits it.
  ''' </summary>
  Private Function f_GetRibbonTab(ByVal s_URI As String, Optional ByVal s_Caption As String = "", Optional ByVal i_Index As Integer = 0) As MindManager.Interop.ribbonTab

    Try
      f_GetRibbonTab = m_MindManager.Ribbon.Tabs.FindRibbonTabByUri(s_URI)
    Catch e As Exception
      p_HandleError("While searching for RibbonTab", s_Caption & "(" & s_URI & ")", e)
      f_GetRibbonTab = Nothing
    End Try

    If f_GetRibbonTab Is Nothing And s_Caption.Length > 0 Then
      Try
        f_GetRibbonTab = m_MindManager.Ribbon.Tabs.Add(i_Index, s_Caption, s_URI)
      Catch e As Exception
        p_HandleError("While creating RibbonTab", s_Caption & "(" & s_URI & ")", e)
        f_GetRibbonTab = Nothing
      End Try
    End If

  End Function

  ''' <summary>
  ''' Finds the group by URI first and adds it at i_Index only if it is missing and a caption is
  ''' given. The result is Nothing when m_Tab is Nothing or when both steps fail, and each failure
  ''' has already been reported.
  ''' </summary>
  Private Function f_GetRibbonGroup(ByVal m_Tab As MindManager.Interop.ribbonTab, ByVal s_Caption As String, ByVal s_CollapsedImage As String, ByVal s_URI As String, Optional ByVal i_Index As Integer = 0) As RibbonGroup
    Dim m_Group As RibbonGroup = Nothing


    If m_Tab IsNot Nothing Then
      Try
        m_Group = m_Tab.Groups.FindRibbonGroupByUri(s_URI)
      Catch e As Exception
        p_HandleError("While searching for RibbonGroup", s_Caption & "(" & s_URI & ")", e)
      End Try

      If m_Group Is Nothing And s_Caption.Length > 0 Then
        Try
          m_Group = m_Tab.Groups.Add(i_Index, s_Caption, s_URI, f_GetImagePath(s_CollapsedImage))
        Catch e As Exception
          p_HandleError("While creating RibbonGroup", s_Caption & "(" & s_URI & ")", e)
        End Try
      End If
    End If

    f_GetRibbonGroup = m_Group
    m_Group = Nothing

  End Function

  ''' <summary>
  ''' Either m_Group (top-level button) or m_ParentButton (menu item) is needed. When m_ParentButton
  ''' is set, m_Group and b_2Part are ignored. An existing m_Button is left as is, but the command
  ''' is still obtained.
  ''' </summary>
  Private Sub p_AddButton(ByRef m_Command As Command, _
                          ByVal s_Caption As String, _
                          ByVal s_Image As String, _
                          ByVal s_Tip As String, _
                          ByVal b_2Part As Boolean, _
                          ByVal m_Group As RibbonGroup, _
                          ByVal i_Index As Integer, _
                          ByRef m_ParentButton As Control, _
                          ByRef m_Button As Control)

    Try
      ' Cropping happens before the command is made, so the command's own caption is cropped and
      ' not only the button's.
      If Not Utilities.o_Options.RibbonShortcuts Then s_Caption = f_CropShortcut(s_Caption)
      p_GetCommand(m_Command, s_Caption, s_Tip, s_Image)

      If m_Command IsNot Nothing Then
        If m_Button Is Nothing Then
          'look for the parent button
          If m_ParentButton Is Nothing Then
            'create new group button
            If b_2Part Then
              m_Button = m_Group.GroupControls.AddTwoPartButton(m_Command, i_Index)
            Else
              m_Button = m_Group.GroupControls.AddButton(m_Command, i_Index)
            End If
          Else
            'create menu button
            m_Button = m_ParentButton.Controls.AddButton(m_Command, i_Index)
          End If
        End If
      End If
    Catch e As Exception
      p_HandleError("While creating Group Button", s_Caption, e)
    End Try

  End Sub
#End Region

  '//////////////////////////////////////////////////////////////////////////////////////
  '
  ' RIBBON SUBROUTINES - COMMANDS
  '
  '//////////////////////////////////////////////////////////////////////////////////////

#Region "Ribbon Command Subs"
  ''' <summary>
  ''' create a command in MindManager to link to in ribbon
  ''' </summary>
  ''' <param name="s_Image">Image file name, relative to the image base directory</param>
  Friend Sub p_GetCommand(ByRef m_Command As Command, ByVal s_Caption As String, ByVal s_Tip As String, ByVal s_Image As String)
    ' An existing command is reused untouched, so its caption, tip and image are set only when it
    ' is first created.
    If m_Command Is Nothing Then
      Dim s_cmdindex As String = f_Format(T_CommandBase, f_CommandCount)

      Try
        ' On failure the command stays Nothing, and p_AddButton then creates no control for it.
        m_Command = m_MindManager.Commands.Add("Elnerex.MmPowerMarkers", s_cmdindex)
      Catch e As Exception
        m_Command = Nothing
        p_HandleError("While creating Command " & s_cmdindex, s_Caption, e)
      End Try

      If m_Command IsNot Nothing Then
        ' IsUndoable is set only when a caption is given.
        If s_Caption.Length > 0 Then
          m_Command.Caption = s_Caption
          m_Command.IsUndoable = False
        End If
        If s_Tip.Length > 0 Then m_Command.ToolTip = s_Tip
        If s_Image.Length > 0 Then p_SetCmdImage(m_Command, s_Image)
      End If
    End If
  End Sub

  ''' <summary>
  ''' The Static counter rises on every call and is never reset. Ids therefore stay unique across
  ''' repeated initialisations: the first call returns "1" and the second returns "2".
  ''' </summary>
  Private Function f_CommandCount() As String
    Static i_cmd As Integer = 0

    i_cmd += 1
    Return i_cmd.ToString

  End Function
#End Region

  '//////////////////////////////////////////////////////////////////////////////////////
  '
  ' RIBBON SUBROUTINES - DESTROY RIBBON
  '
  '//////////////////////////////////////////////////////////////////////////////////////

#Region "Destroy Ribbons and Groups"
  ''' <summary>
  ''' Clears the host references only. The host tab itself is never deleted, because it belongs to
  ''' the host.
  ''' </summary>
  Friend Sub p_DestroyHostTab()

    p_DestroyHostTabGroup()

    If m_HostTab IsNot Nothing Then
      'nothing to delete, but indicates that the group was successfully created
      m_HostTab = Nothing
    End If

  End Sub

  ''' <summary>
  ''' Menu buttons are deleted before View1, their parent control. Commands are only released, and
  ''' the group is kept as the comment below explains.
  ''' </summary>
  Private Sub p_DestroyHostTabGroup()

    p_DestroyButton(m_BtnHostTabView2)
    p_DestroyCommand(m_CmdHostTabView2)
    p_DestroyButton(m_BtnHostTabAuto)
    p_DestroyCommand(m_CmdHostTabAuto)
    p_DestroyButton(m_BtnHostTabConfigure)
    p_DestroyCommand(m_CmdHostTabConfigure)
    p_DestroyButton(m_BtnHostTabView1)
    p_DestroyCommand(m_CmdHostTabView1)

    'Don't actually delete the group.
    '   Testing shows that errors will be produced when attempting to delete a group that
    '   has been customised.
    m_GroupHostTab = Nothing

  End Sub

  Friend Sub p_DestroyDebugTab()

    p_DestroyDebugTabGroup()

    If m_DebugTab IsNot Nothing Then
      'nothing to delete, but indicates that the group was successfully created
      m_DebugTab = Nothing
    End If

  End Sub

  ''' <summary>
  ''' Unlike the host group, the debug group is deleted outright after its single button.
  ''' </summary>
  Private Sub p_DestroyDebugTabGroup()

    p_DestroyButton(m_BtnDebugTabTrace)
    p_DestroyCommand(m_CmdDebugTabTrace)

    p_DestroyGroup(m_GroupDebugTab)

  End Sub

  ''' <summary>
  ''' The reference is cleared even if Delete throws, so a later call will not try the same group
  ''' again.
  ''' </summary>
  Private Sub p_DestroyGroup(ByRef m_Group As RibbonGroup)

    If m_Group IsNot Nothing Then
      Try
        m_Group.Delete()
      Catch e As Exception
        p_HandleError("While deleting Tab Group", m_Group.DisplayName, e)
      End Try
      m_Group = Nothing
    End If

  End Sub

  ''' <summary>
  ''' Same pattern as p_DestroyGroup: a failed Delete is reported, and the ByRef field is still set
  ''' to Nothing.
  ''' </summary>
  Private Sub p_DestroyButton(ByRef m_Button As Control)

    If m_Button IsNot Nothing Then
      Try
        m_Button.Delete()
      Catch e As Exception
        p_HandleError("While deleting button", m_Button.Caption, e)
      End Try
      m_Button = Nothing
    End If

  End Sub

  ''' <summary>
  ''' Only drops the reference, which also unhooks this module's WithEvents handlers. No host call
  ''' is made to remove the command.
  ''' </summary>
  Private Sub p_DestroyCommand(ByRef m_Command As Command)

    If m_Command IsNot Nothing Then
      m_Command = Nothing
    End If

  End Sub
#End Region

  '//////////////////////////////////////////////////////////////////////////////////////
  '
  ' RIBBON FUNCTIONS - IMAGES
  '
  '//////////////////////////////////////////////////////////////////////////////////////

#Region "Ribbon Image Functions"

  ''' <summary>
  ''' Cuts at the first line feed and then at the first "%lf%". For example,
  ''' "Diagnostics%lf%Diagnostics pane" becomes "Diagnostics". A marker at position 0 is ignored
  ''' because i_crop must be greater than 0, and a caption without either marker is returned
  ''' unchanged.
  ''' </summary>
  Friend Function f_CropShortcut(ByVal s_Caption As String) As String
    'if we do not want ribbon shortcuts, then we crop at the break
    Dim s_crop() As String = {vbLf, "%lf%"}
    Dim i_crop As Integer
    Dim s_item As String

    For Each s_item In s_crop
      i_crop = s_Caption.IndexOf(s_item)
      If i_crop > 0 Then
        s_Caption = s_Caption.Substring(0, i_crop)
      End If
    Next

    Return s_Caption

  End Function

  ''' <summary>
  ''' A name without "32x32" becomes the small image only. A 32x32 name sets the large image and
  ''' derives the small one by substitution: "Icon32x32.png" gives "Icon32x32.png" as large and
  ''' "Icon16x16.png" as small, both under f_ImageBase.
  ''' </summary>
  Friend Sub p_SetCmdImage(ByRef m_Command As Command, ByVal s_Image As String)

    'Distinguish the type of image from its name.

    If Not s_Image.Contains("32x32") Then
      m_Command.ImagePath = IO.Path.Combine(f_ImageBase, s_Image)

    ElseIf s_Image.Length > 0 Then
      m_Command.LargeImagePath = f_GetImagePath(s_Image)
      m_Command.ImagePath = f_GetImagePath(s_Image.Replace("32x32", "16x16"))
    End If

  End Sub

  ''' <summary>
  ''' An empty name yields an empty path rather than just the base directory. f_GetRibbonGroup
  ''' relies on this for groups with no collapsed image.
  ''' </summary>
  Friend Function f_GetImagePath(ByVal s_Image As String) As String

    If s_Image.Length = 0 Then Return ("")

    Return f_ImageBase() & s_Image

  End Function

  ''' <summary>
  ''' Asks the host for its add-in directory on the first call and caches it. The value is traced
  ''' only once, and the host is asked again only if it returned an empty string.
  ''' </summary>
  Friend Function f_ImageBase() As String
    Static s_base As String = ""

    If s_base.Length = 0 Then
      s_base = m_MindManager.Path(MmDirectory.mmAddInDirectory)
      p_Trace(clsTracePane.enumTraceLevel.trl_Normal, "Images base = " & s_base)
    End If

    Return s_base

  End Function

  ''' <summary>
  ''' Any failure, such as a missing or unreadable file, is reported with both the name and the
  ''' resolved path, and returns Nothing instead of throwing.
  ''' </summary>
  Friend Function f_BitmapFromFile(ByVal s_File As String) As Bitmap

    f_BitmapFromFile = Nothing

    Dim s_name As String = ""

    Try
      s_name = f_GetImagePath(s_File)
      f_BitmapFromFile = New Bitmap(s_name)
    Catch e As Exception
      p_HandleError("While creating bitmap from image", f_Format("File=%1%, Path=%2%", s_File, s_name), e)
      f_BitmapFromFile = Nothing
    End Try

  End Function
#End Region

  '//////////////////////////////////////////////////////////////////////////////////////
  '
  ' RIBBON - Commands and Buttons
  '
  '//////////////////////////////////////////////////////////////////////////////////////

#Region "Ribbon Command and Button Actions"

  '------------------------------------------------------------------
  '
  ' The following section deals with the host ribbon tab
  '
  '------------------------------------------------------------------

#Region "View Tab"
  ''' <summary>
  ''' Enabled only when licensed and at least one map is open. The check state mirrors whether the
  ''' hot list pane is showing.
  ''' </summary>
  Private Sub p_CmdHostTabView1_UpdateState(ByRef b_Enabled As Boolean, ByRef b_Checked As Boolean) Handles m_CmdHostTabView1.UpdateState

    b_Enabled = o_Options.IsLicensed And (o_Maps.Count > 0)
    b_Checked = o_Options.IsLicensed And o_HotListPane.Visible

  End Sub

  Private Sub p_CmdHostTabView1_Click() Handles m_CmdHostTabView1.Click

    p_SetMyLanguage()
    p_ViewCommand()

  End Sub
  ''' <summary>
  ''' Same check state as View1, but enabled whenever the add-in is licensed, even with no maps
  ''' open.
  ''' </summary>
  Private Sub p_CmdHostTabView2_UpdateState(ByRef b_Enabled As Boolean, ByRef b_Checked As Boolean) Handles m_CmdHostTabView2.UpdateState

    b_Enabled = o_Options.IsLicensed
    b_Checked = o_Options.IsLicensed And o_HotListPane.Visible

  End Sub

  Private Sub p_CmdHostTabView2_Click() Handles m_CmdHostTabView2.Click

    p_SetMyLanguage()
    p_ViewCommand()

  End Sub

  ''' <summary>
  ''' UseDefault toggles: it hides an activated, visible pane and otherwise shows and activates it.
  ''' TriState.True always shows and activates. TriState.False only hides, and does nothing if the
  ''' pane is not both activated and visible.
  ''' </summary>
  Private Sub p_ViewCommand(Optional ByVal b_Force As TriState = TriState.UseDefault)

    If o_HotListPane.Activated And o_HotListPane.Visible And b_Force <> TriState.True Then
      o_HotListPane.Visible = False
    ElseIf b_Force <> TriState.False Then
      o_HotListPane.Visible = True
      o_HotListPane.Activated = True
    End If

  End Sub


  ''' <summary>
  ''' The check state follows the mode that the current AutomaticRefresh option uses: AutoMode when
  ''' set, ActiveMode otherwise. Everything is off without a valid map.
  ''' </summary>
  Private Sub p_CmdHostTabAuto_UpdateState(ByRef b_Enabled As Boolean, ByRef b_Checked As Boolean) Handles m_CmdHostTabAuto.UpdateState
    If o_Maps.HasValidMap Then
      b_Enabled = (o_Options.IsLicensed And o_Maps.HasConfiguration And o_Maps.TransitionComplete)
      If o_Options.AutomaticRefresh Then
        b_Checked = o_Maps.AutoMode
      Else
        b_Checked = o_Maps.ActiveMode
      End If
    Else
      b_Enabled = False
      b_Checked = False
    End If
  End Sub
  Private Sub p_CmdHostTabAuto_Click() Handles m_CmdHostTabAuto.Click

    p_SetMyLanguage()
    p_AutoModeCommand()

  End Sub
  ''' <summary>
  ''' Follows the same TriState rules as p_ViewCommand. Turning a mode on forces the hot list pane
  ''' visible before the indexing status changes.
  ''' </summary>
  Friend Sub p_AutoModeCommand(Optional ByVal b_Force As TriState = TriState.UseDefault)
    If o_Options.AutomaticRefresh Then
      If o_Maps.AutoMode And b_Force <> TriState.True Then
        'turn off Auto Mode
        o_Maps.IndexingStatus = clsMap.enumIndexingStatus.ixs_Idle
      ElseIf b_Force <> TriState.False Then
        'turn on Auto Mode
        p_ViewCommand(TriState.True)
        o_Maps.IndexingStatus = clsMap.enumIndexingStatus.ixs_Auto
      End If
    Else
      If o_Maps.ActiveMode And b_Force <> TriState.True Then
        'turn off Active Mode
        o_Maps.IndexingStatus = clsMap.enumIndexingStatus.ixs_Idle
      ElseIf b_Force <> TriState.False Then
        'turn on Active Mode
        p_ViewCommand(TriState.True)
        o_Maps.IndexingStatus = clsMap.enumIndexingStatus.ixs_Active
      End If
    End If
  End Sub

  ''' <summary>
  ''' Never shown as checked, and enabled only for a licensed, valid map whose transition is
  ''' complete.
  ''' </summary>
  Private Sub p_CmdHostTabConfigure_UpdateState(ByRef b_Enabled As Boolean, ByRef b_Checked As Boolean) Handles m_CmdHostTabConfigure.UpdateState

    b_Enabled = (o_Options.IsLicensed And o_Maps.HasValidMap And o_Maps.TransitionComplete)
    b_Checked = False

  End Sub

  Private Sub p_CmdHostTabConfigure_Click() Handles m_CmdHostTabConfigure.Click

    p_SetMyLanguage()
    p_ConfigureCommand()

  End Sub
  Friend Sub p_ConfigureCommand()
    o_Maps.Configure(enumMapConfigurationMethod.mcm_ConfigurationDialogue, Nothing, -1)
  End Sub
  ''' <summary>
  ''' Not reached from any ribbon button in this module.
  ''' </summary>
  Friend Sub p_ManualUpdateCommand()
    o_Maps.IndexingStatus = clsMap.enumIndexingStatus.ixs_ActiveToActive
  End Sub
#End Region

  '------------------------------------------------------------------
  '
  ' The following section deals with the Debug ribbon tab
  '
  '------------------------------------------------------------------
#Region "Debug Tab"
  ''' <summary>
  ''' The trace pane is created lazily on the first click. Later clicks toggle Activated, and
  ''' switching off leaves Visible unchanged.
  ''' </summary>
  Private Sub m_CmdDebugTabTrace_Click() Handles m_CmdDebugTabTrace.Click

    p_SetMyLanguage()

    If o_Trace Is Nothing Then
      o_Trace = New clsTracePane
      o_Trace.Activated = True
      o_Trace.Visible = True
    ElseIf o_Trace.Activated Then
      o_Trace.Activated = False
    Else
      o_Trace.Activated = True
      o_Trace.Visible = True
    End If

  End Sub

  ''' <summary>
  ''' Always enabled. It shows as unchecked until the trace pane exists, and then mirrors its
  ''' Activated state.
  ''' </summary>
  Private Sub m_CmdDebugTabTrace_UpdateState(ByRef b_Enabled As Boolean, ByRef b_Checked As Boolean) Handles m_CmdDebugTabTrace.UpdateState

    b_Enabled = True
    b_Checked = False

    If Not o_Trace Is Nothing Then b_Checked = o_Trace.Activated

  End Sub
#End Region

#End Region

End Module
