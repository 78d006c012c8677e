/*
 * Receives calls from the COM connection point for a single subscription and forwards each call to
 * the matching handler when one is set. The event provider creates one instance per added handler
 * and fills one delegate field and the cookie. It then keeps the instance in its list until the
 * matching remove.
 */
namespace LorleRel
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ClassInterfaceType.None means COM sees only the implemented interface and no generated class
    /// interface.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal sealed class __CDesignerAnalyzer_SinkHelper : __CDesignerAnalyzer
    {
        /// <summary>
        /// Written by the provider right after Advise and handed back to Unadvise.
        /// </summary>
        public int m_dwCookie;
        public __CDesignerAnalyzer_BrowseInCodeDiffSizeEventHandler m_BrowseInCodeDiffSizeDelegate = null;
        public __CDesignerAnalyzer_BrowseInCodeAskedEventHandler m_BrowseInCodeAskedDelegate = null;
        public __CDesignerAnalyzer_OperationAskedEventHandler m_OperationAskedDelegate = null;
        public __CDesignerAnalyzer_MenuPopupAskedEventHandler m_MenuPopupAskedDelegate = null;

        /// <summary>
        /// Delegate fields left null make calls for other events no-ops on this sink.
        /// </summary>
        public void BrowseInCodeDiffSize(EnvDTE.ProjectItem a, string b, string c)
        {
            if (this.m_BrowseInCodeDiffSizeDelegate != null)
            {
                this.m_BrowseInCodeDiffSizeDelegate(a, b, c);
            }
        }

        public void BrowseInCodeAsked(EnvDTE.ProjectItem a, string b)
        {
            if (this.m_BrowseInCodeAskedDelegate != null)
            {
                this.m_BrowseInCodeAskedDelegate(a, b);
            }
        }

        public void OperationAsked(short a, string b)
        {
            if (this.m_OperationAskedDelegate != null)
            {
                this.m_OperationAskedDelegate(a, b);
            }
        }

        public void MenuPopupAsked(float a, float b, bool c, bool d, int e, bool f, bool g, string h)
        {
            if (this.m_MenuPopupAskedDelegate != null)
            {
                this.m_MenuPopupAskedDelegate(a, b, c, d, e, f, g, h);
            }
        }
    }
}
