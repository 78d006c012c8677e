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
    public class CCodeAnalyzerClass : __CCodeAnalyzer_Event
    {
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeAnalyzer_MenuPopupAskedEventHandler MenuPopupAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeAnalyzer_OperationAskedEventHandler OperationAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeAnalyzer_BrowseInCodeAskedEventHandler BrowseInCodeAsked;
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
    /// The event interfaces that the coclass interfaces and the event providers name. CodeAnalyzer
    /// subscribes to the analyzer's events; Mono has no event providers, it calls the component's
    /// own implementation of this interface, found by the Guid. No caller subscribes to the
    /// document analyzer's events, so it declares none.
    /// </summary>
    [ComEventInterface(typeof(__CCodeAnalyzer), typeof(__CCodeAnalyzer_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("C77BEE5E-7C19-4B84-8880-C34D8731C5D4")]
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
    }
}
