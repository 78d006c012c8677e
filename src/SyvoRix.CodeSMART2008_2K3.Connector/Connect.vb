' Hosts a Visual Studio add-in: Connect receives the IDE's load, startup, shutdown and unload
' callbacks and its command requests, and hands the real work to the nested CCsAddin, which builds
' and tears down settings, DAO databases, command bars, hooks and tool windows kept in shared g_
' globals. A normal load runs OnConnection, then OnStartupComplete, which calls
' ConnectionOrStartupComplete_FinalizeInit. An unload runs OnBeginShutdown, which saves and closes
' tool windows, then OnDisconnection, which releases hooks and calls StopEngine. Command-line runs
' set m_bAddinWasNotLoaded so the later lifecycle callbacks return at once, and the UI-setup pass
' has its own StartEngine_UISetup/StopEngine_UISetup pair. Option Strict Off lets values returned
' by GetSetting be assigned straight to Boolean, DateTime and AutoHides properties.
Option Strict Off
Option Explicit On

'File: Connect.vb - VS.NET Addin Integration

Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports SyvoRix.CodeSMART2008_2K3.Globals

''' <summary>
''' The ProgId is the prefix Visual Studio puts on this add-in's command names, which is why
''' QueryStatus, Exec and DeleteCS2k3NETCommands all match on "AxtCs2008_2K3.Connect.". Changing it
''' means existing commands no longer match that prefix. The fixed GUID keeps the COM class identity
''' the same across registrations.
''' </summary>
<GuidAttribute("21FF4BCC-E604-4D89-95E3-28F43A04B45F"), _
ProgId("AxtCs2008_2K3.Connect")> Public Class Connect
    Implements Extensibility.IDTExtensibility2
    Implements EnvDTE.IDTCommandTarget

    ''' <summary>
    ''' Declared WithEvents so oWindowEvents_WindowClosing and oWindowEvents_WindowActivated fire
    ''' only while this field holds an object. It is assigned in
    ''' ConnectionOrStartupComplete_FinalizeInit, and setting it to Nothing in OnDisconnection
    ''' detaches both handlers.
    ''' </summary>
    Private WithEvents m_oWindowEvents As GalbeVex2K3.CWindowHandler
    ''' <summary>
    ''' True from OnConnection until OnBeginShutdown finishes without an exception. OnDisconnection
    ''' reads it and runs OnBeginShutdown itself when that has not completed, so tool-window state
    ''' is still saved and the windows closed before the engine stops.
    ''' </summary>
    Private m_bShouldCallOnBeginShutdown As Boolean
    ''' <summary>
    ''' Set in OnConnection for command-line runs (/setup, /build, /rebuild, /clean, /deploy, /? and
    ''' embedding starts). While True, OnStartupComplete, OnAddInsUpdate, OnBeginShutdown and
    ''' OnDisconnection return immediately, so nothing that a normal load builds is finalized or
    ''' torn down.
    ''' </summary>
    Private m_bAddinWasNotLoaded As Boolean
    ''' <summary>
    ''' The one CCsAddin instance, created on the first OnConnection. The IDE callbacks forward
    ''' engine start and stop, tool-window save and restore, and command dispatch to it.
    ''' </summary>
    Private m_oCsAddin As CCsAddin

    Private Declare Function LoadLibrary Lib "kernel32" Alias "LoadLibraryA" (ByVal lpLibFileName As String) As Long
    Private Declare Function FreeLibrary Lib "kernel32" (ByVal hLibModule As Long) As Long

    Private Partial Class CCsAddin
        ' Main class that encapsulates the CodeSMART addin functionality
        Private WithEvents m_evtSol As EnvDTE.SolutionEvents
        ''' <summary>
        ''' WithEvents so tmrSplash_Elapsed runs when the timer fires. StopEngine sets this field to
        ''' Nothing first, which unhooks that handler before the objects it relies on are released.
        ''' A System.Timers.Timer raises Elapsed on a thread-pool thread, not on the IDE's UI
        ''' thread.
        ''' </summary>
        Private WithEvents tmrSplash As System.Timers.Timer
        Private m_oSuppGlobal_KeepLoaded As New SolvaRen.CSuppGlobal
        ''' <summary>
        ''' Owner of the add-in's command bars. StartEngine_UISetup or AddCommandbars create it,
        ''' HandleCommand dispatches through it, StopEngine saves toolbar positions through it and
        ''' RemoveCommandbars releases it. Callers check it for Nothing because creation can fail.
        ''' </summary>
        Private m_oMainCommandbar As AppCommandbars.MainCommandbar
        ''' <summary>
        ''' StopEngine writes the unload message through this status bar as its very last step and
        ''' then releases it.
        ''' </summary>
        Private m_IdeStatusBar As SyvoRix.Utility.IdeStatusBar
        Dim lLibTestDLL As Long
        ''' <summary>
        ''' shlwapi's PathIsNetworkPathA returns nonzero for UNC and mapped network-drive paths.
        ''' InsurePhysicalFileExists uses it to skip the database open test on such paths.
        ''' </summary>
        Private Declare Function PathIsNetworkPath Lib "shlwapi" Alias "PathIsNetworkPathA" (ByVal pszPath As String) As Integer
        ' Our complex initializer chain, performed when the add-in is loaded
        Public Sub StartEngine_CommandLine()

            ' The clipboard is saved before any initialization and restored in Finally. Whatever
            ' the engine objects do to it, the user's clipboard content comes back, even when a
            ' step throws.
            Try
                Utils.SaveRestoreClipboard(Utils.SaveRestoreClipboardOperation.Save)

                ' The settings objects must exist before InitAppPath, which reads and writes
                ' Settings\AppPath through g_oAppSettings_HKCU.
                InitAppSettingsObjects()
                InitAppPath()

                ' InitDataObjects creates g_oWorkspace. It has to precede
                ' InsurePhysicalFilesExist, whose checks open database files through that
                ' workspace via DatabaseOpensOkay.
                InitDataObjects()

                InsurePhysicalFilesExist()
                ' Runs before the engine objects so that later spelling code finds a writable
                ' dictionary location stored in the settings.
                InsureCustomDicLocationIsValid()

                ' DbServer and CodeAutomation reference each other. The automation object receives
                ' the server in its constructor, and SetCaObject then hands the automation object
                ' back to the server. The server must therefore be created first, and the
                ' back-link set after.
                g_oDbServer = New Globals.DbServer()
                g_oCA = New Globals.CodeAutomation(g_dteMain, g_oAppSettings_HKCU, g_oDbServer, g_oWorkspace)
                g_oDbServer.SetCaObject(g_oCA)

                ' The XML comments inserter is built last because it takes g_oDbServer and the
                ' settings objects set up above.
                g_oXmlCommentsInserter = New XmlComments.XmlCommentsInserter(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, Nothing, True, g_oCmdSpy)
            Catch oExc As Exception
                ' A failure skips the remaining steps. Globals created up to that point stay
                ' assigned, and StopEngine later checks each of them for Nothing before shutting
                ' it down.
                Utils.ExceptionMessage("Exception while initializing the main CodeSMART engine.", oExc)
            Finally
                Utils.SaveRestoreClipboard(Utils.SaveRestoreClipboardOperation.Restore)
            End Try

        End Sub

        ' Our complex cleanup chain, performed when the add-in is unloaded
        Public Sub StopEngine()
            ' Clearing the WithEvents timer field unhooks tmrSplash_Elapsed, so an update check
            ' cannot start while the objects below are being released.
            tmrSplash = Nothing

            Try
                ' Errors from stopping the face copier are ignored so the rest of the shutdown
                ' always runs.
                CbrButtonInitializer.CommandbarFaceCopierEngine_ForceFullStop()
            Catch
            End Try
            If Not (g_oAppSettings_HKCU Is Nothing) Then
                g_oAppSettings_HKCU.SaveSetting("Settings", "LastOutputPanePos", g_oAppSettings_HKLM.LastApiError)
            End If
            Try
                ' Each component follows the same pattern: Shutdown runs inside its own Try so one
                ' failure does not abort the rest, and the global is cleared in Finally so the
                ' reference is dropped even if Shutdown throws.
                If Not g_oCmdSpy Is Nothing Then g_oCmdSpy.Shutdown()
            Catch
            Finally
                g_oCmdSpy = Nothing
            End Try
            ' Clearing the WithEvents field detaches the solution BeforeClosing, Opened and
            ' ProjectRemoved handlers, so ClearToolwindowInformation is not called on tool windows
            ' that are about to be destroyed.
            m_evtSol = Nothing
            Try
                If Not g_oTextSuggest Is Nothing Then g_oTextSuggest.Shutdown()
            Catch
            Finally
                g_oTextSuggest = Nothing
            End Try
            ' Auto-brackets and auto-text get no shutdown call here; their references are only
            ' released.
            g_oAutoBrackets = Nothing
            g_oAutoText = Nothing
            Try
                If Not g_WindowHandler Is Nothing Then g_WindowHandler.Shutdown()
            Catch
            Finally
                g_WindowHandler = Nothing
            End Try
            Try
                If Not g_oAutoSave Is Nothing Then g_oAutoSave.FullStop()
            Catch
            Finally
                g_oAutoSave = Nothing
            End Try
            Try
                If Not g_oAutoBackup Is Nothing Then g_oAutoBackup.FullStop()
            Catch
            Finally
                g_oAutoBackup = Nothing
            End Try
            Try
                If Not g_oDifferences Is Nothing Then g_oDifferences.Shutdown()
            Catch
            Finally
                g_oDifferences = Nothing
            End Try
            Try
                If Not g_oOfflineUpdate Is Nothing Then g_oOfflineUpdate.FullStop()
            Catch
            Finally
                g_oOfflineUpdate = Nothing
            End Try
            Try
                If Not g_oXmlCommentsInserter Is Nothing Then g_oXmlCommentsInserter.Shutdown()
            Catch
            Finally
                g_oXmlCommentsInserter = Nothing
            End Try
            Try
                ' Toolbar positions are saved before RemoveCommandbars runs, because
                ' RemoveCommandbars shuts the command bar down and sets m_oMainCommandbar to
                ' Nothing.
                If m_oMainCommandbar Is Nothing = False Then m_oMainCommandbar.SaveAllToolbarsPosition()
            Catch
            End Try

            Try
                ' The keyboard hook is removed before the command bars and tool windows are
                ' destroyed.
                Connector.KeyboardHook.KeyboardHook.RemoveKeyboardHook()
            Catch
            End Try

            Try
                RemoveCommandbars()
            Catch
            End Try

            Try
                ' DestroyToolWindows shuts down each tool-window object and clears its global. It
                ' runs before g_oCodeWindowHook is shut down, and PreviewXML was constructed with
                ' that hook.
                DestroyToolWindows()
            Catch
            End Try
            Try
                If Not g_oCodeWindowHook Is Nothing Then g_oCodeWindowHook.Shutdown()
            Catch
            Finally
                g_oCodeWindowHook = Nothing
            End Try
            Try
                ' The tool-window manager goes after the individual windows. ToolWindowsRestore
                ' had used it to size them.
                If Not g_oToolWindows Is Nothing Then g_oToolWindows.Shutdown()
            Catch
            Finally
                g_oToolWindows = Nothing
            End Try

            Try
                ' The status-bar message is written just before the status bar reference is
                ' released.
                If Not m_IdeStatusBar Is Nothing Then m_IdeStatusBar.SetText("SyvoRix CodeSMART 2009 for VS.NET was successfully unloaded.")
            Catch
            Finally
                m_IdeStatusBar = Nothing
            End Try

        End Sub

        ''' <summary>
        ''' Runs for the IDE's one-time UI-setup connection. It removes stale commands, loads
        ''' settings and keyboard shortcuts, and builds the command bar and its button faces. No
        ''' databases, hooks or tool windows are created on this path. The clipboard is saved and
        ''' restored around the work, as in StartEngine_CommandLine.
        ''' </summary>
        Public Sub StartEngine_UISetup()

            Try
                ' DeleteOlderCommands needs only g_dteMain, so it runs first, before the clipboard
                ' is saved.
                DeleteOlderCommands()

                Utils.SaveRestoreClipboard(Utils.SaveRestoreClipboardOperation.Save)

                InitAppSettingsObjects()

                ' The DTE information is written as soon as the settings objects exist, ahead of
                ' path resolution and command bar creation.
                SaveDTEInfoInRegistry()

                InitAppPath()

                ' The face copier is initialized before the command bar is built, and
                ' CommandbarFaceCopierEngine_Process runs only after UISetup(True). Keep any new
                ' button creation inside that bracket.
                CbrButtonInitializer.CommandbarFaceCopierEngine_Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU)
                ' Shortcuts are loaded before the command bar is built.
                g_oKeybShortcuts = New Globals.KeyboardShortcuts(g_dteMain, g_addinMain, g_oAppSettings_HKCU)
                g_oKeybShortcuts.LoadShortcuts()
                m_oMainCommandbar = New AppCommandbars.MainCommandbar
                m_oMainCommandbar.UISetup(True)

                CbrButtonInitializer.CommandbarFaceCopierEngine_Process()

            Catch oExc As Exception
                Utils.ExceptionMessage("Exception while initializing the main CodeSMART engine.", oExc)
            Finally
                Utils.SaveRestoreClipboard(Utils.SaveRestoreClipboardOperation.Restore)
            End Try

        End Sub

        ''' <summary>
        ''' Undoes StartEngine_UISetup. It stops the face copier, removes the command bar, and
        ''' releases the shortcut and settings objects. The setting is saved before both settings
        ''' globals are cleared, because SaveSetting needs them.
        ''' </summary>
        Public Sub StopEngine_UISetup()
            Try
                CbrButtonInitializer.CommandbarFaceCopierEngine_ForceFullStop()
            Catch
            End Try
            RemoveCommandbars()
            g_oKeybShortcuts = Nothing
            g_oAppSettings_HKCU.SaveSetting("Settings", "LastOutputPanePos", g_oAppSettings_HKLM.LastApiError)
            g_oAppSettings_HKCU = Nothing
            g_oAppSettings_HKLM = Nothing
        End Sub

        ''' <summary>
        ''' Deletes every IDE command whose name starts with "AxtCsG2Connector.Connect." or
        ''' "AxtCsConnector.Connect.". Commands under the current "AxtCs2008_2K3.Connect." prefix
        ''' are left alone.
        ''' </summary>
        Private Sub DeleteOlderCommands()

            'the only purpose of this is to clean commands dynamically deleted
            'by the user from VS.NET
            On Error Resume Next
            ' Because of On Error Resume Next above, a command whose Name or Delete call fails is
            ' skipped and the work carries on with the next one.
            Dim Cmd As EnvDTE.Command
            Dim oCmdEnum As Collections.IEnumerator
            Dim oStale As New Collections.ArrayList

            ' Matches are collected first and deleted afterwards. This way the Commands collection
            ' is not changed while its enumerator is still walking it.
            oCmdEnum = g_dteMain.Commands.GetEnumerator()
            While oCmdEnum.MoveNext()
                Cmd = oCmdEnum.Current
                If (Cmd.Name.StartsWith("AxtCsG2Connector.Connect.") = True) Or (Cmd.Name.StartsWith("AxtCsConnector.Connect.") = True) Then
                    oStale.Add(Cmd)
                End If
            End While
            For Each Cmd In oStale
                Cmd.Delete()
            Next
            ' The enumerator obtained from the Commands collection is disposed when it supports
            ' IDisposable.
            If TypeOf oCmdEnum Is IDisposable Then
                DirectCast(oCmdEnum, IDisposable).Dispose()
            End If

        End Sub

        ''' <summary>
        ''' Checks the offline database folder first, then the Personal and Team database path
        ''' settings. The Team call passes True so that, if a database has to be generated, it is a
        ''' team database.
        ''' </summary>
        Private Sub InsurePhysicalFilesExist()

            InsureOfflineIsValid()
            InsurePhysicalFileExists("Personal", "pdat.dtd")
            InsurePhysicalFileExists("Team", "tdat.dtd", True)

        End Sub
        ''' <summary>
        ''' Scans the Languages table of the personal database (bTeam False) or the team database.
        ''' It appends rows for Visual C++, HTML, XML and SQL when no row with that name exists.
        ''' Names are compared trimmed and lower-cased, so " Html " counts as HTML. Rows added to
        ''' the team table also get SupportsEH 0 and a LangType from 3 to 6. Returns at once when
        ''' the database server cannot open its databases.
        ''' </summary>
        Private Sub MakeSureDatabaseHasAllLanguages(ByVal bTeam As Boolean)

            Dim oRs As DAO.Recordset
            Dim sTemp As String = ""
            Dim bVCPPExists As Boolean = False
            Dim bVJExists As Boolean = False
            Dim bHtmlExists As Boolean = False
            Dim bSQLExists As Boolean = False
            Dim bXMLExists As Boolean = False
            Dim bCSSExists As Boolean = False

            If g_oDbServer.InsureDbOpened() = False Then Return

            If bTeam = False Then
                oRs = g_oDbServer.gDbCode.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenDynaset)
            Else
                oRs = g_oDbServer.gDbTeam.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenDynaset)
            End If
            If oRs Is Nothing = False Then
                With oRs
                    ' Rows with a null Name are skipped. When the loop ends the recordset is at
                    ' EOF, and each AddNew below is preceded by MoveFirst and MoveLast.
                    While .EOF = False
                        If IsDBNull(.Fields("Name").Value) = False Then
                            sTemp = .Fields("Name").Value
                            If sTemp.Trim().ToLower.Equals("visual c++") Then
                                bVCPPExists = True
                            ElseIf sTemp.Trim().ToLower.Equals("html") Then
                                bHtmlExists = True
                            ElseIf sTemp.Trim().ToLower.Equals("xml") Then
                                bXMLExists = True
                            ElseIf sTemp.Trim().ToLower.Equals("sql") Then
                                bSQLExists = True
                            ElseIf sTemp.Trim().ToLower.Equals("css") Then
                                bCSSExists = True
                            ElseIf sTemp.Trim().ToLower.Equals("visual j#") Then
                                bVJExists = True
                            End If
                        End If
                        .MoveNext()
                    End While
                    If bVCPPExists = False Then
                        ' Once this line runs, On Error Resume Next stays in force for the rest of
                        ' the method. A failing field write or Update then moves on to the next
                        ' statement instead of raising.
                        On Error Resume Next
                        .MoveFirst()
                        .MoveLast()
                        .AddNew()
                        .Fields("Name").Value = "Visual C++"
                        If bTeam = True Then
                            .Fields("SupportsEH").Value = 0
                            .Fields("LangType").Value = 3
                        End If
                        .Update()
                    End If

                    If bHtmlExists = False Then
                        On Error Resume Next
                        .MoveFirst()
                        .MoveLast()
                        .AddNew()
                        .Fields("Name").Value = "HTML"
                        If bTeam = True Then
                            .Fields("SupportsEH").Value = 0
                            .Fields("LangType").Value = 4
                        End If
                        .Update()
                    End If

                    If bXMLExists = False Then
                        On Error Resume Next
                        .MoveFirst()
                        .MoveLast()
                        .AddNew()
                        .Fields("Name").Value = "XML"
                        If bTeam = True Then
                            .Fields("SupportsEH").Value = 0
                            .Fields("LangType").Value = 5
                        End If
                        .Update()
                    End If

                    If bSQLExists = False Then
                        On Error Resume Next
                        .MoveFirst()
                        .MoveLast()
                        .AddNew()
                        .Fields("Name").Value = "SQL"
                        If bTeam = True Then
                            .Fields("SupportsEH").Value = 0
                            .Fields("LangType").Value = 6
                        End If
                        .Update()
                    End If

                End With

                oRs.Close()
                oRs = Nothing

            End If
        End Sub

        ''' <summary>
        ''' Tests whether the custom dictionary file can be opened for writing in the configured
        ''' folder (default AppDataFolder &amp; "Proof\"); File.OpenWrite creates the file if it is
        ''' absent. On any failure, CustomDicPath is reset to the default folder unless it already
        ''' points there, compared case-insensitively. Example: a setting of "X:\Dic" becomes
        ''' "X:\Dic\", and "X:\Dic\custom.dic" is tried.
        ''' </summary>
        Private Sub InsureCustomDicLocationIsValid()

            Dim oStrmWriter As IO.FileStream
            Dim sCustomDicPath As String = ""
            Dim sCustomDicFile As String = ""
            Dim sDefaultPath As String = ""
            Dim oSuppGlobal As New SolvaRen.CSuppGlobal
            sDefaultPath = oSuppGlobal.AppDataFolder & "Proof\"
            sCustomDicPath = g_oAppSettings_HKCU.GetSetting("Spelling", "CustomDicPath", sDefaultPath)
            If sCustomDicPath.EndsWith("\") = False Then sCustomDicPath = sCustomDicPath & "\"
            sCustomDicFile = g_oAppSettings_HKCU.GetSetting("Spelling", "CustomDicFile", "custom.dic")
            Try
                oStrmWriter = IO.File.OpenWrite(sCustomDicPath & sCustomDicFile)
                oStrmWriter.Close()
            Catch oExc As Exception
                If sDefaultPath.ToLower.Equals(sCustomDicPath.ToLower) = False Then
                    g_oAppSettings_HKCU.SaveSetting("Spelling", "CustomDicPath", sDefaultPath)
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Makes sure the folder named by OfflineDBPath exists and holds usable Personal.mdb and
        ''' Team.mdb files. When a configured path fails, it falls back to MyCsDocsFolder &amp;
        ''' "Databases\Offline\". An empty setting is replaced by the default at once. A failure
        ''' that leaves no usable folder is shown in a message box and ends the method; a failure to
        ''' generate a database from its DTD is only logged.
        ''' </summary>
        Private Sub InsureOfflineIsValid()

            Dim sDefaultPath As String = ""
            Dim oSuppGlobal As New SolvaRen.CSuppGlobal
            sDefaultPath = oSuppGlobal.MyCsDocsFolder & "Databases\Offline\"

            oSuppGlobal = Nothing
            Dim sCurrentPath As String = ""
            Dim bWasChanged As Boolean
            sCurrentPath = g_oAppSettings_HKCU.GetSetting("Databases\Offline", "OfflineDBPath", "")
            If sCurrentPath.Length = 0 Then
                g_oAppSettings_HKCU.SaveSetting("Databases\Offline", "OfflineDBPath", sDefaultPath)
                sCurrentPath = sDefaultPath
            Else
                If sCurrentPath.EndsWith("\") = False Then sCurrentPath = sCurrentPath & "\"
                ' bWasChanged is True only for a non-empty setting that still differs from the
                ' default once the trailing backslash is added. For an empty setting it stays
                ' False, so a folder-creation failure there is reported instead of retried
                ' elsewhere.
                bWasChanged = (sCurrentPath.ToLower <> sDefaultPath.ToLower)
            End If

            If IO.Directory.Exists(sCurrentPath) = False Then
                Try
                    IO.Directory.CreateDirectory(sCurrentPath)
                Catch oExc As Exception
                    If bWasChanged = True Then
                        'check if only user changed...
                        Dim sAutoChanged As String = ""
                        sAutoChanged = g_oAppSettings_HKCU.GetSetting("Databases\Offline", "OfflineDatabaseSetByUser", "")
                        ' OfflineDatabaseSetByUser set to "Yes" marks a path the user chose. That
                        ' path is kept and the error shown. Any other value lets the code switch
                        ' the setting to the default folder without asking and try to create that
                        ' folder instead.
                        If sAutoChanged.Equals("Yes") = True Then
                            MsgBox("Could not create offline databases location. Tried and failed creating folder: '" & sCurrentPath & "'" & vbCrLf & vbCrLf & "Error message: " & oExc.Message, MsgBoxStyle.Critical, "CodeSMART")
                            Return
                        Else
                            g_oAppSettings_HKCU.SaveSetting("Databases\Offline", "OfflineDBPath", sDefaultPath)
                            sCurrentPath = sDefaultPath
                            If IO.Directory.Exists(sCurrentPath) = False Then
                                Try
                                    IO.Directory.CreateDirectory(sCurrentPath)
                                Catch oExc1 As Exception
                                    MsgBox("Could not create offline databases default location. Tried and failed creating folder: '" & sCurrentPath & "'" & vbCrLf & vbCrLf & "Error message: " & oExc1.Message, MsgBoxStyle.Critical, "CodeSMART")
                                    Return
                                End Try
                            End If
                        End If
                    Else
                        MsgBox("Could not create offline databases default location. Tried and failed creating folder: '" & sCurrentPath & "'" & vbCrLf & vbCrLf & "Error message: " & oExc.Message, MsgBoxStyle.Critical, "CodeSMART")
                        Return
                    End If
                End Try
            End If
            ' If Personal.mdb exists but cannot be opened through g_oWorkspace, a custom path
            ' falls back to the default folder, and a database is generated there only if none
            ' exists yet. When the path already is the default, the failing file is left as it is.
            If IO.File.Exists(sCurrentPath & "Personal.mdb") = True Then
                'we got a valid database file...try to open it
                If DatabaseOpensOkay(sCurrentPath & "Personal.mdb") = False Then
                    If sCurrentPath.ToLower.Equals(sDefaultPath.ToLower) = False Then
                        g_oAppSettings_HKCU.SaveSetting("Databases\Offline", "OfflineDBPath", sDefaultPath)
                        sCurrentPath = sDefaultPath
                        If IO.Directory.Exists(sCurrentPath) = False Then
                            Try
                                'create it!
                                IO.Directory.CreateDirectory(sCurrentPath)
                            Catch oExc As Exception
                                MsgBox("Could not create offline databases default location. Tried and failed creating folder: '" & sCurrentPath & "'" & vbCrLf & vbCrLf & "Error message: " & oExc.Message, MsgBoxStyle.Critical, "CodeSMART")
                                Return
                            End Try
                        End If
                        If IO.File.Exists(sCurrentPath & "Personal.mdb") = False Then
                            'create it!
                            If Utils.CreateDatabaseFromDtd(False, g_sAppPath, sCurrentPath) = False Then
                                Utils.LogOnly("Could not create default offline database at default location (1).")
                            End If
                        End If
                    End If
                End If
            Else
                'db file not there...create it...
                If Utils.CreateDatabaseFromDtd(False, g_sAppPath, sCurrentPath) = False Then
                    If sCurrentPath.ToLower.Equals(sDefaultPath.ToLower) = False Then
                        g_oAppSettings_HKCU.SaveSetting("Databases\Offline", "OfflineDBPath", sDefaultPath)
                        sCurrentPath = sDefaultPath
                        If IO.Directory.Exists(sCurrentPath) = False Then
                            Try
                                'create it!
                                IO.Directory.CreateDirectory(sCurrentPath)
                            Catch oExc As Exception
                                MsgBox("Could not create offline databases default location. Tried and failed creating folder: '" & sCurrentPath & "'" & vbCrLf & vbCrLf & "Error message: " & oExc.Message, MsgBoxStyle.Critical, "CodeSMART")
                                Return
                            End Try
                        End If
                        If IO.File.Exists(sCurrentPath & "Personal.mdb") = False Then
                            'create it!
                            If Utils.CreateDatabaseFromDtd(False, g_sAppPath, sCurrentPath) = False Then
                                Utils.LogOnly("Could not create default offline database at default location (2).")
                            End If
                        End If
                    End If
                End If
            End If
            'double check we got a team offline...
            If IO.File.Exists(sCurrentPath & "Team.mdb") = False Then
                'db file not there...create it...
                If Utils.CreateDatabaseFromDtd(True, g_sAppPath, sCurrentPath) = False Then
                    ' Team.mdb is checked in whichever folder sCurrentPath finally points to,
                    ' custom or default, and is generated from the team DTD when it is missing.
                    Utils.LogOnly("Could not create default offline team database.")
                End If
            End If

        End Sub

        ''' <summary>
        ''' Validates one database path setting named by sWhichOne. For "Personal" it reads
        ''' PersonalDbPath, PersonalDbPathSetByUser and PersonalDbPathAlreadyVerified. An empty path
        ''' makes it generate a database in MyCsDocsFolder &amp; "Databases\" and save that path
        ''' together with the verified flag. A path equal to the default, or a custom path with
        ''' either flag set, is left unchecked.
        ''' </summary>
        Private Sub InsurePhysicalFileExists(ByVal sWhichOne As String, ByVal sDtdFile As String, Optional ByVal bIsTeamDb As Boolean = False)

            Dim sCurrentPath As String = ""
            Dim sDefaultPath As String = ""
            Dim sUserVal As String = ""
            Dim sVerified As String = ""
            sCurrentPath = g_oAppSettings_HKCU.GetSetting("Databases", sWhichOne & "DbPath", "")
            Dim oSuppGlobal As New SolvaRen.CSuppGlobal
            sDefaultPath = oSuppGlobal.MyCsDocsFolder & "Databases\"
            oSuppGlobal = Nothing
            If sCurrentPath.Length > 0 Then
                If sCurrentPath.ToLower.Equals(sDefaultPath.ToLower) = False Then
                    'changed since, so user could have changed it...check
                    sUserVal = ""
                    sUserVal = g_oAppSettings_HKCU.GetSetting("Databases", sWhichOne & "DbPathSetByUser", "")
                    sVerified = ""
                    sVerified = g_oAppSettings_HKCU.GetSetting("Databases", sWhichOne & "DbPathAlreadyVerified", "")
                    ' A custom path is tested at most until it is marked verified. A network path
                    ' is marked verified without being opened. A path whose file opens is marked
                    ' verified. A failing path is replaced by the default folder only when
                    ' generating the database there succeeds; if generation fails, nothing is
                    ' saved and the test repeats on the next load.
                    If sUserVal.Length = 0 And sVerified.Length = 0 Then

                        'check if this is a network path and avoid this test from that user
                        If PathIsNetworkPath(sCurrentPath) Then
                            g_oAppSettings_HKCU.SaveSetting("Databases", sWhichOne & "DbPathAlreadyVerified", "Done")
                            Return
                        End If

                        ' The file tested is the path plus sWhichOne plus ".mdb"; for example
                        ' "X:\Db\" with "Team" gives "X:\Db\Team.mdb".
                        If DatabaseOpensOkay(sCurrentPath & sWhichOne & ".mdb") Then
                            g_oAppSettings_HKCU.SaveSetting("Databases", sWhichOne & "DbPathAlreadyVerified", "Done")
                            Return
                        End If

                        'if we get here, it didn't work!
                        If Utils.CreateDatabaseFromDtd(bIsTeamDb, g_sAppPath, sDefaultPath) Then
                            g_oAppSettings_HKCU.SaveSetting("Databases", sWhichOne & "DbPath", sDefaultPath)
                            g_oAppSettings_HKCU.SaveSetting("Databases", sWhichOne & "DbPathAlreadyVerified", "Done")
                        End If
                        Return
                    End If
                End If
            Else
                If Utils.CreateDatabaseFromDtd(bIsTeamDb, g_sAppPath, sDefaultPath) Then
                    g_oAppSettings_HKCU.SaveSetting("Databases", sWhichOne & "DbPath", sDefaultPath)
                    g_oAppSettings_HKCU.SaveSetting("Databases", sWhichOne & "DbPathAlreadyVerified", "Done")
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns True when the file opens through the shared g_oWorkspace, and any exception
        ''' counts as False. The database is closed in Finally either way, so the check leaves
        ''' nothing open. g_oWorkspace must already have been set by InitDataObjects.
        ''' </summary>
        Public Function DatabaseOpensOkay(ByVal sDatabase As String) As Boolean

            Dim oDb As DAO.Database = Nothing
            DatabaseOpensOkay = False
            Try
                oDb = g_oWorkspace.OpenDatabase(sDatabase)
                If oDb Is Nothing = False Then
                    DatabaseOpensOkay = True
                End If
            Catch
            Finally
                If oDb Is Nothing = False Then
                    oDb.Close()
                End If
            End Try

        End Function

        Public Sub ToolWindowsRestore()

            ' Reopens each tool window at IDE start only when two settings are both nonzero: its
            ' flag under Settings\ToolWindowsRestore and its Show flag under Settings\ToolWindows,
            ' which ToolWindowsSave wrote. Each window has its own inner Try so one failure does
            ' not stop the rest. The outer Try catches failures while reading settings.
            Try
                ' Restore toolwindows that should be active when the IDE is started
                If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindowsRestore", "CodeLibraryExplorer", 0)) = True Then
                    If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "ShowCodeLibrary", 0)) = True Then
                        Try
                            g_oCodeManagers.ShowCodeLibraryExplorer()
                            ' AutoHides takes the stored value directly. ToolWindowsSave writes it
                            ' as 1 or 0, and Option Strict Off converts it.
                            g_oCodeLibrary.AutoHides = g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "AutoHidesCodeLibrary", 0)
                            g_oToolWindows.AdjustSizeIfNull(g_oCodeLibrary.Window)
                        Catch oExc As Exception
                        End Try
                    End If
                End If

                If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindowsRestore", "SpellingChecker", 0)) = True Then
                    If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "ShowSpellingChecker", 0)) = True Then
                        Try
                            g_oSpChecker.ShowResults(True)
                            g_oSpChecker.AutoHides = g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "AutoHidesSpellingChecker", 0)
                            g_oToolWindows.AdjustSizeIfNull(g_oSpChecker.Window)
                        Catch oExc As Exception
                        End Try
                    End If
                End If

                If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindowsRestore", "ReviewString", 0)) = True Then
                    If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "ShowRevStr", 0)) = True Then
                        Try
                            g_oRevStr.ShowResults(True)
                            g_oRevStr.AutoHides = g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "AutoHidesRevStr", 0)
                            g_oToolWindows.AdjustSizeIfNull(g_oRevStr.Window)
                        Catch oExc As Exception
                        End Try
                    End If
                End If

                If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindowsRestore", "FindBookmarks", 0)) = True Then
                    If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "ShowBmk", 0)) = True Then
                        Try
                            g_oBmk.ShowResults(True)
                            g_oBmk.AutoHides = g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "AutoHidesBmk", 0)
                            g_oToolWindows.AdjustSizeIfNull(g_oBmk.Window)
                        Catch oExc As Exception
                        End Try
                    End If
                End If

                If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindowsRestore", "CodeFlowExplorer", 0)) = True Then
                    If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "ShowCodeFlow", 0)) = True Then
                        Try
                            g_oCodeFlow.ShowWindow()
                            g_oCodeFlow.AutoHides = g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "AutoHidesCodeFlow", 0)
                            g_oToolWindows.AdjustSizeIfNull(g_oCodeFlow.Window)
                        Catch oExc As Exception
                        End Try
                    End If
                End If

                If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindowsRestore", "DesignerExplorer", 0)) = True Then
                    If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "ShowControlsTree", 0)) = True Then
                        Try
                            ' The designer explorer is the only window here checked for Nothing.
                            ' For the others, a Nothing global raises inside the inner Try and
                            ' that window is simply skipped.
                            If Not g_oDesignerExplorer Is Nothing Then
                                g_oDesignerExplorer.ShowWindow()
                                g_oDesignerExplorer.AutoHides = g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "AutoHidesControlsTree", 0)
                                g_oToolWindows.AdjustSizeIfNull(g_oDesignerExplorer.Window)
                            End If
                        Catch oExc As Exception
                        End Try
                    End If
                End If

                If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindowsRestore", "FindReferences", 0)) = True Then
                    If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "ShowFindRefs", 0)) = True Then
                        Try
                            g_oXRefs.ShowResults(True)
                            g_oXRefs.AutoHides = g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "AutoHidesFindRefs", 0)
                            g_oToolWindows.AdjustSizeIfNull(g_oXRefs.Window)
                        Catch oExc As Exception
                        End Try
                    End If
                End If

                If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindowsRestore", "Find&Replace1", 0)) = True Then
                    If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "ShowExtFind1", 0)) = True Then
                        Try
                            ' The extended find has two separate windows. Index 1 or 2 selects
                            ' which one is shown and auto-hidden, and Window1 or Window2 which one
                            ' is sized.
                            g_oExtFind.ShowResults(1, True)
                            g_oExtFind.AutoHides(1) = g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "AutoHidesExtFind1", 0)
                            g_oToolWindows.AdjustSizeIfNull(g_oExtFind.Window1)
                        Catch oExc As Exception
                        End Try
                    End If
                End If

                If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindowsRestore", "Find&Replace2", 0)) = True Then
                    If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "ShowExtFind2", 0)) = True Then
                        Try
                            g_oExtFind.ShowResults(2, True)
                            g_oExtFind.AutoHides(2) = g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "AutoHidesExtFind2", 0)
                            g_oToolWindows.AdjustSizeIfNull(g_oExtFind.Window2)
                        Catch oExc As Exception
                        End Try
                    End If
                End If

                If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindowsRestore", "XMLAnalyzer", 0)) = True Then
                    If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "ShowXMLAnalyzer", 0)) = True Then
                        Try
                            g_oXMLAnalyzer.ShowResults(True)
                            g_oXMLAnalyzer.AutoHides = g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "AutoHidesXMLAnalyzer", 0)
                            g_oToolWindows.AdjustSizeIfNull(g_oXMLAnalyzer.Window)
                        Catch oExc As Exception
                        End Try
                    End If
                End If

                If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindowsRestore", "DesignerAnalyzer", 0)) = True Then
                    If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "ShowDesignerAnalyzer", 0)) = True Then
                        Try
                            g_oDesignerAnalyzer.ShowResults(True)
                            g_oDesignerAnalyzer.AutoHides = g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "AutoHidesDesignerAnalyzer", 0)
                            g_oToolWindows.AdjustSizeIfNull(g_oDesignerAnalyzer.Window)
                        Catch oExc As Exception
                        End Try
                    End If
                End If

                If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindowsRestore", "CodeAnalyzer", 0)) = True Then
                    If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "ShowCodeAnalyzer", 0)) = True Then
                        Try
                            g_oCodeAnalyzer.ShowResults(True)
                            g_oCodeAnalyzer.AutoHides = g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "AutoHidesCodeAnalyzer", 0)
                            g_oToolWindows.AdjustSizeIfNull(g_oCodeAnalyzer.Window)
                        Catch oExc As Exception
                        End Try
                    End If
                End If

                If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindowsRestore", "XMLPreview", 0)) = True Then
                    If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "ShowPreviewXML", 0)) = True Then
                        Try
                            g_oPreviewXML.ShowResults()
                            g_oPreviewXML.AutoHides = g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "AutoHidesPreviewXML", 0)
                            g_oToolWindows.AdjustSizeIfNull(g_oPreviewXML.Window)
                        Catch oExc As Exception
                        End Try
                    End If
                End If

                ' Unlike the other windows, the CodeExplorer restore flag defaults to 1. The
                ' solution explorer therefore comes back whenever its Show flag was saved as 1,
                ' even if no restore flag was ever written.
                If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindowsRestore", "CodeExplorer", 1)) = True Then
                    If CBool(g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "ShowSolutionExplorer", 0)) = True Then
                        Try
                            g_oSolExp.Show()
                            g_oSolExp.AutoHides = g_oAppSettings_HKCU.GetSetting("Settings\ToolWindows", "AutoHidesSolutionExplorer", 0)
                            g_oToolWindows.AdjustSizeIfNull(g_oSolExp.Window)
                        Catch oExc As Exception
                        End Try
                    End If
                End If
            Catch oExc As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Writes each created tool window's visibility and auto-hide state as 1 or 0 under
        ''' Settings\ToolWindows, using the key names ToolWindowsRestore reads. A window whose
        ''' object is Nothing or not created keeps its previously saved values. OnBeginShutdown
        ''' calls this before closing the windows, while IsVisible still reflects what the user saw.
        ''' </summary>
        Public Sub ToolWindowsSave()

            If g_oAppSettings_HKCU Is Nothing Then Return

            With g_oAppSettings_HKCU
                If Not g_oSolExp Is Nothing Then
                    If g_oSolExp.IsCreated = True Then
                        .SaveSetting("Settings\ToolWindows", "ShowSolutionExplorer", IIf(g_oSolExp.IsVisible, 1, 0))
                        .SaveSetting("Settings\ToolWindows", "AutoHidesSolutionExplorer", IIf(g_oSolExp.AutoHides, 1, 0))
                    End If
                End If
                If Not g_oExtFind Is Nothing Then
                    If g_oExtFind.IsCreated = True Then
                        ' Both extended find windows are saved whenever the shared object is
                        ' created, each under its own numbered key.
                        .SaveSetting("Settings\ToolWindows", "ShowExtFind1", IIf(g_oExtFind.IsVisible(1), 1, 0))
                        .SaveSetting("Settings\ToolWindows", "AutoHidesExtFind1", IIf(g_oExtFind.AutoHides(1), 1, 0))
                        .SaveSetting("Settings\ToolWindows", "ShowExtFind2", IIf(g_oExtFind.IsVisible(2), 1, 0))
                        .SaveSetting("Settings\ToolWindows", "AutoHidesExtFind2", IIf(g_oExtFind.AutoHides(2), 1, 0))
                    End If
                End If
                If Not g_oXRefs Is Nothing Then
                    If g_oXRefs.IsCreated = True Then
                        .SaveSetting("Settings\ToolWindows", "ShowFindRefs", IIf(g_oXRefs.IsVisible, 1, 0))
                        .SaveSetting("Settings\ToolWindows", "AutoHidesFindRefs", IIf(g_oXRefs.AutoHides, 1, 0))
                    End If
                End If
                If Not g_oRevStr Is Nothing Then
                    If g_oRevStr.IsCreated = True Then
                        .SaveSetting("Settings\ToolWindows", "ShowRevStr", IIf(g_oRevStr.IsVisible, 1, 0))
                        .SaveSetting("Settings\ToolWindows", "AutoHidesRevStr", IIf(g_oRevStr.AutoHides, 1, 0))
                    End If
                End If
                If Not g_oPreviewXML Is Nothing Then
                    If g_oPreviewXML.IsCreated = True Then
                        .SaveSetting("Settings\ToolWindows", "ShowPreviewXML", IIf(g_oPreviewXML.IsVisible, 1, 0))
                        .SaveSetting("Settings\ToolWindows", "AutoHidesPreviewXML", IIf(g_oPreviewXML.AutoHides, 1, 0))
                    End If
                End If
                If Not g_oBmk Is Nothing AndAlso g_oBmk.IsCreated() Then
                    .SaveSetting("Settings\ToolWindows", "ShowBmk", IIf(g_oBmk.IsVisible, 1, 0))
                    .SaveSetting("Settings\ToolWindows", "AutoHidesBmk", IIf(g_oBmk.AutoHides, 1, 0))
                End If
                If Not g_oCodeFlow Is Nothing AndAlso g_oCodeFlow.IsCreated() Then
                    .SaveSetting("Settings\ToolWindows", "ShowCodeFlow", IIf(g_oCodeFlow.IsVisible, 1, 0))
                    .SaveSetting("Settings\ToolWindows", "AutoHidesCodeFlow", IIf(g_oCodeFlow.AutoHides, 1, 0))
                End If
                If Not g_oDesignerExplorer Is Nothing Then
                    If g_oDesignerExplorer.IsCreated = True Then
                        .SaveSetting("Settings\ToolWindows", "ShowControlsTree", IIf(g_oDesignerExplorer.IsVisible, 1, 0))
                        .SaveSetting("Settings\ToolWindows", "AutoHidesControlsTree", IIf(g_oDesignerExplorer.AutoHides, 1, 0))
                    End If
                End If
                If Not g_oSpChecker Is Nothing AndAlso g_oSpChecker.IsCreated() Then
                    .SaveSetting("Settings\ToolWindows", "ShowSpellingChecker", IIf(g_oSpChecker.IsVisible, 1, 0))
                    .SaveSetting("Settings\ToolWindows", "AutoHidesSpellingChecker", IIf(g_oSpChecker.AutoHides, 1, 0))
                End If
                If Not g_oCodeLibrary Is Nothing AndAlso g_oCodeLibrary.IsCreated() Then
                    .SaveSetting("Settings\ToolWindows", "ShowCodeLibrary", IIf(g_oCodeLibrary.IsVisible, 1, 0))
                    .SaveSetting("Settings\ToolWindows", "AutoHidesCodeLibrary", IIf(g_oCodeLibrary.AutoHides, 1, 0))
                End If
                If Not g_oXMLAnalyzer Is Nothing AndAlso g_oXMLAnalyzer.IsCreated() Then
                    .SaveSetting("Settings\ToolWindows", "ShowXMLAnalyzer", IIf(g_oXMLAnalyzer.IsVisible, 1, 0))
                    .SaveSetting("Settings\ToolWindows", "AutoHidesXMLAnalyzer", IIf(g_oXMLAnalyzer.AutoHides, 1, 0))
                End If
                If Not g_oDesignerAnalyzer Is Nothing AndAlso g_oDesignerAnalyzer.IsCreated() Then
                    .SaveSetting("Settings\ToolWindows", "ShowDesignerAnalyzer", IIf(g_oDesignerAnalyzer.IsVisible, 1, 0))
                    .SaveSetting("Settings\ToolWindows", "AutoHidesDesignerAnalyzer", IIf(g_oDesignerAnalyzer.AutoHides, 1, 0))
                End If
                If Not g_oCodeAnalyzer Is Nothing AndAlso g_oCodeAnalyzer.IsCreated() Then
                    .SaveSetting("Settings\ToolWindows", "ShowCodeAnalyzer", IIf(g_oCodeAnalyzer.IsVisible, 1, 0))
                    .SaveSetting("Settings\ToolWindows", "AutoHidesCodeAnalyzer", IIf(g_oCodeAnalyzer.AutoHides, 1, 0))
                End If
            End With

        End Sub

        ' Handle a command from the user interface
        Public Sub HandleCommand(ByVal CmdName As String)
            ' Forwarded to the command bar, which dispatches on the full command name. Nothing
            ' happens when the command bar was never created or has already been removed.
            If m_oMainCommandbar Is Nothing = False Then m_oMainCommandbar.HandleCommand(CmdName)
        End Sub

        ''' <summary>
        ''' Runs the web update check at most once per calendar day. It uses its own settings
        ''' object, configured with root HKEY_CURRENT_USER, branch Software and the company and
        ''' application names. It reads WebUpdate\LastCheckForUpdate, whose default "01/01/1989"
        ''' makes a first run always check. Today's date is saved before the check, so a failing
        ''' check is not repeated the same day.
        ''' </summary>
        Private Sub CheckIfUpdatesAreAvailable()

            Dim oTimeElapsed As DateTime = Nothing
            Dim oMainAppSettings As New SolvaRen.CAppSettings

            With oMainAppSettings
                .RootKey = SolvaRen.ESettingsRoot.HKEY_CURRENT_USER
                .MainBranch = "Software"
                .CompanyName = "SyvoRix"
                .AppName = "CodeSMART 2009 for VS.NET"
            End With

            ' Option Strict Off converts the stored text to DateTime using the current culture,
            ' which is the same culture DateTime.ToString used when the date was saved below.
            oTimeElapsed = oMainAppSettings.GetSetting("WebUpdate", "LastCheckForUpdate", "01/01/1989")

            ' Example: a stored date of yesterday is earlier than DateTime.Now.Date, so today is
            ' saved and the check runs. A stored date of today is not earlier, so nothing happens
            ' until the next day.
            If oTimeElapsed < DateTime.Now.Date Then
                oMainAppSettings.SaveSetting("WebUpdate", "LastCheckForUpdate", DateTime.Now.Date.ToString)

                Dim oWebUpdate As New SyvoRix.CodeSMART2008_2K3.WebUpdate.ConnectToServer(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM)
                ' The server information is fetched and analyzed only when web update is enabled.
                ' Shutdown runs either way.
                If oWebUpdate.IsEnabled Then
                    oWebUpdate.GetInformation()
                    Dim oProcess As New SyvoRix.CodeSMART2008_2K3.WebUpdate.Process(oWebUpdate.GetUpdateInformation)
                    oProcess.Analyze()
                    oProcess = Nothing
                End If
                oWebUpdate.Shutdown()
                oWebUpdate = Nothing
            End If
            oMainAppSettings = Nothing

        End Sub
        ''' <summary>
        ''' Sets g_sAppPath, ending in a backslash, to the folder holding
        ''' SyvoRix.CodeSMART2008_2K3.Connector.dll and saves it as Settings\AppPath. A stored path
        ''' is kept if the dll is there. If the dll is in its "VS2003\" subfolder, that subfolder is
        ''' used instead. Otherwise, or when nothing is stored, the folder of this running assembly
        ''' is used. Example: a Location of "D:\App\Conn.dll" gives "D:\App\".
        ''' </summary>
        Private Sub InitAppPath()

            Try
                g_sAppPath = g_oAppSettings_HKCU.GetSetting("Settings", "AppPath", "")
                If g_sAppPath.Length > 0 Then
                    If g_sAppPath.EndsWith("\") = False Then g_sAppPath = g_sAppPath & "\"
                    If IO.File.Exists(g_sAppPath & "SyvoRix.CodeSMART2008_2K3.Connector.dll") = True Then
                        Return
                    Else
                        If IO.File.Exists(g_sAppPath & "VS2003\SyvoRix.CodeSMART2008_2K3.Connector.dll") = True Then
                            g_sAppPath = g_sAppPath & "VS2003\"
                            g_oAppSettings_HKCU.SaveSetting("Settings", "AppPath", g_sAppPath)
                        Else
                            'this probably is an upgrade...
                            g_sAppPath = Me.GetType.Assembly.Location
                            g_sAppPath = g_sAppPath.Substring(0, g_sAppPath.LastIndexOf("\"))
                            If g_sAppPath.EndsWith("\") = False Then g_sAppPath = g_sAppPath & "\"
                            g_oAppSettings_HKCU.SaveSetting("Settings", "AppPath", g_sAppPath)
                        End If
                    End If
                Else
                    'this probably is an upgrade...
                    g_sAppPath = Me.GetType.Assembly.Location
                    g_sAppPath = g_sAppPath.Substring(0, g_sAppPath.LastIndexOf("\"))
                    If g_sAppPath.EndsWith("\") = False Then g_sAppPath = g_sAppPath & "\"
                    g_oAppSettings_HKCU.SaveSetting("Settings", "AppPath", g_sAppPath)
                End If
            Catch oExc As Exception
                Utils.ExceptionMessage("Exception initializing the application path.", oExc)
            End Try

        End Sub

        ''' <summary>
        ''' Creates the DAO engine and the workspace g_oWorkspace, through which databases are
        ''' opened elsewhere. A DontUsePrivDBEngine setting of 0, the default, selects a
        ''' PrivDBEngine; a nonzero value selects a plain DBEngine. The workspace is named
        ''' "CodeSMART" plus formatted time text, with user Admin and an empty password, and is
        ''' appended to the engine's Workspaces collection. Returns False if any step threw, after
        ''' showing the error.
        ''' </summary>
        Private Function InitDataObjects() As Boolean

            Dim bFailed As Boolean
            Dim bUsePrivDbEng As Boolean
            Try
                bUsePrivDbEng = Not CBool(g_oAppSettings_HKCU.GetSetting("Settings", "DontUsePrivDBEngine", 0))
                If bUsePrivDbEng = True Then
                    g_oPrivDBEngine = New DAO.PrivDBEngine
                    Try
                        g_oWorkspace = g_oPrivDBEngine.CreateWorkspace("CodeSMART" & Format(Today, "hhmmsssss").Trim, "Admin", "")
                    Catch oExc As Exception
                        Utils.ExceptionMessage("Exception while creating private workspace.", oExc)
                        bFailed = True
                    End Try
                    g_oPrivDBEngine.Workspaces.Append(g_oWorkspace)
                Else
                    g_oDBEngine = New DAO.DBEngine
                    Try
                        g_oWorkspace = g_oDBEngine.CreateWorkspace("CodeSMART" & Format(Now, "hhmmsssss").Trim, "Admin", "")
                    Catch oExc As Exception
                        Utils.ExceptionMessage("Exception while creating workspace.", oExc)
                        bFailed = True
                    End Try
                    g_oDBEngine.Workspaces.Append(g_oWorkspace)
                End If

            Catch oExc As Exception
                Utils.ExceptionMessage("Exception while initializing the Data objects.", oExc)
                bFailed = True
            End Try

            Return Not bFailed

        End Function

        ''' <summary>
        ''' Makes sure the Layouts folder under AppDataFolder holds each default .lyt file. A file
        ''' is written from its built-in LayoutType only when it is missing. Any exception ends the
        ''' method silently, so layouts after the failing one are not written on this run.
        ''' </summary>
        Private Sub CheckLayoutFiles()

            Dim oXmlLayouts As AxCsLayoutsNet2K3.CsLayouts
            Dim oSuppGlobal As New SolvaRen.CSuppGlobal
            Dim sFolder As String = ""

            sFolder = oSuppGlobal.AppDataFolder & "Layouts\"
            oSuppGlobal = Nothing
            Try
                If IO.Directory.Exists(sFolder) = False Then
                    IO.Directory.CreateDirectory(sFolder)
                End If
                If IO.Directory.Exists(sFolder) = True Then

                    oXmlLayouts = New AxCsLayoutsNet2K3.CsLayouts()

                    If IO.File.Exists(sFolder & "iwf0.lyt") = False Then
                        oXmlLayouts.SaveLayoutAs(AxCsLayoutsNet2K3.LayoutType.iwfresh0_html, sFolder & "iwf0.lyt", False)
                    End If

                    If IO.File.Exists(sFolder & "iwf1.lyt") = False Then
                        oXmlLayouts.SaveLayoutAs(AxCsLayoutsNet2K3.LayoutType.iwfresh1_vs, sFolder & "iwf1.lyt", False)
                    End If

                    If IO.File.Exists(sFolder & "iwf2.lyt") = False Then
                        oXmlLayouts.SaveLayoutAs(AxCsLayoutsNet2K3.LayoutType.iwfresh2_sp, sFolder & "iwf2.lyt", False)
                    End If

                    ' ResetSPLayout, default 1, makes iwsp.lyt get written once with True. The
                    ' flag is then saved as 0, so later loads write iwsp.lyt only when it is
                    ' missing.
                    If CBool(g_oAppSettings_HKCU.GetSetting("Settings", "ResetSPLayout", 1)) = True Then
                        g_oAppSettings_HKCU.SaveSetting("Settings", "ResetSPLayout", 0)
                        oXmlLayouts.SaveLayoutAs(AxCsLayoutsNet2K3.LayoutType.iwsrchparsed_sp, sFolder & "iwsp.lyt", True)
                    Else
                        If IO.File.Exists(sFolder & "iwsp.lyt") = False Then
                            oXmlLayouts.SaveLayoutAs(AxCsLayoutsNet2K3.LayoutType.iwsrchparsed_sp, sFolder & "iwsp.lyt", False)
                        End If
                    End If

                    If IO.File.Exists(sFolder & "iwx0.lyt") = False Then
                        oXmlLayouts.SaveLayoutAs(AxCsLayoutsNet2K3.LayoutType.iwsrchraw0_html, sFolder & "iwx0.lyt", False)
                    End If

                    If IO.File.Exists(sFolder & "iwx1.lyt") = False Then
                        oXmlLayouts.SaveLayoutAs(AxCsLayoutsNet2K3.LayoutType.iwsrchraw1_vs, sFolder & "iwx1.lyt", False)
                    End If

                    If IO.File.Exists(sFolder & "iwx2.lyt") = False Then
                        oXmlLayouts.SaveLayoutAs(AxCsLayoutsNet2K3.LayoutType.iwsrchraw2_sp, sFolder & "iwx2.lyt", False)
                    End If

                    If IO.File.Exists(sFolder & "iws0.lyt") = False Then
                        oXmlLayouts.SaveLayoutAs(AxCsLayoutsNet2K3.LayoutType.iwshared0_html, sFolder & "iws0.lyt", False)
                    End If

                    If IO.File.Exists(sFolder & "iws1.lyt") = False Then
                        oXmlLayouts.SaveLayoutAs(AxCsLayoutsNet2K3.LayoutType.iwshared1_vs, sFolder & "iws1.lyt", False)
                    End If

                    If IO.File.Exists(sFolder & "iwc0.lyt") = False Then
                        oXmlLayouts.SaveLayoutAs(AxCsLayoutsNet2K3.LayoutType.iwcodechg0_html, sFolder & "iwc0.lyt", False)
                    End If

                    If IO.File.Exists(sFolder & "iwc1.lyt") = False Then
                        oXmlLayouts.SaveLayoutAs(AxCsLayoutsNet2K3.LayoutType.iwcodechg1_vs, sFolder & "iwc1.lyt", False)
                    End If

                    If IO.File.Exists(sFolder & "iwb0.lyt") = False Then
                        oXmlLayouts.SaveLayoutAs(AxCsLayoutsNet2K3.LayoutType.iwbmks0_html, sFolder & "iwb0.lyt", False)
                    End If

                    If IO.File.Exists(sFolder & "iwb1.lyt") = False Then
                        oXmlLayouts.SaveLayoutAs(AxCsLayoutsNet2K3.LayoutType.iwbmks1_vs, sFolder & "iwb1.lyt", False)
                    End If

                    If IO.File.Exists(sFolder & "iwxml0.lyt") = False Then
                        oXmlLayouts.SaveLayoutAs(AxCsLayoutsNet2K3.LayoutType.iwxml0_html, sFolder & "iwxml0.lyt", False)
                    End If

                    If IO.File.Exists(sFolder & "iwxml1.lyt") = False Then
                        oXmlLayouts.SaveLayoutAs(AxCsLayoutsNet2K3.LayoutType.iwxml1_vs, sFolder & "iwxml1.lyt", False)
                    End If

                    If IO.File.Exists(sFolder & "iwca1.lyt") = False Then
                        oXmlLayouts.SaveLayoutAs(AxCsLayoutsNet2K3.LayoutType.iwcodeanalysis_vs, sFolder & "iwca1.lyt", False)
                    End If

                    If IO.File.Exists(sFolder & "iwda1.lyt") = False Then
                        oXmlLayouts.SaveLayoutAs(AxCsLayoutsNet2K3.LayoutType.iwdesigneranalysis_vs, sFolder & "iwda1.lyt", False)
                    End If

                    oXmlLayouts = Nothing
                End If
            Catch oExc As Exception
            End Try


        End Sub

        ''' <summary>
        ''' Creates the global tool-window objects. Each receives the DTE, the add-in instance and
        ''' both settings objects, and most also get the DAO workspace. XmlAnalyzer, CDesigner and
        ''' CodeAnalyzer also take databases from g_oDbServer, so the database server must exist
        ''' before this runs. Only the solution explorer is created at once via InsureCreated. All
        ''' constructors share one Try, so after a failure the remaining globals stay Nothing; the
        ''' save, clear and shutdown code here checks for that.
        ''' </summary>
        Private Sub InitToolWindows()

            Try
                g_oSolExp = New SyvoRix.CodeSMART2008_2K3.SolExplorer.SolutionExplorer(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_oCmdSpy)
                g_oSolExp.InsureCreated()

                g_oExtFind = New SyvoRix.CodeSMART2008_2K3.ExtFind.ExtendedFind(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace)
                g_oXRefs = New SyvoRix.CodeSMART2008_2K3.FindRefs.CrossReferences(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace)
                g_oRevStr = New SyvoRix.CodeSMART2008_2K3.FindRefs.ReviewStrings(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace)

                g_oBmk = New SyvoRix.CodeSMART2008_2K3.FindRefs.BookmarksBrowser(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace)
                g_oCodeFlow = New CodeFlow(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM)
                g_oDesignerExplorer = New SyvoRix.CodeSMART2008_2K3.Various.SubsystemDesigner.DesignerExplorer(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
                g_oSpChecker = New SyvoRix.CodeSMART2008_2K3.SpChecker.SpellingChecker(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace)

                g_oXMLAnalyzer = New SyvoRix.CodeSMART2008_2K3.XMLAnalyzer.XmlAnalyzer(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oDbServer.gDbCode)
                g_oDesignerAnalyzer = New SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer.CDesigner(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam)
                g_oCodeAnalyzer = New SyvoRix.CodeSMART2008_2K3.CodeAnalyzer.CodeAnalyzer(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam)

                ' PreviewXML is created only when CreatePreviewXMLObject is nonzero (default 1).
                ' It takes g_oCodeWindowHook, so that hook has to be assigned before this call for
                ' the preview to receive it.
                If CBool(g_oAppSettings_HKCU.GetSetting("Settings\CreateObjects", "CreatePreviewXMLObject", 1)) = True Then
                    g_oPreviewXML = New SyvoRix.CodeSMART2008_2K3.Various.SubsystemPreviewXML.PreviewXML(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oCodeWindowHook)
                End If

            Catch oExc As Exception
                Utils.ExceptionMessage("Exception while initializing the CodeSMART toolwindows.", oExc)
            End Try

        End Sub

        ''' <summary>
        ''' Builds the command bar for a normal load with Initialize, while the UI-setup path uses
        ''' UISetup(True) instead. A failure is shown to the user, not thrown.
        ''' </summary>
        Private Sub AddCommandbars()

            ' Add command bars
            Try
                m_oMainCommandbar = New AppCommandbars.MainCommandbar()
                m_oMainCommandbar.Initialize()
            Catch oExc As Exception
                Utils.ExceptionMessage("Exception while creating the CodeSMART commandbars.", oExc)
            End Try

        End Sub

        ''' <summary>
        ''' Shuts the command bar down and sets the field to Nothing, so a second call does nothing.
        ''' Both StopEngine and StopEngine_UISetup call it.
        ''' </summary>
        Private Sub RemoveCommandbars()


            ' Remove all our commandbars
            Try
                If Not m_oMainCommandbar Is Nothing Then
                    m_oMainCommandbar.Shutdown()
                    m_oMainCommandbar = Nothing
                End If
            Catch oExc As Exception
                Utils.ExceptionMessage("Exception while removing the CodeSMART commandbars.", oExc)
            End Try

        End Sub


        ' Destroy our user interface
        Private Sub DestroyToolWindows()


            ' Each tool window is shut down in its own Try, and its global is cleared whether or
            ' not Shutdown threw. Unlike the silent handlers in StopEngine, these failures are
            ' shown together with the window's name.
            If Not (g_oSolExp Is Nothing) Then
                Try
                    g_oSolExp.Shutdown()
                Catch oExc As Exception
                    Utils.ExceptionMessage("Exception while shutting down the Code Explorer.", oExc)
                End Try
                g_oSolExp = Nothing
            End If

            If Not (g_oExtFind Is Nothing) Then
                Try
                    g_oExtFind.Shutdown()
                Catch oExc As Exception
                    Utils.ExceptionMessage("Exception while shutting down the Extended Find.", oExc)
                End Try
                g_oExtFind = Nothing
            End If

            If Not (g_oXRefs Is Nothing) Then
                Try
                    g_oXRefs.Shutdown()
                Catch oExc As Exception
                    Utils.ExceptionMessage("Exception while shutting down the Find References.", oExc)
                End Try
                g_oXRefs = Nothing
            End If

            If Not (g_oRevStr Is Nothing) Then
                Try
                    g_oRevStr.Shutdown()
                Catch oExc As Exception
                    Utils.ExceptionMessage("Exception while shutting down the Strings Review.", oExc)
                End Try
                g_oRevStr = Nothing
            End If

            If Not (g_oBmk Is Nothing) Then
                Try
                    g_oBmk.Shutdown()
                Catch oExc As Exception
                    Utils.ExceptionMessage("Exception while shutting down the Bookmarks.", oExc)
                End Try
                g_oBmk = Nothing
            End If

            If Not (g_oCodeFlow Is Nothing) Then
                Try
                    g_oCodeFlow.Shutdown()
                Catch oExc As Exception
                    Utils.ExceptionMessage("Exception while shutting down the Code Flow.", oExc)
                End Try
                g_oCodeFlow = Nothing
            End If

            If Not (g_oDesignerExplorer Is Nothing) Then
                Try
                    g_oDesignerExplorer.Shutdown()
                Catch oExc As Exception
                    Utils.ExceptionMessage("Exception while shutting down the Designer Explorer.", oExc)
                End Try
                g_oDesignerExplorer = Nothing
            End If

            If Not (g_oSpChecker Is Nothing) Then
                Try
                    g_oSpChecker.Shutdown()
                Catch oExc As Exception
                    Utils.ExceptionMessage("Exception while shutting down the Spelling Checker.", oExc)
                End Try
                g_oSpChecker = Nothing
            End If

            If Not (g_oCodeLibrary Is Nothing) Then
                Try
                    g_oCodeLibrary.Shutdown()
                Catch oExc As Exception
                    Utils.ExceptionMessage("Exception while shutting down the Code Library Explorer.", oExc)
                End Try
                g_oCodeLibrary = Nothing
            End If

            If Not (g_oXMLAnalyzer Is Nothing) Then
                Try
                    g_oXMLAnalyzer.Shutdown()
                Catch oExc As Exception
                    Utils.ExceptionMessage("Exception while shutting down the Code Commenting Analyzer.", oExc)
                End Try
                g_oXMLAnalyzer = Nothing
            End If

            If Not (g_oCodeAnalyzer Is Nothing) Then
                Try
                    g_oCodeAnalyzer.Shutdown()
                Catch oExc As Exception
                    Utils.ExceptionMessage("Exception while shutting down the Code Analyzer.", oExc)
                End Try
                g_oCodeAnalyzer = Nothing
            End If

            If Not (g_oDesignerAnalyzer Is Nothing) Then
                Try
                    g_oDesignerAnalyzer.Shutdown()
                Catch oExc As Exception
                    Utils.ExceptionMessage("Exception while shutting down the Designer Analyzer.", oExc)
                End Try
                g_oDesignerAnalyzer = Nothing
            End If
            If Not (g_oPreviewXML Is Nothing) Then
                Try
                    g_oPreviewXML.Shutdown()
                Catch oExc As Exception
                    Utils.ExceptionMessage("Exception while shutting down the XML Comments Preview.", oExc)
                End Try
                g_oPreviewXML = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Closing a solution, opening one and removing a project all clear the results held in the
        ''' tool windows, so results from the previous solution or the removed project are dropped.
        ''' </summary>
        Private Sub m_evtSol_BeforeClosing() Handles m_evtSol.BeforeClosing
            ClearToolwindowInformation()
        End Sub

        Private Sub ClearToolwindowInformation()

            ' Only windows whose object exists and reports IsCreated are cleared. A
            ' SyvoRixException is rethrown to the caller unchanged. Any other exception is shown,
            ' and the windows after it in this list are not cleared.
            Try

                If Not (g_oExtFind Is Nothing) Then
                    If (g_oExtFind.IsCreated = True) Then g_oExtFind.Clear()
                End If

                If Not (g_oSpChecker Is Nothing) Then
                    If (g_oSpChecker.IsCreated = True) Then g_oSpChecker.Clear()
                End If

                If Not (g_oCodeAnalyzer Is Nothing) Then
                    If (g_oCodeAnalyzer.IsCreated = True) Then g_oCodeAnalyzer.Clear()
                End If

                If Not (g_oDesignerAnalyzer Is Nothing) Then
                    If (g_oDesignerAnalyzer.IsCreated = True) Then g_oDesignerAnalyzer.Clear()
                End If

                If Not (g_oRevStr Is Nothing) Then
                    If (g_oRevStr.IsCreated = True) Then g_oRevStr.Clear()
                End If

                If Not (g_oXRefs Is Nothing) Then
                    If g_oXRefs.IsCreated = True Then g_oXRefs.Clear()
                End If

                If Not (g_oBmk Is Nothing) Then
                    If g_oBmk.IsCreated() = True Then g_oBmk.Clear()
                End If

                If Not (g_oCodeFlow Is Nothing) Then
                    If g_oCodeFlow.IsCreated() = True Then g_oCodeFlow.Clear()
                End If

                If Not (g_oDesignerExplorer Is Nothing) Then
                    If g_oDesignerExplorer.IsCreated = True Then g_oDesignerExplorer.Clear()
                End If

                If Not (g_oXMLAnalyzer Is Nothing) Then
                    If (g_oXMLAnalyzer.IsCreated = True) Then g_oXMLAnalyzer.Clear()
                End If

                If Not (g_oPreviewXML Is Nothing) Then
                    If (g_oPreviewXML.IsCreated = True) Then g_oPreviewXML.Clear()
                End If

            Catch oAxExc As SyvoRix.Utility.SyvoRixException
                Throw
            Catch oExc As Exception
                Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.Connect.CCsAddin.ClearToolwindowInformation()", oExc)
            End Try

        End Sub


        ''' <summary>
        ''' Runs on a thread-pool thread because tmrSplash is a System.Timers.Timer. It resets the
        ''' shared manual-update flag, then performs the once-a-day update check.
        ''' </summary>
        Private Sub tmrSplash_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrSplash.Elapsed

            Utils.bManualUpdateActivated = False
            CheckIfUpdatesAreAvailable()
        End Sub

        Private Sub m_evtSol_Opened() Handles m_evtSol.Opened
            ClearToolwindowInformation()
        End Sub

        Private Sub m_evtSol_ProjectRemoved(ByVal Project As EnvDTE.Project) Handles m_evtSol.ProjectRemoved
            ClearToolwindowInformation()
        End Sub
    End Class '// CCsAddin

#Region "IDTExtensibility2 Implementation"

    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        Try
            ' Static bEntered turns away every call after the first, including calls after an
            ' early exit. It is reset only after a UI-setup connection, so a normal connection can
            ' still follow one.
            Static bEntered As Boolean
            If bEntered = True Then Exit Sub

            bEntered = True

            ' CCsAddin is created before the command line is examined, so m_oCsAddin exists even
            ' for runs that load nothing.
            m_oCsAddin = New CCsAddin


            g_dteMain = CType(application, EnvDTE.DTE)

            ' Set before the early exits, so the flag is True even for command-line runs.
            ' OnDisconnection never reads it then, because m_bAddinWasNotLoaded makes it return
            ' first.
            m_bShouldCallOnBeginShutdown = True

            Dim bDoSmartStart As Boolean = False
            Dim sCmdLine As String = ""
            ' The checks run in order and the first match wins. Example: "x.sln /rebuild release"
            ' in lower case has no "/build", because "build" follows "re", so it matches
            ' "/rebuild" and sets both flags; only the command-line engine starts. "/setup" exits
            ' before g_addinMain is assigned.
            sCmdLine = g_dteMain.CommandLineArguments.ToLower
            If sCmdLine.Length > 0 Then
                If sCmdLine.IndexOf("/setup") >= 0 Then
                    m_bAddinWasNotLoaded = True
                    Exit Sub
                ElseIf sCmdLine.IndexOf("/build") >= 0 Then
                    m_bAddinWasNotLoaded = True
                    bDoSmartStart = True
                ElseIf sCmdLine.IndexOf("/rebuild") >= 0 Then
                    m_bAddinWasNotLoaded = True
                    bDoSmartStart = True
                ElseIf sCmdLine.IndexOf("/clean") >= 0 Then
                    m_bAddinWasNotLoaded = True
                ElseIf sCmdLine.IndexOf("/deploy") >= 0 Then
                    m_bAddinWasNotLoaded = True
                ElseIf sCmdLine.IndexOf("/?") >= 0 Then
                    m_bAddinWasNotLoaded = True
                ElseIf (sCmdLine.ToLower.IndexOf("/embedding") >= 0) Or (sCmdLine.ToLower.IndexOf("-embedding") >= 0) Then
                    m_bAddinWasNotLoaded = True
                    bDoSmartStart = True
                Else
                    m_bAddinWasNotLoaded = False
                End If
            Else
                m_bAddinWasNotLoaded = False
            End If

            Try
                ' A failed cast leaves g_addinMain Nothing instead of aborting the connection. The
                ' objects built later receive it as it is.
                g_addinMain = CType(addInInst, EnvDTE.AddIn)
            Catch
                g_addinMain = Nothing
            End Try
            If m_bAddinWasNotLoaded = True Then
                If bDoSmartStart = True Then
                    m_oCsAddin.StartEngine_CommandLine()
                End If

                Exit Sub
            End If

            ' UI-setup mode builds only commands and command bars. Other modes run StartEngine.
            ' When the IDE is already running (any mode but startup), the hooks and the
            ' tool-window restore happen now. At IDE startup they wait for OnStartupComplete.
            If connectMode = Extensibility.ext_ConnectMode.ext_cm_UISetup Then
                m_oCsAddin.StartEngine_UISetup()
                bEntered = False
            Else
                m_oCsAddin.StartEngine()
                If connectMode <> Extensibility.ext_ConnectMode.ext_cm_Startup Then
                    ConnectionOrStartupComplete_FinalizeInit()
                End If
            End If


        Catch oAxExc As SyvoRix.Utility.SyvoRixException
            ' A SyvoRixException passes up to the IDE unchanged. Every other exception is shown
            ' and swallowed.
            Throw
        Catch oExc As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.Connect.IDTExtensibility2_OnConnection (System.Object, Extensibility.ext_ConnectMode, System.Object, System.Array)", oExc)
        End Try

    End Sub

    ''' <summary>
    ''' Runs once the IDE is fully up. It installs the Windows keyboard hook, attaches window
    ''' events, and creates the form designer and property-tips hooks that the window handlers below
    ''' call. It then restores tool windows from settings and lets the solution explorer finish its
    ''' processing. It passes on the settings, database server and workspace globals, so it must run
    ''' after StartEngine.
    ''' </summary>
    Private Sub ConnectionOrStartupComplete_FinalizeInit()

        g_oWindowsHook = New KeyboardHook.WindowsHook()
        g_oWindowsHook.StartEngine()
        ' Assigning the WithEvents field connects oWindowEvents_WindowClosing and
        ' oWindowEvents_WindowActivated. Init then ties the handler to the DTE.
        m_oWindowEvents = New GalbeVex2K3.CWindowHandlerClass
        m_oWindowEvents.Init(g_dteMain)
        g_oFormDesignerHook = New Various.SubsystemDesigner.FormDesignerHook(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
        g_oFormPropertyTipsHook = New Various.SubsystemDesigner.FormPropertyTipsHook(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM)
        m_oCsAddin.ToolWindowsRestore()

        If g_oSolExp Is Nothing = False Then g_oSolExp.FinalProcessing_NowOrOnFirstShow()

    End Sub

    ''' <summary>
    ''' Called once the IDE finishes starting. It completes the work that OnConnection deferred in
    ''' startup mode.
    ''' </summary>
    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete

        Try
            If (m_bAddinWasNotLoaded = True) Then Exit Sub

            ConnectionOrStartupComplete_FinalizeInit()

        Catch oAxExc As SyvoRix.Utility.SyvoRixException
            Throw
        Catch oExc As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.Connect.IDTExtensibility2_OnStartupComplete (System.Array)", oExc)
        End Try

    End Sub

    ''' <summary>
    ''' Does nothing beyond the command-line guard, so changes to the add-in list are ignored.
    ''' </summary>
    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate

        Try
            If (m_bAddinWasNotLoaded = True) Then Exit Sub

        Catch oAxExc As SyvoRix.Utility.SyvoRixException
            Throw
        Catch oExc As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.Connect.IDTExtensibility2_OnAddInsUpdate (System.Array)", oExc)
        End Try

    End Sub

    ''' <summary>
    ''' The order matters. Captions are reset first, then ToolWindowsSave records visibility while
    ''' the windows are still open, and only then are the windows closed. Closing them first would
    ''' change the IsVisible values that get saved.
    ''' </summary>
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown

        Try
            If (m_bAddinWasNotLoaded = True) Then Exit Sub

            If Not g_oSolExp Is Nothing Then g_oSolExp.ResetCaptions()

            If Not g_oExtFind Is Nothing Then g_oExtFind.ResetCaptions()

            If Not g_oXRefs Is Nothing Then g_oXRefs.ResetCaptions()

            If Not g_oRevStr Is Nothing Then g_oRevStr.ResetCaptions()

            If Not g_oBmk Is Nothing Then g_oBmk.ResetCaptions()

            If Not g_oCodeFlow Is Nothing Then g_oCodeFlow.ResetCaptions()

            If Not g_oDesignerExplorer Is Nothing Then g_oDesignerExplorer.ResetCaptions()

            If Not g_oSpChecker Is Nothing Then g_oSpChecker.ResetCaptions()

            If Not g_oDesignerAnalyzer Is Nothing Then g_oDesignerAnalyzer.ResetCaptions()

            If Not g_oCodeAnalyzer Is Nothing Then g_oCodeAnalyzer.ResetCaptions()

            If Not g_oCodeLibrary Is Nothing Then g_oCodeLibrary.ResetCaptions()

            If Not g_oPreviewXML Is Nothing Then g_oPreviewXML.ResetCaptions()

            If Not g_oXMLAnalyzer Is Nothing Then g_oXMLAnalyzer.ResetCaptions()

            If Not m_oCsAddin Is Nothing Then m_oCsAddin.ToolWindowsSave()

            ' Close the code explorer and find&replace
            If Not g_oSolExp Is Nothing Then g_oSolExp.CloseWindow()

            If Not g_oExtFind Is Nothing Then g_oExtFind.CloseWindows()

            If Not g_oXRefs Is Nothing Then g_oXRefs.CloseWindows()

            If Not g_oRevStr Is Nothing Then g_oRevStr.CloseWindows()

            If Not g_oBmk Is Nothing Then g_oBmk.CloseWindows()

            If Not g_oCodeFlow Is Nothing Then g_oCodeFlow.CloseWindow()

            If Not g_oDesignerExplorer Is Nothing Then g_oDesignerExplorer.CloseWindow()

            If Not g_oSpChecker Is Nothing Then g_oSpChecker.CloseWindow()

            If Not g_oDesignerAnalyzer Is Nothing Then g_oDesignerAnalyzer.CloseWindow()

            If Not g_oCodeAnalyzer Is Nothing Then g_oCodeAnalyzer.CloseWindow()

            If Not g_oCodeLibrary Is Nothing Then g_oCodeLibrary.CloseWindow()

            If Not g_oPreviewXML Is Nothing Then g_oPreviewXML.CloseWindows()

            If Not g_oXMLAnalyzer Is Nothing Then g_oXMLAnalyzer.CloseWindows()

            ' Cleared only when every step above has finished. After an exception it stays True,
            ' and OnDisconnection runs this whole method again.
            m_bShouldCallOnBeginShutdown = False

        Catch oAxExc As SyvoRix.Utility.SyvoRixException
            ' Exceptions other than SyvoRixException are swallowed here without any message.
            Throw
        Catch oExc As Exception

        End Try

    End Sub

    Private Sub oWindowEvents_WindowClosing(ByVal Window As EnvDTE.Window) Handles m_oWindowEvents.WindowClosing
        ' With On Error Resume Next, a failing statement is skipped and the handler carries on.
        ' For example, a window without a document does not stop the designer explorer and
        ' property-tips hooks from being cleared. The XML preview is cleared only when the closing
        ' window is a code window with a TextDocument.
        On Error Resume Next
        If Not g_oPreviewXML Is Nothing Then
            Dim bIsCodeWindows As Boolean = IsCodeWindow(Window)

            If bIsCodeWindows = True Then
                Dim oTextDoc As EnvDTE.TextDocument = CType(Window.Document.Object("TextDocument"), EnvDTE.TextDocument)
                If Not oTextDoc Is Nothing Then
                    g_oPreviewXML.Clear()
                End If
            End If
        End If
        If Not g_oDesignerExplorer Is Nothing Then
            g_oDesignerExplorer.Clear()
        End If
        If Not g_oFormPropertyTipsHook Is Nothing Then
            g_oFormPropertyTipsHook.Clear()
        End If

    End Sub

    Private Sub oWindowEvents_WindowActivated(ByVal GotFocus As EnvDTE.Window, ByVal LostFocus As EnvDTE.Window) Handles m_oWindowEvents.WindowActivated
        ' Keeps the XML preview in step with focus: it is refreshed for a code window and cleared
        ' for a designer, and left alone when the focused window has no document. The form
        ' designer hook, designer explorer and property-tips hook are then told which window
        ' gained focus; the first two are also told which window lost it.
        On Error Resume Next
        If Not g_oPreviewXML Is Nothing AndAlso Not GotFocus.Document Is Nothing Then
            Dim bIsCodeWindows As Boolean = IsCodeWindow(GotFocus)

            If bIsCodeWindows = True Then
                g_oPreviewXML.Update()
            Else
                g_oPreviewXML.Clear()
            End If
        End If
        If Not g_oFormDesignerHook Is Nothing Then
            g_oFormDesignerHook.NewWindowActivated(GotFocus, LostFocus)
        End If
        If Not g_oDesignerExplorer Is Nothing Then
            g_oDesignerExplorer.NewWindowActivated(GotFocus, LostFocus)
        End If
        If Not g_oFormPropertyTipsHook Is Nothing Then
            g_oFormPropertyTipsHook.NewWindowActivated(GotFocus)
        End If
    End Sub

    ''' <summary>
    ''' A document window counts as a code window when its Object is not an IDesignerHost. Form
    ''' designers expose one; for other documents the cast throws, the exception is caught, and the
    ''' host stays Nothing. Tool windows and other non-document windows return False.
    ''' </summary>
    Private Function IsCodeWindow(ByVal Window As EnvDTE.Window) As Boolean

        If Window.Type = EnvDTE.vsWindowType.vsWindowTypeDocument Then
            Dim oDesignerHost As System.ComponentModel.Design.IDesignerHost = Nothing
            Try
                oDesignerHost = CType(Window.Object, System.ComponentModel.Design.IDesignerHost)
            Catch
            End Try
            Return ((oDesignerHost Is Nothing))
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Removes every command under this add-in's prefix except LoadCS2K3NET. The loop runs from
    ''' Count down to 1, so a deletion shifts only items already visited. With 5 commands, deleting
    ''' item 5 leaves items 1 to 4 in place. On Error Resume Next skips any command that fails to
    ''' read or delete.
    ''' </summary>
    Private Sub DeleteCS2k3NETCommands(ByVal oDTE As EnvDTE.DTE)

        ' We want to delete all the commands that match AxtCs2008_2K3.Connect.*!
        ' We need to keep LoadCS2k3NET though or this should be never removed...
        On Error Resume Next
        Dim tmpCommand As EnvDTE.Command
        Dim nCommands As Integer
        With oDTE.Commands
            For nCommands = .Count To 1 Step -1
                tmpCommand = .Item(nCommands)
                If tmpCommand.Name.Equals("AxtCs2008_2K3.Connect.LoadCS2K3NET") = True Then
                    'do nothing
                ElseIf tmpCommand.Name.StartsWith("AxtCs2008_2K3.Connect.") = True Then
                    tmpCommand.Delete()
                End If
            Next
        End With

    End Sub

    ' command can be executed
    Public Sub QueryStatus(ByVal CmdName As String, ByVal NeededText As EnvDTE.vsCommandStatusTextWanted, ByRef StatusOption As EnvDTE.vsCommandStatus, ByRef CommandText As Object) Implements EnvDTE.IDTCommandTarget.QueryStatus

        ' Status is set only when the IDE asks for no text. Every command under this add-in's
        ' prefix, LoadCS2K3NET included, is reported as supported and enabled, with no per-command
        ' state. Other names are reported unsupported. For text requests, StatusOption is left as
        ' it was passed in.
        If NeededText = EnvDTE.vsCommandStatusTextWanted.vsCommandStatusTextWantedNone Then
            If CmdName.StartsWith("AxtCs2008_2K3.Connect.") = True Then
                StatusOption = EnvDTE.vsCommandStatus.vsCommandStatusSupported Or EnvDTE.vsCommandStatus.vsCommandStatusEnabled
            Else
                StatusOption = EnvDTE.vsCommandStatus.vsCommandStatusUnsupported
            End If
        End If

    End Sub

    ' Handle a command from our user interface
    Public Sub Exec(ByVal CmdName As String, ByVal ExecuteOption As EnvDTE.vsCommandExecOption, ByRef VariantIn As Object, ByRef VariantOut As Object, ByRef handled As Boolean) Implements EnvDTE.IDTCommandTarget.Exec

        ' handled starts False, so commands outside this prefix, and any execution option other
        ' than the default, go back to the IDE. LoadCS2K3NET is claimed as handled but does
        ' nothing. Every other command goes to CCsAddin.HandleCommand and on to the command bar.
        handled = False
        If (ExecuteOption = EnvDTE.vsCommandExecOption.vsCommandExecOptionDoDefault) Then
            If CmdName.StartsWith("AxtCs2008_2K3.Connect.") Then
                handled = True
                If CmdName.Equals("AxtCs2008_2K3.Connect.LoadCS2K3NET") = True Then
                    Exit Sub
                End If

                If Not (m_oCsAddin Is Nothing) Then
                    m_oCsAddin.HandleCommand(CmdName)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Completing UI setup undoes only StartEngine_UISetup. Any other unload first runs
    ''' OnBeginShutdown if it has not completed, then releases the designer hooks, the window-event
    ''' handler and the Windows hook, and finally calls StopEngine. This way the window handlers
    ''' that call into tool windows are detached before StopEngine destroys those windows.
    ''' </summary>
    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection

        Try
            If (m_bAddinWasNotLoaded = True) Then Exit Sub

            If (RemoveMode = Extensibility.ext_DisconnectMode.ext_dm_UISetupComplete) Then
                m_oCsAddin.StopEngine_UISetup()
            Else
                If (m_bShouldCallOnBeginShutdown = True) Then OnBeginShutdown(custom)

                If Not g_oFormPropertyTipsHook Is Nothing Then
                    g_oFormPropertyTipsHook.Shutdown()
                    g_oFormPropertyTipsHook = Nothing
                End If

                If Not g_oFormDesignerHook Is Nothing Then
                    g_oFormDesignerHook.Shutdown()
                    g_oFormDesignerHook = Nothing
                End If

                Try
                    ' Failures while shutting down the window-event handler are ignored so that
                    ' the hooks and the engine are still stopped.
                    m_oWindowEvents.Shutdown()
                Catch e As Exception
                End Try
                Try
                    ' Setting the WithEvents field to Nothing detaches the WindowClosing and
                    ' WindowActivated handlers.
                    m_oWindowEvents = Nothing
                Catch e As Exception
                End Try

                If Not g_oWindowsHook Is Nothing Then g_oWindowsHook.StopEngine()

                ' StopEngine comes last, after every hook and event source that could reach the
                ' engine objects has been released.
                m_oCsAddin.StopEngine()
            End If

        Catch oAxExc As SyvoRix.Utility.SyvoRixException
            Throw
        Catch oExc As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.Connect.IDTExtensibility2_OnDisconnection (Extensibility.ext_DisconnectMode, System.Array)", oExc)
        End Try

    End Sub


#End Region


End Class
