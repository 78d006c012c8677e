// Stand-in for CodeSMART 10's XML analyzer COM component (TalraNo.CXmlAnalyzerClass, the "Code Commenting Analyzer"),
// which can't be had; ComStandIns (stubs/ole32) creates it for `New TalraNo.CXmlAnalyzer` in 049's XmlAnalyzer. It is
// the 2K5 component (CXmlAnalyzer.cs) under CodeSMART 10's interface: the same result pane, Find and commands.
using System;
using System.Runtime.InteropServices;
using TalraNo;

namespace XmlAnalyzerStandIn
{
    [Guid("51CFB3BA-BE91-46D4-901D-8C03C9F54505"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CXmlAnalyzer10 : _CXmlAnalyzer, __CXmlAnalyzer_Event
    {
        private readonly CXmlAnalyzer analyzer = new CXmlAnalyzer();

        public event __CXmlAnalyzer_FindMenuPopupAskedEventHandler FindMenuPopupAsked;

        public event __CXmlAnalyzer_SelectInCodeEventHandler SelectInCode;

        public CXmlAnalyzer10()
        {
            analyzer.SelectInCode += line => SelectInCode?.Invoke(line);
            analyzer.FindMenuPopupAsked += (ref GridEX20.jgexHitTestConstants hitTest, ref bool docked, ref bool groupByBoxVisible, ref int rowCount, ref bool isRowSelected, ref bool canRefresh, ref string info) =>
                FindMenuPopupAsked?.Invoke(ref hitTest, ref docked, ref groupByBoxVisible, ref rowCount, ref isRowSelected, ref canRefresh, ref info);
        }

        public void Init(ref EnvDTE80.DTE2 DTEObject, ref EnvDTE.AddIn AddInObject, ref DraraRen.CAppSettings AppSettingsObject_HKCU, ref DraraRen.CAppSettings AppSettingsObject_HKLM, ref DAO.Workspace WorkspaceObject, ref DAO.Database TeamDB, ref DAO.Database PersonalDB, ref bool EmptyGrid)
        {
            EnvDTE.DTE dte = (EnvDTE.DTE)DTEObject;
            CyvaTor.CAppSettings noSettings = null;
            analyzer.Init(ref dte, ref AddInObject, ref noSettings, ref noSettings, ref WorkspaceObject, ref TeamDB, ref PersonalDB, ref EmptyGrid);
        }

        public void Shutdown() { analyzer.Shutdown(); }

        public bool IsVisible() { throw new NotImplementedException(); }

        public void ExecuteCommand(ref int CommandID) { analyzer.ExecuteCommand(ref CommandID); }

        public void RestorePositions() { throw new NotImplementedException(); }

        public void ShowResults() { analyzer.ShowResults(); }

        public EnvDTE.Window WindowObject() { return analyzer.WindowObject(); }

        public void Find() { analyzer.Find(); }

        // The plain list takes the system colours; there is no theme to follow (049 calls it after Tools Options).
        public void UpdateVisuals() { }
    }
}
