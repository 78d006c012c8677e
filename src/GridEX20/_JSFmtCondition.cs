/*
 * Declares the COM interface that sets a formatting condition's test on a column, with the call
 * forwarded to the COM object.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("4005CE93-FB11-4968-A936-B96189D0EEAD")]
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    public interface _JSFmtCondition
    {
        /// <summary>
        /// Value1 and Value2 are VARIANTs, and omitting Value2 passes Type.Missing to the COM side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809359)]
        void SetCondition([In] short ColIndex, [In] jgexConditionOperatorConstants Operator, [MarshalAs(UnmanagedType.Struct), In] object Value1, [In, MarshalAs(UnmanagedType.Struct), Optional] object Value2);
    }
}
