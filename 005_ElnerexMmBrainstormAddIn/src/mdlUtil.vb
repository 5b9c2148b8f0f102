Module mdlUtil

    ''' <summary>
    ''' The host application, set by Connect.OnConnection and cleared by OnDisconnection.
    ''' </summary>
    Friend m_ApplicationObject As Elnerex.MindManager.Interop.Application

    Public Const T_AddIn_Name As String = "Elnerex.MmBrainstormAddIn"

    ' The hidden command the ideas window hands to MainForm.docommand.
    Private s_Command As String = ""

    ''' <summary>
    ''' The static counter numbers each line, e.g. the seventh call shows "#0007".
    ''' </summary>
    Friend Sub p_Trace(ByVal s_Message As String)
        Static i_Count As Integer

        i_Count += 1
        Trace.WriteLine(
            String.Format("{0} {1} #{2}: {3}",
                          T_AddIn_Name,
                          Format(Now, "HH:mm:ss.ffff"),
                          Format(i_Count, "0000"),
                          s_Message))

    End Sub

    ''' <summary>
    ''' Asks the host whether its trial has run out.
    ''' </summary>
    Friend Function f_IsExpiredTrial() As Boolean
        Return m_ApplicationObject.GetTrialExpired()
    End Function

    ''' <summary>
    ''' Shows the image file as the control's background, and disposes the image it replaces only
    ''' once it is no longer shown.
    ''' </summary>
    Friend Sub p_SetBackgroundImage(ByVal o_Control As Control, ByVal s_Path As String)
        Dim o_Old As Image = o_Control.BackgroundImage
        o_Control.BackgroundImage = Image.FromFile(s_Path)
        If o_Old IsNot Nothing Then o_Old.Dispose()
    End Sub

    ''' <summary>
    ''' Centres the form on the primary screen's working area, never past its top-left corner.
    ''' </summary>
    Friend Sub p_CentreForm(ByVal m_Form As Form)
        Dim r_Area As Rectangle = Screen.PrimaryScreen.WorkingArea

        m_Form.StartPosition = FormStartPosition.Manual
        m_Form.Location = New Point(r_Area.Left + Math.Max(0, (r_Area.Width - m_Form.Width) \ 2), _
                                    r_Area.Top + Math.Max(0, (r_Area.Height - m_Form.Height) \ 2))
    End Sub

    Friend Sub UtilSetCommand(ByVal s_NewCommand As String)
        s_Command = s_NewCommand
    End Sub

    Friend Function UtilGetCommand() As String
        Return s_Command
    End Function

    Friend Sub bitmap2clipboard(ByVal bmp As Bitmap)
        Clipboard.SetImage(bmp)
    End Sub

End Module
