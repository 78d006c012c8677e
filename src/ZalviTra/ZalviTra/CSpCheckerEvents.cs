namespace ZalviTra
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interfaces that callers declare and create (new CSpCheckerClass()): the default
    /// interface joined with the events of its source interface.
    /// </summary>
    [ComImport, Guid("926AF805-D7B4-4D62-81C6-D45E109FDACC"), CoClass(typeof(CSpCheckerClass))]
    public interface CSpChecker : _CSpChecker, __CSpChecker_Event
    {
    }

    [ComImport, Guid("8272702C-3BA4-416C-A832-34B447870112"), CoClass(typeof(DocSpCheckerClass))]
    public interface DocSpChecker : _DocSpChecker, __DocSpChecker_Event
    {
    }

    /// <summary>
    /// The event interfaces that the coclasses name. No event provider for this library is in the
    /// files, and no caller subscribes, so they declare no events.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __CSpChecker_Event
    {
    }

    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DocSpChecker_Event
    {
    }

    public partial class DocSpCheckerClass
    {
        /// <summary>
        /// The slot that _DocSpChecker keeps before its first method; never called.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        extern void _DocSpChecker._VtblGap7_488();
    }
}
