using CyvaTor;
using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K5.WebUpdate
{
	// The objects that ConnectToServer hands to the rest of WebUpdate: the IDE, the add-in and the settings
	// stores, oWebReg being the one that holds the WebUpdate and proxy settings.
	class Globals
	{
		public static DTE DteMain;
		public static AddIn addin;

		public static CAppSettings oAppHKLM = null;
		public static CAppSettings oAppHKCU = null;
		public static CAppSettings oWebReg = null;

		internal static void ShutdownStaticObjects()
		{
			DteMain = null;
			addin = null;

			oAppHKCU = null;
			oAppHKLM = null;
			oWebReg = null;
		}
	}
}
