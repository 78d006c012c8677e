' Connects the add-in to the Visual Studio automation model: the IDE calls the IDTExtensibility2
' methods of Connect to load and unload it, and the IDTCommandTarget methods to run and query its
' named commands. OnConnection reads the IDE command line and a first-run check to decide whether
' to load at all. In UI-setup mode it runs only the command-bar setup; otherwise it starts the
' engine through the nested CCsAddin and finishes start-up either at once or in OnStartupComplete.
' Shutdown goes through OnBeginShutdown (save tool window state, close windows) and then
' CallOnDisconnection (stop engines), and the m_b flags make each phase run once whichever host
' callback comes first. CCsAddin holds the start-up helpers (settings-backed paths, the DAO
' workspace, personal, team and offline database files, layout files, tool window restore and
' save) and the IDE event handlers that refresh or clear the tool windows, with all components
' shared through g_ globals.
Imports EnvDTE
Imports EnvDTE80
Imports Extensibility
Imports System.Runtime.InteropServices
Imports Microsoft.VisualStudio.CommandBars
Imports System.IO
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Utility

#Region "Read me for Add-in installation and setup information."
'   When run, the Add-in wizard prepared the registry for the Add-in.
'   At a later time, if the Add-in becomes unavailable for reasons such as:
'       1) You moved this project to a computer other than which is was originally created on.
'       2) You chose 'Yes' when presented with a message asking if you wish to remove the Add-in.
'       3) You add new commands or modify commands already defined.
'   You will need to re-register the Add-in by building the MyAddin21Setup project,
'   right-clicking the project in the Solution Explorer, and then choosing install.
'   Alternatively, you may build the project MyAddin21Setup.vdproj,
'   or run Setup.exe located in the MyAddin21Setup\Debug or MyAddin21Setup\Release folder.
#End Region

''' <summary>
''' The object for implementing an Add-in.
''' </summary>
''' <seealso class='IDTExtensibility2' />
<GuidAttribute("D4BF6E84-6B17-404a-A2C4-A59C0DD9C18D"), ProgIDAttribute("AxtCs2008_2K5.Connect"), ComVisible(True)> Public Class Connect

Implements Extensibility.IDTExtensibility2
Implements IDTCommandTarget

#Region "Private members"
    '
    Private m_bShouldCallOnBeginShutdown As Boolean
    ''' <summary>
    ''' Set whenever loading is skipped or cut short: command-line runs, a first IDE run or a
    ''' UI-setup connection. OnStartupComplete, OnAddInsUpdate, OnBeginShutdown, OnDisconnection and
    ''' CallOnDisconnection check it first and return, so none of them touches engines that were
    ''' never started.
    ''' </summary>
    Private m_bAddinWasNotLoaded As Boolean
    ''' <summary>
    ''' Guards the engine stop. OnBeginShutdown sets it right after calling CallOnDisconnection, and
    ''' CallOnDisconnection returns early once it is True, so a following OnDisconnection does not
    ''' stop the engines a second time. OnConnection resets it to False.
    ''' </summary>
    Private m_bOnDisconnectionWasCalled As Boolean
    '
    ' Actual CodeSMART object dealing with initializations
    '   There are different initializations on VS load, when doing UI Setup, etc
    '
    Private m_oCsAddin As CCsAddin
    '
    ' The main CodeSMART dealings requiring initialization (design time)
    '
    Private Shared oCvaCallbackEngine As SyvoRix.CodeSMART2008_2K5.CvaServer.CallbackEngine
    '
#End Region

#Region "Method IDTExtensibility2_OnConnection"
Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
    ' A Static local in an instance method keeps one value per Connect object, so a repeated
    ' OnConnection on the same object returns at once. Only the UI-setup path resets it, which
    ' lets a later normal connection run in full.
    Static bAlreadyConnected As Boolean
    Try
        '
        If bAlreadyConnected Then
            Return
        Else
            '
            bAlreadyConnected = True
        End If

        '
        m_oCsAddin = New CCsAddin
    
        '
        ' Connector main object
        '
        '
        g_dteMain = CType(application, DTE)
        ' The same application object is also kept as EnvDTE80.DTE2 for code that needs that
        ' interface.
        g_dte2Main = CType(application, EnvDTE80.DTE2)

        '
        m_bShouldCallOnBeginShutdown = True
        ' Reset on every connection, because a new load must again run OnBeginShutdown and the
        ' engine stop when it is unloaded.
        m_bOnDisconnectionWasCalled = False
        ' Set to True for /build, /rebuild and embedding runs, which still start the reduced
        ' command-line engine below. /setup, /clean, /deploy and /? start nothing.
        Dim bInitBuildEvtWhileStartingAddin As Boolean = False
        Dim strCmdLine As String = ""

        ' The line is lowercased once, so every switch test below is case-insensitive, and IndexOf
        ' finds a switch anywhere in the line. The first matching branch wins: '/Setup /Build'
        ' becomes '/setup /build', and the /setup branch exits without taking the build path.
        strCmdLine = g_dteMain.CommandLineArguments.ToLower
        '
        If strCmdLine.Length > 0 Then
            '
            If strCmdLine.IndexOf("/setup") >= 0 Then
                '
                m_bAddinWasNotLoaded = True
                ' Leaves before g_addinMain is set and before any engine starts. With
                ' m_bAddinWasNotLoaded True, the later lifecycle callbacks return at once.
                Exit Sub
                '
            ElseIf strCmdLine.IndexOf("/build") >= 0 Then
                '
                m_bAddinWasNotLoaded = True
                ' Build runs skip the UI but still get the command-line engine, which starts
                ' further down once g_addinMain has been set.
                bInitBuildEvtWhileStartingAddin = True
                '
            ElseIf strCmdLine.IndexOf("/rebuild") >= 0 Then
                '
                m_bAddinWasNotLoaded = True
                bInitBuildEvtWhileStartingAddin = True
                '
            ElseIf strCmdLine.IndexOf("/clean") >= 0 Then
                '
                m_bAddinWasNotLoaded = True
                '
            ElseIf strCmdLine.IndexOf("/deploy") >= 0 Then
                '
                m_bAddinWasNotLoaded = True
                '
            ElseIf strCmdLine.IndexOf("/?") >= 0 Then
                '
                m_bAddinWasNotLoaded = True
                '
            ElseIf strCmdLine.ToLower.IndexOf("/embedding") >= 0 Or strCmdLine.ToLower.IndexOf("-embedding") >= 0 Then
                '
                m_bAddinWasNotLoaded = True
                ' An IDE launched for automation is handled like /build: nothing is loaded for the
                ' UI, but the command-line engine starts.
                bInitBuildEvtWhileStartingAddin = True
                '
            Else
                '
                m_bAddinWasNotLoaded = False
                '
            End If
            '
        Else
            '
            m_bAddinWasNotLoaded = False
            '
        End If

        '
        'Main add-in object
        '
        Try
            '
            g_addinMain = CType(addInInst, AddIn)
            '
        Catch
            '
            g_addinMain = Nothing
            '
        End Try

        ' Three outcomes follow. A skipped load starts only the command-line engine, and only for
        ' build or embedding runs. A first-ever IDE run shows a message and skips. A real load is
        ' split by connect mode into UI setup or a full start.
        If m_bAddinWasNotLoaded Then
            If bInitBuildEvtWhileStartingAddin Then
                ' Starts settings, databases, code automation and the XML comment inserter without
                ' any UI. StartEngine_CommandLine reports its own errors and restores the
                ' clipboard in every case.
                m_oCsAddin.StartEngine_CommandLine()
            End If
            '
        Else

            'IS 0 FIRST RUN OF VS FOR THIS USER EVER
            If IsFirstVisualStudioRun() Then

                'Next: Check if we already posted a msgbox about this
                Dim oRegistryKey As Microsoft.Win32.RegistryKey = Nothing

                ' The key is opened writable so the shown marker can be stored. If the key is
                ' absent or cannot be opened, the reference stays Nothing: the message still
                ' shows, but nothing is recorded, so it appears again on the next run.
                Try
                    oRegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\SyvoRix\CodeSMART 2009 for VS.NET\VS2005", True)
                Catch
                    oRegistryKey = Nothing
                End Try

                Dim bFirstVSMsgBoxAlreadyPosted As Boolean = False
                If oRegistryKey IsNot Nothing Then
                    ' GetValue falls back to 0 when the value is absent, which CBool turns into
                    ' False. Any nonzero stored value counts as already shown.
                    bFirstVSMsgBoxAlreadyPosted = CBool(oRegistryKey.GetValue("FirstVSRunMsgBox", 0))
                End If

                If Not bFirstVSMsgBoxAlreadyPosted Then
                    MsgBox("It seems this is the first time Visual Studio is run on this account, and so it has to perform a one-time initialization process." & System.Environment.NewLine & _
                           System.Environment.NewLine & _
                           "CodeSMART cannot be loaded until Visual Studio has completed the initialization phase." & System.Environment.NewLine & _
                           System.Environment.NewLine & _
                           "Please let Visual Studio finish its tasks and then restart it - CodeSMART will load that time.", MsgBoxStyle.Information, "CodeSMART")

                    If oRegistryKey IsNot Nothing Then
                        ' Recording 1 makes the message appear at most once per user account,
                        ' provided the key could be opened.
                        oRegistryKey.SetValue("FirstVSRunMsgBox", 1)
                    End If
                End If

                ' The key is closed here; no value is read from it after this point.
                If oRegistryKey IsNot Nothing Then oRegistryKey.Close()
                oRegistryKey = Nothing

                '
                m_bAddinWasNotLoaded = True
                ' The load is abandoned for this session. The flag turns the remaining callbacks
                ' into no-ops, and bAlreadyConnected stays True, so another OnConnection on this
                ' object also returns early.
                Exit Sub
                '
            End If

            ' In UI-setup mode the IDE connects only so the add-in can create its commands and
            ' command bars. The engine itself is not started.
            If connectMode = ext_ConnectMode.ext_cm_UISetup Then
                '
                Try
                    ' Failures are swallowed so that setup goes on. StartEngine_UISetup already
                    ' shows its own exceptions through ExceptionMessage.
                    m_oCsAddin.StartEngine_UISetup()
                Catch
                    '
                End Try
                '
                bAlreadyConnected = False
                ' Marked as not loaded so the other lifecycle callbacks skip this connection.
                ' Together with the bAlreadyConnected reset above, this lets the object be
                ' connected again normally.
                m_bAddinWasNotLoaded = True
                Exit Sub
                '
            Else
                '
                ' Connector window handler
                '
                Dim iCSDummy As New AxCsDummyWndNet2K5.Creator
                ' Created and run before StartEngine, with the DTE and AddIn objects. g_addinMain
                ' can be Nothing here if the cast above failed.
                iCSDummy.GoForIt(g_dteMain, g_addinMain)
                '
                ' Should call at Startup
                '
                m_oCsAddin.StartEngine()
                '
                If connectMode <> ext_ConnectMode.ext_cm_Startup Then
                    ' When the add-in loads at IDE startup, the second stage waits for
                    ' OnStartupComplete. In any other connect mode the IDE does not raise
                    ' OnStartupComplete for this load, so the second stage runs here right away.
                    ' Either way it runs once per connection.
                    ConnectionOrStartupComplete_FinalizeInit()
                End If
                '
            End If
            '
        End If
        '
    Catch iErr As SyvoRixException
        ' SyvoRixException is passed on to the caller. Every other exception is shown through
        ' Globals.Utils.ExceptionMessage and never reaches the IDE.
        Throw
    Catch iEx As Exception
        Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K5.Connector.Connect.IDTExtensibility2_OnConnection (System.Object, Extensibility.ext_ConnectMode, System.Object, System.Array)", iEx)
    End Try
    '
End Sub

''' <summary>
''' Second start-up stage, run from OnConnection or OnStartupComplete once the engine is running.
''' g_oCvaEngine is created first, and the window event handlers in CCsAddin pass windows to it only
''' once it is set. Tool windows are restored before Code Explorer does its final processing and
''' before the last code window is handled.
''' </summary>
Private Sub ConnectionOrStartupComplete_FinalizeInit()
    '
    g_oCvaEngine = New CvaEngine
    ' Hands the new engine the shared callback engine field and g_oCodeEngine as they are at this
    ' point.
    g_oCvaEngine.StartEngine(oCvaCallbackEngine, g_oCodeEngine)
    '
    g_oFormPropertyTipsHook = New SyvoRix.CodeSMART2008_2K5.Various.SubsystemDesigner.PropertyTips(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM)
    ' Reads the saved show and auto-hide flags and reopens the tool windows accordingly. It acts
    ' only on tool window globals that are already set.
    m_oCsAddin.ToolWindowsRestore()
    '
    If g_oSolExp IsNot Nothing Then
        ' Runs after ToolWindowsRestore, which may just have shown Code Explorer.
        g_oSolExp.FinalProcessing_NowOrOnFirstShow()
    End If
    '
    ' IF no new windows appear, then the last active code window
    '   will not fire new window events and will not get CVAed, so
    '   we have to get that window and perform the initial cva.
    '
    CVAOnLastCodeWindow()
    '
End Sub

''' <summary>
''' Gets the last active code window through a WindowHandler, activates its document and passes the
''' window handle to CvaEngine.CvaProcessWindow. Any failure, for example when no window comes back,
''' ends in the empty catch so start-up goes on.
''' </summary>
Private Sub CVAOnLastCodeWindow()
    '
    Try
        '
        Dim oWinCd As New SyvoRix.CodeSMART2008_2K5.Utility.WindowHandler()
        ' The handler must be initialized with the DTE before LastActiveCodeWindow is read.
        oWinCd.Init(g_dteMain)
        '
        Dim oWindow As EnvDTE.Window = oWinCd.LastActiveCodeWindow
        ' The document is activated first, so the window is the active one when its handle is
        ' processed.
        oWindow.Document.Activate()
        CvaEngine.CvaProcessWindow(oWindow.HWnd)
        '
        oWinCd.Shutdown()
        '
    Catch ex As Exception
        '
    End Try
    '
