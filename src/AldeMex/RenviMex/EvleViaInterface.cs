/*
 * Receives event calls through two sink classes that implement the __DocExtFind and __CExtFind
 * interfaces and pass each call on to a matching delegate field. A listener subscribes by
 * assigning a handler to one of the public m_...Delegate fields. When the interface method is
 * called, the helper passes its arguments to that delegate, including every by-reference argument,
 * so changes a handler makes go back to the caller. A field left null makes its method do nothing.
 */
namespace RenviMex
{
    using System;
    using System.Runtime.InteropServices;

    #region се Definitions се

    /// <summary>
    /// With ClassInterfaceType.None no class interface is generated for COM, so COM callers reach
    /// this object only through the interface it implements.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal sealed class __DocExtFind_SinkHelper : global::RenviMex.__DocExtFind
    {
        /// <summary>
        /// Each delegate field backs the interface method of the same name; null means nobody is
        /// subscribed to that event.
        /// </summary>
        public __DocExtFind_FindTextEventHandler m_FindTextDelegate;
        public __DocExtFind_HistoryReplaceEventHandler m_HistoryReplaceDelegate;
        public __DocExtFind_HistorySearchEventHandler m_HistorySearchDelegate;
        public __DocExtFind_ClearAllEventHandler m_ClearAllDelegate;
        public __DocExtFind_ExpandAllEventHandler m_ExpandAllDelegate;
        public __DocExtFind_CollapseAllEventHandler m_CollapseAllDelegate;
        public __DocExtFind_RefreshEventHandler m_RefreshDelegate;
        public __DocExtFind_NewFindEventHandler m_NewFindDelegate;
        public __DocExtFind_FindSelectInCodeEventHandler m_FindSelectInCodeDelegate;
        public __DocExtFind_FindNewAskedEventHandler m_FindNewAskedDelegate;
        public __DocExtFind_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
        /// <summary>
        /// Set to zero by the constructor; no code in this class reads or changes it.
        /// </summary>
        public int m_dwCookie;

        public void FindText(ref string a)
        {
            // With no handler the call is dropped and a keeps the value passed in; with a combined
            // delegate each handler runs in turn and sees the value the previous one left in a.
            if (m_FindTextDelegate != null)
                m_FindTextDelegate(ref a);
        }

        /// <summary>
        /// Only a is passed by reference, so a handler can return a new value for it, while b is
        /// input only.
        /// </summary>
        public void HistoryReplace(ref System.Int16 a, System.Int16 b)
        {
            if (m_HistoryReplaceDelegate != null)
                m_HistoryReplaceDelegate(ref a, b);
        }

        public void HistorySearch(ref System.Int16 a, System.Int16 b)
        {
            if (m_HistorySearchDelegate != null)
                m_HistorySearchDelegate(ref a, b);
        }

        public void ClearAll()
        {
            if (m_ClearAllDelegate != null)
                m_ClearAllDelegate();
        }

        public void ExpandAll()
        {
            if (m_ExpandAllDelegate != null)
                m_ExpandAllDelegate();
        }

        public void CollapseAll()
        {
            if (m_CollapseAllDelegate != null)
                m_CollapseAllDelegate();
        }

        public void Refresh()
        {
            if (m_RefreshDelegate != null)
                m_RefreshDelegate();
        }

        public void NewFind()
        {
            if (m_NewFindDelegate != null)
                m_NewFindDelegate();
        }

        public void FindSelectInCode(ref object a)
        {
            if (m_FindSelectInCodeDelegate != null)
                m_FindSelectInCodeDelegate(ref a);
        }

        public void FindNewAsked()
        {
            if (m_FindNewAskedDelegate != null)
                m_FindNewAskedDelegate();
        }

        /// <summary>
        /// All five arguments are by reference, so a handler may change any of them and the caller
        /// sees those changes after this returns.
        /// </summary>
        public void FindMenuPopupAsked(ref global::GridEX20.jgexHitTestConstants a, ref bool b, ref int c, ref bool d, ref string e)
        {
            if (m_FindMenuPopupAskedDelegate != null)
                m_FindMenuPopupAskedDelegate(ref a, ref b, ref c, ref d, ref e);
        }

        /// <summary>
        /// The object starts with no subscribers, so every interface method does nothing until a
        /// delegate is assigned.
        /// </summary>
        internal __DocExtFind_SinkHelper()
        {
            m_dwCookie = 0;
            m_FindTextDelegate = null;
            m_HistoryReplaceDelegate = null;
            m_HistorySearchDelegate = null;
            m_ClearAllDelegate = null;
            m_ExpandAllDelegate = null;
            m_CollapseAllDelegate = null;
            m_RefreshDelegate = null;
            m_NewFindDelegate = null;
            m_FindSelectInCodeDelegate = null;
            m_FindNewAskedDelegate = null;
            m_FindMenuPopupAskedDelegate = null;
        }
    }

    [ClassInterface(ClassInterfaceType.None)]
    internal sealed class __CExtFind_SinkHelper : global::RenviMex.__CExtFind
    {
        public __CExtFind_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
        public int m_dwCookie;

        /// <summary>
        /// Passes all eight by-reference arguments to the delegate in the same order, so each value
        /// a handler writes goes back to the caller.
        /// </summary>
        public void FindMenuPopupAsked(ref global::GridEX20.jgexHitTestConstants a, ref System.Int16 b, ref bool c, ref bool d, ref int e, ref bool f, ref bool g, ref string h)
        {
            if (m_FindMenuPopupAskedDelegate != null)
                m_FindMenuPopupAskedDelegate(ref a, ref b, ref c, ref d, ref e, ref f, ref g, ref h);
        }

        /// <summary>
        /// Starts with no subscriber and the cookie at zero, like the other helper.
        /// </summary>
        internal __CExtFind_SinkHelper()
        {
            m_dwCookie = 0;
            m_FindMenuPopupAskedDelegate = null;
        }
    }

    #endregion
}
