Imports System.IO
Imports System.Threading
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Elnerex.MindManager.Interop
Imports Microsoft.Win32

Module Utilities

   'OFFICIAL ADD-IN NAME --------------------------------------------------------
   '
   Friend Const T_AddInName As String = "MmPowerMarkersAddin"

   'ELNEREX REGISTRY KEYS -------------------------------------------------------
   '
   Friend Const T_MMVER As String = "MMVER"
   ''' <summary>
   ''' This version segment and the "10" in f_GetMMTargetVersion are separate literals, so changing
   ''' one does not change the other.
   ''' </summary>
   Friend Const T_MMBaseKey As String = "Software\Elnerex\MindManager\10"
   Friend Const T_MMResourceLanguageValue As String = "ResourceLanguage"
   Friend Const T_MMLocalLibraryDirectory As String = "LocalLibraryDirectory"
   Friend Const T_MMSettingsKey As String = "\Settings"
   Friend Const T_MMMapFavoritesKey As String = "\Template\Map Favorites"
   Friend Const T_MMPackagesKey As String = "\Template\Packages"

   'DEBUG OR TEMPORARY FLAGS ----------------------------------------------------
   '
   Friend Const N_NoIndex As Integer = -9999                'Marks non-indexed lists and view-configurations.
   Friend Const wt_WorkPatches As Integer = 0               'Work patches in place, one bit each (none).
   Friend Const B_EnhancedOrphanHandling As Boolean = True  'ControlStripTypes vs OrphanedWBT -- ENABLED.
   Friend Const B_NewMapIndexingPermitted As Boolean = True 'Editing non-indexed maps -- ENABLED.
   Friend o_Options As clsOptions
   Friend o_Maps As clsMaps = Nothing
   Friend o_clsOverwrite As clsOverwrite = Nothing
   Friend o_clsCompatibility As clsCompatibility = Nothing
   Friend o_clsDatePicker As clsDatePicker = Nothing
   Friend o_HotListPane As clsHotListPane = Nothing
   Friend o_ActiveLegends As clsActiveLegends = Nothing

   'DIALOGUE LAYOUT DIMENSIONS.
   '
   Friend Const K_ButtonWidth As Integer = 85     'Default command button width.
   Friend Const K_ButtonHeight As Integer = 24    'Default command button height.
   Friend Const K_FormPadding As Integer = 6      'Forms Padded internally w/ this.
   Friend Const K_PanePadding As Integer = 6      'Float Panes Padded internally w/ this.

   'DEFAULT OPTIONS (UTILITIES REGISTRY) ----------------------------------------
   '
   Friend B_DefActiveMode As Boolean = True
   Friend B_DefAutoMode As Boolean = True
   Friend B_DefRollupCT As Boolean = False
   Friend B_DefIncludeFiltered As Boolean = False
   Friend B_DefIncludeOrphans As Boolean = True
   Friend B_DefIgnoreLegends As Boolean = True
   Friend B_DefHideCompleted As Boolean = False
   Friend B_DefSetFromIndex As Boolean = False
   Friend B_DefHasCustomConfig As Boolean = False

   'GLOBAL STRINGS --------------------------------------------------------------
   '
   Friend Const T_SmallImage As String = "16x16"
   Friend Const T_LargeImage As String = "32x32"
   Friend Const T_FillColourImage As String = "fillcolor_16"
   Friend Const T_FontColourImage As String = "fontcolor_16"
   Friend Const T_ResourceImage As String = "resource_16"
   Friend Const T_LabelImage As String = "label_16"
   '
   Friend Const T_LF As String = "%lf%"                      'Substitute Line Feed
   Friend Const T_CR As String = "%cr%"                      'Substitute Carriage Return
   Friend Const T_CRLF As String = "%n%"                     'Substitute CR-LF pair
   Friend Const T_REG As String = "%reg%"
   Friend Const T_TM As String = "%tm%"
   Friend Const T_CPR As String = "%copy%"
   Friend Const T_LineSep As String = "------------------------"   'Dashes separator as a dialogue item.
   '
   Friend Const T_GroupNameTemplate As String = "%1%%2%" 'Template used to build up group names with suffix
   Friend Const T_SigSep1 As String = "/"           'Signature portion separator.
   Friend Const T_SigSep2 As String = "$"           'Signature comment separator.
   Friend Const T_ListSep As String = ","           'From list to list separator.
   Friend Const T_NoIndex As String = "Nan"         'Visible string signature for a non-indexed list
   ''' <summary>
   ''' Same value as the -1 that f_IndexToPercentCompleteValue returns for a bad index.
   ''' </summary>
   Friend Const N_NoPercent As Integer = -1         'Marker for a filtered TC topic.
   Friend Const T_ResourceSep1 As String = ","      'Private resource name list separator
   Friend Const T_ResourceSep2 As String = ";"      'Public resource name list separator
   Friend Const T_SwatchImage As String = "swatch_16"
   '
   'CUSTOM ATTRIBUTES -----------------------------------------------------------
   '
   Friend Const T_AddInNameSpace As String = "PowerMarkers" 'Attributes namespace
   Friend Const T_SigListAttr As String = "SignatureList"   'Last signature list
   Friend Const T_ActiveModeAttr As String = "ActiveMode"   'Active Legend Mode.
   Friend Const T_AutoModeAttr As String = "AutoMode"       'Active Legend Mode.
   Friend Const T_RollupCTAttr As String = "RollupCT"       'Roll-up of TC.
   Friend Const T_IncludeFilteredAttr As String = "IncludeFiltered"  'Include filtered in active mode.
   Friend Const T_IncludeOrphansAttr As String = "IncludeOrphans"    'Include orphans in active mode.
   Friend Const T_HideCompletedAttr As String = "HideCompleted"      'Hide completed topics.
   Friend Const T_SetFromIndexAttr As String = "EditFromTreeview"    'Edit mode.
   Friend Const T_IgnoreLegendsAttr As String = "IgnoreLegends"      'Ignore Legends.
   Friend Const T_PackedTopicAttr As String = "PackedTopic."         'Orphan attributes prefix.
   Friend Const T_HasCustomConfig As String = "HasCustomConfig"      'False = Default Config
   '
   Friend Const T_MandatoryGroupBehaviourAttr As String = "%1%.%2%"  'Mandatory groups type.groupname
   ''' <summary>
   ''' Used as the attribute name on Flag and Financial groups, and as the first part of
   ''' GroupBehaviour.&lt;type&gt; for mandatory groups.
   ''' </summary>
   Friend Const T_GroupBehaviourAttr As String = "GroupBehaviour"  'Non-mandatory groupname GroupBehaviour
   '
   Friend Const T_SuffixHotListOnly As String = "*"         'Hot List only.
   ''' <summary>
   ''' Suffixes are matched at the end of group names, ignoring case, in the order *, +, -, =. Each
   ''' must stay distinct and must not end with another suffix, or the earlier test takes it.
   ''' </summary>
   Friend Const T_SuffixOrderForwards As String = "+"       'Roll-up highest.
   Friend Const T_SuffixOrderReverse As String = "-"        'Roll-up lowest.
   Friend Const T_SuffixCombining As String = "="           'Roll-up combined.
   Friend Const T_PrefixShowLegend As String = "#"          'Prefix to force legend display.
   '
   'MARKER GROUP TYPES AND NAMES FOR % COMPLETE ---------------------------------
   '
   'The markers group types in the order that they are normally arranged in the 
   'structured markers panel. This order determines the hot list display order.
   Friend e_GroupTypeOrder() As MmMapMarkerGroupType = {MmMapMarkerGroupType.mm_MapMarkerGroupTypePriority, _
                                                        MmMapMarkerGroupType.mm_MapMarkerGroupTypeProgress, _
                                                        MmMapMarkerGroupType.mm_MapMarkerGroupTypeStar, _
                                                        MmMapMarkerGroupType.mm_MapMarkerGroupTypeDueDate, _
                                                        MmMapMarkerGroupType.mm_MapMarkerGroupTypeFinancial, _
                                                        MmMapMarkerGroupType.mm_MapMarkerGroupTypeFlag, _
                                                        MmMapMarkerGroupType.mm_MapMarkerGroupTypeClassification, _
                                                        MmMapMarkerGroupType.mm_MapMarkerGroupTypeColor, _
                                                        MmMapMarkerGroupType.mm_MapMarkerGroupTypeFace}
   '
   'The non-mandatory marker group types. These behaviours must be stored as
   'custom attributes of the markers themselves.
   Friend e_NonMandatoryGroupTypes() As MmMapMarkerGroupType = {MmMapMarkerGroupType.mm_MapMarkerGroupTypeFinancial, _
                                                                MmMapMarkerGroupType.mm_MapMarkerGroupTypeFlag}
   '
   'Table relating % briefing index to actual % complete value.
   Friend i_PercentCompleteValues() As Integer = {0, 10, 25, 35, 50, 65, 75, 90, 100}                   'Pc Value
   '
   'Table providing briefing index based on topic % complete value. 
   Friend i_PercentIndexes() As Integer = {                          '(       Pc value as index -->   ) Pc
      0, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 3, _
      3, 3, 3, 3, 3, 3, 3, 3, 3, 3, 3, 3, 3, 3, 4, 4, 4, 4, 4, 4, 4, 4, 4, 4, 4, 4, 5, 5, 5, 5, 5, 5, _
      5, 5, 5, 5, 5, 5, 5, 6, 6, 6, 6, 6, 6, 6, 6, 6, 6, 6, 6, 6, 6, 7, 7, 7, 7, 7, 7, 7, 7, 7, 7, 7, _
      7, 7, 7, 8}
   '
   'The %-complete marker group names in prioritised version order.
   Friend s_PercentCompleteNames() As String = {"TaskCompleteIcon-0", _
                                            "TaskCompleteIcon-1", _
                                            "TaskCompleteIcon-2", _
                                            "TaskCompleteIcon-3", _
                                            "TaskCompleteIcon-4", _
                                            "TaskCompleteIcon-5", _
                                            "TaskCompleteIcon-6", _
                                            "TaskCompleteIcon-7", _
                                            "TaskCompleteIcon-8"}
   '
   'PRIORITY ENUM VALUES AND NAMES ----------------------------------------------
   '
   'Provided here for consistency with the above.
   Friend e_PriorityEnums() As MmTaskPriority = {MmTaskPriority.mm_TPNormal, _
                                                 MmTaskPriority.mm_TP2, _
                                                 MmTaskPriority.mm_TP3, _
                                                 MmTaskPriority.mm_TP4, _
                                                 MmTaskPriority.mm_TP5, _
                                                 MmTaskPriority.mm_TP6, _
                                                 MmTaskPriority.mm_TP7, _
                                                 MmTaskPriority.mm_TP8, _
                                                 MmTaskPriority.mm_Urgent}
   '
   'The priority marker group names in prioritised version order.
   Friend s_PriorityNames() As String = {"TaskPriorityIcon-1", _
                                         "TaskPriorityIcon-2", _
                                         "TaskPriorityIcon-3", _
                                         "TaskPriorityIcon-4", _
                                         "TaskPriorityIcon-5", _
                                         "TaskPriorityIcon-6", _
                                         "TaskPriorityIcon-7", _
                                         "TaskPriorityIcon-8", _
                                         "TaskPriorityIcon-9"}
   '
   'HYPERLINK TYPES -------------------------------------------------------------
   '
   'Table of alllowed Notes or file prefixes for active web links.
   '
   Friend s_NonFilePrefixes() As String = {"http:", "https:", "ftp:", "telnet:", "mailto:"}
   Friend s_WebLinkPrefixes() As String = {"http:", "https:", "ftp:", "telnet:"}
   Friend s_EmailLinkPrefixes() As String = {"mailto:"}
   '
   Friend Enum enumMapConfigurationMethod
      mcm_ConfigurationDialogue  '   Choose items from list on configuration pane.
      mcm_ActiveLegends          '   Configure by reading active legends.
      mcm_RemoveGroup            '   Removing a configuration item.
   End Enum

   'TOPIC CHANGED EVENT ARGUMENT ENUM -------------------------------------------
   '
   Friend Enum enumTopicChangedEvent    'Modes for m_PowerMarkersAddin_TopicChanged()
      tce_None
      tce_Selected
      tce_Modified
      tce_Deleted
      tce_Inserted
   End Enum

   'EXTENDED BOOLEAN FLAGS ------------------------------------------------------
   '
   Friend Enum enumExtendedBoolean
      exb_Neither    '   0 = Neither true nor false.
      exb_False      '   1 = False
      exb_True       '   2 = True
   End Enum

   'BEHAVIOUR OPERATORS ---------------------------------------------------------
   '
   Friend Enum enumManagedBehaviour
      ''' <summary>
      ''' mgb_Any is 0, the value an unassigned enumManagedBehaviour holds.
      ''' </summary>
      mgb_Any = 0 'Search for any behaviour
      mgb_Unmanaged  '    Don't manage with PM version library
      mgb_HotListOnly   'Manage, but keep in hot list only as is and ignore all else.
      mgb_OrderForwards   'Roll-up == highest.
      mgb_OrderReverse    'Roll-up == lowest.
      mgb_Combining       'Roll-up by combining all components.
      mgb_Averaging       'Roll-up by averaging components (% complete only).
   End Enum

   '------------------------------------------------------
   'PERCENT COMPLETE WRANGLING
   '------------------------------------------------------
   '
   'Convert % complete index to % value.
   Friend Function f_IndexToPercentCompleteValue(i_Index As Integer) As Integer

      f_IndexToPercentCompleteValue = -1
      ' Valid indexes are 0 to 8, and anything else gives -1.
      If i_Index >= LBound(i_PercentCompleteValues) And _
       i_Index <= UBound(i_PercentCompleteValues) Then _
       f_IndexToPercentCompleteValue = i_PercentCompleteValues(i_Index)

   End Function
   '
   'Convert % complete index to % complete marker name.
   Friend Function f_IndexToPercentCompleteName(i_Index As Integer) As String

      f_IndexToPercentCompleteName = ""     'Return empty string from prefix on error.
      If i_Index >= LBound(s_PercentCompleteNames) And _
       i_Index <= UBound(s_PercentCompleteNames) Then _
       f_IndexToPercentCompleteName = s_PercentCompleteNames(i_Index)

   End Function
   '
   'Convert % value to % briefing index.
   Friend Function f_PercentCompleteValueToIndex(i_Percent As Integer) As Integer

      f_PercentCompleteValueToIndex = N_NoIndex
      ' The table has one entry per percent value, so i_Percent is its own array index. Each value
      ' of i_PercentCompleteValues maps back to its own position: 10 gives 1, 25 gives 2, 50 gives
      ' 4, 75 gives 6, 90 gives 7. Values outside the table give N_NoIndex.
      If i_Percent >= LBound(i_PercentIndexes) And _
       i_Percent <= UBound(i_PercentIndexes) Then _
       f_PercentCompleteValueToIndex = i_PercentIndexes(i_Percent)

   End Function
   '
   'Convert % name to % value.
   Friend Function f_PercentNameToPercent(s_Name As String) As Integer
      'Returns -1 if name cannot be found.

      f_PercentNameToPercent = N_NoPercent
      ' Exact, case-sensitive match. s_PercentCompleteNames and i_PercentCompleteValues are
      ' parallel and must keep the same length and order.
      For i As Integer = LBound(s_PercentCompleteNames) To _
       UBound(s_PercentCompleteNames)
         If s_Name = s_PercentCompleteNames(i) Then
            f_PercentNameToPercent = i_PercentCompleteValues(i)
            Exit Function
         End If
      Next

   End Function
   '
   '------------------------------------------------------
   'PRIORITY WRANGLING
   '------------------------------------------------------
   '
   'Convert priority briefing index to MmTaskPriority.
   Friend Function f_IndexToPriorityEnum(i_Index As Integer) As MmTaskPriority

      f_IndexToPriorityEnum = 0              'Returns zero if index bad.
      If i_Index >= LBound(e_PriorityEnums) And _
       i_Index <= UBound(e_PriorityEnums) Then _
       f_IndexToPriorityEnum = e_PriorityEnums(i_Index)

   End Function
   '
   'Convert priority briefing index to priority marker name.
   Friend Function f_IndexToPriorityName(i_Index As Integer) As String

      f_IndexToPriorityName = ""           'Return empty string on error.
      If i_Index >= LBound(s_PriorityNames) And _
       i_Index <= UBound(s_PriorityNames) Then _
       f_IndexToPriorityName = s_PriorityNames(i_Index)

   End Function
   '
   'Convert priority marker name to MmTaskPriority.
   Friend Function f_PriorityNameToPriority(s_Name As String) As MmTaskPriority

      f_PriorityNameToPriority = 0
      ' s_PriorityNames and e_PriorityEnums are parallel and must keep the same length and order.
      ' An unknown name gives 0.
      For i As Integer = LBound(s_PriorityNames) To _
       UBound(s_PriorityNames)
         If s_Name = s_PriorityNames(i) Then
            f_PriorityNameToPriority = e_PriorityEnums(i)
            Exit Function
         End If
      Next

   End Function
   '
   'Convert MmTaskPriority to briefing index.
   Friend Function f_PriorityEnumToIndex(e_Priority As MmTaskPriority) As Integer

      f_PriorityEnumToIndex = N_NoIndex
      For i As Integer = LBound(e_PriorityEnums) To _
       UBound(e_PriorityEnums)
         ' E.g. mm_TP3 gives 2, and a value not in the table gives N_NoIndex.
         If e_Priority = e_PriorityEnums(i) Then
            f_PriorityEnumToIndex = i
            Exit Function
         End If
      Next

   End Function
   '
   '------------------------------------------------------
   'GETTING VERSION NUMBERS CONVENIENTLY REGARDLESS OF THE 
   'CONTEXT -----------------------------------------------------------------------
   '
   'Get MindManager's version number.
   Friend Function f_GetMMVersion() As String
      'Stores the MM version in a local static variable.
      '
      Static s_MMVersion As String = ""      'Cache version here (empty).

      ' The version is cached for the life of the process, and m_MindManager must be set before
      ' the first call. An empty version string is fetched again on every call.
      If s_MMVersion.Length = 0 Then         'Empty ?
         s_MMVersion = m_MindManager.Version 'Yes, store version.
      End If

      f_GetMMVersion = s_MMVersion           'Return cached version.

   End Function
   '
   'Get PowerMarker version number.
   Friend Function f_GetPMVersion() as String

      f_GetPMVersion = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major.ToString + "." + System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor.ToString
      
   End Function

   'Get PowerMarker build number.
   Friend Function f_GetPMBuild() as String

     f_GetPMBuild =  System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major.ToString + "." + _
                     System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor.ToString + "." + _
                     System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Build.ToString

   End Function
   '
   'Get the MM version number against which this add-in was originally 
   'compiled.
   Friend Function f_GetMMTargetVersion() As String
      'Observed by the Install Shield installer condition test.

      Return "10"                   'THIS IS THE TARGET CHECK POINT.

   End Function
   '
   'Is the MindManager version licensed ?
   Friend Function f_IsLicensed() As Boolean

      Return Not m_MindManager.GetTrialExpired()

   End Function
   '
   'Get MindManager Edition.
   Friend Function f_GetMMEdition() As String
      'Stores the MM Edition in a local static variable.
      '
      Static s_MMEdition As String = ""      'Cache Edition here (empty).

      ' Unknown editions are cached too, as the fixed text below.
      If s_MMEdition.Length = 0 Then         'Empty ?
         Select Case m_MindManager.Edition
            Case MmEdition.mm_Essential
               s_MMEdition = My.Resources.MmPowerMarkersAddin.T_MMEditionEssential
            Case MmEdition.mm_Professional
               s_MMEdition = My.Resources.MmPowerMarkersAddin.T_MMEditionProfessional
            Case Else                           'Unknown Edition
               s_MMEdition = "Unknown MM edition"
         End Select
      End If

      f_GetMMEdition = s_MMEdition    'Return cached Edition.

   End Function
   '
   'Get MindManager OM version number.
   Friend Function f_GetMMOMVersion() As String
      'Stores the MM OM version in a local static variable.
      '
      Static s_MMOMVersion As String = ""    'Cache version here (empty).
      If s_MMOMVersion.Length = 0 Then       'Empty ?
         s_MMOMVersion = m_MindManager.ObjectModelVersion 'Yes, store version.
      End If

      f_GetMMOMVersion = s_MMOMVersion       'Return cached version.

   End Function
   '
   'Get the version of windows.
   Friend Function f_GetWindowsLanguageName() As String
      'Get WIN language.e.g "ENU"

      Return Globalization.CultureInfo.CurrentCulture.ThreeLetterWindowsLanguageName

   End Function
   '
   ' Get MindManager language(e.g. ENU, FRA, DEU)
   Friend Function f_GetMMLanguage() As String

      Return m_MindManager.MindManagerLanguage

   End Function
   '
   'Set MyLanguage used for resource string retrieval.

   Friend Sub p_SetMyLanguage()

      ' Only the current thread's UI culture changes, and other threads keep their own culture for
      ' resource lookups.
      System.Threading.Thread.CurrentThread.CurrentUICulture = _
        New Globalization.CultureInfo(f_GetMMLanguage())
   End Sub
   '
   'Get the time of an elapsed event in milliseconds, since the first
   'call to this procedure.

   Private i_StartTicks As Long = 0
   Private i_LastMarkPoint As Long = 0
   Private i_ThisMarkPoint As Long = 0

   Friend Function f_ElapsedTicks() As String

      ' The first call only sets the reference time and reports 0 mS. The module-level fields hold
      ' one shared timeline for all callers.
      If i_StartTicks = 0 Then                  'Set ref time ?
         i_StartTicks = DateTime.Now.Ticks      'Yes.
         i_ThisMarkPoint = 0
         i_LastMarkPoint = 0
      Else
         ' DateTime ticks are 100 ns, so 25,000,000 ticks give 2500 mS.
         i_ThisMarkPoint = (DateTime.Now.Ticks - _
          i_StartTicks) / 10000                  'Ten thousand ticks per mS.

      End If

      f_ElapsedTicks = "in " & _
       (i_ThisMarkPoint - i_LastMarkPoint).ToString() & _
       "mS, at " & _
       i_ThisMarkPoint.ToString() & _
       "mS elapsed"

      i_LastMarkPoint = i_ThisMarkPoint

   End Function

   '----------------
   'RUN-TIME STATUS
   '----------------
   '
   'Get the windows version string with which the application is being run.
   Friend Function f_GetWinVersion() As String

      'Using this here as a reminder of how to get a Version string such as "Microsoft Windows XP Professional Service Pack 2" 
      'Environment.OSVersion.ToString() produces something like "Microsoft Windows NT 5.1.2600 Service Pack 2"
      'which is less useful.

      Dim o_OS As OperatingSystem
      f_GetWinVersion = ""     'Set default return value
      o_OS = Environment.OSVersion
      f_GetWinVersion = o_OS.VersionString
      o_OS = Nothing

   End Function
   '
   'Get the path to the file system folder occupied by the add-in assembly.

   Friend Function f_GetAssemblyPath() As String

      Static s_AssemblyPath As String = ""

      If s_AssemblyPath.Length = 0 Then
         Dim o_Uri As Uri
         ' CodeBase is a file URI. Unescaping AbsolutePath turns sequences such as %20 back into
         ' spaces. The cached path always ends with a directory separator.
         o_Uri = New Uri(Assembly.GetExecutingAssembly().CodeBase)
         s_AssemblyPath = Path.GetDirectoryName(Uri.UnescapeDataString(o_Uri.AbsolutePath)) & _
          System.IO.Path.DirectorySeparatorChar
         o_Uri = Nothing
      End If

      Return s_AssemblyPath

   End Function
   '
   '----------------------
   'GENERAL STRING MANAGEMENT
   '----------------------------
   'Format a message for presentation. Disclaimer: Don't change this function
   'without thinking through the escape sequence task (never a good
   'idea).
   '
   Friend Function f_Format(ByVal s_Message As String, _
    Optional ByVal s_1 As String = "%1%", Optional ByVal s_2 As String = "%2%", _
    Optional ByVal s_3 As String = "%3%", Optional ByVal s_4 As String = "%4%", _
    Optional ByVal s_5 As String = "%5%", Optional ByVal s_6 As String = "%6%", _
    Optional ByVal s_7 As String = "%7%", Optional ByVal s_8 As String = "%8%", _
    Optional ByVal s_9 As String = "%9%") As String

      'Change ambiguous representations to real control characters. Desired 
      'real control characters should follow the modified text along the chain.
      '
      s_Message = s_Message.Replace(T_REG, Chr(174))
      s_Message = s_Message.Replace(T_TM, Chr(153))
      s_Message = s_Message.Replace(T_CPR, Chr(169))
      ' These tokens are expanded before any argument goes in, so %n%, %reg% and the like inside
      ' argument text stay literal.
      s_Message = s_Message.Replace(T_CR, vbCr)
      s_Message = s_Message.Replace(T_LF, vbLf)
      s_Message = s_Message.Replace(T_CRLF, vbCrLf)
      s_Message = s_Message.Replace("%pma%", _
       My.Resources.MmPowerMarkersAddin.T_AddIn_DisplayName)

      '
      'Always substitute in the supplied strings.
      'NOTE: This is the only way to escape the substituted strings (for now).
      '
      s_Message = s_Message.Replace("%1%", s_1)
      ' Replacements run in order from %1% to %9%, so a later placeholder inside an earlier
      ' argument is itself replaced. E.g. f_Format("%1%", "a%2%", "b") gives "ab".
      s_Message = s_Message.Replace("%2%", s_2)
      s_Message = s_Message.Replace("%3%", s_3)
      s_Message = s_Message.Replace("%4%", s_4)
      s_Message = s_Message.Replace("%5%", s_5)
      s_Message = s_Message.Replace("%6%", s_6)
      s_Message = s_Message.Replace("%7%", s_7)
      s_Message = s_Message.Replace("%8%", s_8)
      s_Message = s_Message.Replace("%9%", s_9)

      ' An unsupplied argument defaults to its own placeholder, so unused %k% markers stay in the
      ' result.
      Return s_Message

   End Function
   '
   'Appends a suffix string onto an existing string with a specified 
   'separator. Doesn't start with a separator if existing string is empty.
   '
   Friend Sub p_Append(ByRef s_Text As String, _
    ByVal s_Separator As String, _
    ByVal s_Suffix As String, _
    Optional ByVal b_Enable As Boolean = True)

      If b_Enable Then
         If s_Text.Length = 0 Then
            s_Text = s_Text & s_Suffix
         Else
            s_Text = s_Text & s_Separator & s_Suffix
         End If
      End If

   End Sub

   Friend Function f_Append(ByVal s_Text As String, _
    ByVal s_Separator As String, _
    ByVal s_Suffix As String) As String

      If s_Text.Length = 0 Then
         Return s_Text & s_Suffix
      Else
         Return s_Text & s_Separator & s_Suffix
      End If

   End Function
   '
   'Append a string with <cr><lf>, but not if the original string is empty
   'so it doesn't start with <cr><lf>.

   Friend Sub p_AppendLine(ByRef s_Text As String, _
    ByVal s_Suffix As String)

      If s_Text.Length > 0 Then s_Text = s_Text & vbCrLf
      s_Text = s_Text & s_Suffix

   End Sub
   '
   'Remove the enum type from an enum name, with optional include of prefix.

   Friend Function f_CleanEnumName(ByVal s_EnumName As String, _
    Optional ByVal b_Prefix As Boolean = False) As String

      Dim ui_UnderBarIndex As Integer
      ui_UnderBarIndex = s_EnumName.IndexOf("_")
      ' E.g. "mgb_Any" gives "mgb_" with b_Prefix and "Any" without. With b_Prefix, a name with no
      ' underscore or one starting with it gives "". Without it, a name with no underscore comes
      ' back unchanged.
      If b_Prefix Then
         If ui_UnderBarIndex > 0 Then
            s_EnumName = s_EnumName.Substring(0, ui_UnderBarIndex + 1)
         Else
            s_EnumName = ""
         End If
      Else
         If ui_UnderBarIndex >= 0 Then _
          s_EnumName = s_EnumName.Substring(ui_UnderBarIndex + 1)
      End If
      Return s_EnumName

   End Function
   '
   'Return a string containing a number of spaces.
   Friend Function f_Space(ByVal i_Chars As Integer) As String
      f_Space = ""
      ' Zero or negative counts give "".
      While i_Chars > 0
         f_Space = f_Space & " "
         i_Chars -= 1
      End While
   End Function

   'Prefix a string with n spaces after inserting these after any <cr><lf>
   'in the string.
   '
   Friend Function f_Indent(ByVal s_Text As String) As String
      '
      Dim T_Indent3 As String = "   "
      '
      s_Text = s_Text.Replace(vbCrLf, vbCrLf & T_Indent3)
      ' A trailing CRLF leaves a dangling indent, and TrimEnd removes it along with the line break
      ' and any other trailing whitespace. E.g. "a" & vbCrLf & "b" & vbCrLf gives "   a" & vbCrLf
      ' & "   b".
      If s_Text.EndsWith(T_Indent3) Then s_Text = s_Text.TrimEnd()
      '
      Return T_Indent3 & s_Text
      '
   End Function
   '
   'Wrap the supplied text.
   'Returns <cr><lf> text with wrapped lines starting at the first line.
   'Text to be wrapped must not contain <cr><lf> characters.
   'Longest unbroken string of characters wins: blank lines, no wrapping
   '
   Friend Function f_Wrap(ByVal s_Text As String, _
       Optional ByVal i_Columns As Integer = 40) As String
      '
      Dim ui_LineFeedPos As Integer = 0   'Position of <lf> in s_Text
      Dim ui_StartOfLine As Integer = 0   'Position of start of line
      Dim ui_BreakPos As Integer = 0      'Position at which to wrap a line
      '
      s_Text = s_Text.Replace(vbCrLf, vbLf) & vbLf
      Do
         If ui_StartOfLine >= s_Text.Length Then Exit Do
         ui_LineFeedPos = s_Text.IndexOf(vbLf, ui_StartOfLine)
         If ui_LineFeedPos < 0 Then Exit Do
         ' Only lines longer than i_Columns wrap. With 40 columns, a 55-character line breaks at
         ' the last space among offsets 1 to 40 from its start, and a line of exactly 40 stays
         ' whole.
         If ui_LineFeedPos - ui_StartOfLine > i_Columns Then
            'too long so wrap it.
            ui_BreakPos = s_Text.LastIndexOf(" ", ui_StartOfLine + _
                i_Columns, i_Columns)
            ' With no space in range, the break falls exactly at column i_Columns.
            If ui_BreakPos < 0 Then _
               ui_BreakPos = ui_StartOfLine + i_Columns
            'in theory, breakPos should always be less than length - 1
            s_Text = s_Text.Substring(0, ui_BreakPos) & vbLf & s_Text.Substring(ui_BreakPos + 1)
            ' The LF takes the place of the character at ui_BreakPos, so the space at a wrap point
            ' is consumed and the next line starts right after it.
            ui_StartOfLine = ui_BreakPos + vbLf.Length
         Else
            'goto next line.
            ui_StartOfLine = ui_LineFeedPos + vbLf.Length
         End If
      Loop
      'Remove last line terminator to be like original string.
      s_Text = s_Text.Substring(0, s_Text.Length - vbLf.Length)
      '
      Return s_Text.Replace(vbLf, vbCrLf)
      '
   End Function
   '
   'Pad the supplied text.
   'Returns  text with padding at start of lines and expands internal <cr><lf>
   'with space before the <lf> and after the <cr>
   Friend Function f_Pad(ByVal s_Text As String, _
      Optional ByVal s_PadLeft As String = "", _
      Optional ByVal s_PadRight As String = " ") As String

      Return s_PadLeft & _
         s_Text.Replace(vbCrLf, s_PadRight & vbCrLf & s_PadLeft) & _
         s_PadRight
   End Function
   '
   'Quote a string by prepending a < and adding a >, optionally removing
   'all occurrences of a string.
   '
   Friend Function f_Quote(ByVal s_Text As String, _
    Optional ByVal s_Omit As String = "") As String
      '
      If s_Omit.Length > 0 Then s_Text = s_Text.Replace(s_Omit, "")
      '
      Return "<" & s_Text & ">"
      '
   End Function
   '
   '----------------------
   'GENERAL REGISTRY ACCESS
   '--------------------------
   '
   Friend Function f_OpenOptionsRegKey(Optional ByVal s_Keyname As String = "") As RegistryKey
      '
      'Opens or creates the PowerMarkers HKEY_CURRENT_USER options key.
      '
      If s_Keyname.Length = 0 Then
         ' CreateSubKey creates any missing intermediate keys. The caller owns the returned key
         ' and must Close it.
         s_Keyname = T_MMBaseKey & "\AddIns\Elnerex.MmPowerMarkers.1\Options"
      End If
      '
      Dim o_RegKey As RegistryKey = Registry.CurrentUser.OpenSubKey(s_Keyname, RegistryKeyPermissionCheck.ReadWriteSubTree)
      ' Falls back to creating the key, so it exists after the first read even when nothing has
      ' been written.
      If o_RegKey Is Nothing Then _
         o_RegKey = Registry.CurrentUser.CreateSubKey(s_Keyname, RegistryKeyPermissionCheck.ReadWriteSubTree)
      '
      f_OpenOptionsRegKey = o_RegKey
      '
   End Function
   '
   'Convert a 3-digit MM version string of the form 12.345.678 to a numeric 
   'value for comparison tests. Since the third digit has a limited range
   'in practice, the decimal fraction can safely be derived from that part
   'of the string.

   Friend Function f_VersionToDouble(ByVal s_Version As String) As Double

      Dim o_VersionParts As String()            'For splitting the version string.

      f_VersionToDouble = 0            'Set default return value.
      Try
         o_VersionParts = Split(s_Version.Trim(), ".")
         If o_VersionParts.Length = 3 Then      'Valid parse ?

            ' E.g. "12.345.678" gives 12 + (345 + 678 / 1000) / 1000 = 12.345678. Comparisons keep
            ' version order only while the second and third parts stay below 1000. Anything but
            ' three numeric parts gives 0.
            f_VersionToDouble = CDbl(o_VersionParts(0)) + ((CDbl(o_VersionParts(1)) + CDbl(o_VersionParts(2)) / 1000) / 1000)

         End If
      Catch o_Ex As Exception
         f_VersionToDouble = 0
      End Try

   End Function

   '----------------------
   'INPUT/OUTPUT OF PARAMETERS.
   '----------------------------
   '
   'Convert a boolean to a tri-state value.
   '
   Friend Function f_BoolToTristate(ByVal b_Bool As Boolean) As TriState
      f_BoolToTristate = CType(IIf(b_Bool, TriState.True, TriState.False), TriState)
   End Function
   '
   'Convert a tri-state value to boolean.
   '
   Friend Function f_TriStateToBool(ByVal b_Tristate As TriState) As Boolean
      f_TriStateToBool = (b_Tristate = TriState.True)
   End Function
   '
   'Read a Boolean value from registry options (defaults if absent).
   '
   Friend Function f_ReadBooleanOption(ByVal s_ValueName As String, ByVal b_Default As Boolean, Optional ByVal s_Keyname As String = "") As Boolean

      f_ReadBooleanOption = b_Default
      Dim i_Option As Integer
      Dim o_RegKey As RegistryKey = f_OpenOptionsRegKey(s_Keyname)
      If o_RegKey Is Nothing = False Then
         ' The default is passed as 1 or 0 so a missing value reads back as b_Default. Any
         ' non-zero stored number reads as True.
         i_Option = o_RegKey.GetValue(s_ValueName, IIf(b_Default, 1, 0))
         f_ReadBooleanOption = (i_Option <> 0)
         o_RegKey.Close()
         o_RegKey = Nothing
      End If

   End Function
   '
   'Write a Boolean value to the registry.
   '
   Friend Sub p_WriteBooleanOption(ByVal s_ValueName As String, ByVal b_Value As Boolean, Optional ByVal s_Keyname As String = "")

      Dim o_RegKey As RegistryKey
      Try
         ' If no key is returned, SetValue throws and the error goes through p_HandleError instead
         ' of being raised.
         o_RegKey = f_OpenOptionsRegKey(s_Keyname)
         o_RegKey.SetValue(s_ValueName, IIf(b_Value, 1, 0), RegistryValueKind.DWord)
         o_RegKey.Close()
      Catch o_Ex As Exception
         p_HandleError("While reading HKCU", s_ValueName, o_Ex)
      End Try
      o_RegKey = Nothing

   End Sub
   '
   'Read an Integer value from the registry (optionally confined to a range 
   'of values).

   Friend Function f_ReadIntegerOption(ByVal s_ValueName As String, _
    ByVal i_Min As Integer, ByVal i_Max As Integer, _
    ByVal i_Default As Integer, Optional ByVal s_Keyname As String = "") As Integer

      Dim o_RegKey As RegistryKey

      f_ReadIntegerOption = i_Default
      o_RegKey = f_OpenOptionsRegKey(s_Keyname)

      If o_RegKey Is Nothing = False Then
         f_ReadIntegerOption = CInt(o_RegKey.GetValue(s_ValueName, i_Default))
         ' Limits apply only when i_Max >= i_Min, so i_Max < i_Min reads the raw value. E.g.
         ' limits 0 to 10 turn a stored 25 into 10.
         If i_Max >= i_Min Then f_ReadIntegerOption = _
          f_ApplyLimits(f_ReadIntegerOption, i_Min, i_Max)
         o_RegKey.Close()
         o_RegKey = Nothing
      End If

   End Function
   '
   'Write an Integer value to the registry.

   Friend Sub p_WriteIntegerOption(ByVal s_ValueName As String, _
    ByVal i_Value As Integer, Optional ByVal s_Keyname As String = "")

      Dim o_RegKey As RegistryKey
      Try
         o_RegKey = f_OpenOptionsRegKey(s_Keyname)
         o_RegKey.SetValue(s_ValueName, i_Value, RegistryValueKind.DWord)
         o_RegKey.Close()
      Catch o_Ex As Exception
         p_HandleError("While writing HKCU", s_ValueName, o_Ex)
      End Try
      o_RegKey = Nothing

   End Sub
   '
   'Read a String value from the registry.
   '
   Friend Function f_ReadStringOption(ByVal s_ValueName As String, _
    ByVal s_Default As String, Optional ByVal s_Keyname As String = "") As String

      Dim o_RegKey As RegistryKey

      f_ReadStringOption = s_Default
      o_RegKey = f_OpenOptionsRegKey(s_Keyname)

      If o_RegKey Is Nothing = False Then
         ' A value stored as a number comes back as its text form through CStr.
         f_ReadStringOption = CStr(o_RegKey.GetValue(s_ValueName, s_Default))
         o_RegKey.Close()
         o_RegKey = Nothing
      End If

   End Function
   '
   'Write a String to the registry.
   '
   Friend Sub p_WriteStringOption(ByVal s_ValueName As String, _
    ByVal s_Value As String, Optional ByVal s_Keyname As String = "")

      Dim o_RegKey As RegistryKey
      Try
         o_RegKey = f_OpenOptionsRegKey(s_Keyname)
         o_RegKey.SetValue(s_ValueName, s_Value, RegistryValueKind.String)
         o_RegKey.Close()
      Catch o_Ex As Exception
         p_HandleError("While writing HKCU", s_ValueName, o_Ex)
      End Try
      o_RegKey = Nothing

   End Sub
   '
   'Apply limits to a numeric value.
   '
   Friend Function f_ApplyLimits(ByVal k_Value As Double, _
    ByVal k_Min As Double, ByVal k_Max As Double) As Double
      ' Inverted limits return k_Value unchanged instead of raising an error.
      If k_Min > k_Max Then Return k_Value                'Limits inverted ?
      If k_Value < k_Min Then Return k_Min                'Value too low ?
      If k_Value > k_Max Then Return k_Max                'Value too high ?
      Return k_Value                                      'Neither, so fine.

   End Function

   'Return the larger of two integers.
   Friend Function f_HigherOf(ByVal i_1 As Integer, ByVal i_2 As Integer) As Integer
      f_HigherOf = i_1
      If i_1 < i_2 Then f_HigherOf = i_2
   End Function
   '
   'Return the smaller of two integers.
   Friend Function f_LowerOf(ByVal i_1 As Integer, ByVal i_2 As Integer) As Integer
      f_LowerOf = i_1
      If i_1 > i_2 Then f_LowerOf = i_2
   End Function
   '
   'Produce a zero padded digit string.
   Friend Function f_Hex(ByVal i_Value As Integer, _
    Optional ByVal i_Digits As Integer = 0) As String
      If i_Digits = 0 Then
         f_Hex = Hex$(i_Value)
      Else
         ' Left-pads with zeros and keeps only the rightmost i_Digits: f_Hex(255, 4) gives "00FF",
         ' f_Hex(4096, 2) gives "00".
         f_Hex = Right$(StrDup(i_Digits, "0") & Hex$(i_Value), i_Digits)
      End If
      f_Hex = f_Hex.ToUpper()
   End Function
   '
   'Return a hex expansion of a string in one of the supplied character
   'sets for which there is no single 8-bit character set solution.
   Friend Function f_StringToHex(ByVal s_In As String, _
    Optional ByVal s_Sep As String = "") As String

      Dim ui_Index As Integer
      f_StringToHex = ""
      For ui_Index = 1 To s_In.Length()
         If f_StringToHex.Length > 0 Then f_StringToHex = _
          f_StringToHex & s_Sep
         ' Each character gives exactly two hex digits because f_Hex keeps the rightmost two. E.g.
         ' "AB" with s_Sep " " gives "41 42".
         f_StringToHex = f_StringToHex & _
          f_Hex(Asc(s_In.Substring(ui_Index - 1, 1)), 2)
      Next ui_Index

   End Function
   '
   'Reverse the preceding.
   '
   Friend Function f_StringFromHex(ByVal s_In As String) As String

      Dim ui_Index As Integer
      f_StringFromHex = ""

      Try
         ' Reads two hex digits per character. An odd length or a non-hex pair makes the whole
         ' result the fixed error text below, not a partial string or an exception, so callers
         ' must check for that text.
         For ui_Index = 1 To s_In.Length() Step 2
            f_StringFromHex = f_StringFromHex & Chr(Convert.ToInt16( _
             s_In.Substring(ui_Index - 1, 2), 16)).ToString
         Next ui_Index
      Catch o_Ex As Exception
         f_StringFromHex = "f_StringFromHex conversion error"
      End Try

   End Function
   '
   'Test if a string is exclusively composed of hex chars.
   Friend Function f_StringIsHex(ByVal s_In As String) As Boolean

      For Each c_In As Char In s_In
         If Not f_CharIsHex(c_In) Then Return False
      Next
      Return s_In.Length > 0  'Rejects 0 length strings.

   End Function
   '
   'Test if a character is in the hex character set.
   Friend Function f_CharIsHex(ByVal c_In As Char) As Boolean

      Dim i_Chr As Integer = Asc(Char.ToLower(c_In))

      ' And binds tighter than Or, so this reads as (0 to 9) Or (a to f). Upper case is covered by
      ' the ToLower above.
      Return (i_Chr >= Asc("0")) And (i_Chr <= Asc("9")) Or _
       (i_Chr >= Asc("a")) And (i_Chr <= Asc("f"))

   End Function
   '
   'GDI+ IMAGES -----------------------------------------------------------------
   '
   Friend Function f_ExportImageToFile(ByVal o_Image As Drawing.Image, _
    ByVal s_Name As String) As String
      'Write the supplied image to a file. If a file with the same name has 
      'already been written, then DON'T write another one.
      '
      f_ExportImageToFile = ""                     'Error result
      Try
         ' The name depends only on s_Name, so an existing file with that name is reused as it is.
         ' Any failure returns "".
         f_ExportImageToFile = Utilities.f_Format("%1%PowerMarkers-Image-%2%.gif", _
          Path.GetTempPath(), s_Name)
         If Not File.Exists(f_ExportImageToFile) Then
            o_Image.Save(f_ExportImageToFile, Drawing.Imaging.ImageFormat.Gif)
         End If

      Catch o_Ex As Exception
         p_HandleError("While exporting control image", f_ExportImageToFile, o_Ex)
         f_ExportImageToFile = ""
      End Try

   End Function
   '
   'TRACE SYSTEM ----------------------------------------------------------------
   '
   'This conditionally outputs a trace message depending on the current
   'trace level setting.

   Friend o_Trace As clsTracePane = Nothing
   '
   Friend Sub p_Trace(ByVal e_TraceLevel As clsTracePane.enumTraceLevel, _
       ByVal s_TraceMsg As String, _
       Optional ByVal b_SuppressRepeats As Boolean = False)

      Dim b_TraceIt As Boolean = True
      If o_Trace IsNot Nothing Then _
         b_TraceIt = o_Trace.Trace(e_TraceLevel, s_TraceMsg, b_SuppressRepeats)

   End Sub
   '
   'Trace a non-fatal error.
   Friend Sub p_HandleError(ByVal s_Context As String, ByVal s_Message As String, Optional ByRef o_Ex As Exception = Nothing)

      Dim s_ErrorMessage As String
      '
      s_ErrorMessage = "Error: " & s_Context          'Set error context.
      If s_Message.Length > 0 Then _
         s_ErrorMessage &= vbCrLf & s_Message         'Add info line if supplied.
      If o_Ex IsNot Nothing Then _
         s_ErrorMessage &= vbCrLf & f_GetExceptionText(o_Ex) 'Add exception info if supplied.
      p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, s_ErrorMessage) 'Issue error trace.
      ' Every handled error also shows a modal message box, which blocks the caller until it is
      ' dismissed.
      f_MessageBox(s_ErrorMessage, MsgBoxStyle.Critical) 'Issue error message.

   End Sub
   '
   'Analyse trace for an exception.
   Friend Function f_GetExceptionText(ByVal o_Ex As Exception, _
      Optional ByVal s_Caption As String = "") As String

      f_GetExceptionText = _
         f_Format("%1%%n%Message: %2%%n%Source: %3%%n%Stack: %4%", s_Caption, o_Ex.Message, _
           o_Ex.Source, o_Ex.StackTrace)
      ' Inner exceptions are appended recursively without a caption. The chain stops at the first
      ' inner exception with an empty message.
      If (o_Ex.InnerException IsNot Nothing) AndAlso (o_Ex.InnerException.Message.Length > 0) Then _
         f_GetExceptionText &= vbCrLf & f_GetExceptionText(o_Ex.InnerException)

   End Function
   '
   'MESSAGEBOX ------------------------------------------------------------------
   '
   Friend Function f_MessageBox(ByVal s_Message As String, _
    Optional ByVal i_Style As MsgBoxStyle = MsgBoxStyle.Information) As MsgBoxResult

      ' Messages are wrapped at 70 columns, so text with no spaces is broken at column 70.
      Return MsgBox(f_Wrap(s_Message, 70), i_Style, My.Resources.MmPowerMarkersAddin.T_AddIn_DisplayName)

   End Function
   '
   'INPUTBOX --------------------------------------------------------------------
   '
   'METHOD: f_InputBox
   'ARGUMENTS:
   ' ByVal s_Prompt As String                  String resource identifier for prompt
   ' ByRef s_Input As String                   String resource ID for box title
   'RETURNS (Boolean)                          True if new text entered
   'NOTES:
   'Simple data input box.
   '
   Friend Function f_InputBox(ByVal s_Prompt As String, ByRef s_Input As String) As Boolean
      '
      Dim s_NewInput As String
      '
      f_InputBox = False                              'Set default return.
      s_NewInput = InputBox(s_Prompt, My.Resources.MmPowerMarkersAddin.T_AddIn_DisplayName, s_Input)
      ' InputBox returns "" both on Cancel and on OK with an empty box. Both return False and
      ' leave s_Input unchanged.
      If s_NewInput.Length > 0 Then                   'User OK. with text?
         f_InputBox = True                            'Yes.
         s_Input = s_NewInput                         'Store new input.
      End If

   End Function

   '------------------------------
   'CURRENT MAP & TOPIC SELECTION
   '------------------------------
   '
   Friend m_MindManager As Application = Nothing 'MindManager application.
   '
   Friend Function f_GetPrimarySelection(ByRef m_Topic As Topic, _
    Optional ByVal m_Document As Document = Nothing) As Boolean

      'Returns first primary selected topic (or central topic if nothing is 
      'selected) and true. Returns false if no maps are open.

      m_Topic = Nothing
      If m_MindManager.Documents.Count > 0 Then
         If m_Document Is Nothing Then m_Document = m_MindManager.ActiveDocument
         ' With a map open, m_Topic is the central topic even when the result is False. The result
         ' is True only when a primary selection exists.
         m_Topic = m_Document.CentralTopic  'Topic = MCT
         If m_Document.Selection.PrimaryTopic IsNot Nothing Then
            m_Topic = m_Document.Selection.PrimaryTopic
            Return True
         End If
      End If
      ' With no open documents, m_Topic is Nothing and the result is False.
      Return False

   End Function
   '
   'Scroll to, select and center a topic in a document window. Rising to the view
   'if necessary. Returns true when centred so the marker round definitely works. 
   Friend Function f_ScrollToTopic(ByVal m_Topic As Topic, ByVal b_Select As Boolean) As Boolean

      f_ScrollToTopic = False               'Set default return value (fail! fail!).
      ' Only map and outline views are handled, and other view modes return False.
      Select Case m_Topic.Document.ActiveViewMode
         Case MmViewMode.mm_ViewModeMap
            If f_SnapTopicIntoView(m_Topic) Then
               If b_Select Then
                  m_Topic.CenterInView()       'Center (itself) in view.
                  m_Topic.SelectOnly()               'Select it.
               End If
               f_ScrollToTopic = True
            End If

         Case MmViewMode.mm_ViewModeOutline
            If f_SnapTopicIntoView(m_Topic) Then
               If b_Select Then m_Topic.SelectOnly() 'Exposed, select it.
               f_ScrollToTopic = True
            End If

         End Select

   End Function
   '
   'Focus on a topic regardless in which view the program is running.
   'In maps this uses set zoom. Only works in map and outline views.
   Friend Function f_FocusOnTopic(ByVal m_Topic As Topic) As Boolean

      Dim e_Ex As Exception

      f_FocusOnTopic = False                 'Default = false.
      Try

         Select Case m_Topic.Document.ActiveViewMode
            Case MmViewMode.mm_ViewModeMap
               ' In map view the result is True whenever no exception occurs, with no snap check
               ' as in outline view. Any exception returns False.
               p_UnFilterTopic(m_Topic)
               m_Topic.Focus()
               m_Topic.SelectOnly()
               f_FocusOnTopic = True
            Case MmViewMode.mm_ViewModeOutline
               If f_SnapTopicIntoView(m_Topic) Then
                  m_Topic.SelectOnly()
                  f_FocusOnTopic = True
               End If
         End Select

      Catch e_Ex
         f_FocusOnTopic = False
      End Try

   End Function
   '
   'Snap the surrounding context of a topic into view
   Friend Function f_SnapTopicIntoView(ByVal m_Topic As Topic) As Boolean

      f_SnapTopicIntoView = False               'Set default return value (fail! fail!).

      Select Case m_Topic.Document.ActiveViewMode
         Case MmViewMode.mm_ViewModeMap            'Calls on mm_SnapIntoView with no zoomChange
            p_UnFilterTopic(m_Topic)               'Un-filters parent topics as needed.
            
            'Surround topic in a frame showing enclosing topics visible, preserving
            'the user's zoom level.
            Try
               m_Topic.SnapIntoView()
               f_SnapTopicIntoView = True
            Catch e_Ex As Exception
               f_SnapTopicIntoView = False
            End Try
            
            'If the above fails (as it sometimes does, just select the topic
            If Not f_SnapTopicIntoView Then
               ' Fallback for when SnapIntoView throws; selecting alone still counts as success.
               Try
                  m_Topic.SelectOnly()
                  f_SnapTopicIntoView = True
               Catch e_Ex As Exception
                  f_SnapTopicIntoView = False
               End Try
            End If

         Case MmViewMode.mm_ViewModeOutline        'Outline view method 
            p_UnFilterTopic(m_Topic)
            f_SnapTopicIntoView = f_SnapIntoView(m_Topic)

      End Select

   End Function
   '
   'Snap into view for a perverse outline view position, with recursion.
   Friend Function f_SnapIntoView(ByVal m_Topic As Topic) As Boolean
      '
      Dim a_ParentsToExpand(-1) As Topic     'Topics to be expanded.
      Dim i_Index As Integer                 'General index.
      Dim i_CurIndex As Integer = 0          'Number of parents recorded.
      Dim b_OK As Boolean = True             'Success flag.
      '
      While Not (m_Topic.IsMainTopic)        'Find hierarchy of topics with collapsed
         ' Walks up until the main topic is reached or there is no parent, and the recorded list
         ' includes that main topic. A main topic passed in records nothing.
         If Not f_HasParentTopic(m_Topic) Then Exit While      'parents.
         m_Topic = f_GetParentTopic(m_Topic) 'Note parent
         ReDim Preserve a_ParentsToExpand(i_CurIndex)    'Extend the expansion array 
         a_ParentsToExpand(i_CurIndex) = m_Topic         'Record the parent.
         i_CurIndex += 1                                 'Advance current array index.
      End While
      ' Expands from the outermost recorded ancestor inward, so each collapsed branch opens before
      ' its children.
      For i_Index = i_CurIndex - 1 To 0 Step -1          'Expand highest collapsed
         Try
            If a_ParentsToExpand(i_Index).Collapsed Then _
                a_ParentsToExpand(i_Index).SetLevelOfDetail(1)   'parent topic to level 1.
         Catch e_Ex As Exception
            ' A failed expansion does not stop the rest, but the result is then False.
            b_OK = False
         End Try
         a_ParentsToExpand(i_Index) = Nothing
      Next
      a_ParentsToExpand = Nothing
      '
      Return b_OK                            'Success flag return result.
      '
   End Function
   '
   'Un-filter a topic and its parents without changing image settings.
   Friend Sub p_UnFilterTopic(ByVal m_Topic As Topic)

      ' Only a filtered topic triggers the walk. The flag is then cleared on it and on every
      ' ancestor up to, but not including, the central topic.
      If m_Topic.Filtered Then
         While f_HasParentTopic(m_Topic)
            m_Topic.Filtered = False
            m_Topic = f_GetParentTopic(m_Topic)
         End While
      End If

   End Sub
   '
   'STANDARD TOPIC PROPERTY ACCESS ----------------------------------------------
   '
   'a) STANDARD PERCENT COMPLETE MARKER:

   '
   'Can a task percentage be written to ?
   Friend Function f_TaskCompleteIsRW(ByVal m_Task As Task) As Boolean

      f_TaskCompleteIsRW = Not m_Task.CompleteReadOnly

   End Function

   '
   'Write a task completion percentage to a task.
   Friend Function f_WriteTaskComplete(ByVal m_Task As Task, ByVal i_Percent As Integer) As Boolean
      ' These writers change a field only when it is not read-only and return False otherwise.
      ' Exceptions from the task object are not caught here.
      If f_TaskCompleteIsRW(m_Task) Then
         m_Task.Complete = i_Percent
         f_WriteTaskComplete = True
      Else
         f_WriteTaskComplete = False
      End If
   End Function
   '
   'b) STANDARD PRIORITY MARKER:

   '
   'Can a task priority be written to ?
   Friend Function f_TaskPriorityIsRW(ByVal m_Task As Task) As Boolean

      f_TaskPriorityIsRW = Not m_Task.PriorityReadOnly

   End Function

   '
   'Write a task priority to a task.
   Friend Function f_WriteTaskPriority(ByVal m_Task As Task, ByVal v_Priority As MmTaskPriority) As Boolean
      If f_TaskPriorityIsRW(m_Task) Then
         m_Task.Priority = v_Priority
         f_WriteTaskPriority = True
      Else
         f_WriteTaskPriority = False
      End If
   End Function


   '
   'Can a start date be written to ?
   Friend Function f_TaskStartDateIsRW(ByVal m_Task As Task) As Boolean

      f_TaskStartDateIsRW = Not m_Task.StartDateReadOnly

   End Function
 
   '
   'Write a task start date to a task.
   Friend Function f_WriteTaskStartDate(ByVal m_Task As Task, ByVal d_StartDate As Date) As Boolean
      If f_TaskStartDateIsRW(m_Task) Then
         m_Task.StartDate = d_StartDate
         f_WriteTaskStartDate = True
      Else
         f_WriteTaskStartDate = False
      End If
   End Function
   '
   '
   'Can a duration be written to ?
   Friend Function f_TaskDurationIsRW(ByVal m_Task As Task) As Boolean

      f_TaskDurationIsRW = Not m_Task.DurationReadOnly

   End Function
 
   '
   'Write a task duration to a task.
   Friend Function f_WriteTaskDurationInHours(ByVal m_Task As Task, ByVal i_DurationInHours As Integer) As Boolean
      If f_TaskDurationIsRW(m_Task) Then
         m_Task.DurationInHours = i_DurationInHours
         f_WriteTaskDurationInHours = True
      Else
         f_WriteTaskDurationInHours = False
      End If
   End Function

   'Can a due date be written to ?
   Friend Function f_TaskDueDateIsRW(ByVal m_Task As Task) As Boolean

      f_TaskDueDateIsRW = Not m_Task.DueDateReadOnly

   End Function

   '
   'Write a task due date to a task.
   Friend Function f_WriteTaskDueDate(ByVal m_Task As Task, ByVal d_DueDate As Date) As Boolean
      If f_TaskDueDateIsRW(m_Task) Then
         m_Task.DueDate = d_DueDate
         f_WriteTaskDueDate = True
      Else
         f_WriteTaskDueDate = False
      End If
   End Function

   'Can a Resources property be written to ?
   Friend Function f_TaskResourcesIsRW(ByVal m_Task As Task) As Boolean

      f_TaskResourcesIsRW = Not m_Task.ResourcesReadOnly

   End Function

   '
   'Write a task Resources property to a task.
   Friend Function f_WriteTaskResources(ByVal m_Task As Task, ByVal s_Resources As String) As Boolean
      If f_TaskResourcesIsRW(m_Task) Then
         m_Task.Resources = s_Resources
         f_WriteTaskResources = True
      Else
         f_WriteTaskResources = False
      End If
   End Function
   '
   '----------------------------
   'GENERAL WRANGLING ROUTINES
   '----------------------------
   '
   'Does a topic have a parent ?
   '
   Friend Function f_HasParentTopic(ByVal m_Topic As Topic) As Boolean

      Return Not m_Topic.IsCentralTopic

   End Function
   '
   'Get parent of a topic.
   Friend Function f_GetParentTopic(ByVal m_Topic As Topic) As Topic

      'Changed to Summary topic test on 26-11-08. Detaches parents of children as before 
      'if they originate in topics other than the MCT.

      Dim m_ParentTopic As Topic = Nothing

      Try
         ' The central topic, or any exception, gives Nothing.
         If f_HasParentTopic(m_Topic) Then
            ' Floating topics, and callouts attached through a relationship, are treated as
            ' children of the central topic.
            If m_Topic.IsFloatingTopic = True Then          'Find floater's anchoring topic.
               m_ParentTopic = m_Topic.Document.CentralTopic
            ElseIf m_Topic.IsSummaryTopic = True Then       'Summary topic has parent boundary's parent topic? 
               ' A summary topic's parent is the topic that owns its boundary.
               m_ParentTopic = m_Topic.ParentBoundary.Topic 'Return the topic in which the boundary lives.
            ElseIf m_Topic.IsCalloutTopic = True Then       'Callout topic has no parent relationship i.e. floating, but not floating topic and has no parent relationship.
               If m_Topic.ParentRelationship IsNot Nothing Then
                  m_ParentTopic = m_Topic.Document.CentralTopic
               Else
                  m_ParentTopic = m_Topic.ParentTopic
               End If
            Else                                            'Else ordinary parentage. 
                  m_ParentTopic = m_Topic.ParentTopic       'Return the parent's topic.
            End If
         End If
      Catch e_Ex As Exception                       'No parent ?
         m_ParentTopic = Nothing                    'Nothing to return.
      End Try

      Return m_ParentTopic

   End Function
   '
   'Get centre-most unfiltered topic on path to MCT. Returns Nothing if all 
   'parents are filtered.
   Friend Function f_GetUnfilteredParentTopic(ByVal m_Topic As Topic) As Topic

      Try
         ' The search starts at the parent, so m_Topic itself is never returned. If every ancestor
         ' up to the central topic is filtered, the result is Nothing.
         While f_HasParentTopic(m_Topic)        'More parents ?
            m_Topic = f_GetParentTopic(m_Topic) 'Yes, check parent.
            If Not m_Topic.Filtered Then        'Parent filter flag not set ?
               Return m_Topic                   'Yes, put this one.
            End If
         End While
      Catch e_Ex As Exception                       'No parent ?
         Return Nothing                         'Nothing to return.
      End Try

   End Function
   '
   'Test if a topic not corrupted. 
   Friend Function f_IsTopicInScope(ByVal m_Topic As Topic) As Boolean

      f_IsTopicInScope = False

      If m_Topic IsNot Nothing Then
         Try
            Return m_Topic.IsValid
         Catch e_Ex As Exception
            Return False
         End Try
      End If

   End Function
   '
   '------------------------------
   'RESOURCE PROPERTY WRANGLING
   '------------------------------
   '
   'Clean up a resource list of comma-separated resources so that it is composed
   'of resource items separated with commas but minus surrounding spaces and
   'duplicates. Semicolons are interpreted as comma breaks, but the separator
   'itself is always replaced with a comma.
   '
   Friend Function f_ResourceClean(ByVal s_Resource As String) As String

      'Always translate semicolons into commas, even if the result is unparseable.
      s_Resource = s_Resource.Replace(T_ResourceSep2, T_ResourceSep1)

      'Loop until cleaning stops resulting in change.
      Do
         'Store pre-change string.
         Dim s_Preclean As String = s_Resource
         'Eliminate internal surrounding spaces.
         s_Resource = s_Resource.Replace(T_ResourceSep1 & " ", T_ResourceSep1)
         ' Each pass removes spaces next to commas, then at most one leading and one trailing
         ' comma. Repeating until nothing changes handles runs such as ",, a", which ends as "a".
         s_Resource = s_Resource.Replace(" " & T_ResourceSep1, T_ResourceSep1)
         'Trim off starting and ending comma.
         If s_Resource.StartsWith(T_ResourceSep1) Then s_Resource = s_Resource.Substring(T_ResourceSep1.Length)
         If s_Resource.EndsWith(T_ResourceSep1) Then s_Resource = s_Resource.Substring(0, s_Resource.Length - T_ResourceSep1.Length)
         'Is this clean ?
         If s_Resource = s_Preclean Then Exit Do
      Loop

      ' E.g. " ; a , b ;" gives "a,b". Spaces not next to a comma stay.
      Return s_Resource

   End Function
   '
   'Check if a resource list contains a given comma-separated field (tidied 
   'for evaluation.
   '
   Friend Function f_ResourceContains(ByVal s_Resource As String, _
    ByVal s_Field As String) As Boolean

      'Clean up the field under test.
      s_Field = s_Field.Trim().ToUpper()
      ' An empty or all-space field is never contained.
      If s_Field.Length > 0 Then

         'Tidy up the resource string under test.
         s_Resource = f_ResourceClean(s_Resource).ToUpper()

         'Transform both resource list and field to form ,Resource, with the 
         'aim of locating ,Field, in ,Resource,.
         If s_Resource.Length > 0 Then
            ' Wrapping both sides in commas makes this a whole-item match, so ",ANN,BOB," contains
            ' ",BOB," but not ",BO,". Matching ignores case.
            s_Resource = T_ResourceSep1 & s_Resource & T_ResourceSep1
            s_Field = T_ResourceSep1 & s_Field & T_ResourceSep1
            Return s_Resource.Contains(s_Field)
         End If
      End If

      Return False

   End Function
   '
   'Add a comma-separated field to a resource list, if not found, then clean up 
   ' the resource list.
   '
   Friend Function f_ResourceAdd(ByVal s_Resource As String, _
    ByVal s_Field As String) As String

      'Add if not found already there.
      If Not f_ResourceContains(s_Resource, s_Field) Then
         ' The list is cleaned only when something is added, and a field already present returns
         ' the input untouched. s_Field is appended as given, not trimmed or upper-cased.
         s_Resource = f_ResourceClean(s_Resource)
         If s_Resource.Length > 0 Then _
          s_Resource = s_Resource & T_ResourceSep1
         s_Resource = s_Resource & s_Field
      End If

      Return s_Resource

   End Function
   '
   'Remove a comma field from a resource list and clean the resource list
   'up further.

   Friend Function f_ResourceRemove(ByVal s_Resource As String, _
    ByVal s_Field As String) As String

      s_Resource = f_ResourceClean(s_Resource)
      s_Field = T_ResourceSep1 & s_Field & T_ResourceSep1
      ' Wrapping in commas lets the first and last items match like the middle ones. "a,b,c" less
      ' "b" is ",a,c," before the final clean, giving "a,c". This Replace is case-sensitive,
      ' unlike f_ResourceContains.
      s_Resource = f_ResourceClean(Replace( _
       T_ResourceSep1 & s_Resource & T_ResourceSep1, _
       s_Field, T_ResourceSep1))
      Return s_Resource

   End Function
   '
   'Reformat a comma-separated list for presentation by replacing commas 
   'with comma-space and cleaning any excess spaces away.
   '
   Friend Function f_ResourceReformat(ByVal s_Resource As String) As String

      s_Resource = f_ResourceClean(s_Resource)
      ' E.g. "a;b ,c" gives "a, b, c".
      Return s_Resource.Replace(T_ResourceSep1, T_ResourceSep1 & " ")

   End Function

 
   Public Declare Function SetFocus Lib "user32" _
     (ByVal hwnd As IntPtr) As IntPtr

   Friend Sub p_ReselectActiveDocument()

      If f_IsDocumentActive() Then
         Try
            SetFocus(m_MindManager.ActiveDocument.Window.hWnd)
         Catch e_Ex As TypeLoadException          'No user32 (under Mono): focus stays where it is.
         End Try
      End If

   End Sub
   '
   Friend Function f_IsDocumentActive() As Boolean

      Return f_GetActiveDocument() IsNot Nothing

   End Function
   '
   Friend Function f_GetActiveDocument() As Document

      Dim m_Document As Document = Nothing

      ' ActiveDocument is read only when at least one document is open, and otherwise the result
      ' is Nothing.
      If m_MindManager.Documents.Count > 0 Then
         m_Document = m_MindManager.ActiveDocument
      End If

      Return m_Document

   End Function

   '------------
   'OBJECTS
   '------------
   '
   'Convert an object to a Elnerex topic.

   Friend Function f_ObjectToTopic(ByVal o_Object As Object) As Topic
      f_ObjectToTopic = Nothing
      If o_Object IsNot Nothing Then
         Try
            Return CType(o_Object, Topic)
         Catch o_Ex As Exception
            Return Nothing
         End Try
      End If

   End Function

   '
   'Convert an object to a Elnerex document object.
   Friend Function f_ObjectToDocumentObject(ByVal o_Object As Object) As DocumentObject
      Try
         Return CType(o_Object, DocumentObject) 'Return the converted object.

      Catch o_Ex As Exception                   'Conversion failed.
         Return Nothing                         'Return null.
      End Try

   End Function

   '
   'Object to map marker group.
   Friend Function f_ObjectToMapMarkerGroup(ByVal o_Object As Object, _
    ByRef o_Group As MapMarkerGroup) As Boolean

      f_ObjectToMapMarkerGroup = False
      o_Group = Nothing
      Try
         o_Group = CType(o_Object, MapMarkerGroup)
         Return True
      Catch o_Ex As Exception
         o_Group = Nothing
         Return False
      End Try

   End Function


   '
   'Convert an object to a document.
   '
   Friend Function f_ObjectToDocument(ByRef o_Object As Object) As Document

      f_ObjectToDocument = Nothing
      If o_Object IsNot Nothing Then               'Early exit on empty cast.
         Try
            Return CType(o_Object, Document)
         Catch o_Ex As Exception
            ' A failed cast is only traced, without the message box that p_HandleError would show.
            p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, _
             f_GetExceptionText(o_Ex, "f_ObjectToDocument(Catch) = "))
            Return Nothing
         End Try
      End If

   End Function

   '
   'Check whether or not a document is valid and of a supported document type.
   Friend Function f_IsDocumentValid(ByVal m_Document As Document) As Boolean

      f_IsDocumentValid = False
      ' Only MindManager maps and Gantt chart maps count, and m_Document must not be Nothing.
      If (m_Document.Type = MmDocumentType.mm_DocTypeMindManagerMap) Or (m_Document.Type = MmDocumentType.mm_DocTypeGanttChartMap) Then
         If m_Document.IsValid Then
            f_IsDocumentValid = True
         End If
      End If


   End Function

   '------
   'TRACE
   '------
   '
   'Check if a watch flag is set.
   Friend Function f_WatchFlag(ByVal e_Flag As clsTracePane.enumWatchFlags) As Boolean

      Return (o_Trace IsNot Nothing) AndAlso o_Trace.WatchFlag(e_Flag)

   End Function
   '-------------
   'WORK PATCHING
   '-------------
   'Check if a work patch is in place. Numbers are 1-15 and map to bits 1-16.
   Friend Function f_PatchFlag(ByVal i_Index As Integer) As Boolean

      Dim i_Bit As Integer                'Bit within index.
      ' Index 1 maps to bit value 1 and index 15 to 16384 (2^14). Anything outside 1 to 15 returns
      ' False.
      f_PatchFlag = False              'Default to non-patched.

      'Determine if index is valid and coerce.
      If (i_Index > 0) And (i_Index < 16) Then

         'Convert index to bit value.
         i_Bit = Math.Pow(2, i_Index - 1)

         'Read low order word of long value.
         f_PatchFlag = ((wt_WorkPatches And i_Bit) = i_Bit)

      End If

   End Function

   '
   'Generate a random string of up to 8 hex digits.
   Friend Function f_Random() As String

      Static o_RNG As Random = Nothing

      ' One generator is kept for the process, so rapid calls do not reuse a clock seed. Next() is
      ' non-negative and below Int32.MaxValue, so the result has 1 to 8 hex digits with no leading
      ' zeros.
      If o_RNG Is Nothing Then o_RNG = New Random()
      f_Random = Hex(o_RNG.Next())

   End Function

   '---------------
   'FORMATTED TEXT
   '---------------
   '
   'Extract the storage text from a topic title.
   Friend Function f_GetTopicText(ByVal m_Topic As Topic) As String

      f_GetTopicText = m_Topic.Title.GetDisplayText(15)

   End Function

   '
   'Remove redundant spaces from a piece of Formatted text and replace
   'redundant <cr><lf> with a single space as well.
   Friend Function f_CleanTopicText(ByVal s_Text As String) As String

      'First, replace ' <cr><lf>' by a line feed due to certain relaitonship
      'callout text needing more work here.
      s_Text = s_Text.Replace(" " & vbCrLf, vbLf)

      'Second, replace <cr><lf> with spaces.
      s_Text = s_Text.Replace(vbCrLf, vbLf)
      s_Text = s_Text.Replace(vbLf, " ")

      'Third, replace all repeated spaces with a single space.
      f_CleanTopicText = s_Text.Trim()
      Return f_CleanTopicText.Replace("  ", " ")
   End Function
   '
   'Set tooltip text.
   Friend Sub p_SetToolTip(ByVal o_Tip As ToolTip, ByVal o_Control As Windows.Forms.Control, ByVal s_Text As String)
      '
      With o_Tip
         .SetToolTip(o_Control, f_ToolTipText(s_Text))   'Convert from resource code to text.
         ' ToolTipTitle belongs to the ToolTip component, not the control. With a shared o_Tip,
         ' the last call sets the title for every control on it.
         .ToolTipTitle = f_ToolTipText(s_Text, True)     'Title text goes in title breadbasket.
         ' 20000 mS keeps a tip up for 20 seconds.
         .AutoPopDelay = 20000                           'Tooltips stay while you read them.
         .ToolTipIcon = ToolTipIcon.Info                 'All icons are info icons.
      End With
      '
   End Sub 'SetToolTip

   '
   'Extract tooltip title and body.
   Friend Function f_ToolTipText(ByVal s_Tip As String, Optional ByVal b_GetTitle As Boolean = False) As String
      'The string holds the tooltip text, followed by an < lf > and then a single line of title text, as the
      '_Tip resources are written. If b_GetTitle is set, the title line is returned, else the tooltip text.
      '
      Dim i_LineFeed As Integer
      '
      i_LineFeed = s_Tip.IndexOf(vbLf)
      If b_GetTitle Then                                  'We are looking for the title line.
         If i_LineFeed >= 0 Then                          'Linefeed found as text separator ?
            s_Tip = s_Tip.Substring(i_LineFeed + vbLf.Length) 'Yes, so return text after it.
         Else
            s_Tip = ""                                    'No. Return blank title line.
         End If
      Else                                                'We are returning tooltip...
         If i_LineFeed >= 0 Then                          'Linefeed found as text separator ?
            s_Tip = s_Tip.Substring(0, i_LineFeed)        'Yes, so return text before it.
         End If                                           'No, return original string.
      End If
      ' The split uses a real LF before f_Format expands %n% and %lf%, so those tokens never act
      ' as the separator. The result is wrapped at 60 columns.
      Return f_Wrap(f_Format(s_Tip), 60)

   End Function

   '
   'Read a behaviour from a group's name.
   Friend Function f_ReadBehaviourFromGroup(ByVal m_Document As Document, ByVal m_Group As MapMarkerGroup, _
    ByVal b_ReadCustomConfig As Boolean, ByVal e_DefaultBehaviour As enumManagedBehaviour) As enumManagedBehaviour

      'b_ReadCustomConfig() true to active legends appearing on active map.
      'false to read default legend configuration.

      Dim e_Behaviour As enumManagedBehaviour

      Try
         ' With a custom configuration, a suffix on the group name wins and the stored attribute
         ' is read only when the name has none. The default configuration is keyed by type and the
         ' name with its suffix stripped, so "Tasks+" and "Tasks" share one entry.
         If b_ReadCustomConfig Then
            e_Behaviour = f_ReadBehaviourFromString(m_Group.Name.Trim(), _
             enumManagedBehaviour.mgb_Unmanaged) 'From name ?
            If e_Behaviour = enumManagedBehaviour.mgb_Unmanaged Then _
             e_Behaviour = f_ReadBehaviourFromAttributes(m_Document, m_Group) 'From attribute ?
            ' An unmanaged result from both sources counts as "not set" and gives way to
            ' e_DefaultBehaviour, so an explicit unmanaged setting cannot override the default
            ' here.
            If e_Behaviour = enumManagedBehaviour.mgb_Unmanaged Then Return e_DefaultBehaviour
            Return e_Behaviour
         Else
            'Read group behaviour in default markers config.
            Return o_Options.DefconBehaviours. _
             Behaviour(m_Group.Type, _
              f_RemoveBehaviourFromString(m_Group.Name.Trim()))
         End If
      Catch o_Ex As Exception
         ' After an error the function returns the enum's zero value, mgb_Any, not
         ' e_DefaultBehaviour.
         p_HandleError("In f_ReadBehaviourFromGroup()", "", o_Ex)
      End Try

   End Function
   '
   'Read a behaviour from the marker group attributes. Mandatory groups take
   'it from the map attributes, the others from the group attributes.

   Private Function f_ReadBehaviourFromAttributes( _
    ByVal m_Document As Document, ByVal m_Group As MapMarkerGroup) As enumManagedBehaviour

      '
      'Default return values
      f_ReadBehaviourFromAttributes = enumManagedBehaviour.mgb_Unmanaged
      '
      Try

         'Select essential attribute ID string.
         Select Case m_Group.Type
            ' This type list must match the one in p_WriteBehaviourToAttributes, or a behaviour
            ' written to one store is looked for in the other.
            Case MmMapMarkerGroupType.mm_MapMarkerGroupTypeProgress, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypePriority, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeStar, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeDueDate, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeCustom, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeColor, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeFace, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeClassification  'It's a mandatory group.
               '
               'Look up the topic in the supplied map.
               '
               If m_Document.ContainsAttributesNamespace(T_AddInNameSpace) Then
                  ' The map attribute name is GroupBehaviour.<type>, with the group type turned
                  ' into text by f_Format. That gives one setting per mandatory group type, not
                  ' per group.
                  Dim sID As String = f_Format(T_MandatoryGroupBehaviourAttr, _
                      T_GroupBehaviourAttr, _
                      m_Group.Type)
                  '
                  'Look up the topic by ID string
                  '
                  If m_Document.GetAttributes(T_AddInNameSpace).HasAttribute( _
                   sID) Then f_ReadBehaviourFromAttributes = _
                   f_ReadBehaviourFromString( _
                    m_Document.GetAttributes(T_AddInNameSpace). _
                     GetAttributeValue(sID), _
                    enumManagedBehaviour.mgb_Unmanaged) 'Return value from attribute.
               End If
            ' Flag and Financial groups keep their behaviour on the group itself, under the plain
            ' GroupBehaviour name, so each such group has its own setting. A type in neither list
            ' returns mgb_Unmanaged.
            Case MmMapMarkerGroupType.mm_MapMarkerGroupTypeFlag, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeFinancial
               '
               'Look in the marker group attributes.
               '
               If m_Group.ContainsAttributesNamespace(T_AddInNameSpace) AndAlso _
                (m_Group.GetAttributes(T_AddInNameSpace). _
                  HasAttribute(T_GroupBehaviourAttr)) Then 'Return value from attribute.
                  f_ReadBehaviourFromAttributes = _
                   f_ReadBehaviourFromString(m_Group.GetAttributes(T_AddInNameSpace). _
                   GetAttributeValue(T_GroupBehaviourAttr), _
                   enumManagedBehaviour.mgb_Unmanaged)
               End If
         End Select

      Catch o_Ex As Exception
         p_HandleError("In f_ReadBehaviourFromAttributes()", "", o_Ex)
         Return enumManagedBehaviour.mgb_Unmanaged
      End Try

   End Function
   '
   'Write a behaviour to a group.
   Friend Sub p_WriteBehaviourToGroup( _
    ByVal m_Document As Document, ByVal m_Group As MapMarkerGroup, _
    ByVal e_Behaviour As enumManagedBehaviour, _
    Optional ByVal s_GroupName As String = "")
      '
      Try
         Dim b_GroupWasReadOnly As Boolean = False 'R/O flag out bashing.
         '
         If m_Group.Type = MmMapMarkerGroupType.mm_MapMarkerGroupTypeFlag Then
            ' Flag groups may be read-only. The flag is cleared only around the rename and
            ' attribute write, then set back.
            b_GroupWasReadOnly = m_Group.ReadOnly
            If b_GroupWasReadOnly Then m_Group.ReadOnly = False
         End If
         '
         If s_GroupName.Length = 0 Then
            s_GroupName = f_RemoveBehaviourFromString(m_Group.Name).Trim()
         End If
         ' A suffix left on the name would take precedence over the attribute when read back by
         ' f_ReadBehaviourFromGroup, so by default the name is rewritten without one. A supplied
         ' s_GroupName is used as given.
         m_Group.Name = s_GroupName
         p_WriteBehaviourToAttributes(m_Document, m_Group, e_Behaviour)

         '
         If b_GroupWasReadOnly Then m_Group.ReadOnly = True
         '
      Catch o_Ex As Exception
         p_HandleError("In p_WriteBehaviourToGroup()", "", o_Ex)
      End Try
      '
   End Sub
   '
   'Write a behaviour to the marker group attributes. Mandatory groups store
   'it in the map attributes, the others in the group attributes.
   '
   Private Sub p_WriteBehaviourToAttributes( _
    ByVal m_Document As Document, ByVal m_Group As MapMarkerGroup, _
    ByVal e_Behaviour As enumManagedBehaviour)

      Try

         'Select essential attribute ID string.
         Select Case m_Group.Type
            ' mgb_Unmanaged and mgb_Any have no suffix, so an empty value is written, which reads
            ' back as mgb_Unmanaged.
            Case MmMapMarkerGroupType.mm_MapMarkerGroupTypeProgress, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypePriority, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeStar, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeDueDate, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeCustom, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeColor, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeFace, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeClassification  'Mandatory group
               '
               'Look up the topic in the supplied map.
               '
               Dim sID As String = f_Format(T_MandatoryGroupBehaviourAttr, _
                    T_GroupBehaviourAttr, _
                    m_Group.Type)

               '
               'Store behaviour as an attribute value of the map.
               '
               m_Document.GetAttributes(T_AddInNameSpace).SetAttributeValue( _
                sID, _
                f_BehaviourToSuffix(e_Behaviour))
            Case MmMapMarkerGroupType.mm_MapMarkerGroupTypeFlag, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeFinancial
               '
               'Store behaviour as an attribute value of the group.
               '
               m_Group.GetAttributes(T_AddInNameSpace).SetAttributeValue( _
                T_GroupBehaviourAttr, _
                f_BehaviourToSuffix(e_Behaviour))
         End Select

      Catch o_Ex As Exception
         p_HandleError("In p_WriteBehaviourToAttributes()", "", o_Ex)
      End Try

   End Sub
   '
   'Return the activation mode and update string from a string.
   Friend Function f_ReadBehaviourFromString(ByVal s_String As String, _
    ByVal e_DefaultBehaviour As enumManagedBehaviour) As enumManagedBehaviour

      f_ReadBehaviourFromString = e_DefaultBehaviour
      ' Names are not trimmed here, so "Tasks+ " carries no behaviour and gets e_DefaultBehaviour.
      If f_TestForSuffix(s_String, T_SuffixHotListOnly) Then
         f_ReadBehaviourFromString = enumManagedBehaviour.mgb_HotListOnly
      ElseIf f_TestForSuffix(s_String, T_SuffixOrderForwards) Then
         f_ReadBehaviourFromString = enumManagedBehaviour.mgb_OrderForwards
      ElseIf f_TestForSuffix(s_String, T_SuffixOrderReverse) Then
         f_ReadBehaviourFromString = enumManagedBehaviour.mgb_OrderReverse
      ElseIf f_TestForSuffix(s_String, T_SuffixCombining) Then
         f_ReadBehaviourFromString = enumManagedBehaviour.mgb_Combining
      End If

   End Function

   '
   'Make sure that a group type is handled by the current configuration and 
   ' valid behaviour settings and replace illicit combinations with defaults.
   '
   Friend Function f_ValidateGroupBehaviour(ByVal e_Behaviour As enumManagedBehaviour, _
      ByVal b_IsMutex As Boolean, ByVal e_Type As MmMapMarkerGroupType) As enumManagedBehaviour

      '
      'STRATEGY: Use the existing options Strict behaviour option to decide how
      'to make an invalid behaviour valid, i.e. either to default to unmanaged
      'or to the equivalent combining option. 
      '
      If e_Behaviour <> enumManagedBehaviour.mgb_Unmanaged AndAlso _
         e_Behaviour <> enumManagedBehaviour.mgb_HotListOnly Then
         '  This test is pointless if the behaviour is either of the "monaged out" or  
         '  "Active Legends Only show" behaviours above.

         '
         'Test for validity for specific types of marker group.
         '
         Select Case e_Type

            ' Every other behaviour, including mgb_Any, mgb_Combining and mgb_Averaging, becomes
            ' mgb_OrderForwards here whatever StrictBehaviours says. E.g. "=" on a priority group
            ' validates to "+".
            Case MmMapMarkerGroupType.mm_MapMarkerGroupTypePriority
                   '
                  'Must be mutually exclusive roll-up.
                  '
               If e_Behaviour <> enumManagedBehaviour.mgb_OrderForwards And _
                  e_Behaviour <> enumManagedBehaviour.mgb_OrderReverse Then
                  e_Behaviour = enumManagedBehaviour.mgb_OrderForwards   'Force to Order forwards behaviour
               End If

            ' Averaging and combining share the "=" suffix, so a stored behaviour always reads
            ' back as combining. In this module, only this branch turns combining into averaging,
            ' and only for the % complete group.
            Case MmMapMarkerGroupType.mm_MapMarkerGroupTypeProgress
               '
               'Combining is done by averaging.
               '
               If e_Behaviour = enumManagedBehaviour.mgb_Combining Then
                     e_Behaviour = enumManagedBehaviour.mgb_Averaging
               End If
            ' Anything but combining is refused, and StrictBehaviours chooses between
            ' mgb_Unmanaged and mgb_Combining. E.g. "+" on a due date group becomes "=" when not
            ' strict.
            Case MmMapMarkerGroupType.mm_MapMarkerGroupTypeClassification, _
                 MmMapMarkerGroupType.mm_MapMarkerGroupTypeDueDate
               '
               'Can only be combined.
               '
               If Not (e_Behaviour = enumManagedBehaviour.mgb_Combining) Then
                  If o_Options.StrictBehaviours Then  'Make unmanaged if strict.
                     e_Behaviour = enumManagedBehaviour.mgb_Unmanaged
                  Else                                'Default to combining.
                     e_Behaviour = enumManagedBehaviour.mgb_Combining
                  End If
               End If
            ' For these types the mutex flag decides. When mutually exclusive, combining and
            ' averaging fall back to unmanaged or "+". When shared, only averaging is refused,
            ' falling back to unmanaged or combining.
            Case MmMapMarkerGroupType.mm_MapMarkerGroupTypeColor, _
               MmMapMarkerGroupType.mm_MapMarkerGroupTypeFace, _
                 MmMapMarkerGroupType.mm_MapMarkerGroupTypeFlag, _
                 MmMapMarkerGroupType.mm_MapMarkerGroupTypeFinancial
               '
               'Can't combine or average these if mutually exclusive.
               '
               If b_IsMutex AndAlso _
                  ((e_Behaviour = enumManagedBehaviour.mgb_Combining) Or _
                   (e_Behaviour = enumManagedBehaviour.mgb_Averaging)) Then

                  If o_Options.StrictBehaviours Then  'Make unmanaged if strict.
                     e_Behaviour = enumManagedBehaviour.mgb_Unmanaged
                  Else                                'Default to Order forwards behaviour
                     e_Behaviour = enumManagedBehaviour.mgb_OrderForwards
                  End If

               ElseIf e_Behaviour = enumManagedBehaviour.mgb_Averaging Then
                  If o_Options.StrictBehaviours Then  'Make unmanaged if strict.
                     e_Behaviour = enumManagedBehaviour.mgb_Unmanaged
                  Else                                'Make combining if not strict.
                     e_Behaviour = enumManagedBehaviour.mgb_Combining
                  End If
               End If

            ' Covers Star, Custom and any other type, where only averaging is refused.
            Case Else
               '
               'Only % complete can be averaged.
               '
               If e_Behaviour = enumManagedBehaviour.mgb_Averaging Then
                  If o_Options.StrictBehaviours Then  'Make unmanaged if strict.
                     e_Behaviour = enumManagedBehaviour.mgb_Unmanaged
                  Else                                'Make combining if not strict.
                     e_Behaviour = enumManagedBehaviour.mgb_Combining
                  End If
               End If

         End Select

      End If

      ' mgb_Unmanaged and mgb_HotListOnly come back unchanged for every group type, and only the
      ' other behaviours are checked against the type. Several branches read
      ' o_Options.StrictBehaviours, so the same input can validate differently once that option
      ' changes.
      Return e_Behaviour
      '
   End Function
   '
   'Ensure that a mandatory group type is mutually exclusive of share.
   Friend Function f_ValidateGroupMutex(ByVal e_GroupType As MmMapMarkerGroupType, _
    ByVal b_GroupMutex As Boolean) As Boolean

      ' Flag, Financial and any type not listed keep the caller's mutex flag unchanged.
      f_ValidateGroupMutex = b_GroupMutex 'Set default return.
      Select Case e_GroupType

         Case MmMapMarkerGroupType.mm_MapMarkerGroupTypeProgress, _
            MmMapMarkerGroupType.mm_MapMarkerGroupTypePriority, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeColor, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeFace
            '
            'Must be mutually exclusive if flagged otherwise.
            '
            If Not b_GroupMutex Then f_ValidateGroupMutex = True
         Case MmMapMarkerGroupType.mm_MapMarkerGroupTypeClassification, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeStar, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeCustom, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeDueDate
            '
            'Must be shared if flagged otherwise.
            '
            If b_GroupMutex Then f_ValidateGroupMutex = False

      End Select

   End Function

   '  
   'Test if a behaviour is permitted for a group type and mutex setting
   'under the current configuration.
   '
   Friend Function f_IsBehaviourValid(ByVal e_Behaviour As enumManagedBehaviour, _
    ByVal e_Type As MmMapMarkerGroupType, _
    ByVal b_IsMutex As Boolean) As Boolean

      ' A behaviour is valid only when validation returns it unchanged. Validation may read
      ' o_Options.StrictBehaviours, so o_Options must be set before this is called.
      Return e_Behaviour = f_ValidateGroupBehaviour(e_Behaviour, b_IsMutex, e_Type)

   End Function

   '
   'Strip the Behaviour from a string.
   Friend Function f_RemoveBehaviourFromString(ByVal s_Name As String) As String

      ' Only one suffix is stripped, together with any spaces before it: "Tasks +" gives "Tasks",
      ' "Tasks+-" gives "Tasks+".
      If f_TestForSuffix(s_Name, T_SuffixHotListOnly) Then
         s_Name = s_Name.Substring(0, s_Name.Length - _
           T_SuffixHotListOnly.Length).Trim()
      ElseIf f_TestForSuffix(s_Name, T_SuffixOrderForwards) Then
         s_Name = s_Name.Substring(0, s_Name.Length - _
           T_SuffixOrderForwards.Length).Trim()
      ElseIf f_TestForSuffix(s_Name, T_SuffixOrderReverse) Then
         s_Name = s_Name.Substring(0, s_Name.Length - _
           T_SuffixOrderReverse.Length).Trim()
      ElseIf f_TestForSuffix(s_Name, T_SuffixCombining) Then
         s_Name = s_Name.Substring(0, s_Name.Length - _
           T_SuffixCombining.Length).Trim()
      End If
      Return s_Name

   End Function

   Private Function f_TestForSuffix(ByVal s_Name As String, _
    ByRef s_Suffix As String) As Boolean

      Return s_Name.EndsWith(s_Suffix, StringComparison.OrdinalIgnoreCase)

   End Function

   '
   'Restore the activation suffix to a group name.
   Friend Function f_AddBehaviourToString(ByVal s_CleanName As String, _
    ByVal e_Behaviour As enumManagedBehaviour) As String

      ' E.g. "Tasks" with mgb_OrderReverse gives "Tasks-", while unmanaged adds nothing.
      Return f_Format(T_GroupNameTemplate, s_CleanName, _
       f_BehaviourToSuffix(e_Behaviour))

   End Function


   '
   'Check if a group type is mandatory.
   Friend Function f_IsMandatoryGroupType(ByVal e_GroupType As MmMapMarkerGroupType) As Boolean

      Select Case e_GroupType
         ' Flag, Financial and any unlisted type return False.
         Case MmMapMarkerGroupType.mm_MapMarkerGroupTypeProgress, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypePriority, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeStar, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeDueDate, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeColor, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeClassification, _
             MmMapMarkerGroupType.mm_MapMarkerGroupTypeFace
            Return True
         Case Else
            Return False
      End Select
   End Function
   '
   'signature activation suffixes.
   Friend Function f_BehaviourToSuffix(ByVal e_Behaviour As enumManagedBehaviour) As String
      Select Case e_Behaviour
         Case enumManagedBehaviour.mgb_HotListOnly    'Hot List only.
            Return T_SuffixHotListOnly
         Case enumManagedBehaviour.mgb_OrderForwards    'Roll-up highest.
            Return T_SuffixOrderForwards
         Case enumManagedBehaviour.mgb_OrderReverse    'Roll-up lowest.
            Return T_SuffixOrderReverse
         ' Averaging and combining both map to "=", so f_SuffixToBehaviour and
         ' f_ReadBehaviourFromString cannot tell them apart again.
         Case enumManagedBehaviour.mgb_Combining, _
              enumManagedBehaviour.mgb_Averaging      'Averaging or combining
            Return T_SuffixCombining
         Case Else                                  'Otherwise
            Return ""
      End Select
   End Function

   '
   'Convert behaviour string suffix to operator
   Friend Function f_SuffixToBehaviour(ByVal s_Suffix As String) As enumManagedBehaviour
      
      f_SuffixToBehaviour = enumManagedBehaviour.mgb_Unmanaged   'Default return value.
      ' Unknown or empty suffixes give mgb_Unmanaged, and "=" always gives mgb_Combining.
      Select Case s_Suffix.Trim.ToUpper
         Case T_SuffixHotListOnly.ToUpper             'Hot List only.
            f_SuffixToBehaviour = enumManagedBehaviour.mgb_HotListOnly
         Case T_SuffixOrderForwards.ToUpper           'Roll-up highest.
            f_SuffixToBehaviour = enumManagedBehaviour.mgb_OrderForwards
         Case T_SuffixOrderReverse.ToUpper            'Roll-up lowest.
            f_SuffixToBehaviour = enumManagedBehaviour.mgb_OrderReverse
         Case T_SuffixCombining.ToUpper               'Roll-up combined or averaged.
            f_SuffixToBehaviour = enumManagedBehaviour.mgb_Combining
      End Select  
   End Function
   '
   'Behaviour -> Name
   '
   Friend Function f_BehaviourToString(ByVal e_Behaviour As enumManagedBehaviour) As String

      Select Case e_Behaviour

         Case enumManagedBehaviour.mgb_HotListOnly              'Active mode hot list filter.
            Return f_Format(My.Resources.MmPowerMarkersAddin.T_Behavior_HotListOnly, _
             T_SuffixHotListOnly)
            
         Case enumManagedBehaviour.mgb_OrderForwards               'Active mode roll-up.
            Return f_Format(My.Resources.MmPowerMarkersAddin.T_Behavior_RollupHighest, _
             T_SuffixOrderForwards)

         Case enumManagedBehaviour.mgb_OrderReverse               'Active mode roll-up.
            Return f_Format(My.Resources.MmPowerMarkersAddin.T_Behavior_RollupLowest, _
             T_SuffixOrderReverse)

         Case enumManagedBehaviour.mgb_Averaging  'Averaging
            Return f_Format(My.Resources.MmPowerMarkersAddin.T_Behavior_RollupAverage, T_SuffixCombining)

         Case enumManagedBehaviour.mgb_Combining  'Combining
            Return f_Format(My.Resources.MmPowerMarkersAddin.T_Behavior_RollupCombined, T_SuffixCombining)

         Case Else  'Default or no behaviour
            ' T_Behavior_None is formatted with no arguments, so any %1% to %9% in that resource
            ' stays literal.
            Return f_Format(My.Resources.MmPowerMarkersAddin.T_Behavior_None)

      End Select

   End Function

   '
   'Clean a string up for use as an imagelist key by removing
   'the - separator to _
   '
   Friend Function f_CleanImageName(ByVal s_IconName As String) As String
      ' E.g. "TaskCompleteIcon-3" becomes "TaskCompleteIcon_3".
      Return s_IconName.Replace("-", "_")
   End Function

   '
   'For the added virtual marker, convert an icon name followed by a group 
   'designator to form a unique GUID for matching with an icon group in an 
   'imagelist.
   '
   Friend Function f_GetMarkerVirtualGUID(ByVal m_Marker As MapMarker) As String

      f_GetMarkerVirtualGUID = ""
      Try
         If m_Marker IsNot Nothing Then
            If m_Marker.IsValid Then
               ' The key depends on the group type: icon name, colour value as text, or label.
               ' Other types, invalid markers and Nothing give "".
               Select Case m_Marker.Type
                  Case MmMapMarkerGroupType.mm_MapMarkerGroupTypeProgress, _
                   MmMapMarkerGroupType.mm_MapMarkerGroupTypePriority, _
                   MmMapMarkerGroupType.mm_MapMarkerGroupTypeClassification, _
                   MmMapMarkerGroupType.mm_MapMarkerGroupTypeFlag
                     Return m_Marker.Icon.Name
                  Case MmMapMarkerGroupType.mm_MapMarkerGroupTypeColor, _
                   MmMapMarkerGroupType.mm_MapMarkerGroupTypeFace
                     Return m_Marker.Color.Value.ToString()
                  Case MmMapMarkerGroupType.mm_MapMarkerGroupTypeStar, _
                   MmMapMarkerGroupType.mm_MapMarkerGroupTypeFinancial, _
                   MmMapMarkerGroupType.mm_MapMarkerGroupTypeDueDate
                     Return m_Marker.Label
               End Select
            End If
         End If
      Catch e_Ex As Exception
         f_GetMarkerVirtualGUID = ""
      End Try

   End Function

   '
   'Replace all occurences of red 100% saturation RGB(255,0,0) in an image
   'with the specified ARGB colour value.
   '
   Friend Function f_ModifyBitmap(ByVal o_Bitmap As Drawing.Bitmap, _
    ByVal i_ARGBValue As Integer) As Boolean

      f_ModifyBitmap = False
      Dim m_Color As New System.Drawing.Color
      ' SetPixel throws for indexed pixel formats, so o_Bitmap must not be indexed.
      For i_X As Integer = 0 To o_Bitmap.Width() - 1
         For i_Y As Integer = 0 To o_Bitmap.Height() - 1
            m_Color = o_Bitmap.GetPixel(i_X, i_Y)
            ' Only fully opaque pure red matches, so red with any transparency keeps its colour.
            If m_Color.ToArgb() = System.Drawing.Color.FromArgb(255, 255, 0, 0).ToArgb() Then
               m_Color = System.Drawing.Color.FromArgb(i_ARGBValue)
               o_Bitmap.SetPixel(i_X, i_Y, m_Color)
               f_ModifyBitmap = True
            End If
         Next i_Y
      Next i_X
      m_Color = Nothing

   End Function


   '
   'Custom attributes access and signing.
   '-------------------------------------
   '
   'Return suffix of a signature for a given integer
   Friend Function f_SignWithInteger(ByVal i_1 As Integer) As String
      ' E.g. 255 gives "$FF".
      Return T_SigSep2 & f_Hex(i_1)
   End Function   '
   'Return suffix of a signature for a given string
   Friend Function f_SignWithString(ByVal s_1 As String) As String
      ' Spaces and the list and signature separators are stripped so the value contains none of
      ' them. E.g. "a b/c" gives "$abc".
      Return T_SigSep2 & s_1.Replace(" ", _
       "").Replace(T_ListSep, "").Replace(T_SigSep1, "").Replace(T_SigSep2, "")
   End Function

   'Does the central topic of a document contain the PowerMarkers attributes
   'namespace and a signature list of the required status ?
   '
   Friend Function f_HasDocSetting(ByVal m_Document As Document, _
    ByVal s_Attribute As String) As Boolean

      f_HasDocSetting = False
      Try
         If m_Document.CentralTopic.HasAttributesNamespace(T_AddInNameSpace) Then
            If m_Document.CentralTopic.Attributes(T_AddInNameSpace). _
             HasAttribute(s_Attribute) Then f_HasDocSetting = True
         End If
      Catch o_Ex As Exception
         f_HasDocSetting = False
      End Try

   End Function
   '
   'Read a settings flag from central topic attribute field.
   '
   Friend Function f_ReadDocSetting(ByVal m_Document As Document, _
    ByVal s_Attribute As String, ByVal b_Default As Boolean) As Boolean

      Try
         f_ReadDocSetting = b_Default                                   'Default return value.
         ' Only the text "1", after trimming, reads as True. Any other stored text, including
         ' "true", reads as False rather than b_Default.
         If f_HasDocSetting(m_Document, s_Attribute) Then _
          f_ReadDocSetting = _
            (m_Document.CentralTopic.Attributes(T_AddInNameSpace). _
            GetAttributeValue(s_Attribute).Trim() = 1.ToString)

      Catch o_Ex As Exception
         f_ReadDocSetting = b_Default
      End Try

   End Function
   '
   'Write a settings flag to central topic attribute field. Force option.
   '
   Friend Sub p_WriteDocSetting(ByVal m_Document As Document, _
    ByVal s_Attribute As String, ByVal b_Value As Boolean, _
    ByVal b_DefaultValue As Boolean, ByVal b_ForceWrite As Boolean)

      'If not forcing write, then decide if we actually need to
      'write by comparing against the default value.
      '
      If b_ForceWrite = False Then
         ' Without force, a write happens only when the stored value differs, or when nothing is
         ' stored and the value differs from the default. A default value therefore never creates
         ' the attribute.
         If f_HasDocSetting(m_Document, s_Attribute) Then
            b_ForceWrite = _
             (b_Value <> f_ReadDocSetting(m_Document, s_Attribute, b_DefaultValue))
         ElseIf b_Value <> b_DefaultValue Then        'Flag not set and changing default.
            b_ForceWrite = True                       'Force write.
         End If
      End If


      'If we really need to write, then suppress all topic events first to
      'prevent possible re-entrancy trouble.
      '
      If b_ForceWrite = True Then
         Dim b_TopicEventFlag As Boolean
         ' Restore must follow with the same flag, and the empty Catch below ensures it is always
         ' reached.
         p_SuspendTopicEvents(b_TopicEventFlag)      'Suspend trouble-making here

         'Write the value.
         Try
            ' Stored as "1" or "0", matching f_ReadDocSetting, which treats only "1" as True.
            m_Document.CentralTopic.Attributes(T_AddInNameSpace). _
             SetAttributeValue(s_Attribute, CInt(IIf(b_Value, 1, 0)).ToString)
         Catch o_Ex As Exception
            'Exceptions ? Oh just ignore 'em !
         End Try

         'Restore Events again when the job is done.
         p_RestoreTopicEvents(b_TopicEventFlag)

      End If

   End Sub

   ''' <summary>
   ''' Never returns exb_Neither.
   ''' </summary>
   Friend Function f_BoolToExbool(ByVal b_Boolean As Boolean) As enumExtendedBoolean
      '
      If b_Boolean Then Return enumExtendedBoolean.exb_True Else _
       Return enumExtendedBoolean.exb_False

   End Function

   ''' <summary>
   ''' exb_Neither maps to False.
   ''' </summary>
   Friend Function f_ExboolToBool(ByVal b_Exbool As enumExtendedBoolean) As Boolean
      '
      Return b_Exbool = enumExtendedBoolean.exb_True

   End Function

   'Release a COM object.
   Friend Sub p_ReleaseComObject(ByVal m_Object As Object)
   ' Releases one RCW reference only. Nothing and non-COM objects are ignored.
   If m_Object IsNot Nothing AndAlso Marshal.IsComObject(m_Object) Then Marshal.ReleaseComObject(m_Object)
   End Sub 'ReleaseComObject

   'HEX DUMP OF STRING ----------------------------------------------------------
   'Used for testing what is under the hood of a string. Very useful when some
   'silly function is spitting out cr/lf rather than just lf or vice versa.
   '
   'METHOD: f_HexDump
   'ARGUMENTS: 
   '  string s_Text                        String to be hex-dumped
   'RETURNS (String)                        Text in the form "61 62 63" for "abc"
   'NOTES:
   'The text is returned as a sequence of 3-digit, NULL terminated blocks.
   'This produces 16 fixed-pitch characters word wrap aligned to the ANSI chars.
   'Non-ANSI characters are displayed as dots.
   '
   Public Function f_HexDump(ByVal s_Text As String) As String
      '
      Dim ui_Index As Integer             'Character index in s_Text
      Dim i_Char As Integer               'Integer value of asc(char in s_Text)
      Dim s_Char As String                'Current character in s_Text
      Dim s_Result As String = ""         'Dump built here
      Dim s_More As String                'What to add for this char to s_Result
      Dim ui_BlockCount As Integer = 0    'number of chars in hex block
      Dim ui_LineCount As Integer = 0     'number of chars in Text hex line block
      Dim s_Asc As String                 'What to add to char dump
      Dim s_AscBlock As String = ""       'Accumulating ascii dumb of chars in Text
      '
      For ui_Index = 0 To s_Text.Length - 1
         s_Char = s_Text.Substring(ui_Index, 1)  'character to be added
         i_Char = Asc(s_Char)
         s_More = Right("0" & Hex(i_Char), 2) & " "
         s_Result = s_Result & s_More
         ui_LineCount = ui_LineCount + s_More.Length
         ' Control characters and codes above 127 show as dots in the text column.
         If (i_Char < 32) Or (i_Char > 127) Then
            s_AscBlock = s_AscBlock & "."
         Else
            s_AscBlock = s_AscBlock & s_Char
         End If
         'There are 3 spaces per char but we are only looking down the line len.        
         ui_BlockCount = ui_BlockCount + 1
         If ui_BlockCount > 16 Or ui_Index = s_Text.Length - 1 Then
            ' Padding to column 54 keeps the text column aligned when a line is short.
            While ui_LineCount < 54
               s_Result = s_Result & " "
               ui_LineCount = ui_LineCount + 1
            End While
            s_Result = s_Result & s_AscBlock & vbCrLf
            ui_BlockCount = 0
            ui_LineCount = 0
            s_AscBlock = ""
         End If
      Next
      Return s_Result
      '
   End Function

   'CONTROL STRIP TYPES ---------------------------------------------------------
   '
   Private i_ControlStripURIs As Integer = -1           'PowerMarker control strip URIs.
   Private s_ControlStripURIs() As String = {}          'PowerMarker control strip URIs.
   '
   'Locate the all of the URIs of the add-ins control strips as they get 
   'registered.
   '
   Friend Sub p_ResetControlStripURIs()

      'If the i_ControlStripURIs field and s_ControlStripURIs array can no longer
      'correctly reflect the state of the control strip list, then reset them so that
      'the f_HasControlStripType function automatically builds them up again the 
      'next time it is called.
      '
      s_ControlStripURIs = Nothing
      ' -1 marks the cache as not built. ReDim Preserve on the next build copes with the array
      ' being Nothing.
      i_ControlStripURIs = -1

   End Sub
   '
   Friend Function f_HasControlStripType( _
       ByVal m_Topic As Topic) As Boolean
      ' The URI list is built once on first use and then reused. Strip types registered later are
      ' not seen until p_ResetControlStripURIs sets the count back to -1.
      If i_ControlStripURIs < 0 Then
         i_ControlStripURIs = 0
         ' An empty registry leaves the count at 0, which also counts as built, so it is not
         ' scanned again until reset.
         If m_MindManager.ControlStripTypeRegistry.Count > 0 Then
            Dim o_ControlStrip As ControlStripType
            For Each o_ControlStrip In m_MindManager.ControlStripTypeRegistry
               ReDim Preserve s_ControlStripURIs(i_ControlStripURIs)
               s_ControlStripURIs(i_ControlStripURIs) = o_ControlStrip.Uri
               i_ControlStripURIs += 1
            Next
            o_ControlStrip = Nothing
         End If
      End If
      f_HasControlStripType = False
      If i_ControlStripURIs > 0 Then
         ' Any exception while testing the topic ends the scan and returns False.
         Try
            For i_Index As Integer = 0 To i_ControlStripURIs - 1
               If m_Topic.ContainsControlStripType(s_ControlStripURIs(i_Index)) Then
                  f_HasControlStripType = True
                  Exit Function
               End If
            Next
         Catch e_Ex As Exception
            'ignore silent.
         End Try
      End If
      'Return false default value
   End Function


End Module
