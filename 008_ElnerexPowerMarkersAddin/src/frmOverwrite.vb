Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms
Imports Elnerex.MindManager.Interop

''' <summary>
''' Asks before a roll-up overwrites a topic's marker. The answer is the dialog result: Yes
''' overwrites this and every later marker of the run, OK this one only, Cancel stops the run.
''' </summary>
Friend Class frmOverwrite
   Inherits Form

#Region "Constructor"
   Friend Sub New()
      Me.InitializeComponent()

      With Me
         .Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmOverwrite_Caption)
         .lblHeader.Text = ""
         .lblBody.Text = ""
         .chkHide.Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmOverwrite_Chk_Hide)
         .btnOverwrite.Text = Ribbon.f_CropShortcut(f_Format(My.Resources.MmPowerMarkersAddin.T_frmOverwrite_Btn_Overwrite))
         .btnOverwriteAll.Text = Ribbon.f_CropShortcut(f_Format(My.Resources.MmPowerMarkersAddin.T_frmOverwrite_Btn_OverwriteAll))
         .btnCancel.Text = f_Format(My.Resources.MmPowerMarkersAddin.T_Btn_Cancel)
      End With
   End Sub
#End Region

   Private Sub p_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
      Handles btnOverwrite.Click, btnOverwriteAll.Click, btnCancel.Click
      ' Only a ticked box is written back, and it switches the warning off.
      If chkHide.Checked Then o_Options.WarnBeforeOverwrite = False
   End Sub

   Friend Property HeaderText() As String
      Get
         Return lblHeader.Text
      End Get
      Set(ByVal Value As String)
         lblHeader.Text = Value
      End Set
   End Property

   Friend Property BodyText() As String
      Get
         Return lblBody.Text
      End Get
      Set(ByVal Value As String)
         lblBody.Text = Value
         chkHide.Checked = False
         p_Resize()
      End Set
   End Property

   ''' <summary>
   ''' Only the height follows the body text, as in frmCompatibility.
   ''' </summary>
   Private Sub p_Resize()
      Dim i_Left As Integer = 6 + picIcon.Width + 6
      Dim i_Top As Integer = 6 + picIcon.Height + 6

      lblHeader.Left = i_Left
      lblHeader.Top = 6 + (picIcon.Height - lblHeader.Height) \ 2
      lblBody.Left = i_Left
      lblBody.Top = i_Top
      lblBody.Width = ClientSize.Width - 6 - i_Left
      lblBody.Height = lblBody.GetPreferredSize(New Size(lblBody.Width, 0)).Height
      i_Top += lblBody.Height + 12
      chkHide.Left = i_Left + 6
      chkHide.Top = i_Top
      i_Top += chkHide.Height + 6

      Dim i_Right As Integer = ClientSize.Width - 6
      For Each o_Button As Button In New Button() {btnCancel, btnOverwriteAll, btnOverwrite}
         o_Button.Size = New Size(K_ButtonWidth, K_ButtonHeight)
         o_Button.Top = i_Top
         o_Button.Left = i_Right - o_Button.Width
         i_Right = o_Button.Left - 6
      Next
      ClientSize = New Size(ClientSize.Width, i_Top + K_ButtonHeight + 6)
   End Sub

End Class
