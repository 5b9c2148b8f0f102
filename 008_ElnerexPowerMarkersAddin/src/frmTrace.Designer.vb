<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTrace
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTrace))
    Me.ToolStrip = New System.Windows.Forms.ToolStrip
    Me.LabelIcon = New System.Windows.Forms.ToolStripLabel
    Me.LabelLevel = New System.Windows.Forms.ToolStripLabel
    Me.CboLevel = New System.Windows.Forms.ToolStripComboBox
    Me.BtnCopy = New System.Windows.Forms.ToolStripButton
    Me.BtnClear = New System.Windows.Forms.ToolStripButton
    Me.BtnClose = New System.Windows.Forms.ToolStripButton
    Me.TxtCommand = New System.Windows.Forms.ToolStripTextBox
    Me.BtnCommand = New System.Windows.Forms.ToolStripButton
    Me.txtTrace = New System.Windows.Forms.TextBox
    Me.ToolStrip.SuspendLayout()
    Me.SuspendLayout()
    '
    'ToolStrip
    '
    Me.ToolStrip.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
    Me.ToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LabelIcon, Me.LabelLevel, Me.CboLevel, Me.BtnCopy, Me.BtnClear, Me.BtnClose, Me.TxtCommand, Me.BtnCommand})
    Me.ToolStrip.Location = New System.Drawing.Point(0, 0)
    Me.ToolStrip.Name = "ToolStrip"
    Me.ToolStrip.Size = New System.Drawing.Size(659, 25)
    Me.ToolStrip.TabIndex = 7
    Me.ToolStrip.Text = "ToolStrip1"
    '
    'LabelIcon
    '
    Me.LabelIcon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.LabelIcon.Margin = New System.Windows.Forms.Padding(5, 0, 3, 0)
    Me.LabelIcon.Name = "LabelIcon"
    Me.LabelIcon.Size = New System.Drawing.Size(0, 25)
    Me.LabelIcon.Text = "ToolStripLabel1"
    Me.LabelIcon.ToolTipText = "Diagnostics Trace"
    '
    'LabelLevel
    '
    Me.LabelLevel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.LabelLevel.Name = "LabelLevel"
    Me.LabelLevel.Size = New System.Drawing.Size(36, 22)
    Me.LabelLevel.Text = "Level:"
    '
    'CboLevel
    '
    Me.CboLevel.Name = "CboLevel"
    Me.CboLevel.Size = New System.Drawing.Size(75, 25)
    '
    'BtnCopy
    '
    Me.BtnCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.BtnCopy.Image = My.Resources.MmPowerMarkersAddin._16_copy
    Me.BtnCopy.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.BtnCopy.Name = "BtnCopy"
    Me.BtnCopy.Size = New System.Drawing.Size(23, 22)
    Me.BtnCopy.Text = "ToolStripButton3"
    '
    'BtnClear
    '
    Me.BtnClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.BtnClear.Image = My.Resources.MmPowerMarkersAddin._16_clear
    Me.BtnClear.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.BtnClear.Name = "BtnClear"
    Me.BtnClear.Size = New System.Drawing.Size(23, 22)
    Me.BtnClear.Text = "ToolStripButton1"
    '
    'BtnClose
    '
    Me.BtnClose.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
    Me.BtnClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.BtnClose.Image = My.Resources.MmPowerMarkersAddin._16_close
    Me.BtnClose.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.BtnClose.Name = "BtnClose"
    Me.BtnClose.Size = New System.Drawing.Size(23, 22)
    '
    'TxtCommand
    '
    Me.TxtCommand.AcceptsReturn = True
    Me.TxtCommand.Name = "TxtCommand"
    Me.TxtCommand.Size = New System.Drawing.Size(100, 25)
    '
    'BtnCommand
    '
    Me.BtnCommand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.BtnCommand.Image = My.Resources.MmPowerMarkersAddin._16_dump
    Me.BtnCommand.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.BtnCommand.Name = "BtnCommand"
    Me.BtnCommand.Size = New System.Drawing.Size(23, 22)
    Me.BtnCommand.Text = "ToolStripButton2"
    '
    'txtTrace
    '
    Me.txtTrace.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.txtTrace.Location = New System.Drawing.Point(0, 28)
    Me.txtTrace.Multiline = True
    Me.txtTrace.Name = "txtTrace"
    Me.txtTrace.ScrollBars = System.Windows.Forms.ScrollBars.Both
    Me.txtTrace.Size = New System.Drawing.Size(659, 428)
    Me.txtTrace.TabIndex = 8
    Me.txtTrace.WordWrap = False
    '
    'frmTrace
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.WhiteSmoke
    Me.ClientSize = New System.Drawing.Size(659, 492)
    Me.Controls.Add(Me.txtTrace)
    Me.Controls.Add(Me.ToolStrip)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "frmTrace"
    Me.ShowInTaskbar = False
    Me.Text = "frmTrace"
    Me.ToolStrip.ResumeLayout(False)
    Me.ToolStrip.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents ToolStrip As System.Windows.Forms.ToolStrip
  Friend WithEvents LabelIcon As System.Windows.Forms.ToolStripLabel
  Friend WithEvents LabelLevel As System.Windows.Forms.ToolStripLabel
  Friend WithEvents CboLevel As System.Windows.Forms.ToolStripComboBox
  Friend WithEvents BtnCopy As System.Windows.Forms.ToolStripButton
  Friend WithEvents BtnClear As System.Windows.Forms.ToolStripButton
  Friend WithEvents BtnClose As System.Windows.Forms.ToolStripButton
  Friend WithEvents TxtCommand As System.Windows.Forms.ToolStripTextBox
  Friend WithEvents BtnCommand As System.Windows.Forms.ToolStripButton
  Friend WithEvents txtTrace As System.Windows.Forms.TextBox
End Class
