Option Strict On
Option Explicit On

''' <summary>
''' Modal dialog for one imported marker. The caller calls LoadMarker before each showing and reads
''' MarkerName and Permission after it closes.
''' </summary>
Friend Class frmImportMarker

    ' = = = = = = = = = = = = = = = = = = = = = = = = = = = = = 
    '
    ' MindManager XP Modified Objects 
    '
    ' ALSO PRIVATE not available OUTSIDE the Addin. 
    '
    ' Sect1: Constants & Variables
    ' Sect2: Form Events
    ' sect3: User Input
    ' Sect5: Friend Methods
    ' Sect6: Destroy
    '
    '
    '
    ' = = = = = = = = = = = = = = = = = = = = = = = = = = = = = 

    ' = = = = = = = = = = = = = = = = = = = = = = = = = = = = = 

    ' = = = = = = = = = = = = = = = = Sect1: Constants & Variables = = = = = = = = = = = = = = = = 

    ' VARIABLES that contain TEXT which is NOT destined for the USER:
    ' =============================================================
    Private o__IconBitMap As System.Drawing.Bitmap = Nothing

#Region "u_Permission"
    ' u_Permission: public property
    Private e__Permission As clsImportMarkers.enumImportMarkerPermission
    ' ------------------------------------ = = = = = = = = = = = = = =
#End Region

    ' = = = = = = = = = = = = = = = = Sect2: Form Events = = = = = = = = = = = = = = = = 

