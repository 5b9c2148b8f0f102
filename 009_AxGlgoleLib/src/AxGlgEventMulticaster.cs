/*
 * Routes the control's COM events into .NET events on its AxGlg wrapper and defines the types
 * those events carry. The control calls the sink's methods, and each one packs its arguments into
 * an event object. It then calls the matching RaiseOn method on AxGlg, so handlers see the wrapper
 * as sender. Events without data pass EventArgs.Empty.
 */
namespace AxGlgoleLib {
    using System;
    
    
    // The sink that AxGlg.CreateSink connects to the control's _DGlgEvents: each event the control raises is handed
    // to AxGlg, with AxGlg as the sender.
    public class AxGlgEventMulticaster : GlgoleLib._DGlgEvents {
        
        /// <summary>
        /// The wrapper that receives every event; it is set once, in the constructor.
        /// </summary>
        private AxGlg parent;
        
        /// <summary>
        /// A null parent is not checked here, so the first event would then fail.
        /// </summary>
        public AxGlgEventMulticaster(AxGlg parent) {
            this.parent = parent;
        }
        
        /// <summary>
        /// The five strings go into the event object in the same order.
        /// </summary>
        public virtual void Input(string format, string Origin, string FullOrigin, string Action, string SubAction) {
            this.parent.RaiseOnInput(this.parent, new _DGlgEvents_InputEvent(format, Origin, FullOrigin, Action, SubAction));
        }
        
        /// <summary>
        /// The method name is Select, but the wrapper's raise method is RaiseOnSelectEvent;
        /// renaming either must keep the two paired.
        /// </summary>
        public virtual void Select(string selected_name, short button) {
            this.parent.RaiseOnSelectEvent(this.parent, new _DGlgEvents_SelectEvent(selected_name, button));
        }
        
        /// <summary>
        /// Carries no data, so the shared EventArgs.Empty is passed instead of a new object.
        /// </summary>
        public virtual void Ready() {
            this.parent.RaiseOnReady(this.parent, EventArgs.Empty);
        }
        
        /// <summary>
        /// The int is copied as it arrives; nothing here reads or converts it.
        /// </summary>
        public virtual void Select2(int selected_name_array, short button) {
            this.parent.RaiseOnSelect2(this.parent, new _DGlgEvents_Select2Event(selected_name_array, button));
        }
        
        /// <summary>
        /// Trace and Trace2 take the same six ints, but each has its own argument class and its own
        /// raise method.
        /// </summary>
        public virtual void Trace(int top_viewport, int viewport, int window, int message, int wParam, int lParam) {
            this.parent.RaiseOnTrace(this.parent, new _DGlgEvents_TraceEvent(top_viewport, viewport, window, message, wParam, lParam));
        }
        
        /// <summary>
        /// The int is passed through unchanged.
        /// </summary>
        public virtual void Input2(int message_obj) {
            this.parent.RaiseOnInput2(this.parent, new _DGlgEvents_Input2Event(message_obj));
        }
        
        /// <summary>
        /// VCallback and HCallback carry no data, like Ready.
        /// </summary>
        public virtual void VCallback() {
            this.parent.RaiseOnVCallback(this.parent, EventArgs.Empty);
        }
        
        public virtual void HCallback() {
            this.parent.RaiseOnHCallback(this.parent, EventArgs.Empty);
        }
        
        /// <summary>
        /// The same arguments as Trace, kept apart so each has its own handlers.
        /// </summary>
        public virtual void Trace2(int top_viewport, int viewport, int window, int message, int wParam, int lParam) {
            this.parent.RaiseOnTrace2(this.parent, new _DGlgEvents_Trace2Event(top_viewport, viewport, window, message, wParam, lParam));
        }
        
        /// <summary>
        /// The sixth argument is passed through under its name reserver.
        /// </summary>
        public virtual void Alarm(int data_object, int alarm_object, string alarm_label, string Action, string SubAction, int reserver) {
            this.parent.RaiseOnAlarm(this.parent, new _DGlgEvents_AlarmEvent(data_object, alarm_object, alarm_label, Action, SubAction, reserver));
        }
    }
    
    /// <summary>
    /// Each delegate takes the sender and one argument class. Ready, VCallback and HCallback need
    /// none here because they use EventArgs.
    /// </summary>
    public delegate void _DGlgEvents_InputEventHandler(object sender, _DGlgEvents_InputEvent e);
    
