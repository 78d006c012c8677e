/*
 * Declares a COM interop class with a single extern method, ShowHelp, which takes no arguments and
 * whose body lives in the registered COM component.
 */
using EnvDTE;
using EnvDTE80;
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DraraRen 
{
#region The CDlgOpenHelpClass
    [Guid("84A924D9-B04F-42F8-8CC2-BEF428897357"),
     ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    public class CDlgOpenHelpClass : _CDlgOpenHelp, CDlgOpenHelp {
        /// <summary>
        /// The call returns nothing, so the caller gets no result or status back from it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809347)]
        public virtual extern void ShowHelp();
    }
#endregion // The CDlgOpenHelpClass  
}
