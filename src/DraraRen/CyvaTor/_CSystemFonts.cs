/*
 * Declares a dual COM interface with a single method that returns an OLE StdFont for the FontType
 * it is given as an in-only value.
 */
namespace CyvaTor
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// provides the default system fonts
    /// </summary>
    [ComImport]
    [Guid("601349D4-24B7-48E0-9B6A-5BB145B0E151")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CSystemFonts
    {
        [DispId(1610809344)]
        [return: MarshalAs(UnmanagedType.Interface)]
        stdole.StdFont GetDefaultFont([In] FontType WhatFont);
    }
}
