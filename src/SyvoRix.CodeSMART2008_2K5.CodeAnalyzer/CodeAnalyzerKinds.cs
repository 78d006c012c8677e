using System;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
/// <summary>
/// Defines the categories of the problems detected and reported by the addin.
/// </summary>

internal enum CategoryKind
{
    /// <summary>
    /// Values are stored as the integer category of each reported problem, so existing numbers
    /// should not be renumbered.
    /// </summary>
    Others = 0,
    DeadCode = 1,
    CodeComplexity = 2,
    Standards = 3,
    Optimization = 4,
    PotentialProblems = 5
}

/// <summary>
/// Defines an enumeration that represents kind of code complexity problem detected and reported.
/// </summary>
internal enum CodeComplexityKind
{
    NoFunctionality = 0,
    EmptyStructureBlocks = 1,
    WithBlockNecessity = 2,
    ConstructorConsistency = 3,
    MethodParameterCount = 4,
    TypeMemberCount = 5,
    CyclomaticComplexity = 6,
    MethodLineCount = 7,
    BlockConditionComplexity = 8,
    NestedBlocks = 9,
    /// <summary>
    /// Kinds that AnalyzerWrapper excuses for implementors and that no engine reports; numbered past
    /// the others, so they never equal a reported kind.
    /// </summary>
    RecursiveCycle = 100,
    TooManyAccessedClasses = 101
}

/// <summary>
/// Defines an enumeration that represents kind of dead code element detected and reported.
/// </summary>
internal enum DeadCodeKind
{
    /// <summary>
    /// NotSet is negative so it stays apart from None and from every real element kind.
    /// </summary>
    NotSet = -1,
    None = 0,
    LocalVar = 1,
    LocalConst = 2,
    Param = 3,
    Var = 4,
    Const = 5,
    API = 6,
    Method = 7,
    Property = 8,
    Event = 9,
    Enum = 10,
    EnumItem = 11,
    Struct = 12,
    Delegate = 13,
    Class = 14,
    Interface = 15,
    TrueFalseConditions = 16
}

/// <summary>
/// Defines an enumeration that represents the way a member implements or overrides another one.
/// </summary>
internal enum ImplementorKind
{
    NotSet = -1,
    None = 0,
    Interface = 1,
    Event = 2,
    /// <summary>
    /// Values from Overload upward are powers of two, while Event is 2, so combining flags is only
    /// unambiguous from Overload on.
    /// </summary>
    Overload = 4,
    Override = 8,
    Virtual = 16,
    Abstract = 32
}

}
