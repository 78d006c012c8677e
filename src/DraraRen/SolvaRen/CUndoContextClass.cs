/*
 * Wraps a COM undo-context object. It takes a DTE in Init and exposes OpenContext, SetAborted and
 * CloseContext, plus a read-only IsOpen property. Every member is an InternalCall extern, so any
 * state lives inside the COM object.
 */
namespace SolvaRen
{
  using System;
  using System.Runtime.InteropServices;
  using System.Runtime.InteropServices.CustomMarshalers;
  using System.Runtime.CompilerServices;

  [ComImport, Guid("85D1770E-6137-4F75-AB93-2F6209ECC5BD"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None)]
  public class CUndoContextClass : _CUndoContext, CUndoContext
  {
    [DispId(0x60030014), MethodImpl(MethodImplOptions.InternalCall)]
    public extern virtual void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE dteMain);
    /// <summary>
    /// Name is required. If Strict is omitted, false is passed.
    /// </summary>
    [DispId(0x60030015), MethodImpl(MethodImplOptions.InternalCall)]
    public extern virtual void OpenContext([MarshalAs(UnmanagedType.BStr)] ref string Name, [Optional, DefaultParameterValue(false)] ref bool Strict);
    [DispId(0x60030016), MethodImpl(MethodImplOptions.InternalCall)]
    public extern virtual void SetAborted();
    [DispId(0x60030017), MethodImpl(MethodImplOptions.InternalCall)]
    public extern virtual void CloseContext();
    /// <summary>
    /// IsOpen has only a getter, so callers can read it but cannot set it.
    /// </summary>
    [DispId(0x68030018)]
    public extern virtual bool IsOpen { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
  }
}
