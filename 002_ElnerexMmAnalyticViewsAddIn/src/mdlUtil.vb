' Shared helpers for the add-in: the AView and TopicInfo structures that hold one view's settings
' and one topic's position, with routines that reset them to defaults or show them in a message
' box. Strings of the form "name=value,name=value" are read by GetSettingFromString and rewritten
' by UpdateSettingFromString. coord2percent and percent2coord convert between percent and
' coordinate values. GetIconFromString turns an entry of a comma-separated icon list into a file
' path, falling back to a no-image picture. The remaining routines shorten text, write numbered
' trace lines and run a modal input dialog.
Option Strict Off
Option Explicit On

Imports elnerex.mindmanager

Module mdlUtil


    Friend m_ApplicationObject As elnerex.MindManager.Interop.Application

    ''' <summary>
    ''' This name also prefixes every line written by p_Trace.
    ''' </summary>
    Public Const T_AddIn_Name As String = "Elnerex.MmAnalyticViewsAddIn"

    ''' <summary>
    ''' topiclist is a class reference, so copies of an AView share one topic list. It is Nothing
    ''' until ViewInit creates it.
    ''' </summary>
    Public Structure AView
        ' Window Title
        Public analyticsview As String
        Public analyticstype As String 'xy;matrix
        Public analyticssettings As String 'concatenated string with rest
        Public analyticsxname As String
        Public analyticsxhighisgood As Boolean
        Public analyticsxlow As String
        Public analyticsxhigh As String
        Public analyticsyname As String
        Public analyticsyhighisgood As Boolean
        Public analyticsylow As String
        Public analyticsyhigh As String
        Public analyticsarea As String
        Public analyticsfocus As String
        Public analyticslevel As String
        Public analyticsicon As String
        Public analyticsglg As String
        Public analyticscustom As String
        Public topiclist As mdlTopic

    End Structure

    ''' <summary>
    ''' As a value type, TopicInfo copies all its fields on assignment or ByVal passing. That is why
    ''' mdlTopic returns records and takes changes back through TopicUpdate.
    ''' </summary>
    Public Structure TopicInfo
        Public id As Integer
        Public text As String
        Public status As String
        Public x As Double
        Public y As Double
        Public priority As Integer
        Public view As String
        Public topicguid As String
        Public glg As String
    End Structure
    ''' <summary>
    ''' The defaults place a new topic at 50,50 with status "notused" and id -1. The parameter is
    ''' ByRef, so the caller's own variable is reset.
    ''' </summary>
    Public Sub TopicInit(ByRef tmptopic As TopicInfo)
        tmptopic.id = -1
        tmptopic.text = ""
        tmptopic.status = "notused"
        tmptopic.x = 50
        tmptopic.y = 50
        tmptopic.priority = 0
        tmptopic.view = ""
        tmptopic.topicguid = ""
        tmptopic.glg = ""
    End Sub
    Public Sub DisplayTopic(ByVal t As TopicInfo)
        Dim s As String = ""
        s = s & "id=" & t.id.ToString & vbCrLf
        s = s & "priority=" & t.priority.ToString & vbCrLf
        s = s & "status=" & t.status & vbCrLf
        s = s & "text=" & t.text & vbCrLf
        s = s & "topicguid=" & t.topicguid & vbCrLf
        s = s & "view=" & t.view & vbCrLf
        s = s & "x=" & t.x.ToString & vbCrLf
        s = s & "y=" & t.y.ToString & vbCrLf
        MsgBox(s)
    End Sub
    ''' <summary>
    ''' The placeholders keep empty slots: ",,," splits on commas into four empty entries, and
    ''' ":::::::" holds eight empty colon-separated ones. A new mdlTopic is created for each call.
    ''' </summary>
    Public Sub ViewInit(ByRef tmpview As AView)
        tmpview.analyticsview = ""
        tmpview.analyticssettings = ""
        tmpview.analyticstype = "2axis"
        tmpview.analyticsxname = ""
        tmpview.analyticsxhighisgood = True
        tmpview.analyticsxlow = ""
        tmpview.analyticsxhigh = ""
        tmpview.analyticsyname = ""
        tmpview.analyticsyhighisgood = True
        tmpview.analyticsylow = ""
        tmpview.analyticsyhigh = ""
        tmpview.analyticsarea = ",,,"
        tmpview.analyticsfocus = ""
        tmpview.analyticslevel = ":::::::"
        tmpview.analyticsicon = ",,,"
        tmpview.analyticsglg = ""
        tmpview.analyticscustom = ""
        tmpview.topiclist = New mdlTopic

    End Sub
    Public Sub DisplayView(ByVal v As AView)
        Dim s As String = ""
        s = s & "analyticsview=" & v.analyticsview & vbCrLf
        s = s & "analyticstype=" & v.analyticstype & vbCrLf
        s = s & "analyticssettings=" & v.analyticssettings & vbCrLf
        s = s & vbCrLf
        s = s & "analyticsxname=" & v.analyticsxname & vbCrLf
        s = s & "analyticsxhighisgood=" & v.analyticsxhighisgood & vbCrLf
        s = s & "analyticsxlow=" & v.analyticsxlow & vbCrLf
        s = s & "analyticsxhigh=" & v.analyticsxhigh & vbCrLf
        s = s & vbCrLf
        s = s & "analyticsyname=" & v.analyticsyname & vbCrLf
        s = s & "analyticsyhighisgood=" & v.analyticsyhighisgood & vbCrLf
        s = s & "analyticsylow=" & v.analyticsylow & vbCrLf
        s = s & "Manalyticsyhighode=" & v.analyticsyhigh & vbCrLf
        s = s & vbCrLf
        s = s & "analyticsarea=" & v.analyticsarea & vbCrLf
        s = s & "analyticsfocus=" & v.analyticsfocus & vbCrLf
        s = s & "analyticslevel=" & v.analyticslevel & vbCrLf
        s = s & vbCrLf
        s = s & "analyticsicon=" & v.analyticsicon & vbCrLf
        s = s & "analyticsglg=" & v.analyticsglg & vbCrLf
        s = s & "analyticscustom=" & v.analyticscustom & vbCrLf
        MsgBox(s)
    End Sub

    Public Function space2underline(ByVal convstr As String) As String
        Return Replace(convstr, " ", "_")
    End Function
    Public Function underline2space(ByVal convstr As String) As String
        Return Replace(convstr, "_", " ")
    End Function
    ''' <summary>
    ''' This is the inverse of percent2coord. Percent 50 gives (350 + 150) / 1000 = 0.5, and coord
    ''' 0.5 gives 500/7 - 150/7 = 50. Percent 0 and 100 map to 0.15 and 0.85, so the percent scale
    ''' covers only that middle band of coordinates.
    ''' </summary>
    Public Function coord2percent(ByVal coord As Double) As Double
        Return coord * 1000 / 7 - 150 / 7
    End Function
    Public Function percent2coord(ByVal percent As Double) As Double
        Return (percent * 7 + 150) / 1000
    End Function
    ''' <summary>
    ''' Takes entry i_Index of the comma-separated list and tries it first as the path from
    ''' MAGetLocalIconPath, then through MarkerProfileCache.f_IconNameConversion, keeping the first
    ''' result that MAFileExists accepts. A negative or too large index, an empty entry, or a name
    ''' found neither way returns the no-image picture path instead. Index 1 of "a,,c" is one such
    ''' empty entry.
    ''' </summary>
    Public Function GetIconFromString(ByVal s_csList As String, ByVal i_Index As Integer, ByVal m_Document As elnerex.MindManager.Interop.Document) As String
        Dim arrIconNames(128) As String
        Dim currIcon As String
        Dim ret_str As String

        currIcon = ""
        ret_str = currIcon


        ' Split replaces the array declared above, so the Count check below sees the real number
        ' of list entries.
        arrIconNames = Split(s_csList, ",")
        If i_Index >= 0 Then
            If arrIconNames.Count > i_Index Then
                If Not IsNothing(arrIconNames(i_Index)) And arrIconNames(i_Index) <> "" Then

                    currIcon = mdlMapAPI.MAGetLocalIconPath(arrIconNames(i_Index))
                    If mdlMapAPI.MAFileExists(currIcon) Then
                        ret_str = currIcon
                    Else
                        currIcon = MarkerProfileCache.f_IconNameConversion(currIcon, m_Document)
                        If mdlMapAPI.MAFileExists(currIcon) Then
                            ret_str = currIcon
                        End If
                    End If



                End If
            End If
        End If
        'iconpath not found anywhere
        If ret_str.Length = 0 Then
            ret_str = mdlMapAPI.MAGetImagePath(My.Resources.MmAnalyticViewsAddIn.imgNoimage, False)
        End If
        Return ret_str
    End Function
    ''' <summary>
    ''' Splits on commas and returns the value of the first pair whose name matches exactly. A
    ''' matching pair with an empty value counts as missing, and the search goes on. The result is
    ''' "" when nothing matches or the string has no "=". Example: "size=3,color=red" with "color"
    ''' gives "red".
    ''' </summary>
    Public Function GetSettingFromString(ByVal concatstr As String, ByVal setting As String) As String
        Dim settingarr(128) As String
        Dim settingvaluepair As String
        Dim settingvalue As String

        settingvalue = ""
        If InStr(concatstr, ",") > 0 Then
            'search for setting in multiple settings
            settingarr = Split(concatstr, ",")
            Dim settingvaluestr(128) As String
            For Each settingvaluepair In settingarr
                settingvalue = GetSettingStr(settingvaluepair, setting)
                If settingvalue <> "" Then
                    Return settingvalue
                End If
            Next
            Return ""
        ElseIf InStr(concatstr, "=") > 0 Then
            Return GetSettingStr(concatstr, setting)
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Only the text between the first and second "=" is returned, so "a=b=c" gives "b" for setting
    ''' "a".
    ''' </summary>
    Private Function GetSettingStr(ByVal valuepair As String, ByVal setting As String) As String
        Dim settingvaluepairarr(128) As String

        If InStr(valuepair, "=") > 0 Then
            settingvaluepairarr = Split(valuepair, "=")
            If settingvaluepairarr(0) = setting Then
                Return settingvaluepairarr(1)
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Rewrites every pair whose name matches, keeps the other pairs in order, and appends the
    ''' setting at the end when no pair matched. Example: "a=1,b=2" with b and 5 gives "a=1,b=5";
    ''' with c and 7 it gives "a=1,b=2,c=7".
    ''' </summary>
    Public Function UpdateSettingFromString(ByVal concatstr As String, ByVal setting As String, _
                                            ByVal newvalue As String) As String
        Dim settingarr(128) As String
        Dim settingvaluepair As String
        Dim newsetting As String
        Dim update As String

        newsetting = ""
        update = ""
        Dim found As Boolean = False
        If InStr(concatstr, ",") > 0 Then
            'search for setting in multiple settings
            settingarr = Split(concatstr, ",")
            Dim settingvaluestr(128) As String
            For Each settingvaluepair In settingarr
                update = UpdateSettingStr(settingvaluepair, setting, newvalue)
                If update <> "" Then
                    found = True
                    settingvaluepair = update
                End If
                If newsetting = "" Then
                    newsetting = settingvaluepair
                Else
                    newsetting = newsetting & "," & settingvaluepair
                End If
            Next
            If Not found Then
                If newsetting = "" Then
                    newsetting = setting & "=" & newvalue
                Else
                    newsetting = newsetting & "," & setting & "=" & newvalue
                End If
            End If
            Return newsetting
        ElseIf InStr(concatstr, "=") > 0 Then
            newsetting = UpdateSettingStr(concatstr, setting, newvalue)
            If newsetting <> "" Then
                Return newsetting
            ElseIf concatstr = "" Then
                Return setting & "=" & newvalue
            Else
                Return concatstr & "," & setting & "=" & newvalue
            End If
        Else
            ' Text with neither a comma nor "=" is dropped, so "junk" with b and 5 gives "b=5".
            Return setting & "=" & newvalue
        End If
    End Function
    ''' <summary>
    ''' Returns "" to signal no match. A match always contains "=", so the two outcomes cannot be
    ''' confused. The rest of the old value is discarded, so "a=b=c" becomes "a=" plus the new
    ''' value.
    ''' </summary>
    Private Function UpdateSettingStr(ByVal valuepair As String, ByVal setting As String, _
                                            ByVal newvalue As String) As String
        Dim settingvaluepairarr(128) As String

        If InStr(valuepair, "=") > 0 Then
            settingvaluepairarr = Split(valuepair, "=")
            If settingvaluepairarr(0) = setting Then
                Return setting & "=" & newvalue
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function


    ''' <summary>
    ''' Strings shorter than reqlen, and every reqlen under 15, come back unchanged. Otherwise the
    ''' result is exactly reqlen characters: the first reqlen - 6, then "...", then the last 3. A
    ''' 20-character string with reqlen 15 keeps 9 + 3 + 3 characters, and a string of exactly
    ''' reqlen characters is still shortened this way.
    ''' </summary>
    Public Function Abbreviate(ByVal instr As String, ByVal reqlen As Integer) As String
        'instr is string to be abbreviated to length reqlen

        If Len(instr) < reqlen Or reqlen < 15 Then
            Return instr
        Else
            Return Left(instr, reqlen - 6) & "..." & Right(instr, 3)
        End If
    End Function

#Region " Functions   - - - - - - - - - - - - - - - - - - - - - -"

    ''' <summary>
    ''' This display text becomes TopicInfo.text in mdlTopic.GetTopicsInfo, and TopicFind matches
    ''' against it.
    ''' </summary>
    Friend Function f_GetTopicText(ByVal m_Topic As elnerex.MindManager.Interop.Topic) As String
        Return m_Topic.Title.GetDisplayText(15)
    End Function

#End Region

    ''' <summary>
    ''' The Static counter survives between calls and is raised before use, so lines are numbered
    ''' #0001, #0002 and onward. Each line carries the add-in name and a time down to
    ''' ten-thousandths of a second.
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
    ''' Shows frmInputBox modally and returns the typed text only when the dialog closes with OK.
    ''' Any other close returns "", which looks the same as an empty answer. The form is disposed
    ''' after its text has been read.
    ''' </summary>
    Public Function f_InputBox(ByVal s_Prompt As String, _
                               Optional ByVal s_Title As String = "", _
                               Optional ByVal s_DefaultResponse As String = "", _
                               Optional ByVal s_btnOK As String = "") As String
        Dim myRespForm As New frmInputBox()
        f_InputBox = ""

        With myRespForm
            .Populate(s_Prompt, s_Title, s_DefaultResponse, s_btnOK)
            .ShowDialog()
            If .DialogResult = DialogResult.OK Then
                f_InputBox = .txtResponse.Text
            End If
        End With

        myRespForm.Dispose()
        myRespForm = Nothing

    End Function

End Module
