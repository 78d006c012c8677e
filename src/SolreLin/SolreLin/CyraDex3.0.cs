/*
 * Bridges COM events from two XML analyzer source interfaces to .NET delegates, and declares the
 * managed face of a COM class. Each sink helper implements a source interface; when the COM object
 * raises an event it calls the matching method, which passes every argument to the delegate held
 * in a public field, or does nothing if that field is null. The delegate fields are public and
 * start null, so a sink stays silent until a handler is stored in it. CXMLAnalyzerClass has no
 * managed bodies: the runtime supplies its extern methods and forwards them to the COM object, and
 * its ComSourceInterfaces entry names __CXMLAnalyzer as the event interface, with the list ended
 * by a double null. Warning 1591, missing XML documentation, is turned off here and back on at the
 * end.
 */
#pragma warning disable 1591

namespace SolreLin
{
    /// <summary>
    /// Helper class that wraps .NET events
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    internal sealed class __CXMLAnalyzer_SinkHelper : SolreLin.__CXMLAnalyzer
    {
        /// <summary>
        /// Handler called by FindMenuPopupAsked; while it is null, the event is dropped.
        /// </summary>
        public SolreLin.__CXMLAnalyzer_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
        /// <summary>
        /// Integer cookie kept with the sink; it is 0 after construction and no method of this
        /// class changes it.
        /// </summary>
        public int m_dwCookie;


        /// <summary>
        /// All seven arguments are ref, so a value the handler writes, such as ShowPopup set to
        /// false or a new MenuCaption, goes back to the COM caller. With no handler, every argument
        /// comes back as it was sent.
        /// </summary>
        public void FindMenuPopupAsked(ref GridEX20.jgexHitTestConstants HitTest, ref bool ShowPopup, ref bool ShowFindMenu, ref int ColIndex, ref bool MenuContext, ref bool MenuDisabled, ref string MenuCaption)
        {
            if ((m_FindMenuPopupAskedDelegate != null))
            {
                m_FindMenuPopupAskedDelegate(ref HitTest, ref ShowPopup, ref ShowFindMenu, ref ColIndex, ref MenuContext, ref MenuDisabled, ref MenuCaption);
            }
        }

        /// <summary>
        /// Simple Constructor
        /// </summary>
        internal __CXMLAnalyzer_SinkHelper()
        {
            this.m_dwCookie = 0;
            // Starting at null means any event raised before a handler is stored falls through the
            // null check.
            m_FindMenuPopupAskedDelegate = null;
        }
    }

