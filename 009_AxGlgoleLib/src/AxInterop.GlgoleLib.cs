/*
 * Hosts an ActiveX control inside a Windows Forms AxHost and exposes its members as ordinary .NET
 * properties, methods and events. Every public property accessor and public method first checks
 * the ocx field. When ocx is null it throws InvalidActiveXStateException, naming the member and
 * the kind of access; otherwise it forwards its arguments unchanged to the same-named member of
 * GlgoleLib._DGlg and returns any result as is. AxHost calls AttachInterfaces after creating the
 * underlying instance, and that method fills ocx, so no member works before then. Events flow the
 * other way: CreateSink connects an AxGlgEventMulticaster built for this control to the control's
 * GlgoleLib._DGlgEvents connection point, DetachSink disconnects that cookie, and the internal
 * RaiseOn methods fire the matching public events when handlers are attached.
 */
namespace AxGlgoleLib {
    using System.Diagnostics;
    using System.Runtime.InteropServices;
    using System;
    
    
    /// <summary>
    /// The class id in this attribute must stay identical to the string the constructor passes to
    /// the base class, because AxHost identifies the ActiveX class to create from that id.
    /// DefaultEvent names Input as the event the Windows Forms designer treats as the default.
    /// DesignTimeVisible(true) lets the control appear on designer surfaces.
    /// </summary>
    [System.Windows.Forms.AxHost.ClsidAttribute("{51355695-3873-11cf-ba3f-94de505063c0}")]
    [System.ComponentModel.DefaultEvent("Input")]
    [System.ComponentModel.DesignTimeVisible(true)]
    public class AxGlg : System.Windows.Forms.AxHost {
        
        /// <summary>
        /// Typed COM interface to the hosted instance. It is null until AttachInterfaces succeeds,
        /// and every forwarding member tests it before use, so a null value here is what makes
        /// those members throw instead of calling into the control.
        /// </summary>
        private GlgoleLib._DGlg ocx;
        
        /// <summary>
        /// Sink object that CreateSink builds around this control and hands to the connection-point
        /// cookie. Nothing else in this class reads it.
        /// </summary>
        private AxGlgEventMulticaster eventMulticaster;
        
        /// <summary>
        /// Connection made in CreateSink and undone in DetachSink. If the cookie constructor in
        /// CreateSink threw, this field stays null; DetachSink's Disconnect call then fails and its
        /// catch absorbs the exception.
        /// </summary>
        private System.Windows.Forms.AxHost.ConnectionPointCookie cookie;
        
        /// <summary>
        /// Raised only through RaiseOnInput. Outside this class, C# allows only += and -= on an
        /// event, so subscribers cannot invoke it themselves. Input is also the designer's default
        /// event, per the class attribute.
        /// </summary>
        public event _DGlgEvents_InputEventHandler Input;

        /// <summary>
        /// A member named Select here would hide the inherited Control.Select method, so
        /// subscribers attach to SelectEvent; RaiseOnSelectEvent is its only trigger in this class.
        /// </summary>
        public event _DGlgEvents_SelectEventHandler SelectEvent;

        /// <summary>
        /// Ready, VCallback and HCallback use plain System.EventHandler, so their handlers receive
        /// only a sender and an EventArgs. The other seven events pass argument objects of their
        /// own _DGlgEvents_ types.
        /// </summary>
        public event System.EventHandler Ready;
        
        /// <summary>
        /// Separate from SelectEvent, with its own handler and argument types; subscribing to one
        /// does not subscribe to the other.
        /// </summary>
        public event _DGlgEvents_Select2EventHandler Select2;
        
        /// <summary>
        /// Fired by RaiseOnTrace; Trace2 is a distinct event with its own argument type and needs
        /// its own subscription.
        /// </summary>
        public event _DGlgEvents_TraceEventHandler Trace;
        
        /// <summary>
        /// Separate from Input; each has its own delegate type, and RaiseOnInput2 fires only this
        /// one.
        /// </summary>
        public event _DGlgEvents_Input2EventHandler Input2;
        
        /// <summary>
        /// EventHandler-typed, like HCallback; RaiseOnVCallback passes through whatever sender and
        /// EventArgs it receives.
        /// </summary>
        public event System.EventHandler VCallback;
        
        /// <summary>
        /// Fired only by RaiseOnHCallback; it has no payload beyond the EventArgs instance passed
        /// in.
        /// </summary>
        public event System.EventHandler HCallback;
        
        /// <summary>
        /// Counterpart to Trace with its own _DGlgEvents_Trace2EventHandler delegate; handlers for
        /// Trace are not called when this fires.
        /// </summary>
        public event _DGlgEvents_Trace2EventHandler Trace2;
        
        /// <summary>
        /// Fired by RaiseOnAlarm with a _DGlgEvents_AlarmEvent argument. Whether anything reaches
        /// it depends on CreateSink having connected successfully.
        /// </summary>
        public event _DGlgEvents_AlarmEventHandler Alarm;
        
        /// <summary>
        /// The constructor only tells AxHost which class to host and wires the about box. It does
        /// not set ocx, which stays null until AttachInterfaces runs, so calling any member right
        /// after construction throws InvalidActiveXStateException.
        /// </summary>
        public AxGlg() : 
                base("51355695-3873-11cf-ba3f-94de505063c0") {
            // Registers AboutBox as the delegate AxHost uses to show the control's about box.
            // Because AboutBox throws while ocx is null, the about box can be shown only after
            // attachment.
            this.SetAboutBoxDelegate(new System.Windows.Forms.AxHost.AboutBoxDelegate(this.AboutBox));
        }
        
