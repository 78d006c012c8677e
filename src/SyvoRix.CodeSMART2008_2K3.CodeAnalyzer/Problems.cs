/*
 * IElement describes a declaration that the dead-code check tracks through IsUsed. IProblem
 * carries one finding, whose fields CodeAnalyzer.parser_ProblemFound forwards to the result grid.
 */
namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
    using SyvoRix.CodeSMART2008_2K3.Globals;
    using EnvDTE;
    internal interface IElement
    {
        DeadCodeKind Kind { get; set; }
        CodeElement CodElement { get; }
        string Signature { get; }
        string Name { get; }
        int Line { get; }
        int Col { get; }
        bool IsUsed { get; set; }
    }

    internal interface IProblem
    {
        CategoryKind Category { get; set; }
        CodeElement CodElement { get; set; }
        string Name { get; set; }
        int Kind { get; set; }
        int Line { get; set; }
        int Col { get; set; }
        bool CanBeReported { get; set; }
        string AdditionalInfo { get; set; }
    }
}