End Sub
'
#End Region

''' <summary>
''' The IDE raises this after startup for add-ins loaded at startup. It runs the second stage only
''' when OnConnection did a real load.
''' </summary>
Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
    Try
        '
        If m_bAddinWasNotLoaded Then
            '
            Exit Sub
        Else
            '
        End If

        ConnectionOrStartupComplete_FinalizeInit()
        '
    Catch iErr As SyvoRixException
        Throw
    Catch iEx As Exception
        Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K5.Connector.Connect.IDTExtensibility2_OnStartupComplete (System.Array)", iEx)
    End Try
End Sub

''' <summary>
''' Does no work beyond the load check; the add-in does not react to changes in the set of loaded
''' add-ins.
''' </summary>
Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
    Try
        '
        If m_bAddinWasNotLoaded Then
            '
            Exit Sub
        Else
            '
        End If

    Catch iErr As SyvoRixException
        Throw
    Catch iEx As Exception
        Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K5.Connector.Connect.IDTExtensibility2_OnAddInsUpdate (System.Array)", iEx)
    End Try
End Sub

#Region "Method IDTExtensibility2_OnBeginShutdown"
''' <summary>
''' Captions are reset first. The state of each tool window is saved before any window is closed,
''' because ToolWindowsSave reads IsVisible and so must run while the windows are still open.
''' m_bShouldCallOnBeginShutdown is cleared only if the whole sequence finishes; otherwise
''' OnDisconnection runs it again.
''' </summary>
Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
    Try
        '
        If m_bAddinWasNotLoaded Then
            '
            Exit Sub
            '
        End If
        '
        ' Let each toolwindow reset the marker number
        '
        If g_oSolExp IsNot Nothing Then g_oSolExp.ResetCaptions()
        '
        If g_oExtFind IsNot Nothing Then g_oExtFind.ResetCaptions()
        If g_oXRefs IsNot Nothing Then g_oXRefs.ResetCaptions()
        If g_oRevStr IsNot Nothing Then g_oRevStr.ResetCaptions()
        If g_oXMLAnalyzer IsNot Nothing Then g_oXMLAnalyzer.ResetCaptions()
        '
        If g_oPreviewXML IsNot Nothing Then g_oPreviewXML.ResetCaptions()
        If g_oBmk IsNot Nothing Then g_oBmk.ResetCaptions()
        If Not g_oCodeFlow Is Nothing Then g_oCodeFlow.ResetCaptions()
        If g_oDesignerExplorer IsNot Nothing Then g_oDesignerExplorer.ResetCaptions()
        '
        If g_oSpChecker IsNot Nothing Then g_oSpChecker.ResetCaptions()
        If g_oCodeAnalyzer IsNot Nothing Then g_oCodeAnalyzer.ResetCaptions()
        If g_oDesignerAnalyzer IsNot Nothing Then g_oDesignerAnalyzer.ResetCaptions()
        '
        If g_oCodeLibrary IsNot Nothing Then g_oCodeLibrary.ResetCaptions()
        '
        ' Remove toolwindows
        '
        If m_oCsAddin IsNot Nothing Then m_oCsAddin.ToolWindowsSave()
        '
        If g_oSolExp IsNot Nothing Then g_oSolExp.CloseWindow()
        '
        If g_oExtFind IsNot Nothing Then g_oExtFind.CloseWindows()
        If g_oXRefs IsNot Nothing Then g_oXRefs.CloseWindows()
        If g_oRevStr IsNot Nothing Then g_oRevStr.CloseWindows()
        If g_oBmk IsNot Nothing Then g_oBmk.CloseWindows()
        If Not g_oCodeFlow Is Nothing Then g_oCodeFlow.CloseWindow()
        If g_oDesignerExplorer IsNot Nothing Then g_oDesignerExplorer.CloseWindow()
        '
        If g_oSpChecker IsNot Nothing Then g_oSpChecker.CloseWindow()
        If g_oCodeAnalyzer IsNot Nothing Then g_oCodeAnalyzer.CloseWindow()
        If g_oDesignerAnalyzer IsNot Nothing Then g_oDesignerAnalyzer.CloseWindow()
        '
        If g_oCodeLibrary IsNot Nothing Then g_oCodeLibrary.CloseWindow()
        '
        If g_oPreviewXML IsNot Nothing Then g_oPreviewXML.CloseWindows()
        If g_oXMLAnalyzer IsNot Nothing Then g_oXMLAnalyzer.CloseWindows()
        '
        m_bShouldCallOnBeginShutdown = False
        '
    Catch iErr As SyvoRixException
        ' A SyvoRixException leaves the method here, so the engine stop below is skipped. Other
        ' exceptions are swallowed without a message and fall through to the engine stop.
        Throw
    Catch iEx As Exception
        '
    End Try
    '
    ' In vs.net 2005 this not really needed - instead do it here
    '
    If Not m_bOnDisconnectionWasCalled Then
        ' The engines are stopped here rather than waiting for OnDisconnection. Setting the flag
        ' afterwards makes the CallOnDisconnection in OnDisconnection return at once.
        CallOnDisconnection()
        m_bOnDisconnectionWasCalled = True
    End If
    '
End Sub
#End Region

#Region "Method IDTExtensibility2_OnDisconnection"
''' <summary>
''' Stops the add-in. A UI-setup disconnection tears down only the command bars and the setup state.
''' Any other mode runs OnBeginShutdown, if it has not completed yet, and then CallOnDisconnection.
''' </summary>
Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
    Try
        '
        ' This should be executed always. See the note above (IDTExtensibility2_OnBeginShutdown)
        '
        If m_bAddinWasNotLoaded Then
            '
            Exit Sub
        Else
            '
        End If

        If RemoveMode = ext_DisconnectMode.ext_dm_UISetupComplete Then
            ' Undoes StartEngine_UISetup: stops the face copier, removes the command bars and
            ' releases the shortcut and settings objects.
            m_oCsAddin.StopEngine_UISetup()

            Exit Sub
        End If

        ' True only while OnBeginShutdown has not completed, for example when the add-in is
        ' unloaded while the IDE keeps running. Running it here saves and closes the tool windows
        ' before the engines stop.
        If m_bShouldCallOnBeginShutdown Then OnBeginShutdown(custom)
        ' Returns at once when OnBeginShutdown, called just above or earlier, has already stopped
        ' the engines.
        CallOnDisconnection()
        '
    Catch iErr As SyvoRixException
        Throw
    Catch iEx As Exception
        Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K5.Connector.Connect.IDTExtensibility2_OnDisconnection (Extensibility.ext_DisconnectMode, System.Array)", iEx)
    End Try
End Sub
#End Region

''' <summary>
''' Implements the Exec method of the IDTCommandTarget interface.
''' This is called when the command is invoked.
''' </summary>
''' <param term='commandName'>The name of the command to execute.</param>
''' <param term='executeOption'>Describes how the command should be run.</param>
''' <param term='varIn'>Parameters passed from the caller to the command handler.</param>
''' <param term='varOut'>Parameters passed from the command handler to the caller.</param>
''' <param term='handled'>Informs the caller if the command was handled or not.</param>
''' <seealso class='Exec' />
Public Sub Exec(ByVal CmdName As String, ByVal ExecuteOption As vsCommandExecOption, ByRef VariantIn As Object, ByRef VariantOut As Object, ByRef handled As Boolean) Implements IDTCommandTarget.Exec
    '
    handled = False
    '
    If ExecuteOption = vsCommandExecOption.vsCommandExecOptionDoDefault Then
        '
        If CmdName.StartsWith("AxtCs2008_2K5.Connect.") Then
            '
            handled = True
            '
            If CmdName.Equals("AxtCs2008_2K5.Connect.LoadCS2k5NET") Then
                ' Ignore
            Else
                '
                If (Not m_oCsAddin Is Nothing) Then m_oCsAddin.HandleCommand(CmdName)
                '
            End If
            '
        End If

    End If
    '
End Sub

''' <summary>
''' Implements the QueryStatus method of the IDTCommandTarget interface.
''' This is called when the command's availability is updated.
''' </summary>
''' <param term='commandName'>The name of the command to determine state for.</param>
''' <param term='neededText'>Text that is needed for the command.</param>
''' <param term='status'>The state of the command in the user interface.</param>
''' <param term='commandText'>Text requested by the neededText parameter.</param>
''' <seealso class='Exec' />
Public Sub QueryStatus(ByVal CmdName As String, ByVal NeededText As vsCommandStatusTextWanted, ByRef StatusOption As vsCommandStatus, ByRef CommandText As Object) Implements IDTCommandTarget.QueryStatus

    ' Only plain status queries are answered. When the IDE asks for a name or status text,
    ' StatusOption is left as passed and CommandText is not set.
    If NeededText = vsCommandStatusTextWanted.vsCommandStatusTextWantedNone Then

        If CmdName.StartsWith("AxtCs2008_2K5.Connect.") Then
            ' Every command with this prefix is reported as supported and enabled, whether or not
            ' the engine is loaded. The two enum values add up to the combined flags, 1 + 2 = 3.
            StatusOption = CType(vsCommandStatus.vsCommandStatusSupported + vsCommandStatus.vsCommandStatusEnabled, vsCommandStatus)
        Else
            ' Commands outside the prefix are reported as not supported by this add-in.
            StatusOption = vsCommandStatus.vsCommandStatusUnsupported
        End If

    End If

End Sub

''' <summary>
''' Releases the property tips hook, then stops the CvaEngine, then the CCsAddin engine. It does
''' nothing for a skipped load or once the flag is set, and it never sets the flag itself;
''' OnBeginShutdown does that after calling here.
''' </summary>
Private Sub CallOnDisconnection()
    Try
        '
        If m_bAddinWasNotLoaded Then
            '
            Exit Sub
        Else
            '
        End If
        '
        If m_bOnDisconnectionWasCalled Then
            '
            Exit Sub
            '
        End If
        '
        If g_oFormPropertyTipsHook IsNot Nothing Then
            g_oFormPropertyTipsHook.Shutdown()
            ' Cleared so the window event handlers, which test it for Nothing, stop forwarding
            ' windows to it.
            g_oFormPropertyTipsHook = Nothing
        End If
        '
        If g_oCvaEngine IsNot Nothing Then g_oCvaEngine.StopEngine()
        ' m_oCsAddin is created in every OnConnection that gets past the reentry check, so it
        ' exists whenever the not-loaded flag is False here.
        m_oCsAddin.StopEngine()
        '
    Catch iErr As SyvoRixException
        Throw
    Catch iEx As Exception
        Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K5.Connector.Connect.CallOnDisconnection", iEx)
    End Try
    '
End Sub

''' <summary>
''' Treats the IDE as being on its first run when its CommandBars collection is not available. With
''' On Error Resume Next, a failing CType leaves iCbrs as Nothing, so an exception also yields True.
''' </summary>
Private Function IsFirstVisualStudioRun() As Boolean
    On Error Resume Next

    IsFirstVisualStudioRun = False
    Dim iCbrs As Microsoft.VisualStudio.CommandBars.CommandBars = Nothing

    iCbrs = CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars)

    IsFirstVisualStudioRun = iCbrs Is Nothing
End Function


