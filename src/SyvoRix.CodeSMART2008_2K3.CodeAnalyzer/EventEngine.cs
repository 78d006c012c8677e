using System;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
	/// <summary>
	/// This class implements an engine for code analysis on an event.
	/// Checks for correct signature (Object, EventArgs)
	/// </summary>
	internal class EventEngine : IDisposable
	{
		bool m_properDelegate = false;

		/// <summary>
		/// Returns true if event follows the recommended signature: (Object, EventArgs)
		/// </summary>
		public bool ProperDelegate
		{
			// When the option is off, every event reports as proper.
			get{ return (!Options.Standards.EventHandlersRecommendedSignature || m_properDelegate);}
		}
		
		/// <summary>
		/// Main entry point. This is called once for each element that looks like an event
		/// </summary>
		/// <param name="typeinfo">TypeInfo for the type containing the event</param>
		/// <param name="ceX">Event</param>
        public void Process(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
		{
			// Reset first so that each early return below leaves the event marked improper.
			m_properDelegate = false;

			if (ceX.Kind != EnvDTE.vsCMElement.vsCMElementFunction )
				return ;

			EnvDTE.CodeFunction x = ceX as EnvDTE.CodeFunction;
			if (null == x)
				return;
			
			EnvDTE.CodeDelegate del = x.Type.CodeType as EnvDTE.CodeDelegate;
			if (null == del)
				return;

			EnvDTE.CodeElements cesParameters = del.Parameters;
			if (null == cesParameters)
				return;
			
			if (cesParameters.Count!=2)
				return;

            EnvDTE.CodeParameter param = cesParameters.Item(1) as EnvDTE.CodeParameter;
			if (null == param)
				return;
			
			// The first parameter must be exactly System.Object.
			if (!param.Type.AsFullName.Equals(typeof(Object).FullName))
				return;

            param = cesParameters.Item(2) as EnvDTE.CodeParameter;
			if (null == param)
				return;

			// EventArgs itself or any type derived from it is accepted as the second parameter.
			if (param.Type.AsFullName.Equals(typeof(EventArgs).FullName))
				m_properDelegate = true;

            if (param.Type.CodeType.IsDerivedFrom["System.EventArgs"])
                m_properDelegate = true;
		}
		
		/// <summary>
		/// IDisposable
		/// </summary>
		public void Dispose()
		{
		}
	}
}
