' Drives the add-in's main panel: it loads the card deck and branch sets at start-up, switches
' between three work modes, and shows inspiration and challenge cards either embedded in this form
' or in the detachable dlgCard window. Almost every visual change is applied twice, once to this
' form's controls and once to the same-named controls on dlgCard, so both views stay alike. Shared
' state is kept in the public flags currentcardtype, currentcardmode, backvisible and infovisible,
' which the card, mode and hover routines all read and set. Changes to the open map go through
' clsTransactionWrapper handlers, and ResetForm must run (via Load or the first Paint) before
' cards are shown.
Imports Elnerex.MindManager.Interop
Imports System.Windows.Forms
Imports System.IO

''' <summary>
''' The form owns one instance of each helper dialog for its whole lifetime, so reopening a dialog
''' reuses its earlier state rather than creating a new window.
''' </summary>
Public Class MainForm

    ' Class declarations
    Dim dlgChallenges As New frmChallenges
    Dim dlgEnterIdeas As New frmEnterIdeas
    ''' <summary>
    ''' dlgCard receives this form in its constructor; most card routines below mirror their changes
    ''' onto its controls.
    ''' </summary>
    Dim dlgCard As New frmCard(Me)
    Dim dlgEditBranches As New frmEditBranches

    Dim currentcard As Card = Nothing
    ''' <summary>
    ''' Set once pnlCard_Paint has loaded the navigation button images, so later paints skip
    ''' reloading the files.
    ''' </summary>
    Dim cardbuttonimagesloaded As Boolean = False
    ''' <summary>
    ''' Set once pnlCategorizeNRefine_Paint has loaded the edit button image, for the same reason.
    ''' </summary>
    Dim editimagesloaded As Boolean = False
    ''' <summary>
    ''' "Image" is the card type restored after every deck load and by MFormInit.
    ''' </summary>
    Dim defaultcardtype As String = "Image"

    ''' <summary>
    ''' One of "Regular", "Image" or "Word"; DrawCard picks which card controls to show from this
    ''' value, and any other value leads to the card-type error message.
    ''' </summary>
    Public currentcardtype As String = defaultcardtype
    ''' <summary>
    ''' Either "Challenge" (mode 1) or "Ideas" (mode 2); SetCardType uses it to decide what combo
    ''' index 0 means.
    ''' </summary>
    Public currentcardmode As String = "Challenge"
    ''' <summary>
    ''' True while the card back image is shown. Right-click menus disable edit and delete, left
    ''' clicks do not flip, and hover images are not changed while it is True.
    ''' </summary>
    Public backvisible As Boolean = True
    Public isnewcard As Boolean
    ''' <summary>
    ''' Becomes True at the end of MFormInit; MainForm_Paint checks it so the data files are read
    ''' even if Load did not run first.
    ''' </summary>
    Public xmlread As Boolean = False
    ''' <summary>
    ''' True while the back text of the current card is displayed; FlipCard toggles on it.
    ''' </summary>
    Public infovisible As Boolean = False

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitializeResources()
    End Sub

    ''' <summary>
    ''' Fills every caption, menu entry, dialog title and tooltip from the localized resources.
    ''' Buttons that change the map are disabled while f_IsExpiredTrial reports True. The favorite
    ''' and info buttons get their images from files resolved by MAGetImagePath, not from embedded
    ''' resources.
    ''' </summary>
    Private Sub InitializeResources()

        ' This method is intended to help you with localization.
        btnDefineChallenge.Text = My.Resources.MmBrainstormAddIn.btnDefineChallenge
        btnGenerateIdeas.Text = My.Resources.MmBrainstormAddIn.btnGenerateIdeas
        btnCategorizeNRefine.Text = My.Resources.MmBrainstormAddIn.btnCategorizeNRefine
        btnEnterIdeas.Text = My.Resources.MmBrainstormAddIn.btnEnterIdeas
        ' Each map-changing button calls f_IsExpiredTrial again rather than caching the result
        ' once.
        btnEnterIdeas.Enabled = Not f_IsExpiredTrial()
        btnFocusOnSelectedChallenge.Text = My.Resources.MmBrainstormAddIn.btnFocusOnSelectedChallenge
        btnFocusOnSelectedChallenge.Enabled = Not f_IsExpiredTrial()
        btnPredefinedChallenges.Text = My.Resources.MmBrainstormAddIn.btnPredefinedChallenges
        btnPredefinedChallenges.Enabled = Not f_IsExpiredTrial()
        btnCustomChallenges.Text = My.Resources.MmBrainstormAddIn.btnCustomChallenges
        btnCustomChallenges.Enabled = Not f_IsExpiredTrial()
        lblAddRefinement.Text = My.Resources.MmBrainstormAddIn.lblAddRefinement
        lblAddRefinement.Hide()
        btnAddRefinement.Text = My.Resources.MmBrainstormAddIn.btnAddRefinement
        btnAddRefinement.Enabled = Not f_IsExpiredTrial()
        lblAddRefinementHeader.Text = My.Resources.MmBrainstormAddIn.lblAddRefinementHeader
        lblAddCategorization.Text = My.Resources.MmBrainstormAddIn.lblAddCategorization
        lblAddCategorization.Hide()
        btnAddCategorization.Text = My.Resources.MmBrainstormAddIn.btnAddCategorization
        btnAddCategorization.Enabled = Not f_IsExpiredTrial()
        lblAddCategorizationHeader.Text = My.Resources.MmBrainstormAddIn.lblAddCategorizationHeader
        lblInspirationCardHeader.Text = My.Resources.MmBrainstormAddIn.lblInspirationCardHeader
        lblChallengeCardHeader.Text = My.Resources.MmBrainstormAddIn.lblChallengeCardHeader
        EditCardToolStripMenuItem.Text = My.Resources.MmBrainstormAddIn.EditCardToolStripMenuItem
        DeleteCardToolStripMenuItem.Text = My.Resources.MmBrainstormAddIn.DeleteCardToolStripMenuItem
        NewCardToolStripMenuItem.Text = My.Resources.MmBrainstormAddIn.NewCardToolStripMenuItem
        SaveCardDeckToolStripMenuItem.Text = My.Resources.MmBrainstormAddIn.SaveCardDeckToolStripMenuItem
        LoadCardDeckToolStripMenuItem.Text = My.Resources.MmBrainstormAddIn.LoadCardDeckToolStripMenuItem
        fdlgLoadCards.Title = My.Resources.MmBrainstormAddIn.fdlgLoadCards
        fdlgSaveCards.Title = My.Resources.MmBrainstormAddIn.fdlgSaveCards

        Dim fpath As String

        ' Image.FromFile keeps the file open for as long as the image exists, so the resolved
        ' image files must be present and readable at start-up.
        fpath = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageFavOff)
        btnFavorite.BackgroundImage = System.Drawing.Image.FromFile(fpath)
        fpath = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageInfo)
        btnInfo.BackgroundImage = System.Drawing.Image.FromFile(fpath)

        ttipMainForm.SetToolTip(Me.btnCustomChallenges, My.Resources.MmBrainstormAddIn.ttbtnCustomChallenges)
        ttipMainForm.SetToolTip(Me.btnPredefinedChallenges, My.Resources.MmBrainstormAddIn.ttbtnPredefinedChallenges)
        ttipMainForm.SetToolTip(Me.btnFocusOnSelectedChallenge, My.Resources.MmBrainstormAddIn.ttbtnFocusOnSelectedChallenge)
        ttipMainForm.SetToolTip(Me.btnDetach, My.Resources.MmBrainstormAddIn.ttbtnDetach2)
        ttipMainForm.SetToolTip(Me.cboCardType, My.Resources.MmBrainstormAddIn.ttcboCardType)
        ttipMainForm.SetToolTip(Me.btnEnterIdeas, My.Resources.MmBrainstormAddIn.ttbtnEnterIdeas)
        ttipMainForm.SetToolTip(Me.cboAddCategorization, My.Resources.MmBrainstormAddIn.ttcboAddCategorization)
        ttipMainForm.SetToolTip(Me.btnEditCategorization, My.Resources.MmBrainstormAddIn.ttbtnEditCategorization)
        ttipMainForm.SetToolTip(Me.btnAddCategorization, My.Resources.MmBrainstormAddIn.ttbtnAddCategorization)
        ttipMainForm.SetToolTip(Me.cboAddRefinement, My.Resources.MmBrainstormAddIn.ttcboAddRefinement)
        ttipMainForm.SetToolTip(Me.btnEditRefinement, My.Resources.MmBrainstormAddIn.ttbtnEditRefinement)
        ttipMainForm.SetToolTip(Me.btnAddRefinement, My.Resources.MmBrainstormAddIn.ttbtnAddRefinement)
        ttipMainForm.SetToolTip(Me.btnPrevious, My.Resources.MmBrainstormAddIn.ttbtnPrevious)
        ttipMainForm.SetToolTip(Me.btnNext, My.Resources.MmBrainstormAddIn.ttbtnNext)
        ttipMainForm.SetToolTip(Me.btnFavorite, My.Resources.MmBrainstormAddIn.ttbtnFavorite)
        ttipMainForm.SetToolTip(Me.btnInfo, My.Resources.MmBrainstormAddIn.ttbtnInfo)
        ttipMainForm.SetToolTip(Me.btnNextFavorite, My.Resources.MmBrainstormAddIn.ttbtnNextFavorite)
        ttipMainForm.SetToolTip(Me.btnPreviousFavorite, My.Resources.MmBrainstormAddIn.ttbtnPreviousFavorite)

    End Sub

    ''' <summary>
    ''' Load runs the full reset, which reads data files and sets mode 1 before the form is first
    ''' shown.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ResetForm()

    End Sub

    ''' <summary>
    ''' Reads the card deck, then the branch sets, each first from the user's local data path and,
    ''' if that file is missing, from the default copy under the fileLocal folder of the application
    ''' path. If neither copy exists, nothing is loaded and the method carries on. Afterwards it
    ''' selects Image cards in Challenge mode, switches to mode 1, marks xmlread and seeds VB's
    ''' random generator.
    ''' </summary>
    Public Sub MFormInit()

        Dim fpath As String

        'read cards
        fpath = MAGetLocalDataPath(My.Resources.MmBrainstormAddIn.fileCards)
        If MAFileExists(fpath) Then
            DeckLoad(fpath)
        Else
            fpath = Path.Combine(My.Resources.MmBrainstormAddIn.fileLocal, My.Resources.MmBrainstormAddIn.fileCards)
            fpath = MAGetAppPath(fpath)
            If MAFileExists(fpath) Then
                DeckLoad(fpath)
            End If
        End If
        ' The deck must be loaded before CardSelect, which picks cards of the given type and mode.
        currentcardtype = defaultcardtype
        currentcardmode = "Challenge"
        CardSelect(currentcardtype, currentcardmode)

        'read branches
        fpath = MAGetLocalDataPath(My.Resources.MmBrainstormAddIn.fileBranches)
        If MAFileExists(fpath) Then
            BranchesLoad(fpath)
        Else
            fpath = Path.Combine(My.Resources.MmBrainstormAddIn.fileLocal, My.Resources.MmBrainstormAddIn.fileBranches)
            fpath = MAGetAppPath(fpath)
            If MAFileExists(fpath) Then
                BranchesLoad(fpath)
            End If
        End If
        ' Set before SetMode so that a Paint raised while the mode panels change does not call
        ' ResetForm again.
        xmlread = True
        SetMode(1)

        ' Randomize seeds the VB Rnd generator from the system timer.
        Randomize()

    End Sub

    ''' <summary>
    ''' Full reinitialisation: reloads data through MFormInit, shows the first branch set of each
    ''' kind, rebuilds the card-type combo, and leaves the card face down with the favorite
    ''' navigation shown only when favorites exist.
    ''' </summary>
    Public Sub ResetForm()

        MFormInit()

        ' Index 0 chooses the first branch set and also fills its branch list; with no sets
        ' defined the combo and list stay empty.
        SetBranchSets("categorization", 0)
        SetBranchSets("refinement", 0)

        cboCardType.Enabled = False
        cboCardType.Items.Clear()
        cboCardType.Items.Add(My.Resources.MmBrainstormAddIn.cboCardTypeItem0)
        cboCardType.Items.Add(My.Resources.MmBrainstormAddIn.cboCardTypeItem1)
        cboCardType.Items.Add(My.Resources.MmBrainstormAddIn.cboCardTypeItem2)
        ' Setting Text to the first item can select index 0, which raises SelectedIndexChanged and
        ' runs SetCardType before the combo is enabled again.
        cboCardType.Text = My.Resources.MmBrainstormAddIn.cboCardTypeItem0
        cboCardType.Enabled = True

        ' ANDing with False makes this False whatever the trial state, so the focus button starts
        ' disabled until a browser-selection event enables it.
        btnFocusOnSelectedChallenge.Enabled = Not f_IsExpiredTrial() And False

        ' CardhideAll, reached through SetMode in MFormInit, has hidden these buttons; they are
        ' shown again here only when at least one favorite exists.
        If HasFavorites() Then
            btnNextFavorite.Show()
            btnPreviousFavorite.Show()
            dlgCard.btnNextFavorite.Show()
            dlgCard.btnPreviousFavorite.Show()
        Else
            btnNextFavorite.Hide()
            btnPreviousFavorite.Hide()
            dlgCard.btnNextFavorite.Hide()
            dlgCard.btnPreviousFavorite.Hide()
        End If

        ' The card starts face down in both views; HoverInformation(False) then does nothing
        ' because backvisible is still True from CardhideAll.
        pnlCardVisual.BackgroundImage = System.Drawing.Image.FromFile(MAGetImagePath(My.Resources.MmBrainstormAddIn.imageCardBackS))
        dlgCard.SetBackImage("cardback")
        HoverInformation(False)

        backvisible = True

    End Sub

