<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditBranches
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
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("sdfsdf")
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("sdfsdfsdf")
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.lblBranchSet = New System.Windows.Forms.Label
        Me.txtBranches = New System.Windows.Forms.TextBox
        Me.lblBranches = New System.Windows.Forms.Label
        Me.btnReset = New System.Windows.Forms.Button
        Me.ttipEditBranches = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnCreateSet = New System.Windows.Forms.Button
        Me.btnDeleteSet = New System.Windows.Forms.Button
        Me.lstBranchSet = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 47.70115!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 52.29885!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(320, 166)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(174, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(4, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(74, 23)
        Me.OK_Button.TabIndex = 2
        Me.OK_Button.Text = "Save"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(89, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(78, 23)
        Me.Cancel_Button.TabIndex = 3
        Me.Cancel_Button.Text = "Cancel"
        '
        'lblBranchSet
        '
        Me.lblBranchSet.AutoSize = True
        Me.lblBranchSet.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBranchSet.Location = New System.Drawing.Point(12, 9)
        Me.lblBranchSet.Name = "lblBranchSet"
        Me.lblBranchSet.Size = New System.Drawing.Size(59, 13)
        Me.lblBranchSet.TabIndex = 5
        Me.lblBranchSet.Text = "Branch Set"
        '
        'txtBranches
        '
        Me.txtBranches.AcceptsReturn = True
        Me.txtBranches.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBranches.Location = New System.Drawing.Point(224, 32)
        Me.txtBranches.Multiline = True
        Me.txtBranches.Name = "txtBranches"
        Me.txtBranches.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtBranches.Size = New System.Drawing.Size(266, 124)
        Me.txtBranches.TabIndex = 1
        '
        'lblBranches
        '
        Me.lblBranches.AutoSize = True
        Me.lblBranches.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBranches.Location = New System.Drawing.Point(224, 9)
        Me.lblBranches.Name = "lblBranches"
        Me.lblBranches.Size = New System.Drawing.Size(51, 13)
        Me.lblBranches.TabIndex = 8
        Me.lblBranches.Text = "Branches"
        '
        'btnReset
        '
        Me.btnReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnReset.Location = New System.Drawing.Point(92, 169)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(208, 24)
        Me.btnReset.TabIndex = 9
        Me.btnReset.TabStop = False
        Me.btnReset.Text = "Reset to Default"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'btnCreateSet
        '
        Me.btnCreateSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCreateSet.Location = New System.Drawing.Point(16, 171)
        Me.btnCreateSet.Name = "btnCreateSet"
        Me.btnCreateSet.Size = New System.Drawing.Size(22, 20)
        Me.btnCreateSet.TabIndex = 10
        Me.btnCreateSet.TabStop = False
        Me.btnCreateSet.Text = "+"
        Me.btnCreateSet.UseVisualStyleBackColor = True
        '
        'btnDeleteSet
        '
        Me.btnDeleteSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteSet.Location = New System.Drawing.Point(44, 171)
        Me.btnDeleteSet.Name = "btnDeleteSet"
        Me.btnDeleteSet.Size = New System.Drawing.Size(22, 20)
        Me.btnDeleteSet.TabIndex = 11
        Me.btnDeleteSet.TabStop = False
        Me.btnDeleteSet.Text = "-"
        Me.btnDeleteSet.UseVisualStyleBackColor = True
        '
        'lstBranchSet
        '
        Me.lstBranchSet.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.lstBranchSet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstBranchSet.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lstBranchSet.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstBranchSet.HideSelection = False
        Me.lstBranchSet.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2})
        Me.lstBranchSet.LabelEdit = True
        Me.lstBranchSet.LabelWrap = False
        Me.lstBranchSet.Location = New System.Drawing.Point(8, 32)
        Me.lstBranchSet.MultiSelect = False
        Me.lstBranchSet.Name = "lstBranchSet"
        Me.lstBranchSet.Size = New System.Drawing.Size(208, 124)
        Me.lstBranchSet.TabIndex = 12
        Me.lstBranchSet.UseCompatibleStateImageBehavior = False
        Me.lstBranchSet.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 186
        '
        'frmEditBranches
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(514, 207)
        Me.Controls.Add(Me.lstBranchSet)
        Me.Controls.Add(Me.btnDeleteSet)
        Me.Controls.Add(Me.btnCreateSet)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.lblBranches)
        Me.Controls.Add(Me.txtBranches)
        Me.Controls.Add(Me.lblBranchSet)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(522, 202)
        Me.Name = "frmEditBranches"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Brainstorm - Edit Branches"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents lblBranchSet As System.Windows.Forms.Label
    Friend WithEvents txtBranches As System.Windows.Forms.TextBox
    Friend WithEvents lblBranches As System.Windows.Forms.Label
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents ttipEditBranches As System.Windows.Forms.ToolTip
    Friend WithEvents btnCreateSet As System.Windows.Forms.Button
    Friend WithEvents btnDeleteSet As System.Windows.Forms.Button
    Friend WithEvents lstBranchSet As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader

End Class
