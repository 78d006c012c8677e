/*
 * Static holders for the host objects shared by the web-update code. ConnectToServer fills them
 * and ShutdownStaticObjects sets them back to null. The class also has helpers for opening a mail
 * message and writing debugger output.
 */
using System;
using System.Diagnostics;
using System.Runtime.InteropServices;
using EnvDTE;


namespace SyvoRix.CodeSMART2008_2K3.WebUpdate
{
	class Globals
	{
		public static EnvDTE.DTE		DteMain;
		public static EnvDTE.AddIn		addin;

		public static SolvaRen.CAppSettings oAppHKLM = null;
		public static SolvaRen.CAppSettings oAppHKCU = null;
		public static SolvaRen.CAppSettings oWebReg = null;

		internal static void ShutdownStaticObjects()
		{
			DteMain		= null;
			addin		= null;

			oAppHKCU	= null;
			oAppHKLM	= null;
			oWebReg		= null;
		}

		/// <summary>
		/// Subject and body are percent-escaped, while recipient and CC go in as given. All four
		/// arguments must be non-null, because Length is read on three of them and the recipient is
		/// concatenated directly.
		/// </summary>
		public static void CreateNewMailMessage(string recipientAddress, string CCrecipientAddress, string subject, string body)
		{
			string subj		=	(subject.Length > 0)				? "?subject=" + Uri.EscapeDataString(subject) : "";
			string cc		=	(CCrecipientAddress.Length > 0)		? "&cc=" + CCrecipientAddress : "";
			string msgBody	=	(body.Length > 0)					? "&body=" + Uri.EscapeDataString(body) : "";

			string		mailString		=	"mailto:" + recipientAddress + subj + cc + msgBody;

			// rundll32 with url.dll,FileProtocolHandler passes the mailto URL to whatever handler
			// the system has registered for it.
			ProcessStartInfo startInfo = new ProcessStartInfo("rundll32.exe");
			startInfo.Arguments	=	"url.dll,FileProtocolHandler " + mailString;
			System.Diagnostics.Process.Start( startInfo );
		}

		[ DllImport( "kernel32.dll", CharSet = CharSet.Ansi, SetLastError = false, ExactSpelling = false ) ]
		private	static extern void OutputDebugStringA( string s );

		/// <summary>
		/// Sends the text to an attached debugger's output through OutputDebugStringA.
		/// </summary>
		public static void ODS( string s )
		{
			OutputDebugStringA( s );
		}
	}
}
