namespace GlgoleLib {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    
    
    [ComEventInterface(typeof(_DGlgEvents), typeof(_DGlgEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface _DGlgEvents_Event {
    }
    
    // The provider that _DGlgEvents_Event's ComEventInterface names: the runtime makes one from the control
    // object when a caller hooks an event of that interface. That interface declares no events, so there is
    // nothing to connect.
    internal sealed class _DGlgEvents_EventProvider : _DGlgEvents_Event {
        
        public _DGlgEvents_EventProvider(object control) {
        }
    }
}
