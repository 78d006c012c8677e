/*
 * Decides from a server reply whether to tell the user about an update, then shows NewVersion, or
 * after a manual check a message that nothing is newer. Analyze parses the stored reply with
 * GetLocalInformation, which also copies the local version and date from Options. TestForUpdate
 * then chooses between a newer release of this product and a new product. Options.GetOptions has
 * to have run first, or the local version is null.
 */
using System;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART2008_2K3.WebUpdate
{
	public class Process
	{
		public Process( string Information )
		{
			m_sContent	=	Information;
		}

		// information comes in the proper sequence, which is impossible to change (since it is upgradeable)
		private void GetLocalInformation()
		{
			string[] info;
			int		first;

			// The reply is split on '|' and read by position as seven name=value fields, keeping
			// only the text after each first '='. A field with no '=' is kept whole, because
			// IndexOf gives -1 and Substring(0) returns all of it. Fewer than seven fields throws,
			// and Analyze swallows that.
			info		= m_sContent.Split('|');
			first		= info[0].IndexOf("=");
			info[0]		= info[0].Substring(first + 1);
			ThisProductLatestVer = info[0];

			first		= info[1].IndexOf('=');
			ThisProductLastUpdateDate = info[1].Substring(first + 1).Trim();
			
			first		= info[2].IndexOf('=');
			ThisProductLastUpdateWhatsNewURL = info[2].Substring(first + 1).Trim();

			first		= info[3].IndexOf('=');
			ThisProductTrialSKURL = info[3].Substring(first + 1).Trim();

			first		= info[4].IndexOf('=');
			NewProductName = info[4].Substring(first + 1).Trim();

			first		= info[5].IndexOf('=');
			NewProductWhatsNewURL = info[5].Substring(first + 1).Trim();

			first		= info[6].IndexOf('=');
			NewProductTrialSKURL = info[6].Substring(first + 1).Trim();
			
			LocalMinorVersion = Options.CurrVer;
			LocalUpdateDate = Options.LastUpdDate;
		}

		private string ThisProductLatestVer;
		private string LocalMinorVersion;
		private	string LocalUpdateDate;
		private	string m_sContent;

		private	string ThisProductLastUpdateDate		= "";
		private	string ThisProductLastUpdateWhatsNewURL	= "";
		private	string ThisProductTrialSKURL			= "";

		private	string NewProductName					= "";
		private	string NewProductWhatsNewURL			= "";
		private	string NewProductTrialSKURL				= "";

		#region Real "Process" functions

		private bool NeedNewUpdate()
		{
			return (TestForUpdate() > 0);
		}

		// returns: 0 - no 
		//		1 - yes, upgrade
		//		2 - yes, new product available
		private int TestForUpdate()
		{
			// Both sides are trimmed here because field 0 was not trimmed when it was parsed.
			if (CompareVersions(ThisProductLatestVer.Trim(), LocalMinorVersion.Trim()) > 0)
				return 1;
			else
			{
				if (NewProductName != "<None>")
					return 2;
			}

			return 0;
		}

		private static int CompareVersions(string a, string b)
		{
			try
			{
				// Parsed versions compare numerically, so 6.10 ranks above 6.3. If either string
				// does not parse, a plain string comparison is used instead, and under it 6.3
				// would rank above 6.10.
				return new System.Version(a).CompareTo(new System.Version(b));
			}
			catch (System.Exception)
			{
				return string.Compare(a, b);
			}
		}

		public void Analyze()
		{
			if (m_sContent.Length == 0)  // ops, something went hideously wrong 
				return;

			try
			{
				GetLocalInformation();
			}
			catch(System.Exception)
			{
				// FAIL SILENTLY (and further) !
				return;
			}

			if (NeedNewUpdate())
			{
				NewVersion Frm = new NewVersion();

				if (TestForUpdate() == 1)
					Frm.ShowMinorReleaseInfo(LocalMinorVersion.Trim().Substring(2), ThisProductLatestVer.Trim().Substring(2),
						ThisProductLastUpdateWhatsNewURL, ThisProductTrialSKURL);
				else
					Frm.ShowMajorReleaseInfo(NewProductName, NewProductWhatsNewURL, NewProductTrialSKURL);

				Frm.ShowDialog(new HWndWrapper(Globals.DteMain.MainWindow.HWnd));
			}
			else
			{
				if (SyvoRix.CodeSMART2008_2K3.Globals.Utils.bManualUpdateActivated)
					MessageBox.Show(new HWndWrapper(Globals.DteMain.MainWindow.HWnd), "You already have the latest version of the software.",
						"CodeSMART", MessageBoxButtons.OK, MessageBoxIcon.Information);
			}
		}

		#endregion
	}
}