        /// <summary>
        /// String property forwarded to ocx.DrawingFile in both directions. Hidden serialization
        /// visibility keeps the Windows Forms designer from writing this value into generated
        /// initialization code, which matters because reading it throws whenever ocx is null.
        /// DispId 9 is the dispatch id declared for this member.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        public virtual string DrawingFile {
            // Nothing is cached here: each read crosses to the control, so two consecutive reads
            // can differ if the control changed the value in between.
            get {
                // Example: reading DrawingFile before AttachInterfaces has run finds ocx null and
                // throws with member name "DrawingFile" and kind PropertyGet.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawingFile", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DrawingFile;
            }
            // The setter stores nothing locally. The check comes before the assignment, so a value
            // assigned while ocx is null is lost with the exception and is not applied later.
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawingFile", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DrawingFile = value;
            }
        }
        
        /// <summary>
        /// First of five string properties, HProperty0 to HProperty4, with consecutive DispIds 10
        /// to 14. Each accessor only checks ocx and forwards to the member of the same name; the
        /// numeric suffix is not interpreted in this class.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        public virtual string HProperty0 {
            // Example: with ocx attached, the getter returns exactly the string ocx.HProperty0
            // yields; with ocx null, it throws naming "HProperty0" and PropertyGet.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("HProperty0", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.HProperty0;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("HProperty0", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.HProperty0 = value;
            }
        }
        
        /// <summary>
        /// Same pass-through as HProperty0, at DispId 11. The index in the name is fixed at compile
        /// time, so code that picks a slot at run time must switch among these separate properties.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        public virtual string HProperty1 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("HProperty1", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.HProperty1;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("HProperty1", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.HProperty1 = value;
            }
        }
        
        /// <summary>
        /// DispId 12. A null string assigned here is handed to ocx.HProperty2 unchanged, because
        /// the setter performs no validation.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(12)]
        public virtual string HProperty2 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("HProperty2", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.HProperty2;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("HProperty2", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.HProperty2 = value;
            }
        }
        
        /// <summary>
        /// DispId 13, the fourth of the H group. Reads and writes both require an attached ocx.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(13)]
        public virtual string HProperty3 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("HProperty3", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.HProperty3;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("HProperty3", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.HProperty3 = value;
            }
        }
        
        /// <summary>
        /// DispId 14 closes the H group; VProperty0 continues at 15 with the same pass-through
        /// shape.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(14)]
        public virtual string HProperty4 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("HProperty4", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.HProperty4;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("HProperty4", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.HProperty4 = value;
            }
        }
        
        /// <summary>
        /// First of five string properties, VProperty0 to VProperty4, at DispIds 15 to 19. Like the
        /// H group, each simply forwards to the identically named ocx member.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(15)]
        public virtual string VProperty0 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("VProperty0", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.VProperty0;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("VProperty0", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.VProperty0 = value;
            }
        }
        
        /// <summary>
        /// DispId 16. The setter throws PropertySet and the getter throws PropertyGet, so a caller
        /// can tell from the exception which direction failed.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(16)]
        public virtual string VProperty1 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("VProperty1", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.VProperty1;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("VProperty1", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.VProperty1 = value;
            }
        }
        
        /// <summary>
        /// DispId 17. Values round-trip through the control, so what a later read returns is
        /// decided by ocx, not by this wrapper.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(17)]
        public virtual string VProperty2 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("VProperty2", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.VProperty2;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("VProperty2", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.VProperty2 = value;
            }
        }
        
        /// <summary>
        /// DispId 18. Hidden serialization keeps designer-generated code from touching this
        /// property, as it does for every property in the class.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        public virtual string VProperty3 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("VProperty3", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.VProperty3;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("VProperty3", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.VProperty3 = value;
            }
        }
        
        /// <summary>
        /// DispId 19, the last V slot; DLinkName0 follows at 20.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(19)]
        public virtual string VProperty4 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("VProperty4", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.VProperty4;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("VProperty4", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.VProperty4 = value;
            }
        }
        
        /// <summary>
        /// First of five string properties, DLinkName0 to DLinkName4, at DispIds 20 to 24. The
        /// matching-index DLinkValue properties hold doubles at 25 to 29, but this class itself
        /// does not link any name to any value.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(20)]
        public virtual string DLinkName0 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkName0", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DLinkName0;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkName0", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DLinkName0 = value;
            }
        }
        
        /// <summary>
        /// DispId 21. The string goes to ocx.DLinkName1 unchanged on set and comes back as ocx
        /// returns it on get.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(21)]
        public virtual string DLinkName1 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkName1", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DLinkName1;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkName1", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DLinkName1 = value;
            }
        }
        
        /// <summary>
        /// DispId 22. The null check on ocx is the only logic in either accessor.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(22)]
        public virtual string DLinkName2 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkName2", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DLinkName2;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkName2", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DLinkName2 = value;
            }
        }
        
        /// <summary>
        /// DispId 23. Outside code can read or write this only after attachment; before that, both
        /// directions throw.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(23)]
        public virtual string DLinkName3 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkName3", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DLinkName3;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkName3", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DLinkName3 = value;
            }
        }
        
        /// <summary>
        /// DispId 24 closes the DLinkName group.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(24)]
        public virtual string DLinkName4 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkName4", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DLinkName4;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkName4", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DLinkName4 = value;
            }
        }
        
        /// <summary>
        /// Double-typed pass-through, the first of DLinkValue0 to DLinkValue4 at DispIds 25 to 29.
        /// No range or NaN check happens here, so any double, including NaN or infinity, is handed
        /// to the control as given.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(25)]
        public virtual double DLinkValue0 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkValue0", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DLinkValue0;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkValue0", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DLinkValue0 = value;
            }
        }
        
        /// <summary>
        /// DispId 26. Reads return the double ocx.DLinkValue1 yields; nothing is rounded or
        /// converted in this class.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(26)]
        public virtual double DLinkValue1 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkValue1", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DLinkValue1;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkValue1", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DLinkValue1 = value;
            }
        }
        
        /// <summary>
        /// DispId 27. Like its neighbours, it throws InvalidActiveXStateException on either access
        /// while ocx is null.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(27)]
        public virtual double DLinkValue2 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkValue2", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DLinkValue2;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkValue2", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DLinkValue2 = value;
            }
        }
        
        /// <summary>
        /// DispId 28. Values set here are not kept by the wrapper, so reading back depends entirely
        /// on the control.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(28)]
        public virtual double DLinkValue3 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkValue3", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DLinkValue3;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkValue3", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DLinkValue3 = value;
            }
        }
        
        /// <summary>
        /// DispId 29 ends the double group; SLinkName0 starts the next string group at 30.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(29)]
        public virtual double DLinkValue4 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkValue4", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DLinkValue4;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DLinkValue4", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DLinkValue4 = value;
            }
        }
        
        /// <summary>
        /// First of five string properties, SLinkName0 to SLinkName4, at DispIds 30 to 34. The
        /// matching SLinkValue properties that follow are strings too, unlike the double-typed
        /// DLinkValue group.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(30)]
        public virtual string SLinkName0 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkName0", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SLinkName0;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkName0", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SLinkName0 = value;
            }
        }
        
        /// <summary>
        /// DispId 31. Pure forwarding to ocx.SLinkName1 once ocx is set.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(31)]
        public virtual string SLinkName1 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkName1", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SLinkName1;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkName1", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SLinkName1 = value;
            }
        }
        
        /// <summary>
        /// DispId 32. An empty or null string is forwarded unchanged, with no special case here.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(32)]
        public virtual string SLinkName2 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkName2", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SLinkName2;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkName2", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SLinkName2 = value;
            }
        }
        
        /// <summary>
        /// DispId 33. The property is virtual like every public member, so a subclass override that
        /// skips base also skips the ocx check.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(33)]
        public virtual string SLinkName3 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkName3", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SLinkName3;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkName3", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SLinkName3 = value;
            }
        }
        
        /// <summary>
        /// DispId 34, the last SLinkName slot.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(34)]
        public virtual string SLinkName4 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkName4", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SLinkName4;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkName4", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SLinkName4 = value;
            }
        }
        
        /// <summary>
        /// String-typed values, SLinkValue0 to SLinkValue4, at DispIds 35 to 39. Unlike DLinkValue
        /// they carry strings, so numbers written here must already be formatted text.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(35)]
        public virtual string SLinkValue0 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkValue0", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SLinkValue0;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkValue0", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SLinkValue0 = value;
            }
        }
        
        /// <summary>
        /// DispId 36. Both accessors forward directly to the same-named ocx member.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(36)]
        public virtual string SLinkValue1 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkValue1", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SLinkValue1;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkValue1", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SLinkValue1 = value;
            }
        }
        
        /// <summary>
        /// DispId 37. The exception message names "SLinkValue2", which identifies the exact slot
        /// that was touched too early.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(37)]
        public virtual string SLinkValue2 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkValue2", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SLinkValue2;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkValue2", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SLinkValue2 = value;
            }
        }
        
        /// <summary>
        /// DispId 38. Assigning before attachment throws and leaves the control unchanged.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(38)]
        public virtual string SLinkValue3 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkValue3", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SLinkValue3;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkValue3", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SLinkValue3 = value;
            }
        }
        
        /// <summary>
        /// DispId 39 ends the SLinkValue group.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(39)]
        public virtual string SLinkValue4 {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkValue4", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SLinkValue4;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SLinkValue4", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SLinkValue4 = value;
            }
        }
        
        /// <summary>
        /// Single string property at DispId 40. It is followed by three double properties suffixed
        /// X, Y and Z at 41 to 43; each is forwarded independently.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(40)]
        public virtual string GLinkName {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GLinkName", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.GLinkName;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GLinkName", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.GLinkName = value;
            }
        }
        
        /// <summary>
        /// DispId 41. Setting X, Y and Z takes three separate interop calls, and this class does
        /// not group them into one update.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(41)]
        public virtual double GLinkValueX {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GLinkValueX", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.GLinkValueX;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GLinkValueX", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.GLinkValueX = value;
            }
        }
        
        /// <summary>
        /// DispId 42. Same pass-through as GLinkValueX, for the Y member of ocx.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(42)]
        public virtual double GLinkValueY {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GLinkValueY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.GLinkValueY;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GLinkValueY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.GLinkValueY = value;
            }
        }
        
        /// <summary>
        /// DispId 43. Completes the trio; a read returns ocx.GLinkValueZ directly.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(43)]
        public virtual double GLinkValueZ {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GLinkValueZ", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.GLinkValueZ;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GLinkValueZ", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.GLinkValueZ = value;
            }
        }
        
        /// <summary>
        /// String property at DispId 44, forwarded to ocx.PrintFile. This is separate from the
        /// filename parameters taken by Print and PrintExt.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(44)]
        public virtual string PrintFile {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PrintFile", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PrintFile;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PrintFile", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.PrintFile = value;
            }
        }
        
        /// <summary>
        /// Bool property at DispId 1, the lowest id. DispIds 1 to 8 all belong to bool or int
        /// properties, while 9 to 48 are string or double.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        public virtual bool SelectEnabled {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SelectEnabled", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SelectEnabled;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SelectEnabled", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SelectEnabled = value;
            }
        }
        
        /// <summary>
        /// DispId 2. Setting it forwards the bool unchanged to ocx.InputEnabled.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        public virtual bool InputEnabled {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("InputEnabled", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.InputEnabled;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("InputEnabled", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.InputEnabled = value;
            }
        }
        
        /// <summary>
        /// String property at DispId 45, forwarded both ways to ocx.DrawingImageFile.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(45)]
        public virtual string DrawingImageFile {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawingImageFile", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DrawingImageFile;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawingImageFile", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DrawingImageFile = value;
            }
        }
        
        /// <summary>
        /// DispId 3. The spelling SupressErrors must match the interface member it forwards to, so
        /// renaming only this wrapper property would break the forwarding call.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        public virtual bool SupressErrors {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SupressErrors", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SupressErrors;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SupressErrors", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SupressErrors = value;
            }
        }
        
        /// <summary>
        /// String at DispId 46. The URL text is forwarded as is; no parsing or validation happens
        /// here.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(46)]
        public virtual string DrawingURL {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawingURL", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DrawingURL;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawingURL", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DrawingURL = value;
            }
        }
        
        /// <summary>
        /// DispId 47. It is a plain string pass-through like DrawingURL.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(47)]
        public virtual string DataURL {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DataURL", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DataURL;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DataURL", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DataURL = value;
            }
        }
        
        /// <summary>
        /// The only int property, at DispId 4. No range check is made, so zero, negative or very
        /// large values reach ocx.UpdatePeriod exactly as assigned.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        public virtual int UpdatePeriod {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("UpdatePeriod", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.UpdatePeriod;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("UpdatePeriod", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.UpdatePeriod = value;
            }
        }
        
        /// <summary>
        /// DispId 48, the highest property id in the class. It forwards strings to
        /// ocx.SetupDataURL.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(48)]
        public virtual string SetupDataURL {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetupDataURL", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SetupDataURL;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetupDataURL", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SetupDataURL = value;
            }
        }
        
        /// <summary>
        /// Bool at DispId 5. The Trace and Trace2 events are raised through the sink whatever this
        /// holds on the wrapper side; any effect of the flag lies inside the control.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        public virtual bool TraceEnabled {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TraceEnabled", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.TraceEnabled;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TraceEnabled", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.TraceEnabled = value;
            }
        }
        
        /// <summary>
        /// Bool at DispId 6, forwarded to ocx.UseOpenGL.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        public virtual bool UseOpenGL {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("UseOpenGL", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.UseOpenGL;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("UseOpenGL", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.UseOpenGL = value;
            }
        }
        
        /// <summary>
        /// Bool at DispId 7. Like every property here, it is hidden from designer serialization.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        public virtual bool UseMapURL {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("UseMapURL", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.UseMapURL;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("UseMapURL", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.UseMapURL = value;
            }
        }
        
        /// <summary>
        /// Bool at DispId 8. The Alarm event is wired in CreateSink independently of this flag.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        public virtual bool AlarmsEnabled {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AlarmsEnabled", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AlarmsEnabled;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AlarmsEnabled", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AlarmsEnabled = value;
            }
        }
        
        /// <summary>
        /// Forwards all eight arguments in order to ocx.GenerateImageCustom and returns its int.
        /// Compared with GenerateImage, it adds x, y, width, height and gap. The @ before object
        /// only escapes the C# keyword; the parameter is an ordinary int.
        /// </summary>
        public virtual int GenerateImageCustom(int @object, string res_name, int bitmap, int x, int y, int width, int height, int gap) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GenerateImageCustom", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GenerateImageCustom(@object, res_name, bitmap, x, y, width, height, gap);
            return retVal;
        }
        
        /// <summary>
        /// Passes two int viewport arguments, two corner points (x1, y1) and (x2, y2),
        /// selection_type and button through, and returns ocx's int. No ordering of the corners is
        /// imposed here, so swapped corners reach the control exactly as given.
        /// </summary>
        public virtual int CreateSelectionMessage(int top_vp, int selected_vp, double x1, double y1, double x2, double y2, int selection_type, int button) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CreateSelectionMessage", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.CreateSelectionMessage(top_vp, selected_vp, x1, y1, x2, y2, selection_type, button);
            return retVal;
        }
        
        /// <summary>
        /// The parameter is named string and escaped with @. The int result comes straight from
        /// ocx, and its type matches the string_id parameter of FreeStringID.
        /// </summary>
        public virtual int GetStringID(string @string) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetStringID", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetStringID(@string);
            return retVal;
        }
        
        /// <summary>
        /// Void forward. This class tracks no ids, so passing the same value twice, or one never
        /// obtained from GetStringID, reaches ocx.FreeStringID unchanged.
        /// </summary>
        public virtual void FreeStringID(int string_id) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("FreeStringID", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.FreeStringID(string_id);
        }
        
        /// <summary>
        /// Same argument shape as SendMessage, except that param1 is a string rather than an int.
        /// The other six arguments and the int result pass through unchanged.
        /// </summary>
        public virtual int SendMessageStr(int @object, string res_name, string message, string param1, int param2, int param3, int param4) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SendMessageStr", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.SendMessageStr(@object, res_name, message, param1, param2, param3, param4);
            return retVal;
        }
        
        /// <summary>
        /// Returns the string reference the interop call yields for the given container and index,
        /// with no bounds check in this class; an out-of-range index is the control's to handle.
        /// </summary>
        public virtual string GetElementAsString(int container, int index) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetElementAsString", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string retVal = this.ocx.GetElementAsString(container, index);
            return retVal;
        }
        
        /// <summary>
        /// separator1 and separator2 are ints, not chars, so a separator must be supplied as its
        /// numeric code; ExportStrings takes the same four-argument shape.
        /// </summary>
        public virtual int ExportTags(int @object, string filename, int separator1, int separator2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ExportTags", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.ExportTags(@object, filename, separator1, separator2);
            return retVal;
        }
        
        /// <summary>
        /// verbose is an int rather than a bool, so any integer is accepted and forwarded. The int
        /// result is returned as ocx produces it.
        /// </summary>
        public virtual int ImportTags(int @object, string filename, int verbose) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ImportTags", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.ImportTags(@object, filename, verbose);
            return retVal;
        }
        
        /// <summary>
        /// Returns ocx's bool for the given object and tag_source string; nothing is cached, so
        /// each call crosses to the control.
        /// </summary>
        public virtual bool HasTagSource(int @object, string tag_source) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("HasTagSource", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.HasTagSource(@object, tag_source);
            return retVal;
        }
        
        /// <summary>
        /// Same shape as HasTagSource but takes tag_name. Both methods forward directly and return
        /// the control's answer.
        /// </summary>
        public virtual bool HasTagName(int @object, string tag_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("HasTagName", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.HasTagName(@object, tag_name);
            return retVal;
        }
        
        /// <summary>
        /// Parameterless void call forwarded to ocx.UpdateGlg; it differs from Update and UpdateExt
        /// only in the interface member it reaches.
        /// </summary>
        public virtual void UpdateGlg() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("UpdateGlg", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.UpdateGlg();
        }
        
        /// <summary>
        /// Passes two ints, browser and object, to ocx.SetBrowserObject; there is no return value
        /// to check.
        /// </summary>
        public virtual void SetBrowserObject(int browser, int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetBrowserObject", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetBrowserObject(browser, @object);
        }
        
        /// <summary>
        /// Takes three bools and a short mask, all forwarded. Because tag_type_mask is a short,
        /// values above 32767 must be cast and wrap negative: for example, (short)0x8000 is -32768,
        /// and that negative value is what the control receives.
        /// </summary>
        public virtual int GetTagObjectExt(int @object, string search_string, bool by_name, bool unique_tags, bool single_tag, short tag_type_mask) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetTagObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetTagObjectExt(@object, search_string, by_name, unique_tags, single_tag, tag_type_mask);
            return retVal;
        }
        
        /// <summary>
        /// Like GetTagObjectExt, the mask is 16-bit. The bool result is returned without
        /// interpretation.
        /// </summary>
        public virtual bool HasTagExt(int @object, string tag_name, short tag_type_mask) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("HasTagExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.HasTagExt(@object, tag_name, tag_type_mask);
            return retVal;
        }
        
        /// <summary>
        /// Two-argument form with the short mask. The int returned is ocx's, unchanged.
        /// </summary>
        public virtual int QueryTagsExt(int @object, short tag_type_mask) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("QueryTagsExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.QueryTagsExt(@object, tag_type_mask);
            return retVal;
        }
        
        /// <summary>
        /// Forwards one int and returns ocx's int result.
        /// </summary>
        public virtual int CreateAlarmList(int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CreateAlarmList", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.CreateAlarmList(@object);
            return retVal;
        }
        
        /// <summary>
        /// The reserved argument is forwarded whatever value the caller passes; this class neither
        /// fills nor checks it.
        /// </summary>
        public virtual int GetAlarmObjectExt(int @object, string alarm_label, bool single_alarm, int reserved) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetAlarmObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetAlarmObjectExt(@object, alarm_label, single_alarm, reserved);
            return retVal;
        }
        
        /// <summary>
        /// Forwards viewport, res_name and edit_mode and returns the control's bool.
        /// </summary>
        public virtual bool SetEditMode(int viewport, string res_name, bool edit_mode) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetEditMode", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetEditMode(viewport, res_name, edit_mode);
            return retVal;
        }
        
        /// <summary>
        /// Void forward of a viewport int and a resource-name string.
        /// </summary>
        public virtual void SetTraceViewport(int viewport, string res_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetTraceViewport", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetTraceViewport(viewport, res_name);
        }
        
        /// <summary>
        /// x, y and z are passed by reference through to ocx, so the control both sees their
        /// incoming values and can overwrite them. Example: after setting x = 1, y = 2 and z = 3
        /// and calling this, the three variables hold whatever the control wrote, not necessarily
        /// 1, 2 and 3.
        /// </summary>
        public virtual void TranslatePointOriginExt(int from_viewport, int to_viewport, ref double x, ref double y, ref double z) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TranslatePointOriginExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.TranslatePointOriginExt(from_viewport, to_viewport, ref x, ref y, ref z);
        }
        
        /// <summary>
        /// Void method whose results come back only through the three ref doubles; the caller must
        /// pass assigned variables, as C# requires for ref arguments.
        /// </summary>
        public virtual void GetGResource(string res_name, ref double x, ref double y, ref double z) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetGResource", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.GetGResource(res_name, ref x, ref y, ref z);
        }
        
        /// <summary>
        /// Same as GetGResource but with a leading int object argument; the ref doubles are
        /// forwarded identically.
        /// </summary>
        public virtual void GetGResourceExt(int @object, string res_name, ref double x, ref double y, ref double z) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetGResourceExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.GetGResourceExt(@object, res_name, ref x, ref y, ref z);
        }
        
        /// <summary>
        /// Returns nothing directly; x, y and z receive whatever ocx.GetGTag writes for res_name.
        /// </summary>
        public virtual void GetGTag(string res_name, ref double x, ref double y, ref double z) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetGTag", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.GetGTag(res_name, ref x, ref y, ref z);
        }
        
        /// <summary>
        /// Adds the int object argument to GetGTag's shape; the three ref doubles flow through
        /// unchanged in both directions.
        /// </summary>
        public virtual void GetGTagExt(int @object, string res_name, ref double x, ref double y, ref double z) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetGTagExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.GetGTagExt(@object, res_name, ref x, ref y, ref z);
        }
        
        /// <summary>
        /// Yields two things: ocx's bool result and whatever ocx writes into elevation. lon and lat
        /// are passed by value; only elevation is by reference.
        /// </summary>
        public virtual bool GISGetElevation(int @object, string res_name, string layer_name, double lon, double lat, ref double elevation) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GISGetElevation", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.GISGetElevation(@object, res_name, layer_name, lon, lat, ref elevation);
            return retVal;
        }
        
        /// <summary>
        /// Forwards an object and a resource name and returns ocx's int.
        /// </summary>
        public virtual int GISGetDataset(int @object, string res_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GISGetDataset", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GISGetDataset(@object, res_name);
            return retVal;
        }
        
        /// <summary>
        /// Parameterless bool forward. IsDemo, IsDemoExt and IsDemoInt are three separate interop
        /// members, each forwarded with no logic of its own.
        /// </summary>
        public virtual bool IsDemoInt() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("IsDemoInt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.IsDemoInt();
            return retVal;
        }
        
        /// <summary>
        /// Also reached through the delegate registered in the constructor, so the about-box
        /// request that delegate serves throws InvalidActiveXStateException until ocx is set.
        /// </summary>
        public virtual void AboutBox() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AboutBox", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AboutBox();
        }
        
        /// <summary>
        /// Mirrors ExportTags: the same argument types, with integer separators, forwarded to
        /// ocx.ExportStrings.
        /// </summary>
        public virtual int ExportStrings(int @object, string filename, int separator1, int separator2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ExportStrings", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.ExportStrings(@object, filename, separator1, separator2);
            return retVal;
        }
        
        /// <summary>
        /// All four param arguments are ints; SendMessageStr is the variant whose param1 is a
        /// string. The int result is ocx's.
        /// </summary>
        public virtual int SendMessage(int @object, string res_name, string message, int param1, int param2, int param3, int param4) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SendMessage", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.SendMessage(@object, res_name, message, param1, param2, param3, param4);
            return retVal;
        }
        
        /// <summary>
        /// Mirrors ImportTags, with an int verbose flag, forwarded to ocx.ImportStrings.
        /// </summary>
        public virtual int ImportStrings(int @object, string filename, int verbose) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ImportStrings", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.ImportStrings(@object, filename, verbose);
            return retVal;
        }
        
        /// <summary>
        /// Forwards container, pos_index and new_object and returns the bool from the control; no
        /// index checking happens here.
        /// </summary>
        public virtual bool SetElementExt(int container, int pos_index, int new_object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetElementExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetElementExt(container, pos_index, new_object);
            return retVal;
        }
        
        /// <summary>
        /// Void forward of object and res_name to ocx.ChangeObject.
        /// </summary>
        public virtual void ChangeObject(int @object, string res_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ChangeObject", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ChangeObject(@object, res_name);
        }
        
        /// <summary>
        /// The unique_tags bool is forwarded as given, and the int result is returned unchanged.
        /// </summary>
        public virtual int CreateTagList(int @object, bool unique_tags) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CreateTagList", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.CreateTagList(@object, unique_tags);
            return retVal;
        }
        
        /// <summary>
        /// Forwards tag_name only and returns ocx's double. GetDTagExt is the variant that takes a
        /// leading object int.
        /// </summary>
        public virtual double GetDTag(string tag_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetDTag", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double retVal = this.ocx.GetDTag(tag_name);
            return retVal;
        }
        
        /// <summary>
        /// Adds the int object argument to GetDTag's call; the double result passes through
        /// unconverted.
        /// </summary>
        public virtual double GetDTagExt(int @object, string tag_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetDTagExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double retVal = this.ocx.GetDTagExt(@object, tag_name);
            return retVal;
        }
        
        /// <summary>
        /// String counterpart of GetDTag; the returned reference is whatever ocx.GetSTag yields.
        /// </summary>
        public virtual string GetSTag(string tag_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetSTag", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string retVal = this.ocx.GetSTag(tag_name);
            return retVal;
        }
        
        /// <summary>
        /// Object-qualified form of GetSTag, with the same forwarding.
        /// </summary>
        public virtual string GetSTagExt(int @object, string tag_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetSTagExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string retVal = this.ocx.GetSTagExt(@object, tag_name);
            return retVal;
        }
        
        /// <summary>
        /// Each of GetXTag, GetYTag and GetZTag makes its own interop call, so reading three
        /// coordinates this way costs three crossings, whereas GetGTag takes three ref doubles in
        /// one call.
        /// </summary>
        public virtual double GetXTag(string tag_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetXTag", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double retVal = this.ocx.GetXTag(tag_name);
            return retVal;
        }
        
        /// <summary>
        /// Adds the object argument to GetXTag; the double is returned directly.
        /// </summary>
        public virtual double GetXTagExt(int @object, string tag_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetXTagExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double retVal = this.ocx.GetXTagExt(@object, tag_name);
            return retVal;
        }
        
        /// <summary>
        /// Y member of the X/Y/Z trio; it forwards tag_name and returns ocx's double.
        /// </summary>
        public virtual double GetYTag(string tag_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetYTag", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double retVal = this.ocx.GetYTag(tag_name);
            return retVal;
        }
        
        /// <summary>
        /// Object-qualified Y read, forwarded like GetXTagExt.
        /// </summary>
        public virtual double GetYTagExt(int @object, string tag_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetYTagExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double retVal = this.ocx.GetYTagExt(@object, tag_name);
            return retVal;
        }
        
        /// <summary>
        /// Z member of the trio, a single interop call returning a double.
        /// </summary>
        public virtual double GetZTag(string tag_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetZTag", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double retVal = this.ocx.GetZTag(tag_name);
            return retVal;
        }
        
        /// <summary>
        /// Object-qualified Z read, identical in shape to GetXTagExt and GetYTagExt.
        /// </summary>
        public virtual double GetZTagExt(int @object, string tag_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetZTagExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double retVal = this.ocx.GetZTagExt(@object, tag_name);
            return retVal;
        }
        
        /// <summary>
        /// Forwards tag_name, dvalue and if_changed and returns ocx's bool. The if_changed flag is
        /// passed through and not acted on here.
        /// </summary>
        public virtual bool SetDTag(string tag_name, double dvalue, bool if_changed) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetDTag", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetDTag(tag_name, dvalue, if_changed);
            return retVal;
        }
        
        /// <summary>
        /// Adds the leading object int to SetDTag; the other three arguments and the bool result
        /// pass straight through.
        /// </summary>
        public virtual bool SetDTagExt(int @object, string tag_name, double dvalue, bool if_changed) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetDTagExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetDTagExt(@object, tag_name, dvalue, if_changed);
            return retVal;
        }
        
        /// <summary>
        /// String-valued form of SetDTag; a null svalue is forwarded unchanged.
        /// </summary>
        public virtual bool SetSTag(string tag_name, string svalue, bool if_changed) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetSTag", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetSTag(tag_name, svalue, if_changed);
            return retVal;
        }
        
        /// <summary>
        /// Object-qualified SetSTag, forwarded with the same four-argument order.
        /// </summary>
        public virtual bool SetSTagExt(int @object, string tag_name, string svalue, bool if_changed) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetSTagExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetSTagExt(@object, tag_name, svalue, if_changed);
            return retVal;
        }
        
        /// <summary>
        /// Takes three doubles plus if_changed in one call, rather than three separate sets; all
        /// five values go to ocx.SetGTag together.
        /// </summary>
        public virtual bool SetGTag(string tag_name, double dvalue1, double dvalue2, double dvalue3, bool if_changed) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetGTag", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetGTag(tag_name, dvalue1, dvalue2, dvalue3, if_changed);
            return retVal;
        }
        
        /// <summary>
        /// Object-qualified SetGTag; all six arguments are forwarded in order.
        /// </summary>
        public virtual bool SetGTagExt(int @object, string tag_name, double dvalue1, double dvalue2, double dvalue3, bool if_changed) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetGTagExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetGTagExt(@object, tag_name, dvalue1, dvalue2, dvalue3, if_changed);
            return retVal;
        }
        
        /// <summary>
        /// Like SetDResourceExt but with the extra if_changed bool. The two methods reach different
        /// ocx members, so switching between them changes which interop call runs.
        /// </summary>
        public virtual bool SetDResourceIfExt(int @object, string resource_name, double dvalue, bool if_changed) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetDResourceIfExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetDResourceIfExt(@object, resource_name, dvalue, if_changed);
            return retVal;
        }
        
        /// <summary>
        /// String form with if_changed; it returns the control's bool unchanged.
        /// </summary>
        public virtual bool SetSResourceIfExt(int @object, string resource_name, string svalue, bool if_changed) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetSResourceIfExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetSResourceIfExt(@object, resource_name, svalue, if_changed);
            return retVal;
        }
        
        /// <summary>
        /// Three doubles and if_changed, forwarded to ocx.SetGResourceIfExt in one call.
        /// </summary>
        public virtual bool SetGResourceIfExt(int @object, string resource_name, double dvalue1, double dvalue2, double dvalue3, bool if_changed) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetGResourceIfExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetGResourceIfExt(@object, resource_name, dvalue1, dvalue2, dvalue3, if_changed);
            return retVal;
        }
        
        /// <summary>
        /// ovalue is an int passed as is; this class does not check that it refers to anything.
        /// </summary>
        public virtual bool SetResourceFromObjectIfExt(int @object, string resource_name, int ovalue, bool if_changed) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetResourceFromObjectIfExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetResourceFromObjectIfExt(@object, resource_name, ovalue, if_changed);
            return retVal;
        }
        
        /// <summary>
        /// The format string and dvalue both go to the control; no .NET formatting of dvalue
        /// happens in this class.
        /// </summary>
        public virtual bool SetSResourceFromDIfExt(int @object, string resource_name, string format, double dvalue, bool if_changed) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetSResourceFromDIfExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetSResourceFromDIfExt(@object, resource_name, format, dvalue, if_changed);
            return retVal;
        }
        
        /// <summary>
        /// The @ escapes a parameter named string. The int index is returned exactly as ocx
        /// computes it.
        /// </summary>
        public virtual int GetStringIndexExt(int container, string @string) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetStringIndexExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetStringIndexExt(container, @string);
            return retVal;
        }
        
        /// <summary>
        /// Forwards six arguments, including the double gap and two bools, and returns ocx's bool.
        /// </summary>
        public virtual bool LayoutObjectsExt(int @object, int sel_elem, int type, double gap, bool use_box, bool process_subobjects) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("LayoutObjectsExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.LayoutObjectsExt(@object, sel_elem, type, gap, use_box, process_subobjects);
            return retVal;
        }
        
        /// <summary>
        /// Extends SaveImage with x, y, width, height and gap. filename and format are forwarded
        /// untouched, so any path handling is the control's.
        /// </summary>
        public virtual bool SaveImageCustom(int @object, string res_name, string filename, int format, int x, int y, int width, int height, int gap) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SaveImageCustom", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SaveImageCustom(@object, res_name, filename, format, x, y, width, height, gap);
            return retVal;
        }
        
        /// <summary>
        /// Returns the int from ocx.GetGlgMajorVersion; together with GetGlgMinorVersion, it is two
        /// separate calls.
        /// </summary>
        public virtual int GetGlgMajorVersion() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetGlgMajorVersion", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetGlgMajorVersion();
            return retVal;
        }
        
        /// <summary>
        /// Minor counterpart of GetGlgMajorVersion, forwarded the same way.
        /// </summary>
        public virtual int GetGlgMinorVersion() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetGlgMinorVersion", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetGlgMinorVersion();
            return retVal;
        }
        
        /// <summary>
        /// Forwards container and name and returns ocx's int. It reaches a different interop member
        /// than FindNamedObjectExt, although the argument shape is the same.
        /// </summary>
        public virtual int GetNamedObjectExt(int container, string name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetNamedObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetNamedObjectExt(container, name);
            return retVal;
        }
        
        /// <summary>
        /// Returns the int the control reports for the given object within the given container.
        /// </summary>
        public virtual int GetIndexExt(int container, int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetIndexExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetIndexExt(container, @object);
            return retVal;
        }
        
        /// <summary>
        /// Forwards old_index and new_index without range checks and returns the control's bool.
        /// </summary>
        public virtual bool ReorderElementExt(int container, int old_index, int new_index) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ReorderElementExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.ReorderElementExt(container, old_index, new_index);
            return retVal;
        }
        
        /// <summary>
        /// Object-valued resource set: ovalue is an int forwarded alongside the resource name.
        /// SetResourceFromObjectExt has the same shape but calls a different member.
        /// </summary>
        public virtual bool SetResourceObjectExt(int @object, string resource_name, int ovalue) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetResourceObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetResourceObjectExt(@object, resource_name, ovalue);
            return retVal;
        }
        
        /// <summary>
        /// Parameterless string forward; the result comes from the control's current state, not
        /// from anything stored here.
        /// </summary>
        public virtual string GetSelectionName() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetSelectionName", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string retVal = this.ocx.GetSelectionName();
            return retVal;
        }
        
        /// <summary>
        /// Returns a short, the only short-typed result in the class, straight from
        /// ocx.GetSelectionButton.
        /// </summary>
        public virtual short GetSelectionButton() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetSelectionButton", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            short retVal = this.ocx.GetSelectionButton();
            return retVal;
        }
        
        /// <summary>
        /// Three bool switches are forwarded; the int result is returned unchanged.
        /// </summary>
        public virtual int CreateResourceListExt(int @object, bool list_named_res, bool list_def_attr, bool list_aliases) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CreateResourceListExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.CreateResourceListExt(@object, list_named_res, list_def_attr, list_aliases);
            return retVal;
        }
        
        /// <summary>
        /// Forwards object and resource name and returns an int from ocx.GetLResourceExt.
        /// </summary>
        public virtual int GetLResourceExt(int @object, string resource_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetLResourceExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetLResourceExt(@object, resource_name);
            return retVal;
        }
        
        /// <summary>
        /// Four ints (object, xform, coord_type, parent) go to ocx.TransformObjectExt, and its bool
        /// comes back.
        /// </summary>
        public virtual bool TransformObjectExt(int @object, int xform, int coord_type, int parent) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TransformObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.TransformObjectExt(@object, xform, coord_type, parent);
            return retVal;
        }
        
        /// <summary>
        /// Forwards object and type and returns ocx's int.
        /// </summary>
        public virtual int CreatePointArrayExt(int @object, int type) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CreatePointArrayExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.CreatePointArrayExt(@object, type);
            return retVal;
        }
        
        /// <summary>
        /// Parameterless int forward of ocx.GetMessageObject.
        /// </summary>
        public virtual int GetMessageObject() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetMessageObject", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetMessageObject();
            return retVal;
        }
        
        /// <summary>
        /// Parameterless int forward; it pairs with GetSelectionName and GetSelectionButton only in
        /// naming, since each is an independent call.
        /// </summary>
        public virtual int GetSelectionObject() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetSelectionObject", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetSelectionObject();
            return retVal;
        }
        
        /// <summary>
        /// type is a short and value a double; both pass unchanged to ocx.SetZoom along with object
        /// and res_name.
        /// </summary>
        public virtual bool SetZoom(int @object, string res_name, short type, double value) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetZoom", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetZoom(@object, res_name, type, value);
            return retVal;
        }
        
        /// <summary>
        /// Forwards a coordinate-type int and three doubles and returns the control's bool.
        /// </summary>
        public virtual bool MoveObjectByExt(int @object, int coord_type, double x, double y, double z) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MoveObjectByExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.MoveObjectByExt(@object, coord_type, x, y, z);
            return retVal;
        }
        
        /// <summary>
        /// Passes start and end points as six separate doubles, in start-then-end order, to
        /// ocx.MoveObjectExt.
        /// </summary>
        public virtual bool MoveObjectExt(int @object, int coord_type, double start_x, double start_y, double start_z, double end_x, double end_y, double end_z) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MoveObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.MoveObjectExt(@object, coord_type, start_x, start_y, start_z, end_x, end_y, end_z);
            return retVal;
        }
        
        /// <summary>
        /// Nine arguments in fixed order: object, coord_type, centre x/y/z, around_box_center, then
        /// x/y/z scales. All are forwarded, and no scale is checked for zero here.
        /// </summary>
        public virtual bool ScaleObjectExt(int @object, int coord_type, double center_x, double center_y, double center_z, bool around_box_center, double x_scale, double y_scale, double z_scale) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ScaleObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.ScaleObjectExt(@object, coord_type, center_x, center_y, center_z, around_box_center, x_scale, y_scale, z_scale);
            return retVal;
        }
        
        /// <summary>
        /// Same argument layout as ScaleObjectExt, with angles in place of scale factors; no unit
        /// conversion is applied in this class.
        /// </summary>
        public virtual bool RotateObjectExt(int @object, int coord_type, double center_x, double center_y, double center_z, bool around_box_center, double x_angle, double y_angle, double z_angle) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RotateObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.RotateObjectExt(@object, coord_type, center_x, center_y, center_z, around_box_center, x_angle, y_angle, z_angle);
            return retVal;
        }
        
        /// <summary>
        /// anchoring is an int forwarded as given, alongside the three position doubles.
        /// </summary>
        public virtual bool PositionObjectExt(int @object, int coord_type, int anchoring, double x, double y, double z) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PositionObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.PositionObjectExt(@object, coord_type, anchoring, x, y, z);
            return retVal;
        }
        
        /// <summary>
        /// Two corner points and keep_ratio are forwarded; the bool result is the control's.
        /// </summary>
        public virtual bool FitObjectExt(int @object, int coord_type, double x1, double y1, double z1, double x2, double y2, double z2, bool keep_ratio) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("FitObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.FitObjectExt(@object, coord_type, x1, y1, z1, x2, y2, z2, keep_ratio);
            return retVal;
        }
        
        /// <summary>
        /// inside_vp is a bool here. The screen values go in by value, and the world values come
        /// back through the three ref doubles.
        /// </summary>
        public virtual bool ScreenToWorldExt(int @object, bool inside_vp, double screen_x, double screen_y, double screen_z, ref double world_x, ref double world_y, ref double world_z) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ScreenToWorldExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.ScreenToWorldExt(@object, inside_vp, screen_x, screen_y, screen_z, ref world_x, ref world_y, ref world_z);
            return retVal;
        }
        
        /// <summary>
        /// Unlike ScreenToWorldExt, inside_vp here is an int, so callers pass a number rather than
        /// true or false. The screen coordinates are returned through ref.
        /// </summary>
        public virtual bool WorldToScreenExt(int @object, int inside_vp, double world_x, double world_y, double world_z, ref double screen_x, ref double screen_y, ref double screen_z) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("WorldToScreenExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.WorldToScreenExt(@object, inside_vp, world_x, world_y, world_z, ref screen_x, ref screen_y, ref screen_z);
            return retVal;
        }
        
        /// <summary>
        /// Six ref doubles receive the two corners written by ocx.GetBoxExt; the bool return value
        /// is separate from them.
        /// </summary>
        public virtual bool GetBoxExt(int @object, ref double x1, ref double y1, ref double z1, ref double x2, ref double y2, ref double z2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetBoxExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.GetBoxExt(@object, ref x1, ref y1, ref z1, ref x2, ref y2, ref z2);
            return retVal;
        }
        
        /// <summary>
        /// Returns ocx's int for the object; this class keeps no reference to it.
        /// </summary>
        public virtual int GetDrawingMatrixExt(int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetDrawingMatrixExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetDrawingMatrixExt(@object);
            return retVal;
        }
        
        /// <summary>
        /// Single int in, int out, forwarded to ocx.CreateInversedMatrixExt.
        /// </summary>
        public virtual int CreateInversedMatrixExt(int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CreateInversedMatrixExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.CreateInversedMatrixExt(@object);
            return retVal;
        }
        
        /// <summary>
        /// Same argument shape as CreateSelectionExt but calls a different interop member; both
        /// return ints unchanged.
        /// </summary>
        public virtual int CreateSelectionNamesExt(int top_vp, int selected_vp, double x1, double y1, double x2, double y2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CreateSelectionNamesExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.CreateSelectionNamesExt(top_vp, selected_vp, x1, y1, x2, y2);
            return retVal;
        }
        
        /// <summary>
        /// Forwards two viewports and two corner points and returns ocx's int.
        /// </summary>
        public virtual int CreateSelectionExt(int top_vp, int selected_vp, double x1, double y1, double x2, double y2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CreateSelectionExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.CreateSelectionExt(top_vp, selected_vp, x1, y1, x2, y2);
            return retVal;
        }
        
        /// <summary>
        /// coord_to_lat_lon is forwarded as given. Input coordinates go by value, and outputs come
        /// back through x2, y2 and z2 by reference.
        /// </summary>
        public virtual bool GISConvert(int @object, string res_name, int coord_type, bool coord_to_lat_lon, double x1, double y1, double z1, ref double x2, ref double y2, ref double z2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GISConvert", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.GISConvert(@object, res_name, coord_type, coord_to_lat_lon, x1, y1, z1, ref x2, ref y2, ref z2);
            return retVal;
        }
        
        /// <summary>
        /// Void: the transformed point is delivered only through the ref doubles x2, y2 and z2,
        /// while x1, y1 and z1 are passed by value.
        /// </summary>
        public virtual void TransformPointExt(int matrix, double x1, double y1, double z1, ref double x2, ref double y2, ref double z2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TransformPointExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.TransformPointExt(matrix, x1, y1, z1, ref x2, ref y2, ref z2);
        }
        
        /// <summary>
        /// Four-argument form; SaveImageCustom adds region and gap parameters. The bool result is
        /// returned unchanged.
        /// </summary>
        public virtual bool SaveImage(int @object, string res_name, string filename, int format) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SaveImage", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SaveImage(@object, res_name, filename, format);
            return retVal;
        }
        
        /// <summary>
        /// Three-argument form of GenerateImageCustom; bitmap is an int passed through.
        /// </summary>
        public virtual int GenerateImage(int @object, string res_name, int bitmap) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GenerateImage", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GenerateImage(@object, res_name, bitmap);
            return retVal;
        }
        
        /// <summary>
        /// Forwards two object/name pairs and returns the control's bool.
        /// </summary>
        public virtual bool SetGISZoom(int @object, string res_name, int gis_object, string gis_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetGISZoom", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetGISZoom(@object, res_name, gis_object, gis_name);
            return retVal;
        }
        
        /// <summary>
        /// Returns ocx's bool for the object and resource name, with no caching.
        /// </summary>
        public virtual bool HasResourceObject(int @object, string resource_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("HasResourceObject", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.HasResourceObject(@object, resource_name);
            return retVal;
        }
        
        /// <summary>
        /// Single-object forward that returns ocx's bool.
        /// </summary>
        public virtual bool UnconstrainObjectExt(int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("UnconstrainObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.UnconstrainObjectExt(@object);
            return retVal;
        }
        
        /// <summary>
        /// Returns an int from ocx.SuspendObjectExt; ReleaseObjectExt takes an int named
        /// suspend_info, but this class does not link the two calls.
        /// </summary>
        public virtual int SuspendObjectExt(int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SuspendObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.SuspendObjectExt(@object);
            return retVal;
        }
        
        /// <summary>
        /// Void forward of object and suspend_info; nothing here checks that the value came from
        /// SuspendObjectExt.
        /// </summary>
        public virtual void ReleaseObjectExt(int @object, int suspend_info) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ReleaseObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ReleaseObjectExt(@object, suspend_info);
        }
        
        /// <summary>
        /// Int in, int out, via ocx.GetParentExt.
        /// </summary>
        public virtual int GetParentExt(int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetParentExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetParentExt(@object);
            return retVal;
        }
        
        /// <summary>
        /// Void forward taking only a container int.
        /// </summary>
        public virtual void InverseExt(int container) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("InverseExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.InverseExt(container);
        }
        
        /// <summary>
        /// Object-qualified form of GetDResource; the double result passes through.
        /// </summary>
        public virtual double GetDResourceExt(int @object, string resource_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetDResourceExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double retVal = this.ocx.GetDResourceExt(@object, resource_name);
            return retVal;
        }
        
        /// <summary>
        /// Returns the string reference from ocx.GetSResourceExt as is.
        /// </summary>
        public virtual string GetSResourceExt(int @object, string resource_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetSResourceExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string retVal = this.ocx.GetSResourceExt(@object, resource_name);
            return retVal;
        }
        
        /// <summary>
        /// Each of the X, Y and Z resource reads is its own call; GetGResourceExt instead returns
        /// all three through ref in one call.
        /// </summary>
        public virtual double GetXResourceExt(int @object, string resource_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetXResourceExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double retVal = this.ocx.GetXResourceExt(@object, resource_name);
            return retVal;
        }
        
        /// <summary>
        /// Y member, forwarded like GetXResourceExt.
        /// </summary>
        public virtual double GetYResourceExt(int @object, string resource_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetYResourceExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double retVal = this.ocx.GetYResourceExt(@object, resource_name);
            return retVal;
        }
        
        /// <summary>
        /// Z member, completing the trio.
        /// </summary>
        public virtual double GetZResourceExt(int @object, string resource_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetZResourceExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double retVal = this.ocx.GetZResourceExt(@object, resource_name);
            return retVal;
        }
        
        /// <summary>
        /// Forwards the double and returns ocx's bool. The IfExt variant adds an if_changed flag
        /// and reaches a different member.
        /// </summary>
        public virtual bool SetDResourceExt(int @object, string resource_name, double dvalue) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetDResourceExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetDResourceExt(@object, resource_name, dvalue);
            return retVal;
        }
        
        /// <summary>
        /// String form; a null svalue is forwarded as is.
        /// </summary>
        public virtual bool SetSResourceExt(int @object, string resource_name, string svalue) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetSResourceExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetSResourceExt(@object, resource_name, svalue);
            return retVal;
        }
        
        /// <summary>
        /// Sets three doubles in one call to ocx.SetGResourceExt.
        /// </summary>
        public virtual bool SetGResourceExt(int @object, string resource_name, double dvalue1, double dvalue2, double dvalue3) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetGResourceExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetGResourceExt(@object, resource_name, dvalue1, dvalue2, dvalue3);
            return retVal;
        }
        
        /// <summary>
        /// Object-qualified form of Update, forwarded as a void call.
        /// </summary>
        public virtual void UpdateExt(int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("UpdateExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.UpdateExt(@object);
        }
        
        /// <summary>
        /// Like Print, but with a leading object argument; all other arguments keep the same order.
        /// </summary>
        public virtual bool PrintExt(int @object, string filename, double x, double y, double width, double height, bool portrait, bool stretch) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PrintExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.PrintExt(@object, filename, x, y, width, height, portrait, stretch);
            return retVal;
        }
        
        /// <summary>
        /// type, name and four int data values are forwarded, and the int result is returned
        /// unchanged.
        /// </summary>
        public virtual int CreateObjectExt(int type, string name, int data1, int data2, int data3, int data4) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CreateObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.CreateObjectExt(type, name, data1, data2, data3, data4);
            return retVal;
        }
        
        /// <summary>
        /// Same argument shape as SetResourceObjectExt but forwards to
        /// ocx.SetResourceFromObjectExt; the two are distinct interop members.
        /// </summary>
        public virtual bool SetResourceFromObjectExt(int @object, string resource_name, int ovalue) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetResourceFromObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetResourceFromObjectExt(@object, resource_name, ovalue);
            return retVal;
        }
        
        /// <summary>
        /// Object-qualified SetSResourceFromD; format and dvalue are handed to the control
        /// unformatted.
        /// </summary>
        public virtual bool SetSResourceFromDExt(int @object, string resource_name, string format, double dvalue) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetSResourceFromDExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetSResourceFromDExt(@object, resource_name, format, dvalue);
            return retVal;
        }
        
        /// <summary>
        /// Returns the string ocx builds from template_name and resource_index; no string work
        /// happens in this class.
        /// </summary>
        public virtual string CreateIndexedName(string template_name, int resource_index) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CreateIndexedName", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string retVal = this.ocx.CreateIndexedName(template_name, resource_index);
            return retVal;
        }
        
        /// <summary>
        /// No object argument; SetSResourceFromDExt is the form that takes one.
        /// </summary>
        public virtual bool SetSResourceFromD(string resource_name, string format, double dvalue) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetSResourceFromD", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetSResourceFromD(resource_name, format, dvalue);
            return retVal;
        }
        
        /// <summary>
        /// Int in, int out, forwarded to ocx.GetNumParentsExt.
        /// </summary>
        public virtual int GetNumParentsExt(int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetNumParentsExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetNumParentsExt(@object);
            return retVal;
        }
        
        /// <summary>
        /// Parameterless bool forward; see IsDemoInt for its two siblings.
        /// </summary>
        public virtual bool IsDemoExt() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("IsDemoExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.IsDemoExt();
            return retVal;
        }
        
        /// <summary>
        /// Third parameterless bool member of that set, forwarded to ocx.IsDemo.
        /// </summary>
        public virtual bool IsDemo() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("IsDemo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.IsDemo();
            return retVal;
        }
        
        /// <summary>
        /// Forwards container then object, in that order, and returns ocx's bool.
        /// </summary>
        public virtual bool AddObjectToTopExt(int container, int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddObjectToTopExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.AddObjectToTopExt(container, @object);
            return retVal;
        }
        
        /// <summary>
        /// Same argument order as AddObjectToTopExt, reaching ocx.AddObjectToBottomExt.
        /// </summary>
        public virtual bool AddObjectToBottomExt(int container, int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddObjectToBottomExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.AddObjectToBottomExt(container, @object);
            return retVal;
        }
        
        /// <summary>
        /// The index argument goes last, after container and object; nothing here checks its range.
        /// </summary>
        public virtual bool AddObjectAtExt(int container, int @object, int index) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddObjectAtExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.AddObjectAtExt(container, @object, index);
            return retVal;
        }
        
        /// <summary>
        /// Container-only forward returning a bool.
        /// </summary>
        public virtual bool DeleteTopObjectExt(int container) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DeleteTopObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.DeleteTopObjectExt(container);
            return retVal;
        }
        
        /// <summary>
        /// Container-only forward to ocx.DeleteBottomObjectExt.
        /// </summary>
        public virtual bool DeleteBottomObjectExt(int container) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DeleteBottomObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.DeleteBottomObjectExt(container);
            return retVal;
        }
        
        /// <summary>
        /// Index-based delete; the index is forwarded unchecked.
        /// </summary>
        public virtual bool DeleteObjectAtExt(int container, int index) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DeleteObjectAtExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.DeleteObjectAtExt(container, index);
            return retVal;
        }
        
        /// <summary>
        /// Deletes by object rather than by index; both ints are forwarded.
        /// </summary>
        public virtual bool DeleteThisObjectExt(int container, int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DeleteThisObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.DeleteThisObjectExt(container, @object);
            return retVal;
        }
        
        /// <summary>
        /// Returns ocx's bool for whether the container call reports the object.
        /// </summary>
        public virtual bool ContainsObjectExt(int container, int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ContainsObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.ContainsObjectExt(container, @object);
            return retVal;
        }
        
        /// <summary>
        /// Returns the int ocx.GetElementExt yields for container and index; GetElementAsString is
        /// the string-returning sibling.
        /// </summary>
        public virtual int GetElementExt(int container, int index) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetElementExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetElementExt(container, index);
            return retVal;
        }
        
        /// <summary>
        /// Single-argument double read with no object parameter; GetDResourceExt is the
        /// object-qualified form.
        /// </summary>
        public virtual double GetDResource(string resource_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetDResource", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double retVal = this.ocx.GetDResource(resource_name);
            return retVal;
        }
        
        /// <summary>
        /// String read without an object argument, forwarded to ocx.GetSResource.
        /// </summary>
        public virtual string GetSResource(string resource_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetSResource", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string retVal = this.ocx.GetSResource(resource_name);
            return retVal;
        }
        
        /// <summary>
        /// X read without an object argument, a separate call from the Y and Z reads.
        /// </summary>
        public virtual double GetXResource(string resource_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetXResource", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double retVal = this.ocx.GetXResource(resource_name);
            return retVal;
        }
        
        /// <summary>
        /// Y counterpart, forwarded identically.
        /// </summary>
        public virtual double GetYResource(string resource_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetYResource", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double retVal = this.ocx.GetYResource(resource_name);
            return retVal;
        }
        
        /// <summary>
        /// Z counterpart, forwarded identically.
        /// </summary>
        public virtual double GetZResource(string resource_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetZResource", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double retVal = this.ocx.GetZResource(resource_name);
            return retVal;
        }
        
        /// <summary>
        /// Parameterless void forward. It is public virtual but keeps the same name as the
        /// inherited Control.Update, so it hides that method.
        /// </summary>
        public virtual void Update() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Update", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Update();
        }
        
        /// <summary>
        /// Seven arguments in fixed order, ending with the two bools portrait and stretch; the bool
        /// result is returned unchanged.
        /// </summary>
        public virtual bool Print(string filename, double x, double y, double width, double height, bool portrait, bool stretch) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Print", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.Print(filename, x, y, width, height, portrait, stretch);
            return retVal;
        }
        
        /// <summary>
        /// Two-argument double set returning ocx's bool.
        /// </summary>
        public virtual bool SetDResource(string resource_name, double dvalue) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetDResource", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetDResource(resource_name, dvalue);
            return retVal;
        }
        
        /// <summary>
        /// Two-argument string set forwarded to ocx.SetSResource.
        /// </summary>
        public virtual bool SetSResource(string resource_name, string svalue) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetSResource", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetSResource(resource_name, svalue);
            return retVal;
        }
        
        /// <summary>
        /// Three doubles in one call, forwarded with the resource name.
        /// </summary>
        public virtual bool SetGResource(string resource_name, double dvalue1, double dvalue2, double dvalue3) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetGResource", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetGResource(resource_name, dvalue1, dvalue2, dvalue3);
            return retVal;
        }
        
        /// <summary>
        /// Parameterless int forward of ocx.GetViewportExt.
        /// </summary>
        public virtual int GetViewportExt() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetViewportExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetViewportExt();
            return retVal;
        }
        
        /// <summary>
        /// Forwards the viewport int and returns ocx's bool; the wrapper stores nothing, so
        /// GetViewportExt again asks the control.
        /// </summary>
        public virtual bool SetViewportExt(int viewport) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetViewportExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetViewportExt(viewport);
            return retVal;
        }
        
        /// <summary>
        /// The filename is passed as is, and the int result is ocx's.
        /// </summary>
        public virtual int LoadWidgetFromFileExt(string filename) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("LoadWidgetFromFileExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.LoadWidgetFromFileExt(filename);
            return retVal;
        }
        
        /// <summary>
        /// Object-based counterpart of LoadWidgetFromFileExt.
        /// </summary>
        public virtual int LoadWidgetFromObjectExt(int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("LoadWidgetFromObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.LoadWidgetFromObjectExt(@object);
            return retVal;
        }
        
        /// <summary>
        /// Void forward of one object int to ocx.SetupHierarchyExt.
        /// </summary>
        public virtual void SetupHierarchyExt(int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetupHierarchyExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetupHierarchyExt(@object);
        }
        
        /// <summary>
        /// Void forward to ocx.ResetHierarchyExt, taking the same single argument as
        /// SetupHierarchyExt.
        /// </summary>
        public virtual void ResetHierarchyExt(int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ResetHierarchyExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ResetHierarchyExt(@object);
        }
        
        /// <summary>
        /// Int in, int out; this class does not track the returned value.
        /// </summary>
        public virtual int CopyObjectExt(int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CopyObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.CopyObjectExt(@object);
            return retVal;
        }
        
        /// <summary>
        /// Adds a clone_type int to CopyObjectExt's shape; the result is returned unchanged.
        /// </summary>
        public virtual int CloneObjectExt(int @object, int clone_type) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CloneObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.CloneObjectExt(@object, clone_type);
            return retVal;
        }
        
        /// <summary>
        /// Returns ocx's int for the object; DropObjectExt takes an object int, but nothing here
        /// pairs the calls.
        /// </summary>
        public virtual int ReferenceObjectExt(int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ReferenceObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.ReferenceObjectExt(@object);
            return retVal;
        }
        
        /// <summary>
        /// Void forward; passing the same value twice reaches the control twice.
        /// </summary>
        public virtual void DropObjectExt(int @object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DropObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DropObjectExt(@object);
        }
        
        /// <summary>
        /// Filename in, int out, forwarded to ocx.LoadObjectExt.
        /// </summary>
        public virtual int LoadObjectExt(string filename) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("LoadObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.LoadObjectExt(filename);
            return retVal;
        }
        
        /// <summary>
        /// Object and filename are forwarded, and the bool result is returned unchanged.
        /// </summary>
        public virtual bool SaveObjectExt(int @object, string filename) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SaveObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SaveObjectExt(@object, filename);
            return retVal;
        }
        
        /// <summary>
        /// access_type and position_modifier are ints forwarded as given, along with container and
        /// object.
        /// </summary>
        public virtual bool AddObjectExt(int container, int @object, int access_type, int position_modifier) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.AddObjectExt(container, @object, access_type, position_modifier);
            return retVal;
        }
        
        /// <summary>
        /// The second argument is named reserved and forwarded whatever the caller supplies.
        /// </summary>
        public virtual bool DeleteObjectExt(int container, int reserved, int access_type, int position_modifier) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DeleteObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.DeleteObjectExt(container, reserved, access_type, position_modifier);
            return retVal;
        }
        
        /// <summary>
        /// Four ints forwarded, including a reserved value; the int result is ocx's.
        /// </summary>
        public virtual int FindObjectExt(int container, int @object, int search_type, int reserved) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("FindObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.FindObjectExt(container, @object, search_type, reserved);
            return retVal;
        }
        
        /// <summary>
        /// Same argument shape as GetNamedObjectExt but reaches ocx.FindNamedObjectExt.
        /// </summary>
        public virtual int FindNamedObjectExt(int container, string name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("FindNamedObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.FindNamedObjectExt(container, name);
            return retVal;
        }
        
        /// <summary>
        /// Void forward of a container int to ocx.SetStartExt.
        /// </summary>
        public virtual void SetStartExt(int container) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetStartExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetStartExt(container);
        }
        
        /// <summary>
        /// Each call is a fresh interop call returning an int; the wrapper keeps no iteration
        /// position of its own.
        /// </summary>
        public virtual int IterateExt(int container) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("IterateExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.IterateExt(container);
            return retVal;
        }
        
        /// <summary>
        /// Returns ocx's int for the container.
        /// </summary>
        public virtual int GetSizeExt(int container) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetSizeExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetSizeExt(container);
            return retVal;
        }
        
        /// <summary>
        /// Forwards object and xform and returns the control's bool.
        /// </summary>
        public virtual bool SetXformExt(int @object, int xform) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetXformExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetXformExt(@object, xform);
            return retVal;
        }
        
        /// <summary>
        /// Returns an int from ocx.GetResourceObjectExt; SetResourceObjectExt takes an int of the
        /// same kind as ovalue.
        /// </summary>
        public virtual int GetResourceObjectExt(int @object, string resource_name) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetResourceObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetResourceObjectExt(@object, resource_name);
            return retVal;
        }
        
        /// <summary>
        /// Forwards from_object then to_object, in that order, and returns ocx's bool;
        /// UnconstrainObjectExt takes just one object.
        /// </summary>
        public virtual bool ConstrainObjectExt(int from_object, int to_object) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ConstrainObjectExt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.ConstrainObjectExt(from_object, to_object);
            return retVal;
        }
        
        /// <summary>
        /// AxHost override that connects the event sink. It passes this.ocx as the source, so it
        /// depends on AttachInterfaces having already set the field.
        /// </summary>
        protected override void CreateSink() {
            // Any exception from either step is caught and dropped. The control still works for
            // properties and methods, but no events are raised, and cookie stays null if its
            // constructor threw.
            try {
                // The sink is built around this control before the connection is made, because the
                // cookie needs the sink object as an argument.
                this.eventMulticaster = new AxGlgEventMulticaster(this);
                // Connects the sink to the control's connection point for the _DGlgEvents
                // interface; the resulting cookie is what DetachSink later disconnects.
                this.cookie = new System.Windows.Forms.AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(GlgoleLib._DGlgEvents));
            }
            catch (System.Exception) {
            }
        }
        
        /// <summary>
        /// AxHost override that undoes CreateSink; it does not clear cookie or eventMulticaster
        /// afterwards.
        /// </summary>
        protected override void DetachSink() {
            // A null cookie, left when CreateSink failed, makes Disconnect throw, and the catch
            // absorbs it, so tearing down never fails here.
            try {
                this.cookie.Disconnect();
            }
            catch (System.Exception) {
            }
        }
        
        /// <summary>
        /// AxHost override that obtains the typed interface; after it returns, ocx is either the
        /// cast instance or still null.
        /// </summary>
        protected override void AttachInterfaces() {
            // If GetOcx returns an object that does not implement _DGlg, the explicit cast throws
            // InvalidCastException. The catch swallows it, ocx stays null, and every forwarding
            // member then throws InvalidActiveXStateException.
            try {
                this.ocx = ((GlgoleLib._DGlg)(this.GetOcx()));
            }
            catch (System.Exception) {
            }
        }
        
        /// <summary>
        /// Internal, so only code in this assembly can fire Input. With no subscribers the event
        /// field is null, and the call is skipped.
        /// </summary>
        internal void RaiseOnInput(object sender, _DGlgEvents_InputEvent e) {
            if ((this.Input != null)) {
                this.Input(sender, e);
            }
        }
        
        /// <summary>
        /// Fires SelectEvent with the sender and argument object unchanged; it does not substitute
        /// this for sender.
        /// </summary>
        internal void RaiseOnSelectEvent(object sender, _DGlgEvents_SelectEvent e) {
            if ((this.SelectEvent != null)) {
                this.SelectEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Passes the given EventArgs through; with no handlers attached, nothing happens.
        /// </summary>
        internal void RaiseOnReady(object sender, System.EventArgs e) {
            if ((this.Ready != null)) {
                this.Ready(sender, e);
            }
        }
        
        /// <summary>
        /// Fires Select2 only; SelectEvent handlers are not invoked by this method.
        /// </summary>
        internal void RaiseOnSelect2(object sender, _DGlgEvents_Select2Event e) {
            if ((this.Select2 != null)) {
                this.Select2(sender, e);
            }
        }
        
        /// <summary>
        /// Forwards sender and the trace argument to Trace handlers when any are attached.
        /// </summary>
        internal void RaiseOnTrace(object sender, _DGlgEvents_TraceEvent e) {
            if ((this.Trace != null)) {
                this.Trace(sender, e);
            }
        }
        
        /// <summary>
        /// Fires Input2 only; Input handlers are not called.
        /// </summary>
        internal void RaiseOnInput2(object sender, _DGlgEvents_Input2Event e) {
            if ((this.Input2 != null)) {
                this.Input2(sender, e);
            }
        }
        
        /// <summary>
        /// EventHandler-style raise; the sender passed in, not this control, is what handlers see.
        /// </summary>
        internal void RaiseOnVCallback(object sender, System.EventArgs e) {
            if ((this.VCallback != null)) {
                this.VCallback(sender, e);
            }
        }
        
        /// <summary>
        /// Same pattern as RaiseOnVCallback, for HCallback.
        /// </summary>
        internal void RaiseOnHCallback(object sender, System.EventArgs e) {
            if ((this.HCallback != null)) {
                this.HCallback(sender, e);
            }
        }
        
        /// <summary>
        /// Fires Trace2 only; it is independent of Trace.
        /// </summary>
        internal void RaiseOnTrace2(object sender, _DGlgEvents_Trace2Event e) {
            if ((this.Trace2 != null)) {
                this.Trace2(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes Alarm handlers with the given argument; a null handler list means the call does
        /// nothing.
        /// </summary>
        internal void RaiseOnAlarm(object sender, _DGlgEvents_AlarmEvent e) {
            if ((this.Alarm != null)) {
                this.Alarm(sender, e);
            }
        }
    }
}
