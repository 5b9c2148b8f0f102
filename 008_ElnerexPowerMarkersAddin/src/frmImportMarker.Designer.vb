<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportMarker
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportMarker))
        Me.picIcon = New System.Windows.Forms.PictureBox
        Me.lblIconCaption = New System.Windows.Forms.Label
        Me.txtMarkerName = New System.Windows.Forms.TextBox
        Me.lblMarkerNameCaption = New System.Windows.Forms.Label
        Me.btnImport = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblMarkerName = New System.Windows.Forms.Label
        Me.btnSkipMarker = New System.Windows.Forms.Button
        Me.btnSkipGroup = New System.Windows.Forms.Button
        Me.panelIcon = New System.Windows.Forms.Panel
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelIcon.SuspendLayout()
        Me.SuspendLayout()
        '
        'picIcon
        '
        Me.picIcon.BackColor = System.Drawing.Color.White
        Me.picIcon.Location = New System.Drawing.Point(2, 2)
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(16, 16)
        Me.picIcon.TabIndex = 0
        Me.picIcon.TabStop = False
        '
        'lblIconCaption
        '
        Me.lblIconCaption.Location = New System.Drawing.Point(40, 11)
        Me.lblIconCaption.Name = "lblIconCaption"
        Me.lblIconCaption.Size = New System.Drawing.Size(426, 16)
        Me.lblIconCaption.TabIndex = 1
        Me.lblIconCaption.Text = "Import this marker?"
        Me.lblIconCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtMarkerName
        '
        Me.txtMarkerName.Location = New System.Drawing.Point(130, 35)
        Me.txtMarkerName.Name = "txtMarkerName"
        Me.txtMarkerName.Size = New System.Drawing.Size(373, 20)
        Me.txtMarkerName.TabIndex = 1
        '
        'lblMarkerNameCaption
        '
        Me.lblMarkerNameCaption.AutoSize = True
        Me.lblMarkerNameCaption.Location = New System.Drawing.Point(12, 39)
        Me.lblMarkerNameCaption.Name = "lblMarkerNameCaption"
        Me.lblMarkerNameCaption.Size = New System.Drawing.Size(72, 13)
        Me.lblMarkerNameCaption.TabIndex = 3
        Me.lblMarkerNameCaption.Text = "Marker name:"
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(420, 69)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(83, 24)
        Me.btnImport.TabIndex = 3
        Me.btnImport.Text = "Import"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(509, 69)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(73, 24)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblMarkerName
        '
        Me.lblMarkerName.Location = New System.Drawing.Point(127, 35)
        Me.lblMarkerName.Name = "lblMarkerName"
        Me.lblMarkerName.Size = New System.Drawing.Size(376, 20)
        Me.lblMarkerName.TabIndex = 6
        Me.lblMarkerName.Text = "Fixed name"
        Me.lblMarkerName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSkipMarker
        '
        Me.btnSkipMarker.AutoSize = True
        Me.btnSkipMarker.Location = New System.Drawing.Point(15, 69)
        Me.btnSkipMarker.Name = "btnSkipMarker"
        Me.btnSkipMarker.Size = New System.Drawing.Size(58, 24)
        Me.btnSkipMarker.TabIndex = 4
        Me.btnSkipMarker.Text = "Skip mkr"
        Me.btnSkipMarker.UseVisualStyleBackColor = True
        '
        'btnSkipGroup
        '
        Me.btnSkipGroup.AutoSize = True
        Me.btnSkipGroup.Location = New System.Drawing.Point(79, 69)
        Me.btnSkipGroup.Name = "btnSkipGroup"
        Me.btnSkipGroup.Size = New System.Drawing.Size(56, 24)
        Me.btnSkipGroup.TabIndex = 5
        Me.btnSkipGroup.Text = "Skip grp"
        Me.btnSkipGroup.UseVisualStyleBackColor = True
        '
        'panelIcon
        '
        Me.panelIcon.BackColor = System.Drawing.Color.White
        Me.panelIcon.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelIcon.Controls.Add(Me.picIcon)
        Me.panelIcon.Location = New System.Drawing.Point(13, 8)
        Me.panelIcon.Name = "panelIcon"
        Me.panelIcon.Size = New System.Drawing.Size(22, 22)
        Me.panelIcon.TabIndex = 10
        '
        'frmImportMarker
        '
        Me.AcceptButton = Me.btnImport
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(590, 101)
        Me.Controls.Add(Me.panelIcon)
        Me.Controls.Add(Me.btnSkipGroup)
        Me.Controls.Add(Me.btnSkipMarker)
        Me.Controls.Add(Me.lblMarkerName)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.lblMarkerNameCaption)
        Me.Controls.Add(Me.txtMarkerName)
        Me.Controls.Add(Me.lblIconCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportMarker"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Caption"
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelIcon.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lblIconCaption As System.Windows.Forms.Label
    Friend WithEvents txtMarkerName As System.Windows.Forms.TextBox
    Friend WithEvents lblMarkerNameCaption As System.Windows.Forms.Label
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblMarkerName As System.Windows.Forms.Label
    Friend WithEvents btnSkipMarker As System.Windows.Forms.Button
    Friend WithEvents btnSkipGroup As System.Windows.Forms.Button
    Friend WithEvents panelIcon As System.Windows.Forms.Panel
End Class
