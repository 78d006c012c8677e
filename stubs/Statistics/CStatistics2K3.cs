// Stand-in for CodeSMART 2008's (VS 2003) code statistics COM component (AxCsStatsNet2K3.CStatisticsClass, declared in
// 016), which can't be had; ComStandIns (stubs/ole32) creates it for `New CStatisticsClass` in 016's Statistics
// command. It hands each call on to CodeSMART 10's stand-in (CStatistics.cs); Unattended asks nothing more there.
using System;
using System.Runtime.InteropServices;

namespace StatisticsStandIn
{
    [Guid("2B36F2BF-39B2-489E-94EA-6C85D7B1518F"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CStatistics2K3 : AxCsStatsNet2K3.CStatistics
    {
        private readonly CStatistics statistics = new CStatistics();

        public void Init(EnvDTE.DTE DTEObject, int Scope, SolvaRen.CAppSettings AppSettings_HKCU)
        {
            statistics.Init(DTEObject, () => { string s = CStatistics.Section, k = CStatistics.Key; object d = "2"; return Convert.ToString(AppSettings_HKCU.GetSetting(ref s, ref k, ref d)); },
                            v => { string s = CStatistics.Section, k = CStatistics.Key; object o = v; AppSettings_HKCU.SaveSetting(ref s, ref k, ref o); });
        }

        public bool GetOption() => statistics.GetOption();

        public void DoAnalyze(int Scope, bool ShowResults, bool Unattended) => statistics.DoAnalyze(Scope, ShowResults);
    }
}
