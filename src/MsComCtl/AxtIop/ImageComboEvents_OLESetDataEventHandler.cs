/*
 * Handler signature in which the handler may replace both the data object and the format code,
 * since both are passed by reference.
 */
using System.Runtime.InteropServices;

namespace MsComCtl.AxtIop
{
    [ComVisible(false)]
    public delegate void DImageComboEvents_OLESetDataEventHandler([MarshalAs(UnmanagedType.Interface)] [In] [Out] ref DataObject Data, [In] [Out] ref short DataFormat);
}
