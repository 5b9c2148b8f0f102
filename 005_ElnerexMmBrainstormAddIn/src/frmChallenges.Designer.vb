<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChallenges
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
        Me.components = New System.ComponentModel.Container()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.tabChallenges = New System.Windows.Forms.TabControl()
        Me.tabCustomChallenge = New System.Windows.Forms.TabPage()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.lblNotes = New System.Windows.Forms.Label()
        Me.txtChallenge = New System.Windows.Forms.TextBox()
        Me.lblChallenge = New System.Windows.Forms.Label()
        Me.tabPredefinedChallenges = New System.Windows.Forms.TabPage()
        Me.lstChallenges = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.pnlChallenges = New System.Windows.Forms.Panel()
        Me.pnlChallengesEdit = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.txtChallengesEdit = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.fdlgImport = New System.Windows.Forms.OpenFileDialog()
        Me.fdlgExport = New System.Windows.Forms.SaveFileDialog()
        Me.ttipChallenges = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.tabChallenges.SuspendLayout()
        Me.tabCustomChallenge.SuspendLayout()
        Me.tabPredefinedChallenges.SuspendLayout()
        Me.pnlChallenges.SuspendLayout()
        Me.pnlChallengesEdit.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 63.05419!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 36.94581!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(315, 221)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(203, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(4, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(119, 23)
        Me.OK_Button.TabIndex = 2
        Me.OK_Button.Text = "Add to map"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(133, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(64, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Close"
        '
        'tabChallenges
        '
        Me.tabChallenges.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabChallenges.Controls.Add(Me.tabCustomChallenge)
        Me.tabChallenges.Controls.Add(Me.tabPredefinedChallenges)
        Me.tabChallenges.Location = New System.Drawing.Point(3, 3)
        Me.tabChallenges.Name = "tabChallenges"
        Me.tabChallenges.SelectedIndex = 0
        Me.tabChallenges.Size = New System.Drawing.Size(515, 215)
        Me.tabChallenges.TabIndex = 0
        '
        'tabCustomChallenge
        '
        Me.tabCustomChallenge.Controls.Add(Me.txtNotes)
        Me.tabCustomChallenge.Controls.Add(Me.lblNotes)
        Me.tabCustomChallenge.Controls.Add(Me.txtChallenge)
        Me.tabCustomChallenge.Controls.Add(Me.lblChallenge)
        Me.tabCustomChallenge.Location = New System.Drawing.Point(4, 22)
        Me.tabCustomChallenge.Name = "tabCustomChallenge"
        Me.tabCustomChallenge.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCustomChallenge.Size = New System.Drawing.Size(507, 189)
        Me.tabCustomChallenge.TabIndex = 0
        Me.tabCustomChallenge.Text = "Custom Challenge"
        Me.tabCustomChallenge.UseVisualStyleBackColor = True
        '
        'txtNotes
        '
        Me.txtNotes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNotes.Location = New System.Drawing.Point(9, 97)
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotes.Size = New System.Drawing.Size(456, 86)
        Me.txtNotes.TabIndex = 1
        '
        'lblNotes
        '
        Me.lblNotes.AutoSize = True
        Me.lblNotes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotes.Location = New System.Drawing.Point(6, 81)
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.Size = New System.Drawing.Size(84, 13)
        Me.lblNotes.TabIndex = 2
        Me.lblNotes.Text = "Notes (optional)"
        '
        'txtChallenge
        '
        Me.txtChallenge.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtChallenge.Location = New System.Drawing.Point(9, 38)
        Me.txtChallenge.Multiline = True
        Me.txtChallenge.Name = "txtChallenge"
        Me.txtChallenge.Size = New System.Drawing.Size(456, 20)
        Me.txtChallenge.TabIndex = 0
        '
        'lblChallenge
        '
        Me.lblChallenge.AutoSize = True
        Me.lblChallenge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChallenge.Location = New System.Drawing.Point(6, 22)
        Me.lblChallenge.Name = "lblChallenge"
        Me.lblChallenge.Size = New System.Drawing.Size(54, 13)
        Me.lblChallenge.TabIndex = 0
        Me.lblChallenge.Text = "Challenge"
        '
        'tabPredefinedChallenges
        '
        Me.tabPredefinedChallenges.Controls.Add(Me.lstChallenges)
        Me.tabPredefinedChallenges.Controls.Add(Me.Label1)
        Me.tabPredefinedChallenges.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabPredefinedChallenges.Location = New System.Drawing.Point(4, 22)
        Me.tabPredefinedChallenges.Name = "tabPredefinedChallenges"
        Me.tabPredefinedChallenges.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPredefinedChallenges.Size = New System.Drawing.Size(507, 189)
        Me.tabPredefinedChallenges.TabIndex = 1
        Me.tabPredefinedChallenges.Text = "Predefined Challenges"
        Me.tabPredefinedChallenges.UseVisualStyleBackColor = True
        '
        'lstChallenges
        '
        Me.lstChallenges.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstChallenges.FormattingEnabled = True
        Me.lstChallenges.HorizontalScrollbar = True
        Me.lstChallenges.Location = New System.Drawing.Point(9, 23)
        Me.lstChallenges.Name = "lstChallenges"
        Me.lstChallenges.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstChallenges.Size = New System.Drawing.Size(486, 147)
        Me.lstChallenges.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Select a challenge"
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEdit.Location = New System.Drawing.Point(7, 224)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(89, 23)
        Me.btnEdit.TabIndex = 0
        Me.btnEdit.Text = "Edit..."
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'pnlChallenges
        '
        Me.pnlChallenges.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlChallenges.Controls.Add(Me.TableLayoutPanel1)
        Me.pnlChallenges.Controls.Add(Me.btnEdit)
        Me.pnlChallenges.Controls.Add(Me.tabChallenges)
        Me.pnlChallenges.Location = New System.Drawing.Point(1, 1)
        Me.pnlChallenges.Name = "pnlChallenges"
        Me.pnlChallenges.Size = New System.Drawing.Size(521, 253)
        Me.pnlChallenges.TabIndex = 3
        '
        'pnlChallengesEdit
        '
        Me.pnlChallengesEdit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlChallengesEdit.Controls.Add(Me.btnCancel)
        Me.pnlChallengesEdit.Controls.Add(Me.btnSave)
        Me.pnlChallengesEdit.Controls.Add(Me.btnReset)
        Me.pnlChallengesEdit.Controls.Add(Me.btnExport)
        Me.pnlChallengesEdit.Controls.Add(Me.btnImport)
        Me.pnlChallengesEdit.Controls.Add(Me.txtChallengesEdit)
        Me.pnlChallengesEdit.Controls.Add(Me.Label2)
        Me.pnlChallengesEdit.Location = New System.Drawing.Point(1, 1)
        Me.pnlChallengesEdit.Name = "pnlChallengesEdit"
        Me.pnlChallengesEdit.Size = New System.Drawing.Size(521, 250)
        Me.pnlChallengesEdit.TabIndex = 4
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(443, 224)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(69, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(371, 224)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(68, 23)
        Me.btnSave.TabIndex = 6
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnReset.Location = New System.Drawing.Point(172, 224)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(196, 23)
        Me.btnReset.TabIndex = 5
        Me.btnReset.Text = "Reset to Default"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExport.Location = New System.Drawing.Point(88, 224)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(80, 23)
        Me.btnExport.TabIndex = 4
        Me.btnExport.Text = "Export..."
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnImport.Location = New System.Drawing.Point(4, 224)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(80, 23)
        Me.btnImport.TabIndex = 3
        Me.btnImport.Text = "Import..."
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'txtChallengesEdit
        '
        Me.txtChallengesEdit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtChallengesEdit.Location = New System.Drawing.Point(7, 47)
        Me.txtChallengesEdit.Multiline = True
        Me.txtChallengesEdit.Name = "txtChallengesEdit"
        Me.txtChallengesEdit.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtChallengesEdit.Size = New System.Drawing.Size(503, 171)
        Me.txtChallengesEdit.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(7, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(109, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Edit challenges below"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 37.26708!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 62.73292!))
        Me.TableLayoutPanel2.Controls.Add(Me.Button1, 1, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(200, 100)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button1.Location = New System.Drawing.Point(94, 38)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(86, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Add to map"
        '
        'Button2
        '
        Me.Button2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(3, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(53, 23)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Close"
        '
        'fdlgImport
        '
        Me.fdlgImport.DefaultExt = "mmbc"
        Me.fdlgImport.FileName = "*.mmbc"
        Me.fdlgImport.Title = "Brainstorm - Import Challenges"
        '
        'fdlgExport
        '
        Me.fdlgExport.DefaultExt = "mmbc"
        Me.fdlgExport.FileName = "*.mmbc"
        Me.fdlgExport.Title = "Brainstorm - Export Challenges"
        '
        'frmChallenges
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(532, 256)
        Me.Controls.Add(Me.pnlChallenges)
        Me.Controls.Add(Me.pnlChallengesEdit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(540, 280)
        Me.Name = "frmChallenges"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Brainstorm - Challenges"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.tabChallenges.ResumeLayout(False)
        Me.tabCustomChallenge.ResumeLayout(False)
        Me.tabCustomChallenge.PerformLayout()
        Me.tabPredefinedChallenges.ResumeLayout(False)
        Me.tabPredefinedChallenges.PerformLayout()
        Me.pnlChallenges.ResumeLayout(False)
        Me.pnlChallengesEdit.ResumeLayout(False)
        Me.pnlChallengesEdit.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents tabChallenges As System.Windows.Forms.TabControl
    Friend WithEvents tabCustomChallenge As System.Windows.Forms.TabPage
    Friend WithEvents tabPredefinedChallenges As System.Windows.Forms.TabPage
    Friend WithEvents txtNotes As System.Windows.Forms.TextBox
    Friend WithEvents lblNotes As System.Windows.Forms.Label
    Friend WithEvents txtChallenge As System.Windows.Forms.TextBox
    Friend WithEvents lblChallenge As System.Windows.Forms.Label
    Friend WithEvents lstChallenges As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents pnlChallenges As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents pnlChallengesEdit As System.Windows.Forms.Panel
    Friend WithEvents txtChallengesEdit As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents fdlgImport As System.Windows.Forms.OpenFileDialog
    Friend WithEvents fdlgExport As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ttipChallenges As System.Windows.Forms.ToolTip

End Class
