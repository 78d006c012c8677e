namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
/// <summary>
/// Defines an enumeration that represents kind of potential problem detected and reported.
/// </summary>
internal enum PotentialProblemsKind
{
    /// <summary>
    /// Values are stored as the integer kind of a problem in the PotentialProblems category, so
    /// existing numbers should not change.
    /// </summary>
    OptionalParametersInPublics = 0,
    PublicFields = 1,
    LocalsHideTypeMembers = 2,
    StringInitialization = 3,
    IfConditionAssignment = 4,
    DefaultCaseMissing = 5,
    ReturnInsteadExitFunction = 6,
    EqualsGetHashCode = 7,
    StaticObjectFields = 8,
    MethodPropertyConflict = 9,
    AtributeUsagePresence = 10,
    VBSpecificFunctions = 11,
    /// <summary>
    /// A kind that AnalyzerWrapper excuses for implementors and that no engine reports.
    /// </summary>
    EmptyCatchBlock = 100
}

}
