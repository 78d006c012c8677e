using System.Runtime.InteropServices;

namespace EvriVel
{
    /// <summary>
    ///     Event sink that forwards the CDesignerAnalyzer events to the registered delegates.
    ///</summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __CDesignerAnalyzer_SinkHelper : __CDesignerAnalyzer
    {
        /// <summary>
        /// Each delegate field holds at most the handler last assigned to it; any code with access
        /// to the instance can replace or clear it.
        /// </summary>
        public __CDesignerAnalyzer_MenuPopupAskedEventHandler   m_MenuPopupAskedDelegate;
        public __CDesignerAnalyzer_OperationAskedEventHandler   m_OperationAskedDelegate;
        public __CDesignerAnalyzer_BrowseInCodeAskedEventHandler   m_BrowseInCodeAskedDelegate;
        public __CDesignerAnalyzer_BrowseInCodeDiffSizeEventHandler   m_BrowseInCodeDiffSizeDelegate;
        /// <summary>
        /// Holds the connection cookie for this sink; it stays 0 until a value is assigned after
        /// connecting, and that value is the one needed to disconnect later.
        /// </summary>
        public int                                              m_dwCookie;

        ///<summary>Raises the CDesignerAnalyzer Events</summary>
        ///<remarks>The method is invoked by the underlying COM event interception support when the event
        ///         provider fires the COM event.</remarks>
        public void MenuPopupAsked(float a, float b, bool c, bool d, int e, bool f, bool g, string h)
        {
            // With no handler registered the event is dropped silently, so the source gets a
            // normal return rather than an error.
            if (m_MenuPopupAskedDelegate != null)
            {
                // The delegate field is read twice, once for the test and once for the call; if
                // another thread clears it in between, the call throws.
                m_MenuPopupAskedDelegate(a, b, c, d, e, f, g, h);
                return;
            }
        }

        ///<summary>Raises the CDesignerAnalyzer Events</summary>
        ///<remarks>The method is invoked by the underlying COM event interception support when the event
        ///         provider fires the COM event.</remarks>
        public void OperationAsked(short a, string b)
        {
            if (m_OperationAskedDelegate != null)
            {
                m_OperationAskedDelegate(a, b);
                return;
            }
        }

        ///<summary>Raises the CDesignerAnalyzer Events</summary>
        ///<remarks>The method is invoked by the underlying COM event interception support when the event
        ///         provider fires the COM event.</remarks>
        public void BrowseInCodeAsked
        (
            EnvDTE.ProjectItem a,
            string b
        )
        {
            if ( m_BrowseInCodeAskedDelegate != null )
            {
                // a is the project item the event source passes and b is its accompanying string;
                // both are forwarded unchanged, including null.
                m_BrowseInCodeAskedDelegate(a, b);
                return;
            }
        }

        ///<summary>Raises the CDesignerAnalyzer Events</summary>
        ///<remarks>The method is invoked by the underlying COM event interception support when the event
        ///         provider fires the COM event.</remarks>
        public void BrowseInCodeDiffSize
        (
            EnvDTE.ProjectItem a,
            string b,
            string c
        )
        {
            if ( m_BrowseInCodeDiffSizeDelegate != null )
            {
                // All three arguments are forwarded unchanged, including null.
                m_BrowseInCodeDiffSizeDelegate(a, b, c);
                return;
            }
        }

        /// <summary>
        /// The internal constructor means only code in this assembly can create sinks; every
        /// handler starts unset, so events are ignored until one is assigned.
        /// </summary>
        internal __CDesignerAnalyzer_SinkHelper()
            : base()
        {
            m_dwCookie = 0;
            m_MenuPopupAskedDelegate = null;
            m_OperationAskedDelegate = null;
            m_BrowseInCodeAskedDelegate = null;
            m_BrowseInCodeDiffSizeDelegate = null;
        }
            
    }

