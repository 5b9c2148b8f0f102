' Shows a compatibility warning dialog. The constructor loads localized captions and reads the
' warning checkbox from the shared o_Options. Setting BodyText fills the body, syncs the checkbox
' again and lays the controls out top to bottom, sizing the form to fit. Continue writes the
' checkbox back to o_Options before closing, and F1 opens help.
Option Explicit On 

Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.SystemIcons
Imports System.Windows.Forms.Keys
Imports System.Runtime.InteropServices
Imports Elnerex.MindManager.Interop
Imports Microsoft.VisualBasic

Friend Class frmCompatibility
   Inherits Form


#Region "Constructor"
   Friend Sub New()
      Me.InitializeComponent()

      With Me
         ' Lets the form see F1 before the focused child control does.
         .KeyPreview = True
         .Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmCompatibility_Caption)
         .lblHeader.Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmCompatibity_Heading)
         .chkCompatibilityWarnings.Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmOptions_Chk_Compatibility)
         .chkCompatibilityWarnings.Checked = o_Options.CompatibilityWarnings
         .lblBody.Text = ""
         .btnContinue.Text = f_Format(My.Resources.MmPowerMarkersAddin.T_Btn_Continue)
      End With
   End Sub
#End Region

#Region "Key handling"
   Private Sub frmCompatibility_KeyDown( _
      ByVal o_Sender As Object, _
      ByVal o_KeyEventArgs As KeyEventArgs) _
   Handles Me.KeyDown

      p_ConsumeF1Key(o_KeyEventArgs)
   End Sub

   Private Sub p_ConsumeF1Key(ByRef o_KeyEventArgs As KeyEventArgs)
      If o_KeyEventArgs.KeyValue = Keys.F1 Then
         m_MindManager.ShowHelp(0)
         ' Marking F1 handled keeps the key from also reaching the focused control.
         o_KeyEventArgs.Handled = True
      End If
   End Sub
#End Region

   Private Sub p_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinue.Click
      p_Close()
   End Sub

   Private Sub p_Close()
      ' The checkbox value is saved here, before closing, so the choice outlives the form.
      o_Options.CompatibilityWarnings = chkCompatibilityWarnings.Checked
      Me.Close()
   End Sub

   Friend Property BodyText() As String
      Get
         Return lblBody.Text
      End Get
      Set(ByVal Value As String)
         lblBody.Text = Value
         ' Syncs the checkbox again, since the options may have changed since construction.
         chkCompatibilityWarnings.Checked = o_Options.CompatibilityWarnings
         p_Resize()

      End Set
   End Property


   Private Sub p_Resize()


      Dim i_Top As Integer = 6
      Dim i_Left As Integer = 6

      With Me
         ' Place the icon.
         With .picIcon
            .Left = i_Left
            .Top = i_Top
            i_Left += .Width + 6
         End With

         ' Place the heading text.
         With .lblHeader
            .Left = i_Left
            ' Centers the heading on the icon: for a 32-pixel icon and a 14-pixel label, Top is 6
            ' + 9 = 15.
            .Top = i_Top + (picIcon.Height - lblHeader.Height) / 2
            i_Top += picIcon.Height + 6

         End With

         ' Place the body text.
         With .lblBody
            ' The label gets a fixed width first,
            ' then its preferred height for the text.
            .Top = i_Top
            .Left = i_Left
            ' The zero height leaves the height open, so the preferred size wraps the text to this
            ' width. With a 400-pixel client and i_Left 44, the width is 350.
            Dim o_Boundary As New Size(ClientSize.Width - 6 - i_Left, 0)
            .Height = .GetPreferredSize(o_Boundary).Height
            .Width = o_Boundary.Width
            i_Top += lblBody.Height + 12
         End With

         With .chkCompatibilityWarnings
            .Top = i_Top
            ' Indents the checkbox 6 pixels past the body text.
            i_Left += 6
            .Left = i_Left
            i_Top += chkCompatibilityWarnings.Height + 6
         End With

         ' Resize the form.
         Dim i_Right As Integer = .ClientSize.Width
         i_Right = ClientSize.Width


         ' Place the command buttons.
         With .btnContinue
            .Height = K_ButtonHeight
            .Width = K_ButtonWidth
            .Top = i_Top
            ' Right-aligns the button with a 6-pixel margin.
            .Left = i_Right - 6 - .Width
            i_Top += 30
         End With

         ' The width stays the same, and the height becomes the accumulated i_Top.
         .ClientSize = New Size(i_Right, i_Top)
      End With
   End Sub

End Class
