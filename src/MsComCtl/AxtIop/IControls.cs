/*
 * Declares a hidden COM collection that exposes only enumeration, so its contents can be walked
 * with foreach but not indexed or changed here.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace MsComCtl.AxtIop
{
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FHidden)]
    [Guid("C8A3DC00-8593-11D1-B16A-00C0F0283628")]
    [ComImport]
    public interface IControls : System.Collections.IEnumerable
    {
        /// <summary>
        /// Dispatch id -4 is the enumerator member; the custom marshaler converts IEnumVARIANT into
        /// IEnumerator.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        System.Collections.IEnumerator GetEnumerator();
    }
}
