/*
 * Wraps a COM class whose GetDefaultFont takes a FontType by value and returns a stdole StdFont
 * interface from the COM object.
 */
namespace SolvaRen
{
  using System;
  using System.Runtime.InteropServices;
  using System.Runtime.InteropServices.CustomMarshalers;
  using System.Runtime.CompilerServices;
  using stdole;

  [ComImport, ClassInterface(ClassInterfaceType.None), Guid("050A0C21-A3E1-4772-999C-62ACDD6C8466"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
  public class CSystemFontsClass : _CSystemFonts, CSystemFonts
  {
    [return: MarshalAs(UnmanagedType.Interface)]
    [DispId(0x60030002)]
    public extern virtual StdFont GetDefaultFont([In] FontType WhatFont);
  }
}
