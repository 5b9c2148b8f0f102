<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfig))
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnClear = New System.Windows.Forms.Button
        Me.btnDefcon = New System.Windows.Forms.Button
        Me.chkRollupCT = New System.Windows.Forms.CheckBox
        Me.btnImport = New System.Windows.Forms.Button
        Me.chkIgnoreLegends = New System.Windows.Forms.CheckBox
        Me.chkHideCompleted = New System.Windows.Forms.CheckBox
        Me.chkSetFromIndex = New System.Windows.Forms.CheckBox
        Me.pnlMarkerSet = New System.Windows.Forms.Panel
        Me.tblMarkerSet = New System.Windows.Forms.TableLayoutPanel
        Me.lblGroupHeading = New System.Windows.Forms.Label
        Me.lblBehaviourHeading = New System.Windows.Forms.Label
        Me.lblMutexHeading = New System.Windows.Forms.Label
        Me.lblOptionsHeading = New System.Windows.Forms.Label
        Me.lblImport = New System.Windows.Forms.Label
        Me.pnlMarkerSet.SuspendLayout()
        Me.tblMarkerSet.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnOK.Location = New System.Drawing.Point(419, 390)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 24)
        Me.btnOK.TabIndex = 10120
        Me.btnOK.Text = "Save"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(513, 390)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 24)
        Me.btnCancel.TabIndex = 10130
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnClear.Location = New System.Drawing.Point(199, 390)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(88, 24)
        Me.btnClear.TabIndex = 10100
        Me.btnClear.Text = "Clear all"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnDefcon
        '
        Me.btnDefcon.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnDefcon.Location = New System.Drawing.Point(293, 390)
        Me.btnDefcon.Name = "btnDefcon"
        Me.btnDefcon.Size = New System.Drawing.Size(120, 24)
        Me.btnDefcon.TabIndex = 10110
        Me.btnDefcon.Text = "Default"
        Me.btnDefcon.UseVisualStyleBackColor = True
        '
        'chkRollupCT
        '
        Me.chkRollupCT.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.chkRollupCT.AutoSize = True
        Me.chkRollupCT.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkRollupCT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRollupCT.Location = New System.Drawing.Point(469, 159)
        Me.chkRollupCT.Name = "chkRollupCT"
        Me.chkRollupCT.Size = New System.Drawing.Size(132, 17)
        Me.chkRollupCT.TabIndex = 10070
        Me.chkRollupCT.Text = "Roll up to central topic"
        Me.chkRollupCT.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnImport.AutoSize = True
        Me.btnImport.Location = New System.Drawing.Point(428, 94)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(173, 23)
        Me.btnImport.TabIndex = 10030
        Me.btnImport.Text = "Import orphan markers"
        Me.btnImport.UseVisualStyleBackColor = True
        Me.btnImport.Visible = False
        '
        'chkIgnoreLegends
        '
        Me.chkIgnoreLegends.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.chkIgnoreLegends.AutoSize = True
        Me.chkIgnoreLegends.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkIgnoreLegends.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIgnoreLegends.Location = New System.Drawing.Point(479, 136)
        Me.chkIgnoreLegends.Name = "chkIgnoreLegends"
        Me.chkIgnoreLegends.Size = New System.Drawing.Size(122, 17)
        Me.chkIgnoreLegends.TabIndex = 10060
        Me.chkIgnoreLegends.Text = "Ignore legend topics"
        Me.chkIgnoreLegends.UseVisualStyleBackColor = True
        '
        'chkHideCompleted
        '
        Me.chkHideCompleted.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.chkHideCompleted.AutoSize = True
        Me.chkHideCompleted.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkHideCompleted.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHideCompleted.Location = New System.Drawing.Point(461, 61)
        Me.chkHideCompleted.Name = "chkHideCompleted"
        Me.chkHideCompleted.Size = New System.Drawing.Size(140, 17)
        Me.chkHideCompleted.TabIndex = 10020
        Me.chkHideCompleted.Text = "Hide completed in Index"
        Me.chkHideCompleted.UseVisualStyleBackColor = True
        '
        'chkSetFromIndex
        '
        Me.chkSetFromIndex.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.chkSetFromIndex.AutoSize = True
        Me.chkSetFromIndex.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkSetFromIndex.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSetFromIndex.Location = New System.Drawing.Point(468, 38)
        Me.chkSetFromIndex.Name = "chkSetFromIndex"
        Me.chkSetFromIndex.Size = New System.Drawing.Size(133, 17)
        Me.chkSetFromIndex.TabIndex = 10010
        Me.chkSetFromIndex.Text = "Set markers from index"
        Me.chkSetFromIndex.UseVisualStyleBackColor = True
        '
        'pnlMarkerSet
        '
        Me.pnlMarkerSet.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pnlMarkerSet.AutoScroll = True
        Me.pnlMarkerSet.Controls.Add(Me.tblMarkerSet)
        Me.pnlMarkerSet.Location = New System.Drawing.Point(9, 9)
        Me.pnlMarkerSet.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlMarkerSet.Name = "pnlMarkerSet"
        Me.pnlMarkerSet.Size = New System.Drawing.Size(187, 69)
        Me.pnlMarkerSet.TabIndex = 7
        '
        'tblMarkerSet
        '
        Me.tblMarkerSet.AutoSize = True
        Me.tblMarkerSet.BackColor = System.Drawing.Color.White
        Me.tblMarkerSet.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.tblMarkerSet.ColumnCount = 2
        Me.tblMarkerSet.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.tblMarkerSet.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.tblMarkerSet.Controls.Add(Me.lblGroupHeading, 0, 0)
        Me.tblMarkerSet.Controls.Add(Me.lblBehaviourHeading, 1, 0)
        Me.tblMarkerSet.Location = New System.Drawing.Point(3, 3)
        Me.tblMarkerSet.Margin = New System.Windows.Forms.Padding(0)
        Me.tblMarkerSet.Name = "tblMarkerSet"
        Me.tblMarkerSet.RowCount = 1
        Me.tblMarkerSet.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tblMarkerSet.Size = New System.Drawing.Size(169, 32)
        Me.tblMarkerSet.TabIndex = 4
        '
        'lblGroupHeading
        '
        Me.lblGroupHeading.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGroupHeading.AutoSize = True
        Me.lblGroupHeading.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lblGroupHeading.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGroupHeading.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGroupHeading.Location = New System.Drawing.Point(1, 1)
        Me.lblGroupHeading.Margin = New System.Windows.Forms.Padding(0)
        Me.lblGroupHeading.Name = "lblGroupHeading"
        Me.lblGroupHeading.Padding = New System.Windows.Forms.Padding(3)
        Me.lblGroupHeading.Size = New System.Drawing.Size(83, 30)
        Me.lblGroupHeading.TabIndex = 0
        Me.lblGroupHeading.Text = "Group heading"
        Me.lblGroupHeading.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBehaviourHeading
        '
        Me.lblBehaviourHeading.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBehaviourHeading.AutoSize = True
        Me.lblBehaviourHeading.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lblBehaviourHeading.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBehaviourHeading.Location = New System.Drawing.Point(85, 1)
        Me.lblBehaviourHeading.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBehaviourHeading.Name = "lblBehaviourHeading"
        Me.lblBehaviourHeading.Padding = New System.Windows.Forms.Padding(3)
        Me.lblBehaviourHeading.Size = New System.Drawing.Size(83, 30)
        Me.lblBehaviourHeading.TabIndex = 3
        Me.lblBehaviourHeading.Text = "Behaviour"
        Me.lblBehaviourHeading.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMutexHeading
        '
        Me.lblMutexHeading.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMutexHeading.AutoSize = True
        Me.lblMutexHeading.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lblMutexHeading.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMutexHeading.Location = New System.Drawing.Point(6, 396)
        Me.lblMutexHeading.Margin = New System.Windows.Forms.Padding(0)
        Me.lblMutexHeading.Name = "lblMutexHeading"
        Me.lblMutexHeading.Padding = New System.Windows.Forms.Padding(3)
        Me.lblMutexHeading.Size = New System.Drawing.Size(42, 19)
        Me.lblMutexHeading.TabIndex = 2
        Me.lblMutexHeading.Text = "Mutex"
        Me.lblMutexHeading.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblOptionsHeading
        '
        Me.lblOptionsHeading.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblOptionsHeading.AutoSize = True
        Me.lblOptionsHeading.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOptionsHeading.Location = New System.Drawing.Point(551, 13)
        Me.lblOptionsHeading.Name = "lblOptionsHeading"
        Me.lblOptionsHeading.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.lblOptionsHeading.Size = New System.Drawing.Size(43, 23)
        Me.lblOptionsHeading.TabIndex = 10000
        Me.lblOptionsHeading.Text = "Options"
        '
        'lblImport
        '
        Me.lblImport.AutoSize = True
        Me.lblImport.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblImport.Location = New System.Drawing.Point(498, 120)
        Me.lblImport.Name = "lblImport"
        Me.lblImport.Size = New System.Drawing.Size(103, 13)
        Me.lblImport.TabIndex = 10040
        Me.lblImport.Text = "Orphaned markers..."
        Me.lblImport.Visible = False
        '
        'frmConfig
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(613, 424)
        Me.Controls.Add(Me.lblImport)
        Me.Controls.Add(Me.lblOptionsHeading)
        Me.Controls.Add(Me.pnlMarkerSet)
        Me.Controls.Add(Me.lblMutexHeading)
        Me.Controls.Add(Me.chkHideCompleted)
        Me.Controls.Add(Me.chkIgnoreLegends)
        Me.Controls.Add(Me.btnDefcon)
        Me.Controls.Add(Me.chkSetFromIndex)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chkRollupCT)
        Me.Controls.Add(Me.btnImport)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfig"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Caption"
        Me.pnlMarkerSet.ResumeLayout(False)
        Me.pnlMarkerSet.PerformLayout()
        Me.tblMarkerSet.ResumeLayout(False)
        Me.tblMarkerSet.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnDefcon As System.Windows.Forms.Button
    Friend WithEvents chkRollupCT As System.Windows.Forms.CheckBox
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents chkIgnoreLegends As System.Windows.Forms.CheckBox
    Friend WithEvents chkHideCompleted As System.Windows.Forms.CheckBox
    Friend WithEvents chkSetFromIndex As System.Windows.Forms.CheckBox
    Friend WithEvents pnlMarkerSet As System.Windows.Forms.Panel
    Friend WithEvents tblMarkerSet As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblMutexHeading As System.Windows.Forms.Label
    Friend WithEvents lblBehaviourHeading As System.Windows.Forms.Label
    Friend WithEvents lblGroupHeading As System.Windows.Forms.Label
    Friend WithEvents lblOptionsHeading As System.Windows.Forms.Label
    Friend WithEvents lblImport As System.Windows.Forms.Label
End Class
