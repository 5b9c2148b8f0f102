Option Explicit On

Imports System.Windows.Forms
Imports Elnerex.MindManager.Interop

''' <summary>
''' The add-in's page in the host's options dialogue. clsOptions fills the controls on
''' InitializeData and reads them back on Submit.
''' </summary>
Friend Class frmOptions
   Inherits Form

   Friend Sub New()
      Me.InitializeComponent()

      With Me
         .Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmOptions_Caption)
         .chkFocusWhenSelecting.Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmOptions_Chk_Focus)
         .chkAutomaticRefresh.Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmOptions_Chk_AutoRefresh)
         .lblFYStart.Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmOptions_FY_Header)
         .lblGroupRemovalPermission.Text = f_Format(My.Resources.MmPowerMarkersAddin.T_frmOptions_AL_Header)

         ' The item index is the financial-year index of the calendar.
         For i_Index As Integer = 0 To AutoMarkers.f_GetCalendar(False).FYearHighestIndex
            .cboFYStart.Items.Add(AutoMarkers.f_GetCalendar(False)(i_Index))
         Next

         ' In the order clsOptions maps: 0 = Always, 1 = Never, 2 = Ask.
         .cboGroupRemovalPermission.Items.Add(f_Format(My.Resources.MmPowerMarkersAddin.T_frmOptions_AL_Always))
         .cboGroupRemovalPermission.Items.Add(f_Format(My.Resources.MmPowerMarkersAddin.T_frmOptions_AL_Never))
         .cboGroupRemovalPermission.Items.Add(f_Format(My.Resources.MmPowerMarkersAddin.T_frmOptions_AL_Ask))
      End With
   End Sub

End Class
