' Serves as the add-in's entry point, which the IDE calls through IDTExtensibility2 and
' IDTCommandTarget. OnConnection uses command-line switches, a first-run probe and the connect
' mode to decide whether to start the engine. Setup runs, build runs, UI setup and first runs set
' a flag that makes the later callbacks return early. Full startup ends in _FinalizeInit, which
' OnConnection runs directly except in startup mode, where OnStartupComplete runs it instead. On
' shutdown, OnBeginShutdown and OnDisconnection share flags so the engine is stopped once, and
' Exec and QueryStatus handle only commands with the add-in's "AxtCS10.Connect." prefix.
Option Strict On
Option Explicit On
Option Infer Off

Imports System
Imports EnvDTE
Imports EnvDTE80
Imports Extensibility
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Options

''' <summary>The.Net Connection point for Visual Studio add-ins</summary>
<ComVisible(True), GuidAttribute("58C53D34-9D1D-4f06-84E8-6F8F033DDAF2"), ProgId("AxtCS10.Connect")> _
Public Class Connect
    Implements IDTExtensibility2
    Implements IDTCommandTarget

    ''' <summary>
    ''' Set when loading begins and cleared only after every step of OnBeginShutdown's first block
    ''' succeeds; if one of those steps throws, the flag stays True and OnDisconnection runs
    ''' OnBeginShutdown again.
    ''' </summary>
    Private _shouldCallOnBeginShutdown As Boolean
    ''' <summary>
    ''' True whenever the engine was not fully started (setup switches, build switches, first IDE
    ''' run, UI setup); every later callback returns early on it.
    ''' </summary>
    Private _addinWasNotLoaded As Boolean
    ''' <summary>
    ''' Despite its name, this is set by OnBeginShutdown once _FinalizeShutdown has run, and it
    ''' keeps the engine from being stopped twice.
    ''' </summary>
    Private _onDisconnectionWasCalled As Boolean

    Private _csAddin As CsAddin
    Private _applicationObject As DTE2
    Private _addInInstance As AddIn

    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As Array) Implements Extensibility.IDTExtensibility2.OnConnection
        ' A Static local keeps its value across calls, so repeated OnConnection calls do nothing;
        ' only the UI setup branch resets it, which lets the next normal connection start the
        ' engine.
        Static alreadyConnected As Boolean
        Try
            If Not alreadyConnected Then
                alreadyConnected = True

                g_dteMain = CType(application, DTE2)

                ' set the semaphore signals
                _shouldCallOnBeginShutdown = True
                _onDisconnectionWasCalled = False

                ' get the command line arguments
                Dim cli As String = g_dteMain.CommandLineArguments.ToLower()
                Dim commandLineStart As Boolean = False

                ' preinitialize the first-instance-not-loaded flag to a default value
                _addinWasNotLoaded = False

                ' check the command line parameters used at startup
                If cli.Length > 0 Then
                    ' A "/setup" run returns before g_addinMain and _csAddin are assigned, so
                    ' _csAddin stays Nothing, which is why OnDisconnection checks it before use.
                    If cli.IndexOf("/setup") >= 0 Then
                        ' this is a setup, let the add-in be not loaded during IDE startup
                        _addinWasNotLoaded = True
                        Return
                    ElseIf cli.IndexOf("/build") >= 0 Or cli.IndexOf("/rebuild") >= 0 Or cli.ToLower.IndexOf("/embedding") >= 0 Or cli.ToLower.IndexOf("-embedding") >= 0 Then
                        ' it seems a building project, note that fact and let it continue
                        _addinWasNotLoaded = True
                        commandLineStart = True
                    ElseIf cli.IndexOf("/clean") >= 0 Or cli.IndexOf("/deploy") >= 0 Or cli.IndexOf("/?") >= 0 Then
                        ' cleaning or deploying, or command line help - let the add-in be not loaded during IDE startup
                        _addinWasNotLoaded = True
                    End If
                End If

                Try
                    ' If the add-in instance cannot be cast, the global is left Nothing, and later
                    ' code such as _FinalizeInit still receives that value.
                    g_addinMain = CType(addInInst, AddIn)
                Catch
                    g_addinMain = Nothing
                End Try
                _csAddin = New CsAddin

                If _addinWasNotLoaded Then
                    If commandLineStart = True Then
                        _csAddin.StartEngine_CommandLine()
                    End If
                    Exit Sub
                End If

                ' A missing CommandBars collection is taken as the IDE's first run on this
                ' account; loading is then skipped, and the notice is shown only if the registry
                ' value says it has not been shown yet.
                If _IsFirstVisualStudioRun() Then
                    Dim oRegKey As RegistryKey
                    Dim firstVsRunMsgBoxShown As Boolean = False
                    Try
                        ' The key is opened writable so the shown flag can be stored; if the key
                        ' does not exist nothing is stored, and the notice appears on every such
                        ' run.
                        oRegKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\SyvoRix\CodeSMART 10", True)
                        If oRegKey IsNot Nothing Then
                            firstVsRunMsgBoxShown = CBool(oRegKey.GetValue("FirstVSRunMsgBox", 0))
                        End If
                    Catch
                        oRegKey = Nothing
                    End Try
                    If firstVsRunMsgBoxShown = False Then
                        MsgBox("It seems this is the first time Visual Studio is run on this account, and so it has to perform a one-time initialization process." & Environment.NewLine & Environment.NewLine & _
                               "CodeSMART cannot be loaded until Visual Studio has completed its initialization phase." & Environment.NewLine & Environment.NewLine & _
                               "Please let Visual Studio finish its tasks and then restart it - CodeSMART will load immediately afterwards.", _
                               MsgBoxStyle.Information, "CodeSMART")
                        If oRegKey IsNot Nothing Then
                            oRegKey.SetValue("FirstVSRunMsgBox", 1)
                        End If
                    End If
                    If oRegKey IsNot Nothing Then oRegKey.Close()
                    oRegKey = Nothing
                    _addinWasNotLoaded = True
                    Exit Sub
                End If

                ' In UI setup mode, errors from StartEngine_UISetup are ignored, and the add-in is
                ' marked not loaded so that shutdown skips the normal stop and OnDisconnection
                ' instead calls StopEngine_UISetup.
                If connectMode = Extensibility.ext_ConnectMode.ext_cm_UISetup Then
                    Try
                        _csAddin.StartEngine_UISetup()
                    Catch
                    End Try
                    alreadyConnected = False
                    _addinWasNotLoaded = True
                    Exit Sub
                End If

                _csAddin.StartEngine()

                ' In startup mode, _FinalizeInit is left to OnStartupComplete; any other mode
                ' finishes initialization here.
                If connectMode = Extensibility.ext_ConnectMode.ext_cm_Startup Then Exit Sub

