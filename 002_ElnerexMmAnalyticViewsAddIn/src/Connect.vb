' Plugs an add-in into the host mind-mapping application through IDTExtensibility2. On connection
' it builds a ribbon group on the Analyze tab with a New button and two drop-down buttons, View
' and Add, and subscribes to document events. On disconnection it takes those objects down again.
' Each drop-down holds twenty fixed slot commands whose captions and menu visibility are rewritten
' from the saved views that views.ViewsLoad finds in the current map, so slot N always stands for
' view N. UpdateState callbacks and the event sink refresh the slots through
' UpdateViewAddCommands, while slot clicks go through p_HandleViewAddCommand to the single shared
' MainForm, passing a view index and an add-topics flag. The host reference must be set first,
' commands must exist before ribbon buttons bind to them, and the event sink is registered last.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.Globalization
Imports System.Resources
Imports Elnerex.MindManager.Interop
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' GuidAttribute fixes the COM class identifier and ProgIdAttribute the programmatic name this
''' class is registered under for COM, so changing either changes the identity that existing
''' registrations point at.
''' </summary>
<GuidAttribute("01295386-BE60-4577-9BED-DC3CA3F57385"), ProgIdAttribute("Elnerex.MmAnalyticViewsAddIn.1")> Public Class Connect

    Implements Extensibility.IDTExtensibility2
    ''' <summary>
    ''' Set when the instance is created and set again at the start of OnConnection, so once
    ''' connected it holds the connection time.
    ''' </summary>
    Private startTime As Date = Now
    ''' <summary>
    ''' Edition read from the host in OnConnection. OnDisconnection tests it to tell whether the
    ''' ribbon group, commands and event sink were ever built and so need releasing.
    ''' </summary>
    Private currentedition As MmEdition
    ''' <summary>
    ''' The add-in instance object handed in by the host in OnConnection, kept until disconnection
    ''' clears it.
    ''' </summary>
    Private o_addInInstance As Object
    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach Click and UpdateState handlers to whatever
    ''' command object the field currently holds; reassigning the field moves the handlers to the
    ''' new object automatically.
    ''' </summary>
    Private WithEvents NewCommand As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand As Elnerex.MindManager.Interop.Command

    ''' <summary>
    ''' These two are created in OnConnection with caption and tooltip resources but no images, and
    ''' their UpdateState handlers always report them enabled.
    ''' </summary>
    Private WithEvents ManageTemplatesCommand As Elnerex.MindManager.Interop.Command
    Private WithEvents NoSavedViewsCommand As Elnerex.MindManager.Interop.Command
    ''' <summary>
    ''' Twenty fixed View slots. Slot N is captioned from saved view N and is hidden in the
    ''' drop-down when the current map has N or fewer views; its click calls p_HandleViewCommand(N).
    ''' </summary>
    Private WithEvents ViewCommand0 As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand1 As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand2 As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand3 As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand4 As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand5 As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand6 As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand7 As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand8 As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand9 As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand10 As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand11 As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand12 As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand13 As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand14 As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand15 As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand16 As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand17 As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand18 As Elnerex.MindManager.Interop.Command
    Private WithEvents ViewCommand19 As Elnerex.MindManager.Interop.Command
    ''' <summary>
    ''' Twenty fixed Add slots, laid out exactly like the View slots. Slot N uses the same view N
    ''' for its caption and visibility, and its click calls p_HandleAddCommand(N).
    ''' </summary>
    Private WithEvents AddCommand0 As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand1 As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand2 As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand3 As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand4 As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand5 As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand6 As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand7 As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand8 As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand9 As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand10 As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand11 As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand12 As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand13 As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand14 As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand15 As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand16 As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand17 As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand18 As Elnerex.MindManager.Interop.Command
    Private WithEvents AddCommand19 As Elnerex.MindManager.Interop.Command

    ' Some other events
    Private viewscount As Integer = 0

    ''' <summary>
    ''' Sink returned by AddDocumentEvent, with Fire routed to eventHandler_Fire through WithEvents.
    ''' It stays Nothing when OnConnection returns at the edition check.
    ''' </summary>
    Protected WithEvents eventHandler As Elnerex.MindManager.Interop.Event = Nothing

    ' Controls (those that are command launchers)

    Private mmribbongroup As Elnerex.MindManager.Interop.RibbonGroup
    ''' <summary>
    ''' Controls returned by AddButton and AddTwoPartButton. The View and Add controls are two-part
    ''' buttons whose Controls collections receive the slot buttons.
    ''' </summary>
    Private NewRibbonButton As Elnerex.MindManager.Interop.Control
    Private ViewRibbonButton As Elnerex.MindManager.Interop.Control
    Private AddRibbonButton As Elnerex.MindManager.Interop.Control

    ''' <summary>
    ''' Element N holds the drop-down button bound to ViewCommandN (AddCommandN for the second
    ''' array); both arrays are filled in OnConnection.
    ''' </summary>
    Private ViewCommandbutton(20) As Elnerex.MindManager.Interop.Control
    Private AddCommandButton(20) As Elnerex.MindManager.Interop.Control
    ''' <summary>
    ''' Saved-view store shared by every handler. ViewsLoad(map) reloads it for the given map and
    ''' returns the view count, and ViewRead(i).analyticsview supplies the text used as slot i's
    ''' caption. Each refresh reloads before reading, so captions follow whichever map is current.
    ''' </summary>
    Private views As New mdlViewData
    ''' <summary>
    ''' One form for the whole connection: OnConnection creates it and every click reuses it. The
    ''' event handler checks it for Nothing, because it does not exist before connection or when the
    ''' edition check stops OnConnection early.
    ''' </summary>
    Dim mform As MainForm = Nothing

#Region "Add-In Hook Functions"
    ''' <summary>
    ''' IDTExtensibility2 requires this callback and the next two. All setup happens in OnConnection
    ''' and all teardown in OnDisconnection, so these three stay empty.
    ''' </summary>
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown

    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate

    End Sub

    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete

    End Sub

    ''' <summary>
    ''' Undoes OnConnection according to how far it got. When the edition check made OnConnection
    ''' return early, only the host references are cleared. Otherwise every command wrapper and the
    ''' event sink are released, the ribbon group is removed and the host link is cleared.
    ''' </summary>
    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection

        ' For editions other than MmEditionPro no commands, group or sink were created. Passing
        ' those Nothing fields to Marshal.ReleaseComObject would throw, so this branch only drops
        ' references.
        If currentedition <> MmEdition.MmEditionPro Then
            mdlMapAPI.setMMapp(Nothing, Nothing)
            mdlUtil.m_ApplicationObject = Nothing
            o_addInInstance = Nothing
            ' GC.Collect lets the runtime finalize wrappers that are no longer referenced, so the
            ' host's COM objects are let go without waiting for a later collection.
            GC.Collect()
        Else
            ' All the command variables need to be released.
            Marshal.ReleaseComObject(NewCommand)
            ' ReleaseComObject decrements the runtime callable wrapper's reference count. The
            ' field still holds the wrapper afterwards, so using a command once its count has
            ' reached zero raises an exception.
            Marshal.ReleaseComObject(ViewCommand)
            Marshal.ReleaseComObject(AddCommand)

            Marshal.ReleaseComObject(ManageTemplatesCommand)
            Marshal.ReleaseComObject(NoSavedViewsCommand)
            ' Each of the forty slot commands created in CreateViewAddCommands is released
            ' individually here. Adding or removing a slot there needs a matching change in this
            ' list.
            Marshal.ReleaseComObject(ViewCommand0)
            Marshal.ReleaseComObject(ViewCommand1)
            Marshal.ReleaseComObject(ViewCommand2)
            Marshal.ReleaseComObject(ViewCommand3)
            Marshal.ReleaseComObject(ViewCommand4)
            Marshal.ReleaseComObject(ViewCommand5)
            Marshal.ReleaseComObject(ViewCommand6)
            Marshal.ReleaseComObject(ViewCommand7)
            Marshal.ReleaseComObject(ViewCommand8)
            Marshal.ReleaseComObject(ViewCommand9)
            Marshal.ReleaseComObject(ViewCommand10)
            Marshal.ReleaseComObject(ViewCommand11)
            Marshal.ReleaseComObject(ViewCommand12)
            Marshal.ReleaseComObject(ViewCommand13)
            Marshal.ReleaseComObject(ViewCommand14)
            Marshal.ReleaseComObject(ViewCommand15)
            Marshal.ReleaseComObject(ViewCommand16)
            Marshal.ReleaseComObject(ViewCommand17)
            Marshal.ReleaseComObject(ViewCommand18)
            Marshal.ReleaseComObject(ViewCommand19)
            Marshal.ReleaseComObject(AddCommand0)
            Marshal.ReleaseComObject(AddCommand1)
            Marshal.ReleaseComObject(AddCommand2)
            Marshal.ReleaseComObject(AddCommand3)
            Marshal.ReleaseComObject(AddCommand4)
            Marshal.ReleaseComObject(AddCommand5)
            Marshal.ReleaseComObject(AddCommand6)
            Marshal.ReleaseComObject(AddCommand7)
            Marshal.ReleaseComObject(AddCommand8)
            Marshal.ReleaseComObject(AddCommand9)
            Marshal.ReleaseComObject(AddCommand10)
            Marshal.ReleaseComObject(AddCommand11)
            Marshal.ReleaseComObject(AddCommand12)
            Marshal.ReleaseComObject(AddCommand13)
            Marshal.ReleaseComObject(AddCommand14)
            Marshal.ReleaseComObject(AddCommand15)
            Marshal.ReleaseComObject(AddCommand16)
            Marshal.ReleaseComObject(AddCommand17)
            Marshal.ReleaseComObject(AddCommand18)
            Marshal.ReleaseComObject(AddCommand19)

            Marshal.ReleaseComObject(eventHandler)

            ' Free the add-in object
            o_addInInstance = Nothing
            ' Deletes the whole ribbon group, together with its New, View and Add buttons and
            ' their drop-down slot buttons. This runs while the host link is still set; setMMapp
            ' clears it afterwards.
            mmribbongroup.Delete()

            ' Disconnect from Mindmanager
            mdlMapAPI.setMMapp(Nothing, Nothing)
            System.GC.Collect()

        End If

    End Sub

    ''' <summary>
    ''' Builds the add-in in a fixed order: register the host, set the UI culture, check the
    ''' edition, create the ribbon group, create all commands, bind them to buttons, create the form
    ''' and subscribe to events. Each step reads objects made by an earlier one, so reordering
    ''' breaks later steps.
    ''' </summary>
    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        ' The flags are combined by addition. That equals a bitwise Or only while each flag is a
        ' distinct single bit listed once; a flag added twice would carry into another bit and
        ' subscribe to a different event.
        Const EVENT_MASK As Integer = MmEventType.mmEventDocumentOpen _
                                    + MmEventType.mmEventWindowActivate_ _
                                    + MmEventType.mmEventBrowserSelection _
                                    + MmEventType.mmEventSelectionChanged _
                                    + MmEventType.mmEventScreenPointerMove _
                                    + MmEventType.mmEventWindowsDisplayedItemsChanged _
                                    + MmEventType.mmEventTopicOpenHyperlink


        startTime = Now() '  ' Logging startup time

        mdlUtil.p_Trace("OnConnection() started")

        o_addInInstance = addInInst
        ' Registers the host object with the helper modules. p_SetLanguage and the edition check
        ' below both read m_ApplicationObject, so it must already refer to the host at that point.
        mdlMapAPI.setMMapp(application, Nothing)

        ' The culture is set before any My.Resources string is read below, so the captions,
        ' tooltips and group name are looked up in the host's language.
        p_SetLanguage() ' I want a certain language for this install

        ' 10.1.164 Only load in MM Pro.
        currentedition = m_ApplicationObject.Edition
        ' Returning here leaves mmribbongroup, every command, mform and eventHandler as Nothing.
        ' OnDisconnection relies on currentedition to skip them.
        If currentedition <> Elnerex.MindManager.Interop.MmEdition.MmEditionPro Then
            Exit Sub
        End If

        'Location of the new group will usually be to the right of the last standard group.
        'if another built-in group is preferred, set the location parameter to mmGroupCustom and specify GroupBuiltinName parameter

        mmribbongroup = m_ApplicationObject.Ribbon.Tabs(MmRibbonTabType.mmTabAnalyze).Groups.Add(MmRibbonGroupType.mmGroupStart, My.Resources.MmAnalyticViewsAddIn.DisplayName, "http://www.elnerex.com/MindManager/Ribbon/2007/AnalasysGroup", MAGetImagePath(My.Resources.MmAnalyticViewsAddIn.mmCommand3Image, False))
        ' FindByName returns an index into the group's controls. Only a positive index counts as a
        ' hit, and that control is deleted; a result of 0 leaves the group as it is.
        Dim iCtl As Integer = mmribbongroup.GroupControls.FindByName("analytics")
        If iCtl > 0 Then
            mmribbongroup.GroupControls(iCtl).Delete()
        End If

        ' 9.102
        ' Load the Lhs toolbar image and add in a command control
        ' At the end of this process, the command variable will be set
        ' and the associated with the OnAction property of the cells
        ' of the LHS toolbar.
        NewCommand = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())

        ' The caption joins the label and its key-tip resource with a line feed. The tooltip joins
        ' a description and the label the same way, and the Add and View commands repeat the
        ' pattern.
        NewCommand.Caption = My.Resources.MmAnalyticViewsAddIn.mmCommand & vbLf & My.Resources.MmAnalyticViewsAddIn.mmCommandNewKeyTip
        NewCommand.ToolTip = My.Resources.MmAnalyticViewsAddIn.ttconnect1 & vbLf & My.Resources.MmAnalyticViewsAddIn.mmCommand

        ' images for RHS toolbar

        NewCommand.ImagePath = MAGetImagePath(My.Resources.MmAnalyticViewsAddIn.mmCommand1Image, True)
        ' The second argument to MAGetImagePath is True for ImagePath and False for
        ' LargeImagePath, both built from the same image resource.
        NewCommand.LargeImagePath = MAGetImagePath(My.Resources.MmAnalyticViewsAddIn.mmCommand1Image, False)

        ' f_NextCommandId numbers ids in creation order. NewCommand got AnalyticViewsCmd1, this
        ' gets 2, ViewCommand 3, ManageTemplatesCommand 4, NoSavedViewsCommand 5, and the forty
        ' slot commands 6 through 45. Moving any of these calls renumbers every id after it.
        AddCommand = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand.Caption = My.Resources.MmAnalyticViewsAddIn.mmCommand2 & vbLf & My.Resources.MmAnalyticViewsAddIn.mmCommandAddKeyTip
        AddCommand.ToolTip = My.Resources.MmAnalyticViewsAddIn.ttconnect3 & vbLf & My.Resources.MmAnalyticViewsAddIn.mmCommand2

        ' images for RHS toolbar

        AddCommand.ImagePath = MAGetImagePath(My.Resources.MmAnalyticViewsAddIn.mmCommand2Image, True)
        AddCommand.LargeImagePath = MAGetImagePath(My.Resources.MmAnalyticViewsAddIn.mmCommand2Image, False)


        ' Main View command. Its click opens view 0, the same result as the first View slot, and
        ' it is enabled only when the current map has saved views.
        ViewCommand = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand.Caption = My.Resources.MmAnalyticViewsAddIn.mmCommand3 & vbLf & My.Resources.MmAnalyticViewsAddIn.mmCommandViewKeyTip
        ViewCommand.ToolTip = My.Resources.MmAnalyticViewsAddIn.ttconnect2 & vbLf & My.Resources.MmAnalyticViewsAddIn.mmCommand3

        ' images for RHS toolbar

        ViewCommand.ImagePath = MAGetImagePath(My.Resources.MmAnalyticViewsAddIn.mmCommand3Image, True)
        ViewCommand.LargeImagePath = MAGetImagePath(My.Resources.MmAnalyticViewsAddIn.mmCommand3Image, False)

        ' These two commands get text only. Their UpdateState handlers always enable them.
        ManageTemplatesCommand = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ManageTemplatesCommand.Caption = My.Resources.MmAnalyticViewsAddIn.mmCommand11
        ManageTemplatesCommand.ToolTip = My.Resources.MmAnalyticViewsAddIn.ttconnect11

        NoSavedViewsCommand = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        NoSavedViewsCommand.Caption = My.Resources.MmAnalyticViewsAddIn.mmCommand21
        NoSavedViewsCommand.ToolTip = My.Resources.MmAnalyticViewsAddIn.ttconnect21

        ' The slot commands must exist before the AddButton calls below bind them.
        ' CreateViewAddCommands leaves VisibleInDynamicMenu unset, so UpdateViewAddCommands runs
        ' right after to hide the slots that have no view.
        CreateViewAddCommands()
        UpdateViewAddCommands()

        ' New is a plain button. View and Add are two-part buttons: the main part fires the parent
        ' command, and the drop-down lists the slot buttons added to its Controls.
        NewRibbonButton = mmribbongroup.GroupControls.AddButton(NewCommand, MmControlStyle.mmButtonIconAndCaption)
        ViewRibbonButton = mmribbongroup.GroupControls.AddTwoPartButton(ViewCommand, MmControlStyle.mmButtonIconAndCaption)

        ' Slot button N is bound to ViewCommandN, so the Nth drop-down entry reaches
        ' p_HandleViewCommand(N) and shows the view whose name UpdateViewAddCommands put on it.
        ViewCommandbutton(0) = ViewRibbonButton.Controls.AddButton(ViewCommand0, MmControlStyle.mmButtonIconAndCaption)
        ViewCommandbutton(1) = ViewRibbonButton.Controls.AddButton(ViewCommand1, MmControlStyle.mmButtonIconAndCaption)
        ViewCommandbutton(2) = ViewRibbonButton.Controls.AddButton(ViewCommand2, MmControlStyle.mmButtonIconAndCaption)
        ViewCommandbutton(3) = ViewRibbonButton.Controls.AddButton(ViewCommand3, MmControlStyle.mmButtonIconAndCaption)
        ViewCommandbutton(4) = ViewRibbonButton.Controls.AddButton(ViewCommand4, MmControlStyle.mmButtonIconAndCaption)
        ViewCommandbutton(5) = ViewRibbonButton.Controls.AddButton(ViewCommand5, MmControlStyle.mmButtonIconAndCaption)
        ViewCommandbutton(6) = ViewRibbonButton.Controls.AddButton(ViewCommand6, MmControlStyle.mmButtonIconAndCaption)
        ViewCommandbutton(7) = ViewRibbonButton.Controls.AddButton(ViewCommand7, MmControlStyle.mmButtonIconAndCaption)
        ViewCommandbutton(8) = ViewRibbonButton.Controls.AddButton(ViewCommand8, MmControlStyle.mmButtonIconAndCaption)
        ViewCommandbutton(9) = ViewRibbonButton.Controls.AddButton(ViewCommand9, MmControlStyle.mmButtonIconAndCaption)
        ViewCommandbutton(10) = ViewRibbonButton.Controls.AddButton(ViewCommand10, MmControlStyle.mmButtonIconAndCaption)
        ViewCommandbutton(11) = ViewRibbonButton.Controls.AddButton(ViewCommand11, MmControlStyle.mmButtonIconAndCaption)
        ViewCommandbutton(12) = ViewRibbonButton.Controls.AddButton(ViewCommand12, MmControlStyle.mmButtonIconAndCaption)
        ViewCommandbutton(13) = ViewRibbonButton.Controls.AddButton(ViewCommand13, MmControlStyle.mmButtonIconAndCaption)
        ViewCommandbutton(14) = ViewRibbonButton.Controls.AddButton(ViewCommand14, MmControlStyle.mmButtonIconAndCaption)
        ViewCommandbutton(15) = ViewRibbonButton.Controls.AddButton(ViewCommand15, MmControlStyle.mmButtonIconAndCaption)
        ViewCommandbutton(16) = ViewRibbonButton.Controls.AddButton(ViewCommand16, MmControlStyle.mmButtonIconAndCaption)
        ViewCommandbutton(17) = ViewRibbonButton.Controls.AddButton(ViewCommand17, MmControlStyle.mmButtonIconAndCaption)
        ViewCommandbutton(18) = ViewRibbonButton.Controls.AddButton(ViewCommand18, MmControlStyle.mmButtonIconAndCaption)
        ViewCommandbutton(19) = ViewRibbonButton.Controls.AddButton(ViewCommand19, MmControlStyle.mmButtonIconAndCaption)

        ' Add is a two-part button whose drop-down is filled the same way as View's.
        AddRibbonButton = mmribbongroup.GroupControls.AddTwoPartButton(AddCommand, MmControlStyle.mmButtonIconAndCaption)

        ' Slot button N is bound to AddCommandN, so the Nth entry reaches p_HandleAddCommand(N)
        ' with the same view index that captions it.
        AddCommandButton(0) = AddRibbonButton.Controls.AddButton(AddCommand0, MmControlStyle.mmButtonIconAndCaption)
        AddCommandButton(1) = AddRibbonButton.Controls.AddButton(AddCommand1, MmControlStyle.mmButtonIconAndCaption)
        AddCommandButton(2) = AddRibbonButton.Controls.AddButton(AddCommand2, MmControlStyle.mmButtonIconAndCaption)
        AddCommandButton(3) = AddRibbonButton.Controls.AddButton(AddCommand3, MmControlStyle.mmButtonIconAndCaption)
        AddCommandButton(4) = AddRibbonButton.Controls.AddButton(AddCommand4, MmControlStyle.mmButtonIconAndCaption)
        AddCommandButton(5) = AddRibbonButton.Controls.AddButton(AddCommand5, MmControlStyle.mmButtonIconAndCaption)
        AddCommandButton(6) = AddRibbonButton.Controls.AddButton(AddCommand6, MmControlStyle.mmButtonIconAndCaption)
        AddCommandButton(7) = AddRibbonButton.Controls.AddButton(AddCommand7, MmControlStyle.mmButtonIconAndCaption)
        AddCommandButton(8) = AddRibbonButton.Controls.AddButton(AddCommand8, MmControlStyle.mmButtonIconAndCaption)
        AddCommandButton(9) = AddRibbonButton.Controls.AddButton(AddCommand9, MmControlStyle.mmButtonIconAndCaption)
        AddCommandButton(10) = AddRibbonButton.Controls.AddButton(AddCommand10, MmControlStyle.mmButtonIconAndCaption)
        AddCommandButton(11) = AddRibbonButton.Controls.AddButton(AddCommand11, MmControlStyle.mmButtonIconAndCaption)
        AddCommandButton(12) = AddRibbonButton.Controls.AddButton(AddCommand12, MmControlStyle.mmButtonIconAndCaption)
        AddCommandButton(13) = AddRibbonButton.Controls.AddButton(AddCommand13, MmControlStyle.mmButtonIconAndCaption)
        AddCommandButton(14) = AddRibbonButton.Controls.AddButton(AddCommand14, MmControlStyle.mmButtonIconAndCaption)
        AddCommandButton(15) = AddRibbonButton.Controls.AddButton(AddCommand15, MmControlStyle.mmButtonIconAndCaption)
        AddCommandButton(16) = AddRibbonButton.Controls.AddButton(AddCommand16, MmControlStyle.mmButtonIconAndCaption)
        AddCommandButton(17) = AddRibbonButton.Controls.AddButton(AddCommand17, MmControlStyle.mmButtonIconAndCaption)
        AddCommandButton(18) = AddRibbonButton.Controls.AddButton(AddCommand18, MmControlStyle.mmButtonIconAndCaption)
        AddCommandButton(19) = AddRibbonButton.Controls.AddButton(AddCommand19, MmControlStyle.mmButtonIconAndCaption)

        ' The check keeps an existing form if OnConnection runs again on the same instance. A new
        ' instance always starts with mform set to Nothing.
        If IsNothing(mform) Then
            mform = New MainForm
        End If

        ' Registered last, so Fire, which refreshes every slot command and forwards to mform,
        ' cannot run before all commands and the form exist.
        eventHandler = m_ApplicationObject.Events.AddDocumentEvent(EVENT_MASK, True, True, Nothing)

        mdlUtil.p_Trace("OnConnection() finished")

    End Sub
#End Region


#Region "Logic To control Command Availability"
    ''' <summary>
    ''' The host raises UpdateState and reads back enabled. New is enabled when at least one
    ''' document is open and MAIsEditable reports the current map editable; VB's And evaluates both
    ''' sides on every call.
    ''' </summary>
    Private Sub NewCommand_UpdateState(ByRef enabled As Boolean, ByRef checked As Boolean) Handles NewCommand.UpdateState

        MAGetCurrentMap()
        enabled = ((m_ApplicationObject.Documents.Count > 0) And MAIsEditable())


    End Sub
    ''' <summary>
    ''' Enabled only when the current map has at least one saved view, is editable, and has a
    ''' selection containing a topic. It also reloads views and overwrites the shared viewscount,
    ''' and And evaluates every operand on each call.
    ''' </summary>
    Private Sub AddCommand_UpdateState(ByRef enabled As Boolean, ByRef checked As Boolean) Handles AddCommand.UpdateState

        MAGetCurrentMap()

        viewscount = views.ViewsLoad(MAGetCurrentMap())
        enabled = ((viewscount > 0) And MAIsEditable() And MAGetCurrentMap().map.Selection.Count > 0 And MAGetCurrentMap().map.Selection.HasTopic)

    End Sub
    ''' <summary>
    ''' Viewing needs only saved views: enabled when viewscount is above zero, whatever the
    ''' editability or selection. Like the Add check, it reloads views and overwrites viewscount.
    ''' </summary>
    Private Sub ViewCommand_UpdateState(ByRef enabled As Boolean, ByRef checked As Boolean) Handles ViewCommand.UpdateState
        MAGetCurrentMap()

        viewscount = views.ViewsLoad(MAGetCurrentMap())
        enabled = ((viewscount > 0))

    End Sub
    ''' <summary>
    ''' Every slot command reports itself enabled. Whether a slot appears at all is decided by
    ''' VisibleInDynamicMenu in UpdateViewAddCommands.
    ''' </summary>
    Private Sub ViewCommandX_UpdateState(ByRef enabled As Boolean, ByRef checked As Boolean) Handles _
        ViewCommand0.UpdateState, ViewCommand1.UpdateState, ViewCommand2.UpdateState, ViewCommand3.UpdateState, ViewCommand4.UpdateState, ViewCommand5.UpdateState, ViewCommand6.UpdateState, ViewCommand7.UpdateState, ViewCommand8.UpdateState, ViewCommand9.UpdateState, ViewCommand10.UpdateState, ViewCommand11.UpdateState, ViewCommand12.UpdateState, ViewCommand13.UpdateState, ViewCommand14.UpdateState, ViewCommand15.UpdateState, ViewCommand16.UpdateState, ViewCommand17.UpdateState, ViewCommand18.UpdateState, ViewCommand19.UpdateState, _
        AddCommand0.UpdateState, AddCommand1.UpdateState, AddCommand2.UpdateState, AddCommand3.UpdateState, AddCommand4.UpdateState, AddCommand5.UpdateState, AddCommand6.UpdateState, AddCommand7.UpdateState, AddCommand8.UpdateState, AddCommand9.UpdateState, AddCommand10.UpdateState, AddCommand11.UpdateState, AddCommand12.UpdateState, AddCommand13.UpdateState, AddCommand14.UpdateState, AddCommand15.UpdateState, AddCommand16.UpdateState, AddCommand17.UpdateState, AddCommand18.UpdateState, AddCommand19.UpdateState

        enabled = True

    End Sub
    Private Sub ManageTemplatesCommand_UpdateState(ByRef enabled As Boolean, ByRef checked As Boolean) Handles ManageTemplatesCommand.UpdateState
        enabled = True
    End Sub
    Private Sub NoSavedViewsCommand_UpdateState(ByRef enabled As Boolean, ByRef checked As Boolean) Handles NoSavedViewsCommand.UpdateState
        enabled = True

    End Sub
    ''' <summary>
    ''' A second UpdateState handler on the View and Add commands. VB relaxed delegates let it omit
    ''' the parameters, and it does not touch enabled. Each state query of those two commands
    ''' therefore also refreshes every slot caption and visibility.
    ''' </summary>
    Private Sub ViewAddCommandX_UpdateState() Handles ViewCommand.UpdateState, AddCommand.UpdateState

        UpdateViewAddCommands()

    End Sub
#End Region

#Region "Command Handlers"

    ''' <summary>
    ''' Opens the form for a new analysis. The culture is set first so the form's resources use the
    ''' host language, then Show and MakeVisible run, then InitAnalytics gets -1 in place of a slot
    ''' index and True as the add-topics flag.
    ''' </summary>
    Private Sub NewCommand_Click() Handles NewCommand.Click

        p_SetLanguage()
        mform.Show()
        mform.MakeVisible()
        mform.InitAnalytics(-1, True)


    End Sub

    ''' <summary>
    ''' The main part of the two-part View button opens slot 0, the same as ViewCommand0.
    ''' </summary>
    Private Sub ViewCommand_Click() Handles ViewCommand.Click
        p_HandleViewCommand(0)
    End Sub
    ''' <summary>
    ''' Each slot handler passes its own fixed number. That number is the index its caption was read
    ''' from in UpdateViewAddCommands, so the name shown and the view opened match.
    ''' </summary>
    Private Sub ViewCommand0Click() Handles ViewCommand0.Click
        p_HandleViewCommand(0)
    End Sub
    Private Sub ViewCommand1Click() Handles ViewCommand1.Click
        p_HandleViewCommand(1)
    End Sub
    Private Sub ViewCommand2Click() Handles ViewCommand2.Click
        p_HandleViewCommand(2)
    End Sub
    Private Sub ViewCommand3Click() Handles ViewCommand3.Click
        p_HandleViewCommand(3)
    End Sub
    Private Sub ViewCommand4Click() Handles ViewCommand4.Click
        p_HandleViewCommand(4)
    End Sub
    Private Sub ViewCommand5Click() Handles ViewCommand5.Click
        p_HandleViewCommand(5)
    End Sub
    Private Sub ViewCommand6Click() Handles ViewCommand6.Click
        p_HandleViewCommand(6)
    End Sub
    Private Sub ViewCommand7Click() Handles ViewCommand7.Click
        p_HandleViewCommand(7)
    End Sub
    Private Sub ViewCommand8Click() Handles ViewCommand8.Click
        p_HandleViewCommand(8)
    End Sub
    Private Sub ViewCommand9Click() Handles ViewCommand9.Click
        p_HandleViewCommand(9)
    End Sub
    Private Sub ViewCommand10Click() Handles ViewCommand10.Click
        p_HandleViewCommand(10)
    End Sub
    Private Sub ViewCommand11Click() Handles ViewCommand11.Click
        p_HandleViewCommand(11)
    End Sub
    Private Sub ViewCommand12Click() Handles ViewCommand12.Click
        p_HandleViewCommand(12)
    End Sub
    Private Sub ViewCommand13Click() Handles ViewCommand13.Click
        p_HandleViewCommand(13)
    End Sub
    Private Sub ViewCommand14Click() Handles ViewCommand14.Click
        p_HandleViewCommand(14)
    End Sub
    Private Sub ViewCommand15Click() Handles ViewCommand15.Click
        p_HandleViewCommand(15)
    End Sub
    Private Sub ViewCommand16Click() Handles ViewCommand16.Click
        p_HandleViewCommand(16)
    End Sub
    Private Sub ViewCommand17Click() Handles ViewCommand17.Click
        p_HandleViewCommand(17)
    End Sub
    Private Sub ViewCommand18Click() Handles ViewCommand18.Click
        p_HandleViewCommand(18)
    End Sub
    Private Sub ViewCommand19Click() Handles ViewCommand19.Click
        p_HandleViewCommand(19)
    End Sub
    ''' <summary>
    ''' All View slots go to the shared handler with adding turned off.
    ''' </summary>
    Private Sub p_HandleViewCommand(ByVal i_ViewToShow As Integer)
        p_HandleViewAddCommand(i_ViewToShow, False)
    End Sub


    ''' <summary>
    ''' The main part of the Add button does nothing; only its drop-down slots act.
    ''' </summary>
    Private Sub AddCommand_Click() Handles AddCommand.Click
        ' Do nothing
    End Sub

    ''' <summary>
    ''' Add slots mirror the View slots, passing the same view index but with adding turned on.
    ''' </summary>
    Private Sub AddCommand0Click() Handles AddCommand0.Click
        p_HandleAddCommand(0)
    End Sub
    Private Sub AddCommand1Click() Handles AddCommand1.Click
        p_HandleAddCommand(1)
    End Sub
    Private Sub AddCommand2Click() Handles AddCommand2.Click
        p_HandleAddCommand(2)
    End Sub
    Private Sub AddCommand3Click() Handles AddCommand3.Click
        p_HandleAddCommand(3)
    End Sub
    Private Sub AddCommand4Click() Handles AddCommand4.Click
        p_HandleAddCommand(4)
    End Sub
    Private Sub AddCommand5Click() Handles AddCommand5.Click
        p_HandleAddCommand(5)
    End Sub
    Private Sub AddCommand6Click() Handles AddCommand6.Click
        p_HandleAddCommand(6)
    End Sub
    Private Sub AddCommand7Click() Handles AddCommand7.Click
        p_HandleAddCommand(7)
    End Sub
    Private Sub AddCommand8Click() Handles AddCommand8.Click
        p_HandleAddCommand(8)
    End Sub
    Private Sub AddCommand9Click() Handles AddCommand9.Click
        p_HandleAddCommand(9)
    End Sub
    Private Sub AddCommand10Click() Handles AddCommand10.Click
        p_HandleAddCommand(10)
    End Sub
    Private Sub AddCommand11Click() Handles AddCommand11.Click
        p_HandleAddCommand(11)
    End Sub
    Private Sub AddCommand12Click() Handles AddCommand12.Click
        p_HandleAddCommand(12)
    End Sub
    Private Sub AddCommand13Click() Handles AddCommand13.Click
        p_HandleAddCommand(13)
    End Sub
    Private Sub AddCommand14Click() Handles AddCommand14.Click
        p_HandleAddCommand(14)
    End Sub
    Private Sub AddCommand15Click() Handles AddCommand15.Click
        p_HandleAddCommand(15)
    End Sub
    Private Sub AddCommand16Click() Handles AddCommand16.Click
        p_HandleAddCommand(16)
    End Sub
    Private Sub AddCommand17Click() Handles AddCommand17.Click
        p_HandleAddCommand(17)
    End Sub
    Private Sub AddCommand18Click() Handles AddCommand18.Click
        p_HandleAddCommand(18)
    End Sub
    Private Sub AddCommand19Click() Handles AddCommand19.Click
        p_HandleAddCommand(19)
    End Sub

    Private Sub p_HandleAddCommand(ByVal i_ViewToShow As Integer)
        p_HandleViewAddCommand(i_ViewToShow, True)
    End Sub
    ''' <summary>
    ''' Shared path for every slot click. The culture is set again on each click, then the single
    ''' form is shown and brought forward, and InitAnalytics gets the view index 0 to 19 plus the
    ''' add-topics flag. mform must already exist, so this relies on OnConnection having passed the
    ''' edition check.
    ''' </summary>
    Private Sub p_HandleViewAddCommand(ByVal i_ViewToShow As Integer, ByVal b_AddTopics As Boolean)
        p_SetLanguage()
        mform.Show()
        mform.MakeVisible()
        mform.InitAnalytics(i_ViewToShow, b_AddTopics)
    End Sub
    ''' <summary>
    ''' Callback for the events requested in EVENT_MASK, with flag holding the event type. Only
    ''' selection change and window activation refresh the slot commands, and every flag is then
    ''' passed on to the form.
    ''' </summary>
    Private Sub eventHandler_Fire(ByVal flag As Integer, ByVal timing As Elnerex.MindManager.Interop.MmEventTime, ByVal source As Object, ByRef extra As Object) Handles eventHandler.Fire

        ' VB Select Case does not fall through, so a case with no statements matches its flag and
        ' does nothing.
        Select Case flag


            Case MmEventType.mmEventBrowserSelection ' Browser select 2048
            Case MmEventType.mmEventScreenPointerMove ' Screen pointer move 8
            Case MmEventType.mmEventWindowsDisplayedItemsChanged '256 'referred to as mmEventDocumentDisplayedTopicsChanged in the Events window, but that event no longer exists.
                'This is because the "windows" translates to the more user-friendly term "views." This event is fired when items shown or hidden in the View tab•Display group are selected or deselected.
            Case MmEventType.mmEventSelectionChanged ' Map selection 4
                ' A new selection can change which Add slots apply, so captions and visibility are
                ' rebuilt from the current map's views.
                UpdateViewAddCommands()
            Case MmEventType.mmEventDocumentOpen ' Document open 64
            Case MmEventType.mmEventTopicOpenHyperlink ' Topic open hyperlink 524288
            Case MmEventType.mmEventWindowActivate_ '128 'referred to as mmEventDocumentActivate in the Events window, but that event no longer exists.
                'This is because the "windows" translates to the more user-friendly term "views." This event happens when a map is focused.
                UpdateViewAddCommands()
        End Select
        ' Forwarded for every flag, whether or not a case above acted. Only flag is passed on;
        ' timing, source and extra are not.
        If Not IsNothing(mform) Then
            mform.MMHandleSelectionEvent(flag)
        End If

    End Sub

    ''' <summary>
    ''' Creates the forty slot commands, first twenty with the View image and then twenty with the
    ''' Add image, each marked Mutable, and seeds captions from the current map's views. It sets no
    ''' visibility; OnConnection calls UpdateViewAddCommands straight after for that.
    ''' </summary>
    Private Sub CreateViewAddCommands()
        ' view menu
        Dim sImagePath As String
        Dim sLargeImagePath As String

        ' Both image paths are computed once and shared by all twenty View slots, then recomputed
        ' for the Add slots further down.
        sLargeImagePath = MAGetImagePath(My.Resources.MmAnalyticViewsAddIn.mmCommand3Image, False)
        sImagePath = MAGetImagePath(My.Resources.MmAnalyticViewsAddIn.mmCommand3Image, True)

        ViewCommand0 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand0.ImagePath = sImagePath
        ViewCommand0.LargeImagePath = sLargeImagePath
        ViewCommand0.Mutable = True

        ViewCommand1 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand1.ImagePath = sImagePath
        ViewCommand1.LargeImagePath = sLargeImagePath
        ViewCommand1.Mutable = True

        ViewCommand2 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand2.ImagePath = sImagePath
        ViewCommand2.LargeImagePath = sLargeImagePath
        ViewCommand2.Mutable = True

        ViewCommand3 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand3.ImagePath = sImagePath
        ViewCommand3.LargeImagePath = sLargeImagePath
        ViewCommand3.Mutable = True

        ViewCommand4 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand4.ImagePath = sImagePath
        ViewCommand4.LargeImagePath = sLargeImagePath
        ViewCommand4.Mutable = True

        ViewCommand5 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand5.ImagePath = sImagePath
        ViewCommand5.LargeImagePath = sLargeImagePath
        ViewCommand5.Mutable = True

        ViewCommand6 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand6.ImagePath = sImagePath
        ViewCommand6.LargeImagePath = sLargeImagePath
        ViewCommand6.Mutable = True

        ViewCommand7 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand7.ImagePath = sImagePath
        ViewCommand7.LargeImagePath = sLargeImagePath
        ViewCommand7.Mutable = True

        ViewCommand8 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand8.ImagePath = sImagePath
        ViewCommand8.LargeImagePath = sLargeImagePath
        ViewCommand8.Mutable = True

        ViewCommand9 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand9.ImagePath = sImagePath
        ViewCommand9.LargeImagePath = sLargeImagePath
        ViewCommand9.Mutable = True


        ViewCommand10 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand10.ImagePath = sImagePath
        ViewCommand10.LargeImagePath = sLargeImagePath
        ViewCommand10.Mutable = True

        ViewCommand11 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand11.ImagePath = sImagePath
        ViewCommand11.LargeImagePath = sLargeImagePath
        ViewCommand11.Mutable = True

        ViewCommand12 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand12.ImagePath = sImagePath
        ViewCommand12.LargeImagePath = sLargeImagePath
        ViewCommand12.Mutable = True

        ViewCommand13 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand13.ImagePath = sImagePath
        ViewCommand13.LargeImagePath = sLargeImagePath
        ViewCommand13.Mutable = True

        ViewCommand14 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand14.ImagePath = sImagePath
        ViewCommand14.LargeImagePath = sLargeImagePath
        ViewCommand14.Mutable = True

        ViewCommand15 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand15.ImagePath = sImagePath
        ViewCommand15.LargeImagePath = sLargeImagePath
        ViewCommand15.Mutable = True

        ViewCommand16 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand16.ImagePath = sImagePath
        ViewCommand16.LargeImagePath = sLargeImagePath
        ViewCommand16.Mutable = True

        ViewCommand17 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand17.ImagePath = sImagePath
        ViewCommand17.LargeImagePath = sLargeImagePath
        ViewCommand17.Mutable = True

        ViewCommand18 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand18.ImagePath = sImagePath
        ViewCommand18.LargeImagePath = sLargeImagePath
        ViewCommand18.Mutable = True

        ViewCommand19 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        ViewCommand19.ImagePath = sImagePath
        ViewCommand19.LargeImagePath = sLargeImagePath
        ViewCommand19.Mutable = True

        ' add Menu
        sLargeImagePath = MAGetImagePath(My.Resources.MmAnalyticViewsAddIn.mmCommand2Image, False)
        sImagePath = MAGetImagePath(My.Resources.MmAnalyticViewsAddIn.mmCommand2Image, True)

        AddCommand0 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand0.ImagePath = sImagePath
        AddCommand0.LargeImagePath = sLargeImagePath
        AddCommand0.Mutable = True

        AddCommand1 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand1.ImagePath = sImagePath
        AddCommand1.LargeImagePath = sLargeImagePath
        AddCommand1.Mutable = True

        AddCommand2 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand2.ImagePath = sImagePath
        AddCommand2.LargeImagePath = sLargeImagePath
        AddCommand2.Mutable = True

        AddCommand3 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand3.ImagePath = sImagePath
        AddCommand3.LargeImagePath = sLargeImagePath
        AddCommand3.Mutable = True

        AddCommand4 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand4.ImagePath = sImagePath
        AddCommand4.LargeImagePath = sLargeImagePath
        AddCommand4.Mutable = True

        AddCommand5 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand5.ImagePath = sImagePath
        AddCommand5.LargeImagePath = sLargeImagePath
        AddCommand5.Mutable = True

        AddCommand6 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand6.ImagePath = sImagePath
        AddCommand6.LargeImagePath = sLargeImagePath
        AddCommand6.Mutable = True

        AddCommand7 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand7.ImagePath = sImagePath
        AddCommand7.LargeImagePath = sLargeImagePath
        AddCommand7.Mutable = True

        AddCommand8 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand8.ImagePath = sImagePath
        AddCommand8.LargeImagePath = sLargeImagePath
        AddCommand8.Mutable = True

        AddCommand9 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand9.ImagePath = sImagePath
        AddCommand9.LargeImagePath = sLargeImagePath
        AddCommand9.Mutable = True

        AddCommand10 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand10.ImagePath = sImagePath
        AddCommand10.LargeImagePath = sLargeImagePath
        AddCommand10.Mutable = True

        AddCommand11 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand11.ImagePath = sImagePath
        AddCommand11.LargeImagePath = sLargeImagePath
        AddCommand11.Mutable = True

        AddCommand12 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand12.ImagePath = sImagePath
        AddCommand12.LargeImagePath = sLargeImagePath
        AddCommand12.Mutable = True

        AddCommand13 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand13.ImagePath = sImagePath
        AddCommand13.LargeImagePath = sLargeImagePath
        AddCommand13.Mutable = True

        AddCommand14 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand14.ImagePath = sImagePath
        AddCommand14.LargeImagePath = sLargeImagePath
        AddCommand14.Mutable = True

        AddCommand15 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand15.ImagePath = sImagePath
        AddCommand15.LargeImagePath = sLargeImagePath
        AddCommand15.Mutable = True

        AddCommand16 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand16.ImagePath = sImagePath
        AddCommand16.LargeImagePath = sLargeImagePath
        AddCommand16.Mutable = True

        AddCommand17 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand17.ImagePath = sImagePath
        AddCommand17.LargeImagePath = sLargeImagePath
        AddCommand17.Mutable = True

        AddCommand18 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand18.ImagePath = sImagePath
        AddCommand18.LargeImagePath = sLargeImagePath
        AddCommand18.Mutable = True

        AddCommand19 = m_ApplicationObject.Commands.Add("Elnerex.MmAnalyticViewsAddIn", f_NextCommandId())
        AddCommand19.ImagePath = sImagePath
        AddCommand19.LargeImagePath = sLargeImagePath
        AddCommand19.Mutable = True

        ' 10.0.333 Check for no active map  before we try and access the .map object!
        If Not IsNothing(MAGetCurrentMap.map) Then

            viewscount = views.ViewsLoad(MAGetCurrentMap) ' 10.0.202
        Else
            viewscount = 0
        End If
        ' Slot N gets a caption only when N < viewscount, that is when view N exists. With
        ' viewscount = 3, ViewCommand0, 1 and 2 get captions and 3 to 19 get none; with 25 views
        ' only views 0 to 19 get a slot.
        If 0 < viewscount Then
            ViewCommand0.Caption = views.ViewRead(0).analyticsview
        End If
        If 1 < viewscount Then
            ViewCommand1.Caption = views.ViewRead(1).analyticsview
        End If
        If 2 < viewscount Then
            ViewCommand2.Caption = views.ViewRead(2).analyticsview
        End If
        If 3 < viewscount Then
            ViewCommand3.Caption = views.ViewRead(3).analyticsview
        End If
        If 4 < viewscount Then
            ViewCommand4.Caption = views.ViewRead(4).analyticsview
        End If
        If 5 < viewscount Then
            ViewCommand5.Caption = views.ViewRead(5).analyticsview
        End If
        If 6 < viewscount Then
            ViewCommand6.Caption = views.ViewRead(6).analyticsview
        End If
        If 7 < viewscount Then
            ViewCommand7.Caption = views.ViewRead(7).analyticsview
        End If
        If 8 < viewscount Then
            ViewCommand8.Caption = views.ViewRead(8).analyticsview
        End If
        If 9 < viewscount Then
            ViewCommand9.Caption = views.ViewRead(9).analyticsview
        End If
        If 10 < viewscount Then
            ViewCommand10.Caption = views.ViewRead(10).analyticsview
        End If
        If 11 < viewscount Then
            ViewCommand11.Caption = views.ViewRead(11).analyticsview
        End If
        If 12 < viewscount Then
            ViewCommand12.Caption = views.ViewRead(12).analyticsview
        End If
        If 13 < viewscount Then
            ViewCommand13.Caption = views.ViewRead(13).analyticsview
        End If
        If 14 < viewscount Then
            ViewCommand14.Caption = views.ViewRead(14).analyticsview
        End If
        If 15 < viewscount Then
            ViewCommand15.Caption = views.ViewRead(15).analyticsview
        End If
        If 16 < viewscount Then
            ViewCommand16.Caption = views.ViewRead(16).analyticsview
        End If
        If 17 < viewscount Then
            ViewCommand17.Caption = views.ViewRead(17).analyticsview
        End If
        If 18 < viewscount Then
            ViewCommand18.Caption = views.ViewRead(18).analyticsview
        End If
        If 19 < viewscount Then
            ViewCommand19.Caption = views.ViewRead(19).analyticsview
        End If
        ' The Add slots use the same rule and the same view names. With viewscount = 3,
        ' AddCommand0 to 2 are captioned, matching ViewCommand0 to 2.
        If 0 < viewscount Then
            AddCommand0.Caption = views.ViewRead(0).analyticsview
        End If
        If 1 < viewscount Then
            AddCommand1.Caption = views.ViewRead(1).analyticsview
        End If
        If 2 < viewscount Then
            AddCommand2.Caption = views.ViewRead(2).analyticsview
        End If
        If 3 < viewscount Then
            AddCommand3.Caption = views.ViewRead(3).analyticsview
        End If
        If 4 < viewscount Then
            AddCommand4.Caption = views.ViewRead(4).analyticsview
        End If
        If 5 < viewscount Then
            AddCommand5.Caption = views.ViewRead(5).analyticsview
        End If
        If 6 < viewscount Then
            AddCommand6.Caption = views.ViewRead(6).analyticsview
        End If
        If 7 < viewscount Then
            AddCommand7.Caption = views.ViewRead(7).analyticsview
        End If
        If 8 < viewscount Then
            AddCommand8.Caption = views.ViewRead(8).analyticsview
        End If
        If 9 < viewscount Then
            AddCommand9.Caption = views.ViewRead(9).analyticsview
        End If
        If 10 < viewscount Then
            AddCommand10.Caption = views.ViewRead(10).analyticsview
        End If
        If 11 < viewscount Then
            AddCommand11.Caption = views.ViewRead(11).analyticsview
        End If
        If 12 < viewscount Then
            AddCommand12.Caption = views.ViewRead(12).analyticsview
        End If
        If 13 < viewscount Then
            AddCommand13.Caption = views.ViewRead(13).analyticsview
        End If
        If 14 < viewscount Then
            AddCommand14.Caption = views.ViewRead(14).analyticsview
        End If
        If 15 < viewscount Then
            AddCommand15.Caption = views.ViewRead(15).analyticsview
        End If
        If 16 < viewscount Then
            AddCommand16.Caption = views.ViewRead(16).analyticsview
        End If
        If 17 < viewscount Then
            AddCommand17.Caption = views.ViewRead(17).analyticsview
        End If
        If 18 < viewscount Then
            AddCommand18.Caption = views.ViewRead(18).analyticsview
        End If
        If 19 < viewscount Then
            AddCommand19.Caption = views.ViewRead(19).analyticsview
        End If

    End Sub

    ''' <summary>
    ''' Refreshes all forty slots from the current map: reload the views, caption each slot that has
    ''' a view and set VisibleInDynamicMenu so only slots below viewscount show. Called from
    ''' OnConnection, from the View and Add UpdateState handler, and on selection change or window
    ''' activation.
    ''' </summary>
    Private Sub UpdateViewAddCommands()
        ' 10.0.333 Check for no active map  before we try and access the .map object!
        If Not IsNothing(MAGetCurrentMap.map) Then

            viewscount = views.ViewsLoad(MAGetCurrentMap) ' 10.0.202

        Else
            ' No active map counts as zero views, which hides every slot below.
            viewscount = 0
        End If
        ' Captions are only written for views that exist. A slot beyond the count keeps its last
        ' caption but is hidden below: if the previous map had 5 views and this one has 2, slots 2
        ' to 4 keep the old names and become invisible.
        If 0 < viewscount Then
            ViewCommand0.Caption = views.ViewRead(0).analyticsview
        End If
        If 1 < viewscount Then
            ViewCommand1.Caption = views.ViewRead(1).analyticsview
        End If
        If 2 < viewscount Then
            ViewCommand2.Caption = views.ViewRead(2).analyticsview
        End If
        If 3 < viewscount Then
            ViewCommand3.Caption = views.ViewRead(3).analyticsview
        End If
        If 4 < viewscount Then
            ViewCommand4.Caption = views.ViewRead(4).analyticsview
        End If
        If 5 < viewscount Then
            ViewCommand5.Caption = views.ViewRead(5).analyticsview
        End If
        If 6 < viewscount Then
            ViewCommand6.Caption = views.ViewRead(6).analyticsview
        End If
        If 7 < viewscount Then
            ViewCommand7.Caption = views.ViewRead(7).analyticsview
        End If
        If 8 < viewscount Then
            ViewCommand8.Caption = views.ViewRead(8).analyticsview
        End If
        If 9 < viewscount Then
            ViewCommand9.Caption = views.ViewRead(9).analyticsview
        End If
        If 10 < viewscount Then
            ViewCommand10.Caption = views.ViewRead(10).analyticsview
        End If
        If 11 < viewscount Then
            ViewCommand11.Caption = views.ViewRead(11).analyticsview
        End If
        If 12 < viewscount Then
            ViewCommand12.Caption = views.ViewRead(12).analyticsview
        End If
        If 13 < viewscount Then
            ViewCommand13.Caption = views.ViewRead(13).analyticsview
        End If
        If 14 < viewscount Then
            ViewCommand14.Caption = views.ViewRead(14).analyticsview
        End If
        If 15 < viewscount Then
            ViewCommand15.Caption = views.ViewRead(15).analyticsview
        End If
        If 16 < viewscount Then
            ViewCommand16.Caption = views.ViewRead(16).analyticsview
        End If
        If 17 < viewscount Then
            ViewCommand17.Caption = views.ViewRead(17).analyticsview
        End If
        If 18 < viewscount Then
            ViewCommand18.Caption = views.ViewRead(18).analyticsview
        End If
        If 19 < viewscount Then
            ViewCommand19.Caption = views.ViewRead(19).analyticsview
        End If

        ' Visibility is reset for every slot on every refresh. With viewscount = 2, slots 0 and 1
        ' show and 2 to 19 are hidden; with viewscount = 0, all twenty are hidden.
        ViewCommand0.VisibleInDynamicMenu = (0 < viewscount)
        ViewCommand1.VisibleInDynamicMenu = (1 < viewscount)
        ViewCommand2.VisibleInDynamicMenu = (2 < viewscount)
        ViewCommand3.VisibleInDynamicMenu = (3 < viewscount)
        ViewCommand4.VisibleInDynamicMenu = (4 < viewscount)
        ViewCommand5.VisibleInDynamicMenu = (5 < viewscount)
        ViewCommand6.VisibleInDynamicMenu = (6 < viewscount)
        ViewCommand7.VisibleInDynamicMenu = (7 < viewscount)
        ViewCommand8.VisibleInDynamicMenu = (8 < viewscount)
        ViewCommand9.VisibleInDynamicMenu = (9 < viewscount)
        ViewCommand10.VisibleInDynamicMenu = (10 < viewscount)
        ViewCommand11.VisibleInDynamicMenu = (11 < viewscount)
        ViewCommand12.VisibleInDynamicMenu = (12 < viewscount)
        ViewCommand13.VisibleInDynamicMenu = (13 < viewscount)
        ViewCommand14.VisibleInDynamicMenu = (14 < viewscount)
        ViewCommand15.VisibleInDynamicMenu = (15 < viewscount)
        ViewCommand16.VisibleInDynamicMenu = (16 < viewscount)
        ViewCommand17.VisibleInDynamicMenu = (17 < viewscount)
        ViewCommand18.VisibleInDynamicMenu = (18 < viewscount)
        ViewCommand19.VisibleInDynamicMenu = (19 < viewscount)


        ' The Add slots are captioned by the same N < viewscount rule as the View slots, so both
        ' drop-downs list the same views in the same order.
        If 0 < viewscount Then
            AddCommand0.Caption = views.ViewRead(0).analyticsview
        End If
        If 1 < viewscount Then
            AddCommand1.Caption = views.ViewRead(1).analyticsview
        End If
        If 2 < viewscount Then
            AddCommand2.Caption = views.ViewRead(2).analyticsview
        End If
        If 3 < viewscount Then
            AddCommand3.Caption = views.ViewRead(3).analyticsview
        End If
        If 4 < viewscount Then
            AddCommand4.Caption = views.ViewRead(4).analyticsview
        End If
        If 5 < viewscount Then
            AddCommand5.Caption = views.ViewRead(5).analyticsview
        End If
        If 6 < viewscount Then
            AddCommand6.Caption = views.ViewRead(6).analyticsview
        End If
        If 7 < viewscount Then
            AddCommand7.Caption = views.ViewRead(7).analyticsview
        End If
        If 8 < viewscount Then
            AddCommand8.Caption = views.ViewRead(8).analyticsview
        End If
        If 9 < viewscount Then
            AddCommand9.Caption = views.ViewRead(9).analyticsview
        End If
        If 10 < viewscount Then
            AddCommand10.Caption = views.ViewRead(10).analyticsview
        End If
        If 11 < viewscount Then
            AddCommand11.Caption = views.ViewRead(11).analyticsview
        End If
        If 12 < viewscount Then
            AddCommand12.Caption = views.ViewRead(12).analyticsview
        End If
        If 13 < viewscount Then
            AddCommand13.Caption = views.ViewRead(13).analyticsview
        End If
        If 14 < viewscount Then
            AddCommand14.Caption = views.ViewRead(14).analyticsview
        End If
        If 15 < viewscount Then
            AddCommand15.Caption = views.ViewRead(15).analyticsview
        End If
        If 16 < viewscount Then
            AddCommand16.Caption = views.ViewRead(16).analyticsview
        End If
        If 17 < viewscount Then
            AddCommand17.Caption = views.ViewRead(17).analyticsview
        End If
        If 18 < viewscount Then
            AddCommand18.Caption = views.ViewRead(18).analyticsview
        End If
        If 19 < viewscount Then
            AddCommand19.Caption = views.ViewRead(19).analyticsview
        End If
        ' Add visibility mirrors View visibility, so both drop-downs always show the same number
        ' of entries.
        AddCommand0.VisibleInDynamicMenu = (0 < viewscount)
        AddCommand1.VisibleInDynamicMenu = (1 < viewscount)
        AddCommand2.VisibleInDynamicMenu = (2 < viewscount)
        AddCommand3.VisibleInDynamicMenu = (3 < viewscount)
        AddCommand4.VisibleInDynamicMenu = (4 < viewscount)
        AddCommand5.VisibleInDynamicMenu = (5 < viewscount)
        AddCommand6.VisibleInDynamicMenu = (6 < viewscount)
        AddCommand7.VisibleInDynamicMenu = (7 < viewscount)
        AddCommand8.VisibleInDynamicMenu = (8 < viewscount)
        AddCommand9.VisibleInDynamicMenu = (9 < viewscount)
        AddCommand10.VisibleInDynamicMenu = (10 < viewscount)
        AddCommand11.VisibleInDynamicMenu = (11 < viewscount)
        AddCommand12.VisibleInDynamicMenu = (12 < viewscount)
        AddCommand13.VisibleInDynamicMenu = (13 < viewscount)
        AddCommand14.VisibleInDynamicMenu = (14 < viewscount)
        AddCommand15.VisibleInDynamicMenu = (15 < viewscount)
        AddCommand16.VisibleInDynamicMenu = (16 < viewscount)
        AddCommand17.VisibleInDynamicMenu = (17 < viewscount)
        AddCommand18.VisibleInDynamicMenu = (18 < viewscount)
        AddCommand19.VisibleInDynamicMenu = (19 < viewscount)

    End Sub

#End Region

#Region "Workarounds"
    ' MM does not handle command updates for dynamically created menu items
    Private Sub p_SetLanguage()
        ' Static keeps the value across calls on this instance. The host is asked only while the
        ' value is still empty, so after the first non-empty answer the language is fixed for the
        ' rest of the connection.
        Static s_language As String = ""
        If s_language.Length = 0 Then
            s_language = m_ApplicationObject.MindManagerLanguage
        End If

        ' This affects resource lookups made on the current thread only, and the CultureInfo
        ' constructor throws for a culture name it does not recognise.
        Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo(s_language)

    End Sub

    ''' <summary>
    ''' A static counter per instance, incremented before use, so the first id is AnalyticViewsCmd1
    ''' and ids never repeat within one connection. A new Connect instance starts again at 1.
    ''' </summary>
    Private Function f_NextCommandId() As String
        Static s_ct As Integer = 0
        s_ct += 1
        Return "AnalyticViewsCmd" & s_ct.ToString
    End Function

#End Region

End Class
