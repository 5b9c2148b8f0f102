' Hosts the HotList form inside a MindManager task pane and tracks the pane's activation and
' visibility. The constructor builds and initialises the form once. Setting Activated to True
' creates the task pane around the form's window handle, and setting it to False destroys the pane
' through the TaskPane helpers, which receive the pane object and saved-window fields kept here.
' NewlyVisible both reports a hidden-to-visible change and records the visibility that
' UpdateTreeView and UpdateMenuStrip check, so those refresh the form only after NewlyVisible has
' seen the pane visible.
Option Strict On
Option Explicit On

Imports Elnerex.MindManager.Interop

Friend Class clsHotListPane

    ''' <summary>
    ''' Visible and its setter read the pane only while this is True.
    ''' </summary>
    Private b__Activated As Boolean = False

    ''' <summary>
    ''' The visibility as last seen by NewlyVisible, not the live state.
    ''' </summary>
    Private b__Visible As Boolean = False

    Private o__frmHotList As frmHotList = Nothing

    Private m__HotListPane As Elnerex.MindManager.Interop.TaskPane = Nothing
    Private b__HotListPaneExisted As Boolean = _
        False
    Private i__HotListPaneSavedHWnd As Integer = 0

    Friend Sub Destroy()
        p_DestroyHotList()
    End Sub


    ''' <summary>
    ''' Deactivates first, so the task pane is destroyed while the form it hosts still exists, and
    ''' then releases the form.
    ''' </summary>
    Private Sub p_DestroyHotList()
        Activated = False
        If Not o__frmHotList Is Nothing Then
            With o__frmHotList
                .Destroy()
                .Dispose()
                o__frmHotList = Nothing
            End With
        End If
    End Sub

    Friend Sub New()

        ' A failure is logged and leaves the form Nothing, in which case the Activated setter
        ' refuses activation.
        Try
            If o__frmHotList Is Nothing Then
                o__frmHotList = _
                    New frmHotList()
                o__frmHotList.Initialise()
            End If

        Catch ex As Exception
            Utilities.p_HandleError( _
                "While creating HotList Task Pane", _
                "", _
                ex _
            )
        End Try

    End Sub

    ''' <summary>
    ''' A change takes effect only when the value differs. Activation needs the form and succeeds
    ''' only when f_CreateHotListPane returns True, with icon, caption and tab text formatted from
    ''' resources; an exception is logged and leaves the pane inactive. Deactivation destroys the
    ''' pane and then sets b__Activated to False.
    ''' </summary>
    Friend Property Activated() As Boolean
        Get
            Return b__Activated
        End Get
        Set ( _
                ByVal Value As Boolean _
            )
            Dim b_Activate As Boolean = False

            If b__Activated <> Value Then
                If Value Then
                    If Not _
                            o__frmHotList Is Nothing _
                        Then
                        b_Activate = True
                        Try
                            b_Activate = f_CreateHotListPane( _
                                    CInt(o__frmHotList. _
                                        Handle), _
                                    Ribbon. _
                                        f_GetImagePath( _
                                            Utilities. _
                                                f_Format( _
                                            My. _
                                                Resources. _
                                                    MmPowerMarkersAddin. _
                                            T_frmHotList_Icon _
                                                ) _
                                        ), _
                                    Utilities. _
                                        f_Format( _
                                            My. _
                                                Resources. _
                                                    MmPowerMarkersAddin. _
                                            T_frmHotList_Caption _
                                        ), _
                                    Utilities. _
                                        f_Format( _
                                            My. _
                                                Resources. _
                                                    MmPowerMarkersAddin. _
                                            T_frmHotList_Tab _
                                        ) _
                                )
                        Catch ex As Exception
                            b_Activate = False
                            Utilities.p_HandleError( _
                                "While accessing " & _
                                    "o_HotListPage.Handle", _
                                "", _
                                ex _
                            )
                        End Try
                    End If
                Else
                    b_Activate = False
                    TaskPane.f_DestroyTaskPane( _
                        m__HotListPane, _
                        b__HotListPaneExisted, _
                        i__HotListPaneSavedHWnd _
                    )
                End If
                b__Activated = b_Activate
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reading gives False while the pane is inactive. Setting True activates the pane if it is
    ''' hidden, and setting False hides the pane but keeps its tab visible. Both setters do nothing
    ''' while the pane is inactive.
    ''' </summary>
    Friend Property Visible() As Boolean
        Get
            If b__Activated = False Then Return _
                    False
            Return m__HotListPane.Visible
        End Get
        Set ( _
                ByVal Value As Boolean _
            )
            If Value Then
                If b__Activated Then
                    If m__HotListPane. _
                            Visible = False Then
                        m__HotListPane.Activate()
                    End If
                End If
            Else
                If b__Activated Then
                    m__HotListPane.Visible = _
                        False
                    m__HotListPane.TabVisible = _
                        True
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' True only on a read where the pane is visible and the previous read saw it hidden; each read
    ''' updates b__Visible. Example: reads while the pane is hidden, visible, visible, hidden,
    ''' visible return False, True, False, False, True.
    ''' </summary>
    Friend ReadOnly Property NewlyVisible() As _
            Boolean
        Get
            Dim b_Visible As Boolean = _
                Visible
            Dim b_FirstTime As Boolean = _
                ( _
                    b_Visible And _
                    (b_Visible <> _
                        b__Visible) _
                )
            b__Visible = _
                b_Visible
            NewlyVisible = b_FirstTime
        End Get
    End Property

    Friend ReadOnly Property Form() As frmHotList
        Get
            Return o__frmHotList
        End Get
    End Property

    Friend Sub UpdateTreeView()
        ' Skipped until NewlyVisible has recorded the pane as visible.
        If b__Activated AndAlso b__Visible _
                Then o__frmHotList.UpdateTreeView()
    End Sub

    Friend Sub UpdateMenuStrip()
        If b__Activated AndAlso b__Visible Then
            o__frmHotList.UpdateMenuStrip()
        End If
    End Sub

    Private Function f_CreateHotListPane( _
            ByVal i_HWnd As Integer, _
            ByVal s_IconPath As String, _
            ByVal s_Caption As String, _
            ByVal s_TabCaption As String _
        ) As Boolean

        Return TaskPane.f_CreateTaskPane( _
                m__HotListPane, _
                b__HotListPaneExisted, _
                i__HotListPaneSavedHWnd, _
                i_HWnd, _
                s_IconPath, _
                s_Caption, _
                s_TabCaption _
                )

    End Function

    ''' <summary>
    ''' Reselects the active document after giving the pane a new window handle, and returns the
    ''' helper's result.
    ''' </summary>
    Private Function f_SetHotListPaneHWnd( _
        ByVal i_HWnd As Integer _
        ) As Boolean
        Dim b_Result As Boolean = _
            TaskPane.f_SetTaskPaneHWnd( _
                m__HotListPane, _
                i_HWnd _
            )
        Utilities.p_ReselectActiveDocument()
        Return b_Result
    End Function

    ''' <summary>
    ''' Reads the window handle currently set on the pane.
    ''' </summary>
    Private Function f_GetHotListPaneHWnd() As _
            Integer

        Return TaskPane.f_GetTaskPaneHwnd( _
                m__HotListPane _
                )
    End Function

    Friend Function Dump( _
            ByVal s_Prefix As String, _
            ByVal b_Extended As Boolean _
        ) As String
        Return o__frmHotList.Dump(s_Prefix, _
                    b_Extended _
                    )
    End Function

End Class
