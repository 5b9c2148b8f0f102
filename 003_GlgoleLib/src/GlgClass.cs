/*
 * Binds the COM class behind the Glg interface. Creating a GlgClass with new makes the runtime
 * call CoCreateInstance with the GUID below as the CLSID and wrap the resulting object. Every
 * member is extern, so the runtime supplies each call. The methods at DispIds 49 to 203 repeat
 * Glg's members one for one, and the class adds 48 properties at DispIds 1 to 48 plus AboutBox at
 * -552. The wrapped object can be cast to _DGlg, Glg or _DGlgEvents_Event, and int values returned
 * by one method go back into others as object, container or matrix arguments.
 */
namespace GlgoleLib {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    /// <summary>
    /// ClassInterfaceType.None means the runtime creates no class interface for this type, so COM
    /// code reaches it only through the interfaces it lists. The ComSourceInterfaces string names
    /// event source interfaces by full name, each ended by a null character with an extra null
    /// closing the list. Here it names one, GlgoleLib._DGlgEvents.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("51355695-3873-11CF-BA3F-94DE505063C0")]
    [ComSourceInterfaces("GlgoleLib._DGlgEvents\0\0")]
    [ComImport()]
    public class GlgClass : _DGlg, Glg, _DGlgEvents_Event {
        
        /// <summary>
        /// DispIds 1 to 48 belong to properties declared only on this class, since Glg starts at
        /// 49. Code that holds the object as Glg cannot reach them and needs a GlgClass reference.
        /// </summary>
        [DispId(1)]
        public virtual extern bool SelectEnabled { get; set; }
        
        /// <summary>
        /// SelectEnabled, InputEnabled, SupressErrors, TraceEnabled, UseOpenGL, UseMapURL and
        /// AlarmsEnabled are the seven bool properties, at DispIds 1 to 3 and 5 to 8.
        /// </summary>
        [DispId(2)]
        public virtual extern bool InputEnabled { get; set; }
        
        [DispId(3)]
        public virtual extern bool SupressErrors { get; set; }
        
        /// <summary>
        /// UpdatePeriod is the only int property. Every other property is a bool, a string or a
        /// double.
        /// </summary>
        [DispId(4)]
        public virtual extern int UpdatePeriod { get; set; }
        
        [DispId(5)]
        public virtual extern bool TraceEnabled { get; set; }
        
        [DispId(6)]
        public virtual extern bool UseOpenGL { get; set; }
        
        [DispId(7)]
        public virtual extern bool UseMapURL { get; set; }
        
        [DispId(8)]
        public virtual extern bool AlarmsEnabled { get; set; }
        
        /// <summary>
        /// The string properties carry no MarshalAs attribute. Strings on COM members default to
        /// BSTR, the same form the methods below request explicitly.
        /// </summary>
        [DispId(9)]
        public virtual extern string DrawingFile { get; set; }
        
        /// <summary>
        /// HProperty0 to HProperty4 take DispIds 10 to 14 and VProperty0 to VProperty4 take 15 to
        /// 19. Suffix n therefore maps to DispId 10 + n for the first group and 15 + n for the
        /// second; VProperty3, for example, is 18.
        /// </summary>
        [DispId(10)]
        public virtual extern string HProperty0 { get; set; }
        
        [DispId(11)]
        public virtual extern string HProperty1 { get; set; }
        
        [DispId(12)]
        public virtual extern string HProperty2 { get; set; }
        
        [DispId(13)]
        public virtual extern string HProperty3 { get; set; }
        
        [DispId(14)]
        public virtual extern string HProperty4 { get; set; }
        
        [DispId(15)]
        public virtual extern string VProperty0 { get; set; }
        
        [DispId(16)]
        public virtual extern string VProperty1 { get; set; }
        
        [DispId(17)]
        public virtual extern string VProperty2 { get; set; }
        
        [DispId(18)]
        public virtual extern string VProperty3 { get; set; }
        
        [DispId(19)]
        public virtual extern string VProperty4 { get; set; }
        
        /// <summary>
        /// DLinkName0 to DLinkName4 sit at DispIds 20 to 24 and DLinkValue0 to DLinkValue4 at 25 to
        /// 29. Suffix n pairs DispId 20 + n with 25 + n, so DLinkName2 at 22 goes with DLinkValue2
        /// at 27. The names are strings and the values are doubles.
        /// </summary>
        [DispId(20)]
        public virtual extern string DLinkName0 { get; set; }
        
