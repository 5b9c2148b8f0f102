Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class MmPowerMarkersAddin

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Elnerex.PowerMarkersAddin.MmPowerMarkersAddin", GetType(MmPowerMarkersAddin).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property _16_clear() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_16_clear", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property _16_close() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_16_close", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property _16_copy() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_16_copy", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property _16_dump() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_16_dump", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property _16_trace() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_16_trace", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property exclamation_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("exclamation_32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fillcolor_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fillcolor_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fontcolor_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fontcolor_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Group_16_v3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Group_16_v3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property label_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("label_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property missing_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("missing_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property none_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("none_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property PowerMarkersAuto16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PowerMarkersAuto16x16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property PowerMarkersConfigure16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PowerMarkersConfigure16x16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property PowerMarkersUpdate16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PowerMarkersUpdate16x16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property question_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("question_32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property resource_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("resource_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_10", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_11() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_11", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_12() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_12", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_13() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_13", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_14() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_14", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_15() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_15", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_17() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_17", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_18() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_18", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_19() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_19", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_20() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_20", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_21() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_21", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_22() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_22", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_23() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_23", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_25() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_25", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_26() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_26", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_27() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_27", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_28() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_28", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_29() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_29", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_30() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_30", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_31() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_31", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_33() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_33", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_34() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_34", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_35() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_35", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_36() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_36", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_37() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_37", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_38() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_38", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_39() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_39", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_4", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_40() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_40", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_41() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_41", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_42() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_42", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_43() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_43", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_44() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_44", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_45() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_45", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_46() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_46", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_47() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_47", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_48() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_48", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_49() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_49", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_5", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_50() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_50", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_51() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_51", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_52() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_52", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_53() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_53", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_54() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_54", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_55() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_55", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_56() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_56", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_57() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_57", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_58() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_58", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_59() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_59", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_6", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_60() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_60", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_61() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_61", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_62() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_62", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_63() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_63", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_64() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_64", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_65() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_65", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_66() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_66", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_67() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_67", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_68() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_68", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_69() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_69", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_7", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_70() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_70", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_71() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_71", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_8() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_8", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property StockIcon_9() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockIcon_9", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property swatch_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("swatch_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AddIn_DisplayName() As String
            Get
                Return ResourceManager.GetString("T_AddIn_DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AddIn_DisplayNameShort() As String
            Get
                Return ResourceManager.GetString("T_AddIn_DisplayNameShort", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Cmd_Convert() As String
            Get
                Return ResourceManager.GetString("T_AL_Cmd_Convert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Cmd_Convert_Tip() As String
            Get
                Return ResourceManager.GetString("T_AL_Cmd_Convert_Tip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Cmd_Edit() As String
            Get
                Return ResourceManager.GetString("T_AL_Cmd_Edit", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Cmd_Refresh() As String
            Get
                Return ResourceManager.GetString("T_AL_Cmd_Refresh", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Cmd_Refresh_Errors() As String
            Get
                Return ResourceManager.GetString("T_AL_Cmd_Refresh_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Cmd_Refresh_Prompt() As String
            Get
                Return ResourceManager.GetString("T_AL_Cmd_Refresh_Prompt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Cmd_Refresh_Report() As String
            Get
                Return ResourceManager.GetString("T_AL_Cmd_Refresh_Report", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Cmd_Refresh_Tip() As String
            Get
                Return ResourceManager.GetString("T_AL_Cmd_Refresh_Tip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Cmd_Refresh_Warnings() As String
            Get
                Return ResourceManager.GetString("T_AL_Cmd_Refresh_Warnings", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Cmd_Remove() As String
            Get
                Return ResourceManager.GetString("T_AL_Cmd_Remove", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Cmd_Remove_Prompt() As String
            Get
                Return ResourceManager.GetString("T_AL_Cmd_Remove_Prompt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Err_GroupDuplicate() As String
            Get
                Return ResourceManager.GetString("T_AL_Err_GroupDuplicate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Err_GroupExists() As String
            Get
                Return ResourceManager.GetString("T_AL_Err_GroupExists", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Err_GroupNameLength() As String
            Get
                Return ResourceManager.GetString("T_AL_Err_GroupNameLength", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Err_MarkerAmbiguous() As String
            Get
                Return ResourceManager.GetString("T_AL_Err_MarkerAmbiguous", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Err_MarkerDefined() As String
            Get
                Return ResourceManager.GetString("T_AL_Err_MarkerDefined", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Err_MarkerDuplicate() As String
            Get
                Return ResourceManager.GetString("T_AL_Err_MarkerDuplicate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Err_MarkerNameLength() As String
            Get
                Return ResourceManager.GetString("T_AL_Err_MarkerNameLength", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Image() As String
            Get
                Return ResourceManager.GetString("T_AL_Image", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Plural() As String
            Get
                Return ResourceManager.GetString("T_AL_Plural", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_AL_Singular() As String
            Get
                Return ResourceManager.GetString("T_AL_Singular", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_Behavior_HotListOnly() As String
            Get
                Return ResourceManager.GetString("T_Behavior_HotListOnly", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_Behavior_None() As String
            Get
                Return ResourceManager.GetString("T_Behavior_None", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_Behavior_RollupAverage() As String
            Get
                Return ResourceManager.GetString("T_Behavior_RollupAverage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_Behavior_RollupCombined() As String
            Get
                Return ResourceManager.GetString("T_Behavior_RollupCombined", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_Behavior_RollupHighest() As String
            Get
                Return ResourceManager.GetString("T_Behavior_RollupHighest", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_Behavior_RollupLowest() As String
            Get
                Return ResourceManager.GetString("T_Behavior_RollupLowest", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_Btn_Cancel() As String
            Get
                Return ResourceManager.GetString("T_Btn_Cancel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_Btn_Continue() As String
            Get
                Return ResourceManager.GetString("T_Btn_Continue", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_Btn_OK() As String
            Get
                Return ResourceManager.GetString("T_Btn_OK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_CmdActive_Image() As String
            Get
                Return ResourceManager.GetString("T_CmdActive_Image", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_CmdActive_Name() As String
            Get
                Return ResourceManager.GetString("T_CmdActive_Name", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_CmdActive_Tip() As String
            Get
                Return ResourceManager.GetString("T_CmdActive_Tip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_CmdConfigure_Image() As String
            Get
                Return ResourceManager.GetString("T_CmdConfigure_Image", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_CmdConfigure_Name() As String
            Get
                Return ResourceManager.GetString("T_CmdConfigure_Name", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_CmdConfigure_Tip() As String
            Get
                Return ResourceManager.GetString("T_CmdConfigure_Tip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_CmdEnable_Caption() As String
            Get
                Return ResourceManager.GetString("T_CmdEnable_Caption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_CmdEnable_Image() As String
            Get
                Return ResourceManager.GetString("T_CmdEnable_Image", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_CmdEnable_Tip() As String
            Get
                Return ResourceManager.GetString("T_CmdEnable_Tip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_CmdUpdate_Image() As String
            Get
                Return ResourceManager.GetString("T_CmdUpdate_Image", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_CmdUpdate_Name() As String
            Get
                Return ResourceManager.GetString("T_CmdUpdate_Name", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_CmdUpdate_Tip() As String
            Get
                Return ResourceManager.GetString("T_CmdUpdate_Tip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_CmdView1_Caption() As String
            Get
                Return ResourceManager.GetString("T_CmdView1_Caption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_CmdView1_Image() As String
            Get
                Return ResourceManager.GetString("T_CmdView1_Image", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_CmdView1_Index() As String
            Get
                Return ResourceManager.GetString("T_CmdView1_Index", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_CmdView1_Tip() As String
            Get
                Return ResourceManager.GetString("T_CmdView1_Tip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_CmdView2_Caption() As String
            Get
                Return ResourceManager.GetString("T_CmdView2_Caption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_CmdView2_Image() As String
            Get
                Return ResourceManager.GetString("T_CmdView2_Image", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_CmdView2_Tip() As String
            Get
                Return ResourceManager.GetString("T_CmdView2_Tip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmCompatibility_Body() As String
            Get
                Return ResourceManager.GetString("T_frmCompatibility_Body", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmCompatibility_Caption() As String
            Get
                Return ResourceManager.GetString("T_frmCompatibility_Caption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmCompatibity_Heading() As String
            Get
                Return ResourceManager.GetString("T_frmCompatibity_Heading", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_Btn_Cancel() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_Btn_Cancel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_Btn_Clear() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_Btn_Clear", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_Btn_Default() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_Btn_Default", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_Btn_Import() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_Btn_Import", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_Btn_Save() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_Btn_Save", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_Caption() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_Caption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_Chk_Behaviour() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_Chk_Behaviour", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_Chk_HideCompleted() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_Chk_HideCompleted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_Chk_Legends() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_Chk_Legends", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_Chk_Rollup() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_Chk_Rollup", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_Chk_SetFromIndex() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_Chk_SetFromIndex", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_Col_Behavior() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_Col_Behavior", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_Col_BehaviorExtended() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_Col_BehaviorExtended", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_Col_Mutex() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_Col_Mutex", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_Col_Type() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_Col_Type", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_GroupName() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_GroupName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_ImportPrompt() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_ImportPrompt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_Lbl_Import() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_Lbl_Import", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_OptionsHeading() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_OptionsHeading", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmConfig_QuitPrompt() As String
            Get
                Return ResourceManager.GetString("T_frmConfig_QuitPrompt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_Caption() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_Caption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_Chk_Hide() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_Chk_Hide", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_Chk_Hide_Tip() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_Chk_Hide_Tip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_Cmd_UntrackGroup() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_Cmd_UntrackGroup", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_Copy() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_Copy", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_Copy_Prompt() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_Copy_Prompt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_Copy_Tip() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_Copy_Tip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_Group_Tip() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_Group_Tip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_Icon() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_Icon", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_Indexing_Off() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_Indexing_Off", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_Indexing_On() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_Indexing_On", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_ListEmpty() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_ListEmpty", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_Marker_Tip() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_Marker_Tip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_OffLink() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_OffLink", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_OffText() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_OffText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_StaleLink() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_StaleLink", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_StaleText() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_StaleText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_Tab() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_Tab", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_Topic_Tip() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_Topic_Tip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_Topic_Tip2() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_Topic_Tip2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmHotList_Unnamed() As String
            Get
                Return ResourceManager.GetString("T_frmHotList_Unnamed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmImportMarker_Body() As String
            Get
                Return ResourceManager.GetString("T_frmImportMarker_Body", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmImportMarker_Btn_Cancel() As String
            Get
                Return ResourceManager.GetString("T_frmImportMarker_Btn_Cancel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmImportMarker_Btn_OK() As String
            Get
                Return ResourceManager.GetString("T_frmImportMarker_Btn_OK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmImportMarker_Btn_SkipGroup() As String
            Get
                Return ResourceManager.GetString("T_frmImportMarker_Btn_SkipGroup", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmImportMarker_Btn_SkipMarker() As String
            Get
                Return ResourceManager.GetString("T_frmImportMarker_Btn_SkipMarker", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmImportMarker_Caption() As String
            Get
                Return ResourceManager.GetString("T_frmImportMarker_Caption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmImportMarker_GeneralTags() As String
            Get
                Return ResourceManager.GetString("T_frmImportMarker_GeneralTags", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmImportMarker_Prompt_Category() As String
            Get
                Return ResourceManager.GetString("T_frmImportMarker_Prompt_Category", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmImportMarker_Prompt_FillColor() As String
            Get
                Return ResourceManager.GetString("T_frmImportMarker_Prompt_FillColor", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmImportMarker_Prompt_Icon() As String
            Get
                Return ResourceManager.GetString("T_frmImportMarker_Prompt_Icon", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmImportMarker_Prompt_Priority() As String
            Get
                Return ResourceManager.GetString("T_frmImportMarker_Prompt_Priority", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmImportMarker_Prompt_Progress() As String
            Get
                Return ResourceManager.GetString("T_frmImportMarker_Prompt_Progress", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmImportMarker_Prompt_Resource() As String
            Get
                Return ResourceManager.GetString("T_frmImportMarker_Prompt_Resource", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmImportMarker_Prompt_Tag() As String
            Get
                Return ResourceManager.GetString("T_frmImportMarker_Prompt_Tag", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmImportMarker_Prompt_TextColor() As String
            Get
                Return ResourceManager.GetString("T_frmImportMarker_Prompt_TextColor", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmImportMarker_ReportFail() As String
            Get
                Return ResourceManager.GetString("T_frmImportMarker_ReportFail", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmImportMarker_ReportOrphan0() As String
            Get
                Return ResourceManager.GetString("T_frmImportMarker_ReportOrphan0", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmImportMarker_ReportOrphan1() As String
            Get
                Return ResourceManager.GetString("T_frmImportMarker_ReportOrphan1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmOptions_AL_Always() As String
            Get
                Return ResourceManager.GetString("T_frmOptions_AL_Always", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmOptions_AL_Ask() As String
            Get
                Return ResourceManager.GetString("T_frmOptions_AL_Ask", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmOptions_AL_Header() As String
            Get
                Return ResourceManager.GetString("T_frmOptions_AL_Header", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmOptions_AL_Never() As String
            Get
                Return ResourceManager.GetString("T_frmOptions_AL_Never", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmOptions_Caption() As String
            Get
                Return ResourceManager.GetString("T_frmOptions_Caption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmOptions_Chk_AutoRefresh() As String
            Get
                Return ResourceManager.GetString("T_frmOptions_Chk_AutoRefresh", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmOptions_Chk_Compatibility() As String
            Get
                Return ResourceManager.GetString("T_frmOptions_Chk_Compatibility", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmOptions_Chk_Focus() As String
            Get
                Return ResourceManager.GetString("T_frmOptions_Chk_Focus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmOptions_Chk_Warning() As String
            Get
                Return ResourceManager.GetString("T_frmOptions_Chk_Warning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmOptions_FY_Header() As String
            Get
                Return ResourceManager.GetString("T_frmOptions_FY_Header", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmOptions_FY_Picklist() As String
            Get
                Return ResourceManager.GetString("T_frmOptions_FY_Picklist", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmOverwrite_Body() As String
            Get
                Return ResourceManager.GetString("T_frmOverwrite_Body", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmOverwrite_Btn_Overwrite() As String
            Get
                Return ResourceManager.GetString("T_frmOverwrite_Btn_Overwrite", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmOverwrite_Btn_OverwriteAll() As String
            Get
                Return ResourceManager.GetString("T_frmOverwrite_Btn_OverwriteAll", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmOverwrite_Caption() As String
            Get
                Return ResourceManager.GetString("T_frmOverwrite_Caption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmOverwrite_Chk_Hide() As String
            Get
                Return ResourceManager.GetString("T_frmOverwrite_Chk_Hide", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmOverwrite_Heading() As String
            Get
                Return ResourceManager.GetString("T_frmOverwrite_Heading", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_frmProgress_Body() As String
            Get
                Return ResourceManager.GetString("T_frmProgress_Body", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_MarkerType_Category() As String
            Get
                Return ResourceManager.GetString("T_MarkerType_Category", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_MarkerType_FillColor() As String
            Get
                Return ResourceManager.GetString("T_MarkerType_FillColor", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_MarkerType_Icon() As String
            Get
                Return ResourceManager.GetString("T_MarkerType_Icon", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_MarkerType_Priority() As String
            Get
                Return ResourceManager.GetString("T_MarkerType_Priority", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_MarkerType_Progress() As String
            Get
                Return ResourceManager.GetString("T_MarkerType_Progress", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_MarkerType_Resource() As String
            Get
                Return ResourceManager.GetString("T_MarkerType_Resource", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_MarkerType_Tag() As String
            Get
                Return ResourceManager.GetString("T_MarkerType_Tag", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_MarkerType_TextColor() As String
            Get
                Return ResourceManager.GetString("T_MarkerType_TextColor", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_MarkerType_Unknown() As String
            Get
                Return ResourceManager.GetString("T_MarkerType_Unknown", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_MarkerTypes8() As String
            Get
                Return ResourceManager.GetString("T_MarkerTypes8", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_MarkerTypes9() As String
            Get
                Return ResourceManager.GetString("T_MarkerTypes9", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_MMEditionEssential() As String
            Get
                Return ResourceManager.GetString("T_MMEditionEssential", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_MMEditionProfessional() As String
            Get
                Return ResourceManager.GetString("T_MMEditionProfessional", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_PUI_Err_Fail() As String
            Get
                Return ResourceManager.GetString("T_PUI_Err_Fail", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_PUI_Err_Incomplete() As String
            Get
                Return ResourceManager.GetString("T_PUI_Err_Incomplete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_TabGroup_Caption() As String
            Get
                Return ResourceManager.GetString("T_TabGroup_Caption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property T_TabGroup_Image() As String
            Get
                Return ResourceManager.GetString("T_TabGroup_Image", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskCompleteIcon_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskCompleteIcon_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskCompleteIcon_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskCompleteIcon_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskCompleteIcon_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskCompleteIcon_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskCompleteIcon_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskCompleteIcon_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskCompleteIcon_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskCompleteIcon_4", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskCompleteIcon_5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskCompleteIcon_5", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskCompleteIcon_6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskCompleteIcon_6", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskCompleteIcon_7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskCompleteIcon_7", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskCompleteIcon_8() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskCompleteIcon_8", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskPriorityIcon_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskPriorityIcon_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskPriorityIcon_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskPriorityIcon_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskPriorityIcon_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskPriorityIcon_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskPriorityIcon_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskPriorityIcon_4", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskPriorityIcon_5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskPriorityIcon_5", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskPriorityIcon_6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskPriorityIcon_6", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskPriorityIcon_7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskPriorityIcon_7", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskPriorityIcon_8() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskPriorityIcon_8", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskPriorityIcon_9() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskPriorityIcon_9", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property topic_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("topic_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Class
End Namespace
