/*
 * Downloads the web-update information over HTTP for the add-in. The constructor stores the host
 * objects in the static Globals, builds a current-user registry settings object and loads Options.
 * GetInformation applies a manually configured proxy, reads the response as text and keeps it in
 * GetUpdateInformation. It counts failed attempts in Options.FailureNo and reports them through
 * TreatException or ShowException. Shutdown saves the options and clears Globals, so the message
 * boxes, which need Globals.DteMain, cannot work after it.
 */
using System;
using System.Net;
using System.IO;
using System.Text;
using System.Windows.Forms;
using EnvDTE;


namespace SyvoRix.CodeSMART2008_2K3.WebUpdate
{
	public class ConnectToServer
	{
		public ConnectToServer( EnvDTE.DTE		oDTE, 
			EnvDTE.AddIn		AddinObject,
			SolvaRen.CAppSettings	oAppHKCU,
			SolvaRen.CAppSettings	oAppHKLM )
		{
			Globals.DteMain			=	oDTE;
			
			Globals.oAppHKCU		=	oAppHKCU;
			Globals.oAppHKLM		=	oAppHKLM;
			Globals.addin			=	AddinObject;

			// Settings object rooted at HKEY_CURRENT_USER under the Software branch.
			Globals.oWebReg								=	new SolvaRen.CAppSettings();
			Globals.oWebReg.RootKey						=	SolvaRen.ESettingsRoot.HKEY_CURRENT_USER;
			Globals.oWebReg.MainBranch					=	"Software";
			Globals.oWebReg.CompanyName					=	"SyvoRix";
			Globals.oWebReg.AppName						=	"CodeSMART 2009 for VS.NET";

			Options.GetOptions();
		}

		public void Shutdown()
		{
			Options.SetOption();
			Globals.ShutdownStaticObjects();
		}

		public bool IsEnabled()
		{
			return Options.Enable;
		}

		private string m_addr = "http://www.vendor.example/CS2009Net.upd";

		public bool GetInformation()
		{
			bool		bRet = true;
			StringBuilder sb = new StringBuilder();
			byte[]		RecData = new byte[8192];
			HttpWebRequest request = (HttpWebRequest) WebRequest.Create(m_addr);

			try
			{
				if ( Options.ConfigType == Options.ConfigurationType.Manually ) 
				{
					// The proxy URI is Address, a colon, then Port. A malformed result ends up in
					// the UriFormatException handler below.
					WebProxy myProxy = new WebProxy( Options.Address + ":" + Options.Port );							
							
					if (Options.AuthenticationReq)
						myProxy.Credentials = new NetworkCredential(Options.UserName, Options.Password);
							
					request.Proxy = myProxy;
				}
			}
			catch(UriFormatException ex)
			{
				bRet = false;
				Options.FailureNo++;
				ShowException(ex);
			}
			catch(WebException ex)
			{
				bRet = false;
				Options.FailureNo++;
				TreatException(ex);
			}
			catch(System.Exception ex)
			{
				// Other failures are shown but are not added to FailureNo.
				bRet = false;
				ShowException(ex);
			}

			if (bRet)
			{
				try
				{
					// Both the response and its stream are disposed, even when reading throws.
					using (HttpWebResponse response = (HttpWebResponse) request.GetResponse())
					using (Stream RecStream = response.GetResponseStream())
					{

					int	count	=	0;
					string strTemp = null;

					// Reads blocks of up to 8192 bytes until Read returns 0. Each block can be
					// decoded on its own, because ASCII maps each byte to one character.
					do
					{
						// fill the buffer with data
						count = RecStream.Read( RecData, 0, RecData.Length );

						// make sure we read some data
						if( count != 0 )
						{
							// translate from bytes to ASCII text
							strTemp = Encoding.ASCII.GetString( RecData, 0, count );
						
							// continue building the string
							sb.Append(strTemp);
						}
					} while( count > 0 );   // any more data to read? 
					}
				}
				catch(WebException ex)
				{
					bRet = false;
					Options.FailureNo++;
					TreatException(ex);
				}
			}

			if (bRet)
			{
				// A success resets the counter, so only consecutive failures can reach the prompt.
				Options.FailureNo = 0;
				m_getUpdateInformation = sb.ToString();
			}

			return bRet;
		}

		/// <summary>
		/// Example for automatic checks: the caller raises FailureNo to 1, then 2, and each time
		/// the error is shown. On the third failure it reaches 3, which is above 2, so the counter
		/// is set back to 0 and the user is asked whether to disable automatic checks.
		/// </summary>
		private void TreatException(WebException wex)
		{
			if (!SyvoRix.CodeSMART2008_2K3.Globals.Utils.bManualUpdateActivated)
			{
				if ( Options.FailureNo > 2 )
				{
					Options.FailureNo = 0;

					if ( MessageBox.Show(new HWndWrapper(Globals.DteMain.MainWindow.HWnd), 
						"CodeSMART encountered problems repeatedly while trying to connect to the internet. Would you like to disable the automatic Web Update check?" +
						Environment.NewLine + Environment.NewLine + "(If needed, you will be able to re-enable it by accessing the 'General/Web Update' section" +
						" in the CodeSMART Control Panel)", "CodeSMART", MessageBoxButtons.YesNo,
						MessageBoxIcon.Warning) == DialogResult.Yes)
						Options.Enable = false;
				}
				else
					ShowException(wex);
			}
			else
			{
				// This cancels the caller's increment, so a failed manual check adds nothing
				// toward the prompt.
				Options.FailureNo--;
				ShowException(wex);
			}
		}

		/// <summary>
		/// Remains empty until a download succeeds.
		/// </summary>
		private string m_getUpdateInformation = "";

		public  string GetUpdateInformation
		{  
			get {return m_getUpdateInformation;}
		}

		private void ShowException(System.Exception ex)
		{
			MessageBox.Show(new HWndWrapper(Globals.DteMain.MainWindow.HWnd), "CodeSMART has encountered difficulties while checking for updates. Problem details follow:" + 
				Environment.NewLine + "[ " + ex.Message + " ]" +
				Environment.NewLine + Environment.NewLine +	
				"Please make sure you have a valid connection to the internet. If you are connecting through a proxy, make sure you set up the appropriate" +
				" information in the CodeSMART Control Panel.", "CodeSMART WebUpdate",
				MessageBoxButtons.OK, MessageBoxIcon.Warning);
		}
	}
}
