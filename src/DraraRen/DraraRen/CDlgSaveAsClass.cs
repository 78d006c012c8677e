/*
 * Declares a COM interop class with a single extern method, ShowSave, which is carried out by the
 * registered COM component named by the Guid.
 */
using EnvDTE;
using EnvDTE80;
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DraraRen 
{
#region The CDlgSaveAs
    [Guid("A0583191-7628-4B67-8FAA-F81D6B0A0FE7"),
     ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    public class CDlgSaveAsClass : _CDlgSaveAs, CDlgSaveAs {
        /// <summary>
        /// There are no arguments and no return value, so any outcome stays inside the component.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809357)]
        public virtual extern void ShowSave();
    }
#endregion // The CDlgSaveAs
}
