' Holds the add-in's persistent options and connects them to an options pane inside MindManager.
' Each option is read from the registry on first use and written back only when its value changes.
' Most properties cache their value in a TriState or sentinel field meaning "not yet loaded", so
' the first Get reads the stored option with a compiled-in default and later Gets return the
' cache. CreateOptionsPane builds a frmOptions form and registers its window handle as a pane. The
' pane's InitializeData event copies property values into the form's controls, and Submit copies
' them back through the setters, which persist them.
Option Explicit On
Option Strict On

Imports System.IO
Imports Elnerex.MindManager.Interop

''' <summary>
''' Helper to hold and display persistent options
''' </summary>
Friend Class clsOptions

#Region " Declarations "

  ''' <summary>
  ''' Registry key under which the option names below are stored as values.
  ''' </summary>
  Friend Const T_OptionsRegKey As String = _
    "Software\Elnerex\MindManager\10\AddIns\Elnerex.MmPowerMarkers.1\Options"

#Region " Simple behaviours "
  ' ----- Default behaviours
  Private Const B_DefStrictBehaviours As Boolean = False

  ' ----- Ribbon shortcuts options
  Private Const B_DefRibbonShortcuts As Boolean = True
  ''' <summary>
  ''' Registry value names like this one pair with a B_Def constant that is used when nothing has
  ''' been stored yet.
  ''' </summary>
  Private Const T_RibbonShortcuts As String = "RibbonShortcuts"

  ' ----- WarnBeforeOverwrite options
  Private Const B_DefWarnBeforeOverwrite As Boolean = True
  Private Const T_WarnBeforeOverwrite As String = "WarnBeforeOverwrite"

  ' ----- CompatibilityWarnings options
  Private Const B_DefCompatibilityWarnings As Boolean = True
  Private Const T_CompatibilityWarnings As String = "CompatibilityWarnings"

  ' ----- FocusWhenSelecting options
  Private Const B_DefFocusWhenSelecting As Boolean = False
  Private Const T_FocusWhenSelecting As String = "FocusWhenSelecting"
#End Region

#Region " FYI "

  ' ----- text of option names
  Private Const T_DefconRollupCT As String = "DefconRollupCT"
  Private Const T_DefconIncludeFiltered As String = "DefconIncludeFiltered"
  Private Const T_DefconIgnoreLegends As String = "DefconIgnoreLegends"
  Private Const T_DefconHideCompleted As String = "DefconHideCompleted"
  ''' <summary>
  ''' The stored name has no Defcon prefix, so it differs from the name of the DefconSetFromIndex
  ''' property that writes it.
  ''' </summary>
  Private Const T_DefconSetFromIndex As String = "SetFromIndex"

  ' ------ removal permission 
  Private Const T_GroupRemovalPermission As String = "GroupRemovalPermission"
  ''' <summary>
  ''' Fallback when no removal permission is stored: ask the user each time.
  ''' </summary>
  Private Const E_DefGroupRemovalPermission As clsActiveLegends.enumGroupRemovalPermission = _
    clsActiveLegends.enumGroupRemovalPermission.grp_AskMe

  ' ----- index of financial year start
  Private Const T_FYearIndex As String = "FYIndex"
  ''' <summary>
  ''' Financial-year start index used when none is stored.
  ''' </summary>
  Private Const N_DefFYearIndex As Integer = 1

  ' ------ dynamic refresh
  Private Const T_AutomaticRefresh As String = "AutomaticRefresh"
  Private Const B_DefAutomaticRefresh As Boolean = True

#End Region

#End Region

