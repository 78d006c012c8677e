// Stand-in for CodeSMART 2008's (VS 2003) outlining COM component (AxCsOutliningNet2K3.COutliningClass, declared in
// 016), which can't be had; ComStandIns (stubs/ole32) creates it for `New COutliningClass` in 016's outlining commands.
// It hands each call on to CodeSMART 10's outlining stand-in (COutlining.cs), with the IDE as its DTE2.
using System.Runtime.InteropServices;

namespace OutliningStandIn
{
    [Guid("7BCFEEC7-03AA-4D7A-90BE-4066F210E293"), ClassInterface(ClassInterfaceType.None)]
    public sealed class COutlining2K3 : AxCsOutliningNet2K3.COutlining
    {
        private readonly COutlining outlining = new COutlining();

        public void Init(EnvDTE.DTE DTEObject, EnvDTE.AddIn AddInObject, SolvaRen.CAppSettings AppSettings_HKCU, SolvaRen.CAppSettings AppSettings_HKLM, DAO.Database DbCode, DAO.Database DbTeam, DAO.Workspace WorkspaceObject)
        {
            outlining.Init((EnvDTE80.DTE2)DTEObject, AddInObject, null, null, DbCode, DbTeam, WorkspaceObject);
        }

        public void CollapseDefinitions() => outlining.CollapseDefinitions();

        public void CollapseAllRegions() => outlining.CollapseAllRegions();

        public void CollapseAllXRegions() => outlining.CollapseAllXRegions();

        public void CreateRegionFromSelection() => outlining.CreateRegionFromSelection();

        public void CreateXRegionFromSelection() => outlining.CreateXRegionFromSelection();
    }
}
