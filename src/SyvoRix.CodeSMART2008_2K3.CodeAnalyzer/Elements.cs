/*
 * Declares the enumerations the analyzer shares. CategoryKind names a problem group, and the
 * Standards, CodeComplexity, Optimization, PotentialProblems and DeadCode kinds list the checks in
 * those groups. OperationScope is the scope that Options.Scope selects and that SaveRefreshData
 * switches on. The vsCM kinds, ImplementorKind and the parameter kinds use power-of-two values, so
 * they can be combined as flags.
 */
namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
    using System;
    using SyvoRix.CodeSMART2008_2K3.Globals;
    using EnvDTE;
    
    ///////////////////////////////////////////////////////////////////////////////////////////////// Enums  

    internal enum CategoryKind
    {
        /// <summary>
        /// Values run from 0 in declaration order. CodeAnalyzer sends the category to the grid as
        /// this integer, so reordering changes what the grid receives.
        /// </summary>
        Others,
        DeadCode,
        CodeComplexity,
        Standards,
        Optimization,
        PotentialProblems
    }

    internal enum DeadCodeKind
    {
        /// <summary>
        /// NotSet sits at -1, so None is 0 and LocalVar starts the real kinds at 1.
        /// </summary>
        NotSet = -1,
        None,
        LocalVar,
        LocalConst,
        Param,
        Var,
        Const,
        API,
        Method,
        Property,
        Event,
        Enum,
        EnumItem,
        Struct,
        Delegate,
        Class,
        Interface,
        TrueFalseConditions
    }

    internal enum vsCMConstKind
    {
        vsCMConstKindNone = 0x0,
        vsCMConstKindConst = 0x1,
        vsCMConstKindReadOnly = 0x2
    }

    internal enum vsCMInheritanceKind
    {
        vsCMInheritanceKindNone = 0x0,
        vsCMInheritanceKindAbstract = 0x1,
        vsCMInheritanceKindSealed = 0x2
    }

    internal enum vsCMOverrideKind
    {
        vsCMOverrideKindNone = 0x0,
        vsCMOverrideKindAbstract = 0x1,
        vsCMOverrideKindVirtual = 0x2,
        vsCMOverrideKindOverride = 0x4,
        vsCMOverrideKindNew = 0x8,
        vsCMOverrideKindSealed = 0x10
    }

    internal enum ImplementorKind
    {
        /// <summary>
        /// Interface and Event follow None as 1 and 2, so every kind after None is a single bit.
        /// </summary>
        NotSet = -1,
        None,
        Interface,
        Event,
        Overload = 0x4,
        Override = 0x8,
        Virtual = 0x10,
        Abstract = 0x20
    }

    internal enum vsCMParameterKind
    {
        vsCMParameterKindNone = 0x0,
        vsCMParameterKindIn = 0x1,
        vsCMParameterKindRef = 0x2,
        vsCMParameterKindOut = 0x4,
        vsCMParameterKindOptional = 0x8,
        vsCMParameterKindParamArray = 0x10
    }

    internal enum OperationScope
    {
        /// <summary>
        /// At -1, outside the 0 to 3 range of real scopes; PerformAnalysis passes it to Parse for a
        /// refresh in place of Options.Scope.
        /// </summary>
        scopeRefresh = -1,
        scopeMethod,
        scopeDocument,
        scopeProject,
        scopeSolution
    }

    internal enum StandardsKind
    {
        TypeInheritanceSuffix,
        InterfacePrefix,
        TypeNamingHabbit,
        DeclarationSize,
        EnumItemsPrefix,
        EventHandlersRecommendedSignature,
        SerializationConsistency,
        VBTypeCharactersUsage,
        PropertiesInsteadMethods,
        ConstructorInAbstractTypes,
        ProtectedVirtualInSealedTypes,
        EnumsZeroValue
    }

    internal enum CodeComplexityKind
    {
        NoFunctionality,
        EmptyStructureBlocks,
        WithBlockNecessity,
        ConstructorConsistency,
        MethodParameterCount,
        TypeMemberCount,
        CyclomaticComplexity,
        MethodLineCount,
        BlockConditionComplexity,
        NestedBlocks
    }

    internal enum OptimizationKind
    {
        StringConcatenation,
        VBSpecificReplaceUsage,
        ThrowException,
        ObjectConstructionInLoop,
        GCCollectCalls,
        LocalConstValueHidesFieldConstValue,
        ConstInsteadLiteral,
        LocalConstantsPromoting,
        IndependentConditionInLoop,
        ReDimInLoop
    }

    internal enum PotentialProblemsKind
    {
        OptionalParametersInPublics,
        PublicFields,
        LocalsHideTypeMembers,
        StringInitialization,
        IfConditionAssignment,
        DefaultCaseMissing,
        ReturnInsteadExitFunction,
        EqualsGetHashCode,
        StaticObjectFields,
        MethodPropertyConflict,
        AtributeUsagePresence,
        VBSpecificFunctions
    }
}
