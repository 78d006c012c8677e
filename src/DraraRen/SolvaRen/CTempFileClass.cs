/*
 * Wraps a COM temporary-file helper: Init receives a prefix and a path, and two methods return
 * BSTR strings. Both Init arguments are optional and passed In and Out, so an omitted argument
 * gets its declared default and the callee may rewrite a supplied one.
 */
namespace SolvaRen
{
  using System;
  using System.Runtime.InteropServices;
  using System.Runtime.InteropServices.CustomMarshalers;
  using System.Runtime.CompilerServices;

  [ComImport, ClassInterface(ClassInterfaceType.None), Guid("C739B5AB-2087-4DED-BA26-F7A05BCF135B"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
  public class CTempFileClass : _CTempFile, CTempFile
  {
    [DispId(0x6003000c)]
    public extern virtual void Init([In, Optional, Out, DefaultParameterValue("???"), MarshalAs(UnmanagedType.BStr)] ref string Prefix, [In, Optional, Out, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string Path);
    [return: MarshalAs(UnmanagedType.BStr)]
    [DispId(0x6003000d)]
    public extern virtual string GetTempFile();
    [return: MarshalAs(UnmanagedType.BStr)]
    [DispId(0x6003000e)]
    public extern virtual string GetTempPath();
  }
}