    /// <summary>
    ///     Event sink that forwards the CDocDesignerAnalyzer events to the registered delegates.
    ///</summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __DocDesignerAnalyzer_SinkHelper : __DocDesignerAnalyzer
    {
        /// <summary>
        /// Each delegate field holds at most the handler last assigned to it; any code with access
        /// to the instance can replace or clear it.
        /// </summary>
        public __DocDesignerAnalyzer_FindMenuPopupAskedEventHandler   m_FindMenuPopupAskedDelegate;
        public __DocDesignerAnalyzer_FindSelectInCodeEventHandler   m_FindSelectInCodeDelegate;
        public __DocDesignerAnalyzer_NewFindDAEventHandler   m_NewFindDADelegate;
        public __DocDesignerAnalyzer_RefreshEventHandler   m_RefreshDelegate;
        public __DocDesignerAnalyzer_CollapseAllEventHandler   m_CollapseAllDelegate;
        public __DocDesignerAnalyzer_ExpandAllEventHandler   m_ExpandAllDelegate;
        public __DocDesignerAnalyzer_ClearAllEventHandler   m_ClearAllDelegate;
        /// <summary>
        /// Holds the connection cookie for this sink; it stays 0 until a value is assigned after
        /// connecting, and that value is the one needed to disconnect later.
        /// </summary>
        public int                                              m_dwCookie;

        ///<summary>Raises the CDocDesignerAnalyzer Events</summary>
        ///<remarks>The method is invoked by the underlying COM event interception support when the event
        ///         provider fires the COM event.</remarks>
        public void FindMenuPopupAsked(ref float a, ref float b, ref bool c, ref int d, ref bool e, ref string f)
        {
            if (m_FindMenuPopupAskedDelegate != null)
            {
                // The ref parameters are passed through by reference, so values the handler
                // assigns flow back to the COM event source after this call returns.
                m_FindMenuPopupAskedDelegate(ref a, ref b, ref c, ref d, ref e, ref f);
                return;
            }
        }

        ///<summary>Raises the CDocDesignerAnalyzer Events</summary>
        ///<remarks>The method is invoked by the underlying COM event interception support when the event
        ///         provider fires the COM event.</remarks>
        public void FindSelectInCode(ref object a)
        {
            if (m_FindSelectInCodeDelegate != null)
            {
                // The handler may replace the object in a; the replacement is what the event
                // source sees afterwards.
                m_FindSelectInCodeDelegate(ref a);
                return;
            }
        }

        ///<summary>Raises the CDocDesignerAnalyzer Events</summary>
        ///<remarks>The method is invoked by the underlying COM event interception support when the event
        ///         provider fires the COM event.</remarks>
        public void NewFindDA()
        {
            // These parameterless events carry no data, so the handler has to get any state it
            // needs from elsewhere.
            if ( m_NewFindDADelegate != null )
            {
                m_NewFindDADelegate();
                return;
            }
        }

        ///<summary>Raises the CDocDesignerAnalyzer Events</summary>
        ///<remarks>The method is invoked by the underlying COM event interception support when the event
        ///         provider fires the COM event.</remarks>
        public void Refresh()
        {
            if ( m_RefreshDelegate
            != null )
            {
                m_RefreshDelegate();
                return;
            }
        }

        ///<summary>Raises the CDocDesignerAnalyzer Events</summary>
        ///<remarks>The method is invoked by the underlying COM event interception support when the event
        ///         provider fires the COM event.</remarks>
        public void CollapseAll()
        {
            if ( m_CollapseAllDelegate != null )
            {
                m_CollapseAllDelegate();
                return;
            }
        }

        ///<summary>Raises the CDocDesignerAnalyzer Events</summary>
        ///<remarks>The method is invoked by the underlying COM event interception support when the event
        ///         provider fires the COM event.</remarks>
        public void ExpandAll()
        {
            if ( m_ExpandAllDelegate != null )
            {
                m_ExpandAllDelegate();
                return;
            }
        }

        ///<summary>Raises the CDocDesignerAnalyzer Events</summary>
        ///<remarks>The method is invoked by the underlying COM event interception support when the event
        ///         provider fires the COM event.</remarks>
        public void ClearAll()
        {
            if ( m_ClearAllDelegate != null )
            {
                m_ClearAllDelegate();
                return;
            }
        }

        /// <summary>
        /// The internal constructor means only code in this assembly can create sinks; every
        /// handler starts unset, so events are ignored until one is assigned.
        /// </summary>
        internal __DocDesignerAnalyzer_SinkHelper()
            : base()
        {
            m_dwCookie = 0;
            m_FindMenuPopupAskedDelegate = null;
            m_FindSelectInCodeDelegate = null;
            m_NewFindDADelegate = null;
            m_RefreshDelegate = null;
            m_CollapseAllDelegate = null;
            m_ExpandAllDelegate = null;
            m_ClearAllDelegate = null;
        }
            
    }
}
