namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
	/// <summary>
	/// Kinds that AnalyzerWrapper excuses for implementors and no engine reports, for which the category enums hold
	/// no member; numbered past those enums, so they never equal one of their kinds.
	/// </summary>
	enum ProblemKind
	{
		pkNullDereference = 100,
		pkComments,
		pkNames,
		pkPublicFields
	}
}
