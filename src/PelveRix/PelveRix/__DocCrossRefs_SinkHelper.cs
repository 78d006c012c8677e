/*
 * Implements the __DocCrossRefs interface by passing each of its ten calls on to a matching public
 * delegate field, all of which the constructor sets to null along with the cookie. A call whose
 * field is still null does nothing. Arguments passed by ref, such as identifiers, object names,
 * the found object and the highlight flag, can be replaced by the handler and are returned to the
 * caller. HistorySearch's index and the two parameterless calls carry nothing back.
 */
using System.Runtime.InteropServices;

namespace PelveRix
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __DocCrossRefs_SinkHelper : PelveRix.__DocCrossRefs
    {
        internal __DocCrossRefs_SinkHelper()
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
            this.m_HighlightDelegate = null;
            this.m_ClearAllDelegate = null;
        }

        #region Event Listeners
        public PelveRix.__DocCrossRefs_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;

        /// <summary>
        /// This popup call has its own parameter list, with refreshSelected and no refresh,
        /// previous and next, or change-view flags, so its handler type differs from the other
        /// sinks' popup handlers.
        /// </summary>
        public void FindMenuPopupAsked(ref GridEX20.jgexHitTestConstants hitTestCode, ref bool refreshSelected, ref int displayExpandAndCollapse, ref bool displayClear, ref string extraMenuItems)
        {
            if (this.m_FindMenuPopupAskedDelegate != null)
            {
                // Whatever the handler leaves in refreshSelected, displayExpandAndCollapse,
                // displayClear and extraMenuItems is what the caller reads back; with no handler,
                // the incoming values return unchanged.
                this.m_FindMenuPopupAskedDelegate(ref hitTestCode, ref refreshSelected, ref displayExpandAndCollapse, ref displayClear, ref extraMenuItems);
            }
        }
        public PelveRix.__DocCrossRefs_FindNewAskedEventHandler m_FindNewAskedDelegate;

        public void FindNewAsked()
        {
            if (this.m_FindNewAskedDelegate != null)
            {
                this.m_FindNewAskedDelegate();
            }
        }
        public PelveRix.__DocCrossRefs_FindSelectInCodeEventHandler m_FindSelectInCodeDelegate;

        /// <summary>
        /// PObjFound is an object passed by ref, so a handler may substitute a different object, or
        /// null, and the caller receives that replacement.
        /// </summary>
        public void FindSelectInCode(ref object PObjFound)
        {
            if (this.m_FindSelectInCodeDelegate != null)
            {
                this.m_FindSelectInCodeDelegate(ref PObjFound);
            }
        }
        public PelveRix.__DocCrossRefs_NewFindEventHandler m_NewFindDelegate;

        /// <summary>
        /// A handler may rewrite PStrIdentifier, and the caller then continues with the new string.
        /// </summary>
        public void NewFind(ref string PStrIdentifier)
        {
            if (this.m_NewFindDelegate != null)
            {
                this.m_NewFindDelegate(ref PStrIdentifier);
            }
        }
        public PelveRix.__DocCrossRefs_RefreshEventHandler m_RefreshDelegate;

        public void Refresh(ref string PStrIdentifier)
        {
            if (this.m_RefreshDelegate != null)
            {
                this.m_RefreshDelegate(ref PStrIdentifier);
            }
        }
        public PelveRix.__DocCrossRefs_CollapseAllEventHandler m_CollapseAllDelegate;

        /// <summary>
        /// CollapseAll and ExpandAll take the object name by ref, so a handler may change the name
        /// the caller sees afterwards.
        /// </summary>
        public void CollapseAll(ref string PStrObjectName)
        {
            if (this.m_CollapseAllDelegate != null)
            {
                this.m_CollapseAllDelegate(ref PStrObjectName);
            }
        }
        public PelveRix.__DocCrossRefs_ExpandAllEventHandler m_ExpandAllDelegate;

        public void ExpandAll(ref string PStrObjectName)
        {
            if (this.m_ExpandAllDelegate != null)
            {
                this.m_ExpandAllDelegate(ref PStrObjectName);
            }
        }
        public PelveRix.__DocCrossRefs_HistorySearchEventHandler m_HistorySearchDelegate;

        /// <summary>
        /// The index is passed on exactly as received, with no range check, so the handler must
        /// cope with any int, including negative values.
        /// </summary>
        public void HistorySearch(int pHistoryIndex)
        {
            if (this.m_HistorySearchDelegate != null)
            {
                this.m_HistorySearchDelegate(pHistoryIndex);
            }
        }
        public PelveRix.__DocCrossRefs_HighlightEventHandler m_HighlightDelegate;

        /// <summary>
        /// The handler may flip PBlHighlight, and the caller reads the final value once the call
        /// returns.
        /// </summary>
        public void Highlight(ref bool PBlHighlight)
        {
            if (this.m_HighlightDelegate != null)
            {
                this.m_HighlightDelegate(ref PBlHighlight);
            }
        }
        public PelveRix.__DocCrossRefs_ClearAllEventHandler m_ClearAllDelegate;

        public void ClearAll()
        {
            if (this.m_ClearAllDelegate != null)
            {
                this.m_ClearAllDelegate();
            }
        }
        #endregion

        /// <summary>
        /// The cookie is set to zero in the constructor and is neither read nor updated by any
        /// member here.
        /// </summary>
        public int m_dwCookie;
    }
}
