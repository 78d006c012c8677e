#pragma warning disable 1591

namespace TalraNo
{

    /// <summary>
    /// ClassInterfaceType.None stops COM from generating a class interface, so COM callers reach
    /// this object only through the interface it implements; FHidden hides the type from type
    /// library browsers.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class __CXmlAnalyzer_SinkHelper : __CXmlAnalyzer
    {
        
        /// <summary>
        /// Public so that other code can attach a handler; while it is null, FindMenuPopupAsked
        /// calls are silently dropped.
        /// </summary>
        public __CXmlAnalyzer_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
        
        public __CXmlAnalyzer_SelectInCodeEventHandler m_SelectInCodeDelegate;
        
        /// <summary>
        /// Starts at 0 in the constructor, and nothing in this class reads or changes it.
        /// </summary>
        public int m_dwCookie;
        
        public void FindMenuPopupAsked(ref GridEX20.jgexHitTestConstants a, ref bool b, ref bool c, ref int d, ref bool e, ref bool f, ref string g)
        {
            if ((this.m_FindMenuPopupAskedDelegate != null))
            {
                // Every parameter is passed by ref, so if the handler sets b to true, the caller's
                // variable is true after this call returns.
                this.m_FindMenuPopupAskedDelegate(ref a, ref b, ref c, ref d, ref e, ref f, ref g);
            }
        }

        public void SelectInCode(int a)
        {
            if ((this.m_SelectInCodeDelegate != null))
            {
                // The integer goes to the handler by value, so nothing flows back to the caller.
                this.m_SelectInCodeDelegate(a);
            }
        }
        
        /// <summary>
        /// Internal, so only code in this assembly can create a sink; the explicit zero and null
        /// assignments match the field defaults.
        /// </summary>
        internal __CXmlAnalyzer_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_FindMenuPopupAskedDelegate = null;
            this.m_SelectInCodeDelegate = null;
        }
    }

    /// <summary>
    /// Same forwarding pattern as the class above, but with eight events, six of which take no
    /// arguments.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class __DocXMLAnalyzer_SinkHelper : __DocXMLAnalyzer
    {
        
        public __DocXMLAnalyzer_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
        
        public __DocXMLAnalyzer_FindNewAskedEventHandler m_FindNewAskedDelegate;
        
        public __DocXMLAnalyzer_FindSelectInCodeEventHandler m_FindSelectInCodeDelegate;
        
        public __DocXMLAnalyzer_NewXmlAnalysisEventHandler m_NewXmlAnalysisDelegate;
        
        public __DocXMLAnalyzer_RefreshEventHandler m_RefreshDelegate;
        
        public __DocXMLAnalyzer_CollapseAllEventHandler m_CollapseAllDelegate;
        
        public __DocXMLAnalyzer_ExpandAllEventHandler m_ExpandAllDelegate;
        
        public __DocXMLAnalyzer_ClearAllEventHandler m_ClearAllDelegate;
        
        public int m_dwCookie;
        
        public void FindMenuPopupAsked(ref GridEX20.jgexHitTestConstants a, ref bool b, ref int c, ref bool d, ref string e)
        {
            if ((this.m_FindMenuPopupAskedDelegate != null))
            {
                this.m_FindMenuPopupAskedDelegate(ref a, ref b, ref c, ref d, ref e);
            }
        }

        public void FindNewAsked()
        {
            if ((this.m_FindNewAskedDelegate != null))
            {
                this.m_FindNewAskedDelegate();
            }
        }

        public void FindSelectInCode(ref object a)
        {
            if ((this.m_FindSelectInCodeDelegate != null))
            {
                // The handler may replace the object reference in a, and the caller then sees the
                // new reference.
                this.m_FindSelectInCodeDelegate(ref a);
            }
        }

        public void NewXmlAnalysis()
        {
            if ((this.m_NewXmlAnalysisDelegate != null))
            {
                this.m_NewXmlAnalysisDelegate();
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

        public void ClearAll()
        {
            if ((this.m_ClearAllDelegate != null))
            {
                this.m_ClearAllDelegate();
            }
        }
        
        /// <summary>
        /// Starts with no handlers attached, so every event is ignored until a delegate field is
        /// set.
        /// </summary>
        internal __DocXMLAnalyzer_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_FindMenuPopupAskedDelegate = null;
            this.m_FindNewAskedDelegate = null;
            this.m_FindSelectInCodeDelegate = null;
            this.m_NewXmlAnalysisDelegate = null;
            this.m_RefreshDelegate = null;
            this.m_CollapseAllDelegate = null;
            this.m_ExpandAllDelegate = null;
            this.m_ClearAllDelegate = null;
        }
    }
    
}
#pragma warning restore 1591
