Public Class frmEditBranches

    Private currentbranchtype As String
    Private currentbranchsetindex As Integer
    Private s_txtBranches As String = ""
    Private i_MainFormSelectedIndex As Integer = -1
    Private mform As MainForm = Nothing

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitializeResources()

    End Sub

    Private Sub InitializeResources()

        OK_Button.Text = My.Resources.MmBrainstormAddIn.ecOK_Button
        Cancel_Button.Text = My.Resources.MmBrainstormAddIn.ecCancel_Button
        lblBranchSet.Text = My.Resources.MmBrainstormAddIn.lblBranchSet
        lblBranches.Text = My.Resources.MmBrainstormAddIn.lblBranches
        btnReset.Text = My.Resources.MmBrainstormAddIn.btnReset
        Me.Text = My.Resources.MmBrainstormAddIn.frmEditBranches
        ttipEditBranches.SetToolTip(Me.Cancel_Button, My.Resources.MmBrainstormAddIn.ttecCancel_Button)
        ttipEditBranches.SetToolTip(Me.OK_Button, My.Resources.MmBrainstormAddIn.ttecOK_Button)
        ttipEditBranches.SetToolTip(Me.btnReset, My.Resources.MmBrainstormAddIn.ttbtnReset)
        ttipEditBranches.SetToolTip(Me.btnCreateSet, My.Resources.MmBrainstormAddIn.ttbtnCreateSet)
        ttipEditBranches.SetToolTip(Me.btnDeleteSet, My.Resources.MmBrainstormAddIn.ttbtnDeleteSet)

    End Sub

    ''' <summary>
    ''' mform is only taken when none is held. i_SelectedIndex must be a valid set index, because it
    ''' is selected directly.
    ''' </summary>
    Public Sub SetMainForm(ByRef mf As MainForm, ByVal btype As String, ByVal i_SelectedIndex As Integer)
        If IsNothing(mform) Then
            mform = mf
        End If
        Me.currentbranchtype = btype
        Me.currentbranchsetindex = i_SelectedIndex
        i_MainFormSelectedIndex = i_SelectedIndex
        Me.SetEditBranches(Me.currentbranchtype)
        Me.lstBranchSet.SelectedIndices.Clear()
        Me.lstBranchSet.SelectedIndices.Add(currentbranchsetindex)
        ' Save starts disabled because nothing has been edited yet.
        Me.OK_Button.Enabled = False
    End Sub

    ''' <summary>
    ''' The instance is kept for reuse, so closing only hides it, through Cancel's prompt and reset
    ''' while a main form is set. mform is cleared so the next SetMainForm call takes the new main
    ''' form.
    ''' </summary>
    Private Sub frmEditBranches_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        e.Cancel = True
        If Not IsNothing(mform) Then
            Me.CancelEditing()
        Else
            Me.Hide()
        End If

    End Sub


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.SaveChanges()
        ' With no selection the main form is given the first set.
        If Me.lstBranchSet.SelectedItems.Count > 0 Then
            mform.SetBranchSets(Me.currentbranchtype, Me.lstBranchSet.SelectedItems(0).Index)
        Else
            mform.SetBranchSets(Me.currentbranchtype, 0)
        End If
        Me.OK_Button.Enabled = False
        mform = Nothing
        Me.Hide()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.CancelEditing()
    End Sub


    Private Sub CancelEditing()

        ' OK_Button.Enabled doubles as the unsaved-changes flag throughout this form.
        If Me.OK_Button.Enabled = True Then
            If MsgBox(My.Resources.MmBrainstormAddIn.dlgConfirm1, MsgBoxStyle.YesNo, My.Resources.MmBrainstormAddIn.dlgConfirm1Title) = MsgBoxResult.Yes Then
                Call BranchesUpdate(Me.currentbranchtype, Me.currentbranchsetindex, Me.txtBranches.Text)
                Call BranchesSave(MAGetLocalDataPath(My.Resources.MmBrainstormAddIn.fileBranchesTemp))
                Me.SaveChanges()
            Else
                ' Declining reloads the personal file, or the shipped default if there is none, so
                ' the in-memory edits are discarded.
                Dim tfile As String

                tfile = MAGetLocalDataPath(My.Resources.MmBrainstormAddIn.fileBranches)
                If MAFileExists(tfile) Then
                    BranchesLoad(tfile)
                Else
                    tfile = System.IO.Path.Combine(My.Resources.MmBrainstormAddIn.fileLocal, My.Resources.MmBrainstormAddIn.fileBranches)
                    tfile = MAGetAppPath(tfile)
                    If MAFileExists(tfile) Then
                        BranchesLoad(tfile)
                    End If
                End If
            End If
        End If
        ' On cancel the main form goes back to the set that was selected when the dialog opened.
        mform.SetBranchSets(Me.currentbranchtype, i_MainFormSelectedIndex)
        Me.OK_Button.Enabled = False
        mform = Nothing
        Me.Hide()

    End Sub

    ''' <summary>
    ''' The temp file holds every edit made so far. It is loaded back into memory first, so the
    ''' personal branch file gets exactly that state.
    ''' </summary>
    Private Sub SaveChanges()

        BranchesLoad(MAGetLocalDataPath(My.Resources.MmBrainstormAddIn.fileBranchesTemp))

        BranchesSave(MAGetLocalDataPath(My.Resources.MmBrainstormAddIn.fileBranches))

    End Sub


    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        If MsgBox(My.Resources.MmBrainstormAddIn.dlgConfirm2, MsgBoxStyle.OkCancel, My.Resources.MmBrainstormAddIn.dlgConfirm2Title) = MsgBoxResult.Ok Then
            Dim tfile As String

            ' The shipped defaults are copied into memory and the temp file only if that file
            ' exists. Save is enabled so they can reach the personal file.
            tfile = System.IO.Path.Combine(My.Resources.MmBrainstormAddIn.fileLocal, My.Resources.MmBrainstormAddIn.fileBranches)
            tfile = MAGetAppPath(tfile)
            If MAFileExists(tfile) Then
                BranchesLoad(tfile)
                BranchesSave(MAGetLocalDataPath(My.Resources.MmBrainstormAddIn.fileBranchesTemp))
            End If
            Me.currentbranchsetindex = 0
            Me.SetEditBranches(Me.currentbranchtype)
            Me.OK_Button.Enabled = True
        End If

    End Sub

    Private Sub btnCreateSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateSet.Click

        Dim newName As String
        Dim j As Integer

        j = Me.lstBranchSet.Items.Count + 1
        newName = My.Resources.MmBrainstormAddIn.newset & " " & j.ToString
        Me.OK_Button.Enabled = True
        ' The new set goes right after the current one. Its name uses count + 1, so with 3 sets it
        ' is named with 4.
        Me.currentbranchsetindex = Me.currentbranchsetindex + 1

        BranchSetCreate(Me.currentbranchtype, Me.currentbranchsetindex, newName, "")

        BranchesSave(MAGetLocalDataPath(My.Resources.MmBrainstormAddIn.fileBranchesTemp))

        Me.SetEditBranches(Me.currentbranchtype)

        Me.lstBranchSet.Items(Me.currentbranchsetindex).Selected = True

    End Sub

    Private Sub lstBranchSet_AfterLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lstBranchSet.AfterLabelEdit
        ' An empty Label means the edit was cancelled or blanked, and the old name is kept.
        If e.Label = "" Then
            Exit Sub
        End If
        Call BranchSetUpdate(Me.currentbranchtype, Me.currentbranchsetindex, e.Label)
        Call BranchesSave(MAGetLocalDataPath(My.Resources.MmBrainstormAddIn.fileBranchesTemp))
        Me.OK_Button.Enabled = True
    End Sub

    Private Sub btnDeleteSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteSet.Click
        ' At least one set must remain. With only one, the user is put into renaming it instead.
        If BranchSetCount(Me.currentbranchtype) > 1 Then
            If Me.lstBranchSet.SelectedItems.Count > 0 Then
                BranchSetDelete(Me.currentbranchtype, Me.lstBranchSet.SelectedItems(0).Index)
                BranchesSave(MAGetLocalDataPath(My.Resources.MmBrainstormAddIn.fileBranchesTemp))
                ' The current index steps back one and stays at 0 or above, so it still points at
                ' an existing set after the delete.
                If Me.currentbranchsetindex > 0 Then
                    Me.currentbranchsetindex = currentbranchsetindex - 1
                End If
                Me.SetEditBranches(Me.currentbranchtype)
                Me.OK_Button.Enabled = True
                Me.lstBranchSet.Items(Me.currentbranchsetindex).Selected = True
            End If

        Else
            'deleting last
            lstBranchSet.Items.Item(0).BeginEdit()

        End If
    End Sub

    Private Sub lstBranchSet_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBranchSet.SelectedIndexChanged
        Dim tstr As String

        ' The text still belongs to the previously selected set. It must be stored under the old
        ' currentbranchsetindex before that index is moved.
        If Me.OK_Button.Enabled = True Then
            Call BranchesUpdate(Me.currentbranchtype, Me.currentbranchsetindex, Me.txtBranches.Text)
            Call BranchesSave(MAGetLocalDataPath(My.Resources.MmBrainstormAddIn.fileBranchesTemp))
        End If
        If Me.lstBranchSet.SelectedItems.Count > 0 Then
            Me.currentbranchsetindex = Me.lstBranchSet.SelectedItems(0).Index
            tstr = BranchesRead(Me.currentbranchtype, Me.currentbranchsetindex)
            s_txtBranches = tstr
            Me.txtBranches.Text = tstr
        End If

        'disable delete button if 1 or no sets (or no selection)
        Me.btnDeleteSet.Enabled = (Me.lstBranchSet.SelectedItems.Count > 0) And (BranchSetCount(Me.currentbranchtype) > 1)

        'disable create button if no selection
        Me.btnCreateSet.Enabled = (Me.lstBranchSet.SelectedItems.Count > 0)

    End Sub

    Private Sub txtBranches_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBranches.Leave
        If Me.OK_Button.Enabled Then
            Call BranchesUpdate(Me.currentbranchtype, Me.currentbranchsetindex, Me.txtBranches.Text)
            Call BranchesSave(MAGetLocalDataPath(My.Resources.MmBrainstormAddIn.fileBranchesTemp))
        End If
    End Sub

    Private Sub txtBranches_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBranches.TextChanged
        If Me.OK_Button.Enabled = False Then
            ' Text loaded by code equals s_txtBranches, so only user typing enables Save.
            If Me.txtBranches.Text <> s_txtBranches Then
                Me.OK_Button.Enabled = True
            End If

        End If
    End Sub

    Public Sub SetEditBranches(ByVal branchtype As String)
        Dim i As Integer = 0
        Dim tstr As String

        Me.currentbranchtype = branchtype

        Me.lstBranchSet.Items.Clear()
        For i = 0 To (BranchSetCount(Me.currentbranchtype) - 1)
            Me.lstBranchSet.Items.Add(BranchSetRead(Me.currentbranchtype, i))
        Next i

        ' s_txtBranches is set before Text so that TextChanged sees no difference and does not
        ' mark the form as changed.
        tstr = BranchesRead(Me.currentbranchtype, Me.currentbranchsetindex)
        s_txtBranches = tstr
        Me.txtBranches.Text = tstr

    End Sub

    Private Sub frmEditBranches_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If (e.KeyData = System.Windows.Forms.Keys.Escape) Then
            Me.CancelEditing()
        End If
    End Sub

    Private Sub frmEditBranches_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' force form to screen center
        p_CentreForm(Me)
    End Sub

End Class
