/*
 * Fetches an update notice from a fixed server address and keeps its text for the caller. The
 * constructor puts the IDE, add-in and settings objects in the shared Globals, points oWebReg at
 * its registry branch and loads Options from it, so it must run before any other call.
 * GetInformation builds the request, sets a manual proxy when Options asks for one, and reads the
 * whole response. On success it resets the failure count and keeps the text for
 * GetUpdateInformation. Shutdown writes Enable and FailureNo back and then clears Globals.
 */
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Windows.Forms;
using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K5.WebUpdate
{
	// Fetches the update notice of CodeSMART 2009 (the file that m_addr names), through the proxy of the
	// settings where they give one; Process reads it.
	public class ConnectToServer
	{
		public ConnectToServer(DTE oDTE, AddIn AddinObject, CyvaTor.CAppSettings oAppHKCU, CyvaTor.CAppSettings oAppHKLM)
		{
			Globals.DteMain = oDTE;
			Globals.oAppHKCU = oAppHKCU;
			Globals.oAppHKLM = oAppHKLM;
			Globals.addin = AddinObject;

			// The branch that the Options dialog's Web Update pane writes.
			Globals.oWebReg = new CyvaTor.CAppSettings();
			Globals.oWebReg.MainBranch = "Software";
			Globals.oWebReg.CompanyName = "SyvoRix";
			Globals.oWebReg.AppName = "CodeSMART 2009 for VS.NET";

			// GetOptions reads through Globals.oWebReg, so it has to follow the assignments above.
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
			bool bRet = true;
			StringBuilder sb = new StringBuilder();
			// The response is read in chunks of at most this size until Read returns 0.
			byte[] RecData = new byte[8192];
			HttpWebRequest request = (HttpWebRequest)WebRequest.Create(m_addr);

			try
			{
				// With automatic configuration the request keeps its default proxy. An address and
				// port that WebProxy can't parse end the check with a UriFormatException, which is
				// counted as a failure.
				if (Options.ConfigType == Options.ConfigurationType.Manually)
				{
					WebProxy myProxy = new WebProxy(Options.Address + ":" + Options.Port);

					if (Options.AuthenticationReq)
						myProxy.Credentials = new NetworkCredential(Options.UserName, Options.Password);

					request.Proxy = myProxy;
				}
			}
			catch (UriFormatException ex)
			{
				bRet = false;
				Options.FailureNo++;
				ShowException(ex);
			}
			catch (Exception ex)
			{
				bRet = false;
				ShowException(ex);
			}

			// The request is only sent when the proxy setup succeeded.
			if (bRet)
			{
				try
				{
					using (HttpWebResponse response = (HttpWebResponse)request.GetResponse())
					using (Stream RecStream = response.GetResponseStream())
					{
					int count = 0;
					do
					{
						// Each chunk is decoded as ASCII on its own, so any byte above 127 becomes
						// '?'.
						count = RecStream.Read(RecData, 0, RecData.Length);
						if (count != 0)
							sb.Append(Encoding.ASCII.GetString(RecData, 0, count));
					} while (count > 0);
					}
				}
				catch (WebException ex)
				{
					// Only WebException is caught here; any other exception from the request
					// passes to the caller.
					bRet = false;
					Options.FailureNo++;
					TreatException(ex);
				}
			}

			if (bRet)
			{
				// A success clears the count, so FailureNo only counts failures in a row.
				Options.FailureNo = 0;
				m_getUpdateInformation = sb.ToString();
			}

			return bRet;
		}

		// An automatic check reports a failure; after the third in a row it offers to turn the checks off.
		// A manual check reports each failure and doesn't count it.
		private void TreatException(WebException wex)
		{
			if (!SyvoRix.CodeSMART2008_2K5.Globals.Utils.bManualUpdateActivated)
			{
				// The caller has already raised FailureNo, so the third failure in a row reaches 3
				// and brings up the offer. The count then starts again from 0 whatever the answer.
				if (Options.FailureNo > 2)
				{
					Options.FailureNo = 0;

					if (MessageBox.Show(new HWndWrapper(Globals.DteMain.MainWindow.HWnd),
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
				Options.FailureNo--;
				ShowException(wex);
			}
		}

		private string m_getUpdateInformation = "";

		public string GetUpdateInformation
		{
			get { return m_getUpdateInformation; }
		}

		private void ShowException(Exception ex)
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
