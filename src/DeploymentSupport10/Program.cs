/*
 * Prepares per-user finalization of an IDE add-in for every other Windows user profile, and is run
 * with an /install or /uninstall switch. Main picks the mode, and for each of three IDE versions
 * ProcessVersion builds a layout-specific ProcessWindowsBase subclass chosen by the OS major
 * version. The constructor reads install paths from the registry. Go must derive the
 * Startup-folder suffix before calling ReadProfiles, because ReadProfiles calls
 * GetStartupFolderFromProfile, which depends on that suffix. ReadProfiles collects the other
 * users' profile paths, and PerformInstallTasks or PerformUninstallTasks then writes a batch file
 * into each profile's Startup folder; the batch deletes itself when it runs at that user's logon.
 */
namespace DeploymentSupport
{
    using System;
    using System.Windows.Forms;
    using System.IO;
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using Microsoft.Win32;	


    static class Program
    {
        /*** 
         * Support application that is run by the Setup project at install (/install) and uninstall (/uninstall) time.
         * 
         * The installation of the Add-in must be done on a per-user basis, and the installing administrator cannot
         * do that for the other users. Hence, for each profile that does not match the current (installing) user,
         * a batch file is written in the user's Startup folder to finalize the install/uninstall at his next logon.
         *
         * The processing is different depending on the O/S used: the profile folders on WinXP are laid out differently
         * than on Vista so an abstract class has been defined so that the corresponding child class can be invoked.
         ***/
        [STAThread]
        public static void Main()
        {
            bool
                bIsInstall;
            string[]
                asCommandLine;

            // GetCommandLineArgs puts the program path at index 0, so a single switch gives a
            // length of 2. Any other argument count does nothing.
            asCommandLine = Environment.GetCommandLineArgs();
            if (asCommandLine.Length == 2)
            {
                // The switch is matched case-insensitively, so "/INSTALL" also selects install.
                // Any other word returns without doing any work.
                switch (asCommandLine[1].ToLower())
                {
                    case "/install":
                        {
                            bIsInstall = true;
                            break;
                        }
                    case "/uninstall":
                        {
                            bIsInstall = false;
                            break;
                        }
                    default:
                        {
                            return;
                        }
                }

                // Versions run in this order, each with its own object and registry lookup. A
                // version with no install directory is skipped inside ProcessVersion, and the
                // others still run.
                ProcessVersion("10", bIsInstall);
                ProcessVersion("11", bIsInstall);
                ProcessVersion("12", bIsInstall);
            }
        }

        /// <summary>
        /// Chooses the profile layout by OS major version, and does nothing unless that IDE version
        /// has an install directory.
        /// </summary>
        private static void ProcessVersion(string vsVersion, bool isInstall)
        {
            ProcessWindowsBase
                Process;

            // Major version 6 and above uses the layout with AppData\Roaming under the profile;
            // below 6 uses the older layout.
            if (Environment.OSVersion.Version.Major >= 6)
            {
                Process = new ProcessWinVista(vsVersion);
            }
            else
            {
                Process = new ProcessWinXP(vsVersion);
            }

            if (Process.IsVersionInstalled)
            {
                Process.Go(isInstall);
            }
        }

    }

