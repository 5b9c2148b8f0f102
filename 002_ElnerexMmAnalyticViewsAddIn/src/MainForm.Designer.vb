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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlAxes = New System.Windows.Forms.Panel
        Me.lblXName = New System.Windows.Forms.Label
        Me.txtXName = New System.Windows.Forms.TextBox
        Me.lblYName = New System.Windows.Forms.Label
        Me.txtYName = New System.Windows.Forms.TextBox
        Me.btnSave = New System.Windows.Forms.Button
        Me.pnlChart = New System.Windows.Forms.Panel
        Me.pnlAxes.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlAxes
        '
        Me.pnlAxes.Controls.Add(Me.lblXName)
        Me.pnlAxes.Controls.Add(Me.txtXName)
        Me.pnlAxes.Controls.Add(Me.lblYName)
        Me.pnlAxes.Controls.Add(Me.txtYName)
        Me.pnlAxes.Controls.Add(Me.btnSave)
        Me.pnlAxes.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAxes.Name = "pnlAxes"
        Me.pnlAxes.Size = New System.Drawing.Size(584, 34)
        '
        'lblXName
        '
        Me.lblXName.Location = New System.Drawing.Point(8, 10)
        Me.lblXName.Name = "lblXName"
        Me.lblXName.Size = New System.Drawing.Size(50, 16)
        Me.lblXName.Text = "X axis"
        '
        'txtXName
        '
        Me.txtXName.Location = New System.Drawing.Point(60, 7)
        Me.txtXName.Name = "txtXName"
        Me.txtXName.Size = New System.Drawing.Size(170, 20)
        Me.txtXName.TabIndex = 0
        '
        'lblYName
        '
        Me.lblYName.Location = New System.Drawing.Point(240, 10)
        Me.lblYName.Name = "lblYName"
        Me.lblYName.Size = New System.Drawing.Size(50, 16)
        Me.lblYName.Text = "Y axis"
        '
        'txtYName
        '
        Me.txtYName.Location = New System.Drawing.Point(292, 7)
        Me.txtYName.Name = "txtYName"
        Me.txtYName.Size = New System.Drawing.Size(170, 20)
        Me.txtYName.TabIndex = 1
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(472, 5)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "Save"
        '
        'pnlChart
        '
        Me.pnlChart.BackColor = System.Drawing.Color.White
        Me.pnlChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlChart.Name = "pnlChart"
        '
        'MainForm
        '
        Me.ClientSize = New System.Drawing.Size(584, 484)
        Me.Controls.Add(Me.pnlChart)
        Me.Controls.Add(Me.pnlAxes)
        Me.Name = "MainForm"
        Me.pnlAxes.ResumeLayout(False)
        Me.pnlAxes.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlAxes As System.Windows.Forms.Panel
    Friend WithEvents lblXName As System.Windows.Forms.Label
    Friend WithEvents txtXName As System.Windows.Forms.TextBox
    Friend WithEvents lblYName As System.Windows.Forms.Label
    Friend WithEvents txtYName As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents pnlChart As System.Windows.Forms.Panel
End Class
