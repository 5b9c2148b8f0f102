Public Class frmEnterIdeas

    Private mform As MainForm
    Private ctrlpressed As Boolean = False

    Public Sub New()
        InitializeComponent()
        InitializeResources()
    End Sub

    Private Sub InitializeResources()
        OK_Button.Text = My.Resources.MmBrainstormAddIn.OK_Button
        Cancel_Button.Text = My.Resources.MmBrainstormAddIn.Cancel_Button
        lblNotes.Text = My.Resources.MmBrainstormAddIn.lblNotes
        txtIdea.Text = My.Resources.MmBrainstormAddIn.txtIdea
        lblIdea.Text = My.Resources.MmBrainstormAddIn.lblIdea
        Me.Text = My.Resources.MmBrainstormAddIn.frmEnterIdeasTitle

        ttipEnterIdeas.SetToolTip(Cancel_Button, My.Resources.MmBrainstormAddIn.ttCancel_Button)
        ttipEnterIdeas.SetToolTip(OK_Button, My.Resources.MmBrainstormAddIn.ttOK_Button)
    End Sub


    Public Sub SetMainForm(ByVal mf As MainForm)

        mform = mf
        ' Clears any leftover command when the form is attached.
        UtilSetCommand("")
        MAGetCurrentMap()
        ' OK is enabled only when there is idea text and the current map is editable.
        OK_Button.Enabled = (txtIdea.Text <> "") And (MAIsEditable())
    End Sub


    Private Sub frmEnterIdeas_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'Allows us to hide the form but still remember its size for next time
        e.Cancel = True
        ' The form is only hidden, so SetMainForm must be called again before any command path
        ' uses mform.
        mform = Nothing
        Me.Hide()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        p_AddTopicToMap()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub txtIdea_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtIdea.KeyDown

        If e.KeyCode = Keys.Enter Then 'Press Enter to insert topic
            If MAIsEditable() AndAlso txtIdea.Text <> "" Then
                p_AddTopicToMap()
            End If
            ' Suppressing the key keeps Enter from adding a line to the field, whether or not a
            ' topic was added.
            e.SuppressKeyPress = True

        ElseIf e.KeyCode = Keys.Escape Then 'Press Escape to un-display
            mform = Nothing
            Me.Hide()

        ElseIf e.Shift And e.KeyCode = Keys.Tab Then 'Press Shift+Tab to get to the Notes field
            e.SuppressKeyPress = True
            txtNotes.Focus()

        ElseIf e.KeyCode = Keys.Tab Then 'Press Tab to get to the Notes field
            e.SuppressKeyPress = True
            txtNotes.Focus()

        ElseIf e.Control And e.Shift And e.KeyCode = Keys.F Then 'Press Ctrl+Shift+F to show the Add Card form
            ' The command is cleared again after running so a later add does not pick it up.
            mdlUtil.UtilSetCommand("addcard")
            mform.docommand()
            mdlUtil.UtilSetCommand("")
        End If

    End Sub

    Private Sub txtNotes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNotes.KeyDown

        If e.Control And e.KeyCode = Keys.Enter Then 'Press Ctrl+Enter to insert a carriage return
            txtNotes.SelectedText = vbCrLf
            e.SuppressKeyPress = True

        ElseIf e.KeyCode = Keys.Enter Then 'Press Enter to insert topic
            If MAIsEditable() AndAlso txtIdea.Text <> "" Then
                p_AddTopicToMap()
            End If
            e.SuppressKeyPress = True

        ElseIf e.KeyCode = Keys.Escape Then 'Press Escape to un-display
            mform = Nothing
            Me.Hide()

        ElseIf e.Shift And e.KeyCode = Keys.Tab Then 'Press Shift+Tab to get to the Idea field
            e.SuppressKeyPress = True
            txtIdea.Focus()

        ElseIf e.KeyCode = Keys.Tab Then 'Press Tab to get to the Idea field
            e.SuppressKeyPress = True
            txtIdea.Focus()
        End If

    End Sub

    Private Sub txtIdea_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIdea.TextChanged
        ' Refreshes the current map first so the editable check below reflects the map now open.
        MAGetCurrentMap()
        ' Masks only once the text is exactly "&&&"; the mask stays on until an add clears it.
        If txtIdea.Text = "&&&" Then txtIdea.PasswordChar = "*"
        OK_Button.Enabled = (txtIdea.Text <> "") And (MAIsEditable())
    End Sub

    Private Sub p_AddTopicToMap()
        Dim l_TransWrap As New clsTransactionWrapper("p_AddTopicToMap")
        l_TransWrap.Execute(Nothing, AddressOf p_AddTopicToMap_Handler, True, My.Resources.MmBrainstormAddIn.OK_Button)
        l_TransWrap.Destroy()
        l_TransWrap = Nothing
    End Sub

    Private Sub p_AddTopicToMap_Handler(ByVal m_Document As MindManager.Interop.Document)
        AddTopicToMap()
    End Sub

    '############################################################################
    'This is the meat. Adds a topic to MindManager.
    '############################################################################
    Private Sub AddTopicToMap()
        Dim mTopic As MATopic

        'Is this is a command? Commands are prefixed with &&&
        If Strings.Left(txtIdea.Text, 3) = "&&&" Then 'This is a command
            ' Strips the 3-character prefix, e.g. "&&&abc" has length 6, so the right 3 characters
            ' "abc" become the command.
            UtilSetCommand(Strings.Right(txtIdea.Text, Len(txtIdea.Text) - 3))
            mform.docommand()

        Else 'This is the fun bit! Actually slotting stuff into a MindManager map
            MAGetCurrentMap()

            ' A selection that is not a topic falls back to the central topic.
            If MAHasSelection() And MAIsTopic(MAGetSelectedTopic) Then
                mTopic = MAAddSubTopic(MAGetSelectedTopic, txtIdea.Text, txtNotes.Text)
            Else
                mTopic = MAAddSubTopic(MAGetCentralTopic, txtIdea.Text, txtNotes.Text)
            End If

            MASetAttr(mTopic, "Icon", "PreDefined", "Bulb")
        End If

        ' Resets the command, both fields and the mask after each entry, command or not, ready for
        ' the next idea.
        UtilSetCommand("")
        txtIdea.Text = ""
        txtNotes.Text = ""
        txtIdea.PasswordChar = ""
        OK_Button.Enabled = (txtIdea.Text <> "") And (MAIsEditable())
        txtIdea.Focus()

    End Sub

    Private Sub frmEnterIdeas_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        p_CentreForm(Me)
    End Sub

End Class
