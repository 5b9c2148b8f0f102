' Shows the active map's hot list as a tree view, with toolbar buttons to enable automatic mode,
' configure, update manually and copy the list. The toolbar clicks for Auto, Configure and Update
' go through clsTransactionWrapper, which calls a private handler that sets the language and then
' runs a shared command routine. UpdateTreeView keeps o__Map equal to o_Maps.ActiveMap and moves
' that map's own TreeView and ProgressBar onto this form. It then shows either the map's status
' text, the rendered list, or a stale/off message with a link. UpdateMenuStrip works out button
' states separately from o_Maps and o_Options, and Initialise is run once the form exists.
Option Explicit On
Imports Elnerex.MindManager.Interop
Imports System
Imports System.Windows.Forms

Friend Class frmHotList

    ''' <summary>
    ''' The map whose TreeView and ProgressBar are currently shown. UpdateTreeView compares it with
    ''' o_Maps.ActiveMap to detect a change of document. It stays Nothing until the first update
    ''' finds an active map.
    ''' </summary>
    Private o__Map As clsMap = Nothing

    Friend Sub Destroy()
        ' Only the map reference is dropped. Controls that f_AttachMapControls already added to
        ' Me.Controls stay in the form's collection.
        o__Map = Nothing
    End Sub

    'This is called after the form is created. 
    Friend Sub Initialise()

        With Me

            ' Every resource string is passed through f_Format with the nine placeholder tokens
            ' themselves as its arguments.
            .cmdGroupContext.Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmHotList_Cmd_UntrackGroup, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
            .tsbtnAuto.ToolTipText = f_ToolTipText(f_Format(My.Resources.MmPowerMarkersAddin.T_CmdEnable_Tip, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), False)
            .tsbtnConfigure.ToolTipText = f_ToolTipText(f_Format(My.Resources.MmPowerMarkersAddin.T_CmdConfigure_Tip, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), False)
            .tsbtnUpdate.ToolTipText = f_ToolTipText(f_Format(My.Resources.MmPowerMarkersAddin.T_CmdUpdate_Tip, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), False)
            .tsbtnCopy.ToolTipText = f_ToolTipText(f_Format(My.Resources.MmPowerMarkersAddin.T_frmHotList_Copy_Tip, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), False)
            ' The copy button is hidden only briefly. UpdateMenuStrip, called at the end of this
            ' method, sets it visible again.
            .tsbtnCopy.Visible = False
            .lblListEmpty.Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmHotList_ListEmpty, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
            .lblListEmpty.BackColor = Drawing.Color.White

        End With

        ' Sets the initial button states from o_Maps and o_Options before any map has been shown.
        Call UpdateMenuStrip()

    End Sub

    'Autoupdate button clicked
    Private Sub tsbtnAuto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnAuto.Click

        Dim o_Transaction As clsTransactionWrapper

        o_Transaction = New clsTransactionWrapper("tsbtnAuto_Click")
        ' No document is passed, so the handler ignores its m_Document argument and acts through
        ' the global command routines.
        Call o_Transaction.Execute(Nothing, AddressOf p_AutoClick_Handler, False, "")
        o_Transaction.Destroy()
        o_Transaction = Nothing

    End Sub

    Private Sub p_AutoClick_Handler(ByVal m_Document As Document)

        Call p_SetMyLanguage()
        ' UseDefault comes from the toolbar button. The status link passes TriState.True instead.
        Call p_AutoModeCommand(TriState.UseDefault)

    End Sub

    'Configure button is clicked
    Private Sub tsbtnConfigure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnConfigure.Click

        Dim o_Transaction As clsTransactionWrapper

        o_Transaction = New clsTransactionWrapper("tsbtnConfigure_Click")
        Call o_Transaction.Execute(Nothing, AddressOf p_ConfigureClick_Handler, False, "")
        o_Transaction.Destroy()
        o_Transaction = Nothing

    End Sub

    Private Sub p_ConfigureClick_Handler(ByVal m_Document As Document)

        Call p_SetMyLanguage()
        Call p_ConfigureCommand()

    End Sub

    'Update button is clicked
    Private Sub tsbtnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnUpdate.Click

        Dim o_Transaction As clsTransactionWrapper

        o_Transaction = New clsTransactionWrapper("tsbtnUpdate_Click")
        Call o_Transaction.Execute(Nothing, AddressOf p_UpdateClick_Handler, False, "")
        o_Transaction.Destroy()
        o_Transaction = Nothing

    End Sub

    Private Sub p_UpdateClick_Handler(ByVal m_Document As Document)

        Call p_SetMyLanguage()
        Call p_ManualUpdateCommand()

    End Sub

    'Copy button is clicked
    Private Sub tsbtnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnCopy.Click

        ' Unlike the other toolbar buttons, copying is not wrapped in a transaction, because it
        ' only reads the tree and writes the clipboard.
        Call p_SetMyLanguage()
        Call p_CopyTreeView()

    End Sub

    Private Sub p_CopyTreeView()

        'Transfer text form HotList to Clipboard using two spaces as indents    
        Clipboard.SetData(DataFormats.Text, o_Maps.ActiveMap.TreeViewAsString("  "))
        f_MessageBox(f_Format(My.Resources.MmPowerMarkersAddin.T_frmHotList_Copy_Prompt, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), MsgBoxStyle.Information)

    End Sub


    'Hotlist-supplied link is clicked
    Private Sub linkListStatus_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkListStatus.LinkClicked

        Call p_SetMyLanguage()
        Call p_AutoModeCommand(TriState.True)

    End Sub

    'Enables and shows the toolbar buttons for the current state
    Friend Sub UpdateMenuStrip()

        Dim b_ActiveMode As Boolean = False
        Dim b_HasActiveMap As Boolean = False
        Dim b_ConfigStale As Boolean = False
        Dim b_Configured As Boolean = False
        Dim b_Rendered As Boolean = False
        ' With no valid map, every flag except this one stays False. Auto, Configure, Update and
        ' Copy each require a map flag, so all four are disabled in that case.
        Dim b_TransitionComplete As Boolean = True

        If o_Maps IsNot Nothing Then
            If o_Maps.HasValidMap Then
                b_ActiveMode = o_Maps.ActiveMode
                b_HasActiveMap = o_Maps.HasActiveMap
                If b_HasActiveMap Then
                    b_Rendered = (o_Maps.ActiveMap.TreeView.Nodes.Count > 0)
                End If
                b_ConfigStale = o_Maps.ConfigIsStale
                b_Configured = o_Maps.HasConfiguration
                b_TransitionComplete = o_Maps.TransitionComplete
            End If
        End If

        'Auto button
        tsbtnAuto.Visible = True
        ' Auto also needs a configuration. For example, a licensed user with an active but
        ' unconfigured map gets Configure enabled and Auto disabled.
        tsbtnAuto.Enabled = (o_Options.IsLicensed And b_HasActiveMap And b_Configured And b_TransitionComplete)

        'Configure button
        tsbtnConfigure.Visible = True
        tsbtnConfigure.Enabled = (o_Options.IsLicensed And b_HasActiveMap And b_TransitionComplete)

        'Update buton
        tsbtnUpdate.Visible = Not o_Options.AutomaticRefresh
        tsbtnUpdate.Enabled = (o_Options.IsLicensed And Not o_Options.AutomaticRefresh And b_ActiveMode And b_TransitionComplete)

        'Copy button
        tsbtnCopy.Visible = True
        ' UpdateTreeView later overwrites this value using only the licence and the node count.
        tsbtnCopy.Enabled = (o_Options.IsLicensed And b_ActiveMode And b_Rendered And b_TransitionComplete)

    End Sub

    'Called from clsMaps when tree nodes have changed
    Friend Sub UpdateTreeView()

        ' Static, so these texts are formatted on the first call and then reused for the form's
        ' lifetime.
        Static s_Stale As String = f_Format(My.Resources.MmPowerMarkersAddin.T_frmHotList_StaleText, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Static s_StaleLink As String = f_Format(My.Resources.MmPowerMarkersAddin.T_frmHotList_StaleLink, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Static s_Off As String = f_Format(My.Resources.MmPowerMarkersAddin.T_frmHotList_OffText, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        Static s_OffLink As String = f_Format(My.Resources.MmPowerMarkersAddin.T_frmHotList_OffLink, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

        Dim s_StatusText As String = ""
        Dim b_ActiveMode As Boolean
        Dim b_TransitionComplete As Boolean

        ' o__Map is the map whose tree view this panel shows. When the active map changes, the old
        ' map's tree view and progress bar are hidden only if that map is still in o_Maps, and the
        ' new active map becomes the shown one.
        If o__Map IsNot o_Maps.ActiveMap Then
            'The active document has changed
            If o_Maps.ContainsMap(o__Map) Then
                o__Map.TreeView.Visible = False
                o__Map.ProgressBar.Visible = False
            End If
            o__Map = o_Maps.ActiveMap
        End If
        ' Safe to call on every update, because f_AttachMapControls adds each control only when
        ' the form does not already contain it.
        If o__Map IsNot Nothing Then Call f_AttachMapControls()
        If o__Map IsNot Nothing Then s_StatusText = o__Map.StatusText
        ' A non-empty status text takes priority over the list: the progress bar is shown in place
        ' of the tree.
        If s_StatusText.Length > 0 Then
            'Display status text from map instance
            If o__Map IsNot Nothing Then
                o__Map.TreeView.Visible = False
                o__Map.ProgressBar.Visible = True
            End If
            lblListEmpty.Visible = False
            lblListStatus.Text = s_StatusText
            lblListStatus.Visible = True
            linkListStatus.Visible = False
        ElseIf o_Maps.ContainsMap(o__Map) Then
            o__Map.ProgressBar.Visible = False
            'Display status from clsList
            b_ActiveMode = o__Map.IsValidMap
            If b_ActiveMode Then
                b_ActiveMode = o__Map.ActiveMode
            End If
            b_TransitionComplete = o__Map.TransitionComplete
            If b_ActiveMode Then
                'Configured Single or Shared Map 
                lblListStatus.Visible = False
                linkListStatus.Visible = False
                ' The empty-node setting is applied before Render, so the rendered tree already
                ' reflects it.
                Call o__Map.HotList.ShowEmptyNodes(o__Map.SetFromIndex, clsHotList.enumOptionalNodesStatus.ons_None)
                Call o__Map.HotList.Render()
                ' When rendering produced no nodes, the "list empty" label shows on top of the
                ' visible tree.
                lblListEmpty.Visible = (o__Map.TreeView.Nodes.Count = 0)
                o__Map.TreeView.Visible = True
                tsbtnCopy.Enabled = (o_Options.IsLicensed And (o__Map.TreeView.Nodes.Count > 0))
            Else
                o__Map.TreeView.Visible = False
                lblListEmpty.Visible = False
                lblListStatus.Visible = True
                linkListStatus.Visible = True
                ' The link calls p_AutoModeCommand(TriState.True), so disabling it stops automatic
                ' mode being requested while a transition is in progress.
                linkListStatus.Enabled = b_TransitionComplete
                ' A stale configuration gets its own wording; any other inactive map shows the
                ' "off" text and link.
                If o__Map.ConfigIsStale Then
                    lblListStatus.Text = s_Stale
                    linkListStatus.Text = s_StaleLink
                Else
                    lblListStatus.Text = s_Off
                    linkListStatus.Text = s_OffLink
                End If
            End If
        Else
            ' With no status text and a map that o_Maps no longer holds, all three message
            ' controls are hidden.
            lblListEmpty.Visible = False
            lblListStatus.Visible = False
            linkListStatus.Visible = False
        End If

        Me.Refresh() 'Paint immediately.

    End Sub

    'Add app-supplied controls to the form
    Private Function f_AttachMapControls() As Boolean

        Dim b_NewTreeView As Boolean

        If o__Map IsNot Nothing Then
            With o__Map
                ' Leaves a 4-pixel margin on each side. For example, a client width of 300 gives a
                ' tree width of 292 at Left 4, so its right edge is at 296.
                Dim n_Width As Integer = Me.ClientRectangle.Width - 8


                ' Example: a client height of 400 and a toolbar height of 25 give a tree height of
                ' 367. With the toolbar at Top 0, the tree starts at 29 and ends at 396.
                Dim n_Height As Integer = Me.ClientRectangle.Height - tsHotList.Height - 8

                ' Position and size are set only when the control is first added. After that,
                ' anchoring to all four sides makes it resize with the form.
                If Not Me.Controls.Contains(.TreeView) Then
                    Me.Controls.Add(.TreeView)
                    .TreeView.Left = 4
                    .TreeView.Top = tsHotList.Top + tsHotList.Height + 4
                    .TreeView.Width = n_Width
                    .TreeView.Height = n_Height
                    .TreeView.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                    b_NewTreeView = True
                End If
                If Not Me.Controls.Contains(.ProgressBar) Then
                    Me.Controls.Add(.ProgressBar)
                    .ProgressBar.Left = 12
                    ' Sits 6 pixels above lblListStatus. With a client width of 300, its width is
                    ' 268 at Left 12, so its right edge is at 280.
                    .ProgressBar.Top = lblListStatus.Top - 6 - .ProgressBar.Height
                    .ProgressBar.Width = n_Width - 24
                    .ProgressBar.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                End If
            End With
        End If
        ' True only when the tree was newly added on this call. UpdateTreeView does not use the
        ' result.
        Return b_NewTreeView

    End Function

    'Returns a string listing all nodes in the hotlist
    Friend Function Dump(ByVal s_Prefix As String, ByVal b_Extended As Boolean) As String

        Dim o_GroupNode As System.Windows.Forms.TreeNode = Nothing
        Dim o_MarkerNode As System.Windows.Forms.TreeNode = Nothing
        Dim o_TopicNode As System.Windows.Forms.TreeNode = Nothing
        Dim s_Dump As String = ""

        Try

            'Dump TreeView node statistics
            If o_Maps.HasActiveMap Then
                s_Dump = f_Format("%1% TreeView Control %2% Nodes", s_Prefix, o_Maps.ActiveMap.TreeView.Nodes.Count.ToString, "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
                For Each o_GroupNode In o_Maps.ActiveMap.TreeView.Nodes
                    s_Dump = s_Dump & f_Format("%n%%1%Group Node: Index=%2%, Name=<%3%>, Text=<%4%>, %5% Nodes", s_Prefix & " ",
                                                o_GroupNode.Index.ToString,
                                                o_GroupNode.Name,
                                                o_GroupNode.Text,
                                                o_GroupNode.Nodes.Count.ToString,
                                                "%6%", "%7%", "%8%", "%9%")
                    For Each o_MarkerNode In o_GroupNode.Nodes
                        s_Dump = s_Dump & f_Format("%n%%1%Marker Node: Index=%2%, Name=<%3%>, Text=<%4%>, %5% Nodes", s_Prefix & "  ",
                                                    o_MarkerNode.Index.ToString,
                                                    o_MarkerNode.Name,
                                                    o_MarkerNode.Text,
                                                    o_MarkerNode.Nodes.Count.ToString,
                                                    "%6%", "%7%", "%8%", "%9%")
                        For Each o_TopicNode In o_MarkerNode.Nodes
                            s_Dump = s_Dump & f_Format("%n%%1%Topic Node: Index=%2%, Name=<%3%>, Text=<%4%>", s_Prefix & "   ",
                                                        o_TopicNode.Index.ToString,
                                                        o_TopicNode.Name,
                                                        o_TopicNode.Text,
                                                        "%5%", "%6%", "%7%", "%8%", "%9%")
                        Next o_TopicNode
                    Next o_MarkerNode
                Next o_GroupNode
            End If

        Catch ex_A As Exception
            Call p_HandleError("While dumping TreeView control", "", ex_A)
        End Try

        o_TopicNode = Nothing
        o_MarkerNode = Nothing
        o_GroupNode = Nothing

        Return s_Dump

    End Function

    ''' <summary>
    ''' Acts on the document of the map shown in this panel, unlike the toolbar buttons, which pass
    ''' Nothing.
    ''' </summary>
    Private Sub GroupContextCommand_Click(ByVal o_Sender As Object, ByVal e As System.EventArgs) Handles cmdGroupContext.Click

        Dim o_Transaction As clsTransactionWrapper

        Call p_SetMyLanguage()
        o_Transaction = New clsTransactionWrapper("frmHotList")
        Call o_Transaction.Execute(o__Map.Document, AddressOf p_GroupContextCommand, False, "")
        o_Transaction.Destroy()
        o_Transaction = Nothing

    End Sub

    Private Sub p_GroupContextCommand(ByVal m_Document As Document)

        Dim o_Map As clsMap

        ' The map is looked up again from the document passed by the transaction wrapper, so
        ' nothing happens if o_Maps no longer holds it.
        If o_Maps.ContainsDocument(m_Document) Then
            o_Map = o_Maps.Map(m_Document)
            With o_Map
                If .ContextNode IsNot Nothing Then
                    ' ContextIndex must be a valid position in SessionMarkerSet. For example, with
                    ' a Count of 3, only 0 to 2 remove a group; -1 or 3 are ignored.
                    If .ContextIndex >= 0 And .ContextIndex <= .SessionMarkerSet.Count - 1 Then
                        Call .Configure(enumMapConfigurationMethod.mcm_RemoveGroup, Nothing, .ContextIndex)
                    End If
                End If
            End With
            o_Map = Nothing
        End If

    End Sub

End Class
