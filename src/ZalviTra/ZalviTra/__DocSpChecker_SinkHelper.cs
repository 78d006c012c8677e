/*
 * Receives the seven events of the __DocSpChecker interface and hands each one to its own delegate
 * field, doing nothing when that field is null. Six of the events take no arguments.
 * SpellMenuPopupAsked passes its five ref values through in order, so whatever its handler writes
 * returns to the raiser. The constructor zeroes the cookie and clears every delegate.
 */
using System.Runtime.InteropServices;
using System.Windows.Forms;

using DAO;
using EnvDTE;
using GridEX20;

namespace ZalviTra
{
	[ClassInterface(ClassInterfaceType.None)]
	internal sealed class __DocSpChecker_SinkHelper : __DocSpChecker
	{
		#region Member Variables

		public __DocSpChecker_ClearAllEventHandler m_ClearAllDelegate;
		public __DocSpChecker_ExpandAllEventHandler m_ExpandAllDelegate;
		public __DocSpChecker_CollapseAllEventHandler m_CollapseAllDelegate;
		public __DocSpChecker_RefreshEventHandler m_RefreshDelegate;
		public __DocSpChecker_NewFindSpellEventHandler m_NewFindSpellDelegate;
		public __DocSpChecker_SpellNewAskedEventHandler m_SpellNewAskedDelegate;
		public __DocSpChecker_SpellMenuPopupAskedEventHandler m_SpellMenuPopupAskedDelegate;
		/// <summary>
		/// Set to 0 by the constructor and neither read nor changed anywhere in this class.
		/// </summary>
		public int m_dwCookie;

		#endregion

		#region Constructor and Destructor

		/// <summary>
		/// Each field is cleared explicitly, which matches the defaults the runtime already gives
		/// them.
		/// </summary>
		internal __DocSpChecker_SinkHelper()
		{
			m_dwCookie = 0;
			m_ClearAllDelegate = null;
			m_ExpandAllDelegate = null;
			m_CollapseAllDelegate = null;
			m_RefreshDelegate = null;
			m_NewFindSpellDelegate = null;
			m_SpellNewAskedDelegate = null;
			m_SpellMenuPopupAskedDelegate = null;
		}
		
		#endregion

		#region Events from __DocSpChecker

		/// <summary>
		/// Each parameterless event below follows one pattern: invoke the matching delegate only if
		/// one is set.
		/// </summary>
		public void ClearAll()
		{
			if (m_ClearAllDelegate != null)
			{
				m_ClearAllDelegate();
			}
		}

		public void ExpandAll()
		{
			if (m_ExpandAllDelegate != null)
			{
				m_ExpandAllDelegate();
			}
		}

		public void CollapseAll()
		{
			if (m_CollapseAllDelegate != null)
			{
				m_CollapseAllDelegate();
			}
		}

		public void Refresh()
		{
			if (m_RefreshDelegate != null)
			{
				m_RefreshDelegate();
			}
		}

		public void NewFindSpell()
		{
			if (m_NewFindSpellDelegate != null)
			{
				m_NewFindSpellDelegate();
			}
		}

		public void SpellNewAsked()
		{
			if (m_SpellNewAskedDelegate != null)
			{
				m_SpellNewAskedDelegate();
			}
		}

		public void SpellMenuPopupAsked(ref jgexHitTestConstants Reason, ref bool IdenticalColsFound,
			ref int CurrentPosition, ref bool NoSenseSuggestionFound, ref string Suggestion)
		{
			// Because the parameters are ref, a handler can rewrite any of them, for example by
			// filling Suggestion or setting NoSenseSuggestionFound. With no handler, they all
			// return as passed.
			if (m_SpellMenuPopupAskedDelegate != null)
			{
				m_SpellMenuPopupAskedDelegate(ref Reason, ref IdenticalColsFound, ref CurrentPosition,
					ref NoSenseSuggestionFound, ref Suggestion);
			}
		}
		#endregion
	}
}
