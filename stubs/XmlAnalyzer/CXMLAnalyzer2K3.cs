// Stand-in for the XML analyzer COM component of CodeSMART 2008 for VS 2003 (SolreLin.CXMLAnalyzerClass, the
// "Code Commenting Analyzer"), which can't be had; ComStandIns (stubs/ole32) creates it for `New CXMLAnalyzer` in 019.
// It is the 2K5 component (CXmlAnalyzer.cs) under the 2K3 interface: the same result pane, Find and commands.
using System;
using System.Runtime.InteropServices;
using SolreLin;

namespace XmlAnalyzerStandIn
{
    [Guid("B90F9363-F67D-4A10-8E95-3F7C375ED9FC"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CXMLAnalyzer2K3 : _CXMLAnalyzer, __CXMLAnalyzer_Event
    {
        private readonly CXmlAnalyzer analyzer = new CXmlAnalyzer();

        public event __CXMLAnalyzer_FindMenuPopupAskedEventHandler FindMenuPopupAsked;

        public CXMLAnalyzer2K3()
        {
            analyzer.FindMenuPopupAsked += (ref GridEX20.jgexHitTestConstants hitTest, ref bool docked, ref bool groupByBoxVisible, ref int rowCount, ref bool isRowSelected, ref bool canRefresh, ref string info) =>
                FindMenuPopupAsked?.Invoke(ref hitTest, ref docked, ref groupByBoxVisible, ref rowCount, ref isRowSelected, ref canRefresh, ref info);
        }

        public void Init(ref EnvDTE.DTE DTEObject, ref EnvDTE.AddIn AddInObject, ref SolvaRen.CAppSettings AppSettingsObject_HKCU, ref SolvaRen.CAppSettings AppSettingsObject_HKLM, ref DAO.Workspace WorkspaceObject, ref DAO.Database TeamDB, ref DAO.Database PersonalDB, ref bool EmptyGrid)
        {
            CyvaTor.CAppSettings noSettings = null;
            analyzer.Init(ref DTEObject, ref AddInObject, ref noSettings, ref noSettings, ref WorkspaceObject, ref TeamDB, ref PersonalDB, ref EmptyGrid);
        }

        public void Shutdown() { analyzer.Shutdown(); }

        public bool IsVisible() { throw new NotImplementedException(); }

        public void ExecuteCommand(ref int CommandID) { analyzer.ExecuteCommand(ref CommandID); }

        public void RestorePositions() { throw new NotImplementedException(); }

        public void ShowResults() { analyzer.ShowResults(); }

        public EnvDTE.Window WindowObject() { return analyzer.WindowObject(); }

        public void Find() { analyzer.Find(); }
    }
}
