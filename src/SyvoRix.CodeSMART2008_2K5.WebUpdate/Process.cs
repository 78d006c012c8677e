using System;
using System.Windows.Forms;
using System.Diagnostics;
using SyvoRix.CodeSMART2008_2K5.WebUpdate;
using EnvDTE;
using SyvoRix.CodeSMART2008_2K5.Globals;
namespace SyvoRix.CodeSMART2008_2K5.WebUpdate
{
	public class Process
	{
		private string m_sContent="";
		public Process(string Information, DTE oDTE)
		{
			Globals.DteMain = oDTE;
			m_sContent = Information;
		}

		private string ThisProductLatestVer;
		private string LocalMinorVersion;
		private string LocalUpdateDate;
		private string ThisProductLastUpdateDate="";
		private string ThisProductLastUpdateWhatsNewURL="";
		private string ThisProductTrialSKURL="";		

		private string NewProductName="";
		private string NewProductWhatsNewURL="";
		private string NewProductTrialSKURL = "";
		
		
		private void GetLocalInformation()
		{
			string[]lines;

			//process the update information
			// The notice is '|'-separated with at least seven fields in a fixed order: latest
			// version, date, what's-new link and trial link, then the successor's name and its two
			// links. Each field keeps the text after its first '='; a field without '=' is kept
			// whole.
			lines = m_sContent.Split(new Char [] {'|'});
			int intPos;
			//Get the Version Number
			intPos = lines[0].IndexOf("=");
			lines[0] = lines[0].Substring(intPos+1);
			ThisProductLatestVer = lines[0];
			intPos = lines[1].IndexOf('=');
			ThisProductLastUpdateDate = lines[1].Substring(intPos + 1).Trim();
			intPos = lines[2].IndexOf('=');
			ThisProductLastUpdateWhatsNewURL = lines[2].Substring(intPos+1).Trim();
			intPos = lines[3].IndexOf('=');
			ThisProductTrialSKURL = lines[3].Substring(intPos+1).Trim();

			intPos = lines[4].IndexOf('=');
			NewProductName = lines[4].Substring(intPos+1).Trim();
			intPos = lines[5].IndexOf('=');
			NewProductWhatsNewURL = lines[5].Substring(intPos+1).Trim();
			intPos = lines[6].IndexOf('=');
			NewProductTrialSKURL = lines[6].Substring(intPos+1).Trim();

			LocalMinorVersion = Options.CurrVer;
			LocalUpdateDate = Options.LastUpdDate;
		}

		private bool NeedNewUpdate()
		{
			if(TestForUpdate()> 0)//A Version is Available
				return true;

			return false;
		}


		private int TestForUpdate()
		{
			// Versions are compared by number ("6.10" after "6.9"). A minor update takes precedence
			// over a successor product.
			bool bUpdateAvailable = (CompareVersions(ThisProductLatestVer.Trim(), LocalMinorVersion.Trim()) > 0);
			if(bUpdateAvailable)// update status.
			{
				return 1;
			}

			//test for next version
			bUpdateAvailable = (NewProductName != "<None>");
			if(bUpdateAvailable)// update status.
				return 2;

			return 0;
		}

		private static int CompareVersions(string a, string b)
		{
			try
			{
				return new Version(a).CompareTo(new Version(b));
			}
			catch (Exception)
			{
				return string.Compare(a, b);
			}
		}


		public void Analyze()
		{
			if(m_sContent.Length == 0)
			{
				return;
			}
			try
			{
				GetLocalInformation();
			}
			catch(Exception)
			{
				return;
				
			}
			if(NeedNewUpdate())
			{				
				NewVersion NewVersionForm=new NewVersion();
				DialogResult result;
				if(TestForUpdate()==1)
				{
					// Substring(2) drops the first two characters of each version for display, so
					// both must be at least two characters long.
					NewVersionForm.ShowMinorReleaseInfo(LocalMinorVersion.Trim().Substring(2), ThisProductLatestVer.Trim().Substring(2),ThisProductLastUpdateWhatsNewURL, ThisProductTrialSKURL);
				}
				else
				{
					NewVersionForm.ShowMajorReleaseInfo(NewProductName, NewProductWhatsNewURL, NewProductTrialSKURL);
				}					
				result=NewVersionForm.ShowDialog(new HWndWrapper(Globals.DteMain.MainWindow.HWnd));
			}
			else
			{
				// Only a manual check reports being up to date; automatic checks stay silent.
				if(SyvoRix.CodeSMART2008_2K5.Globals.Utils.bManualUpdateActivated)
				{
					DialogResult result = MessageBox.Show(new HWndWrapper(Globals.DteMain.MainWindow.HWnd), "You already have the latest version of the software." , "CodeSMART",MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				}
			}
		}
	}

}