    /// <summary>
    /// Holds the shared logic for one IDE version: registry lookups, profile enumeration and batch
    /// writing. Subclasses supply only how a profile path maps to its Startup and application-data
    /// folders, plus the Go sequence.
    /// </summary>
    public abstract class ProcessWindowsBase
    {
        public ProcessWindowsBase(string VsVer)
        {
            m_sProfileImagePaths = null;
            m_bLocalSettingsNotCustomized = false;
            sCsInstallPath = string.Empty;
            sVsInstallPath = string.Empty;
            sFinalizeUninstallFileName = string.Empty;
            sFinalizeInstallFileName = string.Empty;
            // If this key is missing, OpenSubKey returns null and GetValue then throws. The catch
            // swallows the exception and sCsInstallPath stays empty, which later makes
            // WriteInstallBatchToProfile write nothing.
            RegistryKey
                regkeyInstall = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\SyvoRix\CodeSMART 10");
            try
            {
                sCsInstallPath = Conversions.ToString(regkeyInstall.GetValue("InstallPath", ""));
            }
            catch (Exception ex)
            {
            }

            // Version "10" yields the key ...\VisualStudio\10.0. When the native registry view
            // lacks it, the Wow6432Node copy is tried next.
            regkeyInstall = Registry.LocalMachine.OpenSubKey(string.Format(@"SOFTWARE\Microsoft\VisualStudio\{0}.0", VsVer));
            if (regkeyInstall == null)
            {
                regkeyInstall = Registry.LocalMachine.OpenSubKey(string.Format(@"SOFTWARE\Wow6432Node\Microsoft\VisualStudio\{0}.0", VsVer));
            }
            try
            {
                // An empty result here, whether from a missing key or a missing value, makes
                // IsVersionInstalled false, so the version is skipped.
                sVsInstallPath = Conversions.ToString(regkeyInstall.GetValue("InstallDir", ""));
            }
            catch (Exception ex)
            {
            }
            // The version is part of both batch names, so each IDE version gets its own pair of
            // files in a Startup folder and they never overwrite each other.
            sFinalizeInstallFileName = string.Format("Finalize_CodeSMART_Install_{0}_DO_NOT_DELETE.bat", VsVer);
            sFinalizeUninstallFileName = string.Format("Finalize_CodeSMART_Uninstall_{0}_DO_NOT_DELETE.bat", VsVer);
            sVsVersion = VsVer;
            // This is the Startup folder of the account running the program. It serves as the
            // template for other profiles' folders and also identifies the running user's own
            // profile.
            m_sInteractiveUserStartupFolder = Environment.GetFolderPath(Environment.SpecialFolder.Startup);
            // Mono has no Startup folder: it is read where Windows' shell keeps it, the user's registry.
            if (m_sInteractiveUserStartupFolder.Length == 0)
                m_sInteractiveUserStartupFolder = Conversions.ToString(Registry.CurrentUser.OpenSubKey(@"Software\Microsoft\Windows\CurrentVersion\Explorer\User Shell Folders")?.GetValue("Startup", "") ?? "");
        }

        /// <summary>
        /// Must set the subclass's folder suffix before calling ReadProfiles. It writes batches
        /// only when ReadProfiles returns true and m_bLocalSettingsNotCustomized is set.
        /// </summary>
        public abstract void Go(bool bIsInstall);

        public bool IsVersionInstalled
        {
            // True only when the constructor read a non-empty InstallDir for this version.
            get { return sVsInstallPath.Length > 0; }
        }

        /// <summary>
        /// Fills m_sProfileImagePaths with the expanded paths of profiles other than the running
        /// user's, then returns true. Returns false when the ProfileList key can't be read or has
        /// no subkeys.
        /// </summary>
        internal bool ReadProfiles()
        {
            int
                nIndex,
                nNoOfRelevantProfiles;
            string
                sProfilePath;
            RegistryKey
                regkeyProfiles,
                regkeyProfile;

            try
            {
                // OpenSubKey returns null for a missing key, and the GetSubKeyNames call on null
                // then throws and is caught, so both cases end in false.
                regkeyProfiles = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Microsoft\Windows NT\CurrentVersion\ProfileList");
            }
            catch (Exception ex)
            {
                return false;
            }

            string[]
                asProfiles;
            try
            {
                asProfiles = regkeyProfiles.GetSubKeyNames();
            }
            catch (Exception ex)
            {
                if (regkeyProfiles != null) regkeyProfiles.Close();
                return false;
            }

            if (asProfiles.Length == 0)
            {
                regkeyProfiles.Close();
                return false; /* should never happen */
            }

            // Starts at -1 so the first kept profile lands at index 0 of an array of length 1.
            nNoOfRelevantProfiles = -1;
            // Subkey names of 8 characters or fewer are skipped. "S-1-5-18" is exactly 8
            // characters, so it fails the > 8 test, while longer per-user names pass.
            for (nIndex = asProfiles.GetLowerBound(0); nIndex <= asProfiles.GetUpperBound(0); nIndex++)
            {
                /* the key 'S-1-5-18' (or 'S-1-5-20') is the windows system account... we couldn't care less for that one and folks who care to know more can check at: */
                /* http://msdn.microsoft.com/en-us/library/dd436461(v=vs.85).aspx */

                if (asProfiles[nIndex].Length > 8)
                {
                    sProfilePath = "";
                    // A missing or unreadable ProfileImagePath leaves sProfilePath empty, and the
                    // profile is ignored.
                    regkeyProfile = regkeyProfiles.OpenSubKey(asProfiles[nIndex]);
                    try
                    {
                        sProfilePath = Conversions.ToString(regkeyProfile.GetValue("ProfileImagePath", ""));
                    }
                    catch (Exception ex)
                    {
                    }
                    if (regkeyProfile != null) regkeyProfile.Close();
                    if (sProfilePath.Length > 0)
                    {
                        // Expanding turns any %VAR% references into real paths before the Startup
                        // folder is derived and compared.
                        sProfilePath = Environment.ExpandEnvironmentVariables(sProfilePath);                        
                        /* we don't want to mess with this user profile... he installed from this account and has a copy right... */
                        /* however, let's signal the caller if this user has in fact a non-customized local profile*/
                        if (!GetStartupFolderFromProfile(sProfilePath).ToLower().Equals(m_sInteractiveUserStartupFolder.ToLower()))
                        {
                            // Profiles whose derived Startup folder differs, case-insensitively,
                            // from the running user's are kept. A match is treated as the running
                            // user's own profile.
                            nNoOfRelevantProfiles = nNoOfRelevantProfiles + 1;
                            // Utils.CopyArray keeps the earlier entries while the array grows by
                            // one. After three kept profiles, the array holds their paths at
                            // indices 0 to 2.
                            m_sProfileImagePaths = (string[])Utils.CopyArray(m_sProfileImagePaths, new string[nNoOfRelevantProfiles + 1]);
                            m_sProfileImagePaths[nNoOfRelevantProfiles] = sProfilePath;
                        }
                        else
                        {
                            // For the running user's profile, the flag is set only if that user's
                            // real Application Data folder lies under the profile path. Otherwise
                            // Go writes no batch files at all for this version.
                            string sApplicationDataCheck = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
                            if (sApplicationDataCheck.ToLower().StartsWith(sProfilePath.ToLower()))
                            {
                                m_bLocalSettingsNotCustomized = true;
                            }
                        }
                    }
                }
            }

            regkeyProfiles.Close();
            return true;
        }

