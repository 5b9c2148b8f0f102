<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.btnDefineChallenge = New System.Windows.Forms.Button
        Me.btnGenerateIdeas = New System.Windows.Forms.Button
        Me.btnCategorizeNRefine = New System.Windows.Forms.Button
        Me.pnlGenerateIdeas = New System.Windows.Forms.Panel
        Me.lblGenerateIdeas = New System.Windows.Forms.RichTextBox
        Me.btnEnterIdeas = New System.Windows.Forms.Button
        Me.btnFocusOnSelectedChallenge = New System.Windows.Forms.Button
        Me.btnPredefinedChallenges = New System.Windows.Forms.Button
        Me.btnCustomChallenges = New System.Windows.Forms.Button
        Me.pnlDefineChallenge = New System.Windows.Forms.Panel
        Me.lblDefineChallenge = New System.Windows.Forms.RichTextBox
        Me.pnlCategorizeNRefine = New System.Windows.Forms.Panel
        Me.cboAddRefinement = New System.Windows.Forms.ComboBox
        Me.lblAddRefinement = New System.Windows.Forms.Label
        Me.btnEditRefinement = New System.Windows.Forms.Button
        Me.btnAddRefinement = New System.Windows.Forms.Button
        Me.lstAddRefinement = New System.Windows.Forms.ListBox
        Me.lblAddRefinementHeader = New System.Windows.Forms.Label
        Me.btnEditCategorization = New System.Windows.Forms.Button
        Me.btnAddCategorization = New System.Windows.Forms.Button
        Me.lstAddCategorization = New System.Windows.Forms.ListBox
        Me.cboAddCategorization = New System.Windows.Forms.ComboBox
        Me.lblAddCategorizationHeader = New System.Windows.Forms.Label
        Me.lblAddCategorization = New System.Windows.Forms.Label
        Me.pnlCard = New System.Windows.Forms.Panel
        Me.lblInspirationSeparator = New System.Windows.Forms.Label
        Me.lblChallengeSeparator = New System.Windows.Forms.Label
        Me.btnInfo = New System.Windows.Forms.Button
        Me.btnFavorite = New System.Windows.Forms.Button
        Me.btnPreviousFavorite = New System.Windows.Forms.Button
        Me.btnPrevious = New System.Windows.Forms.Button
        Me.btnDetach = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.lblInspirationCardHeader = New System.Windows.Forms.Label
        Me.cboCardType = New System.Windows.Forms.ComboBox
        Me.lblChallengeCardHeader = New System.Windows.Forms.Label
        Me.pnlCardVisual = New System.Windows.Forms.Panel
        Me.txtPromptBig = New System.Windows.Forms.TextBox
        Me.mnuCard = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EditCardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteCardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.NewCardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.SaveCardDeckToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LoadCardDeckToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.txtWord = New System.Windows.Forms.TextBox
        Me.pbxImageSmall = New System.Windows.Forms.PictureBox
        Me.txtPromptSmall = New System.Windows.Forms.TextBox
        Me.pbxImageBig = New System.Windows.Forms.PictureBox
        Me.txtBacktext = New System.Windows.Forms.TextBox
        Me.btnNextFavorite = New System.Windows.Forms.Button
        Me.fdlgLoadCards = New System.Windows.Forms.OpenFileDialog
        Me.fdlgSaveCards = New System.Windows.Forms.SaveFileDialog
        Me.ttipMainForm = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlGenerateIdeas.SuspendLayout()
        Me.pnlDefineChallenge.SuspendLayout()
        Me.pnlCategorizeNRefine.SuspendLayout()
        Me.pnlCard.SuspendLayout()
        Me.pnlCardVisual.SuspendLayout()
        Me.mnuCard.SuspendLayout()
        CType(Me.pbxImageSmall, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxImageBig, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnDefineChallenge
        '
        Me.btnDefineChallenge.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDefineChallenge.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnDefineChallenge.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnDefineChallenge.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDefineChallenge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDefineChallenge.Location = New System.Drawing.Point(0, 0)
        Me.btnDefineChallenge.Name = "btnDefineChallenge"
        Me.btnDefineChallenge.Size = New System.Drawing.Size(279, 24)
        Me.btnDefineChallenge.TabIndex = 0
        Me.btnDefineChallenge.Text = "1. Define Challenge"
        Me.btnDefineChallenge.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDefineChallenge.UseVisualStyleBackColor = False
        '
        'btnGenerateIdeas
        '
        Me.btnGenerateIdeas.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGenerateIdeas.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.btnGenerateIdeas.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnGenerateIdeas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGenerateIdeas.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGenerateIdeas.Location = New System.Drawing.Point(0, 23)
        Me.btnGenerateIdeas.Name = "btnGenerateIdeas"
        Me.btnGenerateIdeas.Size = New System.Drawing.Size(279, 27)
        Me.btnGenerateIdeas.TabIndex = 1
        Me.btnGenerateIdeas.Text = "2. Generate Ideas"
        Me.btnGenerateIdeas.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnGenerateIdeas.UseVisualStyleBackColor = False
        '
        'btnCategorizeNRefine
        '
        Me.btnCategorizeNRefine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCategorizeNRefine.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.btnCategorizeNRefine.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnCategorizeNRefine.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCategorizeNRefine.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCategorizeNRefine.Location = New System.Drawing.Point(0, 49)
        Me.btnCategorizeNRefine.Name = "btnCategorizeNRefine"
        Me.btnCategorizeNRefine.Size = New System.Drawing.Size(279, 25)
        Me.btnCategorizeNRefine.TabIndex = 2
        Me.btnCategorizeNRefine.Text = "3. Categorize && Refine"
        Me.btnCategorizeNRefine.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCategorizeNRefine.UseVisualStyleBackColor = False
        '
        'pnlGenerateIdeas
        '
        Me.pnlGenerateIdeas.Controls.Add(Me.lblGenerateIdeas)
        Me.pnlGenerateIdeas.Controls.Add(Me.btnEnterIdeas)
        Me.pnlGenerateIdeas.Location = New System.Drawing.Point(0, 75)
        Me.pnlGenerateIdeas.MinimumSize = New System.Drawing.Size(242, 0)
        Me.pnlGenerateIdeas.Name = "pnlGenerateIdeas"
        Me.pnlGenerateIdeas.Size = New System.Drawing.Size(276, 180)
        Me.pnlGenerateIdeas.TabIndex = 4
        '
        'lblGenerateIdeas
        '
        Me.lblGenerateIdeas.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGenerateIdeas.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.lblGenerateIdeas.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblGenerateIdeas.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGenerateIdeas.Location = New System.Drawing.Point(3, 5)
        Me.lblGenerateIdeas.Name = "lblGenerateIdeas"
        Me.lblGenerateIdeas.ReadOnly = True
        Me.lblGenerateIdeas.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.lblGenerateIdeas.Size = New System.Drawing.Size(269, 79)
        Me.lblGenerateIdeas.TabIndex = 10
        Me.lblGenerateIdeas.TabStop = False
        Me.lblGenerateIdeas.Text = vbLf
        '
        'btnEnterIdeas
        '
        Me.btnEnterIdeas.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnEnterIdeas.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEnterIdeas.Location = New System.Drawing.Point(3, 92)
        Me.btnEnterIdeas.Name = "btnEnterIdeas"
        Me.btnEnterIdeas.Size = New System.Drawing.Size(267, 25)
        Me.btnEnterIdeas.TabIndex = 0
        Me.btnEnterIdeas.Text = "Enter ideas"
        Me.btnEnterIdeas.UseVisualStyleBackColor = True
        '
        'btnFocusOnSelectedChallenge
        '
        Me.btnFocusOnSelectedChallenge.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnFocusOnSelectedChallenge.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFocusOnSelectedChallenge.Location = New System.Drawing.Point(4, 152)
        Me.btnFocusOnSelectedChallenge.Name = "btnFocusOnSelectedChallenge"
        Me.btnFocusOnSelectedChallenge.Size = New System.Drawing.Size(266, 25)
        Me.btnFocusOnSelectedChallenge.TabIndex = 2
        Me.btnFocusOnSelectedChallenge.Text = "Focus on selected challenge"
        Me.btnFocusOnSelectedChallenge.UseVisualStyleBackColor = True
        '
        'btnPredefinedChallenges
        '
        Me.btnPredefinedChallenges.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnPredefinedChallenges.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPredefinedChallenges.Location = New System.Drawing.Point(4, 121)
        Me.btnPredefinedChallenges.Name = "btnPredefinedChallenges"
        Me.btnPredefinedChallenges.Size = New System.Drawing.Size(266, 25)
        Me.btnPredefinedChallenges.TabIndex = 1
        Me.btnPredefinedChallenges.Text = "Predefined challenges"
        Me.btnPredefinedChallenges.UseVisualStyleBackColor = True
        '
        'btnCustomChallenges
        '
        Me.btnCustomChallenges.BackColor = System.Drawing.SystemColors.Control
        Me.btnCustomChallenges.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCustomChallenges.Location = New System.Drawing.Point(4, 90)
        Me.btnCustomChallenges.Name = "btnCustomChallenges"
        Me.btnCustomChallenges.Size = New System.Drawing.Size(266, 25)
        Me.btnCustomChallenges.TabIndex = 0
        Me.btnCustomChallenges.Text = "Custom challenges"
        Me.btnCustomChallenges.UseVisualStyleBackColor = True
        '
        'pnlDefineChallenge
        '
        Me.pnlDefineChallenge.Controls.Add(Me.lblDefineChallenge)
        Me.pnlDefineChallenge.Controls.Add(Me.btnCustomChallenges)
        Me.pnlDefineChallenge.Controls.Add(Me.btnFocusOnSelectedChallenge)
        Me.pnlDefineChallenge.Controls.Add(Me.btnPredefinedChallenges)
        Me.pnlDefineChallenge.Location = New System.Drawing.Point(0, 75)
        Me.pnlDefineChallenge.MinimumSize = New System.Drawing.Size(258, 0)
        Me.pnlDefineChallenge.Name = "pnlDefineChallenge"
        Me.pnlDefineChallenge.Size = New System.Drawing.Size(276, 180)
        Me.pnlDefineChallenge.TabIndex = 9
        '
        'lblDefineChallenge
        '
        Me.lblDefineChallenge.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDefineChallenge.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.lblDefineChallenge.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblDefineChallenge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDefineChallenge.Location = New System.Drawing.Point(8, 7)
        Me.lblDefineChallenge.Name = "lblDefineChallenge"
        Me.lblDefineChallenge.ReadOnly = True
        Me.lblDefineChallenge.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.lblDefineChallenge.Size = New System.Drawing.Size(260, 77)
        Me.lblDefineChallenge.TabIndex = 9
        Me.lblDefineChallenge.TabStop = False
        Me.lblDefineChallenge.Text = vbLf
        '
        'pnlCategorizeNRefine
        '
        Me.pnlCategorizeNRefine.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCategorizeNRefine.Controls.Add(Me.cboAddRefinement)
        Me.pnlCategorizeNRefine.Controls.Add(Me.lblAddRefinement)
        Me.pnlCategorizeNRefine.Controls.Add(Me.btnEditRefinement)
        Me.pnlCategorizeNRefine.Controls.Add(Me.btnAddRefinement)
        Me.pnlCategorizeNRefine.Controls.Add(Me.lstAddRefinement)
        Me.pnlCategorizeNRefine.Controls.Add(Me.lblAddRefinementHeader)
        Me.pnlCategorizeNRefine.Controls.Add(Me.btnEditCategorization)
        Me.pnlCategorizeNRefine.Controls.Add(Me.btnAddCategorization)
        Me.pnlCategorizeNRefine.Controls.Add(Me.lstAddCategorization)
        Me.pnlCategorizeNRefine.Controls.Add(Me.cboAddCategorization)
        Me.pnlCategorizeNRefine.Controls.Add(Me.lblAddCategorizationHeader)
        Me.pnlCategorizeNRefine.Controls.Add(Me.lblAddCategorization)
        Me.pnlCategorizeNRefine.Location = New System.Drawing.Point(1, 75)
        Me.pnlCategorizeNRefine.MinimumSize = New System.Drawing.Size(275, 353)
        Me.pnlCategorizeNRefine.Name = "pnlCategorizeNRefine"
        Me.pnlCategorizeNRefine.Size = New System.Drawing.Size(275, 532)
        Me.pnlCategorizeNRefine.TabIndex = 6
        '
        'cboAddRefinement
        '
        Me.cboAddRefinement.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAddRefinement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAddRefinement.FormattingEnabled = True
        Me.cboAddRefinement.Location = New System.Drawing.Point(21, 248)
        Me.cboAddRefinement.Name = "cboAddRefinement"
        Me.cboAddRefinement.Size = New System.Drawing.Size(238, 21)
        Me.cboAddRefinement.TabIndex = 4
        '
        'lblAddRefinement
        '
        Me.lblAddRefinement.AutoSize = True
        Me.lblAddRefinement.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAddRefinement.Location = New System.Drawing.Point(9, 244)
        Me.lblAddRefinement.MaximumSize = New System.Drawing.Size(220, 0)
        Me.lblAddRefinement.Name = "lblAddRefinement"
        Me.lblAddRefinement.Size = New System.Drawing.Size(148, 13)
        Me.lblAddRefinement.TabIndex = 12
        Me.lblAddRefinement.Text = "Use to further refine an idea."
        '
        'btnEditRefinement
        '
        Me.btnEditRefinement.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEditRefinement.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnEditRefinement.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnEditRefinement.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnEditRefinement.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnEditRefinement.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnEditRefinement.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEditRefinement.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEditRefinement.Location = New System.Drawing.Point(238, 496)
        Me.btnEditRefinement.Name = "btnEditRefinement"
        Me.btnEditRefinement.Size = New System.Drawing.Size(18, 18)
        Me.btnEditRefinement.TabIndex = 7
        Me.btnEditRefinement.UseVisualStyleBackColor = False
        '
        'btnAddRefinement
        '
        Me.btnAddRefinement.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddRefinement.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnAddRefinement.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddRefinement.Location = New System.Drawing.Point(20, 492)
        Me.btnAddRefinement.Name = "btnAddRefinement"
        Me.btnAddRefinement.Size = New System.Drawing.Size(197, 25)
        Me.btnAddRefinement.TabIndex = 6
        Me.btnAddRefinement.Text = "Add branches to topic"
        Me.btnAddRefinement.UseVisualStyleBackColor = True
        '
        'lstAddRefinement
        '
        Me.lstAddRefinement.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstAddRefinement.FormattingEnabled = True
        Me.lstAddRefinement.Location = New System.Drawing.Point(21, 276)
        Me.lstAddRefinement.Name = "lstAddRefinement"
        Me.lstAddRefinement.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me.lstAddRefinement.Size = New System.Drawing.Size(238, 212)
        Me.lstAddRefinement.TabIndex = 5
        '
        'lblAddRefinementHeader
        '
        Me.lblAddRefinementHeader.AutoSize = True
        Me.lblAddRefinementHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAddRefinementHeader.Location = New System.Drawing.Point(2, 228)
        Me.lblAddRefinementHeader.Name = "lblAddRefinementHeader"
        Me.lblAddRefinementHeader.Size = New System.Drawing.Size(272, 13)
        Me.lblAddRefinementHeader.TabIndex = 9
        Me.lblAddRefinementHeader.Text = "Zweige zur Verfeinerung von Ideen hinzufügen"
        '
        'btnEditCategorization
        '
        Me.btnEditCategorization.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEditCategorization.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnEditCategorization.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnEditCategorization.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnEditCategorization.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnEditCategorization.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnEditCategorization.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEditCategorization.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEditCategorization.Location = New System.Drawing.Point(238, 172)
        Me.btnEditCategorization.Name = "btnEditCategorization"
        Me.btnEditCategorization.Size = New System.Drawing.Size(18, 18)
        Me.btnEditCategorization.TabIndex = 3
        Me.btnEditCategorization.UseVisualStyleBackColor = False
        '
        'btnAddCategorization
        '
        Me.btnAddCategorization.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnAddCategorization.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddCategorization.Location = New System.Drawing.Point(20, 168)
        Me.btnAddCategorization.Name = "btnAddCategorization"
        Me.btnAddCategorization.Size = New System.Drawing.Size(196, 25)
        Me.btnAddCategorization.TabIndex = 2
        Me.btnAddCategorization.Text = "Add branches to map"
        Me.btnAddCategorization.UseVisualStyleBackColor = True
        '
        'lstAddCategorization
        '
        Me.lstAddCategorization.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstAddCategorization.FormattingEnabled = True
        Me.lstAddCategorization.Location = New System.Drawing.Point(21, 55)
        Me.lstAddCategorization.Name = "lstAddCategorization"
        Me.lstAddCategorization.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me.lstAddCategorization.Size = New System.Drawing.Size(238, 108)
        Me.lstAddCategorization.TabIndex = 1
        '
        'cboAddCategorization
        '
        Me.cboAddCategorization.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAddCategorization.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAddCategorization.FormattingEnabled = True
        Me.cboAddCategorization.Location = New System.Drawing.Point(21, 28)
        Me.cboAddCategorization.Name = "cboAddCategorization"
        Me.cboAddCategorization.Size = New System.Drawing.Size(238, 21)
        Me.cboAddCategorization.TabIndex = 0
        '
        'lblAddCategorizationHeader
        '
        Me.lblAddCategorizationHeader.AutoSize = True
        Me.lblAddCategorizationHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAddCategorizationHeader.Location = New System.Drawing.Point(2, 7)
        Me.lblAddCategorizationHeader.Name = "lblAddCategorizationHeader"
        Me.lblAddCategorizationHeader.Size = New System.Drawing.Size(272, 13)
        Me.lblAddCategorizationHeader.TabIndex = 0
        Me.lblAddCategorizationHeader.Text = "Zweige zur Verfeinerung von Ideen hinzufügen"
        '
        'lblAddCategorization
        '
        Me.lblAddCategorization.AutoSize = True
        Me.lblAddCategorization.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAddCategorization.Location = New System.Drawing.Point(9, 23)
        Me.lblAddCategorization.MaximumSize = New System.Drawing.Size(220, 0)
        Me.lblAddCategorization.Name = "lblAddCategorization"
        Me.lblAddCategorization.Size = New System.Drawing.Size(139, 13)
        Me.lblAddCategorization.TabIndex = 7
        Me.lblAddCategorization.Text = "Use to organize your ideas."
        '
        'pnlCard
        '
        Me.pnlCard.Controls.Add(Me.lblInspirationSeparator)
        Me.pnlCard.Controls.Add(Me.lblChallengeSeparator)
        Me.pnlCard.Controls.Add(Me.btnInfo)
        Me.pnlCard.Controls.Add(Me.btnFavorite)
        Me.pnlCard.Controls.Add(Me.btnPreviousFavorite)
        Me.pnlCard.Controls.Add(Me.btnPrevious)
        Me.pnlCard.Controls.Add(Me.btnDetach)
        Me.pnlCard.Controls.Add(Me.btnNext)
        Me.pnlCard.Controls.Add(Me.lblInspirationCardHeader)
        Me.pnlCard.Controls.Add(Me.cboCardType)
        Me.pnlCard.Controls.Add(Me.lblChallengeCardHeader)
        Me.pnlCard.Controls.Add(Me.pnlCardVisual)
        Me.pnlCard.Controls.Add(Me.btnNextFavorite)
        Me.pnlCard.Location = New System.Drawing.Point(23, 261)
        Me.pnlCard.MinimumSize = New System.Drawing.Size(225, 315)
        Me.pnlCard.Name = "pnlCard"
        Me.pnlCard.Size = New System.Drawing.Size(228, 346)
        Me.pnlCard.TabIndex = 4
        '
        'lblInspirationSeparator
        '
        Me.lblInspirationSeparator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInspirationSeparator.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblInspirationSeparator.Location = New System.Drawing.Point(8, 33)
        Me.lblInspirationSeparator.Name = "lblInspirationSeparator"
        Me.lblInspirationSeparator.Size = New System.Drawing.Size(213, 2)
        Me.lblInspirationSeparator.TabIndex = 21
        Me.lblInspirationSeparator.Text = "Label1"
        '
        'lblChallengeSeparator
        '
        Me.lblChallengeSeparator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblChallengeSeparator.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblChallengeSeparator.Location = New System.Drawing.Point(8, 62)
        Me.lblChallengeSeparator.Name = "lblChallengeSeparator"
        Me.lblChallengeSeparator.Size = New System.Drawing.Size(213, 2)
        Me.lblChallengeSeparator.TabIndex = 20
        Me.lblChallengeSeparator.Text = "Label1"
        '
        'btnInfo
        '
        Me.btnInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnInfo.BackColor = System.Drawing.Color.White
        Me.btnInfo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnInfo.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnInfo.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnInfo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnInfo.Location = New System.Drawing.Point(87, 304)
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.Size = New System.Drawing.Size(20, 20)
        Me.btnInfo.TabIndex = 13
        Me.btnInfo.TabStop = False
        Me.btnInfo.UseVisualStyleBackColor = False
        '
        'btnFavorite
        '
        Me.btnFavorite.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFavorite.BackColor = System.Drawing.Color.White
        Me.btnFavorite.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnFavorite.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnFavorite.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnFavorite.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnFavorite.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFavorite.Location = New System.Drawing.Point(122, 304)
        Me.btnFavorite.Name = "btnFavorite"
        Me.btnFavorite.Size = New System.Drawing.Size(20, 20)
        Me.btnFavorite.TabIndex = 12
        Me.btnFavorite.TabStop = False
        Me.btnFavorite.UseVisualStyleBackColor = False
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
        Me.btnPreviousFavorite.Location = New System.Drawing.Point(3, 268)
        Me.btnPreviousFavorite.Name = "btnPreviousFavorite"
        Me.btnPreviousFavorite.Size = New System.Drawing.Size(18, 18)
        Me.btnPreviousFavorite.TabIndex = 16
        Me.btnPreviousFavorite.TabStop = False
        Me.btnPreviousFavorite.UseVisualStyleBackColor = False
        '
        'btnPrevious
        '
        Me.btnPrevious.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPrevious.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnPrevious.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnPrevious.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnPrevious.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnPrevious.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnPrevious.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPrevious.Location = New System.Drawing.Point(4, 168)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(18, 18)
        Me.btnPrevious.TabIndex = 4
        Me.btnPrevious.UseVisualStyleBackColor = False
        '
        'btnDetach
        '
        Me.btnDetach.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDetach.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnDetach.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnDetach.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnDetach.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnDetach.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnDetach.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDetach.ForeColor = System.Drawing.Color.Black
        Me.btnDetach.Location = New System.Drawing.Point(199, 40)
        Me.btnDetach.Name = "btnDetach"
        Me.btnDetach.Size = New System.Drawing.Size(18, 18)
        Me.btnDetach.TabIndex = 5
        Me.btnDetach.TabStop = False
        Me.btnDetach.UseVisualStyleBackColor = False
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNext.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnNext.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnNext.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnNext.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnNext.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNext.Location = New System.Drawing.Point(206, 168)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(18, 18)
        Me.btnNext.TabIndex = 3
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'lblInspirationCardHeader
        '
        Me.lblInspirationCardHeader.AutoSize = True
        Me.lblInspirationCardHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInspirationCardHeader.Location = New System.Drawing.Point(10, 16)
        Me.lblInspirationCardHeader.Name = "lblInspirationCardHeader"
        Me.lblInspirationCardHeader.Size = New System.Drawing.Size(102, 13)
        Me.lblInspirationCardHeader.TabIndex = 4
        Me.lblInspirationCardHeader.Text = "Inspiration Cards"
        '
        'cboCardType
        '
        Me.cboCardType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCardType.FormattingEnabled = True
        Me.cboCardType.Location = New System.Drawing.Point(23, 38)
        Me.cboCardType.Name = "cboCardType"
        Me.cboCardType.Size = New System.Drawing.Size(177, 21)
        Me.cboCardType.TabIndex = 3
        Me.cboCardType.TabStop = False
        '
        'lblChallengeCardHeader
        '
        Me.lblChallengeCardHeader.AutoSize = True
        Me.lblChallengeCardHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChallengeCardHeader.Location = New System.Drawing.Point(12, 46)
        Me.lblChallengeCardHeader.Name = "lblChallengeCardHeader"
        Me.lblChallengeCardHeader.Size = New System.Drawing.Size(162, 13)
        Me.lblChallengeCardHeader.TabIndex = 0
        Me.lblChallengeCardHeader.Text = "Challenge Inspiration Cards"
        '
        'pnlCardVisual
        '
        Me.pnlCardVisual.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlCardVisual.Controls.Add(Me.txtPromptBig)
        Me.pnlCardVisual.Controls.Add(Me.txtWord)
        Me.pnlCardVisual.Controls.Add(Me.pbxImageSmall)
        Me.pnlCardVisual.Controls.Add(Me.txtPromptSmall)
        Me.pnlCardVisual.Controls.Add(Me.pbxImageBig)
        Me.pnlCardVisual.Controls.Add(Me.txtBacktext)
        Me.pnlCardVisual.Location = New System.Drawing.Point(23, 72)
        Me.pnlCardVisual.Name = "pnlCardVisual"
        Me.pnlCardVisual.Size = New System.Drawing.Size(180, 220)
        Me.pnlCardVisual.TabIndex = 19
        '
        'txtPromptBig
        '
        Me.txtPromptBig.BackColor = System.Drawing.Color.White
        Me.txtPromptBig.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtPromptBig.ContextMenuStrip = Me.mnuCard
        Me.txtPromptBig.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPromptBig.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.txtPromptBig.Location = New System.Drawing.Point(5, 5)
        Me.txtPromptBig.MaxLength = 200
        Me.txtPromptBig.Multiline = True
        Me.txtPromptBig.Name = "txtPromptBig"
        Me.txtPromptBig.ReadOnly = True
        Me.txtPromptBig.Size = New System.Drawing.Size(170, 155)
        Me.txtPromptBig.TabIndex = 17
        Me.txtPromptBig.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'mnuCard
        '
        Me.mnuCard.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditCardToolStripMenuItem, Me.DeleteCardToolStripMenuItem, Me.ToolStripSeparator2, Me.NewCardToolStripMenuItem, Me.ToolStripSeparator1, Me.SaveCardDeckToolStripMenuItem, Me.LoadCardDeckToolStripMenuItem})
        Me.mnuCard.Name = "mnuCard"
        Me.mnuCard.Size = New System.Drawing.Size(167, 126)
        '
        'EditCardToolStripMenuItem
        '
        Me.EditCardToolStripMenuItem.Name = "EditCardToolStripMenuItem"
        Me.EditCardToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.EditCardToolStripMenuItem.Text = "Edit Card..."
        '
        'DeleteCardToolStripMenuItem
        '
        Me.DeleteCardToolStripMenuItem.Name = "DeleteCardToolStripMenuItem"
        Me.DeleteCardToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.DeleteCardToolStripMenuItem.Text = "Delete Card"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(163, 6)
        '
        'NewCardToolStripMenuItem
        '
        Me.NewCardToolStripMenuItem.Name = "NewCardToolStripMenuItem"
        Me.NewCardToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.NewCardToolStripMenuItem.Text = "New Card..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(163, 6)
        '
        'SaveCardDeckToolStripMenuItem
        '
        Me.SaveCardDeckToolStripMenuItem.Name = "SaveCardDeckToolStripMenuItem"
        Me.SaveCardDeckToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.SaveCardDeckToolStripMenuItem.Text = "Save Card Deck..."
        '
        'LoadCardDeckToolStripMenuItem
        '
        Me.LoadCardDeckToolStripMenuItem.Name = "LoadCardDeckToolStripMenuItem"
        Me.LoadCardDeckToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.LoadCardDeckToolStripMenuItem.Text = "Load Card Deck..."
        '
        'txtWord
        '
        Me.txtWord.BackColor = System.Drawing.Color.White
        Me.txtWord.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtWord.ContextMenuStrip = Me.mnuCard
        Me.txtWord.Font = New System.Drawing.Font("Calibri", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWord.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.txtWord.Location = New System.Drawing.Point(5, 90)
        Me.txtWord.MaxLength = 30
        Me.txtWord.Multiline = True
        Me.txtWord.Name = "txtWord"
        Me.txtWord.ReadOnly = True
        Me.txtWord.Size = New System.Drawing.Size(170, 80)
        Me.txtWord.TabIndex = 18
        Me.txtWord.TabStop = False
        Me.txtWord.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pbxImageSmall
        '
        Me.pbxImageSmall.BackColor = System.Drawing.Color.White
        Me.pbxImageSmall.Enabled = False
        Me.pbxImageSmall.Location = New System.Drawing.Point(65, 165)
        Me.pbxImageSmall.Name = "pbxImageSmall"
        Me.pbxImageSmall.Size = New System.Drawing.Size(50, 50)
        Me.pbxImageSmall.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbxImageSmall.TabIndex = 2
        Me.pbxImageSmall.TabStop = False
        '
        'txtPromptSmall
        '
        Me.txtPromptSmall.BackColor = System.Drawing.Color.White
        Me.txtPromptSmall.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtPromptSmall.ContextMenuStrip = Me.mnuCard
        Me.txtPromptSmall.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPromptSmall.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.txtPromptSmall.Location = New System.Drawing.Point(5, 5)
        Me.txtPromptSmall.MaxLength = 125
        Me.txtPromptSmall.Multiline = True
        Me.txtPromptSmall.Name = "txtPromptSmall"
        Me.txtPromptSmall.ReadOnly = True
        Me.txtPromptSmall.Size = New System.Drawing.Size(170, 65)
        Me.txtPromptSmall.TabIndex = 19
        Me.txtPromptSmall.TabStop = False
        Me.txtPromptSmall.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pbxImageBig
        '
        Me.pbxImageBig.BackColor = System.Drawing.Color.White
        Me.pbxImageBig.Enabled = False
        Me.pbxImageBig.Location = New System.Drawing.Point(20, 75)
        Me.pbxImageBig.Name = "pbxImageBig"
        Me.pbxImageBig.Size = New System.Drawing.Size(140, 140)
        Me.pbxImageBig.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbxImageBig.TabIndex = 20
        Me.pbxImageBig.TabStop = False
        '
        'txtBacktext
        '
        Me.txtBacktext.BackColor = System.Drawing.Color.White
        Me.txtBacktext.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBacktext.ContextMenuStrip = Me.mnuCard
        Me.txtBacktext.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBacktext.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtBacktext.Location = New System.Drawing.Point(5, 5)
        Me.txtBacktext.Multiline = True
        Me.txtBacktext.Name = "txtBacktext"
        Me.txtBacktext.ReadOnly = True
        Me.txtBacktext.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtBacktext.Size = New System.Drawing.Size(170, 210)
        Me.txtBacktext.TabIndex = 18
        Me.txtBacktext.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnNextFavorite
        '
        Me.btnNextFavorite.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNextFavorite.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnNextFavorite.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnNextFavorite.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnNextFavorite.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnNextFavorite.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnNextFavorite.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNextFavorite.Location = New System.Drawing.Point(206, 268)
        Me.btnNextFavorite.Name = "btnNextFavorite"
        Me.btnNextFavorite.Size = New System.Drawing.Size(18, 18)
        Me.btnNextFavorite.TabIndex = 13
        Me.btnNextFavorite.TabStop = False
        Me.btnNextFavorite.UseVisualStyleBackColor = False
        '
        'fdlgLoadCards
        '
        Me.fdlgLoadCards.DefaultExt = "mmbd"
        Me.fdlgLoadCards.FileName = "*.mmbd"
        Me.fdlgLoadCards.Title = "Brainstorm - Open Deck of Cards"
        '
        'fdlgSaveCards
        '
        Me.fdlgSaveCards.DefaultExt = "mmbd"
        Me.fdlgSaveCards.Title = "Brainstorm - Save Deck of Cards"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(280, 610)
        Me.Controls.Add(Me.btnCategorizeNRefine)
        Me.Controls.Add(Me.btnGenerateIdeas)
        Me.Controls.Add(Me.btnDefineChallenge)
        Me.Controls.Add(Me.pnlCard)
        Me.Controls.Add(Me.pnlDefineChallenge)
        Me.Controls.Add(Me.pnlGenerateIdeas)
        Me.Controls.Add(Me.pnlCategorizeNRefine)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(280, 0)
        Me.Name = "MainForm"
        Me.Text = "nna"
        Me.pnlGenerateIdeas.ResumeLayout(False)
        Me.pnlDefineChallenge.ResumeLayout(False)
        Me.pnlCategorizeNRefine.ResumeLayout(False)
        Me.pnlCategorizeNRefine.PerformLayout()
        Me.pnlCard.ResumeLayout(False)
        Me.pnlCard.PerformLayout()
        Me.pnlCardVisual.ResumeLayout(False)
        Me.pnlCardVisual.PerformLayout()
        Me.mnuCard.ResumeLayout(False)
        CType(Me.pbxImageSmall, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxImageBig, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnDefineChallenge As System.Windows.Forms.Button
    Friend WithEvents btnGenerateIdeas As System.Windows.Forms.Button
    Friend WithEvents btnCategorizeNRefine As System.Windows.Forms.Button
    Friend WithEvents pnlGenerateIdeas As System.Windows.Forms.Panel
    Friend WithEvents pnlCard As System.Windows.Forms.Panel
    Friend WithEvents btnFocusOnSelectedChallenge As System.Windows.Forms.Button
    Friend WithEvents btnPredefinedChallenges As System.Windows.Forms.Button
    Friend WithEvents btnCustomChallenges As System.Windows.Forms.Button
    Friend WithEvents lblChallengeCardHeader As System.Windows.Forms.Label
    Friend WithEvents pbxImageSmall As System.Windows.Forms.PictureBox
    Friend WithEvents pnlDefineChallenge As System.Windows.Forms.Panel
    Friend WithEvents btnEnterIdeas As System.Windows.Forms.Button
    Friend WithEvents pnlCategorizeNRefine As System.Windows.Forms.Panel
    Friend WithEvents btnAddCategorization As System.Windows.Forms.Button
    Friend WithEvents lstAddCategorization As System.Windows.Forms.ListBox
    Friend WithEvents cboAddCategorization As System.Windows.Forms.ComboBox
    Friend WithEvents lblAddCategorizationHeader As System.Windows.Forms.Label
    Friend WithEvents cboCardType As System.Windows.Forms.ComboBox
    Friend WithEvents lblAddRefinement As System.Windows.Forms.Label
    Friend WithEvents btnEditRefinement As System.Windows.Forms.Button
    Friend WithEvents btnAddRefinement As System.Windows.Forms.Button
    Friend WithEvents lstAddRefinement As System.Windows.Forms.ListBox
    Friend WithEvents cboAddRefinement As System.Windows.Forms.ComboBox
    Friend WithEvents lblAddRefinementHeader As System.Windows.Forms.Label
    Friend WithEvents lblAddCategorization As System.Windows.Forms.Label
    Friend WithEvents btnEditCategorization As System.Windows.Forms.Button
    Friend WithEvents lblInspirationCardHeader As System.Windows.Forms.Label
    Friend WithEvents btnDetach As System.Windows.Forms.Button
    Friend WithEvents btnNextFavorite As System.Windows.Forms.Button
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnPreviousFavorite As System.Windows.Forms.Button
    Friend WithEvents btnFavorite As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents mnuCard As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents NewCardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveCardDeckToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadCardDeckToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents fdlgLoadCards As System.Windows.Forms.OpenFileDialog
    Friend WithEvents fdlgSaveCards As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents txtPromptBig As System.Windows.Forms.TextBox
    Friend WithEvents txtWord As System.Windows.Forms.TextBox
    Friend WithEvents pnlCardVisual As System.Windows.Forms.Panel
    Friend WithEvents txtBacktext As System.Windows.Forms.TextBox
    Friend WithEvents pbxImageBig As System.Windows.Forms.PictureBox
    Friend WithEvents txtPromptSmall As System.Windows.Forms.TextBox
    Friend WithEvents EditCardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteCardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblDefineChallenge As System.Windows.Forms.RichTextBox
    Friend WithEvents lblGenerateIdeas As System.Windows.Forms.RichTextBox
    Friend WithEvents lblInspirationSeparator As System.Windows.Forms.Label
    Friend WithEvents lblChallengeSeparator As System.Windows.Forms.Label
    Friend WithEvents ttipMainForm As System.Windows.Forms.ToolTip

End Class
