using EnvDTE;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
	/// <summary>
	/// Kinds that AnalyzerWrapper excuses and ConsecutiveIfsEngine reports, for which the category
	/// enums hold no member; numbered past those enums, so they never equal one of their kinds.
	/// </summary>
	enum ProblemKind
	{
		pkUnconditionalAssignment = 100,
		pkHighClassCoupling,
		pkUnusedParameterizedCatchClause,
		pkUseVerbatimStringLiteralInFilePath
	}

	enum CodeProblemID
	{
		ConsecutiveIfsDetected = 100
	}

	/// <summary>
	/// The language and project kind identifiers that Analyzer compares with.
	/// </summary>
	static class utils
	{
		internal const string VB_LANGUAGE_GUID = CodeModelLanguageConstants.vsCMLanguageVB;
		internal const string CS_LANGUAGE_GUID = CodeModelLanguageConstants.vsCMLanguageCSharp;
		internal const string WEBSITE_PROJECT_GUID = "{E24C65DC-7377-472b-9ABA-BC803B73C61A}";
	}
}
