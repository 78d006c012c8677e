using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    /// <summary>
    /// Defines an interface that declares read/write access to the information about a problem,
    /// that is used to build the output.
    /// </summary>
    /// 
    internal interface IProblem
    {
        CategoryKind Category { get; set; }

        CodeElement CodElement { get; set; }
        string Name { get; set; }
        int Kind { get; set; }
        int Line { get; set; }
        int Col { get; set; }
        int EndLine { get; set; }
        int EndCol { get; set; }
        /// <summary>
        /// Lets a detected problem be kept but left out of the output.
        /// </summary>
        bool CanBeReported { get; set; }
        /// <summary>
        /// Free text shown with the problem, such as the keyword and depth of a nested block.
        /// </summary>
        string AdditionalInfo { get; set; }
    }
}