#Region "Mode buttons"

    ''' <summary>
    ''' The three mode buttons only pass a mode number; SetMode does the panel and card switching.
    ''' </summary>
    Private Sub btnDefineChallenge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefineChallenge.Click

        SetMode(1)

    End Sub

    Private Sub btnGenerateIdeas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerateIdeas.Click

        SetMode(2)

    End Sub

    Private Sub btnCategorizeNRefine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCategorizeNRefine.Click

        SetMode(3)

    End Sub


#End Region


#Region "Challenge buttons"

    ''' <summary>
    ''' When the challenges dialog is hidden, it is set up in custom view, centred and shown owned
    ''' by this form with the text selected and focused. When it is already open, only its view is
    ''' switched, using False for custom.
    ''' </summary>
    Private Sub btnCustomChallenges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomChallenges.Click

        If dlgChallenges.Visible = False Then
            dlgChallenges.SetMainForm(Me, "custom")
            p_CentreForm(dlgChallenges)
            dlgChallenges.Show(Me)
            dlgChallenges.txtChallenge.SelectAll()
            dlgChallenges.txtChallenge.Focus()
        Else
            dlgChallenges.SwitchDialog(False)
        End If

    End Sub

    ''' <summary>
    ''' Same as the custom handler but starts in predefined view and passes True to SwitchDialog.
    ''' The text box is selected but not focused here.
    ''' </summary>
    Private Sub btnPredefinedChallenges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPredefinedChallenges.Click

        If dlgChallenges.Visible = False Then
            dlgChallenges.SetMainForm(Me, "predefined")
            p_CentreForm(dlgChallenges)
            dlgChallenges.Show(Me)
            dlgChallenges.txtChallenge.SelectAll()
        Else
            dlgChallenges.SwitchDialog(True)
        End If

    End Sub


    ''' <summary>
    ''' Acts only when the current map has a selected topic and can be edited. The change runs
    ''' inside a clsTransactionWrapper labelled with the button's caption, and the wrapper is
    ''' destroyed straight after Execute returns.
    ''' </summary>
    Private Sub btnFocusOnSelectedChallenge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFocusOnSelectedChallenge.Click

        MAGetCurrentMap()
        If MAHasSelection() And MAIsEditable() Then
            Dim txWrap As clsTransactionWrapper = New clsTransactionWrapper("btnFocusOnSelectedChallenge_Click")
            txWrap.Execute(Nothing, New clsTransactionWrapper.TransactionHandler(AddressOf p_btnFocusOnSelectedChallenge_Click_Handler), True, My.Resources.MmBrainstormAddIn.btnFocusOnSelectedChallenge)
            txWrap.Destroy()
            txWrap = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Transaction handler: marks the selected topic as the challenge. The Document argument is not
    ''' used; the topic comes from MAGetSelectedTopic.
    ''' </summary>
    Private Sub p_btnFocusOnSelectedChallenge_Click_Handler(ByVal m_Document As Document)

        MAMarkTopic(MAGetSelectedTopic())

    End Sub

    ''' <summary>
    ''' Opens the challenges dialog in custom view for callers outside this form, refreshing the
    ''' current map first; unlike the button handler it neither checks visibility nor sets focus.
    ''' </summary>
    Public Sub dlgChallengeShow()

        MAGetCurrentMap()
        dlgChallenges.SetMainForm(Me, "custom")
        p_CentreForm(dlgChallenges)
        dlgChallenges.Show(Me)
        dlgChallenges.txtChallenge.SelectAll()

    End Sub
#End Region

#Region "Inspiration buttons"

    ''' <summary>
    ''' Opens the idea entry dialog only when it is hidden; a second click while it is open does
    ''' nothing.
    ''' </summary>
    Private Sub btnEnterIdeas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnterIdeas.Click

        If dlgEnterIdeas.Visible = False Then
            dlgEnterIdeas.SetMainForm(Me)
            p_CentreForm(dlgEnterIdeas)
            dlgEnterIdeas.Show(Me)
            dlgEnterIdeas.txtIdea.SelectAll()
            dlgEnterIdeas.txtIdea.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Moves the card into the floating dlgCard window and hides the embedded card panel, so only
    ''' one card view is visible at a time.
    ''' </summary>
    Private Sub btnDetach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetach.Click

        dlgCard.Show(Me)
        pnlCard.Hide()
        dlgCard.cardSetMainForm(Me)

    End Sub

    ''' <summary>
    ''' Reverses btnDetach_Click. The embedded card comes back only when the Categorize &amp; Refine
    ''' panel is not visible, because mode 3 shows no card.
    ''' </summary>
    Public Sub attachCard()

        If Not pnlCategorizeNRefine.Visible Then pnlCard.Show()
        dlgCard.Hide()

    End Sub

    ''' <summary>
    ''' The selection is mirrored into dlgCard's combo by text before SetCardType applies the index.
    ''' </summary>
    Private Sub cboCardType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCardType.SelectedIndexChanged

        Dim cardtype As Integer

        cardtype = cboCardType.SelectedIndex
        dlgCard.cboCardType.Text = cboCardType.Text
        SetCardType(cardtype)

    End Sub

    ''' <summary>
    ''' Maps a combo index to a card type. In Challenge mode index 0 means "Image", otherwise
    ''' "Regular"; 1 is "Image" and 2 is "Word". Any other index, such as -1 when nothing is
    ''' selected, shows an error and keeps the previous type, yet CardSelect still runs. The card is
    ''' then turned face down, with favorite navigation shown only when favorites exist.
    ''' </summary>
    Sub SetCardType(ByVal cardtype As Integer)

        If cardtype = 0 And currentcardmode = "Challenge" Then
            currentcardtype = "Image"
        ElseIf cardtype = 0 Then
            currentcardtype = "Regular"
        ElseIf cardtype = 1 Then
            currentcardtype = "Image"
        ElseIf cardtype = 2 Then
            currentcardtype = "Word"
        Else
            MsgBox(My.Resources.MmBrainstormAddIn.errorCardType)
        End If
        CardSelect(currentcardtype, currentcardmode)

        ' Image cards get a blue small prompt and Word cards a grey one; Regular cards keep
        ' whatever colour was set before.
        If currentcardtype = "Image" Then
            txtPromptSmall.ForeColor = System.Drawing.Color.FromArgb(0, 102, 153)
            dlgCard.txtPromptSmall.ForeColor = System.Drawing.Color.FromArgb(0, 102, 153)
        ElseIf currentcardtype = "Word" Then
            txtPromptSmall.ForeColor = System.Drawing.Color.FromArgb(153, 153, 153)
            dlgCard.txtPromptSmall.ForeColor = System.Drawing.Color.FromArgb(153, 153, 153)
        End If

        ' CardhideAll hides the favorite buttons, so the HasFavorites block after it must come
        ' later to show them again.
        CardhideAll()
        If HasFavorites() Then
            btnNextFavorite.Show()
            btnPreviousFavorite.Show()
            dlgCard.btnNextFavorite.Show()
            dlgCard.btnPreviousFavorite.Show()
        Else
            btnNextFavorite.Hide()
            btnPreviousFavorite.Hide()
            dlgCard.btnNextFavorite.Hide()
            dlgCard.btnPreviousFavorite.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Carries out the command string returned by UtilGetCommand: "empty" clears the deck,
    ''' "getcard" copies the card face to the clipboard as a bitmap, "addcard" adds that bitmap as a
    ''' topic under the map's central topic, and "loadexcel" loads a text deck chosen in a file
    ''' dialog. Any other string does nothing.
    ''' </summary>
    Public Sub docommand()

        Dim bmpcard As Bitmap
        Dim bmplk As Bitmap

        If UtilGetCommand() = "empty" Then
            DeckClear()
            MsgBox(My.Resources.MmBrainstormAddIn.cardClear)
        ElseIf UtilGetCommand() = "getcard" Then
            ' The bitmap is sized to the card panel and disposed on both paths, even when the card
            ' is hidden and nothing is drawn.
            bmpcard = New Bitmap(pnlCardVisual.Width, pnlCardVisual.Height)
            If pnlCardVisual.Visible Then
                pnlCardVisual.DrawToBitmap(bmpcard, New Rectangle(0, 0, pnlCardVisual.Width, pnlCardVisual.Height))
                bitmap2clipboard(bmpcard)
            Else
                MsgBox("card not visible")
            End If
            bmpcard.Dispose()
        ElseIf UtilGetCommand() = "addcard" Then
            bmplk = New Bitmap(pnlCardVisual.Width, pnlCardVisual.Height)
            If pnlCardVisual.Visible Then
                pnlCardVisual.DrawToBitmap(bmplk, New Rectangle(0, 0, pnlCardVisual.Width, pnlCardVisual.Height))
                MAAddBitmapTopic(MAGetCentralTopic(), bmplk)
            Else
                MsgBox("card not visible")
            End If
            bmplk.Dispose()
        ElseIf UtilGetCommand() = "loadexcel" Then
            Dim fStream As System.IO.Stream = Nothing
            fdlgLoadCards.Filter = My.Resources.MmBrainstormAddIn.fdlgSaveCardsFilter
            fdlgLoadCards.FilterIndex = 1
            If fdlgLoadCards.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Try
                    ' The file is opened and closed at once only to check that it can be read;
                    ' DeckLoadTxt then reads it by name. Any exception is reported with the
                    ' file-read message. Unlike LoadCardDeck, this branch does not set
                    ' deckchanged.
                    fStream = fdlgLoadCards.OpenFile()
                    If Not (fStream Is Nothing) Then
                        [fStream].Close()
                        DeckLoadTxt(fdlgLoadCards.FileName)
                        currentcardtype = defaultcardtype
                        currentcardmode = "Challenge"
                        CardSelect(currentcardtype, currentcardmode)
                        SetMode(1)
                        MsgBox(My.Resources.MmBrainstormAddIn.dlgConfirm6, MsgBoxStyle.Information, My.Resources.MmBrainstormAddIn.dlgConfirm6Title)
                    End If
                Catch Ex As Exception
                    MessageBox.Show(My.Resources.MmBrainstormAddIn.ErrorFileRead + Ex.Message)
                End Try

            End If
        End If
    End Sub

    ''' <summary>
    ''' Like btnEnterIdeas_Click but without the visibility check, the centring or setting focus,
    ''' and it refreshes the current map first.
    ''' </summary>
    Public Sub dlgEnterIdeasShow()

        MAGetCurrentMap()
        dlgEnterIdeas.SetMainForm(Me)
        dlgEnterIdeas.Show(Me)
        dlgEnterIdeas.txtIdea.SelectAll()

    End Sub


