namespace MeldeZa
{
    using System.Runtime.InteropServices;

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
