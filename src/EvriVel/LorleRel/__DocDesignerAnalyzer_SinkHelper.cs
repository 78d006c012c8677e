/*
 * Acts as the COM-facing sink for one subscription to the seven events and forwards each incoming
 * call to its stored handler, if that handler is non-null. The provider fills the cookie and one
 * delegate field per instance, so calls for the other events are ignored.
 */
namespace LorleRel
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// With no class interface generated, COM reaches the sink only through the interface it
    /// implements.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal sealed class __DocDesignerAnalyzer_SinkHelper : __DocDesignerAnalyzer
    {
        /// <summary>
        /// Set from Advise by the provider and used for Unadvise.
        /// </summary>
        public int m_dwCookie;
        public __DocDesignerAnalyzer_ClearAllEventHandler m_ClearAllDelegate = null;
        public __DocDesignerAnalyzer_ExpandAllEventHandler m_ExpandAllDelegate = null;
        public __DocDesignerAnalyzer_CollapseAllEventHandler m_CollapseAllDelegate = null;
        public __DocDesignerAnalyzer_RefreshEventHandler m_RefreshDelegate = null;
        public __DocDesignerAnalyzer_NewFindDAEventHandler m_NewFindDADelegate = null;
        public __DocDesignerAnalyzer_FindSelectInCodeEventHandler m_FindSelectInCodeDelegate = null;
        public __DocDesignerAnalyzer_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate = null;

        public void ClearAll()
        {
            if (this.m_ClearAllDelegate != null)
            {
                this.m_ClearAllDelegate();
            }
        }

        public void ExpandAll()
        {
            if (this.m_ExpandAllDelegate != null)
            {
                this.m_ExpandAllDelegate();
            }
        }

        public void CollapseAll()
        {
            if (this.m_CollapseAllDelegate != null)
            {
                this.m_CollapseAllDelegate();
            }
        }

        public void Refresh()
        {
            if (this.m_RefreshDelegate != null)
            {
                this.m_RefreshDelegate();
            }
        }

        public void NewFindDA()
        {
            if (this.m_NewFindDADelegate != null)
            {
                this.m_NewFindDADelegate();
            }
        }

        /// <summary>
        /// a is passed by ref, so whatever the handler assigns reaches the caller. With no handler,
        /// a comes back unchanged.
        /// </summary>
        public void FindSelectInCode(ref object a)
        {
            if (this.m_FindSelectInCodeDelegate != null)
            {
                this.m_FindSelectInCodeDelegate(ref a);
            }
        }

        /// <summary>
        /// All six arguments are by ref, so the handler can change any of them and the caller sees
        /// the new values.
        /// </summary>
        public void FindMenuPopupAsked(ref float a, ref float b, ref bool c, ref int d, ref bool e, ref string f)
        {
            if (this.m_FindMenuPopupAskedDelegate != null)
            {
                this.m_FindMenuPopupAskedDelegate(ref a, ref b, ref c, ref d, ref e, ref f);
            }
        }
    }
}
