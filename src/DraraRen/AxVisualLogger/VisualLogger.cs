namespace AxVisualLogger
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The colour of a logger entry; its callers pass only -1 (the default colour), and no member
    /// name stands in the files.
    /// </summary>
    public enum ItemColor
    {
    }

    /// <summary>
    /// The visual logger that CSuppGlobal.VLogger hands out; its callers add entries (text, colour,
    /// bold, indent level). The IID is not in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("60461F85-886D-46C9-9193-7315A5CE1BF0")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface VisualLogger
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030000)]
        void AddEntry([In, MarshalAs(UnmanagedType.BStr)] string Text, [In] ItemColor Color, [In] bool Bold, [In] int Indent);
    }
}