#If CATCHFAKEPARAMVAL <> 1 Then
                _FinalizeInit()
#End If
            End If
        Catch e As System.Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.Connect.OnConnection", e)
        End Try
    End Sub
    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements IDTExtensibility2.OnStartupComplete
        Try
            If _addinWasNotLoaded Then Exit Sub

            _FinalizeInit()
        Catch e As System.Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.Connect.OnStartupComplete", e)
        End Try
    End Sub
    ''' <summary>
    ''' Creates the property tips hook from the globals, then restores tool windows before toolbar
    ''' visibility.
    ''' </summary>
    Private Sub _FinalizeInit()
        g_oFormPropertyTipsHook = New Various.SubsystemDesigner.PropertyTips(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM)

        _csAddin.ToolWindowsRestore()
        _csAddin.ToolbarsRestoreVisibility()

    End Sub
    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
        Try
            If _addinWasNotLoaded Then Exit Sub

        Catch e As System.Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.Connect.OnAddInsUpdate", e)
        End Try
    End Sub
    ''' <summary>
    ''' The order is: reset captions on each tool object, save tool window state, then close the
    ''' windows; the state is saved after the captions are reset and before the windows close.
    ''' </summary>
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
        'saves status and stops the begin shutdown also in case of exceptions
        Try
            If _addinWasNotLoaded Then Exit Sub

            'first of all, if it exists, release any kept reference to said object for proper/faster shutdown
            If g_oExtFind IsNot Nothing Then g_oExtFind.ResetCaptions()
            If g_oXRefs IsNot Nothing Then g_oXRefs.ResetCaptions()
            If g_oRevStr IsNot Nothing Then g_oRevStr.ResetCaptions()
            If g_oXMLAnalyzer IsNot Nothing Then g_oXMLAnalyzer.ResetCaptions()
            If g_oPreviewXML IsNot Nothing Then g_oPreviewXML.ResetCaptions()
            If g_oBmk IsNot Nothing Then g_oBmk.ResetCaptions()
            If g_oCodeFlow IsNot Nothing Then g_oCodeFlow.ResetCaptions()
            If g_oDesignerExplorer IsNot Nothing Then g_oDesignerExplorer.ResetCaptions()
            If g_oSpChecker IsNot Nothing Then g_oSpChecker.ResetCaptions()
            If g_oCodeAnalyzer IsNot Nothing Then g_oCodeAnalyzer.ResetCaptions()
            If g_oDesignerAnalyzer IsNot Nothing Then g_oDesignerAnalyzer.ResetCaptions()
            If g_oCodeLibrary IsNot Nothing Then g_oCodeLibrary.ResetCaptions()

            'then I can save the window states
            If _csAddin IsNot Nothing Then _csAddin.ToolWindowsSave()

            'then, if it exists, release any kept reference to said window...
            If g_oExtFind IsNot Nothing Then g_oExtFind.CloseWindows()
            If g_oXRefs IsNot Nothing Then g_oXRefs.CloseWindows()
            If g_oRevStr IsNot Nothing Then g_oRevStr.CloseWindows()
            If g_oBmk IsNot Nothing Then g_oBmk.CloseWindows()
            If g_oCodeFlow IsNot Nothing Then g_oCodeFlow.CloseWindow()
            If g_oDesignerExplorer IsNot Nothing Then g_oDesignerExplorer.CloseWindow()
            If g_oSpChecker IsNot Nothing Then g_oSpChecker.CloseWindow()
            If g_oCodeAnalyzer IsNot Nothing Then g_oCodeAnalyzer.CloseWindow()
            If g_oDesignerAnalyzer IsNot Nothing Then g_oDesignerAnalyzer.CloseWindow()
            If g_oCodeLibrary IsNot Nothing Then g_oCodeLibrary.CloseWindow()

            If g_oPreviewXML IsNot Nothing Then g_oPreviewXML.CloseWindows()
            If g_oXMLAnalyzer IsNot Nothing Then g_oXMLAnalyzer.CloseWindows()

            _shouldCallOnBeginShutdown = False
        Catch
        End Try
        'once saved the voulume (if any), I can also release all the other additional objects...
        'notice: order matters (change this line at your own risk):

        Try
            ' _FinalizeShutdown runs at most once from here, and setting the flag afterwards turns
            ' the later call from OnDisconnection into a no-op.
            If Not _onDisconnectionWasCalled Then
                _FinalizeShutdown()
                _onDisconnectionWasCalled = True
            End If
        Catch e As System.Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.Connect.OnBeginShutdown", e)
        End Try
    End Sub
    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
        Try
            ' This check comes before the not-loaded test, because the UI setup branch of
            ' OnConnection also set _addinWasNotLoaded.
            If RemoveMode = Extensibility.ext_DisconnectMode.ext_dm_UISetupComplete Then
                If _csAddin IsNot Nothing Then _csAddin.StopEngine_UISetup()
                Exit Sub
            End If

            If _addinWasNotLoaded Then Exit Sub

            ' The save-and-close steps are repeated only if OnBeginShutdown never completed them.
            If _shouldCallOnBeginShutdown Then
                OnBeginShutdown(custom)
            End If

            ' Safe to call again, because _FinalizeShutdown checks _onDisconnectionWasCalled;
            ' after a full OnBeginShutdown it does nothing.
            _FinalizeShutdown()
        Catch e As System.Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.Connect.OnDisconnection", e)
        End Try
    End Sub
    Private Sub _FinalizeShutdown()
        ' The plain And evaluates both flags; the engine stops only if it was loaded and has not
        ' been finalized yet.
        If (Not _addinWasNotLoaded) And (Not _onDisconnectionWasCalled) Then
            If g_oFormPropertyTipsHook IsNot Nothing Then
                g_oFormPropertyTipsHook.Shutdown()
                g_oFormPropertyTipsHook = Nothing
            End If
            _csAddin.StopEngine()
        End If
    End Sub
    ''' <summary>
    ''' Only the default execute option is handled, and handled is set True for any prefixed name
    ''' before dispatch, even if _csAddin is Nothing.
    ''' </summary>
    Public Sub Exec(ByVal CmdName As String, ByVal ExecuteOption As EnvDTE.vsCommandExecOption, ByRef VariantIn As Object, ByRef VariantOut As Object, ByRef handled As Boolean) Implements EnvDTE.IDTCommandTarget.Exec
        Try
            handled = False
            If ExecuteOption = EnvDTE.vsCommandExecOption.vsCommandExecOptionDoDefault Then
                If CmdName.StartsWith("AxtCS10.Connect.") Then
                    handled = True
                    ' "AxtCS10.Connect.Load" is accepted but does nothing.
                    If CmdName.Equals("AxtCS10.Connect.Load") Then Exit Sub
                    If _csAddin IsNot Nothing Then _csAddin.HandleCommand(CmdName)
                End If
            End If
        Catch e As System.Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.Connect.Exec", e)
        End Try
    End Sub
    Public Sub QueryStatus(ByVal CmdName As String, ByVal NeededText As EnvDTE.vsCommandStatusTextWanted, ByRef StatusOption As EnvDTE.vsCommandStatus, ByRef CommandText As Object) Implements EnvDTE.IDTCommandTarget.QueryStatus
        Try
            ' When status text is requested, StatusOption is left unchanged.
            If NeededText = EnvDTE.vsCommandStatusTextWanted.vsCommandStatusTextWantedNone Then
                If CmdName.StartsWith("AxtCS10.Connect.") Then
                    ' Every prefixed command is reported as supported and enabled, whatever the
                    ' add-in's state.
                    StatusOption = EnvDTE.vsCommandStatus.vsCommandStatusSupported Or EnvDTE.vsCommandStatus.vsCommandStatusEnabled
                Else
                    StatusOption = EnvDTE.vsCommandStatus.vsCommandStatusUnsupported
                End If
            End If
        Catch e As System.Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.Connect.QueryStatus", e)
            StatusOption = vsCommandStatus.vsCommandStatusUnsupported
        End Try
    End Sub

    Private Function _IsFirstVisualStudioRun() As Boolean
        Dim blnRes As Boolean = False
        ' Any error jumps to the label with blnRes still False, so a failing probe counts as not a
        ' first run.
        On Error GoTo ERR_HANDLER
        Dim oCmdBars As Microsoft.VisualStudio.CommandBars.CommandBars = Nothing
        oCmdBars = CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars)
        blnRes = oCmdBars Is Nothing
ERR_HANDLER:
        _IsFirstVisualStudioRun = blnRes
    End Function
End Class
