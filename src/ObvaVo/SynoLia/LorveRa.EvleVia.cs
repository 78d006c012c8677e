#pragma warning disable 1591

namespace SynoLia
{
    /// <summary>
    /// FHidden hides the class in type-library browsers. ClassInterfaceType.None means COM clients
    /// see only the implemented interface and get no class interface of its own.
    /// </summary>
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute((global::System.Int16)((global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)))]
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class __CBrowser_SinkHelper : global::SynoLia.__CBrowser
    {
        /// <summary>
        /// Each field holds one delegate, which may be a multicast chain. Assigning a new one
        /// replaces the earlier handler instead of adding to it.
        /// </summary>
        public global::SynoLia.__CBrowser_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
        public global::SynoLia.__CBrowser_SelectInCodeEventHandler m_SelectInCodeDelegate;
        /// <summary>
        /// Set to zero at construction; nothing shown here reads or changes it.
        /// </summary>
        public int m_dwCookie;
        public void FindMenuPopupAsked(ref global::GridEX20.jgexHitTestConstants hitTest, ref bool flag1, ref bool flag2, ref int value, ref bool flag3, ref bool flag4, ref string text)
        {
            // With no handler attached, the call does nothing and every ref argument goes back to
            // the caller unchanged.
            if (this.m_FindMenuPopupAskedDelegate != null)
            {
                // All seven values are passed by reference, so a handler that edits text or a flag
                // changes the caller's copy.
                this.m_FindMenuPopupAskedDelegate(ref hitTest, ref flag1, ref flag2, ref value, ref flag3, ref flag4, ref text);
            }
        }
        public void SelectInCode(int index)
        {
            if (this.m_SelectInCodeDelegate != null)
            {
                this.m_SelectInCodeDelegate(index);
            }
        }
        /// <summary>
        /// Being internal, only code in the same assembly can create a sink, and every handler
        /// starts out null.
        /// </summary>
        internal __CBrowser_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_FindMenuPopupAskedDelegate = null;
            this.m_SelectInCodeDelegate = null;
        }
    }
}

namespace SynoLia
{
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute((global::System.Int16)((global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)))]
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class __DocBookmarks_SinkHelper : global::SynoLia.__DocBookmarks
    {
        /// <summary>
        /// These nine fields match the nine forwarding methods below one to one. A method whose
        /// field is still null does nothing.
        /// </summary>
        public global::SynoLia.__DocBookmarks_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
        public global::SynoLia.__DocBookmarks_FindNewAskedEventHandler m_FindNewAskedDelegate;
        public global::SynoLia.__DocBookmarks_FindSelectInCodeEventHandler m_FindSelectInCodeDelegate;
        public global::SynoLia.__DocBookmarks_NewFindBmkEventHandler m_NewFindBmkDelegate;
        public global::SynoLia.__DocBookmarks_RefreshEventHandler m_RefreshDelegate;
        public global::SynoLia.__DocBookmarks_CollapseAllEventHandler m_CollapseAllDelegate;
        public global::SynoLia.__DocBookmarks_ExpandAllEventHandler m_ExpandAllDelegate;
        public global::SynoLia.__DocBookmarks_HighlightEventHandler m_HighlightDelegate;
        public global::SynoLia.__DocBookmarks_ClearAllEventHandler m_ClearAllDelegate;
        public int m_dwCookie;
        public void FindMenuPopupAsked(ref global::GridEX20.jgexHitTestConstants hitTest, ref bool flag1, ref int value, ref bool flag2, ref string text)
        {
            if (this.m_FindMenuPopupAskedDelegate != null)
            {
                this.m_FindMenuPopupAskedDelegate(ref hitTest, ref flag1, ref value, ref flag2, ref text);
            }
        }
        public void FindNewAsked()
        {
            if (this.m_FindNewAskedDelegate != null)
            {
                this.m_FindNewAskedDelegate();
            }
        }
        /// <summary>
        /// Because item is passed by reference, a handler may swap in a different object, and the
        /// caller sees the new one.
        /// </summary>
        public void FindSelectInCode(ref object item)
        {
            if (this.m_FindSelectInCodeDelegate != null)
            {
                this.m_FindSelectInCodeDelegate(ref item);
            }
        }
        public void NewFindBmk()
        {
            if (this.m_NewFindBmkDelegate != null)
            {
                this.m_NewFindBmkDelegate();
            }
        }
        public void Refresh()
        {
            if (this.m_RefreshDelegate != null)
            {
                this.m_RefreshDelegate();
            }
        }
        public void CollapseAll()
        {
            if (this.m_CollapseAllDelegate != null)
            {
                this.m_CollapseAllDelegate();
            }
        }
        public void ExpandAll()
        {
            if (this.m_ExpandAllDelegate != null)
            {
                this.m_ExpandAllDelegate();
            }
        }
        /// <summary>
        /// If no handler is set, enabled comes back exactly as it went in.
        /// </summary>
        public void Highlight(ref bool enabled)
        {
            if (this.m_HighlightDelegate != null)
            {
                this.m_HighlightDelegate(ref enabled);
            }
        }
        public void ClearAll()
        {
            if (this.m_ClearAllDelegate != null)
            {
                this.m_ClearAllDelegate();
            }
        }
        /// <summary>
        /// Clearing the cookie and all nine delegates gives each new sink a known empty state
        /// before any handler is assigned.
        /// </summary>
        internal __DocBookmarks_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_FindMenuPopupAskedDelegate = null;
            this.m_FindNewAskedDelegate = null;
            this.m_FindSelectInCodeDelegate = null;
            this.m_NewFindBmkDelegate = null;
            this.m_RefreshDelegate = null;
            this.m_CollapseAllDelegate = null;
            this.m_ExpandAllDelegate = null;
            this.m_HighlightDelegate = null;
            this.m_ClearAllDelegate = null;
        }
    }
}

#pragma warning restore 1591
