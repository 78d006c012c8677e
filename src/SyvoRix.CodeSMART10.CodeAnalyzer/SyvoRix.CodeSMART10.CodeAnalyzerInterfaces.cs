/*
 * Declares two contracts. IProblem is a settable record of one reported problem: category, numeric
 * kind, span and extra text. IElement is a code item with a dead-code kind, a read-only start
 * position and a settable IsUsed flag.
 */
using EnvDTE;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
	interface IProblem
	{
		CategoryKind Category { get; set; }
		CodeElement CodeElement { get; set; }
		string Name { get; set; }
		int Kind { get; set; }
		int Line { get; set; }
		int Col { get; set; }
		int EndLine { get; set; }
		int EndCol { get; set; }
		bool CanBeReported { get; set; }
		string AdditionalInfo { get; set; }
	}

	interface IElement
	{
		DeadCodeKind Kind { get; set; }
		CodeElement CodElement { get ; }
		string Signature { get; }
		string Name { get; }
		int Line { get; }
		int Col { get; }
		int EndLine { get; set; }
		int EndCol { get; set; }
		bool IsUsed { get; set; }
	}
}