        [DispId(21)]
        public virtual extern string DLinkName1 { get; set; }
        
        [DispId(22)]
        public virtual extern string DLinkName2 { get; set; }
        
        [DispId(23)]
        public virtual extern string DLinkName3 { get; set; }
        
        [DispId(24)]
        public virtual extern string DLinkName4 { get; set; }
        
        /// <summary>
        /// The five DLinkValue properties are the only numbered doubles. Reading one through its
        /// DispId yields a double with no conversion from string.
        /// </summary>
        [DispId(25)]
        public virtual extern double DLinkValue0 { get; set; }
        
        [DispId(26)]
        public virtual extern double DLinkValue1 { get; set; }
        
        [DispId(27)]
        public virtual extern double DLinkValue2 { get; set; }
        
        [DispId(28)]
        public virtual extern double DLinkValue3 { get; set; }
        
        [DispId(29)]
        public virtual extern double DLinkValue4 { get; set; }
        
        /// <summary>
        /// SLinkName0 to SLinkName4 use DispIds 30 to 34 and SLinkValue0 to SLinkValue4 use 35 to
        /// 39, the same five-apart layout as the DLink group. Here both halves are strings, so
        /// SLinkValue1 at 36 goes with SLinkName1 at 31.
        /// </summary>
        [DispId(30)]
        public virtual extern string SLinkName0 { get; set; }
        
        [DispId(31)]
        public virtual extern string SLinkName1 { get; set; }
        
        [DispId(32)]
        public virtual extern string SLinkName2 { get; set; }
        
        [DispId(33)]
        public virtual extern string SLinkName3 { get; set; }
        
        [DispId(34)]
        public virtual extern string SLinkName4 { get; set; }
        
        [DispId(35)]
        public virtual extern string SLinkValue0 { get; set; }
        
        [DispId(36)]
        public virtual extern string SLinkValue1 { get; set; }
        
        [DispId(37)]
        public virtual extern string SLinkValue2 { get; set; }
        
        [DispId(38)]
        public virtual extern string SLinkValue3 { get; set; }
        
        [DispId(39)]
        public virtual extern string SLinkValue4 { get; set; }
        
        /// <summary>
        /// GLinkName is a single string at DispId 40, and it has no numbered siblings.
        /// </summary>
        [DispId(40)]
        public virtual extern string GLinkName { get; set; }
        
        /// <summary>
        /// GLinkValueX, GLinkValueY and GLinkValueZ at DispIds 41 to 43 are three doubles, the same
        /// shape SetGResource takes in one call.
        /// </summary>
        [DispId(41)]
        public virtual extern double GLinkValueX { get; set; }
        
        [DispId(42)]
        public virtual extern double GLinkValueY { get; set; }
        
        [DispId(43)]
        public virtual extern double GLinkValueZ { get; set; }
        
        /// <summary>
        /// PrintFile, DrawingImageFile, DrawingURL, DataURL and SetupDataURL at DispIds 44 to 48
        /// close the property block. GetDResource at 49 then starts the range shared with Glg.
        /// </summary>
        [DispId(44)]
        public virtual extern string PrintFile { get; set; }
        
        [DispId(45)]
        public virtual extern string DrawingImageFile { get; set; }
        
        [DispId(46)]
        public virtual extern string DrawingURL { get; set; }
        
        [DispId(47)]
        public virtual extern string DataURL { get; set; }
        
        [DispId(48)]
        public virtual extern string SetupDataURL { get; set; }
        
