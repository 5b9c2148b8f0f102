<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCard
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.mnuCard = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EditCardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteCardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.NewCardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.SaveCardDeckToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LoadCardDeckToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditCardToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteCardToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.NewCardToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveCardDeckToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.LoadCardDeckToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.pnlCard = New System.Windows.Forms.Panel
        Me.btnChangeSize = New System.Windows.Forms.Button
        Me.btnInfo = New System.Windows.Forms.Button
        Me.btnFavorite = New System.Windows.Forms.Button
        Me.lblChallengeSeparator = New System.Windows.Forms.Label
        Me.lblInspirationSeparator = New System.Windows.Forms.Label
        Me.btnPreviousFavorite = New System.Windows.Forms.Button
        Me.btnPrevious = New System.Windows.Forms.Button
        Me.btnNextFavorite = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.lblInspirationCardHeader = New System.Windows.Forms.Label
        Me.cboCardType = New System.Windows.Forms.ComboBox
        Me.lblChallengeCardHeader = New System.Windows.Forms.Label
        Me.pnlCardVisual = New System.Windows.Forms.Panel
        Me.txtPromptBig = New System.Windows.Forms.TextBox
        Me.pbxImageSmall = New System.Windows.Forms.PictureBox
        Me.pbxImageBig = New System.Windows.Forms.PictureBox
        Me.txtWord = New System.Windows.Forms.TextBox
        Me.txtPromptSmall = New System.Windows.Forms.TextBox
        Me.txtBacktext = New System.Windows.Forms.TextBox
        Me.pnlBack = New System.Windows.Forms.Panel
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ttipCard = New System.Windows.Forms.ToolTip(Me.components)
        Me.mnuCard.SuspendLayout()
        Me.pnlCard.SuspendLayout()
        Me.pnlCardVisual.SuspendLayout()
        CType(Me.pbxImageSmall, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxImageBig, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mnuCard
        '
        Me.mnuCard.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditCardToolStripMenuItem, Me.DeleteCardToolStripMenuItem, Me.ToolStripSeparator3, Me.NewCardToolStripMenuItem, Me.ToolStripSeparator4, Me.SaveCardDeckToolStripMenuItem, Me.LoadCardDeckToolStripMenuItem})
        Me.mnuCard.Name = "mnuCard"
        Me.mnuCard.Size = New System.Drawing.Size(160, 126)
        '
        'EditCardToolStripMenuItem
        '
        Me.EditCardToolStripMenuItem.Name = "EditCardToolStripMenuItem"
        Me.EditCardToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.EditCardToolStripMenuItem.Text = "Edit Card"
        '
        'DeleteCardToolStripMenuItem
        '
        Me.DeleteCardToolStripMenuItem.Name = "DeleteCardToolStripMenuItem"
        Me.DeleteCardToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.DeleteCardToolStripMenuItem.Text = "Delete card"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(156, 6)
        '
        'NewCardToolStripMenuItem
        '
        Me.NewCardToolStripMenuItem.Name = "NewCardToolStripMenuItem"
        Me.NewCardToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.NewCardToolStripMenuItem.Text = "New card..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(156, 6)
        '
        'SaveCardDeckToolStripMenuItem
        '
        Me.SaveCardDeckToolStripMenuItem.Name = "SaveCardDeckToolStripMenuItem"
        Me.SaveCardDeckToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.SaveCardDeckToolStripMenuItem.Text = "Save card deck..."
        '
        'LoadCardDeckToolStripMenuItem
        '
        Me.LoadCardDeckToolStripMenuItem.Name = "LoadCardDeckToolStripMenuItem"
        Me.LoadCardDeckToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.LoadCardDeckToolStripMenuItem.Text = "Load card deck..."
        '
        'EditCardToolStripMenuItem2
        '
        Me.EditCardToolStripMenuItem2.Name = "EditCardToolStripMenuItem2"
        Me.EditCardToolStripMenuItem2.Size = New System.Drawing.Size(166, 22)
        Me.EditCardToolStripMenuItem2.Text = "Edit Card..."
        '
        'DeleteCardToolStripMenuItem2
        '
        Me.DeleteCardToolStripMenuItem2.Name = "DeleteCardToolStripMenuItem2"
        Me.DeleteCardToolStripMenuItem2.Size = New System.Drawing.Size(166, 22)
        Me.DeleteCardToolStripMenuItem2.Text = "Delete Card"
        '
        'NewCardToolStripMenuItem2
        '
        Me.NewCardToolStripMenuItem2.Name = "NewCardToolStripMenuItem2"
        Me.NewCardToolStripMenuItem2.Size = New System.Drawing.Size(166, 22)
        Me.NewCardToolStripMenuItem2.Text = "New Card..."
        '
        'SaveCardDeckToolStripMenuItem2
        '
        Me.SaveCardDeckToolStripMenuItem2.Name = "SaveCardDeckToolStripMenuItem2"
        Me.SaveCardDeckToolStripMenuItem2.Size = New System.Drawing.Size(166, 22)
        Me.SaveCardDeckToolStripMenuItem2.Text = "Save Card Deck..."
        '
        'LoadCardDeckToolStripMenuItem2
        '
        Me.LoadCardDeckToolStripMenuItem2.Name = "LoadCardDeckToolStripMenuItem2"
        Me.LoadCardDeckToolStripMenuItem2.Size = New System.Drawing.Size(166, 22)
        Me.LoadCardDeckToolStripMenuItem2.Text = "Load Card Deck..."
        '
        'pnlCard
        '
        Me.pnlCard.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCard.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.pnlCard.Controls.Add(Me.btnChangeSize)
        Me.pnlCard.Controls.Add(Me.btnInfo)
        Me.pnlCard.Controls.Add(Me.btnFavorite)
        Me.pnlCard.Controls.Add(Me.lblChallengeSeparator)
        Me.pnlCard.Controls.Add(Me.lblInspirationSeparator)
        Me.pnlCard.Controls.Add(Me.btnPreviousFavorite)
        Me.pnlCard.Controls.Add(Me.btnPrevious)
        Me.pnlCard.Controls.Add(Me.btnNextFavorite)
        Me.pnlCard.Controls.Add(Me.btnNext)
        Me.pnlCard.Controls.Add(Me.lblInspirationCardHeader)
        Me.pnlCard.Controls.Add(Me.cboCardType)
        Me.pnlCard.Controls.Add(Me.lblChallengeCardHeader)
        Me.pnlCard.Controls.Add(Me.pnlCardVisual)
        Me.pnlCard.Location = New System.Drawing.Point(2, 3)
        Me.pnlCard.Name = "pnlCard"
        Me.pnlCard.Size = New System.Drawing.Size(351, 485)
        Me.pnlCard.TabIndex = 6
        '
        'btnChangeSize
        '
        Me.btnChangeSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnChangeSize.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnChangeSize.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnChangeSize.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnChangeSize.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnChangeSize.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnChangeSize.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnChangeSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnChangeSize.Location = New System.Drawing.Point(326, 9)
        Me.btnChangeSize.Name = "btnChangeSize"
        Me.btnChangeSize.Size = New System.Drawing.Size(18, 18)
        Me.btnChangeSize.TabIndex = 20
        Me.btnChangeSize.TabStop = False
        Me.btnChangeSize.UseVisualStyleBackColor = False
        '
        'btnInfo
        '
        Me.btnInfo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnInfo.BackColor = System.Drawing.Color.White
        Me.btnInfo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnInfo.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnInfo.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.btnInfo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.White
        Me.btnInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnInfo.Location = New System.Drawing.Point(144, 449)
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.Size = New System.Drawing.Size(18, 18)
        Me.btnInfo.TabIndex = 13
        Me.btnInfo.TabStop = False
        Me.btnInfo.UseVisualStyleBackColor = False
        '
        'btnFavorite
        '
        Me.btnFavorite.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnFavorite.BackColor = System.Drawing.Color.White
        Me.btnFavorite.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnFavorite.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnFavorite.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.btnFavorite.FlatAppearance.MouseOverBackColor = System.Drawing.Color.White
        Me.btnFavorite.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFavorite.Location = New System.Drawing.Point(184, 448)
        Me.btnFavorite.Name = "btnFavorite"
        Me.btnFavorite.Size = New System.Drawing.Size(18, 18)
        Me.btnFavorite.TabIndex = 12
        Me.btnFavorite.TabStop = False
        Me.btnFavorite.UseVisualStyleBackColor = False
        '
        'lblChallengeSeparator
        '
        Me.lblChallengeSeparator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblChallengeSeparator.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblChallengeSeparator.Location = New System.Drawing.Point(16, 65)
        Me.lblChallengeSeparator.Name = "lblChallengeSeparator"
        Me.lblChallengeSeparator.Size = New System.Drawing.Size(320, 2)
        Me.lblChallengeSeparator.TabIndex = 23
        Me.lblChallengeSeparator.Text = "Label1"
        '
        'lblInspirationSeparator
        '
        Me.lblInspirationSeparator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInspirationSeparator.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblInspirationSeparator.Location = New System.Drawing.Point(16, 32)
        Me.lblInspirationSeparator.Name = "lblInspirationSeparator"
        Me.lblInspirationSeparator.Size = New System.Drawing.Size(320, 2)
        Me.lblInspirationSeparator.TabIndex = 22
        Me.lblInspirationSeparator.Text = "Label1"
        '
        'btnPreviousFavorite
        '
        Me.btnPreviousFavorite.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPreviousFavorite.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnPreviousFavorite.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnPreviousFavorite.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnPreviousFavorite.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnPreviousFavorite.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnPreviousFavorite.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPreviousFavorite.Location = New System.Drawing.Point(2, 404)
        Me.btnPreviousFavorite.Name = "btnPreviousFavorite"
        Me.btnPreviousFavorite.Size = New System.Drawing.Size(18, 18)
        Me.btnPreviousFavorite.TabIndex = 16
        Me.btnPreviousFavorite.TabStop = False
        Me.btnPreviousFavorite.UseVisualStyleBackColor = False
        '
        'btnPrevious
        '
        Me.btnPrevious.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnPrevious.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnPrevious.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnPrevious.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnPrevious.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnPrevious.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPrevious.Location = New System.Drawing.Point(6, 236)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(18, 18)
        Me.btnPrevious.TabIndex = 1
        Me.btnPrevious.UseVisualStyleBackColor = False
        '
        'btnNextFavorite
        '
        Me.btnNextFavorite.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNextFavorite.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnNextFavorite.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnNextFavorite.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnNextFavorite.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnNextFavorite.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnNextFavorite.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNextFavorite.Location = New System.Drawing.Point(328, 404)
        Me.btnNextFavorite.Name = "btnNextFavorite"
        Me.btnNextFavorite.Size = New System.Drawing.Size(18, 18)
        Me.btnNextFavorite.TabIndex = 13
        Me.btnNextFavorite.TabStop = False
        Me.btnNextFavorite.UseVisualStyleBackColor = False
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNext.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnNext.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnNext.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnNext.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnNext.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNext.Location = New System.Drawing.Point(328, 236)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(18, 18)
        Me.btnNext.TabIndex = 0
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'lblInspirationCardHeader
        '
        Me.lblInspirationCardHeader.AutoSize = True
        Me.lblInspirationCardHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInspirationCardHeader.Location = New System.Drawing.Point(13, 5)
        Me.lblInspirationCardHeader.Name = "lblInspirationCardHeader"
        Me.lblInspirationCardHeader.Size = New System.Drawing.Size(166, 24)
        Me.lblInspirationCardHeader.TabIndex = 4
        Me.lblInspirationCardHeader.Text = "Inspiration Cards"
        '
        'cboCardType
        '
        Me.cboCardType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboCardType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCardType.FormattingEnabled = True
        Me.cboCardType.Items.AddRange(New Object() {"Idea Impulse Cards", "Random Image Cards", "Random Word Cards"})
        Me.cboCardType.Location = New System.Drawing.Point(22, 37)
        Me.cboCardType.Name = "cboCardType"
        Me.cboCardType.Size = New System.Drawing.Size(305, 21)
        Me.cboCardType.TabIndex = 3
        Me.cboCardType.TabStop = False
        '
        'lblChallengeCardHeader
        '
        Me.lblChallengeCardHeader.AutoSize = True
        Me.lblChallengeCardHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChallengeCardHeader.Location = New System.Drawing.Point(13, 37)
        Me.lblChallengeCardHeader.Name = "lblChallengeCardHeader"
        Me.lblChallengeCardHeader.Size = New System.Drawing.Size(267, 24)
        Me.lblChallengeCardHeader.TabIndex = 0
        Me.lblChallengeCardHeader.Text = "Challenge Inspiration Cards"
        '
        'pnlCardVisual
        '
        Me.pnlCardVisual.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCardVisual.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlCardVisual.Controls.Add(Me.txtPromptBig)
        Me.pnlCardVisual.Controls.Add(Me.pbxImageSmall)
        Me.pnlCardVisual.Controls.Add(Me.pbxImageBig)
        Me.pnlCardVisual.Controls.Add(Me.txtWord)
        Me.pnlCardVisual.Controls.Add(Me.txtPromptSmall)
        Me.pnlCardVisual.Controls.Add(Me.txtBacktext)
        Me.pnlCardVisual.Location = New System.Drawing.Point(24, 77)
        Me.pnlCardVisual.Name = "pnlCardVisual"
        Me.pnlCardVisual.Size = New System.Drawing.Size(300, 360)
        Me.pnlCardVisual.TabIndex = 19
        '
        'txtPromptBig
        '
        Me.txtPromptBig.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPromptBig.BackColor = System.Drawing.Color.White
        Me.txtPromptBig.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtPromptBig.ContextMenuStrip = Me.mnuCard
        Me.txtPromptBig.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPromptBig.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.txtPromptBig.Location = New System.Drawing.Point(10, 5)
        Me.txtPromptBig.Multiline = True
        Me.txtPromptBig.Name = "txtPromptBig"
        Me.txtPromptBig.ReadOnly = True
        Me.txtPromptBig.Size = New System.Drawing.Size(280, 210)
        Me.txtPromptBig.TabIndex = 17
        Me.txtPromptBig.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pbxImageSmall
        '
        Me.pbxImageSmall.BackColor = System.Drawing.Color.White
        Me.pbxImageSmall.Enabled = False
        Me.pbxImageSmall.Location = New System.Drawing.Point(85, 225)
        Me.pbxImageSmall.Name = "pbxImageSmall"
        Me.pbxImageSmall.Size = New System.Drawing.Size(130, 130)
        Me.pbxImageSmall.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbxImageSmall.TabIndex = 2
        Me.pbxImageSmall.TabStop = False
        '
        'pbxImageBig
        '
        Me.pbxImageBig.BackColor = System.Drawing.Color.White
        Me.pbxImageBig.Enabled = False
        Me.pbxImageBig.Location = New System.Drawing.Point(30, 115)
        Me.pbxImageBig.Name = "pbxImageBig"
        Me.pbxImageBig.Size = New System.Drawing.Size(240, 240)
        Me.pbxImageBig.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbxImageBig.TabIndex = 20
        Me.pbxImageBig.TabStop = False
        '
        'txtWord
        '
        Me.txtWord.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWord.BackColor = System.Drawing.Color.White
        Me.txtWord.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtWord.ContextMenuStrip = Me.mnuCard
        Me.txtWord.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWord.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.txtWord.Location = New System.Drawing.Point(10, 150)
        Me.txtWord.Multiline = True
        Me.txtWord.Name = "txtWord"
        Me.txtWord.ReadOnly = True
        Me.txtWord.Size = New System.Drawing.Size(280, 180)
        Me.txtWord.TabIndex = 18
        Me.txtWord.TabStop = False
        Me.txtWord.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtPromptSmall
        '
        Me.txtPromptSmall.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPromptSmall.BackColor = System.Drawing.Color.White
        Me.txtPromptSmall.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtPromptSmall.ContextMenuStrip = Me.mnuCard
        Me.txtPromptSmall.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPromptSmall.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.txtPromptSmall.Location = New System.Drawing.Point(10, 5)
        Me.txtPromptSmall.Multiline = True
        Me.txtPromptSmall.Name = "txtPromptSmall"
        Me.txtPromptSmall.ReadOnly = True
        Me.txtPromptSmall.Size = New System.Drawing.Size(280, 105)
        Me.txtPromptSmall.TabIndex = 19
        Me.txtPromptSmall.TabStop = False
        Me.txtPromptSmall.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtBacktext
        '
        Me.txtBacktext.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBacktext.BackColor = System.Drawing.Color.White
        Me.txtBacktext.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBacktext.ContextMenuStrip = Me.mnuCard
        Me.txtBacktext.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBacktext.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtBacktext.Location = New System.Drawing.Point(10, 5)
        Me.txtBacktext.Multiline = True
        Me.txtBacktext.Name = "txtBacktext"
        Me.txtBacktext.ReadOnly = True
        Me.txtBacktext.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtBacktext.Size = New System.Drawing.Size(280, 350)
        Me.txtBacktext.TabIndex = 18
        Me.txtBacktext.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnlBack
        '
        Me.pnlBack.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBack.Location = New System.Drawing.Point(-5, 1)
        Me.pnlBack.Name = "pnlBack"
        Me.pnlBack.Size = New System.Drawing.Size(358, 490)
        Me.pnlBack.TabIndex = 7
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(163, 6)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(163, 6)
        '
        'frmCard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(354, 491)
        Me.Controls.Add(Me.pnlCard)
        Me.Controls.Add(Me.pnlBack)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Brainstorm - Cards"
        Me.mnuCard.ResumeLayout(False)
        Me.pnlCard.ResumeLayout(False)
        Me.pnlCard.PerformLayout()
        Me.pnlCardVisual.ResumeLayout(False)
        Me.pnlCardVisual.PerformLayout()
        CType(Me.pbxImageSmall, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxImageBig, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mnuCard As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EditCardToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteCardToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewCardToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveCardDeckToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadCardDeckToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlCard As System.Windows.Forms.Panel
    Friend WithEvents btnPreviousFavorite As System.Windows.Forms.Button
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents btnNextFavorite As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents lblInspirationCardHeader As System.Windows.Forms.Label
    Friend WithEvents cboCardType As System.Windows.Forms.ComboBox
    Friend WithEvents lblChallengeCardHeader As System.Windows.Forms.Label
    Friend WithEvents pnlCardVisual As System.Windows.Forms.Panel
    Friend WithEvents txtWord As System.Windows.Forms.TextBox
    Friend WithEvents pbxImageSmall As System.Windows.Forms.PictureBox
    Friend WithEvents btnFavorite As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents txtPromptSmall As System.Windows.Forms.TextBox
    Friend WithEvents txtPromptBig As System.Windows.Forms.TextBox
    Friend WithEvents pbxImageBig As System.Windows.Forms.PictureBox
    Friend WithEvents txtBacktext As System.Windows.Forms.TextBox
    Friend WithEvents pnlBack As System.Windows.Forms.Panel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnChangeSize As System.Windows.Forms.Button
    Friend WithEvents lblInspirationSeparator As System.Windows.Forms.Label
    Friend WithEvents lblChallengeSeparator As System.Windows.Forms.Label
    Friend WithEvents ttipCard As System.Windows.Forms.ToolTip
    Friend WithEvents EditCardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteCardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NewCardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveCardDeckToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadCardDeckToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
