<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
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
        Me.chkFocusWhenSelecting = New System.Windows.Forms.CheckBox
        Me.chkAutomaticRefresh = New System.Windows.Forms.CheckBox
        Me.lblFYStart = New System.Windows.Forms.Label
        Me.cboFYStart = New System.Windows.Forms.ComboBox
        Me.lblGroupRemovalPermission = New System.Windows.Forms.Label
        Me.cboGroupRemovalPermission = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'chkFocusWhenSelecting
        '
        Me.chkFocusWhenSelecting.AutoSize = True
        Me.chkFocusWhenSelecting.Location = New System.Drawing.Point(12, 12)
        Me.chkFocusWhenSelecting.Name = "chkFocusWhenSelecting"
        Me.chkFocusWhenSelecting.TabIndex = 0
        '
        'chkAutomaticRefresh
        '
        Me.chkAutomaticRefresh.AutoSize = True
        Me.chkAutomaticRefresh.Location = New System.Drawing.Point(12, 38)
        Me.chkAutomaticRefresh.Name = "chkAutomaticRefresh"
        Me.chkAutomaticRefresh.TabIndex = 1
        '
        'lblFYStart
        '
        Me.lblFYStart.AutoSize = True
        Me.lblFYStart.Location = New System.Drawing.Point(12, 70)
        Me.lblFYStart.Name = "lblFYStart"
        '
        'cboFYStart
        '
        Me.cboFYStart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFYStart.Location = New System.Drawing.Point(12, 88)
        Me.cboFYStart.Name = "cboFYStart"
        Me.cboFYStart.Size = New System.Drawing.Size(200, 21)
        Me.cboFYStart.TabIndex = 2
        '
        'lblGroupRemovalPermission
        '
        Me.lblGroupRemovalPermission.AutoSize = True
        Me.lblGroupRemovalPermission.Location = New System.Drawing.Point(12, 122)
        Me.lblGroupRemovalPermission.Name = "lblGroupRemovalPermission"
        '
        'cboGroupRemovalPermission
        '
        Me.cboGroupRemovalPermission.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGroupRemovalPermission.Location = New System.Drawing.Point(12, 140)
        Me.cboGroupRemovalPermission.Name = "cboGroupRemovalPermission"
        Me.cboGroupRemovalPermission.Size = New System.Drawing.Size(200, 21)
        Me.cboGroupRemovalPermission.TabIndex = 3
        '
        'frmOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 180)
        Me.Controls.Add(Me.chkFocusWhenSelecting)
        Me.Controls.Add(Me.chkAutomaticRefresh)
        Me.Controls.Add(Me.lblFYStart)
        Me.Controls.Add(Me.cboFYStart)
        Me.Controls.Add(Me.lblGroupRemovalPermission)
        Me.Controls.Add(Me.cboGroupRemovalPermission)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmOptions"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkFocusWhenSelecting As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutomaticRefresh As System.Windows.Forms.CheckBox
    Friend WithEvents lblFYStart As System.Windows.Forms.Label
    Friend WithEvents cboFYStart As System.Windows.Forms.ComboBox
    Friend WithEvents lblGroupRemovalPermission As System.Windows.Forms.Label
    Friend WithEvents cboGroupRemovalPermission As System.Windows.Forms.ComboBox
End Class
