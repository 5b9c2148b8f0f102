/*
 * Declares an empty COM interface, identified only by its GUID, that GlgClass implements alongside
 * Glg.
 */
namespace GlgoleLib {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    
    
    [TypeLibType(TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FDispatchable)]
    [ComImport()]
    [Guid("51355694-3873-11CF-BA3F-94DE505063C0")]
    public interface _DGlg {
    }
}
