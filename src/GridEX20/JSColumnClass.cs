/*
 * Wraps a COM column object whose default member is Caption, so default-member access on the
 * wrapper reaches Caption.
 */
namespace GridEX20
{
    using System;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, DefaultMember("Caption"), Guid("4F43D5DC-67F3-4A84-AD49-070ADF5342CF"), ClassInterface(ClassInterfaceType.None)]
    public class JSColumnClass : _JSColumn, JSColumn
    {
        [DispId(0x60030041), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void AutoSize();
    }
}
