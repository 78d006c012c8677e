' Finds every other user profile on the machine and drops a batch file into its startup folder,
' which finishes the add-in's install or uninstall when that user next logs on. The constructor
' reads the install path and the current user's startup folder. A subclass's Go derives its path
' suffixes from that folder, then calls ReadProfiles to collect the other profiles and set the
' local-settings flag. It then calls PerformInstallTasks or PerformUninstallTasks, which write one
' batch per collected profile. Folder layout is left to the two MustOverride functions, so
' ReadProfiles and both writers work with either profile scheme.
Option Explicit On
Option Strict On

Imports Microsoft.Win32
Imports System.IO

Public MustInherit Class ProcessWindowsBase
    ''' <summary>
    ''' The current user's startup folder, set in the constructor. ReadProfiles compares every
    ''' profile against it, and the subclasses cut their path suffixes from it, so it must be filled
    ''' before Go runs.
    ''' </summary>
    Friend m_sInteractiveUserStartupFolder As String
    ''' <summary>
    ''' Profile paths kept by ReadProfiles, excluding the current user's. It stays Nothing when no
    ''' other profile qualifies, which both Perform methods check before looping.
    ''' </summary>
    Friend m_sProfileImagePaths() As String = Nothing

    ''' <summary>
    ''' Set only by ReadProfiles, when the current user's ApplicationData folder lies under that
    ''' user's own profile path. The subclasses' Go writes nothing unless it is True.
    ''' </summary>
    Friend m_bLocalSettingsNotCustomized As Boolean = False

    ''' <summary>
    ''' Empty means the install path could not be read, and WriteInstallBatchToProfile then writes
    ''' nothing.
    ''' </summary>
    Private sCsInstallPath As String = ""

    Public MustOverride Sub Go(ByVal bIsInstall As Boolean)

    Friend MustOverride Function GetStartupFolderFromProfile(ByVal ProfilePath As String) As String

    Friend MustOverride Function GetApplicationDataFolderFromProfile(ByVal ProfilePath As String) As String

    ''' <summary>
    ''' If the registry key is missing, OpenSubKey gives Nothing, GetValue throws inside the Try,
    ''' and the install path stays empty.
    ''' </summary>
    Public Sub New()
        'Read install path from registry
        Dim regCsKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\SyvoRix\CodeSMART 2009 for VS.NET")
        Try
            sCsInstallPath = CStr(regCsKey.GetValue("InstallPath", ""))

        Catch
            'Do nothing

        End Try

        ' This folder is the reference for the whole run. For example, on the newer layout Go
        ' appends the text after its \Microsoft\Windows\ segment to every other profile's roaming
        ' folder.
        m_sInteractiveUserStartupFolder = Environment.GetFolderPath(Environment.SpecialFolder.Startup)
        ' Mono on Linux keeps no Startup folder (it answers ""): Windows' own place of it, in the layout Main picks.
        If m_sInteractiveUserStartupFolder.Length = 0 Then m_sInteractiveUserStartupFolder = If(Environment.OSVersion.Version.Major >= 6, Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Windows", Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)) & "\Start Menu\Programs\Startup"
    End Sub

    ''' <summary>
    ''' Walks the ProfileList key and keeps each profile whose computed startup folder differs,
    ''' ignoring case, from the current user's. It returns False only when the key cannot be opened
    ''' or read, or has no subkeys; True does not mean any profile was kept. It calls
    ''' GetStartupFolderFromProfile, so a subclass must set up its suffixes first.
    ''' </summary>
    Friend Function ReadProfiles() As Boolean

        Dim rKey As RegistryKey

        Try
            rKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\ProfileList")
        Catch
            Return False

        End Try

        Dim sSubKeyNames() As String
        Try
            ' A missing key leaves rKey as Nothing, so this call throws and the Catch returns
            ' False.
            sSubKeyNames = rKey.GetSubKeyNames()
        Catch
            If rKey IsNot Nothing Then rKey.Close()
            Return False

        End Try

        If sSubKeyNames.Length = 0 Then
            rKey.Close()
            Return False
        End If

        ' Index of the last filled slot. It starts at -1, so the first kept profile grows the
        ' array to one element at index 0.
        Dim iLen As Integer = -1
        For i As Integer = sSubKeyNames.GetLowerBound(0) To sSubKeyNames.GetUpperBound(0)
            ' Only subkeys with names longer than eight characters are examined; shorter ones are
            ' skipped.
            If sSubKeyNames(i).Length > 8 Then
                Dim sPath As String = ""

                Dim rSubKey As RegistryKey = rKey.OpenSubKey(sSubKeyNames(i))
                Try
                    ' A subkey that fails to open is Nothing, so GetValue throws here and sPath
                    ' stays empty, which skips the entry.
                    sPath = CStr(rSubKey.GetValue("ProfileImagePath", ""))
                Catch
                    ' Do Nothing
                End Try
                If rSubKey IsNot Nothing Then rSubKey.Close()

                If sPath.Length > 0 Then
                    ' Registry profile paths may hold variables such as %SystemDrive%, which must
                    ' be expanded before folders are built and compared.
                    sPath = Environment.ExpandEnvironmentVariables(sPath)

                    Dim s As String = GetStartupFolderFromProfile(sPath)
                    ' A match means this entry is the current user's own profile, which never gets
                    ' a batch file.
                    If Not s.ToLower.Equals(m_sInteractiveUserStartupFolder.ToLower) Then
                        iLen += 1
                        ReDim Preserve m_sProfileImagePaths((iLen))
                        m_sProfileImagePaths(iLen) = sPath
                    Else
                        ' We find ourselves looking at what the interactive user is
                        ' using right now. We check if anything has been customized:

                        ' Fix local settings too, if anything has not been customized:
                        Dim sLocalSettingsFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                        ' Prefix test, ignoring case. With profile C:\Users\A and ApplicationData
                        ' C:\Users\A\AppData\Roaming the flag is set; if ApplicationData points
                        ' outside the profile, it stays False.
                        If sLocalSettingsFolder.ToLower.StartsWith(sPath.ToLower) Then
                            m_bLocalSettingsNotCustomized = True
                        End If
                    End If
                End If
            End If
        Next

        rKey.Close()
        Return True
    End Function

    ''' <summary>
    ''' Writes the install batch into the profile's startup folder, and skips everything when no
    ''' install path was read. A leftover uninstall batch there is deleted first so it does not also
    ''' run at logon, with delete failures ignored. If the new file cannot be created, the method
    ''' returns without writing.
    ''' </summary>
    Friend Sub WriteInstallBatchToProfile(ByVal sProfileFolder As String)
        If sCsInstallPath.Length = 0 Then Return ' ********** EXIT *********

        Dim sStartupFolder As String = GetStartupFolderFromProfile(sProfileFolder)
        If System.IO.File.Exists(sStartupFolder & "\Finalize_CodeSMART_Uninstall_DO_NOT_DELETE.BAT") Then
            Try
                System.IO.File.Delete(sStartupFolder & "\Finalize_CodeSMART_Uninstall_DO_NOT_DELETE.BAT")

            Catch
                ' Do nothing...
            End Try
        End If

        ' Create fresh/new batch file
        Dim stream As StreamWriter

        Try
            ' CreateText overwrites an existing install batch, so repeated runs leave a single
            ' copy.
            stream = System.IO.File.CreateText(sStartupFolder & "\Finalize_CodeSMART_Install_DO_NOT_DELETE.BAT")
        Catch Ex As Exception
            Return
        End Try

        stream.WriteLine("@rem * PLEASE DO NOT DELETE THIS FILE. If curious, read on:")
        stream.WriteLine("@rem")
        stream.WriteLine("@echo * This file is used to finalize the 'CodeSMART 2009 for VS.NET' install")
        stream.WriteLine("@echo * process on this user account. What it does is register CodeSMART with")
        stream.WriteLine("@echo * all versions of Visual Studio on this user account (unfortunately this")
        stream.WriteLine("@echo * job could not be done from the administrative account the install was")
        stream.WriteLine("@echo * originally run on).")
        stream.WriteLine("@echo.")

        'Reset bat file in CS 2007 folder
        Dim sCommandAssistFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles) _
                & "\SyvoRix Shared\Account Uninstaller - CodeSMART 2007 for VS.NET"

        ' To find for which versions of VS.NET we need to remove the commandbars ...
        Dim sFiles() As String = Nothing
        ' Marker files in this profile's folder for the previous release decide which older
        ' command bars the batch removes. A missing folder makes GetFiles throw and leaves sFiles
        ' as Nothing.
        Dim sTest As String = GetApplicationDataFolderFromProfile(sProfileFolder) & "\SyvoRix\CodeSMART 2007 for VS.NET"

        Try
            sFiles = System.IO.Directory.GetFiles(sTest)
        Catch
            ' Nothing...
        End Try

        Dim bHas7 As Boolean = False
        Dim bHas71 As Boolean = False
        Dim bHas8 As Boolean = False
        Dim bHas9 As Boolean = False
        ' Only the lowercased file name is really compared, so markers match in any case and other
        ' files are ignored. For example, Please_Do_Not_Delete_8.0.TXT sets bHas8.
        If Not sFiles Is Nothing AndAlso sFiles.Length > 0 Then
            For i As Integer = sFiles.GetLowerBound(0) To sFiles.GetUpperBound(0)
                Dim s As String = sTest.ToLower & "\" & Path.GetFileName(sFiles(i)).ToLower ' GetFiles joins with "/" under Mono
                If s = sTest.ToLower & "\please_do_not_delete_7.00.txt" Then
                    bHas7 = True

                ElseIf s = sTest.ToLower & "\please_do_not_delete_7.10.txt" Then
                    bHas71 = True

                ElseIf s = sTest.ToLower & "\please_do_not_delete_8.0.txt" Then
                    bHas8 = True

                ElseIf s = sTest.ToLower & "\please_do_not_delete_9.0.txt" Then
                    bHas9 = True

                End If
            Next
        End If

        ' Each marker found adds one removal line, guarded by IF EXIST so the batch goes on if the
        ' helper tool is absent. Markers 7.00 and 7.10 use the 2k3 tool; 8.0 and 9.0 use the 2k5
        ' tool.
        If bHas7 Then
            stream.WriteLine("@echo * Removing 'CodeSMART 2007 for VS.NET' commandbars from Visual Studio 2002...")
            stream.WriteLine("@IF EXIST """ & sCommandAssistFolder & "\CommandAssist2k3_DO_NOT_DELETE.exe"" """ _
                        & sCommandAssistFolder & "\CommandAssist2k3_DO_NOT_DELETE.exe"" /devenv70 /remove")
        End If

        If bHas71 Then
            stream.WriteLine("@echo * Removing 'CodeSMART 2007 for VS.NET' commandbars from Visual Studio 2003...")
            stream.WriteLine("@IF EXIST """ & sCommandAssistFolder & "\CommandAssist2k3_DO_NOT_DELETE.exe"" """ _
                        & sCommandAssistFolder & "\CommandAssist2k3_DO_NOT_DELETE.exe"" /devenv71 /remove")
        End If

        If bHas8 Then
            stream.WriteLine("@echo * Removing 'CodeSMART 2007 for VS.NET' commandbars from Visual Studio 2005...")
            stream.WriteLine("@IF EXIST """ & sCommandAssistFolder & "\CommandAssist2k5_DO_NOT_DELETE.exe"" """ _
                        & sCommandAssistFolder & "\CommandAssist2k5_DO_NOT_DELETE.exe"" /devenv80 /remove")
        End If

        If bHas9 Then
            stream.WriteLine("@echo * Removing 'CodeSMART 2007 for VS.NET' commandbars from Visual Studio 2008...")
            stream.WriteLine("@IF EXIST """ & sCommandAssistFolder & "\CommandAssist2k5_DO_NOT_DELETE.exe"" """ _
                        & sCommandAssistFolder & "\CommandAssist2k5_DO_NOT_DELETE.exe"" /devenv90 /remove")
        End If

        ' Runs the fixer from the install path read in the constructor, whether or not any markers
        ' were found.
        stream.WriteLine("@""" & sCsInstallPath & "\FixAddin.exe""")

        stream.WriteLine("")
        ' The batch deletes itself as its last command, so it runs at only one logon.
        stream.WriteLine("@del """ & sStartupFolder & "\Finalize_CodeSMART_Install_DO_NOT_DELETE.BAT""")
        stream.WriteLine("")
        stream.WriteLine("@echo * Finished. Thank you and enjoy using CodeSMART.")

        stream.Flush()
        stream.Close()

    End Sub

    ''' <summary>
    ''' If an install batch is still waiting in this profile's startup folder, it is deleted and no
    ''' uninstall batch is written.
    ''' </summary>
    Friend Sub WriteUninstallBatchToProfile(ByVal ProfilePath As String)
        Dim sStartupFolder As String = GetStartupFolderFromProfile(ProfilePath)

        If System.IO.File.Exists(sStartupFolder & "\Finalize_CodeSMART_Install_DO_NOT_DELETE.BAT") Then
            Try
                System.IO.File.Delete(sStartupFolder & "\Finalize_CodeSMART_Install_DO_NOT_DELETE.BAT")

            Catch
                ' Do nothing...
            End Try
            Return ' ********** EXIT *********
        End If

        Dim sCommandAssistFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles) _
                    & "\SyvoRix Shared\Account Uninstaller - CodeSMART 2009 for VS.NET"

        ' To find for which versions of VS.NET we need to remove the commandbars ...
        Dim sFiles() As String = Nothing
        ' Unlike the install writer, this checks the current release's folder for the same marker
        ' names.
        Dim sTest As String = GetApplicationDataFolderFromProfile(ProfilePath) & "\SyvoRix\CodeSMART 2009 for VS.NET"

        Try
            sFiles = System.IO.Directory.GetFiles(sTest)
        Catch
            ' Nothing...
        End Try

        Dim bHas7 As Boolean = False
        Dim bHas71 As Boolean = False
        Dim bHas8 As Boolean = False
        Dim bHas9 As Boolean = False
        If Not sFiles Is Nothing AndAlso sFiles.Length > 0 Then
            For i As Integer = sFiles.GetLowerBound(0) To sFiles.GetUpperBound(0)
                Dim s As String = sTest.ToLower & "\" & Path.GetFileName(sFiles(i)).ToLower ' GetFiles joins with "/" under Mono
                If s = sTest.ToLower & "\please_do_not_delete_7.00.txt" Then
                    bHas7 = True

                ElseIf s = sTest.ToLower & "\please_do_not_delete_7.10.txt" Then
                    bHas71 = True

                ElseIf s = sTest.ToLower & "\please_do_not_delete_8.0.txt" Then
                    bHas8 = True

                ElseIf s = sTest.ToLower & "\please_do_not_delete_9.0.txt" Then
                    bHas9 = True

                End If
            Next
        End If

        ' With no marker found, no batch is created, so profiles without any marker get nothing.
        If Not bHas7 AndAlso Not bHas71 AndAlso Not bHas8 AndAlso Not bHas9 Then
            ' ********** EXIT *********
            Return
        End If

        ' Create fresh/new batch file
        Dim stream As StreamWriter

        Try
            stream = System.IO.File.CreateText(sStartupFolder & "\Finalize_CodeSMART_Uninstall_DO_NOT_DELETE.BAT")
        Catch Ex As Exception
            Return
        End Try

        stream.WriteLine("@rem * PLEASE DO NOT DELETE THIS FILE. If curious, read on:")
        stream.WriteLine("@rem")
        stream.WriteLine("@echo * This file is used to finalize the 'CodeSMART 2009 for VS.NET' uninstall")
        stream.WriteLine("@echo * process on this user account. What it does is delete the toolbars and")
        stream.WriteLine("@echo * menus added by CodeSMART to all Visual Studio versions on this account")
        stream.WriteLine("@echo * and also unregister CodeSMART as an add-in (these tasks unfortunately")
        stream.WriteLine("@echo * could not be done from the administrative account the uninstall run on).")
        stream.WriteLine("@echo.")

        stream.WriteLine("@echo * While we could have done all steps in this batch file without showing")
        stream.WriteLine("@echo * you this, we considered it to be polite letting you know what is going")
        stream.WriteLine("@echo * to happen...")

        stream.WriteLine("@echo.")
        stream.WriteLine("@echo.")
        stream.WriteLine("@echo * * * * *   PLEASE ALLOW THIS TO CONTINUE  * * * * *")
        stream.WriteLine("@echo.")
        stream.WriteLine("@echo.")
        ' This pause waits for a key before any removal runs. The later pause, after echo off,
        ' keeps the window open until the self-delete.
        stream.WriteLine("@pause")
        stream.WriteLine("@echo.")
        stream.WriteLine("@echo * Thank you. We will proceed and let you know when it's done.")
        stream.WriteLine("@echo.")

        ' Each marker selects its tool and /devenv switch, as in the install batch, but the lines
        ' are written without an IF EXIST check.
        If bHas7 Or bHas71 Then
            If bHas7 Then
                stream.WriteLine("@""" & sCommandAssistFolder & "\CommandAssist2k3_DO_NOT_DELETE.exe"" /devenv70 /remove")
            End If
            If bHas71 Then
                stream.WriteLine("@""" & sCommandAssistFolder & "\CommandAssist2k3_DO_NOT_DELETE.exe"" /devenv71 /remove")
            End If
        End If

        If bHas8 Or bHas9 Then
            If bHas8 Then
                stream.WriteLine("@""" & sCommandAssistFolder & "\CommandAssist2k5_DO_NOT_DELETE.exe"" /devenv80 /remove")
            End If
            If bHas9 Then
                stream.WriteLine("@""" & sCommandAssistFolder & "\CommandAssist2k5_DO_NOT_DELETE.exe"" /devenv90 /remove")
            End If
        End If

        stream.WriteLine("@echo.")
        stream.WriteLine("@echo * Finished. Thank you again.")
        stream.WriteLine("@echo.")
        stream.WriteLine("@echo Press any key to close this window...")
        stream.WriteLine("@echo off")
        stream.WriteLine("@pause")
        stream.WriteLine("@del """ & sStartupFolder & "\Finalize_CodeSMART_Uninstall_DO_NOT_DELETE.BAT""")

        stream.Flush()
        stream.Close()
    End Sub

    ''' <summary>
    ''' Writes one uninstall batch per profile kept by ReadProfiles, so it must run after that call.
    ''' It exits when none were kept.
    ''' </summary>
    Friend Sub PerformUninstallTasks()
        If (m_sProfileImagePaths Is Nothing) Then Exit Sub

        For i2 As Integer = m_sProfileImagePaths.GetLowerBound(0) To m_sProfileImagePaths.GetUpperBound(0)
            WriteUninstallBatchToProfile(m_sProfileImagePaths(i2))
        Next
    End Sub

    ''' <summary>
    ''' Writes one install batch per profile kept by ReadProfiles. Each call still returns early if
    ''' the install path is empty.
    ''' </summary>
    Friend Sub PerformInstallTasks()
        If (m_sProfileImagePaths Is Nothing) Then Exit Sub

        For i2 As Integer = m_sProfileImagePaths.GetLowerBound(0) To m_sProfileImagePaths.GetUpperBound(0)
            WriteInstallBatchToProfile(m_sProfileImagePaths(i2))
        Next
    End Sub

End Class
