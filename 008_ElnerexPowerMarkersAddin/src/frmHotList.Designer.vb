<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHotList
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
        Me.tipAuto = New System.Windows.Forms.ToolTip(Me.components)
        Me.tipConfigure = New System.Windows.Forms.ToolTip(Me.components)
        Me.tipCopy = New System.Windows.Forms.ToolTip(Me.components)
        Me.tsHotList = New System.Windows.Forms.ToolStrip
        Me.tsbtnAuto = New System.Windows.Forms.ToolStripButton
        Me.tsbtnConfigure = New System.Windows.Forms.ToolStripButton
        Me.tsbtnCopy = New System.Windows.Forms.ToolStripButton
        Me.tsbtnUpdate = New System.Windows.Forms.ToolStripButton
        Me.lblListStatus = New System.Windows.Forms.Label
        Me.linkListStatus = New System.Windows.Forms.LinkLabel
        Me.mnuGroupContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmdGroupContext = New System.Windows.Forms.ToolStripMenuItem
        Me.lblListEmpty = New System.Windows.Forms.Label
        Me.tsHotList.SuspendLayout()
        Me.mnuGroupContext.SuspendLayout()
        Me.SuspendLayout()
        '
        'tsHotList
        '
        Me.tsHotList.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsHotList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbtnAuto, Me.tsbtnConfigure, Me.tsbtnCopy, Me.tsbtnUpdate})
        Me.tsHotList.Location = New System.Drawing.Point(0, 0)
        Me.tsHotList.Name = "tsHotList"
        Me.tsHotList.Size = New System.Drawing.Size(263, 25)
        Me.tsHotList.TabIndex = 31
        Me.tsHotList.Text = "ToolStrip1"
        '
        'tsbtnAuto
        '
        Me.tsbtnAuto.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnAuto.Image = My.Resources.MmPowerMarkersAddin.PowerMarkersAuto16x16
        Me.tsbtnAuto.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnAuto.Name = "tsbtnAuto"
        Me.tsbtnAuto.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnAuto.Text = "ToolStripButton1"
        '
        'tsbtnConfigure
        '
        Me.tsbtnConfigure.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnConfigure.Image = My.Resources.MmPowerMarkersAddin.PowerMarkersConfigure16x16
        Me.tsbtnConfigure.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnConfigure.Name = "tsbtnConfigure"
        Me.tsbtnConfigure.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnConfigure.Text = "ToolStripButton1"
        '
        'tsbtnCopy
        '
        Me.tsbtnCopy.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbtnCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnCopy.Image = My.Resources.MmPowerMarkersAddin._16_copy
        Me.tsbtnCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnCopy.Name = "tsbtnCopy"
        Me.tsbtnCopy.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnCopy.Text = "ToolStripButton1"
        '
        'tsbtnUpdate
        '
        Me.tsbtnUpdate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnUpdate.Image = My.Resources.MmPowerMarkersAddin.PowerMarkersUpdate16x16
        Me.tsbtnUpdate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnUpdate.Name = "tsbtnUpdate"
        Me.tsbtnUpdate.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnUpdate.Text = "ToolStripButton1"
        '
        'lblListStatus
        '
        Me.lblListStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblListStatus.Location = New System.Drawing.Point(12, 114)
        Me.lblListStatus.Name = "lblListStatus"
        Me.lblListStatus.Size = New System.Drawing.Size(239, 35)
        Me.lblListStatus.TabIndex = 32
        Me.lblListStatus.Text = "List status"
        Me.lblListStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblListStatus.Visible = False
        '
        'linkListStatus
        '
        Me.linkListStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.linkListStatus.Location = New System.Drawing.Point(0, 149)
        Me.linkListStatus.Name = "linkListStatus"
        Me.linkListStatus.Size = New System.Drawing.Size(263, 13)
        Me.linkListStatus.TabIndex = 33
        Me.linkListStatus.TabStop = True
        Me.linkListStatus.Text = "List link"
        Me.linkListStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.linkListStatus.Visible = False
        '
        'mnuGroupContext
        '
        Me.mnuGroupContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdGroupContext})
        Me.mnuGroupContext.Name = "mnuTreeView"
        Me.mnuGroupContext.Size = New System.Drawing.Size(200, 26)
        '
        'cmdGroupContext
        '
        Me.cmdGroupContext.Name = "cmdGroupContext"
        Me.cmdGroupContext.Size = New System.Drawing.Size(199, 22)
        Me.cmdGroupContext.Text = "group context command 1"
        '
        'lblListEmpty
        '
        Me.lblListEmpty.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblListEmpty.BackColor = System.Drawing.Color.White
        Me.lblListEmpty.Location = New System.Drawing.Point(12, 114)
        Me.lblListEmpty.Name = "lblListEmpty"
        Me.lblListEmpty.Size = New System.Drawing.Size(239, 35)
        Me.lblListEmpty.TabIndex = 35
        Me.lblListEmpty.Text = "List empty"
        Me.lblListEmpty.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblListEmpty.Visible = False
        '
        'frmHotList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(263, 240)
        Me.Controls.Add(Me.tsHotList)
        Me.Controls.Add(Me.lblListStatus)
        Me.Controls.Add(Me.lblListEmpty)
        Me.Controls.Add(Me.linkListStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHotList"
        Me.ShowInTaskbar = False
        Me.Text = "frmHotList"
        Me.tsHotList.ResumeLayout(False)
        Me.tsHotList.PerformLayout()
        Me.mnuGroupContext.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tipAuto As System.Windows.Forms.ToolTip
    Friend WithEvents tipConfigure As System.Windows.Forms.ToolTip
    Friend WithEvents tipCopy As System.Windows.Forms.ToolTip
    Friend WithEvents tsHotList As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbtnAuto As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnConfigure As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnUpdate As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblListStatus As System.Windows.Forms.Label
    Friend WithEvents linkListStatus As System.Windows.Forms.LinkLabel
    Friend WithEvents mnuGroupContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmdGroupContext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblListEmpty As System.Windows.Forms.Label
End Class