#Region " Constructor, Destructor "
  ''' <summary>
  ''' Relative path of the core Active Legends map file, built from the add-in display name, the
  ''' plural resource and the .mmmp extension. HasActiveLegends formats it and appends it to
  ''' MindManager's user map schema folder.
  ''' </summary>
  Private s_CoreMapPart As String = My.Resources.MmPowerMarkersAddin.T_AddIn_DisplayName & _
                                  Path.DirectorySeparatorChar & My.Resources.MmPowerMarkersAddin.T_AL_Plural & ".mmmp"
  Friend Sub New(ByRef s_PreTrace As String)
    MyBase.New()
  End Sub
  ''' <summary>
  ''' The pane is deleted before the form whose window it hosts is disposed. Both fields are then
  ''' cleared, so a second Destroy skips them, and DefconBehaviours will be rebuilt on its next
  ''' read.
  ''' </summary>
  Friend Sub Destroy()
    If m__OptionPane IsNot Nothing Then
      m__OptionPane.Delete()
      m__OptionPane = Nothing
    End If
    If o__frmOptions IsNot Nothing Then
      o__frmOptions.Dispose()
      o__frmOptions = Nothing
    End If
    o__DefconBehaviours = Nothing
  End Sub
#End Region

#Region " Creation of OptionsPane "

  ''' <summary>
  ''' WithEvents lets the InitializeData, ValidateData and Submit handlers below receive this pane's
  ''' events.
  ''' </summary>
  Private WithEvents m__OptionPane As OptionPane = Nothing
  Private o__frmOptions As frmOptions = Nothing

  ''' <summary>
  ''' Does nothing once a pane exists. The form is created first because the pane is registered with
  ''' the form's window handle, and reading Handle creates that window.
  ''' </summary>
  Friend Sub CreateOptionsPane()
    If m__OptionPane Is Nothing Then
      If o__frmOptions Is Nothing Then o__frmOptions = New frmOptions
      m__OptionPane = f_CreateOptionPane(My.Resources.MmPowerMarkersAddin.T_AddIn_DisplayNameShort, _
                                         CInt(o__frmOptions.Handle))
    End If
  End Sub
#End Region

