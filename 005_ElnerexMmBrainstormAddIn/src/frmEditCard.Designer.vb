<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditCard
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
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.lblText = New System.Windows.Forms.Label
        Me.txtText = New System.Windows.Forms.TextBox
        Me.lblWord = New System.Windows.Forms.Label
        Me.txtWord = New System.Windows.Forms.TextBox
        Me.lblImage = New System.Windows.Forms.Label
        Me.txtImage = New System.Windows.Forms.TextBox
        Me.lblBackText = New System.Windows.Forms.Label
        Me.txtBackText = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'lblText
        '
        Me.lblText.AutoSize = True
        Me.lblText.Location = New System.Drawing.Point(3, 9)
        Me.lblText.Name = "lblText"
        Me.lblText.TabIndex = 1
        Me.lblText.Text = "Text"
        '
        'txtText
        '
        Me.txtText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtText.Location = New System.Drawing.Point(6, 25)
        Me.txtText.Multiline = True
        Me.txtText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtText.Name = "txtText"
        Me.txtText.Size = New System.Drawing.Size(265, 60)
        Me.txtText.TabIndex = 0
        '
        'lblWord
        '
        Me.lblWord.AutoSize = True
        Me.lblWord.Location = New System.Drawing.Point(3, 93)
        Me.lblWord.Name = "lblWord"
        Me.lblWord.TabIndex = 3
        Me.lblWord.Text = "Word"
        '
        'txtWord
        '
        Me.txtWord.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWord.Location = New System.Drawing.Point(6, 109)
        Me.txtWord.Name = "txtWord"
        Me.txtWord.Size = New System.Drawing.Size(265, 20)
        Me.txtWord.TabIndex = 2
        '
        'lblImage
        '
        Me.lblImage.AutoSize = True
        Me.lblImage.Location = New System.Drawing.Point(3, 137)
        Me.lblImage.Name = "lblImage"
        Me.lblImage.TabIndex = 5
        Me.lblImage.Text = "Image"
        '
        'txtImage
        '
        Me.txtImage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtImage.Location = New System.Drawing.Point(6, 153)
        Me.txtImage.Name = "txtImage"
        Me.txtImage.Size = New System.Drawing.Size(265, 20)
        Me.txtImage.TabIndex = 4
        '
        'lblBackText
        '
        Me.lblBackText.AutoSize = True
        Me.lblBackText.Location = New System.Drawing.Point(3, 181)
        Me.lblBackText.Name = "lblBackText"
        Me.lblBackText.TabIndex = 7
        Me.lblBackText.Text = "Back text"
        '
        'txtBackText
        '
        Me.txtBackText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBackText.Location = New System.Drawing.Point(6, 197)
        Me.txtBackText.Multiline = True
        Me.txtBackText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtBackText.Name = "txtBackText"
        Me.txtBackText.Size = New System.Drawing.Size(265, 60)
        Me.txtBackText.TabIndex = 6
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Location = New System.Drawing.Point(114, 265)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(76, 23)
        Me.OK_Button.TabIndex = 8
        Me.OK_Button.Text = "Save"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(195, 265)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(76, 23)
        Me.Cancel_Button.TabIndex = 9
        Me.Cancel_Button.Text = "Cancel"
        '
        'frmEditCard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(282, 297)
        Me.Controls.Add(Me.txtText)
        Me.Controls.Add(Me.lblText)
        Me.Controls.Add(Me.txtWord)
        Me.Controls.Add(Me.lblWord)
        Me.Controls.Add(Me.txtImage)
        Me.Controls.Add(Me.lblImage)
        Me.Controls.Add(Me.txtBackText)
        Me.Controls.Add(Me.lblBackText)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditCard"
        Me.ShowInTaskbar = False
        Me.Text = "Brainstorm - Card"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents txtText As System.Windows.Forms.TextBox
    Friend WithEvents lblWord As System.Windows.Forms.Label
    Friend WithEvents txtWord As System.Windows.Forms.TextBox
    Friend WithEvents lblImage As System.Windows.Forms.Label
    Friend WithEvents txtImage As System.Windows.Forms.TextBox
    Friend WithEvents lblBackText As System.Windows.Forms.Label
    Friend WithEvents txtBackText As System.Windows.Forms.TextBox

End Class
