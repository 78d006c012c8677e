using System;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
	/// <summary>
	/// Possible problem found event args.
	/// </summary>
	internal class PossibleProblemFoundEventArgs : EventArgs
	{
		/// <summary>
		/// Possible problem found.
		/// </summary>
		public readonly IProblem problem;

		/// <summary>
		/// Initializes a new instance of the <see cref="PossibleProblemFoundEventArgs"/> class.
		/// </summary>
		/// <param name="problem">The possible problem found.</param>
		public PossibleProblemFoundEventArgs(IProblem problem)
		{
			// The possible problem is stored as given; null is not rejected.
			this.problem = problem;
		}
	}
}
