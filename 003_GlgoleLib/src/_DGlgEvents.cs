#pragma warning disable
namespace GlgoleLib {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;


    /// <summary>
    /// Because the interface is InterfaceIsIDispatch, callers reach these methods through
    /// IDispatch::Invoke, so the DispId values, not the declaration order, decide which method
    /// runs; renumbering one breaks the mapping to the COM side. The Guid identifies the interface
    /// to COM and must stay unchanged.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [Guid("51355699-3873-11CF-BA3F-94DE505063C0")]
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DGlgEvents {
        
        /// <summary>
        /// InternalCall marks the body as supplied by the runtime rather than by managed code, and
        /// PreserveSig keeps the signature exactly as declared.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        void Input([MarshalAs(UnmanagedType.BStr)] string format, [MarshalAs(UnmanagedType.BStr)] string Origin, [MarshalAs(UnmanagedType.BStr)] string FullOrigin, [MarshalAs(UnmanagedType.BStr)] string Action, [MarshalAs(UnmanagedType.BStr)] string SubAction);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        void Select([MarshalAs(UnmanagedType.BStr)] string selected_name, short button);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        void Ready();
        
        /// <summary>
        /// Select2 takes an int where Select takes a BStr string, so the name array arrives only as
        /// a 32-bit value and no string marshaling applies to it.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        void Select2(int selected_name_array, short button);
        
        /// <summary>
        /// Trace and Trace2 share one signature of six ints yet carry separate DispIds 5 and 9, so
        /// the COM side tells them apart only by DispId.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5)]
        void Trace(int top_viewport, int viewport, int window, int message, int wParam, int lParam);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(6)]
        void Input2(int message_obj);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(7)]
        void VCallback();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(8)]
        void HCallback();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(9)]
        void Trace2(int top_viewport, int viewport, int window, int message, int wParam, int lParam);
        
        /// <summary>
        /// The last parameter is spelled reserver, and the matching delegate uses the same name, so
        /// keep the two in step if it is renamed.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(10)]
        void Alarm(int data_object, int alarm_object, [MarshalAs(UnmanagedType.BStr)] string alarm_label, [MarshalAs(UnmanagedType.BStr)] string Action, [MarshalAs(UnmanagedType.BStr)] string SubAction, int reserver);
    }
    
    /// <summary>
    /// ComVisible(false) keeps these delegate types out of what COM sees; each copies its interface
    /// method's parameters and MarshalAs attributes, so any method fitting a delegate also fits the
    /// matching interface method.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DGlgEvents_InputEventHandler([MarshalAs(UnmanagedType.BStr)] string format, [MarshalAs(UnmanagedType.BStr)] string Origin, [MarshalAs(UnmanagedType.BStr)] string FullOrigin, [MarshalAs(UnmanagedType.BStr)] string Action, [MarshalAs(UnmanagedType.BStr)] string SubAction);
    
    [ComVisible(false)]
    public delegate void _DGlgEvents_SelectEventHandler([MarshalAs(UnmanagedType.BStr)] string selected_name, short button);
    
    [ComVisible(false)]
    public delegate void _DGlgEvents_ReadyEventHandler();
    
    [ComVisible(false)]
    public delegate void _DGlgEvents_Select2EventHandler(int selected_name_array, short button);
    
    [ComVisible(false)]
    public delegate void _DGlgEvents_TraceEventHandler(int top_viewport, int viewport, int window, int message, int wParam, int lParam);
    
    [ComVisible(false)]
    public delegate void _DGlgEvents_Input2EventHandler(int message_obj);
    
    [ComVisible(false)]
    public delegate void _DGlgEvents_VCallbackEventHandler();
    
    [ComVisible(false)]
    public delegate void _DGlgEvents_HCallbackEventHandler();
    
    [ComVisible(false)]
    public delegate void _DGlgEvents_Trace2EventHandler(int top_viewport, int viewport, int window, int message, int wParam, int lParam);
    
    [ComVisible(false)]
    public delegate void _DGlgEvents_AlarmEventHandler(int data_object, int alarm_object, [MarshalAs(UnmanagedType.BStr)] string alarm_label, [MarshalAs(UnmanagedType.BStr)] string Action, [MarshalAs(UnmanagedType.BStr)] string SubAction, int reserver);
}
