/*
 * Declares the COM interface of a format style, whose only member, Reset, is forwarded to the COM
 * object.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("3CFFC502-6A72-4400-9931-BFE71DD51FC3")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    [ComImport]
    public interface _JSFormatStyle
    {
        /// <summary>
        /// A failing HRESULT from this call is thrown as a .NET exception.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809368)]
        void Reset();
    }
}