        /// <summary>
        /// Writes a batch into one profile's Startup folder that registers the add-in for that user
        /// at logon. Does nothing without an add-in install path.
        /// </summary>
        internal void WriteInstallBatchToProfile(string sProfileFolder)
        {
            if (sCsInstallPath.Length == 0)
            {
                return;
            }

            string
                sStartupFolder;

            /* * * FINALIZE INSTALL BATCH FILE */
            sStartupFolder = GetStartupFolderFromProfile(sProfileFolder);
            // A pending uninstall batch for the same version is deleted first, so a user doesn't
            // keep both. A failed delete is ignored and writing continues.
            if (System.IO.File.Exists(sStartupFolder + "\\" + sFinalizeUninstallFileName))
            {
                try
                {
                    System.IO.File.Delete(sStartupFolder + "\\" + sFinalizeUninstallFileName);
                }
                catch (Exception ex)
                {
                }
            }

            StreamWriter
                sw;
            try
            {
                // CreateText replaces any earlier install batch of the same name. If the folder
                // can't be written, this profile is skipped without notice.
                sw = System.IO.File.CreateText(sStartupFolder + "\\" + sFinalizeInstallFileName);
            }
            catch (Exception ex)
            {
                return;
            }

            sw.WriteLine("@rem * PLEASE DO NOT DELETE THIS FILE. If curious, read on:");
            sw.WriteLine("@rem");
            sw.WriteLine("@echo * This file is used to finalize the CodeSMART install process on");
            sw.WriteLine("@echo * this user account. What it does is register CodeSMART with Visual");
            sw.WriteLine("@echo * Studio 2010 on this user account (unfortunately this job could not");
            sw.WriteLine("@echo * be done from the administrative account the install was originally");
            sw.WriteLine("@echo * run from).");
            sw.WriteLine("@echo.");
            // The leading @ stops cmd from echoing the command, and the quotes keep paths with
            // spaces intact.
            sw.WriteLine("@\"" + sCsInstallPath + "\\FixAddin.exe\"");
            sw.WriteLine("");

            string[] extensions = 
            {
                "SyvoRix.VS10X.CS10Support.vsix",
                "SyvoRix.VS10X.CodeMap.vsix",
                "SyvoRix.VS10X.CollapseAllProjects.vsix",
                "SyvoRix.VS10X.CodeMarker.vsix",
                "SyvoRix.VS10X.EditorViewEnhancer.vsix",
                "SyvoRix.VS10X.InsertDebugNames.vsix",
                "SyvoRix.VS10X.MethodBlockMarker.vsix",
                "SyvoRix.VS10X.ScrollMap.vsix",
                "SyvoRix.VS10X.SelectionPopup.vsix",
                "SyvoRix.VS10X.SuperCopyPaste.vsix",
            };

            // Each package produces one line such as @"<InstallDir>VSIXInstaller.exe" /quiet
            // "<add-in path>\<package>.vsix". InstallDir is joined with no separator, so it must
            // end with a backslash for the path to resolve.
            for (int index = extensions.GetLowerBound(0); index <= extensions.GetUpperBound(0); index++)
            {
                sw.WriteLine(string.Format(@"@""{0}{1}"" /quiet ""{2}\{3}""", sVsInstallPath, "VSIXInstaller.exe", sCsInstallPath, extensions[index]));
                sw.WriteLine("");
            }
            // Deleting itself as the last command makes the batch run only at the first logon
            // after install.
            sw.WriteLine("@del \"" + sStartupFolder + "\\" + sFinalizeInstallFileName + "\"");
            sw.WriteLine("");
            sw.WriteLine("@echo * Finished. Thank you and enjoy using CodeSMART.");
            sw.Flush();
            sw.Close();
        }

