Imports System.Runtime.InteropServices
Imports Extensibility
Imports Elnerex.MindManager.Interop
Imports System.Globalization

''' <summary>
''' The Guid and ProgId identify the COM class the host loads as this add-in; changing either breaks
''' the existing registration.
''' </summary>
<Guid("56F12255-79D3-440E-B35C-4EC13FD32066"), _
         ProgId("Elnerex.MmBrainstormAddIn.1")> _
Public Class Connect
    Implements IDTExtensibility2

#Region " Class Members "
    'Declare local variables
    Private startTime As DateTime = Now 'Use to override default creation datetime for imported MMP files

    Private m_applicationtaskpane As TaskPane
    Private o_addInInstance As Object
    Private WithEvents mmCommand As Command
    Private WithEvents mmCommand2 As Command
    Private WithEvents mmChallenge As Command
    Private WithEvents mmIdea As Command
    Private WithEvents mmInspiration As Command
    Protected WithEvents eventHandler As [Event] = Nothing
    'Internal variables
    Private addintext As String = My.Resources.connectName
    Private addinimage As String = My.Resources.connectImage1
    Private addinimagelarge As String = My.Resources.connectImage1
    Private bsCommandBar As CommandBar
    Private mmmenubutton As ribbonTab
    Private mmribbongroup As RibbonGroup
    Private mmribbonbutton As Control
    Private mform As MainForm = Nothing
#End Region

