using System;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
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
