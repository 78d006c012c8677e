/*
 * Wraps a COM class with a single method, GetMetric, which takes an ESysMetric selector by
 * reference and returns an int from the COM object.
 */
namespace SolvaRen
{
  using System;
  using System.Runtime.InteropServices;
  using System.Runtime.InteropServices.CustomMarshalers;
  using System.Runtime.CompilerServices;

  [ComImport, Guid("54767931-977B-49DA-AAE9-A1A14EEFCD06"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None)]
  public class CSysMetricsClass : _CSysMetrics, CSysMetrics
  {
    [DispId(0x60030002)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    public extern virtual int GetMetric([In, Out] ref ESysMetric nIndex);
  }
}
