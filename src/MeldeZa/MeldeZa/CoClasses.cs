namespace MeldeZa
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The analyzer's coclass interface and class, which the add-in creates (new CCodeAnalyzerClass()): the
    /// default interface joined with the events of its source interface. The CLSID is not in the files, so
    /// its GUID is new; creating one makes the component through COM, and Mono calls its members because
    /// they are marked InternalCall.
    /// </summary>
    [ComImport, Guid("EC5EDCC2-65F3-40AD-8D3E-22B7C748C4E3"), CoClass(typeof(CCodeAnalyzerClass))]
    public interface CCodeAnalyzer : _CCodeAnalyzer, __CCodeAnalyzer_Event
    {
    }

    [ComImport, Guid("7B363EBD-8B4F-491E-8EBC-8C7E039C6DF2"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CCodeAnalyzerClass : _CCodeAnalyzer, CCodeAnalyzer, __CCodeAnalyzer_Event
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Init(EnvDTE.DTE DTEObject, EnvDTE.AddIn AddInObject, SolvaRen.CAppSettings AppSettingsObject_HKCU, SolvaRen.CAppSettings AppSettingsObject_HKLM, DAO.Workspace WorkspaceObject, DAO.Database dbTeam, bool EmptyGrid);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void MarkAllInActiveTextDocument();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void MarkAllInTextDocument(ref EnvDTE.TextDocument tdX);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ProblemFound(int CategoryKind, EnvDTE.CodeElement oCodeElement, int Kind, string sName, int iLine, int iCol, string sAdditionalInfo);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool IsVisible();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern EnvDTE.Window WindowObject();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ExecuteCommand(short CommandID);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool GetOption();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ShowResults();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void PrepareOperation(short CommandID);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FinishOperation(short CommandID);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ShowOptionsDialog();
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeAnalyzer_MenuPopupAskedEventHandler MenuPopupAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeAnalyzer_OperationAskedEventHandler OperationAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeAnalyzer_BrowseInCodeAskedEventHandler BrowseInCodeAsked;
    }

    /// <summary>
    /// The analyzer's events (source interface __CCodeAnalyzer). No event provider for it is in the files;
    /// Mono has none either: it calls the component's own implementation of this interface, found by the Guid.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("A847F17E-D83C-4EDD-B9AF-306F2C0029D6")]
    public interface __CCodeAnalyzer_Event
    {
        event __CCodeAnalyzer_MenuPopupAskedEventHandler MenuPopupAsked;
        event __CCodeAnalyzer_OperationAskedEventHandler OperationAsked;
        event __CCodeAnalyzer_BrowseInCodeAskedEventHandler BrowseInCodeAsked;
    }

    /// <summary>
    /// The coclass interfaces that CGrammarClass and DocCodeAnalyzerClass name: the default interface,
    /// joined for DocCodeAnalyzer with its event interface.
    /// </summary>
    [ComImport, Guid("764697AD-1CF1-4C03-9936-DFFBD6D2AA8A"), CoClass(typeof(CGrammarClass))]
    public interface CGrammar : _CGrammar
    {
    }

    [ComImport, Guid("76D6DF7F-504E-490F-A43A-11F402B73D20"), CoClass(typeof(DocCodeAnalyzerClass))]
    public interface DocCodeAnalyzer : _DocCodeAnalyzer, __DocCodeAnalyzer_Event
    {
    }

    /// <summary>
    /// The event interface that DocCodeAnalyzerClass names. No event provider for this library is in
    /// the files, and no caller subscribes, so it declares no events.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DocCodeAnalyzer_Event
    {
    }
}
