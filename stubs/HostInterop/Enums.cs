// Stand-in of the host's interop assembly: the enums the add-ins use. Where the add-ins spell one
// host value in several ways, every spelling is a member with that one value.
using System;

namespace Elnerex.MindManager.Interop
{
    [Flags]
    public enum MmAttributeFlags
    {
        mmAttributeFontBold = 1,
        mmAttributeFontItalic = 2,
        mmAttributeFontUnderline = 4,
        mmAttributeFontStrikethrough = 8
    }

    public enum MmBusinessTypeUi { btu_Command = 1, btu_Reload = 2, btu_Remove = 3 }

    public enum MmControlStyle { mmButtonIconAndCaption = 0 }

    public enum MmCustomPropertiesViewMode { cpv_Columns = 1 }

    public enum MmCustomPropertyFormatType { cpf_Boolean = 1, cpf_Integer = 2, cpf_List = 3 }

    public enum MmDataContainerType { mdt_Business = 1 }

    public enum MmDirectory
    {
        mmDirectoryTypeLocalData = 1, mmDirLocalData = 1,
        mmDirectoryTypeApp = 2, mmDirApplication = 2,
        mmAddInDirectory = 3,
        mmDirUserMapSchema = 4
    }

    public enum MmDocumentObjectType
    {
        mmDocumentObjectTopic = 1, mmDocumentObjectTypeTopic = 1, mmObjectTopic = 1, mdo_Topic = 1,
        mmDocumentObjectBoundary = 2, mmObjectBoundary = 2,
        mmDocumentObjectRelationship = 3, mmObjectRelationship = 3
    }

    public enum MmDocumentType
    {
        mmDocTypeStandard = 0, mm_DocTypeMindManagerMap = 0,
        mmDocTypeTemplate = 1,
        mm_DocTypeGanttChartMap = 2
    }

    public enum MmDurationUnit { mmHours = 0, mmDays = 1, mmWeeks = 2, mmMonths = 3 }

    [Flags]
    public enum MmDynamicMenu { dmn_Topic = 1, dmn_Floating = 2 }

    public enum MmEdition { mm_Essential = 1, mm_Professional = 2, MmEditionPro = 2 }

    public enum MmEventTime { mmEventTimeBefore = 1, mmEventTimeAfter = 2 }

    /// <summary>Event flags: single bits, combined into the masks the add-ins register.</summary>
    public enum MmEventType
    {
        mmEventSelectionChanged = 4,
        mmEventScreenPointerMove = 8,
        mmEventDocumentOpen = 64,
        mmEventWindowActivate_ = 128,
        mmEventWindowsDisplayedItemsChanged = 256,
        mmEventBrowserSelection = 2048,
        mmEventTopicOpenHyperlink = 524288
    }

    /// <summary>Graphic file types; any value but JPEG (such as 3) saves a PNG.</summary>
    public enum MmGraphicType { mmGraphicTypeJPEG = 2 }

    public enum MmHelpType { mmHelpToc = 0 }

    public enum MmIconType
    {
        mmIconStock = 1, mmIconTypeStock = 1, mmStockIcon = 1, mit_StockIcon = 1, mmIconBuiltIn = 1,
        mmIconCustom = 2, mmIconTypeCustom = 2, mmCustomIcon = 2, mit_CustomIcon = 2,
        mmIconPriority = 3,
        mmIconPercentComplete = 4
    }

