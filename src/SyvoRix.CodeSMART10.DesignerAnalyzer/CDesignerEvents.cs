using EvriVel;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
    public partial class CDesigner
    {
        /// <summary>
        /// Hooks the results pane's requests (popup menu, new search or refresh, browse to a
        /// control or to a pair of controls) to this class's handlers.
        /// </summary>
        private void ConnectToCOMEvents()
        {
            m_analyzerCOM.MenuPopupAsked += m_analyzerCOM_MenuPopupAsked;
            m_analyzerCOM.OperationAsked += m_analyzerCOM_OperationAsked;
            m_analyzerCOM.BrowseInCodeAsked += m_analyzerCOM_BrowseInCodeAsked;
            m_analyzerCOM.BrowseInCodeDiffSize += m_analyzerCOM_BrowseInCodeDiffSize;
        }

        private void DisconnectFromCOMEvents()
        {
            m_analyzerCOM.MenuPopupAsked -= m_analyzerCOM_MenuPopupAsked;
            m_analyzerCOM.OperationAsked -= m_analyzerCOM_OperationAsked;
            m_analyzerCOM.BrowseInCodeAsked -= m_analyzerCOM_BrowseInCodeAsked;
            m_analyzerCOM.BrowseInCodeDiffSize -= m_analyzerCOM_BrowseInCodeDiffSize;
        }
    }
}
