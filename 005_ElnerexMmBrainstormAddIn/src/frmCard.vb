''' <summary>
''' Shows one brainstorming card in its own window and passes card actions to the MainForm given to
''' the constructor, which holds the card state. Buttons, menu items, the card-type list and clicks
''' on the card call into MainForm. MainForm flags such as backvisible and infovisible decide what
''' some clicks do. The window itself handles presentation: localized texts, button images loaded on
''' first paint, and two layouts, medium and large, chosen by whether the width exceeds 400. Closing
''' is always cancelled and handed back to MainForm through attachCard, so the instance stays alive
''' until it is disposed.
''' </summary>
Public Class frmCard
    ''' <summary>
    ''' Main form that receives the card actions; it is cleared when this window is disposed.
    ''' </summary>
    Private mform As MainForm
    ''' <summary>
    ''' Set by the first Paint so later repaints skip reading the five button images from disk
    ''' again.
    ''' </summary>
    Private buttonimagesloaded As Boolean = False

    ''' <summary>
    ''' Stores the main form, which every handler after construction relies on, then applies the
    ''' localized texts.
    ''' </summary>
    Public Sub New(ByVal mf As MainForm)
        MyBase.New()
        InitializeComponent()

        mform = mf

        ' Add any initialization after the InitializeComponent() call.
        InitializeResources()
    End Sub

    ''' <summary>
    ''' Replaces the designer texts of the menu items, headers, title and six navigation tooltips
    ''' with strings from the MmBrainstormAddIn resources, so the form follows the current UI
    ''' culture.
    ''' </summary>
    Private Sub InitializeResources()
        ' EditCardToolStripMenuItem
        Me.EditCardToolStripMenuItem.Text = My.Resources.MmBrainstormAddIn.EditCardToolStripMenuItem
        ' DeleteCardToolStripMenuItem
        Me.DeleteCardToolStripMenuItem.Text = My.Resources.MmBrainstormAddIn.DeleteCardToolStripMenuItem
        ' NewCardToolStripMenuItem
        Me.NewCardToolStripMenuItem.Text = My.Resources.MmBrainstormAddIn.NewCardToolStripMenuItem
        ' SaveCardDeckToolStripMenuItem
        Me.SaveCardDeckToolStripMenuItem.Text = My.Resources.MmBrainstormAddIn.SaveCardDeckToolStripMenuItem
        ' LoadCardDeckToolStripMenuItem
        Me.LoadCardDeckToolStripMenuItem.Text = My.Resources.MmBrainstormAddIn.LoadCardDeckToolStripMenuItem

        ' lblInspirationCardHeader
        Me.lblInspirationCardHeader.Text = My.Resources.MmBrainstormAddIn.lblInspirationCardHeader
        ' lblChallengeCardHeader
        Me.lblChallengeCardHeader.Text = My.Resources.MmBrainstormAddIn.lblChallengeCardHeader

        ' Text of Form 
        Me.Text = My.Resources.MmBrainstormAddIn.frmCardTitle
        ' tooltips
        Me.ttipCard.SetToolTip(Me.btnPrevious, My.Resources.MmBrainstormAddIn.ttbtnPrevious)
        Me.ttipCard.SetToolTip(Me.btnNext, My.Resources.MmBrainstormAddIn.ttbtnNext)
        Me.ttipCard.SetToolTip(Me.btnFavorite, My.Resources.MmBrainstormAddIn.ttbtnFavorite)
        Me.ttipCard.SetToolTip(Me.btnInfo, My.Resources.MmBrainstormAddIn.ttbtnInfo)
        Me.ttipCard.SetToolTip(Me.btnNextFavorite, My.Resources.MmBrainstormAddIn.ttbtnNextFavorite)
        Me.ttipCard.SetToolTip(Me.btnPreviousFavorite, My.Resources.MmBrainstormAddIn.ttbtnPreviousFavorite)
    End Sub

    ''' <summary>
    ''' Drops the reference to the main form once the window is disposed.
    ''' </summary>
    Private Sub frmCard_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        mform = Nothing
    End Sub

    Private Sub frmCard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The list is cleared before filling so a repeated Load does not duplicate the three card
        ' types; their order 0, 1, 2 is the index later passed to SetCardType.
        Me.cboCardType.Enabled = False
        Me.cboCardType.Items.Clear()
        Me.cboCardType.Items.Add(My.Resources.MmBrainstormAddIn.cboCardTypeItem0) 'Idea Impulse
        Me.cboCardType.Items.Add(My.Resources.MmBrainstormAddIn.cboCardTypeItem1) 'Random
        Me.cboCardType.Items.Add(My.Resources.MmBrainstormAddIn.cboCardTypeItem2)
        Me.cboCardType.Enabled = True

        ' The size button starts with the enlarge image, the same image the shrink branch of
        ' btnChangeSize_Click sets.
        Dim str As String = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageEnlarge)
        Me.btnChangeSize.BackgroundImage = Image.FromFile(str)

    End Sub

    Private Sub frmCard_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancelling keeps the window from closing by the title bar or Escape; attachCard on the
        ' main form takes over instead.
        e.Cancel = True
        mform.attachCard()
    End Sub

    Private Sub frmCard_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Escape goes through Close, so it reaches the FormClosing handler and is cancelled there
        ' like any other close.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Public Sub cardSetMainForm(ByRef mf As MainForm)
        ' Copies the card type shown on the main form into this window's list so both show the
        ' same type.
        Me.cboCardType.Text = mform.cboCardType.Text
    End Sub

    ''' <summary>
    ''' Turns the first card of the main form's current selection, so the window opens face up.
    ''' </summary>
    Public Sub SetStartCard()
        mform.CardNext(False)
    End Sub

    Private Sub frmCard_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Also runs when btnChangeSize_Click sets Width and Height, so switching layout hides
        ' pnlBack too.
        pnlBack.Hide()
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' Plain navigation passes False; the favorite buttons pass True to the same MainForm
        ' methods.
        mform.CardNext(False)
    End Sub

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        mform.CardPrevious(False)
    End Sub

    Private Sub btnNextFavorite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNextFavorite.Click
        mform.CardNext(True)
    End Sub

    Private Sub btnPreviousFavorite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreviousFavorite.Click
        mform.CardPrevious(True)
    End Sub

    Private Sub cboCardType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCardType.SelectedIndexChanged
        Dim tmpCT As Integer
        ' The index is 0, 1 or 2 in the order filled in Load, or -1 if the selection was cleared;
        ' the text is mirrored on the main form before the type is applied.
        tmpCT = Me.cboCardType.SelectedIndex
        mform.cboCardType.Text = Me.cboCardType.Text
        mform.SetCardType(tmpCT)

    End Sub

    Private Sub btnFavorite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFavorite.Click
        mform.SetFavorite()
    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click

        ' infovisible on the main form makes the button a toggle: one click shows the info, the
        ' next removes the back text again.
        If mform.infovisible = False Then
            mform.SetInfo()
        Else
            mform.RemoveBackText()
        End If
    End Sub


    ''' <summary>
    ''' Clicking the back text removes it, the same as the second click of the info button.
    ''' </summary>
    Private Sub txtBacktext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBacktext.Click
        mform.RemoveBackText()
    End Sub


    Private Sub txtPromptSmall_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPromptSmall.MouseDown
        ' Right-click opens the card menu at the pointer's screen position; the same check repeats
        ' for each text box, picture box and the card panel so the menu opens wherever the card is
        ' clicked.
        If e.Button = MouseButtons.Right Then
            mnuCard.Show(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)
        End If
    End Sub

    Private Sub txtPromptBig_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPromptBig.MouseDown
        If e.Button = MouseButtons.Right Then
            mnuCard.Show(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)
        End If
    End Sub

    Private Sub txtWord_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtWord.MouseDown
        If e.Button = MouseButtons.Right Then
            mnuCard.Show(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)
        End If
    End Sub

    Private Sub txtBacktext_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtBacktext.MouseDown
        If e.Button = MouseButtons.Right Then
            mnuCard.Show(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)
        End If
    End Sub

    Private Sub pnlCardVisual_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlCardVisual.MouseDown
        If e.Button = MouseButtons.Right Then
            mnuCard.Show(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)
        ElseIf e.Button = MouseButtons.Left Then
            ' A left click flips the card only while the front is showing; once backvisible is
            ' True, further left clicks do nothing here.
            If mform.backvisible = False Then
                mform.FlipCard()
            End If
        End If
    End Sub
    Private Sub pbxImageSmall_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbxImageSmall.MouseDown
        If e.Button = MouseButtons.Right Then
            mnuCard.Show(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)
        End If
    End Sub

    Private Sub pbxImageBig_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbxImageBig.MouseDown
        If e.Button = MouseButtons.Right Then
            mnuCard.Show(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)
        End If
    End Sub

    Private Sub btnChangeSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeSize.Click

        Dim tmpS As String
        Dim Tmpfont As Font
        Tmpfont = txtPromptBig.Font

        ' Width over 400 means the large layout is showing, so this branch shrinks to 360 x 515;
        ' for example width 480 goes to 360, and the next click, 360 not being over 400, goes back
        ' to 480 x 675.
        If Me.Width > 400 Then
            Me.Width = 360
            Me.Height = 515
            Tmpfont = txtPromptBig.Font
            ' Each font is rebuilt from the current font name with a fixed bold size: medium uses
            ' 18, 14, 24 and 14 points, large 24, 18, 36 and 14, so txtBacktext keeps 14 in both.
            txtPromptBig.Font = New Font(Tmpfont.Name, 18, FontStyle.Bold, GraphicsUnit.Point)
            Tmpfont = txtPromptSmall.Font
            txtPromptSmall.Font = New Font(Tmpfont.Name, 14, FontStyle.Bold, GraphicsUnit.Point)
            Tmpfont = txtWord.Font
            txtWord.Font = New Font(Tmpfont.Name, 24, FontStyle.Bold, GraphicsUnit.Point)
            Tmpfont = txtBacktext.Font
            txtBacktext.Font = New Font(Tmpfont.Name, 14, FontStyle.Bold, GraphicsUnit.Point)

            Dim tmpL As Point
            ' Fixed pixel positions and sizes for the medium layout; the large branch below has
            ' its own set.
            tmpL = New Point(85, 225)
            Me.pbxImageSmall.Location = tmpL

            Me.pbxImageSmall.Width = 130
            Me.pbxImageSmall.Height = 130
            tmpL = New Point(30, 115)
            Me.pbxImageBig.Location = tmpL
            Me.pbxImageBig.Width = 240
            Me.pbxImageBig.Height = 240
            txtPromptSmall.Width = 280
            txtPromptSmall.Height = 105
            txtPromptBig.Width = 280
            txtPromptBig.Height = 210


            'SetBackImage
            If mform.backvisible = False Then
                SetBackImage("cardlook")
            End If

            ' After shrinking, the button offers enlarging again.
            tmpS = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageEnlarge)
            Me.btnChangeSize.BackgroundImage = Image.FromFile(tmpS)
        Else
            Me.Width = 480
            Me.Height = 675

            Tmpfont = txtPromptBig.Font
            txtPromptBig.Font = New Font(Tmpfont.Name, 24, FontStyle.Bold, GraphicsUnit.Point)
            Tmpfont = txtPromptSmall.Font
            txtPromptSmall.Font = New Font(Tmpfont.Name, 18, FontStyle.Bold, GraphicsUnit.Point)
            Tmpfont = txtWord.Font
            txtWord.Font = New Font(Tmpfont.Name, 36, FontStyle.Bold, GraphicsUnit.Point)
            Tmpfont = txtBacktext.Font
            txtBacktext.Font = New Font(Tmpfont.Name, 14, FontStyle.Bold, GraphicsUnit.Point)

            Dim tmpL As Point
            tmpL = New Point(135, 340)
            Me.pbxImageSmall.Location = tmpL
            Me.pbxImageSmall.Width = 150
            Me.pbxImageSmall.Height = 150
            tmpL = New Point(20, 135)
            Me.pbxImageBig.Location = tmpL
            Me.pbxImageBig.Width = 380
            Me.pbxImageBig.Height = 380
            txtPromptSmall.Width = 400
            txtPromptSmall.Height = 125
            txtPromptBig.Width = 400
            txtPromptBig.Height = 330

            ' After enlarging, the button shows the reduce image.
            tmpS = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageReduce)
            Me.btnChangeSize.BackgroundImage = Image.FromFile(tmpS)

            ' Placed after the width change for the same reason as in the shrink branch, so the
            ' large image is chosen.
            If mform.backvisible = False Then
                SetBackImage("cardlook")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Hovering over the card swaps in a highlighted image and leaving restores the normal look;
    ''' both do nothing while the back is visible.
    ''' </summary>
    Private Sub pnlCardVisual_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlCardVisual.MouseHover
        HoverInformation(True)
    End Sub

    Private Sub pnlCardVisual_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlCardVisual.MouseLeave
        HoverInformation(False)
    End Sub


    ''' <summary>
    ''' Picks the hover or normal card image in the size matching the width, over 400 being large
    ''' and otherwise medium. The small image is set first, but the final call with the large or
    ''' medium path replaces it, so the panel ends with the size-matched image.
    ''' </summary>
    Private Sub HoverInformation(ByVal showme As Boolean)
        If mform.backvisible = False Then
            Dim tmpS As String
            Dim tmpS2 As String
            If showme = True Then
                If Me.Width > 400 Then
                    tmpS2 = "l"
                    tmpS = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageCardHover_L)
                Else
                    tmpS2 = "m"
                    tmpS = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageCardHover_M)
                End If
                p_SetBackgroundImage(Me.pnlCardVisual, MAGetImagePath(My.Resources.MmBrainstormAddIn.imageCardHoverS))
            Else
                If Me.Width > 400 Then
                    tmpS2 = "l"
                    tmpS = MAGetImagePath(My.Resources.MmBrainstormAddIn.ImageCardLookL)
                Else
                    tmpS2 = "m"
                    tmpS = MAGetImagePath(My.Resources.MmBrainstormAddIn.ImageCardLookM)
                End If
                p_SetBackgroundImage(Me.pnlCardVisual, MAGetImagePath(My.Resources.MmBrainstormAddIn.imageCardLookS))
            End If
            p_SetBackgroundImage(Me.pnlCardVisual, tmpS)
        End If
    End Sub

    ''' <summary>
    ''' Any name other than "cardlook" selects the card back; the size follows Me.Width, so a width
    ''' of 480 gives the large image and 360 the medium one.
    ''' </summary>
    Public Sub SetBackImage(ByVal imagename As String)
        Dim tmpS2 As String
        Dim tmpS As String
        If imagename = "cardlook" Then
            If Me.Width > 400 Then
                tmpS2 = "l"
                tmpS = MAGetImagePath(My.Resources.MmBrainstormAddIn.ImageCardLookL)
            Else
                tmpS2 = "m"
                tmpS = MAGetImagePath(My.Resources.MmBrainstormAddIn.ImageCardLookM)
            End If
        Else
            If Me.Width > 400 Then
                tmpS2 = "l"
                tmpS = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageCardBackL)
            Else
                tmpS2 = "m"
                tmpS = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageCardBackM)
            End If
        End If
        p_SetBackgroundImage(Me.pnlCardVisual, tmpS)
    End Sub

    ''' <summary>
    ''' The five button images are read from file on the first paint only.
    ''' </summary>
    Private Sub frmCard_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        Dim tmpS As String
        ' Every repaint after the first returns here at once.
        If buttonimagesloaded Then Exit Sub
        tmpS = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageRight)
        Me.btnNext.BackgroundImage = Image.FromFile(tmpS)
        tmpS = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageRightFav)
        Me.btnNextFavorite.BackgroundImage = Image.FromFile(tmpS)
        tmpS = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageLeft)
        Me.btnPrevious.BackgroundImage = Image.FromFile(tmpS)
        tmpS = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageLeftFav)
        Me.btnPreviousFavorite.BackgroundImage = Image.FromFile(tmpS)
        tmpS = MAGetImagePath(My.Resources.MmBrainstormAddIn.imageInfo)
        Me.btnInfo.BackgroundImage = Image.FromFile(tmpS)
        buttonimagesloaded = True

    End Sub

    Private Sub mnuCard_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuCard.Opening
        Dim tmpB As Boolean
        ' Edit and Delete are offered only when a prompt is showing and the back text is not; for
        ' example with the back text visible both are disabled, while New, Load and Save are left
        ' as they are.
        tmpB = (txtPromptBig.Visible Or txtPromptSmall.Visible) And Not txtBacktext.Visible

        Me.EditCardToolStripMenuItem.Enabled = tmpB
        Me.DeleteCardToolStripMenuItem.Enabled = tmpB

    End Sub

    Private Sub EditCardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditCardToolStripMenuItem.Click
        ' The menu items map one-to-one onto the main form's card and deck operations.
        mform.EditCard()
    End Sub

    Private Sub DeleteCardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCardToolStripMenuItem.Click
        mform.DeleteCard()
    End Sub

    Private Sub NewCardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewCardToolStripMenuItem.Click
        mform.NewCard()
    End Sub

    Private Sub LoadCardDeckToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadCardDeckToolStripMenuItem.Click
        mform.LoadCardDeck()
    End Sub

    Private Sub SaveCardDeckToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveCardDeckToolStripMenuItem.Click
        mform.SaveCardDeck()
    End Sub
    Private Sub frmCard_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
    End Sub
End Class
