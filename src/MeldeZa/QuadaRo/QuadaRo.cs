/*
 * Two hidden classes implement the __CCodeAnalyzer and __DocCodeAnalyzer interfaces by passing
 * each interface call on to a matching public delegate field. A caller wires handlers by assigning
 * those fields. Each method checks its field for null and does nothing when it is unset, so calls
 * made before wiring are dropped silently. Warning 1591, for public members without XML comments,
 * is off for the whole file and restored at its end.
 */
#pragma warning disable 1591

namespace QuadaRo
{
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Runtime.CompilerServices;
    
    
    /// <summary>
    /// FHidden keeps the class out of type library browsers. ClassInterfaceType.None stops a class
    /// interface being generated, so COM clients see only the implemented interface.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __CCodeAnalyzer_SinkHelper : __CCodeAnalyzer
    {
        
        public __CCodeAnalyzer_MenuPopupAskedEventHandler m_MenuPopupAskedDelegate;
        
        public __CCodeAnalyzer_OperationAskedEventHandler m_OperationAskedDelegate;
        
        public __CCodeAnalyzer_BrowseInCodeAskedEventHandler m_BrowseInCodeAskedDelegate;
        
        /// <summary>
        /// Starts at zero; no code in these classes reads or changes it.
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// Internal, so only code in the same assembly can create a sink. The explicit null and
        /// zero assignments match the field defaults.
        /// </summary>
        internal __CCodeAnalyzer_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_MenuPopupAskedDelegate = null;
            this.m_OperationAskedDelegate = null;
            this.m_BrowseInCodeAskedDelegate = null;
        }
        
        public void MenuPopupAsked(float xPos, float yPos, bool InLine, bool Slaves, int Level, bool ShowSlave, bool Reduce, string IDMarker)
        {
            if ((this.m_MenuPopupAskedDelegate != null))
            {
                // The handler runs synchronously on the calling thread, and any exception it
                // throws reaches the caller of MenuPopupAsked.
                this.m_MenuPopupAskedDelegate(xPos, yPos, InLine, Slaves, Level, ShowSlave, Reduce, IDMarker);
            }
        }
        
        public void OperationAsked(short lType, string sData)
        {
            if ((this.m_OperationAskedDelegate != null))
            {
                this.m_OperationAskedDelegate(lType, sData);
            }
        }
        
        /// <summary>
        /// Passes the EnvDTE.ProjectItem reference straight through, along with the line and
        /// column, without checking them.
        /// </summary>
        public void BrowseInCodeAsked(EnvDTE.ProjectItem File, int Line, int Col)
        {
            if ((this.m_BrowseInCodeAskedDelegate != null))
            {
                this.m_BrowseInCodeAskedDelegate(File, Line, Col);
            }
        }
    }
    
    /// <summary>
    /// Follows the same pattern for the eight members of __DocCodeAnalyzer, with one delegate field
    /// per member.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __DocCodeAnalyzer_SinkHelper : __DocCodeAnalyzer
    {
        
        public __DocCodeAnalyzer_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
        
        public __DocCodeAnalyzer_FindSelectInCodeEventHandler m_FindSelectInCodeDelegate;
        
        public __DocCodeAnalyzer_NewFindCAEventHandler m_NewFindCADelegate;
        
        public __DocCodeAnalyzer_RefreshEventHandler m_RefreshDelegate;
        
        public __DocCodeAnalyzer_CollapseAllEventHandler m_CollapseAllDelegate;
        
        public __DocCodeAnalyzer_ExpandAllEventHandler m_ExpandAllDelegate;
        
        public __DocCodeAnalyzer_HighlightEventHandler m_HighlightDelegate;
        
        public __DocCodeAnalyzer_ClearAllEventHandler m_ClearAllDelegate;
        
        public int m_dwCookie;
        
        internal __DocCodeAnalyzer_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_FindMenuPopupAskedDelegate = null;
            this.m_FindSelectInCodeDelegate = null;
            this.m_NewFindCADelegate = null;
            this.m_RefreshDelegate = null;
            this.m_CollapseAllDelegate = null;
            this.m_ExpandAllDelegate = null;
            this.m_HighlightDelegate = null;
            this.m_ClearAllDelegate = null;
        }
        
        /// <summary>
        /// Every argument is forwarded by reference, so a handler can rewrite the position, level
        /// or marker and the caller sees the new values. With no handler, the values come back
        /// unchanged.
        /// </summary>
        public void FindMenuPopupAsked(ref float xPos, ref float yPos, ref bool InLine, ref int Level, ref bool ShowSlaves, ref string IDMarker)
        {
            if ((this.m_FindMenuPopupAskedDelegate != null))
            {
                this.m_FindMenuPopupAskedDelegate(ref xPos, ref yPos, ref InLine, ref Level, ref ShowSlaves, ref IDMarker);
            }
        }
        
        /// <summary>
        /// TreeItem is an untyped object passed by reference, so a handler may replace it.
        /// </summary>
        public void FindSelectInCode(ref object TreeItem)
        {
            if ((this.m_FindSelectInCodeDelegate != null))
            {
                this.m_FindSelectInCodeDelegate(ref TreeItem);
            }
        }
        
        /// <summary>
        /// These parameterless members only signal that the event happened.
        /// </summary>
        public void NewFindCA()
        {
            if ((this.m_NewFindCADelegate != null))
            {
                this.m_NewFindCADelegate();
            }
        }
        
        public void Refresh()
        {
            if ((this.m_RefreshDelegate != null))
            {
                this.m_RefreshDelegate();
            }
        }
        
        public void CollapseAll()
        {
            if ((this.m_CollapseAllDelegate != null))
            {
                this.m_CollapseAllDelegate();
            }
        }
        
        public void ExpandAll()
        {
            if ((this.m_ExpandAllDelegate != null))
            {
                this.m_ExpandAllDelegate();
            }
        }
        
        /// <summary>
        /// If no handler is set, Synchronize keeps whatever value the caller passed in.
        /// </summary>
        public void Highlight(ref bool Synchronize)
        {
            if ((this.m_HighlightDelegate != null))
            {
                this.m_HighlightDelegate(ref Synchronize);
            }
        }
        
        /// <summary>
        /// Behaves like the other parameterless members: when no handler is assigned, the call has
        /// no effect.
        /// </summary>
        public void ClearAll()
        {
            if ((this.m_ClearAllDelegate != null))
            {
                this.m_ClearAllDelegate();
            }
        }
    }
}

#pragma warning restore 1591
