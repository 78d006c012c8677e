/*
 * Receives the three spell-checker events of the __CSpChecker interface and forwards each one to
 * its own delegate field. Every ref argument is passed straight through, so values a handler
 * writes go back to the caller. An event whose field is null does nothing.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using DAO;
using EnvDTE;
using GridEX20;

namespace ZalviTra
{
	[ClassInterface(ClassInterfaceType.None)]
	internal sealed class __CSpChecker_SinkHelper : __CSpChecker
	{
		#region Member Variables
		
		/// <summary>
		/// These fields are public so code outside the class can attach handlers directly, with one
		/// field per event.
		/// </summary>
		public __CSpChecker_SpellMenuPopupAskedEventHandler m_SpellMenuPopupAskedDelegate;
		public __CSpChecker_SpellActionEventHandler m_SpellActionDelegate;
		public __CSpChecker_CorrectionEndedEventHandler m_CorrectionEndedDelegate;
		/// <summary>
		/// Set to 0 by the constructor; this class never reads or changes it afterwards.
		/// </summary>
		public int m_dwCookie;

		#endregion

		#region Constructor and Destructor

		internal __CSpChecker_SinkHelper()
		{
			m_dwCookie = 0;
			m_SpellMenuPopupAskedDelegate = null;
			m_SpellActionDelegate = null;
			m_CorrectionEndedDelegate = null;
		}

		#endregion

		#region Events from __CSpChecker

		public void SpellMenuPopupAsked(ref jgexHitTestConstants Reason, ref bool CurrentFindWasWholeWordOnly,
			ref bool CurrentFindWasMatchCase, ref int CurrentPosition, ref bool ShouldTakeASuggestion,
			ref bool NoSenseSuggestion, ref string Suggestion)
		{
			// Without a handler, the event returns at once and every ref argument keeps the value
			// it arrived with.
			if (m_SpellMenuPopupAskedDelegate != null)
			{
				m_SpellMenuPopupAskedDelegate(ref Reason, ref CurrentFindWasWholeWordOnly,
					ref CurrentFindWasMatchCase, ref CurrentPosition, ref ShouldTakeASuggestion, ref NoSenseSuggestion, ref Suggestion);
			}
		}

		/// <summary>
		/// A handler may set SpellGridModified or CheckStopped, and those writes travel back
		/// through the ref parameters.
		/// </summary>
		public void SpellAction(ref short Action, ref string Word, ref bool SpellGridModified, ref bool CheckStopped)
		{
			if (m_SpellActionDelegate != null)
			{
				m_SpellActionDelegate(ref Action, ref Word, ref SpellGridModified, ref CheckStopped);
			}
		}

		public void CorrectionEnded()
		{
			if (m_CorrectionEndedDelegate != null)
			{
				m_CorrectionEndedDelegate();
			}
		}
		#endregion
	}
}
