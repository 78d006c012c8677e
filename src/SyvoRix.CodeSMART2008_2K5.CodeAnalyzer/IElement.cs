namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
/// <summary>
/// Defines an interface that declares read/write access to the
/// compound information about a process declaration or an exception past.
/// </summary>
///
internal interface IElement
{
    /// <summary>
    /// Kind is writable so the element can be classified after it is created.
    /// </summary>
    DeadCodeKind Kind { get; set; }

    EnvDTE.CodeElement CodElement { get;}
    string Signature { get;}
    string Name { get;}
    int Line { get;}
    int Col { get;}

    int EndLine {get; set; }
    int EndCol { get; set; }

    /// <summary>
    /// Set while scanning usages; elements still unused afterwards are candidates for dead code
    /// reports.
    /// </summary>
    bool IsUsed { get; set; }
}

}
