/*
 * Two sealed classes receive calls through the COM event interfaces __DocExtFind and __CExtFind
 * and pass each call on to a .NET delegate. Every interface method checks its matching public
 * delegate field and, if one is set, invokes it with the same arguments in the same order. If the
 * field is null the call does nothing. Ref arguments go to the handler by reference, so any values
 * the handler writes flow back to the caller.
 */
using System;
using System.Windows.Forms;  
using System.Runtime.InteropServices;

namespace AldeMex
{
// Event sink helper for __DocExtFind.

[TypeLibType(TypeLibTypeFlags.FHidden)] // FHIDDEN
[ClassInterface(ClassInterfaceType.None)]
public sealed class __DocExtFind_SinkHelper : __DocExtFind
{
	/// <summary>
	/// Set to zero by the constructor. Neither class reads or changes it after that.
	/// </summary>
	public int m_dwCookie;
	/// <summary>
	/// Each method below reads exactly one of these fields. Assigning with = replaces the earlier
	/// handler, while += combines handlers so each one runs in order.
	/// </summary>
	public __DocExtFind_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate = null;
	public __DocExtFind_FindNewAskedEventHandler m_FindNewAskedDelegate = null;
	public __DocExtFind_FindSelectInCodeEventHandler m_FindSelectInCodeDelegate = null;
	public __DocExtFind_NewFindEventHandler m_NewFindDelegate = null;
	public __DocExtFind_RefreshEventHandler m_RefreshDelegate = null;
	public __DocExtFind_CollapseAllEventHandler m_CollapseAllDelegate = null;
	public __DocExtFind_ExpandAllEventHandler m_ExpandAllDelegate = null;
	public __DocExtFind_HistorySearchEventHandler m_HistorySearchDelegate = null;
	public __DocExtFind_HistoryReplaceEventHandler m_HistoryReplaceDelegate = null;
	public __DocExtFind_ClearAllEventHandler m_ClearAllDelegate = null;
	public __DocExtFind_FindTextEventHandler m_FindTextDelegate = null;
	public __DocExtFind_HighlightEventHandler m_HighlightDelegate = null;

	/// <summary>
	/// The constructor is internal, so only code in this assembly can create a sink.
	/// </summary>
	internal __DocExtFind_SinkHelper()
	{
		m_dwCookie = 0;
	}

	public void FindMenuPopupAsked(
			ref GridEX20.jgexHitTestConstants mnHitTest,
			ref bool mbFindHighlightedText,
			ref int mnHighlightedTextLength,
			ref bool mbHighlightedIsWord,
			ref string msHighlightedText)
	{
		// With no handler attached, the five ref values return unchanged.
		if (this.m_FindMenuPopupAskedDelegate != null)
			this.m_FindMenuPopupAskedDelegate(
				ref mnHitTest,
				ref mbFindHighlightedText,
				ref mnHighlightedTextLength,
				ref mbHighlightedIsWord,
				ref msHighlightedText);
	}

	public void FindNewAsked()
	{
		if (this.m_FindNewAskedDelegate != null)
			this.m_FindNewAskedDelegate();
	}

	public void FindSelectInCode(
			ref object oProject)
	{
		if (this.m_FindSelectInCodeDelegate != null)
			this.m_FindSelectInCodeDelegate(
				ref oProject);
	}

	public void NewFind()
	{
		if (this.m_NewFindDelegate != null)
			this.m_NewFindDelegate();
	}

	public void Refresh()
	{
		if (this.m_RefreshDelegate != null)
			this.m_RefreshDelegate();
	}

	public void CollapseAll()
	{
		if (this.m_CollapseAllDelegate != null)
			this.m_CollapseAllDelegate();
	}

	public void ExpandAll()
	{
		if (this.m_ExpandAllDelegate != null)
			this.m_ExpandAllDelegate();
	}

	/// <summary>
	/// Only nIndex is passed by reference, so the handler can change the index but not the count.
	/// </summary>
	public void HistorySearch(
			ref System.Int16 nIndex,
			System.Int16 nCount)
	{
		if (this.m_HistorySearchDelegate != null)
			this.m_HistorySearchDelegate(
				ref nIndex,
				nCount);
	}

	public void HistoryReplace(
			ref System.Int16 nIndex,
			System.Int16 nCount)
	{
		if (this.m_HistoryReplaceDelegate != null)
			this.m_HistoryReplaceDelegate(
				ref nIndex,
				nCount);
	}

	public void ClearAll()
	{
		if (this.m_ClearAllDelegate != null)
			this.m_ClearAllDelegate();
	}

	public void FindText(
			ref string nFind)
	{
		// The handler may replace the search string, and the replacement goes back to the caller
		// through ref.
		if (this.m_FindTextDelegate != null)
			this.m_FindTextDelegate(
				ref nFind);
	}

	public void Highlight(
			ref bool nHighlight)
	{
		if (this.m_HighlightDelegate != null)
			this.m_HighlightDelegate(
				ref nHighlight);
	}
}


// Event sink helper for __CExtFind.

[TypeLibType(TypeLibTypeFlags.FHidden)] // FHIDDEN
[ClassInterface(ClassInterfaceType.None)]
public sealed class __CExtFind_SinkHelper : __CExtFind
{
	/// <summary>
	/// Zeroed by the constructor and not otherwise used in this class.
	/// </summary>
	public int m_dwCookie;
	public __CExtFind_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate = null;
	public __CExtFind_SelectInCodeEventHandler m_SelectInCodeDelegate = null;
	public __CExtFind_OperationCompletedEventHandler m_OperationCompletedDelegate = null;

	internal __CExtFind_SinkHelper()
	{
		m_dwCookie = 0;
	}

	/// <summary>
	/// This version takes the hit test, column key and permission flags as ref arguments. The
	/// handler receives all eight in the listed order, for example mbHighlightedIsWord before
	/// mnHighlightedTextLength.
	/// </summary>
	public void FindMenuPopupAsked(
			ref GridEX20.jgexHitTestConstants mnHitTest,
			ref System.Int16 mnColKey,
			ref bool mbFindHighlightedText,
			ref bool mbHighlightedIsWord,
			ref int mnHighlightedTextLength,
			ref bool mbAllowReplace,
			ref bool mbFindColumn,
			ref string msHighlightedText)
	{
		if (this.m_FindMenuPopupAskedDelegate != null)
			this.m_FindMenuPopupAskedDelegate(
				ref mnHitTest,
				ref mnColKey,
				ref mbFindHighlightedText,
				ref mbHighlightedIsWord,
				ref mnHighlightedTextLength,
				ref mbAllowReplace,
				ref mbFindColumn,
				ref msHighlightedText);
	}

	public void SelectInCode(
			ref int mnLine)
	{
		// A handler may change mnLine, and the caller sees the new line value.
		if (this.m_SelectInCodeDelegate != null)
			this.m_SelectInCodeDelegate(
				ref mnLine);
	}

	public void OperationCompleted()
	{
		// Takes no arguments, so the handler learns only that the operation finished.
		if (this.m_OperationCompletedDelegate != null)
			this.m_OperationCompletedDelegate();
	}
}

}
