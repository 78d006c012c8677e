namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    /// <summary>
    /// Defines an enumerator that represents all available operation scopes.
    /// </summary>
    internal enum OperationScope : int
    {
        /// <summary>
        /// Refresh is negative so it stays apart from the real scopes that start at 0.
        /// </summary>
        scopeRefresh = -1,
        scopeMethod = 0,
        scopeDocument = 1,
        scopeProject = 2,
        scopeSolution = 3,
        scopeClass = 4,
        scopeSolutionFolder = 5
    }

}
