using System;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
	/// <summary>
	/// Event field engine.
	/// </summary>
	internal class EventEngine : IDisposable
	{
		/// <summary>
		/// Was proper delegate found?
		/// True is a proper delegate.
		/// </summary>
		bool m_properDelegate = false;

		/// <summary>
		/// Gets whether it has the proper delegate.
		/// </summary>
		public bool ProperDelegate
		{
			// When the recommended-signature standard is switched off, every event counts as
			// proper, whatever Process found.
			get { return (!Options.Standards.EventHandlersRecommendedSignature || m_properDelegate); }
		}

		/// <summary>
		/// Processes the code element.
		/// </summary>
		/// <param name="typeinfo">The type info. </param>
		/// <param name="ceX">The code element X.</param>
		public void Process(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
		{
			// assume it doesn't have a proper delegate until it does.
			m_properDelegate = false;

			EnvDTE80.CodeEvent codeEvent = ceX as EnvDTE80.CodeEvent;
			if (codeEvent == null)
				return;

			// Only delegate-typed events are checked; any other event type leaves the flag false.
			EnvDTE80.CodeDelegate2 delegate2 = codeEvent.Type.CodeType as EnvDTE80.CodeDelegate2;
			if (delegate2 == null)
				return;

			bool specificGenericEvenHandler = false;

			// The generic EventHandler spelling differs by language, so the prefix is matched per
			// language; other languages fall through to the parameter check.
			if (ceX.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp)
			{
				specificGenericEvenHandler = delegate2.FullName.StartsWith("System.EventHandler<");
			}
			else if (ceX.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB)
			{
				specificGenericEvenHandler = delegate2.FullName.StartsWith("System.EventHandler(Of ");
			}

			if (specificGenericEvenHandler)
			{
				// A closed generic EventHandler already has the sender-and-args shape, so its
				// parameters are not inspected.
				m_properDelegate = true;
				return;
			}

			EnvDTE.CodeElements parameters = delegate2.Parameters;
			if (parameters == null)
				return;

			// must have exactly 2 parameters
			if (parameters.Count != 2)
				return;

			// 1st parameter must be an object
			EnvDTE80.CodeParameter2 param = parameters.Item(1) as EnvDTE80.CodeParameter2;
			if (param == null)
				return;
			// The sender must be exactly System.Object by full name; a more specific sender type
			// fails the check.
			if (!param.Type.AsFullName.Equals(typeof(System.Object).FullName))
				return;

			// 2nd parameter must be a type derived from EventArgs
			param = parameters.Item(2) as EnvDTE80.CodeParameter2;
			if (param == null)
				return;

			if (param.Type.AsFullName.Equals(typeof(System.EventArgs).FullName))
			{
				m_properDelegate = true;
				return;
			}

			// Exact EventArgs is tested first so the slower derivation query only runs for other
			// argument types.
			if (param.Type.CodeType.get_IsDerivedFrom(typeof(System.EventArgs).FullName))
			{
				m_properDelegate = true;
			}
		}
		#region IDisposable Members

		/// <summary>
		/// Perform application-defined tasks associated with freeing, releasing, or 
		/// resetting unmanaged resources.
		/// Release all referenced objects.
		/// </summary>
		public void Dispose()
		{

		}

		#endregion
	}
}
