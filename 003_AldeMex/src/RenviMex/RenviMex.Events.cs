// The coclass interfaces and the managed events of __CExtFind and __DocExtFind, which CExtFindClass
// and DocExtFindClass implement; these files hold no event provider for them.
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
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __CExtFind_Event
    {
        event __CExtFind_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
    }

    /// <summary>
    /// The managed events of the source interface __DocExtFind.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DocExtFind_Event
    {
        event __DocExtFind_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        event __DocExtFind_FindNewAskedEventHandler FindNewAsked;
        event __DocExtFind_FindSelectInCodeEventHandler FindSelectInCode;
        event __DocExtFind_NewFindEventHandler NewFind;
        event __DocExtFind_RefreshEventHandler Refresh;
        event __DocExtFind_CollapseAllEventHandler CollapseAll;
        event __DocExtFind_ExpandAllEventHandler ExpandAll;
        event __DocExtFind_ClearAllEventHandler ClearAll;
        event __DocExtFind_HistorySearchEventHandler HistorySearch;
        event __DocExtFind_HistoryReplaceEventHandler HistoryReplace;
        event __DocExtFind_FindTextEventHandler FindText;
    }

    public partial class CExtFindClass
    {
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CExtFind_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
    }

    public partial class DocExtFindClass
    {
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_FindNewAskedEventHandler FindNewAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_FindSelectInCodeEventHandler FindSelectInCode;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_NewFindEventHandler NewFind;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_RefreshEventHandler Refresh;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_CollapseAllEventHandler CollapseAll;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_ExpandAllEventHandler ExpandAll;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_ClearAllEventHandler ClearAll;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_HistorySearchEventHandler HistorySearch;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_HistoryReplaceEventHandler HistoryReplace;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_FindTextEventHandler FindText;
    }
}
