''' <summary>
''' Provides the diagnostics pane's controls over the shared Utilities.o_Trace object. On load it
''' sets localized captions through Utilities.f_Format and fills the level list from the trace level
''' enum. Later clicks, level changes, typed commands and closing are all passed on to o_Trace. The
''' list order built in p_Load must follow the enum order, because the level handler casts the
''' selected index straight to a level. Resizing keeps the trace text box filling the area below the
''' tool strip.
''' </summary>
Friend Class frmTrace

  Private Sub frmTrace_Load _
  ( _
  ByVal sender As System.Object, _
  ByVal e As System.EventArgs _
  ) Handles MyBase.Load
    p_Load()
  End Sub

  Friend Sub p_Load()

    With Me
      .ToolStrip.GripStyle = ToolStripGripStyle.Hidden
      .LabelIcon.ToolTipText = Utilities.f_Format("Diagnostics")
      .LabelLevel.Text = Utilities.f_Format("Level")
      .BtnCopy.ToolTipText = Utilities.f_Format("Copy Diagnostics history to Clipboard")
      .BtnClear.ToolTipText = Utilities.f_Format("Clear Diagnostics history")
      .TxtCommand.Text = ""
      .BtnCommand.ToolTipText = Utilities.f_Format("Output report to Diagnostics history")
      .BtnClose.ToolTipText = Utilities.f_Format("Deactivate Diagnostics task pane")

      If Not Utilities.o_Trace Is Nothing Then
        .CboLevel.Items.Clear()
        .CboLevel.Items.Add(Utilities.f_CleanEnumName(clsTracePane.enumTraceLevel.trl_ERROR.ToString))
        .CboLevel.Items.Add(Utilities.f_CleanEnumName(clsTracePane.enumTraceLevel.trl_Normal.ToString))
        .CboLevel.Items.Add(Utilities.f_CleanEnumName(clsTracePane.enumTraceLevel.trl_Debug.ToString))
        .CboLevel.Items.Add(Utilities.f_CleanEnumName(clsTracePane.enumTraceLevel.trl_Events.ToString))
        ' Setting SelectedIndex here raises SelectedIndexChanged, which writes the same level back
        ' to o_Trace.
        .CboLevel.SelectedIndex = Utilities.o_Trace.Level
        ' The command box and button are enabled only at Debug or a more verbose level, and this
        ' is decided only on load, not when the level is changed later.
        .TxtCommand.Enabled = Utilities.o_Trace.Level >= clsTracePane.enumTraceLevel.trl_Debug
        .BtnCommand.Enabled = Utilities.o_Trace.Level >= clsTracePane.enumTraceLevel.trl_Debug
      End If

    End With
  End Sub

  Private Sub CboLevel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboLevel.SelectedIndexChanged
    ' The list index is the level value (see p_Load).
    If Not Utilities.o_Trace Is Nothing AndAlso CboLevel.SelectedIndex >= 0 Then
      Utilities.o_Trace.Level = CType(CboLevel.SelectedIndex, clsTracePane.enumTraceLevel)
    End If
  End Sub

  Private Sub BtnCopy_Click _
  ( _
  ByVal sender As System.Object, _
  ByVal e As System.EventArgs _
  ) Handles BtnCopy.Click

    If Not Utilities.o_Trace Is Nothing Then
      Utilities.o_Trace.Copy(False)
    End If

  End Sub 'BtnCopy_Click

  Private Sub BtnClear_Click _
  ( _
  ByVal sender As System.Object, _
  ByVal e As System.EventArgs _
  ) Handles BtnClear.Click

    If Not Utilities.o_Trace Is Nothing Then
      Utilities.o_Trace.Clear(True)
    End If

  End Sub 'BtnClear_Click

  Private Sub txtCommand_KeyPress(ByVal sender As System.Object, ByVal e_Key As System.Windows.Forms.KeyPressEventArgs) Handles TxtCommand.KeyPress
    ' Typing a space sends the text so far, so each word is reported as it is finished.
    If e_Key.KeyChar = " " Then p_SendCommand()
  End Sub

  Private Sub BtnCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCommand.Click
    p_SendCommand()
  End Sub

  Private Sub p_SendCommand()
    If Not Utilities.o_Trace Is Nothing Then
      Dim s_Text As String = TxtCommand.Text.Trim

      If s_Text.Length > 0 Then
        ' Commas act as separators, so "a,b c" becomes "a b c" and yields three tokens; "a, b"
        ' becomes "a  b" and splits into "a", an empty string and "b", all of which are reported.
        s_Text = s_Text.Replace(",", " ").Trim
        Dim s_Commands() As String = s_Text.Split(" ")

        For i As Integer = 0 To UBound(s_Commands)
          ' Each token is reported at Debug level with an undefined report type.
          Utilities.o_Trace.Report(clsTracePane.enumTraceLevel.trl_Debug, clsTracePane.enumTraceReports.trr_Undefined, s_Commands(i))
        Next
      End If

      TxtCommand.Text = ""

    End If

  End Sub

  Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
    ' Closing deactivates the trace object rather than closing this form.
    Utilities.o_Trace.Activated = False
  End Sub

  Private Sub frmTrace_Resize _
  ( _
  ByVal sender As System.Object, _
  ByVal e As System.EventArgs _
  ) Handles MyBase.Resize

    With Me
      ' Places the text box directly under the tool strip and stretches it to the form's full
      ' width and remaining height.
      .txtTrace.Top = .ToolStrip.Top + .ToolStrip.Height
      .txtTrace.Left = 0
      .txtTrace.Height = .Height - .txtTrace.Top
      .txtTrace.Width = .Width
    End With

  End Sub 'frmTrace_Resize
End Class
