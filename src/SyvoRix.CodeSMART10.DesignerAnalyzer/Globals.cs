/*
 * Process-wide state shared by the add-in: the IDE automation objects, settings objects, a DAO
 * workspace and database, and small helpers for debug output and caption text.
 */
using System;
using System.ComponentModel.Design;
using System.Runtime.InteropServices;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
    internal static class Globals
    {
        [DllImport("kernel32.dll")]
        private static extern void OutputDebugStringA(string s);
        public static void ODS(string s)
        {
            // The text goes to any attached debugger or debug-output viewer as an ANSI string.
            OutputDebugStringA(s);
        }

        public static EnvDTE80.DTE2 DteMain;
        public static EnvDTE.AddIn addin;

        public static DraraRen.CAppSettings oAppHKLM;
        public static DraraRen.CAppSettings oAppHKCU;

        public static DAO.Workspace workspace;
        public static DAO.Database dbTeam;

        public static string ClearAmp(string sText)
        {
            // Removes every ampersand, so a caption such as "&File" becomes "File".
            return sText.Replace("&", "");
        }

        /// <summary>
        /// Releases the references held in these static fields so the objects they point to are no
        /// longer kept alive by them.
        /// </summary>
        internal static void ShutdownStaticObjects()
        {
            DteMain = null;
            addin = null;
            oAppHKCU = null;
            oAppHKLM = null;
            workspace = null;
        }
    }
}
