// Stand-in for the designer analyzer COM component of CodeSMART 2008 for VS 2005/2008 (ValdeTro.CDesignerAnalyzerClass),
// which can't be had; ComStandIns (stubs/ole32) creates it for `new CDesignerAnalyzerClass()` in 024's CDesigner. It
// is CodeSMART 10's component (CDesignerAnalyzer.cs) under the 2K5 interface: the same results pane, options window
// (over the 2K5 settings store) and pane commands, with its events handed on as ValdeTro's.
using System;
using System.Runtime.InteropServices;
using ValdeTro;

namespace DesignerAnalyzerStandIn
{
    [Guid("36B62513-6233-4BA1-89F8-3199FD8C62D3"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CDesignerAnalyzer2K5 : _CDesignerAnalyzer, __CDesignerAnalyzer_Event
    {
        private readonly CDesignerAnalyzer analyzer = new CDesignerAnalyzer();

        public event __CDesignerAnalyzer_MenuPopupAskedEventHandler MenuPopupAsked;
        public event __CDesignerAnalyzer_OperationAskedEventHandler OperationAsked;
        public event __CDesignerAnalyzer_BrowseInCodeAskedEventHandler BrowseInCodeAsked;
        public event __CDesignerAnalyzer_BrowseInCodeDiffSizeEventHandler BrowseInCodeDiffSize;

        public CDesignerAnalyzer2K5()
        {
            analyzer.MenuPopupAsked += (x, y, docked, groupByBoxVisible, rowCount, isRowSelected, canRefresh, hitExtraInfo) =>
                MenuPopupAsked?.Invoke(x, y, docked, groupByBoxVisible, rowCount, isRowSelected, canRefresh, hitExtraInfo);
            analyzer.BrowseInCodeAsked += (item, controlName) => BrowseInCodeAsked?.Invoke(item, controlName);
        }

        public void Init(EnvDTE.DTE DTEObject, EnvDTE.AddIn AddInObject, CyvaTor.CAppSettings AppSettingsObject_HKCU, CyvaTor.CAppSettings AppSettingsObject_HKLM, DAO.Workspace WorkspaceObject, DAO.Database dbTeam, bool EmptyGrid)
        {
            analyzer.Open((EnvDTE80.DTE2)DTEObject, AddInObject, (section, key, byDefault) => AppSettingsObject_HKCU.GetSetting(ref section, ref key, ref byDefault),
                (section, key, value) => AppSettingsObject_HKCU.SaveSetting(ref section, ref key, ref value));
        }

        public bool GetOption() => analyzer.GetOption();
        public void ShowResults() => analyzer.ShowResults();
        public EnvDTE.Window WindowObject() => analyzer.WindowObject();
        public void ExecuteCommand(short CommandID) => analyzer.ExecuteCommand(CommandID);
        public void PrepareOperation(short CommandID) => analyzer.PrepareOperation(CommandID);
        public void FinishOperation(short CommandID) => analyzer.FinishOperation(CommandID);
        public void ProblemFound(string ProjectName, string ProjectItemName, string ProjectItemPath, string Category, string Text, string Severity, string ControlName) =>
            analyzer.ProblemFound(ProjectName, ProjectItemName, ProjectItemPath, Category, Text, Severity, ControlName);
        public void Shutdown() => analyzer.Shutdown();
        /// <summary>
        /// In this stub, InitForOption and CallDesignerAnalyzerOptions only throw
        /// NotImplementedException, so any caller that reaches them fails. The component itself
        /// does not throw for these calls.
        /// </summary>
        public void InitForOption(EnvDTE.DTE DTEObject, EnvDTE.AddIn AddInObject, CyvaTor.CAppSettings AppSettingsObject_HKCU, CyvaTor.CAppSettings AppSettingsObject_HKLM, DAO.Workspace WorkspaceObject, DAO.Database dbTeam) { throw new NotImplementedException(); }
        public void CallDesignerAnalyzerOptions() { throw new NotImplementedException(); }
    }
}