    /// <summary>
    /// Helper class that wraps .NET events
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    internal sealed class __DocXMLAnalyzer_SinkHelper : SolreLin.__DocXMLAnalyzer
    {
        /// <summary>
        /// One optional delegate per event of the source interface; each method below checks its
        /// own delegate for null before calling it.
        /// </summary>
        public SolreLin.__DocXMLAnalyzer_ClearAllEventHandler m_ClearAllDelegate;
        public SolreLin.__DocXMLAnalyzer_ExpandAllEventHandler m_ExpandAllDelegate;
        public SolreLin.__DocXMLAnalyzer_CollapseAllEventHandler m_CollapseAllDelegate;
        public SolreLin.__DocXMLAnalyzer_RefreshEventHandler m_RefreshDelegate;
        public SolreLin.__DocXMLAnalyzer_NewXmlAnalysisEventHandler m_NewXmlAnalysisDelegate;
        public SolreLin.__DocXMLAnalyzer_FindSelectInCodeEventHandler m_FindSelectInCodeDelegate;
        public SolreLin.__DocXMLAnalyzer_FindNewAskedEventHandler m_FindNewAskedDelegate;
        public SolreLin.__DocXMLAnalyzer_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
        /// <summary>
        /// Same role as the cookie in the other sink: 0 after construction, untouched by this
        /// class.
        /// </summary>
        public int m_dwCookie;


        /// <summary>
        /// The parameterless events only forward the call; a missing handler makes them no-ops
        /// instead of throwing a NullReferenceException.
        /// </summary>
        public void ClearAll()
        {
            if ((m_ClearAllDelegate != null))
            {
                m_ClearAllDelegate();
            }
        }

        public void ExpandAll()
        {
            if ((m_ExpandAllDelegate != null))
            {
                m_ExpandAllDelegate();
            }
        }

        public void CollapseAll()
        {
            if ((m_CollapseAllDelegate != null))
            {
                m_CollapseAllDelegate();
            }
        }

        public void Refresh()
        {
            if ((m_RefreshDelegate != null))
            {
                m_RefreshDelegate();
            }
        }

        public void NewXmlAnalysis()
        {
            if ((m_NewXmlAnalysisDelegate != null))
            {
                m_NewXmlAnalysisDelegate();
            }
        }

        /// <summary>
        /// HitElem is a ref object, so a handler can read it or replace it, and the COM caller then
        /// receives the new reference.
        /// </summary>
        public void FindSelectInCode(ref object HitElem)
        {
            if ((m_FindSelectInCodeDelegate != null))
            {
                m_FindSelectInCodeDelegate(ref HitElem);
            }
        }

        public void FindNewAsked()
        {
            if ((m_FindNewAskedDelegate != null))
            {
                m_FindNewAskedDelegate();
            }
        }

        /// <summary>
        /// Takes five arguments, not the seven of the CXMLAnalyzer version, which adds ShowFindMenu
        /// and MenuContext. The two handler types therefore cannot be swapped.
        /// </summary>
        public void FindMenuPopupAsked(ref GridEX20.jgexHitTestConstants HitTest, ref bool ShowPopup, ref int ColIndex, ref bool MenuDisabled, ref string MenuCaption)
        {
            if ((m_FindMenuPopupAskedDelegate != null))
            {
                m_FindMenuPopupAskedDelegate(ref HitTest, ref ShowPopup, ref ColIndex, ref MenuDisabled, ref MenuCaption);
            }
        }

        /// <summary>
        /// Simple Constructor
        /// </summary>
        internal __DocXMLAnalyzer_SinkHelper()
        {
            // Zeroes the cookie and clears all eight handlers, so no event reaches managed code
            // until a handler is assigned.
            this.m_dwCookie = 0;
            this.m_ClearAllDelegate = null;
            this.m_ExpandAllDelegate = null;
            this.m_CollapseAllDelegate = null;
            this.m_RefreshDelegate = null;
            this.m_NewXmlAnalysisDelegate = null;
            this.m_FindSelectInCodeDelegate = null;
            this.m_FindNewAskedDelegate = null;
            this.m_FindMenuPopupAskedDelegate = null;
        }
    }

    /// <summary>
    /// CXMLAnalyzerClass Class
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("B90F9363-F67D-4A10-8E95-3F7C375ED9FC")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComSourceInterfacesAttribute("SolreLin.__CXMLAnalyzer\0\0")]
    public partial class CXMLAnalyzerClass : SolreLin._CXMLAnalyzer, SolreLin.CXMLAnalyzer, SolreLin.__CXMLAnalyzer_Event
    {
        /// <summary>
        /// extern with InternalCall means the runtime provides the body and routes the call to the
        /// COM object. EmptyGrid is In and Out, so the caller's value is sent and whatever the COM
        /// side leaves in it is copied back.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030000)]
        public virtual extern void Init([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKLM, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DAO.Database TeamDB, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DAO.Database PersonalDB, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool EmptyGrid);
        
        /// <summary>
        /// Forwarded to the COM object like every other member of this class; the class itself
        /// keeps no managed state.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030001)]
        public virtual extern void Shutdown();
        
        /// <summary>
        /// The bool result comes from the COM object; nothing managed computes it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030002)]
        public virtual extern bool IsVisible();
        
        /// <summary>
        /// CommandID is In and Out, so the caller must pass a variable, and a changed value is
        /// copied back to it after the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030005)]
        public virtual extern void ExecuteCommand([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref int CommandID);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030006)]
        public virtual extern void RestorePositions();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030007)]
        public virtual extern void ShowResults();
        
        /// <summary>
        /// The returned interface pointer is marshaled as an interface and reaches managed code as
        /// an EnvDTE.Window.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030008)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern EnvDTE.Window WindowObject();
        
        /// <summary>
        /// Takes no arguments and returns nothing, so the call is forwarded to the COM object
        /// unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030009)]
        public virtual extern void Find();
    }
}

#pragma warning restore 1591
