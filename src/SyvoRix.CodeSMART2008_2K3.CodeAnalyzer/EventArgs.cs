using System;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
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

	/// <summary>
	/// Inheritance found event args.
	/// </summary>
	internal class InheritanceFoundEventArgs : EventArgs
	{
		/// <summary>
		/// Element found.
		/// </summary>
		public readonly IElement element;

		/// <summary>
		/// Initializes a new instance of the <see cref="InheritanceFoundEventArgs"/> class.
		/// </summary>
		/// <param name="element">The element found.</param>
		public InheritanceFoundEventArgs(IElement element)
		{
			// The inheriting element is stored as given; null is not rejected.
			this.element = element;
		}
	}

	/// <summary>
	/// Implementor Found event args. An element that implements an interface.
	/// </summary>
	internal class ImplementorFoundEventArgs : EventArgs
	{
		/// <summary>
		/// Element found.
		/// </summary>
		public readonly IElement element;

		/// <summary>
		/// Initializes a new instance of the <see cref="ImplementorFoundEventArgs"/> class.
		/// </summary>
		/// <param name="element">The element found.</param>
		public ImplementorFoundEventArgs(IElement element)
		{
			// The implementing element is stored as given; null is not rejected.
			this.element = element;
		}
	}
}
