/*
 * Wraps a native COM row-data object so managed code can read and set per-column display text,
 * icons, styles and pictures, and can fetch bookmarks, row indexes and subtotals. Each member is
 * an InternalCall stub that is forwarded to the COM object, which holds the data.
 */
namespace GridEX20;

using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using stdole;

/// <summary>
/// Because of ComImport, new JSRowDataClass() creates the COM class by this Guid. ClassInterface
/// None means no class interface is generated, so COM sees only _JSRowData and JSRowData.
/// </summary>
[ClassInterface(ClassInterfaceType.None)]
[Guid("1EEDFDA6-04C5-4E39-92FA-75EAC1F378AA")]
[ComImport]
public class JSRowDataClass : _JSRowData, JSRowData
{
    // Methods:
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809388)]
    [return: MarshalAs(UnmanagedType.Struct)]
    public virtual extern object GetBookmarks();

    /// <summary>
    /// Like GetBookmarks, this returns a VARIANT as object, so callers must cast the result to
    /// whatever the native object stores in it.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809389)]
    [return: MarshalAs(UnmanagedType.Struct)]
    public virtual extern object GetRowIndexes();

    // Properties:
    [MethodImpl(MethodImplOptions.InternalCall)]
    [SpecialName]
    [DispId(1745027098)]
    public virtual extern short get_IconIndex([In] short ColIndex);

    /// <summary>
    /// C# cannot declare named properties with arguments, so parameterized COM properties are
    /// written as get_/set_ pairs marked SpecialName. Both halves of a pair share one DispId, and
    /// ColIndex selects the column.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [SpecialName]
    [DispId(1745027097)]
    [return: MarshalAs(UnmanagedType.BStr)]
    public virtual extern string get_DisplayValue([In] short ColIndex);

    /// <summary>
    /// The new icon index arrives as p1 after ColIndex, the COM convention for a parameterized
    /// setter's value.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [SpecialName]
    [DispId(1745027098)]
    public virtual extern void set_IconIndex([In] short ColIndex, [In] short p1);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [SpecialName]
    [DispId(1745027097)]
    public virtual extern void set_DisplayValue([In] short ColIndex, [In][MarshalAs(UnmanagedType.BStr)] string p1);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [SpecialName]
    [DispId(1745027087)]
    [return: MarshalAs(UnmanagedType.BStr)]
    public virtual extern string get_CellStyle([In] short ColIndex);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [SpecialName]
    [DispId(1745027087)]
    public virtual extern void set_CellStyle([In] short ColIndex, [In][MarshalAs(UnmanagedType.BStr)] string p1);

    /// <summary>
    /// The cell picture is marshaled as a stdole StdPicture interface pointer.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [SpecialName]
    [DispId(1745027076)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public virtual extern StdPicture get_CellPicture([In] short ColIndex);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [SpecialName]
    [DispId(1745027076)]
    public virtual extern void set_CellPicture([In] short ColIndex, [In][MarshalAs(UnmanagedType.Interface)] StdPicture p1);

    /// <summary>
    /// Takes a column index and an aggregate function constant, and returns the native object's
    /// result as a VARIANT object.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809396)]
    [return: MarshalAs(UnmanagedType.Struct)]
    public virtual extern object GetSubTotal([In] short ColIndex, [In] jgexAggregateFunctionConstants AggregateFunction);
}