#End Region

#Region "Categorize buttons"

    ''' <summary>
    ''' Runs btnAddCategorization_Handler inside a transaction labelled with the button caption and
    ''' destroys the wrapper afterwards.
    ''' </summary>
    Private Sub btnAddCategorization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddCategorization.Click

        Dim txWrap As clsTransactionWrapper = New clsTransactionWrapper("p_AddTopicToMap")
        txWrap.Execute(Nothing, New clsTransactionWrapper.TransactionHandler(AddressOf btnAddCategorization_Handler), True, My.Resources.MmBrainstormAddIn.btnAddCategorization)
        txWrap.Destroy()
        txWrap = Nothing

    End Sub

    ''' <summary>
    ''' Adds a topic named after the chosen categorization set under the selected topic, or under
    ''' the central topic when nothing is selected. Each line of the branch list then becomes a
    ''' child of that new topic, in list order, through MAAddUniqueTopic.
    ''' </summary>
    Private Sub btnAddCategorization_Handler(ByVal m_Document As Document)

        Dim i As Integer
        Dim rootTopic As mdlMapAPI.MATopic

        MAGetCurrentMap()
        If MAHasSelection() Then
            rootTopic = MAAddUniqueTopic(MAGetSelectedTopic(), cboAddCategorization.Text, "")
        Else
            rootTopic = MAAddUniqueTopic(MAGetCentralTopic(), cboAddCategorization.Text, "")
        End If

        For i = 0 To lstAddCategorization.Items.Count - 1
            MAAddUniqueTopic(rootTopic, lstAddCategorization.Items(i).ToString(), "")
        Next

    End Sub

    ''' <summary>
    ''' Same transaction pattern as the categorization button, running btnAddRefinement_Handler.
    ''' </summary>
    Private Sub btnAddRefinement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddRefinement.Click

        Dim txWrap As clsTransactionWrapper = New clsTransactionWrapper("p_AddTopicToMap")
        txWrap.Execute(Nothing, New clsTransactionWrapper.TransactionHandler(AddressOf btnAddRefinement_Handler), True, My.Resources.MmBrainstormAddIn.btnAddRefinement)
        txWrap.Destroy()
        txWrap = Nothing

    End Sub

    ''' <summary>
    ''' Without a selection nothing is added. Otherwise every branch-list line is added as a
    ''' subtopic of each selected topic; for example 2 selected topics and 3 lines give 6 new
    ''' subtopics.
    ''' </summary>
    Private Sub btnAddRefinement_Handler(ByVal m_Document As Document)

        Dim i As Integer = 0

        Dim TopicArr(1) As mdlMapAPI.MATopic
        Dim RefinedTopic As mdlMapAPI.MATopic

        MAGetCurrentMap()
        If MAHasSelection() Then

            ' TopicArr is passed in with two slots and filled by MAGetSelectedTopics; the For Each
            ' loop visits every element the array holds after that call.
            MAGetSelectedTopics(TopicArr)

            For Each RefinedTopic In TopicArr
                For i = 0 To lstAddRefinement.Items.Count - 1
                    MAAddSubTopic(RefinedTopic, lstAddRefinement.Items(i).ToString(), "")
                Next
            Next

        End If

    End Sub

    ''' <summary>
    ''' When the branch editor is hidden, it opens on the categorization sets at the combo's current
    ''' index; when it is already open, it only switches to categorization.
    ''' </summary>
    Private Sub btnEditCategorization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditCategorization.Click

        If dlgEditBranches.Visible = False Then
            dlgEditBranches.SetMainForm(Me, "categorization", cboAddCategorization.SelectedIndex)
            dlgEditBranches.Show(Me)
        Else
            dlgEditBranches.SetEditBranches("categorization")
        End If

    End Sub

    ''' <summary>
    ''' Same as the categorization editor button but for the refinement sets.
    ''' </summary>
    Private Sub btnEditRefinement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditRefinement.Click

        If dlgEditBranches.Visible = False Then
            dlgEditBranches.SetMainForm(Me, "refinement", cboAddRefinement.SelectedIndex)
            dlgEditBranches.Show(Me)
        Else
            dlgEditBranches.SetEditBranches("refinement")
        End If

    End Sub

    ''' <summary>
    ''' Reloads the list box whenever another branch set is chosen; an index of -1 is passed
    ''' straight to SetBranchList.
    ''' </summary>
    Private Sub cboAddCategorization_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAddCategorization.SelectedIndexChanged

        SetBranchList("categorization", cboAddCategorization.SelectedIndex)

    End Sub

    Private Sub cboAddRefinement_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAddRefinement.SelectedIndexChanged

        SetBranchList("refinement", cboAddRefinement.SelectedIndex)

    End Sub


    ''' <summary>
    ''' Refills the combo of the given branch type with every set name from BranchSetRead. When the
    ''' loop reaches idx, it shows that set's name and loads its branches into the list. If idx is
    ''' not below BranchSetCount, no name is preselected and the list box keeps its previous items.
    ''' Any other branchtype string only runs the loop without changing a control.
    ''' </summary>
    Sub SetBranchSets(ByVal branchtype As String, Optional ByVal idx As Integer = 0)

        Dim i As Integer = 0

        If branchtype = "categorization" Then
            cboAddCategorization.Items.Clear()
        ElseIf branchtype = "refinement" Then
            cboAddRefinement.Items.Clear()
        End If

        For i = 0 To BranchSetCount(branchtype) - 1
            If branchtype = "categorization" Then
                cboAddCategorization.Items.Add(BranchSetRead(branchtype, i))
            ElseIf branchtype = "refinement" Then
                cboAddRefinement.Items.Add(BranchSetRead(branchtype, i))
            End If

            ' wenn idx vorhanden, als voreingestellte Branch anzeigen
            If i = idx Then
                If branchtype = "categorization" Then
                    cboAddCategorization.Text = BranchSetRead(branchtype, i)
                ElseIf branchtype = "refinement" Then
                    cboAddRefinement.Text = BranchSetRead(branchtype, i)
                End If
                SetBranchList(branchtype, idx)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Reads the branch text of one set and fills the matching list box with one entry per
    ''' non-blank line. Lines are split on LF, CR characters are removed, and the text is trimmed;
    ''' for example "Cost" CR LF, a blank line CR LF, then " Time " gives the two entries "Cost" and
    ''' "Time".
    ''' </summary>
    Private Sub SetBranchList(ByVal branchtype As String, ByVal branchsetindex As Integer)

        Dim i As Integer

        If branchtype = "categorization" Then
            lstAddCategorization.Items.Clear()
        ElseIf branchtype = "refinement" Then
            lstAddRefinement.Items.Clear()
        End If

        Dim str As String = BranchesRead(branchtype, branchsetindex)

        Dim sArr() As String

        sArr = Split(str, Chr(10))

        For i = 0 To sArr.Length - 1
            sArr(i) = Replace(sArr(i), Chr(13), "")
            If Not Trim(sArr(i)) = "" Then
                If branchtype = "categorization" Then
                    lstAddCategorization.Items.Add(Trim(sArr(i)))
                ElseIf branchtype = "refinement" Then
                    lstAddRefinement.Items.Add(Trim(sArr(i)))
                End If
            End If
        Next

    End Sub

