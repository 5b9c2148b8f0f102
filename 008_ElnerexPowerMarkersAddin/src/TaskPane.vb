' Lets a window handle be shown in one of the host application's task panes, and later undoes
' that. f_CreateTaskPane reuses a pane whose caption and tab caption both match, saving the handle
' that pane showed before. If none matches, it adds a new pane. The caller must keep the pane,
' b_Existed and i_SavedHWnd between calls and hand them to f_DestroyTaskPane, which restores a
' reused pane or deletes a new one.
Option Strict Off
Option Explicit On

Imports MC = Elnerex.PowerMarkersAddin.GlobalConstants


Module TaskPane


    '==============================================================
    '
    '   CREATE A TASK PANE
    '
    '==============================================================
    Friend Function f_CreateTaskPane( _
        ByRef m_TaskPane As Elnerex.MindManager.Interop.TaskPane, _
        ByRef b_Existed As Boolean, _
        ByRef i_SavedHWnd As Integer, _
        ByVal i_HWnd As Integer, _
        ByVal s_IconPath As String, _
        ByVal s_Caption As String, _
        ByVal s_TabCaption As String _
        ) As Boolean

        f_CreateTaskPane = True

        ' A pane passed in skips the search, keeping the prior b_Existed and i_SavedHWnd values.
        If m_TaskPane Is Nothing Then
            b_Existed = False
            i_SavedHWnd = 0
            ' Test if a task pane with the same name exists
            Dim i As Integer
            ' The collection is indexed from 1 to Count, and the first pane matching both captions
            ' wins.
            For i = 1 To Utilities.m_MindManager.TaskPanes.Count
                If Utilities.m_MindManager.TaskPanes.Item(i).Caption = s_Caption _
                        AndAlso Utilities.m_MindManager.TaskPanes.Item(i).TabCaption _
                        = s_TabCaption Then
                    m_TaskPane = Utilities.m_MindManager.TaskPanes.Item(i)
                    ' Keeps the pane's earlier handle so f_DestroyTaskPane can give it back.
                    i_SavedHWnd = TaskPane.f_GetTaskPaneHwnd(m_TaskPane)
                    b_Existed = True
                    Exit For
                End If
            Next i
        End If

        If m_TaskPane Is Nothing Then
            Try
                m_TaskPane = Utilities.m_MindManager.TaskPanes.Add(i_HWnd, _
                        s_IconPath, s_Caption, s_TabCaption)
            Catch ex As System.Exception
                Utilities.p_HandleError("While creating TaskPane", "", ex)
                f_CreateTaskPane = False
            End Try
        Else
            ' A reused pane is pointed at the caller's window.
            f_CreateTaskPane = TaskPane.f_SetTaskPaneHWnd(m_TaskPane, i_HWnd)
        End If

        ' For example, if Add threw, m_TaskPane is still Nothing and the result is False.
        f_CreateTaskPane = f_CreateTaskPane And Not m_TaskPane Is Nothing

    End Function

    Friend Function f_GetTaskPaneHwnd( _
            ByRef m_TaskPane As Elnerex.MindManager.Interop.TaskPane _
            ) As Integer

        Dim i_savedHWnd As Integer = 0
        If Not m_TaskPane Is Nothing Then
            Try
                ' A failed read returns 0, as a Nothing pane does.
                i_savedHWnd = m_TaskPane.hWnd
            Catch ex As System.Exception
                Utilities.p_HandleError("While reading TaskPane.Hwnd", "", ex)
            End Try
        End If

        f_GetTaskPaneHwnd = i_savedHWnd

    End Function

    Friend Function f_SetTaskPaneHWnd( _
            ByRef m_TaskPane As Elnerex.MindManager.Interop.TaskPane, _
            ByVal i_HWnd As Integer _
            ) As Boolean

        f_SetTaskPaneHWnd = Not m_TaskPane Is Nothing

        If f_SetTaskPaneHWnd Then
            Try
                m_TaskPane.hWnd = i_HWnd
            Catch ex As System.Exception
                Utilities.p_HandleError("While updating TaskPane window handle", "", ex)
                f_SetTaskPaneHWnd = False
            End Try
        End If

    End Function


    '==============================================================
    '
    '   DESTROY A GIVEN TASK PANE
    '
    '==============================================================
    Friend Function f_DestroyTaskPane( _
            ByRef m_TaskPane As Elnerex.MindManager.Interop.TaskPane, _
            ByRef b_Existed As Boolean, _
            ByRef i_SavedHWnd As Integer _
            ) As Boolean

        If Not m_TaskPane Is Nothing Then
            ' A reused pane is not deleted, only given back its saved handle.
            If b_Existed Then
                f_DestroyTaskPane = f_SetTaskPaneHWnd(m_TaskPane, i_SavedHWnd)

            Else
                m_TaskPane.Visible = False
                m_TaskPane.Delete()
                f_DestroyTaskPane = True

            End If
            ' With a Nothing pane the result stays at the Boolean default, False. Clearing the
            ' reference makes the next create search again.
            m_TaskPane = Nothing
        End If

    End Function


End Module
