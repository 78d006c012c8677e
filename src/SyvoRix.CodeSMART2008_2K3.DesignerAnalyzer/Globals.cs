/*
 * Holds the add-in's process-wide static references (the DTE, the add-in object, two settings
 * stores, a DAO workspace and a database) and two small helpers. ShutdownStaticObjects sets the
 * DTE, add-in, settings and workspace references back to null.
 */
using System;
using EnvDTE;
using DAO;
using SolvaRen;
using System.Runtime.InteropServices;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	class Globals
	{
		public static DTE DteMain = null;
        public static AddIn addin = null;

		public static CAppSettings oAppHKLM; //local machine and HKEY_USERS
		public static CAppSettings oAppHKCU; //current installation

		public static Workspace workspace;
		public static Database dbTeam; //the Team database

		[System.Runtime.InteropServices.DllImport("kernel32.dll")]
		static extern void OutputDebugStringA(string s);

		/// <summary>
		/// Sends the text to the Windows debug output through the ANSI OutputDebugStringA entry
		/// point.
		/// </summary>
		public static void ODS(string s)
		{
			OutputDebugStringA(s);	//caught by DebugView by SysInternals http://www.sysinternals.com
		}

        /// <summary>
        /// Strips every ampersand, so a caption such as &amp;OK becomes OK; a null argument throws
        /// NullReferenceException.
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
