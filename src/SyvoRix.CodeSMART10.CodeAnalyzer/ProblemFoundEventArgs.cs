using System;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
	/// <summary>
	/// Problem found event args.
	/// </summary>
	internal class ProblemFoundEventArgs : EventArgs
	{
		/// <summary>
		/// Problem Found.
		/// </summary>
		public readonly IProblem problem;

		/// <summary>
		/// Initializes a new instance of the <see cref="ProblemFoundEventArgs"/> class.
		/// </summary>
		/// <param name="problem">The problem found.</param>
		public ProblemFoundEventArgs(IProblem problem)
		{
			// The problem is stored as given; null is not rejected.
			this.problem = problem;
		}
	}
}