        /// <summary>
        /// For an uninstall, this either cancels a pending install batch or writes a batch that
        /// removes the add-in at the user's next logon. The batch is written only if the user's
        /// data shows the add-in was set up there.
        /// </summary>
        internal void WriteUninstallBatchToProfile(string ProfilePath)
        {
            string
                sStartupFolder,
                sCommonAppFolder,
                sLocalAppFolder;
            bool
                bPleaseDoNotDeleteFileFound;

            sStartupFolder = GetStartupFolderFromProfile(ProfilePath);
            // If the install batch never ran for this user, nothing was registered there, so
            // deleting it is enough and no uninstall batch is written. A failed Delete is
            // ignored, so the other profiles still get theirs.
            if (System.IO.File.Exists(sStartupFolder + "\\" + sFinalizeInstallFileName))
            {
                try
                {
                    System.IO.File.Delete(sStartupFolder + "\\" + sFinalizeInstallFileName);
                }
                catch (Exception ex)
                {
                }
                return;
            }

            /* to detect require customizations to this profile, we find out whether CodeSMART has put its local app settings folder here: */
            sCommonAppFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles) + "\\SyvoRix Shared\\Account Uninstaller - CodeSMART";
            // In the XP layout this uses sApplicationDataFolderSuffix, so Go must have set it
            // before this runs.
            sLocalAppFolder = GetApplicationDataFolderFromProfile(ProfilePath) + "\\SyvoRix\\CodeSMART 10";

            string[]
                files;

            files = null;
            try
            {
                // If the folder is missing, GetFiles throws, files stays null and no batch is
                // written.
                files = System.IO.Directory.GetFiles(sLocalAppFolder);
            }
            catch (Exception ex)
            {
            }

            bPleaseDoNotDeleteFileFound = false;
            if (files != null && files.Length > 0)
            {
                for (int index = files.GetLowerBound(0); index <= files.GetUpperBound(0); index++)
                {
                    string
                        file = files[index].ToLower();
                    // GetFiles returns full paths built from sLocalAppFolder, so comparing the
                    // lowercased strings finds the marker whatever its letter case.
                    if (file == sLocalAppFolder.ToLower() + Path.DirectorySeparatorChar + "please_do_not_delete_10.0.txt")
                    {
                        bPleaseDoNotDeleteFileFound = true;
                    }
                }
            }

