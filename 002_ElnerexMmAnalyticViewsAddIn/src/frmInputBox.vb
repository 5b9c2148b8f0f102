''' <summary>
''' The dialog behind f_InputBox: a prompt, one line of text, OK and Cancel. OK closes it with
''' DialogResult.OK, Cancel and the close box with DialogResult.Cancel.
''' </summary>
Public Class frmInputBox

    ''' <summary>
    ''' An empty title or OK caption keeps the form's own.
    ''' </summary>
    Public Sub Populate(ByVal s_Prompt As String, ByVal s_Title As String, ByVal s_DefaultResponse As String, ByVal s_btnOK As String)
        lblPrompt.Text = s_Prompt
        If s_Title <> "" Then Text = s_Title
        txtResponse.Text = s_DefaultResponse
        If s_btnOK <> "" Then btnOK.Text = s_btnOK
    End Sub

End Class