#Region " IDTCommand Implementation "
    ''' <summary>
    ''' The card deck is written only when deckchanged is set, so an unchanged deck leaves the file
    ''' on disk untouched.
    ''' </summary>
    Public Sub OnBeginShutdown(ByRef custom As Array) _
    Implements IDTExtensibility2.OnBeginShutdown
        'Save any data to MMP
        If deckchanged Then
            DeckSave(MAGetLocalDataPath(My.Resources.fileCards))
        End If
    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As Array) _
    Implements IDTExtensibility2.OnAddInsUpdate
    End Sub

    Public Sub OnStartupComplete(ByRef custom As Array) _
    Implements IDTExtensibility2.OnStartupComplete
    End Sub

    ''' <summary>
    ''' Teardown order matters. The deck and application are detached first, then the task pane is
    ''' deleted while its reference is still valid, then each command and the event object are
    ''' released.
    ''' </summary>
    Public Sub OnDisconnection(ByVal RemoveMode As ext_DisconnectMode, _
                               ByRef custom As Array) _
    Implements IDTExtensibility2.OnDisconnection
        '************************************************************************************************
        'MindManager will release the application COM object, however we need to
        'release all other COM objects here. This includes the objects from Commands,
        'Events, but also any direct references to MM objects. In this case, the
        'variable m_applicationtaskpane is a direct reference to a MM object.
        '
        '[Note]
        '"Releasing" is not the same as "nulling", setting to Nothing. Releasing
        'a COM object will decrease the reference count by one. And when reference
        'count reaches zero, the object is released and removed from memory.
        'In .Net there's basically two kinds of objects, managed and unmanaged (done
        'as COM objects). Managed objects are handled by Garbage Collector and are
        'eventually removed when they are no longer referenced. The method 
        'ReleaseComObject or FinalReleaseComObject handles unmanaged objects.
        '
        'The emphasis here is that the developer MUST release every COM object and MUST
        'do it correctly. In the old COM world you would do this by calling AddRef and
        'Release respectively. Reference counting errors will cause memory leaks and
        'continuous references can lead to crashed applications. Make sure you have
        'understood reference counting very well before you use this method below.
        '
        'For more background information, see MSDN for ReleaseComObject and Runtime
        'Callable Wrapper (RCW).
        '************************************************************************************************

        'However, we do need to release the application COM object here first. This is the
        'exception. If we release the application before anything else, nothing will work because
        'we no longer connected to the MM application.
        '************************************************************************************************
        'Release from memory any objects you destroyed when the add-in unloaded upon exit
        '************************************************************************************************
        mdlMapAPI.setMMapp(Nothing, Nothing)  'Release application object and deck
        ' Delete runs before the field is cleared, because the pane cannot be reached afterwards.
        m_applicationtaskpane.Delete()
        m_applicationtaskpane = Nothing
        mform.Dispose()
        mform = Nothing
        ' ReleaseComObject lowers the wrapper's count but leaves the fields set. None of these
        ' commands or eventHandler may be used after this point.
        System.Runtime.InteropServices.Marshal.ReleaseComObject( _
                    mmCommand2)
        System.Runtime.InteropServices.Marshal.ReleaseComObject( _
                    mmChallenge)
        System.Runtime.InteropServices.Marshal.ReleaseComObject( _
                    mmIdea)
        System.Runtime.InteropServices.Marshal.ReleaseComObject( _
                    mmInspiration)
        System.Runtime.InteropServices.Marshal.ReleaseComObject( _
                    eventHandler)
        System.Runtime.InteropServices.Marshal.ReleaseComObject( _
                    mmCommand)
        ' The application reference is cleared only after every object obtained from it has been
        ' released.
        m_ApplicationObject = Nothing '  Release the application COM object
        o_addInInstance = Nothing
        GC.Collect() 'Force garbage collection to clean up other references
    End Sub
#End Region

#Region " Instance Methods "
    ''' <summary>
    ''' ByRef so the caller's variable is cleared too. A failed Delete is only traced, and the
    ''' reference is still set to Nothing.
    ''' </summary>
    Public Sub DeleteButton(ByRef button As Control)
        If Not button Is Nothing Then
            Try
                button.Delete()
            Catch ex As Exception
                ' This Trace.WriteLine overload takes the caption as the category, not as part of
                ' the message.
                Trace.WriteLine("cannot delete button", button.Caption)
            End Try
            button = Nothing
        End If
    End Sub
#End Region

#Region " Add-In Initialization "
    Public Sub OnConnection(ByVal application As Object, _
                            ByVal connectMode As ext_ConnectMode, _
                            ByVal addInInst As Object, _
                            ByRef custom As Array) _
    Implements IDTExtensibility2.OnConnection
        ' Resets the field initializer's value so timing starts from the connection rather than
        ' from object construction.
        startTime = Now
        p_Trace("Start timing " & CType(TimeOfDay(), String))

        'If the addin is being loaded by Mindmanager, then
        'store the application object
        m_ApplicationObject = DirectCast(application, Application)
        o_addInInstance = addInInst
        'Set the default deck to the one we are running in, we should always only
        'want to work with the deck in the window the addin was launched in
        setMMapp(m_ApplicationObject, Nothing)
        'Force a UI culture change for the add-in so that any localized alerts are displayed in the correct language
        System.Threading.Thread.CurrentThread.CurrentUICulture = _
            New CultureInfo(m_ApplicationObject.MindManagerLanguage)
        'This line gets a reference to the Ribbon Object
        mmribbongroup = _
            m_ApplicationObject.Ribbon.Tabs.Item(1). _
                Groups.FindRibbonGroupByUri( _
                "http://www.elnerex.com/MindManager/Ribbon/2007/ToolsGroup")
            ' Removes a control left in the group under the add-in's name, so reconnecting does
            ' not add a second button.
            Dim iControlIndex As Integer = mmribbongroup.GroupControls.FindByName(My.Resources.connectName)
            If iControlIndex > 0 Then mmribbongroup.GroupControls(iControlIndex).Delete()
        Dim icon As String
        Dim largeicon As String
        'Command 1
        mmCommand = _
            m_ApplicationObject.Commands.Add( _
                "Elnerex.MmBrainstormAddIn", "brainstorm")
        ' Caption and ToolTip are each two resource strings joined by a line feed.
        mmCommand.Caption = My.Resources.connectName & vbLf & _
            My.Resources.mmBrainstormingCmdKeytip
        mmCommand.ToolTip = My.Resources.ttconnect1 & vbLf & _
            My.Resources.connectName
        ' addinimage and addinimagelarge hold the same resource, so both sizes use the same file.
        ' The other commands likewise pass one image for both.
        icon = MAGetImagePath(addinimage)
        mmCommand.ImagePath = icon
        largeicon = MAGetImagePath(addinimagelarge)
        mmCommand.LargeImagePath = largeicon
        'Command 2
        mmCommand2 = _
            m_ApplicationObject.Commands.Add( _
                "Elnerex.MmBrainstormAddIn", "brainstorm2")
        mmCommand2.Caption = My.Resources.mmCommand2
        icon = MAGetImagePath(My.Resources.mmCommand2Image)
        mmCommand2.ImagePath = icon
        mmCommand2.LargeImagePath = icon
        'Command mmChallenge
        mmChallenge = _
            m_ApplicationObject.Commands.Add( _
                "Elnerex.MmBrainstormAddIn", "challenge")
        mmChallenge.Caption = My.Resources.mmChallenge
        icon = MAGetImagePath(My.Resources.mmChallengeImage)
        mmChallenge.ImagePath = icon
        mmChallenge.LargeImagePath = icon
        'Command mmIdea
        mmIdea = _
            m_ApplicationObject.Commands.Add( _
                "Elnerex.MmBrainstormAddIn", "idea")
        mmIdea.Caption = My.Resources.mmIdea
        icon = MAGetImagePath(My.Resources.mmIdeaImage)
        mmIdea.ImagePath = icon
        mmIdea.LargeImagePath = icon
        'Command mmInspiration
        mmInspiration = _
            m_ApplicationObject.Commands.Add _
                ("Elnerex.MmBrainstormAddIn", "inspiration")
        mmInspiration.Caption = My.Resources.mmInspiration
        icon = MAGetImagePath(My.Resources.mmInspirationImage)
        mmInspiration.ImagePath = icon
        mmInspiration.LargeImagePath = icon
        'Create the ribbon button for the group
        'Add a separator and the ribbon button to the group 
        mmribbongroup.GroupControls.AddSeparator(0)
        ' The two-part button hosts mmCommand. The sub-commands below become its drop-down
        ' entries.
        mmribbonbutton = _
            mmribbongroup.GroupControls.AddTwoPartButton(mmCommand, 1)
        'Attach commands for subbuttons to ribbon button
        mmribbonbutton.Controls.AddButton(mmCommand2, 0)
        mmribbonbutton.Controls.AddSeparator(0)
        mmribbonbutton.Controls.AddButton(mmChallenge, 0)
        mmribbonbutton.Controls.AddButton(mmIdea, 0)
        mmribbonbutton.Controls.AddButton(mmInspiration, 0)
        'Create the form   
        If IsNothing(mform) Then
            ' The form and its task pane are created once. The pane hosts the form through its
            ' window handle, and reading Handle forces that handle to exist.
            mform = New MainForm
            'Create a task pane
            Dim s_IconPath As String = _
                MAGetImagePath(My.Resources.mmbrainstorm16Image)
            'create task pane for "mform" into the collection of application taskpanes
            Dim p_Handle As Int32 = mform.Handle.ToInt32
            m_applicationtaskpane = _
                m_ApplicationObject.TaskPanes.Add _
                    (p_Handle, s_IconPath, My.Resources.connectName, _
                     My.Resources.connectName)
            If m_applicationtaskpane.IsValid Then
            End If
            'Reset by setting setMMapp to nothing, then
            'setting to the addins taskpane of this instance
            setMMapp(Nothing, Nothing)
            setMMapp(m_ApplicationObject, m_applicationtaskpane)
        End If 'Nothing(mform)
        ' Runs after the form block and needs m_applicationtaskpane already set, which that block
        ' does on the first connection.
        m_applicationtaskpane.TabVisible = True
        m_applicationtaskpane.Width = 280
        'Always set the default to be the brainstorm form with no new ideas or card showing
        mform.SetMode(1)
        '*********************************  
        'Set up events for mmcommand.Executed and mmcard.Executed
        '"New Ideas" event happens in the form because form events happen in the form and 
        '"brainstorm" event happens in the connect class because we need to access 
        'mm.taskpane.visibility property of the taskpane and this is available only during
        'the connect class.
        'When an editor event occurs, and after the command occurs, the background
        'event occurs if one is registered. 
        Dim myEventMask As Integer = 526792
        ' The mask is passed to the host unchanged. Every event it fires goes to
        ' eventHandler_Fire, and this object is released in OnDisconnection.
        eventHandler = _
            m_ApplicationObject.Events.AddDocumentEvent(myEventMask, True, _
                                                    True, Nothing)
        p_Trace("End timing at " & CType(TimeOfDay(), String))
    End Sub
#End Region

#Region " Button Event Handlers "
    'Here we handle the command executed and update events and rules
    'for when the commands can and cannot be run
    'Note that the cards can only exist in the BrainStorming map for this addin
    Private Sub mmCommand_UpdateState(ByRef enabled As Boolean, _
                                            ByRef checked As Boolean) _
    Handles mmCommand.UpdateState
        ' An expired trial disables this command. Checked mirrors whether the add-in pane
        ' currently has focus.
        enabled = (Not f_IsExpiredTrial)
        checked = m_applicationtaskpane.IsActivated
    End Sub
    Private Sub mmCommand2_UpdateState(ByRef enabled As Boolean, _
                                             ByRef checked As Boolean) _
    Handles mmCommand2.UpdateState
        enabled = (Not f_IsExpiredTrial)
        checked = m_applicationtaskpane.IsActivated
    End Sub
    Private Sub mmChallenge_UpdateState(ByRef enabled As Boolean, _
                                              ByRef checked As Boolean) _
    Handles mmChallenge.UpdateState
        ' Challenge stays enabled regardless of trial state, unlike the other commands.
        enabled = (True)
        checked = False
    End Sub
    Private Sub mmIdea_UpdateState(ByRef enabled As Boolean, _
                                         ByRef checked As Boolean) _
    Handles mmIdea.UpdateState
        enabled = (Not f_IsExpiredTrial)
        checked = False
    End Sub
    Private Sub mmInspiration_UpdateState(ByRef enabled As Boolean, _
                                                ByRef checked As Boolean) _
    Handles mmInspiration.UpdateState
        enabled = (Not f_IsExpiredTrial)
        checked = False
    End Sub

    ''' <summary>
    ''' mmCommand2_Click repeats this logic line for line, so a change here must be made there as
    ''' well.
    ''' </summary>
    Private Sub mmCommand_Click() Handles mmCommand.Executed
        'Here we are dealing with the case
        'of a Mmbp inside a Mmap.
        'When the task pane is closed then the very first time
        'the addin command is clicked the user wants to open the addIn in the
        'task pane.
        'In the case of repeated clicks after the initial opening of the TaskPane
        'during use of the addin the user wants to hide the taskpane
        'visibile property to "open" or "close" it. Note that when a taskpane
        'is closed, and the tabvisible property =False then the close button on the
        'taskpane hides the only tab in the taskpane and basically leaves the taskpane
        'disabled. This den is only accessible via the command by setting the
        'tabvisible property to true.
        'Note the visibility and tabvisible properties must be set in the proper order
        'Note tabvisible only needs to be set once
        'One you set tabvisible, the user can close the taskpane via widget
        'close button, but all subsequent opensing of the tab is only available via
        'the addin command or ribbon button.
        If Not m_applicationtaskpane.IsActivated Then
            'addIn taskpane does not have focus, but taskpane may be
            'closed or open
            m_applicationtaskpane.Activate()
            ' The form is shown after Activate, so it draws inside a pane that is already active.
            mform.Show()
        Else
            'addIn taskpane has focus, but can be open or hidden
            'by a widget close, in which case we want to hide it
            'else show it if it widget closed
            m_applicationtaskpane.Visible = Not m_applicationtaskpane.Visible
        End If
        'always ensure tabvisible is true, once the user
        'actually puts focus on the taskpane between uses of the addIn
        'the widget close button is not disabled (close hides the tab),
        'but once the taskpane is "closed" then the command button is disabled
        m_applicationtaskpane.TabVisible = True
    End Sub
    Private Sub mmCommand2_Click() Handles mmCommand2.Executed
        'Here we are dealing with the case
        'of a Mmbp inside a Mmap.
        'When the task pane is closed then the very first time
        'the addin command is clicked the user wants to open the addIn in the
        'task pane.
        'In the case of repeated clicks after the initial opening of the TaskPane
        'during use of the addin the user wants to hide the taskpane
        'visibile property to "open" or "close" it. Note that when a taskpane
        'is closed, and the tabvisible property =False then the close button on the
        'taskpane hides the only tab in the taskpane and basically leaves the taskpane
        'disabled. This den is only accessible via the command by setting the
        'tabvisible property to true.
        'Note the visibility and tabvisible properties must be set in the proper order
        'Note tabvisible only needs to be set once
        'One you set tabvisible, the user can close the taskpane via widget
        'close button, but all subsequent opensing of the tab is only available via
        'the addin command or ribbon button.
        If Not m_applicationtaskpane.IsActivated Then
            'addIn taskpane does not have focus, but taskpane may be
            'closed or open
            m_applicationtaskpane.Activate()
            mform.Show()
        Else
            'addIn taskpane has focus, but can be open or hidden
            'by a widget close, in which case we want to hide it
            'else show it if it widget closed
            m_applicationtaskpane.Visible = Not m_applicationtaskpane.Visible
        End If
        'always ensure tabvisible is true, once the user
        'actually puts focus on the taskpane between uses of the addIn
        'the widget close button is not disabled (close hides the tab),
        'but once the taskpane is "closed" then the command button is disabled
        m_applicationtaskpane.TabVisible = True
    End Sub

    ''' <summary>
    ''' All three dialog commands tolerate a missing form and then do nothing.
    ''' </summary>
    Private Sub mmChallenge_Click() Handles mmChallenge.Executed
        If Not IsNothing(mform) Then mform.dlgChallengeShow()
    End Sub
    Private Sub mmIdea_Click() Handles mmIdea.Executed
        If Not IsNothing(mform) Then mform.dlgEnterIdeasShow()
    End Sub
    Private Sub mmInspiration_Click() Handles mmInspiration.Executed
        ' When the pane lacks focus, it is activated so the form can reset. A pane that was hidden
        ' before is hidden again, because Activate may show it.
        If Not m_applicationtaskpane.IsActivated Then
            Dim visibleState As Boolean = m_applicationtaskpane.Visible
            m_applicationtaskpane.Activate()
            'brings page back to "inspiration" view as soon as command is run from replies etc else
            'could be showing ideas or replies 
            mform.ResetForm()
            If Not visibleState Then m_applicationtaskpane.Visible = visibleState
        End If
        'always ensure tabvisible is true, once the user
        'actually puts focus on the taskpane between uses of the addIn
        'the widget close button is not disabled (close hides the tab),
        'but once the taskpane is "closed" then the command button is disabled
        m_applicationtaskpane.TabVisible = True
        ' The inspiration page is selected before the card dialog opens, so the card shows on that
        ' page.
        If Not IsNothing(mform) Then
            mform.SetMode(2) 'Switch to inspiration page
            mform.dlgCardShow()
        End If
    End Sub

    'Event handling logic
    Private Sub eventHandler_Fire(ByVal flag As Integer, _
                                  ByVal timing As MmEventTime, _
                                  ByVal source As Object, _
                            ByRef [extra] As Object) _
    Handles eventHandler.Fired
        ' The raw event flag is forwarded. The form decides how to react, and events arriving
        ' before the form exists are dropped.
        If Not IsNothing(mform) Then mform.MMHandleSelectionEvent(flag)
    End Sub
#End Region

End Class
