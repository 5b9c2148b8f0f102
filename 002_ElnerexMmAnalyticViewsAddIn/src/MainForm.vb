Imports System.Drawing

''' <summary>
''' Shows one analytic view of the current map: its topics as points on the view's two axes, 0 to
''' 100 each, with high values right and up. Connect keeps one instance and calls Show,
''' MakeVisible and InitAnalytics for every command. A point can be dragged to a new place, which
''' is saved to its topic at once; Save stores the axis names and every point of the view.
''' </summary>
Public Class MainForm

    ''' <summary>
    ''' This form's own copy of the map's views. ViewRead and the Topic members act on the view at
    ''' viewindex, and -1 means no view is shown.
    ''' </summary>
    Private views As New mdlViewData
    Private viewindex As Integer = -1
    Private dragindex As Integer = -1

    ''' <summary>
    ''' Brings the form to the front, restored if it was minimised.
    ''' </summary>
    Public Sub MakeVisible()
        If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
        BringToFront()
        Activate()
    End Sub

    ''' <summary>
    ''' Loads the views of the current map and shows view i_View. -1 first asks for a name and saves
    ''' a new view at the end; an empty name or an index past the last view shows nothing. With
    ''' b_AddTopics the selected topics join the view at its middle, or stay where they are if they
    ''' are in it already.
    ''' </summary>
    Public Sub InitAnalytics(ByVal i_View As Integer, ByVal b_AddTopics As Boolean)
        Dim map As MAMap = MAGetCurrentMap()
        viewindex = -1
        If Not IsNothing(map.map) Then
            views.ViewsLoad(map)
            If i_View = -1 Then
                Dim v As New AView
                ViewInit(v)
                v.analyticsview = f_InputBox("Name of the new view:", My.Resources.MmAnalyticViewsAddIn.mmCommand)
                If v.analyticsview <> "" Then
                    i_View = views.ViewCreate(v)
                    views.ViewsSave(map)
                End If
            End If
            If i_View >= 0 And i_View < views.Count() Then
                viewindex = i_View
                views.ViewRead(viewindex)
                views.ViewLoadTopics(map)
                If b_AddTopics Then AddSelectedTopics(map)
            End If
        End If
        ShowView()
    End Sub

    ''' <summary>
    ''' A map that gains focus or opens replaces the map the shown view belongs to, so the view is
    ''' closed; the View command opens one of the new map.
    ''' </summary>
    Public Sub MMHandleSelectionEvent(ByVal flag As Integer)
        If flag = Elnerex.MindManager.Interop.MmEventType.mmEventWindowActivate_ Or flag = Elnerex.MindManager.Interop.MmEventType.mmEventDocumentOpen Then
            viewindex = -1
            ShowView()
        End If
    End Sub

    Private Sub AddSelectedTopics(ByVal map As MAMap)
        Dim topics() As MATopic = Nothing
        If Not MAGetSelectedTopics(topics) Then Exit Sub
        MAStartUndo(My.Resources.MmAnalyticViewsAddIn.mmCommand2)
        For Each mt As MATopic In topics
            If MAIsTopic(mt) Then
                Dim t As New TopicInfo
                Dim i As Integer = views.TopicCountAll() - 1
                Do While i >= 0 AndAlso views.TopicRead(i).topicguid <> MAGetTopicUid(mt)
                    i -= 1
                Loop
                If i < 0 Then
                    TopicInit(t)
                    t.text = f_GetTopicText(mt.topic)
                    t.topicguid = MAGetTopicUid(mt)
                    t.view = views.ViewRead(viewindex).analyticsview
                    i = views.TopicCreate(t)
                End If
                t = views.TopicRead(i)
                t.status = "inuse"
                views.TopicUpdate(i, t)
                views.TopicSaveCoord(map, i)
            End If
        Next
        MAEndUndo()
    End Sub

    Private Sub ShowView()
        If viewindex < 0 Then
            Text = My.Resources.MmAnalyticViewsAddIn.DisplayName
            txtXName.Text = ""
            txtYName.Text = ""
        Else
            Dim v As AView = views.ViewRead(viewindex)
            Text = My.Resources.MmAnalyticViewsAddIn.DisplayName & " - " & v.analyticsview
            txtXName.Text = v.analyticsxname
            txtYName.Text = v.analyticsyname
        End If
        btnSave.Enabled = viewindex >= 0
        pnlChart.Invalidate()
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        If viewindex < 0 Then Exit Sub
        Dim map As MAMap = MAGetCurrentMap()
        Dim v As AView = views.ViewRead(viewindex)
        v.analyticsxname = txtXName.Text
        v.analyticsyname = txtYName.Text
        views.ViewUpdate(viewindex, v)
        views.ViewsSave(map)
        views.ViewSaveTopics(map)
        ShowView()
    End Sub

    ''' <summary>
    ''' The axes run over the middle of the panel, from coordinate 0.15 to 0.85 of its width and
    ''' height, the range percent2coord gives for 0 to 100.
    ''' </summary>
    Private Function ToPoint(ByVal x As Double, ByVal y As Double) As Point
        Return New Point(CInt(percent2coord(x) * pnlChart.ClientSize.Width), CInt((1 - percent2coord(y)) * pnlChart.ClientSize.Height))
    End Function

    Private Function ToPercent(ByVal coord As Double) As Double
        Return Math.Max(0, Math.Min(100, coord2percent(coord)))
    End Function

    Private Function IsShown(ByVal t As TopicInfo) As Boolean
        Return String.Compare(t.status, "inuse", True) = 0
    End Function

    Private Sub pnlChart_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pnlChart.Paint
        If viewindex < 0 Then Exit Sub
        Dim v As AView = views.ViewRead(viewindex)
        Dim origin As Point = ToPoint(0, 0)
        Dim xend As Point = ToPoint(100, 0)
        Dim yend As Point = ToPoint(0, 100)
        e.Graphics.DrawLine(Pens.Black, origin, xend)
        e.Graphics.DrawLine(Pens.Black, origin, yend)
        e.Graphics.DrawString(v.analyticsxname, Font, Brushes.Black, xend.X - e.Graphics.MeasureString(v.analyticsxname, Font).Width, xend.Y + 4)
        e.Graphics.DrawString(v.analyticsyname, Font, Brushes.Black, yend.X - 4, yend.Y - 20)
        For i As Integer = 0 To views.TopicCountAll() - 1
            Dim t As TopicInfo = views.TopicRead(i)
            If IsShown(t) Then
                Dim p As Point = ToPoint(t.x, t.y)
                e.Graphics.FillEllipse(Brushes.SteelBlue, p.X - 5, p.Y - 5, 10, 10)
                e.Graphics.DrawString(Abbreviate(t.text, 20), Font, Brushes.Black, p.X + 7, p.Y - 7)
            End If
        Next
    End Sub

    Private Sub pnlChart_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlChart.MouseDown
        dragindex = -1
        If viewindex < 0 Then Exit Sub
        For i As Integer = views.TopicCountAll() - 1 To 0 Step -1
            Dim p As Point = ToPoint(views.TopicRead(i).x, views.TopicRead(i).y)
            If IsShown(views.TopicRead(i)) And Math.Abs(p.X - e.X) <= 6 And Math.Abs(p.Y - e.Y) <= 6 Then
                dragindex = i
                Exit For
            End If
        Next
    End Sub

    Private Sub pnlChart_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlChart.MouseMove
        If dragindex < 0 Then Exit Sub
        Dim t As TopicInfo = views.TopicRead(dragindex)
        t.x = ToPercent(e.X / pnlChart.ClientSize.Width)
        t.y = ToPercent(1 - e.Y / pnlChart.ClientSize.Height)
        views.TopicUpdate(dragindex, t)
        pnlChart.Invalidate()
    End Sub

    Private Sub pnlChart_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlChart.MouseUp
        If dragindex < 0 Then Exit Sub
        pnlChart_MouseMove(sender, e)
        MAStartUndo(My.Resources.MmAnalyticViewsAddIn.DisplayName)
        views.TopicSaveCoord(MAGetCurrentMap(), dragindex)
        MAEndUndo()
        dragindex = -1
    End Sub

    ''' <summary>
    ''' Connect shows this same instance again for every command, so closing only hides it.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
    End Sub

End Class
