// The coclass interfaces and the managed events of __CXmlAnalyzer and __DocXMLAnalyzer, joined to the
// classes and event providers of these files.
namespace TalraNo
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// With CoClass, writing new CXmlAnalyzer() in C# creates a CXmlAnalyzerClass. One reference of
    /// this type then exposes both the methods of _CXmlAnalyzer and the events of
    /// __CXmlAnalyzer_Event.
    /// </summary>
    [ComImport, Guid("F99E90EB-B106-47AA-8FA3-894AEADAE8F4"), CoClass(typeof(CXmlAnalyzerClass))]
    public interface CXmlAnalyzer : _CXmlAnalyzer, __CXmlAnalyzer_Event { }

    /// <summary>
    /// The same pairing for DocXMLAnalyzer: new DocXMLAnalyzer() creates a DocXMLAnalyzerClass, and
    /// the interface joins _DocXMLAnalyzer with __DocXMLAnalyzer_Event.
    /// </summary>
    [ComImport, Guid("2F237CAD-7603-49BC-9C3B-1D71433D7A2D"), CoClass(typeof(DocXMLAnalyzerClass))]
    public interface DocXMLAnalyzer : _DocXMLAnalyzer, __DocXMLAnalyzer_Event { }

    /// <summary>
    /// The managed events of the source interface __CXmlAnalyzer; the runtime hands each subscription
    /// to __CXmlAnalyzer_EventProvider. Mono subscribes through the component's own implementation of
    /// this interface, found by the Guid.
    /// </summary>
    [ComEventInterface(typeof(__CXmlAnalyzer), typeof(__CXmlAnalyzer_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("3B8E6C52-0D7F-4A19-9E64-C5A21F7D8B30")]
    public interface __CXmlAnalyzer_Event
    {
        /// <summary>
        /// Adding or renaming an event here also needs a matching extern event in CXmlAnalyzerClass
        /// and an explicit accessor pair in __CXmlAnalyzer_EventProvider. The provider implements
        /// this interface explicitly, so a missing pair fails to compile.
        /// </summary>
        event __CXmlAnalyzer_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        event __CXmlAnalyzer_SelectInCodeEventHandler SelectInCode;
    }

    /// <summary>
    /// The managed events of the source interface __DocXMLAnalyzer; the runtime hands each subscription
    /// to __DocXMLAnalyzer_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__DocXMLAnalyzer), typeof(__DocXMLAnalyzer_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DocXMLAnalyzer_Event
    {
        /// <summary>
        /// This FindMenuPopupAsked uses a __DocXMLAnalyzer_ delegate type, distinct from the
        /// __CXmlAnalyzer_ one. A handler written for one analyzer cannot be subscribed to the
        /// other without wrapping it in the other delegate type.
        /// </summary>
        event __DocXMLAnalyzer_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        event __DocXMLAnalyzer_FindNewAskedEventHandler FindNewAsked;
        event __DocXMLAnalyzer_FindSelectInCodeEventHandler FindSelectInCode;
        event __DocXMLAnalyzer_NewXmlAnalysisEventHandler NewXmlAnalysis;
        event __DocXMLAnalyzer_RefreshEventHandler Refresh;
        event __DocXMLAnalyzer_CollapseAllEventHandler CollapseAll;
        event __DocXMLAnalyzer_ExpandAllEventHandler ExpandAll;
        /// <summary>
        /// The same eight events appear in the same order on DocXMLAnalyzerClass and on
        /// __DocXMLAnalyzer_EventProvider, so keep all three lists in step when editing.
        /// </summary>
        event __DocXMLAnalyzer_ClearAllEventHandler ClearAll;
    }

    public partial class CXmlAnalyzerClass
    {
        /// <summary>
        /// The method: target puts InternalCall on the add and remove accessors, so these extern
        /// events have no managed body and the runtime supplies the subscription code.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CXmlAnalyzer_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CXmlAnalyzer_SelectInCodeEventHandler SelectInCode;
    }

    public partial class DocXMLAnalyzerClass
    {
        /// <summary>
        /// These are runtime-supplied events like those of CXmlAnalyzerClass, declared with the
        /// same delegate types as __DocXMLAnalyzer_Event, one for one.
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

    internal sealed partial class __CXmlAnalyzer_EventProvider
    {
        /// <summary>
        /// Because the implementation is explicit, these accessors are reached only through an
        /// __CXmlAnalyzer_Event reference. Each one passes the handler unchanged to the add_ or
        /// remove_ method of the same event name in the provider.
        /// </summary>
        event __CXmlAnalyzer_FindMenuPopupAskedEventHandler __CXmlAnalyzer_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }
        event __CXmlAnalyzer_SelectInCodeEventHandler __CXmlAnalyzer_Event.SelectInCode { add { add_SelectInCode(value); } remove { remove_SelectInCode(value); } }
    }

    internal sealed partial class __DocXMLAnalyzer_EventProvider
    {
        /// <summary>
        /// These eight explicit accessor pairs forward the handler, unchanged, to the add_ or
        /// remove_ method named after each event.
        /// </summary>
        event __DocXMLAnalyzer_FindMenuPopupAskedEventHandler __DocXMLAnalyzer_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }
        event __DocXMLAnalyzer_FindNewAskedEventHandler __DocXMLAnalyzer_Event.FindNewAsked { add { add_FindNewAsked(value); } remove { remove_FindNewAsked(value); } }
        event __DocXMLAnalyzer_FindSelectInCodeEventHandler __DocXMLAnalyzer_Event.FindSelectInCode { add { add_FindSelectInCode(value); } remove { remove_FindSelectInCode(value); } }
        event __DocXMLAnalyzer_NewXmlAnalysisEventHandler __DocXMLAnalyzer_Event.NewXmlAnalysis { add { add_NewXmlAnalysis(value); } remove { remove_NewXmlAnalysis(value); } }
        event __DocXMLAnalyzer_RefreshEventHandler __DocXMLAnalyzer_Event.Refresh { add { add_Refresh(value); } remove { remove_Refresh(value); } }
        event __DocXMLAnalyzer_CollapseAllEventHandler __DocXMLAnalyzer_Event.CollapseAll { add { add_CollapseAll(value); } remove { remove_CollapseAll(value); } }
        event __DocXMLAnalyzer_ExpandAllEventHandler __DocXMLAnalyzer_Event.ExpandAll { add { add_ExpandAll(value); } remove { remove_ExpandAll(value); } }
        event __DocXMLAnalyzer_ClearAllEventHandler __DocXMLAnalyzer_Event.ClearAll { add { add_ClearAll(value); } remove { remove_ClearAll(value); } }
    }
}