Partial Private Class CCsAddin
    '
    ' Should remain alive, otherwise cannot load CSNET2K5
    '
    Private m_oSuppGlobal_KeepLoaded As New CyvaTor.CSuppGlobal
    '
    Private m_oMainCommandbar As SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar
    '
    Private m_IdeStatusBar As SyvoRix.CodeSMART2008_2K5.Utility.IdeStatusBar

    ' IDE items
    '
    Private WithEvents m_evtSol As EnvDTE.SolutionEvents
    ''' <summary>
    ''' Set to Nothing in StopEngine, together with m_evtSol.
    ''' </summary>
    Private WithEvents m_oCmdEvents As EnvDTE.CommandEvents
    Private WithEvents m_oDebuggerEvents As EnvDTE.DebuggerEvents
    '
    Private WithEvents tmrSplash As System.Timers.Timer
    '
    Private lLibTestDLL As Long
    '
    Private WithEvents m_oWindowEvents As PelvoRio.CWindowHandler

    ''' <summary>
    ''' ANSI entry of the shell path function. A nonzero result marks a path it treats as a network
    ''' path, and InsurePhysicalFileExists then skips opening the database at that location.
    ''' </summary>
    Private Declare Ansi Function PathIsNetworkPath Lib "shlwapi" Alias "PathIsNetworkPathA" (ByVal pszPath As String) As Integer

    ''' <summary>
    ''' Start-up for build and automation runs, and the order matters. The settings objects come
    ''' first because InitAppPath and the checks read g_oAppSettings_HKCU. InitDataObjects then
    ''' creates g_oWorkspace, which the file checks use when they open databases through
    ''' DatabaseOpensOkay. The clipboard is saved first and restored in Finally, even when a step
    ''' throws.
    ''' </summary>
    Public Sub StartEngine_CommandLine()
        '
        Try
            '
            Globals.Utils.SaveRestoreClipboard(Globals.Utils.SaveRestoreClipboardOperation.Save)
            '
            InitAppSettingsObjects() 'AppSettingsObjects
            ' Resolves g_sAppPath, which is passed to every CreateDatabaseFromDtd call in the
            ' checks below.
            InitAppPath() 'AppPath
            'DataObjects ----------------------------------------
            ' Initializes access BD
            InitDataObjects()
            ' Makes sure the offline, personal and team database files exist, falling back to
            ' default folders where needed. It can show message boxes when a folder cannot be
            ' created.
            InsurePhysicalFilesExist()
            InsureCustomDicLocationIsValid() ' Verify we can use custom dictionary files and if not revert to default
            '
            g_oDbServer = New SyvoRix.CodeSMART2008_2K5.Globals.DbServer()
            '
            g_oCA = New SyvoRix.CodeSMART2008_2K5.Globals.CodeAutomation(g_dteMain, g_oAppSettings_HKCU, g_oDbServer, g_oWorkspace)
            ' The DbServer and the CodeAutomation object refer to each other. The automation
            ' object receives the server in its constructor, and the server gets it back through
            ' SetCaObject, so both must exist before this call.
            g_oDbServer.SetCaObject(g_oCA)
            '
            g_oXmlCommentsInserter = New SyvoRix.CodeSMART2008_2K5.XmlComments.XmlCommentsInserter(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, Nothing, True)
            '
        Catch ex As Exception
            ' Any failure is shown, and the steps after the failing one are skipped.
            Globals.Utils.ExceptionMessage("Exception while initializing the main CodeSMART engine.", ex)
        Finally
            '
            Globals.Utils.SaveRestoreClipboard(Globals.Utils.SaveRestoreClipboardOperation.Restore)
            '
        End Try
        '
    End Sub

    ''' <summary>
    ''' Deletes every command whose name starts with the given prefix. Matches are first gathered
    ''' into a list and deleted after the enumeration, so the Commands collection is not changed
    ''' while it is being enumerated. On Error Resume Next skips any command that cannot be read or
    ''' deleted.
    ''' </summary>
    Private Sub DeleteG2AndG2BetaCommands()
        On Error Resume Next
        '
        Dim iComnd As Command, oEnum As System.Collections.IEnumerator = g_dteMain.Commands.GetEnumerator
        Dim oStale As New System.Collections.ArrayList
        '
        While oEnum.MoveNext
            iComnd = CType(oEnum.Current, EnvDTE.Command)
            '
            If iComnd.Name.StartsWith("AxtCsG2Connector.Connect.") Then
                oStale.Add(iComnd)
            End If
            '
        End While
        For Each iComnd In oStale
            iComnd.Delete()
        Next
        '
        If TypeOf oEnum Is IDisposable Then CType(oEnum, IDisposable).Dispose()
        '
    End Sub

    ''' <summary>
    ''' UI-setup start: removes the prefixed commands, loads settings, records DTE information,
    ''' resolves the app path and then builds the command bars. The face copier engine is
    ''' initialized before MainCommandbar.UISetup and processed only after UISetup has run.
    ''' </summary>
    Public Sub StartEngine_UISetup()
        '
        Try
            DeleteG2AndG2BetaCommands() ' We can not delete G2 and G2 Beta commands at startup (locked by other apps)

            '
            'CommandBar menu bitmaps ----------------------------
            Globals.Utils.SaveRestoreClipboard(Globals.Utils.SaveRestoreClipboardOperation.Save)
            '
            InitAppSettingsObjects() 'AppSettingsObjects
            SaveDTEInfoInRegistry() 'SaveDTEInfoInRegistry
            InitAppPath() 'AppPath
            '
            ' Save original images to tag and initialize the images copier (CopyFaceImage calls)
            '
            SyvoRix.CodeSMART2008_2K5.Globals.CbrButtonInitializer.CommandbarFaceCopierEngine_Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU)
            'Keyboard Shortcuts 
            g_oKeybShortcuts = New SyvoRix.CodeSMART2008_2K5.Globals.KeyboardShortcuts(g_oAppSettings_HKCU)
            ' Shortcuts are loaded into g_oKeybShortcuts before the command bar is built, and
            ' StopEngine_UISetup releases them again.
            g_oKeybShortcuts.LoadShortcuts()
            '
            m_oMainCommandbar = New SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar
            m_oMainCommandbar.UISetup(True, 0)

            ' Process image copy - copy original images from tags to commandbars and buttons (calls CopyFaceImage)
            SyvoRix.CodeSMART2008_2K5.Globals.CbrButtonInitializer.CommandbarFaceCopierEngine_Process()

        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while initializing the main CodeSMART engine.", ex)
        Finally
            '
            Globals.Utils.SaveRestoreClipboard(Globals.Utils.SaveRestoreClipboardOperation.Restore)
            '
        End Try
        '
    End Sub
    '
    Public Sub StopEngine_UISetup()
        '
        Try
            ' Errors from the forced stop are ignored, so the command bars are still removed.
            SyvoRix.CodeSMART2008_2K5.Globals.CbrButtonInitializer.CommandbarFaceCopierEngine_ForceFullStop()
        Catch
        End Try
        '
        RemoveCommandbars()
        'Keyboard Shortcuts
        g_oKeybShortcuts = Nothing
        '
        ' Last Output Pane Position
        g_oAppSettings_HKCU.SaveSetting("Settings", "LastOutputPanePos", g_oAppSettings_HKLM.LastApiError)
        'settings objects
        g_oAppSettings_HKCU = Nothing
        ' The output pane setting is saved before both settings objects are released, since
        ' SaveSetting needs the HKCU object.
        g_oAppSettings_HKLM = Nothing
        '
    End Sub
    '
    Public Sub StopEngine()
        '
        tmrSplash = Nothing
        '
        Try
            ' Each component is stopped in its own Try, and Finally releases the global even if
            ' its shutdown throws. One failing part therefore cannot keep the rest of the engine
            ' running. These errors are ignored without a message.
            If m_oWindowEvents IsNot Nothing Then m_oWindowEvents.Shutdown()
        Catch
        Finally
            '
            m_oWindowEvents = Nothing
            '
        End Try

        'Force stop engine
        Try
            ' Forced stop of the face copier, the same as in StopEngine_UISetup.
            SyvoRix.CodeSMART2008_2K5.Globals.CbrButtonInitializer.CommandbarFaceCopierEngine_ForceFullStop()
        Catch
        End Try

        '
        ' Last Output Pane Position
        '
        If g_oAppSettings_HKCU IsNot Nothing Then
            '
            g_oAppSettings_HKCU.SaveSetting("Settings", "LastOutputPanePos", g_oAppSettings_HKLM.LastApiError)
            '
        End If

        'Releases Events
        m_evtSol = Nothing
        m_oCmdEvents = Nothing
        m_oDebuggerEvents = Nothing
        Try
            If g_oAutoText IsNot Nothing Then Call g_oAutoText.Shutdown()
        Catch
        Finally
            '
            g_oAutoText = Nothing
            '
        End Try
        '
        g_oTextSuggest = Nothing
        ' These two are released without any shutdown call.
        g_oAutoBrackets = Nothing
        '
        ' Window Activated Listener
        '
        Try
            If g_WindowHandler IsNot Nothing Then g_WindowHandler.Shutdown()
        Catch
        Finally
            '
            g_WindowHandler = Nothing
            '
        End Try

        '
        ' Various Connectors
        '
        Try
            If g_oCodeEngine IsNot Nothing Then g_oCodeEngine.Shutdown()
        Catch
        Finally
            '
            g_oCodeEngine = Nothing
            '
        End Try

        Try
            If g_oAutoSave IsNot Nothing Then g_oAutoSave.FullStop()
        Catch
        Finally
            '
            g_oAutoSave = Nothing
            '
        End Try

        Try
            If g_oAutoBackup IsNot Nothing Then g_oAutoBackup.FullStop()
        Catch
        Finally
            '
            g_oAutoBackup = Nothing
            '
        End Try

        Try
            If g_oDifferences IsNot Nothing Then g_oDifferences.Shutdown()
        Catch
        Finally
            '
            g_oDifferences = Nothing
            '
        End Try

        Try
            If g_oOfflineUpdate IsNot Nothing Then g_oOfflineUpdate.FullStop()
        Catch
        Finally
            '
            g_oOfflineUpdate = Nothing
            '
        End Try

        Try
            If g_oXmlCommentsInserter IsNot Nothing Then g_oXmlCommentsInserter.Shutdown()
        Catch
        Finally
            '
            g_oXmlCommentsInserter = Nothing
            '
        End Try

        Try
            ' Called whether or not a hook was installed; any error is ignored.
            KeyboardHook.KeyboardHook.RemoveKeyboardHook()
        Catch
        End Try

        Try
            RemoveCommandbars()
        Catch
        End Try

        Try
            ' DestroyToolWindows shuts down each tool window object and shows a message for each
            ' failure, unlike the silent steps around it.
            DestroyToolWindows()
        Catch
        End Try

        Try
            If g_oCodeWindowHook IsNot Nothing Then g_oCodeWindowHook.Shutdown()
        Catch
        Finally
            g_oCodeWindowHook = Nothing
        End Try

        Try
            ' g_oToolWindows is shut down only after the tool windows themselves.
            If g_oToolWindows IsNot Nothing Then g_oToolWindows.Shutdown()
        Catch
        Finally
            g_oToolWindows = Nothing
        End Try

        Try
            ' The status bar text is the last step, and m_IdeStatusBar is released afterwards even
            ' if setting the text fails.
            If m_IdeStatusBar IsNot Nothing Then m_IdeStatusBar.SetText("SyvoRix CodeSMART 2009 for VS.NET was successfully unloaded.")
        Catch
        Finally
            m_IdeStatusBar = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Writes a diagnostic list through ODS: whether the DTE and its CommandBars collection are
    ''' set, then the name of each command bar. On Error Resume Next lets the dump continue past a
    ''' bar that fails.
    ''' </summary>
    Private Sub OdsCommandbars()

        On Error Resume Next

        Dim iCbrs As Microsoft.VisualStudio.CommandBars.CommandBars, iCbr As Microsoft.VisualStudio.CommandBars.CommandBar
        Dim lCount As Integer, sName As String

        sName = "........................."
        ODS(sName)
        sName = "DTE object valid:"
        ODS(sName)
        sName = CStr(g_dteMain IsNot Nothing)
        ODS(sName)

        iCbrs = CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars)

        sName = "Collection valid"
        ODS(sName)
        sName = CStr(iCbrs IsNot Nothing)
        ODS(sName)
        sName = "........................."
        ODS(sName)
        sName = "Controls:"
        ODS(sName)
        sName = "........................."
        ODS(sName)

        ' CommandBars is 1-based and is walked from last to first; with Count 3, bars 3, 2 and 1
        ' are written in that order. Each name is assigned back unchanged after it is written.
        For lCount = iCbrs.Count To 1 Step -1
            iCbr = iCbrs(lCount) : sName = iCbr.Name
            ODS(sName) : iCbr.Name = sName
        Next

    End Sub

    ''' <summary>
    ''' Offline databases are handled by InsureOfflineIsValid. The personal and team files each go
    ''' through InsurePhysicalFileExists with their name and team flag.
    ''' </summary>
    Private Sub InsurePhysicalFilesExist()
        '
        ' Main DTD files - these are required for the newly added functionality that
        '   gets settings from the database, as these files need to be created first
        '   on our machine before DAO is fired.
        '
        InsureOfflineIsValid()
        ' sWhichOne builds the registry value names, here PersonalDbPath, PersonalDbPathSetByUser
        ' and PersonalDbPathAlreadyVerified, and the file name Personal.mdb.
        InsurePhysicalFileExists("Personal", "pdat.dtd", False)
        ' Same for Team: TeamDbPath and Team.mdb, created as a team database when needed.
        InsurePhysicalFileExists("Team", "tdat.dtd", True)
        '
    End Sub

    ''' <summary>
    ''' Adds rows for Visual C++, HTML, XML and SQL to the Languages table of the code or team
    ''' database when no row has that name. Names are compared trimmed and lowercased, so a row
    ''' named '  HTML ' counts as HTML. Does nothing when g_oDbServer is Nothing or the database
    ''' cannot be opened.
    ''' </summary>
    Private Sub MakeSureDatabaseHasAllLanguages(ByVal bTeam As Boolean)
        '
        If g_oDbServer Is Nothing Then Exit Sub

        '
        Dim sName As String = ""
        Dim bVcpp As Boolean = False, bHTML As Boolean = False, bXML As Boolean = False
        Dim bJSharp As Boolean = False, bSQL As Boolean = False, bCSS As Boolean = False

        'CodeSMART
        If g_oDbServer.InsureDbOpened(False) = True Then
            '
            'CodeSMART
            Dim oRs As DAO.Recordset

            ' bTeam selects the team database. Team rows also get SupportsEH and LangType values.
            If bTeam = False Then
                oRs = g_oDbServer.gDbCode.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenTable)
            Else
                oRs = g_oDbServer.gDbTeam.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenTable)
            End If

            If oRs IsNot Nothing Then
                With oRs
                    ' One pass over all rows sets a flag for each language found; rows with a
                    ' DBNull name are skipped.
                    While .EOF = False
                        If IsDBNull(.Fields("Name").Value) = False Then
                            sName = CStr(.Fields("Name").Value)
                            If sName.Trim.ToLower.Equals("visual c++") Then
                                bVcpp = True
                            ElseIf sName.Trim.ToLower.Equals("html") Then
                                bHTML = True
                            ElseIf sName.Trim.ToLower.Equals("xml") Then
                                bXML = True
                            ElseIf sName.Trim.ToLower.Equals("sql") Then
                                bSQL = True
                            ElseIf sName.Trim.ToLower.Equals("css") Then
                                bCSS = True
                            ElseIf sName.Trim.ToLower.Equals("visual j#") Then
                                bJSharp = True
                            End If
                        End If
                        '
                        .MoveNext()
                    End While
                    '
                    If bVcpp = False Then
                        On Error Resume Next
                        ' With On Error Resume Next in force, an empty table makes MoveFirst and
                        ' MoveLast fail without stopping the insert.
                        .MoveFirst() : .MoveLast()
                        .AddNew() : .Fields("Name").Value = "Visual C++"
                        ' In a single-line If, every statement after Then belongs to the If, so
                        ' both fields are set only for the team table; personal rows get the name
                        ' only.
                        If bTeam = True Then .Fields("SupportsEH").Value = 0 : .Fields("LangType").Value = 3
                        ' Each missing language is written by its own Update, and with Resume Next
                        ' a failing insert does not block the ones after it.
                        .Update()
                    End If
                    '
                    If bHTML = False Then
                        On Error Resume Next
                        .MoveFirst() : .MoveLast()
                        .AddNew() : .Fields("Name").Value = "HTML"
                        If bTeam = True Then .Fields("SupportsEH").Value = 0 : .Fields("LangType").Value = 4
                        .Update()
                    End If
                    '
                    If bXML = False Then
                        On Error Resume Next
                        .MoveFirst() : .MoveLast()
                        .AddNew() : .Fields("Name").Value = "XML"
                        If bTeam = True Then .Fields("SupportsEH").Value = 0 : .Fields("LangType").Value = 5
                        .Update()
                    End If
                    '
                    If bSQL = False Then
                        On Error Resume Next
                        .MoveFirst() : .MoveLast()
                        .AddNew() : .Fields("Name").Value = "SQL"
                        If bTeam = True Then .Fields("SupportsEH").Value = 0 : .Fields("LangType").Value = 6
                        .Update()
                    End If
                    '
                End With
                '
                oRs.Close() : oRs = Nothing
            End If
        End If
        '
    End Sub
    '
    Private Sub InsureCustomDicLocationIsValid()
        '
        ' This is for old users that are using CDrive\CodeSMART
        '
        Dim iCustomDicLocation As String = "", sCustomDicFile As String = "", sTemplate As String = ""
        ' Checks that the custom dictionary file can be written. If it cannot, the setting is
        ' pointed back at the default Proof folder under the application data folder.
        Dim iHelper As New CyvaTor.CSuppGlobal

        sTemplate = iHelper.AppDataFolder & "Proof\"

        iCustomDicLocation = CStr(g_oAppSettings_HKCU.GetSetting("Spelling", "CustomDicPath", sTemplate))

        ' Makes the path joinable with the file name. 'D:\Dic' becomes 'D:\Dic\', and the probed
        ' file is 'D:\Dic\custom.dic' when the file setting is absent.
        If Not iCustomDicLocation.EndsWith("\") Then iCustomDicLocation += "\"

        sCustomDicFile = CStr(g_oAppSettings_HKCU.GetSetting("Spelling", "CustomDicFile", "custom.dic"))

        Try
            ' File.OpenWrite creates the file when it does not exist, so a successful probe can
            ' leave an empty dictionary file behind.
            Dim iFil As System.IO.FileStream = System.IO.File.OpenWrite(iCustomDicLocation & sCustomDicFile)

            iFil.Close()
        Catch
            ' The paths are compared case-insensitively, and the setting is rewritten only when
            ' the failing location differs from the default.
            If sTemplate.ToLower.Equals(iCustomDicLocation.ToLower) = False Then
                g_oAppSettings_HKCU.SaveSetting("Spelling", "CustomDicPath", sTemplate)
            End If
        End Try

    End Sub
    '
    Private Sub InsureOfflineIsValid()
        '
        Dim bOfflineWasNotOnDefault As Boolean
        ' Works out the offline databases folder. It uses the stored OfflineDBPath or stores the
        ' default one, makes sure the folder exists, then checks that Personal.mdb opens and that
        ' Team.mdb exists. Where a custom folder fails, it falls back to the default folder.
        Dim iHelper As New CyvaTor.CSuppGlobal
        Dim sTemplate As String = ""

        sTemplate = iHelper.MyCsDocsFolder & "Databases\Offline\"
        iHelper = Nothing

        Dim sDatabasesPath As String = ""

        ' An empty value means no folder was ever stored. The default is saved, and
        ' bOfflineWasNotOnDefault stays False.
        sDatabasesPath = CStr(g_oAppSettings_HKCU.GetSetting("Databases\Offline", "OfflineDBPath", ""))

        If sDatabasesPath.Length = 0 Then
            g_oAppSettings_HKCU.SaveSetting("Databases\Offline", "OfflineDBPath", sTemplate)
            sDatabasesPath = sTemplate
        Else
            If Not sDatabasesPath.EndsWith("\") Then sDatabasesPath += "\"
            ' The comparison happens after the trailing backslash is added, so 'D:\Off' and
            ' 'd:\off\' both match a default of 'D:\Off\'.
            bOfflineWasNotOnDefault = sDatabasesPath.ToLower <> sTemplate.ToLower
        End If

        'If offline databases location does not exist 
        If Not System.IO.Directory.Exists(sDatabasesPath) Then

            Try
                System.IO.Directory.CreateDirectory(sDatabasesPath)

            Catch ex As Exception
                'If Offline was not on default - possibly we could not access new location - revert to default
                If bOfflineWasNotOnDefault Then
                    Dim strReset As String = ""
                    strReset = CStr(g_oAppSettings_HKCU.GetSetting("Databases\Offline", "OfflineDatabaseSetByUser", ""))


                    ' A folder the user set explicitly, marked by the exact text 'Yes', is not
                    ' replaced. The error is shown and the method leaves, so Personal.mdb and
                    ' Team.mdb are not checked in this run.
                    If strReset.Equals("Yes") Then
                        MsgBox("Could not create offline databases location. Tried and failed creating folder: '" & sDatabasesPath & "'" & vbNewLine & vbNewLine & _
                    "Error message: " & ex.Message, MsgBoxStyle.Critical, "CodeSMART")
                        Exit Sub
                    Else
                        ' Otherwise the stored path is switched back to the default, and that
                        ' folder is created in its place.
                        g_oAppSettings_HKCU.SaveSetting("Databases\Offline", "OfflineDBPath", sTemplate)
                        sDatabasesPath = sTemplate

                        If Not System.IO.Directory.Exists(sDatabasesPath) Then
                            Try
                                System.IO.Directory.CreateDirectory(sDatabasesPath)

                            Catch ex1 As Exception
                                MsgBox("Could not create offline databases default location. Tried and failed creating folder: '" & sDatabasesPath & "'" & vbNewLine & vbNewLine & _
                                    "Error message: " & ex1.Message, MsgBoxStyle.Critical, "CodeSMART")
                                Exit Sub
                            End Try
                        End If
                    End If
                Else
                    ' Reached when creating the default folder itself fails. The method leaves
                    ' without touching the database files.
                    MsgBox("Could not create offline databases default location. Tried and failed creating folder: '" & sDatabasesPath & "'" & vbNewLine & vbNewLine & _
                            "Error message: " & ex.Message, MsgBoxStyle.Critical, "CodeSMART")
                    Exit Sub
                End If

            End Try
        End If

        'If offline personal database exists AND opens OK 
        If IO.File.Exists(sDatabasesPath & "Personal.mdb") = True Then
            ' An existing Personal.mdb that cannot be opened through g_oWorkspace makes a custom
            ' folder fall back to the default. At the default folder nothing is changed.
            If DatabaseOpensOkay(sDatabasesPath & "Personal.mdb") = False Then
                'If Offline was not on default - possibly user access rights have changed
                If sDatabasesPath.ToLower.Equals(sTemplate.ToLower) = False Then

                    g_oAppSettings_HKCU.SaveSetting("Databases\Offline", "OfflineDBPath", sTemplate)
                    sDatabasesPath = sTemplate

                    If Not System.IO.Directory.Exists(sDatabasesPath) Then
                        Try
                            System.IO.Directory.CreateDirectory(sDatabasesPath)

                        Catch ex1 As Exception
                            MsgBox("Could not create offline databases default location. Tried and failed creating folder: '" & sDatabasesPath & "'" & vbNewLine & vbNewLine & _
                                "Error message: " & ex1.Message, MsgBoxStyle.Critical, "CodeSMART")
                            Exit Sub
                        End Try
                    End If

                    ' A new personal database is built from the DTD only if the default folder
                    ' does not have one yet; a failure is only logged.
                    If IO.File.Exists(sDatabasesPath & "Personal.mdb") = False Then
                        If Globals.Utils.CreateDatabaseFromDtd(False, g_sAppPath, sDatabasesPath) = False Then
                            Globals.Utils.LogOnly("Could not create default offline database at default location (1).")
                        End If
                    End If

                End If

            End If

        Else
            'If offline personal database does not exist try to create it
            If Globals.Utils.CreateDatabaseFromDtd(False, g_sAppPath, sDatabasesPath) = False Then
                'If Offline was not on default - possibly we could not access new location - revert to default
                If sDatabasesPath.ToLower.Equals(sTemplate.ToLower) = False Then
                    ' Creation failed at a custom folder, so the same fallback to the default
                    ' folder runs. At the default folder the failure is left as it is.
                    g_oAppSettings_HKCU.SaveSetting("Databases\Offline", "OfflineDBPath", sTemplate)
                    sDatabasesPath = sTemplate

                    If Not System.IO.Directory.Exists(sDatabasesPath) Then
                        Try
                            System.IO.Directory.CreateDirectory(sDatabasesPath)

                        Catch ex1 As Exception
                            MsgBox("Could not create offline databases default location. Tried and failed creating folder: '" & sDatabasesPath & "'" & vbNewLine & vbNewLine & _
                                "Error message: " & ex1.Message, MsgBoxStyle.Critical, "CodeSMART")
                            Exit Sub
                        End Try
                    End If

                    If IO.File.Exists(sDatabasesPath & "Personal.mdb") = False Then
                        If Globals.Utils.CreateDatabaseFromDtd(False, g_sAppPath, sDatabasesPath) = False Then
                            Globals.Utils.LogOnly("Could not create default offline database at default location (2).")
                        End If
                    End If

                End If
            End If
        End If

        ' Team.mdb is checked in whatever folder is current after the fallbacks above, and created
        ' from the DTD when it is not there.
        If IO.File.Exists(sDatabasesPath & "Team.mdb") Then
        Else
            If Globals.Utils.CreateDatabaseFromDtd(True, g_sAppPath, sDatabasesPath) = False Then
                Globals.Utils.LogOnly("Could not create default offline team database.")
            End If
        End If
        '
    End Sub
    '
    Private Sub InsurePhysicalFileExists( _
            ByVal sWhichOne As String, ByVal sDtdFile As String, _
            ByVal bIsTeamDb As Boolean)
        '
        Dim sDbPath As String = "", sTemplate As String = "", sDbPathSetByUser As String = "", sDbPathAlreadyVerified As String = ""
        ' Resolves one database location from the registry. With no stored path, the database is
        ' built in the default Databases folder and that path is recorded. A custom path is
        ' checked once: a network path or a file that opens is accepted and marked 'Done';
        ' otherwise a new database is built in the default folder and the path is switched there.
        ' A path equal to the default is left untouched.
        Dim iGlobal As CyvaTor.CSuppGlobal

        sDbPath = CStr(g_oAppSettings_HKCU.GetSetting("Databases", sWhichOne & "DbPath", ""))
        iGlobal = New CyvaTor.CSuppGlobal
        ' The default folder is the MyCsDocsFolder of CSuppGlobal plus 'Databases\', ending in a
        ' backslash.
        sTemplate = iGlobal.MyCsDocsFolder & "Databases\"
        iGlobal = Nothing

        If sDbPath.Length > 0 Then
            '
            If sDbPath.ToLower.Equals(sTemplate.ToLower) Then Exit Sub

            '
            ' Custom location; empty dir = overwrite
            ' Not empty = insure its compatibility
            '
            sDbPathSetByUser = ""
            sDbPathSetByUser = CStr(g_oAppSettings_HKCU.GetSetting("Databases", sWhichOne & "DbPathSetByUser", ""))
            sDbPathAlreadyVerified = ""
            sDbPathAlreadyVerified = CStr(g_oAppSettings_HKCU.GetSetting("Databases", sWhichOne & "DbPathAlreadyVerified", ""))

            ' Either marker with any text skips the check, so it runs at most once until both
            ' values are cleared.
            If sDbPathSetByUser.Length = 0 And sDbPathAlreadyVerified.Length = 0 Then
                If PathIsNetworkPath(sDbPath) <> 0 Then
                    ' Do not try to check if file Xxx.mdb exists on a network path.
                    g_oAppSettings_HKCU.SaveSetting("Databases", sWhichOne & "DbPathAlreadyVerified", "Done")
                Else
                    ' The stored path is used as it is and must end with a backslash: 'D:\Db\'
                    ' plus 'Team' plus '.mdb' gives 'D:\Db\Team.mdb'.
                    If DatabaseOpensOkay(sDbPath & sWhichOne & ".mdb") Then
                        ' Do not move database to default location, keep it here so we don't copy the default one
                        '   when assembly runs in a different version (we won't loose anything)
                        g_oAppSettings_HKCU.SaveSetting("Databases", sWhichOne & "DbPathAlreadyVerified", "Done")
                    Else
                        ' If creation at the default folder fails, nothing is saved, and the check
                        ' runs again on the next start.
                        If Globals.Utils.CreateDatabaseFromDtd(bIsTeamDb, g_sAppPath, sTemplate) Then
                            g_oAppSettings_HKCU.SaveSetting("Databases", sWhichOne & "DbPath", sTemplate)
                            g_oAppSettings_HKCU.SaveSetting("Databases", sWhichOne & "DbPathAlreadyVerified", "Done")
                        End If
                    End If
                End If
            End If
            '
        Else
            ' The same rule applies when no path is stored: the registry is updated only once the
            ' database has been created.
            If Globals.Utils.CreateDatabaseFromDtd(bIsTeamDb, g_sAppPath, sTemplate) Then
                g_oAppSettings_HKCU.SaveSetting("Databases", sWhichOne & "DbPath", sTemplate)

                g_oAppSettings_HKCU.SaveSetting("Databases", sWhichOne & "DbPathAlreadyVerified", "Done")
            End If
        End If
        '
    End Sub
    '
    Public Function DatabaseOpensOkay(ByVal sDatabase As String) As Boolean
        ' Tests the file by opening it through g_oWorkspace. Any exception, including one from a
        ' missing workspace, gives False, and an opened database is closed again in Finally.
        Dim iDb As DAO.Database = Nothing
        DatabaseOpensOkay = False
        '
        Try
            iDb = g_oWorkspace.OpenDatabase(sDatabase)
            If iDb IsNot Nothing Then DatabaseOpensOkay = True
        Catch
        Finally
            If iDb IsNot Nothing Then iDb.Close()
        End Try
        '
    End Function
    '
    Public Sub ToolWindowsRestore()
        '
        Try
            ' A tool window reopens only when both its ToolWindowsRestore flag and its Show flag
            ' are nonzero. It then gets its auto-hide state and a size adjustment from
            ' g_oToolWindows. Every window has its own Try, so one failing window does not stop
            ' the rest, and a missing value reads as 0 except where noted.
            Dim iSettings As CyvaTor.CAppSettings
            '
            iSettings = g_oAppSettings_HKCU
            '
            If g_oCodeManagers IsNot Nothing Then
                ' Code Library is opened through g_oCodeManagers rather than its own object, which
                ' is why the outer test checks g_oCodeManagers.
                If CBool(iSettings.GetSetting("Settings\ToolWindowsRestore", "CodeLibraryExplorer", 0)) Then
                    If CBool(iSettings.GetSetting("Settings\ToolWindows", "ShowCodeLibrary", 0)) Then
                        Try
                            g_oCodeManagers.ShowCodeLibraryManager()
                            g_oCodeLibrary.AutoHides = CBool(iSettings.GetSetting("Settings\ToolWindows", "AutoHidesCodeLibrary", 0))
                            g_oToolWindows.AdjustSizeIfNull(g_oCodeLibrary.Window)
                        Catch
                        End Try
                    End If
                End If
            End If
            '
            If g_oSpChecker IsNot Nothing Then
                ' Example: a restore flag of 1 with ShowSpellingChecker at 0 leaves the window
                ' closed; with both at 1 the results are shown with ShowResults(True).
                If CBool(iSettings.GetSetting("Settings\ToolWindowsRestore", "SpellingChecker", 0)) Then
                    If CBool(iSettings.GetSetting("Settings\ToolWindows", "ShowSpellingChecker", 0)) Then
                        Try
                            g_oSpChecker.ShowResults(True)
                            g_oSpChecker.AutoHides = CBool(iSettings.GetSetting("Settings\ToolWindows", "AutoHidesSpellingChecker", 0))
                            g_oToolWindows.AdjustSizeIfNull(g_oSpChecker.Window)
                        Catch
                        End Try
                    End If
                End If
            End If
            '
            If g_oCodeAnalyzer IsNot Nothing Then
                If CBool(iSettings.GetSetting("Settings\ToolWindowsRestore", "CodeAnalyzer", 0)) Then
                    If CBool(iSettings.GetSetting("Settings\ToolWindows", "ShowCodeAnalyzer", 0)) Then
                        Try
                            g_oCodeAnalyzer.ShowResults(True)
                            g_oCodeAnalyzer.AutoHides = CBool(iSettings.GetSetting("Settings\ToolWindows", "AutoHidesCodeAnalyzer", 0))
                            g_oToolWindows.AdjustSizeIfNull(g_oCodeAnalyzer.Window)
                        Catch
                        End Try
                    End If
                End If
            End If
            '
            If g_oDesignerAnalyzer IsNot Nothing Then
                If CBool(iSettings.GetSetting("Settings\ToolWindowsRestore", "DesignerAnalyzer", 0)) Then
                    If CBool(iSettings.GetSetting("Settings\ToolWindows", "ShowDesignerAnalyzer", 0)) Then
                        Try
                            g_oDesignerAnalyzer.ShowResults(True)
                            g_oDesignerAnalyzer.AutoHides = CBool(iSettings.GetSetting("Settings\ToolWindows", "AutoHidesDesignerAnalyzer", 0))
                            g_oToolWindows.AdjustSizeIfNull(g_oDesignerAnalyzer.Window)
                        Catch
                        End Try
                    End If
                End If
            End If
            '
            If g_oRevStr IsNot Nothing Then
                If CBool(iSettings.GetSetting("Settings\ToolWindowsRestore", "ReviewString", 0)) Then
                    If CBool(iSettings.GetSetting("Settings\ToolWindows", "ShowRevStr", 0)) Then
                        Try
                            g_oRevStr.ShowResults(True)
                            g_oRevStr.AutoHides = CBool(iSettings.GetSetting("Settings\ToolWindows", "AutoHidesRevStr", 0))
                            g_oToolWindows.AdjustSizeIfNull(g_oRevStr.Window)
                        Catch
                        End Try
                    End If
                End If
            End If
            '
            If g_oXMLAnalyzer IsNot Nothing Then
                If CBool(iSettings.GetSetting("Settings\ToolWindowsRestore", "XMLAnalyzer", 0)) Then
                    If CBool(iSettings.GetSetting("Settings\ToolWindows", "ShowXMLAnalyzer", 0)) Then
                        Try
                            g_oXMLAnalyzer.ShowResults(True)
                            g_oXMLAnalyzer.AutoHides = CBool(iSettings.GetSetting("Settings\ToolWindows", "AutoHidesXMLAnalyzer", 0))
                            g_oToolWindows.AdjustSizeIfNull(g_oXMLAnalyzer.Window)
                        Catch
                        End Try
                    End If
                End If
            End If
            '
            If g_oPreviewXML IsNot Nothing Then
                If CBool(iSettings.GetSetting("Settings\ToolWindowsRestore", "XMLPreview", 0)) Then
                    If CBool(iSettings.GetSetting("Settings\ToolWindows", "ShowPreviewXML", 0)) Then
                        Try
                            g_oPreviewXML.ShowResults()
                            g_oPreviewXML.AutoHides = CBool(iSettings.GetSetting("Settings\ToolWindows", "AutoHidesPreviewXML", 0))
                            g_oToolWindows.AdjustSizeIfNull(g_oPreviewXML.Window)
                        Catch
                        End Try
                    End If
                End If
            End If
            '
            If g_oBmk IsNot Nothing Then
                If CBool(iSettings.GetSetting("Settings\ToolWindowsRestore", "FindBookmarks", 0)) Then
                    If CBool(iSettings.GetSetting("Settings\ToolWindows", "ShowBmk", 0)) Then
                        Try
                            g_oBmk.ShowResults(True)
                            g_oBmk.AutoHides = CBool(iSettings.GetSetting("Settings\ToolWindows", "AutoHidesBmk", 0))
                            g_oToolWindows.AdjustSizeIfNull(g_oBmk.Window)
                        Catch
                        End Try
                    End If
                End If
            End If
            '
            If Not g_oCodeFlow Is Nothing Then
                If CBool(iSettings.GetSetting("Settings\ToolWindowsRestore", "CodeFlowExplorer", 0)) Then
                    If CBool(iSettings.GetSetting("Settings\ToolWindows", "ShowCodeFlow", 0)) Then
                        Try
                            ' Code Flow and Designer Explorer open through ShowWindow instead of
                            ' ShowResults.
                            g_oCodeFlow.ShowWindow()
                            g_oCodeFlow.AutoHides = CBool(iSettings.GetSetting("Settings\ToolWindows", "AutoHidesCodeFlow", 0))
                            g_oToolWindows.AdjustSizeIfNull(g_oCodeFlow.Window)
                        Catch
                        End Try
                    End If
                End If
            End If
            '
            If g_oDesignerExplorer IsNot Nothing Then
                If CBool(iSettings.GetSetting("Settings\ToolWindowsRestore", "DesignerExplorer", 0)) Then
                    ' Designer Explorer uses the ControlsTree value names for its show and
                    ' auto-hide flags.
                    If CBool(iSettings.GetSetting("Settings\ToolWindows", "ShowControlsTree", 0)) Then
                        Try
                            g_oDesignerExplorer.ShowWindow()
                            g_oDesignerExplorer.AutoHides = CBool(iSettings.GetSetting("Settings\ToolWindows", "AutoHidesControlsTree", 0))
                            g_oToolWindows.AdjustSizeIfNull(g_oDesignerExplorer.Window)
                        Catch
                        End Try
                    End If
                End If
            End If
            '
            If g_oXRefs IsNot Nothing Then
                If CBool(iSettings.GetSetting("Settings\ToolWindowsRestore", "FindReferences", 0)) Then
                    If CBool(iSettings.GetSetting("Settings\ToolWindows", "ShowFindRefs", 0)) Then
                        Try
                            g_oXRefs.ShowResults(True)
                            g_oXRefs.AutoHides = CBool(iSettings.GetSetting("Settings\ToolWindows", "AutoHidesFindRefs", 0))
                            g_oToolWindows.AdjustSizeIfNull(g_oXRefs.Window)
                        Catch
                        End Try
                    End If
                End If
            End If
            '
            If g_oExtFind IsNot Nothing Then
                If CBool(iSettings.GetSetting("Settings\ToolWindowsRestore", "Find&Replace1", 0)) Then
                    If CBool(iSettings.GetSetting("Settings\ToolWindows", "ShowExtFind1", 0)) Then
                        Try
                            ' Extended Find has two windows, 1 and 2. Each has its own flags and
                            ' its own Window1 or Window2 for the size adjustment.
                            g_oExtFind.ShowResults(1, True)
                            g_oExtFind.AutoHides(1) = CBool(iSettings.GetSetting("Settings\ToolWindows", "AutoHidesExtFind1", 0))
                            g_oToolWindows.AdjustSizeIfNull(g_oExtFind.Window1)
                        Catch
                        End Try
                    End If
                End If
            End If

            '
            If g_oExtFind IsNot Nothing Then
                If CBool(iSettings.GetSetting("Settings\ToolWindowsRestore", "Find&Replace2", 0)) Then
                    If CBool(iSettings.GetSetting("Settings\ToolWindows", "ShowExtFind2", 0)) Then
                        Try
                            g_oExtFind.ShowResults(2, True)
                            g_oExtFind.AutoHides(2) = CBool(iSettings.GetSetting("Settings\ToolWindows", "AutoHidesExtFind2", 0))
                            g_oToolWindows.AdjustSizeIfNull(g_oExtFind.Window2)
                        Catch
                        End Try
                    End If
                End If
            End If
            '
            If g_oSolExp IsNot Nothing Then
                ' This is the only restore flag that defaults to 1: Code Explorer reopens unless
                ' the flag was set to 0, provided ShowSolutionExplorer is nonzero.
                If CBool(iSettings.GetSetting("Settings\ToolWindowsRestore", "CodeExplorer", 1)) Then
                    If CBool(iSettings.GetSetting("Settings\ToolWindows", "ShowSolutionExplorer", 0)) Then
                        Try
                            g_oSolExp.Show()
                            g_oSolExp.AutoHides = CBool(iSettings.GetSetting("Settings\ToolWindows", "AutoHidesSolutionExplorer", 0))
                            g_oToolWindows.AdjustSizeIfNull(g_oSolExp.Window)
                        Catch
                        End Try
                    End If
                End If
            End If
            '
            iSettings = Nothing
            '
        Catch
        End Try
        '
    End Sub
    '
    Public Sub ToolWindowsSave()
        '
        If g_oAppSettings_HKCU Is Nothing Then Exit Sub
        '
        Dim iSettings As CyvaTor.CAppSettings
        '
        iSettings = g_oAppSettings_HKCU
        '
        If g_oSolExp IsNot Nothing Then
            ' Only windows already created are saved; a window that was never opened keeps the
            ' values stored earlier. Each state is written as 1 or 0 under Settings\ToolWindows,
            ' the same values ToolWindowsRestore reads as its Show and AutoHides flags.
            If g_oSolExp.IsCreated() Then
                iSettings.SaveSetting("Settings\ToolWindows", "ShowSolutionExplorer", IIf(g_oSolExp.IsVisible(), 1, 0))
                iSettings.SaveSetting("Settings\ToolWindows", "AutoHidesSolutionExplorer", IIf(g_oSolExp.AutoHides = True, 1, 0))
            End If
        End If
        '
        If g_oExtFind IsNot Nothing Then
            If g_oExtFind.IsCreated Then
                ' Both Extended Find windows are saved under the one IsCreated check.
                iSettings.SaveSetting("Settings\ToolWindows", "ShowExtFind1", IIf(g_oExtFind.IsVisible(1) = True, 1, 0))
                iSettings.SaveSetting("Settings\ToolWindows", "AutoHidesExtFind1", IIf(g_oExtFind.AutoHides(1) = True, 1, 0))
                iSettings.SaveSetting("Settings\ToolWindows", "ShowExtFind2", IIf(g_oExtFind.IsVisible(2) = True, 1, 0))
                iSettings.SaveSetting("Settings\ToolWindows", "AutoHidesExtFind2", IIf(g_oExtFind.AutoHides(2) = True, 1, 0))
            End If
        End If

        '
        If g_oXRefs IsNot Nothing Then
            If g_oXRefs.IsCreated Then
                iSettings.SaveSetting("Settings\ToolWindows", "ShowFindRefs", IIf(g_oXRefs.IsVisible() = True, 1, 0))
                iSettings.SaveSetting("Settings\ToolWindows", "AutoHidesFindRefs", IIf(g_oXRefs.AutoHides = True, 1, 0))
            End If
        End If
        '
        If g_oRevStr IsNot Nothing Then
            If g_oRevStr.IsCreated Then
                iSettings.SaveSetting("Settings\ToolWindows", "ShowRevStr", IIf(g_oRevStr.IsVisible() = True, 1, 0))
                iSettings.SaveSetting("Settings\ToolWindows", "AutoHidesRevStr", IIf(g_oRevStr.AutoHides = True, 1, 0))
            End If
        End If
        '
        If g_oXMLAnalyzer IsNot Nothing Then
            If g_oXMLAnalyzer.IsCreated Then
                iSettings.SaveSetting("Settings\ToolWindows", "ShowXMLAnalyzer", IIf(g_oXMLAnalyzer.IsVisible() = True, 1, 0))
                iSettings.SaveSetting("Settings\ToolWindows", "AutoHidesXMLAnalyzer", IIf(g_oXMLAnalyzer.AutoHides = True, 1, 0))
            End If
        End If
        '
        If g_oPreviewXML IsNot Nothing Then
            If g_oPreviewXML.IsCreated() Then
                iSettings.SaveSetting("Settings\ToolWindows", "ShowPreviewXML", IIf(g_oPreviewXML.IsVisible() = True, 1, 0))
                iSettings.SaveSetting("Settings\ToolWindows", "AutoHidesPreviewXML", IIf(g_oPreviewXML.AutoHides = True, 1, 0))
            End If
        End If
        '
        If g_oBmk IsNot Nothing Then
            If g_oBmk.IsCreated() Then
                iSettings.SaveSetting("Settings\ToolWindows", "ShowBmk", IIf(g_oBmk.IsVisible() = True, 1, 0))
                iSettings.SaveSetting("Settings\ToolWindows", "AutoHidesBmk", IIf(g_oBmk.AutoHides = True, 1, 0))
            End If
        End If
        '
        If g_oCodeFlow IsNot Nothing Then
            If g_oCodeFlow.IsCreated Then
                iSettings.SaveSetting("Settings\ToolWindows", "ShowCodeFlow", IIf(g_oCodeFlow.IsVisible() = True, 1, 0))
                iSettings.SaveSetting("Settings\ToolWindows", "AutoHidesCodeFlow", IIf(g_oCodeFlow.AutoHides = True, 1, 0))
            End If
        End If
        '
        If g_oDesignerExplorer IsNot Nothing Then
            If g_oDesignerExplorer.IsCreated Then
                iSettings.SaveSetting("Settings\ToolWindows", "ShowControlsTree", IIf(g_oDesignerExplorer.IsVisible() = True, 1, 0))
                iSettings.SaveSetting("Settings\ToolWindows", "AutoHidesControlsTree", IIf(g_oDesignerExplorer.AutoHides = True, 1, 0))
            End If
        End If
        '
        If g_oSpChecker IsNot Nothing Then
            If g_oSpChecker.IsCreated Then
                iSettings.SaveSetting("Settings\ToolWindows", "ShowSpellingChecker", IIf(g_oSpChecker.IsVisible(), 1, 0))
                iSettings.SaveSetting("Settings\ToolWindows", "AutoHidesSpellingChecker", IIf(g_oSpChecker.AutoHides = True, 1, 0))
            End If
        End If
        '
        If g_oCodeAnalyzer IsNot Nothing Then
            If g_oCodeAnalyzer.IsCreated Then
                iSettings.SaveSetting("Settings\ToolWindows", "ShowCodeAnalyzer", IIf(g_oCodeAnalyzer.IsVisible(), 1, 0))
                iSettings.SaveSetting("Settings\ToolWindows", "AutoHidesCodeAnalyzer", IIf(g_oCodeAnalyzer.AutoHides = True, 1, 0))
            End If
        End If
        '
        If g_oDesignerAnalyzer IsNot Nothing Then
            If g_oDesignerAnalyzer.IsCreated Then
                iSettings.SaveSetting("Settings\ToolWindows", "ShowDesignerAnalyzer", IIf(g_oDesignerAnalyzer.IsVisible(), 1, 0))
                iSettings.SaveSetting("Settings\ToolWindows", "AutoHidesDesignerAnalyzer", IIf(g_oDesignerAnalyzer.AutoHides = True, 1, 0))
            End If
        End If
        '
        If g_oCodeLibrary IsNot Nothing Then
            If g_oCodeLibrary.IsCreated Then
                iSettings.SaveSetting("Settings\ToolWindows", "ShowCodeLibrary", IIf(g_oCodeLibrary.IsVisible(), 1, 0))
                iSettings.SaveSetting("Settings\ToolWindows", "AutoHidesCodeLibrary", IIf(g_oCodeLibrary.AutoHides = True, 1, 0))
            End If
        End If
        '
        iSettings = Nothing
        '
    End Sub
    '
    Public Sub HandleCommand(ByVal CmdName As String)
        '
        If Not m_oMainCommandbar Is Nothing Then
            ' Commands arrive here from Connect.Exec. Nothing happens until the main command bar
            ' object exists.
            m_oMainCommandbar.HandleCommand(CmdName)
        End If
        '
    End Sub
    '
    Private Sub InitAppPath()
        Try
            ' A stored AppPath is accepted only when the connector DLL is in that folder.
            ' Otherwise the path is taken from this assembly's location and stored again.
            g_sAppPath = CStr(g_oAppSettings_HKCU.GetSetting("Settings", "AppPath", ""))
            '
            If g_sAppPath.Length > 0 Then
                If Not g_sAppPath.EndsWith("\") Then g_sAppPath += "\"
                ' The trailing backslash is added first so the DLL name joins into a full file
                ' path; a stale folder without the DLL falls through to the assembly location.
                If File.Exists(g_sAppPath & "SyvoRix.CodeSMART2008_2K5.Connector.dll") Then
                    Exit Sub
                End If
            End If
            '
            g_sAppPath = Me.GetType.Assembly.Location
            ' This cuts the path at the last backslash.
            ' "C:\App\SyvoRix.CodeSMART2008_2K5.Connector.dll" becomes "C:\App", and the line
            ' below turns it into "C:\App\".
            g_sAppPath = g_sAppPath.Substring(0, g_sAppPath.LastIndexOf("\"))
            If Not g_sAppPath.EndsWith("\") Then g_sAppPath += "\"
            ' Saved so the next start finds the folder straight from the setting.
            g_oAppSettings_HKCU.SaveSetting("Settings", "AppPath", g_sAppPath)
            '
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception initializing the application path.", ex)
        End Try
    End Sub
    '
    Private Function InitDataObjects_Helper(ByVal my_dbengine As DAO._DBEngine) As Boolean
        ' Returns True on failure, the opposite sense to InitDataObjects. A workspace for user
        ' Admin is created with a name made of a fixed prefix and the current time, then appended
        ' to the engine's Workspaces. If creation fails, g_oWorkspace keeps its previous value,
        ' and the append is still tried when that value is not Nothing.
        Dim bError As Boolean = False

        Try
            g_oWorkspace = my_dbengine.CreateWorkspace("CodeSMART" & Format(Now, "hhmmsssss").Trim, "Admin", "")
        Catch iEx As Exception
            bError = True
        End Try
        '
        If g_oWorkspace IsNot Nothing Then
            Try
                my_dbengine.Workspaces.Append(g_oWorkspace)
            Catch iEx As Exception
                bError = True
            End Try
        End If
        InitDataObjects_Helper = bError
    End Function

    ''' <summary>
    ''' Returns True on success. DAO.PrivDBEngine is tried first unless DontUsePrivDBEngine is set.
    ''' If it cannot be created, DAO.DBEngine is used and DontUsePrivDBEngine is stored as 1, so
    ''' later starts go straight to DBEngine. A workspace failure after PrivDBEngine was created is
    ''' returned without any fallback.
    ''' </summary>
    Private Function InitDataObjects() As Boolean

        Dim bError As Boolean
        Dim bUsePrivDBEngine As Boolean

        Try
            ' A missing setting reads as 0, so the PrivDBEngine path is the default.
            bUsePrivDBEngine = Not CBool(g_oAppSettings_HKCU.GetSetting("Settings", "DontUsePrivDBEngine", 0))
            If bUsePrivDBEngine Then
                Try
                    g_oPrivDBEngine = New DAO.PrivDBEngine
                Catch iEx As Exception
                    bError = True
                End Try
                If Not bError Then
                    bError = InitDataObjects_Helper(g_oPrivDBEngine)
                Else
                    ' The error from the first attempt is cleared before DBEngine is tried.
                    bError = False
                    Try
                        g_oDBEngine = New DAO.DBEngine
                    Catch iEx As Exception
                        bError = True
                    End Try
                    If Not bError Then
                        ' And if it works, don't try it ever
                        g_oAppSettings_HKCU.SaveSetting("Settings", "DontUsePrivDBEngine", 1)
                        bError = InitDataObjects_Helper(g_oDBEngine)
                    End If
                End If
            Else
                Try
                    g_oDBEngine = New DAO.DBEngine
                Catch iEx As Exception
                    bError = True
                End Try
                If Not bError Then
                    bError = InitDataObjects_Helper(g_oDBEngine)
                End If
            End If
        Catch ex As Exception
            bError = True
        End Try
        '
        InitDataObjects = (Not bError)
        '
    End Function

    ''' <summary>
    ''' Creates the Layouts folder under the application data folder and writes each default layout
    ''' file only when it does not exist yet (last SaveLayoutAs argument False). iwsp.lyt is the
    ''' exception: while ResetSPLayout is nonzero it is rewritten with overwrite True once, and the
    ''' flag is then set to 0. Any error ends the method silently.
    ''' </summary>
    Private Sub CheckLayoutFiles()
        Dim sLayouts As String
        Dim iLayouts As AxCsLayoutsNet2K5.CsLayouts
        Dim oUtil As New CyvaTor.CSuppGlobal

        sLayouts = oUtil.AppDataFolder & "Layouts\"
        oUtil = Nothing

        Try
            If Not System.IO.Directory.Exists(sLayouts) Then
                System.IO.Directory.CreateDirectory(sLayouts)
            End If

            If System.IO.Directory.Exists(sLayouts) Then
                iLayouts = New AxCsLayoutsNet2K5.CsLayouts
                '
                ' New windows
                '
                If System.IO.File.Exists(sLayouts & "iwf0.lyt") = False Then iLayouts.SaveLayoutAs(AxCsLayoutsNet2K5.LayoutType.ilNewWindowFixedCodeWindows, sLayouts & "iwf0.lyt", False)
                If System.IO.File.Exists(sLayouts & "iwf1.lyt") = False Then iLayouts.SaveLayoutAs(AxCsLayoutsNet2K5.LayoutType.ilNewWindowFixedCodeWindows_TT, sLayouts & "iwf1.lyt", False)
                If System.IO.File.Exists(sLayouts & "iwf2.lyt") = False Then iLayouts.SaveLayoutAs(AxCsLayoutsNet2K5.LayoutType.ilNewWindowFixedCodeWindows_TT_Bk, sLayouts & "iwf2.lyt", False)

                ' The flag is cleared before the write, so a failed write is not retried. On the
                ' first run the missing value reads as 1; after that, iwsp.lyt is recreated only
                ' when the file is gone.
                If CBool(g_oAppSettings_HKCU.GetSetting("Settings", "ResetSPLayout", 1)) Then
                    g_oAppSettings_HKCU.SaveSetting("Settings", "ResetSPLayout", 0)
                    '
                    iLayouts.SaveLayoutAs(AxCsLayoutsNet2K5.LayoutType.ilNewWinWithExtendedToolwindows, sLayouts & "iwsp.lyt", True)
                    '
                Else
                    If System.IO.File.Exists(sLayouts & "iwsp.lyt") = False Then _
                        iLayouts.SaveLayoutAs(AxCsLayoutsNet2K5.LayoutType.ilNewWinWithExtendedToolwindows, sLayouts & "iwsp.lyt", False)
                End If

                If System.IO.File.Exists(sLayouts & "iwx0.lyt") = False Then iLayouts.SaveLayoutAs(AxCsLayoutsNet2K5.LayoutType.ilNewWindowExpandableCodeWindows, sLayouts & "iwx0.lyt", False)
                If System.IO.File.Exists(sLayouts & "iwx1.lyt") = False Then iLayouts.SaveLayoutAs(AxCsLayoutsNet2K5.LayoutType.ilNewWindowExpandableCodeWindows_TT, sLayouts & "iwx1.lyt", False)
                If System.IO.File.Exists(sLayouts & "iwx2.lyt") = False Then iLayouts.SaveLayoutAs(AxCsLayoutsNet2K5.LayoutType.ilNewWindowExpandableCodeWindows_TT_Bk, sLayouts & "iwx2.lyt", False)
                '
                If System.IO.File.Exists(sLayouts & "iws0.lyt") = False Then iLayouts.SaveLayoutAs(AxCsLayoutsNet2K5.LayoutType.ilNewWindowFixedCodeWindowsWithSTExtWin, sLayouts & "iws0.lyt", False)
                If System.IO.File.Exists(sLayouts & "iws1.lyt") = False Then iLayouts.SaveLayoutAs(AxCsLayoutsNet2K5.LayoutType.ilNewWindowFixedCodeWindowsWithSTExtWin_TT, sLayouts & "iws1.lyt", False)
                '
                If System.IO.File.Exists(sLayouts & "iwc0.lyt") = False Then iLayouts.SaveLayoutAs(AxCsLayoutsNet2K5.LayoutType.ilNewWindowBmkCdsn0, sLayouts & "iwc0.lyt", False)
                If System.IO.File.Exists(sLayouts & "iwc1.lyt") = False Then iLayouts.SaveLayoutAs(AxCsLayoutsNet2K5.LayoutType.ilNewWindowBmkCdsn1, sLayouts & "iwc1.lyt", False)
                '
                If System.IO.File.Exists(sLayouts & "iwb0.lyt") = False Then iLayouts.SaveLayoutAs(AxCsLayoutsNet2K5.LayoutType.ilNewWindowBmkMain0, sLayouts & "iwb0.lyt", False)
                If System.IO.File.Exists(sLayouts & "iwb1.lyt") = False Then iLayouts.SaveLayoutAs(AxCsLayoutsNet2K5.LayoutType.ilNewWindowBmkMain1, sLayouts & "iwb1.lyt", False)
                '
                If System.IO.File.Exists(sLayouts & "iwxml0.lyt") = False Then iLayouts.SaveLayoutAs(AxCsLayoutsNet2K5.LayoutType.ilNewWindowXmlMain0, sLayouts & "iwxml0.lyt", False)
                If System.IO.File.Exists(sLayouts & "iwxml1.lyt") = False Then iLayouts.SaveLayoutAs(AxCsLayoutsNet2K5.LayoutType.ilNewWindowXmlMain1, sLayouts & "iwxml1.lyt", False)

                If System.IO.File.Exists(sLayouts & "iwca1.lyt") = False Then iLayouts.SaveLayoutAs(AxCsLayoutsNet2K5.LayoutType.ilNewWindowFixedCodeWindows_CodeAnalyzer, sLayouts & "iwca1.lyt", False)
                If System.IO.File.Exists(sLayouts & "iwda1.lyt") = False Then iLayouts.SaveLayoutAs(AxCsLayoutsNet2K5.LayoutType.ilNewWindowFixedCodeWindows_Designer, sLayouts & "iwda1.lyt", False)
                '
                iLayouts = Nothing
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Creates the tool window objects in a fixed order. Code Explorer, Designer Explorer and the
    ''' XML comment preview are skipped when their Subsystems\Disable value is nonzero, leaving the
    ''' global Nothing, which the handlers test for. Several constructors read g_oDbServer.gDbTeam
    ''' or gDbCode, so the DbServer must exist. An exception stops every later creation and is shown
    ''' once.
    ''' </summary>
    Private Sub InitToolWindows()
        Try
            If g_oAppSettings_HKCU.GetSetting("Subsystems", "DisableCodeExplorer", 0) = 0 Then
                g_oSolExp = New SyvoRix.CodeSMART2008_2K5.SolExplorer.SolutionExplorer(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_oCodeEngine)
                ' Code Explorer is the only one given InsureCreated right after construction.
                g_oSolExp.InsureCreated()
            End If
            '
            g_oExtFind = New SyvoRix.CodeSMART2008_2K5.ExtFind.ExtendedFind(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oTextDocumentAssist)
            g_oXRefs = New SyvoRix.CodeSMART2008_2K5.FindRefs.CrossReferences(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oTextDocumentAssist)
            g_oRevStr = New SyvoRix.CodeSMART2008_2K5.FindRefs.ReviewStrings(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oTextDocumentAssist)
            '
            g_oXMLAnalyzer = New SyvoRix.CodeSMART2008_2K5.XmlAnalyzer.XmlAnalyzer(g_dteMain, g_addinMain, _
                        g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oDbServer.gDbCode)
            '
            g_oBmk = New SyvoRix.CodeSMART2008_2K5.FindRefs.BookmarksBrowser(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oTextDocumentAssist)
            g_oCodeFlow = New CodeFlow(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM)
            '
            If g_oAppSettings_HKCU.GetSetting("Subsystems", "DisableDesignerExplorer", 0) = 0 Then _
                      g_oDesignerExplorer = New SyvoRix.CodeSMART2008_2K5.Various.SubsystemDesigner.DesignerExplorer(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
            '
            g_oSpChecker = New SyvoRix.CodeSMART2008_2K5.SpChecker.SpellingChecker(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oTextDocumentAssist)
            g_oCodeAnalyzer = New SyvoRix.CodeSMART2008_2K5.CodeAnalyzer.CodeAnalyzer(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbTeam, g_oWorkspace, g_oTextDocumentAssist)
            g_oDesignerAnalyzer = New SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer.CDesigner(g_dteMain, g_addinMain, _
                            g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam)
            '
            If g_oAppSettings_HKCU.GetSetting("Subsystems", "DisablePreviewXMLComments", 0) = 0 Then _
                         g_oPreviewXML = New SyvoRix.CodeSMART2008_2K5.Various.SubsystemPreviewXML.PreviewXML(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oCodeWindowHook, g_oCodeEngine)
            '
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while initializing the CodeSMART toolwindows.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the main command bar object that HandleCommand forwards commands to. If Initialize
    ''' throws, the error is shown and m_oMainCommandbar stays set.
    ''' </summary>
    Private Sub AddCommandbars()

        Try
            m_oMainCommandbar = New SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar
            m_oMainCommandbar.Initialize()
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while initializing the CodeSMART commandbars.", ex)
        End Try
    End Sub

    Private Sub RemoveCommandbars()
        ' Shuts down and releases the command bar. StopEngine and StopEngine_UISetup both call it,
        ' and a second call finds Nothing and does nothing.
        Try
            If Not m_oMainCommandbar Is Nothing Then
                m_oMainCommandbar.Shutdown()
                m_oMainCommandbar = Nothing
            End If
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while cleaning the CodeSMART commandbars.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shuts down each tool window global and sets it to Nothing even when its Shutdown throws;
    ''' every failure is shown with the window's name. The set of windows is the same one
    ''' OnBeginShutdown closes.
    ''' </summary>
    Private Sub DestroyToolWindows()
        If g_oSolExp IsNot Nothing Then
            Try
                g_oSolExp.Shutdown()
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Code Explorer.", ex)
            End Try

            g_oSolExp = Nothing
        End If
        '
        If g_oExtFind IsNot Nothing Then
            Try
                g_oExtFind.Shutdown()
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Extended Find.", ex)
            End Try

            g_oExtFind = Nothing
        End If
        '
        If g_oXRefs IsNot Nothing Then
            Try
                g_oXRefs.Shutdown()
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Find References.", ex)
            End Try

            g_oXRefs = Nothing
        End If
        '
        If g_oRevStr IsNot Nothing Then
            Try
                g_oRevStr.Shutdown()
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Strings Review.", ex)
            End Try

            g_oRevStr = Nothing
        End If
        '
        If g_oXMLAnalyzer IsNot Nothing Then
            Try
                g_oXMLAnalyzer.Shutdown()
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Code Commenting Analyzer.", ex)
            End Try

            g_oXMLAnalyzer = Nothing
        End If
        '
        If g_oPreviewXML IsNot Nothing Then
            Try
                g_oPreviewXML.Shutdown()
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the XML Comments Preview.", ex)
            End Try

            g_oPreviewXML = Nothing
        End If
        '
        If g_oBmk IsNot Nothing Then
            Try
                g_oBmk.Shutdown()
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Bookmarks.", ex)
            End Try

            g_oBmk = Nothing
        End If
        '
        '
        If Not g_oCodeFlow Is Nothing Then
            Try
                g_oCodeFlow.Shutdown()
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Code Flow.", ex)
            End Try

            g_oCodeFlow = Nothing
        End If
        '
        If g_oDesignerExplorer IsNot Nothing Then
            Try
                g_oDesignerExplorer.Shutdown()
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Designer Explorer.", ex)
            End Try

            g_oDesignerExplorer = Nothing
        End If
        '
        If g_oSpChecker IsNot Nothing Then
            Try
                g_oSpChecker.Shutdown()
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Spelling Checker.", ex)
            End Try

            g_oSpChecker = Nothing
        End If
        '
        If g_oCodeAnalyzer IsNot Nothing Then
            Try
                g_oCodeAnalyzer.Shutdown()
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Code Analyzer.", ex)
            End Try

            g_oCodeAnalyzer = Nothing
        End If
        '
        If g_oDesignerAnalyzer IsNot Nothing Then
            Try
                g_oDesignerAnalyzer.Shutdown()
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Designer Analyzer.", ex)
            End Try

            g_oDesignerAnalyzer = Nothing
        End If
        '
        If g_oCodeLibrary IsNot Nothing Then
            Try
                g_oCodeLibrary.Shutdown()
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception while shutting down the Code Library Explorer.", ex)
            End Try

            g_oCodeLibrary = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Runs the web update check at most once per calendar day. The date of the last check is read
    ''' from a settings object rooted at HKEY_CURRENT_USER\Software under the company and
    ''' application names set below. Its default lies far in the past, so a missing value triggers a
    ''' check.
    ''' </summary>
    Private Sub CheckIfUpdatesAreAvailable()
        Dim oUpdateInfo As CyvaTor.CAppSettings
        Dim sLastCheckedDate As Date

        sLastCheckedDate = Nothing

        oUpdateInfo = New CyvaTor.CAppSettings
        With oUpdateInfo
            .RootKey = Microsoft.Win32.RegistryHive.CurrentUser
            .MainBranch = "Software"
            .CompanyName = "SyvoRix"
            .AppName = "CodeSMART 2009 for VS.NET"
        End With

        ' The date is written with Date.ToString and read back with CDate, both using the current
        ' culture.
        sLastCheckedDate = CDate(oUpdateInfo.GetSetting("WebUpdate", "LastCheckForUpdate", "01/01/1989"))

        ' Only dates are compared: a last check yesterday means check now, a last check today
        ' means skip. The new date is stored before the server is contacted, so a failed check is
        ' not repeated that day.
        If sLastCheckedDate < Date.Now.Date Then
            'Update last checked date in registry
            oUpdateInfo.SaveSetting("WebUpdate", "LastCheckForUpdate", Date.Now.Date.ToString)

            'Check for updates on server
            Dim oWebUpdate As SyvoRix.CodeSMART2008_2K5.WebUpdate.ConnectToServer = New  _
                SyvoRix.CodeSMART2008_2K5.WebUpdate.ConnectToServer(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM)

            ' Information is fetched and analyzed only when the update connection is enabled,
            ' while Shutdown runs either way.
            If oWebUpdate.IsEnabled = True Then
                oWebUpdate.GetInformation()

                Dim oUpdate As SyvoRix.CodeSMART2008_2K5.WebUpdate.Process = New _
                    SyvoRix.CodeSMART2008_2K5.WebUpdate.Process(oWebUpdate.GetUpdateInformation, g_dteMain)
                oUpdate.Analyze()

                oUpdate = Nothing
            End If

            oWebUpdate.Shutdown()
            oWebUpdate = Nothing

        End If

        oUpdateInfo = Nothing
    End Sub

    Private Sub m_oCmdEvents_BeforeExecute(ByVal Guid As String, ByVal ID As Integer, ByVal CustomIn As Object, ByVal CustomOut As Object, ByRef CancelDefault As Boolean)
    End Sub

    ''' <summary>
    ''' True when the clipboard text contains Environment.NewLine, the CR LF pair on Windows. Text
    ''' with bare LF breaks counts as single-line, and a failed read counts as empty.
    ''' </summary>
    Private Function MultilineClipboardText() As Boolean
        Dim sText As String
        Try
            ' Clipboard.GetText needs an STA thread; any exception is turned into empty text.
            sText = System.Windows.Forms.Clipboard.GetText
        Catch
            sText = ""
        End Try
        MultilineClipboardText = sText.IndexOf(System.Environment.NewLine) >= 0
    End Function

    ''' <summary>
    ''' Runs after IDE commands. The listed IDs of the first command group start the code window
    ''' processing and return. Cut or Paste of multiline text in a text editor sets the window up
    ''' again through the CvaEngine. The listed IDs of two other groups clear the tool window
    ''' results.
    ''' </summary>
    Private Sub m_oCmdEvents_AfterExecute(ByVal Guid As String, ByVal ID As Integer, ByVal CustomIn As Object, ByVal CustomOut As Object)
        ' GUID strings here are compared exactly, case included, while the Cut/Paste test below
        ' first parses the string into a Guid.
        If Guid.Equals("{AA8EB8CD-7A51-11D0-92C3-00A0C9138C45}") Then
            '
            ' ViewCode, ViewDesigner, BuildSelection, BuildSolution, CleanSolution
            If ID.Equals(11155) OrElse ID.Equals(11157) OrElse ID.Equals(21501) OrElse ID.Equals(21011) OrElse ID.Equals(21009) Then
                CodeWindowProcessings_Start()
                Exit Sub
            End If
            '
        End If
        '
        ' MS Word Detection of New Lines
        '
        Dim iGuid As System.Guid = GetType(Microsoft.VisualStudio.VSConstants.VSStd97CmdID).GUID
        '
        If iGuid.Equals(New System.Guid(Guid)) Then

            Select Case ID
                Case Microsoft.VisualStudio.VSConstants.VSStd97CmdID.Cut, Microsoft.VisualStudio.VSConstants.VSStd97CmdID.Paste
                    ' Only text editor windows count, and only then is the clipboard tested for
                    ' multiline text.
                    If g_WindowHandler.ActiveEditorWindowType = ActiveEditorWindowTypeEnum.wtTextDocument Then
                        If MultilineClipboardText() = True Then
                            If Not g_oCvaEngine Is Nothing Then
                                g_oCvaEngine.SetupWindowForCva(Nothing, False, False)
                            End If
                        End If
                    End If
            End Select
        End If

        ' The two groups below both lead to ClearToolwindowInformation, each for its own pair of
        ' IDs.
        If Guid = "{5EFC7975-14BC-11CF-9B2B-00AA00573819}" Then
            ' Refresh OnClose - 412/413
            If ID = 412 Or ID = 413 Then
                ClearToolwindowInformation()
            End If
        ElseIf Guid = "{1496A755-94DE-11D0-8C3F-00C04FC2AAE2}" Then
            ' Refresh OnClose - 1608/1609
            If ID = 1608 Or ID = 1609 Then
                ClearToolwindowInformation()
            End If
        End If
    End Sub
    '
    Private Sub m_oDebuggerEvents_OnEnterRunMode(ByVal Reason As EnvDTE.dbgEventReason)
        Try
            ' Entering debug run mode asks g_oToolWindows to CheckState. Any error, including the
            ' object being Nothing, is ignored.
            g_oToolWindows.CheckState()
        Catch
        End Try
    End Sub

    Private Sub tmrSplash_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrSplash.Elapsed
        ' Clears Globals.Utils.bManualUpdateActivated before the daily check, so the check runs
        ' with that flag off.
        Globals.Utils.bManualUpdateActivated = False
        CheckIfUpdatesAreAvailable()
    End Sub

    Private Sub m_evtSol_Opened()
        ' Opening a solution, removing a project and closing a solution all clear the tool window
        ' results.
        ClearToolwindowInformation()
    End Sub

    Private Sub m_evtSol_ProjectRemoved(ByVal Project As EnvDTE.Project)
        ClearToolwindowInformation()
    End Sub

    Private Sub m_evtSol_AfterClosing()
        ClearToolwindowInformation()
    End Sub

    ''' <summary>
    ''' Only windows already created are cleared. This runs on solution open and close and when
    ''' projects are added or removed. SyvoRixException is passed on, and any other exception
    ''' is shown.
    ''' </summary>
    Private Sub ClearToolwindowInformation()
        ' Windows disabled in InitToolWindows stay Nothing and are skipped by the first test. Code
        ' Explorer and Code Library are not cleared here.
        Try
            If Not g_oExtFind Is Nothing Then
                If g_oExtFind.IsCreated() = True Then g_oExtFind.Clear()
            End If

            If Not g_oSpChecker Is Nothing Then
                If g_oSpChecker.IsCreated() = True Then g_oSpChecker.Clear()
            End If

            If Not g_oCodeAnalyzer Is Nothing Then
                If g_oCodeAnalyzer.IsCreated() = True Then g_oCodeAnalyzer.Clear()
            End If

            If Not g_oDesignerAnalyzer Is Nothing Then
                If g_oDesignerAnalyzer.IsCreated() = True Then g_oDesignerAnalyzer.Clear()
            End If

            If Not g_oXMLAnalyzer Is Nothing Then
                If g_oXMLAnalyzer.IsCreated() = True Then g_oXMLAnalyzer.Clear()
            End If

            If Not g_oRevStr Is Nothing Then
                If g_oRevStr.IsCreated() = True Then g_oRevStr.Clear()
            End If

            If Not g_oXRefs Is Nothing Then
                If g_oXRefs.IsCreated() = True Then g_oXRefs.Clear()
            End If

            If Not g_oBmk Is Nothing Then
                If g_oBmk.IsCreated() = True Then g_oBmk.Clear()
            End If

            If Not g_oCodeFlow Is Nothing Then
                If g_oCodeFlow.IsCreated() = True Then g_oCodeFlow.Clear()
            End If
            '
            If Not g_oDesignerExplorer Is Nothing Then
                If g_oDesignerExplorer.IsCreated() = True Then g_oDesignerExplorer.Clear()
            End If

            If Not g_oPreviewXML Is Nothing Then
                If g_oPreviewXML.IsCreated() = True Then g_oPreviewXML.Clear()
            End If


        Catch ex As SyvoRixException
            Throw

        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.Connect.CCsAddin.ClearToolwindowInformation()", ex)
        End Try

    End Sub
    '
    Private Sub m_evtSol_ProjectAdded(ByVal Project As EnvDTE.Project)
        Try
            ' Projects of the Miscellaneous Files kind, which the IDE adds when a loose file is
            ' opened, do not clear results. Errors reading Kind are ignored.
            If Project.Kind <> EnvDTE.Constants.vsProjectKindMisc Then ClearToolwindowInformation()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' A code window is a document window whose Object does not cast to IDesignerHost. A designer
    ''' window casts and gives False. A text editor's Object fails the cast, the catch leaves iHost
    ''' as Nothing, and the result is True. Tool windows give False.
    ''' </summary>
    Private Function IsCodeWindow(ByVal Window As EnvDTE.Window) As Boolean
        If Window.Type = EnvDTE.vsWindowType.vsWindowTypeDocument Then
            Dim iHost As System.ComponentModel.Design.IDesignerHost = Nothing
            Try
                iHost = CType(Window.Object, System.ComponentModel.Design.IDesignerHost)
            Catch
            End Try
            Return iHost Is Nothing
        End If
        Return False
    End Function
    '
    Private Sub m_oWindowEvents_WindowActivated(ByVal GotFocus As EnvDTE.Window, ByVal LostFocus As EnvDTE.Window) Handles m_oWindowEvents.WindowActivated
        ' Each statement runs even if an earlier one fails, so one failing tool window does not
        ' stop the updates after it.
        On Error Resume Next

        Dim bIsCodeWindow As Boolean
        '
        bIsCodeWindow = IsCodeWindow(GotFocus)
        '
        ' Language change, needed by refresh, others
        '
        If Not g_oCvaEngine Is Nothing Then
            g_oCvaEngine.WindowActivated(GotFocus, bIsCodeWindow)
        End If
        '
        If bIsCodeWindow Then
            ' When a code document becomes active, each search and analysis window redraws its
            ' result markers in it, and the XML comment preview is updated.
            If g_oExtFind IsNot Nothing Then g_oExtFind.MarkAllInActiveTextDocument()
            If g_oBmk IsNot Nothing Then g_oBmk.MarkAllInActiveTextDocument()
            If g_oXRefs IsNot Nothing Then g_oXRefs.MarkAllInActiveTextDocument()
            If g_oRevStr IsNot Nothing Then g_oRevStr.MarkAllInActiveTextDocument()
            If g_oCodeAnalyzer IsNot Nothing Then g_oCodeAnalyzer.MarkAllActiveTextDocument()
            If g_oSpChecker IsNot Nothing Then g_oSpChecker.MarkAllInActiveTextDocument()
            If g_oPreviewXML IsNot Nothing Then g_oPreviewXML.Update()
            '
        Else
            '
            If Not GotFocus.Document Is Nothing Then
                ' Another kind of document, such as a designer, clears the preview. Windows
                ' without a document, such as tool windows, leave it as it is.
                If g_oPreviewXML IsNot Nothing Then g_oPreviewXML.Clear()
            End If
            '
        End If
        '
        If g_oSolExp IsNot Nothing Then
            If bIsCodeWindow Then
                ' Code Explorer moves to the project item of the activated document.
                Dim iProjItem As EnvDTE.ProjectItem = GotFocus.Document.ProjectItem
                g_oSolExp.ExecuteCommand(ProjectNodeCmdID.eLocateProjectItem, iProjItem)
            End If

        End If
        '
        If g_oDesignerExplorer IsNot Nothing Then _
                    g_oDesignerExplorer.NewWindowActivated(GotFocus, LostFocus)
        '
        ' Hook into custom Forms Properties Tooltips
        '
        If g_oFormPropertyTipsHook IsNot Nothing Then
            ' Property tips receive every activated window, code or not.
            g_oFormPropertyTipsHook.NewWindowActivated(GotFocus)
        End If
        '
    End Sub

    Private Sub m_oWindowEvents_WindowClosing(ByVal Window As EnvDTE.Window) Handles m_oWindowEvents.WindowClosing
        ' The same Resume Next rule as in WindowActivated applies: each cleanup step runs even if
        ' one before it fails.
        On Error Resume Next

        Dim bIsCodeWindow As Boolean
        '
        bIsCodeWindow = IsCodeWindow(Window)

        If Not g_oCvaEngine Is Nothing Then
            ' The CvaEngine is told first, before the markers are removed.
            g_oCvaEngine.WindowClosing(Window, bIsCodeWindow)
        End If
        '
        If bIsCodeWindow Then
            '
            Dim iTextDoc As EnvDTE.TextDocument
            '
            iTextDoc = CType(Window.Document.Object("TextDocument"), EnvDTE.TextDocument)
            '
            If iTextDoc IsNot Nothing Then
                ' Markers are removed from the closing document's TextDocument in each results
                ' window, and the preview is cleared as well.
                If g_oExtFind IsNot Nothing Then g_oExtFind.ClearMarkers(iTextDoc)
                If g_oBmk IsNot Nothing Then g_oBmk.ClearMarkers(iTextDoc)
                If g_oXRefs IsNot Nothing Then g_oXRefs.ClearMarkers(iTextDoc)
                If g_oRevStr IsNot Nothing Then g_oRevStr.ClearMarkers(iTextDoc)
                If g_oCodeAnalyzer IsNot Nothing Then g_oCodeAnalyzer.ClearMarkers(iTextDoc)
                If g_oSpChecker IsNot Nothing Then g_oSpChecker.ClearMarkers(iTextDoc)
                If g_oPreviewXML IsNot Nothing Then g_oPreviewXML.Clear()
            End If
        '
        End If

        If g_oSolExp IsNot Nothing Then
            If bIsCodeWindow Then
                ' When a code window closes, Code Explorer gets the locate command with Nothing as
                ' the item.
                g_oSolExp.ExecuteCommand(ProjectNodeCmdID.eLocateProjectItem, Nothing)
            End If
        End If
        '
        If g_oDesignerExplorer IsNot Nothing Then g_oDesignerExplorer.Clear()
        '
        If g_oFormPropertyTipsHook IsNot Nothing Then
            ' Property tips are cleared for any closing window, code or not.
            g_oFormPropertyTipsHook.Clear()
        End If
        '
    End Sub
End Class

End Class
