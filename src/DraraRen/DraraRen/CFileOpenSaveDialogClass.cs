/*
 * Wraps a native COM file open/save dialog whose members the runtime forwards to the registered
 * component, with no managed logic between them. Init takes the filter and optional settings, and
 * CenterDialog is a separate get/put property. Show takes the dialog kind and returns a bool.
 * GetNextFileName returns one name per call for an index.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using DAO360;


namespace DraraRen
{
    [ComImport]
    [Guid("602DD307-C10D-42CA-8B1F-727DBEE7D5F4")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CFileOpenSaveDialogClass : _CFileOpenSaveDialog, CFileOpenSaveDialog
    {
        /// <summary>
        /// Only Filter is required. Omitted arguments take these defaults: DefaultFilter 1, empty
        /// InitialDir, FileName and DialogTitle, HWndOwner 0, and the Flags default shown. Every
        /// argument is by reference, so the component may write back into each one.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809357)]
        public virtual extern void Init([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string Filter, [Optional] [DefaultParameterValue((short)1)] [In] [Out] ref short DefaultFilter, [Optional] [DefaultParameterValue("")] [MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string InitialDir, [Optional] [DefaultParameterValue("")] [MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string FileName, [Optional] [DefaultParameterValue("")] [MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string DialogTitle, [Optional] [DefaultParameterValue(0)] [In] [Out] ref int HWndOwner, [Optional] [DefaultParameterValue((EFileOpenSaveFlags)2621440)] [In] [Out] ref EFileOpenSaveFlags Flags);

        /// <summary>
        /// The setter and getter share DispId 1745027084, so they form one COM property. The setter
        /// takes its bool by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027084)]
        public virtual extern void set_CenterDialog([In] [Out] ref bool p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027084)]
        public virtual extern bool get_CenterDialog();

        /// <summary>
        /// Index defaults to 1 when omitted. It is passed in/out by reference, so the component may
        /// change the caller's variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809358)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetNextFileName([Optional] [DefaultParameterValue((short)1)] [In] [Out] ref short Index);

        /// <summary>
        /// DialogType picks the dialog kind from EDialogType. The bool result is returned as the
        /// component gives it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809359)]
        public virtual extern bool Show([In] [Out] ref EDialogType DialogType);

    }
}