    /// <summary>
    /// Marker group kinds. 1 to 9 are the nine kinds of a map's standard marker panel, in panel order.
    /// </summary>
    public enum MmMapMarkerGroupType
    {
        // 1: task priority
        mm_MapMarkerGroupTypePriority = 1, mmMapMarkerGroupTypePriority = 1, mmMarkerGroupTypePriority = 1,
        mgt_TaskPriorityGroup = 1, mmPriorityGroupType = 1, mmMapMarkerGroupTypeDefaultPriorities = 1,
        mmGroupPriorities = 1, mmMapPriorityMarkers = 1, mmMapTaskPriorityMarkers = 1,
        // 2: task percentage complete
        mm_MapMarkerGroupTypeProgress = 2, mmMapMarkerGroupTypeProgress = 2, mmMapMarkerGroupTypePercentComplete = 2,
        mmMapMarkerGroupTypePercentageComplete = 2, mmMarkerGroupTypeProgress = 2, mgt_TaskPercentageCompleteGroup = 2,
        mmGroupTypeProgress = 2, mmStockIconGroupType = 2, mmMapMarkerGroupTypeDefaultTaskCompletion = 2,
        mmMapProgressMarkers = 2, mmMapTaskProgressMarkers = 2,
        // 3: resources (labels)
        mm_MapMarkerGroupTypeStar = 3, mmMapMarkerGroupTypeResource = 3, mmMarkerGroupTypeResource = 3,
        mgt_ResourceGroup = 3, mmMapTaskResourceMarkers = 3,
        // 4: categories (labels)
        mm_MapMarkerGroupTypeDueDate = 4, mmMapMarkerGroupTypeCategory = 4, mmMarkerGroupTypeCategory = 4,
        mgt_CategoryGroup = 4,
        // 5: a user's text label group
        mm_MapMarkerGroupTypeFinancial = 5, mgt_TextLabelGroup = 5, mmMapMarkerGroupTypeTextLabel = 5,
        mmMapMarkerGroupTypeTitleText = 5, mmMapMarkerGroupTypeSingleTextLabel = 5, mmMarkerGroupTypeTextLabel = 5,
        mmMarkerGroupTypeSingleTextLabel = 5, mmMarkerGroupTypeTaskInfo = 5, mmMarkerGroupTypeDates = 5,
        mmGroupTypeTextLabel = 5, mmGroupTypeTextEmoticon = 5,
        // 6: a user's icon group
        mm_MapMarkerGroupTypeFlag = 6, mgt_CustomIconGroup = 6, mmGroupIcon = 6, mmMapMarkerGroupTypeCustomIcon = 6,
        mmMapMarkerGroupTypeFlagIcon = 6, mmMapMarkerGroupTypeSingleIcon = 6, mmMapMarkerGroupTypeUserDefined = 6,
        mmMarkerGroupTypeCustomIcon = 6, mmMarkerGroupTypeSingleIcon = 6, mmGroupTypeCustomIcon = 6,
        mmCustomGroupType = 6, mmRecentCustomGroupType = 6, mmMapUserIconMarkers = 6,
        // 7: stock icons
        mm_MapMarkerGroupTypeClassification = 7, mgt_IconGroup = 7, mmMapMarkerGroupTypeStockIcon = 7,
        mmMapMarkerGroupTypeIcon = 7, mmMarkerGroupTypeIcon = 7, mmGroupTypeStockIcon = 7,
        // 8: fill colours
        mm_MapMarkerGroupTypeColor = 8, mgt_FillColorGroup = 8, mmMapMarkerGroupTypeFillColor = 8,
        mmMarkerGroupTypeFillColor = 8, mmGroupTypeFill = 8,
        // 9: text colours
        mm_MapMarkerGroupTypeFace = 9, mgt_TextColorGroup = 9, mmMapMarkerGroupTypeTextColor = 9,
        mmMarkerGroupTypeTextColor = 9, mmMarkerGroupTypeTextFontTypeface = 9, mmGroupTypeFont = 9,
        // 10: tags (labels)
        mm_MapMarkerGroupTypeCustom = 10, mgt_TagGroup = 10, mmMapMarkerGroupTypeHyperlink = 10,
        // others
        mmMapMarkerGroupTypeAny = 11,
        mmMapMarkerGroupTypeDefaultFacialExpressions = 12,
        mmMapNoteMarkers = 13,
        mmMapStatusMarkers = 14,
        mmMapTaskStatusMarkers = 15
    }

    public enum MmRange { mmRangeMap = 1, mmRangeAllTopics = 1, mrg_AllTopics = 1 }

    public enum MmRibbonGroupType { mmGroupStart = 1 }

    public enum MmRibbonTab { mmRibbonTabHome = 1 }

    public enum MmRibbonTabType { mmTabAnalyze = 2 }

    /// <summary>Stock icons; a stock icon's name is "StockIcon-" and its value.</summary>
    public enum MmStockIcon
    {
        mmStockIconNone = 0,
        mmStockIconQuestion = 2,
        mmStockIconLightBulb = 3,
        mmStockIconGoldStar = 4,
        mmStockIconTarget = 8,
        mmStockIconQuestionLightBlue = 15,
        mmStockIconScaleYellow = 17
    }

    public enum MmTaskPriority
    {
        mmTaskPriorityNone = 0, mmNoTaskPriority = 0, mmPriorityNone = 0, tpr_None = 0,
        mmTaskPriority1 = 1, mm_TPNormal = 1, mmPriorityHigh = 1,
        mmTaskPriority2 = 2, mm_TP2 = 2, mmPriorityMedium = 2,
        mmTaskPriority3 = 3, mm_TP3 = 3, mmPriorityLow = 3,
        mmTaskPriority4 = 4, mm_TP4 = 4,
        mmTaskPriority5 = 5, mm_TP5 = 5,
        mmTaskPriority6 = 6, mm_TP6 = 6,
        mmTaskPriority7 = 7, mm_TP7 = 7,
        mmTaskPriority8 = 8, mm_TP8 = 8,
        mmTaskPriority9 = 9, mm_Urgent = 9,
        mmTaskPriorityUnknown = -1
    }

    public enum MmViewMode { mm_ViewModeMap = 0, mm_ViewModeOutline = 1 }
}
