// Stand-in for the 2K5 edition's outlining COM component (AxCsOutliningNet2K5.COutliningClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New COutlining()` in 022's outlining commands. It hands each call on to
// CodeSMART 10's outlining stand-in (COutlining.cs): regions from the selection, zones, definitions collapsed by the IDE.
using System.Runtime.InteropServices;
using AxCsOutliningNet2K5;
using EnvDTE;

namespace OutliningStandIn
{
    [Guid("D3675E7A-7E05-4C6B-9162-9F53D3726688"), ClassInterface(ClassInterfaceType.None)]
    public sealed class COutlining2K5 : _COutlining
    {
        private readonly COutlining outlining = new COutlining();

        public void Init(DTE DTEObject, AddIn AddInObject, CyvaTor.CAppSettings AppSettings_HKCU, CyvaTor.CAppSettings AppSettings_HKLM, DAO.Database DbCode, DAO.Database DbTeam, DAO.Workspace WorkspaceObject)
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