#Region " Properties passed through to Options Form "

  ' These properties cache the value of the persistent options

  ' ------ are we licensed to use Active Legends
  Friend ReadOnly Property IsLicensed() As Boolean
    Get
      ' Static cache that stays True once licensing succeeds; a False result is checked again on
      ' every read.
      Static s_IsLicensed As TriState = TriState.UseDefault
      If s_IsLicensed <> TriState.True Then
        If Utilities.f_IsLicensed Then
          s_IsLicensed = TriState.True
        Else
          s_IsLicensed = TriState.False
        End If
      End If
      Return s_IsLicensed = TriState.True
    End Get
  End Property

  ' ------ do we have a legend
  Friend ReadOnly Property HasActiveLegends() As Boolean
    Get
      ' ----- is the core Active Legens file present on disk?
      Static s_HasActiveLegends As TriState = TriState.UseDefault
      Dim s_Path As String
      ' Evaluated once per instance. The cache is set to False before the lookup, so a missing
      ' folder, a missing file or any exception leaves the answer False for all later reads.
      If s_HasActiveLegends = TriState.UseDefault Then
        Try
          s_HasActiveLegends = TriState.False
          s_Path = m_MindManager.Path(MmDirectory.mmDirUserMapSchema)
          If Directory.Exists(s_Path) Then
            s_Path = System.IO.Path.Combine(s_Path, Utilities.f_Format(s_CoreMapPart))
            If File.Exists(s_Path) Then
              p_Trace(clsTracePane.enumTraceLevel.trl_Debug, "Active Legends enabled: found " & s_Path)
              s_HasActiveLegends = TriState.True
            Else
              p_Trace(clsTracePane.enumTraceLevel.trl_Debug, "Active Legends disabled: failed to find " & s_Path)
            End If
          End If
        Catch ex As Exception

        End Try
      End If
      Return s_HasActiveLegends = TriState.True
    End Get
  End Property

  ' ------ some silly software adolescents object to slightly accidental overwriting
  Friend ReadOnly Property StrictBehaviours() As Boolean
    Get
      Return b__StrictBehaviours
    End Get
  End Property
  Private b__StrictBehaviours As Boolean = False

  ' ------ after capturing a legend, should user be warned before overwrite by apply operation?
  Friend Property WarnBeforeOverwrite() As Boolean
    Get
      ' UseDefault in the cache means "not yet read". The first Get loads the stored value,
      ' falling back to B_DefWarnBeforeOverwrite, and keeps the result in the cache as True or
      ' False.
      If Me.b__WarnBeforeOverwrite = TriState.UseDefault Then _
        Me.b__WarnBeforeOverwrite = f_BoolToTristate(f_ReadBooleanOption(T_WarnBeforeOverwrite, _
                                                                         B_DefWarnBeforeOverwrite))
      Return f_TriStateToBool(Me.b__WarnBeforeOverwrite)
    End Get
    Set(value As Boolean)
      ' Comparing with the property rather than the field forces the stored value to load first,
      ' so assigning the value already held writes nothing to the registry.
      If value <> WarnBeforeOverwrite Then
        Me.b__WarnBeforeOverwrite = f_BoolToTristate(value)
        p_WriteBooleanOption(T_WarnBeforeOverwrite, value)
      End If
    End Set
  End Property
  Private b__WarnBeforeOverwrite As TriState = TriState.UseDefault

  ' ------ should versions be warned against?
  Friend Property CompatibilityWarnings() As Boolean
    Get
      If Me.b__CompatibilityWarnings = TriState.UseDefault Then _
        Me.b__CompatibilityWarnings = f_BoolToTristate(f_ReadBooleanOption(T_CompatibilityWarnings, _
                                                                         B_DefCompatibilityWarnings))
      Return f_TriStateToBool(Me.b__CompatibilityWarnings)
    End Get
    Set(value As Boolean)
      If value <> CompatibilityWarnings Then
        Me.b__CompatibilityWarnings = f_BoolToTristate(value)
        p_WriteBooleanOption(T_CompatibilityWarnings, value)
      End If
    End Set
  End Property
  Private b__CompatibilityWarnings As TriState = TriState.UseDefault

  ' ------ should application window be brought into focus when item selected?
  Friend Property FocusWhenSelecting() As Boolean
    Get
      If Me.b__FocusWhenSelecting = TriState.UseDefault Then _
        Me.b__FocusWhenSelecting = f_BoolToTristate(f_ReadBooleanOption(T_FocusWhenSelecting, _
                                                                        B_DefFocusWhenSelecting))
      Return f_TriStateToBool(Me.b__FocusWhenSelecting)
    End Get
    Set(value As Boolean)
      If value <> FocusWhenSelecting Then
        Me.b__FocusWhenSelecting = f_BoolToTristate(value)
        p_WriteBooleanOption(T_FocusWhenSelecting, value)
      End If
    End Set
  End Property
  Private b__FocusWhenSelecting As TriState = TriState.UseDefault

  ' ------ default behaviours
  Friend Property DefconRollupCT() As Boolean
    Get
      ' ----- default behaviour
      If Me.b__DefconRollupCT = TriState.UseDefault Then _
        Me.b__DefconRollupCT = f_BoolToTristate(f_ReadBooleanOption(T_DefconRollupCT, _
                                                                 B_DefRollupCT))
      Return f_TriStateToBool(Me.b__DefconRollupCT)
    End Get
    Set(value As Boolean)
      If value <> DefconRollupCT Then
        Me.b__DefconRollupCT = f_BoolToTristate(value)
        p_WriteBooleanOption(T_DefconRollupCT, value)
      End If
    End Set
  End Property
  Private b__DefconRollupCT As TriState = TriState.UseDefault

  Friend Property DefconIncludeFiltered() As Boolean
    Get
      ' ----- default behaviour
      If Me.b__DefconIncludeFiltered = TriState.UseDefault Then _
        Me.b__DefconIncludeFiltered = f_BoolToTristate(f_ReadBooleanOption(T_DefconIncludeFiltered, _
                                                                 B_DefIncludeFiltered))
      Return f_TriStateToBool(Me.b__DefconIncludeFiltered)
    End Get
    Set(value As Boolean)
      If value <> DefconIncludeFiltered Then
        Me.b__DefconIncludeFiltered = f_BoolToTristate(value)
        p_WriteBooleanOption(T_DefconIncludeFiltered, value)
      End If
    End Set
  End Property
  Private b__DefconIncludeFiltered As TriState = TriState.UseDefault

  Private b__DefconIncludeOrphans As Boolean = B_DefIncludeOrphans     ' only available in options dialog

  ''' <summary>
  ''' Unlike the TriState-backed options, this property and the two that follow return their field
  ''' directly without reading the stored value, so until set in this instance they report their
  ''' compiled default.
  ''' </summary>
  Friend Property DefconIgnoreLegends() As Boolean
    Get
      Return Me.b__DefconIgnoreLegends
    End Get
    Set(value As Boolean)
      If Me.b__DefconIgnoreLegends <> value Then
        Me.b__DefconIgnoreLegends = value
        p_WriteBooleanOption(T_DefconIgnoreLegends, Me.b__DefconIgnoreLegends)
      End If
    End Set
  End Property
  Private b__DefconIgnoreLegends As Boolean = B_DefIgnoreLegends

  Friend Property DefconHideCompleted() As Boolean
    Get
      Return Me.b__DefconHideCompleted
    End Get
    Set(value As Boolean)
      If Me.b__DefconHideCompleted <> value Then
        Me.b__DefconHideCompleted = value
        p_WriteBooleanOption(T_DefconHideCompleted, Me.b__DefconHideCompleted)
      End If
    End Set
  End Property
  Private b__DefconHideCompleted As Boolean = B_DefHideCompleted

  Friend Property DefconSetFromIndex() As Boolean
    Get
      Return Me.b__DefconSetFromIndex
    End Get
    Set(value As Boolean)
      If Me.b__DefconSetFromIndex <> value Then
        Me.b__DefconSetFromIndex = value
        p_WriteBooleanOption(T_DefconSetFromIndex, Me.b__DefconSetFromIndex)
      End If
    End Set
  End Property
  Private b__DefconSetFromIndex As Boolean = B_DefSetFromIndex

  ' ------ ribbon shortcuts
  Friend Property RibbonShortcuts() As Boolean
    Get
      If Me.b__RibbonShortcuts = TriState.UseDefault Then _
        Me.b__RibbonShortcuts = f_BoolToTristate(f_ReadBooleanOption(T_RibbonShortcuts, _
                                                                 B_DefRibbonShortcuts))
      Return f_TriStateToBool(Me.b__RibbonShortcuts)
    End Get
    Set(value As Boolean)
      If value <> RibbonShortcuts Then
        Me.b__RibbonShortcuts = f_BoolToTristate(value)
        p_WriteBooleanOption(T_RibbonShortcuts, value)
      End If
    End Set
  End Property
  Private b__RibbonShortcuts As TriState = TriState.UseDefault

  ' ------ removal permission
  Friend Property GroupRemovalPermission() As clsActiveLegends.enumGroupRemovalPermission
    Get
      ' grp_Uninitialised marks an unread cache. The stored integer is read with 0 and 2 passed as
      ' bounds and the enum default as fallback, then cast back to the enum.
      If Me.e__GroupRemovalPermission = clsActiveLegends.enumGroupRemovalPermission.grp_Uninitialised Then
        Me.e__GroupRemovalPermission = CType(f_ReadIntegerOption(T_GroupRemovalPermission, 0, 2, CInt(E_DefGroupRemovalPermission)), _
                                           clsActiveLegends.enumGroupRemovalPermission)
      End If
      Return Me.e__GroupRemovalPermission
    End Get
    Set(value As clsActiveLegends.enumGroupRemovalPermission)
      If value <> GroupRemovalPermission Then
        Me.e__GroupRemovalPermission = value
        p_WriteIntegerOption(T_GroupRemovalPermission, CInt(Me.e__GroupRemovalPermission))
      End If
    End Set
  End Property
  Private e__GroupRemovalPermission As clsActiveLegends.enumGroupRemovalPermission = _
      clsActiveLegends.enumGroupRemovalPermission.grp_Uninitialised

  ' ------ index of current 
  Friend Property FYearIndex() As Integer
    Get
      ' -9999 marks an unread cache. The upper bound passed to the read is the calendar's highest
      ' financial-year index, so the stored index is read against the current calendar.
      If Me.i__FYearIndex = -9999 Then _
        Me.i__FYearIndex = f_ReadIntegerOption(T_FYearIndex, 0, _
                                             AutoMarkers.f_GetCalendar(False).FYearHighestIndex, _
                                             N_DefFYearIndex)
      Return Me.i__FYearIndex
    End Get
    Set(value As Integer)
      If value <> FYearIndex Then
        ' An index outside the calendar's range is replaced by the default rather than rejected,
        ' so the value stored can differ from the value assigned.
        If value < 0 Or value > AutoMarkers.f_GetCalendar(True).FYearHighestIndex Then value = N_DefFYearIndex
        Me.i__FYearIndex = value
        p_WriteIntegerOption(T_FYearIndex, Me.i__FYearIndex)
      End If
    End Set
  End Property
  Private i__FYearIndex As Integer = -9999

  Friend Property AutomaticRefresh() As Boolean
    Get
      If Me.b__AutomaticRefresh = TriState.UseDefault Then _
        Me.b__AutomaticRefresh = f_BoolToTristate(f_ReadBooleanOption(T_AutomaticRefresh, _
                                                                      B_DefAutomaticRefresh))
      Return f_TriStateToBool(Me.b__AutomaticRefresh)
    End Get
    Set(value As Boolean)
      ' Besides persisting the change, the setter refreshes the hot list pane's menu strip so the
      ' menu shows the new setting; an unchanged value triggers neither.
      If value <> AutomaticRefresh Then
        Me.b__AutomaticRefresh = f_BoolToTristate(value)
        ' ----- write option
        p_WriteBooleanOption(T_AutomaticRefresh, value)
        ' ----- update menu
        o_HotListPane.UpdateMenuStrip()
      End If
    End Set
  End Property
  Private b__AutomaticRefresh As TriState = TriState.UseDefault
#End Region

#Region " Additional options content - no presentation "

  ' These properties reflect more complex behaviours

  ' ----- behaviours
  Friend ReadOnly Property DefconBehaviours() As clsDefconBehaviours
    Get
      ' Created on first read and kept until Destroy drops it.
      If Me.o__DefconBehaviours Is Nothing Then _
        Me.o__DefconBehaviours = New clsDefconBehaviours
      Return o__DefconBehaviours
    End Get
  End Property
  Private o__DefconBehaviours As clsDefconBehaviours = Nothing

#End Region

#Region " Option dialog "

  ''' <summary>
  ''' On failure the error is reported and Nothing is returned, so m__OptionPane stays Nothing and a
  ''' later CreateOptionsPane call tries again.
  ''' </summary>
  Private Function f_CreateOptionPane(s_Title As String, i_HWnd As Integer) As OptionPane
    Try
      f_CreateOptionPane = m_MindManager.OptionPanes.Add(i_HWnd, s_Title)
    Catch ex As Exception
      f_CreateOptionPane = Nothing
      p_HandleError("While creating OptionPane", "Title = " & s_Title, ex)
    End Try
  End Function

#Region " Delegates "
  ''' <summary>
  ''' Fills the form from the properties each time the pane initialises, which also triggers any
  ''' pending registry reads. The group removal controls appear only when the Active Legends map
  ''' file exists.
  ''' </summary>
  Private Sub p_OptionPane_InitializeData(m_OptionPane As OptionPane) Handles m__OptionPane.InitializeData
    With o__frmOptions
      .chkFocusWhenSelecting.Checked = FocusWhenSelecting
      .chkAutomaticRefresh.Checked = AutomaticRefresh
      ' Combo box positions correspond directly to financial-year indexes.
      .cboFYStart.SelectedIndex = FYearIndex
      If Not Utilities.o_Options.HasActiveLegends Then
        .lblGroupRemovalPermission.Visible = False
        .cboGroupRemovalPermission.Visible = False
      Else
        .lblGroupRemovalPermission.Visible = True
        .cboGroupRemovalPermission.Visible = True
        ' The combo order is Always, Never, AskMe, and any other value, grp_AskMe included,
        ' selects the third entry. Submit maps back using the same order, so the two must change
        ' together.
        Select Case GroupRemovalPermission
          Case Is = clsActiveLegends.enumGroupRemovalPermission.grp_Always : .cboGroupRemovalPermission.SelectedIndex = 0
          Case Is = clsActiveLegends.enumGroupRemovalPermission.grp_Never : .cboGroupRemovalPermission.SelectedIndex = 1
          Case Else : .cboGroupRemovalPermission.SelectedIndex = 2
        End Select
      End If
    End With
  End Sub
  Private Sub p_OptionPane_ValidateData(m_OptionPane As OptionPane, ByRef b_IsValid As Boolean) _
                Handles m__OptionPane.ValidateData
    ' ----- for now...
    b_IsValid = True
  End Sub

  ''' <summary>
  ''' Writes each control back through its property setter, which persists only values that changed.
  ''' Group removal is taken only when the Active Legends map exists, matching the controls
  ''' InitializeData shows.
  ''' </summary>
  Private Sub p_OptionPane_Submit(m_OptionPane As OptionPane) Handles m__OptionPane.Submit
    With o__frmOptions
      FocusWhenSelecting = .chkFocusWhenSelecting.Checked
      AutomaticRefresh = .chkAutomaticRefresh.Checked
      ' If nothing is selected, SelectedIndex is -1, which is below 0, so the setter stores
      ' N_DefFYearIndex, which is 1.
      FYearIndex = .cboFYStart.SelectedIndex
      ' ----- removal
      If Utilities.o_Options.HasActiveLegends Then
        Select Case .cboGroupRemovalPermission.SelectedIndex
          Case Is = 0 : GroupRemovalPermission = clsActiveLegends.enumGroupRemovalPermission.grp_Always
          Case Is = 1 : GroupRemovalPermission = clsActiveLegends.enumGroupRemovalPermission.grp_Never
          Case Else : GroupRemovalPermission = clsActiveLegends.enumGroupRemovalPermission.grp_AskMe
        End Select
      End If
    End With
  End Sub
#End Region


#End Region

#Region " Dump "
  ''' <summary>
  ''' Core options are always listed and Defcon options only when b_Extended is set. Each line
  ''' starts with a %n% marker, s_Prefix is added once before the whole text, and DefconBehaviours
  ''' receives the prefix for its own dump. Reading the properties here may load them from the
  ''' registry.
  ''' </summary>
  Friend Function Dump(ByVal s_Prefix As String, ByVal b_Extended As Boolean) As String
    Dim s_Result As String = ""
    With Me
      s_Result &= Utilities.f_Format("%n%WarnBeforeOverwrite = %1%", .WarnBeforeOverwrite.ToString)
      s_Result &= Utilities.f_Format("%n%CompatibilityWarnings = %1%", .CompatibilityWarnings.ToString)
      s_Result &= Utilities.f_Format("%n%StrictBehaviours = %1%", .StrictBehaviours.ToString)
      If b_Extended Then
        s_Result &= Utilities.f_Format("%n%DefconRollupCT = %1%", .DefconRollupCT.ToString)
        s_Result &= Utilities.f_Format("%n%DefconIncludeFiltered = %1%", .DefconIncludeFiltered.ToString)
        s_Result &= Utilities.f_Format("%n%DefconIgnoreLegends = %1%", .DefconIgnoreLegends.ToString)
        s_Result &= Utilities.f_Format("%n%Default Configuration Group Behaviours%n%%1%", .DefconBehaviours.Dump(s_Prefix, True))
      End If
    End With
    Return f_Format("%1%%2%", s_Prefix, s_Result)
  End Function
#End Region

End Class