#Region "Load the form"
    Private Sub p_ImportMarker_Load(ByVal sender As Object, _
                     ByVal e As System.EventArgs) Handles Me.Load
        ' b. Set the captions on the form and position the buttons
        With Me
            .Text = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_frmImportMarker_Caption, _
                                 "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

            .lblMarkerNameCaption.Text = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_frmImportMarker_Body, _
                                 "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

            .btnImport.Text = Ribbon.f_CropShortcut(Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_frmImportMarker_Btn_OK, _
                                 "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))

            .btnSkipMarker.Text = Ribbon.f_CropShortcut(Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_frmImportMarker_Btn_SkipMarker, _
                                 "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))

            .btnSkipGroup.Text = Ribbon.f_CropShortcut(Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_frmImportMarker_Btn_SkipGroup, _
                                 "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))

            .btnCancel.Text = Ribbon.f_CropShortcut(Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_frmImportMarker_Btn_Cancel, _
                                 "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))

            ' position the cancel button and then the others, avoid screen resolution effect
            .btnCancel.Width = K_ButtonWidth
            .btnCancel.Height = K_ButtonHeight
            ' With the designer client size of 590 by 101, Cancel lands at Left 499 and Top 71.
            .btnCancel.Left = .ClientRectangle.Width - 6 - .btnCancel.Width
            .btnCancel.Top = .ClientRectangle.Height - 6 - .btnCancel.Height

            .btnImport.Width = K_ButtonWidth
            .btnImport.Height = K_ButtonHeight
            ' With Cancel at 499, Import lands at 499 - 6 - 85 = 408.
            .btnImport.Left = .btnCancel.Left - 6 - .btnImport.Width
            .btnImport.Top = .btnCancel.Top

            .btnSkipMarker.Left = 6
            .btnSkipMarker.Height = K_ButtonHeight
            .btnSkipMarker.Top = .btnCancel.Top

            ' btnSkipMarker is AutoSize, so its width follows the text set above. The captions
            ' must be set before this line runs.
            .btnSkipGroup.Left = .btnSkipMarker.Left + btnSkipMarker.Width + 6
            .btnSkipGroup.Height = K_ButtonHeight
            .btnSkipGroup.Top = .btnCancel.Top
        End With

    End Sub
#End Region

#Region "Key Press"
    Private Sub frmImportMarker_KeyDown(ByVal o_Sender As Object, _
                         ByVal o_KeyEventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' consume F1 key
        p_ConsumeF1Key(o_KeyEventArgs)

    End Sub
    Private Sub p_ConsumeF1Key(ByRef o_KeyEventArgs As System.Windows.Forms.KeyEventArgs)
        ' we do this to override the Windows standard F1 window
        ' even though we handle this in Ribbon, if the user is interacting with a 
        ' dialog (like this one) then we should consume this message here

        ' compare by value (which is surprisingly not an enum despite my best efforts)
        If (o_KeyEventArgs.KeyValue = Keys.F1) Then
            ' initiate a HELP INFO window. The responsibility for handling the request lies 
            'with the MM help information system
            Utilities.m_MindManager.ShowHelp(0)
            ' Marking the key handled stops it reaching the focused control after the host help is
            ' shown.
            o_KeyEventArgs.Handled = True
        End If
    End Sub
#End Region
    ' = = = = = = = = = = = = = = = = sect3: User Input = = = = = = = = = = = = = = = = 

#Region "Marker Name"
    Private Sub p_txtLabel_TextChanged(ByVal sender As System.Object, _
                  ByVal e As System.EventArgs) Handles txtMarkerName.TextChanged
        ' only enable the import button if the marker has a name
        btnImport.Enabled = (txtMarkerName.Text.Trim().Length > 0)

    End Sub
#End Region

#Region "Respond to Buttons"
    Private Sub p_Import_Click(ByVal sender As System.Object, _
         ByVal e As System.EventArgs) Handles btnImport.Click

        ' Responsive code to an IMPORT Request
        ' .1. Set the permission code for return to CLS
        e__Permission = clsImportMarkers.enumImportMarkerPermission.imp_Import

        ' The choice is set before Close so that FormClosing does not turn it into a cancel.
        Me.Close()

    End Sub

    Private Sub p_SkipMarker_Click(ByVal sender As System.Object, _
         ByVal e As System.EventArgs) Handles btnSkipMarker.Click
        ' Responsive code to a SKIP MARKER Request
        ' .1. Set the permission code for return to Cls
        e__Permission = clsImportMarkers.enumImportMarkerPermission.imp_SkipMarker

        Me.Close()

    End Sub

    Private Sub p_SkipGroup_Click(ByVal sender As System.Object, _
         ByVal e As System.EventArgs) Handles btnSkipGroup.Click

        ' Responsive code to a SKIP GROUP Request
        ' .1. Set the permission code for return to CLS
        e__Permission = clsImportMarkers.enumImportMarkerPermission.imp_SkipGroup
        Me.Close()

    End Sub
    Private Sub p_Cancel_Click(ByVal sender As System.Object, _
         ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Responsive code to a CANCEL Request
        ' .1. Set the permission code for return to CLS
        e__Permission = clsImportMarkers.enumImportMarkerPermission.imp_Cancel


        Me.Close()

    End Sub

    ''' <summary>
    ''' This runs on every close, including the Close calls in the button handlers. Those set a
    ''' choice first, so only the title-bar close or Alt+F4 still finds imp_None here. That depends
    ''' on LoadMarker resetting the choice before each showing.
    ''' </summary>
    Private Sub frmImportMarker_FormClosing(ByVal sender As Object, _
         ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' closing the dialog without a choice counts as a CANCEL Request
        If e__Permission = clsImportMarkers.enumImportMarkerPermission.imp_None Then
            e__Permission = clsImportMarkers.enumImportMarkerPermission.imp_Cancel
        End If

    End Sub

#End Region
    ' = = = = = = = = = = = = = = = = Sect5: Friend Methods = = = = = = = = = = = = = = = = 
#Region "Public Properties"
    ' Public properties and calls

    Friend ReadOnly Property MarkerName() As String
        Get           ' Return the name being displayed (possibly edited) 
            ' Trim runs before the 40-character cut, so leading spaces do not use up the limit. A
            ' 45-character name returns its first 40 characters.
            MarkerName = Me.txtMarkerName.Text.Trim()
            ' force limit to 40 here; provided under backstop, but in this way, importing
            ' a marker with longer than 40 name will be TRUNCATED and the mm engine will not
            ' throw an error.
            If MarkerName.Length > clsActiveLegends.N_MaxMarkerNameLength Then
                MarkerName = MarkerName.Substring(0, clsActiveLegends.N_MaxMarkerNameLength)
            End If

        End Get
    End Property

    Friend ReadOnly Property Permission() As clsImportMarkers.enumImportMarkerPermission
        Get     ' return the resultant button choice
            ' This holds imp_Cancel after a close without a button choice.
            Permission = Me.e__Permission
        End Get
    End Property

#End Region

#Region "Load Marker"
    ''' <summary>
    ''' Call this before showing the form. It resets the choice to imp_None, which FormClosing
    ''' relies on to detect a close without a choice. The structure is only read here.
    ''' </summary>
    Friend Sub LoadMarker(ByRef o_ImportMarker As clsImportMarkers.structImportedMarker)
        ' prepare members for new display 

        ' 1a. Set permission to be None (our ersatz NONE state)
        e__Permission = clsImportMarkers.enumImportMarkerPermission.imp_None

        ' 1b. Set marker display and Visibility, assuming IMPORT Button will be activated (for now)
        p_SetMarkerName(o_ImportMarker.s__MarkerName)

        ' 1c. Set the visuals per appropriate column being displayed (drawn or text values)
        With o_ImportMarker
            Select Case .e__GroupType
                Case MindManager.Interop.MmMapMarkerGroupType.mmMarkerGroupTypePriority
                    lblIconCaption.Text = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_frmImportMarker_Prompt_Priority, _
                                        "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
                    p_SetImage(Utilities.f_IndexToPriorityName(.i__Value))
                Case MindManager.Interop.MmMapMarkerGroupType.mmMarkerGroupTypeProgress
                    lblIconCaption.Text = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_frmImportMarker_Prompt_Progress, _
                                        "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
                    p_SetImage(Utilities.f_IndexToPercentCompleteName(.i__Value))
                Case MindManager.Interop.MmMapMarkerGroupType.mmMarkerGroupTypeTaskInfo, _
                    MindManager.Interop.MmMapMarkerGroupType.mmMarkerGroupTypeDates
                    lblIconCaption.Text = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_frmImportMarker_Prompt_Tag, _
                                        "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

                    ' Task info, dates and category all use the same label image.
                    p_SetImage("label_16")

                Case MindManager.Interop.MmMapMarkerGroupType.mmMarkerGroupTypeResource
                    lblIconCaption.Text = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_frmImportMarker_Prompt_Resource, _
                                        "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

                    p_SetImage("resource_16")

                Case MindManager.Interop.MmMapMarkerGroupType.mmMarkerGroupTypeCategory
                    lblIconCaption.Text = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_frmImportMarker_Prompt_Category, _
                                        "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

                    p_SetImage("label_16")
                Case MindManager.Interop.MmMapMarkerGroupType.mmMarkerGroupTypeIcon, _
                     MindManager.Interop.MmMapMarkerGroupType.mmMarkerGroupTypeCustomIcon
                    lblIconCaption.Text = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_frmImportMarker_Prompt_Icon, _
                                        "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

                    ' Only built-in icons get an image. Otherwise picIcon is hidden.
                    Select Case .e__IconType
                        Case MindManager.Interop.MmIconType.mmIconBuiltIn
                            ' mmIconUserDefined values cannot be rendered, so do not process
                            p_SetImage(.s__Value)
                        Case Else
                            p_SetImage("")
                    End Select
                Case MindManager.Interop.MmMapMarkerGroupType.mmMarkerGroupTypeFillColor
                    lblIconCaption.Text = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_frmImportMarker_Prompt_FillColor, _
                                        "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

                    p_SetSwatch("swatch_16", .i__ARGBValue)

                Case MindManager.Interop.MmMapMarkerGroupType.mmMarkerGroupTypeTextFontTypeface
                    lblIconCaption.Text = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_frmImportMarker_Prompt_TextColor, _
                                        "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

                    p_SetSwatch("swatch_16", .i__ARGBValue)

                ' Caption and image are left unchanged for any other group type.
                Case Else
                    ' ERROR CONDITION: should not occur; IMPORT should be disabled on any other column type

            End Select
        End With

    End Sub

    Private Sub p_SetMarkerName(Optional ByVal s_MarkerName As String = "")
        ' name is in a TEXTBOX for editing if user chooses
        With Me
            ' Visibility tests the raw length, but Import tests the trimmed length. A name of only
            ' spaces therefore shows the fixed label with Import disabled.
            .txtMarkerName.Visible = (s_MarkerName.Length = 0)
            ' Setting Text also raises TextChanged, which applies the same trimmed-length rule to
            ' btnImport. The hidden textbox still holds a fixed name, so MarkerName returns it
            ' either way.
            .txtMarkerName.Text = s_MarkerName

            .lblMarkerName.Visible = (s_MarkerName.Length > 0)
            .lblMarkerName.Text = s_MarkerName

            ' adjust the Import Button IF the copied text still has contents
            .btnImport.Enabled = (s_MarkerName.Trim().Length > 0)
        End With
    End Sub

    Private Sub p_SetImage(ByVal s_ImageName As String)
        ' if we have an image (or only a text-based "image"), size it properly in the picbox and show it
        If (s_ImageName.Length = 0) Then
            ' make the image invisible
            Me.picIcon.Visible = False
        Else
            ' draw it on the form surface (fullsize, no resizing, and we don't care about contents)
            Me.picIcon.Visible = True

            ' replace the INIT image with the photo that matches this column
            Me.picIcon.Image = CType( _
            My.Resources.MmPowerMarkersAddin.ResourceManager.GetObject(Utilities.f_CleanImageName(s_ImageName)), System.Drawing.Bitmap)

        End If
    End Sub
#End Region

#Region "swatch"
    Private Sub p_SetSwatch(ByVal s_ImageName As String, _
                             ByVal i_ARGBValue As Integer)

        ' 5. if source image is available to modify, then make a new copy of the mod image for display

        Try
            ' release the previous swatch bitmap, if any
            If o__IconBitMap IsNot Nothing Then
                If picIcon.Image Is o__IconBitMap Then picIcon.Image = Nothing
                o__IconBitMap.Dispose()
                o__IconBitMap = Nothing
            End If

            ' load the template image 
            o__IconBitMap = _
            New System.Drawing.Bitmap(CType( _
            My.Resources.MmPowerMarkersAddin.ResourceManager.GetObject(Utilities.f_CleanImageName(s_ImageName)), System.Drawing.Bitmap))

            ' change its color to the requested ARGB Value 
            If Utilities.f_ModifyBitmap(o__IconBitMap, i_ARGBValue) = True Then
                ' put result image in the display area (PicBox) if modification successful
                picIcon.Image = o__IconBitMap
            Else
                'leave the template image alone
            End If

            ' The icon is shown even when recolouring fails, in which case picIcon keeps its
            ' previous image unless that was an earlier swatch.
            picIcon.Visible = True

        Catch o_Exception As Exception
            ' Errors are reported but not rethrown, so LoadMarker carries on and the dialog still
            ' opens.
            Utilities.p_HandleError("While in p_SetSwatch()", "", o_Exception)
        End Try

    End Sub
#End Region
#Region "Destroy"
    ''' <summary>
    ''' picIcon may still display this bitmap, so call this only once the form no longer shows it.
    ''' </summary>
    Friend Sub Destroy()
        ' dispose of the bitmap, if is created
        If o__IconBitMap IsNot Nothing Then
            ' always remember to dispose of unmanaged huge memory space resources!
            o__IconBitMap.Dispose()
            ' Clearing the field stops a second call from disposing the bitmap twice.
            o__IconBitMap = Nothing
        End If

    End Sub
#End Region

End Class
