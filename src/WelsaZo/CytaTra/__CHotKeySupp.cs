/*
 * Declares a dispatch-only COM interface with a single argument-less member at DispId 1, plus a
 * matching delegate so managed code can handle that call as an event.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
namespace CytaTra
{
    [ComVisible(false)]
    public delegate void __CHotKeySupp_ChangeCaptionEventHandler();
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("59409E8D-5663-4731-8BB9-0DFEFCC58995"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible), ComImport]
    public interface __CHotKeySupp
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1), PreserveSig]
        void ChangeCaption();
    }
}
