/*
 * Holds process-wide shared state for the designer analyzer: the DTE automation root, the add-in,
 * two settings objects and a DAO workspace and database. It also provides small helpers for debug
 * output and for removing ampersands from text. ShutdownStaticObjects releases the DTE, add-in,
 * settings and workspace references.
 */
using System;
using CyvaTor;
using DAO;
using EnvDTE;
using EnvDTE80;
using System.Runtime.InteropServices;


namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    static class Globals
    {   
        public static DTE DteMain;
        public static AddIn addin;
        public static CAppSettings oAppHKLM;
        public static CAppSettings oAppHKCU;
        public static Workspace workspace;
        public static Database dbTeam;


        [DllImport("kernel32.dll")] private static extern void OutputDebugStringA(String s);
        public static void ODS(string s)
        {
            OutputDebugStringA(s);
        }
        /// <summary>
        /// Removes every ampersand, so "&amp;File" becomes "File".
        /// </summary>
        public static string ClearAmp(string sText)
        {
            return sText.Replace("&", "");
        }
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
