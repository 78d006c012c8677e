Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Part 041 (DeploymentSupport): the installer's helper run as its own program (`mono DeploymentSupport.exe /install`),
''' with the profiles it reads from Mono's registry (HKLM's ProfileList) pointing at folders the test makes: the
''' interactive user's (HOME and XDG_CONFIG_HOME, in Windows' form) and two others'. The folders follow the layout that
''' Main picks from the system's major version (Vista's from 6 on, XP's below).
''' </summary>
Public Class DeploymentSupportTests
    Implements IDisposable

    Private Const PROFILE_LIST As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\ProfileList\"
    Private Const INSTALL_KEY As String = "SOFTWARE\SyvoRix\CodeSMART 2009 for VS.NET"
    Private Const INSTALL_PATH As String = "C:\Program Files\SyvoRix\CodeSMART 2009"
    Private Const INSTALL_BATCH As String = "\Finalize_CodeSMART_Install_DO_NOT_DELETE.BAT"
    Private Const UNINSTALL_BATCH As String = "\Finalize_CodeSMART_Uninstall_DO_NOT_DELETE.BAT"

    Private Shared ReadOnly Vista As Boolean = Environment.OSVersion.Version.Major >= 6

    Private ReadOnly m_sFolder As String = Path.Combine(Path.GetTempPath(), "DeploymentSupportTests" & Guid.NewGuid().ToString("N"))
    ''' <summary>The profiles by SID: the interactive user's, two other users' and the system account's.</summary>
    Private ReadOnly m_oProfiles As New Dictionary(Of String, String) From {
        {"S-1-5-21-41-1000", "Me"}, {"S-1-5-21-41-1001", "Ann"}, {"S-1-5-21-41-1002", "Bob"}, {"S-1-5-18", "System"}}

    Public Sub New()
        For Each oProfile As KeyValuePair(Of String, String) In m_oProfiles
            Directory.CreateDirectory(OnDisk(StartupFolder(oProfile.Value)))
            Using oKey As RegistryKey = Registry.LocalMachine.CreateSubKey(PROFILE_LIST & oProfile.Key)
                oKey.SetValue("ProfileImagePath", Profile(oProfile.Value))
                oKey.Flush()
            End Using
        Next
        Using oKey As RegistryKey = Registry.LocalMachine.CreateSubKey(INSTALL_KEY)
            oKey.SetValue("InstallPath", INSTALL_PATH)
            oKey.Flush()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each sSid As String In m_oProfiles.Keys
            Registry.LocalMachine.DeleteSubKeyTree(PROFILE_LIST & sSid, False)
        Next
        Registry.LocalMachine.DeleteSubKey(INSTALL_KEY, False)
        Directory.Delete(m_sFolder, True)
    End Sub

    Private Function Profile(ByVal sName As String) As String
        Return Path.Combine(m_sFolder, sName)
    End Function

    Private Function AppDataFolder(ByVal sName As String) As String
        Return Profile(sName) & If(Vista, "\AppData\Roaming", "\Application Data")
    End Function

    Private Function StartupFolder(ByVal sName As String) As String
        Return If(Vista, AppDataFolder(sName) & "\Microsoft\Windows", Profile(sName)) & "\Start Menu\Programs\Startup"
    End Function

    Private Shared Function OnDisk(ByVal sPath As String) As String
        Return sPath.Replace("\"c, Path.DirectorySeparatorChar)
    End Function

    ''' <summary>Marks that the add-in (2007 or 2009) went into these Visual Studio versions for this user.</summary>
    Private Sub Mark(ByVal sName As String, ByVal sProduct As String, ByVal ParamArray aVersions() As String)
        Dim sFolder As String = OnDisk(AppDataFolder(sName) & "\SyvoRix\" & sProduct & " for VS.NET")
        Directory.CreateDirectory(sFolder)
        For Each sVersion As String In aVersions
            File.WriteAllText(Path.Combine(sFolder, "PLEASE_DO_NOT_DELETE_" & sVersion & ".txt"), "")
        Next
    End Sub

    Private Function Batch(ByVal sName As String, ByVal sBatch As String) As String
        Return OnDisk(StartupFolder(sName) & sBatch)
    End Function

    ''' <summary>Runs the program with the switches as the interactive user whose application data is in sAppData.</summary>
    Private Sub RunDeploymentSupport(ByVal sAppData As String, ByVal ParamArray aSwitches() As String)
        Dim sProgram As String = Path.Combine(Path.GetDirectoryName(GetType(DeploymentSupportTests).Assembly.Location), "DeploymentSupport.exe")
        Dim oStart As New ProcessStartInfo("mono", """" & sProgram & """ " & String.Join(" ", aSwitches)) With {
            .UseShellExecute = False, .RedirectStandardError = True}
        oStart.EnvironmentVariables("HOME") = Profile("Me")
        oStart.EnvironmentVariables("XDG_CONFIG_HOME") = sAppData
        oStart.EnvironmentVariables("MONO_IOMAP") = "all"
        Using oProcess As Process = Process.Start(oStart)
            Dim sErrors As String = oProcess.StandardError.ReadToEnd()
            oProcess.WaitForExit()
            Assert.True(oProcess.ExitCode = 0, sErrors)
        End Using
    End Sub

    <Fact>
    Public Sub InstallWritesABatchThatFinishesTheInstallIntoEachOtherUsersStartupFolder()
        ' Ann has an uninstall still pending, and CodeSMART 2007 in Visual Studio 2005.
        File.WriteAllText(Batch("Ann", UNINSTALL_BATCH), "")
        Mark("Ann", "CodeSMART 2007", "8.0")

        ' The switch is read in any case.
        RunDeploymentSupport(AppDataFolder("Me"), "/INSTALL")

        Dim aAnn As String() = File.ReadAllLines(Batch("Ann", INSTALL_BATCH))
        Assert.False(File.Exists(Batch("Ann", UNINSTALL_BATCH)))
        Assert.Single(aAnn, Function(s) s.EndsWith("\CommandAssist2k5_DO_NOT_DELETE.exe"" /devenv80 /remove"))
        Assert.Contains("@""" & INSTALL_PATH & "\FixAddin.exe""", aAnn)
        Assert.Contains("@del """ & StartupFolder("Ann") & INSTALL_BATCH & """", aAnn)
        Dim aBob As String() = File.ReadAllLines(Batch("Bob", INSTALL_BATCH))
        Assert.DoesNotContain(aBob, Function(s) s.EndsWith("/remove"))
        Assert.Contains("@""" & INSTALL_PATH & "\FixAddin.exe""", aBob)
        ' Not the interactive user's, nor the system account's (a SID of eight characters).
        Assert.False(File.Exists(Batch("Me", INSTALL_BATCH)))
        Assert.False(File.Exists(Batch("System", INSTALL_BATCH)))
    End Sub

    <Fact>
    Public Sub UninstallRemovesAPendingInstallBatchElseWritesOneThatRemovesCodeSmartFromTheVersionsItWentInto()
        ' Ann never logged on since the install; Bob has CodeSMART 2009 in Visual Studio 2003 and 2008.
        File.WriteAllText(Batch("Ann", INSTALL_BATCH), "")
        Mark("Ann", "CodeSMART 2009", "8.0")
        Mark("Bob", "CodeSMART 2009", "7.10", "9.0")
        Mark("Me", "CodeSMART 2009", "8.0")

        RunDeploymentSupport(AppDataFolder("Me"), "/uninstall")

        Assert.False(File.Exists(Batch("Ann", INSTALL_BATCH)))
        Assert.False(File.Exists(Batch("Ann", UNINSTALL_BATCH)))
        Dim aBob As String() = File.ReadAllLines(Batch("Bob", UNINSTALL_BATCH))
        Assert.Equal({"CommandAssist2k3_DO_NOT_DELETE.exe"" /devenv71 /remove", "CommandAssist2k5_DO_NOT_DELETE.exe"" /devenv90 /remove"},
                     aBob.Where(Function(s) s.EndsWith("/remove")).Select(Function(s) s.Substring(s.LastIndexOf("\") + 1)))
        Assert.Contains("@del """ & StartupFolder("Bob") & UNINSTALL_BATCH & """", aBob)
        Assert.False(File.Exists(Batch("Me", UNINSTALL_BATCH)))
    End Sub

    <Fact>
    Public Sub AnUnknownSwitchOrNoneChangesNothing()
        ' An install would delete Bob's pending uninstall batch, an uninstall Ann's pending install batch.
        File.WriteAllText(Batch("Ann", INSTALL_BATCH), "")
        File.WriteAllText(Batch("Bob", UNINSTALL_BATCH), "")

        RunDeploymentSupport(AppDataFolder("Me"), "/repair")
        RunDeploymentSupport(AppDataFolder("Me"))

        Assert.True(File.Exists(Batch("Ann", INSTALL_BATCH)))
        Assert.True(File.Exists(Batch("Bob", UNINSTALL_BATCH)))
        Assert.False(File.Exists(Batch("Bob", INSTALL_BATCH)))
    End Sub

    <Fact>
    Public Sub NothingIsWrittenWhenTheInteractiveUsersApplicationDataLiesOutsideTheirProfile()
        ' The setup itself then brings the other profiles up to date.
        RunDeploymentSupport(Path.Combine(m_sFolder, "Redirected"), "/install")

        Assert.False(File.Exists(Batch("Ann", INSTALL_BATCH)))
        Assert.False(File.Exists(Batch("Bob", INSTALL_BATCH)))
    End Sub

End Class