        /// <summary>
        /// Each extern method has no body. MethodImplOptions.InternalCall tells the runtime to
        /// supply the implementation, which on a ComImport class is a call into the wrapped COM
        /// object. Each method carries the same DispId as the Glg member with the same signature.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(49)]
        public virtual extern double GetDResource([MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        /// <summary>
        /// The marshaler converts the returned BSTR to a managed string and releases the native
        /// one. A null BSTR from the server arrives as a null string, so callers should check for
        /// null before using the result.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(50)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetSResource([MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(51)]
        public virtual extern double GetXResource([MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(52)]
        public virtual extern double GetYResource([MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(53)]
        public virtual extern double GetZResource([MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        /// <summary>
        /// Update takes no arguments and returns nothing. UpdateExt at DispId 94 adds an int
        /// object, and UpdateGlg at 187 is another parameterless void method.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(54)]
        public virtual extern void Update();
        
        /// <summary>
        /// The file name comes first, then x, y, width, height and two bools. PrintExt at DispId 95
        /// has the same order after a leading int.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(55)]
        public virtual extern bool Print([MarshalAs(UnmanagedType.BStr)] string filename, double x, double y, double width, double height, bool portrait, bool stretch);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(56)]
        public virtual extern bool SetDResource([MarshalAs(UnmanagedType.BStr)] string resource_name, double dvalue);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(57)]
        public virtual extern bool SetSResource([MarshalAs(UnmanagedType.BStr)] string resource_name, [MarshalAs(UnmanagedType.BStr)] string svalue);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(58)]
        public virtual extern bool SetGResource([MarshalAs(UnmanagedType.BStr)] string resource_name, double dvalue1, double dvalue2, double dvalue3);
        
        /// <summary>
        /// GetViewportExt returns an int and SetViewportExt takes one, so reading a value and
        /// writing it back uses the same type with no conversion.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(59)]
        public virtual extern int GetViewportExt();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(60)]
        public virtual extern bool SetViewportExt(int viewport);
        
        /// <summary>
        /// LoadWidgetFromFileExt and LoadObjectExt at DispId 69 both take a file name and return an
        /// int. That int can be passed to SetupHierarchyExt, AddObjectExt or any other member with
        /// an int object parameter.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(61)]
        public virtual extern int LoadWidgetFromFileExt([MarshalAs(UnmanagedType.BStr)] string filename);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(62)]
        public virtual extern int LoadWidgetFromObjectExt(int @object);
        
        /// <summary>
        /// SetupHierarchyExt and ResetHierarchyExt take the same single int and return void. Apart
        /// from an exception, nothing shows whether either call took effect.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(63)]
        public virtual extern void SetupHierarchyExt(int @object);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(64)]
        public virtual extern void ResetHierarchyExt(int @object);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(65)]
        public virtual extern int CopyObjectExt(int @object);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(66)]
        public virtual extern int CloneObjectExt(int @object, int clone_type);
        
        /// <summary>
        /// ReferenceObjectExt returns an int and DropObjectExt at DispId 68 takes one, both of the
        /// same type as every object argument in this class.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(67)]
        public virtual extern int ReferenceObjectExt(int @object);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(68)]
        public virtual extern void DropObjectExt(int @object);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(69)]
        public virtual extern int LoadObjectExt([MarshalAs(UnmanagedType.BStr)] string filename);
        
        /// <summary>
        /// SaveObjectExt takes the object int before the file name, the reverse of the string-first
        /// order of Print.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(70)]
        public virtual extern bool SaveObjectExt(int @object, [MarshalAs(UnmanagedType.BStr)] string filename);
        
        /// <summary>
        /// AddObjectExt and DeleteObjectExt share access_type and position_modifier. The shorter
        /// forms at DispIds 104 to 110 fix those choices in their names and drop both ints.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(71)]
        public virtual extern bool AddObjectExt(int container, int @object, int access_type, int position_modifier);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(72)]
        public virtual extern bool DeleteObjectExt(int container, int reserved, int access_type, int position_modifier);
        
        /// <summary>
        /// search_type and reserved are both required ints. The result is an int that can feed any
        /// object argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(73)]
        public virtual extern int FindObjectExt(int container, int @object, int search_type, int reserved);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(74)]
        public virtual extern int FindNamedObjectExt(int container, [MarshalAs(UnmanagedType.BStr)] string name);
        
        /// <summary>
        /// SetStartExt, IterateExt and GetSizeExt each take one container int. IterateExt can
        /// return different values for the same argument only through state kept inside the COM
        /// object.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(75)]
        public virtual extern void SetStartExt(int container);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(76)]
        public virtual extern int IterateExt(int container);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(77)]
        public virtual extern int GetSizeExt(int container);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(78)]
        public virtual extern bool SetXformExt(int @object, int xform);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(79)]
        public virtual extern int GetResourceObjectExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(80)]
        public virtual extern bool ConstrainObjectExt(int from_object, int to_object);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(81)]
        public virtual extern bool UnconstrainObjectExt(int @object);
        
        /// <summary>
        /// The int SuspendObjectExt returns has the type of the suspend_info argument
        /// ReleaseObjectExt takes at DispId 83.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(82)]
        public virtual extern int SuspendObjectExt(int @object);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(83)]
        public virtual extern void ReleaseObjectExt(int @object, int suspend_info);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(84)]
        public virtual extern int GetParentExt(int @object);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(85)]
        public virtual extern void InverseExt(int container);
        
        /// <summary>
        /// DispIds 86 to 95 repeat 49 to 58 with a leading int object, with getters first, then
        /// setters, then UpdateExt and PrintExt. GetDResourceExt at 86, for example, matches
        /// GetDResource at 49.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(86)]
        public virtual extern double GetDResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        /// <summary>
        /// Like GetSResource, this returns a BSTR that the marshaler converts and frees. The caller
        /// receives only the managed string.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(87)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetSResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(88)]
        public virtual extern double GetXResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(89)]
        public virtual extern double GetYResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(90)]
        public virtual extern double GetZResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(91)]
        public virtual extern bool SetDResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, double dvalue);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(92)]
        public virtual extern bool SetSResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, [MarshalAs(UnmanagedType.BStr)] string svalue);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(93)]
        public virtual extern bool SetGResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, double dvalue1, double dvalue2, double dvalue3);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(94)]
        public virtual extern void UpdateExt(int @object);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(95)]
        public virtual extern bool PrintExt(int @object, [MarshalAs(UnmanagedType.BStr)] string filename, double x, double y, double width, double height, bool portrait, bool stretch);
        
        /// <summary>
        /// type and the four data ints are positional and untyped beyond int, so passing them in
        /// the wrong order still compiles. The returned int is the type other members take as
        /// object.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(96)]
        public virtual extern int CreateObjectExt(int type, [MarshalAs(UnmanagedType.BStr)] string name, int data1, int data2, int data3, int data4);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(97)]
        public virtual extern bool SetResourceFromObjectExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, int ovalue);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(98)]
        public virtual extern bool SetSResourceFromDExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, [MarshalAs(UnmanagedType.BStr)] string format, double dvalue);
        
        /// <summary>
        /// The template string and the int index go in, and a fresh BSTR comes back that the
        /// marshaler converts and frees.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(99)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string CreateIndexedName([MarshalAs(UnmanagedType.BStr)] string template_name, int resource_index);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(100)]
        public virtual extern bool SetSResourceFromD([MarshalAs(UnmanagedType.BStr)] string resource_name, [MarshalAs(UnmanagedType.BStr)] string format, double dvalue);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(101)]
        public virtual extern int GetNumParentsExt(int @object);
        
        /// <summary>
        /// IsDemoExt, IsDemo and IsDemoInt at DispId 203 share one signature, no arguments and a
        /// bool result.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(102)]
        public virtual extern bool IsDemoExt();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(103)]
        public virtual extern bool IsDemo();
        
        /// <summary>
        /// AddObjectToTopExt and AddObjectToBottomExt take only a container and an object.
        /// AddObjectAtExt adds an index int as its third argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(104)]
        public virtual extern bool AddObjectToTopExt(int container, int @object);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(105)]
        public virtual extern bool AddObjectToBottomExt(int container, int @object);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(106)]
        public virtual extern bool AddObjectAtExt(int container, int @object, int index);
        
        /// <summary>
        /// DeleteTopObjectExt and DeleteBottomObjectExt take only a container. DeleteObjectAtExt
        /// takes an index and DeleteThisObjectExt takes an object int.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(107)]
        public virtual extern bool DeleteTopObjectExt(int container);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(108)]
        public virtual extern bool DeleteBottomObjectExt(int container);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(109)]
        public virtual extern bool DeleteObjectAtExt(int container, int index);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(110)]
        public virtual extern bool DeleteThisObjectExt(int container, int @object);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(111)]
        public virtual extern bool ContainsObjectExt(int container, int @object);
        
        /// <summary>
        /// GetElementExt takes a container and an index and returns an object int. GetIndexExt at
        /// DispId 114 swaps those types, taking an object and returning an index.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(112)]
        public virtual extern int GetElementExt(int container, int index);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(113)]
        public virtual extern int GetNamedObjectExt(int container, [MarshalAs(UnmanagedType.BStr)] string name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(114)]
        public virtual extern int GetIndexExt(int container, int @object);
        
        /// <summary>
        /// old_index and new_index are plain ints, and nothing on the managed side checks their
        /// range before the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(115)]
        public virtual extern bool ReorderElementExt(int container, int old_index, int new_index);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(116)]
        public virtual extern bool SetResourceObjectExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, int ovalue);
        
        /// <summary>
        /// GetSelectionName and GetSelectionButton take no arguments. One returns a BSTR as a
        /// string, the other a 16-bit short.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(117)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetSelectionName();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(118)]
        public virtual extern short GetSelectionButton();
        
        /// <summary>
        /// The three bools after the object int are matched by position only, so their order at the
        /// call site decides which option each value sets.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(119)]
        public virtual extern int CreateResourceListExt(int @object, bool list_named_res, bool list_def_attr, bool list_aliases);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(120)]
        public virtual extern int GetLResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(121)]
        public virtual extern bool TransformObjectExt(int @object, int xform, int coord_type, int parent);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(122)]
        public virtual extern int CreatePointArrayExt(int @object, int type);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(123)]
        public virtual extern int GetMessageObject();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(124)]
        public virtual extern int GetSelectionObject();
        
        /// <summary>
        /// type is a short while value is a double. An int argument for type needs an explicit
        /// cast; an int for value converts implicitly.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(125)]
        public virtual extern bool SetZoom(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, short type, double value);
        
        /// <summary>
        /// MoveObjectByExt takes one x, y, z triple, while MoveObjectExt at DispId 127 takes a
        /// start triple and an end triple. Both put coord_type second.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(126)]
        public virtual extern bool MoveObjectByExt(int @object, int coord_type, double x, double y, double z);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(127)]
        public virtual extern bool MoveObjectExt(int @object, int coord_type, double start_x, double start_y, double start_z, double end_x, double end_y, double end_z);
        
        /// <summary>
        /// ScaleObjectExt and RotateObjectExt share one nine-argument shape: the object,
        /// coord_type, a centre triple, around_box_center, then three per-axis doubles. Swapping
        /// one call for the other compiles without error.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(128)]
        public virtual extern bool ScaleObjectExt(int @object, int coord_type, double center_x, double center_y, double center_z, bool around_box_center, double x_scale, double y_scale, double z_scale);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(129)]
        public virtual extern bool RotateObjectExt(int @object, int coord_type, double center_x, double center_y, double center_z, bool around_box_center, double x_angle, double y_angle, double z_angle);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(130)]
        public virtual extern bool PositionObjectExt(int @object, int coord_type, int anchoring, double x, double y, double z);
        
        /// <summary>
        /// FitObjectExt takes two full triples and keep_ratio last. Missing one of the six doubles
        /// shifts the rest, and that can still compile if a bool is passed where a double was
        /// expected to end the list.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(131)]
        public virtual extern bool FitObjectExt(int @object, int coord_type, double x1, double y1, double z1, double x2, double y2, double z2, bool keep_ratio);
        
        /// <summary>
        /// The screen triple is passed by value and the world triple by ref, so only the world
        /// variables change. C# requires them to be assigned before the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(132)]
        public virtual extern bool ScreenToWorldExt(int @object, bool inside_vp, double screen_x, double screen_y, double screen_z, ref double world_x, ref double world_y, ref double world_z);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(133)]
        public virtual extern bool WorldToScreenExt(int @object, int inside_vp, double world_x, double world_y, double world_z, ref double screen_x, ref double screen_y, ref double screen_z);
        
        /// <summary>
        /// All six ref doubles are both sent and returned. Initialising them, for example to 0,
        /// satisfies C# before the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(134)]
        public virtual extern bool GetBoxExt(int @object, ref double x1, ref double y1, ref double z1, ref double x2, ref double y2, ref double z2);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(135)]
        public virtual extern int GetDrawingMatrixExt(int @object);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(136)]
        public virtual extern int CreateInversedMatrixExt(int @object);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(137)]
        public virtual extern int CreateSelectionNamesExt(int top_vp, int selected_vp, double x1, double y1, double x2, double y2);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(138)]
        public virtual extern int CreateSelectionExt(int top_vp, int selected_vp, double x1, double y1, double x2, double y2);
        
        /// <summary>
        /// The input triple x1, y1, z1 is passed by value and only x2, y2, z2 are ref, so the call
        /// never changes the input variables.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(139)]
        public virtual extern bool GISConvert(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, int coord_type, bool coord_to_lat_lon, double x1, double y1, double z1, ref double x2, ref double y2, ref double z2);
        
        /// <summary>
        /// The return is void and the point comes back only through x2, y2, z2. matrix takes the
        /// int that GetDrawingMatrixExt or CreateInversedMatrixExt returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(140)]
        public virtual extern void TransformPointExt(int matrix, double x1, double y1, double z1, ref double x2, ref double y2, ref double z2);
        
        /// <summary>
        /// SaveImageCustom at DispId 174 adds x, y, width, height and gap after format.
        /// GenerateImageCustom at 177 extends GenerateImage the same way.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(141)]
        public virtual extern bool SaveImage(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, [MarshalAs(UnmanagedType.BStr)] string filename, int format);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(142)]
        public virtual extern int GenerateImage(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, int bitmap);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(143)]
        public virtual extern bool SetGISZoom(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, int gis_object, [MarshalAs(UnmanagedType.BStr)] string gis_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(144)]
        public virtual extern bool HasResourceObject(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(145)]
        public virtual extern int ExportStrings(int @object, [MarshalAs(UnmanagedType.BStr)] string filename, int separator1, int separator2);
        
        /// <summary>
        /// The two strings are sent as BSTRs and the four ints by value. SendMessageStr at DispId
        /// 181 differs only in taking param1 as a string.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(146)]
        public virtual extern int SendMessage(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, [MarshalAs(UnmanagedType.BStr)] string message, int param1, int param2, int param3, int param4);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(147)]
        public virtual extern int ImportStrings(int @object, [MarshalAs(UnmanagedType.BStr)] string filename, int verbose);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(148)]
        public virtual extern bool SetElementExt(int container, int pos_index, int new_object);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(149)]
        public virtual extern void ChangeObject(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(150)]
        public virtual extern int CreateTagList(int @object, bool unique_tags);
        
        /// <summary>
        /// The tag getters follow the resource getters: D, S, X, Y and Z forms each have a plain
        /// and an Ext version. The Ext version adds a leading int object.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(151)]
        public virtual extern double GetDTag([MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(152)]
        public virtual extern double GetDTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(153)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetSTag([MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(154)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetSTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(155)]
        public virtual extern double GetXTag([MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(156)]
        public virtual extern double GetXTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(157)]
        public virtual extern double GetYTag([MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(158)]
        public virtual extern double GetYTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(159)]
        public virtual extern double GetZTag([MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(160)]
        public virtual extern double GetZTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        /// <summary>
        /// if_changed is the last argument on every setter from DispId 161 to 171. Leaving it out
        /// is a compile error, since these declarations have no default values.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(161)]
        public virtual extern bool SetDTag([MarshalAs(UnmanagedType.BStr)] string tag_name, double dvalue, bool if_changed);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(162)]
        public virtual extern bool SetDTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name, double dvalue, bool if_changed);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(163)]
        public virtual extern bool SetSTag([MarshalAs(UnmanagedType.BStr)] string tag_name, [MarshalAs(UnmanagedType.BStr)] string svalue, bool if_changed);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(164)]
        public virtual extern bool SetSTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name, [MarshalAs(UnmanagedType.BStr)] string svalue, bool if_changed);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(165)]
        public virtual extern bool SetGTag([MarshalAs(UnmanagedType.BStr)] string tag_name, double dvalue1, double dvalue2, double dvalue3, bool if_changed);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(166)]
        public virtual extern bool SetGTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name, double dvalue1, double dvalue2, double dvalue3, bool if_changed);
        
        /// <summary>
        /// SetDResourceIfExt through SetSResourceFromDIfExt at DispIds 167 to 171 repeat the
        /// earlier Ext setters with the trailing if_changed bool added.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(167)]
        public virtual extern bool SetDResourceIfExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, double dvalue, bool if_changed);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(168)]
        public virtual extern bool SetSResourceIfExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, [MarshalAs(UnmanagedType.BStr)] string svalue, bool if_changed);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(169)]
        public virtual extern bool SetGResourceIfExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, double dvalue1, double dvalue2, double dvalue3, bool if_changed);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(170)]
        public virtual extern bool SetResourceFromObjectIfExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, int ovalue, bool if_changed);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(171)]
        public virtual extern bool SetSResourceFromDIfExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, [MarshalAs(UnmanagedType.BStr)] string format, double dvalue, bool if_changed);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(172)]
        public virtual extern int GetStringIndexExt(int container, [MarshalAs(UnmanagedType.BStr)] string @string);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(173)]
        public virtual extern bool LayoutObjectsExt(int @object, int sel_elem, int type, double gap, bool use_box, bool process_subobjects);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(174)]
        public virtual extern bool SaveImageCustom(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, [MarshalAs(UnmanagedType.BStr)] string filename, int format, int x, int y, int width, int height, int gap);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(175)]
        public virtual extern int GetGlgMajorVersion();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(176)]
        public virtual extern int GetGlgMinorVersion();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(177)]
        public virtual extern int GenerateImageCustom(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, int bitmap, int x, int y, int width, int height, int gap);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(178)]
        public virtual extern int CreateSelectionMessage(int top_vp, int selected_vp, double x1, double y1, double x2, double y2, int selection_type, int button);
        
        /// <summary>
        /// GetStringID returns an int of the type FreeStringID takes, so a value from the first
        /// call can be passed to the second.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(179)]
        public virtual extern int GetStringID([MarshalAs(UnmanagedType.BStr)] string @string);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(180)]
        public virtual extern void FreeStringID(int string_id);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(181)]
        public virtual extern int SendMessageStr(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, [MarshalAs(UnmanagedType.BStr)] string message, [MarshalAs(UnmanagedType.BStr)] string param1, int param2, int param3, int param4);
        
        /// <summary>
        /// The index int selects the element, and the result comes back as a BSTR that is converted
        /// and freed like the other string returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(182)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetElementAsString(int container, int index);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(183)]
        public virtual extern int ExportTags(int @object, [MarshalAs(UnmanagedType.BStr)] string filename, int separator1, int separator2);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(184)]
        public virtual extern int ImportTags(int @object, [MarshalAs(UnmanagedType.BStr)] string filename, int verbose);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(185)]
        public virtual extern bool HasTagSource(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_source);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(186)]
        public virtual extern bool HasTagName(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(187)]
        public virtual extern void UpdateGlg();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(188)]
        public virtual extern void SetBrowserObject(int browser, int @object);
        
        /// <summary>
        /// Three bools and then a 16-bit short follow the search string. The short limits the mask
        /// to 16 bits.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(189)]
        public virtual extern int GetTagObjectExt(int @object, [MarshalAs(UnmanagedType.BStr)] string search_string, bool by_name, bool unique_tags, bool single_tag, short tag_type_mask);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(190)]
        public virtual extern bool HasTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name, short tag_type_mask);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(191)]
        public virtual extern int QueryTagsExt(int @object, short tag_type_mask);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(192)]
        public virtual extern int CreateAlarmList(int @object);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(193)]
        public virtual extern int GetAlarmObjectExt(int @object, [MarshalAs(UnmanagedType.BStr)] string alarm_label, bool single_alarm, int reserved);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(194)]
        public virtual extern bool SetEditMode(int viewport, [MarshalAs(UnmanagedType.BStr)] string res_name, bool edit_mode);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(195)]
        public virtual extern void SetTraceViewport(int viewport, [MarshalAs(UnmanagedType.BStr)] string res_name);
        
        /// <summary>
        /// x, y and z are both the input point and the output, so callers who need the original
        /// values keep copies before the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(196)]
        public virtual extern void TranslatePointOriginExt(int from_viewport, int to_viewport, ref double x, ref double y, ref double z);
        
        /// <summary>
        /// GetGResource and GetGResourceExt return void and fill x, y, z by ref. GetGTag and
        /// GetGTagExt at DispIds 199 and 200 have the same shapes.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(197)]
        public virtual extern void GetGResource([MarshalAs(UnmanagedType.BStr)] string res_name, ref double x, ref double y, ref double z);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(198)]
        public virtual extern void GetGResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, ref double x, ref double y, ref double z);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(199)]
        public virtual extern void GetGTag([MarshalAs(UnmanagedType.BStr)] string res_name, ref double x, ref double y, ref double z);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(200)]
        public virtual extern void GetGTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, ref double x, ref double y, ref double z);
        
        /// <summary>
        /// lon comes before lat in the argument list. Passing them in latitude, longitude order
        /// still compiles because both are doubles.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(201)]
        public virtual extern bool GISGetElevation(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, [MarshalAs(UnmanagedType.BStr)] string layer_name, double lon, double lat, ref double elevation);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(202)]
        public virtual extern int GISGetDataset(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(203)]
        public virtual extern bool IsDemoInt();

        /// <summary>
        /// DispId -552 is the standard OLE DISPID_ABOUTBOX value. It is the only member outside the
        /// 1 to 203 range, and Glg does not declare it, so only a GlgClass reference can call it.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(-552)]
        public virtual extern void AboutBox();
    }
}
