// Stand-in for CodeSMART 2008's (VS 2005/2008) code statistics COM component (AxCsStatsNet2K5.CStatisticsClass,
// declared in 022), which can't be had; ComStandIns (stubs/ole32) creates it for `New CStatistics` in 022's Statistics
// command. It hands each call on to CodeSMART 10's stand-in (CStatistics.cs), with its results shown in the window.
using System;
using System.Runtime.InteropServices;

namespace StatisticsStandIn
{
    [Guid("7D90B4F0-8FB3-43F8-85C8-B5355B55F776"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CStatistics2K5 : AxCsStatsNet2K5.CStatistics
    {
        private readonly CStatistics statistics = new CStatistics();

        public void Init(EnvDTE.DTE DTEObject, int Scope, CyvaTor.CAppSettings AppSettings_HKCU)
        {
            statistics.Init(DTEObject, () => { string s = CStatistics.Section, k = CStatistics.Key; object d = "2"; return Convert.ToString(AppSettings_HKCU.GetSetting(ref s, ref k, ref d)); },
                            v => { string s = CStatistics.Section, k = CStatistics.Key; object o = v; AppSettings_HKCU.SaveSetting(ref s, ref k, ref o); });
        }

        public bool GetOption() => statistics.GetOption();

        public void DoAnalyze(short Scope) => statistics.DoAnalyze(Scope, true);
    }
}