            // The marker file is the only signal checked; without it, the profile gets no
            // uninstall batch.
            if (bPleaseDoNotDeleteFileFound)
            {
                StreamWriter
                    sw;

                try
                {
                    sw = System.IO.File.CreateText(sStartupFolder + "\\" + sFinalizeUninstallFileName);
                }
                catch (Exception ex)
                {
                    return;
                }

                sw.WriteLine("@rem * PLEASE DO NOT DELETE THIS FILE. If curious, read on:");
                sw.WriteLine("@rem");
                sw.WriteLine("@echo * This file is used to finalize the CodeSMART uninstall process on");
                sw.WriteLine("@echo * this user account. What it does is delete the commands added by CodeSMART");
                sw.WriteLine("@echo * to Visual Studio on this account and also unregister CodeSMART");
                sw.WriteLine("@echo * as an add-in (these tasks unfortunately could not be done from the");
                sw.WriteLine("@echo * administrative account the uninstall run on).");
                sw.WriteLine("@echo.");
                sw.WriteLine("@echo * While we could have done all steps in this batch file without showing");
                sw.WriteLine("@echo * you this, we considered it to be polite letting you know what is going");
                sw.WriteLine("@echo * to happen...");
                sw.WriteLine("@echo.");
                sw.WriteLine("@echo.");
                sw.WriteLine("@echo * * * * *   PLEASE ALLOW FOR THIS TO CONTINUE  * * * * *");
                sw.WriteLine("@echo.");
                sw.WriteLine("@echo.");
                // This first pause waits for the user before any removal command runs.
                sw.WriteLine("@pause");
                sw.WriteLine("@echo.");
                sw.WriteLine("@echo * Thank you. We will proceed and let you know when it's done.");
                sw.WriteLine("@echo.");

                if (bPleaseDoNotDeleteFileFound)
                {
                    // With version "11" the switch becomes /devenv11, so the helper receives the
                    // same version this object was built for.
                    sw.WriteLine("@\"" + sCommonAppFolder + "\\CommandAssist10_DO_NOT_DELETE.exe\" /devenv" + sVsVersion + " /remove");

                    string[] extensions = 
                    {
                        "SyvoRix.VS10X.CS10Support.vsix",
                        "SyvoRix.VS10X.CodeMap.vsix",
                        "SyvoRix.VS10X.CollapseAllProjects.vsix",
                        "SyvoRix.VS10X.CodeMarker.vsix",
                        "SyvoRix.VS10X.EditorViewEnhancer.vsix",
                        "SyvoRix.VS10X.InsertDebugNames.vsix",
                        "SyvoRix.VS10X.MethodBlockMarker.vsix",
                        "SyvoRix.VS10X.ScrollMap.vsix",
                        "SyvoRix.VS10X.SelectionPopup.vsix",
                        "SyvoRix.VS10X.SuperCopyPaste.vsix",
                    };

                    for (int index = extensions.GetLowerBound(0); index <= extensions.GetUpperBound(0); index++)
                    {
                        // Uses the same package list and path joining as the install batch, with
                        // /uninstall added.
                        sw.WriteLine(string.Format(@"@""{0}{1}"" /quiet /uninstall ""{2}\{3}""", sVsInstallPath, "VSIXInstaller.exe", sCsInstallPath, extensions[index]));
                        sw.WriteLine("");
                    }
                }
                sw.WriteLine("@echo.");
                sw.WriteLine("@echo * Finished. Thank you again.");
                sw.WriteLine("@echo.");
                sw.WriteLine("@echo Press any key to close this window...");
                // After the final pause, the del line removes the batch so it doesn't run again at
                // the following logon.
                sw.WriteLine("@echo off");
                sw.WriteLine("@pause");
                sw.WriteLine("@del \"" + sStartupFolder + "\\" + sFinalizeUninstallFileName + "\"");
                sw.Flush();
                sw.Close();
            }
        }

        /// <summary>
        /// Maps a profile root to its Startup folder. ReadProfiles and both batch writers depend on
        /// it.
        /// </summary>
        internal abstract string GetStartupFolderFromProfile(string ProfilePath);

        /// <summary>
        /// Maps a profile root to its roaming application-data folder, which is where the add-in's
        /// marker file is looked for.
        /// </summary>
        internal abstract string GetApplicationDataFolderFromProfile(string ProfilePath);

        /// <summary>
        /// Writes an uninstall batch for every profile kept by ReadProfiles. A null list means no
        /// other profiles qualified.
        /// </summary>
        internal void PerformUninstallTasks()
        {
            int
                nIndex;

            if (m_sProfileImagePaths == null)
            {
                return;
            }

            for (nIndex = m_sProfileImagePaths.GetLowerBound(0); nIndex <= m_sProfileImagePaths.GetUpperBound(0); nIndex++)
            {
                WriteUninstallBatchToProfile(m_sProfileImagePaths[nIndex]);
            }
        }

        /// <summary>
        /// Writes an install batch for each kept profile. Each profile is handled separately, so
        /// one unwritable folder doesn't stop the rest.
        /// </summary>
        internal void PerformInstallTasks()
        {
            int
                nIndex;

            if (m_sProfileImagePaths == null)
            {
                return;
            }

            for (nIndex = m_sProfileImagePaths.GetLowerBound(0); nIndex <= m_sProfileImagePaths.GetUpperBound(0); nIndex++)
            {
                WriteInstallBatchToProfile(m_sProfileImagePaths[nIndex]);
            }
        }

