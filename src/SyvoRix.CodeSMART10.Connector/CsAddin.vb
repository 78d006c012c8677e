' Starts, saves, restores and stops the add-in engine, both inside Visual Studio and in a
' command-line host. Startup builds the settings objects, the application path, a DAO workspace,
' the on-disk Personal and Team databases, the database server and code automation; UI setup adds
' keyboard shortcuts and commandbars. Tool-window subsystems live in shared global fields:
' ToolWindowsSave writes each window's visibility and auto-hide state under Settings\ToolWindows,
' and ToolWindowsRestore reads it back, gated by flags under Settings\ToolWindowsRestore. IDE
' solution, command, debugger and window events clear tool-window results, refresh visuals or
' update editor markers, and teardown releases each subsystem in its own guarded block. Order
' matters: the workspace must exist before database files are checked, and the database server
' before the tool windows that take its databases.
Imports System.ComponentModel.Design
Imports System.Reflection
Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Utility
Imports Microsoft.VisualStudio

Partial Friend Class CsAddin

    ''' <summary>
    ''' Created once when a CsAddin instance is constructed and kept referenced by this field for as
    ''' long as that instance lives.
    ''' </summary>
    Private m_oSuppGlobal_KeepLoaded As DraraRen.CSuppGlobal = New DraraRen.CSuppGlobalClass()
    ''' <summary>
    ''' Commandbar system, set by StartEngine_UISetup or _InitializeExistingCommandbars and released
    ''' by _ShutdownCommandbars, which sets it to Nothing so a repeat shutdown does nothing.
    ''' HandleCommand checks it for Nothing; ToolbarsRestoreVisibility does not.
    ''' </summary>
    Private m_oMainCommandbar As AppCommandbars.CommandbarSystem
    ''' <summary>
    ''' Status bar wrapper; here it is only used by StopEngine, which writes the unload message to
    ''' it and then releases it.
    ''' </summary>
    Private m_IdeStatusBar As IdeStatusBar
    ''' <summary>
    ''' Declared WithEvents, so the m_evtSol_* handlers below run only while this field holds an
    ''' object; StopEngine assigns Nothing to detach them.
    ''' </summary>
    Private WithEvents m_evtSol As EnvDTE.SolutionEvents
    ''' <summary>
    ''' Source of the BeforeExecute and AfterExecute handlers; StopEngine sets it to Nothing, which
    ''' unhooks both.
    ''' </summary>
    Private WithEvents m_oCmdEvents As EnvDTE.CommandEvents
    ''' <summary>
    ''' Source of the run-mode handler that asks the tool-window manager to re-check its state.
    ''' </summary>
    Private WithEvents m_oDebuggerEvents As EnvDTE.DebuggerEvents
    ''' <summary>
    ''' Timer whose Elapsed event runs the daily update check; assigning Nothing in StopEngine
    ''' detaches the handler.
    ''' </summary>
    Private WithEvents tmrSplash As Timers.Timer
    Private lLibTestDLL As Long
    ''' <summary>
    ''' Raises the window activation and closing events that place and clear editor markers in the
    ''' tool windows' open documents.
    ''' </summary>
    Private WithEvents m_oWindowEvents As EvveTia.CWindowHandler

    Private m_oOutputBuildPaneEnhancer As VtenGoodies.OutputBuildPaneEnhancer

