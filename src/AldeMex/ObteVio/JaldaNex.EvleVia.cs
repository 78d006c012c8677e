/*
 * Receives callbacks through two event interfaces, __CExtFind and __DocExtFind, and passes each
 * one to a delegate stored in a public field of the matching sink class. A callback whose delegate
 * field is null does nothing. A caller therefore wires up only the events it wants, by assigning
 * those fields. ref arguments reach the handler by reference, so values the handler writes go back
 * to whoever raised the event. Each class also has an integer field, m_dwCookie, which the
 * constructor sets to 0 and which nothing here changes.
 */
using GridEX20;
using System;
using System.Runtime.InteropServices;
namespace ObteVio {
	/// <summary>
	/// ClassInterfaceType.None stops COM interop from generating a class interface, so only the
	/// implemented event interface is exposed. FHidden marks the type as hidden in type libraries.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
	public sealed class __CExtFind_SinkHelper : __CExtFind
	{
		public void FindMenuPopupAsked(ref jgexHitTestConstants HitArea, ref short Ret, ref bool Cancel, ref bool Header, ref int Index, ref bool ShowChildPosAlways, ref bool LastChildOffset, ref string Caption)
		{
			// The field is read once into a local, so the null check and the call use the same
			// delegate even if the field is reassigned or cleared in between. Through the ref
			// parameters, a handler can change Cancel, Ret, Caption and the others, and the raiser
			// sees the new values.
			__CExtFind_FindMenuPopupAskedEventHandler findMenuPopupAskedDelegate = this.m_FindMenuPopupAskedDelegate;
			if (findMenuPopupAskedDelegate != null)
			{
				findMenuPopupAskedDelegate(ref HitArea, ref Ret, ref Cancel, ref Header, ref Index, ref ShowChildPosAlways, ref LastChildOffset, ref Caption);
			}
		}
		public void SelectInCode(ref int lId)
		{
			__CExtFind_SelectInCodeEventHandler selectInCodeDelegate = this.m_SelectInCodeDelegate;
			if (selectInCodeDelegate != null)
			{
				selectInCodeDelegate(ref lId);
			}
		}
		public void OperationCompleted()
		{
			__CExtFind_OperationCompletedEventHandler operationCompletedDelegate = this.m_OperationCompletedDelegate;
			if (operationCompletedDelegate != null)
			{
				operationCompletedDelegate();
			}
		}
		/// <summary>
		/// internal keeps construction inside this assembly. All delegates start null, so every
		/// callback does nothing until its field is assigned.
		/// </summary>
		internal __CExtFind_SinkHelper()
		{
			this.m_dwCookie = 0;
			this.m_FindMenuPopupAskedDelegate = null;
			this.m_SelectInCodeDelegate = null;
			this.m_OperationCompletedDelegate = null;
		}
		/// <summary>
		/// Assigning a field with = replaces any earlier handler, while += combines handlers into
		/// one multicast delegate that the forwarding method invokes in a single call.
		/// </summary>
		public __CExtFind_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
		public __CExtFind_SelectInCodeEventHandler m_SelectInCodeDelegate;
		public __CExtFind_OperationCompletedEventHandler m_OperationCompletedDelegate;
		/// <summary>
		/// Starts at 0, and nothing in this class reads or writes it after the constructor.
		/// </summary>
		public int m_dwCookie;
	}
	[TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
	public sealed class __DocExtFind_SinkHelper : __DocExtFind
	{
		public void FindMenuPopupAsked(ref jgexHitTestConstants HitArea, ref bool Header, ref int Index, ref bool lColsOnly, ref string Caption)
		{
			__DocExtFind_FindMenuPopupAskedEventHandler findMenuPopupAskedDelegate = this.m_FindMenuPopupAskedDelegate;
			if (findMenuPopupAskedDelegate != null)
			{
				findMenuPopupAskedDelegate(ref HitArea, ref Header, ref Index, ref lColsOnly, ref Caption);
			}
		}
		public void FindNewAsked()
		{
			__DocExtFind_FindNewAskedEventHandler findNewAskedDelegate = this.m_FindNewAskedDelegate;
			if (findNewAskedDelegate != null)
			{
				findNewAskedDelegate();
			}
		}
		/// <summary>
		/// vEnv is an object passed by ref, so a handler can replace the reference itself, not only
		/// change the object it points to.
		/// </summary>
		public void FindSelectInCode(ref object vEnv)
		{
			__DocExtFind_FindSelectInCodeEventHandler findSelectInCodeDelegate = this.m_FindSelectInCodeDelegate;
			if (findSelectInCodeDelegate != null)
			{
				findSelectInCodeDelegate(ref vEnv);
			}
		}
		public void NewFind()
		{
			__DocExtFind_NewFindEventHandler newFindDelegate = this.m_NewFindDelegate;
			if (newFindDelegate != null)
			{
				newFindDelegate();
			}
		}
		public void Refresh()
		{
			__DocExtFind_RefreshEventHandler refreshDelegate = this.m_RefreshDelegate;
			if (refreshDelegate != null)
			{
				refreshDelegate();
			}
		}
		public void CollapseAll()
		{
			__DocExtFind_CollapseAllEventHandler collapseAllDelegate = this.m_CollapseAllDelegate;
			if (collapseAllDelegate != null)
			{
				collapseAllDelegate();
			}
		}
		public void ExpandAll()
		{
			__DocExtFind_ExpandAllEventHandler expandAllDelegate = this.m_ExpandAllDelegate;
			if (expandAllDelegate != null)
			{
				expandAllDelegate();
			}
		}
		/// <summary>
		/// Num is ref, so a handler may change it for the caller. lShow is passed by value, so any
		/// change a handler makes to it is lost.
		/// </summary>
		public void HistorySearch(ref short Num, short lShow)
		{
			__DocExtFind_HistorySearchEventHandler historySearchDelegate = this.m_HistorySearchDelegate;
			if (historySearchDelegate != null)
			{
				historySearchDelegate(ref Num, lShow);
			}
		}
		public void HistoryReplace(ref short Num, short lShow)
		{
			__DocExtFind_HistoryReplaceEventHandler historyReplaceDelegate = this.m_HistoryReplaceDelegate;
			if (historyReplaceDelegate != null)
			{
				historyReplaceDelegate(ref Num, lShow);
			}
		}
		public void ClearAll()
		{
			__DocExtFind_ClearAllEventHandler clearAllDelegate = this.m_ClearAllDelegate;
			if (clearAllDelegate != null)
			{
				clearAllDelegate();
			}
		}
		/// <summary>
		/// A handler may replace vSearchText, and the caller sees the new string once the call
		/// returns.
		/// </summary>
		public void FindText(ref string vSearchText)
		{
			__DocExtFind_FindTextEventHandler findTextDelegate = this.m_FindTextDelegate;
			if (findTextDelegate != null)
			{
				findTextDelegate(ref vSearchText);
			}
		}
		public void Highlight(ref bool vValue)
		{
			__DocExtFind_HighlightEventHandler highlightDelegate = this.m_HighlightDelegate;
			if (highlightDelegate != null)
			{
				highlightDelegate(ref vValue);
			}
		}
		internal __DocExtFind_SinkHelper()
		{
			this.m_dwCookie = 0;
			this.m_FindMenuPopupAskedDelegate = null;
			this.m_FindNewAskedDelegate = null;
			this.m_FindSelectInCodeDelegate = null;
			this.m_NewFindDelegate = null;
			this.m_RefreshDelegate = null;
			this.m_CollapseAllDelegate = null;
			this.m_ExpandAllDelegate = null;
			this.m_HistorySearchDelegate = null;
			this.m_HistoryReplaceDelegate = null;
			this.m_ClearAllDelegate = null;
			this.m_FindTextDelegate = null;
			this.m_HighlightDelegate = null;
		}
		public __DocExtFind_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
		public __DocExtFind_FindNewAskedEventHandler m_FindNewAskedDelegate;
		public __DocExtFind_FindSelectInCodeEventHandler m_FindSelectInCodeDelegate;
		public __DocExtFind_NewFindEventHandler m_NewFindDelegate;
		public __DocExtFind_RefreshEventHandler m_RefreshDelegate;
		public __DocExtFind_CollapseAllEventHandler m_CollapseAllDelegate;
		public __DocExtFind_ExpandAllEventHandler m_ExpandAllDelegate;
		public __DocExtFind_HistorySearchEventHandler m_HistorySearchDelegate;
		public __DocExtFind_HistoryReplaceEventHandler m_HistoryReplaceDelegate;
		public __DocExtFind_ClearAllEventHandler m_ClearAllDelegate;
		public __DocExtFind_FindTextEventHandler m_FindTextDelegate;
		public __DocExtFind_HighlightEventHandler m_HighlightDelegate;
		/// <summary>
		/// Same as in __CExtFind_SinkHelper: it is 0 from the constructor and untouched elsewhere
		/// in this class.
		/// </summary>
		public int m_dwCookie;
	}
}
