/*
 * Declares a dual COM interface made of a MsgResponse property, exposed as get_/set_ methods that
 * share one DispId, and a WindowProc that takes handle and message values as 32-bit ints.
 */
namespace CyvaTor
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// receives window messages of a subclassed window
    /// </summary>
    [ComImport]
    [Guid("F18E5A24-19D8-42E8-87B4-44F236187530")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _ISubclass
    {
        [DispId(1745027072)]
        EMsgResponse get_MsgResponse();

        [DispId(1745027072)]
        void set_MsgResponse([In] [Out] ref EMsgResponse p0);

        [DispId(1610809345)]
        int WindowProc([In] int hwnd, [In] int MessageValue, [In] int wParam, [In] int lParam);
    }
}
