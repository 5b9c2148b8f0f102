namespace GlgoleLib {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    
    
    [ComEventInterface(typeof(_DGlgEvents), typeof(_DGlgEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface _DGlgEvents_Event {
    }
    
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [Guid("51355695-3873-11cf-BA3F-94DE505063C0")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DGlgEvents {
        
        [DispId(-552)]
        void AboutBox();
    }
}
