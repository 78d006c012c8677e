using System;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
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
}