        /// <summary>
        /// Startup folder of the running account, set in the constructor.
        /// </summary>
        internal string m_sInteractiveUserStartupFolder;
        /// <summary>
        /// Expanded paths of the other users' profiles, filled by ReadProfiles. It stays null when
        /// none qualify.
        /// </summary>
        internal string[] m_sProfileImagePaths;
        /// <summary>
        /// Set by ReadProfiles only while checking the running user's own profile. Go writes
        /// nothing while it is false.
        /// </summary>
        internal bool m_bLocalSettingsNotCustomized;

        /// <summary>
        /// Add-in install directory from the registry; empty when it wasn't found.
        /// </summary>
        string sCsInstallPath;
        /// <summary>
        /// IDE install directory; an empty value means the version is treated as not installed.
        /// </summary>
        string sVsInstallPath;
        string sFinalizeUninstallFileName;
        string sFinalizeInstallFileName;
        string sVsVersion;
    }

    /// <summary>
    /// Older profile layout, in which the Startup and Application Data folders sit directly under
    /// the profile root.
    /// </summary>
    public class ProcessWinXP : ProcessWindowsBase
    {
        public ProcessWinXP(string VsVer) : base(VsVer)
        {
        }

        internal override string GetStartupFolderFromProfile(string ProfilePath)
        {
            return ProfilePath + "\\" + sStartupFolderSuffix;
        }

        internal override string GetApplicationDataFolderFromProfile(string ProfilePath)
        {
            return ProfilePath + "\\" + sApplicationDataFolderSuffix;
        }
        public override void Go(bool bIsInstall)
        {
            int
                nLastPos,
                nClosePos, nCloseCloserPos;
            string
                sApplicationDataCheck;
            sApplicationDataCheck = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
            nLastPos = sApplicationDataCheck.LastIndexOf("\\");
            sApplicationDataFolderSuffix = sApplicationDataCheck.Substring(nLastPos + 1);

            /* keep the last 3 components of the startup folder (the part below the profile path) to build the startup folder of other profiles: */
            nLastPos = m_sInteractiveUserStartupFolder.LastIndexOf("\\");
            nClosePos = m_sInteractiveUserStartupFolder.LastIndexOf("\\", nLastPos - 1);
            nCloseCloserPos = m_sInteractiveUserStartupFolder.LastIndexOf("\\", nClosePos - 1);
            sStartupFolderSuffix = m_sInteractiveUserStartupFolder.Substring(nCloseCloserPos + 1);
            // Both suffixes are set above because ReadProfiles already builds Startup folders from
            // them.
            if (!ReadProfiles())
            {
                return;
            }
            if (!m_bLocalSettingsNotCustomized)
            {
                return;
            }
            if (!bIsInstall)
            {
                PerformUninstallTasks();
            }
            else
            {
                PerformInstallTasks();
            }
        }
        string sApplicationDataFolderSuffix;
        string sStartupFolderSuffix;
    }

    /// <summary>
    /// Newer profile layout, in which both folders live under AppData\Roaming of each profile.
    /// </summary>
    public class ProcessWinVista : ProcessWindowsBase
    {
        const string S_MICROSOFT_WINDOWS = "\\Microsoft\\Windows\\";

        public ProcessWinVista(string VsVer) : base(VsVer)
        {
        }

        internal override string GetStartupFolderFromProfile(string ProfilePath)
        {
            return GetApplicationDataFolderFromProfile(ProfilePath) + S_MICROSOFT_WINDOWS + sStartupFolderSuffix;
        }

        internal override string GetApplicationDataFolderFromProfile(string ProfilePath)
        {
            // The roaming folder path is fixed here rather than read from the running user's
            // settings.
            return ProfilePath + "\\AppData\\Roaming";
        }

        public override void Go(bool bIsInstall)
        {
            int
                nIndex;
            nIndex = m_sInteractiveUserStartupFolder.IndexOf(S_MICROSOFT_WINDOWS);
            sStartupFolderSuffix = m_sInteractiveUserStartupFolder.Substring(nIndex + S_MICROSOFT_WINDOWS.Length);
            // The suffix must be set first, because ReadProfiles compares Startup folders built
            // from it.
            if (!ReadProfiles())
            {
                return;
            }
            if (!m_bLocalSettingsNotCustomized)
            {
                return;
            }
            if (!bIsInstall)
            {
                PerformUninstallTasks();
            }
            else
            {
                PerformInstallTasks();
            }
        }

        string sStartupFolderSuffix;
    }
}
