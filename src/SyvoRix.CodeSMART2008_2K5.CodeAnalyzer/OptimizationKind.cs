namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
/// <summary>
/// Defines an enumeration that represents kind of optimization problem detcted and reported.
/// </summary>

internal enum OptimizationKind
{
    StringConcatenation = 0,
    VBSpecificReplaceUsage = 1,
    ThrowException = 2,
    ObjectConstructionInLoop = 3,
    GCCollectCalls = 4,
    LocalConstValueHidesFieldConstValue = 5,
    ConstInsteadLiteral = 6,
    LocalConstantsPromoting = 7,
    IndependentConditionInLoop = 8,
    /// <summary>
    /// ReDimInLoop is the kind reported by ReDimStatementInLoopEngine under the Optimization
    /// category.
    /// </summary>
    ReDimInLoop = 9
}

}
