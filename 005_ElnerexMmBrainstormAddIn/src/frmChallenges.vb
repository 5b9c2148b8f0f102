Public Class frmChallenges
    Private mform As MainForm
    Private predefinedvisible As Boolean

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' This must follow InitializeComponent, which creates the controls; the resource texts
        ' replace the designer texts.
        InitializeResources()
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub InitializeResources()
        Me.OK_Button.Text = My.Resources.MmBrainstormAddIn.OK_Button
        Me.Cancel_Button.Text = My.Resources.MmBrainstormAddIn.Cancel_Button
        Me.tabCustomChallenge.Text = My.Resources.MmBrainstormAddIn.btnCustomChallenges
        Me.lblNotes.Text = My.Resources.MmBrainstormAddIn.lblNotes
        ' This fills the box with the resource text instead of leaving it blank. Load selects that
        ' text so that typing replaces it.
        Me.txtChallenge.Text = My.Resources.MmBrainstormAddIn.txtChallenge
        Me.lblChallenge.Text = My.Resources.MmBrainstormAddIn.lblChallenge
        Me.tabPredefinedChallenges.Text = My.Resources.MmBrainstormAddIn.tabPredefinedChallenge
        Me.Label1.Text = My.Resources.MmBrainstormAddIn.lblSelectChallenge
        Me.btnEdit.Text = My.Resources.MmBrainstormAddIn.btnEdit
        Me.btnCancel.Text = My.Resources.MmBrainstormAddIn.ecCancel_Button
        Me.btnSave.Text = My.Resources.MmBrainstormAddIn.ecOK_Button
        Me.btnReset.Text = My.Resources.MmBrainstormAddIn.btnReset
        Me.btnExport.Text = My.Resources.MmBrainstormAddIn.btnExport
        Me.btnImport.Text = My.Resources.MmBrainstormAddIn.btnImport
        Me.Label2.Text = My.Resources.MmBrainstormAddIn.btnEditChallenges
        Me.Button1.Text = My.Resources.MmBrainstormAddIn.OK_Button
        Me.Button2.Text = My.Resources.MmBrainstormAddIn.Cancel_Button
        Me.fdlgImport.Title = My.Resources.MmBrainstormAddIn.fdlgImportTitle
        Me.fdlgExport.Title = My.Resources.MmBrainstormAddIn.fdlgExporttitle
        Me.Text = My.Resources.MmBrainstormAddIn.frmChallengesTitle
        Me.ttipChallenges.SetToolTip(Me.OK_Button, My.Resources.MmBrainstormAddIn.ttchOK_Button)
        Me.ttipChallenges.SetToolTip(Me.Cancel_Button, My.Resources.MmBrainstormAddIn.ttchCancel_Button)
        Me.ttipChallenges.SetToolTip(Me.btnEdit, My.Resources.MmBrainstormAddIn.ttchbtnEdit)
        Me.ttipChallenges.SetToolTip(Me.btnCancel, My.Resources.MmBrainstormAddIn.ttchbtnCancel)
        Me.ttipChallenges.SetToolTip(Me.btnSave, My.Resources.MmBrainstormAddIn.ttchbtnSave)
        Me.ttipChallenges.SetToolTip(Me.btnReset, My.Resources.MmBrainstormAddIn.ttchbtnReset)
        Me.ttipChallenges.SetToolTip(Me.btnImport, My.Resources.MmBrainstormAddIn.ttchbtnImport)
        Me.ttipChallenges.SetToolTip(Me.btnExport, My.Resources.MmBrainstormAddIn.ttchbtnExport)
    End Sub

    ''' <summary>
    ''' openmode must be exactly "custom" or "predefined". Any other value only shows an error and
    ''' leaves the tab and predefinedvisible as they were. Call this before the form is first shown
    ''' so that Load opens the right tab.
    ''' </summary>
    Public Sub SetMainForm(ByVal mf As MainForm, ByVal openmode As String)
        Me.mform = mf
        If ("custom" = openmode) Then
            Me.tabCustomChallenge.Show()
            ' Setting SelectedIndex raises tabChallenges.Selected only when the index actually
            ' changes, so the flag is also set directly.
            Me.tabChallenges.SelectedIndex = 0
            Me.btnEdit.Hide()
            Me.SetpredefinedVisible(False)
        ElseIf ("predefined" = openmode) Then
            Me.tabPredefinedChallenges.Show()
            Me.tabChallenges.SelectedIndex = 1
            Me.btnEdit.Show()
            Me.SetpredefinedVisible(True)
        Else
            MsgBox(My.Resources.MmBrainstormAddIn.errorChallengemode)
        End If
        MAGetCurrentMap()
        ' On first opening txtChallenge still holds the resource text set in InitializeResources,
        ' so OK starts enabled when the map is editable.
        Me.OK_Button.Enabled = ("" <> Me.txtChallenge.Text) And MAIsEditable()
    End Sub

    ''' <summary>
    ''' Closing is always cancelled and the form is only hidden, so the same instance keeps its
    ''' loaded list and typed text between openings. Escape through KeyUp and the window's close box
    ''' both end up here.
    ''' </summary>
    Private Sub frmChallenges_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' This event will be triggered when the user clicks the Close button
        ' in the corner of this form. Cancel will prevent the form from closing.
        e.Cancel = True
        Me.mform = Nothing
        Me.Hide()
    End Sub

    Private Sub frmChallenges_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If (System.Windows.Forms.Keys.Escape = e.KeyCode) Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Load is raised when the form is first shown. Because closing only hides the form, the list
    ''' is read from disk once per instance, and later edits reach the list box through Save.
    ''' </summary>
    Private Sub frmChallenges_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim buf() As String
        Dim path As String = ""

        Me.pnlChallenges.Show()
        Me.pnlChallengesEdit.Hide()
        p_CentreForm(Me)

        ' Retrieve challenges from file, to store in a string array.

        path = MAGetLocalDataPath(My.Resources.MmBrainstormAddIn.fileChallenges)
        ' The per-user file, which Save writes, takes precedence over the shipped defaults in the
        ' application folder. If neither file exists, the list is filled from whatever
        ' ChallengesGet already holds.
        If (MAFileExists(path)) Then
            ChallengesImport(path)
        Else
            ' If a user account challenges file doesn't exist, use the challenge in the application folder.
            path = System.IO.Path.Combine(My.Resources.MmBrainstormAddIn.fileLocal, My.Resources.MmBrainstormAddIn.fileChallenges)
            path = MAGetAppPath(path)
            If (MAFileExists(path)) Then
                ChallengesImport(path)
            End If
        End If
        ' Assign challenge list to challenge list box.
        Me.txtChallengesEdit.Text = ChallengesGet()

        ' Re-initialise list box containing predefined challenges.
        buf = Split(Me.txtChallengesEdit.Text, Chr(10))
        Me.lstChallenges.Items.Clear()

        Dim j As Integer

        For j = 0 To buf.Length - 1
            ' Replacing "\r" in the challenge string. Otherwise, 
            ' the \r is read as a character in the string.
            buf(j) = Replace(buf(j), Chr(13), "")
            If (Trim(buf(j)) <> "") Then
                ' Add challenge to the list box only if the challenge is not empty.
                Me.lstChallenges.Items.Add(Trim(buf(j)))
            End If
        Next
        If predefinedvisible = True Then
            Me.tabPredefinedChallenges.Show()
            Me.tabChallenges.SelectedIndex = 1
            Me.btnEdit.Show()
        Else
            ' Open the custom challenges tab as challenges tab is not pinned.
            ' Hide the edit button as editing is not allowed under the custom challenges tab.
            Me.tabChallenges.SelectedIndex = 0
            Me.btnEdit.Hide()
            Me.txtChallenge.SelectAll()
            ' Show the custom challenge tab.
            Me.tabCustomChallenge.Show()
        End If
        ' txtChallengesEdit served only as a buffer here. It is emptied so that Edit refills it
        ' from the list box.
        Me.txtChallengesEdit.Text = ""
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim txWrap As New clsTransactionWrapper("OK_Button_Click")
        txWrap.Execute(Nothing, AddressOf Me.p_OKButton_Handler, True, My.Resources.MmBrainstormAddIn.OK_Button)
        txWrap.Destroy()
        txWrap = Nothing
        Me.txtChallenge.Focus()
    End Sub

    ''' <summary>
    ''' This runs inside clsTransactionWrapper.Execute, started from OK_Button_Click. In predefined
    ''' mode every selected list item becomes a subtopic marked with the question icon.
    ''' </summary>
    Private Sub p_OKButton_Handler(ByVal m_Document As MindManager.Interop.Document)
        Dim i As Integer
        If Me.predefinedvisible = False Then
            AddTopicToMap()
        Else
            Dim topic As MATopic
            MAGetCurrentMap()
            For i = 0 To (Me.lstChallenges.SelectedItems.Count - 1)
                ' Save keeps blank lines as empty items, so they are skipped here instead of being
                ' added as empty topics.
                If "" <> Me.lstChallenges.SelectedItems(i).ToString Then
                    If MAHasSelection() And MAIsTopic(MAGetSelectedTopic()) Then
                        topic = MAAddSubTopic(MAGetSelectedTopic(), Me.lstChallenges.SelectedItems(i).ToString, "")
                    Else
                        topic = MAAddSubTopic(MAGetCentralTopic(), Me.lstChallenges.SelectedItems(i).ToString, "")
                    End If
                    MASetAttr(topic, "Icon", "PreDefined", "Question")
                End If
            Next

            ' Clearing the selection raises SelectedIndexChanged, which disables OK until a new
            ' item is picked.
            Me.lstChallenges.ClearSelected()

        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click, Button2.Click
        Me.Text = My.Resources.MmBrainstormAddIn.frmChallengesTitle
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Dim strTemp, buf As String

        strTemp = ""
        buf = ""

        ' btnCancel and btnSave restore the normal title.
        Me.Text = My.Resources.MmBrainstormAddIn.frmChallengesTitleEdit
        ' Copy every challenge in the challenge list box into the textbox,
        ' one challenge per line, each followed by a carriage return and a line feed.
        For Each buf In Me.lstChallenges.Items
            strTemp = strTemp & buf.ToString & vbCrLf
        Next

        ' Set text in challenges textbox to the challenges list box.
        Me.txtChallengesEdit.Text = strTemp

        Me.pnlChallenges.Hide()
        Me.pnlChallengesEdit.Show()
        ' This must come after the Text assignment above, whose TextChanged handler has just
        ' enabled Save.
        Me.btnSave.Enabled = False
    End Sub

    ''' <summary>
    ''' This keeps predefinedvisible, the Edit button and the OK state in step with the tab the user
    ''' picks.
    ''' </summary>
    Private Sub tabChallenges_Selected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles tabChallenges.Selected
        ' Switch the dialog to match the selected tab
        If (e.TabPageIndex = 0) Then
            Me.SwitchDialog(False)
        ElseIf (e.TabPageIndex = 1) Then
            Me.SwitchDialog(True)
        End If
    End Sub

    Sub SwitchDialog(ByVal predefined As Boolean)
        If (predefined = False) Then
            Me.tabCustomChallenge.Show()
            Me.tabChallenges.SelectedIndex = 0
            Me.btnEdit.Hide()
            Me.txtChallenge.Focus()
            Me.txtChallenge.SelectAll()
            Me.predefinedvisible = False
            MAGetCurrentMap()
            Me.OK_Button.Enabled = ("" <> Me.txtChallenge.Text) And MAIsEditable()

        Else
            Me.tabPredefinedChallenges.Show()
            Me.tabChallenges.SelectedIndex = 1
            Me.btnEdit.Show()
            Me.predefinedvisible = True
            MAGetCurrentMap()
            ' In predefined mode OK needs at least one selected item.
            Me.OK_Button.Enabled = (-1 < Me.lstChallenges.SelectedIndex) And MAIsEditable()
        End If
    End Sub

    Private Sub txtChallenge_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtChallenge.KeyDown
        If (System.Windows.Forms.Keys.Return = e.KeyCode) Then
            ' Enter key pressed. Add a new topic.
            If MAIsEditable() AndAlso "" <> Me.txtChallenge.Text Then
                AddTopicToMap()
            End If
            ' Suppressing the key press stops Enter from adding a line break to the multiline
            ' box, whether or not a topic was added.
            e.SuppressKeyPress = True
        ElseIf (System.Windows.Forms.Keys.Escape = e.KeyCode) Then
            ' Close the window
            Me.mform = Nothing
            ' Hiding directly does not raise FormClosing, so mform is cleared above, as that
            ' handler would clear it.
            Me.Hide()
        ElseIf (e.Shift And System.Windows.Forms.Keys.Tab = e.KeyCode) Then
            ' With only two fields, Tab and Shift+Tab both move focus to the notes box.
            e.SuppressKeyPress = True
            Me.txtNotes.Focus()
        ElseIf (System.Windows.Forms.Keys.Tab = e.KeyCode) Then
            e.SuppressKeyPress = True
            Me.txtNotes.Focus()
        End If
    End Sub

    Private Sub txtNotes_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNotes.KeyDown
        If (e.Control And (System.Windows.Forms.Keys.Return = e.KeyCode)) Then
            Dim pos As Integer = Me.txtNotes.SelectionStart
            Me.txtNotes.Text = Me.txtNotes.Text.Insert(pos, vbCrLf)
            Me.txtNotes.SelectionStart = pos + vbCrLf.Length
            e.SuppressKeyPress = True
        ElseIf (System.Windows.Forms.Keys.Return = e.KeyCode) Then
            ' Enter key pressed. Add a new topic.
            If MAIsEditable() AndAlso "" <> Me.txtChallenge.Text Then
                AddTopicToMap()
            End If
            e.SuppressKeyPress = True
        ElseIf (System.Windows.Forms.Keys.Escape = e.KeyCode) Then
            ' Close the window
            Me.mform = Nothing
            Me.Hide()
        ElseIf (e.Shift And System.Windows.Forms.Keys.Tab = e.KeyCode) Then
            e.SuppressKeyPress = True
            Me.txtChallenge.Focus()
        ElseIf (System.Windows.Forms.Keys.Tab = e.KeyCode) Then
            e.SuppressKeyPress = True
            Me.txtChallenge.Focus()
        End If
    End Sub

    Private Sub lstChallenges_DoubleClick(ByVal sender As Object, _
    ByVal e As EventArgs) Handles lstChallenges.DoubleClick

        Dim msubtopic As MATopic = Nothing

        MAGetCurrentMap()
        If MAIsEditable() Then
            ' This uses SelectedItem, so when several items are selected, a double-click adds only
            ' the first.
            If 0 < Me.lstChallenges.SelectedItems.Count AndAlso "" <> Me.lstChallenges.SelectedItem.ToString Then
                If MAHasSelection() And MAIsTopic(MAGetSelectedTopic()) Then
                    msubtopic = MAAddSubTopic(MAGetSelectedTopic(), Me.lstChallenges.SelectedItem.ToString, "")
                Else
                    msubtopic = MAAddSubTopic(MAGetCentralTopic(), Me.lstChallenges.SelectedItem.ToString, "")
                End If
                ' Mark the topic with the challenge icon.

                MASetAttr(msubtopic, "Icon", "PreDefined", "Question")
            End If
        End If
    End Sub
    Private Sub txtChallenge_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtChallenge.TextChanged
        MAGetCurrentMap()
        Me.OK_Button.Enabled = ("" <> Me.txtChallenge.Text) And MAIsEditable()
    End Sub

    Private Sub lstChallenges_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstChallenges.SelectedIndexChanged
        MAGetCurrentMap()
        Me.OK_Button.Enabled = (-1 < Me.lstChallenges.SelectedIndex) And MAIsEditable()
    End Sub

    ''' <summary>
    ''' Any assignment to Text also raises this, so filling the editor, importing or resetting
    ''' enables Save; btnEdit turns Save off again after filling the box.
    ''' </summary>
    Private Sub txtChallengesEdit_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtChallengesEdit.TextChanged
        ' Allow the save button to be clicked only after text is entered into the text box.
        Me.btnSave.Enabled = True
    End Sub

    Sub SetpredefinedVisible(ByVal status As Boolean)
        ' Set boolean predefinedvisible to True if predefined challenges tab is pinned and
        ' False if predefined challenges tab is not pinned.

        Me.predefinedvisible = status
    End Sub

    Private Sub AddTopicToMap()
        Dim topic As MATopic
        MAGetCurrentMap()
        ' The selected object becomes the parent only if it is a topic; otherwise the challenge
        ' goes under the central topic.
        If MAHasSelection() And MAIsTopic(MAGetSelectedTopic()) Then
            topic = MAAddSubTopic(MAGetSelectedTopic(), Me.txtChallenge.Text, Me.txtNotes.Text)
        Else
            topic = MAAddSubTopic(MAGetCentralTopic(), Me.txtChallenge.Text, Me.txtNotes.Text)
        End If
        MASetAttr(topic, "Icon", "PreDefined", "Question")
        ' Clearing the text makes the next line disable OK until a new challenge is typed.
        Me.txtChallenge.Text = ""
        Me.txtNotes.Text = ""
        Me.OK_Button.Enabled = ("" <> Me.txtChallenge.Text) And MAIsEditable()
        Me.txtChallenge.Focus()
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim myStream As System.IO.Stream = Nothing

        ' Set the filter properties to their default values everytime.
        Me.fdlgImport.Filter = My.Resources.MmBrainstormAddIn.dlgChallengeFilter
        Me.fdlgImport.FilterIndex = 1

        If Me.fdlgImport.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Try
                ' The stream is opened only to check that the chosen file can be read. It is
                ' closed before ChallengesImport opens the file by name, and any failure is shown
                ' with its message.
                myStream = Me.fdlgImport.OpenFile()
                If myStream IsNot Nothing Then
                    ' Just close the stream immediately. 

                    myStream.Close()
                    ChallengesImport(Me.fdlgImport.FileName)
                    Me.txtChallengesEdit.Text = ChallengesGet()
                End If
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(My.Resources.MmBrainstormAddIn.ErrorFileRead & ex.Message)
            End Try
        End If
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        ' Set the filter properties to their default values everytime.
        Me.fdlgExport.Filter = My.Resources.MmBrainstormAddIn.dlgChallengeFilter
        Me.fdlgExport.FilterIndex = 1

        If Me.fdlgExport.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' The edit box is stored first so that unsaved edits are exported too. The list box is
            ' still refilled only by Save.
            ChallengesSet(Me.txtChallengesEdit.Text)
            ChallengesExport(Me.fdlgExport.FileName)
        End If
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        ' Challenges will be reset to the initial challenges list, imported
        ' from the challenges file in the application folder.
        ' This will undo all the changes done to the challenges list by the user.

        If (MsgBoxResult.Ok = MsgBox(My.Resources.MmBrainstormAddIn.dlgConfirm4, MsgBoxStyle.OkCancel, My.Resources.MmBrainstormAddIn.dlgConfirm4Title)) Then
            Dim path As String = System.IO.Path.Combine(My.Resources.MmBrainstormAddIn.fileLocal, My.Resources.MmBrainstormAddIn.fileChallenges)
            path = MAGetAppPath(path)
            ' If the default file is missing, the box is refilled from the challenges already
            ' held. Nothing is written to disk until Save.
            If MAFileExists(path) Then
                ChallengesImport(path)
            End If
            ' Store the initial challenges in the textbox.
            Me.txtChallengesEdit.Text = ChallengesGet()
        End If


    End Sub

    ''' <summary>
    ''' This discards the edit text, and the list box keeps its items.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Change the title of the challenge dialog to be the original title of the dialog.
        Me.Text = My.Resources.MmBrainstormAddIn.frmChallengesTitle
        ' Reset the textbox containing challenges to be empty.
        Me.txtChallengesEdit.Text = ""
        Me.pnlChallenges.Show()
        Me.pnlChallengesEdit.Hide()

    End Sub

    ''' <summary>
    ''' Unlike Load, this keeps blank lines as empty list items. The add handlers skip them, and the
    ''' next Load drops them when it reads the saved file.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim buf() As String
        Dim j As Integer

        ' Break up the string containing the challenges into individual elements in the
        ' array (buf) using line feeds.

        buf = Split(Me.txtChallengesEdit.Text, Chr(10))
        ' Clear the challenge list box before it is refilled with the edited challenges.
        Me.lstChallenges.Items.Clear()

        ' Iterate across each element in the array to remove the carriage return and in doing
        ' so, add the elements without a carriage return to the Listbox.

        For j = 0 To buf.Length - 1
            ' Replacing "\r" in the challenge string. Otherwise, 
            ' the \r is read as a character in the string.
            buf(j) = Replace(buf(j), Chr(13), "")

            ' Unlike in the Load event handler, empty lines are kept here.
            Me.lstChallenges.Items.Add(Trim(buf(j)))
        Next

        ' The store is updated before writing, so the per-user file that Load prefers holds the
        ' edited text.
        ChallengesSet(Me.txtChallengesEdit.Text)

        ChallengesExport(MAGetLocalDataPath(My.Resources.MmBrainstormAddIn.fileChallenges))

        ' Set the textbox containing the challenges to be blank, so that when the user
        ' clicks on the "edit" button again, no duplicate challenges are shown in the
        ' text box.
        Me.txtChallengesEdit.Text = ""

        ' Change the title of the challenge dialog to the original title, i.e. the title observed 
        ' when the dialog is opened at the first instance.
        Me.Text = My.Resources.MmBrainstormAddIn.frmChallengesTitle

        Me.pnlChallenges.Show()
        Me.pnlChallengesEdit.Hide()
    End Sub

End Class
