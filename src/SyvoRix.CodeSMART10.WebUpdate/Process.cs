/*
 * Interprets the downloaded update text and tells the user what it found. GetLocalInformation
 * splits the text into seven fields and reads the local version from Options. TestForUpdate
 * compares the versions and checks for an announced new product. Analyze turns that result into
 * the NewVersion dialog or, for a manual check, an up-to-date message. Analyze is the only entry
 * point, and a parse failure is traced rather than shown.
 */
namespace SyvoRix.CodeSMART10.WebUpdate
{
      using System;
      using System.Windows.Forms;
      using System.Diagnostics;

      public class Process
      {
            private string m_sContent = "";
            string ThisProductLatestVer;
            string ThisProductLastUpdateDate = "";
            string ThisProductLastUpdateWhatsNewURL = "";
            string ThisProductTrialSKURL = "";

            string NewProductName = "";
            string NewProductWhatsNewURL = "";
            string NewProductTrialSKURL = "";

            private string LocalMinorVersion;
            public Process(string Information, EnvDTE80.DTE2 oDTE)
            {
                  Globals.DteMain = oDTE;
                  m_sContent = Information;
            }

            private void GetLocalInformation()
            {
                  // The text is split on '|' and fields 0 to 6 are read by position, each keeping
                  // what follows its first '='; with no '=', IndexOf gives -1 and the whole field
                  // is kept. Fewer than seven fields throws, which Analyze catches. For example
                  // "Ver=10.2.3" yields "10.2.3"; the first field is not trimmed here but only
                  // before comparing.
                  string[] stringsToSplit = m_sContent.Split('|') ;
                  int eqpos = stringsToSplit[0].IndexOf('=');
                  stringsToSplit[0] = stringsToSplit[0].Substring(eqpos + 1);
                  ThisProductLatestVer = stringsToSplit[0];

                  eqpos = stringsToSplit[1].IndexOf('=');
                  ThisProductLastUpdateDate = stringsToSplit[1].Substring(eqpos + 1).Trim() ;

                  eqpos = stringsToSplit[2].IndexOf('=');
                  ThisProductLastUpdateWhatsNewURL = stringsToSplit[2].Substring(eqpos + 1).Trim() ;

                  eqpos = stringsToSplit[3].IndexOf('=');
                  ThisProductTrialSKURL = stringsToSplit[3].Substring(eqpos + 1).Trim() ;

                  eqpos = stringsToSplit[4].IndexOf('=');
                  NewProductName = stringsToSplit[4].Substring(eqpos + 1).Trim();

                  eqpos = stringsToSplit[5].IndexOf('=');
                  NewProductWhatsNewURL = stringsToSplit[5].Substring(eqpos + 1).Trim() ;

                  eqpos = stringsToSplit[6].IndexOf('=');
                  NewProductTrialSKURL = stringsToSplit[6].Substring(eqpos + 1).Trim() ;


                  LocalMinorVersion = Options.CurrVer ;
            }

            private bool NeedNewUpdate()
            {
                  bool bRetVal = false;

                  if (TestForUpdate() > 0)
                        bRetVal = true;

                  return bRetVal;
            }
            
            private int TestForUpdate()
            {
                  // A newer build of this product takes priority, so 1 is returned even when a new
                  // product is also announced.
                  if (CompareVersions(ThisProductLatestVer.Trim(), LocalMinorVersion.Trim()) > 0)
                        return 1;

                  // The literal "<None>" in the product-name field means no new product.
                  if (NewProductName != "<None>")
                        return 2;

                  return 0;
            }

            private static int CompareVersions(string a, string b)
            {
                  try
                  {
                        // Parsed versions compare numerically, so "10.2.10" is newer than
                        // "10.2.9". If either string won't parse, the culture-aware string compare
                        // is used, which would order those two the other way.
                        return new Version(a).CompareTo(new Version(b));
                  }
                  catch (Exception)
                  {
                        return string.Compare(a, b);
                  }
            }

            public void Analyze()
            {
                  // Empty content returns with no message, even for a manual check.
                  if (m_sContent.Length == 0)
                        return;

                  try
                  {
                        GetLocalInformation();
                  }
                  catch (Exception ex)
                  {
                        Trace.Write("WebUpdate.Process.Analyze: GetLocalInformation failed with error " + ex.Message) ;
                        return ;
                  }

                  if (NeedNewUpdate())
                  {
                        var frm = new NewVersion();
                        
                        // Both versions lose everything up to the first '.', so "10.2.345" is
                        // shown as "2.345"; a string with no '.' is shown whole.
                        if (TestForUpdate() == 1)
                              frm.ShowMinorReleaseInfo(LocalMinorVersion.Trim().Substring(LocalMinorVersion.Trim().IndexOf('.') + 1), ThisProductLatestVer.Trim().Substring(ThisProductLatestVer.Trim().IndexOf('.') + 1), ThisProductLastUpdateWhatsNewURL, ThisProductTrialSKURL);
                        else
                              frm.ShowMajorReleaseInfo(NewProductName, NewProductWhatsNewURL, NewProductTrialSKURL);
                        
                        frm.ShowDialog(new HWndWrapper(Globals.DteMain.MainWindow.HWnd));
                  }
                  else
                  {
                        // Automatic checks stay silent when nothing is newer.
                        if (SyvoRix.CodeSMART10.Globals.Utils.bManualUpdateActivated)
                              MessageBox.Show(new HWndWrapper(Globals.DteMain.MainWindow.HWnd), "You already have the latest version of the software.", "CodeSMART", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1);
                  }
            }
      }
}
