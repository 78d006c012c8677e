// Stand-in for the VS 2003 edition's error handling COM component (AxCsEHNet2K3.CEHClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New CEH`. It hands every call on to the 2K5 component's stand-in (CEH),
// which does the work on the active document with the team database's schemes; the bulk windows' answers are
// copied into this library's TCBulkRet.
using System.Runtime.InteropServices;
using AxCsEHNet2K3;
using EnvDTE;

namespace EHNet2K5StandIn
{
    [Guid("E58B2D07-4A3C-49F1-8C6E-D27A05F9B312"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CEH2K3 : _CEH
    {
        private readonly CEH eh = new CEH();

        public void Init(DTE DteObject, AddIn AddinObject, SolvaRen.CAppSettings AppSettingsObject_HKCU, SolvaRen.CAppSettings AppSettingsObject_HKLM, DAO.Database DbCode, DAO.Database DbTeam)
        {
            eh.Init(DteObject, AddinObject, null, null, DbCode, DbTeam);
        }

        public void Shutdown() => eh.Shutdown();
        public void EncloseSelectionInTryCatchEx(bool ShowDialog) => eh.EncloseSelectionInTryCatchEx(ShowDialog);
        public void EncloseEachLineInTryCatch(bool ShowDialog) => eh.EncloseEachLineInTryCatch(ShowDialog);
        public void InsertLNUnattended(int Unattended) => eh.InsertLNUnattended(Unattended);
        public void RemoveLNUnattended(int Unattended) => eh.RemoveLNUnattended(Unattended);
        public void InsertCC(bool ShowDialog, string NodeKey) => eh.InsertCC(ShowDialog ? 0 : 1, NodeKey);
        public void RemoveCC() => eh.RemoveCC();
        public void InsertTracing() => eh.InsertTracing();
        public void RemoveTracing() => eh.RemoveTracing();
        public void ShowTryCatchManager() => eh.ShowTryCatchManager();
        public TCBulkRet GetBulkInserterData(string SchemeName) => Copy(eh.GetBulkInserterData(SchemeName));
        public TCBulkRet GetBulkRemoverData() => Copy(eh.GetBulkRemoverData());

        private static TCBulkRet Copy(AxCsEHNet2K5.TCBulkRet answer)
        {
            return new TCBulkRet { Scope = answer.Scope, Scheme = answer.Scheme, Header = answer.Header, Footer = answer.Footer };
        }
    }
}