#End Region

#Region "Card Buttons"

    ''' <summary>
    ''' Plain next/previous buttons pass False so every card in the current selection is visited;
    ''' the favorite arrows pass True.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        CardNext(False)

    End Sub

    ''' <summary>
    ''' Gets the next card before the flip animation runs, closes any open back text in both views,
    ''' then renders the new card with Card2Gui.
    ''' </summary>
    Sub CardNext(ByVal onlyfavorites As Boolean)

        Dim nextcard As Card

        nextcard = CardGetNext(onlyfavorites)

        doFlip(pnlCardVisual)
        txtBacktext.Hide()
        infovisible = False
        dlgCard.txtBacktext.Hide()
        Card2Gui(nextcard)

    End Sub

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click

        CardPrevious(False)

    End Sub

    ''' <summary>
    ''' Mirror of CardNext using CardGetPrevious.
    ''' </summary>
    Sub CardPrevious(ByVal onlyfavorites As Boolean)

        Dim prevcard As Card

        prevcard = CardGetPrevious(onlyfavorites)

        doFlip(pnlCardVisual)
        txtBacktext.Hide()
        infovisible = False
        dlgCard.txtBacktext.Hide()
        Card2Gui(prevcard)

    End Sub

    Private Sub btnNextFavorite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNextFavorite.Click

        CardNext(True)

    End Sub

    Private Sub btnPreviousFavorite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreviousFavorite.Click

        CardPrevious(True)

    End Sub

    Private Sub btnFavorite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFavorite.Click

        SetFavorite()

    End Sub

    ''' <summary>
    ''' Flips the favorite flag of the current card, refreshes the star image and tooltip, and shows
    ''' the favorite arrows only while at least one favorite exists. The hover image is applied last
    ''' because the pointer is on the card when the button is clicked.
    ''' </summary>
    Sub SetFavorite()

        StoreFavorite(Not IsFavorite())
        ShowFavorite()
        If HasFavorites() Then
            btnNextFavorite.Show()
            btnPreviousFavorite.Show()
            dlgCard.btnNextFavorite.Show()
            dlgCard.btnPreviousFavorite.Show()
        Else
            btnNextFavorite.Hide()
            btnPreviousFavorite.Hide()
            dlgCard.btnNextFavorite.Hide()
            dlgCard.btnPreviousFavorite.Hide()
        End If
        HoverInformation(True)

    End Sub

    ''' <summary>
    ''' Clicks on the info button and on every face control of the card all toggle between face and
    ''' back text.
    ''' </summary>
    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click, txtBacktext.Click, pbxImageBig.Click, pbxImageSmall.Click, txtWord.Click, txtPromptBig.Click, txtPromptSmall.Click

        FlipCard()

    End Sub

    ''' <summary>
    ''' infovisible chooses the direction: False shows the back text, True returns to the card face.
    ''' </summary>
    Sub FlipCard()

        If infovisible = False Then
            SetInfo()
        Else
            RemoveBackText()
        End If

    End Sub

    ''' <summary>
    ''' Hides every face control, keeps only the info button, and shows the back text on the face
    ''' background in both views. backvisible becomes False so hovering and flipping keep working.
    ''' </summary>
    Sub SetInfo()

        CardhideAll()
        btnInfo.Show()
        dlgCard.btnInfo.Show()
        pnlCardVisual.BackgroundImage = System.Drawing.Image.FromFile(MAGetImagePath(My.Resources.MmBrainstormAddIn.imageCardLookS))
        dlgCard.SetBackImage("cardlook")
        backvisible = False
        txtBacktext.Show()
        dlgCard.txtBacktext.Show()
        HoverInformation(True)
        infovisible = True

    End Sub

    Private Sub txtBacktext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBacktext.Click

        RemoveBackText()

    End Sub

    ''' <summary>
    ''' Hides the back text in both views and redraws the face through DrawCard, which uses the
    ''' current card type.
    ''' </summary>
    Sub RemoveBackText()

        txtBacktext.Hide()
        dlgCard.txtBacktext.Hide()
        DrawCard()
        infovisible = False

    End Sub

    ''' <summary>
    ''' A right click opens the card menu, with Edit and Delete enabled only while a face is shown.
    ''' A left click flips only while a face is shown, so the face-down card ignores left clicks.
    ''' </summary>
    Private Sub pnlCardVisual_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlCardVisual.MouseDown, txtBacktext.MouseDown, txtWord.MouseDown, txtPromptSmall.MouseDown, txtPromptBig.MouseDown

        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            EditCardToolStripMenuItem.Enabled = Not backvisible
            DeleteCardToolStripMenuItem.Enabled = Not backvisible
            mnuCard.Show(Cursor.Position.X, Cursor.Position.Y)
        ElseIf e.Button = System.Windows.Forms.MouseButtons.Left Then
            If Not backvisible Then
                FlipCard()
            End If
        End If

    End Sub

    ''' <summary>
    ''' The picture boxes only open the context menu here; left clicks reach FlipCard through
    ''' btnInfo_Click.
    ''' </summary>
    Private Sub pbxImageSmall_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbxImageSmall.MouseDown

        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            EditCardToolStripMenuItem.Enabled = Not backvisible
            DeleteCardToolStripMenuItem.Enabled = Not backvisible
            mnuCard.Show(Cursor.Position.X, Cursor.Position.Y)
        End If

    End Sub

    Private Sub pbxImageBig_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbxImageBig.MouseDown

        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            EditCardToolStripMenuItem.Enabled = Not backvisible
            DeleteCardToolStripMenuItem.Enabled = Not backvisible
            mnuCard.Show(Cursor.Position.X, Cursor.Position.Y)
        End If

    End Sub

    ''' <summary>
    ''' Hover and leave swap the card background between hover and normal face images;
    ''' HoverInformation ignores them while the back is shown.
    ''' </summary>
    Private Sub pnlCardVisual_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlCardVisual.MouseHover

        HoverInformation(True)

    End Sub

    Private Sub pnlCardVisual_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlCardVisual.MouseLeave

        HoverInformation(False)

    End Sub

    ''' <summary>
    ''' The bullet text is rebuilt from the resource rows on every paint; Clear comes first so rows
    ''' do not pile up. Empty rows are skipped, and each row ends with a CR so it becomes its own
    ''' bullet.
    ''' </summary>
    Private Sub pnlDefineChallenge_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlDefineChallenge.Paint

        lblDefineChallenge.Clear()
        lblDefineChallenge.BulletIndent = 5
        lblDefineChallenge.SelectionBullet = True
        If My.Resources.MmBrainstormAddIn.lblDefineChallengeRow0 <> "" Then lblDefineChallenge.SelectedText = My.Resources.MmBrainstormAddIn.lblDefineChallengeRow0 + Chr(13)
        If My.Resources.MmBrainstormAddIn.lblDefineChallengeRow1 <> "" Then lblDefineChallenge.SelectedText = My.Resources.MmBrainstormAddIn.lblDefineChallengeRow1 + Chr(13)
        If My.Resources.MmBrainstormAddIn.lblDefineChallengeRow2 <> "" Then lblDefineChallenge.SelectedText = My.Resources.MmBrainstormAddIn.lblDefineChallengeRow2 + Chr(13)
        If My.Resources.MmBrainstormAddIn.lblDefineChallengeRow3 <> "" Then lblDefineChallenge.SelectedText = My.Resources.MmBrainstormAddIn.lblDefineChallengeRow3 + Chr(13)
        lblDefineChallenge.SelectionBullet = False

    End Sub

    ''' <summary>
    ''' Same rebuild as pnlDefineChallenge_Paint, for the three idea-generation rows.
    ''' </summary>
    Private Sub pnlGenerateIdeas_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlGenerateIdeas.Paint

        lblGenerateIdeas.Clear()
        lblGenerateIdeas.BulletIndent = 5
        lblGenerateIdeas.SelectionBullet = True

        If My.Resources.MmBrainstormAddIn.lblGenerateIdeasRow0 <> "" Then lblGenerateIdeas.SelectedText = My.Resources.MmBrainstormAddIn.lblGenerateIdeasRow0 + Chr(13)
        If My.Resources.MmBrainstormAddIn.lblGenerateIdeasRow1 <> "" Then lblGenerateIdeas.SelectedText = My.Resources.MmBrainstormAddIn.lblGenerateIdeasRow1 + Chr(13)
        If My.Resources.MmBrainstormAddIn.lblGenerateIdeasRow2 <> "" Then lblGenerateIdeas.SelectedText = My.Resources.MmBrainstormAddIn.lblGenerateIdeasRow2 + Chr(13)

        lblGenerateIdeas.SelectionBullet = False

    End Sub

    ''' <summary>
    ''' Copies one card into both views. Font sizes depend on text length: for a 90-character text
    ''' the big prompt gets 12 pt because 90 is not over 100, the small prompt gets 8 pt because 90
    ''' is over 80, and the detached big prompt gets 28 pt when dlgCard is wider than 400 pixels,
    ''' otherwise 18 pt. The image path is used as given if the file exists, else as resolved by
    ''' MAGetCardImagePath. If neither file exists, the picture boxes keep their previous image.
    ''' DrawCard then shows the controls for the current type.
    ''' </summary>
    Sub Card2Gui(ByVal card)

        Dim c As Card = CType(card, Card)
        Dim fpath As String

        ' Only the font names are taken from the current fonts; new Font objects replace them with
        ' fixed sizes.
        Dim tmpFont As System.Drawing.Font = txtPromptBig.Font
        Dim tmpFontDlg As System.Drawing.Font = dlgCard.txtPromptBig.Font

        If Len(c.Text) > 100 Then
            txtPromptBig.Font = New System.Drawing.Font(tmpFont.Name, 9, FontStyle.Bold, GraphicsUnit.Point)
            If dlgCard.Width > 400 Then
                dlgCard.txtPromptBig.Font = New System.Drawing.Font(tmpFontDlg.Name, 20, FontStyle.Bold, GraphicsUnit.Point)
            Else
                dlgCard.txtPromptBig.Font = New System.Drawing.Font(tmpFontDlg.Name, 14, FontStyle.Bold, GraphicsUnit.Point)
            End If
        Else
            txtPromptBig.Font = New System.Drawing.Font(tmpFont.Name, 12, FontStyle.Bold, GraphicsUnit.Point)
            If dlgCard.Width > 400 Then
                dlgCard.txtPromptBig.Font = New System.Drawing.Font(tmpFontDlg.Name, 28, FontStyle.Bold, GraphicsUnit.Point)
            Else
                dlgCard.txtPromptBig.Font = New System.Drawing.Font(tmpFontDlg.Name, 18, FontStyle.Bold, GraphicsUnit.Point)
            End If
        End If
        If Len(c.Text) > 80 Then
            txtPromptSmall.Font = New System.Drawing.Font(tmpFont.Name, 8, FontStyle.Bold, GraphicsUnit.Point)
        Else
            txtPromptSmall.Font = New System.Drawing.Font(tmpFont.Name, 9, FontStyle.Bold, GraphicsUnit.Point)
        End If

        txtPromptBig.Text = c.Text
        dlgCard.txtPromptBig.Text = c.Text
        txtPromptSmall.Text = c.Text
        dlgCard.txtPromptSmall.Text = c.Text
        txtWord.Text = c.Word
        dlgCard.txtWord.Text = c.Word

        If MAFileExists(c.Image) Then
            pbxImageSmall.ImageLocation = c.Image
            dlgCard.pbxImageSmall.ImageLocation = c.Image
            pbxImageBig.ImageLocation = c.Image
            dlgCard.pbxImageBig.ImageLocation = c.Image

        Else
            fpath = MAGetCardImagePath(c.Image)
            If MAFileExists(fpath) Then
                pbxImageSmall.ImageLocation = fpath
                dlgCard.pbxImageSmall.ImageLocation = fpath
                pbxImageBig.ImageLocation = fpath
                dlgCard.pbxImageBig.ImageLocation = fpath
            End If
        End If

        ' The back text must be set before DrawCard runs, because DrawCard enables the info button
        ' from this text.
        txtBacktext.Text = c.BackText
        dlgCard.txtBacktext.Text = c.BackText

        ShowFavorite()

        DrawCard()

    End Sub

    ''' <summary>
    ''' Chooses the on or off star image and the matching tooltip for both views from IsFavorite of
    ''' the current card; the image file is loaded once for each button.
    ''' </summary>
    Private Sub ShowFavorite()

        Dim fpath As String

        If IsFavorite() Then
            fpath = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageFavOn)
            btnFavorite.BackgroundImage = System.Drawing.Image.FromFile(fpath)
            dlgCard.btnFavorite.BackgroundImage = System.Drawing.Image.FromFile(fpath)
            ttipMainForm.SetToolTip(Me.btnFavorite, My.Resources.MmBrainstormAddIn.ttbtnFavoriteTrue)
            dlgCard.ttipCard.SetToolTip(Me.dlgCard.btnFavorite, My.Resources.MmBrainstormAddIn.ttbtnFavoriteTrue)
        Else
            fpath = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageFavOff)
            btnFavorite.BackgroundImage = System.Drawing.Image.FromFile(fpath)
            dlgCard.btnFavorite.BackgroundImage = System.Drawing.Image.FromFile(fpath)
            ttipMainForm.SetToolTip(Me.btnFavorite, My.Resources.MmBrainstormAddIn.ttbtnFavorite)
            dlgCard.ttipCard.SetToolTip(Me.dlgCard.btnFavorite, My.Resources.MmBrainstormAddIn.ttbtnFavorite)
        End If

    End Sub

    ''' <summary>
    ''' Turns the card face down in both views. Every face control, the info and favorite buttons
    ''' and the favorite arrows are hidden, the back image is set and backvisible becomes True.
    ''' Callers that want the favorite arrows must show them again afterwards.
    ''' </summary>
    Sub CardhideAll()

        txtPromptSmall.Hide()
        dlgCard.txtPromptSmall.Hide()
        txtPromptBig.Hide()
        dlgCard.txtPromptBig.Hide()
        txtWord.Hide()
        dlgCard.txtWord.Hide()
        pbxImageSmall.Hide()
        dlgCard.pbxImageSmall.Hide()
        pbxImageBig.Hide()
        dlgCard.pbxImageBig.Hide()
        txtBacktext.Hide()
        dlgCard.txtBacktext.Hide()
        btnFavorite.Hide()
        dlgCard.btnFavorite.Hide()
        btnInfo.Hide()
        dlgCard.btnInfo.Hide()

        pnlCardVisual.BackgroundImage = System.Drawing.Image.FromFile(MAGetImagePath(My.Resources.MmBrainstormAddIn.imageCardBackS))
        dlgCard.SetBackImage("cardback")

        backvisible = True

        btnNextFavorite.Hide()
        btnPreviousFavorite.Hide()
        dlgCard.btnNextFavorite.Hide()
        dlgCard.btnPreviousFavorite.Hide()

    End Sub

    ''' <summary>
    ''' Shows the face layout for currentcardtype: Regular shows the big prompt with the small
    ''' image, Image shows the small prompt with the big image, and Word shows the small prompt with
    ''' the word. All three also show the info and favorite buttons. Any other type only shows the
    ''' error and leaves the card as it was.
    ''' </summary>
    Private Sub DrawCard()

        If currentcardtype = "Regular" Then
            pnlCardVisual.BackgroundImage = System.Drawing.Image.FromFile(MAGetImagePath(My.Resources.MmBrainstormAddIn.imageCardLookS))
            dlgCard.SetBackImage("cardlook")
            backvisible = False
            txtPromptBig.Show()
            dlgCard.txtPromptBig.Show()
            pbxImageSmall.Show()
            dlgCard.pbxImageSmall.Show()
            btnInfo.Show()
            dlgCard.btnInfo.Show()
            btnFavorite.Show()
            dlgCard.btnFavorite.Show()
        ElseIf currentcardtype = "Image" Then
            pnlCardVisual.BackgroundImage = System.Drawing.Image.FromFile(MAGetImagePath(My.Resources.MmBrainstormAddIn.imageCardLookS))
            dlgCard.SetBackImage("cardlook")
            backvisible = False
            txtPromptSmall.Show()
            dlgCard.txtPromptSmall.Show()
            pbxImageBig.Show()
            dlgCard.pbxImageBig.Show()
            btnInfo.Show()
            dlgCard.btnInfo.Show()
            btnFavorite.Show()
            dlgCard.btnFavorite.Show()
        ElseIf currentcardtype = "Word" Then
            pnlCardVisual.BackgroundImage = System.Drawing.Image.FromFile(MAGetImagePath(My.Resources.MmBrainstormAddIn.imageCardLookS))
            dlgCard.SetBackImage("cardlook")
            backvisible = False
            txtPromptSmall.Show()
            dlgCard.txtPromptSmall.Show()
            txtWord.Show()
            dlgCard.txtWord.Show()
            btnInfo.Show()
            dlgCard.btnInfo.Show()
            btnFavorite.Show()
            dlgCard.btnFavorite.Show()
        Else
            MsgBox(My.Resources.MmBrainstormAddIn.errorCardType)
        End If

        ' The info button is disabled when the back text is empty or only whitespace, because
        ' there is nothing to flip to.
        btnInfo.Enabled = (txtBacktext.Text.Trim.Length > 0)

        If HasFavorites() Then
            btnNextFavorite.Show()
            btnPreviousFavorite.Show()
            dlgCard.btnNextFavorite.Show()
            dlgCard.btnPreviousFavorite.Show()
        Else
            btnNextFavorite.Hide()
            btnPreviousFavorite.Hide()
            dlgCard.btnNextFavorite.Hide()
            dlgCard.btnPreviousFavorite.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Takes the card as Object and casts it to Card; isnew chooses between adding a card to the
    ''' deck and updating the current one.
    ''' </summary>
    Sub StoreCard(ByVal c As Object, ByVal isnew As Boolean)

        Dim storedcard As Card = CType(c, Card)

        If isnew Then
            CardCreate(storedcard)
        Else
            CardUpdate(storedcard)
        End If

    End Sub

    ''' <summary>
    ''' Like btnDetach_Click but also asks dlgCard to show its starting card.
    ''' </summary>
    Sub dlgCardShow()

        dlgCard.Show(Me)
        pnlCard.Hide()
        dlgCard.cardSetMainForm(Me)
        dlgCard.SetStartCard()

    End Sub

    Private Sub EditCardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditCardToolStripMenuItem.Click

        EditCard()

    End Sub

    ''' <summary>
    ''' Builds a fresh card, fills it from the current deck card with CardRead and hands it to the
    ''' edit dialog through gcard. Only an OK result writes gcard back with CardUpdate, redraws it
    ''' and marks the deck as changed.
    ''' </summary>
    Friend Sub EditCard()

        Dim ecard As Card
        Dim frm As frmEditCard = New frmEditCard(False)

        ecard = Nothing
        CardInitNew(ecard)
        CardRead(ecard)
        gcard = ecard

        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            CardUpdate(gcard)
            Card2Gui(gcard)
            deckchanged = True
        End If

    End Sub

    Private Sub DeleteCardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCardToolStripMenuItem.Click

        DeleteCard()

    End Sub

    ''' <summary>
    ''' After the user confirms, the current card is removed and the view moves to the previous card
    ''' of the whole selection, with the same flip and back-text reset as CardPrevious. The deck is
    ''' then marked as changed.
    ''' </summary>
    Friend Sub DeleteCard()

        Dim prevcard As Card

        If MsgBox(My.Resources.MmBrainstormAddIn.dlgConfirm5 _
           , MsgBoxStyle.YesNo, My.Resources.MmBrainstormAddIn.dlgConfirm5Title) = MsgBoxResult.Yes Then
            CardDelete()
            prevcard = CardGetPrevious(False)
            doFlip(pnlCardVisual)
            txtBacktext.Hide()
            infovisible = False
            dlgCard.txtBacktext.Hide()
            Card2Gui(prevcard)
            deckchanged = True
        End If

    End Sub

    Private Sub NewCardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewCardToolStripMenuItem.Click

        NewCard()

    End Sub

    ''' <summary>
    ''' The new card gets the current mode and type before the dialog opens. Only on OK is it added
    ''' with CardCreate, shown and the deck marked as changed.
    ''' </summary>
    Friend Sub NewCard()

        Dim ncard As Card
        Dim frm As frmEditCard = New frmEditCard(True)

        ncard = Nothing
        CardInitNew(ncard)

        ncard.Mode = currentcardmode

        ncard.Type = currentcardtype

        gcard = ncard

        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            CardCreate(gcard)
            Card2Gui(gcard)
            deckchanged = True
        End If

    End Sub

    Private Sub SaveCardDeckToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveCardDeckToolStripMenuItem.Click

        SaveCardDeck()

    End Sub

    ''' <summary>
    ''' Saving clears deckchanged only when the user confirms the file dialog; cancelling keeps the
    ''' flag.
    ''' </summary>
    Friend Sub SaveCardDeck()

        fdlgSaveCards.Filter = My.Resources.MmBrainstormAddIn.fdlgSaveCardsFilter
        fdlgSaveCards.FilterIndex = 1

        If fdlgSaveCards.ShowDialog() = Windows.Forms.DialogResult.OK Then
            DeckSave(fdlgSaveCards.FileName)
            deckchanged = False
        End If

    End Sub

    Private Sub LoadCardDeckToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadCardDeckToolStripMenuItem.Click

        LoadCardDeck()

    End Sub

    ''' <summary>
    ''' Opens the chosen file once to check it can be read, then loads the deck by name. It resets
    ''' to Image cards in Challenge mode and mode 1, confirms to the user and marks the deck as
    ''' changed. A read error shows the file-read message with the exception text, and the earlier
    ''' deck state remains.
    ''' </summary>
    Friend Sub LoadCardDeck()

        Dim fStream As System.IO.Stream = Nothing

        fdlgLoadCards.Filter = My.Resources.MmBrainstormAddIn.fdlgSaveCardsFilter
        fdlgLoadCards.FilterIndex = 1

        If fdlgLoadCards.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                fStream = fdlgLoadCards.OpenFile()
                If Not (fStream Is Nothing) Then
                    [fStream].Close()
                    DeckLoad(fdlgLoadCards.FileName)
                    currentcardtype = defaultcardtype
                    currentcardmode = "Challenge"
                    CardSelect(currentcardtype, currentcardmode)
                    SetMode(1)
                    MsgBox(My.Resources.MmBrainstormAddIn.dlgConfirm6, MsgBoxStyle.Information, My.Resources.MmBrainstormAddIn.dlgConfirm6Title)
                    deckchanged = True
                End If
            Catch Ex As Exception
                MessageBox.Show(My.Resources.MmBrainstormAddIn.ErrorFileRead + Ex.Message)
            End Try
        End If

    End Sub

