// The coclass interfaces, the managed events of __CExtFind, which CExtFindClass implements (these
// files hold no event provider for them), and the event interface that DocExtFindClass names.
namespace RenviMex
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("E6ABCC9E-6144-47A2-A158-424EBD88CBA6"), CoClass(typeof(CExtFindClass))]
    public interface CExtFind : _CExtFind, __CExtFind_Event { }

    [ComImport, Guid("80194A09-57A5-43C0-8C47-7AC75B81B81E"), CoClass(typeof(DocExtFindClass))]
    public interface DocExtFind : _DocExtFind, __DocExtFind_Event { }

    /// <summary>
    /// The managed events of the source interface __CExtFind.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("3F1B7C52-8E0A-4D6B-9C21-5A7E4B2D9F13")]
    public interface __CExtFind_Event
    {
        event __CExtFind_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
    }

    /// <summary>
    /// The event interface of __DocExtFind that DocExtFindClass names; no file subscribes to its
    /// events, so it declares none.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DocExtFind_Event
    {
    }

    public partial class CExtFindClass
    {
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CExtFind_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
    }
}
