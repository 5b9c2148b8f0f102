/*
 * Declares the COM interface through which managed code calls the control's methods, each tied to
 * the DispId written above it. The interface is ComImport and has no InterfaceType attribute, so
 * the runtime treats it as dual. Early-bound calls go through the vtable in declaration order,
 * after IUnknown's three slots and IDispatch's four, while late-bound callers use the DispIds.
 * Many members come in pairs in which the Ext form adds a leading int. The int values some members
 * return have the type that others take as object, container or matrix arguments. Strings cross as
 * BSTRs, and ref doubles carry values in both directions.
 */
namespace GlgoleLib {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    
    
    /// <summary>
    /// The GUID below is the IID the runtime passes to QueryInterface when a control object is cast
    /// to Glg. It must match the interface the COM server exposes, or the cast fails with
    /// InvalidCastException.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("51355693-3873-11CF-BA3F-94DE505063C0")]
    [ComImport()]
    public interface Glg {
        
        /// <summary>
        /// This member takes vtable slot 7, the first after the seven IUnknown and IDispatch slots.
        /// Inserting or moving any member shifts every later slot by one, so early-bound calls
        /// would reach the wrong native method. While the order holds, slot equals DispId minus 42:
        /// Update, at DispId 54, is slot 12.
        /// </summary>
        [DispId(49)]
        double GetDResource([MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        /// <summary>
        /// The marshaler turns the returned BSTR into a managed string and then frees the native
        /// copy, so the caller holds only the managed string.
        /// </summary>
        [DispId(50)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetSResource([MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [DispId(51)]
        double GetXResource([MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [DispId(52)]
        double GetYResource([MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [DispId(53)]
        double GetZResource([MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        /// <summary>
        /// This member takes and returns nothing. No PreserveSig is set, so a failed HRESULT
        /// surfaces as an exception, and that is the only sign the call went wrong.
        /// </summary>
        [DispId(54)]
        void Update();
        
        /// <summary>
        /// The arguments are the file name, four doubles and two bools, in that fixed order.
        /// Arguments map by position only, so swapping width and height still compiles and reaches
        /// the server swapped.
        /// </summary>
        [DispId(55)]
        bool Print([MarshalAs(UnmanagedType.BStr)] string filename, double x, double y, double width, double height, bool portrait, bool stretch);
        
        [DispId(56)]
        bool SetDResource([MarshalAs(UnmanagedType.BStr)] string resource_name, double dvalue);
        
        [DispId(57)]
        bool SetSResource([MarshalAs(UnmanagedType.BStr)] string resource_name, [MarshalAs(UnmanagedType.BStr)] string svalue);
        
        /// <summary>
        /// This member sets three doubles in one call, where SetDResource sets one. GetGResource at
        /// DispId 197 reads the same three-value shape back through ref doubles.
        /// </summary>
        [DispId(58)]
        bool SetGResource([MarshalAs(UnmanagedType.BStr)] string resource_name, double dvalue1, double dvalue2, double dvalue3);
        
        /// <summary>
        /// No argument goes in and an int comes out, which is the type SetViewportExt below accepts
        /// as its viewport.
        /// </summary>
        [DispId(59)]
        int GetViewportExt();
        
        [DispId(60)]
        bool SetViewportExt(int viewport);
        
        [DispId(61)]
        int LoadWidgetFromFileExt([MarshalAs(UnmanagedType.BStr)] string filename);
        
        [DispId(62)]
        int LoadWidgetFromObjectExt(int @object);
        
        [DispId(63)]
        void SetupHierarchyExt(int @object);
        
        [DispId(64)]
        void ResetHierarchyExt(int @object);
        
        /// <summary>
        /// CopyObjectExt and CloneObjectExt each return an int of the same type they take. The
        /// result can therefore go straight into members such as AddObjectExt or SaveObjectExt.
        /// </summary>
        [DispId(65)]
        int CopyObjectExt(int @object);
        
        [DispId(66)]
        int CloneObjectExt(int @object, int clone_type);
        
        [DispId(67)]
        int ReferenceObjectExt(int @object);
        
        [DispId(68)]
        void DropObjectExt(int @object);
        
        [DispId(69)]
        int LoadObjectExt([MarshalAs(UnmanagedType.BStr)] string filename);
        
        [DispId(70)]
        bool SaveObjectExt(int @object, [MarshalAs(UnmanagedType.BStr)] string filename);
        
        /// <summary>
        /// access_type and position_modifier are plain ints with no enum behind them here, so
        /// callers pass the numeric values the server expects. AddObjectToTopExt,
        /// AddObjectToBottomExt and AddObjectAtExt at DispIds 104 to 106 take neither of them.
        /// </summary>
        [DispId(71)]
        bool AddObjectExt(int container, int @object, int access_type, int position_modifier);
        
        /// <summary>
        /// The second parameter, named reserved, sits where AddObjectExt takes its object. It is
        /// still a required int and must be supplied.
        /// </summary>
        [DispId(72)]
        bool DeleteObjectExt(int container, int reserved, int access_type, int position_modifier);
        
        [DispId(73)]
        int FindObjectExt(int container, int @object, int search_type, int reserved);
        
        [DispId(74)]
        int FindNamedObjectExt(int container, [MarshalAs(UnmanagedType.BStr)] string name);
        
        [DispId(75)]
        void SetStartExt(int container);
        
        /// <summary>
        /// This member is called with one container argument and nothing else. If its result
        /// changes across calls with the same argument, that change can only come from state held
        /// by the COM object.
        /// </summary>
        [DispId(76)]
        int IterateExt(int container);
        
        [DispId(77)]
        int GetSizeExt(int container);
        
        [DispId(78)]
        bool SetXformExt(int @object, int xform);
        
        [DispId(79)]
        int GetResourceObjectExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [DispId(80)]
        bool ConstrainObjectExt(int from_object, int to_object);
        
        [DispId(81)]
        bool UnconstrainObjectExt(int @object);
        
        /// <summary>
        /// SuspendObjectExt returns an int, which is the type ReleaseObjectExt takes as
        /// suspend_info at DispId 83.
        /// </summary>
        [DispId(82)]
        int SuspendObjectExt(int @object);
        
        [DispId(83)]
        void ReleaseObjectExt(int @object, int suspend_info);
        
        [DispId(84)]
        int GetParentExt(int @object);
        
        [DispId(85)]
        void InverseExt(int container);
        
        /// <summary>
        /// DispIds 86 to 95 repeat the members at 49 to 58 with an added leading int object. The
        /// order differs: the getters come first, then the three setters, then UpdateExt and
        /// PrintExt.
        /// </summary>
        [DispId(86)]
        double GetDResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [DispId(87)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetSResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [DispId(88)]
        double GetXResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [DispId(89)]
        double GetYResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [DispId(90)]
        double GetZResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [DispId(91)]
        bool SetDResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, double dvalue);
        
        [DispId(92)]
        bool SetSResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, [MarshalAs(UnmanagedType.BStr)] string svalue);
        
        [DispId(93)]
        bool SetGResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, double dvalue1, double dvalue2, double dvalue3);
        
        [DispId(94)]
        void UpdateExt(int @object);
        
        [DispId(95)]
        bool PrintExt(int @object, [MarshalAs(UnmanagedType.BStr)] string filename, double x, double y, double width, double height, bool portrait, bool stretch);
        
        /// <summary>
        /// This member takes a type int, a name and four more ints. It returns an int of the type
        /// other members accept as object or container.
        /// </summary>
        [DispId(96)]
        int CreateObjectExt(int type, [MarshalAs(UnmanagedType.BStr)] string name, int data1, int data2, int data3, int data4);
        
        [DispId(97)]
        bool SetResourceFromObjectExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, int ovalue);
        
        [DispId(98)]
        bool SetSResourceFromDExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, [MarshalAs(UnmanagedType.BStr)] string format, double dvalue);
        
        /// <summary>
        /// The template string and the int index go in, and a new BSTR comes back. The marshaler
        /// converts that BSTR and frees it.
        /// </summary>
        [DispId(99)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string CreateIndexedName([MarshalAs(UnmanagedType.BStr)] string template_name, int resource_index);
        
        [DispId(100)]
        bool SetSResourceFromD([MarshalAs(UnmanagedType.BStr)] string resource_name, [MarshalAs(UnmanagedType.BStr)] string format, double dvalue);
        
        [DispId(101)]
        int GetNumParentsExt(int @object);
        
        /// <summary>
        /// IsDemoExt and IsDemo take no argument and return bool. IsDemoInt at DispId 203 has the
        /// same signature.
        /// </summary>
        [DispId(102)]
        bool IsDemoExt();
        
        [DispId(103)]
        bool IsDemo();
        
        [DispId(104)]
        bool AddObjectToTopExt(int container, int @object);
        
        [DispId(105)]
        bool AddObjectToBottomExt(int container, int @object);
        
        [DispId(106)]
        bool AddObjectAtExt(int container, int @object, int index);
        
        [DispId(107)]
        bool DeleteTopObjectExt(int container);
        
        [DispId(108)]
        bool DeleteBottomObjectExt(int container);
        
        [DispId(109)]
        bool DeleteObjectAtExt(int container, int index);
        
        [DispId(110)]
        bool DeleteThisObjectExt(int container, int @object);
        
        [DispId(111)]
        bool ContainsObjectExt(int container, int @object);
        
        [DispId(112)]
        int GetElementExt(int container, int index);
        
        [DispId(113)]
        int GetNamedObjectExt(int container, [MarshalAs(UnmanagedType.BStr)] string name);
        
        [DispId(114)]
        int GetIndexExt(int container, int @object);
        
        [DispId(115)]
        bool ReorderElementExt(int container, int old_index, int new_index);
        
        [DispId(116)]
        bool SetResourceObjectExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, int ovalue);
        
        [DispId(117)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetSelectionName();
        
        /// <summary>
        /// This is the only member here that returns a 16-bit short, so its result always lies
        /// between -32768 and 32767.
        /// </summary>
        [DispId(118)]
        short GetSelectionButton();
        
        [DispId(119)]
        int CreateResourceListExt(int @object, bool list_named_res, bool list_def_attr, bool list_aliases);
        
        [DispId(120)]
        int GetLResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        [DispId(121)]
        bool TransformObjectExt(int @object, int xform, int coord_type, int parent);
        
        [DispId(122)]
        int CreatePointArrayExt(int @object, int type);
        
        [DispId(123)]
        int GetMessageObject();
        
        [DispId(124)]
        int GetSelectionObject();
        
        /// <summary>
        /// type is a short here, unlike the int type parameters of CreateObjectExt and
        /// CreatePointArrayExt. Passing an int variable therefore needs an explicit cast.
        /// </summary>
        [DispId(125)]
        bool SetZoom(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, short type, double value);
        
        [DispId(126)]
        bool MoveObjectByExt(int @object, int coord_type, double x, double y, double z);
        
        [DispId(127)]
        bool MoveObjectExt(int @object, int coord_type, double start_x, double start_y, double start_z, double end_x, double end_y, double end_z);
        
        [DispId(128)]
        bool ScaleObjectExt(int @object, int coord_type, double center_x, double center_y, double center_z, bool around_box_center, double x_scale, double y_scale, double z_scale);
        
        [DispId(129)]
        bool RotateObjectExt(int @object, int coord_type, double center_x, double center_y, double center_z, bool around_box_center, double x_angle, double y_angle, double z_angle);
        
        [DispId(130)]
        bool PositionObjectExt(int @object, int coord_type, int anchoring, double x, double y, double z);
        
        [DispId(131)]
        bool FitObjectExt(int @object, int coord_type, double x1, double y1, double z1, double x2, double y2, double z2, bool keep_ratio);
        
        /// <summary>
        /// C# requires the three ref doubles to be assigned before the call. The marshaler copies
        /// them in as well as out, so values set beforehand reach the server.
        /// </summary>
        [DispId(132)]
        bool ScreenToWorldExt(int @object, bool inside_vp, double screen_x, double screen_y, double screen_z, ref double world_x, ref double world_y, ref double world_z);
        
        /// <summary>
        /// inside_vp is an int here, while ScreenToWorldExt at DispId 132 takes it as a bool.
        /// Callers using both must convert between the two types.
        /// </summary>
        [DispId(133)]
        bool WorldToScreenExt(int @object, int inside_vp, double world_x, double world_y, double world_z, ref double screen_x, ref double screen_y, ref double screen_z);
        
        /// <summary>
        /// Six ref doubles are written in the order x1, y1, z1, x2, y2, z2. A caller declares and
        /// initialises all six, for example double x1 = 0, y1 = 0, z1 = 0, x2 = 0, y2 = 0, z2 = 0,
        /// before passing them with ref.
        /// </summary>
        [DispId(134)]
        bool GetBoxExt(int @object, ref double x1, ref double y1, ref double z1, ref double x2, ref double y2, ref double z2);
        
        [DispId(135)]
        int GetDrawingMatrixExt(int @object);
        
        [DispId(136)]
        int CreateInversedMatrixExt(int @object);
        
        [DispId(137)]
        int CreateSelectionNamesExt(int top_vp, int selected_vp, double x1, double y1, double x2, double y2);
        
        [DispId(138)]
        int CreateSelectionExt(int top_vp, int selected_vp, double x1, double y1, double x2, double y2);
        
        [DispId(139)]
        bool GISConvert(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, int coord_type, bool coord_to_lat_lon, double x1, double y1, double z1, ref double x2, ref double y2, ref double z2);
        
        /// <summary>
        /// The return is void, so the three ref doubles are the only results. matrix is an int of
        /// the type GetDrawingMatrixExt and CreateInversedMatrixExt return.
        /// </summary>
        [DispId(140)]
        void TransformPointExt(int matrix, double x1, double y1, double z1, ref double x2, ref double y2, ref double z2);
        
        [DispId(141)]
        bool SaveImage(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, [MarshalAs(UnmanagedType.BStr)] string filename, int format);
        
        [DispId(142)]
        int GenerateImage(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, int bitmap);
        
        [DispId(143)]
        bool SetGISZoom(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, int gis_object, [MarshalAs(UnmanagedType.BStr)] string gis_name);
        
        [DispId(144)]
        bool HasResourceObject(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name);
        
        /// <summary>
        /// separator1 and separator2 are ints. C# converts a char argument to int implicitly, so
        /// passing '\t' sends 9.
        /// </summary>
        [DispId(145)]
        int ExportStrings(int @object, [MarshalAs(UnmanagedType.BStr)] string filename, int separator1, int separator2);
        
        /// <summary>
        /// All four trailing int parameters must be given. SendMessageStr at DispId 181 has the
        /// same shape except that param1 is a string.
        /// </summary>
        [DispId(146)]
        int SendMessage(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, [MarshalAs(UnmanagedType.BStr)] string message, int param1, int param2, int param3, int param4);
        
        [DispId(147)]
        int ImportStrings(int @object, [MarshalAs(UnmanagedType.BStr)] string filename, int verbose);
        
        [DispId(148)]
        bool SetElementExt(int container, int pos_index, int new_object);
        
        [DispId(149)]
        void ChangeObject(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name);
        
        [DispId(150)]
        int CreateTagList(int @object, bool unique_tags);
        
        [DispId(151)]
        double GetDTag([MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [DispId(152)]
        double GetDTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [DispId(153)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetSTag([MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [DispId(154)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetSTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [DispId(155)]
        double GetXTag([MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [DispId(156)]
        double GetXTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [DispId(157)]
        double GetYTag([MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [DispId(158)]
        double GetYTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [DispId(159)]
        double GetZTag([MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [DispId(160)]
        double GetZTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        /// <summary>
        /// The trailing bool if_changed appears on every Set member from DispId 161 to 171 and on
        /// no earlier setter. SetDResourceIfExt at 167 is SetDResourceExt with that bool added.
        /// </summary>
        [DispId(161)]
        bool SetDTag([MarshalAs(UnmanagedType.BStr)] string tag_name, double dvalue, bool if_changed);
        
        [DispId(162)]
        bool SetDTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name, double dvalue, bool if_changed);
        
        [DispId(163)]
        bool SetSTag([MarshalAs(UnmanagedType.BStr)] string tag_name, [MarshalAs(UnmanagedType.BStr)] string svalue, bool if_changed);
        
        [DispId(164)]
        bool SetSTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name, [MarshalAs(UnmanagedType.BStr)] string svalue, bool if_changed);
        
        [DispId(165)]
        bool SetGTag([MarshalAs(UnmanagedType.BStr)] string tag_name, double dvalue1, double dvalue2, double dvalue3, bool if_changed);
        
        [DispId(166)]
        bool SetGTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name, double dvalue1, double dvalue2, double dvalue3, bool if_changed);
        
        [DispId(167)]
        bool SetDResourceIfExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, double dvalue, bool if_changed);
        
        [DispId(168)]
        bool SetSResourceIfExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, [MarshalAs(UnmanagedType.BStr)] string svalue, bool if_changed);
        
        [DispId(169)]
        bool SetGResourceIfExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, double dvalue1, double dvalue2, double dvalue3, bool if_changed);
        
        [DispId(170)]
        bool SetResourceFromObjectIfExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, int ovalue, bool if_changed);
        
        [DispId(171)]
        bool SetSResourceFromDIfExt(int @object, [MarshalAs(UnmanagedType.BStr)] string resource_name, [MarshalAs(UnmanagedType.BStr)] string format, double dvalue, bool if_changed);
        
        /// <summary>
        /// The @ lets the C# keyword string serve as a parameter name, and metadata records the
        /// name as string.
        /// </summary>
        [DispId(172)]
        int GetStringIndexExt(int container, [MarshalAs(UnmanagedType.BStr)] string @string);
        
        [DispId(173)]
        bool LayoutObjectsExt(int @object, int sel_elem, int type, double gap, bool use_box, bool process_subobjects);
        
        [DispId(174)]
        bool SaveImageCustom(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, [MarshalAs(UnmanagedType.BStr)] string filename, int format, int x, int y, int width, int height, int gap);
        
        /// <summary>
        /// The major and minor parts come back as separate ints. Comparing two versions therefore
        /// checks the major values first and looks at the minor values only when the majors are
        /// equal.
        /// </summary>
        [DispId(175)]
        int GetGlgMajorVersion();
        
        [DispId(176)]
        int GetGlgMinorVersion();
        
        [DispId(177)]
        int GenerateImageCustom(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, int bitmap, int x, int y, int width, int height, int gap);
        
        [DispId(178)]
        int CreateSelectionMessage(int top_vp, int selected_vp, double x1, double y1, double x2, double y2, int selection_type, int button);
        
        /// <summary>
        /// The int returned here has the type FreeStringID takes at DispId 180.
        /// </summary>
        [DispId(179)]
        int GetStringID([MarshalAs(UnmanagedType.BStr)] string @string);
        
        [DispId(180)]
        void FreeStringID(int string_id);
        
        [DispId(181)]
        int SendMessageStr(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, [MarshalAs(UnmanagedType.BStr)] string message, [MarshalAs(UnmanagedType.BStr)] string param1, int param2, int param3, int param4);
        
        [DispId(182)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetElementAsString(int container, int index);
        
        [DispId(183)]
        int ExportTags(int @object, [MarshalAs(UnmanagedType.BStr)] string filename, int separator1, int separator2);
        
        [DispId(184)]
        int ImportTags(int @object, [MarshalAs(UnmanagedType.BStr)] string filename, int verbose);
        
        [DispId(185)]
        bool HasTagSource(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_source);
        
        [DispId(186)]
        bool HasTagName(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name);
        
        [DispId(187)]
        void UpdateGlg();
        
        [DispId(188)]
        void SetBrowserObject(int browser, int @object);
        
        /// <summary>
        /// tag_type_mask is a 16-bit short, as in HasTagExt and QueryTagsExt. The three bools
        /// before it are matched by position only, so their order at the call site matters.
        /// </summary>
        [DispId(189)]
        int GetTagObjectExt(int @object, [MarshalAs(UnmanagedType.BStr)] string search_string, bool by_name, bool unique_tags, bool single_tag, short tag_type_mask);
        
        [DispId(190)]
        bool HasTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string tag_name, short tag_type_mask);
        
        [DispId(191)]
        int QueryTagsExt(int @object, short tag_type_mask);
        
        [DispId(192)]
        int CreateAlarmList(int @object);
        
        [DispId(193)]
        int GetAlarmObjectExt(int @object, [MarshalAs(UnmanagedType.BStr)] string alarm_label, bool single_alarm, int reserved);
        
        [DispId(194)]
        bool SetEditMode(int viewport, [MarshalAs(UnmanagedType.BStr)] string res_name, bool edit_mode);
        
        [DispId(195)]
        void SetTraceViewport(int viewport, [MarshalAs(UnmanagedType.BStr)] string res_name);
        
        /// <summary>
        /// x, y and z are the only coordinate parameters and all three are ref, so the same
        /// variables carry the point in and the result out. Keep a copy first if the input is still
        /// needed after the call.
        /// </summary>
        [DispId(196)]
        void TranslatePointOriginExt(int from_viewport, int to_viewport, ref double x, ref double y, ref double z);
        
        /// <summary>
        /// This member reads three doubles back through ref and is the counterpart of SetGResource
        /// at DispId 58. It returns void, so there is no bool to test.
        /// </summary>
        [DispId(197)]
        void GetGResource([MarshalAs(UnmanagedType.BStr)] string res_name, ref double x, ref double y, ref double z);
        
        [DispId(198)]
        void GetGResourceExt(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, ref double x, ref double y, ref double z);
        
        [DispId(199)]
        void GetGTag([MarshalAs(UnmanagedType.BStr)] string res_name, ref double x, ref double y, ref double z);
        
        [DispId(200)]
        void GetGTagExt(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, ref double x, ref double y, ref double z);
        
        /// <summary>
        /// elevation is the only value returned by ref, and the bool return is the only other
        /// result.
        /// </summary>
        [DispId(201)]
        bool GISGetElevation(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name, [MarshalAs(UnmanagedType.BStr)] string layer_name, double lon, double lat, ref double elevation);
        
        [DispId(202)]
        int GISGetDataset(int @object, [MarshalAs(UnmanagedType.BStr)] string res_name);
        
        /// <summary>
        /// This is the last member, in vtable slot 161. Any member added to the interface has to go
        /// after it so that earlier slots stay in place.
        /// </summary>
        [DispId(203)]
        bool IsDemoInt();
    }
}