#End Region

#Region "Mode"

    ''' ---------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Display of mode and working categories
    ''' </summary>
    ''' -------------------------------------------------------------------------------------------

    Sub MMHandleSelectionEvent(ByVal flag As Integer)

        ' snappedmode is declared but not read in this method.
        Dim snappedmode As String = ""

        ' Only the listed flag values are handled. Flag 2 and mmEventTopicOpenHyperlink are accepted
        ' and ignored, and any other value does nothing.
        If flag = 2 Then

        ElseIf flag = MmEventType.mmEventBrowserSelection Then
            ' The focus button is enabled on a browser selection only if a topic is selected, the
            ' map can be edited and the trial has not expired.
            If MAHasSelection() And MAIsEditable() Then
                btnFocusOnSelectedChallenge.Enabled = Not f_IsExpiredTrial() And True
            Else
                btnFocusOnSelectedChallenge.Enabled = Not f_IsExpiredTrial() And False
            End If
        ElseIf flag = MmEventType.mmEventScreenPointerMove Then
            ' The pointer-move, displayed-items, window-activate and document-open events all
            ' refresh the current map and re-enable or disable the map-changing buttons from its
            ' editability.
            MAGetCurrentMap()
            SetDisable(Not MAIsEditable())
        ElseIf flag = MmEventType.mmEventWindowsDisplayedItemsChanged Then
            MAGetCurrentMap()
            SetDisable(Not MAIsEditable())
        ElseIf flag = MmEventType.mmEventWindowActivate_ Then
            MAGetCurrentMap()
            SetDisable(Not MAIsEditable())
        ElseIf flag = MmEventType.mmEventDocumentOpen Then
            MAGetCurrentMap()
            SetDisable(Not MAIsEditable())
        ElseIf flag = MmEventType.mmEventTopicOpenHyperlink Then

        End If
    End Sub

    ''' <summary>
    ''' Enables or disables the map-changing buttons together. The three buttons on this form also
    ''' need an unexpired trial, while the OK buttons of the idea and challenge dialogs depend only
    ''' on the disabling argument.
    ''' </summary>
    Private Sub SetDisable(ByVal disabling As Boolean)

        Dim buttonsEnabled As Boolean
        buttonsEnabled = Not disabling
        btnFocusOnSelectedChallenge.Enabled = (Not f_IsExpiredTrial()) And buttonsEnabled
        btnAddCategorization.Enabled = (Not f_IsExpiredTrial()) And buttonsEnabled
        btnAddRefinement.Enabled = (Not f_IsExpiredTrial()) And buttonsEnabled
        dlgEnterIdeas.OK_Button.Enabled = buttonsEnabled
        dlgChallenges.OK_Button.Enabled = buttonsEnabled

    End Sub


    ''' <summary>
    ''' Switches the work mode. Mode 1 shows challenge cards with the fixed Image type, mode 2 shows
    ''' inspiration cards with a selectable type, and mode 3 hides the card and shows the categorize
    ''' and refine tools. The active mode button is coloured orange and the others grey, with hover
    ''' colours set to match. Any other number only shows an error. Whatever the mode, CardhideAll
    ''' runs last, so the card always ends face down with the favorite arrows hidden.
    ''' </summary>
    Sub SetMode(ByVal mode As Integer)

        Dim graytone As System.Drawing.Color = System.Drawing.Color.FromArgb(217, 222, 228)
        Dim orangetone As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 217, 105)
        Dim orangehover As System.Drawing.Color = System.Drawing.Color.FromArgb(253, 235, 180)
        ' The active button hovers in its own orange so hovering does not change its colour; the
        ' others hover in a lighter orange.
        Dim flatorangehover As System.Drawing.Color = orangetone

        If mode = 1 Then
            currentcardtype = "Image"
            currentcardmode = "Challenge"
            ttipMainForm.SetToolTip(Me.btnDetach, My.Resources.MmBrainstormAddIn.ttbtnDetach2)
            CardSelect(currentcardtype, currentcardmode)

            pnlDefineChallenge.Show()
            pnlGenerateIdeas.Hide()
            pnlCategorizeNRefine.Hide()
            If Not dlgCard.Visible Then pnlCard.Show()

            btnDefineChallenge.BackColor = orangetone
            btnGenerateIdeas.BackColor = graytone
            btnCategorizeNRefine.BackColor = graytone
            btnDefineChallenge.FlatAppearance.MouseOverBackColor = flatorangehover
            btnGenerateIdeas.FlatAppearance.MouseOverBackColor = orangehover
            btnCategorizeNRefine.FlatAppearance.MouseOverBackColor = orangehover

            cboCardType.Hide()
            lblInspirationSeparator.Hide()
            lblChallengeSeparator.Show()
            lblInspirationCardHeader.Hide()
            lblChallengeCardHeader.Show()

            dlgCard.cboCardType.Hide()
            dlgCard.lblInspirationSeparator.Hide()
            dlgCard.lblChallengeSeparator.Show()
            dlgCard.lblInspirationCardHeader.Hide()
            dlgCard.lblChallengeCardHeader.Show()

            ' The detach button sits lower in mode 1 because the card-type combo is hidden; mode 2
            ' moves it back up to y = 8.
            btnDetach.Location = New Point(196, 40)

            If HasFavorites() Then
                btnNextFavorite.Show()
                btnPreviousFavorite.Show()
                dlgCard.btnNextFavorite.Show()
                dlgCard.btnPreviousFavorite.Show()
            Else
                btnNextFavorite.Hide()
                btnPreviousFavorite.Hide()
                dlgCard.btnNextFavorite.Hide()
                dlgCard.btnPreviousFavorite.Hide()
            End If

        ElseIf mode = 2 Then
            ' The type is reset to Regular only when arriving from another mode, so a type chosen
            ' while already in Ideas mode is kept.
            If currentcardmode <> "Ideas" Then
                currentcardtype = "Regular"
                currentcardmode = "Ideas"
                ' currentcardmode is set to "Ideas" first so that, if this raises
                ' SelectedIndexChanged, SetCardType reads index 0 as "Regular".
                cboCardType.SelectedIndex = 0
            End If
            ttipMainForm.SetToolTip(Me.btnDetach, My.Resources.MmBrainstormAddIn.ttbtnDetach)
            CardSelect(currentcardtype, currentcardmode)

            pnlDefineChallenge.Hide()
            pnlGenerateIdeas.Show()
            pnlCategorizeNRefine.Hide()
            If Not dlgCard.Visible Then pnlCard.Show()

            btnDefineChallenge.BackColor = graytone
            btnGenerateIdeas.BackColor = orangetone
            btnCategorizeNRefine.BackColor = graytone
            btnDefineChallenge.FlatAppearance.MouseOverBackColor = orangehover
            btnGenerateIdeas.FlatAppearance.MouseOverBackColor = flatorangehover
            btnCategorizeNRefine.FlatAppearance.MouseOverBackColor = orangehover

            lblInspirationCardHeader.Hide()
            cboCardType.Show()
            lblInspirationSeparator.Show()
            lblChallengeSeparator.Hide()
            lblInspirationCardHeader.Show()
            lblChallengeCardHeader.Hide()
            ' The challenges dialog belongs to mode 1 and is closed when leaving it.
            dlgChallenges.Hide()

            dlgCard.cboCardType.Show()
            dlgCard.lblInspirationSeparator.Show()
            dlgCard.lblChallengeSeparator.Hide()
            dlgCard.lblInspirationCardHeader.Show()
            dlgCard.lblChallengeCardHeader.Hide()

            btnDetach.Location = New Point(196, 8)

            If HasFavorites() Then
                btnNextFavorite.Show()
                btnPreviousFavorite.Show()
                dlgCard.btnNextFavorite.Show()
                dlgCard.btnPreviousFavorite.Show()
            Else
                btnNextFavorite.Hide()
                btnPreviousFavorite.Hide()
                dlgCard.btnNextFavorite.Hide()
                dlgCard.btnPreviousFavorite.Hide()
            End If

        ElseIf mode = 3 Then
            pnlDefineChallenge.Hide()
            pnlGenerateIdeas.Hide()
            pnlCategorizeNRefine.Show()
            ' No card is shown in mode 3, and the add buttons follow the editability of the
            ' current map.
            pnlCard.Hide()
            btnDefineChallenge.BackColor = graytone
            btnGenerateIdeas.BackColor = graytone
            btnCategorizeNRefine.BackColor = orangetone
            btnDefineChallenge.FlatAppearance.MouseOverBackColor = orangehover
            btnGenerateIdeas.FlatAppearance.MouseOverBackColor = orangehover
            btnCategorizeNRefine.FlatAppearance.MouseOverBackColor = flatorangehover

            dlgChallenges.Hide()
            MAGetCurrentMap()
            btnAddCategorization.Enabled = (Not f_IsExpiredTrial()) And MAIsEditable()
            btnAddRefinement.Enabled = (Not f_IsExpiredTrial()) And MAIsEditable()

        Else

            MsgBox(My.Resources.MmBrainstormAddIn.ErrorMode)

        End If
        CardhideAll()

    End Sub

#End Region

#Region "Card Animation"

    ''' <summary>
    ''' Fakes a flip by shrinking the panel's width to 1 and growing it back in steps of half its
    ''' width. For a width of 200 the step is 100, so the width goes 200, 100, then 1, then 1, 101,
    ''' and finally back to 200. No repaint is requested between steps. The width is always restored
    ''' to its starting value at the end.
    ''' </summary>
    Sub doFlip(ByVal p As Panel)

        Dim maxwidth As Integer = p.Width
        ' Assigning the Double result of "/" to an Integer rounds it, so an odd width of 201 gives
        ' 100 (100.5 rounds to the even 100).
        Dim halfwidth As Integer = maxwidth / 2
        Dim x, dx As Integer

        dx = -1 * halfwidth
        For x = maxwidth To 1 Step dx
            p.Width = x
        Next

        p.Width = 1

        dx = 1 * halfwidth
        For x = 1 To maxwidth Step dx
            p.Width = x
        Next

        p.Width = maxwidth

    End Sub

#End Region

#Region "Visualize Information"

    ''' <summary>
    ''' Changes the card background only while a face is shown; show picks the hover image,
    ''' otherwise the normal face image.
    ''' </summary>
    Private Sub HoverInformation(ByVal show As Boolean)

        If Not backvisible Then
            If show Then
                p_SetBackgroundImage(pnlCardVisual, MAGetImagePath(My.Resources.MmBrainstormAddIn.imageCardHoverS))
            Else
                p_SetBackgroundImage(pnlCardVisual, MAGetImagePath(My.Resources.MmBrainstormAddIn.imageCardLookS))
            End If
        End If

    End Sub

#End Region

#Region "Paint"

    ''' <summary>
    ''' Loads the arrow and detach button images on the first paint of the card panel and sets a
    ''' flag so later paints return at once.
    ''' </summary>
    Private Sub pnlCard_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlCard.Paint

        Dim fpath As String

        If cardbuttonimagesloaded Then Exit Sub

        fpath = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageRight)
        btnNext.BackgroundImage = System.Drawing.Image.FromFile(fpath)

        fpath = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageRightFav)
        btnNextFavorite.BackgroundImage = System.Drawing.Image.FromFile(fpath)

        fpath = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageLeft)
        btnPrevious.BackgroundImage = System.Drawing.Image.FromFile(fpath)

        fpath = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageLeftFav)
        btnPreviousFavorite.BackgroundImage = System.Drawing.Image.FromFile(fpath)

        fpath = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageDetach)
        btnDetach.BackgroundImage = System.Drawing.Image.FromFile(fpath)
        cardbuttonimagesloaded = True

    End Sub

    ''' <summary>
    ''' Loads the shared edit image for both edit buttons on the first paint of the panel only.
    ''' </summary>
    Private Sub pnlCategorizeNRefine_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlCategorizeNRefine.Paint

        Dim fpath As String

        If editimagesloaded Then Exit Sub

        fpath = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageEdit)
        btnEditCategorization.BackgroundImage = System.Drawing.Image.FromFile(fpath)
        btnEditRefinement.BackgroundImage = System.Drawing.Image.FromFile(fpath)
        editimagesloaded = True

    End Sub

    ''' <summary>
    ''' Fallback for when the form paints before its data has been read: ResetForm runs MFormInit,
    ''' which sets xmlread, so this runs at most once per load.
    ''' </summary>
    Private Sub MainForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        If xmlread = False Then
            ResetForm()
        End If

    End Sub

#End Region

End Class
