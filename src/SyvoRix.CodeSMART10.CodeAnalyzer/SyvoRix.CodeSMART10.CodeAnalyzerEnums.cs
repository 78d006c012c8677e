using System;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
	//*** CATEGORIES ***
	/// <summary>
	/// Defines Problem Categories
	/// </summary>
	enum CategoryKind
	{
		/// <summary>
		/// Category values are paired with the matching Kind enum below to tell what Problem.Kind
		/// means.
		/// </summary>
		Others = 0,
		DeadCode,
		CodeComplexity,
		Standards,
		Optimization,
		PotentialProblems
	}

	/// <summary>
	/// Defines all Dead Code categories
	/// </summary>
	enum DeadCodeKind
	{
		/// <summary>
		/// NotSet stays apart from None, which is the value zero.
		/// </summary>
		NotSet = -1,

		None = 0,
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

	/// <summary>
	/// Defines all Code Complexity categories
	/// </summary>
	enum CodeComplexityKind
	{
		NoFunctionality = 0,
		EmptyStructureBlocks,
		WithBlockNecessity,
		ConstructorConsistency,
		MethodParameterCount,
		TypeMemberCount,
		CyclomaticComplexity,
		MethodLineCount,
		BlockConditionComplexity,
		/// <summary>
		/// Used by NestedLoopBlocksEngine; it must stay last or existing codes shift.
		/// </summary>
		NestedBlocks
	}

	/// <summary>
	/// Defines all Standards categories
	/// </summary>
	enum StandardsKind
	{
		TypeInheritanceSuffix = 0,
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
		StaticInGenericTypes,
		EnumsZeroValue
	}

	/// <summary>
	/// Defines all Optimization categories
	/// </summary>
	enum OptimizationKind
	{
		StringConcatenation = 0,
		VBSpecificReplaceUsage,
		ThrowException,
		ObjectConstructionInLoop,
		GCCollectCalls,
		LocalConstValueHidesFieldConstValue,
		ConstInsteadLiteral,
		LocalConstantsPromoting,
		IndependentConditionInLoop,
		/// <summary>
		/// Used by ReDimStatementInLoopEngine.
		/// </summary>
		ReDimInLoop
	}

	/// <summary>
	/// Defines all Potential Problems categories
	/// </summary>
	enum PotentialProblemsKind
	{
		OptionalParametersInPublics = 0,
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
		VBSpecificFunctions,
	}
	//*** CATEGORIES END HERE ***

	/// <summary>
	/// Used mostly by Usage analyzers - describe type Implementor type
	/// </summary>
	enum ImplementorKind
	{
		/// <summary>
		/// Members from None up to Abstract are single bit values, so they can be combined as
		/// flags.
		/// </summary>
		NotSet = -1,

		None = 0,		//not an implementor
		Interface = 1,	//implementor for .Net interfaces
		Event = 2,		//handles event signature
		Overload = 4,	//overloads base method
		Override = 8,	//overrides base method
		Virtual = 16,	//nonabstract virtual implementation of abstract method
		Abstract = 32	//abstract virtual implementation of abstract method
	}

	/// <summary>
	/// Describes possible problem list refresh scopes
	/// </summary>
	enum OperationScope
	{
		/// <summary>
		/// Refresh is -1 so it stays apart from the real scopes, which start at zero.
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