    public delegate void _DGlgEvents_SelectEventHandler(object sender, _DGlgEvents_SelectEvent e);
    
    public delegate void _DGlgEvents_Select2EventHandler(object sender, _DGlgEvents_Select2Event e);
    
    public delegate void _DGlgEvents_TraceEventHandler(object sender, _DGlgEvents_TraceEvent e);
    
    public delegate void _DGlgEvents_Input2EventHandler(object sender, _DGlgEvents_Input2Event e);
    
    public delegate void _DGlgEvents_Trace2EventHandler(object sender, _DGlgEvents_Trace2Event e);
    
    public delegate void _DGlgEvents_AlarmEventHandler(object sender, _DGlgEvents_AlarmEvent e);
    
    /// <summary>
    /// The argument classes are plain holders. Their public fields are copied from the
    /// constructor's parameters, with no checks, and handlers may change them.
    /// </summary>
    public class _DGlgEvents_InputEvent {
        
        public string format;
        
        public string origin;
        
        public string fullOrigin;
        
        public string action;
        
        public string subAction;
        
        /// <summary>
        /// The parameter Origin of Input arrives here as origin, and so on, so the fields use
        /// lower-case names.
        /// </summary>
        public _DGlgEvents_InputEvent(string format, string origin, string fullOrigin, string action, string subAction) {
            this.format = format;
            this.origin = origin;
            this.fullOrigin = fullOrigin;
            this.action = action;
            this.subAction = subAction;
        }
    }
    
    public class _DGlgEvents_SelectEvent {
        
        public string selected_name;
        
        public short button;
        
        /// <summary>
        /// Stores the arguments as given.
        /// </summary>
        public _DGlgEvents_SelectEvent(string selected_name, short button) {
            this.selected_name = selected_name;
            this.button = button;
        }
    }
    
    public class _DGlgEvents_Select2Event {
        
        public int selected_name_array;
        
        public short button;
        
        /// <summary>
        /// Stores the arguments as given.
        /// </summary>
        public _DGlgEvents_Select2Event(int selected_name_array, short button) {
            this.selected_name_array = selected_name_array;
            this.button = button;
        }
    }
    
    public class _DGlgEvents_TraceEvent {
        
        public int top_viewport;
        
        public int viewport;
        
        public int window;
        
        public int message;
        
        public int wParam;
        
        public int lParam;
        
        /// <summary>
        /// The fields keep the order of the Trace method's parameters.
        /// </summary>
        public _DGlgEvents_TraceEvent(int top_viewport, int viewport, int window, int message, int wParam, int lParam) {
            this.top_viewport = top_viewport;
            this.viewport = viewport;
            this.window = window;
            this.message = message;
            this.wParam = wParam;
            this.lParam = lParam;
        }
    }
    
    public class _DGlgEvents_Input2Event {
        
        public int message_obj;
        
        /// <summary>
        /// Stores the argument as given.
        /// </summary>
        public _DGlgEvents_Input2Event(int message_obj) {
            this.message_obj = message_obj;
        }
    }
    
    public class _DGlgEvents_Trace2Event {
        
        public int top_viewport;
        
        public int viewport;
        
        public int window;
        
        public int message;
        
        public int wParam;
        
        public int lParam;
        
        /// <summary>
        /// The fields match those of _DGlgEvents_TraceEvent.
        /// </summary>
        public _DGlgEvents_Trace2Event(int top_viewport, int viewport, int window, int message, int wParam, int lParam) {
            this.top_viewport = top_viewport;
            this.viewport = viewport;
            this.window = window;
            this.message = message;
            this.wParam = wParam;
            this.lParam = lParam;
        }
    }
    
    public class _DGlgEvents_AlarmEvent {
        
        public int data_object;
        
        public int alarm_object;
        
        public string alarm_label;
        
        public string action;
        
        public string subAction;
        
        public int reserver;
        
        /// <summary>
        /// Stores the arguments as given, reserver included.
        /// </summary>
        public _DGlgEvents_AlarmEvent(int data_object, int alarm_object, string alarm_label, string action, string subAction, int reserver) {
            this.data_object = data_object;
            this.alarm_object = alarm_object;
            this.alarm_label = alarm_label;
            this.action = action;
            this.subAction = subAction;
            this.reserver = reserver;
        }
    }
}