#Region "Command line engine"
    ''' <summary>
    ''' Command-line startup: settings, app path and data objects are set up before the database
    ''' files are checked, and only then are the database server, code automation and XML comment
    ''' inserter built on top of them.
    ''' </summary>
    Public Sub StartEngine_CommandLine()

        ' ###########################################################################################
        ' Called when SyvoRix loads **in the SyvoRix Command Line UI only**.
        '############################################################################################
        ' Use this function to add all initialization code that applies *only to the Command Line UI*.
        ' COMMON initialization code (that applies to both Visual Studio AND the Command Line
        ' UI should go into the StartEngine_Common() procedure.
        '############################################################################################

        Try

            ' The clipboard is saved first and restored in the Finally block, so its contents come
            ' back even if a step below throws.
            Globals.Utils.SaveRestoreClipboard(Globals.Utils.SaveRestoreClipboardOperation.Save)

            ' The settings objects are needed by every later step, because the app path, the
            ' data-engine choice and the database locations are all read from them.
            _InitAppSettingsObjects()
            _InitAppPath()
            ' Must run before the database checks below: DatabaseOpensOkay opens files through the
            ' g_oWorkspace made here, and without a workspace every open reports failure.
            _InitDataObjects()

            ' Needs g_sAppPath from _InitAppPath, because CreateDatabaseFromDtd is given that
            ' folder whenever a database has to be built.
            _InsurePhysicalDatabaseFilesExist()
            _InsureCustomDicLocationIsValid()

            ' The server is created only after the database files have been checked or created on
            ' disk.
            g_oDbServer = New DbServer()
            ' Code automation and the server reference each other: the automation object receives
            ' the server here and SetCaObject hands it back, so both must exist before either is
            ' used.
            g_oCA = New CodeAutomation(g_dteMain, g_oAppSettings_HKCU, g_oDbServer, g_oWorkspace)

            g_oDbServer.SetCaObject(g_oCA)

            ' Built last because it takes the database server created above along with both
            ' settings objects.
            g_oXmlCommentsInserter = New XmlComments.XmlCommentsInserter(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, Nothing, True)

        Catch oEx As Exception

            ' Any exception skips the remaining steps; globals not yet assigned keep whatever they
            ' held before this call.
            Globals.Utils.ExceptionMessage("Exception while initializing the main CodeSMART engine.", oEx)

        Finally

            Globals.Utils.SaveRestoreClipboard(Globals.Utils.SaveRestoreClipboardOperation.Restore)

        End Try

    End Sub

#End Region

#Region "Visual Studio engine startup"

    ''' <summary>
    ''' Visual Studio startup: settings, DTE registry information and app path come first, then
    ''' keyboard shortcuts are loaded and the commandbar commands are added.
    ''' </summary>
    Public Sub StartEngine_UISetup()

        ' ###########################################################################################
        ' Called when SyvoRix loads **for the first time in Visual Studio**
        '############################################################################################
        ' Use this function to add all initialization code that applies *only to the Visual Studio UI*.
        ' COMMON initialization code (that applies to both Visual Studio AND the Command Line
        ' UI should go into the StartEngine_Common() procedure.
        '############################################################################################

        Try

            ' As in the command-line startup, the clipboard is saved here and restored in the
            ' Finally block on every path.
            Globals.Utils.SaveRestoreClipboard(Globals.Utils.SaveRestoreClipboardOperation.Save)

            _InitAppSettingsObjects()
            _SaveDTEInfoInRegistry()
            _InitAppPath()

            ' Shortcuts are read from the per-user settings, so this needs _InitAppSettingsObjects
            ' to have run first.
            g_oKeybShortcuts = New KeyboardShortcuts(g_oAppSettings_HKCU)
            g_oKeybShortcuts.LoadShortcuts()

            m_oMainCommandbar = New AppCommandbars.CommandbarSystem()
            ' AddCommands builds the commands on a new commandbar system;
            ' _InitializeExistingCommandbars instead calls Initialize on a fresh instance.
            m_oMainCommandbar.AddCommands()

            ' Exit Sub inside Try still runs the Finally block, so the clipboard is restored on
            ' the success path too.
            Exit Sub

        Catch oEx As Exception

            Globals.Utils.ExceptionMessage("Exception while initializing the main CodeSMART engine.", oEx)

        Finally

            Globals.Utils.SaveRestoreClipboard(Globals.Utils.SaveRestoreClipboardOperation.Restore)

        End Try

    End Sub

    ''' <summary>
    ''' Writes, for each tool window that exists and reports IsCreated, two values under
    ''' Settings\ToolWindows: Show&lt;name&gt; and AutoHides&lt;name&gt;, each stored as 1 or 0.
    ''' </summary>
    Public Sub ToolWindowsSave()

        ' Save the visibility state of our toolwindows, so that we may re-created them again, if requested, after
        ' the user closes Visual Studio.NET.

        If g_oAppSettings_HKCU Is Nothing Then Exit Sub

        ' Windows that are Nothing or not created are skipped, so their previously stored values
        ' stay as they were and a window never created this session keeps its last saved state.
        With g_oAppSettings_HKCU
            Dim sSection As String
            Dim sEntry As String
            Dim vSetting As Object

            If Not (g_oExtFind Is Nothing) Then
                If g_oExtFind.IsCreated Then
                    sSection = "Settings\ToolWindows"
                    sEntry = "ShowExtFind1"
                    ' Extended find owns two windows addressed by index 1 and 2, and each gets its
                    ' own Show and AutoHides entries.
                    vSetting = IIf(g_oExtFind.IsVisible(1), 1, 0)

                    .SaveSetting(sSection, sEntry, vSetting)

                    ' The variable names are swapped here, but the call below passes them as
                    ' (sEntry, sSection), so the section is still Settings\ToolWindows and the
                    ' entry AutoHidesExtFind1, matching what ToolWindowsRestore reads.
                    sEntry = "Settings\ToolWindows"
                    sSection = "AutoHidesExtFind1"
                    vSetting = IIf(g_oExtFind.AutoHides(1) = True, 1, 0)

                    .SaveSetting(sEntry, sSection, vSetting)

                    sSection = "Settings\ToolWindows"
                    sEntry = "ShowExtFind2"
                    vSetting = IIf(g_oExtFind.IsVisible(2), 1, 0)

                    .SaveSetting(sSection, sEntry, vSetting)

                    sEntry = "Settings\ToolWindows"
                    sSection = "AutoHidesExtFind2"
                    vSetting = IIf(g_oExtFind.AutoHides(2) = True, 1, 0)

                    .SaveSetting(sEntry, sSection, vSetting)
                End If
            End If

            If Not (g_oXRefs Is Nothing) Then
                If g_oXRefs.IsCreated Then
                    sSection = "Settings\ToolWindows"
                    sEntry = "ShowFindRefs"
                    vSetting = IIf(g_oXRefs.IsVisible() = True, 1, 0)

                    .SaveSetting(sSection, sEntry, vSetting)

                    sEntry = "Settings\ToolWindows"
                    sSection = "AutoHidesFindRefs"
                    vSetting = IIf(g_oXRefs.AutoHides() = True, 1, 0)

                    .SaveSetting(sEntry, sSection, vSetting)
                End If
            End If

            If Not (g_oRevStr Is Nothing) Then
                If g_oRevStr.IsCreated Then
                    sSection = "Settings\ToolWindows"
                    sEntry = "ShowRevStr"
                    vSetting = IIf(g_oRevStr.IsVisible() = True, 1, 0)

                    .SaveSetting(sSection, sEntry, vSetting)

                    sEntry = "Settings\ToolWindows"
                    sSection = "AutoHidesRevStr"
                    vSetting = IIf(g_oRevStr.AutoHides() = True, 1, 0)

                    .SaveSetting(sEntry, sSection, vSetting)
                End If
            End If

            If Not (g_oXMLAnalyzer Is Nothing) Then
                If g_oXMLAnalyzer.IsCreated Then
                    sSection = "Settings\ToolWindows"
                    sEntry = "ShowXMLAnalyzer"
                    vSetting = IIf(g_oXMLAnalyzer.IsVisible() = True, 1, 0)

                    .SaveSetting(sSection, sEntry, vSetting)

                    sEntry = "Settings\ToolWindows"
                    sSection = "AutoHidesXMLAnalyzer"
                    vSetting = IIf(g_oXMLAnalyzer.AutoHides() = True, 1, 0)

                    .SaveSetting(sEntry, sSection, vSetting)
                End If
            End If

            If Not (g_oPreviewXML Is Nothing) Then
                If g_oPreviewXML.IsCreated Then
                    sSection = "Settings\ToolWindows"
                    sEntry = "ShowPreviewXML"
                    vSetting = IIf(g_oPreviewXML.IsVisible() = True, 1, 0)

                    .SaveSetting(sSection, sEntry, vSetting)

                    sEntry = "Settings\ToolWindows"
                    sSection = "AutoHidesPreviewXML"
                    vSetting = IIf(g_oPreviewXML.AutoHides() = True, 1, 0)

                    .SaveSetting(sEntry, sSection, vSetting)
                End If
            End If

            If Not (g_oBmk Is Nothing) Then
                If g_oBmk.IsCreated Then
                    sSection = "Settings\ToolWindows"
                    sEntry = "ShowBmk"
                    vSetting = IIf(g_oBmk.IsVisible() = True, 1, 0)

                    .SaveSetting(sSection, sEntry, vSetting)

                    sEntry = "Settings\ToolWindows"
                    sSection = "AutoHidesBmk"
                    vSetting = IIf(g_oBmk.AutoHides() = True, 1, 0)

                    .SaveSetting(sEntry, sSection, vSetting)
                End If
            End If

            If Not (g_oCodeFlow Is Nothing) Then
                If g_oCodeFlow.IsCreated() Then
                    sSection = "Settings\ToolWindows"
                    sEntry = "ShowCodeFlow"
                    ' Code flow exposes visibility and auto-hide through its Window object rather
                    ' than on itself, and this block keeps the names in their normal order.
                    vSetting = IIf(g_oCodeFlow.Window.Visible() = True, 1, 0)

                    .SaveSetting(sSection, sEntry, vSetting)

                    sSection = "Settings\ToolWindows"
                    sEntry = "AutoHidesCodeFlow"
                    vSetting = IIf(g_oCodeFlow.Window.AutoHides() = True, 1, 0)

                    .SaveSetting(sSection, sEntry, vSetting)
                End If
            End If

            If Not (g_oDesignerExplorer Is Nothing) Then
                If g_oDesignerExplorer.IsCreated Then
                    sSection = "Settings\ToolWindows"
                    sEntry = "ShowControlsTree"
                    vSetting = IIf(g_oDesignerExplorer.IsVisible() = True, 1, 0)

                    .SaveSetting(sSection, sEntry, vSetting)

                    sEntry = "Settings\ToolWindows"
                    sSection = "AutoHidesControlsTree"
                    vSetting = IIf(g_oDesignerExplorer.AutoHides() = True, 1, 0)

                    .SaveSetting(sEntry, sSection, vSetting)
                End If
            End If

            If Not (g_oSpChecker Is Nothing) Then
                If g_oSpChecker.IsCreated Then
                    sSection = "Settings\ToolWindows"
                    sEntry = "ShowSpellingChecker"
                    vSetting = IIf(g_oSpChecker.IsVisible() = True, 1, 0)

                    .SaveSetting(sSection, sEntry, vSetting)

                    sEntry = "Settings\ToolWindows"
                    sSection = "AutoHidesSpellingChecker"
                    vSetting = IIf(g_oSpChecker.AutoHides() = True, 1, 0)

                    .SaveSetting(sEntry, sSection, vSetting)
                End If
            End If

            If Not (g_oCodeAnalyzer Is Nothing) Then
                If g_oCodeAnalyzer.IsCreated Then
                    sSection = "Settings\ToolWindows"
                    sEntry = "ShowCodeAnalyzer"
                    vSetting = IIf(g_oCodeAnalyzer.IsVisible() = True, 1, 0)

                    .SaveSetting(sSection, sEntry, vSetting)

                    sEntry = "Settings\ToolWindows"
                    sSection = "AutoHidesCodeAnalyzer"
                    vSetting = IIf(g_oCodeAnalyzer.AutoHides() = True, 1, 0)

                    .SaveSetting(sEntry, sSection, vSetting)
                End If
            End If

            ' Designer Analyzer
            If Not (g_oDesignerAnalyzer Is Nothing) Then
                If g_oDesignerAnalyzer.IsCreated Then
                    sSection = "Settings\ToolWindows"
                    sEntry = "ShowDesignerAnalyzer"
                    vSetting = IIf(g_oDesignerAnalyzer.IsVisible() = True, 1, 0)

                    .SaveSetting(sSection, sEntry, vSetting)

                    sEntry = "Settings\ToolWindows"
                    sSection = "AutoHidesDesignerAnalyzer"
                    vSetting = IIf(g_oDesignerAnalyzer.AutoHides() = True, 1, 0)

                    .SaveSetting(sEntry, sSection, vSetting)
                End If
            End If

            ' The code library is saved from g_oCodeLibrary, while ToolWindowsRestore gates it on
            ' g_oCodeManagers and reopens it through ShowCodeLibraryManager.
            If Not (g_oCodeLibrary Is Nothing) Then
                If g_oCodeLibrary.IsCreated Then
                    sSection = "Settings\ToolWindows"
                    sEntry = "ShowCodeLibrary"
                    vSetting = IIf(g_oCodeLibrary.IsVisible() = True, 1, 0)

                    .SaveSetting(sSection, sEntry, vSetting)

                    sEntry = "Settings\ToolWindows"
                    sSection = "AutoHidesCodeLibrary"
                    vSetting = IIf(g_oCodeLibrary.AutoHides() = True, 1, 0)

                    .SaveSetting(sEntry, sSection, vSetting)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Builds a fresh commandbar system and calls Initialize on it; a failure is reported, not
    ''' rethrown, so the field may hold a partly initialised instance.
    ''' </summary>
    Private Sub _InitializeExistingCommandbars()

        Try

            m_oMainCommandbar = New AppCommandbars.CommandbarSystem()
            m_oMainCommandbar.Initialize()

        Catch oEx As Exception

            Globals.Utils.ExceptionMessage("Exception while initializing the CodeSMART commandbars.", oEx)

        End Try

    End Sub

    ''' <summary>
    ''' Resolves the folder holding the connector DLL into g_sAppPath, always ending in a backslash.
    ''' A stored AppPath is kept only while SyvoRix.CodeSMART10.Connector.dll is found in it;
    ''' otherwise the running assembly's folder is used and written back, so a moved install
    ''' corrects the setting on the next load.
    ''' </summary>
    Private Sub _InitAppPath()

        Try

            ' Requires g_oAppSettings_HKCU; if it is Nothing the Catch reports the error and
            ' g_sAppPath is left unchanged.
            g_sAppPath = g_oAppSettings_HKCU.GetSetting("Settings", "AppPath", "")

            If g_sAppPath.Length = 0 Then

                ' For example, "C:\Tools\CS\SyvoRix.CodeSMART10.Connector.dll" becomes
                ' "C:\Tools\CS" after the cut at the last backslash, then "C:\Tools\CS\".
                g_sAppPath = Me.GetType().Assembly.Location
                ' LastIndexOf finds the last backslash, so Substring keeps everything before it
                ' and drops the file name.
                g_sAppPath = g_sAppPath.Substring(0, g_sAppPath.LastIndexOf("\"))
                If Not g_sAppPath.EndsWith("\") Then
                    g_sAppPath = g_sAppPath + "\"
                End If
                ' The computed folder is saved so later loads take the stored branch below.
                g_oAppSettings_HKCU.SaveSetting("Settings", "AppPath", g_sAppPath)

            Else

                ' The stored value may lack the trailing backslash, so it is added before the file
                ' name is appended; C:\Tools\CS becomes C:\Tools\CS\ and the probe then checks
                ' C:\Tools\CS\SyvoRix.CodeSMART10.Connector.dll.
                If Not g_sAppPath.EndsWith("\") Then
                    g_sAppPath = g_sAppPath + "\"
                End If

                ' A stored folder without the DLL is treated as stale and replaced by the running
                ' assembly's folder, which is then saved.
                If Not IO.File.Exists(g_sAppPath + "SyvoRix.CodeSMART10.Connector.dll") Then
                    g_sAppPath = Me.GetType().Assembly.Location
                    g_sAppPath = g_sAppPath.Substring(0, g_sAppPath.LastIndexOf("\"))
                    If Not g_sAppPath.EndsWith("\") Then
                        g_sAppPath = g_sAppPath + "\"
                    End If
                    g_oAppSettings_HKCU.SaveSetting("Settings", "AppPath", g_sAppPath)
                End If

            End If

        Catch oEx As Exception

            Globals.Utils.ExceptionMessage("Exception initializing the application path.", oEx)

        End Try

    End Sub

    ''' <summary>
    ''' Creates a DAO workspace on the given engine and appends it to the engine's Workspaces
    ''' collection. Returns True on failure, the opposite sense of _InitDataObjects; both steps are
    ''' tried even if the first fails, and each failure is reported separately.
    ''' </summary>
    Private Function _InitDataObjects_Helper(ByVal my_dbengine As DAO._DBEngine) As Boolean

        Dim bError As Boolean = False

        Try

            ' The name is CodeSMART followed by the current time run through the hhmmsssss format,
            ' so loads at different times get different names; Missing.Value leaves the last
            ' optional COM argument unspecified.
            g_oWorkspace = my_dbengine.CreateWorkspace("CodeSMART" & _
                            Format$(Now(), "hhmmsssss").Trim() _
                                , "Admin", "", _
                                    Missing.Value)

        Catch oEx As Exception

            Globals.Utils.ExceptionMessage("Exception while creating the DAO workspace.", oEx)
            bError = True

        End Try

        Try

            ' Runs even when the creation above failed, appending whatever g_oWorkspace holds at
            ' that point.
            my_dbengine.Workspaces.Append(g_oWorkspace)

        Catch oEx As Exception

            Globals.Utils.ExceptionMessage("Exception while appending to the workspaces collection.", oEx)
            bError = True

        End Try

        Return bError

    End Function

    ''' <summary>
    ''' Chooses a DAO engine and creates the shared workspace on it, returning True on success. With
    ''' DontUsePrivDBEngine at 0, PrivDBEngine is tried first; if it cannot be created, DBEngine is
    ''' tried and, when that succeeds, DontUsePrivDBEngine is saved as 1 so later loads go straight
    ''' to the Else branch.
    ''' </summary>
    Private Function _InitDataObjects() As Boolean

        Dim bError As Boolean

        Try

            If Not CBool(g_oAppSettings_HKCU.GetSetting("Settings", "DontUsePrivDBEngine", 0)) Then

                Try
                    g_oPrivDBEngine = New DAO.PrivDBEngine
                Catch oEx As Exception
                    ' This failure is silent: it only switches to the DBEngine fallback below.
                    bError = True
                End Try

                If Not bError Then
                    bError = _InitDataObjects_Helper(g_oPrivDBEngine)
                    ' Once PrivDBEngine exists its workspace result is returned directly; a
                    ' workspace failure here does not fall back to DBEngine.
                    Return Not bError
                End If

                ' Reset so that the fallback's own construction failure can be detected.
                bError = False

                Try
                    g_oDBEngine = New DAO.DBEngine
                Catch oEx As Exception
                    Globals.Utils.ExceptionMessage("Exception while creating the PrivDBEngine and DBEngine objects")
                    bError = True
                End Try

                ' Exit Function returns the Boolean default, False, meaning failure, and the flag
                ' is not saved in that case.
                If bError Then Exit Function

                ' Saved before the workspace is made, so the flag sticks even if the helper then
                ' fails.
                g_oAppSettings_HKCU.SaveSetting("Settings", "DontUsePrivDBEngine", 1)

                bError = _InitDataObjects_Helper(g_oDBEngine)
                Return Not bError

            Else

                Try
                    g_oDBEngine = New DAO.DBEngine
                Catch oEx As Exception
                    Globals.Utils.ExceptionMessage("Exception while creating the DBEngine object")
                    bError = True
                End Try

                ' The helper runs only when DBEngine was created; bError then carries its failure
                ' result.
                If Not bError Then
                    bError = _InitDataObjects_Helper(g_oDBEngine)
                End If

            End If

        Catch oEx As Exception

            Globals.Utils.ExceptionMessage("Exception while initializing the Data objects.", oEx)
            bError = True

        End Try

        ' True only when an engine and its workspace were both made; the outer Catch covers
        ' settings reads or conversions that throw.
        Return Not bError

    End Function


    ''' <summary>
    ''' Constructs every tool-window subsystem into its global. All take the DTE, the add-in
    ''' instance and both settings objects; most also take g_oWorkspace and several take
    ''' g_oDbServer's gDbTeam or gDbCode, so this must run after the data objects and the database
    ''' server exist. Everything sits in one Try, so a constructor that throws leaves all later
    ''' globals unassigned.
    ''' </summary>
    Private Sub _InitToolWindows()

        Try

            ' extended find/replace
            g_oExtFind =
                New ExtFind.ExtendedFind(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace)

            ' References window (XREFs)
            g_oXRefs =
                New FindRefs.CrossReferences(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace)

            ' Strings Review
            g_oRevStr =
                New FindRefs.ReviewStrings(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace)

            ' XML comments analyzer
            g_oXMLAnalyzer =
                New XmlAnalyzer.XmlAnalyzer(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                                g_oWorkspace, g_oDbServer.gDbTeam, g_oDbServer.gDbCode)

            ' Bookmarks browser
            g_oBmk =
            New FindRefs.BookmarksBrowser(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace)

            ' Code Flow
            g_oCodeFlow =
                New Connector.CodeFlow(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM)

            ' A non-zero Subsystems\DisableDesignerExplorer skips the designer explorer; its
            ' global then stays as it was, and every other method here null-checks it before use.
            If Not CBool(g_oAppSettings_HKCU.GetSetting("Subsystems", "DisableDesignerExplorer", 0)) Then
                g_oDesignerExplorer = _
                    New Various.SubsystemDesigner.DesignerExplorer(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
            End If

            ' The spelling checker, code analyzer and designer analyzer are always created, each
            ' with the workspace and, for the two analyzers, the team database.
            g_oSpChecker = _
                New SpChecker.SpellingChecker(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace)


            g_oCodeAnalyzer = _
                New CodeAnalyzer.CodeAnalyzer(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbTeam, g_oWorkspace)

            g_oDesignerAnalyzer = _
                New DesignerAnalyzer.CDesigner(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam)

            ' Preview XML can be disabled the same way and is the only window built on
            ' g_oCodeEngine, which must already be set when this runs.
            If Not CBool(g_oAppSettings_HKCU.GetSetting("Subsystems", "DisablePreviewXMLComments", 0)) Then
                g_oPreviewXML =
                    New Various.SubsystemPreviewXML.PreviewXML(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oCodeEngine)
            End If

        Catch oEx As Exception

            ' One message covers every constructor above, since they share this Try.
            Globals.Utils.ExceptionMessage("Exception while initializing the CodeSMART toolwindows.", oEx)

        End Try

    End Sub

    ''' <summary>
    ''' Shuts down the commandbars, writes one last setting and drops the keyboard shortcuts and
    ''' both settings objects. Once the settings are Nothing, ToolWindowsSave returns at once and
    ''' StopEngine skips its own save, so anything that still writes settings must run before this.
    ''' </summary>
    Public Sub StopEngine_UISetup()

        ' ###########################################################################################
        ' Called when SyvoRix unloads **only when Visual Studio** is being used
        '############################################################################################
        ' Use this function to add all termination code that applies *only to the Visual Studio UI*.
        ' COMMON termination code (that applies to both Visual Studio AND the Command Line UI should
        ' still go into the StopEngine_Common() procedure. Note that this procedure will be called
        ' AFTER the StopEngine_Common() procedure!
        '############################################################################################

        _ShutdownCommandbars()

        ' Requires both settings objects; nothing in this method catches, so a Nothing here throws
        ' to the caller.
        g_oAppSettings_HKCU.SaveSetting("Settings", "LastOutputPanePos", g_oAppSettings_HKLM.LastApiError)

        ' Releasing the settings last lets _ShutdownCommandbars and the save above still use them.
        g_oKeybShortcuts = Nothing
        g_oAppSettings_HKCU = Nothing
        g_oAppSettings_HKLM = Nothing

    End Sub

    ''' <summary>
    ''' Common teardown. Each subsystem is shut down in its own Try whose Finally sets the global to
    ''' Nothing, so a failing Shutdown neither stops the rest nor leaves the object reachable;
    ''' errors here are swallowed without a message.
    ''' </summary>
    Public Sub StopEngine()

        ' ###########################################################################################
        ' Called when SyvoRix unloads from Visual Studio AND IN the CodeSMART Command Line UI
        ' (which is a console app), that is, it should happen at *both* on CodeSMART unload.
        '############################################################################################
        ' Use this function to add all termination code that applies to *both* Visual Studio AND
        ' the Command Line UI.

        tmrSplash = Nothing

        ' Shutdown the main windowing events (only COMMON code goes here)
        ' ###############################################################

        Try
            ' Window events are shut down first so no activation or closing handler runs against
            ' subsystems being released below.
            If Not m_oWindowEvents Is Nothing Then m_oWindowEvents.Shutdown()
        Catch
        Finally
            m_oWindowEvents = Nothing
        End Try

        ' Guarded because StopEngine_UISetup may already have released the per-user settings.
        If g_oAppSettings_HKCU IsNot Nothing Then
            g_oAppSettings_HKCU.SaveSetting("Settings", "LastOutputPanePos", g_oAppSettings_HKLM.LastApiError)
        End If

        ' Assigning Nothing to these WithEvents fields detaches the solution, command and debugger
        ' handlers, so no IDE event reaches code whose globals are released below.
        m_evtSol = Nothing
        m_oCmdEvents = Nothing
        m_oDebuggerEvents = Nothing

        Try
            If Not g_oAutoText Is Nothing Then g_oAutoText.Shutdown()
        Catch
        Finally
            g_oAutoText = Nothing
        End Try

        ' The auto-brackets object has no shutdown step here; it is only released.
        g_oAutoBrackets = Nothing

        Try
            If Not g_WindowHandler Is Nothing Then g_WindowHandler.Shutdown()
        Catch
        Finally
            g_WindowHandler = Nothing
        End Try

        Try
            If Not g_oCodeEngine Is Nothing Then g_oCodeEngine.Shutdown()
        Catch
        Finally
            g_oCodeEngine = Nothing
        End Try

        Try
            ' Auto-save, auto-backup and offline update are stopped with FullStop rather than
            ' Shutdown.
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
            ' A failure to remove the hook is ignored so the remaining teardown still runs.
            KeyboardHook.KeyboardHook.RemoveKeyboardHook()
        Catch
        End Try

        Try
            ' Safe to repeat after StopEngine_UISetup, because _ShutdownCommandbars checks
            ' m_oMainCommandbar for Nothing and clears it after a normal shutdown.
            _ShutdownCommandbars()
        Catch
        End Try

        Try
            ' _DestroyToolWindows reports its own per-window errors; this Try only guards the call
            ' itself.
            _DestroyToolWindows()
        Catch
        End Try

        Try
            If Not g_oCodeWindowHook Is Nothing Then g_oCodeWindowHook.Shutdown()
        Catch
        Finally
            g_oCodeWindowHook = Nothing
        End Try

        Try
            ' The tool-window manager is shut down after _DestroyToolWindows has released the
            ' individual windows.
            If Not g_oToolWindows Is Nothing Then g_oToolWindows.Shutdown()
        Catch
        Finally
            g_oToolWindows = Nothing
        End Try

        Try
            If Not (m_IdeStatusBar Is Nothing) Then
                ' The unload message is written after every subsystem has been released; the
                ' Finally drops the status bar even if writing fails.
                m_IdeStatusBar.SetText("CodeSMART successfully unloaded.")
            End If
        Catch
        Finally
            m_IdeStatusBar = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Reopens each tool window only when two stored values both compare equal to True: its flag
    ''' under Settings\ToolWindowsRestore and the Show entry ToolWindowsSave wrote under
    ''' Settings\ToolWindows. The window is then shown, its AutoHides restored and AdjustSizeIfNull
    ''' called on it. Each window has its own inner Try, so one failing window does not stop the
    ''' others; the outer Try catches failures such as g_oAppSettings_HKCU being Nothing.
    ''' </summary>
    Public Sub ToolWindowsRestore()

        ' Restore our toolwindows, if the user closed Visual Studio.NET with them visible. This information
        ' was save when the user triggered the CsAddin_OnBeginShutDown event in Connect.vb.

        Try
            With g_oAppSettings_HKCU

                Dim sSection As String
                Dim sEntry As String
                Dim vDefault As Object

                If Not (g_oCodeManagers Is Nothing) Then
                    sSection = "Settings\ToolWindowsRestore"
                    sEntry = "CodeLibraryExplorer"
                    vDefault = 0

                    ' Restore-flag names differ from the Show names: CodeLibraryExplorer here
                    ' against ShowCodeLibrary below, or Find&Replace1 against ShowExtFind1 for the
                    ' first find window.
                    If .GetSetting(sSection, sEntry, vDefault) = True Then

                        sEntry = "Settings\ToolWindows"
                        sSection = "ShowCodeLibrary"
                        vDefault = 0

                        If .GetSetting(sEntry, sSection, vDefault) = True Then
                            Try
                                ' The code library is opened through g_oCodeManagers, but its
                                ' auto-hide state and size are applied to g_oCodeLibrary, so that
                                ' global must be set once the manager is shown; otherwise the
                                ' inner Catch absorbs the failure.
                                g_oCodeManagers.ShowCodeLibraryManager()

                                sEntry = "Settings\ToolWindows"
                                sSection = "AutoHidesCodeLibrary"
                                vDefault = 0

                                g_oCodeLibrary.AutoHides = .GetSetting(sEntry, sSection, vDefault)

                                ' Uses g_oToolWindows; if it is Nothing the inner Catch absorbs
                                ' the error after the window has already been shown.
                                g_oToolWindows.AdjustSizeIfNull(g_oCodeLibrary.Window)
                            Catch
                            End Try
                        End If

                    End If
                End If

                ' *********************************************************************

                If Not (g_oSpChecker Is Nothing) Then
                    ' Here sEntry holds the section and sSection the entry; the call passes them
                    ' in matching order, so the keys read are Settings\ToolWindowsRestore and
                    ' SpellingChecker.
                    sEntry = "Settings\ToolWindowsRestore"
                    sSection = "SpellingChecker"
                    vDefault = 0

                    If .GetSetting(sEntry, sSection, vDefault) = True Then

                        sSection = "Settings\ToolWindows"
                        sEntry = "ShowSpellingChecker"
                        vDefault = 0

                        If .GetSetting(sSection, sEntry, vDefault) = True Then
                            Try
                                g_oSpChecker.ShowResults(True)

                                sSection = "Settings\ToolWindows"
                                sEntry = "AutoHidesSpellingChecker"
                                vDefault = 0

                                g_oSpChecker.AutoHides = .GetSetting(sSection, sEntry, vDefault)

                                g_oToolWindows.AdjustSizeIfNull(g_oSpChecker.Window)
                            Catch
                            End Try
                        End If

                    End If
                End If

                ' *********************************************************************

                If Not (g_oCodeAnalyzer Is Nothing) Then
                    sSection = "Settings\ToolWindowsRestore"
                    sEntry = "CodeAnalyzer"
                    vDefault = 0

                    If .GetSetting(sSection, sEntry, vDefault) = True Then

                        sEntry = "Settings\ToolWindows"
                        sSection = "ShowCodeAnalyzer"
                        vDefault = 0

                        If .GetSetting(sEntry, sSection, vDefault) = True Then
                            Try
                                g_oCodeAnalyzer.ShowResults(True)

                                sEntry = "Settings\ToolWindows"
                                sSection = "AutoHidesCodeAnalyzer"
                                vDefault = 0

                                g_oCodeAnalyzer.AutoHides = .GetSetting(sEntry, sSection, vDefault)

                                g_oToolWindows.AdjustSizeIfNull(g_oCodeAnalyzer.Window)
                            Catch
                            End Try
                        End If

                    End If
                End If

                ' *********************************************************************

                ' Designer Analyzer
                If Not (g_oDesignerAnalyzer Is Nothing) Then
                    sSection = "Settings\ToolWindowsRestore"
                    sEntry = "DesignerAnalyzer"
                    vDefault = 0

                    If .GetSetting(sSection, sEntry, vDefault) = True Then

                        sEntry = "Settings\ToolWindows"
                        sSection = "ShowDesignerAnalyzer"
                        vDefault = 0

                        If .GetSetting(sEntry, sSection, vDefault) = True Then
                            Try
                                g_oDesignerAnalyzer.ShowResults(True)

                                sEntry = "Settings\ToolWindows"
                                sSection = "AutoHidesDesignerAnalyzer"
                                vDefault = 0

                                g_oDesignerAnalyzer.AutoHides = .GetSetting(sEntry, sSection, vDefault)

                                g_oToolWindows.AdjustSizeIfNull(g_oDesignerAnalyzer.Window)
                            Catch
                            End Try
                        End If

                    End If
                End If
                ' *********************************************************************

                If Not (g_oRevStr Is Nothing) Then
                    sSection = "Settings\ToolWindowsRestore"
                    sEntry = "ReviewString"
                    vDefault = 0

                    If .GetSetting(sSection, sEntry, vDefault) = True Then

                        sEntry = "Settings\ToolWindows"
                        sSection = "ShowRevStr"
                        vDefault = 0

                        If .GetSetting(sEntry, sSection, vDefault) = True Then
                            Try
                                g_oRevStr.ShowResults(True)

                                sEntry = "Settings\ToolWindows"
                                sSection = "AutoHidesRevStr"
                                vDefault = 0

                                g_oRevStr.AutoHides = .GetSetting(sEntry, sSection, vDefault)

                                g_oToolWindows.AdjustSizeIfNull(g_oRevStr.Window)
                            Catch
                            End Try
                        End If

                    End If
                End If

                ' *********************************************************************

                If Not (g_oXMLAnalyzer Is Nothing) Then
                    sSection = "Settings\ToolWindowsRestore"
                    sEntry = "XMLAnalyzer"
                    vDefault = 0

                    If .GetSetting(sSection, sEntry, vDefault) = True Then

                        sEntry = "Settings\ToolWindows"
                        sSection = "ShowXMLAnalyzer"
                        vDefault = 0

                        If .GetSetting(sEntry, sSection, vDefault) = True Then
                            Try
                                g_oXMLAnalyzer.ShowResults(True)

                                sEntry = "Settings\ToolWindows"
                                sSection = "AutoHidesXMLAnalyzer"
                                vDefault = 0

                                g_oXMLAnalyzer.AutoHides = .GetSetting(sEntry, sSection, vDefault)

                                g_oToolWindows.AdjustSizeIfNull(g_oXMLAnalyzer.Window)
                            Catch
                            End Try
                        End If

                    End If
                End If

                ' *********************************************************************

                If Not (g_oPreviewXML Is Nothing) Then
                    sSection = "Settings\ToolWindowsRestore"
                    sEntry = "XMLPreview"
                    vDefault = 0

                    If .GetSetting(sSection, sEntry, vDefault) = True Then

                        sEntry = "Settings\ToolWindows"
                        sSection = "ShowPreviewXML"
                        vDefault = 0

                        If .GetSetting(sEntry, sSection, vDefault) = True Then
                            Try
                                ' Preview XML's ShowResults takes no argument, unlike the other
                                ' windows restored here.
                                g_oPreviewXML.ShowResults()

                                sEntry = "Settings\ToolWindows"
                                sSection = "AutoHidesPreviewXML"
                                vDefault = 0

                                g_oPreviewXML.AutoHides = .GetSetting(sEntry, sSection, vDefault)

                                g_oToolWindows.AdjustSizeIfNull(g_oPreviewXML.Window)
                            Catch
                            End Try
                        End If

                    End If
                End If

                ' *********************************************************************

                If Not (g_oBmk Is Nothing) Then
                    sSection = "Settings\ToolWindowsRestore"
                    sEntry = "FindBookmarks"
                    vDefault = 0

                    If .GetSetting(sSection, sEntry, vDefault) = True Then

                        sEntry = "Settings\ToolWindows"
                        sSection = "ShowBmk"
                        vDefault = 0

                        If .GetSetting(sEntry, sSection, vDefault) = True Then
                            Try
                                g_oBmk.ShowResults(True)

                                sEntry = "Settings\ToolWindows"
                                sSection = "AutoHidesBmk"
                                vDefault = 0

                                g_oBmk.AutoHides = .GetSetting(sEntry, sSection, vDefault)

                                g_oToolWindows.AdjustSizeIfNull(g_oBmk.Window)
                            Catch
                            End Try
                        End If

                    End If
                End If

                ' *********************************************************************

                If Not (g_oCodeFlow Is Nothing) Then
                    sSection = "Settings\ToolWindowsRestore"
                    sEntry = "CodeFlowExplorer"
                    vDefault = 0

                    If .GetSetting(sSection, sEntry, vDefault) = True Then

                        sEntry = "Settings\ToolWindows"
                        sSection = "ShowCodeFlow"
                        vDefault = 0

                        If .GetSetting(sEntry, sSection, vDefault) = True Then
                            Try
                                ' Code flow and designer explorer open through ShowWindow, and
                                ' code flow's auto-hide is set on its Window object.
                                g_oCodeFlow.ShowWindow()

                                sSection = "Settings\ToolWindows"
                                sEntry = "AutoHidesCodeFlow"
                                vDefault = 0

                                g_oCodeFlow.Window.AutoHides = .GetSetting(sSection, sEntry, vDefault)

                                g_oToolWindows.AdjustSizeIfNull(g_oCodeFlow.Window)
                            Catch
                            End Try
                        End If

                    End If
                End If

                ' *********************************************************************

                If Not (g_oDesignerExplorer Is Nothing) Then
                    sSection = "Settings\ToolWindowsRestore"
                    sEntry = "DesignerExplorer"
                    vDefault = 0

                    If .GetSetting(sSection, sEntry, vDefault) = True Then

                        sEntry = "Settings\ToolWindows"
                        sSection = "ShowControlsTree"
                        vDefault = 0

                        If .GetSetting(sEntry, sSection, vDefault) = True Then
                            Try
                                g_oDesignerExplorer.ShowWindow()

                                sSection = "Settings\ToolWindows"
                                sEntry = "AutoHidesControlsTree"
                                vDefault = 0

                                g_oDesignerExplorer.AutoHides = .GetSetting(sSection, sEntry, vDefault)

                                g_oToolWindows.AdjustSizeIfNull(g_oDesignerExplorer.Window)
                            Catch
                            End Try
                        End If

                    End If
                End If

                ' *********************************************************************

                If Not (g_oXRefs Is Nothing) Then
                    sSection = "Settings\ToolWindowsRestore"
                    sEntry = "FindReferences"
                    vDefault = 0

                    If .GetSetting(sSection, sEntry, vDefault) = True Then

                        sEntry = "Settings\ToolWindows"
                        sSection = "ShowFindRefs"
                        vDefault = 0

                        If .GetSetting(sEntry, sSection, vDefault) = True Then
                            Try
                                g_oXRefs.ShowResults(True)

                                sEntry = "Settings\ToolWindows"
                                sSection = "AutoHidesFindRefs"
                                vDefault = 0

                                g_oXRefs.AutoHides = .GetSetting(sEntry, sSection, vDefault)

                                g_oToolWindows.AdjustSizeIfNull(g_oXRefs.Window)
                            Catch
                            End Try
                        End If

                    End If
                End If

                ' *********************************************************************

                If Not (g_oExtFind Is Nothing) Then
                    sSection = "Settings\ToolWindowsRestore"
                    sEntry = "Find&Replace1"
                    vDefault = 0

                    If .GetSetting(sSection, sEntry, vDefault) = True Then

                        sEntry = "Settings\ToolWindows"
                        sSection = "ShowExtFind1"
                        vDefault = 0

                        If .GetSetting(sEntry, sSection, vDefault) = True Then
                            Try
                                ' The two find windows are restored independently by index, each
                                ' with its own flags, auto-hide entry and AdjustSizeIfNull call on
                                ' Window1 or Window2.
                                g_oExtFind.ShowResults(1, True)

                                sEntry = "Settings\ToolWindows"
                                sSection = "AutoHidesExtFind1"
                                vDefault = 0

                                g_oExtFind.AutoHides(1) = .GetSetting(sEntry, sSection, vDefault)

                                g_oToolWindows.AdjustSizeIfNull(g_oExtFind.Window1)
                            Catch
                            End Try
                        End If

                    End If
                End If

                ' *********************************************************************

                If Not (g_oExtFind Is Nothing) Then
                    sSection = "Settings\ToolWindowsRestore"
                    sEntry = "Find&Replace2"
                    vDefault = 0

                    If .GetSetting(sSection, sEntry, vDefault) = True Then

                        sEntry = "Settings\ToolWindows"
                        sSection = "ShowExtFind2"
                        vDefault = 0

                        If .GetSetting(sEntry, sSection, vDefault) = True Then
                            Try
                                g_oExtFind.ShowResults(2, True)

                                sEntry = "Settings\ToolWindows"
                                sSection = "AutoHidesExtFind2"
                                vDefault = 0

                                g_oExtFind.AutoHides(2) = .GetSetting(sEntry, sSection, vDefault)

                                g_oToolWindows.AdjustSizeIfNull(g_oExtFind.Window2)
                            Catch
                            End Try
                        End If

                    End If
                End If

            End With

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Shuts down and releases the commandbar system. The field is cleared only when Shutdown
    ''' returns normally; if it throws, the error is reported and the field keeps the instance, so a
    ''' later call tries Shutdown again.
    ''' </summary>
    Private Sub _ShutdownCommandbars()

        ' Shutdown our commandbars

        Try

            If Not m_oMainCommandbar Is Nothing Then
                m_oMainCommandbar.Shutdown()
                m_oMainCommandbar = Nothing
            End If

        Catch oEx As Exception

            Globals.Utils.ExceptionMessage("Exception while cleaning the CodeSMART commandbars.", oEx)

        End Try

    End Sub

    ''' <summary>
    ''' Shuts down every tool-window global in turn. A failure is reported through ExceptionMessage,
    ''' and the global is set to Nothing after its Try whether or not Shutdown succeeded, so each is
    ''' released either way and the next window is still processed.
    ''' </summary>
    Private Sub _DestroyToolWindows()

        If Not g_oExtFind Is Nothing Then
            Try
                g_oExtFind.Shutdown()
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Extended Find.", oEx)
            End Try
            g_oExtFind = Nothing
        End If

        If Not g_oXRefs Is Nothing Then
            Try
                g_oXRefs.Shutdown()
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Find References.", oEx)
            End Try
            g_oXRefs = Nothing
        End If

        If Not g_oRevStr Is Nothing Then
            Try
                g_oRevStr.Shutdown()
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Strings Review.", oEx)
            End Try
            g_oRevStr = Nothing
        End If

        If Not g_oXMLAnalyzer Is Nothing Then
            Try
                g_oXMLAnalyzer.Shutdown()
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Code Commenting Analyzer.", oEx)
            End Try
            g_oXMLAnalyzer = Nothing
        End If

        If Not g_oPreviewXML Is Nothing Then
            Try
                g_oPreviewXML.Shutdown()
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the XML Comments Preview.", oEx)
            End Try
            g_oPreviewXML = Nothing
        End If

        If Not g_oBmk Is Nothing Then
            Try
                g_oBmk.Shutdown()
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Bookmarks.", oEx)
            End Try
            g_oBmk = Nothing
        End If

        If Not g_oCodeFlow Is Nothing Then
            Try
                g_oCodeFlow.Shutdown()
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Code Flow.", oEx)
            End Try
            g_oCodeFlow = Nothing
        End If

        If Not g_oDesignerExplorer Is Nothing Then
            Try
                g_oDesignerExplorer.Shutdown()
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Designer Explorer.", oEx)
            End Try
            g_oDesignerExplorer = Nothing
        End If

        If Not g_oSpChecker Is Nothing Then
            Try
                g_oSpChecker.Shutdown()
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Spelling Checker.", oEx)
            End Try
            g_oSpChecker = Nothing
        End If

        If Not g_oCodeAnalyzer Is Nothing Then
            Try
                g_oCodeAnalyzer.Shutdown()
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Code Analyzer.", oEx)
            End Try
            g_oCodeAnalyzer = Nothing
        End If

        If Not g_oDesignerAnalyzer Is Nothing Then
            Try
                g_oDesignerAnalyzer.Shutdown()
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Designer Analyzer.", oEx)
            End Try
            g_oDesignerAnalyzer = Nothing
        End If

        ' The code library global is released here as well, alongside the windows built by
        ' _InitToolWindows.
        If Not g_oCodeLibrary Is Nothing Then
            Try
                g_oCodeLibrary.Shutdown()
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Code Library Explorer.", oEx)
            End Try
            g_oCodeLibrary = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Precondition: m_oMainCommandbar must already be set, as after StartEngine_UISetup; with
    ''' Nothing this call throws a NullReferenceException to the caller.
    ''' </summary>
    Public Sub ToolbarsRestoreVisibility()

        ' Restore the visibility of our commandbars, if the user uninstalled CodeSMART and the toolbars where visible.
        ' This information was saved in the UnInstallSvc COM object, upon uninstall, and read when the user reinstalls
        ' CodeSMART.

        m_oMainCommandbar.RestoreVisibility()

    End Sub

    ''' <summary>
    ''' Forwards a command name to the commandbar system; calls that arrive before setup or after
    ''' shutdown are dropped silently.
    ''' </summary>
    Public Sub HandleCommand(CmdName As String)
        If m_oMainCommandbar IsNot Nothing Then
            m_oMainCommandbar.HandleCommand(CmdName)
        End If
    End Sub

    ''' <summary>
    ''' Scans the Languages table in the personal code database (bTeam False) or the team database
    ''' (bTeam True) and appends rows for Visual C++, HTML, XML and SQL when no row has that name.
    ''' Names match after trimming and lower-casing, so a stored " Visual C++ " counts as present.
    ''' </summary>
    Private Sub _MakeSureDatabaseHasAllLanguages(ByVal bTeam As Boolean)

        Dim oLangs As DAO.Recordset = Nothing
        Dim sLangName As String = ""
        Dim bHasIta As Boolean = False
        Dim bHasHtml As Boolean = False
        Dim bHasXml As Boolean = False
        Dim bHasSql As Boolean = False
        Dim bHasCss As Boolean = False
        Dim bHasVbj As Boolean = False

        ' Nothing happens unless the server reports its databases opened.
        If Not g_oDbServer.InsureDbOpened(False) Then Exit Sub

        If bTeam = False Then
            ' A table-type recordset over Languages; the loop below walks it from the first row to
            ' EOF.
            oLangs = g_oDbServer.gDbCode.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenTable)
        Else
            oLangs = g_oDbServer.gDbTeam.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenTable)
        End If

        If Not (oLangs Is Nothing) Then

            With oLangs

                While Not .EOF

                    ' Rows whose Name is DBNull are skipped rather than converted.
                    If Not IsDBNull(.Fields("Name").Value) Then

                        sLangName = CStr(.Fields("Name").Value)

                        If sLangName.Trim.ToLower.Equals("visual c++") Then
                            bHasIta = True
                        ElseIf sLangName.Trim.ToLower.Equals("html") Then
                            bHasHtml = True
                        ElseIf sLangName.Trim.ToLower.Equals("xml") Then
                            bHasXml = True
                        ElseIf sLangName.Trim.ToLower.Equals("sql") Then
                            bHasSql = True
                        ElseIf sLangName.Trim.ToLower.Equals("css") Then
                            bHasCss = True
                        ElseIf sLangName.Trim.ToLower.Equals("visual j#") Then
                            bHasVbj = True
                        End If

                    End If

                    .MoveNext()

                End While

                ' Each missing language is added in its own block, so one failed insert does not
                ' stop the next.
                If bHasIta = False Then

                    ' On Error Resume Next skips any failing statement in this block, so a failed
                    ' MoveFirst still lets AddNew and Update run; On Error GoTo 0 then restores
                    ' normal error raising.
                    On Error Resume Next

                    .MoveFirst()
                    .MoveLast()
                    .AddNew()
                    .Fields("Name").Value = "Visual C++"
                    ' Only the team database gets SupportsEH and LangType; each added language
                    ' gets its own fixed LangType, from 3 for Visual C++ up to 6 for SQL.
                    If bTeam = True Then
                        .Fields("SupportsEH").Value = 0
                        .Fields("LangType").Value = 3
                    End If
                    ' Commits the new row before the next language block starts.
                    .Update(1, True)

                    On Error GoTo 0

                End If

                If bHasHtml = False Then

                    On Error Resume Next

                    .MoveFirst()
                    .MoveLast()
                    .AddNew()
                    .Fields("Name").Value = "HTML"
                    If bTeam = True Then
                        .Fields("SupportsEH").Value = 0
                        .Fields("LangType").Value = 4
                    End If
                    .Update(1, True)

                    On Error GoTo 0

                End If

                If bHasXml = False Then

                    On Error Resume Next

                    .MoveFirst()
                    .MoveLast()
                    .AddNew()
                    .Fields("Name").Value = "XML"
                    If bTeam = True Then
                        .Fields("SupportsEH").Value = 0
                        .Fields("LangType").Value = 5
                    End If
                    .Update(1, True)

                    On Error GoTo 0

                End If

                If bHasSql = False Then

                    On Error Resume Next

                    .MoveFirst()
                    .MoveLast()
                    .AddNew()
                    .Fields("Name").Value = "SQL"
                    If bTeam = True Then
                        .Fields("SupportsEH").Value = 0
                        .Fields("LangType").Value = 6
                    End If
                    .Update(1, True)

                    On Error GoTo 0

                End If

            End With

            ' The recordset is closed only when it was opened; an OpenRecordset failure is not
            ' caught here and propagates to the caller.
            oLangs.Close()
            oLangs = Nothing

        End If

    End Sub


    ''' <summary>
    ''' Probes the stored custom dictionary location by opening the file for writing, which creates
    ''' it when missing, and closing it at once. If the probe fails and the stored folder differs
    ''' from the default AppDataFolder\Proof\, the default folder is saved; the file name setting is
    ''' left as it is.
    ''' </summary>
    Private Sub _InsureCustomDicLocationIsValid()
        ' There is a bug with uninstalls prior to 2.3.6.
        ' The bug is in that they won't be erasing the settings
        ' and next reinstall would not be able to create files
        ' if the path was that of the InstallationAPI
        Dim sPath As String = ""
        Dim sFile As String = ""
        Dim sDefPath As String = ""

        sDefPath = (New DraraRen.CSuppGlobalClass()).AppDataFolder & "Proof\"

        ' The default folder is also the fallback when no CustomDicPath is stored.
        sPath = g_oAppSettings_HKCU.GetSetting("Spelling", "CustomDicPath", CStr(sDefPath))
        ' The trailing backslash lets the path compare equal to sDefPath, which already ends in
        ' one.
        If Not sPath.EndsWith("\") Then sPath = sPath & "\"

        sFile = g_oAppSettings_HKCU.GetSetting("Spelling", "CustomDicFile", "custom.dic")

        Try
            System.IO.File.OpenWrite(sPath & sFile).Close()

        Catch
            ' Comparison ignores case; when the failing path already is the default, nothing is
            ' saved and the same failure repeats on the next load.
            If sDefPath.ToLower.Equals(sPath.ToLower) = False Then
                g_oAppSettings_HKCU.SaveSetting("Spelling", "CustomDicPath", sDefPath)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure the offline folder exists and holds usable Personal.mdb and Team.mdb files. An
    ''' empty setting becomes MyCsDocsFolder\Databases\Offline\. A stored path that differs from the
    ''' default counts as user-selected: if its folder cannot be created, the user sees a message
    ''' when OfflineDatabaseSetByUser is "Yes", otherwise the default is saved and used instead.
    ''' </summary>
    Private Sub _InsureOfflineIsValid()
        ' If user is 2.3.5, do not tamper with his settings.
        ' Instead, if there is an error accesing the existing
        ' offline database, then default to that of the
        ' InstallationAPI\Databases\Offline directory.
        Dim bUserSelected As Boolean
        Dim sPath As String = ""
        Dim sDefPath As String = ""

        sDefPath = (New DraraRen.CSuppGlobalClass()).MyCsDocsFolder & "Databases\Offline\"

        sPath = g_oAppSettings_HKCU.GetSetting("Databases\Offline", "OfflineDBPath", "")

        ' A missing setting is filled with the default and saved, and bUserSelected stays False.
        If sPath.Length = 0 Then

            g_oAppSettings_HKCU.SaveSetting("Databases\Offline", "OfflineDBPath", sDefPath)
            sPath = sDefPath

        Else

            If Not sPath.EndsWith("\") Then sPath = sPath & "\"

            ' Only a non-empty stored path can set bUserSelected; the comparison ignores case and
            ' runs after the trailing backslash is added.
            bUserSelected = (sPath.ToLower <> sDefPath.ToLower)

        End If

        If Not System.IO.Directory.Exists(sPath) Then

            Try
                System.IO.Directory.CreateDirectory(sPath)

            Catch oEx As Exception
                ' Now we return an error asking the user to check their drive's space
                If bUserSelected = True Then
                    ' An explicit user choice is never silently replaced: the error is shown and
                    ' the method stops.
                    If CStr(g_oAppSettings_HKCU.GetSetting("Databases\Offline", "OfflineDatabaseSetByUser", "")).Equals("Yes") Then
                        MsgBox("Could not create offline databases location. Tried and failed creating folder: '" _
                            & sPath & "'" & vbCrLf & vbCrLf & "Error message: " & oEx.Message, _
                                MsgBoxStyle.Critical, "CodeSMART")
                        Exit Sub

                    Else    ' The user did not intentionally set the Offline path
                        ' Try to use the documents defaut
                        g_oAppSettings_HKCU.SaveSetting("Databases\Offline", "OfflineDBPath", sDefPath)
                        ' Switching to the default here is saved before the folder is created, so
                        ' the setting points at the default even if creation then fails.
                        sPath = sDefPath

                        If Not System.IO.Directory.Exists(sPath) Then
                            Try
                                System.IO.Directory.CreateDirectory(sPath)
                            Catch oEx2 As Exception
                                MsgBox("Could not create offline databases default location. Tried and failed creating folder: '" _
                                    & sPath & "'" & vbCrLf & vbCrLf & "Error message: " & oEx2.Message, _
                                        MsgBoxStyle.Critical, "CodeSMART")
                                Exit Sub
                            End Try
                        End If
                    End If

                Else
                    ' Reached when the default folder itself could not be created; the method
                    ' stops without touching the database files.
                    MsgBox("Could not create offline databases default location. Tried and failed creating folder: '" _
                        & sPath & "'" & vbCrLf & vbCrLf & "Error message: " & oEx.Message, _
                            MsgBoxStyle.Critical, "CodeSMART")
                    Exit Sub
                End If
            End Try

        End If

        ' At this point, we should have a valid directory string,
        ' either because the user's previous setting was good (good chance),
        ' or because the user previously set it erroneously, or because
        ' they never set it at all (perhaps first install)
        If System.IO.File.Exists(sPath & "Personal.mdb") Then
            ' An existing Personal.mdb that cannot be opened through g_oWorkspace moves a
            ' non-default path to the default folder and builds a Personal database there if none
            ' exists; a broken file already at the default path is left as it is.
            If DatabaseOpensOkay(sPath & "Personal.mdb") = False Then
                ' The ones located at the usr' directory
                ' may have gotten corrupted (System.IO.File error)
                If sPath.ToLower.Equals(sDefPath.ToLower) = False Then
                    g_oAppSettings_HKCU.SaveSetting("Databases\Offline", "OfflineDBPath", sDefPath)
                    sPath = sDefPath
                    If Not System.IO.Directory.Exists(sPath) Then
                        Try
                            System.IO.Directory.CreateDirectory(sPath)
                        Catch oEx As Exception
                            MsgBox("Could not create offline databases default location. Tried and failed creating folder: '" _
                                & sPath & "'" & vbCrLf & vbCrLf & "Error message: " & oEx.Message, _
                                    MsgBoxStyle.Critical, "CodeSMART")
                            Exit Sub
                        End Try
                    End If

                    If System.IO.File.Exists(sPath & "Personal.mdb") = False Then
                        ' The first argument is False for the personal database and True for the
                        ' team one, as the Team.mdb call below shows; a failure is only logged.
                        If Globals.Utils.CreateDatabaseFromDtd(False, g_sAppPath, sPath) = False Then
                            Globals.Utils.LogOnly("Could not create default offline database at default location (1).")
                        End If
                    End If

                End If
            End If

        Else

            ' With no Personal.mdb the database is built in place; only if that fails on a
            ' non-default path is the default folder saved and tried instead.
            If Globals.Utils.CreateDatabaseFromDtd(False, g_sAppPath, sPath) = False Then
                If sPath.ToLower.Equals(sDefPath.ToLower) = False Then
                    g_oAppSettings_HKCU.SaveSetting("Databases\Offline", "OfflineDBPath", sDefPath)
                    sPath = sDefPath
                    If Not System.IO.Directory.Exists(sPath) Then
                        Try
                            System.IO.Directory.CreateDirectory(sPath)
                        Catch oEx As Exception
                            MsgBox("Could not create offline databases default location. Tried and failed creating folder: '" _
                                & sPath & "'" & vbCrLf & vbCrLf & "Error message: " & oEx.Message, _
                                    MsgBoxStyle.Critical, "CodeSMART")
                            Exit Sub
                        End Try
                    End If

                    If System.IO.File.Exists(sPath & "Personal.mdb") = False Then
                        If Globals.Utils.CreateDatabaseFromDtd(False, g_sAppPath, sPath) = False Then
                            Globals.Utils.LogOnly("Could not create default offline database at default location (2).")
                        End If
                    End If

                End If
            End If

        End If

        ' Team.mdb is checked last in whichever folder sPath now names, and built there if
        ' missing; a failure is only logged.
        If System.IO.File.Exists(sPath & "Team.mdb") = False Then
            If Globals.Utils.CreateDatabaseFromDtd(True, g_sAppPath, sPath) = False Then
                Globals.Utils.LogOnly("Could not create default offline team database.")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs the offline check first, then the Personal and Team checks, each with its own DTD file
    ''' and team flag.
    ''' </summary>
    Private Sub _InsurePhysicalDatabaseFilesExist()

        ' 2004-11-19
        _InsureOfflineIsValid() 'obsolete once 2.3.6 is released

        ' Insure the databases exist as physical files
        _InsurePhysicalDatabaseFileExists("Personal", "pdat.dtd", False)
        _InsurePhysicalDatabaseFileExists("Team", "tdat.dtd", True)

    End Sub

    ''' <summary>
    ''' For the Personal or Team database, decides once whether the stored path still works. A blank
    ''' path builds the database in MyCsDocsFolder\Databases\ and saves that folder. A non-default
    ''' path is checked only when neither its SetByUser nor its AlreadyVerified entry is set:
    ''' network paths are accepted unchecked, a file that opens is accepted, and one that fails is
    ''' replaced by a database built at the default folder. Each accepted outcome writes
    ''' AlreadyVerified = Done so the check is not repeated.
    ''' </summary>
    Private Sub _InsurePhysicalDatabaseFileExists( _
                                        ByVal sWhichOne As String, _
                                        ByVal sDtdFile As String, _
                                        ByVal bIsTeamDb As Boolean _
                                        )

        ' Insure that the Personal.mdb physical file exists

        ' 2003-09-20
        ' There is a bug with uninstalls prior to 2.3.6. The bug is in that they won't be erasing
        ' the settings and next reinstall would not be able to create files if the path was that
        ' of the InstallationAPI

        Dim sPath As String = ""        ' folder where my database is stored
        Dim sDefPath As String = ""     ' default directory to store a newly created database
        Dim sUserPath As String = ""    ' user selected path where their db is stored
        Dim sVerified As String = ""    ' flag that tells if we already checked for DB existance

        ' Keys are built from sWhichOne; for Personal they are PersonalDbPath,
        ' PersonalDbPathSetByUser and PersonalDbPathAlreadyVerified.
        sPath = g_oAppSettings_HKCU.GetSetting("Databases", sWhichOne & "DbPath", "")
        ' 2004-11-19
        ' No longer uses InstallPath. It now works as follows:
        '  if sPath present then
        '      if it exists then go on, else choose default (MyDoc\CodeSMART\Databases\...)
        '      default: create and use it

        sDefPath = (New DraraRen.CSuppGlobalClass()).MyCsDocsFolder & "Databases\"

        If sPath.Length > 0 Then

            ' A path equal to the default, ignoring case, is trusted without any check.
            If sPath.ToLower.Equals(sDefPath.ToLower) = False Then

                ' Look for this database once per user
                ' This insures that we don't constantly be looking for the database.

                sUserPath = g_oAppSettings_HKCU.GetSetting("Databases", sWhichOne & "DbPathSetByUser", "")
                sVerified = ""
                sVerified = g_oAppSettings_HKCU.GetSetting("Databases", sWhichOne & "DbPathAlreadyVerified", "")

                ' A user-set path or an earlier verification skips every check below.
                If sUserPath.Length = 0 And sVerified.Length = 0 Then

                    ' If the path matches "\\", then the database will be on another machine. Don't verify
                    If PathIsNetworkPath(sPath) <> 0 Then
                        ' Network paths are marked verified without opening the database.
                        g_oAppSettings_HKCU.SaveSetting("Databases", sWhichOne & "DbPathAlreadyVerified", "Done")
                        Exit Sub
                    End If

                    ' The file is sPath plus the name plus .mdb, such as Personal.mdb; nothing
                    ' here adds a backslash, so the stored path is expected to end in one.
                    If DatabaseOpensOkay(sPath & sWhichOne & ".mdb") = False Then

                        ' Oh no! User of SyvoRix version 2.3.5 had the dbPath pointing to his installation folder.
                        ' Try to locate two possible folders: My Docs (single dir) and user's local settings
                        If Globals.Utils.CreateDatabaseFromDtd(bIsTeamDb, g_sAppPath, sDefPath) = True Then
                            ' Only a successful build moves the stored path to the default and
                            ' marks it verified; if building fails nothing is saved, so the whole
                            ' check runs again on the next load.
                            g_oAppSettings_HKCU.SaveSetting("Databases", sWhichOne & "DbPath", sDefPath)
                            g_oAppSettings_HKCU.SaveSetting("Databases", sWhichOne & "DbPathAlreadyVerified", "Done")
                            Exit Sub
                        End If
                    Else
                        g_oAppSettings_HKCU.SaveSetting("Databases", sWhichOne & "DbPathAlreadyVerified", "Done")
                        Exit Sub
                    End If

                End If
            End If

        Else
            ' dbPath is blank

            ' Note: The 'CreateDatabaseFromDtd' function will only create the database if it doesn't exist.
            ' That means, if the default location (in MyDoc) has a database, it will leave it alone and set the
            ' path to that db. Otherwise it will create a complete database from the dtd file.
            If Globals.Utils.CreateDatabaseFromDtd(bIsTeamDb, g_sAppPath, sDefPath) = True Then
                ' A failed build leaves the path blank, so the next load takes this branch again.
                g_oAppSettings_HKCU.SaveSetting("Databases", sWhichOne & "DbPath", sDefPath)
                g_oAppSettings_HKCU.SaveSetting("Databases", sWhichOne & "DbPathAlreadyVerified", "Done")
                Exit Sub
            End If

        End If

    End Sub

    ''' <summary>
    ''' Win32 shlwapi call in its ANSI form; returns non-zero when the path is a network path, such
    ''' as a UNC path starting with two backslashes.
    ''' </summary>
    Private Declare Function PathIsNetworkPath Lib "shlwapi" Alias "PathIsNetworkPathA" ( _
                                ByVal pszPath As String _
                                ) As Integer

    ''' <summary>
    ''' Returns True when the file opens through g_oWorkspace, then closes it at once. Any
    ''' exception, including a missing file or a g_oWorkspace that is Nothing, yields False, so
    ''' _InitDataObjects must have created the workspace before this result means anything.
    ''' </summary>
    Public Function DatabaseOpensOkay(ByVal sDatabase As String) As Boolean

        ' Check if the database can be opened.
        ' For example, if we have bad access data, the database will not open. It is an MSDE database...

        Dim oDb As DAO.Database = Nothing
        Dim bReturn As Boolean = False

        Try
            oDb = g_oWorkspace.OpenDatabase(sDatabase)
            If Not (oDb Is Nothing) Then bReturn = True

        Catch
            ' Oops
        Finally
            ' The Finally closes the database on the success path; when the open failed, oDb is
            ' still Nothing and nothing is closed.
            If Not (oDb Is Nothing) Then oDb.Close()
        End Try

        Return bReturn

    End Function

    ''' <summary>
    ''' Creates AppDataFolder\Layouts\ if needed and writes each missing layout file through
    ''' CsLayouts.SaveLayoutAs, one file per layout type. Any exception ends the method silently,
    ''' leaving later files unwritten.
    ''' </summary>
    Private Sub _CheckLayoutFiles()

        ' This procedure checks for the existence of our layout files. If the files do
        ' not exist i.e. in the case a user accidentally deletes one of them then this
        ' procedure will re-create them.

        Dim oSuppGlobal As New DraraRen.CSuppGlobalClass()
        Dim sLayValue As String = ""
        Dim oLayouts As AxCsLayoutsNet10.CsLayouts

        sLayValue = oSuppGlobal.AppDataFolder() & "Layouts\"

        Try

            ' Creating the folder may fail without throwing past the check below, which is why its
            ' existence is tested again before any file is written.
            If Not System.IO.Directory.Exists(sLayValue) Then System.IO.Directory.CreateDirectory(sLayValue)

            ' Check if we have the folder yet... If not, then there is nothing we can do
            If System.IO.Directory.Exists(sLayValue) Then
                ' One layouts object writes every file; it is released once all checks are done.
                oLayouts = New AxCsLayoutsNet10.CsLayoutsClass()

                ' Create the PLN file if it is missing
                If Not System.IO.File.Exists(sLayValue & "iwf0.lyt") Then oLayouts.SaveLayoutAs(AxCsLayoutsNet10.LayoutType.v7lytPLNFILE, sLayValue & "iwf0.lyt", True)

                ' Create the PLP file if it is missing
                If Not System.IO.File.Exists(sLayValue & "iwf1.lyt") Then oLayouts.SaveLayoutAs(AxCsLayoutsNet10.LayoutType.v7lytPLPFILE, sLayValue & "iwf1.lyt", True)

                ' Create the SPC file if it is missing
                If Not System.IO.File.Exists(sLayValue & "iwf2.lyt") Then oLayouts.SaveLayoutAs(AxCsLayoutsNet10.LayoutType.v7lytSPCCMTFILE, sLayValue & "iwf2.lyt", True)

                ' Create the SPC Project file if it is missing
                If CBool(g_oAppSettings_HKCU.GetSetting("Settings", "ResetSPLayout", 1)) Then
                    ' The project layout is rewritten whenever ResetSPLayout is non-zero, which is
                    ' also the default when the setting is absent; the flag is cleared first, so
                    ' later loads only recreate the file when it is missing.
                    g_oAppSettings_HKCU.SaveSetting("Settings", "ResetSPLayout", 0)
                    oLayouts.SaveLayoutAs(AxCsLayoutsNet10.LayoutType.v7lytSPCProjectFILE, sLayValue & "iwsp.lyt", True)
                ElseIf Not System.IO.File.Exists(sLayValue & "iwsp.lyt") Then
                    oLayouts.SaveLayoutAs(AxCsLayoutsNet10.LayoutType.v7lytSPCProjectFILE, sLayValue & "iwsp.lyt", True)
                End If

                ' Create the XRef file if it is missing
                If Not System.IO.File.Exists(sLayValue & "iwx0.lyt") Then oLayouts.SaveLayoutAs(AxCsLayoutsNet10.LayoutType.v7lytXREFFILE, sLayValue & "iwx0.lyt", True)

                If Not System.IO.File.Exists(sLayValue & "iwx1.lyt") Then oLayouts.SaveLayoutAs(AxCsLayoutsNet10.LayoutType.v7lytXREFSTRING, sLayValue & "iwx1.lyt", True)

                If Not System.IO.File.Exists(sLayValue & "iwx2.lyt") Then oLayouts.SaveLayoutAs(AxCsLayoutsNet10.LayoutType.v7lytXREFPOSTN, sLayValue & "iwx2.lyt", True)

                If Not System.IO.File.Exists(sLayValue & "iws0.lyt") Then oLayouts.SaveLayoutAs(AxCsLayoutsNet10.LayoutType.v7lytRVSTRFILE, sLayValue & "iws0.lyt", True)

                If Not System.IO.File.Exists(sLayValue & "iws1.lyt") Then oLayouts.SaveLayoutAs(AxCsLayoutsNet10.LayoutType.v7lytRVSTRSOURCE, sLayValue & "iws1.lyt", True)

                ' Create the SpellChecker file if it is missing
                If Not System.IO.File.Exists(sLayValue & "iwc0.lyt") Then oLayouts.SaveLayoutAs(AxCsLayoutsNet10.LayoutType.v7lytSPELLSUMMARY, sLayValue & "iwc0.lyt", True)

                If Not System.IO.File.Exists(sLayValue & "iwc1.lyt") Then oLayouts.SaveLayoutAs(AxCsLayoutsNet10.LayoutType.v7lytSPELLRESULT, sLayValue & "iwc1.lyt", True)

                If Not System.IO.File.Exists(sLayValue & "iwb0.lyt") Then oLayouts.SaveLayoutAs(AxCsLayoutsNet10.LayoutType.v7lytBMKLIST, sLayValue & "iwb0.lyt", True)

                If Not System.IO.File.Exists(sLayValue & "iwb1.lyt") Then oLayouts.SaveLayoutAs(AxCsLayoutsNet10.LayoutType.v7lytBMKDEST, sLayValue & "iwb1.lyt", True)

                If Not System.IO.File.Exists(sLayValue & "iwxml0.lyt") Then oLayouts.SaveLayoutAs(AxCsLayoutsNet10.LayoutType.v7lytCMTRESULT, sLayValue & "iwxml0.lyt", True)

                If Not System.IO.File.Exists(sLayValue & "iwxml1.lyt") Then oLayouts.SaveLayoutAs(AxCsLayoutsNet10.LayoutType.v7lytCRFFILE, sLayValue & "iwxml1.lyt", True)

                If Not System.IO.File.Exists(sLayValue & "iwca1.lyt") Then oLayouts.SaveLayoutAs(AxCsLayoutsNet10.LayoutType.v7lytCAFILE, sLayValue & "iwca1.lyt", True)

                If Not System.IO.File.Exists(sLayValue & "iwda1.lyt") Then oLayouts.SaveLayoutAs(AxCsLayoutsNet10.LayoutType.v7lytDAFILE, sLayValue & "iwda1.lyt", True)

                oLayouts = Nothing

            End If

        Catch oEx As Exception

            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Runs the web update check at most once per calendar day. Today's date is saved before the
    ''' check runs, so a failing check is not retried on the same day.
    ''' </summary>
    Private Sub _CheckIfUpdatesAreAvailable()

        ' Only perform the update check once a day, instead of every loading
        Dim oSettings As DraraRen.CAppSettings

        ' A separate settings object rooted at HKEY_CURRENT_USER\Software\SyvoRix\CodeSMART 10,
        ' built here rather than taken from g_oAppSettings_HKCU.
        oSettings = New DraraRen.CAppSettingsClass()
        oSettings.RootKey = DraraRen.ESettingsRoot.eSettingsRoot_HKeyCurrentUser
        oSettings.MainBranch = "Software"
        oSettings.CompanyName = "SyvoRix"
        oSettings.AppName = "CodeSMART 10"

        ' With today stored, the comparison is equal rather than less, so a second load on the
        ' same day skips the check, while a value from yesterday passes; the fallback default lies
        ' in the past, so a first run always checks.
        If CDate(oSettings.GetSetting("WebUpdate", "LastCheckForUpdate", "01/01/1989")) < Date.Now.Date Then

            oSettings.SaveSetting("WebUpdate", "LastCheckForUpdate", Date.Now.Date.ToString())

            Dim g_oConnectWebUpdate As New SyvoRix.CodeSMART10.WebUpdate.ConnectToServer(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM)
            ' When updates are disabled, only the connection object is created and shut down.
            If g_oConnectWebUpdate.IsEnabled() = True Then
                g_oConnectWebUpdate.GetInformation()
                ' We need different objects (ConnectToServer and Process), as we are doing it all detached
                Dim g_oWebUpdate As New SyvoRix.CodeSMART10.WebUpdate.Process(g_oConnectWebUpdate.GetUpdateInformation, g_dteMain)
                ' Analyze works on the information GetInformation fetched just before.
                g_oWebUpdate.Analyze()
            End If
            ' The connection is shut down whether or not updates were enabled.
            g_oConnectWebUpdate.Shutdown()
            g_oConnectWebUpdate = Nothing
        End If

        oSettings = Nothing

    End Sub

    ''' <summary>
    ''' True when the clipboard text holds at least one Environment.NewLine; if reading the
    ''' clipboard throws, the text counts as empty and the result is False.
    ''' </summary>
    Private Function _MultilineClipboardText() As Boolean

        ' Do not display the MapMarkers if multiline text is copied and pasted

        Dim sClip As String

        Try
            sClip = System.Windows.Forms.Clipboard.GetText()
        Catch
            sClip = ""
        End Try

        Return sClip.IndexOf(System.Environment.NewLine) >= 0

    End Function

    Private Sub m_oCmdEvents_BeforeExecute( _
                            ByVal Guid As String, _
                            ByVal ID As Integer, _
                            ByVal CustomIn As Object, _
                            ByVal CustomOut As Object, _
                            ByRef CancelDefault As Boolean _
                            ) Handles m_oCmdEvents.BeforeExecute
    End Sub

    ''' <summary>
    ''' Reacts after IDE commands finish. Five command IDs in one command group start code-window
    ''' processing and end the handler at once. Commands from the VSStd97CmdID group are matched
    ''' next, where Tools Options refreshes the theme and each tool window. Finally two outlining
    ''' IDs and two refactoring IDs clear all tool-window results.
    ''' </summary>
    Private Sub m_oCmdEvents_AfterExecute( _
                        ByVal Guid As String, _
                        ByVal ID As Integer, _
                        ByVal CustomIn As Object, _
                        ByVal CustomOut As Object _
                        ) Handles m_oCmdEvents.AfterExecute

        If Guid.Equals("{AA8EB8CD-7A51-11D0-92C3-00A0C9138C45}") Then

            ' Break mode
            If ID.Equals(11155) OrElse ID.Equals(11157) OrElse ID.Equals(21501) OrElse ID.Equals(21011) OrElse ID.Equals(21009) Then
                ' Exit Sub means these commands never reach the checks below.
                CodeWindowProcessings_Start()
                Exit Sub
            End If

        End If

        ' The Guid string is parsed into a System.Guid so it can be compared with the group of
        ' VSConstants.VSStd97CmdID.
        If GetType(VSConstants.VSStd97CmdID).GUID.Equals(New System.Guid(Guid)) Then

            Select Case ID
                Case VSConstants.VSStd97CmdID.Paste, _
                        VSConstants.VSStd97CmdID.Cut

                    If g_WindowHandler.ActiveEditorWindowType() = ActiveEditorWindowTypeEnum.wtTextDocument Then
                        If _MultilineClipboardText() Then
                        End If
                    End If

                Case VSConstants.VSStd97CmdID.ToolsOptions
                    ' The theme is analysed first so each window's UpdateVisuals sees the new
                    ' theme; every refresh has its own Try so one failing window does not skip the
                    ' rest.
                    VtenGoodies.EnvDteToVsip.Instance.AnalyzeVisualTheme()

                    Try
                        If Not (g_oExtFind Is Nothing) Then
                            g_oExtFind.UpdateVisuals()
                        End If
                    Catch
                    End Try

                    Try
                        If Not (g_oBmk Is Nothing) Then
                            g_oBmk.UpdateVisuals()
                        End If
                    Catch
                    End Try

                    Try
                        If Not (g_oCodeAnalyzer Is Nothing) Then
                            g_oCodeAnalyzer.UpdateVisuals()
                        End If
                    Catch
                    End Try

                    Try
                        If Not (g_oDesignerAnalyzer Is Nothing) Then
                            g_oDesignerAnalyzer.UpdateVisuals()
                        End If
                    Catch
                    End Try

                    Try
                        If Not (g_oSpChecker Is Nothing) Then
                            g_oSpChecker.UpdateVisuals()
                        End If
                    Catch
                    End Try

                    Try
                        If Not (g_oRevStr Is Nothing) Then
                            g_oRevStr.UpdateVisuals()
                        End If
                    Catch
                    End Try

                    Try
                        If Not (g_oXMLAnalyzer Is Nothing) Then
                            g_oXMLAnalyzer.UpdateVisuals()
                        End If
                    Catch
                    End Try

                    Try
                        If Not (g_oXRefs Is Nothing) Then
                            g_oXRefs.UpdateVisuals()
                        End If
                    Catch
                    End Try

            End Select

        End If

        ' Outlining's collapse all / stop outlining
        If Guid = "{5EFC7975-14BC-11CF-9B2B-00AA00573819}" Then
            ' The outlining and refactoring checks are exclusive by group; commands from any other
            ' group fall through with no effect.
            If ID = 412 Or ID = 413 Then   ' Collapse All/Stop Outlining
                _ClearToolwindowInformation()
            End If

        Else
            If Guid = "{1496A755-94DE-11D0-8C3F-00C04FC2AAE2}" Then

                ' Refactor
                If ID = 1608 Or ID = 1609 Then  ' Extract Method. Calls: (- a call to Window.SetFocus(), -ActiveDocument, -ActiveWindow...
                    _ClearToolwindowInformation()
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' When the debugger resumes running, the tool-window manager re-checks its state; failures,
    ''' including a manager that is Nothing, are ignored.
    ''' </summary>
    Private Sub m_oDebuggerEvents_OnEnterRunMode(ByVal Reason As EnvDTE.dbgEventReason) Handles m_oDebuggerEvents.OnEnterRunMode
        Try
            g_oToolWindows.CheckState()

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread unless a SynchronizingObject is
    ''' set, so the update check may run off the IDE's main thread; the manual-update flag is
    ''' cleared before the check starts.
    ''' </summary>
    Private Sub tmrSplash_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrSplash.Elapsed
        Globals.Utils.bManualUpdateActivated = False
        _CheckIfUpdatesAreAvailable()
    End Sub

    Private Sub m_evtSol_Opened() Handles m_evtSol.Opened

        ' New solution opened. Clear all toolwindows
        'The solution may have different languages, and thus, the compiler options may be different.
        ' In summary ALL toolwindows should be cleared as soon as possible (anyway, the new file may need new compiler options)

        _ClearToolwindowInformation()

    End Sub

    Private Sub m_evtSol_ProjectAdded(ByVal Project As EnvDTE.Project) Handles m_evtSol.ProjectAdded

        Try

            ' Projects of Kind {66A2671D-8FB5-11D2-AA7E-00C04F688DDE} leave the tool windows as
            ' they are; any other Kind clears them, and a Kind read that throws is ignored.
            If Not Project.Kind = "{66A2671D-8FB5-11D2-AA7E-00C04F688DDE}" Then
                ' When I do File -> New Project, I first get a Project, then new command line args...
                _ClearToolwindowInformation()

            End If

        Catch
        End Try

    End Sub

    Private Sub m_evtSol_ProjectRemoved(ByVal Project As EnvDTE.Project) Handles m_evtSol.ProjectRemoved

        Try
            ' Same Kind filter as ProjectAdded, applied on removal.
            If Not Project.Kind = "{66A2671D-8FB5-11D2-AA7E-00C04F688DDE}" Then
                ' Ignore solution folder additions/removals
                _ClearToolwindowInformation()
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Any exception from the clear is not caught here; _ClearToolwindowInformation rethrows only
    ''' SyvoRixException and reports everything else itself.
    ''' </summary>
    Private Sub m_evtSol_AfterClosing() Handles m_evtSol.AfterClosing
        ' All toolwindows should be cleared
        _ClearToolwindowInformation()
    End Sub

    ''' <summary>
    ''' For a code window, each existing marker-owning tool window marks its results in the newly
    ''' active document and preview XML is updated; for any other window with a document, preview
    ''' XML is cleared. The designer explorer and form property tips are told about every
    ''' activation.
    ''' </summary>
    Private Sub m_oWindowEvents_WindowActivated(ByVal GotFocus As EnvDTE.Window, ByVal LostFocus As EnvDTE.Window) Handles m_oWindowEvents.WindowActivated

        ' Whenever a new window receives focus, we need to highlight in the ScrollMap any locations of
        ' strings, bookmarks or code problems as determined by the CodeAnalyzer.

        Dim bIsCodeWin As Boolean

        ' On Error Resume Next lets each failing call fall through to the next statement, so one
        ' tool window's marking error does not stop the others.
        On Error Resume Next

        ' If _IsCodeWindow throws, the assignment is skipped and bIsCodeWin keeps its default
        ' False.
        bIsCodeWin = _IsCodeWindow(GotFocus)

        If bIsCodeWin Then

            If Not g_oExtFind Is Nothing Then
                g_oExtFind.MarkAllInActiveTextDocument()
            End If

            If Not g_oBmk Is Nothing Then
                g_oBmk.MarkAllInActiveTextDocument()
            End If

            If Not g_oXRefs Is Nothing Then
                g_oXRefs.MarkAllInActiveTextDocument()
            End If

            If Not g_oRevStr Is Nothing Then
                g_oRevStr.MarkAllInActiveTextDocument()
            End If

            If Not g_oCodeAnalyzer Is Nothing Then
                g_oCodeAnalyzer.MarkAllActiveTextDocument()
            End If

            If Not g_oSpChecker Is Nothing Then
                g_oSpChecker.MarkAllInActiveTextDocument()
            End If

            If Not (g_oPreviewXML Is Nothing) Then
                g_oPreviewXML.Update()
            End If

        ElseIf Not GotFocus.Document Is Nothing Then

            If Not (g_oPreviewXML Is Nothing) Then
                g_oPreviewXML.Clear()
            End If

        End If

        ' ### DesignerExplorer's Toolbox feature
        If Not (g_oDesignerExplorer Is Nothing) Then
            ' Receives both the window gaining and the one losing focus, whatever their type.
            g_oDesignerExplorer.NewWindowActivated(GotFocus, LostFocus)
        End If

        'Property Tips for Form Designer
        If g_oFormPropertyTipsHook IsNot Nothing Then
            g_oFormPropertyTipsHook.NewWindowActivated(GotFocus)
        End If

    End Sub

    ''' <summary>
    ''' Clears markers only for code windows whose document language is Basic, CSharp, C/C++ or Xml;
    ''' the designer explorer and property tips are cleared for every closing window.
    ''' </summary>
    Private Sub m_oWindowEvents_WindowClosing(ByVal Window As EnvDTE.Window) Handles m_oWindowEvents.WindowClosing

        ' Whenever a new window closes, we need to remove in the ScrollMap colored markers which are no
        ' longer there because their previous source disappeared, i.e. bookmarks or code problems as
        ' determined by the CodeAnalyzer.

        Dim bIsCodeWin As Boolean

        ' As on activation, a failing statement falls through to the next, so one window's clear
        ' error does not stop the rest.
        On Error Resume Next

        bIsCodeWin = _IsCodeWindow(Window)

        If bIsCodeWin Then

            Dim oDoc As EnvDTE.TextDocument
            If _
                    Window.Document.Language.Equals("Basic") = True Or _
                    Window.Document.Language.Equals("CSharp") = True Or _
                    Window.Document.Language.Equals("C/C++") = True Or _
                    Window.Document.Language.Equals("Xml") = True Then

                ' The TextDocument is fetched from the closing document so each tool window can
                ' drop the markers it placed in it.
                oDoc = CType(Window.Document.Object("TextDocument"), EnvDTE.TextDocument)

                If Not (oDoc Is Nothing) Then
                    If Not g_oExtFind Is Nothing Then
                        g_oExtFind.ClearMarkers(oDoc)
                    End If
                    If Not g_oBmk Is Nothing Then
                        g_oBmk.ClearMarkers(oDoc)
                    End If
                    If Not g_oXRefs Is Nothing Then
                        g_oXRefs.ClearMarkers(oDoc)
                    End If
                    If Not g_oRevStr Is Nothing Then
                        g_oRevStr.ClearMarkers(oDoc)
                    End If
                    If Not g_oCodeAnalyzer Is Nothing Then
                        g_oCodeAnalyzer.ClearMarkers(oDoc)
                    End If
                    If Not g_oSpChecker Is Nothing Then
                        g_oSpChecker.ClearMarkers(oDoc)
                    End If
                    If Not (g_oPreviewXML Is Nothing) Then
                        g_oPreviewXML.Clear()
                    End If
                End If
            End If

        End If

        ' ### DesignerExplorer's window closing
        If Not (g_oDesignerExplorer Is Nothing) Then
            g_oDesignerExplorer.Clear()
        End If

        'Property Tips for Form Designer
        If g_oFormPropertyTipsHook IsNot Nothing Then
            g_oFormPropertyTipsHook.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Clears results in every tool window that exists and reports IsCreated. All clears share one
    ''' Try, so an exception from one window skips those after it.
    ''' </summary>
    Private Sub _ClearToolwindowInformation()

        Try

            If Not g_oExtFind Is Nothing Then
                If g_oExtFind.IsCreated Then
                    g_oExtFind.Clear()
                End If
            End If

            If Not g_oSpChecker Is Nothing Then
                If g_oSpChecker.IsCreated Then
                    g_oSpChecker.Clear()
                End If
            End If

            If Not g_oCodeAnalyzer Is Nothing Then
                If g_oCodeAnalyzer.IsCreated Then
                    g_oCodeAnalyzer.Clear()
                End If
            End If

            If Not g_oDesignerAnalyzer Is Nothing Then
                If g_oDesignerAnalyzer.IsCreated Then
                    g_oDesignerAnalyzer.Clear()
                End If
            End If

            If Not g_oXMLAnalyzer Is Nothing Then
                If g_oXMLAnalyzer.IsCreated Then
                    g_oXMLAnalyzer.Clear()
                End If
            End If

            If Not g_oRevStr Is Nothing Then
                If g_oRevStr.IsCreated Then
                    g_oRevStr.Clear()
                End If
            End If

            If Not g_oXRefs Is Nothing Then
                If g_oXRefs.IsCreated Then
                    g_oXRefs.Clear()
                End If
            End If

            If Not g_oBmk Is Nothing Then
                If g_oBmk.IsCreated Then
                    g_oBmk.Clear()
                End If
            End If

            If Not (g_oCodeFlow Is Nothing) Then
                If g_oCodeFlow.IsCreated Then
                    g_oCodeFlow.Clear()
                End If
            End If

            If Not g_oDesignerExplorer Is Nothing Then
                If g_oDesignerExplorer.IsCreated Then
                    g_oDesignerExplorer.Clear()
                End If
            End If

            If Not g_oPreviewXML Is Nothing Then
                If g_oPreviewXML.IsCreated Then
                    g_oPreviewXML.Clear()
                End If
            End If

        Catch oEx As SyvoRixException

            ' SyvoRixException is rethrown to the event handler that called this; any other
            ' exception is reported and swallowed.
            Throw

        Catch oEx As Exception

            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.Connect.CCsAddin.ClearToolwindowInformation()", oEx)

        End Try

    End Sub

    ''' <summary>
    ''' Counts a window as a code window when it is a document window whose Object is not an
    ''' IDesignerHost; tool windows and other non-document types give False.
    ''' </summary>
    Private Function _IsCodeWindow(ByVal Window As EnvDTE.Window) As Boolean

        ' Returns True if the active EnvDTE window is a code document window, or a "findwindowex" window
        ' (from VS's "Find in files" command)

        Dim oDesignerHost As IDesignerHost = Nothing

        If Window.Type = EnvDTE.vsWindowType.vsWindowTypeDocument Then
            Try
                ' A failed cast is swallowed and, like an Object of Nothing, leaves oDesignerHost
                ' Nothing, which makes the result True.
                oDesignerHost = CType(Window.Object, System.ComponentModel.Design.IDesignerHost)
            Catch
            End Try

            Return (oDesignerHost Is Nothing)
        Else
            Return False
        End If

    End Function

#End Region

End Class
