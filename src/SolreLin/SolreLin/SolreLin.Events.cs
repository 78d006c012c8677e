// The coclass interfaces and the managed events of __CXMLAnalyzer and __DocXMLAnalyzer, which
// CXMLAnalyzerClass and DocXMLAnalyzerClass implement; these files hold no event provider for them.
namespace SolreLin
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The CoClass attribute turns new CXMLAnalyzer() into the creation of CXMLAnalyzerClass.
    /// Joining __CXMLAnalyzer_Event lets handlers be attached on the same reference that calls the
    /// default interface.
    /// </summary>
    [ComImport, Guid("2F47E6AD-8039-443E-9A09-053152791AC3"), CoClass(typeof(CXMLAnalyzerClass))]
    public interface CXMLAnalyzer : _CXMLAnalyzer, __CXMLAnalyzer_Event { }

    /// <summary>
    /// Same pattern for the document object: new DocXMLAnalyzer() creates DocXMLAnalyzerClass, and
    /// its eight events are reachable through the joined event interface.
    /// </summary>
    [ComImport, Guid("03FD7C05-1A67-42D3-885D-709FADB86E91"), CoClass(typeof(DocXMLAnalyzerClass))]
    public interface DocXMLAnalyzer : _DocXMLAnalyzer, __DocXMLAnalyzer_Event { }

    /// <summary>
    /// The managed events of the source interface __CXMLAnalyzer; Mono subscribes through the component's own implementation of this interface, found by the Guid.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("6FE2D3F2-E151-4ECA-99E1-F0554F8CE68B")]
    public interface __CXMLAnalyzer_Event
    {
        /// <summary>
        /// The only event declared for this source. The interface carries no ComEventInterface
        /// attribute, so this declaration names no provider type to handle subscriptions.
        /// </summary>
        event __CXMLAnalyzer_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
    }

    /// <summary>
    /// The managed events of the source interface __DocXMLAnalyzer.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DocXMLAnalyzer_Event
    {
        /// <summary>
        /// Eight events, each matched by name and delegate type to an extern event on
        /// DocXMLAnalyzerClass, which implements this interface. Adding one here means adding its
        /// counterpart there.
        /// </summary>
        event __DocXMLAnalyzer_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        event __DocXMLAnalyzer_FindNewAskedEventHandler FindNewAsked;
        event __DocXMLAnalyzer_FindSelectInCodeEventHandler FindSelectInCode;
        event __DocXMLAnalyzer_NewXmlAnalysisEventHandler NewXmlAnalysis;
        event __DocXMLAnalyzer_RefreshEventHandler Refresh;
        event __DocXMLAnalyzer_CollapseAllEventHandler CollapseAll;
        event __DocXMLAnalyzer_ExpandAllEventHandler ExpandAll;
        event __DocXMLAnalyzer_ClearAllEventHandler ClearAll;
    }

    public partial class CXMLAnalyzerClass
    {
        /// <summary>
        /// Extern event marked InternalCall: its add and remove accessors have no managed body and
        /// are supplied by the runtime.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CXMLAnalyzer_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
    }

    public partial class DocXMLAnalyzerClass
    {
        /// <summary>
        /// These eight events mirror __DocXMLAnalyzer_Event one for one, since the class must
        /// implement each of them with the same delegate type.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocXMLAnalyzer_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocXMLAnalyzer_FindNewAskedEventHandler FindNewAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocXMLAnalyzer_FindSelectInCodeEventHandler FindSelectInCode;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocXMLAnalyzer_NewXmlAnalysisEventHandler NewXmlAnalysis;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocXMLAnalyzer_RefreshEventHandler Refresh;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocXMLAnalyzer_CollapseAllEventHandler CollapseAll;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocXMLAnalyzer_ExpandAllEventHandler ExpandAll;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocXMLAnalyzer_ClearAllEventHandler ClearAll;
    }
}
