namespace QuadaRo
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interfaces that callers declare and create (new CCodeAnalyzer(), new CGrammar()): the
    /// default interface joined with the events of its source interface. The CLSIDs of CCodeAnalyzerClass
    /// and CGrammarClass are not in the files, so their GUIDs are new; creating one makes the component
    /// through COM and reaches its members through the interface.
    /// </summary>
    [ComImport, Guid("740795C8-36A8-4993-B706-11ED029E4141"), CoClass(typeof(CCodeAnalyzerClass))]
    public interface CCodeAnalyzer : _CCodeAnalyzer, __CCodeAnalyzer_Event
    {
    }

    [ComImport, Guid("850C00CC-6797-45CD-B694-61842C7E18B8"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CCodeAnalyzerClass
    {
    }

    [ComImport, Guid("5E48916E-7BF8-4B9F-93FE-B060097F6A1F"), CoClass(typeof(CGrammarClass))]
    public interface CGrammar : _CGrammar
    {
    }

    [ComImport, Guid("492F0646-E544-4BD2-AF33-6928DD1956FA"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CGrammarClass
    {
    }

    [ComImport, Guid("81B171D1-89E0-4AF6-9BD4-9E4F75A28ECC"), CoClass(typeof(DocCodeAnalyzerClass))]
    public interface DocCodeAnalyzer : _DocCodeAnalyzer, __DocCodeAnalyzer_Event
    {
    }

    /// <summary>
    /// The managed events of the source interfaces; the runtime hands each subscription to the
    /// event provider named here.
    /// </summary>
    [ComEventInterface(typeof(__CCodeAnalyzer), typeof(__CCodeAnalyzer_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __CCodeAnalyzer_Event
    {
        event __CCodeAnalyzer_MenuPopupAskedEventHandler MenuPopupAsked;
        event __CCodeAnalyzer_OperationAskedEventHandler OperationAsked;
        event __CCodeAnalyzer_BrowseInCodeAskedEventHandler BrowseInCodeAsked;
    }

    [ComEventInterface(typeof(__DocCodeAnalyzer), typeof(__DocCodeAnalyzer_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DocCodeAnalyzer_Event
    {
        event __DocCodeAnalyzer_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        event __DocCodeAnalyzer_FindSelectInCodeEventHandler FindSelectInCode;
        event __DocCodeAnalyzer_NewFindCAEventHandler NewFindCA;
        event __DocCodeAnalyzer_RefreshEventHandler Refresh;
        event __DocCodeAnalyzer_CollapseAllEventHandler CollapseAll;
        event __DocCodeAnalyzer_ExpandAllEventHandler ExpandAll;
        event __DocCodeAnalyzer_HighlightEventHandler Highlight;
        event __DocCodeAnalyzer_ClearAllEventHandler ClearAll;
    }

    public partial class DocCodeAnalyzerClass
    {
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __DocCodeAnalyzer_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __DocCodeAnalyzer_FindSelectInCodeEventHandler FindSelectInCode;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __DocCodeAnalyzer_NewFindCAEventHandler NewFindCA;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __DocCodeAnalyzer_RefreshEventHandler Refresh;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __DocCodeAnalyzer_CollapseAllEventHandler CollapseAll;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __DocCodeAnalyzer_ExpandAllEventHandler ExpandAll;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __DocCodeAnalyzer_HighlightEventHandler Highlight;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __DocCodeAnalyzer_ClearAllEventHandler ClearAll;
    }

    internal sealed partial class __CCodeAnalyzer_EventProvider
    {
        event __CCodeAnalyzer_MenuPopupAskedEventHandler __CCodeAnalyzer_Event.MenuPopupAsked { add { add_MenuPopupAsked(value); } remove { remove_MenuPopupAsked(value); } }
        event __CCodeAnalyzer_OperationAskedEventHandler __CCodeAnalyzer_Event.OperationAsked { add { add_OperationAsked(value); } remove { remove_OperationAsked(value); } }
        event __CCodeAnalyzer_BrowseInCodeAskedEventHandler __CCodeAnalyzer_Event.BrowseInCodeAsked { add { add_BrowseInCodeAsked(value); } remove { remove_BrowseInCodeAsked(value); } }
    }

    internal sealed partial class __DocCodeAnalyzer_EventProvider
    {
        event __DocCodeAnalyzer_FindMenuPopupAskedEventHandler __DocCodeAnalyzer_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }
        event __DocCodeAnalyzer_FindSelectInCodeEventHandler __DocCodeAnalyzer_Event.FindSelectInCode { add { add_FindSelectInCode(value); } remove { remove_FindSelectInCode(value); } }
        event __DocCodeAnalyzer_NewFindCAEventHandler __DocCodeAnalyzer_Event.NewFindCA { add { add_NewFindCA(value); } remove { remove_NewFindCA(value); } }
        event __DocCodeAnalyzer_RefreshEventHandler __DocCodeAnalyzer_Event.Refresh { add { add_Refresh(value); } remove { remove_Refresh(value); } }
        event __DocCodeAnalyzer_CollapseAllEventHandler __DocCodeAnalyzer_Event.CollapseAll { add { add_CollapseAll(value); } remove { remove_CollapseAll(value); } }
        event __DocCodeAnalyzer_ExpandAllEventHandler __DocCodeAnalyzer_Event.ExpandAll { add { add_ExpandAll(value); } remove { remove_ExpandAll(value); } }
        event __DocCodeAnalyzer_HighlightEventHandler __DocCodeAnalyzer_Event.Highlight { add { add_Highlight(value); } remove { remove_Highlight(value); } }
        event __DocCodeAnalyzer_ClearAllEventHandler __DocCodeAnalyzer_Event.ClearAll { add { add_ClearAll(value); } remove { remove_ClearAll(value); } }
    }
}
