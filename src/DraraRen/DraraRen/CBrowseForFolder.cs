/*
 * Declares managed COM interop classes for two components whose method bodies are extern
 * InternalCall members, so each call goes through the runtime to the registered COM object named
 * by the class Guid. The first class returns a BSTR string in a single call. The second class
 * takes its settings through Init and then runs Browse, which returns a bool.
 */
using EnvDTE;
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DraraRen {
#region The CBrowseForFolder class
    /// <summary>
    /// ComImport with ClassInterfaceType.None means the runtime creates the COM object for this
    /// Guid when the class is constructed, and callers reach it only through its listed interfaces.
    /// </summary>
    [Guid("7F2C3139-6733-4618-A552-EB1EF0E27BAF"),
     ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    public class CBrowseForFolderClass : _CBrowseForFolder, CBrowseForFolder {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809352)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string BrowseForFolder();
    }
#endregion

#region The CBrowseForFolderEx class
    [Guid("BAF1B8E3-C622-49A1-9F88-3FF237476E09"), 
     ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    public partial class CBrowseForFolderExClass : _CBrowseForFolderEx, CBrowseForFolderEx {
        /// <summary>
        /// All four parameters are optional and passed by ref, so the component can write values
        /// back into the caller's variables. Omitted strings default to empty and HWndOwner
        /// defaults to 0, while Flags has no explicit default.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809349)]
        public virtual extern void Init(
            [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string InitialPath,
            [In, Out, Optional, DefaultParameterValue(0)] ref int HWndOwner,
            [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string DialogTitle,
            [In, Out, Optional] ref EBrowseForFolderFlags Flags);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809350)]
        public virtual extern bool Browse();
    }
#endregion

}
