<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOverwrite
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.picIcon = New System.Windows.Forms.PictureBox
        Me.lblHeader = New System.Windows.Forms.Label
        Me.lblBody = New System.Windows.Forms.Label
        Me.chkHide = New System.Windows.Forms.CheckBox
        Me.btnOverwrite = New System.Windows.Forms.Button
        Me.btnOverwriteAll = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picIcon
        '
        Me.picIcon.Image = CType(My.Resources.MmPowerMarkersAddin.question_32, System.Drawing.Image)
        Me.picIcon.Location = New System.Drawing.Point(6, 6)
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(32, 32)
        Me.picIcon.TabStop = False
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(44, 12)
        Me.lblHeader.Name = "lblHeader"
        '
        'lblBody
        '
        Me.lblBody.Location = New System.Drawing.Point(44, 44)
        Me.lblBody.Name = "lblBody"
        Me.lblBody.Size = New System.Drawing.Size(363, 37)
        '
        'chkHide
        '
        Me.chkHide.AutoSize = True
        Me.chkHide.Location = New System.Drawing.Point(50, 90)
        Me.chkHide.Name = "chkHide"
        Me.chkHide.TabIndex = 3
        '
        'btnOverwrite
        '
        Me.btnOverwrite.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOverwrite.Name = "btnOverwrite"
        Me.btnOverwrite.TabIndex = 0
        '
        'btnOverwriteAll
        '
        Me.btnOverwriteAll.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btnOverwriteAll.Name = "btnOverwriteAll"
        Me.btnOverwriteAll.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 2
        '
        'frmOverwrite
        '
        Me.AcceptButton = Me.btnOverwrite
        Me.CancelButton = Me.btnCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(413, 150)
        Me.Controls.Add(Me.picIcon)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.lblBody)
        Me.Controls.Add(Me.chkHide)
        Me.Controls.Add(Me.btnOverwrite)
        Me.Controls.Add(Me.btnOverwriteAll)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOverwrite"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents lblBody As System.Windows.Forms.Label
    Friend WithEvents chkHide As System.Windows.Forms.CheckBox
    Friend WithEvents btnOverwrite As System.Windows.Forms.Button
    Friend WithEvents btnOverwriteAll As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
