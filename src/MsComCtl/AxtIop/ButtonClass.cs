/*
 * Declares a COM-imported class identified by its GUID, so its members are calls that the runtime
 * forwards to the underlying COM object.
 */
namespace MsComCtl.AxtIop
{
    using System;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [DefaultMember("_ObjectDefault"), ComImport, ClassInterface(ClassInterfaceType.None), Guid("66833FEA-8583-11D1-B16A-00C0F0283628")]
    public class ButtonClass : IButton, Button
    {
        /// <summary>
        /// Passes the tag as a VARIANT under dispatch ID 1.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1), SpecialName]
        public virtual extern void let_Tag([In, MarshalAs(UnmanagedType.Struct)] object pvTag);
    }
}
