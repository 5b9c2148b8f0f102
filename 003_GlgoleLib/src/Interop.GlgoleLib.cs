/*
 * Declares the managed view of a dispatch-only COM interface so .NET code can drive a COM control.
 * Through it, callers set the control's configuration properties, read and write named resources
 * and tags, and create, arrange, transform, save and render objects inside it. There is no managed
 * implementation: a caller takes a runtime-callable wrapper for the COM object and casts it to
 * this interface, and every property access or method call then becomes an IDispatch::Invoke
 * carrying that member's DispId. Objects inside the control travel as plain int values, so an int
 * returned by a loading, copying, creating or lookup call has the same type the other members take
 * as @object or container. Strings cross as BSTRs, and ref double parameters receive values
 * written back by the COM side.
 */
namespace GlgoleLib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComImport with this Guid makes the runtime treat _DGlg as an existing COM interface,
    /// identified to COM by that IID, instead of a managed type. InterfaceIsIDispatch means members
    /// are not bound by vtable position: each call is sent through IDispatch::Invoke with the
    /// member's DispId. Reordering members here is therefore harmless, while editing a DispId
    /// silently aims the call at a different member. TypeLibType only records type-library flags
    /// and does not change how calls are dispatched.
    /// </summary>
    [ComImport()]
    [Guid("51355697-3873-11CF-BA3F-94DE505063C0")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _DGlg
    {
        /// <summary>
        /// A property's getter and setter share one DispId. Reading sends DISPATCH_PROPERTYGET and
        /// assigning sends DISPATCH_PROPERTYPUT. A bool crosses as a VARIANT_BOOL, where true is -1
        /// and false is 0.
        /// </summary>
        [DispId(1)]
        bool SelectEnabled { get; set; }
        [DispId(2)]
        bool InputEnabled { get; set; }
        [DispId(3)]
        bool SupressErrors { get; set; }
        /// <summary>
        /// An int property travels as a 32-bit VT_I4. The interface puts no range on it, so any
        /// limit is enforced, if at all, by the COM object and not by this declaration.
        /// </summary>
        [DispId(4)]
        int UpdatePeriod { get; set; }
        [DispId(5)]
        bool TraceEnabled { get; set; }
        [DispId(6)]
        bool UseOpenGL { get; set; }
        [DispId(7)]
        bool UseMapURL { get; set; }
        [DispId(8)]
        bool AlarmsEnabled { get; set; }
        /// <summary>
        /// String properties cross as BSTRs. Assigning null sends a null BSTR, which COM code by
        /// convention treats like an empty string.
        /// </summary>
        [DispId(9)]
        string DrawingFile { get; set; }
        /// <summary>
        /// The H, V, DLink and SLink groups each hold five separate members with suffixes 0 to 4,
        /// not an array. Code that needs an index must choose the member by name: for example,
        /// HProperty0 is DispId 10, so HProperty3 is DispId 13.
        /// </summary>
        [DispId(10)]
        string HProperty0 { get; set; }
        [DispId(11)]
        string HProperty1 { get; set; }
        [DispId(12)]
        string HProperty2 { get; set; }
        [DispId(13)]
        string HProperty3 { get; set; }
        [DispId(14)]
        string HProperty4 { get; set; }
        [DispId(15)]
        string VProperty0 { get; set; }
        [DispId(16)]
        string VProperty1 { get; set; }
        [DispId(17)]
        string VProperty2 { get; set; }
        [DispId(18)]
        string VProperty3 { get; set; }
        [DispId(19)]
        string VProperty4 { get; set; }
        /// <summary>
        /// DLinkNameN and DLinkValueN share a suffix and sit five DispIds apart. For example,
        /// DLinkName2 is 22 and DLinkValue2 is 27.
        /// </summary>
        [DispId(20)]
        string DLinkName0 { get; set; }
        [DispId(21)]
        string DLinkName1 { get; set; }
        [DispId(22)]
        string DLinkName2 { get; set; }
        [DispId(23)]
        string DLinkName3 { get; set; }
        [DispId(24)]
        string DLinkName4 { get; set; }
        /// <summary>
        /// DLinkValue members are doubles (VT_R8), while the SLinkValue members below are strings.
        /// Assigning the wrong kind is therefore caught at compile time, not coerced at run time.
        /// </summary>
        [DispId(25)]
        double DLinkValue0 { get; set; }
        [DispId(26)]
        double DLinkValue1 { get; set; }
        [DispId(27)]
        double DLinkValue2 { get; set; }
        [DispId(28)]
        double DLinkValue3 { get; set; }
        [DispId(29)]
        double DLinkValue4 { get; set; }
        /// <summary>
        /// Same five-slot layout as above: SLinkName0 to SLinkName4 are DispIds 30 to 34, and
        /// SLinkValue0 to SLinkValue4 are 35 to 39.
        /// </summary>
        [DispId(30)]
        string SLinkName0 { get; set; }
        [DispId(31)]
        string SLinkName1 { get; set; }
        [DispId(32)]
        string SLinkName2 { get; set; }
        [DispId(33)]
        string SLinkName3 { get; set; }
        [DispId(34)]
        string SLinkName4 { get; set; }
        [DispId(35)]
        string SLinkValue0 { get; set; }
        [DispId(36)]
        string SLinkValue1 { get; set; }
        [DispId(37)]
        string SLinkValue2 { get; set; }
        [DispId(38)]
        string SLinkValue3 { get; set; }
        [DispId(39)]
        string SLinkValue4 { get; set; }
        /// <summary>
        /// Unlike the five-slot groups, there is a single GLinkName with three separate double
        /// properties for X, Y and Z. Writing a full triple therefore takes three Invoke calls, one
        /// per component, and the COM side sees the components change one at a time.
        /// </summary>
        [DispId(40)]
        string GLinkName { get; set; }
        [DispId(41)]
        double GLinkValueX { get; set; }
        [DispId(42)]
        double GLinkValueY { get; set; }
        [DispId(43)]
        double GLinkValueZ { get; set; }
        /// <summary>
        /// The last string properties fill DispIds 44 to 48. The methods continue the same sequence
        /// from 49 up to 0xcb with no gaps; the mix of hex and decimal literals is only notation,
        /// so 0x31 is 49, 50 follows, and 0x3b (59) is followed by 60.
        /// </summary>
        [DispId(44)]
        string PrintFile { get; set; }
        [DispId(45)]
        string DrawingImageFile { get; set; }
        [DispId(46)]
        string DrawingURL { get; set; }
        [DispId(47)]
        string DataURL { get; set; }
        [DispId(48)]
        string SetupDataURL { get; set; }
        /// <summary>
        /// PreserveSig together with InternalCall marks the method as runtime-implemented, with its
        /// signature kept exactly as written. The double result is whatever the object returns from
        /// Invoke. An error the object reports through Invoke surfaces as an exception such as
        /// COMException, not as a null or sentinel value on the managed side.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x31)]
        double GetDResource([MarshalAs(UnmanagedType.BStr)] string resource_name);
        /// <summary>
        /// The return attribute makes the runtime turn the returned BSTR into a managed string and
        /// release the BSTR, so the caller frees nothing. A null BSTR comes back as null.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(50)]
        string GetSResource([MarshalAs(UnmanagedType.BStr)] string resource_name);
        /// <summary>
        /// GetXResource, GetYResource and GetZResource each return a single component, so reading a
        /// full point this way costs three round trips. GetGResource near the end returns all three
        /// at once through ref parameters.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x33)]
        double GetXResource([MarshalAs(UnmanagedType.BStr)] string resource_name);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x34)]
        double GetYResource([MarshalAs(UnmanagedType.BStr)] string resource_name);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x35)]
        double GetZResource([MarshalAs(UnmanagedType.BStr)] string resource_name);
        /// <summary>
        /// A void dispatch member hands back nothing to check. A failure the object reports can
        /// reach the caller only as an exception.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x36)]
        void Update();
        /// <summary>
        /// Invoke arguments are positional, in declared order. The four doubles x, y, width and
        /// height can be swapped without any compile error, and the object would then receive the
        /// wrong values. Portrait and stretch go as VARIANT_BOOLs.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x37)]
        bool Print([MarshalAs(UnmanagedType.BStr)] string filename, double x, double y, double width, double height, bool portrait, bool stretch);
        /// <summary>
        /// The Set methods return a bool. That result is the only success signal the signature
        /// offers, so a caller that ignores it cannot tell from here whether the value was stored.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x38)]
        bool SetDResource([MarshalAs(UnmanagedType.BStr)] string resource_name, double dvalue);
        [DispId(0x39)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetSResource([MarshalAs(UnmanagedType.BStr)] string resource_name, [MarshalAs(UnmanagedType.BStr)] string svalue);
        /// <summary>
        /// Sends all three doubles in one call. By contrast, the GLinkValueX/Y/Z properties need
        /// one Invoke per component.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x3a)]
        bool SetGResource([MarshalAs(UnmanagedType.BStr)] string resource_name, double dvalue1, double dvalue2, double dvalue3);
        [DispId(0x3b)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetViewportExt();
        [DispId(60)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetViewportExt(int viewport);
        [DispId(0x3d)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int LoadWidgetFromFileExt([MarshalAs(UnmanagedType.BStr)] string filename);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x3e)]
        int LoadWidgetFromObjectExt(int @object);
        /// <summary>
        /// SetupHierarchyExt and ResetHierarchyExt take the same handle. The signatures enforce no
        /// pairing or order between them, so any sequence the object needs must be kept by the
        /// caller.
        /// </summary>
        [DispId(0x3f)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetupHierarchyExt(int @object);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x40)]
        void ResetHierarchyExt(int @object);
        /// <summary>
        /// clone_type is a plain int with no enum on this interface. Callers pass the raw number,
        /// and an unsuitable value is detected, if at all, only by the COM object.
        /// </summary>
        [DispId(0x41)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int CopyObjectExt(int @object);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x42)]
        int CloneObjectExt(int @object, int clone_type);
        /// <summary>
        /// ReferenceObjectExt returns an int and DropObjectExt takes one. Because these handles are
        /// plain ints, nothing on the managed side tracks them, and the garbage collector will
        /// never call DropObjectExt on anyone's behalf.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x43)]
        int ReferenceObjectExt(int @object);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x44)]
        void DropObjectExt(int @object);
        /// <summary>
        /// The filename is handed over unchanged as a BSTR. No path resolution or validation
        /// happens on the managed side.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x45)]
        int LoadObjectExt([MarshalAs(UnmanagedType.BStr)] string filename);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(70)]
        bool SaveObjectExt(int @object, [MarshalAs(UnmanagedType.BStr)] string filename);
        /// <summary>
        /// access_type and position_modifier are raw ints. DeleteObjectExt has the same four-int
        /// layout as AddObjectExt, but takes an int named reserved in the slot where AddObjectExt
        /// takes the object.
        /// </summary>
        [DispId(0x47)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool AddObjectExt(int container, int @object, int access_type, int position_modifier);
        [DispId(0x48)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool DeleteObjectExt(int container, int reserved, int access_type, int position_modifier);
        /// <summary>
        /// FindObjectExt returns an int handle. search_type and reserved are raw ints with no enum
        /// here, and every argument is sent on every call.
        /// </summary>
        [DispId(0x49)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int FindObjectExt(int container, int @object, int search_type, int reserved);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x4a)]
        int FindNamedObjectExt(int container, [MarshalAs(UnmanagedType.BStr)] string name);
        /// <summary>
        /// SetStartExt, IterateExt and GetSizeExt take only the container, with no iterator value
        /// passed or returned. Any iteration position must therefore live inside the COM object, so
        /// two interleaved loops over one container through this interface share whatever position
        /// the object keeps.
        /// </summary>
        [DispId(0x4b)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetStartExt(int container);
        [DispId(0x4c)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int IterateExt(int container);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x4d)]
        int GetSizeExt(int container);
        /// <summary>
        /// The transform is passed as an int handle, the same type as the object handles. A matrix
        /// result such as GetDrawingMatrixExt's can be given here without conversion.
        /// </summary>
        [DispId(0x4e)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetXformExt(int @object, int xform);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x4f)]
        int GetResourceObjectExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        /// <summary>
        /// ConstrainObjectExt links two handles, while UnconstrainObjectExt takes only one. Undoing
        /// a link therefore names just the object it was applied to.
        /// </summary>
        [DispId(80)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool ConstrainObjectExt(int from_object, int to_object);
        [DispId(0x51)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool UnconstrainObjectExt(int @object);
        /// <summary>
        /// SuspendObjectExt returns an int, and ReleaseObjectExt takes that kind of int as
        /// suspend_info alongside the object. The caller must keep the first result until the
        /// matching release call.
        /// </summary>
        [DispId(0x52)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int SuspendObjectExt(int @object);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x53)]
        void ReleaseObjectExt(int @object, int suspend_info);
        /// <summary>
        /// GetParentExt returns a single int handle. GetNumParentsExt further down returns a count,
        /// which is the way to learn whether more than one parent exists.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x54)]
        int GetParentExt(int @object);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x55)]
        void InverseExt(int container);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x56)]
        double GetDResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x57)]
        string GetSResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        [DispId(0x58)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        double GetXResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        [DispId(0x59)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        double GetYResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        [DispId(0x5a)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        double GetZResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x5b)]
        bool SetDResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, double dvalue);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x5c)]
        bool SetSResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, [MarshalAs(UnmanagedType.BStr)] string svalue);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x5d)]
        bool SetGResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, double dvalue1, double dvalue2, double dvalue3);
        /// <summary>
        /// UpdateExt takes the handle of the object to refresh, whereas Update takes none.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x5e)]
        void UpdateExt(int @object);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x5f)]
        bool PrintExt(int @object, [MarshalAs(UnmanagedType.BStr)] string filename, double x, double y, double width, double height, bool portrait, bool stretch);
        /// <summary>
        /// type and data1 to data4 are untyped ints, and all of them are sent on every call. Slots
        /// a given call does not need still require a value, such as 0.
        /// </summary>
        [DispId(0x60)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int CreateObjectExt(int type, [MarshalAs(UnmanagedType.BStr)] string name, int data1, int data2, int data3, int data4);
        /// <summary>
        /// ovalue is an int object handle, not a number stored into the resource. It has the same
        /// type as the results of LoadObjectExt or CopyObjectExt.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x61)]
        bool SetResourceFromObjectExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, int ovalue);
        /// <summary>
        /// The format string and the double are sent together. Any conversion of the double into
        /// the string resource happens on the COM side.
        /// </summary>
        [DispId(0x62)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetSResourceFromDExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, [MarshalAs(UnmanagedType.BStr)] string format, double dvalue);
        /// <summary>
        /// Returns a BSTR that the runtime converts to a managed string and frees. The
        /// resource_index is a plain int with no range stated here.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x63)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string CreateIndexedName([MarshalAs(UnmanagedType.BStr)] string template_name, int resource_index);
        [DispId(0x64)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetSResourceFromD([MarshalAs(UnmanagedType.BStr)] string resource_name, [MarshalAs(UnmanagedType.BStr)] string format, double dvalue);
        /// <summary>
        /// Returns a count as an int, unlike GetParentExt, which returns a handle.
        /// </summary>
        [DispId(0x65)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetNumParentsExt(int @object);
        /// <summary>
        /// IsDemoExt takes no object despite its Ext suffix, just like IsDemo and IsDemoInt. The
        /// suffix alone does not reliably signal an extra handle parameter.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x66)]
        bool IsDemoExt();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x67)]
        bool IsDemo();
        /// <summary>
        /// AddObjectToTopExt, AddObjectToBottomExt and AddObjectAtExt differ only in where the
        /// object is placed. All three return bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x68)]
        bool AddObjectToTopExt(int container, int @object);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x69)]
        bool AddObjectToBottomExt(int container, int @object);
        /// <summary>
        /// index is a plain int. The interface states no bounds, so an index past the end is
        /// caught, if at all, by the COM object.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x6a)]
        bool AddObjectAtExt(int container, int @object, int index);
        /// <summary>
        /// The delete variants take only the container, or the container plus an index or handle.
        /// None of them returns the removed object, so a caller that still needs it must fetch it
        /// first with GetElementExt.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x6b)]
        bool DeleteTopObjectExt(int container);
        [DispId(0x6c)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool DeleteBottomObjectExt(int container);
        [DispId(0x6d)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool DeleteObjectAtExt(int container, int index);
        [DispId(110)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool DeleteThisObjectExt(int container, int @object);
        /// <summary>
        /// ContainsObjectExt returns a bool, whereas GetIndexExt below returns the position as an
        /// int.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x6f)]
        bool ContainsObjectExt(int container, int @object);
        /// <summary>
        /// GetElementExt and GetIndexExt convert in opposite directions between an int position and
        /// an int handle. Both are plain ints, so the compiler cannot catch one passed where the
        /// other is expected.
        /// </summary>
        [DispId(0x70)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetElementExt(int container, int index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x71)]
        int GetNamedObjectExt(int container, [MarshalAs(UnmanagedType.BStr)] string name);
        [DispId(0x72)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetIndexExt(int container, int @object);
        /// <summary>
        /// old_index and new_index are both plain ints, so passing them in the wrong order compiles
        /// and moves the wrong element.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x73)]
        bool ReorderElementExt(int container, int old_index, int new_index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x74)]
        bool SetResourceObjectExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, int ovalue);
        /// <summary>
        /// GetSelectionName and GetSelectionButton take no arguments. Whatever they report comes
        /// from state held inside the COM object.
        /// </summary>
        [DispId(0x75)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetSelectionName();
        /// <summary>
        /// Returns a short (VT_I2), not an int. Assigning it to an int widens it implicitly in C#.
        /// </summary>
        [DispId(0x76)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        short GetSelectionButton();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x77)]
        int CreateResourceListExt(int @object, bool list_named_res, bool list_def_attr, bool list_aliases);
        /// <summary>
        /// Returns an int, unlike the D, S and G getters, which return double, string or ref
        /// triples.
        /// </summary>
        [DispId(120)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetLResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        /// <summary>
        /// xform and parent are int handles, and coord_type is a raw int. All four parameters share
        /// the int type, so only their position tells them apart.
        /// </summary>
        [DispId(0x79)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool TransformObjectExt(int @object, int xform, int coord_type, int parent);
        /// <summary>
        /// Returns an int handle, and type is a raw int.
        /// </summary>
        [DispId(0x7a)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int CreatePointArrayExt(int @object, int type);
        /// <summary>
        /// GetMessageObject and GetSelectionObject take no arguments and return int handles. Like
        /// GetSelectionName, they read state held by the COM object.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x7b)]
        int GetMessageObject();
        [DispId(0x7c)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetSelectionObject();
        /// <summary>
        /// type is a short here, so passing an int variable needs an explicit cast. value is a
        /// double.
        /// </summary>
        [DispId(0x7d)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetZoom(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, short type, double value);
        /// <summary>
        /// MoveObjectByExt takes one x, y, z triple, while MoveObjectExt takes two, a start and an
        /// end. coord_type is a raw int in both.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x7e)]
        bool MoveObjectByExt(int @object, int coord_type, double x, double y, double z);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x7f)]
        bool MoveObjectExt(int @object, int coord_type, double start_x, double start_y, double start_z, double end_x, double end_y, double end_z);
        /// <summary>
        /// ScaleObjectExt and RotateObjectExt share the same layout: a center triple, the
        /// around_box_center bool, then three per-axis doubles. Because arguments are positional,
        /// swapping the center and the per-axis values compiles but sends them to the wrong
        /// parameters.
        /// </summary>
        [DispId(0x80)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool ScaleObjectExt(int @object, int coord_type, double center_x, double center_y, double center_z, bool around_box_center, double x_scale, double y_scale, double z_scale);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x81)]
        bool RotateObjectExt(int @object, int coord_type, double center_x, double center_y, double center_z, bool around_box_center, double x_angle, double y_angle, double z_angle);
        /// <summary>
        /// anchoring is a raw int between coord_type and the x, y, z doubles, so all three ints
        /// lead the call before the coordinates.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(130)]
        bool PositionObjectExt(int @object, int coord_type, int anchoring, double x, double y, double z);
        /// <summary>
        /// Takes two corner triples followed by keep_ratio as the last argument. That makes nine
        /// values in a row, and only their order distinguishes the coordinates.
        /// </summary>
        [DispId(0x83)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool FitObjectExt(int @object, int coord_type, double x1, double y1, double z1, double x2, double y2, double z2, bool keep_ratio);
        /// <summary>
        /// Ref doubles cross as VT_BYREF|VT_R8, and the object writes its results into them. C#
        /// requires these variables to be definitely assigned before the call, so initialise them,
        /// for example to 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x84)]
        bool ScreenToWorldExt(int @object, bool inside_vp, double screen_x, double screen_y, double screen_z, ref double world_x, ref double world_y, ref double world_z);
        /// <summary>
        /// Reverse direction of ScreenToWorldExt: the world triple goes in by value and the screen
        /// triple comes back through ref variables.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x85)]
        bool WorldToScreenExt(int @object, int inside_vp, double world_x, double world_y, double world_z, ref double screen_x, ref double screen_y, ref double screen_z);
        /// <summary>
        /// All six coordinates are ref outputs, passed as x1, y1, z1 and then x2, y2, z2. The
        /// caller must supply six assigned variables.
        /// </summary>
        [DispId(0x86)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool GetBoxExt(int @object, ref double x1, ref double y1, ref double z1, ref double x2, ref double y2, ref double z2);
        /// <summary>
        /// GetDrawingMatrixExt and CreateInversedMatrixExt return int handles of the same type
        /// TransformPointExt takes as matrix. Their result can be passed straight into it.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x87)]
        int GetDrawingMatrixExt(int @object);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x88)]
        int CreateInversedMatrixExt(int @object);
        /// <summary>
        /// CreateSelectionNamesExt and CreateSelectionExt take identical arguments, two viewport
        /// handles and a rectangle as x1, y1, x2, y2, and both return an int handle.
        /// </summary>
        [DispId(0x89)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int CreateSelectionNamesExt(int top_vp, int selected_vp, double x1, double y1, double x2, double y2);
        [DispId(0x8a)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int CreateSelectionExt(int top_vp, int selected_vp, double x1, double y1, double x2, double y2);
        /// <summary>
        /// The bool chooses the direction of conversion. The input triple is x1, y1, z1 and the
        /// result is written into x2, y2, z2, so the input is left untouched.
        /// </summary>
        [DispId(0x8b)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool GISConvert(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, int coord_type, bool coord_to_lat_lon, double x1, double y1, double z1, ref double x2, ref double y2, ref double z2);
        /// <summary>
        /// Being void, TransformPointExt gives no success flag. Its only output is the three ref
        /// values.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(140)]
        void TransformPointExt(int matrix, double x1, double y1, double z1, ref double x2, ref double y2, ref double z2);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x8d)]
        bool SaveImage(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, [MarshalAs(UnmanagedType.BStr)] string filename, int format);
        /// <summary>
        /// bitmap goes in as an int and an int comes back. Both have the same type as the handles
        /// elsewhere.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x8e)]
        int GenerateImage(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, int bitmap);
        [DispId(0x8f)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetGISZoom(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, int gis_object, [MarshalAs(UnmanagedType.BStr)] string gis_name);
        /// <summary>
        /// HasResourceObject returns bool, so it can check that a name exists before the typed
        /// getters are called on it.
        /// </summary>
        [DispId(0x90)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool HasResourceObject(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        /// <summary>
        /// The separators are ints, not chars. A char argument converts to int implicitly, so '\t'
        /// is sent as 9. The int result is returned unchanged from the object.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x91)]
        int ExportStrings(int @object, [MarshalAs(UnmanagedType.BStr)] string filename, int separator1, int separator2);
        /// <summary>
        /// SendMessage carries four int parameters. SendMessageStr further down differs only in
        /// taking a string as its first parameter.
        /// </summary>
        [DispId(0x92)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int SendMessage(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, [MarshalAs(UnmanagedType.BStr)] string message, int param1, int param2, int param3, int param4);
        /// <summary>
        /// verbose is an int rather than a bool, so true cannot be passed directly and a number is
        /// needed.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x93)]
        int ImportStrings(int @object, [MarshalAs(UnmanagedType.BStr)] string filename, int verbose);
        /// <summary>
        /// pos_index and new_object are both ints, so swapping them compiles and stores the wrong
        /// value.
        /// </summary>
        [DispId(0x94)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetElementExt(int container, int pos_index, int new_object);
        /// <summary>
        /// ChangeObject is void, so nothing reports whether the named resource existed.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x95)]
        void ChangeObject(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name);
        /// <summary>
        /// unique_tags is sent as a VARIANT_BOOL. The int result is a handle.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(150)]
        int CreateTagList(int @object, bool unique_tags);
        [DispId(0x97)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        double GetDTag([MarshalAs(UnmanagedType.BStr)] string tag_name);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x98)]
        double GetDTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name);
        [DispId(0x99)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        string GetSTag([MarshalAs(UnmanagedType.BStr)] string tag_name);
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x9a)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        string GetSTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x9b)]
        double GetXTag([MarshalAs(UnmanagedType.BStr)] string tag_name);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x9c)]
        double GetXTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name);
        [DispId(0x9d)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        double GetYTag([MarshalAs(UnmanagedType.BStr)] string tag_name);
        [DispId(0x9e)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        double GetYTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name);
        [DispId(0x9f)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        double GetZTag([MarshalAs(UnmanagedType.BStr)] string tag_name);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(160)]
        double GetZTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name);
        /// <summary>
        /// Every Set...Tag call, and every Set...IfExt call below, takes a trailing if_changed
        /// bool. The plain SetDResource family has no such parameter.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0xa1)]
        bool SetDTag([MarshalAs(UnmanagedType.BStr)] string tag_name, double dvalue, bool if_changed);
        [DispId(0xa2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetDTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name, double dvalue, bool if_changed);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0xa3)]
        bool SetSTag([MarshalAs(UnmanagedType.BStr)] string tag_name, [MarshalAs(UnmanagedType.BStr)] string svalue, bool if_changed);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0xa4)]
        bool SetSTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name, [MarshalAs(UnmanagedType.BStr)] string svalue, bool if_changed);
        /// <summary>
        /// SetGTag and SetGTagExt take three doubles followed by if_changed, so the bool is the
        /// last argument.
        /// </summary>
        [DispId(0xa5)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetGTag([MarshalAs(UnmanagedType.BStr)] string tag_name, double dvalue1, double dvalue2, double dvalue3, bool if_changed);
        [DispId(0xa6)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetGTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name, double dvalue1, double dvalue2, double dvalue3, bool if_changed);
        /// <summary>
        /// The IfExt setters repeat the argument lists of their Ext counterparts and add if_changed
        /// at the end.
        /// </summary>
        [DispId(0xa7)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetDResourceIfExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, double dvalue, bool if_changed);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0xa8)]
        bool SetSResourceIfExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, [MarshalAs(UnmanagedType.BStr)] string svalue, bool if_changed);
        [DispId(0xa9)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetGResourceIfExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, double dvalue1, double dvalue2, double dvalue3, bool if_changed);
        [DispId(170)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetResourceFromObjectIfExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, int ovalue, bool if_changed);
        [DispId(0xab)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetSResourceFromDIfExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, [MarshalAs(UnmanagedType.BStr)] string format, double dvalue, bool if_changed);
        [DispId(0xac)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetStringIndexExt(int container, [MarshalAs(UnmanagedType.BStr)] string @string);
        /// <summary>
        /// gap is a double here, while SaveImageCustom and GenerateImageCustom take gap as an int.
        /// </summary>
        [DispId(0xad)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool LayoutObjectsExt(int @object, int sel_elem, int type, double gap, bool use_box, bool process_subobjects);
        /// <summary>
        /// x, y, width, height and gap are ints here, unlike Print's double coordinates. Fractional
        /// values must be converted before the call.
        /// </summary>
        [DispId(0xae)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SaveImageCustom(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, [MarshalAs(UnmanagedType.BStr)] string filename, int format, int x, int y, int width, int height, int gap);
        /// <summary>
        /// Major and minor come from two separate calls, and each returns a plain int that the
        /// caller has to combine.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0xaf)]
        int GetGlgMajorVersion();
        [DispId(0xb0)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetGlgMinorVersion();
        /// <summary>
        /// Same extra int geometry as SaveImageCustom, but it returns an int instead of writing a
        /// file.
        /// </summary>
        [DispId(0xb1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GenerateImageCustom(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, int bitmap, int x, int y, int width, int height, int gap);
        /// <summary>
        /// selection_type and button are raw ints appended to the CreateSelectionExt argument
        /// layout.
        /// </summary>
        [DispId(0xb2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int CreateSelectionMessage(int top_vp, int selected_vp, double x1, double y1, double x2, double y2, int selection_type, int button);
        /// <summary>
        /// GetStringID returns an int that FreeStringID takes back. No managed object owns the id,
        /// so it is handed back only by an explicit FreeStringID call.
        /// </summary>
        [DispId(0xb3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetStringID([MarshalAs(UnmanagedType.BStr)] string @string);
        [DispId(180)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void FreeStringID(int string_id);
        /// <summary>
        /// param1 is a string here, while the remaining three parameters stay ints as in
        /// SendMessage.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0xb5)]
        int SendMessageStr(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, [MarshalAs(UnmanagedType.BStr)] string message, [MarshalAs(UnmanagedType.BStr)] string param1, int param2, int param3, int param4);
        /// <summary>
        /// Returns the element as a BSTR converted to a managed string, in contrast to
        /// GetElementExt, which returns an int handle.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0xb6)]
        string GetElementAsString(int container, int index);
        /// <summary>
        /// ExportTags and ImportTags have the same parameter layout as ExportStrings and
        /// ImportStrings, including int separators and an int verbose.
        /// </summary>
        [DispId(0xb7)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int ExportTags(int @object, [MarshalAs(UnmanagedType.BStr)] string filename, int separator1, int separator2);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0xb8)]
        int ImportTags(int @object, [MarshalAs(UnmanagedType.BStr)] string filename, int verbose);
        /// <summary>
        /// HasTagSource and HasTagName differ only in which string they look up, and both return
        /// bool.
        /// </summary>
        [DispId(0xb9)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool HasTagSource(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_source);
        [DispId(0xba)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool HasTagName(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0xbb)]
        void UpdateGlg();
        /// <summary>
        /// Both arguments are int handles, so the compiler cannot catch them passed in the wrong
        /// order.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0xbc)]
        void SetBrowserObject(int browser, int @object);
        /// <summary>
        /// tag_type_mask is a short. In C#, | on two shorts yields int, so a combined mask needs a
        /// cast back, as in (short)(a | b).
        /// </summary>
        [DispId(0xbd)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetTagObjectExt(int @object, [MarshalAs(UnmanagedType.BStr)] string search_string, bool by_name, bool unique_tags, bool single_tag, short tag_type_mask);
        [DispId(190)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool HasTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name, short tag_type_mask);
        /// <summary>
        /// Takes the same short mask type as HasTagExt, so the same cast rule applies.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0xbf)]
        int QueryTagsExt(int @object, short tag_type_mask);
        /// <summary>
        /// CreateAlarmList returns an int handle. GetAlarmObjectExt also takes a reserved int that
        /// must be supplied on every call.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0xc0)]
        int CreateAlarmList(int @object);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0xc1)]
        int GetAlarmObjectExt(int @object, [MarshalAs(UnmanagedType.BStr)] string alarm_label, bool single_alarm, int reserved);
        /// <summary>
        /// SetEditMode and SetTraceViewport both take a viewport handle and a resource name. Only
        /// SetEditMode returns a success flag.
        /// </summary>
        [DispId(0xc2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetEditMode(int viewport, [MarshalAs(UnmanagedType.BStr)] string res_name, bool edit_mode);
        [DispId(0xc3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetTraceViewport(int viewport, [MarshalAs(UnmanagedType.BStr)] string res_name);
        /// <summary>
        /// With only one ref triple, the caller's x, y, z are both what the object receives and
        /// where any result is written. Keep a copy if the original point is still needed.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0xc4)]
        void TranslatePointOriginExt(int from_viewport, int to_viewport, ref double x, ref double y, ref double z);
        /// <summary>
        /// Fills all three components in one call, instead of the three GetXResource, GetYResource
        /// and GetZResource calls. The three ref variables must be assigned first.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0xc5)]
        void GetGResource([MarshalAs(UnmanagedType.BStr)] string res_name, ref double x, ref double y, ref double z);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0xc6)]
        void GetGResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, ref double x, ref double y, ref double z);
        /// <summary>
        /// The tag name parameter is called res_name here, but it takes the same string as the
        /// tag_name parameters of the other tag getters.
        /// </summary>
        [DispId(0xc7)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void GetGTag([MarshalAs(UnmanagedType.BStr)] string res_name, ref double x, ref double y, ref double z);
        [DispId(200)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void GetGTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, ref double x, ref double y, ref double z);
        /// <summary>
        /// The argument order is lon before lat. The result comes back in the ref elevation, and
        /// the bool reports success.
        /// </summary>
        [DispId(0xc9)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool GISGetElevation(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, [MarshalAs(UnmanagedType.BStr)] string layer_name, double lon, double lat, ref double elevation);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0xca)]
        int GISGetDataset(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name);
        /// <summary>
        /// IsDemoInt also takes no arguments and returns bool, like IsDemo and IsDemoExt.
        /// </summary>
        [DispId(0xcb)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool IsDemoInt();
        /// <summary>
        /// -552 is DISPID_ABOUTBOX from the OLE controls standard and is the only negative DispId
        /// here. Hosts invoke it by that fixed number, outside the 1 to 0xcb sequence.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(-552)]
        void AboutBox();
    }
}
